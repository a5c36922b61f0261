Partial Class FCampo
    Inherits DevExpress.XtraEditors.XtraForm

    'NOTA: la procedura che segue è obbligatoria per Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla mediante l'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FCampo))
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.VGridControl1 = New DevExpress.XtraVerticalGrid.VGridControl()
        Me.RepositoryItemComboBox1 = New DevExpress.XtraEditors.Repository.RepositoryItemComboBox()
        Me.RepositoryItemComboBox2 = New DevExpress.XtraEditors.Repository.RepositoryItemComboBox()
        Me.RepositoryItemComboBox3 = New DevExpress.XtraEditors.Repository.RepositoryItemComboBox()
        Me.RepositoryItemComboBox4 = New DevExpress.XtraEditors.Repository.RepositoryItemComboBox()
        Me.RepositoryItemColorPickEdit1 = New DevExpress.XtraEditors.Repository.RepositoryItemColorPickEdit()
        Me.RepositoryItemCheckEdit1 = New DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit()
        Me.RepositoryItemTextEdit1 = New DevExpress.XtraEditors.Repository.RepositoryItemTextEdit()
        Me.RepositoryItemSpinEdit1 = New DevExpress.XtraEditors.Repository.RepositoryItemSpinEdit()
        Me.RepositoryItemComboBox5 = New DevExpress.XtraEditors.Repository.RepositoryItemComboBox()
        Me.category = New DevExpress.XtraVerticalGrid.Rows.CategoryRow()
        Me.row = New DevExpress.XtraVerticalGrid.Rows.EditorRow()
        Me.row1 = New DevExpress.XtraVerticalGrid.Rows.EditorRow()
        Me.row3 = New DevExpress.XtraVerticalGrid.Rows.EditorRow()
        Me.row4 = New DevExpress.XtraVerticalGrid.Rows.EditorRow()
        Me.row2 = New DevExpress.XtraVerticalGrid.Rows.EditorRow()
        Me.category2 = New DevExpress.XtraVerticalGrid.Rows.CategoryRow()
        Me.row15 = New DevExpress.XtraVerticalGrid.Rows.EditorRow()
        Me.row16 = New DevExpress.XtraVerticalGrid.Rows.EditorRow()
        Me.row9 = New DevExpress.XtraVerticalGrid.Rows.EditorRow()
        Me.row10 = New DevExpress.XtraVerticalGrid.Rows.EditorRow()
        Me.row14 = New DevExpress.XtraVerticalGrid.Rows.EditorRow()
        Me.row5 = New DevExpress.XtraVerticalGrid.Rows.EditorRow()
        Me.row19 = New DevExpress.XtraVerticalGrid.Rows.EditorRow()
        Me.row6 = New DevExpress.XtraVerticalGrid.Rows.EditorRow()
        Me.row7 = New DevExpress.XtraVerticalGrid.Rows.EditorRow()
        Me.row8 = New DevExpress.XtraVerticalGrid.Rows.EditorRow()
        Me.row18 = New DevExpress.XtraVerticalGrid.Rows.EditorRow()
        Me.row20 = New DevExpress.XtraVerticalGrid.Rows.EditorRow()
        Me.VGridControl2 = New DevExpress.XtraVerticalGrid.VGridControl()
        Me.RepositoryItemCheckedComboBoxEdit1 = New DevExpress.XtraEditors.Repository.RepositoryItemCheckedComboBoxEdit()
        Me.RepositoryItemCheckEdit2 = New DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit()
        Me.category3 = New DevExpress.XtraVerticalGrid.Rows.CategoryRow()
        Me.row11 = New DevExpress.XtraVerticalGrid.Rows.EditorRow()
        Me.row12 = New DevExpress.XtraVerticalGrid.Rows.EditorRow()
        Me.row13 = New DevExpress.XtraVerticalGrid.Rows.EditorRow()
        Me.row17 = New DevExpress.XtraVerticalGrid.Rows.EditorRow()
        Me.category1 = New DevExpress.XtraVerticalGrid.Rows.CategoryRow()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.SimpleButton1 = New DevExpress.XtraEditors.SimpleButton()
        Me.SimpleButton4 = New DevExpress.XtraEditors.SimpleButton()
        Me.TableLayoutPanel3 = New System.Windows.Forms.TableLayoutPanel()
        Me.SimpleButton2 = New DevExpress.XtraEditors.SimpleButton()
        Me.TableLayoutPanel1.SuspendLayout()
        CType(Me.VGridControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemComboBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemComboBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemComboBox3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemComboBox4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemColorPickEdit1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemCheckEdit1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemTextEdit1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemSpinEdit1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemComboBox5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.VGridControl2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemCheckedComboBoxEdit1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemCheckEdit2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.TableLayoutPanel3.SuspendLayout()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.BackColor = System.Drawing.Color.White
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.VGridControl1, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.VGridControl2, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.TableLayoutPanel2, 1, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.TableLayoutPanel3, 0, 1)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 2
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 54.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(733, 577)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'VGridControl1
        '
        Me.VGridControl1.Appearance.BandBorder.Font = New System.Drawing.Font("Calibri", 10.0!)
        Me.VGridControl1.Appearance.BandBorder.Options.UseFont = True
        Me.VGridControl1.Appearance.Category.Font = New System.Drawing.Font("Calibri", 10.0!)
        Me.VGridControl1.Appearance.Category.Options.UseFont = True
        Me.VGridControl1.Appearance.CategoryExpandButton.Font = New System.Drawing.Font("Calibri", 10.0!)
        Me.VGridControl1.Appearance.CategoryExpandButton.Options.UseFont = True
        Me.VGridControl1.Appearance.DisabledRecordValue.Font = New System.Drawing.Font("Calibri", 10.0!)
        Me.VGridControl1.Appearance.DisabledRecordValue.Options.UseFont = True
        Me.VGridControl1.Appearance.DisabledRow.Font = New System.Drawing.Font("Calibri", 10.0!)
        Me.VGridControl1.Appearance.DisabledRow.Options.UseFont = True
        Me.VGridControl1.Appearance.Empty.Font = New System.Drawing.Font("Calibri", 10.0!)
        Me.VGridControl1.Appearance.Empty.Options.UseFont = True
        Me.VGridControl1.Appearance.ExpandButton.Font = New System.Drawing.Font("Calibri", 10.0!)
        Me.VGridControl1.Appearance.ExpandButton.Options.UseFont = True
        Me.VGridControl1.Appearance.FixedLine.Font = New System.Drawing.Font("Calibri", 10.0!)
        Me.VGridControl1.Appearance.FixedLine.Options.UseFont = True
        Me.VGridControl1.Appearance.FocusedCell.Font = New System.Drawing.Font("Calibri", 10.0!)
        Me.VGridControl1.Appearance.FocusedCell.Options.UseFont = True
        Me.VGridControl1.Appearance.FocusedRecord.Font = New System.Drawing.Font("Calibri", 10.0!)
        Me.VGridControl1.Appearance.FocusedRecord.Options.UseFont = True
        Me.VGridControl1.Appearance.FocusedRow.Font = New System.Drawing.Font("Calibri", 10.0!)
        Me.VGridControl1.Appearance.FocusedRow.Options.UseFont = True
        Me.VGridControl1.Appearance.HideSelectionRow.Font = New System.Drawing.Font("Calibri", 10.0!)
        Me.VGridControl1.Appearance.HideSelectionRow.Options.UseFont = True
        Me.VGridControl1.Appearance.HorzLine.Font = New System.Drawing.Font("Calibri", 10.0!)
        Me.VGridControl1.Appearance.HorzLine.Options.UseFont = True
        Me.VGridControl1.Appearance.ModifiedRecordValue.Font = New System.Drawing.Font("Calibri", 10.0!)
        Me.VGridControl1.Appearance.ModifiedRecordValue.Options.UseFont = True
        Me.VGridControl1.Appearance.ModifiedRow.Font = New System.Drawing.Font("Calibri", 10.0!)
        Me.VGridControl1.Appearance.ModifiedRow.Options.UseFont = True
        Me.VGridControl1.Appearance.PressedRow.Font = New System.Drawing.Font("Calibri", 10.0!)
        Me.VGridControl1.Appearance.PressedRow.Options.UseFont = True
        Me.VGridControl1.Appearance.ReadOnlyRecordValue.Font = New System.Drawing.Font("Calibri", 10.0!)
        Me.VGridControl1.Appearance.ReadOnlyRecordValue.Options.UseFont = True
        Me.VGridControl1.Appearance.ReadOnlyRow.Font = New System.Drawing.Font("Calibri", 10.0!)
        Me.VGridControl1.Appearance.ReadOnlyRow.Options.UseFont = True
        Me.VGridControl1.Appearance.RecordValue.Font = New System.Drawing.Font("Calibri", 10.0!)
        Me.VGridControl1.Appearance.RecordValue.Options.UseFont = True
        Me.VGridControl1.Appearance.RowHeaderPanel.Font = New System.Drawing.Font("Calibri", 10.0!)
        Me.VGridControl1.Appearance.RowHeaderPanel.Options.UseFont = True
        Me.VGridControl1.Appearance.VertLine.Font = New System.Drawing.Font("Calibri", 10.0!)
        Me.VGridControl1.Appearance.VertLine.Options.UseFont = True
        Me.VGridControl1.Cursor = System.Windows.Forms.Cursors.Default
        Me.VGridControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.VGridControl1.LayoutStyle = DevExpress.XtraVerticalGrid.LayoutViewStyle.SingleRecordView
        Me.VGridControl1.Location = New System.Drawing.Point(15, 15)
        Me.VGridControl1.Margin = New System.Windows.Forms.Padding(15, 15, 7, 7)
        Me.VGridControl1.Name = "VGridControl1"
        Me.VGridControl1.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.RepositoryItemComboBox1, Me.RepositoryItemComboBox2, Me.RepositoryItemComboBox3, Me.RepositoryItemComboBox4, Me.RepositoryItemColorPickEdit1, Me.RepositoryItemCheckEdit1, Me.RepositoryItemTextEdit1, Me.RepositoryItemSpinEdit1, Me.RepositoryItemComboBox5})
        Me.VGridControl1.Rows.AddRange(New DevExpress.XtraVerticalGrid.Rows.BaseRow() {Me.category, Me.row, Me.row1, Me.row3, Me.row4, Me.row2, Me.category2, Me.row15, Me.row16, Me.row9, Me.row10, Me.row14, Me.row5, Me.row19, Me.row6, Me.row7, Me.row8, Me.row18, Me.row20})
        Me.VGridControl1.Size = New System.Drawing.Size(344, 501)
        Me.VGridControl1.TabIndex = 7
        '
        'RepositoryItemComboBox1
        '
        Me.RepositoryItemComboBox1.AutoHeight = False
        Me.RepositoryItemComboBox1.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.RepositoryItemComboBox1.Name = "RepositoryItemComboBox1"
        Me.RepositoryItemComboBox1.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.HideTextEditor
        '
        'RepositoryItemComboBox2
        '
        Me.RepositoryItemComboBox2.AutoHeight = False
        Me.RepositoryItemComboBox2.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.RepositoryItemComboBox2.Name = "RepositoryItemComboBox2"
        Me.RepositoryItemComboBox2.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.HideTextEditor
        '
        'RepositoryItemComboBox3
        '
        Me.RepositoryItemComboBox3.AutoHeight = False
        Me.RepositoryItemComboBox3.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.RepositoryItemComboBox3.Name = "RepositoryItemComboBox3"
        Me.RepositoryItemComboBox3.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.HideTextEditor
        '
        'RepositoryItemComboBox4
        '
        Me.RepositoryItemComboBox4.AutoHeight = False
        Me.RepositoryItemComboBox4.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.RepositoryItemComboBox4.Name = "RepositoryItemComboBox4"
        Me.RepositoryItemComboBox4.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.HideTextEditor
        '
        'RepositoryItemColorPickEdit1
        '
        Me.RepositoryItemColorPickEdit1.AutoHeight = False
        Me.RepositoryItemColorPickEdit1.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.RepositoryItemColorPickEdit1.Name = "RepositoryItemColorPickEdit1"
        '
        'RepositoryItemCheckEdit1
        '
        Me.RepositoryItemCheckEdit1.AutoHeight = False
        Me.RepositoryItemCheckEdit1.Name = "RepositoryItemCheckEdit1"
        Me.RepositoryItemCheckEdit1.NullStyle = DevExpress.XtraEditors.Controls.StyleIndeterminate.Grayed
        '
        'RepositoryItemTextEdit1
        '
        Me.RepositoryItemTextEdit1.AutoHeight = False
        Me.RepositoryItemTextEdit1.Name = "RepositoryItemTextEdit1"
        '
        'RepositoryItemSpinEdit1
        '
        Me.RepositoryItemSpinEdit1.AutoHeight = False
        Me.RepositoryItemSpinEdit1.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.RepositoryItemSpinEdit1.IsFloatValue = False
        Me.RepositoryItemSpinEdit1.Mask.EditMask = "N00"
        Me.RepositoryItemSpinEdit1.Name = "RepositoryItemSpinEdit1"
        '
        'RepositoryItemComboBox5
        '
        Me.RepositoryItemComboBox5.AutoHeight = False
        Me.RepositoryItemComboBox5.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.RepositoryItemComboBox5.Name = "RepositoryItemComboBox5"
        Me.RepositoryItemComboBox5.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.HideTextEditor
        '
        'category
        '
        Me.category.Height = 25
        Me.category.Name = "category"
        Me.category.Properties.Caption = "Dati Campo"
        '
        'row
        '
        Me.row.Height = 25
        Me.row.Name = "row"
        Me.row.Properties.Caption = "Nome Tabella"
        Me.row.Properties.RowEdit = Me.RepositoryItemComboBox1
        '
        'row1
        '
        Me.row1.Height = 25
        Me.row1.Name = "row1"
        Me.row1.Properties.Caption = "Tipo Campo"
        Me.row1.Properties.RowEdit = Me.RepositoryItemComboBox2
        '
        'row3
        '
        Me.row3.Height = 25
        Me.row3.Name = "row3"
        Me.row3.Properties.Caption = "Etichetta Campo"
        Me.row3.Properties.RowEdit = Me.RepositoryItemTextEdit1
        '
        'row4
        '
        Me.row4.Height = 25
        Me.row4.Name = "row4"
        Me.row4.Properties.Caption = "Etichetta Colonna"
        '
        'row2
        '
        Me.row2.Height = 25
        Me.row2.Name = "row2"
        Me.row2.Properties.Caption = "Nome Campo"
        Me.row2.Properties.ReadOnly = False
        '
        'category2
        '
        Me.category2.Height = 25
        Me.category2.Name = "category2"
        Me.category2.Properties.Caption = "Stile"
        '
        'row15
        '
        Me.row15.Height = 25
        Me.row15.Name = "row15"
        Me.row15.Properties.Caption = "Obbligatorio"
        Me.row15.Properties.RowEdit = Me.RepositoryItemCheckEdit1
        '
        'row16
        '
        Me.row16.Height = 25
        Me.row16.Name = "row16"
        Me.row16.Properties.Caption = "di base per D-One"
        Me.row16.Properties.RowEdit = Me.RepositoryItemCheckEdit1
        '
        'row9
        '
        Me.row9.Height = 25
        Me.row9.Name = "row9"
        Me.row9.Properties.Caption = "Colore testo colonna"
        Me.row9.Properties.RowEdit = Me.RepositoryItemColorPickEdit1
        '
        'row10
        '
        Me.row10.Height = 25
        Me.row10.Name = "row10"
        Me.row10.Properties.Caption = "Colore sfondo colonna"
        Me.row10.Properties.RowEdit = Me.RepositoryItemColorPickEdit1
        '
        'row14
        '
        Me.row14.Height = 25
        Me.row14.Name = "row14"
        Me.row14.Properties.Caption = "Visualizza Colonna"
        Me.row14.Properties.RowEdit = Me.RepositoryItemCheckEdit1
        '
        'row5
        '
        Me.row5.Height = 25
        Me.row5.Name = "row5"
        Me.row5.Properties.Caption = "Larghezza"
        Me.row5.Properties.RowEdit = Me.RepositoryItemComboBox3
        '
        'row19
        '
        Me.row19.Height = 25
        Me.row19.Name = "row19"
        Me.row19.Properties.Caption = "Altezza"
        Me.row19.Properties.RowEdit = Me.RepositoryItemSpinEdit1
        '
        'row6
        '
        Me.row6.Height = 25
        Me.row6.Name = "row6"
        Me.row6.Properties.Caption = "Stile carattere"
        Me.row6.Properties.RowEdit = Me.RepositoryItemComboBox4
        '
        'row7
        '
        Me.row7.Height = 25
        Me.row7.Name = "row7"
        Me.row7.Properties.Caption = "Colore testo dettaglio"
        Me.row7.Properties.RowEdit = Me.RepositoryItemColorPickEdit1
        '
        'row8
        '
        Me.row8.Height = 25
        Me.row8.Name = "row8"
        Me.row8.Properties.Caption = "Colore sfondo dettaglio"
        Me.row8.Properties.RowEdit = Me.RepositoryItemColorPickEdit1
        '
        'row18
        '
        Me.row18.Height = 25
        Me.row18.Name = "row18"
        Me.row18.Properties.Caption = "Colore etichetta dettaglio"
        Me.row18.Properties.RowEdit = Me.RepositoryItemColorPickEdit1
        '
        'row20
        '
        Me.row20.Height = 25
        Me.row20.Name = "row20"
        Me.row20.Properties.Caption = "Elaborazione con AI"
        Me.row20.Properties.RowEdit = Me.RepositoryItemComboBox5
        '
        'VGridControl2
        '
        Me.VGridControl2.Appearance.BandBorder.Font = New System.Drawing.Font("Calibri", 10.0!)
        Me.VGridControl2.Appearance.BandBorder.Options.UseFont = True
        Me.VGridControl2.Appearance.Category.Font = New System.Drawing.Font("Calibri", 10.0!)
        Me.VGridControl2.Appearance.Category.Options.UseFont = True
        Me.VGridControl2.Appearance.CategoryExpandButton.Font = New System.Drawing.Font("Calibri", 10.0!)
        Me.VGridControl2.Appearance.CategoryExpandButton.Options.UseFont = True
        Me.VGridControl2.Appearance.DisabledRecordValue.Font = New System.Drawing.Font("Calibri", 10.0!)
        Me.VGridControl2.Appearance.DisabledRecordValue.Options.UseFont = True
        Me.VGridControl2.Appearance.DisabledRow.Font = New System.Drawing.Font("Calibri", 10.0!)
        Me.VGridControl2.Appearance.DisabledRow.Options.UseFont = True
        Me.VGridControl2.Appearance.Empty.Font = New System.Drawing.Font("Calibri", 10.0!)
        Me.VGridControl2.Appearance.Empty.Options.UseFont = True
        Me.VGridControl2.Appearance.ExpandButton.Font = New System.Drawing.Font("Calibri", 10.0!)
        Me.VGridControl2.Appearance.ExpandButton.Options.UseFont = True
        Me.VGridControl2.Appearance.FixedLine.Font = New System.Drawing.Font("Calibri", 10.0!)
        Me.VGridControl2.Appearance.FixedLine.Options.UseFont = True
        Me.VGridControl2.Appearance.FocusedCell.Font = New System.Drawing.Font("Calibri", 10.0!)
        Me.VGridControl2.Appearance.FocusedCell.Options.UseFont = True
        Me.VGridControl2.Appearance.FocusedRecord.Font = New System.Drawing.Font("Calibri", 10.0!)
        Me.VGridControl2.Appearance.FocusedRecord.Options.UseFont = True
        Me.VGridControl2.Appearance.FocusedRow.Font = New System.Drawing.Font("Calibri", 10.0!)
        Me.VGridControl2.Appearance.FocusedRow.Options.UseFont = True
        Me.VGridControl2.Appearance.HideSelectionRow.Font = New System.Drawing.Font("Calibri", 10.0!)
        Me.VGridControl2.Appearance.HideSelectionRow.Options.UseFont = True
        Me.VGridControl2.Appearance.HorzLine.Font = New System.Drawing.Font("Calibri", 10.0!)
        Me.VGridControl2.Appearance.HorzLine.Options.UseFont = True
        Me.VGridControl2.Appearance.ModifiedRecordValue.Font = New System.Drawing.Font("Calibri", 10.0!)
        Me.VGridControl2.Appearance.ModifiedRecordValue.Options.UseFont = True
        Me.VGridControl2.Appearance.ModifiedRow.Font = New System.Drawing.Font("Calibri", 10.0!)
        Me.VGridControl2.Appearance.ModifiedRow.Options.UseFont = True
        Me.VGridControl2.Appearance.PressedRow.Font = New System.Drawing.Font("Calibri", 10.0!)
        Me.VGridControl2.Appearance.PressedRow.Options.UseFont = True
        Me.VGridControl2.Appearance.ReadOnlyRecordValue.Font = New System.Drawing.Font("Calibri", 10.0!)
        Me.VGridControl2.Appearance.ReadOnlyRecordValue.Options.UseFont = True
        Me.VGridControl2.Appearance.ReadOnlyRow.Font = New System.Drawing.Font("Calibri", 10.0!)
        Me.VGridControl2.Appearance.ReadOnlyRow.Options.UseFont = True
        Me.VGridControl2.Appearance.RecordValue.Font = New System.Drawing.Font("Calibri", 10.0!)
        Me.VGridControl2.Appearance.RecordValue.Options.UseFont = True
        Me.VGridControl2.Appearance.RowHeaderPanel.Font = New System.Drawing.Font("Calibri", 10.0!)
        Me.VGridControl2.Appearance.RowHeaderPanel.Options.UseFont = True
        Me.VGridControl2.Appearance.VertLine.Font = New System.Drawing.Font("Calibri", 10.0!)
        Me.VGridControl2.Appearance.VertLine.Options.UseFont = True
        Me.VGridControl2.Cursor = System.Windows.Forms.Cursors.Default
        Me.VGridControl2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.VGridControl2.LayoutStyle = DevExpress.XtraVerticalGrid.LayoutViewStyle.SingleRecordView
        Me.VGridControl2.Location = New System.Drawing.Point(373, 15)
        Me.VGridControl2.Margin = New System.Windows.Forms.Padding(7, 15, 15, 7)
        Me.VGridControl2.Name = "VGridControl2"
        Me.VGridControl2.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.RepositoryItemCheckedComboBoxEdit1, Me.RepositoryItemCheckEdit2})
        Me.VGridControl2.Rows.AddRange(New DevExpress.XtraVerticalGrid.Rows.BaseRow() {Me.category3, Me.row11, Me.row12, Me.row13, Me.row17, Me.category1})
        Me.VGridControl2.Size = New System.Drawing.Size(345, 501)
        Me.VGridControl2.TabIndex = 8
        '
        'RepositoryItemCheckedComboBoxEdit1
        '
        Me.RepositoryItemCheckedComboBoxEdit1.AutoHeight = False
        Me.RepositoryItemCheckedComboBoxEdit1.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.RepositoryItemCheckedComboBoxEdit1.Name = "RepositoryItemCheckedComboBoxEdit1"
        '
        'RepositoryItemCheckEdit2
        '
        Me.RepositoryItemCheckEdit2.AutoHeight = False
        Me.RepositoryItemCheckEdit2.Name = "RepositoryItemCheckEdit2"
        Me.RepositoryItemCheckEdit2.NullStyle = DevExpress.XtraEditors.Controls.StyleIndeterminate.Grayed
        '
        'category3
        '
        Me.category3.Height = 25
        Me.category3.Name = "category3"
        Me.category3.Properties.Caption = "Permessi"
        Me.category3.Visible = False
        '
        'row11
        '
        Me.row11.Height = 25
        Me.row11.Name = "row11"
        Me.row11.Properties.Caption = "Visualizzabile"
        Me.row11.Properties.RowEdit = Me.RepositoryItemCheckedComboBoxEdit1
        Me.row11.Visible = False
        '
        'row12
        '
        Me.row12.Height = 25
        Me.row12.Name = "row12"
        Me.row12.Properties.Caption = "Editabile"
        Me.row12.Properties.RowEdit = Me.RepositoryItemCheckedComboBoxEdit1
        Me.row12.Visible = False
        '
        'row13
        '
        Me.row13.Height = 25
        Me.row13.Name = "row13"
        Me.row13.Properties.Caption = "Eliminabile"
        Me.row13.Properties.RowEdit = Me.RepositoryItemCheckedComboBoxEdit1
        Me.row13.Visible = False
        '
        'row17
        '
        Me.row17.Height = 25
        Me.row17.Name = "row17"
        Me.row17.Properties.Caption = "Eliminato"
        Me.row17.Properties.RowEdit = Me.RepositoryItemCheckEdit2
        Me.row17.Visible = False
        '
        'category1
        '
        Me.category1.Height = 25
        Me.category1.Name = "category1"
        Me.category1.Properties.Caption = "Parametri"
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.ColumnCount = 2
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel2.Controls.Add(Me.SimpleButton1, 0, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.SimpleButton4, 1, 0)
        Me.TableLayoutPanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(366, 523)
        Me.TableLayoutPanel2.Margin = New System.Windows.Forms.Padding(0)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 1
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(367, 54)
        Me.TableLayoutPanel2.TabIndex = 9
        '
        'SimpleButton1
        '
        Me.SimpleButton1.AllowFocus = False
        Me.SimpleButton1.Appearance.BackColor = System.Drawing.Color.IndianRed
        Me.SimpleButton1.Appearance.Font = New System.Drawing.Font("Calibri", 12.0!)
        Me.SimpleButton1.Appearance.ForeColor = System.Drawing.Color.White
        Me.SimpleButton1.Appearance.Options.UseBackColor = True
        Me.SimpleButton1.Appearance.Options.UseFont = True
        Me.SimpleButton1.Appearance.Options.UseForeColor = True
        Me.SimpleButton1.Cursor = System.Windows.Forms.Cursors.Hand
        Me.SimpleButton1.ImageLocation = DevExpress.XtraEditors.ImageLocation.MiddleLeft
        Me.SimpleButton1.Location = New System.Drawing.Point(7, 7)
        Me.SimpleButton1.LookAndFeel.SkinName = "Foggy"
        Me.SimpleButton1.LookAndFeel.Style = DevExpress.LookAndFeel.LookAndFeelStyle.UltraFlat
        Me.SimpleButton1.LookAndFeel.UseDefaultLookAndFeel = False
        Me.SimpleButton1.Margin = New System.Windows.Forms.Padding(7, 7, 7, 15)
        Me.SimpleButton1.Name = "SimpleButton1"
        Me.SimpleButton1.Size = New System.Drawing.Size(169, 32)
        Me.SimpleButton1.TabIndex = 7
        Me.SimpleButton1.Text = "Reset"
        '
        'SimpleButton4
        '
        Me.SimpleButton4.AllowFocus = False
        Me.SimpleButton4.Appearance.BackColor = System.Drawing.Color.SteelBlue
        Me.SimpleButton4.Appearance.Font = New System.Drawing.Font("Calibri", 12.0!)
        Me.SimpleButton4.Appearance.ForeColor = System.Drawing.Color.White
        Me.SimpleButton4.Appearance.Options.UseBackColor = True
        Me.SimpleButton4.Appearance.Options.UseFont = True
        Me.SimpleButton4.Appearance.Options.UseForeColor = True
        Me.SimpleButton4.Cursor = System.Windows.Forms.Cursors.Hand
        Me.SimpleButton4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SimpleButton4.ImageLocation = DevExpress.XtraEditors.ImageLocation.MiddleLeft
        Me.SimpleButton4.Location = New System.Drawing.Point(190, 7)
        Me.SimpleButton4.LookAndFeel.SkinName = "Foggy"
        Me.SimpleButton4.LookAndFeel.Style = DevExpress.LookAndFeel.LookAndFeelStyle.UltraFlat
        Me.SimpleButton4.LookAndFeel.UseDefaultLookAndFeel = False
        Me.SimpleButton4.Margin = New System.Windows.Forms.Padding(7, 7, 15, 15)
        Me.SimpleButton4.Name = "SimpleButton4"
        Me.SimpleButton4.Size = New System.Drawing.Size(162, 32)
        Me.SimpleButton4.TabIndex = 6
        Me.SimpleButton4.Text = "OK"
        '
        'TableLayoutPanel3
        '
        Me.TableLayoutPanel3.ColumnCount = 2
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel3.Controls.Add(Me.SimpleButton2, 1, 0)
        Me.TableLayoutPanel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel3.Location = New System.Drawing.Point(0, 523)
        Me.TableLayoutPanel3.Margin = New System.Windows.Forms.Padding(0)
        Me.TableLayoutPanel3.Name = "TableLayoutPanel3"
        Me.TableLayoutPanel3.RowCount = 1
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel3.Size = New System.Drawing.Size(366, 54)
        Me.TableLayoutPanel3.TabIndex = 10
        '
        'SimpleButton2
        '
        Me.SimpleButton2.AllowFocus = False
        Me.SimpleButton2.Appearance.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer))
        Me.SimpleButton2.Appearance.Font = New System.Drawing.Font("Calibri", 12.0!)
        Me.SimpleButton2.Appearance.ForeColor = System.Drawing.Color.White
        Me.SimpleButton2.Appearance.Options.UseBackColor = True
        Me.SimpleButton2.Appearance.Options.UseFont = True
        Me.SimpleButton2.Appearance.Options.UseForeColor = True
        Me.SimpleButton2.Cursor = System.Windows.Forms.Cursors.Hand
        Me.SimpleButton2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SimpleButton2.ImageLocation = DevExpress.XtraEditors.ImageLocation.MiddleLeft
        Me.SimpleButton2.Location = New System.Drawing.Point(190, 7)
        Me.SimpleButton2.LookAndFeel.SkinName = "Foggy"
        Me.SimpleButton2.LookAndFeel.Style = DevExpress.LookAndFeel.LookAndFeelStyle.UltraFlat
        Me.SimpleButton2.LookAndFeel.UseDefaultLookAndFeel = False
        Me.SimpleButton2.Margin = New System.Windows.Forms.Padding(7, 7, 7, 15)
        Me.SimpleButton2.Name = "SimpleButton2"
        Me.SimpleButton2.Size = New System.Drawing.Size(169, 32)
        Me.SimpleButton2.TabIndex = 7
        Me.SimpleButton2.Text = "OK"
        '
        'FCampo
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(733, 577)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.LookAndFeel.SkinName = "Foggy"
        Me.LookAndFeel.UseDefaultLookAndFeel = False
        Me.Name = "FCampo"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "FCampo"
        Me.TableLayoutPanel1.ResumeLayout(False)
        CType(Me.VGridControl1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemComboBox1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemComboBox2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemComboBox3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemComboBox4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemColorPickEdit1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemCheckEdit1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemTextEdit1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemSpinEdit1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemComboBox5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.VGridControl2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemCheckedComboBoxEdit1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemCheckEdit2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.TableLayoutPanel3.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
