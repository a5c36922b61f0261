' Builds the main window's loading layout and runs a tick handler that polls a remote service,
' starts silent cloud syncs and rebuilds the window title from licence, account and sync state.
' ScattoOrologio is the hub. It marshals itself onto the main form's thread, sends a one-off
' message request when CercoMessaggio is set, and uses the ContaSinc and ContaOrologio tick
' counters to decide when to sync and when to re-check the login token. RicevutoMessaggio handles
' the message download when it completes and shows any message the server returned.
Imports DevExpress.XtraBars
Imports TXTextControl
Imports DevExpress.XtraBars.Navigation
Imports System.Threading
Imports DevExpress.Utils
Imports Newtonsoft.Json
Imports System.Net

Partial Class FMain
    Inherits DevExpress.XtraEditors.XtraForm

#Region " 1 - DICHIARAZIONI VARIABILI "

    Public WithEvents PM As PopupMenu

#End Region

#Region " 2 - DEFINIZIONE VARIABILI PERSONALI "

    Private AltezzaChiamami As Integer = 30
    Public ElencoImmagini As New ImageCollection
    Public ElencoIcone As New ImageCollection
    Public BottoniMenuPop As New List(Of DevExpress.XtraBars.BarItem)
    ''' <summary>
    ''' ScattoOrologio replaces this instance on each token check. Because it is declared
    ''' WithEvents, any Handles w.… handler moves to the new instance.
    ''' </summary>
    Private WithEvents w As New System.Net.WebClient

    ''' <summary>
    ''' Starts at 10 so the first tick already passes the &gt;= 10 test and checks the token at
    ''' once. After that the counter goes 0, 1 … 10, so the check repeats every 11 ticks (ticks 1,
    ''' 12, 23…).
    ''' </summary>
    Private ContaOrologio As Integer = 10
    ''' <summary>
    ''' Reset to 1 rather than 0 so the sync interval equals the setting. With
    ''' SincronizzazioneAutomatica = 3 the counter goes 1→2, 2→3, then 3 ≥ 3 triggers a sync on
    ''' every third tick.
    ''' </summary>
    Private ContaSinc As Integer = 1
    ''' <summary>
    ''' When True, the next tick sends exactly one message request and then clears the flag.
    ''' </summary>
    Private CercoMessaggio As Boolean = False

    Public Moduli As New List(Of CDati.CModulo)
    Public VociMenu As New List(Of CVoceMenu)
    Dim GiraIcona As Boolean = False
    Dim ContaIcona As Integer = 1

#End Region

#Region " NavBar Aggiorna "

    ''' <summary>
    ''' The flyout is closed before the accordion selection is cleared, so no popup stays open for
    ''' an element that is no longer selected.
    ''' </summary>
    Sub DeselezionaVoce()
        If FlyoutPanel1.IsPopupOpen = True Then
            FlyoutPanel1.HidePopup()
        End If
        AccordionControl1.SelectedElement = Nothing
    End Sub

#End Region

#Region " 5 - CARICAMENTO FORM "

    'Finestra principale che contiene tutto il programma
    Public Sub New()
        InitializeComponent()
        MyBase.Icon = My.Resources.AppIcon
        ContenitoreTAB.ShowTabHeader = DefaultBoolean.False
        TableLayoutPanel1.Dock = DockStyle.Fill
        Label1.Text = MMain.NT.TRI("LOADPROGRAM")
        ' The form opens on a loading screen: Panel1 fills the window with the loading label while
        ' the real layout stays hidden. VisualizzaErroreIniziale later reuses this same panel.
        TableLayoutPanel1.Visible = False
        Panel1.Visible = True
        Panel1.Dock = DockStyle.Fill
        PictureBox1.Dock = DockStyle.Fill
        TileNavPane3.Appearance.BackColor = Color.FromArgb(255, 30, 39, 48)
        TileNavPane4.Appearance.BackColor = Color.FromArgb(255, 30, 39, 48)
        TableLayoutPanel2.BackColor = Color.FromArgb(255, 30, 39, 48)
        TableLayoutPanel3.BackColor = Color.FromArgb(255, 30, 39, 48)
        TableLayoutPanel4.BackColor = Color.FromArgb(255, 30, 39, 48)
        TileNavPane1.Appearance.BackColor = MMain.NT.ColoreSfondoMenu
        AccordionControl1.Appearance.AccordionControl.BackColor = MMain.NT.ColoreSfondoMenu
        ' Setting the width or height to 0 collapses the second column and the second row until
        ' other code resizes them.
        TableLayoutPanel5.ColumnStyles(1).Width = 0
        TableLayoutPanel4.RowStyles(1).Height = 0
        AccordionControlElement4.Text = MMain.NT.TR("COMPLETELIST")
        AccordionControlElement5.Text = MMain.NT.TR("ARCHIVES")
        CNotifiche1.Visualizzazione = CNotifiche.TipoVisualizzazione.Prossime
        NavButton2.Caption = MMain.NT.TR("READY")
        CreaSuperTip(NavButton12, MMain.NT.TR("OPTIONS"))
        CreaSuperTip(NavButton13, MMain.NT.TR("REPORTS"))
        ' Capitalises only the first letter of the program name, so "NOTEPAD" becomes "My
        ' Notepad".
        CreaSuperTip(NavButton14, "My " & UCase(Mid(MMain.NomeProgramma, 1, 1)) & LCase(Mid(MMain.NomeProgramma, 2)))
        CreaSuperTip(NavButton15, MMain.NT.TR("ADDCOMPONENTS"))
        CreaSuperTip(NavButton4, MMain.NT.TR("NOTIFY"))
        CreaSuperTip(NavButton10, MMain.NT.TR("HELP"))
        CreaSuperTip(NavButton3, MMain.NT.TR("SYNC"))
        CreaSuperTip(NavButton7, MMain.NT.TR("ADD"))
        CreaSuperTip(NavButton6, MMain.NT.TR("ACTIONS"))
        CreaSuperTip(NavButton9, MMain.NT.TR("TOOLS"))
        Label2.Text = MMain.NT.TRI("CALLME")
        Messaggio.Messaggio = ""
        ' The 50 ms animation timer is created and wired here but not started. A
        ' System.Timers.Timer raises Elapsed on a thread-pool thread unless a SynchronizingObject
        ' is set.
        tricona = New System.Timers.Timer
        tricona.Interval = 50
        AddHandler tricona.Elapsed, AddressOf AnimazioneIconaSinc
        NavButton19.Glyph = My.Resources.Resources.robot32
        NavButton19.Caption = ""
        NavButton19.Visible = False
    End Sub

    ''' <summary>
    ''' Returns True only when the welcome page is enabled and it also has a non-empty title.
    ''' </summary>
    Public Function IsBenvenutoCompilato() As Boolean
        If MMain.NT.Sistema.VediBenvenuto = True And MMain.NT.Sistema.TitoloBenvenuto <> "" Then
            Return True
        Else
            Return False
        End If
    End Function

