' Keeps an in-memory table of rows, each with a fresh GUID, two text values and an integer tipo
' column, plus a dictionary that maps each row's GUID to an object array supplied by the caller.
' Callers clear the rows with ResettaTabella, add rows with AggiungiRiga, then call ApplicaTabella
' to show a copy of the table in the grid. Mouse movement tracks the hovered row, which
' RowCellStyle highlights and which sets a hand cursor. A double-click looks up the focused row's
' array by its GUID and raises ClickRiga.
Imports DevExpress.Data
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraGrid.Views.Grid.ViewInfo
Imports Newtonsoft.Json.Linq

Friend Class CSelettoreCampo

#Region "Dati"
    ''' <summary>
    ''' Keyed by each row's gguid string; ResettaTabella clears only the rows, so entries from
    ''' earlier loads stay here.
    ''' </summary>
    Public DatiAggiuntivi As New Dictionary(Of String, Object())
    Private Tabella As New DataTable
#End Region

#Region "Inizializzazione"
    '''<summary>
    ''' Costruttore della classe
    '''</summary>
    Sub New()
        InitializeComponent()

        Dim column As DataColumn

        column = New DataColumn()
        column.ColumnName = "gguid"
        column.DataType = System.Type.GetType("System.String")
        Tabella.Columns.Add(column)

        column = New DataColumn()
        column.ColumnName = "campo1"
        column.DataType = System.Type.GetType("System.String")
        Tabella.Columns.Add(column)

        column = New DataColumn()
        column.ColumnName = "campo2"
        column.DataType = System.Type.GetType("System.String")
        Tabella.Columns.Add(column)

        column = New DataColumn()
        column.ColumnName = "tipo"
        ' AggiungiRiga never sets tipo, so it stays DBNull in every row added there.
        column.DataType = System.Type.GetType("System.Int32")
        Tabella.Columns.Add(column)

    End Sub

    ''' <summary>
    ''' svuota la tabella del selettore. Le successive istruzioni di aggiunta
    ''' vanno ad inserire nella tabella vuota
    ''' </summary>
    ''' <remarks>
    ''' Da usare quando si vuole ricaricare completamente la tabella del selettore
    '''</remarks>
    Public Sub ResettaTabella()
        Tabella.Rows.Clear()
        ' The grid stays empty until ApplicaTabella binds the table again.
        Griglia.DataSource = Nothing
    End Sub

    ''' <summary>
    ''' Inserisce una riga nella tabella del selettore
    ''' </summary>
    Public Sub AggiungiRiga(ByVal NomeTabella As String, ByVal NomeCampo As String, ByVal Oggetto() As Object)
        Dim v_Record As DataRow = Tabella.NewRow
        ' A new GUID per row keeps the dictionary key unique, because Dictionary.Add throws on a
        ' duplicate key.
        v_Record("gguid") = System.Guid.NewGuid.ToString
        v_Record("campo1") = NomeTabella
        v_Record("campo2") = NomeCampo
        DatiAggiuntivi.Add(CStr(v_Record("gguid")), Oggetto)
        Tabella.Rows.Add(v_Record)
    End Sub

    ''' <summary>
    ''' Fa il binding della tabella con il datasource della griglia
    ''' </summary>
    Public Sub ApplicaTabella()
        VistaGriglia.BeginDataUpdate()
        ' The grid gets a snapshot, so rows added later appear only after another call; the copy
        ' keeps each gguid value, so dictionary lookups from the grid's rows still match.
        Griglia.DataSource = Tabella.Copy
        VistaGriglia.EndDataUpdate()
        ' Runs after binding so that any groups in the fresh data open expanded.
        VistaGriglia.ExpandAllGroups()
    End Sub
    Private Sub VistaGriglia_RowCellStyle(sender As Object, e As DevExpress.XtraGrid.Views.Grid.RowCellStyleEventArgs) Handles VistaGriglia.RowCellStyle
        Try
            If VistaGriglia.IsFilterRow(e.RowHandle) Then
                e.Appearance.BackColor = NT.ColoreFiltro
            Else
                If e.RowHandle = Me.HotTrackRow Then
                    e.Appearance.BackColor = NT.ColoreFocusSfondoRiga
                    e.Appearance.ForeColor = NT.ColoreFocusTestoRiga
                End If

                ' Checked after hot-tracking, so a hovered row that is also selected shows the
                ' selection colours.
                If VistaGriglia.IsRowSelected(e.RowHandle) Then
                    e.Appearance.BackColor = NT.ColoreSelezioneSfondoRiga
                    e.Appearance.ForeColor = NT.ColoreSelezioneTestoRiga
                End If
            End If

        Catch ex As Exception

        End Try
    End Sub

#End Region

#Region "===================================================================================================== Eventi ======================================================================================================== "
    Public Event ClickRiga(ByVal Selettore As CSelettoreCampo, ByVal Riga As DataRow, ByVal Oggetto() As Object)
#End Region

    Private Sub VistaGriglia_MouseDown(sender As Object, e As MouseEventArgs) Handles VistaGriglia.MouseDown
        Dim Hi As GridHitInfo = DirectCast(sender, GridView).CalcHitInfo(New Point(e.X, e.Y))
        If Hi.InRowCell Then
        End If
    End Sub

    Private Sub VistaGriglia_MouseLeave(sender As Object, e As EventArgs) Handles VistaGriglia.MouseLeave
        ' Integer.MinValue means no hovered row; it never equals the handle of a shown row.
        HotTrackRow = Integer.MinValue
    End Sub

    Private Sub VistaGriglia_MouseMove(sender As Object, e As MouseEventArgs) Handles VistaGriglia.MouseMove
        With DirectCast(sender, GridView).CalcHitInfo(New Point(e.X, e.Y))
            If .InRowCell Then
                HotTrackRow = .RowHandle
            Else
                HotTrackRow = Integer.MinValue
            End If
        End With
    End Sub

    Private HotTrackRowValue As Integer = Integer.MinValue
    Private Property HotTrackRow() As Integer
        Get
            Return Me.HotTrackRowValue
        End Get
        Set(ByVal Value As Integer)
            ' Both the old and the new row are repainted, so RowCellStyle removes the highlight
            ' from one and applies it to the other.
            If Me.HotTrackRowValue <> Value Then
                Dim OldValue As Integer = Me.HotTrackRowValue
                Me.HotTrackRowValue = Value
                VistaGriglia.RefreshRow(OldValue)
                VistaGriglia.RefreshRow(Me.HotTrackRowValue)

                Try
                    ' Data rows have handles of 0 or above; group rows and the MinValue value get
                    ' the default cursor.
                    If Me.HotTrackRowValue >= 0 Then
                        Griglia.Cursor = Cursors.Hand
                    Else
                        Griglia.Cursor = Cursors.Default
                    End If
                Catch ex As Exception

                End Try
            End If

        End Set
    End Property

    Private Sub VistaGriglia_DoubleClick(sender As Object, e As EventArgs) Handles VistaGriglia.DoubleClick
        ' GetDataRow returns Nothing when the focused handle is not a data row, for example a
        ' group row, so nothing is raised then.
        Dim R As DataRow = VistaGriglia.GetDataRow(VistaGriglia.FocusedRowHandle)
        If Not IsNothing(R) Then
            RaiseEvent ClickRiga(Me, R, DatiAggiuntivi.Item(CStr(R("gguid"))))
        End If
    End Sub
End Class
