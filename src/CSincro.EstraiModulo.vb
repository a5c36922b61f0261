' EstraiModulo gathers export data for one form row of so_forms into a dictionary of three lists:
' "tables", "fields" and "sync_box". The form's own sync rows come from Estrai_RigheXSynBOX. For a
' non-dashboard form bound to a table, the lists returned by EstraiTabella are appended. For a
' dashboard, each sync row's USERS map is narrowed to the current user's entry. A nested Nothing
' result is passed straight back.
Imports System.Data.SqlClient
Imports System.Web
Imports Ionic.Zip
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports TXTextControl
Partial Friend Class CSincro
    Function EstraiModulo(ByVal Sistema As Zenrerex.CSistema, ByVal GGUIDModulo As String, ByVal EsportazioneProfonda As Boolean, ByRef errore As CPocketSell.CErrore) As Dictionary(Of String, Object)
        ' Clearing errore first keeps a code left over from an earlier call from being read as
        ' this call's failure.
        errore.Reset()
        Try
            Dim risultato As New Dictionary(Of String, Object)
            risultato.Add("tables", New List(Of Object))
            risultato.Add("fields", New List(Of Object))
            risultato.Add("sync_box", New List(Of Object))

            ' Quotes are doubled so the GGUID stays one SQL string literal. If no row matches, the
            ' three empty lists are still returned.
            Dim Modulo = Sistema.Tabella("SELECT * FROM so_forms WHERE gguid='" & Replace(GGUIDModulo, "'", "''") & "'")
            If Modulo.Rows.Count > 0 Then
                Dim elencoRigheProgetto As List(Of Object) = Estrai_RigheXSynBOX(Sistema, Modulo, "so_forms", errore, Nothing, Nothing)
                If IsNothing(elencoRigheProgetto) Then Return Nothing

                For Each riga In elencoRigheProgetto
                    risultato("sync_box").add(riga)
                Next

                ' The shared TabelleEstratte field is replaced with an empty list before
                ' EstraiTabella runs.
                TabelleEstratte = New List(Of String)
                ' An empty tablename skips table extraction, just as a dashboard does.
                If Modulo.Rows(0)("formtype") <> CDati.TipoModulo.DashBoard And Modulo.Rows(0)("tablename") <> "" Then
                    Dim datiTabella As Dictionary(Of String, Object) = EstraiTabella(Sistema, Modulo.Rows(0)("tablename"), EsportazioneProfonda, False, errore, True, True, True, True, True)
                    If IsNothing(datiTabella) Then Return Nothing
                    For Each r In datiTabella("tables")
                        risultato("tables").add(r)
                    Next
                    For Each r In datiTabella("fields")
                        risultato("fields").add(r)
                    Next
                    For Each r In datiTabella("sync_box")
                        risultato("sync_box").add(r)
                    Next
                End If
                If Modulo.Rows(0)("formtype") = CDati.TipoModulo.DashBoard Then
                    Dim elementisb As New List(Of Object)
                    For Each elementosb In risultato("sync_box")
                        ' The "param" member of cvalues is itself JSON text, so it needs a second
                        ' deserialization. Its nested objects arrive as JObject.
                        Dim cvals As Dictionary(Of String, Object) = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(elementosb("cvalues").ToString)
                        Dim param As Dictionary(Of String, Object) = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(cvals("param").ToString)
                        Dim users As JObject = param("USERS")
                        Dim myuser As JObject = users(MMain.NT.Sistema.NomeUtente)
                        If Not IsNothing(myuser) Then
                            ' With USERS {"a":{...},"b":{...}} and current user "a", the result is
                            ' {"*":{...}}. Rows with no entry for that user are kept unchanged.
                            users.RemoveAll()
                            users.Add("*", myuser)
                            cvals("param") = JsonConvert.SerializeObject(param)
                            elementosb("cvalues") = JsonConvert.SerializeObject(cvals)
                        End If
                        elementisb.Add(elementosb)
                    Next
                    risultato("sync_box").clear()

                    For Each r In elementisb
                        risultato("sync_box").add(r)
                    Next
                End If
            End If
            Return risultato
        Catch ex As Exception
            ' Any exception yields Nothing with code E276 and the exception message.
            errore.CodiceErrore = "E276"
            errore.MessaggioErrore = ex.Message
            Return Nothing
        End Try
    End Function

End Class
