Imports System.Reflection
Imports Zenrerex

''' <summary>The start: first-run wizard, settings database, login dialog, language and licence level.</summary>
Public Class AvvioTest
    <Fact>
    Public Sub NuovoDataBaseEAccesso()
        Dim S As CSistema = Ambiente.NuovoSistema()
        Assert.True(File.Exists(S.PercorsoDataBase))
        Assert.Equal("admin", S.NomeUtente)
        Assert.True(S.Tabella("SELECT * FROM so_tables").Columns.Contains("tablename"))
    End Sub

    ''' <summary>"Continue without registering" with no default template: an empty local database, saved in MCP and read back.</summary>
    <Fact>
    Public Sub PrimaInstallazioneSenzaRegistrazione()
        Ambiente.Prepara()
        Using F As New FStart With {.Storia = FStart.TipoStoria.NuovaInstallazione}
            F.Show()
            F.XtraTabControl1.SelectedTabPage = F.XtraTabPage5
            F.RadioGroup1.SelectedIndex = 0
            Avanti(F)
            Assert.Same(F.XtraTabPage2, F.XtraTabControl1.SelectedTabPage)
            F.RadioGroup3.SelectedIndex = 0
            Avanti(F)
            F.CTestone7.TestoInserito = "Negozio"
            Avanti(F)
        End Using
        Dim Errore As New CPocketSell.CErrore
        Dim Letti As Dictionary(Of String, CPocketSell.CSettaggi) = MMain.NT.CaricaSettaggiMCP(MMain.NT.CNMCP, Errore)
        Dim S As CSistema = Letti(MMain.NT.TR("ANONYMOUS")).Sistemi.Single(Function(x) x.Etichetta = "Negozio")
        Assert.False(S.Cloud)
        Assert.True(File.Exists(S.PercorsoDataBase))
        Assert.True(S.ApriSistema("admin", "admin", Errore), Errore.MessaggioErrore)
    End Sub

    ''' <summary>FSplash lists the default account's database; Apertura: a wrong password is refused, admin/admin opens the system at licence level FREE.</summary>
    <Fact>
    Public Sub AccessoDallaFinestraDiLogin()
        Dim S As CSistema = NuovoSistemaNelConto("Login")
        MMain.NT.Sistema = Nothing
        MMain.NT.AccountDefault = "Login"
        MMain.NT.DBDefault = S.NomeSistema
        Using F As New FSplash
            Assert.Equal(S.NomeSistema, F.LookUpEdit1.EditValue)
            F.TextEdit3.Text = "admin"
            F.TextEdit4.Text = "sbagliata"
            Assert.False(F.Apertura())
            Assert.Equal(MMain.NT.TR("WRONGUSERPASSWORD"), MMain.Errore.MessaggioErrore)
            Assert.Null(MMain.NT.Sistema)
            F.TextEdit4.Text = "admin"
            Assert.True(F.Apertura(), MMain.Errore.MessaggioErrore)
        End Using
        Assert.Same(S, MMain.NT.Sistema)
        Assert.False(S.VersioneStandard OrElse S.VersionePRO)
    End Sub

    ''' <summary>A key bound to another PC's serial gives no licence.</summary>
    <Fact>
    Public Sub ChiaveDiAltroPCNonConta()
        Dim S As CSistema = NuovoSistemaNelConto("Chiavi")
        Assert.NotEqual("-1", MMain.NT.SerialePC)
        S.PortaChiavi.Add(New Newtonsoft.Json.Linq.JObject From {{"PC", MMain.NT.SerialePC & "0"}, {"CH", "0c7aa758-74c8-4aba-8825-a9a4d15e03ed"}})
        MMain.NT.ControllaChiavi(S)
        Assert.False(S.VersioneStandard OrElse S.VersionePRO)
    End Sub

    ''' <summary>NT.Lingua switches the login dialog's labels between English and Italian.</summary>
    <Fact>
    Public Sub LinguaDellaFinestraDiLogin()
        Ambiente.Prepara()
        Dim Prima As String = MMain.NT.Lingua
        Try
            MMain.NT.Lingua = "IT"
            Using F As New FSplash
                Assert.Equal("Chiudi", F.SimpleButton1.Text)
                Assert.Equal("Nome utente", F.Label4.Text)
            End Using
            MMain.NT.Lingua = "EN"
            Using F As New FSplash
                Assert.Equal("Close", F.SimpleButton1.Text)
                Assert.Equal("Username", F.Label4.Text)
            End Using
        Finally
            MMain.NT.Lingua = Prima
        End Try
    End Sub

    ''' <summary>The database menu's "Create local database" from the current one (welcome boxes and all): the wizard ends,
    ''' the copy is in the settings database and has each system table and field once.</summary>
    <Fact>
    Public Sub NuovoDataBaseCopiatoDalCorrente()
        Dim S As CSistema = NuovoSistemaNelConto("Copie")
        S.BoxBenvenuto.Add(New Newtonsoft.Json.Linq.JObject From {{"T", "box"}})
        MMain.NT.AccountAttuale = "Copie"
        Using F As New FStart With {.SAccount = MMain.NT.AccountMCP("Copie"), .Storia = FStart.TipoStoria.AggiungiDataBase}
            F.Show()
            F.RadioGroup2.SelectedIndex = 0
            Avanti(F)
            F.RadioGroup3.SelectedIndex = 1
            Avanti(F)
            F.CTestone7.TestoInserito = "Filiale"
            Avanti(F)
        End Using
        Dim Errore As New CPocketSell.CErrore
        Dim Copia As CSistema = MMain.NT.CaricaSettaggiMCP(MMain.NT.CNMCP, Errore)("Copie").Sistemi.Single(Function(x) x.Etichetta = "Filiale")
        Assert.True(Copia.ApriSistema("admin", "admin", Errore), Errore.MessaggioErrore)
        Assert.Equal(0, Copia.Tabella("SELECT tablename FROM so_tables GROUP BY tablename HAVING COUNT(*)>1").Rows.Count)
        Assert.Equal(0, Copia.Tabella("SELECT tablename FROM so_fields GROUP BY tablename,fieldname HAVING COUNT(*)>1").Rows.Count)
    End Sub

    ''' <summary>Change user with a database open: a cleared password box shows no AI or LUA button and opens no user,
    ''' while a white-label password, where one is set, still does both.</summary>
    <Fact>
    Public Sub PasswordVuotaNonPassaIlControlloLicenza()
        Dim S As CSistema = NuovoSistemaNelConto("Bianca")
        Using F As New FSplash
            F.TextEdit4.Text = "x"
            F.TextEdit4.Text = ""
            Assert.False(F.NavButton5.Visible Or F.NavButton6.Visible)
            Dim Errore As New CPocketSell.CErrore
            Assert.False(S.ControllaUtente("admin", "", Errore))
            MMain.WhiteLabelPassword = "bianca"
            Try
                F.TextEdit4.Text = "bianca"
                Assert.True(F.NavButton5.Visible And F.NavButton6.Visible)
                Assert.True(S.ControllaUtente("admin", "bianca", Errore), Errore.MessaggioErrore)
            Finally
                MMain.WhiteLabelPassword = ""
            End Try
        End Using
    End Sub

    ''' <summary>With downloads on, an update file in the update folder is offered when the main window starts.</summary>
    <Fact>
    Public Sub AggiornamentoScaricatoOffertoAllAvvio()
        Ambiente.NuovoSistema()
        Dim File As String = Path.Combine(MMain.NT.PercorsoTempUpdate, "zenrerex_update.exe")
        IO.File.WriteAllText(File, "")
        MMain.NT.ScaricaAggiornamenti = 1
        MMain.PrimaPartenza = False
        Dim Offerto As Boolean = False
        Dim T As New Windows.Forms.Timer With {.Interval = 200}
        AddHandler T.Tick, Sub()
                               Dim V = Windows.Forms.Application.OpenForms.OfType(Of FVendita).FirstOrDefault(Function(x) x.Visible)
                               If V Is Nothing Then Return
                               T.Stop()
                               Offerto = V.XtraTabControl1.SelectedTabPage Is V.XtraTabPage4
                               V.Close()
                           End Sub
        Try
            T.Start()
            MMain.FM = New FMain
            MMain.FM.Show()
            Assert.True(Offerto)
        Finally
            T.Stop() : MMain.FM.Close()
            IO.File.Delete(File) : MMain.NT.ScaricaAggiornamenti = 0
        End Try
    End Sub

    ''' <summary>"Create cloud database" with a default template and no database open: the wizard asks for the name.</summary>
    <Fact>
    Public Sub NuovoCloudDaTemplatePredefinitoSenzaSistema()
        Dim E As New CPocketSell.CErrore
        Dim Origine As CSistema = Ambiente.NuovoSistema()
        Dim Cartella As String = Path.Combine(MMain.NT.PercorsoProgramma, "template", "database")
        Directory.CreateDirectory(Cartella)
        Try
            Assert.True(MMain.NT.SalvaPacchetto(Path.Combine(Cartella, "dbdefault.zenrerex"), New CSincro().EstraiDataBase(Origine, True, E), E, MMain.DB.ElencoCampiFileXEsportazione(Origine, New List(Of String) From {"*"})), E.MessaggioErrore)
            MMain.NT.Sistema = Nothing
            Using F As New FStart With {.Storia = FStart.TipoStoria.NuovoDataBaseCloud}
                F.Show()
                Assert.Same(F.XtraTabPage10, F.XtraTabControl1.SelectedTabPage)
            End Using
        Finally
            Directory.Delete(Path.Combine(MMain.NT.PercorsoProgramma, "template"), True)
        End Try
    End Sub

    ''' <summary>A cloud database the service cannot create (here: it cannot be reached): the wizard shows why and stays on the name.</summary>
    <Fact>
    Public Sub NuovoCloudNonCreatoMostraErrore()
        Ambiente.Prepara()
        Dim L As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        L.Start() : Dim Porta As Integer = CType(L.LocalEndpoint, Net.IPEndPoint).Port : L.Stop()
        MMain.NT.Proxy = "http://127.0.0.1" : MMain.NT.PortaProxy = Porta.ToString
        Try
            Using F As New FStart With {.Storia = FStart.TipoStoria.NuovaInstallazione}
                F.Show()
                F.SAccount = New CPocketSell.CSettaggi With {.NomeAccount = "n@example.com", .TokenAccount = "t", .Sistemi = New List(Of CSistema), .UtenteRegistrato = True}
                F.XtraTabControl1.SelectedTabPage = F.XtraTabPage10
                F.RadioGroup2.SelectedIndex = 0
                F.CTestone7.TestoInserito = "Nuvola"
                Avanti(F)
                Assert.Same(F.XtraTabPage10, F.XtraTabControl1.SelectedTabPage)
                Assert.Empty(F.SAccount.Sistemi)
            End Using
        Finally
            MMain.NT.Proxy = ""
        End Try
    End Sub

    Private Shared Sub Avanti(F As FStart)
        GetType(FStart).GetMethod("Avanti", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(F, Nothing)
    End Sub

    ''' <summary>A new system in a local account of NT.AccountMCP, as the wizard leaves it.</summary>
    Private Shared Function NuovoSistemaNelConto(Conto As String) As CSistema
        Dim S As CSistema = Ambiente.NuovoSistema(Conto.ToLower)
        Dim A As New CPocketSell.CSettaggi With {.TokenAccount = "", .NomeAccount = Conto, .MailAccount = "", .PasswordAccount = "admin", .Sistemi = New List(Of CSistema) From {S}, .UtenteRegistrato = False}
        S.Settaggi = A
        MMain.NT.AccountMCP(Conto) = A
        Return S
    End Function
    ''' <summary>After a template with an "info" table, the wizard shows its info card (FStart.ConfiguraDataBase).</summary>
    <Fact>
    Public Sub SchedaInfoDelPrimoAvvio()
        Dim S As CSistema = Ambiente.NuovoSistema()
        Dim E As New CPocketSell.CErrore
        ' A new database has the table "info"; the template gives it its fields.
        Assert.True(MMain.DB.SalvaCampo(New CDati.CCampo With {.NomeCampo = "ragione", .TipoCampo = CDati.TipoCampo.Testo, .NomeTabella = "info", .EtichettaCampo = "Ragione", .EtichettaCampo2 = "Ragione", .Larghezza = 1, .Visualizzabile = 1, .Editabile = 1}, S, E, True, False, False), E.MessaggioErrore)
        Dim F As New FStart With {.SSistema = S}
        GetType(FStart).GetMethod("ConfiguraDataBase", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(F, Nothing)
        Dim Info = Assert.IsType(Of CDettaglioMobile)(F.PanelControl2.Controls(0))
        Assert.True(Info.ElencoCampi.ContainsKey("ragione"))
    End Sub
End Class