#End Region

#Region " WEB REQUEST "


    ''' <summary>
    ''' If the download failed, reading e.Result throws. A missing "message" key makes Item throw
    ''' too. The empty Catch swallows both, so nothing is shown.
    ''' </summary>
    Private Sub RicevutoMessaggio(ByVal sender As Object, ByVal e As System.Net.DownloadDataCompletedEventArgs)
        Try
            Dim jsonresult As Dictionary(Of String, Object) = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(System.Text.Encoding.UTF8.GetString(e.Result))
            Dim msg As Newtonsoft.Json.Linq.JObject
            If Not IsNothing(jsonresult.Item("message")) Then
                msg = CType(jsonresult.Item("message"), Newtonsoft.Json.Linq.JObject)
                If msg.Item("type").ToString = "popup" Then
                    ' The first alert button is hidden only for this Show call and is restored
                    ' afterwards. The tag array carries the link and a 0 (popup) or 1 (webview)
                    ' kind flag.
                    AL.Buttons(0).Visible = False
                    AL.Show(MMain.FM, MMain.NT.TR("INFO"), msg.Item("message").ToString, "", My.Resources.Resources.star64, New Object() {"MESSAGGIO", 0, msg.Item("link").ToString})
                    AL.Buttons(0).Visible = True
                End If
                If msg.Item("type").ToString = "webview" Then
                    AL.Buttons(0).Visible = False
                    AL.Show(MMain.FM, MMain.NT.TR("MESSAGE"), msg.Item("message").ToString, "", My.Resources.Resources.message64, New Object() {"MESSAGGIO", 1, msg.Item("link").ToString})
                    AL.Buttons(0).Visible = True
                End If
            End If
        Catch ex As Exception

        End Try

    End Sub


#End Region

