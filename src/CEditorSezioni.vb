' Provides an editor for the rows of the so_forms table, shown in the grid CTabella4 and exposed
' to its host through IOpzioni. CaricaModuli must run first: it builds the grid columns once and
' loads so_forms, adding the text columns tvisualizzabile, ttipo_client, ttipo_modulo, ticona and
' the flag CC, which the other methods read and write. Edits are tracked per row with NN and
' overall with CTabella4.MODATT. Salva validates the rows, writes the flagged ones back and
' permanently deletes those collected in RigheEliminate. Toolbar verbs open popup menus whose item
' Tags carry a verb plus arguments, and PremoBottonePOP dispatches on them.
Imports DevExpress.XtraBars
Imports DevExpress.XtraBars.Docking2010
Imports DevExpress.XtraEditors
Imports Newtonsoft.Json.Linq

''' <summary>
''' Implements IOpzioni, so the host reads MODATT to learn about unsaved changes and calls Salva to
''' store them.
''' </summary>
Friend Class CEditorSezioni
    Implements IOpzioni


    ''' <summary>
    ''' Holds the gguid of every row removed through the ELIMINA verb. Salva permanently deletes the
    ''' entries that are neither empty nor 6 characters long, then clears the list.
    ''' </summary>
    Private RigheEliminate As New List(Of String)

    ''' <summary>
    ''' Mirrors CTabella4.MODATT. It becomes True when AggiornaTabelle blanks a table or when the
    ''' parameters dialog reports a change, and it stays True until Salva completes.
    ''' </summary>
    Public ReadOnly Property MODATT As Boolean Implements IOpzioni.MODATT
        Get
            If CTabella4.MODATT = True Then
                Return True
            Else
                Return False
            End If

        End Get
    End Property

    ''' <summary>
    ''' Refills every combo repository item tagged "##elencotabelle##" with the current table list.
    ''' It then blanks the tablename of any row whose table no longer exists and sets NN and MODATT,
    ''' so that Salva writes the change back. Any exception is returned as E201.
    ''' </summary>
    Public Function AggiornaTabelle(ByRef errore As CPocketSell.CErrore) As Boolean

        ' Commits any cell still being edited before its combo items are replaced, so a pending
        ' value is not lost.
        CTabella4.VistaGriglia.CloseEditor()
        CTabella4.VistaGriglia.PostEditor()

        errore.Reset()

        Try

            ' Only the keys, which are the table names, are used. The Double values are ignored
            ' here.
            Dim DizTabelle As Dictionary(Of String, Double) = MMain.NT.Sistema.ElencoTabelle
            Dim ListaTabelle As New List(Of String)(DizTabelle.Keys)

            For Each item In CTabella4.VistaGriglia.GridControl.RepositoryItems
                If TypeOf item Is Repository.RepositoryItemComboBox Then
                    Dim combo As Repository.RepositoryItemComboBox = item
                    If CType(combo, Repository.RepositoryItem).Tag = "##elencotabelle##" Then
                        combo.Items.Clear()

                        ' The empty first entry lets a row have no table, matching the "" stored
                        ' in tablename.
                        combo.Items.Add("")

                        For Each TabellaS In ListaTabelle
                            ' Non-SuperU users do not see names whose first three characters are
                            ' "so_" or "lo_", compared without case. For example, "SO_forms" is
                            ' hidden while "orders" is listed.
                            If MMain.NT.SuperU = False Then
                                If LCase(Mid(TabellaS, 1, 3)) <> "so_" And LCase(Mid(TabellaS, 1, 3)) <> "lo_" Then
                                    combo.Items.Add(TabellaS)
                                End If

                            Else
                                combo.Items.Add(TabellaS)
                            End If
                        Next

                    End If
                End If
            Next

            CTabella4.VistaGriglia.CloseEditor()
            CTabella4.VistaGriglia.PostEditor()

            ' Grid refresh is suspended while rows are rewritten, and resumed by EndDataUpdate
            ' below.
            CTabella4.VistaGriglia.BeginDataUpdate()

            For Each RigaD As DataRow In CTabella4.TabellaDati.Rows
                ' The match uses List.Contains, which compares exactly, so a stored "Orders" is
                ' cleared if the list only holds "orders". External-section rows already have an
                ' empty tablename after loading, so they are never touched.
                If RigaD("tablename").ToString <> "" AndAlso ListaTabelle.Contains(RigaD("tablename")) = False Then
                    RigaD("tablename") = ""
                    RigaD("NN") = True

                    CTabella4.MODATT = True
                End If
            Next

            CTabella4.VistaGriglia.EndDataUpdate()

        Catch ex As Exception
            errore.CodiceErrore = "E201"
            errore.MessaggioErrore = ex.Message
            Return False
        End Try

        Return True
    End Function

    ''' <summary>
    ''' On the first call, or whenever there are no columns or no data table, this configures the
    ''' buttons and columns. Every call then reloads so_forms ordered by ind. It returns False as
    ''' soon as a column cannot be added, and returns E202 on an exception.
    ''' </summary>
    Public Function CaricaModuli(ByRef errore As CPocketSell.CErrore) As Boolean
        errore.Reset()

        Try

            If CTabella4.VistaGriglia.Columns.Count = 0 Or IsNothing(CTabella4.TabellaDati) = True Then

                ' Removes any columns left from a partly built grid, for example after an earlier
                ' call failed midway and never set TabellaDati.
                CTabella4.VistaGriglia.Columns.Clear()


                CTabella4.ColonneBloccate = True
                CTabella4(CTabella.TipoBottone.Aggiungi) = True
                CTabella4(CTabella.TipoBottone.Elimina) = True

                CTabella4.SelezioneMultipla = False


                CTabella4.VisualizzaBottoniSettaggi = True
                CTabella4.VisualizzaBottoneTabella = False
                CTabella4.VisualizzaBottoneGuida = True
                CTabella4.VisualizzaBottoneVideo = True

                ' The verbs PARAMETRI, DUPLICASEZIONE and ESPORTAMODULO are the ones dispatched in
                ' CTabella4_EventoBottonePremuto.
                CTabella4.AggiungiBottone(MMain.NT.TR("PARAMETER"), "PARAMETRI", My.Resources.Resources.penna16)
                CTabella4.AggiungiBottone(MMain.NT.TR("DUPLICATESECTION"), "DUPLICASEZIONE", My.Resources.Resources.duplicate16)
                CTabella4.AggiungiBottone(MMain.NT.TR("EXPORTFORM"), "ESPORTAMODULO", My.Resources.Resources.esporta16)


                Dim colonna As DevExpress.XtraGrid.Columns.GridColumn


                colonna = MMain.DB.AggiungiColonnaGriglia(MMain.NT.Sistema, CTabella4.VistaGriglia, CTabella4, _
                       New CDati.CCampo(CDati.TipoCampo.NumeroIntero, "ind", MMain.NT.TR("INDEX"), 50, Color.White, Color.SteelBlue), False, errore, False)
                ' If a column cannot be added, the method returns at once and leaves the grid
                ' partly configured. Because TabellaDati is still unset, the next call rebuilds
                ' the grid from scratch.
                If IsNothing(colonna) Then Return False

                colonna.OptionsColumn.FixedWidth = True

                colonna.ToolTip = ""

                colonna = MMain.DB.AggiungiColonnaGriglia(MMain.NT.Sistema, CTabella4.VistaGriglia, CTabella4, _
                       New CDati.CCampo(CDati.TipoCampo.Testo, "formlabel", MMain.NT.TR("FORMNAME"), 150, MMain.NT.ColoreTestoColonna, MMain.NT.ColoreSfondoColonna), True, errore, False)

                If IsNothing(colonna) Then Return False


                colonna.ToolTip = ""

                ' Binds to the text column tvisualizzabile. Its value is derived from the numeric
                ' displayable field at load time and is converted back into bits by Salva.
                colonna = MMain.DB.AggiungiColonnaGriglia(MMain.NT.Sistema, CTabella4.VistaGriglia, CTabella4, _
                       New CDati.CCampo(CDati.TipoCampo.CategorieUtenti, "tvisualizzabile", MMain.NT.TR("DISPLAYABLE"), 150, MMain.NT.ColoreTestoColonna, MMain.NT.ColoreSfondoColonna), True, errore, False)
                If IsNothing(colonna) Then Return False

                colonna.OptionsColumn.FixedWidth = True

                colonna.ToolTip = ""


                colonna = MMain.DB.AggiungiColonnaGriglia(MMain.NT.Sistema, CTabella4.VistaGriglia, CTabella4, _
                       New CDati.CCampo(CDati.TipoCampo.CategorieClient, "ttipo_client", MMain.NT.TR("CLIENTTYPE"), 150, MMain.NT.ColoreTestoColonna, MMain.NT.ColoreSfondoColonna), True, errore, False)

                If IsNothing(colonna) Then Return False

                colonna.OptionsColumn.FixedWidth = True

                colonna.ToolTip = ""


                colonna = MMain.DB.AggiungiColonnaGriglia(MMain.NT.Sistema, CTabella4.VistaGriglia, CTabella4, _
                       New CDati.CCampo(CDati.TipoCampo.ElencoTipiModulo, "ttipo_modulo", MMain.NT.TR("TYPE"), 150, MMain.NT.ColoreTestoColonna, MMain.NT.ColoreSfondoColonna), True, errore, False)

                If IsNothing(colonna) Then Return False

                colonna.OptionsColumn.FixedWidth = True

                colonna.ToolTip = ""

                ' External sections are appended to the module-type combo with a "**" prefix, so a
                ' section named "Orders" shows as "**Orders". Salva treats any ttipo_modulo
                ' starting with "**" as formtype -1.
                Dim combo As Repository.RepositoryItemComboBox = colonna.ColumnEdit

                Dim lista As New List(Of String)(MMain.NT.Sistema.ListaSezioniEsterne.Keys)

                For Each key In lista
                    combo.Items.Add("**" & MMain.NT.Sistema.ListaSezioniEsterne(key).SectionName)
                Next

                ' The combo of this column is one of those that AggiornaTabelle refills when the
                ' list of tables changes.
                colonna = MMain.DB.AggiungiColonnaGriglia(MMain.NT.Sistema, CTabella4.VistaGriglia, CTabella4, _
                       New CDati.CCampo(CDati.TipoCampo.ElencoTabelle, "tablename", MMain.NT.TR("TABLE"), 150, MMain.NT.ColoreTestoColonna, MMain.NT.ColoreSfondoColonna), True, errore, False)

                If IsNothing(colonna) Then Return False

                colonna.ToolTip = ""

                colonna.OptionsColumn.FixedWidth = True


                colonna = MMain.DB.AggiungiColonnaGriglia(MMain.NT.Sistema, CTabella4.VistaGriglia, CTabella4, _
                       New CDati.CCampo(CDati.TipoCampo.Testo, "formgroup", MMain.NT.TR("GROUP"), 150, MMain.NT.ColoreTestoColonna, MMain.NT.ColoreSfondoColonna), True, errore, False)

                If IsNothing(colonna) Then Return False

                colonna.ToolTip = ""

                colonna.OptionsColumn.FixedWidth = True

                colonna = MMain.DB.AggiungiColonnaGriglia(MMain.NT.Sistema, CTabella4.VistaGriglia, CTabella4, _
                       New CDati.CCampo(CDati.TipoCampo.ElencoTipiIconeMenu, "ticona", MMain.NT.TR("ICON"), 150, MMain.NT.ColoreTestoColonna, MMain.NT.ColoreSfondoColonna), True, errore, False)

                If IsNothing(colonna) Then Return False

                colonna.ToolTip = ""

                colonna.OptionsColumn.FixedWidth = True


                colonna = MMain.DB.AggiungiColonnaGriglia(MMain.NT.Sistema, CTabella4.VistaGriglia, CTabella4, _
                       New CDati.CCampo(CDati.TipoCampo.Check, "barbutton", MMain.NT.TR("ONBARBUTTON"), 80, MMain.NT.ColoreTestoColonna, MMain.NT.ColoreSfondoColonna), True, errore, False)

                If IsNothing(colonna) Then Return False

                colonna.ToolTip = ""

                colonna.OptionsColumn.FixedWidth = True


            End If

            ' The added columns exist only in memory. Salva writes to so_forms only the fields it
            ' lists explicitly and converts these text columns back first.
            Dim TableFORM As DataTable = MMain.NT.Sistema.Tabella("SELECT * FROM so_forms ORDER BY ind")
            Dim colonna2 As DataColumn

            colonna2 = New DataColumn
            colonna2.ColumnName = "tvisualizzabile"
            colonna2.DataType = System.Type.GetType("System.String")
            TableFORM.Columns.Add(colonna2)


            colonna2 = New DataColumn
            colonna2.ColumnName = "ttipo_client"
            colonna2.DataType = System.Type.GetType("System.String")
            TableFORM.Columns.Add(colonna2)


            colonna2 = New DataColumn
            colonna2.ColumnName = "ttipo_modulo"
            colonna2.DataType = System.Type.GetType("System.String")
            TableFORM.Columns.Add(colonna2)

            colonna2 = New DataColumn
            colonna2.ColumnName = "ticona"
            colonna2.DataType = System.Type.GetType("System.String")
            TableFORM.Columns.Add(colonna2)

            colonna2 = New DataColumn
            colonna2.ColumnName = "CC"
            colonna2.DataType = System.Type.GetType("System.Int32")
            ' CC is 1 when eli is non-zero and 0 otherwise. Salva runs its validation only on rows
            ' where CC is 0.
            TableFORM.Columns.Add(colonna2)


            For Each Riga As DataRow In TableFORM.Rows
                If Riga.RowState <> DataRowState.Deleted Then
                    Riga("tvisualizzabile") = MMain.DB.GeneraStringaCategorieUtenti(MMain.NT.Sistema, Riga("displayable"))

                    Riga("ttipo_client") = MMain.DB.GeneraStringaCategorieClient(Riga("clienttype"))


                    ' formtype -1 marks an external section, whose tablename holds the
                    ' "**"-prefixed name. Mid from character 3 drops the prefix: a stored
                    ' "**Orders" is compared as "ORDERS" against each SectionName in upper case.
                    If Riga.Item("formtype") = -1 Then
                        Dim SM As Boolean = False
                        For Each Secondo As String In New List(Of String)(MMain.NT.Sistema.ListaSezioniEsterne.Keys)
                            If UCase(MMain.NT.Sistema.ListaSezioniEsterne.Item(Secondo).SectionName) = UCase(Mid(Riga.Item("tablename"), 3)) Then
                                SM = True
                                Exit For
                            End If
                        Next

                        ' When a match is found, the stored "**Orders" becomes the displayed type,
                        ' so it matches the combo item. Otherwise the row falls back to the type
                        ' name for 0. In both cases tablename is then blanked, and Salva rebuilds
                        ' it from ttipo_modulo.
                        If SM = True Then Riga("ttipo_modulo") = Riga("tablename") Else Riga("ttipo_modulo") = MMain.DB.NumeroToTipiModuli(0)
                        Riga("tablename") = ""
                    Else
                        Riga("ttipo_modulo") = MMain.DB.NumeroToTipiModuli(Riga("formtype"))
                    End If
                    ' TipiIconeMenu is indexed by the stored formicon, and element 0 is the label
                    ' shown in the grid.
                    Riga("ticona") = MMain.DB.TipiIconeMenu.Item(Riga.Item("formicon"))(0)
                    If Riga("eli") <> 0 Then Riga("CC") = 1 Else Riga("CC") = 0
                End If
            Next

            ' The table is assigned to the grid only after every row has its derived values.
            CTabella4.TabellaDati = TableFORM


        Catch ex As Exception
            errore.CodiceErrore = "E202"
            errore.MessaggioErrore = ex.Message
            Return False
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Handles popup items. Tag(0) is the verb. For the schema verbs, Tag(1) is the table name,
    ''' Tag(2) is the schema gguid ("" for a new one) and Tag(3) is the schema name, as built in
    ''' EDITASCHEDA.
    ''' </summary>
    Public Sub PremoBottonePOP(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs)

        Select Case e.Item.Tag(0) 'verbo

            Case "SVUOTATABELLE"

                ' Any answer other than No goes ahead with the deletion.
                If MMain.NT.CBOX(MMain.NT.TR("DELETEDATATABQ"), FMessaggio.TipoPulsanti.SINO, FMessaggio.TipoIcona.Domanda, "OK") <> FMessaggio.TipoMessaggio.No Then
                    Dim tabella As DataTable = CTabella4.TabellaDati
                    For Each Riga As DataRow In tabella.Rows
                        ' Only rows with formtype 2 to 6 and a table are emptied. For example,
                        ' formtype 4 with table "orders" runs DELETE FROM orders, then the same
                        ' for "orders" followed by SuffissoRighe. Every table listed in the
                        ' "additionals_tables" JSON array of the table's parameters is emptied as
                        ' well.
                        If Riga.Item("formtype") = 2 Or Riga.Item("formtype") = 3 Or Riga.Item("formtype") = 4 Or Riga.Item("formtype") = 5 Or Riga.Item("formtype") = 6 Then
                            If Riga.Item("tablename") <> "" Then

                                ' The table descriptor is built before deleting, because its
                                ' Parametri are read afterwards for the additional tables.
                                Dim CTab As CDati.CTabellaDB = MMain.DB.CreaCTabellaDB(MMain.NT.Sistema, Riga.Item("tablename"))

                                ' At the first failure the error is shown, the menu is regenerated
                                ' and processing stops, so the rows after it are not processed.
                                If MMain.NT.Sistema.EseguiSQL("DELETE FROM " & Riga.Item("tablename"), MMain.Errore, "212", False) = False Then
                                    MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                                    If MMain.FM.GeneraMenu(True, MMain.Errore) = False Then
                                        MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                                    End If
                                    Exit Sub
                                End If

                                If Riga.Item("formtype") = 4 Then
                                    If MMain.NT.Sistema.EseguiSQL("DELETE FROM " & Riga.Item("tablename") & MMain.NT.SuffissoRighe, MMain.Errore, "213", False) = False Then
                                        MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                                        If MMain.FM.GeneraMenu(True, MMain.Errore) = False Then
                                            MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                                        End If
                                        Exit Sub
                                    End If
                                End If


                                If CTab.Parametri.ContainsKey("additionals_tables") Then
                                    For Each Tab As JValue In CType(CTab.Parametri("additionals_tables"), JArray)
                                        If MMain.NT.Sistema.EseguiSQL("DELETE FROM " & Tab.ToString, MMain.Errore, "220", False) = False Then
                                            MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                                            If MMain.FM.GeneraMenu(True, MMain.Errore) = False Then
                                                MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                                            End If
                                            Exit Sub
                                        End If

                                    Next
                                End If

                            End If
                        End If
                    Next

                    ' The menu is regenerated once, after all the tables have been processed.
                    If MMain.FM.GeneraMenu(True, MMain.Errore) = False Then
                        MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                        Exit Sub
                    End If

                End If

            Case "NUOVOSCHEMA"

                Dim Sez As New CEDettaglio
                Sez.NomeSchema = MMain.NT.TR("NEWSCHEME")
                ' Opens a new tab hosting a CEDettaglio with no GGUIDSchema set. Its TABPrecedente
                ' is this editor's page, so the detail view can refer back to it.
                Dim TP As DevExpress.XtraTab.XtraTabPage = MMain.FM.ContenitoreTAB.TabPages.Add

                Sez.NomeTabella = e.Item.Tag(1)
                Sez.NomeSchema = e.Item.Tag(3)

                Sez.PaginaTAB = TP
                Sez.TABPrecedente = PaginaTAB
                TP.Controls.Add(Sez)
                Sez.Dock = DockStyle.Fill

                MMain.FM.ContenitoreTAB.SelectedTabPage = Sez.PaginaTAB

                Exit Sub

            Case "APRISCHEMA"

                ' Works like NUOVOSCHEMA, but also passes the existing schema gguid from Tag(2).
                Dim Sez As New CEDettaglio
                Dim TP As DevExpress.XtraTab.XtraTabPage = MMain.FM.ContenitoreTAB.TabPages.Add

                Sez.NomeTabella = e.Item.Tag(1)
                Sez.GGUIDSchema = e.Item.Tag(2)
                Sez.NomeSchema = e.Item.Tag(3)

                Sez.PaginaTAB = TP
                Sez.TABPrecedente = PaginaTAB

                TP.Controls.Add(Sez)
                Sez.Dock = DockStyle.Fill

                MMain.FM.ContenitoreTAB.SelectedTabPage = Sez.PaginaTAB


                Exit Sub

        End Select
    End Sub
    ''' <summary>
    ''' Dispatches the grid toolbar verbs, including the custom buttons added in CaricaModuli and
    ''' the constructor, and the AGGIUNGI and ELIMINA verbs.
    ''' </summary>
    Private Sub CTabella4_EventoBottonePremuto(Sender As Object, e As DevExpress.XtraBars.Docking2010.ButtonEventArgs, Verbo As String) Handles CTabella4.EventoBottonePremuto

        Select Case Verbo

            Case "D-ONE"
                ' D-ONE is reachable only for SuperU users, because the constructor adds its
                ' button only for them.
                MMain.FM.ResettaPopMenu()

                ' SVUOTATABELLA
                AddHandler MMain.FM.AggiungiVocePopMenu(MMain.NT.TR("DELETEDATATAB"), {"SVUOTATABELLE"}, My.Resources.Resources.trash_can32, True).ItemClick, AddressOf PremoBottonePOP

                ' The items registered by AggiungiVocePopMenu since ResettaPopMenu are shown at
                ' the mouse position, and each one routes to PremoBottonePOP.
                MMain.FM.PM.AddItems(MMain.FM.BottoniMenuPop.ToArray)
                MMain.FM.PM.ShowPopup(MousePosition)


            Case "DUPLICASEZIONE"
                CTabella4.VistaGriglia.CloseEditForm()
                CTabella4.VistaGriglia.PostEditor

                ' With no focused row, GetDataRow returns Nothing and the user is asked to select
                ' a section.
                Dim Riga As DataRow = CTabella4.VistaGriglia.GetDataRow(CTabella4.VistaGriglia.FocusedRowHandle)
                If IsNothing(Riga) Then
                    MMain.FM.VisualizzaErrore(MMain.NT.TR("SELDUPLICATESECTION"))
                    Exit Sub
                End If

                CTabella4.VistaGriglia.BeginDataUpdate()

                ' Every column except gguid and tid is copied from the source row, including the
                ' text columns, NN and CC. Whether Salva inserts the copy then depends on its
                ' gguid being empty or 6 characters long.
                Dim NewRiga As DataRow = CTabella4.AggiungiRiga(True)


                For Each Campo As DataColumn In CTabella4.TabellaDati.Columns
                    If Campo.ColumnName <> "gguid" And Campo.ColumnName <> "tid" Then
                        NewRiga.Item(Campo.ColumnName) = Riga.Item(Campo.ColumnName)
                    End If
                Next

                ' The new index comes from RecuperaIND on so_forms rather than from the grid rows,
                ' unlike AGGIUNGI.
                NewRiga("ind") = MMain.DB.RecuperaIND("so_forms", MMain.NT.Sistema)

                CTabella4.VistaGriglia.EndDataUpdate()

            Case "ESPORTAMODULO"

                CTabella4.VistaGriglia.CloseEditForm()
                CTabella4.VistaGriglia.PostEditor()

                Dim Riga As DataRow = CTabella4.VistaGriglia.GetDataRow(CTabella4.VistaGriglia.FocusedRowHandle)
                If IsNothing(Riga) Then
                    MMain.FM.VisualizzaErrore(MMain.NT.TR("SELECTFORMTOEXPORT"))
                    Exit Sub
                End If

                Dim saveFileDialog1 As New SaveFileDialog

                ' The "*n*" placeholder in the filter text is replaced with the package extension.
                ' The default file name is the form label with forbidden characters replaced.
                saveFileDialog1.Filter = Replace(MMain.NT.TR("FILETYPE2"), "*n*", MMain.EstensionePacchetto)
                saveFileDialog1.Title = MMain.NT.TR("NAMEFILEEXPORT")

                saveFileDialog1.CheckPathExists = True

                saveFileDialog1.FileName = MMain.NT.RimpiazzaCaratteriVietati(Riga.Item("formlabel"))

                Dim risultato As DialogResult = saveFileDialog1.ShowDialog()

                ' An empty name or any result other than OK cancels the export.
                If saveFileDialog1.FileName = "" Or risultato <> DialogResult.OK Then Exit Sub

                Dim filename As String = saveFileDialog1.FileName

                ' Sub-tables are never exported for formtype 1. For every other type they are
                ' exported unless the user answers No.
                Dim Table As Boolean = True
                If Riga.Item("formtype") <> 1 Then
                    If MMain.NT.CBOX(MMain.NT.TR("EXPORTSUBTAB"), FMessaggio.TipoPulsanti.SINO, FMessaggio.TipoIcona.Domanda, "OK") = FMessaggio.TipoMessaggio.No Then
                        Table = False
                    End If
                Else
                    Table = False
                End If

                Dim sincro As New CSincro

                ' EstraiModulo returns Nothing on failure, with MMain.Errore filled. The
                ' dictionary it returns is saved with an extra "data" entry holding SSEED,
                ' TEMPLATE = 0 and SEED.
                Dim DIZ As Dictionary(Of String, Object) = sincro.EstraiModulo(MMain.NT.Sistema, Riga.Item("gguid"), Table, MMain.Errore)
                If IsNothing(DIZ) = True Then
                    MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                    Exit Sub
                End If

                Dim DIZDati As New Dictionary(Of String, Object)
                DIZDati.Add("SSEED", MMain.SuperSEME)
                DIZDati.Add("TEMPLATE", 0)
                DIZDati.Add("SEED", MMain.NT.Sistema.Seme)


                DIZ.Add("data", DIZDati)

                If MMain.NT.SalvaPacchetto(filename, DIZ, MMain.Errore, Nothing) = False Then
                    MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                    Exit Sub
                End If

                MMain.FM.VisualizzaConferma(MMain.NT.TR("EXPORTSUCCESS"))


            Case "EDITASCHEDA"
                CTabella4.VistaGriglia.CloseEditForm()
                CTabella4.VistaGriglia.PostEditor()

                Dim Riga As DataRow = CTabella4.VistaGriglia.GetDataRow(CTabella4.VistaGriglia.FocusedRowHandle)
                If IsNothing(Riga) Then
                    MMain.FM.VisualizzaErrore(MMain.NT.TR("SELECTFORMTOEDIT"))
                    Exit Sub
                End If

                ' The type is read from ttipo_modulo rather than formtype, so an unsaved change to
                ' the type is taken into account. Type 1 and rows without a table are rejected.
                If MMain.DB.TipiModuliTONumero(Riga.Item("ttipo_modulo")) = 1 Then
                    MMain.FM.VisualizzaErrore(MMain.NT.TR("DASHBOARDNOSCHEME"))
                    Exit Sub
                End If

                If Riga.Item("tablename") = "" Then
                    MMain.FM.VisualizzaErrore(MMain.NT.TR("SELECTTABLEFORFORM"))
                    Exit Sub
                End If

                MMain.FM.ResettaPopMenu()

                AddHandler MMain.FM.AggiungiVocePopMenu(MMain.NT.TR("NEWSCHEME"), {"NUOVOSCHEMA", Riga.Item("tablename"), "", MMain.NT.TR("NEWSCHEME") & " " & Riga.Item("tablename")}, My.Resources.Resources.add32, True).ItemClick, AddressOf PremoBottonePOP

                ' Each entry from ElencoSchemi supplies the schema gguid in element 0 and its name
                ' in element 1. These are passed to APRISCHEMA as Tag(2) and Tag(3).
                Dim SubTab As List(Of Object()) = MMain.NT.Sistema.ElencoSchemi(Riga.Item("tablename"))

                For Each SubT In SubTab
                    AddHandler MMain.FM.AggiungiVocePopMenu(SubT(1), {"APRISCHEMA", Riga.Item("tablename"), SubT(0), SubT(1)}, My.Resources.Resources.cms32, True).ItemClick, AddressOf PremoBottonePOP
                Next

                MMain.FM.PM.AddItems(MMain.FM.BottoniMenuPop.ToArray)
                MMain.FM.PM.ShowPopup(MousePosition)

            Case "PARAMETRI"
                Dim Riga As DataRow = CTabella4.VistaGriglia.GetDataRow(CTabella4.VistaGriglia.FocusedRowHandle)
                If IsNothing(Riga) Then
                    MMain.FM.VisualizzaErrore(MMain.NT.TR("SELECTFORMTOEDIT"))
                    Exit Sub
                End If

                ApriParametriModulo(Riga)

            Case "AGGIUNGI"

                CTabella4.VistaGriglia.BeginDataUpdate()

                Dim Tabella As DataTable = CTabella4.Griglia.DataSource

                Dim Riga As DataRow = MMain.DB.AggiungiRigaVuota(MMain.NT.Sistema, Tabella, MMain.Errore)
                If IsNothing(Riga) Then
                    ' EndDataUpdate is called before the error is shown, so the grid is not left
                    ' with updates suspended.
                    CTabella4.VistaGriglia.EndDataUpdate()
                    MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                    Exit Sub
                End If

                ' The new index is the highest ind among non-deleted rows plus 1. For example,
                ' indexes 1, 2 and 5 give 6, and an empty table gives 1.
                Dim MMax As Integer = 0

                For Each RigaC As DataRow In Tabella.Rows

                    If RigaC.RowState <> DataRowState.Deleted Then

                        If RigaC.Item("ind") > MMax Then

                            MMax = RigaC.Item("ind")

                        End If

                    End If
                Next

                Riga("ind") = MMax + 1
                ' A new row starts with no user categories, no client types and formtype 0, each
                ' with its matching display text, so Salva can convert them back.
                Riga("displayable") = 0
                Riga("tvisualizzabile") = MMain.DB.GeneraStringaCategorieUtenti(MMain.NT.Sistema, Riga("displayable"))

                Riga("clienttype") = 0

                Riga("ttipo_client") = MMain.DB.GeneraStringaCategorieClient(Riga("clienttype"))

                Riga("formtype") = 0
                Riga("ttipo_modulo") = MMain.DB.TipiModuli.Item(Riga("formtype"))(0)

                CTabella4.VistaGriglia.EndDataUpdate()

            Case "ELIMINA"

                CTabella4.VistaGriglia.BeginDataUpdate()

                Dim Tabella As DataTable = CTabella4.Griglia.DataSource
                Dim Riga As DataRow = CTabella4.VistaGriglia.GetDataRow(CTabella4.VistaGriglia.FocusedRowHandle)

                If IsNothing(Riga) Then
                    CTabella4.VistaGriglia.EndDataUpdate()
                    Exit Sub
                End If

                ' The gguid is recorded before the row is removed. Rows.Remove detaches the row
                ' instead of marking it Deleted, so Salva's loops never see it and the database
                ' delete happens only through RigheEliminate.
                RigheEliminate.Add(Riga.Item("gguid"))

                Tabella.Rows.Remove(Riga)

                CTabella4.VistaGriglia.EndDataUpdate()

        End Select
    End Sub

    ''' <summary>
    ''' Skips external sections (formtype -1) and requires a table for formtype 4. It then opens the
    ''' modal FModulo on the row and carries its MODATT over to the grid.
    ''' </summary>
    Sub ApriParametriModulo(Riga As DataRow)
        If IsNothing(Riga) = False Then
            If Riga.Item("formtype") <> -1 Then
                If Riga("formtype") = 4 And Riga("tablename") = "" Then
                    MMain.FM.VisualizzaErrore(MMain.NT.TR("SELECTTABLETOASSFORM"))
                    Exit Sub
                End If

                Dim FM As New FModulo
                FM.RigaModulo = Riga

                FM.ShowDialog()
                If FM.MODATT = True Then CTabella4.MODATT = True
                FM.Dispose()

            End If
        End If

    End Sub


    ''' <summary>
    ''' Works in three passes: it validates the rows, writes the rows flagged NN (inserting new ones
    ''' first), then deletes the removed rows. It returns False at the first failure, with errore
    ''' set; validation failures set only the message.
    ''' </summary>
    Public Function Salva(ByRef errore As CPocketSell.CErrore) As Boolean Implements IOpzioni.Salva
        Try

            Dim Salv As Boolean = False

            CTabella4.VistaGriglia.CloseEditor()
            CTabella4.VistaGriglia.PostEditor()

            Dim tabella As DataTable = CTabella4.TabellaDati

            Dim TabellaERR As New List(Of String)

            For Each Riga As DataRow In tabella.Rows


                ' Rows with CC = 1 (eli non-zero) skip validation and are not given a recomputed
                ' type or icon here.
                If Riga.Item("CC") = 0 Then

                    If Trim(Riga.Item("formlabel")) = "" Then
                        errore.MessaggioErrore = MMain.NT.TR("NOFORMWITHOUTNAME")
                        Return False
                    End If


                    ' A type such as "**Orders" comes from the external-section list and maps to
                    ' -1. Every other type name is converted with TipiModuliTONumero.
                    If Mid(Riga.Item("ttipo_modulo"), 1, 2) = "**" Then
                        Riga.Item("formtype") = -1
                    Else
                        Riga.Item("formtype") = MMain.DB.TipiModuliTONumero(Riga.Item("ttipo_modulo"))
                    End If


                    Riga.Item("formicon") = MMain.DB.TipiIconeTONumero(Riga.Item("ticona"))


                    Select Case CType(Riga.Item("formtype"), CDati.TipoModulo)

                        Case CDati.TipoModulo.Agenda, CDati.TipoModulo.Anagrafica, CDati.TipoModulo.Tabella, CDati.TipoModulo.Documento, CDati.TipoModulo.Mappa, CDati.TipoModulo.Galleria


                            If Riga.Item("tablename") = "" And Riga.Item("CC") <> 1 Then
                                errore.MessaggioErrore = MMain.NT.TR("NOTABLEASSTOFORM")
                                Return False
                            End If

                            If CType(Riga.Item("formtype"), CDati.TipoModulo) = CDati.TipoModulo.Documento Then

                                ' A Documento form needs a second table named tablename followed
                                ' by SuffissoRighe. For example, "orders" needs "orders" plus
                                ' SuffissoRighe to be listed.
                                If MMain.NT.Sistema.ListaTabelle.Contains(Riga.Item("tablename") & MMain.NT.SuffissoRighe) = False Then
                                    errore.MessaggioErrore = (MMain.NT.TR("MISSINGTABLEFORM") & " " & Riga.Item("tablename") & MMain.NT.SuffissoRighe & ". " & MMain.NT.TR("IMPOSSIBILESAVE"))
                                    Return False
                                End If

                            End If

                            If CType(Riga.Item("formtype"), CDati.TipoModulo) = CDati.TipoModulo.Agenda Then

                                If Riga.Item("param") = "" Then
                                    errore.MessaggioErrore = MMain.NT.TR("FORFORMAGENDANECPARAM")
                                    Return False

                                End If

                            End If

                            If CType(Riga.Item("formtype"), CDati.TipoModulo) = CDati.TipoModulo.Mappa Then

                                If Riga.Item("param") = "" Then
                                    errore.MessaggioErrore = MMain.NT.TR("FORFORMMAPNECPARAM")
                                    Return False

                                End If

                            End If

                            If CType(Riga.Item("formtype"), CDati.TipoModulo) = CDati.TipoModulo.Galleria Then
                                If Riga.Item("param") = "" Then
                                    errore.MessaggioErrore = MMain.NT.TR("FORFORMGALLERYNECPARAM")
                                    Return False
                                End If
                            End If

                    End Select

                End If
            Next

            For Each Riga As DataRow In tabella.Rows

                If Riga.RowState <> DataRowState.Deleted Then

                    ' A row whose gguid is empty or 6 characters long counts as new. A Guid string
                    ' is 36 characters, so it never matches. The row is inserted with a fresh Guid
                    ' and then flagged NN, so that the UPDATE below fills in the rest of its
                    ' fields.
                    If Riga.Item("gguid") = "" Or Len(Riga.Item("gguid")) = 6 Then

                        Riga.Item("NN") = True
                        Dim guid As Guid
                        guid = Guid.NewGuid()
                        Dim GGUIDN As String = guid.ToString()

                        If MMain.NT.Sistema.EseguiSQL("INSERT INTO so_forms(gguid,ind,utc,tidc) VALUES ('" & GGUIDN & "'," & Riga("ind") & ",'" & MMain.NT.CONVAP(MMain.NT.Sistema.NomeUtente) & "'," & MMain.NT.NTID & ")", errore, "216", False) = False Then Return False
                        Riga.Item("gguid") = GGUIDN

                    End If

                    ' Salv records that the database changed, so that the external sections and
                    ' the menu are reloaded at the end.
                    If Riga.Item("NN") = True Then

                        Salv = True
                        Dim SQL As String

                        SQL = "UPDATE so_forms SET tid=" & MMain.NT.NTID & ","

                        SQL = SQL & "eli=" & Riga.Item("eli").ToString & ","
                        SQL = SQL & "arc=" & Riga.Item("arc").ToString & ","

                        SQL = SQL & "ind=" & Riga.Item("ind").ToString & ","


                        SQL = SQL & "ut='" & MMain.NT.CONVAP(MMain.NT.Sistema.NomeUtente) & "',"
                        SQL = SQL & "uta='" & MMain.NT.CONVAP(Riga.Item("uta").ToString) & "',"

                        SQL = SQL & "gguidp='" & Riga.Item("gguidp").ToString & "',"

                        SQL = SQL & "tap='" & MMain.NT.CONVAP(Riga.Item("tap").ToString) & "',"
                        SQL = SQL & "dsp='" & MMain.NT.CONVAP(Riga.Item("dsp").ToString) & "',"
                        SQL = SQL & "dsc='" & MMain.NT.CONVAP(Riga.Item("dsc").ToString) & "',"
                        SQL = SQL & "dsq1=" & Riga.Item("dsq1").ToString & ","
                        SQL = SQL & "dsq2=" & Riga.Item("dsq2").ToString & ","
                        SQL = SQL & "exp='" & MMain.NT.CONVAP(Riga.Item("exp").ToString) & "',"

                        SQL = SQL & "barbutton=" & Riga.Item("barbutton") & ","


                        ' Both bit fields are rebuilt from the display text, so the text columns
                        ' are what decides the stored values.
                        SQL = SQL & "displayable=" & MMain.DB.GeneraBitWiseCategorieUtenti(MMain.NT.Sistema, Riga.Item("tvisualizzabile")) & ","

                        SQL = SQL & "clienttype=" & MMain.DB.GeneraBitWiseCategorieClient(Riga.Item("ttipo_client")) & ","

                        ' For external sections, the "**"-prefixed ttipo_modulo is stored in
                        ' tablename, and CaricaModuli decodes it back from there.
                        If Riga.Item("formtype") = -1 Then
                            SQL = SQL & "tablename='" & MMain.NT.CONVAP(Riga.Item("ttipo_modulo")) & "',"

                        Else

                            SQL = SQL & "tablename='" & MMain.NT.CONVAP(Riga.Item("tablename")) & "',"

                            ' Rows with CC = 1 skipped the first pass, so this is where their
                            ' formtype is derived from ttipo_modulo before it is written.
                            Riga.Item("formtype") = MMain.DB.TipiModuliTONumero(Riga.Item("ttipo_modulo"))

                        End If

                        SQL = SQL & "param='" & MMain.NT.CONVAP(Riga.Item("param")) & "',"

                        SQL = SQL & "formgroup='" & MMain.NT.CONVAP(Riga.Item("formgroup")) & "',"


                        SQL = SQL & "formlabel='" & MMain.NT.CONVAP(Riga.Item("formlabel")) & "',"

                        SQL = SQL & "formicon=" & Riga.Item("formicon").ToString & ","

                        SQL = SQL & "formtype=" & Riga.Item("formtype") & " WHERE gguid='" & Riga.Item("gguid") & "'"

                        If MMain.NT.Sistema.EseguiSQL(SQL, errore, "217", False) = False Then Return False

                        ' NN is cleared only after a successful UPDATE. If Salva fails partway,
                        ' the remaining rows keep NN and MODATT stays True, so a later call writes
                        ' them.
                        Riga.Item("NN") = False

                    End If

                End If
            Next

            For Each RigaE As String In RigheEliminate
                ' Empty and 6-character gguids belong to rows that were never inserted, so there
                ' is nothing to delete. On failure the list is kept, and every entry is retried on
                ' the next call.
                If RigaE <> "" And Len(RigaE) <> 6 Then
                    If MMain.DB.EliminaDefinitivamenteLight(MMain.NT.Sistema, "so_forms", RigaE, errore) = False Then Return False
                    Salv = True
                End If
            Next

            RigheEliminate.Clear()
            CTabella4.MODATT = False


            ' External sections are reloaded and the menu regenerated only when something was
            ' written or deleted.
            If Salv = True Then
                MMain.NT.Sistema.CaricaSezioniEsterne(errore)
                If MMain.FM.GeneraMenu(False, errore) = False Then Return False
            End If

        Catch ex As Exception
            errore.CodiceErrore = "E203"
            errore.MessaggioErrore = ex.Message
            Return False
        End Try

        Return True
    End Function

    Private Sub CTabella4_DoppioClickRiga(Sender As CTabella, Riga As DataRow) Handles CTabella4.DoppioClickRiga
        ' A double-click behaves like the PARAMETRI verb.
        ApriParametriModulo(Riga)
    End Sub
    Private Sub CTabella4_CambioValoriTabella(Tabella As CTabella, Campo As CDati.CCampoControllo, Riga As DataRow, CalcolaEspressioni As Boolean) Handles CTabella4.CambioValoriTabella

        ' When the module type changes, formtype is updated at once, so ApriParametriModulo checks
        ' the new type before any save.
        If Campo.TipoCampo = CDati.TipoCampo.ElencoTipiModulo Then

            Riga.Item("formtype") = MMain.DB.TipiModuliTONumero(Riga.Item("ttipo_modulo"))


        End If

    End Sub


    Public Sub New()

        ' Chiamata richiesta da Progettazione.
        InitializeComponent()

        ' Aggiungere le eventuali istruzioni d'inizializzazione dopo la chiamata a InitializeComponent().
        Me.BackColor = MMain.NT.ColoreSfondo

        ' Column auto-width is turned off so the fixed column widths set in CaricaModuli are kept.
        ' The D-ONE command is added only for SuperU users.
        CTabella4.Sfondo = MMain.NT.ColoreSfondo

        CTabella4.VistaGriglia.OptionsView.ColumnAutoWidth = False

        If MMain.NT.SuperU = True Then

            CTabella4.AggiungiBottone(MMain.NT.TR("D-ONECOMMAND"), "D-ONE", My.Resources.Resources.done24)

        End If
    End Sub
    ''' <summary>
    ''' The tab page that hosts this editor. It is handed to detail editors as TABPrecedente.
    ''' </summary>
    Dim _PaginaTAB As DevExpress.XtraTab.XtraTabPage = Nothing
    Public Property PaginaTAB() As DevExpress.XtraTab.XtraTabPage
        Set(value As DevExpress.XtraTab.XtraTabPage)
            _PaginaTAB = value
        End Set
        Get
            Return _PaginaTAB
        End Get
    End Property


    ''' <summary>
    ''' Converts each row's category text into bits, then refills the checked combos tagged
    ''' "##categorieutenti##" with the current category names. Finally it regenerates the text from
    ''' those bits, and any row whose text changes gets NN so Salva writes it back. Any exception is
    ''' returned as E204.
    ''' </summary>
    Public Function AggiornaCategorieUtenti(ByRef errore As CPocketSell.CErrore) As Boolean
        errore.Reset()

        CTabella4.VistaGriglia.CloseEditor()
        CTabella4.VistaGriglia.PostEditor()

        Try


            CTabella4.VistaGriglia.BeginDataUpdate()

            For Each RigaD As DataRow In CTabella4.TabellaDati.Rows

                RigaD("displayable") = MMain.DB.GeneraBitWiseCategorieUtenti(MMain.NT.Sistema, RigaD.Item("tvisualizzabile"))

            Next

            For Each item In CTabella4.VistaGriglia.GridControl.RepositoryItems
                If TypeOf item Is Repository.RepositoryItemCheckedComboBoxEdit Then
                    Dim combo As Repository.RepositoryItemCheckedComboBoxEdit = item
                    If CType(combo, Repository.RepositoryItem).Tag = "##categorieutenti##" Then
                        combo.Items.Clear()

                        For Each CAT As CDati.DatCategoriaBitWise In MMain.NT.Sistema.CategorieUtenti
                            combo.Items.Add(CAT.NomeCategoria)
                        Next
                    End If
                End If
            Next

            For Each Riga As DataRow In CTabella4.TabellaDati.Rows

                Dim NV As String

                NV = MMain.DB.GeneraStringaCategorieUtenti(MMain.NT.Sistema, Riga.Item("displayable"))

                If NV <> Riga.Item("tvisualizzabile") Then
                    Riga.Item("tvisualizzabile") = NV
                    Riga("NN") = True
                End If

            Next

            CTabella4.VistaGriglia.EndDataUpdate()

        Catch ex As Exception
            ' Resumes grid refresh on failure, since the exception may come after BeginDataUpdate.
            CTabella4.VistaGriglia.EndDataUpdate()
            errore.CodiceErrore = "E204"
            errore.MessaggioErrore = ex.Message
            Return False
        End Try

        Return True

    End Function

    ''' <summary>
    ''' Opens the help entry keyed "section" and shows MMain.Errore if that fails.
    ''' </summary>
    Private Sub CTabella4_PremutoGuida(sender As Object) Handles CTabella4.PremutoGuida
        If MMain.NT.LinkRedirect("section", MMain.Errore) = False Then
            MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
        End If
    End Sub

    ''' <summary>
    ''' Opens the video entry keyed "section_v", with the same error handling as the help button.
    ''' </summary>
    Private Sub CTabella4_PremutoVideo(sender As Object) Handles CTabella4.PremutoVideo
        If MMain.NT.LinkRedirect("section_v", MMain.Errore) = False Then
            MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
        End If
    End Sub

End Class
