' Edits a list of movement rules in a grid on CTabella1, one rule per row. The NomeTabella setter
' must run first. It builds a DataTable schema and matching grid columns, with combo boxes listing
' tables from NT.Sistema.ElencoTabelle and ellipsis buttons whose handlers pick field names for
' the table chosen in the same row. The Movimentazioni setter then turns a JSON array into rows of
' that table, mapping numeric codes to the same labels the combos offer. Changing a table combo
' clears the field columns that depended on it, and the OK button requires every row to name its
' additional table and both of its fields before setting MovimentazioniCorrette and closing.
Imports DevExpress

Friend Class FMovStatoDocumento
    ''' <summary>
    ''' Stays False until the OK handler has checked every row, so a caller can read it after the
    ''' form closes to tell an accepted edit from any other way of closing.
    ''' </summary>
    Public MovimentazioniCorrette As Boolean = False
    Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        CTabella1.VistaGriglia.OptionsSelection.EnableAppearanceFocusedCell = False
        CTabella1.VistaGriglia.OptionsSelection.EnableAppearanceFocusedRow = False
        CTabella1.VistaGriglia.OptionsCustomization.AllowColumnMoving = False
        CTabella1.VistaGriglia.OptionsCustomization.AllowColumnResizing = False
        CTabella1.VistaGriglia.OptionsCustomization.AllowFilter = False

        LookAndFeel.SkinName = SkinFinestra
        ' The caption and the OK button text both come from NT.TR keys rather than literal
        ' strings.
        Text = NT.TR("MOVSTATEDOC")

        SimpleButton4.Text = NT.TR("OK")

        ' The form, both layout panels and the grid control all take NT.ColoreSfondo, so they
        ' share one background.
        Me.BackColor = NT.ColoreSfondo

        TableLayoutPanel1.BackColor = NT.ColoreSfondo
        TableLayoutPanel3.BackColor = NT.ColoreSfondo

        CTabella1.Sfondo = NT.ColoreSfondo
    End Sub
    Private _NomeTabella As String = ""
    ''' <summary>
    ''' Setting this property builds the whole editing grid, so it must happen once, and before
    ''' Movimentazioni is set. Each set appends another full copy of the columns, repository items
    ''' and event handlers to CTabella1, and ends by replacing TabellaDati with an empty table.
    ''' </summary>
    Public Property NomeTabella As String
        Get
            Return _NomeTabella
        End Get
        Set(ByVal Value As String)
            _NomeTabella = Value
            ' DB.CreaCTabellaDB receives NT.Sistema and the new name before any column is added to
            ' the grid.
            DB.CreaCTabellaDB(NT.Sistema, _NomeTabella)
            ' With auto width off, the fixed Width values of 150 or 250 below are kept and the
            ' grid scrolls sideways. The 60-pixel header row, together with each header's WordWrap
            ' setting, lets long captions wrap over several lines.
            CTabella1.VistaGriglia.OptionsView.ColumnAutoWidth = False
            CTabella1.VistaGriglia.ColumnPanelRowHeight = 60
            '
            Dim TableSchema As New DataTable
            '
            'TabellaAggiuntiva
            Dim colField As DataColumn = New DataColumn()
            colField.ColumnName = "tabellaaggiuntiva"
            colField.DataType = Type.GetType("System.String")
            TableSchema.Columns.Add(colField)
            '
            Dim NuovaColonna As New DevExpress.XtraGrid.Columns.GridColumn
            With NuovaColonna
                .AppearanceHeader.Options.UseTextOptions = True
                .AppearanceHeader.TextOptions.WordWrap = Utils.WordWrap.Wrap
                .Width = 150
                ' MintCream, MistyRose and LightYellow group the columns into coloured bands. The
                ' colour shows only because UseBackColor is switched on first.
                .AppearanceCell.Options.UseBackColor = True
                .AppearanceCell.BackColor = Color.MintCream
                .FieldName = "tabellaaggiuntiva"
                .Caption = NT.TR("ADDITIONLTABSTART")
                ' Columns.Count is read before the Add below, so it equals the index the new
                ' column will take. Each column therefore appears after the ones already present,
                ' in the order they are built here.
                .VisibleIndex = CTabella1.VistaGriglia.Columns.Count
            End With
            Dim RepositoryItemComboBox As New DevExpress.XtraEditors.Repository.RepositoryItemComboBox
            ' Only the keys of ElencoTabelle are used, and the Double values are ignored. The key
            ' list is copied once and reused for all three table combos.
            Dim ListaTabelle As Dictionary(Of String, Double) = NT.Sistema.ElencoTabelle
            Dim ListaChiaviTabelle As List(Of String) = New List(Of String)(ListaTabelle.Keys)
            With RepositoryItemComboBox
                ' Each combo gets a distinct Tag string; no code in this class reads the tags
                ' back.
                .Tag = "##tabelleaggiuntive##"
                ' HideTextEditor makes the cell selection-only: the user can pick an item but
                ' cannot type a table name that is not in the list.
                .TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.HideTextEditor
                ' The empty first item lets the user clear the choice. Bottone1 and Bottone2 treat
                ' an empty value as no table chosen and refuse to offer fields.
                .Items.Add("")
                Dim AggiungiTabella As Boolean = False
                For Each NomeTab As String In ListaChiaviTabelle
                    AggiungiTabella = True
                    ' Names whose first three characters are so_ or lo_, in any case, are left
                    ' out, as is the exact name info. For example SO_Righe is skipped and Clienti
                    ' is listed. Mid returns the whole name when it is shorter than three
                    ' characters, so a name like so is kept.
                    If LCase(Mid(NomeTab, 1, 3)) = "so_" Or LCase(Mid(NomeTab, 1, 3)) = "lo_" Then AggiungiTabella = False
                    If NomeTab = "info" Then AggiungiTabella = False
                    ' When NT.SuperU is True, this overrides both exclusions and every table is
                    ' listed.
                    If NT.SuperU Then AggiungiTabella = True
                    If AggiungiTabella Then .Items.Add(NomeTab)
                Next
                ' A new selection calls CambioTabellaAggiuntiva, which empties campogguidta and
                ' campoqtata because those names belonged to the previous table.
                AddHandler .SelectedIndexChanged, AddressOf CambioTabellaAggiuntiva
            End With
            NuovaColonna.ColumnEdit = RepositoryItemComboBox
            CTabella1.Griglia.RepositoryItems.Add(RepositoryItemComboBox)
            CTabella1.VistaGriglia.Columns.Add(NuovaColonna)
            '
            'CampoGGUIDTA
            colField = New DataColumn()
            colField.ColumnName = "campogguidta"
            colField.DataType = Type.GetType("System.String")
            TableSchema.Columns.Add(colField)
            '
            NuovaColonna = New DevExpress.XtraGrid.Columns.GridColumn
            With NuovaColonna
                .AppearanceHeader.Options.UseTextOptions = True
                .AppearanceHeader.TextOptions.WordWrap = Utils.WordWrap.Wrap
                .AppearanceCell.Options.UseBackColor = True
                .AppearanceCell.BackColor = Color.MintCream
                .Width = 150
                .FieldName = "campogguidta"
                .Caption = NT.TR("FIELDGGUIDADDTAB")
                .VisibleIndex = CTabella1.VistaGriglia.Columns.Count
            End With
            ' The ellipsis button combined with a hidden text editor means this cell is filled
            ' only through Bottone1, which offers the fields of the table chosen in
            ' tabellaaggiuntiva.
            Dim RepositoryItemButtonEdit As New DevExpress.XtraEditors.Repository.RepositoryItemButtonEdit()
            RepositoryItemButtonEdit.Buttons(0).Kind = DevExpress.XtraEditors.Controls.ButtonPredefines.Ellipsis
            RepositoryItemButtonEdit.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.HideTextEditor
            CTabella1.Griglia.RepositoryItems.Add(RepositoryItemButtonEdit)
            NuovaColonna.ColumnEdit = RepositoryItemButtonEdit
            AddHandler RepositoryItemButtonEdit.ButtonClick, AddressOf Bottone1
            CTabella1.VistaGriglia.Columns.Add(NuovaColonna)
            '
            'CampoQTATA
            colField = New DataColumn()
            colField.ColumnName = "campoqtata"
            colField.DataType = Type.GetType("System.String")
            TableSchema.Columns.Add(colField)
            '
            NuovaColonna = New DevExpress.XtraGrid.Columns.GridColumn
            With NuovaColonna
                .AppearanceHeader.Options.UseTextOptions = True
                .AppearanceHeader.TextOptions.WordWrap = Utils.WordWrap.Wrap
                .AppearanceCell.Options.UseBackColor = True
                .AppearanceCell.BackColor = Color.MintCream
                .Width = 150
                .FieldName = "campoqtata"
                .Caption = NT.TR("FIELDQTAMOVADDTAB")
                .VisibleIndex = CTabella1.VistaGriglia.Columns.Count
            End With
            ' Filled only through Bottone2, which offers the numeric fields of the additional
            ' table.
            RepositoryItemButtonEdit = New DevExpress.XtraEditors.Repository.RepositoryItemButtonEdit()
            RepositoryItemButtonEdit.Buttons(0).Kind = DevExpress.XtraEditors.Controls.ButtonPredefines.Ellipsis
            RepositoryItemButtonEdit.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.HideTextEditor
            CTabella1.Griglia.RepositoryItems.Add(RepositoryItemButtonEdit)
            NuovaColonna.ColumnEdit = RepositoryItemButtonEdit
            AddHandler RepositoryItemButtonEdit.ButtonClick, AddressOf Bottone2
            CTabella1.VistaGriglia.Columns.Add(NuovaColonna)
            '
            'TabellaArrivo
            colField = New DataColumn()
            colField.ColumnName = "tabellaarrivo"
            colField.DataType = Type.GetType("System.String")
            TableSchema.Columns.Add(colField)
            '
            NuovaColonna = New DevExpress.XtraGrid.Columns.GridColumn
            With NuovaColonna
                .AppearanceHeader.Options.UseTextOptions = True
                .AppearanceHeader.TextOptions.WordWrap = Utils.WordWrap.Wrap
                .Width = 150
                .AppearanceCell.Options.UseBackColor = True
                .AppearanceCell.BackColor = Color.MistyRose
                .FieldName = "tabellaarrivo"
                .Caption = NT.TR("ARRIVALTABLE")
                .VisibleIndex = CTabella1.VistaGriglia.Columns.Count
            End With
            ' Unlike the additional-table combo, this list is not filtered: every key of
            ' ElencoTabelle is offered, whatever NT.SuperU is.
            RepositoryItemComboBox = New DevExpress.XtraEditors.Repository.RepositoryItemComboBox()
            With RepositoryItemComboBox
                .Tag = "##tabelle##"
                .TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.HideTextEditor
                .Items.Add("")
                For Each NomeTab As String In ListaChiaviTabelle
                    .Items.Add(NomeTab)
                Next
                ' CambioTabellaArrivo clears campoqtaarrivo and also campoqtacontrolomov, since
                ' both are picked from the arrival table.
                AddHandler .SelectedIndexChanged, AddressOf CambioTabellaArrivo
            End With
            NuovaColonna.ColumnEdit = RepositoryItemComboBox
            CTabella1.Griglia.RepositoryItems.Add(RepositoryItemComboBox)
            CTabella1.VistaGriglia.Columns.Add(NuovaColonna)
            '
            'CampoQTAARRIVO
            colField = New DataColumn()
            colField.ColumnName = "campoqtaarrivo"
            colField.DataType = Type.GetType("System.String")
            TableSchema.Columns.Add(colField)
            '
            NuovaColonna = New DevExpress.XtraGrid.Columns.GridColumn
            With NuovaColonna
                .AppearanceHeader.Options.UseTextOptions = True
                .AppearanceHeader.TextOptions.WordWrap = Utils.WordWrap.Wrap
                .AppearanceCell.Options.UseBackColor = True
                .AppearanceCell.BackColor = Color.MistyRose
                .Width = 150
                .FieldName = "campoqtaarrivo"
                .Caption = NT.TR("FIELDQTAMOVARRTAB")
                .VisibleIndex = CTabella1.VistaGriglia.Columns.Count
            End With
            ' Filled only through Bottone3, with a numeric field of tabellaarrivo.
            RepositoryItemButtonEdit = New DevExpress.XtraEditors.Repository.RepositoryItemButtonEdit()
            RepositoryItemButtonEdit.Buttons(0).Kind = DevExpress.XtraEditors.Controls.ButtonPredefines.Ellipsis
            RepositoryItemButtonEdit.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.HideTextEditor
            CTabella1.Griglia.RepositoryItems.Add(RepositoryItemButtonEdit)
            NuovaColonna.ColumnEdit = RepositoryItemButtonEdit
            AddHandler RepositoryItemButtonEdit.ButtonClick, AddressOf Bottone3
            CTabella1.VistaGriglia.Columns.Add(NuovaColonna)
            '
            'Movimentazione
            colField = New DataColumn()
            colField.ColumnName = "movimentazione"
            colField.DataType = Type.GetType("System.String")
            TableSchema.Columns.Add(colField)
            '
            NuovaColonna = New DevExpress.XtraGrid.Columns.GridColumn
            With NuovaColonna
                .AppearanceHeader.Options.UseTextOptions = True
                .AppearanceHeader.TextOptions.WordWrap = Utils.WordWrap.Wrap
                .Width = 150
                .AppearanceCell.Options.UseBackColor = True
                .AppearanceCell.BackColor = Color.MistyRose
                .FieldName = "movimentazione"
                .Caption = NT.TR("HANDLING")
                .VisibleIndex = CTabella1.VistaGriglia.Columns.Count
            End With
            ' The row stores the chosen label text, not an index. The Movimentazioni setter turns
            ' JSON codes 0, 1 and 2 into these same three labels, so loaded rows match an item.
            RepositoryItemComboBox = New DevExpress.XtraEditors.Repository.RepositoryItemComboBox()
            With RepositoryItemComboBox
                .Tag = "##movimentazione##"
                .TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.HideTextEditor
                .Items.Add(NT.TR("NOTHINGB"))
                .Items.Add(NT.TR("ONTOP"))
                .Items.Add(NT.TR("ONBOTTON"))
            End With
            NuovaColonna.ColumnEdit = RepositoryItemComboBox
            CTabella1.Griglia.RepositoryItems.Add(RepositoryItemComboBox)
            CTabella1.VistaGriglia.Columns.Add(NuovaColonna)
            '
            'CondizioneMov
            colField = New DataColumn()
            colField.ColumnName = "condizionemov"
            colField.DataType = Type.GetType("System.String")
            TableSchema.Columns.Add(colField)
            '
            NuovaColonna = New DevExpress.XtraGrid.Columns.GridColumn
            With NuovaColonna
                .AppearanceHeader.Options.UseTextOptions = True
                .AppearanceHeader.TextOptions.WordWrap = Utils.WordWrap.Wrap
                .Width = 250
                .AppearanceCell.Options.UseBackColor = True
                .AppearanceCell.BackColor = Color.MistyRose
                .FieldName = "condizionemov"
                .Caption = NT.TR("")
                .VisibleIndex = CTabella1.VistaGriglia.Columns.Count
            End With
            ' No ColumnEdit is set, so condizionemov is edited as plain text in the grid's default
            ' editor. Movimentazioni fills it from the SQLM key.
            CTabella1.VistaGriglia.Columns.Add(NuovaColonna)
            '
            'checkcampoqtaarrivo
            colField = New DataColumn()
            colField.ColumnName = "checkcampoqtaarrivo"
            ' Boolean column edited through a check box. The Movimentazioni setter fills it with
            ' NT.CONVBO applied to the integer under CKTAQTA.
            colField.DataType = Type.GetType("System.Boolean")
            TableSchema.Columns.Add(colField)
            '
            NuovaColonna = New DevExpress.XtraGrid.Columns.GridColumn
            With NuovaColonna
                .AppearanceHeader.Options.UseTextOptions = True
                .AppearanceHeader.TextOptions.WordWrap = Utils.WordWrap.Wrap
                .AppearanceCell.Options.UseBackColor = True
                .AppearanceCell.BackColor = Color.MintCream
                .Width = 150
                .FieldName = "checkcampoqtaarrivo"
                .Caption = NT.TR("FILEDQTACHECKZERO")
                .VisibleIndex = CTabella1.VistaGriglia.Columns.Count
            End With
            Dim RepositoryItemCheckEdit As New DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit()
            CTabella1.Griglia.RepositoryItems.Add(RepositoryItemCheckEdit)
            NuovaColonna.ColumnEdit = RepositoryItemCheckEdit
            CTabella1.VistaGriglia.Columns.Add(NuovaColonna)
            '
            'messaggiominarrivo
            colField = New DataColumn()
            colField.ColumnName = "messaggiominarrivo"
            colField.DataType = Type.GetType("System.String")
            TableSchema.Columns.Add(colField)
            '
            NuovaColonna = New DevExpress.XtraGrid.Columns.GridColumn
            With NuovaColonna
                .AppearanceHeader.Options.UseTextOptions = True
                .AppearanceHeader.TextOptions.WordWrap = Utils.WordWrap.Wrap
                .Width = 250
                .AppearanceCell.Options.UseBackColor = True
                .AppearanceCell.BackColor = Color.MistyRose
                .FieldName = "messaggiominarrivo"
                .Caption = NT.TR("MESSMINZERO")
                .VisibleIndex = CTabella1.VistaGriglia.Columns.Count
            End With
            ' Like messaggiominarrivo, this is a plain text column with no repository item.
            ' Movimentazioni fills the two from MSAMIN and MSAMAX.
            CTabella1.VistaGriglia.Columns.Add(NuovaColonna)
            '
            'messaggiomaxarrivo
            colField = New DataColumn()
            colField.ColumnName = "messaggiomaxarrivo"
            colField.DataType = Type.GetType("System.String")
            TableSchema.Columns.Add(colField)
            '
            NuovaColonna = New DevExpress.XtraGrid.Columns.GridColumn
            With NuovaColonna
                .AppearanceHeader.Options.UseTextOptions = True
                .AppearanceHeader.TextOptions.WordWrap = Utils.WordWrap.Wrap
                .Width = 250
                .AppearanceCell.Options.UseBackColor = True
                .AppearanceCell.BackColor = Color.MistyRose
                .FieldName = "messaggiomaxarrivo"
                .Caption = NT.TR("MESSMAXDISP")
                .VisibleIndex = CTabella1.VistaGriglia.Columns.Count
            End With
            CTabella1.VistaGriglia.Columns.Add(NuovaColonna)
            '
            'movdistinta
            colField = New DataColumn()
            colField.ColumnName = "movdistinta"
            colField.DataType = Type.GetType("System.String")
            TableSchema.Columns.Add(colField)
            '
            NuovaColonna = New DevExpress.XtraGrid.Columns.GridColumn
            With NuovaColonna
                .AppearanceHeader.Options.UseTextOptions = True
                .AppearanceHeader.TextOptions.WordWrap = Utils.WordWrap.Wrap
                .Width = 150
                .AppearanceCell.Options.UseBackColor = True
                .AppearanceCell.BackColor = Color.LightYellow
                .FieldName = "movdistinta"
                .Caption = NT.TR("HANDLINGDISBASE")
                .VisibleIndex = CTabella1.VistaGriglia.Columns.Count
            End With
            ' Five labels, stored as text like the movimentazione combo. The loader maps MD codes
            ' 0 to 4 onto them in this order; for example, MD 3 gives the FIRSTLEVELDOWN label,
            ' the fourth item.
            RepositoryItemComboBox = New DevExpress.XtraEditors.Repository.RepositoryItemComboBox()
            With RepositoryItemComboBox
                .Tag = "##movdistinta##"
                .TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.HideTextEditor
                .Items.Add(NT.TR("NOTHINGB"))
                .Items.Add(NT.TR("FIRSTLEVEL"))
                .Items.Add(NT.TR("ALLLEVEL"))
                .Items.Add(NT.TR("FIRSTLEVELDOWN"))
                .Items.Add(NT.TR("ALLLEVELDOWN"))
            End With
            NuovaColonna.ColumnEdit = RepositoryItemComboBox
            CTabella1.Griglia.RepositoryItems.Add(RepositoryItemComboBox)
            CTabella1.VistaGriglia.Columns.Add(NuovaColonna)
            '
            'TabellaDistinta
            colField = New DataColumn()
            colField.ColumnName = "tabelladistinta"
            colField.DataType = Type.GetType("System.String")
            TableSchema.Columns.Add(colField)
            '
            NuovaColonna = New DevExpress.XtraGrid.Columns.GridColumn
            With NuovaColonna
                .AppearanceHeader.Options.UseTextOptions = True
                .AppearanceHeader.TextOptions.WordWrap = Utils.WordWrap.Wrap
                .Width = 150
                .AppearanceCell.Options.UseBackColor = True
                .AppearanceCell.BackColor = Color.LightYellow
                .FieldName = "tabelladistinta"
                .Caption = NT.TR("TABLEDISBASE")
                .VisibleIndex = CTabella1.VistaGriglia.Columns.Count
            End With
            ' Unfiltered list, like the arrival combo. A new selection runs CambioTabellaDistinta,
            ' which empties campogguidmov and campoqtamov.
            RepositoryItemComboBox = New DevExpress.XtraEditors.Repository.RepositoryItemComboBox()
            With RepositoryItemComboBox
                .Tag = "##tabelledistinte##"
                .TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.HideTextEditor
                .Items.Add("")
                For Each NomeTab As String In ListaChiaviTabelle
                    .Items.Add(NomeTab)
                Next
                AddHandler .SelectedIndexChanged, AddressOf CambioTabellaDistinta
            End With
            NuovaColonna.ColumnEdit = RepositoryItemComboBox
            CTabella1.Griglia.RepositoryItems.Add(RepositoryItemComboBox)
            CTabella1.VistaGriglia.Columns.Add(NuovaColonna)
            '
            'CampoGGUIDMOV
            colField = New DataColumn()
            colField.ColumnName = "campogguidmov"
            colField.DataType = Type.GetType("System.String")
            TableSchema.Columns.Add(colField)
            '
            NuovaColonna = New DevExpress.XtraGrid.Columns.GridColumn
            With NuovaColonna
                .AppearanceHeader.Options.UseTextOptions = True
                .AppearanceHeader.TextOptions.WordWrap = Utils.WordWrap.Wrap
                .AppearanceCell.Options.UseBackColor = True
                .AppearanceCell.BackColor = Color.LightYellow
                .Width = 150
                .FieldName = "campogguidmov"
                .Caption = NT.TR("FIELDGGUIDTABDISBAS")
                .VisibleIndex = CTabella1.VistaGriglia.Columns.Count
            End With
            ' Filled only through Bottone4, which offers all fields of tabelladistinta, not just
            ' the numeric ones.
            RepositoryItemButtonEdit = New DevExpress.XtraEditors.Repository.RepositoryItemButtonEdit()
            RepositoryItemButtonEdit.Buttons(0).Kind = DevExpress.XtraEditors.Controls.ButtonPredefines.Ellipsis
            RepositoryItemButtonEdit.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.HideTextEditor
            CTabella1.Griglia.RepositoryItems.Add(RepositoryItemButtonEdit)
            NuovaColonna.ColumnEdit = RepositoryItemButtonEdit
            AddHandler RepositoryItemButtonEdit.ButtonClick, AddressOf Bottone4
            CTabella1.VistaGriglia.Columns.Add(NuovaColonna)
            '
            'CampoQTAMOV
            colField = New DataColumn()
            colField.ColumnName = "campoqtamov"
            colField.DataType = Type.GetType("System.String")
            TableSchema.Columns.Add(colField)
            '
            NuovaColonna = New DevExpress.XtraGrid.Columns.GridColumn
            With NuovaColonna
                .AppearanceHeader.Options.UseTextOptions = True
                .AppearanceHeader.TextOptions.WordWrap = Utils.WordWrap.Wrap
                .AppearanceCell.Options.UseBackColor = True
                .AppearanceCell.BackColor = Color.LightYellow
                .Width = 150
                .FieldName = "campoqtamov"
                .Caption = NT.TR("FIELDQTAMOLTDISBAS")
                .VisibleIndex = CTabella1.VistaGriglia.Columns.Count
            End With
            ' Filled only through Bottone5, with a numeric field of tabelladistinta.
            RepositoryItemButtonEdit = New DevExpress.XtraEditors.Repository.RepositoryItemButtonEdit()
            RepositoryItemButtonEdit.Buttons(0).Kind = DevExpress.XtraEditors.Controls.ButtonPredefines.Ellipsis
            RepositoryItemButtonEdit.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.HideTextEditor
            CTabella1.Griglia.RepositoryItems.Add(RepositoryItemButtonEdit)
            NuovaColonna.ColumnEdit = RepositoryItemButtonEdit
            AddHandler RepositoryItemButtonEdit.ButtonClick, AddressOf Bottone5
            CTabella1.VistaGriglia.Columns.Add(NuovaColonna)
            '
            'CampoQTACONTROLOMOV
            colField = New DataColumn()
            colField.ColumnName = "campoqtacontrolomov"
            colField.DataType = Type.GetType("System.String")
            TableSchema.Columns.Add(colField)
            '
            NuovaColonna = New DevExpress.XtraGrid.Columns.GridColumn
            With NuovaColonna
                .AppearanceHeader.Options.UseTextOptions = True
                .AppearanceHeader.TextOptions.WordWrap = Utils.WordWrap.Wrap
                .AppearanceCell.Options.UseBackColor = True
                .AppearanceCell.BackColor = Color.LightYellow
                .Width = 150
                .FieldName = "campoqtacontrolomov"
                .Caption = NT.TR("FIELDCHECKQTADISBAS")
                .VisibleIndex = CTabella1.VistaGriglia.Columns.Count
            End With
            ' Sits in the yellow tabelladistinta band, but Bottone6 chooses its value among the
            ' numeric fields of tabellaarrivo.
            RepositoryItemButtonEdit = New DevExpress.XtraEditors.Repository.RepositoryItemButtonEdit()
            RepositoryItemButtonEdit.Buttons(0).Kind = DevExpress.XtraEditors.Controls.ButtonPredefines.Ellipsis
            RepositoryItemButtonEdit.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.HideTextEditor
            CTabella1.Griglia.RepositoryItems.Add(RepositoryItemButtonEdit)
            NuovaColonna.ColumnEdit = RepositoryItemButtonEdit
            AddHandler RepositoryItemButtonEdit.ButtonClick, AddressOf Bottone6
            CTabella1.VistaGriglia.Columns.Add(NuovaColonna)
            '
            'CondizioneDis
            colField = New DataColumn()
            colField.ColumnName = "condizionedis"
            colField.DataType = Type.GetType("System.String")
            TableSchema.Columns.Add(colField)
            '
            NuovaColonna = New DevExpress.XtraGrid.Columns.GridColumn
            With NuovaColonna
                .AppearanceHeader.Options.UseTextOptions = True
                .AppearanceHeader.TextOptions.WordWrap = Utils.WordWrap.Wrap
                .Width = 250
                .AppearanceCell.Options.UseBackColor = True
                .AppearanceCell.BackColor = Color.LightYellow
                .FieldName = "condizionedis"
                .Caption = NT.TR("")
                .VisibleIndex = CTabella1.VistaGriglia.Columns.Count
            End With
            ' Plain text like condizionemov; Movimentazioni fills it from the SQLD key.
            CTabella1.VistaGriglia.Columns.Add(NuovaColonna)
            '
            'checkcampoqtamov
            colField = New DataColumn()
            colField.ColumnName = "checkcampoqtamov"
            colField.DataType = Type.GetType("System.Boolean")
            TableSchema.Columns.Add(colField)
            '
            NuovaColonna = New DevExpress.XtraGrid.Columns.GridColumn
            With NuovaColonna
                .AppearanceHeader.Options.UseTextOptions = True
                .AppearanceHeader.TextOptions.WordWrap = Utils.WordWrap.Wrap
                .AppearanceCell.Options.UseBackColor = True
                .AppearanceCell.BackColor = Color.MintCream
                .Width = 150
                .FieldName = "checkcampoqtamov"
                .Caption = NT.TR("FILEDQTACHECKZERO")
                .VisibleIndex = CTabella1.VistaGriglia.Columns.Count
            End With
            ' A new check-box item is created here; the one made for checkcampoqtaarrivo is not
            ' reused.
            RepositoryItemCheckEdit = New DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit()
            CTabella1.Griglia.RepositoryItems.Add(RepositoryItemCheckEdit)
            NuovaColonna.ColumnEdit = RepositoryItemCheckEdit
            CTabella1.VistaGriglia.Columns.Add(NuovaColonna)
            '
            'messaggiominmov
            colField = New DataColumn()
            colField.ColumnName = "messaggiominmov"
            colField.DataType = Type.GetType("System.String")
            TableSchema.Columns.Add(colField)
            '
            NuovaColonna = New DevExpress.XtraGrid.Columns.GridColumn
            With NuovaColonna
                .AppearanceHeader.Options.UseTextOptions = True
                .AppearanceHeader.TextOptions.WordWrap = Utils.WordWrap.Wrap
                .Width = 250
                .AppearanceCell.Options.UseBackColor = True
                .AppearanceCell.BackColor = Color.MistyRose
                .FieldName = "messaggiominmov"
                .Caption = NT.TR("MESSMINZERO")
                .VisibleIndex = CTabella1.VistaGriglia.Columns.Count
            End With
            ' Plain text columns like their arrival counterparts; Movimentazioni fills this one
            ' and messaggiomaxmov from MSDMIN and MSDMAX.
            CTabella1.VistaGriglia.Columns.Add(NuovaColonna)
            '
            'messaggiomaxmov
            colField = New DataColumn()
            colField.ColumnName = "messaggiomaxmov"
            colField.DataType = Type.GetType("System.String")
            TableSchema.Columns.Add(colField)
            '
            NuovaColonna = New DevExpress.XtraGrid.Columns.GridColumn
            With NuovaColonna
                .AppearanceHeader.Options.UseTextOptions = True
                .AppearanceHeader.TextOptions.WordWrap = Utils.WordWrap.Wrap
                .Width = 250
                .AppearanceCell.Options.UseBackColor = True
                .AppearanceCell.BackColor = Color.MistyRose
                .FieldName = "messaggiomaxmov"
                .Caption = NT.TR("MESSMAXDISP")
                .VisibleIndex = CTabella1.VistaGriglia.Columns.Count
            End With
            CTabella1.VistaGriglia.Columns.Add(NuovaColonna)

            ' Binding TableSchema last gives CTabella1 an empty table whose columns match every
            ' FieldName added above. Rows arrive later through the Movimentazioni setter or
            ' through the grid.
            CTabella1.TabellaDati = TableSchema
        End Set
    End Property


    ''' <summary>
    ''' Works on the focused row rather than on sender, so it relies on the clicked cell belonging
    ''' to that row. With no additional table chosen, it calls FM.VisualizzaErrore with the
    ''' SELECTTABADDFORFIELD text and stops. Otherwise it passes the table name and
    ''' NT.Sistema.ElencoCampi for that table to NT.SceltaCampo, and writes a non-empty result into
    ''' campogguidta.
    ''' </summary>
    Private Sub Bottone1(ByVal sender As Object, ByVal e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs)
        Dim DataRow As DataRow
        DataRow = CTabella1.VistaGriglia.GetDataRow(CTabella1.VistaGriglia.FocusedRowHandle)
        ' GetDataRow gives Nothing for a handle with no data row behind it, such as when no row is
        ' focused.
        If IsNothing(DataRow) Then Exit Sub
        If DataRow("tabellaaggiuntiva") = "" Then
            FM.VisualizzaErrore(NT.TR("SELECTTABADDFORFIELD"))
            Exit Sub
        End If
        Dim Valore As String = NT.SceltaCampo(DataRow("tabellaaggiuntiva"), NT.Sistema.ElencoCampi(DataRow("tabellaaggiuntiva")))
        ' An empty string from NT.SceltaCampo leaves the cell as it was.
        If Valore = "" Then Exit Sub
        ' BeginDataUpdate and EndDataUpdate wrap the write so the grid redraws once, after the
        ' value has changed.
        CTabella1.VistaGriglia.BeginDataUpdate()
        DataRow("campogguidta") = Valore
        CTabella1.VistaGriglia.EndDataUpdate()
    End Sub
    ''' <summary>
    ''' Same flow as Bottone1, but it draws from ElencoCampiNumerici, so campoqtata can only receive
    ''' a name from the numeric field list of the additional table.
    ''' </summary>
    Private Sub Bottone2(ByVal sender As Object, ByVal e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs)
        Dim DataRow As DataRow
        DataRow = CTabella1.VistaGriglia.GetDataRow(CTabella1.VistaGriglia.FocusedRowHandle)
        If IsNothing(DataRow) Then Exit Sub
        If DataRow("tabellaaggiuntiva") = "" Then
            FM.VisualizzaErrore(NT.TR("SELECTTABADDFORFIELD"))
            Exit Sub
        End If
        Dim Valore As String = NT.SceltaCampo(DataRow("tabellaaggiuntiva"), NT.Sistema.ElencoCampiNumerici(DataRow("tabellaaggiuntiva")))
        If Valore = "" Then Exit Sub
        CTabella1.VistaGriglia.BeginDataUpdate()
        DataRow("campoqtata") = Valore
        CTabella1.VistaGriglia.EndDataUpdate()
    End Sub
    ''' <summary>
    ''' Same flow for campoqtaarrivo, using the numeric fields of tabellaarrivo. The arrival table
    ''' must be chosen first, or the SELECTTABARRFORFIELD text is shown.
    ''' </summary>
    Private Sub Bottone3(ByVal sender As Object, ByVal e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs)
        Dim DataRow As DataRow
        DataRow = CTabella1.VistaGriglia.GetDataRow(CTabella1.VistaGriglia.FocusedRowHandle)
        If IsNothing(DataRow) Then Exit Sub
        If DataRow("tabellaarrivo") = "" Then
            FM.VisualizzaErrore(NT.TR("SELECTTABARRFORFIELD"))
            Exit Sub
        End If
        Dim Valore As String = NT.SceltaCampo(DataRow("tabellaarrivo"), NT.Sistema.ElencoCampiNumerici(DataRow("tabellaarrivo")))
        If Valore = "" Then Exit Sub
        CTabella1.VistaGriglia.BeginDataUpdate()
        DataRow("campoqtaarrivo") = Valore
        CTabella1.VistaGriglia.EndDataUpdate()
    End Sub
    ''' <summary>
    ''' Fills campogguidmov from the full field list of tabelladistinta. The SELECTTABDISBASFORFIELD
    ''' text is shown when no such table is chosen.
    ''' </summary>
    Private Sub Bottone4(ByVal sender As Object, ByVal e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs)
        Dim DataRow As DataRow
        DataRow = CTabella1.VistaGriglia.GetDataRow(CTabella1.VistaGriglia.FocusedRowHandle)
        If IsNothing(DataRow) Then Exit Sub
        If DataRow("tabelladistinta") = "" Then
            FM.VisualizzaErrore(NT.TR("SELECTTABDISBASFORFIELD"))
            Exit Sub
        End If
        Dim Valore As String = NT.SceltaCampo(DataRow("tabelladistinta"), NT.Sistema.ElencoCampi(DataRow("tabelladistinta")))
        If Valore = "" Then Exit Sub
        CTabella1.VistaGriglia.BeginDataUpdate()
        DataRow("campogguidmov") = Valore
        CTabella1.VistaGriglia.EndDataUpdate()
    End Sub
    ''' <summary>
    ''' Checks and lists tabellaarrivo, not tabelladistinta, even though it fills
    ''' campoqtacontrolomov. This is why CambioTabellaArrivo, not CambioTabellaDistinta, clears that
    ''' column.
    ''' </summary>
    Private Sub Bottone6(ByVal sender As Object, ByVal e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs)
        Dim DataRow As DataRow
        DataRow = CTabella1.VistaGriglia.GetDataRow(CTabella1.VistaGriglia.FocusedRowHandle)
        If IsNothing(DataRow) Then Exit Sub
        If DataRow("tabellaarrivo") = "" Then
            FM.VisualizzaErrore(NT.TR("SELECTTABARRFORFIELD"))
            Exit Sub
        End If
        Dim Valore As String = NT.SceltaCampo(DataRow("tabellaarrivo"), NT.Sistema.ElencoCampiNumerici(DataRow("tabellaarrivo")))
        If Valore = "" Then Exit Sub
        CTabella1.VistaGriglia.BeginDataUpdate()
        DataRow("campoqtacontrolomov") = Valore
        CTabella1.VistaGriglia.EndDataUpdate()
    End Sub
    ''' <summary>
    ''' Fills campoqtamov from the numeric fields of tabelladistinta, with the same checks as
    ''' Bottone4.
    ''' </summary>
    Private Sub Bottone5(ByVal sender As Object, ByVal e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs)
        Dim DataRow As DataRow
        DataRow = CTabella1.VistaGriglia.GetDataRow(CTabella1.VistaGriglia.FocusedRowHandle)
        If IsNothing(DataRow) Then Exit Sub
        If DataRow("tabelladistinta") = "" Then
            FM.VisualizzaErrore(NT.TR("SELECTTABDISBASFORFIELD"))
            Exit Sub
        End If
        Dim Valore As String = NT.SceltaCampo(DataRow("tabelladistinta"), NT.Sistema.ElencoCampiNumerici(DataRow("tabelladistinta")))
        If Valore = "" Then Exit Sub
        CTabella1.VistaGriglia.BeginDataUpdate()
        DataRow("campoqtamov") = Valore
        CTabella1.VistaGriglia.EndDataUpdate()
    End Sub
    ''' <summary>
    ''' Runs from SelectedIndexChanged while the combo editor is still open, so at this point the
    ''' new table name is only in the editor. The field columns tied to the old arrival table are
    ''' emptied first. CloseEditor then ends editing, committing the combo's value to tabellaarrivo.
    ''' </summary>
    Private Sub CambioTabellaArrivo(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim DataRow As DataRow
        DataRow = CTabella1.VistaGriglia.GetDataRow(CTabella1.VistaGriglia.FocusedRowHandle)
        If IsNothing(DataRow) Then Exit Sub
        DataRow("campoqtaarrivo") = ""
        DataRow("campoqtacontrolomov") = ""
        CTabella1.VistaGriglia.CloseEditor()
        CTabella1.VistaGriglia.PostEditor()
    End Sub
    ''' <summary>
    ''' Same pattern for tabelladistinta: campogguidmov and campoqtamov are emptied before the new
    ''' table name is committed.
    ''' </summary>
    Private Sub CambioTabellaDistinta(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim DataRow As DataRow
        DataRow = CTabella1.VistaGriglia.GetDataRow(CTabella1.VistaGriglia.FocusedRowHandle)
        If IsNothing(DataRow) Then Exit Sub
        DataRow("campogguidmov") = ""
        DataRow("campoqtamov") = ""
        CTabella1.VistaGriglia.CloseEditor()
        CTabella1.VistaGriglia.PostEditor()
    End Sub
    ''' <summary>
    ''' Same pattern for tabellaaggiuntiva: campogguidta and campoqtata are emptied before the new
    ''' table name is committed.
    ''' </summary>
    Private Sub CambioTabellaAggiuntiva(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim DataRow As DataRow
        DataRow = CTabella1.VistaGriglia.GetDataRow(CTabella1.VistaGriglia.FocusedRowHandle)
        If IsNothing(DataRow) Then Exit Sub
        DataRow("campogguidta") = ""
        DataRow("campoqtata") = ""
        CTabella1.VistaGriglia.CloseEditor()
        CTabella1.VistaGriglia.PostEditor()
    End Sub
    ''' <summary>
    ''' Accepts a JSON array of objects and appends one row per object to CTabella1.TabellaDati,
    ''' keeping any rows already there. It must run after NomeTabella. The gguid, NN, CC and ind
    ''' columns are not among those NomeTabella builds, so TabellaDati must already contain them.
    ''' Every key read below must be present in each object, because a missing key gives Nothing and
    ''' its ToString call fails.
    ''' </summary>
    Public WriteOnly Property Movimentazioni As String
        Set(Value As String)
            Dim TakeHeader As List(Of Object) = Newtonsoft.Json.JsonConvert.DeserializeObject(Of List(Of Object))(Value)
            ' Text that deserializes to Nothing adds no rows and leaves the table untouched.
            If Not IsNothing(TakeHeader) Then
                Dim Ind As Integer = 0
                ' Each element is cast to JObject, so an array item that is not a JSON object
                ' stops the loop with a cast error, after the earlier rows have already been
                ' added.
                For Each xF As Newtonsoft.Json.Linq.JObject In TakeHeader
                    Dim DrMovimentazioni As DataRow = CTabella1.TabellaDati.NewRow
                    ' Each loaded row gets a new GUID string, so no gguid from the JSON is kept.
                    ' The ind column records the element's position: 0 for the first object, 1 for
                    ' the next, and so on.
                    DrMovimentazioni("gguid") = Guid.NewGuid.ToString
                    DrMovimentazioni("NN") = False
                    DrMovimentazioni("CC") = 0
                    DrMovimentazioni("ind") = Ind
                    DrMovimentazioni("tabellaaggiuntiva") = xF("TA").ToString
                    DrMovimentazioni("campogguidta") = xF("TAGGUID").ToString
                    DrMovimentazioni("campoqtata") = xF("TAQTA").ToString
                    DrMovimentazioni("tabellaarrivo") = xF("TR").ToString
                    DrMovimentazioni("campoqtaarrivo") = xF("TRQTA").ToString
                    ' M is compared as text: 0, 1, 2 and 3 each pick a label. Any other value
                    ' leaves movimentazione as NewRow created it.
                    If xF("M").ToString = "0" Then DrMovimentazioni("movimentazione") = NT.TR("NOTHINGB")
                    If xF("M").ToString = "1" Then DrMovimentazioni("movimentazione") = NT.TR("ONTOP")
                    If xF("M").ToString = "2" Then DrMovimentazioni("movimentazione") = NT.TR("ONBOTTON")
                    If xF("M").ToString = "3" Then DrMovimentazioni("movimentazione") = NT.TR("FIXVALUE")
                    DrMovimentazioni("condizionemov") = xF("SQLM").ToString
                    DrMovimentazioni("condizionedis") = xF("SQLD").ToString
                    ' MD codes 0 to 4 select the five movdistinta labels in combo order. Any other
                    ' value leaves the cell as NewRow created it.
                    If xF("MD").ToString = "0" Then DrMovimentazioni("movdistinta") = NT.TR("NOTHINGB")
                    If xF("MD").ToString = "1" Then DrMovimentazioni("movdistinta") = NT.TR("FIRSTLEVEL")
                    If xF("MD").ToString = "2" Then DrMovimentazioni("movdistinta") = NT.TR("ALLLEVEL")
                    If xF("MD").ToString = "3" Then DrMovimentazioni("movdistinta") = NT.TR("FIRSTLEVELDOWN")
                    If xF("MD").ToString = "4" Then DrMovimentazioni("movdistinta") = NT.TR("ALLLEVELDOWN")
                    DrMovimentazioni("tabelladistinta") = xF("TD").ToString
                    DrMovimentazioni("campogguidmov") = xF("TDGGUID").ToString
                    DrMovimentazioni("campoqtamov") = xF("TDQTA").ToString
                    DrMovimentazioni("campoqtacontrolomov") = xF("TDCKQTA").ToString
                    ' ToObject(Of Integer) requires CKTAQTA and CKTDQTA to hold integers. The
                    ' result goes through NT.CONVBO before landing in the Boolean check columns.
                    DrMovimentazioni("checkcampoqtaarrivo") = NT.CONVBO(xF("CKTAQTA").ToObject(Of Integer))
                    DrMovimentazioni("checkcampoqtamov") = NT.CONVBO(xF("CKTDQTA").ToObject(Of Integer))
                    DrMovimentazioni("messaggiominarrivo") = xF("MSAMIN").ToString
                    DrMovimentazioni("messaggiomaxarrivo") = xF("MSAMAX").ToString
                    DrMovimentazioni("messaggiominmov") = xF("MSDMIN").ToString
                    DrMovimentazioni("messaggiomaxmov") = xF("MSDMAX").ToString
                    CTabella1.TabellaDati.Rows.Add(DrMovimentazioni)
                    Ind = Ind + 1
                Next
                ' Reassigning the table to itself repeats the TabellaDati assignment now that all
                ' the new rows are in place.
                CTabella1.TabellaDati = CTabella1.TabellaDati
            End If
        End Set
    End Property

    ''' <summary>
    ''' CloseEditForm and PostEditor run first, so a pending edit reaches TabellaDati before the
    ''' check. Only tabellaaggiuntiva, campogguidta and campoqtata are required. The first row
    ''' missing any of them shows the COMPILEALLDATAFORMOV text and keeps the form open. With no
    ''' rows at all, the loop never runs and the form closes as accepted.
    ''' </summary>
    Private Sub SimpleButton4_Click(sender As Object, e As EventArgs) Handles SimpleButton4.Click
        CTabella1.VistaGriglia.CloseEditForm()
        CTabella1.VistaGriglia.PostEditor()
        Dim MovimentazioniImpostate As Boolean = False
        For Each DrMov As DataRow In CTabella1.TabellaDati.Rows
            ' The flag is set to True again for each row, so a failure reflects only the row being
            ' checked.
            MovimentazioniImpostate = True
            If DrMov("tabellaaggiuntiva") = "" Then MovimentazioniImpostate = False
            If DrMov("campogguidta") = "" Then MovimentazioniImpostate = False
            If DrMov("campoqtata") = "" Then MovimentazioniImpostate = False
            If Not MovimentazioniImpostate Then
                FM.VisualizzaErrore(NT.TR("COMPILEALLDATAFORMOV"))
                Exit Sub
            End If
        Next
        MovimentazioniCorrette = True
        Close()
    End Sub

    ''' <summary>
    ''' Rows reported by RigaAggiunta start with the NOTHINGB label, the first item of the
    ''' movimentazione combo, so a new row does not begin with that cell empty.
    ''' </summary>
    Private Sub CTabella1_RigaAggiunta(Tabella As CTabella, Riga As DataRow) Handles CTabella1.RigaAggiunta
        Riga("movimentazione") = NT.TR("NOTHINGB")
    End Sub
End Class
