' Part of the main form that opens the special pages (options, store, reports, account page) in
' the tab container and builds the popup menus for adding records, switching databases and closing
' details. It also toggles the notification side panel, drives the wait form, posts a support
' request as JSON and runs the shutdown steps. Each page opener reuses its stored page object and
' reselects that page's tab when it exists. Otherwise it creates and loads the page, stores it,
' docks it into a new tab page and selects that tab; a failed load resets the field to Nothing so
' the next call tries again. Popup menus are always built in one order: ResettaPopMenu, then items
' through AggiungiVocePopMenu, which queues them in BottoniMenuPop, then PM.AddItems with that
' list, then ShowPopup. The store, report and account pages open only when SalvaPagineSpeciali
' returns True.
Imports System.IO
Imports System.Net
Imports System.Text
Imports DevExpress.Utils
Imports DevExpress.XtraBars
Imports DevExpress.XtraBars.Navigation
Imports DevExpress.XtraEditors
Imports DevExpress.XtraTab
Imports Newtonsoft.Json

Partial Friend Class FMain
    Inherits XtraForm



    ''' <summary>
    ''' Creates a button whose Tag holds the action array that click handlers read back, for example
    ''' {"APRIDATABASE", name}; the caller attaches ItemClick to the returned item. With
    ''' AggiungiAMenu True the item is queued in BottoniMenuPop so the next PM.AddItems call
    ''' includes it; with False it is only created and returned.
    ''' </summary>
    Public Function AggiungiVocePopMenu(ByVal Descrizione As String, ByVal Verbo() As Object, ByVal Immagine As System.Drawing.Image, Optional AggiungiAMenu As Boolean = True) As BarItem
        Dim NuovoBarItem As BarItem
        NuovoBarItem = BM.Items.CreateButton(Descrizione)
        NuovoBarItem.Tag = Verbo
        If Not IsNothing(Immagine) Then
            'Il bottone ha già una immagine
            NuovoBarItem.Glyph = Immagine
        Else
            ' Without an image a blank resource image is used, so every created item gets a glyph.
            NuovoBarItem.Glyph = My.Resources.Resources.vuoto32
        End If
        NuovoBarItem.ItemAppearance.SetFont(MMain.FontEtichetta)
        If AggiungiAMenu Then
            BottoniMenuPop.Add(NuovoBarItem)
        End If
        Return NuovoBarItem

    End Function
    ''' <summary>
    ''' Outside debug mode the options cannot be opened while MenuAperti is set, unless the user is
    ''' SuperU. On a cloud system they also stay closed until the so_forms table exists.
    ''' </summary>
    Public Sub ApriOpzioni()


        ' Example: DebugMode False, MenuAperti not Nothing and SuperU False gives the error and
        ' nothing opens; with DebugMode True the check is skipped entirely.
        If Not MMain.DebugMode AndAlso (Not IsNothing(MenuAperti) And Not MMain.NT.SuperU) Then
            MMain.FM.VisualizzaErrore(MMain.NT.TR("CLOSECARDFOROPTIONS"))
            Exit Sub
        End If

        'Assicuriamoci che la sincronia sia avvenuta almeno 1 volta
        If DB.EsisteTabella("so_forms", NT.Sistema) = False AndAlso NT.Sistema.Cloud Then
            MMain.FM.VisualizzaErrore(MMain.NT.TR("SYNCMUSTFORCONTINUE"))
            Exit Sub
        End If
        DeselezionaVoce()

        If Not IsNothing(PaginaOpzioni) Then
            ContenitoreTAB.SelectedTabPage = PaginaOpzioni.PaginaTAB
        Else
            PaginaOpzioni = New COpzioni
            ' Resetting the field on a failed load makes the next call build a fresh page instead
            ' of selecting a tab that was never created.
            If PaginaOpzioni.CaricaOpzioni(Errore) = False Then
                PaginaOpzioni = Nothing
                MMain.FM.VisualizzaErrore(Errore.MessaggioErrore)
                Exit Sub
            End If
            ' ImpostaOpzioni runs only after a successful load and before the control is placed on
            ' its tab.
            PaginaOpzioni.ImpostaOpzioni()
            Dim tab As XtraTabPage
            tab = ContenitoreTAB.TabPages.Add
            ' The page keeps its own tab so that later calls can reselect it through PaginaTAB.
            PaginaOpzioni.PaginaTAB = tab
            PaginaOpzioni.Dock = DockStyle.Fill
            tab.Controls.Add(PaginaOpzioni)
            ContenitoreTAB.SelectedTabPage = tab
        End If

    End Sub




    ''' <summary>
    ''' Default write-only indexed property, so it is set as FM(title, description) = True on the
    ''' form instance. True shows the wait form only if it is not already visible, but it updates
    ''' the caption and description every time; False closes the form only when it is visible.
    ''' Exceptions from the splash manager are caught here and are not passed to the caller.
    ''' </summary>
    Default WriteOnly Property VisualizzaAttesa(Titolo As String, Descrizione As String)

        Set(value)
            Try
                If value = True Then
                    If SplashScreenManager1.IsSplashFormVisible = False Then
                        SplashScreenManager1.ShowWaitForm()
                    End If
                    SplashScreenManager1.SetWaitFormCaption(Titolo)
                    SplashScreenManager1.SetWaitFormDescription(Descrizione)
                Else
                    If SplashScreenManager1.IsSplashFormVisible Then
                        SplashScreenManager1.CloseWaitForm()
                    End If
                End If
            Catch ex As Exception

            End Try
        End Set
    End Property

    ''' <summary>
    ''' Appends one {"label": Chiave, "value": Valore} entry; the list serializes as a JSON array of
    ''' such objects in the "info" field of the support request.
    ''' </summary>
    Private Sub AggiungiValore(Lista As List(Of Dictionary(Of String, Object)), Chiave As String, Valore As Object)
        Dim N As Dictionary(Of String, Object) = New Dictionary(Of String, Object)
        N.Add("label", Chiave)
        N.Add("value", Valore)
        Lista.Add(N)
    End Sub

    ''' <summary>
    ''' Posts a support request and opens the URL that the service returns. Any exception (network,
    ''' HTTP status, JSON or missing key) ends in the Catch block and is shown through
    ''' VisualizzaErrore.
    ''' </summary>
    Private Sub InviaRichiesta()

        Try
            ' Turning off Expect100Continue makes the POST send its body at once, without waiting
            ' for a 100-Continue reply.
            Net.ServicePointManager.Expect100Continue = False

            'Creo la connessione al server
            Dim TokenC As String = ""

            ' The token parameter is appended only when the current account has a non-empty token,
            ' so TokenC is either empty or starts with "&token=".
            If NT.AccountMCP(NT.AccountAttuale).TokenAccount <> "" Then
                TokenC = "&token=" & NT.AccountMCP(NT.AccountAttuale).TokenAccount
            End If

            ' The program abbreviation is lowercased and the language is passed as a query
            ' parameter; TokenC is always the last part of the query.
            Dim Indirizzo As String = "https://app.service.example/_master/?system=" & LCase(MMain.SiglaProgramma) & "&action=support_request&lang=" & NT.Lingua & "&register=1&dos=Windows&dmodel=desktop" & TokenC
            Dim Connessione As HttpWebRequest = NT.CreaConnessioneHTTP(Indirizzo)

            'Imposto il Content type su JSon
            Connessione.ContentType = "application/json"
            'Imposto il metodo su  POST
            Connessione.Method = "POST"

            'Imposto i parametri della connessione attraverso JSon
            Dim Inviodati As New Dictionary(Of String, Object)
            Inviodati.Add("email", NT.Sistema.NomeUtente)
            Inviodati.Add("nominativo", "")
            Inviodati.Add("messaggio", "")
            ' Local systems send an empty db; cloud systems send their system name.
            If NT.Sistema.Cloud = False Then
                Inviodati.Add("db", "")
            Else
                Inviodati.Add("db", NT.Sistema.NomeSistema)
            End If
            Dim Info As List(Of Dictionary(Of String, Object)) = New List(Of Dictionary(Of String, Object))
            AggiungiValore(Info, "App", MMain.SiglaProgramma)
            AggiungiValore(Info, "Versione", System.Windows.Forms.Application.ProductVersion)
            AggiungiValore(Info, "Sistema operativo", My.Computer.Info.OSFullName & " " & My.Computer.Info.OSVersion)
            AggiungiValore(Info, "Locale", NT.Lingua)
            ' Example: label "Shop" with cloud system "abc" gives the value "Shop(cloud abc)"; a
            ' local one gives "Shop(locale abc)".
            If NT.Sistema.Cloud Then
                AggiungiValore(Info, "DB", NT.Sistema.Etichetta & "(cloud " & NT.Sistema.NomeSistema & ")")
            Else
                AggiungiValore(Info, "DB", NT.Sistema.Etichetta & "(locale " & NT.Sistema.NomeSistema & ")")
            End If
            AggiungiValore(Info, "DB seed", NT.Sistema.Seme)
            AggiungiValore(Info, "Account utente", NT.Sistema.NomeUtente)
            ' The owner account line is added only when an owner mail is set.
            If NT.Sistema.MailPropietario <> "" Then
                AggiungiValore(Info, "Account proprietario", NT.Sistema.MailPropietario)
            End If
            Inviodati.Add("info", Info)


            Dim JSonString As String = JsonConvert.SerializeObject(Inviodati)
            Dim ByteArray() As Byte = Encoding.UTF8.GetBytes(JSonString)
            ' ContentLength must be the UTF-8 byte count, not the string length, and it must be
            ' set before the request stream is opened; the two differ for any non-ASCII text.
            Connessione.ContentLength = ByteArray.Length
            Dim postreqstream As Stream = Connessione.GetRequestStream()
            postreqstream.Write(ByteArray, 0, ByteArray.Length)
            postreqstream.Close()

            ' GetResponse throws a WebException on an HTTP error status, which sends the flow to
            ' the Catch block.
            Dim Risposta As HttpWebResponse = Connessione.GetResponse()
            Dim DatiRicevuti As New StreamReader(Risposta.GetResponseStream, Encoding.UTF8)
            Dim JSONString2 As String = DatiRicevuti.ReadToEnd
            DatiRicevuti.Close()
            Risposta.Close()
            DatiRicevuti.Dispose()
            Risposta.Dispose()
            Risposta = Nothing
            postreqstream.Dispose()
            postreqstream = Nothing
            ' The reply is read as a JSON object carrying an "error" flag plus either
            ' "error_message" or "url".
            Dim Decodificato As Dictionary(Of String, Object) = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(JSONString2)

            ' The "error" value is converted implicitly to Boolean; if the key is absent, the
            ' dictionary lookup throws and the Catch block shows the message.
            If Decodificato("error") Then
                VisualizzaErrore(Decodificato("error_message"))
            Else
                ' The returned URL opens through the shell before the confirmation is shown.
                Process.Start(Decodificato("url"))
                VisualizzaConferma(NT.TR("REQUESTSEND"))
            End If

        Catch ex As Exception
            VisualizzaErrore(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Toggles the side column. When column 1 is exactly 250 wide it collapses to 0 and returns;
    ''' any other width refreshes CNotifiche1 and then expands the column to 250. The panel still
    ''' opens after a failed refresh, once the error has been shown.
    ''' </summary>
    Public Sub ApriNotifiche()

        If TableLayoutPanel5.ColumnStyles(1).Width = 250 Then
            TableLayoutPanel5.ColumnStyles(1).Width = 0
            Exit Sub
        End If
        ' A view left in the ERRORE state is reset to Prossime, so the refresh does not run in the
        ' error view.
        If CNotifiche1.Visualizzazione = CNotifiche.TipoVisualizzazione.ERRORE Then
            'Imposto la visualizzazioni di Default
            CNotifiche1.Visualizzazione = CNotifiche.TipoVisualizzazione.Prossime
        End If
        If CNotifiche1.Aggiorna(Errore) = False Then
            MMain.FM.VisualizzaErrore(Errore.MessaggioErrore)
        End If
        TableLayoutPanel5.ColumnStyles(1).Width = 250
    End Sub


    Private Sub NavButton7_ElementClick(sender As Object, e As NavElementEventArgs) Handles NavButton7.ElementClick
        'Per prima cosa individuo la posizione del botton
        Dim PTN As Point = TileNavPane2.PointToClient(Cursor.Position)
        Dim HT As TileNavPaneHitInfo = TileNavPane2.ViewInfo.CalcHitInfo(PTN)
        If HT.InButton = True Then
            Dim BT As Rectangle = HT.ButtonInfo.Bounds
            MMain.FM.ResettaPopMenu()
            'Costruisco un menu dei moduli visualizzabili a livello di aggiungi
            'Solo moduli con data-table collegata e editabile
            Dim L As New List(Of String)
            ' Non-DLL modules need a table name, no derived records, must not be deleted and must
            ' not be a dashboard or link. L holds the tables already added, so when several
            ' modules share a table only the first one gets an entry.
            For Each Modulo As CDati.CModulo In Moduli
                If Modulo.TipoModulo <> CDati.TipoModulo.DLL Then
                    If Modulo.TabellaDB.RecordDerivativi = False And Modulo.TabellaDB.NomeTabella <> "" And Modulo.Eliminato = False And Modulo.TipoModulo <> CDati.TipoModulo.DashBoard And Modulo.TipoModulo <> CDati.TipoModulo.Link Then
                        'Faccio veder solo le tabelle nelle quali posso editare
                        If Not L.Contains(Modulo.TabellaDB.NomeTabella) And NT.NPER(Modulo.TabellaDB.Editabile) Then
                            ' The Tag {"AGGIUNGID", module GUID} tells PremoBottonePOP which
                            ' module's new record to create.
                            AddHandler MMain.FM.AggiungiVocePopMenu(Modulo.TabellaDB.EtichettaNuovo, {"AGGIUNGID", Modulo.GGUIDModulo}, Modulo.IconaNera, True).ItemClick, AddressOf PremoBottonePOP
                            L.Add(Modulo.TabellaDB.NomeTabella)
                        End If
                    End If
                Else
                    ' DLL modules are checked through the external section named by their "chiave"
                    ' parameter. UseAdd must be set. With a TableName the table must be created
                    ' and editable; without one, adding is always allowed. If CreaCTabellaDB
                    ' returns Nothing, Aggiunto stays False and no entry is added.
                    Dim Aggiunto As Boolean = False
                    Dim NSezione As String = Modulo.Parametri("chiave")
                    'Nel caso di servizi esterni dobbiamo controllare se possiamo editare oppure no...
                    If NT.Sistema.ListaSezioniEsterne(NSezione).UseAdd Then
                        If NT.Sistema.ListaSezioniEsterne(NSezione).TableName <> "" Then
                            Dim Tab As CDati.CTabellaDB = DB.CreaCTabellaDB(NT.Sistema, NT.Sistema.ListaSezioniEsterne(NSezione).TableName)
                            If Not IsNothing(Tab) Then
                                If NT.NPER(Tab.Editabile) Then
                                    'Possiamo aggiungere
                                    Aggiunto = True
                                Else
                                    Aggiunto = False
                                End If
                            End If
                        Else
                            Aggiunto = True
                        End If
                        If Aggiunto Then
                            AddHandler MMain.FM.AggiungiVocePopMenu(NT.Sistema.ListaSezioniEsterne(NSezione).LabelAdd, {"AGGIUNGIDLL", NSezione}, Modulo.IconaNera, True).ItemClick, AddressOf PremoBottonePOP
                        End If
                    End If
                End If
            Next

            ' Items are added to PM only after the loop, so the menu holds every queued entry.
            MMain.FM.PM.AddItems(MMain.FM.BottoniMenuPop.ToArray)
            Dim P As Point
            ' The popup point uses the button's X and its height as Y, in TileNavPane2 client
            ' coordinates, converted to screen coordinates.
            P = Me.TileNavPane2.PointToScreen(New Point(BT.X, BT.Height))
            MMain.FM.PM.ShowPopup(P)
        End If
    End Sub

    Private Sub FMain_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed


    End Sub

    ''' <summary>
    ''' Handles the accordion's context buttons: Tag 2 opens the database menu and Tag 99 saves or
    ''' closes the detail that owns the button.
    ''' </summary>
    Private Sub AccordionControl1_ContextButtonClick(sender As Object, e As ContextItemClickEventArgs) Handles AccordionControl1.ContextButtonClick
        'Rappresenta il click sull'ellissi
        Dim Ac As AccordionControl = sender
        If e.Item.Tag = 2 Then 'Apro il menù dei database
            MMain.FM.ResettaPopMenu()
            'Impostiamo un blocco sulla creazione di nuovi DB fuori da questa sessione
            Dim BloccoNuovo As Boolean = False
            ' Creating new databases is blocked when BloccaNuoviDB is set, unless the user is
            ' SuperU.
            If MMain.BloccaNuoviDB And Not MMain.NT.SuperU Then
                BloccoNuovo = True
            End If


            'Opzioni di creazione DB
            If NT.Sistema.OpzioniAdmin AndAlso BloccoNuovo = False Then 'Lo possiamo fare solo se amministratori
                Dim b1 As BarItem = MMain.FM.AggiungiVocePopMenu(NT.TR("CREATELOCALDB"), {"NUOVODATABASE"}, My.Resources.Resources.database_add32, True)
                AddHandler b1.ItemClick, AddressOf PremoBottonePOP
                Dim b2 As BarItem = MMain.FM.AggiungiVocePopMenu(NT.TR("CREATECLOUDDB"), {"NUOVODATABASECLOUD"}, My.Resources.Resources.cloud_add32, True)
                AddHandler b2.ItemClick, AddressOf PremoBottonePOP
            End If

            ' Other databases are listed only when the account has more than one system. The
            ' current system and deleted systems are skipped. Example: three systems, one current
            ' and one deleted, give a single entry.
            If NT.AccountMCP(NT.AccountAttuale).Sistemi.Count > 1 Then
                MMain.FM.AggiungiTestoPopMenu(NT.TR("DATABASES"), My.Resources.Resources.database32, True)
                For Each s As CSistema In NT.AccountMCP(NT.AccountAttuale).Sistemi
                    If Not s.Eliminato And s.NomeSistema <> NT.Sistema.NomeSistema Then
                        If Not s.Cloud Then
                            Dim b As BarItem = MMain.FM.AggiungiVocePopMenu(s.Etichetta, {"APRIDATABASE", s.NomeSistema}, My.Resources.Resources.database32, True)
                            AddHandler b.ItemClick, AddressOf PremoBottonePOP
                        Else
                            Dim b As BarItem = MMain.FM.AggiungiVocePopMenu(s.Etichetta, {"APRIDATABASE", s.NomeSistema}, My.Resources.Resources.cloud32, True)
                            AddHandler b.ItemClick, AddressOf PremoBottonePOP
                        End If
                    End If
                Next

            End If

            ' The menu opens only when something was queued, so a user with no create rights and
            ' no other databases sees nothing.
            If MMain.FM.BottoniMenuPop.Count > 0 Then  'Apro il menu solo se ci sono dei bottoni
                MMain.FM.PM.AddItems(MMain.FM.BottoniMenuPop.ToArray)
                MMain.FM.PM.ShowPopup(MousePosition)
            End If
        ElseIf e.Item.Tag = 99 Then 'Salvataggio rapido o chiusura dettaglio...

            'Invece nel caso di salvataggio rapido devo identificare la scheda che sta chiedendo il salvataggio e chiudere quella scheda.
            'Io devo individuare quale ha generato la richiesta. Per farlo mi devo salvare nella lista la Scheda del bottone.

            Dim HI As AccordionControlHitInfo = AccordionControl1.CalcHitInfo(AccordionControl1.PointToClient(e.ScreenBounds.Location))
            If HI.IsInElement Then
                Dim DE As IDettaglio = HI.ItemInfo.Element.Tag
                ' VB evaluates And before Or here. A change in the main record alone is enough to
                ' prompt, while changes only in the additional tables prompt only when the detail
                ' is editable.
                If DE.MODATT Or DE.MODATTTabelleAggiuntive() And DE.Editabile Then 'Se ci sono delle modifiche ad un elemento principale o alle tabelle aggiuntive
                    MMain.FM.ResettaPopMenu()
                    MMain.FM.AggiungiTestoPopMenu(NT.TR("SAVE?"), My.Resources.Resources.diskette32, True)
                    ' The Yes and No items carry {detail, action} and are handled by
                    ' NT.PremoBottonePOPDettaglio, not by PremoBottonePOP.
                    Dim BY As BarItem = MMain.FM.AggiungiVocePopMenu(NT.TR("YES"), {DE, "SALVAECHIUDI"}, My.Resources.Resources.checkmark32, True)
                    AddHandler BY.ItemClick, AddressOf NT.PremoBottonePOPDettaglio
                    Dim BN As BarItem = MMain.FM.AggiungiVocePopMenu(NT.TR("NO"), {DE, "CHIUDI"}, My.Resources.Resources.close32, True)
                    AddHandler BN.ItemClick, AddressOf NT.PremoBottonePOPDettaglio
                    MMain.FM.PM.AddItems(MMain.FM.BottoniMenuPop.ToArray)
                    MMain.FM.PM.ShowPopup(MousePosition)
                Else
                    ' With nothing to save, the detail is closed directly, without a prompt.
                    If DE.ChiudiDettaglio(Errore) = False Then
                        MMain.FM.VisualizzaErrore(Errore.MessaggioErrore)
                    End If
                End If
            End If

        End If
    End Sub

    Private Sub AccordionControlElement4_Click(sender As Object, e As EventArgs) Handles AccordionControlElement4.Click
        ' The element's Tag holds a CVoceMenu. Its Voce is selected first, then PremoVoceMenu runs
        ' with this element as sender and Nothing as event arguments.
        Dim CVM As CVoceMenu = AccordionControlElement4.Tag
        AccordionControl1.SelectedElement = CVM.Voce
        PremoVoceMenu(AccordionControlElement4, Nothing)
    End Sub

    Public Sub ApriPaginaStore()

        ' When SalvaPagineSpeciali returns False with code E000, nothing is shown and the page is
        ' not opened; any other code shows the error. Only a True result opens the page.
        If SalvaPagineSpeciali(Errore) = False Then
            If Errore.CodiceErrore <> "E000" Then
                MMain.FM.VisualizzaErrore(Errore.MessaggioErrore)
                Exit Sub
            End If
        Else

            DeselezionaVoce()

            If Not IsNothing(PaginaStore) Then
                ContenitoreTAB.SelectedTabPage = PaginaStore.PaginaTAB
            Else
                PaginaStore = New CPaginaStore
                If PaginaStore.CaricaStore(Errore) = False Then
                    PaginaStore = Nothing
                    MMain.FM.VisualizzaErrore(Errore.MessaggioErrore)
                    Exit Sub
                End If
                Dim Tab As XtraTabPage
                Tab = ContenitoreTAB.TabPages.Add
                PaginaStore.PaginaTAB = Tab
                PaginaStore.Dock = DockStyle.Fill
                Tab.Controls.Add(PaginaStore)
                ContenitoreTAB.SelectedTabPage = Tab
            End If
        End If


    End Sub
    ''' <summary>
    ''' The save check comes first, then the login. An unregistered account must confirm through
    ''' FLoginServer before anything opens, and cancelling returns without opening. This check also
    ''' applies when the page already exists.
    ''' </summary>
    Public Sub ApriMyNios()
        If SalvaPagineSpeciali(Errore) = False Then
            If Errore.CodiceErrore <> "E000" Then
                MMain.FM.VisualizzaErrore(Errore.MessaggioErrore)
                Exit Sub
            End If
        Else

            Dim Modificato As Boolean = False
            If NT.AccountMCP(NT.AccountAttuale).UtenteRegistrato = False Then
                Dim LS As New FLoginServer
                LS.ShowDialog()
                If LS.UtenteConfermato = False Then
                    Exit Sub
                Else
                    Modificato = True
                End If
            End If
            DeselezionaVoce()


            If Not IsNothing(PaginaMyNios) Then
                ContenitoreTAB.SelectedTabPage = PaginaMyNios.PaginaTAB
            Else
                PaginaMyNios = New CMyNios
                ' A new page is refreshed at once only when its table has no rows.
                If PaginaMyNios.CTabella1.TabellaDati.Rows.Count = 0 Then
                    PaginaMyNios.Aggiorna()
                End If

                Dim Tab As XtraTabPage
                Tab = ContenitoreTAB.TabPages.Add
                PaginaMyNios.PaginaTAB = Tab
                PaginaMyNios.Dock = DockStyle.Fill
                Tab.Controls.Add(PaginaMyNios)
                ContenitoreTAB.SelectedTabPage = Tab
                ' After a login made during this call, the page is refreshed once more after it
                ' has been placed on its tab.
                If Modificato Then
                    PaginaMyNios.Aggiorna() 'Vuol dire che ha fatto il login ora
                End If


            End If
        End If
    End Sub

    Private Sub NavButton14_ElementClick(sender As Object, e As NavElementEventArgs) Handles NavButton14.ElementClick
        ApriMyNios()

    End Sub

    Private Sub NavButton12_ElementClick(sender As Object, e As NavElementEventArgs) Handles NavButton12.ElementClick
        ' Options need either admin or base option rights; ApriOpzioni then applies its own
        ' checks.
        If Not NT.Sistema.OpzioniAdmin And Not NT.Sistema.OpzioniBase Then
            VisualizzaErrore(NT.TR("NOPERMISTTOOPTIONS"))
            Exit Sub
        End If
        ApriOpzioni()

    End Sub

    Private Sub NavButton15_ElementClick(sender As Object, e As NavElementEventArgs) Handles NavButton15.ElementClick

        ' The store requires admin option rights.
        If Not NT.Sistema.OpzioniAdmin Then
            VisualizzaErrore(NT.TR("NOPERMADDONS"))
            Exit Sub
        End If

        ApriPaginaStore()



    End Sub

    Private Sub NavButton4_ElementClick(sender As Object, e As NavElementEventArgs) Handles NavButton4.ElementClick
        ApriNotifiche()

    End Sub

    Public Sub ApriReport()


        If SalvaPagineSpeciali(Errore) = False Then
            If Errore.CodiceErrore <> "E000" Then
                MMain.FM.VisualizzaErrore(Errore.MessaggioErrore)
                Exit Sub
            End If
        Else

            DeselezionaVoce()


            If Not IsNothing(PaginaReport) Then
                ContenitoreTAB.SelectedTabPage = PaginaReport.PaginaTAB
            Else
                PaginaReport = New CElencoReport

                If PaginaReport.CaricaReport(Errore) = False Then
                    PaginaReport = Nothing
                    MMain.FM.VisualizzaErrore(Errore.MessaggioErrore)
                    Exit Sub
                End If

                Dim Tab As XtraTabPage
                Tab = ContenitoreTAB.TabPages.Add
                PaginaReport.PaginaTAB = Tab
                PaginaReport.Dock = DockStyle.Fill
                Tab.Controls.Add(PaginaReport)
                ContenitoreTAB.SelectedTabPage = Tab
            End If
        End If

    End Sub

    Private Sub NavButton13_ElementClick(sender As Object, e As NavElementEventArgs) Handles NavButton13.ElementClick
        ApriReport()

    End Sub


    ''' <summary>
    ''' Shows NavButton6 when any of these is true: a generic script whose name starts with "**" has
    ''' type AzioneProgramma, a LUA script whose table name starts with "**" has that type, or an
    ''' external tool has type Program. Each later check runs only if the earlier ones found
    ''' nothing.
    ''' </summary>
    Public Sub VisualizzaPulsanteScript()
        'Visualizza il pulsante degli script non appena viene creato uno script generico che viene lanciato via bottone
        Dim Pulsante As Boolean = False

        ' Each entry is an array with the name at index 0 and the script type at index 1.
        For Each Sc As Object() In NT.Sistema.ElencoScript
            ' Mid(...,1,2) takes the first two characters. Example: "**Start" matches and "Start"
            ' does not; shorter strings give fewer characters instead of an error.
            If Mid(CStr(Sc(0)), 1, 2) = "**" And Sc(1) = CPocketSell.TipoScript.AzioneProgramma Then
                Pulsante = True
                Exit For
            End If
        Next

        If Pulsante = False Then
            'Controllo su LUA
            For Each SC As CLUA.CScriptLUA In NT.Sistema.ElencoScriptLUA
                If Mid(SC.NomeTabella, 1, 2) = "**" And SC.TipoScript = CPocketSell.TipoScript.AzioneProgramma Then
                    Pulsante = True
                    Exit For
                End If
            Next
        End If

        If Pulsante = False Then
            'Verifichiamo nella lista dei tool esterni se ci sta qualcosa di Program
            Dim L As List(Of String) = New List(Of String)(NT.Sistema.ListaToolEsterni.Keys)
            For Each L1 As String In L
                If NT.Sistema.ListaToolEsterni(L1).Type = IToolE.ToolType.Program Then
                    Pulsante = True
                End If
            Next
        End If


        NavButton6.Visible = Pulsante
    End Sub

    ''' <summary>
    ''' Shutdown order: GiraIcona is cleared, the sync thread is interrupted, the compiled exit
    ''' script runs and then the LUA exit scripts, then the optional sync, the settings save and
    ''' finally NT.InformaChiusura. Errors are shown but e.Cancel is never set, so the form always
    ''' closes.
    ''' </summary>
    Private Sub FMain_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing

        GiraIcona = False

        If Not IsNothing(TRDSYNC) Then
            ' Interrupt only takes effect when the thread is blocked in a wait, sleep or join; it
            ' does not force the thread to end. The field is cleared only when the thread was
            ' alive.
            If TRDSYNC.IsAlive Then
                TRDSYNC.Interrupt()
                TRDSYNC = Nothing
            End If
        End If

        'Apro lo script di uscita...
        If NT.Sistema.IndiceScript.ContainsKey("**" & NomeProgramma & "-" & 28) Then
            Dim SM As IScript = NT.Sistema.IndiceScript("**" & NomeProgramma & "-" & 28)
            'Richiamo lo script
            If SM.Execute(MMain.FM, MMain.NT, MMain.DB, MMain.Errore) = False Then
                MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
            End If

        End If
        If NT.Sistema.IndiceScriptLUA.ContainsKey("**" & NomeProgramma & "-" & 28) Then
            ' The LUA index maps the key to a collection. Each script runs in turn, and one
            ' failure shows its error without stopping the scripts after it.
            For Each SL As CLUA.CScriptLUA In NT.Sistema.IndiceScriptLUA("**" & NomeProgramma & "-" & 28)
                If Not LUA.Esegui(SL, MMain.Errore, True) Then
                    MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                End If
            Next
        End If


        ' The sync runs only when SincronizzaSuApertura is set; on success the form title is
        ' refreshed.
        If NT.Sistema.SincronizzaSuApertura Then
            'Lanciamo la sincronizzazione
            If SincronizzaMAIN(MMain.Errore, NavButton2, TileNavPane1, False, False) = False Then
                MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
            Else
                VisualizzaConferma(MMain.NT.TR("SYNCCOMPLETE"))
                AggiornaTitoloForm()

            End If
        End If
        ' The settings are saved even when the sync or the scripts failed, and InformaChiusura
        ' runs after the save regardless of its result.
        If NT.SalvaSettaggiMCP(NT.AccountMCP, NT.CNMCP, MMain.Errore) = False Then
            MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
        End If
        'Libero la cache...
        NT.InformaChiusura()
    End Sub

End Class
