' Shows one record of a multi-table grid view as an editable form and writes changed values back
' to the database. Setting VistaPadre must come before Riga: VistaPadre builds one header per
' table and one control per grid column, keyed "table.field" in _ElencoCampi, and Riga fills those
' controls and their ValoreCampoOLD baselines from a DataRow with matching column names. Salva
' compares each control with its baseline and issues one UPDATE per changed field, keyed by the
' gguid held for that table in Padri. Padri is read as JSON from the column xxxxx_traccia_record;
' a gguid of "X" makes Salva insert the row first. MODATT tracks unsaved edits, and closing with
' it set opens a save prompt.
Imports System.ComponentModel
Imports System.Threading
Imports DevExpress.Utils
Imports DevExpress.XtraEditors
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraReports.UI
Imports DevExpress.XtraSpreadsheet.Services
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

Friend Class FBoxVista
    Implements IDettaglio

    ''' <summary>
    ''' Signature shared by the status-strip methods, so each can call itself again through
    ''' MMain.FM.Invoke with its single message argument.
    ''' </summary>
    Public Delegate Sub CallBackVisualizza(ByVal Messaggio As String)

    ''' <summary>
    ''' Backing field for VistaPadre; its setter is where all field controls are built.
    ''' </summary>
    Dim _VistaPadre As CEditorVista = Nothing
    Public Property TABRipartitore As DevExpress.XtraTab.XtraTabPage Implements IDettaglio.TABRipartitore
    ''' <summary>
    ''' Reads and writes the Enabled state of HyperlinkLabelControl3, the link whose click runs
    ''' Salva.
    ''' </summary>
    Public Property AbilitaSalva As Boolean Implements IDettaglio.AbilitaSalva
        Get
            Return Me.HyperlinkLabelControl3.Enabled
        End Get
        Set(value As Boolean)
            Me.HyperlinkLabelControl3.Enabled = value
        End Set
    End Property
    ''' <summary>
    ''' Reads and writes the Enabled state of HyperlinkLabelControl2.
    ''' </summary>
    Public Property AbilitaAzioni As Boolean Implements IDettaglio.AbilitaAzioni
        Get
            Return Me.HyperlinkLabelControl2.Enabled
        End Get
        Set(value As Boolean)
            Me.HyperlinkLabelControl2.Enabled = value
        End Set
    End Property
    ''' <summary>
    ''' Pairs a grid column's VisibleIndex with the table and field parts of its FieldName, so that
    ''' columns can be sorted into display order and grouped by table.
    ''' </summary>
    Private Structure OrdinamentoColonne
        Public indice As Integer
        Public nometabella As String
        Public nomecampo As String
    End Structure
    ''' <summary>
    ''' Rebuilds the form from the parent view: it reads Padri, works out the tables in column order
    ''' and adds one header plus its fields per table. It must run before Riga, which only loads
    ''' columns already present in _ElencoCampi.
    ''' </summary>
    Public Property VistaPadre As CEditorVista
        Get
            Return _VistaPadre
        End Get
        Set(value As CEditorVista)
            _VistaPadre = value

            ' Empties the field map before rebuilding it, so that keys from a previous parent are
            ' not kept.
            _ElencoCampi.Clear()

            ' Padri maps each table name to a string dictionary. Salva reads the keys gguid,
            ' fname, fvalue, fname2 and fvalue2 from it.
            Me.Padri = JsonConvert.DeserializeObject(Of Dictionary(Of String, Dictionary(Of String, String)))(_VistaPadre.CTabella3.RigaAttualeTabella("xxxxx_traccia_record"))

            Dim Colonne As New List(Of OrdinamentoColonne)
            ' Every grid column is collected, visible or not; nothing here filters hidden columns.
            For Each colonna As DevExpress.XtraGrid.Columns.GridColumn In _VistaPadre.CTabella3.VistaGriglia.Columns
                Dim el As New OrdinamentoColonne
                el.indice = colonna.VisibleIndex
                ' FieldName must contain a dot. With no dot the array has one element, and
                ' vettore(1) throws IndexOutOfRangeException.
                Dim vettore As String() = Split(colonna.FieldName, ".")
                el.nometabella = vettore(0)
                el.nomecampo = vettore(1)
                Colonne.Add(el)
            Next

            ' Sorts by VisibleIndex so that the tables and fields below follow the grid's
            ' on-screen order.
            Colonne.Sort(Function(x, y) x.indice.CompareTo(y.indice))
            ' Builds the distinct table names in order of first appearance. For example, columns
            ' ordini.data (0), clienti.nome (1) and ordini.totale (2) give [ordini, clienti].
            Dim ElencoTabelle As New List(Of String)
            For Each el As OrdinamentoColonne In Colonne
                If ElencoTabelle.Contains(el.nometabella) = False Then
                    ElencoTabelle.Add(el.nometabella)
                End If
            Next

            ' A single running counter orders headers and fields together. The first header gets 1
            ' and its fields 2 to n, and the next header gets n+1.
            Dim indicecontrollo As Integer = 1
            For Each nometabella As String In ElencoTabelle
                ' A grid table gets a section only if the parent's ElencoTabelle also contains it;
                ' any other grid table is skipped.
                For Each elem As String In _VistaPadre.ElencoTabelle
                    If nometabella = elem Then
                        Dim Tab As CDati.CTabellaDB = MMain.DB.CreaCTabellaDB(MMain.NT.Sistema, elem)
                        ' The header is a SottoTabella-type field with a new Guid as its name and
                        ' the table's label as its caption.
                        Dim Campo As New CDati.CCampo(CDati.TipoCampo.SottoTabella, Guid.NewGuid.ToString(), Tab.EtichettaTabella, 3)
                        Dim CC As CDati.CCampoControllo = MMain.DB.CreaCCampoControllo(Campo)
                        CC.Stile.Add("CDT", MMain.NT.COLORE(System.Drawing.Color.White))
                        CC.Stile.Add("CDS", MMain.NT.COLORE(System.Drawing.Color.RoyalBlue))
                        CC.Stile.Add("TF", 1)
                        CC.Indice = indicecontrollo
                        indicecontrollo += 1
                        Me.CSchema1.AggiungiControlloCampo(CC, MMain.NT.Sistema, MMain.Errore)
                        CC.Controllo.ColoreSfondoCampo = Color.Red
                        CC.Larghezza = CDati.CCampo.TipLarghezza.Totale
                        CC.Controllo.ContenitoreScroll = Me.CSchema1.Contenitore
                        CC.Controllo.PaginaTab = Me.CSchema1.PaginaTAB
                        ' The outer loop over the sorted columns puts the fields in grid order
                        ' under their header. The inner loop finds the matching definition in the
                        ' parent's Campi JSON by table and field name.
                        For Each tt As OrdinamentoColonne In Colonne
                            For Each campo2 As JObject In _VistaPadre.Campi
                                If campo2("tablename").ToString = elem And campo2("fieldname").ToString = tt.nomecampo Then
                                    ' The key "table.field" equals the grid FieldName, and Riga
                                    ' uses it as a DataRow column name. The check stops a repeated
                                    ' column or a repeated Campi entry from adding a second
                                    ' control.
                                    If Not _ElencoCampi.ContainsKey(campo2("tablename").ToString & "." & campo2("fieldname").ToString) Then
                                        Dim cCampo As CDati.CCampoControllo = MMain.DB.CreaCCampoControllo(Tab.Campi(campo2("fieldname").ToString).Clone)
                                        cCampo.Larghezza = CDati.CCampo.TipLarghezza.Totale
                                        ' Tables without an entry in Padri become read-only and
                                        ' light gray, which matches Salva, because Salva only
                                        ' writes tables found in Padri. Inside Padri, SottoTabella
                                        ' fields are yellow and read-only, and every other type
                                        ' gets the normal field background.
                                        If Not Padri.ContainsKey(cCampo.NomeTabella) Then
                                            cCampo.Editabile = 0
                                            cCampo.Stile("CDS") = MMain.NT.COLORE(Color.LightGray)
                                        Else
                                            Select Case cCampo.TipoCampo
                                                Case CDati.TipoCampo.SottoTabella
                                                    cCampo.Stile("CDS") = MMain.NT.COLORE(Color.Yellow)
                                                    cCampo.Editabile = 0
                                                Case Else
                                                    cCampo.Stile("CDS") = MMain.NT.COLORE(MMain.NT.ColoreSfondoCampo)
                                            End Select
                                        End If
                                        Me.CSchema1.AggiungiControlloCampo(cCampo, MMain.NT.Sistema, MMain.Errore)
                                        cCampo.Controllo.ContenitoreScroll = Me.CSchema1.Contenitore
                                        cCampo.Controllo.PaginaTab = Me.CSchema1.PaginaTAB
                                        cCampo.Indice = indicecontrollo
                                        ' Gives the control a reference back to this form as its
                                        ' detail owner.
                                        cCampo.Controllo.Dettaglio = Me
                                        indicecontrollo += 1
                                        ' Each edit goes to CambioValoreCampo, which sets MODATT.
                                        ' LasciatoCampo does nothing.
                                        AddHandler cCampo.Controllo.CambioValore, AddressOf CambioValoreCampo
                                        AddHandler cCampo.Controllo.CampoLasciato, AddressOf LasciatoCampo
                                        _ElencoCampi.Add(campo2("tablename").ToString & "." & campo2("fieldname").ToString, cCampo)
                                    End If
                                End If
                            Next
                        Next
                    End If

                Next
            Next
            ' Lays out the controls once all of them are added, then clears MODATT so that the
            ' newly built form starts with no pending changes.
            Me.CSchema1.AllineaCampi()
            MODATT = False
        End Set
    End Property
    ''' <summary>
    ''' Map from "table.field" to its control. VistaPadre fills it, Riga loads values through it,
    ''' and Salva walks it.
    ''' </summary>
    Private _ElencoCampi As New Dictionary(Of String, CDati.CCampoControllo)
    ''' <summary>
    ''' The record on display. Salva writes each value back into it after a successful UPDATE.
    ''' </summary>
    Private _Riga As DataRow = Nothing
    ''' <summary>
    ''' A System.Timers.Timer raises Elapsed on a pool thread, which is why the status methods check
    ''' InvokeRequired.
    ''' </summary>
    Private Timer1 As New System.Timers.Timer
    ''' <summary>
    ''' Table name mapped to that table's link data. VistaPadre and Riga replace it, and Salva
    ''' updates its gguid entries after inserting rows.
    ''' </summary>
    Public Padri As New Dictionary(Of String, Dictionary(Of String, String))

    ''' <summary>
    ''' Sets a zero width on column 3 of the status strip, shows READY, and prepares the timer
    ''' stopped with a 5000 ms interval. The error, confirm and warning methods start the timer, and
    ''' its tick restores READY and stops it, so each message stays up for about five seconds.
    ''' </summary>
    Public Sub New()

        ' Chiamata richiesta da Progettazione Windows Form.
        InitializeComponent()

        ' Aggiungere le eventuali istruzioni di inizializzazione dopo la chiamata a InitializeComponent().
        Me.CSchema1.Contenitore.BackColor = MMain.NT.ColoreSfondoFinestre
        Me.Text = MMain.NT.TR("VIEW")

        Me.TableLayoutPanel6.ColumnStyles(3).Width = 0.0!
        Me.Label1.Text = MMain.NT.TR("READY")

        Timer1.Stop()
        Timer1.Interval = 5000
        AddHandler Timer1.Elapsed, AddressOf Timer1_Tick
    End Sub

    Public Sub VisualizzaPromemoria() Implements IDettaglio.VisualizzaPromemoria
    End Sub

    ''' <summary>
    ''' Runs on a pool thread. VisualizzaNormale marshals the UI update itself, and Stop makes the
    ''' timer fire once per message.
    ''' </summary>
    Private Sub Timer1_Tick(obj As Object, e As EventArgs)
        VisualizzaNormale(MMain.NT.TR("READY"))
        Timer1.Stop()
    End Sub
    ''' <summary>
    ''' Restores the neutral look: a WhiteSmoke strip, black text and colored links. Off the UI
    ''' thread it calls itself again through MMain.FM.Invoke with the same message.
    ''' </summary>
    Private Sub VisualizzaNormale(ByVal Messaggio As String)
        If Me.InvokeRequired Then
            Dim d As New CallBackVisualizza(AddressOf VisualizzaNormale)
            MMain.FM.Invoke(d, New Object() {Messaggio})
        Else
            Me.TableLayoutPanel6.BackColor = Color.WhiteSmoke
            Me.Label1.ForeColor = Color.Black
            Me.HyperlinkLabelControl3.Appearance.LinkColor = Color.RoyalBlue
            Me.HyperlinkLabelControl2.Appearance.LinkColor = Color.Green
            Me.HyperlinkLabelControl1.Appearance.LinkColor = Color.IndianRed
            Me.Label1.Text = Messaggio
        End If
    End Sub

    ''' <summary>
    ''' Shows a red strip with white text and links, and writes the message to the error log; it is
    ''' the only status method that logs. It then starts the timer that reverts to READY.
    ''' </summary>
    Public Sub VisualizzaErrore(ByVal messaggio As String) Implements IDettaglio.VisualizzaErrore
        If Me.InvokeRequired Then
            Dim d As New CallBackVisualizza(AddressOf VisualizzaErrore)
            MMain.FM.Invoke(d, New Object() {messaggio})
        Else
            Me.TableLayoutPanel6.BackColor = Color.IndianRed
            Me.Label1.ForeColor = Color.White
            Me.HyperlinkLabelControl3.Appearance.LinkColor = Color.White
            Me.HyperlinkLabelControl2.Appearance.LinkColor = Color.White
            Me.HyperlinkLabelControl1.Appearance.LinkColor = Color.White
            MMain.ScriviErrorLog(messaggio)
            Me.Label1.Text = messaggio
            Timer1.Start()
        End If
    End Sub

    ''' <summary>
    ''' Same pattern as VisualizzaErrore with a ForestGreen strip and no logging.
    ''' </summary>
    Public Sub VisualizzaConferma(ByVal messaggio As String) Implements IDettaglio.VisualizzaConferma
        If Me.InvokeRequired Then
            Dim d As New CallBackVisualizza(AddressOf VisualizzaConferma)
            MMain.FM.Invoke(d, New Object() {messaggio})
        Else
            Me.TableLayoutPanel6.BackColor = Color.ForestGreen
            Me.Label1.ForeColor = Color.White
            Me.HyperlinkLabelControl3.Appearance.LinkColor = Color.White
            Me.HyperlinkLabelControl2.Appearance.LinkColor = Color.White
            Me.HyperlinkLabelControl1.Appearance.LinkColor = Color.White
            Me.Label1.Text = messaggio
            Timer1.Start()
        End If
    End Sub

    ''' <summary>
    ''' Same pattern as VisualizzaErrore with a DarkOrange strip and no logging.
    ''' </summary>
    Public Sub VisualizzaWarning(ByVal messaggio As String) Implements IDettaglio.VisualizzaWarning
        If Me.InvokeRequired Then
            Dim d As New CallBackVisualizza(AddressOf VisualizzaWarning)
            MMain.FM.Invoke(d, New Object() {messaggio})
        Else
            Me.TableLayoutPanel6.BackColor = Color.DarkOrange
            Me.Label1.ForeColor = Color.White
            Me.HyperlinkLabelControl3.Appearance.LinkColor = Color.White
            Me.HyperlinkLabelControl2.Appearance.LinkColor = Color.White
            Me.HyperlinkLabelControl1.Appearance.LinkColor = Color.White
            Me.Label1.Text = messaggio
            Timer1.Start()
        End If
    End Sub

    ''' <summary>
    ''' Stores the row and reloads Padri from the row's own xxxxx_traccia_record, replacing the copy
    ''' read by VistaPadre. Columns with no entry in _ElencoCampi are ignored, so if VistaPadre has
    ''' not been set, nothing is loaded.
    ''' </summary>
    Public Property Riga As DataRow
        Get
            Return _Riga
        End Get
        Set(value As DataRow)
            _Riga = value
            Me.Padri = JsonConvert.DeserializeObject(Of Dictionary(Of String, Dictionary(Of String, String)))(_Riga("xxxxx_traccia_record"))

            For Each colonna As DataColumn In _Riga.Table.Columns
                If _ElencoCampi.ContainsKey(colonna.ColumnName) Then
                    Dim cc As CDati.CCampoControllo = _ElencoCampi.Item(colonna.ColumnName)
                    cc(True) = _Riga.Item(colonna.ColumnName)
                    ' The baseline Salva compares against. Setting it to the loaded value means
                    ' that only later edits count as changes.
                    cc.ValoreCampoOLD = _Riga.Item(colonna.ColumnName)
                    If Not IsNothing(_ElencoCampi.Item(colonna.ColumnName).Controllo) Then
                        _ElencoCampi.Item(colonna.ColumnName).Controllo(True) = _Riga.Item(colonna.ColumnName)
                    End If
                End If
            Next
        End Set
    End Property

    ''' <summary>
    ''' From here on, the IDettaglio members without real storage return Nothing, "" or a new list
    ''' and discard assigned values. A Boolean that returns Nothing reads as False, and the
    ''' DockStyle one reads as DockStyle.None.
    ''' </summary>
    Public Property Cursore As Cursor Implements IDettaglio.Cursore
        Get
            Return Nothing
        End Get
        Set(value As Cursor)

        End Set
    End Property

    Public Property ListaPannelli As List(Of IPanelE) Implements IDettaglio.ListaPannelli
        Get
            Return Nothing
        End Get
        Set(value As List(Of IPanelE))

        End Set
    End Property

    Public Property BloccaSalvataggioPerScript As Boolean Implements IDettaglio.BloccaSalvataggioPerScript
        Get
            Return Nothing
        End Get
        Set(value As Boolean)

        End Set
    End Property

    Public Property BloccaPromemoria As Boolean Implements IDettaglio.BloccaPromemoria
        Get
            Return Nothing
        End Get
        Set(value As Boolean)

        End Set
    End Property

    Public Property ControlloUTA As IUTA Implements IDettaglio.ControlloUTA
        Get
            Return Nothing
        End Get
        Set(value As IUTA)

        End Set
    End Property

    Public ReadOnly Property ControlloPromemoria As CPromemoria Implements IDettaglio.ControlloPromemoria
        Get
            Return Nothing
        End Get
    End Property

    Public Property CampiNONDuplicabili() As List(Of String) Implements IDettaglio.CampiNONDuplicabili
        Get
            Return Nothing
        End Get
        Set(value As List(Of String))

        End Set
    End Property

    Public Property Ripartitori() As List(Of CLRipartitore) Implements IDettaglio.Ripartitori
        Get
            Return Nothing
        End Get
        Set(value As List(Of CLRipartitore))

        End Set
    End Property

    Public Property ElencoTEMPFile() As Dictionary(Of String, CDati.CTEMPFile) Implements IDettaglio.ElencoTEMPFile
        Get
            Return Nothing
        End Get
        Set(value As Dictionary(Of String, CDati.CTEMPFile))

        End Set
    End Property

    Public Property TriggerLettura() As List(Of JObject) Implements IDettaglio.TriggerLettura
        Get
            Return Nothing
        End Get
        Set(value As List(Of JObject))

        End Set
    End Property

    Public Property TriggerScrittura() As List(Of JObject) Implements IDettaglio.TriggerScrittura
        Get
            Return Nothing
        End Get
        Set(value As List(Of JObject))

        End Set
    End Property

    Public Property ChiaviTrigger() As Dictionary(Of String, Object) Implements IDettaglio.ChiaviTrigger
        Get
            Return Nothing
        End Get
        Set(value As Dictionary(Of String, Object))

        End Set
    End Property

    Public Property ChiaviEspressioni() As Dictionary(Of String, Object) Implements IDettaglio.ChiaviEspressioni
        Get
            Return Nothing
        End Get
        Set(value As Dictionary(Of String, Object))

        End Set
    End Property

    Public Property GGUID() As String Implements IDettaglio.GGUID
        Get
            Return ""
        End Get
        Set(value As String)

        End Set
    End Property

    Public Property NomeTabella() As String Implements IDettaglio.NomeTabella
        Get
            Return ""
        End Get
        Set(value As String)

        End Set
    End Property

    Public Property TabellaDB() As CDati.CTabellaDB Implements IDettaglio.TabellaDB
        Get
            Return Nothing
        End Get
        Set(value As CDati.CTabellaDB)

        End Set
    End Property

    Public Property VoceMenu() As DevExpress.XtraBars.Navigation.AccordionControlElement Implements IDettaglio.VoceMenu
        Get
            Return Nothing
        End Get
        Set(value As DevExpress.XtraBars.Navigation.AccordionControlElement)

        End Set
    End Property

    Public Property TABPrecedente() As DevExpress.XtraTab.XtraTabPage Implements IDettaglio.TABPrecedente
        Get
            Return Nothing
        End Get
        Set(value As DevExpress.XtraTab.XtraTabPage)

        End Set
    End Property

    ''' <summary>
    ''' The one interface collection with real storage. Assigning a new dictionary replaces the map
    ''' that Riga and Salva use.
    ''' </summary>
    Public Property ElencoCampi() As Dictionary(Of String, CDati.CCampoControllo) Implements IDettaglio.ElencoCampi
        Get
            Return _ElencoCampi
        End Get
        Set(value As Dictionary(Of String, CDati.CCampoControllo))
            _ElencoCampi = value
        End Set
    End Property

    Public Property PaginaTAB() As DevExpress.XtraTab.XtraTabPage Implements IDettaglio.PaginaTAB
        Get
            Return Nothing
        End Get
        Set(value As DevExpress.XtraTab.XtraTabPage)

        End Set
    End Property

    Public Property Etichetta() As String Implements IDettaglio.Etichetta
        Get
            Return ""
        End Get
        Set(value As String)

        End Set
    End Property
    ''' <summary>
    ''' Set True by every change notification. It is cleared after VistaPadre builds the form, at
    ''' the end of a successful Salva, and by the "CHIUDI" choice, and FormClosing checks it.
    ''' </summary>
    Public Property MODATT() As Boolean Implements IDettaglio.MODATT

    ''' <summary>
    ''' Not part of IDettaglio. It always reads "" and ignores assignments.
    ''' </summary>
    Public Property ValoreCampo(ByVal NomeCampo As String) As Object
        Get
            Return ""
        End Get
        Set(value As Object)

        End Set
    End Property

    Public Property TabelleAggiuntive() As Dictionary(Of String, CTabella) Implements IDettaglio.TabelleAggiuntive
        Get
            Return Nothing
        End Get
        Set(value As Dictionary(Of String, CTabella))

        End Set
    End Property

    Public Property SottoTabelleLocali() As Dictionary(Of String, CBOXSottoTabella) Implements IDettaglio.SottoTabelleLocali
        Get
            Return Nothing
        End Get
        Set(value As Dictionary(Of String, CBOXSottoTabella))

        End Set
    End Property

    Public Property BLOCCAMODATT() As Boolean Implements IDettaglio.BLOCCAMODATT
        Get
            Return Nothing
        End Get
        Set(value As Boolean)

        End Set
    End Property

    Public Property Obbligatori As List(Of String) Implements IDettaglio.Obbligatori
        Get
            Return Nothing
        End Get
        Set(value As List(Of String))

        End Set
    End Property

    Public Property Contatori() As List(Of String) Implements IDettaglio.Contatori
        Get
            Return Nothing
        End Get
        Set(value As List(Of String))

        End Set
    End Property

    Public Property CampiElenchiUtenti() As List(Of String) Implements IDettaglio.CampiElenchiUtenti
        Get
            Return Nothing
        End Get
        Set(value As List(Of String))

        End Set
    End Property

    Public ReadOnly Property PortaTAB As DevExpress.XtraTab.XtraTabControl Implements IDettaglio.PortaTAB
        Get
            Return Nothing
        End Get
    End Property

    Public Property Aggancio() As DockStyle Implements IDettaglio.Aggancio
        Get
            Return Nothing
        End Get
        Set(value As DockStyle)

        End Set
    End Property

    Public Property Espressioni() As List(Of JObject) Implements IDettaglio.Espressioni
        Get
            Return Nothing
        End Get
        Set(value As List(Of JObject))

        End Set
    End Property

    Public Property Editabile() As Boolean Implements IDettaglio.Editabile
        Get
            Return Nothing
        End Get
        Set(value As Boolean)

        End Set
    End Property

    Public Property TabelleDuplicazioni() As List(Of Object()) Implements IDettaglio.TabelleDuplicazioni
        Get
            Return Nothing
        End Get
        Set(value As List(Of Object()))

        End Set
    End Property

    Public Property FORMD As FDettaglioA Implements IDettaglio.FORMD
        Get
            Return Nothing
        End Get
        Set(value As FDettaglioA)

        End Set
    End Property

    Public Property EspressioniDiverse As Boolean Implements IDettaglio.EspressioniDiverse
        Get
            Return Nothing
        End Get
        Set(value As Boolean)

        End Set
    End Property

    Public Property DocumentiInSospeso As CDocumentiSospeso Implements IDettaglio.DocumentiInSospeso
        Get
            Return Nothing
        End Get
        Set(value As CDocumentiSospeso)

        End Set
    End Property

    Public Property Storico As CStorico Implements IDettaglio.Storico
        Get
            Return Nothing
        End Get
        Set(value As CStorico)

        End Set
    End Property

    ''' <summary>
    ''' Returns a new empty list on each read, so anything added to the result is lost.
    ''' </summary>
    Public Property ElencoMail As List(Of String) Implements IDettaglio.ElencoMail
        Get
            Return New List(Of String)
        End Get
        Set(value As List(Of String))

        End Set
    End Property

    Public Property ElencoTemplateMail() As List(Of Object()) Implements IDettaglio.ElencoTemplateMail
        Get
            Return Nothing
        End Get
        Set(value As List(Of Object()))

        End Set
    End Property

    Public Property IconaBianca As Image Implements IDettaglio.IconaBianca
        Get
            Return Nothing
        End Get
        Set(value As Image)

        End Set
    End Property

    ''' <summary>
    ''' Runs Salva with the shared MMain.Errore and shows either its message or the SAVECOMPLETE
    ''' text.
    ''' </summary>
    Private Sub HyperlinkLabelControl3_Click(sender As Object, e As EventArgs) Handles HyperlinkLabelControl3.Click
        Dim ok As Boolean = Me.Salva(MMain.Errore)
        If Not ok Then
            Me.VisualizzaErrore(MMain.Errore.MessaggioErrore)
        Else
            Me.VisualizzaConferma(MMain.NT.TR("SAVECOMPLETE"))
        End If
    End Sub

    ''' <summary>
    ''' Goes through FormClosing, which cancels the close and asks about saving while MODATT is
    ''' True.
    ''' </summary>
    Private Sub HyperlinkLabelControl1_Click(sender As Object, e As EventArgs) Handles HyperlinkLabelControl1.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Walks every field. For each changed one it builds and runs an UPDATE on its table, keyed by
    ''' that table's gguid in Padri, inserting the row first when the gguid is "X". Any failure
    ''' returns False at once, so fields already written stay written and keep their new baselines.
    ''' </summary>
    Public Function Salva(ByRef errore As CPocketSell.CErrore) As Boolean Implements IDettaglio.Salva
        Try
            Dim ListaTabelleDaAggiornare As New List(Of String)
            Dim MODATTIVO As Boolean = False

            ' Loops over a copy of the keys, so the iteration does not depend on the dictionary
            ' itself.
            For Each cc As String In New List(Of String)(_ElencoCampi.Keys)
                Dim modificato As Boolean = False
                ' The statement starts in every case, but it only runs when a branch below marks
                ' the field as changed.
                Dim query As String = "UPDATE " & _ElencoCampi(cc).NomeTabella & " SET "
                Dim CC1 As CDati.CCampoControllo = _ElencoCampi(cc)
                ' Date fields count as changed when exactly one of the old and new values is
                ' DBNull, or when both are set and differ. That lets a date be cleared to NULL.
                If CC1.TipoCampo = CDati.TipoCampo.Data Then
                    If IsDBNull(CC1.ValoreCampoOLD) = False Then
                        If IsDBNull(CC1(False)) Then
                            modificato = True
                            query &= "[" & CC1.NomeCampo & "]=" & MMain.DB.PreparaCampoXSQL(CC1.TipoCampo, MMain.NT.Sistema.TipoDB, CC1(False)) & ","
                        Else
                            If CC1(False) <> CC1.ValoreCampoOLD Then
                                modificato = True
                                query &= "[" & CC1.NomeCampo & "]=" & MMain.DB.PreparaCampoXSQL(CC1.TipoCampo, MMain.NT.Sistema.TipoDB, CC1(False)) & ","
                            End If
                        End If
                    Else
                        If IsDBNull(CC1(False)) = False Then
                            modificato = True
                            query &= "[" & CC1.NomeCampo & "]=" & MMain.DB.PreparaCampoXSQL(CC1.TipoCampo, MMain.NT.Sistema.TipoDB, CC1(False)) & ","
                        End If
                    End If
                End If

                ' Every other type except Separatore, Pulsante and Html counts as changed when the
                ' new value is not DBNull and the baseline is Nothing, DBNull or different. A
                ' value cleared to DBNull is not picked up by this branch.
                If CC1.TipoCampo <> CDati.TipoCampo.Separatore And CC1.TipoCampo <> CDati.TipoCampo.Pulsante And CC1.TipoCampo <> CDati.TipoCampo.Html Then
                    If IsDBNull(CC1(False)) = False Then
                        If CC1.TipoCampo <> CDati.TipoCampo.Data Then
                            If IsNothing(CC1.ValoreCampoOLD) OrElse IsDBNull(CC1.ValoreCampoOLD) OrElse CC1(False) <> CC1.ValoreCampoOLD Then
                                ' gguid, tidc and utc are never written by an UPDATE here.
                                If CC1.NomeCampo <> "gguid" And CC1.NomeCampo <> "tidc" And CC1.NomeCampo <> "utc" Then
                                    modificato = True
                                    query &= "[" & CC1.NomeCampo & "]=" & MMain.DB.PreparaCampoXSQL(CC1.TipoCampo, MMain.NT.Sistema.TipoDB, CC1(False)) & ","
                                End If
                            End If
                        End If
                    End If
                End If

                ' Only tables in Padri are written, and only when this field changed.
                If Me.Padri.ContainsKey(_ElencoCampi(cc).NomeTabella) And modificato = True Then
                    ' "X" triggers an insert. A fresh row gets gguid, utc, tidc, NN and CC when
                    ' those columns exist. The link field named by fname gets fvalue, and fname2
                    ' gets fvalue2 when fname2 is not "".
                    If Me.Padri.Item(_ElencoCampi(cc).NomeTabella).Item("gguid") = "X" Then
                        Dim Tabella As DataTable = MMain.NT.Sistema.Tabella("SELECT * FROM " & _ElencoCampi(cc).NomeTabella & " WHERE gguid='X'")

                        Dim RNuova As DataRow = MMain.DB.AggiungiRigaVuota(MMain.NT.Sistema, Tabella, errore)
                        If IsNothing(RNuova) Then
                            Return False
                        Else
                            If Tabella.Columns.Contains("gguid") = True Then
                                RNuova.Item("gguid") = MMain.DB.GGUIDCORTO()
                            End If
                            If Tabella.Columns.Contains("utc") = True Then
                                RNuova.Item("utc") = MMain.NT.Sistema.NomeUtente
                            End If
                            If Tabella.Columns.Contains("tidc") = True Then
                                RNuova.Item("tidc") = MMain.NT.NTID()
                            End If
                            If Tabella.Columns.Contains("NN") = True Then
                                RNuova.Item("NN") = True
                            End If
                            If Tabella.Columns.Contains("CC") = True Then
                                RNuova.Item("CC") = 0
                            End If

                            RNuova.Item(Me.Padri.Item(_ElencoCampi(cc).NomeTabella).Item("fname")) = Me.Padri.Item(_ElencoCampi(cc).NomeTabella).Item("fvalue")
                            If Me.Padri.Item(_ElencoCampi(cc).NomeTabella).Item("fname2") <> "" Then
                                RNuova.Item(Me.Padri.Item(_ElencoCampi(cc).NomeTabella).Item("fname2")) = Me.Padri.Item(_ElencoCampi(cc).NomeTabella).Item("fvalue2")
                            End If

                            If Tabella.Columns.Contains("NN") = True Then
                                RNuova.Item("NN") = True
                            End If

                            ' After a successful save, the new gguid goes into Padri and is
                            ' serialized back into the parent's current row. For example, two
                            ' edited fields of one "X" table insert once: the first inserts and
                            ' updates, and the second finds the real gguid and only updates.
                            Dim ok As Boolean = MMain.DB.SalvaDatiRiga(_ElencoCampi(cc).NomeTabella, RNuova, MMain.NT.Sistema, errore, Nothing, True)
                            If ok = False Then
                                Return False
                            Else
                                Me.Padri.Item(_ElencoCampi(cc).NomeTabella).Item("gguid") = RNuova.Item("gguid")
                                _VistaPadre.CTabella3.RigaAttualeTabella("xxxxx_traccia_record") = JsonConvert.SerializeObject(Me.Padri)
                            End If
                        End If
                    End If

                    ' Mid drops the trailing comma, and single quotes in the gguid are doubled.
                    ' For example, "UPDATE t SET [a]=<v>," becomes "UPDATE t SET [a]=<v> WHERE
                    ' gguid='ab''c'".
                    query = Mid(query, 1, Len(query) - 1) & " WHERE gguid='" & Replace(Me.Padri.Item(_ElencoCampi(cc).NomeTabella).Item("gguid"), "'", "''") & "'"
                    Dim ok1 As Boolean = MMain.NT.Sistema.EseguiSQL(query, errore, "126B", False)
                    If ok1 = False Then
                        Return False
                    Else
                        ' Records the table once for refreshing later, moves the baseline to the
                        ' saved value and copies it into _Riga.
                        If Not ListaTabelleDaAggiornare.Contains(_ElencoCampi(cc).NomeTabella) Then ListaTabelleDaAggiornare.Add(_ElencoCampi(cc).NomeTabella)
                        CC1.ValoreCampoOLD = CC1(False)
                        _Riga.Item(cc) = CC1(False)
                        MODATTIVO = True
                    End If
                End If
            Next

            ' Runs only if at least one UPDATE succeeded. For a cloud system it flags and starts a
            ' silent sync and ignores any exception from it, so a failed sync does not fail the
            ' save. It then refreshes each updated table and returns False on the first refresh
            ' that fails.
            If MODATTIVO Then
                If Not IsNothing(MMain.NT.Sistema) Then
                    If MMain.NT.Sistema.Cloud = True Then
                        Try
                            MMain.DB.DASINCRONIZZARE = True
                            MMain.FM.SincronizzaSilenzioso()
                        Catch ex As Exception
                        End Try
                    End If
                End If

                If Not IsNothing(MMain.FM) Then
                    For Each nometabella As String In ListaTabelleDaAggiornare
                        Dim ok As Boolean = MMain.FM.ForzaAggiornaAnagrafica(nometabella, errore)
                        If Not ok Then
                            Return False
                        End If
                    Next
                End If
            End If
            ' Reached only when every step succeeded. Any early Return False leaves MODATT True.
            Me.MODATT = False
        Catch ex As Exception
            ' Any exception becomes error code E963 with the exception's message.
            errore.CodiceErrore = "E963"
            errore.MessaggioErrore = ex.Message
            Return False
        End Try

        Return True

    End Function

    ''' <summary>
    ''' Always reports that closing the detail did not succeed.
    ''' </summary>
    Public Function ChiudiDettaglio(ByRef errore As CPocketSell.CErrore) As Boolean Implements IDettaglio.ChiudiDettaglio
        Return False
    End Function


    ''' <summary>
    ''' Marks unsaved changes. VistaPadre wires it to each field control's CambioValore event.
    ''' </summary>
    Public Sub CambioValoreCampo(Campo As CDati.CCampoControllo) Implements IDettaglio.CambioValoreCampo

        Me.MODATT = True

    End Sub
    Public Sub LasciatoCampo(Campo As CDati.CCampoControllo) Implements IDettaglio.LasciatoCampo

    End Sub
    Public Sub SettaGGUID(Valore As String) Implements IDettaglio.SettaGGUID
    End Sub
    Public Function MODATTTabelleAggiuntive() As Boolean Implements IDettaglio.MODATTTabelleAggiuntive
        Return False
    End Function

    Public Function MODATTUTA() As Boolean Implements IDettaglio.MODATTUTA
        Return False
    End Function

    ''' <summary>
    ''' Table and repository change notifications also only mark the form as modified.
    ''' </summary>
    Public Sub CambioValoriTabella(Tabella As CTabella, Campo As CDati.CCampoControllo, Riga As DataRow, ByVal CalcolaEspressioni As Boolean) Implements IDettaglio.CambioValoriTabella
        Me.MODATT = True
    End Sub

    Public Sub CambioValoreRepository(sender As Object, e As EventArgs) Implements IDettaglio.CambioValoreRepository
        Me.MODATT = True
    End Sub

    Public Sub BottoneElenco(ByVal sender As Object, ByVal e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) Implements IDettaglio.BottoneElenco

    End Sub
    Public Function AggiungiRigaTabellaAggiuntiva(ByVal NomeTabella As String) As DataRow Implements IDettaglio.AggiungiRigaTabellaAggiuntiva
        Return Nothing
    End Function

    ''' <summary>
    ''' With unsaved changes it cancels the close and opens a popup at the mouse with YES and NO
    ''' items. Each item's Tag is an array whose element 0 names the action PremoBottonePOP should
    ''' take.
    ''' </summary>
    Private Sub FBoxVista_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        If Me.MODATT = True Then
            MMain.FM.ResettaPopMenu()
            MMain.FM.AggiungiTestoPopMenu(MMain.NT.TR("SAVE?"), My.Resources.Resources.diskette32, True)
            AddHandler MMain.FM.AggiungiVocePopMenu(MMain.NT.TR("YES"), New Object() {"SALVAECHIUDI"}, My.Resources.Resources.checkmark32, True).ItemClick, AddressOf PremoBottonePOP
            AddHandler MMain.FM.AggiungiVocePopMenu(MMain.NT.TR("NO"), New Object() {"CHIUDI"}, My.Resources.Resources.close32, True).ItemClick, AddressOf PremoBottonePOP

            MMain.FM.PM.AddItems(MMain.FM.BottoniMenuPop.ToArray)
            MMain.FM.PM.ShowPopup(Control.MousePosition)
            e.Cancel = True
        End If
    End Sub
    ''' <summary>
    ''' For CHIUDI, clearing MODATT lets the second Close pass FormClosing. For SALVAECHIUDI, a
    ''' failed Salva leaves MODATT True, so Close is cancelled again and the prompt comes back after
    ''' the error is shown.
    ''' </summary>
    Friend Sub PremoBottonePOP(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs)
        Select Case e.Item.Tag(0)
            Case "CHIUDI"
                Me.MODATT = False
                Me.Close()
            Case "SALVAECHIUDI"
                Dim ok As Boolean = Me.Salva(MMain.Errore)
                If Not ok Then
                    Me.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                End If
                Me.Close()
        End Select

    End Sub
    ''' <summary>
    ''' Shows the wait cursor on both forms while the fields are laid out, then restores the default
    ''' cursor.
    ''' </summary>
    Private Sub FBoxVista_Load(sender As Object, e As EventArgs) Handles Me.Load
        MMain.FM.Cursor = Cursors.WaitCursor
        Me.Cursor = Cursors.WaitCursor

        Me.CSchema1.AllineaCampi()

        MMain.FM.Cursor = Cursors.Default
        Me.Cursor = Cursors.Default

    End Sub
End Class
