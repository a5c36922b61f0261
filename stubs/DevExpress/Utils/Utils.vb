' Stand-in for DevExpress (can't be had here): small Utils/Data/Images types (tooltips, image
' collections, context buttons, shared enums). Covers only what Zenrerex calls; built on Windows Forms.
Imports System.ComponentModel

Namespace DevExpress.Utils

    Public Enum FormatType
        None = 0
        Numeric = 1
        DateTime = 2
        Custom = 3
    End Enum

    Public Enum ContextItemVisibility
        Auto = 0
        Visible = 1
        Hidden = 2
    End Enum

    ''' <summary>Format of a value (type and format string).</summary>
    Public Class FormatInfo
        Public Property FormatType As FormatType
        Public Property FormatString As String = ""
    End Class

    Public Class KeyShortcut
        Public ReadOnly Property Key As Keys
        Public Sub New(key As Keys)
            Me.Key = key
        End Sub
    End Class

    ''' <summary>A button shown over a control (PictureEdit, accordion); the owner raises ContextButtonClick.</summary>
    Public Class ContextItem
        Public Property Name As String = ""
        Public Property Id As Guid = Guid.NewGuid()
        Public Property Tag As Object
        Public Property Glyph As Image
        Public Property Width As Integer = 20
        Private _Visibility As ContextItemVisibility
        Public Property Visibility As ContextItemVisibility
            Get
                Return _Visibility
            End Get
            Set(value As ContextItemVisibility)
                _Visibility = value : RaiseEvent Cambiato(Me, EventArgs.Empty)
            End Set
        End Property
        Public Event Cambiato As EventHandler
    End Class

    Public Class ContextButton
        Inherits ContextItem
    End Class

    Public Class ContextItemCollection
        Inherits System.Collections.ObjectModel.Collection(Of ContextItem)
        Public Event Cambiato As EventHandler
        Protected Overrides Sub InsertItem(index As Integer, item As ContextItem)
            MyBase.InsertItem(index, item)
            AddHandler item.Cambiato, Sub(s, e) RaiseEvent Cambiato(Me, e)
            RaiseEvent Cambiato(Me, EventArgs.Empty)
        End Sub
        Protected Overrides Sub RemoveItem(index As Integer)
            MyBase.RemoveItem(index)
            RaiseEvent Cambiato(Me, EventArgs.Empty)
        End Sub
    End Class

    Public Class ContextButtonOptions
        Public Property ShowToolTips As Boolean = True
    End Class

    Public Class ContextItemClickEventArgs
        Inherits EventArgs
        Public ReadOnly Property Item As ContextItem
        Public ReadOnly Property ScreenBounds As Rectangle
        Public Sub New(item As ContextItem, screenBounds As Rectangle)
            Me.Item = item : Me.ScreenBounds = screenBounds
        End Sub
    End Class

    Public Class DXMouseEventArgs
        Inherits MouseEventArgs
        Public Property Handled As Boolean
        Public Sub New(button As MouseButtons, clicks As Integer, x As Integer, y As Integer, delta As Integer)
            MyBase.New(button, clicks, x, y, delta)
        End Sub
    End Class

    ''' <summary>Item of a SuperToolTip.</summary>
    Public Class BaseToolTipItem
        Public Property Text As String = ""
        Public ReadOnly Property Appearance As New AppearanceObject
    End Class

    Public Class ToolTipTitleItem
        Inherits BaseToolTipItem
    End Class

    ''' <summary>A rich tooltip: here the texts of its items, one a line (Testo).</summary>
    Public Class SuperToolTip
        Public ReadOnly Property Items As New List(Of BaseToolTipItem)
        Public Function Testo() As String
            Return String.Join(vbCrLf, Items.Select(Function(i) i.Text))
        End Function
    End Class

    ''' <summary>Shows a hint at a screen point over the active form (a Windows Forms ToolTip).</summary>
    Public Class ToolTipController
        Inherits Component
        Private ReadOnly _Suggerimento As New ToolTip
        Private _Finestra As Control
        Public Sub New()
        End Sub
        Public Sub New(container As IContainer)
            If container IsNot Nothing Then container.Add(Me)
        End Sub
        ''' <summary>
        ''' In this stub nothing is shown when no form of the program is active, and the hint
        ''' appears 12 pixels right of and below the point; the library's controller shows the hint
        ''' at the given screen point.
        ''' </summary>
        Public Sub ShowHint(testo As String, posizione As Point)
            HideHint()
            _Finestra = Form.ActiveForm
            If _Finestra Is Nothing Then Return
            _Suggerimento.Show(testo, _Finestra, _Finestra.PointToClient(posizione) + New Size(12, 12))
        End Sub
        Public Sub HideHint()
            If _Finestra IsNot Nothing Then _Suggerimento.Hide(_Finestra)
            _Finestra = Nothing
        End Sub
    End Class

    ''' <summary>Holds the images of a designer resource stream (kept as read).</summary>
    Public Class ImageCollectionStreamer
    End Class

    ''' <summary>Images with keys, as ImageList.ImageCollection does.</summary>
    Public Class ImageCollectionImages
        Private ReadOnly _Immagini As New List(Of Image)
        Private ReadOnly _Chiavi As New List(Of String)
        Public ReadOnly Property Count As Integer
            Get
                Return _Immagini.Count
            End Get
        End Property
        Public ReadOnly Property Keys As List(Of String)
            Get
                Return _Chiavi.Where(Function(k) k <> "").ToList()
            End Get
        End Property
        Default Public ReadOnly Property Item(indice As Integer) As Image
            Get
                Return If(indice >= 0 AndAlso indice < _Immagini.Count, _Immagini(indice), Nothing)
            End Get
        End Property
        Default Public ReadOnly Property Item(chiave As String) As Image
            Get
                Return Item(_Chiavi.IndexOf(chiave))
            End Get
        End Property
        Public Sub Add(img As Image, Optional chiave As String = "")
            _Immagini.Add(img) : _Chiavi.Add(If(chiave, ""))
        End Sub
        Public Sub Insert(indice As Integer, img As Image, chiave As String)
            indice = Math.Max(0, Math.Min(indice, _Immagini.Count))
            _Immagini.Insert(indice, img) : _Chiavi.Insert(indice, If(chiave, ""))
        End Sub
        Public Sub SetKeyName(indice As Integer, chiave As String)
            If indice >= 0 AndAlso indice < _Chiavi.Count Then _Chiavi(indice) = chiave
        End Sub
        Public Sub RemoveByName(chiave As String)
            Dim i As Integer = _Chiavi.IndexOf(chiave)
            If i >= 0 Then _Immagini.RemoveAt(i) : _Chiavi.RemoveAt(i)
        End Sub
        Public Sub Clear()
            _Immagini.Clear() : _Chiavi.Clear()
        End Sub
    End Class

    Public Class ImageCollection
        Inherits Component
        Implements ISupportInitialize
        Public ReadOnly Property Images As New ImageCollectionImages
        Public Property ImageSize As New Size(16, 16)
        Public Sub New()
        End Sub
        Public Sub New(container As IContainer)
            If container IsNot Nothing Then container.Add(Me)
        End Sub
        ''' <summary>A designer ImageListStreamer fills the images; other streams are kept and give none.</summary>
        Public Property ImageStream As Object
            Get
                ' Reading gives Nothing in this stub, while the library's ImageStream gives the
                ' collection's streamer. Setting it fills Images only from an ImageListStreamer,
                ' and each image gets an empty key.
                Return Nothing
            End Get
            Set(value As Object)
                Dim s = TryCast(value, ImageListStreamer)
                If s Is Nothing Then Return
                Using l As New ImageList With {.ImageStream = s}
                    Images.Clear()
                    For Each img As Image In l.Images
                        Images.Add(img)
                    Next
                End Using
            End Set
        End Property
        Public Sub AddImage(img As Image, Optional chiave As Object = Nothing)
            Images.Add(img, If(chiave Is Nothing, "", CStr(chiave)))
        End Sub
        Public Sub InsertGalleryImage(nome As String, percorso As String, img As Image, indice As Integer)
            Images.Insert(indice, img, nome)
        End Sub
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

End Namespace

Namespace DevExpress.Utils.VisualEffects

    ''' <summary>Adorners (badges, guides) are not drawn here: the manager only keeps its owner.</summary>
    Public Class AdornerUIManager
        Inherits Component
        Implements ISupportInitialize
        Public Property Owner As Control
        Public Sub New(container As IContainer)
            If container IsNot Nothing Then container.Add(Me)
        End Sub
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

End Namespace

Namespace DevExpress.Images

    ''' <summary>The vendor's image gallery isn't here: every path gives a blank 16x16 image.</summary>
    Public Class ImageResourceCache
        Public Shared ReadOnly Property [Default] As New ImageResourceCache
        Public Function GetImage(percorso As String) As Image
            Return New Bitmap(16, 16)
        End Function
    End Class

End Namespace

Namespace DevExpress.Data

    Public Enum ColumnSortOrder
        None = 0
        Ascending = 1
        Descending = 2
    End Enum

    Public Enum SummaryItemType
        Sum = 0
        Min = 1
        Max = 2
        Count = 3
        Average = 4
        Custom = 5
        None = 6
    End Enum

    Public Class SelectionChangedEventArgs
        Inherits EventArgs
    End Class

End Namespace

Namespace DevExpress.Data.Filtering

    Public Class CriteriaToWhereClauseHelper
        ''' <summary>The grid's filter as a DataView RowFilter: a filter criteria here is already that text (or nothing).</summary>
        Public Shared Function GetDataSetWhere(criteria As Object) As String
            Return If(criteria Is Nothing, "", criteria.ToString())
        End Function
    End Class

End Namespace

Namespace DevExpress.XtraEditors.ButtonPanel

    Public Interface IBaseButton
        Property Tag As Object
    End Interface

    Public Class BaseButton
        Implements IBaseButton
        Public Property Tag As Object Implements IBaseButton.Tag
    End Class

End Namespace
