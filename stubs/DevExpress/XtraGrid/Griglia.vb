' Stand-in for DevExpress XtraGrid (can't be had here): covers only what Zenrerex calls, written from
' the program's own uses. A GridControl hosts a DataGridView that shows its DataSource (DataTable or
' DataView) through its MainView (GridView; a LayoutView is shown as the same grid).
Imports System.Collections.ObjectModel
Imports System.Data
Imports DevExpress.Utils
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraGrid.Views.Grid.ViewInfo

Namespace DevExpress.XtraGrid

    Public Class GridControl
        Inherits Control
        Implements ISupportInitialize

        Friend ReadOnly Tabella As New DataGridView With {.Dock = DockStyle.Fill, .AutoGenerateColumns = False,
            .AllowUserToAddRows = False, .AllowUserToDeleteRows = False, .BackgroundColor = Color.White,
            .BorderStyle = System.Windows.Forms.BorderStyle.None, .SelectionMode = DataGridViewSelectionMode.FullRowSelect,
            .EditMode = DataGridViewEditMode.EditOnKeystrokeOrF2, .MultiSelect = False}
        Private _DataSource As Object
        Private _MainView As BaseView
        Public ReadOnly Property LookAndFeel As New DevExpress.LookAndFeel.UserLookAndFeel
        Public ReadOnly Property RepositoryItems As New List(Of RepositoryItem)
        Public ReadOnly Property ViewCollection As New List(Of BaseView)

        Public Sub New()
            Controls.Add(Tabella)
            AddHandler Tabella.DataError, Sub(s, e) e.ThrowException = False
        End Sub

        Public Property MainView As BaseView
            Get
                Return _MainView
            End Get
            Set(value As BaseView)
                _MainView = value
                If value IsNot Nothing AndAlso value.GridControl IsNot Me Then value.GridControl = Me
                If value IsNot Nothing Then value.Collega()
            End Set
        End Property

        ''' <summary>The DataTable or DataView shown; read back as it was given.</summary>
        Public Property DataSource As Object
            Get
                Return _DataSource
            End Get
            Set(value As Object)
                _DataSource = value
                If _MainView IsNot Nothing Then _MainView.Collega(True)
            End Set
        End Property

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
            If _MainView IsNot Nothing Then _MainView.Collega()
        End Sub

        ' Exports: the visible columns and rows of the main view, as the grid shows them.
        Private Function Contenuto() As List(Of String())
            Dim v = TryCast(_MainView, ColumnView)
            Dim righe As New List(Of String())
            If v Is Nothing Then Return righe
            Dim cols = v.ColonneVisibili()
            righe.Add(cols.Select(Function(c) c.Caption).ToArray())
            For h = 0 To v.RowCount - 1
                Dim hh = h
                righe.Add(cols.Select(Function(c) v.TestoCella(hh, c)).ToArray())
            Next
            Return righe
        End Function
        Public Sub ExportToText(file As String, Optional separatore As String = vbTab)
            IO.File.WriteAllLines(file, Contenuto().Select(Function(r) String.Join(separatore, r)))
        End Sub
        Public Sub ExportToHtml(file As String)
            Dim sb As New Text.StringBuilder("<html><head><meta charset=""utf-8""></head><body><table border=""1"">")
            For Each r In Contenuto()
                sb.Append("<tr>")
                For Each c In r
                    sb.Append("<td>").Append(Net.WebUtility.HtmlEncode(c)).Append("</td>")
                Next
                sb.Append("</tr>")
            Next
            IO.File.WriteAllText(file, sb.Append("</table></body></html>").ToString())
        End Sub
        Public Sub ExportToXlsx(file As String)
            Using wb As New ClosedXML.Excel.XLWorkbook()
                Dim ws = wb.Worksheets.Add("Foglio1")
                Dim righe = Contenuto()
                For r = 0 To righe.Count - 1
                    For c = 0 To righe(r).Length - 1
                        ws.Cell(r + 1, c + 1).Value = righe(r)(c)
                    Next
                Next
                Using fs = IO.File.Create(file)
                    wb.SaveAs(fs)
                End Using
            End Using
        End Sub
        ''' <summary>
        ''' Writes the same Open XML workbook as ExportToXlsx, whatever the file is named, while the
        ''' XtraGrid method writes the older binary XLS format.
        ''' </summary>
        Public Sub ExportToXls(file As String)
            ExportToXlsx(file)
        End Sub
        ''' <summary>
        ''' Writes only the exported text, at eight points, giving each column an equal share of the
        ''' page width and putting the caption row on the first page only. Column widths,
        ''' appearances and format rules are not carried over, unlike the XtraGrid PDF export.
        ''' </summary>
        Public Sub ExportToPdf(file As String)
            If PdfSharp.Fonts.GlobalFontSettings.FontResolver Is Nothing Then PdfSharp.Fonts.GlobalFontSettings.FontResolver = New CaratterePdf
            Dim doc As New PdfSharp.Pdf.PdfDocument()
            Dim fnt As New PdfSharp.Drawing.XFont("Arial", 8)
            Dim righe = Contenuto()
            Dim pagina As PdfSharp.Pdf.PdfPage = Nothing, g As PdfSharp.Drawing.XGraphics = Nothing, y As Double = 0
            For Each r In righe
                If pagina Is Nothing OrElse y > pagina.Height.Point - 40 Then
                    If g IsNot Nothing Then g.Dispose()
                    pagina = doc.AddPage() : g = PdfSharp.Drawing.XGraphics.FromPdfPage(pagina) : y = 40
                End If
                Dim larga = (pagina.Width.Point - 60) / Math.Max(1, r.Length)
                For c = 0 To r.Length - 1
                    g.DrawString(r(c), fnt, PdfSharp.Drawing.XBrushes.Black, New PdfSharp.Drawing.XRect(30 + c * larga, y, larga - 2, 12), PdfSharp.Drawing.XStringFormats.TopLeft)
                Next
                y += 12
            Next
            If g IsNot Nothing Then g.Dispose()
            doc.Save(file)
        End Sub
    End Class

    ''' <summary>Gives PDFsharp the first system font found (one face for every name).</summary>
    Friend Class CaratterePdf
        Implements PdfSharp.Fonts.IFontResolver
        Public Function ResolveTypeface(familyName As String, bold As Boolean, italic As Boolean) As PdfSharp.Fonts.FontResolverInfo Implements PdfSharp.Fonts.IFontResolver.ResolveTypeface
            Return New PdfSharp.Fonts.FontResolverInfo("unico")
        End Function
        Public Function GetFont(faceName As String) As Byte() Implements PdfSharp.Fonts.IFontResolver.GetFont
            For Each d In {Environment.GetFolderPath(Environment.SpecialFolder.Fonts), "/usr/share/fonts"}
                If d <> "" AndAlso IO.Directory.Exists(d) Then
                    Dim f = IO.Directory.GetFiles(d, "*.ttf", IO.SearchOption.AllDirectories).OrderBy(Function(x) If(x.ToLower().Contains("arial") OrElse x.Contains("DejaVuSans.ttf"), 0, 1)).FirstOrDefault()
                    If f IsNot Nothing Then Return IO.File.ReadAllBytes(f)
                End If
            Next
            Return Nothing
        End Function
    End Class

    Public Class GridColumnSummaryItem
        Public Property DisplayFormat As String = ""
        Public Property FieldName As String = ""
        Public Property SummaryType As DevExpress.Data.SummaryItemType = DevExpress.Data.SummaryItemType.None
    End Class

    ''' <summary>Shows the appearance of Rule (its Condition, Value1, Value2) on ColumnApplyTo.</summary>
    Public Class GridFormatRule
        Public Property Column As GridColumn
        Public Property ColumnApplyTo As GridColumn
        Public Property Rule As Object

        ''' <summary>
        ''' Rule is read late-bound through Condition, Value1, Value2 and Appearance, so only
        ''' value-comparison rules take effect here. Any other rule object fails inside the Try and
        ''' never matches, whereas XtraGrid also evaluates expression, data-bar, icon-set and other
        ''' rule kinds.
        ''' </summary>
        Friend Function Vale(valore As Object) As Boolean
            Try
                Dim cond As String = Rule.Condition.ToString()
                Dim v1 As Object = Rule.Value1, v2 As Object = Rule.Value2
                If valore Is Nothing OrElse IsDBNull(valore) Then Return False
                Dim a = Confronta(valore, v1)
                Select Case cond
                    Case "Equal" : Return a = 0
                    Case "NotEqual" : Return a <> 0
                    Case "Greater" : Return a > 0
                    Case "GreaterOrEqual" : Return a >= 0
                    Case "Less" : Return a < 0
                    Case "LessOrEqual" : Return a <= 0
                    Case "Between" : Return a >= 0 AndAlso Confronta(valore, v2) <= 0
                    Case "NotBetween" : Return a < 0 OrElse Confronta(valore, v2) > 0
                End Select
            Catch
            End Try
            Return False
        End Function
        Private Shared Function Confronta(a As Object, b As Object) As Integer
            Dim x, y As Double
            If Double.TryParse(a.ToString(), x) AndAlso b IsNot Nothing AndAlso Double.TryParse(b.ToString(), y) Then Return x.CompareTo(y)
            Return String.Compare(a.ToString(), If(b, "").ToString(), StringComparison.CurrentCulture)
        End Function
    End Class

    ''' <summary>Shows a RepositoryItem's editor over one cell and hands its value back (both grids).</summary>
    Friend Class EditorInCella
        Public ReadOnly Controllo As Control
        Public ReadOnly Item As RepositoryItem
        Public Originale As Object

        Public Sub New(ospite As Control, r As Rectangle, item As RepositoryItem, valore As Object, tasto As KeyEventHandler)
            Me.Item = If(item, New RepositoryItem)
            Controllo = Me.Item.CreaEditor()
            Controllo.Bounds = r
            ospite.Controls.Add(Controllo)
            Controllo.BringToFront()
            Imposta(valore)
            Aggancia(Controllo, tasto)
            ' A text editor is a wrapper: its own Focus gives the focus to the box that takes the keys.
            If TypeOf Controllo Is DevExpress.XtraEditors.TextEdit Then CType(Controllo, DevExpress.XtraEditors.TextEdit).Focus() Else Controllo.Focus()
        End Sub
        Private Sub Aggancia(c As Control, tasto As KeyEventHandler)
            AddHandler c.KeyDown, tasto
            For Each f As Control In c.Controls
                Aggancia(f, tasto)
            Next
        End Sub
        Public Sub Imposta(v As Object)
            Dim spunta = TryCast(Controllo, DevExpress.XtraEditors.CheckEdit)
            If spunta IsNot Nothing Then spunta.Muto = True
            Scrivi(Controllo, v)
            If spunta IsNot Nothing Then spunta.Muto = False
            Originale = Valore()
        End Sub
        Public Function Valore() As Object
            Return Leggi(Controllo)
        End Function
        Public Function Cambiato() As Boolean
            Return Not Object.Equals(Valore(), Originale)
        End Function
        Public Sub Chiudi()
            If Controllo.Parent IsNot Nothing Then Controllo.Parent.Controls.Remove(Controllo)
            Controllo.Dispose()
        End Sub

        Friend Shared Function Leggi(c As Control) As Object
            Dim p = c.GetType().GetProperty("EditValue")
            If p IsNot Nothing Then Return p.GetValue(c, Nothing)
            If TypeOf c Is CheckBox Then Return DirectCast(c, CheckBox).Checked
            Return c.Text
        End Function
        Friend Shared Sub Scrivi(c As Control, v As Object)
            If IsDBNull(v) Then v = Nothing
            Dim p = c.GetType().GetProperty("EditValue")
            If p IsNot Nothing AndAlso p.CanWrite Then
                p.SetValue(c, v, Nothing)
            ElseIf TypeOf c Is CheckBox Then
                DirectCast(c, CheckBox).Checked = v IsNot Nothing AndAlso CBool(v)
            Else
                c.Text = If(v Is Nothing, "", v.ToString())
            End If
        End Sub
    End Class

End Namespace

Namespace DevExpress.XtraGrid.Columns

    Public Enum FixedStyle
        None = 0
        Left = 1
        Right = 2
    End Enum

    Public Class GridColumnFormatInfo
        Public Property FormatType As FormatType
        Public Property FormatString As String = ""
        Public Property Format As IFormatProvider

        ''' <summary>The .NET format of FormatString ("{0:n2}" or "n2").</summary>
        Friend Function Formato() As String
            Dim f = If(FormatString, "")
            If f.StartsWith("{0:") AndAlso f.EndsWith("}") Then f = f.Substring(3, f.Length - 4)
            Return f
        End Function
        Friend Function Testo(v As Object) As String
            If v Is Nothing OrElse IsDBNull(v) Then Return ""
            ' FormatString is applied whenever it is not empty, whatever FormatType says. In
            ' XtraGrid, a FormatType of None leaves the value unformatted.
            If Formato() <> "" AndAlso TypeOf v Is IFormattable Then Return DirectCast(v, IFormattable).ToString(Formato(), Format)
            Return v.ToString()
        End Function
    End Class

    Public Class OptionsColumn
        Public Property AllowEdit As Boolean = True
        Public Property AllowFocus As Boolean = True
        Public Property AllowMove As Boolean = True
        Public Property AllowSort As Boolean = True
        Public Property FixedWidth As Boolean
        Public Property [ReadOnly] As Boolean
        Public Property ShowCaption As Boolean = True
        Public Property ShowInCustomizationForm As Boolean = True
    End Class

    Public Class OptionsColumnFilter
        Public Property AllowAutoFilter As Boolean = True
        Public Property AllowFilter As Boolean = True
    End Class

    ''' <summary>A column of a view: the field it shows and how.</summary>
    Public Class GridColumn
        Inherits Component
        Friend View As ColumnView
        Private _Caption As String = "", _FieldName As String = "", _Width As Integer = 75, _VisibleIndex As Integer = -1
        Private _ColumnEdit As RepositoryItem
        Private _SortOrder As DevExpress.Data.ColumnSortOrder

        Public Property Name As String = ""
        Public Property Tag As Object
        Public Property ToolTip As String = ""
        Public Property Fixed As FixedStyle
        Public ReadOnly Property OptionsColumn As New OptionsColumn
        Public ReadOnly Property OptionsFilter As New OptionsColumnFilter
        Public ReadOnly Property AppearanceHeader As New AppearanceObject
        Public ReadOnly Property AppearanceCell As New AppearanceObject
        Public ReadOnly Property DisplayFormat As New GridColumnFormatInfo
        Public ReadOnly Property SummaryItem As New GridColumnSummaryItem

        Private Sub Cambiato()
            If View IsNot Nothing Then View.Sincronizza()
        End Sub
        Public Property Caption As String
            Get
                Return _Caption
            End Get
            Set(value As String)
                _Caption = value : Cambiato()
            End Set
        End Property
        Public Property FieldName As String
            Get
                Return _FieldName
            End Get
            Set(value As String)
                _FieldName = value : Cambiato()
            End Set
        End Property
        Public Property Width As Integer
            Get
                Return _Width
            End Get
            Set(value As Integer)
                _Width = value : Cambiato()
            End Set
        End Property
        Public Property ColumnEdit As RepositoryItem
            Get
                Return _ColumnEdit
            End Get
            Set(value As RepositoryItem)
                _ColumnEdit = value : Cambiato()
            End Set
        End Property
        ''' <summary>Position among the visible columns; -1 hides the column.</summary>
        Public Property VisibleIndex As Integer
            Get
                Return _VisibleIndex
            End Get
            Set(value As Integer)
                _VisibleIndex = Math.Max(-1, value) : Cambiato()
            End Set
        End Property
        Public Property Visible As Boolean
            Get
                Return _VisibleIndex >= 0
            End Get
            Set(value As Boolean)
                If value = Visible Then Return
                VisibleIndex = If(value, If(View Is Nothing, Integer.MaxValue \ 2, View.ColonneVisibili().Count), -1)
            End Set
        End Property
        Public ReadOnly Property VisibleWidth As Integer
            Get
                Return If(Visible, _Width, 0)
            End Get
        End Property
        Public Property SortOrder As DevExpress.Data.ColumnSortOrder
            Get
                Return _SortOrder
            End Get
            Set(value As DevExpress.Data.ColumnSortOrder)
                _SortOrder = value
                If View IsNot Nothing Then View.Ordina()
            End Set
        End Property
        Friend Sub ImpostaSilenzioso(larghezza As Integer, indice As Integer)
            _Width = larghezza : _VisibleIndex = indice
        End Sub
    End Class

    Public Class LayoutViewColumn
        Inherits GridColumn
    End Class

    Public Class GridColumnSortInfo
        Public ReadOnly Property Column As GridColumn
        Public ReadOnly Property SortOrder As DevExpress.Data.ColumnSortOrder
        Public Sub New(colonna As GridColumn, ordine As DevExpress.Data.ColumnSortOrder)
            Column = colonna : SortOrder = ordine
        End Sub
    End Class

    Public Class GridColumnSortInfoCollection
        Inherits List(Of GridColumnSortInfo)
        Public Overloads Sub AddRange(voci As GridColumnSortInfo())
            MyBase.AddRange(voci)
            For Each v In voci
                v.Column.SortOrder = v.SortOrder
            Next
        End Sub
    End Class

    Public Class GridColumnCollection
        Inherits Collection(Of GridColumn)
        Private ReadOnly _View As ColumnView
        Friend Sub New(view As ColumnView)
            _View = view
        End Sub
        ''' <summary>The column with this FieldName (or Name), or Nothing.</summary>
        Default Public Overloads ReadOnly Property Item(nome As String) As GridColumn
            Get
                ' Looks up by FieldName and then falls back to Name, while XtraGrid's string
                ' indexer matches the column by its field name.
                Return If(Me.FirstOrDefault(Function(c) String.Equals(c.FieldName, nome, StringComparison.OrdinalIgnoreCase)),
                          Me.FirstOrDefault(Function(c) String.Equals(c.Name, nome, StringComparison.OrdinalIgnoreCase)))
            End Get
        End Property
        Public Sub AddRange(colonne As GridColumn())
            _View.BeginUpdate()
            For Each c In colonne
                Add(c)
            Next
            _View.EndUpdate()
        End Sub
        Protected Overrides Sub InsertItem(index As Integer, item As GridColumn)
            If Contains(item) Then Return ' a column already in the view is not added twice
            item.View = _View
            MyBase.InsertItem(index, item)
            _View.Sincronizza()
        End Sub
        Protected Overrides Sub RemoveItem(index As Integer)
            Me(index).View = Nothing
            MyBase.RemoveItem(index)
            _View.Sincronizza()
        End Sub
        Protected Overrides Sub ClearItems()
            For Each c In Me
                c.View = Nothing
            Next
            MyBase.ClearItems()
            _View.Sincronizza()
        End Sub
    End Class

End Namespace

Namespace DevExpress.XtraGrid.Views.Base

    Public Class ColumnEventArgs
        Inherits EventArgs
        Public ReadOnly Property Column As GridColumn
        Public Sub New(colonna As GridColumn)
            Column = colonna
        End Sub
    End Class

    Public Class CellValueChangedEventArgs
        Inherits EventArgs
        Public ReadOnly Property RowHandle As Integer
        Public ReadOnly Property Column As GridColumn
        Public ReadOnly Property Value As Object
        Public Sub New(riga As Integer, colonna As GridColumn, valore As Object)
            RowHandle = riga : Column = colonna : Value = valore
        End Sub
    End Class

    Public Class CustomColumnDisplayTextEventArgs
        Inherits EventArgs
        Public ReadOnly Property Column As GridColumn
        Public ReadOnly Property Value As Object
        Public Property DisplayText As String
        Public Sub New(colonna As GridColumn, valore As Object, testo As String)
            Column = colonna : Value = valore : DisplayText = testo
        End Sub
    End Class

    Public Class FocusedRowChangedEventArgs
        Inherits EventArgs
        Public ReadOnly Property PrevFocusedRowHandle As Integer
        Public ReadOnly Property FocusedRowHandle As Integer
        Public Sub New(prima As Integer, ora As Integer)
            PrevFocusedRowHandle = prima : FocusedRowHandle = ora
        End Sub
    End Class

    ''' <summary>A view of a GridControl.</summary>
    Public Class BaseView
        Inherits Component
        Implements ISupportInitialize
        Private _GridControl As GridControl
        Public Property Name As String = ""
        Public Property Tag As Object

        Public Property GridControl As GridControl
            Get
                Return _GridControl
            End Get
            Set(value As GridControl)
                If value Is _GridControl Then Return
                _GridControl = value
                If value IsNot Nothing Then
                    Aggancia(value.Tabella)
                    If value.MainView Is Nothing Then value.MainView = Me
                End If
            End Set
        End Property
        Friend Overridable Sub Aggancia(t As DataGridView)
        End Sub
        Friend Overridable Sub Collega(Optional nuoviDati As Boolean = False)
        End Sub
        Public Overridable Sub PostEditor()
        End Sub
        Public Overridable Sub CloseEditor()
        End Sub
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
            Collega()
        End Sub
    End Class

    ''' <summary>The rows and columns a GridControl's DataGridView shows; a row handle is the row's index in the view.</summary>
    Public Class ColumnView
        Inherits BaseView

        Public Const InvalidRowHandle As Integer = Integer.MinValue
        ''' <summary>
        ''' The auto filter row here is a panel of text boxes above the grid, not a row. No row ever
        ''' has this handle, so IsFilterRow is true only when a caller passes this value itself.
        ''' </summary>
        Private Const FilterRowHandle As Integer = Integer.MinValue + 2
        Private _Blocco As Integer, _Focus As Integer = InvalidRowHandle, _UltimoFocus As Integer = InvalidRowHandle
        Private _Editor As DevExpress.XtraGrid.EditorInCella, _EditorRiga As Integer, _EditorColonna As GridColumn
        Private _Dati As DataView

        Public ReadOnly Property Columns As GridColumnCollection
        Public ReadOnly Property FormatRules As New List(Of DevExpress.XtraGrid.GridFormatRule)
        Public ReadOnly Property SortInfo As New GridColumnSortInfoCollection

        Public Event RowCellStyle(sender As Object, e As RowCellStyleEventArgs)
        Public Event CustomColumnDisplayText(sender As Object, e As CustomColumnDisplayTextEventArgs)
        Public Event FocusedRowChanged(sender As Object, e As FocusedRowChangedEventArgs)
        Public Event SelectionChanged(sender As Object, e As DevExpress.Data.SelectionChangedEventArgs)
        Public Event CellValueChanged(sender As Object, e As CellValueChangedEventArgs)
        Public Event CellValueChanging(sender As Object, e As CellValueChangedEventArgs)
        Public Event ColumnWidthChanged(sender As Object, e As ColumnEventArgs)
        Public Event ColumnPositionChanged As EventHandler
        Public Event ColumnFilterChanged As EventHandler
        Public Event EndSorting As EventHandler
        Public Event DoubleClick As EventHandler
        Public Event MouseLeave As EventHandler
        Public Event MouseDown As MouseEventHandler
        Public Event MouseMove As MouseEventHandler

        Public Sub New()
            Columns = New GridColumnCollection(Me)
        End Sub

        Private ReadOnly Property Tabella As DataGridView
            Get
                If GridControl Is Nothing OrElse GridControl.MainView IsNot Me Then Return Nothing
                Return GridControl.Tabella
            End Get
        End Property

        ''' <summary>The DataView the rows come from (a DataTable's DefaultView).</summary>
        Public ReadOnly Property DataSource As Object
            Get
                Return _Dati
            End Get
        End Property

        Friend Overrides Sub Collega(Optional nuoviDati As Boolean = False)
            Dim t = Tabella
            If t Is Nothing Then Return
            Dim ds = GridControl.DataSource
            ' Only a DataView or a DataTable is bound. Any other DataSource, such as a list or a
            ' BindingSource, leaves the view with no rows, whereas XtraGrid binds to any list
            ' source.
            _Dati = If(TypeOf ds Is DataView, DirectCast(ds, DataView), If(TypeOf ds Is DataTable, DirectCast(ds, DataTable).DefaultView, Nothing))
            If nuoviDati AndAlso _Dati IsNot Nothing AndAlso _FiltroColonne <> "" Then _Dati.RowFilter = _FiltroColonne
            If nuoviDati AndAlso Columns.Count = 0 AndAlso _Dati IsNot Nothing Then
                BeginUpdate()
                For Each dc As DataColumn In _Dati.Table.Columns
                    Columns.Add(New GridColumn With {.FieldName = dc.ColumnName, .Caption = dc.Caption, .Visible = True})
                Next
                _Blocco -= 1
            End If
            _Blocco += 1
            t.DataSource = _Dati
            _Blocco -= 1
            Ordina()
            Sincronizza()
        End Sub

        Friend Overrides Sub Aggancia(t As DataGridView)
            AddHandler t.CellFormatting, AddressOf Formatta
            AddHandler t.CellBeginEdit, AddressOf InizioModifica
            AddHandler t.CellPainting, AddressOf DisegnaSpunta
            AddHandler t.CellClick, Sub(s, e)
                                         If Tabella Is Nothing OrElse e.RowIndex < 0 OrElse e.ColumnIndex < 0 OrElse t.Columns(e.ColumnIndex).ReadOnly Then Return
                                         t.BeginEdit(True)
                                         ' A click on a tick cell ticks or unticks it.
                                         If _Editor IsNot Nothing AndAlso TypeOf _Editor.Controllo Is CheckBox Then CType(_Editor.Controllo, CheckBox).Checked = Not CType(_Editor.Controllo, CheckBox).Checked
                                     End Sub
            AddHandler t.CellValueChanged, Sub(s, e)
                                                If Tabella IsNot Nothing AndAlso _Blocco = 0 AndAlso e.RowIndex >= 0 AndAlso e.ColumnIndex >= 0 Then
                                                    RaiseEvent CellValueChanged(Me, New CellValueChangedEventArgs(e.RowIndex, Colonna(e.ColumnIndex), t(e.ColumnIndex, e.RowIndex).Value))
                                                End If
                                            End Sub
            AddHandler t.CurrentCellDirtyStateChanged, Sub(s, e)
                                                            If Tabella Is Nothing OrElse Not t.IsCurrentCellDirty Then Return
                                                            Dim c = t.CurrentCell
                                                            RaiseEvent CellValueChanging(Me, New CellValueChangedEventArgs(c.RowIndex, Colonna(c.ColumnIndex), c.EditedFormattedValue))
                                                            If TypeOf c Is DataGridViewCheckBoxCell Then t.CommitEdit(DataGridViewDataErrorContexts.Commit)
                                                        End Sub
            AddHandler t.CurrentCellChanged, Sub(s, e)
                                                  If Tabella Is Nothing OrElse _Blocco > 0 Then Return
                                                  Dim ora = FocusedRowHandle
                                                  If ora <> _UltimoFocus Then
                                                      Dim prima = _UltimoFocus
                                                      _UltimoFocus = ora
                                                      RaiseEvent FocusedRowChanged(Me, New FocusedRowChangedEventArgs(prima, ora))
                                                  End If
                                              End Sub
            AddHandler t.SelectionChanged, Sub(s, e)
                                                If Tabella IsNot Nothing AndAlso _Blocco = 0 Then RaiseEvent SelectionChanged(Me, New DevExpress.Data.SelectionChangedEventArgs())
                                            End Sub
            AddHandler t.ColumnWidthChanged, Sub(s, e)
                                                  Dim c = Colonna(e.Column.Index)
                                                  If Tabella Is Nothing OrElse _Blocco > 0 OrElse c Is Nothing Then Return
                                                  c.ImpostaSilenzioso(e.Column.Width, c.VisibleIndex)
                                                  RaiseEvent ColumnWidthChanged(Me, New ColumnEventArgs(c))
                                              End Sub
            AddHandler t.ColumnDisplayIndexChanged, Sub(s, e)
                                                         Dim c = Colonna(e.Column.Index)
                                                         If Tabella Is Nothing OrElse _Blocco > 0 OrElse c Is Nothing Then Return
                                                         c.ImpostaSilenzioso(c.Width, e.Column.DisplayIndex)
                                                         RaiseEvent ColumnPositionChanged(Me, EventArgs.Empty)
                                                     End Sub
            AddHandler t.Sorted, Sub(s, e)
                                      If Tabella IsNot Nothing Then RaiseEvent EndSorting(Me, EventArgs.Empty)
                                  End Sub
            AddHandler t.DoubleClick, Sub(s, e)
                                           If Tabella Is Nothing Then Return
                                           ' The handlers take the click as a DXMouseEventArgs (button and place of the click).
                                           Dim p = t.PointToClient(Control.MousePosition)
                                           Dim m = If(TryCast(e, MouseEventArgs), New MouseEventArgs(MouseButtons.Left, 2, p.X, p.Y, 0))
                                           RaiseEvent DoubleClick(Me, New DXMouseEventArgs(m.Button, m.Clicks, m.X, m.Y, m.Delta))
                                       End Sub
            AddHandler t.MouseLeave, Sub(s, e)
                                          If Tabella IsNot Nothing Then RaiseEvent MouseLeave(Me, e)
                                      End Sub
            AddHandler t.MouseDown, Sub(s, e)
                                         If Tabella IsNot Nothing Then RaiseEvent MouseDown(Me, e)
                                     End Sub
            AddHandler t.MouseMove, Sub(s, e)
                                         If Tabella IsNot Nothing Then RaiseEvent MouseMove(Me, e)
                                     End Sub
        End Sub

        Private Function Colonna(indice As Integer) As GridColumn
            Dim t = Tabella
            If t Is Nothing OrElse indice < 0 OrElse indice >= t.Columns.Count Then Return Nothing
            Return TryCast(t.Columns(indice).Tag, GridColumn)
        End Function

        Friend Function ColonneVisibili() As List(Of GridColumn)
            Return Columns.Where(Function(c) c.Visible).OrderBy(Function(c) c.VisibleIndex).ToList()
        End Function

        Private Function Modificabile(c As GridColumn) As Boolean
            Return Editable AndAlso c.OptionsColumn.AllowEdit AndAlso Not c.OptionsColumn.ReadOnly
        End Function
        Friend Overridable ReadOnly Property Editable As Boolean
            Get
                Return True
            End Get
        End Property

        ''' <summary>Rebuilds the DataGridView's columns from Columns and the options.</summary>
        Friend Sub Sincronizza()
            Dim t = Tabella
            If t Is Nothing OrElse _Blocco > 0 Then Return
            _Blocco += 1
            Try
                ' Back to the first column: the grid keeps its scroll as a column index while the columns are rebuilt and paints from it.
                If t.CurrentCell IsNot Nothing Then FocusedRowHandle = t.CurrentCell.RowIndex
                t.Columns.Clear()
                For Each c In ColonneVisibili()
                    Dim tipo As Type = GetType(String)
                    If _Dati IsNot Nothing AndAlso _Dati.Table.Columns.Contains(c.FieldName) Then tipo = _Dati.Table.Columns(c.FieldName).DataType
                    Dim dc As DataGridViewColumn
                    If tipo Is GetType(Boolean) Then
                        dc = New DataGridViewCheckBoxColumn
                    ElseIf tipo Is GetType(Byte()) OrElse GetType(Image).IsAssignableFrom(tipo) Then
                        dc = New DataGridViewImageColumn With {.ImageLayout = DataGridViewImageCellLayout.Zoom}
                    Else
                        dc = New DataGridViewTextBoxColumn
                    End If
                    dc.DataPropertyName = c.FieldName : dc.Name = c.FieldName : dc.Tag = c
                    dc.HeaderText = If(c.OptionsColumn.ShowCaption, c.Caption, "") : dc.ToolTipText = c.ToolTip
                    dc.Width = Math.Max(5, c.Width) : dc.MinimumWidth = 5
                    dc.ReadOnly = Not Modificabile(c)
                    dc.Frozen = c.Fixed = FixedStyle.Left
                    dc.SortMode = If(c.OptionsColumn.AllowSort, DataGridViewColumnSortMode.Automatic, DataGridViewColumnSortMode.NotSortable)
                    If c.OptionsColumn.FixedWidth Then dc.Resizable = DataGridViewTriState.False
                    dc.DefaultCellStyle.Format = c.DisplayFormat.Formato()
                    If c.DisplayFormat.Format IsNot Nothing Then dc.DefaultCellStyle.FormatProvider = c.DisplayFormat.Format
                    If c.AppearanceHeader.Options.UseFont Then dc.HeaderCell.Style.Font = c.AppearanceHeader.Font
                    If c.AppearanceHeader.TextOptions.WordWrap = WordWrap.Wrap Then dc.HeaderCell.Style.WrapMode = DataGridViewTriState.True
                    t.Columns.Add(dc)
                Next
                ApplicaOpzioni(t)
            Finally
                _Blocco -= 1
            End Try
        End Sub

        Friend Overridable Sub ApplicaOpzioni(t As DataGridView)
        End Sub

        ''' <summary>Sorts the rows by the columns' SortOrder.</summary>
        Friend Sub Ordina()
            If _Dati Is Nothing OrElse Tabella Is Nothing Then Return
            Dim parti = Columns.Where(Function(c) c.SortOrder <> DevExpress.Data.ColumnSortOrder.None AndAlso _Dati.Table.Columns.Contains(c.FieldName)).
                Select(Function(c) "[" & c.FieldName & "]" & If(c.SortOrder = DevExpress.Data.ColumnSortOrder.Descending, " DESC", "")).ToArray()
            If parti.Length > 0 Then _Dati.Sort = String.Join(",", parti)
        End Sub

        Friend Function TestoCella(h As Integer, c As GridColumn) As String
            Dim r = GetDataRow(h)
            If r Is Nothing OrElse Not r.Table.Columns.Contains(c.FieldName) Then Return ""
            Dim v = r(c.FieldName)
            Dim a As New CustomColumnDisplayTextEventArgs(c, v, c.DisplayFormat.Testo(v))
            RaiseEvent CustomColumnDisplayText(Me, a)
            Return a.DisplayText
        End Function

        Private Sub Formatta(sender As Object, e As DataGridViewCellFormattingEventArgs)
            Dim t = Tabella
            Dim c = Colonna(e.ColumnIndex)
            If t Is Nothing OrElse c Is Nothing OrElse e.RowIndex < 0 Then Return
            Dim ap As New AppearanceObject
            ap.Assign(c.AppearanceCell)
            For Each regola In FormatRules
                If (regola.ColumnApplyTo Is c OrElse (regola.ColumnApplyTo Is Nothing AndAlso regola.Column Is c)) AndAlso regola.Column IsNot Nothing Then
                    Dim r = GetDataRow(e.RowIndex)
                    If r IsNot Nothing AndAlso r.Table.Columns.Contains(regola.Column.FieldName) AndAlso regola.Vale(r(regola.Column.FieldName)) Then
                        Try
                            ap.Assign(regola.Rule.Appearance)
                        Catch
                        End Try
                    End If
                End If
            Next
            RaiseEvent RowCellStyle(Me, New RowCellStyleEventArgs(e.RowIndex, c, ap))
            If ap.Options.UseBackColor AndAlso Not ap.BackColor.IsEmpty Then e.CellStyle.BackColor = Color.FromArgb(255, ap.BackColor)
            If ap.Options.UseForeColor AndAlso Not ap.ForeColor.IsEmpty Then e.CellStyle.ForeColor = ap.ForeColor
            If ap.Options.UseFont Then e.CellStyle.Font = ap.Font
            Formatta2(e)
            If TypeOf t.Columns(e.ColumnIndex) Is DataGridViewTextBoxColumn Then
                Dim a As New CustomColumnDisplayTextEventArgs(c, e.Value, c.DisplayFormat.Testo(e.Value))
                RaiseEvent CustomColumnDisplayText(Me, a)
                If a.DisplayText <> c.DisplayFormat.Testo(e.Value) Then e.Value = a.DisplayText : e.FormattingApplied = True
            ElseIf TypeOf t.Columns(e.ColumnIndex) Is DataGridViewImageColumn AndAlso (IsDBNull(e.Value) OrElse (TypeOf e.Value Is Byte() AndAlso CType(e.Value, Byte()).Length = 0)) Then
                e.Value = SenzaImmagine : e.FormattingApplied = True ' a row with no picture yet: Mono's image cell can't convert the empty value
            End If
        End Sub
        Friend Overridable Sub Formatta2(e As DataGridViewCellFormattingEventArgs)
        End Sub
        Private Shared ReadOnly SenzaImmagine As New Bitmap(1, 1)

        ''' <summary>A column edited by a check editor shows a tick box for its value.</summary>
        Private Sub DisegnaSpunta(sender As Object, e As DataGridViewCellPaintingEventArgs)
            Dim c = Colonna(e.ColumnIndex)
            Dim spunta = If(c Is Nothing OrElse e.RowIndex < 0, Nothing, TryCast(c.ColumnEdit, RepositoryItemCheckEdit))
            If spunta Is Nothing Then Return
            e.PaintBackground(e.ClipBounds, True)
            ControlPaint.DrawCheckBox(e.Graphics, New Rectangle(e.CellBounds.X + (e.CellBounds.Width - 13) \ 2, e.CellBounds.Y + (e.CellBounds.Height - 13) \ 2, 13, 13),
                                      If(spunta.Spuntato(e.Value), ButtonState.Checked, ButtonState.Normal) Or ButtonState.Flat)
            e.Handled = True
        End Sub

        Private Sub InizioModifica(sender As Object, e As DataGridViewCellCancelEventArgs)
            Dim t = Tabella
            Dim c = Colonna(e.ColumnIndex)
            ' AllowEdit is read when an edit starts, as the control reads it: a list made read-only after its rows were
            ' bound (CTabella.Editabile) opens no editor, and its double-click opens the record.
            If c IsNot Nothing AndAlso Not Modificabile(c) Then e.Cancel = True : Return
            ' A ColumnEdit editor opens only over a text column. A Boolean or picture column keeps
            ' the DataGridView's own cell even when ColumnEdit is set, while XtraGrid uses
            ' ColumnEdit whatever the field's type.
            If t Is Nothing OrElse c Is Nothing OrElse c.ColumnEdit Is Nothing OrElse Not TypeOf t.Columns(e.ColumnIndex) Is DataGridViewTextBoxColumn Then Return
            e.Cancel = True
            CloseEditor()
            Dim r = GetDataRow(e.RowIndex)
            _EditorRiga = e.RowIndex : _EditorColonna = c
            Dim rc = t.GetCellDisplayRectangle(e.ColumnIndex, e.RowIndex, False) : rc.Offset(t.Location) ' in the GridControl, as the callers take the editor's Parent
            _Editor = New DevExpress.XtraGrid.EditorInCella(t.Parent, rc, c.ColumnEdit,
                If(r IsNot Nothing AndAlso r.Table.Columns.Contains(c.FieldName), r(c.FieldName), Nothing), AddressOf TastoEditor)
            AddHandler _Editor.Controllo.Leave, Sub(s, a) CloseEditor()
        End Sub
        Private Sub TastoEditor(sender As Object, e As KeyEventArgs)
            If e.KeyCode = Keys.Enter Then
                CloseEditor()
            ElseIf e.KeyCode = Keys.Escape AndAlso _Editor IsNot Nothing Then
                _Editor.Imposta(_Editor.Originale) : CloseEditor()
            End If
        End Sub

        Public Overrides Sub PostEditor()
            If Tabella IsNot Nothing AndAlso Tabella.IsCurrentCellInEditMode Then Tabella.EndEdit()
            If _Editor IsNot Nothing AndAlso _Editor.Cambiato() Then
                Dim v = _Editor.Valore()
                _Editor.Originale = v
                RaiseEvent CellValueChanging(Me, New CellValueChangedEventArgs(_EditorRiga, _EditorColonna, v))
                SetRowCellValue(_EditorRiga, _EditorColonna, v)
            End If
        End Sub
        Public Overrides Sub CloseEditor()
            PostEditor()
            If _Editor IsNot Nothing Then
                Dim ed = _Editor
                _Editor = Nothing
                ed.Chiudi()
            End If
        End Sub
        Public Function CloseEditForm() As Boolean
            CloseEditor()
            Return True
        End Function

        Public Property FocusedRowHandle As Integer
            Get
                Dim t = Tabella
                If t IsNot Nothing AndAlso t.CurrentCell IsNot Nothing Then Return t.CurrentCell.RowIndex
                If RowCount = 0 Then Return InvalidRowHandle
                Return If(_Focus >= 0 AndAlso _Focus < RowCount, _Focus, 0)
            End Get
            Set(value As Integer)
                _Focus = value
                Dim t = Tabella
                If t Is Nothing OrElse value < 0 OrElse value >= t.Rows.Count OrElse t.Columns.Count = 0 Then Return
                Dim c = t.Columns.Cast(Of DataGridViewColumn).FirstOrDefault(Function(x) x.Visible)
                If c IsNot Nothing Then t.CurrentCell = t(c.Index, value)
            End Set
        End Property
        Public Property FocusedColumn As GridColumn
            Get
                Dim t = Tabella
                If t IsNot Nothing AndAlso t.CurrentCell IsNot Nothing Then Return Colonna(t.CurrentCell.ColumnIndex)
                Return ColonneVisibili().FirstOrDefault()
            End Get
            Set(value As GridColumn)
                Dim t = Tabella
                If t Is Nothing OrElse value Is Nothing OrElse Not t.Columns.Contains(value.FieldName) Then Return
                Dim h = FocusedRowHandle
                If h >= 0 AndAlso h < t.Rows.Count Then t.CurrentCell = t(value.FieldName, h)
            End Set
        End Property
        Public ReadOnly Property RowCount As Integer
            Get
                Return If(_Dati Is Nothing, 0, _Dati.Count)
            End Get
        End Property
        Public Function GetDataRow(rowHandle As Integer) As DataRow
            If _Dati Is Nothing OrElse rowHandle < 0 OrElse rowHandle >= _Dati.Count Then Return Nothing
            Return _Dati(rowHandle).Row
        End Function
        Public Sub SetRowCellValue(rowHandle As Integer, colonna As Object, valore As Object)
            Dim r = GetDataRow(rowHandle)
            Dim c As GridColumn = If(TypeOf colonna Is GridColumn, colonna, Columns(CStr(colonna)))
            Dim nome As String = If(c IsNot Nothing, c.FieldName, CStr(colonna))
            If r Is Nothing OrElse Not r.Table.Columns.Contains(nome) Then Return
            r(nome) = If(valore Is Nothing, DBNull.Value, valore)
            If Tabella Is Nothing Then RaiseEvent CellValueChanged(Me, New CellValueChangedEventArgs(rowHandle, c, valore))
        End Sub
        Public Sub SetFocusedRowCellValue(colonna As Object, valore As Object)
            SetRowCellValue(FocusedRowHandle, colonna, valore)
        End Sub
        Public Sub MoveLast()
            FocusedRowHandle = RowCount - 1
        End Sub

        Public Function GetSelectedRows() As Integer()
            Dim t = Tabella
            If t Is Nothing OrElse t.SelectedRows.Count = 0 Then Return If(FocusedRowHandle >= 0, {FocusedRowHandle}, New Integer() {})
            Return t.SelectedRows.Cast(Of DataGridViewRow).Select(Function(r) r.Index).OrderBy(Function(i) i).ToArray()
        End Function
        Public Function IsRowSelected(rowHandle As Integer) As Boolean
            Dim t = Tabella
            Return t IsNot Nothing AndAlso rowHandle >= 0 AndAlso rowHandle < t.Rows.Count AndAlso t.Rows(rowHandle).Selected
        End Function
        Public Sub SelectRow(rowHandle As Integer)
            Dim t = Tabella
            If t IsNot Nothing AndAlso rowHandle >= 0 AndAlso rowHandle < t.Rows.Count Then t.Rows(rowHandle).Selected = True
        End Sub
        Public Sub SelectAll()
            If Tabella IsNot Nothing Then Tabella.SelectAll()
        End Sub
        Public Sub ClearSelection()
            If Tabella IsNot Nothing Then Tabella.ClearSelection()
        End Sub
        Public Sub CancelSelection()
            ClearSelection()
        End Sub
        Public Function IsFilterRow(rowHandle As Integer) As Boolean
            Return rowHandle = FilterRowHandle
        End Function
        ''' <summary>
        ''' Rows are never grouped here, so GroupCount, GroupFormat and ExpandAllGroups have no
        ''' effect. XtraGrid groups rows by columns and gives group rows negative handles.
        ''' </summary>
        Public Function IsGroupRow(rowHandle As Integer) As Boolean
            Return False
        End Function

        Public Sub RefreshRow(rowHandle As Integer)
            If Tabella IsNot Nothing AndAlso rowHandle >= 0 AndAlso rowHandle < Tabella.Rows.Count Then Tabella.InvalidateRow(rowHandle)
        End Sub
        Public Sub RefreshData()
            Collega()
            If Tabella IsNot Nothing Then Tabella.Refresh()
        End Sub
        Public Sub BeginUpdate()
            _Blocco += 1
        End Sub
        Public Sub EndUpdate()
            _Blocco = Math.Max(0, _Blocco - 1)
            Sincronizza()
        End Sub
        Public Sub BeginDataUpdate()
            BeginUpdate()
        End Sub
        Public Sub EndDataUpdate()
            _Blocco = Math.Max(0, _Blocco - 1)
            If _Blocco > 0 Then Return
            Collega()
            ' A focus moved while the update held events back (e.g. the first row added) is reported now.
            Dim ora = FocusedRowHandle, prima = _UltimoFocus
            If Tabella IsNot Nothing AndAlso ora <> prima Then _UltimoFocus = ora : RaiseEvent FocusedRowChanged(Me, New FocusedRowChangedEventArgs(prima, ora))
        End Sub

        ''' <summary>Filters the rows to those where a visible column contains testo ("" shows all).</summary>
        Public Sub ApplyFindFilter(testo As String)
            If _Dati Is Nothing Then Return
            If String.IsNullOrEmpty(testo) Then _Dati.RowFilter = "" : Return
            Dim t = testo.Replace("'", "''").Replace("[", "[[]").Replace("%", "[%]").Replace("*", "[*]")
            _Dati.RowFilter = String.Join(" OR ", ColonneVisibili().Where(Function(c) _Dati.Table.Columns.Contains(c.FieldName)).
                Select(Function(c) "CONVERT([" & c.FieldName & "], 'System.String') LIKE '%" & t & "%'"))
        End Sub
        ''' <summary>The filter the user set in the auto filter row (DataView filter syntax), or Nothing.</summary>
        Public ReadOnly Property ActiveFilterCriteria As Object
            Get
                ' Gives the filter as a String in DataView filter syntax, whereas XtraGrid gives a
                ' CriteriaOperator.
                Return If(_FiltroColonne = "", Nothing, _FiltroColonne)
            End Get
        End Property
        Friend ReadOnly FiltriColonne As New Dictionary(Of String, String)
        Private _FiltroColonne As String = ""
        ''' <summary>Auto filter row: a column's text keeps the rows whose value begins with it.</summary>
        Friend Sub FiltraColonna(campo As String, testo As String)
            FiltriColonne(campo) = testo
            _FiltroColonne = String.Join(" AND ", FiltriColonne.Where(Function(f) f.Value <> "" AndAlso _Dati IsNot Nothing AndAlso _Dati.Table.Columns.Contains(f.Key)).
                Select(Function(f) "CONVERT([" & f.Key & "], 'System.String') LIKE '" & f.Value.Replace("'", "''").Replace("[", "[[]").Replace("%", "[%]").Replace("*", "[*]") & "%'"))
            If _Dati IsNot Nothing Then _Dati.RowFilter = _FiltroColonne
            RaiseEvent ColumnFilterChanged(Me, EventArgs.Empty)
        End Sub

        ''' <summary>Lets the user show or hide columns.</summary>
        Public Sub ColumnsCustomization()
            ' Opens a check list of the columns allowed in customization, where ticking shows or
            ' hides a column at once. This replaces the XtraGrid customization form, from which
            ' hidden columns are dragged back onto the header.
            Dim f As New Form With {.Text = "Colonne", .Size = New Size(260, 360), .StartPosition = FormStartPosition.CenterParent, .FormBorderStyle = FormBorderStyle.SizableToolWindow}
            Dim l As New CheckedListBox With {.Dock = DockStyle.Fill, .CheckOnClick = True}
            Dim cols = Columns.Where(Function(c) c.OptionsColumn.ShowInCustomizationForm).ToList()
            For Each c In cols
                l.Items.Add(If(c.Caption <> "", c.Caption, c.FieldName), c.Visible)
            Next
            AddHandler l.ItemCheck, Sub(s, e)
                                        cols(e.Index).Visible = (e.NewValue = CheckState.Checked)
                                        ColonnaSpostata(cols(e.Index))
                                    End Sub
            f.Controls.Add(l)
            f.Show(GridControl)
        End Sub

        ''' <summary>The user moved, hid or showed a column: the event's sender is the column.</summary>
        Friend Sub ColonnaSpostata(c As GridColumn)
            RaiseEvent ColumnPositionChanged(c, EventArgs.Empty)
        End Sub
        Public Sub ExpandAllGroups()
        End Sub
        Public Sub UpdateSummary()
            ' Only repaints. No footer or summary row is drawn here, so SummaryItem and ShowFooter
            ' have no visible effect, unlike XtraGrid's footer.
            If Tabella IsNot Nothing Then Tabella.Invalidate()
        End Sub

        Public Function CalcHitInfo(p As Point) As GridHitInfo
            Dim hi As New GridHitInfo With {.RowHandle = InvalidRowHandle}
            Dim t = Tabella
            If t Is Nothing Then Return hi
            Dim ht = t.HitTest(p.X, p.Y)
            If ht.RowIndex >= 0 Then hi.RowHandle = ht.RowIndex
            hi.Column = Colonna(ht.ColumnIndex)
            hi.InRowCell = ht.Type = DataGridViewHitTestType.Cell
            hi.InColumnPanel = ht.Type = DataGridViewHitTestType.ColumnHeader
            Return hi
        End Function
        Public Function GetViewInfo() As GridViewInfo
            Return New GridViewInfo(Me)
        End Function
        Friend Function Rettangolo(rowHandle As Integer, c As GridColumn) As Rectangle
            Dim t = Tabella
            If t Is Nothing OrElse c Is Nothing OrElse Not t.Columns.Contains(c.FieldName) OrElse rowHandle < 0 OrElse rowHandle >= t.Rows.Count Then Return Rectangle.Empty
            Return t.GetCellDisplayRectangle(t.Columns(c.FieldName).Index, rowHandle, False)
        End Function
    End Class

End Namespace

Namespace DevExpress.XtraGrid.Views.Grid

    Public Enum DrawFocusRectStyle
        None = 0
        CellFocus = 1
        RowFocus = 2
    End Enum

    Public Class RowCellStyleEventArgs
        Inherits EventArgs
        Public ReadOnly Property RowHandle As Integer
        Public ReadOnly Property Column As GridColumn
        Public ReadOnly Property Appearance As AppearanceObject
        Public Sub New(riga As Integer, colonna As GridColumn, aspetto As AppearanceObject)
            RowHandle = riga : Column = colonna : Appearance = aspetto
        End Sub
    End Class

    Public Class GridViewAppearances
        Public ReadOnly Property FocusedRow As New AppearanceObject
        Public ReadOnly Property GroupFooter As New AppearanceObject
        Public ReadOnly Property HeaderPanel As New AppearanceObject
        Public ReadOnly Property Row As New AppearanceObject
        Public ReadOnly Property SelectedRow As New AppearanceObject
    End Class

    Public Class GridOptionsView
        Friend View As GridView
        Private _ColumnAutoWidth As Boolean = True
        Public Property ColumnAutoWidth As Boolean
            Get
                Return _ColumnAutoWidth
            End Get
            Set(value As Boolean)
                _ColumnAutoWidth = value
                If View IsNot Nothing Then View.Sincronizza()
            End Set
        End Property
        Public Property HeaderFilterButtonShowMode As DevExpress.XtraEditors.Controls.FilterButtonShowMode
        Public Property RowAutoHeight As Boolean
        Private _ShowAutoFilterRow As Boolean
        Public Property ShowAutoFilterRow As Boolean
            Get
                Return _ShowAutoFilterRow
            End Get
            Set(value As Boolean)
                _ShowAutoFilterRow = value
                If View IsNot Nothing Then View.Sincronizza()
            End Set
        End Property
        Public Property ShowColumnHeaders As Boolean = True
        Public Property ShowFooter As Boolean
        Public Property ShowGroupPanel As Boolean = True
        Public Property ShowIndicator As Boolean = True
        Public Property ShowVerticalLines As DefaultBoolean = DefaultBoolean.Default
    End Class
    Public Class GridOptionsCustomization
        Public Property AllowColumnMoving As Boolean = True
        Public Property AllowColumnResizing As Boolean = True
        Public Property AllowFilter As Boolean = True
        Public Property AllowGroup As Boolean = True
        Public Property AllowSort As Boolean = True
    End Class
    Public Class GridOptionsSelection
        Public Property EnableAppearanceFocusedCell As Boolean = True
        Public Property EnableAppearanceFocusedRow As Boolean = True
        Public Property MultiSelect As Boolean
    End Class
    Public Class GridOptionsBehavior
        Friend View As GridView
        Private _Editable As Boolean = True
        Public Property Editable As Boolean
            Get
                Return _Editable
            End Get
            Set(value As Boolean)
                _Editable = value
                If View IsNot Nothing Then View.Sincronizza()
            End Set
        End Property
    End Class
    Public Class GridOptionsMenu
        Public Property EnableColumnMenu As Boolean = True
        Public Property EnableFooterMenu As Boolean = True
    End Class
    Public Class GridOptionsNavigation
        Public Property AutoFocusNewRow As Boolean
    End Class
    Public Class GridOptionsPrint
        Public Property UsePrintStyles As Boolean = True
    End Class

    ''' <summary>The grid view: columns, options and appearance shown on the DataGridView.</summary>
    Public Class GridView
        Inherits ColumnView
        Public ReadOnly Property Appearance As New GridViewAppearances
        Public ReadOnly Property OptionsView As New GridOptionsView With {.View = Me}
        Public ReadOnly Property OptionsCustomization As New GridOptionsCustomization
        Public ReadOnly Property OptionsSelection As New GridOptionsSelection
        Public ReadOnly Property OptionsBehavior As New GridOptionsBehavior With {.View = Me}
        Public ReadOnly Property OptionsMenu As New GridOptionsMenu
        Public ReadOnly Property OptionsNavigation As New GridOptionsNavigation
        Public ReadOnly Property OptionsPrint As New GridOptionsPrint
        Public Property BorderStyle As DevExpress.XtraEditors.Controls.BorderStyles
        Public Property FocusRectStyle As DrawFocusRectStyle = DrawFocusRectStyle.CellFocus
        Public Property ColumnPanelRowHeight As Integer = -1
        Public Property RowHeight As Integer = -1
        Public Property GroupRowHeight As Integer = -1
        Public Property GroupFormat As String = ""
        Public Property GroupCount As Integer

        Friend Overrides ReadOnly Property Editable As Boolean
            Get
                Return OptionsBehavior.Editable
            End Get
        End Property

        ''' <summary>
        ''' ShowGroupPanel, ShowFooter, FocusRectStyle, BorderStyle, the menu and print options and
        ''' Appearance.FocusedRow are not applied to the DataGridView, so here they change nothing,
        ''' unlike in XtraGrid.
        ''' </summary>
        Friend Overrides Sub ApplicaOpzioni(t As DataGridView)
            t.ColumnHeadersVisible = OptionsView.ShowColumnHeaders
            t.RowHeadersVisible = OptionsView.ShowIndicator
            t.RowHeadersWidth = 24
            t.MultiSelect = OptionsSelection.MultiSelect
            t.AllowUserToOrderColumns = OptionsCustomization.AllowColumnMoving
            t.AllowUserToResizeColumns = OptionsCustomization.AllowColumnResizing
            t.AutoSizeColumnsMode = If(OptionsView.ColumnAutoWidth, DataGridViewAutoSizeColumnsMode.Fill, DataGridViewAutoSizeColumnsMode.None)
            t.AutoSizeRowsMode = If(OptionsView.RowAutoHeight, DataGridViewAutoSizeRowsMode.AllCells, DataGridViewAutoSizeRowsMode.None)
            If RowHeight > 0 Then t.RowTemplate.Height = RowHeight
            If ColumnPanelRowHeight > 0 Then t.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing : t.ColumnHeadersHeight = ColumnPanelRowHeight
            t.CellBorderStyle = If(OptionsView.ShowVerticalLines = DefaultBoolean.False, DataGridViewCellBorderStyle.SingleHorizontal, DataGridViewCellBorderStyle.Single)
            If Appearance.Row.Options.UseFont Then t.DefaultCellStyle.Font = Appearance.Row.Font
            If Appearance.HeaderPanel.Options.UseFont Then t.ColumnHeadersDefaultCellStyle.Font = Appearance.HeaderPanel.Font
            If Appearance.SelectedRow.Options.UseBackColor Then t.DefaultCellStyle.SelectionBackColor = Color.FromArgb(255, Appearance.SelectedRow.BackColor)
            If Appearance.SelectedRow.Options.UseForeColor Then t.DefaultCellStyle.SelectionForeColor = Appearance.SelectedRow.ForeColor
            If OptionsView.ShowAutoFilterRow AndAlso RigaFiltro Is Nothing Then
                RigaFiltro = New Panel With {.Dock = DockStyle.Top, .Height = 22}
                GridControl.Controls.Add(RigaFiltro)
                AddHandler t.ColumnWidthChanged, Sub(s, e) PosizionaFiltri(t)
                AddHandler t.SizeChanged, Sub(s, e) PosizionaFiltri(t)
            End If
            If RigaFiltro Is Nothing Then Return
            RigaFiltro.Visible = OptionsView.ShowAutoFilterRow
            RigaFiltro.Controls.Clear()
            For Each dc As DataGridViewColumn In t.Columns
                Dim campo As String = dc.DataPropertyName, testo As String = ""
                FiltriColonne.TryGetValue(campo, testo)
                Dim tb As New TextBox With {.Tag = dc, .Text = testo}
                AddHandler tb.TextChanged, Sub(s, e) FiltraColonna(campo, tb.Text)
                RigaFiltro.Controls.Add(tb)
            Next
            PosizionaFiltri(t)
        End Sub
        ''' <summary>The auto filter row: one text box over each column.</summary>
        Friend RigaFiltro As Panel
        Private Sub PosizionaFiltri(t As DataGridView)
            If RigaFiltro Is Nothing Then Return
            Dim x As Integer = If(t.RowHeadersVisible, t.RowHeadersWidth, 0) - t.HorizontalScrollingOffset
            For Each tb In RigaFiltro.Controls.OfType(Of TextBox).OrderBy(Function(c) CType(c.Tag, DataGridViewColumn).DisplayIndex)
                Dim w As Integer = CType(tb.Tag, DataGridViewColumn).Width
                tb.SetBounds(x, 0, w, RigaFiltro.Height) : x += w
            Next
        End Sub

        Friend Overrides Sub Formatta2(e As DataGridViewCellFormattingEventArgs)
            If Not OptionsSelection.EnableAppearanceFocusedRow AndAlso Not Appearance.SelectedRow.Options.UseBackColor Then
                e.CellStyle.SelectionBackColor = e.CellStyle.BackColor : e.CellStyle.SelectionForeColor = e.CellStyle.ForeColor
            End If
        End Sub
    End Class

End Namespace

Namespace DevExpress.XtraGrid.Views.Grid.ViewInfo

    Public Class GridHitInfo
        Public Property RowHandle As Integer
        Public Property Column As GridColumn
        Public Property InRowCell As Boolean
        Public Property InColumnPanel As Boolean
    End Class

    Public Class GridCellInfo
        Public Property Bounds As Rectangle
    End Class

    Public Class GridViewInfo
        Private ReadOnly _View As ColumnView
        Friend Sub New(view As ColumnView)
            _View = view
        End Sub
        Public Function GetGridCellInfo(rowHandle As Integer, colonna As GridColumn) As GridCellInfo
            Return New GridCellInfo With {.Bounds = _View.Rettangolo(rowHandle, colonna)}
        End Function
    End Class

End Namespace

Namespace DevExpress.XtraGrid.Views.Layout

    Public Class LayoutViewCard
    End Class

    Public Class LayoutViewField
        Public Property FieldName As String = ""
        Public Property EditorPreferredWidth As Integer
    End Class

    ''' <summary>A card view; shown here as the same grid of rows.</summary>
    Public Class LayoutView
        Inherits DevExpress.XtraGrid.Views.Grid.GridView
        Public Property CardMinSize As Size
        ''' <summary>
        ''' Cards are not laid out, because a LayoutView shows the same rows as a GridView.
        ''' CardMinSize is kept but unused, and InCard is true for any data cell.
        ''' </summary>
        Public Shadows Function CalcHitInfo(p As Point) As ViewInfo.LayoutViewHitInfo
            Dim h = MyBase.CalcHitInfo(p)
            Return New ViewInfo.LayoutViewHitInfo With {.RowHandle = h.RowHandle, .InCard = h.InRowCell}
        End Function
    End Class

End Namespace

Namespace DevExpress.XtraGrid.Views.Layout.ViewInfo
    Public Class LayoutViewHitInfo
        Public Property RowHandle As Integer
        Public Property InCard As Boolean
    End Class
End Namespace

Namespace DevExpress.XtraGrid.Views.Layout.Events
    Public Class LayoutViewFieldValueStyleEventArgs
        Inherits EventArgs
        Public Property Column As GridColumn
    End Class
End Namespace
