' Configures and refreshes the agenda, map and gallery views of the CAnagrafica user control from
' the current module's parameters and its loaded data. ImpostaAgenda builds the scheduler's field
' mappings, resources, labels and working days from the module's parameter dictionary. CaricaDati
' later fills CTabella1 from a SQL query and, depending on the module type, hands the result to
' AggiornaAgenda, AggiornaMappa or the gallery grid. AggiornaAgenda binds CTabella1.TabellaDati as
' the appointment source, so the column names mapped by ImpostaAgenda must exist in that table.
' VisualizzaTipoAgenda switches the scheduler view and writes the choice back into the module's
' parameters in so_forms.
Imports DevExpress.LookAndFeel
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports DevExpress.XtraScheduler
Imports DevExpress.XtraDiagram
Imports DevExpress.Diagram.Core.Layout.Native
Imports DevExpress.XtraMap
Imports DevExpress.XtraEditors
Imports DevExpress.Utils

Partial Class CAnagrafica
    Inherits System.Windows.Forms.UserControl
    Implements IPagina

#Region "PROPRIETA"


#End Region


#Region "AGENDA"

    ''' <summary>
    ''' Rebuilds the scheduler setup on each call. Mappings are blanked, and resources, labels and
    ''' WorkDays are cleared before being reapplied from the parameters. Orari is only added to in
    ''' this method, never cleared.
    ''' </summary>
    Public Sub ImpostaAgenda()

        Try
            ' Set while the calendar is rebuilt so that user-selection changes raised by the
            ' picker below do not refresh the calendar. It is reset to False at the end of the
            ' Try and in the Catch.
            BloccaUtentiAgenda = True
            ' The user picker is emptied here and repopulated only in the "[uta]" grouping branch.
            ' In every other mode it stays empty.
            TextEdit1.Text = ""
            TextEdit1.Properties.Items.Clear()

            schedulerControl1.LookAndFeel.SkinName = SkinTabella
            ' Mappings are blanked before the optional keys below are read. A key removed from the
            ' module therefore leaves its mapping empty instead of keeping the previous column.
            SchedulerStorage1.Appointments.Mappings.Start = ""
            SchedulerStorage1.Appointments.Mappings.End = ""
            SchedulerStorage1.Appointments.Mappings.ResourceId = ""
            schedulerControl1.ActiveViewType = SchedulerViewType.Day
            schedulerControl1.DayView.ShowAllDayArea = False

            ' Each optional key overrides one appointment mapping. A missing key leaves Start, End
            ' and ResourceId blank, and Subject, Description and AllDay keep whatever they held
            ' before.
            If _VoceMenu.Modulo.Parametri.ContainsKey("DSTART") Then
                SchedulerStorage1.Appointments.Mappings.[Start] = NT.NPAR(_VoceMenu.Modulo.Parametri("DSTART"))
            End If
            If _VoceMenu.Modulo.Parametri.ContainsKey("DEND") Then
                SchedulerStorage1.Appointments.Mappings.[End] = NT.NPAR(_VoceMenu.Modulo.Parametri("DEND"))
            End If
            If _VoceMenu.Modulo.Parametri.ContainsKey("DOB") Then
                SchedulerStorage1.Appointments.Mappings.[Subject] = NT.NPAR(_VoceMenu.Modulo.Parametri("DOB"))
            End If
            If _VoceMenu.Modulo.Parametri.ContainsKey("DDES") Then
                SchedulerStorage1.Appointments.Mappings.[Description] = NT.NPAR(_VoceMenu.Modulo.Parametri("DDES"))
            End If
            If _VoceMenu.Modulo.Parametri.ContainsKey("ADAY") Then
                SchedulerStorage1.Appointments.Mappings.[AllDay] = NT.NPAR(_VoceMenu.Modulo.Parametri("ADAY"))
            End If

            SchedulerStorage1.Resources.Clear()
            ' Holds user ids already turned into resources, so repeated id rows produce only one
            ' resource.
            Dim listaID As New List(Of Single)

            ' There are three grouping modes. A missing or empty DGROUP groups by date and hides
            ' the picker row by setting its height to 0. "[uta]" groups by users from
            ' so_localusers. Any other value names a table field whose glist supplies the
            ' resources.
            If Not _VoceMenu.Modulo.Parametri.ContainsKey("DGROUP") Then
                schedulerControl1.GroupType = DevExpress.XtraScheduler.SchedulerGroupType.Date
                TableLayoutPanel11.RowStyles(0).Height = 0
            Else
                If (_VoceMenu.Modulo.Parametri("DGROUP") = "") Then
                    schedulerControl1.GroupType = DevExpress.XtraScheduler.SchedulerGroupType.Date
                    TableLayoutPanel11.RowStyles(0).Height = 0
                Else
                    If (_VoceMenu.Modulo.Parametri("DGROUP") = "[uta]") Then
                        TableLayoutPanel11.RowStyles(0).Height = 32
                        ' Mostra stays True when USERS is absent or empty: every permitted user is
                        ' shown, and the selection is then saved through SalvaUtentiAgenda. A
                        ' non-empty USERS replaces UtentiAgenda with its trimmed, non-empty
                        ' entries. For example, "Anna, Bob," gives "Anna" and "Bob".
                        Dim Mostra As Boolean = True
                        StringaUtenti = ""
                        If _VoceMenu.Modulo.Parametri.ContainsKey("USERS") Then
                            If _VoceMenu.Modulo.Parametri("USERS") <> "" Then
                                Mostra = False
                                UtentiAgenda.Clear()
                                For Each uta As String In Split(_VoceMenu.Modulo.Parametri("USERS"), ",")
                                    If uta <> "" Then
                                        UtentiAgenda.Add(Trim(uta))
                                    End If
                                Next

                            End If

                        End If
                        schedulerControl1.GroupType = DevExpress.XtraScheduler.SchedulerGroupType.Resource
                        ' Only rows with eli=0 are read, in IND order, which fixes the order of
                        ' picker items and resource columns.
                        Dim Tabellauta As DataTable = NT.Sistema.Tabella("SELECT * FROM so_localusers WHERE eli=0 ORDER BY IND")
                        Dim MostraUtente As Boolean = False
                        Dim display_name As String = ""
                        For Each rigauta As DataRow In Tabellauta.Rows
                            MostraUtente = False
                            display_name = ""
                            'prova a prendere il nome dal parametro [display_name]
                            Dim Parametri As JObject = Nothing

                            ' Name fallback: display_name from the row's JSON param, then
                            ' initials, then username. Malformed JSON is swallowed and leaves
                            ' Parametri as Nothing, so the username is used.
                            Try
                                Parametri = JsonConvert.DeserializeObject(Of JObject)(rigauta("param"))
                            Catch ex As Exception

                            End Try

                            If Not IsNothing(Parametri) Then
                                If Parametri.TryGetValue("display_name", Nothing) Then
                                    display_name = Parametri("display_name")
                                End If
                                If display_name = "" Then
                                    If Parametri.TryGetValue("initials", Nothing) Then
                                        display_name = Parametri("initials")
                                    End If
                                End If
                            End If

                            If display_name = "" Then
                                display_name = rigauta("username")
                            End If

                            display_name = Trim(display_name)
                            ' When Scaricabile_SI passes NT.NPER, every user goes into the picker.
                            ' Otherwise only the row whose id equals NT.Sistema.IDUtente is added
                            ' and shown.
                            If NT.NPER(_VoceMenu.Modulo.TabellaDB.Scaricabile_SI) Then
                                TextEdit1.Properties.Items.Add(display_name)
                                MostraUtente = True
                            Else
                                'visibile solo l'utente loggato
                                If rigauta("id") = NT.Sistema.IDUtente Then
                                    TextEdit1.Properties.Items.Add(display_name)
                                    MostraUtente = True
                                Else
                                    MostraUtente = False
                                End If
                            End If

                            ' The USERS filter compares against the trimmed display name, not the
                            ' username or id. An entry must therefore match the caption the
                            ' resource will carry.
                            If Not Mostra Then
                                If Not UtentiAgenda.Contains(display_name) Then
                                    MostraUtente = False
                                End If
                            End If

                            If MostraUtente And Not listaID.Contains(rigauta("id")) Then
                                listaID.Add(rigauta("id"))
                                Dim cVechio As Color = NT.COLORE(rigauta("color"))
                                Dim id As String = rigauta("id")
                                ' The resource id is the user's id as a string. Because ResourceId
                                ' is later mapped to the "uta" column, appointment values in that
                                ' column must equal these ids to land in a user's lane.
                                Dim resource1 As Resource = SchedulerStorage1.CreateResource(id)
                                resource1.Caption = display_name
                                StringaUtenti = StringaUtenti + display_name + ", "
                                resource1.SetColor(cVechio)
                                SchedulerStorage1.Resources.Add(resource1)
                            End If

                        Next

                        SchedulerStorage1.Appointments.Mappings.ResourceId = "uta"
                        ' Drops the trailing separator, e.g. "Anna, Bob, " becomes "Anna, Bob".
                        If StringaUtenti <> "" Then StringaUtenti = Mid(StringaUtenti, 1, Len(StringaUtenti) - 2)
                        ' StringaUtenti is read back from the editor after assignment, so it holds
                        ' the value the editor kept.
                        TextEdit1.EditValue = StringaUtenti
                        StringaUtenti = TextEdit1.EditValue

                        If Mostra Then
                            SalvaUtentiAgenda()
                        End If

                    Else
                        TableLayoutPanel11.RowStyles(0).Height = 0
                        schedulerControl1.GroupType = DevExpress.XtraScheduler.SchedulerGroupType.Resource
                        ' For any other grouping field, each glist item becomes a resource. Its
                        ' "v" serves as both id and caption, and its "c" sets the colour.
                        ' Appointments group by that field's values. Without a glist no resources
                        ' are created, but the ResourceId mapping is still set.
                        Dim Campo As String = NT.NPAR(_VoceMenu.Modulo.Parametri("DGROUP"))
                        Dim CampoVista As CDati.CCampo = DB.CreaCCampo(NT.Sistema, _VoceMenu.Modulo.TabellaDB.NomeTabella, Campo)
                        If CampoVista.Parametri.ContainsKey("glist") Then
                            Dim ValoriCampo As List(Of Dictionary(Of String, Object)) = DB.RecuperaElenco(CampoVista.Parametri("glist"), NT.Sistema, Errore)
                            For Each vc As Dictionary(Of String, Object) In ValoriCampo
                                Dim resource1 As Resource = SchedulerStorage1.CreateResource(vc("v").ToString)
                                resource1.Caption = vc("v").ToString
                                resource1.SetColor(NT.COLORE(vc("c")))
                                SchedulerStorage1.Resources.Add(resource1)
                            Next
                        End If

                        SchedulerStorage1.Appointments.Mappings.ResourceId = Campo

                    End If

                End If

            End If

            SchedulerStorage1.Appointments.Labels.Clear()

            ' LDATE works like field grouping, but for labels. Each glist value becomes a label,
            ' with "v" as its id and caption and "c" as its colour. The label mapping is set
            ' whenever the field is found, even without a glist.
            If _VoceMenu.Modulo.Parametri.ContainsKey("LDATE") Then
                Dim campolabel As String = NT.NPAR(_VoceMenu.Modulo.Parametri("LDATE"))
                If campolabel <> "" Then
                    Dim CampoLT As CDati.CCampo = DB.CreaCCampo(NT.Sistema, _VoceMenu.Modulo.TabellaDB.NomeTabella, campolabel)
                    If Not IsNothing(CampoLT) Then
                        If CampoLT.Parametri.ContainsKey("glist") Then
                            Dim ValoriCampo As List(Of Dictionary(Of String, Object)) = DB.RecuperaElenco(CampoLT.Parametri("glist"), NT.Sistema, Errore)
                            For Each vc As Dictionary(Of String, Object) In ValoriCampo
                                Dim LabelTipo As DevExpress.XtraScheduler.AppointmentLabel
                                LabelTipo = SchedulerStorage1.Appointments.Labels.CreateNewLabel(vc("v").ToString, vc("v").ToString)
                                LabelTipo.Color = NT.COLORE(vc("c"))
                                SchedulerStorage1.Appointments.Labels.Add(LabelTipo)
                            Next
                        End If

                        SchedulerStorage1.Appointments.Mappings.[Label] = campolabel

                    End If
                End If
            End If

            ' The first time ruler of the day view follows the machine's local time zone.
            schedulerControl1.DayView.TimeRulers.Item(0).TimeZoneId = TimeZoneInfo.Local.Id

            schedulerControl1.WorkDays.Clear()

            ' TIME is expected as a JSON array of objects with DAY, FROM and TO. Each entry adds a
            ' working day and appends {day, FROM, TO} to Orari. An element that is not an object
            ' fails the typed For Each cast and ends in the Catch.
            If _VoceMenu.Modulo.Parametri.ContainsKey("TIME") Then
                If TypeOf _VoceMenu.Modulo.Parametri("TIME") Is Newtonsoft.Json.Linq.JArray Then
                    Dim OrariArray As Newtonsoft.Json.Linq.JArray = _VoceMenu.Modulo.Parametri("TIME")
                    For Each parametro As Newtonsoft.Json.Linq.JObject In OrariArray
                        Dim giorno As DayOfWeek
                        Select Case parametro("DAY").ToObject(Of WeekDays)
                            Case DayOfWeek.Sunday
                                giorno = DayOfWeek.Sunday
                                schedulerControl1.WorkDays.Add(WeekDays.Sunday)
                            Case DayOfWeek.Monday
                                giorno = DayOfWeek.Monday
                                schedulerControl1.WorkDays.Add(WeekDays.Monday)
                            Case DayOfWeek.Tuesday
                                giorno = DayOfWeek.Tuesday
                                schedulerControl1.WorkDays.Add(WeekDays.Tuesday)
                            Case DayOfWeek.Wednesday
                                giorno = DayOfWeek.Wednesday
                                schedulerControl1.WorkDays.Add(WeekDays.Wednesday)
                            Case DayOfWeek.Thursday
                                giorno = DayOfWeek.Thursday
                                schedulerControl1.WorkDays.Add(WeekDays.Thursday)
                            Case DayOfWeek.Friday
                                giorno = DayOfWeek.Friday
                                schedulerControl1.WorkDays.Add(WeekDays.Friday)
                            Case DayOfWeek.Saturday
                                giorno = DayOfWeek.Saturday
                                schedulerControl1.WorkDays.Add(WeekDays.Saturday)
                        End Select
                        Orari.Add({giorno, parametro("FROM"), parametro("TO")})
                    Next
                End If
            End If

            ' Storage is attached only after all mappings, resources and labels are set. The view
            ' then moves to today.
            schedulerControl1.Storage = SchedulerStorage1
            schedulerControl1.GoToDate(Now)

            ' When the module's table is not editable, appointments can be neither edited nor
            ' created in the scheduler.
            If Not NT.NPER(_VoceMenu.Modulo.TabellaDB.Editabile) Then
                schedulerControl1.OptionsCustomization.AllowAppointmentEdit = DevExpress.XtraScheduler.UsedAppointmentType.None
                schedulerControl1.OptionsCustomization.AllowAppointmentCreate = DevExpress.XtraScheduler.UsedAppointmentType.None
            End If

            BloccaUtentiAgenda = False

        Catch ex As Exception
            ' Also reset on failure, so picker changes are not left permanently ignored.
            BloccaUtentiAgenda = False
            FM.VisualizzaErrore(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Rebinds the appointments to the grid's current table. When the scheduler state disallows a
    ''' data refresh, it only enables Timer1 and leaves the refresh to that timer.
    ''' </summary>
    Public Sub AggiornaAgenda()
        Try
            'Forza Agenda con i dati scaricati
            If schedulerControl1.Services.SchedulerState.IsDataRefreshAllowed Then
                SchedulerStorage1.Appointments.DataSource = CTabella1.TabellaDati
                SchedulerStorage1.RefreshData()
            Else
                Timer1.Enabled = True
            End If
        Catch ex As Exception
            FM.VisualizzaErrore(ex.Message)
        End Try
    End Sub

#End Region

#Region "DATI"

    ''' <summary>
    ''' When called off the control's thread, it re-enters itself through FM.Invoke with the same
    ''' arguments. The Return True below then runs without waiting on any result. Failures are
    ''' reported only through errore, with code E217, because both paths return True.
    ''' </summary>
    Public Function CaricaDati(StringaSQL As String, ByRef errore As CPocketSell.CErrore) As Boolean Implements IPagina.CaricaDati
        errore.Reset()
        Try
            If CTabella1.InvokeRequired Then
                Dim Richiamo As New CallBackCaricaDati(AddressOf CaricaDati)
                FM.Invoke(Richiamo, New Object() {StringaSQL, errore})
            Else
                Dim TabellaRisultato As DataTable = NT.Sistema.Tabella(StringaSQL)
                ' Records whether the grid had columns before rebinding. If it had none, the
                ' columns produced by the rebind are removed again, so a column-less grid stays
                ' column-less.
                Dim ColonnePresenti As Boolean = True
                If CTabella1.VistaGriglia.Columns.Count = 0 Then
                    ColonnePresenti = False
                End If
                CTabella1.TabellaDati = TabellaRisultato
                CTabella1.VistaGriglia.RefreshData()
                If Not ColonnePresenti Then
                    CTabella1.VistaGriglia.Columns.Clear()
                End If
                ' The module type picks which extra view receives the new data. The table is
                ' refreshed in every case.
                If _VoceMenu.Modulo.TipoModulo = CDati.TipoModulo.Agenda Then
                    AggiornaAgenda()
                End If
                If _VoceMenu.Modulo.TipoModulo = CDati.TipoModulo.Mappa Then
                    AggiornaMappa()
                End If
                If _VoceMenu.Modulo.TipoModulo = CDati.TipoModulo.Galleria Then
                    GrigliaGalleria.DataSource = TabellaRisultato
                End If
                ' Totals are recalculated after every load, whatever the module type.
                CalcolaTotali()
            End If
        Catch ex As Exception
            errore.CodiceErrore = "E217"
            errore.MessaggioErrore = ex.Message
            Return True
        End Try
        Return True
    End Function

