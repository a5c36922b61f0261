' Pairs two grids: CTabella4 lists tables from so_tables that are not deleted, have TACC = 1 in
' their param dictionary and are displayable, and CTabella5 shows the rows of the table focused in
' that list. CaricaTabelle must run first; it builds the list and loads the first table directly.
' Later focus changes in CTabella4 reload CTabella5, first offering to save if any row carries the
' NN flag. Buttons on CTabella5 add rows after a free-tier limit check, save through Salva, or
' open an export popup handled by PremoBottonePOP. Each listed table's editable value decides
' whether saving and exporting are offered.
Imports DevExpress.XtraBars.Navigation
Imports DevExpress.XtraGrid

Friend Class CEditorDatiTabelle
    Implements IOpzioni

    Public DatiCaricati As Boolean = False
    ''' <summary>
    ''' Row of CTabella4 whose table was last loaded into CTabella5. It is assigned only in
    ''' CTabella4_CambioFocusRiga and is used to put focus back when the user cancels the save
    ''' prompt.
    ''' </summary>
    Private RigaAttuale As DataRow = Nothing
    ''' <summary>
    ''' Re-entrancy guard. It is raised while the cancel branch refocuses the old row, so that the
    ''' focus event fired by that refocus returns at once instead of prompting again.
    ''' </summary>
    Private BloccaFocus As Boolean = False

    ''' <summary>
    ''' Reports only the modification state of the detail grid CTabella5, so edits to the table list
    ''' never count as pending changes.
    ''' </summary>
    Public ReadOnly Property MODATT As Boolean Implements IOpzioni.MODATT
        Get
            If (CTabella5.MODATT) Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property

    ''' <summary>
    ''' Writes the whole of CTabella5 through SalvaTabella, which fills errore on failure. Only
    ''' after a successful write does it start the silent resynchronisation and return True.
    ''' </summary>
    Public Function Salva(ByRef errore As CPocketSell.CErrore) As Boolean Implements IOpzioni.Salva

        If Not (MMain.DB.SalvaTabella(MMain.NT.Sistema, CTabella5, "", "", "", 0, True, errore)) Then
            Return False
        Else
            'OK. La tabella è stata salvata. Mo risincronizzo i dati offline e  il gioco è fatto.
            MMain.FM.SincronizzaSilenzioso()
            Return True
        End If
    End Function

    Public Sub New()

        ' Chiamata richiesta da Progettazione Windows Form.
        InitializeComponent()

        ' Aggiungi le istruzioni di inizializzazione dopo la chiamata a InitializeComponent().
        CTabella5.AggiungiBottone(MMain.NT.TR("EXPORTTABLE"), "ESPORTATABELLA", My.Resources.Resources.esporta16)
        CTabella5.AggiungiBottone(MMain.NT.TR("SAVEDATA"), "SALVA", My.Resources.Resources.disco16)
        ' The custom verbs "ESPORTATABELLA" and "SALVA" added above are the strings matched in
        ' CTabella5_EventoBottonePremuto and toggled by EditaTabella, so they must stay in step
        ' with those.
        CTabella5(CTabella.TipoBottone.Aggiungi) = True

        CTabella4.VisualizzaBottoniSettaggi = False

        ' Sorting and reordering are disabled on the list, so row handle 0 keeps matching
        ' d.Rows(0), which CaricaTabelle focuses and loads as a pair.
        CTabella4.VistaGriglia.OptionsCustomization.AllowColumnMoving = False
        CTabella4.VistaGriglia.OptionsCustomization.AllowColumnResizing = False
        CTabella4.VistaGriglia.OptionsCustomization.AllowFilter = False
        CTabella4.VistaGriglia.OptionsCustomization.AllowSort = False

        'Imposto lo sfondo.
        Me.BackColor = MMain.NT.ColoreSfondo
        TableLayoutPanel2.BackColor = MMain.NT.ColoreSfondo
        CTabella4.Sfondo = MMain.NT.ColoreSfondo
        CTabella5.Sfondo = MMain.NT.ColoreSfondo

    End Sub

    ''' <summary>
    ''' Rebuilds both grids from scratch and loads the first qualifying table. Any exception is
    ''' turned into code E198 with its message, and the function returns False.
    ''' </summary>
    Public Function CaricaTabelle(ByRef errore As CPocketSell.CErrore) As Boolean

        errore.Reset()

        Try

            ' Carichiamo le tabelle.

            CTabella4.VistaGriglia.Columns.Clear()
            CTabella5.VistaGriglia.Columns.Clear()

            CTabella5.VisualizzaBottoneGuida = True
            CTabella4.VisualizzaBottone(CTabella.TipoBottone.Giu) = False
            CTabella4.VisualizzaBottone(CTabella.TipoBottone.Su) = False
            CTabella4.VisualizzaBottone(CTabella.TipoBottone.Aggiungi) = False
            CTabella4.VisualizzaBottone(CTabella.TipoBottone.Elimina) = False

            Dim colonna As DevExpress.XtraGrid.Columns.GridColumn

            colonna = MMain.DB.AggiungiColonnaGriglia(MMain.NT.Sistema, CTabella4.VistaGriglia, CTabella4, New CDati.CCampo(CDati.TipoCampo.Testo, "tablename", MMain.NT.TR("TABLE"), 50, MMain.NT.ColoreTestoColonna, MMain.NT.ColoreSfondoColonna), False, errore, False)
            ' errore is passed to AggiungiColonnaGriglia, so an early False here carries whatever
            ' that call recorded.
            If (IsNothing(colonna)) Then : Return False : End If
            colonna.OptionsColumn.FixedWidth = True

            Dim dt As DataTable = MMain.NT.Sistema.Tabella("SELECT * FROM so_tables WHERE eli=0 ORDER BY tablelabel")

            MMain.DB.CreaColonneBase(dt)

            Dim d As DataTable = New DataTable

            Dim dc As DataColumn

            dc = New DataColumn

            dc.ColumnName = "tablename"
            dc.DataType = System.Type.GetType("System.String")
            d.Columns.Add(dc)

            dc = New DataColumn

            dc.ColumnName = "etichetta"
            dc.DataType = System.Type.GetType("System.String")
            d.Columns.Add(dc)

            dc = New DataColumn

            dc.ColumnName = "editabile"
            dc.DataType = System.Type.GetType("System.Double")
            d.Columns.Add(dc)

            ' Must run before the loop: the rows built below write CC and NN, and d only gets
            ' those columns from this call, not from the three defined above.
            MMain.DB.CreaColonneBase(d)

            For Each r As DataRow In dt.Rows

                ' Reading fields of a deleted DataRow raises an exception, so such rows are
                ' skipped before param is touched.
                If (r.RowState = DataRowState.Deleted) Then : Continue For : End If

                ' A param that cannot be converted yields Nothing, and that table is left out of
                ' the list.
                Dim dizionario As Dictionary(Of String, Object) = MMain.NT.ConvertiInDizionario(r("param"))

                If Not (IsNothing(dizionario)) Then

                    ' A table is listed only when its param holds TACC equal to 1 and NPER accepts
                    ' its displayable value. For example, TACC = 0 or a missing key hides the
                    ' table even when displayable passes.
                    If (dizionario.ContainsKey("TACC") AndAlso dizionario("TACC") = 1 And MMain.NT.NPER(r("displayable"))) Then

                        Dim newrow As DataRow = d.NewRow

                        newrow("tablename") = r("tablename")
                        newrow("etichetta") = r("tablelabel")
                        newrow("editabile") = r("editable")
                        ' Rows start with NN False. NN is the flag the focus handler scans for
                        ' unsaved edits, so a freshly loaded list never triggers the prompt.
                        newrow("CC") = 0
                        newrow("NN") = False

                        d.Rows.Add(newrow)

                    End If

                End If

            Next

            CTabella4.TabellaDati = d

            ' With no qualifying table, CTabella5 keeps no data and no columns, and the function
            ' still returns True.
            If (d.Rows.Count > 0) Then

                'Evitiamo il messaggio di verificare se salvare la tabella.
                CTabella4.VistaGriglia.FocusedRowHandle = 0

                ' RigaAttuale is not assigned on this path.
                CTabella5.NomeTabella = d.Rows(0)("tablename")
                EditaTabella(d.Rows(0)("editabile"))

                ' Loads only rows whose gguidp is empty and whose eli is 0. The focus handler
                ' applies the same filter when switching tables.
                Dim t As DataTable = MMain.NT.Sistema.Tabella("SELECT * FROM " & d.Rows(0)("tablename") & " WHERE gguidp='' AND eli=0")

                CTabella5.TabellaDati = t

            End If

        Catch ex As Exception
            errore.CodiceErrore = "E198"
            errore.MessaggioErrore = ex.Message
            Return False
        End Try

        Return True

    End Function

    ''' <summary>
    ''' One flag drives editability and both custom buttons together, so a table that NPER rejects
    ''' can neither be saved nor exported. The add button is not touched here.
    ''' </summary>
    Private Sub EditaTabella(Permesso As Object)

        If (MMain.NT.NPER(Permesso)) Then

            CTabella5.Editabile = True
            CTabella5.VisualizzaBottone("SALVA") = True
            CTabella5.VisualizzaBottone("ESPORTATABELLA") = True

        Else

            CTabella5.Editabile = False
            CTabella5.VisualizzaBottone("SALVA") = False
            CTabella5.VisualizzaBottone("ESPORTATABELLA") = False

        End If
    End Sub

    ''' <summary>
    ''' On a row change, any CTabella5 row with NN True triggers a Yes/No/Cancel prompt. Yes saves
    ''' and then switches. No switches and discards the edits. Cancel restores the previous focus
    ''' and leaves the current table loaded.
    ''' </summary>
    Private Sub CTabella4_CambioFocusRiga(Sender As CTabella, Riga As DataRow) Handles CTabella4.CambioFocusRiga

        If (BloccaFocus) Then : Exit Sub : End If

        Dim td As DataTable = CTabella5.TabellaDati

        If Not (IsNothing(td)) Then

            Dim RigaModificata As Boolean = False

            For Each r As DataRow In td.Rows
                ' One flagged row is enough to count the table as modified, so the scan stops
                ' there.
                If (r("NN") = True) Then
                    RigaModificata = True
                    Exit For
                End If
            Next

            If (RigaModificata) Then

                Dim c As FMessaggio.TipoMessaggio = MMain.NT.CBOX(MMain.NT.TR("SAVEDATATABLEACTUAL"), FMessaggio.TipoPulsanti.SINOAnnulla, FMessaggio.TipoIcona.Domanda, "OK")

                If (c = FMessaggio.TipoMessaggio.Si) Then

                    ' A failed save is only reported; execution still falls through and loads the
                    ' new table, which drops the unsaved edits.
                    If Not (MMain.DB.SalvaTabella(MMain.NT.Sistema, CTabella5, "", "", "", 0, True, MMain.Errore)) Then
                        MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                    End If

                    'Qualsiasi risposta, salva o non salva, deve ricaricare la tabella interna.

                ElseIf (c = FMessaggio.TipoMessaggio.Annulla) Then

                    'Rimetti il vecchio focus!!!! Blocca le risorse, scatena l'evento poi
                    'ripristina il monitoraggio dello stesso.
                    BloccaFocus = True
                    CTabella4.MettiAFuocoRiga(RigaAttuale)
                    BloccaFocus = False

                    Exit Sub
                End If

            End If

        End If

        ' When Riga is Nothing, CTabella5 keeps showing the previously loaded table.
        If Not (IsNothing(Riga)) Then

            RigaAttuale = Riga
            CTabella5.NomeTabella = Riga("tablename")
            EditaTabella(Riga("editabile"))

            Dim t As DataTable = MMain.NT.Sistema.Tabella("SELECT * FROM " & Riga("tablename") & " WHERE gguidp='' AND eli=0")

            CTabella5.TabellaDati = t

        End If

    End Sub

    ''' <summary>
    ''' Dispatches on the verb of the pressed button. Each branch does nothing until some table data
    ''' is loaded.
    ''' </summary>
    Private Sub CTabella5_EventoBottonePremuto(sender As Object, e As DevExpress.XtraBars.Docking2010.ButtonEventArgs, Verbo As String) Handles CTabella5.EventoBottonePremuto

        Select Case Verbo

            Case "AGGIUNGI"
                If Not (IsNothing(CTabella5.TabellaDati)) Then
                    ' The limit check runs only for users who are not SuperU on a system that is
                    ' neither PRO nor Standard. Every other user adds rows without it.
                    If MMain.NT.SuperU = False AndAlso (MMain.NT.Sistema.VersionePRO = False And MMain.NT.Sistema.VersioneStandard = False) Then
                        Dim l As CDati.DatLimite = MMain.DB.ControllaLimiti(MMain.NT.Sistema, CTabella5.TabellaDB)
                        ' An invalid limit records E999 in the shared MMain.Errore, shows the
                        ' "Gratis" dialog and aborts without adding a row.
                        If l.Valido = False Then
                            MMain.Errore.CodiceErrore = "E999"
                            MMain.Errore.MessaggioErrore = MMain.NT.TR("ENDLIMITFREE")
                            Dim FF As New FSpaziofinito
                            FF.Tipo = FSpaziofinito.TipoFinito.Gratis
                            FF.ShowDialog()
                            Exit Sub
                        Else

                            ' Limite 5 or less only warns. For example, with Limite 3 the
                            ' QuasiGratis dialog appears and the row is still added, while with
                            ' Limite 6 no dialog is shown.
                            If l.Limite <= 5 Then
                                Dim FF As New FSpaziofinito
                                FF.Tipo = FSpaziofinito.TipoFinito.QuasiGratis
                                FF.ShowDialog()
                            End If

                        End If
                    End If

                    CTabella5.AggiungiRiga(True)
                End If

            Case "SALVA"
                If Not (IsNothing(CTabella5.TabellaDati)) Then
                    If Not (Salva(MMain.Errore)) Then
                        MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                    Else : MMain.FM.VisualizzaConferma(MMain.NT.TR("SAVESUBTABLESUCCESS"))
                    End If
                End If

            Case "ESPORTATABELLA"

                ' Commits any open edit form or cell editor into the grid before the export menu
                ' appears.
                CTabella5.VistaGriglia.CloseEditForm()
                CTabella5.VistaGriglia.PostEditor()

                ' The popup is rebuilt on each press. Each item carries its verb as the first
                ' element of an object array, which PremoBottonePOP reads back through Tag(0).
                MMain.FM.ResettaPopMenu()
                AddHandler MMain.FM.AggiungiVocePopMenu(MMain.NT.TR("STANDARD"), New Object() {"ESPORTATABELLA"}, My.Resources.Resources.table32, True).ItemClick, AddressOf PremoBottonePOP
                AddHandler MMain.FM.AggiungiVocePopMenu(MMain.NT.TR("ADVANCED"), New Object() {"ESPORTATABELLAA"}, My.Resources.Resources.table_star32, True).ItemClick, AddressOf PremoBottonePOP
                MMain.FM.PM.AddItems(MMain.FM.BottoniMenuPop.ToArray)
                MMain.FM.PM.ShowPopup(Control.MousePosition)

        End Select

    End Sub

    Sub PremoBottonePOP(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs)

        ' Routes "ESPORTATABELLA" to the plain package export and "ESPORTATABELLAA" to the
        ' advanced export dialog. Any other tag does nothing.
        Select Case e.Item.Tag(0)

            Case "ESPORTATABELLA" 'Esportiamo la tabella senza opzioni.

                Dim FS As New SaveFileDialog
                Dim R As DialogResult

                ' The translated filter text has its *n* placeholder replaced by the package
                ' extension.
                FS.Filter = Replace(MMain.NT.TR("FILETYPE2"), "*n*", MMain.EstensionePacchetto) 'Estensione PACCHETTO.
                FS.Title = MMain.NT.TR("NAMEFILEEXPORT")
                FS.CheckPathExists = True
                FS.FileName = MMain.NT.RimpiazzaCaratteriVietati(CTabella5.NomeTabella)
                R = FS.ShowDialog()
                ' A cancelled dialog or an empty file name ends the export before any option is
                ' asked.
                If (FS.FileName = "" Or R <> DialogResult.OK) Then : Exit Sub : End If

                Dim nomefile As String = FS.FileName

                Dim Opzioni As FSceltaSuVGriglia = New FSceltaSuVGriglia
                Opzioni.Text = MMain.NT.TR("EXPORT")
                ' SOTTOT starts checked and DATI unchecked. Closing the dialog with X cancels the
                ' whole export.
                Opzioni.AggiungiRiga(MMain.NT.TR("EXPORTSUBTAB2"), "SOTTOT", FSceltaSuVGriglia.TipoRiga.Check, Nothing)
                Opzioni.Valore("SOTTOT") = 1
                Opzioni.AggiungiRiga(MMain.NT.TR("EXPORTDATA"), "DATI", FSceltaSuVGriglia.TipoRiga.Check, Nothing)
                Opzioni.Height = 200
                Opzioni.ShowDialog()

                If Not (Opzioni.ChiusoConX) Then

                    Dim Sottot As Boolean = Opzioni.Valore("SOTTOT")
                    Dim Dati As Boolean = Opzioni.Valore("DATI")

                    Dim S As CSincro = New CSincro
                    Dim DIZ As Dictionary(Of String, Object) = New Dictionary(Of String, Object)

                    Dim DIZ2 As Dictionary(Of String, Object) = S.EstraiTabella(MMain.NT.Sistema, CTabella5.NomeTabella, Sottot, Dati, MMain.Errore, True, True, True, True, True)

                    ' EstraiTabella returns Nothing on failure, with its message left in
                    ' MMain.Errore.
                    If (IsNothing(DIZ2)) Then
                        MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                        Exit Sub
                    End If

                    ' The keys are copied into a list first. Each list from DIZ2 is then copied
                    ' item by item into a new list under the same key in DIZ, which starts empty.
                    Dim NTC As List(Of String) = New List(Of String)(DIZ2.Keys)
                    For Each NT As String In NTC
                        If Not (DIZ.ContainsKey(NT)) Then : DIZ.Add(NT, New List(Of Object)) : End If
                        For Each v As Object In DIZ2(NT)
                            DIZ(NT).add(v)
                        Next
                    Next

                    Dim DateFileCampi As Dictionary(Of String, List(Of Object())) = New Dictionary(Of String, List(Of Object()))

                    ' Rows are read from the database with no eli or gguidp filter, unlike the
                    ' grid. They are appended to the "sync_box" list, so that key must already
                    ' come from EstraiTabella. The file-field list is built for this table alone.
                    If (Dati) Then

                        Dim tna As New List(Of String)

                        Dim dt As DataTable = MMain.NT.Sistema.Tabella("SELECT * FROM " & CTabella5.NomeTabella)
                        Dim dr As List(Of Object) = S.Estrai_RigheXSynBOX(MMain.NT.Sistema, dt, CTabella5.NomeTabella, MMain.Errore, Nothing, Nothing)

                        For Each R1 As Object In dr
                            DirectCast(DIZ("sync_box"), List(Of Object)).Add(R1)
                        Next

                        tna.Add(CTabella5.NomeTabella)
                        DateFileCampi = MMain.DB.ElencoCampiFileXEsportazione(MMain.NT.Sistema, tna)

                    End If

                    ' The "data" entry holds SSEED, TEMPLATE set to 0 and SEED next to the
                    ' extracted tables.
                    Dim Data As Dictionary(Of String, Object) = New Dictionary(Of String, Object)
                    Data.Add("SSEED", MMain.SuperSEME)
                    Data.Add("TEMPLATE", 0)
                    Data.Add("SEED", MMain.NT.Sistema.Seme)
                    DIZ.Add("data", Data)
                    ' DateFileCampi is still empty here when data was not selected, so the package
                    ' then carries no file fields.
                    If Not (MMain.NT.SalvaPacchetto(nomefile, DIZ, MMain.Errore, DateFileCampi)) Then
                        MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                        Exit Sub
                    Else
                        MMain.FM.VisualizzaConferma(MMain.NT.TR("EXPORTSUCCESS"))
                    End If

                End If

            Case "ESPORTATABELLAA" 'Esportiamo la tabella.

                ' The advanced export is handed over entirely to FEsportaTabella, given only the
                ' current table name.
                Dim fet As FEsportaTabella = New FEsportaTabella
                fet.NomeTabella = CTabella5.NomeTabella
                fet.ShowDialog()

            Case Else
                Exit Sub

        End Select

    End Sub

    Private Sub CTabella5_ClickDestroRiga(Tabella As CTabella, Riga As DataRow, e As MouseEventArgs) Handles CTabella5.ClickDestroRiga

        'Non sono editor apparentemente...   
        MMain.NT.ClickDestroRigaDettaglioTabella(Tabella, Riga, False, e)

    End Sub

    Private Sub CTabella5_PremutoGuida(sender As Object) Handles CTabella5.PremutoGuida

        ' The guide button redirects using the key "etable". On failure the message left in
        ' MMain.Errore is shown.
        If Not (MMain.NT.LinkRedirect("etable", MMain.Errore)) Then
            MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
            Exit Sub
        End If

    End Sub

End Class
