<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CSelettoreCampo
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
        Me.Griglia = New DevExpress.XtraGrid.GridControl()
        Me.VistaGriglia = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.GridColumn1 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn2 = New DevExpress.XtraGrid.Columns.GridColumn()
        CType(Me.Griglia, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.VistaGriglia, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Griglia
        '
        Me.Griglia.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Griglia.Location = New System.Drawing.Point(0, 0)
        Me.Griglia.LookAndFeel.SkinName = "Foggy"
        Me.Griglia.LookAndFeel.UseDefaultLookAndFeel = False
        Me.Griglia.MainView = Me.VistaGriglia
        Me.Griglia.Margin = New System.Windows.Forms.Padding(0)
        Me.Griglia.Name = "Griglia"
        Me.Griglia.Size = New System.Drawing.Size(446, 432)
        Me.Griglia.TabIndex = 5
        Me.Griglia.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.VistaGriglia})
        '
        'VistaGriglia
        '
        Me.VistaGriglia.Appearance.GroupFooter.Font = New System.Drawing.Font("Calibri", 11.0!, System.Drawing.FontStyle.Bold)
        Me.VistaGriglia.Appearance.GroupFooter.Options.UseFont = True
        Me.VistaGriglia.Appearance.HeaderPanel.Font = New System.Drawing.Font("Calibri", 10.0!, System.Drawing.FontStyle.Bold)
        Me.VistaGriglia.Appearance.HeaderPanel.Options.UseFont = True
        Me.VistaGriglia.Appearance.Row.Font = New System.Drawing.Font("Calibri", 10.0!)
        Me.VistaGriglia.Appearance.Row.Options.UseFont = True
        Me.VistaGriglia.ColumnPanelRowHeight = 40
        Me.VistaGriglia.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.GridColumn1, Me.GridColumn2})
        Me.VistaGriglia.FocusRectStyle = DevExpress.XtraGrid.Views.Grid.DrawFocusRectStyle.None
        Me.VistaGriglia.GridControl = Me.Griglia
        Me.VistaGriglia.GroupCount = 1
        Me.VistaGriglia.GroupFormat = " [#image]{1} {2}"
        Me.VistaGriglia.GroupRowHeight = 25
        Me.VistaGriglia.Name = "VistaGriglia"
        Me.VistaGriglia.OptionsSelection.EnableAppearanceFocusedCell = False
        Me.VistaGriglia.OptionsSelection.EnableAppearanceFocusedRow = False
        Me.VistaGriglia.OptionsView.RowAutoHeight = True
        Me.VistaGriglia.OptionsView.ShowAutoFilterRow = True
        Me.VistaGriglia.OptionsView.ShowColumnHeaders = False
        Me.VistaGriglia.OptionsView.ShowGroupPanel = False
        Me.VistaGriglia.OptionsView.ShowIndicator = False
        Me.VistaGriglia.RowHeight = 25
        Me.VistaGriglia.SortInfo.AddRange(New DevExpress.XtraGrid.Columns.GridColumnSortInfo() {New DevExpress.XtraGrid.Columns.GridColumnSortInfo(Me.GridColumn1, DevExpress.Data.ColumnSortOrder.Ascending)})
        '
        'GridColumn1
        '
        Me.GridColumn1.Caption = "campo1"
        Me.GridColumn1.FieldName = "campo1"
        Me.GridColumn1.Name = "GridColumn1"
        Me.GridColumn1.OptionsColumn.AllowEdit = False
        Me.GridColumn1.OptionsColumn.ShowCaption = False
        Me.GridColumn1.Visible = True
        Me.GridColumn1.VisibleIndex = 0
        '
        'GridColumn2
        '
        Me.GridColumn2.Caption = "campo2"
        Me.GridColumn2.FieldName = "campo2"
        Me.GridColumn2.Name = "GridColumn2"
        Me.GridColumn2.OptionsColumn.AllowEdit = False
        Me.GridColumn2.Visible = True
        Me.GridColumn2.VisibleIndex = 0
        '
        'CSelettoreCampo
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.Griglia)
        Me.Name = "CSelettoreCampo"
        Me.Size = New System.Drawing.Size(446, 432)
        CType(Me.Griglia, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.VistaGriglia, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents Griglia As DevExpress.XtraGrid.GridControl
    Friend WithEvents VistaGriglia As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents GridColumn1 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn2 As DevExpress.XtraGrid.Columns.GridColumn

End Class
