' Draws a diagram for one table chosen from an accordion list. The diagram holds rectangles for
' that table and for the tables it reaches: a rows table when its TTYPE parameter is 4, the names
' in its additionals_tables parameter, and the targets of its sub-table fields, all joined by
' connectors. TabellaDati fills the accordion, and clicking an item or calling SelezionaTabella
' runs CreaTabellaAttuale, which builds TabellaAttuale and calls CreaTabella recursively;
' CreaTabella gets each related table through ImpostaTabella, which caches CTa objects in
' ListaTabelle. Clicks on shapes and connectors build popup items whose Tag is an object array
' starting with a command string, and PremoBottonePOP dispatches on that string. Most commands
' save through the editors on PaginaOpzioni and then redraw by calling CreaTabellaAttuale with the
' current root table's name.
Imports DevExpress.Diagram.Core
Imports DevExpress.XtraBars.Docking2010
Imports DevExpress.XtraDiagram
Imports DevExpress.XtraDiagram.Layout
Imports DevExpress.XtraEditors.ButtonPanel
Imports DevExpress.XtraVerticalGrid.Rows
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

Partial Friend Class CDiagrammiTabelle

    ''' <summary>
    ''' Holds one table for the diagram: its settings row, the param JSON parsed into an object, the
    ''' expressions JSON parsed into an array, its field rows and the shape drawn for it.
    ''' CreaTabella stores the CTa in the shape's Tag, so a click on the shape gives every menu
    ''' command the table it belongs to.
    ''' </summary>
    Private Class CTa
        Public NomeTabella As String
        ''' <summary>
        ''' Parsed from the row's param column. The keys read in this class are TTYPE and
        ''' additionals_tables; commands edit this object in place and write it back with
        ''' JsonConvert.SerializeObject into Riga("param") before saving.
        ''' </summary>
        Public Parametri As JObject
        Public Espressioni As JArray

        ''' <summary>
        ''' Stays Nothing for tables whose name starts with so_ or lo_, because CreaTabella draws no
        ''' shape for them. When a table is reached twice in one drawing, this points to the shape
        ''' created last.
        ''' </summary>
        Public Quadro As DevExpress.XtraDiagram.DiagramShape

        ''' <summary>
        ''' Field rows taken from the fields editor's table, filtered on tablename and eli = 0;
        ''' CreaTabella scans them for sub-table fields and the field picker lists them.
        ''' </summary>
        Public Campi As DataRow()
        Public Riga As DataRow
    End Class
    ''' <summary>
    ''' Set from outside this class. Button Tag 0 on PannelloBottoni and Tag 3 on
    ''' WindowsUIButtonPanel1 switch its tab control to XtraTabPage1, so it must be assigned before
    ''' those buttons are used.
    ''' </summary>
    Public EditorTabelle As CEditorTabelle
    ''' <summary>
    ''' The table chosen in the accordion and the root of the drawing. Only CreaTabellaAttuale
    ''' assigns it; the duplicate, export and form commands read it, and most commands redraw by
    ''' passing its name back to CreaTabellaAttuale.
    ''' </summary>
    Private TabellaAttuale As CTa = Nothing
    ''' <summary>
    ''' Vertical position of the next shape. CreaTabellaAttuale resets it to 0, and CreaTabella adds
    ''' 50 after a drawn table that recursed into no children. Example: a root with one leaf
    ''' additional table puts the root at (10,0) and the leaf at (280,0); the leaf then moves inizio
    ''' to 50, and the root adds nothing because it has one child, so a parent shares the row of its
    ''' first child.
    ''' </summary>
    Private inizio As Integer = 10
    Private tabellefatte As New List(Of String)
    ''' <summary>
    ''' Cache of CTa objects by table name, used only by ImpostaTabella. CreaTabellaAttuale clears
    ''' it, so every redraw rereads the rows and reparses the JSON. The root TabellaAttuale is built
    ''' separately and not stored here, so ImpostaTabella with the root's name returns a different
    ''' CTa object.
    ''' </summary>
    Private ListaTabelle As New Dictionary(Of String, CTa)

    ''' <summary>
    ''' Captured from the default appearance of each new shape in CreaTabella, so the click handler
    ''' can restore the border of a highlighted shape. Until a shape is drawn these hold White and
    ''' 0.
    ''' </summary>
    Private ColoreBordoQuadro As Color = Color.White
    Private SpessoreBordoQuadro As Integer = 0

    ''' <summary>
    ''' Captured from each new connector before the Gray or Red override is applied, so it holds the
    ''' library default. The click handler restores connectors tagged with a DataRow to these values
    ''' and all other connectors to Gray.
    ''' </summary>
    Private ColoreBordoConnettore As Color = Color.White
    Private SpessoreBordoConnettore As Integer = 0

    ''' <summary>
    ''' Kept as fields because buttons Tag 1 and Tag 2 toggle their visibility. Each button gets its
    ''' visibility here or in the constructor: bottone_apri and bottone_tabella start hidden and
    ''' bottone_chiudi starts visible.
    ''' </summary>
    Private bottone_apri As DevExpress.XtraBars.Docking2010.WindowsUIButton = Nothing
    Private bottone_chiudi As DevExpress.XtraBars.Docking2010.WindowsUIButton = Nothing

    Private bottone_tabella As DevExpress.XtraBars.Docking2010.WindowsUIButton = Nothing


    ''' <summary>
    ''' The most recently highlighted shape and connector. Every click on the diagram first restores
    ''' both borders, then highlights whatever was hit.
    ''' </summary>
    Private QuadroAttuale As DevExpress.XtraDiagram.DiagramShape = Nothing
    Private ConnettoreAttuale As DevExpress.XtraDiagram.DiagramConnector = Nothing


    ''' <summary>
    ''' Appends one accordion item for a table, with the name in both Tag and Text. PremoVoceMenu
    ''' and the commands that find or remove items read Tag, while SelezionaTabella matches on Text.
    ''' There is no duplicate check, and new items go to the end of the list.
    ''' </summary>
    Private Sub AggiungiNodoTabella(NomeTabella As String)
        Dim am As DevExpress.XtraBars.Navigation.AccordionControlElement
        am = AccordionControl2.Elements.Add
        am.Appearance.Normal.Font = New System.Drawing.Font("Calibri", 11)
        am.Appearance.Hovered.Font = New System.Drawing.Font("Calibri", 11)
        am.Appearance.Pressed.Font = New System.Drawing.Font("Calibri", 11)
        am.Style = DevExpress.XtraBars.Navigation.ElementStyle.Item
        am.Appearance.Normal.ForeColor = Color.Black
        am.Appearance.Normal.BackColor = Color.FromArgb(255, 229, 230, 236)
        am.Appearance.Hovered.BackColor = NT.ColoreVoceHover
        am.Appearance.Hovered.ForeColor = Color.White
        am.Appearance.Pressed.ForeColor = Color.White
        am.Appearance.Pressed.BackColor = Color.Gray

        ' Tag carries the table name to PremoVoceMenu, which hands it to CreaTabellaAttuale.
        am.Tag = NomeTabella
        am.Text = NomeTabella
        AddHandler am.Click, AddressOf PremoVoceMenu
    End Sub

    ''' <summary>
    ''' Rebuilds the accordion from a DataTable with a tablename column. The diagram and the list
    ''' are cleared first, so Nothing leaves both empty. BeginUpdate and EndUpdate batch the inserts
    ''' into a single repaint.
    ''' </summary>
    Public WriteOnly Property TabellaDati As DataTable
        Set(value As DataTable)
            DiagramControl1.Items.Clear()
            AccordionControl2.Elements.Clear()
            If IsNothing(value) Then Return
            AccordionControl2.BeginUpdate()
            For Each r As DataRow In value.Rows
                ' Reading a column of a row in the Deleted state throws, so the state check must
                ' come before r("tablename").
                If r.RowState <> DataRowState.Deleted Then AggiungiNodoTabella(r("tablename"))
            Next
            AccordionControl2.EndUpdate()
        End Set
    End Property

    ''' <summary>
    ''' Rebuilds the whole diagram around one table. The name must exist in
    ''' CEditorTabelle1.CTabella2.TabellaDati, because index (0) of an empty Select result throws
    ''' and nothing here catches it. The JSON in param and expressions is parsed from that row, and
    ''' field rows with eli = 0 are taken from the fields editor.
    ''' </summary>
    Private Sub CreaTabellaAttuale(nometabella As String)
        Dim riga As DataRow = MMain.FM.PaginaOpzioni.CEditorTabelle1.CTabella2.TabellaDati.Select("tablename='" & nometabella & "'")(0)
        ' Clearing the cache makes each related table get a fresh CTa, with fresh JSON and a new
        ' Quadro, for this drawing.
        ListaTabelle.Clear()
        TabellaAttuale = New CTa
        TabellaAttuale.NomeTabella = riga("tablename")
        TabellaAttuale.Parametri = JsonConvert.DeserializeObject(Of JObject)(riga("param").ToString)
        TabellaAttuale.Espressioni = JsonConvert.DeserializeObject(Of JArray)(riga("expressions").ToString)
        TabellaAttuale.Riga = riga
        TabellaAttuale.Campi = MMain.FM.PaginaOpzioni.CEditorCampi1.CTabella3.TabellaDati.Select("tablename='" & TabellaAttuale.NomeTabella & "' AND eli =0")
        ' The root goes at y = 0 and x = 10; children start at x = 280.
        inizio = 0
        DiagramControl1.Items.Clear()
        ' Root call: no parent, so no connector, and no connector text or row. The new list is
        ' shared ByRef through the whole recursion to record which tables have already been
        ' expanded.
        CreaTabella(TabellaAttuale, Nothing, 10, Color.SteelBlue, "", Nothing, New List(Of String))
        ' Zooms and scrolls so that every drawn shape fits in view.
        DiagramControlPageSetupActions.FitToDrawing(Me.DiagramControl1)
    End Sub

    ''' <summary>
    ''' The sender is the accordion item created by AggiungiNodoTabella; its Tag holds the table
    ''' name.
    ''' </summary>
    Private Sub PremoVoceMenu(sender As Object, e As EventArgs)
        Dim am As DevExpress.XtraBars.Navigation.AccordionControlElement
        am = sender
        Dim nometabella As String
        nometabella = am.Tag
        CreaTabellaAttuale(nometabella)
    End Sub

    ''' <summary>
    ''' Returns the cached CTa for a name, or builds one from the settings row and the field rows
    ''' and caches it. It returns Nothing when no row matches, or when any step throws, for example
    ''' on malformed JSON in param or expressions. CreaTabella returns at once on Nothing, so a
    ''' referenced table without a settings row is simply not drawn.
    ''' </summary>
    Private Function ImpostaTabella(NomeTabella As String) As CTa
        Try
            ' On a cache hit, every caller within one drawing gets the same CTa object, and
            ' therefore shares its Parametri and Quadro.
            If ListaTabelle.ContainsKey(NomeTabella) Then Return ListaTabelle(NomeTabella)
            Dim rows As DataRow() = MMain.FM.PaginaOpzioni.CEditorTabelle1.CTabella2.TabellaDati.Select("tablename='" & NomeTabella & "'")
            If rows.Count > 0 Then
                Dim TA As New CTa
                TA.NomeTabella = rows(0)("tablename")
                TA.Riga = rows(0)
                TA.Parametri = JsonConvert.DeserializeObject(Of JObject)(rows(0)("param").ToString)
                TA.Espressioni = JsonConvert.DeserializeObject(Of JArray)(rows(0)("expressions").ToString)
                TA.Campi = MMain.FM.PaginaOpzioni.CEditorCampi1.CTabella3.TabellaDati.Select("tablename='" & NomeTabella & "' AND eli =0")
                ListaTabelle.Add(NomeTabella, TA)
                Return TA
            Else
                Return Nothing
            End If
        Catch ex As Exception
            ' Records the failure in Errore without showing it; callers see only the Nothing
            ' result.
            Errore.CodiceErrore = "E395"
            Errore.MessaggioErrore = ex.Message
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Draws Tabella at (x, inizio), connects it to TabellaPadre and then recurses into its
    ''' children. Children are the rows table when TTYPE is 4, each name in additionals_tables, and
    ''' each sub-table field's ntab. All children go at x + 270: rows and additional tables in
    ''' ForestGreen, sub-table targets in IndianRed with the field name as connector text. Each call
    ''' has its own Try, so a failing child is reported and its siblings are still drawn.
    ''' </summary>
    Private Sub CreaTabella(Tabella As CTa, TabellaPadre As CTa, x As Single, Colore As Color, TestoConnettore As String, RigaConnettore As DataRow, ByRef TabelleCreate As List(Of String))
        Try
            If IsNothing(Tabella) Then Return
            Dim creaquadro = True
            ' Mid(...,1,3) takes the first three characters, and a name shorter than that never
            ' matches. Tables with these prefixes skip the shape and all recursion, because the
            ' rest of the body sits inside If creaquadro.
            If Mid(Tabella.NomeTabella, 1, 3) = "so_" Or Mid(Tabella.NomeTabella, 1, 3) = "lo_" Then creaquadro = False
            If creaquadro Then
                ' A 150 by 30 rectangle. The x + 150 + 120 used for children leaves a gap of 120
                ' units, so the columns sit at x = 10, 280, 550 and so on.
                Tabella.Quadro = New DevExpress.XtraDiagram.DiagramShape(BasicShapes.Rectangle, x, inizio, 150, 30)
                ' The defaults are read before the colours are changed, so that the click handler
                ' can restore them later.
                ColoreBordoQuadro = Tabella.Quadro.Appearance.BorderColor
                SpessoreBordoQuadro = Tabella.Quadro.Appearance.BorderSize
                Tabella.Quadro.Content = Tabella.NomeTabella
                ' Shapes can be selected but not moved, resized, rotated or deleted, so only this
                ' code sets the layout and a click always maps to a table.
                Tabella.Quadro.CanDelete = False
                Tabella.Quadro.CanSelect = True
                Tabella.Quadro.CanMove = False
                Tabella.Quadro.CanResize = False
                Tabella.Quadro.CanRotate = False
                Tabella.Quadro.Appearance.Options.UseBackColor = True
                Tabella.Quadro.Appearance.BackColor = Colore
                ' The click handler reads this Tag and passes it as element 1 of every shape menu
                ' item.
                Tabella.Quadro.Tag = Tabella
                DiagramControl1.Items.Add(Tabella.Quadro)
                ' A connector is drawn only when there is a parent with a different name, so a
                ' table that lists itself as an additional table or sub-table target gets a shape
                ' but no self-loop.
                If Not IsNothing(TabellaPadre) Then
                    If TabellaPadre.NomeTabella <> Tabella.NomeTabella Then
                        ' TabellaPadre.Quadro is always set here, because the parent assigns its
                        ' shape before it recurses.
                        Dim ds As New DevExpress.XtraDiagram.DiagramConnector(TabellaPadre.Quadro, Tabella.Quadro)
                        ds.Type = ConnectorType.Straight
                        ds.CanCopy = False
                        ds.CanDelete = False
                        ds.CanMove = False
                        ds.Text = TestoConnettore
                        ds.CanResize = False
                        ds.CanSelect = False
                        ' For sub-table links the Tag is the field row. Links without a row get a
                        ' two-element string array of parent and child names and a gray border
                        ' instead. The click handler picks a menu by this type: a DataRow opens
                        ' the field parameters, and an array offers removal of the additional
                        ' table.
                        ds.Tag = RigaConnettore
                        ColoreBordoConnettore = ds.Appearance.BorderColor
                        SpessoreBordoConnettore = ds.Appearance.BorderSize
                        ' Rows and additional tables reach this point with RigaConnettore Nothing;
                        ' only sub-table fields pass their row.
                        If RigaConnettore Is Nothing Then
                            ds.Tag = {TabellaPadre.NomeTabella, Tabella.NomeTabella}
                            ds.Appearance.BorderColor = Color.Gray
                        End If

                        Dim sJExpr As Newtonsoft.Json.Linq.JToken = Nothing
                        ' When the parent's TTYPE is 4 and the child is the parent's name followed
                        ' by NT.SuffissoRighe, the Tag becomes Nothing and the border red. The
                        ' click handler ignores connectors with no Tag, so this link offers no
                        ' menu. A non-numeric TTYPE makes CInt throw, and the exception goes to
                        ' this call's handler.
                        If TabellaPadre.Parametri.TryGetValue("TTYPE", sJExpr) Then
                            If CInt(TabellaPadre.Parametri("TTYPE")) = 4 Then
                                If Tabella.NomeTabella = TabellaPadre.NomeTabella & NT.SuffissoRighe Then
                                    ds.Tag = Nothing
                                    ds.Appearance.BorderColor = Color.Red
                                End If
                            End If
                        End If
                        DiagramControl1.Items.Add(ds)
                    End If
                End If
                ' Local to this call. It records the children this call recursed into, skips
                ' repeats among them, and decides at the end whether inizio advances.
                Dim tcreate As New List(Of String)
                ' TabelleCreate is shared across the recursion, so each table is expanded at most
                ' once. A cycle such as A listing B and B listing A stops at the second visit,
                ' which only draws a DarkGoldenrod shape.
                If Not TabelleCreate.Contains(Tabella.NomeTabella) Then
                    TabelleCreate.Add(Tabella.NomeTabella)
                    Dim sJExpr As Newtonsoft.Json.Linq.JToken = Nothing
                    If Tabella.Parametri.TryGetValue("TTYPE", sJExpr) Then
                        If CInt(Tabella.Parametri("TTYPE")) = 4 Then
                            If Not tcreate.Contains(Tabella.NomeTabella & "_rows") Then
                                ' If the rows table has no settings row, ImpostaTabella returns
                                ' Nothing and the recursive call draws nothing. The name still
                                ' goes into tcreate, so this table does not advance inizio.
                                CreaTabella(ImpostaTabella(Tabella.NomeTabella & "_rows"), Tabella, x + 150 + 120, Color.ForestGreen, "", Nothing, TabelleCreate)
                                tabellefatte.Add(Tabella.NomeTabella & "_rows")
                                tcreate.Add(Tabella.NomeTabella & "_rows")
                            End If
                        End If
                    End If
                    If Tabella.Parametri.TryGetValue("additionals_tables", sJExpr) Then
                        ' Each entry is cast to JValue and its Value is used as the table name; an
                        ' entry of any other JSON kind throws into this call's handler.
                        For Each t As JValue In Tabella.Parametri("additionals_tables")
                            If Not tcreate.Contains(t.Value) Then
                                CreaTabella(ImpostaTabella(t.Value), Tabella, x + 150 + 120, Color.ForestGreen, "", Nothing, TabelleCreate)
                                tabellefatte.Add(t.Value)
                                tcreate.Add(t.Value)
                            End If
                        Next
                    End If
                    ' Field rows of sub-table type carry their own param JSON; ntab names the
                    ' target table.
                    For Each campo As DataRow In Tabella.Campi
                        If campo("fieldtype") = CDati.TipoCampo.SottoTabella Then
                            Dim param As JObject = JsonConvert.DeserializeObject(Of JObject)(campo("param").ToString)
                            ' A sub-table field with an empty ntab gets no child. If param has no
                            ' ntab key at all, ToString on Nothing throws into the handler.
                            If param("ntab").ToString = "" Then Continue For
                            ' The connector text is the field name in brackets, and the field row
                            ' becomes the connector's Tag for the parameters menu.
                            CreaTabella(ImpostaTabella(param("ntab").ToString), Tabella, x + 150 + 120, Color.IndianRed, "[" & campo("fieldname").ToString & "]", campo, TabelleCreate)
                            tcreate.Add(param("ntab").ToString)
                        End If
                    Next
                Else
                    ' A repeated table keeps its new shape and connector but is recoloured, and
                    ' its children are not drawn again.
                    Tabella.Quadro.Appearance.BackColor = Color.DarkGoldenrod
                End If
                ' Only leaves move the next row down. Example: a root whose two children are both
                ' leaves gets root and first child at y = 0 and the second child at y = 50, with
                ' inizio ending at 100.
                If tcreate.Count = 0 Then inizio += 50
            End If
        Catch ex As Exception
            ' Errors are recorded and shown here and not rethrown, so the caller continues with
            ' its next child and a partial diagram stays visible.
            Errore.CodiceErrore = "E394"
            Errore.MessaggioErrore = ex.Message
            FM.VisualizzaErrore(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Creates the toolbar buttons; each one's Tag is the value the two ButtonClick handlers
    ''' dispatch on.
    ''' </summary>
    Public Sub New()

        ' La chiamata è richiesta dalla finestra di progettazione.
        InitializeComponent()

        ' Aggiungere le eventuali istruzioni di inizializzazione dopo la chiamata a InitializeComponent().
        TableLayoutPanel1.BackColor = NT.ColoreSfondo

        ' The only button on PannelloBottoni. Its Tag 0 means "open the grid page" there, while
        ' the Tag 0 on WindowsUIButtonPanel1 means "fit drawing".
        Dim bottone As New DevExpress.XtraBars.Docking2010.WindowsUIButton()
        bottone.Caption = NT.TR("DATAGRID")
        bottone.Tag = 0
        bottone.UseCaption = False
        bottone.Image = My.Resources.Resources.tablegrid16
        bottone.ToolTip = NT.TR("DATAGRID")

        PannelloBottoni.Buttons.Add(bottone)

        ' Tag 1 and Tag 2 together toggle the side column. Only one of bottone_apri and
        ' bottone_chiudi is visible at a time, starting with bottone_chiudi because the column
        ' starts open.
        bottone_apri = New DevExpress.XtraBars.Docking2010.WindowsUIButton()
        bottone_apri.Caption = NT.TR("OPENPRINT")
        bottone_apri.Tag = 1
        bottone_apri.UseCaption = False
        bottone_apri.Visible = False
        bottone_apri.Image = My.Resources.Resources.a_destra24
        bottone_apri.ToolTip = NT.TR("OPENPRINT")

        WindowsUIButtonPanel1.Buttons.Add(bottone_apri)

        bottone_chiudi = New DevExpress.XtraBars.Docking2010.WindowsUIButton()
        bottone_chiudi.Caption = NT.TR("CLOSE")
        bottone_chiudi.Tag = 2
        bottone_chiudi.UseCaption = False
        bottone_chiudi.Image = My.Resources.Resources.a_sinistra24
        bottone_chiudi.ToolTip = NT.TR("CLOSE")

        WindowsUIButtonPanel1.Buttons.Add(bottone_chiudi)
        bottone_tabella = New DevExpress.XtraBars.Docking2010.WindowsUIButton()
        bottone_tabella.Caption = NT.TR("DATAGRID")
        bottone_tabella.Tag = 3
        bottone_tabella.Visible = False
        bottone_tabella.UseCaption = False
        bottone_tabella.Image = My.Resources.Resources.tablegrid16
        bottone_tabella.ToolTip = NT.TR("DATAGRID")

        WindowsUIButtonPanel1.Buttons.Add(bottone_tabella)

        ' Tag 0 on this panel fits the drawing to the view; the same number is used on
        ' PannelloBottoni for a different action.
        bottone = New DevExpress.XtraBars.Docking2010.WindowsUIButton()
        bottone.Caption = NT.TR("ZOOMEXTEND")
        bottone.Tag = 0
        bottone.UseCaption = False
        bottone.Image = My.Resources.Resources.loupe16
        bottone.ToolTip = NT.TR("ZOOMEXTEND")

        WindowsUIButtonPanel1.Buttons.Add(bottone)


        ' Tag 7 creates a new table. The buttons are added in the order 7, 4, 5, 6, so their
        ' position on the panel does not follow their Tag numbers.
        bottone = New DevExpress.XtraBars.Docking2010.WindowsUIButton()
        bottone.Caption = NT.TR("LUA37")
        bottone.Tag = 7
        bottone.UseCaption = False
        bottone.Image = My.Resources.Resources.add24s
        bottone.ToolTip = NT.TR("LUA37")

        WindowsUIButtonPanel1.Buttons.Add(bottone)

        bottone = New DevExpress.XtraBars.Docking2010.WindowsUIButton()
        bottone.Caption = NT.TR("DUPLICATETABLE")
        bottone.Tag = 4
        bottone.UseCaption = False
        bottone.Image = My.Resources.Resources.duplicate16
        bottone.ToolTip = NT.TR("DUPLICATETABLE")

        WindowsUIButtonPanel1.Buttons.Add(bottone)

        bottone = New DevExpress.XtraBars.Docking2010.WindowsUIButton()
        bottone.Caption = NT.TR("EXPORTTABLE")
        bottone.Tag = 5
        bottone.UseCaption = False
        bottone.Image = My.Resources.Resources.esporta16
        bottone.ToolTip = NT.TR("EXPORTTABLE")

        WindowsUIButtonPanel1.Buttons.Add(bottone)

        bottone = New DevExpress.XtraBars.Docking2010.WindowsUIButton()
        bottone.Caption = NT.TR("CREATEFORM")
        bottone.Tag = 6
        bottone.UseCaption = False
        bottone.Image = My.Resources.Resources.more16
        bottone.ToolTip = NT.TR("CREATEFORM")

        WindowsUIButtonPanel1.Buttons.Add(bottone)

    End Sub

    ''' <summary>
    ''' The button Tag is an Object, so the comparison with 0 is late-bound.
    ''' </summary>
    Private Sub PannelloBottoni_ButtonClick(sender As Object, e As DevExpress.XtraBars.Docking2010.ButtonEventArgs) Handles PannelloBottoni.ButtonClick
        If TypeOf e.Button Is WindowsUIButton Then
            If CType(e.Button, WindowsUIButton).Tag = 0 Then
                'APRI 
                EditorTabelle.XtraTabControl1.SelectedTabPage = EditorTabelle.XtraTabPage1
            End If
        End If

    End Sub

    ''' <summary>
    ''' Dispatches the WindowsUIButtonPanel1 buttons by Tag: 0 fits the drawing, 1 and 2 open and
    ''' close the side column, 3 shows the grid page, 4 duplicates the current table, 5 exports it,
    ''' 6 creates a form on it, and 7 creates a new table.
    ''' </summary>
    Private Sub WindowsUIButtonPanel1_ButtonClick(sender As Object, e As DevExpress.XtraBars.Docking2010.ButtonEventArgs) Handles WindowsUIButtonPanel1.ButtonClick
        If TypeOf e.Button Is WindowsUIButton Then
            Select Case CType(e.Button, WindowsUIButton).Tag
                Case 0
                    DiagramControlPageSetupActions.FitToDrawing(Me.DiagramControl1)
                Case 1
                    ' Column 0 of TableLayoutPanel1 gets width 250 to open and 0 to close, and the
                    ' buttons swap so that only the action still available is shown.
                    TableLayoutPanel1.ColumnStyles(0).Width = 250
                    bottone_chiudi.Visible = True
                    bottone_apri.Visible = False
                    bottone_tabella.Visible = False
                Case 2
                    TableLayoutPanel1.ColumnStyles(0).Width = 0
                    bottone_chiudi.Visible = False
                    bottone_apri.Visible = True
                    bottone_tabella.Visible = True
                Case 3
                    EditorTabelle.XtraTabControl1.SelectedTabPage = EditorTabelle.XtraTabPage1
                ' Duplicates TabellaAttuale under a name the user types. The name is lowercased
                ' and cut to 80 characters, and an empty answer cancels. When the table has TTYPE
                ' 4 and its rows table exists, the user is asked whether to copy that rows table
                ' too.
                Case 4
                    If IsNothing(TabellaAttuale) Then Return
                    Dim NomeDup As String = NT.CINPUT(NT.TR("INSERTNAMETABLETOCREATE"), "", False)
                    If NomeDup = "" Then Return
                    NomeDup = Mid(LCase(NomeDup), 1, 80)
                    Dim DoppiaAnche As Boolean = False
                    Dim nometabellarighe As String = LCase(TabellaAttuale.NomeTabella & NT.SuffissoRighe)
                    Dim nomeduprighe As String = NomeDup & NT.SuffissoRighe
                    Dim sJTipo As JToken = Nothing
                    ' And binds tighter than AndAlso, so the test reads TryGetValue AndAlso
                    ' (CInt(sJTipo) = 4 And Contains(...)). CInt is therefore evaluated only when
                    ' the TTYPE key exists.
                    If TabellaAttuale.Parametri.TryGetValue("TTYPE", sJTipo) AndAlso CInt(sJTipo) = 4 And NT.Sistema.ListaTabelle.Contains(nometabellarighe) Then
                        If NT.CBOX(NT.TR("DUPLICATEADDICTABLE") & " " & nometabellarighe & "?", FMessaggio.TipoPulsanti.SINO, FMessaggio.TipoIcona.Domanda, "OK") = FMessaggio.TipoMessaggio.Si Then
                            DoppiaAnche = True
                        End If
                    End If


                    ' On failure nothing else happens. On success the new item is added to the
                    ' accordion at once, before the rows table step, which can still fail and
                    ' return.
                    If Not DB.DuplicaTabella(NT.Sistema, TabellaAttuale.NomeTabella, NomeDup, Errore) Then
                        FM.VisualizzaErrore(Errore.MessaggioErrore)
                        Return
                    Else
                        AggiungiNodoTabella(NomeDup)
                        ' The new table receives the source's parameters as parsed at the last
                        ' drawing, serialized back to JSON text.
                        Dim param As String = JsonConvert.SerializeObject(TabellaAttuale.Parametri)
                        Dim espr As String = JsonConvert.SerializeObject(TabellaAttuale.Espressioni)
                        If DoppiaAnche Then
                            If Not DB.DuplicaTabella(NT.Sistema, nometabellarighe, nomeduprighe, Errore) Then
                                FM.VisualizzaErrore(NT.TR("SELECTTABLETODUP"))
                                Return
                            End If
                            ' Start position 1, count -1 and binary comparison replace every
                            ' case-sensitive occurrence of the old rows table name in the JSON
                            ' text, so the copy points at its own rows table.
                            param = Replace(param, nometabellarighe, nomeduprighe, 1, -1, CompareMethod.Binary)
                            espr = Replace(espr, nometabellarighe, nomeduprighe, 1, -1, CompareMethod.Binary)
                            ' Writes the edited param and expressions into the new table's
                            ' so_tables row, with a new tid and the current user in ut.
                            Dim sqlx As String = "UPDATE so_tables SET "
                            sqlx += "tid=" & NT.NTID() & ","
                            sqlx += "param='" & NT.CONVAP(param) & "',"
                            sqlx += "expressions='" & NT.CONVAP(espr) & "',"
                            sqlx += "ut='" & NT.CONVAP(NT.Sistema.NomeUtente) & "' WHERE tablename='" & NT.CONVAP(NomeDup) & "'"
                            If Not NT.Sistema.EseguiSQL(sqlx, Errore, "223", False) Then
                                FM.VisualizzaErrore(Errore.MessaggioErrore)
                                Return
                            End If
                            DB.SalvainSyncBOX(NT.Sistema, "so_tables", "*" & NomeDup, 0)
                            AggiungiNodoTabella(nomeduprighe)
                        End If

                        ' Reloads in order: base tables, the fields editor, then the tables
                        ' editor. CreaTabellaAttuale indexes the first match in the tables
                        ' editor's data, so the row for NomeDup must be there before the redraw at
                        ' the end.
                        DB.CaricaTabelleBase(NT.Sistema, Errore)
                        If Not IsNothing(FM.PaginaOpzioni) Then
                            If Not FM.PaginaOpzioni.CEditorCampi1.CaricaCampi(Errore) Then FM.VisualizzaErrore(Errore.MessaggioErrore)
                        End If

                        If Not FM.PaginaOpzioni.CEditorTabelle1.CaricaTabelle(Errore) Then
                            FM.VisualizzaErrore(Errore.MessaggioErrore)
                            Return
                        End If
                        FM.SincronizzaSilenzioso()

                        ' The diagram switches to the copy, and the matching accordion item is
                        ' then selected by Tag.
                        CreaTabellaAttuale(NomeDup)
                        ' Exit For stops at the first item whose Tag matches, so only one item is
                        ' ever selected.
                        For Each e2 In AccordionControl2.Elements
                            If CStr(e2.Tag) = NomeDup Then
                                AccordionControl2.SelectElement(e2)
                                Exit For
                            End If
                        Next
                        FM.VisualizzaConferma(NT.TR("TABLEDUPLICATE"))
                    End If
                ' Both export items carry TabellaAttuale at element 1. PremoBottonePOP handles
                ' ESPORTATABELLA as the standard export and ESPORTATABELLAA as the advanced
                ' dialog. Every popup here follows the same order: reset, add items, AddItems with
                ' BottoniMenuPop, then ShowPopup at the cursor.
                Case 5
                    FM.ResettaPopMenu()
                    AddHandler FM.AggiungiVocePopMenu(NT.TR("STANDARD"), {"ESPORTATABELLA", TabellaAttuale}, My.Resources.Resources.table32, True).ItemClick, AddressOf PremoBottonePOP
                    AddHandler FM.AggiungiVocePopMenu(NT.TR("ADVANCED"), {"ESPORTATABELLAA", TabellaAttuale}, My.Resources.Resources.table_star32, True).ItemClick, AddressOf PremoBottonePOP
                    FM.PM.AddItems(FM.BottoniMenuPop.ToArray)
                    FM.PM.ShowPopup(MousePosition)
                ' Offers form types according to the table's TTYPE. Value 2 offers REGISTER only,
                ' 4 offers DOCUMENT only and 3 offers CALENDAR only; any other value, or a missing
                ' key, offers all three.
                Case 6
                    If IsNothing(TabellaAttuale) Then Return
                    FM.ResettaPopMenu()
                    Dim sJExpr As Newtonsoft.Json.Linq.JToken = Nothing
                    If TabellaAttuale.Parametri.TryGetValue("TTYPE", sJExpr) Then
                        ' CInt on a non-numeric TTYPE throws, and nothing in this handler catches
                        ' it.
                        Select Case CInt(TabellaAttuale.Parametri("TTYPE"))
                            Case 2
                                AddHandler FM.AggiungiVocePopMenu(NT.TR("REGISTER"), {"NUOVASEZIONE", CDati.TipoModulo.Anagrafica}, My.Resources.Resources.file_32, True).ItemClick, AddressOf PremoBottonePOP
                            Case 4
                                AddHandler FM.AggiungiVocePopMenu(NT.TR("DOCUMENT"), {"NUOVASEZIONE", CDati.TipoModulo.Documento}, My.Resources.Resources.invoice_32, True).ItemClick, AddressOf PremoBottonePOP
                            Case 3
                                AddHandler FM.AggiungiVocePopMenu(NT.TR("CALENDAR"), {"NUOVASEZIONE", CDati.TipoModulo.Agenda}, My.Resources.Resources.calendar_32, True).ItemClick, AddressOf PremoBottonePOP
                            Case Else
                                AddHandler FM.AggiungiVocePopMenu(NT.TR("REGISTER"), {"NUOVASEZIONE", CDati.TipoModulo.Anagrafica}, My.Resources.Resources.file_32, True).ItemClick, AddressOf PremoBottonePOP
                                AddHandler FM.AggiungiVocePopMenu(NT.TR("DOCUMENT"), {"NUOVASEZIONE", CDati.TipoModulo.Documento}, My.Resources.Resources.invoice_32, True).ItemClick, AddressOf PremoBottonePOP
                                AddHandler FM.AggiungiVocePopMenu(NT.TR("CALENDAR"), {"NUOVASEZIONE", CDati.TipoModulo.Agenda}, My.Resources.Resources.calendar_32, True).ItemClick, AddressOf PremoBottonePOP
                        End Select
                    Else
                        AddHandler FM.AggiungiVocePopMenu(NT.TR("REGISTER"), {"NUOVASEZIONE", CDati.TipoModulo.Anagrafica}, My.Resources.Resources.file_32, True).ItemClick, AddressOf PremoBottonePOP
                        AddHandler FM.AggiungiVocePopMenu(NT.TR("DOCUMENT"), {"NUOVASEZIONE", CDati.TipoModulo.Documento}, My.Resources.Resources.invoice_32, True).ItemClick, AddressOf PremoBottonePOP
                        AddHandler FM.AggiungiVocePopMenu(NT.TR("CALENDAR"), {"NUOVASEZIONE", CDati.TipoModulo.Agenda}, My.Resources.Resources.calendar_32, True).ItemClick, AddressOf PremoBottonePOP

                    End If
                    ' MAP and TABLE are offered whatever the TTYPE is.
                    AddHandler FM.AggiungiVocePopMenu(NT.TR("MAP"), {"NUOVASEZIONE", CDati.TipoModulo.Mappa}, My.Resources.Resources.map32, True).ItemClick, AddressOf PremoBottonePOP
                    AddHandler FM.AggiungiVocePopMenu(NT.TR("TABLE"), {"NUOVASEZIONE", CDati.TipoModulo.Tabella}, My.Resources.Resources.edit_table_32, True).ItemClick, AddressOf PremoBottonePOP
                    FM.PM.AddItems(FM.BottoniMenuPop.ToArray)
                    FM.PM.ShowPopup(MousePosition)
                ' Creates an empty table from a typed name, lowercased and cut to 80 characters;
                ' an empty answer cancels. The steps run in order: create, sync entry, reload the
                ' tables editor, save the rewind package, reload base tables, add and select the
                ' accordion item, draw it, then sync.
                Case 7
                    Dim NomeDup As String = NT.CINPUT(NT.TR("INSERTNAMETABLETOCREATE"), "", False)
                    If NomeDup = "" Then Return
                    ' Mid from position 1 with length 80 keeps at most the first 80 characters.
                    NomeDup = Mid(LCase(NomeDup), 1, 80)
                    If Not DB.CreaTabella(NomeDup, NT.Sistema, Errore, False) Then
                        FM.VisualizzaErrore(Errore.MessaggioErrore)
                        Return
                    Else
                        DB.SalvainSyncBOX(NT.Sistema, "so_tables", NomeDup, 0)
                        If Not FM.PaginaOpzioni.CEditorTabelle1.CaricaTabelle(Errore) Then
                            FM.VisualizzaErrore(Errore.MessaggioErrore)
                            Return
                        End If
                        ' The rewind package maps clean_tables to a list holding the new name. It
                        ' is saved with a label made of the translated text and the name in
                        ' brackets.
                        Dim pacchettorewind As New Dictionary(Of String, Object)
                        pacchettorewind.Add("clean_tables", New List(Of Object))
                        pacchettorewind("clean_tables").add(NomeDup)
                        NT.SalvaPacchettoRewind(NT.Sistema, pacchettorewind, NT.TR("CREATETABLE2") & " (" & NomeDup & ")", Errore)
                        DB.CaricaTabelleBase(NT.Sistema, Errore)
                        AggiungiNodoTabella(NomeDup)
                        For Each e2 In AccordionControl2.Elements
                            If CStr(e2.Tag) = NomeDup Then
                                AccordionControl2.SelectElement(e2)
                                Exit For
                            End If
                        Next
                        CreaTabellaAttuale(NomeDup)
                        FM.SincronizzaSilenzioso()
                    End If
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Fills b2 for one view type: a NEWSCHEME item, then one item for each scheme row in
    ''' so_schemesmo with this schemetype and table name and eli = 0. Each Tag is {command, CTa,
    ''' tipo, gguid, schemename, displayable}, which PremoBottonePOP reads at indexes 1 to 5.
    ''' </summary>
    Private Sub AggiungiMenuSchemiMobili(ByVal b2 As List(Of DevExpress.XtraBars.BarItem), ByVal tipo As CEDettaglioMobile.TipoVisualizzazione, Ta As CTa)
        Dim b3 As DevExpress.XtraBars.BarItem
        ' A new scheme has no gguid or name yet, so those slots hold empty strings and the last
        ' slot holds 0. False is passed as for every item here that goes into a submenu list;
        ' items shown directly in the popup pass True.
        b3 = FM.AggiungiVocePopMenu(NT.TR("NEWSCHEME"), {"NUOVASCHEDAMOBILE", Ta, tipo, "", "", 0}, My.Resources.Resources.add32, False)
        AddHandler b3.ItemClick, AddressOf PremoBottonePOP
        b2.Add(b3)
        ' tipo is concatenated as its numeric enum value, and the table name goes through
        ' NT.CONVAP inside quotes.
        Dim tabsch As DataTable = NT.Sistema.Tabella("SELECT gguid,schemename,displayable FROM so_schemesmo WHERE schemetype=" & tipo & " AND tablename='" & NT.CONVAP(Ta.NomeTabella) & "' and eli=0")
        For Each r As DataRow In tabsch.Rows
            ' The scheme's displayable value reaches the editor as its Permesso.
            b3 = FM.AggiungiVocePopMenu(r("schemename"), {"EDITASCHEDAMOBILE", Ta, tipo, r("gguid"), r("schemename"), r("displayable")}, My.Resources.Resources.cms_edit32, False)
            AddHandler b3.ItemClick, AddressOf PremoBottonePOP
            b2.Add(b3)
        Next
    End Sub

    ''' <summary>
    ''' Handles clicks on the diagram: it restores the previously highlighted shape and connector,
    ''' hit-tests the click point and, when a shape or a tagged connector was hit, highlights it
    ''' with a black 4-pixel border and shows a popup menu built for it.
    ''' </summary>
    Private Sub DiagramControl1_MouseClick(sender As Object, e As MouseEventArgs) Handles DiagramControl1.MouseClick

        ' CalcHitItem returns Nothing for empty space; in that case only the restore below runs.
        Dim o As Object = DiagramControl1.CalcHitItem(New Point(e.X, e.Y))

        ' The reference stays set after restoring, so a later click restores the same shape again,
        ' which has no visible effect.
        If Not IsNothing(QuadroAttuale) Then
            QuadroAttuale.Appearance.BorderColor = ColoreBordoQuadro
            QuadroAttuale.Appearance.BorderSize = SpessoreBordoQuadro
        End If
        If Not IsNothing(ConnettoreAttuale) Then
            ' Connectors tagged with a DataRow go back to the captured default and all others to
            ' Gray, the colour CreaTabella gave connectors tagged with a name array.
            ConnettoreAttuale.Appearance.BorderColor = If(TypeOf ConnettoreAttuale.Tag Is DataRow, ColoreBordoConnettore, Color.Gray)
            ConnettoreAttuale.Appearance.BorderSize = SpessoreBordoConnettore
        End If
        If Not IsNothing(o) Then
            ' The shape's Tag is the CTa set in CreaTabella, and each item below carries it at
            ' index 1 for PremoBottonePOP.
            If TypeOf (o) Is DevExpress.XtraDiagram.DiagramShape Then
                QuadroAttuale = o
                QuadroAttuale.Appearance.BorderColor = Color.Black
                QuadroAttuale.Appearance.BorderSize = 4

                FM.ResettaPopMenu()

                Dim b1 As DevExpress.XtraBars.BarItem
                Dim b2 As List(Of DevExpress.XtraBars.BarItem)

                b2 = New List(Of DevExpress.XtraBars.BarItem)

                ' Three submenus follow, each with a "new" and a "select" item: additional tables,
                ' sub-tables and fields.
                b1 = FM.AggiungiVocePopMenu(NT.TR("NEWF"), {"NUOVATABAGG", QuadroAttuale.Tag}, My.Resources.Resources.add32, False)
                AddHandler b1.ItemClick, AddressOf PremoBottonePOP
                b2.Add(b1)
                b1 = FM.AggiungiVocePopMenu(NT.TR("SELECTTABLE"), {"SCEGLITABAGG", QuadroAttuale.Tag}, My.Resources.Resources.edit32, False)
                AddHandler b1.ItemClick, AddressOf PremoBottonePOP
                b2.Add(b1)
                FM.AggiungiMenuPopMenu(NT.TR("ADDICTIONALTABLE"), My.Resources.Resources.table32, b2, True)

                b2 = New List(Of DevExpress.XtraBars.BarItem)
                b1 = FM.AggiungiVocePopMenu(NT.TR("NEWF"), {"NUOVASUBTAB", QuadroAttuale.Tag}, My.Resources.Resources.add32, False)
                AddHandler b1.ItemClick, AddressOf PremoBottonePOP
                b2.Add(b1)
                b1 = FM.AggiungiVocePopMenu(NT.TR("SELECTTABLE"), {"SCEGLISUBTAB", QuadroAttuale.Tag}, My.Resources.Resources.edit32, False)
                AddHandler b1.ItemClick, AddressOf PremoBottonePOP
                b2.Add(b1)
                FM.AggiungiMenuPopMenu(NT.TR("SUBTABLE"), My.Resources.Resources.relational32, b2, True)

                b2 = New List(Of DevExpress.XtraBars.BarItem)
                b1 = FM.AggiungiVocePopMenu(NT.TR("NEW"), {"NUOVOCAMPO", QuadroAttuale.Tag}, My.Resources.Resources.add32, False)
                AddHandler b1.ItemClick, AddressOf PremoBottonePOP
                b2.Add(b1)
                b1 = FM.AggiungiVocePopMenu(NT.TR("FIELDTABLE"), {"SCELTACAMPO", QuadroAttuale.Tag}, My.Resources.Resources.field_edit32, False)
                AddHandler b1.ItemClick, AddressOf PremoBottonePOP
                b2.Add(b1)
                FM.AggiungiMenuPopMenu(NT.TR("FIELDS"), My.Resources.Resources.field32, b2, True)

                ' Mobile card menu: a DEFAULT item opens the Base view with no scheme, followed by
                ' one submenu each for Windows, Web, Telefono and Tablet, filled by
                ' AggiungiMenuSchemiMobili.
                Dim b22 As List(Of DevExpress.XtraBars.BarItem)
                Dim b23 As DevExpress.XtraBars.BarItem
                b22 = New List(Of DevExpress.XtraBars.BarItem)

                Dim b3 As DevExpress.XtraBars.BarItem
                ' The default item passes an empty gguid and name, with 0 as the permission read
                ' at index 5.
                b3 = FM.AggiungiVocePopMenu(NT.TR("DEFAULT"), {"EDITASCHEDAMOBILE", QuadroAttuale.Tag, CEDettaglioMobile.TipoVisualizzazione.Base, "", "", 0}, My.Resources.Resources.cms_edit32, False)
                AddHandler b3.ItemClick, AddressOf PremoBottonePOP
                b22.Add(b3)

                Dim bb As New List(Of DevExpress.XtraBars.BarItem)

                ' QuadroAttuale.Tag is an Object and is narrowed to CTa implicitly in this call.
                AggiungiMenuSchemiMobili(bb, CEDettaglioMobile.TipoVisualizzazione.Windows, QuadroAttuale.Tag)

                b23 = FM.AggiungiMenuPopMenu(NT.TR("WINDOWS"), My.Resources.Resources.cms32, bb, False)
                b22.Add(b23)

                bb = New List(Of DevExpress.XtraBars.BarItem)

                AggiungiMenuSchemiMobili(bb, CEDettaglioMobile.TipoVisualizzazione.Web, QuadroAttuale.Tag)

                b23 = FM.AggiungiMenuPopMenu(NT.TR("WEB"), My.Resources.Resources.cms32, bb, False)
                b22.Add(b23)

                bb = New List(Of DevExpress.XtraBars.BarItem)

                AggiungiMenuSchemiMobili(bb, CEDettaglioMobile.TipoVisualizzazione.Telefono, QuadroAttuale.Tag)

                b23 = FM.AggiungiMenuPopMenu(NT.TR("TELEPHONE"), My.Resources.Resources.cms32, bb, False)
                b22.Add(b23)

                bb = New List(Of DevExpress.XtraBars.BarItem)

                AggiungiMenuSchemiMobili(bb, CEDettaglioMobile.TipoVisualizzazione.Tablet, QuadroAttuale.Tag)

                b23 = FM.AggiungiMenuPopMenu(NT.TR("TABLET"), My.Resources.Resources.cms32, bb, False)
                b22.Add(b23)
                FM.AggiungiMenuPopMenu(NT.TR("EDITCARDMOBILE"), My.Resources.Resources.cms_edit32, b22, True)

                ' The table parameters item sits directly in the popup rather than in a submenu.
                b1 = FM.AggiungiVocePopMenu(NT.TR("PARAMETER"), {"PARAMETRITAB", QuadroAttuale.Tag}, My.Resources.Resources.table_edit32, True)
                AddHandler b1.ItemClick, AddressOf PremoBottonePOP

                ' AddItems takes every item registered since ResettaPopMenu, including submenus,
                ' and ShowPopup opens the menu at the cursor.
                FM.PM.AddItems(FM.BottoniMenuPop.ToArray)
                FM.PM.ShowPopup(MousePosition)
            End If
            ' Connectors with a Nothing Tag, which are the red rows links, are not highlighted and
            ' are forgotten, so the next click does not touch them.
            If TypeOf (o) Is DevExpress.XtraDiagram.DiagramConnector Then
                ConnettoreAttuale = o

                ' Only connectors with a Tag are highlighted and get a menu.
                If Not IsNothing(ConnettoreAttuale.Tag) Then
                    ConnettoreAttuale.Appearance.BorderColor = Color.Black
                    ConnettoreAttuale.Appearance.BorderSize = 4
                    FM.ResettaPopMenu()
                    ' A DataRow Tag means a sub-table field, so the item opens that field's
                    ' parameters.
                    If TypeOf ConnettoreAttuale.Tag Is DataRow Then
                        Dim b1 As DevExpress.XtraBars.BarItem
                        b1 = FM.AggiungiVocePopMenu(NT.TR("PARAMETER"), {"PARAMETRICAMPO", ConnettoreAttuale.Tag}, My.Resources.Resources.field_edit32, True)
                        AddHandler b1.ItemClick, AddressOf PremoBottonePOP
                    Else
                        ' An array Tag means an additional table link. Removal sits behind a
                        ' REMOVE submenu with a single confirm item, so it takes two clicks.
                        Dim b23 As DevExpress.XtraBars.BarItem
                        Dim b2 = New List(Of DevExpress.XtraBars.BarItem)
                        b23 = FM.AggiungiVocePopMenu(NT.TR("ICONFIRM"), {"RIMUOVITABAGG", ConnettoreAttuale.Tag}, My.Resources.Resources.checkmark32, False)
                        AddHandler b23.ItemClick, AddressOf PremoBottonePOP
                        b2.Add(b23)
                        FM.AggiungiMenuPopMenu(NT.TR("REMOVE"), My.Resources.Resources.table_close32, b2, True)
                    End If

                    FM.PM.AddItems(FM.BottoniMenuPop.ToArray)
                    FM.PM.ShowPopup(MousePosition)
                Else
                    ' Clearing the reference keeps the restore step at the start of the next click
                    ' away from this connector.
                    ConnettoreAttuale = Nothing
                End If
            End If

        End If


    End Sub

    ''' <summary>
    ''' Selects the first accordion item whose Text equals the name and draws it from that item's
    ''' Tag. When nothing matches, nothing changes.
    ''' </summary>
    Public Sub SelezionaTabella(ByVal NomeTabella)
        For Each e2 In AccordionControl2.Elements
            If e2.Text = NomeTabella Then
                AccordionControl2.SelectElement(e2)
                Dim nometab As String = e2.Tag
                CreaTabellaAttuale(nometab)
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' Adds a sub-table link from tabella to nometabellafiglio. The parent gets a SottoTabella
    ''' field, and the child gets a text field of the same name unless it already has a string
    ''' column with that name. The function returns False on cancel, on a failed save, or on an
    ''' exception, which is caught and recorded as a message with no code; it returns True after the
    ''' parent field is saved.
    ''' </summary>
    Private Function CreaSottoTabella(ByVal tabella As CTa, ByVal nometabellafiglio As String, ByRef errore As CPocketSell.CErrore)
        ' The error is reset first, so a False return with an empty message means the user
        ' cancelled.
        errore.Reset()
        Try
            Dim etichettasottocampo As String = ""

            Dim Ok = True
            Dim nomesottocampo As String = ""
            ' Asks for a label until the field name derived from it is not already in the parent
            ' table; an empty label stops with False.
            While Ok
                Ok = False
                etichettasottocampo = NT.CINPUT(NT.TR("INSERTLABELFIELD"), "", False)
                If etichettasottocampo = "" Then Return False
                ' The field name is the label with forbidden characters replaced, lowercased and
                ' cut to 80 characters.
                nomesottocampo = NT.RimpiazzaCaratteriVietati(etichettasottocampo)

                nomesottocampo = Mid(LCase(nomesottocampo), 1, 80)

                If DB.EsisteCampo(tabella.NomeTabella, nomesottocampo, NT.Sistema) Then
                    FM.VisualizzaErrore(NT.TR("FIELDALREADYEXIST"))
                    Ok = True
                End If
            End While
            ' Stops when replacing the forbidden characters left nothing.
            If nomesottocampo = "" Then Return False
            Dim nomecampofiglio As String = nomesottocampo
            Ok = True
            Dim rigjustag As Boolean = True
            Dim cont As Integer = 0
            ' Finds the child field that the link maps to. A free name means a new field; an
            ' existing string column with that name is reused as it is; a name held by a
            ' non-string column gets a suffix. The suffix is appended to the current name, so
            ' "note" becomes "note_1" and then "note_1_2".
            While Ok
                Ok = False
                If DB.EsisteCampo(nometabellafiglio, nomecampofiglio, NT.Sistema) Then
                    ' Only the DataType of the column in this query's result is checked; its rows
                    ' are not read.
                    If NT.Sistema.Tabella("SELECT " & nomecampofiglio & " FROM " & nometabellafiglio & " WHERE gguid='X'").Columns(nomecampofiglio).DataType.ToString = "System.String" Then
                        rigjustag = False
                    Else
                        cont += 1
                        nomecampofiglio += "_" & cont.ToString
                        Ok = True
                    End If
                End If
            End While
            Dim campotab As New CDati.CCampo
            Dim jsonrighetagliate As Dictionary(Of String, String)

            Dim jsonrighetagliate2 As Dictionary(Of String, Object)

            ' True means no usable string column exists, so a text field is created in the child
            ' table.
            If rigjustag Then
                Dim taf = ImpostaTabella(nometabellafiglio)
                campotab.NomeCampo = nomecampofiglio
                campotab.NomeTabella = taf.NomeTabella

                campotab.TipoCampo = CDati.TipoCampo.Testo
                campotab.EtichettaCampo = etichettasottocampo
                campotab.EtichettaCampo2 = etichettasottocampo
                campotab.Larghezza = CDati.CCampo.TipLarghezza.Mezzo
                ' The new child field copies editable and displayable from the child table's
                ' settings row.
                campotab.Editabile = taf.Riga("editable")
                campotab.Visualizzabile = taf.Riga("displayable")

                ' Same style keys and colours as the parent field saved below.
                campotab.Stile.Add("TF", 0)
                campotab.Stile.Add("CDT", NT.ColoreTestoCampo.ToArgb)
                campotab.Stile.Add("CDS", NT.ColoreSfondoCampo.ToArgb)
                campotab.Stile.Add("CCT", NT.ColoreTestoColonna.ToArgb)
                campotab.Stile.Add("CCS", NT.ColoreSfondoColonna.ToArgb)
                campotab.Stile.Add("CTE", NT.ColoreEtichettaCampo.ToArgb)
                If Not DB.SalvaCampo(campotab, NT.Sistema, errore, False, False, False) Then
                    Return False
                Else
                    DB.SalvainSyncBOX(NT.Sistema, "so_fields", "*" & campotab.NomeTabella & "|" & campotab.NomeCampo, 0)
                End If
            End If
            ' The parent side: a SottoTabella field on the parent table with the label the user
            ' entered.
            campotab = New CDati.CCampo
            campotab.NomeCampo = nomesottocampo
            campotab.NomeTabella = tabella.NomeTabella
            campotab.TipoCampo = CDati.TipoCampo.SottoTabella
            campotab.EtichettaCampo = etichettasottocampo
            campotab.EtichettaCampo2 = etichettasottocampo
            campotab.Larghezza = CDati.CCampo.TipLarghezza.Mezzo
            campotab.Editabile = tabella.Riga("editable")
            campotab.Visualizzabile = tabella.Riga("displayable")

            campotab.Stile.Add("TF", 0)
            campotab.Stile.Add("CDT", NT.ColoreTestoCampo.ToArgb)
            campotab.Stile.Add("CDS", NT.ColoreSfondoCampo.ToArgb)
            campotab.Stile.Add("CCT", NT.ColoreTestoColonna.ToArgb)
            campotab.Stile.Add("CCS", NT.ColoreSfondoColonna.ToArgb)
            campotab.Stile.Add("CTE", NT.ColoreEtichettaCampo.ToArgb)

            ' ntab is the key CreaTabella reads to draw the link. ABBI holds one mapping, FROM the
            ' child field TO the parent field, each in brackets, for example FROM [note] TO
            ' [note].
            campotab.Parametri.Add("ntab", nometabellafiglio)
            ' Parametri("ABBI") is added as a typed List, and the late-bound .add on the next
            ' lines appends to it.
            campotab.Parametri.Add("ABBI", New List(Of Dictionary(Of String, String)))
            jsonrighetagliate = New Dictionary(Of String, String)
            jsonrighetagliate.Add("FROM", "[" & nomecampofiglio & "]")
            jsonrighetagliate.Add("TO", "[" & nomesottocampo & "]")
            campotab.Parametri("ABBI").add(jsonrighetagliate)
            campotab.Parametri.Add("cond", "")
            campotab.Parametri.Add("txt", 1)

            ' subtab starts with one entry whose ABBI, ntab and cond are empty.
            jsonrighetagliate2 = New Dictionary(Of String, Object)
            jsonrighetagliate2.Add("ABBI", New List(Of Dictionary(Of String, String)))
            jsonrighetagliate2.Add("ntab", "")
            jsonrighetagliate2.Add("cond", "")

            Dim listasottoTA2 As New List(Of Object)
            listasottoTA2.Add(jsonrighetagliate2)
            campotab.Parametri.Add("subtab", listasottoTA2)

            ' Both saves are followed by a sync entry keyed "*table|field".
            If Not DB.SalvaCampo(campotab, NT.Sistema, errore, False, False, False) Then
                Return False
            Else
                DB.SalvainSyncBOX(NT.Sistema, "so_fields", "*" & campotab.NomeTabella & "|" & campotab.NomeCampo, 0)
            End If

        Catch ex As Exception
            ' Only the message is recorded; no error code is set on this path.
            errore.MessaggioErrore = ex.Message
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Creates a form row in so_forms for Nometabella. ListaCampi entries are arrays of {field name
    ''' to fill, field type, default name, label, param key}. The function first maps existing
    ''' fields by type, then asks once whether to create the missing ones, creates them, and finally
    ''' builds the form's param from the entries. It returns False on a No answer, a failed save, a
    ''' failed list creation, a failed insert or an exception; an exception is recorded as E123T.
    ''' </summary>
    Private Function CreaSezione(NomeSezione As String, Nometabella As String, Tipo As CDati.TipoModulo, ListaCampi As List(Of Object()), ByRef errore As CPocketSell.CErrore) As Boolean
        errore.Reset()
        Try

            Dim campimodificati As Boolean = False
            Dim OkExit As Boolean = False

            Dim param As New Dictionary(Of String, Object)

            ' Each entry takes the first field of its type in the table that no entry holds yet.
            ' Example: entries DDES and DOB both want text fields and the table has text fields a
            ' and b, so DDES gets a and DOB gets b; with only a, DOB stays empty.
            If ListaCampi.Count > 0 Then
                For Each campo In ListaCampi
                    Dim r As DataTable = NT.Sistema.Tabella("SELECT fieldname from so_fields WHERE tablename='" & NT.CONVAP(Nometabella) & "' AND fieldtype=" & campo(1))
                    If r.Rows.Count > 0 Then
                        For Each i As DataRow In r.Rows
                            OkExit = False
                            For Each c1 In ListaCampi
                                ' The scan also compares against the current entry, which is still
                                ' empty, so it never blocks the field being considered.
                                If c1(0) = i("fieldname") Then
                                    OkExit = True
                                    Exit For
                                End If
                            Next
                            If Not OkExit Then
                                campo(0) = i("fieldname")
                                Exit For
                            End If
                        Next
                    End If
                Next
            End If


            ' The question is asked at most once: No returns False, and Yes exits the loop so
            ' every empty entry gets a new field.
            For Each campo In ListaCampi
                If campo(0) = "" Then
                    If NT.CBOX(NT.TR("FORMFIELD"), FMessaggio.TipoPulsanti.SINO, FMessaggio.TipoIcona.Domanda, "OK") = FMessaggio.TipoMessaggio.No Then
                        Return False
                    Else
                        Exit For
                    End If
                End If
            Next

            ' A new field is named after the default name plus a counter when needed, with no
            ' separator: state, then state1, then state2.
            For Each campo In ListaCampi
                If campo(0) = "" Then

                    Dim nomecampo As String = campo(2)

                    Dim ok = True
                    Dim cont As Integer = 0
                    ' The name is checked against so_fields for this table until no row matches.
                    While ok
                        ok = False
                        If NT.Sistema.Tabella("SELECT fieldname FROM so_fields WHERE tablename='" & NT.CONVAP(Nometabella) & "' AND fieldname='" & NT.CONVAP(nomecampo) & "'").Rows.Count > 0 Then
                            cont += 1
                            nomecampo = campo(2) & cont.ToString
                            ok = True
                        End If
                    End While
                    Dim nuovocampo As New CDati.CCampo
                    nuovocampo.NomeCampo = nomecampo
                    nuovocampo.NomeTabella = Nometabella
                    nuovocampo.EtichettaCampo = campo(3)
                    nuovocampo.TipoCampo = campo(1)
                    nuovocampo.VisualizzaColonna = True

                    ' A status-list field needs its own list. The list name is the translated
                    ' STATE text, followed by a counter while a so_lists row with that name
                    ' exists. An empty name from DB.CreaLista means failure.
                    If nuovocampo.TipoCampo = CDati.TipoCampo.ElencoStati Then
                        ok = True
                        cont = 0
                        Dim nl As String = NT.TR("STATE")
                        While ok
                            ok = False
                            If NT.Sistema.Tabella("SELECT listname FROM so_lists WHERE listname='" & NT.CONVAP(nl) & "'").Rows.Count > 0 Then
                                cont += 1
                                nl = NT.TR("STATE") & cont.ToString
                                ok = True
                            End If
                        End While
                        ' Whether CreaLista's result equals nl is not checked; the name it returns
                        ' is stored under glist.
                        Dim nomelista = DB.CreaLista(NT.Sistema, nl, errore)
                        If nomelista = "" Then
                            Return False
                        Else
                            nuovocampo.Parametri.Add("glist", nomelista)
                            If Not IsNothing(FM.PaginaOpzioni) Then
                                FM.PaginaOpzioni.CEditorElenchi1.PrimoCaricamento = True
                                FM.PaginaOpzioni.CEditorElenchi1.CaricaElenchi(errore)
                            End If
                        End If
                    End If

                    If Not DB.SalvaCampo(nuovocampo, NT.Sistema, errore, True, False, False) Then
                        Return False
                    Else
                        DB.SalvainSyncBOX(NT.Sistema, "so_fields", "*" & nuovocampo.NomeTabella & "|" & nuovocampo.NomeCampo, 0)
                    End If
                    ' Writing the final name back into the entry lets the param step use it.
                    campo(0) = nomecampo
                    campimodificati = True
                End If
            Next

            ' Each entry adds its param key mapped to "[field]". Dictionary.Add throws on a
            ' repeated key, and the handler reports that as E123T; an empty list leaves only the
            ' fixed keys added below.
            For Each campo In ListaCampi
                param.Add(campo(4), "[" & campo(0) & "]")
            Next

            ' TREE gets an empty list, and the other fixed keys get empty strings.
            Dim gruppi = New List(Of String)

            param.Add("TREE", gruppi)
            param.Add("TOTDATA", "")
            param.Add("FIELDT", "")
            param.Add("TEXTTOT", "")
            param.Add("FSQL", "")
            param.Add("FIELDP", "")
            param.Add("TEXTP", "")
            param.Add("FSQLP", "")
            param.Add("FIELDN", "")
            param.Add("TEXTN", "")
            param.Add("FSQLN", "")
            ' Only Agenda forms get DGROUP, set to [uta].
            If Tipo = CDati.TipoModulo.Agenda Then
                param.Add("DGROUP", "[uta]")
            End If
            ' Both the column list and the value list are built by appending "item," and cutting
            ' the last comma before ")". They must keep the same order and count, 25 each, to line
            ' up.
            Dim srig As String
            srig = "INSERT INTO so_forms("
            srig += "gguid,"
            srig += "tid,"
            srig += "eli,"
            srig += "arc,"
            srig += "ut,"
            srig += "uta,"
            srig += "exp,"
            srig += "gguidp,"
            srig += "ind,"
            srig += "tap,"
            srig += "dsp,"
            srig += "dsc,"
            srig += "dsq1,"
            srig += "dsq2,"
            srig += "utc,"
            srig += "tidc,"
            srig += "displayable,"
            srig += "clienttype,"
            srig += "tablename,"
            srig += "param,"
            srig += "formlabel,"
            srig += "formtype,"
            srig += "formgroup,"
            srig += "formicon,"
            srig += "barbutton,"
            ' Mid from 1 with length Len - 1 drops the trailing comma.
            srig = Mid(srig, 1, Len(srig) - 1) & ")"
            ' Each form gets a new GUID; tid and tidc each get their own NT.NTID call.
            srig += " VALUES('" & Guid.NewGuid.ToString & "',"
            srig += NT.NTID & ","
            srig += "0,"
            srig += "0,"
            srig += "'" & NT.CONVAP(NT.Sistema.NomeUtente) & "',"
            srig += "'',"
            srig += "'',"
            srig += "'',"
            ' ind comes from DB.RecuperaIND for so_forms and is written unquoted.
            srig += DB.RecuperaIND("so_forms", NT.Sistema) & ","
            srig += "'',"
            srig += "'',"
            srig += "'',"
            srig += "'0',"
            srig += "0,"
            srig += "'" & NT.CONVAP(NT.Sistema.NomeUtente) & "',"
            srig += NT.NTID & ","
            ' displayable is copied from TabellaAttuale's row, not from Nometabella's row; the
            ' only caller passes TabellaAttuale's name.
            srig += "'" & NT.CONVAP(CStr(TabellaAttuale.Riga("displayable"))) & "',"
            srig += "31,"
            srig += "'" & NT.CONVAP(Nometabella) & "',"
            srig += "'" & NT.CONVAP(JsonConvert.SerializeObject(param)) & "',"
            srig += "'" & NT.CONVAP(NomeSezione) & "',"
            srig += Tipo & ","
            srig += "'',"
            srig += "0,"
            srig += "0,"
            ' Same trailing-comma cut for the value list.
            srig = Mid(srig, 1, Len(srig) - 1) & ")"

            ' "81" is passed through to EseguiSQL as it stands.
            If Not NT.Sistema.EseguiSQL(srig, errore, "81", False) Then
                Return False
            End If

            ' The fields editor is reloaded only when this call created fields, so a form built
            ' entirely from existing fields skips the reload.
            If campimodificati Then
                If Not IsNothing(FM.PaginaOpzioni) Then
                    FM.PaginaOpzioni.CEditorCampi1.CaricaCampi(errore)
                End If
            End If
            Return True
        Catch ex As Exception
            errore.CodiceErrore = "E123T"
            errore.MessaggioErrore = ex.Message
            Return False
        End Try
    End Function


    ''' <summary>
    ''' Runs the command named by element 0 of the clicked item's Tag array; element 1 is usually
    ''' the CTa of the clicked shape. Every exception in any command is caught at the bottom and its
    ''' message shown, and changes already saved before the failure stay.
    ''' </summary>
    Public Sub PremoBottonePOP(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs)
        Dim MRS As DataRow
        Try
            ' Tag is an Object array, so Tag(0) is compared as a string by Select Case.
            Select Case e.Item.Tag(0)
                ' Creates a form on TabellaAttuale. The name must differ, ignoring case, from
                ' every formlabel in so_forms with eli = 0; an empty name cancels. The form type
                ' comes from Tag(1), and each type contributes its own default fields.
                Case "NUOVASEZIONE"
                    Dim sezioneok As Boolean = True
                    Dim nuovonome As String = ""
                    ' The loop repeats after each clash and shows an error before asking again.
                    While sezioneok
                        sezioneok = False
                        nuovonome = NT.CINPUT(NT.TR("FORMNAME"), "", False)
                        If nuovonome = "" Then Exit Sub
                        For Each MRS In NT.Sistema.Tabella("SELECT formlabel FROM so_forms WHERE eli=0").Rows
                            If LCase(MRS("formlabel")) = LCase(nuovonome) Then
                                FM.VisualizzaErrore(NT.TR("FORMALREADYEX"))
                                sezioneok = True
                                Exit For
                            End If
                        Next
                    End While
                    ' Each entry follows the CreaSezione layout: {"", field type, default name,
                    ' label, param key}.
                    Dim campisezione = New List(Of Object())
                    Dim tipo As CDati.TipoModulo = CInt(e.Item.Tag(1))
                    Select Case tipo
                        Case CDati.TipoModulo.Documento
                            ' A Documento form needs a rows table named TabellaAttuale plus
                            ' NT.SuffissoRighe. If it is missing, the user is asked to create it,
                            ' and No cancels the whole command.
                            If Not NT.Sistema.ListaTabelle.Contains(TabellaAttuale.NomeTabella & NT.SuffissoRighe) Then
                                If NT.CBOX(NT.TR("OCCREATESUBTABLE") & " " & TabellaAttuale.NomeTabella & NT.SuffissoRighe & "." & NT.TR("PROCEDE"), FMessaggio.TipoPulsanti.SINO, FMessaggio.TipoIcona.Domanda, "OK") = FMessaggio.TipoMessaggio.No Then
                                    Return
                                End If


                                ' Table creation writes into MMain.Errore, while the failure
                                ' message is read from Errore.
                                If Not DB.CreaTabella(TabellaAttuale.NomeTabella & NT.SuffissoRighe, NT.Sistema, MMain.Errore, False) Then
                                    FM.VisualizzaErrore(Errore.MessaggioErrore)
                                    Return
                                Else
                                    DB.SalvainSyncBOX(NT.Sistema, "so_tables", "*" & TabellaAttuale.NomeTabella & NT.SuffissoRighe, 0)
                                    If Not FM.PaginaOpzioni.CEditorTabelle1.CaricaTabelle(Errore) Then
                                        FM.VisualizzaErrore(Errore.MessaggioErrore)
                                        Return
                                    End If
                                    ' The rewind label uses the form name, not the rows table
                                    ' name.
                                    Dim pacchettorewind As New Dictionary(Of String, Object)
                                    pacchettorewind.Add("clean_tables", New List(Of Object))
                                    pacchettorewind("clean_tables").add(TabellaAttuale.NomeTabella & NT.SuffissoRighe)
                                    NT.SalvaPacchettoRewind(NT.Sistema, pacchettorewind, NT.TR("CREATETABLE2") & " (" & nuovonome & ")", MMain.Errore)

                                    DB.CaricaTabelleBase(NT.Sistema, Errore)
                                    AggiungiNodoTabella(TabellaAttuale.NomeTabella & NT.SuffissoRighe)
                                    DB.CaricaTabelleBase(NT.Sistema, Errore)
                                End If
                            End If


                        Case CDati.TipoModulo.Agenda

                            ' Default name: the translated label lowercased with forbidden
                            ' characters replaced. The last element is the form param key that
                            ' CreaSezione maps to the field.
                            campisezione.Add({"", CDati.TipoCampo.ElencoStati, NT.RimpiazzaCaratteriVietati(LCase(NT.TR("STATE"))), NT.TR("STATE"), "LDATE"})
                            campisezione.Add({"", CDati.TipoCampo.Testo, NT.RimpiazzaCaratteriVietati(LCase(NT.TR("DESCRIPTION"))), NT.TR("DESCRIPTION"), "DDES"})
                            campisezione.Add({"", CDati.TipoCampo.Testo, NT.RimpiazzaCaratteriVietati(LCase(NT.TR("SUBJECT"))), NT.TR("SUBJECT"), "DOB"})

                            campisezione.Add({"", CDati.TipoCampo.Data, NT.RimpiazzaCaratteriVietati(LCase(NT.TR("DATASTART"))), NT.TR("DATASTART"), "DSTART"})
                            campisezione.Add({"", CDati.TipoCampo.Data, NT.RimpiazzaCaratteriVietati(LCase(NT.TR("DATASTOP"))), NT.TR("DATASTOP"), "DEND"})
                            campisezione.Add({"", CDati.TipoCampo.Check, NT.RimpiazzaCaratteriVietati(LCase(NT.TR("ALLDAY"))), NT.TR("ALLDAY"), "ADAY"})

                        Case CDati.TipoModulo.Mappa
                            campisezione.Add({"", CDati.TipoCampo.PosizioneGeografica, NT.RimpiazzaCaratteriVietati(LCase(NT.TR("ADDRESSMAIL"))), NT.TR("ADDRESSMAIL"), "CPGPS"})
                            campisezione.Add({"", CDati.TipoCampo.Testo, NT.RimpiazzaCaratteriVietati(LCase(NT.TR("LABEL"))), NT.TR("LABEL"), "CPTXT"})
                            campisezione.Add({"", CDati.TipoCampo.ElencoStati, NT.RimpiazzaCaratteriVietati(LCase(NT.TR("STATE"))), NT.TR("STATE"), "LMAP"})
                        ' These types have no default fields, so CreaSezione writes only its fixed
                        ' keys.
                        Case CDati.TipoModulo.Anagrafica
                        Case CDati.TipoModulo.Galleria
                        Case CDati.TipoModulo.Benvenuto
                        Case CDati.TipoModulo.Tabella
                    End Select

                    If Not CreaSezione(nuovonome, TabellaAttuale.NomeTabella, tipo, campisezione, Errore) Then
                        FM.VisualizzaErrore(Errore.MessaggioErrore)
                        Return
                    End If
                    If Not FM.PaginaOpzioni.CEditorModuli1.CaricaModuli(Errore) Then
                        FM.VisualizzaErrore(Errore.MessaggioErrore)
                        Return
                    End If
                    If Not FM.GeneraMenu(False, Errore) Then
                        FM.VisualizzaErrore(Errore.MessaggioErrore)
                        Return
                    End If
                    FM.SincronizzaSilenzioso()
                    FM.VisualizzaConferma(NT.TR("FORMCREATED"))
                ' A False result with an empty MMain.Errore message counts as a cancel and returns
                ' without a message.
                Case "DUPCARDMOBILE"
                    Dim tabellax As CTa = e.Item.Tag(1)
                    If Not FM.PaginaOpzioni.CEditorTabelle1.DuplicaSchedaMobile(tabellax.Riga, MMain.Errore) Then
                        If MMain.Errore.MessaggioErrore = "" Then
                            Return
                        Else
                            FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                            Return
                        End If
                    End If
                    DB.CaricaTabelleBase(NT.Sistema, MMain.Errore)
                    FM.VisualizzaConferma(NT.TR("MODELSAVED"))

                ' Opens the mobile scheme editor for a new scheme in a non-modal FContenitore. The
                ' view type comes from Tag(2) and the gguid from Tag(3), which is empty; the
                ' permission is fixed at 1, and RiallineaCampi runs after the window is shown.
                Case "NUOVASCHEDAMOBILE"
                    Dim tabella1 As CTa = e.Item.Tag(1)

                    Dim ced As New CEDettaglioMobile
                    Dim ced2 As New FContenitore
                    ced2.Text = NT.TR("MOBILESCHEMA") & " - " & tabella1.NomeTabella
                    ced.Visualizzazione = e.Item.Tag(2)
                    ced.GGUIDSchemaMobile = e.Item.Tag(3)
                    ced.NomeSchemaMobile = ""
                    ced.NomeTabella = tabella1.NomeTabella
                    ced.Permesso = 1
                    ced.PaginaTAB = Nothing
                    ced.TABPrecedente = Nothing
                    ced.Contenitore = ced2
                    ced2.Controls.Add(ced)
                    ced.Dock = DockStyle.Fill
                    ced2.Show()
                    ced.RiallineaCampi()
                ' Same as a new scheme, but the scheme name and permission come from Tag(4) and
                ' Tag(5); the DEFAULT item passes "", "" and 0.
                Case "EDITASCHEDAMOBILE"
                    Dim tabella1 As CTa = e.Item.Tag(1)

                    Dim ced As New CEDettaglioMobile
                    Dim ced2 As New FContenitore
                    ced2.Text = NT.TR("MOBILESCHEMA") & " - " & tabella1.NomeTabella
                    ced.Visualizzazione = e.Item.Tag(2)
                    ced.GGUIDSchemaMobile = e.Item.Tag(3)
                    ced.NomeSchemaMobile = e.Item.Tag(4)
                    ced.NomeTabella = tabella1.NomeTabella
                    ced.Permesso = e.Item.Tag(5)
                    ced.PaginaTAB = Nothing
                    ced.TABPrecedente = Nothing
                    ced.Contenitore = ced2
                    ced2.Controls.Add(ced)
                    ced.Dock = DockStyle.Fill
                    ced2.Show()
                    ced.RiallineaCampi()
                ' Tag(1) is the {parent, child} array from the connector. The first
                ' additionals_tables entry matching the child, ignoring case, is removed from the
                ' parent's parameters; the parameters are then written back and saved, and the
                ' diagram is redrawn.
                Case "RIMUOVITABAGG"
                    Dim tabelle As Object() = e.Item.Tag(1)
                    Dim tabella1 As CTa = ImpostaTabella(tabelle(0))
                    Dim sJExpr As Newtonsoft.Json.Linq.JToken = Nothing
                    If tabella1.Parametri.TryGetValue("additionals_tables", sJExpr) Then
                        For Each add_t As JValue In tabella1.Parametri("additionals_tables")
                            ' UCase on both sides makes the match ignore case.
                            If (UCase(add_t.ToString) = UCase(tabelle(1))) = True Then
                                ' Removing from the JArray during its own For Each is followed at
                                ' once by Exit For, so the enumeration does not continue over the
                                ' changed array.
                                CType(tabella1.Parametri("additionals_tables"), JArray).Remove(add_t)
                                Exit For
                            End If
                        Next
                    End If
                    ' Each command here that rewrites param sets NN to True before calling Salva.
                    tabella1.Riga("NN") = True
                    tabella1.Riga("param") = JsonConvert.SerializeObject(tabella1.Parametri)
                    FM.PaginaOpzioni.CEditorTabelle1.Salva(Errore)

                    ' The redraw clears the cache and reparses param from the settings row, so the
                    ' shape for the removed table disappears.
                    CreaTabellaAttuale(TabellaAttuale.NomeTabella)
                    FM.SincronizzaSilenzioso()
                ' Opens the field dialog on the sub-table field row carried by the connector, with
                ' its first button labelled DELETE. After a valid close the fields are reloaded,
                ' and the diagram is redrawn only when the field is still a sub-table field.
                Case "PARAMETRICAMPO"
                    Dim campo As DataRow = e.Item.Tag(1)
                    Dim fc As New FCampo
                    fc.Campo = DB.CreaCCampo(campo)
                    fc.Text = fc.Campo.NomeTabella & "." & fc.Campo.NomeCampo
                    fc.Riga = campo


                    fc.EditorCampi = FM.PaginaOpzioni.CEditorCampi1
                    fc.SimpleButton1.Text = NT.TR("DELETE")
                    fc.ShowDialog()
                    ' CampoCorretto False means nothing was accepted, so nothing is reloaded.
                    If Not fc.CampoCorretto Then Return

                    FM.PaginaOpzioni.CEditorCampi1.CaricaCampi(Errore)
                    If fc.Campo.TipoCampo = CDati.TipoCampo.SottoTabella Then
                        CreaTabellaAttuale(TabellaAttuale.NomeTabella)
                    End If

                ' Shows a checklist of every table not starting with so_ except ta itself, with
                ' current additional tables pre-checked. On confirm, additionals_tables is emptied
                ' and refilled from the checked rows in grid order, then saved and redrawn;
                ' closing with X changes nothing.
                Case "SCEGLITABAGG"
                    Dim ta As CTa = e.Item.Tag(1)
                    Dim fscelta As New FSceltaSuTabella
                    fscelta.Text = NT.TR("ACDITIONALTABLEFORTAB") & " " & ta.NomeTabella
                    fscelta.CTabella1.VisualizzaBottoni = True
                    fscelta.CTabella1.VisualizzaBottone(CTabella.TipoBottone.Aggiungi) = False
                    fscelta.CTabella1.VisualizzaBottone(CTabella.TipoBottone.Elimina) = False

                    fscelta.CTabella1.VisualizzaBottoniSettaggi = False
                    fscelta.SimpleButton1.Visible = True
                    fscelta.LinkGuida = "atable"
                    Dim TabellaScelta As DataTable = New DataTable
                    Dim Campo As DataColumn = New DataColumn
                    Campo.ColumnName = "tablename"
                    Campo.DataType = System.Type.GetType("System.String")
                    TabellaScelta.Columns.Add(Campo)

                    Campo = New DataColumn
                    Campo.ColumnName = "etichetta"
                    Campo.DataType = System.Type.GetType("System.String")
                    TabellaScelta.Columns.Add(Campo)

                    Campo = New DataColumn
                    Campo.ColumnName = "sel"
                    Campo.DataType = System.Type.GetType("System.Int32")
                    TabellaScelta.Columns.Add(Campo)

                    Campo = New DataColumn
                    Campo.ColumnName = "ind"
                    Campo.DataType = System.Type.GetType("System.Int32")
                    TabellaScelta.Columns.Add(Campo)

                    DB.CreaColonneBase(TabellaScelta)

                    fscelta.CTabella1.VistaGriglia.Columns.Clear()
                    Dim colonna1 As DevExpress.XtraGrid.Columns.GridColumn
                    colonna1 = DB.AggiungiColonnaGriglia(NT.Sistema, fscelta.CTabella1.VistaGriglia, fscelta.CTabella1, New CDati.CCampo(CDati.TipoCampo.Check, "sel", NT.TR("SEL."), 60, NT.ColoreTestoColonna, NT.ColoreSfondoColonna), True, Errore, False)
                    colonna1.OptionsColumn.FixedWidth = True
                    colonna1 = DB.AggiungiColonnaGriglia(NT.Sistema, fscelta.CTabella1.VistaGriglia, fscelta.CTabella1, New CDati.CCampo(CDati.TipoCampo.Testo, "tablename", NT.TR("TABLE"), 150, NT.ColoreTestoColonna, NT.ColoreDisattivatoCampo), False, Errore, False)

                    Dim tbase As DataTable = New DataTable
                    ' In LIKE, [_] matches a literal underscore, whereas a bare _ would match any
                    ' single character; ORDER BY ind keeps the stored table order.
                    tbase = NT.Sistema.Tabella("SELECT * FROM so_tables WHERE tablename NOT LIKE 'so[_]%' AND eli=0  ORDER BY ind")
                    Dim ind As Integer = 1
                    For Each tbase1 As DataRow In tbase.Rows
                        If tbase1("tablename") <> ta.NomeTabella Then

                            Dim riga = TabellaScelta.NewRow
                            riga("ind") = ind
                            ind += 1
                            riga("tablename") = tbase1("tablename")
                            riga("etichetta") = tbase1("tablelabel")
                            riga("NN") = False
                            riga("CC") = 0

                            riga("sel") = 0

                            Dim sJExpr As Newtonsoft.Json.Linq.JToken = Nothing
                            ' A table without the key simply has nothing pre-checked.
                            If ta.Parametri.TryGetValue("additionals_tables", sJExpr) Then
                                For Each add_t As JValue In ta.Parametri("additionals_tables")
                                    If tbase1("tablename") = add_t.ToString Then
                                        riga("sel") = 1
                                        Exit For
                                    End If

                                Next
                            End If
                            TabellaScelta.Rows.Add(riga)

                        End If
                    Next
                    fscelta.CTabella1.TabellaDati = TabellaScelta
                    fscelta.ShowDialog()
                    ' All changes below happen only when the dialog was not closed with X.
                    If fscelta.ChiusoConX Then Return

                    Dim sJExpr1 As Newtonsoft.Json.Linq.JToken = Nothing
                    If Not ta.Parametri.TryGetValue("additionals_tables", sJExpr1) Then
                        ta.Parametri.Add("additionals_tables", New Newtonsoft.Json.Linq.JArray)
                    End If

                    ' The array is cleared and rebuilt rather than edited, so unchecking a row
                    ' removes its table and the order follows the grid.
                    CType(ta.Parametri("additionals_tables"), JArray).Clear()
                    Dim datitab1 As DataTable
                    datitab1 = fscelta.CTabella1.Griglia.DataSource
                    For Each rig1 As DataRow In datitab1.Rows
                        If rig1.RowState <> DataRowState.Deleted Then
                            If rig1("sel") = 1 Then
                                CType(ta.Parametri("additionals_tables"), JArray).Add(CStr(rig1("tablename")))
                            End If
                        End If
                    Next
                    ta.Riga("NN") = True
                    ta.Riga("param") = JsonConvert.SerializeObject(ta.Parametri)
                    FM.PaginaOpzioni.CEditorTabelle1.Salva(Errore)

                    CreaTabellaAttuale(TabellaAttuale.NomeTabella)
                    FM.SincronizzaSilenzioso()
                ' Opens an empty field dialog bound to ta's table, with the row editor read-only.
                ' A valid result reloads the fields, and a new sub-table field also triggers a
                ' redraw so its link appears.
                Case "NUOVOCAMPO"
                    Dim ta As CTa = e.Item.Tag(1)
                    Dim fc As New FCampo
                    fc.NomeTabella = ta.NomeTabella
                    fc.row.Properties.ReadOnly = True
                    fc.Text = NT.TR("NEWFIELD")
                    fc.EditorCampi = FM.PaginaOpzioni.CEditorCampi1
                    fc.ShowDialog()
                    If Not fc.CampoCorretto Then Return
                    FM.PaginaOpzioni.CEditorCampi1.CaricaCampi(Errore)
                    If fc.Campo.TipoCampo = CDati.TipoCampo.SottoTabella Then
                        CreaTabellaAttuale(TabellaAttuale.NomeTabella)
                    End If

                ' Lists ta's fields in a single-select grid, then opens the field dialog on the
                ' chosen row. ImpostaTabella returns the cached CTa, so these field rows are the
                ' ones read at the last drawing.
                Case "SCELTACAMPO"
                    Dim ta As CTa = e.Item.Tag(1)
                    Dim fscelta As New FSceltaSuTabella
                    fscelta.Text = NT.TR("FIELDOF") & " " & ta.NomeTabella
                    fscelta.CTabella1.VisualizzaBottoni = False
                    fscelta.CTabella1.VisualizzaBottoniSettaggi = False
                    fscelta.CTabella1.SelezioneMultipla = False
                    fscelta.SelezioneSingola = True
                    fscelta.CTabella1.VistaGriglia.OptionsView.ShowAutoFilterRow = True
                    Dim TabellaScelta As DataTable = New DataTable
                    Dim Campo As DataColumn = New DataColumn
                    Campo.ColumnName = "fieldrow"
                    ' The column holds the DataRow object itself, so the selected row can go
                    ' straight to DB.CreaCCampo and FCampo.Riga.
                    Campo.DataType = System.Type.GetType("System.Object")
                    TabellaScelta.Columns.Add(Campo)

                    Campo = New DataColumn
                    Campo.ColumnName = "fieldlabel"
                    Campo.DataType = System.Type.GetType("System.String")
                    TabellaScelta.Columns.Add(Campo)

                    DB.CreaColonneBase(TabellaScelta)

                    fscelta.CTabella1.VistaGriglia.Columns.Clear()
                    Dim colonna1 As DevExpress.XtraGrid.Columns.GridColumn
                    colonna1 = DB.AggiungiColonnaGriglia(NT.Sistema, fscelta.CTabella1.VistaGriglia, fscelta.CTabella1, New CDati.CCampo(CDati.TipoCampo.Testo, "fieldlabel", NT.TR("FIELDS"), 150, NT.ColoreTestoColonna, NT.ColoreDisattivatoCampo), False, Errore, False)

                    Dim ta1 As CTa = ImpostaTabella(ta.NomeTabella)
                    Dim ind As Integer = 1
                    For Each c In ta1.Campi
                        ' Deleted and detached rows are skipped, because reading their values
                        ' would throw.
                        If c.RowState <> DataRowState.Deleted And c.RowState <> DataRowState.Detached Then
                            Dim riga = TabellaScelta.NewRow
                            riga("ind") = ind
                            ind += 1
                            riga("fieldrow") = c
                            riga("fieldlabel") = c("fieldlabel")
                            riga("NN") = False
                            riga("CC") = 0
                            TabellaScelta.Rows.Add(riga)
                        End If
                    Next
                    fscelta.CTabella1.TabellaDati = TabellaScelta
                    fscelta.ShowDialog()
                    If fscelta.ChiusoConX Then Return
                    Dim fc As New FCampo
                    ' RigaSelezionata is read after the dialog closes without X.
                    fc.Campo = DB.CreaCCampo(fscelta.RigaSelezionata("fieldrow"))
                    fc.Text = fc.Campo.NomeTabella & "." & fc.Campo.NomeCampo
                    fc.Riga = fscelta.RigaSelezionata("fieldrow")
                    fc.EditorCampi = FM.PaginaOpzioni.CEditorCampi1
                    fc.SimpleButton1.Text = NT.TR("DELETE")
                    fc.ShowDialog()
                    If Not fc.CampoCorretto Then Return
                    FM.PaginaOpzioni.CEditorCampi1.CaricaCampi(Errore)
                    If fc.Campo.TipoCampo = CDati.TipoCampo.SottoTabella Then
                        CreaTabellaAttuale(TabellaAttuale.NomeTabella)
                    End If

                ' Lists the other tables that do not start with so_ for a single choice, then
                ' links ta to the chosen table through CreaSottoTabella; afterwards the fields are
                ' reloaded and the diagram is redrawn.
                Case "SCEGLISUBTAB"
                    Dim ta As CTa = e.Item.Tag(1)
                    Dim fscelta As New FSceltaSuTabella
                    fscelta.Text = NT.TR("TABLEPRINC")
                    fscelta.CTabella1.VisualizzaBottoni = False
                    fscelta.CTabella1.VisualizzaBottoniSettaggi = False
                    fscelta.CTabella1.SelezioneMultipla = False
                    fscelta.SelezioneSingola = True
                    fscelta.CTabella1.VistaGriglia.OptionsView.ShowAutoFilterRow = True
                    Dim TabellaScelta As DataTable = New DataTable
                    Dim Campo As DataColumn = New DataColumn
                    Campo.ColumnName = "tablename"
                    Campo.DataType = System.Type.GetType("System.String")
                    TabellaScelta.Columns.Add(Campo)

                    Campo = New DataColumn
                    Campo.ColumnName = "etichetta"
                    Campo.DataType = System.Type.GetType("System.String")
                    TabellaScelta.Columns.Add(Campo)

                    DB.CreaColonneBase(TabellaScelta)

                    fscelta.CTabella1.VistaGriglia.Columns.Clear()
                    Dim colonna1 As DevExpress.XtraGrid.Columns.GridColumn
                    colonna1 = DB.AggiungiColonnaGriglia(NT.Sistema, fscelta.CTabella1.VistaGriglia, fscelta.CTabella1, New CDati.CCampo(CDati.TipoCampo.Testo, "tablename", NT.TR("TABLE"), 150, NT.ColoreTestoColonna, NT.ColoreDisattivatoCampo), False, Errore, False)

                    Dim tbase As DataTable = New DataTable
                    tbase = NT.Sistema.Tabella("SELECT * FROM so_tables WHERE tablename NOT LIKE 'so[_]%' AND eli=0  ORDER BY ind")
                    Dim ind As Integer = 1
                    For Each tbase1 As DataRow In tbase.Rows
                        If tbase1("tablename") <> ta.NomeTabella Then
                            Dim riga = TabellaScelta.NewRow
                            riga("ind") = ind
                            ind += 1
                            riga("tablename") = tbase1("tablename")
                            riga("etichetta") = tbase1("tablelabel")
                            riga("NN") = False
                            riga("CC") = 0
                            TabellaScelta.Rows.Add(riga)
                        End If
                    Next
                    fscelta.CTabella1.TabellaDati = TabellaScelta
                    fscelta.ShowDialog()
                    If fscelta.ChiusoConX Then Return
                    ' A cancel inside CreaSottoTabella also returns False, with an empty message
                    ' after its reset.
                    If CreaSottoTabella(ta, fscelta.RigaSelezionata("tablename"), Errore) = False Then
                        FM.VisualizzaErrore(Errore.MessaggioErrore)
                        Return
                    End If
                    FM.PaginaOpzioni.CEditorCampi1.CaricaCampi(Errore)
                    CreaTabellaAttuale(TabellaAttuale.NomeTabella)

                ' Creates a new table from a typed name and links it as a sub-table of ta. ta's
                ' param is saved unchanged, the tables are reloaded and an accordion item is
                ' added, all before CreaSottoTabella asks for the field label.
                Case "NUOVASUBTAB"
                    Dim ta As CTa = e.Item.Tag(1)
                    Dim NomeDup As String = NT.CINPUT(NT.TR("INSERTNAMETABLETOCREATE"), "", False)
                    If NomeDup = "" Then Return

                    If Not DB.CreaTabella(NomeDup, NT.Sistema, MMain.Errore, False) Then
                        FM.VisualizzaErrore(Errore.MessaggioErrore)
                        Return
                    Else


                        DB.SalvainSyncBOX(NT.Sistema, "so_tables", NomeDup, 0)
                        ta.Riga("NN") = True
                        ta.Riga("param") = JsonConvert.SerializeObject(ta.Parametri)
                        FM.PaginaOpzioni.CEditorTabelle1.Salva(Errore)
                        FM.PaginaOpzioni.CEditorTabelle1.CaricaTabelle(Errore)
                        DB.CaricaTabelleBase(NT.Sistema, Errore)
                        AggiungiNodoTabella(NomeDup)
                        ' If the link is cancelled or fails, the new table remains created and
                        ' listed.
                        If CreaSottoTabella(ta, NomeDup, Errore) = False Then
                            FM.VisualizzaErrore(Errore.MessaggioErrore)
                            Return
                        End If

                        FM.PaginaOpzioni.CEditorCampi1.CaricaCampi(Errore)
                        CreaTabellaAttuale(TabellaAttuale.NomeTabella)
                        FM.SincronizzaSilenzioso()
                    End If
                ' Creates a new table from a typed name and appends it to ta's additionals_tables,
                ' creating the array when the key is missing; the parameters are then saved, the
                ' tables reloaded, an item added and the diagram redrawn.
                Case "NUOVATABAGG"
                    Dim ta As CTa = e.Item.Tag(1)
                    Dim NomeDup As String = NT.CINPUT(NT.TR("INSERTNAMETABLETOCREATE"), "", False)
                    If NomeDup = "" Then Return
                    If Not DB.CreaTabella(NomeDup, NT.Sistema, MMain.Errore, False) Then
                        FM.VisualizzaErrore(Errore.MessaggioErrore)
                        Return
                    Else
                        DB.SalvainSyncBOX(NT.Sistema, "so_tables", NomeDup, 0)
                        Dim sJExpr As Newtonsoft.Json.Linq.JToken = Nothing
                        ' TryGetValue guards against Add throwing on an existing key.
                        If Not ta.Parametri.TryGetValue("additionals_tables", sJExpr) Then
                            ta.Parametri.Add("additionals_tables", New Newtonsoft.Json.Linq.JArray)
                        End If

                        CType(ta.Parametri("additionals_tables"), JArray).Add(NomeDup)
                        ta.Riga("NN") = True
                        ta.Riga("param") = JsonConvert.SerializeObject(ta.Parametri)
                        FM.PaginaOpzioni.CEditorTabelle1.Salva(Errore)
                        FM.PaginaOpzioni.CEditorTabelle1.CaricaTabelle(Errore)
                        DB.CaricaTabelleBase(NT.Sistema, Errore)
                        AggiungiNodoTabella(NomeDup)
                        CreaTabellaAttuale(TabellaAttuale.NomeTabella)
                        FM.SincronizzaSilenzioso()
                    End If

                ' Opens the table settings dialog on ta's row. For a table other than the root,
                ' the first button becomes a red DELETE and the second button is shown. A created
                ' table gets an accordion item, a deleted one has its item removed, and a changed
                ' param is reparsed into ta.Parametri; the tables are then saved and reloaded, and
                ' the root is redrawn.
                Case "PARAMETRITAB"
                    Dim ta As CTa = e.Item.Tag(1)
                    ' The param text is kept from before the dialog so that a change can be
                    ' detected afterwards.
                    Dim strjson As String = ta.Riga("param")
                    Dim fta2 As New FTabella
                    fta2.RigaTabella = ta.Riga
                    fta2.DaEditor = True
                    ' Only non-root tables offer deletion from here.
                    If ta.NomeTabella <> TabellaAttuale.NomeTabella Then
                        fta2.SimpleButton1.Appearance.BackColor = Color.IndianRed
                        fta2.SimpleButton1.Text = NT.TR("DELETE")
                        fta2.SimpleButton2.Visible = True
                    End If
                    fta2.ShowDialog()
                    ' The new table's name is read from RigaNuova.
                    If fta2.CreataTabella Then
                        AggiungiNodoTabella(fta2.RigaNuova("tablename"))
                    Else
                        If fta2.TabellaEliminata Then


                            For Each m In AccordionControl2.Elements
                                If CStr(m.Tag) = ta.NomeTabella Then
                                    AccordionControl2.Elements.Remove(m)
                                    Exit For
                                End If
                            Next
                        Else
                            ' The comparison is on the JSON text, so any edit to param, even in
                            ' formatting, triggers the reparse.
                            If ta.Riga("param") <> strjson Then
                                inizio = 0
                                ta.Parametri = JsonConvert.DeserializeObject(Of JObject)(ta.Riga("param").ToString)
                            End If
                        End If

                    End If
                    ' Salva and CaricaTabelle run in every outcome, before the redraw reads the
                    ' settings row again.
                    FM.PaginaOpzioni.CEditorTabelle1.Salva(Errore)
                    FM.PaginaOpzioni.CEditorTabelle1.CaricaTabelle(Errore)

                    CreaTabellaAttuale(TabellaAttuale.NomeTabella)
                    FM.SincronizzaSilenzioso()
                ' Exports ta into a package file. The user picks a path, then chooses whether to
                ' include sub-tables (on by default) and data. CSincro.EstraiTabella gathers the
                ' content, and NT.SalvaPacchetto writes it together with a data entry; cancelling
                ' either dialog leaves silently through Exit Select.
                Case "ESPORTATABELLA"

                    Dim ta As CTa = e.Item.Tag(1)

                    Dim saveFileDialog1 As New SaveFileDialog()
                    ' The filter text is the translated FILETYPE2 string with *n* replaced by
                    ' EstensionePacchetto.
                    saveFileDialog1.Filter = Replace(NT.TR("FILETYPE2"), "*n*", EstensionePacchetto)
                    saveFileDialog1.Title = NT.TR("NAMEFILEEXPORT")
                    saveFileDialog1.CheckPathExists = True
                    saveFileDialog1.FileName = NT.RimpiazzaCaratteriVietati(ta.NomeTabella)
                    Dim Rispo As DialogResult = saveFileDialog1.ShowDialog()
                    ' Or evaluates both sides; either an empty name or a result other than OK ends
                    ' the command.
                    If saveFileDialog1.FileName = "" Or Not Rispo = DialogResult.OK Then Exit Select
                    Dim pathfile As String = saveFileDialog1.FileName
                    Dim sottotabelle As Boolean = True
                    Dim scelta1 As New FSceltaSuVGriglia
                    scelta1.Text = NT.TR("EXPORT")
                    scelta1.AggiungiRiga(NT.TR("EXPORTSUBTAB2"), "SOTTOT", FSceltaSuVGriglia.TipoRiga.Check, Nothing)
                    scelta1.Valore("SOTTOT") = 1
                    scelta1.AggiungiRiga(NT.TR("EXPORTDATA"), "DATI", FSceltaSuVGriglia.TipoRiga.Check, Nothing)
                    scelta1.Height = 200
                    scelta1.ShowDialog()
                    If scelta1.ChiusoConX Then Exit Select
                    ' CBool turns the check values into the two flags passed to EstraiTabella.
                    sottotabelle = CBool(scelta1.Valore("SOTTOT"))
                    Dim dati As Boolean = CBool(scelta1.Valore("DATI"))
                    Dim sincro As New CSincro
                    Dim pacchetto1 As New Dictionary(Of String, Object)

                    ' Nothing means extraction failed, and Errore carries the message.
                    Dim PacchettoDati As Dictionary(Of String, Object) = sincro.EstraiTabella(NT.Sistema, ta.NomeTabella, sottotabelle, dati, Errore, True, True, True, True, True)
                    If IsNothing(PacchettoDati) Then
                        FM.VisualizzaErrore(Errore.MessaggioErrore)
                        Return
                    End If

                    ' Each extracted value is enumerated and its items are copied into a new
                    ' List(Of Object) under the same key in pacchetto1.
                    Dim tablist As List(Of String) = New List(Of String)(PacchettoDati.Keys)
                    For Each chiave As String In tablist
                        If Not pacchetto1.ContainsKey(chiave) Then pacchetto1.Add(chiave, New List(Of Object))
                        For Each datidt As Object In PacchettoDati(chiave)
                            pacchetto1(chiave).add(datidt)
                        Next
                    Next

                    Dim tabellefile As New Dictionary(Of String, List(Of Object()))

                    ' The list of file fields is filled only when data is exported; otherwise an
                    ' empty dictionary is passed.
                    If dati Then
                        tabellefile = DB.ElencoCampiFileXEsportazione(NT.Sistema, ta.NomeTabella)
                    End If

                    Dim stringadata As New Dictionary(Of String, Object)
                    stringadata.Add("SSEED", SuperSEME)
                    stringadata.Add("TEMPLATE", 0)
                    stringadata.Add("SEED", NT.Sistema.Seme)

                    ' Add throws if the extracted package already has a data key, and the outer
                    ' handler shows that exception.
                    pacchetto1.Add("data", stringadata)

                    ' On failure the message is shown and no confirmation follows.
                    If Not NT.SalvaPacchetto(pathfile, pacchetto1, Errore, tabellefile) Then
                        FM.VisualizzaErrore(Errore.MessaggioErrore)
                        Return
                    End If

                    FM.VisualizzaConferma(NT.TR("EXPORTSUCCESS"))


                ' Advanced export opens FEsportaTabella modally for ta's table and does nothing
                ' after it closes.
                Case "ESPORTATABELLAA"
                    Dim ta As CTa = e.Item.Tag(1)
                    Dim feta As New FEsportaTabella
                    feta.NomeTabella = ta.NomeTabella

                    feta.ShowDialog()
            End Select


        Catch ex As Exception
            ' Any exception from any command ends here as a message, and no state is rolled back.
            FM.VisualizzaErrore(ex.Message)
        End Try
    End Sub
End Class
