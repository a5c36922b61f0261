' Exposes database, text, date, file-dialog and console helpers to MoonSharp Lua scripts; Utility,
' Output, DataField and DataRow carry MoonSharpUserData so scripts can call them. DataBase members
' wrap Sistema queries and DB routines, and each write that reaches SQL is followed by
' DB.SalvainSyncBOX with the affected table and key. Dates cross into Lua as seconds counted from
' 1970-01-01 00:00, and the date helpers, DataField and DataRow all convert with that same epoch
' and apply no time-zone shift. Errors from getsql, setsql and DataRow.getvalue are echoed to the
' console memo held by LUA.GestoreOutput, and getsql and setsql also write them to the error log.
Imports System.ComponentModel
Imports DevExpress.XtraEditors
Imports MoonSharp.Interpreter
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

Partial Class CLUA
    Partial Class DataBase
        ''' <summary>
        ''' Classe per la gestione delle tabelle del database
        ''' </summary>

        Public Function newdatarow(ByVal tablename As String) As DataRow
            Dim newguid As String = Guid.NewGuid.ToString
            ' The filter on gguid 'X' is expected to match no row, so the query returns the
            ' table's column layout with no data, ready for a blank row to be added.
            Dim dt As System.Data.DataTable = Sistema.Tabella("SELECT * FROM " & tablename & " WHERE gguid='X'")
            ' NN and CC are extra columns that exist only on this in-memory row, not in the
            ' database table; the new row starts with NN True and CC 0.
            Dim column As New DataColumn
            column.ColumnName = "NN"
            column.DataType = Type.GetType("System.Boolean")
            dt.Columns.Add(column)

            column = New DataColumn
            column.ColumnName = "CC"
            column.DataType = Type.GetType("System.Int32")
            dt.Columns.Add(column)
            Dim dr As New DataRow
            ' The wrapper is filled with the blank row that DB.AggiungiRigaVuota adds to the
            ' schema-only table; the creator columns utc and tidc are set only when the table has
            ' them.
            dr.Riga = DB.AggiungiRigaVuota(Sistema, dt, Errore)
            If dr.Riga.Table.Columns.Contains("utc") Then dr.Riga("utc") = Sistema.NomeUtente
            If dr.Riga.Table.Columns.Contains("tidc") Then dr.Riga("tidc") = NT.NTID
            dr.Riga("NN") = True
            dr.Riga("CC") = 0
            ' The table name travels with the row wrapper so later DataRow code can refer to the
            ' source table, for example in its missing-column message.
            dr.tablename = tablename
            Return dr
        End Function

        ''' <summary>
        ''' Sets or clears the TACC flag inside the JSON param column of the so_tables row for the
        ''' given table, then writes the row back with the current tid and user. It does nothing
        ''' when no so_tables row matches or when param does not convert to a dictionary.
        ''' </summary>
        Public Sub accessorytable(ByVal tablename As String, value As Boolean)
            Dim dt_so_tables As System.Data.DataTable = Sistema.Tabella("SELECT * FROM so_tables WHERE tablename='" & NT.CONVAP(tablename) & "'")
            If dt_so_tables.Rows.Count > 0 Then
                Dim dr As System.Data.DataRow = dt_so_tables.Rows(0)
                Dim p As Dictionary(Of String, Object) = NT.ConvertiInDizionario(dr("param"))
                If Not IsNothing(p) Then
                    If p.ContainsKey("TACC") Then
                        ' The flag goes through NT.CONVBO both when it replaces an existing TACC
                        ' entry and when it adds a new one, so both paths store the same
                        ' representation.
                        p("TACC") = NT.CONVBO(value)
                    Else
                        p.Add("TACC", NT.CONVBO(value))
                    End If
                    Dim ns As String = JsonConvert.SerializeObject(p)

                    Dim sql As String = "UPDATE so_tables SET tid=" & NT.NTID & ","
                    sql &= "ut='" & NT.CONVAP(Sistema.NomeUtente) & "',"
                    sql &= "[param]='" & NT.CONVAP(ns) & "' WHERE gguid='" & dr("gguid") & "'"
                    Sistema.EseguiSQL(sql, Errore, "238", False)
                    ' Queues the changed so_tables row, keyed by its gguid, for synchronisation
                    ' after the UPDATE.
                    DB.SalvainSyncBOX(Sistema, "so_tables", dr("gguid"), 0)
                End If
            End If
        End Sub

        ''' <summary>
        ''' Create a table in the specified database
        ''' </summary>
        ''' <param name="tablename">table name</param>
        ''' <returns>true: success; false: error</returns>
        Public Function createtable(ByVal tablename As String) As Boolean
            ' Idempotent: an existing table counts as success and is not queued for sync again.
            If DB.EsisteTabella(tablename, Sistema) Then Return True
            If Not DB.CreaTabella(tablename, Sistema, Errore, False) Then Return False
            ' Only a newly created table is queued, keyed by the table name rather than by a
            ' gguid.
            DB.SalvainSyncBOX(Sistema, "so_tables", tablename, 0)
            Return True
        End Function

        ''' <summary>
        ''' Create a field in a table
        ''' </summary>
        ''' <param name="tablename">table name</param>
        ''' <param name="fieldname">field name</param>
        ''' <param name="fieldlabel">field label</param>
        ''' <param name="fieldtype">field tipe 1: txt,2: num, 3: decimal, 4:date time, 5 flag, 6: memo 7: html 11: ora</param>
        ''' <param name="widthtype">width type 1 small, 2 medium, 3 large</param>
        ''' <param name="panelname">pannel name</param>
        ''' <returns>true: success; false: error</returns>
        Public Function createfield(ByVal tablename As String, ByVal fieldname As String, ByVal fieldlabel As String, ByVal fieldtype As Integer, widthtype As Integer, panelname As String, editable As Integer, displayable As Integer) As Boolean
            ' Idempotent: an existing field returns True with its definition left untouched, even
            ' if the label, type or width passed now differ.
            If DB.EsisteCampo(tablename, fieldname, Sistema) Then Return True
            Dim campo As New CDati.CCampo
            campo.NomeCampo = fieldname
            campo.TipoCampo = fieldtype
            campo.NomeTabella = tablename
            campo.Visualizzabile = displayable
            campo.Editabile = editable
            campo.Pannello = panelname
            campo.EtichettaCampo = fieldlabel
            campo.EtichettaCampo2 = fieldlabel
            campo.VisualizzaColonna = False
            ' Any width outside 1 to 3 falls back to small; for example widthtype 5 is stored as
            ' 1.
            If widthtype <> 1 And widthtype <> 2 And widthtype <> 3 Then widthtype = 1
            campo.Larghezza = widthtype
            If Not DB.SalvaCampo(campo, Sistema, Errore, True, False, False) Then Return False
            ' The sync key joins table and field as "*" & table & "|" & field, so field total of
            ' table orders is queued as "*orders|total".
            DB.SalvainSyncBOX(NT.Sistema, "so_fields", "*" & campo.NomeTabella & "|" & campo.NomeCampo, 0)
            Return True
        End Function

        ''' <summary>
        ''' Returns True for DBNull and also when the check itself throws, so a script treats any
        ''' value that cannot be examined as null.
        ''' </summary>
        Public Function dbnull(ByVal value As Object) As Boolean
            Try
                If IsDBNull(value) Then Return True
                Return False
            Catch ex As Exception
                Return True
            End Try

        End Function

        ''' <summary>
        ''' Gives the name of the current Sistema, or an empty string when none is attached.
        ''' </summary>
        Public ReadOnly Property name As String
            Get
                If Not IsNothing(Sistema) Then
                    Return Sistema.NomeSistema
                Else
                    Return ""
                End If
            End Get
        End Property

        Public Function fieldexist(tablename As String, fieldname As String) As Boolean
            Return DB.EsisteCampo(tablename, fieldname, Sistema)
        End Function

        Public Function tableexist(tablename As String) As Boolean
            Return DB.EsisteTabella(tablename, Sistema)
        End Function

        ''' <summary>
        ''' Runs a SELECT. When Sistema.ErroreTabella is non-empty it prints the message with a "!!"
        ''' prefix to the console if one is attached, writes it to the error log and returns
        ''' Nothing, which a script sees as nil. Otherwise it returns the data wrapped in the
        ''' script-facing DataTable.
        ''' </summary>
        Public Function getsql(sql As String) As DataTable
            Dim dt As System.Data.DataTable = Sistema.Tabella(sql)
            If Sistema.ErroreTabella <> "" Then
                If Not IsNothing(LUA.GestoreOutput.Testo) Then
                    LUA.GestoreOutput.Testo.Text += vbCrLf & "!! " & Sistema.ErroreTabella
                End If
                MMain.ScriviErrorLog(Sistema.ErroreTabella)
                Return Nothing
            End If
            Return New DataTable With {.Tabella = dt}
        End Function

        ''' <summary>
        ''' Runs a statement that returns no rows. On failure the code and message are copied into
        ''' LUA.GestoreErrore so the script can read them, then echoed to the console and logged;
        ''' the Boolean result is returned either way.
        ''' </summary>
        Public Function setsql(sql As String) As Boolean
            Dim res As Boolean = Sistema.EseguiSQL(sql, Errore, "242", False)
            If res = False Then
                LUA.GestoreErrore.errorcode = Errore.CodiceErrore
                LUA.GestoreErrore.errormessage = Errore.MessaggioErrore
                If Not IsNothing(LUA.GestoreOutput.Testo) Then
                    LUA.GestoreOutput.Testo.Text += vbCrLf & "!! " & Errore.MessaggioErrore
                End If
                MMain.ScriviErrorLog(Errore.MessaggioErrore)

            End If
            Return res
        End Function

        ''' <summary>
        ''' Upsert of a named constant. The first non-deleted row (eli = 0) with the key is updated
        ''' in place; otherwise a new row is inserted and then filled. Both branches queue the
        ''' affected gguid for sync.
        ''' </summary>
        Public Sub setconst(key As String, value As String)


            Dim dt As System.Data.DataTable = Sistema.Tabella("SELECT gguid,constantvalue,constantkey FROM so_constant where eli = 0 and constantkey='" & NT.CONVAP(key) & "'")
            If dt.Rows.Count > 0 Then
                Dim sql As String = "UPDATE so_constant SET tid=" & NT.NTID & ","
                sql &= "ut='" & NT.CONVAP(Sistema.NomeUtente) & "',"
                sql &= "[constantvalue]='" & NT.CONVAP(value) & "' WHERE gguid='" & dt.Rows(0)("gguid") & "'"

                Sistema.EseguiSQL(sql, Errore, "241L", False)
                DB.SalvainSyncBOX(NT.Sistema, "so_constant", dt.Rows(0)("gguid"), 0)
                Return

            End If
            Dim newguid2 As String = Guid.NewGuid.ToString
            Dim sql2 As String

            sql2 = "INSERT INTO so_constant (gguid,utc,tidc) VALUES ('" & newguid2 & "','" & NT.CONVAP(Sistema.NomeUtente) & "'," & NT.NTID & ")"
            ' The INSERT sets only the gguid and creator columns; if it fails the method returns
            ' before the UPDATE and the sync, so no half-filled row is queued.
            If Not Sistema.EseguiSQL(sql2, Errore, "4L", False) Then Return
            ' The second statement fills every remaining column, with empty strings and zeros for
            ' the ones a constant does not use, and sets eli=0 so getconst and later setconst
            ' calls will find the row.
            sql2 = "UPDATE so_constant SET tid=" & NT.NTID & ","
            sql2 &= "eli=0,"
            sql2 &= "arc=0,"
            sql2 &= "ut='" & NT.CONVAP(Sistema.NomeUtente) & "',"
            sql2 &= "gguidp='',"
            sql2 &= "tap='',"
            sql2 &= "exp='',"
            sql2 &= "uta='',"
            sql2 &= "dsp='',"
            sql2 &= "dsc='',"
            sql2 &= "dsq1=0,"
            sql2 &= "dsq2=0,"
            sql2 &= "constantkey='" & NT.CONVAP(key) & "',"
            sql2 &= "constantvalue='" & NT.CONVAP(value) & "',"
            sql2 &= "constantdescription='' WHERE gguid='" & newguid2 & "'"
            Sistema.EseguiSQL(sql2, Errore, "6L", False)
            DB.SalvainSyncBOX(NT.Sistema, "so_constant", newguid2, 0)


        End Sub

        ''' <summary>
        ''' Returns the value of the first non-deleted constant with the key, or an empty string
        ''' when none exists, so a script cannot tell a missing key from an empty value.
        ''' </summary>
        Public Function getconst(key As String) As String
            Dim dt As System.Data.DataTable = Sistema.Tabella("SELECT constantvalue,constantkey FROM so_constant where eli = 0 and constantkey='" & NT.CONVAP(key) & "'")
            If dt.Rows.Count > 0 Then
                Return dt.Rows(0)("constantvalue")

            End If
            Return ""
        End Function


    End Class
    <MoonSharpUserData>
    Class Utility
        Public Function translatedb(key As String) As String
            Return NT.TRD(key)
        End Function
        Public Function escapehtml(value As String) As String
            Return System.Net.WebUtility.HtmlEncode(value)
        End Function
        Public Function serializeobject(json As Object) As String
            Try
                ' The script value is first turned into dictionaries by NT.SistemaDizionario so
                ' Json.NET can serialise it.
                Dim s As String = JsonConvert.SerializeObject(NT.SistemaDizionario(json))
                ' Parsing the text back as a JObject makes any result that is not a JSON object,
                ' such as an array or a bare value, throw and return an empty string.
                JsonConvert.DeserializeObject(Of JObject)(s)

                Return s
            Catch ex As Exception
                Return ""
            End Try

        End Function


        ''' <summary>
        ''' Overwrites or creates the file; any I/O error is swallowed, so the script receives no
        ''' sign of failure.
        ''' </summary>
        Public Sub savestringtofile(path As String, value As String)
            Try
                System.IO.File.WriteAllText(path, value)

            Catch

            End Try
        End Sub


        Public Function crlf() As String
            Return vbCrLf
        End Function

        Public Function urlencode(value As String) As String
            ' Uri.EscapeUriString escapes spaces and other characters not allowed in a URI but
            ' leaves reserved ones such as "&", "=", "/" and "?" unchanged.
            Return Uri.EscapeUriString(value)
        End Function

        ''' <summary>
        ''' Returns the distinct non-empty matches of the pattern. After each match, every copy of
        ''' that text is removed from the working string and matching restarts from the start.
        ''' Example: pattern "\d+" on "a12b12c3" finds "12", leaves "abc3", then finds "3", giving
        ''' {"12","3"}. Because removed text closes up, neighbouring characters can join and form
        ''' matches absent from the input.
        ''' </summary>
        Public Function regex(expression As String, value As String) As List(Of String)
            Dim lista As New List(Of String)
            If value = "" Then Return lista
            Dim vv As String = value
            Dim rx As Text.RegularExpressions.Regex = New Text.RegularExpressions.Regex(expression)
            Dim match As Text.RegularExpressions.Match = rx.Match(vv)
            While (match.Success)
                ' A zero-length match would remove nothing and loop forever, so it is skipped by
                ' moving on to the next match.
                If match.Length = 0 Then
                    match = match.NextMatch()
                    Continue While
                End If
                If Not lista.Contains(match.Value) Then
                    lista.Add(match.Value)
                End If
                vv = Replace(vv, match.Value, "")
                match = rx.Match(vv)
            End While
            Return lista
        End Function

        Public Function stringtrim(expressions As String) As String
            Return Trim(expressions)
        End Function

        Public Function stringreplace(expression As String, find As String, replacement As String) As String
            Return Replace(expression, find, replacement)
        End Function

        Public Function stringwithspace(value As String, lenght As Integer) As String
            Return NT.StringaConSpazi(value, lenght)
        End Function

        ''' <summary>
        ''' Gives a dot-decimal string: a string only has its commas changed to dots, for example
        ''' "3,5" becomes "3.5"; any other value goes through CDbl and NT.CONVI.
        ''' </summary>
        Public Function convi(value As Object) As String
            If TypeOf value Is String Then
                Return Replace(value, ",", ".")
            Else
                Return NT.CONVI(CDbl(value))
            End If
        End Function
        Public Function convap(value As String) As String
            ' Doubles single quotes so the text can sit inside a SQL literal, for example l'uno
            ' becomes l''uno; an empty string is returned as is.
            If DBNull.Value.Equals(value) Then Return ""
            If value = "" Then Return value
            Return Replace(value, "'", "''")

        End Function
        Public Function isnum(value As Object) As Boolean
            Return IsNumeric(value)
        End Function

        Public Function formatnum(number As Double, numberdecimal As Integer) As String
            ' Formats with the current culture, drops every "." and turns "," into ".". With a
            ' culture that groups with "." and uses "," for decimals, 1234.5 with 2 decimals goes
            ' "1.234,50" to "1234,50" to "1234.50". Other cultures give other output.
            Return Replace(Replace(FormatNumber(number, numberdecimal), ".", ""), ",", ".")
        End Function


        ''' <summary>
        ''' Timestamps are seconds from 1970-01-01 00:00; 86400 becomes 1970-01-02 00:00:00 before
        ''' the Format pattern is applied.
        ''' </summary>
        Public Function formatdate(timestamp As Double, formato As String) As String
            Dim js As Double = timestamp

            Dim date1970 = New Date(1970, 1, 1, 0, 0, 0, 0)
            Dim newdate = date1970.AddSeconds(js)
            Return Format(newdate, formato)
        End Function


        ''' <summary>
        ''' Returns whole seconds from 1970-01-01; for example 2020, 1, 1, 0, 0, 0 gives 18262 days
        ''' times 86400, which is 1577836800. Out-of-range parts make the Date constructor throw.
        ''' </summary>
        Public Function createdate(years As Object, months As Object, days As Object, hours As Object, minutes As Object, seconds As Object) As Double
            Dim newdate As New Date(CInt(years), CInt(months), CInt(days), CInt(hours), CInt(minutes), CInt(seconds))
            Return DateDiff(DateInterval.Second, New Date(1970, 1, 1), newdate)

        End Function

        ''' <summary>
        ''' Each dateadd helper turns the timestamp into a Date, adds the amount and converts back
        ''' to seconds, so calendar rules apply. For example, adding one month to January 31 lands
        ''' on the last day of February.
        ''' </summary>
        Public Function dateadddays(timestamp As Double, number As Double) As Double
            Dim js As Double = timestamp

            Dim date1970 = New Date(1970, 1, 1, 0, 0, 0, 0)
            Dim newdate = date1970.AddSeconds(js)
            newdate = newdate.AddDays(number)
            Return DateDiff(DateInterval.Second, New Date(1970, 1, 1), newdate)
        End Function
        ''' <summary>
        ''' Returns the count of whole minute boundaries that DateDiff sees between the two
        ''' timestamps; the sign is negative when enddate comes before startdate.
        ''' </summary>
        Public Function datediffminutes(startdate As Double, enddate As Double) As Single
            Dim date1970 = New Date(1970, 1, 1, 0, 0, 0, 0)
            Dim start = date1970.AddSeconds(startdate)
            date1970 = New Date(1970, 1, 1, 0, 0, 0, 0)
            Dim [end] = date1970.AddSeconds(enddate)
            Return DateDiff(DateInterval.Minute, start, [end])
        End Function
        Public Function dateaddmonths(timestamp As Double, number As Double) As Double
            Dim js As Double = timestamp

            Dim date1970 = New Date(1970, 1, 1, 0, 0, 0, 0)
            Dim newdate = date1970.AddSeconds(js)
            ' AddMonths and AddYears take whole numbers, so the fractional part of number is
            ' rounded by CInt before being applied.
            newdate = newdate.AddMonths(CInt(number))
            Return DateDiff(DateInterval.Second, New Date(1970, 1, 1), newdate)

        End Function


        Public Function dateaddyears(timestamp As Double, number As Double) As Double
            Dim js As Double = timestamp

            Dim date1970 = New Date(1970, 1, 1, 0, 0, 0, 0)
            Dim newdate = date1970.AddSeconds(js)
            newdate = newdate.AddYears(CInt(number))
            Return DateDiff(DateInterval.Second, New Date(1970, 1, 1), newdate)
        End Function

        Public Function dateaddhours(timestamp As Double, number As Double) As Double
            Dim js As Double = timestamp

            Dim date1970 = New Date(1970, 1, 1, 0, 0, 0, 0)
            Dim newdate = date1970.AddSeconds(js)
            newdate = newdate.AddHours(number)
            Return DateDiff(DateInterval.Second, New Date(1970, 1, 1), newdate)
        End Function

        Public Function dateaddminutes(timestamp As Double, number As Double) As Double
            Dim js As Double = timestamp

            Dim date1970 = New Date(1970, 1, 1, 0, 0, 0, 0)
            Dim newdate = date1970.AddSeconds(js)
            newdate = newdate.AddMinutes(number)
            Return DateDiff(DateInterval.Second, New Date(1970, 1, 1), newdate)
        End Function

        Public Function dateaddseconds(timestamp As Double, number As Double) As Double
            Dim js As Double = timestamp
            Dim date1970 = New Date(1970, 1, 1, 0, 0, 0, 0)
            Dim newdate = date1970.AddSeconds(js)
            newdate = newdate.AddSeconds(number)
            Return DateDiff(DateInterval.Second, New Date(1970, 1, 1), newdate)

        End Function

        Public Function datesecond(timestamp As Double) As Integer
            Dim js As Double = timestamp
            Dim date1970 = New Date(1970, 1, 1, 0, 0, 0, 0)
            Dim newdate = date1970.AddSeconds(js)
            Return newdate.Second
        End Function
        Public Function dateminute(timestamp As Double) As Integer
            Dim js As Double = timestamp
            Dim date1970 = New Date(1970, 1, 1, 0, 0, 0, 0)
            Dim newdate = date1970.AddSeconds(js)
            Return newdate.Minute
        End Function
        ''' <summary>
        ''' Uses the .NET DayOfWeek numbering, where 0 is Sunday and 6 is Saturday.
        ''' </summary>
        Public Function datedayofweek(timestamp As Double) As Integer
            Dim js As Double = timestamp
            Dim date1970 = New Date(1970, 1, 1, 0, 0, 0, 0)
            Dim newdate = date1970.AddSeconds(js)
            Return newdate.DayOfWeek
        End Function
        Public Function datehour(timestamp As Double) As Integer
            Dim js As Double = timestamp
            Dim date1970 = New Date(1970, 1, 1, 0, 0, 0, 0)
            Dim newdate = date1970.AddSeconds(js)
            Return newdate.Hour
        End Function
        Public Function dateday(timestamp As Double) As Integer
            Dim js As Double = timestamp
            Dim date1970 = New Date(1970, 1, 1, 0, 0, 0, 0)
            Dim newdate = date1970.AddSeconds(js)
            Return newdate.Day
        End Function

        Public Function datemonth(timestamp As Double) As Integer
            Dim js As Double = timestamp
            Dim date1970 = New Date(1970, 1, 1, 0, 0, 0, 0)
            Dim newdate = date1970.AddSeconds(js)
            Return newdate.Month
        End Function
        Public Function dateyear(timestamp As Double) As Integer
            Dim js As Double = timestamp
            Dim date1970 = New Date(1970, 1, 1, 0, 0, 0, 0)
            Dim newdate = date1970.AddSeconds(js)
            Return newdate.Year
        End Function

        ''' <summary>
        ''' The short date pattern of the current culture decides the text returned.
        ''' </summary>
        Public Function datetostring(timestamp As Double) As String
            Dim js As Double = timestamp
            Dim date1970 = New Date(1970, 1, 1, 0, 0, 0, 0)
            Dim newdate = date1970.AddSeconds(js)
            Return newdate.ToShortDateString
        End Function


        ''' <summary>
        ''' Only a super user gets a result; for anyone else both crypt and decrypt return an empty
        ''' string.
        ''' </summary>
        Public Function crypt(stringa As String) As String
            If Not NT.SuperU Then Return ""
            Return NT.CRIPTA(stringa, "")

        End Function


        Public Function decrypt(stringa As String) As String
            If Not NT.SuperU Then Return ""
            Return NT.DECRIPTA(stringa, "")
        End Function

        ''' <summary>
        ''' Local wall-clock time is counted from 1970-01-01 with no UTC conversion, which matches
        ''' how the other date helpers read timestamps.
        ''' </summary>
        Public Function getnow() As Double
            Dim adesso As Date = Now
            Dim addh As Boolean = adesso.IsDaylightSavingTime
            Return DateDiff(DateInterval.Second, New Date(1970, 1, 1), adesso)

        End Function

        ''' <summary>
        ''' Converts a tid value through NT.NumToTid. A date that falls in daylight saving time is
        ''' moved back one hour before it is counted as seconds from 1970-01-01.
        ''' </summary>
        Public Function tidtotimestamp(value As Double) As Double
            Dim data As Date = NT.NumToTid(value, False)
            If data.IsDaylightSavingTime Then
                data = DateAdd(DateInterval.Hour, -1, data)
            End If
            Return DateDiff(DateInterval.Second, New Date(1970, 1, 1), data)
        End Function

        Public Function tid() As Double
            Return NT.NTID
        End Function

        Public Function gguid() As String
            Return Guid.NewGuid.ToString
        End Function


        Public Function savefiledialog(ByVal title As String, ByVal filter As String, ByVal filename As String) As String
            Dim sfd As New SaveFileDialog
            sfd.Filter = filter
            sfd.Title = title
            sfd.CheckPathExists = True
            sfd.FileName = filename
            Dim ris As DialogResult = sfd.ShowDialog
            ' Cancelling the dialog or confirming without a name both give an empty string, so a
            ' script only needs to test for "".
            If sfd.FileName = "" Or ris <> DialogResult.OK Then
                Return ""
            Else
                Return sfd.FileName
            End If
        End Function

        ''' <summary>
        ''' Lists only the immediate subdirectories as full paths; a missing path raises the
        ''' Directory.GetDirectories exception to the script.
        ''' </summary>
        Public Function listdirectory(path As String) As List(Of String)
            Return System.IO.Directory.GetDirectories(path).ToList
        End Function

        ''' <summary>
        ''' Lists only files directly in the folder, as full paths.
        ''' </summary>
        Public Function listfiledirectory(path As String) As List(Of String)
            Return System.IO.Directory.GetFiles(path).ToList
        End Function

        Public Function openfolderdialog() As String
            Dim ofd As New FolderBrowserDialog
            If ofd.ShowDialog = DialogResult.OK Then
                Return ofd.SelectedPath
            End If
            Return ""
        End Function

        Public Function openfiledialog(ByVal title As String, ByVal filter As String, ByVal filename As String) As String
            Dim sfd As New OpenFileDialog
            sfd.Filter = filter
            sfd.Title = title
            sfd.CheckPathExists = True
            sfd.FileName = filename
            Dim ris As DialogResult = sfd.ShowDialog
            If sfd.FileName = "" Or ris <> DialogResult.OK Then
                Return ""
            Else
                Return sfd.FileName
            End If
        End Function


    End Class
    <MoonSharpUserData>
    Class Output
        ''' <summary>
        ''' The console memo is public, but setting it through Testo also keeps LUA.TestoConsole
        ''' pointing at the same control.
        ''' </summary>
        Public _Testo As MemoEdit = Nothing

        Public Property Testo As MemoEdit
            Get
                Return _Testo
            End Get
            Set(value As MemoEdit)
                _Testo = value
                LUA.TestoConsole = value
            End Set
        End Property

        ''' <summary>
        ''' Appends one line to the console and scrolls to the end; nil is written as "NIL". Nothing
        ''' happens while no memo is attached.
        ''' </summary>
        Public Sub print(stringa As Object)
            If Not IsNothing(_Testo) Then
                If IsNothing(stringa) Then stringa = "NIL"
                _Testo.Text += stringa.ToString & vbCrLf
                _Testo.SelectionStart = _Testo.Text.Length
                _Testo.ScrollToCaret()
            End If
        End Sub

        Public Sub clear()
            If Not IsNothing(_Testo) Then
                _Testo.Text = ""
            End If
        End Sub

    End Class
    <MoonSharpUserData>
    Class DataField
        ''' <summary>
        ''' Wraps a field control of a form; the value methods check Campo for Nothing but type,
        ''' name and focus use it directly.
        ''' </summary>
        Public Campo As CDati.CCampoControllo = Nothing
        Public Function type() As Integer
            Return Campo.TipoCampo
        End Function

        Public Function name() As String
            Return Campo.NomeCampo
        End Function

        Public Sub focus()
            If Not IsNothing(Campo.Controllo) Then
                Campo.Controllo.ImpostaFocus()
            End If
        End Sub

        ''' <summary>
        ''' Date fields are returned as seconds from 1970-01-01, or Nothing when empty; other field
        ''' types return the stored value unchanged.
        ''' </summary>
        Public Function getvalue() As Object
            If IsNothing(Campo) Then Return ""
            If Campo.TipoCampo = CDati.TipoCampo.Data Then
                If Not IsNothing(Campo.ValoreCampo) Then
                    Dim ss As Date = CType(Campo.ValoreCampo, Date)
                    Dim sdt As Boolean = ss.IsDaylightSavingTime
                    Return DateDiff(DateInterval.Second, New Date(1970, 1, 1), ss)
                Else
                    Return Nothing
                End If
            Else
                Return Campo.ValoreCampo
            End If

        End Function
        ''' <summary>
        ''' Set il valore del campo
        ''' </summary>
        Public Sub setvalue(value As Object)
            If IsNothing(Campo) Then Return
            Dim val As Object = value
            ' For a date field a string is passed through as it is, whether or not it parses as a
            ' date; any other value is read as seconds from 1970-01-01, so 0 becomes 1970-01-01
            ' 00:00.
            If Campo.TipoCampo = CDati.TipoCampo.Data Then
                If TypeOf value Is String Then
                    If IsDate(value) Then
                        val = value
                    End If
                Else
                    Dim js As Double = value
                    Dim date1970 = New Date(1970, 1, 1, 0, 0, 0, 0)
                    Dim newdate = date1970.AddSeconds(js)
                    val = newdate
                End If
            End If
            Campo.ValoreCampo = val
            ' The control, when there is one, receives the value exactly as the script passed it,
            ' while Campo.ValoreCampo gets the converted value.
            If Not IsNothing(Campo.Controllo) Then Campo.Controllo.ValoreCampo(False) = value
        End Sub


    End Class
    <MoonSharpUserData>
    Partial Class DataRow
        ''' <summary>
        ''' Wraps one ADO.NET row; Riga must be set before getvalue is called, because getvalue
        ''' dereferences it directly.
        ''' </summary>
        Public Riga As System.Data.DataRow = Nothing
        Public tview As TableView = Nothing

        Private immagini As Dictionary(Of String, Byte())

        Private _tablename As String = ""

        ''' <summary>
        ''' Contiene il nome della tabella 
        ''' </summary>
        Public Property tablename() As String
            Get
                Return _tablename

            End Get
            Set(value As String)
                _tablename = value
            End Set
        End Property

        ''' <summary>
        ''' DateTime columns are returned as seconds from 1970-01-01, and DBNull is returned as
        ''' Nothing so Lua sees nil. An unknown column prints a warning naming the column and table,
        ''' then returns an empty string instead of nil.
        ''' </summary>
        Public Function getvalue(columnname As String) As Object
            If Riga.Table.Columns.Contains(columnname) Then
                If Riga.Table.Columns(columnname).DataType = Type.GetType("System.DateTime") Then


                    If Not IsDBNull(Riga(columnname)) Then
                        Dim ss As Date = Riga(columnname)
                        Dim sdt As Boolean = ss.IsDaylightSavingTime
                        Return DateDiff(DateInterval.Second, New Date(1970, 1, 1), ss)
                    Else
                        Return Nothing
                    End If

                Else
                    If IsDBNull(Riga(columnname)) Then
                        Return Nothing
                    Else
                        Return Riga(columnname)
                    End If
                End If
            Else
                LUA.GestoreOutput.print("** THE COLUMN " & columnname & " IN TABLE " & _tablename & " DOES NOT EXIST")
                Return ""
            End If
        End Function


    End Class


End Class
