' Builds a Lua script editor panel for a report action, with autocomplete, a document map, find
' and replace, and side accordions that insert text into the editor. The constructor wires the
' editor to the autocomplete menu and the command list, then fills the tables-and-fields accordion
' and the snippets accordion. Every accordion item carries an Object() Tag whose first slot picks
' the action and whose second slot holds the text or macro name, and PremoVoceMenu reads it. Edits
' restyle the changed range and set the parent report's modified flag, and Ctrl+S saves through
' that same parent.
Imports DevExpress.Utils
Imports FastColoredTextBoxNS
Imports Newtonsoft.Json.Linq

Class CReportScriptAZ
    Private popmenu As AutocompleteMenu        'comandi predittivi istantanei
    Public FormReport As FReportScript = Nothing
    Public nomioggetti As New List(Of String)
    Public Pagina As DevExpress.XtraTab.XtraTabPage = Nothing
    Public Testo As String = ""
    ''' <summary>
    ''' Built from popmenu and RC in the constructor, and also handed to popmenu as its source of
    ''' autocomplete items.
    ''' </summary>
    Public listacomandi As FEditorScriptLUA.CListaComandi
    ''' <summary>
    ''' Stays Nothing until InizializzaHelpLUA fills it in the constructor.
    ''' </summary>
    Public Etichetta_Oggetto As Label = Nothing
    Public Etichetta_Metodo As Label = Nothing
    Public ControlliHelp As New List(Of Control)
    ''' <summary>
    ''' Must be set before the user types or presses Ctrl+S, because the KeyDown and TextChanged
    ''' handlers use it without a null check.
    ''' </summary>
    Public ReportPadre As FReportScript

    Public Sub New()
        InitializeComponent()
        ' popmenu has to exist before the command list, because its constructor takes popmenu.
        popmenu = New AutocompleteMenu(RC)
        listacomandi = New FEditorScriptLUA.CListaComandi(popmenu, RC)
        RC.Margin = New System.Windows.Forms.Padding(0)
        TableLayoutPanel14.Controls.Add(RC, 0, 0)
        RC.Language = Language.Lua
        ' The dot is part of the pattern, so a fragment such as obj.meth is matched as a single
        ' token when filtering suggestions.
        popmenu.SearchPattern = "[\w\.]"
        popmenu.AllowTabKey = True
        popmenu.ShowItemToolTips = True
        popmenu.Items.SetAutocompleteItems(listacomandi)
        RC.Dock = DockStyle.Fill
        RC.Paddings = New Padding(0, 5, 0, 0)
        mnav.Margin = New System.Windows.Forms.Padding(0)
        mnav.Target = RC
        TableLayoutPanel14.Controls.Add(mnav, 1, 0)
        mnav.Dock = DockStyle.Fill
        CaricaTabelle()
        CaricaFrammenti()
        ' Column 1 holds the help panel, and a width of zero keeps it hidden when the editor
        ' opens.
        TableLayoutPanel12.ColumnStyles(1).Width = 0
        MMain.NT.InizializzaHelpLUA(Contenitore, Etichetta_Oggetto, Etichetta_Metodo, ControlliHelp)
        ' Etichetta_Metodo is Nothing when declared, so this AddHandler works only if the call
        ' just above has assigned it.
        AddHandler Etichetta_Metodo.Click, AddressOf Metodo_Click
    End Sub

    Private Sub Metodo_Click(sender As Object, e As EventArgs)
        ' The method label's Tag holds the text to insert, and the second argument to InsertText
        ' is True.
        RC.InsertText(CType(sender, Label).Tag, True)
        RC.Focus()
    End Sub

    Private Sub RC_KeyDown(sender As Object, e As KeyEventArgs) Handles RC.KeyDown
        If e.Control AndAlso e.KeyCode = Keys.S Then
            ReportPadre.SalvaReport()
        End If
    End Sub

    Private Sub RC_TextChanged(sender As Object, e As TextChangedEventArgs) Handles RC.TextChanged
        ' Style 2 marks words wrapped in asterisks, such as *total*, with case ignored; only the
        ' changed range is restyled, not the whole text.
        e.ChangedRange.SetStyle(RC.Styles(2), "\*[a-z]+\*", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
        For Each nomeoggetto In nomioggetti
            ' Each known object name goes into the pattern unchanged between word boundaries, so a
            ' name like Rows does not match inside MyRows.
            e.ChangedRange.SetStyle(RC.Styles(3), "\b" & nomeoggetto & "\b", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
        Next
        ' Any text change, including text inserted by code, marks the parent report as modified.
        ReportPadre.MODATT = True
    End Sub

    Private Sub NavButton9_ElementClick(sender As Object, e As DevExpress.XtraBars.Navigation.NavElementEventArgs) Handles NavButton9.ElementClick
        'mostriamo la ricerca
        RC.ShowFindDialog()
    End Sub

    Private Sub NavButton10_ElementClick(sender As Object, e As DevExpress.XtraBars.Navigation.NavElementEventArgs) Handles NavButton10.ElementClick
        'mostriamo la ricerca con sostituzione
        RC.ShowReplaceDialog()
    End Sub

    Private Sub NavButton14_ElementClick(sender As Object, e As DevExpress.XtraBars.Navigation.NavElementEventArgs) Handles NavButton14.ElementClick
        Dim sel As New ColorDialog
        If sel.ShowDialog <> DialogResult.Cancel Then
            ' COLORE turns the chosen colour into a number, and Str writes a leading space before
            ' a non-negative value. Nothing is inserted if the dialog is cancelled.
            RC.InsertText(Str(MMain.NT.COLORE(sel.Color)), True)
        End If

    End Sub

    Private Sub CaricaTabelle()
        ' Each value array's first slot is a numeric type code, and the next loop inverts this
        ' into a code-to-name map. Two keys with the same code would make Add throw.
        Dim elencocampi As Dictionary(Of String, Object()) = MMain.DB.ElencoTipoCampi(True)
        Dim mapcampi As New Dictionary(Of Integer, String)
        Dim vet As New List(Of String)(elencocampi.Keys)
        For Each chiave In vet
            mapcampi.Add(elencocampi(chiave)(0), chiave)
        Next

        Dim t1 As DataTable = MMain.NT.Sistema.Tabella("SELECT * FROM so_tables ORDER BY tablelabel")
        For Each r1 As DataRow In t1.Rows
            ' Tables whose names start with so_ or lo_ are left out of the accordion.
            If Mid(r1("tablename"), 1, 3) = "so_" Then Continue For
            If Mid(r1("tablename"), 1, 3) = "lo_" Then Continue For
            'creiamo la voce
            Dim voce1 As DevExpress.XtraBars.Navigation.AccordionControlElement = Me.AccordionControl9.Elements.Add
            voce1.Style = DevExpress.XtraBars.Navigation.ElementStyle.Group
            voce1.Text = String.Format("{0}<br><size=9><color=gray>{1}", r1("tablelabel"), r1("tablename"))
            voce1.Expanded = True
            voce1.Appearance.Normal.BackColor = Color.Gold
            voce1.Appearance.Hovered.BackColor = Color.Gold
            voce1.Appearance.Pressed.BackColor = Color.Gold

            'carichiamo i campi della tabella
            Dim t2 As DataTable = MMain.NT.Sistema.Tabella("SELECT * FROM so_fields WHERE tablename='" & Replace(r1("tablename"), "'", "''") & "' ORDER BY fieldlabel")
            For Each r2 As DataRow In t2.Rows
                ' Buttons, separators and HTML fields hold no data, so they get no entry.
                If r2("fieldtype") <> CDati.TipoCampo.Pulsante And r2("fieldtype") <> CDati.TipoCampo.Separatore And r2("fieldtype") <> CDati.TipoCampo.Html Then
                    'creiamo la voce2
                    Dim voce2 As DevExpress.XtraBars.Navigation.AccordionControlElement = voce1.Elements.Add
                    voce2.Style = DevExpress.XtraBars.Navigation.ElementStyle.Item
                    ' mapcampi has to contain every remaining field type code, or this lookup
                    ' throws and the rest of the loading stops.
                    voce2.Text = String.Format("<size=10>{0}<br><size=9><color=gray>[{1}] - ({2})", r2("fieldlabel"), r2("fieldname"), mapcampi(r2("fieldtype")))
                    ' Kind 0 means plain insertion. The field name is wrapped in double quotes, so
                    ' clicking a field named Price inserts "Price" with the quotes.
                    voce2.Tag = New Object() {0, """" & r2("fieldname") & """"}
                    voce2.Appearance.Normal.BackColor = Color.LightYellow
                    voce2.Appearance.Pressed.BackColor = Color.LightYellow
                    AddHandler voce2.Click, AddressOf PremoVoceMenu
                End If
            Next
        Next
    End Sub

    Private Sub CaricaFrammenti()
        ' The accordion is cleared first, so calling this again rebuilds it instead of adding
        ' duplicate groups.
        Me.AccordionControl10.Elements.Clear()
        Dim elenco As New List(Of String)(MMain.FrammentiLUA.Keys)
        ' Groups appear in alphabetical order by key, and snippets within a group keep the order
        ' of the source list.
        elenco.Sort()
        Dim toptip As SuperToolTip, titletip As ToolTipTitleItem
        For Each gruppo In elenco
            'aggiungiamo la categoria
            Dim voce1 As DevExpress.XtraBars.Navigation.AccordionControlElement = Me.AccordionControl10.Elements.Add
            voce1.Style = DevExpress.XtraBars.Navigation.ElementStyle.Group
            voce1.Text = gruppo
            voce1.Expanded = True
            voce1.Appearance.Normal.BackColor = Color.RoyalBlue
            voce1.Appearance.Hovered.BackColor = Color.RoyalBlue
            voce1.Appearance.Pressed.BackColor = Color.RoyalBlue
            voce1.Appearance.Normal.ForeColor = Color.White
            voce1.Appearance.Hovered.ForeColor = Color.White
            voce1.Appearance.Pressed.ForeColor = Color.White
            'aggiungiamo i comandi
            For Each frammento In MMain.FrammentiLUA(gruppo)
                Dim voce2 As DevExpress.XtraBars.Navigation.AccordionControlElement = voce1.Elements.Add
                voce2.Style = DevExpress.XtraBars.Navigation.ElementStyle.Item
                voce2.Text = frammento.Descrizione
                ' The snippet body is inserted as it is on click and also shown in full as the
                ' tooltip.
                voce2.Tag = New Object() {0, frammento.Corpo}
                toptip = New SuperToolTip()
                titletip = New ToolTipTitleItem()
                titletip.Appearance.TextOptions.WordWrap = CType(-1, DevExpress.Utils.WordWrap)
                titletip.Text = frammento.Corpo
                titletip.Appearance.BackColor = Color.White
                toptip.Items.Add(titletip)
                voce2.SuperTip = toptip
                ' Tipo 0 snippets are light blue and all other Tipo values are light cyan; this is
                ' the only visual difference between them.
                If frammento.Tipo = 0 Then
                    voce2.Appearance.Normal.BackColor = Color.LightBlue
                    voce2.Appearance.Pressed.BackColor = Color.LightBlue
                Else
                    voce2.Appearance.Normal.BackColor = Color.LightCyan
                    voce2.Appearance.Pressed.BackColor = Color.LightCyan
                End If
                AddHandler voce2.Click, AddressOf PremoVoceMenu
            Next
        Next

        'aggiungiamo i comandi agli eventi
        Dim voce1b As DevExpress.XtraBars.Navigation.AccordionControlElement = Me.AccordionControl10.Elements.Add()
        voce1b.Style = DevExpress.XtraBars.Navigation.ElementStyle.Group
        voce1b.Text = "MACRO"
        voce1b.Expanded = True
        voce1b.Appearance.Normal.BackColor = Color.RoyalBlue
        voce1b.Appearance.Hovered.BackColor = Color.RoyalBlue
        voce1b.Appearance.Pressed.BackColor = Color.RoyalBlue
        voce1b.Appearance.Normal.ForeColor = Color.White
        voce1b.Appearance.Hovered.ForeColor = Color.White
        voce1b.Appearance.Pressed.ForeColor = Color.White

        Dim voce2b As DevExpress.XtraBars.Navigation.AccordionControlElement = voce1b.Elements.Add
        voce2b.Style = DevExpress.XtraBars.Navigation.ElementStyle.Item
        voce2b.Text = "Duplicate table"
        ' Kind 1 marks a macro, which PremoVoceMenu handles by running code instead of inserting
        ' the Tag text.
        voce2b.Tag = New Object() {1, "DUPLICATABELLA"}
        toptip = New SuperToolTip()
        titletip = New ToolTipTitleItem()
        titletip.Appearance.TextOptions.WordWrap = CType(-1, DevExpress.Utils.WordWrap)
        titletip.Text = "Duplicate table"
        titletip.Appearance.BackColor = Color.White
        toptip.Items.Add(titletip)
        voce2b.SuperTip = toptip
        voce2b.Appearance.Normal.BackColor = Color.MintCream
        voce2b.Appearance.Pressed.BackColor = Color.MintCream
        AddHandler voce2b.Click, AddressOf PremoVoceMenu

    End Sub

    Private Sub PremoVoceMenu(sender As Object, e As EventArgs)
        'recuperiamo il tag della voce
        Try
            Dim vet As Object() = CType(CType(sender, DevExpress.XtraBars.Navigation.AccordionControlElement).Tag, Object())
            ' For kind 0, an empty second slot means there is nothing to insert, and the click
            ' does nothing.
            If vet(0) = 0 Then
                If vet(1) <> "" Then
                    RC.InsertText(vet(1), True)
                    RC.Focus()
                End If
            End If
            If vet(0) = 1 Then
                'siamo nelle macro
                If vet(1) = "DUPLICATABELLA" Then
                    'chiediamo la tabella di scelta
                    Dim tabsorgente As String
                    ' Empty text from the picker counts as a cancel, and the method returns before
                    ' asking for the destination table.
                    tabsorgente = MMain.NT.SceltaTabella(MMain.NT.TR("TABLE") & " (START)")
                    If tabsorgente = "" Then Return
                    Dim tabdestinazione As String
                    tabdestinazione = MMain.NT.SceltaTabella(MMain.NT.TR("TABLE") & " (END)")
                    If tabdestinazione = "" Then Return
                    ' The script is generated from both chosen table names and the system
                    ' connection, then inserted at the caret like any other snippet.
                    Dim frammento As String = MMain.LUA.ScriptDuplicaTabella(MMain.NT.Sistema, tabsorgente, tabdestinazione)

                    RC.InsertText(frammento, True)
                    RC.Focus()
                End If

            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub NavButton8_ElementClick(sender As Object, e As DevExpress.XtraBars.Navigation.NavElementEventArgs) Handles NavButton8.ElementClick
        ' Closes the help column here, on the parent form's three panels, and on every action
        ' panel in ListaAzioni, so no help pane stays open anywhere in the report.
        TableLayoutPanel12.ColumnStyles(1).Width = 0
        FormReport.TableLayoutPanel1.ColumnStyles(1).Width = 0
        FormReport.TableLayoutPanel8.ColumnStyles(1).Width = 0
        FormReport.TableLayoutPanel12.ColumnStyles(1).Width = 0
        For Each az In FormReport.ListaAzioni
            az.TableLayoutPanel12.ColumnStyles(1).Width = 0
        Next
    End Sub

    Private Sub AccordionControl3_ContextButtonClick(sender As Object, e As DevExpress.Utils.ContextItemClickEventArgs) Handles AccordionControl3.ContextButtonClick
        ' The Tag is an indexed array. Slots 0 to 3 are cast to the types shown, and a mismatch
        ' throws, because this handler has no Try.
        Dim jp As JObject = e.Item.Tag(0)
        Dim jparams As JObject = e.Item.Tag(1)
        Dim tabinfo As TableLayoutPanel = e.Item.Tag(2)
        Dim ctrinfo As DevExpress.XtraEditors.XtraScrollableControl = e.Item.Tag(3)
        ' Only slot 7 changes the editor: its text is inserted at the caret and focus returns to
        ' the editor.
        Dim buffer As String = e.Item.Tag(7)
        RC.InsertText(buffer, True)
        RC.Focus()
    End Sub
End Class
