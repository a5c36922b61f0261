' Lists the field definitions stored in so_fields in a grid, lets the user edit their labels,
' user-category permissions and layout flags, and writes the changed rows back. CaricaCampi builds
' the grid columns on the first call only, then reloads the rows on every call, adding text
' columns that mirror the numeric category bitmasks. Salva collects the rows flagged NN, passes
' their stored records to NT.SalvaPacchettoRewind before changing anything, then issues one UPDATE
' per row and reloads the base tables. A single button handler routes the duplicate, export,
' parameter, delete and add verbs. The text and bitmask category columns must stay in step, and
' AggiornaCategorieUtenti rebuilds both when the category list changes.
Imports Zenrerex.CPocketSell
Imports DevExpress.XtraBars.Docking2010
Imports DevExpress.XtraEditors.Repository
Imports Zenrerex.CDati
Friend Class CEditorCampi
    Implements IOpzioni
    ''' <summary>
    ''' AggiuntoCampo is raised only through CampoAggiunto. EliminatoCampo is raised only by the
    ''' single-row delete path in CTabella3_EventoBottonePremuto; the multi-row path does not raise
    ''' it.
    ''' </summary>
    Public Event AggiuntoCampo(NomeTabella As String, NomeCampo As String)
    Public Event EliminatoCampo(NomeTabella As String, NomeCampo As String)
    Public EliminaCampi As New List(Of DataRow)

    ''' <summary>
    ''' Mirrors CTabella3.MODATT. Salva sets that flag back to False only when every step of the
    ''' save succeeds, so a failed save leaves the page reported as modified.
    ''' </summary>
    Public ReadOnly Property [MODATT] As Boolean Implements IOpzioni.MODATT
        Get
            If (CTabella3.MODATT) Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property

    ''' <summary>
    ''' Returns False in two cases: when a column cannot be added, with errore as left by
    ''' DB.AggiungiColonnaGriglia, or with E188 for any exception. Later calls, such as those after
    ''' a duplicate or a multi-row delete, skip the column setup and only reload the rows.
    ''' </summary>
    Public Function CaricaCampi(ByRef errore As CErrore) As Boolean
        errore.Reset()
        Me.BackColor = NT.ColoreSfondo
        Try
            With CTabella3
                ' Column setup runs only while the view has no columns, so calling this method
                ' again does not add duplicate columns.
                If (CTabella3.VistaGriglia.Columns.Count = 0) Then
                    'Carico la tabella dei campi
                    .VistaGriglia.OptionsCustomization.AllowColumnMoving = False
                    .VistaGriglia.OptionsCustomization.AllowColumnResizing = False
                    .VistaGriglia.OptionsView.ColumnAutoWidth = False
                    .VisualizzaBottone(CTabella.TipoBottone.Aggiungi) = True
                    .VisualizzaBottone(CTabella.TipoBottone.Elimina) = True
                    CTabella3(CTabella.TipoBottone.Aggiungi) = True
                    CTabella3(CTabella.TipoBottone.Elimina) = True
                    .VisualizzaBottone(CTabella.TipoBottone.Su) = False
                    .VisualizzaBottone(CTabella.TipoBottone.Giu) = False
                    .SelezioneMultipla = True
                    ' The verbs "PARAMETRI", "DUPLICA" and "ESPORTACAMPO" are the strings matched
                    ' in the Select Case of CTabella3_EventoBottonePremuto. Renaming one here
                    ' without renaming it there leaves that button doing nothing.
                    .AggiungiBottone(NT.TR("FIELDPARAMETER"), "PARAMETRI", My.Resources.Resources.penna16)
                    .AggiungiBottone(NT.TR("DUPLICATE"), "DUPLICA", My.Resources.Resources.duplicate16)
                    .AggiungiBottone(NT.TR("EXPORTFIELD"), "ESPORTACAMPO", My.Resources.Resources.esporta16)
                    .VisualizzaBottoniSettaggi = True
                    .VisualizzaBottoneTabella = False
                    .VisualizzaBottoneGuida = True
                    .VisualizzaBottoneVideo = True
                    ' Every column follows the same pattern. A Nothing result makes the method
                    ' return False at once, and errore is left as the call set it.
                    Dim col = DB.AggiungiColonnaGriglia(NT.Sistema, CTabella3.VistaGriglia, CTabella3, New CDati.CCampo(CDati.TipoCampo.NumeroIntero, "ind", NT.TR("INDEX"), 50, Color.White, Color.SteelBlue), False, errore, False)
                    If IsNothing(col) Then Return False
                    col.OptionsColumn.FixedWidth = True
                    col.ToolTip = ""
                    col = DB.AggiungiColonnaGriglia(NT.Sistema, CTabella3.VistaGriglia, CTabella3, New CDati.CCampo(CDati.TipoCampo.Testo, "tablename", NT.TR("TABLENAME"), 150, NT.ColoreTestoColonna, NT.ColoreDisattivatoCampo), False, errore, False)
                    If IsNothing(col) Then Return False
                    col.ToolTip = ""
                    col = DB.AggiungiColonnaGriglia(NT.Sistema, CTabella3.VistaGriglia, CTabella3, New CDati.CCampo(CDati.TipoCampo.Testo, "fieldname", NT.TR("FIELDNAME"), 150, NT.ColoreTestoColonna, NT.ColoreDisattivatoCampo), False, errore, False)
                    If IsNothing(col) Then Return False
                    col.ToolTip = ""
                    col = DB.AggiungiColonnaGriglia(NT.Sistema, CTabella3.VistaGriglia, CTabella3, New CDati.CCampo(CDati.TipoCampo.Testo, "tcampo", NT.TR("FIELDTYPE"), 150, NT.ColoreTestoColonna, NT.ColoreDisattivatoCampo), False, errore, False)
                    If IsNothing(col) Then Return False
                    col.OptionsColumn.FixedWidth = True
                    col.ToolTip = ""
                    col = DB.AggiungiColonnaGriglia(NT.Sistema, CTabella3.VistaGriglia, CTabella3, New CDati.CCampo(CDati.TipoCampo.Testo, "fieldlabel", NT.TR("LABEL"), 150, NT.ColoreTestoColonna, NT.ColoreSfondoColonna), True, errore, False)
                    If IsNothing(col) Then Return False
                    col.OptionsColumn.FixedWidth = True
                    col.ToolTip = ""
                    col = DB.AggiungiColonnaGriglia(NT.Sistema, CTabella3.VistaGriglia, CTabella3, New CDati.CCampo(CDati.TipoCampo.Testo, "fieldlabel2", NT.TR("LABELCOLUMN"), 150, NT.ColoreTestoColonna, NT.ColoreSfondoColonna), True, errore, False)
                    If IsNothing(col) Then Return False
                    col.OptionsColumn.FixedWidth = True
                    col.ToolTip = ""
                    ' The three category columns bind to the string columns tvisualizzabile,
                    ' teliminabile and teditabile that are added to the data below, not to the
                    ' numeric displayable, eliminable and editable values. Salva converts the
                    ' strings back into bitmasks.
                    col = DB.AggiungiColonnaGriglia(NT.Sistema, CTabella3.VistaGriglia, CTabella3, New CDati.CCampo(CDati.TipoCampo.CategorieUtenti, "tvisualizzabile", NT.TR("DISPLAYABLE"), 150, NT.ColoreTestoColonna, NT.ColoreSfondoColonna), True, errore, False)
                    If IsNothing(col) Then Return False
                    col.OptionsColumn.FixedWidth = True
                    col.ToolTip = ""
                    ' The teliminabile column is shown only to SuperU. Its string is still
                    ' computed for every row, and Salva still writes it back.
                    If NT.SuperU Then
                        col = DB.AggiungiColonnaGriglia(NT.Sistema, CTabella3.VistaGriglia, CTabella3, New CDati.CCampo(CDati.TipoCampo.CategorieUtenti, "teliminabile", NT.TR("ELIMINATED"), 150, NT.ColoreTestoColonna, NT.ColoreSfondoColonna), True, errore, False)
                        If IsNothing(col) Then Return False
                        col.OptionsColumn.FixedWidth = True
                        col.ToolTip = ""
                    End If
                    col = DB.AggiungiColonnaGriglia(NT.Sistema, CTabella3.VistaGriglia, CTabella3, New CDati.CCampo(CDati.TipoCampo.CategorieUtenti, "teditabile", NT.TR("EDITABLE"), 150, NT.ColoreTestoColonna, NT.ColoreSfondoColonna), True, errore, False)
                    If IsNothing(col) Then Return False
                    col.OptionsColumn.FixedWidth = True
                    col.ToolTip = ""
                    col = DB.AggiungiColonnaGriglia(NT.Sistema, CTabella3.VistaGriglia, CTabella3, New CDati.CCampo(CDati.TipoCampo.Check, "obligatory", NT.TR("OBB"), 50, NT.ColoreTestoColonna, NT.ColoreSfondoColonna), True, errore, False)
                    If IsNothing(col) Then Return False
                    col.OptionsColumn.FixedWidth = True
                    col.ToolTip = ""
                    ' The panel, panelindex and viewcolumn columns are visible only to SuperU.
                    ' Salva still writes all three for every changed row, using the values as
                    ' loaded when they were not edited.
                    If NT.SuperU Then
                        col = DB.AggiungiColonnaGriglia(NT.Sistema, CTabella3.VistaGriglia, CTabella3, New CDati.CCampo(CDati.TipoCampo.Testo, "panel", NT.TR("PANEL"), 150, NT.ColoreTestoColonna, NT.ColoreSfondoColonna), True, errore, False)
                        If IsNothing(col) Then Return False
                        col.OptionsColumn.FixedWidth = True
                        col.ToolTip = ""
                        col = DB.AggiungiColonnaGriglia(NT.Sistema, CTabella3.VistaGriglia, CTabella3, New CDati.CCampo(CDati.TipoCampo.NumeroIntero, "panelindex", NT.TR("PANELINDEX"), 50, NT.ColoreTestoColonna, NT.ColoreSfondoColonna), True, errore, False)
                        If IsNothing(col) Then Return False
                        col.OptionsColumn.FixedWidth = True
                        col.ToolTip = ""
                        col = DB.AggiungiColonnaGriglia(NT.Sistema, CTabella3.VistaGriglia, CTabella3, New CDati.CCampo(CDati.TipoCampo.Check, "viewcolumn", NT.TR("VISCOL"), 50, NT.ColoreTestoColonna, NT.ColoreSfondoColonna), True, errore, False)
                        If IsNothing(col) Then Return False
                        col.OptionsColumn.FixedWidth = True
                        col.ToolTip = ""
                    End If
                    If NT.Sistema.OpzioniAdmin Then
                        col = DB.AggiungiColonnaGriglia(NT.Sistema, CTabella3.VistaGriglia, CTabella3, New CDati.CCampo(CDati.TipoCampo.Check, "ofsystem", NT.TR("FIELDDONE"), 50, NT.ColoreTestoColonna, NT.ColoreSfondoColonna), True, errore, False)
                        If IsNothing(col) Then Return False
                        col.OptionsColumn.FixedWidth = True
                        col.ToolTip = ""
                    End If
                End If
                ' The new DataTable is replaced at once by the query result. The ORDER BY on ind,
                ' then tablename, then fieldname fixes the row order shown in the grid.
                Dim TDati As New DataTable
                TDati = NT.Sistema.Tabella("SELECT * FROM so_fields ORDER BY ind,tablename,fieldname")

                ' These four String columns do not exist in so_fields. tcampo holds the type name
                ' and the other three hold the category text, which is why Salva builds its UPDATE
                ' from named columns and not from the row's whole column set.
                Dim dc = New DataColumn()
                dc.ColumnName = "tcampo" : dc.DataType = Type.GetType("System.String")
                TDati.Columns.Add(dc)

                dc = New DataColumn()
                dc.ColumnName = "tvisualizzabile" : dc.DataType = Type.GetType("System.String")
                TDati.Columns.Add(dc)

                dc = New DataColumn()
                dc.ColumnName = "teliminabile" : dc.DataType = Type.GetType("System.String")
                TDati.Columns.Add(dc)

                dc = New DataColumn()
                dc.ColumnName = "teditabile" : dc.DataType = Type.GetType("System.String")
                TDati.Columns.Add(dc)
                ' DB.CreaColonneBase is called after the extra columns are added and before TDati
                ' is cloned, so the clone TV also carries any columns it adds.
                DB.CreaColonneBase(TDati)
                ' Inverso maps each type code (element 0 of an entry's array) back to its key, so
                ' a stored fieldtype number is displayed as its name. For example, an entry "X"
                ' whose array starts with 7 gives Inverso(7) = "X". Two entries with the same code
                ' would make Add throw, which is reported as E188.
                Dim ListaTipoCampi As Dictionary(Of String, Object()) = DB.ElencoTipoCampi(True)
                Dim Inverso As New Dictionary(Of Integer, String)
                Dim keys = New List(Of String)(ListaTipoCampi.Keys)
                For Each cc In keys
                    Inverso.Add(ListaTipoCampi(cc)(0), cc)
                Next
                ' Clone copies only the schema. The loop copies every row whose table name does
                ' not start with "so_" or "lo_". For example, "so_fields" and "lo_abc" are dropped
                ' and "customers" is kept.
                Dim TV = TDati.Clone
                TV.Rows.Clear()
                For Each Ra As DataRow In TDati.Rows
                    If Ra.RowState <> DataRowState.Deleted Then
                        If (Mid(Ra.Item("tablename"), 1, 3) <> "so_" And Mid(Ra.Item("tablename"), 1, 3) <> "lo_") Then
                            Dim Rg = TV.NewRow()
                            Rg.ItemArray = Ra.ItemArray
                            TV.Rows.Add(Rg)
                        End If
                    End If
                Next
                For Each Riga As DataRow In TV.Rows
                    If Riga.RowState <> DataRowState.Deleted Then
                        ' If a stored fieldtype has no entry in Inverso, the indexer throws. The
                        ' exception becomes E188, and the grid keeps the data it already had
                        ' because TabellaDati is assigned only at the end.
                        Dim Tipo As Integer = Riga.Item("fieldtype")
                        Riga.Item("tcampo") = Inverso(Tipo)
                        Riga.Item("tvisualizzabile") = DB.GeneraStringaCategorieUtenti(NT.Sistema, Riga.Item("displayable"))
                        Riga.Item("teliminabile") = DB.GeneraStringaCategorieUtenti(NT.Sistema, Riga.Item("eliminable"))
                        Riga.Item("teditabile") = DB.GeneraStringaCategorieUtenti(NT.Sistema, Riga.Item("editable"))
                        ' Rows with a nonzero eli get CC = 1. Salva resets CC to 0 once a row is
                        ' saved.
                        If Riga.Item("eli") <> 0 Then
                            Riga.Item("CC") = 1
                        End If
                    End If
                Next
                ' Assigning a new table discards any NN flags on the rows the grid showed before,
                ' so calling this before Salva loses unsaved edits.
                CTabella3.TabellaDati = TV
            End With
        Catch ex As Exception
            errore.CodiceErrore = "E188" : errore.MessaggioErrore = ex.Message : Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Returns False on the first failure. errore holds the code from EseguiSQL, from
    ''' AggiornaEtichetteSchemiMobili, from CaricaTabelleBase, or E189 for an exception.
    ''' </summary>
    Public Function Salva(ByRef errore As CErrore) As Boolean Implements IOpzioni.Salva
        ' Returns False on the first failing step. Rows already updated before a failure stay
        ' written and have their NN flag cleared.
        errore.Reset()
        Try
            ' CloseEditor and PostEditor commit an in-progress cell edit into the DataRow. Without
            ' them, that edit's NN flag would be missing when the rows are read below.
            CTabella3.VistaGriglia.CloseEditor()
            CTabella3.VistaGriglia.PostEditor()
            Dim refresh As Boolean = False
            ' The grid's DataSource is the TV table assigned in CaricaCampi.
            Dim D As DataTable = CTabella3.Griglia.DataSource
            Dim RigheModificate As New List(Of String) 'Lista delle righe da salvare
            For Each R As DataRow In D.Rows
                If R.RowState <> DataRowState.Deleted Then
                    If R.Item("NN") = True Then
                        RigheModificate.Add(R.Item("gguid"))
                    End If
                End If
            Next
            ' The snapshot re-reads so_fields, so each record holds the values stored before the
            ' UPDATEs below, not the grid edits. It is passed on before any row is changed. Each
            ' record maps every so_fields column name to the DB.ControllaNull result for that
            ' column.
            If RigheModificate.Count > 0 Then
                'Salvo i campi
                Dim TestoVolante = ""
                Dim pacchetto As New Dictionary(Of String, Object)
                pacchetto.Add("fields", New List(Of Object))
                Dim tt As DataTable = NT.Sistema.Tabella("SELECT * FROM so_fields")
                For Each RigaTabella As DataRow In tt.Rows
                    If RigheModificate.Contains(RigaTabella("gguid")) Then
                        ' TestoVolante gathers "table-field," for each row. For example,
                        ' "customers-name,orders-total," loses its trailing comma on the next step
                        ' and becomes "customers-name,orders-total".
                        TestoVolante = TestoVolante & RigaTabella("tablename") & "-" & RigaTabella("fieldname") & ","
                        Dim recordSalvato As New Dictionary(Of String, Object)
                        Dim RecordValore As Object
                        For Each ColonnaTabella As DataColumn In tt.Columns
                            RecordValore = DB.ControllaNull(ColonnaTabella, RigaTabella(ColonnaTabella.ColumnName))
                            recordSalvato.Add(ColonnaTabella.ColumnName, RecordValore)
                        Next
                        pacchetto("fields").Add(recordSalvato)
                    End If
                Next
                TestoVolante = Mid(TestoVolante, 1, Len(TestoVolante) - 1)
                NT.SalvaPacchettoRewind(NT.Sistema, pacchetto, NT.TR("MODIFYFIELD2") & " (" & TestoVolante & ")", errore)
            End If

            'E salvo il resto come sempre
            Dim T As String = ""
            For Each R As DataRow In D.Rows
                If R.RowState <> DataRowState.Deleted Then
                    If R.Item("NN") = True Then
                        ' A changed row of the table "info" sets refresh, which later makes
                        ' FM.PaginaOpzioni.GeneraInfo run after the base tables are reloaded.
                        If R.Item("tablename") = "info" Then refresh = True
                        ' The tid value is stamped into the DataRow and into the UPDATE, so the
                        ' grid and so_fields hold the same value.
                        R.Item("tid") = NT.NTID
                        T = "UPDATE so_fields SET tid=" & R.Item("tid") & ","
                        T = T & "eli=" & R.Item("eli").ToString & ","
                        T = T & "arc=" & R.Item("arc").ToString & ","
                        T = T & "ind=" & R.Item("ind").ToString & ","
                        T = T & "fieldtype=" & R.Item("fieldtype").ToString & ","
                        ' Single quotes in text values are doubled before quoting. For example,
                        ' the label O'Brien is written as 'O''Brien'.
                        T = T & "ut='" & Replace(NT.Sistema.NomeUtente, "'", "''") & "',"
                        ' The bitmask written here is generated from the text columns, so category
                        ' edits made through the grid reach the database. The numeric columns in
                        ' the DataRow itself are not updated here.
                        T = T & "displayable=" & DB.GeneraBitWiseCategorieUtenti(NT.Sistema, R.Item("tvisualizzabile")) & ","
                        T = T & "eliminable=" & DB.GeneraBitWiseCategorieUtenti(NT.Sistema, R.Item("teliminabile")) & ","
                        T = T & "editable=" & DB.GeneraBitWiseCategorieUtenti(NT.Sistema, R.Item("teditabile")) & ","
                        T = T & "fieldlabel='" & Replace(R.Item("fieldlabel"), "'", "''") & "',"
                        T = T & "fieldlabel2='" & Replace(R.Item("fieldlabel2"), "'", "''") & "',"
                        T = T & "panel='" & Replace(R.Item("panel"), "'", "''") & "',"
                        T = T & "param='" & Replace(R.Item("param"), "'", "''") & "',"
                        T = T & "style='" & Replace(R.Item("style"), "'", "''") & "',"
                        T = T & "expression='" & Replace(R.Item("expression"), "'", "''") & "',"
                        T = T & "panelindex=" & R.Item("panelindex") & ","
                        T = T & "ofsystem=" & R.Item("ofsystem") & ","
                        T = T & "obligatory=" & R.Item("obligatory") & ","
                        T = T & "viewcolumn=" & R.Item("viewcolumn") & " WHERE gguid='" & R.Item("gguid") & "'"
                        ' When an UPDATE fails, the method returns at once. Rows after the failing
                        ' one keep NN = True, so a later Salva attempts them again.
                        If Not NT.Sistema.EseguiSQL(T, errore, "272", False) Then Return False
                        ' Each updated row is queued for sync under its gguid as a modification.
                        DB.SalvainSyncBOX(NT.Sistema, "so_fields", R.Item("gguid"), CSincro.TipoOperazione.Modifica)
                        ' NN and CC are cleared only after the UPDATE succeeds.
                        R.Item("NN") = False
                        R.Item("CC") = 0
                        ' The labels are passed on per row after the row is saved. A failure here
                        ' returns False, but the row's UPDATE and its cleared NN flag remain.
                        If Not DB.AggiornaEtichetteSchemiMobili(NT.Sistema, R.Item("tablename"), R.Item("fieldname"), R.Item("fieldlabel"), R.Item("fieldlabel2"), errore) Then Return False
                    End If
                End If
            Next

            ' The cached collections are cleared before DB.CaricaTabelleBase runs, so the reload
            ' does not start from the old contents.
            EliminaCampi.Clear()
            DB.SottoTabelle.Clear()
            DB.BoxAlbero.Clear()
            DB.BoxData.Clear()
            If Not DB.CaricaTabelleBase(NT.Sistema, errore) Then Return False
            If refresh And Not IsNothing(FM.PaginaOpzioni) Then FM.PaginaOpzioni.GeneraInfo()
            CTabella3.MODATT = False
        Catch ex As Exception
            errore.CodiceErrore = "E189" : errore.MessaggioErrore = ex.Message : Return False
        End Try
        Return True
    End Function


    ''' <summary>
    ''' While FM.MenuAperti is set, every verb is refused with a message. Any exception raised by a
    ''' verb is shown by the Catch at the end, and the grid is not reloaded.
    ''' </summary>
    Private Sub CTabella3_EventoBottonePremuto(sender As Object, e As ButtonEventArgs, Verbo As String) Handles CTabella3.EventoBottonePremuto
        Try
            If Not IsNothing(FM.MenuAperti) Then
                FM.VisualizzaErrore(NT.TR("CLOSECARDFORFIELDM")) : Exit Sub
            End If
            Select Case Verbo
                ' A focused row must exist, but the copy uses every selected row crossed with
                ' every selected target table. For example, 2 fields and 3 tables give 6
                ' DB.SalvaCampo calls.
                Case "DUPLICA"
                    CTabella3.VistaGriglia.CloseEditForm()
                    CTabella3.VistaGriglia.PostEditor()
                    Dim RCampo As DataRow = CTabella3.VistaGriglia.GetDataRow(CTabella3.VistaGriglia.FocusedRowHandle)
                    If IsNothing(RCampo) Then FM.VisualizzaErrore(NT.TR("SELECTFIELDTODUP")) : Exit Sub
                    Dim Finestra As New FSceltaSuTabella
                    Finestra.Text = NT.TR("SELECTTABLE")
                    Finestra.CTabella1.VisualizzaBottoni = False
                    Finestra.CTabella1.VisualizzaBottoniSettaggi = False
                    Finestra.SelezioneSingola = False
                    Dim colT = DB.AggiungiColonnaGriglia(NT.Sistema, Finestra.CTabella1.VistaGriglia, Finestra.CTabella1, New CCampo(TipoCampo.Testo, "tablename", NT.TR("TABLE"), 60, NT.ColoreTestoColonna, NT.ColoreSfondoColonna), False, Errore, False)
                    colT.OptionsColumn.FixedWidth = True
                    ' The pattern 'so[_]%' brackets the underscore so it matches literally rather
                    ' than as a single-character wildcard. The list leaves out tables with eli
                    ' other than 0 and the focused row's own table.
                    Finestra.CTabella1.TabellaDati = NT.Sistema.Tabella("SELECT * FROM so_tables WHERE tablename NOT LIKE 'so[_]%' AND eli=0 AND tablename <>'" & RCampo.Item("tablename") & "' ORDER BY tablename")
                    Finestra.ShowDialog()
                    ' Closing the dialog with X leaves everything unchanged.
                    If Finestra.ChiusoConX Then Exit Sub
                    Dim AggiornaMaschera = False
                    For Each RTabella In Finestra.CTabella1.RigheSelezionate
                        For Each RCompoDaDup In CTabella3.RigheSelezionate
                            Dim fi As New CCampo(RCompoDaDup.Item("fieldname"), RTabella.Item("tablename"), RCompoDaDup.Item("fieldtype"))
                            ' If DB.SalvaCampo returns False for a pair, that pair is skipped and
                            ' the loop continues. On success, the new row, found by tablename and
                            ' fieldname, receives the source's attributes with ofsystem forced to
                            ' 0. The permissions come from the numeric columns as loaded, so
                            ' unsaved edits in the text category columns are not copied.
                            If DB.SalvaCampo(fi, NT.Sistema, Errore, False, False, False) Then
                                Dim TestoSql As String = "UPDATE so_fields SET tid=" & NT.NTID & ","
                                TestoSql = TestoSql & "displayable=" & RCompoDaDup("displayable") & ","
                                TestoSql = TestoSql & "eliminable=" & RCompoDaDup("eliminable") & ","
                                TestoSql = TestoSql & "editable=" & RCompoDaDup("editable") & ","
                                TestoSql = TestoSql & "fieldlabel='" & NT.CONVAP(RCompoDaDup("fieldlabel")) & "',"
                                TestoSql = TestoSql & "viewcolumn=" & RCompoDaDup("viewcolumn") & ","
                                TestoSql = TestoSql & "columnwidth=" & RCompoDaDup("columnwidth") & ","
                                TestoSql = TestoSql & "obligatory=" & RCompoDaDup("obligatory") & ","
                                TestoSql = TestoSql & "param='" & NT.CONVAP(RCompoDaDup("param")) & "',"
                                TestoSql = TestoSql & "ofsystem=" & "0" & ","
                                TestoSql = TestoSql & "expression='" & NT.CONVAP(RCompoDaDup("expression")) & "',"
                                TestoSql = TestoSql & "style='" & NT.CONVAP(RCompoDaDup("style")) & "',"
                                TestoSql = TestoSql & "panel='" & NT.CONVAP(RCompoDaDup("panel")) & "',"
                                TestoSql = TestoSql & "panelindex=" & RCompoDaDup("panelindex") & ","
                                TestoSql = TestoSql & "fieldlabel2='" & NT.CONVAP(RCompoDaDup("fieldlabel2")) & "',"
                                TestoSql = TestoSql & "columnindex=" & RCompoDaDup("columnindex") & " WHERE tablename='" & RTabella("tablename") & "' AND fieldname='" & RCompoDaDup("fieldname") & "'"
                                If Not NT.Sistema.EseguiSQL(TestoSql, Errore, "82", False) Then
                                    FM.VisualizzaErrore(Errore.MessaggioErrore) : Exit Sub
                                Else
                                    ' The sync key is built as "*table|field" instead of a gguid,
                                    ' because the new row's gguid is not read here.
                                    DB.SalvainSyncBOX(NT.Sistema, "so_fields", "*" & RTabella("tablename") & "|" & RCompoDaDup("fieldname"), CSincro.TipoOperazione.Modifica)
                                    ' DB column refresh runs only for fields with viewcolumn set
                                    ' whose type is not Separatore, Pulsante or Html. AndAlso
                                    ' skips FM.AggiornaColonne when that condition is False.
                                    If (RCompoDaDup("viewcolumn") <> 0 And RCompoDaDup("fieldtype") <> TipoCampo.Separatore And RCompoDaDup("fieldtype") <> TipoCampo.Pulsante And RCompoDaDup("fieldtype") <> TipoCampo.Html) AndAlso Not FM.AggiornaColonne(RTabella("tablename"), RCompoDaDup("fieldname"), False, Errore) Then
                                        FM.VisualizzaErrore(Errore.MessaggioErrore) : Exit Sub
                                    End If
                                    AggiornaMaschera = True
                                End If
                            End If
                        Next
                    Next
                    ' The grid is reloaded and a sync runs only when at least one copy succeeded.
                    If AggiornaMaschera Then
                        CaricaCampi(Errore)
                        FM.SincronizzaSilenzioso()
                        FM.VisualizzaConferma(NT.TR("DUPLICATEOK"))
                    End If
                ' With one selected row, the suggested file name is "table-field". With several,
                ' it is the system name plus "_" and the FIELDS text. With none selected, the name
                ' is left empty.
                Case "ESPORTACAMPO"
                    'Esporto il campo che ho selezionato
                    CTabella3.VistaGriglia.CloseEditForm()
                    CTabella3.VistaGriglia.PostEditor()
                    Dim RCampo As DataRow = CTabella3.VistaGriglia.GetDataRow(CTabella3.VistaGriglia.FocusedRowHandle)
                    If IsNothing(RCampo) Then FM.VisualizzaErrore(NT.TR("SELECTFIELDTOEXPORT")) : Exit Sub
                    Dim Rs As DialogResult
                    Dim Finestra As New SaveFileDialog
                    Finestra.Filter = Replace(NT.TR("FILETYPE2"), "*n*", EstensionePacchetto)
                    Finestra.Title = NT.TR("NAMEFILEEXPORT")
                    Finestra.CheckPathExists = True
                    If CTabella3.RigheSelezionate.Count = 1 Then
                        Finestra.FileName = NT.RimpiazzaCaratteriVietati(RCampo.Item("tablename") & "-" & RCampo.Item("fieldname"))
                    ElseIf CTabella3.RigheSelezionate.Count > 1 Then
                        Finestra.FileName = NT.RimpiazzaCaratteriVietati(NT.Sistema.NomeSistema) & "_" & NT.TR("FIELDS")
                    End If
                    Rs = Finestra.ShowDialog
                    ' An empty file name or any result other than OK cancels the export before any
                    ' data is read.
                    If (Finestra.FileName = "" Or Not Rs = DialogResult.OK) Then Exit Sub
                    Dim FilePacchetto = Finestra.FileName
                    'Arrivato qui devo prendere i miei campi e costruire il pacchetto (da convertire in file):
                    Dim CDatiSinc As New CSincro
                    Dim ArrivoDati As New Dictionary(Of String, Object)
                    For Each RigaCampo In CTabella3.RigheSelezionate
                        Dim Raccoglitore = CDatiSinc.EstraiCampo(NT.Sistema, RigaCampo("tablename"), RigaCampo("fieldname"), Errore)
                        If IsNothing(Raccoglitore) Then FM.VisualizzaErrore(Errore.MessaggioErrore) : Exit Sub
                        Dim Chiavi As New List(Of String)(Raccoglitore.Keys)
                        For Each Ck In Chiavi
                            If Not ArrivoDati.ContainsKey(Ck) Then ArrivoDati.Add(Ck, New List(Of Object))
                            For Each rR In Raccoglitore(Ck)
                                ArrivoDati(Ck).add(rR)
                            Next
                        Next
                    Next
                    'Aggiungo le informazioni aziendali e controlli vari
                    Dim Infos As New Dictionary(Of String, Object)
                    Infos.Add("SSEED", SuperSEME)
                    Infos.Add("TEMPLATE", 0)
                    Infos.Add("SEED", NT.Sistema.Seme)
                    ' "data" is added after the merge. If an extracted dictionary already had a
                    ' "data" key, Add throws and the Catch shows the message.
                    ArrivoDati.Add("data", Infos)
                    If Not NT.SalvaPacchetto(FilePacchetto, ArrivoDati, Errore, Nothing) Then
                        FM.VisualizzaErrore(Errore.MessaggioErrore) : Exit Sub
                    End If
                    FM.VisualizzaConferma(NT.TR("EXPORTSUCCESS"))
                ' Only the focused row is opened, even when several rows are selected.
                Case "PARAMETRI"
                    Dim RCampo As DataRow = CTabella3.VistaGriglia.GetDataRow(CTabella3.VistaGriglia.FocusedRowHandle)
                    If IsNothing(RCampo) Then FM.VisualizzaErrore(NT.TR("SELFIELDTOEDIT")) : Exit Sub
                    ApriParametriCampo(RCampo)
                ' One selected row goes through DB.PreEliminaCampo and is removed from the grid
                ' directly. Several rows need a confirmation and are then checked and deleted one
                ' by one. That loop stops at the first failure, with earlier fields already
                ' deleted and CaricaCampi not reached.
                Case "ELIMINA"
                    Dim RCampo As DataRow = CTabella3.VistaGriglia.GetDataRow(CTabella3.VistaGriglia.FocusedRowHandle)
                    If IsNothing(RCampo) Then FM.VisualizzaErrore(NT.TR("SELFIELDTOEDIT")) : Exit Sub
                    If CTabella3.RigheSelezionate.Count = 1 Then
                        CTabella3.VistaGriglia.CloseEditor()
                        CTabella3.VistaGriglia.PostEditor()
                        Dim Tabella As String = RCampo.Item("tablename")
                        Dim NomeCampo As String = RCampo.Item("fieldname")
                        If Not DB.PreEliminaCampo(NT.Sistema, RCampo, Errore) Then FM.VisualizzaErrore(Errore.MessaggioErrore) : Exit Sub
                        ' The deletion sits between BeginDataUpdate and EndDataUpdate, so the view
                        ' refreshes once instead of reacting to the row change mid-update.
                        CTabella3.VistaGriglia.BeginDataUpdate()
                        RCampo.Delete()
                        CTabella3.VistaGriglia.EndDataUpdate()
                        DB.CaricaTabelleBase(NT.Sistema, Errore)
                        FM.SincronizzaSilenzioso()
                        RaiseEvent EliminatoCampo(Tabella, NomeCampo)
                    Else
                        If NT.CBOX(NT.TR("DELFIELDS"), FMessaggio.TipoPulsanti.SINO, FMessaggio.TipoIcona.Domanda, "OK") = FMessaggio.TipoMessaggio.No Then Exit Sub
                        For Each RCampo In CTabella3.RigheSelezionate
                            Dim Dip As New List(Of Object)
                            If Not DB.IsCampoEliminabile(NT.Sistema, RCampo("tablename"), RCampo("fieldname"), True, Dip, Errore, True) Then FM.VisualizzaErrore(Errore.MessaggioErrore) : Exit Sub
                            If Not DB.EliminaCampo(NT.Sistema, RCampo("tablename"), RCampo("fieldname"), RCampo("fieldtype"), Dip, Errore) Then FM.VisualizzaErrore(Errore.MessaggioErrore) : Exit Sub
                        Next
                        CaricaCampi(Errore)
                        DB.CaricaTabelleBase(NT.Sistema, Errore)
                        FM.SincronizzaSilenzioso()
                    End If
                ' The focused row, if any, pre-fills the dialog's table value. Me is passed as
                ' EditorCampi so the dialog has this editor at hand, for example to call
                ' CampoAggiunto.
                Case "AGGIUNGI"
                    Dim RCampo As DataRow = CTabella3.VistaGriglia.GetDataRow(CTabella3.VistaGriglia.FocusedRowHandle)
                    Dim Finestra As New FCampo
                    Finestra.Text = NT.TR("NEWFIELD")
                    Finestra.EditorCampi = Me
                    If Not IsNothing(RCampo) Then Finestra.row.Properties.Value = RCampo.Item("tablename")
                    Finestra.ShowDialog()
            End Select
        Catch ex As Exception
            FM.VisualizzaErrore(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The dialog gets a CCampo built from the row, a title in the form "table.field", and the
    ''' DataRow itself. ShowDialog blocks until the dialog closes.
    ''' </summary>
    Private Sub ApriParametriCampo(ByVal Riga As DataRow)
        Dim FinestraCampi As New FCampo
        FinestraCampi.Campo = DB.CreaCCampo(Riga)
        FinestraCampi.Text = FinestraCampi.Campo.NomeTabella & "." & FinestraCampi.Campo.NomeCampo
        FinestraCampi.Riga = Riga
        FinestraCampi.EditorCampi = Me
        FinestraCampi.SimpleButton1.Text = NT.TR("DELETE")
        FinestraCampi.ShowDialog()
        If FinestraCampi.CampoCorretto Then
        End If
    End Sub
    ''' <summary>
    ''' A double click opens the same dialog as PARAMETRI, but it skips the FM.MenuAperti check done
    ''' in the button handler.
    ''' </summary>
    Private Sub CTabella3_DoppioClickRiga(Sender As CTabella, Riga As DataRow) Handles CTabella3.DoppioClickRiga
        If IsNothing(Riga) Then FM.VisualizzaErrore(NT.TR("SELFIELDTOEDIT")) : Exit Sub
        ApriParametriCampo(Riga)
    End Sub

    ''' <summary>
    ''' Works in three ordered passes. First, the text columns are turned into bitmasks while the
    ''' old category names still resolve. Next, each checked combo tagged "##categorieutenti##" is
    ''' refilled from the current categories. Last, the text is regenerated from the bitmasks, and
    ''' NN is set where the text changed so Salva writes those rows. Returns E190 on an exception.
    ''' </summary>
    Public Function AggiornaCategorieUtenti(ByRef errore As CErrore) As Boolean
        errore.Reset()
        CTabella3.VistaGriglia.CloseEditor()
        CTabella3.VistaGriglia.PostEditor()
        Try
            CTabella3.VistaGriglia.BeginDataUpdate()
            For Each R As DataRow In CTabella3.TabellaDati.Rows
                R("displayable") = DB.GeneraBitWiseCategorieUtenti(NT.Sistema, R("tvisualizzabile"))
                R("eliminable") = DB.GeneraBitWiseCategorieUtenti(NT.Sistema, R("teliminabile"))
                R("editable") = DB.GeneraBitWiseCategorieUtenti(NT.Sistema, R("teditabile"))
            Next
            For Each Colonna In CTabella3.VistaGriglia.GridControl.RepositoryItems
                If TypeOf (Colonna) Is RepositoryItemCheckedComboBoxEdit Then
                    Dim rcb As RepositoryItemCheckedComboBoxEdit = CType(Colonna, RepositoryItemCheckedComboBoxEdit)
                    If rcb.Tag = "##categorieutenti##" Then
                        rcb.Items.Clear()
                        For Each Cu In NT.Sistema.CategorieUtenti
                            rcb.Items.Add(Cu.NomeCategoria)
                        Next
                    End If
                End If
            Next
            For Each R As DataRow In CTabella3.TabellaDati.Rows
                Dim TestoVal = DB.GeneraStringaCategorieUtenti(NT.Sistema, R("displayable"))
                If TestoVal <> R("tvisualizzabile") Then
                    R("tvisualizzabile") = TestoVal
                    R("NN") = True
                End If
                TestoVal = DB.GeneraStringaCategorieUtenti(NT.Sistema, R("eliminable"))
                If TestoVal <> R("teliminabile") Then
                    R("teliminabile") = TestoVal
                    R("NN") = True
                End If
                TestoVal = DB.GeneraStringaCategorieUtenti(NT.Sistema, R("editable"))
                If TestoVal <> R("teditabile") Then
                    R("teditabile") = TestoVal
                    R("NN") = True
                End If
            Next
        Catch ex As Exception
            errore.CodiceErrore = "E190" : errore.MessaggioErrore = ex.Message : Return False
        Finally
            ' EndDataUpdate runs in Finally, so the BeginDataUpdate above is always matched, even
            ' when a pass throws.
            CTabella3.VistaGriglia.EndDataUpdate()
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Public so that other code holding this editor can raise AggiuntoCampo, which only code
    ''' inside the class can raise directly.
    ''' </summary>
    Public Sub CampoAggiunto(NomeTabella As String, NomeCampo As String)
        RaiseEvent AggiuntoCampo(NomeTabella, NomeCampo)
    End Sub

    ''' <summary>
    ''' The guide and video buttons call NT.LinkRedirect with the keys "field" and "field_v" and
    ''' show its error message when it returns False.
    ''' </summary>
    Private Sub CTabella3_PremutoGuida(sender As Object) Handles CTabella3.PremutoGuida
        If Not NT.LinkRedirect("field", Errore) Then FM.VisualizzaErrore(Errore.MessaggioErrore) : Exit Sub
    End Sub

    Private Sub CTabella3_PremutoVideo(sender As Object) Handles CTabella3.PremutoVideo
        If Not NT.LinkRedirect("field_v", Errore) Then FM.VisualizzaErrore(Errore.MessaggioErrore) : Exit Sub
    End Sub

    ''' <summary>
    ''' InitializeComponent must run first, because the lines after it set properties on the
    ''' controls it creates.
    ''' </summary>
    Public Sub New()

        ' Chiamata richiesta da Progettazione Windows Form.
        InitializeComponent()

        ' Aggiungere le eventuali istruzioni di inizializzazione dopo la chiamata a InitializeComponent().
        CTabella3.Sfondo = NT.ColoreSfondo
        Me.TableLayoutPanel1.BackColor = NT.ColoreSfondo
        PictureBox1.Image = My.Resources.Resources.risk_128
        Label1.Text = NT.TR("ALLERTPERFIELD")
    End Sub

End Class
