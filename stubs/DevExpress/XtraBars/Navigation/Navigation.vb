' Stand-in for DevExpress XtraBars.Navigation (can't be had here): the accordion menu and the tile
' navigation strip, with only what Zenrerex calls. Written from the program's own uses; both are
' Windows Forms controls that paint their elements and raise the click events.
Imports System.Collections.ObjectModel
Imports DevExpress.Utils

Namespace DevExpress.XtraBars.Navigation

    Public Enum ElementStyle
        Group = 0
        Item = 1
    End Enum

    Public Enum NavButtonAlignment
        [Default] = 0
        Left = 1
        Right = 2
    End Enum

    Public Enum ShowFilterControl
        [Default] = 0
        Never = 1
        Always = 2
        Auto = 3
    End Enum

    Public Enum ScrollBarMode
        [Default] = 0
        Auto = 1
        Touch = 2
        Hidden = 3
    End Enum

    Public Enum TileBarItemSize
        [Default] = 0
        Medium = 1
        Wide = 2
        Large = 3
    End Enum

    Public Enum ImageLayoutMode
        [Default] = 0
        MiddleCenter = 1
        Stretch = 2
    End Enum

    Friend Module Disegno
        ''' <summary>White text on dark backgrounds, black on light ones.</summary>
        Function Contrasto(fondo As Color) As Color
            Return If(fondo.GetBrightness() < 0.5F, Color.White, Color.Black)
        End Function

        Function Schiarisci(c As Color) As Color
            Return ControlPaint.Light(c, If(c.GetBrightness() < 0.5F, 0.2F, -0.2F))
        End Function

        ''' <summary>The image size that fits in the given height.</summary>
        Function Misura(img As Image, alto As Integer) As Size
            If img Is Nothing Then Return Size.Empty
            If img.Height <= alto Then Return img.Size
            Return New Size(CInt(img.Width * alto / img.Height), alto)
        End Function

        ''' <summary>The text of a SuperToolTip (its items' Text), read late-bound.</summary>
        Function TestoSuggerimento(tip As Object) As String
            ' The SuperTip is shown only as plain text in a standard Windows Forms ToolTip, with
            ' its items' Text joined by line breaks. DevExpress draws a SuperToolTip through its
            ' own tooltip controller, with item formatting and images.
            If tip Is Nothing Then Return ""
            Try
                Dim t As String = ""
                For Each i As Object In tip.Items
                    t &= If(t = "", "", vbCrLf) & CStr(i.Text)
                Next
                Return t
            Catch ex As Exception
                Return ""
            End Try
        End Function
    End Module

    ' ---------------------------------------------------------------- TileNavPane

    Public Class NavElementEventArgs
        Inherits EventArgs
    End Class

    ''' <summary>A button of a TileNavPane.</summary>
    Public Class NavButton
        Inherits System.ComponentModel.Component
        Private _Caption As String = ""
        Private _Visible As Boolean = True
        Private _Enabled As Boolean = True
        Private _Glyph As Image
        Private _Alignment As NavButtonAlignment
        Friend Pannello As TileNavPane

        Public Property Name As String = ""
        Public Property Tag As Object
        Public Property GlyphAlignment As NavButtonAlignment
        Public Property Padding As Padding
        Public Property SuperTip As SuperToolTip
        Public ReadOnly Property Appearance As New AppearanceObject
        Public ReadOnly Property AppearanceHovered As New AppearanceObject
        Public ReadOnly Property AppearanceSelected As New AppearanceObject

        Public Event ElementClick(sender As Object, e As NavElementEventArgs)

        Public Sub New()
            AddHandler Appearance.Changed, Sub() Ridisegna()
        End Sub

        Public Property Caption As String
            Get
                Return _Caption
            End Get
            Set(value As String)
                _Caption = value : Ridisegna()
            End Set
        End Property
        Public Property Visible As Boolean
            Get
                Return _Visible
            End Get
            Set(value As Boolean)
                _Visible = value : Ridisegna()
            End Set
        End Property
        Public Property Enabled As Boolean
            Get
                Return _Enabled
            End Get
            Set(value As Boolean)
                _Enabled = value : Ridisegna()
            End Set
        End Property
        Public Property Glyph As Image
            Get
                Return _Glyph
            End Get
            Set(value As Image)
                _Glyph = value : Ridisegna()
            End Set
        End Property
        Public Property Alignment As NavButtonAlignment
            Get
                Return _Alignment
            End Get
            Set(value As NavButtonAlignment)
                _Alignment = value : Ridisegna()
            End Set
        End Property

        Private Sub Ridisegna()
            If Pannello IsNot Nothing Then Pannello.Ridisponi()
        End Sub

        Friend Sub Premi()
            ' The event args carry no element in this stub, so handlers have to use sender to know
            ' which button was clicked. DevExpress's NavElementEventArgs names the clicked
            ' element.
            RaiseEvent ElementClick(Me, New NavElementEventArgs)
        End Sub
    End Class

    Public Class NavButtonCollection
        Inherits Collection(Of NavButton)
        Private ReadOnly _Pannello As TileNavPane
        Friend Sub New(p As TileNavPane)
            _Pannello = p
        End Sub
        Protected Overrides Sub InsertItem(index As Integer, item As NavButton)
            MyBase.InsertItem(index, item)
            item.Pannello = _Pannello : _Pannello.Ridisponi()
        End Sub
        Protected Overrides Sub RemoveItem(index As Integer)
            Me(index).Pannello = Nothing
            MyBase.RemoveItem(index)
            _Pannello.Ridisponi()
        End Sub
        Protected Overrides Sub ClearItems()
            For Each b In Me
                b.Pannello = Nothing
            Next
            MyBase.ClearItems()
            _Pannello.Ridisponi()
        End Sub
    End Class

    Public Class TileNavPaneDropDownOptions
        Public Property BackColor As Color
        Public Property BeakColor As Color
    End Class

    Public Class TileNavTile
        Public ReadOnly Property DropDownOptions As New TileNavPaneDropDownOptions
        Public Property ItemSize As TileBarItemSize
    End Class

    Public Class TileNavCategory
        Public Property Name As String = ""
        Public Property OwnerCollection As Object
        Public ReadOnly Property OptionsDropDown As New TileNavPaneDropDownOptions
        Public ReadOnly Property Tile As New TileNavTile
    End Class

    Public Class NavButtonInfo
        Public Property Bounds As Rectangle
        Public Property Button As NavButton
    End Class

    Public Class TileNavPaneHitInfo
        Public Property InButton As Boolean
        Public Property ButtonInfo As NavButtonInfo
    End Class

    Public Class TileNavPaneViewInfo
        Private ReadOnly _Pannello As TileNavPane
        Friend Sub New(p As TileNavPane)
            _Pannello = p
        End Sub
        Public Function CalcHitInfo(p As Point) As TileNavPaneHitInfo
            Dim b = _Pannello.BottoneIn(p)
            Return New TileNavPaneHitInfo With {.InButton = b IsNot Nothing,
                .ButtonInfo = New NavButtonInfo With {.Button = b, .Bounds = If(b Is Nothing, Rectangle.Empty, _Pannello.Aree(b))}}
        End Function
    End Class

    ''' <summary>A strip of buttons (left- and right-aligned) that raise ElementClick.</summary>
    Public Class TileNavPane
        Inherits Control

        Public ReadOnly Property Buttons As NavButtonCollection
        Public ReadOnly Property Appearance As New AppearanceObject
        ''' <summary>
        ''' DefaultCategory and the two drop-down option sets are only stored here: this pane draws
        ''' no tiles and opens no drop-downs. In DevExpress, categories and tiles open drop-down
        ''' tile bars.
        ''' </summary>
        Public ReadOnly Property DefaultCategory As New TileNavCategory
        Public ReadOnly Property OptionsPrimaryDropDown As New TileNavPaneDropDownOptions
        Public ReadOnly Property OptionsSecondaryDropDown As New TileNavPaneDropDownOptions
        Public ReadOnly Property ViewInfo As TileNavPaneViewInfo
        Private _ButtonPadding As New Padding(12)
        Private _Aggiornamento As Integer
        Private _Sopra As NavButton
        Private ReadOnly _Suggerimento As New ToolTip
        Friend ReadOnly Aree As New Dictionary(Of NavButton, Rectangle)

        Public Sub New()
            Buttons = New NavButtonCollection(Me)
            ViewInfo = New TileNavPaneViewInfo(Me)
            SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.UserPaint Or ControlStyles.ResizeRedraw, True)
            AddHandler Appearance.Changed, Sub() Ridisponi()
        End Sub

        Public Property ButtonPadding As Padding
            Get
                Return _ButtonPadding
            End Get
            Set(value As Padding)
                _ButtonPadding = value : Ridisponi()
            End Set
        End Property

        Public Sub BeginUpdate()
            _Aggiornamento += 1
        End Sub
        Public Sub EndUpdate()
            If _Aggiornamento > 0 Then _Aggiornamento -= 1
            Ridisponi()
        End Sub

        Private Function Fondo() As Color
            If Appearance.Options.UseBackColor AndAlso Not Appearance.BackColor.IsEmpty Then Return Color.FromArgb(255, Appearance.BackColor)
            Return Color.FromArgb(255, BackColor)
        End Function

        Private Function FontDi(b As NavButton) As Font
            If b Is _Sopra AndAlso b.AppearanceHovered.Options.UseFont Then Return b.AppearanceHovered.Font
            If b.Appearance.Options.UseFont Then Return b.Appearance.Font
            If Appearance.Options.UseFont Then Return Appearance.Font
            Return Font
        End Function

        ''' <summary>Places the visible buttons: left-aligned from the left edge, right-aligned at the right edge.</summary>
        Friend Sub Ridisponi()
            If _Aggiornamento > 0 Then Return
            ' A caption set from a sync thread (status bar messages) is laid out on the pane's own thread,
            ' so a paint never walks the areas while they change.
            If InvokeRequired Then BeginInvoke(New MethodInvoker(AddressOf Ridisponi)) : Return
            Aree.Clear()
            Dim sx As Integer = 0
            Dim destri As New List(Of NavButton)
            For Each b In Buttons
                If Not b.Visible Then Continue For
                If b.Alignment = NavButtonAlignment.Right Then destri.Add(b) : Continue For
                Dim w = Larghezza(b)
                Aree(b) = New Rectangle(sx, 0, w, Height) : sx += w
            Next
            Dim dx As Integer = Width
            For i = destri.Count - 1 To 0 Step -1
                Dim w = Larghezza(destri(i))
                dx -= w
                Aree(destri(i)) = New Rectangle(dx, 0, w, Height)
            Next
            Invalidate()
        End Sub

        Private Function Larghezza(b As NavButton) As Integer
            Dim p = _ButtonPadding
            Dim w = p.Horizontal
            If b.Glyph IsNot Nothing Then w += Misura(b.Glyph, Math.Max(8, Height - p.Vertical)).Width
            If b.Caption <> "" Then w += TextRenderer.MeasureText(b.Caption, FontDi(b)).Width + If(b.Glyph IsNot Nothing, 4, 0)
            Return w
        End Function

        Friend Function BottoneIn(p As Point) As NavButton
            For Each kv In Aree
                If kv.Value.Contains(p) Then Return kv.Key
            Next
            Return Nothing
        End Function

        Protected Overrides Sub OnResize(e As EventArgs)
            MyBase.OnResize(e)
            Ridisponi()
        End Sub

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            Dim sfondo = Fondo()
            e.Graphics.Clear(sfondo)
            For Each kv In Aree
                Dim b = kv.Key, r = kv.Value
                Dim bc = If(b.Appearance.Options.UseBackColor AndAlso Not b.Appearance.BackColor.IsEmpty, Color.FromArgb(255, b.Appearance.BackColor), fondo)
                If b Is _Sopra AndAlso b.Enabled Then bc = If(b.AppearanceHovered.Options.UseBackColor, b.AppearanceHovered.BackColor, Schiarisci(bc))
                If bc <> fondo Then
                    Using br As New SolidBrush(bc)
                        e.Graphics.FillRectangle(br, r)
                    End Using
                End If
                Dim fc = If(b.Appearance.Options.UseForeColor, b.Appearance.ForeColor, If(Appearance.Options.UseForeColor, Appearance.ForeColor, Contrasto(bc)))
                If b Is _Sopra AndAlso b.AppearanceHovered.Options.UseForeColor Then fc = b.AppearanceHovered.ForeColor
                If Not b.Enabled AndAlso b.Glyph Is Nothing Then fc = Color.FromArgb(160, fc)
                Dim x = r.X + _ButtonPadding.Left
                If b.Glyph IsNot Nothing Then
                    Dim s = Misura(b.Glyph, Math.Max(8, Height - _ButtonPadding.Vertical))
                    e.Graphics.DrawImage(b.Glyph, New Rectangle(x, r.Y + (r.Height - s.Height) \ 2, s.Width, s.Height))
                    x += s.Width + 4
                End If
                If b.Caption <> "" Then
                    TextRenderer.DrawText(e.Graphics, b.Caption, FontDi(b), New Rectangle(x, r.Y, r.Right - x, r.Height), fc, TextFormatFlags.VerticalCenter Or TextFormatFlags.Left Or TextFormatFlags.SingleLine)
                End If
            Next
        End Sub

        Protected Overrides Sub OnMouseMove(e As MouseEventArgs)
            MyBase.OnMouseMove(e)
            Dim b = BottoneIn(e.Location)
            If b IsNot _Sopra Then
                _Sopra = b
                Cursor = If(b IsNot Nothing AndAlso b.Enabled, Cursors.Hand, Cursors.Default)
                _Suggerimento.SetToolTip(Me, If(b Is Nothing, "", TestoSuggerimento(b.SuperTip)))
                Invalidate()
            End If
        End Sub

        Protected Overrides Sub OnMouseLeave(e As EventArgs)
            MyBase.OnMouseLeave(e)
            _Sopra = Nothing : Invalidate()
        End Sub

        Protected Overrides Sub OnMouseClick(e As MouseEventArgs)
            MyBase.OnMouseClick(e)
            Dim b = BottoneIn(e.Location)
            If e.Button = MouseButtons.Left AndAlso b IsNot Nothing AndAlso b.Enabled Then b.Premi()
        End Sub
    End Class

    ' ---------------------------------------------------------------- AccordionControl

    Public Class ElementClickEventArgs
        Inherits EventArgs
        Public ReadOnly Property Element As AccordionControlElement
        Public Sub New(el As AccordionControlElement)
            Element = el
        End Sub
    End Class

    Public Class AccordionElementInfo
        Public Property Element As AccordionControlElement
        Public Property Bounds As Rectangle
    End Class

    Public Class AccordionControlHitInfo
        Public Property IsInElement As Boolean
        Public Property ItemInfo As AccordionElementInfo
    End Class

    ''' <summary>A small button at the right of an accordion element; raises the control's ContextButtonClick.</summary>
    Public Class AccordionContextButton
        Inherits ContextButton
        Public Shadows Property Visibility As ContextItemVisibility = ContextItemVisibility.Visible
    End Class

    Public Class AccordionContextButtonCollection
        Inherits Collection(Of AccordionContextButton)
    End Class

    ''' <summary>Panel shown under an expanded element.</summary>
    Public Class AccordionContentContainer
        Inherits Panel
    End Class

    Public Class AccordionControlElementCollection
        Inherits Collection(Of AccordionControlElement)
        Private ReadOnly _Controllo As AccordionControl
        Private ReadOnly _Padre As AccordionControlElement

        Friend Sub New(c As AccordionControl, p As AccordionControlElement)
            _Controllo = c : _Padre = p
        End Sub

        ''' <summary>Adds a new element and returns it.</summary>
        Public Overloads Function Add() As AccordionControlElement
            Dim el As New AccordionControlElement
            Add(el)
            Return el
        End Function
        Public Sub AddRange(elementi As AccordionControlElement())
            For Each el In elementi
                Add(el)
            Next
        End Sub
        Protected Overrides Sub InsertItem(index As Integer, item As AccordionControlElement)
            MyBase.InsertItem(index, item)
            item.Padre = _Padre : item.Radice = _Controllo
            Cambiato()
        End Sub
        Protected Overrides Sub RemoveItem(index As Integer)
            Dim el = Me(index)
            MyBase.RemoveItem(index)
            Cambiato()
            el.Padre = Nothing : el.Radice = Nothing
        End Sub
        Protected Overrides Sub ClearItems()
            For Each el In Me
                el.Padre = Nothing : el.Radice = Nothing
            Next
            MyBase.ClearItems()
            Cambiato()
        End Sub
        Private Sub Cambiato()
            Dim c = If(_Controllo, _Padre?.AccordionControl)
            If c IsNot Nothing Then c.Ridisponi()
        End Sub
    End Class

    ''' <summary>A group or item of an AccordionControl.</summary>
    Public Class AccordionControlElement
        Inherits System.ComponentModel.Component

        Private _Text As String = ""
        Private _Expanded As Boolean
        Private _Style As ElementStyle = ElementStyle.Group
        Private _Image As Image
        Private _Enabled As Boolean = True
        Private _Height As Integer
        Private _ContentContainer As AccordionContentContainer
        Friend Padre As AccordionControlElement
        Friend Radice As AccordionControl

        Public ReadOnly Property Elements As AccordionControlElementCollection
        Public ReadOnly Property Appearance As New StateAppearances
        Public ReadOnly Property ContextButtons As New AccordionContextButtonCollection
        Public Property Tag As Object
        Public Property Name As String = ""
        Public Property SuperTip As SuperToolTip
        ''' <summary>
        ''' Only MiddleCenter changes the drawing, and only when Text is empty, which centres the
        ''' image in the row. Stretch is drawn the same as Default here, at the row-height size from
        ''' Misura.
        ''' </summary>
        Public Property ImageLayoutMode As ImageLayoutMode

        Public Event Click As EventHandler

        Public Sub New()
            Elements = New AccordionControlElementCollection(Nothing, Me)
        End Sub

        ''' <summary>The control the element is in (through its parents).</summary>
        Public ReadOnly Property AccordionControl As AccordionControl
            Get
                Return If(Radice, Padre?.AccordionControl)
            End Get
        End Property

        Public Property Text As String
            Get
                Return _Text
            End Get
            Set(value As String)
                _Text = value : Ridisegna()
            End Set
        End Property
        Public Property Expanded As Boolean
            Get
                Return _Expanded
            End Get
            Set(value As Boolean)
                _Expanded = value : Ridisegna()
            End Set
        End Property
        Public Property Style As ElementStyle
            Get
                Return _Style
            End Get
            Set(value As ElementStyle)
                _Style = value : Ridisegna()
            End Set
        End Property
        Public Property Image As Image
            Get
                Return _Image
            End Get
            Set(value As Image)
                _Image = value : Ridisegna()
            End Set
        End Property
        Public Property Enabled As Boolean
            Get
                Return _Enabled
            End Get
            Set(value As Boolean)
                _Enabled = value : Ridisegna()
            End Set
        End Property
        Public Property Height As Integer
            Get
                Return _Height
            End Get
            Set(value As Integer)
                _Height = value : Ridisegna()
            End Set
        End Property
        Public Property ContentContainer As AccordionContentContainer
            Get
                Return _ContentContainer
            End Get
            Set(value As AccordionContentContainer)
                _ContentContainer = value
                If value IsNot Nothing Then AddHandler value.Resize, Sub() Ridisegna()
                Ridisegna()
            End Set
        End Property

        Private Sub Ridisegna()
            Dim c = AccordionControl
            If c IsNot Nothing Then c.Ridisponi()
        End Sub

        Friend Sub RaiseClick()
            RaiseEvent Click(Me, EventArgs.Empty)
        End Sub

        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing AndAlso _ContentContainer IsNot Nothing Then _ContentContainer.Dispose()
            MyBase.Dispose(disposing)
        End Sub
    End Class

    Public Class AccordionControlAppearances
        Public ReadOnly Property AccordionControl As New AppearanceObject
        Public ReadOnly Property Group As New StateAppearances
        Public ReadOnly Property Item As New StateAppearances
        Public ReadOnly Property ItemWithContainer As New StateAppearances
        Public ReadOnly Property Hint As New AppearanceObject
    End Class

    ''' <summary>The side menu: groups that open and close, items that raise Click and can stay selected.</summary>
    Public Class AccordionControl
        Inherits Panel
        Implements System.ComponentModel.ISupportInitialize

        Private Class Riga
            Public Element As AccordionControlElement
            Public Bounds As Rectangle
            Public Livello As Integer
            Public Bottoni As New List(Of KeyValuePair(Of AccordionContextButton, Rectangle))
        End Class

        Public ReadOnly Property Elements As AccordionControlElementCollection
        Public ReadOnly Property Appearance As New AccordionControlAppearances
        ''' <summary>
        ''' LookAndFeel is never read in this stub, so no skin is applied. Colours come only from
        ''' Appearance and BackColor.
        ''' </summary>
        Public ReadOnly Property LookAndFeel As New DevExpress.LookAndFeel.UserLookAndFeel
        ''' <summary>
        ''' ShowFilterControl is stored but never read, so no search box is shown even with Always.
        ''' DevExpress AccordionControl shows a filter box above the elements when it is enabled.
        ''' </summary>
        Public Property ShowFilterControl As ShowFilterControl
        Public Property AllowItemSelection As Boolean
        ''' <summary>
        ''' ScrollBarMode is stored but never read; the standard AutoScroll bars of the Panel are
        ''' always used, whatever mode is set.
        ''' </summary>
        Public Property ScrollBarMode As ScrollBarMode
        Private _GroupHeight As Integer = 36
        Private _ItemHeight As Integer = 32
        Private _Selezionato As AccordionControlElement
        Private _Sopra As AccordionControlElement
        Private _Aggiornamento As Integer
        Private ReadOnly _Righe As New List(Of Riga)
        Private ReadOnly _Suggerimento As New ToolTip

        Public Event ContextButtonClick(sender As Object, e As ContextItemClickEventArgs)
        Public Event ElementClick(sender As Object, e As ElementClickEventArgs)

        Public Sub New()
            Elements = New AccordionControlElementCollection(Me, Nothing)
            AutoScroll = True
            SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.UserPaint Or ControlStyles.ResizeRedraw, True)
            AddHandler Appearance.AccordionControl.Changed, Sub() Invalidate()
        End Sub

        Public Property GroupHeight As Integer
            Get
                Return _GroupHeight
            End Get
            Set(value As Integer)
                _GroupHeight = value : Ridisponi()
            End Set
        End Property
        Public Property ItemHeight As Integer
            Get
                Return _ItemHeight
            End Get
            Set(value As Integer)
                _ItemHeight = value : Ridisponi()
            End Set
        End Property
        Public Property SelectedElement As AccordionControlElement
            Get
                Return _Selezionato
            End Get
            Set(value As AccordionControlElement)
                _Selezionato = value : Invalidate()
            End Set
        End Property

        Public Sub SelectElement(el As AccordionControlElement)
            SelectedElement = el
            Dim r = _Righe.FirstOrDefault(Function(x) x.Element Is el)
            If r IsNot Nothing Then ScrollControlIntoView(Me) : Invalidate()
        End Sub

        Public Function AddGroup() As AccordionControlElement
            Dim g As New AccordionControlElement With {.Style = ElementStyle.Group}
            Elements.Add(g)
            Return g
        End Function

        Public Sub BeginUpdate()
            _Aggiornamento += 1
        End Sub
        Public Sub EndUpdate()
            If _Aggiornamento > 0 Then _Aggiornamento -= 1
            Ridisponi()
        End Sub
        Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit
            BeginUpdate()
        End Sub
        Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
            EndUpdate()
        End Sub

        Public Function CalcHitInfo(p As Point) As AccordionControlHitInfo
            Dim r = RigaIn(p)
            Return New AccordionControlHitInfo With {.IsInElement = r IsNot Nothing,
                .ItemInfo = If(r Is Nothing, Nothing, New AccordionElementInfo With {.Element = r.Element, .Bounds = Schermo(r.Bounds, False)})}
        End Function

        ''' <summary>Lays out the rows of the expanded elements and the content containers.</summary>
        Friend Sub Ridisponi()
            If _Aggiornamento > 0 OrElse IsDisposed Then Return
            _Righe.Clear()
            Dim y As Integer = 0
            For Each el In Elements
                Disponi(el, 0, y)
            Next
            AutoScrollMinSize = New Size(0, y)
            Invalidate()
        End Sub

        Private Sub Disponi(el As AccordionControlElement, livello As Integer, ByRef y As Integer)
            Dim h = If(el.Height > 0, el.Height, If(el.Style = ElementStyle.Group, _GroupHeight, _ItemHeight))
            Dim w = ClientSize.Width
            Dim r As New Riga With {.Element = el, .Bounds = New Rectangle(0, y, w, h), .Livello = livello}
            Dim x = w - 4
            For i = el.ContextButtons.Count - 1 To 0 Step -1
                Dim b = el.ContextButtons(i)
                Dim bw = If(b.Glyph IsNot Nothing, Misura(b.Glyph, h - 8).Width, 16) + 8
                x -= bw
                r.Bottoni.Insert(0, New KeyValuePair(Of AccordionContextButton, Rectangle)(b, New Rectangle(x, y, bw, h)))
            Next
            _Righe.Add(r)
            y += h
            Dim cc = el.ContentContainer
            If cc IsNot Nothing Then
                If cc.Parent IsNot Me Then Controls.Add(cc)
                cc.Visible = el.Expanded
                If el.Expanded Then
                    cc.SetBounds(0, y + AutoScrollPosition.Y, w, cc.Height)
                    y += cc.Height
                End If
            End If
            If el.Expanded Then
                For Each figlio In el.Elements
                    Disponi(figlio, livello + 1, y)
                Next
            End If
        End Sub

        Private Function RigaIn(p As Point) As Riga
            Dim q As New Point(p.X - AutoScrollPosition.X, p.Y - AutoScrollPosition.Y)
            Return _Righe.FirstOrDefault(Function(r) r.Bounds.Contains(q))
        End Function

        Private Function Schermo(r As Rectangle, aSchermo As Boolean) As Rectangle
            r.Offset(AutoScrollPosition)
            Return If(aSchermo, RectangleToScreen(r), r)
        End Function

        Private Function Stato(el As AccordionControlElement, comune As StateAppearances, leggi As Func(Of AppearanceObject, Boolean), Optional conControllo As Boolean = True) As AppearanceObject
            Dim scelte As New List(Of AppearanceObject)
            If Not el.Enabled Then
                scelte.Add(el.Appearance.Disabled) : scelte.Add(comune.Disabled)
            ElseIf el Is _Selezionato AndAlso el.Style = ElementStyle.Item Then
                scelte.Add(el.Appearance.Pressed) : scelte.Add(comune.Pressed)
            ElseIf el Is _Sopra Then
                scelte.Add(el.Appearance.Hovered) : scelte.Add(comune.Hovered)
            End If
            scelte.Add(el.Appearance.Normal) : scelte.Add(comune.Normal) : If conControllo Then scelte.Add(Appearance.AccordionControl)
            Return scelte.FirstOrDefault(leggi)
        End Function

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            Dim fondo = If(Appearance.AccordionControl.Options.UseBackColor, Appearance.AccordionControl.BackColor, BackColor)
            fondo = Color.FromArgb(255, fondo)
            e.Graphics.Clear(fondo)
            For Each r In _Righe
                Dim el = r.Element
                Dim comune = If(el.Style = ElementStyle.Group, Appearance.Group, If(el.ContentContainer IsNot Nothing, Appearance.ItemWithContainer, Appearance.Item))
                Dim b = Schermo(r.Bounds, False)
                If Not e.ClipRectangle.IntersectsWith(b) Then Continue For
                Dim ab = Stato(el, comune, Function(a) a.Options.UseBackColor AndAlso Not a.BackColor.IsEmpty, False)
                Dim bc = If(ab Is Nothing, fondo, Color.FromArgb(255, ab.BackColor))
                If ab Is Nothing AndAlso (el Is _Sopra OrElse (el Is _Selezionato AndAlso el.Style = ElementStyle.Item)) Then bc = Schiarisci(fondo)
                Using br As New SolidBrush(bc)
                    e.Graphics.FillRectangle(br, b)
                End Using
                Dim af = Stato(el, comune, Function(a) a.Options.UseForeColor AndAlso Not a.ForeColor.IsEmpty)
                Dim fc = If(af Is Nothing, Contrasto(bc), af.ForeColor)
                If Not el.Enabled AndAlso af Is Nothing Then fc = Color.Gray
                Dim aFont = Stato(el, comune, Function(a) a.Options.UseFont)
                Dim f = If(aFont Is Nothing, Font, aFont.Font)
                Dim x = b.X + 8 + r.Livello * 12
                Dim limite = If(r.Bottoni.Count > 0, r.Bottoni(0).Value.X, b.Right - If(el.Style = ElementStyle.Group, 20, 4))
                If el.Image IsNot Nothing Then
                    Dim s = Misura(el.Image, b.Height - 8)
                    Dim ix = If(el.ImageLayoutMode = ImageLayoutMode.MiddleCenter AndAlso el.Text = "", b.X + (b.Width - s.Width) \ 2, x)
                    e.Graphics.DrawImage(el.Image, New Rectangle(ix, b.Y + (b.Height - s.Height) \ 2, s.Width, s.Height))
                    x += s.Width + 6
                End If
                TextRenderer.DrawText(e.Graphics, el.Text, f, New Rectangle(x, b.Y, Math.Max(0, limite - x), b.Height), fc,
                                      TextFormatFlags.VerticalCenter Or TextFormatFlags.Left Or TextFormatFlags.EndEllipsis Or TextFormatFlags.SingleLine)
                If el.Style = ElementStyle.Group AndAlso el.Elements.Count > 0 Then
                    TextRenderer.DrawText(e.Graphics, If(el.Expanded, "▴", "▾"), f, New Rectangle(b.Right - 20, b.Y, 16, b.Height), fc, TextFormatFlags.VerticalCenter Or TextFormatFlags.HorizontalCenter)
                End If
                For Each kv In r.Bottoni
                    ' Any visibility other than Visible shows the button only while its row is
                    ' hovered, so Hidden behaves like Auto in this stub. In DevExpress, Hidden
                    ' keeps the context button out of sight.
                    If kv.Key.Visibility <> ContextItemVisibility.Visible AndAlso el IsNot _Sopra Then Continue For
                    Dim rb = Schermo(kv.Value, False)
                    If kv.Key.Glyph IsNot Nothing Then
                        Dim s = Misura(kv.Key.Glyph, rb.Height - 8)
                        e.Graphics.DrawImage(kv.Key.Glyph, New Rectangle(rb.X + (rb.Width - s.Width) \ 2, rb.Y + (rb.Height - s.Height) \ 2, s.Width, s.Height))
                    Else
                        TextRenderer.DrawText(e.Graphics, "…", f, rb, fc, TextFormatFlags.VerticalCenter Or TextFormatFlags.HorizontalCenter)
                    End If
                Next
            Next
        End Sub

        Protected Overrides Sub OnResize(e As EventArgs)
            MyBase.OnResize(e)
            Ridisponi()
        End Sub

        Protected Overrides Sub OnScroll(se As ScrollEventArgs)
            MyBase.OnScroll(se)
            Ridisponi()
        End Sub

        Protected Overrides Sub OnMouseWheel(e As MouseEventArgs)
            MyBase.OnMouseWheel(e)
            Ridisponi()
        End Sub

        Protected Overrides Sub OnMouseMove(e As MouseEventArgs)
            MyBase.OnMouseMove(e)
            Dim r = RigaIn(e.Location)
            Dim el = r?.Element
            If el IsNot _Sopra Then
                _Sopra = el
                Cursor = If(el IsNot Nothing, Cursors.Hand, Cursors.Default)
                _Suggerimento.SetToolTip(Me, If(el Is Nothing, "", TestoSuggerimento(el.SuperTip)))
                Invalidate()
            End If
        End Sub

        Protected Overrides Sub OnMouseLeave(e As EventArgs)
            MyBase.OnMouseLeave(e)
            _Sopra = Nothing : Invalidate()
        End Sub

        Protected Overrides Sub OnMouseClick(e As MouseEventArgs)
            MyBase.OnMouseClick(e)
            If e.Button <> MouseButtons.Left Then Return
            Dim r = RigaIn(e.Location)
            If r Is Nothing OrElse Not r.Element.Enabled Then Return
            Dim q As New Point(e.X - AutoScrollPosition.X, e.Y - AutoScrollPosition.Y)
            For Each kv In r.Bottoni
                If kv.Value.Contains(q) Then
                    RaiseEvent ContextButtonClick(Me, NuovoContextClick(kv.Key, Schermo(kv.Value, True)))
                    Return
                End If
            Next
            Dim el = r.Element
            If el.Style = ElementStyle.Group Then
                el.Expanded = Not el.Expanded
            ElseIf AllowItemSelection Then
                SelectedElement = el
            End If
            RaiseEvent ElementClick(Me, New ElementClickEventArgs(el))
            el.RaiseClick()
        End Sub

        ''' <summary>Builds the Utils event args for a context button (filled by its constructor or its properties).</summary>
        Private Shared Function NuovoContextClick(b As AccordionContextButton, schermo As Rectangle) As ContextItemClickEventArgs
            Dim t = GetType(ContextItemClickEventArgs)
            Dim c = t.GetConstructors().OrderByDescending(Function(x) x.GetParameters().Length).First()
            Dim a = c.Invoke(c.GetParameters().Select(Function(p) If(p.ParameterType Is GetType(Rectangle), schermo,
                If(p.ParameterType.IsInstanceOfType(b), b, If(p.ParameterType.IsValueType, Activator.CreateInstance(p.ParameterType), Nothing)))).ToArray())
            For Each nome In {"Item", "ScreenBounds"}
                Dim pr = t.GetProperty(nome)
                If pr IsNot Nothing AndAlso pr.CanWrite Then pr.SetValue(a, If(nome = "Item", CObj(b), schermo))
            Next
            Return a
        End Function
    End Class

End Namespace
