''' <summary>
''' An about dialog that shows the program version plus links to the site, the distributor, a mail
''' address, the license, the privacy policy and several third-party libraries. The constructor
''' fixes the window size, fills the link texts from shared values and hides any link whose backing
''' value is an empty string. Load then writes the version. Most click handlers pass a target to
''' Process.Start inside an empty Catch, so a failed launch leaves the dialog open with no message.
''' The license link instead goes through CSincro.
''' </summary>
Class Finfo

  Public Sub New()

    ' Chiamata richiesta da Progettazione Windows Form.
    InitializeComponent()

    ' Aggiungere le eventuali istruzioni di inizializzazione dopo la chiamata a InitializeComponent().
    Me.Width = 710
    Me.Height = 580

    ' The description is the visible text and Tag holds the address, but the click handler reads
    ' LinkSito itself.
    LinkLabel2.Text = DescrizioneLinkSito
    LinkLabel2.Tag = LinkSito
    If LinkSito = "" Then
      LinkLabel2.Visible = False
    End If
    ' This link shows the distributor's name while its click opens LinkSitoDistributore, so its
    ' visibility below depends on the site value, not the name.
    LinkLabel1.Text = Distributore
    LinkLabel3.Text = LinkMailDistributore
    LinkLabel4.Text = NT.TR("SOFTWARELICENSE")
    LinkLabel6.Text = NT.TR("PRIVACYPOLICY")

    ' The license link is shown only when LinkLicenza is non-empty, even though its click handler
    ' goes through CSincro.
    If LinkLicenza = "" Then
      LinkLabel4.Visible = False
    End If
    If LinkPrivacy = "" Then
      LinkLabel6.Visible = False
    End If
    If LinkSitoDistributore = "" Then
      LinkLabel1.Visible = False
    End If
    If LinkMailDistributore = "" Then
      LinkLabel3.Visible = False
    End If
  End Sub

  Private Sub Finfo_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
    Label1.Text = Application.ProductVersion
  End Sub

  Private Sub LinkLabel1_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
    Try
      Process.Start(LinkSitoDistributore)
    Catch ex As Exception
    End Try
  End Sub

  Private Sub LinkLabel2_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel2.LinkClicked
    Try
      Process.Start(LinkSito)
    Catch ex As Exception
    End Try
  End Sub

  Private Sub LinkLabel3_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel3.LinkClicked
    Try
      ' The "mailto:" prefix makes the shell open the address in the default mail client.
      Process.Start("mailto:" & LinkMailDistributore)
    Catch ex As Exception
    End Try
  End Sub


  Private Sub LinkLabel4_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkLabel4.LinkClicked
    ' Unlike the other handlers, this one has no Try, so any exception from VaiACondizioni reaches
    ' the caller.
    Dim Syncro As New CSincro
    Syncro.VaiACondizioni()
  End Sub

  Private Sub LinkLabel6_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkLabel6.LinkClicked
    Try
      Process.Start(LinkPrivacy)
    Catch ex As Exception
    End Try
  End Sub

  Private Sub LinkLabel5_LinkClicked_1(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkLabel5.LinkClicked
    Try
      ' From here on, each handler opens a fixed library page and swallows errors the same way.
      Process.Start("https://github.com/BcryptNet/bcrypt.net")
    Catch ex As Exception
    End Try
  End Sub

  Private Sub LinkLabel7_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkLabel7.LinkClicked
    Try
      Process.Start("https://github.com/PavelTorgashov/FastColoredTextBox")
    Catch ex As Exception
    End Try
  End Sub

  Private Sub LinkLabel8_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkLabel8.LinkClicked
    Try
      Process.Start("https://github.com/haf/DotNetZip.Semverd")
    Catch ex As Exception
    End Try

  End Sub

  Private Sub LinkLabel11_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkLabel11.LinkClicked
    Try
      Process.Start("https://github.com/MichaelAguilar/NCalc")
    Catch ex As Exception
    End Try
  End Sub

  Private Sub LinkLabel9_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkLabel9.LinkClicked
    Try
      Process.Start("https://logging.apache.org/log4net/")
    Catch ex As Exception
    End Try
  End Sub
 
  Private Sub LinkLabel10_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkLabel10.LinkClicked
    Try
      Process.Start("https://github.com/moonsharp-devs/moonsharp")
    Catch ex As Exception
    End Try
  End Sub

  Private Sub LinkLabel12_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkLabel12.LinkClicked
    Try
      Process.Start("https://github.com/advancedrei/Zlib.Portable")
    Catch ex As Exception
    End Try
  End Sub

 
End Class
