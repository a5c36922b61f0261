Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

Partial Friend Class CSincro

    ''' <summary>
    ''' The core cloud sync. Sends the table and field definitions changed locally since TID and
    ''' those pending in lo_syncbox (Estrai_SynTabelle, Estrai_SynCampi), the tables and fields deleted
    ''' (lo_cleanbox '1' and '2') and the rows changed since TID (Estrai_SynBOX: rows with tid >= TID
    ''' and the deletions in lo_cleanbox) with SpedisciBlocco, then takes the server's changes since
    ''' TIDServer in blocks of RigheSYNC rows with RiceviBlocco: the definitions of the first block
    ''' are installed as a package installs them (a missing table is created, a missing column
    ''' added), then the rows are written into the local tables; a local row newer than the server's
    ''' is kept. TID -1 means the system's own TID and TIDServer, 0 a full sync. resync is set when
    ''' the server asks for a full download.
    ''' </summary>
    Private Function Sincronizza(ByVal Settaggi As CPocketSell.CSettaggi, ByVal Sistema As CSistema, ByRef errore As CPocketSell.CErrore, ByRef resync As Boolean, ByVal TID As Double, ByVal NavEtichetta As DevExpress.XtraBars.Navigation.NavButton, ByVal BarraEtichetta As DevExpress.XtraBars.Navigation.TileNavPane, ByVal Invisibile As Boolean) As Boolean
        errore.Reset()
        resync = False
        MMain.NT.SINCRONIZZO = True
        Try
            Dim TIDInizio As Double = NT.NTID
            Dim TIDRicevi As Double = If(TID = -1, Sistema.TIDServer, TID)
            If TID = -1 Then TID = Sistema.TID

            'INVIO
            ' The definitions changed since TID go as the rows do, whatever VerSync says: the tables a new
            ' database already has when it first syncs are not in lo_syncbox. Each extraction resets errore,
            ' so the next one runs only when the last one worked.
            Dim Tabelle As List(Of Object) = Estrai_SynTabelle(Sistema, TID, True, errore)
            Dim Campi As List(Of Object) = If(IsNothing(Tabelle), Nothing, Estrai_SynCampi(Sistema, TID, True, errore))
            Dim TabelleEliminate As List(Of Object) = If(IsNothing(Campi), Nothing, Estrai_DelSynTabelle(Sistema, errore))
            Dim CampiEliminati As List(Of Object) = If(IsNothing(TabelleEliminate), Nothing, Estrai_DelSynCampi(Sistema, errore))
            Dim Righe As List(Of Object) = If(IsNothing(CampiEliminati), Nothing, Estrai_SynBOX(Sistema, TID, errore, NavEtichetta, BarraEtichetta))
            If IsNothing(Righe) Then
                MMain.NT.SINCRONIZZO = False
                Return False
            End If
            Dim Valori As New Dictionary(Of String, Object) From {{"tables", Tabelle}, {"fields", Campi}, {"del_tables", TabelleEliminate}, {"del_fields", CampiEliminati}, {"sync_box", Righe}}
            If IsNothing(SpedisciBlocco(Settaggi, Sistema, Valori, TID, False, errore)) Then Return False
            ContaSYNC_Upload = Righe.Count
            ' The definitions pending in lo_syncbox are sent: their entries go.
            If Not EseguiParametri(Sistema, "DELETE FROM lo_syncbox WHERE tablename='so_tables' OR tablename='so_fields'", errore) Then
                MMain.NT.SINCRONIZZO = False
                Return False
            End If
            ' The files changed since TID (lo_file rows, read as RecuperaFile reads them) go up, one POST each.
            For Each RigaFile As DataRow In TabellaParametri(Sistema, "SELECT tablename,gguidrif FROM lo_file WHERE tid >= ?", TID).Rows
                Dim Contenuto As Byte() = MMain.DB.RecuperaFile(Sistema, RigaFile("tablename").ToString, RigaFile("gguidrif").ToString)
                If Not IsNothing(Contenuto) AndAlso Not InviaFile(Settaggi, Sistema, RigaFile("tablename").ToString, RigaFile("gguidrif").ToString, Contenuto, errore) Then
                    MMain.NT.SINCRONIZZO = False
                    Return False
                End If
            Next

            'RICEZIONE
            Dim Tipi As New Dictionary(Of String, Dictionary(Of String, CDati.TipoCampo))
            Dim TIDServer As Double = -1
            ContaSYNC = 0
            Dim Elenco As JArray
            Do
                Dim Blocco As Dictionary(Of String, Object) = RiceviBlocco(Settaggi, Sistema, TIDRicevi, ContaSYNC, errore)
                If IsNothing(Blocco) Then Return False
                If Blocco.ContainsKey("resync") AndAlso CBool(Blocco("resync")) Then resync = True
                If TIDServer = -1 Then TIDServer = CDbl(Blocco("tid_server"))
                TotaleRigheSYNC = CSng(Blocco("total"))
                If ContaSYNC = 0 AndAlso Blocco.ContainsKey("tables") Then
                    Dim Definizioni As New Dictionary(Of String, Object) From {{"tables", Blocco("tables")}, {"fields", Blocco("fields")}}
                    If Not InstallaPacchetto(Settaggi, Sistema, False, Definizioni, False, False, False, False, errore, Nothing, Nothing, False) Then
                        MMain.NT.SINCRONIZZO = False
                        Return False
                    End If
                End If
                If ContaSYNC = 0 AndAlso Blocco.ContainsKey("users") Then
                    For Each Utente As JObject In CType(Blocco("users"), JArray)
                        If Not ControllaEsistenzaUtenteLocale(Sistema, Utente, "", errore) Then
                            MMain.NT.SINCRONIZZO = False
                            Return False
                        End If
                    Next
                End If
                Elenco = CType(Blocco("sync_box"), JArray)
                For Each Riga As JObject In Elenco
                    If Not ScriviRigaSynBOX(Sistema, Riga, Tipi, errore) Then
                        MMain.NT.SINCRONIZZO = False
                        Return False
                    End If
                    ContaSYNC_Download += 1
                Next
                ContaSYNC += Elenco.Count
                If Not IsNothing(NavEtichetta) And Not IsNothing(BarraEtichetta) And Not Invisibile Then
                    NavEtichetta.Caption = NT.TR("SYNC") & " (" & ContaSYNC & "/" & TotaleRigheSYNC & ")"
                End If
            Loop While Elenco.Count > 0 And ContaSYNC < TotaleRigheSYNC

            'CHIUSURA: the deletions sent (rows, tables and fields) are done, the counters move on
            If Not EseguiParametri(Sistema, "DELETE FROM lo_cleanbox WHERE tid < ?", errore, TIDInizio) Then
                MMain.NT.SINCRONIZZO = False
                Return False
            End If
            Sistema.TID = TIDInizio
            Sistema.TIDServer = TIDServer
            Sistema.TIDRecord = TIDInizio
            If Not Sistema.SalvaSettaggi(errore) Then
                MMain.NT.SINCRONIZZO = False
                Return False
            End If
            MMain.DB.DASINCRONIZZARE = False
        Catch ex As Exception
            errore.CodiceErrore = "E076S"
            errore.MessaggioErrore = ex.Message
            MMain.NT.SINCRONIZZO = False
            Return False
        End Try
        MMain.NT.SINCRONIZZO = False
        Return True
    End Function

    ''' <summary>
    ''' Writes one sync_box item from the server: "delete" removes the row, "insert" adds it or
    ''' updates it unless the local row is newer. Values are typed by the local columns; dates come
    ''' as yyyyMMddHHmmss numbers and encrypted fields are decrypted. Tables not in the local
    ''' system (nor among the definitions received before) are skipped. What is written goes into
    ''' ListaNuoviDati/ListaAggiornamentiDati/ListaEliminatiDati for the main window's refresh. Errors are E076W.
    ''' </summary>
    Private Function ScriviRigaSynBOX(ByVal Sistema As CSistema, ByVal Riga As JObject, ByVal Tipi As Dictionary(Of String, Dictionary(Of String, CDati.TipoCampo)), ByRef errore As CPocketSell.CErrore) As Boolean
        Try
            Dim NomeTabella As String = Riga("tablename").ToString
            Dim GGUID As String = Riga("gguid").ToString
            Dim Esistente As DataTable = TabellaParametri(Sistema, "SELECT * FROM [" & NomeTabella & "] WHERE gguid=?", GGUID)
            If IsNothing(Esistente) Then Return True
            If Riga("command").ToString = "delete" Then
                If Esistente.Rows.Count > 0 Then ListaEliminatiDati.Add(New List(Of String) From {NomeTabella, GGUID})
                Return EseguiParametri(Sistema, "DELETE FROM [" & NomeTabella & "] WHERE gguid=?", errore, GGUID)
            End If
            Dim Valori As Dictionary(Of String, Object) = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(Riga("cvalues").ToString)
            If Esistente.Rows.Count > 0 AndAlso Valori.ContainsKey("tid") AndAlso Not IsDBNull(Esistente.Rows(0)("tid")) AndAlso CDbl(Esistente.Rows(0)("tid")) >= CDbl(Valori("tid")) Then Return True
            If Not Tipi.ContainsKey(NomeTabella) Then Tipi.Add(NomeTabella, Sistema.ElencoTipoCampi(NomeTabella))
            Dim Campi As New List(Of String)
            Dim Parametri As New List(Of Object)
            For Each Colonna As DataColumn In Esistente.Columns
                If Not Valori.ContainsKey(Colonna.ColumnName) Or Colonna.DataType Is GetType(Byte()) Then Continue For
                Dim Valore As Object = Valori(Colonna.ColumnName)
                If Tipi(NomeTabella).ContainsKey(Colonna.ColumnName) AndAlso Tipi(NomeTabella)(Colonna.ColumnName) = CDati.TipoCampo.Data Then
                    Valore = If(IsNothing(Valore) OrElse Val(Valore.ToString) = 0, Nothing, NT.NumToTid(CDbl(Valore), True))
                ElseIf CampiCriptati.Contains(NomeTabella & "|" & Colonna.ColumnName) AndAlso Not IsNothing(Valore) Then
                    Valore = DECripta(Valore.ToString)
                End If
                If IsNothing(Valore) OrElse (Colonna.DataType IsNot GetType(String) AndAlso Valore.ToString = "") Then
                    Valore = DBNull.Value
                Else
                    Valore = Convert.ChangeType(Valore, Colonna.DataType, Globalization.CultureInfo.InvariantCulture)
                End If
                If Esistente.Rows.Count > 0 AndAlso Tipi(NomeTabella).ContainsKey(Colonna.ColumnName) AndAlso {CDati.TipoCampo.Immagine, CDati.TipoCampo.File, CDati.TipoCampo.Firma}.Contains(Tipi(NomeTabella)(Colonna.ColumnName)) Then
                    ' A file changed or removed elsewhere: the local copy of the old one goes, so the field downloads the new one.
                    Dim GGUIDFile As String = ""
                    If ConfrontaFile(Sistema, NomeTabella, Colonna.ColumnName, GGUID, If(IsDBNull(Valore), "", Valore.ToString), GGUIDFile) <> ConfrontoFile.Nessuna AndAlso Esistente.Rows(0)(Colonna.ColumnName).ToString <> "" Then
                        GGUIDFile = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(Replace(Esistente.Rows(0)(Colonna.ColumnName).ToString, "\", "\\"))("gguidfile").ToString
                        If Not EseguiParametri(Sistema, "DELETE FROM lo_file WHERE gguidrif=?", errore, GGUIDFile) Then Return False
                    End If
                End If
                Campi.Add("[" & Colonna.ColumnName & "]")
                Parametri.Add(Valore)
            Next
            If Campi.Count = 0 Then Return True
            Call If(Esistente.Rows.Count > 0, ListaAggiornamentiDati, ListaNuoviDati).Add(New List(Of String) From {NomeTabella, GGUID})
            If Esistente.Rows.Count = 0 Then
                Return EseguiParametri(Sistema, "INSERT INTO [" & NomeTabella & "] (" & String.Join(",", Campi) & ") VALUES (" & String.Join(",", Campi.Select(Function(c) "?")) & ")", errore, Parametri.ToArray)
            End If
            Parametri.Add(GGUID)
            Return EseguiParametri(Sistema, "UPDATE [" & NomeTabella & "] SET " & String.Join(",", Campi.Select(Function(c) c & "=?")) & " WHERE gguid=?", errore, Parametri.ToArray)
        Catch ex As Exception
            errore.CodiceErrore = "E076W"
            errore.MessaggioErrore = ex.Message
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Sends one file of a file, image or signature field (action file_upload) under its gguid, the bytes as the
    ''' POST's body, as the program's other uploads go. A "KO" answer gives its code and message, a failed call E076F.
    ''' </summary>
    Private Function InviaFile(ByVal Settaggi As CPocketSell.CSettaggi, ByVal Sistema As CSistema, ByVal NomeTabella As String, ByVal GGUIDRif As String, ByVal Contenuto As Byte(), ByRef errore As CPocketSell.CErrore) As Boolean
        Try
            Dim req As Net.HttpWebRequest = MMain.NT.CreaConnessioneHTTP("https://app.sync-service.example/_sync/?action=file_upload&token=" & Settaggi.TokenAccount & "&db=" & Sistema.NomeSistema & "&dos=Windows&dmodel=desktop&gguid=" & GGUIDRif & "&tablename=" & NomeTabella & "&system=" & LCase(MMain.SiglaProgramma))
            req.ContentType = "application/octet-stream"
            req.Method = "POST"
            req.ContentLength = Contenuto.Length
            Using s As IO.Stream = req.GetRequestStream()
                s.Write(Contenuto, 0, Contenuto.Length)
            End Using
            Using risposta As Net.HttpWebResponse = req.GetResponse(), resr As New IO.StreamReader(risposta.GetResponseStream, System.Text.Encoding.Default)
                Dim jsonj As Dictionary(Of String, Object) = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(resr.ReadToEnd)
                If jsonj("result") = "KO" Then
                    errore.CodiceErrore = jsonj("code")
                    errore.MessaggioErrore = jsonj("message")
                    Return False
                End If
            End Using
        Catch ex As Exception
            errore.CodiceErrore = "E076F"
            errore.MessaggioErrore = ex.Message
            Return False
        End Try
        Return True
    End Function

    ' Runs SQL with ? parameters on the system's connection, without queueing it for the next sync.
    Private Function EseguiParametri(ByVal Sistema As CSistema, ByVal StringaSQL As String, ByRef errore As CPocketSell.CErrore, ParamArray Valori() As Object) As Boolean
        Try
            Using CMD As New OleDb.OleDbCommand(StringaSQL, Sistema.CN)
                For Each Valore As Object In Valori
                    CMD.Parameters.AddWithValue("?", Valore)
                Next
                CMD.ExecuteNonQuery()
            End Using
        Catch ex As Exception
            errore.CodiceErrore = "E076X"
            errore.MessaggioErrore = ex.Message & " (" & StringaSQL & ")"
            Return False
        End Try
        Return True
    End Function

    ' A query with ? parameters; Nothing when it fails (e.g. the table is not in this system).
    Private Function TabellaParametri(ByVal Sistema As CSistema, ByVal StringaSQL As String, ParamArray Valori() As Object) As DataTable
        Try
            Using CMD As New OleDb.OleDbCommand(StringaSQL, Sistema.CN)
                For Each Valore As Object In Valori
                    CMD.Parameters.AddWithValue("?", Valore)
                Next
                Dim Tabella As New DataTable
                Dim DA As New OleDb.OleDbDataAdapter(CMD)
                DA.Fill(Tabella)
                Return Tabella
            End Using
        Catch ex As Exception
            Return Nothing
        End Try
    End Function
End Class
