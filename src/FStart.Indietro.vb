' Runs the Back step and shared helpers of a multi-page setup wizard whose pages are tabs of
' XtraTabControl1 and whose caption bar is NavTesto on TileNavPane1. The constructor fills the
' captions, then VisualizzaConferma and VisualizzaErrore flash a coloured message until Timer1
' restores the caption last stored through Titolo. CreazioneFinaleUtente and CaricaTemplateOnLine
' move the wizard to template or database pages after the account step, and InstallaLicenza
' records a downloaded key in sSistema.PortaChiavi. NavIndietro_ElementClick picks the previous
' page from the current tab page, the Storia value and form-level flags such as NUOVO, EsisteInfo
' and EsisteContatori.
Imports System.IO
Imports System.Net
Imports System.IO.Compression
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraBars.Navigation
Imports DevExpress.XtraEditors.DXErrorProvider
Imports DevExpress.XtraBars
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports System.Net.Mail
Imports System.ComponentModel
Imports Zenrerex.CPocketSell


Partial Class FStart
    Inherits DevExpress.XtraEditors.XtraForm

    ''' <summary>
    ''' Sets skin and icon, arms Timer1 and Timer3 as stopped 3-second timers with their Tick
    ''' handlers, and fills labels, placeholders, grid captions and radio descriptions with
    ''' NT.TR/NT.TRI texts before the form is shown.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        InitializeComponent()
        LookAndFeel.SkinName = MMain.SkinFinestra
        Me.Icon = My.Resources.AppIcon
        ' Stopping before attaching the handler means no tick fires until VisualizzaConferma or
        ' VisualizzaErrore starts Timer1, so each message stays up for about 3000 ms.
        Timer1.Stop()
        Timer1.Interval = 3000
        AddHandler Timer1.Tick, AddressOf Timer1_Tick
        ' Timer3 gets the same 3000 ms interval and stays stopped here; NavIndietro_ElementClick
        ' also stops it.
        Timer3.Stop()
        Timer3.Interval = 3000
        AddHandler Timer3.Tick, AddressOf Timer3_Tick
        LabelControl9.Text = NT.TR("SELECTTEMPLATE")
        LabelControl8.Text = NT.TR("USESOFTWITHOUTREG")
        LabelControl10.Text = NT.TR("INSERTACCOUNTLOCALNAME")
        LabelControl6.Text = NT.TR("ENDCONFIGURATION")
        LabelControl2.Text = NT.TR("INFOINFO")
        LabelControl4.Text = NT.TR("INFOCOUNT")
        LabelControl5.Text = NT.TR("INFOCONST")
        ' Label4 text depends on SuperSEME, and every "*n*" marker in the chosen text becomes a
        ' line break.
        If SuperSEME = SuperSemi.Zenrerex Then
            Label4.Text = Replace(NT.TR("TRYFOREVER"), "*n*", vbCrLf)
        Else
            Label4.Text = Replace(NT.TR("TRYFORFREE"), "*n*", vbCrLf)
        End If

        HyperlinkLabelControl2.Text = NT.TR("INFODATAAFTER")
        RadioGroup1.SelectedIndex = 0
        RadioGroup2.SelectedIndex = 0
        LabelControl11.Text = NT.TR("INSERTACCOUNT")
        LabelControl13.Text = NT.TR("CREATENEWACCOUNTD")
        LabelControl12.Text = NT.TR("DESCLOCALDB")
        LabelControl15.Text = NT.TR("INSERTYOURDATA2")
        LabelControl16.Text = NT.TR("DESCCOUNT")
        LabelControl17.Text = NT.TR("DESCCOSTANT")

        LabelControl3.Text = NT.TR("CONSTR")
        Label26.Text = NT.TR("QUESTNUSER")

        LinkLabel1.Text = NT.TR("ACCEPTCONDITION")

        NavChiudi.Visible = False
        NavTesto.Caption = NT.TR("READY")
        NavIndietro.Caption = NT.TR("BACK")
        NavAvanti.Caption = NT.TR("FORWARD")
        NavChiudi.Caption = NT.TR("CLOSE")

        Label1.Text = NT.TRI("WELCOME1")
        Label2.Text = NT.TRI("WELCOMEDESC1")
        ' Every "*A*" marker in the welcome description is replaced by a line break.
        Label2.Text = Replace(Label2.Text, "*A*", vbCrLf)

        PictureBox3.Image = My.Resources.start1
        PictureBox21.Image = My.Resources.Resources.checkmail256

        GridColumn1.Caption = NT.TR("COUNTER")
        GridColumn4.Caption = NT.TR("NUMBER")
        GridColumn5.Caption = NT.TR("MASK")
        GridColumn3.Caption = NT.TR("CONSTANTDESC")

        HyperlinkLabelControl1.Text = NT.TR("LOSTPASSWORD?")

        Label3.Text = NT.TR("CHECKADULT")
        CTestone1.PlaceHolder = NT.TR("NAME")
        CTestone3.PlaceHolder = NT.TR("PASSWORD")
        CTestone2.PlaceHolder = NT.TR("MAIL")
        CTestone6.PlaceHolder = NT.TR("REPEATPASSWORD")
        ' The second password and mail fields reuse the placeholders already set on CTestone3 and
        ' CTestone2.
        CTestone4.PlaceHolder = CTestone3.PlaceHolder
        CTestone5.PlaceHolder = CTestone2.PlaceHolder
        CTestone8.PlaceHolder = NT.TR("DBPATH")
        CTestone7.PlaceHolder = NT.TR("DBNAME")

        CTestone10.PlaceHolder = NT.TR("DBNAME")
        CTestone9.PlaceHolder = NT.TR("PATHTEMPLATE")

        RadioGroup1.Properties.Items(0).Description = NT.TR("CONTINUEWITHOUTREG")
        RadioGroup1.Properties.Items(1).Description = NT.TR("IHAVEACCOUNT")
        RadioGroup1.Properties.Items(2).Description = NT.TR("CREATENEWACCOUNT2")
        RadioGroup2.Properties.Items(0).Description = NT.TR("CREATELOCALDB")
        RadioGroup2.Properties.Items(1).Description = NT.TR("CONNECTDBEXIST")
        RadioGroup2.Properties.Items(2).Description = NT.TR("ADVANCEDCONNECTION")
        RadioGroup3.Properties.Items(0).Description = NT.TR("DBEMPTY")
        RadioGroup3.Properties.Items(1).Description = NT.TR("ACTUALDB")
        RadioGroup3.Properties.Items(2).Description = NT.TR("LOADTEMPLATEONLINE")
        RadioGroup3.Properties.Items(3).Description = NT.TR("LOADTEMPLATEDB")
        RadioGroup3.Properties.Items(4).Description = NT.TR("DBEXISTING")

        Label8.Text = NT.TR("PERMONTH")
        Label9.Text = NT.TR("PERMONTH")
        Label11.Text = NT.TR("PERMONTH")


        PictureBox9.Image = My.Resources.terra
        PictureBox10.Image = My.Resources.saturno
        PictureBox11.Image = My.Resources.giove
        PictureBox8.Image = My.Resources.icona_cloud_little

        ' Gives CModelliOnLine1 a reference back to this form.
        CModelliOnLine1.FORMSTART = Me

        Me.Text = MMain.SiglaProgramma
        ' Collapses row 1 of TableLayoutPanel4 to zero height at startup.
        TableLayoutPanel4.RowStyles(1).Height = 0.0F
        ' The lost-password link is only shown when LinkResetPW is not empty.
        If LinkResetPW = "" Then
            HyperlinkLabelControl1.Visible = False
        End If

        ' The fifth RadioGroup3 option (index 4) starts disabled.
        RadioGroup3.Properties.Items(4).Enabled = False

        LabelControl7.Text = NT.TR("CHECKMAIL")
        LabelControl18.Text = NT.TR("SENDCHECKMAIL")
        LabelControl20.Text = NT.TR("SENDCHECKMAIL2")

        HyperlinkLabelControl3.Text = NT.TR("RESENDCHECKMAIL")

        CTestone11.PlaceHolder = NT.TR("INSERCODEMAIL")
    End Sub
    ''' <summary>
    ''' Resting caption that Timer1_Tick puts back after a temporary message.
    ''' </summary>
    Dim _Titolo As String = ""
    ''' <summary>
    ''' Setting Titolo both stores the caption and shows it at once, so later messages revert to
    ''' this value.
    ''' </summary>
    Private WriteOnly Property Titolo() As String
        Set(ByVal value As String)
            _Titolo = value
            NavTesto.Caption = _Titolo
        End Set
    End Property

    ''' <summary>
    ''' Shows a green message; stopping and restarting Timer1 gives a new message a full 3 seconds
    ''' even when an earlier one is still pending.
    ''' </summary>
    Public Sub VisualizzaConferma(ByVal Messaggio As String)
        If Timer1.Enabled = True Then Timer1.Stop()
        NavTesto.Caption = Messaggio
        TileNavPane1.Appearance.BackColor = Color.ForestGreen
        Timer1.Start()
    End Sub

    ''' <summary>
    ''' Same as VisualizzaConferma but with an IndianRed background.
    ''' </summary>
    Public Sub VisualizzaErrore(ByVal Messaggio As String)
        If Timer1.Enabled = True Then Timer1.Stop()
        NavTesto.Caption = Messaggio
        TileNavPane1.Appearance.BackColor = Color.IndianRed
        Timer1.Start()

    End Sub
    ''' <summary>
    ''' The field initializer runs right after MyBase.New, so Timer1 exists when the constructor
    ''' body configures it.
    ''' </summary>
    Dim Timer1 As New System.Windows.Forms.Timer
    ''' <summary>
    ''' The handler does not stop Timer1, so it keeps restoring the title every 3 seconds until the
    ''' next Stop.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal obj As Object, ByVal e As EventArgs)
        NavTesto.Caption = _Titolo
        ' RGB 70,73,88 is the pane colour that NavIndietro_ElementClick also restores.
        TileNavPane1.Appearance.BackColor = Color.FromArgb(255, 70, 73, 88)
    End Sub

    ''' <summary>
    ''' When NUOVO is set, stores SAccount in NT.AccountMCP under its NomeAccount and saves that
    ''' collection, stopping on a save error; then either builds a database from the default
    ''' template, opens template selection, or, when not NUOVO, opens the database-type page
    ''' XtraTabPage8.
    ''' </summary>
    Private Sub CreazioneFinaleUtente()
        If NUOVO = True Then
            TipoNuovo = 1
            If NuovoUtenteCloud = False Then
                NuovoUsername = "admin"
                NuovaPassword = "admin"

            Else
                NuovoUsername = "admin"
                NuovaPassword = "admin"
            End If
            ' Removing an existing entry first leaves a single entry per account name, so the Add
            ' below never meets a key already present.
            If NT.AccountMCP.ContainsKey(SAccount.NomeAccount) = True Then
                NT.AccountMCP.Remove(SAccount.NomeAccount)
            End If
            NT.AccountMCP.Add(SAccount.NomeAccount, SAccount)
            If NT.SalvaSettaggiMCP(NT.AccountMCP, NT.CNMCP, Errore) = False Then
                VisualizzaErrore(Errore.CodiceErrore)
                WebBrowser1.Visible = True
                VisualizzaAttesa() = False
                Exit Sub
            End If
        End If
        VisualizzaAttesa() = False
        NuovoAccount = True
        Timer2.Enabled = False

        If NUOVO = True Then
            VisualizzaAttesa(NT.TR("LOADTEMPLATEONLINE"), NT.TR("UPLOADTEMPONLINE")) = True
            Dim Template As String = ""
            ' An empty result from NT.CercaTemplateDefault sends the user to pick a template; a
            ' non-empty one is passed to CreaDBDaTemplate with the name fields set to the
            ' DBSTANDARD text.
            Template = NT.CercaTemplateDefault
            VisualizzaAttesa() = False
            If Template <> "" Then
                CTestone7.TestoInserito = NT.TR("DBSTANDARD")
                CTestone10.TestoInserito = NT.TR("DBSTANDARD")
                If CreaDBDaTemplate(Template, Errore) = False Then
                    VisualizzaErrore(Errore.MessaggioErrore)
                    WebBrowser1.Enabled = True
                    VisualizzaAttesa() = False
                    Exit Sub
                End If
            Else
                Titolo = NT.TR("SELECTMODELDB")
                CTestone7.TestoInserito = NT.TR("DBSTANDARD")
                CTestone10.TestoInserito = NT.TR("DBSTANDARD")
                NavIndietro.Visible = False
                ' Preselects the third RadioGroup3 option, whose description is the
                ' LOADTEMPLATEONLINE text, before showing XtraTabPage2.
                RadioGroup3.SelectedIndex = 2
                XtraTabControl1.SelectedTabPage = XtraTabPage2
                Exit Sub
            End If
        Else
            VisualizzaAttesa() = False
            Titolo = NT.TR("SELECTTYPEDB")
            NavIndietro.Visible = False
            XtraTabControl1.SelectedTabPage = XtraTabPage8
        End If
    End Sub
    ''' <summary>
    ''' Fetches the template list through CSincro.RecuperaTemplate while a wait indicator is shown,
    ''' hands it to CModelliOnLine1 and opens XtraTabPage3; returns False with Errore filled on a
    ''' Nothing result or any exception.
    ''' </summary>
    Private Function CaricaTemplateOnLine() As Boolean
        Try
            Dim MR As New CSincro
            VisualizzaAttesa(NT.TR("LOADTEMPLATEONLINE"), NT.TR("UPLOADTEMPONLINE")) = True
            Dim Dati As Dictionary(Of String, Object) = MR.RecuperaTemplate(Errore, "")
            ' The wait indicator is cleared before the Nothing check, so it is hidden whether or
            ' not data came back.
            VisualizzaAttesa() = False
            If IsNothing(Dati) Then
                VisualizzaErrore(Errore.MessaggioErrore)
                Return False
            End If
            CModelliOnLine1.ElencoTemplate = Dati
            ' Clearing LinkTemplate stops a previously chosen template link from carrying over to
            ' the new list.
            CModelliOnLine1.LinkTemplate = ""
            XtraTabControl1.SelectedTabPage = XtraTabPage3
            If NUOVO Then NavIndietro.Visible = True
        Catch ex As Exception
            ' Exceptions are recorded as E337X in the shared Errore as well as shown, so callers
            ' can read the cause after the False return.
            Errore.CodiceErrore = "E337X"
            Errore.MessaggioErrore = ex.Message
            VisualizzaAttesa() = False
            VisualizzaErrore(ex.Message)
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Returns True with no work when LinkAcquisto or GGUIDAcquisto is empty. Otherwise it reads
    ''' the KEY value from the JSON at LinkAcquisto, rejects it with E000 when already paired with
    ''' this PC, marks the purchase through CSincro, then appends the PC/key pair to
    ''' sSistema.PortaChiavi and saves.
    ''' </summary>
    Public Function InstallaLicenza(ByRef errore As CErrore) As Boolean
        ' Reset first so a True return never carries an error left from an earlier call.
        errore.Reset()
        If LinkAcquisto = "" Or GGUIDAcquisto = "" Then Return True
        Try
            Dim wc As New WebClient()
            ' The whole response is parsed as a string-keyed dictionary; a missing "KEY" entry
            ' throws KeyNotFoundException, which the Catch turns into E337V.
            Dim Dati As Dictionary(Of String, Object) = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(New StreamReader(wc.OpenRead(LinkAcquisto)).ReadToEnd())
            Dim Trovato As Boolean = False
            For Each R As JObject In sSistema.PortaChiavi
                ' A match needs both the key and this PC's serial: with an entry {PC:"X",CH:"K"},
                ' serial "Y" and KEY "K", nothing matches and the pair {PC:"Y",CH:"K"} is added.
                If R("CH").ToString = Dati("KEY").ToString And R("PC").ToString = NT.SerialePC Then
                    Trovato = True
                    Exit For
                End If
            Next
            If Trovato = True Then

                errore.CodiceErrore = "E000"
                errore.MessaggioErrore = NT.TR("LICENSEALREADYINSTALL")
                Return False
            End If
            Dim MR As New CSincro
            ' The purchase is marked before any local change, and the key is added and saved only
            ' after this call succeeds.
            If MR.MarcaPacchettoMyNiosUsato(SAccount, GGUIDAcquisto, errore) = False Then
                Return False
            End If
            Dim A As New JObject
            A.Add("PC", NT.SerialePC)
            A.Add("CH", Dati("KEY").ToString)
            sSistema.PortaChiavi.Add(A)
            NT.ControllaChiavi(sSistema)
            If sSistema.SalvaSettaggiSO(errore) = False Then
                Return False
            End If
        Catch ex As Exception
            errore.CodiceErrore = "E337V"
            errore.MessaggioErrore = ex.Message
            Return False
        End Try

        Return True
    End Function
    ''' <summary>
    ''' Stops Timer1 and Timer3 and resets the pane colour so a pending message cannot overwrite the
    ''' new title, then chooses the previous page from the current tab page and Storia.
    ''' </summary>
    Private Sub NavIndietro_ElementClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.Navigation.NavElementEventArgs) Handles NavIndietro.ElementClick
        Timer1.Stop()
        Timer3.Stop()
        TileNavPane1.Appearance.BackColor = Color.FromArgb(255, 70, 73, 88)
        ' From XtraTabPage20, returns to XtraTabPage9, disables the resend link and resets the
        ' countdown to 120 seconds, shown as "-02:00", with Timer4 stopped.
        If XtraTabControl1.SelectedTabPage.Equals(XtraTabPage20) Then
            XtraTabControl1.SelectedTabPage = XtraTabPage9
            Titolo = NT.TR("INSERTACCOUNTNEW")
            NavIndietro.Visible = True
            HyperlinkLabelControl3.Enabled = False
            contasecondimail = 120
            LabelControl21.Text = "-02:00"
            Timer4.Enabled = False
            Exit Sub
        ElseIf XtraTabControl1.SelectedTabPage.Equals(XtraTabPage19) Then
            XtraTabControl1.SelectedTabPage = XtraTabPage18
            NavTesto.Caption = NT.TR("SELCLOUDTYPE")
            NavAvanti.Enabled = True
            NavAvanti.Visible = False
            NavAvanti.Appearance.BackColor = NavIndietro.Appearance.BackColor
            Exit Sub
        ElseIf XtraTabControl1.SelectedTabPage.Equals(XtraTabPage3) Then
            If Storia = TipoStoria.NuovoDataBaseCloud Then NavIndietro.Visible = False
            ' While CModelliOnLine1 is past its first screen, Back only returns that control to
            ' its first page and the tab stays on XtraTabPage3; otherwise control falls through to
            ' the Storia branches.
            If CModelliOnLine1.PrimaSchermata = False Then
                CModelliOnLine1.TornaPrimaPagina()
                Exit Sub
            End If
        End If
        If Storia = TipoStoria.NuovoDataBaseCloud Then
            ' From XtraTabPage10 this reloads the online templates, and the wizard moves to
            ' XtraTabPage3 only if loading succeeds.
            If XtraTabControl1.SelectedTabPage.Equals(XtraTabPage10) Then
                NavIndietro.Visible = False
                NavAvanti.Visible = True
                Titolo = NT.TR("SELECTMODELDB")
                CaricaTemplateOnLine()

            ElseIf XtraTabControl1.SelectedTabPage.Equals(XtraTabPage18) Then
                NavIndietro.Visible = True
                NavAvanti.Visible = True
                Titolo = NT.TR("INSERTNAMEDBTOCREATE")
                LabelControl14.Text = NT.TR("")
                PictureBox17.Image = My.Resources.Resources.database256
                CTestone7.TestoInserito = CModelliOnLine1.NomeTemplate
                CTestone10.TestoInserito = CModelliOnLine1.NomeTemplate
                CTestone8.Visible = False
                XtraTabControl1.SelectedTabPage = XtraTabPage10
            End If
        ElseIf Storia = TipoStoria.AggiungiTemplate Then
            If XtraTabControl1.SelectedTabPage.Equals(XtraTabPage3) Then
                NavIndietro.Visible = False
                Titolo = NT.TR("")
                XtraTabControl1.SelectedTabPage = XtraTabPage10
            End If
        ElseIf Storia = TipoStoria.NuovaInstallazione Or Storia = TipoStoria.AggiungiDataBase Then


            If XtraTabControl1.SelectedTabPage.Equals(XtraTabPage16) Then
                NavAvanti.Enabled = True
                ' Nothing clears the explicit background, so Forward goes back to its default
                ' look.
                NavAvanti.Appearance.BackColor = Nothing
                XtraTabControl1.SelectedTabPage = XtraTabPage9
            ElseIf XtraTabControl1.SelectedTabPage.Equals(XtraTabPage4) Then
                NavIndietro.Visible = True
                XtraTabControl1.SelectedTabPage = XtraTabPage2
            ElseIf XtraTabControl1.SelectedTabPage.Equals(XtraTabPage3) Then
                If NUOVO = True Then
                    NavIndietro.Visible = False
                End If
                XtraTabControl1.SelectedTabPage = XtraTabPage2
            ElseIf XtraTabControl1.SelectedTabPage.Equals(XtraTabPage13) Then
                If EsisteContatori = True Then
                    Titolo = NT.TR("INSERTVALUECOUNTER")
                    NavIndietro.Visible = False
                    XtraTabControl1.SelectedTabPage = XtraTabPage12
                    ' This overrides the visibility set just above, so on XtraTabPage12 the Back
                    ' button is visible exactly when EsisteInfo is True.
                    If EsisteInfo = False Then
                        NavIndietro.Visible = False
                    Else
                        NavIndietro.Visible = True
                    End If
                Else
                    If EsisteInfo = True Then
                        Titolo = NT.TR("INSERTYOURDATA")
                        NavIndietro.Visible = False
                        XtraTabControl1.SelectedTabPage = XtraTabPage11
                        NavIndietro.Visible = False
                    End If
                End If
            ElseIf XtraTabControl1.SelectedTabPage.Equals(XtraTabPage12) Then
                If EsisteInfo = True Then
                    Titolo = NT.TR("INSERTYOURDATA")
                    NavIndietro.Visible = False
                    XtraTabControl1.SelectedTabPage = XtraTabPage11
                    NavIndietro.Visible = False
                End If
            ElseIf XtraTabControl1.SelectedTabPage.Equals(XtraTabPage6) Or XtraTabControl1.SelectedTabPage.Equals(XtraTabPage7) Or
                XtraTabControl1.SelectedTabPage.Equals(XtraTabPage9) Then
                Titolo = NT.TR("SELECTTYPEACCOUNTTOC")
                NavIndietro.Visible = False
                XtraTabControl1.SelectedTabPage = XtraTabPage5
            ElseIf XtraTabControl1.SelectedTabPage.Equals(XtraTabPage10) And SAccount.UtenteRegistrato = False Then

                If Storia = TipoStoria.NuovaInstallazione Then

                    Titolo = NT.TR("INSERTACCOUNTLOCALNAME")
                    ' An empty name field is filled with the ANONYMOUS text before the page is
                    ' shown again.
                    If CTestone1.TestoInserito = "" Then CTestone1.TestoInserito = NT.TR("ANONYMOUS")

                    NavIndietro.Visible = True
                    XtraTabControl1.SelectedTabPage = XtraTabPage6
                ElseIf Storia = TipoStoria.AggiungiDataBase Then
                    Titolo = NT.TR("SELECTTYPEDB")
                    NavIndietro.Visible = False
                    XtraTabControl1.SelectedTabPage = XtraTabPage8
                End If
            ElseIf XtraTabControl1.SelectedTabPage.Equals(XtraTabPage10) And SAccount.UtenteRegistrato = True Then
                If RadioGroup2.SelectedIndex = 0 Then
                    ' Index 2 reloads the online templates; any other choice shows XtraTabPage2,
                    ' with index 2 preselected when NUOVO is set.
                    If RadioGroup3.SelectedIndex = 2 Then
                        CaricaTemplateOnLine()
                    Else
                        Titolo = NT.TR("SELECTMODELDB")
                        If NUOVO Then
                            RadioGroup3.SelectedIndex = 2
                        End If
                        XtraTabControl1.SelectedTabPage = XtraTabPage2
                    End If
                End If
            ElseIf XtraTabControl1.SelectedTabPage.Equals(XtraTabPage2) Then
                VisualizzaAttesa() = False
                Titolo = NT.TR("SELECTTYPEDB")
                NavIndietro.Visible = False
                XtraTabControl1.SelectedTabPage = XtraTabPage8
            End If
        End If
    End Sub

End Class
