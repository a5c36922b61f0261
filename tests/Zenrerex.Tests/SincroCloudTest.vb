Imports System.Net
Imports Zenrerex

''' <summary>
''' The cloud sync through CSincro against the services stand-in (stubs/Server, started here on a free
''' port with its own data folder; setup-ca.sh has made its authority trusted).
''' </summary>
Public Class SincroCloudTest
    Private E As New CPocketSell.CErrore

    ''' <summary>Starts the stand-in and points the program's proxy settings at it.</summary>
    Private Function AvviaServer() As Process
        Ambiente.Prepara()
        Dim L As New Sockets.TcpListener(IPAddress.Loopback, 0)
        L.Start() : Dim Porta As Integer = CType(L.LocalEndpoint, IPEndPoint).Port : L.Stop()
        Dim Cartella As String = Path.GetFullPath("../../../../../stubs/Server")
        Dim P As Process = Process.Start(New ProcessStartInfo("mono", """" & Path.Combine(Cartella, "bin/Debug/net48/Server.exe") & """ " & Porta & " """ & Cartella & """ """ &
            Path.Combine(Path.GetTempPath, "zsrv" & Guid.NewGuid.ToString("N")) & """") With {.UseShellExecute = False, .RedirectStandardOutput = True})
        P.StandardOutput.ReadLine() ' the stand-in says it listens
        Task.Run(Function() P.StandardOutput.ReadToEnd())
        MMain.NT.Proxy = "http://127.0.0.1" : MMain.NT.PortaProxy = Porta.ToString
        WebRequest.DefaultWebProxy = New WebProxy("http://127.0.0.1:" & Porta)
        Return P
    End Function

    ''' <summary>A local copy of the cloud database as the first-run wizard makes it, with the user table "clienti".</summary>
    Private Sub CopiaLocale(S As CSistema, Account As CPocketSell.CSettaggi)
        S.Settaggi = Account
        Assert.True(MMain.DB.CreaDataBaseBase(S, Account.NomeAccount, Account.PasswordAccount, True, E), E.CodiceErrore & " " & E.MessaggioErrore)
        Assert.True(S.Cloud)
        Assert.True(MMain.DB.CreaTabella("clienti", S, E), E.MessaggioErrore)
        Assert.True(MMain.DB.SalvaCampo(New CDati.CCampo With {.NomeCampo = "nome", .NomeTabella = "clienti", .EtichettaCampo = "nome", .TipoCampo = CDati.TipoCampo.Testo}, S, E, False), E.MessaggioErrore)
    End Sub

    <Fact>
    Public Sub UnRecordViaggiaTraDueCopieDelCloud()
        Dim Proxy As IWebProxy = WebRequest.DefaultWebProxy
        Dim Server As Process = AvviaServer()
        Try
            Dim SC As New CSincro, Mail As String = "t" & Guid.NewGuid.ToString("N").Substring(0, 8) & "@example.com"
            Assert.True(SC.CreaAccountPocketSell(Mail, "segreta", New Dictionary(Of String, Object), E) IsNot Nothing, E.CodiceErrore & " " & E.MessaggioErrore)
            Assert.True(SC.AggiungiAccountPocketSell(Mail, "segreta", E), E.CodiceErrore & " " & E.MessaggioErrore)
            Dim Account As CPocketSell.CSettaggi = MMain.NT.AccountMCP(Mail)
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

            ' A wrong password is refused with the service's code; a package not paid is not released.
            Assert.Null(SC.LoginServer(Mail, "sbagliata", E))
            Assert.Equal("not_logged", E.CodiceErrore)
            Assert.False(SC.MarcaPacchettoMyNiosUsato(Account, "pacchetto-non-pagato", E))
            Assert.Equal("E272", E.CodiceErrore)

            ' The AI chat's request: the stand-in answers in the shape the chat reads.
            MMain.NT.Sistema = A : MMain.NT.AccountAttuale = Mail
            Dim Risposta = New COpenAIZenrerex().sendrequest("general", "Quanti clienti?", "")
            Assert.Equal("OK", Risposta("result").ToString)
            Assert.Equal("general", Risposta("typeresponse").ToString)
        Finally
            Server.Kill()
            MMain.NT.Proxy = "" : WebRequest.DefaultWebProxy = Proxy
        End Try
    End Sub
End Class
