' Handles the main form's alert clicks, checks login credentials, switches the active database and
' converts systems between local and cloud storage. All of this works through shared state in
' MMain: NT holds the current system and the accounts, DB handles database creation and loading,
' FM is the main form and Errore carries error details between calls. ApriDatabase runs a fixed
' sequence. It checks guards, finds the target system, creates or syncs its database, asks for a
' login that ControllaUserPassword validates, saves and closes the old system, then makes the new
' one current and reloads menus and scripts. GeneraCloudZero reuses ApriDatabase to open a system
' it has just created.
Imports DevExpress.XtraEditors
Imports DevExpress.XtraTab
Imports System.Runtime.InteropServices
Imports System.IO
Imports System.Xml.Serialization
Imports NTypes
Imports System.Data.OleDb
Imports DevExpress.XtraBars
Imports NFiscaleCloud
Imports DevExpress.XtraSpreadsheet.Commands
Imports DevExpress.XtraRichEdit.Import.Html
Imports DevExpress.XtraReports.Wizards
Imports DevExpress.Office.Crypto
Imports System.Security.Cryptography.X509Certificates
Imports System.Runtime.CompilerServices
Imports Microsoft.Win32

Partial Friend Class FMain
    Inherits DevExpress.XtraEditors.XtraForm

#Region "Variabili"
#End Region
#Region "Eventi Base"
    ''' <summary>
    ''' The alert's Tag is read as an array. Slot 0 picks the action, slot 1 is the display mode for
    ''' messages and slot 2 is the URL.
    ''' </summary>
    Private Sub AL_AlertClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.Alerter.AlertClickEventArgs) Handles AL.AlertClick
        Dim Op As String = e.AlertForm.Info.Tag(0)
        Dim ioUrl As String
        Dim br As WebBrowser
        Select Case Op
            Case "MESSAGGIO"
                ioUrl = e.AlertForm.Info.Tag(2)
                ' Mode 0 hands the URL to the default browser, but only if it parses as an
                ' absolute http or https address; any other URL is silently ignored.
                If e.AlertForm.Info.Tag(1) = 0 Then
                    Dim Indirizzo As Uri = Nothing
                    If Uri.TryCreate(ioUrl, UriKind.Absolute, Indirizzo) AndAlso
                       (Indirizzo.Scheme = Uri.UriSchemeHttp OrElse Indirizzo.Scheme = Uri.UriSchemeHttps) Then
                        Process.Start(Indirizzo.AbsoluteUri)
                    End If
                End If
                ' Mode 1 opens the URL in a modeless in-app window instead. Any other mode value
                ' does nothing.
                If e.AlertForm.Info.Tag(1) = 1 Then
                    Dim DlgInfo As New DevExpress.XtraEditors.XtraForm
                    DlgInfo.Text = "Info"
                    DlgInfo.StartPosition = FormStartPosition.CenterScreen
                    DlgInfo.Width = 688
                    DlgInfo.Height = 451
                    DlgInfo.FormBorderStyle = FormBorderStyle.FixedToolWindow
                    DlgInfo.LookAndFeel.SkinName = "Sharp"
                    DlgInfo.LookAndFeel.UseDefaultLookAndFeel = False
                    br = New WebBrowser
                    ' Script errors from the loaded page are suppressed so they do not raise
                    ' dialogs over the message window.
                    br.ScriptErrorsSuppressed = True
                    br.Dock = DockStyle.Fill
                    br.Navigate(ioUrl)
                    DlgInfo.Controls.Add(br)
                    DlgInfo.Show()
                End If
            Case "UPGRADE"
                UpgradeVersione()

            ' The form closes at the end of this case whether or not an update setup was found.
            Case "AGGIORNAMENTO"
                Dim PathNewSetup As String = MMain.NT.PresenzaFileUpdate
                If PathNewSetup <> "" Then
                    Try
                        Dim F = New FileInfo(Application.ExecutablePath)
                        ' The running executable is backed up next to itself with the NTID and
                        ' ".backup" appended, so App.exe with NTID 7 becomes App.exe.7.backup.
                        ' File.Copy does not overwrite, so an existing backup throws. The
                        ' exception is swallowed and the setup still starts.
                        File.Copy(Application.ExecutablePath, F.DirectoryName + "\" + F.Name + "." + MMain.NT.NTID.ToString + ".backup")
                    Catch ex As Exception

                    End Try
                    Process.Start(PathNewSetup)
                End If
                Me.Close()
        End Select
    End Sub
#End Region
#Region "Eventi Notifiche"
#End Region
#Region "Eventi barra superiore"
#End Region
#Region "Eventi menu"

    ''' <summary>
    ''' Validation callback for the login grid, attached by ApriDatabase. It works through the
    ''' grid's ValoriControllati flag rather than a return value.
    ''' </summary>
    Private Sub ControllaUserPassword(ByVal Griglia As FSceltaSuVGriglia)
        If IsNothing(Griglia.Sistema) = False Then
            ' The flag is cleared first, so a failed check leaves it False and it becomes True
            ' only after ControllaUtente succeeds. When the grid has no Sistema, the flag is left
            ' as it was.
            Griglia.ValoriControllati = False
            Dim Utente As String = Griglia.Valore("NOME")
            Dim Password As String = Griglia.Valore("PASSWORD")
            If Griglia.Sistema.ControllaUtente(Utente, Password, MMain.Errore) = False Then
                VisualizzaErrore(MMain.Errore.MessaggioErrore)
                Exit Sub
            End If
            Griglia.ValoriControllati = True
        End If
    End Sub
#End Region
#Region "Apertura Database"
    ''' <summary>
    ''' Switches the current system to the one named NomeSistema in the given account. Every failure
    ''' is shown to the user and ends the method without raising. NuovoDatabase makes the login
    ''' dialog default to the current user's name.
    ''' </summary>
    Public Sub ApriDatabase(ByVal NomeSistema As String, ByVal Account As String, Optional ByVal NuovoDatabase As Boolean = False)
        MMain.Errore.Reset()
        Try
            ' Asking for the system that is already open does nothing.
            If MMain.NT.Sistema.NomeSistema = NomeSistema Then Exit Sub
            ' A switch is refused while a sync is running, and also while any menu card is still
            ' open.
            If MMain.NT.SINCRONIZZO Then
                MMain.NT.CBOX(MMain.NT.TR("SYNCONWORK"), FMessaggio.TipoPulsanti.OK, FMessaggio.TipoIcona.Critico)
                Exit Sub
            End If
            If (IsNothing(MMain.FM.MenuAperti) = False) AndAlso (MMain.FM.MenuAperti.Elements.Count > 0) Then
                MMain.FM.VisualizzaErrore(MMain.NT.TR("CLOSECARDCHANGEDB"))
                Exit Sub
            End If
            Dim Sist As CSistema = Nothing
            ' The loop does not stop at the first match, so if two systems share a name the last
            ' one in the list is used.
            For Each S As CSistema In MMain.NT.AccountMCP(Account).Sistemi
                If S.NomeSistema = NomeSistema Then
                    Sist = S
                End If
            Next
            If IsNothing(Sist) Then Exit Sub
            ' A cloud system with no connection string and a TID of 0 has no local data yet, so
            ' the user must confirm the initial sync. Cancel aborts the switch.
            If Sist.StringaDataBase = "" And Sist.Cloud And Sist.TID = 0 Then
                If MMain.NT.CBOX(MMain.NT.TR("DBSYNC"), FMessaggio.TipoPulsanti.OKAnnulla, FMessaggio.TipoIcona.Info) = FMessaggio.TipoMessaggio.Annulla Then Exit Sub
            End If
            ' Failures while creating the base database here are reported, but the method goes on.
            If Sist.StringaDataBase = "" Then
                If MMain.DB.CreaDataBaseBase(Sist, MMain.NT.Sistema.NomeUtente, MMain.NT.Sistema.PassWordUtente, False, MMain.Errore) = False Then
                    MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                End If
                If Sist.Cloud = False Then
                    If MMain.DB.CreaDataBaseBase(Sist, MMain.NT.Sistema.NomeUtente, MMain.NT.Sistema.PassWordUtente, False, MMain.Errore) = False Then
                        MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                    End If
                End If
            End If
            ' A TID of 0 on a cloud system triggers a full sync, which needs an open connection to
            ' the local copy.
            If Sist.Cloud And Sist.TID = 0 Then
                If IsNothing(Sist.CN) Then
                    Sist.CN = New OleDbConnection
                    ' The **VOLUME** token in the stored connection string is replaced with the
                    ' program volume, so the stored string does not depend on the volume.
                    Sist.CN.ConnectionString = Replace(Sist.StringaDataBase, "**VOLUME**", MMain.NT.VolumeProgramma)
                    Sist.CN.Open()
                End If
                If Sist.CN.State = ConnectionState.Closed Then Sist.CN.Open()
                MMain.FM.TileNavPane1.BeginUpdate()
                MMain.FM.TileNavPane1.Appearance.BackColor = Color.DarkOrange
                MMain.FM.NavButton2.Caption = MMain.NT.TR("SYNCINPROGRESS")
                MMain.FM.TileNavPane1.EndUpdate()
                MMain.FM.TileNavPane1.Refresh()
                ' The form's two-argument indexed property is set True with a title and message
                ' before the sync. Each later path resets it with empty strings and False.
                MMain.FM(MMain.NT.TR("SYNC"), MMain.NT.TR("SYNCINPROGRESS")) = True
                Dim S As New CSincro
                ' DB.DASINCRONIZZARE is set True just before Sincronizza runs.
                MMain.DB.DASINCRONIZZARE = True
                If S.Sincronizza(MMain.NT.AccountMCP(Account), Sist, MMain.Errore, , MMain.FM.NavButton2, MMain.FM.TileNavPane1) = False Then
                    MMain.FM("", "") = False
                    MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                    Exit Sub
                End If
                ' After the sync, the base database is created again with the system's own
                ' credentials, passing True in both flag positions. A failure is shown but does
                ' not stop the switch.
                If MMain.DB.CreaDataBaseBase(Sist, Sist.NomeUtente, Sist.PassWordUtente, True, MMain.Errore, True) = False Then
                    MMain.FM("", "") = False
                    VisualizzaErrore(MMain.Errore.MessaggioErrore)
                End If
                ' After the sync, the system's settings are read and the welcome content is
                ' downloaded. All three settings stores are then saved in order, and any failed
                ' save ends the method.
                Sist.LeggiSettaggiSO(MMain.Errore)
                S.ScaricaWelcome(MMain.NT.AccountMCP(Account), Sist)
                MMain.FM("", "") = False
                If Sist.SalvaSettaggi(MMain.Errore) = False Then
                    MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                    Exit Sub
                End If
                If Sist.SalvaSettaggiSO(MMain.Errore) = False Then
                    MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                    Exit Sub
                End If
                If MMain.NT.SalvaSettaggiMCP(MMain.NT.AccountMCP, MMain.NT.CNMCP, MMain.Errore) = False Then
                    MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                    Exit Sub
                End If
                MMain.FM.VisualizzaNormale()
            End If
            ' Creazione is never changed, so True is always passed on to CreaDataBaseBase.
            Dim Utente As String = ""
            Dim Password As String = ""
            Dim Creazione As Boolean = True
            Dim G As New FSceltaSuVGriglia
            G.Text = MMain.NT.TR("ACCESSDATA")
            G.AggiungiRiga(MMain.NT.TR("USERNAME"), "NOME", FSceltaSuVGriglia.TipoRiga.Testo)
            If NuovoDatabase Then
                Sist.UtenteDefault = MMain.NT.Sistema.NomeUtente
            End If
            G.Sistema = Sist
            G.Valore("NOME") = Sist.UtenteDefault
            G.UsaInvio = True
            ' The handler lets the grid validate the login before it closes, and it is detached
            ' once the modal dialog returns.
            AddHandler G.ControllaValori, AddressOf ControllaUserPassword
            If IsNothing(Sist) Then
                MMain.FM.VisualizzaErrore(MMain.NT.TR("NOFINDDB"))
                Exit Sub
            End If
            G.AggiungiRiga(MMain.NT.TR("PASSWORD"), "PASSWORD", FSceltaSuVGriglia.TipoRiga.Password)
            G.Height = 200
            G.TopMost = True
            G.ShowDialog()
            RemoveHandler G.ControllaValori, AddressOf ControllaUserPassword
            ' Closing the dialog with X cancels the switch, and the current system stays active.
            If G.ChiusoConX Then
                G.Dispose()
                Exit Sub
            End If
            Utente = G.Valore("NOME")
            Password = G.Valore("PASSWORD")
            G.Dispose()
            ' If the password matches either of the two special passwords, the system opens with
            ' Creazione passed through and SuperU set. SuperW then records which of the two was
            ' used: False for SuperPassword, True for the white-label one. Any other password
            ' opens a normal session with both flags cleared.
            If Password = SuperPassword Or Password = WhiteLabelPassword Then
                If MMain.DB.CreaDataBaseBase(Sist, Utente, Password, Creazione, MMain.Errore) = False Then
                    MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                End If
                If Sist.ApriSistema(Utente, Password, MMain.Errore, Creazione) = False Then
                    MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                    Exit Sub
                End If
                MMain.NT.SuperU = True
                MMain.NT.SuperW = False
                If Password = MMain.SuperPassword Then
                    MMain.NT.SuperW = False
                Else
                    MMain.NT.SuperW = True
                End If
            Else
                If MMain.DB.CreaDataBaseBase(Sist, Utente, Password, Creazione, MMain.Errore) = False Then
                    MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                End If
                If Sist.ApriSistema(Utente, Password, MMain.Errore) = False Then
                    MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                    Exit Sub
                End If
                MMain.NT.SuperU = False
                MMain.NT.SuperW = False
            End If
            ' Each open dashboard tab is saved under the outgoing user's name before the current
            ' system is replaced.
            For Each P As DevExpress.XtraTab.XtraTabPage In MMain.FM.ContenitoreTAB.TabPages
                If TypeOf P.Controls(0) Is CDashBoard Then
                    CType(P.Controls(0), CDashBoard).SalvaDashBoard(MMain.NT.Sistema.NomeUtente, True)
                End If
            Next
            If IsNothing(Me.PaginaOpzioni) = False AndAlso Me.PaginaOpzioni.CElencoStampe1.ContenitoreTAB.TabPages.Count > 0 Then
                Me.PaginaOpzioni.CElencoStampe1.ContenitoreTAB.TabPages.Clear()
            End If
            ' The outgoing system's settings are saved only if its connection is still open, and
            ' the connection is then closed.
            If MMain.NT.Sistema.CN.State <> ConnectionState.Closed Then
                MMain.NT.Sistema.SalvaSettaggi(MMain.Errore)
                MMain.NT.Sistema.SalvaSettaggiSO(MMain.Errore)
                MMain.NT.Sistema.CN.Close()
            End If
            ' From here on MMain.NT.Sistema is the new system, and everything that follows loads
            ' data for it.
            MMain.NT.Sistema = Sist
            ' The edition flags are cleared before ControllaChiavi runs on the new system, so no
            ' stale values carry over.
            MMain.NT.Sistema.VersioneStandard = False
            MMain.NT.Sistema.VersionePRO = False
            MMain.NT.ControllaChiavi(MMain.NT.Sistema)
            MMain.NT.AccountAttuale = Account
            MMain.DB.CaricaTabelleBase(MMain.NT.Sistema, MMain.Errore)
            MMain.FM.AggiornaTitoloForm()
            If MMain.FM.GeneraMenu(False, MMain.Errore) = False Then
                MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
            End If
            MMain.FM.CNotifiche1.Aggiorna(MMain.Errore)
            ' The startup script key is "**", the program name, "-" and the numeric value of the
            ' AperturaDataBase script type. A program named X with type value 3 would give
            ' "**X-3".
            If MMain.NT.Sistema.IndiceScript.ContainsKey("**" + MMain.NomeProgramma + "-" + CStr(CPocketSell.TipoScript.AperturaDataBase)) = True Then
                Dim SC As IScript = MMain.NT.Sistema.IndiceScript("**" + MMain.NomeProgramma + "-" + CStr(CPocketSell.TipoScript.AperturaDataBase))
                If SC.Execute(MMain.FM, MMain.NT, MMain.DB, MMain.Errore) = False Then
                    MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                End If
            End If
        Catch ex As Exception
            ' Every unexpected exception in the switch is reported under this one fixed code.
            MMain.Errore.CodiceErrore = "E392A"
            MMain.Errore.MessaggioErrore = ex.Message
            MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
        End Try
    End Sub
#End Region
#Region "Conversioni e creazioni database"
    ''' <summary>
    ''' Converts the current system to local storage through CSincro, clears its keys and edition
    ''' flags, then saves the settings, the account and the MCP settings and rebuilds the menu. Each
    ''' step stops at the first failure and leaves the details in errore. Steps already done are not
    ''' undone.
    ''' </summary>
    Public Overloads Function TrasformaInLocale(ByRef errore As CPocketSell.CErrore) As Boolean
        errore.Reset()
        Try
            Dim S As New CSincro
            If S.TrasformaSistemaInLocale(MMain.NT.AccountMCP(MMain.NT.AccountAttuale), MMain.NT.Sistema, errore, False) = False Then
                Return False
            End If
            ' Clearing the key holder and both edition flags leaves the local system with no
            ' edition enabled until keys are checked again.
            MMain.NT.Sistema.PortaChiavi.Clear()
            MMain.NT.Sistema.VersionePRO = False
            MMain.NT.Sistema.VersioneStandard = False
            If MMain.NT.Sistema.SalvaSettaggiSO(errore) = False Then
                Return False
            End If
            If S.AggiornaAccountVeloce(MMain.NT.AccountMCP(MMain.NT.AccountAttuale), errore) = False Then
                Return False
            End If
            If MMain.NT.SalvaSettaggiMCP(MMain.NT.AccountMCP, MMain.NT.CNMCP, errore) = False Then
                Return False
            End If
            If MMain.FM.GeneraMenu(False, errore) = False Then
                Return False
            End If
        Catch ex As Exception
            errore.CodiceErrore = "E456C"
            errore.MessaggioErrore = ex.Message
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' With Converti set, this turns the given Sistema into a cloud system. Otherwise it creates a
    ''' new cloud system from Seme and Etichetta and may open it. Returns False on any failure, with
    ''' details in errore.
    ''' </summary>
    Public Overloads Function GeneraCloudZero(ByVal Sistema As CSistema, ByVal Converti As Boolean,
                                              ByVal Seme As String, ByVal Etichetta As String, ByRef errore As CPocketSell.CErrore) As Boolean
        errore.Reset()
        Try
            ' An unregistered account has to log in to the server first, and cancelling that login
            ' aborts the whole operation.
            If Not MMain.NT.AccountMCP(MMain.NT.AccountAttuale).UtenteRegistrato Then
                Dim CLS As New FLoginServer
                CLS.ShowDialog()
                If CLS.UtenteConfermato = False Then
                    Return False
                End If
            End If
            Dim S As New CSincro
            If Converti Then
                MMain.FM(MMain.NT.TR("SYNC"), MMain.NT.TR("SYNCPROGRESS")) = True
                If S.TrasformaInCloudZero(MMain.NT.AccountMCP(MMain.NT.AccountAttuale), Sistema, errore) = False Then
                    MMain.FM("", "") = False
                    MMain.FM.VisualizzaErrore(errore.MessaggioErrore)
                    Return False
                End If
                If Sistema.salvasettaggiso(errore) = False Then
                    MMain.FM("", "") = False
                    MMain.FM.VisualizzaErrore(errore.MessaggioErrore)
                    Return False
                End If
                ' The connection string and database path are captured before AggiornaAccount and
                ' restored after it. This reopens the system on the same database whatever the
                ' account refresh does to those fields.
                Dim stringaCN As String
                Dim percorso As String
                stringaCN = Sistema.CN.ConnectionString
                percorso = Sistema.PercorsoDataBase
                If S.AggiornaAccount(MMain.NT.AccountMCP(MMain.NT.AccountAttuale), MMain.NT.Sistema, errore) = False Then
                    MMain.FM("", "") = False
                    MMain.FM.VisualizzaErrore(errore.MessaggioErrore)
                    Return False
                End If
                ' A new connection object is built from the saved string and opened, and the MCP
                ' settings are then saved.
                Sistema.CN = New OleDbConnection
                Sistema.CN.ConnectionString = stringaCN
                Sistema.PercorsoDataBase = percorso
                Sistema.CN.Open()
                If MMain.NT.SalvaSettaggiMCP(MMain.NT.AccountMCP, MMain.NT.CNMCP, errore) = False Then
                    MMain.FM("", "") = False
                    MMain.FM.VisualizzaErrore(errore.MessaggioErrore)
                    Return False
                End If
                MMain.FM.AggiornaTitoloForm()
                If MMain.FM.GeneraMenu(False, errore) = False Then
                    MMain.FM("", "") = False
                    MMain.FM.VisualizzaErrore(errore.MessaggioErrore)
                    Return False
                End If
                MMain.FM("", "") = False
                MMain.NT.CBOX(Replace(MMain.NT.TR("CONFIRMCONVERTCLOUD"), "*U*", MMain.NT.AccountMCP(MMain.NT.AccountAttuale).NomeAccount), FMessaggio.TipoPulsanti.OK, FMessaggio.TipoIcona.Info, "OK")
            Else
                ' A Nothing result means creation failed, and errore has already been filled in.
                Dim NS As CSistema = S.CreaNuovoCloudZero(MMain.NT.AccountMCP(MMain.NT.AccountAttuale), Seme, Etichetta, errore)
                If IsNothing(NS) Then
                    Return False
                End If
                MMain.NT.AccountMCP(MMain.NT.AccountAttuale).Sistemi.Add(NS)
                If MMain.NT.SalvaSettaggiMCP(MMain.NT.AccountMCP, MMain.NT.CNMCP, errore) = False Then
                    Return False
                End If
                ' Answering No leaves the new system saved in the account without opening it, and
                ' this still counts as success.
                If MMain.NT.CBOX(MMain.NT.TR("OPENDATABASE"), FMessaggio.TipoPulsanti.SINO, FMessaggio.TipoIcona.Domanda) = FMessaggio.TipoMessaggio.No Then Return True
                For Each P As DevExpress.XtraTab.XtraTabPage In MMain.FM.ContenitoreTAB.TabPages
                    If TypeOf P.Controls(0) Is CDashBoard Then
                        CType(P.Controls(0), CDashBoard).SalvaDashBoard(MMain.NT.Sistema.NomeUtente, True)
                    End If
                Next
                ' The current connection is closed here. That makes ApriDatabase skip its own
                ' save-and-close step for the outgoing system.
                MMain.NT.Sistema.SalvaSettaggiSO(errore)
                MMain.NT.Sistema.SalvaSettaggi(errore)
                MMain.NT.Sistema.CN.Close()
                MMain.DB.ElencoTabelleDB.Clear()
                ' NuovoDatabase is True, so the login defaults to the current user's name.
                ApriDatabase(NS.NomeSistema, MMain.NT.AccountAttuale, True)
                ' If ApriDatabase did not switch, because the user cancelled or an error occurred,
                ' the previous system is still current and its connection, closed above, is
                ' reopened.
                If MMain.NT.Sistema IsNot NS Then
                    If MMain.NT.Sistema.CN.State = ConnectionState.Closed Then MMain.NT.Sistema.CN.Open()
                Else
                    MMain.NT.Sistema = NS
                End If
            End If
        Catch ex As Exception
            ' Unexpected exceptions here get code E456A, and the conversion to local uses E456C.
            errore.CodiceErrore = "E456A"
            errore.MessaggioErrore = ex.Message
            Return False
        End Try
        Return True
    End Function
#End Region

End Class
