' Declares the designer-side half of a grid-based UserControl that implements IControlloCampo. It
' holds the child controls (two table layouts, a panel, a label, a DevExpress grid with its view,
' a button editor and two image lists) and the shared state used to configure and track the table.
' That state covers expressions, triggers, field definitions, local sub-tables, colours, modifiers
' and barcode settings. It also declares the events raised for row additions, deletions, clicks,
' reordering, filtering and value changes. Dispose releases the component container and then
' always calls the base Dispose.
Imports System.Data.OleDb
Imports System.ComponentModel
Imports System.Security.Permissions
Imports TXTextControl
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraEditors
Imports Newtonsoft.Json.Linq
Imports System.Windows.Forms
Imports DevExpress.Utils
Imports DevExpress.XtraReports.UI
Imports DevExpress.XtraGauges.Core.Model
Imports Newtonsoft.Json
Imports DevExpress.XtraBars.Docking2010
Imports Zenrerex.My.Resources
Imports DevExpress.XtraCharts
Imports DevExpress.XtraTreeList

<Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class CTabella
    Inherits System.Windows.Forms.UserControl
    Implements IControlloCampo

    'UserControl esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally makes sure the base control is disposed even if disposing the component
        ' container throws.
        Try
            ' Managed components are released only on an explicit Dispose, not during
            ' finalization; components stays Nothing when the designer created no components.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents buttonImages As System.Windows.Forms.ImageList
    Friend WithEvents Immagini As DevExpress.Utils.ImageCollection
    Friend WithEvents TableLayoutPanel2 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Griglia As DevExpress.XtraGrid.GridControl
    Friend WithEvents VistaGriglia As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents TextEdit1 As DevExpress.XtraEditors.ButtonEdit
    Private _PaginaTab As DevExpress.XtraTab.XtraTabPage
    Private _ContenitoreScroll As DevExpress.XtraEditors.XtraScrollableControl
    ''' <summary>
    ''' This event is declared as the implementation of the interface event, so a handler subscribed
    ''' through IControlloCampo receives the same notifications as one subscribed on CTabella
    ''' directly.
    ''' </summary>
    Public Event CampoLasciato As IControlloCampo.CampoLasciatoEventHandler Implements IControlloCampo.CampoLasciato
    Public ColonnaIND As Boolean
    Private _Cella As CCella

    Private _AltezzaControllo As Integer

    ''' <summary>
    ''' Keyed by string, so adding an entry with a key already present throws; use the indexer to
    ''' replace an entry.
    ''' </summary>
    Public ElencoTEMPFile As New Dictionary(Of String, CDati.CTEMPFile)

    ''' <summary>
    ''' Starts as Nothing and is only a DataTable once something assigns it.
    ''' </summary>
    Public CopiaTabella As DataTable
    Public ValoreARC As Integer
    Public ValoreELI As Integer

    Public Espressioni As New List(Of JObject)

    Public TriggerLettura As New List(Of JObject)

    Public TriggerScrittura As New List(Of JObject)

    Private _Editabile As Boolean

    Private _TabellaDati As DataTable
    ''' <summary>
    ''' Created empty here, while _ChiaviTrigger below starts as Nothing and must be assigned before
    ''' its members are used.
    ''' </summary>
    Private _ChiaviEspressioni As New Dictionary(Of String, Object)
    Private _ChiaviTrigger As Dictionary(Of String, Object)

    Private HotTrackRowValue As Integer

    Private _EvidenziaSelezione As Boolean
    Private _VisualizzaBottoni As Boolean

    Public BottoniSpeciali As New Dictionary(Of String, WindowsUIButton)


