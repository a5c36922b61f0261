' Dialog for editing a list of extractions. Each extraction pairs a source table, chosen from an
' externally supplied list, with a destination table read from so_tables, plus a reset flag and a
' JSON list of field matches. The caller must set RigaTabella first, which builds the grid columns
' and the backing DataTable; TabelleAggiuntive then fills the source combo and Estrazioni loads
' the existing rows into that table. Clicking a row's match link opens an FSceltaSuTabella dialog
' whose rows are read from, and written back to, that row's abbinamenti JSON string. The OK button
' checks every row and sets EstrazioniCorrette before closing.
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Friend Class FEstrazioni
    Inherits DevExpress.XtraEditors.XtraForm

    ''' <summary>
    ''' Becomes True only when the OK button finds every row valid; if the form is closed any other
    ''' way it stays False.
    ''' </summary>
    Public EstrazioniCorrette As Boolean = False

    ''' <summary>
    ''' Held only to be returned by the RigaTabella getter; the row's contents are not read anywhere
    ''' in this form.
    ''' </summary>
    Private _RigaTabella As DataRow = Nothing
    Public Sub New()

        ' Chiamata richiesta dalla finestra di progettazione.
        InitializeComponent()

        ' Aggiungere le eventuali istruzioni di inizializzazione dopo la chiamata a InitializeComponent().
        Me.Icon = My.Resources.AppIcon
        ' Shows the settings and help buttons of the table control but hides its table button; the
        ' help button raises PremutoGuida, handled at the end of the form.
        CTabella1.VisualizzaBottoniSettaggi = True
        CTabella1.VisualizzaBottoneTabella = False
        CTabella1.VisualizzaBottoneGuida = True
        CTabella1.VistaGriglia.OptionsSelection.EnableAppearanceFocusedCell = False
        CTabella1.VistaGriglia.OptionsSelection.EnableAppearanceFocusedRow = False
        Me.LookAndFeel.SkinName = SkinFinestra

        Me.BackColor = NT.ColoreSfondo
        TableLayoutPanel1.BackColor = NT.ColoreSfondo
        TableLayoutPanel2.BackColor = NT.ColoreSfondo
        CTabella1.Sfondo = NT.ColoreSfondo
        Me.Text = NT.TR("EXTRACTIONSTABLE")
        SimpleButton4.Text = NT.TR("OK")
    End Sub


    Public Property RigaTabella As DataRow
        Get
            Return _RigaTabella
        End Get
        Set(value As DataRow)
            ' A Nothing value is ignored, leaving the previous row and grid as they were; any
            ' other value clears every column, rebuilds them and gives the grid a new empty data
            ' table.
            If Not IsNothing(value) Then
                _RigaTabella = value

                CTabella1.VistaGriglia.Columns.Clear()
                CTabella1.VistaGriglia.OptionsCustomization.AllowColumnMoving = False
                CTabella1.VistaGriglia.OptionsCustomization.AllowColumnResizing = False
                ' In the backing table, abbinamenti keeps the match list as a JSON string and has
                ' no grid column, tabbinamenti holds only the link text shown in its place, and
                ' ind receives the load order from Estrazioni.
                Dim TabellaCampi As New DataTable
                Dim Cn As New DataColumn

                Cn.ColumnName = "tabellaaggiuntiva"
                Cn.DataType = System.Type.GetType("System.String")
                TabellaCampi.Columns.Add(Cn)

                Cn = New DataColumn()
                Cn.ColumnName = "ind"
                Cn.DataType = System.Type.GetType("System.Int32")
                TabellaCampi.Columns.Add(Cn)


                Cn = New DataColumn()
                Cn.ColumnName = "tabella"
                Cn.DataType = System.Type.GetType("System.String")
                TabellaCampi.Columns.Add(Cn)

                Cn = New DataColumn()
                Cn.ColumnName = "abbinamenti"
                Cn.DataType = System.Type.GetType("System.String")
                TabellaCampi.Columns.Add(Cn)

                Cn = New DataColumn()
                Cn.ColumnName = "tabbinamenti"
                Cn.DataType = System.Type.GetType("System.String")
                TabellaCampi.Columns.Add(Cn)

                Cn = New DataColumn()
                Cn.ColumnName = "cancella"
                Cn.DataType = System.Type.GetType("System.Int32")
                TabellaCampi.Columns.Add(Cn)

                '#####################################################
                Dim GridColumn As New DevExpress.XtraGrid.Columns.GridColumn

                GridColumn.FieldName = "tabellaaggiuntiva"
                GridColumn.Caption = NT.TR("ADDITIONLTABSTART")
                ' Columns.Count is read before Add, so each column lands at the end: after the
                ' Clear above this one gets 0, and the next two get 1 and 2.
                GridColumn.VisibleIndex = CTabella1.VistaGriglia.Columns.Count

                Dim RepositoryItemComboBox As New DevExpress.XtraEditors.Repository.RepositoryItemComboBox()
                ' The tag is how TabelleAggiuntive finds this editor later to fill its items; the
                ' list stays empty until that property is set.
                RepositoryItemComboBox.Tag = "##tabelleaggiuntive##"
                ' HideTextEditor means a value can only be picked from the list, not typed.
                RepositoryItemComboBox.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.HideTextEditor
                GridColumn.ColumnEdit = RepositoryItemComboBox
                CTabella1.Griglia.RepositoryItems.Add(RepositoryItemComboBox)
                CTabella1.VistaGriglia.Columns.Add(GridColumn)
                '#####################################################

                '#####################################################
                GridColumn = New DevExpress.XtraGrid.Columns.GridColumn

                GridColumn.FieldName = "tabella"
                GridColumn.Caption = NT.TR("ARRIVALTABLE")
                GridColumn.VisibleIndex = CTabella1.VistaGriglia.Columns.Count

                RepositoryItemComboBox = New DevExpress.XtraEditors.Repository.RepositoryItemComboBox()
                RepositoryItemComboBox.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.HideTextEditor
                '************************************************
                Dim TabellaAggiuntiva As New DataTable

                ' Outside DebugMode the brackets make the underscore literal in the LIKE pattern,
                ' so a name such as so_users is excluded while sorders is kept; in DebugMode a
                ' different query is used.
                If Not DebugMode Then
                    TabellaAggiuntiva = NT.Sistema.Tabella("SELECT * FROM so_tables WHERE tablename NOT LIKE 'so[_]%'  ORDER BY tablename")
                Else
                    TabellaAggiuntiva = NT.Sistema.Tabella("SELECT * FROM so_tables WHERE tablename  ORDER BY tablename")
                End If

                ' Each tablename becomes one destination choice, in the query's alphabetical
                ' order.
                For Each R As DataRow In TabellaAggiuntiva.Rows
                    RepositoryItemComboBox.Items.Add(R("tablename"))
                Next
                '************************************************

                GridColumn.ColumnEdit = RepositoryItemComboBox
                CTabella1.VistaGriglia.Columns.Add(GridColumn)
                '#####################################################

                '#####################################################
                GridColumn = New DevExpress.XtraGrid.Columns.GridColumn

                GridColumn.FieldName = "tabbinamenti"
                GridColumn.Caption = NT.TR("MATCH")
                GridColumn.VisibleIndex = CTabella1.VistaGriglia.Columns.Count

                Dim RepositoryItemHyperLinkEdit As New DevExpress.XtraEditors.Repository.RepositoryItemHyperLinkEdit
                RepositoryItemHyperLinkEdit.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.HideTextEditor
                ' Clicking the link opens the match editor for the focused row; the text shown is
                ' the IMPOST translation set when rows are added or loaded.
                AddHandler RepositoryItemHyperLinkEdit.Click, AddressOf PremoAbbinamenti
                GridColumn.ColumnEdit = RepositoryItemHyperLinkEdit
                CTabella1.VistaGriglia.Columns.Add(GridColumn)
                '#####################################################

                '#####################################################
                GridColumn = DB.AggiungiColonnaGriglia(NT.Sistema, CTabella1.VistaGriglia, CTabella1, New CDati.CCampo(CDati.TipoCampo.Check, "cancella", NT.TR("RESET2"), 100, NT.ColoreTestoColonna, NT.ColoreSfondoColonna), True, Errore, True)
                GridColumn.OptionsColumn.FixedWidth = True
                GridColumn.Width = 70
                '#####################################################

                CTabella1.TabellaDati = TabellaCampi
            End If
        End Set
    End Property

    Private Sub PremoAbbinamenti(sender As Object, e As EventArgs)
        ' Works on the focused grid row, because the link click carries no row; the checks below
        ' stop before opening anything if the source or destination is blank or both name the same
        ' table.
        Dim RigaEstrazione As DataRow = CTabella1.VistaGriglia.GetDataRow(CTabella1.VistaGriglia.FocusedRowHandle)
        If IsNothing(RigaEstrazione) Then
            FM.VisualizzaErrore(NT.TR("SELECTEXTRACTTOM"))
            Exit Sub
        End If

        If RigaEstrazione("tabellaaggiuntiva").ToString = "" Then
            FM.VisualizzaErrore(NT.TR("SELECTADTABTOUSE"))
            Exit Sub
        End If
        If RigaEstrazione("tabella").ToString = "" Then
            FM.VisualizzaErrore(NT.TR("SELECTTABARRIVALU"))
            Exit Sub
        End If

        If RigaEstrazione("tabellaaggiuntiva") = RigaEstrazione("tabella") Then
            FM.VisualizzaErrore(NT.TR("SAMENAMETABLE!"))
            Exit Sub
        End If

        ' The pre-close handler lets the child dialog refuse to close while any match row is
        ' incomplete.
        Dim FinestraAbbinamento As New FSceltaSuTabella
        AddHandler FinestraAbbinamento.ValidazionePreChiusura, AddressOf ValidazionePreChiusura

        Dim TabellaCampi As New DataTable
        Dim Cn As New DataColumn

        Cn.ColumnName = "tabella1"
        Cn.DataType = System.Type.GetType("System.String")
        TabellaCampi.Columns.Add(Cn)

        Cn = New DataColumn()
        Cn.ColumnName = "tabella2"
        Cn.DataType = System.Type.GetType("System.String")
        TabellaCampi.Columns.Add(Cn)

        Cn = New DataColumn()
        Cn.ColumnName = "formula"
        Cn.DataType = System.Type.GetType("System.String")
        TabellaCampi.Columns.Add(Cn)

        ' The loop below writes CC, NN, gguid and ind, so those columns must come from
        ' CreaColonneBase, as this table defines only tabella1, tabella2 and formula.
        DB.CreaColonneBase(TabellaCampi)

        FinestraAbbinamento.Text = NT.TR("") & " " & RigaEstrazione("tabellaaggiuntiva") & " " & NT.TR("TO") & " " & RigaEstrazione("tabella")
        ' Each ElencoCampi column offers the fields of the named table; when the helper returns
        ' Nothing, its error is shown and the dialog is never opened.
        Dim GriglieCreate As DevExpress.XtraGrid.Columns.GridColumn = DB.AggiungiColonnaGriglia(NT.Sistema, FinestraAbbinamento.CTabella1.VistaGriglia, CTabella1, New CDati.CCampo("tabella1", RigaEstrazione("tabellaaggiuntiva"), CDati.TipoCampo.ElencoCampi), True, Errore, False)
        If IsNothing(GriglieCreate) Then FM.VisualizzaErrore(Errore.MessaggioErrore) : Exit Sub
        GriglieCreate.OptionsColumn.FixedWidth = True
        GriglieCreate.Width = 200
        GriglieCreate.AppearanceHeader.Options.UseTextOptions = True
        GriglieCreate.AppearanceHeader.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Center
        GriglieCreate.AppearanceHeader.TextOptions.WordWrap = DevExpress.Utils.WordWrap.NoWrap
        GriglieCreate.Caption = NT.TR("FIELDSOF") & " " & RigaEstrazione("tabellaaggiuntiva")
        GriglieCreate = DB.AggiungiColonnaGriglia(NT.Sistema, FinestraAbbinamento.CTabella1.VistaGriglia, CTabella1, New CDati.CCampo("tabella2", RigaEstrazione("tabella"), CDati.TipoCampo.ElencoCampi), True, Errore, False)
        If IsNothing(GriglieCreate) Then FM.VisualizzaErrore(Errore.MessaggioErrore) : Exit Sub
        GriglieCreate.OptionsColumn.FixedWidth = True
        GriglieCreate.Width = 200
        GriglieCreate.AppearanceHeader.Options.UseTextOptions = True
        GriglieCreate.AppearanceHeader.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Center
        GriglieCreate.AppearanceHeader.TextOptions.WordWrap = DevExpress.Utils.WordWrap.NoWrap
        GriglieCreate.Caption = NT.TR("FIELDSOF") & " " & RigaEstrazione("tabella")

        GriglieCreate = New DevExpress.XtraGrid.Columns.GridColumn

        GriglieCreate.FieldName = "formula"
        GriglieCreate.Caption = NT.TR("FORMULA")
        GriglieCreate.VisibleIndex = CTabella1.VistaGriglia.Columns.Count

        GriglieCreate.OptionsColumn.FixedWidth = True
        GriglieCreate.Width = 80
        GriglieCreate.AppearanceHeader.Options.UseTextOptions = True
        GriglieCreate.AppearanceHeader.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Center
        GriglieCreate.AppearanceHeader.TextOptions.WordWrap = DevExpress.Utils.WordWrap.NoWrap

        ' Despite its name this is a combo box limited to GRUP and SUM, so formula can only take
        ' one of those two values.
        Dim RepositoryItemHyperLinkEdit As New DevExpress.XtraEditors.Repository.RepositoryItemComboBox
        RepositoryItemHyperLinkEdit.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.HideTextEditor
        RepositoryItemHyperLinkEdit.Items.Add("GRUP")
        RepositoryItemHyperLinkEdit.Items.Add("SUM")
        GriglieCreate.ColumnEdit = RepositoryItemHyperLinkEdit
        FinestraAbbinamento.CTabella1.Griglia.RepositoryItems.Add(RepositoryItemHyperLinkEdit)
        FinestraAbbinamento.CTabella1.VistaGriglia.Columns.Add(GriglieCreate)

        ' The stored string is a JSON array of objects with keys FROM, TO and f; a stored null
        ' yields Nothing, and the dialog then opens with no rows.
        Dim Abbinamenti As List(Of Object) = JsonConvert.DeserializeObject(Of List(Of Object))(RigaEstrazione("abbinamenti"))
        If IsNothing(Abbinamenti) = False Then
            For Each A As JObject In Abbinamenti
                Dim R As DataRow = TabellaCampi.NewRow
                R("tabella1") = A("FROM")
                R("tabella2") = A("TO")
                R("formula") = A("f")
                R("CC") = 0
                R("NN") = False
                R("gguid") = ""
                R("ind") = 0
                TabellaCampi.Rows.Add(R)
            Next
        End If
        FinestraAbbinamento.CTabella1.TabellaDati = TabellaCampi
        FinestraAbbinamento.Width = 500
        FinestraAbbinamento.ShowDialog()


        ' Changes are kept unless the dialog was closed with X. The whole list is rebuilt from the
        ' dialog rows, so a row deleted there disappears from the JSON; for example, one row A, B,
        ' SUM becomes [{"FROM":"A","TO":"B","f":"SUM"}].
        If FinestraAbbinamento.ChiusoConX = False Then
            Dim Tabella As DataTable = FinestraAbbinamento.CTabella1.TabellaDati
            Dim Lista As New List(Of Object)
            For Each R As DataRow In Tabella.Rows
                Dim Dic As New Dictionary(Of String, String)
                Dic.Add("FROM", R("tabella1"))
                Dic.Add("TO", R("tabella2"))
                Dic.Add("f", R("formula"))
                Lista.Add(Dic)
            Next
            RigaEstrazione("abbinamenti") = JsonConvert.SerializeObject(Lista)
        End If
    End Sub

    ''' <summary>
    ''' Called by the child dialog before it closes. The first row with a blank source field,
    ''' destination field or formula shows one error and sets Validato to False; otherwise Validato
    ''' is left untouched.
    ''' </summary>
    Public Sub ValidazionePreChiusura(Finestra As FSceltaSuTabella)
        Dim Tabella As DataTable = Finestra.CTabella1.TabellaDati
        For Each RR As DataRow In Tabella.Rows
            If RR("tabella1").ToString = "" Or RR("tabella2").ToString = "" Or RR("formula").ToString = "" Then
                FM.VisualizzaErrore(NT.TR("MOSTCOMPILEALLDATA"))
                Finestra.Validato = False
                Exit Sub
            End If
        Next
    End Sub

    ''' <summary>
    ''' New rows get the link caption so the match cell shows clickable text; abbinamenti is not
    ''' filled here.
    ''' </summary>
    Private Sub CTabella1_RigaAggiunta(Tabella As CTabella, Riga As DataRow) Handles CTabella1.RigaAggiunta
        CTabella1.VistaGriglia.BeginDataUpdate()
        Riga("tabbinamenti") = NT.TR("IMPOST")
        CTabella1.VistaGriglia.EndDataUpdate()
    End Sub

    ''' <summary>
    ''' Replaces the items of every combo carrying the RigaTabella tag with the given table names,
    ''' so it finds nothing to fill if RigaTabella has not been set yet. Each array element must
    ''' convert to String.
    ''' </summary>
    Public WriteOnly Property TabelleAggiuntive As JArray
        Set(value As JArray)
            For Each column In CTabella1.VistaGriglia.GridControl.RepositoryItems
                If TypeOf column Is DevExpress.XtraEditors.Repository.RepositoryItemComboBox Then
                    Dim RCB As DevExpress.XtraEditors.Repository.RepositoryItemComboBox = column
                    If RCB.Tag = "##tabelleaggiuntive##" Then
                        RCB.Items.Clear()
                        For Each Tabella As String In value
                            RCB.Items.Add(Tabella)
                        Next
                    End If
                End If
            Next

        End Set
    End Property

    ''' <summary>
    ''' Appends one grid row per item, reading the keys FROM, TO, R and ABBI. It needs the table
    ''' created by RigaTabella, so that property must be set first. Rows get ind 0, 1, 2 in list
    ''' order and a fresh gguid each time they are loaded.
    ''' </summary>
    Public WriteOnly Property Estrazioni As List(Of Object)
        Set(value As List(Of Object))
            CTabella1.VistaGriglia.BeginDataUpdate()
            Dim Indice As Integer = 0
            For Each UnReport In value
                Dim R As DataRow = CTabella1.TabellaDati.NewRow
                R("tabellaaggiuntiva") = UnReport("FROM").ToString
                R("tabella") = UnReport("TO").ToString
                ' R is converted with CInt to fill the Int32 reset column.
                R("cancella") = CInt(UnReport("R"))
                R("gguid") = Guid.NewGuid().ToString
                R("NN") = False
                R("CC") = 0
                R("arc") = 0
                R("eli") = 0
                R("ind") = Indice
                Indice = Indice + 1
                ' ABBI is turned back into a JSON string, the form PremoAbbinamenti reads and
                ' writes.
                R("abbinamenti") = JsonConvert.SerializeObject(UnReport("ABBI"))
                R("tabbinamenti") = NT.TR("IMPOST")
                CTabella1.TabellaDati.Rows.Add(R)
            Next
            CTabella1.VistaGriglia.EndDataUpdate()
        End Set
    End Property

    ''' <summary>
    ''' Closing the edit form and posting the editor push any pending cell edit into the DataTable,
    ''' so the checks below see what is on screen.
    ''' </summary>
    Private Sub SimpleButton4_Click(sender As Object, e As EventArgs) Handles SimpleButton4.Click
        CTabella1.VistaGriglia.CloseEditForm()
        CTabella1.VistaGriglia.PostEditor()

        ' Stops at the first row with a blank source, a blank destination or the same table on
        ' both sides; the form then stays open and EstrazioniCorrette stays False. An empty grid
        ' passes.
        For Each R As DataRow In CTabella1.TabellaDati.Rows
            If R("tabellaaggiuntiva").ToString = "" Then
                FM.VisualizzaErrore(NT.TR("WRONGDATACOMPILED"))
                Exit Sub
            End If
            If R("tabella").ToString = "" Then
                FM.VisualizzaErrore(NT.TR("WRONGDATACOMPILED"))
                Exit Sub
            End If
            If R("tabellaaggiuntiva") = R("tabella") Then
                FM.VisualizzaErrore(NT.TR("SAMENAMETABLE!"))
                Exit Sub
            End If
        Next
        EstrazioniCorrette = True
        Me.Close()
    End Sub


    ''' <summary>
    ''' The help button opens the link registered under atable; a False result shows the error that
    ''' NT.LinkRedirect filled in.
    ''' </summary>
    Private Sub CTabella1_PremutoGuida(sender As Object) Handles CTabella1.PremutoGuida
        If Not NT.LinkRedirect("atable", Errore) Then
            FM.VisualizzaErrore(Errore.MessaggioErrore)
        End If
    End Sub


End Class
