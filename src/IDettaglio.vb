Imports System.Windows.Forms
Imports DevExpress.XtraBars.Navigation
Imports DevExpress.XtraTab
Imports Newtonsoft.Json.Linq

''' <summary>
''' This interface has no access modifier, so it is Friend and only this assembly can implement it.
''' It still holds the Public IPanelE panels.
''' </summary>
Interface IDettaglio

    'Proprietà
    Property Cursore As Cursor
    ''' <summary>
    ''' Panels are held through the Public IPanelE contract, so panels from other assemblies can be
    ''' part of a detail.
    ''' </summary>
    Property ListaPannelli As List(Of IPanelE)
    ' permette di non salvare in caso di salvataggio per script (MODATT)
    Property BloccaSalvataggioPerScript As Boolean
    ' permette di non visualizzare il promemoria nel caso del ritardo lettura
    Property BloccaPromemoria As Boolean
    Property ControlloUTA As IUTA
    ''' <summary>
    ''' This property is ReadOnly, so the reminder object is exposed but cannot be replaced through
    ''' this interface.
    ''' </summary>
    ReadOnly Property ControlloPromemoria As CPromemoria
    'Gestione doppioni
    Property CampiNONDuplicabili As List(Of String)
    Property Ripartitori As List(Of CLRipartitore)
    Property TABRipartitore As XtraTabPage
    Sub VisualizzaPromemoria()
    'Elenco dei file temporanei
    Property ElencoTEMPFile As Dictionary(Of String, CDati.CTEMPFile)
    'Trigger di lettura in chiave JSON
    Property TriggerLettura As List(Of JObject)
    'Trigger di scrittura in chiave JSON
    Property TriggerScrittura As List(Of JObject)
    'Le chiavi utilizzate nei trigger
    Property ChiaviTrigger As Dictionary(Of String, Object)
    'Le chiavi utilizzate nelle espressioni
    Property ChiaviEspressioni As Dictionary(Of String, Object)
    Property GGUID As String

    'Metodi
    Function Salva(ByRef errore As CPocketSell.CErrore) As Boolean

    Property NomeTabella As String
    Property TabellaDB As CDati.CTabellaDB

    Property VoceMenu As AccordionControlElement
    Property TABPrecedente As XtraTabPage
    Property ElencoCampi As Dictionary(Of String, CDati.CCampoControllo)
    Property PaginaTAB As XtraTabPage
    Property Etichetta As String
    Property MODATT As Boolean
    Function ChiudiDettaglio(ByRef errore As CPocketSell.CErrore) As Boolean
    Sub CambioValoreCampo(Campo As CDati.CCampoControllo)
    ''' <summary>
    ''' Viene chiamata quando si lascia un campo
    ''' </summary>
    Sub LasciatoCampo(Campo As CDati.CCampoControllo)
    Property TabelleAggiuntive As Dictionary(Of String, CTabella)
    Property SottoTabelleLocali As Dictionary(Of String, CBOXSottoTabella)
    Sub SettaGGUID(Valore As String)
    Property BLOCCAMODATT As Boolean
    Property Obbligatori As List(Of String)
    Property Contatori As List(Of String)
    ''' <summary>
    ''' This property is ReadOnly, so callers get the tab control but cannot replace it through this
    ''' interface.
    ''' </summary>
    ReadOnly Property PortaTAB As DevExpress.XtraTab.XtraTabControl
    Property Aggancio As Windows.Forms.DockStyle
    Property Espressioni As List(Of JObject)
    Function MODATTTabelleAggiuntive() As Boolean
    Function MODATTUTA() As Boolean
    Sub CambioValoriTabella(Tabella As CTabella, Campo As CDati.CCampoControllo, Riga As DataRow, CalcolaEspressioni As Boolean)
    'Gestione documenti associati e documenti sospenso
    Property Editabile As Boolean
    Property CampiElenchiUtenti As List(Of String)
    ''' <summary>
    ''' Lista per la gestione dei doppioni, ogni elemento della lista a sua volta è una lista con due elementi
    ''' Il primo elemento contiene il nome della tabella che viene duplicata
    ''' Il secondo elemento contiene a sua volta una collezione di elementi che sono chiave valore
    ''' La chiave è il nome del campo e nel valore lo script che permette di ottenere il suo valore
    ''' </summary>
    Property TabelleDuplicazioni As List(Of Object())

    Property FORMD As FDettaglioA
    Property EspressioniDiverse As Boolean
    Property DocumentiInSospeso As CDocumentiSospeso
    Property Storico As CStorico

    Property ElencoMail As List(Of String)
    Property ElencoTemplateMail As List(Of Object())
    'Icona Legenda
    Property IconaBianca As Image

    ''' <summary>
    ''' This method has the standard EventHandler signature, so it can be attached to control events
    ''' with AddHandler.
    ''' </summary>
    Sub CambioValoreRepository(sender As Object, e As EventArgs)
    ''' <summary>
    ''' This method matches the DevExpress ButtonPressed handler signature, so it can be attached to
    ''' editor button events.
    ''' </summary>
    Sub BottoneElenco(sender As Object, e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs)
    Function AggiungiRigaTabellaAggiuntiva(NomeTabella As String) As DataRow
    Sub VisualizzaErrore(messaggio As String)
    Sub VisualizzaConferma(messaggio As String)
    Sub VisualizzaWarning(messaggio As String)
    'Gestione Correttiva
    Property AbilitaSalva As Boolean
    Property AbilitaAzioni As Boolean
End Interface
