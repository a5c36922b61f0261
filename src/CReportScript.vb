' A user control that runs a report defined by Lua scripts stored in its settings, with a vertical
' filter grid and a results grid. Setting Settaggi extracts three script texts, a report name and
' a list of named actions. Aggiorna then turns the script texts into script objects and runs the
' filter script at once. Process runs the processing script, and RowCellStyle runs the row script
' for every data cell. Each script shares the same FilterTable and ReportTable instances as the
' globals filtertable and reporttable, so Settaggi must be set and Aggiorna called before Process
' or row styling do anything.
Imports System.ComponentModel
Imports Newtonsoft.Json.Linq
Imports DevExpress.XtraBars
Imports DevExpress.XtraEditors
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraRichEdit
Imports DevExpress.XtraVerticalGrid
Imports Zenrerex.CLUA
Imports Newtonsoft.Json
Imports DevExpress.XtraPrinting
Imports System.IO
Imports MoonSharp.Interpreter

Partial Class CReportScript
    Inherits UserControl
    Implements IReport


    ''' <summary>
    ''' The setter ignores Nothing, so once assigned the list cannot be cleared;
    ''' PremutoBottoneAzioni needs it set because it places the popup menu under its SimpleButton1.
    ''' </summary>
    Public Property ElencoReport As CElencoReport Implements IReport.ElencoReport
        Get
            Return _ElencoReport
        End Get
        Set(ByVal Value As CElencoReport)
            If Not IsNothing(Value) Then
                _ElencoReport = Value
            End If
        End Set
    End Property : Private _ElencoReport As CElencoReport = Nothing

    ''' <summary>
    ''' When set, script errors go to this editor instead of MMain.FM.VisualizzaErrore.
    ''' </summary>
    Public EditorReport As FReportScript = Nothing
    ''' <summary>
    ''' Used as the key prefix when looking up custom print header and footer in ParametriLUA.
    ''' </summary>
    Public GGUIDReport As String = ""

    Public Property ReportBase As CReportBase Implements IReport.ReportBase

    ''' <summary>
    ''' The two grid wrappers are created once per control, and every script built later receives
    ''' these same instances.
    ''' </summary>
    Public Sub New()


        ' Chiamata richiesta da Progettazione Windows Form.
        InitializeComponent()

        ' Aggiungere le eventuali istruzioni di inizializzazione dopo la chiamata a InitializeComponent().
        GrigliaFiltro = New FilterTable
        GrigliaFiltro.Controllo = VGridControl1
        GrigliaReport = New ReportTable
        GrigliaReport.VistaGriglia = VistaGriglia
        BackColor = MMain.NT.ColoreSfondo
        SplitContainer1.BackColor = MMain.NT.ColoreSfondo
    End Sub


    Public Property Settaggi As JObject Implements IReport.Settaggi
        Get
            Return _Settaggi
        End Get
        Set(ByVal Value As JObject)
            ' A Nothing value is ignored and keeps the previous settings and action list.
            Dim Oggetto As Linq.JToken
            If Not IsNothing(Value) Then
                _Settaggi = Value
                ListaAzioni.Clear()
                ' Without a BODY key the action list is emptied but the previous script texts and
                ' name remain.
                If _Settaggi.TryGetValue("BODY", Oggetto) Then
                    ' BODY is passed through MMain.NT.DECRIPTA and parsed as a JSON object; REP1,
                    ' REP2, REP3 and NAME are read with the indexer, so a body missing any of them
                    ' throws.
                    Dim dic As Dictionary(Of String, Object) = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(MMain.NT.DECRIPTA(_Settaggi.Item("BODY").ToString, ""))
                    _ScriptFiltri = dic("REP1")
                    _ScriptElabora = dic("REP2")
                    _ScriptRiga = dic("REP3")
                    nomereport = dic("NAME")
                    If dic.ContainsKey("ACTIONS") Then
                        ' ACTIONS is an array of objects, each of which must carry NAME and REP;
                        ' NAME becomes the menu caption and REP the script text run by
                        ' AzioneScript.
                        For Each temp In dic("ACTIONS")
                            Dim el As JObject = temp
                            Dim act As New Dictionary(Of String, String)
                            act.Add("NAME", el("NAME").ToString)
                            act.Add("REP", el("REP").ToString)
                            ListaAzioni.Add(act)
                        Next
                    End If

                End If
            End If

        End Set
    End Property : Private _Settaggi As JObject = Nothing

    Private _ScriptFiltri As String = ""
    Private _ScriptElabora As String = ""
    Private _ScriptRiga As String = ""

    ''' <summary>
    ''' Clears all three script objects first, so a script whose text is empty stays Nothing and
    ''' Process or RowCellStyle then skip it. Only the filter script is executed here; the other two
    ''' are just prepared.
    ''' </summary>
    Public Sub Aggiorna() Implements IReport.Aggiorna
        ScriptFiltro = Nothing
        ScriptElabora = Nothing
        ScriptRiga = Nothing
        If _ScriptFiltri <> "" Then
            ScriptFiltro = MMain.LUA.InizializzaScript("X")
            ScriptFiltro.CorpoScript = _ScriptFiltri
            Dim uScript As DynValue = UserData.Create(GrigliaFiltro)
            ScriptFiltro.Script.Globals.Item("filtertable") = uScript
            Dim uScriptr As DynValue = UserData.Create(GrigliaReport)
            ScriptFiltro.Script.Globals.Item("reporttable") = uScriptr
            ' Errors go to the editor when one is attached, otherwise to the generic error
            ' display.
            If Not MMain.LUA.Esegui(ScriptFiltro, Errore, True) Then
                If Not IsNothing(EditorReport) Then
                    EditorReport.VisualizzaErrore(Errore.MessaggioErrore)
                Else
                    MMain.FM.VisualizzaErrore(Errore.MessaggioErrore)
                End If
            End If
        End If

        If _ScriptElabora <> "" Then
            ScriptElabora = MMain.LUA.InizializzaScript("XX")
            ScriptElabora.CorpoScript = _ScriptElabora
            Dim uScript As DynValue = UserData.Create(GrigliaFiltro)
            ScriptElabora.Script.Globals.Item("filtertable") = uScript
            Dim uScriptr As DynValue = UserData.Create(GrigliaReport)
            ScriptElabora.Script.Globals.Item("reporttable") = uScriptr

        End If
        If _ScriptRiga <> "" Then
            ScriptRiga = MMain.LUA.InizializzaScript("XX")
            ScriptRiga.CorpoScript = _ScriptRiga
            Dim uScript As DynValue = UserData.Create(GrigliaFiltro)
            ScriptRiga.Script.Globals.Item("filtertable") = uScript
            Dim uScriptr As DynValue = UserData.Create(GrigliaReport)
            ScriptRiga.Script.Globals.Item("reporttable") = uScriptr
            ' A single ViewRow instance is shared across all cells; RowCellStyle overwrites its
            ' fields before each run of the row script.
            Dim uScript2 As DynValue = UserData.Create(New ViewRow)
            ScriptRiga.Script.Globals.Item("viewrow") = uScript2
        End If
    End Sub

    Dim ScriptFiltro As CScriptLUA = Nothing
    Dim ScriptElabora As CScriptLUA = Nothing
    Dim ScriptRiga As CScriptLUA = Nothing

    Dim GrigliaFiltro As FilterTable = Nothing
    Dim GrigliaReport As ReportTable = Nothing
    Dim nomereport As String = ""

    Public Sub ControllaValori(F As FSceltaSuVGriglia) Implements IReport.ControllaValori

    End Sub

    ''' <summary>
    ''' Runs an action's script on a freshly built script object each time. Editors of both grids
    ''' are closed and posted first so that values still being typed are committed to the data
    ''' before the script reads them.
    ''' </summary>
    Public Sub AzioneScript(TestoScript As String)
        VistaGriglia.CloseEditor()
        VistaGriglia.PostEditor()
        Dim ScriptWeb = MMain.LUA.InizializzaScript("XX")
        ScriptWeb.CorpoScript = MMain.LUA.PreparaScript(TestoScript)
        Dim uScript As DynValue = UserData.Create(GrigliaFiltro)
        ScriptWeb.Script.Globals.Item("filtertable") = uScript
        Dim uScriptr As DynValue = UserData.Create(GrigliaReport)
        ScriptWeb.Script.Globals.Item("reporttable") = uScriptr
        VGridControl1.CloseEditor()
        VGridControl1.PostEditor()
        If Not IsNothing(ScriptWeb) Then
            If Not MMain.LUA.Esegui(ScriptWeb, Errore, True) Then
                If Not IsNothing(EditorReport) Then
                    EditorReport.VisualizzaErrore(Errore.MessaggioErrore)
                Else
                    MMain.FM.VisualizzaErrore(Errore.MessaggioErrore)
                End If
            End If
        End If
    End Sub

    Private ListaAzioni As New List(Of Dictionary(Of String, String))

    ''' <summary>
    ''' The item Tag is the object array built in PremutoBottoneAzioni: element 0 picks the action
    ''' and, for AZIONESCRIPT, element 1 is the script text. Unknown tags do nothing, and any
    ''' exception is reported as a message.
    ''' </summary>
    Public Sub PremoBottonePOP(ByVal sender As System.Object, ByVal e As ItemClickEventArgs) Implements IReport.PremoBottonePOP
        Try
            Select Case e.Item.Tag(0)
                Case "AZIONESCRIPT"
                    AzioneScript(e.Item.Tag(1))
                Case "ESPORTA"
                    If Not MMain.NT.EsportaGriglia(Griglia, Errore, nomereport) Then
                        MMain.FM.VisualizzaErrore(Errore.MessaggioErrore)
                    Else
                        MMain.FM.VisualizzaConferma(MMain.NT.TR("EXPORTDATACOMPLETE"))
                    End If
                Case "STAMPAGRIGLIA"
                    Dim PrintableLink As PrintableComponentLink
                    VistaGriglia.OptionsPrint.UsePrintStyles = True
                    PrintableLink = New PrintableComponentLink(New DevExpress.XtraPrinting.PrintingSystem())
                    PrintableLink.Margins = New System.Drawing.Printing.Margins(38, 38, 38, 38)
                    PrintableLink.Landscape = True
                    PrintableLink.Component = Griglia

                    ' The 38 margins are set again on each side after the Margins object is
                    ' assigned.
                    PrintableLink.Margins.Right = 38
                    PrintableLink.Margins.Left = 38
                    PrintableLink.Margins.Top = 38
                    PrintableLink.Margins.Bottom = 38
                    ' The header comes from ParametriLUA under the key GGUIDReport plus "-header"
                    ' (for GGUIDReport "R1" the key is "R1-header"); otherwise the report name
                    ' followed by a line break is used.
                    If MMain.NT.Sistema.ParametriLUA.ContainsKey(GGUIDReport & "-header") Then
                        PrintableLink.RtfReportHeader = MMain.NT.Sistema.ParametriLUA(GGUIDReport & "-header")
                    Else
                        PrintableLink.RtfReportHeader = nomereport & vbCrLf
                    End If
                    If MMain.NT.Sistema.ParametriLUA.ContainsKey(GGUIDReport & "-footer") Then
                        PrintableLink.RtfReportFooter = MMain.NT.Sistema.ParametriLUA(GGUIDReport & "-footer")
                    Else
                        ' The fallback footer is the current date and time between line breaks.
                        PrintableLink.RtfReportFooter = vbCrLf & Now() & vbCrLf
                    End If
                    PrintableLink.CreateDocument(True)
                    PrintableLink.ShowPreview(Griglia.LookAndFeel)
            End Select
        Catch ex As Exception
            MMain.FM.VisualizzaErrore(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Rebuilds the popup menu: one entry per action, then Export and Print, all routed to
    ''' PremoBottonePOP. The menu opens in screen coordinates 5 pixels below the bottom edge of the
    ''' list's SimpleButton1.
    ''' </summary>
    Public Sub PremutoBottoneAzioni() Implements IReport.PremutoBottoneAzioni
        MMain.FM.ResettaPopMenu()
        For Each act As Dictionary(Of String, String) In ListaAzioni
            Dim BottonePOP As BarButtonItem = MMain.FM.AggiungiVocePopMenu(act("NAME"), New Object() {"AZIONESCRIPT", act("REP")}, My.Resources.Resources.script32, True)
            AddHandler BottonePOP.ItemClick, AddressOf PremoBottonePOP
        Next
        Dim BottoneESPORTA As BarButtonItem = MMain.FM.AggiungiVocePopMenu(MMain.NT.TR("EXPORT"), New Object() {"ESPORTA"}, My.Resources.Resources.export32, True)
        AddHandler BottoneESPORTA.ItemClick, AddressOf PremoBottonePOP
        Dim BottoneSTAMPA As BarButtonItem = MMain.FM.AggiungiVocePopMenu(MMain.NT.TR("PRINTER"), New Object() {"STAMPAGRIGLIA"}, My.Resources.Resources.printer32, True)
        AddHandler BottoneSTAMPA.ItemClick, AddressOf PremoBottonePOP
        If MMain.FM.BottoniMenuPop.Count > 0 Then
            MMain.FM.PM.AddItems(MMain.FM.BottoniMenuPop.ToArray)
            Dim MyPoint As Point = _ElencoReport.SimpleButton1.PointToScreen(New Point(0, _ElencoReport.SimpleButton1.Height + 5))
            MMain.FM.PM.ShowPopup(MyPoint)
        End If
    End Sub

    ''' <summary>
    ''' Posts the filter grid edit so the processing script sees the current filter values; does
    ''' nothing when Aggiorna found no processing script.
    ''' </summary>
    Public Sub Process() Implements IReport.Process
        VGridControl1.CloseEditor()
        VGridControl1.PostEditor()
        If Not IsNothing(ScriptElabora) Then
            If Not MMain.LUA.Esegui(ScriptElabora, Errore, True) Then
                If Not IsNothing(EditorReport) Then
                    EditorReport.VisualizzaErrore(Errore.MessaggioErrore)
                Else
                    MMain.FM.VisualizzaErrore(Errore.MessaggioErrore)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Always returns an empty string and leaves errore untouched.
    ''' </summary>
    Public Function Impostazioni(StringaImpostazioni As String, ByRef errore As CPocketSell.CErrore) As String Implements IReport.Impostazioni
        Return ""
    End Function

    ''' <summary>
    ''' Fires for every visible cell. The filter row only gets the filter color. For data cells the
    ''' shared viewrow receives the style arguments and the DataRow before the row script runs, so
    ''' the script can change that cell's appearance. Exceptions are swallowed, while script errors
    ''' are shown each time the event fires.
    ''' </summary>
    Private Sub VistaGriglia_RowCellStyle(sender As Object, e As DevExpress.XtraGrid.Views.Grid.RowCellStyleEventArgs) Handles VistaGriglia.RowCellStyle
        Try
            If VistaGriglia.IsFilterRow(e.RowHandle) Then
                e.Appearance.BackColor = MMain.NT.ColoreFiltro
            Else
                If Not IsNothing(ScriptRiga) Then
                    DirectCast(ScriptRiga.Script.Globals.Item("viewrow"), ViewRow).RigaStile = e
                    DirectCast(ScriptRiga.Script.Globals.Item("viewrow"), ViewRow).RigaDati = VistaGriglia.GetDataRow(e.RowHandle)
                    If Not MMain.LUA.Esegui(ScriptRiga, Errore, True) Then
                        MMain.FM.VisualizzaErrore(Errore.MessaggioErrore)
                    End If

                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Opens a detail for the clicked record. This happens only on a left-button double-click on a
    ''' data cell outside the filter row. The grid's DataTable must have both tap and gguid columns,
    ''' and both values in the row must be non-empty.
    ''' </summary>
    Private Sub VistaGriglia_DoubleClick(sender As Object, e As EventArgs) Handles VistaGriglia.DoubleClick
        Dim ee As DevExpress.Utils.DXMouseEventArgs = e
        Dim Vista As DevExpress.XtraGrid.Views.Grid.GridView = sender
        Dim punto As DevExpress.XtraGrid.Views.Grid.ViewInfo.GridHitInfo = Vista.CalcHitInfo(ee.Location)
        If punto.InRowCell Then
            If ee.Button = MouseButtons.Left Then
                If VistaGriglia.IsFilterRow(punto.RowHandle) = False Then
                    Dim Riga As System.Data.DataRow = Vista.GetDataRow(punto.RowHandle)
                    If Not IsNothing(Riga) Then
                        If CType(Griglia.DataSource, System.Data.DataTable).Columns.Contains("tap") And CType(Griglia.DataSource, System.Data.DataTable).Columns.Contains("gguid") Then
                            If MMain.NT.CheckStringDBNull(Riga.Item("tap")) <> "" And MMain.NT.CheckStringDBNull(Riga.Item("gguid")) <> "" Then
                                ' The first call builds the detail from tap and gguid; the second
                                ' adds it. A Nothing detail or a failed add shows the error held
                                ' in Errore.
                                Dim Det As IDettaglio = MMain.FM.AggiungiDettaglioMobile(Riga.Item("tap"), Riga.Item("gguid"), Errore)
                                If Not IsNothing(Det) Then
                                    If Not MMain.FM.AggiungiDettaglioMobile(Det, Errore, False) Then
                                        MMain.FM.VisualizzaErrore(Errore.MessaggioErrore)
                                    End If
                                Else
                                    MMain.FM.VisualizzaErrore(Errore.MessaggioErrore)
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If
    End Sub
End Class
