' Uploads a user package to a remote service and records the result locally, and gathers the rows
' a field definition depends on so they can go into such a package. InviaPacchettoMyIxrirex asks
' for a package name, reuses the identifier of an existing so_my row with that name, posts the
' JSON-serialised data over HTTP, and replaces the so_my row with the package the service returns.
' EstraiCampo reads a field's so_fields rows and, depending on field type, pulls in counters,
' trees, lists or whole nested tables through EstraiAlbero and EstraiTabella. The class-level
' TabelleEstratte list is shared across calls, so a list or table already recorded is skipped on
' every later call on the same instance.
Imports System.Data.OleDb
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports System.Net
Imports System.Text
Imports System.IO
Partial Friend Class CSincro

#Region "Variabili"

#End Region

#Region "Metodi"

    ''' <summary>
    ''' Returns True on success or when the user cancels the name prompt, and False when the user
    ''' declines to overwrite, the service reports an error, the delete fails, or any exception is
    ''' raised; in each False case except the refusal, errore carries the code and message.
    ''' </summary>
    Public Function InviaPacchettoMyIxrirex(Settaggi As CPocketSell.CSettaggi, Sistema As CSistema, NomePacchettoDefault As String, Dati As Dictionary(Of String, Object), TipoPacchetto As Integer, ByRef errore As CPocketSell.CErrore) As Boolean

        errore.Reset()

        Try

            Dim NomePacchetto As String = MMain.NT.CINPUT(Replace(MMain.NT.TR("INSERTNAMEPKMYNIOS"), "*s*", MMain.SiglaProgramma), NomePacchettoDefault, False)

            ' An empty name ends the method as a success without contacting the service or
            ' touching the database.
            If NomePacchetto = "" Then
                Return True
            End If

            ' The connection is created lazily from the stored connection string, with the volume
            ' placeholder substituted, and is reopened below if it exists but is closed (state 0
            ' is ConnectionState.Closed).
            If IsNothing(Sistema.CN) Then
                Sistema.CN = New OleDbConnection
                Sistema.CN.ConnectionString = Replace(Sistema.StringaDataBase, "**VOLUME**", MMain.NT.VolumeProgramma)
                Sistema.CN.Open()
            End If

            If Sistema.CN.State = 0 Then
                Sistema.CN.Open()
            End If


            Dim dt As DataTable = Sistema.Tabella("SELECT * FROM so_my WHERE name='" & MMain.NT.CONVAP(NomePacchetto) & "'")

            ' A new identifier is used for a new name; when a row with this name already exists
            ' and the user confirms, its gguid replaces it, so the upload targets the same package
            ' on the service.
            Dim GGUIDPacchetto As String = Guid.NewGuid().ToString()
            If dt.Rows.Count > 0 Then
                If MMain.NT.CBOX(MMain.NT.TR("PKMYNIOSEXIST"), FMessaggio.TipoPulsanti.SINO, FMessaggio.TipoIcona.Domanda, "OK") = FMessaggio.TipoMessaggio.No Then
                    Return False
                Else
                    GGUIDPacchetto = dt.Rows(0).Item("gguid")
                End If
            End If

            ' Create a request for the URL. 

            System.Net.ServicePointManager.Expect100Continue = False

            Dim InvioJson As String = ""


            'IL FILE IN POCKETSELL
            If Not MMain.DebugMode Then
                ' The query string carries the account token, program code, escaped account name,
                ' package gguid, escaped name, system seed, a released flag and the package type;
                ' the data itself goes in the request body.
                InvioJson = "https://app.packages.example/_master/?action=mynios_package_upload&token=" & Settaggi.TokenAccount & "&system=" & LCase(MMain.SiglaProgramma) & "&user_mail=" & Uri.EscapeDataString(Settaggi.NomeAccount) & "&gguid=" & GGUIDPacchetto & "&name=" & Uri.EscapeDataString(NomePacchetto) & "&seed=" & Sistema.Seme & "&released=1" & "&type=" & TipoPacchetto.ToString
            Else
                InvioJson = "https://app.packages.example/_master/?action=mynios_package_upload&token=" & Settaggi.TokenAccount & "&system=" & LCase(MMain.SiglaProgramma) & "&user_mail=" & Uri.EscapeDataString(Settaggi.NomeAccount) & "&gguid=" & GGUIDPacchetto & "&name=" & Uri.EscapeDataString(NomePacchetto) & "&seed=" & Sistema.Seme & "&released=1" & "&type=" & TipoPacchetto.ToString
            End If

            Dim httpWR As HttpWebRequest = MMain.NT.CreaConnessioneHTTP(InvioJson)
            httpWR.ContentType = "application/json"
            httpWR.Method = "POST"


            ' ContentLength must be the UTF-8 byte count, not the string length, or non-ASCII
            ' characters would truncate or overrun the body.
            Dim StringaJsonInBytes As Byte() = Encoding.UTF8.GetBytes(JsonConvert.SerializeObject(Dati))
            httpWR.ContentLength = StringaJsonInBytes.Length
            Dim StreamDati As Stream = httpWR.GetRequestStream()
            StreamDati.Write(StringaJsonInBytes, 0, StringaJsonInBytes.Length)
            StreamDati.Close()

            Dim httpResponse As HttpWebResponse = httpWR.GetResponse()
            ' The reply is decoded as UTF-8.
            Dim reader As New StreamReader(httpResponse.GetResponseStream(), System.Text.Encoding.UTF8)

            ' Newtonsoft turns nested JSON objects into JObject when the target value type is
            ' Object, which is why the package entry is read as a JObject further down.
            Dim jsonDati As Dictionary(Of String, Object) = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(reader.ReadToEnd)

            reader.Close()
            httpResponse.Close()

            reader.Dispose()
            httpResponse.Dispose()

            httpResponse = Nothing
            StreamDati.Dispose()

            StreamDati = Nothing


            ' A missing error key, or a missing error_code or error_message when the flag is true,
            ' raises an exception that ends in the E065 branch.
            If CBool(jsonDati("error")) Then

                errore.CodiceErrore = jsonDati("error_code")
                errore.MessaggioErrore = jsonDati("error_message")
                Return False
            End If


            'ora salvo il pacchetto nella tabella so_my del sistema
            Dim Riga As JObject = jsonDati("package")

            ' JObject.Add throws if the property already exists, so a reply that already contains
            ' installed or updated also ends in the E065 branch.
            Riga.Add("installed", False)
            Riga.Add("updated", True)

            ' The old row with the returned gguid is removed first, so the insert below acts as a
            ' replace rather than producing a duplicate.
            If Not Sistema.EseguiSQL("DELETE FROM so_my WHERE gguid='" & MMain.NT.CONVAP(Riga("gguid").ToString) & "'", errore, "146", False) Then
                Return False
            End If


            ' The value fetched here is written into the ind column of the new row.
            Dim IndVirtuale As Integer = MMain.DB.RecuperaIND("so_my", Sistema)
            ' The column list and the VALUES list must stay in the same order; both hold 26
            ' entries, and each is built with a trailing comma that is cut off before the closing
            ' parenthesis.
            Dim SQL As String = "INSERT INTO so_my ("

            SQL = SQL & "gguid,"
            SQL = SQL & "tid,"
            SQL = SQL & "eli,"
            SQL = SQL & "arc,"
            SQL = SQL & "ut,"
            SQL = SQL & "uta,"
            SQL = SQL & "exp,"
            SQL = SQL & "gguidp,"
            SQL = SQL & "ind,"
            SQL = SQL & "[url],"
            SQL = SQL & "[name],"
            SQL = SQL & "[seed],"
            SQL = SQL & "[released],"
            SQL = SQL & "[system],"
            SQL = SQL & "[product_code],"
            SQL = SQL & "[installed],"
            SQL = SQL & "[updated],"
            SQL = SQL & "[type],"
            SQL = SQL & "[used],"
            SQL = SQL & "tap,"
            SQL = SQL & "dsp,"
            SQL = SQL & "dsc,"
            SQL = SQL & "dsq1,"
            SQL = SQL & "dsq2,"
            SQL = SQL & "utc,"
            SQL = SQL & "tidc,"

            'TOLGO L'ULTIMA ","
            SQL = Mid(SQL, 1, Len(SQL) - 1) & ")"
            ' Values follow the column order: gguid and tid from the reply, then eli and arc as 0,
            ' the current user name and id for ut and uta, empty exp and gguidp, then ind.
            SQL = SQL & " VALUES('" & MMain.NT.CONVAP(Riga("gguid").ToString) & "',"

            SQL = SQL & CLng(Riga("tid")).ToString & ","
            SQL = SQL & "0,"
            SQL = SQL & "0,"
            SQL = SQL & "'" & MMain.NT.CONVAP(Sistema.NomeUtente) & "',"
            SQL = SQL & "'" & Sistema.IDUtente & "',"
            SQL = SQL & "'',"
            SQL = SQL & "'',"
            SQL = SQL & IndVirtuale.ToString & ","

            IndVirtuale = IndVirtuale + 1

            ' The package columns url through used come from the reply, with installed and updated
            ' taken from the two properties added above (False and True).
            SQL = SQL & "'" & MMain.NT.CONVAP(Riga("url").ToString) & "',"
            SQL = SQL & "'" & MMain.NT.CONVAP(Riga("name").ToString) & "',"
            SQL = SQL & "'" & MMain.NT.CONVAP(Riga("seed").ToString) & "',"
            SQL = SQL & MMain.NT.CONVBO(CBool(Riga("released"))) & ","
            SQL = SQL & "'" & MMain.NT.CONVAP(Riga("system").ToString) & "',"
            SQL = SQL & "'" & MMain.NT.CONVAP(Riga("product_code").ToString) & "',"
            SQL = SQL & MMain.NT.CONVBO(CBool(Riga("installed"))) & ","
            SQL = SQL & MMain.NT.CONVBO(CBool(Riga("updated"))) & ","
            SQL = SQL & CInt(Riga("type")) & ","
            SQL = SQL & MMain.NT.CONVBO(CBool(Riga("used"))) & ","

            ' The last six values fill tap, dsp and dsc with empty strings, dsq1 and dsq2 with 0,
            ' utc with the user name and tidc with NTID.
            SQL = SQL & "'',"
            SQL = SQL & "'',"
            SQL = SQL & "'',"
            SQL = SQL & "0,"
            SQL = SQL & "0,"
            SQL = SQL & "'" & MMain.NT.CONVAP(Sistema.NomeUtente) & "',"
            SQL = SQL & MMain.NT.NTID & ","


            'TOLGO L'ULTIMA ","
            SQL = Mid(SQL, 1, Len(SQL) - 1) & ")"

            ' A failed insert is shown to the user but does not change the result; execution
            ' continues to the final Return True.
            If Not Sistema.EseguiSQL(SQL, errore, "148", False) Then
                MMain.FM.VisualizzaErrore(errore.MessaggioErrore)
            End If


        Catch ex As Exception

            ' Any exception, including a missing key in the reply or a failed cast, is reported as
            ' E065 with the exception message.
            errore.CodiceErrore = "E065"
            errore.MessaggioErrore = ex.Message
            Return False

        End Try


        Return True
    End Function

    ''' <summary>
    ''' Appends the so_trees rows for the given node and then recurses into each row whose gguidp
    ''' equals that node, giving a depth-first, parent-before-children order in Lista; for example,
    ''' root R with children A and B adds R, then A and A's subtree, then B and B's subtree.
    ''' </summary>
    Private Sub EstraiAlbero(Sistema As CSistema, GGUID As String, ByRef Lista As List(Of Object))

        ' Errors from this lookup go to the global MMain.Errore rather than to a caller-supplied
        ' object.
        Dim l As List(Of Object) = Estrai_RigheXSynBOX(Sistema, "SELECT * FROM so_trees WHERE gguid='" & MMain.NT.CONVAP(GGUID) & "'", "so_trees", MMain.Errore, Nothing, Nothing)

        For Each riga As Object In l
            Lista.Add(riga)
        Next


        Dim dtFigli As DataTable = Sistema.Tabella("SELECT gguid FROM so_trees WHERE gguidp='" & MMain.NT.CONVAP(GGUID) & "'")
        For Each rigaFiglia As DataRow In dtFigli.Rows
            EstraiAlbero(Sistema, rigaFiglia("gguid"), Lista)
        Next

    End Sub


    ''' <summary>
    ''' Returns a dictionary with three lists, tables, fields and sync_box, which callers can merge
    ''' into a package; returns Nothing when a nested extraction returns Nothing or an exception
    ''' occurs, with errore describing the failure.
    ''' </summary>
    Public Function EstraiCampo(Sistema As CSistema, NomeTabella As String, NomeCampo As String, ByRef errore As CPocketSell.CErrore) As Dictionary(Of String, Object)

        errore.Reset()

        Try

            ' TabelleEstratte lives on the instance and is created once, so its contents carry
            ' over between calls and across nested EstraiTabella calls.
            If IsNothing(TabelleEstratte) Then
                TabelleEstratte = New List(Of String)
            End If

            Dim DatiCampo As New Dictionary(Of String, Object)
            DatiCampo.Add("tables", New List(Of Object))
            DatiCampo.Add("fields", New List(Of Object))
            DatiCampo.Add("sync_box", New List(Of Object))

            Dim dtCampo As DataTable = Sistema.Tabella("SELECT * FROM so_fields where tablename='" & MMain.NT.CONVAP(NomeTabella) & "' and fieldname='" & MMain.NT.CONVAP(NomeCampo) & "'")
            For Each riga As DataRow In dtCampo.Rows
                Dim Dati As Dictionary(Of String, Object) = New Dictionary(Of String, Object)

                For Each col As DataColumn In dtCampo.Columns
                    ' Every column of the so_fields row is copied by name, passing each value
                    ' through ControllaNull.
                    Dati.Add(col.ColumnName, MMain.DB.ControllaNull(col, riga(col.ColumnName)))
                Next

                DatiCampo("fields").Add(Dati)

                ' The param column holds JSON whose expected keys depend on this type; a missing
                ' required key raises an exception that ends in the E275B branch.
                Dim fieldtype As CDati.TipoCampo = CInt(riga("fieldtype"))

                Select Case fieldtype

                    ' Global counters are looked up by the gcounter key of param, and their rows
                    ' are added to sync_box on every call, without checking TabelleEstratte.
                    Case CDati.TipoCampo.ContatoreGlobale
                        Dim p As Dictionary(Of String, Object) = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(riga("param"))
                        Dim l As List(Of Object) = Estrai_RigheXSynBOX(Sistema, "SELECT * FROM so_counters WHERE gguid='" & MMain.NT.CONVAP(CStr(p("gcounter"))) & "'", "so_counters", errore)
                        If IsNothing(l) Then
                            Return Nothing
                        End If
                        For Each riga2 As Object In l
                            DatiCampo("sync_box").add(riga2)
                        Next
                    ' Tree fields add the whole subtree rooted at the TREE key of param, also
                    ' without de-duplication.
                    Case CDati.TipoCampo.Albero

                        Dim p As Dictionary(Of String, Object) = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(riga("param"))
                        Dim ls As New List(Of Object)
                        EstraiAlbero(Sistema, p("TREE"), ls)

                        For Each riga2 As Object In ls
                            DatiCampo("sync_box").add(riga2)
                        Next

                    Case CDati.TipoCampo.Elenco, CDati.TipoCampo.ElencoCheck

                        Dim p As Dictionary(Of String, Object) = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(riga("param"))
                        ' A list is extracted only once per instance: its glist gguid is recorded
                        ' in TabelleEstratte, the same list that holds table names.
                        If p.ContainsKey("glist") AndAlso Not TabelleEstratte.Contains(p("glist")) Then
                            Dim l As List(Of Object) = Estrai_RigheXSynBOX(Sistema, "SELECT * FROM so_lists WHERE gguid='" & MMain.NT.CONVAP(CStr(p("glist"))) & "'", "so_lists", errore)
                            If IsNothing(l) Then
                                Return Nothing
                            End If

                            For Each riga2 As Object In l
                                DatiCampo("sync_box").add(riga2)
                            Next
                            TabelleEstratte.Add(p("glist"))
                        End If

                    ' Sub-table fields merge the nested table's tables, fields and sync_box lists,
                    ' first for ntab and then for each subtab entry, skipping names already in
                    ' TabelleEstratte.
                    Case CDati.TipoCampo.SottoTabella
                        Dim p As Dictionary(Of String, Object) = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(riga("param"))
                        If p.ContainsKey("ntab") Then

                            If Not TabelleEstratte.Contains(p("ntab")) Then

                                Dim DatiTabella As Dictionary(Of String, Object) = EstraiTabella(Sistema, p("ntab"), True, False, errore, True, True, True, True, True)
                                If IsNothing(DatiTabella) Then
                                    Return Nothing
                                End If
                                For Each riga2 As Object In DatiTabella("tables")
                                    DatiCampo("tables").add(riga2)
                                Next
                                For Each riga2 As Object In DatiTabella("fields")
                                    DatiCampo("fields").add(riga2)
                                Next
                                For Each riga2 As Object In DatiTabella("sync_box")
                                    DatiCampo("sync_box").add(riga2)
                                Next
                            End If
                            ' When ntab is present, subtab must be present too, or the lookup
                            ' throws; entries with an empty ntab are skipped.
                            Dim j As JArray = p("subtab")

                            For Each riga2 As JObject In j
                                If riga2("ntab").ToString <> "" And Not TabelleEstratte.Contains(riga2("ntab").ToString) Then
                                    Dim DatiTabella As Dictionary(Of String, Object) = EstraiTabella(Sistema, riga2("ntab").ToString, True, False, errore, True, True, True, True, True)
                                    If IsNothing(DatiTabella) Then
                                        Return Nothing
                                    End If
                                    For Each riga3 As Object In DatiTabella("tables")
                                        DatiCampo("tables").add(riga3)
                                    Next
                                    For Each riga3 As Object In DatiTabella("fields")
                                        DatiCampo("fields").add(riga3)
                                    Next
                                    For Each riga3 As Object In DatiTabella("sync_box")
                                        DatiCampo("sync_box").add(riga3)
                                    Next
                                End If
                            Next

                        End If
                End Select
            Next


            Return DatiCampo

        Catch ex As Exception
            ' Any exception, such as an unparsable param or a missing key, is reported as E275B
            ' and yields Nothing.
            errore.CodiceErrore = "E275B"
            errore.MessaggioErrore = ex.Message
            Return Nothing
        End Try

    End Function
#End Region

End Class
