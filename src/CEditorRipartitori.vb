' Edits the allocators stored in so_allocators with two linked grids: CTabella4 lists allocators
' by name, and CTabella5 shows the focused allocator's rows of days, percentage and end-of-month
' flag. Those rows live in the allocator's allocatorvalue column as a JSON array of {G,P,F}
' objects. RigaRipartitoreAttuale is the shared state between the two grids: before focus moves to
' another row, Salva writes, or an export runs, CTabella5 is serialized back into that row.
' CaricaRipartitori must run first to build the columns and load the table. Salva then checks
' names and persists rows and deletions, and the export button writes the current allocator to a
' package file.
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

Friend Class CEditorRipartitori
    Implements IOpzioni

    ''' <summary>
    ''' Reports unsaved changes when either grid has its modification flag set, so an edit to a
    ''' single schedule row counts even if no name changed.
    ''' </summary>
    Public ReadOnly Property MODATT As Boolean Implements IOpzioni.MODATT
        Get
            If CTabella5.MODATT Or CTabella4.MODATT Then
                Return True
            End If
            Return False
        End Get
    End Property
    ''' <summary>
    ''' Stays True until CaricaRipartitori finishes a load without error, so a failed load is
    ''' retried on the next call.
    ''' </summary>
    Public PrimoCaricamento As Boolean = True

    ''' <summary>
    ''' Row of CTabella4 whose schedule is currently shown in CTabella5. It is Nothing until a row
    ''' gets focus, and it is reset when that row is deleted.
    ''' </summary>
    Private RigaRipartitoreAttuale As DataRow = Nothing

    Public Sub New()

        ' Chiamata richiesta dalla finestra di progettazione.
        InitializeComponent()

        ' Aggiungere le eventuali istruzioni di inizializzazione dopo la chiamata a InitializeComponent().
        CTabella4.VisualizzaBottoniSettaggi = False
        CTabella5.VisualizzaBottoniSettaggi = False
        ' Column moving, resizing, filtering and sorting are locked on both grids. Row order in
        ' CTabella5 becomes the order of the JSON array.
        CTabella4.VistaGriglia.OptionsCustomization.AllowColumnMoving = False
        CTabella4.VistaGriglia.OptionsCustomization.AllowColumnResizing = False
        CTabella4.VistaGriglia.OptionsCustomization.AllowFilter = False
        CTabella4.VistaGriglia.OptionsCustomization.AllowSort = False

        CTabella5.VistaGriglia.OptionsCustomization.AllowColumnMoving = False
        CTabella5.VistaGriglia.OptionsCustomization.AllowColumnResizing = False
        CTabella5.VistaGriglia.OptionsCustomization.AllowFilter = False
        CTabella5.VistaGriglia.OptionsCustomization.AllowSort = False

        Me.BackColor = NT.ColoreSfondo

        TableLayoutPanel2.BackColor = NT.ColoreSfondo

        CTabella4.Sfondo = NT.ColoreSfondo
        CTabella5.Sfondo = NT.ColoreSfondo

    End Sub
    ''' <summary>
    ''' Validates every non-deleted allocator before touching the database. An empty name fails with
    ''' E327 and a repeated name fails with E328; in both cases nothing is written.
    ''' </summary>
    Public Function Salva(ByRef errore As CPocketSell.CErrore) As Boolean Implements IOpzioni.Salva
        'Controlla se i nomi dei ripartitori son ok o duplicati
        CTabella4.VistaGriglia.CloseEditor()
        CTabella4.VistaGriglia.PostEditor()

        Dim tb As DataTable = CTabella4.Griglia.DataSource
        For Each d As DataRow In tb.Rows
            If d.RowState = DataRowState.Deleted Then
                Continue For
            End If
            If d!allocatorname = "" Then
                errore.CodiceErrore = "E327"
                errore.MessaggioErrore = NT.TR("NOALLOSAMENAME")
                Return False
            End If
            ' Each row is compared with every other live row. For example, names A, B, A fail with
            ' E328 when the first A meets the third.
            For Each d2 As DataRow In tb.Rows
                If d2.RowState = DataRowState.Deleted Then
                    Continue For
                End If
                ' Equals is reference equality on DataRow, so this only skips comparing a row with
                ' itself.
                If d.Equals(d2) = False AndAlso d!allocatorname = d2!allocatorname Then
                    errore.CodiceErrore = "E328"
                    errore.MessaggioErrore = NT.TR("NO2ALLOSAMENAME")
                    Return False
                End If
            Next
        Next
        errore.Reset()

        Try
            ' Flushes pending CTabella5 edits into the focused allocator's JSON. Without this,
            ' schedule changes made since the last focus change would not be saved.
            RecuperaValoriRipartitoreAttuale()
            CTabella4.VistaGriglia.CloseEditor()
            CTabella4.VistaGriglia.PostEditor()

            ' Each row of the table is handed to SalvaDatiRiga; the first one that returns False
            ' stops the save and returns False.
            For Each riga As DataRow In CTabella4.TabellaDati.Rows
                If MMain.DB.SalvaDatiRiga("so_allocators", riga, NT.Sistema, errore, Nothing, False) = False Then
                    Return False
                End If
            Next

            For Each riga As DataRow In CTabella4.RigheEliminate
                ' Only rows in RigheEliminate whose state is not Deleted get an explicit DELETE by
                ' gguid, with single quotes doubled inside the literal.
                If riga.RowState <> DataRowState.Deleted Then
                    If NT.Sistema.EseguiSQL("DELETE FROM so_allocators WHERE gguid='" & Replace(Convert.ToString(riga("gguid")), "'", "''") & "'", errore, "275", False) = False Then
                        Return False
                    End If

                    If (NT.Sistema.Cloud) Then
                        'SE SIAMO IN CLOUD VUOL DIRE CHE IL BACKOFFICE STA MODIFICANDO
                        If MMain.DB.AggiungiACleanBOX(NT.Sistema, "so_allocators", riga("gguid"), errore) = False Then
                            Return False
                        End If
                    End If

                End If
            Next

            ' Flags and the deleted list are cleared only after every write succeeded. After an
            ' earlier failure they stay set, so a retry repeats the same work.
            CTabella4.MODATT = False
            CTabella5.MODATT = False
            CTabella4.RigheEliminate.Clear()
        Catch ex As Exception
            errore.CodiceErrore = "E207"
            errore.MessaggioErrore = ex.Message
            Return False
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Serializes the live CTabella5 rows into the current allocator's allocatorvalue. For example,
    ''' rows (30,50,0) and (60,50,1) become [{"G":30,"P":50,"F":0},{"G":60,"P":50,"F":1}].
    ''' </summary>
    Private Sub RecuperaValoriRipartitoreAttuale()
        If IsNothing(RigaRipartitoreAttuale) = False Then
            ' A deleted or detached row must not be written to, so the reference is dropped and
            ' nothing is serialized.
            If RigaRipartitoreAttuale.RowState = DataRowState.Deleted Or RigaRipartitoreAttuale.RowState = DataRowState.Detached Then
                RigaRipartitoreAttuale = Nothing
                Exit Sub
            End If
            Dim Valori As New List(Of Object)

            CTabella5.VistaGriglia.CloseEditor()
            CTabella5.VistaGriglia.PostEditor()

            Dim dt As DataTable = CTabella5.Griglia.DataSource

            For Each r As DataRow In dt.Rows
                If r.RowState <> DataRowState.Deleted Then
                    Dim nR As New Dictionary(Of String, Object)
                    nR.Add("G", r!giorni)
                    nR.Add("P", r!percentuale)
                    nR.Add("F", r!finemese)
                    Valori.Add(nR)
                End If
            Next

            Dim valoriJson As String = JsonConvert.SerializeObject(Valori)
            ' The column is rewritten and NN set only when the JSON text actually differs, so
            ' merely visiting a row leaves it unmarked.
            If RigaRipartitoreAttuale.Item("allocatorvalue") <> valoriJson Then
                RigaRipartitoreAttuale.Item("allocatorvalue") = valoriJson

                RigaRipartitoreAttuale!NN = True
            End If

        End If
    End Sub

    ''' <summary>
    ''' Runs when focus moves in CTabella4. It first saves the old row's schedule, then rebuilds
    ''' CTabella5 from the new row's JSON.
    ''' </summary>
    Private Sub CTabella4_CambioFocusRiga(Sender As CTabella, Riga As DataRow) Handles CTabella4.CambioFocusRiga
        If IsNothing(Riga) = False Then
            ' This must run before RigaRipartitoreAttuale is reassigned below. Otherwise the
            ' grid's contents would be written into the newly focused row, or the old row's edits
            ' would be lost.
            RecuperaValoriRipartitoreAttuale()

            Dim dtTMP As New DataTable

            ' A fresh table with three Int32 columns replaces the previous detail table on every
            ' focus change.
            Dim col As New DataColumn
            col.ColumnName = "giorni"
            col.DataType = Type.GetType("System.Int32")
            dtTMP.Columns.Add(col)
            col = New DataColumn
            col.ColumnName = "percentuale"
            col.DataType = Type.GetType("System.Int32")
            dtTMP.Columns.Add(col)
            col = New DataColumn
            col.ColumnName = "finemese"
            col.DataType = Type.GetType("System.Int32")
            dtTMP.Columns.Add(col)

            MMain.DB.CreaColonneBase(dtTMP)

            ' Json.NET turns each array element into a JObject because the element type is Object.
            ' A JSON value of null yields Nothing, which the next check skips, leaving the grid
            ' empty.
            Dim ValoriAttuali As List(Of Object) = JsonConvert.DeserializeObject(Of List(Of Object))(Riga.Item("allocatorvalue"))

            If IsNothing(ValoriAttuali) = False Then
                ' ind numbers the rows from 1 in the order they appear in the JSON array.
                Dim i = 1
                For Each voce As JObject In ValoriAttuali

                    Dim R As DataRow = dtTMP.NewRow()
                    R!giorni = voce("G").ToObject(Of Int32)
                    R!percentuale = voce("P").ToObject(Of Int32)
                    R!finemese = voce("F").ToObject(Of Int32)
                    R!ind = i
                    R!NN = False
                    R!CC = 0
                    i += 1
                    dtTMP.Rows.Add(R)

                Next
            End If


            CTabella5.TabellaDati = dtTMP
            ' Assigned only after CTabella5 holds the new table, so the next serialization pairs
            ' the right grid contents with the right row.
            RigaRipartitoreAttuale = Riga
        End If
    End Sub

    Public Function CaricaRipartitori(ByRef errore As CPocketSell.CErrore) As Boolean
        ' Loads only once per instance once a load succeeds. Later calls return True without
        ' reloading data from the database.
        If Not PrimoCaricamento Then
            Return True
        End If

        Try
            ' Columns are cleared first, so the Count = 0 checks below hold and both grids get
            ' their columns built here.
            CTabella4.VistaGriglia.Columns.Clear()
            CTabella5.VistaGriglia.Columns.Clear()
            ' Adds the button whose verb ESPORTA is handled in CTabella5_EventoBottonePremuto.
            CTabella5.AggiungiBottone(NT.TR("EXPORT"), "ESPORTA", My.Resources.Resources.esporta16)

            If CTabella4.VistaGriglia.Columns.Count = 0 Then
                CTabella4.VisualizzaBottone(CTabella.TipoBottone.Giu) = False
                CTabella4.VisualizzaBottone(CTabella.TipoBottone.Su) = False
                CTabella4.SelezioneMultipla = False
                Dim gcNome = MMain.DB.AggiungiColonnaGriglia(NT.Sistema, CTabella4.VistaGriglia, CTabella4, New CDati.CCampo(CDati.TipoCampo.Testo, "allocatorname", NT.TR("ALLOCNAME"), 50, NT.ColoreTestoColonna, NT.ColoreSfondoColonna), True, errore, False)
                ' AggiungiColonnaGriglia returning Nothing aborts the load with False, and
                ' PrimoCaricamento stays True.
                If IsNothing(gcNome) Then
                    Return False
                End If
                gcNome.OptionsColumn.FixedWidth = True
                gcNome.ToolTip = ""
            End If

            If CTabella5.VistaGriglia.Columns.Count = 0 Then
                CTabella5.SelezioneMultipla = False
                CTabella5.VisualizzaBottoniSettaggi = True
                CTabella5.VisualizzaBottoneTabella = False
                CTabella5.VisualizzaBottoneGuida = True

                Dim gcGiorni = MMain.DB.AggiungiColonnaGriglia(NT.Sistema, CTabella5.VistaGriglia, CTabella5, New CDati.CCampo(CDati.TipoCampo.NumeroIntero, "giorni", NT.TR("DAYTOCOUNT"), 50, NT.ColoreTestoColonna, NT.ColoreSfondoColonna), True, errore, False)
                If IsNothing(gcGiorni) Then
                    Return False
                End If
                gcGiorni.ToolTip = ""

                Dim gcPercentuale = MMain.DB.AggiungiColonnaGriglia(NT.Sistema, CTabella5.VistaGriglia, CTabella5, New CDati.CCampo(CDati.TipoCampo.Percentuale, "percentuale", NT.TR("PERTOALLOC"), 150, NT.ColoreTestoColonna, NT.ColoreSfondoColonna), True, errore, False)
                If IsNothing(gcPercentuale) Then
                    Return False
                End If
                gcPercentuale.ToolTip = ""

                Dim gcFinemese = MMain.DB.AggiungiColonnaGriglia(NT.Sistema, CTabella5.VistaGriglia, CTabella5, New CDati.CCampo(CDati.TipoCampo.Check, "finemese", NT.TR("GOTOENDMONTH"), 50, NT.ColoreTestoColonna, NT.ColoreSfondoColonna), True, errore, False)
                If IsNothing(gcFinemese) Then
                    Return False
                End If
                gcFinemese.ToolTip = ""
            End If

            ' Rows arrive sorted by name, and this table becomes the source that Salva later
            ' iterates.
            Dim dt As DataTable = NT.Sistema.Tabella("SELECT * FROM so_allocators ORDER BY allocatorname")

            CTabella4.TabellaDati = dt
            PrimoCaricamento = False
        Catch ex As Exception
            errore.CodiceErrore = "E208"
            errore.MessaggioErrore = ex.Message
            Return False
        End Try

        Return True
    End Function


    Private Sub CTabella4_ValoriCambiati(Tabella As CTabella, Campo As CDati.CCampoControllo, Riga As DataRow, CalcolaEspressioni As Boolean) Handles CTabella4.CambioValoriTabella

    End Sub

    ''' <summary>
    ''' Drops the current row so that the next focus change does not serialize into the deleted
    ''' allocator, and empties the schedule grid.
    ''' </summary>
    Private Sub CTabella4_RigaEliminata(Tabella As CTabella, Riga As DataRow) Handles CTabella4.RigaEliminata
        RigaRipartitoreAttuale = Nothing
        CTabella5.TabellaDati.Clear()
    End Sub
    Private Sub CTabella5_PremutoGuida(sender As Object) Handles CTabella5.PremutoGuida
        ' Opens the guide for the allocator topic and shows the error message only when the
        ' redirect fails.
        If NT.LinkRedirect("allocator", Errore) Then
        Else
            FM.VisualizzaErrore(Errore.MessaggioErrore)
        End If
    End Sub
    Private Sub CTabella5_EventoBottonePremuto(sender As Object, e As DevExpress.XtraBars.Docking2010.ButtonEventArgs, Verbo As String) Handles CTabella5.EventoBottonePremuto
        Errore.Reset()
        Try
            Select Case Verbo

                Case "ESPORTA"
                    ' Export needs a live current row. If there is none, or it is deleted or
                    ' detached, the Exit Sub below is reached and nothing happens.
                    If IsNothing(RigaRipartitoreAttuale) = False Then
                        If RigaRipartitoreAttuale.RowState = DataRowState.Deleted Or RigaRipartitoreAttuale.RowState = DataRowState.Detached Then
                            RigaRipartitoreAttuale = Nothing
                        Else
                            GoTo E

                        End If

                    End If


                    Exit Sub
