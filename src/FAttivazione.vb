' Shows the wait-for-confirmation step of account activation and lets the user either resend the
' confirmation mail in the browser or retry adding the account through Sincro. A successful retry
' clears ProcessoFermato and closes the form. Every failure paints the nav pane red and shows a
' message, which a three-second timer then clears.
Imports DevExpress.XtraBars.Navigation
Imports DevExpress.XtraEditors
Friend Class FAttivazione
    Public Sincro As CSincro
    Public Username As String = ""
    Public Password As String = ""
    Private Timer1 As New Timer
    ''' <summary>
    ''' Stays True when the form closes any way other than a successful retry, so callers can read
    ''' it afterwards.
    ''' </summary>
    Public ProcessoFermato As Boolean = True

    Public Sub New()
        InitializeComponent()
        Me.Text = MMain.NT.TR("ACTIVATIONUSER")
        ' Username is still empty during construction because callers set it afterwards, so Load
        ' repeats this substitution.
        Me.Label1.Text = Replace(MMain.NT.TR("SENDCONFMAIL"), "**I**", Username)
        Me.Timer1.Stop()
        Me.Timer1.Interval = 3000
        ' The handler is attached by hand because Timer1 is not declared WithEvents.
        AddHandler Me.Timer1.Tick, AddressOf Timer1_Tick
    End Sub

    Private Sub FAttivazione_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Label1.Text = Replace(MMain.NT.TR("SENDCONFMAIL"), "**I**", Username)


    End Sub

    Private Sub NavChiudi_ElementClick(sender As Object, e As NavElementEventArgs) Handles NavChiudi.ElementClick
        Me.Close()

    End Sub

    Private Sub NavAvanti_ElementClick(sender As Object, e As NavElementEventArgs) Handles NavAvanti.ElementClick
        Try
            ' Escaping keeps characters such as @ or & in the address from breaking the query
            ' string.
            System.Diagnostics.Process.Start("https://accounts.example/index.php?page=signup&action=resend&email=" + Uri.EscapeDataString(Me.Username) + "&lang=" + NT.Lingua)
        Catch ex As Exception
            Me.TileNavPane1.Appearance.BackColor = Color.IndianRed
            Me.Timer1.Start()
            Me.NavTesto.Caption = ex.Message
        End Try
    End Sub

    Private Sub NavIndietro_ElementClick(sender As Object, e As NavElementEventArgs) Handles NavIndietro.ElementClick

        ' Stopping first lets a new failure restart the full three-second countdown.
        If Me.Timer1.Enabled = True Then Me.Timer1.Stop()
        If Sincro.AggiungiAccountPocketSell(Me.Username, Me.Password, Errore) = False Then
            ' This code gets the confirm-mail prompt instead of the raw error message.
            If Errore.CodiceErrore = "not_logged" Then
                Me.TileNavPane1.Appearance.BackColor = Color.IndianRed
                Me.Timer1.Start()
                Me.NavTesto.Caption = NT.TR("OCCONFMAIL")
            Else
                Me.TileNavPane1.Appearance.BackColor = Color.IndianRed
                Me.Timer1.Start()
                Me.NavTesto.Caption = Errore.MessaggioErrore
            End If
        Else
            ProcessoFermato = False
            Me.Close()
        End If


    End Sub

    Private Sub FAttivazione_FormClosed(sender As Object, e As FormClosedEventArgs) Handles MyBase.FormClosed
        Me.Timer1.Stop()
        ' Timer1 was created in code rather than by the designer, so the form disposes it itself.
        Me.Timer1.Dispose()
    End Sub

    Private Sub Timer1_Tick(obj As Object, e As EventArgs)
        ' Stopping on the first tick makes each Start a single delayed reset.
        Me.Timer1.Stop()
        Me.NavTesto.Caption = ""
        Me.TileNavPane1.Appearance.BackColor = Color.FromArgb(255, 70, 73, 88)
    End Sub
End Class
