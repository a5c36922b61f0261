' Builds an editor panel sized to fit its table layout, with the OK button caption taken from
' NT.TR.
Imports DevExpress.Utils
Imports DevExpress.XtraVerticalGrid.ViewInfo

Friend Class CBoxEditaRiga
    Public Contenitore As ToolStripDropDown

    Public Sub New()
        InitializeComponent()
        TableLayoutPanel1.Top = 0
        TableLayoutPanel1.Left = 0
        ' Sizes are copied after the layout is moved to the origin, so the control wraps the panel
        ' exactly.
        Me.Width = TableLayoutPanel1.Width
        Me.Height = TableLayoutPanel1.Height
        SimpleButton4.Text = NT.TR("OK")
    End Sub

    Private _Cella As CECella = Nothing

    Public WriteOnly Property Cella As CECella
        Set(ByVal value As CECella)
            _Cella = value
        End Set
    End Property

End Class
