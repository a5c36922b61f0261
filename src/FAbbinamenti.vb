''' <summary>
''' Edits a list of field mappings between a destination table (NomeTabellaPadre) and a source table
''' (NomeTabellaFiglio). In the left grid (CTabella1), each row pairs a bracketed destination field
''' in "nomecampo" with a "valori" text of bracketed source fields. The right grid (CTabella2) lists
''' the source fields that such text may use. The caller sets NomeTabellaPadre and
''' CampiAggiuntiviPadre, then Abbinamenti, then NomeTabellaFiglio, because the later setters rely
''' on the grid columns and the combo that Abbinamenti builds. Toolbar verbs can copy a field
''' definition from one table's so_fields row into the other table, open field editors, and clear
''' references to a deleted source field. The OK button checks every row and sets
''' AbbinamentoCorretto only when all rows pass.
''' </summary>
Friend Class FAbbinamenti
    ''' <summary>
    ''' Only SimpleButton4_Click sets this to True, after both validation passes succeed. Closing
    ''' the form any other way leaves it False.
    ''' </summary>
    Public AbbinamentoCorretto As Boolean = False  'Quando chiudo dico se i dati dell'abbinamento sono validi 
    ''' <summary>
    ''' Each name here is added in brackets to the destination combo, both when Abbinamenti builds
    ''' it and each time AggiornaElencoCampiTabellaPadre rebuilds it. Names added after Abbinamenti
    ''' runs show up only after a rebuild.
    ''' </summary>
    Public CampiAggiuntiviPadre As New List(Of String)
    ''' <summary>
    ''' This is the destination-field column built by Abbinamenti. Its ColumnEdit is cast to
    ''' RepositoryItemComboBox in AggiornaElencoCampiTabellaPadre and in CREACAMPOARRIVO, so those
    ''' paths need Abbinamenti to have built the column first.
    ''' </summary>
    Private ColonnaPadre As DevExpress.XtraGrid.Columns.GridColumn
    ''' <summary>
    ''' TPadre and TFiglio are rebuilt whenever the table names are set. Only the "CREA" verb reads
    ''' them, to pair fields that have the same name and type.
    ''' </summary>
    Private TPadre As CDati.CTabellaDB = Nothing
    Private TFiglio As CDati.CTabellaDB = Nothing
    ''' <summary>
    ''' When this holds a name, EDITACAMPO on the source grid enables the delete button for every
    ''' source field except this one. When it is empty, deletion is disabled for all fields.
    ''' </summary>
    Public NomeCampoPadre As String = ""
    ''' <summary>
    ''' Handles the button editor on the "valori" column. It opens the expression editor on the
    ''' focused mapping row and writes the edited text back only when that editor reports a valid
    ''' result.
    ''' </summary>
    Public Sub BottoneAbbinamento(sender As Object, e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs)
        ' GetDataRow returns Nothing when the focused handle is not a data row, for example on an
        ' empty grid. In that case the click does nothing.
        Dim rigaselezionata As DataRow = CTabella1.VistaGriglia.GetDataRow(CTabella1.VistaGriglia.FocusedRowHandle)
        If Not (IsNothing(rigaselezionata)) Then
            Dim F As New FEditorAbbinamento
            F.Text = NT.TR("MATCH2")
            F.Label1.Text = rigaselezionata.Item("nomecampo")
            F.Testo.Text = rigaselezionata.Item("valori")
            ' The editor gets the source table name, so it works against the source fields rather
            ' than general expressions.
            F.PerEspressioni = False
            F.NomeTabella = NomeTabellaFiglio
            F.ShowDialog()
            ' A cancelled or invalid edit leaves the row unchanged. BeginDataUpdate/EndDataUpdate
            ' wrap the write so the grid refreshes once.
            If F.AbbinamentoCorretto Then
                CTabella1.VistaGriglia.BeginDataUpdate()
                rigaselezionata.Item("valori") = F.Testo.Text
                CTabella1.VistaGriglia.EndDataUpdate()
            End If
            F.Dispose()
        End If
    End Sub
    ''' <summary>
    ''' Rebuilds the mapping grid from scratch. It clears the grid columns, creates a DataTable with
    ''' "valori" and "nomecampo" plus the base columns from CreaColonneBase, adds the destination
    ''' combo column and the source button column, then loads one row per input entry. If either
    ''' column cannot be created, the error is reported and TabellaDati is left as it was.
    ''' </summary>
    Public WriteOnly Property Abbinamenti As List(Of Object)
        Set(Value As List(Of Object))
            CTabella1.VistaGriglia.Columns.Clear()
            Dim TAbbinamenti As New DataTable
            Dim Col1 As New DataColumn
            Col1.ColumnName = "valori"
            Col1.DataType = System.Type.GetType("System.String")
            TAbbinamenti.Columns.Add(Col1)

            Col1 = New DataColumn
            Col1.ColumnName = "nomecampo"
            Col1.DataType = System.Type.GetType("System.String")
            TAbbinamenti.Columns.Add(Col1)

            ' The base columns are expected to include gguid, ind, NN and CC, because the
            ' row-filling loop below writes to all four.
            DB.CreaColonneBase(TAbbinamenti)

            ' ElencoCampi makes this column list the fields of the destination table. The caption
            ' and the combo both read _NomeTabellaPadre, so NomeTabellaPadre must be set before
            ' this property.
            ColonnaPadre = DB.AggiungiColonnaGriglia(NT.Sistema, CTabella1.VistaGriglia, CTabella1, New CDati.CCampo("nomecampo", _NomeTabellaPadre, CDati.TipoCampo.ElencoCampi), True, Errore, False)
            If IsNothing(ColonnaPadre) Then
                FM.VisualizzaErrore(Errore.MessaggioErrore)
                Exit Property
            End If
            ColonnaPadre.OptionsColumn.FixedWidth = True
            ColonnaPadre.Width = 200
            ColonnaPadre.AppearanceHeader.Options.UseTextOptions = True
            ColonnaPadre.AppearanceHeader.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Center
            ColonnaPadre.AppearanceHeader.TextOptions.WordWrap = DevExpress.Utils.WordWrap.Wrap
            ColonnaPadre.Caption = NT.TR("FIELDS") & " " & _NomeTabellaPadre

            ' Extra names are added in brackets and skipped when already present. For example,
            ' "total" becomes "[total]" and is not added a second time.
            Dim Combo As DevExpress.XtraEditors.Repository.RepositoryItemComboBox = ColonnaPadre.ColumnEdit
            For Each Elem In CampiAggiuntiviPadre
                If Not Combo.Items.Contains("[" & Elem & "]") Then
                    Combo.Items.Add("[" & Elem & "]")
                End If
            Next

            Dim ColonnaFigli As DevExpress.XtraGrid.Columns.GridColumn
            ' The header uses _NomeTabellaFiglio as it is at this moment. The NomeTabellaFiglio
            ' setter later overwrites this caption.
            ColonnaFigli = DB.AggiungiColonnaGriglia(NT.Sistema, CTabella1.VistaGriglia, CTabella1, New CDati.CCampo(CDati.TipoCampo.Testo, "valori", NT.TR("VALUEFROM") & " " & _NomeTabellaFiglio, 50, NT.ColoreTestoColonna, NT.ColoreSfondoColonna), True, Errore, False)
            If IsNothing(ColonnaFigli) Then
                FM.VisualizzaErrore(Errore.MessaggioErrore)
                Exit Property
            End If
            ' A fresh button editor is made on each assignment, so BottoneAbbinamento is hooked to
            ' the new editor and not to one from an earlier build.
            Dim BottoneEditor As New DevExpress.XtraEditors.Repository.RepositoryItemButtonEdit()
            BottoneEditor.Tag = "#abbinamenti##"
            AddHandler BottoneEditor.ButtonClick, New DevExpress.XtraEditors.Controls.ButtonPressedEventHandler(AddressOf BottoneAbbinamento)
            ColonnaFigli.ColumnEdit = BottoneEditor

            'Adesso passo dei valori
            If Not IsNothing(Value) Then
                ' Rows get "ind" values 0, 1, 2 and so on, in the order of the input list.
                Dim numeroriga As Integer = 0
                ' Each entry must be a Dictionary(Of String, String) with the keys "TO" and
                ' "FROM". A missing key throws KeyNotFoundException out of the setter. For
                ' example, {TO:"[qty]", FROM:"[a] [b]"} becomes nomecampo "[qty]" and valori "[a]
                ' [b]".
                For Each Riga As Dictionary(Of String, String) In Value
                    Dim NR As DataRow
                    NR = TAbbinamenti.NewRow
                    NR.Item("gguid") = Guid.NewGuid.ToString
                    NR.Item("nomecampo") = Riga("TO").ToString
                    NR.Item("ind") = numeroriga
                    NR.Item("NN") = False
                    NR.Item("CC") = 0
                    NR.Item("valori") = Riga("FROM").ToString
                    TAbbinamenti.Rows.Add(NR)
                    numeroriga += 1
                Next
            End If
            ' Assigning the table happens last, so the grid binds to a fully filled table. A
            ' Nothing value still binds an empty table with the new columns.
            CTabella1.TabellaDati = TAbbinamenti
        End Set
    End Property
    Private _NomeTabellaPadre As String = ""
    ''' <summary>
    ''' Setting this rebuilds TPadre and reconfigures the source grid's toolbar. The getter has no
    ''' side effects.
    ''' </summary>
    Public Property NomeTabellaPadre As String
        Get
            Return _NomeTabellaPadre
        End Get
        Set(value As String)
            _NomeTabellaPadre = value
            TPadre = DB.CreaCTabellaDB(NT.Sistema, _NomeTabellaPadre)
            ' The source list is read-only here: its add, delete and move buttons are hidden, and
            ' its custom verbs are routed to CTabella2_EventoBottonePremuto.
            CTabella2.VisualizzaBottone(CTabella.TipoBottone.Aggiungi) = False
            CTabella2.VisualizzaBottone(CTabella.TipoBottone.Elimina) = False
            CTabella2.VisualizzaBottone(CTabella.TipoBottone.Su) = False
            CTabella2.VisualizzaBottone(CTabella.TipoBottone.Giu) = False
            CTabella2.AggiungiBottone(NT.TR("CREATEFIELDTO"), "CREACAMPOARRIVO", My.Resources.Resources.arrow24b)
            CTabella2.AggiungiBottone(NT.TR("NEWFIELD"), "NUOVOCAMPO", My.Resources.Resources.addbb24)
            CTabella2.AggiungiBottone(NT.TR("FIELDPARAMETER"), "EDITACAMPO", My.Resources.Resources.pencil24)

        End Set
    End Property
    ''' <summary>
    ''' Locks column moving, resizing, filtering and sorting on both grids. It registers the
    ''' destination-grid verbs handled in CTabella1_EventoBottonePremuto and applies the shared
    ''' colours.
    ''' </summary>
    Public Sub New()
        InitializeComponent()

        CTabella1.VisualizzaBottoniSettaggi = False
        CTabella2.VisualizzaBottoniSettaggi = False
        CTabella1.VistaGriglia.OptionsCustomization.AllowColumnMoving = False
        CTabella1.VistaGriglia.OptionsCustomization.AllowColumnResizing = False
        CTabella1.VistaGriglia.OptionsCustomization.AllowFilter = False
        CTabella1.VistaGriglia.OptionsCustomization.AllowSort = False

        CTabella2.VistaGriglia.OptionsCustomization.AllowColumnMoving = False
        CTabella2.VistaGriglia.OptionsCustomization.AllowColumnResizing = False
        CTabella2.VistaGriglia.OptionsCustomization.AllowFilter = False
        CTabella2.VistaGriglia.OptionsCustomization.AllowSort = False

        CTabella1.AggiungiBottone(NT.TR("EXPORTTABLE"), "ESPORTATABELLA", My.Resources.Resources.esporta16)
        CTabella1.AggiungiBottone(NT.TR("NEWFIELD"), "NUOVOCAMPO", My.Resources.Resources.addbb24)
        CTabella1.AggiungiBottone(NT.TR("FIELDPARAMETER"), "EDITACAMPO", My.Resources.Resources.pencil24)
        CTabella1.AggiungiBottone(NT.TR("CREATEFIELDFROM"), "CREACAMPOPARTENZA", My.Resources.Resources.arrowdx24b)

        LookAndFeel.SkinName = SkinFinestra
        Me.BackColor = NT.ColoreSfondo
        TableLayoutPanel1.BackColor = NT.ColoreSfondo
        CTabella1.Sfondo = NT.ColoreSfondo
        CTabella2.Sfondo = NT.ColoreSfondo

        SimpleButton4.Text = NT.TR("OK")
    End Sub
    Private _NomeTabellaFiglio As String = ""
    ''' <summary>
    ''' The getter has no side effects. The setter rebuilds the source-field list shown in CTabella2
    ''' that the OK check validates against.
    ''' </summary>
    Public Property NomeTabellaFiglio As String
        Get
            Return _NomeTabellaFiglio
        End Get
        Set(value As String)
            _NomeTabellaFiglio = value
            TFiglio = DB.CreaCTabellaDB(NT.Sistema, _NomeTabellaFiglio)
            ' Clearing the columns before AggiungiColonnaGriglia keeps repeated assignments from
            ' stacking columns. NUOVOCAMPO and CREACAMPOPARTENZA reassign this property to refresh
            ' the list.
            CTabella2.VistaGriglia.Columns.Clear()
            Dim TElencoCampi As New DataTable
            Dim ColDef As New DataColumn
            ColDef.ColumnName = "nomecampo"
            ColDef.DataType = System.Type.GetType("System.String")
            TElencoCampi.Columns.Add(ColDef)
            DB.CreaColonneBase(TElencoCampi)
            ' This indexes the second grid column of CTabella1, so Abbinamenti must already have
            ' built its columns. If it has not, this line throws.
            CTabella1.VistaGriglia.Columns(1).Caption = NT.TR("VALTOBERECOVFROM") & " " & _NomeTabellaFiglio
            ' The rows are filled and bound only when the text column could be added. On failure
            ' the previous TabellaDati stays bound.
            If Not IsNothing(DB.AggiungiColonnaGriglia(NT.Sistema, CTabella2.VistaGriglia, CTabella2, New CDati.CCampo(CDati.TipoCampo.Testo, "nomecampo", NT.TR("FIELDSOF") & " " & _NomeTabellaFiglio, 50, NT.ColoreTestoColonna, NT.ColoreSfondoColonna), False, Errore, False)) Then
                ' ElencoTipoCampi maps each source field name to its type, and its keys drive the
                ' loop below.
                Dim ElencoTipo As Dictionary(Of String, CDati.TipoCampo) = NT.Sistema.ElencoTipoCampi(_NomeTabellaFiglio)
                Dim l1 As New List(Of String)(ElencoTipo.Keys)
                Dim Riga As DataRow
                ' "gguid" and "gguidp" are always listed first, so they can appear in mapping
                ' expressions even though they are not in ElencoTipo.
                Riga = TElencoCampi.NewRow
                Riga.Item("gguid") = Guid.NewGuid.ToString
                Riga.Item("nomecampo") = "gguid"
                Riga("CC") = 0
                Riga("NN") = False
                TElencoCampi.Rows.Add(Riga)

                Riga = TElencoCampi.NewRow
                Riga.Item("gguid") = Guid.NewGuid.ToString
                Riga.Item("nomecampo") = "gguidp"
                Riga("CC") = 0
                Riga("NN") = False
                TElencoCampi.Rows.Add(Riga)

                ' Separator, button and Html fields are left out. Every other field is listed, and
                ' some types also add derived names right after it.
                Dim Continua As Boolean = False
                For Each Colonna In l1
                    Continua = True
                    If ElencoTipo.Item(Colonna) = CDati.TipoCampo.Separatore Then Continua = False
                    If ElencoTipo.Item(Colonna) = CDati.TipoCampo.Pulsante Then Continua = False
                    If ElencoTipo.Item(Colonna) = CDati.TipoCampo.Html Then Continua = False
                    If Continua Then
                        Dim rg As DataRow = TElencoCampi.NewRow
                        rg.Item("gguid") = Guid.NewGuid.ToString
                        rg.Item("nomecampo") = Colonna
                        rg("CC") = 0
                        rg("NN") = False
                        TElencoCampi.Rows.Add(rg)
                        ' The derived names follow the type of the field. SottoTabella and Albero
                        ' add "gguid_x", File adds "file_x" and StatoDocumento adds "dat_x". For
                        ' example, a File field "doc" lists as "doc" then "file_doc".
                        If ElencoTipo.Item(Colonna) = CDati.TipoCampo.SottoTabella Or ElencoTipo.Item(Colonna) = CDati.TipoCampo.Albero Then
                            rg = TElencoCampi.NewRow
                            rg.Item("gguid") = Guid.NewGuid.ToString
                            rg.Item("nomecampo") = "gguid_" & Colonna
                            rg("CC") = 0
                            rg("NN") = False
                            TElencoCampi.Rows.Add(rg)
                        End If
                        If ElencoTipo.Item(Colonna) = CDati.TipoCampo.File Then
                            rg = TElencoCampi.NewRow
                            rg.Item("gguid") = Guid.NewGuid.ToString
                            rg.Item("nomecampo") = "file_" & Colonna
                            rg("CC") = 0
                            rg("NN") = False
                            TElencoCampi.Rows.Add(rg)
                        End If
                        If ElencoTipo.Item(Colonna) = CDati.TipoCampo.StatoDocumento Then
                            rg = TElencoCampi.NewRow
                            rg.Item("gguid") = Guid.NewGuid.ToString
                            rg.Item("nomecampo") = "dat_" & Colonna
                            rg("CC") = 0
                            rg("NN") = False
                            TElencoCampi.Rows.Add(rg)
                        End If
                        ' A geographic-position field "pos" yields four rows: "pos", "dat_pos",
                        ' "lat_pos" and "lng_pos".
                        If ElencoTipo.Item(Colonna) = CDati.TipoCampo.PosizioneGeografica Then
                            rg = TElencoCampi.NewRow
                            rg.Item("gguid") = Guid.NewGuid.ToString
                            rg.Item("nomecampo") = "dat_" & Colonna
                            rg("CC") = 0
                            rg("NN") = False
                            TElencoCampi.Rows.Add(rg)
                            rg = TElencoCampi.NewRow
                            rg.Item("gguid") = Guid.NewGuid.ToString
                            rg.Item("nomecampo") = "lat_" & Colonna
                            rg("CC") = 0
                            rg("NN") = False
                            TElencoCampi.Rows.Add(rg)
                            rg = TElencoCampi.NewRow
                            rg.Item("gguid") = Guid.NewGuid.ToString
                            rg.Item("nomecampo") = "lng_" & Colonna
                            rg("CC") = 0
                            rg("NN") = False
                            TElencoCampi.Rows.Add(rg)
                            'Scrivo tre campi per ogni elemento che destrutturo
                        End If
                    End If
                Next
                ' Binding happens once, after all rows are added, so the grid shows the whole list
                ' at once.
                CTabella2.TabellaDati = TElencoCampi
            End If
        End Set
    End Property

    ''' <summary>
    ''' The OK handler runs two passes. First, every row must have a non-blank destination. Second,
    ''' every bracketed name in each non-empty "valori" must exist in the source list. The first
    ''' failure reports an error and keeps the form open.
    ''' </summary>
    Private Sub SimpleButton4_Click(sender As Object, e As EventArgs) Handles SimpleButton4.Click
        ' CloseEditor and PostEditor commit a cell that is still being edited, so the checks see
        ' the value the user just typed.
        CTabella1.VistaGriglia.CloseEditor()
        CTabella1.VistaGriglia.PostEditor()

        ' Rows cleared by AggiornaElencoCampiTabellaPadre have an empty "nomecampo", so they stop
        ' OK here until a destination is chosen.
        For Each Riga As DataRow In CTabella1.TabellaDati.Rows
            If Trim(Riga("nomecampo")) = "" Then
                FM.VisualizzaErrore(NT.TR("MATCHERROR"))
                Exit Sub
            End If
        Next
        For Each Riga As DataRow In CTabella1.TabellaDati.Rows
            If Riga.Item("valori") <> "" Then
                ' EstraiListaCondizioni turns the "valori" text into a list of names. Each one is
                ' looked up by exact "nomecampo" match in the source list.
                Dim l1 As List(Of String) = NT.EstraiListaCondizioni(Riga.Item("valori"))
                For Each Colonna In l1
                    ' An expression that names a field missing from CTabella2, such as "[old]"
                    ' after "old" was removed, fails here with the full "valori" text in the
                    ' message.
                    If CTabella2.TabellaDati.Select("nomecampo='" & NT.NPAR(Colonna) & "'").Count = 0 Then
                        FM.VisualizzaErrore(NT.TR("NOEXISFIELD!") & " (" & Riga.Item("valori") & ")")
                        Exit Sub
                    End If
                Next
            End If
        Next
        ' This is the only place the result is marked valid before the form closes.
        AbbinamentoCorretto = True
        Me.Close()
    End Sub

    ''' <summary>
    ''' Double-clicking a source field appends it in brackets to the focused mapping row, with no
    ''' separator. For example, "[a]" plus field "b" gives "[a][b]".
    ''' </summary>
    Private Sub CTabella2_DoppioClick(Sender As CTabella, Riga As DataRow) Handles CTabella2.DoppioClickRiga
        Dim rigaselezionata As DataRow = CTabella1.VistaGriglia.GetDataRow(CTabella1.VistaGriglia.FocusedRowHandle)
        If Not (IsNothing(rigaselezionata)) Then
            CTabella1.VistaGriglia.BeginDataUpdate()
            rigaselezionata.Item("valori") = rigaselezionata.Item("valori") & "[" & Riga.Item("nomecampo") & "]"
            CTabella1.VistaGriglia.EndDataUpdate()
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the destination combo from the current destination-table fields, with the same
    ''' derived names as the source list plus CampiAggiuntiviPadre. It then clears any row whose
    ''' destination is no longer offered. Any exception is reported, not thrown.
    ''' </summary>
    Private Sub AggiornaElencoCampiTabellaPadre()
        Try
            Dim CampiValidi As New List(Of String)
            Dim ElencoTipo As Dictionary(Of String, CDati.TipoCampo) = NT.Sistema.ElencoTipoCampi(_NomeTabellaPadre)
            Dim l1 As New List(Of String)(ElencoTipo.Keys)
            ' Unlike the source list, no type is excluded here, and File fields add "[file_x]".
            ' For example, a SottoTabella field "det" offers "[det]" and "[gguid_det]".
            For Each Colonna In l1
                CampiValidi.Add("[" & Colonna & "]")
                If ElencoTipo.Item(Colonna) = CDati.TipoCampo.SottoTabella Or ElencoTipo.Item(Colonna) = CDati.TipoCampo.Albero Then
                    CampiValidi.Add("[gguid_" & Colonna & "]")
                End If
                If ElencoTipo.Item(Colonna) = CDati.TipoCampo.StatoDocumento Then
                    CampiValidi.Add("[dat_" & Colonna & "]")
                End If
                If ElencoTipo.Item(Colonna) = CDati.TipoCampo.File Then
                    CampiValidi.Add("[file_" & Colonna & "]")
                End If
                If ElencoTipo.Item(Colonna) = CDati.TipoCampo.PosizioneGeografica Then
                    CampiValidi.Add("[dat_" & Colonna & "]")
                    CampiValidi.Add("[lat_" & Colonna & "]")
                    CampiValidi.Add("[lng_" & Colonna & "]")
                End If
            Next

            ' This relies on ColonnaPadre from Abbinamenti. If it is Nothing, the exception lands
            ' in the Catch below and the rows are left untouched.
            Dim Combo As DevExpress.XtraEditors.Repository.RepositoryItemComboBox = ColonnaPadre.ColumnEdit
            ' Clearing before refilling drops entries for fields that were deleted since the last
            ' build.
            Combo.Items.Clear()
            For Each Elem In CampiValidi
                Combo.Items.Add(Elem)
            Next

            For Each Elem In CampiAggiuntiviPadre
                If Not Combo.Items.Contains("[" & Elem & "]") Then
                    Combo.Items.Add("[" & Elem & "]")
                End If
            Next

            'Ho costruito la lista dei campi validi per la tabella padre, adesso vedo quelli che non ci sono più
            CTabella1.VistaGriglia.BeginDataUpdate()
            ' Rows are edited in place on the bound table, so the grid shows the cleared
            ' destinations after EndDataUpdate.
            Dim Tabella As DataTable = CTabella1.TabellaDati
            For Each Riga As DataRow In Tabella.Rows
                ' The test uses the combo, so a target found only in CampiAggiuntiviPadre is
                ' kept. A cleared target then blocks the OK check until a new one is picked.
                If Not (Combo.Items.Contains(Riga.Item("nomecampo"))) Then
                    Riga.Item("nomecampo") = ""
                End If
            Next
            CTabella1.VistaGriglia.EndDataUpdate()

        Catch ex As Exception
            FM.VisualizzaErrore(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Dispatches the destination-grid toolbar verbs registered in the constructor. An exception in
    ''' any branch is reported through VisualizzaErrore and does not propagate.
    ''' </summary>
    Private Sub CTabella1_EventoBottonePremuto(sender As Object, e As DevExpress.XtraBars.Docking2010.ButtonEventArgs, Verbo As String) Handles CTabella1.EventoBottonePremuto
        Try
            Select Case Verbo
                ' Copies the selected row's destination field definition into the source table. It
                ' then points that row's "valori" at the new source field.
                Case "CREACAMPOPARTENZA"
                    ' The pending cell edit is committed before RigaAttualeTabella is read, so a
                    ' destination chosen a moment ago is used.
                    CTabella1.VistaGriglia.CloseEditor()
                    CTabella1.VistaGriglia.PostEditor()
                    If IsNothing(CTabella1.RigaAttualeTabella) Then
                        FM.VisualizzaErrore(NT.TR("SELFIELDTOCREATE"))
                        Exit Sub
                    End If
                    ' The NPAR result is used as the bare field name in both so_fields lookups
                    ' below.
                    Dim NomeCampo As String = NT.NPAR(CTabella1.RigaAttualeTabella.Item("nomecampo"))
                    If IsNothing(NomeCampo) Then
                        FM.VisualizzaErrore(NT.TR("SELFIELDTOCREATE"))
                        Exit Sub
                    End If
                    If NomeCampo = "" Then
                        FM.VisualizzaErrore(NT.TR("SELFIELDTOCREATE"))
                        Exit Sub
                    End If
                    ' "gguid" and "gguidp" are always in the source list, so they are refused as
                    ' already existing.
                    If (NomeCampo = "gguid" Or NomeCampo = "gguidp") Then
                        FM.VisualizzaErrore(NT.TR("FIELDALREADYEXIST"))
                        Exit Sub
                    End If
                    ' The destination field must have a so_fields row, because its type and label
                    ' are copied from it. Single quotes in names are doubled so they stay inside
                    ' the SQL literals.
                    Dim DatiCampo As DataTable = NT.Sistema.Tabella("SELECT * from so_fields WHERE tablename='" & Replace(_NomeTabellaPadre, "'", "''") & "' AND fieldname='" & Replace(NomeCampo, "'", "''") & "'")
                    If DatiCampo.Rows.Count = 0 Then
                        FM.VisualizzaErrore(NT.TR("NOPARAMFIELD"))
                        Exit Sub
                    End If

                    ' If the source table already has a field with this name, nothing is created.
                    If NT.Sistema.Tabella("SELECT * from so_fields WHERE tablename='" & Replace(_NomeTabellaFiglio, "'", "''") & "' AND fieldname='" & Replace(NomeCampo, "'", "''") & "'").Rows.Count > 0 Then
                        FM.VisualizzaErrore(NT.TR("FIELDALREADYEXIST"))
                        Exit Sub
                    End If

                    ' The new field takes type and label from the destination definition, a half
                    ' width, and the editable and visible flags of the source table. Its colour
                    ' style comes from the global colours.
                    Dim C As New CDati.CCampo
                    Dim T1 As CDati.CTabellaDB = DB.CreaCTabellaDB(NT.Sistema, _NomeTabellaFiglio)
                    C.NomeCampo = NomeCampo
                    C.NomeTabella = T1.NomeTabella
                    C.TipoCampo = DatiCampo.Rows(0).Item("fieldtype")
                    C.EtichettaCampo = DatiCampo.Rows(0).Item("fieldlabel")
                    C.EtichettaCampo2 = DatiCampo.Rows(0).Item("fieldlabel")
                    C.Larghezza = CDati.CCampo.TipLarghezza.Mezzo

                    C.Editabile = T1.Editabile
                    C.Visualizzabile = T1.Visualizzabile

                    C.Stile.Add("TF", 0)
                    C.Stile.Add("CDT", NT.ColoreTestoCampo.ToArgb)
                    C.Stile.Add("CDS", NT.ColoreSfondoCampo.ToArgb)
                    C.Stile.Add("CCT", NT.ColoreTestoColonna.ToArgb)
                    C.Stile.Add("CCS", NT.ColoreSfondoColonna.ToArgb)
                    C.Stile.Add("CTE", NT.ColoreEtichettaCampo.ToArgb)

                    ' The sync record is written and the lists refreshed only after SalvaCampo
                    ' succeeds. On failure nothing else changes.
                    If Not DB.SalvaCampo(C, NT.Sistema, Errore, False, False, False) Then
                        FM.VisualizzaErrore(Errore.MessaggioErrore)
                        Exit Sub
                    Else
                        ' The sync key takes the form "*table|field", for example "*orders|qty"
                        ' for field qty in table orders.
                        DB.SalvainSyncBOX(NT.Sistema, "so_fields", "*" & C.NomeTabella & "|" & C.NomeCampo, 0)
                        FM.PaginaOpzioni.CEditorCampi1.CaricaCampi(Errore)
                        'Caricare i campi dell'ALTRA TABELLA
                        NomeTabellaFiglio = _NomeTabellaFiglio
                        ' After NomeTabellaFiglio is reassigned, the new field is in the source
                        ' list, so setting "valori" to "[name]" passes the OK check.
                        CTabella1.VistaGriglia.BeginDataUpdate()
                        CTabella1.RigaAttualeTabella.Item("valori") = "[" & NomeCampo & "]"
                        CTabella1.VistaGriglia.EndDataUpdate()
                    End If
                ' Rebuilds the mappings automatically. It removes all rows, then adds one row for
                ' each field that has the same name and the same type in both tables, mapped to
                ' itself.
                Case "CREA"
                    CTabella1.VistaGriglia.CloseEditor()
                    CTabella1.VistaGriglia.PostEditor()
                    Dim t2 As DataTable = CTabella1.TabellaDati
                    CTabella1.VistaGriglia.BeginDataUpdate()
                    ' Rows are cleared inside the update block. The rows added below go through
                    ' AggiungiRiga.
                    t2.Rows.Clear()
                    CTabella1.VistaGriglia.EndDataUpdate()
                    For Each Colonna1 In TPadre.ListaCampi
                        For Each Colonna2 In TFiglio.ListaCampi
                            ' For example, "qty" present in both tables with the same type gives
                            ' nomecampo "[qty]" and valori "[qty]". If the types differ, no row is
                            ' added.
                            If Colonna2 = Colonna1 And TPadre.Campi.Item(Colonna1).TipoCampo = TFiglio.Campi.Item(Colonna2).TipoCampo Then
                                'Il campo c'è in tutte e due le tabelle
                                Dim r1 = CTabella1.AggiungiRiga(True)
                                r1.Item("nomecampo") = "[" & Colonna1 & "]"
                                r1.Item("valori") = "[" & Colonna2 & "]"
                            End If
                        Next
                    Next
                ' Exports the mapping grid, using the form title, and reports either success or
                ' the export error.
                Case "ESPORTATABELLA"
                    If Not (NT.EsportaGriglia(CTabella1.Griglia, Errore, Me.Text)) Then
                        FM.VisualizzaErrore(Errore.MessaggioErrore)
                    Else
                        FM.VisualizzaConferma(NT.TR("EXPORTDATACOMPLETE"))
                    End If
                ' Opens the new-field dialog locked to the destination table. On success it
                ' refreshes the combo and appends a row targeting the new field with empty
                ' "valori".
                Case "NUOVOCAMPO"
                    CTabella1.VistaGriglia.CloseEditor()
                    CTabella1.VistaGriglia.PostEditor()
                    Dim F As New FCampo
                    F.NomeTabella = _NomeTabellaPadre
                    F.row.Properties.ReadOnly = True
                    F.Text = NT.TR("NEWFIELD")
                    If Not (IsNothing(FM.PaginaOpzioni)) Then
                        F.EditorCampi = FM.PaginaOpzioni.CEditorCampi1
                    End If
                    F.ShowDialog()
                    ' The combo is refreshed before the row is added, so the new target is a valid
                    ' combo entry and the cleanup pass does not blank it.
                    If F.CampoCorretto Then
                        AggiornaElencoCampiTabellaPadre()
                        Dim Riga = CTabella1.TabellaDati.NewRow
                        Riga.Item("gguid") = Guid.NewGuid.ToString
                        Riga.Item("nomecampo") = "[" & F.Campo.NomeCampo & "]"
                        ' With three rows present, the new row gets ind 4. Abbinamenti numbers
                        ' rows from 0.
                        Riga.Item("ind") = CTabella1.TabellaDati.Rows.Count + 1
                        Riga.Item("NN") = False
                        Riga.Item("CC") = 0
                        Riga.Item("valori") = ""
                        CTabella1.TabellaDati.Rows.Add(Riga)
                    End If
                    F.Dispose()

                ' Opens the field editor for the selected destination field. Per the existing
                ' comment, a True result means the field was removed, so the combo is rebuilt and
                ' mappings to it are blanked.
                Case "EDITACAMPO" 'modifico e ELIMINO UN CAMPO

                    CTabella1.VistaGriglia.CloseEditor()
                    CTabella1.VistaGriglia.PostEditor()
                    If IsNothing(CTabella1.RigaAttualeTabella) Then
                        FM.VisualizzaErrore(NT.TR("SELFIELDTOEDIT"))
                        Exit Sub
                    End If
                    ' Both the so_fields lookup and the editor-row selection below use the NPAR
                    ' form of the stored destination name.
                    Dim NomeCampo As String = NT.NPAR(CTabella1.RigaAttualeTabella.Item("nomecampo"))
                    If IsNothing(NomeCampo) Then
                        FM.VisualizzaErrore(NT.TR("SELFIELDTOCREATE"))
                        Exit Sub
                    End If
                    If NomeCampo = "" Then
                        FM.VisualizzaErrore(NT.TR("SELFIELDTOCREATE"))
                        Exit Sub
                    End If

                    Dim DatiCampo As DataTable = NT.Sistema.Tabella("SELECT * from so_fields WHERE tablename='" & Replace(_NomeTabellaPadre, "'", "''") & "' AND fieldname='" & Replace(NomeCampo, "'", "''") & "'")
                    If DatiCampo.Rows.Count = 0 Then
                        FM.VisualizzaErrore(NT.TR("NOPARAMFIELD"))
                        Exit Sub
                    End If
                    Dim F As New FCampo
                    F.Campo = DB.CreaCCampo(DatiCampo.Rows(0))
                    F.Text = F.Campo.NomeTabella & "." & F.Campo.NomeCampo
                    ' The editor row must exist with eli = 0 in CEditorCampi1's table. If none
                    ' matches, indexing (0) throws and the outer Catch reports it.
                    F.Riga = FM.PaginaOpzioni.CEditorCampi1.CTabella3.TabellaDati.Select("tablename='" & _NomeTabellaPadre & "' AND eli =0 AND fieldname='" & NT.NPAR(CTabella1.RigaAttualeTabella.Item("nomecampo")) & "'")(0)
                    F.EditorCampi = FM.PaginaOpzioni.CEditorCampi1
                    F.SimpleButton1.Text = NT.TR("DELETE")
                    F.ShowDialog()
                    If F.CampoCorretto Then 'se è corretto vuol dire che è stato eliminato ed eventualmente dovevo togliere il riferimento nelle altre tabelle
                        AggiornaElencoCampiTabellaPadre()
                    End If
                    F.Dispose()
            End Select
        Catch ex As Exception
            FM.VisualizzaErrore(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Dispatches the source-grid toolbar verbs registered in the NomeTabellaPadre setter. An
    ''' exception in any branch is reported and does not propagate.
    ''' </summary>
    Private Sub CTabella2_EventoBottonePremuto(sender As Object, e As DevExpress.XtraBars.Docking2010.ButtonEventArgs, Verbo As String) Handles CTabella2.EventoBottonePremuto
        Try
            Select Case Verbo
                ' Maps the selected source field into the destination. It tries three steps in
                ' order: append it to an existing row with the same destination name, add a row if
                ' the destination combo already offers that name, or create the field in the
                ' destination table.
                Case "CREACAMPOARRIVO"
                    If IsNothing(CTabella2.RigaAttualeTabella) Then
                        FM.VisualizzaErrore(NT.TR("SELFIELDTOCREATE"))
                        Exit Sub
                    End If
                    ' Names in the source list are stored without brackets, so brackets are added
                    ' below to compare with destination entries.
                    Dim NomeCampo As String = CTabella2.RigaAttualeTabella.Item("nomecampo")
                    If (NomeCampo = "gguid" Or NomeCampo = "gguidp") Then
                        FM.VisualizzaErrore(NT.TR("FIELDALREADYEXIST"))
                        Exit Sub
                    End If
                    ' The source field needs a so_fields row even if it ends up only being
                    ' appended, and its type and label are used if a new destination field is
                    ' created.
                    Dim DatiCampo As DataTable = NT.Sistema.Tabella("SELECT * from so_fields WHERE tablename='" & Replace(_NomeTabellaFiglio, "'", "''") & "' AND fieldname='" & Replace(NomeCampo, "'", "''") & "'")
                    If DatiCampo.Rows.Count = 0 Then
                        FM.VisualizzaErrore(NT.TR("NOPARAMFIELD"))
                        Exit Sub
                    End If
                    'Creo il campo SE già non mappato da un'altra parte
                    Dim CampoGiaInserito As Boolean = False
                    ' Only the first row whose destination is "[name]" is updated.
                    For Each riga As DataRow In CTabella1.TabellaDati.Rows
                        If "[" & NomeCampo & "]" = riga.Item("nomecampo") Then
                            CTabella1.VistaGriglia.BeginDataUpdate()
                            ' The name is appended after a space. For example, "[a]" becomes "[a]
                            ' [qty]" for field qty.
                            riga.Item("valori") = riga.Item("valori") & " [" & NomeCampo & "]"
                            CTabella1.VistaGriglia.EndDataUpdate()
                            CampoGiaInserito = True
                            Exit For
                        End If
                    Next
                    If CampoGiaInserito Then
                        Exit Sub
                    End If
                    CampoGiaInserito = False
                    'Che faccio, lo cerco in mappati?
                    Dim l1 As DevExpress.XtraEditors.Repository.RepositoryItemComboBox = ColonnaPadre.ColumnEdit
                    For Each Elem As String In l1.Items
                        If Elem = "[" & NomeCampo & "]" Then
                            CTabella1.VistaGriglia.BeginDataUpdate()
                            ' AggiungiRiga(False) adds the row through CTabella1. The new row maps
                            ' the name to itself, for example "[qty]" to "[qty]".
                            Dim NR = CTabella1.AggiungiRiga(False)
                            NR.Item("nomecampo") = "[" & NomeCampo & "]"
                            NR.Item("valori") = "[" & NomeCampo & "]"
                            CTabella1.VistaGriglia.EndDataUpdate()
                            CampoGiaInserito = True
                            Exit For
                        End If
                    Next
                    If CampoGiaInserito Then
                        Exit Sub
                    End If

                    'No, quindi lo creo uguale

                    If NT.Sistema.Tabella("SELECT * from so_fields WHERE tablename='" & Replace(_NomeTabellaPadre, "'", "''") & "' AND fieldname='" & Replace(NomeCampo, "'", "''") & "'").Rows.Count > 0 Then
                        FM.VisualizzaErrore(NT.TR("FIELDALREADYEXIST"))
                        Exit Sub
                    End If

                    ' Reached only when the destination table has no so_fields row for this name.
                    ' The destination field is then built like the one in CREACAMPOARRIVO's
                    ' counterpart, from the source definition.
                    Dim C As New CDati.CCampo
                    Dim T1 As CDati.CTabellaDB = DB.CreaCTabellaDB(NT.Sistema, _NomeTabellaPadre)
                    C.NomeCampo = NomeCampo
                    C.NomeTabella = T1.NomeTabella
                    C.TipoCampo = DatiCampo.Rows(0).Item("fieldtype")
                    C.EtichettaCampo = DatiCampo.Rows(0).Item("fieldlabel")
                    C.EtichettaCampo2 = DatiCampo.Rows(0).Item("fieldlabel")
                    C.Larghezza = CDati.CCampo.TipLarghezza.Mezzo
                    C.Editabile = T1.Editabile
                    C.Visualizzabile = T1.Visualizzabile

                    C.Stile.Add("TF", 0)
                    C.Stile.Add("CDT", NT.ColoreTestoCampo.ToArgb)
                    C.Stile.Add("CDS", NT.ColoreSfondoCampo.ToArgb)
                    C.Stile.Add("CCT", NT.ColoreTestoColonna.ToArgb)
                    C.Stile.Add("CCS", NT.ColoreSfondoColonna.ToArgb)
                    C.Stile.Add("CTE", NT.ColoreEtichettaCampo.ToArgb)

                    ' On a save failure the error is reported and no row is added.
                    If Not DB.SalvaCampo(C, NT.Sistema, Errore, False, False, False) Then
                        FM.VisualizzaErrore(Errore.MessaggioErrore)
                        Exit Sub
                    Else
                        ' The sync key uses the destination table, for example "*orders|qty".
                        DB.SalvainSyncBOX(NT.Sistema, "so_fields", "*" & C.NomeTabella & "|" & C.NomeCampo, 0)
                        ' CARICO LA PRIMA TABELLA CON IL CAMPO
                        AggiornaElencoCampiTabellaPadre()
                        ' The combo was refreshed first, so this "[name]" destination is valid and
                        ' survives a later cleanup pass.
                        CTabella1.VistaGriglia.BeginDataUpdate()
                        Dim NR = CTabella1.AggiungiRiga(False)
                        NR.Item("nomecampo") = "[" & NomeCampo & "]"
                        NR.Item("valori") = "[" & NomeCampo & "]"
                        CTabella1.VistaGriglia.EndDataUpdate()
                        FM.PaginaOpzioni.CEditorCampi1.CaricaCampi(Errore)
                    End If
                ' Opens the new-field dialog locked to the source table. On success,
                ' NomeTabellaFiglio is reassigned so the source list includes the new field.
                Case "NUOVOCAMPO"
                    Dim F As New FCampo
                    F.NomeTabella = _NomeTabellaFiglio
                    F.row.Properties.ReadOnly = True
                    F.Text = NT.TR("NEWFIELD")
                    If Not (IsNothing(FM.PaginaOpzioni)) Then
                        F.EditorCampi = FM.PaginaOpzioni.CEditorCampi1
                    End If
                    F.ShowDialog()
                    If F.CampoCorretto Then
                        NomeTabellaFiglio = _NomeTabellaFiglio
                    End If
                    F.Dispose()
                ' Opens the field editor for the selected source field. If it reports a deletion,
                ' every reference to that field and its derived names in the mapping expressions
                ' is replaced with "0", and those names are removed from the source list.
                Case "EDITACAMPO"
                    If IsNothing(CTabella2.RigaAttualeTabella) Then
                        FM.VisualizzaErrore(NT.TR("SELFIELDTOEDIT"))
                        Exit Sub
                    End If

                    ' CStr converts the stored name before quotes are doubled, so the lookup
                    ' matches the source table's so_fields row.
                    Dim DatiCampo As DataTable = NT.Sistema.Tabella("SELECT * from so_fields WHERE tablename='" & Replace(_NomeTabellaFiglio, "'", "''") & "' AND fieldname='" & Replace(CStr(CTabella2.RigaAttualeTabella.Item("nomecampo")), "'", "''") & "'")
                    If DatiCampo.Rows.Count = 0 Then
                        FM.VisualizzaErrore(NT.TR("NOPARAMFIELD"))
                        Exit Sub
                    End If
                    Dim F As New FCampo
                    F.Campo = DB.CreaCCampo(DatiCampo.Rows(0))
                    F.Text = F.Campo.NomeTabella & "." & F.Campo.NomeCampo
                    ' If no editor row matches with eli = 0, indexing (0) throws and the outer
                    ' Catch reports it.
                    F.Riga = FM.PaginaOpzioni.CEditorCampi1.CTabella3.TabellaDati.Select("tablename='" & _NomeTabellaFiglio & "' AND eli =0 AND fieldname='" & CTabella2.RigaAttualeTabella.Item("nomecampo") & "'")(0)
                    F.EditorCampi = FM.PaginaOpzioni.CEditorCampi1

                    ' For example, with NomeCampoPadre "head", the field "head" cannot be deleted
                    ' here while "qty" can. With NomeCampoPadre empty, the delete button is
                    ' disabled for every field.
                    If NomeCampoPadre <> "" And NomeCampoPadre <> CTabella2.RigaAttualeTabella.Item("nomecampo") Then
                        F.SimpleButton1.Text = NT.TR("DELETE")
                    Else
                        F.SimpleButton1.Enabled = False
                        F.SimpleButton1.Appearance.BackColor = Color.Gray
                    End If
                    F.ShowDialog()
                    If F.CampoCorretto Then 'se è corretto vuol dire che è stato eliminato ed eventualmente dovevo togliere il riferimento nelle altre tabelle
                        ' CampoCorretto alone means the dialog succeeded. The reference cleanup
                        ' runs only when CampoEliminato is also set.
                        If F.CampoEliminato Then
                            ' The list starts with the field's own name and adds names derived
                            ' from its type. For example, an Immagine field "photo" gives "photo"
                            ' and "thumb_photo", and a geographic field "pos" gives "pos",
                            ' "dat_pos", "lat_pos" and "lng_pos".
                            Dim l1 As New List(Of String) '| QUESTA LISTA SARÀ L'ELENCO DEI CAMPI DA TOGLIERE DOPO
                            l1.Add(CTabella2.RigaAttualeTabella.Item("nomecampo"))
                            ' The remaining listed types add no derived names.
                            Select Case F.Campo.TipoCampo
                                Case CDati.TipoCampo.Immagine, CDati.TipoCampo.Firma
                                    l1.Add("thumb_" & CTabella2.RigaAttualeTabella.Item("nomecampo"))
                                Case CDati.TipoCampo.File
                                    l1.Add("file_" & CTabella2.RigaAttualeTabella.Item("nomecampo"))
                                Case CDati.TipoCampo.SottoTabella, CDati.TipoCampo.Albero
                                    l1.Add("gguid_" & CTabella2.RigaAttualeTabella.Item("nomecampo"))
                                Case CDati.TipoCampo.PosizioneGeografica
                                    l1.Add("dat_" & CTabella2.RigaAttualeTabella.Item("nomecampo"))
                                    l1.Add("lat_" & CTabella2.RigaAttualeTabella.Item("nomecampo"))
                                    l1.Add("lng_" & CTabella2.RigaAttualeTabella.Item("nomecampo"))
                                Case CDati.TipoCampo.StatoDocumento
                                    l1.Add("dat_" & CTabella2.RigaAttualeTabella.Item("nomecampo"))
                                Case CDati.TipoCampo.NONUSATO
                                Case CDati.TipoCampo.Link
                                Case CDati.TipoCampo.Telefono
                                Case CDati.TipoCampo.ElencoStati
                                Case CDati.TipoCampo.RipartitoreValore
                            End Select
                            'ora datemi il riferimento dei campi nella prima tabella
                            CTabella1.VistaGriglia.BeginDataUpdate()
                            ' Every bracketed occurrence is replaced with "0" in every row. For
                            ' example, "[photo] [x]" becomes "0 [x]", so the OK check no longer
                            ' looks up the removed name.
                            Dim t2 As DataTable = CTabella1.TabellaDati
                            For Each ValoreElem As String In l1
                                For Each r2 As DataRow In t2.Rows
                                    ' An exception raised while processing one row is swallowed,
                                    ' so the remaining rows are still rewritten.
                                    Try
                                        If r2.Item("valori") <> "" Then
                                            r2.Item("valori") = Replace(r2.Item("valori"), "[" & ValoreElem & "]", "0")
                                        End If
                                    Catch ex As Exception
                                    End Try
                                Next
                            Next
                            ' The same table is reassigned to the grid after the in-place edits.
                            CTabella1.TabellaDati = t2
                            CTabella1.VistaGriglia.EndDataUpdate()
                            'ora eliminate i campi all'arrivo perché non sono più validi
                            CTabella2.VistaGriglia.BeginDataUpdate()
                            ' For each name, only the first matching row in the source list is
                            ' marked deleted. Names with no row there are skipped.
                            For Each ValoreElem As String In l1
                                For Each riga As DataRow In CTabella2.TabellaDati.Rows
                                    If riga.Item("nomecampo") = ValoreElem Then
                                        riga.Delete()
                                        Exit For
                                    End If
                                Next
                            Next
                            CTabella2.VistaGriglia.EndDataUpdate()
                        End If
                    End If
                    F.Dispose()
            End Select
        Catch ex As Exception
            FM.VisualizzaErrore(ex.Message)
        End Try
    End Sub

End Class
