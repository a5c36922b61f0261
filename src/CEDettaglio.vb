''' <summary>
''' Lets the user build and edit the layout of a detail screen for one database table: a header row,
''' a footer row and a set of tab pages, each tab holding rows of cells that carry field, label and
''' grid controls. Setting GGUIDSchema reads a stored JSON layout from so_schemes and rebuilds the
''' control tree through AggiungiTab, CreaRiga, AggiungiColonna and RicostruisciRiga, while
''' EstraiSchema and EstraiRiga walk that tree back into dictionaries with the same keys, which
''' Salva serializes and writes back. Popup menus tag each item with an action string and its
''' target, and PremoBottonePOP dispatches on that string. Edits set _MODATT or queue field
''' definitions in CampiModificati, and ElencoCampi and ElencoTabelle record what is already placed.
''' </summary>
Friend Class CEDettaglio

    ''' <summary>
    ''' One tab page of the layout: the page, the scrollable host inside it, the TableLayoutPanel
    ''' whose rows are CERiga controls, and Righe, the same rows as a list whose order must match
    ''' each row's IndiceRiga and its layout row.
    ''' </summary>
    Friend Class CETab
        Public Tab As DevExpress.XtraTab.XtraTabPage
        Public Scrol As DevExpress.XtraEditors.XtraScrollableControl
        Public LA As TableLayoutPanel
        Public Righe As List(Of CERiga)
        ''' <summary>
        ''' Copied from and back to the schema key "AS"; in this class it is only stored, set when a
        ''' tab is created or loaded and read by EstraiSchema.
        ''' </summary>
        Public AScorrimento As Boolean
    End Class

    ''' <summary>
    ''' Reports unsaved work: returns True while any field definition is waiting in CampiModificati,
    ''' whatever _MODATT holds, so assigning False cannot hide those pending edits until Salva
    ''' clears the dictionary.
    ''' </summary>
    Public Property MODATT As Boolean
        Get
            If CampiModificati.Count > 0 Then
                Return True
            Else
                Return _MODATT
            End If
        End Get
        Set(value As Boolean)
            _MODATT = value
        End Set
    End Property
    Private _MODATT As Boolean = False
    ''' <summary>
    ''' Field definitions edited through the parameter dialogs, keyed by field name, written to the
    ''' database by Salva before the scheme itself; a name is added only once, guarded by
    ''' ContainsKey at each insert.
    ''' </summary>
    Private CampiModificati As New Dictionary(Of String, CDati.CCampo)
    ''' <summary>
    ''' The so_tables row of the scheme's own table, loaded by the PARAMETRI action; Salva saves it
    ''' only when it is not Nothing, so it stays Nothing until that action has run.
    ''' </summary>
    Public RigaTabella As DataRow = Nothing
    ''' <summary>
    ''' Bit mask of user categories allowed to view the scheme: read from "VIS", rebuilt by the
    ''' PERMESSI action and written to the displayable column by Salva.
    ''' </summary>
    Private Permesso As Integer = 1
    ''' <summary>
    ''' Every CECampo placed anywhere in the layout, keyed by its field name; InserisciCampo offers
    ''' only fields missing from here and RicostruisciRiga skips a stored field already present, so
    ''' a field is placed at most once through those paths.
    ''' </summary>
    Public ElencoCampi As New Dictionary(Of String, IECampo)
    ''' <summary>
    ''' Names of the tables shown as grids in the layout; ValidazionePreChiusuraSceltaTabella
    ''' rejects a table already listed, and the delete paths remove names so the table can be chosen
    ''' again.
    ''' </summary>
    Public ElencoTabelle As New List(Of String)
    ''' <summary>
    ''' Key of the scheme row in so_schemes; an empty value means the scheme has not been stored
    ''' yet, which makes Salva insert a new row and hides the delete-scheme menu.
    ''' </summary>
    Private _GGUIDSchema As String = ""
    Private _NomeSchema As String = ""
    Private _TabellaDB As CDati.CTabellaDB = Nothing
    Private _NomeTabella As String = ""
    ''' <summary>
    ''' The page removed from FM.ContenitoreTAB by ChiudiDettaglio, and set to Nothing there.
    ''' </summary>
    Private _PaginaTAB As DevExpress.XtraTab.XtraTabPage = Nothing
    ''' <summary>
    ''' The page that ChiudiDettaglio selects in FM.ContenitoreTAB after removing PaginaTAB.
    ''' </summary>
    Private _TABPrecedente As DevExpress.XtraTab.XtraTabPage = Nothing
    ''' <summary>
    ''' Tabs in display order; index 0 is the tab created by the constructor, which loading reuses
    ''' for the first stored tab and which reordering keeps first.
    ''' </summary>
    Private ElencoTAB As New List(Of CETab)

    ''' <summary>
    ''' Fills a row from the JSON cell array of a stored schema. The first JSON cell reuses the
    ''' row's existing Celle(0) and every later one is appended after the current last cell through
    ''' AggiungiColonna, so the row is expected to start with one cell. Example: three JSON cells on
    ''' a one-cell row reuse cell 0 and create cells 1 and 2. Each cell takes width W, size type S
    ''' and colour CO, then its CA entries become controls. Returns False with errore set when a
    ''' column cannot be added or anything throws.
    ''' </summary>
    Private Function RicostruisciRiga(ByVal Riga As CERiga, ByVal Celle As Newtonsoft.Json.Linq.JArray, ByRef errore As CPocketSell.CErrore) As Boolean
        Try
            Dim PR As Boolean = True
            For Each recha As Newtonsoft.Json.Linq.JObject In Celle
                Dim NuovaColonna As CECella = Nothing
                If PR Then
                    PR = False
                    NuovaColonna = Riga.Celle(0)
                Else
                    ' AggiungiColonna inserts right of the cell it receives and renumbers the row,
                    ' so passing the last cell appends at the end.
                    NuovaColonna = AggiungiColonna(Riga.Celle(Riga.Celle.Count - 1), errore)
                    If IsNothing(NuovaColonna) Then
                        Return False
                    End If
                End If
                ' W and S are the values EstraiRiga wrote from the same ColumnStyle, S being the
                ' SizeType enum value as an integer.
                Riga.LA.ColumnStyles(NuovaColonna.IndiceColonna).Width = recha.Item("W").ToObject(Of Integer)
                Riga.LA.ColumnStyles(NuovaColonna.IndiceColonna).SizeType = recha.Item("S").ToObject(Of Integer)
                NuovaColonna.ColoreSfondo = NT.COLORE(recha.Item("CO").ToObject(Of Integer))
                ' Each CA entry is one control; its kind is chosen by which key it carries, tested
                ' in the order NC, NCE, NTA, and an entry with none of them is ignored.
                Dim Campi As Newtonsoft.Json.Linq.JArray = recha("CA")
                For Each rcampo As Newtonsoft.Json.Linq.JObject In Campi
                    If Not IsNothing(rcampo("NC")) Then
                        ' A stored field name that the current table definition no longer contains
                        ' is dropped without an error, and one already in ElencoCampi is skipped.
                        If _TabellaDB.Campi.ContainsKey(rcampo("NC")) Then
                            If Not ElencoCampi.ContainsKey(rcampo("NC")) Then
                                Dim cpe As New CECampo
                                cpe.Cella = NuovaColonna
                                cpe.Etichetta = rcampo("ET")
                                cpe.LEtichetta = rcampo("LE")
                                ' Only a positive HE is applied, so the -1 written after the
                                ' auto-height action, or a zero, leaves the control at its default
                                ' height.
                                If rcampo("HE").ToObject(Of Integer) > 0 Then cpe.AltezzaControllo = rcampo("HE")
                                cpe.EtichettaCentrata = rcampo("EC")
                                cpe.ColoreEtichetta = NT.COLORE(rcampo("CTE").ToObject(Of Integer))
                                cpe.ColoreSfondoEtichetta = NT.COLORE(rcampo("CSE").ToObject(Of Integer))
                                cpe.ColoreCampo = NT.COLORE(rcampo("CTC").ToObject(Of Integer))
                                cpe.ColoreSfondoCampo = NT.COLORE(rcampo("CSC").ToObject(Of Integer))
                                cpe.BordoCampo = NT.COLORE(rcampo("CBO").ToObject(Of Integer))
                                Dim fontetichetta As Newtonsoft.Json.Linq.JObject = rcampo("FE")
                                cpe.FontEtichetta = NT.CARATTERE(fontetichetta)
                                Dim fontecampo As Newtonsoft.Json.Linq.JObject = rcampo("FC")
                                cpe.FontCampo = NT.CARATTERE(fontecampo)
                                ' The control is bound to the CCampo object of _TabellaDB, so an
                                ' edit made later through its parameters dialog changes that
                                ' shared definition.
                                cpe.Campo = _TabellaDB.Campi(rcampo("NC"))
                                cpe.Margin = New Padding(20)
                                ' Registered under the definition's own NomeCampo, the same key
                                ' InserisciCampo and the delete paths use.
                                ElencoCampi.Add(cpe.Campo.NomeCampo, cpe)
                                NuovaColonna.Controlli.Add(cpe)
                            End If
                        End If
                    ElseIf Not IsNothing(rcampo("NCE")) Then
                        ' A free label: it is rebuilt from the same colour and font keys as a
                        ' field but has no field binding and is not registered in ElencoCampi.
                        Dim etichetta As New CEEtichetta
                        etichetta.Cella = NuovaColonna
                        etichetta.Etichetta = rcampo("ET")
                        etichetta.LEtichetta = rcampo("LE")
                        ' Unlike a field, a label takes HE without the positive check, so a stored
                        ' -1 is passed on as is.
                        etichetta.AltezzaControllo = rcampo("HE")
                        etichetta.ColoreEtichetta = NT.COLORE(rcampo("CTE").ToObject(Of Integer))
                        etichetta.ColoreSfondoEtichetta = NT.COLORE(rcampo("CSE").ToObject(Of Integer))
                        etichetta.ColoreCampo = NT.COLORE(rcampo("CTC").ToObject(Of Integer))
                        etichetta.ColoreSfondoCampo = NT.COLORE(rcampo("CSC").ToObject(Of Integer))
                        Dim fontetichetta As Newtonsoft.Json.Linq.JObject = rcampo("FE")
                        etichetta.FontEtichetta = NT.CARATTERE(fontetichetta)
                        Dim fontecampo As Newtonsoft.Json.Linq.JObject = rcampo("FC")
                        etichetta.FontCampo = NT.CARATTERE(fontecampo)
                        NuovaColonna.Controlli.Add(etichetta)
                    ElseIf Not IsNothing(rcampo("NTA")) Then
                        Dim tab As New CETabella
                        ' NTA names the table shown in the grid; PTA carries the grid settings
                        ' produced by NT.EstraiParametriTabellaSchema in EstraiRiga and is handed
                        ' to ApplicaParametri.
                        tab.NomeTabella = rcampo("NTA").ToString
                        tab.AltezzaControllo = rcampo("HE").ToString
                        tab.Cella = NuovaColonna
                        tab.Dock = DockStyle.Fill
                        Dim Parametri As Newtonsoft.Json.Linq.JObject = rcampo("PTA")
                        tab.ApplicaParametri(Parametri)
                        ' The table name is recorded here so the table cannot be inserted a second
                        ' time through InserisciTabella.
                        ElencoTabelle.Add(tab.NomeTabella)
                        NuovaColonna.Controlli.Add(tab)
                    End If
                Next
            Next
            ' The row is realigned once, after every cell and control has been created.
            Riga.Allinea()
        Catch ex As Exception
            ' E077 marks a failure while rebuilding a row from the schema.
            errore.CodiceErrore = "E077"
            errore.MessaggioErrore = ex.Message
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Setting this loads the scheme with that key and rebuilds the whole layout from its JSON;
    ''' reading it returns the key of the loaded or last saved scheme.
    ''' </summary>
    Public Property GGUIDSchema As String
        Get
            Return _GGUIDSchema
        End Get
        Set(value As String)
            Try
                ' Only rows whose eli column is 0 are matched; NT.CONVAP is applied to the key
                ' before it is placed inside the quoted SQL literal.
                Dim tbschema As DataTable = NT.Sistema.Tabella("SELECT * FROM so_schemes WHERE gguid='" & NT.CONVAP(value) & "' AND eli=0")
                If tbschema.Rows.Count = 0 Then
                    ' With no matching row the property exits before _GGUIDSchema changes, leaving
                    ' the current layout untouched.
                    FM.VisualizzaErrore(NT.TR(""))
                    Exit Property
                End If
                ' The schemetable column holds the JSON built by EstraiSchema; Newtonsoft returns
                ' nested objects and arrays as JObject and JArray, which is why later steps cast
                ' HEAD, FOOTER and TAB to those types.
                Dim schema As Dictionary(Of String, Object) = Newtonsoft.Json.JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(tbschema.Rows(0)("schemetable"))
                If IsNothing(schema) Then Exit Property
                ' From here on the key is kept even if a later step fails, and the layout may then
                ' be only partly rebuilt.
                _GGUIDSchema = value
                ' The tab container stays hidden while it is rebuilt and is shown again only after
                ' the last tab has loaded without error.
                ContenitoreTAB.Visible = False
                Label1.Text = schema("NS").ToString
                _NomeSchema = Label1.Text
                ' The backing field is set directly, so TabellaDB is not reloaded here;
                ' RicostruisciRiga reads _TabellaDB, which therefore has to be set through
                ' TabellaDB or NomeTabella before this property, or every field row fails with
                ' E077.
                _NomeTabella = schema("NT").ToString
                ' VIS becomes the category bit mask later shown by the PERMESSI action.
                Permesso = schema("VIS")
                If schema("TTAB") = True Then
                    ContenitoreTAB.ShowTabHeader = DevExpress.Utils.DefaultBoolean.True
                Else
                    ContenitoreTAB.ShowTabHeader = DevExpress.Utils.DefaultBoolean.False
                End If

                Dim HEAD As Newtonsoft.Json.Linq.JObject = schema("HEAD")
                ' Row 1 of LA hosts the header row, and its height comes from HEAD.H; a height of
                ' 0 collapses the header and removes the container's top margin. Example: H = 40
                ' with the tab header shown gives a 15 pixel top margin, H = 0 gives 0.
                LA.RowStyles(1).Height = HEAD("H").ToObject(Of Integer)
                If HEAD("H").ToObject(Of Integer) = 0 Then
                    ContenitoreTAB.Margin = New Padding(ContenitoreTAB.Margin.Left, 0, ContenitoreTAB.Margin.Right, ContenitoreTAB.Margin.Bottom)
                ElseIf ContenitoreTAB.ShowTabHeader = DevExpress.Utils.DefaultBoolean.True Or ContenitoreTAB.ShowTabHeader = DevExpress.Utils.DefaultBoolean.Default Then
                    ContenitoreTAB.Margin = New Padding(ContenitoreTAB.Margin.Left, 15, ContenitoreTAB.Margin.Right, ContenitoreTAB.Margin.Bottom)
                Else
                    ContenitoreTAB.Margin = New Padding(ContenitoreTAB.Margin.Left, 0, ContenitoreTAB.Margin.Right, ContenitoreTAB.Margin.Bottom)
                End If
                ' HEAD.R is the row dictionary written by EstraiRiga and C its cell list; the
                ' header row's own H and S are not read back.
                Dim CelleTesta As Newtonsoft.Json.Linq.JArray = CType(HEAD("R"), Newtonsoft.Json.Linq.JObject)("C")
                If Not RicostruisciRiga(RigaTesta, CelleTesta, Errore) Then
                    FM.VisualizzaErrore(Errore.MessaggioErrore)
                    Exit Property
                End If

                ' Same handling as the header, for row 3 of LA and the container's bottom margin.
                Dim FOOTER As Newtonsoft.Json.Linq.JObject = schema("FOOTER")
                LA.RowStyles(3).Height = FOOTER("H").ToObject(Of Integer)
                If FOOTER("H").ToObject(Of Integer) = 0 Then
                    ContenitoreTAB.Margin = New Padding(ContenitoreTAB.Margin.Left, ContenitoreTAB.Margin.Top, ContenitoreTAB.Margin.Right, 0)
                ElseIf ContenitoreTAB.ShowTabHeader = DevExpress.Utils.DefaultBoolean.True Or ContenitoreTAB.ShowTabHeader = DevExpress.Utils.DefaultBoolean.Default Then
                    ContenitoreTAB.Margin = New Padding(ContenitoreTAB.Margin.Left, ContenitoreTAB.Margin.Top, ContenitoreTAB.Margin.Right, 15)
                Else
                    ContenitoreTAB.Margin = New Padding(ContenitoreTAB.Margin.Left, ContenitoreTAB.Margin.Top, ContenitoreTAB.Margin.Right, 0)
                End If
                Dim CelleFondo As Newtonsoft.Json.Linq.JArray = CType(FOOTER("R"), Newtonsoft.Json.Linq.JObject)("C")
                If Not RicostruisciRiga(RigaFondo, CelleFondo, Errore) Then
                    FM.VisualizzaErrore(Errore.MessaggioErrore)
                    Exit Property
                End If

                ' Tabs are rebuilt in stored order: the first JSON tab renames and reuses
                ' ElencoTAB(0), each further one is created with a first row of its own.
                Dim elencotab As Newtonsoft.Json.Linq.JArray = schema("TAB")
                Dim PrimoTab As Boolean = True
                Dim PrimaRiga As Boolean = True
                For Each rtab As Newtonsoft.Json.Linq.JObject In elencotab
                    Dim tabx As CETab = Nothing
                    If PrimoTab Then
                        ' Reusing the constructor's tab means the first stored tab name replaces
                        ' the MAIN caption given at construction.
                        tabx = Me.ElencoTAB(0)
                        tabx.Tab.Text = rtab("N").ToString
                        tabx.AScorrimento = rtab("AS")
                        PrimoTab = False
                    Else
                        ' ConRiga True gives the new tab its row 0 so the first stored row can
                        ' reuse it just as it does for the first tab.
                        tabx = AggiungiTab(rtab("N").ToString, rtab("AS"), Errore, True)
                    End If
                    ' Reset for each tab so that row 0 of every tab is reused instead of a new row
                    ' being added.
                    PrimaRiga = True
                    Dim righe As Newtonsoft.Json.Linq.JArray = rtab("R")
                    For Each rriga As Newtonsoft.Json.Linq.JObject In righe
                        Dim rigax As CERiga = Nothing
                        If PrimaRiga Then
                            rigax = tabx.Righe(0)
                            PrimaRiga = False
                        Else
                            ' RowStyles.Add returns the index of the new style and RowCount is
                            ' raised to match, so CreaRiga places the new row at the end. Example:
                            ' a tab holding one row gets index 1 and RowCount 2.
                            Dim indice As Integer = tabx.LA.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
                            tabx.LA.RowCount = indice + 1
                            rigax = CreaRiga(tabx, indice, Errore)
                            If IsNothing(rigax) Then
                                FM.VisualizzaErrore(Errore.MessaggioErrore)
                                Exit Property
                            End If
                        End If
                        ' The row's H and S are applied to the tab panel's RowStyle at the row's
                        ' own index, after the row exists.
                        tabx.LA.RowStyles(rigax.IndiceRiga).Height = rriga("H").ToObject(Of Integer)
                        tabx.LA.RowStyles(rigax.IndiceRiga).SizeType = rriga("S").ToObject(Of Integer)
                        ' The stored cell array is handed over as-is, so it must be a JArray
                        ' shaped like the one EstraiRiga writes.
                        If Not RicostruisciRiga(rigax, rriga("C"), Errore) Then
                            FM.VisualizzaErrore(Errore.MessaggioErrore)
                            Exit Property
                        End If
                    Next
                Next
                ' Reached only when every header, footer, tab and row was rebuilt without error.
                ContenitoreTAB.Visible = True
            Catch ex As Exception
                ' Any exception, including a missing key in the JSON, is shown to the user and
                ' leaves the container hidden.
                FM.VisualizzaErrore(ex.Message)
            End Try
        End Set
    End Property

    ''' <summary>
    ''' Setting the name also updates Label1, the caption EstraiSchema and Salva do not read; they
    ''' use _NomeSchema, which this setter keeps equal to it.
    ''' </summary>
    Public Property NomeSchema As String
        Set(value As String)
            _NomeSchema = value
            Label1.Text = value
        End Set
        Get
            Return _NomeSchema
        End Get
    End Property
    ''' <summary>
    ''' The table definition whose Campi dictionary supplies the CCampo objects used when fields are
    ''' rebuilt or inserted.
    ''' </summary>
    Public Property TabellaDB As CDati.CTabellaDB
        Get
            Return _TabellaDB
        End Get
        Set(value As CDati.CTabellaDB)
            _TabellaDB = value
        End Set
    End Property
    ''' <summary>
    ''' Assigning a name replaces TabellaDB with the result of DB.CreaCTabellaDB for that name,
    ''' keeping the two in step; the GGUIDSchema setter writes only the backing field and does not
    ''' do this.
    ''' </summary>
    Public Property NomeTabella As String
        Set(value As String)
            _NomeTabella = value
            TabellaDB = DB.CreaCTabellaDB(NT.Sistema, _NomeTabella)
        End Set
        Get
            Return _NomeTabella
        End Get
    End Property

    Public Property PaginaTAB As DevExpress.XtraTab.XtraTabPage
        Get
            Return _PaginaTAB
        End Get
        Set(value As DevExpress.XtraTab.XtraTabPage)
            _PaginaTAB = value
        End Set
    End Property
    Public Property TABPrecedente As DevExpress.XtraTab.XtraTabPage
        Get
            Return _TABPrecedente
        End Get
        Set(value As DevExpress.XtraTab.XtraTabPage)
            _TABPrecedente = value
        End Set
    End Property
    ''' <summary>
    ''' Close button: with unsaved work the user is asked Yes, No or Cancel; Cancel keeps the editor
    ''' open, Yes saves first and stays open if saving fails, No closes and drops the changes.
    ''' </summary>
    Private Sub SimpleButton2_Click(sender As Object, e As EventArgs) Handles SimpleButton2.Click
        Dim Selez As FMessaggio.TipoMessaggio
        If MODATT Then
            Selez = NT.CBOX(NT.TR("SAVESCHEMA"), FMessaggio.TipoPulsanti.SINOAnnulla,
                             FMessaggio.TipoIcona.Domanda, "OK")
            If Selez = FMessaggio.TipoMessaggio.Annulla Then Exit Sub
            If Selez = FMessaggio.TipoMessaggio.Si Then
                If Not Salva(Errore) Then
                    FM.VisualizzaErrore(Errore.MessaggioErrore)
                    Exit Sub
                End If
            End If
        End If
        If Not ChiudiDettaglio(Errore) Then
            FM.VisualizzaErrore(Errore.MessaggioErrore)
        End If
    End Sub

    ''' <summary>
    ''' The header and footer rows get their back reference to this editor before being initialised,
    ''' and the constructor's MAIN tab becomes ElencoTAB(0), the tab that GGUIDSchema later reuses
    ''' for the first stored tab.
    ''' </summary>
    Public Sub New()

        ' Chiamata richiesta da Progettazione Windows Form.
        InitializeComponent()

        ' Aggiungere le eventuali istruzioni di inizializzazione dopo la chiamata a InitializeComponent().

        RigaTesta.Dettaglio = Me
        RigaFondo.Dettaglio = Me
        RigaTesta.Inizializza()
        RigaFondo.Inizializza()

        SimpleButton4.Text = NT.TR("SAVE")
        SimpleButton1.Text = NT.TR("ACTIONS")
        SimpleButton2.Text = NT.TR("CLOSE")

        ' A failure here is only shown, so ElencoTAB can be empty, and loading a scheme would then
        ' fail when it reads ElencoTAB(0).
        If IsNothing(AggiungiTab(NT.TR("MAIN"), False, Errore)) Then
            FM.VisualizzaErrore(Errore.MessaggioErrore)
        End If
    End Sub
    ''' <summary>
    ''' Removes the page hosting this editor from FM.ContenitoreTAB and reselects the page stored in
    ''' TABPrecedente; _PaginaTAB is cleared so a second call does not try to remove it again.
    ''' Returns False with E078 if either step throws.
    ''' </summary>
    Public Function ChiudiDettaglio(ByRef errore As CPocketSell.CErrore) As Boolean
        errore.Reset()
        Try
            If Not IsNothing(_PaginaTAB) Then
                FM.ContenitoreTAB.TabPages.Remove(_PaginaTAB)
                _PaginaTAB = Nothing
            End If
            If Not IsNothing(_TABPrecedente) Then FM.ContenitoreTAB.SelectedTabPage = _TABPrecedente
        Catch ex As Exception
            errore.CodiceErrore = "E078"
            errore.MessaggioErrore = ex.Message
            Return False
        End Try
        Return True
    End Function
    ''' <summary>
    ''' Moves a control one place up inside its cell: Posizione counts the controls before Campo, so
    ''' it ends as Campo's index before the decrement. Example: at index 2 the control is removed
    ''' and reinserted at 1; at index 0 the position becomes -1 and nothing changes.
    ''' </summary>
    Public Sub SpostaSU(ByVal Campo As IECampo)
        Dim Posizione As Integer = 0
        For Each cmpx As IECampo In Campo.Cella.Controlli
            If cmpx.Equals(Campo) Then
                Posizione -= 1
                If Posizione < 0 Then Exit Sub
                ' The loop is left right after Controlli has been changed, so the enumeration
                ' never continues over the altered collection.
                Campo.Cella.Controlli.Remove(Campo)
                Campo.Cella.Controlli.Insert(Posizione, Campo)
                Campo.Cella.Allinea()
                Exit Sub
            End If
            Posizione += 1
        Next
    End Sub
    ''' <summary>
    ''' Moves a control one place down: after removing it, inserting at its old index plus one puts
    ''' it after its former next neighbour. Example: with three controls, index 0 moves to 1, while
    ''' index 2 gives 3, more than Count - 1, and stops.
    ''' </summary>
    Public Sub SpostaGIU(ByVal Campo As IECampo)
        Dim Posizione As Integer = 0
        For Each cmpx As IECampo In Campo.Cella.Controlli
            If cmpx.Equals(Campo) Then
                Posizione += 1
                If Posizione > Campo.Cella.Controlli.Count - 1 Then Exit Sub
                Campo.Cella.Controlli.Remove(Campo)
                Campo.Cella.Controlli.Insert(Posizione, Campo)
                Campo.Cella.Allinea()
                Exit Sub
            End If
            Posizione += 1
        Next
    End Sub
    ''' <summary>
    ''' Builds the popup for a control in a cell: every item's Tag holds an action string and the
    ''' control, which PremoBottonePOP reads back. Labels get one flat list, fields get LABEL and
    ''' FIELD submenus plus height, auto height and parameter items, and any other kind, such as a
    ''' grid, gets only the remove item. The popup opens 5 pixels below the control's Pulsante.
    ''' </summary>
    Public Sub CreaMenuCampo(ByVal Campo As IECampo)
        FM.ResettaPopMenu()

        If TypeOf Campo Is CEEtichetta Then
            Dim m As DevExpress.XtraBars.BarItem = FM.AggiungiVocePopMenu(NT.TR("CHANGELABEL"), {"ETICHETTA_CAMPO", Campo}, My.Resources.Resources.edit32, True)
            AddHandler m.ItemClick, AddressOf PremoBottonePOP
            m = FM.AggiungiVocePopMenu(NT.TR("LABELWIDTH"), {"LARGHEZZAETICHETTE_CAMPO", Campo}, My.Resources.Resources.width32, True)
            AddHandler m.ItemClick, AddressOf PremoBottonePOP
            m = FM.AggiungiVocePopMenu(NT.TR("TEXTCOLOR"), {"COLOREETICHETTA_CAMPO", Campo}, My.Resources.Resources.font_color32, True)
            AddHandler m.ItemClick, AddressOf PremoBottonePOP
            m = FM.AggiungiVocePopMenu(NT.TR("BACKCOLORCOLOR"), {"SFONDOETICHETTA_CAMPO", Campo}, My.Resources.Resources.page_color32, True)
            AddHandler m.ItemClick, AddressOf PremoBottonePOP
            m = FM.AggiungiVocePopMenu(NT.TR("COLORLABELBACKCOLOR"), {"SFONDO_CAMPO", Campo}, My.Resources.Resources.page_color32, True)
            AddHandler m.ItemClick, AddressOf PremoBottonePOP
            m = FM.AggiungiVocePopMenu(NT.TR("FONT"), {"FONTETICHETTA_CAMPO", Campo}, My.Resources.Resources.alphabet_latin32, True)
            AddHandler m.ItemClick, AddressOf PremoBottonePOP
            m = FM.AggiungiVocePopMenu(NT.TR("HEIGHT"), {"ALTEZZA_CAMPO", Campo}, My.Resources.Resources.height32, True)
            AddHandler m.ItemClick, AddressOf PremoBottonePOP
            m = FM.AggiungiVocePopMenu(NT.TR("AUTOHEIGHT"), {"ALTEZZA_AUTOMATICA", Campo}, My.Resources.Resources.match_height32, True)
            AddHandler m.ItemClick, AddressOf PremoBottonePOP
        ElseIf TypeOf Campo Is CECampo Then
            ' Items created with False as the last argument are collected here and handed to
            ' AggiungiMenuPopMenu, which groups them under the LABEL caption.
            Dim menulibro As New List(Of DevExpress.XtraBars.BarItem)
            Dim m As DevExpress.XtraBars.BarItem = FM.AggiungiVocePopMenu(NT.TR("CHANGELABEL"), {"ETICHETTA_CAMPO", Campo}, My.Resources.Resources.edit32, False)
            menulibro.Add(m)
            AddHandler m.ItemClick, AddressOf PremoBottonePOP
            m = FM.AggiungiVocePopMenu(NT.TR("LABELWIDTH"), {"LARGHEZZAETICHETTE_CAMPO", Campo}, My.Resources.Resources.width32, False)
            AddHandler m.ItemClick, AddressOf PremoBottonePOP
            menulibro.Add(m)
            m = FM.AggiungiVocePopMenu(NT.TR("TEXTCOLOR"), {"COLOREETICHETTA_CAMPO", Campo}, My.Resources.Resources.font_color32, False)
            AddHandler m.ItemClick, AddressOf PremoBottonePOP
            menulibro.Add(m)
            m = FM.AggiungiVocePopMenu(NT.TR("FONT"), {"FONTETICHETTA_CAMPO", Campo}, My.Resources.Resources.alphabet_latin32, False)
            AddHandler m.ItemClick, AddressOf PremoBottonePOP
            menulibro.Add(m)
            FM.AggiungiMenuPopMenu(NT.TR("LABEL"), My.Resources.Resources.redesign32, menulibro, True)

            Dim menulibro2 As New List(Of DevExpress.XtraBars.BarItem)
            m = FM.AggiungiVocePopMenu(NT.TR("TEXTCOLOR"), {"COLORE_CAMPO", Campo}, My.Resources.Resources.font_color32, False)
            AddHandler m.ItemClick, AddressOf PremoBottonePOP
            menulibro2.Add(m)
            m = FM.AggiungiVocePopMenu(NT.TR("BACKCOLORCOLOR"), {"SFONDO_CAMPO", Campo}, My.Resources.Resources.page_color32, False)
            AddHandler m.ItemClick, AddressOf PremoBottonePOP
            menulibro2.Add(m)
            m = FM.AggiungiVocePopMenu(NT.TR("BORDERCOLOR"), {"BORDO_CAMPO", Campo}, My.Resources.Resources.page_border32, False)
            AddHandler m.ItemClick, AddressOf PremoBottonePOP
            menulibro2.Add(m)
            m = FM.AggiungiVocePopMenu(NT.TR("FONT"), {"FONT_CAMPO", Campo}, My.Resources.Resources.alphabet_latin32, False)
            AddHandler m.ItemClick, AddressOf PremoBottonePOP
            menulibro2.Add(m)
            FM.AggiungiMenuPopMenu(NT.TR("FIELD"), My.Resources.Resources.field32, menulibro2, True)
            m = FM.AggiungiVocePopMenu(NT.TR("FIELDHEIGHT"), {"ALTEZZA_CAMPO", Campo}, My.Resources.Resources.height32, True)
            AddHandler m.ItemClick, AddressOf PremoBottonePOP
            m = FM.AggiungiVocePopMenu(NT.TR("AUTOHEIGHT"), {"ALTEZZA_AUTOMATICA", Campo}, My.Resources.Resources.match_height32, True)
            AddHandler m.ItemClick, AddressOf PremoBottonePOP

            m = FM.AggiungiVocePopMenu(NT.TR("PARAMETER"), {"PARAMETRI_CAMPO", Campo}, My.Resources.Resources.equipment32, True)
            AddHandler m.ItemClick, AddressOf PremoBottonePOP
        End If

        ' The remove item is added for every kind of control, after the type-specific items.
        Dim m2 As DevExpress.XtraBars.BarItem = FM.AggiungiVocePopMenu(NT.TR("REMOVE"), {"ELIMINA_CAMPO", Campo}, My.Resources.Resources.cancel32, True)
        AddHandler m2.ItemClick, AddressOf PremoBottonePOP

        ' The popup is filled and shown only if some item was created.
        If FM.BottoniMenuPop.Count > 0 Then
            FM.PM.AddItems(FM.BottoniMenuPop.ToArray)
            Dim point As Point = Campo.Pulsante.PointToScreen(New Point(0, Campo.Pulsante.Height + 5))
            FM.PM.ShowPopup(point)
        End If
    End Sub

    ''' <summary>
    ''' Popup for a grid control; the width item offered is the opposite of the grid's current
    ''' ColumnAutoWidth, so it always switches the mode. The popup opens under the grid's
    ''' PictureBox3.
    ''' </summary>
    Public Sub CreaMenuTabella(ByVal Tabella As CETabella)
        FM.ResettaPopMenu()
        Dim m As DevExpress.XtraBars.BarItem
        m = FM.AggiungiVocePopMenu(NT.TR("NEWFIELD"), {"NUOVOCAMPO_TABELLA", Tabella}, My.Resources.Resources.add32, True)
        AddHandler m.ItemClick, AddressOf PremoBottonePOP
        If Tabella.VistaGriglia.OptionsView.ColumnAutoWidth Then
            m = FM.AggiungiVocePopMenu(NT.TR("WIDTHCOLUMNFIX"), {"COLONNE_FISSE", Tabella}, My.Resources.Resources.split_columns32, True)
            AddHandler m.ItemClick, AddressOf PremoBottonePOP
        Else
            m = FM.AggiungiVocePopMenu(NT.TR("WIDTHCOLUMNAUTO"), {"COLONNE_AUTOMATICHE", Tabella}, My.Resources.Resources.merge_columns32, True)
            AddHandler m.ItemClick, AddressOf PremoBottonePOP
        End If
        m = FM.AggiungiVocePopMenu(NT.TR("SELECTCOLUMNS"), {"SCELTACOLONNE_TABELLA", Tabella}, My.Resources.Resources.table_header32, True)
        AddHandler m.ItemClick, AddressOf PremoBottonePOP
        m = FM.AggiungiVocePopMenu(NT.TR("HEIGHTROWTABLE"), {"ALTEZZA_RIGA_TABELLA", Tabella}, My.Resources.Resources.height32, True)
        AddHandler m.ItemClick, AddressOf PremoBottonePOP
        m = FM.AggiungiVocePopMenu(NT.TR("PARAMETER"), {"PARAMETRI_TABELLA", Tabella}, My.Resources.Resources.equipment32, True)
        AddHandler m.ItemClick, AddressOf PremoBottonePOP

        m = FM.AggiungiVocePopMenu(NT.TR("DELETETABLE"), {"ELIMINA_TABELLA", Tabella}, My.Resources.Resources.cancel32, True)
        AddHandler m.ItemClick, AddressOf PremoBottonePOP

        If FM.BottoniMenuPop.Count > 0 Then
            FM.PM.AddItems(FM.BottoniMenuPop.ToArray)
            Dim point As Point = Tabella.PictureBox3.PointToScreen(New Point(0, Tabella.PictureBox3.Height + 5))
            FM.PM.ShowPopup(point)
        End If
    End Sub
    ''' <summary>
    ''' Popup for one grid column; the Tag carries the grid, the column and its field definition at
    ''' positions 1 to 3, and the popup opens at the mouse position.
    ''' </summary>
    Public Sub CreaMenuColonnaTabella(ByVal Tabella As CETabella, ByVal Colonna As DevExpress.XtraGrid.Columns.GridColumn, ByVal Campo As CDati.CCampo)
        FM.ResettaPopMenu()
        Dim m As DevExpress.XtraBars.BarItem
        m = FM.AggiungiVocePopMenu(NT.TR("PARAMETER"), {"PARAMETRI_CAMPO_COLONNA", Tabella, Colonna, Campo}, My.Resources.Resources.equipment32, True)
        AddHandler m.ItemClick, AddressOf PremoBottonePOP
        m = FM.AggiungiVocePopMenu(NT.TR("FONT"), {"FONT_CAMPO_COLONNA", Tabella, Colonna, Campo}, My.Resources.Resources.alphabet_latin32, True)
        AddHandler m.ItemClick, AddressOf PremoBottonePOP

        If FM.BottoniMenuPop.Count > 0 Then
            FM.PM.AddItems(FM.BottoniMenuPop.ToArray)
            FM.PM.ShowPopup(MousePosition)
        End If
    End Sub

    ''' <summary>
    ''' Popup for a cell, built in three groups: row commands, column commands and content
    ''' insertion, followed by the cell colour item. It opens under the cell's PictureBox3.
    ''' </summary>
    Public Sub CreaMenuCella(ByVal Cella As CECella)
        FM.ResettaPopMenu()
        ' A row inside a tab has a TABPadre; a row without one is treated as the header or footer
        ' and gets only its height item.
        If Not IsNothing(Cella.Riga.TABPadre) Then
            Dim menulibro As New List(Of DevExpress.XtraBars.BarItem)
            Dim m As DevExpress.XtraBars.BarItem = FM.AggiungiVocePopMenu(NT.TR("ADD"), {"AGGIUNGIRIGA_CELLA", Cella}, My.Resources.Resources.add32, False)
            AddHandler m.ItemClick, AddressOf PremoBottonePOP
            menulibro.Add(m)
            ' Delete is offered only while the tab holds more than one row, so a tab keeps at
            ' least one row.
            If Cella.Riga.TABPadre.Righe.Count > 1 Then
                m = FM.AggiungiVocePopMenu(NT.TR("DELETE"), {"ELIMINARIGA_CELLA", Cella}, My.Resources.Resources.cancel32, False)
                AddHandler m.ItemClick, AddressOf PremoBottonePOP
                menulibro.Add(m)
            End If
            ' The size-type item offered is the opposite of the row's current SizeType, together
            ' with the matching value item: percent or pixels.
            If Cella.Riga.TABPadre.LA.RowStyles(Cella.Riga.IndiceRiga).SizeType = SizeType.Percent Then
                m = FM.AggiungiVocePopMenu(NT.TR("USEABSOLUTHEIGHT"), {"ALTEZZAASSOLUTARIGA_CELLA", Cella}, My.Resources.Resources.distribute_rows32, False)
                AddHandler m.ItemClick, AddressOf PremoBottonePOP
                menulibro.Add(m)
                m = FM.AggiungiVocePopMenu(NT.TR("HEIGHTROWPER"), {"PERCENTUALERIGA_CELLA", Cella}, My.Resources.Resources.height32, False)
                AddHandler m.ItemClick, AddressOf PremoBottonePOP
                menulibro.Add(m)
            Else
                m = FM.AggiungiVocePopMenu(NT.TR("USEHEIGHTROWPER"), {"ALTEZZAPERCENTUALERIGA_CELLA", Cella}, My.Resources.Resources.distribute_rows32, False)
                AddHandler m.ItemClick, AddressOf PremoBottonePOP
                menulibro.Add(m)
                m = FM.AggiungiVocePopMenu(NT.TR("HEIGHTROWPIXEL"), {"ALTEZZARIGA_CELLA", Cella}, My.Resources.Resources.height32, False)
                AddHandler m.ItemClick, AddressOf PremoBottonePOP
                menulibro.Add(m)
            End If
            ' Move up and down depend on IndiceRiga. Example: in a tab of three rows, row 0 offers
            ' only down, row 2 only up, row 1 both.
            If Cella.Riga.IndiceRiga > 0 Then
                m = FM.AggiungiVocePopMenu(NT.TR("MOVEON"), {"SPOSTASU_RIGA", Cella}, My.Resources.Resources.arrow_up32, False)
                AddHandler m.ItemClick, AddressOf PremoBottonePOP
                menulibro.Add(m)
            End If
            If Cella.Riga.IndiceRiga < Cella.Riga.TABPadre.Righe.Count - 1 Then
                m = FM.AggiungiVocePopMenu(NT.TR("MOVEDOWN"), {"SPOSTAGIU_RIGA", Cella}, My.Resources.Resources.arrow_down32, False)
                AddHandler m.ItemClick, AddressOf PremoBottonePOP
                menulibro.Add(m)
            End If

            FM.AggiungiMenuPopMenu(NT.TR("ROW"), My.Resources.Resources.riga32, menulibro, True)
        Else
            If Cella.Riga.Equals(RigaTesta) Then
                ' This tag has no target, the same as the header item of the actions menu, because
                ' PremoBottonePOP works on the editor's own LA for it.
                Dim m As DevExpress.XtraBars.BarItem = FM.AggiungiVocePopMenu(NT.TR("HEIGHTHEAD"), {"ALTEZZATESTA"}, My.Resources.Resources.header32, True)
                AddHandler m.ItemClick, AddressOf PremoBottonePOP
            End If
            If Cella.Riga.Equals(RigaFondo) Then
                Dim m As DevExpress.XtraBars.BarItem = FM.AggiungiVocePopMenu(NT.TR("HEIGHTFOOTER"), {"ALTEZZAFONDO"}, My.Resources.Resources.footer32, True)
                AddHandler m.ItemClick, AddressOf PremoBottonePOP
            End If

        End If


        Dim menulibro2 As New List(Of DevExpress.XtraBars.BarItem)
        Dim m2 As DevExpress.XtraBars.BarItem = FM.AggiungiVocePopMenu(NT.TR("ADD"), {"AGGIUNGICOLONNA_CELLA", Cella}, My.Resources.Resources.add32, False)
        AddHandler m2.ItemClick, AddressOf PremoBottonePOP
        menulibro2.Add(m2)
        ' Delete is offered only when the row has more than one cell, so a row keeps at least one
        ' cell.
        If Cella.Riga.Celle.Count > 1 Then
            m2 = FM.AggiungiVocePopMenu(NT.TR("DELETE"), {"ELIMINACOLONNA_CELLA", Cella}, My.Resources.Resources.cancel32, False)
            AddHandler m2.ItemClick, AddressOf PremoBottonePOP
            menulibro2.Add(m2)
        End If
        If Cella.Riga.LA.ColumnStyles(Cella.IndiceColonna).SizeType = SizeType.Percent Then
            m2 = FM.AggiungiVocePopMenu(NT.TR("USEABSOLUTWIDTH"), {"LARGHEZZAASSOLUTACOLONNA_CELLA", Cella}, My.Resources.Resources.distribute_columns32, False)
            AddHandler m2.ItemClick, AddressOf PremoBottonePOP
            menulibro2.Add(m2)
            m2 = FM.AggiungiVocePopMenu(NT.TR("WIDTHCOLUMNPER"), {"PERCENTUALECOLONNA_CELLA", Cella}, My.Resources.Resources.width32, False)
            AddHandler m2.ItemClick, AddressOf PremoBottonePOP
            menulibro2.Add(m2)
        Else
            m2 = FM.AggiungiVocePopMenu(NT.TR("USEWIDTHCOLUMNPER"), {"LARGHEZZAPERCENTUALECOLONNA_CELLA", Cella}, My.Resources.Resources.distribute_columns32, False)
            AddHandler m2.ItemClick, AddressOf PremoBottonePOP
            menulibro2.Add(m2)
            m2 = FM.AggiungiVocePopMenu(NT.TR("WIDTHCOLUMNPIXEL"), {"LARGHEZZACOLONNA_CELLA", Cella}, My.Resources.Resources.width32, False)
            AddHandler m2.ItemClick, AddressOf PremoBottonePOP
            menulibro2.Add(m2)
        End If
        ' Left and right moves follow IndiceColonna against the row's cell count, as the row moves
        ' do.
        If Cella.IndiceColonna > 0 Then
            m2 = FM.AggiungiVocePopMenu(NT.TR("MOVETOLEFT"), {"SPOSTASINISTRA_CELLA", Cella}, My.Resources.Resources.arrow_left32, False)
            AddHandler m2.ItemClick, AddressOf PremoBottonePOP
            menulibro2.Add(m2)
        End If
        If Cella.IndiceColonna < Cella.Riga.Celle.Count - 1 Then
            m2 = FM.AggiungiVocePopMenu(NT.TR("MOVETORIGHT"), {"SPOSTADESTRA_CELLA", Cella}, My.Resources.Resources.arrow_right32, False)
            AddHandler m2.ItemClick, AddressOf PremoBottonePOP
            menulibro2.Add(m2)
        End If


        FM.AggiungiMenuPopMenu(NT.TR("COLUMN"), My.Resources.Resources.colonna32, menulibro2, True)

        Dim menulibro3 As New List(Of DevExpress.XtraBars.BarItem)

        ' Insertion items: an existing field of the table, a newly created field, a free label or
        ' a grid for another table.
        Dim m3 As DevExpress.XtraBars.BarItem = FM.AggiungiVocePopMenu(NT.TR("INSERTFIELD"), {"INSERISCICAMPO_CELLA", Cella}, My.Resources.Resources.insert_field32, False)
        AddHandler m3.ItemClick, AddressOf PremoBottonePOP
        menulibro3.Add(m3)

        m3 = FM.AggiungiVocePopMenu(NT.TR("NEWFIELD"), {"NUOVOCAMPO_CELLA", Cella}, My.Resources.Resources.add32, False)
        AddHandler m3.ItemClick, AddressOf PremoBottonePOP
        menulibro3.Add(m3)

        m3 = FM.AggiungiVocePopMenu(NT.TR("LABEL"), {"AGGIUNGIETICHETTA_CELLA", Cella}, My.Resources.Resources.redesign32, False)
        AddHandler m3.ItemClick, AddressOf PremoBottonePOP
        menulibro3.Add(m3)

        m3 = FM.AggiungiVocePopMenu(NT.TR("TABLE"), {"INSERISCITABELLA_CELLA", Cella}, My.Resources.Resources.table32, False)
        AddHandler m3.ItemClick, AddressOf PremoBottonePOP
        menulibro3.Add(m3)


        FM.AggiungiMenuPopMenu(NT.TR("FIELD"), My.Resources.Resources.quick_parts32, menulibro3, True)
        m3 = FM.AggiungiVocePopMenu(NT.TR("BACKCOLORCOLOR"), {"SFONDO_CELLA", Cella}, My.Resources.Resources.page_color32, True)
        AddHandler m3.ItemClick, AddressOf PremoBottonePOP


        If FM.BottoniMenuPop.Count > 0 Then
            FM.PM.AddItems(FM.BottoniMenuPop.ToArray)
            Dim point As Point = Cella.PictureBox3.PointToScreen(New Point(0, Cella.PictureBox3.Height + 5))
            FM.PM.ShowPopup(point)
        End If
    End Sub

    ''' <summary>
    ''' Actions button: scheme-wide items whose Tag holds only the action string, plus a Tab submenu
    ''' and, for a scheme already stored, the delete item nested under a confirmation submenu.
    ''' </summary>
    Private Sub SimpleButton1_Click(sender As Object, e As EventArgs) Handles SimpleButton1.Click
        FM.ResettaPopMenu()
        Dim m As DevExpress.XtraBars.BarItem

        m = FM.AggiungiVocePopMenu(NT.TR("SCHEMANAME"), {"NOMESCHEMA"}, My.Resources.Resources.comment32, True)
        AddHandler m.ItemClick, AddressOf PremoBottonePOP

        m = FM.AggiungiVocePopMenu(NT.TR("PERMITS"), {"PERMESSI"}, My.Resources.Resources.security_levels32, True)
        AddHandler m.ItemClick, AddressOf PremoBottonePOP

        m = FM.AggiungiVocePopMenu(NT.TR("TABLEPARAMETER"), {"PARAMETRI"}, My.Resources.Resources.equipment32, True)
        AddHandler m.ItemClick, AddressOf PremoBottonePOP

        m = FM.AggiungiVocePopMenu(NT.TR("HEIGHTHEAD"), {"ALTEZZATESTA"}, My.Resources.Resources.header32, True)
        AddHandler m.ItemClick, AddressOf PremoBottonePOP

        m = FM.AggiungiVocePopMenu(NT.TR("HEIGHTFOOTER"), {"ALTEZZAFONDO"}, My.Resources.Resources.footer32, True)
        AddHandler m.ItemClick, AddressOf PremoBottonePOP

        Dim menulibro As New List(Of DevExpress.XtraBars.BarItem)

        ' The tab-header item toggles the current ShowTabHeader; only an explicit False offers the
        ' show item.
        If ContenitoreTAB.ShowTabHeader = DevExpress.Utils.DefaultBoolean.False Then
            m = FM.AggiungiVocePopMenu(NT.TR("VIEWHEADTAB"), {"VISUALIZZASELETTORE"}, My.Resources.Resources.selettoretab32, False)
            AddHandler m.ItemClick, AddressOf PremoBottonePOP
            menulibro.Add(m)
        Else
            m = FM.AggiungiVocePopMenu(NT.TR("HIDEHEADTAB"), {"NASCONDISELETTORE"}, My.Resources.Resources.selettoretab32, False)
            AddHandler m.ItemClick, AddressOf PremoBottonePOP
            menulibro.Add(m)
        End If

        m = FM.AggiungiVocePopMenu(NT.TR("RENAME"), {"RINOMINATAB"}, My.Resources.Resources.edit32, False)
        AddHandler m.ItemClick, AddressOf PremoBottonePOP
        menulibro.Add(m)
        Dim tabcambia As CETab = Nothing
        For Each btb As CETab In ElencoTAB
            If btb.Tab.Equals(ContenitoreTAB.SelectedTabPage) Then
                tabcambia = btb
                Exit For
            End If
        Next

        m = FM.AggiungiVocePopMenu(NT.TR("ADD"), {"AGGIUNGITAB"}, My.Resources.Resources.add32, False)
        AddHandler m.ItemClick, AddressOf PremoBottonePOP
        menulibro.Add(m)

        m = FM.AggiungiVocePopMenu(NT.TR("DELETE"), {"ELIMINATAB"}, My.Resources.Resources.cancel32, False)
        AddHandler m.ItemClick, AddressOf PremoBottonePOP
        menulibro.Add(m)
        ' Reordering is offered only with more than one tab, since the first tab does not move.
        If ElencoTAB.Count > 1 Then
            m = FM.AggiungiVocePopMenu(NT.TR("REORDERTAB"), {"RIORDINATAB", Nothing}, My.Resources.Resources.windows32, True)
            AddHandler m.ItemClick, AddressOf PremoBottonePOP
            menulibro.Add(m)
        End If
        FM.AggiungiMenuPopMenu("Tab", My.Resources.Resources.curriculum32, menulibro, True)

        m = FM.AggiungiVocePopMenu(NT.TR("DUPLICASCHEME"), {"DUPLICASCHEMA", Nothing}, My.Resources.Resources.copy232, True)
        AddHandler m.ItemClick, AddressOf PremoBottonePOP
        menulibro.Add(m)

        ' An empty key means the scheme was never saved, so there is no stored row to delete.
        If _GGUIDSchema <> "" Then
            Dim menulibro7 As New List(Of DevExpress.XtraBars.BarItem)
            Dim m7 As DevExpress.XtraBars.BarItem = FM.AggiungiVocePopMenu(NT.TR("ICONFIRM"), {"ELIMINASCHEMA"}, My.Resources.Resources.checkmark32, False)
            AddHandler m7.ItemClick, AddressOf PremoBottonePOP
            menulibro7.Add(m7)
            FM.AggiungiMenuPopMenu(NT.TR("DELETESCHEMA"), My.Resources.Resources.trash_can32, menulibro7, True)
        End If

        If FM.BottoniMenuPop.Count > 0 Then
            FM.PM.AddItems(FM.BottoniMenuPop.ToArray)
            ' The popup opens 5 pixels below the actions button.
            Dim point As Point = SimpleButton1.PointToScreen(New Point(0, SimpleButton1.Height + 5))
            FM.PM.ShowPopup(point)
        End If
    End Sub

    ''' <summary>
    ''' Handles every popup item: Tag(0) names the action and later Tag elements carry its targets.
    ''' Most branches end with Exit Sub; the tests come one after another, and since each tag string
    ''' is distinct only one branch matches. The comparisons of the Object tag with strings rely on
    ''' late binding. Nearly every editing branch sets _MODATT so that MODATT reports unsaved
    ''' changes.
    ''' </summary>
    Public Sub PremoBottonePOP(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs)
        Dim tipo As Object = e.Item.Tag(0)
        Dim Selez As FMessaggio.TipoMessaggio
        If tipo = "DUPLICASCHEMA" Then
            ' Pending changes are offered for saving first, with the same Yes, No and Cancel
            ' handling as the close button.
            If MODATT Then
                Selez = NT.CBOX(NT.TR("SAVESCHEMA"), FMessaggio.TipoPulsanti.SINOAnnulla,
                                            FMessaggio.TipoIcona.Domanda, "OK")
                If Selez = FMessaggio.TipoMessaggio.Annulla Then Exit Sub
                If Selez = FMessaggio.TipoMessaggio.Si Then
                    If Not Salva(Errore) Then
                        FM.VisualizzaErrore(Errore.MessaggioErrore)
                        Exit Sub
                    End If
                End If
            End If
            ' The table choice uses a single-selection dialog over a one-column list; closing with
            ' the X stops the action.
            Dim sceltatab As New FSceltaSuTabella
            sceltatab.Text = NT.TR("SELECTTABLE")
            Dim tbtb As New DataTable
            Dim clmty As New DataColumn
            clmty.ColumnName = "tablename"
            clmty.DataType = System.Type.GetType("System.String")
            tbtb.Columns.Add(clmty)
            If IsNothing(DB.AggiungiColonnaGriglia(NT.Sistema, sceltatab.CTabella1.VistaGriglia, sceltatab.CTabella1, New CDati.CCampo("tablename", NT.TR("TABLENAME"), CDati.TipoCampo.Testo), False, Errore, False)) Then
                FM.VisualizzaErrore(Errore.MessaggioErrore)
                Exit Sub
            End If
            Dim tabelledb As Dictionary(Of String, Double) = NT.Sistema.ElencoTabelle
            Dim listatabelle As New List(Of String)(tabelledb.Keys)
            For Each tt As String In listatabelle
                Dim row As DataRow = tbtb.NewRow()
                If Not NT.SuperU Then
                    If LCase(Mid(tt, 1, 3)) <> "so_" And LCase(Mid(tt, 1, 3)) <> "lo_" Then
                        row("tablename") = tt
                    End If
                Else
                    row("tablename") = tt
                End If
                tbtb.Rows.Add(row)
            Next
            sceltatab.SelezioneSingola = True
            sceltatab.CTabella1.TabellaDati = tbtb
            sceltatab.ShowDialog()
            If sceltatab.ChiusoConX Then
                Exit Sub
            End If
            NT.Sistema.Tabella("SELECT * FROM so_fields WHERE tablename='" & NT.CONVAP(sceltatab.RigaSelezionata("tablename").ToString) & "' ORDER by ind")
            If IsNothing(EstraiSchema(Errore)) Then
                FM.VisualizzaErrore(Errore.MessaggioErrore)
            End If

        End If
        ' Reorders every tab after the first: the others are listed in a grid whose hidden oggetto
        ' column carries each CETab object, then, after the dialog, their pages are removed and
        ' re-added in the order of tbtb.Rows. Example: MAIN, A, B, C rearranged to C, A, B gives
        ' MAIN, C, A, B. Rows in Deleted state are not re-added, so their tab leaves both
        ' ContenitoreTAB and ElencoTAB.
        If tipo = "RIORDINATAB" Then
            Dim sceltatab As New FSceltaSuTabella
            sceltatab.CTabella1.VisualizzaBottoni = True
            sceltatab.CTabella1.VisualizzaBottoniSettaggi = False
            sceltatab.CTabella1.VisualizzaBottone(CTabella.TipoBottone.Aggiungi) = False
            sceltatab.CTabella1.VisualizzaBottone(CTabella.TipoBottone.Elimina) = False
            sceltatab.CTabella1.VistaGriglia.OptionsView.ShowAutoFilterRow = False
            sceltatab.Text = NT.TR("TABORDER")
            Dim tbtb As New DataTable
            Dim clmty As New DataColumn
            clmty.ColumnName = "nometab"
            clmty.DataType = System.Type.GetType("System.String")
            tbtb.Columns.Add(clmty)
            clmty = New DataColumn
            clmty.ColumnName = "oggetto"
            clmty.DataType = System.Type.GetType("System.Object")
            tbtb.Columns.Add(clmty)


            If IsNothing(DB.AggiungiColonnaGriglia(NT.Sistema, sceltatab.CTabella1.VistaGriglia, sceltatab.CTabella1, New CDati.CCampo("nometab", NT.TR("TAB"), CDati.TipoCampo.Testo), False, Errore, False)) Then
                FM.VisualizzaErrore(Errore.MessaggioErrore)
                Exit Sub
            End If

            sceltatab.CTabella1.TabellaDati = tbtb
            ' BeginDataUpdate and EndDataUpdate bracket the row additions so the grid refreshes
            ' once, at the end.
            sceltatab.CTabella1.VistaGriglia.BeginDataUpdate()
            Dim rigaInd As Integer = 0
            Dim Primo As Boolean = True
            For Each tt As CETab In ElencoTAB
                ' The first tab is left out of the list on purpose, and it stays at index 0 when
                ' ElencoTAB is rebuilt.
                If Primo Then

                    Primo = False
                Else
                    Dim row As DataRow = tbtb.NewRow()
                    row("gguid") = Guid.NewGuid.ToString
                    row("ind") = rigaInd
                    rigaInd += 1
                    row("nometab") = tt.Tab.Text
                    row("oggetto") = tt
                    row("CC") = 0
                    tbtb.Rows.Add(row)
                End If

            Next
            sceltatab.CTabella1.VistaGriglia.EndDataUpdate()
            sceltatab.ShowDialog()
            If sceltatab.ChiusoConX Then
                Exit Sub
            End If
            Primo = True
            For Each tt As CETab In ElencoTAB
                If Primo Then
                    Primo = False
                Else
                    ContenitoreTAB.TabPages.Remove(tt.Tab)
                End If
            Next
            Dim telltino As CETab = ElencoTAB(0)
            ' ElencoTAB is rebuilt with the kept first tab followed by the listed tabs, so list
            ' order and page order match again.
            ElencoTAB.Clear()
            ElencoTAB.Add(telltino)
            For Each rtsst As DataRow In tbtb.Rows
                If rtsst.RowState <> DataRowState.Deleted Then
                    Dim ctabcct As CETab = rtsst("oggetto")
                    ContenitoreTAB.TabPages.Add(ctabcct.Tab)
                    ElencoTAB.Add(ctabcct)
                End If
            Next
        End If
        ' Deletes the stored scheme row through DB.EliminaDefinitivamenteLight using _GGUIDSchema,
        ' then closes the editor; a failed delete leaves the editor open.
        If tipo = "ELIMINASCHEMA" Then
            If Not DB.EliminaDefinitivamenteLight(NT.Sistema, "so_schemes", _GGUIDSchema, Errore) Then
                FM.VisualizzaErrore(Errore.MessaggioErrore)
                Exit Sub
            End If
            If Not ChiudiDettaglio(Errore) Then
                FM.VisualizzaErrore(Errore.MessaggioErrore)
                Exit Sub
            End If
        End If
        ' Swaps a cell with its left neighbour in both the row panel and Celle; both cells leave
        ' the list before the lower index is inserted first. Example: in c0, X, S with X at 2, X
        ' becomes 1 and S 2, giving c0, X, S in the new order. ColumnStyles are not moved, so
        ' widths and size types stay with the column position.
        If tipo = "SPOSTASINISTRA_CELLA" Then
            Dim Cella As CECella = e.Item.Tag(1)
            Dim SOSTITUTA As CECella = Cella.Riga.Celle(Cella.IndiceColonna - 1)
            Cella.Riga.LA.Controls.Remove(Cella)
            SOSTITUTA.Riga.LA.Controls.Remove(SOSTITUTA)
            Cella.Riga.Celle.Remove(Cella)
            Cella.Riga.Celle.Remove(SOSTITUTA)
            Cella.IndiceColonna -= 1
            SOSTITUTA.IndiceColonna += 1
            Cella.Riga.LA.Controls.Add(Cella, Cella.IndiceColonna, 0)
            Cella.Riga.LA.Controls.Add(SOSTITUTA, SOSTITUTA.IndiceColonna, 0)
            Cella.Riga.Celle.Insert(Cella.IndiceColonna, Cella)
            Cella.Riga.Celle.Insert(SOSTITUTA.IndiceColonna, SOSTITUTA)
            _MODATT = True
            Exit Sub
        End If
        ' Mirror of the left move: S takes the lower index and is inserted first. Example: c0, X,
        ' S with X at 1 gives c0, S, X, X now at 2.
        If tipo = "SPOSTADESTRA_CELLA" Then
            Dim Cella As CECella = e.Item.Tag(1)
            Dim SOSTITUTA As CECella = Cella.Riga.Celle(Cella.IndiceColonna + 1)
            Cella.Riga.LA.Controls.Remove(Cella)
            SOSTITUTA.Riga.LA.Controls.Remove(SOSTITUTA)
            Cella.Riga.Celle.Remove(Cella)
            Cella.Riga.Celle.Remove(SOSTITUTA)
            Cella.IndiceColonna += 1
            SOSTITUTA.IndiceColonna -= 1
            Cella.Riga.LA.Controls.Add(Cella, Cella.IndiceColonna, 0)
            Cella.Riga.LA.Controls.Add(SOSTITUTA, SOSTITUTA.IndiceColonna, 0)
            Cella.Riga.Celle.Insert(SOSTITUTA.IndiceColonna, SOSTITUTA)
            Cella.Riga.Celle.Insert(Cella.IndiceColonna, Cella)
            _MODATT = True
            Exit Sub
        End If
        ' Swaps a row with the one below; both rows are taken from column 0 of the tab panel at
        ' their indices. RowStyles are not moved, so each height stays with its position. The
        ' lower index, SOSTITUTA, is inserted first so both Insert calls stay in range.
        If tipo = "SPOSTAGIU_RIGA" Then
            Dim Cella As CECella = e.Item.Tag(1)
            Dim OK As CERiga = Cella.TabPadre.LA.GetControlFromPosition(0, Cella.Riga.IndiceRiga)
            Dim SOSTITUTA As CERiga = Cella.TabPadre.LA.GetControlFromPosition(0, Cella.Riga.IndiceRiga + 1)
            Cella.TabPadre.LA.Controls.Remove(OK)
            Cella.TabPadre.LA.Controls.Remove(SOSTITUTA)
            Cella.TabPadre.Righe.Remove(OK)
            Cella.TabPadre.Righe.Remove(SOSTITUTA)
            OK.IndiceRiga += 1
            SOSTITUTA.IndiceRiga -= 1
            Cella.TabPadre.LA.Controls.Add(OK, 0, OK.IndiceRiga)
            Cella.TabPadre.LA.Controls.Add(SOSTITUTA, 0, SOSTITUTA.IndiceRiga)
            Cella.TabPadre.Righe.Insert(SOSTITUTA.IndiceRiga, SOSTITUTA)
            Cella.TabPadre.Righe.Insert(OK.IndiceRiga, OK)
            _MODATT = True
            Exit Sub
        End If
        ' Same swap with the row above; here the moved row gets the lower index and is inserted
        ' first.
        If tipo = "SPOSTASU_RIGA" Then
            Dim Cella As CECella = e.Item.Tag(1)
            Dim OK As CERiga = Cella.TabPadre.LA.GetControlFromPosition(0, Cella.Riga.IndiceRiga)
            Dim SOSTITUTA As CERiga = Cella.TabPadre.LA.GetControlFromPosition(0, Cella.Riga.IndiceRiga - 1)
            Cella.TabPadre.LA.Controls.Remove(OK)
            Cella.TabPadre.LA.Controls.Remove(SOSTITUTA)
            Cella.TabPadre.Righe.Remove(OK)
            Cella.TabPadre.Righe.Remove(SOSTITUTA)
            OK.IndiceRiga -= 1
            SOSTITUTA.IndiceRiga += 1
            Cella.TabPadre.LA.Controls.Add(OK, 0, OK.IndiceRiga)
            Cella.TabPadre.LA.Controls.Add(SOSTITUTA, 0, SOSTITUTA.IndiceRiga)
            Cella.TabPadre.Righe.Insert(OK.IndiceRiga, OK)
            Cella.TabPadre.Righe.Insert(SOSTITUTA.IndiceRiga, SOSTITUTA)
            _MODATT = True
            Exit Sub
        End If
        ' Sets a column's pixel width: a blank answer cancels, non-numeric or negative input is
        ' rejected, zero is accepted. Val reads the number and converting to Integer rounds, so
        ' "12.5" gives 12 and "12.7" gives 13.
        If tipo = "LARGHEZZACOLONNA_CELLA" Then
            Dim Cella As CECella = e.Item.Tag(1)
            Dim stringa As String = NT.CINPUT(NT.TR("INSERWIDTHPIXELCOL"), Cella.Riga.LA.ColumnStyles(Cella.IndiceColonna).Width, False)
            If stringa = "" Then Exit Sub
            If Not IsNumeric(stringa) Then
                FM.VisualizzaErrore(NT.TR("INSERTNUMERICVALUE"))
                Exit Sub
            End If
            Dim lunghezza As Integer = Val(stringa)
            If lunghezza < 0 Then
                FM.VisualizzaErrore(NT.TR("INSERTPOSITIVEVALUE"))
                Exit Sub
            End If
            Cella.Riga.LA.ColumnStyles(Cella.IndiceColonna).Width = lunghezza
            _MODATT = True
            Exit Sub
        End If
        ' Only the size type changes and the stored Width is kept, now read as a percentage
        ' weight. Example: a 120 pixel column becomes a 120 weight shared with the other percent
        ' columns.
        If tipo = "LARGHEZZAPERCENTUALECOLONNA_CELLA" Then
            Dim Cella As CECella = e.Item.Tag(1)
            Cella.Riga.LA.ColumnStyles(Cella.IndiceColonna).SizeType = SizeType.Percent
            _MODATT = True
            Exit Sub
        End If
        ' Percentages must lie in 1 to 100; the value is the column's weight among the row's
        ' percent columns.
        If tipo = "PERCENTUALECOLONNA_CELLA" Then
            Dim Cella As CECella = e.Item.Tag(1)
            Dim stringa As String = NT.CINPUT(NT.TR("INSERWIDTHPERCOL"), Cella.Riga.LA.ColumnStyles(Cella.IndiceColonna).Width, False)
            If stringa = "" Then Exit Sub
            If Not IsNumeric(stringa) Then
                FM.VisualizzaErrore(NT.TR("INSERTNUMERICVALUE"))
                Exit Sub
            End If
            Dim percentuale As Integer = Val(stringa)
            If percentuale <= 0 Or percentuale > 100 Then
                FM.VisualizzaErrore(NT.TR("INSERTVALUE1TO100"))
                Exit Sub
            End If
            Cella.Riga.LA.ColumnStyles(Cella.IndiceColonna).Width = percentuale
            _MODATT = True
            Exit Sub
        End If
        ' The current Width is kept and is read as pixels from now on.
        If tipo = "LARGHEZZAASSOLUTACOLONNA_CELLA" Then
            Dim Cella As CECella = e.Item.Tag(1)
            Cella.Riga.LA.ColumnStyles(Cella.IndiceColonna).SizeType = SizeType.Absolute
            _MODATT = True
            Exit Sub
        End If


        ' -1 marks automatic height; RicostruisciRiga applies only positive HE to fields, so the
        ' default height survives a save and reload.
        If tipo = "ALTEZZA_AUTOMATICA" Then
            Dim Campo As IECampo = e.Item.Tag(1)
            Campo.AltezzaControllo = -1
            Campo.Cella.Allinea()
            _MODATT = True
            Exit Sub
        End If
        ' EtichettaCentrata is saved as "EC" and read back by RicostruisciRiga for fields only.
        If tipo = "ETICHETTA_CENTRATA" Then
            Dim Campo As CECampo = e.Item.Tag(1)
            Campo.EtichettaCentrata = True
            Campo.Cella.Allinea()
            _MODATT = True
            Exit Sub
        End If

        If tipo = "ETICHETTA_ALTO" Then
            Dim Campo As CECampo = e.Item.Tag(1)
            Campo.EtichettaCentrata = False
            Campo.Cella.Allinea()
            _MODATT = True
            Exit Sub
        End If

        ' Opens the field dialog on the column's definition; on a correct close the column caption
        ' and the CCT and CCS cell colours from the field's Stile are applied, and the definition
        ' is queued in CampiModificati for Salva.
        If tipo = "PARAMETRI_CAMPO_COLONNA" Then
            Dim Tabella As CETabella = e.Item.Tag(1)
            Dim Colonna As DevExpress.XtraGrid.Columns.GridColumn = e.Item.Tag(2)
            Dim Campo As CDati.CCampo = e.Item.Tag(3)

            Dim nuovocampo As New FCampo
            nuovocampo.Text = Campo.NomeTabella & "." & Campo.NomeCampo
            nuovocampo.Campo = Campo
            nuovocampo.ShowDialog()
            If Not nuovocampo.CampoCorretto Then Exit Sub
            Colonna.Caption = Campo.EtichettaCampo
            If Campo.Stile.ContainsKey("CCT") Then : Colonna.AppearanceCell.ForeColor = NT.COLORE(Campo.Stile("CCT")) : End If
            If Campo.Stile.ContainsKey("CCS") Then : Colonna.AppearanceCell.BackColor = NT.COLORE(Campo.Stile("CCS")) : End If
            If Not CampiModificati.ContainsKey(Campo.NomeCampo) Then CampiModificati.Add(Campo.NomeCampo, Campo)
            _MODATT = True
            Exit Sub
        End If


        ' Applies a font picked in a standard FontDialog to the cells of one grid column, unless
        ' the dialog is cancelled.
        If tipo = "FONT_CAMPO_COLONNA" Then
            Dim Tabella As CETabella = e.Item.Tag(1)
            Dim Colonna As DevExpress.XtraGrid.Columns.GridColumn = e.Item.Tag(2)
            Dim Campo As CDati.CCampo = e.Item.Tag(3)
            Dim fontdlg As New Windows.Forms.FontDialog
            fontdlg.ShowColor = False
            fontdlg.Font = Colonna.AppearanceCell.Font
            Dim b As DialogResult = fontdlg.ShowDialog()
            If b <> Windows.Forms.DialogResult.Cancel Then
                Colonna.AppearanceCell.Font = fontdlg.Font
            End If
            _MODATT = True
            Exit Sub
        End If


        ' With ColumnAutoWidth False the grid keeps each column's own width instead of fitting all
        ' columns to the view.
        If tipo = "COLONNE_FISSE" Then
            Dim Tabella As CETabella = e.Item.Tag(1)
            Tabella.VistaGriglia.OptionsView.ColumnAutoWidth = False
            _MODATT = True
            Exit Sub
        End If
        If tipo = "COLONNE_AUTOMATICHE" Then
            Dim Tabella As CETabella = e.Item.Tag(1)
            Tabella.VistaGriglia.OptionsView.ColumnAutoWidth = True
            _MODATT = True
            Exit Sub

        End If


        ' Opens the grid's column customization window, where columns can be shown or hidden.
        If tipo = "SCELTACOLONNE_TABELLA" Then
            Dim Tabella As CETabella = e.Item.Tag(1)
            Tabella.VistaGriglia.ColumnsCustomization()
            _MODATT = True
            Exit Sub
        End If
        ' Sets the grid row height; the numeric check runs before the string is converted
        ' implicitly to the RowHeight number.
        If tipo = "ALTEZZA_RIGA_TABELLA" Then
            Dim Tabella As CETabella = e.Item.Tag(1)
            Dim stringa As String = NT.CINPUT(NT.TR("INSERTHEIGHTROW"), Tabella.VistaGriglia.RowHeight, False)
            If stringa = "" Then Exit Sub
            If Not IsNumeric(stringa) Then
                FM.VisualizzaErrore(NT.TR("INSERTNUMERICVALUE"))
                Exit Sub
            End If
            Tabella.VistaGriglia.RowHeight = stringa
            _MODATT = True
            Exit Sub
        End If
        ' Removes a grid from its cell, both from the cell's TableLayoutPanel2 and from its
        ' Controlli list, realigns the cell and drops the table name so it can be inserted again,
        ' then disposes the grid.
        If tipo = "ELIMINA_TABELLA" Then
            Dim Tabella As CETabella = e.Item.Tag(1)
            Tabella.Cella.TableLayoutPanel2.Controls.Remove(Tabella)
            Tabella.Cella.Controlli.Remove(Tabella)
            Tabella.Cella.Allinea()
            ElencoTabelle.Remove(Tabella.NomeTabella)
            Tabella.Dispose()
            Tabella = Nothing
            _MODATT = True
            Exit Sub
        End If


        ' Creates a new field in the grid's table. The clean_fields packet goes to
        ' NT.SalvaPacchettoRewind before DB.SalvaCampo. Example: table orders and field note give
        ' {"clean_fields": {"orders": ["note"]}} and the sync key "*orders|note". The grid then
        ' gets a text column for the field.
        If tipo = "NUOVOCAMPO_TABELLA" Then
            Dim Tabella As CETabella = e.Item.Tag(1)
            Dim nuovocampo As New FCampo
            nuovocampo.NomeTabella = Tabella.NomeTabella
            nuovocampo.row.Properties.ReadOnly = True
            nuovocampo.Text = NT.TR("NEWFIELD")
            nuovocampo.ShowDialog()
            If Not nuovocampo.CampoCorretto Then Exit Sub
            Dim execute_immediate = New Dictionary(Of String, Object)

            execute_immediate.Add("clean_fields", New Dictionary(Of String, List(Of String)))
            execute_immediate.Item("clean_fields").add(nuovocampo.Campo.NomeTabella, New List(Of String))
            execute_immediate.Item("clean_fields").Item(nuovocampo.Campo.NomeTabella).add(nuovocampo.Campo.NomeCampo)

            NT.SalvaPacchettoRewind(NT.Sistema, execute_immediate, NT.TR("CREATEFIELD2") & " (" & nuovocampo.Campo.NomeTabella & "-" & nuovocampo.Campo.NomeCampo & ")", Errore)

            If Not DB.SalvaCampo(nuovocampo.Campo, NT.Sistema, Errore, False, False, False) Then
                FM.VisualizzaErrore(Errore.MessaggioErrore)
            End If
            DB.SalvainSyncBOX(NT.Sistema, "so_fields", "*" & nuovocampo.Campo.NomeTabella & "|" & nuovocampo.Campo.NomeCampo, 0)
            ' BeginUpdate and EndUpdate keep the grid from redrawing while the column is added to
            ' both its data and its view.
            Tabella.VistaGriglia.BeginUpdate()
            Dim xTb As DataTable = Tabella.Griglia.DataSource
            Dim colonnaNuova As New DataColumn
            colonnaNuova.ColumnName = nuovocampo.Campo.NomeCampo
            colonnaNuova.DataType = System.Type.GetType("System.String")
            xTb.Columns.Add(colonnaNuova)
            ' Each row not in Deleted state shows the field name in brackets, such as "[note]", as
            ' a placeholder value.
            For Each r As DataRow In xTb.Rows
                If r.RowState <> DataRowState.Deleted Then
                    r(nuovocampo.Campo.NomeCampo) = "[" & nuovocampo.Campo.NomeCampo & "]"
                End If
            Next
            DB.AggiungiColonnaGriglia(NT.Sistema, Tabella.VistaGriglia, Nothing, nuovocampo.Campo, True, Errore, False)
            Tabella.VistaGriglia.EndUpdate()
            _MODATT = True
            Exit Sub
        End If

        ' Loads the so_tables row of the grid's table and keeps it on the grid's RigaTabella,
        ' which EstraiRiga later saves. Five text columns are added and filled from the
        ' displayable, eliminable, editable, syncyes and syncsel values through
        ' DB.GeneraStringaCategorieUtenti, and then the FTabella dialog edits the row.
        If tipo = "PARAMETRI_TABELLA" Then
            Dim Tabella As CETabella = e.Item.Tag(1)

            Dim tbtabella As DataTable = NT.Sistema.Tabella("SELECT * From so_tables WHERE tablename='" & NT.CONVAP(Tabella.NomeTabella) & "' AND eli=0")
            DB.CreaColonneBase(tbtabella)
            ' Checked only after DB.CreaColonneBase; with no matching row the grid's RigaTabella
            ' is left as it was.
            If tbtabella.Rows.Count = 0 Then
                FM.VisualizzaErrore(NT.TR("IMPOSSIBLEINFOTABLE") & " " & Tabella.NomeTabella)
                Exit Sub
            End If
            ' The row still belongs to tbtabella, so the columns added after this assignment are
            ' visible through it.
            Tabella.RigaTabella = tbtabella.Rows(0)
            Dim clmty As New DataColumn
            clmty.ColumnName = "tvisualizzabile"
            clmty.DataType = System.Type.GetType("System.String")
            tbtabella.Columns.Add(clmty)

            clmty = New DataColumn
            clmty.ColumnName = "teliminabile"
            clmty.DataType = System.Type.GetType("System.String")
            tbtabella.Columns.Add(clmty)

            clmty = New DataColumn
            clmty.ColumnName = "teditabile"
            clmty.DataType = System.Type.GetType("System.String")
            tbtabella.Columns.Add(clmty)


            clmty = New DataColumn
            clmty.ColumnName = "tscaricabile_si"
            clmty.DataType = System.Type.GetType("System.String")
            tbtabella.Columns.Add(clmty)

            clmty = New DataColumn
            clmty.ColumnName = "tscaricabile_sel"
            clmty.DataType = System.Type.GetType("System.String")
            tbtabella.Columns.Add(clmty)



            For Each rig As DataRow In tbtabella.Rows
                If rig.RowState <> DataRowState.Deleted Then
                    rig("tvisualizzabile") = DB.GeneraStringaCategorieUtenti(NT.Sistema, rig("displayable"))
                    rig("teliminabile") = DB.GeneraStringaCategorieUtenti(NT.Sistema, rig("eliminable"))
                    rig("teditabile") = DB.GeneraStringaCategorieUtenti(NT.Sistema, rig("editable"))
                    rig("tscaricabile_si") = DB.GeneraStringaCategorieUtenti(NT.Sistema, rig("syncyes"))
                    rig("tscaricabile_sel") = DB.GeneraStringaCategorieUtenti(NT.Sistema, rig("syncsel"))
                End If
            Next
            Dim nuovatabella As New FTabella
            nuovatabella.RigaTabella = Tabella.RigaTabella
            nuovatabella.ShowDialog()
            _MODATT = True
            Exit Sub
        End If



        ' Deletes the selected tab after confirmation, but never the last remaining one. Every
        ' field and grid inside it is unregistered from ElencoCampi and ElencoTabelle first, so
        ' they can be placed again elsewhere, then the row and cell lists are emptied and the page
        ' and CETab are removed.
        If tipo = "ELIMINATAB" Then
            If ElencoTAB.Count = 1 Then
                FM.VisualizzaErrore(NT.TR("IMPOSSIBLEREMOVELASTTAB"))
                Exit Sub
            End If
            Selez = NT.CBOX(NT.TR("DELETETAB?"), FMessaggio.TipoPulsanti.SINO, FMessaggio.TipoIcona.Domanda, "OK")

            If Selez = FMessaggio.TipoMessaggio.No Then
                Exit Sub
            End If
            ' The CETab is found by comparing each tab's page with the selected page; if none
            ' matches, nothing is removed.
            Dim tabmaintcct As CETab = Nothing
            For Each btb As CETab In ElencoTAB
                If btb.Tab.Equals(ContenitoreTAB.SelectedTabPage) Then
                    tabmaintcct = btb
                    Exit For
                End If
            Next
            If Not IsNothing(tabmaintcct) Then

                For Each rt As CERiga In tabmaintcct.Righe
                    For Each ct As CECella In rt.Celle
                        For Each cmbh As IECampo In ct.Controlli

                            If TypeOf (cmbh) Is CECampo Then
                                ElencoCampi.Remove(cmbh.Campo.NomeCampo)

                            End If
                            If TypeOf (cmbh) Is CETabella Then : ElencoTabelle.Remove(DirectCast(cmbh, CETabella).NomeTabella) : End If
                        Next
                    Next
                    rt.Celle.Clear()
                Next

                tabmaintcct.Righe.Clear()
                ContenitoreTAB.TabPages.Remove(tabmaintcct.Tab)
                ElencoTAB.Remove(tabmaintcct)
            End If
            _MODATT = True
            Exit Sub
        End If
        ' Renames the selected tab; a blank or unchanged answer cancels, and the name must differ
        ' from every other page's name ignoring case. Example: with a tab "Main", entering "MAIN"
        ' for another tab is rejected.
        If tipo = "RINOMINATAB" Then
            Dim nometab As String = NT.CINPUT(NT.TR("INSERTNEWNAMETAB"), ContenitoreTAB.SelectedTabPage.Text, False)
            If nometab = "" Or nometab = ContenitoreTAB.SelectedTabPage.Text Then Exit Sub
            For Each tab As DevExpress.XtraTab.XtraTabPage In ContenitoreTAB.TabPages
                If Not tab.Equals(ContenitoreTAB.SelectedTabPage) And UCase(tab.Text) = UCase(nometab) Then
                    FM.VisualizzaErrore(NT.TR("NAMETABEXIST"))
                    Exit Sub
                End If
            Next
            ContenitoreTAB.SelectedTabPage.Text = nometab
            _MODATT = True
            Exit Sub

        End If

        ' Shows the tab header with the skin look and default borders; the 15 pixel top and bottom
        ' margins are used only when the header or footer row has a height above 0.
        If tipo = "VISUALIZZASELETTORE" Then
            ContenitoreTAB.ShowTabHeader = DevExpress.Utils.DefaultBoolean.True
            If LA.RowStyles(1).Height > 0 Then
                ContenitoreTAB.Margin = New Padding(ContenitoreTAB.Margin.Left, 15, ContenitoreTAB.Margin.Right, ContenitoreTAB.Margin.Bottom)
            Else
                ContenitoreTAB.Margin = New Padding(ContenitoreTAB.Margin.Left, 0, ContenitoreTAB.Margin.Right, ContenitoreTAB.Margin.Bottom)
            End If
            If LA.RowStyles(3).Height > 0 Then
                ContenitoreTAB.Margin = New Padding(ContenitoreTAB.Margin.Left, ContenitoreTAB.Margin.Top, ContenitoreTAB.Margin.Right, 15)
            Else
                ContenitoreTAB.Margin = New Padding(ContenitoreTAB.Margin.Left, ContenitoreTAB.Margin.Top, ContenitoreTAB.Margin.Right, 0)
            End If

            ContenitoreTAB.LookAndFeel.Style = DevExpress.LookAndFeel.LookAndFeelStyle.Skin
            ContenitoreTAB.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.Default
            ContenitoreTAB.BorderStylePage = DevExpress.XtraEditors.Controls.BorderStyles.Default
            _MODATT = True
            Exit Sub
        End If
        ' Hides the tab header: both margins go to 0 and the container becomes flat with no
        ' borders; EstraiSchema then stores TTAB as False.
        If tipo = "NASCONDISELETTORE" Then
            ContenitoreTAB.ShowTabHeader = DevExpress.Utils.DefaultBoolean.False
            ContenitoreTAB.Margin = New Padding(ContenitoreTAB.Margin.Left, 0, ContenitoreTAB.Margin.Right, 0)
            ContenitoreTAB.LookAndFeel.Style = DevExpress.LookAndFeel.LookAndFeelStyle.Flat
            ContenitoreTAB.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
            ContenitoreTAB.BorderStylePage = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
            _MODATT = True
            Exit Sub
        End If

        ' Same steps as the grid parameters action, but for the scheme's own table, and the row is
        ' kept in RigaTabella so that Salva writes it back.
        If tipo = "PARAMETRI" Then
            Dim tbtabella As DataTable = NT.Sistema.Tabella("SELECT * From so_tables WHERE tablename='" & NT.CONVAP(_NomeTabella) & "' AND eli=0")
            DB.CreaColonneBase(tbtabella)
            If tbtabella.Rows.Count = 0 Then
                FM.VisualizzaErrore(NT.TR("IMPOSSIBLEINFOTABLE") & " " & _NomeTabella)
                Exit Sub
            End If
            RigaTabella = tbtabella.Rows(0)
            Dim clmty As New DataColumn
            clmty.ColumnName = "tvisualizzabile"
            clmty.DataType = System.Type.GetType("System.String")
            tbtabella.Columns.Add(clmty)

            clmty = New DataColumn
            clmty.ColumnName = "teliminabile"
            clmty.DataType = System.Type.GetType("System.String")
            tbtabella.Columns.Add(clmty)

            clmty = New DataColumn
            clmty.ColumnName = "teditabile"
            clmty.DataType = System.Type.GetType("System.String")
            tbtabella.Columns.Add(clmty)


            clmty = New DataColumn
            clmty.ColumnName = "tscaricabile_si"
            clmty.DataType = System.Type.GetType("System.String")
            tbtabella.Columns.Add(clmty)

            clmty = New DataColumn
            clmty.ColumnName = "tscaricabile_sel"
            clmty.DataType = System.Type.GetType("System.String")
            tbtabella.Columns.Add(clmty)



            For Each rig As DataRow In tbtabella.Rows
                If rig.RowState <> DataRowState.Deleted Then
                    rig("tvisualizzabile") = DB.GeneraStringaCategorieUtenti(NT.Sistema, rig("displayable"))
                    rig("teliminabile") = DB.GeneraStringaCategorieUtenti(NT.Sistema, rig("eliminable"))
                    rig("teditabile") = DB.GeneraStringaCategorieUtenti(NT.Sistema, rig("editable"))
                    rig("tscaricabile_si") = DB.GeneraStringaCategorieUtenti(NT.Sistema, rig("syncyes"))
                    rig("tscaricabile_sel") = DB.GeneraStringaCategorieUtenti(NT.Sistema, rig("syncsel"))
                End If
            Next
            Dim nuovatabella As New FTabella
            nuovatabella.RigaTabella = RigaTabella
            nuovatabella.ShowDialog()
            _MODATT = True
            Exit Sub
        End If
        ' Edits the viewing permissions: one grid row per user category, checked when Permesso has
        ' that category's bit. Example: Permesso 5 with categories of bit 1, 2 and 4 checks the
        ' first and the third. The checked category names are turned back into a mask by
        ' DB.GeneraBitWiseCategorieUtenti.
        If tipo = "PERMESSI" Then
            Dim fmp As New FSceltaSuTabella
            fmp.Text = NT.TR("VIEWINGPERMISSIONS")
            fmp.CTabella1.VisualizzaBottoni = False
            fmp.CTabella1.VistaGriglia.Columns.Clear()
            DB.AggiungiColonnaGriglia(NT.Sistema, fmp.CTabella1.VistaGriglia, fmp.CTabella1, New CDati.CCampo(CDati.TipoCampo.Check, "sel", NT.TR("SEL."), 60, NT.ColoreTestoColonna, NT.ColoreSfondoColonna), True, Errore, False).OptionsColumn.FixedWidth = True
            DB.AggiungiColonnaGriglia(NT.Sistema, fmp.CTabella1.VistaGriglia, fmp.CTabella1, New CDati.CCampo(CDati.TipoCampo.Testo, "categoria", NT.TR("CATEGORY"), 150, NT.ColoreTestoColonna, NT.ColoreDisattivatoCampo), False, Errore, False)
            Dim Tabellax As New DataTable
            Dim colx As New DataColumn
            colx.ColumnName = "sel"
            colx.DataType = System.Type.GetType("System.Int32")
            Tabellax.Columns.Add(colx)
            colx = New DataColumn
            colx.ColumnName = "indice"
            colx.DataType = System.Type.GetType("System.Int32")
            Tabellax.Columns.Add(colx)
            colx = New DataColumn
            colx.ColumnName = "categoria"
            colx.DataType = System.Type.GetType("System.String")
            Tabellax.Columns.Add(colx)
            colx = New DataColumn
            colx.ColumnName = "gguid"
            colx.DataType = System.Type.GetType("System.String")
            Tabellax.Columns.Add(colx)
            For Each a As CDati.DatCategoriaBitWise In NT.Sistema.CategorieUtenti
                Dim rwx As DataRow = Tabellax.NewRow
                rwx("gguid") = Guid.NewGuid.ToString
                rwx("categoria") = a.NomeCategoria
                rwx("indice") = a.Indicebitwise
                ' And here is a bitwise And on the two integers, and a non-zero result counts as
                ' True.
                If Permesso And a.Indicebitwise Then
                    rwx("sel") = 1
                Else
                    rwx("sel") = 0
                End If
                Tabellax.Rows.Add(rwx)
            Next

            fmp.CTabella1.TabellaDati = Tabellax
            fmp.ShowDialog()
            ' Closing with the X keeps Permesso unchanged.
            If fmp.ChiusoConX Then Exit Sub
            ' CloseEditForm and PostEditor commit an edit still open in the grid, so the last
            ' checkbox change reaches the data table before it is read.
            fmp.CTabella1.VistaGriglia.CloseEditForm()
            fmp.CTabella1.VistaGriglia.PostEditor()
            Dim strpermesso As String = ""
            For Each rig As DataRow In fmp.CTabella1.TabellaDati.Rows
                If rig("sel") = 1 Then
                    strpermesso = strpermesso & rig("categoria") & ","
                End If
            Next
            ' The trailing comma is cut off before conversion. Example: "A,B," becomes "A,B"; with
            ' nothing checked the mask is 0.
            If Len(strpermesso) > 0 Then
                strpermesso = Mid(strpermesso, 1, Len(strpermesso) - 1)
                Permesso = DB.GeneraBitWiseCategorieUtenti(NT.Sistema, strpermesso)
            Else
                Permesso = 0
            End If
            _MODATT = True
            Exit Sub
        End If
        ' A blank answer keeps the current name; the NomeSchema property also updates Label1.
        If tipo = "NOMESCHEMA" Then
            Dim nuovonome As String = NT.CINPUT(NT.TR(""), Label1.Text, False)
            If nuovonome = "" Then Exit Sub
            NomeSchema = nuovonome
            _MODATT = True
            Exit Sub

        End If

        ' Sets the header height, row 1 of LA: non-numeric input is rejected and Val is converted
        ' to an Integer. A height of 0 removes the top margin; otherwise the margin is 15 only
        ' when ShowTabHeader is exactly True.
        If tipo = "ALTEZZATESTA" Then
            Dim stringa As String = NT.CINPUT(NT.TR("INSERTHEIGHTHEAD"), LA.RowStyles(1).Height, False)
            If stringa = "" Then Exit Sub
            If Not IsNumeric(stringa) Then
                FM.VisualizzaErrore(NT.TR("INSERTNUMERICVALUE"))
                Exit Sub
            End If
            Dim alt As Integer = Val(stringa)
            LA.RowStyles(1).Height = alt
            If alt = 0 Then
                ContenitoreTAB.Margin = New Padding(ContenitoreTAB.Margin.Left, 0, ContenitoreTAB.Margin.Right, ContenitoreTAB.Margin.Bottom)
            Else
                If ContenitoreTAB.ShowTabHeader = DevExpress.Utils.DefaultBoolean.True Then
                    ContenitoreTAB.Margin = New Padding(ContenitoreTAB.Margin.Left, 15, ContenitoreTAB.Margin.Right, ContenitoreTAB.Margin.Bottom)
                Else
                    ContenitoreTAB.Margin = New Padding(ContenitoreTAB.Margin.Left, 0, ContenitoreTAB.Margin.Right, ContenitoreTAB.Margin.Bottom)
                End If
            End If


            _MODATT = True
            Exit Sub

        End If
        ' Sets the footer height, row 3 of LA; here ShowTabHeader True or Default gives the 15
        ' pixel bottom margin, and a height of 0 gives none.
        If tipo = "ALTEZZAFONDO" Then
            Dim stringa As String = NT.CINPUT(NT.TR("INSERTHEIGHTFOOTER"), LA.RowStyles(3).Height, False)
            If stringa = "" Then Exit Sub
            If Not IsNumeric(stringa) Then
                FM.VisualizzaErrore(NT.TR("INSERTNUMERICVALUE"))
                Exit Sub
            End If
            Dim alt As Integer = Val(stringa)
            LA.RowStyles(3).Height = alt
            If alt = 0 Then
                ContenitoreTAB.Margin = New Padding(ContenitoreTAB.Margin.Left, ContenitoreTAB.Margin.Top, ContenitoreTAB.Margin.Right, 0)
            Else

                If ContenitoreTAB.ShowTabHeader = DevExpress.Utils.DefaultBoolean.True Or ContenitoreTAB.ShowTabHeader = DevExpress.Utils.DefaultBoolean.Default Then
                    ContenitoreTAB.Margin = New Padding(ContenitoreTAB.Margin.Left, ContenitoreTAB.Margin.Top, ContenitoreTAB.Margin.Right, 15)
                Else
                    ContenitoreTAB.Margin = New Padding(ContenitoreTAB.Margin.Left, ContenitoreTAB.Margin.Top, ContenitoreTAB.Margin.Right, 0)
                End If
            End If


            _MODATT = True
            Exit Sub

        End If

        ' Removes a control from its cell's TableLayoutPanel2 and Controlli list, realigns the
        ' cell, and drops the field or table name from its register so it can be placed again.
        If tipo = "ELIMINA_CAMPO" Then
            Dim Campo As IECampo = e.Item.Tag(1)
            Campo.Cella.TableLayoutPanel2.Controls.Remove(Campo)
            Campo.Cella.Controlli.Remove(Campo)
            Campo.Cella.Allinea()
            If TypeOf (Campo) Is CECampo Then ElencoCampi.Remove(Campo.Campo.NomeCampo)
            If TypeOf Campo Is CETabella Then ElencoTabelle.Remove(DirectCast(Campo, CETabella).NomeTabella)
            Campo = Nothing
            _MODATT = True
            Exit Sub
        End If
        ' Opens the field dialog on the field's definition; on a correct close the control's label
        ' is refreshed from the new EtichettaCampo and the definition is queued for Salva.
        If tipo = "PARAMETRI_CAMPO" Then
            Dim Campo As IECampo = e.Item.Tag(1)
            Dim nuovocampo As New FCampo
            nuovocampo.Text = Campo.Campo.NomeTabella & "." & Campo.Campo.NomeCampo
            nuovocampo.Campo = Campo.Campo
            nuovocampo.ShowDialog()
            If Not nuovocampo.CampoCorretto Then Exit Sub
            Campo.Etichetta = Campo.Campo.EtichettaCampo
            If Not CampiModificati.ContainsKey(Campo.Campo.NomeCampo) Then CampiModificati.Add(Campo.Campo.NomeCampo, Campo.Campo)
            _MODATT = True
            Exit Sub
        End If


        ' Applies a font picked in a standard FontDialog to the field's value part; a cancelled
        ' dialog keeps the old font.
        If tipo = "FONT_CAMPO" Then
            Dim Campo As IECampo = e.Item.Tag(1)

            Dim fontdlg As New Windows.Forms.FontDialog
            fontdlg.ShowColor = False
            fontdlg.Font = Campo.FontCampo
            Dim b As DialogResult = fontdlg.ShowDialog()
            If b <> Windows.Forms.DialogResult.Cancel Then
                Campo.FontCampo = fontdlg.Font
            End If
            _MODATT = True
            Exit Sub
        End If

        ' The ColorDialog starts with the shared NT.Sistema.ColoriCustom palette and, after a
        ' confirmed choice, stores the dialog's custom colours back there for later dialogs.
        If tipo = "BORDO_CAMPO" Then
            Dim Campo As IECampo = e.Item.Tag(1)
            Dim C As New Windows.Forms.ColorDialog
            C.CustomColors = NT.Sistema.ColoriCustom
            C.Color = Campo.BordoCampo
            If C.ShowDialog() <> Windows.Forms.DialogResult.Cancel Then
                NT.Sistema.ColoriCustom = C.CustomColors
                Campo.BordoCampo = C.Color
            End If
            _MODATT = True
            Exit Sub
        End If

        ' Background colour of the field's value part; a cancelled dialog changes nothing.
        If tipo = "SFONDO_CAMPO" Then
            Dim Campo As IECampo = e.Item.Tag(1)
            Dim C As New Windows.Forms.ColorDialog
            C.CustomColors = NT.Sistema.ColoriCustom
            C.Color = Campo.ColoreSfondoCampo
            If C.ShowDialog() <> Windows.Forms.DialogResult.Cancel Then
                Campo.ColoreSfondoCampo = C.Color
            End If
            _MODATT = True
            Exit Sub
        End If
        ' Text colour of the field's value part, with the shared palette stored back after a
        ' confirmed choice.
        If tipo = "COLORE_CAMPO" Then
            Dim Campo As IECampo = e.Item.Tag(1)
            Dim C As New Windows.Forms.ColorDialog
            C.CustomColors = NT.Sistema.ColoriCustom
            C.Color = Campo.ColoreCampo
            If C.ShowDialog() <> Windows.Forms.DialogResult.Cancel Then
                NT.Sistema.ColoriCustom = C.CustomColors
                Campo.ColoreCampo = C.Color
            End If
            _MODATT = True
            Exit Sub
        End If

        ' Sets a fixed control height; after the numeric check the string is converted implicitly
        ' on assignment and the cell is realigned to the new height.
        If tipo = "ALTEZZA_CAMPO" Then
            Dim Campo As IECampo = e.Item.Tag(1)
            Dim stringa As String = NT.CINPUT(NT.TR("INSERTHEIGHT"), Campo.AltezzaControllo, False)
            If stringa = "" Then Exit Sub
            If Not IsNumeric(stringa) Then
                FM.VisualizzaErrore(NT.TR("INSERTNUMERICVALUE"))
                Exit Sub
            End If
            Campo.AltezzaControllo = stringa
            Campo.Cella.Allinea()
            _MODATT = True
            Exit Sub
        End If
        ' Font of the label part, picked in a standard FontDialog.
        If tipo = "FONTETICHETTA_CAMPO" Then
            Dim Campo As IECampo = e.Item.Tag(1)
            Dim fontdlg As New Windows.Forms.FontDialog
            fontdlg.ShowColor = False
            fontdlg.Font = Campo.FontEtichetta
            Dim b As DialogResult = fontdlg.ShowDialog()
            If b <> Windows.Forms.DialogResult.Cancel Then
                Campo.FontEtichetta = fontdlg.Font
            End If
            _MODATT = True
            Exit Sub
        End If

        ' Background colour of the label part, with the shared palette stored back after a
        ' confirmed choice.
        If tipo = "SFONDOETICHETTA_CAMPO" Then
            Dim Campo As IECampo = e.Item.Tag(1)
            Dim C As New Windows.Forms.ColorDialog
            C.CustomColors = NT.Sistema.ColoriCustom
            C.Color = Campo.ColoreSfondoEtichetta
            If C.ShowDialog() <> Windows.Forms.DialogResult.Cancel Then
                NT.Sistema.ColoriCustom = C.CustomColors
                Campo.ColoreSfondoEtichetta = C.Color
            End If
            _MODATT = True
            Exit Sub
        End If

        ' Text colour of the label part.
        If tipo = "COLOREETICHETTA_CAMPO" Then
            Dim Campo As IECampo = e.Item.Tag(1)
            Dim C As New Windows.Forms.ColorDialog
            C.CustomColors = NT.Sistema.ColoriCustom
            C.Color = Campo.ColoreEtichetta
            If C.ShowDialog() <> Windows.Forms.DialogResult.Cancel Then
                Campo.ColoreEtichetta = C.Color
            End If
            _MODATT = True
            Exit Sub
        End If

        ' Sets the label width, saved as "LE"; non-numeric input is rejected before the implicit
        ' conversion.
        If tipo = "LARGHEZZAETICHETTE_CAMPO" Then
            Dim Campo As IECampo = e.Item.Tag(1)
            Dim stringa As String = NT.CINPUT(NT.TR("INSERTWIDTHLABEL"), Campo.LEtichetta, False)
            If stringa = "" Then Exit Sub
            If Not IsNumeric(stringa) Then
                FM.VisualizzaErrore(NT.TR("INSERTNUMERICVALUE"))
                Exit Sub
            End If
            Campo.LEtichetta = stringa
            _MODATT = True
            Exit Sub
        End If

        If tipo = "ETICHETTA_CAMPO" Then
            Dim Campo As IECampo = e.Item.Tag(1)
            Dim stringa As String = NT.CINPUT(NT.TR("INSERTLABEL"), Campo.Etichetta, False)
            Campo.Etichetta = stringa
            _MODATT = True
            Exit Sub
        End If
        ' The dialog starts from the cell's TableLayoutPanel1 colour and the choice goes through
        ' ColoreSfondo, which EstraiRiga saves as "CO".
        If tipo = "SFONDO_CELLA" Then
            Dim Cella As CECella = e.Item.Tag(1)
            Dim C As New Windows.Forms.ColorDialog
            C.CustomColors = NT.Sistema.ColoriCustom
            C.Color = Cella.TableLayoutPanel1.BackColor
            If C.ShowDialog() <> Windows.Forms.DialogResult.Cancel Then
                NT.Sistema.ColoriCustom = C.CustomColors
                Cella.ColoreSfondo = C.Color
            End If
            _MODATT = True
            Exit Sub
        End If
        ' Sets a row's pixel height in the tab panel's RowStyle at the row's index; negative
        ' values are rejected and zero is accepted.
        If tipo = "ALTEZZARIGA_CELLA" Then
            Dim Cella As CECella = e.Item.Tag(1)
            Dim stringa As String = NT.CINPUT(NT.TR("INSERHEIGHTPIXELROW"), Cella.Riga.TABPadre.LA.RowStyles(Cella.Riga.IndiceRiga).Height, False)
            If stringa = "" Then Exit Sub
            If Not IsNumeric(stringa) Then
                FM.VisualizzaErrore(NT.TR("INSERTNUMERICVALUE"))
                Exit Sub
            End If
            Dim altezza As Integer = Val(stringa)
            If altezza < 0 Then
                FM.VisualizzaErrore(NT.TR("INSERTPOSITIVEVALUE"))
                Exit Sub
            End If
            Cella.Riga.TABPadre.LA.RowStyles(Cella.Riga.IndiceRiga).Height = altezza
            _MODATT = True
            Exit Sub
        End If
        ' Only the size type changes; the current Height is kept and read as a percentage weight.
        If tipo = "ALTEZZAPERCENTUALERIGA_CELLA" Then
            Dim Cella As CECella = e.Item.Tag(1)
            Cella.Riga.TABPadre.LA.RowStyles(Cella.Riga.IndiceRiga).SizeType = SizeType.Percent
            _MODATT = True
            Exit Sub
        End If
        ' The current Height is kept and read as pixels.
        If tipo = "ALTEZZAASSOLUTARIGA_CELLA" Then
            Dim Cella As CECella = e.Item.Tag(1)
            Cella.Riga.TABPadre.LA.RowStyles(Cella.Riga.IndiceRiga).SizeType = SizeType.Absolute
            _MODATT = True
            Exit Sub
        End If
        ' Row percentages must lie in 1 to 100, like the column percentages.
        If tipo = "PERCENTUALERIGA_CELLA" Then
            Dim Cella As CECella = e.Item.Tag(1)
            Dim stringa As String = NT.CINPUT(NT.TR("INSERHEIGHTPERROW"), Cella.Riga.TABPadre.LA.RowStyles(Cella.Riga.IndiceRiga).Height, False)
            If stringa = "" Then Exit Sub
            If Not IsNumeric(stringa) Then
                FM.VisualizzaErrore(NT.TR("INSERTNUMERICVALUE"))
                Exit Sub
            End If
            Dim percentuale As Integer = Val(stringa)
            If percentuale <= 0 Or percentuale > 100 Then
                FM.VisualizzaErrore(NT.TR("INSERTVALUE1TO100"))
                Exit Sub
            End If
            Cella.Riga.TABPadre.LA.RowStyles(Cella.Riga.IndiceRiga).Height = percentuale
            _MODATT = True
            Exit Sub
        End If
        ' Creates a new field in the scheme's own table, with the same rewind packet, save and
        ' sync steps as the grid version, then places it in the cell labelled with its field name
        ' and registers it in ElencoCampi.
        If tipo = "NUOVOCAMPO_CELLA" Then
            Dim Cella As CECella = e.Item.Tag(1)
            Dim nuovocampo As New FCampo
            nuovocampo.NomeTabella = _NomeTabella
            nuovocampo.row.Properties.ReadOnly = True
            nuovocampo.Text = NT.TR("NEWFIELD")
            nuovocampo.ShowDialog()
            If Not nuovocampo.CampoCorretto Then Exit Sub
            Dim execute_immediate = New Dictionary(Of String, Object)

            execute_immediate.Add("clean_fields", New Dictionary(Of String, List(Of String)))
            execute_immediate.Item("clean_fields").add(nuovocampo.Campo.NomeTabella, New List(Of String))
            execute_immediate.Item("clean_fields").Item(nuovocampo.Campo.NomeTabella).add(nuovocampo.Campo.NomeCampo)

            NT.SalvaPacchettoRewind(NT.Sistema, execute_immediate, NT.TR("CREATEFIELD2") & " (" & nuovocampo.Campo.NomeTabella & "-" & nuovocampo.Campo.NomeCampo & ")", Errore)

            If Not DB.SalvaCampo(nuovocampo.Campo, NT.Sistema, Errore, False, False, False) Then
                FM.VisualizzaErrore(Errore.MessaggioErrore)
            End If
            DB.SalvainSyncBOX(NT.Sistema, "so_fields", "*" & nuovocampo.Campo.NomeTabella & "|" & nuovocampo.Campo.NomeCampo, 0)
            Dim pere As New CECampo
            pere.Etichetta = nuovocampo.Campo.NomeCampo
            pere.Cella = Cella
            pere.Campo = nuovocampo.Campo
            Cella.Controlli.Add(pere)
            Cella.Allinea()
            ElencoCampi.Add(pere.Campo.NomeCampo, pere)
            _MODATT = True
            Exit Sub
        End If
        ' InserisciTabella shows its own dialog; _MODATT is set on return even if that dialog was
        ' closed.
        If tipo = "INSERISCITABELLA_CELLA" Then
            Dim Cella As CECella = e.Item.Tag(1)
            InserisciTabella(Cella)
            _MODATT = True
            Exit Sub
        End If
        If tipo = "INSERISCICAMPO_CELLA" Then
            Dim Cella As CECella = e.Item.Tag(1)
            InserisciCampo(Cella)
            _MODATT = True
            Exit Sub
        End If
        ' Adds a free label; the proposed text is NT.TR("LABEL") and a blank answer adds nothing.
        If tipo = "AGGIUNGIETICHETTA_CELLA" Then
            Dim stringa As String = NT.CINPUT(NT.TR("INSERTLABELNAME"), NT.TR("LABEL"), False)
            If stringa = "" Then Exit Sub
            Dim Cella As CECella = e.Item.Tag(1)
            Dim etichetta As New CEEtichetta
            etichetta.Cella = Cella
            etichetta.Etichetta = stringa
            Cella.Controlli.Add(etichetta)
            Cella.Allinea()
            _MODATT = True
            Exit Sub
        End If
        If tipo = "ELIMINACOLONNA_CELLA" Then
            Dim Cella As CECella = e.Item.Tag(1)
            If Not EliminaColonna(Cella, Errore) Then
                FM.VisualizzaErrore(Errore.MessaggioErrore)
            End If

            _MODATT = True
            Exit Sub
        End If
        If tipo = "ELIMINARIGA_CELLA" Then
            Dim Cella As CECella = e.Item.Tag(1)
            If Not EliminaRiga(Cella.Riga, Errore) Then
                FM.VisualizzaErrore(Errore.MessaggioErrore)
            End If

            _MODATT = True
            Exit Sub
        End If
        ' Adds a row directly below the clicked one. A percent style is appended, RowCount grows,
        ' CreaRiga inserts at IndiceRiga + 1, and the loop renumbers and moves every row so panel
        ' and list agree. Example: click row 1 of rows 0 to 2; the new row becomes 2 and the old
        ' row 2 becomes 3. Styles stay by position, so the new row takes the old row 2 style and
        ' row 3 the appended one.
        If tipo = "AGGIUNGIRIGA_CELLA" Then
            Dim Cella As CECella = e.Item.Tag(1)
            Dim rigaseleziona As Integer = Cella.Riga.IndiceRiga

            Cella.TabPadre.LA.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))

            Cella.TabPadre.LA.RowCount = Cella.TabPadre.Righe.Count + 1
            If IsNothing(CreaRiga(Cella.TabPadre, rigaseleziona + 1, Errore)) Then
                FM.VisualizzaErrore(Errore.MessaggioErrore)
            End If
            For i = 0 To Cella.TabPadre.Righe.Count - 1
                Dim OK As CERiga = Cella.TabPadre.Righe(i)
                OK.IndiceRiga = i
                Cella.TabPadre.LA.SetRow(OK, i)
                OK.Allinea()
            Next
            _MODATT = True
            Exit Sub
        End If
        ' The new cell is inserted right of the clicked cell.
        If tipo = "AGGIUNGICOLONNA_CELLA" Then
            Dim Cella As CECella = e.Item.Tag(1)
            If IsNothing(AggiungiColonna(Cella, Errore)) Then
                FM.VisualizzaErrore(Errore.MessaggioErrore)
            End If

            _MODATT = True
            Exit Sub
        End If
        ' Adds a tab from a name entered by the user; a blank answer adds nothing. If the tab
        ' header was hidden it is then shown, with the same margin and style settings as the
        ' show-header action.
        If tipo = "AGGIUNGITAB" Then
            Dim stringa As String = NT.CINPUT(NT.TR("INSERTTABNAME"), "", False)
            If stringa = "" Then Exit Sub
            If IsNothing(AggiungiTab(stringa, False, Errore)) Then
                FM.VisualizzaErrore(Errore.MessaggioErrore)
            End If

            If ContenitoreTAB.ShowTabHeader = DevExpress.Utils.DefaultBoolean.False Then
                ContenitoreTAB.ShowTabHeader = DevExpress.Utils.DefaultBoolean.True
                If LA.RowStyles(1).Height > 0 Then
                    ContenitoreTAB.Margin = New Padding(ContenitoreTAB.Margin.Left, 15, ContenitoreTAB.Margin.Right, ContenitoreTAB.Margin.Bottom)
                Else
                    ContenitoreTAB.Margin = New Padding(ContenitoreTAB.Margin.Left, 0, ContenitoreTAB.Margin.Right, ContenitoreTAB.Margin.Bottom)
                End If
                If LA.RowStyles(3).Height > 0 Then
                    ContenitoreTAB.Margin = New Padding(ContenitoreTAB.Margin.Left, ContenitoreTAB.Margin.Top, ContenitoreTAB.Margin.Right, 15)
                Else
                    ContenitoreTAB.Margin = New Padding(ContenitoreTAB.Margin.Left, ContenitoreTAB.Margin.Top, ContenitoreTAB.Margin.Right, 0)
                End If

                ContenitoreTAB.LookAndFeel.Style = DevExpress.LookAndFeel.LookAndFeelStyle.Skin
                ContenitoreTAB.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.Default
                ContenitoreTAB.BorderStylePage = DevExpress.XtraEditors.Controls.BorderStyles.Default
            End If

            _MODATT = True
        End If

    End Sub
    ''' <summary>
    ''' Creates a tab page in ContenitoreTAB with a scrollable control filling it and, inside that,
    ''' a TableLayoutPanel with one 100 percent row and column on a silver background. With ConRiga
    ''' it also creates row 0 through CreaRiga. The tab joins ElencoTAB only after that row
    ''' succeeded, so a failure returns Nothing with errore set and the tab not registered. E079
    ''' marks an exception.
    ''' </summary>
    Private Function AggiungiTab(ByVal NomeTab As String, ByVal AScorrimento As Boolean, ByRef errore As CPocketSell.CErrore, Optional ByVal ConRiga As Boolean = True) As CETab
        errore.Reset()
        Try
            Dim NuovoTab As New CETab
            ' TabPages.Add with a caption returns the page it created, which becomes the CETab's
            ' Tab.
            NuovoTab.Tab = ContenitoreTAB.TabPages.Add(NomeTab)
            NuovoTab.Tab.Margin = New Padding(0, 0, 0, 0)
            NuovoTab.Tab.Padding = New Padding(0, 0, 0, 0)
            NuovoTab.Scrol = New DevExpress.XtraEditors.XtraScrollableControl
            NuovoTab.Scrol.AutoScroll = True

            NuovoTab.Scrol.AutoScrollMargin = New Size(5, 10)
            NuovoTab.Scrol.Margin = New Padding(0, 0, 0, 0)
            NuovoTab.Scrol.Padding = New Padding(0, 0, 0, 0)
            NuovoTab.Tab.Controls.Add(NuovoTab.Scrol)
            NuovoTab.Scrol.Dock = DockStyle.Fill
            NuovoTab.AScorrimento = AScorrimento
            NuovoTab.Righe = New List(Of CERiga)

            NuovoTab.LA = New TableLayoutPanel()
            NuovoTab.LA.Margin = New Padding(0, 0, 0, 0)
            NuovoTab.LA.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
            NuovoTab.LA.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
            NuovoTab.LA.RowCount = 1
            NuovoTab.LA.ColumnCount = 1
            NuovoTab.LA.BackColor = Color.Silver
            NuovoTab.Scrol.Controls.Add(NuovoTab.LA)
            NuovoTab.LA.Dock = DockStyle.Fill


            ' Without ConRiga the tab starts with no CERiga, and the caller must add its rows.
            If ConRiga Then
                If IsNothing(CreaRiga(NuovoTab, 0, errore)) Then Return Nothing
            End If
            ElencoTAB.Add(NuovoTab)
            Return NuovoTab
        Catch ex As Exception
            errore.CodiceErrore = "E079"
            errore.MessaggioErrore = ex.Message
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Inserts a new cell to the right of Cella. A 100 percent ColumnStyle is appended and
    ''' ColumnCount grows by one, the cell is placed at Cella.IndiceColonna + 1 in the panel and in
    ''' Celle, and the loop then renumbers every cell and resets its column. Example: with cells 0,
    ''' 1, 2, adding after 0 puts the new cell at 1 and moves the old 1 and 2 to 2 and 3. Returns
    ''' Nothing with E080 on an exception.
    ''' </summary>
    Public Function AggiungiColonna(ByVal Cella As CECella, ByRef errore As CPocketSell.CErrore) As CECella
        errore.Reset()
        Try
            Cella.LAPadre.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
            Cella.LAPadre.ColumnCount = Cella.LAPadre.ColumnCount + 1
            Dim ncolonna As New CECella
            ncolonna.Margin = New Padding(0, 0, 1, 0)
            ncolonna.Riga = Cella.Riga
            ncolonna.Dettaglio = Me
            ncolonna.IndiceColonna = Cella.IndiceColonna + 1
            ncolonna.LAPadre = Cella.LAPadre
            ncolonna.TabPadre = Cella.TabPadre
            ncolonna.LAPadre.Controls.Add(ncolonna, Cella.IndiceColonna + 1, 0)
            ncolonna.Dock = DockStyle.Fill
            Cella.Riga.Celle.Insert(Cella.IndiceColonna + 1, ncolonna)

            ' Renumbering from list order keeps each cell's IndiceColonna equal to its Celle index
            ' and its panel column, which the later moves and deletions rely on.
            For i = 0 To Cella.Riga.Celle.Count - 1
                Cella.Riga.Celle(i).IndiceColonna = i
                Cella.Riga.LA.SetColumn(Cella.Riga.Celle(i), i)
            Next
            ncolonna.Riga.Allinea()
            Return ncolonna
        Catch ex As Exception
            errore.CodiceErrore = "E080"
            errore.MessaggioErrore = ex.Message
            Return Nothing
        End Try


    End Function
    ''' <summary>
    ''' Creates a row for a tab at IndiceRiga and inserts it into both Tab.Righe and column 0 of
    ''' Tab.LA. It does not add a RowStyle or renumber the rows after it, so the callers first make
    ''' room in the panel and, when inserting in the middle, renumber afterwards. Returns Nothing
    ''' with E081 on an exception.
    ''' </summary>
    Public Function CreaRiga(ByVal Tab As CETab, ByVal IndiceRiga As Integer, ByRef errore As CPocketSell.CErrore) As CERiga
        errore.Reset()
        Try
            Dim nuovariga As New CERiga
            nuovariga.LA.BackColor = Color.Silver
            nuovariga.LAPadre = Tab.LA
            nuovariga.Dettaglio = Me
            nuovariga.Margin = New Padding(0, 0, 0, 1)
            nuovariga.IndiceRiga = IndiceRiga
            nuovariga.TABPadre = Tab
            ' Inizializza runs after the back references are set and before the row is inserted
            ' into the list and panel.
            nuovariga.Inizializza()
            Tab.Righe.Insert(IndiceRiga, nuovariga)
            Tab.LA.Controls.Add(nuovariga, 0, IndiceRiga)
            nuovariga.Dock = DockStyle.Fill
            Return nuovariga
        Catch ex As Exception
            errore.CodiceErrore = "E081"
            errore.MessaggioErrore = ex.Message
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Deletes a tab row. Its fields and grids are unregistered first, its RowStyle and controls
    ''' are removed, the rows below move up one, and the remaining rows are renumbered by scanning
    ''' column 0 from the top. Example: deleting row 1 of rows 0 to 2 removes style 1, moves row 2
    ''' to 1 and leaves RowCount 2. Returns False with E082 on an exception.
    ''' </summary>
    Private Function EliminaRiga(ByVal Riga As CERiga, ByRef errore As CPocketSell.CErrore) As Boolean
        errore.Reset()
        Try
            For Each cell As CECella In Riga.Celle
                For Each ctr As IECampo In cell.Controlli
                    If TypeOf (ctr) Is CECampo Then
                        ElencoCampi.Remove(ctr.Campo.NomeCampo)

                    End If
                    If TypeOf (ctr) Is CETabella Then : ElencoTabelle.Remove(DirectCast(ctr, CETabella).NomeTabella) : End If
                Next
            Next
            Dim TABELLA As CETab = Riga.TABPadre
            TABELLA.LA.RowStyles.RemoveAt(Riga.IndiceRiga)
            For j = 0 To TABELLA.LA.ColumnCount - 1
                Dim OBJ As System.Windows.Forms.Control = TABELLA.LA.GetControlFromPosition(j, Riga.IndiceRiga)
                TABELLA.LA.Controls.Remove(OBJ)
            Next
            ' RowCount still has its old value here, so the shift reaches the former last row.
            For i = Riga.IndiceRiga + 1 To TABELLA.LA.RowCount - 1
                For j = 0 To TABELLA.LA.ColumnCount - 1
                    Dim OBJ As System.Windows.Forms.Control = TABELLA.LA.GetControlFromPosition(j, i)
                    TABELLA.LA.SetRow(OBJ, i - 1)

                Next
            Next
            TABELLA.LA.RowCount -= 1
            Dim DX As Integer = 0
            For i = 0 To TABELLA.LA.RowCount - 1
                Dim OK As System.Windows.Forms.Control = TABELLA.LA.GetControlFromPosition(0, i)
                If Not IsNothing(OK) Then
                    DirectCast(OK, CERiga).IndiceRiga = DX
                    TABELLA.LA.SetRow(OK, DX)
                    DirectCast(OK, CERiga).Allinea()

                    DX += 1
                End If
            Next
            TABELLA.Righe.Remove(Riga)
            Riga = Nothing
        Catch ex As Exception
            errore.CodiceErrore = "E082"
            errore.MessaggioErrore = ex.Message
            Return False
        End Try
        Return True

    End Function
    ''' <summary>
    ''' Deletes a cell from its row: its fields and grids are unregistered, its ColumnStyle and
    ''' control are removed and ColumnCount shrinks. Indices are then renumbered from panel
    ''' positions and again from list order, so IndiceColonna ends up matching each cell's place in
    ''' Celle. Returns False with E083 on an exception.
    ''' </summary>
    Private Function EliminaColonna(ByVal Cella As CECella, ByRef errore As CPocketSell.CErrore) As Boolean
        errore.Reset()
        Try
            For Each ctr As IECampo In Cella.Controlli
                If TypeOf (ctr) Is CECampo Then
                    ElencoCampi.Remove(ctr.Campo.NomeCampo)

                End If
                If TypeOf (ctr) Is CETabella Then : ElencoTabelle.Remove(DirectCast(ctr, CETabella).NomeTabella) : End If
            Next
            Dim TABELLA As CERiga = Cella.Riga
            TABELLA.LA.ColumnStyles.RemoveAt(Cella.IndiceColonna)

            TABELLA.LA.Controls.Remove(Cella)
            TABELLA.LA.ColumnCount -= 1
            Dim DX As Integer = 0

            For i = 0 To TABELLA.LA.ColumnCount - 1
                Dim OK As System.Windows.Forms.Control = TABELLA.LA.GetControlFromPosition(i, 0)
                If Not IsNothing(OK) Then
                    DirectCast(OK, CECella).IndiceColonna = DX
                    TABELLA.LA.SetColumn(OK, DX)
                    DX += 1
                End If
            Next
            TABELLA.Celle.Remove(Cella)
            DX = 0
            For Each CK As CECella In TABELLA.Celle
                CK.IndiceColonna = DX
                DX += 1
            Next
            Cella = Nothing
            TABELLA.Allinea()

        Catch ex As Exception
            errore.CodiceErrore = "E083"
            errore.MessaggioErrore = ex.Message
            Return False
        End Try
        Return True
    End Function


    ''' <summary>
    ''' Lets the user pick another table to show as a grid in the cell, in a single-selection list
    ''' built from NT.Sistema.ElencoTabelle. For non-super users, names starting with so_ or lo_,
    ''' ignoring case, are left out, so "SO_users" is hidden. The validation hook keeps the dialog
    ''' from accepting an empty choice or a table already placed, and the chosen table is then
    ''' created and registered.
    ''' </summary>
    Private Sub InserisciTabella(ByVal Cella As CECella)
        Dim sceltatab As New FSceltaSuTabella
        sceltatab.Text = NT.TR("SELECTADDITIONALTABLE")
        sceltatab.Width = 300
        sceltatab.CTabella1.VisualizzaBottoni = False
        sceltatab.SelezioneSingola = True
        AddHandler sceltatab.ValidazionePreChiusura, AddressOf ValidazionePreChiusuraSceltaTabella
        Dim tbtb As New DataTable
        Dim clmty As New DataColumn
        clmty.ColumnName = "tablename"
        clmty.DataType = System.Type.GetType("System.String")
        tbtb.Columns.Add(clmty)
        DB.CreaColonneBase(tbtb)
        DB.AggiungiColonnaGriglia(NT.Sistema, sceltatab.CTabella1.VistaGriglia, sceltatab.CTabella1, New CDati.CCampo(CDati.TipoCampo.Testo, "tablename", NT.TR("TABLE"), 150, NT.ColoreTestoColonna, NT.ColoreDisattivatoCampo), False, Errore, False)

        Dim RigaTabella As DataTable = NT.Sistema.Tabella("SELECT * FROM so_tables WHERE eli=0 ORDER BY tablename")
        Dim tabelledb As Dictionary(Of String, Double) = NT.Sistema.ElencoTabelle
        Dim listatabelle As New List(Of String)(tabelledb.Keys)
        Dim tabella As CETabella
        For Each tt As String In listatabelle
            If Not NT.SuperU Then
                If LCase(Mid(tt, 1, 3)) <> "so_" And LCase(Mid(tt, 1, 3)) <> "lo_" Then
                    Dim row As DataRow = tbtb.NewRow()
                    row("tablename") = tt
                    row("NN") = False
                    row("CC") = 0
                    tbtb.Rows.Add(row)
                End If
            Else
                Dim row As DataRow = tbtb.NewRow()
                row("tablename") = tt
                row("NN") = False
                row("CC") = 0
                tbtb.Rows.Add(row)
            End If
        Next
        sceltatab.CTabella1.TabellaDati = tbtb
        sceltatab.ShowDialog()
        If sceltatab.ChiusoConX Then
            Exit Sub
        End If
        tabella = New CETabella
        tabella.NomeTabella = sceltatab.RigaSelezionata("tablename")
        tabella.Cella = Cella
        Cella.Controlli.Add(tabella)
        Cella.Allinea()
        ElencoTabelle.Add(tabella.NomeTabella)
    End Sub
    ''' <summary>
    ''' Called by the dialog before it closes; setting Validato to False rejects the choice, either
    ''' when no row is selected or when the table is already in ElencoTabelle.
    ''' </summary>
    Sub ValidazionePreChiusuraSceltaTabella(ByVal Finestra As FSceltaSuTabella)
        Dim RW As DataRow = Finestra.CTabella1.VistaGriglia.GetDataRow(Finestra.CTabella1.VistaGriglia.FocusedRowHandle)
        If IsNothing(Finestra.RigaSelezionata) Then
            FM.VisualizzaErrore(NT.TR("SELECTTABLETOINCLUDEINSCHEMA"))
            Finestra.Validato = False

        Else
            If ElencoTabelle.Contains(Finestra.RigaSelezionata("tablename")) Then
                FM.VisualizzaErrore(NT.TR("TABELALREADYSCHEMA"))
                Finestra.Validato = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Offers only the table's fields not yet in ElencoCampi, in ListaCampi order; a blank answer
    ''' from NT.SceltaCampo cancels. The name passes through NT.NPAR before the lookup, and the new
    ''' field is labelled with its EtichettaCampo.
    ''' </summary>
    Private Sub InserisciCampo(ByVal Cella As CECella)
        Dim erelencocampi As New List(Of CDati.CCampo)
        For Each nomec As String In _TabellaDB.ListaCampi
            Dim campo As CDati.CCampo = _TabellaDB.Campi(nomec)
            If Not ElencoCampi.ContainsKey(campo.NomeCampo) Then
                erelencocampi.Add(campo)
            End If
        Next
        Dim nomecampo As String = NT.SceltaCampo(_TabellaDB.NomeTabella, erelencocampi)
        If nomecampo = "" Then Exit Sub
        nomecampo = NT.NPAR(nomecampo)
        Dim campox As New CECampo
        campox.Campo = _TabellaDB.Campi(nomecampo)
        campox.Etichetta = campox.Campo.EtichettaCampo
        campox.Cella = Cella
        Cella.Controlli.Add(campox)
        Cella.Allinea()
        ElencoCampi.Add(campox.Campo.NomeCampo, campox)
    End Sub


    ''' <summary>
    ''' Save button: saves and shows a confirmation, or shows the error and stops.
    ''' </summary>
    Private Sub SimpleButton4_Click(sender As Object, e As EventArgs) Handles SimpleButton4.Click
        If Not Salva(Errore) Then
            FM.VisualizzaErrore(Errore.MessaggioErrore)
            Exit Sub
        End If
        FM.VisualizzaConferma(NT.TR("SAVESCHEMACONFIRM"))

    End Sub

    ''' <summary>
    ''' Saves the edited field definitions and then the scheme. For pending fields, their current
    ''' so_fields rows are copied into a "fields" packet for NT.SalvaPacchettoRewind before each is
    ''' saved and queued for sync. RigaTabella is saved, EstraiSchema is serialized and quoted, a
    ''' new scheme first gets a minimal inserted row, and one UPDATE writes the rest. Returns False
    ''' at the first failing step, keeping what was already written.
    ''' </summary>
    Public Function Salva(ByRef errore As CPocketSell.CErrore) As Boolean
        errore.Reset()
        Try
            Dim nomicampi As New List(Of String)(CampiModificati.Keys)
            If nomicampi.Count > 0 Then
                Dim ggg As New Dictionary(Of String, Object)
                ggg.Add("fields", New List(Of Object))
                Dim nomi As String = ""
                For Each nomecamp As String In nomicampi
                    Dim display As CDati.CCampo = CampiModificati(nomecamp)
                    ' The names build the packet's description. Example: fields a.x and b.y give
                    ' "a-x,b-y," trimmed to "a-x,b-y"; the trim is safe because this block runs
                    ' only when a field is pending.
                    nomi &= display.NomeTabella & "-" & display.NomeCampo & ","
                    Dim tb As DataTable = NT.Sistema.Tabella("SELECT * FROM so_fields where tablename='" & NT.CONVAP(display.NomeTabella) & "' AND fieldname='" & NT.CONVAP(display.NomeCampo) & "'")
                    For Each rw As DataRow In tb.Rows
                        Dim ggg1 As New Dictionary(Of String, Object)
                        For Each clh As DataColumn In tb.Columns
                            ' Each column value passes through DB.ControllaNull before going into
                            ' the packet.
                            ggg1.Add(clh.ColumnName, DB.ControllaNull(clh, rw(clh.ColumnName)))
                        Next
                        ggg("fields").Add(ggg1)
                    Next
                Next
                nomi = Mid(nomi, 1, Len(nomi) - 1)

                NT.SalvaPacchettoRewind(NT.Sistema, ggg, NT.TR("MODIFYFIELD2") & " (" & nomi & ")", errore)
            End If
            For Each ch As String In nomicampi
                If Not DB.SalvaCampo(CampiModificati(ch), NT.Sistema, errore, False, False, False) Then
                    Return False
                End If
                ' The sync key has the form "*table|field", as in the new-field actions.
                DB.SalvainSyncBOX(NT.Sistema, "so_fields", "*" & CampiModificati(ch).NomeTabella & "|" & CampiModificati(ch).NomeCampo, 0)
            Next
            ' Cleared once every field is written, so MODATT from here on depends on _MODATT
            ' alone.
            CampiModificati.Clear()
            If Not IsNothing(RigaTabella) Then
                If Not DB.SalvaRigaTabella(NT.Sistema, RigaTabella, errore) Then Return False
            End If
            Dim x As Generic.Dictionary(Of String, Object) = EstraiSchema(errore)
            If IsNothing(x) Then Return False
            ' Doubling single quotes lets the JSON sit inside the quoted SQL literal. Example:
            ' it's becomes it''s.
            Dim jsonxxx As String = Replace(Newtonsoft.Json.JsonConvert.SerializeObject(x), "'", "''")
            ' A new scheme gets a row holding only its key, ind from DB.RecuperaIND, user and
            ' tidc, and the same UPDATE below then fills it, so one path serves both new and
            ' stored schemes.
            If _GGUIDSchema = "" Then
                Dim testomodificato1 As String = Guid.NewGuid.ToString()
                If Not NT.Sistema.EseguiSQL("INSERT INTO so_schemes (gguid,ind,utc,tidc) VALUES('" & testomodificato1 & "'," &
                                                    DB.RecuperaIND("so_schemes", NT.Sistema) & ",'" & NT.CONVAP(NT.Sistema.NomeUtente) & "'," & NT.NTID() & ")", errore, "264") Then
                    Return False
                End If
                _GGUIDSchema = testomodificato1
            End If
            ' Every save also sets eli and arc to 0 and resets the other listed columns to blank
            ' or 0.
            Dim esequi As String = "UPDATE so_schemes SET tid=" & NT.NTID & ","
            esequi &= "eli=0" & ","
            esequi &= "arc=0" & ","
            esequi &= "ut='" & NT.CONVAP(NT.Sistema.NomeUtente) & "',"
            esequi &= "uta='0'" & ","
            esequi &= "exp=''" & ","
            esequi &= "gguidp=''" & ","
            esequi &= "tap=''" & ","
            esequi &= "dsp=''" & ","
            esequi &= "dsc=''" & ","
            esequi &= "dsq1=" & 0 & ","
            esequi &= "dsq2=" & 0 & ","
            esequi &= "tablename='" & NT.CONVAP(_NomeTabella) & "',"
            esequi &= "schemename='" & NT.CONVAP(_NomeSchema) & "',"
            esequi &= "schemetable='" & jsonxxx & "',"
            esequi &= "displayable=" & Permesso & " "
            esequi &= "WHERE gguid='" & NT.CONVAP(_GGUIDSchema) & "'"
            If Not NT.Sistema.EseguiSQL(esequi, errore, "265") Then : Return False : End If
            ' _MODATT is cleared only after the UPDATE succeeded and FM.SincronizzaSilenzioso has
            ' run.
            FM.SincronizzaSilenzioso()
            _MODATT = False
        Catch ex As Exception
            errore.CodiceErrore = "E084"
            errore.MessaggioErrore = ex.Message
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Builds the dictionary that Salva serializes and the GGUIDSchema setter reads back: NS, NT,
    ''' VIS and TTAB, HEAD and FOOTER with their height H and row R, and TAB with each tab's name N,
    ''' AS flag and rows R. MTR is written here but not read by that setter. Returns Nothing with
    ''' E085 when any part throws.
    ''' </summary>
    Public Function EstraiSchema(ByRef errore As CPocketSell.CErrore) As Dictionary(Of String, Object)
        errore.Reset()
        Try
            Dim schema As New Dictionary(Of String, Object)
            schema.Add("MTR", NT.Sistema.Seme)

            schema.Add("NS", _NomeSchema)
            schema.Add("NT", _NomeTabella)
            schema.Add("VIS", Permesso)

            ' Only an explicit True is stored as TTAB True; the loader then sets ShowTabHeader to
            ' True or False, so Default does not survive a reload.
            If ContenitoreTAB.ShowTabHeader = DevExpress.Utils.DefaultBoolean.True Then
                schema.Add("TTAB", True)
            Else
                schema.Add("TTAB", False)
            End If

            Dim HEAD As New Dictionary(Of String, Object)
            HEAD.Add("H", LA.RowStyles(1).Height)

            ' The header row is taken from LA at column 0, row 1 and the footer from row 3, the
            ' same rows whose RowStyles give their heights.
            HEAD.Add("R", EstraiRiga(LA.GetControlFromPosition(0, 1)))
            schema.Add("HEAD", HEAD)

            Dim FOOTER As New Dictionary(Of String, Object)
            FOOTER.Add("H", LA.RowStyles(3).Height)

            FOOTER.Add("R", EstraiRiga(LA.GetControlFromPosition(0, 3)))
            schema.Add("FOOTER", FOOTER)

            Dim elenco_tab As New List(Of Object)
            For Each tt As CETab In ElencoTAB
                Dim TABELLA As New Dictionary(Of String, Object)
                TABELLA.Add("N", tt.Tab.Text)
                TABELLA.Add("AS", tt.AScorrimento)
                Dim RIGHE As New List(Of Object)
                For Each riga As CERiga In tt.Righe
                    ' The inner handler gives a failing row the same E085 code and stops the whole
                    ' extraction.
                    Try
                        RIGHE.Add(EstraiRiga(riga))
                    Catch ex1 As Exception
                        errore.CodiceErrore = "E085"
                        errore.MessaggioErrore = ex1.Message
                        Return Nothing
                    End Try
                Next
                TABELLA.Add("R", RIGHE)
                elenco_tab.Add(TABELLA)
            Next

            schema.Add("TAB", elenco_tab)
            Return schema
        Catch ex As Exception
            errore.CodiceErrore = "E085"
            errore.MessaggioErrore = ex.Message
            Return Nothing
        End Try
    End Function


    ''' <summary>
    ''' Turns one row into the dictionary RicostruisciRiga expects: H and S from the parent panel's
    ''' RowStyle when the row has a LAPadre, and for each cell W, S, CO and a CA list with one entry
    ''' per control. Fields carry NC, labels carry NCE with the marker "*E" and no EC, and grids
    ''' carry NTA, HE and PTA. Extracting a grid that has a RigaTabella also saves that row through
    ''' DB.SalvaRigaTabella.
    ''' </summary>
    Private Function EstraiRiga(ByVal Riga As CERiga) As Dictionary(Of String, Object)
        Dim RigaDati As New Dictionary(Of String, Object)
        If Not IsNothing(Riga.LAPadre) Then
            ' Without a LAPadre the H and S keys are left out; the loader reads the header and
            ' footer heights from HEAD.H and FOOTER.H instead.
            RigaDati.Add("H", Riga.LAPadre.RowStyles(Riga.IndiceRiga).Height)
            RigaDati.Add("S", Riga.LAPadre.RowStyles(Riga.IndiceRiga).SizeType)
        End If

        Dim celle As New List(Of Object)
        For Each c As CECella In Riga.Celle
            Dim CEL As New Dictionary(Of String, Object)

            CEL.Add("W", c.Riga.LA.ColumnStyles(c.IndiceColonna).Width)
            CEL.Add("S", c.Riga.LA.ColumnStyles(c.IndiceColonna).SizeType)
            ' Colours go through NT.COLORE here, and the loader calls NT.COLORE with the stored
            ' integer to get them back.
            CEL.Add("CO", NT.COLORE(c.ColoreSfondo))
            Dim controlli As New List(Of Object)
            For Each controllo As IECampo In c.Controlli
                If TypeOf controllo Is CECampo Then
                    Dim CMP As New Dictionary(Of String, Object)
                    CMP.Add("NC", controllo.Campo.NomeCampo)
                    CMP.Add("ET", controllo.Etichetta)
                    CMP.Add("LE", controllo.LEtichetta)
                    CMP.Add("EC", DirectCast(controllo, CECampo).EtichettaCentrata)
                    CMP.Add("HE", controllo.AltezzaControllo)
                    CMP.Add("CTE", NT.COLORE(controllo.ColoreEtichetta))
                    CMP.Add("CSE", NT.COLORE(controllo.ColoreSfondoEtichetta))
                    CMP.Add("CTC", NT.COLORE(controllo.ColoreCampo))
                    CMP.Add("CSC", NT.COLORE(controllo.ColoreSfondoCampo))
                    CMP.Add("CBO", NT.COLORE(controllo.BordoCampo))
                    CMP.Add("FE", NT.CARATTERE(controllo.FontEtichetta))
                    CMP.Add("FC", NT.CARATTERE(controllo.FontCampo))
                    controlli.Add(CMP)
                ElseIf TypeOf controllo Is CEEtichetta Then
                    Dim CMP As New Dictionary(Of String, Object)
                    CMP.Add("NCE", "*E")
                    CMP.Add("ET", controllo.Etichetta)
                    CMP.Add("LE", controllo.LEtichetta)
                    CMP.Add("HE", controllo.AltezzaControllo)
                    CMP.Add("CTE", NT.COLORE(controllo.ColoreEtichetta))
                    CMP.Add("CSE", NT.COLORE(controllo.ColoreSfondoEtichetta))
                    CMP.Add("CTC", NT.COLORE(controllo.ColoreCampo))
                    CMP.Add("CSC", NT.COLORE(controllo.ColoreSfondoCampo))
                    CMP.Add("CBO", NT.COLORE(controllo.BordoCampo))
                    CMP.Add("FE", NT.CARATTERE(controllo.FontEtichetta))
                    CMP.Add("FC", NT.CARATTERE(controllo.FontCampo))
                    controlli.Add(CMP)
                ElseIf TypeOf controllo Is CETabella Then
                    Dim ta As CETabella = controllo
                    Dim tab As New Dictionary(Of String, Object)
                    tab.Add("NTA", ta.NomeTabella)
                    tab.Add("HE", ta.AltezzaControllo)
                    ' PTA holds the grid settings from NT.EstraiParametriTabellaSchema, passed to
                    ' ApplicaParametri on reload.
                    tab.Add("PTA", NT.EstraiParametriTabellaSchema(ta.VistaGriglia))
                    controlli.Add(tab)
                    If Not IsNothing(ta.RigaTabella) Then
                        DB.SalvaRigaTabella(NT.Sistema, ta.RigaTabella, Errore)
                    End If
                End If
            Next
            CEL.Add("CA", controlli)
            celle.Add(CEL)
        Next
        RigaDati.Add("C", celle)
        Return RigaDati
    End Function
End Class
