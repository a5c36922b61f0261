' Pie-chart dashboard widget whose settings live in one JObject: a TITLE, a PERIOD, and a SERIES
' array with up to ten entries (TABLE, CDATE, CNUMBER, COLOR, SQL, LABEL). ImpostaParametri fills
' a grid dialog from that JObject and rebuilds the JObject from the user's answers. It then asks
' Padre to save the dashboard and calls AggiornaDati. AggiornaDati moves itself onto the UI thread
' and runs one SUM query per usable series over the chosen period. Each series that returns a row
' becomes one coloured pie point. Until a SERIES array is present, AggiornaDati returns without
' drawing anything.
Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Imports System.Runtime.InteropServices.ComTypes
Imports System.Security
Imports DevExpress.XtraCharts
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Controls
Imports Newtonsoft.Json.Linq

Friend Class CDGraficoTorta
  Implements IWidget

#Region "Variabili"
  Private _Padre As CDashBoard

  Private _TipoWidget As CDashBoard.TipoWidget = CDashBoard.TipoWidget.GraficoTorta
  Private _NomeWidget As String = NT.TR("CHARTPIE")

  ''' <summary>
  ''' Starts empty, so a fresh widget draws nothing until Parametri is set or the dialog is
  ''' confirmed; the Parametri setter replaces this object as a whole.
  ''' </summary>
  Private _Parametri As JObject = New JObject
  ''' <summary>
  ''' Kept separately from _Parametri and written back as TITLE each time Parametri is read.
  ''' </summary>
  Private Titolo As String = NT.TR("CHARTPIE")

#End Region
#Region "IWidget"
  ''' <summary>
  ''' PictureBox1_Click expects Tag to hold the hosting Panel.
  ''' </summary>
  Public Property TagC As Object Implements IWidget.TagC
    Get
      Return Me.Tag
    End Get
    Set(ByVal value As Object)
      Me.Tag = value
    End Set
  End Property
  Public Property DockC As DockStyle Implements IWidget.DockC
    Get
      Return Me.Dock
    End Get
    Set(ByVal value As DockStyle)
      Me.Dock = value
    End Set
  End Property
  Public Property Padre As CDashBoard Implements IWidget.Padre
    Get
      Return _Padre
    End Get
    Set(ByVal value As CDashBoard)
      _Padre = value
    End Set
  End Property

  Public ReadOnly Property TipoWidget As CDashBoard.TipoWidget Implements IWidget.TipoWidget
    Get
      Return _TipoWidget
    End Get
  End Property

  Public Property NomeWidget As String Implements IWidget.NomeWidget
    Get
      Return _NomeWidget
    End Get
    Set(ByVal value As String)
      _NomeWidget = value
    End Set
  End Property

#End Region
#Region "Costruttore"
  Public Sub New()
    InitializeComponent()
    LabelControl1.Text = Titolo
  End Sub
