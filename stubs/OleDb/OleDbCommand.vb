' Stand-in for the Jet OLE DB provider (System.Data.OleDb): command, parameters, reader and adapter, only
' as this program calls them. Parameters are bound by position to the @name or ? markers, as Jet does.
Namespace Global.System.Data.OleDb

    Public Class OleDbCommand
        Implements IDisposable
        Public Property CommandText As String = ""
        Public Property CommandType As System.Data.CommandType = System.Data.CommandType.Text
        Public Property Connection As OleDbConnection
        Public ReadOnly Property Parameters As New OleDbParameterCollection

        Public Sub New()
        End Sub
        Public Sub New(cmdText As String, connection As OleDbConnection)
            CommandText = cmdText
            Me.Connection = connection
        End Sub

        ' The whole result is read at once, so a reader left open holds no lock on the file.
        Public Function ExecuteReader() As OleDbDataReader
            Dim dt As New DataTable
            Dim n As Integer = JetSql.Esegui(Me, dt, False)
            Return New OleDbDataReader(dt, n)
        End Function

        Public Function ExecuteNonQuery() As Integer
            Return JetSql.Esegui(Me, New DataTable, False)
        End Function

        Public Function ExecuteScalar() As Object
            Dim dt As New DataTable
            JetSql.Esegui(Me, dt, False)
            If dt.Rows.Count = 0 OrElse dt.Columns.Count = 0 Then Return Nothing
            Return dt.Rows(0)(0)
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class OleDbParameter
        Public Property ParameterName As String
        Public Property Value As Object
        Public Property OleDbType As OleDbType = OleDbType.VarWChar

        Public Sub New(name As String, value As Object)
            ParameterName = name
            Me.Value = value
        End Sub
        Public Sub New(name As String, dataType As OleDbType)
            ParameterName = name
            OleDbType = dataType
        End Sub
    End Class

    Public Class OleDbParameterCollection
        Inherits List(Of OleDbParameter)
        Public Shadows Function Add(value As OleDbParameter) As OleDbParameter
            MyBase.Add(value)
            Return value
        End Function
        Public Shadows Function Add(name As String, dataType As OleDbType) As OleDbParameter
            Return Add(New OleDbParameter(name, dataType))
        End Function
        Public Function AddWithValue(name As String, value As Object) As OleDbParameter
            Return Add(New OleDbParameter(name, value))
        End Function
    End Class

    ' The rows already read (a DataTableReader over them), with the count of rows a non-query changed.
    Public Class OleDbDataReader
        Inherits Common.DbDataReader
        Private ReadOnly _r As DataTableReader, _affette As Integer
        Friend Sub New(dt As DataTable, affette As Integer)
            _r = dt.CreateDataReader()
            _affette = affette
        End Sub
        Public Overrides ReadOnly Property RecordsAffected As Integer
            Get
                Return _affette
            End Get
        End Property
        Public Overrides ReadOnly Property Depth As Integer
            Get
                Return 0
            End Get
        End Property
        Public Overrides ReadOnly Property FieldCount As Integer
            Get
                Return _r.FieldCount
            End Get
        End Property
        Public Overrides ReadOnly Property HasRows As Boolean
            Get
                Return _r.HasRows
            End Get
        End Property
        Public Overrides ReadOnly Property IsClosed As Boolean
            Get
                Return _r.IsClosed
            End Get
        End Property
        Default Public Overrides ReadOnly Property Item(ordinal As Integer) As Object
            Get
                Return _r(ordinal)
            End Get
        End Property
        Default Public Overrides ReadOnly Property Item(name As String) As Object
            Get
                Return _r(name)
            End Get
        End Property
        Public Overrides Function Read() As Boolean
            Return _r.Read()
        End Function
        Public Overrides Function NextResult() As Boolean
            Return False
        End Function
        Public Overrides Sub Close()
            _r.Close()
        End Sub
        Public Overrides Function GetSchemaTable() As DataTable
            Return _r.GetSchemaTable()
        End Function
        Public Overrides Function GetEnumerator() As IEnumerator
            Return _r.GetEnumerator()
        End Function
        Public Overrides Function GetName(i As Integer) As String
            Return _r.GetName(i)
        End Function
        Public Overrides Function GetOrdinal(name As String) As Integer
            Return _r.GetOrdinal(name)
        End Function
        Public Overrides Function GetDataTypeName(i As Integer) As String
            Return _r.GetDataTypeName(i)
        End Function
        Public Overrides Function GetFieldType(i As Integer) As Type
            Return _r.GetFieldType(i)
        End Function
        Public Overrides Function GetValue(i As Integer) As Object
            Return _r.GetValue(i)
        End Function
        Public Overrides Function GetValues(values As Object()) As Integer
            Return _r.GetValues(values)
        End Function
        Public Overrides Function IsDBNull(i As Integer) As Boolean
            Return _r.IsDBNull(i)
        End Function
        Public Overrides Function GetBoolean(i As Integer) As Boolean
            Return _r.GetBoolean(i)
        End Function
        Public Overrides Function GetByte(i As Integer) As Byte
            Return _r.GetByte(i)
        End Function
        Public Overrides Function GetBytes(i As Integer, o As Long, b As Byte(), bo As Integer, n As Integer) As Long
            Return _r.GetBytes(i, o, b, bo, n)
        End Function
        Public Overrides Function GetChar(i As Integer) As Char
            Return _r.GetChar(i)
        End Function
        Public Overrides Function GetChars(i As Integer, o As Long, b As Char(), bo As Integer, n As Integer) As Long
            Return _r.GetChars(i, o, b, bo, n)
        End Function
        Public Overrides Function GetDateTime(i As Integer) As DateTime
            Return _r.GetDateTime(i)
        End Function
        Public Overrides Function GetDecimal(i As Integer) As Decimal
            Return _r.GetDecimal(i)
        End Function
        Public Overrides Function GetDouble(i As Integer) As Double
            Return _r.GetDouble(i)
        End Function
        Public Overrides Function GetFloat(i As Integer) As Single
            Return _r.GetFloat(i)
        End Function
        Public Overrides Function GetGuid(i As Integer) As Guid
            Return _r.GetGuid(i)
        End Function
        Public Overrides Function GetInt16(i As Integer) As Short
            Return _r.GetInt16(i)
        End Function
        Public Overrides Function GetInt32(i As Integer) As Integer
            Return _r.GetInt32(i)
        End Function
        Public Overrides Function GetInt64(i As Integer) As Long
            Return _r.GetInt64(i)
        End Function
        Public Overrides Function GetString(i As Integer) As String
            Return _r.GetString(i)
        End Function
    End Class

    Public Class OleDbDataAdapter
        Implements IDisposable
        Public Property SelectCommand As OleDbCommand
        Public Property MissingSchemaAction As System.Data.MissingSchemaAction = System.Data.MissingSchemaAction.Add

        Public Sub New(selectCommand As OleDbCommand)
            Me.SelectCommand = selectCommand
        End Sub

        ' Typed columns by declared type; AddWithKey also sets the primary key of the base table.
        Public Function Fill(dataTable As DataTable) As Integer
            Dim prima As Integer = dataTable.Rows.Count
            JetSql.Esegui(SelectCommand, dataTable, MissingSchemaAction = System.Data.MissingSchemaAction.AddWithKey)
            Return dataTable.Rows.Count - prima
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

End Namespace
