Imports System.ComponentModel
Imports DevExpress.XtraScheduler
Imports DevExpress.Utils
Imports System.Drawing
Imports NCalc
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports System.Drawing.Printing
Partial Friend Class CAnagrafica
    Inherits UserControl
    Implements IPagina


#Region "Agenda"

    Private WithEvents schedulerControl1 As DevExpress.XtraScheduler.SchedulerControl
    Private WithEvents mapControl1 As DevExpress.XtraMap.MapControl
    Private WithEvents GrigliaGalleria As DevExpress.XtraGrid.GridControl

    ''' <summary>
    ''' Configures the scheduler from the module's Parametri: field mappings, grouping and
    ''' resources, colored labels, working days and edit permissions. Any exception stops the
    ''' remaining steps and its message is shown through VisualizzaErrore.
    ''' </summary>
    Public Sub ImpostaAgenda()
        Try

            BloccaUtentiAgenda = True
            TextEdit1.Text = ""
            TextEdit1.Properties.Items.Clear()

            schedulerControl1.LookAndFeel.SkinName = MMain.SkinTabella

            ' Start, End and ResourceId are emptied first so that a key missing from Parametri
            ' leaves them unmapped; Subject, Description and AllDay are not reset, so without
            ' their key they keep what was set before.
            SchedulerStorage1.Appointments.Mappings.Start = ""
            SchedulerStorage1.Appointments.Mappings.End = ""
            SchedulerStorage1.Appointments.Mappings.ResourceId = ""
            schedulerControl1.ActiveViewType = SchedulerViewType.Day
            schedulerControl1.DayView.ShowAllDayArea = False
            If _VoceMenu.Modulo.Parametri.ContainsKey("DSTART") Then SchedulerStorage1.Appointments.Mappings.Start = MMain.NT.NPAR(_VoceMenu.Modulo.Parametri("DSTART"))
            If _VoceMenu.Modulo.Parametri.ContainsKey("DEND") Then SchedulerStorage1.Appointments.Mappings.End = MMain.NT.NPAR(_VoceMenu.Modulo.Parametri("DEND"))
            If _VoceMenu.Modulo.Parametri.ContainsKey("DOB") Then SchedulerStorage1.Appointments.Mappings.Subject = MMain.NT.NPAR(_VoceMenu.Modulo.Parametri("DOB"))
            If _VoceMenu.Modulo.Parametri.ContainsKey("DDES") Then SchedulerStorage1.Appointments.Mappings.Description = MMain.NT.NPAR(_VoceMenu.Modulo.Parametri("DDES"))
            If _VoceMenu.Modulo.Parametri.ContainsKey("ADAY") Then SchedulerStorage1.Appointments.Mappings.AllDay = MMain.NT.NPAR(_VoceMenu.Modulo.Parametri("ADAY"))

            ' Resources are rebuilt on every call. listadatimemorizzati holds the ids already
            ' added (as Single), so a user id returned twice by the query yields one resource
            ' only.
            SchedulerStorage1.Resources.Clear()
            Dim listadatimemorizzati As New List(Of Single)


            ' With DGROUP missing or empty, appointments are grouped by date and row 0 of the
            ' layout, which holds the user selector, is collapsed to height 0.
            If _VoceMenu.Modulo.Parametri.ContainsKey("DGROUP") = False Then
                schedulerControl1.GroupType = DevExpress.XtraScheduler.SchedulerGroupType.Date
                TableLayoutPanel11.RowStyles(0).Height = 0
            Else
                If _VoceMenu.Modulo.Parametri("DGROUP") = "" Then
                    schedulerControl1.GroupType = DevExpress.XtraScheduler.SchedulerGroupType.Date
                    TableLayoutPanel11.RowStyles(0).Height = 0
                Else
                    ' The literal "[uta]" groups by user: row 0 is shown at 32 pixels, each
                    ' enabled local user becomes a resource, and appointments find theirs through
                    ' the "uta" column.
                    If _VoceMenu.Modulo.Parametri("DGROUP") = "[uta]" Then
                        TableLayoutPanel11.RowStyles(0).Height = 32

                        ' ListaCompleta stays True unless USERS has text; then only listed users
                        ' are kept. Example: USERS "U1,,U2" splits into "U1", "" and "U2", the
                        ' empty piece is skipped and UtentiAgenda becomes {"U1", "U2"}.
                        Dim ListaCompleta As Boolean = True
                        StringaUtenti = ""
                        If _VoceMenu.Modulo.Parametri.ContainsKey("USERS") Then
                            If _VoceMenu.Modulo.Parametri("USERS") <> "" Then
                                ListaCompleta = False
                                UtentiAgenda.Clear()

                                Dim aa As String() = Split(_VoceMenu.Modulo.Parametri("USERS"), ",")
                                For Each el In aa
                                    If el <> "" Then
                                        UtentiAgenda.Add(Trim(el))
                                    End If
                                Next

                            End If
                        End If

                        schedulerControl1.GroupType = DevExpress.XtraScheduler.SchedulerGroupType.Resource
                        ' Only rows with eli=0 are read, and resources appear in IND order.
                        Dim utenti As DataTable = MMain.NT.Sistema.Tabella("SELECT * FROM so_localusers WHERE eli=0 ORDER BY IND")
                        Dim r As DataRow
                        Dim UtenteAbilitatoSQL As Boolean = False
                        Dim CaptionUtente As String = ""
                        For Each r In utenti.Rows
                            UtenteAbilitatoSQL = False
                            CaptionUtente = ""
                            ' The caption is display_name from the JSON in param, else initials,
                            ' else username. A param that fails to parse is ignored, so the
                            ' username is used.
                            Dim param As JObject = Nothing
                            Try
                                param = JsonConvert.DeserializeObject(Of JObject)(r("param"))
                            Catch ex As Exception
                            End Try

                            If IsNothing(param) = False Then
                                If param.TryGetValue("display_name", Nothing) Then CaptionUtente = param("display_name")
                                If CaptionUtente = "" Then
                                    If param.TryGetValue("initials", Nothing) Then CaptionUtente = param("initials")
                                End If
                            End If
                            If CaptionUtente = "" Then CaptionUtente = r("username")
                            CaptionUtente = Trim(CaptionUtente)
                            ' When the Scaricabile_SI check passes, every user is offered in the
                            ' combo box and may become a resource; otherwise only the row whose id
                            ' equals the current user's id.
                            If MMain.NT.NPER(_VoceMenu.Modulo.TabellaDB.Scaricabile_SI) Then
                                TextEdit1.Properties.Items.Add(CaptionUtente)
                                UtenteAbilitatoSQL = True
                            Else
                                If r("id") = MMain.NT.Sistema.IDUtente Then
                                    TextEdit1.Properties.Items.Add(CaptionUtente)
                                    UtenteAbilitatoSQL = True
                                Else
                                    UtenteAbilitatoSQL = False
                                End If
                            End If

                            'controllo se l'utente è fra quelli da visualizzare
                            If ListaCompleta = False Then
                                ' This check can only turn a user off. Captions are compared with
                                ' List.Contains, so they must equal an entry exactly, case
                                ' included.
                                If UtentiAgenda.Contains(CaptionUtente) = False Then UtenteAbilitatoSQL = False
                            End If

                            If UtenteAbilitatoSQL = True And listadatimemorizzati.Contains(r("id")) = False Then
                                listadatimemorizzati.Add(r("id"))
                                Dim ColoreUtente As Color = MMain.NT.COLORE(r("color"))
                                Dim IDUtente As String = r("id")
                                ' The resource id is the user id as text, so values in the "uta"
                                ' column must match it for an appointment to land under that user.
                                Dim ress As DevExpress.XtraScheduler.Resource = SchedulerStorage1.CreateResource(IDUtente)
                                ress.Caption = CaptionUtente
                                StringaUtenti += CaptionUtente & ", "
                                ress.SetColor(ColoreUtente)
                                SchedulerStorage1.Resources.Add(ress)
                            End If

                        Next


                        SchedulerStorage1.Appointments.Mappings.ResourceId = "uta"

                        ' Removes the trailing ", ": "U1, U2, " becomes "U1, U2".
                        If StringaUtenti <> "" Then StringaUtenti = Mid(StringaUtenti, 1, Len(StringaUtenti) - 2)

                        TextEdit1.EditValue = StringaUtenti
                        StringaUtenti = TextEdit1.EditValue
                        ' SalvaUtentiAgenda is called only when no USERS list was configured, that
                        ' is when every enabled user was shown.
                        If ListaCompleta = True Then SalvaUtentiAgenda()

                    Else
                        ' Any other DGROUP names a field of the module's table. One resource is
                        ' made per entry of that field's glist, with id and caption both taken
                        ' from "v" and color from "c"; without a glist no resources are made, but
                        ' ResourceId is still mapped to the field.
                        TableLayoutPanel11.RowStyles(0).Height = 0
                        schedulerControl1.GroupType = DevExpress.XtraScheduler.SchedulerGroupType.Resource
                        Dim Campo As String = MMain.NT.NPAR(_VoceMenu.Modulo.Parametri("DGROUP"))
                        Dim infocampo As CDati.CCampo
                        infocampo = MMain.DB.CreaCCampo(MMain.NT.Sistema, _VoceMenu.Modulo.TabellaDB.NomeTabella, Campo)
                        If infocampo.Parametri.ContainsKey("glist") Then
                            Dim valorigruppo As List(Of Dictionary(Of String, Object)) = MMain.DB.RecuperaElenco(infocampo.Parametri("glist"), MMain.NT.Sistema, MMain.Errore)
                            For Each ddd In valorigruppo
                                Dim iDGroup As String = ddd("v").ToString
                                Dim ress As DevExpress.XtraScheduler.Resource = SchedulerStorage1.CreateResource(iDGroup)
                                ress.Caption = ddd("v").ToString
                                Dim Colorino As Color = MMain.NT.COLORE(ddd("c"))
                                ress.SetColor(Colorino)
                                SchedulerStorage1.Resources.Add(ress)
                            Next
                        End If
                        SchedulerStorage1.Appointments.Mappings.ResourceId = Campo
                    End If
                End If
            End If

            ' Labels follow the same glist pattern through LDATE: each label's id and caption are
            ' the "v" value, so the mapped field must hold those same values. The Label mapping is
            ' set whenever field info exists, even without a glist.
            SchedulerStorage1.Appointments.Labels.Clear()
            If _VoceMenu.Modulo.Parametri.ContainsKey("LDATE") Then
                Dim Campo As String = MMain.NT.NPAR(_VoceMenu.Modulo.Parametri("LDATE"))
                If Campo <> "" Then
                    Dim infocampo As CDati.CCampo
                    infocampo = MMain.DB.CreaCCampo(MMain.NT.Sistema, _VoceMenu.Modulo.TabellaDB.NomeTabella, Campo)
                    If IsNothing(infocampo) = False Then
                        If infocampo.Parametri.ContainsKey("glist") Then
                            Dim valorigruppo As List(Of Dictionary(Of String, Object)) = MMain.DB.RecuperaElenco(infocampo.Parametri("glist"), MMain.NT.Sistema, MMain.Errore)
                            For Each ddd In valorigruppo

                                Dim zzz As AppointmentLabel = SchedulerStorage1.Appointments.Labels.CreateNewLabel(ddd("v").ToString, ddd("v").ToString)
                                zzz.Color = MMain.NT.COLORE(ddd("c"))
                                SchedulerStorage1.Appointments.Labels.Add(zzz)
                            Next
                        End If
                        SchedulerStorage1.Appointments.Mappings.Label = Campo
                    End If
                End If
            End If


            ' The day view's time ruler follows the machine's local time zone.
            schedulerControl1.DayView.TimeRulers(0).TimeZoneId = TimeZoneInfo.Local.Id
            ' WorkDays is emptied first, so without a TIME array no day counts as a working day.
            ' Each TIME object's DAY is read as a number, 0 for Sunday through 6 for Saturday; a
            ' number outside 0 to 6 adds no working day.
            schedulerControl1.WorkDays.Clear()
            If _VoceMenu.Modulo.Parametri.ContainsKey("TIME") Then
                If TypeOf _VoceMenu.Modulo.Parametri("TIME") Is JArray Then
                    Dim zzttz As JArray = _VoceMenu.Modulo.Parametri("TIME")
                    For Each el As JObject In zzttz
                        Dim Giorno As DayOfWeek
                        Select Case el.Item("DAY").ToObject(Of WeekDays)
                            Case 0
                                Giorno = DayOfWeek.Sunday
                                schedulerControl1.WorkDays.Add(DevExpress.XtraScheduler.WeekDays.Sunday)
                            Case 1
                                Giorno = DayOfWeek.Monday
                                schedulerControl1.WorkDays.Add(DevExpress.XtraScheduler.WeekDays.Monday)
                            Case 2
                                Giorno = DayOfWeek.Tuesday
                                schedulerControl1.WorkDays.Add(DevExpress.XtraScheduler.WeekDays.Tuesday)
                            Case 3
                                Giorno = DayOfWeek.Wednesday
                                schedulerControl1.WorkDays.Add(DevExpress.XtraScheduler.WeekDays.Wednesday)
                            Case 4
                                Giorno = DayOfWeek.Thursday
                                schedulerControl1.WorkDays.Add(DevExpress.XtraScheduler.WeekDays.Thursday)
                            Case 5
                                Giorno = DayOfWeek.Friday
                                schedulerControl1.WorkDays.Add(DevExpress.XtraScheduler.WeekDays.Friday)
                            Case 6
                                Giorno = DayOfWeek.Saturday
                                schedulerControl1.WorkDays.Add(DevExpress.XtraScheduler.WeekDays.Saturday)
                        End Select

                        ' FROM and TO are stored as raw JSON tokens, not parsed into times.
                        Orari.Add({Giorno, el("FROM"), el("TO")})
                    Next
                End If
            End If

            ' The storage is attached only after mappings, resources and labels are set, then the
            ' view opens on today.
            schedulerControl1.Storage = SchedulerStorage1
            schedulerControl1.GoToDate(Now)
            ' When the table is not editable, appointment creation and editing are switched off;
            ' otherwise these options are left as they were.
            If MMain.NT.NPER(_VoceMenu.Modulo.TabellaDB.Editabile) = False Then
                schedulerControl1.OptionsCustomization.AllowAppointmentEdit = DevExpress.XtraScheduler.UsedAppointmentType.None
                schedulerControl1.OptionsCustomization.AllowAppointmentCreate = DevExpress.XtraScheduler.UsedAppointmentType.None
            End If

        Catch ex As Exception
            MMain.FM.VisualizzaErrore(ex.Message)
        Finally
            BloccaUtentiAgenda = False
        End Try
    End Sub

    ''' <summary>
    ''' Runs the query, puts the result into CTabella1 and refreshes whichever view the module type
    ''' uses, then computes totals. Called from another thread, it re-runs itself on MMain.FM's
    ''' thread through a blocking Invoke. It returns True on every path, so callers learn of failure
    ''' only through errore (code E217 and the exception message).
    ''' </summary>
    Public Function CaricaDati(StringaSQL As String, ByRef errore As CPocketSell.CErrore) As Boolean Implements IPagina.CaricaDati
        errore.Reset()
        Try
            If CTabella1.InvokeRequired Then
                Dim richiamo As New CallBackCaricaDati(AddressOf CaricaDati)
                MMain.FM.Invoke(richiamo, New Object() {StringaSQL, errore})
            Else
                Dim dati As DataTable = MMain.NT.Sistema.Tabella(StringaSQL)
                ' Recorded before binding: if the grid had no columns beforehand, the columns that
                ' appear after binding and refresh are cleared again.
                Dim ColonnePresenti As Boolean = True
                If CTabella1.VistaGriglia.Columns.Count = 0 Then ColonnePresenti = False
                CTabella1.TabellaDati = dati
                CTabella1.VistaGriglia.RefreshData()
                If ColonnePresenti = False Then CTabella1.VistaGriglia.Columns.Clear()

                ' Agenda rebinds the scheduler, Mappa rebuilds the map points, and Galleria binds
                ' the gallery grid straight to the new table.
                If _VoceMenu.Modulo.TipoModulo = CDati.TipoModulo.Agenda Then AggiornaAgenda()
                If _VoceMenu.Modulo.TipoModulo = CDati.TipoModulo.Mappa Then AggiornaMappa()
                If _VoceMenu.Modulo.TipoModulo = CDati.TipoModulo.Galleria Then GrigliaGalleria.DataSource = dati

                CalcolaTotali()
            End If
        Catch ex As Exception
            errore.CodiceErrore = "E217"
            errore.MessaggioErrore = ex.Message
            Return True
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Rebinds appointments to CTabella1.TabellaDati only when the scheduler state allows a data
    ''' refresh; otherwise it just enables Timer1. Exceptions here are shown through
    ''' VisualizzaErrore.
    ''' </summary>
    Public Sub AggiornaAgenda()
        Try
            If schedulerControl1.Services.SchedulerState.IsDataRefreshAllowed Then
                SchedulerStorage1.Appointments.DataSource = CTabella1.TabellaDati
                SchedulerStorage1.RefreshData()
            Else
                Timer1.Enabled = True
            End If
        Catch ex As Exception
            MMain.FM.VisualizzaErrore(ex.Message)
        End Try
    End Sub

    Public Sub AggiornaMappa()
        Try
            ' The "punti" layer must be a VectorItemsLayer whose Data is a ListSourceDataAdapter;
            ' another type makes CType throw and the message is shown, while Data set to Nothing
            ' just exits.
            Dim adattatore As DevExpress.XtraMap.ListSourceDataAdapter = CType(CType(mapControl1.Layers("punti"), DevExpress.XtraMap.VectorItemsLayer).Data, DevExpress.XtraMap.ListSourceDataAdapter)
            If IsNothing(adattatore) Then Exit Sub
            ' Both coordinate field names are needed; with either one empty the points are left
            ' unchanged.
            If adattatore.Mappings.Latitude = "" Or adattatore.Mappings.Longitude = "" Then Exit Sub

            ' The row filter is built from the mapped field names, for example "LAT<> 0 AND LON<>
            ' 0", so a row with latitude 45.4 and longitude 0 is not plotted. The source is
            ' Tabella.Griglia.DataSource, which must be a DataTable, and the map is centered only
            ' after the new view is bound.
            Dim vista As New DataView(CType(Tabella.Griglia.DataSource, DataTable), adattatore.Mappings.Latitude & "<> 0 AND " & adattatore.Mappings.Longitude & "<> 0", "", DataViewRowState.CurrentRows)
            adattatore.DataSource = vista
            CentraMappa()
        Catch ex As Exception
            MMain.FM.VisualizzaErrore(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Switches to the agenda tab and the scheduler view matching Tipo. With SalvaValore, VIEW in
    ''' Parametri is replaced and all of Parametri is written back as JSON to the so_forms row with
    ''' the module's GGUID. Passing False only changes the view. Exceptions are stored in
    ''' MMain.Errore as E218B and are not shown.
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
                ' The old VIEW is removed first so that Add does not meet an existing key.
                If _VoceMenu.Modulo.Parametri.ContainsKey("VIEW") Then _VoceMenu.Modulo.Parametri.Remove("VIEW")
                _VoceMenu.Modulo.Parametri.Add("VIEW", Tipo)

                ' The serialized Parametri goes through CONVAP before being placed between the
                ' quotes of the statement, and tid is set from NTID. A failed update shows
                ' MMain.Errore's message.
                If MMain.NT.Sistema.EseguiSQL("UPDATE so_forms SET tid=" & MMain.NT.NTID().ToString & ",param='" & MMain.NT.CONVAP(JsonConvert.SerializeObject(_VoceMenu.Modulo.Parametri)) & "' WHERE gguid='" & _VoceMenu.Modulo.GGUIDModulo & "'", MMain.Errore, "7", False) = False Then MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
            End If

        Catch ex As Exception
            MMain.Errore.CodiceErrore = "E218B"
            MMain.Errore.MessaggioErrore = ex.Message

        End Try

    End Sub


    ''' <summary>
    ''' When the table is not editable, the button opens a detail through AggiungiDettaglio and
    ''' shows the error unless the code is E000. When it is editable, CTabella1 is saved and, on
    ''' success, a confirmation is shown and a silent sync runs. The two save branches differ only
    ''' in the Boolean passed to SalvaTabella, which is True when Label1 shows the translated
    ''' GARBAGE text.
    ''' </summary>
    Private Sub SimpleButton2_Click(sender As Object, e As EventArgs)
        If CTabella1.Editabile = False Then
            MMain.FM.AggiungiDettaglio(SimpleButton2, "", _VoceMenu.Modulo, _PaginaTAB, Nothing, MMain.Errore)
            If MMain.Errore.CodiceErrore <> "E000" Then
                MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
            End If
        Else
            If Label1.Text = MMain.NT.TR("GARBAGE") Then
                If MMain.DB.SalvaTabella(MMain.NT.Sistema, CTabella1, "", "", "", 0, True, MMain.Errore) = False Then
                    MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                Else
                    MMain.FM.VisualizzaConferma(MMain.NT.TR("SAVECOMPLETE"))
                    MMain.FM.SincronizzaSilenzioso()
                End If
            Else
                If MMain.DB.SalvaTabella(MMain.NT.Sistema, CTabella1, "", "", "", 0, False, MMain.Errore) = False Then
                    MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                Else
                    MMain.FM.VisualizzaConferma(MMain.NT.TR("SAVECOMPLETE"))
                    MMain.FM.SincronizzaSilenzioso()
                End If
            End If

        End If

    End Sub

    ''' <summary>
    ''' Reading returns CTabella1.Editabile. Setting True also renames SimpleButton2 to the SAVE
    ''' text, shows the grid buttons, hides the settings buttons and enables Add and the
    ''' record-detail button. Setting False changes only CTabella1.Editabile and leaves those button
    ''' states as they were.
    ''' </summary>
    Public Property Editabile() As Boolean Implements IPagina.Editabile
        Get
            Return CTabella1.Editabile
        End Get

        Set(value As Boolean)

            CTabella1.Editabile = value
            If value = True Then
                SimpleButton2.Text = MMain.NT.TR("SAVE")
                CTabella1.VisualizzaBottoni = True
                CTabella1.VisualizzaBottoniSettaggi = False
                CTabella1.VisualizzaBottone(CTabella.TipoBottone.Aggiungi) = True
                CTabella1.VisualizzaBottone(CTabella.TipoBottone.DettaglioRecord) = True
            End If

        End Set

    End Property

#End Region

End Class
