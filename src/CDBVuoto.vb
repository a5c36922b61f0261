''' <summary>
''' Page shown to an administrator whose database has tables but no menu section yet.
''' </summary>
Friend Class CDBVuoto : Inherits UserControl

    Public Sub New()
        Me.BackColor = MMain.NT.ColoreSfondo
        Controls.Add(New Label With {.Dock = DockStyle.Fill, .Text = MMain.NT.TR("NOFORMSET"), .Font = New Font("Calibri", 18), .ForeColor = Color.Gray, .TextAlign = ContentAlignment.MiddleCenter})
    End Sub

End Class
