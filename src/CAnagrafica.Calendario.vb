Imports Zenrerex.DesignerProprieta
Imports DevExpress.XtraCharts
Imports System.Data.SqlClient
Imports DevExpress.XtraEditors
Imports Zenrerex.CControlli
Imports DevExpress.XtraScheduler
Imports DevExpress.XtraScheduler.Drawing
Imports DevExpress.XtraPivotGrid
Imports System.Windows.Forms

Partial Friend Class CAnagrafica
    Inherits System.Windows.Forms.UserControl
    Implements IPagina

#Region "Routine Calendario"
    ''' <summary>
    ''' Drop and resize both pass the edited appointment's new start, end, all-day flag and resource
    ''' to the same save routine.
    ''' </summary>
    Private Sub schedulerControl_AppointmentDrop(ByVal sender As Object, ByVal e As DevExpress.XtraScheduler.AppointmentDragEventArgs)
        ModificaAppuntamento(CType(e.EditedAppointment.GetRow(SchedulerStorage1), DataRowView), e.EditedAppointment.Start, e.EditedAppointment.End, e.EditedAppointment.AllDay, e.EditedAppointment.ResourceId)
    End Sub

    Private Sub schedulerControl_AppointmentResized(ByVal sender As Object, ByVal e As DevExpress.XtraScheduler.AppointmentResizeEventArgs)
        ModificaAppuntamento(CType(e.EditedAppointment.GetRow(SchedulerStorage1), DataRowView), e.EditedAppointment.Start, e.EditedAppointment.End, e.EditedAppointment.AllDay, e.EditedAppointment.ResourceId)
    End Sub

    ''' <summary>
    ''' The steps run in this order: pre-update scripts, the SQL update, cloud sync, then
    ''' post-update scripts. Any exception ends the routine, shows the error and skips the steps
    ''' still pending.
    ''' </summary>
    Private Sub ModificaAppuntamento(ByVal Oggetto As DataRowView, ByVal DataInizio As DateTime, ByVal DataFine As DateTime, ByVal TuttoIlGiorno As Boolean, ByVal Postazione As Object)
        Try
            ' A slot with no bound DataRowView has no database row to update.
            If IsNothing(Oggetto) Then Exit Sub
            Dim MyRiga As DataRow = Oggetto.Row
            Dim GGUID As String = MyRiga("gguid")
            Dim bTuttoIlGiorno As Integer = NT.CONVBO(TuttoIlGiorno)
            ' The compiled script runs on the row as loaded, before the new times are applied.
            If MMain.NT.Sistema.IndiceScript.ContainsKey(CTabella1.NomeTabella & "-" & 17) Then
                If MMain.NT.Sistema.IndiceScript(CTabella1.NomeTabella & "-" & 17).Execute(MMain.FM, MMain.NT, MMain.DB, Tabella, MyRiga, MMain.Errore) = False Then
                    MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                End If
            End If

            ' Columns come from the scheduler mappings, so the update writes whichever columns the
            ' calendar is bound to. An empty mapping leaves that column out.
            Dim NomeCampoStart As String = SchedulerStorage1.Appointments.Mappings.Start
            Dim NomeCampoEnd As String = SchedulerStorage1.Appointments.Mappings.End
            Dim NomeCampoRisorsa As String = SchedulerStorage1.Appointments.Mappings.ResourceId
            Dim NomeCampoTuttoIlGiorno As String = SchedulerStorage1.Appointments.Mappings.AllDay

            ' Dropping onto the empty resource row keeps the stored resource unchanged.
            If TypeOf Postazione Is DevExpress.XtraScheduler.EmptyResourceId Then NomeCampoRisorsa = ""

            ' tid and ut are always written, so the SET list is never empty and always ends with a
            ' comma before trimming.
            Dim NextId As String = "UPDATE " & _VoceMenu.Modulo.TabellaDB.NomeTabella & " SET tid=" & NT.TidToNum(NT.ORA) & ",ut='" & NT.CONVAP(NT.Sistema.NomeUtente) & "',"
            If NomeCampoStart <> "" Then NextId &= "[" & NomeCampoStart & "]=" & NT.NDATASQL(DataInizio, NT.Sistema.TipoDB) & ","
            If NomeCampoEnd <> "" Then NextId &= "[" & NomeCampoEnd & "]=" & NT.NDATASQL(DataFine, NT.Sistema.TipoDB) & ","
            If NomeCampoRisorsa <> "" Then NextId &= "[" & NomeCampoRisorsa & "]='" & NT.CONVAP(Postazione) & "',"
            If NomeCampoTuttoIlGiorno <> "" Then NextId &= "[" & NomeCampoTuttoIlGiorno & "]=" & bTuttoIlGiorno & ","
            ' Drops the last trailing comma. For example, "...,[Fine]=X," becomes "...,[Fine]=X"
            ' and then gets " WHERE gguid='...'".
            NextId = Mid(NextId, 1, Len(NextId) - 1) & " WHERE gguid='" & NT.CONVAP(GGUID) & "'"

            If MMain.NT.Sistema.IndiceScriptLUA.ContainsKey(Tabella.NomeTabella & "-" & 17) Then
                ' Lua pre-update scripts get a fresh copy of the stored row, with the proposed
                ' values set only in memory, so they can inspect the change before it is saved.
                Dim DT As DataTable = MMain.NT.Sistema.Tabella("SELECT * FROM " & Tabella.NomeTabella & " WHERE gguid='" & NT.CONVAP(GGUID) & "'")
                Dim DR As DataRow = DT.Rows(0)
                If NomeCampoRisorsa <> "" Then DR(NomeCampoRisorsa) = Postazione
                If NomeCampoStart <> "" Then DR(NomeCampoStart) = DataInizio
                If NomeCampoEnd <> "" Then DR(NomeCampoEnd) = DataFine
                If NomeCampoTuttoIlGiorno <> "" Then DR(NomeCampoTuttoIlGiorno) = bTuttoIlGiorno
                ' Every Lua script under the key receives the same table and row through its
                ' "tableview" and "datarow" globals. A failing script shows an error, and the loop
                ' goes on to the next one.
                For Each SCR In MMain.NT.Sistema.IndiceScriptLUA(Tabella.NomeTabella & "-" & 17)
                    CType(SCR.Script.Globals("tableview"), CLUA.TableView).Tabella = Tabella
                    CType(SCR.Script.Globals("datarow"), CLUA.DataRow).Riga = DR
                    CType(SCR.Script.Globals("datarow"), CLUA.DataRow).tablename = Tabella.NomeTabella
                    If Not MMain.LUA.Esegui(SCR, MMain.Errore, True) Then
                        MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                    End If
                Next
            End If

            ' The update runs even if a script reported an error, because failures are only
            ' displayed.
            If Not MMain.NT.Sistema.EseguiSQL(NextId, MMain.Errore, "232", False) Then
                MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
            End If

            ' Sync errors are ignored so they cannot interrupt the post-update scripts that
            ' follow.
            If Not IsNothing(MMain.NT.Sistema) AndAlso MMain.NT.Sistema.Cloud Then
                Try : MMain.DB.DASINCRONIZZARE = True : MMain.FM.SincronizzaSilenzioso()
                Catch ex As Exception
                End Try
            End If

            If MMain.NT.Sistema.IndiceScript.ContainsKey(CTabella1.NomeTabella & "-" & 18) Then
                ' The row is reloaded after the update, so suffix 18 scripts see the saved values,
                ' not the edited DataRowView.
                Dim DT As DataTable = MMain.NT.Sistema.Tabella("SELECT * FROM " & _VoceMenu.Modulo.TabellaDB.NomeTabella & " WHERE gguid='" & NT.CONVAP(GGUID) & "'")
                If DT.Rows.Count > 0 Then
                    MyRiga = DT.Rows(0)

                    If MMain.NT.Sistema.IndiceScript(CTabella1.NomeTabella & "-" & 18).Execute(MMain.FM, MMain.NT, MMain.DB, Tabella, MyRiga, MMain.Errore) = False Then
                        MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                    End If
                End If
            End If

            If MMain.NT.Sistema.IndiceScriptLUA.ContainsKey(Tabella.NomeTabella & "-" & 18) Then
                Dim DT As DataTable = MMain.NT.Sistema.Tabella("SELECT * FROM " & _VoceMenu.Modulo.TabellaDB.NomeTabella & " WHERE gguid='" & NT.CONVAP(GGUID) & "'")
                If DT.Rows.Count > 0 Then
                    MyRiga = DT.Rows(0)
                    For Each SCR In MMain.NT.Sistema.IndiceScriptLUA(Tabella.NomeTabella & "-" & 18)
                        CType(SCR.Script.Globals("tableview"), CLUA.TableView).Tabella = Tabella
                        CType(SCR.Script.Globals("datarow"), CLUA.DataRow).Riga = MyRiga
                        CType(SCR.Script.Globals("datarow"), CLUA.DataRow).tablename = Tabella.NomeTabella
                        If Not MMain.LUA.Esegui(SCR, MMain.Errore, True) Then
                            MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                        End If
                    Next
                End If
            End If

        Catch ex As Exception
            MMain.FM.VisualizzaErrore(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Replaces the scheduler's built-in edit form with the application's detail form by setting
    ''' e.Handled. An entry with no row is treated as new. An existing entry opens by its gguid.
    ''' </summary>
    Private Sub schedulerControl_EditAppointmentFormShowing(ByVal sender As Object, ByVal e As DevExpress.XtraScheduler.AppointmentFormEventArgs)
        Try
            Dim Oggetto As DataRowView = e.Appointment.GetRow(SchedulerStorage1)
            If IsNothing(Oggetto) Then
                ' When the table's descriptor reports RecordDerivativi, no record is created from
                ' the calendar, and the built-in form is suppressed as well.
                If MMain.DB.CreaCTabellaDB(MMain.NT.Sistema, _VoceMenu.Modulo.NomeTabella).RecordDerivativi Then
                    e.Handled = True : Exit Sub
                End If

                Dim NomeCampoStart As String = SchedulerStorage1.Appointments.Mappings.Start
                Dim NomeCampoEnd As String = SchedulerStorage1.Appointments.Mappings.End

                Dim Det As IDettaglio = MMain.FM.AggiungiDettaglio(schedulerControl1, "", _VoceMenu.Modulo, _PaginaTAB, e, MMain.Errore)
                If Not IsNothing(Det) Then

                    ' Each slot time is written to the field value and to its control when one
                    ' exists. CambioValoreCampo then lets the form react as if the user had typed
                    ' it.
                    If Det.ElencoCampi.ContainsKey(NomeCampoStart) Then
                        Det.ElencoCampi(NomeCampoStart)(True) = e.Appointment.Start
                        If Not IsNothing(Det.ElencoCampi(NomeCampoStart).Controllo) Then Det.ElencoCampi(NomeCampoStart).Controllo(True) = e.Appointment.Start
                        Det.CambioValoreCampo(Det.ElencoCampi(NomeCampoStart))
                    End If

                    If Det.ElencoCampi.ContainsKey(NomeCampoEnd) Then
                        Det.ElencoCampi(NomeCampoEnd)(True) = e.Appointment.End
                        If Not IsNothing(Det.ElencoCampi(NomeCampoEnd).Controllo) Then Det.ElencoCampi(NomeCampoEnd).Controllo(True) = e.Appointment.End
                        Det.CambioValoreCampo(Det.ElencoCampi(NomeCampoEnd))
                    End If

                    ' The clicked resource is copied only for a detail that has no gguid yet,
                    ' meaning a record not yet saved.
                    If Not IsNothing(Det.ControlloUTA) And Det.GGUID = "" Then
                        Det.ControlloUTA.ValoreCampo = e.Appointment.ResourceId.ToString
                    End If


                End If
            Else
                Dim MyRiga As DataRow = Oggetto.Row
                MMain.FM.AggiungiDettaglio(schedulerControl1, MyRiga("gguid"), _VoceMenu.Modulo, _PaginaTAB, Nothing, MMain.Errore)
            End If
            e.Handled = True

        Catch ex As Exception
            e.Handled = True
            MMain.FM.VisualizzaErrore(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Adds one work interval for each Orari entry that matches the queried day. Several entries on
    ''' the same day give several intervals, and a day with none gets no work time. For example, {1,
    ''' 08:30, 12:30} marks Monday 08:30–12:30. Any error, including Orari being Nothing, leaves the
    ''' day's work times as they were.
    ''' </summary>
    Private Sub schedulerControl_QueryWorkTime(ByVal sender As Object, ByVal e As DevExpress.XtraScheduler.QueryWorkTimeEventArgs)
        Try
            'Controllo dell'orario di lavoro settimanale
            Dim dal As DateTime = e.Interval.Start
            ' DayOfWeek counts from Sunday = 0, so Orari day numbers must use that numbering.
            Dim NewD As Integer = dal.DayOfWeek

            For Each Orario In Orari
                If Orario(0) = NewD Then
                    Dim Item As New DevExpress.XtraScheduler.TimeOfDayInterval
                    Dim OraStart As DateTime = Orario(1)
                    Dim OraEnd As DateTime = Orario(2)
                    Item.Start = New TimeSpan(OraStart.Hour, OraStart.Minute, OraStart.Second)
                    Item.End = New TimeSpan(OraEnd.Hour, OraEnd.Minute, OraEnd.Second)
                    e.WorkTimes.Add(Item)
                End If
            Next
        Catch ex As Exception
        End Try
    End Sub

    Private Sub schedulerControl_PopupMenuShowing(ByVal sender As Object, ByVal e As DevExpress.XtraScheduler.PopupMenuShowingEventArgs)
        ' Removing every item means the scheduler shows no right-click menu of its own.
        e.Menu.Items.Clear()
    End Sub

    Private Sub SimpleButton3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Map modules recenter the map. All other modules go to the first tab with the table
        ' visible.
        If TipoModulo = CDati.TipoModulo.Mappa Then CentraMappa() Else XtraTabControl1.SelectedTabPage = XtraTabPage1 : VisualizzaTabella = True
    End Sub

    ''' <summary>
    ''' Behaviour depends on the module type: a map shows the first tab without the table and
    ''' recenters it, a gallery switches to the fourth tab, and an agenda opens a menu of calendar
    ''' views.
    ''' </summary>
    Private Sub SimpleButton4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        MMain.FM.ToolTipController1.HideHint()
        If _VoceMenu.Modulo.TipoModulo = CDati.TipoModulo.Mappa Then
            XtraTabControl1.SelectedTabPage = XtraTabPage1
            VisualizzaTabella = False
            XtraTabControl1.Refresh()
            CentraMappa()
        ElseIf _VoceMenu.Modulo.TipoModulo = CDati.TipoModulo.Galleria Then
            XtraTabControl1.SelectedTabPage = XtraTabPage4
            VisualizzaTabella = False
        ElseIf _VoceMenu.Modulo.TipoModulo = CDati.TipoModulo.Agenda Then
            MMain.FM.ResettaPopMenu()
            ' Each view entry carries a key string ("GIORNO", "5GIORNI", "7GIORNI", "30GIORNI",
            ' "TIMELINE"), and all of them route their clicks to PremoBottonePOP.
            AddHandler MMain.FM.AggiungiVocePopMenu(NT.TR("CALENDARDAY"), New Object() {"GIORNO"}, My.Resources.Resources.calendar321, True).ItemClick, AddressOf PremoBottonePOP
            AddHandler MMain.FM.AggiungiVocePopMenu(NT.TR("CALENDARWEEKWORK"), New Object() {"5GIORNI"}, My.Resources.Resources.calendar325, True).ItemClick, AddressOf PremoBottonePOP
            AddHandler MMain.FM.AggiungiVocePopMenu(NT.TR("CALENDARWEEK"), New Object() {"7GIORNI"}, My.Resources.Resources.calendar327, True).ItemClick, AddressOf PremoBottonePOP
            AddHandler MMain.FM.AggiungiVocePopMenu(NT.TR("CALENDARMONTH"), New Object() {"30GIORNI"}, My.Resources.Resources.calendar3231, True).ItemClick, AddressOf PremoBottonePOP
            AddHandler MMain.FM.AggiungiVocePopMenu(NT.TR("TIMELINE"), New Object() {"TIMELINE"}, My.Resources.Resources.calendar32t, True).ItemClick, AddressOf PremoBottonePOP
            ' The popup is shown only if some entries were collected.
            If MMain.FM.BottoniMenuPop.Count > 0 Then
                MMain.FM.PM.AddItems(MMain.FM.BottoniMenuPop.ToArray)
                ' The menu opens at the button's left edge, 5 pixels below its bottom, in screen
                ' coordinates.
                Dim PuntoStampaMenu As Point = SimpleButton4.PointToScreen(New Point(0, SimpleButton4.Height + 5))
                MMain.FM.PM.ShowPopup(PuntoStampaMenu)
            End If
        End If
    End Sub
#End Region

End Class
