' Stand-in for DevExpress (can't be had here): XtraMap, only what Zenrerex calls. No map engine or tiles:
' the map keeps its layers and settings and draws the rows' positions as points on a blank background.
Imports System.ComponentModel

Namespace DevExpress.Map
    Public MustInherit Class CoordPoint
    End Class
End Namespace

Namespace DevExpress.XtraMap

    Public Enum MapItemType
        Unknown = 0
        Custom = 10
    End Enum
    Public Enum OpenStreetMapKind
        Basic = 0
        Hot = 13
    End Enum

    Public Class GeoPoint
        Inherits DevExpress.Map.CoordPoint
        Public Property Latitude As Double
        Public Property Longitude As Double
        Public Sub New(latitudine As Double, longitudine As Double)
            Latitude = latitudine : Longitude = longitudine
        End Sub
    End Class

    Public Class MapItemAttribute
        Public Property Name As String
        Public Property Value As Object
    End Class
    Public Class MapItemAttributeCollection
        Inherits List(Of MapItemAttribute)
        Default Public Overloads ReadOnly Property Item(nome As String) As MapItemAttribute
            Get
                Return Find(Function(a) a.Name = nome)
            End Get
        End Property
    End Class
    Public Class MapItem
        Public ReadOnly Property Attributes As New MapItemAttributeCollection
        Public Property Fill As Color = Color.White
        Friend Posizione As GeoPoint
    End Class

    Public Class MapItemAttributeMapping
        Public Property Name As String
        Public Property Member As String
        Public Sub New(nome As String, campo As String)
            Name = nome : Member = campo
        End Sub
    End Class
    Public Class MapItemMappingInfo
        Public Property Latitude As String = ""
        Public Property Longitude As String = ""
        Public Property Text As String = ""
        Public Property Type As String = ""
    End Class

    Public MustInherit Class MapDataAdapterBase
        Public MustOverride ReadOnly Property Items As List(Of MapItem)
        Public ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property
    End Class

    ''' <summary>Makes one map item per row of DataSource (rows without numeric coordinates are skipped).</summary>
    Public Class ListSourceDataAdapter
        Inherits MapDataAdapterBase
        Public Property DataSource As Object
        ''' <summary>
        ''' Never read in this stub, and neither are Mappings.Text and Mappings.Type, while
        ''' DevExpress uses them to choose each item's kind and caption.
        ''' </summary>
        Public Property DefaultMapItemType As MapItemType
        Public ReadOnly Property Mappings As New MapItemMappingInfo
        Public ReadOnly Property AttributeMappings As New List(Of MapItemAttributeMapping)
        ''' <summary>
        ''' Each read builds new MapItem objects from a DataTable or DataView only, so a Fill or
        ''' attribute changed on one read's items is gone at the next; the DevExpress adapter keeps
        ''' the items it loaded and binds other list sources too.
        ''' </summary>
        Public Overrides ReadOnly Property Items As List(Of MapItem)
            Get
                Dim l As New List(Of MapItem)
                Dim v As DataView = If(TypeOf DataSource Is DataTable, CType(DataSource, DataTable).DefaultView, TryCast(DataSource, DataView))
                If v Is Nothing OrElse Not v.Table.Columns.Contains(Mappings.Latitude) OrElse Not v.Table.Columns.Contains(Mappings.Longitude) Then Return l
                For Each r As DataRowView In v
                    Dim la, lo As Double
                    If Not Double.TryParse(Convert.ToString(r(Mappings.Latitude)), la) OrElse Not Double.TryParse(Convert.ToString(r(Mappings.Longitude)), lo) Then Continue For
                    Dim it As New MapItem With {.Posizione = New GeoPoint(la, lo)}
                    For Each m In AttributeMappings
                        If v.Table.Columns.Contains(m.Member) Then it.Attributes.Add(New MapItemAttribute With {.Name = m.Name, .Value = r(m.Member)})
                    Next
                    l.Add(it)
                Next
                Return l
            End Get
        End Property
    End Class

    Public Class OpenStreetMapDataProvider
        Public Property Kind As OpenStreetMapKind
    End Class

    Public Class LayerBase
        Inherits Component
        Public Property Name As String = ""
        Public Event DataLoaded() ' the items are made when read, so there is no load to report
    End Class
    Public Class ImageTilesLayer
        Inherits LayerBase
        Public Property DataProvider As Object
    End Class
    Public Class VectorItemsLayer
        Inherits LayerBase
        Public Property Data As MapDataAdapterBase
    End Class

    Public Class LayerCollection
        Inherits List(Of LayerBase)
        Default Public Overloads ReadOnly Property Item(nome As String) As LayerBase
            Get
                Return Find(Function(l) l.Name = nome)
            End Get
        End Property
    End Class

    Public Class MapHitInfo
        Public Property InMapCallout As Boolean
        Public Property MapCallout As Object
    End Class
    Public Class MapItemClickEventArgs
        Inherits EventArgs
        Public ReadOnly Property Item As MapItem
        Public Sub New(it As MapItem)
            Item = it
        End Sub
    End Class
    Public Class DrawMapItemEventArgs
        Inherits EventArgs
        Public ReadOnly Property Item As MapItem
        Public Sub New(it As MapItem)
            Item = it
        End Sub
    End Class

    Public Class MapControl
        Inherits Control
        Implements ISupportInitialize
        Private Disegnati As New List(Of Tuple(Of MapItem, RectangleF))
        Public ReadOnly Property Layers As New LayerCollection
        Public Property CenterPoint As DevExpress.Map.CoordPoint
        Public Property ZoomLevel As Double = 1
        Public Event DrawMapItem(sender As Object, e As DrawMapItemEventArgs)
        Public Event MapItemDoubleClick(sender As Object, e As MapItemClickEventArgs)

        Public Sub New()
            SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw Or ControlStyles.UserPaint, True)
            BackColor = Color.AliceBlue
        End Sub

        ''' <summary>
        ''' Only repaints: each paint already fits all items to the control and never reads
        ''' CenterPoint or ZoomLevel, whereas DevExpress sets its own center and zoom here.
        ''' </summary>
        Public Sub ZoomToFitLayerItems()
            Invalidate()
        End Sub

        ''' <summary>Draws the vector layers' items at their positions, fitted to the control.</summary>
        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            Disegnati.Clear()
            Dim items = Layers.OfType(Of VectorItemsLayer)().Where(Function(l) l.Data IsNot Nothing).SelectMany(Function(l) l.Data.Items).ToList()
            If items.Count = 0 Then Return
            Dim x0 = items.Min(Function(i) i.Posizione.Longitude), x1 = items.Max(Function(i) i.Posizione.Longitude)
            Dim y0 = items.Min(Function(i) i.Posizione.Latitude), y1 = items.Max(Function(i) i.Posizione.Latitude)
            Dim w = Math.Max(x1 - x0, 0.0001), h = Math.Max(y1 - y0, 0.0001)
            For Each it In items
                RaiseEvent DrawMapItem(Me, New DrawMapItemEventArgs(it))
                Dim r As New RectangleF(CSng(20 + (it.Posizione.Longitude - x0) / w * (Width - 40)) - 6, CSng(20 + (y1 - it.Posizione.Latitude) / h * (Height - 40)) - 6, 12, 12)
                Using b As New SolidBrush(it.Fill) : e.Graphics.FillEllipse(b, r) : End Using
                e.Graphics.DrawEllipse(Pens.Black, r)
                Disegnati.Add(Tuple.Create(it, r))
            Next
        End Sub

        ''' <summary>
        ''' Any drawn point counts as a callout and MapCallout returns that MapItem, while in
        ''' DevExpress InMapCallout is true only over a callout item.
        ''' </summary>
        Public Function CalcHitInfo(p As Point) As MapHitInfo
            Dim t = Disegnati.LastOrDefault(Function(x) x.Item2.Contains(p))
            Return New MapHitInfo With {.InMapCallout = t IsNot Nothing, .MapCallout = t?.Item1}
        End Function
        Protected Overrides Sub OnMouseDoubleClick(e As MouseEventArgs)
            MyBase.OnMouseDoubleClick(e)
            Dim h = CalcHitInfo(e.Location)
            If h.InMapCallout Then RaiseEvent MapItemDoubleClick(Me, New MapItemClickEventArgs(h.MapCallout))
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

End Namespace
