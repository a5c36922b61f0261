''' <summary>
''' Visualizzatore di un'immagine (campi Immagine e Firma, celle delle griglie). Salva scrive su
''' file il file originale gguidfile se c'è, altrimenti l'immagine mostrata; BloccaSalvataggio lo nasconde.
''' </summary>
Friend Class FImmagine
  Inherits DevExpress.XtraEditors.XtraForm

  Public NomeFile As String = ""
  Public gguidfile As String = ""
  Public BloccaSalvataggio As Boolean = False
  Friend WithEvents PictureEdit1 As New DevExpress.XtraEditors.PictureEdit With {.Dock = DockStyle.Fill}
  Private WithEvents BottoneSalva As New DevExpress.XtraEditors.SimpleButton With {.Dock = DockStyle.Bottom, .Height = 32}

  Sub New()
    Me.Text = MMain.NT.TR("IMAGE")
    Me.Size = New Size(800, 600)
    Me.StartPosition = FormStartPosition.CenterParent
    Me.BackColor = MMain.NT.ColoreSfondo
    PictureEdit1.Properties.SizeMode = DevExpress.XtraEditors.Controls.PictureSizeMode.Zoom
    BottoneSalva.Text = MMain.NT.TR("SAVE")
    Me.Controls.Add(PictureEdit1)
    Me.Controls.Add(BottoneSalva)
  End Sub

  Protected Overrides Sub OnShown(e As EventArgs)
    ' Visibility is set only here, so BloccaSalvataggio must be set before the form is shown.
    BottoneSalva.Visible = Not BloccaSalvataggio
    MyBase.OnShown(e)
  End Sub

  Private Sub BottoneSalva_Click(sender As Object, e As EventArgs) Handles BottoneSalva.Click
    Try
      ' NomeFile only pre-fills the dialog. Cancelling exits before anything is read or written.
      Using SF As New SaveFileDialog With {.FileName = NomeFile}
        If SF.ShowDialog() <> DialogResult.OK Then Exit Sub
        ' The stored original is preferred. With an empty gguidfile, or when RecuperaFile returns
        ' Nothing, the displayed image is saved instead.
        Dim B As Byte() = If(gguidfile <> "", MMain.DB.RecuperaFile(MMain.NT.Sistema, "", gguidfile), Nothing)
        If IsNothing(B) Then PictureEdit1.Image.Save(SF.FileName) Else IO.File.WriteAllBytes(SF.FileName, B)
      End Using
    Catch ex As Exception
      ' Failures while reading or writing, such as an empty picture, are shown as an error message
      ' and go no further.
      MMain.FM.VisualizzaErrore(ex.Message)
    End Try
  End Sub
End Class
