' A dashboard widget that draws a line chart from up to ten configured series, each read from a
' database table over a chosen period. Its configuration lives in the _Parametri JObject, whose
' SERIES array holds one object per series with TABLE, CDATE, CNUMBER, CARGUMENT, COLOR, SQL and
' LABEL keys. ImpostaParametri fills a grid dialog from that array, writes the edited values back,
' saves the dashboard and then calls AggiornaDati with an empty name. AggiornaDati clears the
' chart through Resetta and rebuilds every series: it builds one SELECT per series, loads a
' DataTable and binds it to a new Series on ChartControl1.
Imports DevExpress.XtraCharts
Imports DevExpress.XtraEditors.Controls
Imports Newtonsoft.Json.Linq

Partial Friend Class CDGraficoLinea
    Implements IWidget

    ''' <summary>
    ''' The getter returns True only for the Default border style. Setting True only restores the
    ''' border, while setting False also collapses row 1 of TableLayoutPanel1, hides Panel1, zeroes
    ''' column 0 of TableLayoutPanel2 and restyles the title, and setting True later does not undo
    ''' those layout changes.
    ''' </summary>
    Public Property VisualizzaBordo As Boolean Implements IWidget.VisualizzaBordo
        Get
            If PanelControl1.BorderStyle = BorderStyles.Default Then Return True
            Return False
        End Get
        Set(value As Boolean)
            If value Then
                PanelControl1.BorderStyle = BorderStyles.Default
            Else
                PanelControl1.BorderStyle = BorderStyles.NoBorder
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

    ''' <summary>
    ''' Has the same signature as AggiornaDati, so AggiornaDati can be handed to FM.Invoke when it
    ''' is called off the control's thread.
    ''' </summary>
    Public Delegate Sub CallBackAggiornaDati([NomeTabella] As String)

    Public Sub AggiornaDati([NomeTabella] As String) Implements IWidget.AggiornaDati
        Try
            ' When ChartControl1 reports InvokeRequired, this pass only forwards the same table
            ' name to FM.Invoke through the delegate, and all the work is in the Else branch.
            If ChartControl1.InvokeRequired Then
                Dim d As New CallBackAggiornaDati(AddressOf AggiornaDati)
                FM.Invoke(d, New Object() {[NomeTabella]})
            Else
                ' A missing or non-array SERIES leaves the chart untouched, as with a new widget
                ' whose _Parametri is still empty.
                If Not TypeOf _Parametri.Item("SERIES") Is JArray Then Exit Sub
                Dim SERIES As JArray = _Parametri.Item("SERIES")
                If IsNothing(SERIES) Then Exit Sub

                'Valuto la tabella da aggiornare...
                If [NomeTabella] <> "" Then
                    ' A non-empty NomeTabella is a change notice: the chart is rebuilt only if
                    ' some series reads that table, compared case-insensitively. An empty name, as
                    ' ImpostaParametri passes, skips this test and always rebuilds.
                    Dim TROVATA As Boolean = False
                    For Each jj As JObject In SERIES
                        ' Inside this loop NT is a local holding the series' TABLE token, and it
                        ' hides the NT used elsewhere in the class.
                        Dim NT As Object = jj("TABLE")
                        If Not IsNothing(NT) Then
                            If LCase(NT.ToString) = LCase([NomeTabella]) Then
                                TROVATA = True
                                Exit For
                            End If
                        End If
                    Next

                    If Not TROVATA Then Exit Sub
                End If

                ' Clears LabelControl2 and every existing series, so each call rebuilds the chart
                ' fully. If no series reaches the range step, the caption keeps the SETPARAM text.
                Resetta()

                ' PERIOD is stored as an integer and cast to CDati.TipoPeriodo. If it is missing,
                ' the call throws and the Catch reports the error.
                Dim periodo As CDati.TipoPeriodo = _Parametri.Item("PERIOD").ToObject(Of Integer)

                For Each nS As JObject In SERIES
                    Dim NL As String = nS.Item("TABLE")
                    If IsNothing(NL) Or NL = "" Then Continue For
                    Dim T As CDati.CTabellaDB = DB.CreaCTabellaDB(NT.Sistema, NL)
                    If Not IsNothing(T) Then
                        ' A series whose table fails the NT.NPER check on T.Visualizzabile is
                        ' skipped without any message.
                        If NT.NPER(T.Visualizzabile) Then
                            Dim [CDATE] As String = nS.Item("CDATE")
                            If IsNothing([CDATE]) Then Continue For
                            ' "[]" counts as empty here and for CNUMBER, so either field left at
                            ' that value drops the series.
                            If [CDATE] = "" Or [CDATE] = "[]" Then Continue For
                            [CDATE] = NT.NPAR([CDATE])
                            Dim CNUMBER As String = nS.Item("CNUMBER")
                            If IsNothing(CNUMBER) Then Continue For
                            If CNUMBER = "" Or CNUMBER = "[]" Then Continue For
                            CNUMBER = NT.NPAR(CNUMBER)
                            ' COLOR must be present. If it is missing, the exception ends the
                            ' whole loop, and series already added stay on the chart.
                            Dim C1 As Color = NT.COLORE(nS.Item("COLOR").ToObject(Of Integer))
                            Dim FILTRO As String = nS.Item("SQL").ToString
                            ' ListaS supplies the two SQL bounds at index 0 and 1. ListaD is used
                            ' only for the caption below.
                            Dim ListaS As List(Of String) = DB.RangeDataSQL(Now, periodo)
                            Dim ListaD As List(Of Date) = DB.RangeData(Now, periodo)
                            ' An upper bound at least 50 years past the current year is shown as
                            ' open-ended, with only the start date. A bound 60 years out shows
                            ' "start", and one a year out shows "start - end". Each drawn series
                            ' rewrites the caption.
                            If Now.Year + 50 <= ListaD(1).Year Then
                                LabelControl2.Text = FormatDateTime(ListaD(0), DateFormat.ShortDate).ToString
                            Else
                                LabelControl2.Text = FormatDateTime(ListaD(0), DateFormat.ShortDate).ToString & " - " & FormatDateTime(ListaD(1), DateFormat.ShortDate).ToString
                            End If

                            ' The argument column defaults to the date column. CARGUMENT replaces
                            ' it only when, after NT.NPAR, it names a key in T.Campi.
                            Dim nCAMPO1 As String = [CDATE]
                            Dim nCAMPO As String
                            Dim nCARG As String = nS.Item("CARGUMENT")
                            If Not IsNothing(nCARG) Then
                                If nCARG <> "" And nCARG <> "[]" Then
                                    nCARG = NT.NPAR(nCARG)
                                    If T.Campi.ContainsKey(nCARG) Then nCAMPO1 = nCARG
                                End If
                            End If

                            ' With CNUMBER=Importo, CDATE=Data and CARGUMENT=Cliente, the query
                            ' selects "Importo,Cliente,Data". When no separate argument is used,
                            ' it selects just "Importo,Data".
                            If nCAMPO1 <> [CDATE] Then nCAMPO = nCAMPO1 & "," & [CDATE] Else nCAMPO = nCAMPO1

                            Dim SQL As String = ""
                            ' Which clause is used depends on the table's download flags:
                            ' Scaricabile_SI adds eli=0, Scaricabile_SEL adds eli=0 plus the user
                            ' match, and any other table gets eli=-1000. All three share the date
                            ' range and arc<9000.
                            If NT.NPER(T.Scaricabile_SI) Then
                                SQL = "SELECT " & CNUMBER & "," & nCAMPO & " FROM " & NL & " WHERE [" & [CDATE] & "] BETWEEN " & ListaS(0) & " AND " & ListaS(1) & " AND eli=0 AND arc<9000"
                            ElseIf NT.NPER(T.Scaricabile_SEL) Then
                                ' Wrapping uta in '|' means a row matches only when the whole user
                                ' ID appears between delimiters. For ID 7, uta "17|7" gives
                                ' '|17|7|', which matches '%|7|%', while uta "17" does not.
                                SQL = "SELECT " & CNUMBER & "," & nCAMPO & " FROM " & NL & " WHERE [" & [CDATE] & "] BETWEEN " & ListaS(0) & " AND " & ListaS(1) & " AND eli=0 AND arc<9000 AND '|' + uta + '|' LIKE '%|" & NT.Sistema.IDUtente & "|%'"
                            Else
                                SQL = "SELECT " & CNUMBER & "," & nCAMPO & " FROM " & NL & " WHERE [" & [CDATE] & "] BETWEEN " & ListaS(0) & " AND " & ListaS(1) & " AND eli=-1000 AND arc<9000"
                            End If
                            If FILTRO <> "" Then
                                ' A filter rejected by NT.FiltroRacchiuso shows an error and drops
                                ' only this series. An accepted filter is appended in parentheses
                                ' so that its ORs stay inside the AND chain, and both branches
                                ' order by the date column so the points follow time.
                                If Not NT.FiltroRacchiuso(FILTRO) Then FM.VisualizzaErrore(NT.TR("SQLNOCORRET") & " (" & FILTRO & ")") : Continue For
                                SQL &= " AND (" & FILTRO & ") ORDER BY " & [CDATE]
                            Else
                                SQL &= " ORDER BY " & [CDATE]
                            End If

                            Dim TAB1 As DataTable = NT.Sistema.Tabella(SQL)


                            Dim etichetta As String = nS.Item("LABEL")
                            ' The table's own label is used when LABEL is missing or empty.
                            If IsNothing(etichetta) Then etichetta = T.EtichettaTabella
                            If etichetta = "" Then etichetta = T.EtichettaTabella

                            ' Values come from the CNUMBER column and arguments from nCAMPO1.
                            ' Point labels and line markers are hidden.
                            Dim S As New Series()
                            S.LegendText = NT.TRD(etichetta)
                            S.ValueDataMembers(0) = CNUMBER
                            S.Label.Visible = False
                            S.DataSource = TAB1
                            Dim V As New LineSeriesView With {.Color = C1}
                            V.LineMarkerOptions.Visible = False
                            S.View = V
                            S.ValueScaleType = ScaleType.Numerical
                            S.ArgumentDataMember = nCAMPO1
                            ' The argument scale follows the argument field's type: dates get
                            ' DateTime, check and numeric kinds get Numerical, and everything else
                            ' gets Qualitative.
                            If T.Campi(nCAMPO1).TipoCampo = CDati.TipoCampo.Data Then
                                S.ArgumentScaleType = ScaleType.DateTime
                            ElseIf T.Campi(nCAMPO1).TipoCampo = CDati.TipoCampo.Check Or
                                T.Campi(nCAMPO1).TipoCampo = CDati.TipoCampo.NumeroIntero Or
                                T.Campi(nCAMPO1).TipoCampo = CDati.TipoCampo.NumeroVirgola Or
                                T.Campi(nCAMPO1).TipoCampo = CDati.TipoCampo.Valuta Or
                                 T.Campi(nCAMPO1).TipoCampo = CDati.TipoCampo.Percentuale Then
                                S.ArgumentScaleType = ScaleType.Numerical
                            Else
                                S.ArgumentScaleType = ScaleType.Qualitative
                            End If
                            Me.ChartControl1.Series.Add(S)
                        End If
                    End If
                Next
            End If
        Catch ex As Exception
            ' Any exception during the rebuild ends it with a message. Series added before the
            ' failure remain.
            FM.VisualizzaErrore(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Shared by every rebuild and called before any series is added.
    ''' </summary>
    Private Sub Resetta()
        LabelControl2.Text = NT.TR("SETPARAM")
        ChartControl1.Series.Clear()
    End Sub


    ''' <summary>
    ''' PictureBox1_Click reads this Tag as the Panel hosting the widget.
    ''' </summary>
    Public Property TagC As Object Implements IWidget.TagC
        Get
            Return Me.Tag
        End Get
        Set(value As Object)
            Me.Tag = value
        End Set
    End Property

    Public Property DockC As DockStyle Implements IWidget.DockC
        Get
            Return Me.Dock
        End Get
        Set(value As DockStyle)
            Me.Dock = value
        End Set
    End Property

    ''' <summary>
    ''' Used to save the dashboard after configuration and to build the widget's menu.
    ''' </summary>
    Private _Padre As CDashBoard
    Public Property Padre As CDashBoard Implements IWidget.Padre
        Get
            Return _Padre
        End Get
        Set(value As CDashBoard)
            _Padre = value
        End Set
    End Property

    Private _TipoWidget As CDashBoard.TipoWidget = CDashBoard.TipoWidget.GraficoLinea
    Public ReadOnly Property TipoWidget As CDashBoard.TipoWidget Implements IWidget.TipoWidget
        Get
            Return _TipoWidget
        End Get
    End Property

    ''' <summary>
    ''' A default display name that callers can overwrite.
    ''' </summary>
    Private _NomeWidget As String = "Grafico Linea"
    Public Property NomeWidget As String Implements IWidget.NomeWidget
        Get
            Return _NomeWidget
        End Get
        Set(value As String)
            _NomeWidget = value
        End Set
    End Property

    ''' <summary>
    ''' Field initializers run before this body, so Titolo already holds the translated CHART text
    ''' when the label is set.
    ''' </summary>
    Sub New()
        InitializeComponent()
        LabelControl1.Text = Titolo
    End Sub

    ''' <summary>
    ''' Starts empty, so AggiornaDati exits at the SERIES check until parameters are set or
    ''' configured.
    ''' </summary>
    Private _Parametri As New JObject
    Private Titolo As String = NT.TR("CHART")
    Public Property Parametri As JObject Implements IWidget.Parametri
        Get
            ' JObject.Add throws on an existing key, so TITLE is removed first. Every read
            ' rewrites TITLE with the current Titolo, so saved JSON carries it.
            _Parametri.Remove("TITLE")
            _Parametri.Add("TITLE", Titolo)
            Return _Parametri
        End Get
        Set(value As JObject)
            _Parametri = value
            ' An empty object keeps the current title. A non-empty one must contain TITLE, or the
            ' ToString call throws.
            If _Parametri.Count > 0 Then
                Titolo = _Parametri("TITLE").ToString
                LabelControl1.Text = NT.TRD(Titolo)
            End If
        End Set
    End Property

    Public Sub ImpostaParametri() Implements IWidget.ImpostaParametri
        'Seleziono la tabella...
        Using FS As New FSceltaSuVGriglia
        FS.Text = NT.TR("PARAMLINE")
        FS.AggiungiRiga(NT.TR("TITLE"), "NOME", FSceltaSuVGriglia.TipoRiga.Testo, Nothing)
        FS.Valore("NOME") = Titolo
        FS.AggiungiRiga(NT.TR("PERIOD"), "PERIODO", FSceltaSuVGriglia.TipoRiga.Periodi, Nothing)
        ' A missing PERIOD is shown as 0.
        Dim PERIOD As Object = _Parametri("PERIOD")
        If Not IsNothing(PERIOD) Then
            FS.Valore("PERIODO") = PERIOD
        Else
            FS.Valore("PERIODO") = 0
        End If
        Dim SERIES As JArray = _Parametri("SERIES")
        If IsNothing(SERIES) Then
            SERIES = New JArray
        End If
        ' Always shows ten series blocks, whatever number is stored.
        Dim N As Integer = 1
        Do
            FS.AggiungiRigaCategoria(NT.TR("SERIES") & " " & N.ToString, "")
            FS.AggiungiRiga(NT.TR("LABEL"), "ETICHETTA" & N.ToString, FSceltaSuVGriglia.TipoRiga.Testo, Nothing)
            FS.AggiungiRiga(NT.TR("TABLE"), "TABELLA" & N.ToString, FSceltaSuVGriglia.TipoRiga.ElencoTabelle, Nothing)
            ' The field rows are given the editor of the same block's TABELLA row.
            FS.AggiungiRiga(NT.TR("FIELDDATE"), "CAMPODATA" & N.ToString, FSceltaSuVGriglia.TipoRiga.CampiData, FS.RigaEditor("TABELLA" & N.ToString))
            FS.AggiungiRiga(NT.TR("FIELDTOMISURE"), "CAMPOCONTROLLO" & N.ToString, FSceltaSuVGriglia.TipoRiga.CampiNumero, FS.RigaEditor("TABELLA" & N.ToString))
            FS.AggiungiRiga(NT.TR("ARGUMENTFIELD"), "CAMPOARGOMENTO" & N.ToString, FSceltaSuVGriglia.TipoRiga.CampiTotali, FS.RigaEditor("TABELLA" & N.ToString))
            FS.AggiungiRiga(NT.TR("COLOR"), "COLORE" & N.ToString, FSceltaSuVGriglia.TipoRiga.Colore, Nothing)
            FS.AggiungiRiga(NT.TR("FILTERSQL"), "FILTRO" & N.ToString, FSceltaSuVGriglia.TipoRiga.Testo, Nothing)
            ' Block N is prefilled from stored series N-1 only when that many exist. Saving drops
            ' blocks with no table, so filling blocks 1 and 3 saves two series, which reopen as
            ' blocks 1 and 2.
            If Not IsNothing(SERIES) AndAlso SERIES.Count >= N Then
                Dim V As Object = SERIES(N - 1)("TABLE")
                If Not IsNothing(V) Then
                    FS.Valore("TABELLA" & N.ToString) = V
                Else
                    FS.Valore("TABELLA" & N.ToString) = ""
                End If
                V = SERIES(N - 1)("CDATE")
                If Not IsNothing(V) Then
                    FS.Valore("CAMPODATA" & N.ToString) = V
                Else
                    FS.Valore("CAMPODATA" & N.ToString) = ""
                End If
                V = SERIES(N - 1)("CNUMBER")
                If Not IsNothing(V) Then
                    FS.Valore("CAMPOCONTROLLO" & N.ToString) = V
                Else
                    FS.Valore("CAMPOCONTROLLO" & N.ToString) = ""
                End If
                V = SERIES(N - 1)("COLOR")
                If Not IsNothing(V) Then
                    FS.Valore("COLORE" & N.ToString) = NT.COLORE(CInt(V))
                Else
                    ' A series without COLOR is shown as red.
                    FS.Valore("COLORE" & N.ToString) = Color.Red
                End If
                V = SERIES(N - 1)("SQL")
                If Not IsNothing(V) Then
                    FS.Valore("FILTRO" & N.ToString) = V
                Else
                    FS.Valore("FILTRO" & N.ToString) = ""
                End If
                V = SERIES(N - 1)("LABEL")
                If Not IsNothing(V) Then
                    FS.Valore("ETICHETTA" & N.ToString) = V
                Else
                    FS.Valore("ETICHETTA" & N.ToString) = ""
                End If
                V = SERIES(N - 1)("CARGUMENT")
                If Not IsNothing(V) Then
                    FS.Valore("CAMPOARGOMENTO" & N.ToString) = V
                Else
                    FS.Valore("CAMPOARGOMENTO" & N.ToString) = ""
                End If
            End If
            N += 1
        Loop Until N > 10
        FS.Height = 400
        FS.ShowDialog()
        ' Closing with X discards all edits: nothing is saved and nothing is refreshed.
        If FS.ChiusoConX Then Exit Sub
        Titolo = FS.Valore("NOME")
        LabelControl1.Text = NT.TRD(FS.Valore("NOME"))
        _Parametri.Remove("PERIOD")
        _Parametri.Add("PERIOD", CInt(FS.Valore("PERIODO")))

        ' SERIES is rebuilt from the dialog and replaces the old array as a whole.
        Dim NS As New JArray()
        For I As Integer = 1 To 10
            Dim NOME As String = FS.Valore("TABELLA" & I.ToString)
            If NOME <> "" Then
                Dim S As New JObject
                S.Add("TABLE", NOME)
                S.Add("CDATE", FS.Valore("CAMPODATA" & I.ToString).ToString)
                S.Add("LABEL", FS.Valore("ETICHETTA" & I.ToString).ToString)
                S.Add("CNUMBER", FS.Valore("CAMPOCONTROLLO" & I.ToString).ToString)
                S.Add("CARGUMENT", FS.Valore("CAMPOARGOMENTO" & I.ToString).ToString)
                ' Stored as an integer, which matches the integer read back by AggiornaDati.
                S.Add("COLOR", CInt(NT.COLORE(FS.Valore("COLORE" & I.ToString))))
                S.Add("SQL", FS.Valore("FILTRO" & I.ToString).ToString)

                NS.Add(S)
            End If
        Next
        _Parametri.Remove("SERIES")
        _Parametri.Add("SERIES", NS)
        End Using
        ' Runs after the dialog is disposed. The empty name passed to AggiornaDati forces a full
        ' rebuild.
        Padre.SalvaDashBoard(NT.Sistema.NomeUtente, True)
        FM.SincronizzaSilenzioso()
        AggiornaDati("")
    End Sub

    Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click
        ' Takes the first control of the hosting panel as the widget the menu is built for.
        Dim PNL As Panel = Tag
        Dim WG As IWidget = PNL.Controls(0)
        FM.ResettaPopMenu()
        Padre.CreaMenuWidget(WG, PNL)
    End Sub
End Class