#End Region
#Region "Menu Widget"
  Public Property Parametri As JObject Implements IWidget.Parametri
    Get
      ' Remove before Add is needed because JObject.Add throws when the key already exists;
      ' reading the property therefore also updates _Parametri.
      _Parametri.Remove("TITLE")
      _Parametri.Add("TITLE", Titolo)
      Return _Parametri
    End Get
    Set(ByVal value As JObject)
      _Parametri = value
      ' An empty object leaves the current title untouched; a non-empty one is expected to contain
      ' TITLE.
      If _Parametri.Count > 0 Then
        Titolo = _Parametri("TITLE").ToString
        LabelControl1.Text = _Parametri("TITLE").ToString
      End If
    End Set
  End Property
  Public Sub ImpostaParametri() Implements IWidget.ImpostaParametri
    Dim grparam As FSceltaSuVGriglia = New FSceltaSuVGriglia
    grparam.Text = NT.TR("PARAMPIE")
    grparam.AggiungiRiga(NT.TR("TITLE"), "NOME", FSceltaSuVGriglia.TipoRiga.Testo)
    grparam.Valore("NOME") = Titolo

    grparam.AggiungiRiga(NT.TR("PERIOD"), "PERIODO", FSceltaSuVGriglia.TipoRiga.Periodi)
    ' When no PERIOD is stored, the dialog starts at 0.
    Dim xx = _Parametri("PERIOD")
    If Not IsNothing(xx) Then
      grparam.Valore("PERIODO") = xx
    Else
      grparam.Valore("PERIODO") = 0
    End If

    Dim arr = CType(_Parametri("SERIES"), JArray)
    ' A missing SERIES key gives Nothing, which is swapped for an empty array so that all ten
    ' groups appear blank.
    If IsNothing(arr) Then arr = New JArray

    ' Exactly ten groups are always shown, and each row key gets the group number as a suffix,
    ' e.g. "TABELLA3" for the third; the date and number rows are given the editor of the same
    ' group's TABELLA row.
    For i = 1 To 10
      grparam.AggiungiRigaCategoria(NT.TR("SERIES") & " " & i.ToString, "")
      grparam.AggiungiRiga(NT.TR("LABEL"), "ETICHETTA" & i.ToString, FSceltaSuVGriglia.TipoRiga.Testo)
      grparam.AggiungiRiga(NT.TR("TABLE"), "TABELLA" & i.ToString, FSceltaSuVGriglia.TipoRiga.ElencoTabelle)
      grparam.AggiungiRiga(NT.TR("FIELDDATE"), "CAMPODATA" & i.ToString, FSceltaSuVGriglia.TipoRiga.CampiData, grparam.RigaEditor("TABELLA" & i.ToString))
      grparam.AggiungiRiga(NT.TR("FIELDTOMISURE"), "CAMPOCONTROLLO" & i.ToString, FSceltaSuVGriglia.TipoRiga.CampiNumero, grparam.RigaEditor("TABELLA" & i.ToString))
      grparam.AggiungiRiga(NT.TR("COLOR"), "COLORE" & i.ToString, FSceltaSuVGriglia.TipoRiga.Colore)
      grparam.AggiungiRiga(NT.TR("FILTERSQL"), "FILTRO" & i.ToString, FSceltaSuVGriglia.TipoRiga.Testo)
      ' Stored entries fill the groups in order, so a two-entry array fills groups 1 and 2. Each
      ' missing key falls back to "" and a missing colour falls back to Red.
      If Not IsNothing(arr) AndAlso arr.Count >= i Then
        Dim v = arr(i - 1)("TABLE")
        If Not IsNothing(v) Then grparam.Valore("TABELLA" & i.ToString) = v Else grparam.Valore("TABELLA" & i.ToString) = ""
        v = arr(i - 1)("CDATE")
        If Not IsNothing(v) Then grparam.Valore("CAMPODATA" & i.ToString) = v Else grparam.Valore("CAMPODATA" & i.ToString) = ""
        v = arr(i - 1)("CNUMBER")
        If Not IsNothing(v) Then grparam.Valore("CAMPOCONTROLLO" & i.ToString) = v Else grparam.Valore("CAMPOCONTROLLO" & i.ToString) = ""
        v = arr(i - 1)("COLOR")
        If Not IsNothing(v) Then grparam.Valore("COLORE" & i.ToString) = NT.COLORE(v) Else grparam.Valore("COLORE" & i.ToString) = Color.Red
        v = arr(i - 1)("SQL")
        If Not IsNothing(v) Then grparam.Valore("FILTRO" & i.ToString) = v Else grparam.Valore("FILTRO" & i.ToString) = ""
        v = arr(i - 1)("LABEL")
        If Not IsNothing(v) Then grparam.Valore("ETICHETTA" & i.ToString) = v Else grparam.Valore("ETICHETTA" & i.ToString) = ""
      End If
    Next
    grparam.Height = 400
    grparam.ShowDialog()
    ' Closing with the X discards every edit; nothing is saved and no refresh happens.
    If grparam.ChiusoConX Then Exit Sub

    Titolo = grparam.Valore("NOME")
    LabelControl1.Text = NT.TRD(grparam.Valore("NOME"))
    _Parametri.Remove("PERIOD")
    _Parametri.Add("PERIOD", CInt(grparam.Valore("PERIODO")))
    ' The series list is rebuilt from scratch and groups without a table are dropped, so tables
    ' set only in groups 2 and 5 are saved as entries 0 and 1 and reappear in groups 1 and 2 the
    ' next time.
    Dim arv As JArray = New JArray
    For i = 1 To 10
      Dim tb As String
      tb = CType(grparam.Valore("TABELLA" & i.ToString), String)
      If tb <> "" Then
        Dim co As JObject = New JObject
        co.Add("TABLE", tb)
        co.Add("CDATE", CType(grparam.Valore("CAMPODATA" & i.ToString), String).ToString)
        co.Add("LABEL", CType(grparam.Valore("ETICHETTA" & i.ToString), String).ToString)
        co.Add("CNUMBER", CType(grparam.Valore("CAMPOCONTROLLO" & i.ToString), String).ToString)
        ' Saved as an integer, which AggiornaDati reads back with ToObject(Of Integer) and passes
        ' through NT.COLORE.
        co.Add("COLOR", CInt(NT.COLORE(grparam.Valore("COLORE" & i.ToString))))
        co.Add("SQL", CType(grparam.Valore("FILTRO" & i.ToString), String).ToString)
        arv.Add(co)
      End If
    Next
    _Parametri.Remove("SERIES")
    _Parametri.Add("SERIES", arv)
    ' Saving happens before the refresh; AggiornaDati("") with an empty name skips the table-name
    ' check and redraws every series.
    Padre.SalvaDashBoard(NT.Sistema.NomeUtente, True)
    FM.SincronizzaSilenzioso()
    AggiornaDati("")
  End Sub