#End Region

#Region "MAPPE"

    Public Sub AggiornaMappa()
        Try
            ' The "punti" layer must be a VectorItemsLayer backed by a ListSourceDataAdapter. Any
            ' other setup makes DirectCast throw, and the error is handled by the Catch.
            Dim sources2 As DevExpress.XtraMap.ListSourceDataAdapter = DirectCast(DirectCast(mapControl1.Layers("punti"), DevExpress.XtraMap.VectorItemsLayer).Data, DevExpress.XtraMap.ListSourceDataAdapter)
            If IsNothing(sources2) Then
                Exit Sub
            End If
            ' Both coordinate mappings are required. Without either one, the points are left
            ' untouched.
            If sources2.Mappings.Latitude = "" Or sources2.Mappings.Longitude = "" Then
                Exit Sub
            End If
            ' Filters out rows where either coordinate is 0. For example, mappings "lat" and "lon"
            ' give the filter "lat<> 0 AND lon<> 0". The view is built over
            ' Tabella.Griglia.DataSource.
            Dim dv As New Data.DataView(Tabella.Griglia.DataSource, sources2.Mappings.Latitude & "<> 0 AND " & sources2.Mappings.Longitude & "<> 0", "", DataViewRowState.CurrentRows)
            'in automatico refresha il contenuto dei punti della mappa
            sources2.DataSource = dv
            ' Re-centres only after the filtered points have been assigned.
            CentraMappa()

        Catch ex As Exception
            FM.VisualizzaErrore(ex.Message)
        End Try

    End Sub

