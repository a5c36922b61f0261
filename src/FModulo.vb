' Declares the designer half of a DevExpress form that shows two single-record vertical grids side
' by side, with an OK button under the right grid. InitializeComponent builds the layout inside
' suspended layout and BeginInit/EndInit pairs, so the grids apply their rows only once all their
' settings are in. Dispose frees the designer's components before the base form.
Imports System.ComponentModel
Imports Newtonsoft.Json.Linq

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class FModulo
    Inherits DevExpress.XtraEditors.XtraForm

    Private _RigaModulo As DataRow
    'Riga carrello
    Private Riga As DataRow

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Release owned components only on an explicit Dispose; when called from the finalizer
        ' (disposing False), managed objects may already be gone. components stays Nothing if the
        ' designer added none.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' This must run in both cases so the base form releases its window handle and child
        ' controls.
        MyBase.Dispose(disposing)
    End Sub

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla mediante l'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FModulo))
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel
        Me.VGridControl1 = New DevExpress.XtraVerticalGrid.VGridControl
        Me.category1 = New DevExpress.XtraVerticalGrid.Rows.CategoryRow
        Me.row = New DevExpress.XtraVerticalGrid.Rows.EditorRow
        Me.row1 = New DevExpress.XtraVerticalGrid.Rows.EditorRow
        Me.category2 = New DevExpress.XtraVerticalGrid.Rows.CategoryRow
        Me.SimpleButton4 = New DevExpress.XtraEditors.SimpleButton
        Me.VGridControl2 = New DevExpress.XtraVerticalGrid.VGridControl
        Me.category = New DevExpress.XtraVerticalGrid.Rows.CategoryRow
        Me.row2 = New DevExpress.XtraVerticalGrid.Rows.EditorRow
        Me.TableLayoutPanel1.SuspendLayout()
        CType(Me.VGridControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.VGridControl2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.BackColor = System.Drawing.Color.White
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.VGridControl1, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.SimpleButton4, 1, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.VGridControl2, 1, 0)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 2
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 54.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(662, 440)
        Me.TableLayoutPanel1.TabIndex = 2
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
        Me.VGridControl1.Rows.AddRange(New DevExpress.XtraVerticalGrid.Rows.BaseRow() {Me.category1, Me.row, Me.row1, Me.category2})
        Me.VGridControl1.Size = New System.Drawing.Size(309, 364)
        Me.VGridControl1.TabIndex = 7
        '
        'category1
        '
        Me.category1.Height = 25
        Me.category1.Name = "category1"
        Me.category1.Properties.Caption = "Caratteristiche"
        '
        'row
        '
        Me.row.Height = 25
        Me.row.Name = "row"
        Me.row.Properties.Caption = "Tipo Modulo"
        Me.row.Properties.ReadOnly = True
        '
        'row1
        '
        Me.row1.Height = 25
        Me.row1.Name = "row1"
        Me.row1.Properties.Caption = "Tabella Associata"
        Me.row1.Properties.ReadOnly = True
        '
        'category2
        '
        Me.category2.Height = 25
        Me.category2.Name = "category2"
        Me.category2.Properties.Caption = "Sub Totali"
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
        Me.SimpleButton4.ImageLocation = DevExpress.XtraEditors.ImageLocation.MiddleCenter
        Me.SimpleButton4.Location = New System.Drawing.Point(338, 393)
        Me.SimpleButton4.LookAndFeel.SkinName = "Foggy"
        Me.SimpleButton4.LookAndFeel.Style = DevExpress.LookAndFeel.LookAndFeelStyle.UltraFlat
        Me.SimpleButton4.LookAndFeel.UseDefaultLookAndFeel = False
        Me.SimpleButton4.Margin = New System.Windows.Forms.Padding(7, 7, 15, 15)
        Me.SimpleButton4.Name = "SimpleButton4"
        Me.SimpleButton4.Size = New System.Drawing.Size(309, 32)
        Me.SimpleButton4.TabIndex = 6
        Me.SimpleButton4.Text = "OK"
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
        Me.VGridControl2.Location = New System.Drawing.Point(338, 15)
        Me.VGridControl2.Margin = New System.Windows.Forms.Padding(7, 15, 15, 7)
        Me.VGridControl2.Name = "VGridControl2"
        Me.VGridControl2.Rows.AddRange(New DevExpress.XtraVerticalGrid.Rows.BaseRow() {Me.category})
        Me.VGridControl2.Size = New System.Drawing.Size(309, 364)
        Me.VGridControl2.TabIndex = 8
        '
        'category
        '
        Me.category.ChildRows.AddRange(New DevExpress.XtraVerticalGrid.Rows.BaseRow() {Me.row2})
        Me.category.Height = 25
        Me.category.Name = "category"
        Me.category.Properties.Caption = "Parametri"
        '
        'row2
        '
        Me.row2.Height = 25
        Me.row2.Name = "row2"
        Me.row2.Properties.Caption = "Codice lingua"
        '
        'FModulo
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(662, 440)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.LookAndFeel.SkinName = "Foggy"
        Me.LookAndFeel.UseDefaultLookAndFeel = False
        Me.Name = "FModulo"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "FModulo"
        Me.TableLayoutPanel1.ResumeLayout(False)
        CType(Me.VGridControl1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.VGridControl2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    ''' <summary>
    ''' The table has two 50% columns. Its bottom row is fixed at 54 pixels: 7 + 32 + 15 for the
    ''' button's margins and height. The top row takes the rest: 440 - 54 = 386, which is 15 + 364 +
    ''' 7 for the grids.
    ''' </summary>
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents VGridControl1 As DevExpress.XtraVerticalGrid.VGridControl
    ''' <summary>
    ''' AllowFocus is False, so clicking OK leaves the focus in the grid.
    ''' </summary>
    Friend WithEvents SimpleButton4 As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents VGridControl2 As DevExpress.XtraVerticalGrid.VGridControl
    Friend WithEvents category As DevExpress.XtraVerticalGrid.Rows.CategoryRow
    Friend WithEvents category1 As DevExpress.XtraVerticalGrid.Rows.CategoryRow
    ''' <summary>
    ''' row and row1 are added to VGridControl1 at top level, not as child rows of category1.
    ''' </summary>
    Friend WithEvents row As DevExpress.XtraVerticalGrid.Rows.EditorRow
    Friend WithEvents row1 As DevExpress.XtraVerticalGrid.Rows.EditorRow
    ''' <summary>
    ''' This category has no child rows in the designer.
    ''' </summary>
    Friend WithEvents category2 As DevExpress.XtraVerticalGrid.Rows.CategoryRow
    ''' <summary>
    ''' This is the only editable row; row and row1 are read-only.
    ''' </summary>
    Friend WithEvents row2 As DevExpress.XtraVerticalGrid.Rows.EditorRow
End Class
