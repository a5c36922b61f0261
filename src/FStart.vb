' Declares the designer half of the FStart form: the DevExpress and Windows Forms controls placed
' on it, plus the fields that the rest of the class reads and writes. NavButton items sit on a
' TileNavPane next to an XtraTabControl with many XtraTabPage pages. Grids, radio groups, check
' edits, a spin edit, a WebBrowser and two timers are also declared here. Every control field is
' declared WithEvents, so handlers elsewhere in the partial class can bind to them through Handles
' clauses. Except ParametriDataBase, the state fields at the end have no initializer and start at
' their type's default: False, 0 or Nothing.
Imports System.Data.SqlClient
Imports System.Threading
Imports DevExpress.XtraCharts
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Grid


<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class FStart
    Inherits DevExpress.XtraEditors.XtraForm

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Friend makes each control reachable from any code in the same assembly, not only from this
    ''' form. With WithEvents, assigning a new instance to one of these fields moves any
    ''' Handles-bound handlers from the old instance to the new one, and setting the field to
    ''' Nothing detaches them.
    ''' </summary>
    Friend WithEvents TableLayoutPanel1 As Windows.Forms.TableLayoutPanel
    Friend WithEvents TileNavPane1 As DevExpress.XtraBars.Navigation.TileNavPane
    ''' <summary>
    ''' NavTesto, NavAvanti, NavIndietro and NavChiudi are separate items that each raise their own
    ''' events, so each one needs its own handler or must be listed in a shared handler's Handles
    ''' clause.
    ''' </summary>
    Friend WithEvents NavTesto As DevExpress.XtraBars.Navigation.NavButton
    Friend WithEvents NavAvanti As DevExpress.XtraBars.Navigation.NavButton
    Friend WithEvents XtraTabControl1 As DevExpress.XtraTab.XtraTabControl
    Friend WithEvents XtraTabPage1 As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents NavIndietro As DevExpress.XtraBars.Navigation.NavButton
    Friend WithEvents XtraTabPage5 As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents XtraTabPage6 As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents XtraTabPage7 As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents XtraTabPage8 As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents RadioGroup2 As DevExpress.XtraEditors.RadioGroup
    Friend WithEvents RadioGroup1 As DevExpress.XtraEditors.RadioGroup
    Friend WithEvents XtraTabPage9 As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents CheckEdit1 As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents XtraTabPage10 As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents SplashScreenManager1 As DevExpress.XtraSplashScreen.SplashScreenManager
    Friend WithEvents PictureBox2 As Windows.Forms.PictureBox
    Friend WithEvents LabelControl8 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents XtraTabPage11 As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents XtraTabPage12 As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents XtraTabPage13 As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents PictureBox12 As Windows.Forms.PictureBox
    Friend WithEvents PictureBox13 As Windows.Forms.PictureBox
    Friend WithEvents PictureBox15 As Windows.Forms.PictureBox
    Friend WithEvents PictureBox16 As Windows.Forms.PictureBox
    Friend WithEvents PictureBox17 As Windows.Forms.PictureBox
    Friend WithEvents PictureBox18 As Windows.Forms.PictureBox
    Friend WithEvents PictureBox19 As Windows.Forms.PictureBox
    Friend WithEvents PictureBox20 As Windows.Forms.PictureBox
    Friend WithEvents LabelControl10 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl11 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl12 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl13 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl14 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl15 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl16 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl17 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents GridControl1 As DevExpress.XtraGrid.GridControl
    Friend WithEvents GridView1 As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents GridColumn1 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents PanelControl2 As DevExpress.XtraEditors.PanelControl
    Friend WithEvents GridColumn4 As DevExpress.XtraGrid.Columns.GridColumn
    ''' <summary>
    ''' RepositoryItemSpinEdit1 is an editor template, not a control placed on the form; a grid
    ''' column edits with it only when that column's ColumnEdit property references it, and
    ''' otherwise the column uses the default editor for its data type.
    ''' </summary>
    Friend WithEvents RepositoryItemSpinEdit1 As DevExpress.XtraEditors.Repository.RepositoryItemSpinEdit
    Friend WithEvents GridColumn5 As DevExpress.XtraGrid.Columns.GridColumn
    ''' <summary>
    ''' GridControl2 and GridView2 are independent of GridControl1 and GridView1, so a change to one
    ''' grid's columns, data source or editors does not affect the other.
    ''' </summary>
    Friend WithEvents GridControl2 As DevExpress.XtraGrid.GridControl
    Friend WithEvents GridView2 As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents GridColumn3 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn7 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents RepositoryItemSpinEdit2 As DevExpress.XtraEditors.Repository.RepositoryItemSpinEdit
    Friend WithEvents XtraTabPage14 As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents XtraTabPage15 As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents NavChiudi As DevExpress.XtraBars.Navigation.NavButton
    Friend WithEvents Panel1 As Windows.Forms.Panel
    Friend WithEvents XtraTabPage2 As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents Panel2 As Windows.Forms.Panel
    Friend WithEvents PictureBox14 As Windows.Forms.PictureBox
    Friend WithEvents LabelControl9 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents Panel3 As Windows.Forms.Panel
    Friend WithEvents Panel4 As Windows.Forms.Panel
    Friend WithEvents Panel5 As Windows.Forms.Panel
    Friend WithEvents Panel6 As Windows.Forms.Panel
    Friend WithEvents Panel7 As Windows.Forms.Panel
    Friend WithEvents Panel8 As Windows.Forms.Panel
    Friend WithEvents Label1 As Windows.Forms.Label
    Friend WithEvents Panel9 As Windows.Forms.Panel
    Friend WithEvents PictureBox10 As Windows.Forms.PictureBox
    Friend WithEvents Label14 As Windows.Forms.Label
    Friend WithEvents Label9 As Windows.Forms.Label
    Friend WithEvents Label10 As Windows.Forms.Label
    Friend WithEvents PanelControl5 As DevExpress.XtraEditors.PanelControl
    Friend WithEvents Panel17 As Windows.Forms.Panel
    Friend WithEvents Label27 As Windows.Forms.Label
    Friend WithEvents PictureBox11 As Windows.Forms.PictureBox
    Friend WithEvents Label15 As Windows.Forms.Label
    Friend WithEvents Label11 As Windows.Forms.Label
    Friend WithEvents Label12 As Windows.Forms.Label
    Friend WithEvents CTestone10 As CTestone
    Friend WithEvents PanelControl1 As DevExpress.XtraEditors.PanelControl
    Friend WithEvents Panel14 As Windows.Forms.Panel
    Friend WithEvents Label4 As Windows.Forms.Label
    Friend WithEvents PictureBox8 As Windows.Forms.PictureBox
    Friend WithEvents XtraTabPage19 As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents WebBrowser2 As Windows.Forms.WebBrowser
    ''' <summary>
    ''' A Windows.Forms.Timer raises Tick on the UI thread, so its handler may update controls
    ''' directly, but a slow handler blocks the form until it returns; Timer4 behaves the same way.
    ''' </summary>
    Friend WithEvents Timer3 As Windows.Forms.Timer
    Friend WithEvents TableLayoutPanel4 As Windows.Forms.TableLayoutPanel
    Friend WithEvents Panel18 As Windows.Forms.Panel
    Friend WithEvents SpinEdit1 As DevExpress.XtraEditors.SpinEdit
    Friend WithEvents Label26 As Windows.Forms.Label
    Friend WithEvents CheckEdit2 As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents LinkLabel1 As Windows.Forms.LinkLabel
    Friend WithEvents XtraTabPage20 As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents Panel19 As Windows.Forms.Panel
    Friend WithEvents PictureBox21 As Windows.Forms.PictureBox
    Friend WithEvents LabelControl7 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents HyperlinkLabelControl3 As DevExpress.XtraEditors.HyperlinkLabelControl
    Friend WithEvents CTestone11 As CTestone
    Friend WithEvents LabelControl19 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl18 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl20 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents Timer4 As Windows.Forms.Timer
    Friend WithEvents LabelControl21 As DevExpress.XtraEditors.LabelControl

    ''' <summary>
    ''' Dim at class level declares a Private field, and ContaSlide starts at 0 for each new form
    ''' instance.
    ''' </summary>
    Dim ContaSlide As Integer

    ''' <summary>
    ''' Any code holding a reference to the form can read or set these Public flags, and each one
    ''' starts False until assigned.
    ''' </summary>
    Public EsisteInfo As Boolean
    Public EsisteContatori As Boolean
    Public EsisteCostanti As Boolean
    Public NuovoDatabase As Boolean
    Public NuovoUtenteCloud As Boolean
    ''' <summary>
    ''' contasecondimail starts at 0, and because it is Public, callers outside the form can read or
    ''' reset it.
    ''' </summary>
    Public contasecondimail As Integer
    Public Conferma As Boolean

    ''' <summary>
    ''' Both strings are Nothing until assigned, so calling a member such as Length on either one
    ''' before then throws NullReferenceException.
    ''' </summary>
    Public GGUIDAcquisto As String
    Public LinkAcquisto As String

    Public Storia As TipoStoria
    Public NUOVO As Boolean

    ''' <summary>
    ''' Unlike the Public fields around it, this field is Private, so only code inside FStart can
    ''' change it.
    ''' </summary>
    Dim AggiuntaAccount As Boolean
    ''' <summary>
    ''' SAccount and SSistema stay Nothing until some code assigns them, so any use of their members
    ''' must run after that assignment.
    ''' </summary>
    Public SAccount As CPocketSell.CSettaggi
    Public SSistema As CSistema


    ''' <summary>
    ''' Only this class can set these three flags, and each one starts False.
    ''' </summary>
    Private NuovoAccount As Boolean
    Private DbLocale As Boolean
    Private PerUtente As Boolean

    ''' <summary>
    ''' CreaDBDaTemplate reads and fills it (DBTYPE); nothing else assigns it.
    ''' </summary>
    Private ParametriDataBase As New Dictionary(Of String, Object)

    ''' <summary>
    ''' Info, like the three strings below it, is private and stays Nothing until assigned.
    ''' </summary>
    Dim Info As CDettaglioMobile
    Dim VecchioSistema As String
    Dim UserVecchioSistema As String
    Dim PasswordVecchioSistema As String
    ''' <summary>
    ''' PremutoMouse is private to the form and starts False.
    ''' </summary>
    Private PremutoMouse As Boolean

End Class
