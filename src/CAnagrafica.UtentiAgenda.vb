Imports Newtonsoft.Json.Linq
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraScheduler
Imports DevExpress.XtraGrid.Views.Layout
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.Utils
Imports DevExpress.XtraVerticalGrid

Partial Friend Class CAnagrafica
    Inherits System.Windows.Forms.UserControl
    Implements IPagina

    Public Delegate Sub CallBackCaricaDati(StringaSQL As String, ByRef errore As CPocketSell.CErrore)
    Public Delegate Sub CallBackInizializza()

    Enum TipoAgenda
        Giorno = 1
        Giorni5 = 1
        Giorni7 = 2
        Giorni30 = 3
        TimeLine = 4
    End Enum

    Private Sub mapControl1_DrawMapItem(sender As Object, e As DevExpress.XtraMap.DrawMapItemEventArgs)

        Try
            Dim RG As String = CType(e.Item.Attributes.Item("gguid").Value, String)
            If Not IsNothing(e.Item.Attributes.Item("colore")) Then
                Dim CC As String = CType(e.Item.Attributes.Item("colore").Value, String)
                For Each CV As Dictionary(Of String, Object) In ColoriMappa
                    ' The first matching entry wins and the handler exits, so later entries with
                    ' the same "v" are never used.
                    If CV("v") = CC Then
                        e.Item.Fill = NT.COLORE(CV("c"))
                        Exit Sub
                    End If
                Next
            End If
            ' Reached when the item has no "colore" attribute or no entry matches, so unmatched
            ' items are white; any exception is swallowed and leaves the fill as it was.
            e.Item.Fill = Color.White
        Catch ex As Exception

        End Try
    End Sub

    Private Sub HyperlinkLabelControl1_Click(sender As Object, e As EventArgs)
        ' Passes an empty gguid with SimpleButton2 as the source control; any error code other
        ' than "E000" is shown to the user.
        FM.AggiungiDettaglio(SimpleButton2, "", _VoceMenu.Modulo, _PaginaTAB, Nothing, Errore)
        If Errore.CodiceErrore <> "E000" Then
            FM.VisualizzaErrore(Errore.MessaggioErrore)
        End If

    End Sub


    Private Sub schedulerControl1_DoubleClick(sender As Object, e As EventArgs)

        ' Details open on double click only when appointment editing is disabled in the scheduler.
        If schedulerControl1.OptionsCustomization.AllowAppointmentEdit = UsedAppointmentType.None Then
            ' The plain EventArgs is cast to MouseEventArgs to get the click position for the hit
            ' test.
            Dim mouse_e As MouseEventArgs = e
            Dim pt As New Point(mouse_e.X, mouse_e.Y)
            Dim hit As DevExpress.XtraScheduler.Drawing.SchedulerHitInfo = Me.schedulerControl1.ActiveView.ViewInfo.CalcHitInfo(pt, False)
            If hit.HitTest = DevExpress.XtraScheduler.Drawing.SchedulerHitTest.AppointmentContent Then
                Dim AV As DevExpress.XtraScheduler.Drawing.AppointmentViewInfo = hit.ViewInfo
                ' The appointment is mapped back to its source DataRowView in SchedulerStorage1,
                ' whose "gguid" column identifies the record.
                Dim FR As DataRowView = AV.Appointment.GetRow(Me.SchedulerStorage1)
                FM.AggiungiDettaglio(schedulerControl1, FR.Row.Item("gguid"), Me._VoceMenu.Modulo, _PaginaTAB, Nothing, Errore)
            End If
        End If

    End Sub

    Private Sub mapControl1_MouseMove(sender As Object, e As MouseEventArgs)
        Dim hitInfo As DevExpress.XtraMap.MapHitInfo = mapControl1.CalcHitInfo(e.Location)
        ' Only a hit on a callout shows a hint, using the item's "indirizzo" attribute at the
        ' screen mouse position; anywhere else hides it.
        If hitInfo.InMapCallout Then
            ' Determine whether the mouse hits a shape callout, and get the appropriate data to display in the callout.
            Dim mc As String = CType(CType(hitInfo.MapCallout, DevExpress.XtraMap.MapItem).Attributes.Item("indirizzo").Value, String)

            FM.ToolTipController1.ShowHint(mc, MousePosition)
        Else
            FM.ToolTipController1.HideHint()
        End If

    End Sub

    Private Sub CTabella1_EventoBottonePremuto(sender As Object, e As DevExpress.XtraBars.Docking2010.ButtonEventArgs, Verbo As String) Handles CTabella1.EventoBottonePremuto
        ' Only the "AGGIUNGI" verb is handled, and only while a data table is bound.
        Select Case Verbo
            Case "AGGIUNGI"
                If Not IsNothing(CTabella1.TabellaDati) Then
                    ' Limits are checked only when the system is neither PRO nor Standard; in
                    ' those editions the row is added directly.
                    If Not NT.Sistema.VersionePRO And Not NT.Sistema.VersioneStandard Then
                        Dim X As CDati.DatLimite = DB.ControllaLimiti(NT.Sistema, CTabella1.TabellaDB)
                        ' An invalid result stops the add: Errore gets "E999" and the ENDLIMITFREE
                        ' text, and FSpaziofinito opens in Gratis mode.
                        If Not X.Valido Then
                            Errore.CodiceErrore = "E999"
                            Errore.MessaggioErrore = NT.TR("ENDLIMITFREE")
                            Dim F As New FSpaziofinito
                            F.Tipo = FSpaziofinito.TipoFinito.Gratis
                            F.ShowDialog()
                            Exit Sub
                        Else
                            ' With 5 or fewer left, for example Limite 3, a QuasiGratis notice is
                            ' shown but the row is still added after it closes.
                            If X.Limite <= 5 Then
                                Dim F As New FSpaziofinito
                                F.Tipo = FSpaziofinito.TipoFinito.QuasiGratis
                                F.ShowDialog()
                            End If
                        End If
                    End If
                    CTabella1.AggiungiRiga(True)
                End If
        End Select
    End Sub


    Private Sub CTabella1_CambioFocusRiga(Tabella As CTabella, Riga As DataRow) Handles CTabella1.CambioFocusRiga
        Try
            ' Only map modules react, and a Nothing row leaves the map unchanged.
            If Me.TipoModulo = CDati.TipoModulo.Mappa Then
                If IsNothing(Riga) Then
                    Exit Sub
                End If
                ' The coordinate column names come from the mappings of the "punti" layer's data
                ' adapter, so the grid row is read through the same columns the map plots.
                Dim DS As DevExpress.XtraMap.ListSourceDataAdapter = CType(Me.mapControl1.Layers("punti"), DevExpress.XtraMap.VectorItemsLayer).Data
                ' A row with latitude or longitude 0 does not move the map; errors here are shown
                ' through FM.VisualizzaErrore.
                If Riga(DS.Mappings.Latitude) <> 0 And Riga(DS.Mappings.Longitude) <> 0 Then
                    mapControl1.CenterPoint = CType(New DevExpress.XtraMap.GeoPoint(Riga(DS.Mappings.Latitude), Riga(DS.Mappings.Longitude)), DevExpress.Map.CoordPoint)
                End If

            End If
        Catch ex As Exception
            FM.VisualizzaErrore(ex.Message)
        End Try

    End Sub


    Private Sub SimpleButton5_Click(sender As Object, e As EventArgs)
        ' The popup is rebuilt from scratch on every click, starting from FM.ResettaPopMenu.
        FM.ResettaPopMenu()

        Dim VM As FMain.CVoceMenu = Nothing
        ' When this page shows an archive, its parent entry is used, so the menu always lists the
        ' archives of the main entry.
        If Not IsNothing(Me._VoceMenu.Padre) Then
            VM = Me._VoceMenu.Padre
        Else
            VM = Me._VoceMenu
        End If

        Dim ListaBottoni As New List(Of DevExpress.XtraBars.BarItem)

        ' Each item carries an array of a verb and the target menu entry, which PremoBottonePOP
        ' receives on click.
        With FM.AggiungiVocePopMenu(NT.TR("COMPLETELIST"), New Object() {"ELENCOCOMPLETO", VM}, My.Resources.Resources.folder_y32, True)
            AddHandler .ItemClick, AddressOf PremoBottonePOP
        End With

        ' The new-archive item appears only when NT.NPER accepts the table's Editabile value.
        If NT.NPER(Me._VoceMenu.Modulo.TabellaDB.Editabile) Then
            With FM.AggiungiVocePopMenu(NT.TR("NEWARC"), New Object() {"NUOVOARCHIVIOV", VM}, My.Resources.Resources.folder2_add32, True)
                AddHandler .ItemClick, AddressOf PremoBottonePOP
            End With
        End If


        ' Keys are copied into a list and walked twice, so all entries with Cestino 0 come first
        ' and those with Cestino 1 follow with the trash icon; setting Padre lets a page opened on
        ' an archive resolve back to VM at the check above.
        Dim LA As New List(Of String)(VM.Archivi.Keys)
        For Each A In LA
            If VM.Archivi(A).Cestino = 0 Then
                VM.Archivi(A).Padre = VM
                With FM.AggiungiVocePopMenu(VM.Archivi(A).Etichetta, New Object() {"ELENCOCOMPLETO", VM.Archivi(A)}, My.Resources.Resources.folder232, True)
                    AddHandler .ItemClick, AddressOf PremoBottonePOP
                End With

            End If

        Next

        For Each A In LA
            If VM.Archivi(A).Cestino = 1 Then
                VM.Archivi(A).Padre = VM
                With FM.AggiungiVocePopMenu(VM.Archivi(A).Etichetta, New Object() {"ELENCOCOMPLETO", VM.Archivi(A)}, My.Resources.Resources.trash_can32, True)
                    AddHandler .ItemClick, AddressOf PremoBottonePOP
                End With
            End If
        Next

        ' The popup opens only when it has items, placed 5 pixels below the button's bottom-left
        ' corner.
        If FM.BottoniMenuPop.Count > 0 Then
            FM.PM.AddItems(FM.BottoniMenuPop.ToArray)

            Dim P As Point = SimpleButton5.PointToScreen(New Point(0, SimpleButton5.Height + 5))
            FM.PM.ShowPopup(P)

        End If


    End Sub

    Private Sub TextEdit1_EditValueChanged(sender As Object, e As EventArgs)
        If Not Me.BloccaUtentiAgenda Then
            If (Me.StringaUtenti <> Me.TextEdit1.EditValue) Then
                Me.SalvaUtentiAgenda()
                ImpostaAgenda()
            End If
        End If
    End Sub

    Private Sub SalvaUtentiAgenda()
        ' Any existing "USERS" entry is removed first so Add does not meet an existing key.
        If Me._VoceMenu.Modulo.Parametri.ContainsKey("USERS") Then
            Me._VoceMenu.Modulo.Parametri.Remove("USERS")
        End If
        ' Stores the editor's display text, not its EditValue.
        Me._VoceMenu.Modulo.Parametri.Add("USERS", Me.TextEdit1.Text)
        ' The whole Parametri collection is serialised to JSON, passed through NT.CONVAP and
        ' written to this module's so_forms row with tid set to NT.NTID.
        If Not NT.Sistema.EseguiSQL("UPDATE so_forms SET tid=" & NT.NTID.ToString & ",param='" & NT.CONVAP(Newtonsoft.Json.JsonConvert.SerializeObject(Me._VoceMenu.Modulo.Parametri)) & "' WHERE gguid='" & Me._VoceMenu.Modulo.GGUIDModulo & "'", Errore, "7", False) Then
            FM.VisualizzaErrore(Errore.MessaggioErrore)
        End If


    End Sub
    Private Sub TextEdit1_ButtonPressed(sender As Object, e As ButtonPressedEventArgs)
        ' Opens only for the editor's second button (index 1) and when the list does not hold
        ' exactly one item.
        If e.Button.Index = 1 AndAlso Me.TextEdit1.Properties.Items.Count <> 1 Then
            Dim F As New FSceltaSuTabella
            F.CTabella1.VisualizzaBottoni = True
            F.CTabella1.VisualizzaBottoniSettaggi = False
            F.CTabella1.VisualizzaBottone(CTabella.TipoBottone.Aggiungi) = False
            F.CTabella1.VisualizzaBottone(CTabella.TipoBottone.Elimina) = False
            F.CTabella1.VistaGriglia.OptionsView.ShowAutoFilterRow = False

            F.Text = NT.TR("LISTUSER")
            Dim TAG As New DataTable
            Dim TRR As DataColumn = New DataColumn
            TRR.ColumnName = "utenti"
            TRR.DataType = System.Type.GetType("System.String")
            TAG.Columns.Add(TRR)
            TRR = New DataColumn
            TRR.ColumnName = "oggetto"
            TRR.DataType = System.Type.GetType("System.Object")
            TAG.Columns.Add(TRR)

            If IsNothing(DB.AggiungiColonnaGriglia(NT.Sistema, F.CTabella1.VistaGriglia, F.CTabella1, New CDati.CCampo("utenti", NT.TR("USERS"), CDati.TipoCampo.Testo), False, Errore, False)) Then
                FM.VisualizzaErrore(Errore.MessaggioErrore)
                F.Dispose()
                Exit Sub
            End If
            F.CTabella1.TabellaDati = TAG
            F.CTabella1.VistaGriglia.BeginDataUpdate()
            Dim U As String = ""
            ' Only rows with eli 0 are listed, in their current IND order, which the dialog then
            ' lets the user change.
            For Each dr As DataRow In NT.Sistema.Tabella("SELECT * FROM so_localusers WHERE eli=0 ORDER BY IND").Rows
                U = ""
                Dim JT As JObject = Nothing
                ' A param that is not valid JSON leaves JT as Nothing, so the label falls back to
                ' username.
                Try
                    JT = Newtonsoft.Json.JsonConvert.DeserializeObject(Of JObject)(dr("param"))
                Catch ex As Exception
                End Try
                ' Label priority is display_name, then initials, then username; an empty
                ' display_name with initials "AB" gives "AB".
                If Not IsNothing(JT) Then
                    Dim AG As JToken = Nothing
                    If JT.TryGetValue("display_name", AG) Then
                        U = JT("display_name")
                    End If
                    If U = "" Then
                        AG = Nothing
                        If JT.TryGetValue("initials", AG) Then
                            U = JT("initials")
                        End If

                    End If
                End If
                If U = "" Then
                    U = dr("username")
                End If
                Dim rr As DataRow = TAG.NewRow
                ' The gguid is new for each dialog row and is not written back.
                rr("gguid") = System.Guid.NewGuid.ToString
                rr("ind") = dr("ind")
                rr("utenti") = U
                rr("oggetto") = dr("username").ToString
                rr("CC") = 0
                TAG.Rows.Add(rr)
            Next
            F.CTabella1.VistaGriglia.EndDataUpdate()
            F.ShowDialog()
            ' Closing with X discards the dialog's changes; otherwise each row that is not deleted
            ' has ind and tid written back, matched by the username kept in "oggetto" with quotes doubled, and is passed
            ' to DB.SalvaMultiInSyncBox.
            If Not F.ChiusoConX Then
                For Each riga As DataRow In TAG.Rows
                    If riga.RowState <> DataRowState.Deleted Then
                        NT.Sistema.EseguiSQL("UPDATE so_localusers set ind=" & riga.Item("ind") & ",tid=" & NT.NTID & " WHERE username='" & Replace(riga.Item("oggetto").ToString, "'", "''") & "'", Errore, "U1", False)
                        DB.SalvaMultiInSyncBox(NT.Sistema, "so_localusers", "SELECT gguid FROM  so_localusers WHERE username='" & Replace(riga.Item("oggetto").ToString, "'", "''") & "'", 0)
                    End If
                Next
                ' After saving, the scheduler is rebuilt and the options page reloads its users if
                ' that page exists.
                ImpostaAgenda()
                If Not IsNothing(FM.PaginaOpzioni) Then
                    FM.PaginaOpzioni.CEditorUtenti1.CaricaUtenti(Errore)
                End If

            End If
            F.Dispose()
        End If


    End Sub

    Private Sub VistaGalleria_CustomFieldValueStyle(sender As Object, e As DevExpress.XtraGrid.Views.Layout.Events.LayoutViewFieldValueStyleEventArgs)

    End Sub

    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        Try
            ' Binding waits until the scheduler allows a data refresh; until then the timer keeps
            ' ticking, and exceptions are swallowed so the next tick retries.
            If schedulerControl1.Services.SchedulerState.IsDataRefreshAllowed Then
                SchedulerStorage1.Appointments.DataSource = CTabella1.TabellaDati

                SchedulerStorage1.RefreshData()
                Timer1.Enabled = False
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub schedulerControl1_AppointmentViewInfoCustomizing(sender As Object, e As DevExpress.XtraScheduler.AppointmentViewInfoCustomizingEventArgs)
        Try
            Dim vi As DevExpress.XtraScheduler.Drawing.AppointmentViewInfo = e.ViewInfo
            ' The text colour follows islight of the appointment's background colour: black when
            ' it returns True, white otherwise.
            If islight(vi.Appearance.BackColor) Then
                vi.Appearance.ForeColor = Color.Black
            Else
                vi.Appearance.ForeColor = Color.White
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>True se il colore è chiaro (luminanza percepita), per scegliere il testo nero</summary>
    Private Function islight(Colore As Color) As Boolean
        Return Colore.R * 299 + Colore.G * 587 + Colore.B * 114 > 128000
    End Function

    Private Sub HyperlinkLabelControl2_Click(sender As Object, e As EventArgs) Handles HyperlinkLabelControl2.Click
        FM.ApriOpzioni()
        ' Opens the options page on XtraTabPage21 and starts the import for this module's table,
        ' with the IMPORT text followed by the table name in brackets as the title.
        FM.PaginaOpzioni.ContenitoreTAB.SelectedTabPage = FM.PaginaOpzioni.XtraTabPage21
        FM.PaginaOpzioni.Refresh()
        FM.PaginaOpzioni.CImportatoreDati1.LanciaImportaTabella(Me.VoceMenu.Modulo.NomeTabella, String.Concat(NT.TR("IMPORT"), " [", Me.VoceMenu.Modulo.NomeTabella, "]"))
    End Sub

End Class
