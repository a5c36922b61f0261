Imports DevExpress
Imports DevExpress.XtraBars
Imports DevExpress.XtraEditors
Imports System.ComponentModel
Imports System.IO
Imports DevExpress.Utils
Imports DevExpress.XtraVerticalGrid
Imports DevExpress.XtraVerticalGrid.Rows
Imports Newtonsoft.Json.Linq
Imports Newtonsoft.Json
Imports DevExpress.XtraGrid.Views.Base

Partial Class CEDettaglioMobile
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Entry point for every popup item click. Reads e.Item.Tag(0) as the command, Tag(1) as the
    ''' clicked placeholder, Tag(2) as a section or XtraTabPage and Tag(3) as a panel index,
    ''' depending on the command. Branches that never read Tag(1) or Tag(2) work on the whole schema
    ''' or on the selected tab instead.
    ''' </summary>
    Sub PremoBottonePOP(sender As Object, e As ItemClickEventArgs)

        ' Clears the shared error object first, so the CodiceErrore <> "E000" checks after
        ' CreaCampo reflect only what happened during this click.
        MMain.Errore.Reset()
        ' Step marker that the Catch appends to the error code. For example, an exception inside
        ' PERMESSI is reported as "900D-5", and one inside RIORDINATAB as "900D-6".
        Dim passo As String = ""
        Try

            '*************** SCHEMA S M A R T PHONE *******************

            Select Case e.Item.Tag(0)
                ' Writes every field definition through the DB layer and queues a so_fields entry
                ' in the sync box for each one, after a Yes/No confirmation.
                Case "SYNCTUTTIIFILE"
                    ' Answering No leaves before anything is written. Only Yes reaches the loop.
                    If MsgBox("Sync all field?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, MMain.NomeProgramma) = MsgBoxResult.No Then Exit Sub

                    ' Loops over a snapshot of the keys taken into a List, not over the live
                    ' dictionary.
                    Dim elenco_chiavi As New List(Of String)(_ElencoCampi.Keys)

                    For Each chiave As String In elenco_chiavi
                        Dim campo_dummy As CCampoMobileDummy = _ElencoCampi.Item(chiave)

                        ' The Boolean result is not examined, so the loop goes on to every field
                        ' and any error stays only in MMain.Errore.
                        MMain.DB.SalvaCampo(campo_dummy.Campo, MMain.NT.Sistema, MMain.Errore, False, False, False)

                        ' The sync key is "*" + table name + "|" + field name. For example, table
                        ' "clienti" and field "nome" give "*clienti|nome".
                        MMain.DB.SalvainSyncBOX(MMain.NT.Sistema, "so_fields", "*" & campo_dummy.Campo.NomeTabella & "|" & campo_dummy.Campo.NomeCampo, 0)

                    Next

                    MsgBox("Done", MsgBoxStyle.Information, MMain.NomeProgramma)

                ' Builds one so_schemesmo row holding the whole layout as JSON, wraps it as a
                ' sync-box element and saves it as a package file chosen by the user.
                Case "ESPORTA"
                    passo = "1"
                    ' The query is used for the DataTable it returns, whose columns give
                    ' AggiungiRigaVuota the so_schemesmo structure to fill.
                    Dim TabellaSchema As DataTable = MMain.NT.Sistema.Tabella("SELECT * FROM so_schemesmo WHERE gguid='X'")
                    Dim RigaSchema As DataRow = MMain.DB.AggiungiRigaVuota(MMain.NT.Sistema, TabellaSchema, MMain.Errore)

                    ' AggiungiRigaVuota signals failure by returning Nothing. Its message is
                    ' already in MMain.Errore.
                    If IsNothing(RigaSchema) Then
                        MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                        Exit Sub
                    End If

                    ' A schema with no GUID yet gets a fresh one. Otherwise the exported row keeps
                    ' the identity of the schema being edited.
                    If GGUIDSchemaMobile = "" Then
                        RigaSchema.Item("gguid") = Guid.NewGuid.ToString
                    Else
                        RigaSchema.Item("gguid") = GGUIDSchemaMobile
                    End If

                    ' The array gets one JObject per field, with short keys: NC name, IND order
                    ' index, INDPA panel slot, PAN panel, LAR width, LAB and LAB2 labels.
                    Dim elencoJson As New JArray()
                    Dim Elenco_Chiavi As New List(Of String)(_ElencoCampi.Keys)
                    Dim stringa As String = ""
                    For Each chiave In Elenco_Chiavi
                        With _ElencoCampi(chiave)
                            Dim oggettoJson As New JObject()
                            oggettoJson.Add("NC", _ElencoCampi(chiave).Campo.NomeCampo)
                            oggettoJson.Add("IND", _ElencoCampi(chiave).Campo.Indice)
                            oggettoJson.Add("INDPA", _ElencoCampi(chiave).Campo.IndicePannello)
                            oggettoJson.Add("PAN", _ElencoCampi(chiave).Campo.Pannello)
                            oggettoJson.Add("LAR", _ElencoCampi(chiave).Campo.Larghezza)
                            oggettoJson.Add("LAB", _ElencoCampi(chiave).Campo.EtichettaCampo)
                            oggettoJson.Add("LAB2", _ElencoCampi(chiave).Campo.EtichettaCampo2)

                            ' Parametri and Stile are serialized to text and parsed back as
                            ' JObject, so a key/value collection becomes a nested JSON object. For
                            ' example, a Stile holding TF=1 and L=2 becomes
                            ' "STYLE":{"TF":1,"L":2}.
                            stringa = JsonConvert.SerializeObject(_ElencoCampi(chiave).Campo.Parametri)
                            oggettoJson.Add("PARA", JsonConvert.DeserializeObject(Of JObject)(stringa))

                            stringa = JsonConvert.SerializeObject(_ElencoCampi(chiave).Campo.Stile)
                            oggettoJson.Add("STYLE", JsonConvert.DeserializeObject(Of JObject)(stringa))

                            elencoJson.Add(oggettoJson)

                        End With
                    Next

                    ' The whole array is stored as one JSON string in the schemetable column, not
                    ' as separate rows.
                    stringa = JsonConvert.SerializeObject(elencoJson)
                    RigaSchema.Item("schemetable") = stringa
                    ' schemetype comes from Visualizzazione and displayable from the Permesso
                    ' category bitmask edited in the PERMESSI branch.
                    RigaSchema.Item("schemetype") = Visualizzazione
                    RigaSchema.Item("displayable") = Permesso
                    RigaSchema.Item("schemename") = Label1.Text
                    RigaSchema.Item("tablename") = _NomeTabella

                    ' Estrai_RigaXSynBOX turns the row into a dictionary, using the column types
                    ' of so_schemesmo, in the same form that sync-box entries use.
                    Dim elemento_sync As Dictionary(Of String, Object) = New CSincro().Estrai_RigaXSynBOX(MMain.NT.Sistema, RigaSchema, "so_schemesmo", TabellaSchema, MMain.NT.Sistema.ElencoTipoCampi("so_schemesmo"), 0, MMain.Errore)
                    ' The package carries three lists. tables and fields stay empty, and sync_box
                    ' holds only the schema row.
                    Dim values As New Dictionary(Of String, Object)
                    values.Add("tables", New List(Of Object))
                    values.Add("fields", New List(Of Object))
                    values.Add("sync_box", New List(Of Object))
                    ' values holds its lists as Object, so .add is resolved late, at run time, on
                    ' the underlying List(Of Object).
                    values("sync_box").add(elemento_sync)
                    Dim SalvaPacchetto As New SaveFileDialog

                    ' The filter text comes from a translation whose "*n*" marker is replaced by
                    ' the package extension.
                    SalvaPacchetto.Filter = Replace(MMain.NT.TR("FILETYPE2"), "*n*", MMain.EstensionePacchetto)
                    SalvaPacchetto.Title = MMain.NT.TR("NAMEFILEEXPORT")
                    SalvaPacchetto.CheckPathExists = True ' cartella esistente
                    ' The suggested file name is "scheme_" plus the schema caption, passed through
                    ' RimpiazzaCaratteriVietati.
                    SalvaPacchetto.FileName = MMain.NT.RimpiazzaCaratteriVietati("scheme_" & Label1.Text)
                    Dim risultato As DialogResult = SalvaPacchetto.ShowDialog

                    ' Or does not short-circuit, so both tests always run. Either an empty name or
                    ' any result other than OK ends the export without writing.
                    If SalvaPacchetto.FileName = "" Or risultato <> DialogResult.OK Then Exit Sub
                    Dim nomefile As String = SalvaPacchetto.FileName

                    ' The data block adds SSEED from MMain.SuperSEME, TEMPLATE fixed at 0 and SEED
                    ' from the current system.
                    Dim data As New Dictionary(Of String, Object)
                    data.Add("SSEED", MMain.SuperSEME)
                    data.Add("TEMPLATE", 0)
                    data.Add("SEED", MMain.NT.Sistema.Seme)
                    values.Add("data", data)

                    ' SalvaPacchetto writes the file. On False its message is in MMain.Errore and
                    ' no confirmation is shown.
                    If Not MMain.NT.SalvaPacchetto(nomefile, values, MMain.Errore, Nothing) Then
                        MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                        Exit Sub
                    End If

                    MMain.FM.VisualizzaConferma(MMain.NT.TR("EXPORTSUCCESS"))

                ' Edits the placeholder text kept under the Stile key "pho", prefilled with its
                ' current value.
                Case "PLACEHOLDER_CAMPO"
                    passo = "2"
                    Dim CampoDummy As CCampoMobileDummy = e.Item.Tag(1)
                    Dim stile As String = ""
                    If CampoDummy.Campo.Stile.ContainsKey("pho") Then stile = CampoDummy.Campo.Stile.Item("pho")

                    Dim risultato As String = MMain.NT.CINPUT(MMain.NT.TR("REQPLACEHOLDER"), stile, False)
                    ' An empty answer counts as cancel, so this prompt cannot set an empty
                    ' placeholder.
                    If risultato = "" Then Exit Sub
                    If CampoDummy.Campo.Stile.ContainsKey("pho") Then
                        CampoDummy.Campo.Stile.Item("pho") = risultato
                    Else
                        CampoDummy.Campo.Stile.Add("pho", risultato)
                    End If

                    ' LabelControl3 is the preview of the placeholder on the designer tile.
                    CampoDummy.LabelControl3.Text = risultato

                ' Deletes the schema row identified by GGUIDSchemaMobile, with no confirmation
                ' prompt, then closes the detail.
                Case "ELIMINASCHEMA"
                    passo = "3"
                    ' On failure nothing else runs, so the options page and the detail stay as
                    ' they are.
                    If Not MMain.DB.EliminaDefinitivamenteLight(MMain.NT.Sistema, "so_schemesmo", GGUIDSchemaMobile, MMain.Errore) Then
                        MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                        Exit Sub
                    End If

                    MMain.DB.ElencoTabelleDB.Remove(MMain.DB.ElencoTabelleDB.Remove(LCase(MMain.NT.Sistema.NomeSistema & "|" & _NomeTabella)))

                    ' Only an options page that is open is flagged to reload its permission nodes.
                    If Not IsNothing(MMain.FM.PaginaOpzioni) Then MMain.FM.PaginaOpzioni.VotoRicaricaNodiPermessi = True

                    ' ChiudiDettaglio reports failure through MMain.Errore, which is shown here.
                    If Not ChiudiDettaglio(MMain.Errore) Then MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)

                ' Renames the schema. The new name goes to NomeSchemaMobile and to the caption in
                ' Label1, which ESPORTA later uses as schemename.
                Case "NOMESCHEMA"
                    passo = "4"
                    Dim risultato As String = MMain.NT.CINPUT(MMain.NT.TR(""), Label1.Text, False)
                    ' An empty answer counts as cancel and leaves the name unchanged.
                    If risultato = "" Then Exit Sub
                    NomeSchemaMobile = risultato
                    Label1.Text = NomeSchemaMobile

                    ' _MODATT marks the schema as modified, so the change is treated as unsaved.
                    _MODATT = True


                ' Edits Permesso, a bitmask in which each user category owns one bit, through a
                ' checklist dialog of categories.
                Case "PERMESSI"

                    passo = "5"
                    Dim FSceltaCategorie As FSceltaSuTabella = New FSceltaSuTabella
                    FSceltaCategorie.Text = MMain.NT.TR("VIEWINGPERMISSIONS")
                    FSceltaCategorie.CTabella1.VisualizzaBottoni = False


                    ' The grid columns are cleared and rebuilt: a fixed-width check column bound
                    ' to "sel" and a text column bound to "categoria".
                    FSceltaCategorie.CTabella1.VistaGriglia.Columns.Clear()
                    Dim colonnadiscelta = MMain.DB.AggiungiColonnaGriglia(MMain.NT.Sistema, FSceltaCategorie.CTabella1.VistaGriglia, FSceltaCategorie.CTabella1, New CDati.CCampo(CDati.TipoCampo.Check, "sel", MMain.NT.TR("SEL."), 60, MMain.NT.ColoreTestoColonna, MMain.NT.ColoreSfondoColonna), True, MMain.Errore, False)
                    colonnadiscelta.OptionsColumn.FixedWidth = True
                    Dim colonnacategoria = MMain.DB.AggiungiColonnaGriglia(MMain.NT.Sistema, FSceltaCategorie.CTabella1.VistaGriglia, FSceltaCategorie.CTabella1, New CDati.CCampo(CDati.TipoCampo.Testo, "categoria", MMain.NT.TR("CATEGORY"), 150, MMain.NT.ColoreTestoColonna, MMain.NT.ColoreDisattivatoCampo), False, MMain.Errore, False)

                    ' The data table is built in memory. "indice" keeps each category's bit value
                    ' and "gguid" gets a new GUID per row.
                    Dim tabellaCategorie As New DataTable
                    Dim Colonna As DataColumn

                    Colonna = New DataColumn()
                    Colonna.ColumnName = "sel"
                    Colonna.DataType = Type.GetType("System.Int32")
                    tabellaCategorie.Columns.Add(Colonna)

                    Colonna = New DataColumn()
                    Colonna.ColumnName = "indice"
                    Colonna.DataType = Type.GetType("System.Int32")
                    tabellaCategorie.Columns.Add(Colonna)

                    Colonna = New DataColumn()
                    Colonna.ColumnName = "categoria"
                    Colonna.DataType = Type.GetType("System.String")
                    tabellaCategorie.Columns.Add(Colonna)

                    Colonna = New DataColumn()
                    Colonna.ColumnName = "gguid"
                    Colonna.DataType = Type.GetType("System.String")
                    tabellaCategorie.Columns.Add(Colonna)

                    For Each categoria In MMain.NT.Sistema.CategorieUtenti
                        Dim riga As DataRow = tabellaCategorie.NewRow
                        riga.Item("gguid") = Guid.NewGuid.ToString
                        riga.Item("categoria") = categoria.NomeCategoria
                        riga.Item("indice") = categoria.Indicebitwise
                        ' Bitwise And: a category is pre-checked when its bit is set in Permesso.
                        ' For example, Permesso = 5 (binary 101) checks the categories whose
                        ' Indicebitwise is 1 or 4, and leaves the one with 2 unchecked.
                        If Permesso And categoria.Indicebitwise Then
                            riga.Item("sel") = 1
                        Else
                            riga.Item("sel") = 0
                        End If

                        tabellaCategorie.Rows.Add(riga)

                    Next

                    FSceltaCategorie.CTabella1.TabellaDati = tabellaCategorie

                    FSceltaCategorie.ShowDialog()

                    ' Closing with the X discards the dialog, and Permesso keeps its old value.
                    If FSceltaCategorie.ChiusoConX Then Exit Sub

                    ' CloseEditForm and PostEditor push any checkbox still being edited into the
                    ' DataTable. Without them, the last click could be missing when the rows are
                    ' read.
                    FSceltaCategorie.CTabella1.VistaGriglia.CloseEditForm()
                    FSceltaCategorie.CTabella1.VistaGriglia.PostEditor()

                    Dim listastringa As String = ""

                    ' Collects the names of the checked categories, each followed by a comma, for
                    ' example "Admin,Sales,".
                    For Each riga As DataRow In FSceltaCategorie.CTabella1.TabellaDati.Rows
                        If riga("sel") = 1 Then listastringa &= riga("categoria") & ","
                    Next

                    If Len(listastringa) > 0 Then
                        ' Drops the trailing comma, so "Admin,Sales," becomes "Admin,Sales" before
                        ' GeneraBitWiseCategorieUtenti turns the names back into a bitmask.
                        listastringa = Mid(listastringa, 1, Len(listastringa) - 1)
                        Permesso = CInt(MMain.DB.GeneraBitWiseCategorieUtenti(MMain.NT.Sistema, listastringa))
                    Else
                        ' With no category checked the mask is 0.
                        Permesso = 0
                    End If

                    _MODATT = True

                ' Lets the user reorder the sortable section tabs in a grid, then rebuilds the tab
                ' strip in the new order and renumbers the sections.
                Case "RIORDINATAB"
                    passo = "6"
                    Dim FSceltaTabelle As FSceltaSuTabella = New FSceltaSuTabella
                    ' Buttons stay visible for ordering, but Add and Delete and the settings
                    ' buttons are hidden, and the auto-filter row is switched off.
                    FSceltaTabelle.CTabella1.VisualizzaBottoni = True
                    FSceltaTabelle.CTabella1.VisualizzaBottoniSettaggi = False
                    FSceltaTabelle.CTabella1.VisualizzaBottone(CTabella.TipoBottone.Aggiungi) = False
                    FSceltaTabelle.CTabella1.VisualizzaBottone(CTabella.TipoBottone.Elimina) = False
                    FSceltaTabelle.CTabella1.VistaGriglia.OptionsView.ShowAutoFilterRow = False

                    FSceltaTabelle.Text = MMain.NT.TR("TABORDER")

                    Dim tabellalabel As New DataTable
                    Dim Colonna As DataColumn

                    Colonna = New DataColumn()
                    Colonna.ColumnName = "nometab"
                    Colonna.DataType = Type.GetType("System.String")
                    tabellalabel.Columns.Add(Colonna)

                    Colonna = New DataColumn()
                    Colonna.ColumnName = "oggetto"
                    ' The "oggetto" column, typed Object, holds the CESezioneMobile itself. After
                    ' the dialog, each row in its new order leads straight back to its section.
                    Colonna.DataType = Type.GetType("System.Object")
                    tabellalabel.Columns.Add(Colonna)

                    ' Only "nometab" is shown as a grid column. If the column cannot be created,
                    ' the error is shown and nothing changes.
                    If IsNothing(MMain.DB.AggiungiColonnaGriglia(MMain.NT.Sistema, FSceltaTabelle.CTabella1.VistaGriglia, FSceltaTabelle.CTabella1, New CDati.CCampo("nometab", MMain.NT.TR("TAB"), CDati.TipoCampo.Testo), False, MMain.Errore, False)) Then
                        MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                        Exit Sub
                    End If

                    FSceltaTabelle.CTabella1.TabellaDati = tabellalabel

                    ' BeginDataUpdate and EndDataUpdate keep the grid from refreshing once per
                    ' added row.
                    FSceltaTabelle.CTabella1.VistaGriglia.BeginDataUpdate()
                    Dim ind As Integer = 0

                    ' One row per sortable section, in its current order, captioned with the text
                    ' of that section's tab page.
                    For Each sezione In SezioniOrdinabili
                        Dim Riga As DataRow = tabellalabel.NewRow
                        Riga.Item("gguid") = Guid.NewGuid.ToString
                        Riga.Item("ind") = ind
                        ind += 1
                        Riga.Item("nometab") = sezione.PaginaTAB.Text
                        Riga.Item("oggetto") = sezione
                        Riga.Item("CC") = 0

                        tabellalabel.Rows.Add(Riga)
                    Next

                    FSceltaTabelle.CTabella1.VistaGriglia.EndDataUpdate()

                    FSceltaTabelle.ShowDialog()

                    ' Closing with the X leaves the tabs and section numbering untouched.
                    If FSceltaTabelle.ChiusoConX Then Exit Sub

                    ' Every sortable page is first removed from ContenitoreTAB and the list is
                    ' emptied. The pages are then added back in the order of the DataTable rows.
                    For Each sezione In SezioniOrdinabili
                        ContenitoreTAB.TabPages.Remove(sezione.PaginaTAB)
                    Next
                    SezioniOrdinabili.Clear()
                    ' Sections get start indices 1000 apart, starting at 5000. For example, three
                    ' sections in the new order get 5000, 6000 and 7000, then each one realigns
                    ' its field indices from its own start.
                    Dim posizione As Integer = 5000
                    For Each riga As DataRow In tabellalabel.Rows
                        ' A row in Deleted state is skipped, so its section is neither added back
                        ' to the tabs nor to SezioniOrdinabili.
                        If Not riga.RowState = DataRowState.Deleted Then
                            Dim sezione As CESezioneMobile = riga("oggetto")
                            sezione.IndicePartenza = posizione
                            posizione += 1000
                            sezione.RiallineaIndiciCampi()
                            ContenitoreTAB.TabPages.Add(sezione.PaginaTAB)
                            SezioniOrdinabili.Add(sezione)
                        End If
                    Next

                ' Moves the clicked field into a grid section: Pannello becomes the section's
                ' table name and IndicePannello comes from Tag(3).
                Case "PANNELLOGRIGLIA"
                    passo = "7a"
                    Dim campo_dummy As CCampoMobileDummy = e.Item.Tag(1)
                    Dim tabella As CESezioneTabella = e.Item.Tag(2)
                    Dim indice As Integer = e.Item.Tag(3)

                    campo_dummy.MODATT = True
                    campo_dummy.Campo.Pannello = tabella.Tabella.NomeTabella
                    campo_dummy.Campo.IndicePannello = indice
                    ' InserisciCampi rebuilds the layout from the fields' Pannello, IndicePannello
                    ' and Indice values, so it runs after all of them are set.
                    InserisciCampi()

                ' Moves the clicked field onto the tab page in Tag(2) at slot 0. Tab membership is
                ' by caption text, which is why RINOMINATAB must rewrite Pannello.
                Case "PANNELLO"
                    passo = "7"
                    Dim campo_dummy As CCampoMobileDummy = e.Item.Tag(1)
                    Dim sezione As XtraTab.XtraTabPage = e.Item.Tag(2)

                    campo_dummy.MODATT = True
                    campo_dummy.Campo.Pannello = sezione.Text
                    campo_dummy.Campo.IndicePannello = 0
                    InserisciCampi()

                ' Picks an existing field and puts it into the grid section from Tag(2), at the
                ' panel index from Tag(3).
                Case "INSCAMPO_PANNELLOGRIGLIA"
                    passo = "8a"
                    Dim NC As String = ScegliCampo()
                    If NC = "" Then Exit Sub
                    Dim tabella As CESezioneTabella = e.Item.Tag(2)
                    Dim indice As Integer = e.Item.Tag(3)

                    ' The chosen name is used as a key only after NPAR. A name not present in
                    ' _ElencoCampi raises KeyNotFoundException, which the handler below reports
                    ' with step "8a".
                    NC = MMain.NT.NPAR(NC)
                    _ElencoCampi(NC).MODATT = True
                    _ElencoCampi(NC).Campo.IndicePannello = indice
                    _ElencoCampi(NC).Campo.Pannello = tabella.Tabella.NomeTabella

                    InserisciCampi()

                ' Picks an existing field and places it at slot 0 of the tab page carried in
                ' Tag(2), which is not necessarily the selected tab.
                Case "INSCAMPO_PANNELLO"
                    passo = "8"
                    Dim NC As String = ScegliCampo()
                    If NC = "" Then Exit Sub
                    Dim nomepannello As String = ContenitoreTAB.SelectedTabPage.Text
                    Dim sezione As XtraTab.XtraTabPage = e.Item.Tag(2)

                    NC = MMain.NT.NPAR(NC)
                    _ElencoCampi(NC).MODATT = True
                    _ElencoCampi(NC).Campo.IndicePannello = 0
                    _ElencoCampi(NC).Campo.Pannello = sezione.Text

                    InserisciCampi()

                ' Creates a new field and places it on the tab page in Tag(2). CreaCampo reports
                ' errors through the code in MMain.Errore, and an empty name means no field was
                ' created.
                Case "CREACAMPO_PANNELLO"
                    passo = "9"
                    Dim NC As String = CreaCampo(MMain.Errore)
                    If MMain.Errore.CodiceErrore <> "E000" Then
                        MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                        Exit Sub
                    End If

                    If NC = "" Then Exit Sub
                    Dim sezione As XtraTab.XtraTabPage = e.Item.Tag(2)

                    ' The name returned by CreaCampo is used as the dictionary key as is, without
                    ' NPAR.
                    _ElencoCampi(NC).MODATT = True

                    _ElencoCampi(NC).Campo.Pannello = sezione.Text
                    _ElencoCampi(NC).Campo.IndicePannello = 0
                    InserisciCampi()

                ' Renames the selected tab and moves its fields along with it.
                Case "RINOMINATAB"
                    passo = "10"
                    Dim risultato As String = MMain.NT.CINPUT(MMain.NT.TR("INSERTNEWNAMETAB"), ContenitoreTAB.SelectedTabPage.Text, False)
                    ' An empty answer or an unchanged name ends the branch.
                    If risultato = "" Or risultato = ContenitoreTAB.SelectedTabPage.Text Then Exit Sub

                    For Each pagina As XtraTab.XtraTabPage In ContenitoreTAB.TabPages
                        ' The duplicate check ignores case and skips the selected tab itself. For
                        ' example, renaming to "notes" is refused when another tab is called
                        ' "Notes".
                        If Not pagina.Equals(ContenitoreTAB.SelectedTabPage) And UCase(pagina.Text) = UCase(risultato) Then
                            MMain.FM.VisualizzaErrore(MMain.NT.TR("NAMETABEXIST"))
                            Exit Sub
                        End If
                    Next


                    ' Fields are re-pointed before the caption changes, because they are matched
                    ' against the old caption still held by SelectedTabPage.Text. That comparison
                    ' is case-sensitive.
                    Dim elenco_chiavi As New List(Of String)(_ElencoCampi.Keys)
                    For Each chiave In elenco_chiavi
                        If _ElencoCampi(chiave).Campo.Pannello = ContenitoreTAB.SelectedTabPage.Text Then
                            _ElencoCampi(chiave).Campo.Pannello = risultato
                            _ElencoCampi(chiave).MODATT = True
                        End If
                    Next

                    ContenitoreTAB.SelectedTabPage.Text = risultato

                    _MODATT = True

                ' Moves the field into the area with Pannello "-4" at slot 2. INFCEN below uses
                ' slot 1 and INFSX slot 0. Width is forced to full, and Stile "L" is kept equal to
                ' Larghezza.
                Case "PDETTAGLIOINFDX"
                    passo = "11"
                    Dim CampoDummy As CCampoMobileDummy = e.Item.Tag(1)
                    Dim NomeSezione As String = ContenitoreTAB.SelectedTabPage.Text

                    CampoDummy.MODATT = True
                    CampoDummy.Campo.Pannello = "-4"
                    CampoDummy.Campo.IndicePannello = 2
                    CampoDummy.Campo.Larghezza = CDati.CCampo.TipLarghezza.Totale
                    CampoDummy.Campo.Stile.Item("L") = CampoDummy.Campo.Larghezza

                    ' After the rebuild the tab is found again by the caption saved before it,
                    ' since the page objects are compared only through their Text.
                    InserisciCampi()
                    For Each pagina As XtraTab.XtraTabPage In ContenitoreTAB.TabPages
                        If pagina.Text = NomeSezione Then
                            ContenitoreTAB.SelectedTabPage = pagina
                            Exit For
                        End If
                    Next

                ' Same as the branch above, but at slot 1 of the "-4" area.
                Case "PDETTAGLIOINFCEN"
                    passo = "12"
                    Dim CampoDummy As CCampoMobileDummy = e.Item.Tag(1)
                    Dim NomeSezione As String = ContenitoreTAB.SelectedTabPage.Text

                    CampoDummy.MODATT = True
                    CampoDummy.Campo.Pannello = "-4"
                    CampoDummy.Campo.IndicePannello = 1
                    CampoDummy.Campo.Larghezza = CDati.CCampo.TipLarghezza.Totale
                    CampoDummy.Campo.Stile.Item("L") = CampoDummy.Campo.Larghezza

                    InserisciCampi()
                    For Each pagina As XtraTab.XtraTabPage In ContenitoreTAB.TabPages
                        If pagina.Text = NomeSezione Then
                            ContenitoreTAB.SelectedTabPage = pagina
                            Exit For
                        End If
                    Next

                ' Same again at slot 0 of the "-4" area.
                Case "PDETTAGLIOINFSX"
                    passo = "13"
                    Dim CampoDummy As CCampoMobileDummy = e.Item.Tag(1)
                    Dim NomeSezione As String = ContenitoreTAB.SelectedTabPage.Text

                    CampoDummy.MODATT = True
                    CampoDummy.Campo.Pannello = "-4"
                    CampoDummy.Campo.IndicePannello = 0
                    CampoDummy.Campo.Larghezza = CDati.CCampo.TipLarghezza.Totale
                    CampoDummy.Campo.Stile.Item("L") = CampoDummy.Campo.Larghezza

                    InserisciCampi()
                    For Each pagina As XtraTab.XtraTabPage In ContenitoreTAB.TabPages
                        If pagina.Text = NomeSezione Then
                            ContenitoreTAB.SelectedTabPage = pagina
                            Exit For
                        End If
                    Next

                ' Moves the field into the area with Pannello "-2" at slot 0. Unlike the "-4"
                ' moves, the field's width is left as it is.
                Case "PDETTAGLIOSUP"
                    passo = "14"
                    Dim CampoDummy As CCampoMobileDummy = e.Item.Tag(1)
                    Dim NomeSezione As String = ContenitoreTAB.SelectedTabPage.Text

                    CampoDummy.MODATT = True
                    CampoDummy.Campo.Pannello = "-2"
                    CampoDummy.Campo.IndicePannello = 0

                    InserisciCampi()
                    For Each pagina As XtraTab.XtraTabPage In ContenitoreTAB.TabPages
                        If pagina.Text = NomeSezione Then
                            ContenitoreTAB.SelectedTabPage = pagina
                            Exit For
                        End If
                    Next

                ' Moves the field into a panel named by the user, prefilled with its current panel
                ' name.
                Case "PALTRO"
                    passo = "15"
                    Dim CampoDummy As CCampoMobileDummy = e.Item.Tag(1)

                    Dim risultato As String = MMain.NT.CINPUT(MMain.NT.TR("INSERTNAMEPANEL"), CampoDummy.Campo.Pannello, False)
                    If risultato = "" Then Exit Sub
                    ' A name equal, ignoring case, to the translated ADDITIONALDATA or MAIN
                    ' caption is refused, so a custom panel cannot take either of those captions.
                    If UCase(risultato) = UCase(MMain.NT.TR("ADDITIONALDATA")) Or UCase(risultato) = UCase(MMain.NT.TR("MAIN")) Then
                        MMain.FM.VisualizzaErrore(MMain.NT.TR("PANELNAMEINVALID"))
                        Exit Sub
                    End If

                    CampoDummy.MODATT = True
                    CampoDummy.Campo.Pannello = risultato
                    CampoDummy.Campo.IndicePannello = 0

                    InserisciCampi()

                    ' After the rebuild, the tab whose caption is the new panel name is selected,
                    ' not the previously selected one.
                    For Each pagina As XtraTab.XtraTabPage In ContenitoreTAB.TabPages
                        If pagina.Text = risultato Then
                            ContenitoreTAB.SelectedTabPage = pagina
                            Exit For
                        End If
                    Next

                ' An empty Pannello puts the field in the main panel at slot 0.
                Case "PPRINCIPALE"
                    passo = "16"
                    Dim CampoDummy As CCampoMobileDummy = e.Item.Tag(1)
                    Dim NomeSezione As String = ContenitoreTAB.SelectedTabPage.Text

                    CampoDummy.MODATT = True
                    CampoDummy.Campo.Pannello = ""
                    CampoDummy.Campo.IndicePannello = 0

                    InserisciCampi()
                    For Each pagina As XtraTab.XtraTabPage In ContenitoreTAB.TabPages
                        If pagina.Text = NomeSezione Then
                            ContenitoreTAB.SelectedTabPage = pagina
                            Exit For
                        End If
                    Next

                ' Creates a new field and inserts it just before the clicked one in the clicked
                ' field's section, by renumbering Indice in steps of 10.
                Case "CREACPRIMA"
                    passo = "17"
                    Dim CampoDummy As CCampoMobileDummy = e.Item.Tag(1)

                    Dim NC As String = CreaCampo(MMain.Errore)
                    If MMain.Errore.CodiceErrore <> "E000" Then
                        MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                        Exit Sub
                    End If
                    If NC = "" Then Exit Sub

                    ' In a vertical-grid section, signature, image and file fields are refused and
                    ' the branch ends.
                    If CampoDummy.Schema.GrigliaVerticale Then
                        Dim tipochesto As CDati.TipoCampo = CampoDummy.Schema.ElencoCampiTotali(NC).Campo.TipoCampo
                        If tipochesto = CDati.TipoCampo.Firma Or tipochesto = CDati.TipoCampo.Immagine Or tipochesto = CDati.TipoCampo.File Then
                            MMain.FM.VisualizzaErrore(MMain.NT.TR(""))
                            Exit Sub
                        End If
                    End If


                    Dim NIPrimo As Integer = -1
                    Dim indice As Integer = 1
                    Dim ind As Integer, indpo As Integer
                    ' The array is walked from element 1, so element 0 is never visited. Example:
                    ' A=10, B=20, C=30 with B clicked. At B, NIPrimo=20 and B gets 30, then C gets
                    ' 40, and the new field takes 20, just before B.
                    For ind = 1 To UBound(CampoDummy.Schema.ElencoCampiLocali)
                        Dim dum As CCampoMobileDummy = CampoDummy.Schema.ElencoCampiLocali(ind)
                        If dum.Equals(CampoDummy) Then
                            NIPrimo = dum.Campo.Indice
                            indice = NIPrimo + 10
                        End If
                        If NIPrimo <> -1 Then
                            dum.MODATT = True
                            dum.Campo.Indice = indice
                            indice += 10
                        End If
                    Next

                    ' ReDim Preserve grows the local array by one slot, keeping the existing
                    ' placeholders, and the new field goes into the last slot.
                    indpo = UBound(CampoDummy.Schema.ElencoCampiLocali) + 1
                    ReDim Preserve CampoDummy.Schema.ElencoCampiLocali(indpo)

                    ' The slot takes the same placeholder object that Dettaglio.ElencoCampi holds
                    ' for NC, so later changes through either reference affect the same field.
                    CampoDummy.Schema.ElencoCampiLocali(indpo) = CampoDummy.Schema.Dettaglio.ElencoCampi(NC)
                    CampoDummy.Schema.Dettaglio.ElencoCampi(NC).MODATT = True

                    ' The new field copies the clicked field's panel and slot, so it lands in the
                    ' same area, and it joins the container's controls before RiallineaIndiciCampi
                    ' realigns the section.
                    CampoDummy.Schema.ElencoCampiLocali(indpo).Campo.Indice = NIPrimo
                    CampoDummy.Schema.ElencoCampiLocali(indpo).Campo.Pannello = CampoDummy.Campo.Pannello
                    CampoDummy.Schema.ElencoCampiLocali(indpo).Campo.IndicePannello = CampoDummy.Campo.IndicePannello
                    CampoDummy.Schema.ElencoCampiLocali(indpo).Schema = CampoDummy.Schema
                    CampoDummy.Schema.PannelloContenitore.Controls.Add(CampoDummy.Schema.ElencoCampiLocali(indpo))
                    CampoDummy.Schema.RiallineaIndiciCampi()

                ' Same insertion before the clicked field, but with an existing field chosen by
                ' the user. Its name is normalized with NPAR before the lookups.
                Case "CPRIMA"
                    passo = "18"
                    Dim CampoDummy As CCampoMobileDummy = e.Item.Tag(1)

                    Dim NC As String = ScegliCampo()
                    If NC = "" Then Exit Sub
                    NC = MMain.NT.NPAR(NC)

                    If CampoDummy.Schema.GrigliaVerticale Then
                        Dim tipochesto As CDati.TipoCampo = CampoDummy.Schema.ElencoCampiTotali(NC).Campo.TipoCampo
                        If tipochesto = CDati.TipoCampo.Firma Or tipochesto = CDati.TipoCampo.Immagine Or tipochesto = CDati.TipoCampo.File Then
                            MMain.FM.VisualizzaErrore(MMain.NT.TR(""))
                            Exit Sub
                        End If
                    End If

                    Dim NIPrimo As Integer = -1
                    Dim indice As Integer = 1
                    Dim ind As Integer, indpo As Integer
                    ' Renumbering as in CREACPRIMA. With A=10, B=20, C=30 and B clicked, B gets
                    ' 30, C gets 40 and the chosen field takes 20.
                    For ind = 1 To UBound(CampoDummy.Schema.ElencoCampiLocali)
                        Dim dum As CCampoMobileDummy = CampoDummy.Schema.ElencoCampiLocali(ind)
                        If dum.Equals(CampoDummy) Then
                            NIPrimo = dum.Campo.Indice
                            indice = NIPrimo + 10
                            dum.Campo.Indice = indice
                        End If
                        If NIPrimo <> -1 Then
                            dum.MODATT = True
                            dum.Campo.Indice = indice
                            indice += 10
                        End If
                    Next

                    indpo = UBound(CampoDummy.Schema.ElencoCampiLocali) + 1
                    ReDim Preserve CampoDummy.Schema.ElencoCampiLocali(indpo)

                    CampoDummy.Schema.ElencoCampiLocali(indpo) = CampoDummy.Schema.Dettaglio.ElencoCampi(NC)
                    CampoDummy.Schema.Dettaglio.ElencoCampi(NC).MODATT = True

                    CampoDummy.Schema.ElencoCampiLocali(indpo).Campo.Indice = NIPrimo
                    CampoDummy.Schema.ElencoCampiLocali(indpo).Campo.Pannello = CampoDummy.Campo.Pannello
                    CampoDummy.Schema.ElencoCampiLocali(indpo).Campo.IndicePannello = CampoDummy.Campo.IndicePannello
                    CampoDummy.Schema.ElencoCampiLocali(indpo).Schema = CampoDummy.Schema
                    CampoDummy.Schema.PannelloContenitore.Controls.Add(CampoDummy.Schema.ElencoCampiLocali(indpo))
                    CampoDummy.Schema.RiallineaIndiciCampi()

                ' Creates a new field and inserts it just after the clicked one in the same
                ' section.
                Case "CREACDOPO"
                    passo = "19"
                    Dim CampoDummy As CCampoMobileDummy = e.Item.Tag(1)

                    Dim NC As String = CreaCampo(MMain.Errore)
                    If MMain.Errore.CodiceErrore <> "E000" Then
                        MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                        Exit Sub
                    End If
                    If NC = "" Then Exit Sub

                    If CampoDummy.Schema.GrigliaVerticale Then
                        Dim tipochesto As CDati.TipoCampo = CampoDummy.Schema.ElencoCampiTotali(NC).Campo.TipoCampo
                        If tipochesto = CDati.TipoCampo.Firma Or tipochesto = CDati.TipoCampo.Immagine Or tipochesto = CDati.TipoCampo.File Then
                            MMain.FM.VisualizzaErrore(MMain.NT.TR(""))
                            Exit Sub
                        End If
                    End If

                    Dim NIPrimo As Integer = -1
                    Dim indice As Integer = 1
                    Dim ind As Integer, indpo As Integer
                    ' Fields after the clicked one have indice raised by 10 before being assigned.
                    ' With A=10, B=20, C=30 and B clicked, NIPrimo becomes 30, C gets 50 and the
                    ' new field takes 30, leaving B at 20.
                    For ind = 1 To UBound(CampoDummy.Schema.ElencoCampiLocali)
                        Dim dum As CCampoMobileDummy = CampoDummy.Schema.ElencoCampiLocali(ind)
                        If NIPrimo <> -1 Then
                            dum.MODATT = True
                            indice += 10
                            dum.Campo.Indice = indice
                        End If
                        If dum.Equals(CampoDummy) Then
                            NIPrimo = dum.Campo.Indice + 10
                            indice = NIPrimo + 10
                        End If
                    Next

                    indpo = UBound(CampoDummy.Schema.ElencoCampiLocali) + 1
                    ReDim Preserve CampoDummy.Schema.ElencoCampiLocali(indpo)

                    CampoDummy.Schema.ElencoCampiLocali(indpo) = CampoDummy.Schema.Dettaglio.ElencoCampi(NC)
                    CampoDummy.Schema.Dettaglio.ElencoCampi(NC).MODATT = True

                    CampoDummy.Schema.ElencoCampiLocali(indpo).Campo.Indice = NIPrimo
                    CampoDummy.Schema.ElencoCampiLocali(indpo).Campo.Pannello = CampoDummy.Campo.Pannello
                    CampoDummy.Schema.ElencoCampiLocali(indpo).Campo.IndicePannello = CampoDummy.Campo.IndicePannello
                    CampoDummy.Schema.ElencoCampiLocali(indpo).Schema = CampoDummy.Schema
                    CampoDummy.Schema.PannelloContenitore.Controls.Add(CampoDummy.Schema.ElencoCampiLocali(indpo))
                    CampoDummy.Schema.RiallineaIndiciCampi()

                ' Inserts an existing field chosen by the user just after the clicked one.
                Case "CDOPO"
                    passo = "20"
                    Dim CampoDummy As CCampoMobileDummy = e.Item.Tag(1)

                    Dim NC As String = ScegliCampo()
                    If NC = "" Then Exit Sub
                    NC = MMain.NT.NPAR(NC)

                    If CampoDummy.Schema.GrigliaVerticale Then
                        Dim tipochesto As CDati.TipoCampo = CampoDummy.Schema.ElencoCampiTotali(NC).Campo.TipoCampo
                        If tipochesto = CDati.TipoCampo.Firma Or tipochesto = CDati.TipoCampo.Immagine Or tipochesto = CDati.TipoCampo.File Then
                            MMain.FM.VisualizzaErrore(MMain.NT.TR(""))
                            Exit Sub
                        End If
                    End If

                    Dim NIPrimo As Integer = -1
                    Dim indice As Integer = 1
                    Dim ind As Integer, indpo As Integer
                    ' Here the assignment comes before the increment. With A=10, B=20, C=30 and B
                    ' clicked, the chosen field takes 30 and C gets 40.
                    For ind = 1 To UBound(CampoDummy.Schema.ElencoCampiLocali)
                        Dim dum As CCampoMobileDummy = CampoDummy.Schema.ElencoCampiLocali(ind)
                        If NIPrimo <> -1 Then
                            dum.MODATT = True
                            dum.Campo.Indice = indice
                            indice += 10
                        End If
                        If dum.Equals(CampoDummy) Then
                            NIPrimo = dum.Campo.Indice + 10
                            indice = NIPrimo + 10
                        End If
                    Next

                    indpo = UBound(CampoDummy.Schema.ElencoCampiLocali) + 1
                    ReDim Preserve CampoDummy.Schema.ElencoCampiLocali(indpo)

                    CampoDummy.Schema.ElencoCampiLocali(indpo) = CampoDummy.Schema.Dettaglio.ElencoCampi(NC)
                    CampoDummy.Schema.Dettaglio.ElencoCampi(NC).MODATT = True

                    CampoDummy.Schema.ElencoCampiLocali(indpo).Campo.Indice = NIPrimo
                    CampoDummy.Schema.ElencoCampiLocali(indpo).Campo.Pannello = CampoDummy.Campo.Pannello
                    CampoDummy.Schema.ElencoCampiLocali(indpo).Campo.IndicePannello = CampoDummy.Campo.IndicePannello
                    CampoDummy.Schema.ElencoCampiLocali(indpo).Schema = CampoDummy.Schema
                    CampoDummy.Schema.PannelloContenitore.Controls.Add(CampoDummy.Schema.ElencoCampiLocali(indpo))
                    CampoDummy.Schema.RiallineaIndiciCampi()

                ' Stile "TF" records the label font style: 0 normal, 1 bold, 2 italic. PARAMETRI
                ' uses the same mapping to restore the font.
                Case "FNORMALE"
                    passo = "21"
                    Dim CampoDummy As CCampoMobileDummy = e.Item.Tag(1)
                    CampoDummy.MODATT = True
                    CampoDummy.Campo.Stile.Item("TF") = 0
                    ' The font is rebuilt from MMain.FontCampoMobile, so only the style changes,
                    ' not the family or size.
                    CampoDummy.LabelControl2.Font = New Font(MMain.FontCampoMobile.Name, MMain.FontCampoMobile.Size)

                Case "FGRASSETTO"
                    passo = "22"
                    Dim CampoDummy As CCampoMobileDummy = e.Item.Tag(1)
                    CampoDummy.MODATT = True
                    CampoDummy.Campo.Stile.Item("TF") = 1
                    CampoDummy.LabelControl2.Font = New Font(MMain.FontCampoMobile.Name, MMain.FontCampoMobile.Size, FontStyle.Bold)

                Case "FCORSIVO"
                    passo = "23"
                    Dim CampoDummy As CCampoMobileDummy = e.Item.Tag(1)
                    CampoDummy.MODATT = True
                    CampoDummy.Campo.Stile.Item("TF") = 2
                    CampoDummy.LabelControl2.Font = New Font(MMain.FontCampoMobile.Name, MMain.FontCampoMobile.Size, FontStyle.Italic)

                ' Sets the colour of LabelControl1 and stores it as an ARGB integer under Stile
                ' "CTE".
                Case "ETICHETTAT"
                    passo = "24"
                    Dim CampoDummy As CCampoMobileDummy = e.Item.Tag(1)

                    Dim ColoreT As New ColorDialog
                    ColoreT.Color = CampoDummy.LabelControl1.ForeColor
                    ' The custom palette comes from the system and is written back only after OK,
                    ' so custom colours carry over between the colour dialogs.
                    ColoreT.CustomColors = MMain.NT.Sistema.ColoriCustom
                    Dim risultato As DialogResult = ColoreT.ShowDialog
                    ' Only Cancel is tested, so any other result applies the chosen colour.
                    If risultato = DialogResult.Cancel Then Exit Sub
                    MMain.NT.Sistema.ColoriCustom = ColoreT.CustomColors
                    CampoDummy.MODATT = True
                    CampoDummy.LabelControl1.ForeColor = ColoreT.Color
                    CampoDummy.Campo.Stile.Item("CTE") = CampoDummy.LabelControl1.ForeColor.ToArgb

                ' Sets the tile background and stores it under Stile "CDS" as ARGB.
                Case "SFONDOT"
                    passo = "25"
                    Dim CampoDummy As CCampoMobileDummy = e.Item.Tag(1)

                    Dim ColoreT As New ColorDialog
                    ColoreT.CustomColors = MMain.NT.Sistema.ColoriCustom
                    ColoreT.Color = CampoDummy.BackColor
                    Dim risultato As DialogResult = ColoreT.ShowDialog
                    If risultato = DialogResult.Cancel Then Exit Sub
                    MMain.NT.Sistema.ColoriCustom = ColoreT.CustomColors
                    CampoDummy.MODATT = True
                    CampoDummy.BackColor = ColoreT.Color
                    CampoDummy.Campo.Stile.Item("CDS") = CampoDummy.BackColor.ToArgb

                ' Sets the placeholder text colour on LabelControl3 and stores it under Stile
                ' "cpho", adding the key when missing.
                Case "COLORE_PLACE"
                    passo = "26"
                    Dim CampoDummy As CCampoMobileDummy = e.Item.Tag(1)

                    Dim ColoreT As New ColorDialog
                    ColoreT.CustomColors = MMain.NT.Sistema.ColoriCustom
                    ColoreT.Color = CampoDummy.ColoreBordo
                    Dim risultato As DialogResult = ColoreT.ShowDialog
                    If risultato = DialogResult.Cancel Then Exit Sub
                    MMain.NT.Sistema.ColoriCustom = ColoreT.CustomColors
                    CampoDummy.MODATT = True

                    CampoDummy.LabelControl3.ForeColor = ColoreT.Color
                    ' Invalidate forces a repaint of the tile, so the change shows at once.
                    CampoDummy.Invalidate()

                    If CampoDummy.Campo.Stile.ContainsKey("cpho") Then
                        CampoDummy.Campo.Stile.Item("cpho") = CampoDummy.LabelControl3.ForeColor.ToArgb
                    Else
                        CampoDummy.Campo.Stile.Add("cpho", CampoDummy.LabelControl3.ForeColor.ToArgb)
                    End If

                ' Sets the border colour and stores it under Stile "CBO". The border is repainted
                ' through Invalidate.
                Case "BORDO_CAMPO"
                    passo = "27"
                    Dim CampoDummy As CCampoMobileDummy = e.Item.Tag(1)

                    Dim ColoreT As New ColorDialog
                    ColoreT.CustomColors = MMain.NT.Sistema.ColoriCustom
                    ColoreT.Color = CampoDummy.ColoreBordo
                    Dim risultato As DialogResult = ColoreT.ShowDialog
                    If risultato = DialogResult.Cancel Then Exit Sub
                    MMain.NT.Sistema.ColoriCustom = ColoreT.CustomColors
                    CampoDummy.MODATT = True

                    CampoDummy.ColoreBordo = ColoreT.Color
                    CampoDummy.Invalidate()

                    CampoDummy.Campo.Stile.Item("CBO") = CampoDummy.ColoreBordo.ToArgb

                ' Sets the colour of LabelControl2 and stores it under Stile "CDT", the key
                ' PARAMETRI reads back.
                Case "TESTOT"
                    passo = "28"
                    Dim ColoreT As New ColorDialog
                    ColoreT.CustomColors = MMain.NT.Sistema.ColoriCustom
                    Dim CampoDummy As CCampoMobileDummy = e.Item.Tag(1)
                    ColoreT.Color = CampoDummy.LabelControl2.ForeColor
                    Dim risultato As DialogResult = ColoreT.ShowDialog
                    If risultato = DialogResult.Cancel Then Exit Sub
                    MMain.NT.Sistema.ColoriCustom = ColoreT.CustomColors
                    CampoDummy.MODATT = True
                    CampoDummy.LabelControl2.ForeColor = ColoreT.Color
                    CampoDummy.Campo.Stile.Item("CDT") = CampoDummy.LabelControl2.ForeColor.ToArgb

                ' Width commands set Larghezza to an enum value (full, half, quarter or eighth),
                ' copy it to Stile "L", and re-flow only the field's own section through
                ' AllineaCampi, without a full rebuild.
                Case "LPIENA"
                    passo = "29"
                    Dim NomeSezione As String = ContenitoreTAB.SelectedTabPage.Text
                    Dim CampoDummy As CCampoMobileDummy = e.Item.Tag(1)

                    CampoDummy.Campo.Larghezza = CDati.CCampo.TipLarghezza.Totale
                    CampoDummy.Campo.Stile.Item("L") = CampoDummy.Campo.Larghezza
                    CampoDummy.MODATT = True

                    CampoDummy.Schema.AllineaCampi()

                Case "LMETA"
                    passo = "30"
                    Dim CampoDummy As CCampoMobileDummy = e.Item.Tag(1)

                    CampoDummy.Campo.Larghezza = CDati.CCampo.TipLarghezza.Mezzo
                    CampoDummy.Campo.Stile.Item("L") = CampoDummy.Campo.Larghezza
                    CampoDummy.MODATT = True
                    CampoDummy.Schema.AllineaCampi()

                Case "LQUARTO"
                    passo = "31"
                    Dim CampoDummy As CCampoMobileDummy = e.Item.Tag(1)

                    CampoDummy.Campo.Larghezza = CDati.CCampo.TipLarghezza.Quarto
                    CampoDummy.Campo.Stile.Item("L") = CampoDummy.Campo.Larghezza
                    CampoDummy.MODATT = True
                    CampoDummy.Schema.AllineaCampi()

                Case "LOTTAVO"
                    passo = "31B"
                    Dim CampoDummy As CCampoMobileDummy = e.Item.Tag(1)

                    CampoDummy.Campo.Larghezza = CDati.CCampo.TipLarghezza.Ottavo
                    CampoDummy.Campo.Stile.Item("L") = CampoDummy.Campo.Larghezza
                    CampoDummy.MODATT = True
                    CampoDummy.Schema.AllineaCampi()
                ' Takes the field off the layout by setting Indice to -10 and slot 0, then
                ' rebuilds and reselects the tab that was active.
                Case "PNASCONDI"
                    passo = "32"
                    Dim NomeSezione As String = ContenitoreTAB.SelectedTabPage.Text
                    Dim CampoDummy As CCampoMobileDummy = e.Item.Tag(1)

                    ' A mandatory field cannot be removed this way; a message is shown and nothing
                    ' changes.
                    If CampoDummy.Campo.Obbligatorio Then
                        MMain.FM.VisualizzaErrore(MMain.NT.TR("NOREMOVEFIELDOBBLI"))
                        Exit Sub
                    End If

                    CampoDummy.MODATT = True
                    CampoDummy.Campo.Indice = -10
                    CampoDummy.Campo.IndicePannello = 0
                    InserisciCampi()

                    For Each pagina As XtraTab.XtraTabPage In ContenitoreTAB.TabPages
                        If pagina.Text = NomeSezione Then
                            ContenitoreTAB.SelectedTabPage = pagina
                            Exit For
                        End If
                    Next

                ' Opens the field properties dialog on the field's own Campo, then reapplies the
                ' stored style to the tile.
                Case "PARAMETRI"
                    Dim CampoDummy As CCampoMobileDummy = e.Item.Tag(1)
                    ' The step code carries the field's identity. For example, a failure on
                    ' clienti.nome is reported as "900D-33.clienti.nome".
                    passo = "33." & CampoDummy.Campo.NomeTabella & "." & CampoDummy.Campo.NomeCampo
                    Dim Campo1 As New FCampo
                    Campo1.Text = CampoDummy.Campo.NomeTabella & "." & CampoDummy.Campo.NomeCampo
                    Campo1.Campo = CampoDummy.Campo
                    Campo1.SimpleButton1.Visible = False
                    Campo1.row11.Visible = True
                    Campo1.row12.Visible = True
                    Campo1.ShowDialog()
                    ' If the dialog does not report CampoCorretto, the branch ends before anything
                    ' is reapplied or flagged.
                    If Not Campo1.CampoCorretto Then Exit Sub
                    CampoDummy.MODATT = True
                    ' The font is chosen from Stile "TF" with the same 0/1/2 mapping as FNORMALE,
                    ' FGRASSETTO and FCORSIVO.
                    If CInt(CampoDummy.Campo.Stile.Item("TF")) = 0 Then CampoDummy.LabelControl2.Font = New Font(MMain.FontCampoMobile.Name, MMain.FontCampoMobile.Size)
                    If CInt(CampoDummy.Campo.Stile.Item("TF")) = 1 Then CampoDummy.LabelControl2.Font = New Font(MMain.FontCampoMobile.Name, MMain.FontCampoMobile.Size, FontStyle.Bold)
                    If CInt(CampoDummy.Campo.Stile.Item("TF")) = 2 Then CampoDummy.LabelControl2.Font = New Font(MMain.FontCampoMobile.Name, MMain.FontCampoMobile.Size, FontStyle.Italic)
                    ' TryGetValue with Nothing is used only as a presence test, so the CDS and CDT
                    ' colours are applied only when stored. COLORE turns the ARGB integer back
                    ' into a Color.
                    If CampoDummy.Campo.Stile.TryGetValue("CDS", Nothing) Then CampoDummy.BackColor = MMain.NT.COLORE(CInt(CampoDummy.Campo.Stile.Item("CDS")))
                    If CampoDummy.Campo.Stile.TryGetValue("CDT", Nothing) Then CampoDummy.LabelControl2.ForeColor = MMain.NT.COLORE(CInt(CampoDummy.Campo.Stile.Item("CDT")))
                    CampoDummy.Etichetta = CampoDummy.Campo.EtichettaCampo
                    CampoDummy.Schema.AllineaCampi()
                    ' After re-flowing the field's section, RicalcolaLayout runs on the whole
                    ' detail, since the edit may change the label text.
                    RicalcolaLayout()

                ' Changes the field label on both the tile and Campo.EtichettaCampo. An empty
                ' answer counts as cancel.
                Case "ETICHETTA"
                    passo = "34"
                    Dim CampoDummy As CCampoMobileDummy = e.Item.Tag(1)

                    Dim NuovaEtichetta As String = MMain.NT.CINPUT(MMain.NT.TR("INSERTLABELFIELD"), CampoDummy.Campo.EtichettaCampo, False)
                    If NuovaEtichetta = "" Then Exit Sub
                    CampoDummy.MODATT = True
                    CampoDummy.Etichetta = NuovaEtichetta
                    CampoDummy.Campo.EtichettaCampo = NuovaEtichetta
                    CampoDummy.Schema.AllineaCampi()

                ' Creates a new field for the "-2" area with Indice and slot set to 0, then
                ' rebuilds. This branch does not reselect the tab.
                Case "CREACAMPO_PDETTAGLIOSUP"
                    passo = "35"
                    Dim NC As String = CreaCampo(MMain.Errore)
                    If MMain.Errore.CodiceErrore <> "E000" Then
                        MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                        Exit Sub
                    End If
                    If NC = "" Then Exit Sub

                    _ElencoCampi(NC).MODATT = True
                    _ElencoCampi(NC).Campo.Indice = 0
                    _ElencoCampi(NC).Campo.IndicePannello = 0
                    _ElencoCampi(NC).Campo.Pannello = "-2"
                    InserisciCampi()

                ' Same as above, but places an existing field chosen by the user, after NPAR.
                Case "INSCAMPO_PDETTAGLIOSUP"
                    passo = "36"

                    Dim NC As String = ScegliCampo()
                    If NC = "" Then Exit Sub

                    Dim nomepannello As String = ContenitoreTAB.SelectedTabPage.Text

                    NC = MMain.NT.NPAR(NC)
                    _ElencoCampi(NC).MODATT = True
                    _ElencoCampi(NC).Campo.Indice = 0
                    _ElencoCampi(NC).Campo.IndicePannello = 0
                    _ElencoCampi(NC).Campo.Pannello = "-2"
                    InserisciCampi()

                ' Creates a field for slot 0 of the "-4" area. Unlike the sibling branches, the
                ' tab caption here is read after InserisciCampi.
                Case "CREACAMPO_PDETTAGLIOINFSX"
                    passo = "37"
                    Dim NC As String = CreaCampo(MMain.Errore)
                    If MMain.Errore.CodiceErrore <> "E000" Then
                        MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                        Exit Sub
                    End If
                    If NC = "" Then Exit Sub
                    _ElencoCampi(NC).MODATT = True
                    _ElencoCampi(NC).Campo.Indice = 0
                    _ElencoCampi(NC).Campo.IndicePannello = 0
                    _ElencoCampi(NC).Campo.Pannello = "-4"
                    InserisciCampi()
                    Dim NomeSezione As String = ContenitoreTAB.SelectedTabPage.Text
                    For Each pagina As XtraTab.XtraTabPage In ContenitoreTAB.TabPages
                        If pagina.Text = NomeSezione Then
                            ContenitoreTAB.SelectedTabPage = pagina
                            Exit For
                        End If
                    Next

                ' Places an existing field at slot 0 of the "-4" area and restores the tab
                ' selected before the rebuild.
                Case "INSCAMPO_PDETTAGLIOINFSX"
                    passo = "38"
                    Dim NC As String = ScegliCampo()
                    If NC = "" Then Exit Sub
                    Dim NomeSezione As String = ContenitoreTAB.SelectedTabPage.Text
                    NC = MMain.NT.NPAR(NC)
                    _ElencoCampi(NC).MODATT = True
                    _ElencoCampi(NC).Campo.Indice = 0
                    _ElencoCampi(NC).Campo.IndicePannello = 0
                    _ElencoCampi(NC).Campo.Pannello = "-4"
                    InserisciCampi()
                    For Each pagina As XtraTab.XtraTabPage In ContenitoreTAB.TabPages
                        If pagina.Text = NomeSezione Then
                            ContenitoreTAB.SelectedTabPage = pagina
                            Exit For
                        End If
                    Next

                ' Creates a field for slot 1 of the "-4" area.
                Case "CREACAMPO_PDETTAGLIOINFCEN"
                    passo = "39"
                    Dim NC As String = CreaCampo(MMain.Errore)
                    If MMain.Errore.CodiceErrore <> "E000" Then
                        MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                        Exit Sub
                    End If
                    If NC = "" Then Exit Sub
                    Dim NomeSezione As String = ContenitoreTAB.SelectedTabPage.Text
                    _ElencoCampi(NC).MODATT = True
                    _ElencoCampi(NC).Campo.Indice = 0
                    _ElencoCampi(NC).Campo.IndicePannello = 1
                    _ElencoCampi(NC).Campo.Pannello = "-4"
                    InserisciCampi()
                    For Each pagina As XtraTab.XtraTabPage In ContenitoreTAB.TabPages
                        If pagina.Text = NomeSezione Then
                            ContenitoreTAB.SelectedTabPage = pagina
                            Exit For
                        End If
                    Next

                ' Places an existing field at slot 1 of the "-4" area.
                Case "INSCAMPO_PDETTAGLIOINFCEN"
                    passo = "40"
                    Dim NC As String = ScegliCampo()
                    If NC = "" Then Exit Sub
                    Dim NomeSezione As String = ContenitoreTAB.SelectedTabPage.Text
                    NC = MMain.NT.NPAR(NC)
                    _ElencoCampi(NC).MODATT = True
                    _ElencoCampi(NC).Campo.Indice = 0
                    _ElencoCampi(NC).Campo.IndicePannello = 1
                    _ElencoCampi(NC).Campo.Pannello = "-4"
                    InserisciCampi()
                    For Each pagina As XtraTab.XtraTabPage In ContenitoreTAB.TabPages
                        If pagina.Text = NomeSezione Then
                            ContenitoreTAB.SelectedTabPage = pagina
                            Exit For
                        End If
                    Next

                ' Creates a field for slot 2 of the "-4" area.
                Case "CREACAMPO_PDETTAGLIOINFDX"
                    passo = "41"
                    Dim NC As String = CreaCampo(MMain.Errore)
                    If MMain.Errore.CodiceErrore <> "E000" Then
                        MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                        Exit Sub
                    End If
                    If NC = "" Then Exit Sub
                    Dim NomeSezione As String = ContenitoreTAB.SelectedTabPage.Text
                    _ElencoCampi(NC).MODATT = True
                    _ElencoCampi(NC).Campo.Indice = 0
                    _ElencoCampi(NC).Campo.IndicePannello = 2
                    _ElencoCampi(NC).Campo.Pannello = "-4"
                    InserisciCampi()
                    For Each pagina As XtraTab.XtraTabPage In ContenitoreTAB.TabPages
                        If pagina.Text = NomeSezione Then
                            ContenitoreTAB.SelectedTabPage = pagina
                            Exit For
                        End If
                    Next
                ' Places an existing field at slot 2 of the "-4" area.
                Case "INSCAMPO_PDETTAGLIOINFDX"
                    passo = "42"
                    Dim NC As String = ScegliCampo()
                    If NC = "" Then Exit Sub
                    Dim NomeSezione As String = ContenitoreTAB.SelectedTabPage.Text
                    NC = MMain.NT.NPAR(NC)
                    _ElencoCampi(NC).MODATT = True
                    _ElencoCampi(NC).Campo.Indice = 0
                    _ElencoCampi(NC).Campo.IndicePannello = 2
                    _ElencoCampi(NC).Campo.Pannello = "-4"
                    InserisciCampi()
                    For Each pagina As XtraTab.XtraTabPage In ContenitoreTAB.TabPages
                        If pagina.Text = NomeSezione Then
                            ContenitoreTAB.SelectedTabPage = pagina
                            Exit For
                        End If
                    Next

                ' Creates a field in the main panel (empty Pannello). Unlike PPRINCIPALE, which
                ' uses slot 0, it uses slot 1.
                Case "CREACAMPO_PPRINCIPALE"
                    passo = "43"
                    Dim NC As String = CreaCampo(MMain.Errore)
                    If MMain.Errore.CodiceErrore <> "E000" Then
                        MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                        Exit Sub
                    End If
                    If NC = "" Then Exit Sub
                    Dim NomeSezione As String = ContenitoreTAB.SelectedTabPage.Text
                    _ElencoCampi(NC).MODATT = True
                    _ElencoCampi(NC).Campo.Indice = 0
                    _ElencoCampi(NC).Campo.IndicePannello = 1
                    _ElencoCampi(NC).Campo.Pannello = ""
                    InserisciCampi()
                    For Each pagina As XtraTab.XtraTabPage In ContenitoreTAB.TabPages
                        If pagina.Text = NomeSezione Then
                            ContenitoreTAB.SelectedTabPage = pagina
                            Exit For
                        End If
                    Next

                ' Places an existing field in the main panel at slot 1.
                Case "INSCAMPO_PPRINCIPALE"
                    passo = "44"
                    Dim NC As String = ScegliCampo()
                    If NC = "" Then Exit Sub
                    Dim NomeSezione As String = ContenitoreTAB.SelectedTabPage.Text
                    NC = MMain.NT.NPAR(NC)
                    _ElencoCampi(NC).MODATT = True
                    _ElencoCampi(NC).Campo.Indice = 0
                    _ElencoCampi(NC).Campo.IndicePannello = 1
                    _ElencoCampi(NC).Campo.Pannello = ""
                    InserisciCampi()
                    For Each pagina As XtraTab.XtraTabPage In ContenitoreTAB.TabPages
                        If pagina.Text = NomeSezione Then
                            ContenitoreTAB.SelectedTabPage = pagina
                            Exit For
                        End If
                    Next
                ' Creates a field and then asks for the name of its panel. If that prompt is
                ' cancelled or refused, the created field keeps whatever panel CreaCampo gave it.
                Case "CREACAMPO_PALTRO"
                    passo = "45"
                    Dim NC As String = CreaCampo(MMain.Errore)
                    If MMain.Errore.CodiceErrore <> "E000" Then
                        MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                        Exit Sub
                    End If
                    If NC = "" Then Exit Sub
                    Dim NomeSezione As String = ContenitoreTAB.SelectedTabPage.Text

                    Dim risultato As String = MMain.NT.CINPUT(MMain.NT.TR("INSERTNAMEPANEL"), "", False)
                    If risultato = "" Then Exit Sub
                    ' The same reserved-caption rule as PALTRO applies to the name typed here.
                    If UCase(risultato) = UCase(MMain.NT.TR("ADDITIONALDATA")) Or UCase(risultato) = UCase(MMain.NT.TR("MAIN")) Then
                        MMain.FM.VisualizzaErrore(MMain.NT.TR("PANELNAMEINVALID"))
                        Exit Sub
                    End If

                    _ElencoCampi(NC).MODATT = True
                    _ElencoCampi(NC).Campo.Indice = 0
                    _ElencoCampi(NC).Campo.IndicePannello = 1
                    _ElencoCampi(NC).Campo.Pannello = risultato


                    ' After the rebuild, the tab named after the new panel is selected.
                    InserisciCampi()
                    For Each pagina As XtraTab.XtraTabPage In ContenitoreTAB.TabPages
                        If pagina.Text = risultato Then
                            ContenitoreTAB.SelectedTabPage = pagina
                            Exit For
                        End If
                    Next

                ' Places an existing field in a panel named by the user, after checking the name
                ' against the reserved captions.
                Case "INSCAMPO_PALTRO"
                    passo = "46"
                    Dim NC As String = ScegliCampo()
                    If NC = "" Then Exit Sub
                    Dim NomeSezione As String = ContenitoreTAB.SelectedTabPage.Text
                    NC = MMain.NT.NPAR(NC)

                    Dim risultato As String = MMain.NT.CINPUT(MMain.NT.TR("INSERTNAMEPANEL"), "", False)
                    If risultato = "" Then Exit Sub
                    If UCase(risultato) = UCase(MMain.NT.TR("ADDITIONALDATA")) Or UCase(risultato) = UCase(MMain.NT.TR("MAIN")) Then
                        MMain.FM.VisualizzaErrore(MMain.NT.TR("PANELNAMEINVALID"))
                        Exit Sub
                    End If

                    _ElencoCampi(NC).MODATT = True
                    _ElencoCampi(NC).Campo.Indice = 0
                    _ElencoCampi(NC).Campo.IndicePannello = 1
                    _ElencoCampi(NC).Campo.Pannello = risultato
                    InserisciCampi()
                    For Each pagina As XtraTab.XtraTabPage In ContenitoreTAB.TabPages
                        If pagina.Text = risultato Then
                            ContenitoreTAB.SelectedTabPage = pagina
                            Exit For
                        End If
                    Next
            End Select

        Catch ex As Exception
            ' Any exception in a branch ends here. The code is "900D-" plus the last step reached,
            ' and the exception text is shown to the user.
            MMain.Errore.CodiceErrore = "900D-" & passo
            MMain.Errore.MessaggioErrore = ex.Message
            MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
            Exit Sub
        End Try

    End Sub


End Class
