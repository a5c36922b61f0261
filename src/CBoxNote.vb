''' <summary>
''' Edits a note in a memo box inside a drop-down container, styled with the shared skin, window
''' colour and translated OK label. Pressing OK copies the memo text to each assigned target, a
''' CNota's text box and/or the grid's focused cell, then closes Contenitore.
''' </summary>
Friend Class CBoxNote
#Region "Costruttore"
    Public Contenitore As ToolStripDropDown = Nothing
    Public Controllo As CNota = Nothing
    Public VistaGriglia As DevExpress.XtraGrid.Views.Grid.GridView = Nothing
    Public Sub New()
        ' Chiamata richiesta da Progettazione Windows Form.
        InitializeComponent()
        ' Aggiungere le eventuali istruzioni di inizializzazione dopo la chiamata InitializeComponent().
        TableLayoutPanel1.Left = 0
        TableLayoutPanel1.Top = 0
        ' Sizes the control to exactly fit its layout panel, which was just placed at the origin.
        Me.Height = TableLayoutPanel1.Height
        Me.Width = TableLayoutPanel1.Width
        MemoEdit1.LookAndFeel.SkinName = MMain.SkinControllo
        Me.BackColor = MMain.NT.ColoreSfondoFinestre
        TableLayoutPanel1.BackColor = MMain.NT.ColoreSfondoFinestre
        TableLayoutPanel2.BackColor = MMain.NT.ColoreSfondoFinestre
        SimpleButton4.Text = MMain.NT.TR("OK")
    End Sub
    Private Sub SimpleButton4_Click(sender As Object, e As EventArgs) Handles SimpleButton4.Click
        If Not IsNothing(Controllo) Then
            Controllo.TextEdit1.Text = MemoEdit1.Text
        End If
        If Not IsNothing(VistaGriglia) Then
            VistaGriglia.SetRowCellValue(VistaGriglia.FocusedRowHandle, VistaGriglia.FocusedColumn, MemoEdit1.Text)
        End If
        ' Runs even when no target is set, so Contenitore must be assigned before OK is pressed.
        Contenitore.Close()
    End Sub
#End Region
End Class
