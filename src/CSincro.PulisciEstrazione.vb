' Removes user-specific content from a synchronisation package and adds one generated settings row
' to it, editing the dictionary in place. The "users" entry is dropped, and every "so_settings"
' row is taken out of "sync_box". Each remaining row then has its user and description fields
' blanked, counters reset and form user parameters narrowed to the current user. A new
' "so_settings" insert row is then built from a fixed set of keys in "data". The method returns
' True on success; on any exception it fills the error object and returns False.
Imports System.Runtime.Remoting
Imports Zenrerex.CPocketSell.CErrore
Imports DevExpress.XtraReports.Parameters
Imports DevExpress.XtraRichEdit.Model
Imports Ionic.Zip
Imports NCalc
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports System.Xml.Linq
Imports System.Xml.XPath
Imports System.Xml.Serialization
Imports System.Security.Cryptography
Imports System.Runtime.Serialization.Formatters.Binary
Imports BCrypt.Net

Partial Friend Class CSincro

    ''' <summary>
    ''' Pacchetto is changed in place. Sistema supplies the user name that selects which form
    ''' settings are kept. On failure, errore gets a fixed code and the exception text, and any
    ''' edits already made to Pacchetto stay.
    ''' </summary>
    Public Function PulisciEstrazioneDatabase(ByRef Pacchetto As Dictionary(Of String, Object), Sistema As CSistema, ByRef errore As CPocketSell.CErrore) As Boolean
        Try
            'Utenze
            If (Pacchetto.ContainsKey("users")) Then
                Pacchetto.Remove("users")
            End If

            'Tabelle
            If (Pacchetto.ContainsKey("sync_box")) Then
                ' Removing an item inside For Each would break the enumeration, so each pass
                ' removes one match, exits, and rescans. The loop ends after a pass that removes
                ' nothing, and also when "sync_box" is neither a JArray nor a List(Of Object).
                Dim trovato As Boolean = True
                Do While trovato
                    trovato = False
                    For Each elemento As Object In Pacchetto("sync_box")
                        If (elemento("tablename").ToString() = "so_settings") Then
                            If (TypeOf (Pacchetto("sync_box")) Is JArray) Then
                                DirectCast(Pacchetto("sync_box"), JArray).Remove(elemento)
                                trovato = True
                                Exit For
                            ElseIf (TypeOf (Pacchetto("sync_box")) Is List(Of Object)) Then
                                DirectCast(Pacchetto("sync_box"), List(Of Object)).Remove(elemento)
                                trovato = True
                                Exit For
                            End If
                        End If
                    Next
                Loop

                'Toglie campi inutili
                For Each elemento As Object In Pacchetto("sync_box")
                    ' Rows are late-bound, so the same code serves JObject rows and dictionary
                    ' rows.
                    elemento("ut") = ""
                    elemento("uta") = ""
                    ' "cvalues" holds a JSON string, not an object, so it is parsed, edited and
                    ' written back. Only keys already present are reset; none are added. Example:
                    ' {"ut":"x","dsq1":5,"a":1} becomes {"ut":"","dsq1":0,"a":1}.
                    Dim cvalues As Dictionary(Of String, Object) = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(elemento("cvalues").ToString())
                    If cvalues.ContainsKey("ut") Then cvalues("ut") = ""
                    If cvalues.ContainsKey("uta") Then cvalues("uta") = ""
                    If cvalues.ContainsKey("utc") Then cvalues("utc") = ""
                    If cvalues.ContainsKey("dsc") Then cvalues("dsc") = ""
                    If cvalues.ContainsKey("dsp") Then cvalues("dsp") = ""
                    If cvalues.ContainsKey("dsq1") Then cvalues("dsq1") = 0
                    If cvalues.ContainsKey("dsq2") Then cvalues("dsq2") = 0
                    elemento("cvalues") = JsonConvert.SerializeObject(cvalues)

                    If (elemento("tablename").ToString() = "so_counters") Then
                        ' The row is parsed again from the string just written above, so the
                        ' blanked fields carry into the counter edit.
                        cvalues = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(elemento("cvalues").ToString())
                        If cvalues.ContainsKey("countervalue") Then cvalues("countervalue") = 0
                        If cvalues.ContainsKey("countermask") Then cvalues("countermask") = ""
                        elemento("cvalues") = JsonConvert.SerializeObject(cvalues)
                    End If

                    If (elemento("tablename").ToString() = "so_forms") Then
                        cvalues = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(elemento("cvalues").ToString())
                        ' The indexer reads "formtype" directly, so a form row without that key
                        ' throws, and the whole call returns False through the Catch.
                        If (cvalues("formtype") = 1) Then
                            ' "param" is a third level of JSON text inside cvalues. Nested objects
                            ' from this deserialisation come back as JObject, which the cast below
                            ' relies on.
                            Dim param As Dictionary(Of String, Object) = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(cvalues("param").ToString())
                            Dim errorerilevato As Boolean = False
                            If Not (IsNothing(param)) Then
                                If (param.ContainsKey("USERS")) Then
                                    Dim objUsers As JObject = DirectCast(param("USERS"), JObject)
                                    ' The current user's entry is kept under "*", or else the
                                    ' existing "*" entry. If neither exists, USERS is left empty.
                                    ' Example: {"anna":{A},"bob":{B}} for user "anna" becomes
                                    ' {"*":{A}}.
                                    Dim valore As Object = objUsers(Sistema.NomeUtente)
                                    Dim marker As Object = objUsers("*")
                                    objUsers.RemoveAll()
                                    If Not (IsNothing(valore)) Then
                                        objUsers.Add("*", valore)
                                    ElseIf Not (IsNothing(marker)) Then
                                        objUsers.Add("*", marker)
                                    End If
                                    param("USERS") = objUsers
                                    cvalues("param") = JsonConvert.SerializeObject(param)
                                    elemento("cvalues") = JsonConvert.SerializeObject(cvalues)
                                Else
                                    ' A form with no USERS entry is rebuilt from the dashboard
                                    ' table instead.
                                    errorerilevato = True
                                End If
                                If errorerilevato Then
                                    If param.ContainsKey("USERS") Then
                                        param.Remove("USERS")
                                    End If
                                    ' Single quotes are doubled so the user name and the form's
                                    ' gguid fit inside the SQL literals. The query runs through
                                    ' MMain.NT.Sistema, while the user name comes from the Sistema
                                    ' argument. ORDER BY tid DESC makes row 0 the highest tid.
                                    Dim [lib] = MMain.NT.Sistema.Tabella("SELECT param FROM so_dashboard WHERE [username]='" & Replace(Sistema.NomeUtente, "'", "''") & "' AND gguidp='" & Replace(CStr(cvalues("gguid")), "'", "''") & "' ORDER BY tid DESC")
                                    If [lib].Rows.Count > 0 Then
                                        ' That dashboard param is placed under the "*" key of a
                                        ' new USERS object. When no row matches, the row is left
                                        ' as it was.
                                        Dim obj As JObject = JsonConvert.DeserializeObject(Of JObject)([lib].Rows(0)("param"))
                                        Dim obj_users As New JObject
                                        obj_users.Add("*", obj)
                                        param.Add("USERS", obj_users)
                                        cvalues("param") = JsonConvert.SerializeObject(param)
                                        elemento("cvalues") = JsonConvert.SerializeObject(cvalues)
                                    End If
                                End If
                            End If
                        End If
                    End If
                Next
            End If

            'Dati
            If (Pacchetto.ContainsKey("data")) Then
                ' data is late-bound; TryGetValue with Nothing only tests that the key exists, and
                ' the value is read again by key afterwards.
                Dim data As Object = Pacchetto("data")
                Dim record As New JObject
                ' Format pads 1 to twelve digits, giving the fixed id
                ' "10000000-0000-0000-0000-000000000001". Both the row and its cvalues use this
                ' id.
                Dim gguid_record As String = "10000000-0000-0000-0000-" & Format(1, "000000000000")
                record.Add("gguid", gguid_record)
                record.Add("tid", 0)
                record.Add("arc", 0)
                record.Add("ut", "")
                record.Add("uta", "")
                record.Add("client", 0)
                record.Add("tablename", "so_settings")
                record.Add("command", "insert")

                Dim cvalues_record As New JObject
                cvalues_record.Add("gguid", gguid_record)
                cvalues_record.Add("tid", 0)
                cvalues_record.Add("arc", 0)
                cvalues_record.Add("ut", "")
                cvalues_record.Add("uta", "0")
                cvalues_record.Add("gguidp", "")
                cvalues_record.Add("ind", 0)
                cvalues_record.Add("tap", "")
                cvalues_record.Add("dsp", "")
                cvalues_record.Add("dsc", "")
                cvalues_record.Add("dsq1", 0)
                cvalues_record.Add("dsq2", 0)
                cvalues_record.Add("utc", "")
                cvalues_record.Add("tidc", 0)

                ' Only the keys checked below are copied into the settings param; anything else in
                ' "data" is left out of the generated row.
                Dim param As Dictionary(Of String, Object) = New Dictionary(Of String, Object)

                If (data.TryGetValue("SSEED", Nothing) = True) Then
                    param.Add("SSEED", data("SSEED"))
                End If
                If (data.TryGetValue("SEED", Nothing) = True) Then
                    param.Add("SEED", data("SEED"))
                End If
                If (data.TryGetValue("TEMPLATE", Nothing) = True) Then
                    ' TEMPLATE is recorded as 1 whatever value "data" holds for it.
                    param.Add("TEMPLATE", 1)
                End If
                If (data.TryGetValue("LIM", Nothing) = True) Then
                    param.Add("LIM", data("LIM"))
                End If
                If (data.TryGetValue("BOXW", Nothing) = True) Then
                    param.Add("BOXW", data("BOXW"))
                End If
                If (data.TryGetValue("VIDEO", Nothing) = True) Then
                    param.Add("VIDEO", data("VIDEO"))
                End If
                If (data.TryGetValue("LHELP", Nothing) = True) Then
                    param.Add("LHELP", data("LHELP"))
                End If
                If (data.TryGetValue("TWE", Nothing) = True) Then
                    param.Add("TWE", data("TWE"))
                End If
                If (data.TryGetValue("DWE", Nothing) = True) Then
                    param.Add("DWE", data("DWE"))
                End If
                If (data.TryGetValue("TBWE", Nothing) = True) Then
                    param.Add("TBWE", data("TBWE"))
                End If
                If (data.TryGetValue("TBWE2", Nothing) = True) Then
                    param.Add("TBWE2", data("TBWE2"))
                End If
                If (data.TryGetValue("LBWE", Nothing) = True) Then
                    param.Add("LBWE", data("LBWE"))
                End If
                If (data.TryGetValue("ABWE", Nothing) = True) Then
                    param.Add("ABWE", data("ABWE"))
                End If
                If (data.TryGetValue("ABWE2", Nothing) = True) Then
                    param.Add("ABWE2", data("ABWE2"))
                End If
                If (data.TryGetValue("CSWE", Nothing) = True) Then
                    param.Add("CSWE", data("CSWE"))
                End If
                If (data.TryGetValue("PBWE", Nothing) = True) Then
                    param.Add("PBWE", data("PBWE"))
                End If
                If (data.TryGetValue("PBWE2", Nothing) = True) Then
                    param.Add("PBWE2", data("PBWE2"))
                End If
                If (data.TryGetValue("TCWE", Nothing) = True) Then
                    param.Add("TCWE", data("TCWE"))
                End If
                If (data.TryGetValue("DCWE", Nothing) = True) Then
                    param.Add("DCWE", data("DCWE"))
                End If
                If (data.TryGetValue("BCWE", Nothing) = True) Then
                    param.Add("BCWE", data("BCWE"))
                End If
                If (data.TryGetValue("BCWE2", Nothing) = True) Then
                    param.Add("BCWE2", data("BCWE2"))
                End If
                If (data.TryGetValue("BFCWE", Nothing) = True) Then
                    param.Add("BFCWE", data("BFCWE"))
                End If
                If (data.TryGetValue("BFCWE2", Nothing) = True) Then
                    param.Add("BFCWE2", data("BFCWE2"))
                End If
                If (data.TryGetValue("IMWE", Nothing) = True) Then
                    param.Add("IMWE", data("IMWE"))
                End If
                If (data.TryGetValue("CSDB", Nothing) = True) Then
                    param.Add("CSDB", data("CSDB"))
                End If
                If (data.TryGetValue("CTDB", Nothing) = True) Then
                    param.Add("CTDB", data("CTDB"))
                End If
                ' param is serialised to text inside cvalues_record, and that is serialised to
                ' text inside record. This gives the same nested-string shape the sync_box loop
                ' above parses.
                cvalues_record.Add("param", JsonConvert.SerializeObject(param))

                record.Add("cvalues", JsonConvert.SerializeObject(cvalues_record))

                ' A package without "sync_box" gets a new JArray, so the settings row always has
                ' somewhere to go.
                If Not (Pacchetto.ContainsKey("sync_box")) Then
                    Pacchetto.Add("sync_box", New JArray)
                End If
                ' The late-bound add works on both JArray and List(Of Object). The row is appended
                ' after the earlier removal of "so_settings" rows, so it is the only such row this
                ' method adds.
                Pacchetto("sync_box").add(record)
            End If

            Return True
        Catch ex As Exception
            ' The same code is used for every exception raised anywhere in the method; only the
            ' message tells them apart.
            errore.CodiceErrore = "E276PP"
            errore.MessaggioErrore = ex.Message
            Return False
        End Try
    End Function

End Class