#Region "Gestione bottoni estesi"
    ''' <summary>
    ''' Created empty at construction, so it can be enumerated before any button is registered.
    ''' </summary>
    Private EventiEsterni As New List(Of TipoBottone)
#End Region


    Private _Dettaglio As IDettaglio
    Private CodiceBarre_CampoSottoTabella As String
    Private CodiceBarre_CampoRicerca As String
    Private CodiceBarre_CampoQta As String
    Private CodiceBarre_Nuovo As Integer

#Region "Eventi"
    Public Event EventoBottonePremuto As EventoBottonePremutoEventHandler
    Public Event RigaAggiunta As RigaAggiuntaEventHandler
    Public Event RigaEliminata As RigaEliminataEventHandler
    Public Event ControlloRigaEliminata As ControlloRigaEliminataEventHandler
    Public Event RigaEliminataDefinitivamente As RigaEliminataDefinitivamenteEventHandler
    ''' <summary>
    ''' A plain list field rather than an event, even though it sits in the events region; it starts
    ''' empty and holds DataRow references.
    ''' </summary>
    Public RigheEliminate As New List(Of DataRow)
    Public Event PreEliminazioneRigheELI As PreEliminazioneRigheELIEventHandler
    Public Event PreEliminazioneRigheDefinitivamente As PreEliminazioneRigheDefinitivamenteEventHandler
    Public Event PremutoGuida As PremutoGuidaEventHandler
    Public Event PremutoVideo As PremutoVideoEventHandler
    Public Event RiordinoRighe As RiordinoRigheEventHandler
    Private _DisattivaSelezione As Boolean
    Public Event StileRiga As StileRigaEventHandler
    Public Event ClickRiga As ClickRigaEventHandler
    Public Event ClickDestroRiga As ClickDestroRigaEventHandler
    'Colonna che ha determianto l'edit
    Public ColonnaAttuale As DevExpress.XtraGrid.Columns.GridColumn
    Public Event CambioValoriTabella As CambioValoriTabellaEventHandler

#End Region
    Public BloccaRicalcoloSottoTabelle As Boolean
    Public ElencoCampi As New Dictionary(Of String, CDati.CCampoControllo)
    Public _NomeTabella As String
    Private _TabellaDB As CDati.CTabellaDB
    ''' <summary>
    ''' Left as Nothing until assigned, so lookups need a null check first, unlike the dictionaries
    ''' created with New.
    ''' </summary>
    Public ListaColoriRiga As Dictionary(Of String, Color)
    Public NomeCampoColoriRiga As String
    Public GGUIDListaColori As String
    Public CampiStati As New Dictionary(Of String, CDati.CCampoControllo)
    ''' <summary>
    ''' Starts as Nothing, whereas Commenti on the next line is created as an empty JArray.
    ''' </summary>
    Public ModificatoriValori As JArray
    Public Commenti As New JArray
    Public ListaModificatori As New Dictionary(Of String, String)
    Public ChiaviModificatori As New List(Of String)
    Public CampiNONDuplicabili As New List(Of String)
    Public DisattivaOrdinamentoColonne As Boolean
    Public ElencoCampiDaTradurre As New Dictionary(Of String, Dictionary(Of String, CDati.CValoriElenco))
    Public TerminiTradottiListaCheck As New Dictionary(Of String, String)
    Private ColonneFormattate As New List(Of String)
    Private _ColoreBordo As Color
    Private CampiChiaviEspressioni As New List(Of String)
    Public SottoTabelleLocali As New Dictionary(Of String, CBOXSottoTabella)
    Public BoxDataLocali As New Dictionary(Of String, CBoxData)
    Public BoxAlberoLocali As New Dictionary(Of String, CBoxAlbero)
    Public Obbligatori As New List(Of String)
    Public Contatori As New List(Of String)
    Public ListaUtenti As New List(Of String)
    Public DatiModificati As Boolean
    Public Event RiordinateColonne As RiordinateColonneEventHandler
    Private BloccaRiordinoColonne As Boolean
    Public Event CambioFocusRiga As CambioFocusRigaEventHandler
    Public Event DoppioClickRiga As DoppioClickRigaEventHandler

    ''' <summary>
    ''' Like CampoLasciato, this implements the IControlloCampo event, so interface subscribers and
    ''' direct subscribers share one invocation list.
    ''' </summary>
    Public Event CambioValore As IControlloCampo.CambioValoreEventHandler Implements IControlloCampo.CambioValore

    Public Event ColonneFiltrate As ColonneFiltrateEventHandler

    ''' <summary>
    ''' Not created here, so it is Nothing until a barcode mapping is assigned.
    ''' </summary>
    Private listacodicibarre As Dictionary(Of String, String)

    Public AbilitaValueChanging As Boolean

End Class
