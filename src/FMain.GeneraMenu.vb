' Rebuilds the main form's navigation. It closes open tab pages, then rebuilds the accordion menu
' and the quick-add toolbar from the so_forms definitions, and finally picks the page to show. A
' first pass turns rows into CDati.CModulo entries in Moduli, filtered by type, language,
' permission and client type. A second pass over Moduli creates the accordion elements and a
' CVoceMenu for each clickable entry, holding the SQL its grid will load. Group elements are
' created lazily through GeneraGruppoMenu, and clicks go to PremoVoceMenu. Once BeginUpdate is
' called on AccordionControl1, each exit path calls EndUpdate.
Imports DevExpress.Utils
Imports DevExpress.Utils.Zip
Imports DevExpress.XtraBars
Imports DevExpress.XtraBars.Navigation
Imports DevExpress.XtraEditors
Imports DevExpress.XtraGrid
Imports DevExpress.XtraTab
Imports Newtonsoft.Json

Partial Friend Class FMain
   Inherits DevExpress.XtraEditors.XtraForm

   ''' <summary>
   ''' Returns True when the menu was built, including the case where only an empty-state page is
   ''' shown. Returns False with errore filled when a module table cannot be read or an exception
   ''' occurs. ChiudiTutto True also closes the options page, while False keeps it and reselects it
   ''' at the end.
   ''' </summary>
   Public Function GeneraMenu(ChiudiTutto As Boolean, ByRef errore As CPocketSell.CErrore) As Boolean
      ' The error object is reset first so a caller reusing the same CErrore does not see a
      ' message left by an earlier call.
      errore.Reset()
      ' Tracks whether BeginUpdate has been called, so the Catch block calls EndUpdate only when
      ' an update is really open.
      Dim AggiornamentoAperto As Boolean = False
      Try
         ' When called off the UI thread, the method re-enters itself on the UI thread through the
         ' main form's Invoke and returns the Boolean that call produced. All control work below
         ' runs on the UI thread.
         If AccordionControl1.InvokeRequired Then
            Dim Call_Back As New CallBackGeneraMenu(AddressOf GeneraMenu)
            Return CBool(MMain.FM.Invoke(Call_Back, New Object() {ChiudiTutto, errore}))
         Else
            CercoMessaggio = True
            ' NavButton4 is shown for PRO installations or the super user, and NavButton16 only
            ' for the super user.
            NavButton4.Visible = MMain.NT.Sistema.VersionePRO Or MMain.NT.SuperU
            NavButton16.Visible = MMain.NT.SuperU

            VisualizzaPulsanteScript()

            SistemaLogoProgramma()

            ' The toolbar and accordion are emptied before refilling. BeginUpdate suspends
            ' accordion layout until the matching EndUpdate, so the many Elements.Add calls below
            ' do not each repaint.
            TileNavPane4.Buttons.Clear()
            AccordionControl1.BeginUpdate()
            AggiornamentoAperto = True
            AccordionControl1.Elements.Clear()
            AccordionControl1.Controls.Clear()
            Dim Ricompila = True
            Dim PaginaTemp As XtraTabPage = Nothing

            ' Removing a page while For Each walks TabPages would invalidate the enumerator, so
            ' each removal exits the For and the While restarts the scan. The loop ends on a pass
            ' that removes nothing. With ChiudiTutto False, a page whose first control is COpzioni
            ' is kept and remembered in PaginaTemp.
            While (Ricompila)
               Ricompila = False
               For Each NP As XtraTabPage In ContenitoreTAB.TabPages
                  If ChiudiTutto Then
                     If NP.Controls.Count > 0 Then
                        ' The hosted control is disposed before the page's controls are cleared,
                        ' then the page itself is removed from the container and disposed.
                        NP.Controls(0).Dispose()
                        NP.Controls.Clear()
                     End If
                     ContenitoreTAB.TabPages.Remove(NP)
                     NP.Dispose()
                     Ricompila = True
                     Exit For
                  Else
                     If Not TypeOf NP.Controls(0) Is COpzioni Then
                        NP.Controls(0).Dispose()
                        NP.Controls.Clear()
                        ContenitoreTAB.TabPages.Remove(NP)
                        NP.Dispose()
                        Ricompila = True
                        Exit For
                     Else
                        PaginaTemp = NP
                     End If
                  End If
               Next
            End While

            ' The options page object survives a partial rebuild so it can be shown again. The
            ' report, MyNios and store pages are discarded on every rebuild.
            If ChiudiTutto And Not IsNothing(PaginaOpzioni) Then
               PaginaOpzioni.Dispose()
               PaginaOpzioni = Nothing
            End If

            If Not IsNothing(PaginaReport) Then
               PaginaReport.Dispose()
               PaginaReport = Nothing
            End If

            If Not IsNothing(PaginaMyNios) Then
               PaginaMyNios.Dispose()
               PaginaMyNios = Nothing
            End If


            If Not IsNothing(PaginaStore) Then
               PaginaStore.Dispose()
               PaginaStore = Nothing
            End If

            ' The first accordion element is the database band. Its label and colours come from
            ' system settings, and it uses the same font and colours for the normal, hovered and
            ' pressed states, so it shows no visual change under the mouse.
            EtichettaDB = AccordionControl1.Elements.Add
            EtichettaDB.Style = ElementStyle.Item
            EtichettaDB.Appearance.Normal.Font = New Font("Calibri", 11, FontStyle.Bold)
            EtichettaDB.Appearance.Hovered.Font = New Font("Calibri", 11, FontStyle.Bold)
            EtichettaDB.Appearance.Pressed.Font = New Font("Calibri", 11, FontStyle.Bold)

            EtichettaDB.Appearance.Normal.BackColor = MMain.NT.Sistema.ColoreSfondoFasciaDB
            EtichettaDB.Appearance.Hovered.BackColor = MMain.NT.Sistema.ColoreSfondoFasciaDB
            EtichettaDB.Appearance.Pressed.BackColor = MMain.NT.Sistema.ColoreSfondoFasciaDB
            EtichettaDB.ImageLayoutMode = ImageLayoutMode.MiddleCenter

            EtichettaDB.Appearance.Normal.ForeColor = MMain.NT.Sistema.ColoreTestoFasciaDB
            EtichettaDB.Appearance.Hovered.ForeColor = MMain.NT.Sistema.ColoreTestoFasciaDB
            EtichettaDB.Appearance.Pressed.ForeColor = MMain.NT.Sistema.ColoreTestoFasciaDB
            EtichettaDB.Text = MMain.NT.Sistema.Etichetta

            Dim BottoneDB As New DevExpress.XtraBars.Navigation.AccordionContextButton
            BottoneDB.Glyph = My.Resources.databasew24
            BottoneDB.Tag = 2
            BottoneDB.Visibility = ContextItemVisibility.Hidden
            EtichettaDB.ContextButtons.Add(BottoneDB)

            ' The cloud-upgrade button is added under the band only for an administrator of a
            ' local installation that is neither Standard nor PRO, and only while
            ' MMain.BloccaNuoviDB is off. BottoneCloud_Click handles its clicks.
            If Not MMain.NT.Sistema.Cloud And Not MMain.NT.Sistema.VersioneStandard And Not MMain.NT.Sistema.VersionePRO And MMain.NT.Sistema.Amministratore And Not MMain.BloccaNuoviDB Then
               Dim Pannello1 As New AccordionContentContainer
               Dim Bottone As New DevExpress.XtraEditors.SimpleButton
               Bottone.Text = MMain.NT.TR("ACTIVESPACECLOUD")
               AddHandler Bottone.Click, AddressOf BottoneCloud_Click

               Bottone.LookAndFeel.SetUltraFlatStyle()
               Bottone.LookAndFeel.UseDefaultLookAndFeel = False

               Bottone.Appearance.Font = New Font("Calibri", 11, FontStyle.Bold)
               Bottone.Appearance.BackColor = Color.SteelBlue
               Bottone.Appearance.ForeColor = Color.White
               Bottone.Cursor = Cursors.Hand
               Bottone.Appearance.Options.UseBackColor = True
               Bottone.Appearance.Options.UseForeColor = True

               Bottone.Image = My.Resources.upgrade_to_cloud_24
               Bottone.ImageLocation = ImageLocation.BeforeText

               Pannello1.Height = 60
               Pannello1.Controls.Add(Bottone)
               Pannello1.Padding = New System.Windows.Forms.Padding(7)
               Bottone.Dock = DockStyle.Fill
               ' The band is expanded so the button is visible at once, and the container height
               ' is set to 50 after it is attached to the element.
               EtichettaDB.ContentContainer = Pannello1
               EtichettaDB.Expanded = True
               EtichettaDB.ContentContainer.Height = 50
            End If


            ' Only rows with eli=0 are read, in ind order. That is the order in which menu entries
            ' are created, so it decides which entry becomes PrimaVoce.
            Dim tbl As DataTable = MMain.NT.Sistema.Tabella("Select * FROM so_forms WHERE eli=0 ORDER by ind")
            Moduli.Clear()
            VociMenu.Clear()
            Dim PrimaVoce As CVoceMenu = Nothing
            Dim TrovatoVisibile As Boolean = False
            Dim DizionarioGruppi As New Dictionary(Of String, AccordionControlElement)
            ' The welcome entry is added to Moduli before any form, so when shown it is the first
            ' menu item. It also counts as visible without any permission check.
            If MMain.NT.Sistema.VediBenvenuto Then
               If IsBenvenutoCompilato() Then
                  Dim ModuloBenvenuto As New CDati.CModulo
                  ModuloBenvenuto.GGUIDModulo = "00000"
                  ModuloBenvenuto.TipoModulo = CDati.TipoModulo.Benvenuto
                  Moduli.Add(ModuloBenvenuto)
                  TrovatoVisibile = True
               End If
            End If
            Dim ListaNomiTabella = New List(Of String)
            Dim NomeDLLSplash As String
            Dim TrovaDLLSplash As Boolean = False
            For Each w As DataRow In tbl.Rows
               ' Rows with formtype 0 are skipped entirely. TrovaDLLSplash acts as the keep flag
               ' for the row: it starts True and each check below can clear it.
               If w.RowState <> DataRowState.Deleted AndAlso w("formtype") <> 0 Then
                  Dim Parametri As Dictionary(Of String, Object) = MMain.NT.ConvertiInDizionario(w("param"))

                  TrovaDLLSplash = True
                  ' Rows of any type other than 1 and -1 are dropped when their
                  ' "tablename-formtype" key, such as "orders-2", is already in ListaNomiTabella.
                  If w("formtype") <> 1 And w("formtype") <> -1 AndAlso ListaNomiTabella.Contains(w("tablename") & "-" & w("formtype")) Then
                     TrovaDLLSplash = False
                  End If
                  NomeDLLSplash = ""

                  ' Type -1 rows refer to an external section. The table name without its first
                  ' two characters is compared case-insensitively with each section's SectionName,
                  ' so "abOrders" matches a section named "ORDERS". The matching key goes into
                  ' NomeDLLSplash, and with no match the row is dropped.
                  If w("formtype") = -1 Then
                     TrovaDLLSplash = False
                     Dim Chiavi = New List(Of String)(MMain.NT.Sistema.ListaSezioniEsterne.Keys)
                     For Each Chiave In Chiavi
                        If UCase(MMain.NT.Sistema.ListaSezioniEsterne(Chiave).SectionName) = UCase(Mid(w("tablename"), 3)) Then
                           NomeDLLSplash = Chiave
                           TrovaDLLSplash = True
                           Exit For
                        End If
                     Next
                  End If

                  ' The "language" parameter is a substring test against the current language
                  ' code. With "it,en" and language "en" the row stays. It is dropped if the code
                  ' is absent, or if "!en" appears, so a "!" prefix excludes a language.
                  If Not IsNothing(Parametri) Then
                     If Parametri.ContainsKey("language") Then
                        If Parametri("language") <> "" Then
                           Dim Lingue = Parametri("language")
                           If InStr(Lingue, MMain.NT.Lingua) = 0 Then
                              TrovaDLLSplash = False
                           ElseIf InStr(Lingue, "!" & MMain.NT.Lingua) > 0 Then
                              TrovaDLLSplash = False
                           End If
                        End If
                     End If
                  End If

                  ' A row becomes a module only if NPER allows displaying it, bit 1 of clienttype
                  ' is set and no earlier check cleared the keep flag.
                  If MMain.NT.NPER(w("displayable")) And (w("clienttype") And 1) And TrovaDLLSplash Then

                     ' Group names are registered here without an element. The element is created
                     ' in the second pass only when a non-eliminated module of that group is
                     ' placed, so a group with no visible module never appears.
                     If w("formgroup") <> "" Then
                        If Not DizionarioGruppi.ContainsKey(w("formgroup")) Then
                           DizionarioGruppi.Add(w("formgroup"), Nothing)
                        End If
                     End If

                     Dim DettagliModulo As New CDati.CModulo
                     DettagliModulo.GGUIDModulo = w("gguid")
                     DettagliModulo.NomeTabella = w("tablename")
                     DettagliModulo.Visualizzabile = w("displayable")
                     DettagliModulo.EtichettaModulo = MMain.NT.TRD(w("formlabel"))
                     DettagliModulo.Gruppo = w("formgroup")
                     ' An ungrouped module with icon 0 gets no white icon, so its accordion entry
                     ' shows text only and its bar button keeps a caption. Otherwise both icons
                     ' come from TipiIconeMenu: index 1 for the white variant and index 2 for the
                     ' black one.
                     If DettagliModulo.Gruppo = "" And w("formicon") = 0 Then
                        DettagliModulo.IconaBianca = Nothing
                     Else
                        DettagliModulo.IconaBianca = MMain.DB.TipiIconeMenu(w("formicon").ToString)(1)
                     End If

                     DettagliModulo.IconaNera = MMain.DB.TipiIconeMenu(w("formicon").ToString)(2)
                     DettagliModulo.Parametri = MMain.NT.ConvertiInDizionario(w("param"))
                     ' Parameters that cannot be converted become an empty dictionary, so the
                     ' later ContainsKey and Add calls on Parametri always have an object to work
                     ' on.
                     If IsNothing(DettagliModulo.Parametri) Then
                        DettagliModulo.Parametri = New Dictionary(Of String, Object)
                        Dim stringa = JsonConvert.SerializeObject(DettagliModulo.Parametri)
                        DettagliModulo.Parametri = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(stringa)
                     End If
                     DettagliModulo.TipoClient = w("clienttype")
                     DettagliModulo.TipoModulo = w("formtype")
                     DettagliModulo.Indice = w("ind")

                     ' Table-backed modules (not Report, DLL or DashBoard, and with a table name)
                     ' load their table definition. A missing definition aborts the whole rebuild
                     ' with PROBLEMREADDATATABLE and the table name, after closing the accordion
                     ' update.
                     If DettagliModulo.TipoModulo <> CDati.TipoModulo.Report And DettagliModulo.TipoModulo <> CDati.TipoModulo.DLL _
                        And DettagliModulo.TipoModulo <> CDati.TipoModulo.DashBoard And DettagliModulo.NomeTabella <> "" Then

                        DettagliModulo.TabellaDB = MMain.DB.CreaCTabellaDB(MMain.NT.Sistema, DettagliModulo.NomeTabella)
                        If IsNothing(DettagliModulo.TabellaDB) Then
                           errore.MessaggioErrore = MMain.NT.TR("PROBLEMREADDATATABLE") & " " & DettagliModulo.NomeTabella
                           AccordionControl1.EndUpdate()
                           Return False
                        End If
                        ' A module whose table the user may not display stays in Moduli but is
                        ' flagged Eliminato, so it gets neither a bar button nor a menu entry.
                        If Not MMain.NT.NPER(DettagliModulo.TabellaDB.Visualizzabile) Then
                           DettagliModulo.Eliminato = True
                        End If
                     End If

                     ' barbutton=1 on a visible table module adds a quick-add button to
                     ' TileNavPane4. With a white icon, the icon replaces the caption, is
                     ' right-aligned, and the label moves to a tooltip. BottoneBarra reads the Tag
                     ' pair {"NUOVO", module gguid}, and the button is disabled when the table is
                     ' not editable for this user.
                     If w("barbutton") = 1 And DettagliModulo.TipoModulo <> CDati.TipoModulo.DashBoard _
                        And DettagliModulo.TipoModulo <> CDati.TipoModulo.DLL And DettagliModulo.TipoModulo <> CDati.TipoModulo.Report _
                        And Not DettagliModulo.Eliminato Then

                        Dim ButtonAI As New DevExpress.XtraBars.Navigation.NavButton
                        ButtonAI.Caption = w("formlabel")
                        If Not IsNothing(DettagliModulo.IconaBianca) Then
                           ButtonAI.Glyph = DettagliModulo.IconaBianca
                           ButtonAI.Caption = ""
                           ButtonAI.Alignment = NavButtonAlignment.Right
                           Dim sTooltip As New DevExpress.Utils.SuperToolTip
                           Dim stitle As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem
                           stitle.Text = w("formlabel")
                           sTooltip.Items.Add(stitle)
                           ButtonAI.SuperTip = sTooltip
                        End If
                        ButtonAI.Tag = {"NUOVO", DettagliModulo.GGUIDModulo}
                        ButtonAI.Enabled = MMain.NT.NPER(DettagliModulo.TabellaDB.Editabile)
                        AddHandler ButtonAI.ElementClick, AddressOf BottoneBarra
                        TileNavPane4.Buttons.Add(ButtonAI)
                     End If

                     ' DLL modules receive their external section key as parameter "chiave".
                     ' Dictionary.Add throws if the row's param already holds that key, and the
                     ' Catch block then reports E100.
                     If DettagliModulo.TipoModulo = CDati.TipoModulo.DLL Then
                        DettagliModulo.Parametri.Add("chiave", NomeDLLSplash)

                        If NomeDLLSplash <> "" Then
                           ' A DLL add button needs UseAdd on the section and barbutton=1. If the
                           ' section names a table, that table must load and be editable, while a
                           ' section without a table always gets the button. BottoneBarra reads
                           ' its Tag pair {"NUOVODLL", section key}.
                           If MMain.NT.Sistema.ListaSezioniEsterne(NomeDLLSplash).UseAdd And w("barbutton") = 1 Then
                              Dim CreaAI As Boolean = False
                              If MMain.NT.Sistema.ListaSezioniEsterne(NomeDLLSplash).TableName <> "" Then
                                 Dim TDB1 = MMain.DB.CreaCTabellaDB(MMain.NT.Sistema, MMain.NT.Sistema.ListaSezioniEsterne(NomeDLLSplash).TableName)
                                 If Not IsNothing(TDB1) Then
                                    If MMain.NT.NPER(TDB1.Editabile) Then
                                       CreaAI = True
                                    End If
                                 End If
                              Else
                                 CreaAI = True
                              End If

                              If CreaAI Then
                                 Dim ButtonDL As New DevExpress.XtraBars.Navigation.NavButton
                                 ButtonDL.Caption = MMain.NT.Sistema.ListaSezioniEsterne(NomeDLLSplash).LabelAdd
                                 If Not IsNothing(DettagliModulo.IconaBianca) Then
                                    ButtonDL.Glyph = DettagliModulo.IconaBianca
                                    ButtonDL.Caption = ""
                                    ButtonDL.Alignment = NavButtonAlignment.Right
                                    Dim sTooltip As New DevExpress.Utils.SuperToolTip
                                    Dim stitle As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem
                                    stitle.Text = MMain.NT.Sistema.ListaSezioniEsterne(NomeDLLSplash).LabelAdd
                                    sTooltip.Items.Add(stitle)
                                    ButtonDL.SuperTip = sTooltip
                                 End If
                                 ButtonDL.Tag = {"NUOVODLL", NomeDLLSplash}
                                 ButtonDL.Enabled = True
                                 AddHandler ButtonDL.ElementClick, AddressOf BottoneBarra
                                 TileNavPane4.Buttons.Add(ButtonDL)
                              End If
                           End If
                        End If

                     End If

                     ' Every row that passed the filters is added, eliminated ones included; the
                     ' second pass skips the eliminated ones.
                     Moduli.Add(DettagliModulo)

                  End If
               End If
            Next

            ' Row 2 of TableLayoutPanel4 holds the quick-add bar. It is 40 high when at least one
            ' button was added and collapsed to 0 otherwise.
            If TileNavPane4.Buttons.Count > 0 Then
               TableLayoutPanel4.RowStyles(2).Height = 40
            Else
               TableLayoutPanel4.RowStyles(2).Height = 0
            End If

            ' Searches for a visible module, stopping at the first one not flagged Eliminato.
            ' Modules reached before it that fail the displayable test are flagged, and the
            ' welcome entry is exempt from that test.
            For Each x In Moduli
               If x.TipoModulo <> CDati.TipoModulo.Benvenuto Then
                  If Not MMain.NT.NPER(x.Visualizzabile) Then x.Eliminato = 1
               End If
               If Not x.Eliminato Then
                  TrovatoVisibile = True
                  Exit For
               End If
            Next

            ' With nothing visible, a "vuoto" page is added and the method returns here. Ricompila
            ' is reused as a flag and stays True, giving the red NOFORMSET label, unless the user
            ' is an administrator and so_tables holds at least one table. In that case a CDBVuoto
            ' page is shown when MMain.DistributoreLanveBex is set, and the same label otherwise.
            If Not TrovatoVisibile Then
               Ricompila = True
               Dim NP As XtraTabPage = ContenitoreTAB.TabPages.Add("vuoto")
               If MMain.NT.Sistema.Amministratore Then
                  If MMain.NT.Sistema.Tabella("SELECT gguid From so_tables WHERE eli=0").Rows.Count > 0 Then
                     Ricompila = False
                  End If
               End If
               If Ricompila Then
                  Dim px As New Label
                  px.Font = New Font("Calibri", 18)
                  px.Text = MMain.NT.TR("NOFORMSET")
                  px.ForeColor = Color.White
                  px.BackColor = Color.IndianRed
                  px.TextAlign = ContentAlignment.MiddleCenter
                  NP.Controls.Add(px)
                  px.Dock = DockStyle.Fill
                  AccordionControl1.EndUpdate()
               Else
                  If MMain.DistributoreLanveBex Then
                     Dim Px As New CDBVuoto
                     NP.Controls.Add(Px)
                     Px.Dock = DockStyle.Fill
                     AccordionControl1.EndUpdate()
                  Else
                     Dim px As New Label
                     px.Font = New Font("Calibri", 18)
                     px.Text = MMain.NT.TR("NOFORMSET")
                     px.ForeColor = Color.White
                     px.BackColor = Color.IndianRed
                     px.TextAlign = ContentAlignment.MiddleCenter
                     NP.Controls.Add(px)
                     px.Dock = DockStyle.Fill
                     AccordionControl1.EndUpdate()
                  End If
               End If

               ' Returning here skips the page selection, the call-me row sizing and hiding
               ' NavButton19.
               Return True
            End If

            ' All archive definitions are read once, sorted by name, and filtered per table
            ' further down with DataTable.Select.
            Dim tblarc As DataTable = MMain.NT.Sistema.Tabella("Select * FROM so_archives WHERE eli=0  ORDER BY archivename")

            ' In Moduli order, each non-eliminated module gets an accordion element, either at top
            ' level with height 36 or inside its group element. Most also get a CVoceMenu, stored
            ' both in the element's Tag and in VociMenu.
            For Each x In Moduli
               If Not x.Eliminato Then
                  Dim ButtonX As AccordionControlElement = Nothing
                  If x.TipoModulo = CDati.TipoModulo.DLL Then
                     If x.Gruppo <> "" Then
                        ' The key always exists here, because the first pass registered every
                        ' group of a kept row; only its element may still be Nothing.
                        If IsNothing(DizionarioGruppi(x.Gruppo)) Then
                           DizionarioGruppi(x.Gruppo) = GeneraGruppoMenu(x.Gruppo)
                        End If
                        ButtonX = DizionarioGruppi(x.Gruppo).Elements.Add
                     Else
                        ButtonX = AccordionControl1.Elements.Add
                        ButtonX.Height = 36
                     End If

                     ButtonX.Image = x.IconaBianca
                     ButtonX.Text = x.EtichettaModulo
                     StileVoceMenu(ButtonX)
                     ' DLL and dashboard entries get a CVoceMenu without StringaSQL. Cestino 0 and
                     ' NumeroArchivio 0 mark it as the module's main entry.
                     Dim VoceMenu As New CVoceMenu
                     ButtonX.Tag = VoceMenu
                     VoceMenu.Voce = ButtonX
                     VoceMenu.Voce.Style = ElementStyle.Item
                     VoceMenu.Modulo = x
                     VoceMenu.Cestino = 0
                     VoceMenu.NumeroArchivio = 0
                     VoceMenu.Etichetta = x.EtichettaModulo
                     VoceMenu.SottoEtichetta = VoceMenu.Voce.Text
                     AddHandler ButtonX.Click, AddressOf PremoVoceMenu
                     VociMenu.Add(VoceMenu)
                     ' PrimaVoce is the first clickable entry created, and it is opened when no
                     ' options page was kept.
                     If IsNothing(PrimaVoce) Then PrimaVoce = VoceMenu
                  ElseIf x.TipoModulo = CDati.TipoModulo.CatalogoPDF Then
                     If x.Gruppo <> "" Then
                        If IsNothing(DizionarioGruppi(x.Gruppo)) Then
                           DizionarioGruppi(x.Gruppo) = GeneraGruppoMenu(x.Gruppo)
                        End If
                        ButtonX = DizionarioGruppi(x.Gruppo).Elements.Add
                     Else
                        ButtonX = AccordionControl1.Elements.Add
                        ButtonX.Height = 36
                     End If
                     ButtonX.Image = x.IconaBianca
                     ButtonX.Text = x.EtichettaModulo
                     ' PDF catalogue entries are shown disabled, with no CVoceMenu and no click
                     ' handler, so they never become PrimaVoce.
                     ButtonX.Enabled = False
                     StileVoceMenu(ButtonX)
                  ElseIf x.TipoModulo = CDati.TipoModulo.DashBoard Then
                     If x.Gruppo <> "" Then
                        If IsNothing(DizionarioGruppi(x.Gruppo)) Then
                           DizionarioGruppi(x.Gruppo) = GeneraGruppoMenu(x.Gruppo)
                        End If
                        ButtonX = DizionarioGruppi(x.Gruppo).Elements.Add
                     Else
                        ButtonX = AccordionControl1.Elements.Add
                        ButtonX.Height = 36
                     End If
                     ButtonX.Image = x.IconaBianca
                     ButtonX.Text = x.EtichettaModulo
                     StileVoceMenu(ButtonX)
                     Dim VoceMenu As New CVoceMenu
                     ButtonX.Tag = VoceMenu
                     VoceMenu.Voce = ButtonX
                     VoceMenu.Voce.Style = ElementStyle.Item
                     VoceMenu.Modulo = x
                     VoceMenu.Cestino = 0
                     VoceMenu.NumeroArchivio = 0
                     VoceMenu.Etichetta = x.EtichettaModulo
                     VoceMenu.SottoEtichetta = VoceMenu.Voce.Text
                     AddHandler ButtonX.Click, AddressOf PremoVoceMenu
                     VociMenu.Add(VoceMenu)
                     If IsNothing(PrimaVoce) Then PrimaVoce = VoceMenu
                  Else
                     ' The welcome entry always sits at top level with fixed colours instead of
                     ' StileVoceMenu, and its label is the translated WELCOME text.
                     If x.TipoModulo = CDati.TipoModulo.Benvenuto Then
                        ButtonX = AccordionControl1.Elements.Add
                        ButtonX.Height = 36
                        ButtonX.Text = MMain.NT.TR("WELCOME")
                        ButtonX.Style = ElementStyle.Item
                        ButtonX.Appearance.Normal.Font = New Font("Calibri", 11, FontStyle.Bold)
                        ButtonX.Appearance.Hovered.Font = New Font("Calibri", 11, FontStyle.Bold)
                        ButtonX.Appearance.Pressed.Font = New Font("Calibri", 11, FontStyle.Bold)
                        ButtonX.Appearance.Normal.ForeColor = Color.Black
                        ButtonX.Appearance.Normal.BackColor = MMain.ColoreSfondoBenvenuto
                        ButtonX.Appearance.Hovered.BackColor = MMain.NT.ColoreVoceHover
                        ButtonX.Appearance.Pressed.ForeColor = Color.Black
                        ButtonX.Appearance.Pressed.BackColor = MMain.ColoreSfondoBenvenuto
                        Dim VoceMenu As New CVoceMenu
                        ButtonX.Tag = VoceMenu
                        VoceMenu.Voce = ButtonX
                        VoceMenu.Voce.Style = ElementStyle.Item
                        VoceMenu.Modulo = x
                        VoceMenu.Cestino = 0
                        VoceMenu.NumeroArchivio = 0
                        VoceMenu.Etichetta = MMain.NT.TR("WELCOME")
                        VoceMenu.SottoEtichetta = VoceMenu.Voce.Text
                        AddHandler ButtonX.Click, AddressOf PremoVoceMenu
                        VociMenu.Add(VoceMenu)
                        If IsNothing(PrimaVoce) Then PrimaVoce = VoceMenu
                     Else
                        If x.Gruppo <> "" Then
                           If IsNothing(DizionarioGruppi(x.Gruppo)) Then
                              DizionarioGruppi(x.Gruppo) = GeneraGruppoMenu(x.Gruppo)
                           End If
                           ButtonX = DizionarioGruppi(x.Gruppo).Elements.Add
                        Else
                           ButtonX = AccordionControl1.Elements.Add
                           ButtonX.Height = 36
                        End If
                        ButtonX.Image = x.IconaBianca
                        ButtonX.Text = x.EtichettaModulo
                        StileVoceMenu(ButtonX)

                        ' Remaining types are data forms whose CVoceMenu carries the SQL the grid
                        ' runs. Archive and garbage sub-entries are added for the super user, in
                        ' cloud installations, and in Standard installations for types other than
                        ' Tabella.
                        Dim AggiungiArchivio As Boolean = False

                        If (MMain.NT.Sistema.VersioneStandard And x.TipoModulo <> CDati.TipoModulo.Tabella) Or MMain.NT.SuperU Then
                           AggiungiArchivio = True
                        End If
                        If MMain.NT.Sistema.Cloud Then AggiungiArchivio = True

                        Dim NuovaVoce As New CVoceMenu
                        NuovaVoce.Voce = ButtonX
                        NuovaVoce.Voce.Style = ElementStyle.Item
                        ButtonX.Tag = NuovaVoce
                        NuovaVoce.Modulo = x
                        NuovaVoce.Cestino = 0
                        NuovaVoce.NumeroArchivio = 0
                        NuovaVoce.Etichetta = x.EtichettaModulo
                        NuovaVoce.SottoEtichetta = NuovaVoce.Voce.Text

                        ' In the main-list SQL, ARC=0 lists only unarchived records, while
                        ' ARC<9000 also lists records in archives below 9000. Administrators get
                        ' ARC=0 in Standard or as super user, and ARC<9000 otherwise. Other users
                        ' get all rows with Scaricabile_SI and only rows assigned to them with
                        ' Scaricabile_SEL. With neither, the query matches only gguid '-1'.
                        If MMain.NT.Sistema.Amministratore Then
                           If Not MMain.NT.Sistema.VersioneStandard Then
                              If MMain.NT.SuperU Then
                                 NuovaVoce.StringaSQL = "SELECT * FROM " & x.NomeTabella & " WHERE ELI=0 AND ARC=0"
                              Else
                                 NuovaVoce.StringaSQL = "SELECT * FROM " & x.NomeTabella & " WHERE ELI=0 AND ARC<9000"
                              End If
                           Else
                              NuovaVoce.StringaSQL = "SELECT * FROM " & x.NomeTabella & " WHERE ELI=0 AND ARC=0"
                           End If
                        Else
                           If MMain.NT.NPER(x.TabellaDB.Scaricabile_SI) Then
                              If Not MMain.NT.Sistema.VersioneStandard Then
                                 NuovaVoce.StringaSQL = "SELECT * FROM " & x.NomeTabella & " WHERE ELI=0 AND ARC<9000"
                              Else
                                 NuovaVoce.StringaSQL = "SELECT * FROM " & x.NomeTabella & " WHERE ELI=0 AND ARC=0"
                              End If

                           ElseIf MMain.NT.NPER(x.TabellaDB.Scaricabile_SEL) Then
                              If Not MMain.NT.Sistema.VersioneStandard Then
                                 ' uta holds user ids separated by "|". Wrapping both sides in "|"
                                 ' makes LIKE match whole ids: uta "13|7" becomes "|13|7|", which
                                 ' matches id 7 through "%|7|%" but not id 1 or 3.
                                 NuovaVoce.StringaSQL = "Select * FROM " & x.NomeTabella &
                                                        " WHERE ELI=0 And ARC<9000 AND '|' + uta + '|' LIKE '%|" & MMain.NT.Sistema.IDUtente & "|%'"
                              Else
                                 NuovaVoce.StringaSQL = "Select * FROM " & x.NomeTabella &
                                                        " WHERE ELI=0 And ARC=0 And '|' + uta + '|' LIKE '%|" & MMain.NT.Sistema.IDUtente & "|%'"
                              End If
                           Else
                              NuovaVoce.StringaSQL = "SELECT * FROM " & x.NomeTabella & " WHERE gguid = '" & "-1" & "'"
                           End If
                        End If
                        ' FSQLV is appended in parentheses so an OR inside it cannot escape the
                        ' ELI/ARC conditions. The main entry skips it on Tabella modules, while
                        ' archive and garbage entries always apply it.
                        If x.Parametri.ContainsKey("FSQLV") And x.TipoModulo <> CDati.TipoModulo.Tabella Then
                           If x.Parametri("FSQLV") <> "" Then
                              NuovaVoce.StringaSQL = NuovaVoce.StringaSQL & " AND (" & x.Parametri("FSQLV") & ")"
                           End If
                        End If
                        ' ORDER BY IND is appended after any filter, so it always ends the
                        ' generated query.
                        NuovaVoce.StringaSQL = NuovaVoce.StringaSQL & " ORDER BY IND"

                        AddHandler ButtonX.Click, AddressOf PremoVoceMenu
                        VociMenu.Add(NuovaVoce)
                        If IsNothing(PrimaVoce) Then PrimaVoce = NuovaVoce

                        ' Archive and garbage entries share the module's accordion element. They
                        ' point to the main entry through Padre and are listed in its Archivi by
                        ' label, while VociMenu holds all of them.
                        If AggiungiArchivio Then
                           'Crea archivi
                           NuovaVoce.VisualizzaArchivi = True
                           For Each w As DataRow In tblarc.Select("tablename='" & NuovaVoce.Modulo.NomeTabella & "'")
                              ' Only archive indexes below 9000 get an entry. Administrators and
                              ' the super user see the whole archive, and other users follow the
                              ' same Scaricabile rules as the main list.
                              If w("arcindex") < 9000 Then
                                 Dim NuovaVoceA As New CVoceMenu
                                 NuovaVoceA.Voce = ButtonX
                                 NuovaVoceA.Modulo = x
                                 NuovaVoceA.Cestino = 0
                                 NuovaVoceA.NumeroArchivio = w("arcindex")
                                 NuovaVoceA.Etichetta = w("archivename")
                                 NuovaVoceA.SottoEtichetta = NuovaVoce.Voce.Text

                                 If MMain.NT.Sistema.Amministratore Or MMain.NT.SuperU Then
                                    NuovaVoceA.StringaSQL = "SELECT * FROM " & x.NomeTabella & " WHERE ELI=0 AND ARC=" & w("arcindex")
                                 Else
                                    If MMain.NT.NPER(x.TabellaDB.Scaricabile_SI) Then
                                       NuovaVoceA.StringaSQL = "SELECT * FROM " & x.NomeTabella & " WHERE ELI=0 AND ARC=" & w("arcindex")
                                    ElseIf MMain.NT.NPER(x.TabellaDB.Scaricabile_SEL) Then
                                       NuovaVoceA.StringaSQL =
                                          "Select * FROM " & x.NomeTabella & " WHERE ELI=0 And ARC=" & w("arcindex") & " And '|' + uta + '|' LIKE '%|" &
                                          MMain.NT.Sistema.IDUtente & "|%'"
                                    Else
                                       NuovaVoceA.StringaSQL = "SELECT * FROM " & x.NomeTabella & " WHERE gguid = '" & "-1" & "'"
                                    End If
                                 End If
                                 If x.Parametri.ContainsKey("FSQLV") Then
                                    If x.Parametri("FSQLV") <> "" Then
                                       NuovaVoceA.StringaSQL = NuovaVoceA.StringaSQL & " AND (" & x.Parametri("FSQLV") & ")"
                                    End If
                                 End If
                                 NuovaVoceA.StringaSQL = NuovaVoceA.StringaSQL & " ORDER BY IND"
                                 NuovaVoceA.Padre = NuovaVoce
                                 VociMenu.Add(NuovaVoceA)
                                 ' Two archives with the same name both reach VociMenu, but only
                                 ' the first is kept in Archivi.
                                 If Not NuovaVoce.Archivi.ContainsKey(NuovaVoceA.Etichetta) Then
                                    NuovaVoce.Archivi.Add(NuovaVoceA.Etichetta, NuovaVoceA)
                                 End If
                              End If
                           Next

                           ' The garbage entry (Cestino=1) lists deleted records, ELI<>0, under
                           ' the translated GARBAGE label. It follows the same permission and
                           ' FSQLV rules as the archives.
                           Dim NuovaVoceC As New CVoceMenu
                           NuovaVoceC.Voce = ButtonX
                           NuovaVoceC.Modulo = x
                           NuovaVoceC.Cestino = 1
                           NuovaVoceC.NumeroArchivio = 0
                           NuovaVoceC.Etichetta = MMain.NT.TR("GARBAGE")
                           NuovaVoceC.SottoEtichetta = NuovaVoce.Voce.Text

                           If MMain.NT.Sistema.Amministratore Or MMain.NT.SuperU Then
                              NuovaVoceC.StringaSQL = "SELECT * FROM " & x.NomeTabella & " WHERE ELI<>0"
                           Else
                              If MMain.NT.NPER(x.TabellaDB.Scaricabile_SI) Then
                                 NuovaVoceC.StringaSQL = "SELECT * FROM " & x.NomeTabella & " WHERE ELI<>0"
                              ElseIf MMain.NT.NPER(x.TabellaDB.Scaricabile_SEL) Then
                                 NuovaVoceC.StringaSQL = "SELECT * FROM " & x.NomeTabella & " WHERE ELI<>0 AND '|' + uta + '|' LIKE '%|" & MMain.NT.Sistema.IDUtente & "|%'"
                              Else
                                 NuovaVoceC.StringaSQL = "SELECT * FROM " & x.NomeTabella & " WHERE gguid = '" & "-1" & "'"
                              End If
                           End If
                           If x.Parametri.ContainsKey("FSQLV") Then
                              If x.Parametri("FSQLV") <> "" Then
                                 NuovaVoceC.StringaSQL = NuovaVoceC.StringaSQL & " AND (" & x.Parametri("FSQLV") & ")"
                              End If
                           End If
                           NuovaVoceC.StringaSQL = NuovaVoceC.StringaSQL & " ORDER BY IND"
                           NuovaVoceC.Padre = NuovaVoce
                           VociMenu.Add(NuovaVoceC)
                           If Not NuovaVoce.Archivi.ContainsKey(NuovaVoceC.Etichetta) Then
                              NuovaVoce.Archivi.Add(NuovaVoceC.Etichetta, NuovaVoceC)
                           End If
                        End If

                     End If
                  End If
               End If
            Next
            ' Closing the update here and clearing the flag means an exception in the later steps
            ' does not trigger a second EndUpdate.
            AccordionControl1.EndUpdate()
            AggiornamentoAperto = False

            ' A kept options page takes precedence. Otherwise the first entry is selected and
            ' opened by calling PremoVoceMenu directly with no event arguments.
            If Not IsNothing(PaginaTemp) Then
               ContenitoreTAB.SelectedTabPage = PaginaTemp
            ElseIf Not IsNothing(PrimaVoce) Then
               AccordionControl1.SelectedElement = PrimaVoce.Voce
               PremoVoceMenu(PrimaVoce.Voce, Nothing)
            End If

            ' MostraChiamami is cleared on MMain for non-administrators, so for them the check
            ' below always collapses the call-me row.
            If Not MMain.NT.Sistema.Amministratore Then MMain.MostraChiamami = False

            ' Row 1 of TableLayoutPanel1 is the call-me band. It gets AltezzaChiamami only in
            ' Italian, and then only for cloud installations whose TaglioCloud is "0" or for local
            ' installations that are neither PRO nor Standard. In every other case it is collapsed
            ' to 0.
            If MMain.MostraChiamami And MMain.NT.Lingua = "it" Then
               If MMain.NT.Sistema.Cloud Then
                  If MMain.NT.Sistema.TaglioCloud = "0" Then
                     TableLayoutPanel1.RowStyles(1).Height = AltezzaChiamami
                  Else
                     TableLayoutPanel1.RowStyles(1).Height = 0
                  End If
               Else
                  If Not MMain.NT.Sistema.VersionePRO And Not MMain.NT.Sistema.VersioneStandard Then
                     TableLayoutPanel1.RowStyles(1).Height = AltezzaChiamami
                  Else
                     TableLayoutPanel1.RowStyles(1).Height = 0
                  End If
               End If
            Else
               TableLayoutPanel1.RowStyles(1).Height = 0
            End If
         End If
         ' NavButton19 is hidden at the end of a full rebuild; the early returns above leave it as
         ' it was.
         NavButton19.Visible = False
      Catch ex As Exception
         ' Any exception closes an open accordion update and is reported as code E100 with the
         ' exception message.
         If AggiornamentoAperto Then AccordionControl1.EndUpdate()
         errore.CodiceErrore = "E100"
         errore.MessaggioErrore = ex.Message
         Return False
      End Try

      Return True

   End Function

End Class
