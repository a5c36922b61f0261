''' <summary>
''' Builds an accordion menu of reports from rows of the so_reports table and from
''' NT.Sistema.ListaReportEsterni, places items under green group headers, and shows the chosen
''' report on a second tab page. CaricaReport must run first: it fills the accordion and stores in
''' each item's Tag the report type and settings that PremoVoceMenu later reads to build the
''' matching report control. PremoVoceMenu keeps the built object in ReportAttuale, and the two
''' button handlers forward execute and actions requests to it. The tab headers are hidden, so the
''' switch between the list page and the report page happens only in code.
''' </summary>
Class CElencoReport

    ''' <summary>
    ''' Replaces whatever is on the report page with the given control, docks it to fill the page
    ''' and switches to that page; unlike PremoVoceMenu it leaves ReportAttuale, the title and the
    ''' buttons untouched.
    ''' </summary>
    Sub InserisciBaseReportE(Base As Control)
        XtraTabPage2.Controls.Clear()
        XtraTabPage2.Controls.Add(Base)
        Base.Dock = DockStyle.Fill
        XtraTabControl1.SelectedTabPage = XtraTabPage2
    End Sub

    Public Sub New()

        InitializeComponent()
        ' With the headers hidden the user cannot change page, so every page switch in this class
        ' goes through SelectedTabPage.
        XtraTabControl1.ShowTabHeader = DevExpress.Utils.DefaultBoolean.False
        Me.BackColor = NT.ColoreSfondo
        TableLayoutPanel1.BackColor = NT.ColoreSfondo
        TableLayoutPanel2.BackColor = NT.ColoreSfondo
        Label2.Text = NT.TR("SELECTREPORT")
        SimpleButton2.Text = NT.TR("PROCESSES")
        SimpleButton1.Text = NT.TR("ACTIONS")
        Label1.Text = NT.TR("REPORTS")

        LinkLabel1.Text = NT.TR("CLICKTODOWNREPORT")

    End Sub

    Private _PaginaTAB As DevExpress.XtraTab.XtraTabPage = Nothing
    Public Property PaginaTAB As DevExpress.XtraTab.XtraTabPage
        Get
            Return _PaginaTAB
        End Get
        Set(value As DevExpress.XtraTab.XtraTabPage)
            _PaginaTAB = value
        End Set
    End Property


    ''' <summary>
    ''' Declared with no type, so it is an Object: the calls to Process and PremutoBottoneAzioni in
    ''' the button handlers are late-bound and resolved at run time against whatever report class
    ''' was stored here.
    ''' </summary>
    Dim ReportAttuale = Nothing
    ''' <summary>
    ''' Rebuilds the whole menu and returns True or False, with the failure code and exception
    ''' message written into errore; errore is reset first so an error left from an earlier call
    ''' does not survive a successful load.
    ''' </summary>
    Public Function CaricaReport(ByRef errore As CPocketSell.CErrore)
        errore.Reset()
        ' Records whether BeginUpdate has run, so the Catch calls EndUpdate only when it is owed
        ' and the accordion is not left frozen or unbalanced after a failure.
        Dim InAggiornamento As Boolean = False
        Try

            Label1.Text = NT.TR("REPORTS")

            ' The action buttons stay hidden while the list is shown; PremoVoceMenu shows them
            ' again for the report types that use them.
            SimpleButton1.Visible = False
            SimpleButton2.Visible = False

            XtraTabControl1.SelectedTabPage = XtraTabPage1


            AccordionControl2.BeginUpdate()
            InAggiornamento = True
            AccordionControl2.Elements.Clear()

            ' Group headers made during this call, matched by their translated text, so database
            ' and external reports with the same group name end up under one shared header; groups
            ' appear in the order their first member is met.
            Dim ListaGruppiReportELI As New List(Of DevExpress.XtraBars.Navigation.AccordionControlElement)

            ' Rows come sorted by ind, so menu order within each group follows that column.
            Dim Report = NT.Sistema.Tabella("Select * FROM so_reports WHERE eli=0 ORDER by ind")
            For Each R As DataRow In Report.Rows
                ' A row is listed only when NT.NPER accepts displayable, bit 1 of clienttype is
                ' set, reporttype is nonzero and reportbody is not the literal "{}"; for example
                ' clienttype 3 gives 3 And 1 = 1 and passes, while clienttype 2 gives 0 and is
                ' skipped.
                If NT.NPER(R("displayable")) And (R("clienttype") And 1) And R("reporttype") <> 0 And R("reportbody") <> "{}" Then

                    Dim Gruppo As DevExpress.XtraBars.Navigation.AccordionControlElement = Nothing
                    ' A report with an empty group name gets no header and is added at the top
                    ' level further down.
                    If R("reportgroup") <> "" Then
                        Dim Esito As Boolean = False


                        For Each G As DevExpress.XtraBars.Navigation.AccordionControlElement In ListaGruppiReportELI
                            ' Matching on translated text means two raw group names that translate
                            ' to the same text merge into one header.
                            If G.Text = NT.TRD(R("reportgroup")) Then
                                Gruppo = G
                                Esito = True
                                Exit For
                            End If
                        Next

                        If Esito = False Then
                            Gruppo = AccordionControl2.Elements.Add
                            Gruppo.Style = DevExpress.XtraBars.Navigation.ElementStyle.Group
                            Gruppo.Expanded = 1
                            Gruppo.Appearance.Normal.Font = New Font("Calibri", 11, FontStyle.Bold)
                            Gruppo.Appearance.Hovered.Font = New Font("Calibri", 11, FontStyle.Bold)
                            Gruppo.Appearance.Pressed.Font = New Font("Calibri", 11, FontStyle.Bold)
                            Gruppo.Appearance.Normal.BackColor = Color.ForestGreen
                            Gruppo.Appearance.Hovered.BackColor = Color.ForestGreen
                            Gruppo.Appearance.Pressed.BackColor = Color.ForestGreen
                            Gruppo.ImageLayoutMode = 0
                            Gruppo.Appearance.Normal.ForeColor = Color.White
                            Gruppo.Appearance.Hovered.ForeColor = Color.White
                            Gruppo.Appearance.Pressed.ForeColor = Color.White

                            Gruppo.Text = NT.TRD(R("reportgroup"))
                            ListaGruppiReportELI.Add(Gruppo)
                        End If
                    End If

                    Dim NewVoce As DevExpress.XtraBars.Navigation.AccordionControlElement = Nothing

                    ' Items inside a group use the regular font; top-level items use bold so they
                    ' read at the same weight as group headers.
                    If Not IsNothing(Gruppo) Then
                        NewVoce = Gruppo.Elements.Add()

                        NewVoce.Appearance.Normal.Font = New Font("Calibri", 11)
                        NewVoce.Appearance.Hovered.Font = New Font("Calibri", 11)
                        NewVoce.Appearance.Pressed.Font = New Font("Calibri", 11)
                    Else
                        NewVoce = AccordionControl2.Elements.Add()

                        NewVoce.Appearance.Normal.Font = New Font("Calibri", 11, FontStyle.Bold)
                        NewVoce.Appearance.Hovered.Font = New Font("Calibri", 11, FontStyle.Bold)
                        NewVoce.Appearance.Pressed.Font = New Font("Calibri", 11, FontStyle.Bold)
                    End If

                    NewVoce.Style = DevExpress.XtraBars.Navigation.ElementStyle.Item

                    NewVoce.Appearance.Normal.ForeColor = Color.Black
                    NewVoce.Appearance.Normal.BackColor = Color.FromArgb(255, 229, 230, 236)
                    NewVoce.Appearance.Hovered.BackColor = NT.ColoreVoceHover
                    NewVoce.Appearance.Hovered.ForeColor = Color.White
                    NewVoce.Appearance.Pressed.ForeColor = Color.White
                    NewVoce.Appearance.Pressed.BackColor = Color.Gray


                    ' Tag layout read by PremoVoceMenu: index 0 the report type that picks the
                    ' branch, index 1 the parsed JSON settings, index 2 the gguid. The JSON is
                    ' parsed here, so a malformed reportbody throws and the Catch ends the whole
                    ' load rather than skipping just this row.
                    NewVoce.Tag = New Object() {R("reporttype"), Newtonsoft.Json.JsonConvert.DeserializeObject(Of Newtonsoft.Json.Linq.JObject)(R("reportbody")), R("gguid")}

                    NewVoce.Text = NT.TRD(R("reportname"))

                    ' The handler is attached only to newly created elements; the elements from a
                    ' previous load were removed by the Clear above.
                    AddHandler NewVoce.Click, AddressOf PremoVoceMenu
                End If

            Next

            ' The keys are copied into a separate list first, so the loop walks a fixed snapshot
            ' of names while it reads each entry by key.
            Dim Lista As New List(Of String)(NT.Sistema.ListaReportEsterni.Keys)


            For Each K As String In Lista
                ' External reports go through the same grouping and styling as database rows, but
                ' Displayable is the only filter applied.
                If NT.NPER(NT.Sistema.ListaReportEsterni(K).Displayable) Then
                    Dim Gruppo As DevExpress.XtraBars.Navigation.AccordionControlElement = Nothing

                    If NT.Sistema.ListaReportEsterni(K).ReportGroup <> "" Then
                        Dim Esito As Boolean = False

                        For Each G As DevExpress.XtraBars.Navigation.AccordionControlElement In ListaGruppiReportELI
                            If G.Text = NT.TRD(NT.Sistema.ListaReportEsterni(K).ReportGroup) Then

                                Gruppo = G
                                Esito = True
                                Exit For
                            End If
                        Next

                        If Esito = False Then
                            Gruppo = AccordionControl2.Elements.Add
                            Gruppo.Style = DevExpress.XtraBars.Navigation.ElementStyle.Group
                            Gruppo.Expanded = 1
                            Gruppo.Appearance.Normal.Font = New Font("Calibri", 11, FontStyle.Bold)
                            Gruppo.Appearance.Hovered.Font = New Font("Calibri", 11, FontStyle.Bold)
                            Gruppo.Appearance.Pressed.Font = New Font("Calibri", 11, FontStyle.Bold)
                            Gruppo.Appearance.Normal.BackColor = Color.ForestGreen
                            Gruppo.Appearance.Hovered.BackColor = Color.ForestGreen
                            Gruppo.Appearance.Pressed.BackColor = Color.ForestGreen
                            Gruppo.ImageLayoutMode = 0
                            Gruppo.Appearance.Normal.ForeColor = Color.White
                            Gruppo.Appearance.Hovered.ForeColor = Color.White
                            Gruppo.Appearance.Pressed.ForeColor = Color.White

                            Gruppo.Text = NT.TRD(NT.Sistema.ListaReportEsterni(K).ReportGroup)

                            ListaGruppiReportELI.Add(Gruppo)
                        End If
                    End If


                    Dim NewVoce As DevExpress.XtraBars.Navigation.AccordionControlElement = Nothing

                    If Not IsNothing(Gruppo) Then
                        NewVoce = Gruppo.Elements.Add()

                        NewVoce.Appearance.Normal.Font = New Font("Calibri", 11)
                        NewVoce.Appearance.Hovered.Font = New Font("Calibri", 11)
                        NewVoce.Appearance.Pressed.Font = New Font("Calibri", 11)
                    Else
                        NewVoce = AccordionControl2.Elements.Add()

                        NewVoce.Appearance.Normal.Font = New Font("Calibri", 11, FontStyle.Bold)
                        NewVoce.Appearance.Hovered.Font = New Font("Calibri", 11, FontStyle.Bold)
                        NewVoce.Appearance.Pressed.Font = New Font("Calibri", 11, FontStyle.Bold)
                    End If

                    NewVoce.Style = DevExpress.XtraBars.Navigation.ElementStyle.Item

                    NewVoce.Appearance.Normal.ForeColor = Color.Black
                    NewVoce.Appearance.Normal.BackColor = Color.FromArgb(255, 229, 230, 236)
                    NewVoce.Appearance.Hovered.BackColor = NT.ColoreVoceHover
                    NewVoce.Appearance.Hovered.ForeColor = Color.White
                    NewVoce.Appearance.Pressed.ForeColor = Color.White
                    NewVoce.Appearance.Pressed.BackColor = Color.Gray

                    ' Type -1 marks an external report and index 1 holds the report object itself,
                    ' not settings; there is no gguid slot. Every click on this item reuses that
                    ' same object, while database items get a new control on each click.
                    NewVoce.Tag = New Object() {-1, NT.Sistema.ListaReportEsterni(K)}

                    NewVoce.Text = NT.TRD(NT.Sistema.ListaReportEsterni(K).ReportName)
                    AddHandler NewVoce.Click, AddressOf PremoVoceMenu
                End If

            Next

            If NT.Sistema.OpzioniAdmin Then
            End If

            AccordionControl2.EndUpdate()
            InAggiornamento = False
            ' Clearing the selection leaves no item highlighted after a reload.
            AccordionControl2.SelectedElement = Nothing
        Catch ex As Exception
            If InAggiornamento Then AccordionControl2.EndUpdate()
            errore.CodiceErrore = "E334"
            errore.MessaggioErrore = ex.Message
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Click handler shared by every menu item: reads the Tag written by CaricaReport, builds or
    ''' reuses the matching report, hosts it on the report page and switches to it. Tipo records
    ''' which branch was reached and is appended to the error code, so a failure inside the
    ''' ValoriTabella branch reports "E383-3".
    ''' </summary>
    Private Sub PremoVoceMenu(sender As Object, e As EventArgs)
        Dim Tipo = "0"
        Try
            Dim Voce As DevExpress.XtraBars.Navigation.AccordionControlElement = sender

            ' The page is emptied and ReportAttuale cleared before anything is built, so if
            ' construction throws, the buttons have no report from the previous click to act on.
            If XtraTabPage2.Controls.Count > 0 Then
                XtraTabPage2.Controls.Clear()
            End If
            ReportAttuale = Nothing
            Dim RETABB As CReportBase = Nothing


            ' A type with no matching Case builds nothing, yet the code below still switches to
            ' the now empty report page.
            Select Case Voce.Tag(0)
                ' This branch only relabels the page and shows the buttons; it adds no control.
                Case -2  '' lancio interattivo query
                    Label1.Text = "SQL"
                    SimpleButton1.Visible = True
                    SimpleButton2.Visible = True
                    Tipo = "1"
                Case -1
                    Tipo = "2"
                    Label1.Text = Voce.Text
                    SimpleButton1.Visible = True
                    SimpleButton2.Visible = True
                    ' The external report refreshes itself with Update and its own PanelReport is
                    ' hosted, docked with no margin.
                    Dim NewBase As IReportE = Voce.Tag(1)
                    NewBase.Update()
                    NewBase.PanelReport.Margin = New Padding(0)
                    XtraTabPage2.Controls.Add(NewBase.PanelReport)
                    NewBase.PanelReport.Dock = DockStyle.Fill
                    ReportAttuale = NewBase

                ' AI reports hide both buttons, so ReportAttuale is reached only through the
                ' control itself, which receives this list as ElencoReport.
                Case CDati.TipoReport.ReportAI
                    Tipo = "2a"
                    Label1.Text = Voce.Text
                    SimpleButton1.Visible = False
                    SimpleButton2.Visible = False
                    Dim NewBase As New CReportAI
                    NewBase.Settaggi = Voce.Tag(1)
                    NewBase.GGUID = Voce.Tag(2)
                    NewBase.Aggiorna()
                    NewBase.ElencoReport = Me

                    ReportAttuale = NewBase
                    NewBase.Margin = New Padding(0)
                    XtraTabPage2.Controls.Add(NewBase)
                    NewBase.Dock = DockStyle.Fill
                ' For this and the next five table-style branches, the report object is not put on
                ' the page itself: a new CReportBase is handed over as ReportBase before Aggiorna
                ' runs, and that container is docked after the Select.
                Case CDati.TipoReport.ValoriTabella
                    Tipo = "3"
                    Label1.Text = Voce.Text
                    SimpleButton1.Visible = True
                    SimpleButton2.Visible = True
                    Dim NewBase As New CReportAT
                    NewBase.Settaggi = Voce.Tag(1)

                    RETABB = New CReportBase
                    NewBase.ReportBase = RETABB

                    NewBase.Aggiorna()
                    NewBase.ElencoReport = Me

                    ReportAttuale = NewBase
                Case CDati.TipoReport.ValoriTabella_STAB
                    Tipo = "4"
                    Label1.Text = Voce.Text
                    SimpleButton1.Visible = True
                    SimpleButton2.Visible = True
                    Dim NewBase As New CReportAT_STAB
                    NewBase.Settaggi = Voce.Tag(1)
                    RETABB = New CReportBase
                    NewBase.ReportBase = RETABB
                    NewBase.Aggiorna()
                    NewBase.ElencoReport = Me

                    ReportAttuale = NewBase
                Case CDati.TipoReport.ValoriSottoTabella
                    Tipo = "5"
                    Label1.Text = Voce.Text
                    SimpleButton1.Visible = True
                    SimpleButton2.Visible = True
                    Dim NewBase As New CReportAST
                    NewBase.Settaggi = Voce.Tag(1)
                    RETABB = New CReportBase
                    NewBase.ReportBase = RETABB
                    NewBase.Aggiorna()
                    NewBase.ElencoReport = Me

                    ReportAttuale = NewBase
                Case CDati.TipoReport.ValoriSottoTabella_STAB
                    Tipo = "6"
                    Label1.Text = Voce.Text
                    SimpleButton1.Visible = True
                    SimpleButton2.Visible = True
                    Dim NewBase As New CReportAST_STAB
                    NewBase.Settaggi = Voce.Tag(1)
                    RETABB = New CReportBase
                    NewBase.ReportBase = RETABB
                    NewBase.Aggiorna()
                    NewBase.ElencoReport = Me

                    ReportAttuale = NewBase
                Case CDati.TipoReport.SommaValori_STAB
                    Tipo = "7"
                    Label1.Text = Voce.Text
                    SimpleButton1.Visible = True
                    SimpleButton2.Visible = True
                    Dim NewBase As New CReportAD_STAB
                    NewBase.Settaggi = Voce.Tag(1)
                    RETABB = New CReportBase
                    NewBase.ReportBase = RETABB
                    NewBase.Aggiorna()
                    NewBase.ElencoReport = Me

                    ReportAttuale = NewBase
                Case CDati.TipoReport.SommaValori
                    Tipo = "8"
                    Label1.Text = Voce.Text
                    SimpleButton1.Visible = True
                    SimpleButton2.Visible = True
                    Dim NewBase As New CReportAD
                    NewBase.Settaggi = Voce.Tag(1)
                    RETABB = New CReportBase
                    NewBase.ReportBase = RETABB
                    NewBase.Aggiorna()
                    NewBase.ElencoReport = Me

                    ReportAttuale = NewBase
                ' Script reports, like AI reports, receive the gguid (as GGUIDReport) and are
                ' added straight to the page, but keep both buttons visible.
                Case CDati.TipoReport.Script
                    Tipo = "9"
                    Label1.Text = Voce.Text
                    SimpleButton1.Visible = True
                    SimpleButton2.Visible = True
                    Dim NewBase As New CReportScript
                    NewBase.Settaggi = Voce.Tag(1)
                    NewBase.GGUIDReport = Voce.Tag(2)
                    NewBase.Aggiorna()
                    NewBase.ElencoReport = Me
                    ReportAttuale = NewBase
                    NewBase.Margin = New Padding(0)
                    XtraTabPage2.Controls.Add(NewBase)
                    NewBase.Dock = DockStyle.Fill


            End Select

            ' RETABB is set only by the table-style branches, so only their container is docked
            ' here.
            If Not IsNothing(RETABB) Then
                RETABB.Margin = New Padding(0)
                XtraTabPage2.Controls.Add(RETABB)
                RETABB.Dock = DockStyle.Fill
            End If

            XtraTabControl1.SelectedTabPage = XtraTabPage2
        Catch ex As Exception
            ' Errors are shown to the user and not rethrown, so a failed click leaves the list
            ' usable.
            Errore.CodiceErrore = "E383-" & Tipo
            Errore.MessaggioErrore = ex.Message
            FM.VisualizzaErrore(Errore.MessaggioErrore)

        End Try
    End Sub

    ''' <summary>
    ''' Execute request: an external report gets PushExecute through IReportE, while any other
    ''' report class is called late-bound through Process.
    ''' </summary>
    Private Sub SimpleButton2_Click(sender As Object, e As EventArgs) Handles SimpleButton2.Click
        If Not IsNothing(ReportAttuale) Then
            If TypeOf (ReportAttuale) Is IReportE Then
                DirectCast(ReportAttuale, IReportE).PushExecute()
            Else
                ReportAttuale.Process()
            End If
        End If
    End Sub

    ''' <summary>
    ''' For external reports the screen point just below the button's bottom-left corner is passed
    ''' to PushActions, for example client point (0, 30) on a button 30 pixels high; other reports
    ''' get the late-bound PremutoBottoneAzioni with no position.
    ''' </summary>
    Private Sub SimpleButton1_Click(sender As Object, e As EventArgs) Handles SimpleButton1.Click
        If Not IsNothing(ReportAttuale) Then
            If TypeOf (ReportAttuale) Is IReportE Then
                Dim PTO2 = SimpleButton1.PointToScreen(New Point(0, SimpleButton1.Height))
                DirectCast(ReportAttuale, IReportE).PushActions(PTO2)
            Else
                ReportAttuale.PremutoBottoneAzioni()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Opens the store page, finds the first top-level element whose text equals the translated
    ''' REPORTS caption, navigates the store browser to Tag(1) of that element and selects it; the
    ''' wait cursor is shown only around the Navigate call, and if nothing matches the page opens
    ''' with no element selected.
    ''' </summary>
    Private Sub LinkLabel1_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        FM.ApriPaginaStore()
        For Each VOCE As DevExpress.XtraBars.Navigation.AccordionControlElement In FM.PaginaStore.AccordionControl2.Elements
            If NT.TR("REPORTS") = VOCE.Text Then
                Dim TagVoce As Object() = CType(VOCE.Tag, Object())
                Me.Cursor = Cursors.WaitCursor
                FM.PaginaStore.WebBrowser1.Navigate(TagVoce(1))
                Me.Cursor = Cursors.Default
                FM.PaginaStore.AccordionControl2.SelectedElement = VOCE
                Exit For
            End If
        Next
    End Sub
End Class
