' Exposes host session data and table contents to MoonSharp Lua scripts. Program reads the current
' user, owner, permission category and the current account's databases from NT. TableView wraps a
' grid-bound CTabella so scripts can toggle its buttons and column editing, add and remove rows,
' refresh the grid and show messages. DataTable offers the same row helpers over a plain
' System.Data.DataTable, and DataSync only carries a list of string lists. Rows reach scripts as
' CLUA.DataRow wrappers whose Riga is the live System.Data.DataRow, so a wrapper returned by
' getrows can be passed back to deletedatarow to remove that same row.
Imports System.IO
Imports DevExpress.Spreadsheet
Imports DevExpress.XtraBars
Imports DevExpress.XtraEditors
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Grid
Imports MoonSharp.Interpreter
Imports NCalc
Imports Newtonsoft
Imports Newtonsoft.Json.Linq
Imports Path = System.IO.Path
Imports SWF = System.Windows.Forms
Imports TXTextControl.Windows.Forms
Imports System.Data.OleDb

Partial Class CLUA

    Partial Class Program

        ''' <summary>
        ''' Both operands are converted to integers and ANDed bitwise, so any shared bit grants
        ''' access: with permission 6 and category 2, 6 And 2 = 2 returns True, while category 1
        ''' gives 0 and returns False.
        ''' </summary>
        Public Function isallowed(permission As Double) As Boolean
            If (permission And NT.Sistema.CategoriaUtente) <> 0 Then Return True
            Return False
        End Function

        ''' <summary>
        ''' Same bit test as isallowed, but against a category mask the caller supplies instead of
        ''' the current user's category.
        ''' </summary>
        Public Function isallowedcategory(permission As Double, categories As Double) As Boolean
            If (permission And categories) <> 0 Then Return True
            Return False
        End Function

        ''' <summary>
        ''' Falls back to the current user's own name when no owner mail is set.
        ''' </summary>
        Public Function getownerusername() As String
            If NT.Sistema.MailPropietario = "" Then Return NT.Sistema.NomeUtente
            Return NT.Sistema.MailPropietario
        End Function

        Public Function getownerid() As Single
            Return NT.Sistema.IDPropietario
        End Function

        Public Function getusername() As String
            Return NT.Sistema.NomeUtente
        End Function

        Public Function getuserid() As Integer
            Return NT.Sistema.IDUtente
        End Function

        ''' <summary>
        ''' Format with "0" drops any fractional digits, and the two Replace calls strip dots and
        ''' commas that a culture's group separator could insert, so 1234 becomes "1234".
        ''' </summary>
        Public Function getstringuserid() As String
            Return Replace(Replace(Format(NT.Sistema.IDUtente, "0"), ".", ""), ",", "")
        End Function


        Public Function listglobalusers() As List(Of String)
            Dim ris As New List(Of String)
            ' Only rows whose eli column is 0 are listed, in the order the query returns them.
            Dim t As System.Data.DataTable = NT.Sistema.Tabella("SELECT * FROM so_users WHERE eli=0")
            For Each r As System.Data.DataRow In t.Rows
                ris.Add(r("username"))
            Next
            Return ris
        End Function

        Public Function listlocalusers() As List(Of String)
            Dim ris As New List(Of String)
            Dim t As System.Data.DataTable = NT.Sistema.Tabella("SELECT * FROM so_localusers WHERE eli=0")
            For Each r As System.Data.DataRow In t.Rows
                ris.Add(r("username"))
            Next
            Return ris
        End Function

        Public Function listnamedatabases() As List(Of String)
            Dim ris As New List(Of String)
            ' Entries follow the order of Sistemi for the active account, so this list and
            ' listpathdatabases line up index by index.
            For Each c As CSistema In NT.AccountMCP(NT.AccountAttuale).Sistemi
                ris.Add(c.NomeSistema)
            Next
            Return ris
        End Function

        Public Function listpathdatabases() As List(Of String)
            Dim ris As New List(Of String)
            For Each c As CSistema In NT.AccountMCP(NT.AccountAttuale).Sistemi
                ris.Add(c.PercorsoDataBase)
            Next
            Return ris
        End Function

    End Class

    ''' <summary>
    ''' Tabella must be assigned before use; most members dereference it without a null check, and
    ''' only update, countrows and getrows guard against Nothing.
    ''' </summary>
    <MoonSharpUserDataAttribute>
    Class TableView

        Public Tabella As CTabella

        Public Sub New()

        End Sub

        Public Function tablename() As String
            Return Tabella.NomeTabella
        End Function

        Public Property enableorder() As Boolean
            Get
                ' The getter reports only the Su button, while the setter below switches Su and
                ' Giu together, so the two are assumed to move in step.
                Return Tabella.AbilitaBottone(CTabella.TipoBottone.Su)
            End Get
            Set(ByVal value As Boolean)
                Tabella.AbilitaBottone(CTabella.TipoBottone.Su) = value
                Tabella.AbilitaBottone(CTabella.TipoBottone.Giu) = value
            End Set
        End Property

        Public Property enableadd As Boolean
            Get
                Return Tabella.AbilitaBottone(CTabella.TipoBottone.Aggiungi)
            End Get
            Set(ByVal value As Boolean)
                Tabella.AbilitaBottone(CTabella.TipoBottone.Aggiungi) = value
            End Set
        End Property

        Public Property enableremove As Boolean
            Get
                Return Tabella.AbilitaBottone(CTabella.TipoBottone.Elimina)
            End Get
            Set(ByVal value As Boolean)
                Tabella.AbilitaBottone(CTabella.TipoBottone.Elimina) = value
            End Set
        End Property

        ''' <summary>
        ''' Uses an exact FieldName match and applies to every matching column; an unknown name
        ''' changes nothing.
        ''' </summary>
        Public Sub enablevalue(fieldname As String, enabled As Boolean)
            For Each column As GridColumn In Tabella.VistaGriglia.Columns
                If column.FieldName = fieldname Then column.OptionsColumn.AllowEdit = enabled
            Next

        End Sub

        ''' <summary>
        ''' Returns Nothing when the table has no detail form; otherwise each call builds a new
        ''' wrapper around the same Dettaglio.
        ''' </summary>
        Public Function dataview() As CLUA.DataView
            If IsNothing(Tabella.Dettaglio) Then Return Nothing
            Dim svd As New CLUA.DataView
            svd.Dettaglio = Tabella.Dettaglio
            Return svd
        End Function

        ''' <summary>
        ''' Messages go to the detail form when one exists, otherwise to FM; showerror and
        ''' showwarning route the same way.
        ''' </summary>
        Public Sub showconfirm(message As String)
            If Not IsNothing(Tabella.Dettaglio) Then
                Tabella.Dettaglio.VisualizzaConferma(message)
            Else
                FM.VisualizzaConferma(message)
            End If
        End Sub

        Public Sub showerror(message As String)
            If Not IsNothing(Tabella.Dettaglio) Then
                Tabella.Dettaglio.VisualizzaErrore(message)
            Else
                FM.VisualizzaErrore(message)
            End If
        End Sub

        Public Sub showwarning(message As String)
            If Not IsNothing(Tabella.Dettaglio) Then
                Tabella.Dettaglio.VisualizzaWarning(message)
            Else
                FM.VisualizzaWarning(message)
            End If
        End Sub

        Public Sub update()
            If Not IsNothing(Tabella) Then
                ' The data source is reassigned to itself between BeginDataUpdate and
                ' EndDataUpdate so the view refreshes in one batch, and then the table's
                ' expressions are recomputed.
                Tabella.VistaGriglia.BeginDataUpdate()
                Tabella.Griglia.DataSource = Tabella.Griglia.DataSource
                Tabella.VistaGriglia.EndDataUpdate()
                Tabella.ForzaRicalcoloEspressioni(Errore)
            End If
        End Sub

        ''' <summary>
        ''' Counts every entry in Rows, including rows whose state is Deleted, unlike
        ''' DataTable.countrows.
        ''' </summary>
        Public Function countrows() As Single
            If IsNothing(Tabella) Then Return 0
            Dim c As Integer = 0
            For Each r As System.Data.DataRow In Tabella.TabellaDati.Rows
                c += 1
            Next
            Return c
        End Function

        Public Function getrows() As List(Of CLUA.DataRow)
            Dim rows As New List(Of CLUA.DataRow)
            If Not IsNothing(Tabella) Then
                For Each row As System.Data.DataRow In Tabella.TabellaDati.Rows
                    ' These wrappers get tablename from the DataTable's TableName and leave tview
                    ' unset, whereas adddatarow uses NomeTabella and sets tview.
                    Dim r As New CLUA.DataRow
                    r.tablename = Tabella.TabellaDati.TableName
                    r.Riga = row
                    rows.Add(r)
                Next
            End If
            Return rows
        End Function

        Public Function deletedatarow(row As CLUA.DataRow) As Boolean
            Try
                ' A copy is kept only when the table has a gguid column and the row's value is
                ' longer than 6 characters. For example, "ABC" is removed without a record. The
                ' values are copied into a fresh NewRow because Rows.Remove detaches the original
                ' row.
                If Tabella.TabellaDati.Columns.Contains("gguid") AndAlso (row.Riga("gguid").ToString() <> "" And Len(row.Riga("gguid").ToString()) > 6) Then
                    Dim r As System.Data.DataRow = Tabella.TabellaDati.NewRow
                    r.ItemArray = row.Riga.ItemArray
                    Tabella.RigheEliminate.Add(r)
                End If
                ' Any exception, such as a row that is not in this table, makes the method return
                ' False.
                Tabella.TabellaDati.Rows.Remove(row.Riga)
            Catch ex As Exception
                Return False
            End Try
            Return True
        End Function

        Public Function adddatarow() As CLUA.DataRow
            Dim t As System.Data.DataTable = Tabella.TabellaDati
            Dim r As New CLUA.DataRow
            r.tview = Me
            r.tablename = Tabella.NomeTabella
            ' The empty row comes from DB.AggiungiRigaVuota. The columns below are filled only
            ' when present: a new short gguid, the creating user name, an NTID value, NN set to
            ' True and CC set to 0.
            r.Riga = DB.AggiungiRigaVuota(NT.Sistema, t, Errore)
            If t.Columns.Contains("gguid") Then r.Riga("gguid") = DB.GGUIDCORTO()
            If t.Columns.Contains("utc") Then r.Riga("utc") = NT.Sistema.NomeUtente
            If t.Columns.Contains("tidc") Then r.Riga("tidc") = NT.NTID()
            If t.Columns.Contains("NN") Then r.Riga("NN") = True
            If t.Columns.Contains("CC") Then r.Riga("CC") = 0

            ' Adding a row also turns on the grid's auto-filter row.
            Tabella.VistaGriglia.OptionsView.ShowAutoFilterRow = True
            Return r
        End Function

    End Class

    ''' <summary>
    ''' Holds a list of string lists, exposed to scripts through the datalist property.
    ''' </summary>
    <MoonSharpUserDataAttribute>
    Class DataSync

        Public ListaDati As List(Of List(Of String)) = Nothing
        Public Sub New()

        End Sub

        Public Property datalist As List(Of List(Of String))
            Get
                Return ListaDati
            End Get
            Set(ByVal value As List(Of List(Of String)))
                ListaDati = value
            End Set
        End Property

    End Class

    ''' <summary>
    ''' Unlike TableView, this wrapper has no grid and no RigheEliminate, so deleted rows are not
    ''' recorded anywhere.
    ''' </summary>
    <MoonSharpUserDataAttribute>
    Class DataTable

        Public Tabella As System.Data.DataTable = Nothing
        Public Sub New()

        End Sub

        Public Function deletedatarow(row As CLUA.DataRow) As Boolean
            Try
                ' Remove detaches the row outright; a row from another table or a missing Tabella
                ' makes the method return False.
                Tabella.Rows.Remove(row.Riga)
            Catch ex As Exception
                Return False
            End Try
            Return True
        End Function

        ''' <summary>
        ''' Fills the same columns as TableView.adddatarow, but leaves tview unset and does not
        ''' touch any grid.
        ''' </summary>
        Public Function adddatarow() As CLUA.DataRow
            Dim r As New CLUA.DataRow
            r.tablename = Tabella.TableName
            r.Riga = DB.AggiungiRigaVuota(NT.Sistema, Tabella, Errore)
            If Tabella.Columns.Contains("gguid") Then r.Riga("gguid") = DB.GGUIDCORTO()
            If Tabella.Columns.Contains("utc") Then r.Riga("utc") = NT.Sistema.NomeUtente
            If Tabella.Columns.Contains("tidc") Then r.Riga("tidc") = NT.NTID()
            If Tabella.Columns.Contains("NN") Then r.Riga("NN") = True
            If Tabella.Columns.Contains("CC") Then r.Riga("CC") = 0
            Return r
        End Function

        Public Function countrows() As Single
            If IsNothing(Tabella) Then Return 0
            Dim count As Single = 0
            For Each r As System.Data.DataRow In Tabella.Rows
                ' Rows marked with Delete but not yet accepted stay in Rows with state Deleted, so
                ' they are skipped here. Rows taken out by Rows.Remove are already gone.
                If r.RowState <> DataRowState.Deleted Then count += 1
            Next
            Return count
        End Function

        Public Function getrows() As List(Of CLUA.DataRow)
            Dim rows As New List(Of CLUA.DataRow)
            If Not IsNothing(Tabella) Then
                For Each row As System.Data.DataRow In Tabella.Rows
                    ' The same Deleted filter as countrows keeps the returned list and the count
                    ' consistent.
                    If row.RowState <> DataRowState.Deleted Then
                        Dim r As New CLUA.DataRow
                        r.tablename = Tabella.TableName
                        r.Riga = row
                        rows.Add(r)
                    End If
                Next
            End If
            Return rows
        End Function

    End Class

End Class
