' Hosts a tabbed options editor: each tab page wraps one editor control, and this class themes,
' translates, loads, saves and reloads them. The constructor applies the background colour and
' translated captions and registers the editors in PannelliOpzioni. ImpostaOpzioni then hides
' pages according to the account's privileges, and CaricaOpzioni loads every editor in a fixed
' order. After that, SimpleButton4 saves whichever page is selected and cascades changes to
' dependent editors. The Actions popup routes its items, by tag, to PremoBottonePOP.
' VotoRicaricaNodiPermessi carries a pending permission-tree reload from table, field, form and
' script saves to the next visit of the users page.
Imports Zenrerex.CDati
Imports Zenrerex.CPocketSell

''' <summary>
''' Every control used here (ContenitoreTAB, the XtraTabPage pages, the editor controls and the
''' buttons) is created by InitializeComponent, so the constructor must call it before touching any
''' of them.
''' </summary>
Friend Class COpzioni
    ''' <summary>
    ''' Filled once in the constructor with seventeen editors, in the order listed there.
    ''' CEditorDataBase1 and CEditorAlberi1 are loaded by CaricaOpzioni but are not added to this
    ''' list.
    ''' </summary>
    Public PannelliOpzioni As New List(Of IOpzioni)
    ''' <summary>
    ''' Backing store for PaginaTAB. The property setter also copies the value into the tables and
    ''' forms editors, so this field should not be assigned directly.
    ''' </summary>
    Private _PaginaTAB As DevExpress.XtraTab.XtraTabPage = Nothing
    ''' <summary>
    ''' The detail control shown on XtraTabPage15. It is Nothing until GeneraInfo first runs, and
    ''' each later call to GeneraInfo replaces it with a new instance. The page-changed handler
    ''' checks it for Nothing before using it.
    ''' </summary>
    Public Info As CDettaglioMobile = Nothing
    ''' <summary>
    ''' Set True after a successful save of tables, fields, forms, VB scripts or LUA scripts. It is
    ''' consumed only when XtraTabPage2 is next selected, so the permission nodes are rebuilt at
    ''' most once per batch of saves.
    ''' </summary>
    Public VotoRicaricaNodiPermessi As Boolean = False
    ''' <summary>
    ''' Runs three independent checks on every page switch. None of them uses Else, so entering
    ''' XtraTabPage2 can update both the save button and the permission tree in the same call.
    ''' </summary>
    Private Sub XtraTabControl1_SelectedPageChanged(sender As Object, e As DevExpress.XtraTab.TabPageChangedEventArgs) Handles ContenitoreTAB.SelectedPageChanged
        ' Re-aligns Info's fields each time its page is shown, because Info can be rebuilt by
        ' GeneraInfo while another page is visible.
        If ContenitoreTAB.SelectedTabPage.Equals(XtraTabPage15) Then
            If Not IsNothing(Info) Then
                Info.RiallineaCampi()
            End If
        End If
        ' These four pages have no save path in SimpleButton4_Click, so the save button is
        ' disabled, greyed and hidden there. Every other page turns it back on and blue. The Or
        ' operator evaluates all four Equals calls; that is harmless because none of them has side
        ' effects.
        If ContenitoreTAB.SelectedTabPage.Equals(XtraTabPage14) Or ContenitoreTAB.SelectedTabPage.Equals(XtraTabPage8) Or ContenitoreTAB.SelectedTabPage.Equals(XtraTabPage9) Or ContenitoreTAB.SelectedTabPage.Equals(XtraTabPage21) Then
            SimpleButton4.Enabled = False
            SimpleButton4.Appearance.BackColor = Color.Gray
            SimpleButton4.Visible = False
        Else
            SimpleButton4.Enabled = True
            SimpleButton4.Appearance.BackColor = Color.SteelBlue
            SimpleButton4.Visible = True
        End If

        ' The permission reload is lazy. For example, saving a table sets the flag True; opening
        ' the users page then calls CaricaNodiPermessi followed by AggiornaNodiPermessi and clears
        ' the flag, so returning to the page again does not reload.
        If ContenitoreTAB.SelectedTabPage.Equals(XtraTabPage2) And VotoRicaricaNodiPermessi Then
            CEditorUtenti1.CaricaNodiPermessi()
            CEditorUtenti1.AggiornaNodiPermessi()
            VotoRicaricaNodiPermessi = False
        End If
    End Sub
    ''' <summary>
    ''' Rebuilds the detail control for the single-record table info and attaches it to
    ''' XtraTabPage15. It is called from CaricaOpzioni before any editor loads.
    ''' </summary>
    Sub GeneraInfo()
        If Not IsNothing(Info) Then
            ' The old control is removed from the page before it is disposed, so the page never
            ' holds a disposed child while the replacement is created.
            XtraTabPage15.Controls.Clear()
            Info.Dispose()
            Info = Nothing
        End If
        ' A fresh instance is made on every call, so repeated loads replace the control instead of
        ' stacking several controls on the page.
        Info = New CDettaglioMobile

        ' Sets the first RowStyles entry of Info.LA to height zero; the fourth entry is zeroed the
        ' same way after NomeTabella is set.
        Info.LA.RowStyles(0).Height = 0
        XtraTabPage15.Controls.Add(Info)

        Info.NomeTabella = "info"
        Info.LA.RowStyles(3).Height = 0
        ' Ordering by tid descending makes row 0 the record with the highest tid. For example,
        ' with rows tid 3 and tid 7, the gguid of tid 7 is chosen. On an empty table GGUID keeps
        ' whatever the new instance started with.
        Dim Tabella As DataTable = MMain.NT.Sistema.Tabella("SELECT * FROM info ORDER BY tid desc")
        If Tabella.Rows.Count > 0 Then
            Info.GGUID = Tabella.Rows(0).Item("gguid")
        End If
        ' Docked to fill after it has been added to XtraTabPage15, so it takes the page's full
        ' client area.
        Info.Dock = DockStyle.Fill

        ' Called last so the fields are aligned against the GGUID picked above, not against the
        ' initial state of the new instance.
        Info.RiallineaCampi()
    End Sub

    ''' <summary>
    ''' Applies theme and translations and registers the editors. It does not load any data; that is
    ''' left to CaricaOpzioni.
    ''' </summary>
    Sub New()

        ' Chiamata necessaria per progettazione.
        InitializeComponent()
        ' Aggiungere le eventuali istruzioni di inizializzazione dopo la chiamata a InitializeComponent().

        CElencoStampe1.VisualizzaMenuStampa = False

        ' Every container and editor panel takes the same value, MMain.NT.ColoreSfondo, so the
        ' options screen matches the application background.
        Me.BackColor = MMain.NT.ColoreSfondo
        Panel1.BackColor = MMain.NT.ColoreSfondo
        TableLayoutPanel1.BackColor = MMain.NT.ColoreSfondo

        ContenitoreTAB.BackColor = MMain.NT.ColoreSfondo
        ' The loop covers every tab page, including those that ImpostaOpzioni may later hide, so a
        ' page shown again is already themed.
        For Each page As DevExpress.XtraTab.XtraTabPage In ContenitoreTAB.TabPages
            page.BackColor = MMain.NT.ColoreSfondo
        Next

        CEditorCategorieUtenti1.BackColor = MMain.NT.ColoreSfondo

        CEditorModuli1.BackColor = MMain.NT.ColoreSfondo
        CEditorContatori1.BackColor = MMain.NT.ColoreSfondo
        CEditorCostanti1.BackColor = MMain.NT.ColoreSfondo
        CEditorArchivi1.BackColor = MMain.NT.ColoreSfondo
        CEditorReport1.BackColor = MMain.NT.ColoreSfondo

        CEditorScriptLUA1.BackColor = MMain.NT.ColoreSfondo
        CEditorMail1.BackColor = MMain.NT.ColoreSfondo

        ' Captions come from MMain.NT.TR using fixed keys. The one exception is XtraTabPage16,
        ' which below receives the literal text "Script VB" without translation.
        SimpleButton4.Text = MMain.NT.TR("SAVE")
        SimpleButton3.Text = MMain.NT.TR("GUIDE")
        SimpleButton3.Visible = MMain.DistributoreLanveBex
        SimpleButton1.Text = MMain.NT.TR("ACTIONS")

        Label1.Text = MMain.NT.TR("OPTIONS")
        XtraTabPage1.Text = MMain.NT.TR("USERSCATEGORY")
        XtraTabPage9.Text = MMain.NT.TR("DATABASES")
        XtraTabPage20.Text = MMain.NT.TR("SETTINGS")
        XtraTabPage18.Text = MMain.NT.TR("SETTINGS*D*")
        XtraTabPage15.Text = MMain.NT.TR("YOURDATA")
        XtraTabPage2.Text = MMain.NT.TR("USERS")
        XtraTabPage4.Text = MMain.NT.TR("TABLES")
        XtraTabPage5.Text = MMain.NT.TR("FIELDS")
        XtraTabPage6.Text = MMain.NT.TR("LISTS")
        XtraTabPage3.Text = MMain.NT.TR("FORMS")
        XtraTabPage8.Text = MMain.NT.TR("EDITORTABLES")
        XtraTabPage10.Text = MMain.NT.TR("TREES")
        XtraTabPage11.Text = MMain.NT.TR("COUNTERS")
        XtraTabPage12.Text = MMain.NT.TR("COSTANTS")
        XtraTabPage13.Text = MMain.NT.TR("ARCHIVES")
        XtraTabPage14.Text = MMain.NT.TR("PRINTS")
        XtraTabPage16.Text = "Script VB"
        XtraTabPage22.Text = MMain.NT.TR("SCRIPTS")
        XtraTabPage7.Text = MMain.NT.TR("VALUEALLOCATORS")
        XtraTabPage17.Text = MMain.NT.TR("REPORTS")
        XtraTabPage19.Text = MMain.NT.TR("TEMPLATEMAIL")
        XtraTabPage21.Text = MMain.NT.TR("IMPORTEURDATA")

        ' Registration order follows these calls, not the order of the tab pages or the load order
        ' in CaricaOpzioni.
        PannelliOpzioni.Add(CEditorElenchi1)
        PannelliOpzioni.Add(CEditorTabelle1)
        PannelliOpzioni.Add(CEditorCategorieUtenti1)
        PannelliOpzioni.Add(CEditorUtenti1)
        PannelliOpzioni.Add(CEditorCampi1)
        PannelliOpzioni.Add(CEditorModuli1)
        PannelliOpzioni.Add(CEditorArchivi1)
        PannelliOpzioni.Add(CEditorContatori1)
        PannelliOpzioni.Add(CEditorMail1)
        PannelliOpzioni.Add(CEditorReport1)
        PannelliOpzioni.Add(CElencoScript1)
        PannelliOpzioni.Add(CEditorCostanti1)
        PannelliOpzioni.Add(CEditorRipartitori1)
        PannelliOpzioni.Add(CEditorDatiTabelle1)
        PannelliOpzioni.Add(CEditorSettaggi1)
        PannelliOpzioni.Add(CEditorSettaggi2)
        PannelliOpzioni.Add(CEditorScriptLUA1)

        ' This runs after the assignment from MMain.DistributoreLanveBex above, so the guide
        ' button ends hidden when construction finishes, whatever that flag holds.
        SimpleButton3.Visible = False
    End Sub
    ''' <summary>
    ''' Reading returns only the stored page. Writing also pushes the same page to CEditorTabelle1
    ''' and CEditorModuli1, so those two editors always see the tab page the host assigned last.
    ''' </summary>
    Public Property PaginaTAB As DevExpress.XtraTab.XtraTabPage
        Get
            Return _PaginaTAB
        End Get
        Set(value As DevExpress.XtraTab.XtraTabPage)
            _PaginaTAB = value
            CEditorTabelle1.PaginaTAB = value
            CEditorModuli1.PaginaTAB = value
        End Set
    End Property
    ''' <summary>
    ''' Adjusts page visibility by privilege. Outside the SuperU path it only hides pages, except
    ''' XtraTabPage18, which follows the seed test. Pages hidden here are not shown again by a later
    ''' call unless they are explicitly set visible.
    ''' </summary>
    Sub ImpostaOpzioni()
        If Not MMain.NT.SuperU Then
            ' Starts False. Any exception inside the Try (an account missing from AccountMCP, a
            ' SEED value that cannot be enumerated, an element that is not a JValue) leaves it
            ' False and is ignored.
            Dim ContieneSemeInvestitore = False
            Try
                If MMain.NT.AccountMCP(MMain.NT.AccountAttuale).CustomData.ContainsKey("SEED") Then
                    ' Walks the account's SEED array and compares each element's text with
                    ' MMain.NT.Sistema.Seme. For example, with SEED ["a","b"] and Seme "b" the
                    ' flag becomes True at the second element and the loop stops.
                    For Each SeedToCheck As Newtonsoft.Json.Linq.JValue In MMain.NT.AccountMCP(MMain.NT.AccountAttuale).CustomData.Item("SEED")
                        If SeedToCheck.ToString = MMain.NT.Sistema.Seme Then
                            ContieneSemeInvestitore = True
                            Exit For
                        End If
                    Next
                End If
            Catch ex As Exception

            End Try

            'Le opzioni D-One sono nascoste a meno che il database non appartenga ad una listata
            XtraTabPage18.PageVisible = ContieneSemeInvestitore
        End If

        ' The seed result above only sets XtraTabPage18. Here, still for non-SuperU accounts, the
        ' VB script page is hidden first and then the version and admin checks follow.
        If Not MMain.NT.SuperU Then
            XtraTabPage16.PageVisible = False

            If Not MMain.NT.Sistema.VersioneStandard Then
                XtraTabPage13.PageVisible = False 'Assunto che se hai archivi hai pagato per farne l'accesso totale
            End If

            ' Without OpzioniAdmin the admin pages are hidden. With it, the cloud log page
            ' XtraTabPage23 stays visible only on cloud systems, where CLogCloud1 is initialized
            ' before its tables are loaded.
            If Not MMain.NT.Sistema.OpzioniAdmin Then
                XtraTabPage9.PageVisible = False
                XtraTabPage1.PageVisible = False
                XtraTabPage3.PageVisible = False
                XtraTabPage4.PageVisible = False
                XtraTabPage5.PageVisible = False

                XtraTabPage20.PageVisible = False
                XtraTabPage21.PageVisible = False

                XtraTabPage17.PageVisible = False
                XtraTabPage19.PageVisible = False
                XtraTabPage22.PageVisible = False
                XtraTabPage23.PageVisible = False
                XtraTabPage24.PageVisible = False
            Else
                If MMain.NT.Sistema.Cloud Then
                    CLogCloud1.Inizializza()
                    CLogCloud1.caricatabelle()
                Else
                    XtraTabPage23.PageVisible = False
                End If

            End If

            ' Without OpzioniTotali more pages are hidden, and XtraTabPage18 is hidden even when
            ' the seed check showed it, because this assignment runs afterwards.
            If Not MMain.OpzioniTotali Then
                XtraTabPage4.PageVisible = False
                XtraTabPage5.PageVisible = False
                XtraTabPage3.PageVisible = False

                XtraTabPage16.PageVisible = False
                XtraTabPage17.PageVisible = False
                XtraTabPage22.PageVisible = False
                XtraTabPage24.PageVisible = False
                XtraTabPage18.PageVisible = False
                Exit Sub
            End If
        Else

            ' For SuperU, pages keep their designer visibility, except that the VB script page is
            ' forced visible for SuperW. The cloud log follows the same Cloud rule as the admin
            ' path.
            If MMain.NT.SuperW Then
                XtraTabPage16.PageVisible = True
            End If
            If MMain.NT.Sistema.Cloud Then
                CLogCloud1.Inizializza()
                CLogCloud1.caricatabelle()
            Else
                XtraTabPage23.PageVisible = False
            End If
        End If
    End Sub
    ''' <summary>
    ''' Loads all editors in a fixed sequence and stops at the first failure. It returns False with
    ''' errore filled in by the failing editor, and the editors after it remain unloaded. Because
    ''' errore is passed ByRef and reset first, the caller sees only this call's outcome.
    ''' </summary>
    Public Function CaricaOpzioni(ByRef errore As CErrore) As Boolean
        errore.Reset()

        ' The first-load flags are raised before any loader runs, so these five editors see them
        ' during the CaricaX calls below.
        CEditorElenchi1.PrimoCaricamento = True
        CEditorMail1.PrimoCaricamento = True
        CEditorReport1.PrimoCaricamento = True
        CEditorScriptLUA1.PrimoCaricamento = True
        CEditorRipartitori1.PrimoCaricamento = True
        ' Info is rebuilt before the editors load. GeneraInfo returns no status, and an exception
        ' from its query is not caught here, so it reaches the caller of CaricaOpzioni.
        GeneraInfo()
        ' The order is: both settings editors, user categories, users, forms, tables, fields,
        ' lists, table data, counters, database, constants, archives, trees, dividers, reports, VB
        ' scripts, LUA scripts, mail. For example, if CaricaModuli fails, tables and everything
        ' after it are not loaded.
        If Not CEditorSettaggi1.CaricaSettaggi(errore) Then
            Return False
        End If
        If Not CEditorSettaggi2.CaricaSettaggi(errore) Then
            Return False
        End If
        If Not CEditorCategorieUtenti1.CaricaCategorieUtenti(errore) Then
            Return False
        End If
        If Not CEditorUtenti1.CaricaUtenti(errore) Then
            Return False
        End If
        If Not CEditorModuli1.CaricaModuli(errore) Then
            Return False
        End If

        If Not CEditorTabelle1.CaricaTabelle(errore) Then
            Return False
        End If

        If Not CEditorCampi1.CaricaCampi(errore) Then
            Return False
        End If
        If Not CEditorElenchi1.CaricaElenchi(errore) Then
            Return False
        End If

        If Not CEditorDatiTabelle1.CaricaTabelle(errore) Then
            Return False
        End If

        If Not CEditorContatori1.CaricaContatori(errore) Then
            Return False
        End If

        If Not CEditorDataBase1.CaricaDataBase(errore) Then
            Return False
        End If

        If Not CEditorCostanti1.CaricaCostanti(errore) Then
            Return False
        End If

        If Not CEditorArchivi1.CaricaArchivi(errore) Then
            Return False
        End If

        If Not CEditorAlberi1.CaricaAlberi(errore) Then
            Return False
        End If

        If Not CEditorRipartitori1.CaricaRipartitori(errore) Then
            Return False
        End If

        If Not CEditorReport1.CaricaReport(errore) Then
            Return False
        End If

        If Not CElencoScript1.CaricaScript(errore) Then
            Return False
        End If
        If Not CEditorScriptLUA1.CaricaScript(errore) Then
            Return False
        End If

        If Not CEditorMail1.CaricaMail(errore) Then
            Return False
        End If

        Return True
    End Function
    ''' <summary>
    ''' Currently only resets errore and reports success.
    ''' </summary>
    Public Function CaricaTabelleAggiuntive(ByRef errore As CErrore) As Boolean
        errore.Reset()

        Return True
    End Function
    ''' <summary>
    ''' Saves only the selected page. Each branch reports failures through MMain.Errore and
    ''' VisualizzaErrore and stops; on success it shows a translated confirmation and calls
    ''' SincronizzaSilenzioso. An exception in any branch is caught below and reported with code
    ''' E256.
    ''' </summary>
    Private Sub SimpleButton4_Click(sender As Object, e As EventArgs) Handles SimpleButton4.Click
        Try
            If ContenitoreTAB.SelectedTabPage.Equals(XtraTabPage9) Then
            End If

            ' The settings are saved first, and only then are the base tables reloaded, so the
            ' reload reads the new settings. MMain.DB.ElencoTabelleDB is cleared after that
            ' reload.
            If ContenitoreTAB.SelectedTabPage.Equals(XtraTabPage20) Then
                If Not CEditorSettaggi1.Salva(MMain.Errore) Then
                    MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                    Exit Sub
                End If

                If Not MMain.DB.CaricaTabelleBase(MMain.NT.Sistema, MMain.Errore) Then
                    MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                    Exit Sub
                End If

                MMain.DB.ElencoTabelleDB.Clear()
                MMain.FM.VisualizzaConferma(MMain.NT.TR("OPSAVESETTING"))
                MMain.FM.SincronizzaSilenzioso()

                Exit Sub
            End If
            If ContenitoreTAB.SelectedTabPage.Equals(XtraTabPage18) Then
                If Not CEditorSettaggi2.Salva(MMain.Errore) Then
                    MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                    Exit Sub
                End If

                MMain.FM.VisualizzaConferma(MMain.NT.TR("OPSAVESETTING2"))
                MMain.FM.SincronizzaSilenzioso()

                Exit Sub
            End If

            ' The wait cursor is set only when MMain.FM exists, and it is reset on both the
            ' failure path and the success path before any message appears. The GeneraMenu result
            ' is not checked in this branch.
            If ContenitoreTAB.SelectedTabPage.Equals(XtraTabPage15) Then
                If Not IsNothing(MMain.FM) Then
                    MMain.FM.Cursor = Cursors.WaitCursor
                End If
                If Not MMain.DB.SalvaDettaglio(MMain.NT.Sistema, Info, MMain.Errore, True) Then
                    If Not IsNothing(MMain.FM) Then
                        MMain.FM.Cursor = Cursors.Default
                    End If
                    MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                    Exit Sub
                End If
                If Not IsNothing(MMain.FM) Then
                    MMain.FM.Cursor = Cursors.Default
                End If
                MMain.FM.VisualizzaConferma(MMain.NT.TR("OPDATASAVE"))
                MMain.FM.SincronizzaSilenzioso()
                MMain.FM.GeneraMenu(False, MMain.Errore)
                Exit Sub
            End If

            ' Saving categories cascades. Each dependent editor gets the new categories or tables,
            ' is saved and is reloaded, in turn. The first failure stops the chain with earlier
            ' saves already committed. For example, a failing CEditorMail1.Salva leaves
            ' categories, users, tables, forms and fields saved, while reports and LUA scripts are
            ' not updated.
            If ContenitoreTAB.SelectedTabPage.Equals(XtraTabPage1) Then
                'Salvo tutte le opzioni dell'utente
                If Not CEditorCategorieUtenti1.Salva(MMain.Errore) Then
                    MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                    Exit Sub
                End If

                If Not CEditorUtenti1.AggiornaCategorieUtenti(MMain.Errore) Then
                    MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                    Exit Sub
                End If
                If Not CEditorUtenti1.Salva(MMain.Errore) Then
                    MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                    Exit Sub
                End If
                If Not CEditorUtenti1.CaricaUtenti(MMain.Errore) Then
                    MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                    Exit Sub
                End If

                If Not CEditorTabelle1.AggiornaCategorieUtenti(MMain.Errore) Then
                    MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                    Exit Sub
                End If
                If Not CEditorTabelle1.Salva(MMain.Errore) Then
                    MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                    Exit Sub
                End If

                ' The forms editor first refreshes its table list here, after the tables have been
                ' saved. It is later updated again for the categories, further down this branch.
                If Not CEditorModuli1.AggiornaTabelle(MMain.Errore) Then
                    MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                    Exit Sub
                End If
                If Not CEditorModuli1.Salva(MMain.Errore) Then
                    MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                    Exit Sub
                End If
                If Not CEditorModuli1.CaricaModuli(MMain.Errore) Then
                    MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                    Exit Sub
                End If


                If Not CEditorCampi1.AggiornaCategorieUtenti(MMain.Errore) Then
                    MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                    Exit Sub
                End If
                If Not CEditorCampi1.Salva(MMain.Errore) Then
                    MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                    Exit Sub
                End If
                If Not CEditorCampi1.CaricaCampi(MMain.Errore) Then
                    MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                    Exit Sub
                End If

                ' The second pass over the forms editor applies the category changes, after the
                ' fields have been reloaded.
                If Not CEditorModuli1.AggiornaCategorieUtenti(MMain.Errore) Then
                    MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                    Exit Sub
                End If
                If Not CEditorModuli1.Salva(MMain.Errore) Then
                    MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                    Exit Sub
                End If
                If Not CEditorModuli1.CaricaModuli(MMain.Errore) Then
                    MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                    Exit Sub
                End If

                If Not CEditorMail1.AggiornaCategorieUtenti(MMain.Errore) Then
                    MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                    Exit Sub
                End If
                If Not CEditorMail1.Salva(MMain.Errore) Then
                    MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                    Exit Sub
                End If
                If Not CEditorMail1.CaricaMail(MMain.Errore) Then
                    MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                    Exit Sub
                End If

                If Not CEditorReport1.AggiornaCategorieUtenti(MMain.Errore) Then
                    MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                    Exit Sub
                End If
                If Not CEditorReport1.Salva(MMain.Errore) Then
                    MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                    Exit Sub
                End If
                If Not CEditorReport1.CaricaReport(MMain.Errore) Then
                    MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                    Exit Sub
                End If

                If Not CEditorScriptLUA1.AggiornaCategorieUtenti(MMain.Errore) Then
                    MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                    Exit Sub
                End If
                If Not CEditorScriptLUA1.Salva(MMain.Errore) Then
                    MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                    Exit Sub
                End If
                If Not CEditorScriptLUA1.CaricaScript(MMain.Errore) Then
                    MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                    Exit Sub
                End If

                MMain.FM.VisualizzaConferma(MMain.NT.TR("OPCATUSERSAVE"))
                MMain.FM.SincronizzaSilenzioso()

                Exit Sub
            End If

            ' Saving users regenerates the menu after the confirmation. A GeneraMenu failure is
            ' shown but does not skip SincronizzaSilenzioso.
            If ContenitoreTAB.SelectedTabPage.Equals(XtraTabPage2) Then
                If Not CEditorUtenti1.Salva(MMain.Errore) Then
                    MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                    Exit Sub
                End If

                MMain.FM.VisualizzaConferma(MMain.NT.TR("OPSAVEUSER"))
                If Not MMain.FM.GeneraMenu(False, MMain.Errore) Then
                    MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                End If

                MMain.FM.SincronizzaSilenzioso()

                Exit Sub
            End If

            ' After the tables are saved, the forms editor is refreshed, saved and reloaded, so
            ' forms stay consistent with the table list. The errors from that part are prefixed
            ' with the translated FORMS label to show which stage failed. The permission reload
            ' flag is then raised.
            If ContenitoreTAB.SelectedTabPage.Equals(XtraTabPage4) Then
                If Not CEditorTabelle1.Salva(MMain.Errore) Then
                    MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                    Exit Sub
                End If
                If Not CEditorModuli1.AggiornaTabelle(MMain.Errore) Then
                    MMain.FM.VisualizzaErrore("(" + MMain.NT.TR("FORMS") + ") " + MMain.Errore.MessaggioErrore)
                    Exit Sub
                End If
                If Not CEditorModuli1.Salva(MMain.Errore) Then
                    MMain.FM.VisualizzaErrore("(" + MMain.NT.TR("FORMS") + ") " + MMain.Errore.MessaggioErrore)
                    Exit Sub
                End If
                If Not CEditorModuli1.CaricaModuli(MMain.Errore) Then
                    MMain.FM.VisualizzaErrore("(" + MMain.NT.TR("FORMS") + ") " + MMain.Errore.MessaggioErrore)
                    Exit Sub
                End If

                VotoRicaricaNodiPermessi = True
                MMain.FM.VisualizzaConferma(MMain.NT.TR("OPSAVETABLE"))
                MMain.FM.SincronizzaSilenzioso()


                Exit Sub
            End If

            ' Field changes raise the permission reload flag, which is consumed the next time the
            ' users page is selected.
            If ContenitoreTAB.SelectedTabPage.Equals(XtraTabPage5) Then
                If Not CEditorCampi1.Salva(MMain.Errore) Then
                    MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                    Exit Sub
                End If
                VotoRicaricaNodiPermessi = True
                MMain.FM.VisualizzaConferma(MMain.NT.TR("OPSAVEFIELD"))
                MMain.FM.SincronizzaSilenzioso()

                Exit Sub
            End If
            If ContenitoreTAB.SelectedTabPage.Equals(XtraTabPage6) Then
                If Not CEditorElenchi1.Salva(MMain.Errore) Then
                    MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                    Exit Sub
                End If
                MMain.FM.VisualizzaConferma(MMain.NT.TR("OPSAVELIST"))
                MMain.FM.SincronizzaSilenzioso()

                Exit Sub
            End If

            ' After the forms are saved, the table list in Sistema is cleared before
            ' CaricaTabelleBase refills it, and the menu is regenerated last, so it is built from
            ' the freshly loaded tables.
            If ContenitoreTAB.SelectedTabPage.Equals(XtraTabPage3) Then
                If Not CEditorModuli1.Salva(MMain.Errore) Then
                    MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                    Exit Sub
                End If

                VotoRicaricaNodiPermessi = True
                MMain.FM.VisualizzaConferma(MMain.NT.TR("OPSAVEFORM"))
                MMain.FM.SincronizzaSilenzioso()

                MMain.NT.Sistema.ElencoTabelle.Clear()
                If Not MMain.DB.CaricaTabelleBase(MMain.NT.Sistema, MMain.Errore) Then
                    MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                    Exit Sub
                End If

                If Not MMain.FM.GeneraMenu(False, MMain.Errore) Then
                    MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                    Exit Sub
                End If

                Exit Sub
            End If
            If ContenitoreTAB.SelectedTabPage.Equals(XtraTabPage10) Then
            End If
            ' Counters, constants, archives, dividers, reports and mail templates each follow the
            ' single pattern: save one editor, confirm with its own translated key, then
            ' synchronize.
            If ContenitoreTAB.SelectedTabPage.Equals(XtraTabPage11) Then
                If Not CEditorContatori1.Salva(MMain.Errore) Then
                    MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                    Exit Sub
                End If

                MMain.FM.VisualizzaConferma(MMain.NT.TR("OPSAVECOUNTER"))
                MMain.FM.SincronizzaSilenzioso()

                Exit Sub
            End If

            If ContenitoreTAB.SelectedTabPage.Equals(XtraTabPage12) Then
                If Not CEditorCostanti1.Salva(MMain.Errore) Then
                    MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                    Exit Sub
                End If

                MMain.FM.VisualizzaConferma(MMain.NT.TR("OPSAVECONST"))
                MMain.FM.SincronizzaSilenzioso()

                Exit Sub
            End If

            If ContenitoreTAB.SelectedTabPage.Equals(XtraTabPage13) Then
                If Not CEditorArchivi1.Salva(MMain.Errore) Then
                    MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                    Exit Sub
                End If

                MMain.FM.VisualizzaConferma(MMain.NT.TR("OPSAVEARC"))
                MMain.FM.SincronizzaSilenzioso()
                Exit Sub
            End If

            ' Unlike the other branches this one has no Exit Sub. The remaining page tests simply
            ' do not match, because the selected page is XtraTabPage16.
            If ContenitoreTAB.SelectedTabPage.Equals(XtraTabPage16) Then
                If Not CElencoScript1.Salva(MMain.Errore) Then
                    MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                    Exit Sub
                End If
                VotoRicaricaNodiPermessi = True
                MMain.FM.VisualizzaConferma(MMain.NT.TR("OPSAVESCRIPT"))
                MMain.FM.SincronizzaSilenzioso()
            End If

            If ContenitoreTAB.SelectedTabPage.Equals(XtraTabPage22) Then
                If Not CEditorScriptLUA1.Salva(MMain.Errore) Then
                    MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                    Exit Sub
                End If
                VotoRicaricaNodiPermessi = True
                MMain.FM.VisualizzaConferma(MMain.NT.TR("OPSAVESCRIPT"))
                MMain.FM.SincronizzaSilenzioso()
                Exit Sub
            End If

            If ContenitoreTAB.SelectedTabPage.Equals(XtraTabPage7) Then
                If Not CEditorRipartitori1.Salva(MMain.Errore) Then
                    MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                    Exit Sub
                End If

                MMain.FM.VisualizzaConferma(MMain.NT.TR("OPSAVEDIVIDE"))
                MMain.FM.SincronizzaSilenzioso()
                Exit Sub
            End If
            If ContenitoreTAB.SelectedTabPage.Equals(XtraTabPage17) Then
                If Not CEditorReport1.Salva(MMain.Errore) Then
                    MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                    Exit Sub
                End If

                MMain.FM.VisualizzaConferma(MMain.NT.TR("OPSAVEREPORT"))
                MMain.FM.SincronizzaSilenzioso()
                Exit Sub
            End If

            If ContenitoreTAB.SelectedTabPage.Equals(XtraTabPage19) Then
                If Not CEditorMail1.Salva(MMain.Errore) Then
                    MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                    Exit Sub
                End If

                MMain.FM.VisualizzaConferma(MMain.NT.TR("OPSAVETEMMAIL"))
                MMain.FM.SincronizzaSilenzioso()
            End If

        Catch ex As Exception
            ' Overwrites the shared MMain.Errore with code E256 and the exception text, so later
            ' readers of MMain.Errore see this failure.
            MMain.Errore.CodiceErrore = "E256"
            MMain.Errore.MessaggioErrore = ex.Message
            MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
        End Try
    End Sub
    ''' <summary>
    ''' Builds the Actions popup from scratch each time. The update item is always present, the
    ''' reload item appears only on pages that have a reload branch, and the console item appears
    ''' only on the LUA page. Each item carries a one-element string array as its tag, which
    ''' PremoBottonePOP reads through Tag(0).
    ''' </summary>
    Private Sub SimpleButton1_Click(sender As Object, e As EventArgs) Handles SimpleButton1.Click
        MMain.FM.ResettaPopMenu()
        AddHandler MMain.FM.AggiungiVocePopMenu(MMain.NT.TR("UPDATEPROGRAM"), {"AGGIORNA"}, My.Resources.Resources.refresh32, True).ItemClick, AddressOf PremoBottonePOP

        Dim ConAzioniCustom As Boolean = False

        ' This page list must stay in step with the RICARICAOPZIONI branches in PremoBottonePOP. A
        ' page added here without a branch there would show a reload item that does nothing.
        If ContenitoreTAB.SelectedTabPage.Equals(XtraTabPage20) Then
            ConAzioniCustom = True
        ElseIf ContenitoreTAB.SelectedTabPage.Equals(XtraTabPage18) Then
            ConAzioniCustom = True
        ElseIf ContenitoreTAB.SelectedTabPage.Equals(XtraTabPage1) Then
            ConAzioniCustom = True
        ElseIf ContenitoreTAB.SelectedTabPage.Equals(XtraTabPage2) Then
            ConAzioniCustom = True
        ElseIf ContenitoreTAB.SelectedTabPage.Equals(XtraTabPage4) Then
            ConAzioniCustom = True
        ElseIf ContenitoreTAB.SelectedTabPage.Equals(XtraTabPage5) Then
            ConAzioniCustom = True
        ElseIf ContenitoreTAB.SelectedTabPage.Equals(XtraTabPage6) Then
            ConAzioniCustom = True
        ElseIf ContenitoreTAB.SelectedTabPage.Equals(XtraTabPage3) Then
            ConAzioniCustom = True
        ElseIf ContenitoreTAB.SelectedTabPage.Equals(XtraTabPage11) Then
            ConAzioniCustom = True
        ElseIf ContenitoreTAB.SelectedTabPage.Equals(XtraTabPage12) Then
            ConAzioniCustom = True
        ElseIf ContenitoreTAB.SelectedTabPage.Equals(XtraTabPage13) Then
            ConAzioniCustom = True
        ElseIf ContenitoreTAB.SelectedTabPage.Equals(XtraTabPage16) Then
            ConAzioniCustom = True
        ElseIf ContenitoreTAB.SelectedTabPage.Equals(XtraTabPage7) Then
            ConAzioniCustom = True
        ElseIf ContenitoreTAB.SelectedTabPage.Equals(XtraTabPage17) Then
            ConAzioniCustom = True
        ElseIf ContenitoreTAB.SelectedTabPage.Equals(XtraTabPage19) Then
            ConAzioniCustom = True
        ElseIf ContenitoreTAB.SelectedTabPage.Equals(XtraTabPage22) Then
            ConAzioniCustom = True
        End If

        If ConAzioniCustom Then
            AddHandler MMain.FM.AggiungiVocePopMenu(MMain.NT.TR("RELOADOPTION"), {"RICARICAOPZIONI"}, My.Resources.Resources.refresh32b, True).ItemClick, AddressOf PremoBottonePOP
        End If

        If ContenitoreTAB.SelectedTabPage.Equals(XtraTabPage22) Then
            AddHandler MMain.FM.AggiungiVocePopMenu("Console", {"CONSOLELUA"}, My.Resources.Resources.done32, True).ItemClick, AddressOf PremoBottonePOP
        End If

        MMain.FM.PM.AddItems(MMain.FM.BottoniMenuPop.ToArray)

        ' The popup opens five pixels below the button's bottom-left corner, in screen
        ' coordinates. For example, a 30-pixel-high button maps the local point (0, 35).
        Dim Punto As Point = SimpleButton1.PointToScreen(New Point(0, SimpleButton1.Height + 5))
        MMain.FM.PM.ShowPopup(Punto)
    End Sub
    ''' <summary>
    ''' Dispatches on the first tag element set when the popup was built. Any exception is shown to
    ''' the user instead of propagating.
    ''' </summary>
    Sub PremoBottonePOP(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs)
        Try
            Select Case e.Item.Tag(0)
                Case "CONSOLELUA"
                    ' Opens the LUA editor as a modeless window with no row attached and its
                    ' SimpleButton2 disabled and greyed. aggiorna is called after Show.
                    Dim M As New FEditorScriptLUA
                    M.Label1.Text = "Script LUA"
                    M.SimpleButton2.Enabled = False
                    M.SimpleButton2.Appearance.BackColor = Color.Gray

                    M.Riga = Nothing
                    M.Show()
                    M.aggiorna()
                ' The base tables are reloaded before the open-menu check, and that reload's
                ' result is not checked. If MMain.FM.MenuAperti is set, the user is told to close
                ' it and the translations, external sections and menu are not reloaded.
                Case "AGGIORNA"
                    MMain.DB.CaricaTabelleBase(MMain.NT.Sistema, MMain.Errore)
                    If Not IsNothing(MMain.FM.MenuAperti) Then
                        MMain.FM.VisualizzaErrore(MMain.NT.TR("CLOSECARDFIRSTUPDATE"))
                        Exit Sub
                    End If
                    MMain.NT.Sistema.CaricaTraduzioneDataBase()

                    MMain.NT.Sistema.CaricaSezioniEsterne(MMain.Errore)
                    If Not MMain.FM.GeneraMenu(False, MMain.Errore) Then
                        MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                        Exit Sub
                    End If
                ' Reloads only the editor of the selected page, discarding unsaved edits there. A
                ' page with no branch here does nothing.
                Case "RICARICAOPZIONI"
                    If ContenitoreTAB.SelectedTabPage.Equals(XtraTabPage20) Then
                        If Not CEditorSettaggi1.CaricaSettaggi(MMain.Errore) Then
                            MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                            Exit Sub
                        End If
                    ElseIf ContenitoreTAB.SelectedTabPage.Equals(XtraTabPage18) Then
                        If Not CEditorSettaggi2.CaricaSettaggi(MMain.Errore) Then
                            MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                            Exit Sub
                        End If
                    ElseIf ContenitoreTAB.SelectedTabPage.Equals(XtraTabPage1) Then
                        If Not CEditorCategorieUtenti1.CaricaCategorieUtenti(MMain.Errore) Then
                            MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                            Exit Sub
                        End If
                    ElseIf ContenitoreTAB.SelectedTabPage.Equals(XtraTabPage2) Then
                        If Not CEditorUtenti1.CaricaUtenti(MMain.Errore) Then
                            MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                            Exit Sub
                        End If
                    ElseIf ContenitoreTAB.SelectedTabPage.Equals(XtraTabPage4) Then
                        If Not CEditorTabelle1.CaricaTabelle(MMain.Errore) Then
                            MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                            Exit Sub
                        End If
                    ElseIf ContenitoreTAB.SelectedTabPage.Equals(XtraTabPage5) Then
                        If Not CEditorCampi1.CaricaCampi(MMain.Errore) Then
                            MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                            Exit Sub
                        End If
                    ElseIf ContenitoreTAB.SelectedTabPage.Equals(XtraTabPage6) Then
                        If Not CEditorElenchi1.CaricaElenchi(MMain.Errore) Then
                            MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                            Exit Sub
                        End If
                    ElseIf ContenitoreTAB.SelectedTabPage.Equals(XtraTabPage3) Then
                        If Not CEditorModuli1.CaricaModuli(MMain.Errore) Then
                            MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                            Exit Sub
                        End If
                    ElseIf ContenitoreTAB.SelectedTabPage.Equals(XtraTabPage11) Then
                        If Not CEditorContatori1.CaricaContatori(MMain.Errore) Then
                            MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                            Exit Sub
                        End If
                    ElseIf ContenitoreTAB.SelectedTabPage.Equals(XtraTabPage12) Then
                        If Not CEditorCostanti1.CaricaCostanti(MMain.Errore) Then
                            MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                            Exit Sub
                        End If
                    ElseIf ContenitoreTAB.SelectedTabPage.Equals(XtraTabPage13) Then
                        If Not CEditorArchivi1.CaricaArchivi(MMain.Errore) Then
                            MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                            Exit Sub
                        End If

                    ElseIf ContenitoreTAB.SelectedTabPage.Equals(XtraTabPage22) Then
                        If Not CEditorScriptLUA1.CaricaScript(MMain.Errore) Then
                            MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                            Exit Sub
                        End If

                    ElseIf ContenitoreTAB.SelectedTabPage.Equals(XtraTabPage16) Then
                        If Not CElencoScript1.CaricaScript(MMain.Errore) Then
                            MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                            Exit Sub
                        End If

                    ElseIf ContenitoreTAB.SelectedTabPage.Equals(XtraTabPage7) Then
                        If Not CEditorRipartitori1.CaricaRipartitori(MMain.Errore) Then
                            MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                            Exit Sub
                        End If

                    ElseIf ContenitoreTAB.SelectedTabPage.Equals(XtraTabPage17) Then
                        If Not CEditorReport1.CaricaReport(MMain.Errore) Then
                            MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                            Exit Sub
                        End If
                    ElseIf ContenitoreTAB.SelectedTabPage.Equals(XtraTabPage19) Then
                        If Not CEditorMail1.CaricaMail(MMain.Errore) Then
                            MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                            Exit Sub
                        End If
                    End If

            End Select
        Catch ex As Exception
            MMain.FM.VisualizzaErrore(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' When a table is added, the forms editor's table list, the table-data editor and the base
    ''' tables are refreshed in that order. Errors are shown, but the handler always continues to
    ''' the next step.
    ''' </summary>
    Private Sub CEditorTabelle1_AggiuntaTabella(Sender As CEditorTabelle, NomeTabella As String) Handles CEditorTabelle1.AggiuntaTabella
        If Not CEditorModuli1.AggiornaTabelle(MMain.Errore) Then
            MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
        End If

        ' DatiCaricati is set False immediately before CaricaTabelle; the deletion and field
        ' handlers use the same pairing.
        CEditorDatiTabelle1.DatiCaricati = False
        If Not CEditorDatiTabelle1.CaricaTabelle(MMain.Errore) Then
            MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
        End If

        MMain.DB.CaricaTabelleBase(MMain.NT.Sistema, MMain.Errore)
    End Sub

    ''' <summary>
    ''' After a deletion, the forms and fields editors are refreshed. The table-data editor is
    ''' reloaded only when CreaCTabellaDB returns a table whose Parametri contain TACC equal to 1; a
    ''' Nothing table or missing Parametri skip that reload.
    ''' </summary>
    Private Sub CEditorTabelle1_EliminazioneTabella(Sender As CEditorTabelle, NomeTabella As String) Handles CEditorTabelle1.EliminazioneTabella
        If Not CEditorModuli1.AggiornaTabelle(MMain.Errore) Then
            MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
        End If
        If Not CEditorCampi1.CaricaCampi(MMain.Errore) Then
            MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
        End If
        Dim T As CTabellaDB = MMain.DB.CreaCTabellaDB(MMain.NT.Sistema, NomeTabella)
        If Not IsNothing(T) AndAlso Not IsNothing(T.Parametri) Then
            ' For example, Parametri with TACC = 1 triggers the reload, while TACC = 0 or no TACC
            ' key leaves the data editor as it is.
            If T.Parametri.ContainsKey("TACC") Then
                If T.Parametri.Item("TACC") = 1 Then
                    CEditorDatiTabelle1.DatiCaricati = False
                    If Not CEditorDatiTabelle1.CaricaTabelle(MMain.Errore) Then
                        MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                        Exit Sub
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Handles both field addition and field deletion. Under the same TACC = 1 rule as above it
    ''' reloads the table-data editor, then points CTabella5 at the affected table even if that
    ''' reload reported an error.
    ''' </summary>
    Private Sub CEditorCampi1_AggiuntoCampo(NomeTabella As String, NomeCampo As String) Handles CEditorCampi1.AggiuntoCampo, CEditorCampi1.EliminatoCampo
        Dim T As CTabellaDB = MMain.DB.CreaCTabellaDB(MMain.NT.Sistema, NomeTabella)
        If Not IsNothing(T) AndAlso Not IsNothing(T.Parametri) Then
            If T.Parametri.ContainsKey("TACC") Then
                If T.Parametri.Item("TACC") = 1 Then
                    CEditorDatiTabelle1.DatiCaricati = False
                    If Not CEditorDatiTabelle1.CaricaTabelle(MMain.Errore) Then
                        MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                    End If
                    CEditorDatiTabelle1.CTabella5.NomeTabella = NomeTabella
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Starting on XtraTabPage9 means that, when this actually changes the selection, the
    ''' page-changed handler runs and hides the save button, which has no use on that page.
    ''' </summary>
    Private Sub COpzioni_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ContenitoreTAB.SelectedTabPage = XtraTabPage9
    End Sub

    ''' <summary>
    ''' Opens the help page matching the selected tab, with MMain.NT.Lingua appended as the language
    ''' parameter, through Process.Start. Each test is independent, and a selected page with no
    ''' mapping opens nothing.
    ''' </summary>
    Private Sub SimpleButton3_Click(sender As Object, e As EventArgs) Handles SimpleButton3.Click
        If ContenitoreTAB.SelectedTabPage.Equals(XtraTabPage9) Then
            System.Diagnostics.Process.Start("https://docs.example/manual/34/?lang=" + MMain.NT.Lingua)
        End If
        If ContenitoreTAB.SelectedTabPage.Equals(XtraTabPage20) Then
            System.Diagnostics.Process.Start("https://docs.example/manual/38/?lang=" + MMain.NT.Lingua)
        End If

        If ContenitoreTAB.SelectedTabPage.Equals(XtraTabPage15) Then
            System.Diagnostics.Process.Start("https://docs.example/manual/39/?lang=" + MMain.NT.Lingua)
        End If


        If ContenitoreTAB.SelectedTabPage.Equals(XtraTabPage21) Then
            System.Diagnostics.Process.Start("https://docs.example/manual/40/?lang=" + MMain.NT.Lingua)
        End If

        If ContenitoreTAB.SelectedTabPage.Equals(XtraTabPage1) Then
            System.Diagnostics.Process.Start("https://docs.example/manual/43/?lang=" + MMain.NT.Lingua)
        End If

        If ContenitoreTAB.SelectedTabPage.Equals(XtraTabPage2) Then
            System.Diagnostics.Process.Start("https://docs.example/manual/44/?lang=" + MMain.NT.Lingua)
        End If

        If ContenitoreTAB.SelectedTabPage.Equals(XtraTabPage4) Then
            System.Diagnostics.Process.Start("https://docs.example/manual/46/?lang=" + MMain.NT.Lingua)
        End If
        If ContenitoreTAB.SelectedTabPage.Equals(XtraTabPage5) Then
            System.Diagnostics.Process.Start("https://docs.example/manual/53/?lang=" + MMain.NT.Lingua)
        End If

        If ContenitoreTAB.SelectedTabPage.Equals(XtraTabPage3) Then
            System.Diagnostics.Process.Start("https://docs.example/manual/57/?lang=" + MMain.NT.Lingua)
        End If

        If ContenitoreTAB.SelectedTabPage.Equals(XtraTabPage6) Then
            System.Diagnostics.Process.Start("https://docs.example/manual/62/?lang=" + MMain.NT.Lingua)
        End If
        If ContenitoreTAB.SelectedTabPage.Equals(XtraTabPage8) Then
            System.Diagnostics.Process.Start("https://docs.example/manual/65/?lang=" + MMain.NT.Lingua)
        End If
        If ContenitoreTAB.SelectedTabPage.Equals(XtraTabPage10) Then
            System.Diagnostics.Process.Start("https://docs.example/manual/66/?lang=" + MMain.NT.Lingua)
        End If
        If ContenitoreTAB.SelectedTabPage.Equals(XtraTabPage11) Then
            System.Diagnostics.Process.Start("https://docs.example/manual/69/?lang=" + MMain.NT.Lingua)
        End If
        If ContenitoreTAB.SelectedTabPage.Equals(XtraTabPage12) Then
            System.Diagnostics.Process.Start("https://docs.example/manual/70/?lang=" + MMain.NT.Lingua)
        End If
        If ContenitoreTAB.SelectedTabPage.Equals(XtraTabPage13) Then
            System.Diagnostics.Process.Start("https://docs.example/manual/71/?lang=" + MMain.NT.Lingua)
        End If

        If ContenitoreTAB.SelectedTabPage.Equals(XtraTabPage14) Then
            System.Diagnostics.Process.Start("https://docs.example/manual/72/?lang=" + MMain.NT.Lingua)
        End If
        If ContenitoreTAB.SelectedTabPage.Equals(XtraTabPage7) Then
            System.Diagnostics.Process.Start("https://docs.example/manual/89/?lang=" + MMain.NT.Lingua)
        End If
        If ContenitoreTAB.SelectedTabPage.Equals(XtraTabPage17) Then
            System.Diagnostics.Process.Start("https://docs.example/manual/96/?lang=" + MMain.NT.Lingua)
        End If

        If ContenitoreTAB.SelectedTabPage.Equals(XtraTabPage19) Then
            System.Diagnostics.Process.Start("https://docs.example/manual/92/?lang=" + MMain.NT.Lingua)
        End If


    End Sub

End Class
