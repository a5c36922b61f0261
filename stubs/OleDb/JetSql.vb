' Stand-in for the Jet OLE DB provider: turns the Jet SQL forms this program sends (only those) into SQLite's,
' runs them through Mono.Data.Sqlite and types the result columns by their declared type, as Jet does.
Imports System.Globalization
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb

    Friend NotInheritable Class JetSql
        ' (A class, not a Module, so nothing here is promoted into the namespace.) A CREATE TABLE [x] with no columns gets this column; it is hidden and dropped at the first ADD.
        Friend Const Segnaposto As String = "zz_jet_vuota"
        Private Shared _registrate As Boolean

        Friend Shared Function Messaggio(ex As Exception) As String
            ' Only the provider's prefix is removed, so the remaining wording is SQLite's, not the
            ' error text Jet would give.
            Return ex.Message.Replace("SQLite error", "").Trim()
        End Function

        ' Declared SQL type -> .NET type (Nothing when the column is an expression).
        Friend Shared Function TipoDichiarato(d As String) As Type
            d = If(d, "").ToUpperInvariant()
            If d = "" Then Return Nothing
            If d.Contains("CHAR") OrElse d.Contains("TEXT") OrElse d.Contains("MEMO") Then Return GetType(String)
            ' Currency comes back as Double here, where the Jet provider gives Decimal.
            If d.Contains("DOUBLE") OrElse d.Contains("FLOA") OrElse d.Contains("REAL") OrElse d.Contains("CURRENCY") Then Return GetType(Double)
            If d.Contains("SINGLE") Then Return GetType(Single)
            If d.Contains("INT") OrElse d.Contains("COUNTER") OrElse d = "LONG" Then Return GetType(Integer)
            If d.Contains("DATE") OrElse d.Contains("TIME") Then Return GetType(DateTime)
            If d.Contains("BIT") OrElse d.Contains("BOOL") OrElse d = "YESNO" Then Return GetType(Boolean)
            If d.Contains("OLE") OrElse d.Contains("BINARY") OrElse d.Contains("BLOB") OrElse d.Contains("IMAGE") Then Return GetType(Byte())
            Return GetType(String)
        End Function

        Friend Shared Function CodiceJet(t As Type) As Integer
            If t Is GetType(Integer) Then Return 3
            If t Is GetType(Double) Then Return 5
            If t Is GetType(Single) Then Return 4
            If t Is GetType(DateTime) Then Return 7
            If t Is GetType(Boolean) Then Return 11
            If t Is GetType(Byte()) Then Return 128
            Return 130
        End Function

        Private Shared Function Converti(v As Object, t As Type) As Object
            If v Is Nothing OrElse IsDBNull(v) OrElse v.GetType() Is t Then Return If(v, DBNull.Value)
            Try
                If t Is GetType(DateTime) Then Return DateTime.Parse(v.ToString(), CultureInfo.InvariantCulture)
                If t Is GetType(String) AndAlso TypeOf v Is Byte() Then Return Text.Encoding.UTF8.GetString(CType(v, Byte()))
                If t Is GetType(Byte()) AndAlso TypeOf v Is String Then Return Text.Encoding.UTF8.GetBytes(CStr(v))
                Return Convert.ChangeType(v, t, CultureInfo.InvariantCulture)
            Catch ex As Exception
                Return DBNull.Value
            End Try
        End Function

        Private Shared Function Parametro(v As Object) As Object
            If v Is Nothing Then Return DBNull.Value
            If TypeOf v Is DateTime Then Return CDate(v).ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture)
            If TypeOf v Is Boolean OrElse TypeOf v Is [Enum] Then Return CInt(v)
            Return v
        End Function

        ' Runs the command; fills dt (columns added when missing) and returns the rows changed (-1 after a SELECT).
        Friend Shared Function Esegui(cmd As OleDbCommand, dt As DataTable, chiave As Boolean) As Integer
            If cmd.Connection Is Nothing OrElse cmd.Connection.Interno Is Nothing Then Throw New InvalidOperationException("ExecuteReader requires an open and available Connection.")
            Dim cn As SqliteConnection = cmd.Connection.Interno
            Dim tabAlter As String = Nothing
            Dim affette As Integer
            Dim nomi As New List(Of String), tipi As New List(Of Type), righe As New List(Of Object()), chiavi As New List(Of String), basi As New HashSet(Of String)
            Try
                Using sc As New SqliteCommand(Traduci(cmd.CommandText, tabAlter), cn)
                    For i As Integer = 0 To cmd.Parameters.Count - 1
                        sc.Parameters.AddWithValue("@p" & i, Parametro(cmd.Parameters(i).Value))
                    Next
                    Using r As SqliteDataReader = sc.ExecuteReader()
                        For i As Integer = 0 To r.FieldCount - 1
                            nomi.Add(r.GetName(i))
                            tipi.Add(TipoDichiarato(r.GetDataTypeName(i)))
                        Next
                        If chiave AndAlso r.FieldCount > 0 Then
                            For Each s As DataRow In r.GetSchemaTable().Rows
                                If s("IsKey") IsNot DBNull.Value AndAlso CBool(s("IsKey")) Then chiavi.Add(s("ColumnName").ToString())
                                If s("BaseTableName") IsNot DBNull.Value AndAlso s("BaseTableName").ToString() <> "" Then basi.Add(s("BaseTableName").ToString())
                            Next
                        End If
                        While r.Read()
                            Dim riga(r.FieldCount - 1) As Object
                            For i As Integer = 0 To r.FieldCount - 1
                                Try
                                    riga(i) = r.GetValue(i)
                                Catch ex As FormatException
                                    riga(i) = DBNull.Value
                                End Try
                            Next
                            righe.Add(riga)
                        End While
                        affette = If(r.FieldCount > 0, -1, r.RecordsAffected)
                    End Using
                End Using
                If tabAlter IsNot Nothing Then TogliSegnaposto(cn, tabAlter)
            Catch ex As SqliteException
                Throw New OleDbException(Messaggio(ex))
            End Try
            ' Columns of expressions take the type of their values (Count -> Int32, as Jet).
            For i As Integer = 0 To nomi.Count - 1
                If tipi(i) IsNot Nothing Then Continue For
                ' A column whose values are all null stays String.
                tipi(i) = GetType(String)
                For Each riga As Object() In righe
                    If IsDBNull(riga(i)) Then Continue For
                    tipi(i) = If(TypeOf riga(i) Is Long, GetType(Integer), riga(i).GetType())
                    Exit For
                Next
            Next
            Dim colonne(nomi.Count - 1) As DataColumn
            For i As Integer = 0 To nomi.Count - 1
                If String.Equals(nomi(i), Segnaposto, StringComparison.OrdinalIgnoreCase) Then Continue For
                Dim nome As String = nomi(i), k As Integer = 0
                While Array.Exists(colonne, Function(c) c IsNot Nothing AndAlso String.Equals(c.ColumnName, nome, StringComparison.OrdinalIgnoreCase))
                    k += 1
                    nome = nomi(i) & k
                End While
                colonne(i) = If(dt.Columns.Contains(nome), dt.Columns(nome), dt.Columns.Add(nome, tipi(i)))
            Next
            dt.BeginLoadData()
            For Each riga As Object() In righe
                Dim nr As DataRow = dt.NewRow()
                For i As Integer = 0 To nomi.Count - 1
                    If colonne(i) IsNot Nothing Then nr(colonne(i)) = Converti(riga(i), colonne(i).DataType)
                Next
                dt.Rows.Add(nr)
            Next
            dt.EndLoadData()
            dt.AcceptChanges()
            ' With the key information the table takes the name of its one base table, as the OleDb adapter names it.
            If basi.Count = 1 AndAlso dt.TableName = "" Then dt.TableName = basi.First()
            If chiavi.Count > 0 AndAlso dt.PrimaryKey.Length = 0 Then
                Try
                    dt.PrimaryKey = chiavi.Select(Function(n) dt.Columns(n)).ToArray()
                Catch ex As Exception
                End Try
            End If
            Return affette
        End Function

        Private Shared Sub TogliSegnaposto(cn As SqliteConnection, tabella As String)
            Using c As New SqliteCommand("SELECT COUNT(*) FROM pragma_table_info(@t) WHERE name=@n", cn)
                c.Parameters.AddWithValue("@t", tabella)
                c.Parameters.AddWithValue("@n", Segnaposto)
                If Convert.ToInt32(c.ExecuteScalar()) = 0 Then Return
            End Using
            Using c As New SqliteCommand("ALTER TABLE """ & tabella.Replace("""", """""") & """ DROP COLUMN " & Segnaposto, cn)
                c.ExecuteNonQuery()
            End Using
        End Sub

        Private Shared Function Parole(sql As String) As List(Of String)
            Dim t As New List(Of String)
            Dim i As Integer = 0
            While i < sql.Length
                Dim c As Char = sql(i)
                Dim j As Integer = i + 1
                If c = "'"c OrElse c = """"c Then
                    While j < sql.Length
                        If sql(j) = c Then
                            If j + 1 < sql.Length AndAlso sql(j + 1) = c Then
                                j += 1
                            Else
                                Exit While
                            End If
                        End If
                        j += 1
                    End While
                    j = Math.Min(j + 1, sql.Length)
                ElseIf c = "["c OrElse c = "#"c Then
                    j = sql.IndexOf(If(c = "["c, "]"c, "#"c), i + 1) + 1
                    If j = 0 Then j = sql.Length
                ElseIf Char.IsWhiteSpace(c) Then
                    While j < sql.Length AndAlso Char.IsWhiteSpace(sql(j))
                        j += 1
                    End While
                ElseIf Char.IsLetterOrDigit(c) OrElse c = "_"c OrElse c = "@"c OrElse c = "."c Then
                    While j < sql.Length AndAlso (Char.IsLetterOrDigit(sql(j)) OrElse sql(j) = "_"c OrElse sql(j) = "."c OrElse sql(j) = "$"c)
                        j += 1
                    End While
                End If
                t.Add(sql.Substring(i, j - i))
                i = j
            End While
            Return t
        End Function

        ' Index of the next (passo 1) or previous (passo -1) token that is not blank; -1 when none.
        Private Shared Function Vicino(t As List(Of String), k As Integer, passo As Integer) As Integer
            k += passo
            While k >= 0 AndAlso k < t.Count
                If t(k).Trim() <> "" Then Return k
                k += passo
            End While
            Return -1
        End Function

        Private Shared Function U(t As List(Of String), k As Integer) As String
            Return If(k < 0, "", t(k).ToUpperInvariant())
        End Function

        Friend Shared Function Traduci(sql As String, ByRef tabAlter As String) As String
            Dim t As List(Of String) = Parole(sql.Trim().TrimEnd(";"c))
            Dim nPar As Integer = 0
            Dim limite As String = Nothing
            Dim primo As Integer = Vicino(t, -1, 1)
            For k As Integer = 0 To t.Count - 1
                Dim s As String = t(k)
                If s = "" Then Continue For
                Dim p As Integer = Vicino(t, k, -1), n As Integer = Vicino(t, k, 1)
                Dim up As String = s.ToUpperInvariant()
                If s.StartsWith("[") Then
                    t(k) = """" & s.Trim("["c, "]"c).Replace("""", """""") & """"
                ElseIf s.StartsWith("#") AndAlso s.Length > 2 Then
                    Dim d As DateTime
                    Dim testo As String = s.Trim("#"c)
                    If DateTime.TryParse(testo, CultureInfo.InvariantCulture, DateTimeStyles.None, d) Then testo = d.ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture)
                    t(k) = "'" & testo & "'"
                ElseIf s.StartsWith("@") OrElse s = "?" Then
                    t(k) = "@p" & nPar
                    nPar += 1
                ElseIf s = "+" AndAlso ((p >= 0 AndAlso t(p).StartsWith("'")) OrElse (n >= 0 AndAlso t(n).StartsWith("'"))) Then
                    t(k) = "||"
                ElseIf s.StartsWith("'") AndAlso s.Contains("[") AndAlso U(t, p) = "LIKE" Then
                    t(k) = ModelloLike(s)
                ElseIf up = "TOP" AndAlso (U(t, p) = "SELECT" OrElse U(t, p) = "DISTINCT") AndAlso n >= 0 AndAlso IsNumeric(t(n)) Then
                    limite = t(n)
                    t(k) = ""
                    t(n) = ""
                ElseIf (up = "DATEVALUE" OrElse up = "YEAR" OrElse up = "ISNULL") AndAlso n >= 0 AndAlso t(n) = "(" Then
                    t(k) = "jet_" & up.ToLowerInvariant()
                ElseIf s = "*" AndAlso U(t, p) = "DELETE" AndAlso p = primo Then
                    t(k) = ""
                End If
            Next
            Dim secondo As Integer = Vicino(t, primo, 1)
            If U(t, primo) = "CREATE" AndAlso U(t, secondo) = "TABLE" Then
                Dim aperta As Integer = t.IndexOf("(")
                If aperta < 0 Then
                    t.Add(" (" & Segnaposto & " INTEGER)")
                Else
                    ' Each column definition starts after "(" or "," at the first level; its type follows its name.
                    Dim livello As Integer = 0
                    Dim tipiColonne As New List(Of Integer)
                    For k As Integer = aperta To t.Count - 1
                        If t(k) = "(" Then livello += 1
                        If t(k) = ")" Then livello -= 1
                        If (k = aperta OrElse (t(k) = "," AndAlso livello = 1)) Then
                            Dim nome As Integer = Vicino(t, k, 1)
                            If nome >= 0 AndAlso Not {"PRIMARY", "CONSTRAINT", "UNIQUE", "FOREIGN", "CHECK"}.Contains(U(t, nome)) Then tipiColonne.Add(Vicino(t, nome, 1))
                        End If
                    Next
                    For Each k As Integer In tipiColonne
                        TipoTesto(t, k)
                    Next
                End If
            ElseIf U(t, primo) = "ALTER" AndAlso U(t, secondo) = "TABLE" Then
                Dim tab As Integer = Vicino(t, secondo, 1)
                Dim azione As Integer = Vicino(t, tab, 1)
                If U(t, azione) = "ADD" Then
                    tabAlter = t(tab).Trim(""""c)
                    Dim nome As Integer = Vicino(t, azione, 1)
                    If U(t, nome) = "COLUMN" Then nome = Vicino(t, nome, 1)
                    TipoTesto(t, Vicino(t, nome, 1))
                End If
            End If
            If limite IsNot Nothing Then t.Add(" LIMIT " & limite)
            Return String.Concat(t)
        End Function

        ' Text columns compare without case, as in Jet; MEMO is stored as TEXT (SQLite would read it as numeric).
        Private Shared Sub TipoTesto(t As List(Of String), k As Integer)
            Dim tipo As String = U(t, k)
            If tipo = "MEMO" OrElse tipo = "LONGTEXT" Then t(k) = "TEXT"
            ' SQLite numbers the rows only when the column is also declared PRIMARY KEY, so a
            ' COUNTER column without it is a plain integer here, unlike Jet's autonumber.
            If tipo = "COUNTER" Then t(k) = "INTEGER" ' Jet's autonumber: INTEGER PRIMARY KEY numbers the rows in SQLite
            If Not {"TEXT", "MEMO", "LONGTEXT", "VARCHAR", "CHAR", "NVARCHAR", "NCHAR"}.Contains(tipo) Then Return
            If Vicino(t, k, 1) >= 0 AndAlso t(Vicino(t, k, 1)) = "(" Then k = t.IndexOf(")", k)
            ' SQLite's NOCASE folds only ASCII letters, so accented letters still compare with
            ' case, unlike Jet.
            t(k) &= " COLLATE NOCASE"
        End Sub

        ' 'so[_]%' -> 'so\_%' ESCAPE '\' (a bracketed character is taken literally).
        Private Shared Function ModelloLike(s As String) As String
            Dim b As New Text.StringBuilder
            Dim i As Integer = 0
            While i < s.Length
                If s(i) = "\"c Then
                    b.Append("\\")
                ElseIf s(i) = "["c AndAlso i + 2 < s.Length AndAlso s(i + 2) = "]"c Then
                    b.Append("\"c).Append(s(i + 1))
                    i += 2
                Else
                    b.Append(s(i))
                End If
                i += 1
            End While
            Return b.ToString() & " ESCAPE '\'"
        End Function

        Friend Shared Sub RegistraFunzioni()
            If _registrate Then Return
            SqliteFunction.RegisterFunction(GetType(JetDateValue))
            SqliteFunction.RegisterFunction(GetType(JetYear))
            SqliteFunction.RegisterFunction(GetType(JetIsNull))
            _registrate = True
        End Sub

        Friend Shared Function Data(v As Object) As Object
            Dim d As DateTime
            If v Is Nothing OrElse IsDBNull(v) OrElse Not DateTime.TryParse(v.ToString(), CultureInfo.InvariantCulture, DateTimeStyles.None, d) Then Return Nothing
            Return d
        End Function
    End Class

    ' Jet functions the code uses, as SQLite functions: Datevalue(x) (midnight of x), Year(x), isnull(x).
    <SqliteFunction(Name:="jet_datevalue", Arguments:=1, FuncType:=FunctionType.Scalar)>
    Friend Class JetDateValue
        Inherits SqliteFunction
        Public Overrides Function Invoke(args() As Object) As Object
            Dim d As Object = JetSql.Data(args(0))
            ' Returns text, and a Datevalue column has no declared type, so it reaches the
            ' DataTable as String rather than as a date as in Jet.
            Return If(d Is Nothing, DBNull.Value, CDate(d).ToString("yyyy-MM-dd 00:00:00", CultureInfo.InvariantCulture))
        End Function
    End Class

    <SqliteFunction(Name:="jet_year", Arguments:=1, FuncType:=FunctionType.Scalar)>
    Friend Class JetYear
        Inherits SqliteFunction
        Public Overrides Function Invoke(args() As Object) As Object
            Dim d As Object = JetSql.Data(args(0))
            Return If(d Is Nothing, DBNull.Value, CObj(CDate(d).Year))
        End Function
    End Class

    <SqliteFunction(Name:="jet_isnull", Arguments:=1, FuncType:=FunctionType.Scalar)>
    Friend Class JetIsNull
        Inherits SqliteFunction
        Public Overrides Function Invoke(args() As Object) As Object
            ' True is given as 1 here, where Jet gives -1 for True.
            Return If(args(0) Is Nothing OrElse IsDBNull(args(0)), 1, 0)
        End Function
    End Class

End Namespace
