' Stand-in for DevExpress (can't be had here): XtraScheduler, only what Zenrerex calls. The scheduler is a
' list of the appointments (rows of the storage's DataSource, read through its mappings) in the day, week,
' month or timeline around the current date, next to a calendar to move the date.
Imports System.ComponentModel
Imports DevExpress.XtraScheduler.Drawing

Namespace DevExpress.XtraScheduler

    Public Enum SchedulerViewType
        Day = 0
        Week = 1
        Month = 2
        Timeline = 3
        WorkWeek = 4
    End Enum
    Public Enum SchedulerGroupType
        None = 0
        [Date] = 1
        Resource = 2
    End Enum
    Public Enum UsedAppointmentType
        None = 0
        Recurring = 1
        NonRecurring = 2
        All = 3
        Custom = 4
    End Enum
    <Flags> Public Enum WeekDays
        Sunday = 1
        Monday = 2
        Tuesday = 4
        Wednesday = 8
        Thursday = 16
        Friday = 32
        Saturday = 64
    End Enum

    ''' <summary>Resource id of an appointment that has none.</summary>
    Public Class EmptyResourceId
        Public Overrides Function ToString() As String
            Return ""
        End Function
    End Class

    Public Class AppointmentMappingInfo
        Public Property Start As String = ""
        Public Property [End] As String = ""
        Public Property Subject As String = ""
        Public Property Description As String = ""
        Public Property AllDay As String = ""
        Public Property ResourceId As String = ""
        Public Property Label As String = ""
    End Class

    Public Class AppointmentLabel
        Public Property Id As Object
        Public Property DisplayName As String
        Public Property Color As Color = Color.LightSteelBlue
    End Class
    Public Class AppointmentLabelCollection
        Inherits List(Of AppointmentLabel)
        Public Function CreateNewLabel(id As Object, nome As String) As AppointmentLabel
            Return New AppointmentLabel With {.Id = id, .DisplayName = nome}
        End Function
    End Class

    Public Class AppointmentStorage
        Public Property DataSource As Object
        Public ReadOnly Property Mappings As New AppointmentMappingInfo
        Public ReadOnly Property Labels As New AppointmentLabelCollection
    End Class

    Public Class Resource
        Public Property Id As Object
        Public Property Caption As String = ""
        Public Property Color As Color
        Public Sub SetColor(c As Color)
            Color = c
        End Sub
    End Class

    ''' <summary>One appointment: a data row read through the mappings.</summary>
    Public Class Appointment
        Friend Riga As DataRowView
        Public Property Start As Date
        Public Property [End] As Date
        Public Property AllDay As Boolean
        Public Property Subject As String = ""
        Public Property Description As String = ""
        Public Property ResourceId As Object = New EmptyResourceId
        Public Property LabelKey As Object
        ''' <summary>
        ''' The storage argument is ignored here; the row returned is always the DataRowView stored
        ''' when the appointment list was built.
        ''' </summary>
        Public Function GetRow(storage As SchedulerStorage) As Object
            Return Riga
        End Function
    End Class

    Public Class SchedulerStorage
        Inherits Component
        Public ReadOnly Property Appointments As New AppointmentStorage
        Public ReadOnly Property Resources As New List(Of Resource)
        Friend Event Aggiornato As EventHandler
        Public Function CreateResource(id As Object) As Resource
            Return New Resource With {.Id = id}
        End Function
        Public Sub RefreshData()
            RaiseEvent Aggiornato(Me, EventArgs.Empty)
        End Sub

        ''' <summary>The appointments of the DataSource's rows (rows without a valid start are skipped).</summary>
        Friend Function Elenco() As List(Of Appointment)
            Dim l As New List(Of Appointment)
            Dim vista As DataView = If(TypeOf Appointments.DataSource Is DataTable, CType(Appointments.DataSource, DataTable).DefaultView, TryCast(Appointments.DataSource, DataView))
            If vista Is Nothing Then Return l
            Dim m = Appointments.Mappings, t = vista.Table
            Dim leggi = Function(r As DataRowView, c As String) As Object
                            Return If(c <> "" AndAlso t.Columns.Contains(c) AndAlso Not IsDBNull(r(c)), r(c), Nothing)
                        End Function
            For Each r As DataRowView In vista
                Dim s = leggi(r, m.Start)
                If Not TypeOf s Is Date Then Continue For
                Dim a As New Appointment With {.Riga = r, .Start = CDate(s), .Subject = Convert.ToString(leggi(r, m.Subject)), .Description = Convert.ToString(leggi(r, m.Description)), .LabelKey = leggi(r, m.Label)}
                Dim f = leggi(r, m.End)
                a.End = If(TypeOf f Is Date, CDate(f), a.Start.AddHours(1))
                Dim ad = leggi(r, m.AllDay)
                a.AllDay = ad IsNot Nothing AndAlso Convert.ToBoolean(ad)
                Dim res = leggi(r, m.ResourceId)
                If res IsNot Nothing Then a.ResourceId = res
                l.Add(a)
            Next
            Return l
        End Function
    End Class

    Public Class TimeOfDayInterval
        Public Property Start As TimeSpan
        Public Property [End] As TimeSpan
    End Class
    Public Class TimeInterval
        Public Property Start As Date
        Public Property [End] As Date
    End Class

    Public Class AppointmentFormEventArgs
        Inherits EventArgs
        Public ReadOnly Property Appointment As Appointment
        Public Property Handled As Boolean
        Public Sub New(a As Appointment)
            Appointment = a
        End Sub
    End Class
    Public Class AppointmentOperationEventArgs
        Inherits EventArgs
        Public ReadOnly Property Appointment As Appointment
        Public Property Allow As Boolean = True
        Public Sub New(a As Appointment)
            Appointment = a
        End Sub
    End Class
    Public Class AppointmentDragEventArgs
        Inherits EventArgs
        Public Property EditedAppointment As Appointment
        Public Property SourceAppointment As Appointment
    End Class
    Public Class AppointmentResizeEventArgs
        Inherits EventArgs
        Public Property EditedAppointment As Appointment
        Public Property SourceAppointment As Appointment
    End Class
    Public Class QueryWorkTimeEventArgs
        Inherits EventArgs
        Public ReadOnly Property Interval As New TimeInterval
        Public ReadOnly Property WorkTimes As New List(Of TimeOfDayInterval)
    End Class
    Public Class PopupMenuShowingEventArgs
        Inherits EventArgs
        Public Property Menu As New ContextMenuStrip
    End Class
    Public Class CustomDrawObjectEventArgs
        Inherits EventArgs
        Public Property Handled As Boolean
    End Class
    Public Class AppointmentViewInfoCustomizingEventArgs
        Inherits EventArgs
        Public ReadOnly Property ViewInfo As AppointmentViewInfo
        Public Sub New(v As AppointmentViewInfo)
            ViewInfo = v
        End Sub
    End Class

    Public Class SchedulerOptionsCustomization
        Public Property AllowAppointmentEdit As UsedAppointmentType = UsedAppointmentType.All
        Public Property AllowAppointmentCreate As UsedAppointmentType = UsedAppointmentType.All
        Public Property AllowAppointmentDelete As UsedAppointmentType = UsedAppointmentType.All
    End Class
    Public Class TimeRuler
        Public Property TimeZoneId As String = ""
    End Class
    Public Class DayView
        Public Property ShowAllDayArea As Boolean = True
        Public ReadOnly Property TimeRulers As New List(Of TimeRuler) From {New TimeRuler}
    End Class
    Public Class SchedulerState
        Public ReadOnly Property IsDataRefreshAllowed As Boolean = True
    End Class
    Public Class SchedulerServices
        Public ReadOnly Property SchedulerState As New SchedulerState
    End Class
    Public Class SchedulerViewInfo
        Friend Owner As SchedulerControl
        ''' <summary>
        ''' The second argument is ignored; the hit test only checks whether the point falls on a
        ''' list row.
        ''' </summary>
        Public Function CalcHitInfo(p As Point, soloAppuntamenti As Boolean) As SchedulerHitInfo
            Return Owner.Colpito(p)
        End Function
    End Class
    Public Class SchedulerViewBase
        Public ReadOnly Property ViewInfo As New SchedulerViewInfo
    End Class

    ''' <summary>Calendar that moves the scheduler it is tied to.</summary>
    Public Class DateNavigator
        Inherits MonthCalendar
        Public Property SchedulerControl As SchedulerControl
        Protected Overrides Sub OnDateSelected(e As DateRangeEventArgs)
            MyBase.OnDateSelected(e)
            If SchedulerControl IsNot Nothing Then SchedulerControl.GoToDate(e.Start)
        End Sub
    End Class

    Public Class SchedulerControl
        Inherits Control
        Implements ISupportInitialize

        Private ReadOnly Calendario As New MonthCalendar With {.Dock = DockStyle.Left, .MaxSelectionCount = 1}
        Private ReadOnly Lista As New ListView With {.Dock = DockStyle.Fill, .View = View.Details, .FullRowSelect = True, .HideSelection = False}
        Private _Storage As SchedulerStorage
        Private _Tipo As SchedulerViewType = SchedulerViewType.Day
        Private Data As Date = Date.Today

        Public ReadOnly Property ActiveView As New SchedulerViewBase
        Public ReadOnly Property DayView As New DayView
        Public ReadOnly Property OptionsCustomization As New SchedulerOptionsCustomization
        Public ReadOnly Property Services As New SchedulerServices
        Public ReadOnly Property LookAndFeel As New DevExpress.LookAndFeel.UserLookAndFeel
        Public ReadOnly Property WorkDays As New List(Of WeekDays)
        Public Property GroupType As SchedulerGroupType

        Public Event EditAppointmentFormShowing(sender As Object, e As AppointmentFormEventArgs)
        Public Event AllowAppointmentDelete(sender As Object, e As AppointmentOperationEventArgs)
        Public Event AppointmentDrop(sender As Object, e As AppointmentDragEventArgs)
        Public Event AppointmentResized(sender As Object, e As AppointmentResizeEventArgs)
        ''' <summary>
        ''' This stub never raises QueryWorkTime, AppointmentDrop, AppointmentResized or
        ''' CustomDrawAppointment, because it has no time grid, dragging, resizing or custom
        ''' drawing; in DevExpress they fire during drawing and editing.
        ''' </summary>
        Public Event QueryWorkTime(sender As Object, e As QueryWorkTimeEventArgs)
        Public Event PopupMenuShowing(sender As Object, e As PopupMenuShowingEventArgs)
        Public Event CustomDrawAppointment(sender As Object, e As CustomDrawObjectEventArgs)
        Public Event AppointmentViewInfoCustomizing(sender As Object, e As AppointmentViewInfoCustomizingEventArgs)

        Public Sub New()
            ActiveView.ViewInfo.Owner = Me
            Lista.Columns.Add("", 140) : Lista.Columns.Add("", 140) : Lista.Columns.Add("", 260) : Lista.Columns.Add("", 160)
            Controls.Add(Lista) : Controls.Add(Calendario)
            AddHandler Calendario.DateSelected, Sub(s, e) GoToDate(e.Start)
            AddHandler Lista.MouseDoubleClick, AddressOf ListaDoppioClick
            AddHandler Lista.KeyDown, Sub(s, e)
                                          ' Only the event is raised, regardless of
                                          ' OptionsCustomization.AllowAppointmentDelete: Allow is
                                          ' never read and no row is removed, unlike DevExpress,
                                          ' which deletes the appointment when deletion stays
                                          ' allowed.
                                          If e.KeyCode = Keys.Delete AndAlso Lista.SelectedItems.Count = 1 Then RaiseEvent AllowAppointmentDelete(Me, New AppointmentOperationEventArgs(Lista.SelectedItems(0).Tag))
                                      End Sub
            AddHandler Lista.MouseUp, Sub(s, e)
                                          If e.Button <> MouseButtons.Right Then Return
                                          ' The menu starts empty here, so it appears only if a
                                          ' handler adds items; DevExpress fills it with its
                                          ' default commands first.
                                          Dim a As New PopupMenuShowingEventArgs
                                          RaiseEvent PopupMenuShowing(Me, a)
                                          If a.Menu.Items.Count > 0 Then a.Menu.Show(Lista, e.Location)
                                      End Sub
        End Sub

        Public Property Storage As SchedulerStorage
            Get
                Return _Storage
            End Get
            Set(value As SchedulerStorage)
                If _Storage IsNot Nothing Then RemoveHandler _Storage.Aggiornato, AddressOf StorageAggiornato
                _Storage = value
                If value IsNot Nothing Then AddHandler value.Aggiornato, AddressOf StorageAggiornato
                RefreshData()
            End Set
        End Property
        Public Property ActiveViewType As SchedulerViewType
            Get
                Return _Tipo
            End Get
            Set(value As SchedulerViewType)
                _Tipo = value : RefreshData()
            End Set
        End Property

        Public Sub GoToDate(d As Date)
            Data = d.Date : Calendario.SetDate(Data) : RefreshData()
        End Sub
        Private Sub StorageAggiornato(s As Object, e As EventArgs)
            RefreshData()
        End Sub

        ''' <summary>Lists the appointments that fall in the shown period.</summary>
        Public Sub RefreshData()
            Dim da As Date = Data, a As Date = Data.AddDays(1)
            Select Case _Tipo
                ' WorkWeek gives the same Sunday-based seven days as Week and WorkDays is never
                ' read, unlike DevExpress, whose work-week view shows only the work days.
                Case SchedulerViewType.Week, SchedulerViewType.WorkWeek
                    da = Data.AddDays(-CInt(Data.DayOfWeek)) : a = da.AddDays(7)
                Case SchedulerViewType.Month
                    da = New Date(Data.Year, Data.Month, 1) : a = da.AddMonths(1)
                Case SchedulerViewType.Timeline
                    a = Data.AddDays(30)
            End Select
            Lista.BeginUpdate()
            Lista.Items.Clear()
            Lista.Columns(0).Text = da.ToShortDateString() & " - " & a.AddDays(-1).ToShortDateString()
            If _Storage IsNot Nothing Then
                For Each ap In _Storage.Elenco().Where(Function(x) x.Start < a AndAlso x.End >= da).OrderBy(Function(x) x.Start)
                    Dim it As New ListViewItem({ap.Start.ToString(If(ap.AllDay, "d", "g")), ap.End.ToString(If(ap.AllDay, "d", "g")), ap.Subject, Convert.ToString(NomeRisorsa(ap.ResourceId))}) With {.Tag = ap}
                    Dim et = _Storage.Appointments.Labels.FirstOrDefault(Function(l) Object.Equals(Convert.ToString(l.Id), Convert.ToString(ap.LabelKey)))
                    Dim vi As New AppointmentViewInfo With {.Appointment = ap}
                    vi.Appearance.BackColor = If(et Is Nothing, Color.White, et.Color)
                    vi.Appearance.ForeColor = Color.Black
                    RaiseEvent AppointmentViewInfoCustomizing(Me, New AppointmentViewInfoCustomizingEventArgs(vi))
                    it.BackColor = vi.Appearance.BackColor : it.ForeColor = vi.Appearance.ForeColor
                    it.ToolTipText = ap.Description
                    Lista.Items.Add(it)
                Next
            End If
            Lista.EndUpdate()
        End Sub

        Private Function NomeRisorsa(id As Object) As String
            If _Storage Is Nothing OrElse TypeOf id Is EmptyResourceId Then Return ""
            Dim r = _Storage.Resources.FirstOrDefault(Function(x) Convert.ToString(x.Id) = Convert.ToString(id))
            Return If(r Is Nothing, Convert.ToString(id), r.Caption)
        End Function

        Friend Function Colpito(p As Point) As SchedulerHitInfo
            Dim it = Lista.GetItemAt(p.X - Lista.Left, p.Y - Lista.Top)
            If it Is Nothing Then Return New SchedulerHitInfo
            Return New SchedulerHitInfo With {.HitTest = SchedulerHitTest.AppointmentContent, .ViewInfo = New AppointmentViewInfo With {.Appointment = it.Tag}}
        End Function

        Private Sub ListaDoppioClick(s As Object, e As MouseEventArgs)
            Dim it = Lista.GetItemAt(e.X, e.Y)
            If it IsNot Nothing AndAlso OptionsCustomization.AllowAppointmentEdit <> UsedAppointmentType.None Then
                ' Handled is never read and no form opens, unlike DevExpress, which shows its own
                ' editing form unless a handler sets Handled.
                RaiseEvent EditAppointmentFormShowing(Me, New AppointmentFormEventArgs(it.Tag))
            Else
                OnDoubleClick(New MouseEventArgs(e.Button, e.Clicks, e.X + Lista.Left, e.Y + Lista.Top, e.Delta))
            End If
        End Sub

        ''' <summary>
        ''' Both are empty in this stub, so setting Storage or ActiveViewType during designer
        ''' initialization refreshes the list at once.
        ''' </summary>
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

End Namespace

Namespace DevExpress.XtraScheduler.Drawing
    Public Enum SchedulerHitTest
        None = 0
        AppointmentContent = 1
    End Enum
    Public Class AppointmentViewInfo
        Public Property Appointment As Appointment
        Public ReadOnly Property Appearance As New DevExpress.Utils.AppearanceObject
    End Class
    Public Class SchedulerHitInfo
        Public Property HitTest As SchedulerHitTest = SchedulerHitTest.None
        Public Property ViewInfo As Object
    End Class
End Namespace
