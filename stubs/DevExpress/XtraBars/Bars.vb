' Stand-in for DevExpress XtraBars (can't be had here): bar manager, bars, bar items and popup menus,
' with only what Zenrerex calls. Written from the program's own uses; bars are ToolStrips in their dock
' controls and a PopupMenu is a ContextMenuStrip.
Imports System.Collections.ObjectModel
Imports DevExpress.Utils

Namespace DevExpress.XtraBars

    Public Enum BarItemVisibility
        Always = 0
        Never = 1
        OnlyInCustomizing = 2
        OnlyInRuntime = 3
    End Enum

    Public Enum BarItemLinkAlignment
        [Default] = 0
        Left = 1
        Right = 2
    End Enum

    Public Enum BarItemPaintStyle
        Standard = 0
        Caption = 1
        CaptionInMenu = 2
        CaptionGlyph = 3
    End Enum

    Public Enum BarLinkUserDefines
        None = 0
        PaintStyle = 1
    End Enum

    Public Enum BarDockStyle
        None = 0
        Left = 1
        Top = 2
        Right = 3
        Bottom = 4
        Standalone = 5
    End Enum

    <Flags>
    Public Enum BarCanDockStyle
        None = 0
        Floating = 1
        Left = 2
        Top = 4
        Right = 8
        Bottom = 16
        Standalone = 32
        All = 63
    End Enum

    Public Delegate Sub ItemClickEventHandler(sender As Object, e As ItemClickEventArgs)

    Public Class ItemClickEventArgs
        Inherits EventArgs
        Public ReadOnly Property Item As BarItem
        Public Sub New(item As BarItem)
            Me.Item = item
        End Sub
    End Class

    ''' <summary>One command of a bar or popup menu; shown as a ToolStrip item wherever it is linked.</summary>
    Public Class BarItem
        Inherits System.ComponentModel.Component

        Private _Caption As String = ""
        Private _Glyph As Image
        Private _Visibility As BarItemVisibility
        Private _Enabled As Boolean = True
        Friend ReadOnly Voci As New List(Of ToolStripItem)
        Friend Manager As BarManager
        Private Shared ReadOnly SenzaGlyph As New Bitmap(16, 16)

        Public Property Tag As Object
        Public Property Name As String = ""
        Public Property Id As Integer
        Public Property Alignment As BarItemLinkAlignment
        Public ReadOnly Property ItemAppearance As New StateAppearances
        Public ReadOnly Property ItemInMenuAppearance As New StateAppearances

        Public Event ItemClick As ItemClickEventHandler

        Public Property Caption As String
            Get
                Return _Caption
            End Get
            Set(value As String)
                _Caption = value : Aggiorna()
            End Set
        End Property
        Public Property Glyph As Image
            Get
                Return _Glyph
            End Get
            Set(value As Image)
                _Glyph = value : Aggiorna()
            End Set
        End Property
        Public Property Visibility As BarItemVisibility
            Get
                Return _Visibility
            End Get
            Set(value As BarItemVisibility)
                _Visibility = value : Aggiorna()
            End Set
        End Property
        Public Property Enabled As Boolean
            Get
                Return _Enabled
            End Get
            Set(value As Boolean)
                _Enabled = value : Aggiorna()
            End Set
        End Property

        ''' <summary>Raises ItemClick as a click on the item does.</summary>
        Public Sub PerformClick()
            RaiseEvent ItemClick(If(CObj(Manager), Me), New ItemClickEventArgs(Me))
        End Sub

        ''' <summary>Font from the item's appearance (state Normal first), Nothing if none is in force.</summary>
        Friend Shared Function FontDi(a As StateAppearances) As Font
            If a.Normal.Options.UseFont Then Return a.Normal.Font
            If a.Options.UseFont Then Return a.Font
            Return Nothing
        End Function

        ''' <summary>Makes the ToolStrip item that shows this bar item.</summary>
        Friend Overridable Function CreaVoce(inMenu As Boolean, stile As BarItemPaintStyle) As ToolStripItem
            Dim v As ToolStripItem = If(inMenu, New ToolStripMenuItem, CType(New ToolStripButton, ToolStripItem))
            AddHandler v.Click, Sub() PerformClick()
            Return Registra(v, inMenu, stile)
        End Function

        Friend Function Registra(v As ToolStripItem, inMenu As Boolean, stile As BarItemPaintStyle) As ToolStripItem
            v.Tag = Me
            If Not inMenu AndAlso stile = BarItemPaintStyle.Standard AndAlso _Glyph IsNot Nothing Then v.DisplayStyle = ToolStripItemDisplayStyle.Image
            If Alignment = BarItemLinkAlignment.Right Then v.Alignment = ToolStripItemAlignment.Right
            Voci.Add(v)
            MostraIn(v)
            Return v
        End Function

        Protected Sub Aggiorna()
            For Each v In Voci
                MostraIn(v)
            Next
        End Sub

        Protected Overridable Sub MostraIn(v As ToolStripItem)
            v.Text = _Caption
            v.ToolTipText = _Caption
            v.Image = If(_Glyph Is Nothing AndAlso _Caption = "", SenzaGlyph, _Glyph) ' with neither caption nor glyph it keeps a glyph's room, so it can be clicked
            v.Enabled = _Enabled
            ' Only Never hides the item, so OnlyInCustomizing items stay visible at run time;
            ' DevExpress hides them outside customization.
            v.Visible = _Visibility <> BarItemVisibility.Never
            Dim f As Font = FontDi(ItemAppearance)
            If f IsNot Nothing Then v.Font = f
            Dim m = ItemInMenuAppearance.Normal
            If m.Options.UseBackColor AndAlso Not m.BackColor.IsEmpty AndAlso TypeOf v.Owner Is ToolStripDropDown Then v.BackColor = m.BackColor
        End Sub
    End Class

    Public Class BarButtonItem
        Inherits BarItem
    End Class

    Public Class BarCheckItem
        Inherits BarItem
        ''' <summary>
        ''' A click raises ItemClick but never flips Checked, because neither the ToolStripButton
        ''' nor the menu item is set to check on click; DevExpress toggles Checked itself.
        ''' </summary>
        Private _Checked As Boolean
        Public Property Checked As Boolean
            Get
                Return _Checked
            End Get
            Set(value As Boolean)
                _Checked = value : Aggiorna()
            End Set
        End Property
        Public Property BindableChecked As Boolean
            Get
                Return Checked
            End Get
            Set(value As Boolean)
                Checked = value
            End Set
        End Property
        Protected Overrides Sub MostraIn(v As ToolStripItem)
            MyBase.MostraIn(v)
            If TypeOf v Is ToolStripButton Then CType(v, ToolStripButton).Checked = _Checked
            If TypeOf v Is ToolStripMenuItem Then CType(v, ToolStripMenuItem).Checked = _Checked
        End Sub
    End Class

    ''' <summary>A text row (not clickable).</summary>
    Public Class BarStaticItem
        Inherits BarItem
        Public Property TextAlignment As StringAlignment = StringAlignment.Near
        Friend Overrides Function CreaVoce(inMenu As Boolean, stile As BarItemPaintStyle) As ToolStripItem
            Dim a = {ContentAlignment.MiddleLeft, ContentAlignment.MiddleCenter, ContentAlignment.MiddleRight}(TextAlignment)
            Return Registra(New ToolStripLabel With {.TextAlign = a, .ImageAlign = ContentAlignment.MiddleLeft}, inMenu, stile)
        End Function
    End Class

    ''' <summary>A sub-menu: its links open in a drop-down.</summary>
    Public Class BarSubItem
        Inherits BarItem
        Public ReadOnly Property LinksPersistInfo As New LinksInfo
        Friend Overrides Function CreaVoce(inMenu As Boolean, stile As BarItemPaintStyle) As ToolStripItem
            Dim v As ToolStripDropDownItem = If(inMenu, New ToolStripMenuItem, CType(New ToolStripDropDownButton, ToolStripDropDownItem))
            Dim f As Font = FontDi(ItemInMenuAppearance)
            For Each l In LinksPersistInfo
                If l.Item Is Nothing Then Continue For
                If l.BeginGroup Then v.DropDownItems.Add(New ToolStripSeparator)
                Dim sv = l.Item.CreaVoce(True, l.PaintStyle)
                If f IsNot Nothing AndAlso FontDi(l.Item.ItemAppearance) Is Nothing Then sv.Font = f
                v.DropDownItems.Add(sv)
            Next
            Return Registra(v, inMenu, stile)
        End Function
    End Class

    ''' <summary>A link of an item in a bar or sub-menu.</summary>
    Public Class LinkPersistInfo
        Public ReadOnly Property Item As BarItem
        Public ReadOnly Property BeginGroup As Boolean
        Public ReadOnly Property PaintStyle As BarItemPaintStyle = BarItemPaintStyle.Standard
        Public Sub New(item As BarItem)
            Me.Item = item
        End Sub
        Public Sub New(item As BarItem, beginGroup As Boolean)
            Me.Item = item : Me.BeginGroup = beginGroup
        End Sub
        Public Sub New(userDefines As BarLinkUserDefines, item As BarItem, paintStyle As BarItemPaintStyle)
            Me.Item = item : Me.PaintStyle = paintStyle
        End Sub
        ''' <summary>
        ''' Only the item, the group start and the paint style are kept; the key tip, the visibility
        ''' and glyph flags, the width and the glyph are ignored here, and so is userDefines in
        ''' every constructor that takes it.
        ''' </summary>
        Public Sub New(userDefines As BarLinkUserDefines, item As BarItem, keyTip As String, beginGroup As Boolean, mostra As Boolean, mostraGlyph As Boolean, larghezza As Integer, glyph As Object, paintStyle As BarItemPaintStyle)
            Me.Item = item : Me.BeginGroup = beginGroup : Me.PaintStyle = paintStyle
        End Sub
    End Class

    Public Class LinksInfo
        Inherits Collection(Of LinkPersistInfo)
        Public Sub AddRange(links As LinkPersistInfo())
            For Each l In links
                Add(l)
            Next
        End Sub
    End Class

    ''' <summary>
    ''' Only MultiLine and UseWholeRow have an effect, choosing the flow layout in CreaStriscia; the
    ''' other options are stored and never read.
    ''' </summary>
    Public Class BarOptions
        Public Property AllowDelete As Boolean
        Public Property AllowQuickCustomization As Boolean = True
        Public Property DisableClose As Boolean
        Public Property DisableCustomization As Boolean
        Public Property DrawDragBorder As Boolean = True
        Public Property MinHeight As Integer
        Public Property MultiLine As Boolean
        Public Property UseWholeRow As Boolean
    End Class

    ''' <summary>A toolbar (or main menu/status bar) of a BarManager, shown as a ToolStrip in its dock control.</summary>
    Public Class Bar
        Public Property BarName As String = ""
        Public Property Text As String = ""
        ''' <summary>
        ''' DockCol, DockRow, FloatLocation and CanDockStyle are stored only: bars that share a dock
        ''' control are placed by the order in which they are added, and no bar can float or be
        ''' dragged.
        ''' </summary>
        Public Property DockCol As Integer
        Public Property DockRow As Integer
        Public Property DockStyle As BarDockStyle = BarDockStyle.Top
        Public Property CanDockStyle As BarCanDockStyle = BarCanDockStyle.All
        Public Property FloatLocation As Point
        Public Property StandaloneBarDockControl As StandaloneBarDockControl
        Public ReadOnly Property OptionsBar As New BarOptions
        Public ReadOnly Property BarAppearance As New StateAppearances
        Public ReadOnly Property LinksPersistInfo As New LinksInfo
        Friend Striscia As ToolStrip

        Friend Function CreaStriscia(menu As Boolean) As ToolStrip
            Dim ts As ToolStrip = If(menu, New MenuStrip, New ToolStrip)
            ts.Text = Text : ts.GripStyle = ToolStripGripStyle.Hidden : ts.CanOverflow = True
            If OptionsBar.MultiLine OrElse Not OptionsBar.UseWholeRow Then ts.LayoutStyle = ToolStripLayoutStyle.Flow
            Dim f As Font = BarItem.FontDi(BarAppearance)
            If f IsNot Nothing Then ts.Font = f
            For Each l In LinksPersistInfo
                If l.Item Is Nothing Then Continue For
                If l.BeginGroup AndAlso ts.Items.Count > 0 Then ts.Items.Add(New ToolStripSeparator)
                ts.Items.Add(l.Item.CreaVoce(menu, l.PaintStyle))
            Next
            Striscia = ts
            Return ts
        End Function
    End Class

    Public Class BarsCollection
        Inherits Collection(Of Bar)
        Public Sub AddRange(bars As Bar())
            For Each b In bars
                Add(b)
            Next
        End Sub
    End Class

    ''' <summary>The items of a BarManager.</summary>
    Public Class BarItems
        Inherits Collection(Of BarItem)
        Private ReadOnly _Manager As BarManager
        Friend Sub New(m As BarManager)
            _Manager = m
        End Sub
        Public Sub AddRange(items As BarItem())
            For Each i In items
                Add(i)
            Next
        End Sub
        Public Function CreateButton(caption As String) As BarButtonItem
            Dim b As New BarButtonItem With {.Caption = caption}
            Add(b)
            Return b
        End Function
        Public Function CreateMenu(caption As String, items As BarItem()) As BarSubItem
            Dim s As New BarSubItem With {.Caption = caption}
            For Each i In items
                s.LinksPersistInfo.Add(New LinkPersistInfo(i))
            Next
            Add(s)
            Return s
        End Function
        Protected Overrides Sub InsertItem(index As Integer, item As BarItem)
            MyBase.InsertItem(index, item)
            item.Manager = _Manager
            If item.Id = 0 Then item.Id = _Manager.MaxItemId : _Manager.MaxItemId += 1
        End Sub
        Protected Overrides Sub RemoveItem(index As Integer)
            Me(index).Manager = Nothing
            MyBase.RemoveItem(index)
        End Sub
        Protected Overrides Sub ClearItems()
            For Each i In Me
                i.Manager = Nothing
            Next
            MyBase.ClearItems()
        End Sub
    End Class

    ''' <summary>Holds the items and bars of a form and puts the bars in their dock controls.</summary>
    Public Class BarManager
        Inherits System.ComponentModel.Component
        Implements System.ComponentModel.ISupportInitialize

        Public ReadOnly Property Items As BarItems
        Public ReadOnly Property Bars As New BarsCollection
        Public ReadOnly Property DockControls As New Collection(Of BarDockControl)
        Public Property Form As Control
        Public Property Controller As BarAndDockingController
        Public Property MainMenu As Bar
        Public Property StatusBar As Bar
        Public Property MaxItemId As Integer
        Private _Init As Boolean

        Public Sub New()
            Items = New BarItems(Me)
        End Sub
        Public Sub New(container As System.ComponentModel.IContainer)
            Me.New()
            If container IsNot Nothing Then container.Add(Me)
        End Sub

        Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit
            _Init = True
        End Sub
        Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
            ' Strips are built only here, once per bar, so bars or links added after EndInit never
            ' appear, whereas DevExpress updates its bars whenever their links change.
            _Init = False
            MostraBarre()
        End Sub

        ''' <summary>Builds a ToolStrip per bar and docks it in the bar's dock control.</summary>
        Private Sub MostraBarre()
            For Each b In Bars
                If b.Striscia IsNot Nothing Then Continue For
                Dim dc As BarDockControl = b.StandaloneBarDockControl
                If dc Is Nothing OrElse b.DockStyle <> BarDockStyle.Standalone Then
                    Dim d As DockStyle = If(b.DockStyle = BarDockStyle.Bottom, DockStyle.Bottom, If(b.DockStyle = BarDockStyle.Left, DockStyle.Left, If(b.DockStyle = BarDockStyle.Right, DockStyle.Right, DockStyle.Top)))
                    ' No dock control is created here: a bar shows only if DockControls already
                    ' holds a non-standalone control docked on its side, otherwise it is skipped
                    ' silently.
                    dc = DockControls.FirstOrDefault(Function(x) Not TypeOf x Is StandaloneBarDockControl AndAlso x.Dock = d)
                End If
                If dc Is Nothing Then Continue For
                Dim ts = b.CreaStriscia(b Is MainMenu)
                If b Is StatusBar Then ts.Dock = DockStyle.Fill
                dc.Controls.Add(ts)
                If (dc.Dock = DockStyle.Top OrElse dc.Dock = DockStyle.Bottom) AndAlso dc.Height < ts.Height Then dc.Height = ts.Height
            Next
        End Sub
    End Class

    ''' <summary>The strip along a form side that holds docked bars.</summary>
    Public Class BarDockControl
        Inherits Panel
    End Class

    ''' <summary>A bar dock control placed anywhere in the form (bars with DockStyle Standalone).</summary>
    Public Class StandaloneBarDockControl
        Inherits BarDockControl
    End Class

    Public Class BarPropertiesBar
        Public Property AllowLinkLighting As Boolean = True
        Public Property DefaultGlyphSize As Size = New Size(16, 16)
        Public Property DefaultLargeGlyphSize As Size = New Size(32, 32)
    End Class

    ''' <summary>Shared bar look settings: kept, with no effect here.</summary>
    Public Class BarAndDockingController
        Inherits System.ComponentModel.Component
        Implements System.ComponentModel.ISupportInitialize
        Public ReadOnly Property LookAndFeel As New DevExpress.LookAndFeel.UserLookAndFeel
        Public ReadOnly Property PropertiesBar As New BarPropertiesBar
        Public Sub New()
        End Sub
        Public Sub New(container As System.ComponentModel.IContainer)
            If container IsNot Nothing Then container.Add(Me)
        End Sub
        Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
        End Sub
    End Class

    ''' <summary>A context menu of bar items (ContextMenuStrip); AddItems links items, ShowPopup opens it.</summary>
    Public Class PopupMenu
        Inherits ContextMenuStrip
        Implements System.ComponentModel.ISupportInitialize

        Private ReadOnly _Link As New List(Of BarItem)
        Public Property Manager As BarManager

        Public Sub New()
            ImageScalingSize = New Size(24, 24)
        End Sub
        Public Sub New(container As System.ComponentModel.IContainer)
            MyBase.New(container)
            ImageScalingSize = New Size(24, 24)
        End Sub

        ''' <summary>Links the items (they join the manager); links to items that left the manager are dropped.</summary>
        Public Sub AddItems(items As BarItem())
            If Manager IsNot Nothing Then _Link.RemoveAll(Function(i) Not Manager.Items.Contains(i))
            For Each i In items
                If i Is Nothing OrElse _Link.Contains(i) Then Continue For
                If Manager IsNot Nothing AndAlso i.Manager Is Nothing Then Manager.Items.Add(i)
                _Link.Add(i)
            Next
        End Sub

        Public Sub ShowPopup(p As Point)
            For Each v As ToolStripItem In Items
                If TypeOf v.Tag Is BarItem Then CType(v.Tag, BarItem).Voci.Remove(v)
            Next
            Items.Clear()
            If Manager IsNot Nothing Then _Link.RemoveAll(Function(i) Not Manager.Items.Contains(i))
            For Each i In _Link
                Items.Add(i.CreaVoce(True, BarItemPaintStyle.CaptionGlyph))
            Next
            If Items.Count > 0 Then Show(p)
        End Sub

        Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
        End Sub
    End Class

End Namespace
