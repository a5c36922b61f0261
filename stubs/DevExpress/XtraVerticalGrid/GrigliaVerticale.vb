' Stand-in for DevExpress XtraVerticalGrid (can't be had here): covers only what Zenrerex calls, written
' from the program's own uses. A VGridControl shows its rows as caption|value lines of a DataGridView;
' a row's value is edited by the editor its RowEdit RepositoryItem makes, laid over the cell.
Imports System.Collections.ObjectModel
Imports DevExpress.Utils
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraVerticalGrid.Rows

Namespace DevExpress.XtraVerticalGrid

    ''' <summary>
    ''' A DataGridView with a caption column and a value column plays the grid. Ricostruisci walks
    ''' Rows depth first into _Mostrate, skipping hidden rows and the children of collapsed
    ''' categories, and fills one table line per shown row, indented three spaces a level. Changes
    ''' to rows, properties and collections call Ridisegna, which queues one rebuild through
    ''' BeginInvoke and does nothing while BeginUpdate is open or before the handle exists. A click
    ''' on a value cell, F2 or Enter lays the row's RowEdit editor over the cell; PostEditor writes
    ''' its value back and raises CellValueChanged and RowChanged, and Escape puts back the value
    ''' last posted before closing.
    ''' </summary>
    Public Enum LayoutViewStyle
        BandsView = 0
        SingleRecordView = 1
        MultiRecordView = 2
    End Enum

    Public Enum ShowButtonModeEnum
        [Default] = 0
        ShowAlways = 1
        ShowForFocusedCell = 2
        ShowForFocusedRow = 3
        ShowForFocusedRecord = 4
        ShowOnlyInEditor = 5
    End Enum

    Public Class VGridAppearanceCollection
        Public ReadOnly Property BandBorder As New AppearanceObject
        Public ReadOnly Property Category As New AppearanceObject
        Public ReadOnly Property CategoryExpandButton As New AppearanceObject
        Public ReadOnly Property DisabledRecordValue As New AppearanceObject
        Public ReadOnly Property DisabledRow As New AppearanceObject
        Public ReadOnly Property Empty As New AppearanceObject
        Public ReadOnly Property ExpandButton As New AppearanceObject
        Public ReadOnly Property FixedLine As New AppearanceObject
        Public ReadOnly Property FocusedCell As New AppearanceObject
        Public ReadOnly Property FocusedRecord As New AppearanceObject
        Public ReadOnly Property FocusedRow As New AppearanceObject
        Public ReadOnly Property HideSelectionRow As New AppearanceObject
        Public ReadOnly Property HorzLine As New AppearanceObject
        Public ReadOnly Property ModifiedRecordValue As New AppearanceObject
        Public ReadOnly Property ModifiedRow As New AppearanceObject
        Public ReadOnly Property PressedRow As New AppearanceObject
        Public ReadOnly Property ReadOnlyRecordValue As New AppearanceObject
        Public ReadOnly Property ReadOnlyRow As New AppearanceObject
        Public ReadOnly Property RecordValue As New AppearanceObject
        Public ReadOnly Property RowHeaderPanel As New AppearanceObject
        Public ReadOnly Property VertLine As New AppearanceObject
    End Class

    Public Class VGridViewInfo
        Private ReadOnly _Griglia As VGridControl
        Friend Sub New(g As VGridControl)
            _Griglia = g
        End Sub
        ''' <summary>The rows on screen, with their rectangles.</summary>
        Public ReadOnly Property RowsViewInfo As ViewInfo.RowViewInfoReadOnlyCollection
            Get
                Return New ViewInfo.RowViewInfoReadOnlyCollection(_Griglia.RigheMostrate())
            End Get
        End Property
    End Class

    ''' <summary>A caption|value grid of rows (categories and editor rows).</summary>
    Public Class VGridControl
        Inherits Control
        Implements ISupportInitialize

        Private ReadOnly Tabella As New DataGridView With {.Dock = DockStyle.Fill, .AllowUserToAddRows = False, .AllowUserToDeleteRows = False,
            .AllowUserToResizeRows = False, .ColumnHeadersVisible = False, .RowHeadersVisible = False, .ReadOnly = True,
            .SelectionMode = DataGridViewSelectionMode.CellSelect, .MultiSelect = False, .BackgroundColor = Color.White,
            .BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle, .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill}
        Private ReadOnly _Mostrate As New List(Of BaseRow)
        Private _Blocco As Integer, _InAttesa As Boolean
        Private _Editor As DevExpress.XtraGrid.EditorInCella, _RigaEditor As BaseRow
        Private _FocusedRow As BaseRow
        Private _RowHeaderWidth As Integer = 100, _RecordWidth As Integer = 100

        ''' <summary>
        ''' Of these appearances this stub reads only the RecordValue and Category fonts, so the
        ''' rest change nothing on screen, unlike DevExpress, where each styles its part of the
        ''' grid.
        ''' </summary>
        Public ReadOnly Property Appearance As New VGridAppearanceCollection
        Public ReadOnly Property LookAndFeel As New DevExpress.LookAndFeel.UserLookAndFeel
        Public ReadOnly Property RepositoryItems As New List(Of RepositoryItem)
        Public ReadOnly Property Rows As VGridRows
        ''' <summary>
        ''' LayoutStyle and ShowButtonMode are only stored in this stub and change nothing on
        ''' screen, unlike DevExpress, where they set the layout and when editor buttons show.
        ''' </summary>
        Public Property LayoutStyle As LayoutViewStyle
        Public Property ShowButtonMode As ShowButtonModeEnum
        ''' <summary>
        ''' Only stored in this stub: rows take no values from it, unlike DevExpress, where rows are
        ''' bound to its fields by FieldName.
        ''' </summary>
        Public Property DataSource As Object
        ''' <summary>
        ''' Only stored here; the table keeps its FixedSingle border, unlike DevExpress, where this
        ''' sets the control's border.
        ''' </summary>
        Public Shadows Property BorderStyle As DevExpress.XtraEditors.Controls.BorderStyles

        Public Event CellValueChanged(sender As Object, e As Events.CellValueChangedEventArgs)
        Public Event CellValueChanging(sender As Object, e As Events.CellValueChangedEventArgs)
        Public Event RowChanged(sender As Object, e As Events.RowChangedEventArgs)
        Public Event EditorKeyDown As KeyEventHandler

        Public Sub New()
            Rows = New VGridRows(Me)
            Tabella.Columns.Add("c", "") : Tabella.Columns.Add("v", "")
            For Each c As DataGridViewColumn In Tabella.Columns
                c.SortMode = DataGridViewColumnSortMode.NotSortable
            Next
            Tabella.Columns(0).DefaultCellStyle.BackColor = Color.FromArgb(245, 245, 245)
            Controls.Add(Tabella)
            AddHandler Tabella.DataError, Sub(s, e) e.ThrowException = False
            AddHandler Tabella.CellClick, Sub(s, e) Seleziona(e.RowIndex, e.ColumnIndex = 1)
            AddHandler Tabella.CellDoubleClick, Sub(s, e)
                                                    Dim r = Riga(e.RowIndex)
                                                    If TypeOf r Is CategoryRow Then r.Expanded = Not r.Expanded
                                                End Sub
            AddHandler Tabella.KeyDown, Sub(s, e)
                                            If Tabella.CurrentCell IsNot Nothing AndAlso (e.KeyCode = Keys.F2 OrElse e.KeyCode = Keys.Enter) Then Seleziona(Tabella.CurrentCell.RowIndex, True) : e.Handled = True
                                        End Sub
            AddHandler Tabella.Scroll, Sub(s, e) CloseEditor()
            AddHandler Tabella.ColumnWidthChanged, Sub(s, e) Riposiziona()
            AddHandler Tabella.SizeChanged, Sub(s, e) Riposiziona()
        End Sub

        Private Function Riga(indice As Integer) As BaseRow
            Return If(indice >= 0 AndAlso indice < _Mostrate.Count, _Mostrate(indice), Nothing)
        End Function

        ''' <summary>
        ''' Here the two widths are fill weights of the table's columns, not pixels: 100 and 300
        ''' give the captions a quarter of the width, unlike DevExpress, where RowHeaderWidth is a
        ''' width in pixels.
        ''' </summary>
        Public Property RowHeaderWidth As Integer
            Get
                Return _RowHeaderWidth
            End Get
            Set(value As Integer)
                _RowHeaderWidth = Math.Max(1, value) : Tabella.Columns(0).FillWeight = _RowHeaderWidth
            End Set
        End Property
        Public Property RecordWidth As Integer
            Get
                Return _RecordWidth
            End Get
            Set(value As Integer)
                _RecordWidth = Math.Max(1, value) : Tabella.Columns(1).FillWeight = _RecordWidth
            End Set
        End Property

        Public ReadOnly Property ViewInfo As VGridViewInfo
            Get
                Return New VGridViewInfo(Me)
            End Get
        End Property
        Friend Function RigheMostrate() As List(Of ViewInfo.BaseRowViewInfo)
            Dim l As New List(Of ViewInfo.BaseRowViewInfo)
            For i = 0 To Math.Min(_Mostrate.Count, Tabella.Rows.Count) - 1
                Dim r = Tabella.GetRowDisplayRectangle(i, True)
                If r.Height > 0 Then l.Add(New ViewInfo.BaseRowViewInfo(_Mostrate(i), r))
            Next
            Return l
        End Function

        ''' <summary>The row with the focus (the one whose editor is or was last open).</summary>
        Public Property FocusedRow As BaseRow
            Get
                Return _FocusedRow
            End Get
            Set(value As BaseRow)
                If value IsNot _RigaEditor Then CloseEditor()
                _FocusedRow = value
                Dim i = _Mostrate.IndexOf(value)
                Try
                    If i >= 0 AndAlso i < Tabella.Rows.Count Then Tabella.CurrentCell = Tabella(1, i)
                Catch ex As InvalidOperationException
                End Try
            End Set
        End Property

        ' Opens the editor of the row at indice (when modifica) and makes it the focused row.
        Private Sub Seleziona(indice As Integer, modifica As Boolean)
            Dim r = Riga(indice)
            If r Is Nothing OrElse Not r.OptionsRow.AllowFocus Then Return
            If r IsNot _RigaEditor Then CloseEditor()
            _FocusedRow = r
            If Not modifica OrElse Not TypeOf r Is EditorRow OrElse Not r.Enabled OrElse r Is _RigaEditor Then Return
            Dim item = r.Properties.RowEdit
            _RigaEditor = r
            _Editor = New DevExpress.XtraGrid.EditorInCella(Tabella, Tabella.GetCellDisplayRectangle(1, indice, False), item, r.Properties.Value, AddressOf TastoEditor)
            AddHandler _Editor.Item.EditValueChanged, AddressOf ValoreInCambio
            AddHandler _Editor.Controllo.Leave, Sub(s, e)
                                                    PostEditor()
                                                    If IsHandleCreated Then BeginInvoke(New MethodInvoker(Sub() If _Editor IsNot Nothing AndAlso Not _Editor.Controllo.ContainsFocus Then CloseEditor()))
                                                End Sub
        End Sub
        Private Sub Riposiziona()
            If _Editor Is Nothing Then Return
            Dim i = _Mostrate.IndexOf(_RigaEditor)
            If i < 0 Then CloseEditor() Else _Editor.Controllo.Bounds = Tabella.GetCellDisplayRectangle(1, i, False)
        End Sub
        Private Sub ValoreInCambio(sender As Object, e As EventArgs)
            If _Editor IsNot Nothing AndAlso sender Is _Editor.Controllo Then
                RaiseEvent CellValueChanging(Me, New Events.CellValueChangedEventArgs(_RigaEditor, _Editor.Valore()))
            End If
        End Sub
        Private Sub TastoEditor(sender As Object, e As KeyEventArgs)
            RaiseEvent EditorKeyDown(Me, e)
            Dim multiriga = TypeOf sender Is TextBoxBase AndAlso DirectCast(sender, TextBoxBase).Multiline
            If e.KeyCode = Keys.Enter AndAlso Not multiriga Then
                CloseEditor() : Tabella.Focus()
            ElseIf e.KeyCode = Keys.Escape AndAlso _Editor IsNot Nothing Then
                _Editor.Imposta(_Editor.Originale) : CloseEditor() : Tabella.Focus()
            End If
        End Sub

        ''' <summary>Writes the open editor's value into its row.</summary>
        Public Sub PostEditor()
            If _Editor Is Nothing OrElse Not _Editor.Cambiato() OrElse _RigaEditor.Properties.ReadOnly Then Return
            Dim v = _Editor.Valore()
            _Editor.Originale = v
            _RigaEditor.Properties.ImpostaValore(v)
            RaiseEvent CellValueChanged(Me, New Events.CellValueChangedEventArgs(_RigaEditor, v))
            RaiseEvent RowChanged(Me, New Events.RowChangedEventArgs(_RigaEditor))
        End Sub
        Public Sub CloseEditor()
            If _Editor Is Nothing Then Return
            PostEditor()
            Dim ed = _Editor
            _Editor = Nothing : _RigaEditor = Nothing
            RemoveHandler ed.Item.EditValueChanged, AddressOf ValoreInCambio
            ed.Chiudi()
            Ridisegna()
        End Sub
        ''' <summary>
        ''' The record argument is ignored in this stub, which keeps one value per row, unlike
        ''' DevExpress, where it picks the record whose cell is set.
        ''' </summary>
        Public Sub SetCellValue(r As BaseRow, record As Integer, valore As Object)
            r.Properties.Value = valore
        End Sub

        ''' <summary>A value set by code: shown, and in the open editor too if it is that row's.</summary>
        Friend Sub ValoreCambiato(r As BaseRow)
            If _Editor IsNot Nothing AndAlso r Is _RigaEditor Then _Editor.Imposta(r.Properties.Value)
            Ridisegna()
        End Sub

        Public Sub BeginUpdate()
            _Blocco += 1
        End Sub
        Public Sub EndUpdate()
            _Blocco = Math.Max(0, _Blocco - 1)
            Ridisegna()
        End Sub
        Public Sub BeginDataUpdate()
            BeginUpdate()
        End Sub
        Public Sub EndDataUpdate()
            EndUpdate()
        End Sub
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
            BeginUpdate()
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
            EndUpdate()
        End Sub

        ''' <summary>Shows the rows again, once, after the current changes.</summary>
        Friend Sub Ridisegna()
            If _Blocco > 0 OrElse _InAttesa OrElse Not IsHandleCreated Then Return
            _InAttesa = True
            BeginInvoke(New MethodInvoker(AddressOf Ricostruisci))
        End Sub
        Protected Overrides Sub OnHandleCreated(e As EventArgs)
            MyBase.OnHandleCreated(e)
            Ricostruisci()
        End Sub
        Public Overrides Sub Refresh()
            Ricostruisci()
            MyBase.Refresh()
        End Sub

        Private Sub Aggiungi(r As BaseRow, livello As Integer)
            If Not r.Visible Then Return
            _Mostrate.Add(r)
            r.Livello = livello
            If TypeOf r IsNot CategoryRow OrElse r.Expanded Then
                For Each f In r.ChildRows
                    Aggiungi(f, livello + 1)
                Next
            End If
        End Sub
        Private Sub Ricostruisci()
            _InAttesa = False
            _Mostrate.Clear()
            For Each r In Rows
                Aggiungi(r, 0)
            Next
            Dim corrente = _FocusedRow
            If Tabella.Rows.Count <> _Mostrate.Count Then
                Tabella.Rows.Clear()
                If _Mostrate.Count > 0 Then Tabella.Rows.Add(_Mostrate.Count)
            End If
            Dim fnt = If(Appearance.RecordValue.Options.UseFont, Appearance.RecordValue.Font, Font)
            Dim fntCat = If(Appearance.Category.Options.UseFont, Appearance.Category.Font, fnt)
            For i = 0 To _Mostrate.Count - 1
                Dim r = _Mostrate(i)
                Dim dr = Tabella.Rows(i)
                Dim cat = TypeOf r Is CategoryRow
                dr.Height = Math.Max(18, If(r.Height > 0, r.Height, 22))
                dr.Cells(0).Value = New String(" "c, r.Livello * 3) & If(cat, If(r.Expanded, "▾ ", "▸ "), "") & r.Properties.Caption
                dr.Cells(0).ToolTipText = r.Properties.ToolTip
                dr.Cells(1).Value = If(cat, "", Testo(r))
                Dim stile = dr.DefaultCellStyle
                stile.Font = If(cat, New Font(fntCat, FontStyle.Bold), fnt)
                stile.BackColor = If(cat, Color.FromArgb(225, 228, 232), Color.White)
                stile.ForeColor = If(r.Enabled AndAlso Not r.Properties.ReadOnly, Color.Black, Color.Gray)
                If r.Appearance.Options.UseBackColor Then stile.BackColor = Color.FromArgb(255, r.Appearance.BackColor)
                If r.Appearance.Options.UseForeColor Then stile.ForeColor = r.Appearance.ForeColor
                If r.Appearance.Options.UseFont Then stile.Font = r.Appearance.Font
                dr.Cells(1).Style.BackColor = If(TypeOf r.Properties.Value Is Color AndAlso CType(r.Properties.Value, Color).A > 0, Color.FromArgb(255, CType(r.Properties.Value, Color)), Color.Empty)
                stile.SelectionBackColor = Color.FromArgb(205, 225, 250) : stile.SelectionForeColor = stile.ForeColor
            Next
            Dim fi = _Mostrate.IndexOf(corrente)
            Try
                If fi >= 0 Then Tabella.CurrentCell = Tabella(1, fi)
            Catch ex As InvalidOperationException
            End Try
            Riposiziona()
        End Sub

        ''' <summary>The text a row shows for its value.</summary>
        Private Shared Function Testo(r As BaseRow) As String
            Dim v = r.Properties.Value
            If v Is Nothing OrElse IsDBNull(v) Then Return ""
            If TypeOf v Is Boolean Then Return If(CBool(v), "☑", "☐")
            If TypeOf v Is Color Then Return CType(v, Color).Name
            If TypeOf v Is Image OrElse TypeOf v Is Byte() Then Return "(…)"
            Dim p = TryCast(r.Properties.RowEdit, RepositoryItemTextEdit)
            If p IsNot Nothing AndAlso (p.UseSystemPasswordChar OrElse p.PasswordChar <> Nothing) Then Return New String(If(p.UseSystemPasswordChar, "*"c, p.PasswordChar), v.ToString().Length)
            Dim f = r.Properties.Format
            If r.Properties.RowEdit IsNot Nothing AndAlso r.Properties.RowEdit.DisplayFormat.Formato() <> "" Then f = r.Properties.RowEdit.DisplayFormat
            Return f.Testo(v)
        End Function
    End Class

    ''' <summary>The rows of a grid or the children of a row.</summary>
    Public Class VGridRows
        Inherits Collection(Of BaseRow)
        Private ReadOnly _Padre As Object
        Friend Sub New(padre As Object)
            _Padre = padre
        End Sub
        Public Sub AddRange(righe As BaseRow())
            For Each r In righe
                Add(r)
            Next
        End Sub
        Private Sub Avvisa()
            Dim g = If(TypeOf _Padre Is VGridControl, DirectCast(_Padre, VGridControl), DirectCast(_Padre, BaseRow).Grid)
            If g IsNot Nothing Then g.Ridisegna()
        End Sub
        Protected Overrides Sub InsertItem(index As Integer, item As BaseRow)
            item.Padre = _Padre
            MyBase.InsertItem(index, item)
            Avvisa()
        End Sub
        Protected Overrides Sub RemoveItem(index As Integer)
            Me(index).Padre = Nothing
            MyBase.RemoveItem(index)
            Avvisa()
        End Sub
        Protected Overrides Sub ClearItems()
            For Each r In Me
                r.Padre = Nothing
            Next
            MyBase.ClearItems()
            Avvisa()
        End Sub
    End Class

