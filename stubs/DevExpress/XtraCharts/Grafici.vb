' Stand-in for DevExpress (can't be had here): XtraCharts, only what Zenrerex calls. The chart draws its
' series itself (pie, line, or bars by default) from their points or their DataSource rows; Mono's
' DataVisualization Chart paints nothing, so it is not used.
Imports System.ComponentModel
Imports System.Collections.ObjectModel
Imports DevExpress.Utils

Namespace DevExpress.XtraCharts

    Public Enum ScaleType
        Qualitative = 0
        Numerical = 1
        DateTime = 2
        Auto = 3
    End Enum
    Public Enum LegendAlignmentHorizontal
        LeftOutside = 0
        Left = 1
        Center = 2
        Right = 3
        RightOutside = 4
    End Enum
    Public Enum PieSeriesLabelPosition
        Inside = 0
        Outside = 1
        TwoColumns = 2
        Radial = 3
    End Enum

    Public Class BorderOptions
        Public Property Visibility As DefaultBoolean = DefaultBoolean.Default
        Public Property Color As Color
    End Class
    Public Class Legend
        Public Property AlignmentHorizontal As LegendAlignmentHorizontal = LegendAlignmentHorizontal.RightOutside
        Public Property Visibility As DefaultBoolean = DefaultBoolean.Default
    End Class
    Public Class MarkerOptions
        Public Property Visible As Boolean = True
    End Class

    Public Class SeriesLabelBase
        Implements ISupportInitialize
        Public Property Visible As Boolean = True
        Public Property TextPattern As String = ""
        Public Property BackColor As Color
        Public Property Font As Font
        Public ReadOnly Property Border As New BorderOptions
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class
    Public Class PieSeriesLabel
        Inherits SeriesLabelBase
        Public Property ColumnIndent As Integer
        Public Property LineLength As Integer
        Public Property Position As PieSeriesLabelPosition
    End Class

    Public Class SeriesViewBase
        Implements ISupportInitialize
        Public Property Color As Color
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class
    Public Class PieSeriesView
        Inherits SeriesViewBase
        Public ReadOnly Property Border As New BorderOptions
        Public Property Rotation As Integer
        Public Property RuntimeExploding As Boolean
    End Class
    Public Class LineSeriesView
        Inherits SeriesViewBase
        Public ReadOnly Property LineMarkerOptions As New MarkerOptions
    End Class

    Public Class SeriesPoint
        Public Property Argument As Object
        Public Property Values As Object()
        Public Property Color As Color
        Public Sub New(argomento As Object, valori As Object(), id As Integer)
            Argument = argomento : Values = valori
        End Sub
        Public Property ColorSerializable As String
            Get
                Return ColorTranslator.ToHtml(Color)
            End Get
            Set(value As String)
                Color = ColorTranslator.FromHtml(value)
            End Set
        End Property
    End Class

    ''' <summary>Collection that repaints its chart whenever it changes.</summary>
    Public Class ListaGrafico(Of T)
        Inherits Collection(Of T)
        Friend Cambiato As Action
        Protected Overrides Sub InsertItem(i As Integer, item As T)
            MyBase.InsertItem(i, item) : Cambiato?.Invoke()
        End Sub
        Protected Overrides Sub RemoveItem(i As Integer)
            MyBase.RemoveItem(i) : Cambiato?.Invoke()
        End Sub
        Protected Overrides Sub ClearItems()
            MyBase.ClearItems() : Cambiato?.Invoke()
        End Sub
        Public Sub AddRange(elementi As IEnumerable(Of T))
            For Each e In elementi : Add(e) : Next
        End Sub
    End Class

    Public Class Series
        Implements ISupportInitialize
        Friend Owner As ChartControl
        Public Property Name As String = ""
        Public Property LegendText As String = ""
        Public Property LegendTextPattern As String = ""
        Public Property DataSource As Object
        Public Property ArgumentDataMember As String = ""
        Public ReadOnly Property ValueDataMembers As String() = {""}
        Public Property ArgumentScaleType As ScaleType = ScaleType.Auto
        Public Property ValueScaleType As ScaleType = ScaleType.Numerical
        Public Property Label As SeriesLabelBase = New SeriesLabelBase
        Public Property View As SeriesViewBase = New SeriesViewBase
        Public ReadOnly Property Points As New ListaGrafico(Of SeriesPoint)
        Public Sub New()
            Points.Cambiato = Sub() Owner?.Invalidate()
        End Sub

        ''' <summary>(argument, value, colour) of each point: from DataSource rows if bound, else Points.</summary>
        Friend Function Punti() As List(Of Tuple(Of Object, Double, Color))
            Dim l As New List(Of Tuple(Of Object, Double, Color))
            ' Only a DataTable is read as a bound source in this stub, and only its first value
            ' column, while DevExpress series also bind lists and other sources and can take
            ' several value members.
            Dim t = TryCast(DataSource, DataTable)
            If t IsNot Nothing AndAlso t.Columns.Contains(ValueDataMembers(0)) Then
                For Each r As DataRow In t.Rows
                    Dim a As Object = If(t.Columns.Contains(ArgumentDataMember), r(ArgumentDataMember), l.Count + 1)
                    l.Add(Tuple.Create(a, Numero(r(ValueDataMembers(0))), Color.Empty))
                Next
                If ArgumentScaleType <> ScaleType.Qualitative Then l = l.OrderBy(Function(x) If(TypeOf x.Item1 Is IComparable AndAlso Not IsDBNull(x.Item1), x.Item1, 0)).ToList()
            Else
                For Each p In Points
                    l.Add(Tuple.Create(p.Argument, If(p.Values Is Nothing OrElse p.Values.Length = 0, 0, Numero(p.Values(0))), p.Color))
                Next
            End If
            Return l
        End Function
        Private Shared Function Numero(o As Object) As Double
            Dim d As Double
            If o Is Nothing OrElse IsDBNull(o) Then Return 0
            Return If(Double.TryParse(Convert.ToString(o), d), d, 0)
        End Function
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    Public Class SeriesTemplate
        Public Property Label As SeriesLabelBase
        Public Property View As SeriesViewBase
    End Class

    Public Class ChartControl
        Inherits Control
        Implements ISupportInitialize

        ''' <summary>
        ''' PaletteName and AppearanceNameSerializable are only stored in this stub, and series
        ''' colours always come from this fixed array, while in DevExpress PaletteName picks the
        ''' palette the series are coloured from.
        ''' </summary>
        Private Shared ReadOnly Tavolozza As Color() = {Color.SteelBlue, Color.DarkOrange, Color.SeaGreen, Color.IndianRed, Color.MediumPurple, Color.Goldenrod, Color.Teal, Color.HotPink, Color.SlateGray, Color.YellowGreen}
        Public ReadOnly Property Series As New ListaGrafico(Of Series)
        Public ReadOnly Property SeriesTemplate As New SeriesTemplate
        Public ReadOnly Property BorderOptions As New BorderOptions
        Public ReadOnly Property Legend As New Legend
        Public ReadOnly Property LookAndFeel As New DevExpress.LookAndFeel.UserLookAndFeel
        Public Property AppearanceNameSerializable As String = ""
        Public Property PaletteName As String = ""

        Public Sub New()
            SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw Or ControlStyles.UserPaint, True)
            BackColor = Color.White
            Series.Cambiato = Sub()
                                  For Each s In Series : s.Owner = Me : Next
                                  Invalidate()
                              End Sub
        End Sub

        Public Property SeriesSerializable As Series()
            Get
                Return Series.ToArray()
            End Get
            Set(value As Series())
                Series.Clear() : Series.AddRange(value)
            End Set
        End Property

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            Dim g = e.Graphics
            g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
            If BorderOptions.Visibility <> DefaultBoolean.False Then g.DrawRectangle(Pens.Silver, 0, 0, Width - 1, Height - 1)
            Dim dati = Series.Select(Function(s) Tuple.Create(s, s.Punti())).Where(Function(x) x.Item2.Count > 0).ToList()
            If dati.Count = 0 Then Return
            ' Legend.AlignmentHorizontal is ignored in this stub and the legend always sits to the
            ' right of the plot area, unlike DevExpress, which places it as that setting says.
            Dim legenda As Boolean = Legend.Visibility <> DefaultBoolean.False
            Dim area As New Rectangle(50, 15, Math.Max(10, Width - If(legenda, 200, 70)), Math.Max(10, Height - 45))
            ' Only the first series is drawn when its view is a pie, and the other series are
            ' dropped, while DevExpress draws each pie series as a pie of its own.
            If TypeOf If(dati(0).Item1.View, SeriesTemplate.View) Is PieSeriesView Then
                DisegnaTorta(g, dati(0).Item1, dati(0).Item2, area) : Return
            End If
            Dim massimo As Double = Math.Max(0, dati.Max(Function(x) x.Item2.Max(Function(p) p.Item2)))
            Dim minimo As Double = Math.Min(0, dati.Min(Function(x) x.Item2.Min(Function(p) p.Item2)))
            If massimo = minimo Then massimo = minimo + 1
            Dim yDi = Function(v As Double) CSng(area.Bottom - (v - minimo) / (massimo - minimo) * area.Height)
            g.DrawLine(Pens.Gray, area.Left, area.Top, area.Left, area.Bottom)
            g.DrawLine(Pens.Gray, area.Left, yDi(0), area.Right, yDi(0))
            For i = 0 To 4
                Dim v = minimo + (massimo - minimo) * i / 4
                g.DrawString(v.ToString("G4"), Font, Brushes.Gray, 2, yDi(v) - 7)
            Next
            Dim n As Integer = dati.Max(Function(x) x.Item2.Count), barre = dati.Where(Function(x) Not TypeOf x.Item1.View Is LineSeriesView).ToList()
            ' Points are spaced evenly by their index whatever ArgumentScaleType says, which in
            ' this stub only decides whether Punti sorts them, while DevExpress places numeric and
            ' date arguments along a scaled axis.
            Dim passo As Single = area.Width / Math.Max(1, n)
            ' No point labels are drawn for bar or line series in this stub, whatever the series
            ' Label says, unlike DevExpress, which shows them when the label is visible.
            For si = 0 To dati.Count - 1
                Dim s = dati(si).Item1, pts = dati(si).Item2
                Dim c As Color = If(s.View IsNot Nothing AndAlso Not s.View.Color.IsEmpty, s.View.Color, Tavolozza(si Mod Tavolozza.Length))
                If TypeOf s.View Is LineSeriesView Then
                    Dim punti = pts.Select(Function(p, i) New PointF(area.Left + passo * (i + 0.5F), yDi(p.Item2))).ToArray()
                    Using pen As New Pen(c, 2)
                        If punti.Length > 1 Then g.DrawLines(pen, punti) Else g.FillEllipse(New SolidBrush(c), punti(0).X - 3, punti(0).Y - 3, 6, 6)
                    End Using
                Else
                    Dim bi = barre.IndexOf(dati(si)), lb As Single = passo * 0.8F / Math.Max(1, barre.Count)
                    For i = 0 To pts.Count - 1
                        Dim y0 = yDi(0), y1 = yDi(pts(i).Item2)
                        Using b As New SolidBrush(If(pts(i).Item3.IsEmpty, c, pts(i).Item3))
                            g.FillRectangle(b, area.Left + passo * i + passo * 0.1F + bi * lb, Math.Min(y0, y1), lb, Math.Abs(y1 - y0))
                        End Using
                    Next
                End If
                If legenda Then
                    g.FillRectangle(New SolidBrush(c), area.Right + 15, area.Top + si * 18, 12, 12)
                    g.DrawString(If(s.LegendText <> "", s.LegendText, s.Name), Font, Brushes.Black, area.Right + 30, area.Top + si * 18)
                End If
            Next
            Dim etichette = dati(0).Item2, ogni As Integer = Math.Max(1, CInt(Math.Ceiling(etichette.Count * 70 / Math.Max(1, area.Width))))
            For i = 0 To etichette.Count - 1 Step ogni
                Dim a = etichette(i).Item1
                Dim testo As String = If(TypeOf a Is Date, CDate(a).ToShortDateString(), Convert.ToString(a))
                g.DrawString(testo, Font, Brushes.Gray, area.Left + passo * i, area.Bottom + 4)
            Next
        End Sub

        Private Sub DisegnaTorta(g As Graphics, s As Series, pts As List(Of Tuple(Of Object, Double, Color)), area As Rectangle)
            Dim totale = pts.Sum(Function(p) Math.Abs(p.Item2))
            If totale = 0 Then Return
            Dim lato = Math.Min(area.Width, area.Height) - 20
            Dim r As New Rectangle(area.Left + (area.Width - lato) \ 2, area.Top + (area.Height - lato) \ 2, lato, lato)
            Dim angolo As Single = If(TypeOf s.View Is PieSeriesView, CType(s.View, PieSeriesView).Rotation, 0) - 90
            For i = 0 To pts.Count - 1
                Dim ampiezza = CSng(Math.Abs(pts(i).Item2) / totale * 360)
                Using b As New SolidBrush(If(pts(i).Item3.IsEmpty, Tavolozza(i Mod Tavolozza.Length), pts(i).Item3))
                    g.FillPie(b, r, angolo, ampiezza)
                End Using
                g.DrawPie(Pens.White, r, angolo, ampiezza)
                Dim medio = (angolo + ampiezza / 2) * Math.PI / 180
                ' Pie labels here always show the argument and its percentage, ignoring the series
                ' Label, its TextPattern and its Position, which DevExpress uses to format and
                ' place them.
                Dim testo = String.Format("{0}: {1:P1}", pts(i).Item1, Math.Abs(pts(i).Item2) / totale)
                Dim dimensione = g.MeasureString(testo, Font)
                Dim x = CSng(r.Left + lato / 2 + Math.Cos(medio) * lato * 0.55), y = CSng(r.Top + lato / 2 + Math.Sin(medio) * lato * 0.55)
                If Math.Cos(medio) < 0 Then x -= dimensione.Width
                g.DrawString(testo, Font, Brushes.Black, x, y - dimensione.Height / 2)
                angolo += ampiezza
            Next
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
            Invalidate()
        End Sub
    End Class

End Namespace
