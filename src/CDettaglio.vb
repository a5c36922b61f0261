' Builds and runs a record detail view. The view is a tabbed layout described by a JSON schema,
' holding controls for the fields the schema places and grids for linked tables. Extra pages can
' hold suspended documents, additional data, split tables, history, a cloud log and external
' plug-in panels. Setting TabellaDB, directly or through NomeTabella, prepares the field
' dictionary ElencoCampi, expressions, triggers and plug-ins. Setting GGUIDSchema then loads the
' schema and lays out the head, footer and tab rows, matching fields in ElencoCampi. Setting GGUID
' passes the view to DB.CaricaDettaglio and runs the table's scripts; grid column changes are
' written back into CorpoSchema and saved when the view closes.
Imports DevExpress.XtraEditors
Imports DevExpress.XtraTab
Imports System.IO
Imports DevExpress.Spreadsheet
Imports DevExpress.XtraRichEdit
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports System.Reflection
Imports DevExpress.XtraBars.Navigation
''' <summary>
''' State lives in the private fields behind the IDettaglio properties. The rows, cells, field
''' controls and grids this class creates all receive this instance through their Dettaglio
''' property, and field controls share the same ElencoCampi dictionary object.
''' </summary>
Class CDettaglio
    Implements IDettaglio

    ''' <summary>
    ''' One schema tab page and its nesting: the XtraTabPage holds a scrollable control, which holds
    ''' a single-column TableLayoutPanel stacking the CRiga rows. Righe keeps the rows in creation
    ''' order. AggiungiTab creates and wires all of these, and GGUIDSchema sets AScorrimento from
    ''' the page's AS value.
    ''' </summary>
    Friend Class CTab
        Public Tab As XtraTabPage
        Public Scrol As XtraScrollableControl
        Public LA As TableLayoutPanel
        Public Righe As List(Of CRiga)
        Public AScorrimento As Boolean
    End Class

    Private _TABRipartitore As XtraTabPage = Nothing
    Private _ListaPannelli As New List(Of IPanelE)
    Private _BloccaSalvataggioPerScript As Boolean = False
    Private _IconaBianca As Image = Nothing
    Public Property TABRipartitore As XtraTabPage Implements IDettaglio.TABRipartitore
        Get
            Return _TABRipartitore
        End Get
        Set(value As XtraTabPage)
            _TABRipartitore = value
        End Set
    End Property

    ''' <summary>
    ''' Reads back the save button's Enabled state. Setting it also recolours the button, steel blue
    ''' when enabled and silver when disabled, so colour and state always change together.
    ''' </summary>
    Public Property AbilitaSalva As Boolean Implements IDettaglio.AbilitaSalva
        Get
            Return SimpleButton4.Enabled
        End Get
        Set(value As Boolean)
            If value Then
                SimpleButton4.Appearance.BackColor = Color.SteelBlue
            Else
                SimpleButton4.Appearance.BackColor = Color.Silver
            End If
            SimpleButton4.Enabled = value
        End Set
    End Property
    ''' <summary>
    ''' Same pattern as AbilitaSalva, for the actions button: green when enabled, silver when
    ''' disabled.
    ''' </summary>
    Public Property AbilitaAzioni As Boolean Implements IDettaglio.AbilitaAzioni
        Get
            Return SimpleButton1.Enabled
        End Get
        Set(value As Boolean)
            If value Then
                SimpleButton1.Appearance.BackColor = Color.MediumSeaGreen
            Else
                SimpleButton1.Appearance.BackColor = Color.Silver
            End If
            SimpleButton1.Enabled = value
        End Set
    End Property

    Public Sub VisualizzaErrore(Messaggio As String) Implements IDettaglio.VisualizzaErrore
        FM.VisualizzaErrore(Messaggio)
    End Sub
    Public Sub VisualizzaConferma(Messaggio As String) Implements IDettaglio.VisualizzaConferma
        FM.VisualizzaConferma(Messaggio)
    End Sub
    Public Sub VisualizzaWarning(Messaggio As String) Implements IDettaglio.VisualizzaWarning
        FM.VisualizzaWarning(Messaggio)
    End Sub
    Public Property Cursore As Cursor Implements IDettaglio.Cursore
        Get
            Return Me.Cursor
        End Get
        Set(value As Cursor)
            Me.Cursor = value
        End Set
    End Property
    ''' <summary>
    ''' Returns Nothing when RicostruisciRiga built no linked grid under that name. Otherwise the
    ''' new row comes from that CTabella's AggiungiRiga, called with False.
    ''' </summary>
    Public Function AggiungiRigaTabellaAggiuntiva(NomeTabella As String) As DataRow Implements IDettaglio.AggiungiRigaTabellaAggiuntiva
        If Not TabelleAggiuntive.ContainsKey(NomeTabella) Then
            Return Nothing
        End If
        Return TabelleAggiuntive.Item(NomeTabella).AggiungiRiga(False)
    End Function

    Public Property ListaPannelli As List(Of IPanelE) Implements IDettaglio.ListaPannelli
        Get
            Return _ListaPannelli
        End Get
        Set(value As List(Of IPanelE))
            _ListaPannelli = value
        End Set
    End Property
    ''' <summary>
    ''' Indexed by field name. Unknown names read as Nothing and writes to them are ignored. The
    ''' getter reads the field's default indexed value with the False argument.
    ''' </summary>
    Public Property ValoreCampo(NomeCampo As String) As Object
        Get
            If ElencoCampi.ContainsKey(NomeCampo) Then
                Return ElencoCampi(NomeCampo)(False)
            End If
            Return Nothing
        End Get
        Set(value As Object)
            ' Order matters. The current value is copied to ValoreCampoOLD before the new one is
            ' written. The control, if the field has one, is then refreshed from the stored value,
            ' not from the raw argument. Last, CambioValoreCampo forwards the field to
            ' NT.CambioValoreCampoDettaglio.
            If ElencoCampi.ContainsKey(NomeCampo) Then
                ElencoCampi(NomeCampo).ValoreCampoOLD = ElencoCampi(NomeCampo)(False)
                ElencoCampi(NomeCampo).ValoreCampo(True) = value
                If Not IsNothing(ElencoCampi(NomeCampo).Controllo) Then ElencoCampi(NomeCampo).Controllo.ValoreCampo(True) = ElencoCampi(NomeCampo)(False)
                CambioValoreCampo(ElencoCampi(NomeCampo))
            End If
        End Set
    End Property
    Public Property BloccaSalvataggioPerScript As Boolean Implements IDettaglio.BloccaSalvataggioPerScript
        Get
            Return _BloccaSalvataggioPerScript
        End Get

        Set(value As Boolean)
            _BloccaSalvataggioPerScript = value
        End Set
    End Property

    ''' <summary>
    ''' Returns False whenever the TabellaDB setter created no UTA control; otherwise it reports
    ''' that control's MODATT.
    ''' </summary>
    Public Function MODATTUTA() As Boolean Implements IDettaglio.MODATTUTA
        If Not IsNothing(_ControlloUTA) Then
            Return _ControlloUTA.MODATT
        End If
        Return False
    End Function

    Public Sub CambioValoreRepository(sender As Object, e As EventArgs) Implements IDettaglio.CambioValoreRepository
    End Sub
    Public Property IconaBianca As Image Implements IDettaglio.IconaBianca
        Get
            Return _IconaBianca
        End Get
        Set(value As Image)
            _IconaBianca = value
        End Set
    End Property

    Public ReadOnly Property ControlloPromemoria As CPromemoria Implements IDettaglio.ControlloPromemoria
        Get
            Return CPromemoria1
        End Get
    End Property
    Private _BloccaPromemoria As Boolean = False
    Public Property BloccaPromemoria As Boolean Implements IDettaglio.BloccaPromemoria
        Get
            Return _BloccaPromemoria
        End Get
        Set(value As Boolean)
            _BloccaPromemoria = value
        End Set
    End Property
    ''' <summary>
    ''' Each entry is {mailname, gguid, mailwindows} taken from so_mails. GGUIDSchema rebuilds it
    ''' for every table except info.
    ''' </summary>
    Private _ElencoTemplateMail As New List(Of Object())
    Public Property ElencoTemplateMail As List(Of Object()) Implements IDettaglio.ElencoTemplateMail
        Get
            Return _ElencoTemplateMail
        End Get
        Set(value As List(Of Object()))
            _ElencoTemplateMail = value
        End Set
    End Property
    Private _ElencoMail As New List(Of String)
    Public Property ElencoMail As List(Of String) Implements IDettaglio.ElencoMail
        Get
            Return _ElencoMail
        End Get
        Set(value As List(Of String))
            _ElencoMail = value
        End Set
    End Property
    Private _Ripartitori As New List(Of CLRipartitore)
    Public Property Ripartitori As List(Of CLRipartitore) Implements IDettaglio.Ripartitori
        Get
            Return _Ripartitori
        End Get
        Set(value As List(Of CLRipartitore))
            _Ripartitori = value
        End Set
    End Property
    Private _Storico As CStorico = Nothing
    Public Property Storico As CStorico Implements IDettaglio.Storico
        Get
            Return _Storico
        End Get
        Set(value As CStorico)
            _Storico = value
        End Set
    End Property
    Private _DocumentiInSospeso As CDocumentiSospeso = Nothing
    Public Property DocumentiInSospeso As CDocumentiSospeso Implements IDettaglio.DocumentiInSospeso
        Get
            Return _DocumentiInSospeso
        End Get
        Set(value As CDocumentiSospeso)
            _DocumentiInSospeso = value
        End Set
    End Property
    ''' <summary>
    ''' Names of the fields flagged NoDuplicabile, rebuilt on each TabellaDB assignment.
    ''' </summary>
    Private _CampiNONDuplicabili As New List(Of String)
    Public Property CampiNONDuplicabili As List(Of String) Implements IDettaglio.CampiNONDuplicabili
        Get
            Return _CampiNONDuplicabili
        End Get
        Set(value As List(Of String))
            _CampiNONDuplicabili = value
        End Set
    End Property
    Private _EspressioniDiverse As Boolean = False
    Public Property EspressioniDiverse As Boolean Implements IDettaglio.EspressioniDiverse
        Get
            Return _EspressioniDiverse
        End Get
        Set(value As Boolean)
            _EspressioniDiverse = value
        End Set
    End Property
    Private _FORMD As FDettaglioA = Nothing
    Public Property FORMD As FDettaglioA Implements IDettaglio.FORMD
        Get
            Return _FORMD
        End Get
        Set(value As FDettaglioA)
            _FORMD = value
        End Set
    End Property
    ''' <summary>
    ''' Pairs of {newlabel, tablename}, filled by the TabellaDB setter from the duplications_tables
    ''' parameter.
    ''' </summary>
    Private _TabelleDuplicazioni As New List(Of Object())
    Public Property TabelleDuplicazioni As List(Of Object()) Implements IDettaglio.TabelleDuplicazioni
        Get
            Return _TabelleDuplicazioni
        End Get
        Set(value As List(Of Object()))
            _TabelleDuplicazioni = value
        End Set
    End Property
    ''' <summary>
    ''' Toggles column 1 of LAPR. A width of exactly 250 collapses it to 0. Any other width, such as
    ''' the 0 set in the constructor, opens it to 250.
    ''' </summary>
    Public Sub VisualizzaPromemoria() Implements IDettaglio.VisualizzaPromemoria
        If LAPR.ColumnStyles(1).Width = 250 Then
            LAPR.ColumnStyles(1).Width = 0
        Else
            LAPR.ColumnStyles(1).Width = 250
        End If
    End Sub
    Private _Editabile As Boolean = True
    Public Property Editabile As Boolean Implements IDettaglio.Editabile
        Get
            Return _Editabile
        End Get
        Set(value As Boolean)
            _Editabile = value
            ' Only a change to False acts on the UI: it greys and disables the save button and
            ' locks the UTA control, every linked grid and every field control already created.
            ' Setting True only records the flag and re-enables nothing.
            If Not _Editabile Then
                SimpleButton4.Appearance.BackColor = Color.Silver
                SimpleButton4.Enabled = False
                If Not IsNothing(_ControlloUTA) Then _ControlloUTA.Editabile = False

                Dim ChiaviTabelle As List(Of String) = New List(Of String)(_TabelleAggiuntive.Keys)
                For Each Chiave As String In ChiaviTabelle
                    _TabelleAggiuntive.Item(Chiave).Editabile = False
                Next
                ' Goes through _TabellaDB, so TabellaDB must already be set. Fields whose
                ' Controllo is still Nothing are skipped.
                For Each Campo As String In _TabellaDB.ListaCampi
                    Dim cCampo As CDati.CCampo = _TabellaDB.Campi.Item(Campo)
                    If Not IsNothing(cCampo.Controllo) Then cCampo.Controllo.Editabile = False
                Next
            End If
        End Set
    End Property

    Private _ControlloUTA As IUTA = Nothing
    Public Property ControlloUTA As IUTA Implements IDettaglio.ControlloUTA
        Get
            Return _ControlloUTA
        End Get
        Set(value As IUTA)
            _ControlloUTA = value
        End Set
    End Property

    ''' <summary>
    ''' Runs when a linked grid reports that its columns were reordered. It walks the schema in a
    ''' fixed order: the HEAD row, then the FOOTER row, then each TAB page's rows. It looks for the
    ''' first control entry whose NTA equals the grid's table name. That entry's PTA is replaced
    ''' with the grid's current layout from NT.EstraiParametriTabellaSchema, and SchemaModificato is
    ''' set so ChiudiDettaglio saves the schema. The search then stops. Nothing happens while
    ''' BloccoRiordinoColonne is set, and any exception is caught and ignored.
    ''' </summary>
    Public Sub ColonneRiordinate(Tabella As CTabella)
        If BloccoRiordinoColonne Then Exit Sub
        Try
            ' HEAD and FOOTER each hold one row object R, whose C array lists its cells; each
            ' cell's CA array lists its controls. The casts work because Json.NET turns nested
            ' objects inside a Dictionary(Of String, Object) into JObject and JArray.
            Dim riga As JArray = CType(CType(CType(CorpoSchema("HEAD"), JObject)("R"), JObject)("C"), JArray)
            For Each cella As JObject In riga
                Dim array As JArray = cella("CA")
                For Each control As JObject In array
                    If Not IsNothing(control("NTA")) AndAlso control("NTA").ToString = Tabella.NomeTabella Then
                        control.Remove("PTA")
                        ' Serialising and parsing again turns the object returned by
                        ' EstraiParametriTabellaSchema into a JToken that can sit inside the
                        ' schema tree.
                        Dim stringa As String = JsonConvert.SerializeObject(NT.EstraiParametriTabellaSchema(Tabella.VistaGriglia))
                        control.Add("PTA", JsonConvert.DeserializeObject(Of JToken)(stringa))
                        SchemaModificato = True
                        Exit Sub
                    End If
                Next
            Next

            Dim righeFondo As JArray = CType(CType(CType(CorpoSchema("FOOTER"), JObject)("R"), JObject)("C"), JArray)
            For Each cella As JObject In righeFondo
                Dim array As JArray = cella("CA")
                For Each control As JObject In array
                    If Not IsNothing(control("NTA")) AndAlso control("NTA").ToString = Tabella.NomeTabella Then
                        control.Remove("PTA")
                        Dim stringa As String = JsonConvert.SerializeObject(NT.EstraiParametriTabellaSchema(Tabella.VistaGriglia))
                        control.Add("PTA", JsonConvert.DeserializeObject(Of JToken)(stringa))
                        SchemaModificato = True
                        Exit Sub
                    End If
                Next
            Next

            ' TAB differs from HEAD and FOOTER: it is an array of pages, each page has an array R
            ' of rows, and each row has its own C cell array.
            Dim tab As JArray = CorpoSchema("TAB")
            For Each pagina As JObject In tab
                Dim righe As JArray = pagina("R")
                For Each rigaTab As JObject In righe
                    Dim colonne As JArray = rigaTab("C")
                    For Each cella As JObject In colonne
                        Dim array As JArray = cella("CA")
                        For Each control As JObject In array
                            If Not IsNothing(control("NTA")) AndAlso control("NTA").ToString = Tabella.NomeTabella Then
                                control.Remove("PTA")
                                Dim stringa As String = JsonConvert.SerializeObject(NT.EstraiParametriTabellaSchema(Tabella.VistaGriglia))
                                control.Add("PTA", JsonConvert.DeserializeObject(Of JToken)(stringa))
                                SchemaModificato = True
                                Exit Sub
                            End If
                        Next
                    Next
                Next
            Next
        Catch ex As Exception

        End Try
    End Sub
    Private Function AggiungiRiga(Tab As CTab, IndiceRiga As Integer, Altezza As Integer, TipoDimensione As SizeType, ByRef errore As CPocketSell.CErrore) As CRiga
        errore.Reset()
        Try
            Dim IndiceNuovaRiga As Integer = 0
            IndiceNuovaRiga = Tab.LA.RowStyles.Add(New RowStyle(TipoDimensione, Altezza))
            Tab.LA.RowCount += 1
            Tab.LA.RowStyles(IndiceNuovaRiga).Height = Altezza
            Dim nuovariga As New CRiga
            nuovariga.LAPadre = Tab.LA
            nuovariga.Dettaglio = Me
            nuovariga.Margin = New Padding(0, 0, 0, 0)
            nuovariga.IndiceRiga = IndiceRiga
            nuovariga.TABPadre = Tab
            nuovariga.Inizializza()
            Tab.Righe.Add(nuovariga)
            Tab.LA.Controls.Add(nuovariga, 0, IndiceRiga)
            nuovariga.Dock = DockStyle.Fill
            nuovariga.BackColor = Color.IndianRed
            For i As Integer = 0 To Tab.LA.RowCount - 1
                Dim ctrl As Control = Tab.LA.GetControlFromPosition(0, i)
                If Not IsNothing(ctrl) Then
                    CType(ctrl, CRiga).IndiceRiga = i
                    Tab.LA.SetRow(ctrl, i)
                End If
            Next
            Return nuovariga
        Catch ex As Exception
            errore.CodiceErrore = "E176"
            errore.MessaggioErrore = ex.Message
            Return Nothing
        End Try
    End Function
    Private _GGUIDSchema As String = ""
    ''' <summary>
    ''' Loads the layout schema with this gguid from so_schemes and rebuilds the view from it. It
    ''' relies on two earlier steps. The constructor's main tab and first row are reused by the
    ''' first schema page and by each page's first row. TabellaDB supplies the ElencoCampi entries
    ''' that NC entries are matched against, plus the Editabile flag and Parametri that drive the
    ''' extra pages. _GGUIDSchema is stored only after the JSON parses, and ChiudiDettaglio later
    ''' writes back to that row.
    ''' </summary>
    Public Property GGUIDSchema As String
        Get
            Return _GGUIDSchema
        End Get
        Set(value As String)
            BloccoRiordinoColonne = True 'per prevenire che si riordinino tutte le colonne mentre si stanno aggiungendo
            Try
                ' Only a row with eli=0 is used. When none is found an error is shown and nothing
                ' is built.
                Dim TS As DataTable = NT.Sistema.Tabella("SELECT schemetable FROM so_schemes WHERE gguid='" & NT.CONVAP(value) & "' AND eli=0")
                If TS.Rows.Count = 0 Then
                    FM.VisualizzaErrore(NT.TR(""))
                    Exit Property
                End If
                ' The schemetable column holds the JSON. NS becomes the caption, NT the lowercase
                ' table name, and TTAB decides whether tab headers are shown.
                CorpoSchema = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(TS.Rows(0)("schemetable"))
                If IsNothing(CorpoSchema) Then Exit Property
                _GGUIDSchema = value
                ' The tab control stays hidden until all schema pages are built and is shown again
                ' after the page loop.
                ContenitoreTAB.Visible = False
                LabelControl1.Text = CorpoSchema("NS").ToString
                _NomeTabella = LCase(CorpoSchema("NT").ToString)
                If CorpoSchema("TTAB") = True Then
                    ContenitoreTAB.ShowTabHeader = DevExpress.Utils.DefaultBoolean.True
                Else
                    ContenitoreTAB.ShowTabHeader = DevExpress.Utils.DefaultBoolean.False
                    ContenitoreTAB.BorderStylePage = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
                    ContenitoreTAB.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
                End If

                Dim head As JObject = CorpoSchema("HEAD")
                ' Row 2 of LA takes HEAD.H, and the top margin of ContenitoreTAB follows from it.
                ' The margin is 0 when H is 0, 30 when tab headers show (TTAB true or still
                ' Default), and 0 otherwise. For example, H = 40 with TTAB true gives a top margin
                ' of 30.
                LA.RowStyles(2).Height = head("H").ToObject(Of Integer)
                If head("H").ToObject(Of Integer) = 0 Then
                    ContenitoreTAB.Margin = New Padding(ContenitoreTAB.Margin.Left, 0, ContenitoreTAB.Margin.Right, ContenitoreTAB.Margin.Bottom)
                ElseIf ContenitoreTAB.ShowTabHeader = DevExpress.Utils.DefaultBoolean.True Or ContenitoreTAB.ShowTabHeader = DevExpress.Utils.DefaultBoolean.Default Then
                    ContenitoreTAB.Margin = New Padding(ContenitoreTAB.Margin.Left, 30, ContenitoreTAB.Margin.Right, ContenitoreTAB.Margin.Bottom)
                Else
                    ContenitoreTAB.Margin = New Padding(ContenitoreTAB.Margin.Left, 0, ContenitoreTAB.Margin.Right, ContenitoreTAB.Margin.Bottom)
                End If
                Dim riga As JArray = CType(CType(head("R"), JObject)("C"), JArray)
                If RicostruisciRiga(RigaTesta, riga, Errore) = False Then
                    FM.VisualizzaErrore(Errore.MessaggioErrore)
                    Exit Property
                End If
                ' RicostruisciRiga paints every cell with the window background, so header cells
                ' are repainted white afterwards.
                For Each cella In RigaTesta.Celle
                    cella.ColoreSfondo = Color.White
                Next
                Dim footer As JObject = CorpoSchema("FOOTER")
                ' Row 4 of LA takes FOOTER.H. When H is 0, both the top and bottom margins become
                ' 0. With tab headers shown, the bottom becomes 15 and the top from the header
                ' step is kept. Otherwise the top becomes 15 and the bottom 0; for example, H = 40
                ' with TTAB false gives top 15 and bottom 0.
                LA.RowStyles(4).Height = footer("H").ToObject(Of Integer)
                If footer("H").ToObject(Of Integer) = 0 Then
                    ContenitoreTAB.Margin = New Padding(ContenitoreTAB.Margin.Left, 0, ContenitoreTAB.Margin.Right, 0)
                ElseIf ContenitoreTAB.ShowTabHeader = DevExpress.Utils.DefaultBoolean.True Or ContenitoreTAB.ShowTabHeader = DevExpress.Utils.DefaultBoolean.Default Then
                    ContenitoreTAB.Margin = New Padding(ContenitoreTAB.Margin.Left, ContenitoreTAB.Margin.Top, ContenitoreTAB.Margin.Right, 15)
                Else
                    ContenitoreTAB.Margin = New Padding(ContenitoreTAB.Margin.Left, 15, ContenitoreTAB.Margin.Right, 0)
                End If

                Dim righeFondo As JArray = CType(CType(footer("R"), JObject)("C"), JArray)
                If RicostruisciRiga(RigaFondo, righeFondo, Errore) = False Then
                    FM.VisualizzaErrore(Errore.MessaggioErrore)
                    Exit Property
                End If
                ' Footer cells are repainted white for the same reason as the header cells.
                For Each cella In RigaFondo.Celle
                    cella.ColoreSfondo = Color.White
                Next
                ' The first schema page reuses ElencoTAB(0), the main page from the constructor,
                ' and renames it. Each further page comes from AggiungiTab, which already holds
                ' one empty row. Likewise the first row of every page reuses Righe(0). Each
                ' further row first gets a 100% RowStyle, whose index becomes the row position
                ' passed to CreaRiga.
                Dim CorpoTab As JArray = CorpoSchema("TAB"), primo As Boolean = True
                Dim primariga As Boolean = True
                For Each tab As JObject In CorpoTab
                    Dim NuovoTab As CTab = Nothing
                    If primo Then
                        NuovoTab = ElencoTAB.Item(0)
                        NuovoTab.Tab.Text = tab("N").ToString
                        NuovoTab.AScorrimento = tab("AS")
                        primo = False
                    Else
                        NuovoTab = AggiungiTab(tab("N").ToString, tab("AS"), Errore)
                    End If
                    primariga = True
                    Dim righe As JArray = tab("R")
                    For Each rigaTab As JObject In righe
                        Dim nuovariga As CRiga = Nothing
                        If primariga Then
                            nuovariga = NuovoTab.Righe.Item(0)
                            primariga = False
                        Else
                            Dim numriga As Integer = NuovoTab.LA.RowStyles.Add(New RowStyle(SizeType.Percent, 100))
                            nuovariga = CreaRiga(NuovoTab, numriga, Errore)
                            If IsNothing(nuovariga) Then
                                FM.VisualizzaErrore(Errore.MessaggioErrore)
                                Exit Property
                            End If
                        End If
                        ' Row height and size type come from the row's H and S; S is an integer
                        ' converted to SizeType.
                        NuovoTab.LA.RowStyles(nuovariga.IndiceRiga).Height = rigaTab("H").ToObject(Of Integer)
                        NuovoTab.LA.RowStyles(nuovariga.IndiceRiga).SizeType = rigaTab("S").ToObject(Of Integer)
                        If RicostruisciRiga(nuovariga, rigaTab("C"), Errore) = False Then
                            FM.VisualizzaErrore(Errore.MessaggioErrore)
                            Exit Property
                        End If
                    Next
                Next
                ContenitoreTAB.Visible = True
                ' Column-reorder write-back is turned on again only here, after every schema page
                ' exists.
                BloccoRiordinoColonne = False

                ' Runs after the layout, so the grids just added to TabelleAggiuntive are included
                ' when the table is not editable.
                Editabile = NT.NPER(_TabellaDB.Editabile)
                ' Row 5 of LA is collapsed when the TabellaDB setter created no UTA control.
                If IsNothing(ControlloUTA) Then LA.RowStyles(5).Height = 0

                ' The suspended-documents page is added only when DIS is a non-empty array and
                ' either NT.Sistema.VersionePRO or NT.SuperU is true. Adding it also forces tab
                ' headers on.
                If TabellaDB.Parametri.ContainsKey("DIS") AndAlso CType(TabellaDB.Parametri("DIS"), JArray).Count > 0 AndAlso (NT.Sistema.VersionePRO Or NT.SuperU) Then
                    ContenitoreTAB.ShowTabHeader = DevExpress.Utils.DefaultBoolean.True
                    Dim pagina As XtraTabPage = ContenitoreTAB.TabPages.Add(NT.TR("DOCUMENTSOSPEND"))
                    pagina.BackColor = NT.ColoreSfondoFinestre
                    DocumentiInSospeso = New CDocumentiSospeso
                    DocumentiInSospeso.Margin = New Padding(0)
                    pagina.Controls.Add(DocumentiInSospeso)
                    DocumentiInSospeso.Dock = DockStyle.Fill
                    DocumentiInSospeso.Dettaglio = Me
                    If IsNothing(DocumentiInSospeso) Then ContenitoreTAB.TabPages.Remove(pagina)
                End If

                ' Selects this table's non-system fields whose panel is the translated
                ' ADDITIONALDATA name and whose ind is not -10, in ind order. If any exist they
                ' get their own page. Only fields present in ElencoCampi that have no control yet
                ' are added, so fields the schema already placed are skipped.
                Dim tipi As DataTable = NT.Sistema.Tabella("SELECT * FROM so_fields WHERE ind<>-10 AND tablename='" & NT.CONVAP(_NomeTabella) & "' and ofsystem=0 and panel='" & NT.CONVAP(NT.TR("ADDITIONALDATA")) & "' ORDER BY ind")
                If tipi.Rows.Count > 0 Then
                    ContenitoreTAB.ShowTabHeader = DevExpress.Utils.DefaultBoolean.True
                    Dim pagina As XtraTabPage = ContenitoreTAB.TabPages.Add(NT.TR("ADDITIONALDATA"))
                    Dim pan As New CSezioneMobile
                    pan.Contenitore.BackColor = NT.ColoreSfondoFinestre
                    pan.Pannello = NT.TR("ADDITIONALDATA")
                    pan.Dettaglio = Me
                    pan.ElencoCampi = _ElencoCampi
                    pan.PaginaTAB = pagina
                    pan.Dock = DockStyle.Fill
                    pan.PaginaTAB.Controls.Add(pan)
                    For Each tipo As DataRow In tipi.Rows
                        Dim cCampo As CDati.CCampoControllo
                        If _ElencoCampi.ContainsKey(tipo("fieldname")) Then
                            cCampo = _ElencoCampi(tipo("fieldname"))
                            If IsNothing(cCampo.Controllo) Then pan.AggiungiControlloCampo(cCampo, NT.Sistema, Errore)
                        End If
                    Next
                End If

                ' Each SPLIT entry with DAT.A = 1, whose DAT.TAA table is in
                ' NT.Sistema.ListaTabelle, gets a page holding a CLRipartitore set up from the
                ' whole entry. _TABRipartitore ends up pointing at the last such page, while
                ' Ripartitori keeps all of them.
                If TabellaDB.Parametri.ContainsKey("SPLIT") Then
                    Dim lista As JArray = TabellaDB.Parametri("SPLIT")
                    For Each sotto As JObject In lista
                        Dim DAT As JObject = sotto("DAT")
                        If DAT("A").ToObject(Of Integer) = 1 And NT.Sistema.ListaTabelle.Contains(DAT("TAA").ToString) Then
                            _TABRipartitore = ContenitoreTAB.TabPages.Add(sotto("DES").ToString)
                            _TABRipartitore.BackColor = NT.ColoreSfondoFinestre
                            Dim LL As New CLRipartitore
                            LL.Margin = New Padding(0)
                            _TABRipartitore.Controls.Add(LL)
                            LL.Dock = DockStyle.Fill
                            LL.Struttura = sotto
                            LL.Dettaglio = Me
                            _Ripartitori.Add(LL)
                        End If
                    Next
                End If

                ' Every table except info gets a history page. The mail template list is rebuilt
                ' at the same time from this table's so_mails rows with eli=0, in mailname order,
                ' keeping only rows whose displayable flag passes NT.NPER.
                If TabellaDB.NomeTabella <> "info" Then
                    ContenitoreTAB.ShowTabHeader = DevExpress.Utils.DefaultBoolean.True
                    Dim pagina As XtraTabPage = ContenitoreTAB.TabPages.Add(NT.TR("HISTORIC"))
                    Storico = New CStorico
                    Storico.BackColor = NT.ColoreSfondoFinestre
                    Storico.Inizializza()
                    pagina.Controls.Add(Storico)
                    Storico.Dock = DockStyle.Fill
                    Storico.Dettaglio = Me
                    ElencoTemplateMail.Clear()
                    Dim RS As DataTable = NT.Sistema.Tabella("SELECT * FROM so_mails WHERE tablename='" & NT.CONVAP(TabellaDB.NomeTabella) & "' AND eli=0 ORDER by mailname")
                    For Each R As DataRow In RS.Rows
                        If NT.NPER(R("displayable")) Then ElencoTemplateMail.Add({R("mailname"), R("gguid"), R("mailwindows")})
                    Next
                End If
                ' A cloud log page is added last, only when NT.Sistema exists and reports Cloud.
                If Not IsNothing(NT.Sistema) Then
                    If NT.Sistema.Cloud Then
                        Dim TabCloudLog As XtraTabPage = ContenitoreTAB.TabPages.Add("Log Cloud")
                        Dim ctrlLOG As New CLogCloud
                        ctrlLOG.Inizializza()
                        ctrlLOG.BackColor = NT.ColoreSfondoFinestre
                        TabCloudLog.Controls.Add(ctrlLOG)
                        ctrlLOG.Dock = DockStyle.Fill
                        ctrlLOG.Dettaglio = Me
                    End If
                End If
            Catch ex As Exception
                ' An exception stops the build partway through and shows its message. Pages added
                ' before it stay in ContenitoreTAB.
                FM.VisualizzaErrore(ex.Message)
            End Try
        End Set
    End Property
    Public Property Aggancio As System.Windows.Forms.DockStyle Implements IDettaglio.Aggancio
        Get
            Return Me.Dock
        End Get
        Set(value As System.Windows.Forms.DockStyle)
            Me.Dock = value
        End Set
    End Property
    Private _BLOCCAMODATT As Boolean = False
    Public Property BLOCCAMODATT As Boolean Implements IDettaglio.BLOCCAMODATT
        Get
            Return _BLOCCAMODATT
        End Get
        Set(value As Boolean)
            _BLOCCAMODATT = value
        End Set
    End Property
    Private _ChiaviEspressioni As New Dictionary(Of String, Object)
    Public Property ChiaviEspressioni As Dictionary(Of String, Object) Implements IDettaglio.ChiaviEspressioni
        Get
            Return _ChiaviEspressioni
        End Get

        Set(value As Dictionary(Of String, Object))
            _ChiaviEspressioni = value
        End Set
    End Property
    Private _ChiaviTrigger As New Dictionary(Of String, Object)
    Public Property ChiaviTrigger As Dictionary(Of String, Object) Implements IDettaglio.ChiaviTrigger
        Get
            Return _ChiaviTrigger
        End Get

        Set(value As Dictionary(Of String, Object))
            _ChiaviTrigger = value
        End Set
    End Property
    Private _CampiElenchiUtenti As New List(Of String)
    Public Property CampiElenchiUtenti As List(Of String) Implements IDettaglio.CampiElenchiUtenti
        Get
            Return _CampiElenchiUtenti
        End Get

        Set(value As List(Of String))
            _CampiElenchiUtenti = value
        End Set
    End Property
    Private _Contatori As New List(Of String)
    Public Property Contatori As List(Of String) Implements IDettaglio.Contatori
        Get
            Return _Contatori
        End Get

        Set(value As List(Of String))
            _Contatori = value
        End Set
    End Property
    ''' <summary>
    ''' Field name to field-and-control map. Each TabellaDB assignment replaces it, and the same
    ''' object is handed to every field control and to the additional-data section.
    ''' </summary>
    Private _ElencoCampi As New Dictionary(Of String, CDati.CCampoControllo)
    Public Property ElencoCampi As Dictionary(Of String, CDati.CCampoControllo) Implements IDettaglio.ElencoCampi
        Get
            Return _ElencoCampi
        End Get
        Set(value As Dictionary(Of String, CDati.CCampoControllo))
            _ElencoCampi = value
        End Set
    End Property
    Private _ElencoTEMPFile As New Dictionary(Of String, CDati.CTEMPFile)
    Public Property ElencoTEMPFile As Dictionary(Of String, CDati.CTEMPFile) Implements IDettaglio.ElencoTEMPFile
        Get
            Return _ElencoTEMPFile
        End Get
        Set(value As Dictionary(Of String, CDati.CTEMPFile))
            _ElencoTEMPFile = value
        End Set
    End Property
    Private _Espressioni As New List(Of JObject)
    Public Property Espressioni As List(Of JObject) Implements IDettaglio.Espressioni
        Get
            Return _Espressioni
        End Get
        Set(value As List(Of JObject))
            _Espressioni = value
        End Set
    End Property
    ''' <summary>
    ''' Keeps the caption, the owning form's title and the menu item text the same. The form and
    ''' menu item are updated only when they are set.
    ''' </summary>
    Public Property Etichetta As String Implements IDettaglio.Etichetta
        Get
            Return LabelControl1.Text
        End Get
        Set(value As String)
            LabelControl1.Text = value
            If Not IsNothing(_FORMD) Then
                FORMD.Text = value
            End If
            If Not IsNothing(_VoceMenu) Then
                _VoceMenu.Text = value
            End If
        End Set
    End Property
    Private _GGUID As String = ""
    Public Property GGUID As String Implements IDettaglio.GGUID
        Get
            Return _GGUID
        End Get
        Set(value As String)
            ' Stores the id, passes this view to DB.CaricaDettaglio and then runs the table's
            ' scripts. An empty id selects the key "<table>-1" and any other id "<table>-2". For
            ' table orders with an empty id, IndiceScript("orders-1") runs first, then every LUA
            ' script in IndiceScriptLUA("orders-1"). Each LUA script's dataview global is pointed
            ' at this view before it runs. Failures are shown and the remaining scripts still run.
            ' When DB is Nothing only the id is stored.
            _GGUID = value
            Dim rit As Object, Script As CLUA.CScriptLUA
            If Not IsNothing(DB) Then
                If Not DB.CaricaDettaglio(NT.Sistema, Me, Errore) Then FM.VisualizzaErrore(Errore.MessaggioErrore)
                CPromemoria1.Dettaglio = Me
                If _GGUID = "" Then
                    If NT.Sistema.IndiceScript.ContainsKey(_NomeTabella & "-" & 1) Then
                        rit = NT.Sistema.IndiceScript.Item(_NomeTabella & "-" & 1).Execute(FM, NT, DB, Me, Errore)
                        If rit = False Then FM.VisualizzaErrore(Errore.MessaggioErrore)
                    End If
                    If NT.Sistema.IndiceScriptLUA.ContainsKey(_NomeTabella & "-" & 1) Then
                        For Each Script In NT.Sistema.IndiceScriptLUA.Item(_NomeTabella & "-" & 1)
                            CType(Script.Script.Globals("dataview"), CLUA.DataView).Dettaglio = Me
                            If MMain.LUA.Esegui(Script, MMain.Errore, True) = False Then FM.VisualizzaErrore(Errore.MessaggioErrore)
                        Next
                    End If
                Else
                    If NT.Sistema.IndiceScript.ContainsKey(_NomeTabella & "-" & 2) Then
                        rit = NT.Sistema.IndiceScript.Item(_NomeTabella & "-" & 2).Execute(FM, NT, DB, Me, Errore)
                        If rit = False Then FM.VisualizzaErrore(Errore.MessaggioErrore)
                    End If
                    If NT.Sistema.IndiceScriptLUA.ContainsKey(_NomeTabella & "-" & 2) Then
                        For Each Script In NT.Sistema.IndiceScriptLUA.Item(_NomeTabella & "-" & 2)
                            CType(Script.Script.Globals("dataview"), CLUA.DataView).Dettaglio = Me
                            If MMain.LUA.Esegui(Script, MMain.Errore, True) = False Then FM.VisualizzaErrore(Errore.MessaggioErrore)
                        Next
                    End If
                End If
            End If
        End Set
    End Property
    Private _MODATT As Boolean = False
    Public Property MODATT As Boolean Implements IDettaglio.MODATT
        Get
            Return _MODATT
        End Get
        Set(value As Boolean)
            _MODATT = value
        End Set
    End Property
    Private _NomeTabella As String = ""
    Public Property NomeTabella As String Implements IDettaglio.NomeTabella
        Get
            Return _NomeTabella
        End Get

        Set(value As String)
            ' An empty name is ignored. Otherwise the lowercase name is stored and a CTabellaDB
            ' built from the name as given is assigned to TabellaDB. That setter then replaces
            ' _NomeTabella with the table's own NomeTabella. If the table comes back as Nothing,
            ' the setter's first step throws and its catch shows the message.
            If value <> "" Then
                _NomeTabella = LCase(value)
                Me.TabellaDB = DB.CreaCTabellaDB(NT.Sistema, value)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Names of the mandatory fields, rebuilt on each TabellaDB assignment from fields new to
    ''' ElencoCampi.
    ''' </summary>
    Private _Obbligatori As New List(Of String)
    Public Property Obbligatori As List(Of String) Implements IDettaglio.Obbligatori
        Get
            Return _Obbligatori
        End Get
        Set(value As List(Of String))
            _Obbligatori = value
        End Set
    End Property
    Private _PaginaTAB As XtraTabPage = Nothing
    Public Property PaginaTAB As XtraTabPage Implements IDettaglio.PaginaTAB
        Get
            Return _PaginaTAB
        End Get

        Set(value As XtraTabPage)
            _PaginaTAB = value
        End Set
    End Property

    Public ReadOnly Property PortaTAB As XtraTabControl Implements IDettaglio.PortaTAB
        Get
            Return ContenitoreTAB
        End Get
    End Property
    Private _SottoTabelleLocali As New Dictionary(Of String, CBOXSottoTabella)
    Public Property SottoTabelleLocali As Dictionary(Of String, CBOXSottoTabella) Implements IDettaglio.SottoTabelleLocali
        Get
            Return _SottoTabelleLocali
        End Get

        Set(value As Dictionary(Of String, CBOXSottoTabella))
            _SottoTabelleLocali = value
        End Set
    End Property
    ''' <summary>
    ''' Entries for the help button. Each is a JObject with a description, a type and a key: type 1
    ''' uses the table's HELPM parameter, and type 2 is a matching video guide. The TabellaDB setter
    ''' fills it and SimpleButton3_Click passes it to NT.PulsanteGuidaDettaglio.
    ''' </summary>
    Private ListaGuida As New List(Of JObject)
    Private _TabellaDB As CDati.CTabellaDB = Nothing
    Public Property TabellaDB As CDati.CTabellaDB Implements IDettaglio.TabellaDB
        Get
            Return CType(_TabellaDB, CDati.CTabellaDB)
        End Get

        Set(value As CDati.CTabellaDB)
            ' Prepares everything that does not depend on the layout schema: help entries,
            ' reminder template, plug-in panels, expressions, triggers, the field dictionary with
            ' companion fields, duplication targets, the UTA control and default values. MODATT is
            ' cleared at the end. It has to run before GGUIDSchema, which looks fields up in
            ' ElencoCampi.
            _TabellaDB = value
            Try
                _NomeTabella = _TabellaDB.NomeTabella
                ' A non-empty HELPM parameter adds a type-1 guide entry whose key is that
                ' parameter.
                If _TabellaDB.Parametri.ContainsKey("HELPM") AndAlso _TabellaDB.Parametri("HELPM") <> "" Then
                    Dim Gui As New JObject
                    Gui.Add("description", NT.TR("GUIDE"))
                    Gui.Add("type", 1)
                    Gui.Add("key", CStr(_TabellaDB.Parametri("HELPM")))
                    ListaGuida.Add(Gui)
                End If
                If Not IsNothing(NT.Sistema.Video) Then
                    For Each Guida As JObject In NT.Sistema.Video
                        ' A video guide is kept only when the low bit of both system and device is
                        ' set and its tablename matches this table. For example, system 3 gives 3
                        ' And 1 = 1 and passes, while system 2 gives 0 and is skipped.
                        If CType(Guida("system"), Double) And 1 Then
                            If CType(Guida("device"), Double) And 1 Then
                                If CType(Guida("tablename"), String) = TabellaDB.NomeTabella Then
                                    Dim Gui As New JObject
                                    Gui.Add("description", CStr(Guida("description")))
                                    Gui.Add("type", 2)
                                    ' The key is built from the guide's key and the lowercase
                                    ' MMain.SiglaProgramma, passed as query values.
                                    Gui.Add("key", "https://video.example/video-player/?code=" & CStr(Guida("key")) & "&system=" & LCase(MMain.SiglaProgramma))
                                    ListaGuida.Add(Gui)
                                End If
                            End If
                        End If
                    Next
                End If
                If ListaGuida.Count > 0 Then
                    SimpleButton3.Visible = True
                Else
                    SimpleButton3.Visible = False
                End If
                ' The reminder template is applied only when the reminder parameter's A value is
                ' 1.
                If TabellaDB.Parametri.ContainsKey("reminder") AndAlso CInt(TabellaDB.Parametri("reminder")("A")) = 1 Then
                    CPromemoria1.TemplatePromemoria = TabellaDB.Parametri("reminder")("template")
                End If

                ' Plug-in panels are rebuilt on every assignment. Each ListaPannelliEsterni entry
                ' pairs a string array of table names with an assembly path, compared against the
                ' uppercase table name. On a match the assembly is loaded, and the first type
                ' named CPanelZenrerex is created as an IPanelE, given a CZenrerex.CDetail
                ' wrapping this view, and queued. Their pages are added and loaded further down,
                ' after the fields exist.
                _ListaPannelli.Clear()
                For Each pannello As Object() In NT.Sistema.ListaPannelliEsterni
                    If CType(pannello(0), String()).Contains(UCase(_NomeTabella)) Then
                        Dim pan As Assembly = Assembly.LoadFrom(pannello(1))
                        For Each tipo As Type In pan.DefinedTypes
                            If tipo.Name = "CPanelZenrerex" Then
                                Dim p As IPanelE = Activator.CreateInstance(pan.GetType(tipo.FullName))
                                Dim det As New CZenrerex.CDetail
                                det.Dettaglio = Me
                                p.Detail = det
                                _ListaPannelli.Add(p)
                                p = Nothing
                                Exit For
                            End If
                        Next
                    End If
                Next
                MVersione.AggiungiPannelliSpecifici(Me, _NomeTabella)
                _Espressioni.Clear()
                ' _Espressioni keeps its own list object refilled with the table's expressions,
                ' while the two trigger fields are pointed at the table's own trigger lists.
                _Espressioni.AddRange(CType(_TabellaDB.Espressioni.ToArray, JObject()))
                _TriggerLettura.Clear()
                _TriggerLettura = _TabellaDB.TriggerLettura
                _TriggerScrittura.Clear()
                _TriggerScrittura = _TabellaDB.TriggerScrittura
                ' ElencoCampi starts from DB.CampiBase, and the field loop below adds only names
                ' it does not already hold.
                _ElencoCampi = DB.CampiBase(_TabellaDB, NT.Sistema)
                _TabelleDuplicazioni.Clear()
                ' A name in duplications_tables is kept only when DB.TabellaTabelle has a row for
                ' it whose displayable flag passes NT.NPER.
                If _TabellaDB.Parametri.ContainsKey("duplications_tables") Then
                    Dim dup As JArray = CType(_TabellaDB.Parametri("duplications_tables"), JArray)
                    For Each elemento As JValue In dup
                        Dim DR() As DataRow = DB.TabellaTabelle.Select("tablename='" & elemento.ToString & "'")
                        If DR.Count > 0 AndAlso NT.NPER(DR(0)("displayable")) Then
                            TabelleDuplicazioni.Add({DR(0)("newlabel"), elemento.ToString})
                        End If
                    Next
                End If
                ' A UTA control is created only while no user-list fields have been collected. It
                ' also needs DB.ElencoUTA to return entries and NT.Sistema.OpzioniAdmin to be
                ' true. Agenda tables get CUTASingolo and all others CUTAMultiplo, placed in cell
                ' (1, 0) of TableLayoutPanel1.
                If _CampiElenchiUtenti.Count = 0 Then
                    Dim lista As List(Of Object()) = DB.ElencoUTA(_TabellaDB.NomeTabella, NT.Sistema, Errore)
                    If lista.Count > 0 And NT.Sistema.OpzioniAdmin Then
                        If TabellaDB.TipoTabella = CDati.TipoModulo.Agenda Then
                            _ControlloUTA = New CUTASingolo
                        Else
                            _ControlloUTA = New CUTAMultiplo
                        End If
                        _ControlloUTA.ListaUtenti = lista
                        TableLayoutPanel1.Controls.Add(_ControlloUTA, 1, 0)
                        _ControlloUTA.DockC = DockStyle.Fill
                        _ControlloUTA.Margini = New Padding(0, 6, 0, 0)
                        _ControlloUTA.ColoreSfondo = Color.White
                        ' The current user is preselected when an entry's second element equals
                        ' NT.Sistema.IDUtente as text.
                        For Each el As Object() In lista
                            If el(1) = NT.Sistema.IDUtente.ToString Then
                                _ControlloUTA.ValoreCampo = NT.Sistema.IDUtente.ToString
                                Exit For
                            End If
                        Next
                    End If
                End If

                Errore.Reset()
                Obbligatori.Clear()
                _CampiNONDuplicabili.Clear()
                _ElencoMail.Clear()
                ' NoDuplicabile is recorded for every field. Mandatory status, companion fields
                ' and the user-list, counter and email lists are handled only for fields new to
                ' ElencoCampi.
                For Each Campo As String In _TabellaDB.ListaCampi
                    Dim cCampo As CDati.CCampoControllo = DB.CreaCCampoControllo(_TabellaDB.Campi.Item(Campo))
                    If cCampo.NoDuplicabile Then
                        _CampiNONDuplicabili.Add(cCampo.NomeCampo)
                    End If
                    If _ElencoCampi.ContainsKey(cCampo.NomeCampo) = False Then
                        _ElencoCampi.Add(cCampo.NomeCampo, cCampo)
                        If cCampo.Obbligatorio Then Obbligatori.Add(cCampo.NomeCampo)
                        ' Some field types get companion entries, each created with ValoreCampoOLD
                        ' equal to its value. A PosizioneGeografica field named site gets dat_site
                        ' as empty text plus lat_site and lng_site as decimals set to 0.
                        ' SottoTabella and Albero fields get gguid_<name>, StatoDocumento fields
                        ' get dat_<name> and File fields get file_<name>, all empty text.
                        If cCampo.TipoCampo = CDati.TipoCampo.SottoTabella Or cCampo.TipoCampo = CDati.TipoCampo.Albero Then
                            _ElencoCampi.Add("gguid_" & cCampo.NomeCampo, DB.CreaCCampoControllo(New CDati.CCampo(CDati.TipoCampo.Testo, "gguid_" & cCampo.NomeCampo)))
                            _ElencoCampi("gguid_" & cCampo.NomeCampo)(False) = ""
                            _ElencoCampi("gguid_" & cCampo.NomeCampo).ValoreCampoOLD = ""
                        End If
                        If cCampo.TipoCampo = CDati.TipoCampo.StatoDocumento Or cCampo.TipoCampo = CDati.TipoCampo.PosizioneGeografica Then
                            _ElencoCampi.Add("dat_" & cCampo.NomeCampo, DB.CreaCCampoControllo(New CDati.CCampo(CDati.TipoCampo.Testo, "dat_" & cCampo.NomeCampo)))
                            _ElencoCampi("dat_" & cCampo.NomeCampo)(False) = ""
                            _ElencoCampi("dat_" & cCampo.NomeCampo).ValoreCampoOLD = ""
                        End If
                        If cCampo.TipoCampo = CDati.TipoCampo.PosizioneGeografica Then
                            _ElencoCampi.Add("lat_" & cCampo.NomeCampo, DB.CreaCCampoControllo(New CDati.CCampo(CDati.TipoCampo.NumeroVirgola, "lat_" & cCampo.NomeCampo)))
                            _ElencoCampi.Add("lng_" & cCampo.NomeCampo, DB.CreaCCampoControllo(New CDati.CCampo(CDati.TipoCampo.NumeroVirgola, "lng_" & cCampo.NomeCampo)))
                            _ElencoCampi("lat_" & cCampo.NomeCampo)(False) = 0
                            _ElencoCampi("lat_" & cCampo.NomeCampo).ValoreCampoOLD = 0
                            _ElencoCampi("lng_" & cCampo.NomeCampo)(False) = 0
                            _ElencoCampi("lng_" & cCampo.NomeCampo).ValoreCampoOLD = 0
                        End If
                        If cCampo.TipoCampo = CDati.TipoCampo.File Then
                            _ElencoCampi.Add("file_" & cCampo.NomeCampo, DB.CreaCCampoControllo(New CDati.CCampo(CDati.TipoCampo.Testo, "file_" & cCampo.NomeCampo)))
                            _ElencoCampi("file_" & cCampo.NomeCampo)(False) = ""
                            _ElencoCampi("file_" & cCampo.NomeCampo).ValoreCampoOLD = ""
                        End If
                        If cCampo.TipoCampo = CDati.TipoCampo.ElencoUtenti Then CampiElenchiUtenti.Add(cCampo.NomeCampo)
                        If cCampo.TipoCampo = CDati.TipoCampo.ContatoreGlobale Then Contatori.Add(cCampo.NomeCampo)
                        If cCampo.TipoCampo = CDati.TipoCampo.Email Then ElencoMail.Add(cCampo.NomeCampo)
                    End If
                Next
                ' Expression keys are extracted only after Espressioni has been refilled above.
                EstraiChiaviEspressioni()
                ' Each queued plug-in panel gets a page named by its PanelName. If Load fails, the
                ' message is shown and the setter exits, so the default values and the MODATT
                ' reset below are skipped.
                For Each Pannellino As IPanelE In _ListaPannelli
                    Dim Tabella As XtraTabPage
                    Tabella = ContenitoreTAB.TabPages.Add(Pannellino.PanelName)
                    Tabella.Controls.Add(Pannellino.PanelControl)
                    Dim errore As New CZenrerex.CError
                    If Pannellino.Load(errore) = False Then
                        FM.VisualizzaErrore(errore.Message)
                        Exit Property
                    End If
                    Pannellino.PanelControl.Margin = New Padding(0)
                    Pannellino.PanelControl.Dock = DockStyle.Fill
                Next

                ' Defaults apply only to fields present in ElencoCampi. Decimal, currency,
                ' percentage and integer fields take the default as it is. For any other type the
                ' text **NOW** is replaced by the current date and time. Fields that already have
                ' a control also get the value pushed to it, with False.
                Dim Chiavi2 As New List(Of String)(_TabellaDB.ValoriDefault.Keys)
                For Each Chiave As String In Chiavi2
                    If ElencoCampi.ContainsKey(Chiave) Then
                        If ElencoCampi(Chiave).TipoCampo = CDati.TipoCampo.NumeroVirgola Or ElencoCampi(Chiave).TipoCampo = CDati.TipoCampo.Valuta _
                            Or ElencoCampi(Chiave).TipoCampo = CDati.TipoCampo.Percentuale Or ElencoCampi(Chiave).TipoCampo = CDati.TipoCampo.NumeroIntero Or ElencoCampi(Chiave).TipoCampo = CDati.TipoCampo.NumeroInteroBIG Then
                            ElencoCampi(Chiave)(False) = _TabellaDB.ValoriDefault.Item(Chiave)
                        Else
                            If _TabellaDB.ValoriDefault.Item(Chiave) = "**NOW**" Then
                                ElencoCampi(Chiave)(False) = Now()
                            Else
                                ElencoCampi(Chiave)(False) = _TabellaDB.ValoriDefault.Item(Chiave)
                            End If
                        End If
                        If Not IsNothing(ElencoCampi(Chiave).Controllo) Then ElencoCampi(Chiave).Controllo.ValoreCampo(False) = ElencoCampi(Chiave)(False)
                    End If
                Next
                ' Cleared after the defaults are written, so loading them does not count as a
                ' change.
                MODATT = False

            Catch ex As Exception
                ' Any exception during preparation is shown and the remaining steps are skipped.
                VisualizzaErrore(ex.Message)
            End Try
        End Set
    End Property

    Public Sub EstraiChiaviEspressioni()
        ' The dictionary is replaced rather than cleared, so references taken earlier keep the old
        ' keys. Every field name NT.EstraiCampiDaEspressioni finds in Espressioni is added once,
        ' with the value Nothing.
        _ChiaviEspressioni = New Dictionary(Of String, Object)
        Dim ListaCampi As List(Of String) = NT.EstraiCampiDaEspressioni(_Espressioni)
        For Each Campo In ListaCampi
            If Not _ChiaviEspressioni.ContainsKey(Campo) Then _ChiaviEspressioni.Add(Campo, Nothing)
        Next
    End Sub
    ''' <summary>
    ''' Linked-table grids keyed by table name, filled by RicostruisciRiga. Editabile,
    ''' MODATTTabelleAggiuntive and AggiungiRigaTabellaAggiuntiva read them.
    ''' </summary>
    Private _TabelleAggiuntive As New Dictionary(Of String, CTabella)
    Public Property TabelleAggiuntive As Dictionary(Of String, CTabella) Implements IDettaglio.TabelleAggiuntive
        Get
            Return _TabelleAggiuntive
        End Get
        Set(value As Dictionary(Of String, CTabella))
            _TabelleAggiuntive = value
        End Set
    End Property
    Private _TABPrecedente As XtraTabPage = Nothing
    Public Property TABPrecedente As XtraTabPage Implements IDettaglio.TABPrecedente
        Get
            Return _TABPrecedente
        End Get

        Set(value As XtraTabPage)
            _TABPrecedente = value
        End Set
    End Property
    Private _TriggerScrittura As New List(Of JObject)
    Public Property TriggerScrittura As List(Of JObject) Implements IDettaglio.TriggerScrittura
        Get
            Return _TriggerScrittura
        End Get

        Set(value As List(Of JObject))
            _TriggerScrittura = value
        End Set
    End Property
    Private _TriggerLettura As New List(Of JObject)
    Public Property TriggerLettura As List(Of JObject) Implements IDettaglio.TriggerLettura
        Get
            Return _TriggerLettura
        End Get

        Set(value As List(Of JObject))
            _TriggerLettura = value
        End Set
    End Property

    Private NomeSchema As String = ""
    ''' <summary>
    ''' Schema tab pages in creation order. Index 0 is the main page made in the constructor, which
    ''' GGUIDSchema reuses as the first schema page.
    ''' </summary>
    Private ElencoTAB As New List(Of CTab)
    ''' <summary>
    ''' Read at the start of ColonneRiordinate; set and cleared by the GGUIDSchema setter.
    ''' </summary>
    Private BloccoRiordinoColonne As Boolean = False

    ''' <summary>
    ''' The schema JSON as loaded by GGUIDSchema, edited in place by ColonneRiordinate.
    ''' SchemaModificato tells ChiudiDettaglio to write it back, and is cleared after a successful
    ''' write.
    ''' </summary>
    Public CorpoSchema As New Dictionary(Of String, Object)
    Public SchemaModificato As Boolean = False

    ''' <summary>
    ''' Wires and initialises the header and footer rows and collapses column 1 of both
    ''' TableLayoutPanel2 and LAPR. It then creates the main tab with its first row, which
    ''' GGUIDSchema later takes over; a failure there is only reported.
    ''' </summary>
    Sub New()
        InitializeComponent()
        RigaTesta.Dettaglio = Me
        RigaFondo.Dettaglio = Me
        RigaTesta.Inizializza()
        RigaFondo.Inizializza()
        TableLayoutPanel2.ColumnStyles(1).Width = 0
        LAPR.ColumnStyles(1).Width = 0
        If IsNothing(AggiungiTab(NT.TR("MAIN"), False, Errore)) Then FM.VisualizzaErrore(Errore.MessaggioErrore)
        CPromemoria1.Dettaglio = Me
    End Sub

    Private _VoceMenu As AccordionControlElement = Nothing
    Public Property VoceMenu As AccordionControlElement Implements IDettaglio.VoceMenu
        Get
            Return _VoceMenu
        End Get

        Set(value As AccordionControlElement)
            _VoceMenu = value
        End Set
    End Property

    ''' <summary>
    ''' This handler and the ones below forward field leave and change events, grid row clicks,
    ''' value changes and deletions to the matching NT routines, passing this view where they take
    ''' it.
    ''' </summary>
    Public Sub LasciatoCampo(Campo As CDati.CCampoControllo) Implements IDettaglio.LasciatoCampo
        NT.CampoLasciato(Me, Campo)
    End Sub

    Public Sub CambioValoreCampo(Campo As CDati.CCampoControllo) Implements IDettaglio.CambioValoreCampo
        NT.CambioValoreCampoDettaglio(Me, Campo)
    End Sub

    Public Sub ClickRigaDettaglioTabella(Tabella As CTabella, Riga As DataRow, e As MouseEventArgs)
        NT.ClickRigaDettaglioTabella(Tabella, Riga, e)
    End Sub
    Public Sub ClickDestroRigaDettaglioTabella(Tabella As CTabella, Riga As DataRow, e As MouseEventArgs)
        NT.ClickDestroRigaDettaglioTabella(Tabella, Riga, False, e)
    End Sub


    ''' <summary>
    ''' Attached to every linked grid in RicostruisciRiga, together with the reorder, deletion and
    ''' click handlers.
    ''' </summary>
    Private Sub CambioValoriTabella(Tabella As CTabella, Campo As CDati.CCampoControllo, Riga As DataRow, CalcolaEspressioni As Boolean) Implements IDettaglio.CambioValoriTabella
        NT.CambioValoriTabellaDettaglio(Me, Tabella, Campo, Riga, CalcolaEspressioni)
    End Sub

    Private Sub PreEliminazioneRigheTabella(Tabella As CTabella, RigheEliminate As List(Of DataRow))
        NT.PreEliminazioneRigheTabella(Me, Tabella, RigheEliminate)
    End Sub

    Private Sub ControlloEliminazioneRigaTabella(Tabella As CTabella, Riga As DataRow)
        NT.ControlloRigaEliminataTabella(Me, Tabella, Riga)
    End Sub


    Private Sub SimpleButton1_Click(sender As Object, e As EventArgs) Handles SimpleButton1.Click
        NT.PulsanteAzioniDettaglio(Me, SimpleButton1)
    End Sub

    ''' <summary>
    ''' Stores the id only, skipping the DB.CaricaDettaglio call and the scripts that the GGUID
    ''' setter runs.
    ''' </summary>
    Public Sub SettaGGUID(Valore As String) Implements IDettaglio.SettaGGUID
        _GGUID = Valore
    End Sub
    Public Function ChiudiDettaglio(ByRef errore As CPocketSell.CErrore) As Boolean Implements IDettaglio.ChiudiDettaglio
        ' An edited schema is serialised and written back to the so_schemes row of _GGUIDSchema
        ' with NT.NTID, the user name, and eli and arc set to 0. If the update fails, the method
        ' returns False before NT.ChiusuraDettaglio runs and SchemaModificato stays set, so a
        ' later close tries again. After that, NT.ChiusuraDettaglio's result decides the outcome.
        If SchemaModificato Then
            Dim testo As String = JsonConvert.SerializeObject(CorpoSchema)
            Dim SQL As String = "UPDATE so_schemes SET tid=" & NT.NTID & ","
            SQL = SQL & "eli=0,"
            SQL = SQL & "arc=0,"
            SQL = SQL & "ut='" & NT.CONVAP(NT.Sistema.NomeUtente) & "',"
            SQL = SQL & "schemetable='" & NT.CONVAP(testo) & "' WHERE gguid='" & NT.CONVAP(_GGUIDSchema) & "'"
            If NT.Sistema.EseguiSQL(SQL, errore, "257", False) = False Then Return False
            SchemaModificato = False
        End If

        If NT.ChiusuraDettaglio(Me, errore) = False Then
            Return False
        End If
        Return True
    End Function
    Public Function MODATTTabelleAggiuntive() As Boolean Implements IDettaglio.MODATTTabelleAggiuntive
        ' Returns True as soon as any row in any linked grid's data table has NN = True. It
        ' returns False when there are no grids or no such row; every data table needs an NN
        ' column.
        Dim ChiaviTabelle As List(Of String) = New List(Of String)(_TabelleAggiuntive.Keys)
        For Each Chiave As String In ChiaviTabelle
            For Each DRT As DataRow In _TabelleAggiuntive.Item(Chiave).TabellaDati.Rows
                If DRT("NN") = True Then
                    Return True
                End If
            Next
        Next
        Return False
    End Function
    Private Sub SimpleButton2_Click(sender As Object, e As EventArgs) Handles SimpleButton2.Click
        NT.PulsanteChiudiDettaglio(Me, SimpleButton2)
    End Sub
    ''' <summary>
    ''' Shows the wait cursor on FM while DB.SalvaDettaglio runs and restores the default cursor on
    ''' both outcomes. Error details come back through Errore.
    ''' </summary>
    Public Function Salva(ByRef Errore As CPocketSell.CErrore) As Boolean Implements IDettaglio.Salva
        If Not IsNothing(FM) Then FM.Cursor = Cursors.WaitCursor
        If DB.SalvaDettaglio(NT.Sistema, Me, Errore, False) = False Then
            If Not IsNothing(FM) Then FM.Cursor = Cursors.Default
            Return False
        End If
        If Not IsNothing(FM) Then FM.Cursor = Cursors.Default
        Return True
    End Function

    Private Sub SimpleButton4_Click(sender As Object, e As EventArgs) Handles SimpleButton4.Click
        ' The save button shows the error message on failure and the CARDSAVED confirmation on
        ' success.
        If Salva(Errore) = False Then
            FM.VisualizzaErrore(Errore.MessaggioErrore)
        Else
            FM.VisualizzaConferma(NT.TR("CARDSAVED"))
        End If
    End Sub

    ''' <summary>
    ''' Fills a row from a schema C array. The first JSON cell reuses the row's existing first cell,
    ''' and each next cell is appended after the current last cell through AggiungiColonna, so JSON
    ''' order equals column order. Width and size type come from W and S. Each CA entry is tested in
    ''' order for NC (a field), NCE (a fixed label) and NTA (a linked table); entries with none of
    ''' them are ignored. The row is realigned once at the end, and exceptions return False with
    ''' code E177.
    ''' </summary>
    Private Function RicostruisciRiga(Riga As CRiga, celle As JArray, ByRef errore As CPocketSell.CErrore) As Boolean
        Try
            Dim primo As Boolean = True
            For Each cella As JObject In celle
                Dim nc As CCella = Nothing
                If primo Then
                    primo = False
                    nc = Riga.Celle(0)
                Else
                    nc = AggiungiColonna(Riga.Celle(Riga.Celle.Count - 1), errore)

                    If IsNothing(nc) Then
                        Return False
                    End If
                End If
                Riga.LA.ColumnStyles(nc.IndiceColonna).Width = cella("W").ToObject(Of Integer)
                Riga.LA.ColumnStyles(nc.IndiceColonna).SizeType = cella("S").ToObject(Of Integer)
                nc.ColoreSfondo = NT.ColoreSfondoFinestre
                Dim controlli As JArray = cella("CA")
                For Each Control As JObject In controlli
                    If Not IsNothing(Control("NC")) Then
                        If _ElencoCampi.ContainsKey(Control("NC")) Then
                            Dim cCampo As CDati.CCampoControllo = _ElencoCampi(Control("NC"))
                            ' A field gets a control only the first time it is placed. A later NC
                            ' entry for the same field adds nothing, and names missing from
                            ' ElencoCampi are skipped. A Nothing from DB.CreaControlloCampo aborts
                            ' the row with False.
                            If IsNothing(cCampo.Controllo) Then
                                cCampo.Controllo = DB.CreaControlloCampo(cCampo)
                                If IsNothing(cCampo.Controllo) Then
                                    Return False
                                End If
                                cCampo.Controllo.Campo = cCampo
                                cCampo.Controllo.Obbligatorio = cCampo.Obbligatorio
                                ' Encrypted fields stay read-only while NT.Sistema.ChiaveCifratura
                                ' equals the empty string; otherwise they follow the field's
                                ' Editabile flag like any other field.
                                If cCampo.Criptato Then
                                    If NT.Sistema.ChiaveCifratura = "" Then
                                        cCampo.Controllo.Editabile = False
                                    Else
                                        cCampo.Controllo.Editabile = NT.NPER(cCampo.Editabile)
                                    End If
                                Else
                                    cCampo.Controllo.Editabile = NT.NPER(cCampo.Editabile)
                                End If
                                cCampo.Controllo.Visualizzabile = NT.NPER(cCampo.Visualizzabile)
                                cCampo.Controllo.ElencoCampi = ElencoCampi
                                cCampo.Controllo.Etichetta = Control("ET")
                                cCampo.Controllo.Cella = nc
                                cCampo.Controllo.AltezzaControllo = Control("HE")
                                ' The control's value-change and leave events feed
                                ' CambioValoreCampo and LasciatoCampo. Colours come from CTE, CTC,
                                ' CSC and CBO through NT.COLORE, and fonts from FE and FC through
                                ' NT.CARATTERE.
                                AddHandler cCampo.Controllo.CambioValore, AddressOf CambioValoreCampo
                                AddHandler cCampo.Controllo.CampoLasciato, AddressOf LasciatoCampo
                                cCampo.Controllo.PaginaTAB = Riga.PaginaTAB
                                cCampo.Controllo.ColoreEtichetta = NT.COLORE(Control("CTE").ToObject(Of Integer))
                                cCampo.Controllo.ColoreCampo = NT.COLORE(Control("CTC").ToObject(Of Integer))
                                cCampo.Controllo.ColoreSfondoCampo = NT.COLORE(Control("CSC").ToObject(Of Integer))
                                cCampo.Controllo.ColoreBordo = NT.COLORE(Control("CBO").ToObject(Of Integer))
                                Dim font As JObject = Control("FE")
                                cCampo.Controllo.FontEtichetta = NT.CARATTERE(font)
                                Dim fontc As JObject = Control("FC")
                                cCampo.Controllo.FontCampo = NT.CARATTERE(fontc)
                                cCampo.Controllo.Dettaglio = Me
                                nc.Controlli.Add(cCampo.Controllo)
                            End If
                        End If
                    ElseIf Not IsNothing(Control("NCE")) Then
                        Dim etichetta As New CEtichetta
                        etichetta.Etichetta = Control("ET")
                        etichetta.AltezzaControllo = Control("HE")
                        etichetta.Cella = nc
                        etichetta.ColoreEtichetta = NT.COLORE(Control("CTE").ToObject(Of Integer))
                        etichetta.ColoreCampo = NT.COLORE(Control("CTC").ToObject(Of Integer))
                        etichetta.ColoreSfondoCampo = NT.COLORE(Control("CSC").ToObject(Of Integer))
                        etichetta.ColoreBordo = NT.COLORE(Control("CBO").ToObject(Of Integer))
                        Dim font As JObject = Control("FE")
                        etichetta.FontEtichetta = NT.CARATTERE(font)
                        nc.Controlli.Add(etichetta)
                    ElseIf Not IsNothing(Control("NTA")) Then
                        Dim cTabellaDB As CDati.CTabellaDB = DB.CreaCTabellaDB(NT.Sistema, Control("NTA").ToString)
                        ' Each linked table appears once. A name already in TabelleAggiuntive, or
                        ' one for which DB.CreaCTabellaDB returns Nothing, adds nothing. A table
                        ' that fails the Visualizzabile check is shown as a grey PictureBox
                        ' placeholder and is not registered.
                        If Not IsNothing(cTabellaDB) AndAlso Not _TabelleAggiuntive.ContainsKey(Control("NTA").ToString) Then
                            If NT.NPER(cTabellaDB.Visualizzabile) Then
                                Dim nuovoCTabella As CTabella = New CTabella
                                nuovoCTabella.Sfondo = NT.ColoreSfondoFinestre
                                ' The grid for this table's own row table gets filtering and
                                ' sorting switched off. That table's name is this table's name
                                ' plus NT.SuffissoRighe, compared case-insensitively.
                                If LCase(Control("NTA").ToString) = LCase(_NomeTabella & NT.SuffissoRighe) Then
                                    nuovoCTabella.VistaGriglia.OptionsCustomization.AllowFilter = False
                                    nuovoCTabella.VistaGriglia.OptionsCustomization.AllowSort = False
                                End If
                                AddHandler nuovoCTabella.CambioValoriTabella, AddressOf CambioValoriTabella
                                AddHandler nuovoCTabella.RiordinateColonne, AddressOf ColonneRiordinate
                                AddHandler nuovoCTabella.PreEliminazioneRigheDefinitivamente, AddressOf PreEliminazioneRigheTabella
                                AddHandler nuovoCTabella.ControlloRigaEliminata, AddressOf ControlloEliminazioneRigaTabella
                                AddHandler nuovoCTabella.ClickRiga, AddressOf ClickRigaDettaglioTabella
                                AddHandler nuovoCTabella.ClickDestroRiga, AddressOf ClickDestroRigaDettaglioTabella
                                nuovoCTabella.NomeTabella = cTabellaDB.NomeTabella
                                nuovoCTabella.Dettaglio = Me
                                nuovoCTabella.Cella = nc
                                nuovoCTabella.Dock = DockStyle.Fill
                                _TabelleAggiuntive.Add(cTabellaDB.NomeTabella, nuovoCTabella)
                                ' Non-editable tables are locked and editable ones allow multiple
                                ' selection. The saved layout in PTA, the entry ColonneRiordinate
                                ' rewrites, is applied last.
                                If NT.NPER(cTabellaDB.Editabile) = False Then
                                    nuovoCTabella.Editabile = False
                                Else
                                    nuovoCTabella.SelezioneMultipla = True
                                End If
                                Dim parametri As JObject = Control("PTA")
                                nuovoCTabella.ApplicaParametri(parametri)
                                nc.Controlli.Add(nuovoCTabella)
                            Else
                                Dim pic As New PictureBox
                                pic.BackColor = Color.Gray
                                pic.Margin = New Padding(8, 0, 8, 0)
                                pic.Dock = DockStyle.Fill
                                nc.Controlli.Add(pic)
                            End If
                        End If
                    End If
                Next

            Next
            Riga.Allinea()
            Return True
        Catch ex As Exception
            errore.CodiceErrore = "E177"
            errore.MessaggioErrore = ex.Message
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Builds the nesting page, then scrollable control, then a one-cell TableLayoutPanel, each
    ''' docked to fill its parent. With ConRiga, the default, it also places row 0 through CreaRiga.
    ''' The tab joins ElencoTAB only on success. Failures return Nothing with the error set, code
    ''' E178 for exceptions.
    ''' </summary>
    Private Function AggiungiTab(NomeTab As String, AScorrimento As Boolean, ByRef errore As CPocketSell.CErrore, Optional ByVal ConRiga As Boolean = True) As CTab
        errore.Reset()
        Try

            Dim Tab As New CTab
            Tab.Tab = ContenitoreTAB.TabPages.Add(NomeTab)
            Tab.Tab.BackColor = NT.ColoreSfondoFinestre
            Tab.Tab.Margin = New Padding(0, 0, 0, 0)
            Tab.Tab.Padding = New Padding(0, 0, 0, 0)
            Tab.Scrol = New DevExpress.XtraEditors.XtraScrollableControl
            Tab.Scrol.BackColor = NT.ColoreSfondoFinestre
            Tab.Scrol.AutoScroll = True
            Tab.Scrol.AutoScrollMargin = New Size(5, 10)
            Tab.Scrol.Margin = New Padding(0, 0, 0, 0)
            Tab.Scrol.Padding = New Padding(0, 0, 0, 0)
            Tab.Tab.Controls.Add(Tab.Scrol)
            Tab.Scrol.Dock = DockStyle.Fill
            Tab.AScorrimento = AScorrimento
            Tab.Righe = New List(Of CRiga)
            Tab.LA = New TableLayoutPanel
            Tab.LA.Margin = New Padding(0, 0, 0, 0)
            ' The single 100% RowStyle created here is the one row 0 uses, so CreaRiga needs no
            ' style for it.
            Tab.LA.RowStyles.Add(New RowStyle(SizeType.Percent, 100))
            Tab.LA.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 100))
            Tab.LA.RowCount = 1
            Tab.LA.ColumnCount = 1
            Tab.Scrol.Controls.Add(Tab.LA)
            Tab.LA.Dock = DockStyle.Fill

            If ConRiga = True Then
                If IsNothing(CreaRiga(Tab, 0, errore)) Then
                    Return Nothing
                End If
            End If
            ElencoTAB.Add(Tab)
            Return Tab
        Catch ex As Exception
            errore.CodiceErrore = "E178"
            errore.MessaggioErrore = ex.Message
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Places a new CRiga at column 0, row IndiceRiga of the tab's layout table and appends it to
    ''' Righe. It adds no RowStyle, so callers add one first and pass its index, as AggiungiTab and
    ''' GGUIDSchema do. Exceptions return Nothing with code E179.
    ''' </summary>
    Public Function CreaRiga(Tab As CTab, IndiceRiga As Integer, ByRef errore As CPocketSell.CErrore) As CRiga
        errore.Reset()
        Try
            Dim R As New CRiga
            R.PaginaTab = Tab.Tab
            R.LA.BackColor = NT.ColoreSfondoFinestre
            R.LAPadre = Tab.LA
            R.Dettaglio = Me
            R.Margin = New Padding(0, 0, 0, 0)
            R.IndiceRiga = IndiceRiga
            R.TABPadre = Tab
            R.Inizializza()
            Tab.Righe.Add(R)
            Tab.LA.Controls.Add(R, 0, IndiceRiga)
            R.Dock = DockStyle.Fill
            Return R
        Catch ex As Exception
            errore.CodiceErrore = "E179"
            errore.MessaggioErrore = ex.Message
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Adds a cell to the right of Cella in its row's single-row layout, with a new 100%
    ''' ColumnStyle and ColumnCount raised by one. RicostruisciRiga always passes the last cell, so
    ''' the target column is free; with cells at 0 and 1, the new cell lands in column 2. Afterwards
    ''' every cell's IndiceColonna is reset from its actual grid position and the row is realigned.
    ''' Exceptions return Nothing with code E180.
    ''' </summary>
    Public Function AggiungiColonna(Cella As CCella, ByRef errore As CPocketSell.CErrore) As CCella
        errore.Reset()
        Try
            Cella.LAPadre.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 100))
            Cella.LAPadre.ColumnCount += 1
            Dim Colonna As New CCella
            Colonna.Margin = New Padding(0, 0, 1, 0)
            Colonna.Riga = Cella.Riga
            Colonna.Dettaglio = Me
            Colonna.IndiceColonna = Cella.IndiceColonna + 1
            Colonna.LAPadre = Cella.LAPadre
            Colonna.TABPadre = Cella.TABPadre
            Colonna.LAPadre.Controls.Add(Colonna, Cella.IndiceColonna + 1, 0)
            Colonna.Dock = DockStyle.Fill
            Colonna.BackColor = NT.ColoreSfondoFinestre
            Cella.Riga.Celle.Add(Colonna)
            For i As Integer = 0 To Cella.Riga.LA.ColumnCount - 1
                Dim ctrl As Control = Cella.Riga.LA.GetControlFromPosition(i, 0)
                If Not IsNothing(ctrl) Then
                    CType(ctrl, CCella).IndiceColonna = i
                    Cella.Riga.LA.SetColumn(ctrl, i)
                End If
            Next
            Colonna.Riga.Allinea()
            Return Colonna
        Catch ex As Exception
            errore.CodiceErrore = "E180"
            errore.MessaggioErrore = ex.Message
            Return Nothing
        End Try
    End Function

    Private Sub ContenitoreTAB_SelectedPageChanged(sender As Object, e As DevExpress.XtraTab.TabPageChangedEventArgs) Handles ContenitoreTAB.SelectedPageChanged
        ' Pages with no controls are ignored. Otherwise the suspended-documents view is first
        ' marked inactive, and the page's first control decides what happens next.
        If IsNothing(ContenitoreTAB.SelectedTabPage) OrElse ContenitoreTAB.SelectedTabPage.Controls.Count = 0 Then Exit Sub
        If Not IsNothing(DocumentiInSospeso) Then DocumentiInSospeso.Attivo = False
        Dim ctrl As Object = ContenitoreTAB.SelectedTabPage.Controls(0)
        ' When the page holds the suspended-documents view, it is refreshed and reactivated. Its
        ' data is loaded only once: the first entry of Sospesi alone is passed to ValoreCambiato
        ' with its CPCOL field, the screen is updated, and DatiCaricati is set so later visits
        ' skip this step.
        If TypeOf (ctrl) Is CDocumentiSospeso Then
            If Not IsNothing(DocumentiInSospeso) Then
                DocumentiInSospeso.Refresh()
                DocumentiInSospeso.Attivo = True
                If DocumentiInSospeso.DatiCaricati = False Then
                    Me.Cursor = Cursors.WaitCursor
                    For Each sos As CDocumentiSospeso.CSospeso In DocumentiInSospeso.Sospesi
                        DocumentiInSospeso.ValoreCambiato(ElencoCampi(sos.CPCOL), True)
                        Exit For
                    Next
                    DocumentiInSospeso.AggiornaSchermata()
                    DocumentiInSospeso.DatiCaricati = True
                    Me.Cursor = Cursors.Default
                End If
            End If
        Else
            ' A page whose first control's type name contains .CBASEPANNELLO is matched to its
            ' plug-in panel. That panel's Update runs on every visit and a failure shows its
            ' message.
            If UCase(ctrl.ToString).Contains(".CBASEPANNELLO") Then
                For Each pan As IPanelE In ListaPannelli
                    If pan.PanelControl.Equals(ctrl) Then
                        Dim errore As New CZenrerex.CError
                        If pan.Update(errore) = False Then
                            FM.VisualizzaErrore(errore.Message)
                        End If
                        Exit For
                    End If
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' The help button is visible only when the TabellaDB setter found guide entries for
    ''' ListaGuida.
    ''' </summary>
    Private Sub SimpleButton3_Click(sender As Object, e As EventArgs) Handles SimpleButton3.Click
        NT.PulsanteGuidaDettaglio(Me, SimpleButton3, ListaGuida)
    End Sub

    Public Sub BottoneElenco(sender As Object, e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) Implements IDettaglio.BottoneElenco

    End Sub
End Class
