' Builds and checks a print table in the database behind the OLE DB connection MMain.NT.CNPRINTER.
' EsisteTabella looks a name up in the connection's schema. EseguiSQL runs one statement and
' reports trouble as a code and message in a CErrore passed by reference, rather than by throwing.
' CreaTabellaStampa chains both: it drops or empties an existing table, creates it again, then
' adds one column for each column of a DataTable read through the given CSistema, returning False
' at the first failure.
Imports System.Data.SqlClient
Imports DevExpress.XtraEditors
Imports DevExpress.Utils
Imports System.Drawing
Imports NCalc
Imports System.Collections.Generic
Imports Newtonsoft.Json
Imports DevExpress.XtraRichEdit
Imports DevExpress.XtraReports.UI
Imports System.Drawing.Drawing2D
Imports DevExpress.XtraEditors.Drawing
Imports DevExpress.XtraReports.Parameters
Imports DevExpress.XtraReports.Layout
Imports Microsoft.Web.WebView2.Core
Imports Ionic.Zip


Partial Friend Class CStampa

    Private SistemaLocale As CSistema

    'Caching stringa sql

    'Per report codice C#


    'Variabili per gradiente
    Private ColoreS As System.Drawing.Color
    Private Colore1 As System.Drawing.Color
    Private Colore2 As System.Drawing.Color


    'Controlliamo se esiste una tabella contenente le stringhe SQL
    Public Function EsisteTabella(ByVal NomeTabella As String) As Boolean
        ' The fourth restriction filters on TABLE_TYPE, so only user tables come back, not views
        ' or system tables.
        Dim SchemaTabellaStampa As DataTable = MMain.NT.CNPRINTER.GetOleDbSchemaTable(Data.OleDb.OleDbSchemaGuid.Tables, New Object() {Nothing, Nothing, Nothing, "TABLE"})

        'cicla fra tutte le tabelle FINO A TROVARE il nome della tabella da ricercare
        For I As Integer = 0 To SchemaTabellaStampa.Rows.Count - 1
            ' Names are compared upper-cased, so "stampa" matches a table called STAMPA.
            If UCase(SchemaTabellaStampa.Rows(I)!TABLE_NAME.ToString) = UCase(NomeTabella) Then
                Return True
            End If
        Next
        Return False

    End Function

    Public Function EseguiSQL(ByVal StringaSQL As String, ByRef errore As CPocketSell.CErrore) As Boolean
        ' Cleared first, so any code set below belongs to this call only.
        errore.Reset()

        If StringaSQL = "" Then
            errore.CodiceErrore = "E153"
            errore.MessaggioErrore = "Stringa SQL mancante"
            Return False
        End If

        ' The Nothing check has to come before reading State, which would throw on a missing
        ' connection.
        If IsNothing(MMain.NT.CNPRINTER) Then
            errore.CodiceErrore = "E154"
            errore.MessaggioErrore = "Connessione database chiusa"
            Return False
        End If

        If MMain.NT.CNPRINTER.State <> ConnectionState.Open Then
            errore.CodiceErrore = "E155"
            errore.MessaggioErrore = "Connessione database chiusa"
            Return False
        End If

        Try
            Using cmd2 As System.Data.OleDb.OleDbCommand = MMain.NT.CNPRINTER.CreateCommand
                cmd2.CommandText = StringaSQL
                ' A reader is used even for statements that return no rows, so True only means the
                ' statement ran without an exception.
                Using reader As System.Data.OleDb.OleDbDataReader = cmd2.ExecuteReader
                    Dim nraff As Integer = reader.RecordsAffected
                End Using
            End Using

        Catch ex As Exception
            errore.CodiceErrore = "E156"
            errore.MessaggioErrore = ex.Message
            Return False
        End Try

        Return True
    End Function

    'Permette di creare la tabella di stampa
    Public Function CreaTabellaStampa(ByVal Sistema As CSistema, ByVal NomeTabella As String, ByRef errore As CPocketSell.CErrore) As Boolean

        errore.Reset()

        Try

            If EsisteTabella(NomeTabella) Then
                ' If the drop fails, the table is emptied and kept with its old columns, and the
                ' method reports success without rebuilding it.
                EseguiSQL("DELETE FROM " & NomeTabella, errore)
                If EseguiSQL("DROP TABLE [" & NomeTabella & "]", errore) = False Then
                    EseguiSQL("DELETE FROM " & NomeTabella, errore)
                    Return True
                End If
            End If

            If EseguiSQL("CREATE TABLE [" & NomeTabella & "]", errore) = False Then Return False

            ' The table just created is read back with SELECT *, and its columns drive the ALTER
            ' statements below.
            Dim DTPrint As DataTable = Sistema.Tabella("SELECT * FROM [" & NomeTabella & "]")

            Dim StringaCreaTabella As String = ""

            For Each Colonna As DataColumn In DTPrint.Columns

                StringaCreaTabella = ""

                ' The match uses the full type name: String becomes MEMO with default '', Double
                ' and Single become DOUBLE, Int32 and Boolean become INTEGER with default 0,
                ' DateTime becomes nullable DATETIME and Byte() becomes OLEOBJECT.
                Select Case Colonna.DataType.ToString
                    Case "System.String"
                        StringaCreaTabella = "ALTER TABLE " & NomeTabella & " ADD [" & Colonna.ColumnName & "] MEMO NOT NULL DEFAULT ''"
                    Case "System.Double", "System.Single"
                        StringaCreaTabella = "ALTER TABLE " & NomeTabella & " ADD [" & Colonna.ColumnName & "] DOUBLE NOT NULL DEFAULT 0"
                    Case "System.Int32"
                        StringaCreaTabella = "ALTER TABLE " & NomeTabella & " ADD [" & Colonna.ColumnName & "] INTEGER NOT NULL DEFAULT 0"
                    Case "System.Boolean"
                        StringaCreaTabella = "ALTER TABLE " & NomeTabella & " ADD [" & Colonna.ColumnName & "] INTEGER NOT NULL DEFAULT 0"
                    Case "System.DateTime"
                        StringaCreaTabella = "ALTER TABLE " & NomeTabella & " ADD [" & Colonna.ColumnName & "] DATETIME"
                    Case "System.Byte[]"
                        StringaCreaTabella = "ALTER TABLE " & NomeTabella & " ADD [" & Colonna.ColumnName & "] OLEOBJECT"
                    ' Any other type shows a message box and stops, leaving the columns already
                    ' added in place.
                    Case Else
                        MMain.NT.CBOX("Tipo campo " & Colonna.DataType.ToString & " non riconosciuto! (CreaTabellaStampa)", FMessaggio.TipoPulsanti.OK, FMessaggio.TipoIcona.Errore, "OK")
                        Return False
                End Select

                If StringaCreaTabella <> "" Then
                    ' Columns are added one statement at a time, so a failing ALTER also leaves a
                    ' partly built table.
                    If EseguiSQL(StringaCreaTabella, errore) = False Then Return False
                End If

            Next
        Catch ex As Exception
            ' Exceptions that EseguiSQL does not catch, such as one raised while reading through
            ' Sistema, are reported as E157.
            errore.CodiceErrore = "E157"
            errore.MessaggioErrore = ex.Message
            Return False
        End Try
        Return True
    End Function

End Class
