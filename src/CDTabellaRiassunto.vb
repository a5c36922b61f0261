' A dashboard widget that lists the records of a configured table whose date field falls in a
' chosen period, with a description column built for each row. Its settings live in a JObject
' under the keys TABLE, CDATE, CTEXT, PERIOD, SQL, ORDERSQL and TITLE. ImpostaParametri edits them
' through a dialog, saves the dashboard and then calls AggiornaDati(""). AggiornaDati clears the
' grid, builds a SELECT from those settings and binds the result. Hovering a row highlights it, a
' left click opens the record's detail by its gguid, and the picture box opens the widget menu,
' which includes export when there are rows.
Imports Newtonsoft.Json.Linq
Friend Class CDTabellaRiassunto
    Implements IWidget

    ''' <summary>
    ''' Table name read from TABLE on each refresh; the click handler reuses it to open details.
    ''' </summary>
    Dim _NomeTabellaDati As String = ""

    ''' <summary>
    ''' Grid row handle under the mouse; Integer.MinValue means no row.
    ''' </summary>
    Dim HotTrackRowValue As Integer = Integer.MinValue

    Public Delegate Sub CallBackAggiornaDati(ByVal NomeTabella As String)

    ''' <summary>
    ''' True only while the panel border is Default. Hiding the border also collapses layout row 1,
    ''' hides Panel1, restyles the labels and zeroes column 0. Setting it back to True restores only
    ''' the border style.
    ''' </summary>
    Public Property VisualizzaBordo() As Boolean Implements IWidget.VisualizzaBordo
        Get
            If PanelControl1.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.Default Then
                Return True
            Else
                Return False
            End If
        End Get
        Set(ByVal value As Boolean)
            If value Then
                PanelControl1.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.Default
            Else
                PanelControl1.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
                TableLayoutPanel1.RowStyles(1).Height = 0
                Panel1.Visible = False
                LabelControl1.BackColor = NT.ColoreSfondo
                LabelControl2.BackColor = NT.ColoreSfondo
                TableLayoutPanel2.BackColor = NT.ColoreSfondo
                LabelControl1.Font = New Font(LabelControl1.Font.Name, 14)
                LabelControl1.ForeColor = Color.Gray
                TableLayoutPanel2.ColumnStyles(0).Width = 0
            End If
        End Set
    End Property
    Public Property DockC As System.Windows.Forms.DockStyle Implements IWidget.DockC
        Get
            Return Me.Dock
        End Get

        Set(value As DockStyle)
            Me.Dock = value
        End Set
    End Property

    Dim _NomeWidget As String = NT.TR("SUMMARYTABLE")
    Public Property NomeWidget As String Implements IWidget.NomeWidget
        Get
            Return _NomeWidget
        End Get
        Set(value As String)
            _NomeWidget = value
        End Set
    End Property

    Dim Titolo As String = NT.TR("SUMMARYTABLE")

    Public Sub New()

        ' Chiamata richiesta da Progettazione Windows Form.
        InitializeComponent()

        LabelControl1.Text = Titolo
        GridColumn1.Caption = NT.TR("DATA")
        GridColumn2.Caption = NT.TR("DESCRIPTION")

    End Sub

    Dim _Padre As CDashBoard
    Public Property Padre As CDashBoard Implements IWidget.Padre
        Get
            Return _Padre
        End Get
        Set(value As CDashBoard)
            _Padre = value
        End Set
    End Property

    ''' <summary>
    ''' Getter rewrites TITLE from Titolo on each read, so callers always get the current title.
    ''' Setter replaces the whole object and reads TITLE only when the object is not empty.
    ''' </summary>
    Dim _Parametri As New Newtonsoft.Json.Linq.JObject
    Public Property Parametri As Newtonsoft.Json.Linq.JObject Implements IWidget.Parametri
        Get
            _Parametri.Remove("TITLE")
            _Parametri.Add("TITLE", Titolo)
            Return _Parametri
        End Get
        Set(value As Newtonsoft.Json.Linq.JObject)
            _Parametri = value
            If _Parametri.Count > 0 Then
                Titolo = _Parametri("TITLE").ToString
                LabelControl1.Text = NT.TRD(Titolo)
            End If
        End Set
    End Property
    Public Property TagC As Object Implements IWidget.TagC
        Get
            Return Me.Tag
        End Get
        Set(value As Object)
            Me.Tag = value
        End Set
    End Property

    Dim _TipoWidget As CDashBoard.TipoWidget = CDashBoard.TipoWidget.TabellaRiepilogativa
    Public ReadOnly Property TipoWidget As CDashBoard.TipoWidget Implements IWidget.TipoWidget
        Get
            Return _TipoWidget
        End Get
    End Property


    Public Sub AggiornaDati(ByVal NomeTabella As String) Implements IWidget.AggiornaDati
        Try
            ' Called from another thread: re-enters itself on the UI thread through FM.Invoke with
            ' the same argument.
            If Griglia.InvokeRequired() Then
                Dim F As New CallBackAggiornaDati(AddressOf AggiornaDati)
                FM.Invoke(F, NomeTabella)
            Else

                _NomeTabellaDati = _Parametri("TABLE")

                ' No table configured means there is nothing to show.
                If IsNothing(_NomeTabellaDati) Or _NomeTabellaDati = "" Then Exit Sub


                'Controllo se da aggiornare
                If NomeTabella <> "" AndAlso UCase(NomeTabella) <> UCase(_NomeTabellaDati) Then Exit Sub

                Try
                    ' The grid is cleared and the label set to SETPARAM before any check, so every
                    ' early exit below leaves an empty grid.
                    Resetta()
                Catch ex As Exception
                    'nulla
                End Try

                Dim TT As CDati.CTabellaDB = DB.CreaCTabellaDB(NT.Sistema, _NomeTabellaDati)
                If IsNothing(TT) Then Exit Sub

                ' Without view permission the label shows NOPERVIS and no query runs.
                If NT.NPER(TT.Visualizzabile) = False Then
                    LabelControl2.Text = NT.TR("NOPERVIS")
                    Exit Sub
                End If

                Dim CampoData As String = _Parametri("CDATE")
                If IsNothing(CampoData) Then Exit Sub
                If CampoData = "" Or CampoData = "[]" Then Exit Sub

                CampoData = NT.NPAR(CampoData)


                Dim Abbinamento As String = _Parametri("CTEXT")
                If IsNothing(Abbinamento) Then Exit Sub
                If Abbinamento = "" Or Abbinamento = "[]" Then Exit Sub

                ' PERIOD is stored as an integer and cast to TipoPeriodo. A missing key throws,
                ' and the outer handler reports it.
                Dim Periodo As CDati.TipoPeriodo = _Parametri("PERIOD").ToObject(Of Integer)
                Dim SQL As String = _Parametri("SQL").ToString


                Dim ORDERSQL As String = ""
                ' ORDERSQL is optional; without it, rows are ordered by the date field.
                If _Parametri.TryGetValue("ORDERSQL", Nothing) Then ORDERSQL = _Parametri("ORDERSQL")


                ' Both ranges come from the same Now and Periodo. Item 0 is the start and item 1
                ' the end; the SQL form goes into BETWEEN and the Date form into the label.
                Dim IntervallodiDate As List(Of String) = DB.RangeDataSQL(Now, Periodo)
                Dim DataODIERNA As List(Of Date) = DB.RangeData(Now, Periodo)

                ' An end year 50 or more years past the current one counts as open-ended, so only
                ' the start date is shown.
                If Now.Year + 50 <= DataODIERNA(1).Year Then
                    LabelControl2.Text = FormatDateTime(DataODIERNA(0), DateFormat.ShortDate).ToString
                Else
                    LabelControl2.Text = FormatDateTime(DataODIERNA(0), DateFormat.ShortDate).ToString & " - " & FormatDateTime(DataODIERNA(1), DateFormat.ShortDate).ToString
                End If

                Dim lstCampi As List(Of String) = NT.EstraiListaCondizioni(Abbinamento)
                ' The date field and gguid are always selected. Column 1 binds to the date, and
                ' the click handler reads gguid.
                lstCampi.Add("[" & CampoData & "]")
                lstCampi.Add("[gguid]")

                Dim Colonne As String = ""
                If lstCampi.Count = 0 Then
                    Colonne = ",*"
                Else
                    For Each C As String In lstCampi
                        Colonne &= "," & C
                    Next
                End If

                ' Removes the leading comma left by the loop, e.g. ",[a],[d],[gguid]" becomes
                ' "[a],[d],[gguid]".
                Colonne = Mid(Colonne, 2)

                Dim STRSQL As String = ""

                ' Row visibility follows download permission. Full permission needs only eli=0.
                ' Selected-only permission also requires the current user ID between pipes in uta:
                ' "3|7" becomes "|3|7|", which matches user 7 but not 77. Otherwise the query
                ' requires eli=-1000.
                If NT.NPER(TT.Scaricabile_SI) Then
                    STRSQL = "SELECT " & Colonne & "  FROM " & _NomeTabellaDati & " WHERE [" & CampoData & "] BETWEEN " & IntervallodiDate(0) & " AND " & IntervallodiDate(1) & " AND eli=0 AND arc<9000"
                ElseIf NT.NPER(TT.Scaricabile_SEL) Then
                    STRSQL = "SELECT " & Colonne & " FROM " & _NomeTabellaDati & " WHERE [" & CampoData & "] BETWEEN " & IntervallodiDate(0) & " AND " & IntervallodiDate(1) & " AND eli=0 AND arc<9000 AND '|' + uta + '|' LIKE '%|" & NT.Sistema.IDUtente & "|%'"
                Else
                    STRSQL = "SELECT " & Colonne & " FROM " & _NomeTabellaDati & " WHERE [" & CampoData & "] BETWEEN " & IntervallodiDate(0) & " AND " & IntervallodiDate(1) & " AND eli=-1000 AND arc<9000"
                End If

                ' ColumnEdit is cleared so the column shows the bound date field with its own
                ' display format.
                GridColumn1.FieldName = CampoData
                GridColumn1.ColumnEdit = Nothing

                ' A second table descriptor is created here for the field style lookup.
                Dim TB As CDati.CTabellaDB = DB.CreaCTabellaDB(NT.Sistema, _NomeTabellaDati)

                ' dtype maps "data"/"date" to "d", "ora"/"time" to "t", "dataora" to "g" and any
                ' other value to "t"; with no dtype the format stays "d". A date field missing
                ' from ListaCampi leaves the previous display format on the column.
                If TB.ListaCampi.Contains(CampoData) Then
                    Dim Formato As String = "d"
                    With TB.Campi(CampoData).Stile
                        If .ContainsKey("dtype") Then
                            Formato = .Item("dtype")
                            Select Case Formato

                                Case "data", "date"
                                    Formato = "d"

                                Case "ora", "time"
                                    Formato = "t"

                                Case "dataora"
                                    Formato = "g"

                                Case Else
                                    Formato = "t"

                            End Select
                        End If

                    End With

                    GridColumn1.DisplayFormat.FormatType = DevExpress.Utils.FormatType.DateTime
                    GridColumn1.DisplayFormat.FormatString = Formato
                End If

                ' Column 2 binds to the so_so column that is added after the query.
                GridColumn2.FieldName = "so_so"

                ' The user filter must pass FiltroRacchiuso, otherwise an error is shown and the
                ' grid stays cleared. A passing filter is ANDed in brackets.
                If Not NT.FiltroRacchiuso(SQL) Then FM.VisualizzaErrore(NT.TR("SQLNOCORRET") & " (" & SQL & ")") : Exit Sub
                If SQL <> "" Then STRSQL &= " AND (" & SQL & ")"
                If ORDERSQL <> "" Then
                    STRSQL &= " ORDER BY " & ORDERSQL
                Else
                    STRSQL &= " ORDER BY " & CampoData
                End If

                Dim _Tabella As DataTable = NT.Sistema.Tabella(STRSQL)

                ' so_so is added to the result table, not to the query, and is filled per row from
                ' the CTEXT template.
                Dim Virtuale As New DataColumn
                Virtuale.ColumnName = "so_so"
                Virtuale.DataType = Type.GetType("System.String")
                _Tabella.Columns.Add(Virtuale)

                For Each Riga As DataRow In _Tabella.Rows
                    Riga("so_so") = DB.CreaAbbinamenti(NT.Sistema, Riga, Abbinamento, True)
                Next

                Griglia.DataSource = _Tabella


            End If

        Catch ex As Exception
            ' Any failure, including missing parameters, is shown to the user rather than thrown.
            FM.VisualizzaErrore(ex.Message)
        End Try
    End Sub

    Public Sub ImpostaParametri() Implements IWidget.ImpostaParametri

        Dim F As New FSceltaSuVGriglia
        F.Text = NT.TR("PARAMSUMMARYTABLE")

        F.AggiungiRiga(NT.TR("TITLE"), "NOME", FSceltaSuVGriglia.TipoRiga.Testo, Nothing)
        F.Valore("NOME") = Titolo

        F.AggiungiRiga(NT.TR("PERIOD"), "PERIODO", FSceltaSuVGriglia.TipoRiga.Periodi, Nothing)
        Dim PERIODO As Object = _Parametri("PERIOD")

        If Not IsNothing(PERIODO) Then
            F.Valore("PERIODO") = PERIODO
        Else
            F.Valore("PERIODO") = 0
        End If

        F.AggiungiRiga(NT.TR("TABLE"), "TABELLA", FSceltaSuVGriglia.TipoRiga.ElencoTabelle, Nothing)

        ' The date field and description rows receive the TABELLA row editor.
        F.AggiungiRiga(NT.TR("FIELDDATE"), "CAMPODATA", FSceltaSuVGriglia.TipoRiga.CampiData, F.RigaEditor("TABELLA"))
        F.AggiungiRiga(NT.TR("DESCRIPTION"), "CAMPOTESTO", FSceltaSuVGriglia.TipoRiga.Abbinamento, F.RigaEditor("TABELLA"))

        F.AggiungiRiga(NT.TR("FILTERSQL"), "FILTRO", FSceltaSuVGriglia.TipoRiga.Testo, Nothing)
        F.AggiungiRiga(NT.TR("ORDERSQL"), "ORDINE", FSceltaSuVGriglia.TipoRiga.Testo, Nothing)

        ' Stored values are prefilled only for the keys that exist.
        If _Parametri.TryGetValue("TABLE", Nothing) Then F.Valore("TABELLA") = _Parametri("TABLE").ToString
        If _Parametri.TryGetValue("CDATE", Nothing) Then F.Valore("CAMPODATA") = _Parametri("CDATE").ToString
        If _Parametri.TryGetValue("CTEXT", Nothing) Then F.Valore("CAMPOTESTO") = _Parametri("CTEXT").ToString

        If _Parametri.TryGetValue("SQL", Nothing) Then F.Valore("FILTRO") = _Parametri("SQL").ToString
        If _Parametri.TryGetValue("ORDERSQL", Nothing) Then F.Valore("ORDINE") = _Parametri("ORDERSQL").ToString

        F.Height = 400

        F.ShowDialog()


        ' Settings are applied only when the dialog was not closed with X.
        If F.ChiusoConX = False Then

            Titolo = F.Valore("NOME")
            LabelControl1.Text = NT.TRD(F.Valore("NOME"))

            ' Each key is removed and then re-added, so an existing key is overwritten rather than
            ' duplicated.
            _Parametri.Remove("PERIOD")
            _Parametri.Add("PERIOD", CInt(F.Valore("PERIODO")))

            _Parametri.Remove("TABLE")
            _Parametri.Add("TABLE", F.Valore("TABELLA").ToString)

            _Parametri.Remove("CDATE")
            _Parametri.Add("CDATE", F.Valore("CAMPODATA").ToString)

            _Parametri.Remove("CTEXT")
            _Parametri.Add("CTEXT", F.Valore("CAMPOTESTO").ToString)

            _Parametri.Remove("SQL")
            _Parametri.Add("SQL", F.Valore("FILTRO").ToString)

            _Parametri.Remove("ORDERSQL")
            _Parametri.Add("ORDERSQL", F.Valore("ORDINE").ToString)

            ' The dashboard is saved and synchronized before the refresh. The empty name then
            ' forces a reload whatever table was chosen.
            Padre.SalvaDashBoard(NT.Sistema.NomeUtente, True)
            FM.SincronizzaSilenzioso()


            AggiornaDati("")

        End If
        F.Dispose()
    End Sub


    Private Sub Resetta()
        LabelControl2.Text = NT.TR("SETPARAM")
        ' The data source is cleared inside Begin/EndDataUpdate so the view redraws once.
        VistaGriglia.BeginDataUpdate()
        Griglia.DataSource = Nothing
        VistaGriglia.EndDataUpdate()
    End Sub

    Public Sub PremoBottonePOP(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs)
        ' Reacts only to the menu item whose tag starts with "ESPORTA", which PictureBox1_Click
        ' adds.
        If e.Item.Tag(0) = "ESPORTA" Then
            If NT.EsportaGriglia(Griglia, Errore, LabelControl1.Text) = False Then
                FM.VisualizzaErrore(Errore.MessaggioErrore) : Exit Sub
            Else
                FM.VisualizzaConferma(NT.TR("EXPORTDATACOMPLETE"))
            End If
        End If
    End Sub

    Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click

        ' Tag holds the container panel, and its first control is taken as this widget.
        Dim Pannello As Panel = Me.Tag '(padre e' la classe che lo contiene,cioe panelcontainer)

        Dim Wid As IWidget = Pannello.Controls(0)

        FM.ResettaPopMenu()
        ' Export is offered only when a DataTable with at least one row is bound.
        If Not IsNothing(Griglia.DataSource) AndAlso DirectCast(Griglia.DataSource, DataTable).Rows.Count > 0 Then
            AddHandler FM.AggiungiVocePopMenu(NT.TR("EXPORT"), New Object() {"ESPORTA"}, My.Resources.Resources.export32, True).ItemClick, AddressOf PremoBottonePOP
        End If
        Padre.CreaMenuWidget(Wid, Pannello)

    End Sub

#Region "Evidenziatore riga"

    Private Sub VistaGriglia_MouseLeave(sender As Object, e As EventArgs) Handles VistaGriglia.MouseLeave
        HotTrackRow = Integer.MinValue
    End Sub

    Private Sub VistaGriglia_MouseMove(sender As Object, e As MouseEventArgs) Handles VistaGriglia.MouseMove
        Dim info As DevExpress.XtraGrid.Views.Grid.ViewInfo.GridHitInfo = DirectCast(sender, DevExpress.XtraGrid.Views.Grid.GridView).CalcHitInfo(New Point(e.X, e.Y))
        If info.InRowCell Then
            HotTrackRow = info.RowHandle
        Else
            HotTrackRow = Integer.MinValue
        End If
        info = Nothing
    End Sub

    ''' <summary>
    ''' Setter acts only on change. It repaints both the old and the new row so RowCellStyle can
    ''' move the highlight, and shows a hand cursor over a data row.
    ''' </summary>
    Private Property HotTrackRow() As Integer
        Get
            Return HotTrackRowValue
        End Get
        Set(value As Integer)
            If HotTrackRowValue <> value Then
                Dim prevRow As Integer = HotTrackRowValue
                HotTrackRowValue = value
                VistaGriglia.RefreshRow(prevRow)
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

    Private Sub VistaGriglia_RowCellStyle(sender As Object, e As DevExpress.XtraGrid.Views.Grid.RowCellStyleEventArgs) Handles VistaGriglia.RowCellStyle
        Try
            ' The filter row keeps the filter colour and is never hot-tracked.
            If VistaGriglia.IsFilterRow(e.RowHandle) Then
                e.Appearance.BackColor = NT.ColoreFiltro
                Exit Sub
            End If
            If e.RowHandle = HotTrackRow Then
                e.Appearance.BackColor = NT.ColoreFocusSfondoRiga
                e.Appearance.ForeColor = NT.ColoreFocusTestoRiga
            End If
        Catch ex As Exception

        End Try
    End Sub

#End Region

    Private Sub VistaGriglia_MouseDown(sender As Object, e As MouseEventArgs) Handles VistaGriglia.MouseDown
        If e.Button = Windows.Forms.MouseButtons.Left Then
            Dim info As DevExpress.XtraGrid.Views.Grid.ViewInfo.GridHitInfo = DirectCast(sender, DevExpress.XtraGrid.Views.Grid.GridView).CalcHitInfo(New Point(e.X, e.Y))
            If info.InRowCell Then

                ' Left click on a cell takes that row's gguid, builds a detail for the current
                ' table, and shows it or reports the error.
                Dim DRV As DataRow = VistaGriglia.GetDataRow(info.RowHandle)
                If IsNothing(DRV) Then Exit Sub

                Dim DDD As IDettaglio = FM.AggiungiDettaglioMobile(_NomeTabellaDati, DRV("gguid"), Errore)

                If IsNothing(DDD) Then
                    FM.VisualizzaErrore(Errore.MessaggioErrore)
                Else
                    FM.AggiungiDettaglioMobile(DDD, Errore, False)
                End If

            End If
            info = Nothing
        End If
    End Sub
End Class
