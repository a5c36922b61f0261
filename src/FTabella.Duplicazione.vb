' Builds the table-settings dictionary from the property-grid rows and the form-level lists, and
' hosts the dialogs that fill those lists: pickers for the title and subtitle fields, the choice
' of tables a record can be duplicated into with per-table field mappings, and the massive
' modifiers. Each dialog handler edits a shared list such as TabelleDuplicazione,
' CampiDuplicazioneSpeciali or Modificatori only when its dialog is confirmed, and
' PreparaDizionario later packs those lists together with the grid values. TDuplicazione links the
' duplication dialog to PremoAbbinamentiCopia and is set only while that dialog is open. Field
' mappings stay as JSON text in the dialog's "data" column and are turned into dictionaries only
' when the outer dialog is confirmed.
Imports DevExpress.XtraEditors
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraEditors.Repository
Imports Newtonsoft.Json.Linq
Imports DevExpress.Utils
Imports TXTextControl
Imports DevExpress.XtraBars
Imports DevExpress.XtraReports
Imports DevExpress.XtraReports.UI
Imports DevExpress.Pdf
Imports Ionic.Zip
Imports System.Drawing.Imaging
Imports DevExpress.XtraCharts
Imports DevExpress.XtraPrinting
Imports TXTextControl.DocumentServer
Imports MoonSharp.Interpreter
Imports DevExpress.Utils.Printing
Imports Newtonsoft.Json

