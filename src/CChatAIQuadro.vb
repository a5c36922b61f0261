' A chat bubble control implementing IChatQuadro: it shows one message in a rounded panel (Panel1)
' with an optional bottom bar (Panel2). The bar holds a seconds/token label and two icons, and
' each icon toggles a memo that shows either the reply's prompt or its body as indented JSON. Most
' properties map interface settings straight onto child controls. Order of assignment matters.
' Risposta sets VisualizzaToolBar, which the Messaggio setter reads for bar visibility and height.
' The Messaggio setter also measures text at TextEdit1's current width, so Risposta and
' LarghezzaQuadro should be set before Messaggio.
Imports System.Drawing.Drawing2D
Imports System.IO
Imports Newtonsoft.Json

Friend Class CChatAIQuadro
    Implements IChatQuadro
    ''' <summary>
    ''' Holds the message after line-break normalization, not the raw value passed in.
    ''' </summary>
    Private _Messaggio As String = ""
    ''' <summary>
    ''' Reply metadata; when it is Nothing the toolbar flag is cleared.
    ''' </summary>
    Private _Risposta As Newtonsoft.Json.Linq.JObject = Nothing
    ''' <summary>
    ''' Maps to the control's Top, so this is a vertical position rather than a height.
    ''' </summary>
    Property Alto As Integer Implements IChatQuadro.Alto
        Get
            Return Me.Top
        End Get
        Set(ByVal value As Integer)
            Me.Top = value
        End Set
    End Property

    Property Larghezza As Integer Implements IChatQuadro.Larghezza
        Get
            Return Me.Width
        End Get
        Set(value As Integer)
            Me.Width = value
        End Set
    End Property

    Property Risposta As Newtonsoft.Json.Linq.JObject Implements IChatQuadro.Risposta
        Get
            Return _Risposta
        End Get
        Set(value As Newtonsoft.Json.Linq.JObject)
            _Risposta = value
            ' TryGetValue with Nothing is used only as a key-existence test. The toolbar flag set
            ' here takes effect only on the next Messaggio assignment.
            If IsNothing(_Risposta) Then
                VisualizzaToolBar = False
                Return
            Else
                VisualizzaToolBar = True
                If Not _Risposta.TryGetValue("prompt", Nothing) Then
                    PictureBox2.Enabled = False
                End If
                If Not _Risposta.TryGetValue("body", Nothing) Then
                    PictureBox3.Enabled = False
                End If
                ' With "seconds" = 3 and "token" = 120 the label becomes "Sec. 3 - Token 120".
                ' With only "token" it becomes "Token 120".
                LabelControl1.Text = ""
                If _Risposta.TryGetValue("seconds", Nothing) Then
                    LabelControl1.Text = "Sec. " & _Risposta("seconds").ToString
                End If
                If _Risposta.TryGetValue("token", Nothing) Then
                    If LabelControl1.Text = "" Then
                        LabelControl1.Text = "Token " & _Risposta("token").ToString
                    Else
                        LabelControl1.Text = LabelControl1.Text & " - Token " & _Risposta("token").ToString
                    End If
                End If
            End If
        End Set
    End Property

    Property ColoreSfondo As Color Implements IChatQuadro.ColoreSfondo
        Get
            Return Me.BackColor
        End Get
        Set(ByVal value As Color)
            Me.BackColor = value
        End Set
    End Property

    Property IconaPersona As Image Implements IChatQuadro.IconaPersona
        Get
            Return Me.PictureBox1.Image
        End Get
        Set(ByVal value As Image)
            Me.PictureBox1.Image = value
        End Set
    End Property

    Property PosizioneSinistra As Boolean Implements IChatQuadro.PosizioneSinistra
        Get
            ' Left alignment is detected by the exact 10-pixel margin the setter applies.
            If Me.Panel1.Left = 10 Then
                Return True
            End If
            Return False
        End Get
        Set(ByVal value As Boolean)
            If value Then
                Me.Panel1.Left = 10
                Me.PictureBox1.Left = Me.Panel1.Left + Me.Panel1.Width + 5
                Me.PictureBox1.Top = Me.Panel1.Top
                Return
            End If
            ' Right alignment: with Width 400 and a panel width of 280, Panel1.Left = 400 - 280 -
            ' 10 = 110, and the icon sits 5 pixels to its left.
            Me.Panel1.Left = Me.Width - Me.LarghezzaQuadro - 10
            Me.PictureBox1.Left = Me.Panel1.Left - Me.PictureBox1.Width - 5
            Me.PictureBox1.Top = Me.Panel1.Top
        End Set
    End Property

    Property LarghezzaQuadro As Integer Implements IChatQuadro.LarghezzaQuadro
        Get
            Return Me.Panel1.Width
        End Get
        Set(ByVal value As Integer)
            ' leva il margine e anche un po' di spazio per tondinare gli angoli
            Me.Panel1.Width = value - 20
            ' la bara va preso la larghezza intera del quadro
            Me.Panel2.Width = Me.Panel1.Width
            Me.TextEdit1.Width = Me.Panel1.Width - 20
            Me.MemoEdit1.Width = Me.TextEdit1.Width

            ' Anchors are applied after the widths, so later resizes of the control stretch from
            ' these sizes.
            Me.Panel1.Anchor = AnchorStyles.Left Or AnchorStyles.Top Or AnchorStyles.Right
            Me.Panel2.Anchor = AnchorStyles.Left Or AnchorStyles.Bottom Or AnchorStyles.Right
            Me.TextEdit1.Anchor = AnchorStyles.Left Or AnchorStyles.Right Or AnchorStyles.Top
        End Set
    End Property

    Property ColoreBarra As Color Implements IChatQuadro.ColoreBarra
        Get
            Return Me.Panel2.BackColor
        End Get
        Set(ByVal value As Color)
            Me.Panel2.BackColor = value
        End Set
    End Property

    Property ColoreTesto As Color Implements IChatQuadro.ColoreTesto
        Get
            Return Me.TextEdit1.ForeColor
        End Get
        Set(ByVal value As Color)
            ' One colour is shared by the message, the memo and the stats label.
            Me.TextEdit1.ForeColor = value
            Me.MemoEdit1.ForeColor = Me.TextEdit1.ForeColor
            Me.LabelControl1.ForeColor = Me.TextEdit1.ForeColor
        End Set
    End Property

    Property ColoreQuadro As Color Implements IChatQuadro.ColoreQuadro
        Get
            Return Me.Panel1.BackColor
        End Get
        Set(ByVal value As Color)
            Me.Panel1.BackColor = value
            Me.TextEdit1.BackColor = value
            Me.MemoEdit1.BackColor = Me.TextEdit1.BackColor
        End Set
    End Property

    Public Sub New()

        ' Chiamata richiesta da Progettazione componenti.
        InitializeComponent()

        ' Aggiungere le eventuali istruzioni di inizializzazione dopo la chiamata a InitializeComponent().
        Me.PictureBox2.Image = My.Resources.Resources.promtp16
        Me.PictureBox3.Image = My.Resources.Resources.ritorno16

    End Sub

    Private _VisualizzaToolbar As Boolean = False
    ''' <summary>
    ''' Setting this only stores the flag; Panel2 is shown or hidden in the Messaggio setter.
    ''' </summary>
    Public Property VisualizzaToolBar As Boolean
        Get
            Return _VisualizzaToolbar
        End Get
        Set(ByVal value As Boolean)
            _VisualizzaToolbar = value
        End Set
    End Property


    Public Property Messaggio As String Implements IChatQuadro.Messaggio
        Get
            Return _Messaggio
        End Get
        Set(ByVal value As String)
            _Messaggio = value
            ' CRLF and the literal two-character sequence \n both become LF, and then every LF
            ' becomes vbNewLine. For example, "a\nb" ends up on two lines.
            _Messaggio = Replace(Replace(_Messaggio, vbCrLf, Chr(10)), "\n", Chr(10))
            _Messaggio = Replace(_Messaggio, Chr(10), vbNewLine)
            Me.Panel2.Visible = _VisualizzaToolbar
            If _Messaggio <> "" Then
                ' The height is computed for the current TextEdit1 width, so a later width change
                ' leaves the height stale.
                Me.TextEdit1.Height = MMain.NT.CalcolaAltezzaLabel(_Messaggio, Me.TextEdit1.Font, Me.TextEdit1.Width)
                Me.TextEdit1.Text = _Messaggio
            Else
                Me.TextEdit1.Text = ""
                Me.TextEdit1.Height = 30
            End If
            Dim AltezzaBarra As Integer = 0
            If _VisualizzaToolbar Then AltezzaBarra = Me.Panel2.Height
            ' Example: a text height of 40 and a bar height of 30 give Panel1 = 90 and a control
            ' height of 110. Without the toolbar they give 60 and 80.
            Me.Panel1.Height = Me.TextEdit1.Height + 20 + AltezzaBarra
            Me.Height = Me.Panel1.Height + 20
            Me.MemoEdit1.Left = Me.TextEdit1.Left
            Me.MemoEdit1.Top = 10
            ' Panel2.Height is subtracted even when the bar is hidden, so in the example above the
            ' memo is 90 - 30 - 20 = 40.
            Me.MemoEdit1.Height = Me.Panel1.Height - Me.Panel2.Height - 20
            ' The clip region is rebuilt on every message because the panel height has just
            ' changed.
            RoundPanelCorners(Me.Panel1, 10)
        End Set
    End Property
    ''' <summary>
    ''' The radius value is used as the width and height of each arc's bounding box. The previous
    ''' region is disposed only after the new one is assigned.
    ''' </summary>
    Private Sub RoundPanelCorners(ByVal panel As Panel, ByVal radius As Integer)
        Dim path As New GraphicsPath()
        path.StartFigure()
        path.AddArc(New Rectangle(0, 0, radius, radius), 180, 90) ' Top-left corner
        path.AddArc(New Rectangle(panel.Width - radius, 0, radius, radius), -90, 90) ' Top-right corner
        path.AddArc(New Rectangle(panel.Width - radius, panel.Height - radius, radius, radius), 0, 90) ' Bottom-right corner
        path.AddArc(New Rectangle(0, panel.Height - radius, radius, radius), 90, 90) ' Bottom-left corner
        path.CloseFigure()
        Dim oldRegion As Region = panel.Region
        panel.Region = New Region(path)
        If oldRegion IsNot Nothing Then oldRegion.Dispose()
        path.Dispose()
    End Sub

    ''' <summary>
    ''' Shows the prompt in the memo, or hides the memo if it is already visible. The memo is shared
    ''' with the body view, so this click also hides a visible body.
    ''' </summary>
    Private Sub PictureBox2_Click(sender As Object, e As EventArgs) Handles PictureBox2.Click
        Dim Temp As Newtonsoft.Json.Linq.JToken = Nothing
        If Not IsNothing(Me._Risposta) Then
            If Me._Risposta.TryGetValue("prompt", Temp) Then
                If Not Me.MemoEdit1.Visible Then
                    Me.MemoEdit1.Text = Replace(Me._Risposta("prompt").ToString, Chr(10), vbNewLine)
                    Me.MemoEdit1.Visible = True
                Else
                    Me.MemoEdit1.Visible = False
                End If
            End If
        End If
    End Sub

    Private Sub PictureBox3_Click(sender As Object, e As EventArgs) Handles PictureBox3.Click
        Dim Temp As Newtonsoft.Json.Linq.JToken = Nothing
        Dim ParsedJson As Newtonsoft.Json.Linq.JToken
        Dim FormattedJson As String
        If Not IsNothing(Me._Risposta) Then
            If Me._Risposta.TryGetValue("body", Temp) Then
                If Not Me.MemoEdit1.Visible Then

                    ' The body token is serialized and reparsed so that it can be reprinted with
                    ' indentation, whatever its original formatting.
                    ParsedJson = Newtonsoft.Json.Linq.JToken.Parse(JsonConvert.SerializeObject(_Risposta("body")))
                    FormattedJson = ParsedJson.ToString(Formatting.Indented)
                    Me.MemoEdit1.Text = FormattedJson
                    Me.MemoEdit1.Visible = True
                Else
                    Me.MemoEdit1.Visible = False
                End If
            End If
        End If
    End Sub
End Class
