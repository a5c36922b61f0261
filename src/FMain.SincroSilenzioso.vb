' Runs this form's status bar, its windows for mobile detail records and its silent cloud sync.
' AggiungiDettaglioMobile loads a detail record, hosts it in its own window and adds a menu entry
' that PremoVoceMenuAperti uses to bring that window back. VisualizzaWarning, VisualizzaErrore and
' VisualizzaConferma share NavButton2, TileNavPane1 and Timer1, so each one stops the timer before
' it writes and restarts it after. SincronizzaSilenzioso starts EseguiSincroSilensioso on the
' background thread TRDSYNC, which uses Invoke for UI work. The shared GiraIcona flag tells
' AnimazioneIconaSinc, driven by the timer tricona, when to stop spinning the NavButton3 icon.
Imports DevExpress.XtraBars
Imports DevExpress.XtraTab
Imports Zenrerex.My.Resources
Imports Newtonsoft
Imports DevExpress.Spreadsheet
Imports DevExpress.Office.Utils
Imports DevExpress.Office.History
Imports DevExpress.XtraRichEdit.API.Native
Imports DevExpress.XtraReports.UI
Imports DevExpress.XtraBars.Navigation
Imports System.Timers

Partial Class FMain
    Inherits DevExpress.XtraEditors.XtraForm

    ''' <summary>
    ''' Adds a menu entry for Dettaglio and opens it in its own FDettaglioA window. With
    ''' FinestraDialog True, ShowDialog blocks, so True is returned only after the user closes the
    ''' window. Any exception fills errore with E263 and returns False.
    ''' </summary>
    Public Function AggiungiDettaglioMobile(Dettaglio As CDettaglioMobile, ByRef errore As CPocketSell.CErrore, Optional FinestraDialog As Boolean = False) As Boolean
        Dim FD As FDettaglioA
        errore.Reset()
        Try
            Call CreaMenuAperti()
            Dim ItemMenu As AccordionControlElement = MenuAperti.Elements.Add()
            ' This context button shows the close glyph and carries Tag 99.
            Dim cb As New AccordionContextButton With {
                .Glyph = close24,
                .Tag = 99
            }
            ItemMenu.ContextButtons.Add(cb)
            ItemMenu.Style = ElementStyle.Item
            ' The Tag lets PremoVoceMenuAperti find this detail again from the clicked element.
            ItemMenu.Tag = Dettaglio
            Me.AccordionControl1.SelectedElement = ItemMenu
            Dettaglio.VoceMenu = ItemMenu
            '   Aggiorno l'icona nel menu
            Dettaglio.VoceMenu.Image = Dettaglio.IconaBianca
            AddHandler ItemMenu.Click, AddressOf PremoVoceMenuAperti
            VoceMenuAttuale = ItemMenu
            '   Aggiungo form Dettaglio
            FD = New FDettaglioA(Dettaglio.NomeTabella)
            ' The detail control is docked to fill the host window and is linked back through
            ' FORMD, which PremoVoceMenuAperti uses to restore and focus the window.
            FD.Controls.Add(Dettaglio)
            Dettaglio.Aggancio = DockStyle.Fill
            Dettaglio.FORMD = FD
            Dettaglio.Etichetta = Dettaglio.Etichetta
            If FinestraDialog = False Then
                FD.Show()
            Else
                FD.ShowDialog()
            End If

        Catch ex As Exception
            errore.CodiceErrore = "E263"
            errore.MessaggioErrore = ex.Message
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Loads the record only and does not show it; pass the result to the other overload to display
    ''' it. A Nothing from CaricaDettaglioMobile is passed on with errore as the loader left it. An
    ''' exception gives E264, with the table name in front of the message, for example "(T)
    ''' message".
    ''' </summary>
    Public Function AggiungiDettaglioMobile(NomeTabella As String, GGUID As String, ByRef errore As CPocketSell.CErrore) As IDettaglio
        errore.Reset()
        Try
            Dim Dettaglio As CDettaglioMobile = CaricaDettaglioMobile(NomeTabella, GGUID, errore)
            If (IsNothing(Dettaglio)) Then
                Return Nothing
            End If
            Dettaglio.IconaBianca = TrovaIconaBianca(NomeTabella)
            Return Dettaglio
        Catch ex As Exception
            errore.CodiceErrore = "E264"
            errore.MessaggioErrore = "(" & NomeTabella & ") " & ex.Message
            Return Nothing
        End Try
    End Function
    '    Selezione elemento nel menu di sx
    Public Sub PremoVoceMenuAperti(sender As Object, e As EventArgs)
        Dim CDP As IDettaglio

        ' The sender's Tag must hold an IDettaglio, which the first overload of
        ' AggiungiDettaglioMobile sets. A detail can have a tab page, a window or both, and each
        ' one present is brought forward.
        CDP = CType(sender, AccordionControlElement).Tag
        If Not IsNothing(CDP.PaginaTAB) Then
            Me.ContenitoreTAB.SelectedTabPage = CDP.PaginaTAB
        End If

        If Not IsNothing(CDP.FORMD) Then
            ' A minimized window is restored first, because Focus alone does not bring it back on
            ' screen.
            If CDP.FORMD.WindowState = FormWindowState.Minimized Then
                CDP.FORMD.WindowState = FormWindowState.Normal
            End If
            CDP.FORMD.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Shows Messaggio in the status bar on orange. An empty message is ignored, and the current
    ''' text stays.
    ''' </summary>
    Public Sub VisualizzaWarning(Messaggio As String)

        If Messaggio = "" Then
            Exit Sub
        End If

        ' Stopping before Start makes the timer count its full interval again from this message.
        If Timer1.Enabled = True Then
            Timer1.Stop()
        End If
        NavButton2.Caption = Messaggio
        TileNavPane1.BeginUpdate()
        TileNavPane1.Appearance.BackColor = Color.DarkOrange
        TileNavPane1.EndUpdate()
        TileNavPane1.Refresh()
        Timer1.Start()

    End Sub


    ''' <summary>
    ''' Called from any thread. Off FM's UI thread it re-enters itself through FM.Invoke and
    ''' returns, and any failure of that Invoke is swallowed.
    ''' </summary>
    Public Sub VisualizzaErrore(Messaggio As String)
        If FM.InvokeRequired Then
            Try
                Dim d As New CallBackVisualizzaErrore(AddressOf VisualizzaErrore)
                FM.Invoke(d, New Object() {Messaggio})
            Catch ex As Exception

            End Try

            Exit Sub
        End If

        If IsNothing(Messaggio) = True Then
            Exit Sub
        End If

        If Messaggio = "" Then
            Exit Sub
        End If

        Cursor = Cursors.Default

        ' The console gets every message, including the cross-thread messages that the next check
        ' keeps out of the log and the status bar.
        If IsNothing(LUA.TestoConsole) = False Then
            LUA.TestoConsole.Text += Messaggio.ToString + vbCrLf
            LUA.TestoConsole.SelectionStart = LUA.TestoConsole.Text.Length
            LUA.TestoConsole.ScrollToCaret()
        End If

        If InStr(Messaggio.ToLower, "cross-thread") > 0 And InStr(Messaggio.ToLower, "memoedit1") > 0 Then
            Exit Sub
        End If
        If Messaggio = "" Then
            Exit Sub
        End If

        If Timer1.Enabled = True Then
            Timer1.Stop()
        End If

        ' Writes to the error log before the current detail and the status bar show the message.
        ScriviErrorLog(Messaggio)

        ' When a detail is open, it also shows the message. Any exception it raises is ignored, so
        ' the status bar still updates.
        If IsNothing(DettaglioAttuale) Then

        Else
            Try
                DettaglioAttuale.VisualizzaErrore(Messaggio)
            Catch ex As Exception
                '  Piacciono le eccezzioni?
            End Try
        End If

        Me.NavButton2.Caption = Messaggio
        Me.TileNavPane1.BeginUpdate()
        Me.TileNavPane1.Appearance.BackColor = Color.IndianRed
        Me.TileNavPane1.EndUpdate()
        Me.TileNavPane1.Refresh()
        Me.Timer1.Start()
    End Sub

    ''' <summary>
    ''' Same flow as VisualizzaWarning, on green. The message is also passed to the open detail, and
    ''' any exception from that is ignored.
    ''' </summary>
    Public Sub VisualizzaConferma(Messaggio As String)
        If Messaggio = "" Then
            Exit Sub
        End If

        If Timer1.Enabled = True Then
            Timer1.Stop()
        End If

        Cursor = Cursors.Default

        If IsNothing(DettaglioAttuale) Then

        Else
            Try
                DettaglioAttuale.VisualizzaConferma(Messaggio)
            Catch ex As Exception
                '  Piacciono le eccezzioni?
            End Try
        End If

        Me.NavButton2.Caption = Messaggio
        Me.TileNavPane1.BeginUpdate()
        Me.TileNavPane1.Appearance.BackColor = Color.ForestGreen
        Me.TileNavPane1.EndUpdate()
        Me.TileNavPane1.Refresh()
        Me.Timer1.Start()
    End Sub
    ''' <summary>
    ''' Puts back the translated READY text and the default dark bar colour.
    ''' </summary>
    Public Sub VisualizzaNormale()
        Me.NavButton2.Caption = NT.TR("READY")
        Me.TileNavPane1.Appearance.BackColor = Color.FromArgb(255, 70, 73, 88)
    End Sub


    '  SINCRONIZZAZIONE SU SALVA

    Private Sub NavButton3_ElementClick(sender As Object, e As NavElementEventArgs) Handles NavButton3.ElementClick
        ' The Cloud flag decides the path. Without cloud, a cloud-only sales window opens; with
        ' cloud, a popup menu is built under the clicked button.
        Dim ve As TileNavPaneHitInfo
        Dim xy As Rectangle
        Dim pb As BarItem
        Dim PuntoSchermo As Point
        Dim ListaVociMenuPOP As List(Of BarItem)

        Dim BloccoIcone As Boolean = False
        ' BloccoIcone is True only for a non-superuser while BloccaNuoviDB is set. It hides the
        ' admin menu items that change the cloud.
        If BloccaNuoviDB = True And NT.SuperU = False Then
            BloccoIcone = True
        End If

        If NT.Sistema.Cloud = False Then
            NT.Sistema.TaglioCloud = ""
            If BloccoIcone = True Then
                '   Intercetto il click su Cloud per approfittarne e fare il resinc del POS se il db non è bloccato
                Dim FV As FVendita
                FV = New FVendita
                FV.SoloCloud = True
                FV.Sistema = NT.Sistema
                FV.CaricaCondizioniCloud()
                If IsNothing(FV.Sistema) = False Then
                    FV.ShowDialog()
                End If
            Else
                '    Finestra vendita in modalità cloud, ma LOCALE
                Dim FV As FVendita
                FV = New FVendita
                FV.SoloCloud = True
                FV.Sistema = NT.Sistema
                If IsNothing(FV.Sistema) = False Then
                    FV.ShowDialog()
                End If
            End If
            Exit Sub

        ElseIf NT.Sistema.Cloud = True Then
            PuntoSchermo = TileNavPane2.PointToClient(Control.MousePosition)
            ve = TileNavPane2.ViewInfo.CalcHitInfo(PuntoSchermo)
            ' Nothing happens unless the mouse position, converted to TileNavPane2 coordinates,
            ' falls on a button.
            If ve.InButton Then
                xy = ve.ButtonInfo.Bounds

                ' Empties the shared popup menu before this click adds its items. Every item gets
                ' PremoBottonePOP, and the string array passed with each item tells the items
                ' apart.
                Call FM.ResettaPopMenu()

                pb = FM.AggiungiVocePopMenu(NT.TR("TABLESYNC"), {"SINCRONIZZA"}, My.Resources.Resources.refresh32, True)
                AddHandler pb.ItemClick, AddressOf PremoBottonePOP
                If NT.Sistema.Amministratore = True Then
                    ' TaglioCloud is compared in lower case. The renew item is hidden when it is
                    ' "0". The space item is hidden for "l" and "per_user", and the users item
                    ' appears only for "per_user". Both of those items carry the AUMENTACLOUD tag.
                    If LCase(NT.Sistema.TaglioCloud) <> "0" And BloccoIcone = False Then
                        pb = FM.AggiungiVocePopMenu(NT.TR("RENEWCLOUD"), {"RINNOVACLOUD"}, My.Resources.Resources.cloud_clock32, True)
                        AddHandler pb.ItemClick, AddressOf PremoBottonePOP
                    End If

                    If LCase(NT.Sistema.TaglioCloud) <> "l" And LCase(NT.Sistema.TaglioCloud) <> "per_user" And BloccoIcone = False Then
                        pb = FM.AggiungiVocePopMenu(NT.TR("INCREASESPACECLOUD"), {"AUMENTACLOUD"}, My.Resources.Resources.cloud_up32, True)
                        AddHandler pb.ItemClick, AddressOf PremoBottonePOP
                    End If

                    If LCase(NT.Sistema.TaglioCloud) = "per_user" And BloccoIcone = False Then
                        pb = FM.AggiungiVocePopMenu(NT.TR("INCREASEUSERCLOUD"), {"AUMENTACLOUD"}, My.Resources.Resources.cloud_up32, True)
                        AddHandler pb.ItemClick, AddressOf PremoBottonePOP
                    End If

                    pb = FM.AggiungiVocePopMenu(NT.TR("CLOUDTOLOCAL"), {"TRASFORMALOCALE"}, My.Resources.broken_link32, True)
                    AddHandler pb.ItemClick, AddressOf PremoBottonePOP
                    pb = FM.AggiungiVocePopMenu(NT.TR("SPACEUTILES"), {"SPAZIOCLOUD"}, My.Resources.Resources.cloud_zoom32, True)
                    pb.ItemAppearance.Normal.Font = New Font("Calibri", 10, FontStyle.Bold)
                    AddHandler pb.ItemClick, AddressOf PremoBottonePOP
                End If

                ' The 3-day and 7-day sync items go into a FORCE submenu, not the top level.
                ListaVociMenuPOP = New List(Of BarItem)
                pb = FM.AggiungiVocePopMenu(NT.TR("3DAY"), {"FORZASINC3G"}, Nothing, False)
                AddHandler pb.ItemClick, AddressOf PremoBottonePOP
                ListaVociMenuPOP.Add(pb)

                pb = FM.AggiungiVocePopMenu(NT.TR("7DAY"), {"FORZASINC7G"}, Nothing, False)
                AddHandler pb.ItemClick, AddressOf PremoBottonePOP
                ListaVociMenuPOP.Add(pb)

                pb = FM.AggiungiMenuPopMenu(NT.TR("FORCE"), My.Resources.Resources.cloud32, ListaVociMenuPOP, True)

                FM.PM.AddItems(FM.BottoniMenuPop.ToArray)

                ' The popup is placed at the button's X and at a Y equal to its height, in
                ' TileNavPane2 coordinates turned into screen coordinates.
                PuntoSchermo = TileNavPane2.PointToScreen(New Point(xy.X, xy.Height))
                FM.PM.ShowPopup(PuntoSchermo)
            End If
        End If
    End Sub
    '   Animazione indicatore sincronizzazione


    Private Sub AnimazioneIconaSinc()
        ' Reached from the System.Timers.Timer tricona, so it may run off the UI thread. It
        ' re-enters through FM.Invoke while GiraIcona is True or tricona is still running, so a
        ' stopped animation makes no cross-thread call.
        If FM.InvokeRequired Then
            If GiraIcona = True Or (IsNothing(tricona) = False AndAlso tricona.Enabled) Then
                Dim d As New CallBackIconaSinc(AddressOf AnimazioneIconaSinc)
                FM.Invoke(d)
            End If

            Exit Sub
        End If

        '   Eseguo
        If GiraIcona = False And IsNothing(tricona) = False Then
            tricona.Stop()
            NavButton3.Glyph = My.Resources.Resources.r1
            ContaIcona = 1
            Exit Sub
        End If

        If GiraIcona = False And IsNothing(tricona) = True Then
            Try
                tricona.Stop()
                NavButton3.Glyph = My.Resources.Resources.r1
                ContaIcona = 1
            Catch ex As Exception
                '   Piacciono le eccezzioni? 
            End Try

            Exit Sub
        End If


        ' ContaIcona runs from 1 to 13. At 13 no case matches, so the glyph stays on r12 for that
        ' tick; the count then goes to 14 and wraps to 1. From 12, for example: r12 shows, then 13
        ' keeps r12, then the next tick shows r1.
        Select Case ContaIcona
            Case 1
                NavButton3.Glyph = My.Resources.Resources.r1
            Case 2
                NavButton3.Glyph = My.Resources.Resources.r2
            Case 3
                NavButton3.Glyph = My.Resources.Resources.r3
            Case 4
                NavButton3.Glyph = My.Resources.Resources.r4
            Case 5
                NavButton3.Glyph = My.Resources.Resources.r5
            Case 6
                NavButton3.Glyph = My.Resources.Resources.r6
            Case 7
                NavButton3.Glyph = My.Resources.Resources.r7
            Case 8
                NavButton3.Glyph = My.Resources.Resources.r8
            Case 9
                NavButton3.Glyph = My.Resources.Resources.r9
            Case 10
                NavButton3.Glyph = My.Resources.Resources.r10
            Case 11
                NavButton3.Glyph = My.Resources.Resources.r11
            Case 12
                NavButton3.Glyph = My.Resources.Resources.r12
        End Select
        ContaIcona += 1
        If ContaIcona > 13 Then
            ContaIcona = 1
        End If
    End Sub


    ''' <summary>
    ''' Runs on the TRDSYNC thread, so every UI change goes through Me.Invoke or
    ''' FM.VisualizzaErrore. Steps: the hook scripts for 36, the cloud sync, refreshing the pages of
    ''' the changed tables, the form title, then the hook scripts for 37.
    ''' </summary>
    Public Sub EseguiSincroSilensioso()
        Dim LUA As CLUA
        Dim CSINC As CSincro
        Dim TabelleInteressate As List(Of String)
        Dim NomeTabella As String

        Try
            '   Non ho fatto la sincronizzazione con il cloud
            If NT.Sistema.Cloud = False Then
                ' TRDSYNC is cleared on these early exits so that SincronizzaSilenzioso can start
                ' a new thread later.
                TRDSYNC = Nothing
                Exit Sub
            End If

            '   Se sto giaà sincronizzando, esco
            If NT.SINCRONIZZO = True Then
                TRDSYNC = Nothing
                Exit Sub
            End If

            '   Da qui in poi forzo la sincronizzazione in primo piano
            GiraIcona = True
            tricona.Start()
            LUA = New CLUA

            '   Eseguo lo script associato allo smartpos
            If NT.Sistema.IndiceScript.ContainsKey("**" & NomeProgramma & "-" & 36) Then
                If CObj(NT.Sistema.IndiceScript("**" & NomeProgramma & "-" & 36)).Execute(FM, NT, DB, Errore) = False Then
                    Call FM.VisualizzaErrore(Errore.MessaggioErrore)
                    Me.Invoke(New MethodInvoker(Sub() Me.TableLayoutPanel2.Visible = True))
                    Me.Invoke(New MethodInvoker(Sub() Me.PictureBox1.Visible = False))
                End If
            End If

            '   Eseguo lo script LUA associato allo smartpos
            If NT.Sistema.IndiceScriptLUA.ContainsKey("**" & NomeProgramma & "-" & 36) Then
                For Each c As CLUA.CScriptLUA In NT.Sistema.IndiceScriptLUA("**" & NomeProgramma & "-" & 36)
                    If LUA.Esegui(c, Errore, True) = False Then
                        Call FM.VisualizzaErrore(Errore.MessaggioErrore)
                        Me.Invoke(New MethodInvoker(Sub() Me.TableLayoutPanel2.Visible = True))
                        Me.Invoke(New MethodInvoker(Sub() Me.PictureBox1.Visible = False))
                    End If
                Next c
            End If

            '  Eseguo la sincro
            CSINC = New CSincro
            ' A failed Sincronizza only stops the icon. The tables it returned are still refreshed
            ' below.
            If CSINC.Sincronizza(NT.AccountMCP(NT.AccountAttuale), NT.Sistema, Errore, -1, Nothing, Nothing, True) = False Then
                GiraIcona = False
            End If

            ' When the sync built an anti-package, it is saved as a rewind package labelled with
            ' the translated SYNC text.
            If CSINC.AntiPacchettoCreato = True Then
                NT.SalvaPacchettoRewind(NT.Sistema, CSINC.AntiPacchetto, NT.TR("SYNC"), Errore)
            End If

            TabelleInteressate = New List(Of String)
            ' The first field of each downloaded or updated row is the table name. Tables are kept
            ' once, in the order first seen, so each page refreshes at most once per table.
            For Each RigaScaricata As List(Of String) In CSINC.ListaNuoviDati
                If TabelleInteressate.Contains(RigaScaricata(0)) = False Then
                    TabelleInteressate.Add(RigaScaricata(0))
                End If
            Next RigaScaricata

            For Each RigaAggiornataScaricata As List(Of String) In CSINC.ListaAggiornamentiDati
                If TabelleInteressate.Contains(RigaAggiornataScaricata(0)) = False Then
                    TabelleInteressate.Add(RigaAggiornataScaricata(0))
                End If
            Next RigaAggiornataScaricata

            ' ElencoTabelleDB is emptied after every sync.
            DB.ElencoTabelleDB.Clear()

            '     Aggiorno tutti i dati che mi servono
            For Each NomeTabella In TabelleInteressate
                ' Dashboards and web views refresh for every changed table and the welcome page
                ' never does. Other pages refresh only when their module table matches, and of
                ' those only CAnagrafica reloads. Tabs with no controls are skipped.
                For Each P As XtraTabPage In Me.ContenitoreTAB.TabPages
                    If P.Controls.Count > 0 AndAlso TypeOf P.Controls(0) Is IPagina Then
                        Dim pag As IPagina
                        pag = CType(P.Controls(0), IPagina)
                        If TypeOf (pag) Is CDashBoard Then
                            Me.Invoke(New MethodInvoker(Sub() CType(pag, CDashBoard).AggiornaDati(NomeTabella)))
                            GoTo PROS1
                        End If
                        If TypeOf (pag) Is CWebView Then
                            Me.Invoke(New MethodInvoker(Sub() CType(pag, CWebView).Aggiorna(NomeTabella)))
                            GoTo PROS1
                        End If

                        If TypeOf (pag) Is CBenvenuto Then
                            GoTo PROS1
                        End If

                        If pag.VoceMenu.Modulo.NomeTabella <> NomeTabella Then GoTo PROS1
                        If TypeOf pag Is CAnagrafica Then
                            Me.Invoke(New MethodInvoker(Sub() CType(pag, CAnagrafica).CaricaDati(CType(pag, CAnagrafica).VoceMenu.StringaSQL, Errore)))
                        End If

                    End If
PROS1:
                Next P
            Next NomeTabella

            ' With GiraIcona False, the next tricona tick stops the timer and puts back the r1
            ' glyph.
            GiraIcona = False


            AggiornaTitoloForm()

            '   Eseguo lo script associato allo smartpos
            If NT.Sistema.IndiceScript.ContainsKey("**" & NomeProgramma & "-" & 37) Then
                If CObj(NT.Sistema.IndiceScript("**" & NomeProgramma & "-" & 37)).Execute(FM, NT, DB, Errore) = False Then
                    Call FM.VisualizzaErrore(Errore.MessaggioErrore)
                    Me.Invoke(New MethodInvoker(Sub() Me.TableLayoutPanel2.Visible = True))
                    Me.Invoke(New MethodInvoker(Sub() Me.PictureBox1.Visible = False))
                End If
            End If

            '   Eseguo lo script LUA associato allo smartpos
            If NT.Sistema.IndiceScriptLUA.ContainsKey("**" & NomeProgramma & "-" & 37) Then
                For Each c As CLUA.CScriptLUA In NT.Sistema.IndiceScriptLUA("**" & NomeProgramma & "-" & 37)
                    If LUA.Esegui(c, Errore, True) = False Then
                        Call FM.VisualizzaErrore(Errore.MessaggioErrore)
                        Me.Invoke(New MethodInvoker(Sub() Me.TableLayoutPanel2.Visible = True))
                        Me.Invoke(New MethodInvoker(Sub() Me.PictureBox1.Visible = False))
                    End If
                Next c
            End If

            If IsNothing(LUA) = False Then
                LUA = Nothing
            End If
        Catch ex As Exception
            ' Clearing NT.SINCRONIZZO here keeps SincronizzaSilenzioso from being blocked by its
            ' in-progress check after an exception.
            GiraIcona = False
            NT.SINCRONIZZO = False
        End Try

        GiraIcona = False
        ' This method normally runs on TRDSYNC itself, so the thread is still alive here. Clearing
        ' the reference lets SincronizzaSilenzioso start a fresh thread next time.
        If IsNothing(TRDSYNC) = False AndAlso TRDSYNC.IsAlive Then
            TRDSYNC.Interrupt()
            TRDSYNC = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Starts a sync only if sync-on-save and cloud are on and no sync is running. At most one
    ''' thread is started while TRDSYNC still holds a reference.
    ''' </summary>
    Public Sub SincronizzaSilenzioso()
        If NT.Sistema.SincronizzaSuSalva = False Then Exit Sub
        If NT.Sistema.Cloud = False Then Exit Sub
        If NT.SINCRONIZZO = True Then Exit Sub
        If NT.Sistema.Cloud = False Then Exit Sub

        ' ContaSinc is reset to 0 on every request that passes these checks, even when a thread
        ' already exists and none is started.
        ContaSinc = 0
        '   Inizio a sincronizzare silenziosamente
        If IsNothing(TRDSYNC) Then
            TRDSYNC = New System.Threading.Thread(AddressOf EseguiSincroSilensioso)
            ' As a background thread, it does not keep the application alive when it exits.
            TRDSYNC.IsBackground = True
            TRDSYNC.Start()
        End If
    End Sub

End Class
