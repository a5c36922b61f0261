' Sets the navigation logo and opens, reuses or saves the tab pages that hold menu sections and
' record details on the main form. Logo setup starts from a locally stored file or a built-in
' resource. A record-specific logo from the info table can override it; that logo is downloaded
' and stored when it is not held locally. Menu selection and detail opening both first call
' SalvaPagineSpeciali, so unsaved edits on the current tab are settled before another page is
' shown. Then they reuse a tab already showing the same module or record, or they build a new one.
' Record details take one of three paths: a plain mobile detail, a schema detail, or a popup
' listing the permitted schemas.
Imports System.IO
Imports DevExpress.XtraBars
Imports DevExpress.XtraBars.Navigation
Imports DevExpress.XtraEditors
Imports DevExpress.XtraTab
Imports Newtonsoft.Json.Linq
Imports Newtonsoft.Json
Imports System.Security.Cryptography

Partial Friend Class FMain
    Inherits DevExpress.XtraEditors.XtraForm

    Public Sub SistemaLogoProgramma()
        ' Every exception is swallowed, so any failure leaves the glyph as last set and skips the
        ' enable step at the end.
        Try
            ' Only logo type 1 looks for a stored logo file; every other type, and a missing file,
            ' falls back to the built-in resource.
            If NT.Sistema.TipoLogo = 1 Then
                Dim file As Byte() = DB.RecuperaFile(NT.Sistema, "*logo*", "logo1")
                If Not IsNothing(file) Then
                    NavButton8.Glyph = ImmagineLogo(file)
                Else
                    NavButton8.Glyph = My.Resources.logonios4
                End If
            Else
                NavButton8.Glyph = My.Resources.logonios4
            End If
            Dim logo As Dictionary(Of String, Object) = Nothing
            ' The info-table logo is applied after the default, so when present it overrides
            ' whatever was set above.
            If DB.EsisteCampo("info", "logo_app", NT.Sistema) Then
                Dim dtInfo As DataTable = NT.Sistema.Tabella("SELECT logo_app From info")
                If dtInfo.Rows.Count > 0 Then
                    If dtInfo.Rows(0).Item("logo_app") <> "" Then
                        ' Backslashes are doubled before parsing, so JSON.NET reads a single
                        ' backslash in the stored text (such as one in a file path) literally
                        ' instead of as an escape. The resulting dictionary must hold the keys
                        ' gguidfile and nomefile.
                        logo = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(Replace(dtInfo.Rows(0).Item("logo_app"), "\", "\\"))
                    End If
                    If Not IsNothing(logo) Then
                        Dim file As Byte() = DB.RecuperaFile(NT.Sistema, "", logo("gguidfile"))
                        If Not IsNothing(file) Then
                            NavButton8.Glyph = ImmagineLogo(file)
                        Else
                            'Controllo se il file esiste in remoto e lo scarico in locale
                            Dim sincro As New CSincro
                            Cursor = Cursors.WaitCursor
                            ' The file is fetched from the current account's remote store for the
                            ' info table and then written to local storage, so later calls find it
                            ' with RecuperaFile.
                            Dim filedati As Byte() = sincro.ScaricaFile(NT.AccountMCP(NT.AccountAttuale), NT.Sistema, "info", logo("gguidfile"), False, Errore)
                            If Not IsNothing(filedati) Then
                                ' The bytes are decoded as an image before storing; data that is
                                ' not an image throws here and ends in the swallowed catch.
                                Dim img As Image = Image.FromStream(New MemoryStream(filedati))
                                If Not DB.InserisciFile(NT.Sistema, "info", logo("gguidfile").ToString, logo("nomefile").ToString, img, CDati.CTEMPFile.TipoFile.Immagine, NT.NTID(), Errore) Then
                                    FM.VisualizzaErrore(Errore.MessaggioErrore)
                                    Cursor = Cursors.Default
                                    ' Exiting here also skips the button enable step below, so the
                                    ' button keeps its previous Enabled state.
                                    Exit Sub
                                End If
                            End If
                            Cursor = Cursors.Default
                            ' Re-reads the file from local storage instead of using the downloaded
                            ' bytes. If the download returned nothing, this usually finds nothing
                            ' too and the earlier glyph stays.
                            file = DB.RecuperaFile(NT.Sistema, "", logo("gguidfile"))
                            If Not IsNothing(file) Then
                                NavButton8.Glyph = ImmagineLogo(file)
                            End If
                        End If
                    End If
                End If
            End If

            ' The logo button is clickable only when a link is configured.
            If NT.Sistema.LinkLogo <> "" Then
                NavButton8.Enabled = True
            Else
                NavButton8.Enabled = False
            End If
        Catch ex As Exception
        End Try
    End Sub

    Public Function ImmagineLogo(array As Byte()) As Image
        ' img is opened only to read its dimensions; both streams are disposed when the function
        ' returns.
        Using ms As New MemoryStream(array), img As Image = Image.FromStream(ms)
            ' Scales to 28 pixels with the other side set by the aspect ratio: a 200×100 logo
            ' gives 28 and CInt(28*200/100)=56.
            Dim NewImg As Image = NT.ScalaImmagine(array, 28, CInt(28 * img.Width / img.Height), False)
            Return NewImg
        End Using
    End Function
    ''' <summary>
    ''' Procedura per il salvataggio delle pagine con pulsante salva incorporato
    ''' </summary>
    ''' <param name="errore"></param>
    ''' <returns></returns>
    Public Function SalvaPagineSpeciali(ByRef errore As CPocketSell.CErrore) As Boolean
        errore.Reset()
        Try
            ' No tab or an empty tab means nothing to save, so the caller may proceed.
            If IsNothing(ContenitoreTAB.SelectedTabPage) Then
                Return True
            End If
            If ContenitoreTAB.SelectedTabPage.Controls.Count = 0 Then
                Return True
            End If
            ' Only the first control of the selected page is inspected; a detail page always
            ' carries its editor there.
            If TypeOf ContenitoreTAB.SelectedTabPage.Controls(0) Is CEDettaglioMobile Then
                Dim DettaglioMobile As CEDettaglioMobile = ContenitoreTAB.SelectedTabPage.Controls(0)
                If DettaglioMobile.MODATT Then
                    ' Cancel aborts navigation and returns False. Yes saves, and a failed save
                    ' returns False. No discards and falls through to return True.
                    Dim rispostaSN As FMessaggio.TipoMessaggio = NT.CBOX(NT.TR("SAVESCHEMA"), FMessaggio.TipoPulsanti.SINOAnnulla, FMessaggio.TipoIcona.Domanda, "OK")
                    If rispostaSN = FMessaggio.TipoMessaggio.Annulla Then
                        Call DeselezionaVoce()
                        Return False
                    End If
                    If rispostaSN = FMessaggio.TipoMessaggio.Si Then
                        If Not DettaglioMobile.Salva(errore) Then
                            Return False
                        End If
                    End If
                End If

            End If
            ' Checked separately from the mobile case; each type prompts only while its MODATT
            ' flag is set.
            If TypeOf ContenitoreTAB.SelectedTabPage.Controls(0) Is CEDettaglio Then
                Dim Dettaglio As CEDettaglio = ContenitoreTAB.SelectedTabPage.Controls(0)
                If Dettaglio.MODATT Then
                    Dim rispostaSN As FMessaggio.TipoMessaggio = NT.CBOX(NT.TR("SAVESCHEMA"), FMessaggio.TipoPulsanti.SINOAnnulla, FMessaggio.TipoIcona.Domanda, "OK")
                    If rispostaSN = FMessaggio.TipoMessaggio.Annulla Then
                        Call DeselezionaVoce()
                        Return False
                    End If
                    If rispostaSN = FMessaggio.TipoMessaggio.Si Then
                        If Not Dettaglio.Salva(errore) Then
                            Return False
                        End If
                    End If
                End If
            End If
            If TypeOf ContenitoreTAB.SelectedTabPage.Controls(0) Is COpzioni Then
                ' Stored in the form-level field, so other members see the options page that was
                ' last checked here.
                PaginaOpzioni = ContenitoreTAB.SelectedTabPage.Controls(0)
                Dim ModificheAperte As Boolean = False
                If PaginaOpzioni.Info.MODATT Then
                    ModificheAperte = True
                End If
                ' A single pending panel is enough to trigger the prompt, so the loop stops at the
                ' first one.
                For Each op As IOpzioni In PaginaOpzioni.PannelliOpzioni
                    If op.MODATT Then
                        ModificheAperte = True
                        Exit For
                    End If
                Next
                If ModificheAperte Then
                    Dim rispostaSN As FMessaggio.TipoMessaggio = NT.CBOX(NT.TR("SAVEOPTIONMOD"), FMessaggio.TipoPulsanti.SINOAnnulla, FMessaggio.TipoIcona.Domanda, "OK")
                    If rispostaSN = FMessaggio.TipoMessaggio.Annulla Then
                        Call DeselezionaVoce()
                        Return False
                    End If
                    If rispostaSN = FMessaggio.TipoMessaggio.Si Then
                        ' On Yes, the info block and then each modified panel are saved in order.
                        ' The first failure stops the rest, and a panel failure is shown here
                        ' before returning.
                        If PaginaOpzioni.Info.MODATT Then
                            If Not PaginaOpzioni.Info.Salva(errore) Then
                                Return False
                            End If
                        End If
                        For Each op As IOpzioni In PaginaOpzioni.PannelliOpzioni
                            If op.MODATT Then
                                If Not op.Salva(errore) Then
                                    FM.VisualizzaErrore(errore.MessaggioErrore)
                                    Return False
                                End If
                            End If
                        Next
                    End If
                End If
            End If
        Catch ex As Exception
            ' Any unexpected exception reports code E258 and blocks navigation.
            errore.CodiceErrore = "E258"
            errore.MessaggioErrore = ex.Message
            Return False
        End Try

        Return True
    End Function
    Public Sub PremoVoceMenu(sender As Object, e As EventArgs)
        ' The accordion element's Tag carries the CVoceMenu it was built for.
        Dim el As AccordionControlElement = CType(sender, AccordionControlElement)
        Call SelezioneVoceMenu(el.Tag)
    End Sub
    Public Sub SelezioneVoceMenu(Voce As CVoceMenu)
        Errore.Reset()
        Dim AggiornamentoAperto As Boolean = False
        Try
            Cursor = Cursors.WaitCursor
            'Controllo modifiche e salvo gestito dalle singole pagine
            If Not SalvaPagineSpeciali(Errore) Then
                If Errore.CodiceErrore <> "E000" Then
                    FM.VisualizzaErrore(Errore.MessaggioErrore)
                End If
                Cursor = Cursors.Default
                Exit Sub
            End If

            'Disabilito la lista finchè non ho visualizzato la pagina
            AccordionControl1.BeginUpdate()
            ' Tracks the open BeginUpdate so the catch block closes it only when it was actually
            ' started.
            AggiornamentoAperto = True
            For Each v As CVoceMenu In VociMenu
                If v.Equals(Voce) Then
                    ' The accordion element is selected only for items with a nonzero archive
                    ' number or bin value; VoceMenuAttuale is updated in every case.
                    If v.NumeroArchivio <> 0 Or v.Cestino <> 0 Then
                        AccordionControl1.SelectedElement = v.Voce
                    End If
                    VoceMenuAttuale = v.Voce
                    'Confronto se vi è già un Tabpage aperta che lo contiene e me la seleziono
                    Dim TrovatoModulo As Boolean = False
                    For Each CT As XtraTabPage In ContenitoreTAB.TabPages
                        If CT.Controls.Count > 0 Then
                            Dim Control As Control = CT.Controls(0)
                            ' Pages implementing IPagina are matched by module; other pages, such
                            ' as external sections, are matched by the table name stored in the
                            ' page Tag.
                            If TypeOf Control Is IPagina Then
                                'Confronto per PAGINA
                                Dim Pagina As IPagina = CType(Control, IPagina)
                                If Not Pagina.VoceMenu.Modulo.Equals(v.Modulo) Then
                                    Continue For
                                End If
                                ' A reused web view is reloaded with its module's table name
                                ' before the page is handed the new menu item.
                                If TypeOf Pagina Is CWebView Then
                                    DirectCast(Pagina, CWebView).Aggiorna(Pagina.VoceMenu.Modulo.NomeTabella)
                                End If
                                Pagina.VoceMenu = v
                                ContenitoreTAB.SelectedTabPage = CT
                                TrovatoModulo = True
                                Exit For
                            Else
                                'Confronto con il Tag del TAB PAGE
                                If Not IsNothing(CT.Tag) Then
                                    If CT.Tag = v.Modulo.NomeTabella Then

                                        ContenitoreTAB.SelectedTabPage = CT
                                        TrovatoModulo = True
                                        Exit For
                                    End If
                                End If
                            End If
                        End If

                    Next
                    If Not TrovatoModulo Then
                        Dim Pag As XtraTabPage = ContenitoreTAB.TabPages.Add
                        'Se il modulo è un DLL
                        If v.Modulo.TipoModulo = CDati.TipoModulo.DLL Then
                            ' Keys are copied into a list so the dictionary is only read while
                            ' searching for the section.
                            Dim ListaDLL As New List(Of String)(NT.Sistema.ListaSezioniEsterne.Keys)
                            For Each chiave As String In ListaDLL
                                ' The first two characters of the table name are dropped and the
                                ' rest is compared without case, e.g. "abVendite" matches a
                                ' section named "VENDITE".
                                If UCase(NT.Sistema.ListaSezioniEsterne(chiave).SectionName) = UCase(Mid(v.Modulo.NomeTabella, 3)) Then
                                    'carica la form
                                    Dim NForm As Control = NT.Sistema.ListaSezioniEsterne(chiave).Panel
                                    Dim erroreSezione As New CZenrerex.CError
                                    ' Initialization failure is shown, but the panel is still
                                    ' added to the page.
                                    Dim InizializeOK As Boolean = NT.Sistema.ListaSezioniEsterne(chiave).Initialize(erroreSezione)
                                    If Not InizializeOK Then
                                        FM.VisualizzaErrore(erroreSezione.Message)
                                    End If
                                    NForm.Margin = New Windows.Forms.Padding(0)
                                    ' The page Tag receives the table name, which is what the Tag
                                    ' comparison above matches on a later selection.
                                    NForm.Tag = NT.Sistema.ListaSezioniEsterne(chiave)

                                    Pag.Controls.Add(NForm)
                                    Pag.Tag = v.Modulo.NomeTabella
                                    NForm.Dock = DockStyle.Fill

                                    Exit For
                                End If
                            Next
                        Else
                            ' Dashboard, welcome, view and web view modules each get their own
                            ' control. Every other type opens a CAnagrafica, which is editable
                            ' only for Tabella modules.
                            If v.Modulo.TipoModulo = CDati.TipoModulo.DashBoard Then
                                Dim DashBoard As New CDashBoard
                                DashBoard.VoceMenu = v
                                DashBoard.TipoModulo = v.Modulo.TipoModulo
                                DashBoard.Dock = DockStyle.Fill
                                Pag.Controls.Add(DashBoard)
                                DashBoard.PaginaTAB = Pag
                            Else
                                If v.Modulo.TipoModulo = CDati.TipoModulo.Benvenuto Then
                                    Dim Benvenuto As New CBenvenuto()
                                    Benvenuto.VoceMenu = v
                                    Benvenuto.TipoModulo = v.Modulo.TipoModulo
                                    Benvenuto.Dock = DockStyle.Fill
                                    Pag.Controls.Add(Benvenuto)
                                    Benvenuto.PaginaTAB = Pag
                                    ' Kept in a form field so the welcome page can be reached
                                    ' later without searching the tabs.
                                    PaginaBenvenuto = Benvenuto
                                Else
                                    If v.Modulo.TipoModulo = CDati.TipoModulo.Vista Then
                                        Dim Vista As New CVista
                                        Vista.VoceMenu = v
                                        Vista.TipoModulo = v.Modulo.TipoModulo
                                        Vista.Dock = DockStyle.Fill
                                        Pag.Controls.Add(Vista)
                                        Vista.PaginaTAB = Pag
                                    Else
                                        If v.Modulo.TipoModulo = CDati.TipoModulo.WebView Then
                                            Dim WebView As New CWebView
                                            WebView.VoceMenu = v
                                            WebView.TipoModulo = v.Modulo.TipoModulo
                                            WebView.Dock = DockStyle.Fill
                                            Pag.Controls.Add(WebView)
                                            WebView.PaginaTAB = Pag
                                        Else
                                            Dim Anagrafica As New CAnagrafica
                                            Anagrafica.VoceMenu = v
                                            Anagrafica.TipoModulo = v.Modulo.TipoModulo
                                            Anagrafica.Dock = DockStyle.Fill
                                            Pag.Controls.Add(Anagrafica)
                                            If v.Modulo.TipoModulo = CDati.TipoModulo.Tabella Then
                                                Anagrafica.Editabile = True
                                            Else
                                                Anagrafica.Editabile = False
                                            End If
                                            Anagrafica.PaginaTAB = Pag
                                        End If
                                    End If
                                End If
                            End If
                        End If
                        ContenitoreTAB.SelectedTabPage = Pag
                    End If
                End If
            Next
            AggiornamentoAperto = False
            ' Ends the accordion update started before the loop, so the list repaints once with
            ' the final selection.
            AccordionControl1.EndUpdate()
            Cursor = Cursors.Default
        Catch ex As Exception
            Errore.CodiceErrore = "E101B"
            Errore.MessaggioErrore = ex.Message
            ' Ends the accordion update only if BeginUpdate ran, keeping Begin and End calls
            ' paired when an exception occurs.
            If AggiornamentoAperto Then
                AccordionControl1.EndUpdate()
            End If
            Cursor = Cursors.Default
            FM.VisualizzaErrore(Errore.MessaggioErrore)
        End Try
    End Sub

    Public Sub CreaMenuAperti()
        ' Created only once; later calls do nothing, so callers can call it before every detail is
        ' added.
        If IsNothing(MenuAperti) Then
            AccordionControl1.BeginUpdate()
            MenuAperti = New AccordionControlElement
            MenuAperti.Appearance.Normal.BackColor = System.Drawing.Color.ForestGreen
            MenuAperti.Appearance.Hovered.BackColor = System.Drawing.Color.ForestGreen
            MenuAperti.Appearance.Pressed.BackColor = System.Drawing.Color.ForestGreen

            MenuAperti.Appearance.Normal.Font = New Font("Calibri", 11)
            MenuAperti.Appearance.Hovered.Font = New Font("Calibri", 11)
            MenuAperti.Appearance.Pressed.Font = New Font("Calibri", 11)

            ' The group title comes from the translation table, and the group is added expanded so
            ' new entries are visible at once.
            MenuAperti.Text = NT.TR("OPENCARDS")
            MenuAperti.Expanded = True
            AccordionControl1.Elements.Add(MenuAperti)
            MenuAperti.Expanded = True
            AccordionControl1.EndUpdate()
        End If
    End Sub
    Public Function AggiungiDettaglio(Sender As Object, GGUID As String, Modulo As CDati.CModulo, TabPartenza As XtraTabPage, Oggetto As Object, ByRef errore As CPocketSell.CErrore) As IDettaglio
        errore.Reset()
        Try
            ' An empty GGUID skips the reuse search, so each request for a new record opens a
            ' fresh detail.
            If GGUID <> "" Then
                'Confronto se vi è già un Tabpage aperta che lo contiene e me la seleziono
                For Each CT As XtraTabPage In ContenitoreTAB.TabPages
                    If CT.Controls.Count > 0 Then
                        ' An open detail matches only when both the table name and the GGUID are
                        ' equal; it is then brought to the front and returned.
                        If TypeOf (CT.Controls(0)) Is IDettaglio Then
                            Dim Dettaglio As IDettaglio = CT.Controls(0)
                            If Dettaglio.TabellaDB.NomeTabella = Modulo.NomeTabella And Dettaglio.GGUID = GGUID Then
                                ContenitoreTAB.SelectedTabPage = CT
                                Return Dettaglio
                            End If
                        End If
                    End If
                Next
                'Controllo che non sia stato aperto un dettaglio su mobile
                For Each da As FDettaglioA In FormAttivi
                    ' Every form in FormAttivi is treated as hosting a CDettaglioMobile as its
                    ' first control. Any other control makes the cast throw, which ends in E101.
                    Dim Dettaglio As CDettaglioMobile = DirectCast(da.Controls(0), CDettaglioMobile)
                    If Dettaglio.TabellaDB.NomeTabella = Modulo.NomeTabella And Dettaglio.GGUID = GGUID Then
                        da.Activate()
                        Return Dettaglio
                    End If
                Next
            End If

            '---------------- CONTROLLO SCHEMI ---------------------
            Dim schemi As List(Of Object()) = NT.Sistema.ElencoSchemi(Modulo.NomeTabella)
            Dim HOSchemi As Boolean = False
            If schemi.Count = 0 Then
                HOSchemi = True
            Else
                Dim schemiaperti As New List(Of Object())
                For Each sc() As Object In schemi
                    ' Only schemas that pass NT.NPER are offered. If none pass, the record opens
                    ' in the mobile detail as if no schemas existed.
                    If NT.NPER(sc(2)) Then
                        schemiaperti.Add(sc)
                    End If
                Next
                If schemiaperti.Count = 0 Then
                    HOSchemi = True
                Else
                    If schemiaperti.Count = 1 Then
                        ' With exactly one schema, pending edits on the current tab are settled
                        ' first. A cancel or failure returns Nothing without opening anything.
                        If Not SalvaPagineSpeciali(errore) Then
                            If errore.CodiceErrore <> "E000" Then

                            End If
                            Return Nothing
                        End If
                        ' Calls the string overload, which builds the CDettaglio. The overload
                        ' below then places it in a new tab.
                        Dim dettaglioschema As CDettaglio = AggiungiDettaglioSchema(Modulo.NomeTabella, GGUID, schemiaperti(0)(0), errore)
                        If Not IsNothing(dettaglioschema) Then
                            If AggiungiDettaglioSchema(dettaglioschema, TabPartenza, errore) = False Then

                                Return Nothing
                            End If
                            Return dettaglioschema
                        Else
                            Return Nothing
                        End If
                    Else
                        FM.ResettaPopMenu()
                        FM.AggiungiTestoPopMenu("Apri con", My.Resources.Resources.folder232, True)
                        For Each sc() As Object In schemiaperti
                            ' Each popup item carries the command name, the chosen schema, the
                            ' module, the origin tab, the GGUID and the object, so PremoBottonePOP
                            ' can open the detail later.
                            Dim VoceMenu As BarButtonItem = FM.AggiungiVocePopMenu(sc(1), New Object() {"APRISCHEMA", sc, Modulo, TabPartenza, GGUID, Oggetto}, My.Resources.Resources.cms32, True)
                            AddHandler VoceMenu.ItemClick, AddressOf PremoBottonePOP
                        Next
                        FM.PM.AddItems(FM.BottoniMenuPop.ToArray)
                        FM.PM.ShowPopup(MousePosition)
                        ' Returns Nothing at once; the detail is created only when the user picks
                        ' a popup entry.
                        Return Nothing
                    End If
                End If
            End If
            '---------------- FINE CONTROLLO SCHEMI ---------------------
            If HOSchemi Then
                Dim dettaglio As CDettaglioMobile = AggiungiDettaglioMobile(Modulo.NomeTabella, GGUID, errore)
                If Not IsNothing(dettaglio) Then
                    ' When the mobile detail cannot be shown, control falls through to the final
                    ' Return Nothing.
                    If AggiungiDettaglioMobile(dettaglio, errore, False) Then
                        Return dettaglio
                    End If
                Else
                    Return Nothing
                End If
            End If

        Catch ex As Exception
            ' Any exception ends with code E101 and no detail.
            errore.CodiceErrore = "E101"
            errore.MessaggioErrore = ex.Message
            Return Nothing
        End Try
        Return Nothing
    End Function

    Public Function CaricaDettaglioSchema(NomeTabella As String, GGUID As String, GGUIDSchema As String, ByRef errore As CPocketSell.CErrore) As CDettaglio
        errore.Reset()
        Try
            ' Only builds the control and sets its table, schema and record; nothing is added to
            ' the form here.
            Dim risultati As New CDettaglio With {.TabellaDB = DB.CreaCTabellaDB(NT.Sistema, NomeTabella), .GGUIDSchema = GGUIDSchema, .GGUID = GGUID}
            Return risultati
        Catch ex As Exception
            errore.CodiceErrore = "E259"
            errore.MessaggioErrore = ex.Message
            Return Nothing
        End Try
    End Function
    Public Function AggiungiDettaglioSchema(Dettaglio As CDettaglio, TabPartenza As XtraTabPage, ByRef errore As CPocketSell.CErrore) As Boolean
        errore.Reset()
        Try
            ' The open-cards group must exist before an entry can be added to it.
            CreaMenuAperti()
            Dim pagina As XtraTabPage = ContenitoreTAB.TabPages.Add()
            Dettaglio.PaginaTAB = pagina
            ' Remembers the tab the detail was opened from, which is available later through
            ' TABPrecedente.
            Dettaglio.TABPrecedente = TabPartenza
            Dettaglio.Dock = DockStyle.Fill
            pagina.Controls.Add(Dettaglio)
            Dim vocemenu As AccordionControlElement = MenuAperti.Elements.Add()
            Dim context As New AccordionContextButton
            context.Glyph = My.Resources.Resources.close24
            ' The close button is tagged 99, which marks it when a context button is clicked.
            context.Tag = 99
            vocemenu.ContextButtons.Add(context)
            vocemenu.Style = ElementStyle.Item
            ' The accordion entry and the detail reference each other, through the Tag and
            ' VoceMenu, so either can be reached from the other.
            vocemenu.Tag = Dettaglio
            AccordionControl1.SelectedElement = vocemenu
            Dettaglio.VoceMenu = vocemenu
            Dettaglio.VoceMenu.Image = Dettaglio.IconaBianca
            Dettaglio.Etichetta = Dettaglio.Etichetta
            ' Clicks on the open-card entry go to PremoVoceMenuAperti, which uses the Tag set
            ' above.
            AddHandler vocemenu.Click, AddressOf PremoVoceMenuAperti
            VoceMenuAttuale = vocemenu
            ContenitoreTAB.SelectedTabPage = pagina
            Return True
        Catch ex As Exception
            errore.CodiceErrore = "E260"
            errore.MessaggioErrore = ex.Message
            Return False
        End Try
    End Function
    Public Function TrovaIconaBianca(NomeTabella As String) As Image
        For Each modulo As CDati.CModulo In Moduli
            ' Returns the icon of the first non-dashboard module with that table name, or Nothing
            ' when none matches.
            If modulo.NomeTabella = NomeTabella And Not modulo.TipoModulo = CDati.TipoModulo.DashBoard Then
                Return modulo.IconaBianca
            End If
        Next
        Return Nothing
    End Function
    Public Function AggiungiDettaglioSchema(NomeTabella As String, GGUID As String, GGUIDSchema As String, ByRef errore As CPocketSell.CErrore) As IDettaglio
        errore.Reset()
        Try
            Dim Dettaglio As CDettaglio = CaricaDettaglioSchema(NomeTabella, GGUID, GGUIDSchema, errore)
            ' Nothing here means CaricaDettaglioSchema failed and has already filled errore.
            If IsNothing(Dettaglio) Then
                Return Nothing
            Else
                ' The icon is looked up from the module list by table name.
                Dettaglio.IconaBianca = TrovaIconaBianca(NomeTabella)
                Return Dettaglio
            End If
        Catch ex As Exception
            errore.CodiceErrore = "E261"
            errore.MessaggioErrore = ex.Message
            Return Nothing
        End Try
    End Function
    Public Function CaricaDettaglioMobile(NomeTabella As String, GGUID As String, ByRef errore As CPocketSell.CErrore) As CDettaglioMobile
        errore.Reset()
        Try
            Dim tabella As CDati.CTabellaDB = DB.CreaCTabellaDB(NT.Sistema, NomeTabella)
            ' Applies only to tables whose records can be derived, and only for an existing record
            ' (non-empty GGUID).
            If tabella.RecordDerivativi And GGUID <> "" Then
                ' Single quotes in the GGUID are doubled so the value stays inside the SQL string
                ' literal.
                Dim dt As DataTable = NT.Sistema.Tabella("SELECT tap,gguidp FROM " & NomeTabella & " WHERE gguid='" & Replace(GGUID, "'", "''") & "'")
                ' The redirect needs both gguidp and tap to be non-empty. The detail then opens
                ' the record gguidp in table tap instead, e.g. tap "Y" and gguidp "abc" open
                ' record abc of Y.
                If dt.Rows.Count > 0 AndAlso (dt.Rows(0).Item("gguidp") <> "" And dt.Rows(0).Item("tap") <> "") Then
                    NomeTabella = dt.Rows(0).Item("tap")
                    GGUID = dt.Rows(0).Item("gguidp")
                    tabella = DB.CreaCTabellaDB(NT.Sistema, NomeTabella)
                End If
            End If
            Dim risultati As New CDettaglioMobile With {.TabellaDB = tabella, .GGUID = GGUID}
            Return risultati
        Catch ex As Exception
            errore.CodiceErrore = "E262"
            ' The table name, possibly already redirected, is prefixed to the message to show
            ' where loading failed.
            errore.MessaggioErrore = "(" & NomeTabella & ") " & ex.Message
            Return Nothing
        End Try
    End Function

End Class