#End Region
#Region "Gestione Dati"
  ''' <summary>
  ''' Has the same signature as AggiornaDati so that the call can be marshalled through Invoke.
  ''' </summary>
  Delegate Sub CallBackAggiornaDati(ByVal NomeTabella As String)
  Public Sub AggiornaDati(NomeTabella As String) Implements IWidget.AggiornaDati
    Try
      ' A call from another thread is re-issued through FM.Invoke with the same table name and
      ' returns here, so everything below runs on the control's thread.
      If ChartControl1.InvokeRequired Then
        Dim d As New CallBackAggiornaDati(AddressOf AggiornaDati)
        FM.Invoke(d, New Object() {NomeTabella})
        Exit Sub
      End If

      ' Also covers a missing SERIES key, because Nothing is not a JArray.
      If Not TypeOf _Parametri("SERIES") Is JArray Then Exit Sub
      Dim arrcampi = CType(_Parametri("SERIES"), JArray)
      If IsNothing(arrcampi) Then Exit Sub
      'Se non ho aggiornamenti annullo la procedura
      If NomeTabella <> "" Then
        ' The comparison ignores case, so "Ordini" matches a series on "ORDINI"; if no series
        ' matches, the chart keeps its previous points.
        Dim trovato As Boolean = False
        For Each coppia As JObject In arrcampi
          Dim tabella = coppia("TABLE")
          If Not IsNothing(tabella) AndAlso LCase(tabella.ToString) = LCase(NomeTabella) Then
            trovato = True
            Exit For
          End If
        Next
        If trovato = False Then Exit Sub
      End If
      'Azzero i dati
      Resetta()
      'Individuo il periodo di intervallo
      Dim pp As CDati.TipoPeriodo = _Parametri("PERIOD").ToObject(Of Integer)
      'Per ogni serie
      Dim ArrPoint As List(Of Object()) = New List(Of Object())()
      For Each Coppia As JObject In arrcampi
        Dim Tabella As String = Coppia("TABLE")
        ' A series with no table is skipped without resetting anything else.
        If IsNothing(Tabella) Or Tabella = "" Then Continue For
        Dim Ctb As CDati.CTabellaDB = DB.CreaCTabellaDB(NT.Sistema, Tabella)
        ' Series whose table cannot be created, or whose Visualizzabile flag fails NT.NPER, are
        ' skipped without notice.
        If IsNothing(Ctb) OrElse NT.NPER(Ctb.Visualizzabile) = False Then Continue For
        Dim Campodata As String = Coppia("CDATE")
        If IsNothing(Campodata) Then Continue For
        ' Both "" and "[]" count as no field chosen.
        If Campodata = "" Or Campodata = "[]" Then Continue For
        Campodata = NT.NPAR(Campodata)
        Dim CampoControllo As String = Coppia("CNUMBER")
        If IsNothing(CampoControllo) Then Continue For
        If CampoControllo = "" Or CampoControllo = "[]" Then Continue For
        CampoControllo = NT.NPAR(CampoControllo)
        ' COLOR and SQL are read without a presence check; if either is missing the exception is
        ' caught by the outer Catch, and because Resetta has already run, the chart stays empty.
        Dim xcolore As Color = NT.COLORE(Coppia("COLOR").ToObject(Of Integer))
        Dim FiltroSQL As String = Coppia("SQL").ToString
        ' Both ranges come from Now and the same period: Range supplies the SQL bounds and
        ' RangeVera supplies the dates for the header, index 0 being the start and index 1 the
        ' end.
        Dim Range = DB.RangeDataSQL(Now, pp)
        Dim RangeVera = DB.RangeData(Now, pp)
        'Imposto header
        If Year(Now) + 50 <= RangeVera(1).Year Then
          LabelControl2.Text = FormatDateTime(RangeVera(0), DateFormat.ShortDate).ToString
        Else
          LabelControl2.Text = FormatDateTime(RangeVera(0), DateFormat.ShortDate).ToString & " - " & FormatDateTime(RangeVera(1), DateFormat.ShortDate).ToString
        End If
        Dim sql As String = ""
        ' Three query variants are possible: Scaricabile_SI keeps rows with eli=0, Scaricabile_SEL
        ' additionally requires the user id in the pipe-separated uta list, and all other tables
        ' keep rows with eli=-1000.
        If NT.NPER(Ctb.Scaricabile_SI) Then
          sql = "SELECT SUM(" & CampoControllo & ") as ttt FROM " & Tabella & " WHERE [" & Campodata & "] BETWEEN " & Range(0) & " AND " & Range(1) & " AND eli=0 AND arc<9000"
        ElseIf NT.NPER(Ctb.Scaricabile_SEL) Then
          ' Wrapping uta in pipes makes the match exact, e.g. uta "3|7" becomes "|3|7|" and
          ' matches '%|7|%' for user 7, but user 17 does not match it.
          sql = "SELECT SUM(" & CampoControllo & ") as ttt FROM " & Tabella & " WHERE [" & Campodata & "] BETWEEN " & Range(0) & " AND " & Range(1) & " AND eli=0 AND arc<9000" & " AND " & "'|' + uta + '|' LIKE '%|" & NT.Sistema.IDUtente & "|%'"
        Else
          sql = "SELECT SUM(" & CampoControllo & ") as ttt FROM " & Tabella & " WHERE [" & Campodata & "] BETWEEN " & Range(0) & " AND " & Range(1) & " AND eli=-1000 AND arc<9000"
        End If
        ' A filter that fails NT.FiltroRacchiuso shows an error and skips only this series; the
        ' other series still load.
        If Not NT.FiltroRacchiuso(FiltroSQL) Then FM.VisualizzaErrore(NT.TR("SQLNOCORRET") & " (" & FiltroSQL & ")") : Continue For
        ' The parentheses stop an OR inside the user filter from widening the date, eli and arc
        ' conditions.
        If FiltroSQL <> "" Then sql &= " AND (" & FiltroSQL & ")"
        Dim tbn = NT.Sistema.Tabella(sql)
        Dim ett As String = Coppia("LABEL")
        ' The table's own label is used when LABEL is missing or empty.
        If IsNothing(ett) Then ett = Ctb.EtichettaTabella
        If ett = "" Then ett = Ctb.EtichettaTabella
        If tbn.Rows.Count > 0 Then
          Dim rowcorr = tbn.Rows(0)
          ' Each point is stored as label, value and colour, in the order the drawing loop below
          ' reads them.
          ArrPoint.Add({NT.TRD(ett), NT.CheckValueDBNull(rowcorr("ttt")), xcolore})
        End If
      Next
      'Se non ho valori esco
      If ArrPoint.Count = 0 Then Exit Sub
      'Inserisco le serie
      Dim serie = ChartControl1.Series(0)
      serie.Points.Clear()
      For Each cc In ArrPoint
        ' The label becomes the point's argument, and the sum is its only value.
        Dim xp As SeriesPoint = New SeriesPoint(cc(0), New Object() {cc(1)}, 0)
        xp.Color = cc(2)
        serie.Points.Add(xp)
      Next
    Catch ex As Exception
      ' Any error during the refresh is reported through FM.VisualizzaErrore instead of
      ' propagating to the caller.
      FM.VisualizzaErrore(ex.Message)
    End Try
  End Sub
  ''' <summary>
  ''' Called only after the table-name check succeeds, so an unrelated update never clears the
  ''' chart.
  ''' </summary>
  Private Sub Resetta()
    LabelControl2.Text = NT.TR("SETPARAM")
    ChartControl1.Series(0).Points.Clear()
  End Sub
#End Region
  Public Property VisualizzaBordo As Boolean Implements IWidget.VisualizzaBordo
    Get
      ' Only BorderStyles.Default counts as visible; any other style is reported as False.
      If PanelControl1.BorderStyle = BorderStyles.Default Then
        Return True
      Else
        Return False
      End If
    End Get
    Set(ByVal value As Boolean)
      ' Setting True restores only the border style; the header row, Panel1, colours, font and
      ' column width changed by False are not put back.
      If value Then
        PanelControl1.BorderStyle = BorderStyles.Default
      Else
        'Bordo non visibile
        PanelControl1.BorderStyle = BorderStyles.NoBorder
        'Nascondo Header pannello
        TableLayoutPanel1.RowStyles(1).Height = 0
        Panel1.Visible = False
        'Pannello Header
        LabelControl1.BackColor = NT.ColoreSfondo
        LabelControl2.BackColor = NT.ColoreSfondo
        TableLayoutPanel2.BackColor = NT.ColoreSfondo
        ' The font keeps its family and only its size changes, to 14.
        LabelControl1.Font = New Font(LabelControl1.Font.Name, 14)
        LabelControl1.ForeColor = Color.Gray
        TableLayoutPanel2.ColumnStyles(0).Width = 0
      End If
    End Set
  End Property

  Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click
    ' Tag must be a Panel whose first control is this widget as an IWidget; any other content
    ' makes these casts throw.
    Dim pnl = CType(Me.Tag, Panel)
    Dim wid = CType(pnl.Controls(0), IWidget)
    FM.ResettaPopMenu()
    Padre.CreaMenuWidget(wid, pnl)
  End Sub

End Class
