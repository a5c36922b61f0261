' Handles the per-type rules for record fields and DataTable columns. It decides whether a field
' or cell counts as filled for required checks, supplies default values, and creates typed
' columns, including a fixed set of base columns. It also builds record titles from a
' "list_layout" template and asks the open OLE DB connection's schema whether tables and columns
' exist. All of the type-driven methods use the same groups: text-like field types map to String,
' decimal types to Double, Data to DateTime, and Check/Colore/NumeroIntero to Int32.
Imports Newtonsoft.Json.Linq
Imports System.Security.Cryptography
Imports System.IO
Imports Newtonsoft.Json
Imports System.Drawing.Imaging
Partial Friend Class CDati

    ''' <summary>
    ''' Tells whether a form field counts as filled for a required-field check, based on its
    ''' TipoCampo and its current value from ValoreCampo(False). Buttons, separators and checkboxes
    ''' always count as filled.
    ''' </summary>
    Public Function ObbligatorioCompilatoCampo(Campo As CCampoControllo) As Boolean
        Select Case Campo.TipoCampo
            Case TipoCampo.Pulsante, TipoCampo.Separatore
                Return True
            Case TipoCampo.Testo, TipoCampo.Nota, TipoCampo.Elenco, TipoCampo.Email, TipoCampo.ContatoreGlobale, TipoCampo.SottoTabella,
             TipoCampo.StatoDocumento, TipoCampo.Albero, TipoCampo.PosizioneGeografica, TipoCampo.Link, TipoCampo.Telefono,
             TipoCampo.ElencoStati, TipoCampo.File, TipoCampo.RipartitoreValore, TipoCampo.Immagine, TipoCampo.Firma, TipoCampo.ElencoCheck, TipoCampo.ElencoUtenti, TipoCampo.Html
                ' For text-like types, DBNull and "" mean unfilled. Any other value falls out of
                ' the Select and reaches the final Return True.
                If IsDBNull(Campo.ValoreCampo(False)) Then
                    Return False
                ElseIf Campo.ValoreCampo(False) = "" Then
                    Return False
                Else
                End If
            Case TipoCampo.Check
                Return True
            ' For numeric types, a zero shown as "0" counts as unfilled. A Double 0.0 also gives
            ' ToString "0". Colore's default of -1 gives "-1", so an untouched colour field counts
            ' as filled.
            Case TipoCampo.Percentuale, TipoCampo.Valuta, TipoCampo.NumeroIntero, TipoCampo.NumeroVirgola, TipoCampo.NumeroInteroBIG, TipoCampo.Colore
                If IsDBNull(Campo.ValoreCampo(False)) Then
                    Return False
                ElseIf Campo.ValoreCampo(False).ToString = "0" Or Campo.ValoreCampo(False).ToString = "" Then
                    Return False
                Else
                End If
            ' Nothing is checked before DBNull. A date field whose value is Nothing therefore
            ' counts as unfilled, not as an error.
            Case TipoCampo.Data
                If IsNothing(Campo.ValoreCampo(False)) Then
                    Return False
                ElseIf IsDBNull(Campo.ValoreCampo(False)) Then
                    Return False
                Else
                    Return True
                End If
            ' For types with no rule, a message box appears and the method still returns True, so
            ' the field never blocks saving.
            Case Else
                NT.CBOX("Tipo campo " & Campo.TipoCampo.ToString & " non gestito! (ObbligatorioCompilatoCampo)", FMessaggio.TipoPulsanti.OK, FMessaggio.TipoIcona.Errore, "OK")
        End Select
        Return True
    End Function
    ''' <summary>
    ''' Row-level version of the required check. It works from the column's .NET type instead of a
    ''' TipoCampo. DBNull is unfilled for every type, and risultato stays True unless a branch
    ''' returns early.
    ''' </summary>
    Public Function ObbligatorioCompilatoRiga(Colonna As DataColumn, ValoreCampo As Object) As Boolean
        Dim risultato As Boolean = True
        If IsDBNull(ValoreCampo) Then
            Return False
        Else
            ' Dispatches on the full type name string, so only exact matches such as
            ' "System.Int32" are recognised. Int64 or Decimal columns fall to Case Else.
            Select Case Colonna.DataType.ToString
                Case "System.String"
                    If ValoreCampo.ToString = "" Then Return False
                Case "System.Double", "System.Int32", "System.Single"
                    If ValoreCampo.ToString = "0" Or ValoreCampo.ToString = "" Then Return False
                Case "System.Boolean"
                    Return True
                Case "System.DateTime"
                    If IsDBNull(ValoreCampo) Then Return False
                ' Unlisted column types, such as the Byte[] columns that ValoreDefaultRiga allows,
                ' show an error box and then count as filled.
                Case Else
                    NT.CBOX("Tipo di dati " & Colonna.DataType.ToString & " non gestito! (ObbligatorioCompilatoRiga)", FMessaggio.TipoPulsanti.OK, FMessaggio.TipoIcona.Errore, "OK")
            End Select
        End If
        Return risultato
    End Function
    ''' <summary>
    ''' Default cell value for a new DataRow, chosen from the column's .NET type and, for two
    ''' columns, from its name.
    ''' </summary>
    Public Function ValoreDefaultRiga(Colonna As DataColumn) As Object
        Select Case Colonna.DataType.ToString
            Case "System.String"
                ' The "gguid" column gets a value from GGUIDCORTO(). Every other string column
                ' starts as "".
                If Colonna.ColumnName = "gguid" Then
                    Return GGUIDCORTO()
                Else
                    Return ""
                End If
            Case "System.Double", "System.Int32", "System.Single"
                Return 0
            Case "System.Boolean"
                ' The "NN" base column defaults to True for new rows. CreaColonneBase, by
                ' contrast, fills existing rows with False when it adds the column.
                If Colonna.ColumnName = "NN" Then Return True Else Return False
            Case "System.DateTime"
                Return DBNull.Value
            Case "System.Byte[]"
                Return DBNull.Value
            Case Else
                NT.CBOX("Tipo di dati " & Colonna.DataType.ToString & " non gestito! (ValoreDefaultRiga)", FMessaggio.TipoPulsanti.OK, FMessaggio.TipoIcona.Errore, "OK")
        End Select
        ' Reached only after the unhandled-type message, so the caller receives Nothing.
        Return Nothing
    End Function
    ''' <summary>
    ''' Default value for a form field, chosen from its TipoCampo. It mirrors the groups in
    ''' ObbligatorioCompilatoCampo, except that Separatore here gets "".
    ''' </summary>
    Public Function ValoreDefaultCampo(Tipo As TipoCampo) As Object
        Select Case Tipo
            Case TipoCampo.Pulsante
                Return ""
            Case TipoCampo.Testo, TipoCampo.Nota, TipoCampo.Separatore, TipoCampo.Elenco,
                 TipoCampo.Email, TipoCampo.ContatoreGlobale, TipoCampo.SottoTabella,
                 TipoCampo.StatoDocumento, TipoCampo.Albero, TipoCampo.PosizioneGeografica,
                 TipoCampo.Link, TipoCampo.Telefono, TipoCampo.ElencoStati, TipoCampo.File,
                 TipoCampo.RipartitoreValore, TipoCampo.Immagine, TipoCampo.Firma, TipoCampo.ElencoCheck,
                  TipoCampo.ElencoUtenti, TipoCampo.Html
                Return ""
            Case TipoCampo.Check
                Return False
            Case TipoCampo.Percentuale, TipoCampo.Valuta, TipoCampo.NumeroIntero, TipoCampo.NumeroVirgola, TipoCampo.NumeroInteroBIG
                Return 0
            ' Colore starts at -1, not 0. ObbligatorioCompilatoCampo treats only "0" and "" as
            ' empty, so -1 passes the required check.
            Case TipoCampo.Colore
                Return -1
            Case TipoCampo.Data
                Return DBNull.Value
            Case Else
                NT.CBOX("Tipo campo " & Tipo.ToString & " non gestito! (ValoreDefaultCampo)", FMessaggio.TipoPulsanti.OK, FMessaggio.TipoIcona.Errore, "OK")
        End Select
        ' Unhandled types return 0 after the message.
        Return 0
    End Function
    ''' <summary>
    ''' Builds a detail card's title from the table's "list_layout" title template. Placeholders
    ''' found by NT.EstraiListaCondizioni are filled with the live values from the detail's fields.
    ''' </summary>
    Public Function CreaTitolo(Sistema As CSistema, Dettaglio As IDettaglio) As String
        If Dettaglio.TabellaDB.Parametri.ContainsKey("list_layout") Then
            Dim titolo As String = ""
            Dim p As JObject = Dettaglio.TabellaDB.Parametri("list_layout")
            ' TryGetValue is used only to test that "title" exists. The value is then read again
            ' through the indexer and passed to NT.TRD.
            If p.TryGetValue("title", Nothing) Then titolo = NT.TRD(p("title").ToString)
            If titolo <> "" Then
                Dim cond As List(Of String) = NT.EstraiListaCondizioni(titolo)
                For Each c As String In cond
                    Dim npar As String = NT.NPAR(c)
                    ' A placeholder is substituted only if its name is both a table field and a
                    ' field loaded in this detail. Otherwise it stays in the title as written.
                    If Dettaglio.TabellaDB.ListaCampi.Contains(npar) Then
                        If Dettaglio.ElencoCampi.ContainsKey(npar) Then
                            ' An empty field shows as "-". Dates use the short date format, and
                            ' other values are inserted through implicit string conversion.
                            If IsDBNull(Dettaglio.ElencoCampi(npar).ValoreCampo(False)) Then
                                titolo = Replace(titolo, c, "-")
                            Else
                                If Dettaglio.ElencoCampi(npar).TipoCampo = CDati.TipoCampo.Data Then
                                    titolo = Replace(titolo, c, CDate(Dettaglio.ElencoCampi(npar).ValoreCampo(False)).ToShortDateString)
                                Else
                                    titolo = Replace(titolo, c, Dettaglio.ElencoCampi(npar).ValoreCampo(False))
                                End If
                            End If
                        End If
                    End If
                Next c
                Return titolo
            Else
                ' An empty template, or a missing layout, gives the translated "CARD" word
                ' followed by the table label.
                Return NT.TR("CARD") & " " & Dettaglio.TabellaDB.EtichettaTabella
            End If
        Else
            Return NT.TR("CARD") & " " & Dettaglio.TabellaDB.EtichettaTabella
        End If
    End Function
    ''' <summary>
    ''' Row-based title overload. It loads the table definition by name through CreaCTabellaDB and
    ''' fills placeholders from a DataRow instead of from a live detail.
    ''' </summary>
    Public Function CreaTitolo(Sistema As CSistema, NomeTabella As String, Riga As DataRow) As String
        Dim TabellaDB As CTabellaDB = CreaCTabellaDB(Sistema, NomeTabella)
        If TabellaDB.Parametri.ContainsKey("list_layout") Then
            Dim titolo As String = ""
            Dim p As JObject = TabellaDB.Parametri("list_layout")
            If p.TryGetValue("title", Nothing) Then titolo = NT.TRD(p("title").ToString)
            Dim cond As List(Of String) = NT.EstraiListaCondizioni(titolo)
            For Each c As String In cond
                Dim npar As String = NT.NPAR(c)
                ' Only placeholders whose name is a column of the row are replaced. The text comes
                ' from NT.CheckStringDBNull unless a date rule below overrides it.
                If Riga.Table.Columns.Contains(npar) Then
                    Dim valore As String = NT.CheckStringDBNull(Riga(npar))
                    If TabellaDB.ListaCampi.Contains(npar) Then
                        ' Non-null Data fields are reformatted by their "dtype" style.
                        ' "data"/"date" gives a short date, "ora"/"time" a short time, and
                        ' "dataora" the full date and time. Other dtype values keep the
                        ' NT.CheckStringDBNull text.
                        If TabellaDB.Campi(npar).TipoCampo = CDati.TipoCampo.Data Then
                            If Not IsDBNull(Riga(npar)) Then
                                If TabellaDB.Campi(npar).Stile.ContainsKey("dtype") Then
                                    Dim t As Object = TabellaDB.Campi(npar).Stile("dtype")
                                    If t = "data" OrElse t = "date" Then
                                        valore = CDate(Riga(npar)).ToShortDateString
                                    ElseIf t = "ora" OrElse t = "time" Then
                                        valore = CDate(Riga(npar)).ToShortTimeString
                                    ElseIf t = "dataora" Then
                                        valore = CDate(Riga(npar)).ToString
                                    End If
                                End If
                            End If
                        End If
                    End If
                    ' Replace changes every occurrence of the placeholder, so a field used twice
                    ' in the template is filled in both places.
                    titolo = Replace(titolo, c, valore)
                End If
            Next c
            Return titolo
        Else
            ' Unlike the detail overload, there is no "CARD" prefix here, and an empty template
            ' has no fallback.
            Return TabellaDB.EtichettaTabella
        End If
    End Function
    ''' <summary>
    ''' Adds one column to the table, typed from the field's TipoCampo.
    ''' </summary>
    Public Sub CreaColonnaDataTable(ByRef Tabella As DataTable, NomeCampo As String, Tipo As CDati.TipoCampo)
        Try
            Dim NewColumn As New DataColumn
            NewColumn.ColumnName = NomeCampo
            ' String is set before the Select. Types with no case, such as Immagine and Firma,
            ' keep it.
            NewColumn.DataType = System.Type.GetType("System.String")
            Select Case Tipo
                Case CDati.TipoCampo.Separatore, CDati.TipoCampo.Pulsante
                    NewColumn.DataType = System.Type.GetType("System.String")
                Case CDati.TipoCampo.Testo, CDati.TipoCampo.Nota, CDati.TipoCampo.Elenco, CDati.TipoCampo.Email, CDati.TipoCampo.ContatoreGlobale, CDati.TipoCampo.SottoTabella,
            CDati.TipoCampo.StatoDocumento, CDati.TipoCampo.Albero, CDati.TipoCampo.PosizioneGeografica, CDati.TipoCampo.Link, CDati.TipoCampo.Telefono,
            CDati.TipoCampo.ElencoStati, CDati.TipoCampo.File, CDati.TipoCampo.RipartitoreValore, CDati.TipoCampo.ElencoCheck, CDati.TipoCampo.ElencoUtenti, CDati.TipoCampo.Html
                    NewColumn.DataType = System.Type.GetType("System.String")
                Case CDati.TipoCampo.Percentuale, CDati.TipoCampo.Valuta, CDati.TipoCampo.NumeroVirgola, CDati.TipoCampo.NumeroInteroBIG
                    NewColumn.DataType = System.Type.GetType("System.Double")
                Case CDati.TipoCampo.Data
                    NewColumn.DataType = System.Type.GetType("System.DateTime")
                Case CDati.TipoCampo.Check, CDati.TipoCampo.Colore, CDati.TipoCampo.NumeroIntero
                    NewColumn.DataType = System.Type.GetType("System.Int32")
            End Select
            ' If Add throws, for example on a duplicate column name, the exception is caught and
            ' ignored. The table is then left without the new column and the caller gets no
            ' signal.
            Tabella.Columns.Add(NewColumn)
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Makes sure the six base columns gguid, ind, NN, CC, arc and eli exist, adding each missing
    ''' one with its fixed type. Columns that already exist are left untouched.
    ''' </summary>
    Public Sub CreaColonneBase(ByRef Tabella As DataTable)
        Try
            If Not Tabella.Columns.Contains("gguid") Then
                Dim col0 As New DataColumn
                col0.ColumnName = "gguid"
                col0.DataType = System.Type.GetType("System.String")
                Tabella.Columns.Add(col0)
                ' Existing rows are backfilled so the new column holds a value instead of DBNull.
                ' Deleted rows are skipped because their fields cannot be written. Since one Try
                ' wraps everything, an exception stops the remaining columns from being added.
                For Each y As DataRow In Tabella.Rows
                    If y.RowState <> DataRowState.Deleted Then
                        y("gguid") = ""
                    End If
                Next y
            End If
            If Not Tabella.Columns.Contains("ind") Then
                Dim col1 As New DataColumn

                col1.ColumnName = "ind"
                col1.DataType = System.Type.GetType("System.Int32")
                Tabella.Columns.Add(col1)
                For Each y As DataRow In Tabella.Rows
                    If y.RowState <> DataRowState.Deleted Then
                        y("ind") = 0
                    End If
                Next y
            End If
            ' Existing rows get NN = False here, while ValoreDefaultRiga gives new rows True.
            If Not Tabella.Columns.Contains("NN") Then
                Dim col2 As New DataColumn

                col2.ColumnName = "NN"
                col2.DataType = System.Type.GetType("System.Boolean")
                Tabella.Columns.Add(col2)
                For Each y As DataRow In Tabella.Rows
                    If y.RowState <> DataRowState.Deleted Then
                        y("NN") = False
                    End If
                Next y
            End If
            If Not Tabella.Columns.Contains("CC") Then
                Dim col5 As New DataColumn

                col5.ColumnName = "CC"
                col5.DataType = System.Type.GetType("System.Int32")
                Tabella.Columns.Add(col5)
                For Each y As DataRow In Tabella.Rows
                    If y.RowState <> DataRowState.Deleted Then
                        y("CC") = 0
                    End If
                Next y
            End If
            If Not Tabella.Columns.Contains("arc") Then
                Dim col3 As New DataColumn
                col3.ColumnName = "arc"
                col3.DataType = System.Type.GetType("System.Int32")
                Tabella.Columns.Add(col3)
                For Each y As DataRow In Tabella.Rows
                    If y.RowState <> DataRowState.Deleted Then
                        y("arc") = 0
                    End If
                Next y
            End If
            If Not Tabella.Columns.Contains("eli") Then
                Dim col3 As New DataColumn
                col3.ColumnName = "eli"
                col3.DataType = System.Type.GetType("System.Int32")
                Tabella.Columns.Add(col3)
                For Each y As DataRow In Tabella.Rows
                    If y.RowState <> DataRowState.Deleted Then
                        y("eli") = 0
                    End If
                Next y
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Checks whether a user table exists on the open OLE DB connection. A closed connection
    ''' returns False instead of raising an error.
    ''' </summary>
    Public Function EsisteTabella(NomeTabella As String, Sistema As CSistema) As Boolean
        If Sistema.CN.State = ConnectionState.Closed Then Return False
        ' The "TABLE" restriction limits the schema rows to user tables, so views and system
        ' tables never match.
        Dim Tabelle As DataTable = Sistema.CN.GetOleDbSchemaTable(Data.OleDb.OleDbSchemaGuid.Tables, New Object() {Nothing, Nothing, Nothing, "TABLE"})
        For i = 0 To Tabelle.Rows.Count - 1
            ' The names are compared in upper case, so "Clienti" matches "CLIENTI".
            If UCase(Tabelle.Rows(i)("TABLE_NAME").ToString) = UCase(NomeTabella) Then Return True
        Next
        Return False
    End Function
    ''' <summary>
    ''' Number of columns the schema reports for the table. The result is 0 both when the connection
    ''' is closed and when no table matches the name.
    ''' </summary>
    Public Function NumeroCampi(NomeTabella As String, Sistema As CSistema) As Integer
        If Sistema.CN.State = ConnectionState.Closed Then Return 0
        ' The name is passed as a schema restriction, so the provider's own name matching decides
        ' which rows come back.
        Dim Campi As DataTable = Sistema.CN.GetOleDbSchemaTable(Data.OleDb.OleDbSchemaGuid.Columns, New Object() {Nothing, Nothing, NomeTabella, Nothing})
        Return Campi.Rows.Count
    End Function
    ''' <summary>
    ''' Checks whether a column exists in the named table. The column name is compared
    ''' case-insensitively, and a closed connection returns False.
    ''' </summary>
    Public Function EsisteCampo(NomeTabella As String, NomeCampo As String, Sistema As CSistema) As Boolean
        If Sistema.CN.State = ConnectionState.Closed Then Return False
        Dim Campi As DataTable = Sistema.CN.GetOleDbSchemaTable(Data.OleDb.OleDbSchemaGuid.Columns, New Object() {Nothing, Nothing, NomeTabella, Nothing})
        For i = 0 To Campi.Rows.Count - 1
            If UCase(Campi.Rows(i)("COLUMN_NAME").ToString) = UCase(NomeCampo) Then Return True
        Next
        Return False
    End Function
End Class
