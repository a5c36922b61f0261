' Edits the list of computed-field expressions stored as JSON in a table-definition row, with one
' grid row per target field, and validates them before the dialog closes. Setting RigaTabella
' builds the grid columns, fills the field picker through AggiornaSelettoreCampi and loads the
' saved expressions. That setter must run first, because every other method reads _RigaTabella and
' the TabelleTotali map it fills. Clicking a picker row appends its insertion text to the focused
' expression, while toolbar, panel and popup buttons create, copy or edit field definitions and
' then rebuild both the combo list and the picker. The OK button runs ControlloEspressioni, which
' replaces each field reference and recognised function call with 1 and test-evaluates the result
' with NCalc.
Imports Ionic.Zip
Imports DevExpress.XtraPrinting
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraGrid
Imports DevExpress.Utils
Imports Newtonsoft.Json.Linq
Imports Newtonsoft.Json
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraEditors.Repository
Imports NCalc
Imports System.Text.RegularExpressions
Friend Class FEspressioni
    ''' <summary>
    ''' Set to True only in SimpleButton4_Click, after ControlloEspressioni succeeds and just before
    ''' closing. It stays False if the window is closed any other way, so it tells the opener
    ''' whether the grid contents passed validation.
    ''' </summary>
    Public EspressioniCorrette As Boolean = False
    ''' <summary>
    ''' Table-definition row being edited; its "tablename", "param" and "expressions" columns drive
    ''' every list in the dialog. It is assigned only through the RigaTabella setter.
    ''' </summary>
    Private _RigaTabella As DataRow = Nothing


    ''' <summary>
    ''' These two panel buttons are shown only when TabelleTotali holds more than one table (see the
    ''' end of AggiornaSelettoreCampi), since both work with tables other than the main one.
    ''' </summary>
    Private bottone_nuovo As DevExpress.XtraBars.Docking2010.WindowsUIButton
    Private bottone_crea As DevExpress.XtraBars.Docking2010.WindowsUIButton

    ''' <summary>
    ''' Handler for the button editor on the "valori" column, wired up in the RigaTabella setter. It
    ''' opens FEditorAbbinamento preloaded with the focused row's field name and expression and the
    ''' main table name. The edited text is written back only when that dialog reports
    ''' AbbinamentoCorretto, so a cancelled dialog leaves the row untouched.
    ''' </summary>
    Public Sub BottoneAbbinamento(sender As Object, e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs)
        Dim riga_griglia As System.Data.DataRow = CTabella1.VistaGriglia.GetDataRow(CTabella1.VistaGriglia.FocusedRowHandle)
        ' GetDataRow gives Nothing when no data row is focused, for example on an empty grid, so
        ' no dialog opens.
        If IsNothing(riga_griglia) = False Then
            Dim FMapping As New FEditorAbbinamento
            FMapping.Text = NT.TR("EXPRESSION2")
            FMapping.Label1.Text = riga_griglia("nomecampo")
            FMapping.Testo.Text = riga_griglia("valori")
            FMapping.PerEspressioni = True
            FMapping.NomeTabella = _RigaTabella("tablename")
            FMapping.ShowDialog()
            If FMapping.AbbinamentoCorretto = True Then
                ' The write is wrapped in BeginDataUpdate/EndDataUpdate so the view refreshes once
                ' after the bound row changes; the same pattern is used for every row write in
                ' this class.
                CTabella1.VistaGriglia.BeginDataUpdate()
                riga_griglia("valori") = FMapping.Testo.Text
                CTabella1.VistaGriglia.EndDataUpdate()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the drop-down items of the "nomecampo" column from the main table's current field
    ''' types and clears any row whose field is no longer offered. Only integer, decimal, currency
    ''' and percentage fields qualify here; big-integer and date fields, which the picker does
    ''' accept, are left out. It needs ColonnaPadre, so it can run only after the RigaTabella setter
    ''' has created that column.
    ''' </summary>
    Private Sub AggiornaElencoCampi()

        Try
            ' ColumnEdit is cast to a combo box item; a failure here or below lands in the Catch
            ' and is only shown as a message.
            Dim edit_campi As RepositoryItemComboBox = ColonnaPadre.ColumnEdit
            Dim elenco_nomicampi As New List(Of String)
            'Creo la lista con i numeri della tabella padre
            Dim ElencoTipoCampi As Dictionary(Of String, CDati.TipoCampo) = NT.Sistema.ElencoTipoCampi(_RigaTabella("tablename"))
            Dim ElencoCampi As List(Of String) = New List(Of String)(ElencoTipoCampi.Keys)
            edit_campi.Items.Clear()
            For Each nomecampo As String In ElencoCampi
                If ElencoTipoCampi(nomecampo) = CDati.TipoCampo.NumeroIntero Or ElencoTipoCampi(nomecampo) = CDati.TipoCampo.NumeroVirgola Or ElencoTipoCampi(nomecampo) = CDati.TipoCampo.Valuta Or ElencoTipoCampi(nomecampo) = CDati.TipoCampo.Percentuale Then
                    ' Items are stored with brackets, e.g. field totale becomes "[totale]", the
                    ' same form WindowsUIButtonPanel1_ButtonClick writes into nomecampo for new
                    ' rows.
                    edit_campi.Items.Add("[" & nomecampo & "]")
                    elenco_nomicampi.Add("[" & nomecampo & "]")
                End If
            Next

            'Controllo che tutti i nomi campi siano effettivamente presenti
            CTabella1.VistaGriglia.BeginDataUpdate()
            With CTabella1.TabellaDati
                For Each r_t As DataRow In .Rows
                    ' Example: a row whose nomecampo is "[datainizio]" for a date field, or names
                    ' a field no longer returned by ElencoTipoCampi, is not in the list and gets
                    ' an empty string; its expression text in "valori" is kept.
                    If elenco_nomicampi.Contains(r_t("nomecampo")) = False Then
                        r_t("nomecampo") = "" 'In questo modo il campo non apparira selezionato
                    End If
                Next
            End With
            CTabella1.VistaGriglia.EndDataUpdate()
        Catch ex As Exception
            MMain.FM.VisualizzaErrore(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the field picker and the TabelleTotali map from scratch. It adds the main table
    ''' first, then the table named by the main name plus NT.SuffissoRighe when param holds TTYPE 4,
    ''' then each table listed under additionals_tables. Each picker row carries a four-item array
    ''' whose last item is the text CSelettoreCampo1_ClickRiga appends to an expression, and the
    ''' form of that text depends on which table the field comes from. Finally it shows or hides the
    ''' cross-table buttons.
    ''' </summary>
    Private Sub AggiornaSelettoreCampi()
        Try
            CSelettoreCampo1.ResettaTabella()
            ' Clearing here also drops tables that ControlloEspressioni added on demand for dotted
            ' references; they are loaded again on the next validation.
            TabelleTotali.Clear()

            'Prendo il disegno e ne calcolo i parametri 
            Dim parametri As Dictionary(Of String, Object) = NT.ConvertiInDizionario(RigaTabella("param"))
            ' When the conversion yields Nothing, an empty dictionary is used, so the ContainsKey
            ' checks below fail and only the main table is listed.
            If IsNothing(parametri) = True Then
                parametri = New Dictionary(Of String, Object)
            End If

            ' ORA INSERISCO I CAMPI IN ORDINE DI SECONDO PARENTI (Figlio figlio... poi Figlio.. infine Padre).

            'La tabella principale
            Dim ElencoTipoCampi As Dictionary(Of String, CDati.TipoCampo) = NT.Sistema.ElencoTipoCampi(RigaTabella("tablename"))
            Dim ElencoCampi As List(Of String) = New List(Of String)(ElencoTipoCampi.Keys)
            ' Added right after the Clear, so this Add cannot hit a duplicate key.
            ' ControlloEspressioni reads this entry by the main table name and fails with E156A if
            ' this method never ran.
            TabelleTotali.Add(RigaTabella("tablename"), ElencoTipoCampi)

            Dim seleziona_questo As Boolean = False
            For Each nomecampo As String In ElencoCampi
                seleziona_questo = False
                If ElencoTipoCampi(nomecampo) = CDati.TipoCampo.NumeroIntero Or ElencoTipoCampi(nomecampo) = CDati.TipoCampo.NumeroInteroBIG Or ElencoTipoCampi(nomecampo) = CDati.TipoCampo.NumeroVirgola Then
                    seleziona_questo = True
                End If
                If ElencoTipoCampi(nomecampo) = CDati.TipoCampo.Valuta Or ElencoTipoCampi(nomecampo) = CDati.TipoCampo.Percentuale Then
                    seleziona_questo = True
                End If
                ' Date fields are accepted only for the main table; the two later loops take
                ' numeric kinds only.
                If ElencoTipoCampi(nomecampo) = CDati.TipoCampo.Data Then
                    seleziona_questo = True
                End If
                If seleziona_questo = True Then
                    ' Array items are the field name, the type name, 1 and the insertion text. For
                    ' the main table the insertion text is just the bracketed field, e.g.
                    ' "[totale]".
                    CSelettoreCampo1.AggiungiRiga(RigaTabella("tablename"), nomecampo, New Object() {nomecampo, ElencoTipoCampi(nomecampo).ToString, 1, "[" & nomecampo & "]"})
                End If
            Next

            'Le tabelle aggiuntive padri
            Dim tabella_done As New List(Of String)
            If parametri.ContainsKey("TTYPE") Then
                If parametri("TTYPE") = 4 Then
                    ' The block runs only when the suffixed table is in NT.Sistema.ListaTabelle;
                    ' otherwise it is skipped without error.
                    If NT.Sistema.ListaTabelle.Contains(RigaTabella("tablename") & NT.SuffissoRighe) And tabella_done.Contains(RigaTabella("tablename") & NT.SuffissoRighe) = False Then
                        Dim ElencoTipoCampi2 As Dictionary(Of String, CDati.TipoCampo) = NT.Sistema.ElencoTipoCampi(RigaTabella("tablename") & NT.SuffissoRighe)
                        If TabelleTotali.ContainsKey(RigaTabella("tablename") & NT.SuffissoRighe) = False Then
                            TabelleTotali.Add(RigaTabella("tablename") & NT.SuffissoRighe, ElencoTipoCampi2)
                        End If

                        ElencoCampi = New List(Of String)(ElencoTipoCampi2.Keys)


                        For Each nomecampo As String In ElencoCampi
                            seleziona_questo = False
                            If ElencoTipoCampi2(nomecampo) = CDati.TipoCampo.NumeroIntero Or ElencoTipoCampi2(nomecampo) = CDati.TipoCampo.NumeroInteroBIG Or ElencoTipoCampi2(nomecampo) = CDati.TipoCampo.NumeroVirgola Then
                                seleziona_questo = True
                            End If
                            If ElencoTipoCampi2(nomecampo) = CDati.TipoCampo.Valuta Or ElencoTipoCampi2(nomecampo) = CDati.TipoCampo.Percentuale Then
                                seleziona_questo = True
                            End If
                            If seleziona_questo = True Then
                                ' Detail fields are inserted inside SUM and the whole text is
                                ' lowercased, so table and field names lose their case, e.g. field
                                ' Qta gives text ending in ".qta])".
                                CSelettoreCampo1.AggiungiRiga(RigaTabella("tablename") & NT.SuffissoRighe, nomecampo, New Object() {nomecampo, ElencoTipoCampi2(nomecampo).ToString, 1, LCase("SUM([" & RigaTabella("tablename") & NT.SuffissoRighe & "." & nomecampo & "])")})
                            End If
                        Next
                        tabella_done.Add(RigaTabella("tablename") & NT.SuffissoRighe)
                    End If
                End If
            End If

            'campi delle definizioni delle tabelle aggiuntive
            If parametri.ContainsKey("additionals_tables") Then
                ' The value is cast to JArray and each item to JValue, so the JSON must hold an
                ' array of scalars; each item's ToString is taken as a table name. A non-scalar
                ' item raises an exception that the Catch below reports.
                Dim narray As JArray = parametri("additionals_tables")

                For Each nvalue As JValue In narray
                    If NT.Sistema.ListaTabelle.Contains(nvalue.ToString) And tabella_done.Contains(nvalue.ToString) = False Then
                        Dim ElencoTipoCampi2 As Dictionary(Of String, CDati.TipoCampo) = NT.Sistema.ElencoTipoCampi(nvalue.ToString)
                        If TabelleTotali.ContainsKey(nvalue.ToString) = False Then
                            TabelleTotali.Add(nvalue.ToString, ElencoTipoCampi2)
                        End If
                        ElencoCampi = New List(Of String)(ElencoTipoCampi2.Keys)
                        For Each nomecampo As String In ElencoCampi
                            seleziona_questo = False
                            If ElencoTipoCampi2(nomecampo) = CDati.TipoCampo.NumeroIntero Or ElencoTipoCampi2(nomecampo) = CDati.TipoCampo.NumeroInteroBIG Or ElencoTipoCampi2(nomecampo) = CDati.TipoCampo.NumeroVirgola Then
                                seleziona_questo = True
                            End If
                            If ElencoTipoCampi2(nomecampo) = CDati.TipoCampo.Valuta Or ElencoTipoCampi2(nomecampo) = CDati.TipoCampo.Percentuale Then
                                seleziona_questo = True
                            End If
                            If seleziona_questo = True Then
                                ' Additional-table fields are inserted qualified and lowercased,
                                ' e.g. table Clienti and field Sconto give "[clienti.sconto]";
                                ' ControlloEspressioni splits such names on the dot.
                                CSelettoreCampo1.AggiungiRiga(nvalue.ToString, nomecampo, New Object() {nomecampo, ElencoTipoCampi2(nomecampo).ToString, 1, LCase("[" & nvalue.ToString & "." & nomecampo & "]")})
                            End If
                        Next
                        tabella_done.Add(nvalue.ToString)
                    End If
                Next

            End If

            CSelettoreCampo1.ApplicaTabella()
            ' More than one entry means at least one table besides the main one, which the copy
            ' and new-field actions need as a source or target.
            If TabelleTotali.Count > 1 Then
                bottone_nuovo.Visible = True
                bottone_crea.Visible = True
                CTabella1.VisualizzaBottone("CREACAMPOPARTENZA") = True
            Else
                bottone_nuovo.Visible = False
                bottone_crea.Visible = False
                CTabella1.VisualizzaBottone("CREACAMPOPARTENZA") = False
            End If

        Catch ex As Exception
            MMain.FM.VisualizzaErrore(ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Assigning this property initialises the whole dialog. It locks column moving, resizing,
    ''' filtering and sorting, and rebuilds the grid's DataTable with "valori", "gguid" and
    ''' "nomecampo" columns. It then creates the field combo column and the expression column with
    ''' its button editor, fills the picker, and loads one row per object of the JSON array in the
    ''' row's "expressions" column. Set it before using any other method.
    ''' </summary>
    Public Property RigaTabella() As DataRow
        Get
            Return _RigaTabella
        End Get
        Set(ByVal riga As DataRow)
            _RigaTabella = riga
            CSelettoreCampo1.ResettaTabella()

            'Definisco le proprietà della vista. Sono specifiche del disegno
            Me.CTabella1.VistaGriglia.OptionsCustomization.AllowColumnMoving = False
            Me.CTabella1.VistaGriglia.OptionsCustomization.AllowColumnResizing = False
            Me.CTabella1.VistaGriglia.OptionsCustomization.AllowFilter = False
            Me.CTabella1.VistaGriglia.OptionsCustomization.AllowSort = False
            ' Clearing the columns keeps a second assignment from stacking duplicate columns.
            Me.CTabella1.VistaGriglia.Columns.Clear()


            Dim dt As New System.Data.DataTable
            Dim nomec As New System.Data.DataColumn

            'valori: valore da inserire nel campo
            'gguid: è il gguid del record figlio, non servirà e sarà "" per tutte le righe, ma è una variabile in memoria
            'nomecampo: indica il nome del campo ,cioè la chiave, in questo campo inserirò l'espressione (che DB gestirà).
            nomec.ColumnName = "valori"
            nomec.DataType = Type.GetType("System.String")
            dt.Columns.Add(nomec)


            nomec = New System.Data.DataColumn
            nomec.ColumnName = "gguid"
            nomec.DataType = Type.GetType("System.String")
            dt.Columns.Add(nomec)

            nomec = New System.Data.DataColumn
            nomec.ColumnName = "nomecampo"
            nomec.DataType = Type.GetType("System.String")
            dt.Columns.Add(nomec)

            ' ColonnaPadre is kept in a field because AggiornaElencoCampi later rewrites its
            ' ColumnEdit items.
            ColonnaPadre = MMain.DB.AggiungiColonnaGriglia(MMain.NT.Sistema, Me.CTabella1.VistaGriglia, Me.CTabella1, New CDati.CCampo("nomecampo", _RigaTabella("tablename"), CDati.TipoCampo.ElencoCampiNumero), True, Errore, False)
            ' If either column cannot be created, the error is shown and the setter stops before
            ' any data is bound, leaving the grid empty; _RigaTabella is already assigned by then.
            If IsNothing(ColonnaPadre) Then MMain.FM.VisualizzaErrore(Errore.MessaggioErrore) : Exit Property
            ColonnaPadre.OptionsColumn.FixedWidth = True
            ColonnaPadre.Width = 200
            ColonnaPadre.AppearanceHeader.Options.UseTextOptions = True
            ColonnaPadre.AppearanceHeader.TextOptions.VAlignment = VertAlignment.Center
            ColonnaPadre.AppearanceHeader.TextOptions.WordWrap = WordWrap.Wrap
            ColonnaPadre.Caption = NT.TR("FIELDS") & " " & _RigaTabella("tablename")

            Dim colonna_text As DevExpress.XtraGrid.Columns.GridColumn
            colonna_text = MMain.DB.AggiungiColonnaGriglia(MMain.NT.Sistema, Me.CTabella1.VistaGriglia, Me.CTabella1, New CDati.CCampo(CDati.TipoCampo.Testo, "valori", NT.TR("VALUES"), 50, MMain.NT.ColoreTestoColonna, MMain.NT.ColoreSfondoColonna), True, Errore, False)
            If IsNothing(colonna_text) Then MMain.FM.VisualizzaErrore(Errore.MessaggioErrore) : Exit Property

            Dim EditBottoneMapping = New DevExpress.XtraEditors.Repository.RepositoryItemButtonEdit
            EditBottoneMapping.Tag = "#abbinamenti##"

            ' Each assignment creates a new editor with its own handler, so a button click always
            ' reaches BottoneAbbinamento, which reads the focused row.
            AddHandler EditBottoneMapping.ButtonClick, AddressOf BottoneAbbinamento

            colonna_text.ColumnEdit = EditBottoneMapping

            CTabella1.TabellaDati = dt

            ' AggiornaSelettoreCampi runs inside the update block and before rows are loaded; it
            ' fills TabelleTotali, which validation needs later.
            CTabella1.VistaGriglia.BeginDataUpdate()
            AggiornaSelettoreCampi()

            Dim jarray As List(Of Object) = Nothing

            ' Expects a JSON array of objects, each with "key" (stored as nomecampo) and "exp"
            ' (stored as valori). When deserialization yields Nothing, no rows are added; an item
            ' that is not an object fails the JObject cast.
            jarray = JsonConvert.DeserializeObject(Of List(Of Object))(_RigaTabella("expressions"))
            Dim indice As Integer = 0
            If IsNothing(jarray) = False Then
                For Each jobj As JObject In jarray
                    Dim rowv As DataRow = dt.NewRow
                    rowv("gguid") = ""
                    rowv("nomecampo") = jobj("key").ToString
                    rowv("valori") = jobj("exp").ToString
                    rowv("NN") = False
                    rowv("CC") = 0
                    ' ind records each row's position in the saved array, starting at 0.
                    rowv("ind") = indice
                    indice += 1
                    dt.Rows.Add(rowv)
                Next
            End If
            CTabella1.VistaGriglia.EndDataUpdate()
        End Set
    End Property

    ''' <summary>
    ''' Prepares a value for embedding between single quotes in the SQL strings built in this class.
    ''' Nothing becomes "" through the concatenation, and each quote is doubled, e.g. d'uso becomes
    ''' d''uso.
    ''' </summary>
    Private Function TestoSQL(ByVal valore As Object) As String
        Return Replace(CStr(valore & ""), "'", "''")
    End Function

    ''' <summary>
    ''' Dispatches the toolbar verbs registered in the constructor. Each verb that reads grid rows
    ''' first calls CloseEditor and PostEditor, so a value still being typed is committed to its
    ''' DataRow before it is read.
    ''' </summary>
    Private Sub CTabella1_EventoBottonePremuto(sender As Object, e As DevExpress.XtraBars.Docking2010.ButtonEventArgs, Verbo As String) Handles CTabella1.EventoBottonePremuto
        Select Case Verbo

            Case "CREACAMPOPARTENZA" 'Creazione uvcampo in batch

                CTabella1.VistaGriglia.CloseEditor()
                CTabella1.VistaGriglia.PostEditor()
                If IsNothing(CTabella1.RigaAttualeTabella()) Then MMain.FM.VisualizzaErrore(NT.TR("SELFIELDTOCREATE")) : Exit Sub
                Dim nomec As String = NT.NPAR(CTabella1.RigaAttualeTabella()("nomecampo"))
                If IsNothing(nomec) Then MMain.FM.VisualizzaErrore(NT.TR("SELFIELDTOCREATE")) : Exit Sub
                If nomec = "" Then MMain.FM.VisualizzaErrore(NT.TR("SELFIELDTOCREATE")) : Exit Sub

                ' gguid and gguidp are refused with FIELDALREADYEXIST before any query is run.
                If nomec = "gguid" Or nomec = "gguidp" Then MMain.FM.VisualizzaErrore(NT.TR("FIELDALREADYEXIST")) : Exit Sub

                ' The field needs a definition row in so_fields for the main table. That row is
                ' passed to the popup items so PremoBottonePOP can copy its name, type and label.
                Dim rcamp As DataTable = NT.Sistema.Tabella("SELECT * from so_fields WHERE tablename='" & TestoSQL(_RigaTabella("tablename")) & "' AND fieldname='" & TestoSQL(nomec) & "'")

                If rcamp.Rows.Count = 0 Then
                    MMain.FM.VisualizzaErrore(NT.TR("NOPARAMFIELD"))
                    Exit Sub
                End If

                'Popolo tutte le sottotabelle
                MMain.FM.ResettaPopMenu()
                Dim lista_tabelle As New List(Of String)(TabelleTotali.Keys)
                For Each t As String In lista_tabelle
                    ' The main table is left out because the field already lives there.
                    If t <> _RigaTabella("tablename") Then
                        Dim v = MMain.FM.AggiungiVocePopMenu(t, New Object() {"CREACAMPO", t, rcamp.Rows(0)}, My.Resources.Resources.table32, True)
                        AddHandler v.ItemClick, AddressOf PremoBottonePOP
                    End If
                Next
                ' Items gathered by AggiungiVocePopMenu after ResettaPopMenu are added to the
                ' popup in one call and shown at the cursor; PremoBottonePOP handles the chosen
                ' item.
                MMain.FM.PM.AddItems(MMain.FM.BottoniMenuPop.ToArray)
                MMain.FM.PM.ShowPopup(Control.MousePosition)


                Exit Sub

            ' Creates a field in the main table. The table name is fixed on the dialog and its row
            ' field is made read-only, and both lists are rebuilt only if FCampo reports
            ' CampoCorretto.
            Case "NUOVOCAMPO"
                CTabella1.VistaGriglia.CloseEditor()
                CTabella1.VistaGriglia.PostEditor()
                'Creazione new field

                Dim CV As New FCampo
                CV.NomeTabella = _RigaTabella("tablename")
                CV.row.Properties.ReadOnly = True
                CV.PerEspressioni = True
                CV.Text = NT.TR("NEWFIELD")
                If IsNothing(MMain.FM.PaginaOpzioni) = False Then
                    CV.EditorCampi = MMain.FM.PaginaOpzioni.CEditorCampi1
                End If
                CV.ShowDialog()
                If CV.CampoCorretto = False Then Exit Sub
                ' Both refreshes are needed because the combo list and the picker are built
                ' separately from the same field types.
                Call AggiornaElencoCampi()
                Call AggiornaSelettoreCampi()


            Case "EDITACAMPO"
                CTabella1.VistaGriglia.CloseEditor()
                CTabella1.VistaGriglia.PostEditor()
                'Modifica field
                If IsNothing(CTabella1.RigaAttualeTabella()) Then MMain.FM.VisualizzaErrore(NT.TR("SELFIELDTOEDIT")) : Exit Sub
                Dim nomec As String = NT.NPAR(CTabella1.RigaAttualeTabella()("nomecampo"))

                If IsNothing(nomec) Then MMain.FM.VisualizzaErrore(NT.TR("SELFIELDTOEDIT")) : Exit Sub
                If nomec = "" Then MMain.FM.VisualizzaErrore(NT.TR("SELFIELDTOEDIT")) : Exit Sub


                Dim rcamp As DataTable = NT.Sistema.Tabella("SELECT * from so_fields WHERE tablename='" & TestoSQL(_RigaTabella("tablename")) & "' AND fieldname='" & TestoSQL(nomec) & "'")

                If rcamp.Rows.Count = 0 Then
                    MMain.FM.VisualizzaErrore(NT.TR("NOPARAMFIELD"))
                    Exit Sub
                End If


                Dim CV As New FCampo

                ' The dialog gets a field object built from the so_fields row and the first
                ' matching row with eli = 0 from the options page's field table.
                CV.Campo = MMain.DB.CreaCCampo(rcamp.Rows(0))
                CV.PerEspressioni = True
                CV.Text = CV.Campo.NomeTabella & "." & CV.Campo.NomeCampo
                CV.Riga = MMain.FM.PaginaOpzioni.CEditorCampi1.CTabella3.TabellaDati.Select("tablename='" & TestoSQL(_RigaTabella("tablename")) & "' AND eli =0 AND fieldname='" & TestoSQL(nomec) & "'")(0)
                CV.EditorCampi = MMain.FM.PaginaOpzioni.CEditorCampi1
                CV.SimpleButton1.Text = NT.TR("DELETE")
                CV.ShowDialog()
                If CV.CampoCorretto = False Then Exit Sub
                Call AggiornaElencoCampi()
                Call AggiornaSelettoreCampi()


            Case "ESPORTA"
                NT.EsportaGriglia(CTabella1.Griglia, Errore, NT.TR("EXPRESSIONS") & " " & _RigaTabella("tablename"))


            ' Offers three templates; PremoBottonePOP appends the chosen one to the focused row's
            ' expression.
            Case "EDITA"

                MMain.FM.ResettaPopMenu()
                Dim v = MMain.FM.AggiungiVocePopMenu(NT.TR("INSERTCONDITION"), New Object() {"INSERISCIIF"}, My.Resources.Resources.if32, True)
                AddHandler v.ItemClick, AddressOf PremoBottonePOP
                Dim v2 = MMain.FM.AggiungiVocePopMenu(NT.TR("DIFFDAYS"), New Object() {"INSERISCIGIORNI"}, My.Resources.Resources.function32, True)
                AddHandler v2.ItemClick, AddressOf PremoBottonePOP
                Dim v3 = MMain.FM.AggiungiVocePopMenu(NT.TR("DIFFHOUR"), New Object() {"INSERISCIORE"}, My.Resources.Resources.function32, True)
                AddHandler v3.ItemClick, AddressOf PremoBottonePOP
                MMain.FM.PM.AddItems(MMain.FM.BottoniMenuPop.ToArray)
                MMain.FM.PM.ShowPopup(Control.MousePosition)



        End Select
    End Sub

    ''' <summary>
    ''' Commits the current cell edit, validates every row and closes only on success. On failure
    ''' the message is shown and the dialog stays open, with the failing row's CC set to 1 by
    ''' ControlloEspressioni.
    ''' </summary>
    Private Sub SimpleButton4_Click(sender As Object, e As EventArgs) Handles SimpleButton4.Click
        Me.CTabella1.VistaGriglia.CloseEditor()
        Me.CTabella1.VistaGriglia.PostEditor()


        Dim r_tutto_ok As Boolean = ControlloEspressioni(Errore)

        If Not r_tutto_ok Then MMain.FM.VisualizzaErrore(Errore.MessaggioErrore) : Exit Sub
        EspressioniCorrette = True
        Me.Close()
    End Sub

    ''' <summary>
    ''' Applies the skin and colours and registers the five toolbar verbs handled by
    ''' CTabella1_EventoBottonePremuto. It also adds three panel buttons whose Tag values 0, 1 and 2
    ''' select the branch in WindowsUIButtonPanel1_ButtonClick. The grid is still empty at this
    ''' point; RigaTabella must be set afterwards.
    ''' </summary>
    Public Sub New()
        Me.InitializeComponent()
        Me.LookAndFeel.SkinName = MMain.SkinFinestra


        Me.CTabella1.VistaGriglia.OptionsSelection.EnableAppearanceFocusedCell = False
        Me.CTabella1.VistaGriglia.OptionsSelection.EnableAppearanceFocusedRow = False


        'Bottoni di popup
        Me.CTabella1.AggiungiBottone(NT.TR("FUNCTIONS"), "EDITA", My.Resources.Resources.function16)
        Me.CTabella1.AggiungiBottone(NT.TR("EXPORT"), "ESPORTA", My.Resources.Resources.esporta16)
        Me.CTabella1.AggiungiBottone(NT.TR("NEWFIELD"), "NUOVOCAMPO", My.Resources.Resources.addbb24)
        Me.CTabella1.AggiungiBottone(NT.TR("FIELDPARAMETER"), "EDITACAMPO", My.Resources.Resources.pencil24)
        ' The visibility of this verb is switched later by AggiornaSelettoreCampi, together with
        ' bottone_crea and bottone_nuovo.
        Me.CTabella1.AggiungiBottone(NT.TR("CREATEFIELDFROM"), "CREACAMPOPARTENZA", My.Resources.Resources.arrowdx24b)

        Me.BackColor = MMain.NT.ColoreSfondo
        Me.TableLayoutPanel1.BackColor = MMain.NT.ColoreSfondo
        Me.CTabella1.Sfondo = MMain.NT.ColoreSfondo

        Me.CTabella1.VisualizzaBottoniSettaggi = True
        Me.CTabella1.VisualizzaBottoneTabella = False
        Me.CTabella1.VisualizzaBottoneGuida = True

        Me.Text = NT.TR("EXPRESSIONS")
        Me.SimpleButton4.Text = NT.TR("OK")


        bottone_crea = New DevExpress.XtraBars.Docking2010.WindowsUIButton
        bottone_crea.Caption = NT.TR("CREATEFIELDTO")
        ' Tag 0 copies the picker's selected field into the main table.
        bottone_crea.Tag = 0
        bottone_crea.UseCaption = False
        bottone_crea.Image = My.Resources.Resources.arrow24b
        bottone_crea.ToolTip = NT.TR("CREATEFIELDTO")
        Me.WindowsUIButtonPanel1.Buttons.Add(bottone_crea)

        bottone_nuovo = New DevExpress.XtraBars.Docking2010.WindowsUIButton
        bottone_nuovo.Caption = NT.TR("NEWFIELD")
        ' Tag 1 opens a popup of the other tables for creating a new field.
        bottone_nuovo.Tag = 1
        bottone_nuovo.UseCaption = False
        bottone_nuovo.Image = My.Resources.Resources.addbb24
        bottone_nuovo.ToolTip = NT.TR("NEWFIELD")
        Me.WindowsUIButtonPanel1.Buttons.Add(bottone_nuovo)

        Dim bottone_param As New DevExpress.XtraBars.Docking2010.WindowsUIButton
        bottone_param.Caption = NT.TR("FIELDPARAMETER")
        ' Tag 2 edits the picker's selected field; AggiornaSelettoreCampi never hides this button.
        bottone_param.Tag = 2
        bottone_param.UseCaption = False
        bottone_param.Image = My.Resources.Resources.pencil24
        bottone_param.ToolTip = NT.TR("FIELDPARAMETER")
        Me.WindowsUIButtonPanel1.Buttons.Add(bottone_param)

    End Sub

    ''' <summary>
    ''' The "nomecampo" combo column; it is created in the RigaTabella setter and its items are
    ''' rewritten by AggiornaElencoCampi.
    ''' </summary>
    Private ColonnaPadre As DevExpress.XtraGrid.Columns.GridColumn


    ''' <summary>
    ''' Maps each table name to its field types for every table whose fields may appear in
    ''' expressions. AggiornaSelettoreCampi rebuilds it, ControlloEspressioni reads the main table's
    ''' entry and adds any other table met in a dotted reference, and the popup menus list its keys
    ''' other than the main table.
    ''' </summary>
    Private TabelleTotali As New Dictionary(Of String, Dictionary(Of String, CDati.TipoCampo))

    ''' <summary>
    ''' Checks only that each bracket kind has as many openers as closers; order and nesting are not
    ''' checked, so "(a]" fails but ")a(" passes. Quotes get no special treatment, so a bracket
    ''' inside a quoted text still counts.
    ''' </summary>
    Private Function ControllaParentesi(Stringa As String) As Boolean

        Dim np As Integer = 0
        Dim ap As Integer = 0
        Dim nq As Integer = 0
        Dim aq As Integer = 0
        Dim ng As Integer = 0
        Dim ag As Integer = 0
        For Each c As Char In Stringa
            Select Case c
                Case "("
                    np += 1
                Case ")"
                    ap += 1
                Case "["
                    nq += 1
                Case "]"
                    aq += 1
                Case "{"
                    ng += 1
                Case "}"
                    ag += 1
            End Select

        Next
        If np <> ap Or nq <> aq Or ng <> ag Then Return False

        Return True

    End Function

    ''' <summary>
    ''' Validates rows in grid order and stops at the first failure, filling errore with a code and
    ''' message and setting that row's CC to 1. Each row's CC is first reset to 0, so a mark from an
    ''' earlier run disappears. Per row, commas become dots and the target field must belong to the
    ''' main table (E388). Bracket counts must match (E388C), dotted references must name existing
    ''' fields (E389), function calls must be well formed (RisolviFunzioni's codes), and the reduced
    ''' text must evaluate in NCalc (E391). Any other exception becomes E156A.
    ''' </summary>
    Private Function ControlloEspressioni(ByRef errore As CPocketSell.CErrore) As Boolean
        errore.Reset()
        Try
            'controllo che tutte le espressioni siano corrette.
            CTabella1.VistaGriglia.CloseEditor()
            CTabella1.VistaGriglia.PostEditor()

            'Verifico che i nomi campo effettivamente ci siano

            Dim et As Dictionary(Of String, CDati.TipoCampo) = NT.Sistema.ElencoTipoCampi(RigaTabella("tablename"))
            ' Throws, and so returns E156A, if AggiornaSelettoreCampi has not filled TabelleTotali
            ' for the main table.
            Dim campi_tabella As List(Of String) = New List(Of String)(TabelleTotali(RigaTabella("tablename")).Keys)
            CTabella1.VistaGriglia.BeginDataUpdate()
            For Each r_i As DataRow In CTabella1.TabellaDati.Rows
                r_i("CC") = 0
            Next
            CTabella1.VistaGriglia.EndDataUpdate()

            'ORA ESTRAGGO LE LISTE DEI CAMPI
            For Each riga_dati As DataRow In CTabella1.TabellaDati.Rows

                ' The replacement is written back into the row, so the saved expression keeps the
                ' dots: "[a]*1,5" becomes "[a]*1.5". The inserted templates separate their parts
                ' with ":" and "?", not commas.
                riga_dati("valori") = Replace(riga_dati("valori"), ",", ".")

                ' nomecampo is compared, after NPAR, against the keys of the main table's
                ' TabelleTotali entry, which the code elsewhere wraps in brackets only when
                ' displaying them.
                If campi_tabella.Contains(NT.NPAR(riga_dati("nomecampo"))) = False Then
                    errore.CodiceErrore = "E388"
                    errore.MessaggioErrore = NT.TR("NOEXISFIELD!") & " " & riga_dati("nomecampo")
                    CTabella1.VistaGriglia.BeginDataUpdate()
                    riga_dati("CC") = 1
                    CTabella1.VistaGriglia.EndDataUpdate()
                    Return False
                End If

                If ControllaParentesi(riga_dati("valori")) = False Then
                    errore.CodiceErrore = "E388C"
                    errore.MessaggioErrore = NT.TR("WRONGPARENT") & " " & riga_dati("nomecampo")
                    CTabella1.VistaGriglia.BeginDataUpdate()
                    riga_dati("CC") = 1
                    CTabella1.VistaGriglia.EndDataUpdate()
                    Return False
                End If
                'NOMI CAMPI NON ESISTENTI
                Dim stringa_temporanea As String = riga_dati("valori")


                Dim lista_dei_nomi As List(Of String) = MMain.NT.EstraiListaCondizioni(stringa_temporanea)


                For Each nome_campo_listato As String In lista_dei_nomi
                    nome_campo_listato = MMain.NT.NPAR(nome_campo_listato)

                    ' Only dotted names are checked in this loop. The part before the dot is the
                    ' table and the part after it the field, e.g. "clienti.sconto".
                    If nome_campo_listato.Contains(".") Then

                        Dim ElencoTipoCampi2() As String = Split(nome_campo_listato, ".")
                        If TabelleTotali.ContainsKey(ElencoTipoCampi2(0)) = False Then
                            ' A table not yet in TabelleTotali is loaded on demand, so references
                            ' to tables outside the picker can still validate.
                            TabelleTotali.Add(ElencoTipoCampi2(0), MMain.NT.Sistema.ElencoTipoCampi(ElencoTipoCampi2(0)))
                        End If
                        If TabelleTotali(ElencoTipoCampi2(0)).ContainsKey(ElencoTipoCampi2(1)) = False Then
                            errore.CodiceErrore = "E389"
                            errore.MessaggioErrore = NT.TR("NOEXISFIELD!") & " [" & nome_campo_listato & "]"

                            CTabella1.VistaGriglia.BeginDataUpdate()
                            riga_dati("CC") = 1
                            CTabella1.VistaGriglia.EndDataUpdate()
                            Return False

                        End If
                    End If


                Next

                ' Rewrites stringa_temporanea in place so function calls and field references
                ' become 1, e.g. "if([a]>0?[a]:0)+1" ends as "1+1".
                If RisolviEspressione(stringa_temporanea, errore) = False Then
                    CTabella1.VistaGriglia.BeginDataUpdate()
                    riga_dati("CC") = 1
                    CTabella1.VistaGriglia.EndDataUpdate()
                    Return False
                End If
                'CONTROLLO CHE SIANO CORRETTE
                If stringa_temporanea <> "" Then
                    Try
                        ' Evaluating the all-literal text catches operator and syntax errors; the
                        ' result R is discarded. NoCache turns off NCalc's cache of parsed
                        ' expressions, and function calls NCalc meets are passed to
                        ' ValutazioneEspressione, which sets no result.
                        Dim e As New NCalc.Expression(stringa_temporanea)
                        AddHandler e.EvaluateFunction, New EvaluateFunctionHandler(AddressOf ValutazioneEspressione)
                        e.Options = EvaluateOptions.NoCache
                        Dim R As Object = e.Evaluate
                    Catch ex As Exception
                        errore.CodiceErrore = "E391"
                        errore.MessaggioErrore = ex.Message
                        CTabella1.VistaGriglia.BeginDataUpdate()
                        riga_dati("CC") = 1
                        CTabella1.VistaGriglia.EndDataUpdate()
                        Return False

                    End Try
                End If
            Next

        Catch ex As Exception
            errore.CodiceErrore = "E156A"
            errore.MessaggioErrore = ex.Message
            Return False
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Handler for NCalc's EvaluateFunction event; it leaves args without a result.
    ''' </summary>
    Private Sub ValutazioneEspressione(ByVal name As System.String, ByVal args As NCalc.FunctionArgs)
    End Sub

    ''' <summary>
    ''' Reduces an expression to literals for test evaluation. RisolviFunzioni first collapses
    ''' recognised function calls, then each name that EstraiListaCondizioni returns is replaced by
    ''' 1 through a plain text Replace. RisolviFunzioni calls it recursively on function arguments.
    ''' It returns False only when RisolviFunzioni fails, and Stringa is changed in place through
    ''' ByRef.
    ''' </summary>
    Private Function RisolviEspressione(ByRef Stringa As String, ByRef errore As CPocketSell.CErrore) As Boolean
        If RisolviFunzioni(Stringa, errore) = False Then Return False
        Dim lista_nomi As List(Of String) = MMain.NT.EstraiListaCondizioni(Stringa)
        'Rimuovo tutto il calcolo quindi

        For Each s As String In lista_nomi
            ' Replace covers every occurrence of the name, so a name that appears twice is handled
            ' by one pass.
            Stringa = Replace(Stringa, s, "1")
        Next
        Return True
    End Function

    ''' <summary>
    ''' Removes all spaces, then repeatedly finds the leftmost run of letters followed by "(",
    ''' locates its matching ")" by depth counting and rewrites the whole call. For IF, HOURS, DAYS
    ''' and SUM the arguments are reduced recursively and the call becomes "1". Any other name loses
    ''' only its name and parentheses, keeping its raw arguments, e.g. "abs([a])" becomes "[a]". The
    ''' search restarts from the beginning after each rewrite, so nested and following calls are
    ''' handled one at a time.
    ''' </summary>
    Private Function RisolviFunzioni(ByRef Espressione As String, ByRef errore As CPocketSell.CErrore) As Boolean
        errore.Reset()
        Try
            Espressione = Replace(Espressione, " ", "")
            Dim newRefExp As New Regex("[A-Za-z]+\(")
            Dim last_i As Integer = 0
            Dim m As Match = newRefExp.Match(Espressione)
            While m.Success
                Dim lavora As String = Espressione.Substring(m.Index, m.Length)
                ' InStr is 1-based and starts at position m.Index + 1, which is the name's first
                ' letter, so par_a is the 1-based position of the opening parenthesis.
                Dim par_a As Integer = InStr(m.Index + 1, Espressione, "(")
                ' The name without its "(" is upper-cased, so "if(" and "IF(" are handled alike.
                Dim nfunz As String = UCase(Espressione.Substring(m.Index, m.Length - 1))
                Dim pargraf As Integer = 0
                Dim par_c As Integer = par_a
                ' The scan starts on the "(" itself with depth 0. It stops once depth drops back
                ' to 0 or the text ends, leaving par_c one past the matching ")".
                While (True)
                    If par_c > Espressione.Length Then Exit While
                    Select Case Mid(Espressione, par_c, 1)
                        Case "("
                            pargraf += 1
                        Case ")"
                            pargraf -= 1


                    End Select
                    par_c += 1
                    If pargraf <= 0 Then Exit While
                End While

                ' Depth other than 0 means the text ended before the call closed, e.g. "if([a]>0"
                ' gives WRONGNUMPAR with code E391.
                If pargraf = 0 Then
                    ' Text between the parentheses: for "if([a]>0?[a]:0)+1", par_a is 3 and par_c
                    ' ends at 16, giving the 11 characters "[a]>0?[a]:0".
                    Dim parametri_in As String = Mid(Espressione, par_a + 1, par_c - par_a - 2)
                    'ORA PER OGNI FUNZIONE USO I PARAMETRI IN E VEDO COME RISULTATO QUANTO LETTERALE METTERLE.
                    Select Case nfunz
                        Case "RO2"
                            If RisolviEspressione(parametri_in, errore) = False Then Return False
                            parametri_in = 1

                        Case "IF", "HOURS", "DAYS"
                            If RisolviEspressione(parametri_in, errore) = False Then Return False
                            parametri_in = 1
                        Case "SUM"
                            If RisolviEspressione(parametri_in, errore) = False Then Return False
                            parametri_in = 1
                    End Select

                    ' Keeps everything before the name (last_i stays 0) and everything from
                    ' 0-based index par_c - 1, the first character after ")", so the example
                    ' becomes "1+1".
                    Espressione = Espressione.Substring(last_i, m.Index) & parametri_in & Espressione.Substring(par_a + 1 + par_c - par_a - 2)
                    Espressione = Replace(Espressione, " ", "")
                Else
                    errore.CodiceErrore = "E391"
                    errore.MessaggioErrore = NT.TR("WRONGNUMPAR")
                    Return False
                End If

                m = newRefExp.Match(Espressione)
            End While
        Catch ex As Exception
            errore.CodiceErrore = "E390"
            errore.MessaggioErrore = ex.Message
            Return False
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Handles every popup item built in this class. Tag is an object array whose first item is the
    ''' verb; for NUOVOCAMPO and CREACAMPO the second item is the target table.
    ''' </summary>
    Public Sub PremoBottonePOP(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs)
        Select Case e.Item.Tag(0)
            Case "NUOVOCAMPO"

                Dim tabella_parent As String = e.Item.Tag(1)

                'Creazione new field
                Dim CV As New FCampo
                CV.NomeTabella = tabella_parent
                CV.PerEspressioni = True
                CV.row.Properties.ReadOnly = True
                CV.Text = NT.TR("NEWFIELD")
                If IsNothing(MMain.FM.PaginaOpzioni) = False Then
                    CV.EditorCampi = MMain.FM.PaginaOpzioni.CEditorCampi1
                End If
                CV.ShowDialog()
                If CV.CampoCorretto = False Then Exit Sub

                Call AggiornaElencoCampi()
                Call AggiornaSelettoreCampi()

            Case "CREACAMPO"
                'Copia campo nella tabella selezionata
                Dim tabella_parent As String = e.Item.Tag(1)
                ' Tag(2) is the so_fields row of the source field taken in CREACAMPOPARTENZA; a
                ' field with the same name already in the target table is refused.
                Dim tabella_parent2 As DataRow = e.Item.Tag(2)

                Dim TabellaCampi As DataTable = MMain.NT.Sistema.Tabella("SELECT * from so_fields WHERE tablename='" & TestoSQL(tabella_parent) & "' AND fieldname='" & TestoSQL(tabella_parent2("fieldname")) & "'")
                If TabellaCampi.Rows.Count > 0 Then
                    MMain.FM.VisualizzaErrore(NT.TR("FIELDALREADYEXIST"))
                    Exit Sub
                End If

                ' The new definition copies name, type and label from the source row. Width and
                ' the editable and visible flags come from a default and the target table, and the
                ' style entries come from the current colour settings.
                Dim CDesc As New CDati.CCampo
                Dim Tab As CDati.CTabellaDB = MMain.DB.CreaCTabellaDB(MMain.NT.Sistema, tabella_parent)
                CDesc.NomeCampo = tabella_parent2("fieldname")
                CDesc.NomeTabella = Tab.NomeTabella
                CDesc.TipoCampo = tabella_parent2("fieldtype")
                CDesc.EtichettaCampo = tabella_parent2("fieldlabel")
                CDesc.EtichettaCampo2 = tabella_parent2("fieldlabel")
                CDesc.Larghezza = CDati.CCampo.TipLarghezza.Mezzo
                CDesc.Editabile = Tab.Editabile
                CDesc.Visualizzabile = Tab.Visualizzabile
                CDesc.Stile.Add("TF", 0)
                CDesc.Stile.Add("CDT", MMain.NT.ColoreTestoCampo.ToArgb)
                CDesc.Stile.Add("CDS", MMain.NT.ColoreSfondoCampo.ToArgb)
                CDesc.Stile.Add("CCT", MMain.NT.ColoreTestoColonna.ToArgb)
                CDesc.Stile.Add("CCS", MMain.NT.ColoreSfondoColonna.ToArgb)
                CDesc.Stile.Add("CTE", MMain.NT.ColoreEtichettaCampo.ToArgb)

                ' The change is recorded with SalvainSyncBOX under the key "*table|field", and the
                ' lists are rebuilt, only after SalvaCampo succeeds.
                If MMain.DB.SalvaCampo(CDesc, MMain.NT.Sistema, Errore, False, False, False) = False Then
                    MMain.FM.VisualizzaErrore(Errore.MessaggioErrore)
                    Exit Sub
                End If
                MMain.DB.SalvainSyncBOX(NT.Sistema, "so_fields", "*" & CDesc.NomeTabella & "|" & CDesc.NomeCampo, 0)

                Call AggiornaElencoCampi()
                Call AggiornaSelettoreCampi()


            ' The three INSERISCI verbs append a template, after two spaces, to the focused row's
            ' trimmed expression. The placeholder words inside the parentheses are upper-cased,
            ' while the function name stays lower case.
            Case "INSERISCIGIORNI"

                Dim riga_griglia As System.Data.DataRow = CTabella1.VistaGriglia.GetDataRow(CTabella1.VistaGriglia.FocusedRowHandle)
                If IsNothing(riga_griglia) = False Then
                    CTabella1.VistaGriglia.BeginDataUpdate()
                    riga_griglia("valori") = Trim(riga_griglia("valori")) & "  days" & UCase("( " & NT.TR("FIELDDATEEND") & " : " & NT.TR("FIELDDATESTART") & " )")
                    CTabella1.VistaGriglia.EndDataUpdate()

                End If


            Case "INSERISCIORE"
                Dim riga_griglia As System.Data.DataRow = CTabella1.VistaGriglia.GetDataRow(CTabella1.VistaGriglia.FocusedRowHandle)
                If IsNothing(riga_griglia) = False Then
                    CTabella1.VistaGriglia.BeginDataUpdate()
                    riga_griglia("valori") = Trim(riga_griglia("valori")) & "  hours" & UCase("( " & NT.TR("FIELDDATEEND") & " : " & NT.TR("FIELDDATESTART") & " )")
                    CTabella1.VistaGriglia.EndDataUpdate()

                End If


            Case "INSERISCIIF"

                Dim riga_griglia As System.Data.DataRow = CTabella1.VistaGriglia.GetDataRow(CTabella1.VistaGriglia.FocusedRowHandle)
                If IsNothing(riga_griglia) = False Then
                    CTabella1.VistaGriglia.BeginDataUpdate()
                    ' The IF template puts "?" between the condition and the true branch and ":"
                    ' before the false branch; RisolviFunzioni later reduces the whole call to 1.
                    riga_griglia("valori") = Trim(riga_griglia("valori")) & "  if" & UCase("(" & NT.TR("CONDITION") & " ? " & NT.TR("TRUE") & " : " & NT.TR("FALSE") & " )")
                    CTabella1.VistaGriglia.EndDataUpdate()

                End If

        End Select


    End Sub


    ''' <summary>
    ''' Appends item 3 of the clicked picker row's array, the insertion text set in
    ''' AggiornaSelettoreCampi, to the focused expression with a leading space, e.g. "[a]+" becomes
    ''' "[a]+ [b]". An empty insertion text or no focused row does nothing.
    ''' </summary>
    Private Sub CSelettoreCampo1_ClickRiga(Selettore As CSelettoreCampo, Riga As DataRow, Oggetto() As Object) Handles CSelettoreCampo1.ClickRiga
        Dim del_rowV As String = Oggetto(3)
        If del_rowV <> "" Then
            Dim riga_v As DataRow = CTabella1.VistaGriglia.GetDataRow(CTabella1.VistaGriglia.FocusedRowHandle)
            If IsNothing(riga_v) = False Then
                CTabella1.VistaGriglia.BeginDataUpdate()
                riga_v("valori") &= " " & del_rowV
                CTabella1.VistaGriglia.EndDataUpdate()
            End If
        End If
    End Sub

    Private Sub CTabella1_PremutoGuida(sender As Object) Handles CTabella1.PremutoGuida
        If MMain.NT.LinkRedirect("expression", Errore) = False Then MMain.FM.VisualizzaErrore(Errore.MessaggioErrore) : Exit Sub
    End Sub


    ''' <summary>
    ''' Dispatches the three panel buttons by the Tag (0, 1, 2) set in the constructor. Tags 0 and 2
    ''' read the picker's focused row, where campo1 holds the table and campo2 the field.
    ''' </summary>
    Private Sub WindowsUIButtonPanel1_ButtonClick(sender As Object, e As DevExpress.XtraBars.Docking2010.ButtonEventArgs) Handles WindowsUIButtonPanel1.ButtonClick
        If TypeOf e.Button Is DevExpress.XtraBars.Docking2010.WindowsUIButton Then
            Dim Identifica As Object = CType(e.Button, DevExpress.XtraBars.Docking2010.WindowsUIButton).Tag

            If Identifica = 0 Then
                'Verifico se è già presente il campo
                Dim row As DataRow = CSelettoreCampo1.VistaGriglia.GetDataRow(CSelettoreCampo1.VistaGriglia.FocusedRowHandle)
                If IsNothing(row) Then MMain.FM.VisualizzaErrore(NT.TR("SELFIELDTOCREATE")) : Exit Sub
                Dim nomec As String = NT.NPAR(row("campo2"))
                Dim nometabella As String = row("campo1")
                If nomec = "gguid" Or nomec = "gguidp" Then MMain.FM.VisualizzaErrore(NT.TR("FIELDALREADYEXIST")) : Exit Sub

                Dim rcamp As DataTable = NT.Sistema.Tabella("SELECT * from so_fields WHERE tablename='" & TestoSQL(nometabella) & "' AND fieldname='" & TestoSQL(nomec) & "'")

                If rcamp.Rows.Count = 0 Then
                    MMain.FM.VisualizzaErrore(NT.TR("NOPARAMFIELD"))
                    Exit Sub
                End If

                ' Refuses when the main table already has a field of that name, so a copy never
                ' replaces an existing definition.
                Dim rtest As DataTable = MMain.NT.Sistema.Tabella("SELECT * from so_fields WHERE tablename='" & TestoSQL(_RigaTabella("tablename")) & "' AND fieldname='" & TestoSQL(nomec) & "'")
                If rtest.Rows.Count > 0 Then
                    MMain.FM.VisualizzaErrore(NT.TR("FIELDALREADYEXIST"))
                    Exit Sub
                End If


                Dim CDesc As New CDati.CCampo
                ' Here the target is the main table, unlike CREACAMPO in PremoBottonePOP, which
                ' targets the table chosen in the popup; the definition is otherwise built the
                ' same way.
                Dim Tab As CDati.CTabellaDB = MMain.DB.CreaCTabellaDB(MMain.NT.Sistema, _RigaTabella("tablename"))
                CDesc.NomeCampo = rcamp.Rows(0)("fieldname")
                CDesc.NomeTabella = Tab.NomeTabella
                CDesc.TipoCampo = rcamp.Rows(0)("fieldtype")
                CDesc.EtichettaCampo = rcamp.Rows(0)("fieldlabel")
                CDesc.EtichettaCampo2 = rcamp.Rows(0)("fieldlabel")
                CDesc.Larghezza = CDati.CCampo.TipLarghezza.Mezzo
                CDesc.Editabile = Tab.Editabile
                CDesc.Visualizzabile = Tab.Visualizzabile
                CDesc.Stile.Add("TF", 0)
                CDesc.Stile.Add("CDT", MMain.NT.ColoreTestoCampo.ToArgb)
                CDesc.Stile.Add("CDS", MMain.NT.ColoreSfondoCampo.ToArgb)
                CDesc.Stile.Add("CCT", MMain.NT.ColoreTestoColonna.ToArgb)
                CDesc.Stile.Add("CCS", MMain.NT.ColoreSfondoColonna.ToArgb)
                CDesc.Stile.Add("CTE", MMain.NT.ColoreEtichettaCampo.ToArgb)

                If MMain.DB.SalvaCampo(CDesc, MMain.NT.Sistema, Errore, False, False, False) = False Then
                    MMain.FM.VisualizzaErrore(Errore.MessaggioErrore)
                    Exit Sub
                End If
                MMain.DB.SalvainSyncBOX(NT.Sistema, "so_fields", "*" & CDesc.NomeTabella & "|" & CDesc.NomeCampo, 0)

                ' The lists are rebuilt first, so the combo already offers the new field when the
                ' row that names it is added.
                Call AggiornaElencoCampi()
                Call AggiornaSelettoreCampi()


                'Aggiunta campo alla tabella 
                CTabella1.VistaGriglia.BeginDataUpdate()
                ' The new grid row targets the copied field, e.g. "[sconto]", with an empty
                ' expression to be filled in.
                Dim riga_g As DataRow = CTabella1.AggiungiRiga(False)
                riga_g("gguid") = ""
                riga_g("nomecampo") = "[" & nomec & "]"
                riga_g("valori") = ""
                riga_g("NN") = False
                riga_g("CC") = 0
                CTabella1.VistaGriglia.EndDataUpdate()


            ElseIf Identifica = 1 Then
                MMain.FM.ResettaPopMenu()
                Dim lista_tabelle As New List(Of String)(TabelleTotali.Keys)
                For Each t As String In lista_tabelle
                    If t <> _RigaTabella("tablename") Then
                        Dim v = MMain.FM.AggiungiVocePopMenu(t, New Object() {"NUOVOCAMPO", t}, My.Resources.Resources.table32, True)
                        AddHandler v.ItemClick, AddressOf PremoBottonePOP
                    End If
                Next
                MMain.FM.PM.AddItems(MMain.FM.BottoniMenuPop.ToArray)
                MMain.FM.PM.ShowPopup(Control.MousePosition)


            ElseIf Identifica = 2 Then
                ' Tag 2 opens the field dialog on the picker's selected field within its own
                ' table, which may differ from the main table.
                Dim row As DataRow = CSelettoreCampo1.VistaGriglia.GetDataRow(CSelettoreCampo1.VistaGriglia.FocusedRowHandle)
                If IsNothing(row) Then MMain.FM.VisualizzaErrore(NT.TR("SELFIELDTOCREATE")) : Exit Sub
                Dim nomec As String = NT.NPAR(row("campo2"))
                Dim nometabella As String = row("campo1")

                Dim rcamp As DataTable = NT.Sistema.Tabella("SELECT * from so_fields WHERE tablename='" & TestoSQL(nometabella) & "' AND fieldname='" & TestoSQL(nomec) & "'")
                If rcamp.Rows.Count = 0 Then
                    MMain.FM.VisualizzaErrore(NT.TR("NOPARAMFIELD"))
                    Exit Sub
                End If

                Dim CV As New FCampo
                CV.PerEspressioni = True
                CV.Campo = MMain.DB.CreaCCampo(rcamp.Rows(0))
                CV.Text = CV.Campo.NomeTabella & "." & CV.Campo.NomeCampo
                CV.Riga = MMain.FM.PaginaOpzioni.CEditorCampi1.CTabella3.TabellaDati.Select("tablename='" & TestoSQL(nometabella) & "' AND eli =0 AND fieldname='" & TestoSQL(nomec) & "'")(0)
                CV.EditorCampi = MMain.FM.PaginaOpzioni.CEditorCampi1
                CV.SimpleButton1.Text = NT.TR("DELETE")
                CV.ShowDialog()

                If CV.CampoCorretto = False Then Exit Sub
                Call AggiornaElencoCampi()
                Call AggiornaSelettoreCampi()

            End If
        End If
    End Sub
End Class