#End Region

#Region "GENERICO"

    ''' <summary>
    ''' The button has two roles. On a read-only table it opens a record detail and checks the
    ''' result against code "E000". On an editable table it saves CTabella1.
    ''' </summary>
    Private Sub SimpleButton2_Click(sender As Object, e As EventArgs)

        If Not CTabella1.Editabile Then
            'dettaglio record
            FM.AggiungiDettaglio(SimpleButton2, "", _VoceMenu.Modulo, _PaginaTAB, Nothing, Errore)
            If Errore.CodiceErrore <> "E000" Then
                FM.VisualizzaErrore(Errore.MessaggioErrore)
                Exit Sub
            End If
            Exit Sub
        End If

        'salva tabella
        If (Me.Label1.Text = NT.TR("GARBAGE")) Then
            If Not DB.SalvaTabella(NT.Sistema, Me.CTabella1, "", "", "", 0, True, Errore) Then
                FM.VisualizzaErrore(Errore.MessaggioErrore)
                Exit Sub
            End If
        Else
            If Not DB.SalvaTabella(NT.Sistema, Me.CTabella1, "", "", "", 0, False, Errore) Then
                FM.VisualizzaErrore(Errore.MessaggioErrore)
                Exit Sub
            End If
        End If

        ' Confirmation and the silent sync run only after a successful save. Every failure exits
        ' earlier.
        FM.VisualizzaConferma(NT.TR("SAVECOMPLETE"))
        FM.SincronizzaSilenzioso()

    End Sub


    ''' <summary>
    ''' Only setting True reconfigures the buttons. Setting False changes CTabella1.Editabile alone,
    ''' and leaves the button text and visibility as they were.
    ''' </summary>
    Public Property Editabile As Boolean
        Get
            Return CTabella1.Editabile
        End Get
        Set(value As Boolean)
            CTabella1.Editabile = value
            If value Then
                SimpleButton2.Text = NT.TR("SAVE")
                CTabella1.VisualizzaBottoni = True
                CTabella1.VisualizzaBottoniSettaggi = False
                CTabella1.Bottone(CTabella.TipoBottone.Aggiungi) = True
                CTabella1.VisualizzaBottone(CTabella.TipoBottone.DettaglioRecord) = True
            End If
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Switches to the agenda tab, turns off table display and maps each TipoAgenda value to a
    ''' scheduler view. Errors are stored in Errore with code E218B without being displayed.
    ''' </summary>
    Private Sub VisualizzaTipoAgenda(Tipo As TipoAgenda, Optional SalvaValore As Boolean = True)
        Try
            XtraTabControl1.SelectedTabPage = XtraTabPage2
            VisualizzaTabella = False
            Select Case Tipo
                Case TipoAgenda.Giorno
                    schedulerControl1.ActiveViewType = SchedulerViewType.Day
                Case TipoAgenda.Giorni7
                    schedulerControl1.ActiveViewType = SchedulerViewType.Week
                Case TipoAgenda.Giorni30
                    schedulerControl1.ActiveViewType = SchedulerViewType.Month
                Case TipoAgenda.TimeLine
                    schedulerControl1.ActiveViewType = SchedulerViewType.Timeline
            End Select
            If SalvaValore Then
                ' VIEW is removed before Add because Dictionary.Add throws on an existing key.
                If _VoceMenu.Modulo.Parametri.ContainsKey("VIEW") Then
                    _VoceMenu.Modulo.Parametri.Remove("VIEW")
                End If
                _VoceMenu.Modulo.Parametri.Add("VIEW", Tipo)
                ' Persists the entire parameter dictionary, not just VIEW, as JSON into
                ' so_forms.param for this module's gguid, with tid taken from NT.NTID(). A failed
                ' update is shown but the view change stays in place.
                If Not NT.Sistema.EseguiSQL("UPDATE so_forms SET tid=" & NT.NTID().ToString & ",param='" & NT.CONVAP(JsonConvert.SerializeObject(_VoceMenu.Modulo.Parametri)) & "' WHERE gguid='" & NT.CONVAP(_VoceMenu.Modulo.GGUIDModulo) & "'", Errore, "7", False) Then
                    FM.VisualizzaErrore(Errore.MessaggioErrore)
                End If
            End If
        Catch ex As Exception
            Errore.CodiceErrore = "E218B"
            Errore.MessaggioErrore = ex.Message
        End Try
    End Sub
End Class
