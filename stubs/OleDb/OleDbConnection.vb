' Stand-in for the Jet OLE DB provider (System.Data.OleDb): only what this program calls. The Data Source
' of the connection string is an SQLite file opened through Mono.Data.Sqlite; JetSql.vb turns the SQL.
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb

    Public Class OleDbConnection
        Implements IDisposable
        Friend Interno As SqliteConnection
        Public Property ConnectionString As String = ""

        Private Function Voce(chiave As String) As String
            For Each parte As String In ConnectionString.Split(";"c)
                Dim i As Integer = parte.IndexOf("="c)
                If i > 0 AndAlso String.Equals(parte.Substring(0, i).Trim(), chiave, StringComparison.OrdinalIgnoreCase) Then Return parte.Substring(i + 1).Trim().Trim(""""c, "'"c)
            Next
            Return ""
        End Function

        Public ReadOnly Property Provider As String
            Get
                Return Voce("Provider")
            End Get
        End Property
        Public ReadOnly Property State As ConnectionState
            Get
                Return If(Interno Is Nothing, ConnectionState.Closed, ConnectionState.Open)
            End Get
        End Property

        Public Sub Open()
            If Interno IsNot Nothing Then Throw New InvalidOperationException("The connection is already open.")
            Dim p As String = Provider.ToUpperInvariant()
            If p = "" Then Throw New ArgumentException("An OLE DB Provider was not specified in the ConnectionString.")
            ' Only the Jet/ACE engine lives here: any other provider (SQLOLEDB...) is a refused connection.
            If Not (p.StartsWith("MICROSOFT.JET.OLEDB") OrElse p.StartsWith("MICROSOFT.ACE.OLEDB")) Then
                Throw New OleDbException("[DBNETLIB][ConnectionOpen (Connect()).]SQL Server does not exist or access denied.")
            End If
            Dim f As String = Voce("Data Source")
            If IO.Path.DirectorySeparatorChar = "/"c Then f = f.Replace("\"c, "/"c)
            If f = "" OrElse Not IO.File.Exists(f) Then Throw New OleDbException("Could not find file '" & Voce("Data Source") & "'.")
            JetSql.RegistraFunzioni()
            Dim c As New SqliteConnection("Data Source=" & f)
            Try
                c.Open()
            Catch ex As SqliteException
                Throw New OleDbException(JetSql.Messaggio(ex))
            End Try
            Interno = c
        End Sub

        Public Sub Close()
            If Interno IsNot Nothing Then Interno.Dispose()
            Interno = Nothing
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Close()
        End Sub

        Public Function CreateCommand() As OleDbCommand
            Return New OleDbCommand("", Me)
        End Function

        ' Tables: TABLE_NAME/TABLE_TYPE; Columns: TABLE_NAME/COLUMN_NAME/DATA_TYPE (Jet codes). Restrictions
        ' are {catalog, schema, table, type-or-column}.
        Public Function GetOleDbSchemaTable(schema As Guid, restrictions As Object()) As DataTable
            If Interno Is Nothing Then Throw New InvalidOperationException("The connection is closed.")
            Dim r(3) As String
            If restrictions IsNot Nothing Then
                For i As Integer = 0 To Math.Min(3, restrictions.Length - 1)
                    If restrictions(i) IsNot Nothing AndAlso Not IsDBNull(restrictions(i)) Then r(i) = restrictions(i).ToString()
                Next
            End If
            Dim tabelle As New List(Of String)
            Using c As New SqliteCommand("SELECT name FROM sqlite_master WHERE type='table' AND name NOT LIKE 'sqlite\_%' ESCAPE '\' ORDER BY name", Interno)
                Using rd As SqliteDataReader = c.ExecuteReader()
                    While rd.Read()
                        If r(2) Is Nothing OrElse String.Equals(rd.GetString(0), r(2), StringComparison.OrdinalIgnoreCase) Then tabelle.Add(rd.GetString(0))
                    End While
                End Using
            End Using
            Dim dt As New DataTable(If(schema = OleDbSchemaGuid.Columns, "Columns", "Tables"))
            For Each n As String In {"TABLE_CATALOG", "TABLE_SCHEMA", "TABLE_NAME"}
                dt.Columns.Add(n, GetType(String))
            Next
            If schema = OleDbSchemaGuid.Tables Then
                dt.Columns.Add("TABLE_TYPE", GetType(String))
                If r(3) Is Nothing OrElse r(3).ToUpperInvariant() = "TABLE" Then
                    For Each t As String In tabelle
                        dt.Rows.Add(Nothing, Nothing, t, "TABLE")
                    Next
                End If
            ElseIf schema = OleDbSchemaGuid.Columns Then
                dt.Columns.Add("COLUMN_NAME", GetType(String))
                dt.Columns.Add("ORDINAL_POSITION", GetType(Long))
                dt.Columns.Add("IS_NULLABLE", GetType(Boolean))
                dt.Columns.Add("DATA_TYPE", GetType(Integer))
                For Each t As String In tabelle
                    Using c As New SqliteCommand("SELECT name, type, ""notnull"" FROM pragma_table_info(@t)", Interno)
                        c.Parameters.AddWithValue("@t", t)
                        Using rd As SqliteDataReader = c.ExecuteReader()
                            Dim pos As Long = 0
                            While rd.Read()
                                Dim nome As String = rd.GetString(0)
                                If nome = JetSql.Segnaposto OrElse (r(3) IsNot Nothing AndAlso Not String.Equals(nome, r(3), StringComparison.OrdinalIgnoreCase)) Then Continue While
                                pos += 1
                                dt.Rows.Add(Nothing, Nothing, t, nome, pos, rd.GetInt64(2) = 0, JetSql.CodiceJet(JetSql.TipoDichiarato(rd.GetString(1))))
                            End While
                        End Using
                    End Using
                Next
            Else
                Throw New ArgumentException("Schema not supported by the Jet stand-in.")
            End If
            Return dt
        End Function
    End Class

    Public NotInheritable Class OleDbSchemaGuid
        Public Shared ReadOnly Tables As New Guid("c8b52229-5cf3-11ce-ade5-00aa0044773d")
        Public Shared ReadOnly Columns As New Guid("c8b52214-5cf3-11ce-ade5-00aa0044773d")
    End Class

    Public Enum OleDbType
        Empty = 0
        [Integer] = 3
        [Single] = 4
        [Double] = 5
        [Date] = 7
        [Boolean] = 11
        Binary = 128
        WChar = 130
        VarWChar = 202
        LongVarWChar = 203
        LongVarBinary = 205
    End Enum

    Public Class OleDbException
        Inherits Common.DbException
        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
    End Class

End Namespace
