' Sets up the report-script editor form, which has three script editors (RC1 to RC3) and extra
' per-action editors held in ListaAzioni. Each of the three editors has its own accordion command
' browser, autocomplete list and help panel. AggiungiOggetto and AggiungiMetodoLUA turn a JSON
' object description into accordion groups and items, and register each member for autocomplete.
' Assigning Riga decrypts a report row's body into the script texts and action tabs, and aggiorna
' then pushes those texts into the editors. SalvaReport rebuilds the same structure, encrypts it
' back into the row, saves it through Editor and reports the result on a status bar that a
' 5-second timer resets.
Imports DevExpress.XtraReports.UI
Imports FastColoredTextBoxNS
Imports MoonSharp.Interpreter
Imports Zenrerex.FEditorScriptLUA
Imports DevExpress.XtraEditors.Mask.Design
Imports DevExpress.Data.Helpers
Imports DevExpress.XtraBars.Docking.Helpers
Imports DevExpress.XtraDiagram
Imports DevExpress.XtraSpreadsheet.Commands
Imports System.Text.RegularExpressions
Imports DevExpress.XtraLayout.Customization

Partial Friend Class FReportScript
    Inherits DevExpress.XtraEditors.XtraForm

    ''' <summary>
    ''' Builds one accordion group for a JSON object and one child item for each method and
    ''' property. The description field is chosen from MMain.NT.Lingua: "it", "fr" and "es" map to
    ''' their own field, and any other value uses "desc_en". The object needs "name", the chosen
    ''' description field, "methods" and "properties". A missing key makes Item return Nothing, and
    ''' ToString or For Each then throws.
    ''' </summary>
    Public Sub AggiungiOggetto(Oggetto As Newtonsoft.Json.Linq.JObject, Acco As DevExpress.XtraBars.Navigation.AccordionControl, NomiOggetti As List(Of String), ListaComandi As FEditorScriptLUA.CListaComandi, TLayout As TableLayoutPanel, Contenitore As DevExpress.XtraEditors.XtraScrollableControl, Etichetta_Oggetto As Label, Etichetta_Metodo As Label, ControlliHelp As List(Of Control), Classe As Boolean)
        Dim Lingua As String = "desc_it"

        If MMain.NT.Lingua = "it" Then
            Lingua = "desc_it"
        ElseIf MMain.NT.Lingua = "fr" Then
            Lingua = "desc_fr"
        ElseIf MMain.NT.Lingua = "es" Then
            Lingua = "desc_es"
        Else
            Lingua = "desc_en"
        End If

        Dim elem0 As DevExpress.XtraBars.Navigation.AccordionControlElement = Acco.Elements.Add()
        elem0.Style = DevExpress.XtraBars.Navigation.ElementStyle.Group
        elem0.Text = String.Format("{0}<br><size=8><color=gray>{1}", Oggetto.Item("name").ToString, Oggetto.Item(Lingua).ToString)
        ' The group tag is a one-element array holding only the name, while item tags built in
        ' AggiungiMetodoLUA use a nine-element layout that starts with 0.
        elem0.Tag = New Object() {Oggetto.Item("name").ToString}
        elem0.Expanded = True

        ' Only classes add their name to NomiOggetti, so non-class objects still get menu entries
        ' but no entry in that list.
        If Classe = True Then
            NomiOggetti.Add(Oggetto.Item("name").ToString)
        End If


        Dim jsonmetodi As Newtonsoft.Json.Linq.JArray = Oggetto.Item("methods")
        For Each metodo As Newtonsoft.Json.Linq.JObject In jsonmetodi
            ' Members with an empty localized description are skipped, so they appear in neither
            ' the accordion nor the autocomplete list.
            If Not metodo.Item(Lingua).ToString = "" Then
                AggiungiMetodoLUA(elem0, Oggetto, metodo, Lingua, ListaComandi, TLayout, Contenitore, Etichetta_Oggetto, Etichetta_Metodo, ControlliHelp)
            End If
        Next

        ' Properties go through the same AggiungiMetodoLUA path as methods, so they look and
        ' insert exactly like methods.
        jsonmetodi = Oggetto.Item("properties")
        For Each metodo As Newtonsoft.Json.Linq.JObject In jsonmetodi
            If Not metodo.Item(Lingua).ToString = "" Then
                AggiungiMetodoLUA(elem0, Oggetto, metodo, Lingua, ListaComandi, TLayout, Contenitore, Etichetta_Oggetto, Etichetta_Metodo, ControlliHelp)
            End If
        Next


    End Sub

    ''' <summary>
    ''' Adds one accordion item for a method or property, registers it with ListaComandi for
    ''' autocomplete, and attaches a context button and a click handler. The item tag and the button
    ''' tag both carry the object, the member, the insertion format and the help controls, so their
    ''' handlers need no further lookup.
    ''' </summary>
    Public Sub AggiungiMetodoLUA(Menu As DevExpress.XtraBars.Navigation.AccordionControlElement, Oggetto As Newtonsoft.Json.Linq.JObject, Metodo As Newtonsoft.Json.Linq.JObject, CampoDescrizione As String, ListaComandi As FEditorScriptLUA.CListaComandi, TLayout As TableLayoutPanel, Contenitore As DevExpress.XtraEditors.XtraScrollableControl, Etichetta_Oggetto As Label, Etichetta_Metodo As Label, ControlliHelp As List(Of Control))
        Dim elem0 As DevExpress.XtraBars.Navigation.AccordionControlElement = Menu.Elements.Add()
        elem0.Style = DevExpress.XtraBars.Navigation.ElementStyle.Item
        elem0.Text = String.Format("{0}<br><size=8><color=gray>{1}", Metodo.Item("name").ToString, Metodo.Item(CampoDescrizione).ToString)
        Dim Formato As String = ""


        ' The inserted text prefers "format_insert" and falls back to "format". For example, a
        ' member with format "f(a)" and an empty format_insert inserts "f(a)".
        If Not Metodo.Item("format_insert").ToString = "" Then
            Formato = Metodo.Item("format_insert").ToString
        Else

            Formato = Metodo.Item("format").ToString
        End If

        ' Item tag layout: index 0 is the constant 0, then object, member, format, layout panel,
        ' help container, object label, method label and help controls. Code that reads the tag
        ' must use these indices.
        elem0.Tag = New Object() {0, Oggetto, Metodo, Formato, TLayout, Contenitore, Etichetta_Oggetto, Etichetta_Metodo, ControlliHelp}
        ListaComandi.AggiungiComando(Oggetto.Item("name").ToString, Metodo.Item("name").ToString, Metodo.Item(CampoDescrizione).ToString, Formato)
        elem0.Appearance.Normal.Font = New Font("Calibri", 11)
        elem0.Appearance.Hovered.Font = New Font("Calibri", 11)
        elem0.Appearance.Pressed.Font = New Font("Calibri", 11)

        Dim Bottone As New DevExpress.XtraBars.Navigation.AccordionContextButton
        Bottone.Glyph = My.Resources.Resources.fracciascript16
        ' The button tag uses a different order from the item tag: object first, format at index 7
        ' and the owning AccordionControl last.
        Bottone.Tag = New Object() {Oggetto, Metodo, TLayout, Contenitore, Etichetta_Oggetto, Etichetta_Metodo, ControlliHelp, Formato, Menu.AccordionControl}
        Bottone.Visibility = DevExpress.Utils.ContextItemVisibility.Auto
        elem0.ContextButtons.Add(Bottone)

        AddHandler elem0.Click, AddressOf PremoVoceMenu


    End Sub


    ''' <summary>
    ''' Each help panel's method label keeps its insertion text in Tag. Clicking it inserts that
    ''' text into the matching editor and returns focus there. Tag must be convertible by CStr.
    ''' </summary>
    Private Sub Metodo1_Click(sender As Object, e As EventArgs)
        RC1.InsertText(CStr(CType(sender, Label).Tag), True)

        RC1.Focus()
    End Sub

    Private Sub Metodo2_Click(sender As Object, e As EventArgs)
        RC2.InsertText(CStr(CType(sender, Label).Tag), True)

        RC2.Focus()
    End Sub

    Private Sub Metodo3_Click(sender As Object, e As EventArgs)
        RC3.InsertText(CStr(CType(sender, Label).Tag), True)

        RC3.Focus()
    End Sub

    ''' <summary>
    ''' Restores the status bar to the translated READY caption and the default dark background.
    ''' </summary>
    Public Sub VisualizzaNormale()
        NavButton2.Caption = MMain.NT.TR("READY")
        TileNavPane1.Appearance.BackColor = Color.FromArgb(&HFF, 70, 73, 88)
    End Sub

    ''' <summary>
    ''' Runs on the form's thread because SynchronizingObject is set in New. Stopping after one tick
    ''' makes Timer1 act as a one-shot 5-second reset.
    ''' </summary>
    Private Sub Timer1_Tick(obj As Object, e As EventArgs)
        VisualizzaNormale()

        Timer1.Stop()
    End Sub

    ''' <summary>
    ''' Empty messages are ignored. Stopping a running timer before Start restarts the full 5-second
    ''' countdown, so a new message is not cleared early by the previous one's timer.
    ''' </summary>
    Public Sub VisualizzaConferma(Messaggio As String)
        If Messaggio <> "" Then
            If Timer1.Enabled Then Timer1.Stop()
            NavButton2.Caption = Messaggio
            TileNavPane1.BeginUpdate()
            TileNavPane1.Appearance.BackColor = Color.ForestGreen
            TileNavPane1.EndUpdate()
            TileNavPane1.Refresh()
            Timer1.Start()
        End If
    End Sub

    ''' <summary>
    ''' Off the UI thread, the method re-invokes itself through MMain.FM with
    ''' CallBackVisualizzaErrore. The IndianRed background is also what SalvaReport checks to decide
    ''' whether to show its confirmation.
    ''' </summary>
    Public Sub VisualizzaErrore(Messaggio As String)
        If InvokeRequired Then
            Dim d As New CallBackVisualizzaErrore(AddressOf VisualizzaErrore)
            MMain.FM.Invoke(d, New Object() {Messaggio})
        Else
            If Messaggio <> "" Then
                If Timer1.Enabled Then Timer1.Stop()
                NavButton2.Caption = Messaggio
                TileNavPane1.BeginUpdate()
                TileNavPane1.Appearance.BackColor = Color.IndianRed
                TileNavPane1.EndUpdate()
                TileNavPane1.Refresh()
                Timer1.Start()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Supplies the grid and SalvaRiga used by SalvaReport. While it is Nothing, SalvaReport does
    ''' nothing.
    ''' </summary>
    Public WithEvents Editor As CEditorReport = Nothing

    ''' <summary>
    ''' The caption itself is the stored flag: SalvaReport writes D-ONE as 1 only when the caption
    ''' is exactly "Script D-ONE". The button is shown only for SuperU users.
    ''' </summary>
    Private Sub NavButton3_ElementClick(sender As Object, e As DevExpress.XtraBars.Navigation.NavElementEventArgs) Handles NavButton3.ElementClick
        If NavButton3.Caption = "NO Script D-ONE" Then
            NavButton3.Caption = "Script D-ONE"
        Else
            NavButton3.Caption = "NO Script D-ONE"
        End If


    End Sub

    ''' <summary>
    ''' While this form is active, LUA output goes to MemoEdit1. Closing clears the target so output
    ''' no longer reaches this form's memo.
    ''' </summary>
    Private Sub FEditorScriptLUA_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        MMain.LUA.GestoreOutput.Testo = MemoEdit1
    End Sub

    Private Sub FEditorScriptLUA_Closed(sender As Object, e As EventArgs) Handles Me.Closed
        MMain.LUA.GestoreOutput.Testo = Nothing
    End Sub

    ''' <summary>
    ''' Cleared by aggiorna and by a save that gets past both error exits. A failed save leaves it
    ''' unchanged.
    ''' </summary>
    Friend MODATT As Boolean = False

    ''' <summary>
    ''' Copies the stored texts into the editors. The Riga setter must run first, because it fills
    ''' testo1 to testo3 and creates the actions.
    ''' </summary>
    Public Sub aggiorna()
        RC1.Show()
        RC1.Text = testo1
        RC1.Update()
        RC1.Refresh()
        RC2.Show()
        RC2.Text = testo2
        RC2.Update()
        RC2.Refresh()
        RC3.Show()
        RC3.Text = testo3
        RC3.Update()
        RC3.Refresh()

        For Each Az As CReportScriptAZ In ListaAzioni
            Az.RC.Show()
            Az.RC.Text = Az.Testo
            Az.RC.Update()
            Az.RC.Refresh()
        Next

        MODATT = False
    End Sub

    Public Delegate Sub CallBackVisualizzaErrore(ByVal Messaggio As String)

    ''' <summary>
    ''' reportbody is JSON whose "BODY" value is encrypted JSON holding D-ONE, REP1 to REP3, NAME
    ''' and an optional ACTIONS list. If reportbody is empty or lacks BODY, the texts, caption and
    ''' NomeReport keep their earlier values.
    ''' </summary>
    Public Property Riga() As DataRow
        Set(ByVal value As DataRow)
            _riga = value

            If Not IsNothing(_riga) Then


                Label1.Text = _riga.Item("reportname")

                If _riga.Item("reportbody") <> "" Then
                    Dim Scriptbodyriga As Dictionary(Of String, Object) = Newtonsoft.Json.JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(_riga.Item("reportbody"))

                    If Scriptbodyriga.ContainsKey("BODY") Then
                        Dim sbody As Dictionary(Of String, Object) = Newtonsoft.Json.JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(MMain.NT.DECRIPTA(Scriptbodyriga.Item("BODY"), ""))
                        ' D-ONE is compared as a number: 1 selects "Script D-ONE", and any other
                        ' value selects the other caption.
                        If sbody.Item("D-ONE") = 1 Then
                            NavButton3.Caption = "Script D-ONE"
                        Else
                            NavButton3.Caption = "NO Script D-ONE"
                        End If


                        testo1 = sbody.Item("REP1")
                        testo2 = sbody.Item("REP2")
                        testo3 = sbody.Item("REP3")

                        ' Pages 3 and 4 are removed while actions are added and appended again
                        ' afterwards. This puts them last in the tab strip, with ROW (page 4)
                        ' ahead of TEST (page 3).
                        If sbody.ContainsKey("ACTIONS") Then
                            XtraTabControl1.TabPages.Remove(XtraTabPage3)
                            XtraTabControl1.TabPages.Remove(XtraTabPage4)
                            ' Each action entry must carry NAME and REP. A missing key makes
                            ' Obj(...) return Nothing, and ToString then throws.
                            For Each Obj As Newtonsoft.Json.Linq.JObject In sbody.Item("ACTIONS")
                                AggiungiAzione(Obj("NAME").ToString, Obj("REP").ToString)
                            Next
                            XtraTabControl1.TabPages.Add(XtraTabPage4)
                            XtraTabControl1.TabPages.Add(XtraTabPage3)
                        End If

                        NomeReport = sbody.Item("NAME")

                    End If

                End If

            End If
            ' Runs on every assignment, including Nothing.
            SettaStile()
        End Set
        Get
            Return _riga
        End Get
    End Property

    ''' <summary>
    ''' One help-control list per editor. Each is filled by InizializzaHelpLUA and then stored in
    ''' that editor's accordion tags.
    ''' </summary>
    Dim ControlliHelp1 As New List(Of Control)

    Dim ControlliHelp2 As New List(Of Control)

    Dim ControlliHelp3 As New List(Of Control)

    Dim Timer1 As New System.Timers.Timer
    ''' <summary>
    ''' Order matters here. Autocomplete menus need their editors, CListaComandi needs its menu, and
    ''' the help panels must be initialized before accordion items capture their controls in tags.
    ''' </summary>
    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()

        LookAndFeel.SkinName = MMain.SkinFinestra

        ' Add any initialization after the InitializeComponent() call.
        Me.Text = "Report Script"
        MemoEdit1.Text = Now.ToString & vbCrLf


        popmenu1 = New AutocompleteMenu(RC1)

        popmenu2 = New AutocompleteMenu(RC2)

        popmenu3 = New AutocompleteMenu(RC3)

        listacomandi1 = New CListaComandi(popmenu1, RC1)
        listacomandi2 = New CListaComandi(popmenu2, RC2)
        listacomandi3 = New CListaComandi(popmenu3, RC3)

        If MMain.NT.SuperU Then
            NavButton3.Visible = True

        End If


        Timer1.Stop()
        Timer1.Interval = 5000
        ' Makes Elapsed fire on the form's thread, so Timer1_Tick can touch controls directly.
        Timer1.SynchronizingObject = Me
        AddHandler Timer1.Elapsed, AddressOf Timer1_Tick

        CReportScript1.EditorReport = Me

        XtraTabPage1.Text = MMain.NT.TR("INTERFACE")
        XtraTabPage2.Text = MMain.NT.TR("PROCESSING")
        XtraTabPage4.Text = MMain.NT.TR("ROW")
        XtraTabPage3.Text = MMain.NT.TR("TEST")

        NavButton7.Caption = MMain.NT.TR("UPDATE")
        NavButton8.Caption = MMain.NT.TR("EXECUTE")
        NavButton2.Caption = MMain.NT.TR("READY")
        SimpleButton2.Text = MMain.NT.TR("SAVE")
        SimpleButton1.Text = MMain.NT.TR("ACTIONS")
        SimpleButton5.Text = MMain.NT.TR("GUIDE")

        SimpleButton5.Visible = MMain.DistributoreLanveBex

        XtraTabPage6.Text = MMain.NT.TR("GLOSSARY")
        XtraTabPage7.Text = MMain.NT.TR("TABLES")
        XtraTabPage8.Text = MMain.NT.TR("FRAGMENTS")

        XtraTabPage9.Text = MMain.NT.TR("GLOSSARY")
        XtraTabPage10.Text = MMain.NT.TR("TABLES")
        XtraTabPage11.Text = MMain.NT.TR("FRAGMENTS")

        XtraTabPage12.Text = MMain.NT.TR("GLOSSARY")
        XtraTabPage13.Text = MMain.NT.TR("TABLES")
        XtraTabPage14.Text = MMain.NT.TR("FRAGMENTS")


        MMain.NT.InizializzaHelpLUA(Contenitore1, Etichetta_Oggetto1, Etichetta_Metodo1, ControlliHelp1)
        MMain.NT.InizializzaHelpLUA(Contenitore2, Etichetta_Oggetto2, Etichetta_Metodo2, ControlliHelp2)
        MMain.NT.InizializzaHelpLUA(Contenitore3, Etichetta_Oggetto3, Etichetta_Metodo3, ControlliHelp3)

        AddHandler Etichetta_Metodo1.Click, AddressOf Metodo1_Click
        AddHandler Etichetta_Metodo2.Click, AddressOf Metodo2_Click
        AddHandler Etichetta_Metodo3.Click, AddressOf Metodo3_Click

        ' Each Object() row holds accordion, command list, name list, layout panel, help
        ' container, object label, method label and help controls. The cast at index reads below
        ' depends on this order.
        Dim ListaOggetti As New List(Of Object())
        ListaOggetti.Add(New Object() {AccordionControl1, listacomandi1, nomioggetti1, TableLayoutPanel1, Contenitore1, Etichetta_Oggetto1, Etichetta_Metodo1, ControlliHelp1})
        ListaOggetti.Add(New Object() {AccordionControl3, listacomandi3, nomioggetti3, TableLayoutPanel12, Contenitore3, Etichetta_Oggetto3, Etichetta_Metodo3, ControlliHelp3})
        Dim ListaOggetti2 As New List(Of Object())
        ListaOggetti2.Add(New Object() {AccordionControl2, listacomandi2, nomioggetti2, TableLayoutPanel8, Contenitore2, Etichetta_Oggetto2, Etichetta_Metodo2, ControlliHelp2})

        Dim ListaOggetti3 As New List(Of Object())
        ListaOggetti3.Add(New Object() {AccordionControl1, listacomandi1, nomioggetti1, TableLayoutPanel1, Contenitore1, Etichetta_Oggetto1, Etichetta_Metodo1, ControlliHelp1})
        ListaOggetti3.Add(New Object() {AccordionControl2, listacomandi2, nomioggetti2, TableLayoutPanel8, Contenitore2, Etichetta_Oggetto2, Etichetta_Metodo2, ControlliHelp2})
        ListaOggetti3.Add(New Object() {AccordionControl3, listacomandi3, nomioggetti3, TableLayoutPanel12, Contenitore3, Etichetta_Oggetto3, Etichetta_Metodo3, ControlliHelp3})


        Dim ListaOggetti4 As New List(Of Object())
        ListaOggetti4.Add(New Object() {AccordionControl3, listacomandi3, nomioggetti3, TableLayoutPanel12, Contenitore3, Etichetta_Oggetto3, Etichetta_Metodo3, ControlliHelp3})

        ' Only the third panel gets "viewrow". It is passed as a class, so its name goes into
        ' nomioggetti3.
        For Each Listaoggettoconrici In ListaOggetti4
            AggiungiOggetto("viewrow", CType(Listaoggettoconrici(0), DevExpress.XtraBars.Navigation.AccordionControl), CType(Listaoggettoconrici(2), List(Of String)), CType(Listaoggettoconrici(1), CListaComandi), CType(Listaoggettoconrici(3), TableLayoutPanel), CType(Listaoggettoconrici(4), DevExpress.XtraEditors.XtraScrollableControl), CType(Listaoggettoconrici(5), Label), CType(Listaoggettoconrici(6), Label), CType(Listaoggettoconrici(7), List(Of Control)), True)
        Next

        ' Fragments are loaded once into MMain and shared by later instances of the form.
        If IsNothing(MMain.FrammentiLUA) Then
            MMain.CaricaFrammentiLUA()
        End If


        ' ListaOggetti3 covers all three panels.
        ComandiLua(ListaOggetti3)
        CaricaTabelle()
        CaricaFrammenti()
        SettaStile()

        ' Collapses the second column of each editor's layout when the form opens.
        TableLayoutPanel1.ColumnStyles.Item(1).Width = 0
        TableLayoutPanel8.ColumnStyles.Item(1).Width = 0
        TableLayoutPanel12.ColumnStyles.Item(1).Width = 0
    End Sub


    Public WithEvents RC1 As New FastColoredTextBoxNS.FastColoredTextBox
    Public WithEvents RC2 As New FastColoredTextBoxNS.FastColoredTextBox
    Public WithEvents RC3 As New FastColoredTextBoxNS.FastColoredTextBox

    Dim mnav1 As New FastColoredTextBoxNS.DocumentMap
    Dim mnav2 As New FastColoredTextBoxNS.DocumentMap
    Dim mnav3 As New FastColoredTextBoxNS.DocumentMap

    Dim nomioggetti1 As New List(Of String)
    Dim nomioggetti2 As New List(Of String)
    Dim nomioggetti3 As New List(Of String)

    Public BottoniMenuPop As New List(Of DevExpress.XtraBars.BarItem)
    Public testo1 As String = ""
    Public testo2 As String = ""
    Public testo3 As String = ""

    Public NomeReport As String = ""



    Private Sub SimpleButton2_Click(sender As Object, e As EventArgs) Handles SimpleButton2.Click
        SalvaReport()

    End Sub

    ''' <summary>
    ''' Ctrl+S saves from RC1 or RC2. RC3 is not wired to this handler.
    ''' </summary>
    Private Sub RC_KeyDown(sender As Object, e As KeyEventArgs) Handles RC1.KeyDown, RC2.KeyDown
        If e.Control Then
            Select Case e.KeyCode
                Case Keys.S

                    SalvaReport()
            End Select
        End If

    End Sub


    ''' <summary>
    ''' A gray marker with alpha 40 on a 0 to 255 scale, so the highlight stays faint behind the
    ''' text.
    ''' </summary>
    Private StyleStessaParola As New FastColoredTextBoxNS.MarkerStyle(New SolidBrush(Color.FromArgb(40, Color.DarkGray)))

    Public ListaAzioni As New List(Of CReportScriptAZ)

    ''' <summary>
    ''' Saves only when both Riga and Editor are set. The saved shape mirrors what the Riga setter
    ''' reads, so a saved report reloads the same way. Each script passes through PreparaScript
    ''' before storage. On a failed save or report reload it shows the error and returns early,
    ''' skipping the test refresh, the sync, the confirmation and the MODATT reset.
    ''' </summary>
    Public Sub SalvaReport()
        Try
            If Not IsNothing(Riga) And Not IsNothing(Editor) Then

                ' CloseEditor then PostEditor commits any grid cell being edited before the row is
                ' saved.
                Editor.CTabella1.VistaGriglia.CloseEditor()
                Editor.CTabella1.VistaGriglia.PostEditor()
                Dim Scriptbody As New Dictionary(Of String, Object)
                If NavButton3.Caption = "Script D-ONE" Then
                    Scriptbody.Add("D-ONE", 1)
                Else
                    Scriptbody.Add("D-ONE", 0)
                End If

                Scriptbody.Add("REP1", MMain.LUA.PreparaScript(RC1.Text))
                Scriptbody.Add("REP2", MMain.LUA.PreparaScript(RC2.Text))
                Scriptbody.Add("REP3", MMain.LUA.PreparaScript(RC3.Text))
                Scriptbody.Add("NAME", Label1.Text)

                ' ACTIONS is always written, even when empty, so on reload the Riga setter always
                ' takes the actions branch.
                Scriptbody.Add("ACTIONS", New List(Of Dictionary(Of String, String)))

                For Each Azione As CReportScriptAZ In ListaAzioni
                    Dim AzionS As New Dictionary(Of String, String)
                    AzionS.Add("NAME", Azione.Pagina.Text)
                    AzionS.Add("REP", MMain.LUA.PreparaScript(Azione.RC.Text))
                    ' The value is typed Object, so this Add call is late-bound and depends on the
                    ' list stored above.
                    Scriptbody("ACTIONS").add(AzionS)
                Next


                Dim body As New Dictionary(Of String, String)
                body.Add("BODY", MMain.NT.CRIPTA(Newtonsoft.Json.JsonConvert.SerializeObject(Scriptbody), ""))

                ' Only the encrypted BODY goes into reportbody. NN is set to True before handing
                ' the row to Editor.SalvaRiga.
                _riga.Item("reportbody") = Newtonsoft.Json.JsonConvert.SerializeObject(body)
                _riga.Item("reportname") = Label1.Text
                _riga.Item("NN") = True

                If Editor.SalvaRiga(_riga, MMain.Errore) = False Then
                    VisualizzaErrore(MMain.Errore.MessaggioErrore)
                    Exit Sub
                Else
                    If Not IsNothing(MMain.FM) Then
                        If Not IsNothing(MMain.FM.PaginaReport) Then
                            If MMain.FM.PaginaReport.CaricaReport(MMain.Errore) = False Then
                                VisualizzaErrore(MMain.Errore.MessaggioErrore)
                                Exit Sub
                            End If
                        End If
                    End If

                    Me.AggiornaTest()

                    ' In cloud mode a silent sync follows every successful save.
                    If MMain.NT.Sistema.Cloud Then
                        MMain.FM.EseguiSincroSilensioso()
                    End If
                    ' If an error has already turned the bar IndianRed, the confirmation is
                    ' skipped so the error stays visible.
                    If TileNavPane1.Appearance.BackColor <> Color.IndianRed Then
                        VisualizzaConferma(MMain.NT.TR("SAVECOMPLETE"))
                    End If
                End If

                MODATT = False

            End If
        Catch ex As Exception
            ' Exceptions are shown through the main form's error display, not this form's status
            ' bar.
            MMain.FM.VisualizzaErrore(ex.Message)
        End Try
    End Sub

End Class
