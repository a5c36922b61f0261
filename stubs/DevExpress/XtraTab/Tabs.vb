' Stand-in for DevExpress (can't be had here): the tab control and its pages (XtraTab). Covers
' only what Zenrerex calls; a Windows Forms TabControl whose headers can be hidden and pages shown/hidden.
Imports System.ComponentModel
Imports DevExpress.Utils
Imports DevExpress.XtraEditors.Controls

Namespace DevExpress.XtraTab

    ''' <summary>
    ''' A Windows Forms TabControl plays the tab control here. Each change of selected page is
    ''' raised as SelectedPageChanged together with the page left. ShowTabHeader False shrinks the
    ''' headers to 1-pixel flat buttons, and DisplayRectangle then gives the page the whole client
    ''' area. PageVisible runs through MostraPagina, which takes a hidden page out of TabPages; on
    ''' showing, it counts the pages of _Ordine before it that are still present, so with A, B, C a
    ''' hidden B comes back at index 1.
    ''' </summary>
    Public Enum TabHeaderLocation
        Top = 0
        Bottom = 1
        Left = 2
        Right = 3
    End Enum

    Public Enum TabOrientation
        [Default] = 0
        Horizontal = 1
        Vertical = 2
    End Enum

    ''' <summary>Appearances of tab pages: header and page area.</summary>
    Public Class PageAppearance
        Public ReadOnly Property Header As New AppearanceObject
        Public ReadOnly Property HeaderActive As New AppearanceObject
        Public ReadOnly Property PageClient As New AppearanceObject
    End Class

    Public Class TabPageChangedEventArgs
        Inherits EventArgs
        Public ReadOnly Property PrevPage As XtraTabPage
        Public ReadOnly Property Page As XtraTabPage
        Public Sub New(prevPage As XtraTabPage, page As XtraTabPage)
            Me.PrevPage = prevPage : Me.Page = page
        End Sub
    End Class

    Public Delegate Sub TabPageChangedEventHandler(sender As Object, e As TabPageChangedEventArgs)

    ''' <summary>A TabPage; PageVisible=False takes it out of its tab control until shown again.</summary>
    Public Class XtraTabPage
        Inherits TabPage
        Public ReadOnly Property Appearance As New PageAppearance
        Private _PageVisible As Boolean = True
        Friend Contenitore As XtraTabControl

        Public Sub New()
            AddHandler Appearance.PageClient.Changed, Sub() Appearance.PageClient.ApplicaA(Me)
        End Sub

        Protected Overrides Sub OnParentChanged(e As EventArgs)
            MyBase.OnParentChanged(e)
            Dim t = TryCast(Parent, XtraTabControl)
            If t IsNot Nothing Then Contenitore = t
        End Sub

        ''' <summary>
        ''' In this stub PageVisible False removes the page from TabPages, so counts and indexes
        ''' skip it until it is shown again, unlike DevExpress, where a hidden page stays in
        ''' TabPages with only its header hidden.
        ''' </summary>
        Public Property PageVisible As Boolean
            Get
                Return _PageVisible
            End Get
            Set(value As Boolean)
                If value = _PageVisible Then Return
                _PageVisible = value
                If Contenitore IsNot Nothing Then Contenitore.MostraPagina(Me, value)
            End Set
        End Property
    End Class

    ''' <summary>A TabControl with the callers' settings: hidden headers, header place, page events.</summary>
    ''' <summary>The pages of an XtraTabControl; Add(text) makes the page and returns it.</summary>
    Public Class XtraTabPageCollection
        Inherits TabControl.TabPageCollection
        Public Sub New(owner As TabControl)
            MyBase.New(owner)
        End Sub
        Public Shadows Function Add() As XtraTabPage
            Return Add("")
        End Function
        Public Shadows Function Add(text As String) As XtraTabPage
            Dim pagina As New XtraTabPage With {.Text = text}
            MyBase.Add(pagina)
            Return pagina
        End Function
        Public Shadows Sub Add(pagina As TabPage)
            MyBase.Add(pagina)
        End Sub
    End Class

    Public Class XtraTabControl
        Inherits TabControl
        Implements ISupportInitialize
        Private _Pagine As XtraTabPageCollection
        Public Shadows ReadOnly Property TabPages As XtraTabPageCollection
            Get
                If _Pagine Is Nothing Then _Pagine = New XtraTabPageCollection(Me)
                Return _Pagine
            End Get
        End Property
        Public Shadows ReadOnly Property Appearance As New AppearanceObject
        Public ReadOnly Property AppearancePage As New PageAppearance
        Public ReadOnly Property LookAndFeel As New DevExpress.LookAndFeel.UserLookAndFeel
        Public Property BorderStyle As BorderStyles
        Public Property BorderStylePage As BorderStyles
        Public Event SelectedPageChanged As TabPageChangedEventHandler
        Private _ShowTabHeader As DefaultBoolean = DefaultBoolean.Default
        Private _HeaderLocation As TabHeaderLocation
        Private _HeaderOrientation As TabOrientation
        Private _Precedente As XtraTabPage
        ' Hidden pages, and every page in its first order (to put a page back in place).
        Private ReadOnly _Nascoste As New List(Of XtraTabPage)
        Private ReadOnly _Ordine As New List(Of TabPage)

        Public Sub New()
            AddHandler Appearance.Changed, Sub() Appearance.ApplicaA(Me)
            AddHandler AppearancePage.PageClient.Changed, Sub()
                                                              For Each p As TabPage In TabPages
                                                                  AppearancePage.PageClient.ApplicaA(p)
                                                              Next
                                                          End Sub
        End Sub

        Public Property SelectedTabPage As XtraTabPage
            Get
                Return TryCast(SelectedTab, XtraTabPage)
            End Get
            Set(value As XtraTabPage)
                If value IsNot Nothing AndAlso TabPages.Contains(value) Then SelectedTab = value
            End Set
        End Property

        Protected Overrides Sub OnSelectedIndexChanged(e As EventArgs)
            MyBase.OnSelectedIndexChanged(e)
            Dim ora As XtraTabPage = SelectedTabPage
            If ora Is _Precedente Then Return
            Dim prima As XtraTabPage = _Precedente
            _Precedente = ora
            RaiseEvent SelectedPageChanged(Me, New TabPageChangedEventArgs(prima, ora))
        End Sub

        Protected Overrides Sub OnControlAdded(e As ControlEventArgs)
            MyBase.OnControlAdded(e)
            If AppearancePage.PageClient.Options.UseBackColor Then AppearancePage.PageClient.ApplicaA(e.Control)
            If Not _Ordine.Contains(TryCast(e.Control, TabPage)) Then _Ordine.Add(TryCast(e.Control, TabPage))
            Dim p = TryCast(e.Control, XtraTabPage)
            If p IsNot Nothing AndAlso Not p.PageVisible Then MostraPagina(p, False)
            If _Precedente Is Nothing Then _Precedente = SelectedTabPage
        End Sub

        ''' <summary>False: no headers; the selected page fills the control.</summary>
        Public Property ShowTabHeader As DefaultBoolean
            Get
                Return _ShowTabHeader
            End Get
            Set(value As DefaultBoolean)
                _ShowTabHeader = value
                If value = DefaultBoolean.False Then
                    MyBase.Appearance = TabAppearance.FlatButtons
                    SizeMode = TabSizeMode.Fixed
                    ItemSize = New Size(0, 1)
                Else
                    MyBase.Appearance = TabAppearance.Normal
                    SizeMode = TabSizeMode.Normal
                    ItemSize = New Size(0, 18)
                End If
                PerformLayout() : Invalidate()
            End Set
        End Property

        Public Overrides ReadOnly Property DisplayRectangle As Rectangle
            Get
                If _ShowTabHeader = DefaultBoolean.False Then Return ClientRectangle
                Return MyBase.DisplayRectangle
            End Get
        End Property

        Public Property HeaderLocation As TabHeaderLocation
            Get
                Return _HeaderLocation
            End Get
            Set(value As TabHeaderLocation)
                _HeaderLocation = value
                Alignment = CType(value, TabAlignment)
            End Set
        End Property

        Public Property HeaderOrientation As TabOrientation
            Get
                Return _HeaderOrientation
            End Get
            Set(value As TabOrientation)
                ' Only stored in this stub, unlike DevExpress, where it turns the header text.
                _HeaderOrientation = value
            End Set
        End Property

        Friend Sub MostraPagina(p As XtraTabPage, visibile As Boolean)
            If Not visibile Then
                If Not TabPages.Contains(p) Then Return
                _Nascoste.Add(p)
                TabPages.Remove(p)
                p.Contenitore = Me
            ElseIf _Nascoste.Remove(p) Then
                Dim i As Integer = _Ordine.Take(_Ordine.IndexOf(p)).Count(Function(x) TabPages.Contains(x))
                TabPages.Insert(i, p)
            End If
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

End Namespace
