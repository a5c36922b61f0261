' Shows the rows of a configurable database table as a clickable list on a dashboard. The settings
' live in a JObject with the keys TITLE, TABLE, CTEXT, SQL and ORDERSQL. ImpostaParametri fills
' these from a dialog, saves the dashboard and then calls AggiornaDati. AggiornaDati checks
' permissions, builds a SELECT, adds a computed description column and binds the result to the
' grid. Mouse handlers highlight the hovered row and open the detail card of the clicked record
' through its gguid. The popup menu offers export only while the grid holds rows.
Imports DevExpress.Data
Imports DevExpress.XtraEditors
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraGrid.Views.Grid.ViewInfo
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

Friend Class CDTabella
    Implements IWidget

    ''' <summary>
    ''' Set from the TABLE parameter on each refresh that gets past the TABLE check; MouseDown uses
    ''' it to find the module to open, so it stays "" until the first refresh.
    ''' </summary>
    Private _NomeTabellaDati As String = ""
    ''' <summary>
    ''' Integer.MinValue acts as the "no row hovered" marker; the setter shows the hand cursor only
    ''' for handles that are zero or greater.
    ''' </summary>
    Private HotTrackRowValue As Integer = Integer.MinValue

    Public Property VisualizzaBordo As Boolean Implements IWidget.VisualizzaBordo
        Get
            ' Only the Default style counts as bordered; NoBorder or any other style reads as
            ' False.
            If Me.PanelControl1.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.Default Then
                Return True
            Else
                Return False
            End If
        End Get
        Set
            If Value = True Then
                Me.PanelControl1.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.Default
            Else
                ' Turning the border off also collapses the second layout row and the first column
                ' of TableLayoutPanel2, hides Panel1, paints the labels with the dashboard
                ' background and sets the title to gray at size 14. Setting True later restores
                ' only the border style.
                Me.PanelControl1.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder

                Me.TableLayoutPanel1.RowStyles.Item(1).Height = 0

                Me.Panel1.Visible = False

                Me.LabelControl1.BackColor = MMain.NT.ColoreSfondo
                Me.LabelControl2.BackColor = MMain.NT.ColoreSfondo
                Me.TableLayoutPanel2.BackColor = MMain.NT.ColoreSfondo

                Me.LabelControl1.Font = New Font(Me.LabelControl1.Font.Name, 14)
                Me.LabelControl1.ForeColor = Color.Gray

                Me.TableLayoutPanel2.ColumnStyles.Item(0).Width = 0

            End If
        End Set
    End Property

    Public Property DockC As DockStyle Implements IWidget.DockC
        Get
            Return Me.Dock
        End Get
        Set
            Me.Dock = Value
        End Set
    End Property

    ''' <summary>
    ''' The widget name and the title below both default to the translated TABLE caption.
    ''' </summary>
    Dim _NomeWidget As String = MMain.NT.TR("TABLE")
    Property NomeWidget As String Implements IWidget.NomeWidget
        Get
            Return _NomeWidget
        End Get
        Set(value As String)
            _NomeWidget = value
        End Set
    End Property

    ''' <summary>
    ''' Holds the untranslated title; it is written back as TITLE in Parametri and shown through
    ''' TRD.
    ''' </summary>
    Dim Titolo As String = MMain.NT.TR("TABLE")

    Public Sub New()

        ' Chiamata richiesta da Progettazione Windows Form.
        InitializeComponent()

        ' Aggiungere le eventuali istruzioni di inizializzazione dopo la chiamata a InitializeComponent().
        LabelControl1.Text = Me.Titolo
        GridColumn2.Caption = MMain.NT.TR("DESCRIPTION")

    End Sub

    Dim _Padre As CDashBoard
    Property Padre As CDashBoard Implements IWidget.Padre
        Get
            Return _Padre
        End Get
        Set
            _Padre = Value
        End Set
    End Property

    Dim _Parametri As New JObject
    Property Parametri As JObject Implements IWidget.Parametri
        Get
            ' TITLE is rewritten from Titolo on every read, so whoever saves the parameters gets
            ' the current title. Remove comes first because JObject.Add throws when the key
            ' already exists.
            _Parametri.Remove("TITLE")
            _Parametri.Add("TITLE", Titolo)
            Return _Parametri
        End Get
        Set
            _Parametri = Value
            ' An empty object keeps the previous title. A non-empty object without TITLE makes
            ' ToString fail on Nothing.
            If _Parametri.Count > 0 Then
                Titolo = _Parametri("TITLE").ToString
                LabelControl1.Text = MMain.NT.TRD(Titolo)
            End If

        End Set
    End Property

    Property TagC As Object Implements IWidget.TagC
        Get
            Return Tag
        End Get
        Set(value As Object)
            Tag = value
        End Set
    End Property

    Dim _TipoWidget As CDashBoard.TipoWidget = CDashBoard.TipoWidget.TabellaGenerica
    ReadOnly Property TipoWidget As CDashBoard.TipoWidget Implements IWidget.TipoWidget
        Get
            Return _TipoWidget
        End Get
    End Property

    ''' <summary>
    ''' Lets AggiornaDati hand itself to the UI thread when a refresh is started from elsewhere.
    ''' </summary>
    Public Delegate Sub CallBackAggiornaDati(ByVal NomeTabella As String)

    Public Sub AggiornaDati(NomeTabella As String) Implements IWidget.AggiornaDati

        Try

            ' A call made off the UI thread re-runs itself synchronously through MMain.FM.Invoke,
            ' so all grid and label changes happen on the UI thread.
            If Me.Griglia.InvokeRequired Then

                Dim d As New CallBackAggiornaDati(AddressOf AggiornaDati)
                MMain.FM.Invoke(d, New Object() {NomeTabella})

            Else

                'prende ilnome della tabella associata al widget e ne fa un controllo generico
                _NomeTabellaDati = CStr(_Parametri("TABLE"))
                ' Without a configured table the widget returns before Resetta, so the grid keeps
                ' whatever it showed.
                If IsNothing(_NomeTabellaDati) Or _NomeTabellaDati = "" Then Exit Sub

                ' An empty name means refresh unconditionally. Otherwise the refresh runs only
                ' when the name matches the configured table ignoring case, so "clienti" refreshes
                ' a widget bound to "CLIENTI".
                If NomeTabella <> "" Then
                    If UCase(NomeTabella) <> UCase(_NomeTabellaDati) Then Exit Sub
                End If

                ' The reset happens before the permission and parameter checks, so any early exit
                ' below leaves an empty grid with the SETPARAM message. A missing view permission
                ' replaces that message with NOPERVIS.
                Resetta()

                'ricava i permessi sulla tabella 
                Dim DatiTabella As CDati.CTabellaDB = MMain.DB.CreaCTabellaDB(MMain.NT.Sistema, _NomeTabellaDati)
                If IsNothing(DatiTabella) Then Exit Sub

                If MMain.NT.NPER(DatiTabella.Visualizzabile) = False Then
                    Me.LabelControl2.Text = MMain.NT.TR("NOPERVIS")
                    Exit Sub
                End If

                'se non ci sono parametri per il widget esce
                Dim CTESTO As String = CStr(_Parametri("CTEXT"))
                If IsNothing(CTESTO) Or CTESTO = "" Then Exit Sub

                ' Once CTEXT is set, SQL must exist too; a missing key makes ToString fail, and
                ' the Catch shows the message.
                Dim SQLFILTER As String = _Parametri("SQL").ToString
                Dim ORDERSQL As String = ""

                If _Parametri.TryGetValue("ORDERSQL", Nothing) Then
                    ORDERSQL = CStr(_Parametri("ORDERSQL"))
                End If

                ' The list holds the fields used by the description template, plus [gguid], which
                ' MouseDown needs to open the detail card.
                Dim LC As List(Of String) = MMain.NT.EstraiListaCondizioni(CTESTO)
                LC.Add("[gguid]")

                'Costruisce Stringa campi
                Dim CampiEstratti As String = ""

                If LC.Count = 0 Then
                    CampiEstratti = ",*"
                Else

                    For Each ES In LC
                        CampiEstratti += "," & ES
                    Next

                End If

                ' Each field is added with a leading comma, and Mid drops the first one. For
                ' example, [a],[b],[gguid] builds ",[a],[b],[gguid]" and becomes
                ' "[a],[b],[gguid]".
                CampiEstratti = Mid(CampiEstratti, 2)

                'crea la query e la carica
                Dim Sql As String = ""

                ' All three cases require arc<9000. In the selected-users case uta is wrapped in
                ' pipes, so the user ID matches only a whole entry: uta "3|17" becomes "|3|17|",
                ' which ID 17 matches through "%|17|%" while ID 7 does not.
                If MMain.NT.NPER(DatiTabella.Scaricabile_SI) Then
                    'tutti gli utenti possono lavorare
                    Sql = "SELECT " & CampiEstratti & " FROM " & _NomeTabellaDati & " WHERE eli=0 AND arc<9000"
                ElseIf MMain.NT.NPER(DatiTabella.Scaricabile_SEL) Then
                    'solo gli utenti selezionati possono lavorare
                    Sql = "SELECT " & CampiEstratti & " FROM " & _NomeTabellaDati & " WHERE eli=0 AND arc<9000 AND '|' + uta + '|' LIKE '%|" & MMain.NT.Sistema.IDUtente & "|%'"
                Else
                    'solo l'utente proprietario può lavorare
                    Sql = "SELECT " & CampiEstratti & " FROM " & _NomeTabellaDati & " WHERE eli=-1000 AND arc<9000"
                End If

                ' The description column shows so_so, which is not in the query and is added to
                ' the result table further down.
                Me.GridColumn2.FieldName = "so_so"

                If SQLFILTER <> "" Then
                    ' A filter that fails FiltroRacchiuso shows an error and stops, leaving the
                    ' grid reset. A filter that passes is appended inside parentheses after the
                    ' permission conditions.
                    If Not MMain.NT.FiltroRacchiuso(SQLFILTER) Then MMain.FM.VisualizzaErrore(MMain.NT.TR("SQLNOCORRET") & " (" & SQLFILTER & ")") : Exit Sub
                    Sql &= " AND (" & SQLFILTER & ")"
                End If

                If ORDERSQL <> "" Then
                    Sql &= " ORDER BY " & ORDERSQL
                Else
                    ' Rows are sorted by ind when no order is configured.
                    Sql &= " ORDER BY ind"
                End If

                Dim DT2 As DataTable = MMain.NT.Sistema.Tabella(Sql)

                Dim NewColonna As New DataColumn
                NewColonna.ColumnName = "so_so"
                NewColonna.DataType = Type.GetType("System.String")
                ' For each row, so_so is filled by CreaAbbinamenti from the row values and the
                ' CTEXT template.
                DT2.Columns.Add(NewColonna)

                For Each RW As DataRow In DT2.Rows
                    RW.Item("so_so") = MMain.DB.CreaAbbinamenti(MMain.NT.Sistema, RW, CTESTO, True)
                Next

                'carica gli elementi sulla griglia
                Griglia.DataSource = DT2
                ' The status message is cleared only after data has been bound.
                Me.LabelControl2.Text = ""

            End If

        Catch ex As Exception
            MMain.FM.VisualizzaErrore(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The CAMPOTESTO row receives the TABELLA row's editor, and existing parameters are loaded
    ''' into the dialog before it opens.
    ''' </summary>
    Public Sub ImpostaParametri() Implements IWidget.ImpostaParametri

        'carica elenco tabelle e le ricerche salvate per la tabella attuale
        Dim Scelta As New FSceltaSuVGriglia
        Scelta.Text = MMain.NT.TR("TABLEPARAMETER")

        Scelta.AggiungiRiga(MMain.NT.TR("TITLE"), "NOME", FSceltaSuVGriglia.TipoRiga.Testo, Nothing)
        Scelta.Valore("NOME") = Titolo

        Scelta.AggiungiRiga(MMain.NT.TR("TABLE"), "TABELLA", FSceltaSuVGriglia.TipoRiga.ElencoTabelle, Nothing)
        Scelta.AggiungiRiga(MMain.NT.TR("DESCRIPTION"), "CAMPOTESTO", FSceltaSuVGriglia.TipoRiga.Abbinamento, Scelta.RigaEditor("TABELLA"))
        Scelta.AggiungiRiga(MMain.NT.TR("FILTERSQL"), "FILTRO", FSceltaSuVGriglia.TipoRiga.Testo, Nothing)
        Scelta.AggiungiRiga(MMain.NT.TR("ORDERSQL"), "ORDINE", FSceltaSuVGriglia.TipoRiga.Testo, Nothing)

        If _Parametri.TryGetValue("TABLE", Nothing) = True Then Scelta.Valore("TABELLA") = _Parametri("TABLE").ToString
        If _Parametri.TryGetValue("CTEXT", Nothing) = True Then Scelta.Valore("CAMPOTESTO") = _Parametri("CTEXT").ToString
        If _Parametri.TryGetValue("SQL", Nothing) = True Then Scelta.Valore("FILTRO") = _Parametri("SQL").ToString
        If _Parametri.TryGetValue("ORDERSQL", Nothing) = True Then Scelta.Valore("ORDINE") = _Parametri("ORDERSQL").ToString

        Scelta.Height = 400
        Scelta.ShowDialog()

        ' Closing with X discards all edits. Otherwise each key is replaced, the dashboard is
        ' saved for the current user, a silent sync runs and the grid reloads with no table
        ' filter.
        If Scelta.ChiusoConX = False Then

            Me.Titolo = Scelta.Valore("NOME")
            Me.LabelControl1.Text = MMain.NT.TRD(Scelta.Valore("NOME"))

            _Parametri.Remove("TABLE")
            _Parametri.Add("TABLE", Scelta.Valore("TABELLA").ToString)

            _Parametri.Remove("CTEXT")
            _Parametri.Add("CTEXT", Scelta.Valore("CAMPOTESTO").ToString)

            _Parametri.Remove("SQL")
            _Parametri.Add("SQL", Scelta.Valore("FILTRO").ToString)

            _Parametri.Remove("ORDERSQL")
            _Parametri.Add("ORDERSQL", Scelta.Valore("ORDINE").ToString)

            Me.Padre.SalvaDashBoard(MMain.NT.Sistema.NomeUtente, True)
            MMain.FM.SincronizzaSilenzioso()

            'aggiorna dati nella sequenza della dashboard
            AggiornaDati("")

        End If
    End Sub

    ''' <summary>
    ''' Unbinding runs inside BeginDataUpdate/EndDataUpdate and leaves the SETPARAM text until a
    ''' load succeeds.
    ''' </summary>
    Private Sub Resetta()

        Me.LabelControl2.Text = MMain.NT.TR("SETPARAM")

        Me.VistaGriglia.BeginDataUpdate()

            Griglia.DataSource = Nothing

        Me.VistaGriglia.EndDataUpdate()

    End Sub

    Sub PremoBottonePOP(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs)

        ' Tag is the object array passed when the menu item was added in PictureBox1_Click; its
        ' first element names the action.
        If e.Item.Tag(0) = "ESPORTA" Then
            If MMain.NT.EsportaGriglia(Griglia, MMain.Errore, Me.LabelControl1.Text) = False Then
                MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
            Else
                MMain.FM.VisualizzaConferma(MMain.NT.TR("EXPORTDATACOMPLETE"))
            End If

        End If

    End Sub

    Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click

        ' The widget's Tag is expected to be its host Panel, whose first control is passed to
        ' CreaMenuWidget as this widget.
        Dim Padre2 As Panel = Me.Tag
        Dim IW As IWidget = Padre2.Controls.Item(0)

        MMain.FM.ResettaPopMenu()

        ' The export entry is added to the freshly reset menu only when the grid is bound to a
        ' DataTable with at least one row.
        If IsNothing(Griglia.DataSource) = False Then
            Dim DTS As DataTable = Griglia.DataSource
            If DTS.Rows.Count > 0 Then
                AddHandler MMain.FM.AggiungiVocePopMenu(MMain.NT.TR("EXPORT"), New Object() {"ESPORTA"}, My.Resources.Resources.export32, True).ItemClick, AddressOf PremoBottonePOP
            End If
        End If

        Padre.CreaMenuWidget(IW, Padre2)

    End Sub


    'Gestione colorazione righe su view
    Private Property HotTrackRow As Integer
        Get
            Return HotTrackRowValue
        End Get
        Set(value As Integer)
            ' Both the previous and the new row are refreshed, so RowCellStyle removes the
            ' highlight from one and draws it on the other.
            If HotTrackRowValue <> value Then
                Dim lastRow As Integer = HotTrackRowValue
                HotTrackRowValue = value
                VistaGriglia.RefreshRow(lastRow)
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
        ' Leaving the grid clears the highlight and restores the default cursor.
        HotTrackRow = Integer.MinValue
    End Sub

    Private Sub VistaGriglia_MouseMove(sender As Object, e As MouseEventArgs) Handles VistaGriglia.MouseMove
        Dim HI As GridHitInfo = DirectCast(sender, DevExpress.XtraGrid.Views.Grid.GridView).CalcHitInfo(New Point(e.X, e.Y))

        ' Only data cells count; headers and empty space clear the highlight.
        If HI.InRowCell Then 'if mouse is over a data row
            HotTrackRow = HI.RowHandle
        Else
            HotTrackRow = Integer.MinValue
        End If
        HI = Nothing
    End Sub

    Private Sub VistaGriglia_RowCellStyle(sender As Object, e As RowCellStyleEventArgs) Handles VistaGriglia.RowCellStyle

        Try

            ' The filter row always gets the filter colour and never the hover colours.
            If VistaGriglia.IsFilterRow(e.RowHandle) Then
                e.Appearance.BackColor = MMain.NT.ColoreFiltro
                Exit Sub
            End If

            If e.RowHandle = HotTrackRow Then
                e.Appearance.BackColor = MMain.NT.ColoreFocusSfondoRiga
                e.Appearance.ForeColor = MMain.NT.ColoreFocusTestoRiga
            End If

        Catch ex As Exception
        End Try

    End Sub

    Private Sub VistaGriglia_MouseDown(sender As Object, e As MouseEventArgs) Handles VistaGriglia.MouseDown

        If e.Button = MouseButtons.Left Then
            Dim HT As GridHitInfo = DirectCast(sender, DevExpress.XtraGrid.Views.Grid.GridView).CalcHitInfo(New Point(e.X, e.Y))
            ' Only a left click on a data cell opens a record; other clicks do nothing.
            If HT.InRowCell Then

                Dim A1 As DataRow = Me.VistaGriglia.GetDataRow(HT.RowHandle)
                If IsNothing(A1) Then Exit Sub

                'cerca il modulo che ha la tabella attuale
                Dim Mod2 As CDati.CModulo = Nothing
                ' The first module whose NomeTabella equals the current table (a case-sensitive
                ' comparison) and whose type is not Benvenuto, DashBoard or 0 is used.
                For Each modulo As CDati.CModulo In MMain.FM.Moduli
                    If modulo.NomeTabella = _NomeTabellaDati And
                        modulo.TipoModulo <> CDati.TipoModulo.Benvenuto And
                        modulo.TipoModulo <> CDati.TipoModulo.DashBoard And
                        modulo.TipoModulo <> 0 Then

                        Mod2 = modulo
                        Exit For

                    End If
                Next

                If IsNothing(Mod2) = False Then

                    'va a creare il modulo
                    MMain.FM.AggiungiDettaglio(Me, A1("gguid"), Mod2, Nothing, Nothing, MMain.Errore)

                    If MMain.Errore.CodiceErrore <> "E000" Then
                        MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                    End If

                Else
                    MMain.FM.VisualizzaErrore(MMain.NT.TR("IMPOSSIBLECREATECARD") & " " & _NomeTabellaDati)
                End If

            End If

            HT = Nothing
        End If

    End Sub

End Class
