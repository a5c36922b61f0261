' Provides the properties and helpers of a user control that wraps a DevExpress grid (Griglia,
' viewed through VistaGriglia) bound to a DataTable, and implements IControlloCampo so it can be
' placed and sized like other field controls. Data enters through the TabellaDati setter, which
' adds base columns and binds the table; reading TabellaDati first commits any pending cell edit
' and accepts all row changes. The recalculation methods visit the non-deleted rows and delegate
' the work to MMain.CE; ForzaRicalcoloEspressioni suppresses the per-column events and raises one
' table-wide CambioValoriTabella at the end. Editabile, SelezioneMultipla and the
' VisualizzaBottone* properties switch button visibility and column edit options, while MouseMove,
' MouseLeave and HotTrackRow together drive row highlighting on hover.
Imports DevExpress.Data.Filtering
Imports DevExpress.XtraBars.Docking2010
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraGrid.Views.Grid.ViewInfo
Imports DevExpress.XtraTab
Imports Newtonsoft.Json.Linq

Partial Class CTabella
    Inherits System.Windows.Forms.UserControl
    Implements IControlloCampo

    Private WithEvents PannelloBottoni As DevExpress.XtraBars.Docking2010.WindowsUIButtonPanel
    ''' <summary>
    ''' Holds WindowsUIButtons that are told apart only by their Tag: 0 is the table button, 1 the
    ''' help button and 2 the video button, as read by the VisualizzaBottone* properties below.
    ''' </summary>
    Private WithEvents BottoniSecondari As DevExpress.XtraBars.Docking2010.WindowsUIButtonPanel

    Public Property PaginaTab As XtraTabPage Implements IControlloCampo.PaginaTab
        Get
            Return _PaginaTab
        End Get
        Set(ByVal value As XtraTabPage)
            _PaginaTab = value
        End Set
    End Property

    Public Sub ImpostaFocus() Implements IControlloCampo.ImpostaFocus

    End Sub


    Public Property MODATT As Boolean
        Get
            Return _MODATT
        End Get
        Set(ByVal value As Boolean)
            _MODATT = value
        End Set
    End Property

    Public Property ContenitoreScroll As XtraScrollableControl Implements IControlloCampo.ContenitoreScroll
        Get
            Return _ContenitoreScroll
        End Get
        Set(ByVal value As XtraScrollableControl)
            _ContenitoreScroll = value
        End Set
    End Property

    ''' <summary>
    ''' Must be paired with FineAggiornamentoTabella, because BeginDataUpdate suspends grid refresh
    ''' until the matching EndDataUpdate.
    ''' </summary>
    Public Sub InizioAggiornamentoTabella()
        VistaGriglia.BeginDataUpdate()
    End Sub

    Public Sub FineAggiornamentoTabella()
        VistaGriglia.EndDataUpdate()
    End Sub

    ''' <summary>
    ''' GetDataRow returns Nothing when the focused handle is not a data row, for example with no
    ''' focus or on a group row, so callers must handle a Nothing result.
    ''' </summary>
    Public Function RigaAttualeTabella() As DataRow
        Return VistaGriglia.GetDataRow(VistaGriglia.FocusedRowHandle)
    End Function

    Public Sub CreaCopiaTabella()
        ' Clone copies only the schema, so the rows are added one by one below.
        CopiaTabella = _TabellaDati.Clone()
        For Each riga As DataRow In _TabellaDati.Rows
            ' Deleted rows are skipped, because reading ItemArray on a deleted row throws; the
            ' copy therefore holds only live rows.
            If riga.RowState <> DataRowState.Deleted Then
                Dim rigadaaggiungere As DataRow = _TabellaDati.NewRow()
                rigadaaggiungere = CopiaTabella.NewRow()
                ' Values are copied into a row that belongs to CopiaTabella, so the copy is
                ' independent of _TabellaDati, and each added row starts in the Added state.
                rigadaaggiungere.ItemArray = riga.ItemArray
                CopiaTabella.Rows.Add(rigadaaggiungere)
            End If
        Next
    End Sub

    Public Property Cella As CCella Implements IControlloCampo.Cella
        Get
            Return _Cella
        End Get
        Set(ByVal value As CCella)
            _Cella = value
        End Set
    End Property

    Public Property AltezzaControllo As Integer Implements IControlloCampo.AltezzaControllo
        Get
            Return _AltezzaControllo
        End Get
        Set(ByVal value As Integer)
        End Set
    End Property

    ''' <summary>
    ''' Indica se la tabella deve visualizzare il campo di selezione
    ''' </summary>
    ''' <returns>True se bisogna selezionare una o più righe della tabella, False non bisogna selezionar nulla</returns>
    Public Property SelezioneMultipla As Boolean
        Get
            ' No backing field is kept: the grid option itself is the state, and the setter keeps
            ' the SelezionaTutto button in step with it.
            Return VistaGriglia.OptionsSelection.MultiSelect
        End Get
        Set(ByVal value As Boolean)
            VistaGriglia.OptionsSelection.MultiSelect = value
            VisualizzaBottone(TipoBottone.SelezionaTutto) = value
        End Set
    End Property

    Public Property Visualizzabile As Boolean Implements IControlloCampo.Visualizzabile
        Get
            Return True
        End Get
        Set(value As Boolean)

        End Set
    End Property

    ''' <summary>
    ''' This property and the next few map the interface's layout members straight onto the
    ''' control's own Height, Width, Top, Left, Anchor, Margin and Dock.
    ''' </summary>
    Public Property HeightC As Integer Implements IControlloCampo.HeightC
        Get
            Return Height
        End Get
        Set(value As Integer)
            Height = value
        End Set
    End Property

    Public Property WidthC As Integer Implements IControlloCampo.WidthC
        Get
            Return Width
        End Get
        Set(value As Integer)
            Width = value
        End Set
    End Property

    Public Property TopC As Integer Implements IControlloCampo.TopC
        Get
            Return Top
        End Get
        Set(value As Integer)
            Top = value
        End Set
    End Property

    Public Property LeftC As Integer Implements IControlloCampo.LeftC
        Get
            Return Left
        End Get
        Set(value As Integer)
            Left = value
        End Set
    End Property

    Public Property AnchorC As AnchorStyles Implements IControlloCampo.AnchorC
        Get
            Return Anchor
        End Get
        Set(value As AnchorStyles)
            Anchor = value
        End Set
    End Property

    Public Property Margini As Padding Implements IControlloCampo.Margini
        Get
            Return Margin
        End Get
        Set(value As Padding)
            Margin = value
        End Set
    End Property

    Public Property DockC As DockStyle Implements IControlloCampo.DockC
        Get
            Return Dock
        End Get
        Set(value As DockStyle)
            Dock = value
        End Set
    End Property

    ''' <summary>
    ''' Indica se le colonne della tabella devono essere bloccate o meno per l'utente
    ''' </summary>
    ''' <returns>True: le colonne della tabella non possono essere spostate né ridimensionate</returns>
    Public Property ColonneBloccate As Boolean
        Get
            ' The getter reads only AllowColumnMoving, while the setter switches both moving and
            ' resizing, so the two stay consistent only when they are set through this property.
            Return Not VistaGriglia.OptionsCustomization.AllowColumnMoving
        End Get
        Set(ByVal value As Boolean)
            VistaGriglia.OptionsCustomization.AllowColumnMoving = Not value
            VistaGriglia.OptionsCustomization.AllowColumnResizing = Not value
        End Set
    End Property

    ''' <summary>
    ''' Resets errore first and returns True at once when there are no read triggers. Otherwise it
    ''' runs every trigger on every non-deleted row: with 3 live rows and 2 triggers that makes up
    ''' to 6 calls. The first failing call stops the loop and leaves errore as CalcolaTriggerTabella
    ''' set it, and any exception becomes E169.
    ''' </summary>
    Public Function ForzaRicalcoloTrigger(ByRef errore As CPocketSell.cerrore) As Boolean
        errore.Reset()
        Try
            If TriggerLettura.Count = 0 Then
                Return True
            End If
            Dim ClistaCampiCalcolati As New List(Of String)
            Dim clistaespressioni As New List(Of String)
            For Each riga As DataRow In _TabellaDati.Rows
                If riga.RowState <> DataRowState.Deleted Then
                    For Each trigger As JObject In TriggerLettura
                        ' The expression list is cleared before each trigger, while
                        ' ClistaCampiCalcolati is shared and keeps growing across all rows and
                        ' triggers of this call.
                        clistaespressioni.Clear()
                        If Not MMain.CE.CalcolaTriggerTabella(trigger, Me, riga, Dettaglio, ClistaCampiCalcolati, clistaespressioni, errore) Then
                            Return False
                        End If
                    Next
                End If
            Next
        Catch ex As Exception
            errore.CodiceErrore = "E169"
            errore.MessaggioErrore = ex.Message
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Forza il ricalcolo delle espressioni su una singola riga della tabella, NON INVOCARE SULL'INTERA TABELLA
    ''' </summary>
    ''' <param name="errore"></param>
    ''' <returns>True se il ricalcolo delle espressioni è stato completato con successo, False altrimenti</returns>
    Public Function ForzaRicalcoloEspressioniRiga(Riga As DataRow, ByRef errore As CPocketSell.cerrore, Optional ByVal BloccaTabella As Boolean = False) As Boolean

        ' Unlike its callers, this method does not reset errore, so the error state a caller
        ' passes in is carried into it.
        Try
            If Not MMain.CE.CalcolaEspressioniTabella(Me, Riga, errore) Then
                Return False
            End If
            For Each espressione As JObject In Espressioni
                ' Strips the first and last characters of the key; "[Prezzo]" has length 8, so
                ' Mid(key, 2, 6) gives "Prezzo". A key shorter than 2 characters gives a negative
                ' length, and Mid then throws, which is caught below as E170.
                Dim nomecampo As String = Mid(espressione.Item("key").ToString, 2, Len(espressione.Item("key").ToString) - 2)
                ' The Columns indexer returns Nothing when no column has that field name, so
                ' expressions that target fields outside the grid raise no event.
                Dim colonna As GridColumn = VistaGriglia.Columns(nomecampo)
                If Not IsNothing(colonna) AndAlso Not BloccaTabella Then
                    ' One event is raised per grid column that has an expression, unless
                    ' BloccaTabella is True; whole-table recalculation passes True to avoid an
                    ' event storm.
                    RaiseEvent CambioValoriTabella(Me, colonna.Tag, Riga, True)
                End If
            Next
        Catch ex As Exception
            errore.CodiceErrore = "E170"
            errore.MessaggioErrore = ex.Message
            Return False
        End Try
        Return True
    End Function

    Public Sub InizioModificaTabella()
        VistaGriglia.BeginDataUpdate()
    End Sub


    Public Sub FineModificaTabella()
        VistaGriglia.EndDataUpdate()
    End Sub

    Public Function ForzaRicalcoloEspressioni(ByRef errore As CPocketSell.cerrore) As Boolean
        errore.Reset()
        Try
            ' Gated on ChiaviEspressioni rather than on Espressioni; that dictionary is never
            ' Nothing, because its setter replaces Nothing with an empty dictionary.
            If ChiaviEspressioni.Count > 0 Then
                Dim riga As DataRow
                For Each riga In _TabellaDati.Rows
                    If riga.RowState <> DataRowState.Deleted Then
                        ' BloccaTabella=True suppresses the per-column events, and a failure on
                        ' any row stops the loop and returns False with that row's errore.
                        If Not ForzaRicalcoloEspressioniRiga(riga, errore, True) Then
                            Return False
                        End If
                    End If
                Next
            End If
            ' Raised once with no column and no row to signal a table-wide change, and raised even
            ' when there were no expression keys to recalculate.
            RaiseEvent CambioValoriTabella(Me, Nothing, Nothing, True)
        Catch ex As Exception
            errore.CodiceErrore = "E171"
            errore.MessaggioErrore = ex.Message
            Return False
        End Try
        Return True
    End Function

    Public Property Editabile As Boolean Implements IControlloCampo.Editabile
        Get
            Return _Editabile
        End Get
        Set(ByVal value As Boolean)
            ' Every grid column's Tag must hold a CCampoControllo, because both branches cast it
            ' to read TipoCampo, and a column without one makes the setter throw.
            _Editabile = value
            If _Editabile Then
                VisualizzaBottone(TipoBottone.Aggiungi) = True
                VisualizzaBottone(TipoBottone.Elimina) = True
                VisualizzaBottone(TipoBottone.Giu) = True
                VisualizzaBottone(TipoBottone.Su) = True
                VisualizzaBottone(TipoBottone.SelezionaTutto) = True
                For Each colonna As GridColumn In VistaGriglia.Columns
                    ' The per-field Editabile flag goes through MMain.NT.NPER to decide whether
                    ' each column accepts input once the table itself is editable.
                    Select Case CType(colonna.Tag, CDati.CCampoControllo).TipoCampo
                        Case CDati.TipoCampo.Email, CDati.TipoCampo.Testo, CDati.TipoCampo.File
                            If MMain.NT.NPER(CType(colonna.Tag, CDati.CCampoControllo).Editabile) Then
                                ' Text-like columns with a ButtonEdit stay editable through it.
                                ' HideTextEditor blocks typing but leaves the buttons usable, so
                                ' AllowEdit is touched only for columns without one.
                                If TypeOf colonna.ColumnEdit Is RepositoryItemButtonEdit Then CType(colonna.ColumnEdit, RepositoryItemButtonEdit).TextEditStyle = TextEditStyles.Standard Else colonna.OptionsColumn.AllowEdit = True
                            Else
                                If TypeOf colonna.ColumnEdit Is RepositoryItemButtonEdit Then CType(colonna.ColumnEdit, RepositoryItemButtonEdit).TextEditStyle = TextEditStyles.HideTextEditor Else colonna.OptionsColumn.AllowEdit = False
                            End If
                        Case Else
                            ' Columns of the other field types have no button editor to keep
                            ' active, so AllowEdit alone decides whether they can be edited.
                            colonna.OptionsColumn.AllowEdit = MMain.NT.NPER(CType(colonna.Tag, CDati.CCampoControllo).Editabile)
                    End Select

                Next
            Else
                ' Making the table read-only hides a wider set of buttons than enabling it shows:
                ' Modificatori, DettaglioRecord and Commenti are hidden here but are not shown
                ' again when Editabile is set to True.
                VisualizzaBottone(TipoBottone.Aggiungi) = False
                VisualizzaBottone(TipoBottone.Elimina) = False
                VisualizzaBottone(TipoBottone.Giu) = False
                VisualizzaBottone(TipoBottone.Su) = False
                VisualizzaBottone(TipoBottone.Modificatori) = False
                VisualizzaBottone(TipoBottone.DettaglioRecord) = False
                VisualizzaBottone(TipoBottone.SelezionaTutto) = False
                VisualizzaBottone(TipoBottone.Commenti) = False
                For Each colonna As GridColumn In VistaGriglia.Columns
                    Select Case CType(colonna.Tag, CDati.CCampoControllo).TipoCampo
                        Case CDati.TipoCampo.Email, CDati.TipoCampo.Testo, CDati.TipoCampo.File
                            ' Text-like columns with a button editor keep their buttons usable but
                            ' cannot be typed into, which matches the read-only case of the
                            ' editable branch.
                            If TypeOf colonna.ColumnEdit Is RepositoryItemButtonEdit Then CType(colonna.ColumnEdit, RepositoryItemButtonEdit).TextEditStyle = TextEditStyles.HideTextEditor Else colonna.OptionsColumn.AllowEdit = False
                        Case Else
                            colonna.OptionsColumn.AllowEdit = False
                    End Select
                Next
            End If
        End Set
    End Property

    Public Property TabellaDati As DataTable
        Get
            ' Closing and posting the active editor first pushes a cell that is still being edited
            ' into its DataRow, so the returned table includes that edit.
            VistaGriglia.CloseEditor()
            VistaGriglia.PostEditor()
            If Not IsNothing(_TabellaDati) Then
                ' Reading the property has a side effect: AcceptChanges drops deleted rows and
                ' marks Added and Modified rows as Unchanged, so callers see no RowState history
                ' after a read.
                _TabellaDati.AcceptChanges()
            End If
            Return _TabellaDati
        End Get

        Set(ByVal value As DataTable)
            _TabellaDati = value
            If Not IsNothing(_TabellaDati) Then
                ' Base columns are created before binding, so the grid builds its columns from the
                ' completed schema.
                MMain.DB.CreaColonneBase(_TabellaDati)
                Griglia.DataSource = _TabellaDati

                ' The auto-filter row is shown only if the table has rows at the moment of
                ' assignment, and rows added later do not change it.
                If _TabellaDati.Rows.Count > 0 Then
                    VistaGriglia.OptionsView.ShowAutoFilterRow = True
                Else
                    VistaGriglia.OptionsView.ShowAutoFilterRow = False
                End If

            End If
        End Set
    End Property

    Public Property ChiaviEspressioni As Dictionary(Of String, Object)
        Get
            Return _ChiaviEspressioni
        End Get

        Set(value As Dictionary(Of String, Object))
            ' A Nothing value is replaced by an empty dictionary, so Count checks such as the one
            ' in ForzaRicalcoloEspressioni never meet Nothing.
            _ChiaviEspressioni = If(value, New Dictionary(Of String, Object))
        End Set
    End Property

    Public Property ChiaviTrigger As Dictionary(Of String, Object)
        Get
            Return _ChiaviTrigger
        End Get

        Set(ByVal value As Dictionary(Of String, Object))
            ' Stored as given, so unlike ChiaviEspressioni this can hold Nothing.
            _ChiaviTrigger = value
        End Set
    End Property

    Public Property VisualizzaBottoneVideo As Boolean
        Get
            For Each btn In BottoniSecondari.Buttons
                ' Tag is an Object compared with an Integer, so the match relies on late-bound
                ' comparison; the getter returns False when no button has Tag 2.
                If TypeOf btn Is WindowsUIButton AndAlso CType(btn, WindowsUIButton).Tag = 2 Then
                    Return CType(btn, WindowsUIButton).Visible
                End If
            Next
            Return False
        End Get
        Set(value As Boolean)
            ' Requests to show the video button are turned into False unless the distributor flag
            ' on MMain is set.
            If Not MMain.DistributoreLanveBex Then
                value = False
            End If
            For Each btn In BottoniSecondari.Buttons
                If TypeOf btn Is WindowsUIButton AndAlso CType(btn, WindowsUIButton).Tag = 2 Then
                    CType(btn, WindowsUIButton).Visible = value
                End If
            Next

        End Set
    End Property

    Public Property VisualizzaBottoneGuida As Boolean
        Get
            For Each btn In BottoniSecondari.Buttons
                If TypeOf btn Is WindowsUIButton AndAlso CType(btn, WindowsUIButton).Tag = 1 Then
                    Return CType(btn, WindowsUIButton).Visible
                End If
            Next
            Return False
        End Get
        Set(value As Boolean)
            ' The same distributor flag gates the help button (Tag 1), and hiding it is always
            ' allowed.
            If Not MMain.DistributoreLanveBex Then
                value = False
            End If
            For Each btn In BottoniSecondari.Buttons
                If TypeOf btn Is WindowsUIButton AndAlso CType(btn, WindowsUIButton).Tag = 1 Then
                    CType(btn, WindowsUIButton).Visible = value
                End If
            Next

        End Set
    End Property

    Public Property VisualizzaBottoneTabella As Boolean
        Get
            For Each btn In BottoniSecondari.Buttons
                If TypeOf btn Is WindowsUIButton AndAlso CType(btn, WindowsUIButton).Tag = 0 Then
                    Return CType(btn, WindowsUIButton).Visible
                End If
            Next
            Return False
        End Get
        Set(value As Boolean)

            ' The table button (Tag 0) has no distributor check, so any caller can show it.
            For Each btn In BottoniSecondari.Buttons
                If TypeOf btn Is WindowsUIButton AndAlso CType(btn, WindowsUIButton).Tag = 0 Then
                    CType(btn, WindowsUIButton).Visible = value
                End If
            Next

        End Set
    End Property

    Public Property VisualizzaBottoniSettaggi As Boolean
        Get
            Return BottoniSecondari.Visible
        End Get
        Set(value As Boolean)
            ' Switches the whole secondary panel, and VisualizzaBottoni also sets this same
            ' visibility.
            BottoniSecondari.Visible = value
        End Set
    End Property

    Public Property EvidenziaSelezione As Boolean
        Get
            Return _EvidenziaSelezione
        End Get
        Set(ByVal value As Boolean)
            ' When this is False the HotTrackRow setter ignores every change, so hover
            ' highlighting and the hand cursor stay off.
            _EvidenziaSelezione = value
        End Set
    End Property

    Private Sub VistaGriglia_MouseLeave(sender As Object, e As EventArgs) Handles VistaGriglia.MouseLeave
        ' Integer.MinValue equals the grid's invalid row handle and is used here to mean that no
        ' row is hovered.
        HotTrackRow = Integer.MinValue
    End Sub

    Private Sub VistaGriglia_MouseMove(sender As Object, e As MouseEventArgs) Handles VistaGriglia.MouseMove
        Dim hi As GridHitInfo = CType(sender, GridView).CalcHitInfo(New Point(e.X, e.Y))
        ' Only data cells count, so the pointer over headers, the row indicator or empty space
        ' clears the hovered row.
        If hi.InRowCell Then
            HotTrackRow = hi.RowHandle
        Else
            HotTrackRow = Integer.MinValue
        End If
        hi = Nothing
    End Sub

    Private Property HotTrackRow As Integer
        Get
            Return HotTrackRowValue
        End Get
        Set(ByVal value As Integer)
            ' Acts only when highlighting is enabled and the row really changes, which avoids a
            ' repaint on every mouse move within the same row.
            If _EvidenziaSelezione AndAlso HotTrackRowValue <> value Then
                Dim prevRow As Integer = HotTrackRowValue
                HotTrackRowValue = value
                ' Both the previous and the new row are refreshed, so the old highlight is removed
                ' and the new one drawn; refreshing the invalid handle has nothing to redraw.
                VistaGriglia.RefreshRow(prevRow)
                VistaGriglia.RefreshRow(HotTrackRowValue)
                Try
                    ' The hand cursor is shown only over data rows, whose handles are
                    ' non-negative, while group and special rows, which have negative handles, get
                    ' the default cursor.
                    If HotTrackRowValue >= 0 Then
                        Griglia.Cursor = Cursors.Hand
                    Else
                        Griglia.Cursor = Cursors.Default
                    End If
                Catch ex As Exception

                End Try
            End If
        End Set
    End Property

    Public Property VisualizzaBottoni As Boolean
        Get
            Return _VisualizzaBottoni
        End Get
        Set(ByVal value As Boolean)
            _VisualizzaBottoni = value
            If _VisualizzaBottoni Then
                ' Row 1 of the layout holds the button panels and is 40 pixels tall when they are
                ' visible.
                TableLayoutPanel1.RowStyles(1).Height = 40
                PannelloBottoni.Visible = True
                BottoniSecondari.Visible = True
            Else
                ' When the buttons are hidden, row 1 shrinks to 1 and row 0 to 0; showing them
                ' again sets only row 1, so row 0 keeps height 0.
                TableLayoutPanel1.RowStyles(1).Height = 1
                TableLayoutPanel1.RowStyles(0).Height = 0
                PannelloBottoni.Visible = False
                BottoniSecondari.Visible = False
            End If
        End Set
    End Property

End Class
