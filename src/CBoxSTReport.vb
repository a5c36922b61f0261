' A drop-down picker that loads one database table into a grid, narrows it by typed text and hands
' back the row the user picks. Setting Campo (or NomeTabella) builds the grid columns and loads
' the rows; this must happen before the user interacts with the picker. A left click on a data
' cell, or Enter when exactly one row remains visible, runs the same selection steps. Those steps
' write a mapped value into Riga, build Valore from Espressione, store RigaSelezionata, clear the
' search, raise EventoRigaSelezionata and close Contenitore. Mouse hover tracks the row under the
' pointer through HotTrackRowValue, which RowCellStyle reads to paint that row.
Imports DevExpress.Utils
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.LookAndFeel
Imports DevExpress.XtraEditors
Imports DevExpress.Utils.Drawing
Imports DevExpress.XtraGrid.Views.Card.ViewInfo
Imports DevExpress.XtraGrid.Views.Card
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.BandedGrid
Imports DevExpress.XtraGrid.Views.Grid.ViewInfo
Imports DevExpress.XtraVerticalGrid.Rows

Class CBoxSTReport

    ''' <summary>
    ''' The popup hosting this control. Selection calls Close on it, so it must be assigned before
    ''' the user picks a row.
    ''' </summary>
    Public Contenitore As ToolStripDropDown = Nothing

    'Inserire un campo CCampo e allega la procedura di sotto
    Private _Campo As CDati.CCampo = Nothing

    Public Event EventoRigaSelezionata(ByVal Riga As DataRow)


    ''' <summary>
    ''' Integer.MinValue means no row is hot-tracked. Any negative value also gives the default
    ''' cursor.
    ''' </summary>
    Private HotTrackRowValue As Integer = Integer.MinValue

    Private _NomeTabella As String = ""
    ''' <summary>
    ''' Filled only when the field has a "cond" parameter; otherwise it keeps its earlier content.
    ''' </summary>
    Private _Condizioni As New Dictionary(Of String, String)
    ''' <summary>
    ''' Holds the last query loaded into the grid. Every version keeps only rows with eli=0 and
    ''' arc&lt;9000, ordered by IND.
    ''' </summary>
    Private StringaSQLOriginale As String = ""
    Public Abbinamento As String = "" 'Limitazioni dell'insieme associato
    Public Espressione As String = "" 'Ciò che viene valorizzato

    Private _Riga As EditorRow = Nothing
    Public Valore As String = ""
    Public RigaSelezionata As DataRow = Nothing
    ''' <summary>
    ''' Places the tab control at the origin and sizes the control to it, so the popup wraps it
    ''' exactly. Colors and skins are taken from MMain.
    ''' </summary>
    Public Sub New()

        ' Chiamata richiesta dalla finestra di progettazione.
        InitializeComponent()

        XtraTabControl1.Left = 0
        XtraTabControl1.Top = 0
        Me.Width = XtraTabControl1.Width
        Me.Height = XtraTabControl1.Height
        XtraTabControl1.ShowTabHeader = DefaultBoolean.[False]
        ' Aggiungere eventuali inizializzazioni dopo la chiamata a InitializeComponent().
        TextEdit1.Properties.AppearanceFocused.Options.UseBackColor = True
        TextEdit1.Properties.AppearanceFocused.Options.UseForeColor = True
        TextEdit1.Properties.AppearanceFocused.BackColor = MMain.NT.ColoreFocusCampo
        TextEdit1.Properties.AppearanceFocused.ForeColor = MMain.NT.ColoreTestoFocusCampo
        TextEdit1.Properties.LookAndFeel.SkinName = MMain.SkinControllo
        Me.Griglia.LookAndFeel.SkinName = MMain.SkinTabella

        Me.BackColor = MMain.NT.ColoreSfondoFinestre
        Me.TableLayoutPanel1.BackColor = MMain.NT.ColoreSfondoFinestre

    End Sub

    ''' <summary>
    ''' Untyped property. The setter regenerates the columns and loads every live row of the table,
    ''' with no conditions. If column generation fails, it shows the error and leaves the previous
    ''' DataSource in place.
    ''' </summary>
    Public Property NomeTabella
        Get
            Return _NomeTabella
        End Get
        Set(value)
            _NomeTabella = value
            ' Errors are shown to the user and not rethrown, so assigning this property never
            ' raises.
            Try
                If MMain.DB.GeneraGrigliaDati(MMain.NT.Sistema, _NomeTabella, Me.VistaGriglia, False, MMain.Errore) = False Then
                    MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                    Exit Property
                End If

                StringaSQLOriginale = "SELECT * FROM " & _NomeTabella & " WHERE eli=0 AND arc<9000 ORDER BY IND"
                Dim TabellaDB As CDati.CTabellaDB = MMain.DB.CreaCTabellaDB(MMain.NT.Sistema, _NomeTabella)

                Dim Dati As DataTable = MMain.NT.Sistema.Tabella(StringaSQLOriginale)
                Me.Griglia.DataSource = Dati
            Catch ex As Exception
                MMain.FM.VisualizzaErrore(ex.Message)
            End Try

        End Set
    End Property

    ''' <summary>
    ''' Assigning Nothing is ignored and the previous field is kept. A field without "ntab" is
    ''' stored, but the grid is left untouched.
    ''' </summary>
    Public Property Campo As CDati.CCampo
        Get
            Return _Campo
        End Get
        Set(value As CDati.CCampo)
            If Not IsNothing(value) Then
                _Campo = value
                Try
                    If _Campo.Parametri.ContainsKey("ntab") = False Then
                        Exit Property
                    End If
                    _NomeTabella = _Campo.Parametri("ntab")

                    If MMain.DB.GeneraGrigliaDati(MMain.NT.Sistema, _NomeTabella, Me.VistaGriglia, False, MMain.Errore) = False Then
                        MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                        Exit Property
                    End If

                    Dim Condizioni As String = ""

                    If _Campo.Parametri.ContainsKey("cond") Then
                        Condizioni = _Campo.Parametri("cond")
                    End If

                    ' The extra condition is wrapped in parentheses so an OR inside it stays
                    ' inside. For example, "a=1 OR b=2" becomes "eli=0 AND arc<9000 AND (a=1 OR
                    ' b=2)" instead of letting b=2 rows bypass the eli/arc filter.
                    If Condizioni <> "" Then
                        StringaSQLOriginale = "SELECT * FROM " & _NomeTabella & " WHERE eli=0 AND arc<9000 AND (" & Condizioni & ")"
                        _Condizioni = MMain.NT.EstraiDizionarioCondizioni(_Campo.Parametri("cond").ToString)
                    Else
                        StringaSQLOriginale = "SELECT * FROM " & _NomeTabella & " WHERE eli=0 AND arc<9000"
                    End If

                    Dim TabellaDB As CDati.CTabellaDB = MMain.DB.CreaCTabellaDB(MMain.NT.Sistema, _NomeTabella)

                    ' Appended after either branch, so both queries are ordered by IND.
                    StringaSQLOriginale &= " ORDER BY IND"

                    Dim Dati As DataTable = MMain.NT.Sistema.Tabella(StringaSQLOriginale)
                    Me.Griglia.DataSource = Dati

                    ' Only the first element's FROM value is used. An empty array leaves
                    ' Abbinamento as it was.
                    If _Campo.Parametri.ContainsKey("ABBI") Then
                        Dim aMapping As Newtonsoft.Json.Linq.JArray = _Campo.Parametri("ABBI")
                        If aMapping.Count > 0 Then Abbinamento = aMapping(0).Item("FROM").ToString
                    End If

                    ' Runs after the ABBI mapping, so the table's list_layout title wins when both
                    ' exist.
                    If TabellaDB.Parametri.ContainsKey("list_layout") Then
                        Dim oListLayout As Newtonsoft.Json.Linq.JObject
                        oListLayout = TabellaDB.Parametri("list_layout")
                        Abbinamento = oListLayout("title").ToString
                    End If
                    ' The quote is left open and closed when a row is picked. For example, field
                    ' "cliente" and row gguid "abc" give Valore "gguid_cliente='abc'".
                    Espressione = "gguid_" & Me.Campo.NomeCampo & "='"

                Catch ex As Exception
                    MMain.FM.VisualizzaErrore(ex.Message)
                End Try

            End If

        End Set


    End Property

    ''' <summary>
    ''' Optional editor row that receives the mapped value of the picked row. When it is Nothing,
    ''' selection still sets Valore and raises the event.
    ''' </summary>
    Public Property Riga As EditorRow
        Get
            Return _Riga
        End Get
        Set(value As EditorRow)
            _Riga = value
        End Set
    End Property

    ''' <summary>
    ''' The filter row gets its own color and exits early, so it never takes the hot-track color.
    ''' Painting errors are swallowed.
    ''' </summary>
    Private Sub VistaGriglia_RowCellStyle(sender As Object, e As RowCellStyleEventArgs) Handles VistaGriglia.RowCellStyle
        Try
            If Me.VistaGriglia.IsFilterRow(e.RowHandle) Then
                e.Appearance.BackColor = MMain.NT.ColoreFiltro
                Exit Sub
            End If
            If e.RowHandle = HotTrackRow Then
                e.Appearance.BackColor = MMain.NT.ColoreFocusSfondoRiga
            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' The setter acts only on a change. It refreshes both the old and the new row so RowCellStyle
    ''' repaints each of them. Real rows (handle &gt;= 0) show a hand cursor.
    ''' </summary>
    Private Property HotTrackRow() As Integer
        Get
            Return HotTrackRowValue
        End Get
        Set(ByVal value As Integer)
            If HotTrackRowValue <> value Then
                Dim oldRow As Integer = HotTrackRowValue
                HotTrackRowValue = value
                VistaGriglia.RefreshRow(oldRow)
                VistaGriglia.RefreshRow(HotTrackRowValue)
                Try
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

    Private Sub VistaGriglia_MouseLeave(sender As Object, e As EventArgs) Handles VistaGriglia.MouseLeave
        ' Clears hot-tracking so no row stays highlighted after the pointer leaves.
        HotTrackRow = Integer.MinValue
    End Sub

    Private Sub VistaGriglia_MouseMove(sender As Object, e As MouseEventArgs) Handles VistaGriglia.MouseMove
        Dim vView As DevExpress.XtraGrid.Views.Grid.GridView = DirectCast(sender, DevExpress.XtraGrid.Views.Grid.GridView)
        ' Only data cells hot-track. Headers, the empty area and other parts reset the highlight.
        Dim hi As DevExpress.XtraGrid.Views.Grid.ViewInfo.GridHitInfo = vView.CalcHitInfo(New Point(e.X, e.Y))
        If hi.InRowCell Then
            HotTrackRow = hi.RowHandle
        Else
            HotTrackRow = Integer.MinValue
        End If
        hi = Nothing
    End Sub

    ''' <summary>
    ''' Only a left click on a data cell selects a row. Clicks on the auto-filter row are ignored.
    ''' </summary>
    Private Sub VistaGriglia_MouseDown(sender As Object, e As MouseEventArgs) Handles VistaGriglia.MouseDown
        Dim vView As DevExpress.XtraGrid.Views.Grid.GridView = DirectCast(sender, DevExpress.XtraGrid.Views.Grid.GridView)
        Dim hi As DevExpress.XtraGrid.Views.Grid.ViewInfo.GridHitInfo = vView.CalcHitInfo(New Point(e.X, e.Y))
        If hi.InRowCell Then
            If Me.VistaGriglia.IsFilterRow(hi.RowHandle) Then
                Exit Sub
            End If

            If e.Button = MouseButtons.Left Then
                Dim R As DataRow = vView.GetDataRow(hi.RowHandle)

                If Not IsNothing(_Riga) Then
                    ' The value is built by CreaAbbinamenti from the row and the Abbinamento
                    ' mapping.
                    _Riga.Properties.Value = MMain.DB.CreaAbbinamenti(MMain.NT.Sistema, R, Abbinamento, True)
                End If

                Valore = Espressione & R("gguid") & "'"
                Me.RigaSelezionata = R
                ' The search text and find filter are cleared so the next opening shows all rows.
                TextEdit1.Text = ""
                Me.VistaGriglia.ApplyFindFilter("")
                VistaGriglia.CancelSelection()
                ' The event is raised before Close, so handlers run while the popup is still open
                ' and can read Valore and RigaSelezionata.
                RaiseEvent EventoRigaSelezionata(R)
                Contenitore.Close()
            End If
        End If
        hi = Nothing
    End Sub

    Private Sub TextEdit1_EditValueChanged(sender As Object, e As EventArgs) Handles TextEdit1.EditValueChanged
        ' Each edit re-filters the grid by the typed text and cancels the selection, so no stale
        ' highlighted row remains.
        Me.VistaGriglia.ApplyFindFilter(TextEdit1.Text)
        VistaGriglia.CancelSelection()
    End Sub

    ''' <summary>
    ''' Any button on the editor resets the search, since the handler does not check which button
    ''' was pressed.
    ''' </summary>
    Private Sub TextEdit1_ButtonPressed(sender As Object, e As ButtonPressedEventArgs) Handles TextEdit1.ButtonPressed
        'Pulsante di reset

        TextEdit1.Text = ""
        Me.VistaGriglia.ApplyFindFilter("")
        VistaGriglia.CancelSelection()
    End Sub

    Private Sub TextEdit1_KeyDown(sender As Object, e As KeyEventArgs) Handles TextEdit1.KeyDown
        ' Enter selects only when the filter leaves exactly one visible row. With zero or several
        ' rows it does nothing.
        If e.KeyCode = Keys.Enter Then
            'una sola riga visibile?
            If VistaGriglia.RowCount = 1 Then
                ' Handle 0 is the first visible data row, which is the single remaining match.
                Dim R As DataRow = VistaGriglia.GetDataRow(0)

                ' Same selection steps as a left click: map into Riga, set Valore and
                ' RigaSelezionata, clear the search, raise the event, then close the popup.
                If Not IsNothing(_Riga) Then
                    _Riga.Properties.Value = MMain.DB.CreaAbbinamenti(MMain.NT.Sistema, R, Abbinamento, True)
                End If

                Valore = Espressione & R("gguid") & "'"
                Me.RigaSelezionata = R
                TextEdit1.Text = ""
                Me.VistaGriglia.ApplyFindFilter("")
                VistaGriglia.CancelSelection()
                RaiseEvent EventoRigaSelezionata(R)
                Contenitore.Close()
            End If
        End If
    End Sub
End Class
