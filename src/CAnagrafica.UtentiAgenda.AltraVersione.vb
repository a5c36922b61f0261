' Event handlers and helpers for a record module that can be shown as a grid, a map or a
' scheduler, all driven from the rows in CTabella1.TabellaDati. Map items are coloured from the
' ColoriMappa lookup and show their address as a tooltip. Focusing a grid row recenters the map on
' that row. Double-clicking an appointment, or the link label, opens a detail page through
' FM.AggiungiDettaglio, and errors come back through the shared Errore object. The agenda user
' list is saved into the module's parameters before ImpostaAgenda rebuilds the scheduler. User
' order chosen in a dialog is written back to so_localusers.
Imports System.Data.SqlClient
Imports DevExpress.Utils.Menu
Imports DevExpress.XtraBars
Imports DevExpress.XtraBars.Docking2010
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Views.Layout.Events
Imports DevExpress.XtraLayout.Customization
Imports DevExpress.XtraMap
Imports DevExpress.XtraScheduler
Imports DevExpress.XtraScheduler.Drawing
Imports DevExpress.XtraTab
Imports DevExpress.XtraTreeList
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

Partial Class CAnagrafica
    Inherits System.Windows.Forms.UserControl
    Implements IPagina

#Region "Campi privati"

#End Region

#Region "Campi"

    ''' <summary>
    ''' Signature for a loader that receives an SQL string and reports problems through the error
    ''' object passed by reference.
    ''' </summary>
    Public Delegate Sub CallBackCaricaDati(ByVal StringaSQL As String, ByRef errore As CPocketSell.CErrore)
    Public Delegate Sub CallBackInizializza()

#End Region

#Region "Proprietà"

    Enum TipoAgenda
        Giorno = 1
        Giorni5 = 1
        Giorni7 = 2
        Giorni30 = 3
        TimeLine = 4
    End Enum

#End Region

