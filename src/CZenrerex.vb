' Exposes a set of English-named wrapper objects over the program's own routines, reached through
' the nested Database, Utility and Program members of one CZenrerex instance. Most methods forward
' to DB, NT or FM and turn their Errore result into a Boolean or Nothing. The message is left in
' ErrorN4.Message, in a CError the caller passes in, or in Errore's code and message, depending on
' the method. CDetail wraps a detail form obtained from Program.CreateDetail. The popup helpers in
' CUtility must be called in order: Popup_reset, then Popup_additem once per entry, then
' Popup_show; clicking an entry raises Execute on that entry's PopupEvent.
Imports System.Runtime.CompilerServices
Imports NCalc
Imports Newtonsoft.Json.Linq
Imports System.Security.Cryptography

''' <summary>
''' Builds one CDatabase, one CUtility and one CProgram as field initialisers, so all three exist as
''' soon as the outer object is constructed; the empty constructor adds nothing to that.
''' </summary>
Public Class CZenrerex

    Sub New()

    End Sub
    Public Database As New CDatabase
    Public Utility As New CUtility
    Public Program As New CProgram
    ''' <summary>
    ''' Table, row, field, file, counter and constant operations for the current NT.Sistema. Most
    ''' failures return False or Nothing and copy the text into ErrorN4.Message, except the two
    ''' delete methods, which leave it in Errore.
    ''' </summary>
    Public Class CDatabase
        Sub New()
            ' ErrorN4 is created here so every method can assign ErrorN4.Message without first
            ' checking for Nothing.
            ErrorN4 = New CError
        End Sub
        Public ErrorN4 As CError

        ''' <summary>
        ''' The numeric values are not contiguous: 7, 8, 13, 16 and 19 have no member. FieldCreate
        ''' passes a member straight into CDati.CCampo.
        ''' </summary>
        Enum FieldType
            NothingValue = -1   '           "NESSUNO" 
            Text = 0 '               "TESTO" 
            Note = 1   '                  "NOTE" 
            Image = 2   '               "IMMAGINE" 
            Percentage = 3  '               "PERCENTUALE" 
            Check = 4 '                 "SINO" 
            Currency = 5 '                  "VALUTA" 
            Color = 6   '                   "COLORE" 
            DateTime = 18 '                "DATAORA" 
            NumberInteger = 9   '           "NUMERO INTERO" 
            NumberDecimal = 10  '                  "NUMERO DECIMALE" 
            Separator = 11  '                   "SEPARATORE" 
            List = 12   '                   "LISTA" 
            Email = 14  '                   "EMAIL" 
            Counter = 15    '               "CONTATORE" 
            NumberIntegerBIG = 17   '                 "NUMERO INTERO GRANDE" 
            SubTable = 20       '               "SOTTOTABELLA" 
            DocumentStatus = 21 '                  "STATO DOCUMENTO" 
            Tree = 22   '                   "Tree" 
            NONUSATO = 23   '           "NONUSATO" 
            Gps = 24    '                   "GPS" 
            Link = 25   '                   "COLLEGAMENTO A DATABASE" 
            Phone = 26  '                   "TELEFONO" 
            StateList = 27  '               "LISTA STATI" 
            File = 28   '                    "FILE" 
            ValueDivider = 29   '            "VALUE DIVIDER" 
            Signature = 30  '               "Firma" 
            ListCheck = 31  '               "LISTA CON CHECK" 
            ListUsers = 32  '                 "LISTA UTENTI" 
            Button = 33 '                 "PULSANTE" 
            Html = 34
        End Enum

        ''' <summary>
        ''' Passed unchanged to DB.InserisciFile by SaveFile.
        ''' </summary>
        Enum FileType
            NothingValue = 0
            Image = 1                 '     "Immagini" 
            File = 2                    '  "File" 
        End Enum

        ''' <summary>
        ''' CN stays Nothing until the host assigns it. SetSql and GetSql use it directly, so
        ''' calling them first throws inside their Try, returns False or Nothing, and leaves the
        ''' exception text in ErrorN4.Message.
        ''' </summary>
        Public CN As OleDb.OleDbConnection = Nothing
        Public Function GetCategoriesBitWise(Value As Double) As String
            Return DB.GeneraStringaCategorieUtenti(NT.Sistema, Value)
        End Function
        Public Function CreateTitleDataRow(Tablename As String, row As DataRow) As String
            Return DB.CreaTitolo(NT.Sistema, Tablename, row)
        End Function
        ''' <summary>
        ''' Shows a modal picker over an in-memory table and returns the focused row, or Nothing if
        ''' the form was closed with X. Every column is made read-only, and the gguid column is
        ''' hidden and left out of the width total. If visible columns of 150 each total 450 and the
        ''' grid is wider, 450 is less than the width and auto width is switched on to fill it.
        ''' </summary>
        Public Function SelectDataRow(Table As DataTable) As DataRow
            Dim FRecord = New FSceltaSuTabella
            FRecord.Text = NT.TR("SELECTRECORD")
            FRecord.CTabella1.VistaGriglia.OptionsView.ShowAutoFilterRow = True
            FRecord.CTabella1.VisualizzaBottoni = False
            FRecord.CTabella1.VistaGriglia.OptionsView.ColumnAutoWidth = False
            FRecord.Width = 600
            FRecord.CTabella1.Griglia.DataSource = Table

            Dim wtotal = 0
            For Each cc As DevExpress.XtraGrid.Columns.GridColumn In FRecord.CTabella1.VistaGriglia.Columns
                cc.OptionsColumn.AllowEdit = False
                If cc.FieldName = "gguid" Then
                    cc.Visible = False
                Else
                    wtotal += cc.Width
                End If
            Next
            If wtotal < FRecord.CTabella1.Width Then
                FRecord.CTabella1.VistaGriglia.OptionsView.ColumnAutoWidth = True
            End If
            FRecord.ShowDialog()

            ' The form is disposed in both branches. The focused row is read before Dispose, since
            ' the grid is gone afterwards.
            If FRecord.ChiusoConX Then
                FRecord.Dispose()
                Return Nothing
            Else
                Dim riga As DataRow = FRecord.CTabella1.VistaGriglia.GetDataRow(FRecord.CTabella1.VistaGriglia.FocusedRowHandle)
                FRecord.Dispose()
                Return riga
            End If
        End Function

        ''' <summary>
        ''' Builds the grid columns with DB.GeneraGrigliaDati before loading any data; if that
        ''' fails, the error is shown and Nothing is returned without opening the dialog. Unlike the
        ''' DataTable overload, columns are not set read-only and every column counts toward the
        ''' width total.
        ''' </summary>
        Public Function SelectDataRow(TableName As String) As DataRow
            Dim FRecord = New FSceltaSuTabella
            FRecord.Text = NT.TR("SELECTRECORD")
            FRecord.CTabella1.VistaGriglia.OptionsView.ShowAutoFilterRow = True
            FRecord.CTabella1.VisualizzaBottoni = False
            FRecord.CTabella1.VistaGriglia.OptionsView.ColumnAutoWidth = False
            FRecord.Width = 600
            If Not DB.GeneraGrigliaDati(NT.Sistema, TableName, FRecord.CTabella1.VistaGriglia, False, Errore) Then
                FM.VisualizzaErrore(Errore.MessaggioErrore)
                Return Nothing
            End If

            ' Only rows with eli=0 are listed, ordered by IND; TableName is concatenated into the
            ' query as given.
            Dim cs As String = "SELECT * FROM " & TableName & " WHERE eli=0 ORDER BY IND"
            DB.CreaCTabellaDB(NT.Sistema, TableName)
            Dim tt As DataTable = NT.Sistema.Tabella(cs)
            FRecord.CTabella1.Griglia.DataSource = tt
            Dim wtotal = 0
            For Each cc As DevExpress.XtraGrid.Columns.GridColumn In FRecord.CTabella1.VistaGriglia.Columns
                wtotal += cc.Width
            Next
            If wtotal < FRecord.CTabella1.Width Then
                FRecord.CTabella1.VistaGriglia.OptionsView.ColumnAutoWidth = True
            End If

            FRecord.ShowDialog()

            If FRecord.ChiusoConX Then
                FRecord.Dispose()
                Return Nothing
            Else
                Dim riga As DataRow = FRecord.CTabella1.VistaGriglia.GetDataRow(FRecord.CTabella1.VistaGriglia.FocusedRowHandle)
                FRecord.Dispose()
                Return riga
            End If
        End Function
        Public Function GetBitwiseCategories(Categories As String) As Double
            Return DB.GeneraBitWiseCategorieUtenti(NT.Sistema, Categories)
        End Function
        ''' <summary>
        ''' Returns the NomeCategoria of each entry in NT.Sistema.CategorieUtenti in collection
        ''' order, or an empty list when there are none.
        ''' </summary>
        Public Function GetUserCategories() As List(Of String)
            Dim Listritorno As New List(Of String)
            For Each Categ As CDati.DatCategoriaBitWise In NT.Sistema.CategorieUtenti
                Listritorno.Add(Categ.NomeCategoria)
            Next
            Return Listritorno
        End Function
        ''' <summary>
        ''' A trimmed argument starting with "{" is parsed as a JSON object, and the file is looked
        ''' up by its gguidfile entry, so {"gguidfile":"abc"} loads "abc". JSON without that key, or
        ''' JSON that fails to parse, returns Nothing. Any other string is used as the file id
        ''' itself.
        ''' </summary>
        Public Function RecoverFile(GGUIDRif As String) As Byte()
            If Mid(Trim(GGUIDRif), 1, 1) = "{" Then
                Try
                    Dim ParamStr As Dictionary(Of String, Object) = Newtonsoft.Json.JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(GGUIDRif)
                    ' ContainsKey gives a Boolean; ToString turns it into "True" or "False", and
                    ' CBool reads it back.
                    If CBool(ParamStr.ContainsKey("gguidfile").ToString) Then
                        Return DB.RecuperaFile(NT.Sistema, "", ParamStr.Item("gguidfile").ToString)
                    End If
                Catch ex As Exception
                    Return Nothing
                End Try
            Else
                Return DB.RecuperaFile(NT.Sistema, "", GGUIDRif)

            End If
            Return Nothing
        End Function


        ''' <summary>
        ''' Stores the file under GGUIDRif with NT.NTID. On failure the message from Errore is
        ''' copied into ErrorN4 and False is returned.
        ''' </summary>
        Public Function SaveFile(GGUIDRif As String, filename As String, file As Object, filetype As FileType) As Boolean
            If DB.InserisciFile(NT.Sistema, "", GGUIDRif, filename, file, filetype, NT.NTID, Errore) Then
                Return True
            Else
                ErrorN4.Message = Errore.MessaggioErrore
                Return False
            End If
        End Function
        ''' <summary>
        ''' In cloud mode the counter comes from CSincro for the current account, and the result has
        ''' value, number, mask and date. Locally only value and number are filled, so callers
        ''' cannot rely on mask or date being present. Any exception returns Nothing with its
        ''' message in ErrorN4.
        ''' </summary>
        Public Function GetGlobalCounter(gguidcounter As String) As Dictionary(Of String, Object)

            Try
                If NT.Sistema.Cloud Then

                    Dim ClientSync As New CSincro
                    Dim RwHashnew = ClientSync.RecuperaValoreContatore(NT.AccountMCP.Item(NT.AccountAttuale), NT.Sistema, gguidcounter, Errore)
                    If IsNothing(RwHashnew) Then
                        ErrorN4.Message = Errore.MessaggioErrore
                        Return Nothing
                    Else
                        Return New Dictionary(Of String, Object) From {
                            {"value", RwHashnew.Item("valore")},
                            {"number", RwHashnew.Item("numero")},
                            {"mask", RwHashnew.Item("maschera")},
                            {"date", RwHashnew.Item("data")}
                        }
                    End If


                Else
                    Dim vv As Single = 0
                    Dim Risposta As New Dictionary(Of String, Object)
                    ' vv starts at 0 and is returned as number after this call. The False argument
                    ' is passed through as given.
                    Dim vv2 As String = DB.ValoreNuovoContatore(NT.Sistema, gguidcounter, vv, False)
                    Risposta.Add("value", vv2)
                    Risposta.Add("number", vv)
                    Return Risposta

                End If

            Catch ex As Exception
                ErrorN4.Message = ex.Message
                Return Nothing
            End Try
        End Function
        ''' <summary>
        ''' Resets Errore, then returns True without deleting anything when the row, its table or
        ''' its table name is missing, or when gguid is empty or exactly six characters long.
        ''' Otherwise the row is removed by table name and gguid. Exceptions set Errore's code to
        ''' E101L instead of touching ErrorN4.
        ''' </summary>
        Public Function DeleteDatarow(row As DataRow) As Boolean
            Errore.Reset()
            Try
                If IsNothing(row) Then
                    Return True
                End If
                If IsNothing(row.Table) Then
                    Return True
                End If
                If row.Table.TableName = "" Then
                    Return True
                End If
                If row.Item("gguid") = "" Or Len(row.Item("gguid")) = 6 Then
                    Return True
                End If
                Return DB.EliminaDefinitivamente(NT.Sistema, row.Table.TableName, row.Item("gguid"), Errore)
            Catch ex As Exception
                Errore.CodiceErrore = "E101L"
                Errore.MessaggioErrore = ex.Message
                Return False
            End Try
        End Function
        ''' <summary>
        ''' The SQL text goes to DB.EliminaDefinitivamenteDaSQLLight unchanged; exceptions are
        ''' recorded in Errore with code E102L.
        ''' </summary>
        Public Function DeleteDatarowSql(sql As String) As Boolean
            Errore.Reset()
            Try
                Return DB.EliminaDefinitivamenteDaSQLLight(NT.Sistema, sql, Errore)
            Catch ex As Exception
                Errore.CodiceErrore = "E102L"
                Errore.MessaggioErrore = ex.Message
                Return False
            End Try
        End Function
        ''' <summary>
        ''' If the row's table has an NN column, it is set to True before DB.SalvaDatiRiga runs, so
        ''' the saved row carries that flag. A row with no table throws and lands in the Catch.
        ''' </summary>
        Public Function SaveDatarow(row As System.Data.DataRow) As Boolean
            Try
                Dim tb As DataTable = row.Table
                If tb.Columns.Contains("NN") Then
                    row.Item("NN") = True
                End If

                If Not DB.SalvaDatiRiga(tb.TableName, row, NT.Sistema, Errore, Nothing, True) Then
                    ErrorN4.Message = Errore.MessaggioErrore
                    Return False
                End If

                Return True
            Catch ex As Exception
                ErrorN4.Message = ex.Message
                Return False
            End Try
        End Function
        ''' <summary>
        ''' Loads the whole table with SELECT * and returns the row DB.AggiungiRigaVuota gives for
        ''' it. NewDatarowSQL takes the query from the caller, so it can restrict which rows are
        ''' read.
        ''' </summary>
        Public Function NewDatarow(tablename As String) As DataRow
            Try
                Return DB.AggiungiRigaVuota(NT.Sistema, NT.Sistema.Tabella("SELECT * FROM " & tablename), Errore)
            Catch ex As Exception
                ErrorN4.Message = ex.Message
                Return Nothing
            End Try

        End Function
        Public Function NewDatarowSQL(sql As String) As DataRow
            Try
                Return DB.AggiungiRigaVuota(NT.Sistema, NT.Sistema.Tabella(sql), Errore)
            Catch ex As Exception
                ErrorN4.Message = ex.Message
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' Records the table name in the sync box under so_tables only after DB.CreaTabella
        ''' succeeds; a failed create records nothing.
        ''' </summary>
        Public Function TableCreate(tablename As String) As Boolean
            Try
                If Not DB.CreaTabella(tablename, NT.Sistema, Errore, True) Then
                    ErrorN4.Message = Errore.MessaggioErrore
                    Return False
                End If
                DB.SalvainSyncBOX(NT.Sistema, "so_tables", tablename, 0)
                Return True
            Catch ex As Exception
                ErrorN4.Message = ex.Message
                Return False
            End Try
        End Function
        Public Function GetNewIND(tablename As String) As Single
            Return DB.RecuperaIND(tablename, NT.Sistema)

        End Function
        ''' <summary>
        ''' After the field is saved, it is recorded in the sync box under so_fields with the key
        ''' "*" &amp; table &amp; "|" &amp; field; table orders and field total give
        ''' "*orders|total".
        ''' </summary>
        Public Function FieldCreate(tablename As String, fieldname As String, fieldtype As FieldType) As Boolean
            Try
                If Not DB.SalvaCampo(New CDati.CCampo(fieldname, tablename, fieldtype), NT.Sistema, Errore, True, False, False) Then
                    ErrorN4.Message = Errore.MessaggioErrore
                    Return False
                End If
                DB.SalvainSyncBOX(NT.Sistema, "so_fields", "*" & tablename & "|" & fieldname, 0)
                Return True
            Catch ex As Exception
                ErrorN4.Message = ex.Message
                Return False
            End Try
        End Function
        Public Function FieldExists(tablename As String, fieldname As String) As Boolean
            Return DB.EsisteCampo(tablename, fieldname, NT.Sistema)
        End Function
        Public Function TableExists(tablename As String) As Boolean
            Return DB.EsisteTabella(tablename, NT.Sistema)

        End Function

        ''' <summary>
        ''' Updates DB.Costanti first. A key not seen before is also inserted into so_constant,
        ''' stamped with the current user and NT.NTID. Then the UPDATE runs for every call, so
        ''' existing keys get their stored value and tid refreshed too. The key's gguids are queued
        ''' to the sync box afterwards, and all errors end up only in ErrorN4.Message.
        ''' </summary>
        Public Sub SetParam(key As String, value As Object)
            Try
                Dim expression As String = ""

                If DB.Costanti.ContainsKey(key) Then
                    DB.Costanti.Item(key) = value
                Else
                    DB.Costanti.Add(key, value)

                    Dim gguid As String = Guid.NewGuid.ToString

                    Dim sql As String = "INSERT INTO so_constant("
                    sql &= "gguid,"
                    sql &= "tid,"
                    sql &= "eli,"
                    sql &= "arc,"
                    sql &= "ut,"
                    sql &= "uta,"
                    sql &= "exp,"
                    sql &= "gguidp,"
                    sql &= "ind,"
                    sql &= "tap,"
                    sql &= "dsp,"
                    sql &= "dsc,"
                    sql &= "dsq1,"
                    sql &= "dsq2,"
                    sql &= "utc,"
                    sql &= "tidc,"
                    sql &= "constantdescription,"
                    sql &= "constantkey,"
                    sql &= "constantvalue,"
                    ' Drops the trailing comma from the column list and closes it, so
                    ' "...constantvalue," becomes "...constantvalue)". The same step closes the
                    ' VALUES list below.
                    sql = Mid(sql, 1, Len(sql) - 1) & ")"
                    sql &= " VALUES('" & Guid.NewGuid.ToString & "',"
                    sql &= NT.NTID & ","
                    sql &= "0,"
                    sql &= "0,"
                    sql &= "'" & NT.Sistema.NomeUtente & "',"
                    sql &= "'',"
                    sql &= "'',"
                    sql &= "'',"
                    sql &= "0,"
                    sql &= "'',"
                    sql &= "'',"
                    sql &= "'',"
                    sql &= "'0',"
                    sql &= "0,"
                    sql &= "'" & NT.Sistema.NomeUtente & "',"
                    sql &= NT.NTID & ","
                    sql &= "'',"
                    sql &= "'" & NT.CONVAP(key) & "',"
                    sql &= "'" & NT.CONVAP(value) & "',"
                    sql = Mid(sql, 1, Len(sql) - 1) & ")"
                    NT.Sistema.EseguiSQL(sql, Errore, "81A")

                End If

                ' value.ToString throws when value is Nothing; the Catch then stores the message,
                ' and the sync and editor reload steps are skipped.
                expression = "UPDATE so_constant SET tid=" & NT.NTID & ",constantvalue='" & NT.CONVAP(value.ToString) & "' WHERE constantkey='" & NT.CONVAP(key) & "'"
                NT.Sistema.EseguiSQL(expression, Errore, "271A")

                DB.SalvaMultiInSyncBox(NT.Sistema, "so_constant", "SELECT gguid FROM  so_constant  WHERE constantkey='" & NT.CONVAP(key) & "'", 0)

                ' The constants editor is reloaded only while FM.PaginaOpzioni exists, so an open
                ' options page shows the new value.
                If Not IsNothing(FM.PaginaOpzioni) Then FM.PaginaOpzioni.CEditorCostanti1.CaricaCostanti(Errore)
            Catch ex As Exception
                ErrorN4.Message = ex.Message
            End Try
        End Sub
        ''' <summary>
        ''' Reads only the in-memory DB.Costanti, so a key present in so_constant but not loaded
        ''' there returns Nothing.
        ''' </summary>
        Public Function GetParam(key As String) As Object
            If DB.Costanti.ContainsKey(key) Then
                Return DB.Costanti.Item(key)
            Else
                Return Nothing
            End If

        End Function
        ''' <summary>
        ''' An empty string returns True without touching CN. Otherwise the command runs through
        ''' ExecuteReader, and the reader is closed before returning; only success or failure
        ''' reaches the caller.
        ''' </summary>
        Public Function SetSql(sql As String) As Boolean
            ' Cleared first so that a message from an earlier failed call does not survive a
            ' success.
            ErrorN4.Message = ""
            Try
                If sql = "" Then Return True
                Dim command As OleDb.OleDbCommand = CN.CreateCommand()
                command.CommandText = sql
                Dim ff As OleDb.OleDbDataReader = command.ExecuteReader
                ff.Close()
                Dim a = ff.RecordsAffected
            Catch ex As Exception
                ErrorN4.Message = ex.Message
                Return False
            End Try
            Return True
        End Function

        ''' <summary>
        ''' Returns a filled DataTable, or Nothing on any failure rather than an empty table.
        ''' AddWithKey brings primary-key information from the source into the table's schema.
        ''' </summary>
        Public Function GetSql(sql As String) As DataTable
            ErrorN4.Message = ""
            Dim DTABLE As New DataTable
            Dim _DA As System.Data.OleDb.OleDbDataAdapter
            Try
                Dim _CMD As New OleDb.OleDbCommand
                _CMD = New OleDb.OleDbCommand(sql, CN)
                _CMD.CommandType = CommandType.Text
                _DA = New System.Data.OleDb.OleDbDataAdapter(_CMD)
                _DA.MissingSchemaAction = MissingSchemaAction.AddWithKey
                _DA.Fill(DTABLE)
            Catch ex As Exception
                ErrorN4.Message = ex.Message
                Return Nothing
            End Try

            Return DTABLE
        End Function
    End Class

    ''' <summary>
    ''' Read-only accessors for NT.Sistema settings and the host's dialogs and messages.
    ''' </summary>
    Public Class CProgram
        Sub New()
        End Sub
        Public Function keyai() As String
            Return NT.Sistema.ChiaveAI
        End Function
        Public Function modelai() As String
            Return NT.Sistema.ModelloAI


        End Function
        Public Function servicesai() As String
            Return NT.Sistema.ServiziAI
        End Function
        Public Function Language() As String
            Return NT.Lingua
        End Function
        Public Function SoftwareVersion() As String
            Return Application.ProductVersion
        End Function

        Public Function UserName() As String
            Return NT.Sistema.NomeUtente
        End Function
        Public Function UserIsAdmin() As Boolean
            Return NT.Sistema.OpzioniAdmin
        End Function
        Public Function UserIsBase() As Boolean
            Return NT.Sistema.OpzioniBase
        End Function
        Public Function UserCategories() As Double
            Return NT.Sistema.CategoriaUtente
        End Function
        ''' <summary>
        ''' Does nothing when FM is Nothing; otherwise failures are shown to the user, not returned.
        ''' </summary>
        Public Sub RefreshSection(tablename As String)
            If Not IsNothing(FM) Then
                If Not FM.ForzaAggiornaAnagrafica(tablename, Errore) Then FM.VisualizzaErrore(Errore.MessaggioErrore)
            End If
        End Sub
        ''' <summary>
        ''' Returns the chosen path, or "" when the dialog is cancelled or no name was chosen.
        ''' OpenFileDialog below follows the same rule.
        ''' </summary>
        Public Function SaveFileDialog(title As String, filter As String, filename As String) As String
            Dim SF As New System.Windows.Forms.SaveFileDialog
            SF.Filter = filter
            SF.Title = title
            SF.FileName = filename
            If SF.ShowDialog = DialogResult.OK And SF.FileName <> "" Then
                Return SF.FileName
            Else
                Return ""
            End If
        End Function

        Public Function OpenFileDialog(title As String, filter As String, filename As String) As String
            Dim [OF] As New System.Windows.Forms.OpenFileDialog
            [OF].Filter = filter
            [OF].Title = title
            [OF].FileName = filename
            If [OF].ShowDialog = DialogResult.OK And [OF].FileName <> "" Then
                Return [OF].FileName
            Else
                Return ""
            End If
        End Function
        Public Sub ShowError(message As String)
            FM.VisualizzaErrore(message)
        End Sub
        Public Sub ShowConfirm(message As String)
            FM.VisualizzaConferma(message)
        End Sub
        Public Sub ShowWarning(message As String)
            FM.VisualizzaWarning(message)
        End Sub
        Public Function Path() As String
            Return NT.PercorsoProgramma
        End Function

        Public Function PathTemp() As String
            Return NT.PercorsoTemp
        End Function

        Public Sub CleanPathTemp()
            NT.SvuotaTEMP()
        End Sub
        ''' <summary>
        ''' Wraps the detail returned by FM.AggiungiDettaglioMobile in a CDetail. Errors are written
        ''' to the caller's gerror, which therefore must not be Nothing, and ErrorN4 is not touched.
        ''' </summary>
        Public Function CreateDetail(tablename As String, gguid As String, gerror As CError) As CDetail
            Try
                Dim detail1 As IDettaglio = FM.AggiungiDettaglioMobile(tablename, gguid, Errore)
                If IsNothing(detail1) Then
                    gerror.Message = Errore.MessaggioErrore
                    Return Nothing
                End If
                Return New CDetail With {
                    .Dettaglio = detail1
                }
            Catch ex As Exception
                gerror.Message = ex.Message
                Return Nothing

            End Try
        End Function
    End Class

    ''' <summary>
    ''' Carries caller data in PayLoad. CallExecute raises Execute with the same instance, so the
    ''' handler reads the PayLoad that was filled before the item was added.
    ''' </summary>
    Public Class PopupEvent
        Public Event Execute(Sender As PopupEvent)
        Public PayLoad As New Dictionary(Of String, Object)

        Public Sub CallExecute()
            RaiseEvent Execute(Me)
        End Sub

    End Class

    ''' <summary>
    ''' Tabella is Friend, so only code in the same assembly can set or read it.
    ''' </summary>
    Public Class CTableView
        Friend Tabella As CTabella
    End Class

    ''' <summary>
    ''' Dettaglio is set by Program.CreateDetail. Every member dereferences it, so a CDetail whose
    ''' Dettaglio was never assigned throws on first use.
    ''' </summary>
    Public Class CDetail
        Friend Dettaglio As IDettaglio
        Public Function Label() As String
            Return Dettaglio.Etichetta
        End Function

        Public Sub ShowConfirm(message As String)
            Dettaglio.VisualizzaConferma(message)
        End Sub
        Public Sub ShowError(message As String)
            Dettaglio.VisualizzaErrore(message)
        End Sub
        ''' <summary>
        ''' Produces the print gguidprint for this detail as a TextControl, switches it to page view
        ''' for the PDF save, then back to normal view. Failures are shown through
        ''' FM.VisualizzaErrore and return False. If Save throws, the control stays in page view.
        ''' </summary>
        Public Function SavePDF(gguidprint As String, pathfile As String) As Boolean
            Try
                Dim wstamp As New Dictionary(Of String, Object)
                Dim stamp As New CStampa

                Dim Mssg As TXTextControl.TextControl = stamp.Stampa(NT.Sistema, gguidprint, Dettaglio, wstamp, False, Errore, True)
                If IsNothing(Mssg) Then
                    FM.VisualizzaErrore(Errore.MessaggioErrore)
                    Return False
                End If

                Mssg.ViewMode = TXTextControl.ViewMode.PageView
                Mssg.Save(pathfile, TXTextControl.StreamType.AdobePDF)
                Mssg.ViewMode = TXTextControl.ViewMode.Normal

            Catch ex As Exception
                FM.VisualizzaErrore(ex.Message)
                Return False
            End Try

            Return True
        End Function
        Public Property MODATT As Boolean
            Set(value As Boolean)
                Dettaglio.MODATT = value
            End Set
            Get
                Return Dettaglio.MODATT
            End Get
        End Property
        Public Function GGUID() As String
            Return Dettaglio.GGUID
        End Function
        Public Sub ChangeValueSubTable(fieldname As String, gguidrow As String)
            NT.CambioValoreSottoTabellaDettaglio(Dettaglio, fieldname, gguidrow)
        End Sub

        ''' <summary>
        ''' Default property, so detail("total") reads or writes ElencoCampi("total")(False).
        ''' </summary>
        Default Public Property FieldValue(fieldname As String) As Object
            Get
                Return Dettaglio.ElencoCampi(fieldname)(False)
            End Get
            Set(value As Object)
                Dettaglio.ElencoCampi(fieldname)(False) = value
            End Set
        End Property
        Public Function AddDataRow(tablename As String) As DataRow
            Return Dettaglio.AggiungiRigaTabellaAggiuntiva(tablename)
        End Function
        Public Sub RecalcTable(tablename As String)
            ' Looks up tablename in Dettaglio.TabelleAggiuntive and recalculates its expressions,
            ' with any error left in Errore.
            Dettaglio.TabelleAggiuntive.Item(tablename).ForzaRicalcoloEspressioni(Errore)
        End Sub
        ''' <summary>
        ''' Passes the existing Dettaglio back to FM.AggiungiDettaglioMobile with False, instead of
        ''' creating a new one as CreateDetail does.
        ''' </summary>
        Public Sub Show()
            FM.AggiungiDettaglioMobile(Dettaglio, Errore, False)
        End Sub
    End Class

    ''' <summary>
    ''' Conversions, grid-layout storage, messages and the popup menu helpers.
    ''' </summary>
    Public Class CUtility
        Sub New()
        End Sub
    ''' <summary>
    ''' The Using block disposes the print tool once the modal preview window is closed.
    ''' </summary>
    Public Sub PreviewReport(Report As DevExpress.XtraReports.UI.XtraReport)
        Using WReportPrintTool As New DevExpress.XtraReports.UI.ReportPrintTool(Report)
            ' Invoke the Print Preview window.
            WReportPrintTool.ShowPreviewDialog()
        End Using

    End Sub
    Public Function ScaleImage(image As System.Drawing.Image, width As Integer, height As Integer, Optional backgroundwhite As Boolean = False) As Bitmap
            Return NT.ScalaImmagine(image, height, width, backgroundwhite)
        End Function
        Public Function ImageType(image As System.Drawing.Image) As System.Drawing.Imaging.ImageFormat
            Return NT.TipoImmagine(image)

        End Function
        ''' <summary>
        ''' Evaluates an NCalc expression with NoCache, so the parsed form is not reused between
        ''' calls. The result always holds expression and error. evaluate is added only on success,
        ''' and messageerror only on failure; "2 + 3 * 4" gives evaluate 14 and error False.
        ''' </summary>
        Public Function ResolveExpression(expression As String) As Dictionary(Of String, Object)

            Dim Ritorno As New Dictionary(Of String, Object)
            Ritorno.Add("expression", expression)
            Try
                Dim exp As New Expression(expression)
                exp.Options = EvaluateOptions.NoCache
                Ritorno.Add("evaluate", exp.Evaluate())
                Ritorno.Add("error", False)
            Catch ex As Exception
                Ritorno.Add("error", True)
                Ritorno.Add("messageerror", ex.Message)
                Return Ritorno
            End Try
            Return Ritorno

        End Function
        Public Function Tid() As Double
            Return NT.NTID
        End Function
        Public Function TidToDate(tid As Double) As DateTime
            Return NT.NumToTid(tid, False)
        End Function
        ''' <summary>
        ''' DBNull gives 0, and Nothing also gives 0 through CDbl. A non-numeric string throws
        ''' InvalidCastException to the caller.
        ''' </summary>
        Public Function DBNullNumber(value As Object) As Double
            If IsDBNull(value) Then
                Return 0
            End If
            Return CDbl(value)
        End Function
        ''' <summary>
        ''' DBNull gives ""; any other value, including Nothing, is returned through implicit string
        ''' conversion.
        ''' </summary>
        Public Function DBNullString(value As Object) As String
            If IsDBNull(value) Then
                Return ""
            End If
            Return value
        End Function
        Public Function DateToTid(datevalue As DateTime) As Double
            Return NT.TidToNum(datevalue)
        End Function
        ''' <summary>
        ''' Sql_DateR replaces each single quote in NT.NDATASQL's output with #, so '...' becomes
        ''' #...#. Sql_DateW returns the output unchanged.
        ''' </summary>
        Public Function Sql_DateR(datevalue As DateTime) As String
            Return Replace(NT.NDATASQL(datevalue, NT.Sistema.TipoDB), "'", "#")
        End Function
        Public Function Sql_DateW(datevalue As DateTime) As String
            Return NT.NDATASQL(datevalue, NT.Sistema.TipoDB)
        End Function
        ''' <summary>
        ''' The same NT.CONVAP call that SetParam applies to the key and value before quoting them
        ''' in SQL.
        ''' </summary>
        Public Function Sql_Quote(value As String) As String
            Return NT.CONVAP(value)
        End Function
        ''' <summary>
        ''' Export errors are copied into the caller's gerror, and False is returned.
        ''' </summary>
        Public Function ExportDatagrid(gridcontrol As DevExpress.XtraGrid.GridControl, reportname As String, gerror As CError) As Boolean
            If Not NT.EsportaGriglia(gridcontrol, Errore, reportname) Then
                gerror.Message = Errore.MessaggioErrore
                Return False
            End If
            Return True
        End Function

        ''' <summary>
        ''' Stored keys have the form name|..., and only the part before the first | is compared
        ''' with LCase(key). The stored part is compared as is, so it must already be lowercase to
        ''' match. The first match wins, its columns come back as dictionaries with NC, IN, VS, WD
        ''' and SO, and Nothing is returned when no key matches.
        ''' </summary>
        Public Function LoadGridShape(key As String) As List(Of Dictionary(Of String, Object))
            Dim ShapeGrid As New JArray
            Dim foundgrid As Boolean = False
            Dim listkey As New List(Of String)(NT.Sistema.FormeGriglie.Keys)
            For Each CC As String In listkey
                If Split(CC, "|")(0) = LCase(key) Then
                    ShapeGrid = NT.Sistema.FormeGriglie.Item(CC)
                    foundgrid = True
                    Exit For
                End If
            Next

            If foundgrid Then
                Dim RisultatoFunzione As New List(Of Dictionary(Of String, Object))
                For Each Cc As JObject In ShapeGrid
                    Dim app As New Dictionary(Of String, Object)
                    RisultatoFunzione.Add(app)
                    app.Add("NC", Cc.Item("NC").ToString)
                    app.Add("IN", CInt(Cc.Item("IN")))
                    app.Add("VS", CInt(Cc.Item("VS")))
                    app.Add("WD", CInt(Cc.Item("WD")))
                    app.Add("SO", CInt(Cc.Item("SO")))
                Next
                Return RisultatoFunzione
            Else
                Return Nothing
            End If

        End Function
        ''' <summary>
        ''' Converts the caller's list into a JArray and replaces the first entry whose name matches
        ''' regardless of case, marking that key in FormeGriglieDaSalvare. With no match, a new key
        ''' LCase(key) &amp; "|" is added and marked; key "Orders" becomes "orders|".
        ''' </summary>
        Public Sub SaveGridShape(shapegrid As List(Of Dictionary(Of String, Object)), key As String)
            Dim NewShapeGrid As New JArray
            For Each CC As Dictionary(Of String, Object) In shapegrid
                Dim row As New JObject
                row.Add("NC", CStr(CC.Item("NC")))
                row.Add("IN", CInt(CC.Item("IN")))
                row.Add("VS", CInt(CC.Item("VS")))
                row.Add("WD", CInt(CC.Item("WD")))
                row.Add("SO", CInt(CC.Item("SO")))
                NewShapeGrid.Add(row)
            Next
            Dim Present As Boolean = False
            ' The keys are copied into a list first, so FormeGriglie can be assigned inside the
            ' loop while the copy is iterated.
            Dim listkey As New List(Of String)(NT.Sistema.FormeGriglie.Keys)
            For Each CC As String In listkey
                If LCase(Split(CC, "|")(0)) = LCase(key) Then
                    NT.Sistema.FormeGriglie.Item(CC) = NewShapeGrid
                    Present = True
                    NT.Sistema.FormeGriglieDaSalvare.Add(CC)
                    Exit For
                End If
            Next

            If Not Present Then
                NT.Sistema.FormeGriglie.Add(LCase(key) & "|", NewShapeGrid)
                NT.Sistema.FormeGriglieDaSalvare.Add(LCase(key) & "|")
            End If

        End Sub
        ''' <summary>
        ''' ViewError, ViewConfirm and ViewWarning do nothing when FM is Nothing, unlike CProgram's
        ''' Show methods, which call FM directly.
        ''' </summary>
        Public Sub ViewError(message As String)
            If Not IsNothing(FM) Then
                FM.VisualizzaErrore(message)
            End If

        End Sub
        Public Sub ViewConfirm(message As String)
            If Not IsNothing(FM) Then
                FM.VisualizzaConferma(message)
            End If

        End Sub

        Public Sub ViewWarning(message As String)
            If Not IsNothing(FM) Then
                FM.VisualizzaWarning(message)
            End If


        End Sub

        Public Function Translate(key As String) As String
            Return NT.TR(key)
        End Function
        Public Function TranslateDB(key As String) As String
            Return NT.TRD(key)
        End Function

        ''' <summary>
        ''' Start of each popup build: reset, then add entries with Popup_additem, then Popup_show.
        ''' </summary>
        Public Sub Popup_reset()
            If Not IsNothing(FM) Then
                FM.ResettaPopMenu()
            End If

        End Sub
        ''' <summary>
        ''' The item's tag is the array {Sender, SubEvent}, and PremoBottonePOP reads index 1 of it
        ''' to find the PopupEvent to raise.
        ''' </summary>
        Public Sub Popup_additem(Title As String, Icon As System.Drawing.Image, Sender As Object, SubEvent As PopupEvent)
            If Not IsNothing(FM) Then
                Dim temp As DevExpress.XtraBars.BarItem = FM.AggiungiVocePopMenu(Title, New Object() {Sender, SubEvent}, Icon, True)
                AddHandler temp.ItemClick, AddressOf PremoBottonePOP
            End If
        End Sub

        ''' <summary>
        ''' e.Item.Tag(1) is the SubEvent stored by Popup_additem, so a click runs that PopupEvent's
        ''' Execute handlers.
        ''' </summary>
        Private Sub PremoBottonePOP(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs)
            Dim ev As PopupEvent = e.Item.Tag(1)
            ev.CallExecute()

        End Sub
        ''' <summary>
        ''' Adds the collected FM.BottoniMenuPop items to FM.PM and shows them at Position; with
        ''' zero items, nothing is shown.
        ''' </summary>
        Public Sub Popup_show(Position As Point)
            If Not IsNothing(FM) Then
                If FM.BottoniMenuPop.Count > 0 Then
                    FM.PM.AddItems(FM.BottoniMenuPop.ToArray)
                    FM.PM.ShowPopup(Position)

                End If

            End If
        End Sub
    End Class
    ''' <summary>
    ''' Message is Nothing until an error is set, except after SetSql or GetSql, which reset it to
    ''' "".
    ''' </summary>
    Public Class CError
        Public Property Message As String
    End Class

End Class
