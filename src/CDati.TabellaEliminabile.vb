' Decides whether a user table can be dropped by scanning the metadata tables (so_forms,
' so_tables, so_fields and the schema, print, script, archive and mail tables) for anything that
' refers to it. With Estrai False, a form, additional-table or subtable reference ends the scan
' with an error code and translated message in errore. With Estrai True those references are
' instead appended as dictionaries to ListaOperazioni. Schemas, prints, scripts, archives and mail
' templates are appended in both modes and never block. Each field of the table also goes through
' IsCampoEliminabile, which shares the same Estrai flag, list and error object.
Imports Newtonsoft.Json
Imports System.Drawing.Printing
Imports DevExpress.XtraReports.UI
Imports System.Security.Cryptography
Imports System.IO.Compression
Imports Newtonsoft.Json.Linq
Imports DevExpress.XtraPrinting.Native
Imports System.Runtime.InteropServices
Imports DevExpress.Charts.Native

Friend Partial Class CDati

    ''' <summary>
    ''' Returns True only when every check is passed. errore must already be an instance because it
    ''' is reset first. ListaOperazioni must be a list: if it is Nothing, the first Add throws, and
    ''' the Catch reports that as E249. Entries appended before a False return stay in the list.
    ''' </summary>
    Public Function IsTabellaEliminabile(Sistema As CSistema, NomeTabella As String, Estrai As Boolean, ByRef ListaOperazioni As List(Of Object), ByRef errore As CPocketSell.CErrore) As Boolean

        errore.Reset()

        Try
            ' Se non è superutente non può eliminare le tabelle che iniziano per SO_ o LO_

            If Not MMain.NT.SuperU AndAlso (UCase(Mid(NomeTabella, 1, 3)) = "SO_" Or UCase(Mid(NomeTabella, 1, 3)) = "LO_" Or UCase(NomeTabella) = "INFO") Then
                ' Runs before any query. The prefix test takes the first three characters, so
                ' "so_clienti" becomes "SO_". Both this test and the "INFO" match ignore case. A
                ' name shorter than three characters simply fails the prefix test.
                errore.CodiceErrore = "243"
                errore.MessaggioErrore = MMain.NT.TR("NODELETETABLE1")
                Return False
            End If

            ' Esamina le FORMS

            Dim TableForms As DataTable = Sistema.Tabella("SELECT * FROM so_forms WHERE eli=0 ORDER by ind")

            ' Every live form is checked. A form bound to this table blocks deletion in check mode
            ' and becomes an entry of kind 14 in extract mode.
            For Each rForms As DataRow In TableForms.Rows
                Dim RForms1 = MMain.NT.ConvertiInDizionario(rForms("param"))
                ' The table names are compared case-insensitively, so "Clienti" matches a form
                ' bound to "CLIENTI".
                If UCase(rForms("tablename")) = UCase(NomeTabella) Then
                    If Not Estrai Then
                        errore.CodiceErrore = "E244"
                        errore.MessaggioErrore = MMain.NT.TR("NODELETETABLE2") & rForms("formlabel")
                        Return False
                    Else
                        ' Every entry built in this method has the same shape: NT is the table, NC
                        ' is left empty, gguid identifies the referring record, tipo is the kind,
                        ' group is the translated heading and desc is the label.
                        Dim ll As New Dictionary(Of String, Object)
                        ll.Add("NT", NomeTabella)
                        ll.Add("NC", "")
                        ll.Add("gguid", rForms("gguid"))
                        ll.Add("tipo", 14)
                        ll.Add("group", MMain.NT.TR("FORMS"))
                        ll.Add("desc", rForms("formlabel"))
                        ListaOperazioni.Add(ll)
                    End If
                End If
            Next rForms

            ' Righe e prima tabella
            If UCase(NomeTabella) <> UCase(MMain.NT.SuffissoRighe) And Len(NomeTabella) >= Len(MMain.NT.SuffissoRighe) Then

                ' Worked example with SuffissoRighe = "_RIGHE" and NomeTabella = "ORDINI_RIGHE":
                ' the length is 12 and the suffix length is 6. Mid from 12-6+1 = 7 gives "_RIGHE",
                ' and the first 6 characters give "ORDINI". The guard above prevents a negative
                ' length when the name is shorter than the suffix.
                Dim SuffissoTabella As String = UCase(Mid(NomeTabella, Len(NomeTabella) - Len(MMain.NT.SuffissoRighe) + 1))
                Dim NomeTabella1 As String = Mid(NomeTabella, 1, Len(NomeTabella) - Len(MMain.NT.SuffissoRighe))

                If UCase(MMain.NT.SuffissoRighe) = SuffissoTabella And NomeTabella1 <> "" Then
                    ' The head table's definition is looked up by its trimmed name. Single quotes
                    ' are doubled so the name can sit inside the SQL literal.
                    Dim TableRighe As DataTable = Sistema.Tabella("SELECT * FROM so_tables WHERE eli=0 and tablename='" & Replace(NomeTabella1, "'", "''") & "' ORDER by ind")
                    For Each rTable As DataRow In TableRighe.Rows
                        Dim dizionario As Dictionary(Of String, Object) = MMain.NT.ConvertiInDizionario(rTable("param"))
                        ' If the head table's param has TTYPE 4, the rows table cannot be deleted.
                        ' This holds whatever Estrai says. A row whose param parses to Nothing is
                        ' skipped.
                        If Not IsNothing(dizionario) AndAlso dizionario.ContainsKey("TTYPE") AndAlso dizionario("TTYPE") = 4 Then
                            errore.CodiceErrore = "E245"
                            errore.MessaggioErrore = MMain.NT.TR("NODELETETABLE3")
                            Return False
                        End If
                    Next rTable
                End If

                ' Runs only for a rows table, using the same trimmed name and the same suffix
                ' match as above. TableForms is reused here,
                ' so it is not queried again.
                If UCase(MMain.NT.SuffissoRighe) = SuffissoTabella And NomeTabella1 <> "" Then
                    For Each rForms2 As DataRow In TableForms.Rows
                        If UCase(rForms2("tablename")) = UCase(NomeTabella1) Then
                            Dim dForms = MMain.NT.ConvertiInDizionario(rForms2("param"))
                            ' Here the forms on the head table are checked. One with formtype 4
                            ' blocks deletion in both modes, with the same translated message as
                            ' E245 but code E246.
                            If rForms2("formtype") = 4 Then
                                errore.CodiceErrore = "E246"
                                errore.MessaggioErrore = MMain.NT.TR("NODELETETABLE3")
                                Return False
                            End If
                        End If
                    Next rForms2
                End If

            End If

            ' Esamina le tabelle

            Dim TableTables As DataTable = Sistema.Tabella("SELECT * FROM so_tables WHERE eli=0 ORDER by ind")

            ' Every table definition can list extra tables in its "additionals_tables" param. Each
            ' element is cast to JValue, so the list is read as plain values. An element of
            ' another token kind would throw and end as E249.
            For Each rTables As DataRow In TableTables.Rows

                Dim dizionario = MMain.NT.ConvertiInDizionario(rTables("param"))
                If Not IsNothing(dizionario) AndAlso dizionario.ContainsKey("additionals_tables") Then
                    For Each jToken As JValue In dizionario("additionals_tables")
                        If UCase(jToken.ToString()) = UCase(NomeTabella) Then
                            If Not Estrai Then
                                errore.CodiceErrore = "E247"
                                errore.MessaggioErrore = MMain.NT.TR("NODELETETABLE4") & rTables("tablename")
                                Return False
                            Else
                                Dim ll As New Dictionary(Of String, Object)
                                ll.Add("NT", NomeTabella)
                                ll.Add("NC", "")
                                ll.Add("gguid", rTables("gguid"))
                                ll.Add("tipo", 15)
                                ll.Add("group", MMain.NT.TR("ADDICTIONALTABLE"))
                                ll.Add("desc", rTables("tablename"))
                                ListaOperazioni.Add(ll)
                            End If
                        End If
                    Next
                End If
            Next rTables

            ' This flag makes sure the system-field confirmation is shown at most once per call,
            ' however many system fields the table has.
            Dim FunzioneSistema As Boolean = False

            ' Only the fields defined for this table are read, in their stored order.
            Dim TableFields As DataTable = Sistema.Tabella("SELECT * FROM so_fields WHERE tablename='" & Replace(NomeTabella, "'", "''") & "' ORDER by ind")

            For Each rFields As DataRow In TableFields.Rows
                ' Each field is checked before its system flag is looked at. A False from
                ' IsCampoEliminabile is passed straight on, with whatever that method wrote into
                ' errore.
                If Not IsCampoEliminabile(Sistema, NomeTabella, rFields("fieldname"), Estrai, ListaOperazioni, errore, False) Then
                    Return False
                End If
                ' A field with ofsystem set needs the admin option. Admins are asked to confirm
                ' once. Everyone else gets E248, with the field name placed between the two
                ' translated message parts.
                If rFields("ofsystem") <> 0 And Not FunzioneSistema Then
                    If Sistema.OpzioniAdmin Then
                        ' Answering No returns False without setting an error code here, so the
                        ' caller sees a refusal with errore left as it was after the reset.
                        If MMain.NT.CBOX(MMain.NT.TR("DELFIELDSSYS"), FMessaggio.TipoPulsanti.SINO, FMessaggio.TipoIcona.Critico, "OK") = FMessaggio.TipoMessaggio.No Then
                            Return False
                        End If
                        FunzioneSistema = True
                    Else
                        errore.CodiceErrore = "E248"
                        errore.MessaggioErrore = MMain.NT.TR("NODELETETABLE5") & rFields("fieldname") & MMain.NT.TR("NODELETETABLE6")
                        Return False
                    End If
                End If
            Next rFields

            ' Sottotabelle di subtable

            Dim TableSubtable As DataTable = Sistema.Tabella("SELECT * FROM so_fields WHERE fieldtype=20")
            ' Fields of type 20 on any table are examined. Their param names a target table in
            ' "ntab" and may list more targets under "subtab".
            For Each rsubTable As DataRow In TableSubtable.Rows
                Dim dizionario As Dictionary(Of String, Object) = MMain.NT.ConvertiInDizionario(rsubTable("param"))
                If Not IsNothing(dizionario) AndAlso dizionario.Count > 0 Then
                    ' This comparison, unlike the UCase checks earlier, is case-sensitive. A match
                    ' gives kind 18 in extract mode.
                    If dizionario("ntab").ToString = NomeTabella Then
                        If Not Estrai Then
                            errore.CodiceErrore = "E247"
                            errore.MessaggioErrore = MMain.NT.TR("NODELETETABLE4") & rsubTable("tablename")
                            Return False
                        Else
                            Dim ll As New Dictionary(Of String, Object)
                            ll.Add("NT", NomeTabella)
                            ll.Add("NC", "")
                            ll.Add("gguid", rsubTable("gguid"))
                            ll.Add("tipo", 18)
                            ll.Add("group", MMain.NT.TR("SUBTABLE"))
                            ll.Add("desc", MMain.NT.TR("TABLE") & " " & rsubTable("tablename") & " (" & rsubTable("fieldname") & ")")
                            ListaOperazioni.Add(ll)
                        End If
                    End If
                    ' Each nested subtab element is read as a JObject. A match gives kind 19, with
                    ' the same group and description format as kind 18.
                    For Each dizionario1 As JObject In dizionario("subtab")
                        If dizionario1("ntab").ToString = NomeTabella Then
                            If Not Estrai Then
                                errore.CodiceErrore = "E247"
                                errore.MessaggioErrore = MMain.NT.TR("NODELETETABLE4") & rsubTable("tablename")
                                Return False
                            Else
                                Dim ll As New Dictionary(Of String, Object)
                                ll.Add("NT", NomeTabella)
                                ll.Add("NC", "")
                                ll.Add("gguid", rsubTable("gguid"))
                                ll.Add("tipo", 19)
                                ll.Add("group", MMain.NT.TR("SUBTABLE"))
                                ll.Add("desc", MMain.NT.TR("TABLE") & " " & rsubTable("tablename") & " (" & rsubTable("fieldname") & ")")
                                ListaOperazioni.Add(ll)
                            End If
                        End If
                    Next
                End If
            Next rsubTable

            ' Mobile schemas

            TableSubtable = Sistema.Tabella("SELECT * FROM so_schemesmo WHERE tablename='" & Replace(NomeTabella, "'", "''") & "'")
            ' From this point no entry depends on Estrai and none returns False. Mobile schemas
            ' are added as kind 20.
            For Each rSubTable1 As DataRow In TableSubtable.Rows
                Dim ll As New Dictionary(Of String, Object)
                ll.Add("NT", NomeTabella)
                ll.Add("NC", "")
                ll.Add("gguid", rSubTable1("gguid"))
                ll.Add("tipo", 20)
                ll.Add("group", MMain.NT.TR("MOBILESCHEMA"))
                ll.Add("desc", rSubTable1("schemename"))
                ListaOperazioni.Add(ll)
            Next rSubTable1

            ' Schemas

            TableSubtable = Sistema.Tabella("SELECT * FROM so_schemes WHERE tablename='" & Replace(NomeTabella, "'", "''") & "'")
            ' Schemas get kind 21 but share the MOBILESCHEMA heading with kind 20, so the two are
            ' told apart only by tipo.
            For Each rSubTable1 As DataRow In TableSubtable.Rows
                Dim ll As New Dictionary(Of String, Object)
                ll.Add("NT", NomeTabella)
                ll.Add("NC", "")
                ll.Add("gguid", rSubTable1("gguid"))
                ll.Add("tipo", 21)
                ll.Add("group", MMain.NT.TR("MOBILESCHEMA"))
                ll.Add("desc", rSubTable1("schemename"))
                ListaOperazioni.Add(ll)
            Next rSubTable1

            ' Stampe

            TableSubtable = Sistema.Tabella("SELECT * FROM so_prints WHERE tablename='" & Replace(NomeTabella, "'", "''") & "'")
            ' Prints bound to the table become kind 22 entries, labelled with printname.
            For Each rSubTable1 As DataRow In TableSubtable.Rows
                Dim ll As New Dictionary(Of String, Object)
                ll.Add("NT", NomeTabella)
                ll.Add("NC", "")
                ll.Add("gguid", rSubTable1("gguid"))
                ll.Add("tipo", 22)
                ll.Add("group", MMain.NT.TR("PRINTER"))
                ll.Add("desc", rSubTable1("printname"))
                ListaOperazioni.Add(ll)
            Next rSubTable1

            ' Scripts

            TableSubtable = Sistema.Tabella("SELECT * FROM so_scripts WHERE tablename='" & Replace(NomeTabella, "'", "''") & "'")
            ' Scripts become kind 23 entries.
            For Each rSubTable1 As DataRow In TableSubtable.Rows
                Dim ll As New Dictionary(Of String, Object)
                ll.Add("NT", NomeTabella)
                ll.Add("NC", "")
                ll.Add("gguid", rSubTable1("gguid"))
                ll.Add("tipo", 23)
                ll.Add("group", MMain.NT.TR("SCRIPT"))
                ll.Add("desc", rSubTable1("scriptname"))
                ListaOperazioni.Add(ll)
            Next rSubTable1

            ' Scriptslua

            TableSubtable = Sistema.Tabella("SELECT * FROM so_scriptslua WHERE tablename='" & Replace(NomeTabella, "'", "''") & "'")
            ' Lua scripts become kind 24 entries and share the SCRIPT heading with kind 23.
            For Each rSubTable1 As DataRow In TableSubtable.Rows
                Dim ll As New Dictionary(Of String, Object)
                ll.Add("NT", NomeTabella)
                ll.Add("NC", "")
                ll.Add("gguid", rSubTable1("gguid"))
                ll.Add("tipo", 24)
                ll.Add("group", MMain.NT.TR("SCRIPT"))
                ll.Add("desc", rSubTable1("scriptname"))
                ListaOperazioni.Add(ll)
            Next rSubTable1

            ' Archives

            TableSubtable = Sistema.Tabella("SELECT * FROM so_archives WHERE tablename='" & Replace(NomeTabella, "'", "''") & "'")
            ' Archives bound to the table become kind 25 entries.
            For Each rSubTable1 As DataRow In TableSubtable.Rows
                Dim ll As New Dictionary(Of String, Object)
                ll.Add("NT", NomeTabella)
                ll.Add("NC", "")
                ll.Add("gguid", rSubTable1("gguid"))
                ll.Add("tipo", 25)
                ll.Add("group", MMain.NT.TR("ARCHIVE"))
                ll.Add("desc", rSubTable1("archivename"))
                ListaOperazioni.Add(ll)
            Next rSubTable1

            ' Template EMail

            TableSubtable = Sistema.Tabella("SELECT * FROM so_mails WHERE tablename='" & Replace(NomeTabella, "'", "''") & "'")
            ' Mail templates bound to the table become kind 26 entries, labelled with mailname.
            For Each rSubTable1 As DataRow In TableSubtable.Rows
                Dim ll As New Dictionary(Of String, Object)
                ll.Add("NT", NomeTabella)
                ll.Add("NC", "")
                ll.Add("gguid", rSubTable1("gguid"))
                ll.Add("tipo", 26)
                ll.Add("group", MMain.NT.TR("TEMPLATEMAIL"))
                ll.Add("desc", rSubTable1("mailname"))
                ListaOperazioni.Add(ll)
            Next rSubTable1

        Catch ex As Exception
            ' Any exception in the checks, such as a query failure, a parse failure or a bad cast,
            ' is reported as E249. The table name is put in parentheses before the exception
            ' message.
            errore.CodiceErrore = "E249"
            errore.MessaggioErrore = "(" & NomeTabella & ") " & ex.Message
            Return False
        End Try

        ' True means nothing blocked the deletion. The caller still has to process any entries
        ' added to ListaOperazioni.
        Return True

    End Function

End Class