#Region "Metodi"
    ''' <summary>
    ''' Colours each map item from its "colore" attribute. Any exception while reading attributes is
    ''' swallowed, which leaves the item's fill as it was.
    ''' </summary>
    Private Sub mapControl1_DrawMapItem(sender As Object, e As DrawMapItemEventArgs)

        Try
            Dim ggu As String = CStr(e.Item.Attributes("gguid").Value)
            If IsNothing(e.Item.Attributes("colore")) = False Then
                Dim col As String = CStr(e.Item.Attributes("colore").Value)
                ' The first ColoriMappa entry whose "v" equals the colour wins, and NT.COLORE
                ' converts its "c" value. Exit Sub skips the white fallback below, so only
                ' unmatched or uncoloured items end up white.
                For Each d As Dictionary(Of String, Object) In ColoriMappa
                    If d.Item("v") = col Then
                        e.Item.Fill = NT.COLORE(d.Item("c"))
                        Exit Sub
                    End If
                Next
            End If
            e.Item.Fill = Color.White

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Opens a detail page with an empty identifier. Any result code other than "E000" in Errore is
    ''' shown to the user.
    ''' </summary>
    Private Sub HyperlinkLabelControl1_Click(sender As Object, e As EventArgs)
        FM.AggiungiDettaglio(SimpleButton2, "", _VoceMenu.Modulo, _PaginaTAB, Nothing, Errore)
        If Errore.CodiceErrore <> "E000" Then FM.VisualizzaErrore(Errore.MessaggioErrore)
    End Sub
    ''' <summary>
    ''' This double-click handling runs only when the scheduler's own appointment editing is
    ''' switched off. In that mode the click is turned into a hit test, and the appointment's detail
    ''' page is opened instead.
    ''' </summary>
    Private Sub schedulerControl1_DoubleClick(sender As Object, e As EventArgs)
        If schedulerControl1.OptionsCustomization.AllowAppointmentEdit = UsedAppointmentType.None Then

            Dim EA As MouseEventArgs
            EA = CType(e, MouseEventArgs)
            Dim mousePosition As New Point(EA.X, EA.Y)
            Dim hitInfo As SchedulerHitInfo = schedulerControl1.ActiveView.ViewInfo.CalcHitInfo(mousePosition, False)
            If hitInfo.HitTest = SchedulerHitTest.AppointmentContent Then
                Dim dv As DataRowView
                ' Gets the data row that SchedulerStorage1 bound to the clicked appointment, so
                ' its gguid column identifies the record to open.
                dv = CType(CType(hitInfo.ViewInfo, DevExpress.XtraScheduler.Drawing.AppointmentViewInfo).Appointment.GetRow(SchedulerStorage1), DataRowView)
                FM.AggiungiDettaglio(schedulerControl1, CStr(dv.Row("gguid")), _VoceMenu.Modulo, _PaginaTAB, Nothing, Errore)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Shows the callout's "indirizzo" attribute while the pointer is over a map callout, and hides
    ''' the hint anywhere else. The hint is placed at the screen-coordinate MousePosition, not at
    ''' e.Location.
    ''' </summary>
    Private Sub mapControl1_MouseMove(sender As Object, e As MouseEventArgs)
        Dim hinfo As MapHitInfo = mapControl1.CalcHitInfo(e.Location)
        If hinfo.InMapCallout Then
            Dim indirizzo As String = CStr(CType(hinfo.MapCallout, MapItem).Attributes("indirizzo").Value)
            FM.ToolTipController1.ShowHint(indirizzo, MousePosition)
        Else
            FM.ToolTipController1.HideHint()

        End If
    End Sub
    ''' <summary>
    ''' Handles only the "AGGIUNGI" verb, and only when a data table is loaded. Other verbs are
    ''' ignored here.
    ''' </summary>
    Private Sub CTabella1_EventoBottonePremuto(sender As Object, e As DevExpress.XtraBars.Docking2010.ButtonEventArgs, Verbo As String) Handles CTabella1.EventoBottonePremuto
        Select Case Verbo
            Case "AGGIUNGI"
                If Not IsNothing(CTabella1.TabellaDati) Then
                    'Stiamo chiedendo la possibilità di aggiungere un nuovo elemento. Controlliamo i limiti
                    If NT.Sistema.VersionePRO = False And NT.Sistema.VersioneStandard = False Then
                        ' Limits apply only when the system is neither PRO nor Standard. An
                        ' invalid limit aborts the add after setting Errore to E999 and showing
                        ' the Gratis dialog.
                        Dim LimiteRiga As CDati.DatLimite
                        LimiteRiga = DB.ControllaLimiti(NT.Sistema, CTabella1.TabellaDB)
                        If LimiteRiga.Valido = False Then
                            'E' la versione gratis e abbiamo raggiunto il limite 
                            Errore.CodiceErrore = "E999"
                            Errore.MessaggioErrore = NT.TR("ENDLIMITFREE")
                            Dim f As New FSpaziofinito
                            f.Tipo = FSpaziofinito.TipoFinito.Gratis
                            f.ShowDialog()
                            Exit Sub
                        End If
                        ' Warns but still adds. For example, a returned Limite of 3 shows the
                        ' QuasiGratis dialog and then falls through to AggiungiRiga, while a
                        ' Limite of 6 adds with no dialog.
                        If LimiteRiga.Limite <= 5 Then
                            'Visualizziamo un messaggio che gli ricordi che gli rimangono ancora 5 elementi ancora disponibili perchè sta finendo lo spazio
                            Dim f As New FSpaziofinito
                            f.Tipo = FSpaziofinito.TipoFinito.QuasiGratis
                            f.ShowDialog()
                        End If
                    End If

                    CTabella1.AggiungiRiga(True)
                End If
        End Select
    End Sub
    Private Sub CTabella1_CambioFocusRiga(ByVal Tabella As CTabella, ByVal Riga As DataRow) Handles CTabella1.CambioFocusRiga
        'Questo evento viene lanciato quando il focus della griglia del modulo cambia. Lo utilizziamo per centrare il punto associato al focus
        'corrente all'interno della mappa
        If TipoModulo = CDati.TipoModulo.Mappa Then
            ' The latitude and longitude column names come from the "punti" layer's adapter
            ' mappings, so the grid row and the map points use the same fields. A zero in either
            ' coordinate leaves the map where it is. For example, 45.4 and 9.1 recenter the map,
            ' but 45.4 and 0 do not.
            If IsNothing(Riga) = False Then
                Dim VectorItems As VectorItemsLayer
                VectorItems = CType(mapControl1.Layers("punti"), VectorItemsLayer)
                Dim da As ListSourceDataAdapter
                da = DirectCast(VectorItems.Data, DevExpress.XtraMap.ListSourceDataAdapter)
                If Riga(da.Mappings.Latitude) <> 0 And Riga(da.Mappings.Longitude) <> 0 Then
                    mapControl1.CenterPoint = New GeoPoint(CDbl(Riga(da.Mappings.Latitude)), CDbl(Riga(da.Mappings.Longitude)))
                End If

            End If
        End If
    End Sub
    ''' <summary>
    ''' Builds the archive popup below SimpleButton5. It uses the parent menu entry when there is
    ''' one, so sibling archives are listed. The full-list item comes first, then "new archive" if
    ''' the table is editable, then active archives, then trashed ones. Each item carries a verb and
    ''' its menu entry as a tag, and clicks go to PremoBottonePOP.
    ''' </summary>
    Private Sub SimpleButton5_Click(sender As Object, e As EventArgs)
        FM.ResettaPopMenu()
        Dim voce As FMain.CVoceMenu = Nothing
        If IsNothing(_VoceMenu.Padre) = False Then
            voce = _VoceMenu.Padre
        Else
            voce = _VoceMenu
        End If
        Dim NoteButtonsList As New List(Of BarItem)
        Dim BottoneOffline As BarButtonItem

        'Vado ad aggiungere uno per uno i moduli presenti sotto
        BottoneOffline = FM.AggiungiVocePopMenu(NT.TR("COMPLETELIST"), New Object() {"ELENCOCOMPLETO", voce
                                                }, My.Resources.Resources.folder_y32, True)
        AddHandler BottoneOffline.ItemClick, AddressOf PremoBottonePOP
        If NT.NPER(_VoceMenu.Modulo.TabellaDB.Editabile) Then
            BottoneOffline = FM.AggiungiVocePopMenu(NT.TR("NEWARC"), New Object() {"NUOVOARCHIVIOV", voce
                                                    }, My.Resources.Resources.folder2_add32, True)
            AddHandler BottoneOffline.ItemClick, AddressOf PremoBottonePOP
        End If
        ' Copies the keys so both passes walk the same snapshot. Archives whose Cestino is neither
        ' 0 nor 1 appear in neither pass.
        Dim lista As New List(Of String)(voce.Archivi.Keys)

        'Aggiungo prima gli elementi normali alla lista
        For Each s As String In lista
            If voce.Archivi(s).Cestino = 0 Then
                ' Links each archive back to the entry it was listed under, so the click handler
                ' can find its parent.
                voce.Archivi(s).Padre = voce
                BottoneOffline = FM.AggiungiVocePopMenu(voce.Archivi(s).Etichetta, New Object() {"ELENCOCOMPLETO", voce.Archivi(s)
                                                        }, My.Resources.Resources.folder232, True)
                AddHandler BottoneOffline.ItemClick, AddressOf PremoBottonePOP
            End If

        Next
        'Poi metto i cestinati
        For Each s As String In lista
            If voce.Archivi(s).Cestino = 1 Then
                voce.Archivi(s).Padre = voce
                BottoneOffline = FM.AggiungiVocePopMenu(voce.Archivi(s).Etichetta, New Object() {"ELENCOCOMPLETO", voce.Archivi(s)
                                                        }, My.Resources.Resources.trash_can32, True)
                AddHandler BottoneOffline.ItemClick, AddressOf PremoBottonePOP
            End If

        Next
        ' The popup opens only if FM collected any items, placed 5 pixels below the button.
        If FM.BottoniMenuPop.Count > 0 Then
            FM.PM.AddItems(FM.BottoniMenuPop.ToArray)
            Dim Punto As Point
            Punto = SimpleButton5.PointToScreen(New Point(0, SimpleButton5.Height + 5))
            FM.PM.ShowPopup(Punto)
        End If

    End Sub
    ''' <summary>
    ''' Skipped while BloccaUtentiAgenda is True. It acts only when the text differs from
    ''' StringaUtenti. The order matters: the new list is persisted before ImpostaAgenda rebuilds
    ''' the agenda from it.
    ''' </summary>
    Private Sub TextEdit1_EditValueChanged(sender As Object, e As EventArgs)
        If BloccaUtentiAgenda = False Then
            If StringaUtenti <> TextEdit1.EditValue Then
                SalvaUtentiAgenda()
                ImpostaAgenda()
            End If
        End If

    End Sub
    ''' <summary>
    ''' The key is removed first so that Add does not hit an existing "USERS" entry. The whole
    ''' Parametri set is then serialized to JSON, escaped with NT.CONVAP, and written to this
    ''' module's so_forms row together with NT.NTID. A failure shows Errore's message.
    ''' </summary>
    Private Sub SalvaUtentiAgenda()
        If _VoceMenu.Modulo.Parametri.ContainsKey("USERS") Then _VoceMenu.Modulo.Parametri.Remove("USERS")

        _VoceMenu.Modulo.Parametri.Add("USERS", TextEdit1.Text)

        If NT.Sistema.EseguiSQL("UPDATE so_forms SET tid=" & NT.NTID.ToString & ",param='" & NT.CONVAP(Newtonsoft.Json.JsonConvert.SerializeObject(_VoceMenu.Modulo.Parametri)) & "' WHERE gguid='" & _VoceMenu.Modulo.GGUIDModulo & "'", Errore, "7", False) = False Then FM.VisualizzaErrore(Errore.MessaggioErrore)

    End Sub


    Private Sub TextEdit1_ButtonPressed(sender As Object, e As ButtonPressedEventArgs)
        If e.Button.Index = 1 Then
            ' Acts only for the second button, and only when the checked combo does not hold
            ' exactly one item.
            If CType(CType(Me.TextEdit1.Properties, RepositoryItemCheckedComboBoxEdit).Items, CheckedListBoxItemCollection).Count <> 1 Then
                Dim selezione As New FSceltaSuTabella
                selezione.CTabella1.VisualizzaBottoni = True
                selezione.CTabella1.VisualizzaBottoniSettaggi = False
                selezione.CTabella1.VisualizzaBottone(CTabella.TipoBottone.Aggiungi) = False
                selezione.CTabella1.VisualizzaBottone(CTabella.TipoBottone.Elimina) = False
                selezione.CTabella1.VistaGriglia.OptionsView.ShowAutoFilterRow = False
                selezione.Text = NT.TR("LISTUSER")
                ' Dialog data holds "utenti" (the display name shown in the grid) and "oggetto"
                ' (the username used as the key when saving back).
                Dim dtEntities As New DataTable
                Dim uid As New DataColumn
                uid.ColumnName = "utenti"
                uid.DataType = System.Type.GetType("System.String")
                dtEntities.Columns.Add(uid)
                uid = New DataColumn
                uid.ColumnName = "oggetto"
                uid.DataType = System.Type.GetType("System.Object")
                dtEntities.Columns.Add(uid)
                ' If the grid column cannot be created, the error is shown and the dialog is
                ' disposed without opening.
                If IsNothing(DB.AggiungiColonnaGriglia(NT.Sistema, selezione.CTabella1.VistaGriglia, selezione.CTabella1, New CDati.CCampo("utenti", NT.TR("USERS"), CDati.TipoCampo.Testo), False, Errore, False)) Then
                    FM.VisualizzaErrore(Errore.MessaggioErrore)
                    selezione.Dispose()
                    Exit Sub

                End If
                selezione.CTabella1.TabellaDati = dtEntities
                selezione.CTabella1.VistaGriglia.BeginDataUpdate()


                Dim Nome As String = ""

                Dim dttUtenti As DataTable
                ' Reads only users with eli=0, in their current IND order.
                dttUtenti = NT.Sistema.Tabella("SELECT * FROM so_localusers WHERE eli=0 ORDER BY IND")
                For Each Riga As DataRow In dttUtenti.Rows
                    Nome = ""
                    Dim json As JObject = Nothing
                    ' A param value that is not valid JSON is ignored, and the name then falls
                    ' back to the username.
                    Try
                        json = JsonConvert.DeserializeObject(Of JObject)(CStr(Riga("param")))
                    Catch ex As Exception
                    End Try


                    ' Name priority is display_name, then initials, then username. For example, a
                    ' param with only initials "AB" yields "AB", and an empty JSON object yields
                    ' the username.
                    If Not IsNothing(json) Then
                        If json.TryGetValue("display_name", Nothing) Then
                            Nome = json.Item("display_name")
                        End If

                        If Nome = "" Then
                            If json.TryGetValue("initials", Nothing) Then
                                Nome = json.Item("initials")
                            End If
                        End If
                    End If
                    If Nome = "" Then
                        Nome = CStr(Riga("username"))
                    End If

                    Dim dtRow As DataRow = dtEntities.NewRow
                    dtRow("gguid") = Guid.NewGuid.ToString
                    dtRow("ind") = Riga("ind")
                    dtRow("utenti") = Nome
                    dtRow("oggetto") = CStr(Riga("username"))
                    dtRow("CC") = 0
                    dtEntities.Rows.Add(dtRow)
                Next

                selezione.CTabella1.VistaGriglia.EndDataUpdate()

                selezione.ShowDialog()
                ' Closing the dialog with the X discards everything. Otherwise each row that is
                ' not deleted writes its ind back to so_localusers by username and is queued for
                ' sync. After that, the agenda and any open options page reload the users.
                If selezione.ChiusoConX = False Then
                    For Each riga As DataRow In dtEntities.Rows
                        If riga.RowState <> DataRowState.Deleted Then
                            NT.Sistema.EseguiSQL("UPDATE so_localusers set ind=" & riga("ind") & ",tid=" & NT.NTID & " WHERE username='" & NT.CONVAP(CStr(riga("oggetto"))) & "'", Errore, "U1", False)
                            DB.SalvaMultiInSyncBox(NT.Sistema, "so_localusers", "SELECT gguid FROM  so_localusers WHERE username='" & NT.CONVAP(CStr(riga("oggetto"))) & "'", 0)
                        End If
                    Next
                    ImpostaAgenda()

                    If IsNothing(FM.PaginaOpzioni) = False Then
                        FM.PaginaOpzioni.CEditorUtenti1.CaricaUtenti(Errore)
                    End If
                End If
                selezione.Dispose()
            End If


        End If
    End Sub
    ''' <summary>
    ''' Whenever the colCaption field is styled, its column caption is overwritten with a fixed
    ''' text.
    ''' </summary>
    Private Sub VistaGalleria_CustomFieldValueStyle(sender As Object, e As LayoutViewFieldValueStyleEventArgs)
        If e.Column.FieldName = "colCaption" Then
            e.Column.Caption = "dddd"
        End If
    End Sub
    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick

        'Questa funzione è stata richiesta per risolvere il seguente problema e non è chiaro nemmeno perchè accada 
        'Ad alcuni l'estensione per le trattative commerciali per contatto principale sull'agenda non funzionava. 
        'Facendo partire il pocket, si vedevano 3 moduli è vero, ma l'agenda rimaneva vuota fino a che non faceva lo switch offline-online.
        'Dopo lo switch l'agenda funzionava.
        'Il tutto era molto difficile da simulare, anche se io sono riuscito a simulatore in qualche modo e risolvere il problema, effettivamente
        'mi sfugge ancora perche. 

        Try
            ' Keeps trying on each tick until the scheduler allows a data refresh. It then rebinds
            ' the appointments to the module table, refreshes once and stops the timer. An
            ' exception leaves the timer running, so the next tick tries again.
            If schedulerControl1.Services.SchedulerState.IsDataRefreshAllowed = True Then
                Me.SchedulerStorage1.Appointments.DataSource = CTabella1.TabellaDati
                Me.SchedulerStorage1.RefreshData()
                Timer1.Enabled = False
            End If
        Catch ex As Exception
        End Try

    End Sub
    Private Sub schedulerControl1_CustomDrawAppointment(sender As Object, e As CustomDrawObjectEventArgs)

    End Sub
    ''' <summary>
    ''' Picks the text colour for contrast with the appointment's background: black on light colours
    ''' and white on dark ones, as judged by islight.
    ''' </summary>
    Private Sub schedulerControl1_AppointmentViewInfoCustomizing(sender As Object, e As AppointmentViewInfoCustomizingEventArgs)
        Dim appearance As DevExpress.XtraScheduler.Drawing.AppointmentViewInfo = e.ViewInfo
        If islight(appearance.Appearance.BackColor) Then
            appearance.Appearance.ForeColor = Color.Black
        Else
            appearance.Appearance.ForeColor = Color.White
        End If
    End Sub
#End Region

End Class
