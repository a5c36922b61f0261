' Stand-in for DevExpress XtraBars.Alerter (can't be had here): small notice windows, with only what
' Zenrerex calls. Written from the program's own uses; an alert is a borderless Form at the bottom
' right of the screen that closes itself.
Imports System.Collections.ObjectModel
Imports DevExpress.Utils

Namespace DevExpress.XtraBars.Alerter

    Public Enum AlertFormShowingEffect
        FadeIn = 0
        SlideHorizontal = 1
        SlideVertical = 2
        MoveHorizontal = 3
        MoveVertical = 4
    End Enum

    ''' <summary>An image button of the alert window (shown only).</summary>
    Public Class AlertButton
        Public Property Name As String = ""
        Public Property Hint As String = ""
        Public Property Image As Image
        Public Property Visible As Boolean = True
    End Class

    Public Class AlertButtonCollection
        Inherits Collection(Of AlertButton)
    End Class

    ''' <summary>What an alert was shown with.</summary>
    Public Class AlertInfo
        Public Property Caption As String
        Public Property Text As String
        Public Property HotTrackedText As String
        Public Property Image As Image
        Public Property Tag As Object
    End Class

    ''' <summary>The notice window.</summary>
    Public Class AlertForm
        Inherits Form
        Public ReadOnly Property Info As AlertInfo
        ''' <summary>
        ''' Every alert closes seven seconds after it is shown, and nothing here can change that
        ''' delay, whereas DevExpress AlertControl takes it from its AutoFormDelay property.
        ''' </summary>
        Private ReadOnly _Timer As New Timer With {.Interval = 7000}

        Public Sub New(info As AlertInfo)
            Me.Info = info
            FormBorderStyle = FormBorderStyle.None : ShowInTaskbar = False : TopMost = True
            StartPosition = FormStartPosition.Manual : Size = New Size(300, 100) : BackColor = Color.White
            AddHandler _Timer.Tick, Sub() Close()
        End Sub

        Public Property OpacityLevel As Double
            Get
                Return Opacity
            End Get
            Set(value As Double)
                Opacity = Math.Max(0.1, Math.Min(1, value))
            End Set
        End Property

        Protected Overrides ReadOnly Property ShowWithoutActivation As Boolean
            Get
                Return True
            End Get
        End Property

        Protected Overrides Sub OnShown(e As EventArgs)
            MyBase.OnShown(e)
            Dim area = Screen.PrimaryScreen.WorkingArea
            ' Each alert is placed in the same corner of the primary screen, so a second alert
            ' covers the first; DevExpress stacks open alerts one above another.
            Location = New Point(area.Right - Width - 8, area.Bottom - Height - 8)
            _Timer.Start()
        End Sub

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            ControlPaint.DrawBorder(e.Graphics, ClientRectangle, Color.Gray, ButtonBorderStyle.Solid)
        End Sub

        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing Then _Timer.Dispose()
            MyBase.Dispose(disposing)
        End Sub
    End Class

    Public Class AlertFormEventArgs
        Inherits EventArgs
        Public ReadOnly Property AlertForm As AlertForm
        Public Sub New(f As AlertForm)
            AlertForm = f
        End Sub
    End Class

    Public Class AlertClickEventArgs
        Inherits EventArgs
        Public ReadOnly Property AlertForm As AlertForm
        Public Sub New(f As AlertForm)
            AlertForm = f
        End Sub
    End Class

    ''' <summary>Shows alerts; a click on one raises AlertClick with what it was shown with.</summary>
    Public Class AlertControl
        Inherits System.ComponentModel.Component

        Public ReadOnly Property Buttons As New AlertButtonCollection
        Public ReadOnly Property LookAndFeel As New DevExpress.LookAndFeel.UserLookAndFeel
        Public ReadOnly Property AppearanceCaption As New AppearanceObject
        Public ReadOnly Property AppearanceText As New AppearanceObject
        Public ReadOnly Property AppearanceHotTrackedText As New AppearanceObject
        ''' <summary>
        ''' AutoHeight and FormShowingEffect are only stored here: the form stays 300 by 100 pixels
        ''' and appears at once, with no fade or slide.
        ''' </summary>
        Public Property AutoHeight As Boolean
        Public Property FormShowingEffect As AlertFormShowingEffect

        Public Event BeforeFormShow(sender As Object, e As AlertFormEventArgs)
        Public Event AlertClick(sender As Object, e As AlertClickEventArgs)

        Public Sub New()
        End Sub
        Public Sub New(container As System.ComponentModel.IContainer)
            If container IsNot Nothing Then container.Add(Me)
        End Sub

        ''' <summary>
        ''' The owner and the hot-tracked text are ignored, and clicking a Buttons image raises
        ''' nothing, unlike DevExpress, which raises ButtonClick.
        ''' </summary>
        Public Sub Show(owner As Form, caption As String, text As String, hotTrackedText As String, image As Image, tag As Object)
            Dim f As New AlertForm(New AlertInfo With {.Caption = caption, .Text = text, .HotTrackedText = hotTrackedText, .Image = image, .Tag = tag})
            Dim img As New PictureBox With {.Image = image, .SizeMode = PictureBoxSizeMode.Zoom, .Dock = DockStyle.Left, .Width = 64, .Margin = New Padding(8)}
            Dim titolo As New Label With {.Text = caption, .Dock = DockStyle.Top, .Height = 24, .Font = If(AppearanceCaption.Options.UseFont, AppearanceCaption.Font, New Font(f.Font, FontStyle.Bold))}
            Dim testo As New Label With {.Text = text, .Dock = DockStyle.Fill}
            If AppearanceText.Options.UseFont Then testo.Font = AppearanceText.Font
            Dim chiudi As New Label With {.Text = "×", .Dock = DockStyle.Right, .Width = 20, .Cursor = Cursors.Hand, .TextAlign = ContentAlignment.TopCenter}
            AddHandler chiudi.Click, Sub() f.Close()
            Dim barra As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .Height = 24, .FlowDirection = FlowDirection.RightToLeft}
            Dim tip As New ToolTip
            For Each b In Buttons.Where(Function(x) x.Visible)
                Dim pb As New PictureBox With {.Image = b.Image, .Size = New Size(20, 20), .SizeMode = PictureBoxSizeMode.Zoom}
                tip.SetToolTip(pb, b.Hint)
                barra.Controls.Add(pb)
            Next
            Dim corpo As New Panel With {.Dock = DockStyle.Fill, .Padding = New Padding(6)}
            corpo.Controls.Add(testo) : corpo.Controls.Add(titolo)
            f.Controls.Add(corpo) : f.Controls.Add(barra) : f.Controls.Add(chiudi) : f.Controls.Add(img)
            For Each c As Control In {testo, titolo, img, corpo}
                AddHandler c.Click, Sub() RaiseEvent AlertClick(Me, New AlertClickEventArgs(f))
            Next
            AddHandler f.FormClosed, Sub() tip.Dispose()
            RaiseEvent BeforeFormShow(Me, New AlertFormEventArgs(f))
            f.Show()
        End Sub
    End Class

End Namespace
