Imports System.Net
Imports System.Windows.Forms
Imports Zenrerex

''' <summary>Upgrade, store, My Zenrerex, templates online, help verbs and reports to the vendor, against the server stand-in (stubs/Server). Nothing here is paid: the licence stays free.</summary>
Public Class AcquistoTest
    Private Shared Porta As Integer = 8945
    Private Cartella As String

    ' Starts the stand-in on its own folder (the repository's authority in ca/, one template in templates/) and points the program at it.
    Private Function Server() As Process
        Dim Repo As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../../../stubs/Server"))
        Cartella = Path.Combine(Path.GetTempPath, "zsrv" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(Path.Combine(Cartella, "ca")) : Directory.CreateDirectory(Path.Combine(Cartella, "templates"))
        For Each f In {"ca.crt", "ca.key"}
            File.Copy(Path.Combine(Repo, "ca", f), Path.Combine(Cartella, "ca", f))
        Next
        Porta += 1
        Dim P = Process.Start(New ProcessStartInfo("mono", """" & Path.Combine(Repo, "bin/Debug/net48/Server.exe") & """ " & Porta & " """ & Cartella & """ """ & Path.Combine(Cartella, "data") & """") With {.UseShellExecute = False})
        Threading.Thread.Sleep(1500)
        MMain.NT.Proxy = "http://127.0.0.1" : MMain.NT.PortaProxy = Porta.ToString
        WebRequest.DefaultWebProxy = New WebProxy("http://127.0.0.1:" & Porta)
        Return P
    End Function

    Private Sub Ferma(P As Process)
        MMain.NT.Proxy = "" : WebRequest.DefaultWebProxy = Nothing
        P.Kill()
    End Sub

    ' The reports the stand-in stored (data/log.jsonl) of one type, waiting up to 10 s for the first.
    Private Function Registro(Tipo As String) As List(Of Newtonsoft.Json.Linq.JObject)
        Dim File As String = Path.Combine(Cartella, "data", "log.jsonl")
        For i = 1 To 100
            Application.DoEvents()
            If IO.File.Exists(File) Then
                Dim L = IO.File.ReadAllLines(File).Select(Function(r) Newtonsoft.Json.Linq.JObject.Parse(r)).Where(Function(o) o("type").ToString = Tipo).ToList
                If L.Count > 0 Then Return L
            End If
            Threading.Thread.Sleep(100)
        Next
        Return New List(Of Newtonsoft.Json.Linq.JObject)
    End Function

    ' A local free database and the main window, with the account FSplash leaves current.
    Private Function Principale() As CSistema
        Dim S As CSistema = Ambiente.NuovoSistema()
        MMain.NT.AccountMCP("locale") = New CPocketSell.CSettaggi With {.NomeAccount = "locale"}
        MMain.NT.AccountAttuale = "locale"
        MMain.FM = New FMain
        Return S
    End Function

    Private Sub Verbo(ParamArray Tag() As Object)
        Dim B = MMain.FM.AggiungiVocePopMenu("x", Tag, Nothing, True)
        MMain.FM.PremoBottonePOP(B, New DevExpress.XtraBars.ItemClickEventArgs(B))
    End Sub

    ' Answers the next message box with Si, or closes the next window of type F after Controllo looked at it.
    Private Shared Sub Rispondi(Of F As Form)(Optional Controllo As Action(Of F) = Nothing)
        Dim T As New Timer With {.Interval = 200}
        AddHandler T.Tick, Sub()
                               Dim W = Application.OpenForms.OfType(Of F).LastOrDefault(Function(x) x.Visible)
                               If W Is Nothing Then Return
                               T.Stop()
                               If TypeOf W Is FMessaggio Then CType(CObj(W), FMessaggio).Valore = FMessaggio.TipoMessaggio.Si
                               If Controllo IsNot Nothing Then Controllo(W)
                               W.Close()
                           End Sub
        T.Start()
    End Sub

    <Fact>
    Public Sub RichiestaDiAssistenzaArrivaAlServer()
        Dim S = Principale()
        Dim P = Server()
        Try
            Verbo("RICHIEDIASSISTENZA")
            Dim R = Registro("support_request").Single
            Dim Corpo = Newtonsoft.Json.Linq.JObject.Parse(R("body").ToString)
            Assert.Equal("admin", Corpo("email").ToString)
            Assert.Contains(Corpo("info"), Function(i) i("label").ToString = "DB seed" AndAlso i("value").ToString = S.Seme)
        Finally
            Ferma(P)
        End Try
    End Sub

    <Fact>
    Public Sub TelemetriaMessaggiEErroriArrivanoAlServer()
        Dim S = Principale()
        Dim P = Server()
        Try
            ' Start-up (FMain.Caricamento.vb), the first clock tick after the menu was built, and the errors collected for the close.
            MMain.NT.InformaAvvio()
            Assert.Equal("open", Registro("stat").Single()("event").ToString)
            Dim E As New CPocketSell.CErrore
            Assert.True(MMain.FM.GeneraMenu(True, E), E.MessaggioErrore)
            MMain.FM.ScattoOrologio(Nothing)
            Assert.Equal(S.Seme, Registro("client_message").Single()("seed").ToString)
            MMain.NT.ElencoMessaggiErrori.Clear()
            E.CodiceErrore = "E999T" : E.MessaggioErrore = "prova di errore"
            MMain.FM.InviaErrori()
            Dim R = Registro("stat_error").Single
            Assert.Equal("E999T", R("error_code").ToString)
            Assert.Contains("prova di errore", R("body").ToString)
        Finally
            Ferma(P)
        End Try
    End Sub

    ''' <summary>An error report of an account whose mail has a plus sign reaches the server with that mail as it is.</summary>
    <Fact>
    Public Sub ErroreConMailConPiuArrivaIntatto()
        Dim S = Principale()
        Dim P = Server()
        Try
            MMain.NT.ElencoMessaggiErrori.Clear()
            MMain.NT.ElencoMessaggiErrori.Add(New Dictionary(Of String, String) From {{"codice", "E999T"}, {"descrizione", "prova"}, {"ida", "D1"}, {"user", "a+b@example.com"}, {"seme", S.Seme}, {"lingua", "IT"}})
            MMain.FM.InviaErrori()
            Assert.Equal("a+b@example.com", Registro("stat_error").Single()("user_mail").ToString)
        Finally
            Ferma(P)
        End Try
    End Sub

    <Fact>
    Public Sub VenditaLeggeIPrezziENonDaLicenza()
        Dim S = Principale()
        Dim P = Server()
        Try
            ' As UpgradeVersione opens it: the prices come from the stand-in; no purchase makes a key.
            Dim F As New FVendita
            F.Sistema = S
            Assert.False(F.ErroreFinestra)
            Assert.True(F.Sistema Is S, MMain.FM.NavButton2.Caption)
            F.Dispose()
            MMain.NT.ControllaChiavi(S)
            Assert.False(S.VersioneStandard Or S.VersionePRO)
            Assert.Empty(S.PortaChiavi)
        Finally
            Ferma(P)
        End Try
    End Sub

    ''' <summary>"Activate cloud space", its free row: the terms page shows, accept is enabled once it is read to its end, and accepting turns the database into a free cloud one.</summary>
    <Fact>
    Public Sub CondizioniDelCloudAccettate()
        Dim S = Principale()
        Dim P = Server()
        Try
            Dim W As New WebClient
            W.UploadString("https://app.cloud-service.example/_master/?action=user_signup", "{""email"":""cloud@example.com"",""password"":""" & MMain.NT.ConvertiPassWordPHP("pw") & """,""no_email_confirmation"":true}")
            Dim E As New CPocketSell.CErrore
            Dim Account = New CSincro().LoginServer("cloud@example.com", "pw", E)
            MMain.NT.AccountMCP(Account.NomeAccount) = Account : MMain.NT.AccountAttuale = Account.NomeAccount
            Using F As New FVendita
                F.Show()
                F.CaricaCondizioniCloud()
                Assert.Contains(Ambiente.Discendenti(F.WebBrowser1).OfType(Of Label), Function(L) L.Text.Contains("cloud"))
                Assert.False(F.SimpleButton1.Enabled)
                GetType(FVendita).GetMethod("Timer2_Tick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(F, {Nothing, EventArgs.Empty})
                Assert.True(F.SimpleButton1.Enabled)
                Rispondi(Of FMessaggio)()
                F.SimpleButton1.PerformClick()
            End Using
            Assert.True(S.Cloud)
        Finally
            Ferma(P)
        End Try
    End Sub

    ''' <summary>"Assistance time" in the status bar: no desktop browser can be reached here, so the status bar says why and the program goes on.</summary>
    <Fact>
    Public Sub OrarioAssistenzaSenzaBrowser()
        Principale()
        GetType(FMain).GetMethod("NavButton17_ElementClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(MMain.FM, {Nothing, Nothing})
        Assert.Equal(New System.ComponentModel.Win32Exception(2).Message, MMain.FM.NavButton2.Caption)
    End Sub

    <Fact>
    Public Sub MyZenrerexElencaEInstallaIlPacchettoNonPagato()
        Dim E As New CPocketSell.CErrore
        ' The package on the stand-in: an export of a database with table "clienti", named for the seed BASICIT.
        Dim Origine As CSistema = Ambiente.NuovoSistema()
        Assert.True(MMain.DB.CreaTabella("clienti", Origine, E), E.MessaggioErrore)
        Dim P = Server()
        Try
            Assert.True(MMain.NT.SalvaPacchetto(Path.Combine(Cartella, "templates", "basicit." & MMain.EstensionePacchetto), New CSincro().EstraiDataBase(Origine, True, E), E, MMain.DB.ElencoCampiFileXEsportazione(Origine, New List(Of String) From {"*"})), E.MessaggioErrore)
            Dim S = Principale()
            Dim W As New WebClient
            W.UploadString("https://app.cloud-service.example/_master/?action=user_signup", "{""email"":""my@example.com"",""password"":""" & MMain.NT.ConvertiPassWordPHP("pw") & """,""no_email_confirmation"":true}")
            Dim Account = New CSincro().LoginServer("my@example.com", "pw", E)
            Assert.NotNull(Account)
            MMain.NT.AccountMCP(Account.NomeAccount) = Account : MMain.NT.AccountAttuale = Account.NomeAccount
            Dim F As New Form
            Dim M As New CMyNios With {.Dock = DockStyle.Fill}
            F.Controls.Add(M) : F.Show()
            M.Aggiorna()
            Dim Riga As DataRow = M.CTabella1.TabellaDati.Rows.Cast(Of DataRow).Single
            Assert.Equal("basicit", Riga("name"))
            Assert.Equal(0, CInt(Riga("used")))
            Rispondi(Of FMessaggio)()
            M.InstallaPacchetto()
            Assert.Equal(1, S.Tabella("SELECT * FROM so_tables WHERE tablename='clienti'").Rows.Count)
            F.Close()
            ' An add-on is not a licence: the database stays free.
            Assert.False(S.VersioneStandard Or S.VersionePRO)
            Assert.Empty(S.PortaChiavi)
        Finally
            Ferma(P)
        End Try
    End Sub

    ''' <summary>An add-on the store page installs, made for another seed, asks the admin as My Zenrerex does; answered No, nothing is installed.</summary>
    <Fact>
    Public Sub NegozioNonInstallaIlPacchettoDiUnAltroSeme()
        Dim E As New CPocketSell.CErrore
        Dim Origine As CSistema = Ambiente.NuovoSistema()
        Origine.Seme = "MAGAZZINO"
        Assert.True(MMain.DB.CreaTabella("clienti", Origine, E), E.MessaggioErrore)
        Dim P = Server()
        Try
            Assert.True(MMain.NT.SalvaPacchetto(Path.Combine(Cartella, "templates", "magazzino." & MMain.EstensionePacchetto), New CSincro().EstraiDataBase(Origine, True, E), E, MMain.DB.ElencoCampiFileXEsportazione(Origine, New List(Of String) From {"*"})), E.MessaggioErrore)
            Dim S = Principale()
            Dim Negozio As New CPaginaStore
            ' Yes to install the add-on, then No to the question on the seed.
            Rispondi(Of FMessaggio)(Sub(M) Rispondi(Of FMessaggio)(Sub(N) N.Valore = FMessaggio.TipoMessaggio.No))
            Negozio.WebBrowser2.Navigate("install://app.packages.example/templates/magazzino." & MMain.EstensionePacchetto)
            Assert.Equal(0, S.Tabella("SELECT * FROM so_tables WHERE tablename='clienti'").Rows.Count)
        Finally
            Ferma(P)
        End Try
    End Sub

    <Fact>
    Public Sub ModelliOnLineDalServer()
        Dim E As New CPocketSell.CErrore
        Dim Origine As CSistema = Ambiente.NuovoSistema()
        Dim P = Server()
        Try
            Assert.True(MMain.NT.SalvaPacchetto(Path.Combine(Cartella, "templates", "magazzino." & MMain.EstensionePacchetto), New CSincro().EstraiDataBase(Origine, True, E), E, MMain.DB.ElencoCampiFileXEsportazione(Origine, New List(Of String) From {"*"})), E.MessaggioErrore)
            ' As FStart.CaricaTemplateOnLine: the list, one group card; the group shows the template, whose pack downloads.
            Dim C As New CModelliOnLine
            C.ElencoTemplate = New CSincro().RecuperaTemplate(E)
            Assert.Equal("", E.MessaggioErrore)
            Dim Gruppo As Control = C.Contenitore.Controls.Cast(Of Control).Single
            Premi(Gruppo)
            Dim Modello As Control = C.Contenitore.Controls.Cast(Of Control).Single
            Premi(Modello)
            Assert.Equal("magazzino", C.NomeTemplate)
            Dim Pacchetto As String = Path.Combine(Cartella, "pack.zip")
            Dim W As New WebClient
            W.DownloadFile(C.LinkTemplate, Pacchetto)
            Using Z = Ionic.Zip.ZipFile.Read(Pacchetto)
                Assert.True(Z.ContainsEntry("estrazione.txt"))
            End Using
        Finally
            Ferma(P)
        End Try
    End Sub

    Private Sub Premi(C As Control)
        GetType(Control).GetMethod("OnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(C, {EventArgs.Empty})
    End Sub

    ''' <summary>A plan chosen in Upgrade version (FVendita's cloud S panel) builds the store's order address, a valid
    ''' absolute address the desktop's address opener is given. No opener can be reached here (README): the status
    ''' bar shows why, and the program goes on.</summary>
    <Fact>
    Public Sub PianoSceltoDaIndirizzoDelNegozio()
        Dim S = Principale()
        MMain.FM.GeneraOrdine(S, FMain.TipoOrdine.CloudS, "", "")
        Assert.Equal(New System.ComponentModel.Win32Exception(2).Message, MMain.FM.NavButton2.Caption)
    End Sub

    <Fact>
    Public Sub SpazioGratisElencaIGruppi()
        Dim S = Principale()
        Dim E As New CPocketSell.CErrore
        Assert.True(MMain.DB.CreaTabella("clienti", S, E), E.MessaggioErrore)
        Assert.True(S.EseguiSQL("INSERT INTO clienti (gguid,eli,arc) VALUES ('c1',0,0)", E, "T", False), E.MessaggioErrore)
        Dim Righe As DataRow() = Nothing
        Rispondi(Of FSpazio)(Sub(F) Righe = CType(F.CTabella1.TabellaDati, DataTable).Select("usato=1"))
        Verbo("SPAZIOGRATIS")
        Assert.True(Righe IsNot Nothing, MMain.FM.NavButton2.Caption)
        Assert.Equal(1.0F, CSng(Righe.Single()("usato")))
        Assert.Equal("9", Righe.Single()("liberi").ToString)
    End Sub

    <Fact>
    Public Sub InformazioniSulProgramma()
        Principale()
        Dim Versione As String = Nothing
        Rispondi(Of Finfo)(Sub(F) Versione = F.Label1.Text)
        Verbo("INFOPROGRAMMA")
        Assert.Equal(Application.ProductVersion, Versione)
    End Sub

    ''' <summary>Install all on the store page goes past a key of the list that is already used, and ends with the confirmation.</summary>
    <Fact>
    Public Sub NegozioInstallaTuttoOltreLaChiaveGiaUsata()
        Dim E As New CPocketSell.CErrore
        Dim S = Principale()
        Dim Chiave = Path.GetTempFileName : File.WriteAllText(Chiave, "{""KEY"":""k1""}")
        Assert.True(S.EseguiSQL("INSERT INTO so_my (gguid,tid,eli,arc,ut,uta,exp,gguidp,ind,[url],[name],[seed],[released],[system],[product_code],[installed],[updated],[type],[used],tap,dsp,dsc,dsq1,dsq2,utc,tidc) VALUES ('k1',1,0,0,'','','','',0,'" & New Uri(Chiave).AbsoluteUri & "','chiave','" & S.Seme & "',1,'" & LCase(MMain.NomeProgramma) & "','',1,0,6,1,'','','',0,0,'',0)", E, "T1"), E.MessaggioErrore)
        Dim Negozio As New CPaginaStore
        Negozio.CaricaDati()
        Dim B = MMain.FM.AggiungiVocePopMenu("x", {"INSTALLATUT"}, Nothing, True)
        Negozio.PremoBottonePOP(B, New DevExpress.XtraBars.ItemClickEventArgs(B))
        Assert.Equal(MMain.NT.TR("PACKMYNIOSINSTALLCOR"), MMain.FM.NavButton2.Caption)
    End Sub

    ''' <summary>A cloud conversion package the store page installs asks its question with a text; answered No, the database stays local.</summary>
    <Fact>
    Public Sub NegozioConversioneCloudChiedeConUnTesto()
        Dim S = Principale()
        Dim Pacchetto = Path.GetTempFileName : File.WriteAllText(Pacchetto, "{""matricola"":"""",""label"":""cloud"",""cloud_db_name"":""c1""}")
        Dim T As New DataTable
        T.Columns.Add("url", GetType(String)) : T.Columns.Add("type", GetType(Integer)) : T.Columns.Add("installed", GetType(Integer)) : T.Columns.Add("gguid", GetType(String))
        Dim Riga = T.Rows.Add(New Uri(Pacchetto).AbsoluteUri, 9, 0, "c1")
        Dim Testo As String = Nothing
        Rispondi(Of FMessaggio)(Sub(M)
                                    Testo = M.Label1.Text
                                    M.Valore = FMessaggio.TipoMessaggio.No
                                End Sub)
        Dim E As New CPocketSell.CErrore
        Assert.False(New CPaginaStore().ScaricaEInstallaPacchetto(Nothing, Riga, E))
        Assert.False(String.IsNullOrEmpty(Testo))
        Assert.False(S.Cloud)
    End Sub
End Class
