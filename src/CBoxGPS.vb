' Shows a list of geocoded address candidates in a popup grid and, on a left click, copies the
' chosen address and coordinates into a target. The target is either a bound form control
' (ControlloPadre) or the focused row of a parent grid (TabellaPadre with VistaGrigliaPadre).
' Elenco must be set first to fill the grid. Mouse move and leave handlers keep the hovered row in
' HotTrackRow, and RowCellStyle reads it to highlight that row. A pick may also run an immediate
' database UPDATE keyed by gguid, and then the Contenitore dropdown is closed.
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraGrid.Views.Grid.ViewInfo

Friend Class CBoxGPS
    ''' <summary>
    ''' Dropdown that hosts this control; MouseDown closes it after a row has been applied
    ''' successfully.
    ''' </summary>
    Public Contenitore As ToolStripDropDown = Nothing

    ''' <summary>
    ''' Integer.MinValue means no row is hovered; the setter treats every negative value as not over
    ''' a data row when choosing the cursor.
    ''' </summary>
    Private HotTrackRowValue As Integer = Integer.MinValue
    Private _ControlloPadre As CPosizioneGeografica = Nothing
    Private _VistaGrigliaPadre As GridView
    Private _Dettaglio As IDettaglio = Nothing
    ''' <summary>
    ''' Only tested for Nothing; when set, MouseDown also reads VistaGrigliaPadre's focused column
    ''' and focused row, so both must be assigned together.
    ''' </summary>
    Private _TabellaPadre As CTabella = Nothing

    Public Property ControlloPadre() As CPosizioneGeografica
        Get
            Return _ControlloPadre
        End Get
        Set(ByVal value As CPosizioneGeografica)
            _ControlloPadre = value
        End Set
    End Property
    Public Property VistaGrigliaPadre As GridView
        Get
            Return _VistaGrigliaPadre
        End Get
        Set(value As GridView)
            _VistaGrigliaPadre = value
        End Set
    End Property

    Public Property Dettaglio As IDettaglio
        Get
            Return _Dettaglio
        End Get
        Set(value As IDettaglio)
            _Dettaglio = value
        End Set
    End Property
    Public Sub New()

        ' Chiamata richiesta dalla finestra Progettazione.
        InitializeComponent()

        ' Impostare un proprietà caratterizzata dall'inserimento di codice che richieda l'inizializzazione.
        Me.TableLayoutPanel1.Left = 0
        Me.TableLayoutPanel1.Top = 0

        ' The panel is moved to the origin first, so taking its width and height makes the control
        ' exactly as large as its content.
        Me.Width = Me.TableLayoutPanel1.Width
        Me.Height = Me.TableLayoutPanel1.Height
        Me.Griglia.LookAndFeel.SkinName = MMain.SkinTabella
        Me.BackColor = MMain.NT.ColoreSfondoFinestre
        Me.TableLayoutPanel1.BackColor = MMain.NT.ColoreSfondoFinestre
        Me.GridColumn1.Caption = MMain.NT.TR("SELECTADDRESS")
    End Sub

    Public Property TabellaPadre As CTabella
        Get
            Return _TabellaPadre
        End Get
        Set(value As CTabella)
            _TabellaPadre = value
        End Set
    End Property

    ''' <summary>
    ''' Builds a fresh DataTable on every assignment and replaces the grid's DataSource, so the
    ''' previous list is discarded.
    ''' </summary>
    Public WriteOnly Property Elenco As Newtonsoft.Json.Linq.JArray
        Set(value As Newtonsoft.Json.Linq.JArray)
            'creazione tabella di visualizzazione elenco coordinate in griglia
            Dim dt As New DataTable
            Dim dc As New DataColumn
            'indirizzo
            dc.ColumnName = "indirizzo"
            dc.DataType = System.Type.GetType("System.String")
            dt.Columns.Add(dc)
            'json per stringa in SQL
            dc = New DataColumn
            dc.ColumnName = "posizione"
            dc.DataType = System.Type.GetType("System.String")
            dt.Columns.Add(dc)
            'solo latitudine
            dc = New DataColumn
            dc.ColumnName = "lat"
            dc.DataType = System.Type.GetType("System.Double")
            dt.Columns.Add(dc)
            'solo longitudine
            dc = New DataColumn
            dc.ColumnName = "lng"
            dc.DataType = System.Type.GetType("System.Double")
            dt.Columns.Add(dc)

            'caricamento dati in tabella di supporto
            For Each j As Newtonsoft.Json.Linq.JObject In value
                Dim dr As DataRow = dt.NewRow

                dr("indirizzo") = j("formatted").ToString

                ' posizione keeps both coordinates as JSON text, e.g. lat 45.1 and lng 9.2
                ' serialize to {"lat":45.1,"lng":9.2}.
                Dim dz As New Dictionary(Of String, Object)
                dz.Add("lat", j("location")("lat"))
                dz.Add("lng", j("location")("lng"))

                dr("posizione") = Newtonsoft.Json.JsonConvert.SerializeObject(dz)
                '
                dr("lat") = j("location")("lat").ToObject(Of Double)()
                dr("lng") = j("location")("lng").ToObject(Of Double)()

                dt.Rows.Add(dr)
            Next

            'caricamento griglia per il dispaly
            Griglia.DataSource = dt

        End Set
    End Property

    Private Sub VistaGriglia_MouseLeave(sender As Object, e As EventArgs) Handles VistaGriglia.MouseLeave
        ' Leaving the grid clears the highlight, because MouseMove no longer fires to reset it.
        Me.HotTrackRow = Integer.MinValue
    End Sub
    Private Sub VistaGriglia_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs) Handles VistaGriglia.MouseMove
        ' Only a hit inside a data or filter cell sets the hovered row; headers and empty space
        ' clear it.
        Dim Info As GridHitInfo = CType(sender, DevExpress.XtraGrid.Views.Grid.GridView).CalcHitInfo(New Point(e.X, e.Y))
        If Info.InRowCell Then
            Me.HotTrackRow = Info.RowHandle
        Else
            Me.HotTrackRow = Integer.MinValue
        End If
        Info = Nothing
    End Sub
    Private Sub VistaGriglia_RowCellStyle(ByVal sender As Object, ByVal e As DevExpress.XtraGrid.Views.Grid.RowCellStyleEventArgs) Handles VistaGriglia.RowCellStyle
        Try
            ' The filter row always keeps its filter colour, even when hovered; any exception
            ' while styling is ignored and the cell keeps its default look.
            If Me.VistaGriglia.IsFilterRow(e.RowHandle) Then
                e.Appearance.BackColor = MMain.NT.ColoreFiltro
            ElseIf e.RowHandle = Me.HotTrackRow Then
                e.Appearance.BackColor = MMain.NT.ColoreFocusSfondoRiga
            End If
        Catch ex As Exception
        End Try
    End Sub
    Private Property HotTrackRow() As Integer
        Get
            Return Me.HotTrackRowValue
        End Get
        Set(ByVal value As Integer)
            ' Skips the repaint when the row has not changed.
            If Me.HotTrackRowValue = value Then Return
            Dim OldRow As Integer = Me.HotTrackRowValue
            Me.HotTrackRowValue = value
            ' Both rows are refreshed because RowCellStyle only re-evaluates on repaint: the old
            ' row drops the highlight and the new one gains it.
            Me.VistaGriglia.RefreshRow(OldRow)
            Me.VistaGriglia.RefreshRow(Me.HotTrackRowValue)
            Try
                ' A hand cursor is shown only over a real row (handle 0 or above); the filter row
                ' and the MinValue sentinel get the default cursor.
                If Me.HotTrackRowValue >= 0 Then
                    Me.Griglia.Cursor = Cursors.Hand
                Else
                    Me.Griglia.Cursor = Cursors.Default
                End If
            Catch ex As Exception
            End Try
        End Set
    End Property

    Private Sub VistaGriglia_MouseDown(sender As Object, e As MouseEventArgs) Handles VistaGriglia.MouseDown
        Dim Info As GridHitInfo = CType(sender, DevExpress.XtraGrid.Views.Grid.GridView).CalcHitInfo(New Point(e.X, e.Y))
        If Info.InRowCell Then
            ' Clicks in the filter row are ignored so that editing the filter never selects an
            ' address.
            If Me.VistaGriglia.IsFilterRow(Info.RowHandle) Then Exit Sub

            ' Se è stato premuto il tasto sinistro del mouse
            If e.Button = MouseButtons.Left Then
                'estrazione data row e valori nella riga 
                Dim dr As DataRow = Me.VistaGriglia.GetDataRow(Info.RowHandle)
                If IsNothing(dr) Then Exit Sub
                Dim TextEditStyle As DevExpress.XtraEditors.Controls.TextEditStyles
                Dim NomeCampo As String
                Dim NomeTabella As String

                'eventuale assegnazione al campo controllo
                If Not IsNothing(_ControlloPadre) Then
                    ' Control path: the displayed value and four related fields are set, named
                    ' after the bound field; for a field "sede" these are sede, dat_sede, lat_sede
                    ' and lng_sede.
                    _ControlloPadre.ValoreCampo(False) = dr("indirizzo")

                    'assegnazione campi automatici collegati
                    _ControlloPadre.ElencoCampi(_ControlloPadre.Campo.NomeCampo)(False) = dr("indirizzo")
                    _ControlloPadre.ElencoCampi("dat_" + _ControlloPadre.Campo.NomeCampo)(False) = dr("posizione")
                    _ControlloPadre.ElencoCampi("lat_" + _ControlloPadre.Campo.NomeCampo)(False) = dr("lat")
                    _ControlloPadre.ElencoCampi("lng_" + _ControlloPadre.Campo.NomeCampo)(False) = dr("lng")

                    'salvataggio su database immediato
                    If _ControlloPadre.ElencoCampi("gguid")(False) <> "" Then

                        'calcolo stringa di update
                        Dim strSQL As String
                        strSQL = "UPDATE " & _ControlloPadre.Campo.NomeTabella & " SET tid=" & NT.NTID & ","
                        strSQL += "ut='" + NT.CONVAP(NT.Sistema.NomeUtente) + "',"
                        strSQL += _ControlloPadre.Campo.NomeCampo + "='" + NT.CONVAP(_ControlloPadre.ElencoCampi(_ControlloPadre.Campo.NomeCampo)(False)) + "',"
                        strSQL += "lat_" + _ControlloPadre.Campo.NomeCampo + "=" + NT.CONVI(_ControlloPadre.ElencoCampi("lat_" + _ControlloPadre.Campo.NomeCampo)(False)) + ","
                        strSQL += "lng_" + _ControlloPadre.Campo.NomeCampo + "=" + NT.CONVI(_ControlloPadre.ElencoCampi("lng_" + _ControlloPadre.Campo.NomeCampo)(False)) + ","
                        strSQL &= "dat_" & _ControlloPadre.Campo.NomeCampo & "='" & NT.CONVAP(_ControlloPadre.ElencoCampi("dat_" + _ControlloPadre.Campo.NomeCampo)(False)) & "' WHERE gguid='" & NT.CONVAP(_ControlloPadre.ElencoCampi("gguid")(False)) & "'"

                        'esecuzione update
                        If Not NT.Sistema.EseguiSQL(strSQL, Errore, "243") Then
                            FM.VisualizzaErrore(Errore.MessaggioErrore)
                            Exit Sub
                        End If

                    End If

                End If

                'eventuale assecnazione alla vista griglia
                If Not IsNothing(_TabellaPadre) Then
                    'determina nome campo e tabella (in base a celle o meno
                    TextEditStyle = CType(CType(_VistaGrigliaPadre.FocusedColumn.ColumnEdit, DevExpress.XtraEditors.Repository.RepositoryItemButtonEdit).TextEditStyle, DevExpress.XtraEditors.Controls.TextEditStyles)
                    NomeCampo = ""
                    NomeTabella = ""
                    ' The field and table names come from the column Tag, which may be a CCampo or
                    ' a CCampoControllo; if it is neither, both names stay empty.
                    If TypeOf (_VistaGrigliaPadre.FocusedColumn.Tag) Is CDati.CCampo Then
                        NomeCampo = CType(CType(_VistaGrigliaPadre.FocusedColumn.Tag, CDati.CCampo), CDati.CCampo).NomeCampo
                        NomeTabella = CType(CType(_VistaGrigliaPadre.FocusedColumn.Tag, CDati.CCampo), CDati.CCampo).NomeTabella
                    End If
                    If TypeOf (_VistaGrigliaPadre.FocusedColumn.Tag) Is CDati.CCampoControllo Then
                        NomeCampo = CType(CType(_VistaGrigliaPadre.FocusedColumn.Tag, CDati.CCampoControllo), CDati.CCampoControllo).NomeCampo
                        NomeTabella = CType(CType(_VistaGrigliaPadre.FocusedColumn.Tag, CDati.CCampoControllo), CDati.CCampoControllo).NomeTabella
                    End If

                    'cella del valore                    
                    Dim CellaDR As DataRow = Me.VistaGrigliaPadre.GetDataRow(Me.VistaGrigliaPadre.FocusedRowHandle)
                    CellaDR(NomeCampo) = dr("indirizzo")
                    CellaDR("lat_" + NomeCampo) = dr("lat")
                    CellaDR("lng_" + NomeCampo) = dr("lng")
                    CellaDR("dat_" + NomeCampo) = dr("posizione")


                    'salvataggio immediato
                    If TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.HideTextEditor Then

                        'calcolo stringa di update
                        Dim strSQL As String
                        strSQL = "UPDATE " & NomeTabella & " SET tid=" & NT.NTID & ","
                        strSQL += "ut='" + NT.CONVAP(NT.Sistema.NomeUtente) + "',"
                        strSQL += NomeCampo + "='" + NT.CONVAP(CellaDR(NomeCampo)) + "',"
                        strSQL += "lat_" + NomeCampo + "=" + NT.CONVI(CellaDR("lat_" + NomeCampo)) + ","
                        strSQL += "lng_" + NomeCampo + "=" + NT.CONVI(CellaDR("lng_" + NomeCampo)) + ","
                        strSQL &= "dat_" & NomeCampo & "='" & NT.CONVAP(CellaDR("dat_" + NomeCampo)) & "' WHERE gguid='" & NT.CONVAP(CellaDR("gguid")) & "'"

                        'esecuzione update
                        If Not NT.Sistema.EseguiSQL(strSQL, Errore, "244") Then
                            FM.VisualizzaErrore(Errore.MessaggioErrore)
                            Exit Sub
                        End If

                    Else
                        CellaDR("NN") = True
                    End If

                    'refresh di visualizzazione della riga
                    Me.VistaGrigliaPadre.RefreshRow(Me.VistaGrigliaPadre.FocusedRowHandle)

                End If

                'chiusura e visualizz conferma
                FM.VisualizzaConferma("Punto GPS acquisito")
                Contenitore.Close()

            End If
        End If
        Info = Nothing
    End Sub


End Class
