' Exchanges synchronization data in blocks with a remote HTTP service and, when asked, wipes and
' rebuilds the local data. RiceviBlocco posts a placeholder JSON body and reads back one block of
' data. SpedisciBlocco posts a caller-supplied dictionary instead. Both build the same query
' string and return the decoded reply. On a "KO" reply or any exception they fill the ByRef
' errore, clear NT.SINCRONIZZO and return Nothing. The public Sincronizza loads the encrypted
' field list and runs the eight-argument overload. If resync is True afterwards, it clears the
' local tables and files, zeroes the TID counters and runs the overload again from TID 0.
Imports System.IO
Imports System.Text
Imports Newtonsoft
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports System.Net

Partial Friend Class CSincro

    ''' <summary>
    ''' Fetches one block, sending ContaRighe as partial_from and the class field RigheSYNC as
    ''' partial. Callers only need to test the result for Nothing, because failures are reported
    ''' through errore.
    ''' </summary>
    Private Function RiceviBlocco(ByVal Settaggi As CPocketSell.CSettaggi, ByVal Sistema As CSistema, ByVal TID As Double, ByVal ContaRighe As Single, ByRef errore As CPocketSell.CErrore) As Dictionary(Of String, Object)
        Try
            ' This is a process-wide setting, so it also affects every later request in the
            ' application. With it off, the body is sent without waiting for a 100-Continue reply.
            ServicePointManager.Expect100Continue = False
            Dim utente As String = "0"

            ' VB Or evaluates all three tests. Any one of admin options, a SQL Server database or
            ' a non-empty sync token makes users=1.
            If Sistema.OpzioniAdmin = True Or Sistema.TipoDB = CDati.TipoDataBase.SQLServer Or Sistema.TokenSync <> "" Then
                utente = "1"
            End If

            Dim token As String = ""
            ' A non-empty system sync token takes precedence over the account token.
            If Sistema.TokenSync <> "" Then
                token = Sistema.TokenSync
            Else
                token = Settaggi.TokenAccount
            End If
            Dim url As String = ""
            ' The debug URL differs only by the XDEBUG_SESSION_START parameter.
            If MMain.DebugMode = False Then
                url = "https://app.sync.example/_sync/?action=sync_all&token=" & token & "&db=" & Sistema.NomeSistema & "&tid_sync=" & TID & "&dos=Windows&dmodel=desktop&partial=" & RigheSYNC.ToString & "&partial_from=" & ContaRighe.ToString & "&system=" & LCase(MMain.SiglaProgramma) & "&users=" & utente & "&lang=" & LCase(MMain.NT.Lingua)
            Else
                url = "https://app.sync.example/_sync/?action=sync_all&XDEBUG_SESSION_START=session_name&token=" & token & "&db=" & Sistema.NomeSistema & "&tid_sync=" & TID & "&dos=Windows&dmodel=desktop&partial=" & RigheSYNC.ToString & "&partial_from=" & ContaRighe.ToString & "&system=" & LCase(MMain.SiglaProgramma) & "&users=" & utente & "&lang=" & LCase(MMain.NT.Lingua)
            End If
            Dim request As HttpWebRequest = MMain.NT.CreaConnessioneHTTP(url)

            request.ContentType = "application/json"
            request.Method = "POST"
            'Forzo il JSON a essere un array
            Dim obj As New Dictionary(Of String, Object)
            ' The body serializes to {"XXX":[""]}, so the POST is never empty.
            Dim VettOggetti As New List(Of String)
            VettOggetti.Add("")
            obj.Add("XXX", VettOggetti)

            Dim byteArray As Byte() = Encoding.UTF8.GetBytes(JsonConvert.SerializeObject(obj))
            ' ContentLength must be the UTF-8 byte count, which exceeds the character count when
            ' the text has multibyte characters.
            request.ContentLength = byteArray.Length
            Dim dataStream As Stream = request.GetRequestStream()
            dataStream.Write(byteArray, 0, byteArray.Length)
            dataStream.Close()

            ' A non-success HTTP status makes GetResponse throw a WebException, which lands in the
            ' Catch below.
            Dim response As HttpWebResponse = DirectCast(request.GetResponse(), HttpWebResponse)
            Dim reader As StreamReader = Nothing
            Dim result As Dictionary(Of String, Object) = Nothing
            Try
                reader = New StreamReader(response.GetResponseStream(), System.Text.Encoding.UTF8)
                ' Nested JSON objects and arrays arrive as Json.NET JObject/JArray values inside
                ' the dictionary, not as further dictionaries.
                result = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(reader.ReadToEnd())
            Finally
                If reader IsNot Nothing Then reader.Close()
                response.Close()
            End Try

            reader.Close()
            response.Close()

            reader.Dispose()
            response.Dispose()
            dataStream.Dispose()
            dataStream = Nothing
            response = Nothing

            ' The comparison is late-bound on an Object. A reply without a "result" key, or a JSON
            ' null body, throws here and is reported as E076D.
            If result("result") = "KO" Then
                errore.CodiceErrore = result("code")
                errore.MessaggioErrore = result("message")
                MMain.NT.SINCRONIZZO = False
                Return Nothing
            Else
                Return result
            End If
        Catch ex As Exception
            ' Network, HTTP, parsing and missing-key failures all end here with the exception
            ' text, the same way a KO reply does.
            errore.CodiceErrore = "E076D"
            errore.MessaggioErrore = ex.Message
            MMain.NT.SINCRONIZZO = False
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Uploads Valori as the JSON body. Failures are reported as E076C rather than E076D.
    ''' </summary>
    Private Function SpedisciBlocco(ByVal Settaggi As CPocketSell.CSettaggi, ByVal Sistema As CSistema, ByVal Valori As Dictionary(Of String, Object), ByVal TID As Double, ByVal InvioParziale As Boolean, ByRef errore As CPocketSell.CErrore) As Dictionary(Of String, Object)
        Try
            ServicePointManager.Expect100Continue = False
            Dim utente As String = "0"

            If Sistema.OpzioniAdmin = True Or Sistema.TipoDB = CDati.TipoDataBase.SQLServer Or Sistema.TokenSync <> "" Then
                utente = "1"
            End If

            Dim token As String = ""
            If Sistema.TokenSync <> "" Then
                token = Sistema.TokenSync
            Else
                token = Settaggi.TokenAccount
            End If
            Dim url As String = ""
            ' CONVBO converts InvioParziale for the partial_send parameter.
            url = "https://app.sync.example/_sync/?action=sync_all&token=" & token & "&db=" & Sistema.NomeSistema & "&tid_sync=" & TID & "&dos=Windows&dmodel=desktop&partial_send=" & MMain.NT.CONVBO(InvioParziale) & "&system=" & LCase(MMain.SiglaProgramma) & "&users=" & utente & "&lang=" & LCase(MMain.NT.Lingua)
            ' A full (non-partial) send also asks for the first block of the reply, starting at
            ' row 0.
            If InvioParziale = False Then
                url &= "&partial=" & RigheSYNC.ToString & "&partial_from=0"
            End If
            Dim request As HttpWebRequest = MMain.NT.CreaConnessioneHTTP(url)

            request.ContentType = "application/json"
            request.Method = "POST"

            ' Json.NET writes the dictionary as a JSON object keyed by its string keys.
            Dim byteArray As Byte() = Encoding.UTF8.GetBytes(JsonConvert.SerializeObject(Valori))
            request.ContentLength = byteArray.Length
            Dim dataStream As Stream = request.GetRequestStream()
            dataStream.Write(byteArray, 0, byteArray.Length)
            dataStream.Close()

            Dim response As HttpWebResponse = DirectCast(request.GetResponse(), HttpWebResponse)
            Dim reader As StreamReader = Nothing
            Dim result As Dictionary(Of String, Object) = Nothing
            Try
                reader = New StreamReader(response.GetResponseStream(), System.Text.Encoding.UTF8)
                result = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(reader.ReadToEnd())
            Finally
                If reader IsNot Nothing Then reader.Close()
                response.Close()
            End Try

            reader.Close()
            response.Close()

            reader.Dispose()
            response.Dispose()
            dataStream.Dispose()
            dataStream = Nothing
            response = Nothing

            If result("result") = "KO" Then
                errore.CodiceErrore = result("code")
                errore.MessaggioErrore = result("message")
                MMain.NT.SINCRONIZZO = False
                Return Nothing
            Else
                Return result
            End If
        Catch ex As Exception
            errore.CodiceErrore = "E076C"
            errore.MessaggioErrore = ex.Message
            MMain.NT.SINCRONIZZO = False
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Returns False as soon as any step fails, leaving errore filled by that step.
    ''' </summary>
    Public Function Sincronizza(ByVal Settaggi As CPocketSell.CSettaggi, ByVal Sistema As CSistema, ByRef errore As CPocketSell.CErrore, Optional ByVal TID As Double = -1, Optional ByVal NavEtichetta As DevExpress.XtraBars.Navigation.NavButton = Nothing, Optional ByVal BarraEtichetta As DevExpress.XtraBars.Navigation.TileNavPane = Nothing, Optional ByVal Invisibile As Boolean = False) As Boolean
        ' CreateDES runs only when at least one encrypted field is reported for this system.
        CampiCriptati = MMain.DB.RecuperaCampiCriptati(Sistema)
        If CampiCriptati.Count > 0 Then
            CreateDES(Sistema)
        End If
        Dim resync As Boolean = False
        ' The overload reports through resync whether the local data must be rebuilt.
        If Sincronizza(Settaggi, Sistema, errore, resync, TID, NavEtichetta, BarraEtichetta, Invisibile) = False Then
            Return False
        End If
        If resync Then
            ' Every table named in so_tables.tablename is emptied, then the fixed tables. The
            ' first failing DELETE returns False, and tables already emptied stay empty.
            Dim tbTab As DataTable = Sistema.Tabella("SELECT * FROM so_tables")
            For Each riga As DataRow In tbTab.Rows
                If Sistema.EseguiSQL("DELETE FROM " & riga("tablename"), errore, "ALLRES", True) = False Then
                    Return False
                End If
            Next
            If Sistema.EseguiSQL("DELETE FROM so_users", errore, "ALLRES", True) = False Then
                Return False
            End If
            If Sistema.EseguiSQL("DELETE FROM lo_cleanbox", errore, "ALLRES", True) = False Then
                Return False
            End If
            If Sistema.EseguiSQL("DELETE FROM lo_cleanfile", errore, "ALLRES", True) = False Then
                Return False
            End If
            ' Stored files are named gguidrif plus ".filenios4" in the save folder. They are
            ' removed before lo_file is emptied because its rows are needed to find them. A file
            ' that cannot be deleted is skipped silently.
            If Sistema.PercorsoSalvataggioFile <> "" Then
                Dim lofile As DataTable = Sistema.Tabella("SELECT * FROM lo_file")
                For Each lo As DataRow In lofile.Rows
                    Try
                        If IO.File.Exists(Sistema.PercorsoSalvataggioFile & "\" & lo("gguidrif") & ".filenios4") Then
                            IO.File.Delete(Sistema.PercorsoSalvataggioFile & "\" & lo("gguidrif") & ".filenios4")
                        End If
                    Catch ex As Exception

                    End Try
                Next
            End If
            If Sistema.EseguiSQL("DELETE FROM lo_file", errore, "ALLRES", True) = False Then
                Return False
            End If
            ' Zeroing the three counters makes the second pass request everything from the start.
            ' DASINCRONIZZARE and SINCRONIZZO are set so the overload runs as a fresh
            ' synchronization.
            Sistema.TID = 0
            Sistema.TIDRecord = 0
            Sistema.TIDXFile = 0
            MMain.DB.DASINCRONIZZARE = True
            MMain.NT.SINCRONIZZO = False
            ' resync is not tested after this call, so one Sincronizza call performs at most one
            ' wipe.
            If Sincronizza(Settaggi, Sistema, errore, resync, 0, NavEtichetta, BarraEtichetta, Invisibile) = False Then
                Return False
            End If
        End If
        Return True
    End Function
    ''' <summary>
    ''' Names the possible outcomes when a local file is compared with the remote one.
    ''' </summary>
    Private Enum ConfrontoFile
        Nessuna
        Uguali
        EliminaLocale
        InviaFile
        ScaricaFile
    End Enum
    ''' <summary>
    ''' Describes a table to recalculate: its name, field names, child tables and parameters.
    ''' </summary>
    Public Structure DatTabellaRicalcolo
        Dim NomeTabella As String
        Dim NomiCampi As List(Of String)
        Dim SottoTabella As List(Of String)
        Dim Parametri As Dictionary(Of String, Object)
    End Structure
    ''' <summary>
    ''' Holds one row to recalculate in reverse, whether it was deleted, and its child tables with
    ''' their data.
    ''' </summary>
    Public Structure DatRicalcoloInverso
        Dim NomeTabella As String
        Dim NomiCampi As List(Of String)
        Dim Riga As DataRow
        Dim Eliminato As Boolean
        Dim Parametri As Dictionary(Of String, Object)
        ''' <summary>
        ''' Pairs a child table name with its loaded DataTable, collected in SottoTabelle.
        ''' </summary>
        Structure DatSottoRicalcoloInverso
            Dim NomeTabella As String
            Dim Tabella As DataTable
        End Structure
        Dim SottoTabelle As List(Of DatSottoRicalcoloInverso)
        Dim GGUIDSotto As List(Of String)
    End Structure
End Class
