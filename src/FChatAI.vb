''' <summary>
''' Hosts the CChatAI1 chat control, skinning the form and giving the control its bot, person and
''' error images at construction. When the form is shown and the system uses the LANVEBEX model, it
''' attaches a COpenAIZenrerex client with an API key chosen by user rights.
''' </summary>
Public Class FChatAI
    Private _LarghezzaMassima As Integer = 0
    Public Sub New()

        ' Chiamata richiesta da Progettazione Windows Form.
        InitializeComponent()
        ' Aggiungere le eventuali istruzioni di inizializzazione dopo la chiamata InitializeComponent().

        Me.LookAndFeel.SkinName = MMain.SkinFinestra

        CChatAI1.ImmagineBot = My.Resources.Resources.robotcolor32
        CChatAI1.ImmaginePersona = My.Resources.Resources.persona32
        CChatAI1.ImmagineErrore = My.Resources.Resources.roboterror32
    End Sub

    ''' <summary>
    ''' Untyped (Object) property: setting it also resizes the form to that width at once.
    ''' </summary>
    Public Property LarghezzaMassima
        Get
            Return _LarghezzaMassima
        End Get
        Set(value)
            _LarghezzaMassima = value
            Me.Width = _LarghezzaMassima
        End Set
    End Property

    Private Sub FChatAI_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        On Error Resume Next
    End Sub

    Private Sub FChatAI_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' For any other model no client is assigned here.
        If MMain.NT.Sistema.ModelloAI = MMain.ModelloAI_LANVEBEX Then
            If MMain.NT.SuperU Then
                CChatAI1.CAI = New COpenAIZenrerex
                CChatAI1.CAI.KEYAPI = MMain.ChiaveAI_LANVEBEX
            Else
                ' Without a stored key no client is created and typing is disabled, leaving only
                ' the error bubble.
                If MMain.NT.Sistema.ChiaveAI = "" Then
                    CChatAI1.CreaRiquadro(MMain.NT.TR("KEYAINOTCOMP"),
                                          Color.IndianRed, Color.White, Color.DarkRed, True, CChatAI1.ImmagineErrore, Nothing)
                    CChatAI1.TextEdit1.Enabled = False
                Else
                    CChatAI1.CAI = New COpenAIZenrerex
                    CChatAI1.CAI.KEYAPI = MMain.NT.Sistema.ChiaveAI
                End If
            End If

        End If
    End Sub
End Class
