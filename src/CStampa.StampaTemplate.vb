' Copies database rows into print tables and then builds a TextControl document from a print
' template. The first Stampa overload runs every template query marked with copy 1, while the
' second starts from the single record of a given table with a given gguid. Both create the needed
' print tables first, including each table's additionals_tables and extractions targets, and then
' fill them with main rows and their child rows linked through gguidp. They then pass control to
' GeneraStampa or GeneraEtichetta. Both write into the shared MMain.FM.TFinale control and store
' the system in SistemaLocale.
Imports System.Drawing
Imports System.Drawing.Printing
Imports Newtonsoft.Json.Linq
Imports TXTextControl
Imports DevExpress.Diagram.Core

Partial Friend Class CStampa


    ''' <summary>
    ''' Stampa su CTX (chiede maschera se serve)
    ''' </summary>
    Public Function Stampa(Sistema As CSistema, TemplateStampa As Dictionary(Of String, Object), ByRef ParametriStampa As Dictionary(Of String, Object), TestStampa As Boolean, ByRef errore As CPocketSell.CErrore) As TXTextControl.TextControl
        ' Stored first so that the other CStampa members called below work against the same
        ' system.
        SistemaLocale = Sistema

        ' TX is the shared TFinale control of the main form, not a new control, so each call
        ' overwrites what the previous print produced.
        Dim TX As TextControl = MMain.FM.TFinale
        TX.PageSize.Height = 297
        TX.PageSize.Width = 210
        ' Clears any earlier content so that the document starts empty.
        TX.ResetContents()
        ' Names of print tables already created in this call, so a table reached both from the
        ' template and from another table's parameters is created only once; template and
        ' extraction names are stored lowercased.
        Dim ListaTabelleElaborate As List(Of String) = New List(Of String)()


        ' Cleared up front so that the caller only sees an error raised by this call.
        errore.Reset()

        Try
            ' Currencies are loaded before any query or generation step that may need them.
            CaricaValute(Sistema)
            ' First pass, which only creates print tables; rows are not copied until every table
            ' exists.
            For Each RK As JObject In TemplateStampa("stringhesql")
                ' Only entries with copy equal to 1 are handled, and a table already in the list
                ' is skipped.
                If RK("copy").ToObject(Of Integer)() = 1 And Not ListaTabelleElaborate.Contains(LCase(RK("tablename").ToString())) Then
                    If Not CreaTabellaStampa(Sistema, RK("tablename").ToString(), errore) Then
                        Return Nothing
                    End If
                    ListaTabelleElaborate.Add(LCase(RK("tablename").ToString()))
                    ' The table definition's Parametri may name child tables under
                    ' additionals_tables (plain names) and under extractions (objects whose TO key
                    ' is the target table).
                    Dim Tabella = MMain.DB.CreaCTabellaDB(Sistema, RK("tablename").ToString())
                    If (Tabella.Parametri.ContainsKey("additionals_tables")) Then
                        Dim AT As JArray = Tabella.Parametri("additionals_tables")
                        For Each TK As JValue In AT
                            If Not ListaTabelleElaborate.Contains(TK.ToString()) Then
                                If Not CreaTabellaStampa(Sistema, TK.ToString(), errore) Then
                                    Return Nothing
                                End If
                                ListaTabelleElaborate.Add(TK.ToString())
                            End If
                        Next
                    End If

                    If (Tabella.Parametri.ContainsKey("extractions")) Then
                        For Each TK As JObject In Tabella.Parametri("extractions")
                            If Not ListaTabelleElaborate.Contains(LCase(TK("TO").ToString())) Then
                                If Not CreaTabellaStampa(Sistema, TK("TO").ToString(), errore) Then
                                    Return Nothing
                                End If
                                ListaTabelleElaborate.Add(LCase(TK("TO").ToString()))
                            End If
                        Next
                    End If
                End If
            Next

            ' Second pass, which runs each copy-1 query and saves the result into the tables
            ' created above; it relies on the first pass having finished.
            For Each JO As JObject In TemplateStampa("stringhesql")
                If JO("copy").ToObject(Of Integer)() = 1 Then
                    'qui va popolata la tabella TIBT_NF
                    Dim TAB As DataTable = Sistema.Tabella((JO("stringasql")).ToString())
                    'sul risultato della query metto nei campi  della tabella pocketsell
                    If TAB.Rows.Count > 0 Then
                        ' Main rows are saved with an empty parent gguid and an empty parent table
                        ' name.
                        If Not SalvaTabellaAggiuntivaPerStampa(Sistema, TAB, JO("tablename").ToString(), "", "", errore) Then
                            Return Nothing
                        End If
                        Dim Tabella = MMain.DB.CreaCTabellaDB(Sistema, JO("tablename").ToString())
                        If (Tabella.Parametri.ContainsKey("additionals_tables")) Then
                            Dim AT As JArray = Tabella.Parametri("additionals_tables")
                            For Each TK As JValue In AT
                                ' Only child tables created in the first pass are filled.
                                If ListaTabelleElaborate.Contains(TK.ToString()) Then
                                    For Each RD As DataRow In TAB.Rows
                                        ' For each main row, its child rows are those whose gguidp
                                        ' equals that row's gguid; single quotes are doubled, so a
                                        ' gguid of a'b is sent as a''b.
                                        Dim TABEX As DataTable = Sistema.Tabella("SELECT * FROM " & TK.ToString() & " WHERE gguidp='" & Replace(RD("gguid").ToString(), "'", "''") & "'")
                                        If Not SalvaTabellaAggiuntivaPerStampa(Sistema, TABEX, TK.ToString(), RD("gguid"), JO("tablename").ToString(), errore) Then
                                            Return Nothing
                                        End If
                                    Next
                                End If
                            Next
                        End If
                        If (Tabella.Parametri.ContainsKey("extractions")) Then
                            For Each TK As JObject In Tabella.Parametri("extractions")
                                If ListaTabelleElaborate.Contains(LCase(TK("TO").ToString())) Then
                                    For Each RD As DataRow In TAB.Rows
                                        Dim TABEX As DataTable = Sistema.Tabella("SELECT * FROM " & TK("TO").ToString() & " WHERE gguidp='" & Replace(RD("gguid").ToString(), "'", "''") & "'")
                                        If Not SalvaTabellaAggiuntivaPerStampa(Sistema, TABEX, TK("TO").ToString(), RD("gguid"), JO("tablename").ToString(), errore) Then
                                            Return Nothing
                                        End If
                                    Next
                                End If
                            Next
                        End If
                    End If
                End If
            Next

            ' Without the larghezzapaginae key the template yields a page print with page
            ' numbering on; with it, a label is generated. No table name or gguid is passed in
            ' either case.
            If Not TemplateStampa.ContainsKey("larghezzapaginae") Then
                TX = GeneraStampa(Sistema, TemplateStampa, "", "", ParametriStampa, TestStampa, errore, True)
            Else
                TX = GeneraEtichetta(Sistema, TemplateStampa, "", "", ParametriStampa, TestStampa, errore)
            End If
            Return TX

        Catch ex As Exception
            ' E166A marks failures of this overload; the single-record overload uses E166.
            errore.CodiceErrore = "E166A"
            errore.MessaggioErrore = ex.Message
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Looks up the first template entry whose tablename matches, ignoring case, and returns
    ''' whether its copy is 1. A table absent from stringhesql counts as a copy, so it returns True
    ''' for it.
    ''' </summary>
    Private Function IsCopiaTabella(NomeTabella As String, TemplateStampa As Dictionary(Of String, Object)) As Boolean
        For Each RK As JObject In TemplateStampa("stringhesql")
            If LCase(NomeTabella) = LCase(RK("tablename").ToString()) Then
                If RK("copy").ToObject(Of Integer)() = 1 Then
                    Return True
                Else
                    Return False
                End If
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' Prints one record, identified by gguid in NomeTabella, together with its child tables and
    ''' any further template queries whose placeholders take values from that record.
    ''' </summary>
    Public Function Stampa(Sistema As CSistema, TemplateStampa As Dictionary(Of String, Object), NomeTabella As String, GGUIDRiferimento As String, ByRef ParametriStampa As Dictionary(Of String, Object), TestStampa As Boolean, ByRef errore As CPocketSell.CErrore, Optional NumeroPagina As Boolean = True) As TextControl
        SistemaLocale = Sistema
        ' The shared control is emptied and its four margins set to zero before TX takes it.
        MMain.FM.TFinale.Clear()
        MMain.FM.TFinale.PageMargins.Top = 0
        MMain.FM.TFinale.PageMargins.Left = 0
        MMain.FM.TFinale.PageMargins.Bottom = 0
        MMain.FM.TFinale.PageMargins.Right = 0
        MMain.FM.TFinale.ResetContents()
        Dim TX As TextControl = MMain.FM.TFinale
        errore.Reset()
        'carica valute sul template
        Try
            CaricaValute(Sistema)
            'carica la tabella principale
            Dim TABV As DataTable = Sistema.Tabella("SELECT * FROM " & NomeTabella & " WHERE gguid='" & Replace(GGUIDRiferimento, "'", "''") & "'")
            'carica le tabelle agguntive
            Dim Tabella = MMain.DB.CreaCTabellaDB(Sistema, NomeTabella)
            ' Lowercased names of the print tables created by this call.
            Dim ListaTabelleElaborate As List(Of String) = New List(Of String)()
            ' VB And does not short-circuit, so the print table is always created; the method
            ' returns Nothing only when creation fails and the table counts as a copy.
            If Not CreaTabellaStampa(Sistema, NomeTabella, errore) And IsCopiaTabella(NomeTabella, TemplateStampa) Then
                Return Nothing
            End If
            ListaTabelleElaborate.Add(LCase(NomeTabella))

            'crea tabelle remote
            If (Tabella.Parametri.ContainsKey("additionals_tables")) Then
                Dim AT As JArray = Tabella.Parametri("additionals_tables")


                For Each TK As JValue In AT
                    ' A child table is created only if it is new and IsCopiaTabella accepts it.
                    If Not ListaTabelleElaborate.Contains(TK.ToString()) And IsCopiaTabella(TK.ToString(), TemplateStampa) Then
                        If Not CreaTabellaStampa(Sistema, TK.ToString(), errore) Then
                            Return Nothing
                        End If
                        ListaTabelleElaborate.Add(TK.ToString())
                    End If
                Next

            End If

            If (Tabella.Parametri.ContainsKey("extractions")) Then

                For Each TK As JObject In Tabella.Parametri("extractions")
                    If Not ListaTabelleElaborate.Contains(LCase(TK("TO").ToString())) And IsCopiaTabella(TK("TO").ToString(), TemplateStampa) Then
                        If Not CreaTabellaStampa(Sistema, TK("TO").ToString(), errore) Then
                            Return Nothing
                        End If
                        ListaTabelleElaborate.Add(LCase(TK("TO").ToString()))
                    End If
                Next
            End If

            Dim TAB As DataTable = Sistema.Tabella("SELECT * FROM " & NomeTabella & " WHERE gguid='" & Replace(GGUIDRiferimento, "'", "''") & "'")
            'carica le tabelle aggiuntive
            Dim ListaTabelleAggiuntiveElaborate As List(Of String) = New List(Of String)
            ' If the record is not found, nothing is saved here, but the template queries below
            ' still run.
            If TAB.Rows.Count > 0 Then
                If ListaTabelleElaborate.Contains(LCase(NomeTabella)) And IsCopiaTabella(NomeTabella, TemplateStampa) Then
                    If Not SalvaTabellaAggiuntivaPerStampa(Sistema, TAB, NomeTabella, "", "", errore) Then
                        Return Nothing
                    End If
                End If

                'carica remote
                If (Tabella.Parametri.ContainsKey("additionals_tables")) Then
                    Dim AT As JArray = Tabella.Parametri("additionals_tables")

                    For Each TK As JValue In AT
                        If ListaTabelleElaborate.Contains(TK.ToString()) And Not ListaTabelleAggiuntiveElaborate.Contains(TK.ToString()) And IsCopiaTabella(TK.ToString(), TemplateStampa) Then
                            ' Child rows of the record are read ordered by IND before being saved
                            ' under the record's gguid and table.
                            Dim TABEX As DataTable = Sistema.Tabella("SELECT * FROM " & TK.ToString() & " WHERE gguidp='" & Replace(GGUIDRiferimento, "'", "''") & "' ORDER BY IND")
                            If Not SalvaTabellaAggiuntivaPerStampa(Sistema, TABEX, TK.ToString(), GGUIDRiferimento, NomeTabella, errore) Then
                                Return Nothing
                            End If
                            ' Tracks child tables already filled, so a table listed both in
                            ' additionals_tables and in extractions is filled once.
                            ListaTabelleAggiuntiveElaborate.Add(TK.ToString())
                        End If
                    Next

                End If

                If (Tabella.Parametri.ContainsKey("extractions")) Then

                    For Each TK As JObject In Tabella.Parametri("extractions")
                        ' Extraction targets are checked against the created list by lowercase
                        ' name, but against the filled list by name as written.
                        If ListaTabelleElaborate.Contains(LCase(TK("TO").ToString())) And Not ListaTabelleAggiuntiveElaborate.Contains(TK("TO").ToString()) And IsCopiaTabella(TK("TO").ToString(), TemplateStampa) Then
                            Dim TABEX As DataTable = Sistema.Tabella("SELECT * FROM " & TK("TO").ToString() & " WHERE gguidp='" & Replace(GGUIDRiferimento, "'", "''") & "'")
                            If Not SalvaTabellaAggiuntivaPerStampa(Sistema, TABEX, TK("TO").ToString(), GGUIDRiferimento, NomeTabella, errore) Then
                                Return Nothing
                            End If
                            ListaTabelleAggiuntiveElaborate.Add(TK("TO").ToString())
                        End If
                    Next
                End If

            End If

            ' Third part, which handles template queries whose table was not created above and
            ' whose copy is 1.
            For Each JO As JObject In TemplateStampa("stringhesql")
                'qui va popolata la tabella TIBT_NF
                If Not ListaTabelleElaborate.Contains(LCase(JO("tablename").ToString())) Then
                    If JO("copy").ToObject(Of Integer)() = 1 Then
                        If Not CreaTabellaStampa(Sistema, JO("tablename").ToString(), errore) Then
                            Return Nothing
                        End If

                        'sostituisco eventuali condizioni
                        Dim s As String = JO("stringasql").ToString()

                        Dim TAB_NF As DataTable
                        If TABV.Rows.Count > 0 Then
                            For Each TAB_row As DataRow In TABV.Rows
                                If TAB_row.RowState <> DataRowState.Deleted Then
                                    ' Each condition found in the query text is replaced by the
                                    ' value of the column that MMain.NT.NPAR gives for it, taken
                                    ' from the first row of the main record, with single quotes
                                    ' doubled.
                                    Dim AL_NP As List(Of String) = MMain.NT.EstraiListaCondizioni(s)
                                    For Each V As String In AL_NP
                                        s = Replace(s, V, Replace(CStr(TABV.Rows(0)(MMain.NT.NPAR(V))), "'", "''"))
                                    Next
                                End If
                            Next
                        End If

                        ' If the record was not found, the query runs with its conditions left in
                        ' place.
                        TAB_NF = Sistema.Tabella(s)
                        'sul risultato della query metto nei campi  della tabella pocketsell
                        If Not SalvaTabellaAggiuntivaPerStampa(Sistema, TAB_NF, JO("tablename").ToString(), GGUIDRiferimento, NomeTabella, errore) Then
                            Return Nothing
                        End If

                    End If
                End If
            Next
            ' Same choice between page print and label as the other overload, but NumeroPagina is
            ' passed through.
            If Not TemplateStampa.ContainsKey("larghezzapaginae") Then
                TX = GeneraStampa(Sistema, TemplateStampa, NomeTabella, GGUIDRiferimento, ParametriStampa, TestStampa, errore, NumeroPagina)
            Else
                TX = GeneraEtichetta(Sistema, TemplateStampa, NomeTabella, GGUIDRiferimento, ParametriStampa, TestStampa, errore)
            End If
        Catch ex As Exception
            ' E166 marks failures of this overload.
            errore.CodiceErrore = "E166"
            errore.MessaggioErrore = ex.Message
            Return Nothing
        End Try

        ' On an early Return Nothing the shared control has already been cleared, so it holds no
        ' previous print.
        Return TX
    End Function

    ''' <summary>
    ''' Holds a base text and a processed text together with a height that starts at zero.
    ''' </summary>
    Private Class CBLoccoStampa
        Public TestoBase As TextControl
        Public TestoElaborato As TextControl
        Public Altezza As Long = 0
    End Class

    ''' <summary>
    ''' Formatting rule for a field: CampoControllo and Campo name the fields involved, Regola with
    ''' Valore1 and Valore2 holds the rule, and Stile, Colore and Dimensione hold the look. Strings
    ''' default to empty, numbers to zero and the colour to black.
    ''' </summary>
    Private Class FormattazioneCampo
        Public CampoControllo As String = ""
        Public Campo As String = ""
        Public Regola As Integer = 0
        Public Valore1 As String = ""
        Public Valore2 As String = ""
        Public Stile As Integer = 0
        Public Colore As Color = Color.Black
        Public Dimensione As Integer = 0
    End Class
End Class
