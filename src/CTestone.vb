''' <summary>
''' Wraps the inner editor Testo as a text box with a grey placeholder, optional password masking
''' toggled by an eye button, and events for its first button and the Enter key. The real value
''' lives in _TestoInserito, which is copied from Testo on each text change unless BloccaTesto is
''' set. BloccaTesto is raised around the writes of the placeholder and of the stored value back
''' into the editor. Load, GotFocus and LostFocus swap between placeholder and entered text, and
''' Ridimensiona keeps the editor inset by five pixels.
''' </summary>
Friend Class CTestone
    Private _PlaceHolder As String = ""
    Private BloccaTesto As Boolean = False
    Public Shadows Sub Ridimensiona()
        ' Errors from the size assignments are ignored, for example when the control is under 10
        ' pixels wide and the width would be negative. A 200-pixel-wide control gives an editor
        ' 190 pixels wide starting at x=5.
        On Error Resume Next
        Testo.Left = 5
        Testo.Width = Me.Width - 10
        Testo.Top = 5
        Testo.Height = Me.Height - 10
    End Sub
    Private Sub CTestone_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        Ridimensiona()
    End Sub
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Testo.Text = ""
        _TestoInserito = ""
        Testo.Properties.Appearance.ForeColor = Color.LightGray
        ' _ColoreSfondo already holds its initializer value, white, here, because field
        ' initializers run before the constructor body.
        Me.BackColor = _ColoreSfondo
        'gestione focus
        Testo.Properties.AppearanceFocused.Options.UseBackColor = True
        Testo.Properties.AppearanceFocused.Options.UseForeColor = True
        Testo.Properties.AppearanceFocused.BackColor = NT.ColoreFocusCampo
        Testo.Properties.AppearanceFocused.ForeColor = NT.ColoreTestoFocusCampo
    End Sub

    Private Sub CTestone_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The flag stops TextChanged from saving the placeholder as entered text. A value assigned
        ' through TestoInserito before loading then replaces the placeholder in the normal text
        ' color.
        BloccaTesto = True
        Testo.Text = _PlaceHolder
        BloccaTesto = False
        Testo.Properties.Appearance.ForeColor = Color.LightGray
        If _TestoInserito <> "" Then
            BloccaTesto = True
            Testo.Text = _TestoInserito
            Testo.Properties.Appearance.ForeColor = NT.ColoreTestoCampo
            BloccaTesto = False
        End If
    End Sub

    Private Sub Testo_GotFocus(sender As Object, e As EventArgs) Handles Testo.GotFocus
        If _UsaCarPassword = True Then
            ' Masking is applied only on focus, because the placeholder must stay readable while
            ' the box is empty and unfocused.
            Testo.Properties.UseSystemPasswordChar = visualizzapassword
        End If
        If _TestoInserito = "" Then
            ' Clearing with BloccaTesto off makes TextChanged store an empty string, which matches
            ' the value already held.
            Testo.Text = ""
            Testo.Properties.Appearance.ForeColor = NT.ColoreTestoCampo
        End If
    End Sub

    Private Sub Testo_TextChanged(sender As Object, e As EventArgs) Handles Testo.TextChanged
        If BloccaTesto = False Then
            _TestoInserito = Testo.Text
        End If
    End Sub

    Private Sub Testo_LostFocus(sender As Object, e As EventArgs) Handles Testo.LostFocus
        If _TestoInserito = "" Then
            BloccaTesto = True
            If _UsaCarPassword = True Then
                ' Unmasks before restoring the placeholder so that it shows as plain text.
                Testo.Properties.UseSystemPasswordChar = False
            End If

            Testo.Text = _PlaceHolder
            Testo.Properties.Appearance.ForeColor = Color.LightGray
            BloccaTesto = False
        End If
    End Sub

    Public Event PremutoBottone()

    Private Sub Testo_ButtonPressed(sender As Object, e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) Handles Testo.ButtonPressed
        If e.Button.Index = 0 Then
            RaiseEvent PremutoBottone()
        ElseIf e.Button.Index = 1 Then
            ' visualizzapassword True means characters are masked. Each press flips it and swaps
            ' the eye image: closed for masked, open for plain.
            If visualizzapassword Then
                visualizzapassword = False
                Testo.Properties.Buttons(1).Image = My.Resources.Resources.eye_aperto16
            Else
                visualizzapassword = True
                Testo.Properties.Buttons(1).Image = My.Resources.Resources.eye_chiuso16
            End If
            Testo.Properties.UseSystemPasswordChar = visualizzapassword
        End If
    End Sub
    ''' <summary>
    ''' Starts True, so password text is masked until the eye button is pressed.
    ''' </summary>
    Dim visualizzapassword As Boolean = True

    Public Event PremutoInvio()
    Private Sub Testo_KeyDown(sender As Object, e As KeyEventArgs) Handles Testo.KeyDown
        If e.KeyValue = Keys.Enter Then
            RaiseEvent PremutoInvio()
        End If
    End Sub

    Private _TestoInserito As String = ""
    Private _ColoreSfondo As Color = Color.White
    Private _UsaCarPassword As Boolean = False
    Public Property PlaceHolder As String
        Get
            Return _PlaceHolder
        End Get
        Set(value As String)
            _PlaceHolder = value
        End Set
    End Property
    Public Property TestoInserito As String
        Get
            Return _TestoInserito
        End Get
        Set(value As String)
            _TestoInserito = value
            Testo.Properties.Appearance.ForeColor = NT.ColoreTestoCampo
            ' Masking is skipped for an empty value so that the placeholder is not hidden.
            If _UsaCarPassword AndAlso _TestoInserito <> "" Then
                Testo.Properties.UseSystemPasswordChar = visualizzapassword
            End If
            BloccaTesto = True
            ' Writes EditValue under BloccaTesto so that the resulting TextChanged cannot
            ' overwrite _TestoInserito.
            Testo.EditValue = _TestoInserito
            BloccaTesto = False
        End Set
    End Property
    Public Property ColoreSfondo As Color
        Get
            Return _ColoreSfondo
        End Get
        Set(value As Color)
            _ColoreSfondo = value
            Me.BackColor = _ColoreSfondo
        End Set
    End Property
    Public Property UsaCarPassword As Boolean
        Get
            Return _UsaCarPassword
        End Get
        Set(value As Boolean)
            _UsaCarPassword = value
            If value Then
                ' Button index 1 is the eye toggle and index 0 raises PremutoBottone. Enabling
                ' masking shows the eye with the closed image, and masks at once only if text is
                ' already entered.
                Testo.Properties.Buttons(1).Visible = True
                Testo.Properties.Buttons(1).Image = My.Resources.Resources.eye_chiuso16
                If _TestoInserito <> "" Then
                    Testo.Properties.UseSystemPasswordChar = visualizzapassword
                End If
            Else
                Testo.Properties.Buttons(1).Visible = False
                Testo.Properties.UseSystemPasswordChar = False
            End If
        End Set
    End Property
    Public Property UsaPulsante As Boolean
        Get
            Return Testo.Properties.Buttons(0).Visible
        End Get
        Set(value As Boolean)
            Testo.Properties.Buttons(0).Visible = value


        End Set
    End Property


    Public Shadows Property Carattere As Font
        Get
            Return Testo.Properties.Appearance.Font
        End Get
        Set(value As Font)
            Testo.Properties.Appearance.Font = value
            ' A new font may change the editor's layout, so the five-pixel inset is reapplied.
            Ridimensiona()
        End Set
    End Property
End Class
