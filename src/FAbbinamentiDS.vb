' Dialog showing a grid whose OK button saves any pending cell edit, sets a public flag and
' closes, so callers can tell confirmation from other ways of closing.
Imports DevExpress.XtraGrid.Views.Grid

Friend Class FAbbinamentiDS
    ''' <summary>
    ''' Stays False unless OK was pressed.
    ''' </summary>
    Public AbbinamentoCorretto As Boolean = False

    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()
        Me.CTabella1.VisualizzaBottoniSettaggi = False

        ' Add any initialization after the InitializeComponent() call.
        Me.LookAndFeel.SkinName = MMain.SkinFinestra
        Me.BackColor = NT.ColoreSfondo
        Me.TableLayoutPanel1.BackColor = NT.ColoreSfondo
        Me.TableLayoutPanel3.BackColor = NT.ColoreSfondo

        Me.CTabella1.Sfondo = NT.ColoreSfondo

        Me.SimpleButton4.Text = NT.TR("OK")
        Me.Text = NT.TR("MATCHBYROWS")
    End Sub

    Private Sub SimpleButton4_Click(sender As Object, e As EventArgs) Handles SimpleButton4.Click
        ' Closing and posting the active editor first keeps a value still being typed from being
        ' lost.
        Me.CTabella1.VistaGriglia.CloseEditor()
        Me.CTabella1.VistaGriglia.PostEditor()
        AbbinamentoCorretto = True
        Me.Close()
    End Sub
End Class
