' Stand-in for DevExpress (can't be had here): XtraGauges, only what Zenrerex calls. The components keep the
' values the code sets; a circular gauge is drawn plainly: its range bar's value as an arc and its labels.
Imports System.ComponentModel
Imports DevExpress.XtraGauges.Core.Base
Imports DevExpress.XtraGauges.Core.Drawing
Imports DevExpress.XtraGauges.Win.Base
Imports DevExpress.XtraGauges.Win.Gauges.Circular

Namespace DevExpress.XtraGauges.Core.Model
    Public Enum TickmarkShapeType
        [Default] = 0
        Style67 = 67
        Style68 = 68
    End Enum
    Public Enum LabelOrientation
        [Default] = 0
        LeftToRight = 1
    End Enum
End Namespace

Namespace DevExpress.XtraGauges.Core.Base
    Public Structure PointF2D
        Public X, Y As Single
        Public Sub New(x As Single, y As Single)
            Me.X = x : Me.Y = y
        End Sub
    End Structure

    ''' <summary>Base of the gauge parts: repaints the gauge when a shown value changes.</summary>
    Public Class ParteIndicatore
        Implements ISupportInitialize
        Friend Gauge As CircularGauge
        Public Property Name As String = ""
        Public Property ZOrder As Integer
        Protected Sub Ridisegna()
            If Gauge IsNot Nothing AndAlso Gauge.Owner IsNot Nothing Then Gauge.Owner.Invalidate()
        End Sub
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class
End Namespace

Namespace DevExpress.XtraGauges.Core.Drawing
    ''' <summary>A colour given as "Color:Name", "Color:#RRGGBB" or a Color.</summary>
    Public Class SolidBrushObject
        Public ReadOnly Property Color As Color
        Public Sub New(colore As Object)
            If TypeOf colore Is Color Then Color = CType(colore, Color) : Return
            Dim s As String = Convert.ToString(colore).Replace("Color:", "")
            Try
                Color = ColorTranslator.FromHtml(s)
            Catch ex As Exception
                Color = Color.Black
            End Try
        End Sub
    End Class
    Public Class BaseShapeAppearance
        Public Property ContentBrush As SolidBrushObject
        Public Property BorderBrush As SolidBrushObject
    End Class
    Public Class BaseTextAppearance
        Public Property Font As Font
        Public Property TextBrush As SolidBrushObject
    End Class
End Namespace

Namespace DevExpress.XtraGauges.Base
    Public Interface IGauge
    End Interface
End Namespace

Namespace DevExpress.XtraGauges.Win.Base
    Public Class LabelComponent
        Inherits ParteIndicatore
        Private _Text As String = ""
        Public ReadOnly Property AppearanceText As New BaseTextAppearance
        Public Property Position As New PointF2D(125, 125)
        Public Property Size As SizeF = New SizeF(100, 30)
        Public Property UseColorScheme As Boolean
        Public Property Text As String
            Get
                Return _Text
            End Get
            Set(value As String)
                _Text = value : Ridisegna()
            End Set
        End Property
    End Class
End Namespace

