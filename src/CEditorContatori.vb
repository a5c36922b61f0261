' Edits the counter records of table so_counters in the grid of CTabella6, with name, value and
' mask columns. CaricaContatori sets up the grid and binds the rows where eli=0, ordered by ind.
' Salva validates every row and then writes. In cloud mode it first sends the counters to the
' server through CSincro, empties the local table and re-creates each row. Otherwise it inserts
' only new rows and updates the ones flagged NN. In cloud mode the grid stays hidden until the
' update button runs Aggiorna, which downloads the counters, rebuilds the local table and reloads
' the grid; ContatoriCaricati carries that state between the calls.
Imports DevExpress.XtraBars.Docking2010.Customization
Imports DevExpress.XtraDiagram.Adorners
Imports DevExpress.XtraEditors
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Menu
Imports DevExpress.XtraGrid.Views.Grid
Imports Newtonsoft.Json.Linq
Imports System.Data.SqlClient
Imports System.Globalization

Friend Class CEditorContatori
    Implements IOpzioni
    ''' <summary>
    ''' While False, CaricaContatori hides the grid and the add and delete buttons. It becomes True
    ''' on every load outside cloud mode, and in cloud mode only after Aggiorna has downloaded the
    ''' server data.
    ''' </summary>
    Public ContatoriCaricati As Boolean = False
#Region "Main"

    ''' <summary>
    ''' Reports the grid's pending-change flag. Salva clears that flag only when the save succeeds.
    ''' </summary>
    Public ReadOnly Property MODATT() As Boolean Implements IOpzioni.MODATT
        Get
            If Me.CTabella6.MODATT Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property
    Public Sub New()
        'INIZIALIZZAZIONE
        InitializeComponent()
        Me.BackColor = NT.ColoreSfondo
        CTabella6.Sfondo = NT.ColoreSfondo

    End Sub
    ''' <summary>
    ''' Returns False with errore filled when an exception occurs (code E193), or False when a
    ''' column cannot be created. The columns are built only when the view has none, so later calls,
    ''' such as the one from Aggiorna, only rebind the data.
    ''' </summary>
    Public Function CaricaContatori(ByRef errore As CPocketSell.CErrore) As Boolean
        Try
            ' votoprimo makes sure the update button is added only once per instance, and only in
            ' cloud mode.
            If NT.Sistema.Cloud And votoprimo Then
                votoprimo = False
                CTabella6.AggiungiBottone(NT.TR("UPDATE"), "AGGIORNA", My.Resources.Resources.refresh16)
            End If
            CTabella6.VisualizzaBottone(CTabella.TipoBottone.Su) = False
            CTabella6.VisualizzaBottone(CTabella.TipoBottone.Giu) = False
            CTabella6.ColonneBloccate = True
            CTabella6.VisualizzaBottoniSettaggi = True
            CTabella6.VisualizzaBottoneTabella = False
            CTabella6.VisualizzaBottoneGuida = True
            ' Outside cloud mode the local table is the only source of data, so the grid is always
            ' shown. In cloud mode a message asks the user to press update first.
            If Not NT.Sistema.Cloud Then
                ContatoriCaricati = True
            End If
            If ContatoriCaricati = False Then
                CTabella6.Griglia.Visible = False
                CTabella6.Label1.Text = NT.TR("PRESSUPFORDOWCOUNTER")
                CTabella6.Label1.Dock = DockStyle.Fill
                CTabella6.Label1.Visible = True
                CTabella6.VisualizzaBottone(CTabella.TipoBottone.Aggiungi) = False
                CTabella6.VisualizzaBottone(CTabella.TipoBottone.Elimina) = False
            Else
                CTabella6.Griglia.Visible = True
                CTabella6.Label1.Visible = False
                CTabella6.VisualizzaBottone(CTabella.TipoBottone.Aggiungi) = True
                CTabella6.VisualizzaBottone(CTabella.TipoBottone.Elimina) = True
            End If
            ' The query runs even while the grid is hidden, so the table is bound in both cases.
            Dim tabella As DataTable = NT.Sistema.Tabella("SELECT * FROM so_counters WHERE eli=0 ORDER BY ind")
            Dim col As GridColumn
            If CTabella6.VistaGriglia.Columns.Count = 0 Then
                col = DB.AggiungiColonnaGriglia(NT.Sistema, CTabella6.VistaGriglia, CTabella6, New CDati.CCampo(CDati.TipoCampo.Testo, "gguid", "GGUID", 150, NT.ColoreTestoColonna, NT.ColoreSfondoColonna), False, errore, False)
                If Not IsNothing(col) Then col.ToolTip = ""
                ' Stopping here leaves the columns that were already added in place. A later call
                ' then sees a count above zero and does not try to create them again.
                If IsNothing(col) Then
                    CaricaContatori = False
                    Exit Function
                End If
                col = DB.AggiungiColonnaGriglia(NT.Sistema, CTabella6.VistaGriglia, CTabella6, New CDati.CCampo(CDati.TipoCampo.Testo, "counterlabel", NT.TR("NAME"), 150, NT.ColoreTestoColonna, NT.ColoreSfondoColonna), True, errore, False)
                If Not IsNothing(col) Then col.ToolTip = ""
                If IsNothing(col) Then
                    CaricaContatori = False
                    Exit Function
                End If
                col = DB.AggiungiColonnaGriglia(NT.Sistema, CTabella6.VistaGriglia, CTabella6, New CDati.CCampo(CDati.TipoCampo.NumeroIntero, "countervalue", NT.TR("COUNTER"), 150, NT.ColoreTestoColonna, NT.ColoreSfondoColonna), True, errore, False)
                If Not IsNothing(col) Then col.ToolTip = ""
                If IsNothing(col) Then
                    CaricaContatori = False
                    Exit Function
                End If
                col = DB.AggiungiColonnaGriglia(NT.Sistema, CTabella6.VistaGriglia, CTabella6, New CDati.CCampo(CDati.TipoCampo.Testo, "countermask", NT.TR("MASK"), 150, NT.ColoreTestoColonna, NT.ColoreSfondoColonna), True, errore, False)
                If Not IsNothing(col) Then col.ToolTip = ""
                If IsNothing(col) Then
                    CaricaContatori = False
                    Exit Function
                End If
            End If
            Dim Tabella2 As DataTable = tabella
            CTabella6.TabellaDati = Tabella2
        Catch ex As Exception
            errore.CodiceErrore = "E193"
            errore.MessaggioErrore = ex.Message
            Return False
        End Try
        Return True
    End Function
    Public Function Salva(ByRef errore As CPocketSell.CErrore) As Boolean Implements IOpzioni.Salva
        ' Closing and posting the active editor pushes a cell edit still in progress into the
        ' DataTable, so the checks below see it.
        CTabella6.VistaGriglia.CloseEditor()
        CTabella6.VistaGriglia.PostEditor()
        errore.Reset()
        Try
            Dim Tabella As DataTable = CTabella6.TabellaDati
            ' When no table is bound there is nothing to save, and the method reports success.
            If IsNothing(Tabella) Then
                Salva = True
                Exit Function
            End If
            ' The checks run over all rows before any write, so an invalid row stops the save with
            ' the database untouched. The row at fault gets CC=1. For example, a value of -3 gives
            ' the message NOCOUNTERNEG and returns False, while a null value is simply turned into
            ' 0.
            For Each riga As DataRow In Tabella.Rows
                If riga.RowState <> DataRowState.Deleted Then
                    If riga("counterlabel").ToString = "" Then
                        riga("CC") = 1
                        errore.MessaggioErrore = NT.TR("ALLCOUNTERNAME")
                        Return False
                    End If
                    If IsDBNull(riga("countervalue")) Then
                        riga("countervalue") = 0
                    End If
                    If riga("countervalue") < 0 Then
                        riga("CC") = 1
                        errore.MessaggioErrore = NT.TR("NOCOUNTERNEG")
                        Return False
                    End If

                End If
            Next
            ' VP holds one pair per non-deleted row, in table order: the original gguid and the
            ' gguid to write. The second loop visits the same rows in the same order, so VP(k)
            ' lines up with its row.
            Dim VP As New List(Of Object())
            Dim k As Integer = 0

            If NT.Sistema.Cloud Then
                Dim pacco As New List(Of Object)
                For Each riga As DataRow In Tabella.Rows
                    If riga.RowState <> DataRowState.Deleted Then
                        Dim contatore As New Dictionary(Of String, Object)
                        If (riga("gguid") = "" Or Len(riga("gguid")) = 6) Then
                            Dim NG As String = Guid.NewGuid.ToString
                            VP.Add(New Object() {riga("gguid").ToString, NG})
                            riga("gguid") = NG
                        Else
                            VP.Add(New Object() {riga("gguid").ToString, riga("gguid").ToString})
                        End If
                        contatore.Add("gguid", riga("gguid").ToString)
                        ' The server's tid is taken from the local tidserver column.
                        contatore.Add("tid", riga("tidserver"))
                        contatore.Add("countervalue", riga("countervalue"))
                        contatore.Add("countermask", riga("countermask"))
                        contatore.Add("counterlabel", riga("counterlabel"))
                        pacco.Add(contatore)
                        riga("gguid") = VP(VP.Count - 1)(0)
                    End If
                Next
                ' With no rows the server is not called. The local delete below still runs.
                If pacco.Count > 0 Then
                    Dim WS As New CSincro
                    ' If sending fails, the method returns before the local delete, so the local
                    ' table keeps its previous content.
                    If WS.InviaContatori(NT.AccountMCP(NT.AccountAttuale), NT.Sistema, pacco, errore) = False Then
                        Return False
                    End If
                End If
                ' In cloud mode the whole local table is emptied here, and every non-deleted row
                ' is re-inserted below. Deleted rows disappear this way.
                If NT.Sistema.EseguiSQL("DELETE FROM so_counters", errore, "210", False) = False Then Return False
            End If

            ' Outside cloud mode, only new rows are inserted, as bare records with just gguid,
            ' ind, utc and tidc, and flagged NN. Other rows are written only when NN is already
            ' True. In cloud mode every row is inserted again, using the gguid from VP(k).
            For Each riga As DataRow In Tabella.Rows
                If riga.RowState <> DataRowState.Deleted Then
                    'l gguid è solo quello da scrivere in locale e quello ottenuto da MCP
                    If NT.Sistema.Cloud = False Then
                        If (riga("gguid") = "" Or Len(riga("gguid")) = 6) Then
                            riga("NN") = True
                            Dim NG As String = Guid.NewGuid.ToString()
                            If NT.Sistema.EseguiSQL("INSERT INTO so_counters(gguid,ind,utc,tidc) VALUES ('" & NG & "'," & riga("ind") & ",'" & NT.CONVAP(NT.Sistema.NomeUtente) & "'," & NT.NTID & ")", errore, "207", False) = False Then
                                Return False
                            End If
                            riga("gguid") = NG
                        End If
                    Else
                        riga("NN") = True
                        Dim NG As String = VP(k)(1)
                        If NT.Sistema.EseguiSQL("INSERT INTO so_counters(gguid,ind,utc,tidc) VALUES ('" & NG & "'," & riga("ind") & ",'" & NT.CONVAP(NT.Sistema.NomeUtente) & "'," & NT.NTID & ")", errore, "208", False) = False Then
                            Return False
                        End If
                        riga("gguid") = NG
                    End If
                    ' k advances for every non-deleted row in both modes, but only cloud mode
                    ' reads it.
                    k += 1
                    ' The INSERT creates only the key columns. This UPDATE fills in the rest and
                    ' sets tid to NT.NTID. Text values pass through NT.CONVAP, while numeric
                    ' columns are concatenated as they are.
                    If riga("NN") = True Then
                        Dim Q As String = ""
                        riga("tid") = NT.NTID
                        Q = "UPDATE so_counters SET tid=" & riga("tid") & ","
                        Q += "eli=" & riga("eli").ToString & ","
                        Q += "arc=" & riga("arc").ToString & ","
                        Q += "ind=" & riga("ind").ToString & ","
                        Q += "ut='" & NT.CONVAP(NT.Sistema.NomeUtente) & "',"
                        Q += "uta='" & NT.CONVAP(riga("uta").ToString) & "',"
                        Q += "gguidp='" & NT.CONVAP(riga("gguidp").ToString) & "',"
                        Q += "exp='" & NT.CONVAP(riga("exp").ToString) & "',"
                        Q += "tap='" & NT.CONVAP(riga("tap").ToString) & "',"
                        Q += "dsp='" & NT.CONVAP(riga("dsp").ToString) & "',"
                        Q += "dsc='" & NT.CONVAP(riga("dsc").ToString) & "',"
                        Q += "dsq1=" & riga("dsq1").ToString & ","
                        Q += "dsq2=" & riga("dsq2").ToString & ","
                        Q += "tidserver=" & riga("tidserver").ToString & ","
                        Q += "countervalue=" & riga("countervalue").ToString & ","
                        Q += "countermask='" & NT.CONVAP(riga("countermask").ToString) & "',"
                        Q += "counterlabel='" & NT.CONVAP(riga("counterlabel").ToString) & "' WHERE gguid='" & NT.CONVAP(riga("gguid").ToString) & "'"
                        If NT.Sistema.EseguiSQL(Q, errore, "211", False) = False Then
                            Salva = False
                            Exit Function
                        End If
                        ' After a successful write the row's new and error flags are cleared.
                        riga("NN") = False
                        riga("CC") = 0
                    End If

                End If
            Next
            ' Reloads from the server so the grid shows the server's state. Errors inside Aggiorna
            ' are shown to the user and do not change the result of Salva.
            If NT.Sistema.Cloud Then
                Me.Aggiorna()
            End If

            CTabella6.MODATT = False
        Catch ex As Exception
            ' Statements already executed before the exception are not undone here.
            errore.CodiceErrore = "E194"
            errore.MessaggioErrore = ex.Message
            Salva = False
            Exit Function
        End Try
        Salva = True
        Exit Function
    End Function
#End Region
#Region "Funzioni"
    ''' <summary>
    ''' True until the first cloud-mode load adds the update button.
    ''' </summary>
    Private votoprimo As Boolean = True
    ''' <summary>
    ''' First unbinds the grid, then downloads the counters. A Nothing result shows the error and
    ''' leaves the local table unchanged. After the delete, each item is inserted with ind equal to
    ''' its position, so three items get ind 0, 1 and 2. An item whose tid or countervalue cannot be
    ''' read as a Long stops the loop, and the items before it stay inserted.
    ''' </summary>
    Private Sub Aggiorna()
        CTabella6.TabellaDati = Nothing
        Dim WS As New CSincro
        Dim Conta As JArray = WS.RecuperaContatori(NT.AccountMCP(NT.AccountAttuale), NT.Sistema, Errore)
        If IsNothing(Conta) Then
            FM.VisualizzaErrore(Errore.MessaggioErrore)
            Exit Sub
        End If
        If NT.Sistema.EseguiSQL("DELETE FROM so_counters", Errore, "219", False) = False Then
            FM.VisualizzaErrore(Errore.MessaggioErrore)
            Exit Sub
        End If
        Dim interrogazione As String = ""
        Dim c As Integer = 0
        For Each itm As JObject In Conta
            Dim tidServer As Long
            Dim valoreContatore As Long
            Try
                tidServer = itm.Value(Of Long)("tid")
                valoreContatore = itm.Value(Of Long)("countervalue")
            Catch ex As Exception
                FM.VisualizzaErrore(ex.Message)
                Exit Sub
            End Try
            interrogazione = "INSERT INTO so_counters("
            interrogazione &= "gguid,"
            interrogazione &= "tid,"
            interrogazione &= "eli,"
            interrogazione &= "arc,"
            interrogazione &= "ut,"
            interrogazione &= "uta,"
            interrogazione &= "exp,"
            interrogazione &= "gguidp,"
            interrogazione &= "ind,"
            interrogazione &= "tidserver,"
            interrogazione &= "countervalue,"
            interrogazione &= "countermask,"
            interrogazione &= "counterlabel,"

            interrogazione = Mid$(interrogazione, 1, Len(interrogazione) - 1) + ")"
            interrogazione = interrogazione + " VALUES('" & NT.CONVAP(itm("gguid").ToString) & "',"
            ' The local tid is the current NT.NTID, while the server's tid goes into tidserver.
            interrogazione = interrogazione & NT.NTID & ","
            interrogazione = interrogazione & "0,"
            interrogazione = interrogazione & "0,"
            interrogazione = interrogazione & "'" & NT.CONVAP(NT.Sistema.NomeUtente) & "',"
            interrogazione = interrogazione & "'',"
            interrogazione = interrogazione & "'',"
            interrogazione = interrogazione & "'',"
            interrogazione = interrogazione & c.ToString & ","
            ' The numbers are formatted with the invariant culture, so the SQL text does not
            ' depend on the user's regional settings.
            interrogazione = interrogazione & tidServer.ToString(CultureInfo.InvariantCulture) & ","
            interrogazione = interrogazione & valoreContatore.ToString(CultureInfo.InvariantCulture) & ","
            interrogazione = interrogazione & "'" & NT.CONVAP(itm("countermask").ToString) & "',"
            interrogazione = interrogazione & "'" & NT.CONVAP(itm("counterlabel").ToString) & "',"

            interrogazione = Mid$(interrogazione, 1, Len(interrogazione) - 1) + ")"
            If NT.Sistema.EseguiSQL(interrogazione, Errore, "215", False) = False Then
                FM.VisualizzaErrore(Errore.MessaggioErrore)
                Exit Sub
            End If
            c += 1
        Next
        ' The flag is set before reloading, so CaricaContatori shows the grid and the add and
        ' delete buttons.
        ContatoriCaricati = True
        If CaricaContatori(Errore) = False Then
            FM.VisualizzaErrore(Errore.MessaggioErrore)
            Exit Sub
        End If
    End Sub
#End Region
#Region "PutDesigner"
    Private Sub CTabella6_EventoBottonePremuto(sender As Object, e As DevExpress.XtraBars.Docking2010.ButtonEventArgs, Verbo As String) Handles CTabella6.EventoBottonePremuto

        ' Only the AGGIORNA verb, the custom button added in CaricaContatori, is handled here.
        Select Case Verbo
            Case "AGGIORNA"
                Aggiorna()
        End Select
    End Sub
    Private Sub CTabella6_RigaAggiunta(Tabella As CTabella, Riga As DataRow) Handles CTabella6.RigaAggiunta
        ' The new row's ind comes from DB.RecuperaIND. The grid's ORDER BY ind then places the row
        ' by that value.
        Riga("ind") = DB.RecuperaIND("so_counters", NT.Sistema)
    End Sub
    Private Sub CTabella6_PremutoGuida(sender As Object) Handles CTabella6.PremutoGuida
        ' Opens the help link for the key "counter" and shows any error that it returns.
        If NT.LinkRedirect("counter", Errore) = False Then
            FM.VisualizzaErrore(Errore.MessaggioErrore)
        End If
    End Sub
#End Region
End Class
