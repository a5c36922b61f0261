' Stand-in for DevExpress (can't be had here): XtraTreeList, only what Zenrerex calls. A TreeList hosts a
' TreeView; a node shows its first column's value, then the other visible columns' values.
Imports System.ComponentModel
Imports DevExpress.Utils
Imports DevExpress.XtraTreeList.Columns
Imports DevExpress.XtraTreeList.Nodes

Namespace DevExpress.XtraTreeList.Columns
    ''' <summary>
    ''' A TreeView inside the control plays the tree. Each TreeListNode owns a TreeNode, and
    ''' TreeListNodes mirrors every insert, removal and clear into the TreeView's own collection. A
    ''' node's text is its values joined by a bar: the first value always, and the rest only when
    ''' their column is Visible and the value is not empty. IndiceColonna finds a column from a
    ''' column, a FieldName or Name, or an index, and Stile restyles nodes from the NodeCellStyle
    ''' event after selection and after updates.
    ''' </summary>
    Public Class OptionsColumn
        Public Property AllowEdit As Boolean = True
        Public Property AllowMove As Boolean = True
        Public Property AllowMoveToCustomizationForm As Boolean = True
        Public Property AllowSort As Boolean = True
        Public Property FixedWidth As Boolean
        Public Property [ReadOnly] As Boolean
        Public Property ShowInCustomizationForm As Boolean = True
    End Class

    Public Class TreeListColumn
        Inherits Component
        Public Property Name As String = ""
        Public Property Caption As String = ""
        Public Property FieldName As String = ""
        Public Property Visible As Boolean
        Public Property VisibleIndex As Integer = -1
        Public Property Width As Integer = 100
        Public ReadOnly Property AppearanceCell As New AppearanceObject
        Public ReadOnly Property AppearanceHeader As New AppearanceObject
        Public ReadOnly Property OptionsColumn As New OptionsColumn
    End Class
End Namespace

Namespace DevExpress.XtraTreeList.Nodes
    Public Class TreeListNodes
        Inherits System.Collections.ObjectModel.Collection(Of TreeListNode)
        Private ReadOnly Vista As TreeNodeCollection
        Friend Sub New(vista As TreeNodeCollection)
            Me.Vista = vista
        End Sub
        Protected Overrides Sub InsertItem(index As Integer, item As TreeListNode)
            MyBase.InsertItem(index, item) : Vista.Insert(index, item.Nodo)
        End Sub
        Protected Overrides Sub RemoveItem(index As Integer)
            Vista.Remove(Me(index).Nodo) : MyBase.RemoveItem(index)
        End Sub
        Protected Overrides Sub ClearItems()
            MyBase.ClearItems() : Vista.Clear()
        End Sub
    End Class

    Public Class TreeListNode
        Friend ReadOnly Nodo As New TreeNode
        Friend ReadOnly Lista As TreeList
        Private ReadOnly Valori As New List(Of Object)
        Public ReadOnly Property Nodes As TreeListNodes
        Public Property ParentNode As TreeListNode
        Public Property Tag As Object
        Friend Sub New(lista As TreeList, valori As Object())
            Me.Lista = lista : Nodo.Tag = Me
            Nodes = New TreeListNodes(Nodo.Nodes)
            If valori IsNot Nothing Then Me.Valori.AddRange(valori)
            AggiornaTesto()
        End Sub
        Public Function GetValue(colonna As Object) As Object
            Dim i As Integer = Lista.IndiceColonna(colonna)
            Return If(i >= 0 AndAlso i < Valori.Count, Valori(i), Nothing)
        End Function
        Public Sub SetValue(colonna As Object, valore As Object)
            Dim i As Integer = Lista.IndiceColonna(colonna)
            If i < 0 Then Return
            While Valori.Count <= i : Valori.Add(Nothing) : End While
            Valori(i) = valore : AggiornaTesto()
        End Sub
        Public Property Expanded As Boolean
            Get
                Return Nodo.IsExpanded
            End Get
            Set(value As Boolean)
                If value Then Nodo.Expand() Else Nodo.Collapse()
            End Set
        End Property
        Public ReadOnly Property HasChildren As Boolean
            Get
                Return Nodes.Count > 0
            End Get
        End Property
        Public Sub ExpandAll()
            Nodo.ExpandAll()
        End Sub
        Friend Sub AggiornaTesto()
            Dim parti As New List(Of String)
            For i = 0 To Valori.Count - 1
                If i = 0 OrElse (Lista.ColonnaVisibile(i) AndAlso Convert.ToString(Valori(i)) <> "") Then parti.Add(Convert.ToString(Valori(i)))
            Next
            Nodo.Text = String.Join("   |   ", parti)
        End Sub
    End Class
