' Keeps the calendar view in step with the module's table and drives the view-switch buttons.
' Dragging or resizing an appointment writes its new start, end, all-day flag and resource
' straight to the database with a built UPDATE. VB.Net and Lua script hooks run before and after
' that write. Opening an appointment either opens the detail form of its row or starts a new
' record prefilled from the clicked slot. Work hours come from the Orari list for each weekday,
' and the scheduler's context menu is emptied.
Imports System.IO.Path
Imports Microsoft.VisualBasic.FileIO.FileSystem
Imports System.Data
Imports System.Security.Cryptography
Imports System.Data.SqlClient
Imports DevExpress.XtraEditors
Imports DevExpress.XtraVerticalGrid.Rows
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.LookAndFeel
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraVerticalGrid.Events
Imports DevExpress.XtraVerticalGrid
Imports DevExpress.XtraBars
Imports DevExpress.XtraScheduler
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraReports.UI
Imports DevExpress.XtraGrid.Views.Tile
Imports DevExpress.XtraGrid.Views.Card
Imports DevExpress.Spreadsheet.Extensions
Partial Friend Class CAnagrafica
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Drop and resize both pass the edited appointment's values to ModificaAppuntamento, so how a
    ''' moved appointment is saved is decided in one place.
    ''' </summary>
    Private Sub schedulerControl_AppointmentDrop(sender As Object, e As DevExpress.XtraScheduler.AppointmentDragEventArgs)
        ModificaAppuntamento(e.EditedAppointment.GetRow(SchedulerStorage1), e.EditedAppointment.Start, e.EditedAppointment.End, e.EditedAppointment.AllDay, e.EditedAppointment.ResourceId)
    End Sub

    Private Sub schedulerControl_AppointmentResized(sender As Object, e As DevExpress.XtraScheduler.AppointmentResizeEventArgs)
        ModificaAppuntamento(e.EditedAppointment.GetRow(SchedulerStorage1), e.EditedAppointment.Start, e.EditedAppointment.End, e.EditedAppointment.AllDay, e.EditedAppointment.ResourceId)
    End Sub

    ''' <summary>
    ''' Steps run in a fixed order: VB before-script, build the SQL, Lua before-scripts on an edited
    ''' copy of the row, run the UPDATE, cloud sync, then after-scripts on the row re-read from the
    ''' database.
    ''' </summary>
    Private Sub ModificaAppuntamento(Oggetto As DataRowView, DataInizio As DateTime, DataFine As DateTime, TuttoIlGiorno As Boolean, Postazione As Object)

        Try
            ' Appointments with no bound data row are ignored and nothing is saved.
            If IsNothing(Oggetto) Then Exit Sub
            Dim R As DataRow = Oggetto.Row
            Dim gguid As String = R("gguid")

            ' TGD is the all-day value written both into the SQL and into the copy row handed to
            ' the Lua scripts.
            Dim TGD As Integer = NT.CONVBO(TuttoIlGiorno)

            'SCRIPT LUA BEFORE QUERY e Script VB.Net
            If NT.Sistema.IndiceScript.ContainsKey(CTabella1.NomeTabella & "-" & CType(MScript.CScript.Tipo.MODIFICARECORDCALENDARIO, Integer)) Then
                Dim SC As Object = NT.Sistema.IndiceScript(CTabella1.NomeTabella & "-" & CType(MScript.CScript.Tipo.MODIFICARECORDCALENDARIO, Integer))
                ' A failing before-script only shows its error; the update still goes ahead.
                If SC.Execute(FM, NT, DB, Tabella, R, Errore) = False Then FM.VisualizzaErrore(Errore.MessaggioErrore)
            End If

            ' Column names come from the storage mappings, so the UPDATE targets whichever columns
            ' the scheduler is bound to; an empty mapping leaves that column out.
            Dim INIZIOFIELD As String = SchedulerStorage1.Appointments.Mappings.Start
            Dim FINEFIELD As String = SchedulerStorage1.Appointments.Mappings.End
            Dim PostazioneFIELD As String = SchedulerStorage1.Appointments.Mappings.ResourceId
            Dim TUTTOIGIORNOFIELD As String = SchedulerStorage1.Appointments.Mappings.AllDay

            ' An appointment with no resource leaves the resource column untouched, both in the
            ' SQL and in the Lua copy row.
            If TypeOf Postazione Is EmptyResourceId Then PostazioneFIELD = ""

            ' tid and ut are always set, and each mapped column is appended with a trailing comma.
            Dim SQL As String = "UPDATE " + _VoceMenu.Modulo.TabellaDB.NomeTabella + " SET tid=" + CStr(NT.TidToNum(NT.ORA)) + ",ut='" + NT.CONVAP(NT.Sistema.NomeUtente) + "',"
            If INIZIOFIELD <> "" Then SQL += "[" + INIZIOFIELD + "]=" + NT.NDATASQL(DataInizio, NT.Sistema.TipoDB) + ","
            If FINEFIELD <> "" Then SQL += "[" + FINEFIELD + "]=" + NT.NDATASQL(DataFine, NT.Sistema.TipoDB) + ","
            If PostazioneFIELD <> "" Then SQL += "[" + PostazioneFIELD + "]='" + NT.CONVAP(Postazione) + "',"
            If TUTTOIGIORNOFIELD <> "" Then SQL += "[" + TUTTOIGIORNOFIELD + "]=" + CStr(TGD) + ","

            ' Drops the last trailing comma, e.g. "...ut='x',[Start]=...," becomes
            ' "...ut='x',[Start]=...". The tid/ut part always ends in a comma, so there is always
            ' one to drop.
            SQL = Mid(SQL, 1, Len(SQL) - 1)
            SQL += " WHERE gguid='" + NT.CONVAP(gguid) + "'"

            'SCRIPT LUA
            If NT.Sistema.IndiceScriptLUA.ContainsKey(Tabella.NomeTabella & "-" & CStr(CLUA.CScriptLUA.Tipo.MODIFICARECORDCALENDARIO)) Then
                ' NewRow gives a row that is not added to the table, so the Lua scripts see the
                ' new values without the bound row R being changed before the SQL runs.
                Dim R2 = Tabella.TabellaDati.NewRow
                R2.ItemArray = R.ItemArray.Clone
                If PostazioneFIELD <> "" Then R2(PostazioneFIELD) = Postazione
                If INIZIOFIELD <> "" Then R2(INIZIOFIELD) = DataInizio
                If FINEFIELD <> "" Then R2(FINEFIELD) = DataFine
                If TUTTOIGIORNOFIELD <> "" Then R2(TUTTOIGIORNOFIELD) = TGD

                Try
                    ' Each registered script gets its tableview and datarow globals set before it
                    ' runs. A failing script shows its error and the loop moves on to the next
                    ' one.
                    For Each Script As CLUA.CScriptLUA In NT.Sistema.IndiceScriptLUA(Tabella.NomeTabella & "-" & CStr(CLUA.CScriptLUA.Tipo.MODIFICARECORDCALENDARIO))
                        CType(Script.Script.Globals("tableview"), CLUA.TableView).Tabella = Tabella
                        CType(Script.Script.Globals("datarow"), CLUA.DataRow).Riga = R2
                        CType(Script.Script.Globals("datarow"), CLUA.DataRow).tablename = Tabella.NomeTabella
                        If Not LUA.Esegui(Script, Errore, True) Then FM.VisualizzaErrore(Errore.MessaggioErrore)
                    Next
                Finally

                End Try
            End If

            ' The UPDATE runs whatever the before-hooks returned; a failure is only shown to the
            ' user.
            If Not NT.Sistema.EseguiSQL(SQL, Errore, "232", False) Then FM.VisualizzaErrore(Errore.MessaggioErrore)

            'SINCRONIZZA CLOUD
            If Not IsNothing(NT.Sistema) AndAlso NT.Sistema.Cloud Then
                Try
                    DB.DASINCRONIZZARE = True
                    FM.SincronizzaSilenzioso()

                Catch ex As Exception

                End Try
            End If

            ' After-hooks re-read the row by gguid, so they see the stored values, including the
            ' tid and ut just written. If the row is gone, the hook is skipped.
            If NT.Sistema.IndiceScript.ContainsKey(CTabella1.NomeTabella & "-" & CType(MScript.CScript.Tipo.DOPOMODIFICARECORDCALENDARIO, Integer)) Then
                Dim TB As DataTable = NT.Sistema.Tabella("SELECT * FROM " & _VoceMenu.Modulo.TabellaDB.NomeTabella & " WHERE gguid='" & NT.CONVAP(gguid) & "'")
                If TB.Rows.Count > 0 Then
                    R = TB.Rows(0)
                    Dim SC As Object = NT.Sistema.IndiceScript(CTabella1.NomeTabella & "-" & CType(MScript.CScript.Tipo.DOPOMODIFICARECORDCALENDARIO, Integer))
                    If SC.Execute(FM, NT, DB, Tabella, R, Errore) = False Then FM.VisualizzaErrore(Errore.MessaggioErrore)
                End If
            End If

            ' The after Lua scripts get this freshly read row, unlike the before scripts, which
            ' got the edited copy.
            If NT.Sistema.IndiceScriptLUA.ContainsKey(Tabella.NomeTabella & "-" & CStr(CLUA.CScriptLUA.Tipo.DOPOMODIFICARECORDCALENDARIO)) Then
                Dim TB As DataTable = NT.Sistema.Tabella("SELECT * FROM " & _VoceMenu.Modulo.TabellaDB.NomeTabella & " WHERE gguid='" & NT.CONVAP(gguid) & "'")
                If TB.Rows.Count > 0 Then
                    R = TB.Rows(0)
                    Try
                        For Each Script As CLUA.CScriptLUA In NT.Sistema.IndiceScriptLUA(Tabella.NomeTabella & "-" & CStr(CLUA.CScriptLUA.Tipo.DOPOMODIFICARECORDCALENDARIO))
                            CType(Script.Script.Globals("tableview"), CLUA.TableView).Tabella = Tabella
                            CType(Script.Script.Globals("datarow"), CLUA.DataRow).Riga = R
                            CType(Script.Script.Globals("datarow"), CLUA.DataRow).tablename = Tabella.NomeTabella
                            If Not LUA.Esegui(Script, Errore, True) Then FM.VisualizzaErrore(Errore.MessaggioErrore)
                        Next
                    Finally

                    End Try
                End If
            End If

        Catch ex As Exception
            ' Any other exception in the sequence only has its message shown; the steps after it
            ' are not run.
            FM.VisualizzaErrore(ex.Message)
        End Try


    End Sub

    ''' <summary>
    ''' Replaces the built-in appointment form by setting e.Handled after opening the module's own
    ''' detail form. If an exception comes first, the flag stays unset and the exception is
    ''' swallowed.
    ''' </summary>
    Private Sub schedulerControl_EditAppointmentFormShowing(sender As Object, e As AppointmentFormEventArgs)

        Try
            Dim Oggetto As DataRowView
            Oggetto = e.Appointment.GetRow(SchedulerStorage1)

            If IsNothing(Oggetto) Then
                ' A new appointment opens a detail form only when the module's table is not set
                ' for derived records; otherwise nothing opens, but the event is still marked
                ' handled.
                If Not DB.CreaCTabellaDB(NT.Sistema, _VoceMenu.Modulo.NomeTabella).RecordDerivativi Then
                    Dim F As IDettaglio = FM.AggiungiDettaglio(schedulerControl1, "", _VoceMenu.Modulo, _PaginaTAB, e, Errore)
                    If Not IsNothing(F) Then
                        If F.ElencoCampi.ContainsKey(SchedulerStorage1.Appointments.Mappings.Start) Then
                            ' Start and end are prefilled only when the form has a field with the
                            ' mapped column name. The field value is set, then the control value
                            ' if there is one, then CambioValoreCampo runs the form's change
                            ' logic.
                            F.ElencoCampi(SchedulerStorage1.Appointments.Mappings.Start)(True) = e.Appointment.Start
                            If Not IsNothing(F.ElencoCampi(SchedulerStorage1.Appointments.Mappings.Start).Controllo) Then
                                F.ElencoCampi(SchedulerStorage1.Appointments.Mappings.Start).Controllo(True) = e.Appointment.Start
                            End If
                            F.CambioValoreCampo(F.ElencoCampi(SchedulerStorage1.Appointments.Mappings.Start))
                        End If
                        If F.ElencoCampi.ContainsKey(SchedulerStorage1.Appointments.Mappings.End) Then
                            F.ElencoCampi(SchedulerStorage1.Appointments.Mappings.End)(True) = e.Appointment.End
                            If Not IsNothing(F.ElencoCampi(SchedulerStorage1.Appointments.Mappings.End).Controllo) Then
                                F.ElencoCampi(SchedulerStorage1.Appointments.Mappings.End).Controllo(True) = e.Appointment.End
                            End If
                            F.CambioValoreCampo(F.ElencoCampi(SchedulerStorage1.Appointments.Mappings.End))
                        End If

                        ' The resource is copied only into a form with an empty GGUID, that is a
                        ' new record.
                        If Not IsNothing(F.ControlloUTA) And F.GGUID = "" Then
                            F.ControlloUTA.ValoreCampo = e.Appointment.ResourceId.ToString
                        End If
                    End If

                End If

            Else
                ' An existing row opens its detail form by gguid, with no event arguments to
                ' prefill from.
                FM.AggiungiDettaglio(schedulerControl1, Oggetto.Row("gguid"), _VoceMenu.Modulo, _PaginaTAB, Nothing, Errore)
            End If

            e.Handled = True
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Each Orari entry holds a weekday number compared with DayOfWeek (Sunday is 0) plus two dates
    ''' whose time parts bound a work interval. Several entries for one day add several intervals.
    ''' For example, a Monday interval gives giorno 1, and entries {1, 09:00, 13:00} and {1, 14:00,
    ''' 18:00} add 09:00–13:00 and 14:00–18:00. An error stops the remaining entries silently.
    ''' </summary>
    Private Sub schedulerControl_QueryWorkTime(sender As Object, e As QueryWorkTimeEventArgs)
        Try
            Dim Data As Date = e.Interval.Start
            Dim giorno As Integer = Data.DayOfWeek
            For Each L() As Object In Orari
                If L(0) = giorno Then
                    Dim C As New DevExpress.XtraScheduler.TimeOfDayInterval
                    Dim dataini As Date = L(1)
                    Dim datafine As Date = L(2)

                    C.Start = New System.TimeSpan(dataini.Hour, dataini.Minute, dataini.Second)
                    C.End = New System.TimeSpan(datafine.Hour, datafine.Minute, datafine.Second)

                    e.WorkTimes.Add(C)
                End If
            Next

        Catch ex As Exception

        End Try

    End Sub

    Private Sub schedulerControl_PopupMenuShowing(sender As Object, e As DevExpress.XtraScheduler.PopupMenuShowingEventArgs)
        ' Removing every item means the scheduler's own context menu never offers commands.
        e.Menu.Items.Clear()
    End Sub

    ''' <summary>
    ''' In a map module this button recentres the map instead of showing the table.
    ''' </summary>
    Private Sub SimpleButton3_Click(sender As System.Object, e As System.EventArgs)
        If TipoModulo = CDati.TipoModulo.Mappa Then
            CentraMappa()
            Exit Sub
        End If
        XtraTabControl1.SelectedTabPage = XtraTabPage1
        VisualizzaTabella = True
    End Sub

    Private Sub SimpleButton4_Click(sender As System.Object, e As System.EventArgs)

        ' Hides any tooltip hint still showing before the view changes.
        FM.ToolTipController1.HideHint()

        ' Map: shows the first page with the table hidden and refreshes the tab control before
        ' centring the map. Gallery: shows the fourth page. Other module types do nothing.
        If _VoceMenu.Modulo.TipoModulo = CDati.TipoModulo.Mappa Then
            XtraTabControl1.SelectedTabPage = XtraTabPage1
            VisualizzaTabella = False
            XtraTabControl1.Refresh()
            CentraMappa()
            Exit Sub
        ElseIf _VoceMenu.Modulo.TipoModulo = CDati.TipoModulo.Galleria Then
            XtraTabControl1.SelectedTabPage = XtraTabPage4
            VisualizzaTabella = False
        ElseIf _VoceMenu.Modulo.TipoModulo = CDati.TipoModulo.Agenda Then
            ' The popup is rebuilt on every click: reset, then five view options tagged GIORNO,
            ' 5GIORNI, 7GIORNI, 30GIORNI and TIMELINE, each routed to PremoBottonePOP.
            FM.ResettaPopMenu()
            AddHandler FM.AggiungiVocePopMenu(NT.TR("CALENDARDAY"), {"GIORNO"}, My.Resources.Resources.calendar321, True).ItemClick, AddressOf PremoBottonePOP
            AddHandler FM.AggiungiVocePopMenu(NT.TR("CALENDARWEEKWORK"), {"5GIORNI"}, My.Resources.Resources.calendar325, True).ItemClick, AddressOf PremoBottonePOP
            AddHandler FM.AggiungiVocePopMenu(NT.TR("CALENDARWEEK"), {"7GIORNI"}, My.Resources.Resources.calendar327, True).ItemClick, AddressOf PremoBottonePOP
            AddHandler FM.AggiungiVocePopMenu(NT.TR("CALENDARMONTH"), {"30GIORNI"}, My.Resources.Resources.calendar3231, True).ItemClick, AddressOf PremoBottonePOP
            AddHandler FM.AggiungiVocePopMenu(NT.TR("TIMELINE"), {"TIMELINE"}, My.Resources.Resources.calendar32t, True).ItemClick, AddressOf PremoBottonePOP

            ' The popup opens only when it has items, placed at the button's left edge 5 pixels
            ' below its bottom.
            If FM.BottoniMenuPop.Count > 0 Then
                FM.PM.AddItems(FM.BottoniMenuPop.ToArray)
                Dim P As Point = SimpleButton4.PointToScreen(New Point(0, SimpleButton4.Height + 5))
                FM.PM.ShowPopup(P)
            End If
        End If

    End Sub

End Class
