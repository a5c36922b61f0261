' Shows one number on a colored panel: the sum of a chosen numeric column over the rows whose
' chosen date column falls in a chosen period. The settings live in a JObject under the keys
' TITLE, TABLE, CDATE, CNUMBER, PERIOD, COLOR and SQL. ImpostaParametri edits them in a grid
' dialog, saves the dashboard, then calls AggiornaDati with an empty name to force a refresh.
' AggiornaDati moves to the UI thread, resets the display, builds and runs the query, then formats
' the total with a K or M suffix. VisualizzaBordo switches between a framed layout with a title
' row and a borderless one.
Imports DevExpress.XtraEditors.Controls
Imports Newtonsoft.Json.Linq

Partial Class CDIndicatore
    Implements IWidget

    Private _Padre As CDashBoard
    Private _TipoWidget As CDashBoard.TipoWidget = CDashBoard.TipoWidget.Indicatore
    Private _NomeWidget As String = "Indicatore"
    Private _Parametri As New JObject()
    Private Titolo As String = MMain.NT.TR("INDICATOR")
    ''' <summary>
    ''' Row height and title font are read from the designer values in New, so VisualizzaBordo can
    ''' put them back after it hides them.
    ''' </summary>
    Private _AltezzaRiga As Single
    Private _FontTitolo As Font

    Public Property VisualizzaBordo() As Boolean Implements IWidget.VisualizzaBordo
        Get
            ' Border state is not stored separately; it is read back from PanelControl1's
            ' BorderStyle.
            If PanelControl1.BorderStyle = BorderStyles.Default Then
                Return True
            Else
                Return False
            End If
        End Get
        Set(ByVal value As Boolean)
            If value = True Then
                PanelControl1.BorderStyle = BorderStyles.Default
                TableLayoutPanel1.RowStyles(1).Height = _AltezzaRiga
                Panel1.Visible = True
                LabelControl1.Font = _FontTitolo
            Else
                PanelControl1.BorderStyle = BorderStyles.NoBorder
                TableLayoutPanel1.RowStyles(1).Height = 0
                Panel1.Visible = False
                ' Keeps the current font family but sets the size to 14 while the title row is
                ' collapsed.
                LabelControl1.Font = New Font(LabelControl1.Font.Name, 14)
            End If
        End Set
    End Property

    Public Delegate Sub CallBackAggiornaDati(ByVal NomeTabella As String)

    ''' <summary>
    ''' An empty NomeTabella refreshes the widget unconditionally. A non-empty one refreshes it only
    ''' when it matches the configured TABLE, ignoring case.
    ''' </summary>
    Public Sub AggiornaDati(ByVal NomeTabella As String) Implements IWidget.AggiornaDati
        Try
            ' When called off the UI thread, the method runs itself again through FM.Invoke with
            ' the same argument.
            If Me.LabelControl3.InvokeRequired Then
                Dim d As New CallBackAggiornaDati(AddressOf Me.AggiornaDati)
                FM.Invoke(d, New Object() {NomeTabella})
            Else

                If NomeTabella <> "" Then
                    If IsNothing(_Parametri("TABLE")) Then Exit Sub
                    Dim NTabella As String = _Parametri("TABLE").ToString
                    If IsNothing(NTabella) Then Exit Sub
                    If UCase(NTabella) <> UCase(NomeTabella) Then Exit Sub
                End If
                ' Resetting before any validation means every early exit below leaves the gray
                ' panel, the SETPARAM prompt and "0".
                Resetta()

                Dim NomeT As String = _Parametri("TABLE")
                If IsNothing(NomeT) Or NomeT = "" Then Exit Sub
                Dim CTT As CDati.CTabellaDB = DB.CreaCTabellaDB(NT.Sistema, NomeT)
                If IsNothing(CTT) Then Exit Sub
                If NT.NPER(CTT.Visualizzabile) = False Then
                    ' Without view permission, the message takes the place of the date range and
                    ' no query is run.
                    Me.LabelControl2.Text = NT.TR("NOPERVIS")
                    Exit Sub
                End If
                Dim CampoD As String = _Parametri("CDATE")
                If IsNothing(CampoD) Then Exit Sub
                ' "[]" counts as unset, the same as an empty string.
                If CampoD = "" Or CampoD = "[]" Then Exit Sub
                CampoD = NT.NPAR(CampoD)
                Dim CampoC As String = _Parametri("CNUMBER")
                If IsNothing(CampoC) Then Exit Sub
                If CampoC = "" Or CampoC = "[]" Then Exit Sub
                CampoC = NT.NPAR(CampoC)
                ' PERIOD and COLOR must exist. If either is missing, ToObject is called on Nothing
                ' and the Catch below shows the error.
                Dim Periodo As CDati.TipoPeriodo = CType(_Parametri("PERIOD").ToObject(Of Integer), CDati.TipoPeriodo)
                Dim colore As Color = NT.COLORE(_Parametri("COLOR").ToObject(Of Integer))
                Dim SQL As String = _Parametri("SQL").ToString

                Dim Testo As String = ""
                Dim Dati As List(Of String) = DB.RangeDataSQL(Now, Periodo)
                Dim DatiO As List(Of Date) = DB.RangeData(Now, Periodo)
                ' An end year at least 50 years past the current year is treated as open-ended, so
                ' only the start date is shown.
                If Now.Year + 50 <= DatiO(1).Year Then
                    Me.LabelControl2.Text = FormatDateTime(DatiO(0), DateFormat.ShortDate).ToString
                Else
                    Me.LabelControl2.Text = FormatDateTime(DatiO(0), DateFormat.ShortDate).ToString & " - " & FormatDateTime(DatiO(1), DateFormat.ShortDate).ToString
                End If
                Dim Wsql As String = ""
                ' Which permission the user has decides the row filter. Scaricabile_SI keeps rows
                ' with eli=0. Scaricabile_SEL also requires the user id in the pipe-separated uta
                ' list. Otherwise the query matches eli=-1000.
                If NT.NPER(CTT.Scaricabile_SI) Then
                    Wsql = "SELECT SUM(" & CampoC & ") as ttt FROM " & NomeT & " WHERE [" & CampoD & "] BETWEEN " & Dati(0) & " AND " & Dati(1) & " AND eli=0 AND arc<9000"
                ElseIf NT.NPER(CTT.Scaricabile_SEL) Then
                    ' Pipes are added on both sides so ids match whole. For example, user 7
                    ' against uta "17|3" becomes "|17|3|", which does not contain "|7|".
                    Wsql = "SELECT SUM(" & CampoC & ") as ttt FROM " & NomeT & " WHERE [" & CampoD & "] BETWEEN " & Dati(0) & " AND " & Dati(1) & " AND eli=0 AND arc<9000 AND '|' + uta + '|' LIKE '%|" & NT.Sistema.IDUtente & "|%'"
                Else
                    Wsql = "SELECT SUM(" & CampoC & ") as ttt FROM " & NomeT & " WHERE [" & CampoD & "] BETWEEN " & Dati(0) & " AND " & Dati(1) & " AND eli=-1000 AND arc<9000"
                End If
                ' The free-text filter must pass FiltroRacchiuso before it is appended inside
                ' parentheses. On failure the error is shown and the label stays at "0".
                If Not NT.FiltroRacchiuso(SQL) Then FM.VisualizzaErrore(NT.TR("SQLNOCORRET") & " (" & SQL & ")") : Exit Sub
                If SQL <> "" Then Wsql &= " AND (" & SQL & ")"

                Dim TAB As DataTable = NT.Sistema.Tabella(Wsql)
                ' The configured color is applied only once the query is ready, so invalid
                ' settings leave the panel gray.
                Me.PanelControl1.BackColor = colore
                LabelControl3.Text = "0"

                If TAB.Rows.Count = 0 Then Exit Sub
                Dim row As DataRow = TAB.Rows(0)

                ' CheckValueDBNull turns the SUM of no rows into a value that is then stored as
                ' Single.
                Dim Risp As Single = NT.CheckValueDBNull(row("ttt"))
                ' A zero total leaves the "0" already set above.
                If Risp = 0.0 Then Exit Sub

                ' Values under 1000, including negatives, keep two decimals, e.g. 12.5 gives
                ' "12.50". For 1234.5 the code divides by 1000, rounds to "1.23", converts back
                ' with CDbl, passes it through NT.CONVI and appends "K".
                Testo = Format(Risp, "0.00")
                If Risp >= 1000 And Risp < 1000000 Then
                    Testo = NT.CONVI(CDbl(Format(Risp / 1000, "0.00"))) & "K"
                ElseIf Risp >= 1000000 Then
                    Testo = NT.CONVI(CDbl(Format(Risp / 1000000, "0.00"))) & "M"
                End If

                LabelControl3.Text = Testo

            End If

        Catch ex As Exception
            ' Any failure, including missing parameter keys, is shown to the user instead of being
            ' thrown to the caller.
            FM.VisualizzaErrore(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Puts the widget back in its unconfigured look; AggiornaDati calls it before each refresh.
    ''' </summary>
    Private Sub Resetta()

        PanelControl1.BackColor = Color.Gray
        LabelControl2.Text = NT.TR("SETPARAM")
        LabelControl3.Text = "0"

    End Sub

    ''' <summary>
    ''' PictureBox1_Click expects Tag to be the Panel that hosts this widget as its first control.
    ''' </summary>
    Public Property TagC As Object Implements IWidget.TagC
        Get
            Return Me.Tag
        End Get
        Set(ByVal value As Object)
            Me.Tag = value
        End Set
    End Property

    Public Property DockC() As DockStyle Implements IWidget.DockC
        Get
            Return Me.Dock
        End Get
        Set(ByVal value As DockStyle)
            Me.Dock = value
        End Set
    End Property

    Public Property Padre() As CDashBoard Implements IWidget.Padre
        Get
            Return _Padre
        End Get
        Set(ByVal value As CDashBoard)
            _Padre = value
        End Set
    End Property

    Public ReadOnly Property TipoWidget() As CDashBoard.TipoWidget Implements IWidget.TipoWidget
        Get
            Return _TipoWidget
        End Get
    End Property

    Public Property NomeWidget As String Implements IWidget.NomeWidget
        Get
            Return _NomeWidget
        End Get
        Set
            _NomeWidget = Value
        End Set
    End Property

    ''' <summary>
    ''' The row height and font must be captured right after InitializeComponent, before
    ''' VisualizzaBordo can change them.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        _AltezzaRiga = TableLayoutPanel1.RowStyles(1).Height
        _FontTitolo = LabelControl1.Font
        LabelControl1.Text = Titolo
    End Sub

    ''' <summary>
    ''' The getter re-adds TITLE from Titolo so the returned object always holds the current title.
    ''' Remove comes first because JObject.Add throws on a duplicate key.
    ''' </summary>
    Public Property Parametri() As JObject Implements IWidget.Parametri
        Get
            _Parametri.Remove("TITLE")
            _Parametri.Add("TITLE", Titolo)
            Return _Parametri
        End Get
        Set(ByVal value As JObject)
            _Parametri = value
            ' An empty JObject keeps the existing title. A non-empty one must contain TITLE, and
            ' the label shows the NT.TRD form of the stored raw title.
            If _Parametri.Count > 0 Then
                Titolo = _Parametri("TITLE").ToString
                LabelControl1.Text = NT.TRD(Titolo)
            End If
        End Set
    End Property

    Public Sub ImpostaParametri() Implements IWidget.ImpostaParametri
        Dim f As New FSceltaSuVGriglia
        f.Text = MMain.NT.TR("PARAMINDICATOR")
        f.AggiungiRiga(NT.TR("TITLE"), "NOME", FSceltaSuVGriglia.TipoRiga.Testo, Nothing)
        f.Valore("NOME") = Titolo
        f.AggiungiRiga(NT.TR("TABLE"), "TABELLA", FSceltaSuVGriglia.TipoRiga.ElencoTabelle, Nothing)
        Dim t As Object = _Parametri("TABLE")
        If IsNothing(t) = False Then
            f.Valore("TABELLA") = t
        Else
            f.Valore("TABELLA") = ""
        End If
        ' Passing the table row's editor lets the date-field and numeric-field rows depend on the
        ' chosen table.
        f.AggiungiRiga(NT.TR("FIELDDATE"), "CAMPODATA", FSceltaSuVGriglia.TipoRiga.CampiData, f.RigaEditor("TABELLA"))
        t = _Parametri("CDATE")
        If IsNothing(t) = False Then
            f.Valore("CAMPODATA") = t
        Else
            f.Valore("CAMPODATA") = ""
        End If
        f.AggiungiRiga(NT.TR("FIELDTOCONTROL"), "CAMPOCONTROLLO", FSceltaSuVGriglia.TipoRiga.CampiNumero, f.RigaEditor("TABELLA"))
        t = _Parametri("CNUMBER")
        If IsNothing(t) = False Then
            f.Valore("CAMPOCONTROLLO") = t
        Else
            f.Valore("CAMPOCONTROLLO") = ""
        End If
        f.AggiungiRiga(NT.TR("PERIOD"), "PERIODO", FSceltaSuVGriglia.TipoRiga.Periodi, Nothing)
        t = _Parametri("PERIOD")
        If IsNothing(t) = False Then
            f.Valore("PERIODO") = t
        Else
            ' Missing keys get defaults: period 0, red for the color, and empty strings elsewhere.
            f.Valore("PERIODO") = CType(0, Integer)
        End If
        f.AggiungiRiga(NT.TR("COLOR"), "COLORE", FSceltaSuVGriglia.TipoRiga.Colore, Nothing)
        t = _Parametri("COLOR")
        If IsNothing(t) = False Then
            f.Valore("COLORE") = NT.COLORE(CType(t, Integer))
        Else
            f.Valore("COLORE") = Color.Red
        End If
        f.AggiungiRiga(NT.TR("FILTERSQL"), "FILTRO", FSceltaSuVGriglia.TipoRiga.Testo, Nothing)
        t = _Parametri("SQL")
        If IsNothing(t) = False Then
            f.Valore("FILTRO") = t
        Else
            f.Valore("FILTRO") = ""
        End If
        f.Height = 400
        f.ShowDialog()

        ' Settings change only when the dialog was not closed with X. Each key is removed before
        ' it is added again, to avoid the duplicate-key error.
        If f.ChiusoConX = False Then
            Titolo = f.Valore("NOME")
            LabelControl1.Text = NT.TRD(f.Valore("NOME"))
            _Parametri.Remove("TABLE")
            _Parametri.Add("TABLE", f.Valore("TABELLA").ToString)
            _Parametri.Remove("CDATE")
            _Parametri.Add("CDATE", f.Valore("CAMPODATA").ToString)
            _Parametri.Remove("CNUMBER")
            _Parametri.Add("CNUMBER", f.Valore("CAMPOCONTROLLO").ToString)
            _Parametri.Remove("PERIOD")
            _Parametri.Add("PERIOD", CType(f.Valore("PERIODO"), Integer))
            _Parametri.Remove("COLOR")
            Dim c As Object = f.Valore("COLORE")
            ' The color goes through NT.COLORE both ways: an integer is stored in the JObject and
            ' a Color is shown in the dialog.
            _Parametri.Add("COLOR", CType(NT.COLORE(f.Valore("COLORE")), Integer))
            _Parametri.Remove("SQL")
            _Parametri.Add("SQL", f.Valore("FILTRO").ToString)
            ' The dashboard is saved and synchronized first; AggiornaDati("") then refreshes
            ' whatever table is now configured.
            Me.Padre.SalvaDashBoard(NT.Sistema.NomeUtente, True)
            FM.SincronizzaSilenzioso()
            AggiornaDati("")

        End If
        ' The dialog is disposed whether or not it was confirmed.
        f.Dispose()

    End Sub

    Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click

        ' Finds this widget again through its host panel and asks the dashboard for its context
        ' menu.
        Dim pn As Panel = CType(Me.Tag, Panel)
        Dim w As IWidget = CType(pn.Controls(0), IWidget)
        FM.ResettaPopMenu()
        Padre.CreaMenuWidget(w, pn)

    End Sub

End Class
