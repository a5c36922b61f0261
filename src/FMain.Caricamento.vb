' Prepares the main window at startup. Outside debug mode it writes progress markers to the error
' log, and it updates a status label between stages. It loads base tables, menu icons and user
' categories, starts a background clock timer, builds the menu and runs startup scripts. It then
' shows free-version, update and distributor prompts, and may sync on opening. A failed base-table
' or category load shows the error and returns with the default cursor, while menu and script
' failures are shown and loading goes on. Helper methods style accordion items and groups and
' attach tooltips to navigation buttons.
Imports System.Threading
Imports DevExpress.Utils
Imports DevExpress.XtraBars.Alerter
Imports DevExpress.XtraBars.Navigation
Imports DevExpress.XtraEditors

Partial Class FMain
    Inherits DevExpress.XtraEditors.XtraForm

    Private Sub FMain_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim Stringa As String
        Dim VRiga As DataRow

        If DebugMode = False Then ScriviErrorLog("** INIZIO CARICO FMAIN " & Now.ToString)

        ' Refresh repaints the label at once, because the UI thread stays busy for the whole load
        ' and would otherwise not paint the new text.
        Me.Label1.Refresh()

        ' Row 1 starts collapsed; GeneraMenu later gives it height when the call-me row applies.
        Me.TableLayoutPanel1.RowStyles(1).Height = 0

        Me.Cursor = Cursors.WaitCursor


        NT.InformaAvvio()

        ' When so_forms is missing, a cloud install offers to sync first and declining stops the
        ' load; a non-cloud install continues without the check.
        If Not DB.EsisteTabella("so_forms", NT.Sistema) Then
            If NT.Sistema.Cloud Then

                If NT.CBOX(NT.TR(""), FMessaggio.TipoPulsanti.SINO, FMessaggio.TipoIcona.Domanda, "OK") = FMessaggio.TipoMessaggio.Si Then

                    ' When SINCRONIZZO is set no sync is started here; otherwise a sync failure is
                    ' shown but loading continues.
                    If NT.SINCRONIZZO Then
                    Else

                        If Not SincronizzaMAIN(Errore, Nothing, Nothing, False, False) Then
                            VisualizzaErroreIniziale(Errore.MessaggioErrore)
                        End If
                    End If
                Else
                    Me.Cursor = Cursors.Default
                    Return
                End If

            End If
        End If


        '1)      Carico le tabelle di base
        If DebugMode = False Then ScriviErrorLog("** INIZIO TB BASE")

        Me.Label1.Text = NT.TR("START1")

        Me.Label1.Refresh()

        If DB.CaricaTabelleBase(NT.Sistema, Errore) = False Then

            VisualizzaErroreIniziale(Errore.MessaggioErrore)
            Me.Cursor = Cursors.Default
            Return

        End If

        If DebugMode = False Then ScriviErrorLog("** FINE TB BASE")

        '2) Genero le icone del menu
        Dim VettoreChiaviIcone As List(Of String) = New List(Of String)(DB.TipiIconeMenu.Keys)

        For Each Stringa In VettoreChiaviIcone
            ElencoIcone.AddImage(DB.TipiIconeMenu(Stringa)(2), Val(Stringa))
        Next

        Me.Timer1.Stop()
        Me.Timer1.Interval = 5000

        If DB.CaricaCategorieUtenti(NT.Sistema, Errore) = False Then
            VisualizzaErroreIniziale(Errore.MessaggioErrore)
            Me.Cursor = Cursors.Default
            Return
        End If

        AggiornaTitoloForm()
        ' The callback first fires after 10 seconds and then every 60 seconds on a thread-pool
        ' thread, so ScattoOrologio cannot touch controls directly.
        Orologio = New Threading.Timer(New TimerCallback(AddressOf ScattoOrologio), Nothing, 10000, 60000)

        If DebugMode = False Then ScriviErrorLog("** INIZIO MENU")

        Me.Label1.Text = NT.TR("START2")
        Me.Label1.Refresh()

        ' A menu failure does not stop the load; the scripts and every later step still run.
        If GeneraMenu(True, Errore) = False Then
            Me.Cursor = Cursors.Default
            VisualizzaErroreIniziale(Errore.MessaggioErrore)
            VisualizzaErrore(Errore.MessaggioErrore)

        End If

        If DebugMode = False Then ScriviErrorLog("** FINE MENU")

        'esegue gli script del programma
        If DebugMode = False Then ScriviErrorLog("** INIZIO SCRIPT MAIN")

        ' Startup scripts are keyed as "**" plus the program name, "-" and a number, so program
        ' "X" gives "**X-27". Number 27 runs before 26, and for each number the compiled script
        ' runs before its LUA list.
        If NT.Sistema.IndiceScript.ContainsKey("**" & NomeProgramma & "-" & 27) Then

            If NT.Sistema.IndiceScript("**" & NomeProgramma & "-" & 27).Execute(FM, NT, DB, Errore) = False Then
                Me.Cursor = Cursors.Default
                VisualizzaErroreIniziale(Errore.MessaggioErrore)
            End If
        End If

        If NT.Sistema.IndiceScriptLUA.ContainsKey("**" & NomeProgramma & "-" & 27) Then

            ' Every LUA script under the key runs; a failing one is reported and the loop goes on
            ' to the next.
            For Each vscript In NT.Sistema.IndiceScriptLUA("**" & NomeProgramma & "-" & 27)
                If LUA.Esegui(vscript, Errore, True) = False Then
                    Me.Cursor = Cursors.Default
                    VisualizzaErroreIniziale(Errore.MessaggioErrore)
                End If
            Next

        End If

        If NT.Sistema.IndiceScript.ContainsKey("**" & NomeProgramma & "-" & 26) Then

            If NT.Sistema.IndiceScript("**" & NomeProgramma & "-" & 26).Execute(FM, NT, DB, Errore) = False Then
                Me.Cursor = Cursors.Default
                VisualizzaErroreIniziale(Errore.MessaggioErrore)
            End If
        End If

        If NT.Sistema.IndiceScriptLUA.ContainsKey("**" & NomeProgramma & "-" & 26) Then

            For Each vscript In NT.Sistema.IndiceScriptLUA("**" & NomeProgramma & "-" & 26)
                If LUA.Esegui(vscript, Errore, True) = False Then
                    Me.Cursor = Cursors.Default
                    VisualizzaErroreIniziale(Errore.MessaggioErrore)
                End If
            Next

        End If


        If DebugMode = False Then ScriviErrorLog("** FINE SCRIPT MAIN")



        ' The free-version check runs only when the install is neither PRO nor Standard, the user
        ' is not SuperU and payments are not blocked.
        If NT.Sistema.VersionePRO = False And NT.Sistema.VersioneStandard = False And NT.SuperU = False And BloccaPagamenti = False Then
            If DebugMode = False Then ScriviErrorLog("** INIZIO LIMITI MAIN")

            Me.Label1.Text = NT.TR("START3")
            Me.Label1.Refresh()

            'controllo se sono in periodo di prova
            Dim dt As DataTable = DB.EstraiLimitiGratis(NT.Sistema, Errore)

            If Not IsNothing(dt) Then

                ' The notice appears at most once, for the first row whose CC is 1 or 4; button 0
                ' is hidden before Show and made visible again right after.
                For Each vriga In dt.Rows
                    If vriga.Item("CC") = 1 Or vriga.Item("CC") = 4 Then
                        AL.Buttons.Item(0).Visible = False
                        Me.AL.Show(FM, NT.TR("FREEVERSION"), NT.TR("WARNINGFREEVERSION"), "", My.Resources.Resources.diskette_warning64, New Object() {"UPGRADE"})
                        AL.Buttons.Item(0).Visible = True


                        Exit For
                    End If
                Next

            End If


            If DebugMode = False Then ScriviErrorLog("** FINE LIMITI MAIN")
        End If


        Me.Label1.Text = NT.TR("START4")
        Me.Label1.Refresh()

        Me.Cursor = Cursors.Default

        ' The built layout replaces the loading panel before the prompts below, so those dialogs
        ' open over the finished window.
        Me.TableLayoutPanel1.Visible = True
        Me.Panel1.Visible = False

        ' Any non-empty result counts as an update being present; the prompt also needs a
        ' non-first start and ScaricaAggiornamenti equal to 1.
        PresenzaAggiornamentiEXE = NT.PresenzaFileUpdate() <> ""
        If PresenzaAggiornamentiEXE And PrimaPartenza = False And NT.ScaricaAggiornamenti = 1 Then
            Dim F As New FVendita
            F.PictureBox9.Image = My.Resources.Resources.upgrade512
            F.XtraTabControl1.SelectedTabPage = F.XtraTabPage4
            F.Label28.Text = NT.TR("INFOUPDATE")
            F.Height = 345
            F.SimpleButton4.Text = NT.TR("INSTALLUPDATEMYNIOS")
            F.SimpleButton5.Text = NT.TR("NOTNOW")
            F.Text = NT.TR("UPDATEPROGRAM")
            F.TopMost = True

            F.ShowDialog()
        End If

        ' On a first start the distributor build shows the cloud offer; on later starts a package
        ' named in PacchettoDaAprire is offered for install.
        If DistributoreLanveBex Then
            If PrimaPartenza Then
                Dim F As New FVendita

                If SuperSEME = CPocketSell.SuperSemi.Zenrerex Then
                    F.Label24.Text = Replace(NT.TR("TRYFOREVER"), "\n", vbCrLf)
                End If

                F.PictureBox7.Image = My.Resources.Resources.cloud_computing512
                F.XtraTabControl1.SelectedTabPage = F.XtraTabPage2
                F.Height = 345
                F.Text = ""
                F.ShowDialog()
            Else
                If PacchettoDaAprire <> "" Then
                    If NT.CBOX(NT.TR("INSTALPACK?"), FMessaggio.TipoPulsanti.SINO, FMessaggio.TipoIcona.Domanda, "OK") = FMessaggio.TipoMessaggio.Si Then
                        ' Double quotes and surrounding spaces are stripped from the path, so ' "a
                        ' b.x" ' becomes 'a b.x'.
                        If NT.InstallaFilePacchetto(NT.AccountMCP(NT.AccountAttuale), NT.Sistema, Trim(Replace(PacchettoDaAprire, """", "")), Errore) = False Then
                            FM.VisualizzaErrore(Errore.MessaggioErrore)
                        Else
                            FM.VisualizzaConferma(NT.TR("PACKSUCCESFULINSTALL"))
                        End If
                    End If

                    ' The name is cleared whether or not the user accepted, so the package is
                    ' offered only once.
                    PacchettoDaAprire = ""
                End If

            End If
        Else
            Me.NavButton17.Visible = False
            Me.NavButton19.Visible = False
        End If


        If DebugMode = False Then ScriviErrorLog("** FINE MAIN")

        Me.Refresh()

        ' The sync on opening runs last; on failure the error is shown and the load returns before
        ' the title is refreshed.
        If NT.Sistema.SincronizzaSuApertura = True Then
            If SincronizzaMAIN(Errore, Me.NavButton2, TileNavPane1, False, False) = False Then
                FM.VisualizzaErrore(Errore.MessaggioErrore)
                Return
            Else
                VisualizzaConferma(NT.TR("SYNCCOMPLETE"))
                AggiornaTitoloForm()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Gives the normal, hovered and pressed states the same Calibri 11 font, with background
    ''' colours taken from the menu colour settings; GeneraMenu uses it for each ordinary entry.
    ''' </summary>
    Private Sub StileVoceMenu(ByRef Elemento As AccordionControlElement)

        Elemento.Style = ElementStyle.Item

        Elemento.Appearance.Normal.Font = New Font("Calibri", 11)
        Elemento.Appearance.Hovered.Font = New Font("Calibri", 11)
        Elemento.Appearance.Pressed.Font = New Font("Calibri", 11)

        Elemento.Appearance.Normal.BackColor = NT.ColoreSfondoMenu
        Elemento.Appearance.Hovered.BackColor = NT.ColoreVoceHover
        Elemento.Appearance.Pressed.BackColor = NT.ColoreVoceSelezionata


    End Sub
    ''' <summary>
    ''' Creates an expanded top-level group; all three states share the same fore and back colours,
    ''' so a group does not change look on hover or press.
    ''' </summary>
    Private Function GeneraGruppoMenu(ByVal NomeGruppo As String) As AccordionControlElement

        Dim GruppoMenu As AccordionControlElement = Me.AccordionControl1.AddGroup()
        GruppoMenu.Text = NomeGruppo
        GruppoMenu.Expanded = True
        GruppoMenu.Height = 36

        GruppoMenu.Appearance.Normal.Font = New Font("Calibri", 11)
        GruppoMenu.Appearance.Hovered.Font = New Font("Calibri", 11)
        GruppoMenu.Appearance.Pressed.Font = New Font("Calibri", 11)

        GruppoMenu.Appearance.Normal.ForeColor = NT.ColoreVoceGruppo
        GruppoMenu.Appearance.Hovered.ForeColor = NT.ColoreVoceGruppo
        GruppoMenu.Appearance.Pressed.ForeColor = NT.ColoreVoceGruppo


        GruppoMenu.Appearance.Normal.BackColor = NT.ColoreSfondoMenu
        GruppoMenu.Appearance.Hovered.BackColor = NT.ColoreSfondoMenu
        GruppoMenu.Appearance.Pressed.BackColor = NT.ColoreSfondoMenu

        Return GruppoMenu

    End Function

    ''' <summary>
    ''' Replaces any earlier SuperTip on the button with a tooltip that holds a single title item.
    ''' </summary>
    Private Sub CreaSuperTip(ByVal BottoneNav As NavButton, ByVal Testo As String)
        Dim sToolTip As New SuperToolTip()

        ' Create a first item in the Super Tooltip, set its text, and add it to the tooltip
        Dim toolTipItem1 As New ToolTipTitleItem
        toolTipItem1.Text = Testo

        sToolTip.Items.Add(toolTipItem1)

        BottoneNav.SuperTip = sToolTip

    End Sub


    ''' <summary>
    ''' GeneraMenu attaches this handler to the cloud upgrade button it builds into the database
    ''' header.
    ''' </summary>
    Private Sub BottoneCloud_Click(sender As Object, e As EventArgs)
        Me.UpgradeCloud()
    End Sub
End Class
