Imports System.Data.SqlClient
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.BandedGrid
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraRichEdit
Imports DevExpress.XtraRichEdit.Fields
Imports DevExpress.XtraRichEdit.Layout
Imports DevExpress.XtraSpreadsheet.Model
Imports DevExpress.XtraVerticalGrid.Events
Imports DevExpress.XtraVerticalGrid.Rows
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports TXTextControl

Friend Class FPulsantiWidget
    ''' <summary>
    ''' Set to True only by the OK handler in either mode; it stays False if the form is closed any
    ''' other way.
    ''' </summary>
    Public ParametriPulsantiCorretti As Boolean = False
    ''' <summary>
    ''' Holds the encoded menu string. The OK handler writes this field directly, bypassing the
    ''' setter, so saving does not reload rows into the grid.
    ''' </summary>
    Private _ParametriLink As String = ""
    Public Property ParametriLink As String
        Get
            Return _ParametriLink
        End Get
        Set(value As String)
            _ParametriLink = value
            If _ParametriLink <> "" Then
                Dim Sorgente = Trim(System.Net.WebUtility.HtmlDecode(Replace(Mid(_ParametriLink, 8), "&amp;quot;", "&quot;")))
                Dim JsonObject As JObject = Nothing
                Try
                    ' Parsa il JSON completo in un JObject
                    JsonObject = JObject.Parse(Sorgente)
                    If Not IsNothing(JsonObject) Then
                        Dim TabellaDati = CTabella1.TabellaDati
                        ' Each element of the "menu" array becomes one grid row. The numeric type
                        ' picks which JSON keys feed "text" and "parametri", mirroring the codes
                        ' the OK handler writes: 1 note, 3 web, 4 record, 5 script, 6 section. Any
                        ' other code leaves text and type empty.
                        For Each m As JObject In JsonObject("menu")
                            Dim riga = TabellaDati.NewRow()
                            riga("text") = ""
                            riga("type") = ""
                            ' CInt throws if "type" is missing or not numeric; control then jumps
                            ' to the Catch and no further elements are read.
                            If CInt(m("type")) = 3 Then
                                riga("text") = CStr(m("title"))
                                riga("type") = "Link Web"
                                riga("imposta") = NT.TR("IMPOST")
                                riga("parametri") = CStr(m("linkweb"))
                            End If
                            ' Notes carry no title, so text stays empty; the OK handler likewise
                            ' writes no text for them.
                            If CInt(m("type")) = 1 Then
                                riga("text") = ""
                                riga("type") = "Link Note"
                                riga("imposta") = NT.TR("IMPOST")
                                riga("parametri") = CStr(m("note"))
                            End If
                            If CInt(m("type")) = 4 Then
                                riga("text") = CStr(m("descrecord"))
                                riga("type") = "Link Record"
                                riga("imposta") = NT.TR("IMPOST")
                                ' Record links pack table name and record gguid into one cell
                                ' separated by "|", the form the OK handler splits again.
                                riga("parametri") = m("tablename").ToString & "|" & m("gguidrecord").ToString
                            End If
                            If CInt(m("type")) = 5 Then
                                riga("text") = CStr(m("description"))
                                riga("type") = "Link Script"
                                riga("imposta") = NT.TR("IMPOST")
                                riga("parametri") = CStr(m("gguidscript"))
                            End If
                            If CInt(m("type")) = 6 Then
                                riga("text") = CStr(m("description"))
                                riga("type") = "Link Section"
                                riga("imposta") = NT.TR("IMPOST")
                                riga("parametri") = CStr(m("section"))
                            End If
                            ' "displayable" is optional. When present,
                            ' DB.GeneraStringaCategorieUtenti converts it into the string form
                            ' held by the categoria column; on save, GeneraBitWiseCategorieUtenti
                            ' converts it back.
                            If m.TryGetValue("displayable", Nothing) Then
                                riga("categoria") = DB.GeneraStringaCategorieUtenti(NT.Sistema, m("displayable"))
                            Else
                                riga("categoria") = ""
                            End If
                            TabellaDati.Rows.Add(riga)
                        Next
                        CTabella1.TabellaDati = TabellaDati
                    End If
                Catch ex As Exception
                    ' Parse and conversion errors go only to the console; no message is shown to
                    ' the user.
                    Console.WriteLine("Errore parsing JSON: " & ex.Message)
                End Try
            End If
        End Set
    End Property
    Private _PerPulsanti As Boolean = True
    ''' <summary>
    ''' Each assignment appends a fresh set of columns to the view without removing existing ones,
    ''' and ParametriLink depends on the menu layout this creates.
    ''' </summary>
    Public Property PerPulsanti As Boolean
        Get
            Return _PerPulsanti
        End Get
        Set(value As Boolean)
            _PerPulsanti = value
            If value = True Then
                ImpostaPulsanti()
            Else
                ImpostaMenuLink()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Builds the five-column string table for link menus and the matching grid columns. Each step
    ''' continues only if the previous DB helper returned a column, so a failure leaves the grid
    ''' without a bound table and the form without its captions. The "type" values offered here are
    ''' the exact strings that the ParametriLink setter, PremoImpostaMenu and the OK handler compare
    ''' against.
    ''' </summary>
    Sub ImpostaMenuLink()
        Dim DataTable As New DataTable
        Dim colonna As DataColumn

        colonna = New DataColumn
        colonna.ColumnName = "text"
        colonna.DataType = System.Type.GetType("System.String")
        DataTable.Columns.Add(colonna)

        colonna = New DataColumn
        colonna.ColumnName = "type"
        colonna.DataType = System.Type.GetType("System.String")
        DataTable.Columns.Add(colonna)

        colonna = New DataColumn
        colonna.ColumnName = "imposta"
        colonna.DataType = System.Type.GetType("System.String")
        DataTable.Columns.Add(colonna)

        colonna = New DataColumn
        colonna.ColumnName = "parametri"
        colonna.DataType = System.Type.GetType("System.String")
        DataTable.Columns.Add(colonna)

        colonna = New DataColumn
        colonna.ColumnName = "categoria"
        colonna.DataType = System.Type.GetType("System.String")
        DataTable.Columns.Add(colonna)

        Dim GridColumn = DB.AggiungiColonnaGriglia(NT.Sistema, CTabella1.VistaGriglia, CTabella1, New CDati.CCampo(CDati.TipoCampo.Testo, "text", NT.TR("TEXT"), 100, NT.ColoreTestoColonna, NT.ColoreSfondoColonna), True, Errore, False)
        If Not IsNothing(GridColumn) Then
            GridColumn.OptionsColumn.FixedWidth = True
            GridColumn.Width = 150

            GridColumn = New GridColumn
            GridColumn.FieldName = "type"
            GridColumn.Caption = NT.TR("TYPE")
            ' Reading the column count before Add places each new column at the end of the visible
            ' order.
            GridColumn.VisibleIndex = CTabella1.VistaGriglia.Columns.Count
            GridColumn.OptionsColumn.FixedWidth = True
            GridColumn.Width = 100
            Dim TEDC1 As New RepositoryItemComboBox()
            ' DisableTextEditor makes the combo pick-only, so "type" can hold only one of the five
            ' listed strings or the empty default.
            TEDC1.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
            TEDC1.Items.Add("Link Note")
            TEDC1.Items.Add("Link Web")
            TEDC1.Items.Add("Link Record")
            TEDC1.Items.Add("Link Script")
            TEDC1.Items.Add("Link Section")
            GridColumn.ColumnEdit = TEDC1
            CTabella1.VistaGriglia.Columns.Add(GridColumn)

            GridColumn = New GridColumn
            GridColumn.FieldName = "imposta"
            GridColumn.Caption = NT.TR("IMPOST")
            GridColumn.VisibleIndex = CTabella1.VistaGriglia.Columns.Count
            GridColumn.OptionsColumn.FixedWidth = True
            GridColumn.Width = 100
            Dim TEDC2 As New RepositoryItemHyperLinkEdit
            TEDC2.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
            ' The hyperlink cell acts as a button: clicking it opens the editor for the focused
            ' row's link type.
            AddHandler TEDC2.Click, AddressOf PremoImpostaMenu
            GridColumn.ColumnEdit = TEDC2
            CTabella1.VistaGriglia.Columns.Add(GridColumn)

            GridColumn = New GridColumn
            GridColumn.FieldName = "parametri"
            GridColumn.Caption = NT.TR("PARAMETER")
            GridColumn.VisibleIndex = CTabella1.VistaGriglia.Columns.Count
            ' parametri has no custom editor, so its value can also be typed directly in the cell.
            CTabella1.VistaGriglia.Columns.Add(GridColumn)

            GridColumn = DB.AggiungiColonnaGriglia(NT.Sistema, CTabella1.VistaGriglia, CTabella1, New CDati.CCampo(CDati.TipoCampo.CategorieUtenti, "categoria", NT.TR("DISPLAYABLE"), 100, NT.ColoreTestoColonna, NT.ColoreSfondoColonna), True, Errore, False)
            If Not IsNothing(GridColumn) Then
                GridColumn.OptionsColumn.FixedWidth = True
                GridColumn.Width = 150

                ' The data table is bound only after every column exists; the ParametriLink setter
                ' later adds rows to the grid's table.
                CTabella1.TabellaDati = DataTable
                CTabella1.VisualizzaBottoniSettaggi = True
                CTabella1.VisualizzaBottoneTabella = False
                CTabella1.VistaGriglia.OptionsSelection.EnableAppearanceFocusedCell = False
                CTabella1.VistaGriglia.OptionsSelection.EnableAppearanceFocusedRow = False
                CTabella1.VistaGriglia.OptionsView.ColumnAutoWidth = True
                LookAndFeel.SkinName = SkinFinestra
                Me.BackColor = NT.ColoreSfondo
                TableLayoutPanel1.BackColor = NT.ColoreSfondo
                TableLayoutPanel2.BackColor = NT.ColoreSfondo
                CTabella1.Sfondo = NT.ColoreSfondo
                Me.Text = "Link Menu"
                SimpleButton4.Text = NT.TR("OK")
            End If
        End If
    End Sub


    ''' <summary>
    ''' Opens the input suited to the focused row's type and stores the result in "parametri". An
    ''' empty input or a cancelled picker leaves the existing value untouched.
    ''' </summary>
    Private Sub PremoImpostaMenu(sender As Object, e As EventArgs)
        ' Closing and posting the editor commits a type just chosen in the combo, so the Select
        ' below sees the new value rather than the old one.
        CTabella1.VistaGriglia.CloseEditor()
        CTabella1.VistaGriglia.PostEditor()
        Dim Riga = CTabella1.VistaGriglia.GetDataRow(CTabella1.VistaGriglia.FocusedRowHandle)
        If Not IsNothing(Riga) Then
            ' Rows with no type yet have nothing to configure.
            If Riga("type") = "" Then Exit Sub
            Select Case Riga("type")
                Case "Link Note"
                    Dim Note = NT.CINPUT("Note", "", False)
                    If Note <> "" Then
                        Riga("parametri") = Note
                    End If
                Case "Link Web"
                    Dim LinkWeb = NT.CINPUT("Link Web", "", False)
                    If LinkWeb <> "" Then
                        Riga("parametri") = LinkWeb
                    End If
                Case "Link Section"
                    Dim Section = NT.CINPUT(NT.TR("FORMNAME"), "", False)
                    If Section <> "" Then
                        Riga("parametri") = Section
                    End If
                Case "Link Record"
                    ' Two-row picker: a table list row and a read-only GGUID row. The GGUID row's
                    ' button raises BottoneTesto, which BottoneTestoRecord handles by filling it
                    ' from a record chosen in that table.
                    Dim FormGriglia = New FSceltaSuVGriglia
                    FormGriglia.Text = NT.TR("SELECTRECORD")
                    AddHandler FormGriglia.BottoneTesto, AddressOf BottoneTestoRecord
                    Dim rigaTabella = FormGriglia.AggiungiRiga(NT.TR("TABLE"), "TABELLA", FSceltaSuVGriglia.TipoRiga.ElencoTabelle, Nothing)
                    Dim rigaGGUID = FormGriglia.AggiungiRiga("GGUID", "GGUID", FSceltaSuVGriglia.TipoRiga.TestoBottone, rigaTabella)
                    rigaGGUID.Properties.ReadOnly = True
                    FormGriglia.Height = 200
                    FormGriglia.ShowDialog()
                    If FormGriglia.ChiusoConX = False Then
                        Dim Tabella As String = FormGriglia.Valore("TABELLA")
                        Dim GGUID As String = FormGriglia.Valore("GGUID")
                        ' Both parts are required; a table chosen without a record leaves
                        ' parametri as it was. The stored result is "table|gguid".
                        If Not (Tabella = "" Or GGUID = "") Then
                            Riga("parametri") = Tabella & "|" & GGUID
                        End If
                    End If
                Case "Link Script"
                    Dim FScelta = New FSceltaSuTabella()
                    ' Local two-column table: only scriptname gets a visible grid column, while
                    ' gguid stays in the row so it can be read after selection.
                    Dim TabellaScript As New DataTable
                    Dim ColonnaScript = New DataColumn
                    ColonnaScript.Caption = "gguid"
                    ColonnaScript.ColumnName = "gguid"
                    ColonnaScript.DataType = System.Type.GetType("System.String")
                    TabellaScript.Columns.Add(ColonnaScript)
                    ColonnaScript = New DataColumn
                    ColonnaScript.Caption = "scriptname"
                    ColonnaScript.ColumnName = "scriptname"
                    ColonnaScript.DataType = System.Type.GetType("System.String")
                    TabellaScript.Columns.Add(ColonnaScript)
                    Dim TE = DB.AggiungiColonnaGriglia(NT.Sistema, FScelta.CTabella1.VistaGriglia, FScelta.CTabella1, New CDati.CCampo(CDati.TipoCampo.Testo, "scriptname", NT.TR("SCRIPTNAME"), 100), False, Errore, False)
                    ' If the column cannot be created, the error is shown and no picker opens.
                    If IsNothing(TE) Then
                        FM.VisualizzaErrore(Errore.MessaggioErrore)
                        Exit Sub
                    End If
                    ' Only scripts matching this query's type and eli conditions are offered,
                    ' sorted by name.
                    Dim Tabella = NT.Sistema.Tabella("SELECT gguid,scriptname FROM so_scriptslua where scripttype = 29 and eli=0 order by scriptname")
                    For Each RigaScript As DataRow In Tabella.Rows
                        Dim rigaNuova As DataRow = TabellaScript.NewRow()
                        rigaNuova("gguid") = RigaScript("gguid")
                        rigaNuova("scriptname") = RigaScript("scriptname")
                        TabellaScript.Rows.Add(rigaNuova)
                    Next
                    FScelta.CTabella1.Griglia.DataSource = TabellaScript
                    FScelta.Text = NT.TR("SCRIPT")
                    FScelta.CTabella1.VisualizzaBottoni = False
                    FScelta.CTabella1.VisualizzaBottoniSettaggi = False
                    FScelta.CTabella1.VistaGriglia.OptionsView.ShowIndicator = False
                    FScelta.CTabella1.DisattivaSelezione = True
                    FScelta.CTabella1.VistaGriglia.OptionsView.ShowAutoFilterRow = True
                    FScelta.SelezioneSingola = True
                    FScelta.Width = 400
                    FScelta.Height = 400
                    FScelta.ShowDialog()
                    ' Only the script gguid is stored; the row's text is left for the user to
                    ' fill.
                    If Not FScelta.ChiusoConX AndAlso Not IsNothing(FScelta.RigaSelezionata) Then
                        Riga("parametri") = FScelta.RigaSelezionata("gguid")
                    End If
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Builds the button table. tvalore gets no grid column: it stores each button's actions as a
    ''' JSON array that is edited only through the imposta link. forecolor and backcolor are Int32
    ''' to hold the values from NT.COLORE. As in ImpostaMenuLink, each helper call must succeed
    ''' before the next column is added and the table is bound.
    ''' </summary>
    Sub ImpostaPulsanti()
        Dim DataTable As New DataTable
        Dim colonna As DataColumn

        colonna = New DataColumn
        colonna.ColumnName = "label"
        colonna.DataType = System.Type.GetType("System.String")
        DataTable.Columns.Add(colonna)

        colonna = New DataColumn
        colonna.ColumnName = "imposta"
        colonna.DataType = System.Type.GetType("System.String")
        DataTable.Columns.Add(colonna)

        colonna = New DataColumn
        colonna.ColumnName = "ticona"
        colonna.DataType = System.Type.GetType("System.String")
        DataTable.Columns.Add(colonna)

        colonna = New DataColumn
        colonna.ColumnName = "tvalore"
        colonna.DataType = System.Type.GetType("System.String")
        DataTable.Columns.Add(colonna)

        colonna = New DataColumn
        colonna.ColumnName = "larghezza"
        colonna.DataType = System.Type.GetType("System.String")
        DataTable.Columns.Add(colonna)

        colonna = New DataColumn
        colonna.ColumnName = "forecolor"
        colonna.DataType = System.Type.GetType("System.Int32")
        DataTable.Columns.Add(colonna)

        colonna = New DataColumn
        colonna.ColumnName = "backcolor"
        colonna.DataType = System.Type.GetType("System.Int32")
        DataTable.Columns.Add(colonna)

        CTabella1.VisualizzaBottoniSettaggi = True
        CTabella1.VisualizzaBottoneTabella = False
        CTabella1.VistaGriglia.OptionsSelection.EnableAppearanceFocusedCell = False
        CTabella1.VistaGriglia.OptionsSelection.EnableAppearanceFocusedRow = False
        CTabella1.VistaGriglia.OptionsView.ColumnAutoWidth = True
        LookAndFeel.SkinName = SkinFinestra

        Dim GridColumn = DB.AggiungiColonnaGriglia(NT.Sistema, CTabella1.VistaGriglia, CTabella1, New CDati.CCampo(CDati.TipoCampo.Testo, "label", NT.TR("LABEL"), 150, NT.ColoreTestoColonna, NT.ColoreSfondoColonna), True, Errore, False)
        If Not IsNothing(GridColumn) Then

            GridColumn = DB.AggiungiColonnaGriglia(NT.Sistema, CTabella1.VistaGriglia, CTabella1, New CDati.CCampo(CDati.TipoCampo.Colore, "forecolor", NT.TR("FORECOLORTEXTLABEL"), 100, NT.ColoreTestoColonna, NT.ColoreSfondoColonna), True, Errore, False)
            If Not IsNothing(GridColumn) Then
                GridColumn.OptionsColumn.FixedWidth = True

                GridColumn = DB.AggiungiColonnaGriglia(NT.Sistema, CTabella1.VistaGriglia, CTabella1, New CDati.CCampo(CDati.TipoCampo.Colore, "backcolor", NT.TR("BACKCOLORFIELD"), 100, NT.ColoreTestoColonna, NT.ColoreSfondoColonna), True, Errore, False)
                If Not IsNothing(GridColumn) Then
                    GridColumn.OptionsColumn.FixedWidth = True

                    GridColumn = DB.AggiungiColonnaGriglia(NT.Sistema, CTabella1.VistaGriglia, CTabella1, New CDati.CCampo(CDati.TipoCampo.ElencoTipiIconeMenu, "ticona", NT.TR("ICON"), 100, NT.ColoreTestoColonna, NT.ColoreSfondoColonna), True, Errore, False)
                    If Not IsNothing(GridColumn) Then
                        GridColumn.OptionsColumn.FixedWidth = True

                        GridColumn = New GridColumn
                        GridColumn.FieldName = "larghezza"
                        GridColumn.Caption = NT.TR("WIDTH")
                        GridColumn.VisibleIndex = CTabella1.VistaGriglia.Columns.Count
                        GridColumn.OptionsColumn.FixedWidth = True
                        GridColumn.Width = 100
                        Dim TEDC1 As New RepositoryItemComboBox()
                        TEDC1.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
                        ' Width choices are translated texts, so the stored larghezza values are
                        ' whatever NT.TR returns for these keys.
                        TEDC1.Items.Add(NT.TR("FULL"))
                        TEDC1.Items.Add(NT.TR("HALF"))
                        TEDC1.Items.Add(NT.TR("AQUARTER"))
                        GridColumn.ColumnEdit = TEDC1
                        CTabella1.VistaGriglia.Columns.Add(GridColumn)

                        GridColumn = New GridColumn
                        GridColumn.FieldName = "imposta"
                        GridColumn.Caption = ""
                        GridColumn.VisibleIndex = CTabella1.VistaGriglia.Columns.Count
                        GridColumn.OptionsColumn.FixedWidth = True
                        GridColumn.Width = 100
                        Dim TEDC2 As New RepositoryItemHyperLinkEdit
                        TEDC2.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
                        ' The caption is empty; the link text comes from the row default set in
                        ' CTabella1_RigaAggiunta.
                        AddHandler TEDC2.Click, AddressOf PremoImposta
                        GridColumn.ColumnEdit = TEDC2
                        CTabella1.VistaGriglia.Columns.Add(GridColumn)

                        CTabella1.TabellaDati = DataTable
                        Me.BackColor = NT.ColoreSfondo
                        TableLayoutPanel1.BackColor = NT.ColoreSfondo
                        TableLayoutPanel2.BackColor = NT.ColoreSfondo
                        CTabella1.Sfondo = NT.ColoreSfondo
                        Me.Text = NT.TR("BUTTONS")
                        SimpleButton4.Text = NT.TR("OK")

                    End If
                End If
            End If
        End If
    End Sub

    Public Sub New()

        ' Inizializza le variabili già esistenti nel designer
        InitializeComponent()

        Me.Icon = My.Resources.AppIcon

    End Sub

    ''' <summary>
    ''' Fills defaults for a newly added row according to the current mode. The column names written
    ''' must exist in the table built by ImpostaPulsanti or ImpostaMenuLink. Button defaults are
    ''' white text on green, full width, no icon, and an empty action list "[]", so PremoImposta can
    ''' deserialize it.
    ''' </summary>
    Private Sub CTabella1_RigaAggiunta(Tabella As CTabella, Riga As DataRow) Handles CTabella1.RigaAggiunta
        If _PerPulsanti = True Then
            Riga("label") = ""
            Riga("imposta") = NT.TR("IMPOST")
            Riga("ticona") = NT.TR("NOTHINGB")
            Riga("larghezza") = NT.TR("FULL")
            Riga("forecolor") = NT.COLORE(Color.White)
            Riga("backcolor") = NT.COLORE(Color.ForestGreen)
            Riga("tvalore") = "[]"
        Else
            Riga("text") = ""
            Riga("type") = ""
            Riga("imposta") = NT.TR("IMPOST")
            Riga("parametri") = ""

        End If
    End Sub

    ''' <summary>
    ''' Edits the actions of the focused button row. The JSON in tvalore is deserialized into a list
    ''' handed to FPulsante. If that dialog reports success, the list is rebuilt from its grid and
    ''' serialized back into tvalore.
    ''' </summary>
    Private Sub PremoImposta(sender As Object, e As EventArgs)


        CTabella1.VistaGriglia.CloseEditor()
        CTabella1.VistaGriglia.PostEditor()
        Dim Riga = CTabella1.VistaGriglia.GetDataRow(CTabella1.VistaGriglia.FocusedRowHandle)
        If Not IsNothing(Riga) Then
            Dim Azioni As List(Of Object) = JsonConvert.DeserializeObject(Of List(Of Object))(Riga("tvalore"))
            Dim FPulsante As New FPulsante
            FPulsante.nometabella = ""
            FPulsante.AzioniPulsante = Azioni
            FPulsante.ShowDialog()
            If FPulsante.ParametriPulsanteCorretti = True Then
                ' The same list instance given to FPulsante is cleared and refilled, so the saved
                ' entries come only from FPulsante's table rows.
                Azioni.Clear()
                For Each R As DataRow In FPulsante.CTabella1.TabellaDati.Rows
                    Dim Riga1 As New Dictionary(Of String, Object)
                    ' Maps the translated action name back to its numeric code; codes 6 and 7 are
                    ' never produced here. An action text matching no case yields an entry with
                    ' only "desc" and "param". For example, an azione equal to NT.TR("SCRIPT")
                    ' becomes {"type":2,"desc":...,"param":...}.
                    Select Case R("azione")
                        Case NT.TR("NOTHINGB")
                            Riga1.Add("type", 0)
                        Case NT.TR("LINK")
                            Riga1.Add("type", 1)
                        Case NT.TR("SCRIPT")
                            Riga1.Add("type", 2)
                        Case NT.TR("MATCH2")
                            Riga1.Add("type", 3)
                        Case NT.TR("EXPRESSION2")
                            Riga1.Add("type", 4)
                        Case NT.TR("NEWCARD")
                            Riga1.Add("type", 5)
                        Case NT.TR("OPENSECTION")
                            Riga1.Add("type", 8)
                    End Select
                    Riga1.Add("desc", R("valore"))
                    Riga1.Add("param", R("tvalore"))
                    Azioni.Add(Riga1)
                Next
                Riga("tvalore") = JsonConvert.SerializeObject(Azioni)
            End If
        End If
    End Sub


    ''' <summary>
    ''' In button mode, commits edits and closes with ParametriPulsantiCorretti set. In menu mode,
    ''' first encodes all live rows into _ParametriLink. Any exception is shown and the form stays
    ''' open.
    ''' </summary>
    Private Sub SimpleButton4_Click(sender As Object, e As EventArgs) Handles SimpleButton4.Click
        Try
            If PerPulsanti = True Then
                CTabella1.VistaGriglia.CloseEditForm()
                CTabella1.VistaGriglia.PostEditor()

                For Each Riga As DataRow In CTabella1.TabellaDati.Rows

                Next
                ParametriPulsantiCorretti = True
                Me.Close()
                Exit Sub
            Else
                CTabella1.VistaGriglia.CloseEditor()
                CTabella1.VistaGriglia.PostEditor()
                ' The root object has type 2 and a "menu" array, the structure the ParametriLink
                ' setter reads.
                Dim JsonObjectPadre As New Dictionary(Of String, Object)
                JsonObjectPadre.Add("type", 2)
                Dim ListaOggettiFigli As New List(Of Dictionary(Of String, Object))


                ' Ciclo su tutte le direzioni
                Dim Tabella = DirectCast(CTabella1.Griglia.DataSource, DataTable)
                For Each Riga As DataRow In Tabella.Rows
                    Dim JsonObjectFiglio As New Dictionary(Of String, Object)
                    ' Deleted and detached rows are skipped, since reading their fields would
                    ' throw.
                    If Riga.RowState <> DataRowState.Deleted And Riga.RowState <> DataRowState.Detached Then
                        If Riga("type") = "Link Note" Then
                            JsonObjectFiglio.Add("type", 1)
                            JsonObjectFiglio.Add("note", Riga("parametri"))
                            JsonObjectFiglio.Add("icon", 0)
                        End If
                        If Riga("type") = "Link Web" Then
                            JsonObjectFiglio.Add("type", 3)
                            JsonObjectFiglio.Add("linkweb", Riga("parametri"))
                        End If
                        If Riga("type") = "Link Record" Then
                            JsonObjectFiglio.Add("type", 4)
                            JsonObjectFiglio.Add("descrecord", Riga("text"))
                            ' The "table|gguid" value is split. For example, "ORDERS|x1" gives
                            ' tablename ORDERS and gguidrecord x1. "ORDERS" alone, or a value with
                            ' a second "|", gives an empty gguidrecord.
                            Dim ParametriLink = Split(Riga("parametri"), "|")
                            JsonObjectFiglio.Add("tablename", ParametriLink(0))
                            If ParametriLink.Count = 2 Then
                                JsonObjectFiglio.Add("gguidrecord", ParametriLink(1))
                            Else
                                JsonObjectFiglio.Add("gguidrecord", "")
                            End If
                        End If
                        If Riga("type") = "Link Script" Then
                            JsonObjectFiglio.Add("type", 5)
                            JsonObjectFiglio.Add("description", Riga("text"))
                            JsonObjectFiglio.Add("gguidscript", Riga("parametri"))
                        End If
                        If Riga("type") = "Link Section" Then
                            JsonObjectFiglio.Add("type", 6)
                            JsonObjectFiglio.Add("description", Riga("text"))
                            JsonObjectFiglio.Add("section", Riga("parametri"))
                        End If
                        ' The category is written only when set; otherwise the JSON omits
                        ' "displayable" and the setter later fills an empty category.
                        If Riga("categoria") <> "" Then
                            JsonObjectFiglio.Add("displayable", DB.GeneraBitWiseCategorieUtenti(NT.Sistema, Riga("categoria")))
                        End If
                    End If
                    ' A row without a recognised type never receives a "type" key and is left out
                    ' of the menu.
                    If JsonObjectFiglio.ContainsKey("type") Then ListaOggettiFigli.Add(JsonObjectFiglio)
                Next

                JsonObjectPadre.Add("menu", ListaOggettiFigli)
                _ParametriLink = "nios://" & Replace(JsonConvert.SerializeObject(JsonObjectPadre), """", "&quot;")
                ParametriPulsantiCorretti = True
                Me.Close()
            End If
            Exit Sub
        Catch ex As Exception
            FM.VisualizzaErrore(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Handles the GGUID row button of the record picker. It lists the records of the chosen table
    ''' and copies the selected row's gguid into the picker's GGUID row. Nothing happens until a
    ''' table is chosen.
    ''' </summary>
    Private Sub BottoneTestoRecord(FormGriglia As FSceltaSuVGriglia)
        Dim Tabella As String = FormGriglia.Valore("TABELLA")
        If Tabella <> "" Then
            ' The table name is concatenated into the query below, so only letters, digits and
            ' underscores are accepted; anything else aborts without a message.
            If Not System.Text.RegularExpressions.Regex.IsMatch(Tabella, "^[A-Za-z0-9_]+$") Then Exit Sub
            Dim fsceltaSuT = New FSceltaSuTabella
            'gestione della griglia di sceltaSuT
            If Not DB.GeneraGrigliaDati(NT.Sistema, Tabella, fsceltaSuT.CTabella1.VistaGriglia, False, Errore) Then
                FM.VisualizzaErrore(Errore.MessaggioErrore)
                Exit Sub
            End If
            DB.CreaCTabellaDB(NT.Sistema, Tabella)
            ' Only rows with eli=0 and arc below 9000 are listed, ordered by IND. The table must
            ' have a gguid column for the copy below to work.
            Dim Datatable = NT.Sistema.Tabella("SELECT * FROM " & Tabella & " WHERE eli=0 AND arc<9000 ORDER BY IND")
            fsceltaSuT.CTabella1.Griglia.DataSource = Datatable
            fsceltaSuT.Text = NT.TR("SELECTRECORD")
            fsceltaSuT.CTabella1.VisualizzaBottoni = False
            fsceltaSuT.CTabella1.VisualizzaBottoniSettaggi = False
            fsceltaSuT.CTabella1.VistaGriglia.OptionsView.ShowIndicator = False
            fsceltaSuT.CTabella1.DisattivaSelezione = True
            fsceltaSuT.CTabella1.VistaGriglia.OptionsView.ShowAutoFilterRow = True
            fsceltaSuT.SelezioneSingola = True
            fsceltaSuT.Width = 800
            fsceltaSuT.Height = 600
            fsceltaSuT.ShowDialog()
            If fsceltaSuT.ChiusoConX = False AndAlso Not IsNothing(fsceltaSuT.RigaSelezionata) Then
                FormGriglia.Valore("GGUID") = fsceltaSuT.RigaSelezionata("gguid")
            End If
            Exit Sub
        End If
    End Sub


End Class