Namespace DevExpress.XtraGauges.Win.Gauges.Circular
    Public Class Tickmark
        Public Property FormatString As String = ""
        Public Property ShapeOffset As Single
        Public Property ShapeType As DevExpress.XtraGauges.Core.Model.TickmarkShapeType
        Public Property TextOrientation As DevExpress.XtraGauges.Core.Model.LabelOrientation
    End Class

    Public Class ArcScaleComponent
        Inherits ParteIndicatore
        Public ReadOnly Property AppearanceMajorTickmark As New BaseShapeAppearance
        Public ReadOnly Property AppearanceMinorTickmark As New BaseShapeAppearance
        Public ReadOnly Property AppearanceTickmarkText As New BaseTextAppearance
        Public ReadOnly Property MajorTickmark As New Tickmark
        Public ReadOnly Property MinorTickmark As New Tickmark
        Public Property Center As New PointF2D(125, 125)
        Public Property StartAngle As Single = -240
        Public Property EndAngle As Single = 60
        Public Property MinValue As Single
        Public Property MaxValue As Single = 100
        Public Property MajorTickCount As Integer
        Public Property MinorTickCount As Integer
        Public Property Value As Single
    End Class

    Public Class ArcScaleRangeBarComponent
        Inherits ParteIndicatore
        Private _Value As Single?
        Public ReadOnly Property AppearanceRangeBar As New BaseShapeAppearance
        Public Property ArcScale As ArcScaleComponent
        Public Property ShowBackground As Boolean
        Public Property StartOffset As Single
        Public Property Value As Single?
            Get
                Return _Value
            End Get
            Set(value As Single?)
                _Value = value : Ridisegna()
            End Set
        End Property
    End Class

    Public Class ListaParti(Of T As ParteIndicatore)
        Inherits List(Of T)
        Friend Gauge As CircularGauge
        Public Shadows Sub AddRange(parti As IEnumerable(Of T))
            For Each p In parti : p.Gauge = Gauge : Add(p) : Next
        End Sub
    End Class

    Public Class CircularGauge
        Inherits ParteIndicatore
        Implements DevExpress.XtraGauges.Base.IGauge
        Friend Owner As Control
        Public Property Bounds As Rectangle
        Public ReadOnly Property Labels As New ListaParti(Of LabelComponent) With {.Gauge = Me}
        Public ReadOnly Property RangeBars As New ListaParti(Of ArcScaleRangeBarComponent) With {.Gauge = Me}
        Public ReadOnly Property Scales As New ListaParti(Of ArcScaleComponent) With {.Gauge = Me}

        ''' <summary>Draws the range bars as arcs on their scale (model space 250 x 250) and the labels.</summary>
        Friend Sub Disegna(g As Graphics, area As Rectangle)
            ' Bounds.Left and Bounds.Top are used as insets on every side, and the width and
            ' height of Bounds are not used. In XtraGauges, Bounds is the gauge's own rectangle
            ' inside the control.
            If Bounds.Width > 0 Then area.Inflate(-Bounds.Left, -Bounds.Top)
            Dim k As Single = Math.Min(area.Width, area.Height) / 250.0F
            Dim o As New PointF(area.Left + (area.Width - 250 * k) / 2, area.Top + (area.Height - 250 * k) / 2)
            g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
            ' Only range bars and labels are painted. Scale tickmarks, tick text, the scale's
            ' Value and the ColorScheme are kept but never drawn, unlike XtraGauges, which renders
            ' scales with their tickmarks.
            For Each b In RangeBars
                Dim s = If(b.ArcScale, Scales.FirstOrDefault())
                If s Is Nothing Then Continue For
                Dim raggio As Single = (125 - b.StartOffset / 2 - 10) * k, ampiezza = s.EndAngle - s.StartAngle
                Dim r As New RectangleF(o.X + s.Center.X * k - raggio, o.Y + s.Center.Y * k - raggio, raggio * 2, raggio * 2)
                Using p As New Pen(Color.Gainsboro, 14 * k)
                    If b.ShowBackground Then g.DrawArc(p, r, s.StartAngle, ampiezza)
                    Dim frazione As Single = Math.Max(0, Math.Min(1, (b.Value.GetValueOrDefault() - s.MinValue) / Math.Max(0.0001F, s.MaxValue - s.MinValue)))
                    p.Color = If(b.AppearanceRangeBar.ContentBrush Is Nothing, Color.Red, b.AppearanceRangeBar.ContentBrush.Color)
                    If frazione > 0 Then g.DrawArc(p, r, s.StartAngle, ampiezza * frazione)
                End Using
            Next
            For Each l In Labels
                Dim f As Font = If(l.AppearanceText.Font, Control.DefaultFont)
                Dim c As Color = If(l.AppearanceText.TextBrush Is Nothing, Color.Black, l.AppearanceText.TextBrush.Color)
                Using b As New SolidBrush(c), sf As New StringFormat With {.Alignment = StringAlignment.Center, .LineAlignment = StringAlignment.Center}
                    g.DrawString(l.Text, New Font(f.FontFamily, Math.Max(6, f.Size * k), f.Style), b, o.X + l.Position.X * k, o.Y + l.Position.Y * k, sf)
                End Using
            Next
        End Sub
    End Class
End Namespace

Namespace DevExpress.XtraGauges.Win
    Public Class ColorScheme
        Public Property Color As Color
    End Class

    Public Class GaugeCollection
        Inherits List(Of DevExpress.XtraGauges.Base.IGauge)
        Friend Owner As Control
        Public Shadows Sub AddRange(gauges As IEnumerable(Of DevExpress.XtraGauges.Base.IGauge))
            For Each g In gauges
                If TypeOf g Is CircularGauge Then CType(g, CircularGauge).Owner = Owner
                Add(g)
            Next
        End Sub
    End Class

    Public Class GaugeControl
        Inherits Control
        Implements ISupportInitialize
        Public ReadOnly Property Gauges As New GaugeCollection
        Public ReadOnly Property ColorScheme As New ColorScheme
        Public ReadOnly Property LookAndFeel As New DevExpress.LookAndFeel.UserLookAndFeel
        Public Property BorderStyle As DevExpress.XtraEditors.Controls.BorderStyles
        Public Sub New()
            Gauges.Owner = Me
            SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw Or ControlStyles.UserPaint, True)
        End Sub
        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            For Each g In Gauges.OfType(Of CircularGauge)()
                g.Disegna(e.Graphics, ClientRectangle)
            Next
        End Sub
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class
End Namespace
