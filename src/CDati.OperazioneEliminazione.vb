' Removes references to the names carried in Operazione("NC") and Operazione("NT") from
' configuration rows stored as JSON, or hands a row to EliminaDefinitivamenteLight, depending on
' Operazione("tipo"). Most branches follow the same path: load one row by Operazione("gguid") from
' so_forms, so_tables or so_fields, and parse its param or expressions column. They then edit the
' parsed JSON in memory, serialize it back with an UPDATE that also stores MMain.NT.NTID() in tid,
' and finally call MMain.DB.SalvainSyncBOX for that row. A failed UPDATE or
' EliminaDefinitivamenteLight call returns False with errore as the callee left it. Any exception
' is turned into error code E249Q.
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

Partial Class CDati

    ''' <summary>
    ''' Operazione must supply "tipo", and for most branches also "gguid" plus "NC" and/or "NT". The
    ''' result is True when the selected branch finished, including when no row matched the gguid.
    ''' It is False only after a failed write or delete, or after an exception.
    ''' </summary>
    Public Function EseguiOperazioneEliminazione(Sistema As CSistema, Operazione As Dictionary(Of String, Object), ByRef errore As CPocketSell.CErrore) As Boolean
        ' Clears errore first, so a True result never carries an error left over from an earlier
        ' call on the same object.
        errore.Reset()
        Try

            ' Values of "tipo" outside 0 to 26 match no Case, leave the data untouched and still
            ' reach the final Return True.
            Select Case Operazione("tipo")
                Case 0
                    ' The gguid passes through MMain.NT.CONVAP before being spliced into the SQL
                    ' text, like every string value placed in a query here. When no row matches,
                    ' the branch does nothing and the call succeeds.
                    Dim so_forms As DataTable = Sistema.Tabella("SELECT * FROM so_forms WHERE gguid='" & MMain.NT.CONVAP(Operazione("gguid")) & "'")
                    If so_forms.Rows.Count > 0 Then
                        ' If the param column cannot be turned into a dictionary, Exit Select
                        ' skips the write and the sync, and the method still returns True.
                        Dim param As Dictionary(Of String, Object) = MMain.NT.ConvertiInDizionario(so_forms.Rows(0)("param"))
                        If IsNothing(param) Then Exit Select
                        ' These five keys are cleared only on an exact match with the whole
                        ' bracketed token, so a value such as "[prezzo] x" is left alone when NC
                        ' is "prezzo". Each of the five keys must exist, or the dictionary lookup
                        ' throws and the Catch returns E249Q.
                        If param("FIELDP") = "[" & Operazione("NC") & "]" Then param("FIELDP") = ""
                        If param("TEXTP") = "[" & Operazione("NC") & "]" Then param("TEXTP") = ""
                        If param("TOTDATA") = "[" & Operazione("NC") & "]" Then param("TOTDATA") = ""
                        If param("FIELDN") = "[" & Operazione("NC") & "]" Then param("FIELDN") = ""
                        If param("TEXTN") = "[" & Operazione("NC") & "]" Then param("TEXTN") = ""

                        ' FSQL is edited in place rather than cleared: every "[NC]" occurrence is
                        ' cut out. For example, with NC "prezzo", "[prezzo]+[sconto]" becomes
                        ' "+[sconto]".
                        If InStr(param("FSQL"), "[" & Operazione("NC") & "]") > 0 Then
                            param("FSQL") = Replace(param("FSQL"), "[" & Operazione("NC") & "]", "")
                        End If


                        ' The UPDATE runs whenever the row and param exist, even if no key
                        ' matched, so tid is rewritten and the row is passed to the sync call in
                        ' every such case. Each branch gives EseguiSQL its own code string; here
                        ' it is "7".
                        If Not Sistema.EseguiSQL("UPDATE so_forms SET tid=" + MMain.NT.NTID().ToString + ",param='" +
                                           MMain.NT.CONVAP(JsonConvert.SerializeObject(param)) + "' WHERE gguid='" &
                                           MMain.NT.CONVAP(Operazione("gguid")) & "'", errore, "7", False) Then
                            Return False
                        End If
                        ' Called only after the UPDATE has succeeded; its result is not checked,
                        ' so a problem there does not change the value this method returns.
                        Call MMain.DB.SalvainSyncBOX(Sistema, "so_forms", Operazione("gguid"), 0)
                    End If

                Case 1
                    ' Cases 1 to 3 work on the expressions column of so_tables, while cases 4 to
                    ' 9, 15, 16 and 17 work on its param column.
                    Dim so_tables As DataTable = Sistema.Tabella("SELECT * FROM so_tables WHERE gguid='" & MMain.NT.CONVAP(Operazione("gguid")) & "'")

                    If so_tables.Rows.Count > 0 Then
                        ' Newtonsoft turns each JSON object in the array into a JObject, which the
                        ' For Each below relies on. A JSON null yields Nothing and skips the whole
                        ' update.
                        Dim expressions As List(Of Object) = JsonConvert.DeserializeObject(Of List(Of Object))(so_tables.Rows(0)("expressions"))
                        If Not IsNothing(expressions) Then
                            Dim cc As Boolean = True
                            ' Removing an item from a list while a For Each walks it throws, so
                            ' each pass removes at most one match, leaves the loop, and starts
                            ' over. The While ends after a pass that found nothing.
                            While cc
                                cc = False
                                For Each exp As JObject In expressions
                                    ' The key goes through MMain.NT.NPAR before the comparison,
                                    ' and both sides are upper-cased. An entry is dropped only on
                                    ' full equality, not when NC merely appears inside the key.
                                    If UCase(MMain.NT.NPAR(exp("key").ToString)) = UCase(Operazione("NC")) Then
                                        expressions.Remove(exp)
                                        cc = True
                                        Exit For
                                    End If
                                Next
                            End While

                            ' The whole remaining list is serialized back, so entries that did not
                            ' match keep their original content and order.
                            If Not Sistema.EseguiSQL("UPDATE so_tables SET tid=" + MMain.NT.NTID().ToString + ",expressions='" +
                                               MMain.NT.CONVAP(JsonConvert.SerializeObject(expressions)) + "' WHERE gguid='" &
                                               MMain.NT.CONVAP(Operazione("gguid")) & "'", errore, "8", False) Then
                                Return False
                            End If

                            Call MMain.DB.SalvainSyncBOX(Sistema, "so_tables", Operazione("gguid"), 0)
                        End If
                    End If


                Case 2
                    ' Unlike case 1, this branch keeps every expression and only rewrites the text
                    ' that refers to the name.
                    Dim so_tables As DataTable = Sistema.Tabella("SELECT * FROM so_tables WHERE gguid='" & MMain.NT.CONVAP(Operazione("gguid")) & "'")
                    If so_tables.Rows.Count > 0 Then
                        Dim expressions As List(Of Object) = JsonConvert.DeserializeObject(Of List(Of Object))(so_tables.Rows(0)("expressions"))
                        If Not IsNothing(expressions) Then
                            ' Only the "exp" property of each JObject is reassigned and the list
                            ' itself is not resized, so a single For Each is enough here without
                            ' the restart loop. Every entry needs an "exp" property, or ToString
                            ' on the missing value throws.
                            For Each exp As JObject In expressions
                                ' The bracketed token is replaced by the literal 0, so a formula
                                ' keeps its shape: with NC "qta", "[qta]*[prezzo]" becomes
                                ' "0*[prezzo]".
                                If InStr(UCase(exp("exp").ToString), UCase("[" & Operazione("NC") & "]")) > 0 Then
                                    exp("exp") = Replace(exp("exp").ToString, "[" & Operazione("NC") & "]", "0")
                                End If
                            Next
                            If Not Sistema.EseguiSQL("UPDATE so_tables SET tid=" + MMain.NT.NTID().ToString + ",expressions='" +
                                               MMain.NT.CONVAP(JsonConvert.SerializeObject(expressions)) + "' WHERE gguid='" &
                                               MMain.NT.CONVAP(Operazione("gguid")) & "'", errore, "9", False) Then
                                Return False
                            End If

                            Call MMain.DB.SalvainSyncBOX(Sistema, "so_tables", Operazione("gguid"), 0)
                        End If
                    End If


                Case 3
                    Dim so_tables As DataTable = Sistema.Tabella("SELECT * FROM so_tables WHERE gguid='" & MMain.NT.CONVAP(Operazione("gguid")) & "'")
                    If so_tables.Rows.Count > 0 Then
                        Dim expressions As List(Of Object) = JsonConvert.DeserializeObject(Of List(Of Object))(so_tables.Rows(0)("expressions"))
                        If Not IsNothing(expressions) Then
                            For Each exp As JObject In expressions
                                ' The test looks for "NT.NC" anywhere in the text, ignoring case.
                                ' The replacement then targets only the exact text "sum(NT.NC)".
                                ' For example, with NT "ordini" and NC "qta", "sum(ordini.qta)/2"
                                ' becomes "0/2".
                                If InStr(UCase(exp("exp").ToString), UCase(Operazione("NT")) & "." & UCase(Operazione("NC"))) > 0 Then
                                    Dim call_to_remove As String = "sum(" & Operazione("NT") & "." & Operazione("NC") & ")"
                                    exp("exp") = Replace(exp("exp").ToString, call_to_remove, "0")
                                End If
                            Next
                            If Not Sistema.EseguiSQL("UPDATE so_tables SET tid=" + MMain.NT.NTID().ToString + ",expressions='" +
                                               MMain.NT.CONVAP(JsonConvert.SerializeObject(expressions)) + "' WHERE gguid='" &
                                               MMain.NT.CONVAP(Operazione("gguid")) & "'", errore, "10", False) Then
                                Return False
                            End If

                            Call MMain.DB.SalvainSyncBOX(Sistema, "so_tables", Operazione("gguid"), 0)
                        End If
                    End If

                Case 4
                    ' Cases 4 and 6 both walk the extractions array in param, but they match on
                    ' different fields of its ABBI entries.
                    Dim so_tables As DataTable = Sistema.Tabella("SELECT * FROM so_tables WHERE gguid='" & MMain.NT.CONVAP(Operazione("gguid")) & "'")
                    If so_tables.Rows.Count > 0 Then
                        Dim param As Dictionary(Of String, Object) = MMain.NT.ConvertiInDizionario(so_tables.Rows(0)("param"))
                        If Not IsNothing(param) Then
                            If param.ContainsKey("extractions") Then
                                ' Each extraction must hold an ABBI array. The cast to JObject
                                ' assumes every element of extractions is a JSON object.
                                For Each ext As JObject In param("extractions")
                                    Dim cc As Boolean = True
                                    While cc
                                        cc = False
                                        ' The ABBI JArray is shrunk while it is enumerated, so the
                                        ' same one-removal-per-pass restart is used here as in
                                        ' case 1.
                                        For Each comp As JObject In ext("ABBI")
                                            ' Matches on the TO field of each entry, normalized
                                            ' through MMain.NT.NPAR and compared without regard to
                                            ' case.
                                            If UCase(MMain.NT.NPAR(comp("TO").ToString)) = UCase(Operazione("NC")) Then
                                                CType(ext("ABBI"), JArray).Remove(comp)
                                                cc = True
                                                Exit For
                                            End If
                                        Next
                                    End While
                                Next
                            End If
                            ' The write is outside the ContainsKey test, so a param without
                            ' "extractions" is still written back unchanged, with a new tid.
                            If Not Sistema.EseguiSQL("UPDATE so_tables SET tid=" + MMain.NT.NTID().ToString + ",param='" +
                                           MMain.NT.CONVAP(JsonConvert.SerializeObject(param)) + "' WHERE gguid='" &
                                           MMain.NT.CONVAP(Operazione("gguid")) & "'", errore, "11", False) Then
                                Return False
                            End If


                            Call MMain.DB.SalvainSyncBOX(Sistema, "so_tables", Operazione("gguid"), 0)
                        End If
                    End If
                Case 5
                    Dim so_tables As DataTable = Sistema.Tabella("SELECT * FROM so_tables WHERE gguid='" & MMain.NT.CONVAP(Operazione("gguid")) & "'")
                    If so_tables.Rows.Count > 0 Then
                        Dim param As Dictionary(Of String, Object) = MMain.NT.ConvertiInDizionario(so_tables.Rows(0)("param"))
                        If Not IsNothing(param) Then
                            If param.ContainsKey("list_layout") Then
                                ' The value is cast to JObject, so list_layout must be a JSON
                                ' object when present.
                                Dim list_layout As JObject = param("list_layout")
                                ' A missing property reads as Nothing, and the ToString calls
                                ' below would then throw. Filling the three fields with "" first
                                ' prevents that, and it also means all three fields exist after
                                ' this branch runs.
                                If IsNothing(list_layout("subtitle")) Then
                                    list_layout("subtitle") = ""
                                End If
                                If IsNothing(list_layout("title")) Then
                                    list_layout("title") = ""
                                End If
                                If IsNothing(list_layout("value")) Then
                                    list_layout("value") = ""
                                End If
                                ' Each field loses every "[NC]" occurrence; for example, with NC
                                ' "cliente", "[cliente] - [citta]" becomes " - [citta]".
                                list_layout("title") = Replace(list_layout("title").ToString, "[" + Operazione("NC").ToString + "]", "")
                                list_layout("subtitle") = Replace(list_layout("subtitle").ToString, "[" + Operazione("NC").ToString + "]", "")
                                list_layout("value") = Replace(list_layout("value").ToString, "[" + Operazione("NC").ToString + "]", "")
                                ' Puts the edited object back under the same key before param is
                                ' serialized for the UPDATE.
                                param("list_layout") = list_layout
                            End If
                            If Not Sistema.EseguiSQL("UPDATE so_tables SET tid=" + MMain.NT.NTID().ToString + ",param='" +
                                           MMain.NT.CONVAP(JsonConvert.SerializeObject(param)) + "' WHERE gguid='" &
                                           MMain.NT.CONVAP(Operazione("gguid")) & "'", errore, "12", False) Then
                                Return False
                            End If

                            Call MMain.DB.SalvainSyncBOX(Sistema, "so_tables", Operazione("gguid"), 0)
                        End If
                    End If

                Case 6
                    Dim so_tables As DataTable = Sistema.Tabella("SELECT * FROM so_tables WHERE gguid='" & MMain.NT.CONVAP(Operazione("gguid")) & "'")
                    If so_tables.Rows.Count > 0 Then
                        Dim param As Dictionary(Of String, Object) = MMain.NT.ConvertiInDizionario(so_tables.Rows(0)("param"))
                        If Not IsNothing(param) Then
                            If param.ContainsKey("extractions") Then
                                For Each ext As JObject In param("extractions")
                                    ' Only extractions whose TO equals NT, ignoring case, are
                                    ' touched. Inside them, entries are matched on FROM, whereas
                                    ' case 4 matches on TO across all extractions.
                                    If UCase(ext("TO").ToString) = UCase(Operazione("NT")) Then
                                        Dim cc As Boolean = True
                                        While cc
                                            cc = False
                                            For Each comp As JObject In ext("ABBI")
                                                If UCase(MMain.NT.NPAR(comp("FROM").ToString)) = UCase(Operazione("NC")) Then
                                                    CType(ext("ABBI"), JArray).Remove(comp)
                                                    cc = True
                                                    Exit For
                                                End If
                                            Next
                                        End While
                                    End If
                                Next
                            End If
                            If Not Sistema.EseguiSQL("UPDATE so_tables SET tid=" + MMain.NT.NTID().ToString + ",param='" +
                                           MMain.NT.CONVAP(JsonConvert.SerializeObject(param)) + "' WHERE gguid='" &
                                           MMain.NT.CONVAP(Operazione("gguid")) & "'", errore, "13", False) Then
                                Return False
                            End If

                            Call MMain.DB.SalvainSyncBOX(Sistema, "so_tables", Operazione("gguid"), 0)
                        End If
                    End If

                Case 7
                    Dim so_tables As DataTable = Sistema.Tabella("SELECT * FROM so_tables WHERE gguid='" & MMain.NT.CONVAP(Operazione("gguid")) & "'")
                    If so_tables.Rows.Count > 0 Then
                        Dim param As Dictionary(Of String, Object) = MMain.NT.ConvertiInDizionario(so_tables.Rows(0)("param"))
                        If Not IsNothing(param) Then
                            ' The trigger value is treated as a JArray, both when it is enumerated
                            ' and when it is cast for Remove.
                            If param.ContainsKey("trigger") Then
                                Dim cc As Boolean = True
                                While cc
                                    cc = False
                                    For Each comp As JObject In param("trigger")
                                        ' This test reads the loaded row, not the trigger entry.
                                        ' It is therefore the same for every entry: when the row's
                                        ' tablename is not NT, nothing is removed and the row is
                                        ' still written back.
                                        If UCase(so_tables.Rows(0)("tablename")) = UCase(Operazione("NT")) Then
                                            ' Here the key is upper-cased before it goes through
                                            ' MMain.NT.NPAR, and the result is compared with the
                                            ' upper-cased NC.
                                            If MMain.NT.NPAR(UCase(comp("key").ToString)) = UCase(Operazione("NC")) Then
                                                CType(param("trigger"), JArray).Remove(comp)
                                                cc = True
                                                Exit For
                                            End If
                                        End If
                                    Next
                                End While
                            End If
                            If Not Sistema.EseguiSQL("UPDATE so_tables SET tid=" + MMain.NT.NTID().ToString + ",param='" +
                                           MMain.NT.CONVAP(JsonConvert.SerializeObject(param)) + "' WHERE gguid='" &
                                           MMain.NT.CONVAP(Operazione("gguid")) & "'", errore, "14", False) Then
                                Return False
                            End If
                            Call MMain.DB.SalvainSyncBOX(Sistema, "so_tables", Operazione("gguid"), 0)
                        End If
                    End If
                Case 8
                    Dim so_tables As DataTable = Sistema.Tabella("SELECT * FROM so_tables WHERE gguid='" & MMain.NT.CONVAP(Operazione("gguid")) & "'")
                    If so_tables.Rows.Count > 0 Then
                        Dim param As Dictionary(Of String, Object) = MMain.NT.ConvertiInDizionario(so_tables.Rows(0)("param"))
                        If Not IsNothing(param) Then
                            If param.ContainsKey("trigger") Then
                                For Each comp As JObject In param("trigger")
                                    Dim cc As Boolean = True
                                    While cc
                                        cc = False
                                        ' This is the inverse of case 7: the entries are pruned
                                        ' only when the row's tablename differs from NT. When it
                                        ' equals NT, the While body runs once and removes nothing.
                                        If UCase(so_tables.Rows(0)("tablename")) <> UCase(Operazione("NT")) Then
                                            For Each abb As JObject In comp("ABBI")
                                                ' Matching is by substring, ignoring case, so an
                                                ' ABBI entry is dropped when its TO contains "[NC]"
                                                ' anywhere, not only when TO is exactly that token.
                                                If InStr(UCase(abb("TO").ToString), UCase("[" & Operazione("NC") & "]")) > 0 Then
                                                    CType(comp("ABBI"), JArray).Remove(abb)
                                                    cc = True
                                                    Exit For
                                                End If
                                            Next
                                        End If
                                    End While
                                Next
                            End If
                            If Not Sistema.EseguiSQL("UPDATE so_tables SET tid=" + MMain.NT.NTID().ToString + ",param='" +
                                           MMain.NT.CONVAP(JsonConvert.SerializeObject(param)) + "' WHERE gguid='" &
                                           MMain.NT.CONVAP(Operazione("gguid")) & "'", errore, "15", False) Then
                                Return False
                            End If
                            Call MMain.DB.SalvainSyncBOX(Sistema, "so_tables", Operazione("gguid"), 0)
                        End If
                    End If

                Case 9
                    Dim so_tables As DataTable = Sistema.Tabella("SELECT * FROM so_tables WHERE gguid='" & MMain.NT.CONVAP(Operazione("gguid")) & "'")
                    If so_tables.Rows.Count > 0 Then
                        Dim param As Dictionary(Of String, Object) = MMain.NT.ConvertiInDizionario(so_tables.Rows(0)("param"))
                        If Not IsNothing(param) Then
                            If param.ContainsKey("trigger") Then
                                For Each comp As JObject In param("trigger")
                                    ' A trigger is considered when its sql text contains NT
                                    ' anywhere, ignoring case. The whole name is tested, not a
                                    ' bracketed form.
                                    If InStr(UCase(comp("sql").ToString), UCase(Operazione("NT"))) > 0 Then
                                        For Each abb As JObject In comp("ABBI")
                                            If InStr(UCase(abb("FROM").ToString), UCase("[" & Operazione("NC") & "]")) > 0 Then
                                                ' The explicit conversion to String reads the FROM
                                                ' value from its JToken before the token is removed
                                                ' from the text.
                                                abb("FROM") = Replace(CType(abb("FROM"), String), "[" & Operazione("NC") & "]", "")
                                            End If
                                        Next
                                    End If
                                Next
                                ' Unlike most branches, the UPDATE and the sync sit inside the
                                ' ContainsKey test, so a param without "trigger" is not written
                                ' back.
                                If Not Sistema.EseguiSQL("UPDATE so_tables SET tid=" + MMain.NT.NTID().ToString + ",param='" +
                                               MMain.NT.CONVAP(JsonConvert.SerializeObject(param)) + "' WHERE gguid='" &
                                               MMain.NT.CONVAP(Operazione("gguid")) & "'", errore, "16", False) Then
                                    Return False
                                End If
                                Call MMain.DB.SalvainSyncBOX(Sistema, "so_tables", Operazione("gguid"), 0)
                            End If
                        End If
                    End If

                Case 10
                    ' Cases 10 to 13, 18 and 19 edit the param column of so_fields instead of
                    ' so_tables.
                    Dim so_fields As DataTable = Sistema.Tabella("SELECT * FROM so_fields WHERE gguid='" & MMain.NT.CONVAP(Operazione("gguid")) & "'")
                    If so_fields.Rows.Count > 0 Then
                        Dim param As Dictionary(Of String, Object) = MMain.NT.ConvertiInDizionario(so_fields.Rows(0)("param"))
                        If Not IsNothing(param) Then
                            ' param must hold an ABBI array of objects, or the enumeration fails
                            ' and the Catch returns E249Q.
                            For Each comp As JObject In param("ABBI")
                                ' The two row conditions do not depend on comp. If the loaded
                                ' field is itself named NC, or belongs to table NT, no FROM is
                                ' changed. The row is still written back.
                                If InStr(UCase(comp("FROM").ToString), UCase("[" & Operazione("NC") & "]")) > 0 And so_fields.Rows(0)("fieldname") <> Operazione("NC") And so_fields.Rows(0)("tablename") <> Operazione("NT") Then
                                    comp("FROM") = Replace(comp("FROM").ToString, "[" & Operazione("NC") & "]", "")
                                End If
                            Next
                            If Not Sistema.EseguiSQL("UPDATE so_fields SET tid=" + MMain.NT.NTID().ToString + ",param='" +
                                           MMain.NT.CONVAP(JsonConvert.SerializeObject(param)) + "' WHERE gguid='" &
                                           MMain.NT.CONVAP(Operazione("gguid")) & "'", errore, "17", False) Then
                                Return False
                            End If
                            Call MMain.DB.SalvainSyncBOX(Sistema, "so_fields", Operazione("gguid"), 0)
                        End If
                    End If
                Case 11
                    Dim so_fields As DataTable = Sistema.Tabella("SELECT * FROM so_fields WHERE gguid='" & MMain.NT.CONVAP(Operazione("gguid")) & "'")
                    If so_fields.Rows.Count > 0 Then
                        Dim param As Dictionary(Of String, Object) = MMain.NT.ConvertiInDizionario(so_fields.Rows(0)("param"))
                        If Not IsNothing(param) Then
                            Dim cc As Boolean = True
                            While cc
                                cc = False

                                For Each comp As JObject In param("ABBI")
                                    ' Requires TO to equal the whole bracketed token, ignoring
                                    ' case. Only the fieldname is checked against NC; unlike case
                                    ' 10, the tablename is not compared with NT.
                                    If UCase(comp("TO").ToString) = UCase("[" & Operazione("NC") & "]") And so_fields.Rows(0)("fieldname") <> Operazione("NC") Then
                                        CType(param("ABBI"), JArray).Remove(comp)
                                        cc = True
                                        Exit For
                                    End If
                                Next
                            End While

                            If Not Sistema.EseguiSQL("UPDATE so_fields SET tid=" + MMain.NT.NTID().ToString + ",param='" +
                                           MMain.NT.CONVAP(JsonConvert.SerializeObject(param)) + "' WHERE gguid='" &
                                           MMain.NT.CONVAP(Operazione("gguid")) & "'", errore, "18", False) Then
                                Return False
                            End If

                            Call MMain.DB.SalvainSyncBOX(Sistema, "so_fields", Operazione("gguid"), 0)
                        End If
                    End If
                Case 12
                    Dim so_fields As DataTable = Sistema.Tabella("SELECT * FROM so_fields WHERE gguid='" & MMain.NT.CONVAP(Operazione("gguid")) & "'")
                    If so_fields.Rows.Count > 0 Then
                        Dim param As Dictionary(Of String, Object) = MMain.NT.ConvertiInDizionario(so_fields.Rows(0)("param"))
                        If Not IsNothing(param) Then
                            ' The same FROM cleanup as case 10, applied to the ABBI array of each
                            ' subtab entry. param must therefore hold a subtab array.
                            For Each subtab As JObject In param("subtab")
                                For Each comp As JObject In subtab("ABBI")
                                    If InStr(UCase(comp("FROM").ToString), UCase("[" & Operazione("NC") & "]")) > 0 And so_fields.Rows(0)("fieldname") <> Operazione("NC") And so_fields.Rows(0)("tablename") <> Operazione("NT") Then
                                        comp("FROM") = Replace(comp("FROM").ToString, "[" & Operazione("NC") & "]", "")
                                    End If
                                Next
                            Next
                            If Not Sistema.EseguiSQL("UPDATE so_fields SET tid=" + MMain.NT.NTID().ToString + ",param='" +
                                           MMain.NT.CONVAP(JsonConvert.SerializeObject(param)) + "' WHERE gguid='" &
                                           MMain.NT.CONVAP(Operazione("gguid")) & "'", errore, "19", False) Then
                                Return False
                            End If
                            Call MMain.DB.SalvainSyncBOX(Sistema, "so_fields", Operazione("gguid"), 0)
                        End If
                    End If

                Case 13
                    Dim so_fields As DataTable = Sistema.Tabella("SELECT * FROM so_fields WHERE gguid='" & MMain.NT.CONVAP(Operazione("gguid")) & "'")
                    If so_fields.Rows.Count > 0 Then
                        Dim param As Dictionary(Of String, Object) = MMain.NT.ConvertiInDizionario(so_fields.Rows(0)("param"))
                        If Not IsNothing(param) Then
                            For Each subtab As JObject In param("subtab")
                                Dim cc As Boolean = True
                                While cc
                                    cc = False
                                    For Each comp As JObject In subtab("ABBI")
                                        ' This mirrors case 11 within subtabs, but it also
                                        ' requires the row's tablename to equal NT. Case 12, by
                                        ' contrast, requires it to differ.
                                        If UCase(comp("TO").ToString) = UCase("[" & Operazione("NC") & "]") And so_fields.Rows(0)("fieldname") <> Operazione("NC") And so_fields.Rows(0)("tablename") = Operazione("NT") Then
                                            CType(subtab("ABBI"), JArray).Remove(comp)
                                            cc = True
                                            Exit For
                                        End If
                                    Next
                                End While
                            Next
                            If Not Sistema.EseguiSQL("UPDATE so_fields SET tid=" + MMain.NT.NTID().ToString + ",param='" +
                                           MMain.NT.CONVAP(JsonConvert.SerializeObject(param)) + "' WHERE gguid='" &
                                           MMain.NT.CONVAP(Operazione("gguid")) & "'", errore, "20", False) Then
                                Return False
                            End If
                            Call MMain.DB.SalvainSyncBOX(Sistema, "so_fields", Operazione("gguid"), 0)
                        End If
                    End If

                Case 14
                    ' The gguid and a table name are passed to EliminaDefinitivamenteLight, and
                    ' its False result ends the call with False. Cases 20 to 26 do the same for
                    ' other tables.
                    If EliminaDefinitivamenteLight(Sistema, "so_forms", Operazione("gguid"), errore) = False Then Return False
                Case 15
                    Dim so_tables As DataTable = Sistema.Tabella("SELECT * FROM so_tables WHERE gguid='" & MMain.NT.CONVAP(Operazione("gguid")) & "'")
                    If so_tables.Rows.Count > 0 Then
                        Dim param As Dictionary(Of String, Object) = MMain.NT.ConvertiInDizionario(so_tables.Rows(0)("param"))
                        If Not IsNothing(param) Then
                            ' additionals_tables is read as an array of plain JSON values, which
                            ' the For Each casts to JValue.
                            If param.ContainsKey("additionals_tables") Then
                                Dim cc As Boolean = True
                                While cc
                                    cc = False
                                    For Each t As JValue In param("additionals_tables")
                                        ' Each value is compared as text with NT, ignoring case.
                                        ' Each pass removes one match and restarts, so duplicates
                                        ' of the same name are all removed.
                                        If UCase(t.ToString) = UCase(Operazione("NT")) = True Then
                                            CType(param("additionals_tables"), JArray).Remove(t)
                                            cc = True
                                            Exit For
                                        End If
                                    Next
                                End While
                            End If
                        End If
                        ' This write sits outside the param Nothing check, and is skipped when
                        ' param could not be read.
                        If IsNothing(param) Then Exit Select
                        If Not Sistema.EseguiSQL("UPDATE so_tables SET tid=" + MMain.NT.NTID().ToString + ",param='" +
                                       MMain.NT.CONVAP(JsonConvert.SerializeObject(param)) + "' WHERE gguid='" &
                                       MMain.NT.CONVAP(Operazione("gguid")) & "'", errore, "21", False) Then
                            Return False
                        End If
                        Call MMain.DB.SalvainSyncBOX(Sistema, "so_tables", Operazione("gguid"), 0)

                    End If
                Case 16
                    Dim so_tables As DataTable = Sistema.Tabella("SELECT * FROM so_tables WHERE gguid='" & MMain.NT.CONVAP(Operazione("gguid")) & "'")
                    If so_tables.Rows.Count > 0 Then
                        Dim param As Dictionary(Of String, Object) = MMain.NT.ConvertiInDizionario(so_tables.Rows(0)("param"))
                        If Not IsNothing(param) Then

                            If param.ContainsKey("SPLIT") Then
                                Dim cc As Boolean = True
                                While cc
                                    cc = False
                                    ' The array is fetched again on each pass. Removals apply to
                                    ' the same JArray held in param, so the serialized param
                                    ' reflects them.
                                    Dim split As JArray = param("SPLIT")
                                    For Each sp As JObject In split
                                        Dim del_sp As Boolean = False
                                        ' Each DAT object must carry all seven of these keys plus
                                        ' ABBI and ABBIV, or ToString on a missing value throws.
                                        ' Here the NPAR result is compared with NC as is, without
                                        ' UCase, unlike most other branches.
                                        If MMain.NT.NPAR(sp("DAT")(CStr("CDP")).ToString) = Operazione("NC") Then del_sp = True
                                        If MMain.NT.NPAR(sp("DAT")(CStr("CRIP")).ToString) = Operazione("NC") Then del_sp = True
                                        If MMain.NT.NPAR(sp("DAT")(CStr("CVP")).ToString) = Operazione("NC") Then del_sp = True
                                        If MMain.NT.NPAR(sp("DAT")(CStr("PAP")).ToString) = Operazione("NC") Then del_sp = True
                                        If MMain.NT.NPAR(sp("DAT")(CStr("CDA")).ToString) = Operazione("NC") Then del_sp = True
                                        If MMain.NT.NPAR(sp("DAT")(CStr("CVA")).ToString) = Operazione("NC") Then del_sp = True
                                        If MMain.NT.NPAR(sp("DAT")(CStr("PAA")).ToString) = Operazione("NC") Then del_sp = True

                                        ' A match on any of the seven keys drops the whole split
                                        ' entry. The pass then restarts, so entries already
                                        ' cleaned in this pass are visited again. This does no
                                        ' harm because their "[NC]" tokens are already gone.
                                        If del_sp = True Then
                                            split.Remove(sp)
                                            cc = True
                                            Exit For
                                        Else
                                            ' For entries that stay, "[NC]" is cut out of FROM in
                                            ' both ABBI and ABBIV. For example, "[qta]*[prezzo]"
                                            ' with NC "qta" becomes "*[prezzo]".
                                            For Each comp As JObject In sp("DAT")("ABBI")
                                                If InStr(UCase(comp("FROM").ToString), UCase("[" & Operazione("NC") & "]")) > 0 Then
                                                    comp("FROM") = Replace(comp("FROM").ToString, "[" & Operazione("NC") & "]", "")
                                                End If
                                            Next
                                            For Each comp As JObject In sp("DAT")("ABBIV")
                                                If InStr(UCase(comp("FROM").ToString), UCase("[" & Operazione("NC") & "]")) > 0 Then
                                                    comp("FROM") = Replace(comp("FROM").ToString, "[" & Operazione("NC") & "]", "")
                                                End If
                                            Next
                                        End If
                                    Next
                                End While
                            End If


                            If Not Sistema.EseguiSQL("UPDATE so_tables SET tid=" + MMain.NT.NTID().ToString + ",param='" +
                                           MMain.NT.CONVAP(JsonConvert.SerializeObject(param)) + "' WHERE gguid='" &
                                           MMain.NT.CONVAP(Operazione("gguid")) & "'", errore, "22", False) Then
                                Return False
                            End If
                            Call MMain.DB.SalvainSyncBOX(Sistema, "so_tables", Operazione("gguid"), 0)

                        End If
                    End If
                Case 17
                    Dim so_tables As DataTable = Sistema.Tabella("SELECT * FROM so_tables WHERE gguid='" & MMain.NT.CONVAP(Operazione("gguid")) & "'")
                    If so_tables.Rows.Count > 0 Then
                        Dim param As Dictionary(Of String, Object) = MMain.NT.ConvertiInDizionario(so_tables.Rows(0)("param"))
                        If Not IsNothing(param) Then
                            If param.ContainsKey("SPLIT") Then
                                ' Unlike case 16, split entries are never dropped here. Only ABBI
                                ' and ABBIV items whose TO names NC are removed.
                                Dim split As JArray = param("SPLIT")
                                For Each sp As JObject In split
                                    Dim cc As Boolean = True
                                    While cc
                                        cc = False
                                        For Each comp As JObject In sp("DAT")("ABBI")
                                            If UCase(MMain.NT.NPAR(comp("TO").ToString)) = UCase(Operazione("NC")) Then
                                                CType(sp("DAT")("ABBI"), JArray).Remove(comp)
                                                cc = True
                                                Exit For
                                            End If
                                        Next
                                    End While
                                    ' cc is still False after the ABBI loop, so it is set again to
                                    ' make the ABBIV loop run at least one pass.
                                    cc = True
                                    While cc
                                        cc = False
                                        For Each comp As JObject In sp("DAT")("ABBIV")
                                            If UCase(MMain.NT.NPAR(comp("TO").ToString)) = UCase(Operazione("NC")) Then
                                                CType(sp("DAT")("ABBIV"), JArray).Remove(comp)
                                                cc = True
                                                Exit For
                                            End If
                                        Next
                                    End While
                                Next
                                ' The write happens only when SPLIT exists. Without it, tid is not
                                ' touched and no sync is requested.
                                If Not Sistema.EseguiSQL("UPDATE so_tables SET tid=" + MMain.NT.NTID().ToString + ",param='" +
                                               MMain.NT.CONVAP(JsonConvert.SerializeObject(param)) + "' WHERE gguid='" &
                                               MMain.NT.CONVAP(Operazione("gguid")) & "'", errore, "23", False) Then
                                    Return False
                                End If
                                Call MMain.DB.SalvainSyncBOX(Sistema, "so_tables", Operazione("gguid"), 0)
                            End If

                        End If
                    End If

                Case 18
                    Dim so_fields As DataTable = Sistema.Tabella("SELECT * FROM so_fields WHERE gguid='" & MMain.NT.CONVAP(Operazione("gguid")) & "'")
                    If so_fields.Rows.Count > 0 Then
                        Dim param As Dictionary(Of String, Object) = MMain.NT.ConvertiInDizionario(so_fields.Rows(0)("param"))
                        If Not IsNothing(param) Then
                            ' ntab must exist in param, and it is compared with NT exactly, case
                            ' included. When equal, it is blanked rather than removed, so the key
                            ' stays in the JSON.
                            If param("ntab").ToString = Operazione("NT") Then
                                param("ntab") = ""
                            End If
                            If Not Sistema.EseguiSQL("UPDATE so_fields SET tid=" + MMain.NT.NTID().ToString + ",param='" +
                                           MMain.NT.CONVAP(JsonConvert.SerializeObject(param)) + "' WHERE gguid='" &
                                           MMain.NT.CONVAP(Operazione("gguid")) & "'", errore, "24", False) Then
                                Return False
                            End If

                            Call MMain.DB.SalvainSyncBOX(Sistema, "so_fields", Operazione("gguid"), 0)
                        End If
                    End If
                Case 19
                    Dim so_fields As DataTable = Sistema.Tabella("SELECT * FROM so_fields WHERE gguid='" & MMain.NT.CONVAP(Operazione("gguid")) & "'")
                    If so_fields.Rows.Count > 0 Then
                        Dim param As Dictionary(Of String, Object) = MMain.NT.ConvertiInDizionario(so_fields.Rows(0)("param"))
                        If Not IsNothing(param) Then
                            For Each comp As JObject In param("subtab")
                                ' The same exact comparison applied to each subtab entry. Every
                                ' entry needs an ntab property, or ToString throws and the Catch
                                ' returns E249Q.
                                If comp("ntab").ToString = Operazione("NT") Then
                                    comp("ntab") = ""
                                End If
                            Next
                            If Not Sistema.EseguiSQL("UPDATE so_fields SET tid=" + MMain.NT.NTID().ToString + ",param='" +
                                           MMain.NT.CONVAP(JsonConvert.SerializeObject(param)) + "' WHERE gguid='" &
                                           MMain.NT.CONVAP(Operazione("gguid")) & "'", errore, "28", False) Then
                                Return False
                            End If

                            Call MMain.DB.SalvainSyncBOX(Sistema, "so_fields", Operazione("gguid"), 0)
                        End If
                    End If

                Case 20
                    ' Cases 20 to 26 differ only in the table name given to
                    ' EliminaDefinitivamenteLight: so_schemesmo, so_schemes, so_prints,
                    ' so_scripts, so_scriptslua, so_archives and so_mails.
                    If EliminaDefinitivamenteLight(Sistema, "so_schemesmo", Operazione("gguid"), errore) = False Then Return False
                Case 21
                    If EliminaDefinitivamenteLight(Sistema, "so_schemes", Operazione("gguid"), errore) = False Then Return False
                Case 22
                    If EliminaDefinitivamenteLight(Sistema, "so_prints", Operazione("gguid"), errore) = False Then Return False
                Case 23
                    If EliminaDefinitivamenteLight(Sistema, "so_scripts", Operazione("gguid"), errore) = False Then Return False
                Case 24
                    If EliminaDefinitivamenteLight(Sistema, "so_scriptslua", Operazione("gguid"), errore) = False Then Return False
                Case 25
                    If EliminaDefinitivamenteLight(Sistema, "so_archives", Operazione("gguid"), errore) = False Then Return False
                Case 26
                    If EliminaDefinitivamenteLight(Sistema, "so_mails", Operazione("gguid"), errore) = False Then Return False
            End Select

        Catch ex As Exception
            ' Missing keys, malformed JSON and failed casts all end up here with the fixed code
            ' E249Q and the exception's message. Changes already written by an earlier UPDATE in
            ' the same branch are not undone.
            errore.CodiceErrore = "E249Q"
            errore.MessaggioErrore = ex.Message
            Return False
        End Try
        ' Reached by every branch that finished without a failed write, including the ones that
        ' found no row or could not parse param.
        Return True
    End Function

End Class
