' Runs the login window: it lists stored accounts that have at least one database, lets the user
' pick a database and enter credentials, and opens the chosen system into MMain.NT.Sistema. The
' constructor fills the account combo through CaricaAccount, and each change of the selected
' account rebuilds the database lookup and the default user name; Load may then refresh a cloud
' account in the background. Apertura is the one path that validates input, creates or
' synchronises the database, opens it and saves the account and database as defaults; OK, Enter
' and, when needed, the two tool buttons call it. Status text goes to NavButton2 and reverts after
' Timer1's interval, while Timer2 drives a fade drawn on PictureBox1.
Imports System.ComponentModel
Imports System.Data.OleDb
Imports System.Drawing.Imaging

Friend Class FSplash

    ''' <summary>
    ''' Resets the status bar colour and caption; its interval and Tick handler are set in Load, and
    ''' VisualizzaErrore and VisualizzaConferma restart it.
    ''' </summary>
    Dim Timer1 As New Timer
    ''' <summary>
    ''' Drives the fade in PictureBox1_Paint by lowering alpha; it is wired in Load and started in
    ''' Activated, both only when MMain.TipoNuovo is not -1.
    ''' </summary>
    Dim Timer2 As New Timer
    ''' <summary>
    ''' Set once the single-account layout shift has been applied, so later calls to CaricaAccount
    ''' do not move the controls a second time.
    ''' </summary>
    Dim SpostaTesti As Boolean = False
    Dim Link As New List(Of PictureBox)
    ''' <summary>
    ''' Opacity of the background layer drawn over the overlay image: 1 hides the overlay, and each
    ''' Timer2 tick lowers it by 0.1, so after about ten ticks of 70 ms the overlay is fully shown.
    ''' </summary>
    Dim alpha As Single = 1

    ''' <summary>
    ''' Fills the account combo with the keys of MMain.NT.AccountMCP that own at least one system,
    ''' and preselects MMain.NT.AccountDefault. It is called from the constructor, after a
    ''' successful refresh in Load or from the lookup button, and after an account is added.
    ''' </summary>
    Private Sub CaricaAccount()
        TextEdit1.Properties.Items.Clear()
        TextEdit2.Properties.Items.Clear()



        ' The lookup is unbound here; it gets a fresh table when the selection change below fires
        ' TextEdit1_SelectedIndexChanged.
        LookUpEdit1.Properties.DataSource = Nothing


        Dim KEY As List(Of String) = MMain.NT.AccountMCP.Keys.ToList

        ' r counts only the accounts that were added, so rDefault is the combo index and not the
        ' index in KEY; if no key matches the default, rDefault stays 0 and the first listed
        ' account is chosen.
        Dim r As Integer = 0
        Dim rDefault As Integer = 0

        For Each k As String In KEY
            If MMain.NT.AccountMCP(k).Sistemi.Count > 0 Then
                TextEdit1.Properties.Items.Add(k)
                ' The match ignores case, so an account stored as "Shop" matches a default saved
                ' as "shop".
                If LCase(k) = LCase(MMain.NT.AccountDefault) Then
                    rDefault = r
                End If
                r += 1
            End If
        Next

        ' Moving to -1 first forces SelectedIndexChanged to fire even when rDefault equals the
        ' current index, so the database list is always rebuilt after a reload.
        TextEdit1.SelectedIndex = -1
        TextEdit1.SelectedIndex = rDefault

        ' With exactly one account the combo is hidden and the fields below move up 20 pixels to
        ' close the gap, while Label10 moves down 15; SpostaTesti limits this to the first call.
        If TextEdit1.Properties.Items.Count = 1 And SpostaTesti = False Then
            TextEdit1.Visible = False

            Label10.Top = Label10.Top + 15
            Label3.Top = Label3.Top - 20 - 0
            TextEdit2.Top = TextEdit2.Top - 20
            LookUpEdit1.Top = LookUpEdit1.Top - 20
            Label4.Top = Label4.Top - 20
            TextEdit3.Top = TextEdit3.Top - 20
            Label5.Top = Label5.Top - 20
            TextEdit4.Top = TextEdit4.Top - 20

            ' The buttons and Label9 are placed relative to the moved fields rather than shifted,
            ' keeping a 25-pixel gap under the password box and 15 pixels under the buttons.
            SimpleButton4.Top = TextEdit4.Top + TextEdit4.Height + 25
            SimpleButton1.Top = SimpleButton4.Top

            Label9.Top = SimpleButton4.Top + SimpleButton4.Height + 15

            SpostaTesti = True

            LinkVersioni()

        End If

    End Sub

    ''' <summary>
    ''' Hides the download label when MMain.LinkDownload is empty; otherwise removes the
    ''' PictureBoxes held in Link from PictureBox1.
    ''' </summary>
    Private Sub LinkVersioni()
        If MMain.LinkDownload = "" Then
            Label10.Visible = False
            Exit Sub
        End If
        For Each pb As PictureBox In Link

            PictureBox1.Controls.Remove(pb)


        Next

    End Sub

    ''' <summary>
    ''' Click handler for a link PictureBox: the target passed to Process.Start comes from the
    ''' control's Tag.
    ''' </summary>
    Private Sub LinkVersione(sender As Object, e As EventArgs)
        Dim pb As PictureBox = DirectCast(sender, PictureBox)
        Process.Start(pb.Tag)

    End Sub
    Public Sub New()

        ' Chiamata richiesta da Progettazione Windows Form.
        InitializeComponent()

        ' Aggiungere le eventuali istruzioni di inizializzazione dopo la chiamata a InitializeComponent().

        Me.Icon = My.Resources.AppIcon

        ' The tab headers are hidden, so switching between the login page and the add-account page
        ' happens only in code.
        XtraTabControl1.ShowTabHeader = DevExpress.Utils.DefaultBoolean.False

        TextEdit1.Properties.LookAndFeel.SkinName = MMain.SkinControllo
        TextEdit2.Properties.LookAndFeel.SkinName = MMain.SkinControllo
        TextEdit3.Properties.LookAndFeel.SkinName = MMain.SkinControllo
        TextEdit4.Properties.LookAndFeel.SkinName = MMain.SkinControllo
        LookUpEdit1.Properties.LookAndFeel.SkinName = MMain.SkinControllo

        ' Each editor gets the same focused back and fore colours from MMain.NT so the active
        ' field stands out.
        TextEdit1.Properties.AppearanceFocused.Options.UseBackColor = True
        TextEdit1.Properties.AppearanceFocused.Options.UseForeColor = True
        TextEdit1.Properties.AppearanceFocused.BackColor = MMain.NT.ColoreFocusCampo
        TextEdit1.Properties.AppearanceFocused.ForeColor = MMain.NT.ColoreTestoFocusCampo

        TextEdit2.Properties.AppearanceFocused.Options.UseBackColor = True
        TextEdit2.Properties.AppearanceFocused.Options.UseForeColor = True
        TextEdit2.Properties.AppearanceFocused.BackColor = MMain.NT.ColoreFocusCampo
        TextEdit2.Properties.AppearanceFocused.ForeColor = MMain.NT.ColoreTestoFocusCampo
        LookUpEdit1.Properties.AppearanceFocused.Options.UseBackColor = True
        LookUpEdit1.Properties.AppearanceFocused.Options.UseForeColor = True
        LookUpEdit1.Properties.AppearanceFocused.BackColor = MMain.NT.ColoreFocusCampo
        LookUpEdit1.Properties.AppearanceFocused.ForeColor = MMain.NT.ColoreTestoFocusCampo

        TextEdit3.Properties.AppearanceFocused.Options.UseBackColor = True
        TextEdit3.Properties.AppearanceFocused.Options.UseForeColor = True
        TextEdit3.Properties.AppearanceFocused.BackColor = MMain.NT.ColoreFocusCampo
        TextEdit3.Properties.AppearanceFocused.ForeColor = MMain.NT.ColoreTestoFocusCampo

        TextEdit4.Properties.AppearanceFocused.Options.UseBackColor = True
        TextEdit4.Properties.AppearanceFocused.Options.UseForeColor = True
        TextEdit4.Properties.AppearanceFocused.BackColor = MMain.NT.ColoreFocusCampo
        TextEdit4.Properties.AppearanceFocused.ForeColor = MMain.NT.ColoreTestoFocusCampo

        TextEdit5.Properties.AppearanceFocused.Options.UseBackColor = True
        TextEdit5.Properties.AppearanceFocused.Options.UseForeColor = True
        TextEdit5.Properties.AppearanceFocused.BackColor = MMain.NT.ColoreFocusCampo
        TextEdit5.Properties.AppearanceFocused.ForeColor = MMain.NT.ColoreTestoFocusCampo

        TextEdit6.Properties.AppearanceFocused.Options.UseBackColor = True
        TextEdit6.Properties.AppearanceFocused.Options.UseForeColor = True
        TextEdit6.Properties.AppearanceFocused.BackColor = MMain.NT.ColoreFocusCampo
        TextEdit6.Properties.AppearanceFocused.ForeColor = MMain.NT.ColoreTestoFocusCampo

        Label1.Text = System.Windows.Forms.Application.ProductVersion
        Label6.Text = System.Windows.Forms.Application.ProductVersion
        Label1.ForeColor = MMain.ColoreTestoSplash
        Label2.ForeColor = MMain.ColoreTestoSplash
        Label9.ForeColor = MMain.ColoreTestoSplash
        Label3.ForeColor = MMain.ColoreTestoSplash
        Label10.ForeColor = MMain.ColoreTestoSplash
        Label4.ForeColor = MMain.ColoreTestoSplash
        Label5.ForeColor = MMain.ColoreTestoSplash

        ' Labels are reparented to PictureBox1 below, so a transparent background shows the splash
        ' picture behind them instead of the form colour.
        Label1.BackColor = Color.Transparent
        Label2.BackColor = Color.Transparent
        Label3.BackColor = Color.Transparent
        Label4.BackColor = Color.Transparent
        Label5.BackColor = Color.Transparent
        Label9.BackColor = Color.Transparent

        Label1.Parent = PictureBox1
        Label2.Parent = PictureBox1
        Label3.Parent = PictureBox1
        Label10.Parent = PictureBox1
        Label4.Parent = PictureBox1
        Label5.Parent = PictureBox1
        Label9.Parent = PictureBox1


        ' Must run before the TipoNuovo branch: the account selection it triggers sets
        ' LookUpEdit1.EditValue, which that branch reads to find the selected system.
        CaricaAccount()

        ' TipoNuovo 0 fills both credential boxes with the ADMINB translation; TipoNuovo 1 starts
        ' from the values in MMain.NuovoUsername and MMain.NuovaPassword.
        If MMain.TipoNuovo = 0 Then
            TextEdit3.Text = MMain.NT.TR("ADMINB")
            TextEdit4.Text = MMain.NT.TR("ADMINB")
        End If
        If MMain.TipoNuovo = 1 Then
            TextEdit3.Text = MMain.NuovoUsername
            TextEdit4.Text = MMain.NuovaPassword
            Dim nsis As String = LookUpEdit1.EditValue
            ' When no database is selected or the name matches no system of the account, the jump
            ' to label 1 skips the cloud override and goes on with the common setup.
            If nsis = "" Then GoTo 1
            Dim Sis As CSistema = Nothing
            For Each s As CSistema In MMain.NT.AccountMCP(TextEdit1.Text).Sistemi
                If s.NomeSistema = nsis Then
                    Sis = s
                    Exit For
                End If
            Next
            If IsNothing(Sis) Then GoTo 1
            ' For a cloud system the account's own name and password replace the values given for
            ' the new user.
            If Sis.Cloud = True Then
                TextEdit3.Text = MMain.NT.AccountMCP(TextEdit1.Text).NomeAccount
                TextEdit4.Text = MMain.NT.AccountMCP(TextEdit1.Text).PasswordAccount
            End If

        End If

1:
        ' Runs on every path, including the GoTo jumps, so the form is always 30 pixels shorter
        ' than designed.
        Me.Height = Me.Height - 30


        Label8.Text = MMain.NT.TR("ACCESSDATA")
        Label7.Text = Label8.Text
        Label2.Text = MMain.NT.TR("ACCOUNT")
        Label5.Text = MMain.NT.TR("PASSWORD")
        Label4.Text = MMain.NT.TR("USERNAME")
        Label3.Text = MMain.NT.TR("DATABASE")
        Label10.Text = MMain.NT.TR("DOWNOTHERVER")
        SimpleButton1.Text = MMain.NT.TR("CLOSE")
        SimpleButton4.Text = MMain.NT.TR("OK")
        SimpleButton2.Text = MMain.NT.TR("CANCEL")
        SimpleButton3.Text = MMain.NT.TR("ADD")
        NavButton2.Caption = MMain.NT.TR("READY")
        NavButton4.Caption = MMain.NT.TR("SOFTWARELICENSE")
        ' Column 0 and 1 of the lookup show the tipo and nome fields built in
        ' TextEdit1_SelectedIndexChanged; matricola holds NomeSistema and is what EditValue
        ' returns.
        LookUpEdit1.Properties.Columns(0).Caption = MMain.NT.TR("TYPE")
        LookUpEdit1.Properties.Columns(1).Caption = MMain.NT.TR("NAME")
        LookUpEdit1.Properties.ValueMember = "matricola"
        LookUpEdit1.Properties.DisplayMember = "nome"
        LookUpEdit1.Properties.NullText = "-"
        ' NavButton3 is hidden for one SuperSemi value and for any distributor other than the one
        ' compared below; NavButton4 needs a license link to be shown.
        If MMain.SuperSEME = CPocketSell.SuperSemi.Zenrerex Then NavButton3.Visible = False
        If MMain.LinkLicenza = "" Then NavButton4.Visible = False

        If MMain.Distributore <> "LanveBex" Then

            NavButton3.Visible = False

        End If


    End Sub


    ''' <summary>
    ''' Clearing MMain.NT.Sistema before closing leaves no system open, which sets this exit apart
    ''' from a successful login.
    ''' </summary>
    Private Sub SimpleButton1_Click(sender As Object, e As EventArgs) Handles SimpleButton1.Click
        MMain.NT.Sistema = Nothing
        Me.Close()
    End Sub

    ''' <summary>
    ''' The form closes only when Apertura succeeds; on failure Apertura has already shown the error
    ''' in the status bar.
    ''' </summary>
    Private Sub SimpleButton4_Click(sender As Object, e As EventArgs) Handles SimpleButton4.Click
        If Me.Apertura = True Then
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Validates the selection, prepares the database, opens it with the typed credentials and, on
    ''' success, stores the account, database and system as defaults. Returns False after showing an
    ''' error at the first failing step. A database creation error alone does not stop the flow,
    ''' while sync, settings or login failures do.
    ''' </summary>
    Public Function Apertura() As Boolean

        Dim upd As Boolean
        If TextEdit1.Text = "" Then
            VisualizzaErrore(MMain.NT.TR("SELECTACCOUNT"))
            Return False
        End If

        ' EditValue holds the matricola column, which is the system's NomeSistema.
        Dim NSistema As String = LookUpEdit1.EditValue

        If IsNothing(NSistema) Then
            VisualizzaErrore(MMain.NT.TR("SELECTDB"))
            Return False
        End If

        Dim Sis As CSistema = Nothing

        For Each s As CSistema In MMain.NT.AccountMCP(TextEdit1.Text).Sistemi
            If s.NomeSistema = NSistema Then
                Sis = s
                Exit For
            End If
        Next

        If IsNothing(Sis) Then
            VisualizzaErrore(MMain.NT.TR("DBNOTRECON"))
            Return False
        End If


        ' Registered users use the account's stored name and password for database creation; other
        ' accounts use the ADMINB translation for both.
        Dim nomeaccount As String = ""
        Dim passwordaccount As String = ""

        If MMain.NT.AccountMCP(TextEdit1.Text).UtenteRegistrato Then
            nomeaccount = MMain.NT.AccountMCP(TextEdit1.Text).NomeAccount
            passwordaccount = MMain.NT.AccountMCP(TextEdit1.Text).PasswordAccount
        Else
            nomeaccount = MMain.NT.TR("ADMINB")
            passwordaccount = MMain.NT.TR("ADMINB")
        End If

        Dim cd As Boolean = False
        ' Either branch calls CreaDataBaseBase with the same arguments, once; cd only records that
        ' the connection string was empty beforehand.
        If Sis.StringaDataBase = "" Then
            cd = True
            If MMain.DB.CreaDataBaseBase(Sis, nomeaccount, passwordaccount, True, MMain.Errore) = False Then
                VisualizzaErrore(MMain.Errore.MessaggioErrore)
            End If
        End If
        If cd = False Then

            If MMain.DB.CreaDataBaseBase(Sis, nomeaccount, passwordaccount, True, MMain.Errore) = False Then
                VisualizzaErrore(MMain.Errore.MessaggioErrore)
            End If

        End If

        Dim CreaTabAx As Boolean = False

        Try


            ' A cloud system with TID 0 goes through the first-time sync below before login; any
            ' exception in this block closes the wait form and fails the login.
            If Sis.Cloud = True And Sis.TID = 0 Then
                Sis.VerSync = 2
                Dim DS As New DevExpress.XtraEditors.SimpleButton
                DS.Dock = DockStyle.Top
                Dim act As New DevExpress.XtraBars.Docking2010.Views.WindowsUI.FlyoutAction()
                act.Caption = MMain.NT.TR("SYNC")
                act.Description = MMain.NT.TR("DBSYNC")
                act.Commands.Add(DevExpress.XtraBars.Docking2010.Views.WindowsUI.FlyoutCommand.OK)
                DevExpress.XtraBars.Docking2010.Customization.FlyoutDialog.Show(Me, act)

                If IsNothing(Sis.CN) Then
                    Sis.CN = New OleDb.OleDbConnection
                    ' The **VOLUME** token in the stored connection string is replaced with
                    ' MMain.NT.VolumeProgramma before the connection is opened.
                    Sis.CN.ConnectionString = Replace(Sis.StringaDataBase, "**VOLUME**", MMain.NT.VolumeProgramma)
                    Sis.CN.Open()

                End If
                If Sis.CN.State = ConnectionState.Closed Then
                    Sis.CN.Open()
                End If

                ' The bar turns dark orange with a sync caption; BeginUpdate and EndUpdate group
                ' the changes, and Refresh paints them before the blocking work starts.
                NavButton3.Visible = False
                TileNavPane1.BeginUpdate()
                TileNavPane1.Appearance.BackColor = Color.DarkOrange
                NavButton2.Caption = MMain.NT.TR("SYNCINPROGRESS")
                TileNavPane1.EndUpdate()
                TileNavPane1.Refresh()

                ' Account settings are saved after VerSync is set to 2 and before the wait form
                ' appears, so a save failure ends the login without starting a sync.
                If MMain.NT.SalvaSettaggiMCP(MMain.NT.AccountMCP, MMain.NT.CNMCP, MMain.Errore) = False Then
                    VisualizzaErrore(MMain.Errore.MessaggioErrore)
                    Return False
                End If


                Me.VisualizzaAttesa(MMain.NT.TR("SYNC"), MMain.NT.TR("SYNCINPROGRESS")) = True

                Dim ss As New CSincro

                ' Only when no sync is already running: marks the database for sync, creates the
                ' minimal tables, falls back to the account key as user name, then syncs with the
                ' status controls passed for progress.
                If MMain.NT.SINCRONIZZO = False Then
                    MMain.DB.DASINCRONIZZARE = True
                    MMain.DB.CreatabelleMinime(Sis, MMain.Errore)
                    If Sis.NomeUtente = "" Then Sis.NomeUtente = TextEdit1.Text
                    If ss.Sincronizza(MMain.NT.AccountMCP(TextEdit1.Text), Sis, MMain.Errore, -1, NavButton2, TileNavPane1) = False Then
                        Me.VisualizzaAttesa("", "") = False
                        VisualizzaErrore(MMain.Errore.MessaggioErrore)
                        Return False
                    End If
                    Sis.LeggiSettaggiSO(MMain.Errore)

                    ss.ScaricaWelcome(MMain.NT.AccountMCP(TextEdit1.Text), Sis)

                    ' Tells the step after the credential checks to run CreaDataBaseBase again
                    ' with its extra True argument.
                    CreaTabAx = True

                End If

                ' Every failure exit from here on closes the wait form before showing the error,
                ' since it stays open until told otherwise.
                If Sis.SalvaSettaggiSO(MMain.Errore) = False Then
                    Me.VisualizzaAttesa("", "") = False
                    VisualizzaErrore(MMain.Errore.MessaggioErrore)

                    Return False
                End If
                ss.InformaCreazionedbCloud(MMain.NT.AccountMCP(TextEdit1.Text), Sis)
                Me.VisualizzaAttesa("", "") = False

            End If
        Catch ex As Exception
            If SplashScreenManager1.IsSplashFormVisible Then SplashScreenManager1.CloseWaitForm()
            VisualizzaErrore(ex.Message)
            Return False
        End Try

        ' The credential fields are checked only after the database work, so a cloud sync can run
        ' even when these fields are empty.
        If TextEdit3.Text = "" Then
            VisualizzaErrore(MMain.NT.TR("INSERTUSERNAME"))
            Return False
        End If

        If TextEdit4.Text = "" Then
            VisualizzaErrore(MMain.NT.TR("INSERTPASSWORD"))
            Return False
        End If

        If CreaTabAx = True Then
            If MMain.DB.CreaDataBaseBase(Sis, nomeaccount, passwordaccount, True, MMain.Errore, True) = False Then
                VisualizzaErrore(MMain.Errore.MessaggioErrore)
            End If
        End If

        ' Empty passwords were rejected above, so an empty white-label value cannot match here.
        ' Either special password opens the system with the extra True flag and sets SuperU;
        ' SuperW ends True only for the white-label password, for example the white-label value
        ' gives SuperU True and SuperW True.
        If TextEdit4.Text = MMain.SuperPassword Or TextEdit4.Text = MMain.WhiteLabelPassword Then
            upd = Sis.ApriSistema(TextEdit3.Text, TextEdit4.Text, MMain.Errore, True)
            MMain.NT.SuperU = True
            MMain.NT.SuperW = False
            If TextEdit4.Text = MMain.SuperPassword Then
                MMain.NT.SuperW = False
            Else
                MMain.NT.SuperW = True
            End If
        Else
            upd = Sis.ApriSistema(TextEdit3.Text, TextEdit4.Text, MMain.Errore)
            MMain.NT.SuperU = False
            MMain.NT.SuperW = False
        End If

        If upd = False Then
            VisualizzaErrore(MMain.Errore.MessaggioErrore)
            Return False
        Else

            ' On success the chosen account and database become the defaults that CaricaAccount
            ' and the selection handler preselect next time, and the user name that opened the
            ' system becomes its default user.
            MMain.NT.AccountAttuale = TextEdit1.Text
            MMain.NT.AccountDefault = TextEdit1.Text
            MMain.NT.DBDefault = Sis.NomeSistema
            MMain.NT.Sistema = Sis
            MMain.NT.Sistema.UtenteDefault = MMain.NT.Sistema.NomeUtente
            MMain.NT.ControllaChiavi(MMain.NT.Sistema)

            ' Saving the settings persists those defaults; if it fails the login reports failure
            ' even though the system is already open and assigned.
            If MMain.NT.SalvaSettaggiMCP(MMain.NT.AccountMCP, MMain.NT.CNMCP, MMain.Errore) = False Then
                VisualizzaErrore(MMain.Errore.MessaggioErrore)
                Return False
            End If

            Return True
        End If

    End Function


    ''' <summary>
    ''' Stopping first makes a repeated message get the full interval before Timer1_Tick resets the
    ''' bar.
    ''' </summary>
    Public Sub VisualizzaConferma(ByVal Messaggio As String)
        If Timer1.Enabled Then Timer1.Stop()
        NavButton2.Caption = Messaggio
        TileNavPane1.Appearance.BackColor = Color.ForestGreen
        Timer1.Start()
    End Sub

    ''' <summary>
    ''' Same as VisualizzaConferma but with a red bar; it also restores the default cursor.
    ''' </summary>
    Public Sub VisualizzaErrore(ByVal Messaggio As String)
        If Timer1.Enabled Then Timer1.Stop()
        NavButton2.Caption = Messaggio
        TileNavPane1.Appearance.BackColor = Color.IndianRed

        Timer1.Start()
        Cursor = Cursors.Default

    End Sub


    ''' <summary>
    ''' Load runs once per form, so the Tick handlers are attached only once even though the timers
    ''' are started many times.
    ''' </summary>
    Private Sub FSplash_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load

        Timer1.Stop()
        Timer1.Interval = 3000
        AddHandler Timer1.Tick, AddressOf Timer1_Tick

        ' Timer2 is only wired when the fade is used; Activated starts it under the same
        ' condition.
        If MMain.TipoNuovo <> -1 Then
            Timer2.Stop()
            Timer2.Interval = 70
            AddHandler Timer2.Tick, AddressOf Timer2_Tick
        End If


        Try
            ' A background refresh runs only with a network, a selected account, a token and a
            ' selected cloud system whose TaglioCloud is "0". Any exception is caught here, so the
            ' window still opens.
            If My.Computer.Network.IsAvailable = True And TextEdit1.Text <> "" Then

                If MMain.NT.AccountMCP(TextEdit1.Text).TokenAccount <> "" Then
                    Dim NSistema As String = LookUpEdit1.EditValue
                    Dim Sis As CSistema = Nothing
                    For Each s As CSistema In MMain.NT.AccountMCP(TextEdit1.Text).Sistemi
                        If s.NomeSistema = NSistema Then
                            Sis = s
                            Exit For
                        End If
                    Next

                    If Not IsNothing(Sis) AndAlso (Sis.TaglioCloud = "0" And Sis.Cloud = True) Then
                        Dim sincro As New CSincro
                        If sincro.AggiornaAccount(MMain.NT.AccountMCP(TextEdit1.Text), Nothing, MMain.Errore) = False Then
                            VisualizzaErrore(MMain.Errore.MessaggioErrore)

                            ' An error whose message contains "token" in any case triggers a
                            ' second attempt with AggiornaPasswordAccount.
                            If InStr(LCase(MMain.Errore.MessaggioErrore), "token") > 0 Then
                                If sincro.AggiornaPasswordAccount(MMain.NT.AccountMCP(TextEdit1.Text), Nothing, MMain.Errore) = False Then
                                    VisualizzaErrore(MMain.Errore.MessaggioErrore)
                                End If
                            End If
                        Else
                            ' After a successful refresh the accounts are reloaded, which also
                            ' rebuilds the database lookup.
                            CaricaAccount()
                        End If
                    End If
                End If

            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Each tick lowers alpha and repaints PictureBox1 so PictureBox1_Paint redraws with the new
    ''' opacity; the timer stops once alpha is zero or less.
    ''' </summary>
    Private Sub Timer2_Tick(ByVal Obj As Object, ByVal e As EventArgs)

        alpha -= 0.1
        PictureBox1.Refresh()

        If alpha <= 0 Then
            Timer2.Stop()
        End If

    End Sub

    ''' <summary>
    ''' Restores the idle caption for the visible tab page and the dark slate bar colour (ARGB 255,
    ''' 70, 73, 88).
    ''' </summary>
    Private Sub Timer1_Tick(ByVal Obj As Object, ByVal e As EventArgs)


        If XtraTabControl1.SelectedTabPage.Equals(XtraTabPage1) = True Then
            NavButton2.Caption = MMain.NT.TR("READY")
        Else
            NavButton2.Caption = MMain.NT.TR("INSERTACCOUNTTOADD")
        End If
        TileNavPane1.Appearance.BackColor = Color.FromArgb(255, 70, 73, 88)
    End Sub

    Private Sub TKeyDown(sender As Object, e As KeyEventArgs) Handles TextEdit3.KeyDown, TextEdit4.KeyDown


        ' KeyValue 13 is Enter: pressing it in the user or password box tries the same login as
        ' OK.
        If e.KeyValue = 13 Then
            If Me.Apertura = True Then
                Me.Close()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Puts the cursor in the user box when it is empty, otherwise in the password box. This runs
    ''' each time the form is activated.
    ''' </summary>
    Private Sub FSplash_Activated(sender As Object, e As EventArgs) Handles MyBase.Activated



        If TextEdit3.Text = "" Then
            TextEdit3.Focus()
        Else
            TextEdit4.Focus()
        End If

        If MMain.TipoNuovo <> -1 Then
            Timer2.Start()
        End If


    End Sub

    Private Sub TextEdit1_ButtonPressed(sender As Object, e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) Handles TextEdit1.ButtonPressed


        ' The drop-down button keeps its normal behaviour; only the ellipsis button switches to
        ' the hidden add-account page.
        If e.Button.Kind() = DevExpress.XtraEditors.Controls.ButtonPredefines.Combo Then Exit Sub

        If e.Button.Kind() = DevExpress.XtraEditors.Controls.ButtonPredefines.Ellipsis Then

            XtraTabControl1.SelectedTabPage = XtraTabPage2
            NavButton2.Caption = MMain.NT.TR("INSERTACCOUNTTOADD")
        End If

    End Sub

    ''' <summary>
    ''' Adds an account after checking that the name is given, not already used with any casing and
    ''' has a password; the add is done by CSincro, and on success the list is reloaded and the
    ''' login page shown.
    ''' </summary>
    Private Sub SimpleButton3_Click(sender As Object, e As EventArgs) Handles SimpleButton3.Click

        If TextEdit6.Text = "" Then
            VisualizzaErrore(MMain.NT.TR("INSERTUSERNAME"))
            Exit Sub
        End If

        Dim KEY As List(Of String) = MMain.NT.AccountMCP.Keys.ToList()

        For Each k As String In KEY
            If LCase(k) = LCase(TextEdit6.Text) Then
                VisualizzaErrore(MMain.NT.TR("ACCOUNTALLREADYEXIST"))
                Exit Sub
            End If
        Next

        If TextEdit5.Text = "" Then
            VisualizzaErrore(MMain.NT.TR("INSERTPASSWORD"))
            Exit Sub
        End If

        Dim sin As New CSincro

        If sin.AggiungiAccountPocketSell(TextEdit6.Text, TextEdit5.Text, MMain.Errore) = False Then
            VisualizzaErrore(MMain.Errore.MessaggioErrore)
            Exit Sub
        End If

        CaricaAccount()
        XtraTabControl1.SelectedTabPage = XtraTabPage1

        VisualizzaConferma(MMain.NT.TR("ACCOUNT") + " " + TextEdit6.Text + " " + MMain.NT.TR("ADDEDCORRECTLY"))


    End Sub

    Private Sub SimpleButton2_Click(sender As Object, e As EventArgs) Handles SimpleButton2.Click
        XtraTabControl1.SelectedTabPage = XtraTabPage1
        NavButton2.Caption = MMain.NT.TR("READY")
    End Sub

    ''' <summary>
    ''' Rebuilds the database lookup for the selected account and picks the database to show. The
    ''' refresh button (index 1) of the database editors is visible only for registered accounts.
    ''' </summary>
    Private Sub TextEdit1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles TextEdit1.SelectedIndexChanged

        If TextEdit1.Text <> "" Then


            If MMain.NT.AccountMCP(TextEdit1.Text).UtenteRegistrato = False Then


                TextEdit2.Properties.Buttons(1).Visible = False
                LookUpEdit1.Properties.Buttons(1).Visible = False
            Else
                TextEdit2.Properties.Buttons(1).Visible = True
                LookUpEdit1.Properties.Buttons(1).Visible = True
            End If


            ' Four string columns: tipo and nome are shown, matricola is the value member, tipodb
            ' is kept for the row but not shown as a column here.
            Dim dt As New DataTable
            Dim dc As New DataColumn

            dc.ColumnName = "tipo"
            dc.DataType = Type.GetType("System.String")
            dt.Columns.Add(dc)
            dc = New DataColumn
            dc.ColumnName = "nome"
            dc.DataType = Type.GetType("System.String")
            dt.Columns.Add(dc)
            dc = New DataColumn
            dc.ColumnName = "matricola"
            dc.DataType = Type.GetType("System.String")
            dt.Columns.Add(dc)
            dc = New DataColumn
            dc.ColumnName = "tipodb"
            dc.DataType = Type.GetType("System.String")
            dt.Columns.Add(dc)

            ' The table is bound before rows are added; rows added afterwards to the same table
            ' appear in the lookup.
            LookUpEdit1.Properties.DataSource = dt

            Dim rowdaimpostare As DataRow = Nothing

            TextEdit2.Properties.Items.Clear()

            If MMain.NT.AccountMCP(TextEdit1.Text).TokenAccount <> "" Then

            End If
            If MMain.NT.AccountMCP(TextEdit1.Text).Sistemi.Count > 0 Then


                Dim r As Integer = -1
                Dim r1 As Integer = 0
                Dim s1 As CSistema = Nothing
                For Each s As CSistema In MMain.NT.AccountMCP(TextEdit1.Text).Sistemi
                    ' Deleted systems are skipped, so r1 counts only listed systems and stays
                    ' aligned with the TextEdit2 items.
                    If s.Eliminato = False Then

                        TextEdit2.Properties.Items.Add(s.Etichetta)

                        ' The saved default database is preselected only when the selected account
                        ' is also the default account, compared without case.
                        If LCase(MMain.NT.DBDefault) = LCase(s.NomeSistema) And LCase(TextEdit1.Text) = LCase(MMain.NT.AccountDefault) Then
                            r = r1
                            s1 = s
                        End If

                        Dim ds As DataRow = dt.NewRow
                        ' Only cloud systems get a type label; every other case leaves tipo empty.
                        If s.Cloud = True Then
                            ds("tipo") = "CLOUD"
                        ElseIf s.VersionePRO = True Then
                            ds("tipo") = ""
                        ElseIf s.VersioneStandard = True Then
                            ds("tipo") = ""
                        Else
                            ds("tipo") = ""
                        End If

                        ds("nome") = s.Etichetta
                        ds("matricola") = s.NomeSistema
                        ds("tipodb") = ""
                        If s.TipoDB = CDati.TipoDataBase.Access Then
                            ds("tipodb") = "ACCES"
                        End If
                        If s.TipoDB = CDati.TipoDataBase.SQLServer Then
                            ds("tipodb") = "SQLSERVER"
                        End If
                        ' A cloud system that is neither Access nor SQL Server gets "-" instead of
                        ' an empty type.
                        If ds("tipodb") = "" And s.Cloud Then
                            ds("tipodb") = "-"
                        End If
                        dt.Rows.Add(ds)

                        If r = r1 Then
                            rowdaimpostare = ds
                        End If

                        r1 += 1
                    End If
                Next

                ' dt now refers to a sorted copy; the lookup stays bound to the original table,
                ' and the fallback below reads the row whose nome sorts first. For example, with
                ' labels "Zeta" and "Alfa", dt.Rows(0) is the "Alfa" system.
                dt.DefaultView.Sort = "nome"
                dt = dt.DefaultView.ToTable
                If r > -1 Then
                    ' rowdaimpostare is a row of the bound table, so setting EditValue to its
                    ' matricola selects the saved default database.
                    LookUpEdit1.EditValue = rowdaimpostare("matricola")
                    LookUpEdit1.RefreshEditValue()
                    TextEdit2.SelectedIndex = r

                    If Not IsNothing(s1) Then

                        TextEdit3.Text = s1.UtenteDefault
                    End If
                Else
                    If TextEdit2.Properties.Items.Count > 0 Then

                        TextEdit2.SelectedIndex = 0
                        For Each s As CSistema In MMain.NT.AccountMCP(TextEdit1.Text).Sistemi
                            If s.Eliminato = False And s.NomeSistema = CStr(dt.Rows(0)("matricola")) Then
                                TextEdit3.Text = s.UtenteDefault
                                Exit For
                            End If
                        Next
                        LookUpEdit1.EditValue = dt.Rows(0)("matricola")
                    End If
                End If

            End If

        End If

    End Sub

    ''' <summary>
    ''' The glyph button on either database editor refreshes the account from the server; an error
    ''' mentioning "token" leads to a password refresh, and a success reloads the accounts and shows
    ''' a confirmation.
    ''' </summary>
    Private Sub TextEdit2_ButtonPressed(sender As Object, e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) Handles TextEdit2.ButtonPressed, LookUpEdit1.ButtonPressed


        If e.Button.Kind() = DevExpress.XtraEditors.Controls.ButtonPredefines.Glyph Then


            Dim sincro As New CSincro
            If sincro.AggiornaAccount(MMain.NT.AccountMCP(TextEdit1.Text), Nothing, MMain.Errore) = False Then
                VisualizzaErrore(MMain.Errore.MessaggioErrore)

                If InStr(LCase(MMain.Errore.MessaggioErrore), "token") > 0 Then
                    If sincro.AggiornaPasswordAccount(MMain.NT.AccountMCP(TextEdit1.Text), Nothing, MMain.Errore) = False Then
                        VisualizzaErrore(MMain.Errore.MessaggioErrore)
                        Exit Sub
                    End If
                End If
            Else
                CaricaAccount()
                VisualizzaConferma(MMain.NT.TR("UPDATINGACCOUNTCORRECT"))
            End If

        End If

    End Sub

    ''' <summary>
    ''' While the fade is active, draws part of the PictureBox image over a copy of the allerta1
    ''' resource at opacity alpha, then paints the result at (46, 68, 300, 308). At alpha 1 the
    ''' copied area covers the overlay; at 0.3 it is drawn at 30% so the overlay shows through.
    ''' </summary>
    Private Sub PictureBox1_Paint(sender As Object, e As PaintEventArgs) Handles PictureBox1.Paint

        Dim f As New Font("Calibri", 11, FontStyle.Bold)

        If MMain.TipoNuovo <> -1 Then


            Dim bmptmp As Bitmap = My.Resources.Resources.allerta1.Clone
            Dim g As Graphics = Graphics.FromImage(bmptmp)
            ' Only the alpha row is scaled, so colours stay the same and only opacity changes.
            Dim colorMatrix As ColorMatrix = New ColorMatrix(New Single()() _
                            {New Single() {1, 0, 0, 0, 0},
                             New Single() {0, 1, 0, 0, 0},
                             New Single() {0, 0, 1, 0, 0},
                             New Single() {0, 0, 0, alpha, 0},
                             New Single() {0, 0, 0, 0, 1}})
            Dim imAtt As ImageAttributes = New ImageAttributes()
            imAtt.SetColorMatrix(colorMatrix, ColorMatrixFlag.Default, ColorAdjustType.Bitmap)
            ' The source rectangle starts at pixel (46, 68) of the PictureBox image, the same spot
            ' where the result is painted, so the covered area lines up with the background.
            g.DrawImage(PictureBox1.Image, New Rectangle(0, 0, PictureBox1.Image.Width, PictureBox1.Image.Height), 46, 68, PictureBox1.Image.Width, PictureBox1.Image.Height, GraphicsUnit.Pixel, imAtt)
            g.Dispose()
            Dim d As New Rectangle(46, 68, 300, 308)
            e.Graphics.DrawImage(bmptmp, d)
            bmptmp.Dispose()
            imAtt.Dispose()

            ' Once fully faded, Label8 shows the access text: the default-credentials text unless
            ' TipoNuovo is 1 and both fields hold something other than the literal compared below.
            If alpha <= 0 Then

                If MMain.TipoNuovo = 1 Then
                    If TextEdit3.Text = "admin" And TextEdit4.Text = "admin" Then
                        Label8.Text = MMain.NT.TR("FORACCESSPROGRAM") + vbCrLf + vbCrLf + MMain.NT.TR("USERNAME") + ":" + vbCrLf + MMain.NT.TR("ADMINB") + vbCrLf + MMain.NT.TR("PASSWORD") + ":" + vbCr + MMain.NT.TR("ADMINB") + vbCr + vbCr + MMain.NT.TR("ADVICECHANGEPASSWORDOPT")
                    Else
                        Label8.Text = MMain.NT.TR("INSERTUSERPASSFORACCESADMIN")
                    End If
                Else
                    Label8.Text = MMain.NT.TR("FORACCESSPROGRAM") + vbCrLf + vbCrLf + MMain.NT.TR("USERNAME") + ":" + vbCrLf + MMain.NT.TR("ADMINB") + vbCrLf + MMain.NT.TR("PASSWORD") + ":" + vbCr + MMain.NT.TR("ADMINB") + vbCr + vbCr + MMain.NT.TR("ADVICECHANGEPASSWORDOPT")
                End If

                Label7.Visible = True
                Label8.Visible = True
            End If
        End If
        f.Dispose()

    End Sub

    ''' <summary>
    ''' Draws the user and password captions in silver at one pixel left and two pixels down from
    ''' the labels' positions.
    ''' </summary>
    Private Sub PictureBox2_Paint(sender As Object, e As PaintEventArgs) Handles PictureBox2.Paint

        Dim f As New Font("Calibri", 9, FontStyle.Bold)
        e.Graphics.DrawString(Label4.Text, f, Brushes.Silver, Label4.Left - 1, Label4.Top + 2)
        e.Graphics.DrawString(Label5.Text, f, Brushes.Silver, Label5.Left - 1, Label5.Top + 2)

    End Sub

    ''' <summary>
    ''' Sets the lookup tooltip from the selected system: the file path for Access, or the server
    ''' and database parts of the SQL Server connection string, and copies its default user name
    ''' when one is set.
    ''' </summary>
    Private Sub LookUpEdit1_EditValueChanged(sender As Object, e As EventArgs) Handles LookUpEdit1.EditValueChanged
        Dim nsis As String = LookUpEdit1.EditValue
        If IsNothing(nsis) Then Exit Sub
        For Each s As CSistema In MMain.NT.AccountMCP(TextEdit1.Text).Sistemi
            If s.NomeSistema = nsis Then
                If s.TipoDB = CDati.TipoDataBase.Access Then
                    LookUpEdit1.ToolTip = s.PercorsoDataBase
                End If
                If s.TipoDB = CDati.TipoDataBase.SQLServer Then

                    ' The connection string is split on ";" and the first segment containing
                    ' "server=" and the first containing "database=" are joined, for example
                    ' "Server=srv;Database=db" gives "Server=srv   Database=db".
                    Dim e1() As String = Split(s.StringaDataBase, ";")
                    For Each ee As String In e1

                        If InStr(LCase(ee), "server=") > 0 Then
                            LookUpEdit1.ToolTip = ee
                            Exit For
                        End If

                    Next
                    For Each ee As String In e1

                        If InStr(LCase(ee), "database=") > 0 Then
                            LookUpEdit1.ToolTip = LookUpEdit1.ToolTip + "   " + ee
                            Exit For
                        End If

                    Next

                End If
                If s.UtenteDefault <> "" Then
                    TextEdit3.Text = s.UtenteDefault
                End If

                Exit For
            End If
        Next
    End Sub

    Private Sub NavButton4_ElementClick(sender As Object, e As DevExpress.XtraBars.Navigation.NavElementEventArgs) Handles NavButton4.ElementClick
        Dim s As New CSincro
        s.VaiACondizioni()
    End Sub

    ''' <summary>
    ''' The two tool buttons appear only while the password box holds the super password or a
    ''' non-empty white-label password.
    ''' </summary>
    Private Sub TextEdit4_TextChanged(sender As Object, e As EventArgs) Handles TextEdit4.TextChanged
        If TextEdit4.Text = MMain.SuperPassword Or (MMain.WhiteLabelPassword <> "" And TextEdit4.Text = MMain.WhiteLabelPassword) Then
            NavButton5.Visible = True
            NavButton6.Visible = True
        Else
            NavButton5.Visible = False
            NavButton6.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Ensures the system chosen in the lookup is the open one, logging in through Apertura when
    ''' none is open or another one is, then opens the script editor with its second button disabled
    ''' and Riga cleared. A successful login here does not close this form.
    ''' </summary>
    Private Sub NavButton5_ElementClick(sender As Object, e As DevExpress.XtraBars.Navigation.NavElementEventArgs) Handles NavButton5.ElementClick

        If IsNothing(MMain.NT.Sistema) = True Then
            If Me.Apertura() = False Then
                Exit Sub
            End If
        Else


            Dim nsis As String = LookUpEdit1.EditValue

            Dim Sis As CSistema = Nothing

            For Each s As CSistema In MMain.NT.AccountMCP(TextEdit1.Text).Sistemi
                If s.NomeSistema = nsis Then
                    Sis = s
                    Exit For
                End If
            Next
            If IsNothing(Sis) = False Then
                If Sis.NomeSistema <> MMain.NT.Sistema.NomeSistema Then
                    If Me.Apertura() = False Then
                        Exit Sub
                    End If
                End If
            End If

        End If

        Dim f As New FEditorScriptLUA
        f.Label1.Text = "Script LUA"

        ' aggiorna is called after Show, once the editor is on screen.
        f.SimpleButton2.Enabled = False
        f.SimpleButton2.Appearance.BackColor = Color.Gray
        f.Riga = Nothing
        f.Show()
        f.aggiorna()

    End Sub

    Private Sub FSplash_Closing(sender As Object, e As CancelEventArgs) Handles MyBase.Closing

    End Sub

    ''' <summary>
    ''' Opens the product website with the default handler.
    ''' </summary>
    Private Sub NavButton3_ElementClick(sender As Object, e As DevExpress.XtraBars.Navigation.NavElementEventArgs) Handles NavButton3.ElementClick

        Process.Start("https://www.product-site.example")

    End Sub

    ''' <summary>
    ''' Default parameterised property used as Me.VisualizzaAttesa(title, text) = True to show the
    ''' wait form with that caption and description, and = False to close it; Titolo and Descrizione
    ''' are ignored when closing.
    ''' </summary>
    Default Public WriteOnly Property VisualizzaAttesa(ByVal Titolo As String, ByVal Descrizione As String) As Object
        Set(value As Object)
            If value = True Then
                SplashScreenManager1.ShowWaitForm()
                SplashScreenManager1.SetWaitFormCaption(Titolo)
                SplashScreenManager1.SetWaitFormDescription(Descrizione)
            Else

                SplashScreenManager1.CloseWaitForm()

            End If
        End Set

    End Property

    Private Sub Label10_Click(sender As Object, e As EventArgs) Handles Label10.Click

        Process.Start(MMain.LinkDownload)

    End Sub

    ''' <summary>
    ''' Button 0 toggles masking of the password; button 1 refreshes the account password from the
    ''' server and confirms on success.
    ''' </summary>
    Private Sub TextEdit4_ButtonPressed(sender As Object, e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) Handles TextEdit4.ButtonPressed

        If e.Button.Index = 0 Then
            If TextEdit4.Properties.UseSystemPasswordChar = True Then
                TextEdit4.Properties.UseSystemPasswordChar = False
            Else
                TextEdit4.Properties.UseSystemPasswordChar = True
            End If

            Exit Sub

        End If

        If e.Button.Index = 1 Then

            Dim sincro As New CSincro
            If sincro.AggiornaPasswordAccount(MMain.NT.AccountMCP(TextEdit1.Text), Nothing, MMain.Errore) = False Then
                VisualizzaErrore(MMain.Errore.MessaggioErrore)
                Exit Sub
            End If
            VisualizzaConferma(MMain.NT.TR("UPDATINGACCOUNTCORRECT"))

        End If

    End Sub


    ''' <summary>
    ''' Same system check as NavButton5, but after a new login it also runs ProcedureInizio with the
    ''' SuperU flag and reloads the base table list before opening the AI guide window on top.
    ''' </summary>
    Private Sub NavButton6_ElementClick(sender As Object, e As DevExpress.XtraBars.Navigation.NavElementEventArgs) Handles NavButton6.ElementClick
        If IsNothing(MMain.NT.Sistema) = True Then
            If Me.Apertura() = False Then
                Exit Sub
            End If
            ' The table list is cleared before CaricaTabelleBase so tables of a previously opened
            ' system do not remain.
            MMain.NT.Sistema.ProcedureInizio(MMain.NT.SuperU, MMain.Errore)
            MMain.DB.ElencoTabelleDB.Clear()
            MMain.DB.CaricaTabelleBase(MMain.NT.Sistema, MMain.Errore)
        Else


            Dim nsis As String = LookUpEdit1.EditValue

            Dim Sis As CSistema = Nothing

            For Each s As CSistema In MMain.NT.AccountMCP(TextEdit1.Text).Sistemi
                If s.NomeSistema = nsis Then
                    Sis = s
                    Exit For
                End If
            Next
            If IsNothing(Sis) = False Then
                If Sis.NomeSistema <> MMain.NT.Sistema.NomeSistema Then
                    If Me.Apertura() = False Then
                        Exit Sub
                    End If
                    MMain.NT.Sistema.ProcedureInizio(MMain.NT.SuperU, MMain.Errore)
                    MMain.DB.ElencoTabelleDB.Clear()
                    MMain.DB.CaricaTabelleBase(MMain.NT.Sistema, MMain.Errore)
                End If
            End If

        End If

        Dim fp As New FGuidaAI
        fp.TopMost = True
        fp.Show()

    End Sub
End Class