End Namespace

Namespace DevExpress.XtraTreeList

    Public Enum LineStyle
        None = 0
        Percent50 = 1
        Dark = 2
        Solid = 3
        NoLines = 4
    End Enum

    Public Enum DrawFocusRectStyle
        None = 0
        CellFocus = 1
        RowFocus = 2
        RowFullFocus = 3
    End Enum

    Public Class TreeListHitInfo
        Public Property Node As TreeListNode
    End Class

    Public Class GetCustomNodeCellStyleEventArgs
        Inherits EventArgs
        Public ReadOnly Property Node As TreeListNode
        Public ReadOnly Property Column As TreeListColumn
        Public ReadOnly Property Appearance As New AppearanceObject
        Public Sub New(nodo As TreeListNode, colonna As TreeListColumn)
            Node = nodo : Column = colonna
        End Sub
    End Class

    Public Class TreeListAppearanceCollection
        Public ReadOnly Property Caption As New AppearanceObject
        Public ReadOnly Property Row As New AppearanceObject
        Public ReadOnly Property FocusedRow As New AppearanceObject
    End Class
    Public Class TreeListOptionsBehavior
        Public Property Editable As Boolean = True
    End Class
    Public Class TreeListOptionsLayout
        Public Property AddNewColumns As Boolean = True
        Public Property RemoveOldColumns As Boolean = True
    End Class
    Public Class TreeListOptionsSelection
        Public Property EnableAppearanceFocusedCell As Boolean = True
        Public Property EnableAppearanceFocusedRow As Boolean = True
    End Class
    Public Class TreeListOptionsView
        Public Property FocusRectStyle As DrawFocusRectStyle = DrawFocusRectStyle.CellFocus
        Public Property ShowCaption As Boolean
        Public Property ShowColumns As Boolean = True
        Public Property ShowIndicator As Boolean = True
        Public Property ShowVertLines As Boolean = True
    End Class

    Public Class TreeListColumnCollection
        Inherits List(Of TreeListColumn)
    End Class

    ''' <summary>A tree of nodes with column values, shown in a TreeView.</summary>
    Public Class TreeList
        Inherits Control
        Implements ISupportInitialize

        Private ReadOnly Vista As New TreeView With {.Dock = DockStyle.Fill, .HideSelection = False, .BorderStyle = Windows.Forms.BorderStyle.None}
        Private ReadOnly Titolo As New Label With {.Dock = DockStyle.Top, .Visible = False, .Height = 24, .TextAlign = ContentAlignment.MiddleLeft}
        Public ReadOnly Property Nodes As TreeListNodes
        Public ReadOnly Property Columns As New TreeListColumnCollection
        Public ReadOnly Property Appearance As New TreeListAppearanceCollection
        Public ReadOnly Property LookAndFeel As New DevExpress.LookAndFeel.UserLookAndFeel
        Public ReadOnly Property OptionsBehavior As New TreeListOptionsBehavior
        Public ReadOnly Property OptionsLayout As New TreeListOptionsLayout
        Public ReadOnly Property OptionsSelection As New TreeListOptionsSelection
        Public ReadOnly Property OptionsView As New TreeListOptionsView
        Public Property ColumnPanelRowHeight As Integer
        Public Property Caption As String = ""
        Public Event NodeCellStyle(sender As Object, e As GetCustomNodeCellStyleEventArgs)

        Public Sub New()
            Nodes = New TreeListNodes(Vista.Nodes)
            Controls.Add(Vista) : Controls.Add(Titolo)
            AddHandler Vista.Click, Sub(s, e) OnClick(e)
            AddHandler Vista.DoubleClick, Sub(s, e) OnDoubleClick(e)
            AddHandler Vista.MouseLeave, Sub(s, e) OnMouseLeave(e)
            AddHandler Vista.MouseMove, Sub(s, e) OnMouseMove(e)
            AddHandler Vista.MouseDown, Sub(s, e)
                                            Dim n = Vista.GetNodeAt(e.Location)
                                            If n IsNot Nothing Then Vista.SelectedNode = n
                                            OnMouseDown(e)
                                        End Sub
            AddHandler Vista.MouseUp, Sub(s, e) OnMouseUp(e)
            AddHandler Vista.AfterSelect, Sub(s, e) Restyle()
        End Sub

        Public Property RowHeight As Integer
            Get
                Return Vista.ItemHeight
            End Get
            Set(value As Integer)
                If value > 0 Then Vista.ItemHeight = value
            End Set
        End Property
        Public Property TreeLineStyle As LineStyle
            Get
                ' Reads back only Solid or NoLines: set Percent50 or Dark and it returns Solid,
                ' set None and it returns NoLines, unlike DevExpress, which returns the value set.
                Return If(Vista.ShowLines, LineStyle.Solid, LineStyle.NoLines)
            End Get
            Set(value As LineStyle)
                Vista.ShowLines = value <> LineStyle.NoLines AndAlso value <> LineStyle.None
            End Set
        End Property
        Public Property FocusedNode As TreeListNode
            Get
                Return If(Vista.SelectedNode Is Nothing, Nothing, TryCast(Vista.SelectedNode.Tag, TreeListNode))
            End Get
            Set(value As TreeListNode)
                Vista.SelectedNode = If(value Is Nothing, Nothing, value.Nodo)
            End Set
        End Property

        ''' <summary>Adds a node with the column values under parent (a TreeListNode; anything else means the root).</summary>
        Public Function AppendNode(valori As Object, parent As Object) As TreeListNode
            Dim n As New TreeListNode(Me, TryCast(valori, Object()))
            Dim padre = TryCast(parent, TreeListNode)
            n.ParentNode = padre
            If padre Is Nothing Then Nodes.Add(n) Else padre.Nodes.Add(n)
            Stile(n)
            Return n
        End Function

        Public Function CalcHitInfo(p As Point) As TreeListHitInfo
            Dim n = Vista.GetNodeAt(p)
            Return New TreeListHitInfo With {.Node = If(n Is Nothing, Nothing, TryCast(n.Tag, TreeListNode))}
        End Function

        Public Sub BeginUpdate()
            Vista.BeginUpdate()
        End Sub
        Public Sub EndUpdate()
            Vista.EndUpdate() : Restyle()
        End Sub
        Public Sub RefreshNode(n As TreeListNode)
            If n IsNot Nothing Then n.AggiornaTesto() : Stile(n)
        End Sub
        Public Overrides Sub Refresh()
            Restyle() : MyBase.Refresh()
        End Sub

        Friend Function IndiceColonna(c As Object) As Integer
            If TypeOf c Is TreeListColumn Then Return Columns.IndexOf(c)
            If TypeOf c Is String Then Return Columns.FindIndex(Function(x) x.FieldName = CStr(c) OrElse x.Name = CStr(c))
            Return CInt(c)
        End Function
        Friend Function ColonnaVisibile(i As Integer) As Boolean
            Return i < Columns.Count AndAlso Columns(i).Visible
        End Function

        Private Sub Restyle()
            For Each n In Tutti(Nodes) : Stile(n) : Next
        End Sub
        Private Iterator Function Tutti(nodi As TreeListNodes) As IEnumerable(Of TreeListNode)
            For Each n In nodi.ToList()
                Yield n
                For Each f In Tutti(n.Nodes) : Yield f : Next
            Next
        End Function
        Private Sub Stile(n As TreeListNode)
            ' In this stub NodeCellStyle is raised once per node, with the first column or a blank
            ' one when there are none, and its colors and font style the whole line, unlike
            ' DevExpress, which raises it for each cell.
            Dim e As New GetCustomNodeCellStyleEventArgs(n, If(Columns.Count > 0, Columns(0), New TreeListColumn))
            RaiseEvent NodeCellStyle(Me, e)
            n.Nodo.BackColor = If(e.Appearance.Options.UseBackColor, e.Appearance.BackColor, Color.Empty)
            n.Nodo.ForeColor = If(e.Appearance.Options.UseForeColor, e.Appearance.ForeColor, Color.Empty)
            n.Nodo.NodeFont = If(e.Appearance.Options.UseFont, e.Appearance.Font, Nothing)
        End Sub

        Protected Overrides Sub OnFontChanged(e As EventArgs)
            MyBase.OnFontChanged(e) : Vista.Font = Font
        End Sub
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
            If Appearance.Row.Options.UseFont Then Vista.Font = Appearance.Row.Font
            ' Caption and ShowCaption reach the label only here, so changing them after EndInit
            ' shows nothing in this stub, unlike DevExpress, where they apply at once.
            Titolo.Text = Caption : Titolo.Visible = OptionsView.ShowCaption
            If Appearance.Caption.Options.UseFont Then Titolo.Font = Appearance.Caption.Font
        End Sub
    End Class

End Namespace
