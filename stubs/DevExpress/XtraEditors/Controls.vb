' Stand-in for DevExpress (can't be had here): buttons, labels, panels, group box, scrollable
' container, barcode and zoom bar. Covers only what Zenrerex calls; built on Windows Forms controls,
' with the Appearance colours, fonts and text alignment shown on the control (skins are not drawn).
Imports System.ComponentModel
Imports DevExpress.Utils
Imports DevExpress.XtraEditors.Controls

Namespace DevExpress.XtraEditors

    Public Enum ImageLocation
        [Default] = 0
        TopLeft = 1
        TopCenter = 2
        TopRight = 3
        MiddleLeft = 4
        MiddleCenter = 5
        MiddleRight = 6
        BottomLeft = 7
        BottomCenter = 8
        BottomRight = 9
        BeforeText = 10
        AfterText = 11
        AboveText = 12
        BelowText = 13
    End Enum

    Public Enum LabelAutoSizeMode
        [Default] = 0
        None = 1
        Horizontal = 2
        Vertical = 3
    End Enum

    ''' <summary>A Button showing its Appearance, image position and focus setting.</summary>
    Public Class SimpleButton
        Inherits Button
        Public ReadOnly Property Appearance As New AppearanceObject
        Public ReadOnly Property AppearanceDisabled As New AppearanceObject
        Public ReadOnly Property LookAndFeel As New DevExpress.LookAndFeel.UserLookAndFeel
        Private _ImageLocation As ImageLocation
        Private _AllowFocus As Boolean = True
        Private _ButtonStyle As BorderStyles
        Private _Sfondo As Color = Color.Empty

        Public Sub New()
            AddHandler Appearance.Changed, Sub() Mostra()
            AddHandler AppearanceDisabled.Changed, Sub() Mostra()
        End Sub

        Private Sub Mostra()
            Appearance.ApplicaA(Me)
            If Appearance.Options.UseBackColor Then _Sfondo = BackColor
            If Appearance.Options.UseTextOptions Then TextAlign = Appearance.TextOptions.Allineamento(ContentAlignment.MiddleCenter)
            ' Only the back colour is taken from AppearanceDisabled in this stub, and its fore
            ' colour and font are ignored, though DevExpress applies them to a disabled button.
            If Not Enabled AndAlso AppearanceDisabled.Options.UseBackColor Then BackColor = AppearanceDisabled.BackColor
        End Sub

        Protected Overrides Sub OnEnabledChanged(e As EventArgs)
            MyBase.OnEnabledChanged(e)
            If AppearanceDisabled.Options.UseBackColor Then
                If Enabled Then
                    If Not _Sfondo.IsEmpty Then BackColor = _Sfondo
                Else
                    BackColor = AppearanceDisabled.BackColor
                End If
            End If
        End Sub

        Public Property ImageLocation As ImageLocation
            Get
                Return _ImageLocation
            End Get
            Set(value As ImageLocation)
                _ImageLocation = value
                Select Case value
                    Case ImageLocation.MiddleLeft, ImageLocation.BeforeText
                        ImageAlign = ContentAlignment.MiddleLeft : TextImageRelation = TextImageRelation.ImageBeforeText
                    Case ImageLocation.MiddleRight, ImageLocation.AfterText
                        ImageAlign = ContentAlignment.MiddleRight : TextImageRelation = TextImageRelation.TextBeforeImage
                    Case ImageLocation.TopCenter, ImageLocation.AboveText
                        ImageAlign = ContentAlignment.TopCenter : TextImageRelation = TextImageRelation.ImageAboveText
                    Case ImageLocation.BottomCenter, ImageLocation.BelowText
                        ImageAlign = ContentAlignment.BottomCenter : TextImageRelation = TextImageRelation.TextAboveImage
                    Case ImageLocation.TopLeft : ImageAlign = ContentAlignment.TopLeft
                    Case ImageLocation.TopRight : ImageAlign = ContentAlignment.TopRight
                    Case ImageLocation.BottomLeft : ImageAlign = ContentAlignment.BottomLeft
                    Case ImageLocation.BottomRight : ImageAlign = ContentAlignment.BottomRight
                    Case Else : ImageAlign = ContentAlignment.MiddleCenter : TextImageRelation = TextImageRelation.Overlay
                End Select
            End Set
        End Property

        ''' <summary>False: the button is skipped by the Tab key.</summary>
        Public Property AllowFocus As Boolean
            Get
                Return _AllowFocus
            End Get
            Set(value As Boolean)
                ' Only TabStop changes here, so a click still gives the button focus, while in
                ' DevExpress a button with AllowFocus False takes no focus when clicked either.
                _AllowFocus = value : TabStop = value
            End Set
        End Property

        Public Property ButtonStyle As BorderStyles
            Get
                Return _ButtonStyle
            End Get
            Set(value As BorderStyles)
                _ButtonStyle = value
                FlatStyle = If(value = BorderStyles.Default, FlatStyle.Standard, FlatStyle.Flat)
                FlatAppearance.BorderSize = If(value = BorderStyles.NoBorder, 0, 1)
            End Set
        End Property
    End Class

    ''' <summary>A Label showing its Appearance (font, colours, alignment) and auto-size mode.</summary>
    Public Class LabelControl
        Inherits Label
        Public ReadOnly Property Appearance As New AppearanceObject
        Public ReadOnly Property LookAndFeel As New DevExpress.LookAndFeel.UserLookAndFeel
        Private _AutoSizeMode As LabelAutoSizeMode
        Private Shared _Suggerimenti As ToolTip
        Private _ToolTip As String = ""

        Public Sub New()
            AutoSize = True
            AddHandler Appearance.Changed, Sub() Mostra()
        End Sub

        Protected Overridable Sub Mostra()
            Appearance.ApplicaA(Me)
            TextAlign = Appearance.TextOptions.Allineamento(ContentAlignment.TopLeft)
            AutoEllipsis = Appearance.TextOptions.Trimming = Trimming.EllipsisCharacter
            AdattaAltezza()
        End Sub

        Public Property AutoSizeMode As LabelAutoSizeMode
            Get
                Return _AutoSizeMode
            End Get
            Set(value As LabelAutoSizeMode)
                _AutoSizeMode = value
                AutoSize = (value = LabelAutoSizeMode.Default OrElse value = LabelAutoSizeMode.Horizontal)
                AdattaAltezza()
            End Set
        End Property

        ''' <summary>Vertical mode: the width stays, the height follows the wrapped text.</summary>
        Private Sub AdattaAltezza()
            If _AutoSizeMode <> LabelAutoSizeMode.Vertical OrElse Width <= 0 OrElse Dock = DockStyle.Fill Then Return
            Dim h As Integer = TextRenderer.MeasureText(Text, Font, New Size(Width, Integer.MaxValue), TextFormatFlags.WordBreak).Height + Padding.Vertical
            If h <> Height Then Height = h
        End Sub

        Protected Overrides Sub OnTextChanged(e As EventArgs)
            MyBase.OnTextChanged(e) : AdattaAltezza()
        End Sub
        Protected Overrides Sub OnResize(e As EventArgs)
            MyBase.OnResize(e) : AdattaAltezza()
        End Sub

        Public Property ToolTip As String
            Get
                Return _ToolTip
            End Get
            Set(value As String)
                _ToolTip = value
                If _Suggerimenti Is Nothing Then _Suggerimenti = New ToolTip
                _Suggerimenti.SetToolTip(Me, value)
            End Set
        End Property
    End Class

    ''' <summary>Appearance of a hyperlink label: also the link colour.</summary>
    Public Class HyperlinkAppearance
        Inherits AppearanceObject
        Private _LinkColor As Color
        Public Property LinkColor As Color
            Get
                Return _LinkColor
            End Get
            Set(value As Color)
                _LinkColor = value : OnChanged()
            End Set
        End Property
    End Class

    ''' <summary>A label drawn as a link (link colour, hand cursor); a click raises Click.</summary>
    Public Class HyperlinkLabelControl
        Inherits LabelControl
        Public Shadows ReadOnly Property Appearance As New HyperlinkAppearance
        Private _BorderStyle As BorderStyles

        Public Sub New()
            Cursor = Cursors.Hand
            ForeColor = Color.FromArgb(0, 102, 204)
            AddHandler Appearance.Changed, Sub()
                                               Appearance.ApplicaA(Me)
                                               TextAlign = Appearance.TextOptions.Allineamento(ContentAlignment.TopLeft)
                                               If Not Appearance.LinkColor.IsEmpty Then ForeColor = Appearance.LinkColor
                                           End Sub
        End Sub

        Public Shadows Property BorderStyle As BorderStyles
            Get
                Return _BorderStyle
            End Get
            Set(value As BorderStyles)
                _BorderStyle = value
                MyBase.BorderStyle = If(value = BorderStyles.NoBorder OrElse value = BorderStyles.Default, System.Windows.Forms.BorderStyle.None, System.Windows.Forms.BorderStyle.FixedSingle)
            End Set
        End Property
    End Class

    ''' <summary>A Panel with Appearance (back colour) and a border style.</summary>
    Public Class PanelControl
        Inherits Panel
        Implements ISupportInitialize
        Public ReadOnly Property Appearance As New AppearanceObject
        Public ReadOnly Property LookAndFeel As New DevExpress.LookAndFeel.UserLookAndFeel
        Private _BorderStyle As BorderStyles

        Public Sub New()
            MyBase.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
            AddHandler Appearance.Changed, Sub() Appearance.ApplicaA(Me)
        End Sub

        Public Shadows Property BorderStyle As BorderStyles
            Get
                Return _BorderStyle
            End Get
            Set(value As BorderStyles)
                _BorderStyle = value
                MyBase.BorderStyle = If(value = BorderStyles.NoBorder, System.Windows.Forms.BorderStyle.None, System.Windows.Forms.BorderStyle.FixedSingle)
            End Set
        End Property

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    ''' <summary>A GroupBox; its caption takes AppearanceCaption's font.</summary>
    Public Class GroupControl
        Inherits GroupBox
        Implements ISupportInitialize
        Public ReadOnly Property AppearanceCaption As New AppearanceObject
        Public ReadOnly Property LookAndFeel As New DevExpress.LookAndFeel.UserLookAndFeel

        Public Sub New()
            AddHandler AppearanceCaption.Changed, Sub() Invalidate()
        End Sub

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            ' With UseFont off the plain GroupBox caption is drawn, so AppearanceCaption's fore
            ' colour takes effect only together with its font, while DevExpress applies each
            ' caption option on its own.
            If Not AppearanceCaption.Options.UseFont Then
                MyBase.OnPaint(e) : Return
            End If
            Dim t As String = Text
            Dim r As Rectangle = ClientRectangle
            Dim h As Integer = AppearanceCaption.Font.Height
            ControlPaint.DrawBorder(e.Graphics, New Rectangle(0, h \ 2, r.Width, r.Height - h \ 2), SystemColors.ControlDark, ButtonBorderStyle.Solid)
            Dim sz As Size = TextRenderer.MeasureText(t, AppearanceCaption.Font)
            e.Graphics.FillRectangle(New SolidBrush(BackColor), 6, 0, sz.Width, h)
            TextRenderer.DrawText(e.Graphics, t, AppearanceCaption.Font, New Point(6, 0), If(AppearanceCaption.Options.UseForeColor, AppearanceCaption.ForeColor, ForeColor))
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    ''' <summary>A scrolling Panel (AutoScroll on).</summary>
    Public Class XtraScrollableControl
        Inherits Panel
        Public ReadOnly Property Appearance As New AppearanceObject
        Public ReadOnly Property LookAndFeel As New DevExpress.LookAndFeel.UserLookAndFeel
        ''' <summary>False: focusing a child does not scroll it into view.</summary>
        Public Property AlwaysScrollActiveControlIntoView As Boolean = True

        Public Sub New()
            AutoScroll = True
            AddHandler Appearance.Changed, Sub() Appearance.ApplicaA(Me)
        End Sub

        Protected Overrides Function ScrollToControl(activeControl As Control) As Point
            If Not AlwaysScrollActiveControlIntoView Then Return AutoScrollPosition
            Return MyBase.ScrollToControl(activeControl)
        End Function
    End Class

    ''' <summary>Shows the barcode's text (no bars are drawn here); Symbology keeps the generator given.</summary>
    Public Class BarCodeControl
        Inherits Control
        Public Property Symbology As Object
        ''' <summary>
        ''' AutoModule is stored but unused in this stub, while in DevExpress it sizes the bar
        ''' module so the barcode fits the control.
        ''' </summary>
        Public Property AutoModule As Boolean
        Public Property BorderStyle As BorderStyles

        Public Sub New()
            SetStyle(ControlStyles.ResizeRedraw Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.AllPaintingInWmPaint, True)
            BackColor = Color.White
        End Sub

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            TextRenderer.DrawText(e.Graphics, Text, Font, ClientRectangle, ForeColor, TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter Or TextFormatFlags.WordBreak)
            If BorderStyle <> BorderStyles.NoBorder Then ControlPaint.DrawBorder(e.Graphics, ClientRectangle, Color.Gray, ButtonBorderStyle.Solid)
        End Sub

        Protected Overrides Sub OnTextChanged(e As EventArgs)
            MyBase.OnTextChanged(e) : Invalidate()
        End Sub
    End Class

    ''' <summary>A TrackBar whose value is EditValue (a zoom percentage).</summary>
    Public Class ZoomTrackBarControl
        Inherits TrackBar
        Public Event EditValueChanged As EventHandler
        Public Sub New()
            Maximum = 400 : Minimum = 10 : Value = 100 : TickFrequency = 10
        End Sub
        Public Property EditValue As Object
            Get
                Return Value
            End Get
            Set(v As Object)
                Value = Math.Max(Minimum, Math.Min(Maximum, CInt(v)))
            End Set
        End Property
        Protected Overrides Sub OnValueChanged(e As EventArgs)
            MyBase.OnValueChanged(e)
            RaiseEvent EditValueChanged(Me, e)
        End Sub
    End Class

End Namespace
