''' <summary>
''' Wait form that SplashScreenManager shows (FMain.VisualizzaAttesa, FSplash, FStart): a caption
''' and a description, set through SetCaption and SetDescription.
''' </summary>
Friend Class WaitForm1 : Inherits Form

    Private ReadOnly Titolo As New Label With {.Dock = DockStyle.Top, .Height = 28, .Font = New Font("Calibri", 12, FontStyle.Bold), .TextAlign = ContentAlignment.MiddleCenter}
    Private ReadOnly Descrizione As New Label With {.Dock = DockStyle.Fill, .TextAlign = ContentAlignment.MiddleCenter}

    Public Sub New()
        FormBorderStyle = FormBorderStyle.FixedSingle
        ControlBox = False
        Size = New Size(300, 90)
        Controls.Add(Descrizione)
        Controls.Add(Titolo)
    End Sub

    Public Sub SetCaption(Testo As String)
        Titolo.Text = Testo
    End Sub

    Public Sub SetDescription(Testo As String)
        Descrizione.Text = Testo
    End Sub

End Class
