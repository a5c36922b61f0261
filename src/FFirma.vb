' Captures a handwritten signature. Left-button drags over PictureEdit1 add points to one shared
' GraphicsPath, and every repaint draws that path over the image. OK burns the path into the
' image's bitmap, puts the result in ImmagineFirma and closes the form. Reset empties the path and
' restores a blank white bitmap. Setting Editabile to True beforehand supplies the white bitmap
' that OK draws into.
Imports DevExpress
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraEditors
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraGrid.Views.Grid
Imports System.Drawing

Friend Class FFirma

  Private StoDisegnando As Boolean = False
  Private Colore As Color = Color.Black
  Private Sezione As Integer = 6
  Private Disegnato As Boolean = False
  Public ImmagineFirma As Image = Nothing

  ''' <summary>
  ''' Holds every stroke in control coordinates; it is only painted on screen until OK copies it
  ''' into the bitmap.
  ''' </summary>
  Dim mousePath As New Drawing2D.GraphicsPath()
  Private myAlpha As Integer = 100
  Private myUserColor As Color
  Private myPenWidth As Single = 5.0F
  Private _Editabile As Boolean = True

  Public Property Editabile As Boolean
    Get
      Return _Editabile
    End Get
    Set(ByVal value As Boolean)
      _Editabile = value
      If _Editabile Then
        If IsNothing(PictureEdit1.Image) Then
          ' Sized to the control so path coordinates map one to one onto pixels; an image that is
          ' already set is kept as it is.
          PictureEdit1.Image = New Bitmap(PictureEdit1.Width, PictureEdit1.Height)
          Using g As Graphics = Graphics.FromImage(PictureEdit1.Image)
            g.FillRectangle(New SolidBrush(Color.White), New Rectangle(0, 0, PictureEdit1.Width, PictureEdit1.Height))
          End Using
        End If
      Else
        SimpleButton1.Visible = False
      End If
    End Set
  End Property

  Sub New()
    ' Chiamata richiesta da Progettazione Windows Form.
    InitializeComponent()
    ' Aggiungere le eventuali istruzioni di inizializzazione dopo la chiamata a InitializeComponent().
    LookAndFeel.SkinName = MMain.SkinFinestra
    Me.BackColor = MMain.NT.ColoreSfondo
    TableLayoutPanel1.BackColor = MMain.NT.ColoreSfondo
    TableLayoutPanel2.BackColor = MMain.NT.ColoreSfondo
    Me.Text = MMain.NT.TR("SIGNATURE")
    SimpleButton4.Text = MMain.NT.TR("OK")
    SimpleButton1.Text = MMain.NT.TR("RESET2")
  End Sub

  Private Sub PictureEdit11_MouseDown(sender As Object, e As MouseEventArgs) Handles PictureEdit1.MouseDown
    If e.Button = Windows.Forms.MouseButtons.Left And Editabile Then
      ' Starts a new figure so that a new stroke is not joined to the last point of the previous
      ' stroke.
      Me.mousePath.StartFigure()
    End If
  End Sub

  Private Sub PictureEdit1_MouseMove(sender As Object, e As MouseEventArgs) Handles PictureEdit1.MouseMove
    If e.Button = Windows.Forms.MouseButtons.Left And Editabile Then
      Try
        ' Within one figure, consecutive lines are connected, so moves at (10,10) and then (14,12)
        ' draw the segment between those two points.
        Me.mousePath.AddLine(e.X, e.Y, e.X, e.Y)
      Catch
      End Try
    End If
    PictureEdit1.Invalidate()
  End Sub

  Private Sub PPictureEdit1_Paint(sender As Object, e As PaintEventArgs) Handles PictureEdit1.Paint
    Try
      ' OK reuses these fields, so the saved strokes get the values Paint last set, which are
      ' opaque black.
      Me.myUserColor = Color.Black
      Me.myAlpha = 255
      Using p As New Pen(Color.FromArgb(Me.myAlpha, Me.myUserColor), Me.myPenWidth)
        e.Graphics.DrawPath(p, Me.mousePath)
      End Using
    Catch
    End Try
  End Sub

  Private Sub SimpleButton4_Click(sender As Object, e As EventArgs) Handles SimpleButton4.Click
    Dim g As Graphics = Graphics.FromImage(PictureEdit1.Image)
    Dim p As New Pen(Color.FromArgb(Me.myAlpha, Me.myUserColor), Me.myPenWidth)
    g.DrawPath(p, Me.mousePath)
    g.Dispose()
    ImmagineFirma = PictureEdit1.Image
    Me.Close()
  End Sub

  Private Sub SimpleButton1_Click(sender As Object, e As EventArgs) Handles SimpleButton1.Click
    ' Firma - reset
    mousePath.Reset()
    PictureEdit1.Image = New Bitmap(PictureEdit1.Width, PictureEdit1.Height)
    Using g As Graphics = Graphics.FromImage(PictureEdit1.Image)
      g.FillRectangle(New SolidBrush(Color.White), New Rectangle(0, 0, PictureEdit1.Width, PictureEdit1.Height))
    End Using
    PictureEdit1.Invalidate()
  End Sub

End Class