E:
                    ' Repeats the serialization done by RecuperaValoriRipartitoreAttuale, so
                    ' exporting also stores grid edits in the row and may set NN.
                    Dim Valori As New List(Of Object)

                    CTabella5.VistaGriglia.CloseEditor()
                    CTabella5.VistaGriglia.PostEditor()

                    Dim dt As DataTable = CTabella5.Griglia.DataSource

                    For Each r As DataRow In dt.Rows
                        If r.RowState <> DataRowState.Deleted Then
                            Dim nR As New Dictionary(Of String, Object)
                            nR.Add("G", r!giorni)
                            nR.Add("P", r!percentuale)
                            nR.Add("F", r!finemese)
                            Valori.Add(nR)
                        End If
                    Next

                    Dim valoriJson As String = JsonConvert.SerializeObject(Valori)
                    If RigaRipartitoreAttuale.Item("allocatorvalue") <> valoriJson Then
                        RigaRipartitoreAttuale.Item("allocatorvalue") = valoriJson

                        RigaRipartitoreAttuale!NN = True
                    End If

                    Dim gg As String = RigaRipartitoreAttuale!gguid
                    ' An empty or six-character gguid is swapped for a new GUID only while the
                    ' sync row is extracted. The Finally block puts the original value back, even
                    ' if extraction throws.
                    If RigaRipartitoreAttuale!gguid = "" Or Len(RigaRipartitoreAttuale!gguid) = 6 Then
                        RigaRipartitoreAttuale!gguid = Guid.NewGuid.ToString()
                    End If

                    Dim SY As New CSincro
                    Dim NuovaRigaSQLSYNCR As Dictionary(Of String, Object) = Nothing
                    Try
                        NuovaRigaSQLSYNCR = SY.Estrai_RigaXSynBOX(NT.Sistema, RigaRipartitoreAttuale, "so_allocators", CTabella4.TabellaDati, NT.Sistema.ElencoTipoCampi("so_allocators"), 0, Errore)
                    Finally
                        RigaRipartitoreAttuale!gguid = gg
                    End Try

                    ' The package has empty tables and fields lists and a single sync_box entry
                    ' for this allocator, plus a data block added after the file name is chosen.
                    Dim sinc As New Dictionary(Of String, Object)
                    sinc.Add("tables", New List(Of Object))
                    sinc.Add("fields", New List(Of Object))
                    sinc.Add("sync_box", New List(Of Object))
                    sinc("sync_box").add(NuovaRigaSQLSYNCR)


                    Dim sav As New SaveFileDialog
                    ' The translated filter text has its *n* placeholder replaced by the package
                    ' extension. The suggested name is "divider_" plus the allocator name, with
                    ' forbidden characters replaced.
                    sav.Filter = Replace(NT.TR("FILETYPE2"), "*n*", EstensionePacchetto)
                    sav.Title = NT.TR("NAMEFILEEXPORT")
                    sav.CheckPathExists = True
                    sav.FileName = NT.RimpiazzaCaratteriVietati("divider_" & RigaRipartitoreAttuale("allocatorname"))

                    Dim Res = sav.ShowDialog

                    ' Cancelling the dialog or returning an empty name ends the export without
                    ' writing anything.
                    If sav.FileName = "" Or Not Res = DialogResult.OK Then
                        sav.Dispose()
                        Exit Sub
                    End If

                    Dim Nome As String = sav.FileName
                    sav.Dispose()


                    Dim principale As New Dictionary(Of String, Object)
                    principale.Add("SSEED", SuperSEME)
                    principale.Add("TEMPLATE", 0)

                    principale.Add("SEED", NT.Sistema.Seme)
                    sinc.Add("data", principale)

                    ' On a write failure, the message from SalvaPacchetto is shown and no
                    ' confirmation appears.
                    If Not NT.SalvaPacchetto(Nome, sinc, Errore, Nothing) Then
                        FM.VisualizzaErrore(Errore.MessaggioErrore)
                        Exit Sub
                    End If

                    FM.VisualizzaConferma(NT.TR("EXPORTSUCCESS"))


            End Select

        Catch ex As Exception
            ' Any exception in the export, including from extraction or the file dialog, is shown
            ' to the user with code E900A instead of propagating.
            Errore.CodiceErrore = "E900A"
            Errore.MessaggioErrore = ex.Message
            FM.VisualizzaErrore(ex.Message)
        End Try
    End Sub
End Class
