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
        ' A main window made here shows this test's database.
        MMain.FM = Nothing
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

    ''' <summary>A cloud database made and first synced as the wizard and the login (FSplash) do, then opened as its owner.</summary>
    Private Function ApriCloud(Account As CPocketSell.CSettaggi) As CSistema
        Dim S As CSistema = SC.CreaDataBasePocketSell(Account.TokenAccount, "Negozio", E)
        Assert.True(S IsNot Nothing, E.CodiceErrore & " " & E.MessaggioErrore)
        CopiaLocale(S, Account)
        If S.NomeUtente = "" Then S.NomeUtente = Mail
        Assert.True(SC.Sincronizza(Account, S, E), E.CodiceErrore & " " & E.MessaggioErrore)
        Assert.True(S.ApriSistema(Mail, "segreta", E), E.CodiceErrore & " " & E.MessaggioErrore)
        MMain.NT.Sistema = S : MMain.NT.AccountAttuale = Mail
        Return S
    End Function

    ''' <summary>A row of clienti saved and sent with the next sync.</summary>
    Private Sub NuovoCliente(S As CSistema, Nome As String)
        Dim G As String = Guid.NewGuid.ToString
        Assert.True(S.EseguiSQL("INSERT INTO clienti (gguid,tid,eli,arc,ut,uta,ind,nome) VALUES ('" & G & "'," & MMain.NT.NTID & ",0,0,'','',1,'" & Nome & "')", E, "T"), E.MessaggioErrore)
        MMain.DB.SalvainSyncBOX(S, "clienti", G, 0)
    End Sub

    <Fact>
    Public Sub IlProprietarioEntraNelNuovoDbCloudDaAmministratore()
        Dim S As CSistema = ApriCloud(NuovoAccount())
        Assert.True(S.OpzioniAdmin)
        Assert.Equal(1.0, CDbl(S.CategoriaUtente))
        Assert.Equal(32, S.Tabella("SELECT * FROM so_categories").Rows.Count)
        Assert.Equal("(admin)", S.Tabella("SELECT categoryname FROM so_categories WHERE bitwiseindex=1").Rows(0)(0))
    End Sub

    <Fact>
    Public Sub SpazioERegistroDelCloudContanoCiòCheIlServerHa()
        Dim Account As CPocketSell.CSettaggi = NuovoAccount()
        Dim S As CSistema = ApriCloud(Account)
        NuovoCliente(S, "Rossi")
        ' A script of clienti, enabled for the administrators: a permission sent with the sync.
        Dim C = S.CN.CreateCommand()
        C.CommandText = "INSERT INTO so_scriptslua(gguid,tid,eli,ind,tablename,scriptname,scripttype,scriptenable,scriptbody,scriptclient) VALUES (?,?,0,0,'clienti','prova',0,1,'',1)"
        C.Parameters.AddWithValue("?", Guid.NewGuid.ToString) : C.Parameters.AddWithValue("?", MMain.NT.NTID)
        C.ExecuteNonQuery()
        Threading.Thread.Sleep(1100)
        Assert.True(SC.Sincronizza(Account, S, E), E.CodiceErrore & " " & E.MessaggioErrore)
        ' What FSpazio reads.
        Dim Q As Dictionary(Of String, Object) = SC.RecuperaSpazioCloud(Account, S, E)
        Assert.True(Q IsNot Nothing, E.CodiceErrore & " " & E.MessaggioErrore)
        Assert.Equal(1, CInt(CType(Q("quota_tables"), Newtonsoft.Json.Linq.JArray).Single(Function(x) x("lgroup").ToString = "clienti")("usage")))
        Assert.True(CDbl(Q("quota_mbytes")("usage")) > 0 AndAlso CDbl(Q("quota_mbytes")("limit")) > CDbl(Q("quota_mbytes")("usage")))
        Assert.Equal({1, 5}, {CInt(Q("quota_users")("usage")), CInt(Q("quota_users")("limit"))})
        ' The cloud log tab (Options): the synchronisations made, and the permission sent with them.
        Using F As New Windows.Forms.Form, L As New CLogCloud
            F.Controls.Add(L) : F.Show() : L.Inizializza()
            L.cercasync()
            Assert.Equal(4, L.CTabella1.TabellaDati.Rows.Count)
            Assert.Equal(Mail, L.CTabella1.TabellaDati.Rows(0)("user_email"))
            L.cercapermessi()
            Assert.Contains(L.CTabella1.TabellaDati.Rows.Cast(Of DataRow), Function(R) R("obj_tablename").ToString = "clienti" AndAlso R("obj_label").ToString = "prova")
        End Using
    End Sub

    ''' <summary>The card's Log Cloud tab, its detail table chosen, after the table's only row was deleted on this computer:
    ''' the row's synced version is listed, to be restored.</summary>
    <Fact>
    Public Sub LogCloudDiUnaRigaEliminataDellaTabellaCollegata()
        Dim Account As CPocketSell.CSettaggi = NuovoAccount()
        Dim S As CSistema = ApriCloud(Account)
        Assert.True(MMain.DB.CreaDataBaseBase(S, Account.NomeAccount, Account.PasswordAccount, True, E, True), E.MessaggioErrore) ' completed as the login completes it
        Assert.True(MMain.DB.CreaTabella("righe", S, E), E.MessaggioErrore)
        Assert.True(MMain.DB.SalvaCampo(New CDati.CCampo With {.NomeCampo = "descr", .NomeTabella = "righe", .EtichettaCampo = "descr", .TipoCampo = CDati.TipoCampo.Testo}, S, E, False), E.MessaggioErrore)
        Assert.True(S.EseguiSQL("UPDATE so_tables SET tid=" & MMain.NT.NTID & ",param='{""additionals_tables"":[""righe""]}' WHERE tablename='clienti'", E, "T1"), E.MessaggioErrore) ' a new tid, as the table editor gives it
        MMain.DB.ElencoTabelleDB.Clear() ' as the table editor does once it has saved
        NuovoCliente(S, "Rossi")
        Dim G As String = S.Tabella("SELECT gguid FROM clienti").Rows(0)(0).ToString, R As String = Guid.NewGuid.ToString
        Assert.True(S.EseguiSQL("INSERT INTO righe (gguid,tid,eli,arc,ut,uta,ind,gguidp,descr) VALUES ('" & R & "'," & MMain.NT.NTID & ",0,0,'','',1,'" & G & "','prima')", E, "T"), E.MessaggioErrore)
        MMain.DB.SalvainSyncBOX(S, "righe", R, 0)
        Threading.Thread.Sleep(1100)
        Assert.True(SC.Sincronizza(Account, S, E), E.CodiceErrore & " " & E.MessaggioErrore)
        MMain.FM = New FMain
        Assert.True(MMain.DB.EliminaDefinitivamente(S, "righe", R, E), E.MessaggioErrore)
        Assert.True(MMain.DB.CaricaTabelleBase(S, E), E.MessaggioErrore)
        Dim D As CDettaglioMobile = MMain.FM.CaricaDettaglioMobile("clienti", G, E)
        Assert.True(D IsNot Nothing, E.MessaggioErrore)
        Using F As New Windows.Forms.Form, L As New CLogCloud
            F.Controls.Add(L) : F.Show() : L.Inizializza()
            L.Dettaglio = D
            L.TextEdit1.SelectedIndex = L.TextEdit1.Properties.Items.IndexOf("righe")
            ' Its search button (the Redo button, tag 1).
            GetType(CLogCloud).GetMethod("TextEdit1_ButtonPressed", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(L,
                {L.TextEdit1, New DevExpress.XtraEditors.Controls.ButtonPressedEventArgs(L.TextEdit1.Properties.Buttons(1))})
            Assert.True(L.CTabella1.TabellaDati IsNot Nothing, MMain.FM.NavButton2.Caption)
            Assert.Contains(L.CTabella1.TabellaDati.Rows.Cast(Of DataRow), Function(x) x("xvalorix").ToString.Contains(R) AndAlso x("xvalorix").ToString.Contains("prima"))
        End Using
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

    ''' <summary>A cloud database opened for the first time by the login (FSplash): its local copy made (or, the wizard's,
    ''' completed), first synced and completed.</summary>
    Private Sub CopiaDalLogin(S As CSistema, Account As CPocketSell.CSettaggi)
        S.Settaggi = Account
        Assert.True(MMain.DB.CreaDataBaseBase(S, Account.NomeAccount, Account.PasswordAccount, True, E), E.CodiceErrore & " " & E.MessaggioErrore)
        S.VerSync = 2
        Assert.True(MMain.DB.CreatabelleMinime(S, E), E.MessaggioErrore)
        S.NomeUtente = Mail
        Assert.True(SC.Sincronizza(Account, S, E, -1), E.CodiceErrore & " " & E.MessaggioErrore)
        Assert.True(MMain.DB.CreaDataBaseBase(S, Account.NomeAccount, Account.PasswordAccount, True, E, True), E.CodiceErrore & " " & E.MessaggioErrore)
    End Sub

    ''' <summary>
    ''' A table with a field (made as the table editor makes them), its row and a menu section, made on the computer
    ''' whose wizard made the cloud database, reach a second computer that logs in to it.
    ''' </summary>
    <Fact>
    Public Sub TabellaCampoSezioneERigaArrivanoSulSecondoComputer()
        Dim Account As CPocketSell.CSettaggi = NuovoAccount()
        Dim A As CSistema = SC.CreaDataBasePocketSell(Account.TokenAccount, "Negozio", E)
        A.Settaggi = Account
        Assert.True(MMain.DB.CreaDataBaseBase(A, Mail, "segreta", True, E), E.MessaggioErrore) ' the wizard's local copy
        CopiaDalLogin(A, Account)
        Assert.True(MMain.DB.CreaTabella("clienti", A, E), E.MessaggioErrore)
        Assert.True(MMain.DB.SalvaCampo(New CDati.CCampo With {.NomeCampo = "nome", .NomeTabella = "clienti", .EtichettaCampo = "nome", .TipoCampo = CDati.TipoCampo.Testo}, A, E, False), E.MessaggioErrore)
        NuovoCliente(A, "Rossi")
        Assert.True(A.EseguiSQL("INSERT INTO so_forms(gguid,tid,ind,formlabel,formtype,tablename,displayable,clienttype) VALUES ('f1'," & MMain.NT.NTID & ",1,'Clienti',2,'clienti',3,1)", E, "T"), E.MessaggioErrore)
        Threading.Thread.Sleep(1100)
        Assert.True(SC.Sincronizza(Account, A, E), E.CodiceErrore & " " & E.MessaggioErrore)

        Dim B As CSistema = SC.LoginServer(Mail, "segreta", E).Sistemi.Single(Function(S) S.NomeSistema = A.NomeSistema)
        CopiaDalLogin(B, Account)
        Assert.Equal(CInt(CDati.TipoCampo.Testo), CInt(B.Tabella("SELECT fieldtype FROM so_fields WHERE tablename='clienti' AND fieldname='nome'").Rows(0)(0)))
        Assert.Equal("Rossi", B.Tabella("SELECT nome FROM clienti").Rows(0)("nome"))
        Assert.Equal("Clienti", B.Tabella("SELECT formlabel FROM so_forms WHERE tablename='clienti'").Rows(0)(0))
    End Sub

    ''' <summary>A row saved by a statement naming gguid after a value with a comma goes into the sync queue under its gguid.</summary>
    <Fact>
    Public Sub RigaConVirgolaPrimaDelGGUIDInCodaDiSincronizzazione()
        Dim Account As CPocketSell.CSettaggi = NuovoAccount()
        Dim A As CSistema = SC.CreaDataBasePocketSell(Account.TokenAccount, "Negozio", E)
        CopiaLocale(A, Account)
        Dim G As String = Guid.NewGuid.ToString
        Assert.True(A.EseguiSQL("INSERT INTO clienti (nome,gguid) VALUES ('Rossi, Mario','" & G & "')", E, "T"), E.MessaggioErrore)
        Assert.Equal(1, A.Tabella("SELECT * FROM lo_syncbox WHERE tablename='clienti' AND gguid='" & G & "'").Rows.Count)
    End Sub

    ''' <summary>
    ''' The file of a File field saved on one computer is sent with the sync and downloaded on another; when it is
    ''' replaced, the other computer's sync drops its local copy of the old one.
    ''' </summary>
    <Fact>
    Public Sub IlFileDiUnCampoViaggiaConLaSincronizzazione()
        Dim Account As CPocketSell.CSettaggi = NuovoAccount()
        Dim A As CSistema = SC.CreaDataBasePocketSell(Account.TokenAccount, "Negozio", E)
        CopiaLocale(A, Account)
        Dim B As CSistema = SC.LoginServer(Mail, "segreta", E).Sistemi.Single(Function(S) S.NomeSistema = A.NomeSistema)
        CopiaLocale(B, Account)
        For Each S In {A, B}
            Assert.True(MMain.DB.SalvaCampo(New CDati.CCampo With {.NomeCampo = "doc", .NomeTabella = "clienti", .EtichettaCampo = "doc", .TipoCampo = CDati.TipoCampo.File}, S, E, False), E.MessaggioErrore)
        Next
        Dim G As String = Guid.NewGuid.ToString
        Dim Salva = Sub(Contenuto As String)
                        Dim F As String = Guid.NewGuid.ToString
                        Assert.True(MMain.DB.InserisciFile(A, "clienti", F, "a.txt", Text.Encoding.UTF8.GetBytes(Contenuto), CDati.CTEMPFile.TipoFile.File, MMain.NT.NTID, E), E.MessaggioErrore)
                        Dim C = A.CN.CreateCommand()
                        C.CommandText = "DELETE FROM clienti WHERE gguid=?" : C.Parameters.AddWithValue("?", G) : C.ExecuteNonQuery()
                        C.CommandText = "INSERT INTO clienti (gguid,tid,eli,arc,ut,uta,ind,nome,doc) VALUES (?,?,0,0,'','',1,'Rossi',?)"
                        C.Parameters.AddWithValue("?", MMain.NT.NTID) : C.Parameters.AddWithValue("?", "{""gguidfile"":""" & F & """,""nomefile"":""a.txt""}") : C.ExecuteNonQuery()
                        MMain.DB.SalvainSyncBOX(A, "clienti", G, 0)
                        Threading.Thread.Sleep(1100)
                        Assert.True(SC.Sincronizza(Account, A, E), E.CodiceErrore & " " & E.MessaggioErrore)
                        Assert.True(SC.Sincronizza(Account, B, E), E.CodiceErrore & " " & E.MessaggioErrore)
                        Assert.Equal(Contenuto, Text.Encoding.UTF8.GetString(SC.ScaricaFile(Account, B, "clienti", F, False, E)))
                        ' The field's download keeps it on B.
                        Assert.True(MMain.DB.InserisciFile(B, "clienti", F, "a.txt", SC.ScaricaFile(Account, B, "clienti", F, False, E), CDati.CTEMPFile.TipoFile.File, MMain.NT.NTID, E), E.MessaggioErrore)
                    End Sub
        Salva("prima")
        Dim Vecchio As String = B.Tabella("SELECT gguidrif FROM lo_file").Rows(0)(0).ToString.Trim
        Salva("seconda")
        Assert.Equal(0, B.Tabella("SELECT * FROM lo_file WHERE gguidrif='" & Vecchio & "'").Rows.Count)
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

    ''' <summary>Saving a LUA script of a cloud database in the script editor syncs on the silent sync's own thread, as
    ''' other saves do: its hook (36) runs there, not on the editor's thread (where Mono's HTTP waited on the icon timer).</summary>
    <Fact>
    Public Sub ScriptSalvatoSincronizzaInSottofondo()
        Dim Account As CPocketSell.CSettaggi = NuovoAccount()
        Dim A As CSistema = SC.CreaDataBasePocketSell(Account.TokenAccount, "Negozio", E)
        CopiaLocale(A, Account)
        MMain.NT.AccountAttuale = Account.NomeAccount : MMain.NT.Sistema = A : A.SincronizzaSuSalva = True
        Dim Filo As Integer = 0
        Dim Script As CLUA.CScriptLUA = MMain.LUA.GeneraScript("s36", MMain.NT.CRIPTA("segna()", ""), 36, E)
        Script.Script.Globals("segna") = New Action(Sub() Filo = Threading.Thread.CurrentThread.ManagedThreadId)
        A.IndiceScriptLUA("**" & MMain.NomeProgramma & "-" & 36) = New List(Of CLUA.CScriptLUA) From {Script}
        Dim C = A.CN.CreateCommand()
        C.CommandText = "INSERT INTO so_scriptslua(gguid,eli,ind,tablename,scriptname,scripttype,scriptenable,scriptbody,scriptclient) VALUES (?,0,1,?,'apertura',26,1,?,1)"
        For Each v In {Guid.NewGuid.ToString, "**" & MMain.NomeProgramma, MMain.NT.CRIPTA("{""D-ONE"":""0"",""BODY"":""""}", "")}
            C.Parameters.AddWithValue("?", v)
        Next
        C.ExecuteNonQuery()
        MMain.FM = New FMain
        Using F As New Windows.Forms.Form, L As New CEditorScriptLUA, Ed As New FEditorScriptLUA
            F.Controls.Add(L) : F.Show()
            Assert.True(L.CaricaScript(E), E.MessaggioErrore)
            Ed.CEditor = L : Ed.Riga = L.CTabella1.TabellaDati.Rows(0) : Ed.aggiorna()
            Ed.SalvaScript()
            Dim Fine = Now.AddSeconds(30)
            Dim Sincro = CType(GetType(FMain).GetField("TRDSYNC", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(MMain.FM), Threading.Thread)
            While (Filo = 0 OrElse (Sincro IsNot Nothing AndAlso Sincro.IsAlive)) AndAlso Now < Fine
                Windows.Forms.Application.DoEvents() : Threading.Thread.Sleep(50)
            End While
        End Using
        Assert.NotEqual(0, Filo)
        Assert.NotEqual(Threading.Thread.CurrentThread.ManagedThreadId, Filo)
    End Sub

    ''' <summary>A cloud database turned local from the main window stays open as a local one (keys, account and menu updated).</summary>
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

    ''' <summary>Answers the dialogs the next job opens: a values grid filled with Valori and confirmed, a message closed.</summary>
    Private Function Rispondi(Valori As Dictionary(Of String, Object)) As Windows.Forms.Timer
        Dim T As New Windows.Forms.Timer With {.Interval = 200}, Fatte As New List(Of Windows.Forms.Form)
        AddHandler T.Tick, Sub()
                               Dim F = Windows.Forms.Application.OpenForms.Cast(Of Windows.Forms.Form).LastOrDefault(Function(x) x.Visible AndAlso (TypeOf x Is FSceltaSuVGriglia OrElse TypeOf x Is FMessaggio))
                               If TypeOf F Is FMessaggio Then F.Close()
                               If Not TypeOf F Is FSceltaSuVGriglia OrElse Fatte.Contains(F) Then Return
                               Fatte.Add(F)
                               For Each V In Valori : CType(F, FSceltaSuVGriglia).Valore(V.Key) = V.Value : Next
                               F.BeginInvoke(Sub() CType(F, FSceltaSuVGriglia).PremutoInvio())
                           End Sub
        T.Start()
        Return T
    End Function

    <Fact>
    Public Sub UtentiDelCloudAggiuntiInvitatiEdEliminati()
        Dim Account As CPocketSell.CSettaggi = NuovoAccount()
        Dim S As CSistema = ApriCloud(Account)
        Using F As New Windows.Forms.Form, U As New CEditorUtenti
            F.Controls.Add(U) : F.Show()
            Assert.True(U.CaricaUtenti(E), E.MessaggioErrore)
            ' Options › Users › new cloud user, twice (AggiuntiUtenteCLOUD, as PremoBottonePOP calls it).
            For Each Ospite In {"anna@example.com", "bruno@example.com"}
                Using T = Rispondi(New Dictionary(Of String, Object) From {{"NOME", Ospite}, {"P1", "(default user)"}, {"NOME2", Ospite.Split("@"c)(0)}, {"INIZIALI", Ospite.Substring(0, 2).ToUpper}})
                    Assert.True(CBool(GetType(CEditorUtenti).GetMethod("AggiuntiUtenteCLOUD", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(U, {E})), E.MessaggioErrore)
                End Using
                Dim R As DataRow = S.Tabella("SELECT * FROM so_localusers WHERE username='" & Ospite & "'").Rows(0)
                Assert.True(R("password_hash").ToString <> "" AndAlso CDbl(R("id")) > 0 AndAlso CDbl(R("categories")) = 2, Ospite)
            Next
        End Using
        Assert.Null(SC.AggiungiAccountOspite(Account, S, "anna@example.com", 2, Nothing, E))
        Assert.Equal("user_duplicate", E.CodiceErrore)
        Assert.True(SC.InviaInvito(Account, S, "anna@example.com", E), E.MessaggioErrore)
        Assert.True(SC.RimuoviAccountOspite(Account, S, S.Tabella("SELECT gguid FROM so_localusers WHERE username='bruno@example.com'").Rows(0)(0), E), E.MessaggioErrore)
        Assert.False(SC.InviaInvito(Account, S, "bruno@example.com", E))
    End Sub

    <Fact>
    Public Sub GeocodificaDallIndirizzoEInversa()
        Dim Account As CPocketSell.CSettaggi = NuovoAccount()
        Dim S As CSistema = ApriCloud(Account)
        Dim A = SC.RecuperaGPS(Account, S, "Via Roma 1, Milano", E)
        Assert.True(A IsNot Nothing, E.CodiceErrore & " " & E.MessaggioErrore)
        Assert.Equal("Via Roma 1, Milano", A(0)("formatted").ToString)
        Assert.Equal(A(0)("location").ToString, SC.RecuperaGPS(Account, S, "Via Roma 1, Milano", E)(0)("location").ToString)
        Dim Lat As Double = A(0)("location")("lat"), Lng As Double = A(0)("location")("lng")
        Assert.Equal(MMain.NT.CONVI(Lat) & "," & MMain.NT.CONVI(Lng), SC.RecuperaGPSReverse(Account, S, Lat, Lng, E)(0)("formatted").ToString)
        ' The free edition (a local database with no licence) asks with f=1 and gets the service's limit.
        Assert.Null(SC.RecuperaGPS(Account, Ambiente.NuovoSistema(), "Via Roma 1, Milano", E))
        Assert.Equal("limit", E.CodiceErrore)
    End Sub

    <Fact>
    Public Sub ReportAIMostraLeRigheDellaTabellaNominata()
        Dim Account As CPocketSell.CSettaggi = NuovoAccount()
        Dim S As CSistema = ApriCloud(Account)
        NuovoCliente(S, "Rossi") : NuovoCliente(S, "Bianchi")
        Threading.Thread.Sleep(1100)
        Assert.True(SC.Sincronizza(Account, S, E), E.CodiceErrore & " " & E.MessaggioErrore)
        S.UtentiAI = Mail
        Using F As New Windows.Forms.Form, R As New CReportAI
            F.Controls.Add(R) : F.Show()
            R.Settaggi = New Newtonsoft.Json.Linq.JObject From {{"MODELAI", MMain.ModelloAI_LANVEBEX}, {"KEYAI", "chiave"}, {"DESCDB", "un negozio"}}
            R.TextEdit1.Text = "tutti i clienti"
            GetType(CReportAI).GetMethod("InviaRichiesta", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(R, Nothing)
            Dim T As DataTable = R.Griglia.DataSource
            Assert.Equal({"Bianchi", "Rossi"}, T.Rows.Cast(Of DataRow).Select(Function(x) x("nome").ToString).OrderBy(Function(x) x))
        End Using
    End Sub

    <Fact>
    Public Sub ScriptPubblicatoConservatoDalPortale()
        Dim S As CSistema = Ambiente.NuovoSistema()
        MMain.FM = New FMain
        Dim C = S.CN.CreateCommand()
        C.CommandText = "INSERT INTO so_scriptslua(gguid,eli,ind,tablename,scriptname,scripttype,scriptenable,scriptbody,scriptclient) VALUES (?,0,0,'clienti','saluto',0,1,?,1)"
        C.Parameters.AddWithValue("?", Guid.NewGuid.ToString)
        C.Parameters.AddWithValue("?", MMain.NT.CRIPTA(Newtonsoft.Json.JsonConvert.SerializeObject(New Dictionary(Of String, String) From {{"D-ONE", "0"}, {"BODY", "print('ciao')"}}), ""))
        C.ExecuteNonQuery()
        Using F As New FEditorScriptLUA, T = Rispondi(New Dictionary(Of String, Object) From {{"TITOLO", "Saluto"}, {"DESCRIZIONE", "Dice ciao"}})
            F.Riga = S.Tabella("SELECT * FROM so_scriptslua").Rows(0)
            F.aggiorna()
            F.PremoBottonePOP(Nothing, New DevExpress.XtraBars.ItemClickEventArgs(New DevExpress.XtraBars.BarButtonItem With {.Tag = {"PUBBLICAINDEVELOPER"}}))
        End Using
        Using W As New WebClient
            Dim L = Newtonsoft.Json.Linq.JObject.Parse(W.DownloadString("https://app.service.example/_master/?action=log&type=uploadscript"))
            Dim P = Newtonsoft.Json.Linq.JObject.Parse(L("log").Single()("body").ToString)
            Assert.Equal("Saluto", P("title").ToString)
            Assert.Equal("print('ciao')", Text.Encoding.UTF8.GetString(Convert.FromBase64String(P("scripts")(0)("body").ToString)))
        End Using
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

    ''' <summary>The chat's SQL service (the default) on a database whose question names no table it holds.</summary>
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
            Dim R As Newtonsoft.Json.Linq.JObject = F.CChatAI1.Contenitore.Controls.OfType(Of CChatAITabella).Last.Risposta
            Assert.Equal("OK", R("result").ToString)
            Assert.Equal("sql", R("typeresponse").ToString)
            Assert.True(CBool(R("body")("result")("data")("error")))
            Assert.Contains("names no table", R("body")("result")("data")("error_message").ToString)
        End Using
    End Sub

    ''' <summary>A chat table answer whose 14-digit number is no timestamp keeps the number.</summary>
    <Fact>
    Public Sub LaChatAIMostraUnCodiceDi14Cifre()
        Using T As New CChatAITabella
            T.Risposta = Newtonsoft.Json.Linq.JObject.Parse("{""body"":{""query"":""codici"",""result"":{""result"":""OK"",""data"":{""error"":false,""records"":[{""codice"":12345678901234}]}}}}")
            Dim D As DataTable = T.Griglia.DataSource
            Assert.Equal(12345678901234.0, D.Rows(0)("codice"))
        End Using
    End Sub

    ''' <summary>A cloud database renamed (database editor) to a label with "&amp;" keeps the whole label on the server.</summary>
    <Fact>
    Public Sub DbCloudRinominatoConEtichettaConEcommerciale()
        Dim Account As CPocketSell.CSettaggi = NuovoAccount()
        Dim S As CSistema = SC.CreaDataBasePocketSell(Account.TokenAccount, "Negozio", E)
        Assert.True(S IsNot Nothing, E.CodiceErrore & " " & E.MessaggioErrore)
        Assert.True(SC.RinominaSistema(Account, S, "Rossi & Figli", E), E.CodiceErrore & " " & E.MessaggioErrore)
        Assert.Equal("Rossi & Figli", Newtonsoft.Json.Linq.JObject.Parse(File.ReadAllText(Path.Combine(Dati, "state.json")))("dbs")(S.NomeSistema)("label").ToString)
    End Sub
End Class
