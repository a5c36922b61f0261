Imports System.Net
Imports Zenrerex

''' <summary>
''' The cloud jobs through CSincro and the AI chat against the services stand-in (stubs/Server, started for each
''' test on a free port with its own data folder and stopped after it; setup-ca.sh has made its authority trusted).
''' </summary>
Public Class SincroCloudTest
    Implements IDisposable
    Private E As New CPocketSell.CErrore
    Private Server As Process, Proxy As IWebProxy = WebRequest.DefaultWebProxy, Dati As String = Path.Combine(Path.GetTempPath, "zsrv" & Guid.NewGuid.ToString("N"))
    Private SC As New CSincro, Mail As String = "t" & Guid.NewGuid.ToString("N").Substring(0, 8) & "@example.com"

    ''' <summary>Starts the stand-in and points the program's proxy settings at it.</summary>
    Public Sub New()
        Ambiente.Prepara()
        Dim L As New Sockets.TcpListener(IPAddress.Loopback, 0)
        L.Start() : Dim Porta As Integer = CType(L.LocalEndpoint, IPEndPoint).Port : L.Stop()
        Dim Cartella As String = Path.GetFullPath("../../../../../stubs/Server")
        Server = Process.Start(New ProcessStartInfo("mono", """" & Path.Combine(Cartella, "bin/Debug/net48/Server.exe") & """ " & Porta & " """ & Cartella & """ """ &
            Dati & """") With {.UseShellExecute = False, .RedirectStandardOutput = True})
        Server.StandardOutput.ReadLine() ' the stand-in says it listens
        Task.Run(Function() Server.StandardOutput.ReadToEnd())
        MMain.NT.Proxy = "http://127.0.0.1" : MMain.NT.PortaProxy = Porta.ToString
        WebRequest.DefaultWebProxy = New WebProxy("http://127.0.0.1:" & Porta)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Server.Kill()
        MMain.NT.Proxy = "" : WebRequest.DefaultWebProxy = Proxy
    End Sub

    ''' <summary>An online account made and added as the first-run wizard does (FStart page 9).</summary>
    Private Function NuovoAccount() As CPocketSell.CSettaggi
        Assert.True(SC.CreaAccountPocketSell(Mail, "segreta", New Dictionary(Of String, Object), E) IsNot Nothing, E.CodiceErrore & " " & E.MessaggioErrore)
        Assert.True(SC.AggiungiAccountPocketSell(Mail, "segreta", E), E.CodiceErrore & " " & E.MessaggioErrore)
        Return MMain.NT.AccountMCP(Mail)
    End Function

    ''' <summary>A local copy of the cloud database as the first-run wizard makes it, with the user table "clienti".</summary>
    Private Sub CopiaLocale(S As CSistema, Account As CPocketSell.CSettaggi)
        S.Settaggi = Account
        Assert.True(MMain.DB.CreaDataBaseBase(S, Account.NomeAccount, Account.PasswordAccount, True, E), E.CodiceErrore & " " & E.MessaggioErrore)
        Assert.True(S.Cloud)
        Assert.True(MMain.DB.CreaTabella("clienti", S, E), E.MessaggioErrore)
        Assert.True(MMain.DB.SalvaCampo(New CDati.CCampo With {.NomeCampo = "nome", .NomeTabella = "clienti", .EtichettaCampo = "nome", .TipoCampo = CDati.TipoCampo.Testo}, S, E, False), E.MessaggioErrore)
    End Sub

    ''' <summary>
    ''' The wizard's "Create a new account": the privacy page (FStart page 16) shows the notice's check boxes; Forward is
    ''' enabled once the notice is read to its end; the account is made with the two consents ticked as 1, the rest 0.
    ''' </summary>
    <Fact>
    Public Sub NuovoAccountDalWizardConIConsensi()
        Using F As New FStart With {.Storia = FStart.TipoStoria.NuovaInstallazione}
            F.Show()
            F.XtraTabControl1.SelectedTabPage = F.XtraTabPage5
            F.RadioGroup1.SelectedIndex = 2
            Chiama(F, "Avanti")
            F.CTestone5.TestoInserito = Mail : F.CTestone4.TestoInserito = "segreta" : F.CTestone6.TestoInserito = "segreta"
            F.CheckEdit1.Checked = True : F.CheckEdit2.Checked = True
            Chiama(F, "Avanti")
            Assert.Same(F.XtraTabPage16, F.XtraTabControl1.SelectedTabPage)
            Dim Caselle = Ambiente.Discendenti(F.WebBrowser1).OfType(Of Windows.Forms.CheckBox).ToList
            Assert.Equal(9, Caselle.Count)
            Caselle(0).Checked = True : Caselle(8).Checked = True
            ' The notice fits the wizard's page (its smallest size): Forward is enabled at the first check of the scroll.
            Assert.False(F.NavAvanti.Enabled)
            Chiama(F, "Timer2_Tick", Nothing, EventArgs.Empty)
            Assert.True(F.NavAvanti.Enabled)
            Chiama(F, "Avanti")
            Assert.NotSame(F.XtraTabPage16, F.XtraTabControl1.SelectedTabPage)
        End Using
        Dim Consensi = Newtonsoft.Json.Linq.JObject.Parse(File.ReadAllText(Path.Combine(Dati, "state.json")))("accounts")(Mail)("privacy_flags")
        Assert.Equal({"informazioni_promozionali", "subfornitori"}, Consensi.Cast(Of Newtonsoft.Json.Linq.JProperty).Where(Function(c) CInt(c.Value) = 1).Select(Function(c) c.Name))
        Assert.Equal(9, Consensi.Count)
    End Sub

    Private Shared Sub Chiama(F As FStart, Nome As String, ParamArray Argomenti() As Object)
        GetType(FStart).GetMethod(Nome, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(F, Argomenti)
    End Sub

    <Fact>
    Public Sub UnRecordViaggiaTraDueCopieDelCloud()
        Dim Account As CPocketSell.CSettaggi = NuovoAccount()
        Dim A As CSistema = SC.CreaDataBasePocketSell(Account.TokenAccount, "Negozio", E)
        Assert.True(A IsNot Nothing, E.CodiceErrore & " " & E.MessaggioErrore)
        CopiaLocale(A, Account)
        ' The second device logs in and finds the cloud database in the account's list.
        Dim B As CSistema = SC.LoginServer(Mail, "segreta", E).Sistemi.Single(Function(S) S.NomeSistema = A.NomeSistema)
        CopiaLocale(B, Account)

        Dim G As String = Guid.NewGuid.ToString
        Assert.True(A.EseguiSQL("INSERT INTO clienti (gguid,tid,eli,arc,ut,uta,ind,nome) VALUES ('" & G & "'," & MMain.NT.NTID & ",0,0,'','',1,'Rossi')", E, "T"), E.MessaggioErrore)
        MMain.DB.SalvainSyncBOX(A, "clienti", G, 0)
        ' Stamps are to the second and a sync sends again the rows of its own second: a user saves before syncing.
        Threading.Thread.Sleep(1100)
        Assert.True(SC.Sincronizza(Account, A, E), E.CodiceErrore & " " & E.MessaggioErrore)
        Assert.True(SC.Sincronizza(Account, B, E), E.CodiceErrore & " " & E.MessaggioErrore)
        Assert.Equal("Rossi", B.Tabella("SELECT nome FROM clienti WHERE gguid='" & G & "'").Rows(0)("nome"))

        Assert.True(MMain.DB.EliminaDefinitivamente(B, "clienti", G, E), E.MessaggioErrore)
        Assert.True(SC.Sincronizza(Account, B, E), E.CodiceErrore & " " & E.MessaggioErrore)
        Assert.True(SC.Sincronizza(Account, A, E), E.CodiceErrore & " " & E.MessaggioErrore)
        Assert.Equal(0, A.Tabella("SELECT nome FROM clienti WHERE gguid='" & G & "'").Rows.Count)
    End Sub

    ''' <summary>The main window's sync of a cloud database with two new records ends with no error and runs the
    ''' script hooked before the sync (36), found under the same key the scripts are loaded with.</summary>
    <Fact>
    Public Sub SincronizzazioneDallaFinestraPrincipaleEseguiLoScriptDiSincro()
        Dim Account As CPocketSell.CSettaggi = NuovoAccount()
        Dim A As CSistema = SC.CreaDataBasePocketSell(Account.TokenAccount, "Negozio", E)
        CopiaLocale(A, Account)
        MMain.NT.AccountAttuale = Account.NomeAccount : MMain.NT.Sistema = A
        For Each G In {"g1", "g2"}
            Assert.True(A.EseguiSQL("INSERT INTO clienti (gguid,tid,eli,arc,ut,uta,ind,nome) VALUES ('" & G & "'," & MMain.NT.NTID & ",0,0,'','',1,'Rossi')", E, "T"), E.MessaggioErrore)
            MMain.DB.SalvainSyncBOX(A, "clienti", G, 0)
        Next
        Dim Script As CLUA.CScriptLUA = MMain.LUA.GeneraScript("s36", MMain.NT.CRIPTA("fatto = 36", ""), 36, E)
        A.IndiceScriptLUA("**" & MMain.NomeProgramma & "-" & 36) = New List(Of CLUA.CScriptLUA) From {Script}
        MMain.FM = New FMain
        Threading.Thread.Sleep(1100)
        Assert.True(MMain.FM.SincronizzaMAIN(E, MMain.FM.NavButton2, MMain.FM.TileNavPane1), E.MessaggioErrore)
        Assert.Equal("E000", E.CodiceErrore)
        Assert.Equal(36.0, Script.Script.Globals.Get("fatto").Number)
    End Sub

    ''' <summary>A cloud database turned local (11.6) from the main window stays open as a local one (keys, account and menu updated).</summary>
    <Fact>
    Public Sub DataBaseCloudTrasformatoInLocale()
        Dim Account As CPocketSell.CSettaggi = NuovoAccount()
        Dim A As CSistema = SC.CreaDataBasePocketSell(Account.TokenAccount, "Negozio", E)
        CopiaLocale(A, Account)
        Assert.True(MMain.DB.CreatabelleMinime(A, E), E.MessaggioErrore) ' as the login dialog opens it
        MMain.NT.AccountAttuale = Account.NomeAccount : MMain.NT.Sistema = A
        MMain.FM = New FMain
        Assert.True(MMain.FM.TrasformaInLocale(E), E.CodiceErrore & " " & E.MessaggioErrore)
        Assert.False(A.Cloud)
        Assert.Equal(ConnectionState.Open, A.CN.State)
    End Sub

    ''' <summary>Logging in to an ordinary (free) account from the main window's login dialog makes no super user.</summary>
    <Fact>
    Public Sub AccessoAlContoNonDaSuperUtente()
        NuovoAccount()
        Ambiente.NuovoSistema()
        MMain.NT.AccountMCP("locale") = New CPocketSell.CSettaggi With {.NomeAccount = "locale"}
        MMain.NT.AccountAttuale = "locale"
        MMain.FM = New FMain
        Using F As New FLoginServer
            F.CTestone1.TestoInserito = Mail : F.CTestone2.TestoInserito = "segreta"
            F.LoginUtente()
            Assert.True(F.UtenteConfermato, MMain.FM.NavButton2.Caption)
        End Using
        Assert.False(MMain.NT.SuperU)
    End Sub

    <Fact>
    Public Sub AccessoRifiutatoConPasswordSbagliata()
        NuovoAccount()
        Assert.Null(SC.LoginServer(Mail, "sbagliata", E))
        Assert.Equal("not_logged", E.CodiceErrore)
    End Sub

    <Fact>
    Public Sub PacchettoNonPagatoNonRilasciato()
        Assert.False(SC.MarcaPacchettoMyNiosUsato(NuovoAccount(), "pacchetto-non-pagato", E))
        Assert.Equal("E272", E.CodiceErrore)
    End Sub

    <Fact>
    Public Sub LaChatAIRispondeDalServer()
        Dim S As CSistema = Ambiente.NuovoSistema()
        NuovoAccount()
        MMain.NT.AccountAttuale = Mail
        S.ModelloAI = MMain.ModelloAI_LANVEBEX : S.ChiaveAI = "chiave"
        ' The top bar's AI button opens the chat: Shown gives it the service, Enter sends the text.
        MMain.FM = New FMain
        GetType(FMain).GetMethod("NavButton19_ElementClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(MMain.FM, {Nothing, Nothing})
        Using F As FChatAI = Windows.Forms.Application.OpenForms.OfType(Of FChatAI).Single
            Windows.Forms.Application.DoEvents()
            F.CChatAI1.InviaMessaggio("quanti clienti?")
            Dim R As Newtonsoft.Json.Linq.JObject = F.CChatAI1.Contenitore.Controls.OfType(Of CChatAIQuadro).Last.Risposta
            Assert.Equal("OK", R("result").ToString)
            Assert.Equal("general", R("typeresponse").ToString)
            Assert.Contains("stand-in", R("body").ToString)
            Assert.Contains("quanti clienti?", R("body").ToString)
        End Using
    End Sub
End Class
