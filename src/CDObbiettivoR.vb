' A dashboard widget that shows progress toward a numeric goal on a circular gauge. It sums a
' numeric column of a table over a date range, compares the total with the goal, and fills the
' gauge with the percentage, capped at 100. All settings live in the _Parametri JObject under the
' keys TABLE, CDATE, CNUMBER, CVALUE, PERIOD, COLOR, SQL and TITLE. ImpostaParametri edits these
' settings in a dialog, saves the dashboard through Padre, and then calls AggiornaDati("") to
' redraw. AggiornaDati can be called from another thread and re-enters itself through FM.Invoke
' when LabelControl2 reports InvokeRequired.
Partial Class CDObbiettivoR
    Implements IWidget

    Public Property VisualizzaBordo As Boolean Implements IWidget.VisualizzaBordo
        Get
            ' Reports True only for the Default border style, so any other border style reads as
            ' False.
            If (PanelControl1.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.Default) Then
                Return True
            Else
                Return False
            End If
        End Get
        Set(ByVal Valore As Boolean)
            If (Valore = True) Then
                PanelControl1.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.Default
            Else
                ' Turning the border off also strips the frame: it collapses row 1, hides Panel1,
                ' sets the backgrounds to NT.ColoreSfondo, makes the title grey at size 14, and
                ' collapses the first column. Setting True afterwards restores only the border
                ' style.
                PanelControl1.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
                TableLayoutPanel1.RowStyles(1).Height = 0
                Panel1.Visible = False
                LabelControl1.BackColor = NT.ColoreSfondo
                LabelControl2.BackColor = NT.ColoreSfondo
                TableLayoutPanel2.BackColor = NT.ColoreSfondo
                LabelControl1.Font = New Drawing.Font(LabelControl1.Font.Name, 14)
                LabelControl1.ForeColor = Color.Gray
                TableLayoutPanel2.ColumnStyles(0).Width = 0
            End If
        End Set
    End Property

    Public Delegate Sub CallBackAggiornaDati(ByVal NomeTabella As String)

    Sub AggiornaDati(ByVal NomeTabella As String) Implements IWidget.AggiornaDati
        Try
            ' The check is made on LabelControl2, and the call repeats itself with the same table
            ' name through FM.Invoke.
            If LabelControl2.InvokeRequired Then
                Dim d As New CallBackAggiornaDati(AddressOf AggiornaDati)
                FM.Invoke(d, New Object() {NomeTabella})
            Else
                If IsNothing(_Parametri("TABLE")) Then Exit Sub

                ' An empty name means an unconditional refresh. Otherwise the widget refreshes
                ' only when the name matches TABLE, ignoring case.
                If NomeTabella <> "" Then
                    Dim NT As String = _Parametri("TABLE").ToString
                    If IsNothing(NT) Then Exit Sub
                    If UCase(NT) <> UCase(NomeTabella) Then Exit Sub
                End If

                'Inizializza Tutto
                Me.Resetta()

                'Controlli di sicurezza
                Dim Tab As String = _Parametri("TABLE")
                ' Resetta has already run at this point, so every early exit leaves the gauge at
                ' 0, both values showing "-" and LabelControl2 showing the SETPARAM text.
                If IsNothing(Tab) Or Tab = "" Then Exit Sub
                Dim CT As CDati.CTabellaDB = DB.CreaCTabellaDB(NT.Sistema, Tab)
                If IsNothing(CT) Then Exit Sub
                ' When NT.NPER fails for CT.Visualizzabile, a message replaces the date range and
                ' no query is run.
                If NT.NPER(CT.Visualizzabile) = False Then LabelControl2.Text = NT.TR("NOPERVIS") : Exit Sub
                Dim Cdata As String = _Parametri("CDATE")
                If IsNothing(Cdata) Then Exit Sub
                ' "[]" counts as unset in the same way as an empty string. The same rule applies
                ' to CNUMBER below.
                If Cdata = "" Or Cdata = "[]" Then Exit Sub
                Cdata = NT.NPAR(Cdata)
                Dim Cnumber As String = _Parametri("CNUMBER")
                If IsNothing(Cnumber) Then Exit Sub
                If Cnumber = "" Or Cnumber = "[]" Then Exit Sub
                Cnumber = NT.NPAR(Cnumber)
                Dim Cvalue As Single = _Parametri("CVALUE")
                If IsNothing(Cvalue) Then Cvalue = 0
                ' PERIOD is stored as an integer and converted here to the TipoPeriodo enum.
                Dim Periodo As CDati.TipoPeriodo = _Parametri("PERIOD").ToObject(Of Integer)
                Dim Col As Color = NT.COLORE(_Parametri("COLOR").ToObject(Of Integer))
                Dim SQL As String = _Parametri("SQL").ToString


                'Setta il Goal
                Dim Vis As String = ""
                Vis = Format(Cvalue, "0.00")
                ' The goal is scaled for display. For example, 2500 becomes "2.50", is passed
                ' through NT.CONVI, and gets a "K" suffix. Values below 1000 keep the plain "0.00"
                ' format.
                If Cvalue >= 1000 And Cvalue < 1000000 Then
                    Vis = NT.CONVI(Format(Cvalue / 1000, "0.00")) & "K"
                ElseIf Cvalue >= 1000000 Then
                    Vis = NT.CONVI(Format(Cvalue / 1000000, "0.00")) & "M"
                End If
                LabelComponent2.Text = Vis

                'Carica i dati
                Dim Dati As List(Of String) = DB.RangeDataSQL(Now, Periodo)
                Dim DatiN As List(Of DateTime) = DB.RangeData(Now, Periodo)
                ' When the range ends 50 or more years from now, only the start date is shown.
                If Now.Year + 50 <= DatiN(1).Year Then
                    LabelControl2.Text = FormatDateTime(DatiN(0), DateFormat.ShortDate).ToString
                Else
                    LabelControl2.Text = FormatDateTime(DatiN(0), DateFormat.ShortDate).ToString & " - " & FormatDateTime(DatiN(1), DateFormat.ShortDate).ToString
                End If

                'Calcola Valore Attuale
                Dim SQLAttuale As String = ""
                ' The query variant depends on NT.NPER over the table's flags. Scaricabile_SI
                ' counts all rows with eli=0 and arc<9000. Scaricabile_SEL adds the uta match
                ' below. In every other case the query uses eli=-1000.
                If NT.NPER(CT.Scaricabile_SI) Then
                    SQLAttuale = "SELECT SUM(" & Cnumber & ") as ttt " & _
                        "FROM " & Tab & " " & _
                        "WHERE [" & Cdata & "] BETWEEN " & Dati(0) & " AND " & Dati(1) & " " & _
                        "AND eli=0 AND arc<9000"
                ElseIf NT.NPER(CT.Scaricabile_SEL) Then
                    ' Wrapping uta in pipes lets the first and last entries match as well. For
                    ' example, uta "3|12" becomes "|3|12|", which matches user 12 through '%|12|%'
                    ' but does not match user 1.
                    SQLAttuale = "SELECT SUM(" & Cnumber & ") as ttt " & _
                        "FROM " & Tab & " " & _
                        "WHERE [" & Cdata & "] BETWEEN " & Dati(0) & " AND " & Dati(1) & " " & _
                        "AND eli=0 AND arc<9000 AND '|' + uta + '|' LIKE '%|" & NT.Sistema.IDUtente & "|%'"
                Else
                    SQLAttuale = "SELECT SUM(" & Cnumber & ") as ttt " & _
                        "FROM " & Tab & " " & _
                        "WHERE [" & Cdata & "] BETWEEN " & Dati(0) & " AND " & Dati(1) & " " & _
                        "AND eli=-1000 AND arc<9000"
                End If
                ' The filter must pass NT.FiltroRacchiuso before it is appended. On failure, an
                ' error naming the filter is shown and the refresh stops.
                If Not NT.FiltroRacchiuso(SQL) Then FM.VisualizzaErrore(NT.TR("SQLNOCORRET") & " (" & SQL & ")") : Exit Sub
                ' The parentheses keep an OR inside the user filter from escaping the preceding
                ' AND conditions.
                If SQL <> "" Then SQLAttuale = SQLAttuale & " AND (" & SQL & ")"
                Dim TA As DataTable = NT.Sistema.Tabella(SQLAttuale)
                ' Setting 0 here replaces the "-" placeholder, so an empty result or a zero sum
                ' shows 0 instead.
                LabelComponent1.Text = 0
                If TA.Rows.Count = 0 Then Exit Sub
                Dim RG As DataRow = TA.Rows(0)
                Dim VE As Single = NT.CheckValueDBNull(RG("ttt"))

                ' A zero total leaves the gauge at the 0 that Resetta set, and the bar colour is
                ' not applied.
                If VE = 0 Then Exit Sub

                'Calcola Percentuale
                Dim Perc As Single = (VE * 100) / Cvalue
                If Perc > 100 Then Perc = 100
                ArcScaleRangeBarComponent1.Value = Perc

                ArcScaleRangeBarComponent1.AppearanceRangeBar.ContentBrush = New DevExpress.XtraGauges.Core.Drawing.SolidBrushObject(Col)

                'Conversione Formato
                Vis = Format(VE, "0.00")
                If VE >= 1000 And VE < 1000000 Then
                    Vis = NT.CONVI(Format(VE / 1000, "0.00")) & "K"
                ElseIf VE >= 1000000 Then
                    Vis = NT.CONVI(Format(VE / 1000000, "0.00")) & "M"
                End If
                LabelComponent1.Text = Vis

            End If
        Catch ex As Exception
            ' Any exception raised during a refresh is passed to FM.VisualizzaErrore as its
            ' message only.
            FM.VisualizzaErrore(ex.Message)
        End Try
    End Sub
    Private Sub Resetta()
        ' Restores the placeholder state shown before the parameters are set or when data loading
        ' stops early.
        LabelControl2.Text = NT.TR("SETPARAM")
        'Setta Totale a zero
        ArcScaleRangeBarComponent1.Value = 0
        LabelComponent1.Text = "-"
        LabelComponent2.Text = "-"
    End Sub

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
    ''' Padre is used to save the dashboard after editing and to build the widget menu when
    ''' PictureBox1 is clicked.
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

    Private _TipoWidget As CDashBoard.TipoWidget = CDashBoard.TipoWidget.ObbiettivoRotondo
    Public ReadOnly Property TipoWidget As CDashBoard.TipoWidget Implements IWidget.TipoWidget
        Get
            Return _TipoWidget
        End Get
    End Property

    ''' <summary>
    ''' Default name for the widget, from NT.TR("CIRCULARGOAL").
    ''' </summary>
    Private _NomeWidget As String = NT.TR("CIRCULARGOAL")
    Public Property NomeWidget As String Implements IWidget.NomeWidget
        Get
            Return _NomeWidget
        End Get
        Set(value As String)
            _NomeWidget = value
        End Set
    End Property

    ''' <summary>
    ''' Starts empty, so AggiornaDati exits at its first check until the parameters have been set.
    ''' </summary>
    Private _Parametri As Newtonsoft.Json.Linq.JObject = New Newtonsoft.Json.Linq.JObject
    ''' <summary>
    ''' Holds the raw title. It is shown through NT.TRD and written back to TITLE each time
    ''' Parametri is read.
    ''' </summary>
    Dim Titolo As String = NT.TR("CIRCULARGOAL")

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        LabelControl1.Text = Titolo
    End Sub

    Public Property Parametri As Newtonsoft.Json.Linq.JObject Implements IWidget.Parametri
        Get
            ' TITLE is removed before Add because JObject.Add throws when the key already exists.
            ' Every read therefore returns the current Titolo.
            _Parametri.Remove("TITLE")
            _Parametri.Add("TITLE", Titolo)
            Return _Parametri
        End Get
        Set(value As Newtonsoft.Json.Linq.JObject)
            _Parametri = value
            ' An empty object leaves the current title in place. Otherwise TITLE becomes the raw
            ' title and its NT.TRD form is displayed.
            If _Parametri.Count > 0 Then
                Titolo = _Parametri("TITLE").ToString
                LabelControl1.Text = NT.TRD(Titolo)
            End If
        End Set
    End Property

    Public Sub ImpostaParametri() Implements IWidget.ImpostaParametri

        'Imposto Titolo
        Dim FG As New FSceltaSuVGriglia
        FG.Text = NT.TR("PARAMCIRCULARGOAL")
        ' Each row is prefilled from _Parametri when the key exists. Otherwise it gets a default:
        ' an empty string, 0 or Color.Red.
        FG.AggiungiRiga(NT.TR("TITLE"), "NOME", FSceltaSuVGriglia.TipoRiga.Testo, Nothing)
        FG.Valore("NOME") = Titolo

        'Carica eventuale Tabella
        FG.AggiungiRiga(NT.TR("TABLE"), "TABELLA", FSceltaSuVGriglia.TipoRiga.ElencoTabelle, Nothing)
        Dim Val As Object = _Parametri("TABLE")
        If Not IsNothing(Val) Then FG.Valore("TABELLA") = Val Else FG.Valore("TABELLA") = ""

        'Carica eventuale Campo Data
        FG.AggiungiRiga(NT.TR("FIELDDATE"), "CAMPODATA", FSceltaSuVGriglia.TipoRiga.CampiData, FG.RigaEditor("TABELLA"))
        Val = _Parametri("CDATE")
        If Not IsNothing(Val) Then FG.Valore("CAMPODATA") = Val Else FG.Valore("CAMPODATA") = ""

        'Carica eventuale Campo Numero
        FG.AggiungiRiga(NT.TR("FIELDTOCONTROL"), "CAMPOCONTROLLO", FSceltaSuVGriglia.TipoRiga.CampiNumero, FG.RigaEditor("TABELLA"))
        Val = _Parametri("CNUMBER")
        If Not IsNothing(Val) Then FG.Valore("CAMPOCONTROLLO") = Val Else FG.Valore("CAMPOCONTROLLO") = ""

        'Carica goal
        FG.AggiungiRiga(NT.TR("VALUEGOAL"), "CAMPOVALORE", FSceltaSuVGriglia.TipoRiga.Numero, Nothing)
        Val = _Parametri("CVALUE")
        If Not IsNothing(Val) Then FG.Valore("CAMPOVALORE") = Val Else FG.Valore("CAMPOVALORE") = 0

        'Carica il Periodo
        FG.AggiungiRiga(NT.TR("PERIOD"), "PERIODO", FSceltaSuVGriglia.TipoRiga.Periodi, Nothing)
        Val = _Parametri("PERIOD")
        If Not IsNothing(Val) Then FG.Valore("PERIODO") = Val Else FG.Valore("PERIODO") = 0

        'Carica il Colore
        FG.AggiungiRiga(NT.TR("COLOR"), "COLORE", FSceltaSuVGriglia.TipoRiga.Colore, Nothing)
        Val = _Parametri("COLOR")
        If Not IsNothing(Val) Then FG.Valore("COLORE") = NT.COLORE(CType(Val, Integer)) Else FG.Valore("COLORE") = Color.Red

        FG.AggiungiRiga(NT.TR("FILTERSQL"), "FILTRO", FSceltaSuVGriglia.TipoRiga.Testo, Nothing)
        Val = _Parametri("SQL")
        If Not IsNothing(Val) Then FG.Valore("FILTRO") = Val Else FG.Valore("FILTRO") = ""

        FG.Height = 400
        FG.ShowDialog()

        ' Nothing is stored when the dialog is closed with X. Otherwise each key is replaced with
        ' Remove followed by Add, the dashboard is saved, FM.SincronizzaSilenzioso is called, and
        ' an unconditional refresh follows.
        If FG.ChiusoConX = False Then
            Titolo = FG.Valore("NOME")
            LabelControl1.Text = NT.TRD(FG.Valore("NOME"))
            _Parametri.Remove("TABLE")
            _Parametri.Add("TABLE", FG.Valore("TABELLA").ToString)
            _Parametri.Remove("CDATE")
            _Parametri.Add("CDATE", FG.Valore("CAMPODATA").ToString)
            _Parametri.Remove("CNUMBER")
            _Parametri.Add("CNUMBER", FG.Valore("CAMPOCONTROLLO").ToString)
            _Parametri.Remove("CVALUE")
            _Parametri.Add("CVALUE", CType(FG.Valore("CAMPOVALORE"), Single))
            _Parametri.Remove("PERIOD")
            _Parametri.Add("PERIOD", CType(FG.Valore("PERIODO"), Integer))
            _Parametri.Remove("COLOR")
            Dim Col As Object = FG.Valore("COLORE")
            _Parametri.Add("COLOR", CType(NT.COLORE(FG.Valore("COLORE")), Integer))
            _Parametri.Remove("SQL")
            _Parametri.Add("SQL", FG.Valore("FILTRO").ToString)
            Padre.SalvaDashBoard(NT.Sistema.NomeUtente, True)
            FM.SincronizzaSilenzioso()
            AggiornaDati("")
        End If

    End Sub

    Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click
        ' Tag is expected to be the Panel hosting this widget, with the widget as its first
        ' control. Both are passed to Padre.CreaMenuWidget after FM.ResettaPopMenu.
        Dim Pan As Panel = Me.Tag
        Dim IW As IWidget = Pan.Controls(0)
        FM.ResettaPopMenu()
        Me.Padre.CreaMenuWidget(IW, Pan)
    End Sub
End Class
