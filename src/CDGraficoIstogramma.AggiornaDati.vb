' Rebuilds the bar chart from the JSON "SERIES" list in _Parametri: for each series it queries one
' table over the date range of the configured period, binds the result as a chart series and picks
' the argument scale from the field's type. Calls from another thread are first passed to the UI
' thread through FM.Invoke, and Resetta clears the chart before new series are added. Any
' exception is shown through FM.VisualizzaErrore.
Imports DevExpress.XtraCharts
Imports Newtonsoft.Json.Linq

Partial Class CDGraficoIstogramma

    ' Come CDGraficoLinea.AggiornaDati, con le serie a barre (vista predefinita della serie)
    Public Sub AggiornaDati(NomeTabella As String) Implements IWidget.AggiornaDati
        Try
            ' Off the UI thread the method re-invokes itself through FM with the same table name
            ' and returns, so the chart is touched only on the UI thread.
            If ChartControl1.InvokeRequired Then
                FM.Invoke(New CallBackAggiornaDati(AddressOf AggiornaDati), New Object() {NomeTabella})
                Exit Sub
            End If
            If Not TypeOf _Parametri.Item("SERIES") Is JArray Then Exit Sub
            Dim SERIES As JArray = _Parametri.Item("SERIES")

            'Valuto la tabella da aggiornare...
            If NomeTabella <> "" AndAlso Not SERIES.Any(Function(jj) LCase(Convert.ToString(jj("TABLE"))) = LCase(NomeTabella)) Then Exit Sub

            ' Reached only when NomeTabella is empty or a series names that table, so an update
            ' for an unrelated table leaves the chart as it is.
            Resetta()
            Dim periodo As CDati.TipoPeriodo = _Parametri.Item("PERIOD").ToObject(Of Integer)
            For Each nS As JObject In SERIES
                Dim NL As String = nS.Item("TABLE")
                If IsNothing(NL) Or NL = "" Then Continue For
                Dim T As CDati.CTabellaDB = DB.CreaCTabellaDB(NT.Sistema, NL)
                If IsNothing(T) OrElse Not NT.NPER(T.Visualizzabile) Then Continue For
                Dim [CDATE] As String = nS.Item("CDATE")
                Dim CNUMBER As String = nS.Item("CNUMBER")
                If IsNothing([CDATE]) Or IsNothing(CNUMBER) Then Continue For
                ' A series whose date or number column is missing, empty or "[]" is skipped before
                ' NT.NPAR is applied to it.
                If [CDATE] = "" Or [CDATE] = "[]" Or CNUMBER = "" Or CNUMBER = "[]" Then Continue For
                [CDATE] = NT.NPAR([CDATE])
                CNUMBER = NT.NPAR(CNUMBER)
                Dim FILTRO As String = nS.Item("SQL").ToString
                Dim ListaS As List(Of String) = DB.RangeDataSQL(Now, periodo)
                Dim ListaD As List(Of Date) = DB.RangeData(Now, periodo)
                LabelControl2.Text = FormatDateTime(ListaD(0), DateFormat.ShortDate).ToString
                ' The end date is appended only when its year is less than 50 years past the
                ' current year.
                If Now.Year + 50 > ListaD(1).Year Then LabelControl2.Text &= " - " & FormatDateTime(ListaD(1), DateFormat.ShortDate).ToString

                Dim nCAMPO1 As String = [CDATE]
                Dim nCARG As String = nS.Item("CARGUMENT")
                ' CARGUMENT becomes the argument only when it names a field of the table;
                ' otherwise the date column is used, and when the two differ both are selected.
                If Not IsNothing(nCARG) AndAlso nCARG <> "" AndAlso nCARG <> "[]" AndAlso T.Campi.ContainsKey(NT.NPAR(nCARG)) Then nCAMPO1 = NT.NPAR(nCARG)
                Dim nCAMPO As String = If(nCAMPO1 <> [CDATE], nCAMPO1 & "," & [CDATE], nCAMPO1)

                Dim SQL As String = "SELECT " & CNUMBER & "," & nCAMPO & " FROM " & NL & " WHERE [" & [CDATE] & "] BETWEEN " & ListaS(0) & " AND " & ListaS(1) & " AND arc<9000"
                If NT.NPER(T.Scaricabile_SI) Then
                    SQL &= " AND eli=0"
                ElseIf NT.NPER(T.Scaricabile_SEL) Then
                    ' Rows must have eli 0 and the current user ID among the pipe-separated values
                    ' in uta.
                    SQL &= " AND eli=0 AND '|' + uta + '|' LIKE '%|" & NT.Sistema.IDUtente & "|%'"
                Else
                    SQL &= " AND eli=-1000"
                End If
                ' A filter rejected by NT.FiltroRacchiuso shows an error and skips only this
                ' series.
                If Not NT.FiltroRacchiuso(FILTRO) Then FM.VisualizzaErrore(NT.TR("SQLNOCORRET") & " (" & FILTRO & ")") : Continue For
                If FILTRO <> "" Then SQL &= " AND (" & FILTRO & ")"
                SQL &= " ORDER BY " & [CDATE]

                Dim etichetta As String = nS.Item("LABEL")
                If IsNothing(etichetta) OrElse etichetta = "" Then etichetta = T.EtichettaTabella
                Dim S As New Series()
                S.LegendText = NT.TRD(etichetta)
                S.ValueDataMembers(0) = CNUMBER
                S.Label.Visible = False
                S.DataSource = NT.Sistema.Tabella(SQL)
                If Not IsNothing(S.View) Then S.View.Color = NT.COLORE(nS.Item("COLOR").ToObject(Of Integer))
                S.ValueScaleType = ScaleType.Numerical
                S.ArgumentDataMember = nCAMPO1
                ' Date fields get a DateTime scale, numeric and check fields a numerical one, and
                ' all others a qualitative one.
                Select Case T.Campi(nCAMPO1).TipoCampo
                    Case CDati.TipoCampo.Data
                        S.ArgumentScaleType = ScaleType.DateTime
                    Case CDati.TipoCampo.Check, CDati.TipoCampo.NumeroIntero, CDati.TipoCampo.NumeroVirgola, CDati.TipoCampo.Valuta, CDati.TipoCampo.Percentuale
                        S.ArgumentScaleType = ScaleType.Numerical
                    Case Else
                        S.ArgumentScaleType = ScaleType.Qualitative
                End Select
                Me.ChartControl1.Series.Add(S)
            Next
        Catch ex As Exception
            FM.VisualizzaErrore(ex.Message)
        End Try
    End Sub
End Class
