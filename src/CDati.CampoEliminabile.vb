' Checks whether a field of a configured table can be removed by scanning the metadata tables
' so_forms, so_tables and so_fields for places that still name it. IsCampoEliminabile first
' applies a system-field guard. It then walks form parameters, table expressions, extraction and
' list-layout settings, triggers, SPLIT definitions and the parameters of fields with fieldtype
' 20, parsing their JSON with Newtonsoft.Json. With Estrai False the first reference found ends
' the call with a message in errore and a False result; with Estrai True each reference is
' appended to ListaOperazioni as a dictionary and the scan runs to the end. The sections run in a
' fixed order, so that order decides which message a blocked removal reports.
Imports DevExpress.XtraGrid.Columns
Imports Zenrerex.RichEditDataFileStore
Imports Zenrerex.UserInterface.RichEditor
Imports System.Web.Helpers
Imports Newtonsoft.Json
Imports System.Text.RegularExpressions
Imports DevExpress.Utils.Text

Partial Class CDati

    ''' <summary>
    ''' Returns True only when the whole scan finishes; every Return Nothing in this Boolean
    ''' function yields False, so callers must read errore to learn why. An exception also sets
    ''' CodiceErrore to E250, while a refusal sets only MessaggioErrore. ListaOperazioni is only
    ''' appended to, never created or cleared, so in Estrai mode it must already exist; an Add on
    ''' Nothing throws and ends in the Catch block.
    ''' </summary>
    Public Function IsCampoEliminabile(Sistema As CSistema, NomeTabella As String, NomeCampo As String, Estrai As Boolean, ByRef ListaOperazioni As List(Of Object), ByRef errore As CPocketSell.CErrore, Optional controllasistema As Boolean = True) As Boolean

        ' Reset runs outside the Try, so a Nothing errore raises to the caller instead of being
        ' reported as E250.
        errore.Reset()

        Try

            'CONTROLLO SE E SISTEMA
            Dim TabellaOfSystem As DataTable
            ' The guard applies only when controllasistema is True and the user is not SuperU.
            ' Names are tested by their first three characters, upper-cased, so 'so_users' gives
            ' 'SO_' and is refused at once. A name shorter than three characters yields a shorter
            ' string from Mid and never matches.
            If controllasistema = True AndAlso Not MMain.NT.SuperU AndAlso (UCase(Mid(NomeTabella, 1, 3)) = "SO_" Or UCase(Mid(NomeTabella, 1, 3)) = "LO_") Then
                ' No so_fields query is made for these prefixed tables; the refusal text comes
                ' from MMain.NT.TR with key IDELFIELDSYSTAB.
                errore.MessaggioErrore = MMain.NT.TR("IDELFIELDSYSTAB")
                Return Nothing
            ElseIf controllasistema = True AndAlso Not MMain.NT.SuperU Then
                ' For other tables the so_fields row of this field is read. Single quotes are
                ' doubled, so a name such as o'k stays inside the SQL literal.
                TabellaOfSystem = Sistema.Tabella("SELECT ofsystem FROM so_fields WHERE tablename='" & Replace(NomeTabella, "'", "''") & "' AND fieldname='" & Replace(NomeCampo, "'", "''") & "'")
                ' A missing row counts as not system. A nonzero ofsystem blocks the removal with
                ' IDELFIELDESS unless OpzioniAdmin is set.
                If TabellaOfSystem.Rows.Count > 0 AndAlso TabellaOfSystem.Rows(0)("ofsystem") <> 0 Then
                    If Sistema.OpzioniAdmin Then
                        Dim risposta = MMain.NT.CBOX(MMain.NT.TR("DELFIELDSYS"), FMessaggio.TipoPulsanti.SINO, FMessaggio.TipoIcona.Critico, "OK")
                        ' For admins only a No answer from the CBOX question blocks; any other
                        ' answer falls through to the reference scan, as for an ordinary field.
                        If risposta = FMessaggio.TipoMessaggio.No Then
                            errore.MessaggioErrore = MMain.NT.TR("IDELFIELDESS")
                            Return Nothing
                        End If
                    Else
                        errore.MessaggioErrore = MMain.NT.TR("IDELFIELDESS")
                        Return Nothing
                    End If
                End If
            End If

            'guarda dentro forms
            Dim TabellaForms As DataTable = Sistema.Tabella("SELECT * FROM so_forms WHERE eli=0")
            ' Every non-deleted form (eli=0) is read. Only forms bound to NomeTabella whose param
            ' converts to a non-Nothing dictionary are searched.
            For Each tabforms As DataRow In TabellaForms.Rows
                Dim dizparam = MMain.NT.ConvertiInDizionario(tabforms("param"))

                If tabforms("tablename") = NomeTabella And Not IsNothing(dizparam) Then

                    ' The search runs on the raw param text, not on the parsed dictionary. Both
                    ' sides are upper-cased and the field is wrapped in brackets, so field
                    ' 'prezzo' matches any occurrence of '[PREZZO]' but not a bare 'prezzo'.
                    If InStr(UCase(tabforms("param")), "[" & UCase(NomeCampo) & "]") > 0 Then
                        ' This Not Estrai / Else pattern repeats in every section. In check mode
                        ' the first hit returns False with a message naming the place. In
                        ' extraction mode the hit becomes a dictionary with keys NT, NC, gguid,
                        ' tipo, group and desc, and the scan continues.
                        If Not Estrai Then
                            errore.MessaggioErrore = MMain.NT.TR("NODELETEFIELD1") & tabforms("formlabel")
                            Return Nothing
                        Else
                            Dim DizOperazione As New Dictionary(Of String, Object)
                            DizOperazione.Add("NT", NomeTabella)
                            DizOperazione.Add("NC", NomeCampo)
                            DizOperazione.Add("gguid", tabforms("gguid"))
                            ' tipo 0 marks a form parameter. Each later section uses its own tipo
                            ' value so entries from different places can be told apart, while
                            ' gguid carries the row that holds the reference.
                            DizOperazione.Add("tipo", 0)
                            DizOperazione.Add("group", MMain.NT.TR("FORMS") & " (" & MMain.NT.TR("PARAMETER2") & ")")
                            DizOperazione.Add("desc", tabforms("formlabel"))
                            ListaOperazioni.Add(DizOperazione)
                        End If
                    End If

                End If
            Next
            'guarda intabella le expression
            Dim TabellaTables As DataTable = Sistema.Tabella("SELECT * FROM so_tables WHERE eli=0")
            ' All non-deleted tables are read, not just NomeTabella, because expressions on other
            ' tables can name this field in table.field form.
            For Each tabtable As DataRow In TabellaTables.Rows

                ' An empty JSON object cannot be deserialized into a list, so '{}' is turned into
                ' an empty string. Json.NET deserializes that to Nothing, and the IsNothing test
                ' below then skips the row. The change is made only on the in-memory DataRow.
                If tabtable("expressions") = "{}" Then
                    tabtable("expressions") = ""
                End If

                ' Each element is cast to JObject by the For Each loops below and is read through
                ' its key and exp properties.
                Dim expressions As List(Of Object) = JsonConvert.DeserializeObject(Of List(Of Object))(tabtable("expressions"))

                If Not IsNothing(expressions) Then
                    ' On the table itself both the expression key and its text are examined. On
                    ' other tables, and on this table when it has no expressions, only
                    ' table-qualified references in the text are looked for.
                    If tabtable("tablename") = NomeTabella And expressions.Count > 0 Then

                        'SE è LA TABELLA STESSA GUARDO TUTTE LE COSE
                        For Each expr As Newtonsoft.Json.Linq.JObject In expressions

                            ' The key is compared after MMain.NT.NPAR, with UCase on both sides; a
                            ' match gives tipo 1 with the key as desc.
                            If UCase(MMain.NT.NPAR(expr.Item("key").ToString)) = UCase(NomeCampo) Then
                                If Not Estrai Then
                                    ' The table name is appended before Replace runs, so a '*C*'
                                    ' placeholder anywhere in the combined text is filled with
                                    ' NomeCampo.
                                    errore.MessaggioErrore = Replace(MMain.NT.TR("NODELETEFIELD2") & NomeTabella, "*C*", NomeCampo)
                                    Return Nothing
                                Else
                                    Dim DizOperazione As New Dictionary(Of String, Object)
                                    DizOperazione.Add("NT", tabtable("tablename"))
                                    DizOperazione.Add("NC", NomeCampo)
                                    DizOperazione.Add("gguid", tabtable("gguid"))
                                    DizOperazione.Add("tipo", 1)
                                    DizOperazione.Add("group", MMain.NT.TR("EXPRESSIONS"))
                                    DizOperazione.Add("desc", expr.Item("key").ToString)
                                    ListaOperazioni.Add(DizOperazione)
                                End If
                            End If

                            ' This test is independent of the key test above. One expression whose
                            ' key is the field and whose exp also contains '[FIELD]' produces two
                            ' entries, tipo 1 and tipo 2.
                            If InStr(UCase(expr.Item("exp").ToString), UCase("[" & NomeCampo & "]")) > 0 Then
                                If Not Estrai Then
                                    errore.MessaggioErrore = Replace(MMain.NT.TR("NODELETEFIELD2") & NomeTabella, "*C*", NomeCampo)
                                    Return Nothing
                                Else
                                    Dim DizOperazione As New Dictionary(Of String, Object)
                                    DizOperazione.Add("NT", tabtable("tablename"))
                                    DizOperazione.Add("NC", NomeCampo)
                                    DizOperazione.Add("gguid", tabtable("gguid"))
                                    DizOperazione.Add("tipo", 2)
                                    DizOperazione.Add("group", MMain.NT.TR("EXPRESSIONS"))
                                    DizOperazione.Add("desc", expr.Item("exp").ToString)
                                    ListaOperazioni.Add(DizOperazione)
                                End If
                            End If

                        Next

                    Else
                        'SE NON E LA TABELLA VEDO SE NEL LINK DELLE EXPRESSION FINISCE SU DI ME.. UOVO NON SI PUO FARE SENZA ANALISI DEEP

                        For Each expr As Newtonsoft.Json.Linq.JObject In expressions

                            ' Here the text must contain the upper-cased 'TABLE.FIELD' form. With
                            ' NomeTabella 'ordini' and NomeCampo 'totale' the search string is
                            ' 'ORDINI.TOTALE'. The entry's NT is the table that owns the
                            ' expression, not NomeTabella.
                            If InStr(UCase(expr.Item("exp").ToString), UCase(NomeTabella) & "." & UCase(NomeCampo)) > 0 Then
                                If Not Estrai Then
                                    errore.MessaggioErrore = Replace(MMain.NT.TR("NODELETEFIELD2") & NomeTabella, "*C*", NomeCampo)
                                    Return Nothing
                                Else
                                    Dim DizOperazione As New Dictionary(Of String, Object)
                                    DizOperazione.Add("NT", tabtable("tablename"))
                                    DizOperazione.Add("NC", NomeCampo)
                                    DizOperazione.Add("gguid", tabtable("gguid"))
                                    DizOperazione.Add("tipo", 3)
                                    DizOperazione.Add("group", MMain.NT.TR("EXPRESSIONS"))
                                    DizOperazione.Add("desc", expr.Item("exp").ToString)
                                    ListaOperazioni.Add(DizOperazione)
                                End If
                            End If

                        Next


                    End If
                End If

            Next

            'EXTRACTION ON EVENT
            TabellaTables = Sistema.Tabella("SELECT * FROM so_tables WHERE eli=0 AND tablename='" & Replace(NomeTabella, "'", "''") & "'")
            ' This query reads only NomeTabella's own rows, so the extractions and list layout
            ' checked next are those defined on the table being changed.
            For Each tabtable As DataRow In TabellaTables.Rows
                Dim dizparam = MMain.NT.ConvertiInDizionario(tabtable("param"))
                If Not IsNothing(dizparam) Then
                    If dizparam.ContainsKey("extractions") Then

                        ' extractions is iterated as JSON objects, each holding an ABBI array of
                        ' mappings. A mapping whose FROM, after NPAR and UCase, equals the field
                        ' gives tipo 4.
                        For Each extractions As Newtonsoft.Json.Linq.JObject In dizparam("extractions")
                            'adesso uno alla volta
                            For Each abbinamento As Newtonsoft.Json.Linq.JObject In extractions("ABBI")
                                If UCase(MMain.NT.NPAR(abbinamento("FROM").ToString)) = UCase(NomeCampo) Then
                                    If Not Estrai Then
                                        ' Unlike the expression messages, Replace runs before the
                                        ' table name is appended, so only the TR text is searched
                                        ' for '*C*'.
                                        errore.MessaggioErrore = Replace(MMain.NT.TR("NODELETEFIELD3"), "*C*", NomeCampo) & NomeTabella
                                        Return Nothing
                                    Else
                                        Dim DizOperazione As New Dictionary(Of String, Object)
                                        DizOperazione.Add("NT", tabtable("tablename"))
                                        DizOperazione.Add("NC", NomeCampo)
                                        DizOperazione.Add("gguid", tabtable("gguid"))
                                        DizOperazione.Add("tipo", 4)
                                        DizOperazione.Add("group", MMain.NT.TR("EXTRACTIONSTABLE"))
                                        DizOperazione.Add("desc", MMain.NT.TR("TABLE") & " " & tabtable("tablename"))
                                        ListaOperazioni.Add(DizOperazione)
                                    End If
                                End If
                            Next
                        Next

                    End If

                    ' list_layout is read as a single JSON object with optional title, subtitle
                    ' and value properties.
                    If dizparam.ContainsKey("list_layout") Then
                        Dim lista As Newtonsoft.Json.Linq.JObject = dizparam("list_layout")

                        ' The field name is searched without brackets in the whole serialized
                        ' layout, upper-cased. Any occurrence of the name as a substring counts,
                        ' whichever property holds it.
                        If InStr(UCase(lista.ToString), UCase(NomeCampo)) > 0 Then
                            If Not Estrai Then
                                errore.MessaggioErrore = Replace(MMain.NT.TR("NODELETEFIELD4"), "*C*", NomeCampo) & NomeTabella
                                Return Nothing
                            Else
                                Dim DizOperazione As New Dictionary(Of String, Object)
                                DizOperazione.Add("NT", tabtable("tablename"))
                                DizOperazione.Add("NC", NomeCampo)
                                DizOperazione.Add("gguid", tabtable("gguid"))
                                DizOperazione.Add("tipo", 5)
                                ' The group is set here, before the title, subtitle and value
                                ' checks; those checks add a group only when the key is still
                                ' absent.
                                If Not DizOperazione.ContainsKey("group") Then
                                    DizOperazione.Add("group", MMain.NT.TR("FIELDSUBTITLE"))
                                End If
                                ' fistring becomes the text shown in brackets in desc. It is the
                                ' title by default and is replaced by subtitle and then value when
                                ' they contain the field, so the last matching property wins. With
                                ' title '[nome]' and value '[prezzo]' for field prezzo, desc ends
                                ' with '([prezzo])'.
                                Dim fistring As String = ""
                                ' TryGetValue with Nothing as the out argument serves only as a
                                ' presence test for the key.
                                If lista.TryGetValue("title", Nothing) Then
                                    fistring = lista("title").ToString
                                    If InStr(UCase(lista("title").ToString), UCase(NomeCampo)) > 0 Then
                                        fistring = lista("title").ToString
                                        If Not DizOperazione.ContainsKey("group") Then
                                            DizOperazione.Add("group", MMain.NT.TR("FIELDTITLE"))
                                        End If

                                    End If
                                End If
                                If lista.TryGetValue("subtitle", Nothing) Then
                                    If InStr(UCase(lista("subtitle").ToString), UCase(NomeCampo)) > 0 Then
                                        fistring = lista("subtitle").ToString
                                        If Not DizOperazione.ContainsKey("group") Then
                                            DizOperazione.Add("group", MMain.NT.TR("FIELDSUBTITLE"))
                                        End If
                                    End If
                                End If
                                If lista.TryGetValue("value", Nothing) Then
                                    If InStr(UCase(lista("value").ToString), UCase(NomeCampo)) > 0 Then
                                        fistring = lista("value").ToString
                                        If Not DizOperazione.ContainsKey("group") Then
                                            DizOperazione.Add("group", MMain.NT.TR("FIELDSVALUE"))
                                        End If
                                    End If
                                End If
                                ' desc joins the TABLE text from TR, the table name and the chosen
                                ' layout text in brackets.
                                DizOperazione.Add("desc", MMain.NT.TR("TABLE") & " " & tabtable("tablename") & " (" & fistring & ")")
                                ListaOperazioni.Add(DizOperazione)
                            End If
                        End If

                    End If

                End If
            Next

            TabellaTables = Sistema.Tabella("SELECT * FROM so_tables WHERE eli=0")
            ' A second pass over all non-deleted tables looks at extractions, triggers and SPLIT
            ' definitions, including those on other tables that point at NomeTabella.
            For Each tabtable As DataRow In TabellaTables.Rows
                Dim dizparam = MMain.NT.ConvertiInDizionario(tabtable("param"))

                If Not IsNothing(dizparam) Then

                    If dizparam.ContainsKey("extractions") Then

                        For Each extractions As Newtonsoft.Json.Linq.JObject In dizparam("extractions")

                            ' Only extractions whose TO names NomeTabella, compared upper-cased,
                            ' are examined. Within them, a mapping whose TO after NPAR equals the
                            ' field gives tipo 6, and the message names the table that owns the
                            ' extraction.
                            If UCase(extractions("TO").ToString) = UCase(NomeTabella) Then

                                For Each abbinamento As Newtonsoft.Json.Linq.JObject In extractions("ABBI")
                                    If UCase(MMain.NT.NPAR(abbinamento("TO").ToString)) = UCase(NomeCampo) Then
                                        If Not Estrai Then
                                            errore.MessaggioErrore = Replace(MMain.NT.TR("NODELETEFIELD5"), "*C*", NomeCampo) & tabtable("tablename")
                                            Return Nothing
                                        Else
                                            Dim DizOperazione As New Dictionary(Of String, Object)
                                            DizOperazione.Add("NT", tabtable("tablename"))
                                            DizOperazione.Add("NC", NomeCampo)
                                            DizOperazione.Add("gguid", tabtable("gguid"))
                                            DizOperazione.Add("tipo", 6)
                                            DizOperazione.Add("group", MMain.NT.TR("EXTRACTIONSTABLE"))
                                            DizOperazione.Add("desc", MMain.NT.TR("TABLE") & " " & tabtable("tablename"))
                                            ListaOperazioni.Add(DizOperazione)
                                        End If
                                    End If
                                Next

                            End If

                        Next


                    End If

                    ' Each trigger is handled by where it lives. On NomeTabella itself the trigger
                    ' key or its ABBI targets are checked. On any other table, the trigger's sql
                    ' text must mention NomeTabella before its ABBI sources are checked.
                    If dizparam.ContainsKey("trigger") Then

                        For Each trigger As Newtonsoft.Json.Linq.JObject In dizparam("trigger")

                            ' On the own table, a key whose NPAR form equals the field gives tipo
                            ' 7; here NPAR receives the already upper-cased key. Only when the key
                            ' does not match are the ABBI TO targets searched for '[FIELD]',
                            ' giving tipo 8.
                            If UCase(tabtable("tablename")) = UCase(NomeTabella) Then

                                'trigger sulla tabella stessa, del tipo read
                                If MMain.NT.NPAR(UCase(trigger("key").ToString)) = UCase(NomeCampo) Then
                                    If Not Estrai Then
                                        errore.MessaggioErrore = Replace(MMain.NT.TR("NODELETEFIELD6"), "*C*", NomeCampo) & tabtable("tablename")
                                        Return Nothing
                                    Else
                                        Dim DizOperazione As New Dictionary(Of String, Object)
                                        DizOperazione.Add("NT", tabtable("tablename"))
                                        DizOperazione.Add("NC", NomeCampo)
                                        DizOperazione.Add("gguid", tabtable("gguid"))
                                        DizOperazione.Add("tipo", 7)
                                        DizOperazione.Add("group", MMain.NT.TR("READTRIGGER"))
                                        DizOperazione.Add("desc", MMain.NT.TR("TABLE") & " " & tabtable("tablename"))
                                        ListaOperazioni.Add(DizOperazione)
                                    End If
                                Else
                                    'probabile trigger sulla tabella stessa, del tipo valueto
                                    For Each abbinamento As Newtonsoft.Json.Linq.JObject In trigger("ABBI")
                                        ' One entry is added per matching mapping, so a trigger
                                        ' that writes the field through two mappings yields two
                                        ' tipo 8 entries.
                                        If InStr(UCase(abbinamento("TO").ToString), UCase("[" & NomeCampo & "]")) > 0 Then
                                            If Not Estrai Then
                                                errore.MessaggioErrore = Replace(MMain.NT.TR("NODELETEFIELD6"), "*C*", NomeCampo) & tabtable("tablename")
                                                Return Nothing
                                            Else
                                                Dim DizOperazione As New Dictionary(Of String, Object)
                                                DizOperazione.Add("NT", tabtable("tablename"))
                                                DizOperazione.Add("NC", NomeCampo)
                                                DizOperazione.Add("gguid", tabtable("gguid"))
                                                DizOperazione.Add("tipo", 8)
                                                DizOperazione.Add("group", MMain.NT.TR("READTRIGGER"))
                                                DizOperazione.Add("desc", MMain.NT.TR("TABLE") & " " & tabtable("tablename"))
                                                ListaOperazioni.Add(DizOperazione)
                                            End If
                                        End If
                                    Next
                                End If

                            Else
                                'potrebbe essere il trigger che si muove verso l' interno della tabella mia, type = valuein
                                If InStr(UCase(trigger("sql").ToString), UCase(NomeTabella)) > 0 Then
                                    ' This loop is reached only when the sql text contains the
                                    ' upper-cased table name as a substring. Mappings whose FROM
                                    ' contains '[FIELD]' then give tipo 9, and the entry names the
                                    ' table that owns the trigger.
                                    For Each abbinamento As Newtonsoft.Json.Linq.JObject In trigger("ABBI")
                                        If InStr(UCase(abbinamento("FROM").ToString), UCase("[" & NomeCampo & "]")) > 0 Then
                                            If Not Estrai Then
                                                errore.MessaggioErrore = Replace(MMain.NT.TR("NODELETEFIELD6"), "*C*", NomeCampo) & tabtable("tablename")
                                                Return Nothing
                                            Else
                                                Dim DizOperazione As New Dictionary(Of String, Object)
                                                DizOperazione.Add("NT", tabtable("tablename"))
                                                DizOperazione.Add("NC", NomeCampo)
                                                DizOperazione.Add("gguid", tabtable("gguid"))
                                                DizOperazione.Add("tipo", 9)
                                                DizOperazione.Add("group", MMain.NT.TR("READTRIGGER"))
                                                DizOperazione.Add("desc", MMain.NT.TR("TABLE") & " " & tabtable("tablename"))
                                                ListaOperazioni.Add(DizOperazione)
                                            End If
                                        End If
                                    Next
                                End If
                            End If
                        Next

                    End If

                    If dizparam.ContainsKey("triggerw") Then
                        For Each trigger As Newtonsoft.Json.Linq.JObject In dizparam("triggerw")

                        Next

                    End If

                    ' SPLIT is read as a JSON array, and each item keeps its settings under DAT.
                    If dizparam.ContainsKey("SPLIT") = True Then
                        Dim FieldValueAllocators As Newtonsoft.Json.Linq.JArray = dizparam("SPLIT")

                        For Each item As Newtonsoft.Json.Linq.JObject In FieldValueAllocators

                            ' On NomeTabella itself, any reference in an item sets
                            ' TrovatoRiferimento, so a single tipo 16 entry is added per item
                            ' however many keys matched.
                            If tabtable("tablename") = NomeTabella Then

                                ' The flag collects hits from the seven direct DAT keys CDP, CRIP,
                                ' CVP, PAP, CDA, CVA and PAA, compared with '=' after NPAR and
                                ' without UCase. It also collects hits from the ABBI and ABBIV
                                ' mappings.
                                Dim TrovatoRiferimento As Boolean = False

                                'check del campo principale se lo devo eliminare devo verificare che non ci sia il riferimento ad una MASTERTABLE
                                If MMain.NT.NPAR(item("DAT")("CDP").ToString) = NomeCampo Then
                                    TrovatoRiferimento = True
                                End If
                                If MMain.NT.NPAR(item("DAT")("CRIP").ToString) = NomeCampo Then
                                    TrovatoRiferimento = True
                                End If
                                If MMain.NT.NPAR(item("DAT")("CVP").ToString) = NomeCampo Then
                                    TrovatoRiferimento = True
                                End If
                                If MMain.NT.NPAR(item("DAT")("PAP").ToString) = NomeCampo Then
                                    TrovatoRiferimento = True
                                End If
                                If MMain.NT.NPAR(item("DAT")("CDA").ToString) = NomeCampo Then
                                    TrovatoRiferimento = True
                                End If
                                If MMain.NT.NPAR(item("DAT")("CVA").ToString) = NomeCampo Then
                                    TrovatoRiferimento = True
                                End If
                                If MMain.NT.NPAR(item("DAT")("PAA").ToString) = NomeCampo Then
                                    TrovatoRiferimento = True
                                End If


                                Dim DAT As Newtonsoft.Json.Linq.JObject = item("DAT")
                                ' The loop runs only when DAT has an ABBI key.
                                If DAT.TryGetValue("ABBI", Nothing) Then

                                    For Each abbinamento As Newtonsoft.Json.Linq.JObject In item("DAT")("ABBI")
                                        ' ABBI and ABBIV are searched by substring on the
                                        ' upper-cased NPAR form, without brackets. Each loop stops
                                        ' at its first hit, since the flag is already set.
                                        If InStr(UCase(MMain.NT.NPAR(abbinamento("FROM").ToString)), UCase(NomeCampo)) > 0 Then
                                            TrovatoRiferimento = True
                                            Exit For
                                        End If
                                    Next

                                End If
                                'cerco anche nella pila
                                If DAT.TryGetValue("ABBIV", Nothing) Then

                                    For Each abbinamento As Newtonsoft.Json.Linq.JObject In item("DAT")("ABBIV")
                                        If InStr(UCase(MMain.NT.NPAR(abbinamento("FROM").ToString)), UCase(NomeCampo)) > 0 Then
                                            TrovatoRiferimento = True
                                            Exit For
                                        End If
                                    Next

                                End If

                                ' The blocking message reuses NODELETEFIELD6, the same key as the
                                ' trigger checks, and names the table that owns the SPLIT.
                                If TrovatoRiferimento = True Then
                                    If Not Estrai Then
                                        errore.MessaggioErrore = Replace(MMain.NT.TR("NODELETEFIELD6"), "*C*", NomeCampo) & tabtable("tablename")
                                        Return Nothing
                                    Else
                                        Dim DizOperazione As New Dictionary(Of String, Object)
                                        DizOperazione.Add("NT", tabtable("tablename"))
                                        DizOperazione.Add("NC", NomeCampo)
                                        DizOperazione.Add("gguid", tabtable("gguid"))
                                        DizOperazione.Add("tipo", 16)
                                        DizOperazione.Add("group", MMain.NT.TR("VALUEALLOCATORS"))
                                        DizOperazione.Add("desc", MMain.NT.TR("TABLE") & " " & tabtable("tablename"))
                                        ListaOperazioni.Add(DizOperazione)
                                    End If
                                End If

                            Else

                                ' For SPLIT items on other tables, only those whose DAT TAA equals
                                ' NomeTabella are examined, and the TO side of their mappings is
                                ' compared with the field.
                                If item("DAT")("TAA").ToString = NomeTabella Then

                                    'potrebbe essere il trigger che si muove verso l' interno della tabella mia, type = valuein
                                    For Each abbinamento As Newtonsoft.Json.Linq.JObject In item("DAT")("ABBI")
                                        ' A mapping whose TO, after NPAR and UCase, equals the
                                        ' field gives tipo 17.
                                        If UCase(MMain.NT.NPAR(abbinamento("TO").ToString)) = UCase(NomeCampo) Then
                                            If Not Estrai Then
                                                errore.MessaggioErrore = Replace(MMain.NT.TR("NODELETEFIELD6"), "*C*", NomeCampo) & tabtable("tablename")
                                                Return Nothing
                                            Else
                                                Dim DizOperazione As New Dictionary(Of String, Object)
                                                DizOperazione.Add("NT", tabtable("tablename"))
                                                DizOperazione.Add("NC", NomeCampo)
                                                DizOperazione.Add("gguid", tabtable("gguid"))
                                                DizOperazione.Add("tipo", 17)
                                                DizOperazione.Add("group", MMain.NT.TR("VALUEALLOCATORS"))
                                                DizOperazione.Add("desc", MMain.NT.TR("TABLE") & " " & tabtable("tablename"))
                                                ListaOperazioni.Add(DizOperazione)
                                            End If
                                        End If
                                    Next

                                    'innanzitutto cerco nella sezione PILA qualcosa che torna
                                    If Not IsNothing(item("DAT")("ABBIV")) Then
                                    ' ABBIV mappings are checked the same way and also give tipo
                                    ' 17. A JObject index on a missing key returns Nothing, which
                                    ' the IsNothing test catches before iterating.
                                    For Each abbinamento As Newtonsoft.Json.Linq.JObject In item("DAT")("ABBIV")
                                        If UCase(MMain.NT.NPAR(abbinamento("TO").ToString)) = UCase(NomeCampo) Then
                                            If Not Estrai Then
                                                errore.MessaggioErrore = Replace(MMain.NT.TR("NODELETEFIELD6"), "*C*", NomeCampo) & tabtable("tablename")
                                                Return Nothing
                                            Else
                                                Dim DizOperazione As New Dictionary(Of String, Object)
                                                DizOperazione.Add("NT", tabtable("tablename"))
                                                DizOperazione.Add("NC", NomeCampo)
                                                DizOperazione.Add("gguid", tabtable("gguid"))
                                                DizOperazione.Add("tipo", 17)
                                                DizOperazione.Add("group", MMain.NT.TR("VALUEALLOCATORS"))
                                                DizOperazione.Add("desc", MMain.NT.TR("TABLE") & " " & tabtable("tablename"))
                                                ListaOperazioni.Add(DizOperazione)
                                            End If
                                        End If
                                    Next
                                    End If

                                End If

                            End If

                        Next
                    End If

                End If
            Next

            'SUBTABLES
            Dim Tabablesubtable As DataTable = Sistema.Tabella("SELECT * FROM so_fields WHERE fieldtype=20")
            ' Every so_fields row with fieldtype 20 is examined, whatever its table, but only when
            ' its param converts to a non-empty dictionary.
            For Each subtab As DataRow In Tabablesubtable.Rows
                Dim dizparam = MMain.NT.ConvertiInDizionario(subtab("param"))
                If Not IsNothing(dizparam) AndAlso dizparam.Count > 0 Then

                    'VEDO AL MASTER TABLE COME SONO CABLATO
                    If dizparam("ntab").ToString = NomeTabella Then
                        ' When the param names NomeTabella under ntab, its ABBI mappings are
                        ' searched for '[FIELD]' in FROM. The row is skipped when it is the field
                        ' being removed or lives on NomeTabella itself. A hit gives tipo 10 with
                        ' NT set to NomeTabella rather than the row's table.
                        For Each ABBI As Newtonsoft.Json.Linq.JObject In dizparam("ABBI")

                            If InStr(UCase(ABBI("FROM").ToString), UCase("[" & NomeCampo & "]")) > 0 And subtab("fieldname") <> NomeCampo And subtab("tablename") <> NomeTabella Then
                                'se abbia un link verso il mio dato
                                If Not Estrai Then
                                    ' This message names the referencing field and, in brackets,
                                    ' its table, rather than NomeCampo.
                                    errore.MessaggioErrore = Replace(MMain.NT.TR("NODELETEFIELD7"), "*C*", subtab("fieldname")) & " (" & subtab("tablename") & ")"
                                    Return Nothing

                                Else
                                    Dim DizOperazione As New Dictionary(Of String, Object)
                                    DizOperazione.Add("NT", NomeTabella)
                                    DizOperazione.Add("NC", NomeCampo)
                                    DizOperazione.Add("gguid", subtab("gguid"))
                                    DizOperazione.Add("tipo", 10)
                                    DizOperazione.Add("group", MMain.NT.TR("SUBTABLE"))
                                    DizOperazione.Add("desc", subtab("tablename") & " (" & subtab("fieldname") & ")")
                                    ListaOperazioni.Add(DizOperazione)
                                End If
                            End If

                        Next
                    End If

                    If subtab("tablename") = NomeTabella Then

                        For Each ABBI As Newtonsoft.Json.Linq.JObject In dizparam("ABBI")

                            ' Here the whole TO string must equal '[FIELD]', compared upper-cased,
                            ' so '[PREZZO]' matches but 'x[PREZZO]' does not. A hit gives tipo 11.
                            If UCase(ABBI("TO").ToString) = UCase("[" & NomeCampo & "]") And subtab("fieldname") <> NomeCampo Then
                                'se abbia un link verso il mio dato
                                If Not Estrai Then
                                    errore.MessaggioErrore = Replace(MMain.NT.TR("NODELETEFIELD7"), "*C*", subtab("fieldname")) & " (" & subtab("tablename") & ")"
                                    Return Nothing

                                Else
                                    Dim DizOperazione As New Dictionary(Of String, Object)
                                    DizOperazione.Add("NT", subtab("tablename"))
                                    DizOperazione.Add("NC", NomeCampo)
                                    DizOperazione.Add("gguid", subtab("gguid"))
                                    DizOperazione.Add("tipo", 11)
                                    DizOperazione.Add("group", MMain.NT.TR("SUBTABLE"))
                                    DizOperazione.Add("desc", subtab("tablename") & " (" & subtab("fieldname") & ")")
                                    ListaOperazioni.Add(DizOperazione)
                                End If
                            End If

                        Next

                    End If

                    For Each subtabject As Newtonsoft.Json.Linq.JObject In dizparam("subtab") ' le subtabelle che ci sono a valle
                        ' Each nested subtab entry that names NomeTabella under ntab is checked
                        ' twice. FROM substrings on rows outside NomeTabella give tipo 12;
                        ' whole-string TO matches on rows of NomeTabella give tipo 13.
                        If NomeTabella = subtabject("ntab").ToString Then

                            For Each ABBI As Newtonsoft.Json.Linq.JObject In subtabject("ABBI")

                                If InStr(UCase(ABBI("FROM").ToString), UCase("[" & NomeCampo & "]")) > 0 And subtab("fieldname") <> NomeCampo And subtab("tablename") <> NomeTabella Then
                                    'se abbia un link verso il mio dato
                                    If Not Estrai Then
                                        errore.MessaggioErrore = Replace(MMain.NT.TR("NODELETEFIELD7"), "*C*", subtab("fieldname")) & " (" & subtab("tablename") & ")"
                                        Return Nothing

                                    Else
                                        Dim DizOperazione As New Dictionary(Of String, Object)
                                        DizOperazione.Add("NT", subtab("tablename"))
                                        DizOperazione.Add("NC", NomeCampo)
                                        DizOperazione.Add("gguid", subtab("gguid"))
                                        DizOperazione.Add("tipo", 12)
                                        DizOperazione.Add("group", MMain.NT.TR("SUBTABLE"))
                                        DizOperazione.Add("desc", subtab("tablename") & " (" & subtab("fieldname") & ")")
                                        ListaOperazioni.Add(DizOperazione)
                                    End If
                                End If

                            Next

                            ' The table conditions of this loop and the previous one exclude each
                            ' other, so a given row can produce tipo 12 or tipo 13 entries, never
                            ' both.
                            For Each ABBI As Newtonsoft.Json.Linq.JObject In subtabject("ABBI")

                                If UCase(ABBI("TO").ToString) = UCase("[" & NomeCampo & "]") And subtab("fieldname") <> NomeCampo And subtab("tablename") = NomeTabella Then
                                    'se abbia un link verso il mio dato
                                    If Not Estrai Then
                                        errore.MessaggioErrore = Replace(MMain.NT.TR("NODELETEFIELD7"), "*C*", subtab("fieldname")) & " (" & subtab("tablename") & ")"
                                        Return Nothing

                                    Else
                                        Dim DizOperazione As New Dictionary(Of String, Object)
                                        DizOperazione.Add("NT", subtab("tablename"))
                                        DizOperazione.Add("NC", NomeCampo)
                                        DizOperazione.Add("gguid", subtab("gguid"))
                                        DizOperazione.Add("tipo", 13)
                                        DizOperazione.Add("group", MMain.NT.TR("SUBTABLE"))
                                        DizOperazione.Add("desc", subtab("tablename") & " (" & subtab("fieldname") & ")")
                                        ListaOperazioni.Add(DizOperazione)
                                    End If
                                End If

                            Next

                        End If
                    Next


                End If

            Next

            ' This line is reached only when no section returned early. In check mode it means no
            ' reference was found; in extraction mode ListaOperazioni holds every reference found,
            ' possibly none.
            Return True

        Catch ex As Exception
            ' Any exception in the queries or JSON access lands here, such as ToString on a
            ' missing property or a cast of a non-object element to JObject. In extraction mode,
            ' entries added before the failure stay in ListaOperazioni.
            errore.CodiceErrore = "E250"
            errore.MessaggioErrore = ex.Message
            Return Nothing
        End Try

    End Function


End Class
