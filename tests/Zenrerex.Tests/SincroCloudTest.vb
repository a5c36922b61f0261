Imports System.Net
Imports Zenrerex

' The cloud sync round trip through CSincro against the server stand-in (stubs/Server, started here
' on port 8899 with its own data folder; setup-ca.sh must have made its authority trusted).
Public Class SincroCloudTest
    Private Function Copia(nome As String, cloud As CSistema) As CSistema
        Dim S As New CSistema With {.Cloud = True, .NomeSistema = cloud.NomeSistema, .NomeUtente = "tester", .TipoDB = CDati.TipoDataBase.Access}
        ' The program's own OleDb connection (the stand-in compiled into it), named through the field.
        S.CN = Activator.CreateInstance(GetType(CSistema).GetField("CN").FieldType)
        S.CN.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Path.Combine(Path.GetTempPath, nome & Guid.NewGuid.ToString("N") & ".mdb")
        S.CN.Open()
        Dim err As New CPocketSell.CErrore
        For Each q In {"CREATE TABLE so_tables (gguid TEXT, tablename TEXT, eli INTEGER, ind INTEGER, tid DOUBLE)",
                         "CREATE TABLE so_fields (gguid TEXT, tablename TEXT, fieldname TEXT, fieldtype INTEGER, param MEMO, eli INTEGER, tid DOUBLE, ind INTEGER)",
                         "CREATE TABLE lo_cleanbox (gguid TEXT, tid DOUBLE, arc INTEGER, ut TEXT, uta TEXT, tablename TEXT, gguidrif TEXT)",
                         "CREATE TABLE lo_settings (param MEMO)",
                         "CREATE TABLE clienti (gguid TEXT, tid DOUBLE, eli INTEGER, arc INTEGER, ut TEXT, uta TEXT, ind INTEGER, nome TEXT)",
                         "INSERT INTO so_tables (gguid, tablename, eli, ind, tid) VALUES ('t1', 'clienti', 0, 1, 0)",
                         "INSERT INTO so_fields (gguid, tablename, fieldname, fieldtype, param, eli, tid, ind) VALUES ('f1', 'clienti', 'nome', 0, '', 0, 0, 1)"}
            Assert.True(S.EseguiSQL(q, err, "T", True), err.MessaggioErrore)
        Next
        Return S
    End Function

    <Fact>
    Public Sub UnRecordFattoInUnaCopiaArrivaNellAltra()
        Dim server = Process.Start(New ProcessStartInfo("mono", """" & Path.GetFullPath("../../../../../stubs/Server/bin/Debug/net48/Server.exe") & """ 8899 """ &
            Path.GetFullPath("../../../../../stubs/Server") & """ """ & Path.Combine(Path.GetTempPath, "zsrv" & Guid.NewGuid.ToString("N")) & """") With {.UseShellExecute = False})
        Try
            Threading.Thread.Sleep(2000)
            MMain.DB = New CDati
            MMain.NT.Proxy = "http://127.0.0.1" : MMain.NT.PortaProxy = "8899"
            WebRequest.DefaultWebProxy = New WebProxy("http://127.0.0.1:8899")
            Dim w As New WebClient
            w.UploadString("https://app.cloud-service.example/_master/?action=user_signup", "{""email"":""t@example.com"",""password"":""" & MMain.NT.ConvertiPassWordPHP("pw") & """,""no_email_confirmation"":true}")
            Dim err As New CPocketSell.CErrore
            Dim SC As New CSincro
            Dim Account As CPocketSell.CSettaggi = SC.LoginServer("t@example.com", "pw", err)
            Assert.NotNull(Account)
            Dim Cloud As CSistema = SC.CreaNuovoCloudZero(Account, "SEED", "Prova", err)
            Assert.NotNull(Cloud)
            Dim A As CSistema = Copia("a", Cloud), B As CSistema = Copia("b", Cloud)

            Assert.True(A.EseguiSQL("INSERT INTO clienti (gguid, tid, eli, arc, ut, uta, ind, nome) VALUES ('g1', " & MMain.NT.NTID & ", 0, 0, 'tester', '', 1, 'Rossi')", err, "T", True))
            Assert.True(New CSincro().Sincronizza(Account, A, err), err.CodiceErrore & " " & err.MessaggioErrore)
            Assert.True(New CSincro().Sincronizza(Account, B, err), err.CodiceErrore & " " & err.MessaggioErrore)
            Assert.Equal("Rossi", B.Tabella("SELECT nome FROM clienti WHERE gguid='g1'").Rows(0)("nome"))

            Assert.True(B.EseguiSQL("DELETE FROM clienti WHERE gguid='g1'", err, "T", True))
            Assert.True(MMain.DB.AggiungiACleanBOX(B, "clienti", "g1", err))
            Assert.True(New CSincro().Sincronizza(Account, B, err), err.MessaggioErrore)
            Assert.True(New CSincro().Sincronizza(Account, A, err), err.MessaggioErrore)
            Assert.Equal(0, A.Tabella("SELECT nome FROM clienti WHERE gguid='g1'").Rows.Count)
        Finally
            server.Kill()
        End Try
    End Sub
End Class