#Region " VERIFICA TOKEN LOGIN "

    Public Sub ScattoOrologio(state As Object)
        Try
            ' On a worker thread the method re-enters itself through a synchronous Invoke, so
            ' everything below runs on the UI thread.
            If MMain.FM.InvokeRequired Then
                Dim d As New CallBackScattaOrologio(AddressOf ScattoOrologio)
                MMain.FM.Invoke(d, New Object() {CType(state, Object)})
            Else

                If CercoMessaggio = True Then
                    'Richiedo i messaggi
                    Dim webNews As New WebClient
                    AddHandler webNews.DownloadDataCompleted, AddressOf RicevutoMessaggio
                    webNews.DownloadDataAsync(New Uri("https://app.service.example/_master/?action=client_message&ida=" & MMain.NT.IDAnonimo & "&seed=" & MMain.NT.Sistema.Seme & "&system=" & LCase(MMain.SiglaProgramma)))
                    CercoMessaggio = False
                End If

                ' Syncs only when auto-sync is enabled (greater than 0), the tick count has been
                ' reached and cloud mode is on. Otherwise the counter keeps climbing.
                If MMain.NT.Sistema.SincronizzazioneAutomatica > 0 And ContaSinc >= MMain.NT.Sistema.SincronizzazioneAutomatica And MMain.NT.Sistema.Cloud = True Then
                    ' The flag is raised before the silent sync is called.
                    MMain.DB.DASINCRONIZZARE = True
                    SincronizzaSilenzioso()
                    ContaSinc = 1
                Else
                    ContaSinc += 1
                End If
                If ContaOrologio >= 10 Then

                    ' The counter resets even when the account has no token, so a token added
                    ' later waits for the next 11-tick cycle.
                    If MMain.NT.AccountMCP(MMain.NT.AccountAttuale).TokenAccount <> "" Then
                        w = New System.Net.WebClient
                        w.DownloadDataAsync(New Uri("https://app.service.example/_master/?action=user_login&token=" & MMain.NT.AccountMCP(MMain.NT.AccountAttuale).TokenAccount & "&system=" & LCase(MMain.SiglaProgramma)))
                    End If
                    ContaOrologio = 0
                Else
                    ContaOrologio += 1
                End If
            End If
        Catch ex As Exception
            ' Any failure in the tick is reported as error E257 with the exception message.
            MMain.Errore.CodiceErrore = "E257"
            MMain.Errore.MessaggioErrore = ex.Message
            MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
        End Try
    End Sub

#End Region

#Region " FORM TITOLO E MENU PRINCIPALE "


    Public Sub AggiornaTitoloForm()
        ' Callable from any thread: a non-UI caller re-runs the method on the form's thread
        ' through Invoke.
        If MMain.FM.InvokeRequired Then
            Dim db As New CallBackTitoloForm(AddressOf AggiornaTitoloForm)
            MMain.FM.Invoke(db)
        Else
            ' Later checks override earlier ones, so Cloud beats PRO, PRO beats STANDARD, and
            ' STANDARD beats FREE. For example, PRO plus Cloud with both SuperU and SuperW set
            ' gives "[CLOUD][SU]".
            Dim tipo As String = "[FREE]"
            If MMain.NT.Sistema.VersioneStandard = True Then tipo = "[STANDARD]"
            If MMain.NT.Sistema.VersionePRO = True Then tipo = "[PRO]"
            If MMain.NT.Sistema.Cloud = True Then tipo = "[CLOUD]"
            If MMain.NT.SuperU = True And MMain.NT.SuperW = True Then tipo = tipo & "[SU]"
            If MMain.NT.SuperU = True And MMain.NT.SuperW = False Then tipo = tipo & "[SU.D-ONE]"
            Dim dacloud As String = ""
            If MMain.NT.Sistema.Cloud = True Then
                ' A TID of 0 means "never synced". Any other value is turned into a date and shown
                ' in local time.
                If MMain.NT.Sistema.TID = 0 Then
                    dacloud = " - " & MMain.NT.TR("NEVERSYNC")
                Else
                    dacloud = " - " & MMain.NT.TR("LASTSYNC") & MMain.NT.NumToTid(MMain.NT.Sistema.TID, False).ToLocalTime
                End If
            End If

            ' The account name is placed before the licence tag only when it is non-empty.
            If MMain.NT.AccountMCP(MMain.NT.AccountAttuale).NomeAccount <> "" Then
                tipo = "  -  " & MMain.NT.AccountMCP(MMain.NT.AccountAttuale).NomeAccount & "  -  " & tipo
            End If

            Me.Text = MMain.NomeProgramma & "   " & tipo & dacloud & "   (" & Application.ProductVersion & ")"

            ' This text shows the current account's remaining assistance minutes on NavButton17.
            Dim TEXTAC As String = MMain.NT.TR("TIMEASSIST") & ": " & MMain.NT.AccountMCP(MMain.NT.AccountAttuale).MinutiAssistenza.ToString & " " & MMain.NT.TR("MINUASS")
            NavButton11.Caption = MMain.NT.Sistema.NomeSistema & "  -  " & MMain.NT.TR("SEED") & ": " & MMain.NT.Sistema.Seme & "    " & MMain.NT.TR("USER") & ": " & MMain.NT.Sistema.NomeUtente
            NavButton17.Caption = TEXTAC


        End If
    End Sub

#End Region

#Region " VISUALIZZAZIONE ERRORE "

    ''' <summary>
    ''' Turns the loading panel red and replaces its loading text with the error message, so startup
    ''' failures appear where the progress text was.
    ''' </summary>
    Private Sub VisualizzaErroreIniziale(messaggio As String)
        Panel1.BackColor = Color.IndianRed
        Label1.BackColor = Color.IndianRed
        Label1.Text = messaggio
    End Sub

#End Region

End Class
