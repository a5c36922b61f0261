' Implements IDettaglio as a record card whose layout comes from table metadata. The TabellaDB
' setter gathers the expressions, triggers, duplication tables and field entries, applies the
' mobile scheme, builds pages and sections, places the field controls and writes default values.
' Every section gets the same _ElencoCampi dictionary, so all of them read and write the same
' field entries. TabellaDB (set directly or through NomeTabella) must come before GGUID, because
' the GGUID setter loads the record only once a table is set. Field, table and click events are
' passed on to shared routines on NT.
Imports DevExpress.XtraEditors
Imports DevExpress.XtraTab
Imports DevExpress.XtraBars.Navigation
Imports Newtonsoft.Json.Linq

''' <summary>
''' Scheda di un record costruita dalla disposizione dei campi della tabella (so_fields: pannello,
''' indice, larghezza) corretta dallo schema mobile Windows (so_schemesmo), come la disegna
''' CEDettaglioMobile: ogni pannello e' una sezione CSezioneMobile in una pagina TAB, le tabelle
''' collegate sono pagine CSezioneTabella; un Documento con righe ha in testa la sezione "-2", la
''' griglia delle righe e in fondo le tre sezioni "-4". Impostare TabellaDB costruisce la scheda,
''' GGUID carica il record (DB.CaricaDettaglio), Salva salva con DB.SalvaDettaglio.
''' </summary>
Partial Class CDettaglioMobile
    Implements IDettaglio

    'Sistemi diversi da NT.Sistema per leggere e scrivere (FStart: database appena creato)
    Public SistemaCarica As CSistema = Nothing
    Public SistemaSalva As CSistema = Nothing
    'False se chi apre la scheda aggiorna da se' le anagrafiche aperte (CTabella.EditaRecord)
    Public AggiornaAnagrafiche As Boolean = True
    'True dopo un salvataggio riuscito
    Public Salvato As Boolean = False
    ''' <summary>
    ''' Every CSezioneMobile built for the card, in creation order. For a Documento, index 0 is the
    ''' header and indexes 1 to 3 are the footer columns, and AltezzeDocumento relies on that order.
    ''' </summary>
    Public Sezioni As New List(Of CSezioneMobile)
    ''' <summary>
    ''' Empty means a new record, which selects opening script 1 instead of 2. SettaGGUID writes
    ''' this field without the load that the GGUID setter performs.
    ''' </summary>
    Friend _GGUID As String = ""
    Private _TabellaDB As CDati.CTabellaDB = Nothing
    Private _NomeTabella As String = ""
    ''' <summary>
    ''' Maps field names to field-control entries. The TabellaDB setter replaces the whole
    ''' dictionary and passes it to each section it builds.
    ''' </summary>
    Private _ElencoCampi As New Dictionary(Of String, CDati.CCampoControllo)
    Private _FORMD As FDettaglioA = Nothing
    Private _VoceMenu As AccordionControlElement = Nothing
    Private _Editabile As Boolean = True

    Public Sub New()
        InitializeComponent()
        LabelControl1.Text = ""
        SimpleButton1.Text = NT.TR("ACTIONS")
        SimpleButton2.Text = NT.TR("CLOSE")
        HyperlinkLabelControl3.Text = NT.TR("SAVE")
        TABPrincipale.Text = NT.TR("MAIN")
        TABPrincipale.BackColor = NT.ColoreSfondoFinestre
        CPromemoria1.Dettaglio = Me
    End Sub

#Region "Proprietà"
    Public Property Cursore As Cursor Implements IDettaglio.Cursore
        Get
            Return Me.Cursor
        End Get
        Set(value As Cursor)
            Me.Cursor = value
        End Set
    End Property
    Public Property ListaPannelli As New List(Of IPanelE) Implements IDettaglio.ListaPannelli
    Public Property BloccaSalvataggioPerScript As Boolean Implements IDettaglio.BloccaSalvataggioPerScript
    Public Property BloccaPromemoria As Boolean Implements IDettaglio.BloccaPromemoria
    Public Property ControlloUTA As IUTA Implements IDettaglio.ControlloUTA
    Public ReadOnly Property ControlloPromemoria As CPromemoria Implements IDettaglio.ControlloPromemoria
        Get
            Return CPromemoria1
        End Get
    End Property
    Public Property CampiNONDuplicabili As New List(Of String) Implements IDettaglio.CampiNONDuplicabili
    Public Property Ripartitori As New List(Of CLRipartitore) Implements IDettaglio.Ripartitori
    Public Property TABRipartitore As XtraTabPage Implements IDettaglio.TABRipartitore
    Public Property ElencoTEMPFile As New Dictionary(Of String, CDati.CTEMPFile) Implements IDettaglio.ElencoTEMPFile
    Public Property TriggerLettura As New List(Of JObject) Implements IDettaglio.TriggerLettura
    Public Property TriggerScrittura As New List(Of JObject) Implements IDettaglio.TriggerScrittura
    Public Property ChiaviTrigger As New Dictionary(Of String, Object) Implements IDettaglio.ChiaviTrigger
    Public Property ChiaviEspressioni As New Dictionary(Of String, Object) Implements IDettaglio.ChiaviEspressioni
    Public Property TABPrecedente As XtraTabPage Implements IDettaglio.TABPrecedente
    Public Property PaginaTAB As XtraTabPage Implements IDettaglio.PaginaTAB
    Public Property MODATT As Boolean Implements IDettaglio.MODATT
    Public Property TabelleAggiuntive As New Dictionary(Of String, CTabella) Implements IDettaglio.TabelleAggiuntive
    Public Property SottoTabelleLocali As New Dictionary(Of String, CBOXSottoTabella) Implements IDettaglio.SottoTabelleLocali
    Public Property BLOCCAMODATT As Boolean Implements IDettaglio.BLOCCAMODATT
    Public Property Obbligatori As New List(Of String) Implements IDettaglio.Obbligatori
    Public Property Contatori As New List(Of String) Implements IDettaglio.Contatori
    Public Property Espressioni As New List(Of JObject) Implements IDettaglio.Espressioni
    Public Property TabelleDuplicazioni As New List(Of Object()) Implements IDettaglio.TabelleDuplicazioni
    Public Property EspressioniDiverse As Boolean Implements IDettaglio.EspressioniDiverse
    Public Property DocumentiInSospeso As CDocumentiSospeso Implements IDettaglio.DocumentiInSospeso
    Public Property Storico As CStorico Implements IDettaglio.Storico
    Public Property ElencoMail As New List(Of String) Implements IDettaglio.ElencoMail
    Public Property ElencoTemplateMail As New List(Of Object()) Implements IDettaglio.ElencoTemplateMail
    Public Property IconaBianca As Image Implements IDettaglio.IconaBianca
    Public Property CampiElenchiUtenti As New List(Of String) Implements IDettaglio.CampiElenchiUtenti

    Public ReadOnly Property PortaTAB As XtraTabControl Implements IDettaglio.PortaTAB
        Get
            Return ContenitoreTAB
        End Get
    End Property
    Public Property ElencoCampi As Dictionary(Of String, CDati.CCampoControllo) Implements IDettaglio.ElencoCampi
        Get
            Return _ElencoCampi
        End Get
        Set(value As Dictionary(Of String, CDati.CCampoControllo))
            _ElencoCampi = value
        End Set
    End Property
    Public Property Aggancio As DockStyle Implements IDettaglio.Aggancio
        Get
            Return Me.Dock
        End Get
        Set(value As DockStyle)
            Me.Dock = value
        End Set
    End Property
    Public Property FORMD As FDettaglioA Implements IDettaglio.FORMD
        Get
            Return _FORMD
        End Get
        Set(value As FDettaglioA)
            _FORMD = value
        End Set
    End Property
    Public Property VoceMenu As AccordionControlElement Implements IDettaglio.VoceMenu
        Get
            Return _VoceMenu
        End Get
        Set(value As AccordionControlElement)
            _VoceMenu = value
        End Set
    End Property
    Public Property Etichetta As String Implements IDettaglio.Etichetta
        Get
            Return LabelControl1.Text
        End Get
        Set(value As String)
            LabelControl1.Text = value
            ' The hosting form and the menu entry are retitled only if they are already set;
            ' setting FORMD or VoceMenu later does not copy the label to them.
            If Not IsNothing(_FORMD) Then _FORMD.Text = value
            If Not IsNothing(_VoceMenu) Then _VoceMenu.Text = value
        End Set
    End Property
    Public Property AbilitaSalva As Boolean Implements IDettaglio.AbilitaSalva
        Get
            Return HyperlinkLabelControl3.Enabled
        End Get
        Set(value As Boolean)
            HyperlinkLabelControl3.Enabled = value
        End Set
    End Property
    Public Property AbilitaAzioni As Boolean Implements IDettaglio.AbilitaAzioni
        Get
            Return SimpleButton1.Enabled
        End Get
        Set(value As Boolean)
            SimpleButton1.Enabled = value
        End Set
    End Property
    Public Property Editabile As Boolean Implements IDettaglio.Editabile
        Get
            Return _Editabile
        End Get
        Set(value As Boolean)
            _Editabile = value
            ' Works in one direction only: setting True just stores the flag and does not
            ' re-enable save, tables or controls that an earlier False turned off.
            If _Editabile Then Exit Property
            AbilitaSalva = False
            If Not IsNothing(ControlloUTA) Then ControlloUTA.Editabile = False
            For Each T As CTabella In TabelleAggiuntive.Values
                T.Editabile = False
            Next
            For Each C As CDati.CCampoControllo In _ElencoCampi.Values
                If Not IsNothing(C.Controllo) Then C.Controllo.Editabile = False
            Next
        End Set
    End Property
    Public Property NomeTabella As String Implements IDettaglio.NomeTabella
        Get
            Return _NomeTabella
        End Get
        Set(value As String)
            ' An empty name is ignored, and _NomeTabella isn't written here; the TabellaDB setter
            ' stores the lowercased name taken from the table object.
            If value <> "" Then Me.TabellaDB = DB.CreaCTabellaDB(If(SistemaCarica, NT.Sistema), value)
        End Set
    End Property
    Public Property GGUID As String Implements IDettaglio.GGUID
        Get
            Return _GGUID
        End Get
        Set(value As String)
            _GGUID = value
            ' Without DB or a table only the key is stored, so a GGUID set before TabellaDB loads
            ' nothing and runs no script.
            If IsNothing(DB) OrElse IsNothing(_TabellaDB) Then Exit Property
            If Not DB.CaricaDettaglio(If(SistemaCarica, NT.Sistema), Me, Errore) Then VisualizzaErrore(Errore.MessaggioErrore)
            CPromemoria1.Dettaglio = Me
            'Script di apertura: 1 nuova scheda, 2 record esistente
            Dim Chiave As String = _NomeTabella & "-" & If(_GGUID = "", 1, 2)
            ' For example, a table orders with an empty GGUID looks up orders-1, and with a record
            ' it looks up orders-2. The compiled script runs first, then every LUA script
            ' registered under the same key.
            If NT.Sistema.IndiceScript.ContainsKey(Chiave) Then
                If NT.Sistema.IndiceScript.Item(Chiave).Execute(FM, NT, DB, Me, Errore) = False Then VisualizzaErrore(Errore.MessaggioErrore)
            End If
            If NT.Sistema.IndiceScriptLUA.ContainsKey(Chiave) Then
                For Each Script As CLUA.CScriptLUA In NT.Sistema.IndiceScriptLUA.Item(Chiave)
                    ' Each LUA script's dataview global is pointed at this card before the script
                    ' runs.
                    CType(Script.Script.Globals("dataview"), CLUA.DataView).Dettaglio = Me
                    If MMain.LUA.Esegui(Script, MMain.Errore, True) = False Then VisualizzaErrore(Errore.MessaggioErrore)
                Next
            End If
        End Set
    End Property
#End Region

    Public Property TabellaDB As CDati.CTabellaDB Implements IDettaglio.TabellaDB
        Get
            Return _TabellaDB
        End Get
        Set(value As CDati.CTabellaDB)
            ' The field is stored even when Nothing is passed, but then the card isn't rebuilt.
            _TabellaDB = value
            If IsNothing(value) Then Exit Property
            ' Any exception during the build is shown, and the card stays as far as it got.
            Try
                Dim S As CSistema = If(SistemaCarica, NT.Sistema)
                _NomeTabella = LCase(value.NomeTabella)
                Espressioni.Clear()
                ' Expressions are copied into the existing list, while each trigger list is
                ' replaced by the table's own list object when the table has one.
                Espressioni.AddRange(value.Espressioni)
                If Not IsNothing(value.TriggerLettura) Then TriggerLettura = value.TriggerLettura
                If Not IsNothing(value.TriggerScrittura) Then TriggerScrittura = value.TriggerScrittura
                ' The template is applied only when the reminder parameter has A equal to 1;
                ' otherwise CPromemoria1 keeps the template it had.
                If value.Parametri.ContainsKey("reminder") AndAlso CInt(value.Parametri("reminder")("A")) = 1 Then
                    CPromemoria1.TemplatePromemoria = value.Parametri("reminder")("template")
                End If
                TabelleDuplicazioni.Clear()
                If value.Parametri.ContainsKey("duplications_tables") Then
                    For Each elemento As JValue In CType(value.Parametri("duplications_tables"), JArray)
                        ' A listed table is kept only when DB.TabellaTabelle has it and NT.NPER
                        ' accepts its displayable value. Each kept entry is a pair of label and
                        ' table name.
                        Dim DR() As DataRow = DB.TabellaTabelle.Select("tablename='" & NT.CONVAP(elemento.ToString) & "'")
                        If DR.Count > 0 AndAlso NT.NPER(DR(0)("displayable")) Then TabelleDuplicazioni.Add({DR(0)("newlabel"), elemento.ToString})
                    Next
                End If

                'Campi: quelli di base, quelli della tabella e i loro campi di appoggio
                _ElencoCampi = DB.CampiBase(value, S)
                Obbligatori.Clear() : CampiNONDuplicabili.Clear() : ElencoMail.Clear() : Contatori.Clear() : CampiElenchiUtenti.Clear()
                For Each NomeCampo As String In value.ListaCampi
                    Dim C As CDati.CCampoControllo = DB.CreaCCampoControllo(value.Campi.Item(NomeCampo))
                    If C.NoDuplicabile Then CampiNONDuplicabili.Add(C.NomeCampo)
                    If _ElencoCampi.ContainsKey(C.NomeCampo) Then Continue For
                    _ElencoCampi.Add(C.NomeCampo, C)
                    If C.Obbligatorio Then Obbligatori.Add(C.NomeCampo)
                    ' Some field types get companion entries, named by a prefix plus the field
                    ' name. A geographic field site, for example, adds dat_site as empty text and
                    ' lat_site and lng_site starting at 0.
                    Select Case C.TipoCampo
                        Case CDati.TipoCampo.SottoTabella, CDati.TipoCampo.Albero
                            AggiungiCampoAppoggio("gguid_" & C.NomeCampo, CDati.TipoCampo.Testo, "")
                        Case CDati.TipoCampo.StatoDocumento
                            AggiungiCampoAppoggio("dat_" & C.NomeCampo, CDati.TipoCampo.Testo, "")
                        Case CDati.TipoCampo.PosizioneGeografica
                            AggiungiCampoAppoggio("dat_" & C.NomeCampo, CDati.TipoCampo.Testo, "")
                            AggiungiCampoAppoggio("lat_" & C.NomeCampo, CDati.TipoCampo.NumeroVirgola, 0)
                            AggiungiCampoAppoggio("lng_" & C.NomeCampo, CDati.TipoCampo.NumeroVirgola, 0)
                        Case CDati.TipoCampo.File
                            AggiungiCampoAppoggio("file_" & C.NomeCampo, CDati.TipoCampo.Testo, "")
                        Case CDati.TipoCampo.ElencoUtenti
                            CampiElenchiUtenti.Add(C.NomeCampo)
                        Case CDati.TipoCampo.ContatoreGlobale
                            Contatori.Add(C.NomeCampo)
                        Case CDati.TipoCampo.Email
                            ElencoMail.Add(C.NomeCampo)
                    End Select
                Next
                ' Each field named in the expressions becomes one key with a Nothing value;
                ' repeats are ignored.
                ChiaviEspressioni = New Dictionary(Of String, Object)
                For Each Campo As String In NT.EstraiCampiDaEspressioni(Espressioni)
                    If Not ChiaviEspressioni.ContainsKey(Campo) Then ChiaviEspressioni.Add(Campo, Nothing)
                Next

                ' The scheme must be applied before the sections are built, because
                ' CostruisciSezioni reads the Pannello, Indice and IndicePannello values it may
                ' replace.
                ApplicaSchemaMobile(S)
                CostruisciSezioni(S)

                ' Defaults go to both the field entry and its control, if the control exists.
                ' "**NOW**" becomes the date and time of the build, and keys that are not fields
                ' of the card are skipped.
                For Each Chiave As String In value.ValoriDefault.Keys
                    If Not _ElencoCampi.ContainsKey(Chiave) Then Continue For
                    If CStr(value.ValoriDefault.Item(Chiave)) = "**NOW**" Then
                        _ElencoCampi(Chiave)(False) = Now()
                    Else
                        _ElencoCampi(Chiave)(False) = value.ValoriDefault.Item(Chiave)
                    End If
                    If Not IsNothing(_ElencoCampi(Chiave).Controllo) Then _ElencoCampi(Chiave).Controllo.ValoreCampo(False) = _ElencoCampi(Chiave)(False)
                Next
                Etichetta = If(value.EtichettaNuovo <> "", value.EtichettaNuovo, NT.TR("NEWCARD"))
                Editabile = NT.NPER(value.Editabile, S)
                ' Cleared after the defaults and the Editabile assignment, so the new card starts
                ' unmodified whatever those steps changed.
                MODATT = False
            Catch ex As Exception
                VisualizzaErrore(ex.Message)
            End Try
        End Set
    End Property

    ''' <summary>
    ''' Adds a companion entry only once. Its current and old values both start at Valore, so they
    ''' begin equal.
    ''' </summary>
    Private Sub AggiungiCampoAppoggio(Nome As String, Tipo As CDati.TipoCampo, Valore As Object)
        If _ElencoCampi.ContainsKey(Nome) Then Exit Sub
        _ElencoCampi.Add(Nome, DB.CreaCCampoControllo(New CDati.CCampo(Tipo, Nome)))
        _ElencoCampi(Nome)(False) = Valore
        _ElencoCampi(Nome).ValoreCampoOLD = Valore
    End Sub

    ''' <summary>
    ''' Il primo schema mobile Windows visibile all'utente sostituisce pannello, indici, etichetta e
    ''' larghezza dei campi che elenca (stesso formato che salva CEDettaglioMobile.Salva).
    ''' </summary>
    Private Sub ApplicaSchemaMobile(S As CSistema)
        Dim T As New DataTable
        ' Selects Windows-type schemes for this table that are not deleted, in ind order. OleDb
        ' binds ? placeholders by position, so the parameter names don't matter but the order in
        ' which they are added does.
        Using Comando As New OleDb.OleDbCommand("SELECT schemetable,displayable FROM so_schemesmo WHERE schemetype=? AND tablename=? AND eli=0 ORDER BY ind", S.CN)
            Comando.Parameters.AddWithValue("@t", CInt(CEDettaglioMobile.TipoVisualizzazione.Windows))
            Comando.Parameters.AddWithValue("@n", _NomeTabella)
            Try
                Call New OleDb.OleDbDataAdapter(Comando).Fill(T)
            Catch ex As Exception
                ' If the query fails, the field layout read earlier stays unchanged.
                Exit Sub
            End Try
        End Using
        For Each R As DataRow In T.Rows
            ' Schemes that NT.NPER rejects are skipped; the first accepted one is applied, and
            ' Exit For ignores any after it.
            If Not NT.NPER(CDbl(R("displayable")), S) Then Continue For
            For Each J As JObject In JArray.Parse(CStr(R("schemetable")))
                ' Each JSON entry names a field by NC, and unknown names are ignored. IND, INDPA
                ' and PAN are always applied, LAB only when it isn't empty, and STYLE.L and
                ' STYLE.H only when present.
                If Not _ElencoCampi.ContainsKey(J("NC").ToString) Then Continue For
                Dim C As CDati.CCampoControllo = _ElencoCampi(J("NC").ToString)
                C.Indice = J("IND")
                C.IndicePannello = J("INDPA")
                C.Pannello = J("PAN").ToString
                If J("LAB").ToString <> "" Then C.EtichettaCampo = J("LAB").ToString
                If Not IsNothing(J("STYLE")) AndAlso Not IsNothing(J("STYLE")("L")) Then C.Larghezza = CInt(J("STYLE")("L"))
                If Not IsNothing(J("STYLE")) AndAlso Not IsNothing(J("STYLE")("H")) Then C.Altezza = CInt(J("STYLE")("H"))
            Next
            Exit For
        Next
    End Sub

    Private Function NuovaPagina(Testo As String) As XtraTabPage
        Dim Pagina As New XtraTabPage With {.Text = Testo, .BackColor = NT.ColoreSfondoFinestre}
        ' Pages are appended, so tab order follows the order of creation.
        ContenitoreTAB.TabPages.Add(Pagina)
        Return Pagina
    End Function

    Private Function NuovaSezione(Pagina As XtraTabPage, Pannello As String) As CSezioneMobile
        Dim Sezione As New CSezioneMobile
        ' With Nothing, the section keeps its own default Pannello. Every section gets the shared
        ' field dictionary and is recorded in Sezioni.
        If Not IsNothing(Pannello) Then Sezione.Pannello = Pannello
        Sezione.Dettaglio = Me
        Sezione.ElencoCampi = _ElencoCampi
        Sezione.PaginaTAB = Pagina
        Sezione.Margin = New Padding(0)
        Sezione.Dock = DockStyle.Fill
        Sezioni.Add(Sezione)
        Return Sezione
    End Function

    Private Function NuovaTabella(NomeTab As String, S As CSistema) As CTabella
        Dim T As New CTabella
        T.Sfondo = NT.ColoreSfondoFinestre
        AddHandler T.CambioValoriTabella, AddressOf CambioValoriTabella
        AddHandler T.ClickRiga, AddressOf ClickRigaDettaglioTabella
        AddHandler T.ClickDestroRiga, AddressOf ClickDestroRigaDettaglioTabella
        T.NomeTabella = NomeTab
        T.Dettaglio = Me
        T.Margin = New Padding(0)
        T.Dock = DockStyle.Fill
        Dim TDB As CDati.CTabellaDB = DB.CreaCTabellaDB(S, NomeTab)
        ' A table that NT.NPER marks not editable becomes read-only. Otherwise it allows multiple
        ' selection, including when its definition can't be created.
        If Not IsNothing(TDB) AndAlso Not NT.NPER(TDB.Editabile, S) Then T.Editabile = False Else T.SelezioneMultipla = True
        ' Dictionary.Add throws on a repeated name, so callers must check TabelleAggiuntive first,
        ' as the linked-table loop does.
        TabelleAggiuntive.Add(NomeTab, T)
        Return T
    End Function

    ''' <summary>
    ''' Costruisce pagine e sezioni come CEDettaglioMobile.InserisciCampi e vi mette i controlli dei
    ''' campi visibili, in ordine di Indice. Pannello "" o "0" e' la pagina principale.
    ''' </summary>
    Private Sub CostruisciSezioni(S As CSistema)
        Dim Trovate As New Dictionary(Of String, CSezioneMobile)
        ContenitoreTAB.SuspendLayout()
        ' Everything from an earlier build is discarded first (the main page's controls, sections,
        ' linked tables and every page but the first), so setting TabellaDB again rebuilds from
        ' scratch.
        TABPrincipale.Controls.Clear()
        Sezioni.Clear() : TabelleAggiuntive.Clear() : LayoutDocumento = Nothing
        While ContenitoreTAB.TabPages.Count > 1
            ContenitoreTAB.TabPages.Remove(ContenitoreTAB.TabPages(1))
        End While
        ' The document layout is used only when the table is a Documento and its rows table
        ' exists; otherwise one main section holds the unnamed panel.
        If _TabellaDB.TipoTabella = CDati.TipoModulo.Documento AndAlso DB.EsisteTabella(_NomeTabella & NT.SuffissoRighe, S) Then
            'Testata "-2", righe, piede "-4" su tre colonne
            Dim L As New TableLayoutPanel With {.Dock = DockStyle.Fill, .Margin = New Padding(0), .ColumnCount = 3, .RowCount = 3}
            For i As Integer = 0 To 2
                L.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 33.33))
                ' Three equal columns. Rows 0 and 2 start at 100 pixels and AltezzeDocumento
                ' resizes them; row 1, with the grid, takes the remaining height.
                L.RowStyles.Add(New RowStyle(If(i = 1, SizeType.Percent, SizeType.Absolute), 100))
            Next
            ' Keys in Trovate are a panel name, "|", and a slot. "-2|0" is the header, "-4|0" to
            ' "-4|2" are the footer columns and "|0" is the main section. A linked table uses its
            ' name with "|0" for the upper section and "|1" for the lower one.
            Trovate.Add("-2|0", NuovaSezione(TABPrincipale, "-2"))
            L.Controls.Add(Trovate("-2|0"), 0, 0)
            L.SetColumnSpan(Trovate("-2|0"), 3)
            Dim Righe As CTabella = NuovaTabella(LCase(_NomeTabella & NT.SuffissoRighe), S)
            Righe.VistaGriglia.OptionsCustomization.AllowFilter = False
            Righe.VistaGriglia.OptionsCustomization.AllowSort = False
            L.Controls.Add(Righe, 0, 1)
            L.SetColumnSpan(Righe, 3)
            For i As Integer = 0 To 2
                Trovate.Add("-4|" & i, NuovaSezione(TABPrincipale, "-4"))
                L.Controls.Add(Trovate("-4|" & i), i, 2)
            Next
            LayoutDocumento = L
            For i As Integer = 0 To 3
                ' Sezioni 0 to 3 are the header and the three footer sections added just above,
                ' since Sezioni was cleared at the start.
                AddHandler Sezioni(i).RidimensionatoSchema, AddressOf AltezzeDocumento
            Next
            TABPrincipale.Controls.Add(L)
        Else
            Trovate.Add("|0", NuovaSezione(TABPrincipale, Nothing))
            TABPrincipale.Controls.Add(Trovate("|0"))
        End If

        'Tabelle collegate
        If _TabellaDB.Parametri.ContainsKey("additionals_tables") Then
            For Each NomeTab As JValue In CType(_TabellaDB.Parametri("additionals_tables"), JArray)
                Dim TDB As CDati.CTabellaDB = DB.CreaCTabellaDB(S, NomeTab.ToString)
                ' Tables that can't be created, that are already present, or that NT.NPER rejects
                ' as not visible get no page.
                If IsNothing(TDB) OrElse TabelleAggiuntive.ContainsKey(TDB.NomeTabella) OrElse Not NT.NPER(TDB.Visualizzabile, S) Then Continue For
                Dim ST As New CSezioneTabella With {.Margin = New Padding(0), .Dock = DockStyle.Fill}
                ST.Tabella = NuovaTabella(TDB.NomeTabella, S)
                ST.PaginaTAB = NuovaPagina(If(TDB.EtichettaTabella <> "", TDB.EtichettaTabella, TDB.NomeTabella))
                ST.PaginaTAB.Controls.Add(ST)
                ST.TableLayoutPanel1.Controls.Add(ST.Tabella, 0, 1)
                ' The upper and lower sections come with CSezioneTabella and are wired to this
                ' card the same way NuovaSezione wires its sections.
                For Each Sezione As CSezioneMobile In {ST.SchemaSuperiore, ST.SchemaInferiore}
                    Sezione.Dettaglio = Me
                    Sezione.ElencoCampi = _ElencoCampi
                    Sezione.PaginaTAB = ST.PaginaTAB
                    Sezioni.Add(Sezione)
                Next
                ' Indexer assignment instead of Add, so a key that repeats is overwritten rather
                ' than throwing.
                Trovate(TDB.NomeTabella & "|0") = ST.SchemaSuperiore
                Trovate(TDB.NomeTabella & "|1") = ST.SchemaInferiore
            Next
        End If

        Dim ListaCampi As New List(Of CDati.CCampoControllo)
        For Each NomeCampo As String In _TabellaDB.ListaCampi
            If _ElencoCampi.ContainsKey(NomeCampo) Then ListaCampi.Add(_ElencoCampi(NomeCampo))
        Next
        ' List.Sort isn't stable, so fields with equal Indice may end up in any order within their
        ' section.
        ListaCampi.Sort(Function(x, y) x.Indice.CompareTo(y.Indice))
        For Each C As CDati.CCampoControllo In ListaCampi
            ' Fields with Indice -10, and fields NT.NPER rejects as not visible, get no control.
            If C.Indice = -10 OrElse Not NT.NPER(C.Visualizzabile, S) Then Continue For
            Dim Pannello As String = If(C.Pannello = "0", "", C.Pannello)
            ' Only footer panels and linked tables use IndicePannello as the slot, capped at 2 and
            ' 1. A field in "-4" with IndicePannello 5 goes to "-4|2", and one on linked table
            ' notes with 0 goes to "notes|0". Any other panel uses slot 0, for example "Extra|0".
            Dim Chiave As String = Pannello & "|" & If(Pannello = "-4" Or TabelleAggiuntive.ContainsKey(Pannello), Math.Min(C.IndicePannello, If(Pannello = "-4", 2, 1)), 0)
            If Not Trovate.ContainsKey(Chiave) Then
                ' Header and footer fields on a card without the document layout fall back to the
                ' main section. Any other unknown panel name gets a new page titled with that
                ' name.
                If Pannello = "-2" Or Pannello = "-4" Then Chiave = "|0"
                If Not Trovate.ContainsKey(Chiave) Then
                    'Un pannello con nome diventa una pagina
                    Dim Sezione As CSezioneMobile = NuovaSezione(NuovaPagina(Pannello), Nothing)
                    Sezione.PaginaTAB.Controls.Add(Sezione)
                    Trovate.Add(Chiave, Sezione)
                End If
            End If
            ' A field whose control can't be added is reported and gets no label or handlers; the
            ' loop goes on with the next field.
            If Not Trovate(Chiave).AggiungiControlloCampo(C, S, Errore) Then
                VisualizzaErrore(Errore.MessaggioErrore)
                Continue For
            End If
            C.Controllo.Etichetta = C.EtichettaCampo
            C.Controllo.PaginaTab = Trovate(Chiave).PaginaTAB
            AddHandler C.Controllo.CambioValore, AddressOf CambioValoreCampo
            AddHandler C.Controllo.CampoLasciato, AddressOf LasciatoCampo
        Next
        ' Tab headers show only when there is more than the main page.
        ContenitoreTAB.ShowTabHeader = If(ContenitoreTAB.TabPages.Count > 1, DevExpress.Utils.DefaultBoolean.True, DevExpress.Utils.DefaultBoolean.False)
        ContenitoreTAB.ResumeLayout()
    End Sub

    Private LayoutDocumento As TableLayoutPanel = Nothing

    'Riallinea i campi di tutte le sezioni alla larghezza attuale
    Public Sub RiallineaCampi()
        ' Runs on every tab switch as well as on demand, so all sections are laid out again and
        ' not only the visible one.
        For Each Sezione As CSezioneMobile In Sezioni
            Sezione.AllineaCampi()
        Next
        For Each Pagina As XtraTabPage In ContenitoreTAB.TabPages
            ' A page counts as a linked-table page only when its first control is a
            ' CSezioneTabella; other pages are skipped.
            If Pagina.Controls.Count > 0 AndAlso TypeOf Pagina.Controls(0) Is CSezioneTabella Then CType(Pagina.Controls(0), CSezioneTabella).AllineaSezioni()
        Next
        ' Nothing is passed because AltezzeDocumento doesn't use its argument.
        AltezzeDocumento(Nothing)
    End Sub

    'Documento: testata e piede alti quanto i loro campi
    Private Sub AltezzeDocumento(Sezione As CSezioneMobile)
        ' Only the document layout has header and footer rows to size. The footer row takes the
        ' tallest of the three footer sections, so heights of 120, 200 and 90 give 200.
        If IsNothing(LayoutDocumento) Then Exit Sub
        LayoutDocumento.RowStyles(0).Height = Sezioni(0).AltezzaMassima
        LayoutDocumento.RowStyles(2).Height = Math.Max(Math.Max(Sezioni(1).AltezzaMassima, Sezioni(2).AltezzaMassima), Sezioni(3).AltezzaMassima)
    End Sub

    Private Sub ContenitoreTAB_SelectedPageChanged(sender As Object, e As TabPageChangedEventArgs) Handles ContenitoreTAB.SelectedPageChanged
        RiallineaCampi()
    End Sub

    Public Function Salva(ByRef Errore As CPocketSell.CErrore) As Boolean Implements IDettaglio.Salva
        If Not IsNothing(FM) Then FM.Cursor = Cursors.WaitCursor
        ' SistemaSalva, when set, replaces NT.Sistema as the target. The cursor is restored
        ' whatever the result, and Salvato is set on success but never cleared here.
        Dim Risultato As Boolean = DB.SalvaDettaglio(If(SistemaSalva, NT.Sistema), Me, Errore, AggiornaAnagrafiche)
        If Not IsNothing(FM) Then FM.Cursor = Cursors.Default
        If Risultato Then Salvato = True
        Return Risultato
    End Function

    Private Sub HyperlinkLabelControl3_Click(sender As Object, e As EventArgs) Handles HyperlinkLabelControl3.Click
        ' Checking AbilitaSalva keeps a click from saving a card that is disabled or read-only.
        If Not AbilitaSalva Then Exit Sub
        If Salva(Errore) Then VisualizzaConferma(NT.TR("CARDSAVED")) Else VisualizzaErrore(Errore.MessaggioErrore)
    End Sub
    Private Sub SimpleButton1_Click(sender As Object, e As EventArgs) Handles SimpleButton1.Click
        NT.PulsanteAzioniDettaglio(Me, SimpleButton1)
    End Sub
    Private Sub SimpleButton2_Click(sender As Object, e As EventArgs) Handles SimpleButton2.Click
        NT.PulsanteChiudiDettaglio(Me, SimpleButton2)
    End Sub

    Public Function ChiudiDettaglio(ByRef errore As CPocketSell.CErrore) As Boolean Implements IDettaglio.ChiudiDettaglio
        Return NT.ChiusuraDettaglio(Me, errore)
    End Function
    Public Function MODATTTabelleAggiuntive() As Boolean Implements IDettaglio.MODATTTabelleAggiuntive
        ' Returns True when any linked table has a row that is not deleted and is flagged NN.
        ' Tables without data or without an NN column are skipped, and deleted rows are skipped
        ' because reading their values throws.
        For Each T As CTabella In TabelleAggiuntive.Values
            If IsNothing(T.TabellaDati) OrElse Not T.TabellaDati.Columns.Contains("NN") Then Continue For
            For Each R As DataRow In T.TabellaDati.Rows
                If R.RowState <> DataRowState.Deleted AndAlso R("NN") = True Then Return True
            Next
        Next
        Return False
    End Function
    Public Function MODATTUTA() As Boolean Implements IDettaglio.MODATTUTA
        Return Not IsNothing(ControlloUTA) AndAlso ControlloUTA.MODATT
    End Function
    Public Sub SettaGGUID(Valore As String) Implements IDettaglio.SettaGGUID
        ' Sets the key without loading the record or running the opening scripts, unlike the GGUID
        ' property.
        _GGUID = Valore
    End Sub
    Public Sub VisualizzaPromemoria() Implements IDettaglio.VisualizzaPromemoria
        ' Toggles the height of row 1 of LA between 0 and 250.
        LA.RowStyles(1).Height = If(LA.RowStyles(1).Height = 0, 250, 0)
    End Sub
    Public Sub CambioValoreCampo(Campo As CDati.CCampoControllo) Implements IDettaglio.CambioValoreCampo
        NT.CambioValoreCampoDettaglio(Me, Campo)
    End Sub
    Public Sub LasciatoCampo(Campo As CDati.CCampoControllo) Implements IDettaglio.LasciatoCampo
        NT.CampoLasciato(Me, Campo)
    End Sub
    Private Sub CambioValoriTabella(Tabella As CTabella, Campo As CDati.CCampoControllo, Riga As DataRow, CalcolaEspressioni As Boolean) Implements IDettaglio.CambioValoriTabella
        NT.CambioValoriTabellaDettaglio(Me, Tabella, Campo, Riga, CalcolaEspressioni)
    End Sub
    Private Sub ClickRigaDettaglioTabella(Tabella As CTabella, Riga As DataRow, e As MouseEventArgs)
        NT.ClickRigaDettaglioTabella(Tabella, Riga, e)
    End Sub
    Private Sub ClickDestroRigaDettaglioTabella(Tabella As CTabella, Riga As DataRow, e As MouseEventArgs)
        NT.ClickDestroRigaDettaglioTabella(Tabella, Riga, False, e)
    End Sub
    Public Sub CambioValoreRepository(sender As Object, e As EventArgs) Implements IDettaglio.CambioValoreRepository
    End Sub
    Public Sub BottoneElenco(sender As Object, e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) Implements IDettaglio.BottoneElenco
    End Sub
    Public Function AggiungiRigaTabellaAggiuntiva(NomeTabella As String) As DataRow Implements IDettaglio.AggiungiRigaTabellaAggiuntiva
        ' Returns Nothing when the table isn't linked to this card; otherwise returns the row
        ' created by AggiungiRiga(False).
        If Not TabelleAggiuntive.ContainsKey(NomeTabella) Then Return Nothing
        Return TabelleAggiuntive.Item(NomeTabella).AggiungiRiga(False)
    End Function

    'Messaggi: nella finestra principale se c'e', altrimenti (FStart) in un riquadro
    Public Sub VisualizzaErrore(Messaggio As String) Implements IDettaglio.VisualizzaErrore
        If Not IsNothing(FM) Then FM.VisualizzaErrore(Messaggio) Else NT.CBOX(Messaggio, FMessaggio.TipoPulsanti.OK, FMessaggio.TipoIcona.Errore)
    End Sub
    Public Sub VisualizzaConferma(Messaggio As String) Implements IDettaglio.VisualizzaConferma
        If Not IsNothing(FM) Then FM.VisualizzaConferma(Messaggio) Else NT.CBOX(Messaggio, FMessaggio.TipoPulsanti.OK, FMessaggio.TipoIcona.Info)
    End Sub
    Public Sub VisualizzaWarning(Messaggio As String) Implements IDettaglio.VisualizzaWarning
        If Not IsNothing(FM) Then FM.VisualizzaWarning(Messaggio) Else NT.CBOX(Messaggio, FMessaggio.TipoPulsanti.OK, FMessaggio.TipoIcona.Critico)
    End Sub
End Class