End Namespace

Namespace DevExpress.XtraVerticalGrid.Rows

    Public Class RowProperties
        Friend Row As BaseRow
        Private _Caption As String = "", _Value As Object, _RowEdit As RepositoryItem, _ReadOnly As Boolean
        Public Property FieldName As String = ""
        Public Property ToolTip As String = ""
        Public ReadOnly Property Format As New DevExpress.XtraGrid.Columns.GridColumnFormatInfo

        Private Sub Avvisa()
            If Row IsNot Nothing AndAlso Row.Grid IsNot Nothing Then Row.Grid.Ridisegna()
        End Sub
        Public Property Caption As String
            Get
                Return _Caption
            End Get
            Set(value As String)
                _Caption = value : Avvisa()
            End Set
        End Property
        Public Property RowEdit As RepositoryItem
            Get
                Return _RowEdit
            End Get
            Set(value As RepositoryItem)
                _RowEdit = value : Avvisa()
            End Set
        End Property
        Public Property [ReadOnly] As Boolean
            Get
                Return _ReadOnly
            End Get
            Set(value As Boolean)
                _ReadOnly = value : Avvisa()
            End Set
        End Property
        Public Property Value As Object
            Get
                Return _Value
            End Get
            Set(value As Object)
                _Value = value
                If Row IsNot Nothing AndAlso Row.Grid IsNot Nothing Then Row.Grid.ValoreCambiato(Row)
            End Set
        End Property
        Friend Sub ImpostaValore(v As Object)
            _Value = v
        End Sub
    End Class

    Public Class OptionsRow
        Public Property AllowFocus As Boolean = True
    End Class

    ''' <summary>A line of a VGridControl: a caption, a value, child rows.</summary>
    Public Class BaseRow
        Friend Padre As Object
        Friend Livello As Integer
        Private _Visible As Boolean = True, _Expanded As Boolean = True, _Enabled As Boolean = True

        Public Property Name As String = ""
        Public Property Tag As Object
        Public Property Height As Integer = -1
        Public ReadOnly Property Properties As New RowProperties With {.Row = Me}
        Public ReadOnly Property Appearance As New AppearanceObject
        Public ReadOnly Property OptionsRow As New OptionsRow
        Public ReadOnly Property ChildRows As VGridRows

        Public Sub New()
            ChildRows = New VGridRows(Me)
        End Sub

        ''' <summary>The grid the row is in, through its parents.</summary>
        Public ReadOnly Property Grid As VGridControl
            Get
                If TypeOf Padre Is VGridControl Then Return Padre
                If TypeOf Padre Is BaseRow Then Return DirectCast(Padre, BaseRow).Grid
                Return Nothing
            End Get
        End Property
        Public Property Visible As Boolean
            Get
                Return _Visible
            End Get
            Set(value As Boolean)
                _Visible = value : If Grid IsNot Nothing Then Grid.Ridisegna()
            End Set
        End Property
        Public Property Expanded As Boolean
            Get
                Return _Expanded
            End Get
            Set(value As Boolean)
                _Expanded = value : If Grid IsNot Nothing Then Grid.Ridisegna()
            End Set
        End Property
        Public Property Enabled As Boolean
            Get
                Return _Enabled
            End Get
            Set(value As Boolean)
                _Enabled = value : If Grid IsNot Nothing Then Grid.Ridisegna()
            End Set
        End Property
    End Class

    Public Class EditorRow
        Inherits BaseRow
    End Class

    Public Class CategoryRow
        Inherits BaseRow
    End Class

End Namespace

Namespace DevExpress.XtraVerticalGrid.ViewInfo

    Public Class BaseRowViewInfo
        Public ReadOnly Property Row As BaseRow
        Public ReadOnly Property RowRect As Rectangle
        Friend Sub New(r As BaseRow, rett As Rectangle)
            Row = r : RowRect = rett
        End Sub
    End Class

    Public Class RowViewInfoReadOnlyCollection
        Inherits ReadOnlyCollection(Of BaseRowViewInfo)
        Friend Sub New(l As IList(Of BaseRowViewInfo))
            MyBase.New(l)
        End Sub
    End Class

End Namespace

Namespace DevExpress.XtraVerticalGrid.Events

    Public Class CellValueChangedEventArgs
        Inherits EventArgs
        Public ReadOnly Property Row As BaseRow
        Public ReadOnly Property Value As Object
        Public Sub New(r As BaseRow, valore As Object)
            Row = r : Value = valore
        End Sub
    End Class

    Public Class RowChangedEventArgs
        Inherits EventArgs
        Public ReadOnly Property Row As BaseRow
        Public Sub New(r As BaseRow)
            Row = r
        End Sub
    End Class

End Namespace
