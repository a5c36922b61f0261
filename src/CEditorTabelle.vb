' Manages the grid of user tables read from so_tables. From it the user can create, duplicate,
' empty, delete, export and set parameters for tables, and open their desktop and mobile scheme
' editors. CaricaTabelle builds the grid once and reloads its rows, adding text columns that
' mirror the bitwise permission columns. Salva writes rows marked in NN, spreads permission
' changes from rows marked in DD to related tables and fields, and applies the deletions queued in
' EliminaTabelle and EliminaCampi. Toolbar buttons arrive in CTabella2_EventoBottonePremuto, which
' either acts directly or builds a popup menu whose items carry an Object array in Tag that
' PremoBottonePOP reads back. Structural changes raise AggiuntaTabella or EliminazioneTabella and
' reload shared lists through DB.CaricaTabelleBase.
Partial Friend Class CEditorTabelle
    Implements IOpzioni
    ' Proprieta realtive all'interfaccia IOpzioni

    ''' <summary>
    ''' Restituisce True se è in corso una modifica al contenuto della vista griglia
    ''' </summary>
    Public ReadOnly Property MODATT As Boolean Implements IOpzioni.MODATT
        Get
            ' Mirrors CTabella2.MODATT. This class sets it True after a duplication, a parameter
            ' edit or a category refresh, and sets it back to False only at the very end of a
            ' successful Salva.
            If Me.CTabella2.MODATT Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property

    ''' <summary>
    ''' Reloads the grid from so_tables and returns False with errore filled on failure. The column
    ''' layout is built only when the view has no columns or no data table yet, so later calls just
    ''' replace TabellaDati and keep the existing columns.
    ''' </summary>
    Public Function CaricaTabelle(ByRef errore As CPocketSell.CErrore) As Boolean
        errore.Reset()

        Try

            If (Me.CTabella2.VistaGriglia.Columns.Count = 0) Or
               IsNothing(Me.CTabella2.TabellaDati) Then

                With Me.CTabella2
                    ' Clearing first makes a rebuild start from an empty view even when only
                    ' TabellaDati was absent and columns already existed.
                    .VistaGriglia.Columns.Clear()

                    ' Column moving, resizing, filtering and sorting are switched off, so the
                    ' column order built below is the order the user sees.
                    Me.CTabella2.VistaGriglia.OptionsCustomization.AllowColumnMoving = False
                    Me.CTabella2.VistaGriglia.OptionsCustomization.AllowColumnResizing = False
                    Me.CTabella2.VistaGriglia.OptionsCustomization.AllowFilter = False
                    Me.CTabella2.VistaGriglia.OptionsCustomization.AllowSort = False

                    ' Add and Delete are shown and also enabled through the default indexer. Up
                    ' and Down stay hidden because rows always come back ordered by tablename from
                    ' the query.
                    .VisualizzaBottone(CTabella.TipoBottone.Aggiungi) = True
                    .VisualizzaBottone(CTabella.TipoBottone.Elimina) = True
                    Me.CTabella2(CTabella.TipoBottone.Aggiungi) = True
                    Me.CTabella2(CTabella.TipoBottone.Elimina) = True
                    .VisualizzaBottone(CTabella.TipoBottone.Su) = False
                    .VisualizzaBottone(CTabella.TipoBottone.Giu) = False
                    ' Multiple selection lets the export path walk several rows in
                    ' RigheSelezionate at once.
                    .SelezioneMultipla = True
                    .VisualizzaBottoneTabella = False
                    .VisualizzaBottoneGuida = True
                    .VisualizzaBottoneVideo = True
                    ' Each AggiungiBottone passes a verb string that
                    ' CTabella2_EventoBottonePremuto matches in its Select Case. Renaming one side
                    ' without the other makes the button do nothing.
                    .AggiungiBottone(NT.TR("DUPLICATETABLE"), "DUPLICATABELLA", My.Resources.Resources.duplicate16)
                    .AggiungiBottone(NT.TR("CLEARTABLE"), "SVUOTATABELLA", My.Resources.Resources.svuota_tabella16)
                    .AggiungiBottone(NT.TR("PARAMETER"), "PARAMETRI", My.Resources.Resources.penna16)
                    .AggiungiBottone(NT.TR("EDITCARD"), "EDITASCHEDEMOBILE", My.Resources.Resources.schema)
                    .AggiungiBottone(NT.TR("EXPORTTABLE"), "ESPORTATABELLA", My.Resources.Resources.esporta16)
                    .AggiungiBottone(NT.TR("DIAGRAMS"), "DIAGRAMMATABELLA", My.Resources.Resources.diagram16)

                    Dim CC As DevExpress.XtraGrid.Columns.GridColumn

                    ' The tablename column is frozen on the left, so it stays visible while the
                    ' wide permission columns scroll. Each AggiungiColonnaGriglia call returns
                    ' Nothing on failure, and the method then returns False, leaving errore as
                    ' that call left it.
                    CC = DB.AggiungiColonnaGriglia(NT.Sistema, .VistaGriglia, Me.CTabella2, New CDati.CCampo(CDati.TipoCampo.Testo, "tablename", NT.TR("TABLENAME"), 250, NT.ColoreTestoColonna, NT.ColoreDisattivatoCampo), False, errore, False)
                    If IsNothing(CC) Then Return False
                    CC.ToolTip = ""
                    CC.Fixed = DevExpress.XtraGrid.Columns.FixedStyle.Left

                    ' The CategorieUtenti columns bind to the text fields tvisualizzabile,
                    ' teditabile, teliminabile, tscaricabile_si and tscaricabile_sel. These are
                    ' added to the data table below; they are not the bitwise columns stored in
                    ' so_tables.
                    CC = DB.AggiungiColonnaGriglia(NT.Sistema, .VistaGriglia, CTabella2, New CDati.CCampo(CDati.TipoCampo.CategorieUtenti, "tvisualizzabile", NT.TR("DISPLAYABLE"), 150, NT.ColoreTestoColonna, NT.ColoreSfondoColonna), True, errore, False)
                    If IsNothing(CC) Then Return False
                    CC.ToolTip = ""
                    CC.OptionsColumn.FixedWidth = True

                    CC = DB.AggiungiColonnaGriglia(NT.Sistema, .VistaGriglia, CTabella2, New CDati.CCampo(CDati.TipoCampo.CategorieUtenti, "teditabile", NT.TR("EDITABLE"), 150, NT.ColoreTestoColonna, NT.ColoreSfondoColonna), True, errore, False)
                    If IsNothing(CC) Then Return False
                    CC.ToolTip = ""
                    CC.OptionsColumn.FixedWidth = True

                    CC = DB.AggiungiColonnaGriglia(NT.Sistema, .VistaGriglia, CTabella2, New CDati.CCampo(CDati.TipoCampo.CategorieUtenti, "teliminabile", NT.TR("ELIMINATED"), 150, NT.ColoreTestoColonna, NT.ColoreSfondoColonna), True, errore, False)
                    If IsNothing(CC) Then Return False
                    CC.ToolTip = ""
                    CC.OptionsColumn.FixedWidth = True
                    ' The lgroup column is added only when NT.SuperU is true, so on other sessions
                    ' the grid has one column fewer.
                    If NT.SuperU Then
                        CC = DB.AggiungiColonnaGriglia(NT.Sistema, .VistaGriglia, CTabella2, New CDati.CCampo(CDati.TipoCampo.Testo, "lgroup", NT.TR("GROUP"), 150, NT.ColoreTestoColonna, NT.ColoreSfondoColonna), True, errore, False)
                        If IsNothing(CC) Then Return False
                        CC.ToolTip = ""
                        CC.OptionsColumn.FixedWidth = True
                    End If

                    CC = DB.AggiungiColonnaGriglia(NT.Sistema, .VistaGriglia, CTabella2, New CDati.CCampo(CDati.TipoCampo.CategorieUtenti, "tscaricabile_si", NT.TR("SYNCFORALL"), 150, NT.ColoreTestoColonna, NT.ColoreSfondoColonna), True, errore, False)
                    If IsNothing(CC) Then Return False
                    CC.ToolTip = ""
                    CC.OptionsColumn.FixedWidth = True
                    CC = DB.AggiungiColonnaGriglia(NT.Sistema, .VistaGriglia, CTabella2, New CDati.CCampo(CDati.TipoCampo.CategorieUtenti, "tscaricabile_sel", NT.TR("TABLESYNCSEL"), 150, NT.ColoreTestoColonna, NT.ColoreSfondoColonna), True, errore, False)
                    If IsNothing(CC) Then Return False
                    CC.ToolTip = ""
                    CC.OptionsColumn.FixedWidth = True

                    CC = DB.AggiungiColonnaGriglia(NT.Sistema, .VistaGriglia, CTabella2, New CDati.CCampo(CDati.TipoCampo.Testo, "tablelabel", NT.TR("LABEL"), 150, NT.ColoreTestoColonna, NT.ColoreSfondoColonna), True, errore, False)
                    If IsNothing(CC) Then Return False
                    CC.ToolTip = ""
                    CC.OptionsColumn.FixedWidth = True

                    CC = DB.AggiungiColonnaGriglia(NT.Sistema, .VistaGriglia, CTabella2, New CDati.CCampo(CDati.TipoCampo.Testo, "newlabel", NT.TR("LABELNEW"), 150, NT.ColoreTestoColonna, NT.ColoreSfondoColonna), True, errore, False)
                    If IsNothing(CC) Then Return False
                    CC.ToolTip = ""
                    CC.OptionsColumn.FixedWidth = True

                End With
            End If

            Dim T As New DataTable
            ' The LIKE pattern uses [_] so the underscore is matched literally. A table named
            ' "so_fields" is left out, while one named "sold" stays in the list.
            T = NT.Sistema.Tabella("SELECT * FROM so_tables WHERE tablename NOT LIKE 'so[_]%' ORDER BY tablename")

            Dim CDC As DataColumn
            Dim CDR As DataRow

            ' These text columns are added to the loaded table rather than selected from
            ' so_tables. They hold readable category lists that AggiornaCategorieUtenti converts
            ' back to bits and that CTabella2_CambioValoriTabella compares with the stored values.
            CDC = New DataColumn
            CDC.ColumnName = "tvisualizzabile"
            CDC.DataType = Type.GetType("System.String")
            T.Columns.Add(CDC)

            CDC = New DataColumn
            CDC.ColumnName = "teliminabile"
            CDC.DataType = Type.GetType("System.String")
            T.Columns.Add(CDC)

            CDC = New DataColumn
            CDC.ColumnName = "teditabile"
            CDC.DataType = Type.GetType("System.String")
            T.Columns.Add(CDC)

            CDC = New DataColumn
            CDC.ColumnName = "tscaricabile_si"
            CDC.DataType = Type.GetType("System.String")
            T.Columns.Add(CDC)

            CDC = New DataColumn
            CDC.ColumnName = "tscaricabile_sel"
            CDC.DataType = Type.GetType("System.String")
            T.Columns.Add(CDC)

            ' DD starts at 0 for every row. CTabella2_CambioValoriTabella sets it to 1 when a
            ' permission text no longer matches the saved value, and Salva reads it and resets it
            ' after handling the row.
            CDC = New DataColumn
            CDC.ColumnName = "DD"
            CDC.DataType = Type.GetType("System.Int32")
            T.Columns.Add(CDC)

            ' Called after the custom columns exist and before the row loop. That loop writes the
            ' CC column, which this method never adds itself.
            DB.CreaColonneBase(T)

            For Each CDR In T.Rows
                If CDR.RowState <> DataRowState.Deleted Then
                    ' Each text column is filled from its bitwise counterpart: displayable to
                    ' tvisualizzabile, eliminable to teliminabile, editable to teditabile, syncyes
                    ' to tscaricabile_si and syncsel to tscaricabile_sel. The same pairing is used
                    ' in AggiornaCategorieUtenti, CambioValoriTabella and Salva.
                    CDR("tvisualizzabile") = DB.GeneraStringaCategorieUtenti(NT.Sistema, CDR("displayable"))
                    CDR("teliminabile") = DB.GeneraStringaCategorieUtenti(NT.Sistema, CDR("eliminable"))
                    CDR("teditabile") = DB.GeneraStringaCategorieUtenti(NT.Sistema, CDR("editable"))
                    CDR("tscaricabile_si") = DB.GeneraStringaCategorieUtenti(NT.Sistema, CDR("syncyes"))
                    CDR("tscaricabile_sel") = DB.GeneraStringaCategorieUtenti(NT.Sistema, CDR("syncsel"))
                    CDR("DD") = 0

                    ' Any nonzero eli gives CC = 1. Rows with eli = 0 keep whatever CC value the
                    ' table already holds.
                    If CDR("eli") <> 0 Then
                        CDR("CC") = 1
                    End If

                End If
            Next

            ' TabellaDati is assigned last, so the grid only ever receives a fully prepared table.
            ' An exception before this point leaves the previous data shown and returns False with
            ' code E211.
            Me.CTabella2.TabellaDati = T

        Catch ex As Exception
            errore.CodiceErrore = "E211"
            errore.MessaggioErrore = ex.Message
            Return False
        End Try

        Return True

    End Function

    ''' <summary>
    ''' Copies the mobile card layout of a table the user picks onto the table named in Riga. Fields
    ''' of fieldtype 11 or 33 are inserted when the target lacks them; every other source field
    ''' updates layout columns of the same-named target field; and each so_schemesmo row of the
    ''' source is recreated for the target. Returns False without setting an error when the picker
    ''' is closed with X.
    ''' </summary>
    Public Function DuplicaSchedaMobile(Riga As DataRow, ByRef errore As CPocketSell.CErrore) As Boolean
        errore.Reset()

        Try
            ' Inside this method FM is the local FSceltaSuTabella picker, which shadows any other
            ' FM in scope until the method ends.
            Dim FM As New FSceltaSuTabella
            FM.Text = NT.TR("SELECTTABLE")

            Dim T As New DataTable

            Dim CDC = New DataColumn
            CDC.ColumnName = "tablename"
            CDC.DataType = Type.GetType("System.String")
            T.Columns.Add(CDC)

            Dim C As DevExpress.XtraGrid.Columns.GridColumn
            C = DB.AggiungiColonnaGriglia(NT.Sistema, FM.CTabella1.VistaGriglia, FM.CTabella1, New CDati.CCampo("tablename", NT.TR("TABLENAME"), CDati.TipoCampo.Testo), False, errore, False)
            If IsNothing(C) Then Return False

            ' Only the keys of the returned dictionary, the table names, are used. They are copied
            ' to a list before the loop.
            Dim D As Dictionary(Of String, Double) = NT.Sistema.ElencoTabelle()
            Dim L As New List(Of String)(D.Keys)

            For Each K As String In L
                Dim DR As DataRow = T.NewRow

                ' Without NT.SuperU, names whose first three characters are "so_" or "lo_" in any
                ' case are skipped: "SO_fields" and "lo_x" are dropped, while "sol" is kept. A
                ' skipped name leaves the new row's tablename as DBNull, and the test below uses
                ' that to decide whether the row is added.
                If Not NT.SuperU Then
                    If LCase(Mid(K, 1, 3)) <> "so_" And LCase(Mid(K, 1, 3)) <> "lo_" Then
                        DR("tablename") = K
                    End If
                Else
                    DR("tablename") = K
                End If

                If Not IsDBNull(DR("tablename")) Then T.Rows.Add(DR)
            Next

            FM.SelezioneSingola = True
            FM.CTabella1.TabellaDati = T
            ' The dialog is modal, so RigaSelezionata is already fixed when it is read right
            ' after.
            FM.ShowDialog()
            If FM.ChiusoConX Then
                Return False
            End If

            ' Source fields are read in ind order, and each inserted row copies its ind and
            ' columnindex values.
            Dim TT As DataTable = NT.Sistema.Tabella("SELECT * FROM so_fields WHERE tablename='" & NT.CONVAP(FM.RigaSelezionata("tablename")) & "' ORDER by ind")
            For Each DR As DataRow In TT.Rows
                ' For fieldtype 11 or 33, the field is skipped if the target already has a field
                ' with the same name and one of those two types. A same-named target field of
                ' another type does not prevent the insert. The row count is used directly as the
                ' If condition, so any nonzero count counts as True.
                If DR("fieldtype") = 11 Or DR("fieldtype") = 33 Then
                    If NT.Sistema.Tabella("SELECT fieldname FROM so_fields WHERE fieldname='" & NT.CONVAP(DR("fieldname")) & "' and tablename='" & NT.CONVAP(Riga("tablename")) & "' and (fieldtype=11 or fieldtype=33)").Rows.Count Then
                        Continue For
                    End If

                    'INSERT'
                    Dim SQL As String = ""

                    ' Each column name is written with a trailing comma, and the last comma is cut
                    ' off below: "...,columnindex," becomes "...,columnindex" before ")" is
                    ' appended. A new column needs a name here and a value at the same position in
                    ' the VALUES list.
                    SQL = "INSERT INTO so_fields ("
                    SQL &= "gguid,"
                    SQL &= "tid,"
                    SQL &= "eli,"
                    SQL &= "arc,"
                    SQL &= "ut,"

                    SQL &= "displayable,"
                    SQL &= "eliminable,"
                    SQL &= "editable,"

                    SQL &= "tablename,"
                    SQL &= "fieldname,"
                    SQL &= "fieldlabel,"
                    SQL &= "fieldtype,"
                    SQL &= "viewcolumn,"
                    SQL &= "columnwidth,"
                    SQL &= "obligatory,"
                    SQL &= "param,"
                    SQL &= "ofsystem,"
                    SQL &= "expression,"
                    SQL &= "style,"
                    SQL &= "panel,"
                    SQL &= "panelindex,"
                    SQL &= "fieldlabel2,"
                    SQL &= "ind,"
                    SQL &= "columnindex,"

                    SQL = Mid(SQL, 1, Len(SQL) - 1) & ")"
                    ' Each inserted field gets a fresh Guid as gguid and takes tablename from
                    ' Riga. Every other value is copied from the source row DR.
                    SQL &= " VALUES('" & Guid.NewGuid.ToString & "',"

                    SQL &= DR("tid") & ","
                    SQL &= DR("eli") & ","
                    SQL &= DR("arc") & ","
                    SQL &= "'" & NT.CONVAP(DR("ut")) & "',"

                    SQL &= DR("displayable") & ","
                    SQL &= DR("eliminable") & ","
                    SQL &= DR("editable") & ","

                    SQL &= "'" & NT.CONVAP(Riga("tablename")) & "',"
                    SQL &= "'" & NT.CONVAP(DR("fieldname")) & "',"
                    SQL &= "'" & NT.CONVAP(DR("fieldlabel")) & "',"
                    SQL &= DR("fieldtype") & ","
                    SQL &= DR("viewcolumn") & ","
                    SQL &= DR("columnwidth") & ","
                    SQL &= DR("obligatory") & ","
                    SQL &= "'" & NT.CONVAP(DR("param")) & "',"
                    SQL &= DR("ofsystem") & ","
                    SQL &= "'" & NT.CONVAP(DR("expression")) & "',"
                    SQL &= "'" & NT.CONVAP(DR("style")) & "',"
                    SQL &= "'" & NT.CONVAP(DR("panel")) & "',"
                    SQL &= DR("panelindex") & ","
                    SQL &= "'" & NT.CONVAP(DR("fieldlabel2")) & "',"
                    SQL &= DR("ind") & ","
                    SQL &= DR("columnindex") & ","

                    ' Same trailing-comma trim as the column list, closing the VALUES list.
                    SQL = Mid(SQL, 1, Len(SQL) - 1) & ")"

                    ' A failure returns at once, so fields inserted or updated earlier in the loop
                    ' stay written.
                    If Not NT.Sistema.EseguiSQL(SQL, errore, "218", False) Then
                        Return False
                    End If
                Else
                    'UPDATE'
                    Dim SQL As String = ""

                    ' For all other field types only tid, style, panel, panelindex and ind change
                    ' on the target field; style and panel are written in brackets in the
                    ' statement.
                    SQL = "UPDATE so_fields SET tid=" & NT.NTID() & ","

                    SQL &= "[style]='" & NT.CONVAP(DR("style")) & "',"
                    SQL &= "[panel]='" & NT.CONVAP(DR("panel")) & "',"
                    SQL &= "panelindex=" & DR("panelindex") & ","
                    SQL &= "ind=" & DR("ind")

                    ' The target is matched by tablename from Riga and fieldname from the source.
                    ' When the target has no field of that name, the UPDATE matches no rows.
                    SQL &= " WHERE tablename='" & NT.CONVAP(Riga("tablename")) & "' and fieldname='" & NT.CONVAP(DR("fieldname")) & "'"

                    If Not NT.Sistema.EseguiSQL(SQL, errore, "224", False) Then
                        Return False
                    End If

                    ' The sync key is "*" plus table name, a pipe and field name; for example,
                    ' table "clienti" and field "nome" give "*clienti|nome". Only this UPDATE
                    ' branch records a SyncBOX entry.
                    DB.SalvainSyncBOX(NT.Sistema, "so_fields", "*" & Riga("tablename") & "|" & DR("fieldname"), 0)
                End If
            Next

            ' Scheme rows of the source are also read in ind order. Each is copied in two steps: a
            ' minimal INSERT, then an UPDATE keyed on the new gguid.
            TT = NT.Sistema.Tabella("SELECT * FROM so_schemesmo WHERE tablename='" & NT.CONVAP(FM.RigaSelezionata("tablename")) & "' ORDER by ind")
            For Each DR As DataRow In TT.Rows
                Dim GGUIDS As String = Guid.NewGuid.ToString

                ' The INSERT sets only gguid, ind from DB.RecuperaIND, utc and tidc. The UPDATE
                ' below finds the row again through GGUIDS, so both statements must use the same
                ' value.
                If Not NT.Sistema.EseguiSQL("INSERT INTO so_schemesmo (gguid,ind,utc,tidc) VALUES('" & GGUIDS & "'," & DB.RecuperaIND("so_schemesmo", NT.Sistema) & ",'" & NT.CONVAP(NT.Sistema.NomeUtente) & "'," & NT.NTID() & ")", errore, "221", False) Then
                    GGUIDS = ""
                    Return False
                End If

                Dim SQL As String = "UPDATE so_schemesmo SET tid=" & NT.NTID() & ","

                SQL &= "ut='" & NT.CONVAP(NT.Sistema.NomeUtente) & "',"
                SQL &= "tablename='" & NT.CONVAP(Riga("tablename")) & "',"
                ' exp, gguidp, tap, dsp and dsc are blanked, and eli, arc, dsq1 and dsq2 are
                ' zeroed rather than copied. Only schemetable, displayable, schemetype and
                ' schemename come from the source row.
                SQL &= "exp='',"
                SQL &= "gguidp='',"
                SQL &= "tap='',"
                SQL &= "dsp='',"
                SQL &= "dsc='',"
                SQL &= "eli=0,"
                SQL &= "arc=0,"
                SQL &= "dsq1=0,"
                SQL &= "dsq2=0,"

                SQL &= "schemetable='" & NT.CONVAP(DR("schemetable")) & "',"
                SQL &= "displayable=" & DR("displayable") & ","
                SQL &= "schemetype=" & DR("schemetype") & ","
                SQL &= "schemename='" & NT.CONVAP(DR("schemename")) & "'"

                SQL &= " WHERE gguid='" & GGUIDS & "'"

                If Not NT.Sistema.EseguiSQL(SQL, errore, "222", False) Then
                    Return False
                End If
            Next

        Catch ex As Exception

            ' Any exception, including one from the dialogs or row access, ends with code E395.
            errore.CodiceErrore = "E395"
            errore.MessaggioErrore = ex.Message
            Return False
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Handles clicks on popup items built in this class. e.Item.Tag is an Object array whose
    ''' element 0 is the verb. The rest depends on the verb: {verb, row} for ESPORTATABELLA,
    ''' ESPORTATABELLAA and DUPCARDMOBILE; {verb, row, view type, scheme gguid, scheme name,
    ''' permission} for the mobile scheme verbs; {verb, tablename, gguid, scheme name} for
    ''' NUOVOSCHEMA and APRISCHEMA.
    ''' </summary>
    Public Sub PremoBottonePOP(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs)
        Dim Verbo = e.Item.Tag(0)

        If Verbo = "ESPORTATABELLA" Then
            Dim Riga As DataRow = e.Item.Tag(1)

            Dim DLG As New SaveFileDialog
            ' The "*n*" marker in the FILETYPE2 text is replaced with MMain.EstensionePacchetto to
            ' form the file filter.
            DLG.Filter = Replace(NT.TR("FILETYPE2"), "*n*", MMain.EstensionePacchetto)
            DLG.Title = NT.TR("NAMEFILEEXPORT")
            DLG.CheckPathExists = True
            ' The default file name depends on the selection. With one selected row it is the
            ' table name; with several it is the system name plus "_" and the TABLES text; with
            ' none it stays empty. The export itself walks every row in RigheSelezionate, not only
            ' Tag(1).
            If Me.CTabella2.RigheSelezionate.Count = 1 Then
                DLG.FileName = NT.RimpiazzaCaratteriVietati(Riga("tablename"))
            ElseIf Me.CTabella2.RigheSelezionate.Count > 1 Then
                DLG.FileName = NT.RimpiazzaCaratteriVietati(NT.Sistema.NomeSistema) & "_" & NT.TR("TABLES")
            End If


            Dim chr As DialogResult
            chr = DLG.ShowDialog

            ' An empty name or any result other than OK ends the export without a message.
            If DLG.FileName = "" Or chr <> Windows.Forms.DialogResult.OK Then
                Exit Sub
            Else
                Dim NF As String = DLG.FileName

                Dim subtables As Boolean = True
                Dim datas As Boolean = True

                Dim FSV As New FSceltaSuVGriglia

                FSV.Text = NT.TR("EXPORT")

                ' Sub-tables start checked and the data option has no preset value. Both are read
                ' back only when the dialog is not closed with X; closing it that way aborts the
                ' whole export.
                FSV.AggiungiRiga(NT.TR("EXPORTSUBTAB2"), "SOTTOT", FSceltaSuVGriglia.TipoRiga.Check, Nothing)
                FSV.Valore("SOTTOT") = 1

                FSV.AggiungiRiga(NT.TR("EXPORTDATA"), "DATI", FSceltaSuVGriglia.TipoRiga.Check, Nothing)

                FSV.Height = 200

                FSV.ShowDialog()

                If FSV.ChiusoConX Then
                    Return
                Else
                    subtables = FSV.Valore("SOTTOT")
                    datas = FSV.Valore("DATI")
                End If

                ' Each selected table is extracted into a dictionary of lists, and those lists are
                ' appended key by key into D. Entries from several tables under the same key
                ' therefore end up in one combined list. The first extraction failure shows its
                ' message and stops before any file is written.
                Dim SS As New CSincro
                Dim D As New Dictionary(Of String, Object)

                Dim CD As Dictionary(Of String, Object)
                For Each rw As DataRow In Me.CTabella2.RigheSelezionate
                    CD = SS.EstraiTabella(NT.Sistema, rw.Item("tablename"), subtables, datas, Errore, True, True, True, True, True)
                    If IsNothing(CD) Then
                        FM.VisualizzaErrore(Errore.MessaggioErrore)
                        Exit Sub
                    End If

                    Dim CL As New List(Of String)(CD.Keys)
                    For Each K As String In CL
                        If Not D.ContainsKey(K) Then
                            D.Add(K, New List(Of Object))
                        End If
                        ' Values are appended in order and never deduplicated. Each CD value is
                        ' enumerated through late binding, so it must be enumerable.
                        For Each V In CD.Item(K)
                            D.Item(K).add(V)
                        Next
                    Next
                Next

                Dim ER As New Dictionary(Of String, List(Of Object()))
                ' In data mode, rows of each selected table and of every other table named in
                ' D("tables") are appended to D("sync_box"). This relies on both keys already
                ' being in D from the extraction above. TL records tables already read, so a table
                ' listed under several selected tables is read once. Names from D("tables")
                ' starting with so_ or lo_ are not read here.
                If datas Then

                    Dim TL As New List(Of String)

                    For Each rw As DataRow In Me.CTabella2.RigheSelezionate
                        Dim TT As DataTable = NT.Sistema.Tabella("SELECT * FROM " & rw.Item("tablename"))

                        Dim L As List(Of Object) = SS.Estrai_RigheXSynBOX(NT.Sistema, TT, rw.Item("tablename"), Errore, Nothing, Nothing)
                        For Each K In L
                            D.Item("sync_box").Add(K)
                        Next
                        TL.Add(rw.Item("tablename"))
                        For Each k2 As Dictionary(Of String, Object) In D.Item("tables")
                            If Not TL.Contains(k2.Item("tablename")) And LCase(Mid(k2.Item("tablename"), 1, 3)) <> "so_" And LCase(Mid(k2.Item("tablename"), 1, 3)) <> "lo_" Then
                                TT = NT.Sistema.Tabella("SELECT * FROM " & k2.Item("tablename"))
                                L = SS.Estrai_RigheXSynBOX(NT.Sistema, TT, k2.Item("tablename"), Errore, Nothing, Nothing)

                                For Each K In L
                                    D.Item("sync_box").Add(K)
                                Next
                                TL.Add(k2.Item("tablename"))
                            End If
                        Next
                    Next

                    ' ER lists the export fields for the tables in TL. It stays an empty
                    ' dictionary when data export is off.
                    ER = DB.ElencoCampiFileXEsportazione(NT.Sistema, TL)
                End If

                ' The "data" entry is added last. The merged extraction must not already contain a
                ' "data" key, because Dictionary.Add raises on a duplicate and this handler has no
                ' Try block.
                Dim DD As New Dictionary(Of String, Object)
                DD.Add("SSEED", SuperSEME)
                DD.Add("TEMPLATE", 0)
                DD.Add("SEED", NT.Sistema.Seme)
                D.Add("data", DD)

                ' On failure errore's message is shown; on success a confirmation is shown.
                If Not NT.SalvaPacchetto(NF, D, Errore, ER) Then
                    FM.VisualizzaErrore(Errore.MessaggioErrore)
                    Return
                Else
                    FM.VisualizzaConferma(NT.TR("EXPORTSUCCESS"))
                End If

            End If

        ElseIf Verbo = "ESPORTATABELLAA" Then
            ' Advanced export hands only the table name to FEsportaTabella.
            Dim Riga As DataRow = e.Item.Tag(1)
            Dim FC As New FEsportaTabella
            FC.NomeTabella = Riga("tablename")
            FC.ShowDialog()

        ElseIf Verbo = "DUPCARDMOBILE" Then
            Dim Riga As DataRow = e.Item.Tag(1)

            ' Only a non-empty MessaggioErrore is shown, so a picker closed with X ends silently.
            ' On success the shared lists are reloaded before the confirmation.
            If Not DuplicaSchedaMobile(Riga, Errore) Then
                If Errore.MessaggioErrore <> "" Then
                    FM.VisualizzaErrore(Errore.MessaggioErrore)
                    Exit Sub
                End If
            Else
                DB.CaricaTabelleBase(NT.Sistema, Errore)
                FM.VisualizzaConferma(NT.TR("MODELSAVED"))
            End If

        ElseIf Verbo = "NUOVASCHEDAMOBILE" Then
            Dim Riga As DataRow = e.Item.Tag(1)
            ' Both mobile scheme verbs require that param converts to a dictionary and that
            ' tablename is non-empty before any tab is opened.
            If IsNothing(NT.ConvertiInDizionario(Riga("param"))) Then
                FM.VisualizzaErrore(NT.TR("SETTYPESCHEMAFORTABLE"))
                Exit Sub
            End If
            If Riga("tablename") = "" Then
                FM.VisualizzaErrore(NT.TR("SELECTTABLEFORTABLE"))
                Exit Sub
            End If

            ' A new scheme opens in a fresh tab with GGUIDSchemaMobile from Tag(3), an empty name
            ' and Permesso 1. TABPrecedente keeps this editor's page. RiallineaCampi is called
            ' only after the control is docked and its tab selected.
            Dim D As New CEDettaglioMobile
            Dim TB As DevExpress.XtraTab.XtraTabPage

            TB = FM.ContenitoreTAB.TabPages.Add
            D.Visualizzazione = e.Item.Tag(2)
            D.GGUIDSchemaMobile = e.Item.Tag(3)
            D.NomeSchemaMobile = ""
            D.NomeTabella = Riga("tablename")
            D.Permesso = 1
            D.PaginaTAB = TB
            D.TABPrecedente = Me.PaginaTAB
            TB.Controls.Add(D)
            D.Dock = DockStyle.Fill
            FM.ContenitoreTAB.SelectedTabPage = D.PaginaTAB
            D.RiallineaCampi()

        ElseIf Verbo = "EDITASCHEDAMOBILE" Then
            Dim Riga As DataRow = e.Item.Tag(1)

            If IsNothing(NT.ConvertiInDizionario(Riga("param"))) Then
                FM.VisualizzaErrore(NT.TR("SETTYPESCHEMAFORTABLE"))
                Exit Sub
            End If
            If Riga("tablename") = "" Then
                FM.VisualizzaErrore(NT.TR("SELECTTABLEFORTABLE"))
                Exit Sub
            End If

            Dim GM As CEDettaglioMobile
            ' The open tabs are scanned first. A page whose first control is a CEDettaglioMobile
            ' for the same table, view type and scheme gguid is brought forward instead, so this
            ' verb does not open one scheme twice.
            For Each TP As DevExpress.XtraTab.XtraTabPage In FM.ContenitoreTAB.TabPages
                If TP.Controls.Count > 0 Then
                    If TypeOf (TP.Controls(0)) Is CEDettaglioMobile Then
                        GM = TP.Controls(0)

                        If GM.NomeTabella = Riga("tablename") And GM.Visualizzazione = e.Item.Tag(2) And GM.GGUIDSchemaMobile = e.Item.Tag(3) Then
                            FM.ContenitoreTAB.SelectedTabPage = GM.PaginaTAB
                            Exit Sub
                        End If
                    End If
                End If
            Next

            Dim D As New CEDettaglioMobile
            Dim TB As DevExpress.XtraTab.XtraTabPage

            TB = FM.ContenitoreTAB.TabPages.Add
            D.Visualizzazione = e.Item.Tag(2)
            D.GGUIDSchemaMobile = e.Item.Tag(3)
            D.NomeSchemaMobile = e.Item.Tag(4)
            D.NomeTabella = Riga("tablename")
            ' Permesso comes from Tag(5): the scheme's displayable value for stored schemes, and 0
            ' for the default entry.
            D.Permesso = e.Item.Tag(5)
            D.PaginaTAB = TB
            D.TABPrecedente = Me.PaginaTAB
            TB.Controls.Add(D)
            D.Dock = DockStyle.Fill
            FM.ContenitoreTAB.SelectedTabPage = D.PaginaTAB
            D.RiallineaCampi()

        ElseIf Verbo = "NUOVOSCHEMA" Then
            ' NomeSchema is assigned twice; the value from Tag(3) set below is the one that
            ' remains.
            Dim D As New CEDettaglio
            D.NomeSchema = NT.TR("NEWSCHEME")
            Dim TB As DevExpress.XtraTab.XtraTabPage
            TB = FM.ContenitoreTAB.TabPages.Add()
            D.NomeTabella = e.Item.Tag(1)
            D.NomeSchema = e.Item.Tag(3)
            D.PaginaTAB = TB
            D.TABPrecedente = Me.PaginaTAB
            TB.Controls.Add(D)
            D.Dock = DockStyle.Fill
            FM.ContenitoreTAB.SelectedTabPage = D.PaginaTAB

        ElseIf Verbo = "APRISCHEMA" Then
            Dim D As New CEDettaglio
            Dim TB As DevExpress.XtraTab.XtraTabPage
            TB = FM.ContenitoreTAB.TabPages.Add()
            D.NomeTabella = e.Item.Tag(1)
            D.NomeSchema = e.Item.Tag(3)
            D.PaginaTAB = TB
            D.TABPrecedente = Me.PaginaTAB
            TB.Controls.Add(D)
            D.Dock = DockStyle.Fill
            FM.ContenitoreTAB.SelectedTabPage = D.PaginaTAB
            ' For an existing scheme, the gguid from Tag(2) is assigned after the control is
            ' placed and its tab selected.
            D.GGUIDSchema = e.Item.Tag(2)

        End If
    End Sub

    ''' <summary>
    ''' AggiuntaTabella is raised after a table is created, duplicated (again for a duplicated
    ''' companion table) or after its parameter dialog closes. EliminazioneTabella is raised after
    ''' deletion through ELIMINA or Salva.
    ''' </summary>
    Event AggiuntaTabella(Sender As CEditorTabelle, NomeTabella As String)
    Event EliminazioneTabella(Sender As CEditorTabelle, NomeTabella As String)


    ''' <summary>
    ''' Asks for a name until it passes NT.IsNomeVietato; an empty answer cancels. The name is cut
    ''' to 80 characters before the check, so a 95-character entry is tested and used as its first
    ''' 80 characters.
    ''' </summary>
    Public Sub AggiungiTabella()
        Dim ST As Boolean = True
        Dim NomeTabella As String = ""
        Do While ST
            ST = False
            NomeTabella = NT.CINPUT(NT.TR("INSERTNAMETABLETOCREATE"), "", False)
            If NomeTabella = "" Then Exit Sub
            NomeTabella = Mid(NomeTabella, 1, 80)

            If NT.IsNomeVietato(NomeTabella, False) Then
                FM.VisualizzaErrore(NT.TR("ERRORCREATETABLE1"))
                ST = True
            End If
        Loop

        ' After creation the steps run in this order: SyncBOX entry, grid reload, diagram data,
        ' rewind package, shared lists, event, then the field dialog. A failed create or grid
        ' reload shows the message and stops before the later steps.
        If Not DB.CreaTabella(NomeTabella, NT.Sistema, Errore, False) Then
            FM.VisualizzaErrore(Errore.MessaggioErrore)
            Exit Sub
        End If

        ' For so_tables the SyncBOX key is the bare table name; concatenating with "" makes it a
        ' string.
        DB.SalvainSyncBOX(NT.Sistema, "so_tables", "" & NomeTabella, 0)

        If Not CaricaTabelle(Errore) Then
            FM.VisualizzaErrore(Errore.MessaggioErrore)
            Exit Sub
        End If

        ' The diagram is touched only if it has been created. Its data table is replaced and its
        ' items are cleared.
        If Not IsNothing(Me.Diagramma) Then
            Me.Diagramma.TabellaDati = CTabella2.TabellaDati
            Me.Diagramma.DiagramControl1.Items.Clear()
        End If

        ' The rewind package lists the new table under "clean_tables", with the CREATETABLE2 text
        ' and the name as its label.
        Dim D As New Dictionary(Of String, Object)
        D.Add("clean_tables", New List(Of Object))
        D.Item("clean_tables").add(NomeTabella)

        NT.SalvaPacchettoRewind(NT.Sistema, D, NT.TR("CREATETABLE2") & " (" & NomeTabella & ")", Errore)

        Call DB.CaricaTabelleBase(NT.Sistema, Errore)

        RaiseEvent AggiuntaTabella(Me, NomeTabella)


        ' The field dialog opens on the new table with the table field read-only.
        ' SincronizzaSilenzioso runs before the modal dialog, not after it.
        Dim FC As New FCampo
        FC.NomeTabella = NomeTabella
        FC.row.Properties.ReadOnly = True
        FC.Text = NT.TR("NEWFIELD")
        If Not IsNothing(FM.PaginaOpzioni) Then
            FC.EditorCampi = FM.PaginaOpzioni.CEditorCampi1
        End If
        FM.SincronizzaSilenzioso()
        FC.ShowDialog()

    End Sub

    ''' <summary>
    ''' The "new scheme" item always comes first, followed by one EDITASCHEDAMOBILE item per
    ''' so_schemesmo row of this view type and table with eli = 0. Callers subtract one from the
    ''' list count to show how many stored schemes exist.
    ''' </summary>
    Private Sub AggiungiMenuSchemiMobili(Voci As List(Of DevExpress.XtraBars.BarItem), Tipo As CEDettaglioMobile.TipoVisualizzazione, Riga As DataRow)
        Dim B As DevExpress.XtraBars.BarItem = FM.AggiungiVocePopMenu(NT.TR("NEWSCHEME"), {"NUOVASCHEDAMOBILE", Riga, Tipo, "", "", 0}, My.Resources.Resources.add32, False)
        AddHandler B.ItemClick, AddressOf PremoBottonePOP
        Voci.Add(B)

        ' Tipo is sent as its integer value to compare with the schemetype column.
        Dim T As DataTable = NT.Sistema.Tabella("SELECT * FROM so_schemesmo WHERE schemetype=" & CInt(Tipo) & " AND tablename='" & NT.CONVAP(Riga("tablename").ToString) & "' and eli=0")
        For Each DR As DataRow In T.Rows
            B = FM.AggiungiVocePopMenu(DR("schemename"), {"EDITASCHEDAMOBILE", Riga, Tipo, DR("gguid"), DR("schemename"), DR("displayable")}, My.Resources.Resources.cms_edit32, False)
            AddHandler B.ItemClick, AddressOf PremoBottonePOP
            Voci.Add(B)
        Next
    End Sub

    ''' <summary>
    ''' Creates the diagram control only on the first call and keeps it in Diagramma; later calls do
    ''' nothing. FM.AL's first button is hidden only around the Show call and made visible again
    ''' right after it.
    ''' </summary>
    Public Sub VisualizzaDiagramma()
        If IsNothing(Me.Diagramma) Then
            Me.Diagramma = New CDiagrammiTabelle
            Me.Diagramma.TabellaDati = CTabella2.TabellaDati
            XtraTabPage2.Controls.Add(Me.Diagramma)
            Me.Diagramma.Dock = DockStyle.Fill
            Me.Diagramma.EditorTabelle = Me
            FM.AL.Buttons(0).Visible = False
            FM.AL.Show(FM, NT.TR("EDITORTABLE1"), NT.TR("EDITORTABLE2"), "", My.Resources.Resources.diagram64, New Object() {""})
            FM.AL.Buttons(0).Visible = True
        End If
    End Sub

    ''' <summary>
    ''' Verb is the string registered with AggiungiBottone or a default button. Each case reads the
    ''' focused row itself and shows an error when none is focused. Popup cases reset the menu, add
    ''' items whose ItemClick goes to PremoBottonePOP, then show FM.PM at the mouse position.
    ''' </summary>
    Private Sub CTabella2_EventoBottonePremuto(sender As Object, e As DevExpress.XtraBars.Docking2010.ButtonEventArgs, Verbo As String) Handles CTabella2.EventoBottonePremuto

        Select Case Verbo
            Case "DIAGRAMMATABELLA"
                VisualizzaDiagramma()

                Dim ROW As DataRow
                ROW = CTabella2.VistaGriglia.GetDataRow(CTabella2.VistaGriglia.FocusedRowHandle)

                If Not IsNothing(ROW) Then
                    Me.Diagramma.SelezionaTabella(ROW("tablename"))
                End If
                ' Tab headers are hidden in the constructor, so selecting XtraTabPage2 in code is
                ' the only way the diagram page appears.
                Me.XtraTabControl1.SelectedTabPage = Me.XtraTabPage2

            Case "ESPORTATABELLA"

                ' Closing the edit form and posting the editor commit any pending cell edit before
                ' the focused row is read.
                Me.CTabella2.VistaGriglia.CloseEditForm()
                Me.CTabella2.VistaGriglia.PostEditor()

                Dim ROW As DataRow

                ROW = CTabella2.VistaGriglia.GetDataRow(CTabella2.VistaGriglia.FocusedRowHandle)
                If IsNothing(ROW) Then
                    FM.VisualizzaErrore(NT.TR("SELECTTABLETOEXPORT"))
                    Exit Sub
                End If

                FM.ResettaPopMenu()
                Dim B As DevExpress.XtraBars.BarItem
                B = FM.AggiungiVocePopMenu(NT.TR("STANDARD"), {"ESPORTATABELLA", ROW}, My.Resources.Resources.table32, True)
                AddHandler B.ItemClick, AddressOf PremoBottonePOP

                B = FM.AggiungiVocePopMenu(NT.TR("ADVANCED"), {"ESPORTATABELLAA", ROW}, My.Resources.Resources.table_star32, True)
                AddHandler B.ItemClick, AddressOf PremoBottonePOP

                FM.PM.AddItems(FM.BottoniMenuPop.ToArray)
                FM.PM.ShowPopup(MousePosition)

            Case "SVUOTATABELLA"

                If MsgBox(NT.TR("CLEARTABLE?"), MsgBoxStyle.YesNo Or MsgBoxStyle.Question, NomeProgramma) = MsgBoxResult.No Then
                    Exit Sub
                End If

                Dim ROW As DataRow

                ROW = CTabella2.VistaGriglia.GetDataRow(CTabella2.VistaGriglia.FocusedRowHandle)

                If IsNothing(ROW) Then 'TABELLA CORRENTE
                    FM.VisualizzaErrore(NT.TR("SELECTTABLE"))
                    Exit Sub

                Else
                    Me.Cursor = Cursors.WaitCursor

                    ' Every row of the focused table is removed through a SELECT over the whole
                    ' table. The wait cursor is restored on both the failure and the success path.
                    If Not DB.EliminaDefinitivamenteDaSQL(NT.Sistema, "SELECT * FROM " & ROW("tablename"), Errore) Then
                        Me.Cursor = Cursors.Default
                        FM.VisualizzaErrore(Errore.MessaggioErrore)
                        Exit Sub
                    End If

                    FM.ForzaAggiornaAnagrafica(ROW("tablename"), Errore)

                    FM.VisualizzaConferma(NT.TR("CLEARTABLEC"))

                    Me.Cursor = Cursors.Default
                End If

            Case "DUPLICATABELLA"

                Me.CTabella2.VistaGriglia.CloseEditForm()
                Me.CTabella2.VistaGriglia.PostEditor()
                Dim ROW As DataRow


                ROW = CTabella2.VistaGriglia.GetDataRow(CTabella2.VistaGriglia.FocusedRowHandle)

                If IsNothing(ROW) Then 'FINESTRA
                    FM.VisualizzaErrore(NT.TR("SELECTTABLETODUP"))

                    Exit Sub

                Else
                    Me.Cursor = Cursors.WaitCursor

                    Dim NomeTabella As String
                    ' An empty answer cancels and restores the cursor. The name is then
                    ' lower-cased before any use.
                    NomeTabella = NT.CINPUT(NT.TR("INSERTNAMETABLETOCREATE"), "", False)
                    If NomeTabella = "" Then
                        Me.Cursor = Cursors.Default
                        Exit Sub
                    End If

                    NomeTabella = LCase(NomeTabella)

                    Dim DuplicaSTD As Boolean = False

                    ' The companion table name is the table name plus NT.SuffissoRighe,
                    ' lower-cased. For a table "ordini", Vecchia is "ordini" followed by the
                    ' suffix, and Nuova is the new name followed by the same suffix.
                    Dim Vecchia As String = LCase(ROW("tablename") & NT.SuffissoRighe)
                    Dim Nuova As String = NomeTabella & NT.SuffissoRighe

                    Dim PD As Dictionary(Of String, Object) = NT.ConvertiInDizionario(ROW("param"))
                    ' The companion is offered only when param parses, holds TTYPE equal to 4, and
                    ' ListaTabelle contains Vecchia. AndAlso stops at the first false test, so
                    ' PD("TTYPE") is never read when the key is absent.
                    If Not IsNothing(PD) AndAlso PD.ContainsKey("TTYPE") AndAlso PD("TTYPE") = 4 AndAlso NT.Sistema.ListaTabelle.Contains(Vecchia) Then
                        If NT.CBOX(NT.TR("DUPLICATEADDICTABLE") & " " & Vecchia & "?", FMessaggio.TipoPulsanti.SINO, FMessaggio.TipoIcona.Domanda, "OK") = FMessaggio.TipoMessaggio.Si Then
                            DuplicaSTD = True
                        End If
                    End If

                    ' The main table is duplicated first; if that fails, nothing else runs.
                    If Not DB.DuplicaTabella(NT.Sistema, ROW("tablename"), NomeTabella, Errore) Then
                        Me.Cursor = Cursors.Default
                        FM.VisualizzaErrore(Errore.MessaggioErrore)
                        Exit Sub
                    End If

                    Dim NewParam As String = ROW("param")
                    Dim NewExpressions As String = ROW("expressions")
                    Dim SQL As String

                    If DuplicaSTD Then
                        If Not DB.DuplicaTabella(NT.Sistema, Vecchia, Nuova, Errore) Then
                            FM.VisualizzaErrore(Errore.MessaggioErrore)
                            Me.Cursor = Cursors.Default
                            Exit Sub
                        End If

                        ' The new table's param and expressions start as the source row's text,
                        ' with every occurrence of the old companion name replaced by the new one.
                        ' Without DuplicaSTD no so_tables UPDATE is made here.
                        NewParam = Replace(NewParam, Vecchia, Nuova)
                        NewExpressions = Replace(NewExpressions, Vecchia, Nuova)

                        SQL = "UPDATE so_tables SET tid=" & NT.NTID() & ","
                        SQL &= "param='" & NT.CONVAP(NewParam) & "',"
                        SQL &= "expressions='" & NT.CONVAP(NewExpressions) & "',"
                        SQL &= "ut='" & NT.CONVAP(NT.Sistema.NomeUtente) & "' WHERE tablename='" & NT.CONVAP(NomeTabella) & "'"

                        If Not NT.Sistema.EseguiSQL(SQL, Errore, "223", False) Then
                            FM.VisualizzaErrore(Errore.MessaggioErrore)
                            Me.Cursor = Cursors.Default
                            Exit Sub
                        End If
                    End If

                    ' Shared lists are reloaded before the options page editors read them.
                    ' PrimoCaricamento is set True and the script list reloaded before
                    ' CaricaScript. Failures in these editors are shown but do not stop the rest.
                    Call DB.CaricaTabelleBase(NT.Sistema, Errore)

                    'Aggiorna dizionario campi'
                    If Not IsNothing(FM.PaginaOpzioni) Then

                        If Not FM.PaginaOpzioni.CEditorCampi1.CaricaCampi(Errore) Then
                            FM.VisualizzaErrore(Errore.MessaggioErrore)
                        End If

                        FM.PaginaOpzioni.CEditorScriptLUA1.PrimoCaricamento = True
                        NT.Sistema.CaricaElencoScript(NT.SuperU, Errore)
                        If Not FM.PaginaOpzioni.CEditorScriptLUA1.CaricaScript(Errore) Then
                            FM.VisualizzaErrore(Errore.MessaggioErrore)
                        End If

                    End If


                    ' A failed grid reload stops before any event is raised or MODATT is set.
                    If Not CaricaTabelle(Errore) Then
                        FM.VisualizzaErrore(Errore.MessaggioErrore)
                        Me.Cursor = Cursors.Default
                        Exit Sub
                    End If


                    ' AggiuntaTabella fires for the new table and, when the companion was copied,
                    ' once more for Nuova.
                    RaiseEvent AggiuntaTabella(Me, NomeTabella)

                    If DuplicaSTD Then
                        RaiseEvent AggiuntaTabella(Me, Nuova)
                    End If

                    Me.CTabella2.MODATT = True

                    ' Silent sync runs only when NT.Sistema.Cloud is true.
                    If NT.Sistema.Cloud Then
                        FM.SincronizzaSilenzioso()
                    End If

                    FM.VisualizzaConferma(NT.TR("TABLEDUPLICATE"))

                    Me.Cursor = Cursors.Default
                End If

            Case "EDITASCHEDA"

                Me.CTabella2.VistaGriglia.CloseEditForm()
                Me.CTabella2.VistaGriglia.PostEditor()

                Dim ROW As DataRow

                ROW = CTabella2.VistaGriglia.GetDataRow(CTabella2.VistaGriglia.FocusedRowHandle)
                If IsNothing(ROW) Then
                    FM.VisualizzaErrore(NT.TR("SELECTTABLETOEDIT"))
                    Exit Sub
                End If

                FM.ResettaPopMenu()
                Dim B As DevExpress.XtraBars.BarItem

                ' The first item creates a scheme; its Tag(3) is the NEWSCHEME text followed by
                ' the table name. Each entry of ElencoSchemi then adds an APRISCHEMA item, with
                ' S(0) as the gguid and S(1) as both caption and name.
                B = FM.AggiungiVocePopMenu(NT.TR("NEWSCHEME"), {"NUOVOSCHEMA", ROW("tablename"), "", NT.TR("NEWSCHEME") & " " & ROW("tablename")}, My.Resources.Resources.add32, True)
                AddHandler B.ItemClick, AddressOf PremoBottonePOP

                Dim L As List(Of Object()) = NT.Sistema.ElencoSchemi(ROW("tablename"))
                For Each S As Object() In L
                    B = FM.AggiungiVocePopMenu(S(1), {"APRISCHEMA", ROW("tablename"), S(0), S(1)}, My.Resources.Resources.cms32, True)
                    AddHandler B.ItemClick, AddressOf PremoBottonePOP
                Next

                FM.PM.AddItems(FM.BottoniMenuPop.ToArray)
                FM.PM.ShowPopup(MousePosition)


            Case "EDITASCHEDEMOBILE"

                Me.CTabella2.VistaGriglia.CloseEditForm()
                Me.CTabella2.VistaGriglia.PostEditor()

                Dim ROW As DataRow

                ROW = CTabella2.VistaGriglia.GetDataRow(CTabella2.VistaGriglia.FocusedRowHandle)
                If IsNothing(ROW) Then
                    FM.VisualizzaErrore(NT.TR("SELECTTABLETOEDIT"))
                    Exit Sub
                End If

                FM.ResettaPopMenu()
                Dim B As DevExpress.XtraBars.BarItem

                ' The default item opens the Base view. Then Windows, Web, Telefono and Tablet
                ' each get a submenu filled by AggiungiMenuSchemiMobili.
                Dim MenuToAdd As New List(Of DevExpress.XtraBars.BarItem)

                B = FM.AggiungiVocePopMenu(NT.TR("DEFAULT"), {"EDITASCHEDAMOBILE", ROW, CEDettaglioMobile.TipoVisualizzazione.Base, "", "", 0}, My.Resources.Resources.cms_edit32, False)
                AddHandler B.ItemClick, AddressOf PremoBottonePOP
                MenuToAdd.Add(B)

                Dim MenuW As New List(Of DevExpress.XtraBars.BarItem)
                Dim Stringa As String = ""
                AggiungiMenuSchemiMobili(MenuW, CEDettaglioMobile.TipoVisualizzazione.Windows, ROW)
                If MenuW.Count > 1 Then
                    ' Str puts a leading space before positive numbers, so Trim turns " 2" into
                    ' "2". Three items give a caption ending in " (2)", while a submenu holding
                    ' only the new-scheme item gets no suffix.
                    Stringa = " (" & Trim(Str(MenuW.Count - 1)) & ")"
                Else
                    Stringa = ""
                End If
                MenuToAdd.Add(FM.AggiungiMenuPopMenu(NT.TR("WINDOWS") & Stringa, My.Resources.Resources.cms32, MenuW, False))


                Dim MenuWB As New List(Of DevExpress.XtraBars.BarItem)
                AggiungiMenuSchemiMobili(MenuWB, CEDettaglioMobile.TipoVisualizzazione.Web, ROW)
                If MenuWB.Count > 1 Then
                    Stringa = " (" & Trim(Str(MenuWB.Count - 1)) & ")"
                Else
                    Stringa = ""
                End If
                MenuToAdd.Add(FM.AggiungiMenuPopMenu(NT.TR("WEB") & Stringa, My.Resources.Resources.cms32, MenuWB, False))

                Dim MenuT As New List(Of DevExpress.XtraBars.BarItem)
                AggiungiMenuSchemiMobili(MenuT, CEDettaglioMobile.TipoVisualizzazione.Telefono, ROW)
                If MenuT.Count > 1 Then
                    Stringa = " (" & Trim(Str(MenuT.Count - 1)) & ")"
                Else
                    Stringa = ""
                End If
                MenuToAdd.Add(FM.AggiungiMenuPopMenu(NT.TR("TELEPHONE") & Stringa, My.Resources.Resources.cms32, MenuT, False))

                Dim MenuP As New List(Of DevExpress.XtraBars.BarItem)
                AggiungiMenuSchemiMobili(MenuP, CEDettaglioMobile.TipoVisualizzazione.Tablet, ROW)
                If MenuP.Count > 1 Then
                    Stringa = " (" & Trim(Str(MenuP.Count - 1)) & ")"
                Else
                    Stringa = ""
                End If
                MenuToAdd.Add(FM.AggiungiMenuPopMenu(NT.TR("TABLET") & Stringa, My.Resources.Resources.cms32, MenuP, False))

                ' The default item and the four submenus are grouped under one EDITCARDMOBILE
                ' menu, and the DUPCARDMOBILE item sits beside it.
                FM.AggiungiMenuPopMenu(NT.TR("EDITCARDMOBILE"), My.Resources.Resources.cms_edit32, MenuToAdd, True)

                B = FM.AggiungiVocePopMenu(NT.TR("DUPCARDMOBILE"), {"DUPCARDMOBILE", ROW}, My.Resources.Resources.cms_up32, True)
                AddHandler B.ItemClick, AddressOf PremoBottonePOP

                FM.PM.AddItems(FM.BottoniMenuPop.ToArray)
                FM.PM.ShowPopup(MousePosition)


            Case "AGGIUNGI"
                AggiungiTabella()

            Case "ELIMINA"
                Dim ROW As DataRow
                ROW = CTabella2.VistaGriglia.GetDataRow(CTabella2.VistaGriglia.FocusedRowHandle)

                If IsNothing(ROW) Then 'FINESTRA
                    FM.VisualizzaErrore(NT.TR("SELECTTABLETOREMOVE"))

                Else
                    ' The name is copied before the grid is reloaded and is used for the
                    ' EliminazioneTabella event at the end.
                    Dim Tabella As String = ROW("tablename")

                    ' DB.PreEliminaTabella receives the whole row. Only after it succeeds is the
                    ' grid reloaded, inside BeginDataUpdate and EndDataUpdate, so the view updates
                    ' once.
                    If Not DB.PreEliminaTabella(NT.Sistema, ROW, Errore) Then
                        FM.VisualizzaErrore(Errore.MessaggioErrore)
                        Exit Sub
                    End If

                    CTabella2.VistaGriglia.BeginDataUpdate()
                    If Not CaricaTabelle(Errore) Then
                        FM.VisualizzaErrore(Errore.MessaggioErrore)
                    End If
                    CTabella2.VistaGriglia.EndDataUpdate()

                    If Not IsNothing(Me.Diagramma) Then
                        Me.Diagramma.TabellaDati = CTabella2.TabellaDati
                        Me.Diagramma.DiagramControl1.Items.Clear()
                    End If

                    ' Sync, menu regeneration and options reload follow. An options reload failure
                    ' returns before EliminazioneTabella is raised.
                    FM.SincronizzaSilenzioso()

                    If Not IsNothing(FM) Then
                        FM.GeneraMenu(False, Errore)
                    End If

                    If Not IsNothing(FM.PaginaOpzioni) Then
                        If Not FM.PaginaOpzioni.CaricaOpzioni(Errore) Then
                            FM.VisualizzaErrore(Errore.MessaggioErrore)
                            Exit Sub
                        End If
                    End If

                    RaiseEvent EliminazioneTabella(Me, Tabella)

                End If


            Case "PARAMETRI"

                Dim ROW As DataRow
                ROW = CTabella2.VistaGriglia.GetDataRow(CTabella2.VistaGriglia.FocusedRowHandle)

                If IsNothing(ROW) Then 'TABELLA CORRENTE
                    FM.VisualizzaErrore(NT.TR("SELECTTABLETOEDIT"))
                    Exit Sub

                Else

                    ' Opens FTabella on the focused row with DaEditor set. Its MODATT is carried
                    ' over to the grid, and AggiuntaTabella is raised whether or not anything
                    ' changed.
                    Dim f As New FTabella
                    f.DaEditor = True
                    f.RigaTabella = ROW
                    f.ShowDialog()

                    If f.MODATT Then
                        Me.CTabella2.MODATT = True
                    End If

                    RaiseEvent AggiuntaTabella(Me, ROW("tablename"))
                End If

        End Select
    End Sub


    ''' <summary>
    ''' Nothing until VisualizzaDiagramma first runs. Other uses check for Nothing, except the
    ''' diagram button, which calls VisualizzaDiagramma just before.
    ''' </summary>
    Public Diagramma As CDiagrammiTabelle = Nothing
    ''' <summary>
    ''' Sets editable and displayable on every so_fields row of the table, each in its own UPDATE
    ''' with a fresh NT.NTID(). It then records each field gguid in SyncBOX and copies the same
    ''' values into the options page's field grid. Returns False on the first failing statement, or
    ''' with code E212X on an exception; errore is not reset on entry.
    ''' </summary>
    Private Function AggiornaPermessiCampi(Nometabella As String, Visualizzabile As Double, Editabile As Double, errore As CPocketSell.CErrore) As Boolean
        Try

            'EDITABLE'
            Dim SQL As String = "UPDATE so_fields SET tid=" & NT.NTID() & ","
            SQL &= "editable=" & Editabile.ToString() & ","
            SQL &= "ut='" & NT.CONVAP(NT.Sistema.NomeUtente) & "' WHERE tablename='" & NT.CONVAP(Nometabella) & "'"

            If Not NT.Sistema.EseguiSQL(SQL, errore, "227", False) Then
                Return False
            End If

            'DISPLAYABLE'
            SQL = "UPDATE so_fields SET tid=" & NT.NTID() & ","
            SQL &= "displayable=" & Visualizzabile.ToString() & ","
            SQL &= "ut='" & NT.CONVAP(NT.Sistema.NomeUtente) & "' WHERE tablename='" & NT.CONVAP(Nometabella) & "'"

            If Not NT.Sistema.EseguiSQL(SQL, errore, "226", False) Then
                Return False
            End If

            ' The gguids are read after both updates with no eli filter, so every field row of the
            ' table gets a SyncBOX entry.
            Dim TT As DataTable = NT.Sistema.Tabella("SELECT gguid from so_fields WHERE tablename='" & NT.CONVAP(Nometabella) & "'")
            For Each DRT As DataRow In TT.Rows
                DB.SalvainSyncBOX(NT.Sistema, "so_fields", DRT("gguid"), 0)
            Next

            If Not IsNothing(FM.PaginaOpzioni) Then
                FM.PaginaOpzioni.CEditorCampi1.CTabella3.VistaGriglia.BeginDataUpdate()

                ' In-memory rows of CTabella3 are matched by tablename and get both the bitwise
                ' and text columns, so the field grid shows the new values without a reload.
                Dim T As DataTable = FM.PaginaOpzioni.CEditorCampi1.CTabella3.TabellaDati
                For Each DR As DataRow In T.Rows
                    If DR("tablename") = Nometabella Then
                        DR("editable") = Editabile
                        DR("displayable") = Visualizzabile
                        DR("tvisualizzabile") = DB.GeneraStringaCategorieUtenti(NT.Sistema, DR("displayable"))
                        DR("teditabile") = DB.GeneraStringaCategorieUtenti(NT.Sistema, DR("editable"))

                    End If
                Next

                FM.PaginaOpzioni.CEditorCampi1.CTabella3.VistaGriglia.EndDataUpdate()

            End If

        Catch ex As Exception
            errore.CodiceErrore = "E212X"
            errore.MessaggioErrore = ex.Message
            Return False
        End Try

        Return True
    End Function

    ''' <summary>
    ''' EliminaTabelle and EliminaCampi queue table rows and field descriptors (keys gguid,
    ''' tablename, nomecampo) for Salva. Salva sets eli = 1 on them and then clears both lists. A
    ''' failure returns before the clear, so queued items remain for the next Salva.
    ''' </summary>
    Public EliminaTabelle As New List(Of DataRow)
    Public EliminaCampi As New List(Of Dictionary(Of String, String))

    ''' <summary>
    ''' Commits the grid in stages. It stores a rewind snapshot of the rows marked NN, optionally
    ''' asks which related objects receive permission changes, saves each marked row while
    ''' collecting related tables in NP, and writes NP's permissions. It then applies the queued
    ''' deletions and reloads shared lists. MODATT goes False only when every stage succeeds.
    ''' </summary>
    Public Function Salva(ByRef errore As CPocketSell.CErrore) As Boolean Implements IOpzioni.Salva
        errore.Reset()

        Try

            ' Closing and posting the editor commits the cell being edited, so its value is
            ' included in the save.
            Me.CTabella2.VistaGriglia.CloseEditor()
            Me.CTabella2.VistaGriglia.PostEditor()

            Dim T As DataTable = Me.CTabella2.Griglia.DataSource

            Dim DR As DataRow
            Dim SQL As String = ""

            Dim L As New List(Of String)
            For Each DR In T.Rows
                ' Rows in the Deleted state are skipped, because reading their fields raises an
                ' exception.
                If DR.RowState <> DataRowState.Deleted Then
                    If DR("NN") = True Then
                        L.Add(DR("gguid"))
                    End If
                End If
            Next

            If L.Count > 0 Then
                Dim SC As String = ""
                Dim D As New Dictionary(Of String, Object)
                D.Add("tables", New List(Of Object))

                ' The snapshot is read from so_tables before any row is saved, so the package
                ' holds the values as they were before this save. Each column goes through
                ' DB.ControllaNull.
                Dim TT As DataTable = NT.Sistema.Tabella("SELECT * FROM so_tables")
                For Each DR In TT.Rows
                    If L.Contains(DR("gguid")) Then
                        SC &= DR("tablename") & ","
                        Dim D2 As New Dictionary(Of String, Object)
                        For Each CC As DataColumn In TT.Columns
                            D2.Add(CC.ColumnName, DB.ControllaNull(CC, DR(CC.ColumnName)))
                        Next
                        D("tables").Add(D2)
                    End If
                Next

                ' The trailing comma is dropped for the package label: "clienti,ordini," becomes
                ' "clienti,ordini".
                SC = Mid(SC, 1, Len(SC) - 1)


                NT.SalvaPacchettoRewind(NT.Sistema, D, NT.TR("MODIFYTABLE2") & " (" & SC & ")", errore)

            End If

            ' All three options default to 1. These defaults apply when no row needs the dialog
            ' and when the dialog is closed with X.
            Dim PERMCAMPI As Integer = 1
            Dim PERMSTANDARD As Integer = 1
            Dim PERMADV As Integer = 1

            For Each DR In T.Rows
                If DR.RowState <> DataRowState.Deleted Then
                    ' The dialog appears at most once per save, for the first row with NN True and
                    ' DD 1. Its answers then apply to every such row.
                    If DR("NN") = True AndAlso DR("DD") = 1 Then
                        Dim FSV As New FSceltaSuVGriglia
                        FSV.Text = NT.TR("UPDATEPERMITS")

                        FSV.AggiungiRiga(NT.TR("FIELDS"), "FIELDS", FSceltaSuVGriglia.TipoRiga.Check, Nothing)
                        FSV.Valore("FIELDS") = 1

                        FSV.AggiungiRiga(NT.TR("ADDICTIONALTABLE"), "ADDICTIONALTABLE", FSceltaSuVGriglia.TipoRiga.Check, Nothing)
                        FSV.Valore("ADDICTIONALTABLE") = 1

                        FSV.AggiungiRiga(NT.TR("SUBTABS3"), "SUBTABS3", FSceltaSuVGriglia.TipoRiga.Check, Nothing)
                        FSV.Valore("SUBTABS3") = 1

                        FSV.Height = 300

                        FSV.ShowDialog()
                        If FSV.ChiusoConX Then
                            Exit For
                        Else
                            PERMCAMPI = FSV.Valore("FIELDS")
                            PERMADV = FSV.Valore("ADDICTIONALTABLE")
                            PERMSTANDARD = FSV.Valore("SUBTABS3")
                        End If

                        Exit For

                    End If
                End If
            Next

            Dim LT As New List(Of String)
            Dim NP As New Dictionary(Of String, Dictionary(Of String, Double))

            For Each DR In T.Rows
                If DR.RowState <> DataRowState.Deleted Then

                    LT.Add(DR("tablename"))

                    If DR("NN") = True Then
                        ' A failure returns at once. Earlier rows stay saved, and queued deletions
                        ' and NP permissions are not applied.
                        If Not DB.SalvaRigaTabella(NT.Sistema, DR, errore) Then
                            Return False
                        End If

                        ' With PERMCAMPI, the fields of the row's own table get its displayable
                        ' and editable values.
                        If DR("DD") = 1 And PERMCAMPI = 1 Then
                            If Not AggiornaPermessiCampi(DR("tablename"), DR("displayable"), DR("editable"), errore) Then
                                Return False
                            End If
                        End If

                        'TABELLE AGGIUNTIVE'
                        If DR("DD") = 1 And PERMADV = 1 Then

                            ' NP maps a related table name to the five permission values of the
                            ' edited row. Because of the ContainsKey checks, the first row to
                            ' claim a name wins. For TTYPE 4 the related table is tablename plus
                            ' NT.SuffissoRighe, and "additionals_tables" lists more names as JSON
                            ' values. Each name is used only if DB.EsisteTabella confirms it.
                            Dim PR As Dictionary(Of String, Object) = NT.ConvertiInDizionario(DR("param"))

                            If Not IsNothing(PR) AndAlso PR.ContainsKey("TTYPE") Then
                                If PR("TTYPE") = 4 Then
                                    If DB.EsisteTabella(DR("tablename") & NT.SuffissoRighe, NT.Sistema) Then
                                        If Not NP.ContainsKey(DR("tablename") & NT.SuffissoRighe) Then
                                            Dim RT As New Dictionary(Of String, Double)
                                            RT.Add("displayable", DR("displayable"))
                                            RT.Add("editable", DR("editable"))
                                            RT.Add("eliminable", DR("eliminable"))
                                            RT.Add("syncyes", DR("syncyes"))
                                            RT.Add("syncsel", DR("syncsel"))
                                            NP.Add(DR("tablename") & NT.SuffissoRighe, RT)
                                        End If
                                    End If
                                End If
                            End If

                            If Not IsNothing(PR) AndAlso PR.ContainsKey("additionals_tables") Then
                                For Each A As Newtonsoft.Json.Linq.JValue In PR("additionals_tables")
                                    If Not NP.ContainsKey(A.ToString) Then
                                        If DB.EsisteTabella(A.ToString, NT.Sistema) Then
                                            Dim RT As New Dictionary(Of String, Double)
                                            RT.Add("displayable", DR("displayable"))
                                            RT.Add("editable", DR("editable"))
                                            RT.Add("eliminable", DR("eliminable"))
                                            RT.Add("syncyes", DR("syncyes"))
                                            RT.Add("syncsel", DR("syncsel"))
                                            NP.Add(A.ToString, RT)
                                        End If
                                    End If
                                Next
                            End If
                        End If

                        'SOTTOTABELLE'
                        If DR("DD") = 1 And PERMSTANDARD = 1 Then
                            ' With PERMSTANDARD, each field of fieldtype 20 with eli = 0 names one
                            ' table in its param key ntab and more in the subtab array. Subtab
                            ' entries with an empty ntab are skipped.
                            Dim TT As DataTable = NT.Sistema.Tabella("SELECT * FROM so_fields WHERE tablename='" & NT.CONVAP(DR("tablename").ToString) & "' AND fieldtype = 20 and eli=0")
                            For Each rw As DataRow In TT.Rows
                                Dim PR As Dictionary(Of String, Object) = NT.ConvertiInDizionario(rw("param"))
                                If Not NP.ContainsKey(PR("ntab")) Then
                                    If DB.EsisteTabella(PR("ntab"), NT.Sistema) Then
                                        Dim RT As New Dictionary(Of String, Double)
                                        RT.Add("displayable", DR("displayable"))
                                        RT.Add("editable", DR("editable"))
                                        RT.Add("eliminable", DR("eliminable"))
                                        RT.Add("syncyes", DR("syncyes"))
                                        RT.Add("syncsel", DR("syncsel"))
                                        NP.Add(PR("ntab"), RT)
                                    End If
                                End If
                                For Each S As Newtonsoft.Json.Linq.JObject In PR("subtab")
                                    If S("ntab").ToString <> "" Then
                                        If Not NP.ContainsKey(S("ntab").ToString) Then
                                            If DB.EsisteTabella(S("ntab").ToString, NT.Sistema) Then
                                                Dim RT As New Dictionary(Of String, Double)
                                                RT.Add("displayable", DR("displayable"))
                                                RT.Add("editable", DR("editable"))
                                                RT.Add("eliminable", DR("eliminable"))
                                                RT.Add("syncyes", DR("syncyes"))
                                                RT.Add("syncsel", DR("syncsel"))
                                                NP.Add(S("ntab").ToString, RT)
                                            End If
                                        End If
                                    End If
                                Next
                            Next
                        End If


                        If Not IsNothing(FM.PaginaOpzioni) Then

                            FM.PaginaOpzioni.CEditorDatiTabelle1.CTabella4.VistaGriglia.BeginDataUpdate()

                            ' With TACC 1 and NT.NPER(displayable) True, the table is added to the
                            ' options page data-tables grid once, with CC 0 and NN False.
                            ' Otherwise its row there is removed, and CTabella5's TabellaDB is
                            ' cleared if it shows that table.
                            Dim PR As Dictionary(Of String, Object) = NT.ConvertiInDizionario(DR("param"))

                            If Not IsNothing(PR) Then
                                If PR.ContainsKey("TACC") Then
                                    If PR("TACC") = 1 And NT.NPER(DR("displayable")) Then 'TABELLA DATI 1

                                        Dim FD1 As Boolean = False
                                        Dim TDD As DataTable = FM.PaginaOpzioni.CEditorDatiTabelle1.CTabella4.TabellaDati
                                        For Each DRD As DataRow In TDD.Rows
                                            If DRD("tablename") = DR("tablename") Then
                                                FD1 = True
                                                Exit For
                                            End If
                                        Next

                                        If Not FD1 Then
                                            Dim NDR As DataRow = TDD.NewRow
                                            NDR("tablename") = DR("tablename")
                                            NDR("etichetta") = DR("tablelabel")
                                            NDR("CC") = 0
                                            NDR("NN") = False
                                            TDD.Rows.Add(NDR)
                                        End If

                                    Else
                                        Dim TDD As DataTable = FM.PaginaOpzioni.CEditorDatiTabelle1.CTabella4.TabellaDati
                                        For Each DRD As DataRow In TDD.Rows
                                            If DRD("tablename") = DR("tablename") Then
                                                ' The loop exits right after Remove, so enumeration
                                                ' never resumes over the changed Rows collection.
                                                TDD.Rows.Remove(DRD)

                                                If Not IsNothing(FM.PaginaOpzioni.CEditorDatiTabelle1.CTabella5.TabellaDB) AndAlso FM.PaginaOpzioni.CEditorDatiTabelle1.CTabella5.TabellaDB.NomeTabella = DR("tablename") Then
                                                    FM.PaginaOpzioni.CEditorDatiTabelle1.CTabella5.TabellaDB = Nothing
                                                End If

                                                Exit For
                                            End If
                                        Next
                                    End If
                                End If
                            End If
                            FM.PaginaOpzioni.CEditorDatiTabelle1.CTabella4.VistaGriglia.EndDataUpdate()
                        End If

                        ' Clearing DD stops the next save from repeating the propagation for this
                        ' row. It is reached only for rows with NN True.
                        DR("DD") = 0

                    End If
                End If
            Next

            'AGGIORNA PERMESSI TABELLE ADDIZIONALI'
            Dim LK As New List(Of String)(NP.Keys)
            ' Each collected table gets all five values in one so_tables UPDATE. With PERMCAMPI at
            ' 1, its fields follow through AggiornaPermessiCampi. The Double values are
            ' concatenated into the statement as text.
            Dim PT As Dictionary(Of String, Double)
            For Each K As String In LK
                PT = NP(K)
                SQL = "UPDATE so_tables SET tid =" & NT.NTID() & ","
                SQL &= "displayable=" & PT("displayable") & ","
                SQL &= "editable=" & PT("editable") & ","
                SQL &= "eliminable=" & PT("eliminable") & ","
                SQL &= "syncyes=" & PT("syncyes") & ","
                SQL &= "syncsel=" & PT("syncsel")
                SQL &= " WHERE tablename='" & NT.CONVAP(K) & "'"

                If Not NT.Sistema.EseguiSQL(SQL, errore, "240B", False) Then
                    Return False
                End If

                If PERMCAMPI = 1 Then
                    If Not AggiornaPermessiCampi(K, PT("displayable"), PT("editable"), errore) Then
                        Return False
                    End If
                End If
            Next

            ' The same values, together with regenerated text columns, are copied into matching
            ' rows of the options page's CEditorTabelle1 grid, so its display agrees with the
            ' database.
            If Not IsNothing(FM.PaginaOpzioni) Then
                FM.PaginaOpzioni.CEditorTabelle1.CTabella2.VistaGriglia.BeginDataUpdate()
                Dim TT As DataTable = FM.PaginaOpzioni.CEditorTabelle1.CTabella2.TabellaDati
                For Each K As String In LK
                    For Each DRT As DataRow In TT.Rows
                        If DRT("tablename") = K Then
                            DRT("editable") = NP(K)("editable")
                            DRT("displayable") = NP(K)("displayable")
                            DRT("eliminable") = NP(K)("eliminable")
                            DRT("syncyes") = NP(K)("syncyes")
                            DRT("syncsel") = NP(K)("syncsel")
                            DRT("tvisualizzabile") = DB.GeneraStringaCategorieUtenti(NT.Sistema, DRT("displayable"))
                            DRT("teliminabile") = DB.GeneraStringaCategorieUtenti(NT.Sistema, DRT("eliminable"))
                            DRT("teditabile") = DB.GeneraStringaCategorieUtenti(NT.Sistema, DRT("editable"))
                            DRT("tscaricabile_si") = DB.GeneraStringaCategorieUtenti(NT.Sistema, DRT("syncyes"))
                            DRT("tscaricabile_sel") = DB.GeneraStringaCategorieUtenti(NT.Sistema, DRT("syncsel"))

                        End If
                    Next
                Next

                FM.PaginaOpzioni.CEditorTabelle1.CTabella2.VistaGriglia.EndDataUpdate()
            End If

            'ELIMINAZIONE DI TABELLE LOGICA'
            Dim FT As Boolean = False
            ' Logical deletion sets eli to 1 by gguid, skipping empty gguids and those exactly 6
            ' characters long. FT records whether at least one statement ran.
            For Each DR In EliminaTabelle
                If DR("gguid") <> "" And Len(DR("gguid")) <> 6 Then
                    SQL = "UPDATE so_tables SET tid=" & NT.NTID() & ","
                    SQL &= "eli=1,"
                    SQL &= "ut='" & NT.CONVAP(NT.Sistema.NomeUtente) & "' WHERE GGUID='" & DR("gguid") & "'"

                    If Not NT.Sistema.EseguiSQL(SQL, errore, "240", False) Then
                        Return False
                    End If

                    FT = True
                End If
            Next

            'ELIMINA CAMPI'

            For Each DC As Dictionary(Of String, String) In EliminaCampi
                ' Queued fields follow the same gguid rule. Each deleted field also gets a SyncBOX
                ' entry and an FM.AggiornaColonne call with its table and field names.
                If DC("gguid") <> "" And Len(DC("gguid")) <> 6 Then
                    SQL = "UPDATE so_fields SET tid=" & NT.NTID() & ","
                    SQL &= "eli=1,"
                    SQL &= "ut='" & NT.CONVAP(NT.Sistema.NomeUtente) & "' WHERE GGUID='" & DC("gguid") & "'"

                    If Not NT.Sistema.EseguiSQL(SQL, errore, "225", False) Then
                        Return False
                    End If

                    DB.SalvainSyncBOX(NT.Sistema, "so_fields", DC("gguid"), 0)

                    FT = True

                    If Not FM.AggiornaColonne(DC("tablename"), DC("nomecampo"), True, errore) Then
                        Return False
                    End If

                End If
            Next
            EliminaCampi.Clear()

            ' Once FT is set, EliminazioneTabella is raised for every queued table row, including
            ' rows the gguid check passed over.
            If FT Then
                For Each DR In EliminaTabelle
                    RaiseEvent EliminazioneTabella(Me, DR("tablename"))
                Next
            End If
            EliminaTabelle.Clear()

            ' The reloads run in this order: ripartitori confirmations, base tables, clearing
            ' DB.ElencoTabelleDB, then lists. Any failure returns before MODATT is reset.
            If Not NT.Sistema.CaricaConfermeRipartitori(errore) Then
                Return False
            End If

            If Not DB.CaricaTabelleBase(NT.Sistema, errore) Then
                Return False
            End If

            DB.ElencoTabelleDB.Clear()

            'AGGIORNA ELENCO LISTE'
            If Not NT.Sistema.CaricaListe(errore) Then
                Return False
            End If

            ' Reached only after every earlier step succeeded.
            Me.CTabella2.MODATT = False

        Catch ex As Exception
            errore.CodiceErrore = "E212"
            errore.MessaggioErrore = ex.Message
            Return False
        End Try

        Return True

    End Function


    Public Sub New()

        ' Chiamata richiesta dalla finestra di progettazione.
        InitializeComponent()

        ' Aggiungere le eventuali istruzioni di inizializzazione dopo la chiamata a InitializeComponent().

        Me.BackColor = NT.ColoreSfondo
        ' Hiding the tab header means the two pages of XtraTabControl1 are switched only from
        ' code.
        Me.CTabella2.Sfondo = NT.ColoreSfondo

        Me.CTabella2.VistaGriglia.OptionsView.ColumnAutoWidth = False

        XtraTabControl1.ShowTabHeader = DevExpress.Utils.DefaultBoolean.False

        XtraTabPage1.BackColor = NT.ColoreSfondo

        PictureBox1.Image = My.Resources.Resources.risk_128

        Label1.Text = NT.TR("ALLERTPERTABLE")

    End Sub

    ''' <summary>
    ''' The tab page holding this editor. It is passed as TABPrecedente to every detail editor
    ''' opened from here, and it is not assigned anywhere in this class.
    ''' </summary>
    Public Property PaginaTAB As DevExpress.XtraTab.XtraTabPage = Nothing
    ''' <summary>
    ''' Behaves like the PARAMETRI button, but uses the double-clicked row instead of the focused
    ''' one.
    ''' </summary>
    Private Sub CTabella2_DoppioClickRiga(Sender As CTabella, Riga As DataRow) Handles CTabella2.DoppioClickRiga
        If IsNothing(Riga) Then
            FM.VisualizzaErrore(NT.TR("SELECTTABLETOEDIT"))
            Exit Sub
        End If

        Dim f As New FTabella
        f.DaEditor = True
        f.RigaTabella = Riga
        f.ShowDialog()

        If f.MODATT Then
            Me.CTabella2.MODATT = True

        End If

        RaiseEvent AggiuntaTabella(Me, Riga("tablename"))
    End Sub

    ''' <summary>
    ''' Rebuilds the permission columns after the user categories change, in three passes. First the
    ''' text columns are converted to bits. Then every checked combo tagged "##categorieutenti##" is
    ''' refilled from NT.Sistema.CategorieUtenti. Finally the bits are turned back into text, and NN
    ''' is set on each row whose text changed so Salva writes it. The bit pass reads the texts, so
    ''' it must run before they are regenerated.
    ''' </summary>
    Public Function AggiornaCategorieUtenti(ByRef errore As CPocketSell.CErrore) As Boolean
        errore.Reset()
        Me.CTabella2.VistaGriglia.CloseEditor()
        Me.CTabella2.VistaGriglia.PostEditor()

        Try

            Me.CTabella2.VistaGriglia.BeginDataUpdate()
            For Each CDR As DataRow In Me.CTabella2.TabellaDati.Rows
                CDR("displayable") = DB.GeneraBitWiseCategorieUtenti(NT.Sistema, CDR("tvisualizzabile"))
                CDR("eliminable") = DB.GeneraBitWiseCategorieUtenti(NT.Sistema, CDR("teliminabile"))
                CDR("editable") = DB.GeneraBitWiseCategorieUtenti(NT.Sistema, CDR("teditabile"))
                CDR("syncyes") = DB.GeneraBitWiseCategorieUtenti(NT.Sistema, CDR("tscaricabile_si"))
                CDR("syncsel") = DB.GeneraBitWiseCategorieUtenti(NT.Sistema, CDR("tscaricabile_sel"))
            Next

            ' Only repository items whose Tag is exactly "##categorieutenti##" are refilled; other
            ' checked combos keep their items.
            For Each rp As Object In Me.CTabella2.VistaGriglia.GridControl.RepositoryItems

                If TypeOf (rp) Is DevExpress.XtraEditors.Repository.RepositoryItemCheckedComboBoxEdit Then
                    Dim DC As DevExpress.XtraEditors.Repository.RepositoryItemCheckedComboBoxEdit
                    DC = rp
                    If DC.Tag = "##categorieutenti##" Then
                        DC.Items.Clear()
                        For Each CD As CDati.DatCategoriaBitWise In NT.Sistema.CategorieUtenti
                            DC.Items.Add(CD.NomeCategoria)
                        Next
                    End If
                End If

            Next

            For Each CDR As DataRow In Me.CTabella2.TabellaDati.Rows
                ' A row whose text, rebuilt from its bits, differs from what it showed gets NN
                ' True. Rows that match keep their NN value.
                Dim SVIS As String = DB.GeneraStringaCategorieUtenti(NT.Sistema, CDR("displayable"))
                If SVIS <> CDR("tvisualizzabile") Then
                    CDR("tvisualizzabile") = SVIS
                    CDR("NN") = True
                End If

                SVIS = DB.GeneraStringaCategorieUtenti(NT.Sistema, CDR("eliminable"))
                If SVIS <> CDR("teliminabile") Then
                    CDR("teliminabile") = SVIS
                    CDR("NN") = True
                End If

                SVIS = DB.GeneraStringaCategorieUtenti(NT.Sistema, CDR("editable"))
                If SVIS <> CDR("teditabile") Then
                    CDR("teditabile") = SVIS
                    CDR("NN") = True
                End If

                SVIS = DB.GeneraStringaCategorieUtenti(NT.Sistema, CDR("syncyes"))
                If SVIS <> CDR("tscaricabile_si") Then
                    CDR("tscaricabile_si") = SVIS
                    CDR("NN") = True
                End If

                SVIS = DB.GeneraStringaCategorieUtenti(NT.Sistema, CDR("syncsel"))
                If SVIS <> CDR("tscaricabile_sel") Then
                    CDR("tscaricabile_sel") = SVIS
                    CDR("NN") = True
                End If

            Next

            Me.CTabella2.VistaGriglia.EndDataUpdate()

            ' MODATT is set True even when no row's text changed.
            Me.CTabella2.MODATT = True

        Catch ex As Exception
            ' EndDataUpdate is also called on failure, so the view is not left in update mode
            ' after an error.
            Me.CTabella2.VistaGriglia.EndDataUpdate()
            errore.CodiceErrore = "E213"
            errore.MessaggioErrore = ex.Message

            Return False
        End Try

        Return True

    End Function

    Private Sub CTabella2_CambioValore(Campo As CDati.CCampoControllo) Handles CTabella2.CambioValore

    End Sub

    ''' <summary>
    ''' Maps the edited text column to its stored bitwise column. The so_tables value is compared
    ''' with the bits of the new text, and DD is set to 1 when they differ. Edits to other columns
    ''' leave S empty and do nothing, and DD is never set back to 0 here.
    ''' </summary>
    Private Sub CTabella2_CambioValoriTabella(Tabella As CTabella, Campo As CDati.CCampoControllo, Riga As DataRow, CalcolaEspressioni As Boolean) Handles CTabella2.CambioValoriTabella
        Try

            Dim S As String = ""
            If Campo.NomeCampo = "tvisualizzabile" Then S = "displayable"
            If Campo.NomeCampo = "teditabile" Then S = "editable"
            If Campo.NomeCampo = "teliminabile" Then S = "eliminable"
            If Campo.NomeCampo = "tscaricabile_si" Then S = "syncyes"
            If Campo.NomeCampo = "tscaricabile_sel" Then S = "syncsel"

            If S <> "" Then
                ' The comparison is against the database rather than the grid's bitwise column, so
                ' it measures the difference from the saved state even after several edits.
                Dim TT As DataTable = NT.Sistema.Tabella("SELECT " & S & " FROM so_tables WHERE tablename='" & NT.CONVAP(Riga("tablename").ToString) & "'")
                If TT.Rows.Count > 0 Then
                    If TT.Rows(0)(S) <> DB.GeneraBitWiseCategorieUtenti(NT.Sistema, Riga(Campo.NomeCampo)) Then
                        Riga("DD") = 1
                    End If
                End If
                TT.Dispose()
                TT = Nothing

            End If

        Catch ex As Exception
            ' Errors are shown to the user rather than rethrown, since this runs inside a grid
            ' event.
            FM.VisualizzaErrore(ex.Message)
        End Try
    End Sub

    Private Sub CTabella2_PremutoGuida(sender As Object) Handles CTabella2.PremutoGuida
        ' The help and video buttons pass the keys "table" and "table_v" to NT.LinkRedirect and
        ' show errore's message when it fails.
        If Not NT.LinkRedirect("table", Errore) Then
            FM.VisualizzaErrore(Errore.MessaggioErrore)
            Exit Sub
        End If
    End Sub

    Private Sub CTabella2_PremutoVideo(sender As Object) Handles CTabella2.PremutoVideo
        If Not NT.LinkRedirect("table_v", Errore) Then
            FM.VisualizzaErrore(Errore.MessaggioErrore)
            Exit Sub
        End If
    End Sub
End Class
