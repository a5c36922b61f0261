Imports System.Data.SqlClient
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.ToolBar
Imports System.Net
Imports System.Threading
Imports DevExpress.XtraReports
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports System.Data.Common
Imports DevExpress.XtraTab
Imports DevExpress.XtraEditors
Imports DevExpress.Office.History
Imports System.Timers
Imports TXTextControl
Imports MoonSharp.Interpreter
Imports System.Drawing.Printing
Imports NCalc
Imports DevExpress.XtraRichEdit.API.Native
Imports System.Drawing
Imports DevExpress.Utils
Imports DevExpress.XtraBars
Imports DevExpress.XtraGrid
Imports DevExpress.XtraSplashScreen
Imports DevExpress.XtraDiagram

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Friend Class FMain
    Inherits DevExpress.XtraEditors.XtraForm

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Managed components are released only on an explicit Dispose call. When disposing is
        ' False the call comes from finalization, and the contained objects may already have been
        ' collected, so they are left alone.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' This runs whether disposing is True or False, so the base form always releases its own
        ' window handle and resources.
        MyBase.Dispose(disposing)
    End Sub

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    Friend WithEvents TInizioReportC As TXTextControl.TextControl
    Friend WithEvents TestoCopia As TXTextControl.TextControl
    Friend WithEvents TileNavPane4 As DevExpress.XtraBars.Navigation.TileNavPane
    Friend WithEvents NavButton5 As DevExpress.XtraBars.Navigation.NavButton
    Friend WithEvents Panel2 As Panel
    Friend WithEvents PictureBox1 As PictureBox
    Friend WithEvents ToolTipController1 As DevExpress.Utils.ToolTipController
    Friend WithEvents TextControl1 As TXTextControl.TextControl
    Friend WithEvents NavButton16 As DevExpress.XtraBars.Navigation.NavButton
    ''' <summary>
    ''' The Windows Forms timer raises Tick on the UI thread, so its handler can touch controls
    ''' directly, but a slow handler blocks the window while it runs.
    ''' </summary>
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents Label2 As Label
    Friend WithEvents NavButton17 As DevExpress.XtraBars.Navigation.NavButton
    Friend WithEvents NavButton19 As DevExpress.XtraBars.Navigation.NavButton

#Region "Variabili"
    ''' <summary>
    ''' Code started on this thread runs off the UI thread, so it must reach the form's controls
    ''' through Invoke or BeginInvoke.
    ''' </summary>
    Dim TRDSYNC As Thread

    'Icone e orologio
    Public Orologio As Threading.Timer
    Public Icona As Threading.Timer

    'Immagini Generali

    'Menu pop delle tabelle

    'Pagine principali
    Public PaginaOpzioni As COpzioni
    Public PaginaBenvenuto As CBenvenuto
    Public PaginaReport As CElencoReport
    Public PaginaMyNios As CMyNios
    Public PaginaStore As CPaginaStore

    'Per Webclient

    'Questo serve per accorgersi che il programma è stato lasciato a se stesso

    'Contatore della sincronizzazione

    'Variabile per conservare gli eventuali messaggi da ricevere
    Dim Messaggio As DatMessaggio

    'Variabile interruttore per cercare messaggi

    'Questa variabile contiene i moduli.

    'Questo è l'elenco delle voci del menù

    'Questa variabile conserva l'etichetta sopra il database
    Public EtichettaDB As DevExpress.XtraBars.Navigation.AccordionControlElement

    'Questa variabile conserva la voce del menù attuale
    Public VoceMenuAttuale As DevExpress.XtraBars.Navigation.AccordionControlElement

    'Questa variabile contiene i menù aperti
    Public MenuAperti As DevExpress.XtraBars.Navigation.AccordionControlElement

    'Disabilitare icona con un giro
    ''' <summary>
    ''' Elapsed is raised on a thread-pool thread unless SynchronizingObject is set. The full
    ''' namespace is needed because System.Threading and System.Timers are both imported and each
    ''' declares a Timer type, so a bare Timer would be ambiguous.
    ''' </summary>
    Dim tricona As System.Timers.Timer

#End Region

End Class
