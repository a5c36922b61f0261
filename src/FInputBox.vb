' Prompt form that asks for one text value: the caller sets the message, default text and password
' masking with Imposta, shows the form, then reads Valore after it closes. OK or Enter stores the
' typed text, and Cancel stores an empty string.
Imports DevExpress.XtraLayout

Friend Class FInputBox

    ''' <summary>
    ''' Left as "" unless OK or Enter sets it, so closing the window any other way also returns an
    ''' empty string.
    ''' </summary>
    Public Valore As String = ""

    Public Sub New()


        ' Chiamata richiesta da Progettazione Windows Form.
        InitializeComponent()

        ' Aggiungere il codice di inizializzazione dopo la chiamata a InitializeComponent().
        TextEdit1.Properties.AppearanceFocused.Options.UseBackColor = True
        TextEdit1.Properties.AppearanceFocused.Options.UseForeColor = True
        TextEdit1.Properties.AppearanceFocused.BackColor = NT.ColoreFocusCampo
        TextEdit1.Properties.AppearanceFocused.ForeColor = NT.ColoreTestoFocusCampo
        NavSI.Caption = NT.TR("OK")
        NavNO.Caption = NT.TR("CANCEL")
        LookAndFeel.SkinName = SkinFinestra
        Text = NomeProgramma
    End Sub

    Public Sub Imposta(Messaggio As String, ValoreDefault As String, Password As Boolean)
        Label1.Text = Messaggio
        TextEdit1.Properties.UseSystemPasswordChar = Password
        TextEdit1.Text = ValoreDefault
    End Sub

    Private Sub FInputBox_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        TextEdit1.Focus()
    End Sub

    Private Sub NavNO_ElementClick(sender As Object, e As DevExpress.XtraBars.Navigation.NavElementEventArgs) Handles NavNO.ElementClick
        Valore = ""
        Close()
    End Sub

    Private Sub NavSI_ElementClick(sender As Object, e As DevExpress.XtraBars.Navigation.NavElementEventArgs) Handles NavSI.ElementClick
        Valore = TextEdit1.Text
        Close()
    End Sub

    Private Sub TextEdit1_KeyDown(sender As Object, e As KeyEventArgs) Handles TextEdit1.KeyDown
        ' Enter accepts the text just like OK.
        If e.KeyCode = Keys.Enter Then
            Valore = TextEdit1.Text
            Close()
        End If
    End Sub

    Private Sub FInputBox_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        TextEdit1.Focus()
    End Sub
End Class