Partial Friend Class FTabella
    Inherits DevExpress.XtraEditors.XtraForm


    ''' <summary>
    ''' Collects every setting into one dictionary keyed by short codes. Boolean rows are stored as
    ''' 1 or 0. Optional sections (fields_data, additionals_tables, extractions, trigger, triggerw,
    ''' DIS, MOD, NOTE, FRULE, SPLIT and the duplication keys) are added only when their list is
    ''' non-empty, so a missing key means an empty list. list_layout, reminder and BARCODE are
    ''' always present.
    ''' </summary>
    Private Function PreparaDizionario(ByVal TModulo As CDati.TipoModulo) As Dictionary(Of String, Object)

        Dim Diz As New Dictionary(Of String, Object)

        ' TTYPE is the numeric code that TipiTabelleTONumero derives from the type shown in row1.
        ' TACC and SEXP go through NT.ConvBO before storing.
        Diz.Add("TTYPE", MMain.DB.TipiTabelleTONumero(row1.Properties.Value))
        Diz.Add("TACC", NT.ConvBO(row4.Properties.Value))
        Diz.Add("SEXP", NT.ConvBO(row9.Properties.Value))

        Diz.Add("HELP", row19.Properties.Value)
        Diz.Add("HELPM", row20.Properties.Value)

        ' The list layout is nested as its own dictionary, so consumers read title, subtitle,
        ' value, image and HR under "list_layout".
        Dim listCfg As Dictionary(Of String, Object) = New Dictionary(Of String, Object)
        listCfg.Add("title", row.Properties.Value)
        listCfg.Add("subtitle", row2.Properties.Value)
        listCfg.Add("value", row3.Properties.Value)
        listCfg.Add("image", row25.Properties.Value)
        listCfg.Add("HR", row11.Properties.Value)
        Diz.Add("list_layout", listCfg)
        ' Conditional keys: an empty FiltriMobile or TabelleAggiuntive leaves the key out rather
        ' than writing an empty list.
        If FiltriMobile.Count > 0 Then Diz.Add("fields_data", FiltriMobile)
        If TabelleAggiuntive.Count > 0 Then Diz.Add("additionals_tables", TabelleAggiuntive)
        Diz.Add("listrowcolor", row29.Properties.Value)

        ' The reminder is a JObject with flag A (1 when row23 is True, otherwise 0) next to the
        ' template, so the template is stored even when the reminder is off.
        Dim jRemind As JObject = New JObject
        If row23.Properties.Value = True Then
            jRemind.Add("A", 1)
        Else
            jRemind.Add("A", 0)
        End If
        jRemind.Add("template", TemplatePromemoria)
        Diz.Add("reminder", jRemind)

        ' row26 holds translated text, so it is compared against NT.TR results. For example, if it
        ' shows the translation of "CELL" the style is "cell". Any other value, including an
        ' unexpected one, falls back to "table".
        If row26.Properties.Value = NT.TR("TABLE") Then
            Diz.Add("tastyle", "table")
        ElseIf row26.Properties.Value = NT.TR("CELL") Then
            Diz.Add("tastyle", "cell")
        Else
            Diz.Add("tastyle", "table")
        End If

        ' rdev, sortcoldetail and processai all follow the same pattern: the check row becomes 1
        ' only when its value is True, else 0.
        If row27.Properties.Value = True Then
            Diz.Add("rdev", 1)
        Else
            Diz.Add("rdev", 0)
        End If

        If row30.Properties.Value = True Then
            Diz.Add("sortcoldetail", 1)
        Else
            Diz.Add("sortcoldetail", 0)
        End If

        If row31.Properties.Value = True Then
            Diz.Add("processai", 1)
        Else
            Diz.Add("processai", 0)
        End If

        Diz.Add("descai", row32.Properties.Value)

        ' Both duplication keys come from the choices confirmed in
        ' RepositoryItemHyperLinkEdit6_Click.
        If TabelleDuplicazione.Count > 0 Then
            Diz.Add("duplications_tables", TabelleDuplicazione)
        End If
        If CampiDuplicazioneSpeciali.Count > 0 Then
            Diz.Add("duplications_fields", CampiDuplicazioneSpeciali)
        End If

        If Estrazioni.Count > 0 Then Diz.Add("extractions", Estrazioni)

        If TriggerLettura.Count > 0 Then Diz.Add("trigger", TriggerLettura)

        If TriggerScrittura.Count > 0 Then Diz.Add("triggerw", TriggerScrittura)

        If DocumentiInSospeso.Count > 0 Then Diz.Add("DIS", DocumentiInSospeso)

        If Modificatori.Count > 0 Then Diz.Add("MOD", Modificatori)

        If Commenti.Count > 0 Then Diz.Add("NOTE", Commenti)

        If RegoleF.Count > 0 Then Diz.Add("FRULE", RegoleF)

        If Ripartitori.Count > 0 Then Diz.Add("SPLIT", Ripartitori)

        ' BARCODE is written even when all four barcode settings are empty, unlike the list-based
        ' sections above.
        Dim jBarCode As JObject = New JObject()
        jBarCode.Add("FIELDSUB", CodiceBarre_CampoSottoTabella)
        jBarCode.Add("FIELDSEARCH", CodiceBarre_CampoRicerca)
        jBarCode.Add("FIELDQTA", CodiceBarre_CampoQta)
        jBarCode.Add("IFNEW", CodiceBarre_Nuovo)
        Diz.Add("BARCODE", jBarCode)

        Select Case TModulo
            Case CDati.TipoModulo.Charts
        End Select


        Return Diz

    End Function


    ''' <summary>
    ''' Opens a single-selection list of the current table's fields, read from so_fields (rows with
    ''' eli = 0, sorted by fieldname). The chosen field name is appended in brackets to the given
    ''' editor row.
    ''' </summary>
    Private Sub ScegliCampiTitolo(ByVal RigaEditor As DevExpress.XtraVerticalGrid.Rows.EditorRow)

        Dim F As New FSceltaSuTabella
        F.Text = NT.TR("SELECTFIELDS")
        F.Width = 300
        F.CTabella1.VisualizzaBottoni = False
        F.SelezioneSingola = True

        Dim TabellaCampi As New DataTable
        Dim C As New DataColumn
        C.ColumnName = "nomecampo"
        C.DataType = Type.GetType("System.String")
        TabellaCampi.Columns.Add(C)
        C = New DataColumn
        C.ColumnName = "etichetta"
        C.DataType = Type.GetType("System.String")
        TabellaCampi.Columns.Add(C)

        MMain.DB.CreaColonneBase(TabellaCampi)

        MMain.DB.AggiungiColonnaGriglia(NT.Sistema, F.CTabella1.VistaGriglia, F.CTabella1, New CDati.CCampo(CDati.TipoCampo.Testo, "etichetta", NT.TR("FIELD"), 150, NT.ColoreTestoColonna, NT.ColoreDisattivatoCampo), False, MMain.Errore, False)


        ' Single quotes in the table name are doubled so the name stays inside the SQL string
        ' literal.
        Dim dt As DataTable = NT.Sistema.Tabella("SELECT * FROM so_fields WHERE tablename = '" & _RigaTabella("tablename").ToString().Replace("'", "''") & "' and eli=0 ORDER BY fieldname")
        Dim N As Integer = 0
        For Each r As DataRow In dt.Rows
            Dim NewRow As DataRow
            NewRow = TabellaCampi.NewRow
            NewRow("nomecampo") = r("fieldname")
            NewRow("etichetta") = r("fieldlabel")

            N = N + 1

            ' NN and CC are set because the rows go into a table already extended by
            ' CreaColonneBase.
            NewRow("NN") = False
            NewRow("CC") = 0
            TabellaCampi.Rows.Add(NewRow)
        Next

        F.CTabella1.TabellaDati = TabellaCampi

        F.ShowDialog()


        ' The value is appended, not replaced. For example, "[name]" plus choosing "city" gives
        ' "[name][city]". Closing with X leaves the value unchanged.
        If Not F.ChiusoConX Then
            RigaEditor.Properties.Value = RigaEditor.Properties.Value & "[" & F.RigaSelezionata("nomecampo") & "]"
        End If


    End Sub


    ''' <summary>
    ''' Premo sul tasto per scegliere i campi da abbinare al campo titolo
    ''' </summary>
    Private Sub RepositoryItemButtonEdit1_ButtonClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) Handles RepositoryItemButtonEdit1.ButtonClick
        ' Uses whichever row has focus in VGridControl1, so the edit applies to the row whose
        ' button was pressed.
        Dim RigaEditor As DevExpress.XtraVerticalGrid.Rows.EditorRow = VGridControl1.FocusedRow

        Dim F As New FEditorAbbinamento
        F.Text = NT.TR("SELECTFIELDS")

        F.Label1.Text = NT.TR("FIELDTITLE")
        ' The dialog starts from the current text. Its result replaces the row value only when
        ' AbbinamentoCorretto is set on return.
        F.Testo.Text = RigaEditor.Properties.Value
        F.PerEspressioni = False
        F.SoloTabella = True
        F.NomeTabella = _RigaTabella("tablename")

        F.ShowDialog()


        If F.AbbinamentoCorretto Then
            ' Wrapping the assignment in BeginDataUpdate/EndDataUpdate makes the grid refresh once
            ' after the value changes.
            VGridControl1.BeginDataUpdate()
            RigaEditor.Properties.Value = F.Testo.Text
            VGridControl1.EndDataUpdate()
        End If
    End Sub


    ''' <summary>
    ''' Premo sul tasto per scegliere i campi da abbinare al campo sottotitolo
    ''' </summary>
    Private Sub RepositoryItemButtonEdit2_ButtonClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) Handles RepositoryItemButtonEdit2.ButtonClick
        ' Same flow as the title handler, but acts on the focused row of VGridControl2.
        Dim RigaEditor As DevExpress.XtraVerticalGrid.Rows.EditorRow = VGridControl2.FocusedRow

        Dim F As New FEditorAbbinamento
        F.Text = NT.TR("SELECTFIELDS")

        F.Label1.Text = NT.TR("FIELDSUBTITLE")
        F.Testo.Text = RigaEditor.Properties.Value
        F.PerEspressioni = False
        F.SoloTabella = True
        F.NomeTabella = _RigaTabella("tablename")


        F.ShowDialog()


        If F.AbbinamentoCorretto Then
            VGridControl2.BeginDataUpdate()
            RigaEditor.Properties.Value = F.Testo.Text
            VGridControl2.EndDataUpdate()
        End If
    End Sub


    ''' <summary>
    ''' Apro la finestra di scelta delle tabelle a cui duplicare il record tramite gli specifici tasti definiti dal campo derivativo
    ''' </summary>
    Private Sub RepositoryItemHyperLinkEdit6_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RepositoryItemHyperLinkEdit6.Click
        ' Lists the tables a record can be duplicated into, with a check column and a link that
        ' opens the field mapping for each table. On confirmation, TabelleDuplicazione and
        ' CampiDuplicazioneSpeciali are rebuilt from the grid.
        Dim F As New FSceltaSuTabella
        F.Text = NT.TR("TABLESFORDUP") & " " & NomeTabellaText
        F.CTabella1.VisualizzaBottoni = False
        F.CTabella1.VisualizzaBottoniSettaggi = False
        F.SimpleButton1.Visible = True
        F.LinkGuida = "dupicable"
        ' PremoAbbinamentiCopia reads the focused row through TDuplicazione, so it must be set
        ' before the dialog opens. Every exit path resets it to Nothing.
        TDuplicazione = F.CTabella1

        Dim TabellaCampi As New DataTable
        Dim C As New DataColumn
        C.ColumnName = "tablename"
        C.DataType = Type.GetType("System.String")
        TabellaCampi.Columns.Add(C)
        C = New DataColumn
        C.ColumnName = "etichetta"
        C.DataType = Type.GetType("System.String")
        TabellaCampi.Columns.Add(C)
        C = New DataColumn
        C.ColumnName = "sel"
        C.DataType = Type.GetType("System.Int32")
        TabellaCampi.Columns.Add(C)
        C = New DataColumn
        C.ColumnName = "ind"
        C.DataType = Type.GetType("System.Int32")
        TabellaCampi.Columns.Add(C)
        C = New DataColumn
        C.ColumnName = "setting"
        C.DataType = Type.GetType("System.String")
        TabellaCampi.Columns.Add(C)
        C = New DataColumn
        C.ColumnName = "data"
        C.DataType = Type.GetType("System.String")
        TabellaCampi.Columns.Add(C)

        MMain.DB.CreaColonneBase(TabellaCampi)

        ' The default columns are cleared, and the grid shows only the check, the table label and
        ' the settings link.
        F.CTabella1.VistaGriglia.Columns.Clear()
        Dim Col As GridColumn = MMain.DB.AggiungiColonnaGriglia(NT.Sistema, F.CTabella1.VistaGriglia, F.CTabella1, New CDati.CCampo(CDati.TipoCampo.Check, "sel", NT.TR("SEL."), 60, NT.ColoreTestoColonna, NT.ColoreSfondoColonna), True, MMain.Errore, False)
        Col.OptionsColumn.FixedWidth = True
        Col = MMain.DB.AggiungiColonnaGriglia(NT.Sistema, F.CTabella1.VistaGriglia, F.CTabella1, New CDati.CCampo(CDati.TipoCampo.Testo, "etichetta", NT.TR("TABLE"), 150, NT.ColoreTestoColonna, NT.ColoreDisattivatoCampo), False, MMain.Errore, False)
        Col = New GridColumn
        Col.FieldName = "setting"
        Col.AppearanceHeader.Options.UseTextOptions = True
        Col.AppearanceHeader.TextOptions.WordWrap = DevExpress.Utils.WordWrap.NoWrap
        Col.Caption = NT.TR("SPECIALFIELD")
        Col.VisibleIndex = F.CTabella1.VistaGriglia.Columns.Count
        Dim RP As New RepositoryItemHyperLinkEdit
        RP.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.HideTextEditor
        ' Clicking the "setting" link runs PremoAbbinamentiCopia on the focused row.
        ' HideTextEditor makes the cell act as a link instead of editable text.
        AddHandler RP.Click, AddressOf PremoAbbinamentiCopia
        Col.ColumnEdit = RP


        F.CTabella1.VistaGriglia.Columns.Add(Col)


        Dim dt As New DataTable
        ' The brackets in 'so[_]%' make the underscore literal, so only names starting with "so_"
        ' are excluded. For example, "so_fields" is skipped while "soci" is listed.
        dt = NT.Sistema.Tabella("SELECT * FROM so_tables WHERE tablename NOT LIKE 'so[_]%' AND eli=0  ORDER BY ind")
        Dim ContaTab As Integer = 1
        For Each r As DataRow In dt.Rows
            Dim CT As CDati.CTabellaDB

            CT = MMain.DB.CreaCTabellaDB(NT.Sistema, r("tablename"))
            ' A table is left out when CreaCTabellaDB returns Nothing or when its RecordDerivativi
            ' is set.
            If Not IsNothing(CT) Then

                If Not CT.RecordDerivativi Then
                    Dim NewRow As DataRow
                    NewRow = TabellaCampi.NewRow
                    ' ind numbers the listed tables from 1 in the order the query returns them.
                    NewRow("ind") = ContaTab
                    ContaTab = ContaTab + 1
                    NewRow("tablename") = r("tablename")
                    NewRow("etichetta") = r("tablelabel")
                    NewRow("NN") = False
                    NewRow("setting") = NT.TR("IMPOST")
                    NewRow("CC") = 0
                    NewRow("sel") = 0
                    ' Tables already chosen earlier start checked.
                    If TabelleDuplicazione.Contains(r("tablename")) Then
                        NewRow("sel") = 1
                    End If
                    NewRow("data") = ""
                    ' data carries the table's saved mapping as JSON text. If several entries
                    ' share the same table name, the last one wins.
                    For Each DSpecifico As Dictionary(Of String, Object) In CampiDuplicazioneSpeciali
                        If DSpecifico("tablename") = r("tablename") Then
                            NewRow("data") = JsonConvert.SerializeObject(DSpecifico("fields"))
                        End If
                    Next
                    TabellaCampi.Rows.Add(NewRow)
                End If
            End If
        Next

        F.CTabella1.TabellaDati = TabellaCampi
        F.ShowDialog()

        ' Closing with X keeps both lists exactly as they were.
        If F.ChiusoConX Then
            TDuplicazione = Nothing
            Exit Sub
        End If

        ' Both lists are rebuilt from the grid. A table's mapping is kept when its data is
        ' non-empty, even if the table is unchecked.
        TabelleDuplicazione.Clear()
        CampiDuplicazioneSpeciali.Clear()

        Dim tabella As DataTable = F.CTabella1.Griglia.DataSource
        For Each r1 As DataRow In tabella.Rows
            ' Rows in Deleted state are skipped, since their values can no longer be read
            ' normally.
            If r1.RowState <> DataRowState.Deleted Then


                If r1("sel") = 1 Then TabelleDuplicazione.Add(r1("tablename"))
                If r1("data") <> "" Then
                    Dim Dic As New Dictionary(Of String, Object)
                    Dic.Add("tablename", r1("tablename"))
                    Dic.Add("fields", JsonConvert.DeserializeObject(Of List(Of Object))(r1("data")))
                    CampiDuplicazioneSpeciali.Add(Dic)
                End If

            End If
        Next

        TDuplicazione = Nothing
    End Sub

    ''' <summary>
    ''' Edits the field mapping between the current table and the table in the focused duplication
    ''' row. Each mapping row pairs a source field (FROM) with a target field (TO) and a SKIP flag.
    ''' </summary>
    Private Sub PremoAbbinamentiCopia(sender As Object, e As EventArgs)
        Dim R As DataRow = TDuplicazione.VistaGriglia.GetDataRow(TDuplicazione.VistaGriglia.FocusedRowHandle)

        ' No focused row means there is no target table to map, so nothing opens.
        If IsNothing(R) Then
            Exit Sub
        End If

        Dim F As New FSceltaSuTabella
        Dim ipsdialog As New DataTable
        Dim C As New DataColumn
        C.ColumnName = "tabella1"
        C.DataType = Type.GetType("System.String")
        ipsdialog.Columns.Add(C)
        C = New DataColumn
        C.ColumnName = "tabella2"
        C.DataType = Type.GetType("System.String")
        ipsdialog.Columns.Add(C)
        C = New DataColumn
        C.ColumnName = "skip"
        C.DataType = Type.GetType("System.Int32")
        ipsdialog.Columns.Add(C)
        MMain.DB.CreaColonneBase(ipsdialog)

        F.Text = NT.TR("COPYSPECIALFIELD") & "  " & RigaTabella("tablename") & " <-> " & R("tablename")
        ' Both field columns are built from the full field lists of their tables. If any column
        ' cannot be created, the error is shown and the dialog never opens, leaving data
        ' untouched.
        Dim Col As GridColumn = MMain.DB.AggiungiColonnaGriglia(NT.Sistema, F.CTabella1.VistaGriglia, F.CTabella1, New CDati.CCampo("tabella1", RigaTabella("tablename"), CDati.TipoCampo.ElencoCampiTotali), True, MMain.Errore, False)
        If IsNothing(Col) Then
            MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
            Exit Sub
        Else
            Col.OptionsColumn.FixedWidth = True
            Col.Width = 200
            Col.AppearanceHeader.Options.UseTextOptions = True
            Col.AppearanceHeader.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Center
            Col.AppearanceHeader.TextOptions.WordWrap = DevExpress.Utils.WordWrap.NoWrap
            Col.Caption = NT.TR("FIELDSOF") & " " & RigaTabella("tablename")
        End If

        Col = MMain.DB.AggiungiColonnaGriglia(NT.Sistema, F.CTabella1.VistaGriglia, F.CTabella1, New CDati.CCampo("tabella2", R("tablename"), CDati.TipoCampo.ElencoCampiTotali), True, MMain.Errore, False)
        If IsNothing(Col) Then
            MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
            Exit Sub
        Else
            Col.OptionsColumn.FixedWidth = True
            Col.Width = 200
            Col.AppearanceHeader.Options.UseTextOptions = True
            Col.AppearanceHeader.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Center
            Col.AppearanceHeader.TextOptions.WordWrap = DevExpress.Utils.WordWrap.NoWrap
            Col.Caption = NT.TR("FIELDSOF") & " " & R("tablename")
        End If

        Col = MMain.DB.AggiungiColonnaGriglia(NT.Sistema, F.CTabella1.VistaGriglia, F.CTabella1, New CDati.CCampo("skip", "skip", CDati.TipoCampo.Check), True, MMain.Errore, False)
        If IsNothing(Col) Then
            MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
            Exit Sub
        End If
        Col.OptionsColumn.FixedWidth = True
        Col.Width = 100
        Col.AppearanceHeader.Options.UseTextOptions = True
        Col.AppearanceHeader.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Center
        Col.AppearanceHeader.TextOptions.WordWrap = DevExpress.Utils.WordWrap.NoWrap
        Col.Caption = NT.TR("SKIP")

        ' Existing pairs are reloaded from the row's JSON. When deserialization yields Nothing,
        ' the dialog starts empty.
        Dim jsonBs As List(Of Object) = JsonConvert.DeserializeObject(Of List(Of Object))(R("data"))
        If Not IsNothing(jsonBs) Then
            ' Json.NET turns each object in a List(Of Object) into a JObject, which is why the
            ' loop can read FROM, TO and SKIP by key.
            For Each j As JObject In jsonBs
                Dim NewR As DataRow
                NewR = ipsdialog.NewRow
                NewR("tabella1") = j("FROM").ToString
                NewR("tabella2") = j("TO").ToString
                NewR("skip") = CInt(j("SKIP"))
                NewR("CC") = 0
                NewR("NN") = False
                NewR("gguid") = ""
                NewR("ind") = 0
                ipsdialog.Rows.Add(NewR)
            Next
        End If


        F.CTabella1.TabellaDati = ipsdialog

        F.Width = 500
        F.ShowDialog()

        ' On confirmation the whole list is rewritten. For example, one row mapping "code" to
        ' "code2" without skip becomes [{"FROM":"code","TO":"code2","SKIP":0}].
        If Not F.ChiusoConX Then
            Dim TAB As DataTable = F.CTabella1.TabellaDati
            Dim jsonB As List(Of Object) = New List(Of Object)

            For Each r1 As DataRow In TAB.Rows
                Dim Dic As Dictionary(Of String, Object) = New Dictionary(Of String, Object)
                Dic.Add("FROM", r1("tabella1"))
                Dic.Add("TO", r1("tabella2"))
                Dic.Add("SKIP", CInt(r1("skip")))
                jsonB.Add(Dic)
            Next

            ' This only updates the outer dialog's row. It reaches CampiDuplicazioneSpeciali only
            ' if that dialog is also confirmed.
            R("data") = JsonConvert.SerializeObject(jsonB)
        End If

    End Sub

    ''' <summary>
    ''' Opens the modifier editor on the current Modificatori list and, when it reports
    ''' StatoModificatori, replaces the list with the dialog's rows.
    ''' </summary>
    Private Sub RepositoryItemHyperLinkEdit8_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RepositoryItemHyperLinkEdit8.Click
        Dim F As New FModificatori

        F.Text = NT.TR("MASSIVEMODIFIERFORTAB") & " " & Riga("tablename")
        F.tablenamePadre = NomeTabellaText
        F.Modificatori = Modificatori
        F.ShowDialog()

        If F.StatoModificatori Then
            Modificatori.Clear()
            For Each R As DataRow In F.CTabella1.TabellaDati.Rows
                ' Each row is stored with the short keys DESC, CPMOD and CPVAL, mapped from
                ' descrizione, camposalvataggio and campovalore. PreparaDizionario later writes
                ' the list under "MOD".
                Dim Dic As Dictionary(Of String, Object) = New Dictionary(Of String, Object)
                Dic.Add("DESC", R("descrizione"))
                Dic.Add("CPMOD", R("camposalvataggio"))
                Dic.Add("CPVAL", R("campovalore"))

                Modificatori.Add(Dic)
            Next
        End If

    End Sub

End Class
