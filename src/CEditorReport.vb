' Hosts an editable grid of report definitions stored in so_reports, where users add, delete,
' configure, export and save reports. CaricaReport must run first: it builds the grid columns,
' loads the rows and adds four text helper columns (tvisualizzabile, ttipo_client, treport,
' timposta) that show numeric fields as readable values. Edits mark each changed row with NN and
' set CTabella1.MODATT, and MODATT reports pending changes from either source. Salva passes every
' row to SalvaRiga, which inserts rows not yet stored and updates flagged ones, then deletes the
' gguids collected in RigheEliminate and reloads the report page. The export action writes the
' selected rows as "insert" records in a "sync_box" package.
Partial Class CEditorReport
    Implements IOpzioni

    ''' <summary>
    ''' Stays True until CaricaReport finishes a load without error; after that, CaricaReport
    ''' returns at once without touching the grid.
    ''' </summary>
    Public PrimoCaricamento As Boolean = True
    Dim RigaAttuale As DataRow = Nothing
    ''' <summary>
    ''' Collects the gguid of each row removed with ELIMINA. Salva deletes these records in the
    ''' database and then clears the list.
    ''' </summary>
    Dim RigheEliminate As New List(Of String)
    ''' <summary>
    ''' Rebuilds the user-category data after the category list in MMain.NT.Sistema has changed.
    ''' Each row's text selection is turned into a bitmask, the checked-combo editors are refilled
    ''' with the current category names, and each bitmask is turned back into text. A row whose text
    ''' changes in that round trip is flagged NN, so the next Salva writes it.
    ''' </summary>
    Public Function AggiornaCategorieUtenti(ByRef errore As CPocketSell.CErrore) As Boolean
        errore.Reset()

        ' Commits any open cell edit first, so the loops below read the value the user just typed.
        CTabella1.VistaGriglia.CloseEditor()
        CTabella1.VistaGriglia.PostEditor()

        Try

            ' Suspends grid refresh while many cells change. EndDataUpdate is called on both the
            ' success path and the Catch path, so the grid is never left frozen.
            CTabella1.VistaGriglia.BeginDataUpdate()

            'AGGIORNO LE COLONNE DELLE CATEGORIE (CAMPI BITWISE) DEL CLIENT

            For Each Riga As DataRow In CTabella1.TabellaDati.Rows
                Riga("displayable") = MMain.DB.GeneraBitWiseCategorieUtenti(MMain.NT.Sistema, Riga("tvisualizzabile"))
            Next


            'AGGIUNGO E RIMUOVO GLI ELEMENTI DALL0OGGETTO (UTILIZZATO UN CHECKEDCOMBOBOX LIST) PROPRIETà PER 
            'LA SELEZIONE DELLE CATEGORIE SCELTE PER QUALI UTENTI DEBBA ESSERE VISUALIZZATO IL RECORD

            For Each OggettoPadre As Object In CTabella1.VistaGriglia.GridControl.RepositoryItems
                ' Only checked-combo repository items tagged "##categorieutenti##" are refilled.
                ' Their items are replaced with the category names, in the order of
                ' CategorieUtenti.
                If TypeOf (OggettoPadre) Is DevExpress.XtraEditors.Repository.RepositoryItemCheckedComboBoxEdit Then
                    Dim CCB As DevExpress.XtraEditors.Repository.RepositoryItemCheckedComboBoxEdit = OggettoPadre

                    If CCB.Tag = "##categorieutenti##" Then


                        CCB.Items.Clear()

                        For Each Categoria As CDati.DatCategoriaBitWise In MMain.NT.Sistema.CategorieUtenti
                            CCB.Items.Add(Categoria.NomeCategoria)
                        Next
                    End If
                End If
            Next


            'AGGIORNO LE COLONNE CORRETTE NEI DATI CONNESSI ALLA GRIGLIA

            For Each Riga As DataRow In CTabella1.TabellaDati.Rows
                Dim TMPDataUtente As String = MMain.DB.GeneraStringaCategorieUtenti(MMain.NT.Sistema, Riga("displayable"))

                ' Flags the row only when the regenerated text differs from the stored text, so
                ' rows that did not change stay unmodified.
                If TMPDataUtente <> Riga("tvisualizzabile") Then
                    Riga("tvisualizzabile") = TMPDataUtente
                    Riga("NN") = True
                End If
            Next


            CTabella1.VistaGriglia.EndDataUpdate()


        Catch ex As Exception
            CTabella1.VistaGriglia.EndDataUpdate()
            ' On any exception the method returns False, with code E204 and the exception message
            ' in errore.
            errore.CodiceErrore = "E204"
            errore.MessaggioErrore = ex.Message()
            Return False
        End Try

        Return True
    End Function
    ''' <summary>
    ''' Returns True when any row still has NN set, or when the table control reports its own
    ''' changes. SalvaRiga clears NN row by row, and Salva resets CTabella1.MODATT.
    ''' </summary>
    ReadOnly Property MODATT As Boolean Implements IOpzioni.MODATT
        Get
            For Each R As DataRow In CTabella1.TabellaDati.Rows
                If R("NN") = True Then
                    Return True
                End If
            Next

            If CTabella1.MODATT Then
                Return True
            Else
                Return False
            End If

        End Get
    End Property

    ''' <summary>
    ''' Locks the grid layout: column moving, resizing, filtering and sorting are all off. It also
    ''' applies the shared background colour to the form and to the table control.
    ''' </summary>
    Sub New()

        ' Chiamata richiesta da Progettazione Windows Form.
        InitializeComponent()
        CTabella1.VisualizzaBottoniSettaggi = False
        CTabella1.VistaGriglia.OptionsCustomization.AllowColumnMoving = False
        CTabella1.VistaGriglia.OptionsCustomization.AllowColumnResizing = False
        CTabella1.VistaGriglia.OptionsCustomization.AllowFilter = False
        CTabella1.VistaGriglia.OptionsCustomization.AllowSort = False
        BackColor = MMain.NT.ColoreSfondo
        CTabella1.Sfondo = MMain.NT.ColoreSfondo
        ' Aggiungere le inizializzazioni successive a InitializeComponent().

    End Sub


    ''' <summary>
    ''' Dispatches the table's button verbs: ESPORTAREPORT (the custom button added in
    ''' CaricaReport), AGGIUNGI and ELIMINA.
    ''' </summary>
    Private Sub CTabella1_EventoBottonePremuto(sender As Object, e As DevExpress.XtraBars.Docking2010.ButtonEventArgs, Verbo As String) Handles CTabella1.EventoBottonePremuto
        Select Case Verbo

            Case "ESPORTAREPORT"
                CTabella1.VistaGriglia.CloseEditForm()
                CTabella1.VistaGriglia.PostEditor()
                ' The focused row only confirms that something is selected and supplies the file
                ' name when exactly one row is selected. The rows actually exported come from
                ' RigheSelezionate.
                Dim Riga As DataRow = CTabella1.VistaGriglia.GetDataRow(CTabella1.VistaGriglia.FocusedRowHandle)
                If IsNothing(Riga) Then
                    MMain.FM.VisualizzaErrore(MMain.NT.TR("SELECTREPORTTOEXPORT"))
                    Exit Sub
                End If

                Dim SFD As New SaveFileDialog
                ' The translated filter text holds a "*n*" placeholder, which is replaced with the
                ' package extension.
                SFD.Filter = Replace(MMain.NT.TR("FILETYPE2"), "*n*", MMain.EstensionePacchetto)
                SFD.Title = MMain.NT.TR("NAMEFILEEXPORT")
                SFD.CheckPathExists = True
                ' With a single selection the file is named after the report; otherwise it gets
                ' the system name plus "_" plus the translated REPORTS word. Both names pass
                ' through RimpiazzaCaratteriVietati.
                If CTabella1.RigheSelezionate().Count = 1 Then
                    SFD.FileName = MMain.NT.RimpiazzaCaratteriVietati(Riga("reportname"))
                Else
                    SFD.FileName = MMain.NT.RimpiazzaCaratteriVietati(MMain.NT.Sistema.NomeSistema) & "_" & MMain.NT.TR("REPORTS")
                End If

                Dim Risposta As DialogResult = SFD.ShowDialog()

                ' A cancelled dialog or an empty name leaves without writing anything.
                If SFD.FileName = "" Or Risposta <> DialogResult.OK Then
                    Exit Sub
                End If

                Dim PathSalva As String = SFD.FileName

                Dim DatiEsportazione As New Dictionary(Of String, Object)

                ' "sync_box" holds one record dictionary per exported row, in selection order.
                DatiEsportazione.Add("sync_box", New List(Of Object))

                ' The declared field types of so_reports decide how each column value is converted
                ' below.
                Dim DictTipoCampi As Dictionary(Of String, CDati.TipoCampo) = MMain.NT.Sistema.ElencoTipoCampi("so_reports")


                For Each RigaCorrente As DataRow In CTabella1.RigheSelezionate()

                    ' Rows in the Deleted state are skipped.
                    If RigaCorrente.RowState <> DataRowState.Deleted Then
                        RigaCorrente("displayable") = MMain.DB.GeneraBitWiseCategorieUtenti(MMain.NT.Sistema, RigaCorrente("tvisualizzabile"))
                        RigaCorrente("clienttype") = MMain.DB.GeneraBitWiseCategorieClient(RigaCorrente("ttipo_client"))
                        Dim NomeReport As Object = RigaCorrente("reportname")
                        RigaCorrente("reportname") = MMain.NT.CONVAP(RigaCorrente("reportname"))
                        RigaCorrente("reporttype") = MMain.DB.TipiReportTONumero(RigaCorrente("treport"))

                        ' Builds the envelope for each record: its identity and audit fields, plus
                        ' the fixed values client 0, tablename so_reports and command insert. The
                        ' row's values travel separately in cvalues.
                        Dim DatiRecord As New Dictionary(Of String, Object)

                        DatiRecord.Add("gguid", RigaCorrente("gguid"))
                        DatiRecord.Add("tid", RigaCorrente("tid"))
                        DatiRecord.Add("arc", RigaCorrente("arc"))
                        DatiRecord.Add("ut", RigaCorrente("ut"))
                        DatiRecord.Add("uta", RigaCorrente("uta"))
                        DatiRecord.Add("client", 0)
                        DatiRecord.Add("tablename", "so_reports")
                        DatiRecord.Add("command", "insert")

                        Dim DatiRiga As New Dictionary(Of String, Object)


                        ' Typed Data columns go through TidToNum, with DBNull written as 0.
                        ' ContatoreGlobale columns go through ControllaNull, and every other typed
                        ' column goes through ControllaNullSYNC. Columns with no declared type are
                        ' copied as they are, except byte-array columns, which are left out.
                        For Each Colonna As DataColumn In CTabella1.TabellaDati.Columns
                            If DictTipoCampi.ContainsKey(Colonna.ColumnName) Then
                                Dim TipoCampo As CDati.TipoCampo = DictTipoCampi(Colonna.ColumnName)

                                Select Case TipoCampo
                                    Case CDati.TipoCampo.Data
                                        If Not IsDBNull(RigaCorrente(Colonna.ColumnName)) Then
                                            DatiRiga.Add(Colonna.ColumnName, MMain.NT.TidToNum(RigaCorrente(Colonna.ColumnName)))
                                        Else
                                            DatiRiga.Add(Colonna.ColumnName, 0)
                                        End If

                                    Case CDati.TipoCampo.ContatoreGlobale
                                        DatiRiga.Add(Colonna.ColumnName, MMain.DB.ControllaNull(Colonna, RigaCorrente(Colonna.ColumnName)))

                                    Case Else
                                        DatiRiga.Add(Colonna.ColumnName, MMain.DB.ControllaNullSYNC(Colonna, RigaCorrente(Colonna.ColumnName)))

                                End Select
                            Else
                                If Not Colonna.DataType.ToString() = "System.Byte[]" Then
                                    DatiRiga.Add(Colonna.ColumnName, RigaCorrente(Colonna.ColumnName))
                                End If

                            End If
                        Next

                        ' cvalues holds a JSON string, so the row data is nested as text inside
                        ' the package structure.
                        DatiRecord.Add("cvalues", Newtonsoft.Json.JsonConvert.SerializeObject(DatiRiga))
                        RigaCorrente("reportname") = NomeReport

                        DatiEsportazione("sync_box").add(DatiRecord)


                    End If

                Next

                ' The "data" block carries SSEED, SEED and a TEMPLATE value of 0 alongside the
                ' records.
                Dim DatiData As New Dictionary(Of String, Object)

                DatiData.Add("SSEED", MMain.SuperSEME)
                DatiData.Add("TEMPLATE", 0)
                DatiData.Add("SEED", MMain.NT.Sistema.Seme)

                'aggiungo i dati come ultima cosa
                DatiEsportazione.Add("data", DatiData)

                ' SalvaPacchetto writes the file. On failure its message in MMain.Errore is shown,
                ' and no confirmation appears.
                If Not MMain.NT.SalvaPacchetto(PathSalva, DatiEsportazione, MMain.Errore, Nothing) Then
                    MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                    Exit Sub
                End If

                MMain.FM.VisualizzaConferma(MMain.NT.TR("EXPORTSUCCESS"))


            ' AggiungiRigaVuota creates the new row in the table bound to the grid; Nothing means
            ' it failed and MMain.Errore holds the reason.
            Case "AGGIUNGI"
                Dim Tabellone As DataTable = CTabella1.Griglia.DataSource
                Dim NuovoSfondo As DataRow = MMain.DB.AggiungiRigaVuota(MMain.NT.Sistema, Tabellone, MMain.Errore)

                If IsNothing(NuovoSfondo) Then
                    MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                    Exit Sub
                End If

                CTabella1.VistaGriglia.BeginDataUpdate()

                NuovoSfondo("reportname") = MMain.NT.TR("NEWREPORT")
                NuovoSfondo("reportgroup") = ""
                NuovoSfondo("reportbody") = "{}"
                NuovoSfondo("reporttype") = 0
                NuovoSfondo("timposta") = MMain.NT.TR("IMPOST")
                ' Marks the new row as modified so MODATT reports it. Its gguid is assigned later,
                ' by SalvaRiga.
                NuovoSfondo("NN") = True

                ' The new ind is the highest ind among non-deleted rows plus one. For example,
                ' rows with ind 1, 2 and 5 give the new row 6, and with no other rows the result
                ' is 1.
                Dim MaggioreIndice As Integer = 0
                For Each RigaCorrente As DataRow In Tabellone.Rows
                    If RigaCorrente.RowState <> DataRowState.Deleted Then
                        If RigaCorrente("ind") > MaggioreIndice Then
                            MaggioreIndice = RigaCorrente("ind")
                        End If
                    End If
                Next

                NuovoSfondo("ind") = MaggioreIndice + 1
                ' Starts with no user categories selected (mask 0), and the text column is derived
                ' from that mask.
                NuovoSfondo("displayable") = 0

                NuovoSfondo("tvisualizzabile") = MMain.DB.GeneraStringaCategorieUtenti(MMain.NT.Sistema, NuovoSfondo("displayable"))

                CTabella1.MODATT = True

                CTabella1.VistaGriglia.EndDataUpdate()


            ' Removes only the focused row, even when several rows are selected. Rows.Remove
            ' detaches the row, so later loops over the table no longer see it.
            Case "ELIMINA"
                CTabella1.VistaGriglia.BeginDataUpdate()
                Dim t As DataTable = CTabella1.TabellaDati
                Dim r As DataRow = CTabella1.VistaGriglia.GetDataRow(CTabella1.VistaGriglia.FocusedRowHandle)
                If IsNothing(r) Then
                    ' Balances BeginDataUpdate on the early exit.
                    CTabella1.VistaGriglia.EndDataUpdate()
                    Exit Sub
                End If

                ' The gguid is recorded before removal, because the row's values cannot be read
                ' once it is detached.
                RigheEliminate.Add(r("gguid"))

                t.Rows.Remove(r)
                CTabella1.VistaGriglia.EndDataUpdate()

                CTabella1.MODATT = True

        End Select

    End Sub
    ''' <summary>
    ''' Click handler of the hyperlink editor on the timposta column, attached in CaricaReport. It
    ''' picks a settings editor from the focused row's reporttype. Each editor's Impostazioni
    ''' receives the current reportbody and returns the new body; an empty string means failure,
    ''' with the reason in MMain.Errore.
    ''' </summary>
    Private Sub PremutoImpostazione(sender As Object, e As EventArgs)
        Try
            Dim RigaSelezionata As DataRow = CTabella1.VistaGriglia.GetDataRow(CTabella1.VistaGriglia.FocusedRowHandle)

            If IsNothing(RigaSelezionata) Then
                Exit Sub
            End If

            ' reporttype is read as a TipoReport value. CambioValoriTabella keeps it in step with
            ' the treport text column.
            Dim TipoTrovato As CDati.TipoReport = RigaSelezionata("reporttype")

            Select Case TipoTrovato
                Case CDati.TipoReport.ReportAI
                    Dim AI As New CReportAI
                    ' Only the AI editor is given the row's gguid.
                    AI.GGUID = RigaSelezionata("gguid")

                    Dim SFiltro As String = AI.Impostazioni(RigaSelezionata("reportbody"), MMain.Errore)
                    If SFiltro = "" Then
                        MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                        Exit Sub
                    End If

                    ' The row is flagged only when the body really changed, so opening and closing
                    ' the settings with no edit leaves the editor unmodified.
                    If RigaSelezionata("reportbody") <> SFiltro Then
                        RigaSelezionata("NN") = True
                        RigaSelezionata("reportbody") = SFiltro
                        CTabella1.MODATT = True
                    End If


                Case CDati.TipoReport.Nessuno
                    MMain.FM.VisualizzaErrore(MMain.NT.TR("NOSETTINGFORTHISREPORT"))
                    Exit Sub

                Case CDati.TipoReport.SommaValori
                    Dim AD As New CReportAD
                    Dim SFiltro As String = AD.Impostazioni(RigaSelezionata("reportbody"), MMain.Errore)
                    If SFiltro = "" Then
                        MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                        Exit Sub
                    End If

                    If RigaSelezionata("reportbody") <> SFiltro Then
                        RigaSelezionata("NN") = True
                        RigaSelezionata("reportbody") = SFiltro
                        CTabella1.MODATT = True
                    End If

                Case CDati.TipoReport.SommaValori_STAB
                    Dim AD As New CReportAD_STAB
                    Dim SFiltro As String = AD.Impostazioni(RigaSelezionata("reportbody"), MMain.Errore)
                    If SFiltro = "" Then
                        MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                        Exit Sub
                    End If

                    If RigaSelezionata("reportbody") <> SFiltro Then
                        RigaSelezionata("NN") = True
                        RigaSelezionata("reportbody") = SFiltro
                        CTabella1.MODATT = True
                    End If

                Case CDati.TipoReport.ValoriSottoTabella_STAB
                    Dim AD As New CReportAST_STAB
                    Dim SFiltro As String = AD.Impostazioni(RigaSelezionata("reportbody"), MMain.Errore)
                    If SFiltro = "" Then
                        MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                        Exit Sub
                    End If

                    If RigaSelezionata("reportbody") <> SFiltro Then
                        RigaSelezionata("NN") = True
                        RigaSelezionata("reportbody") = SFiltro
                        CTabella1.MODATT = True
                    End If


                Case CDati.TipoReport.ValoriTabella
                    Dim AT As New CReportAT
                    Dim SFiltro As String = AT.Impostazioni(RigaSelezionata("reportbody"), MMain.Errore)
                    If SFiltro = "" Then
                        MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                        Exit Sub
                    End If

                    If RigaSelezionata("reportbody") <> SFiltro Then
                        RigaSelezionata("NN") = True
                        RigaSelezionata("reportbody") = SFiltro
                        CTabella1.MODATT = True
                    End If


                Case CDati.TipoReport.ValoriTabella_STAB
                    Dim AT As New CReportAT_STAB
                    Dim SFiltro As String = AT.Impostazioni(RigaSelezionata("reportbody"), MMain.Errore)
                    If SFiltro = "" Then
                        MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                        Exit Sub
                    End If

                    If RigaSelezionata("reportbody") <> SFiltro Then
                        RigaSelezionata("NN") = True
                        RigaSelezionata("reportbody") = SFiltro
                        CTabella1.MODATT = True
                    End If


                Case CDati.TipoReport.ValoriSottoTabella
                    Dim AT As New CReportAST
                    Dim SFiltro As String = AT.Impostazioni(RigaSelezionata("reportbody"), MMain.Errore)
                    If SFiltro = "" Then
                        MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                        Exit Sub
                    End If

                    If RigaSelezionata("reportbody") <> SFiltro Then
                        RigaSelezionata("NN") = True
                        RigaSelezionata("reportbody") = SFiltro
                        CTabella1.MODATT = True
                    End If

                ' For script reports, reportbody is JSON. If it has a BODY key, that value is
                ' decrypted with DECRIPTA and parsed. A user who is not SuperU is refused when its
                ' D-ONE entry equals 1. A body without BODY, such as the "{}" of a new report,
                ' opens straight away.
                Case CDati.TipoReport.Script

                    Dim DD1 As Dictionary(Of String, Object) = Newtonsoft.Json.JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(RigaSelezionata("reportbody"))

                    If DD1.ContainsKey("BODY") Then
                        Dim DD As Dictionary(Of String, Object) = Newtonsoft.Json.JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(MMain.NT.DECRIPTA(DD1("BODY"), ""))

                        If MMain.NT.SuperU = False Then
                            If DD("D-ONE") = 1 Then
                                MMain.FM.VisualizzaErrore(MMain.NT.TR("NOPERVIS"))
                                Exit Sub
                            End If
                        End If
                    End If

                    ' The script form receives the row and this editor and is shown non-modally,
                    ' so this handler returns while the form stays open. aggiorna runs both before
                    ' and after SettaStile.
                    Dim F As New FReportScript()
                    F.Riga = RigaSelezionata
                    F.Editor = Me
                    F.Show()
                    F.aggiorna()
                    F.SettaStile()
                    F.aggiorna()

            End Select


        Catch ex As Exception
            ' Any exception, including a reportbody that is not valid JSON, is shown as a message
            ' and not passed on.
            MMain.FM.VisualizzaErrore(ex.Message())
        End Try


    End Sub

    ''' <summary>
    ''' Runs only while PrimoCaricamento is True. Grid columns and buttons are built only when the
    ''' view has no columns or no data table. The rows are then reloaded, and the helper columns are
    ''' added and filled. A failure returns False with code E205, or with the error left by
    ''' AggiungiColonnaGriglia.
    ''' </summary>
    Public Function CaricaReport(ByRef errore As CPocketSell.CErrore) As Boolean
        errore.Reset()

        If Not PrimoCaricamento Then
            Return True
        End If

        Try
            If CTabella1.VistaGriglia.Columns.Count = 0 Or IsNothing(CTabella1.TabellaDati) Then

                CTabella1.VistaGriglia.Columns.Clear()
                ' Enables the add and delete buttons and multi-selection, which the export branch
                ' relies on through RigheSelezionate.
                CTabella1(CTabella.TipoBottone.Aggiungi) = True
                CTabella1(CTabella.TipoBottone.Elimina) = True
                CTabella1.SelezioneMultipla = True
                CTabella1.VisualizzaBottoniSettaggi = True
                CTabella1.VisualizzaBottoneTabella = False
                CTabella1.VisualizzaBottoneGuida = True

                CTabella1.AggiungiBottone(MMain.NT.TR("EXPORTREPORT"), "ESPORTAREPORT", My.Resources.Resources.esporta16)

                Dim C As DevExpress.XtraGrid.Columns.GridColumn


                ' Each AggiungiColonnaGriglia call returns Nothing on failure. The load then stops
                ' with errore as that call left it. Only the reportname column is given a flexible
                ' width.
                C = MMain.DB.AggiungiColonnaGriglia(MMain.NT.Sistema, CTabella1.VistaGriglia, CTabella1, New CDati.CCampo(CDati.TipoCampo.Testo, "reportname", MMain.NT.TR("REPORT"), 50, MMain.NT.ColoreTestoColonna, MMain.NT.ColoreSfondoColonna), True, errore, False)
                If IsNothing(C) Then
                    Return False
                End If
                C.OptionsColumn.FixedWidth = False
                C.ToolTip = ""


                C = MMain.DB.AggiungiColonnaGriglia(MMain.NT.Sistema, CTabella1.VistaGriglia, CTabella1, New CDati.CCampo(CDati.TipoCampo.Testo, "reportgroup", MMain.NT.TR("GROUP"), 150, MMain.NT.ColoreTestoColonna, MMain.NT.ColoreSfondoColonna), True, errore, False)
                If IsNothing(C) Then
                    Return False
                End If
                C.OptionsColumn.FixedWidth = True
                C.ToolTip = ""

                C = MMain.DB.AggiungiColonnaGriglia(MMain.NT.Sistema, CTabella1.VistaGriglia, CTabella1, New CDati.CCampo(CDati.TipoCampo.CategorieClient, "ttipo_client", MMain.NT.TR("CLIENTTYPE"), 150, MMain.NT.ColoreTestoColonna, MMain.NT.ColoreSfondoColonna), True, errore, False)
                If IsNothing(C) Then
                    Return False
                End If
                C.OptionsColumn.FixedWidth = True
                C.ToolTip = ""

                ' The report-type column edits treport. A change there reaches
                ' CambioValoriTabella, which resets reportbody.
                C = MMain.DB.AggiungiColonnaGriglia(MMain.NT.Sistema, CTabella1.VistaGriglia, CTabella1, New CDati.CCampo(CDati.TipoCampo.ElencoTipiReport, "treport", MMain.NT.TR("REPORTTYPE"), 250, MMain.NT.ColoreTestoColonna, MMain.NT.ColoreSfondoColonna), True, errore, False)
                If IsNothing(C) Then
                    Return False
                End If
                C.OptionsColumn.FixedWidth = True
                C.ToolTip = ""

                C = MMain.DB.AggiungiColonnaGriglia(MMain.NT.Sistema, CTabella1.VistaGriglia, CTabella1, New CDati.CCampo(CDati.TipoCampo.CategorieUtenti, "tvisualizzabile", MMain.NT.TR("DISPLAYABLE"), 150, MMain.NT.ColoreTestoColonna, MMain.NT.ColoreSfondoColonna), True, errore, False)
                If IsNothing(C) Then
                    Return False
                End If
                C.OptionsColumn.FixedWidth = True
                C.ToolTip = ""

                C = MMain.DB.AggiungiColonnaGriglia(MMain.NT.Sistema, CTabella1.VistaGriglia, CTabella1, New CDati.CCampo(CDati.TipoCampo.Testo, "timposta", MMain.NT.TR("SETTINGS"), 150, MMain.NT.ColoreTestoColonna, MMain.NT.ColoreSfondoColonna), True, errore, False)
                If IsNothing(C) Then
                    Return False
                End If
                C.OptionsColumn.FixedWidth = True
                C.ToolTip = ""

                ' The timposta column gets a hyperlink editor whose Click opens the settings of
                ' the focused report through PremutoImpostazione.
                Dim NuovoColore As New DevExpress.XtraEditors.Repository.RepositoryItemHyperLinkEdit

                AddHandler NuovoColore.Click, AddressOf PremutoImpostazione

                CTabella1.VistaGriglia.GridControl.RepositoryItems.Add(NuovoColore)
                C.ColumnEdit = NuovoColore


            End If


            ' Only rows with eli=0 are loaded, in ind order. Since sorting is turned off, the grid
            ' keeps that order.
            Dim t As DataTable = MMain.NT.Sistema.Tabella("SELECT * FROM so_reports WHERE eli=0 ORDER BY ind")

            ' These four string columns do not come from the query. They hold readable forms of
            ' displayable, clienttype and reporttype, plus the link label, and SalvaRiga turns
            ' them back into numbers.
            Dim NuovaColonna As New DataColumn
            NuovaColonna.ColumnName = "tvisualizzabile"
            NuovaColonna.DataType = Type.GetType("System.String")
            t.Columns.Add(NuovaColonna)

            NuovaColonna = New DataColumn
            NuovaColonna.ColumnName = "ttipo_client"
            NuovaColonna.DataType = Type.GetType("System.String")
            t.Columns.Add(NuovaColonna)

            NuovaColonna = New DataColumn
            NuovaColonna.ColumnName = "timposta"
            NuovaColonna.DataType = Type.GetType("System.String")
            t.Columns.Add(NuovaColonna)

            NuovaColonna = New DataColumn
            NuovaColonna.ColumnName = "treport"
            NuovaColonna.DataType = Type.GetType("System.String")
            t.Columns.Add(NuovaColonna)


            For Each R As DataRow In t.Rows
                If R.RowState <> DataRowState.Deleted Then
                    R("tvisualizzabile") = MMain.DB.GeneraStringaCategorieUtenti(MMain.NT.Sistema, R("displayable"))
                    R("ttipo_client") = MMain.DB.GeneraStringaCategorieClient(R("clienttype"))
                    ' treport is filled only when reporttype is a valid index into TipiReport, and
                    ' it takes element 0 of that entry. For example, with 7 entries, values 0 to 6
                    ' get a name and 7 leaves treport as DBNull.
                    If R("reporttype") <= MMain.DB.TipiReport.Count - 1 Then
                        R("treport") = MMain.DB.TipiReport(R("reporttype"))(0)
                    End If
                    R("timposta") = MMain.NT.TR("IMPOST")
                End If
            Next

            CTabella1.TabellaDati = t
            ' Cleared only after a load succeeds, so a failed load is tried again on the next
            ' call.
            PrimoCaricamento = False


        Catch ex As Exception
            errore.CodiceErrore = "E205"
            errore.MessaggioErrore = ex.Message()
            Return False
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Works in two steps. A row whose gguid is empty or exactly six characters long first gets an
    ''' INSERT with a new Guid, its ind and the creator fields; the new gguid is then stored in the
    ''' row and NN is forced on. Any row flagged NN then gets one UPDATE of all its fields, after
    ''' which NN is cleared. Rows that are stored and not flagged cause no SQL.
    ''' </summary>
    Public Function SalvaRiga(ByVal riga As DataRow, ByRef errore As CPocketSell.CErrore) As Boolean
        Try

            If riga("gguid") = "" Or Len(riga("gguid")) = 6 Then
                riga("NN") = True
                Dim NuovoGGUID As String = Guid.NewGuid.ToString
                If MMain.NT.Sistema.EseguiSQL("INSERT INTO so_reports(gguid,ind,utc,tidc) VALUES ('" & NuovoGGUID & "'," & riga("ind") & ",'" & MMain.NT.CONVAP(MMain.NT.Sistema.NomeUtente) & "'," & MMain.NT.NTID & ")", errore, "276", False) = False Then
                    Return False
                End If
                riga("gguid") = NuovoGGUID
            End If

            If riga("NN") = True Then

                ' tid is set to NTID and ut to the current user. Text values pass through CONVAP,
                ' and the numeric fields eli, arc, ind, dsq1 and dsq2 are inserted through
                ' ToString.
                Dim St As String = "UPDATE so_reports SET tid=" & MMain.NT.NTID & ","
                St = St & "eli=" & riga("eli").ToString & ","
                St = St & "arc=" & riga("arc").ToString & ","
                St = St & "ind=" & riga("ind").ToString & ","
                St = St & "ut='" & MMain.NT.CONVAP(MMain.NT.Sistema.NomeUtente) & "',"
                St = St & "uta='" & MMain.NT.CONVAP(riga("uta").ToString) & "',"
                St = St & "gguidp='" & MMain.NT.CONVAP(riga("gguidp").ToString) & "',"
                St = St & "tap='" & MMain.NT.CONVAP(riga("tap").ToString) & "',"
                St = St & "dsp='" & MMain.NT.CONVAP(riga("dsp").ToString) & "',"
                St = St & "dsc='" & MMain.NT.CONVAP(riga("dsc").ToString) & "',"
                St = St & "dsq1=" & riga("dsq1").ToString & ","
                St = St & "dsq2=" & riga("dsq2").ToString & ","
                St = St & "exp='" & MMain.NT.CONVAP(riga("exp").ToString) & "',"
                ' displayable, clienttype and reporttype are computed from the text columns the
                ' user edits, not from the numeric columns loaded from the database.
                St = St & "displayable=" & MMain.DB.GeneraBitWiseCategorieUtenti(MMain.NT.Sistema, riga("tvisualizzabile")) & ","
                St = St & "clienttype=" & MMain.DB.GeneraBitWiseCategorieClient(riga("ttipo_client")) & ","
                St = St & "reportname='" & MMain.NT.CONVAP(riga("reportname")) & "',"
                St = St & "reporttype=" & MMain.DB.TipiReportTONumero(riga("treport")) & ","
                St = St & "reportgroup='" & MMain.NT.CONVAP(riga("reportgroup")) & "',"
                St = St & "reportbody='" & MMain.NT.CONVAP(riga("reportbody")) & "'" & " WHERE gguid='" & MMain.NT.CONVAP(riga("gguid").ToString) & "'"

                If MMain.NT.Sistema.EseguiSQL(St, errore, "277", False) = False Then
                    Return False
                End If
                ' NN is cleared only after the UPDATE succeeds. A failed row keeps its flag and is
                ' written again by the next Salva.
                riga("NN") = False

            End If

        Catch ex As Exception
            errore.CodiceErrore = "E206A"
            errore.MessaggioErrore = ex.Message()
            Return False
        End Try

        Return True
    End Function


    ''' <summary>
    ''' Commits the open editor, then saves rows in table order and stops at the first failure,
    ''' leaving the earlier rows written. After every row succeeds, it deletes the recorded gguids,
    ''' resets the flags and asks the report page to reload. A failure reports code E206, or the
    ''' code set by the failing call.
    ''' </summary>
    Public Function Salva(ByRef errore As CPocketSell.CErrore) As Boolean Implements IOpzioni.Salva
        errore.Reset()
        Try
            CTabella1.VistaGriglia.CloseEditor()
            CTabella1.VistaGriglia.PostEditor()

            Dim t As DataTable = CTabella1.TabellaDati

            For Each r As DataRow In t.Rows
                If SalvaRiga(r, errore) = False Then
                    Return False
                End If
            Next

            For Each G As String In RigheEliminate
                ' Empty or six-character gguids are skipped, since SalvaRiga treats those rows as
                ' never inserted.
                If G <> "" And Not Len(G) = 6 Then
                    If MMain.DB.EliminaDefinitivamenteLight(MMain.NT.Sistema, "so_reports", G, errore) = False Then
                        Return False
                    End If
                End If

            Next

            ' The list is cleared only when every delete has succeeded. If any delete fails, Salva
            ' returns earlier and the whole list is kept.
            RigheEliminate.Clear()

            CTabella1.MODATT = False

            ' The reload runs only when MMain.FM and its PaginaReport exist, and a failing reload
            ' makes Salva return False.
            If Not IsNothing(MMain.FM) Then
                If Not IsNothing(MMain.FM.PaginaReport) Then
                    If MMain.FM.PaginaReport.CaricaReport(errore) = False Then
                        Return False
                    End If
                End If
            End If


        Catch ex As Exception
            errore.CodiceErrore = "E206"
            errore.MessaggioErrore = ex.Message()
            Return False
        End Try

        Return True
    End Function
    ''' <summary>
    ''' When the report type changes, reportbody is reset to "{}" and reporttype is recomputed from
    ''' the new text. PremutoImpostazione then opens the new type's settings with an empty body.
    ''' </summary>
    Private Sub CTabella1_CambioValoriTabella(Tabella As CTabella, Campo As CDati.CCampoControllo, Riga As DataRow, CalcolaEspressioni As Boolean) Handles CTabella1.CambioValoriTabella

        If Campo.NomeCampo = "treport" Then
            Riga("reportbody") = "{}"
            Riga("reporttype") = MMain.DB.TipiReportTONumero(Riga("treport"))
            CTabella1.MODATT = True
        End If

    End Sub

    ''' <summary>
    ''' The help button opens the "report" link through LinkRedirect, and shows its error message if
    ''' that fails.
    ''' </summary>
    Private Sub CTabella1_PremutoGuida(sender As Object) Handles CTabella1.PremutoGuida
        If Not MMain.NT.LinkRedirect("report", MMain.Errore) Then
            MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
        End If
    End Sub
End Class
