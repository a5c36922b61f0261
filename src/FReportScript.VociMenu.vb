' Sets up three Lua editors (RC1–RC3), each with an autocomplete list and a side navigation
' control, and routes clicks on accordion menu entries either into the matching editor or into a
' help panel. Each accordion element carries an Object array in its Tag: index 0 is the kind,
' index 3 the text, and the other indexes the help targets. A popup menu is rebuilt from scratch
' on every opening: ResettaPopMenu empties BottoniMenuPop and BottoniInterniPop, the Aggiungi…
' functions create the items, and PM shows them. Extra action pages are CReportScriptAZ instances
' kept in ListaAzioni. PremoVoceMenu and AggiungiAzione both rely on that list to find each
' action's editor.
Imports FastColoredTextBoxNS
Imports DevExpress.XtraBars.Navigation
Imports DevExpress.XtraEditors
Imports Newtonsoft.Json.Linq
Imports Newtonsoft.Json
Imports Zenrerex.FEditorScriptLUA

Partial Friend Class FReportScript
    Inherits DevExpress.XtraEditors.XtraForm


    Private Sub FReportScript_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Marker style with a semi-transparent gray brush: alpha 100 out of 255 over DarkGray.
        StyleStessaParola = New MarkerStyle(New SolidBrush(Color.FromArgb(100, Color.DarkGray)))

        RC1.Margin = New Padding(0)
        ' Each editor goes in column 0 of its TableLayoutPanel, and the matching mnav control is
        ' added to column 1 of the same panel further down.
        TableLayoutPanel3.Controls.Add(RC1, 0, 0)
        RC1.Language = Language.Lua

        RC2.Margin = New Padding(0)
        TableLayoutPanel10.Controls.Add(RC2, 0, 0)
        RC2.Language = Language.Lua

        RC3.Margin = New Padding(0)
        TableLayoutPanel14.Controls.Add(RC3, 0, 0)
        RC3.Language = Language.Lua

        'suggerimento variabili
        popmenu1.SearchPattern = "[\w\.]"
        popmenu1.AllowTabKey = True
        popmenu1.ShowItemToolTips = True
        popmenu1.Items.SetAutocompleteItems(listacomandi1)

        popmenu2.SearchPattern = "[\w\.]"
        popmenu2.AllowTabKey = True
        popmenu2.ShowItemToolTips = True
        popmenu2.Items.SetAutocompleteItems(listacomandi2)

        popmenu3.SearchPattern = "[\w\.]"
        popmenu3.AllowTabKey = True
        popmenu3.ShowItemToolTips = True
        popmenu3.Items.SetAutocompleteItems(listacomandi3)

        RC1.Dock = DockStyle.Fill
        ' Leaves a 5 pixel gap above the first line of text inside the docked editor.
        RC1.Paddings = New Padding(0, 5, 0, 0)

        RC2.Dock = DockStyle.Fill
        RC2.Paddings = New Padding(0, 5, 0, 0)

        RC3.Dock = DockStyle.Fill
        RC3.Paddings = New Padding(0, 5, 0, 0)

        mnav1.Margin = New Padding(0)
        ' Ties each navigation control to its own editor; the pairs are mnav1/RC1, mnav2/RC2 and
        ' mnav3/RC3.
        mnav1.Target = RC1
        TableLayoutPanel3.Controls.Add(mnav1, 1, 0)
        mnav1.Dock = DockStyle.Fill

        mnav2.Margin = New Padding(0)
        mnav2.Target = RC2
        TableLayoutPanel10.Controls.Add(mnav2, 1, 0)
        mnav2.Dock = DockStyle.Fill

        mnav3.Margin = New Padding(0)
        mnav3.Target = RC3
        TableLayoutPanel14.Controls.Add(mnav3, 1, 0)
        mnav3.Dock = DockStyle.Fill


        ' Runs last, after all editors and navigation controls are placed and configured.
        SettaStile()
    End Sub
    ''' <summary>
    ''' Shared click handler for accordion elements. The Tag must be an Object array: kind at 0,
    ''' text at 3, and for help mode JObjects at 1 and 2, a scroll control at 5, labels at 6 and 7,
    ''' and a control list at 8. AccordionControl1/4/5 map to RC1, 2/7/8 to RC2 and 3/9/10 to RC3;
    ''' any other accordion is looked up among the action pages.
    ''' </summary>
    Private Sub PremoVoceMenu(ByVal sender As Object, ByVal e As EventArgs)
        Dim AD1 As AccordionControlElement = sender

        Dim f1 As AccordionControl = AD1.AccordionControl
        Dim aODTA() As Object = AD1.Tag
        Dim testo As String
        testo = aODTA(3)
        ' Kind 0 either inserts the text or shows help, depending on NavButton18's back color.
        If aODTA(0) = 0 Then
            ' Color.Name is "0" when the ARGB value is zero, as for an empty color; any other back
            ' color switches this branch to help mode.
            If NavButton18.Appearance.BackColor.Name = "0" Then
                If f1.Equals(AccordionControl1) Or f1.Equals(AccordionControl4) Or f1.Equals(AccordionControl5) Then
                    ' Empty text inserts nothing and leaves the focus where it is.
                    If testo <> "" Then
                        RC1.InsertText(testo)
                        RC1.Focus()
                    End If
                ElseIf f1.Equals(AccordionControl2) Or f1.Equals(AccordionControl7) Or f1.Equals(AccordionControl8) Then
                    If testo <> "" Then
                        RC2.InsertText(testo)
                        RC2.Focus()
                    End If
                ElseIf f1.Equals(AccordionControl3) Or f1.Equals(AccordionControl9) Or f1.Equals(AccordionControl10) Then
                    If testo <> "" Then
                        RC3.InsertText(testo)
                        RC3.Focus()
                    End If
                Else
                    ' There is no Exit For, so every action whose AccordionControl3 is the clicked
                    ' accordion receives the text.
                    For Each a As CReportScriptAZ In ListaAzioni
                        If a.AccordionControl3.Equals(f1) Then
                            If testo <> "" Then
                                a.RC.InsertText(testo)
                                a.RC.Focus()
                            End If
                        End If
                    Next
                End If
            Else
                ' A collapsed help column (width 0) is opened to 300 in the three main layouts and
                ' in every action page, so all pages show the panel together.
                If TableLayoutPanel1.ColumnStyles.Item(1).Width = 0 Then
                    TableLayoutPanel1.ColumnStyles.Item(1).Width = 300
                    TableLayoutPanel8.ColumnStyles.Item(1).Width = 300
                    TableLayoutPanel12.ColumnStyles.Item(1).Width = 300
                    For Each a As CReportScriptAZ In ListaAzioni
                        a.TableLayoutPanel12.ColumnStyles.Item(1).Width = 300
                    Next
                End If
                Dim tabella1 As TableLayoutPanel = aODTA(4)
                Dim scroll As XtraScrollableControl = aODTA(5)
                Dim odta3 As JObject = aODTA(1)
                Dim odta4 As JObject = aODTA(2)
                Dim lblo3 As Label = aODTA(6)
                Dim lblo4 As Label = aODTA(7)
                Dim listc2 As List(Of Control) = aODTA(8)


                ' Builds the help view from the Tag entries; the JObjects come from indexes 1 and
                ' 2, and the target controls from 5 to 8.
                NT.CreaHelpLUA(scroll, odta3, odta4, lblo3, lblo4, listc2)
            End If
        Else
            ' Kind 2 acts only for the "DUPLICATABELLA" text; kind 2 with any other text does
            ' nothing.
            If aODTA(0) = 2 Then
                If aODTA(3) = "DUPLICATABELLA" Then
                    ' Asks for a start table and then an end table; an empty answer to either
                    ' stops before any script is generated.
                    Dim risp1 As String = NT.SceltaTabella(NT.TR("TABLE") + " (START)")
                    If risp1 <> "" Then
                        Dim risp2 As String = NT.SceltaTabella(NT.TR("TABLE") + " (END)")
                        If risp2 <> "" Then
                            ' Unlike plain text, the generated script is inserted without an
                            ' emptiness check.
                            Dim stringa As String = LUA.ScriptDuplicaTabella(NT.Sistema, risp1, risp2)
                            If f1.Equals(AccordionControl1) Or f1.Equals(AccordionControl4) Or f1.Equals(AccordionControl5) Then
                                RC1.InsertText(stringa)
                                RC1.Focus()
                            ElseIf f1.Equals(AccordionControl2) Or f1.Equals(AccordionControl7) Or f1.Equals(AccordionControl8) Then
                                RC2.InsertText(stringa)
                                RC2.Focus()
                            ElseIf f1.Equals(AccordionControl3) Or f1.Equals(AccordionControl9) Or f1.Equals(AccordionControl10) Then
                                RC3.InsertText(stringa)
                                RC3.Focus()
                            Else
                                For Each a As CReportScriptAZ In ListaAzioni
                                    If a.AccordionControl3.Equals(f1) Then
                                        a.RC.InsertText(stringa)
                                        a.RC.Focus()
                                    End If
                                Next
                            End If
                        End If
                    End If
                End If
            Else
                ' Any kind other than 0 or 2 inserts the text directly, with no NavButton18 check.
                If f1.Equals(AccordionControl1) Or f1.Equals(AccordionControl4) Or f1.Equals(AccordionControl5) Then
                    If testo <> "" Then
                        RC1.InsertText(testo)
                        RC1.Focus()
                    End If
                ElseIf f1.Equals(AccordionControl2) Or f1.Equals(AccordionControl7) Or f1.Equals(AccordionControl8) Then
                    If testo <> "" Then
                        RC2.InsertText(testo)
                        RC2.Focus()
                    End If
                ElseIf f1.Equals(AccordionControl3) Or f1.Equals(AccordionControl9) Or f1.Equals(AccordionControl10) Then
                    If testo <> "" Then
                        RC3.InsertText(testo)
                        RC3.Focus()
                    End If
                Else
                    For Each a As CReportScriptAZ In ListaAzioni
                        If a.AccordionControl3.Equals(f1) Then
                            If testo <> "" Then
                                a.RC.InsertText(testo)
                                a.RC.Focus()
                            End If
                        End If
                    Next
                End If
            End If
        End If
    End Sub

    Private Sub NavButton1_ElementClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.Navigation.NavElementEventArgs) Handles NavButton1.ElementClick
        ' Find and replace buttons call the editor's built-in dialogs; NavButton1/5 act on RC1 and
        ' NavButton4/6 on RC2.
        RC1.ShowFindDialog()
    End Sub

    Private Sub NavButton5_ElementClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.Navigation.NavElementEventArgs) Handles NavButton5.ElementClick
        RC1.ShowReplaceDialog()
    End Sub

    Private Sub NavButton4_ElementClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.Navigation.NavElementEventArgs) Handles NavButton4.ElementClick
        RC2.ShowFindDialog()
    End Sub


    Private Sub NavButton6_ElementClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.Navigation.NavElementEventArgs) Handles NavButton6.ElementClick
        RC2.ShowReplaceDialog()
    End Sub

    ''' <summary>
    ''' Each editor's text goes through LUA.PreparaScript and is stored under REP1, REP2 or REP3,
    ''' with the label text under NAME. The dictionary is serialized to JSON, for example
    ''' {"REP1":"…","REP2":"…","REP3":"…","NAME":"…"}, passed through NT.CRIPTA and stored as BODY.
    ''' </summary>
    Private Sub AggiornaTest()
        Dim diz As Dictionary(Of String, String)
        diz = New Dictionary(Of String, String)
        diz.Add("REP1", LUA.PreparaScript(RC1.Text))
        diz.Add("REP2", LUA.PreparaScript(RC2.Text))
        diz.Add("REP3", LUA.PreparaScript(RC3.Text))
        diz.Add("NAME", Label1.Text)

        Dim settaggi As JObject = New JObject
        settaggi.Add("BODY", NT.CRIPTA(JsonConvert.SerializeObject(diz), ""))

        ' Settaggi must be assigned before Aggiorna so the refresh reads the new body.
        CReportScript1.Settaggi = settaggi
        CReportScript1.Aggiorna()
    End Sub


    Private Sub NavButton7_ElementClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.Navigation.NavElementEventArgs) Handles NavButton7.ElementClick
        AggiornaTest()
    End Sub


    Private Sub NavButton8_ElementClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.Navigation.NavElementEventArgs) Handles NavButton8.ElementClick
        ' Process uses whatever CReportScript1 last received, so edits count only after NavButton7
        ' has called AggiornaTest.
        CReportScript1.Process()
    End Sub

    Private Sub NavButton12_ElementClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.Navigation.NavElementEventArgs) Handles NavButton12.ElementClick
        Dim sd As New ColorDialog
        ' Any result other than Cancel is treated as acceptance.
        If sd.ShowDialog <> System.Windows.Forms.DialogResult.Cancel Then
            ' Str puts a leading space before non-negative numbers, so if NT.COLORE returned 255
            ' the editor would get " 255".
            RC1.InsertText(Str(NT.COLORE(sd.Color)))
        End If
    End Sub

    Private Sub NavButton13_ElementClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.Navigation.NavElementEventArgs) Handles NavButton13.ElementClick
        Dim sd As New ColorDialog
        If sd.ShowDialog <> system.windows.forms.DialogResult.Cancel Then
            RC2.InsertText(Str(NT.COLORE(sd.Color)))
        End If
    End Sub


    Private Sub NavButton14_ElementClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.Navigation.NavElementEventArgs) Handles NavButton14.ElementClick
        Dim sd As New ColorDialog
        If sd.ShowDialog <> system.windows.forms.DialogResult.Cancel Then
            RC3.InsertText(Str(NT.COLORE(sd.Color)))
        End If
    End Sub

    Private Sub SimpleButton4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SimpleButton4.Click
        MemoEdit1.Text = ""
    End Sub


    Private Sub SimpleButton1_Click(sender As Object, e As EventArgs) Handles SimpleButton1.Click
        Dim btn As DevExpress.XtraBars.BarItem

        ' Without this reset, items from the previous opening would stay in BM.Items and pile up
        ' in the lists.
        ResettaPopMenu()
        btn = AggiungiVocePopMenu(NT.TR("NAME"), {"NOMEREPORT"}, My.Resources.Resources.edit32)
        AddHandler btn.ItemClick, AddressOf PremoBottonePOP

        Dim pagina As DevExpress.XtraTab.XtraTabPage = Nothing
        ' Checks whether the selected tab belongs to an action; pagina stays Nothing otherwise.
        For Each a As CReportScriptAZ In ListaAzioni
            If XtraTabControl1.SelectedTabPage.Equals(a.Pagina) = True Then
                pagina = a.Pagina
                Exit For
            End If
        Next


        ' On an action page the menu offers add, remove and rename; the click handler reads the
        ' verb from the button's Tag.
        If Not IsNothing(pagina) Then
            btn = AggiungiVocePopMenu(NT.TR("ADDACTION"), {"AGGIUNGIAZIONE"}, My.Resources.Resources.script32)
            AddHandler btn.ItemClick, AddressOf PremoBottonePOP
            btn = AggiungiVocePopMenu(NT.TR("DELACTION"), {"RIMUOVIAZIONE"}, My.Resources.Resources.cancel32)
            AddHandler btn.ItemClick, AddressOf PremoBottonePOP
            btn = AggiungiVocePopMenu(NT.TR("RENACTION"), {"RINOMINAAZIONE"}, My.Resources.Resources.edit32)
            AddHandler btn.ItemClick, AddressOf PremoBottonePOP
        Else
            ' On XtraTabPage3 there is one entry per action, and its Tag carries the action's
            ' script text as it stood when the menu was built.
            If XtraTabControl1.SelectedTabPage.Equals(XtraTabPage3) Then
                For Each az As CReportScriptAZ In ListaAzioni
                    btn = AggiungiVocePopMenu(az.Pagina.Text, {"AZIONESCRIPT", az.RC.Text}, My.Resources.Resources.script32)
                    AddHandler btn.ItemClick, AddressOf PremoBottonePOP
                Next

            Else
                btn = AggiungiVocePopMenu(NT.TR("ADDACTION"), {"AGGIUNGIAZIONE"}, My.Resources.Resources.script32)
                AddHandler btn.ItemClick, AddressOf PremoBottonePOP
            End If

        End If

        ' Publishing is offered only when Riga and Editor are both set and NT.SuperU is true.
        If Not IsNothing(Riga) And Not IsNothing(Editor) Then
            If NT.SuperU Then
                btn = AggiungiVocePopMenu("Publish in Developer", {"PUBBLICAINDEVELOPER"}, My.Resources.Resources.done32)
                AddHandler btn.ItemClick, AddressOf PremoBottonePOP
            End If
        End If

        Dim BottoniInterni As New List(Of DevExpress.XtraBars.BarItem)
        ' Passing False keeps these buttons out of the top-level list; they appear only inside the
        ' settings submenu created below.
        btn = AggiungiVocePopMenu("Dark mode", {"DARKMODE"}, My.Resources.Resources.night_mode32, False)
        AddHandler btn.ItemClick, AddressOf PremoBottonePOP
        BottoniInterni.Add(btn)
        btn = AggiungiVocePopMenu(NT.TR("FONT"), {"FONT"}, My.Resources.Resources.alphabet_latin32, False)
        AddHandler btn.ItemClick, AddressOf PremoBottonePOP
        BottoniInterni.Add(btn)

        AggiungiMenuPopMenu(NT.TR("SETTINGS"), My.Resources.Resources.technical_wrench32, BottoniInterni)
        ' These buttons are tracked separately so that ResettaPopMenu can remove them from
        ' BM.Items on the next opening.
        BottoniInterniPop.AddRange(BottoniInterni)

        If BottoniMenuPop.Count > 0 Then
            PM.AddItems(BottoniMenuPop.ToArray())
            ' The popup opens 5 pixels below the button's bottom-left corner, converted to screen
            ' coordinates.
            Dim downlPoint As Point = SimpleButton1.PointToScreen(New Point(0, SimpleButton1.Height + 5))
            PM.ShowPopup(downlPoint)
        End If
    End Sub


    Private BottoniInterniPop As New List(Of DevExpress.XtraBars.BarItem)

    ''' <summary>
    ''' Must run before each rebuild. It removes both lists' items from BM.Items and then empties
    ''' the lists.
    ''' </summary>
    Public Sub ResettaPopMenu()
        For Each b1 As DevExpress.XtraBars.BarItem In BottoniMenuPop
            BM.Items.Remove(b1)
        Next
        BottoniMenuPop.Clear()
        For Each b2 As DevExpress.XtraBars.BarItem In BottoniInterniPop
            BM.Items.Remove(b2)
        Next
        BottoniInterniPop.Clear()
    End Sub


    ''' <summary>
    ''' Wraps the given buttons in a submenu. With AggiungiAMenu False the submenu is returned but
    ''' not added to BottoniMenuPop, so the caller must place it.
    ''' </summary>
    Public Function AggiungiMenuPopMenu(ByVal Descrizione As String, ByVal Immagine As Image, Bottoni As List(Of DevExpress.XtraBars.BarItem), Optional ByVal AggiungiAMenu As Boolean = True) As DevExpress.XtraBars.BarItem
        Dim bt As DevExpress.XtraBars.BarItem = BM.Items.CreateMenu(Descrizione, Bottoni.ToArray)
        bt.Caption = Descrizione
        bt.Glyph = Immagine
        bt.ItemAppearance.SetFont(FontEtichetta)

        If AggiungiAMenu Then
            BottoniMenuPop.Add(bt)
        End If
        Return bt
    End Function

    ''' <summary>
    ''' Creates one menu button whose Tag holds the Verbo array for the click handler. It is listed
    ''' in BottoniMenuPop unless AggiungiAMenu is False.
    ''' </summary>
    Public Function AggiungiVocePopMenu(ByVal Descrizione As String, ByVal Verbo() As Object, ByVal Immagine As Image, Optional ByVal AggiungiAMenu As Boolean = True) As DevExpress.XtraBars.BarItem
        Dim bt As DevExpress.XtraBars.BarItem = BM.Items.CreateButton(Descrizione)
        bt.Tag = Verbo
        If Not IsNothing(Immagine) Then
            bt.Glyph = Immagine
        Else
            ' A missing image falls back to the vuoto32 resource, so every item has a glyph.
            bt.Glyph = My.Resources.Resources.vuoto32
        End If
        bt.ItemAppearance.SetFont(FontEtichetta)

        If AggiungiAMenu Then
            BottoniMenuPop.Add(bt)
        End If
        Return bt
    End Function

    ''' <summary>
    ''' Creates an action page: a new tab titled Nome hosts a CReportScriptAZ that starts with the
    ''' Testo script. FormReport and ReportPadre both point back to this form.
    ''' </summary>
    Private Sub AggiungiAzione(ByVal Nome As String, ByVal Testo As String)
        Dim a As CReportScriptAZ = New CReportScriptAZ

        a.FormReport = Me
        a.Pagina = XtraTabControl1.TabPages.Add(Nome)
        a.ReportPadre = Me
        a.Testo = Testo

        Dim SubComandi As List(Of Object()) = New List(Of Object())
        ' A single row of the action's accordion, command list, object names, layout, help
        ' container, labels and help controls, in that order, for ComandiLua.
        SubComandi.Add({a.AccordionControl3, a.listacomandi, a.nomioggetti, a.TableLayoutPanel12, a.Contenitore, a.Etichetta_Oggetto, a.Etichetta_Metodo, a.ControlliHelp})

        ComandiLua(SubComandi)

        ' Copies the main help column width, so a new page opens with the panel in the same state
        ' (0 or 300) as the others.
        a.TableLayoutPanel12.ColumnStyles.Item(1).Width = TableLayoutPanel12.ColumnStyles.Item(1).Width

        ' Once listed here, the action's accordion is found by PremoVoceMenu and its page by
        ' SimpleButton1_Click.
        ListaAzioni.Add(a)

        a.Pagina.Controls.Add(a)
        a.Margin = New Padding(0)
        a.Dock = DockStyle.Fill
    End Sub

    ''' <summary>
    ''' Validation callback: marks the values as checked, then clears the flag and shows a message
    ''' on the first empty field. The title is tested before the description, so only one error
    ''' appears per check.
    ''' </summary>
    Public Sub ControllaValoriScript(ByVal F As FSceltaSuVGriglia)
        F.ValoriControllati = True
        Dim valore1 As String = F.Valore("TITOLO")
        Dim valore2 As String = F.Valore("DESCRIZIONE")
        If valore1 = "" Then
            VisualizzaErrore("Insert title")
            F.ValoriControllati = False
            Exit Sub
        End If

        If valore2 = "" Then
            VisualizzaErrore("Insert short description")
            F.ValoriControllati = False
            Exit Sub
        End If
    End Sub
End Class
