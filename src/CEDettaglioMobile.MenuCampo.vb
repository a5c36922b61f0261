' Builds the right-click popup menu for one field of the layout editor and saves the edited
' layout. CreaMenuCampo fills the popup through FM in a fixed order: label, placeholder, width,
' colour, font style, panel, field, create, remove and parameters. Each item gets a tag array
' whose first element is an action code string and whose second is the clicked CCampoMobileDummy.
' All items but one send their clicks to PremoBottonePOP on the field's Schema.Dettaglio. Salva
' writes either the flagged fields (SCHEMA view) or the whole layout as JSON into so_schemesmo,
' then saves each entry of _Tabelle and calls FM.SincronizzaSilenzioso. The MODATT flags on each
' field and on this control mark what Salva must write and are cleared once it is written.
Partial Friend Class CEDettaglioMobile
    Inherits System.Windows.Forms.UserControl

#Region "Variabili"

#End Region

#Region "Eventi"

    ''' <summary>
    ''' Builds the whole menu for one field. FM.ResettaPopMenu runs first, items are created with
    ''' FM.AggiungiVocePopMenu, and each group of items is attached as a submenu with
    ''' FM.AggiungiMenuPopMenu. The popup is filled and shown at the end. The last Boolean passed to
    ''' AggiungiVocePopMenu is True for the top-level items (label, placeholder, remove, parameters)
    ''' and False for items collected into a submenu list.
    ''' </summary>
    Public Sub CreaMenuCampo(Controllo As CCampoMobileDummy)
        ' Every item below is built for this one Controllo, so the reset comes before the first
        ' item is added.
        FM.ResettaPopMenu()

        Dim Bottone As DevExpress.XtraBars.BarItem

        ' The action code, not the caption, identifies the action. The same caption can carry
        ' different codes: LABEL is ETICHETTA here but ETICHETTAT in the colour menu.
        Bottone = FM.AggiungiVocePopMenu(NT.TR("LABEL"), New Object() {"ETICHETTA", Controllo}, My.Resources.Resources.edit32, True)
        AddHandler Bottone.ItemClick, AddressOf Controllo.Schema.Dettaglio.PremoBottonePOP

        Bottone = FM.AggiungiVocePopMenu(NT.TR("PLACEHOLDER"), New Object() {"PLACEHOLDER_CAMPO", Controllo}, My.Resources.Resources.placeholder32, True)
        ' This is the only item wired to PremoBottonePOP of this instance rather than the one on
        ' Controllo.Schema.Dettaglio.
        AddHandler Bottone.ItemClick, AddressOf PremoBottonePOP

        ' When Schema.GrigliaVerticale is True the width submenu is left out entirely, so none of
        ' the codes LPIENA, LMETA, LQUARTO or LOTTAVO can be chosen from this menu.
        If Not Controllo.Schema.GrigliaVerticale Then
            Dim MenuDimensioni As New List(Of DevExpress.XtraBars.BarItem)

            Bottone = FM.AggiungiVocePopMenu(NT.TR("FULL"), New Object() {"LPIENA", Controllo}, My.Resources.Resources.horizontal_line32, False)
            AddHandler Bottone.ItemClick, AddressOf Controllo.Schema.Dettaglio.PremoBottonePOP
            MenuDimensioni.Add(Bottone)

            Bottone = FM.AggiungiVocePopMenu(NT.TR("HALF"), New Object() {"LMETA", Controllo}, My.Resources.Resources.columns322, False)
            AddHandler Bottone.ItemClick, AddressOf Controllo.Schema.Dettaglio.PremoBottonePOP
            MenuDimensioni.Add(Bottone)

            Bottone = FM.AggiungiVocePopMenu(NT.TR("AQUARTER"), New Object() {"LQUARTO", Controllo}, My.Resources.Resources.quarto32, False)
            AddHandler Bottone.ItemClick, AddressOf Controllo.Schema.Dettaglio.PremoBottonePOP
            MenuDimensioni.Add(Bottone)

            ' The one-eighth item reuses the quarter icon; only its code LOTTAVO sets it apart.
            Bottone = FM.AggiungiVocePopMenu(NT.TR("ONEEIGHTH"), New Object() {"LOTTAVO", Controllo}, My.Resources.Resources.quarto32, False)
            AddHandler Bottone.ItemClick, AddressOf Controllo.Schema.Dettaglio.PremoBottonePOP
            MenuDimensioni.Add(Bottone)

            ' The four False items collected in MenuDimensioni become one submenu under the WIDTH
            ' caption.
            FM.AggiungiMenuPopMenu(NT.TR("WIDTH"), My.Resources.Resources.width32, MenuDimensioni, True)
        End If

        Dim MenuColori As New List(Of DevExpress.XtraBars.BarItem)

        ' Separator and button fields get a reduced colour menu with only background and text
        ' colour. Every other field type also gets label, border and placeholder colours. Both
        ' branches use the codes SFONDOT and TESTOT; only the captions differ.
        If Not Controllo.Campo.TipoCampo = CDati.TipoCampo.Separatore And Not Controllo.Campo.TipoCampo = CDati.TipoCampo.Pulsante Then
            Bottone = FM.AggiungiVocePopMenu(NT.TR("BACKCOLORFIELD"), New Object() {"SFONDOT", Controllo}, My.Resources.Resources.page_color32, False)
            AddHandler Bottone.ItemClick, AddressOf Controllo.Schema.Dettaglio.PremoBottonePOP
            MenuColori.Add(Bottone)

            Bottone = FM.AggiungiVocePopMenu(NT.TR("FORECOLORTEXTFIELD"), New Object() {"TESTOT", Controllo}, My.Resources.Resources.font_color32, False)
            AddHandler Bottone.ItemClick, AddressOf Controllo.Schema.Dettaglio.PremoBottonePOP
            MenuColori.Add(Bottone)

            Bottone = FM.AggiungiVocePopMenu(NT.TR("LABEL"), New Object() {"ETICHETTAT", Controllo}, My.Resources.Resources.font_color32, False)
            AddHandler Bottone.ItemClick, AddressOf Controllo.Schema.Dettaglio.PremoBottonePOP
            MenuColori.Add(Bottone)

            Bottone = FM.AggiungiVocePopMenu(NT.TR("BORDERCOLOR"), New Object() {"BORDO_CAMPO", Controllo}, My.Resources.Resources.page_border32, False)
            AddHandler Bottone.ItemClick, AddressOf Controllo.Schema.Dettaglio.PremoBottonePOP
            MenuColori.Add(Bottone)

            ' Placeholder colour reuses the border icon. Its code COLORE_PLACE is distinct from
            ' PLACEHOLDER_CAMPO, which the top-level placeholder item uses.
            Bottone = FM.AggiungiVocePopMenu(NT.TR("PLACEHOLDER"), New Object() {"COLORE_PLACE", Controllo}, My.Resources.Resources.page_border32, False)
            AddHandler Bottone.ItemClick, AddressOf Controllo.Schema.Dettaglio.PremoBottonePOP
            MenuColori.Add(Bottone)
        Else
            Bottone = FM.AggiungiVocePopMenu(NT.TR("BACKCOLORSEPARATOR"), New Object() {"SFONDOT", Controllo}, My.Resources.Resources.page_color32, False)
            AddHandler Bottone.ItemClick, AddressOf Controllo.Schema.Dettaglio.PremoBottonePOP
            MenuColori.Add(Bottone)

            Bottone = FM.AggiungiVocePopMenu(NT.TR("FORECOLORTEXTLABEL"), New Object() {"TESTOT", Controllo}, My.Resources.Resources.font_color32, False)
            AddHandler Bottone.ItemClick, AddressOf Controllo.Schema.Dettaglio.PremoBottonePOP
            MenuColori.Add(Bottone)
        End If

        ' The colour submenu is added in both cases: five items for ordinary fields, two for
        ' separators and buttons.
        FM.AggiungiMenuPopMenu(NT.TR("COLOR"), My.Resources.Resources.fill32, MenuColori, True)

        Dim MenuStile As New List(Of DevExpress.XtraBars.BarItem)

        Bottone = FM.AggiungiVocePopMenu(NT.TR("FONTNORMAL"), New Object() {"FNORMALE", Controllo}, My.Resources.Resources.alphabet_latin32, False)
        AddHandler Bottone.ItemClick, AddressOf Controllo.Schema.Dettaglio.PremoBottonePOP
        MenuStile.Add(Bottone)

        Bottone = FM.AggiungiVocePopMenu(NT.TR("FONTBOLD"), New Object() {"FGRASSETTO", Controllo}, My.Resources.Resources.font_bold32, False)
        AddHandler Bottone.ItemClick, AddressOf Controllo.Schema.Dettaglio.PremoBottonePOP
        MenuStile.Add(Bottone)

        Bottone = FM.AggiungiVocePopMenu(NT.TR("FONTITALIC"), New Object() {"FCORSIVO", Controllo}, My.Resources.Resources.font_italic32, False)
        AddHandler Bottone.ItemClick, AddressOf Controllo.Schema.Dettaglio.PremoBottonePOP
        MenuStile.Add(Bottone)

        FM.AggiungiMenuPopMenu(NT.TR("FONTSTYLE"), My.Resources.Resources.alphabet_latin32, MenuStile, True)

        'Menu Pannello.
        If _TabellaDB.TipoTabella = CDati.TipoModulo.Nessuno Or _TabellaDB.TipoTabella = CDati.TipoModulo.Anagrafica Or _TabellaDB.TipoTabella = CDati.TipoModulo.Agenda Then
            ' For table types Nessuno, Anagrafica and Agenda, the panel submenu starts with the
            ' fixed MAIN (PPRINCIPALE) and OTHER (PALTRO) panels, followed by one PANNELLO item
            ' per tab page.
            Dim MenuPannello As New List(Of DevExpress.XtraBars.BarItem)
            ' Records the panel captions already offered, so a tab whose text equals MAIN, OTHER
            ' or an earlier tab's text gets no second item.
            Dim MenuPannelloWeb As New List(Of String)

            Bottone = FM.AggiungiVocePopMenu(NT.TR("MAIN"), New Object() {"PPRINCIPALE", Controllo}, My.Resources.Resources.s8, False)
            AddHandler Bottone.ItemClick, AddressOf Controllo.Schema.Dettaglio.PremoBottonePOP
            MenuPannello.Add(Bottone)

            Bottone = FM.AggiungiVocePopMenu(NT.TR("OTHER"), New Object() {"PALTRO", Controllo}, My.Resources.Resources.s6, False)
            AddHandler Bottone.ItemClick, AddressOf Controllo.Schema.Dettaglio.PremoBottonePOP
            MenuPannello.Add(Bottone)

            MenuPannelloWeb.Add(NT.TR("MAIN"))
            MenuPannelloWeb.Add(NT.TR("OTHER"))

            ' Example: tabs captioned with the translated MAIN text, then "Notes", then "Notes"
            ' again. The first is skipped because MAIN is already listed. The first Notes is
            ' added, and the second is skipped as a duplicate caption.
            For Each Sezione As DevExpress.XtraTab.XtraTabPage In ContenitoreTAB.TabPages
                If Not MenuPannelloWeb.Contains(Sezione.Text) Then
                    MenuPannelloWeb.Add(Sezione.Text)
                    ' A tab whose first control is a CESezioneTabella is still recorded as seen
                    ' but gets no item. Controls(0) requires every tab page to hold at least one
                    ' control.
                    If TypeOf (Sezione.Controls(0)) IsNot CESezioneTabella Then
                        If Not Sezione.Text = NT.TR("MAIN") Then
                            ' Tab items carry the XtraTabPage as a third tag element, so the
                            ' single code PANNELLO serves every custom tab.
                            Bottone = FM.AggiungiVocePopMenu(Sezione.Text, New Object() {"PANNELLO", Controllo, Sezione}, My.Resources.Resources.s12, False)
                            AddHandler Bottone.ItemClick, AddressOf Controllo.Schema.Dettaglio.PremoBottonePOP
                            MenuPannello.Add(Bottone)
                        End If
                    End If
                End If
            Next

            FM.AggiungiMenuPopMenu(NT.TR("PANEL"), My.Resources.Resources.s5, MenuPannello, True)
        End If

        'Menu Pannello.
        If _TabellaDB.TipoTabella = CDati.TipoModulo.Documento Then
            ' Documento tables get their own panel set: top detail, three lower detail columns
            ' (left, centre, right), DETAIL and OTHER, then the custom tabs. The two panel blocks
            ' exclude each other because TipoTabella can match only one of the tested values.
            Dim MenuPannelloWeb As New List(Of String)
            Dim MenuPannello As New List(Of DevExpress.XtraBars.BarItem)

            Bottone = FM.AggiungiVocePopMenu(NT.TR("TOPDETAIL"), New Object() {"PDETTAGLIOSUP", Controllo}, My.Resources.Resources.s1, False)
            AddHandler Bottone.ItemClick, AddressOf Controllo.Schema.Dettaglio.PremoBottonePOP
            MenuPannello.Add(Bottone)

            Dim Ok As Boolean = True
            ' Firma, File and Immagine fields are not offered the three lower detail panels. For
            ' example, an Immagine field sees only TOPDETAIL, DETAIL, OTHER and the custom tabs.
            If Controllo.Campo.TipoCampo = CDati.TipoCampo.Firma Or Controllo.Campo.TipoCampo = CDati.TipoCampo.File Or Controllo.Campo.TipoCampo = CDati.TipoCampo.Immagine Then Ok = False

            If Ok Then
                Bottone = FM.AggiungiVocePopMenu(NT.TR("LOWERLEFTDETAIL"), New Object() {"PDETTAGLIOINFSX", Controllo}, My.Resources.Resources.s2, False)
                AddHandler Bottone.ItemClick, AddressOf Controllo.Schema.Dettaglio.PremoBottonePOP
                MenuPannello.Add(Bottone)

                Bottone = FM.AggiungiVocePopMenu(NT.TR("LOWERCENTRALDETAIL"), New Object() {"PDETTAGLIOINFCEN", Controllo}, My.Resources.Resources.s3, False)
                AddHandler Bottone.ItemClick, AddressOf Controllo.Schema.Dettaglio.PremoBottonePOP
                MenuPannello.Add(Bottone)

                Bottone = FM.AggiungiVocePopMenu(NT.TR("LOWERRIGHTDETAIL"), New Object() {"PDETTAGLIOINFDX", Controllo}, My.Resources.Resources.s4, False)
                AddHandler Bottone.ItemClick, AddressOf Controllo.Schema.Dettaglio.PremoBottonePOP
                MenuPannello.Add(Bottone)
            End If

            ' The main-panel code PPRINCIPALE appears here under the DETAIL caption instead of
            ' MAIN.
            Bottone = FM.AggiungiVocePopMenu(NT.TR("DETAIL"), New Object() {"PPRINCIPALE", Controllo}, My.Resources.Resources.s8, False)
            AddHandler Bottone.ItemClick, AddressOf Controllo.Schema.Dettaglio.PremoBottonePOP
            MenuPannello.Add(Bottone)

            MenuPannelloWeb.Add(NT.TR("DETAIL"))

            Bottone = FM.AggiungiVocePopMenu(NT.TR("OTHER"), New Object() {"PALTRO", Controllo}, My.Resources.Resources.s6, False)
            AddHandler Bottone.ItemClick, AddressOf Controllo.Schema.Dettaglio.PremoBottonePOP
            MenuPannello.Add(Bottone)

            MenuPannelloWeb.Add(NT.TR("OTHER"))

            For Each Sezione As DevExpress.XtraTab.XtraTabPage In ContenitoreTAB.TabPages
                If Not MenuPannelloWeb.Contains(Sezione.Text) Then
                    MenuPannelloWeb.Add(Sezione.Text)
                    If TypeOf (Sezione.Controls(0)) IsNot CESezioneTabella Then
                        ' In this block MAIN is not pre-listed in MenuPannelloWeb, so this test is
                        ' what keeps a tab captioned with the translated MAIN text out of the
                        ' menu.
                        If Not Sezione.Text = NT.TR("MAIN") Then
                            Bottone = FM.AggiungiVocePopMenu(Sezione.Text, New Object() {"PANNELLO", Controllo, Sezione}, My.Resources.Resources.s12, False)
                            AddHandler Bottone.ItemClick, AddressOf Controllo.Schema.Dettaglio.PremoBottonePOP
                            MenuPannello.Add(Bottone)
                        End If
                    End If
                End If
            Next

            FM.AggiungiMenuPopMenu(NT.TR("PANEL"), My.Resources.Resources.s5, MenuPannello, True)
        End If

        'Menu Campo.
        Dim MenuCampo As New List(Of DevExpress.XtraBars.BarItem)

        ' The FIELD and CREATEFIELD submenus share the captions INSERTFIRST and INSERTAFTERWARDS.
        ' Only the codes (CPRIMA/CDOPO versus CREACPRIMA/CREACDOPO) distinguish them.
        Bottone = FM.AggiungiVocePopMenu(NT.TR("INSERTFIRST"), New Object() {"CPRIMA", Controllo}, My.Resources.Resources.table_header32, False)
        AddHandler Bottone.ItemClick, AddressOf Controllo.Schema.Dettaglio.PremoBottonePOP
        MenuCampo.Add(Bottone)

        Bottone = FM.AggiungiVocePopMenu(NT.TR("INSERTAFTERWARDS"), New Object() {"CDOPO", Controllo}, My.Resources.Resources.table_footer32, False)
        AddHandler Bottone.ItemClick, AddressOf Controllo.Schema.Dettaglio.PremoBottonePOP
        MenuCampo.Add(Bottone)

        FM.AggiungiMenuPopMenu(NT.TR("FIELD"), My.Resources.Resources.field32, MenuCampo, True)

        'Menu Crea.
        Dim MenuCrea As New List(Of DevExpress.XtraBars.BarItem)

        Bottone = FM.AggiungiVocePopMenu(NT.TR("INSERTFIRST"), New Object() {"CREACPRIMA", Controllo}, My.Resources.Resources.table_header32, False)
        AddHandler Bottone.ItemClick, AddressOf Controllo.Schema.Dettaglio.PremoBottonePOP
        MenuCrea.Add(Bottone)

        Bottone = FM.AggiungiVocePopMenu(NT.TR("INSERTAFTERWARDS"), New Object() {"CREACDOPO", Controllo}, My.Resources.Resources.table_footer32, False)
        AddHandler Bottone.ItemClick, AddressOf Controllo.Schema.Dettaglio.PremoBottonePOP
        MenuCrea.Add(Bottone)

        FM.AggiungiMenuPopMenu(NT.TR("CREATEFIELD"), My.Resources.Resources.add32, MenuCrea, True)

        'Menu Controllo.
        Bottone = FM.AggiungiVocePopMenu(NT.TR("REMOVE"), New Object() {"PNASCONDI", Controllo}, My.Resources.Resources.cancel32, True)
        AddHandler Bottone.ItemClick, AddressOf Controllo.Schema.Dettaglio.PremoBottonePOP

        Bottone = FM.AggiungiVocePopMenu(NT.TR("PARAMETER"), New Object() {"PARAMETRI", Controllo}, My.Resources.Resources.equipment32, True)
        AddHandler Bottone.ItemClick, AddressOf Controllo.Schema.Dettaglio.PremoBottonePOP

        ' FM.PM receives its items from FM.BottoniMenuPop in a single AddItems call just before it
        ' is shown.
        FM.PM.AddItems(FM.BottoniMenuPop.ToArray)

        ' The popup opens 5 pixels below the bottom edge of PictureBox3, aligned with its left
        ' edge. PointToScreen converts the control-relative point to the screen coordinates
        ' ShowPopup takes. Example: a 32-pixel-high box at screen (400, 200) gives (400, 237).
        Dim Punto As Point = Controllo.PictureBox3.PointToScreen(New Point(0, Controllo.PictureBox3.Height + 5))
        FM.PM.ShowPopup(Punto)
    End Sub

    ''' <summary>
    ''' Returns True on success, and False on the first failing step with errore filled where a
    ''' callee or the Catch sets it. Any exception becomes code E182 with the exception message.
    ''' Work finished before the failure, such as fields already written, stays done.
    ''' </summary>
    Public Function Salva(ByRef errore As CPocketSell.CErrore) As Boolean
        errore.Reset()
        Try
            ' In SCHEMA view only fields flagged MODATT are written, each as its own so_fields
            ' record. In any other view the layout of every field is stored as one JSON value in a
            ' so_schemesmo row.
            If Visualizzazione = TipoVisualizzazione.SCHEMA Then
                'Salvo l'eventuale campo nella sincro.
                Dim ElencoCampi As New List(Of String)(_ElencoCampi.Keys)

                ' This first pass only checks whether any field is flagged, so the rewind package
                ' is built and saved only when there is something to record.
                Dim Ok As Boolean = False
                For Each Key As String In ElencoCampi
                    If _ElencoCampi.Item(Key).MODATT Then
                        Ok = True
                        Exit For
                    End If
                Next
                If Ok Then
                    Dim Pacchetto As New Dictionary(Of String, Object)
                    Pacchetto.Add("fields", New List(Of Object))
                    Dim Parametri As String = ""

                    For Each Key As String In ElencoCampi
                        Dim Controllo As CCampoMobileDummy = _ElencoCampi.Item(Key)
                        If Controllo.MODATT Then
                            ' Collects "table-field," pairs for the package description. Example:
                            ' fields x and y of table A give "A-x,A-y,".
                            Parametri &= Controllo.Campo.NomeTabella & "-" & Controllo.Campo.NomeCampo & ","

                            ' Reads this field's current so_fields rows before DB.SalvaCampo runs
                            ' in the loop below, so the package holds the stored values as they
                            ' were before this save.
                            Dim TempTable As DataTable = NT.Sistema.Tabella("SELECT * FROM so_fields where tablename='" & NT.CONVAP(Controllo.Campo.NomeTabella) & "' AND fieldname='" & NT.CONVAP(Controllo.Campo.NomeCampo) & "'")
                            For Each RigaCampo As DataRow In TempTable.Rows
                                Dim o As New Dictionary(Of String, Object)
                                For Each Colonna As DataColumn In TempTable.Columns
                                    o.Add(Colonna.ColumnName, DB.ControllaNull(Colonna, RigaCampo.Item(Colonna.ColumnName)))
                                Next

                                ' The "fields" value is typed Object, so this Add is resolved
                                ' late-bound against the List(Of Object) stored above.
                                Pacchetto.Item("fields").Add(o)
                            Next
                        End If
                    Next
                    'Salvo la sincro.
                    Parametri = Mid(Parametri, 1, Len(Parametri) - 1)
                    ' The Mid call just before drops the trailing comma ("A-x,A-y," of length 8
                    ' becomes "A-x,A-y"). Ok guarantees at least one pair was appended, so the
                    ' length is never zero here.
                    NT.SalvaPacchettoRewind(NT.Sistema, Pacchetto, NT.TR("MODIFYFIELD2") & " (" & Parametri & ")", errore)
                End If

                For Each Key As String In ElencoCampi
                    Dim Controllo As CCampoMobileDummy = _ElencoCampi.Item(Key)
                    If Controllo.MODATT Then
                        ' Returns False at the first failed field. Earlier fields already had
                        ' MODATT cleared, while this one and the later ones stay flagged, so a
                        ' retry writes only what is left.
                        If Not DB.SalvaCampo(Controllo.Campo, NT.Sistema, errore, False, False, False) Then Return False
                        ' The key is an asterisk followed by table and field joined by "|"; table
                        ' T and field F give "*T|F".
                        DB.SalvainSyncBOX(NT.Sistema, "so_fields", "*" & Controllo.Campo.NomeTabella & "|" & Controllo.Campo.NomeCampo, 0)
                        Controllo.MODATT = False
                    End If
                Next
                ' Reloads the options page's field editor whenever the dictionary has entries,
                ' even if none was flagged. It is skipped when FM.PaginaOpzioni is Nothing.
                If ElencoCampi.Count > 0 Then
                    If Not IsNothing(FM.PaginaOpzioni) Then FM.PaginaOpzioni.CEditorCampi1.CaricaCampi(errore)
                End If
            Else
                ' An empty GGUIDSchemaMobile means no so_schemesmo row is tied to this layout yet.
                ' A row for the same table, permission and view type is reused only if the user
                ' answers yes; if no such row exists, a new one is inserted with a fresh GUID.
                If GGUIDSchemaMobile = "" Then
                    Dim RT As DataTable = NT.Sistema.Tabella("SELECT gguid FROM so_schemesmo WHERE tablename='" & NT.CONVAP(_NomeTabella) & "' AND displayable=" & Permesso & " AND schemetype=" & Visualizzazione)
                    If RT.Rows.Count > 0 Then
                        ' Answering No returns False here without filling errore.
                        If NT.CBOX(NT.TR("MOBILESCHEMAEXIST"), FMessaggio.TipoPulsanti.SINO, FMessaggio.TipoIcona.Domanda, "OK") = FMessaggio.TipoMessaggio.No Then
                            Return False
                        Else
                            ' When several rows match, only the first returned is taken.
                            GGUIDSchemaMobile = CStr(RT.Rows(0).Item("gguid"))
                        End If
                    Else
                        GGUIDSchemaMobile = System.Guid.NewGuid.ToString()

                        'Creo lo schema.
                        If Not NT.Sistema.EseguiSQL("INSERT INTO so_schemesmo (gguid,ind,utc,tidc) VALUES('" & GGUIDSchemaMobile & "'," & DB.RecuperaIND("so_schemesmo", NT.Sistema) & ",'" & NT.CONVAP(NT.Sistema.NomeUtente) & "'," & NT.NTID() & ")", errore, "200", False) Then
                            ' The GUID is cleared on insert failure, so the next save repeats the
                            ' lookup and insert rather than updating a row that was never created.
                            GGUIDSchemaMobile = ""
                            Return False
                        End If
                    End If
                End If

                ' Every field is serialized, not only the flagged ones, because the resulting JSON
                ' replaces the whole schemetable column.
                Dim ArrayCampi As New Newtonsoft.Json.Linq.JArray
                Dim ChiaveCampi As List(Of String) = New List(Of String)(_ElencoCampi.Keys)
                Dim Parametri As String = ""

                For Each Chiave As String In ChiaveCampi
                    Dim Controllo As CCampoMobileDummy = _ElencoCampi(Chiave)

                    Dim ColonnaUno As New Newtonsoft.Json.Linq.JObject
                    ColonnaUno.Add("NC", _ElencoCampi.Item(Chiave).Campo.NomeCampo)
                    ColonnaUno.Add("IND", _ElencoCampi.Item(Chiave).Campo.Indice)
                    ColonnaUno.Add("INDPA", _ElencoCampi.Item(Chiave).Campo.IndicePannello)
                    ColonnaUno.Add("PAN", _ElencoCampi.Item(Chiave).Campo.Pannello)
                    ' CInt stores LAR as a whole number. A fractional width is rounded with halves
                    ' going to even, so 2.5 gives 2.
                    ColonnaUno.Add("LAR", CInt(_ElencoCampi.Item(Chiave).Campo.Larghezza))
                    ColonnaUno.Add("LAB", _ElencoCampi.Item(Chiave).Campo.EtichettaCampo)
                    ColonnaUno.Add("LAB2", _ElencoCampi.Item(Chiave).Campo.EtichettaCampo2)
                    ' Parametri and Stile are round-tripped through JSON text to get JObject
                    ' values. Parametri is reused as scratch text and is overwritten afterwards
                    ' with the whole array.
                    Parametri = Newtonsoft.Json.JsonConvert.SerializeObject(_ElencoCampi.Item(Chiave).Campo.Parametri)
                    ColonnaUno.Add("PARA", Newtonsoft.Json.JsonConvert.DeserializeObject(Of Newtonsoft.Json.Linq.JObject)(Parametri))
                    Parametri = Newtonsoft.Json.JsonConvert.SerializeObject(_ElencoCampi.Item(Chiave).Campo.Stile)
                    ColonnaUno.Add("STYLE", Newtonsoft.Json.JsonConvert.DeserializeObject(Of Newtonsoft.Json.Linq.JObject)(Parametri))
                    ArrayCampi.Add(ColonnaUno)
                Next

                Parametri = Newtonsoft.Json.JsonConvert.SerializeObject(ArrayCampi)
                Dim PacchettoUTA As String = ""

                ' The UPDATE rewrites every listed column. It resets exp, gguidp, tap, dsp and dsc
                ' to empty and eli, arc, dsq1 and dsq2 to 0, and it stores the JSON, permission,
                ' view type and Label1's text as the scheme name.
                Dim SQLUPD As String = "UPDATE so_schemesmo SET tid=" & NT.NTID() & ","
                SQLUPD &= "ut='" & NT.CONVAP(NT.Sistema.NomeUtente) & "',"
                SQLUPD &= "uta='" & PacchettoUTA & "',"
                SQLUPD &= "tablename='" & NT.CONVAP(_NomeTabella) & "',"
                SQLUPD &= "exp='',"
                SQLUPD &= "gguidp='',"
                SQLUPD &= "tap='',"
                SQLUPD &= "dsp='',"
                SQLUPD &= "dsc='',"
                SQLUPD &= "eli=0,"
                SQLUPD &= "arc=0,"
                SQLUPD &= "dsq1=0,"
                SQLUPD &= "dsq2=0,"
                SQLUPD &= "schemetable='" & NT.CONVAP(Parametri) & "',"
                SQLUPD &= "displayable=" & Permesso & ","
                SQLUPD &= "schemetype=" & Visualizzazione & ","
                ' The WHERE clause targets the GUID set above, taken either from the reused row or
                ' from the newly inserted one.
                SQLUPD &= "schemename='" & NT.CONVAP(Label1.Text) & "' WHERE gguid='" & GGUIDSchemaMobile & "'"

                ' The MODATT flags are cleared only after this UPDATE succeeds.
                If Not NT.Sistema.EseguiSQL(SQLUPD, errore, "198", False) Then Return False

                For Each Chiave As String In ChiaveCampi
                    _ElencoCampi(Chiave).MODATT = False
                Next
            End If

            ' Runs in both views. Each entry of _Tabelle saves itself, and the first failure
            ' aborts with the earlier entries already saved.
            Dim ChiaveTabelle As List(Of String) = New List(Of String)(_Tabelle.Keys)
            For Each Chiave As String In ChiaveTabelle
                If Not _Tabelle(Chiave).Salva(errore) Then Return False
            Next

            ' The key is system name and table name joined by "|" and lowercased; system Main and
            ' table Items give "main|items".
            If DB.ElencoTabelleDB.ContainsKey(LCase(NT.Sistema.NomeSistema & "|" & _NomeTabella)) Then DB.ElencoTabelleDB.Remove(LCase(NT.Sistema.NomeSistema & "|" & _NomeTabella))
            'SINCRONIZZAZIONE
            FM.SincronizzaSilenzioso()

            ' The control-level flag is cleared last, and only when every step above succeeded.
            MODATT = False
        Catch ex As Exception
            errore.CodiceErrore = "E182"
            errore.MessaggioErrore = ex.Message
            Return False
        End Try

        Return True
    End Function

    Private Sub SimpleButton4_Click(sender As Object, e As EventArgs) Handles SimpleButton4.Click
        ' On failure an error is shown only if a message was set, so a declined overwrite prompt
        ' ends without one.
        If Not Salva(Errore) Then
            If Not String.IsNullOrEmpty(Errore.MessaggioErrore) Then FM.VisualizzaErrore(Errore.MessaggioErrore)
            Exit Sub
        End If

        If Not IsNothing(FM.PaginaOpzioni) Then FM.PaginaOpzioni.VotoRicaricaNodiPermessi = True

        ' The table list is emptied before DB.CaricaTabelleBase runs, so the reload starts from an
        ' empty list.
        NT.Sistema.ElencoTabelle.Clear()
        DB.CaricaTabelleBase(NT.Sistema, Errore)

        FM.VisualizzaConferma(NT.TR("SAVECOMPLETE"))
    End Sub

#End Region

End Class
