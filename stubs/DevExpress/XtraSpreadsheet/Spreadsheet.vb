' Stand-in for DevExpress Spreadsheet (XtraSpreadsheet control and the Spreadsheet API): reads an xlsx
' file through ClosedXML (a CSV file into a sheet), as far as the program reads cells. Covers only what Zenrerex calls.
Imports ClosedXML.Excel

Namespace DevExpress.Spreadsheet
    Public Class CellValue
        Private ReadOnly V As Object
        Private ReadOnly T As XLDataType
        Private ReadOnly Vuota As Boolean
        Friend Sub New(c As IXLCell)
            If c Is Nothing OrElse c.IsEmpty() Then Vuota = True : V = "" : Return
            V = c.Value : T = c.DataType
        End Sub
        Public ReadOnly Property IsEmpty As Boolean
            Get
                Return Vuota
            End Get
        End Property
        Public ReadOnly Property IsNumeric As Boolean
            Get
                Return Not Vuota AndAlso T = XLDataType.Number
            End Get
        End Property
        Public ReadOnly Property IsText As Boolean
            Get
                Return Not Vuota AndAlso T = XLDataType.Text
            End Get
        End Property
        Public ReadOnly Property IsBoolean As Boolean
            Get
                Return Not Vuota AndAlso T = XLDataType.Boolean
            End Get
        End Property
        Public ReadOnly Property IsDateTime As Boolean
            Get
                Return Not Vuota AndAlso T = XLDataType.DateTime
            End Get
        End Property
        ''' <summary>The number; a boolean gives 1/0, a date its OLE date.</summary>
        Public ReadOnly Property NumericValue As Double
            Get
                If IsNumeric Then Return Convert.ToDouble(V)
                If IsBoolean Then Return If(CBool(V), 1, 0)
                If IsDateTime Then Return CDate(V).ToOADate()
                Return 0
            End Get
        End Property
        Public ReadOnly Property TextValue As String
            Get
                Return If(IsText, CStr(V), Nothing)
            End Get
        End Property
        Public ReadOnly Property BooleanValue As Boolean
            Get
                Return IsBoolean AndAlso CBool(V)
            End Get
        End Property
        Public ReadOnly Property DateTimeValue As Date
            Get
                Return If(IsDateTime, CDate(V), Date.MinValue)
            End Get
        End Property
        Public Overrides Function ToString() As String
            Return Convert.ToString(V)
        End Function
    End Class

    Public Class Cell
        Public ReadOnly Property RowIndex As Integer
        Public ReadOnly Property ColumnIndex As Integer
        Public ReadOnly Property Worksheet As Worksheet
        Friend Sub New(r As Integer, c As Integer, f As Worksheet)
            RowIndex = r : ColumnIndex = c : Worksheet = f
        End Sub
    End Class

    Public Class Range
        Public ReadOnly Property RowCount As Integer
        Public ReadOnly Property ColumnCount As Integer
        Friend Sub New(r As Integer, c As Integer)
            RowCount = r : ColumnCount = c
        End Sub
    End Class

    Public Class Worksheet
        Friend ReadOnly Foglio As IXLWorksheet
        Friend Sub New(f As IXLWorksheet)
            Foglio = f
        End Sub
        ''' <summary>From A1 to the last used row and column.</summary>
        Public Function GetDataRange() As Range
            If Foglio Is Nothing Then Return New Range(0, 0)
            Dim u = Foglio.LastCellUsed()
            If u Is Nothing Then Return New Range(0, 0)
            Return New Range(u.Address.RowNumber, Foglio.LastColumnUsed().ColumnNumber())
        End Function
        ''' <summary>0-based column and row.</summary>
        Public Function GetCellValue(column As Integer, row As Integer) As CellValue
            If Foglio Is Nothing Then Return New CellValue(Nothing)
            Return New CellValue(Foglio.Cell(row + 1, column + 1))
        End Function
    End Class

    Public Class Workbook
        Friend Cartella As XLWorkbook
        ''' <summary>Cells of all sheets whose text equals the searched one (case-insensitive).</summary>
        Public Function Search(testo As String) As IEnumerable(Of Cell)
            If Cartella Is Nothing Then Return New List(Of Cell)
            Return Cartella.Worksheets.SelectMany(Function(f) f.CellsUsed().Where(Function(c) String.Equals(c.GetFormattedString(), testo, StringComparison.CurrentCultureIgnoreCase)).
                Select(Function(c) New Cell(c.Address.RowNumber - 1, c.Address.ColumnNumber - 1, New Worksheet(f)))).ToList()
        End Function
    End Class
End Namespace

Namespace DevExpress.XtraSpreadsheet
    ''' <summary>Holds the loaded workbook (not drawn: the program reads it and shows its own grid).</summary>
    Public Class SpreadsheetControl
        Inherits Control
        Public ReadOnly Property Document As New DevExpress.Spreadsheet.Workbook
        Public ReadOnly Property LookAndFeel As New DevExpress.LookAndFeel.UserLookAndFeel
        Public Property MenuManager As Object
        Public Sub LoadDocument(path As String)
            Dim wb As XLWorkbook = If(IO.Path.GetExtension(path).ToLower = ".csv", DaCsv(path), New XLWorkbook(path))
            If Document.Cartella IsNot Nothing Then Document.Cartella.Dispose()
            Document.Cartella = wb
        End Sub
        ' A CSV file: a row a line, cells split on ";" (as the grid export writes) or else on ","; numbers stay numbers.
        Private Shared Function DaCsv(path As String) As XLWorkbook
            Dim wb As New XLWorkbook, ws = wb.Worksheets.Add("Foglio1"), righe = IO.File.ReadAllLines(path)
            Dim sep As Char = If(righe.Any(Function(l) l.Contains(";")), ";"c, ","c)
            For r = 0 To righe.Length - 1
                Dim celle = righe(r).Split(sep), n As Double
                For c = 0 To celle.Length - 1
                    Dim t = celle(c).Trim(""""c)
                    If Double.TryParse(t, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, n) Then ws.Cell(r + 1, c + 1).Value = n Else ws.Cell(r + 1, c + 1).Value = t
                Next
            Next
            Return wb
        End Function
        Public ReadOnly Property ActiveWorksheet As DevExpress.Spreadsheet.Worksheet
            Get
                ' This is always the first sheet, not the workbook's active sheet as in
                ' DevExpress; with no document loaded, the wrapper holds no sheet, so GetDataRange
                ' gives 0 by 0 and every cell reads as empty.
                Return New DevExpress.Spreadsheet.Worksheet(Document.Cartella?.Worksheets.FirstOrDefault())
            End Get
        End Property
        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing AndAlso Document.Cartella IsNot Nothing Then Document.Cartella.Dispose()
            MyBase.Dispose(disposing)
        End Sub
    End Class
End Namespace
