' Stand-in for DevExpress (can't be had here): XtraDiagram and Diagram.Core, only what Zenrerex calls. No
' diagram engine: the control keeps its items and settings, draws shapes as boxes and connectors as lines,
' and CalcHitItem finds the shape under a point.
Imports System.ComponentModel

Namespace DevExpress.Diagram.Core
    Public Enum CanvasSizeMode
        None = 0
        AutoSize = 1
        Fill = 2
    End Enum
    Public Enum PropertiesPanelVisibility
        Hidden = 0
        Visible = 1
    End Enum
    Public Class BasicShapes
        Public Shared ReadOnly Property Rectangle As String = "Rectangle"
    End Class
    Public Class ConnectorType
        Public Shared ReadOnly Property Straight As String = "Straight"
    End Class
    Public Class StencilCollection
        Inherits List(Of String)
        Public Sub New(nomi As String())
            MyBase.New(nomi)
        End Sub
    End Class
End Namespace

Namespace DevExpress.XtraDiagram.Options
    Public Enum DocumentCapability
        Disabled = 0
        Enabled = 1
        Hidden = 2
    End Enum
End Namespace

Namespace DevExpress.XtraDiagram

    Public Class DiagramAppearance
        Inherits DevExpress.Utils.AppearanceObject
        Public Property BorderSize As Integer = 1
    End Class

    Public Class DiagramItem
        Public ReadOnly Property Appearance As New DiagramAppearance
        Public Property Tag As Object
        Public Property CanDelete As Boolean = True
        Public Property CanMove As Boolean = True
        Public Property CanResize As Boolean = True
        Public Property CanSelect As Boolean = True
        Public Property CanCopy As Boolean = True
    End Class

    Public Class DiagramShape
        Inherits DiagramItem
        Public Property Shape As Object
        Public Property Bounds As RectangleF
        Public Property Content As String = ""
        Public Property CanRotate As Boolean = True
        Public Sub New(forma As Object, x As Single, y As Single, larghezza As Single, altezza As Single)
            Shape = forma : Bounds = New RectangleF(x, y, larghezza, altezza)
        End Sub
    End Class

    Public Class DiagramConnector
        Inherits DiagramItem
        Public Property BeginItem As DiagramShape
        Public Property EndItem As DiagramShape
        Public Property Text As String = ""
        Public Property Type As Object
        Public Sub New(inizio As DiagramShape, fine As DiagramShape)
            BeginItem = inizio : EndItem = fine
        End Sub
    End Class

    Public Class DiagramOptionsBehavior
        Public Property PropertiesPanelVisibility As DevExpress.Diagram.Core.PropertiesPanelVisibility
        Public Property SkinGallery As DevExpress.XtraDiagram.Options.DocumentCapability
    End Class
    ''' <summary>
    ''' ShowGrid, ShowRulers and PageSize are stored but never drawn in this stub, while DevExpress
    ''' shows the grid, the rulers and the page from them.
    ''' </summary>
    Public Class DiagramOptionsView
        Public Property FitToDrawingMargin As Padding
        Public Property PageSize As SizeF = New SizeF(800, 600)
        Public Property ShowGrid As Boolean = True
        Public Property ShowRulers As Boolean = True
    End Class

    ''' <summary>
    ''' Removing a single item does not repaint the control in this stub, since only insertion and
    ''' clearing call Invalidate, unlike DevExpress, whose canvas updates on any change.
    ''' </summary>
    Public Class DiagramItemCollection
        Inherits System.Collections.ObjectModel.Collection(Of DiagramItem)
        Friend Owner As Control
        Protected Overrides Sub InsertItem(i As Integer, item As DiagramItem)
            MyBase.InsertItem(i, item) : Owner?.Invalidate()
        End Sub
        Protected Overrides Sub ClearItems()
            MyBase.ClearItems() : Owner?.Invalidate()
        End Sub
    End Class

    Public Class DiagramControlPageSetupActions
        ''' <summary>
        ''' Only repaints in this stub, while in DevExpress this action also resizes the page to fit
        ''' the drawn items.
        ''' </summary>
        Public Shared Sub FitToDrawing(d As DiagramControl)
            d.Invalidate()
        End Sub
    End Class

    Public Class DiagramControl
        Inherits Control
        Implements ISupportInitialize
        Public ReadOnly Property Items As New DiagramItemCollection
        Public ReadOnly Property OptionsBehavior As New DiagramOptionsBehavior
        Public ReadOnly Property OptionsView As New DiagramOptionsView
        Public ReadOnly Property LookAndFeel As New DevExpress.LookAndFeel.UserLookAndFeel
        Public Property CanvasSizeMode As DevExpress.Diagram.Core.CanvasSizeMode
        Public Property DocumentSource As Object
        Public Property FileDialogFilter As String = ""
        Public Property SelectedStencils As DevExpress.Diagram.Core.StencilCollection
        Private Scorrimento As New Point(10, 10)

        Public Sub New()
            Items.Owner = Me
            SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw Or ControlStyles.UserPaint, True)
            BackColor = Color.White
        End Sub

        ''' <summary>
        ''' Only shapes can be hit here, the one latest in Items winning because it is drawn on top,
        ''' and connectors are never returned, while DevExpress CalcHitItem also finds connectors.
        ''' </summary>
        Public Function CalcHitItem(p As Point) As DiagramItem
            Return Items.OfType(Of DiagramShape)().LastOrDefault(Function(s) s.Bounds.Contains(p.X - Scorrimento.X, p.Y - Scorrimento.Y))
        End Function

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            Dim g = e.Graphics
            g.TranslateTransform(Scorrimento.X, Scorrimento.Y)
            g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
            For Each c In Items.OfType(Of DiagramConnector)()
                If c.BeginItem Is Nothing OrElse c.EndItem Is Nothing Then Continue For
                Dim a = c.BeginItem.Bounds, b = c.EndItem.Bounds
                Dim p1 As New PointF(a.X + a.Width / 2, a.Bottom), p2 As New PointF(b.X + b.Width / 2, b.Top)
                Using pen As New Pen(If(c.Appearance.BorderColor.IsEmpty, Color.Gray, c.Appearance.BorderColor), Math.Max(1, c.Appearance.BorderSize))
                    g.DrawLine(pen, p1, p2)
                End Using
                If c.Text <> "" Then g.DrawString(c.Text, Font, Brushes.DimGray, (p1.X + p2.X) / 2, (p1.Y + p2.Y) / 2)
            Next
            For Each s In Items.OfType(Of DiagramShape)()
                Using b As New SolidBrush(If(s.Appearance.Options.UseBackColor, s.Appearance.BackColor, Color.WhiteSmoke))
                    g.FillRectangle(b, s.Bounds)
                End Using
                If s.Appearance.BorderSize > 0 Then
                    Using pen As New Pen(If(s.Appearance.BorderColor.IsEmpty, Color.Black, s.Appearance.BorderColor), s.Appearance.BorderSize)
                        g.DrawRectangle(pen, s.Bounds.X, s.Bounds.Y, s.Bounds.Width, s.Bounds.Height)
                    End Using
                End If
                Using sf As New StringFormat With {.Alignment = StringAlignment.Center, .LineAlignment = StringAlignment.Center}
                    g.DrawString(s.Content, Font, Brushes.Black, s.Bounds, sf)
                End Using
            Next
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

End Namespace
