Imports DevExpress.XtraTab
Imports TXTextControl

''' <summary>
''' This interface is Friend, so print editors are visible only inside this assembly.
''' </summary>
Friend Interface IEditorStampa
    'Proprietà standard dell' editor
    Property PaginaTAB As XtraTabPage
    Property NomeTabellaPadre As String
    'Informazioni base per la creazione e gestione: GGUID, NomeStampa
    'Se non esiste il GGUID è una nuova stampa
    Property StringheSQL As List(Of Dictionary(Of String, Object))
    'La stringa SQL ha campi:
    'Nome tabella
    'Direzione DB -> Word, Word -> DB, Nessuno.
    Property NomeStampa As String
    Property GGUID As String
    'Proprietà di formato, Size e Margini e orientamento
    Property NomeFormatoPagina As String
    Property KindPagina As String
    ''' <summary>
    ''' Page size and margins are Long values and the interface fixes no unit, so implementations
    ''' must agree on one.
    ''' </summary>
    Property AltezzaPagina As Long
    Property LarghezzaPagina As Long
    Property MargineSuperiore As Long
    Property MargineInferiore As Long
    Property MargineDestro As Long
    Property MargineSinistro As Long
    Property InOrizzontale As Boolean
    Property TitoloStampa As String
    Property TestoSelezionato As TextControl
    Property DockC As Windows.Forms.DockStyle
    Property SelettoreCampo As CSelettoreCampo

    'default 1: Visibile sempre, 0.5 Visibile solo nel dettaglio, 0 Visibile solo nell'editor di stampa.
    Property Visualizzabile As Double
    'Elenco delle stampe cui appartiene l'editor
    Property ElencoStampe As CElencoStampe
    Property ModuloContinuo As Boolean
    'Gestione dei campi
    Function TrovaCampi(NomeTabella As String, ByRef errore As CPocketSell.CErrore) As List(Of String)
    Function EliminaCampi(NomeTabella As String, ByRef errore As CPocketSell.CErrore) As Boolean
End Interface
