<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CEditorEtichetta
    Inherits System.Windows.Forms.UserControl

    'UserControl esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla nell'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.XtraTabControl1 = New DevExpress.XtraTab.XtraTabControl()
        Me.XtraTabPage1 = New DevExpress.XtraTab.XtraTabPage()
        Me.Testo = New TXTextControl.TextControl()
        Me.StatusBar1 = New TXTextControl.StatusBar()
        Me.RulerBar1 = New TXTextControl.RulerBar()
        Me.ButtonBar1 = New TXTextControl.ButtonBar()
        Me.XtraTabPage2 = New DevExpress.XtraTab.XtraTabPage()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.VGridControl2 = New DevExpress.XtraVerticalGrid.VGridControl()
        Me.RepositoryItemComboBox1 = New DevExpress.XtraEditors.Repository.RepositoryItemComboBox()
        Me.RepositoryItemSpinEdit1 = New DevExpress.XtraEditors.Repository.RepositoryItemSpinEdit()
        Me.RepositoryItemCheckEdit1 = New DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit()
        Me.RepositoryItemTextEdit1 = New DevExpress.XtraEditors.Repository.RepositoryItemTextEdit()
        Me.RepositoryItemCheckedComboBoxEdit1 = New DevExpress.XtraEditors.Repository.RepositoryItemCheckedComboBoxEdit()
        Me.RepositoryItemCalcEdit1 = New DevExpress.XtraEditors.Repository.RepositoryItemCalcEdit()
        Me.category1 = New DevExpress.XtraVerticalGrid.Rows.CategoryRow()
        Me.row8 = New DevExpress.XtraVerticalGrid.Rows.EditorRow()
        Me.row9 = New DevExpress.XtraVerticalGrid.Rows.EditorRow()
        Me.category2 = New DevExpress.XtraVerticalGrid.Rows.CategoryRow()
        Me.row10 = New DevExpress.XtraVerticalGrid.Rows.EditorRow()
        Me.row11 = New DevExpress.XtraVerticalGrid.Rows.EditorRow()
        Me.row12 = New DevExpress.XtraVerticalGrid.Rows.EditorRow()
        Me.row13 = New DevExpress.XtraVerticalGrid.Rows.EditorRow()
        Me.row14 = New DevExpress.XtraVerticalGrid.Rows.EditorRow()
        Me.row15 = New DevExpress.XtraVerticalGrid.Rows.EditorRow()
        Me.row16 = New DevExpress.XtraVerticalGrid.Rows.EditorRow()
        Me.category = New DevExpress.XtraVerticalGrid.Rows.CategoryRow()
        Me.row = New DevExpress.XtraVerticalGrid.Rows.EditorRow()
        Me.row5 = New DevExpress.XtraVerticalGrid.Rows.EditorRow()
        Me.row6 = New DevExpress.XtraVerticalGrid.Rows.EditorRow()
        Me.row7 = New DevExpress.XtraVerticalGrid.Rows.EditorRow()
        Me.row1 = New DevExpress.XtraVerticalGrid.Rows.EditorRow()
        Me.row2 = New DevExpress.XtraVerticalGrid.Rows.EditorRow()
        Me.row3 = New DevExpress.XtraVerticalGrid.Rows.EditorRow()
        Me.row4 = New DevExpress.XtraVerticalGrid.Rows.EditorRow()
        Me.CSelettoreCampo1 = New CSelettoreCampo()
        Me.TableLayoutPanel1.SuspendLayout()
        CType(Me.XtraTabControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.XtraTabControl1.SuspendLayout()
        Me.XtraTabPage1.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        CType(Me.VGridControl2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemComboBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemSpinEdit1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemCheckEdit1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemTextEdit1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemCheckedComboBoxEdit1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemCalcEdit1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 365.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.XtraTabControl1, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.TableLayoutPanel2, 1, 0)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Margin = New System.Windows.Forms.Padding(0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(1084, 625)
        Me.TableLayoutPanel1.TabIndex = 1
        '
        'XtraTabControl1
        '
        Me.XtraTabControl1.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.XtraTabControl1.BorderStylePage = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.XtraTabControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.XtraTabControl1.Location = New System.Drawing.Point(0, 0)
        Me.XtraTabControl1.LookAndFeel.Style = DevExpress.LookAndFeel.LookAndFeelStyle.UltraFlat
        Me.XtraTabControl1.LookAndFeel.UseDefaultLookAndFeel = False
        Me.XtraTabControl1.Margin = New System.Windows.Forms.Padding(0)
        Me.XtraTabControl1.Name = "XtraTabControl1"
        Me.XtraTabControl1.SelectedTabPage = Me.XtraTabPage1
        Me.XtraTabControl1.Size = New System.Drawing.Size(719, 625)
        Me.XtraTabControl1.TabIndex = 0
        Me.XtraTabControl1.TabPages.AddRange(New DevExpress.XtraTab.XtraTabPage() {Me.XtraTabPage1, Me.XtraTabPage2})
        '
        'XtraTabPage1
        '
        Me.XtraTabPage1.Controls.Add(Me.Testo)
        Me.XtraTabPage1.Controls.Add(Me.StatusBar1)
        Me.XtraTabPage1.Controls.Add(Me.RulerBar1)
        Me.XtraTabPage1.Controls.Add(Me.ButtonBar1)
        Me.XtraTabPage1.Name = "XtraTabPage1"
        Me.XtraTabPage1.Size = New System.Drawing.Size(719, 603)
        Me.XtraTabPage1.Text = "XtraTabPage1"
        '
        'Testo
        '
        Me.Testo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Testo.Font = New System.Drawing.Font("Arial", 10.0!)
        Me.Testo.Location = New System.Drawing.Point(0, 53)
        Me.Testo.Name = "Testo"
        Me.Testo.Size = New System.Drawing.Size(719, 528)
        Me.Testo.TabIndex = 2
        '
        'StatusBar1
        '
        Me.StatusBar1.BackColor = System.Drawing.SystemColors.Control
        Me.StatusBar1.DisplayColors.BackColorBottom = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.StatusBar1.DisplayColors.BackColorMiddle = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.StatusBar1.DisplayColors.BackColorTop = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.StatusBar1.DisplayColors.SeparatorColorLight = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.StatusBar1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.StatusBar1.Location = New System.Drawing.Point(0, 581)
        Me.StatusBar1.Margin = New System.Windows.Forms.Padding(0)
        Me.StatusBar1.Name = "StatusBar1"
        Me.StatusBar1.Size = New System.Drawing.Size(719, 22)
        Me.StatusBar1.TabIndex = 6
        '
        'RulerBar1
        '
        Me.RulerBar1.Dock = System.Windows.Forms.DockStyle.Top
        Me.RulerBar1.Location = New System.Drawing.Point(0, 28)
        Me.RulerBar1.Name = "RulerBar1"
        Me.RulerBar1.Size = New System.Drawing.Size(719, 25)
        Me.RulerBar1.TabIndex = 5
        Me.RulerBar1.Text = "RulerBar1"
        '
        'ButtonBar1
        '
        Me.ButtonBar1.BackColor = System.Drawing.SystemColors.Control
        Me.ButtonBar1.DisplayColors.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.ButtonBar1.DisplayColors.ButtonBackColorBottom = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.ButtonBar1.DisplayColors.ButtonBackColorMiddle = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.ButtonBar1.DisplayColors.ButtonBackColorTop = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.ButtonBar1.DisplayColors.GradientBackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.ButtonBar1.Dock = System.Windows.Forms.DockStyle.Top
        Me.ButtonBar1.Location = New System.Drawing.Point(0, 0)
        Me.ButtonBar1.Margin = New System.Windows.Forms.Padding(0)
        Me.ButtonBar1.Name = "ButtonBar1"
        Me.ButtonBar1.Size = New System.Drawing.Size(719, 28)
        Me.ButtonBar1.TabIndex = 4
        Me.ButtonBar1.Text = "ButtonBar1"
        '
        'XtraTabPage2
        '
        Me.XtraTabPage2.Name = "XtraTabPage2"
        Me.XtraTabPage2.Size = New System.Drawing.Size(719, 603)
        Me.XtraTabPage2.Text = "XtraTabPage2"
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.BackColor = System.Drawing.Color.White
        Me.TableLayoutPanel2.ColumnCount = 1
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel2.Controls.Add(Me.VGridControl2, 0, 1)
        Me.TableLayoutPanel2.Controls.Add(Me.CSelettoreCampo1, 0, 0)
        Me.TableLayoutPanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(719, 0)
        Me.TableLayoutPanel2.Margin = New System.Windows.Forms.Padding(0)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 2
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(365, 625)
        Me.TableLayoutPanel2.TabIndex = 1
        '
        'VGridControl2
        '
        Me.VGridControl2.Cursor = System.Windows.Forms.Cursors.Default
        Me.VGridControl2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.VGridControl2.LayoutStyle = DevExpress.XtraVerticalGrid.LayoutViewStyle.SingleRecordView
        Me.VGridControl2.Location = New System.Drawing.Point(15, 327)
        Me.VGridControl2.LookAndFeel.SkinName = "Foggy"
        Me.VGridControl2.LookAndFeel.UseDefaultLookAndFeel = False
        Me.VGridControl2.Margin = New System.Windows.Forms.Padding(15, 15, 15, 7)
        Me.VGridControl2.Name = "VGridControl2"
        Me.VGridControl2.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.RepositoryItemComboBox1, Me.RepositoryItemSpinEdit1, Me.RepositoryItemCheckEdit1, Me.RepositoryItemTextEdit1, Me.RepositoryItemCheckedComboBoxEdit1, Me.RepositoryItemCalcEdit1})
        Me.VGridControl2.Rows.AddRange(New DevExpress.XtraVerticalGrid.Rows.BaseRow() {Me.category1, Me.row8, Me.row9, Me.category2, Me.row10, Me.row11, Me.row12, Me.row13, Me.row14, Me.row15, Me.row16, Me.category, Me.row, Me.row5, Me.row6, Me.row7, Me.row1, Me.row2, Me.row3, Me.row4})
        Me.VGridControl2.Size = New System.Drawing.Size(335, 291)
        Me.VGridControl2.TabIndex = 10
        '
        'RepositoryItemComboBox1
        '
        Me.RepositoryItemComboBox1.AutoHeight = False
        Me.RepositoryItemComboBox1.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.RepositoryItemComboBox1.Name = "RepositoryItemComboBox1"
        Me.RepositoryItemComboBox1.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.HideTextEditor
        '
        'RepositoryItemSpinEdit1
        '
        Me.RepositoryItemSpinEdit1.AutoHeight = False
        Me.RepositoryItemSpinEdit1.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.RepositoryItemSpinEdit1.Name = "RepositoryItemSpinEdit1"
        '
        'RepositoryItemCheckEdit1
        '
        Me.RepositoryItemCheckEdit1.AutoHeight = False
        Me.RepositoryItemCheckEdit1.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric
        Me.RepositoryItemCheckEdit1.EditFormat.FormatType = DevExpress.Utils.FormatType.Numeric
        Me.RepositoryItemCheckEdit1.Name = "RepositoryItemCheckEdit1"
        Me.RepositoryItemCheckEdit1.NullStyle = DevExpress.XtraEditors.Controls.StyleIndeterminate.Unchecked
        '
        'RepositoryItemTextEdit1
        '
        Me.RepositoryItemTextEdit1.AutoHeight = False
        Me.RepositoryItemTextEdit1.Name = "RepositoryItemTextEdit1"
        '
        'RepositoryItemCheckedComboBoxEdit1
        '
        Me.RepositoryItemCheckedComboBoxEdit1.AutoHeight = False
        Me.RepositoryItemCheckedComboBoxEdit1.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.RepositoryItemCheckedComboBoxEdit1.Name = "RepositoryItemCheckedComboBoxEdit1"
        '
        'RepositoryItemCalcEdit1
        '
        Me.RepositoryItemCalcEdit1.AutoHeight = False
        Me.RepositoryItemCalcEdit1.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.RepositoryItemCalcEdit1.Name = "RepositoryItemCalcEdit1"
        '
        'category1
        '
        Me.category1.Height = 25
        Me.category1.Name = "category1"
        Me.category1.Properties.Caption = "Stampa"
        '
        'row8
        '
        Me.row8.Height = 25
        Me.row8.Name = "row8"
        Me.row8.Properties.Caption = "Titolo"
        Me.row8.Properties.RowEdit = Me.RepositoryItemTextEdit1
        '
        'row9
        '
        Me.row9.Name = "row9"
        Me.row9.Properties.Caption = "Visualizzabile"
        Me.row9.Properties.RowEdit = Me.RepositoryItemCheckedComboBoxEdit1
        '
        'category2
        '
        Me.category2.Height = 25
        Me.category2.Name = "category2"
        Me.category2.Properties.Caption = "Etichetta"
        '
        'row10
        '
        Me.row10.Height = 25
        Me.row10.Name = "row10"
        Me.row10.Properties.Caption = "Larghezza"
        Me.row10.Properties.RowEdit = Me.RepositoryItemCalcEdit1
        '
        'row11
        '
        Me.row11.Height = 25
        Me.row11.Name = "row11"
        Me.row11.Properties.Caption = "Altezza"
        Me.row11.Properties.RowEdit = Me.RepositoryItemCalcEdit1
        '
        'row12
        '
        Me.row12.Name = "row12"
        Me.row12.Properties.Caption = "Margine superiore"
        Me.row12.Properties.RowEdit = Me.RepositoryItemCalcEdit1
        '
        'row13
        '
        Me.row13.Height = 25
        Me.row13.Name = "row13"
        Me.row13.Properties.Caption = "Margine inferiore"
        Me.row13.Properties.RowEdit = Me.RepositoryItemCalcEdit1
        '
        'row14
        '
        Me.row14.Height = 25
        Me.row14.Name = "row14"
        Me.row14.Properties.Caption = "Margine destro"
        Me.row14.Properties.RowEdit = Me.RepositoryItemCalcEdit1
        '
        'row15
        '
        Me.row15.Height = 25
        Me.row15.Name = "row15"
        Me.row15.Properties.Caption = "Margine sinistro"
        Me.row15.Properties.RowEdit = Me.RepositoryItemCalcEdit1
        '
        'row16
        '
        Me.row16.Height = 25
        Me.row16.Name = "row16"
        Me.row16.Properties.Caption = "Bordo"
        Me.row16.Properties.RowEdit = Me.RepositoryItemCheckEdit1
        '
        'category
        '
        Me.category.Height = 25
        Me.category.Name = "category"
        Me.category.Properties.Caption = "Pagina"
        '
        'row
        '
        Me.row.Height = 25
        Me.row.Name = "row"
        Me.row.Properties.Caption = "Formato"
        Me.row.Properties.RowEdit = Me.RepositoryItemComboBox1
        '
        'row5
        '
        Me.row5.Height = 25
        Me.row5.Name = "row5"
        Me.row5.Properties.Caption = "Larghezza"
        Me.row5.Properties.RowEdit = Me.RepositoryItemSpinEdit1
        '
        'row6
        '
        Me.row6.Height = 25
        Me.row6.Name = "row6"
        Me.row6.Properties.Caption = "Altezza"
        Me.row6.Properties.RowEdit = Me.RepositoryItemSpinEdit1
        '
        'row7
        '
        Me.row7.Height = 25
        Me.row7.Name = "row7"
        Me.row7.Properties.Caption = "Orizzontale"
        Me.row7.Properties.RowEdit = Me.RepositoryItemCheckEdit1
        '
        'row1
        '
        Me.row1.Height = 25
        Me.row1.Name = "row1"
        Me.row1.Properties.Caption = "Margine superiore"
        Me.row1.Properties.RowEdit = Me.RepositoryItemSpinEdit1
        '
        'row2
        '
        Me.row2.Height = 25
        Me.row2.Name = "row2"
        Me.row2.Properties.Caption = "Margine inferiore"
        Me.row2.Properties.RowEdit = Me.RepositoryItemSpinEdit1
        '
        'row3
        '
        Me.row3.Height = 25
        Me.row3.Name = "row3"
        Me.row3.Properties.Caption = "Margine destro"
        Me.row3.Properties.RowEdit = Me.RepositoryItemSpinEdit1
        '
        'row4
        '
        Me.row4.Height = 25
        Me.row4.Name = "row4"
        Me.row4.Properties.Caption = "Margine sinistro"
        Me.row4.Properties.RowEdit = Me.RepositoryItemSpinEdit1
        '
        'CSelettoreCampo1
        '
        Me.CSelettoreCampo1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CSelettoreCampo1.Location = New System.Drawing.Point(15, 15)
        Me.CSelettoreCampo1.Margin = New System.Windows.Forms.Padding(15, 15, 15, 0)
        Me.CSelettoreCampo1.Name = "CSelettoreCampo1"
        Me.CSelettoreCampo1.Size = New System.Drawing.Size(335, 297)
        Me.CSelettoreCampo1.TabIndex = 11
        '
        'CEditorEtichetta
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Name = "CEditorEtichetta"
        Me.Size = New System.Drawing.Size(1084, 625)
        Me.TableLayoutPanel1.ResumeLayout(False)
        CType(Me.XtraTabControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.XtraTabControl1.ResumeLayout(False)
        Me.XtraTabPage1.ResumeLayout(False)
        Me.TableLayoutPanel2.ResumeLayout(False)
        CType(Me.VGridControl2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemComboBox1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemSpinEdit1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemCheckEdit1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemTextEdit1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemCheckedComboBoxEdit1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemCalcEdit1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents TableLayoutPanel1 As TableLayoutPanel
    Friend WithEvents XtraTabControl1 As DevExpress.XtraTab.XtraTabControl
    Friend WithEvents XtraTabPage1 As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents Testo As TXTextControl.TextControl
    Friend WithEvents StatusBar1 As TXTextControl.StatusBar
    Friend WithEvents RulerBar1 As TXTextControl.RulerBar
    Friend WithEvents ButtonBar1 As TXTextControl.ButtonBar
    Friend WithEvents XtraTabPage2 As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents TableLayoutPanel2 As TableLayoutPanel
    Friend WithEvents VGridControl2 As DevExpress.XtraVerticalGrid.VGridControl
    Friend WithEvents RepositoryItemComboBox1 As DevExpress.XtraEditors.Repository.RepositoryItemComboBox
    Friend WithEvents RepositoryItemSpinEdit1 As DevExpress.XtraEditors.Repository.RepositoryItemSpinEdit
    Friend WithEvents RepositoryItemCheckEdit1 As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
    Friend WithEvents RepositoryItemTextEdit1 As DevExpress.XtraEditors.Repository.RepositoryItemTextEdit
    Friend WithEvents RepositoryItemCheckedComboBoxEdit1 As DevExpress.XtraEditors.Repository.RepositoryItemCheckedComboBoxEdit
    Friend WithEvents category1 As DevExpress.XtraVerticalGrid.Rows.CategoryRow
    Friend WithEvents row8 As DevExpress.XtraVerticalGrid.Rows.EditorRow
    Friend WithEvents row9 As DevExpress.XtraVerticalGrid.Rows.EditorRow
    Friend WithEvents category As DevExpress.XtraVerticalGrid.Rows.CategoryRow
    Friend WithEvents row As DevExpress.XtraVerticalGrid.Rows.EditorRow
    Friend WithEvents row5 As DevExpress.XtraVerticalGrid.Rows.EditorRow
    Friend WithEvents row6 As DevExpress.XtraVerticalGrid.Rows.EditorRow
    Friend WithEvents row7 As DevExpress.XtraVerticalGrid.Rows.EditorRow
    Friend WithEvents row1 As DevExpress.XtraVerticalGrid.Rows.EditorRow
    Friend WithEvents row2 As DevExpress.XtraVerticalGrid.Rows.EditorRow
    Friend WithEvents row3 As DevExpress.XtraVerticalGrid.Rows.EditorRow
    Friend WithEvents row4 As DevExpress.XtraVerticalGrid.Rows.EditorRow
    Friend WithEvents CSelettoreCampo1 As CSelettoreCampo
    Friend WithEvents RepositoryItemCalcEdit1 As DevExpress.XtraEditors.Repository.RepositoryItemCalcEdit
    Friend WithEvents category2 As DevExpress.XtraVerticalGrid.Rows.CategoryRow
    Friend WithEvents row10 As DevExpress.XtraVerticalGrid.Rows.EditorRow
    Friend WithEvents row11 As DevExpress.XtraVerticalGrid.Rows.EditorRow
    Friend WithEvents row12 As DevExpress.XtraVerticalGrid.Rows.EditorRow
    Friend WithEvents row13 As DevExpress.XtraVerticalGrid.Rows.EditorRow
    Friend WithEvents row14 As DevExpress.XtraVerticalGrid.Rows.EditorRow
    Friend WithEvents row15 As DevExpress.XtraVerticalGrid.Rows.EditorRow
    Friend WithEvents row16 As DevExpress.XtraVerticalGrid.Rows.EditorRow
End Class
