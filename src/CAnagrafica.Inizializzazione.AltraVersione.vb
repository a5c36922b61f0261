' Builds the CAnagrafica page from its menu item. Inizializza runs on the UI thread and works in
' order: titles and layout, then module parameters, then total and partial info boxes, then the
' data load, and last the view (scheduler, map or gallery) that matches the module type, disposing
' the views not needed. The VoceMenu setter drives it. The first non-Nothing item runs the full
' setup, while a later different item only refreshes titles, data, trash and archive state and the
' tree. ImpostaMappa and ImpostaGalleria bind those views to the grid's data, and the map
' recentres each time its points layer reloads.
Imports BCrypt.Net
Imports DevExpress.XtraBars
Imports DevExpress.XtraBars.Navigation
Imports DevExpress.XtraCharts
Imports DevExpress.XtraEditors
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraPrinting
Imports DevExpress.XtraReports.UI
Imports DevExpress.XtraRichEdit.Layout
Imports DevExpress.XtraScheduler
Imports DevExpress.XtraScheduler.Drawing
Imports Newtonsoft.Json
Imports Zenrerex.Public_Classi

Partial Friend Class CAnagrafica
    Inherits UserControl
    Implements IPagina

    ''' <summary>
    ''' Full setup for the current _VoceMenu, which must already be set, as the VoceMenu setter does
    ''' before calling it. Info boxes are built before CaricaDati, so they only find columns already
    ''' present on the grid at that point. Any exception jumps to the handler and leaves every later
    ''' step undone.
    ''' </summary>
    Sub Inizializza()
        Dim tmpCampo As CDati.CCampo
        Dim indice As Integer

        Try
            ' Called from another thread, the method re-enters itself through FM.Invoke with a
            ' CallBackInizializza delegate and does nothing else on this pass. The Else branch
            ' does the real work on the thread that owns Label1.
            If Label1.InvokeRequired Then
                ' I need to "go" into the Main thread
                Dim Inizia As New CallBackInizializza(AddressOf Inizializza)
                FM.Invoke(Inizia)
            Else
                Label1.Text = _VoceMenu.Etichetta

                ' Computed after the title text is assigned, so it uses the title's current width;
                ' the subtitle starts 5 pixels inside the title's right edge.
                Label2.Left = Label1.Left + Label1.Width - 5

                ' The subtitle is blanked when it matches the title ignoring case: title "Clienti"
                ' with subtitle "CLIENTI" leaves Label2 empty.
                If LCase(_VoceMenu.Etichetta) <> LCase(_VoceMenu.SottoEtichetta) Then
                    Label2.Text = _VoceMenu.SottoEtichetta
                Else
                    Label2.Text = ""
                End If

                '***********************************
                If _VoceMenu.Archivi.Count > 0 Then
                    ' With at least one archive on the menu item, columns 4 and 5 of
                    ' TableLayoutPanel10 are widened to 100 and 110 and the two buttons get a
                    ' 20-pixel top margin. With none, the designer sizes stay.
                    TableLayoutPanel10.ColumnStyles(4).Width = 100
                    TableLayoutPanel10.ColumnStyles(5).Width = 110
                    SimpleButton1.Margin = New Padding(0, 20, 5, 8)

                    SimpleButton5.Margin = New Padding(0, 20, 15, 8)
                End If
                '***********************************

                MMain.MDImaster.Module_Main.BackColor = Color.White

                CTabella1.ColonnaIND = True

                CTabella1.NomeTabella = _VoceMenu.Modulo.NomeTabella

                If Not IsNothing(_VoceMenu.Modulo.TabellaDB.EtichettaNuovo) AndAlso _VoceMenu.Modulo.TabellaDB.EtichettaNuovo <> "" Then
                    HyperlinkLabelControl1.Text = _VoceMenu.Modulo.TabellaDB.EtichettaNuovo
                Else
                    HyperlinkLabelControl1.Text = "Nuovo"
                End If

                ' Both parameter dictionaries are created empty when missing, so every ContainsKey
                ' lookup below, and those in ImpostaMappa and ImpostaGalleria, works on a module
                ' with no parameters.
                If IsNothing(_VoceMenu.Modulo.Parametri) Then
                    _VoceMenu.Modulo.Parametri = New Dictionary(Of String, Object)
                End If

                If IsNothing(_VoceMenu.Modulo.TabellaDB.Parametri) Then
                    _VoceMenu.Modulo.TabellaDB.Parametri = New Dictionary(Of String, Object)
                End If

                ' AW turns column auto width on only when its value equals 1, and any other value
                ' turns it off. Without the key the grid keeps its current setting.
                If _VoceMenu.Modulo.TabellaDB.Parametri.ContainsKey("AW") Then
                    If _VoceMenu.Modulo.TabellaDB.Parametri("AW") = 1 Then
                        CTabella1.VistaGriglia.OptionsView.ColumnAutoWidth = True
                    Else
                        CTabella1.VistaGriglia.OptionsView.ColumnAutoWidth = False
                    End If
                End If

                ' Trash and archive numbers are cached here; the VoceMenu setter reads them again
                ' and calls FM.PostAggiornamentoAnagrafica when both are 0.
                _Cestino = _VoceMenu.Cestino

                _NumeroArchivio = VoceMenu.NumeroArchivio

                ' TREE holds a list: element 1, passed through NT.NPAR, is the field name looked
                ' up on the table, and element 0 is passed to CaricaAlbero. The tree is shown and
                ' loaded only when that field exists and NT.NPER of its Visualizzabile flag is
                ' true. A load failure shows the error, but setup goes on.
                If _VoceMenu.Modulo.Parametri.ContainsKey("TREE") AndAlso _VoceMenu.Modulo.Parametri("TREE").count > 0 Then

                    NomeCampoAlbero = NT.NPAR(_VoceMenu.Modulo.Parametri("TREE")(1))

                    tmpCampo = DB.CreaCCampo(NT.Sistema, _VoceMenu.Modulo.NomeTabella, NomeCampoAlbero)

                    If Not IsNothing(tmpCampo) Then

                        If NT.NPER(tmpCampo.Visualizzabile) Then

                            VisualizzaAlbero = True

                            If Not CaricaAlbero(_VoceMenu.Modulo.Parametri("TREE")(0), Errore) Then
                                FM.VisualizzaErrore(Errore.MessaggioErrore)
                            End If

                        End If

                    End If

                End If

                ' Set only when at least one info box is actually added; it decides whether the
                ' boxes are placed and row 2 of TableLayoutPanel1 is resized.
                Dim UsaBox As Boolean = False

                ' TOTDATA is the date field shared by every box, so no box is built without it. Up
                ' to three boxes follow, each from its own value key: FIELDT gives the total box,
                ' and FIELDP and FIELDN give partial boxes. Each box has an optional caption
                ' (TEXTTOT, TEXTP, TEXTN) and an optional SQL filter (FSQL, FSQLP, FSQLN).
                If _VoceMenu.Modulo.Parametri.ContainsKey("TOTDATA") AndAlso _VoceMenu.Modulo.Parametri("TOTDATA") <> "" Then

                    Dim BoxTotale As CBoxInfo = Nothing
                    Dim Formato As GridColumn = Nothing

                    If _VoceMenu.Modulo.Parametri.ContainsKey("FIELDT") AndAlso _VoceMenu.Modulo.Parametri("FIELDT") <> "" Then

                        BoxTotale = New CBoxInfo

                        BoxTotale.Tipo = CBoxInfo.TipoBoxInfo.Totale

                        BoxTotale.CampoData = NT.NPAR(_VoceMenu.Modulo.Parametri("TOTDATA"))

                        BoxTotale.CampoValore = NT.NPAR(_VoceMenu.Modulo.Parametri("FIELDT"))

                        If _VoceMenu.Modulo.Parametri.ContainsKey("TEXTTOT") Then
                            BoxTotale.GroupControl1.Text = _VoceMenu.Modulo.Parametri("TEXTTOT")
                        End If

                        ' The total box takes FSQL only when the module is not of type Tabella,
                        ' while the two partial boxes take their filters for any module type.
                        If _VoceMenu.Modulo.Parametri.ContainsKey("FSQL") And _VoceMenu.Modulo.TipoModulo <> CDati.TipoModulo.Tabella Then
                            BoxTotale.FiltroSQL = _VoceMenu.Modulo.Parametri("FSQL")
                        End If

                        ' A box is kept only if the grid has a column named after its value field,
                        ' and it then reuses that column's display format. Otherwise the box is
                        ' dropped without a message.
                        Formato = CTabella1.VistaGriglia.Columns(BoxTotale.CampoValore)

                        If Not IsNothing(Formato) Then

                            BoxTotale.Formato = Formato.DisplayFormat

                            ' Currency columns also pass the column's format provider as the mask
                            ' culture, so the box formats amounts with the same culture as the
                            ' grid. Other types get only the numeric mask with the column's format
                            ' string.
                            If DirectCast(Formato.Tag, CDati.CCampoControllo).TipoCampo = CDati.TipoCampo.Valuta Then

                                BoxTotale.TextEdit1.Properties.Mask.UseMaskAsDisplayFormat = True
                                BoxTotale.TextEdit1.Properties.Mask.Culture = BoxTotale.Formato.Format
                                BoxTotale.TextEdit1.Properties.Mask.MaskType = DevExpress.XtraEditors.Mask.MaskType.Numeric
                                BoxTotale.TextEdit1.Properties.Mask.EditMask = BoxTotale.Formato.FormatString
                            Else
                                BoxTotale.TextEdit1.Properties.Mask.UseMaskAsDisplayFormat = True
                                BoxTotale.TextEdit1.Properties.Mask.MaskType = DevExpress.XtraEditors.Mask.MaskType.Numeric
                                BoxTotale.TextEdit1.Properties.Mask.EditMask = BoxTotale.Formato.FormatString
                            End If

                            ListaBoxInfo.Add(BoxTotale)

                            UsaBox = True

                        End If

                    End If

                    ' *******************************************************************
                    Dim BoxParziale As CBoxInfo = Nothing

                    ' BoxParziale is reused as the variable for the FIELDN box below; each New
                    ' creates a separate box, and both are kept in ListaBoxInfo.
                    If _VoceMenu.Modulo.Parametri.ContainsKey("FIELDP") AndAlso _VoceMenu.Modulo.Parametri("FIELDP") <> "" Then

                        BoxParziale = New CBoxInfo

                        BoxParziale.Tipo = CBoxInfo.TipoBoxInfo.Parziale

                        BoxParziale.CampoData = NT.NPAR(_VoceMenu.Modulo.Parametri("TOTDATA"))

                        BoxParziale.CampoValore = NT.NPAR(_VoceMenu.Modulo.Parametri("FIELDP"))

                        If _VoceMenu.Modulo.Parametri.ContainsKey("TEXTP") Then
                            BoxParziale.GroupControl1.Text = _VoceMenu.Modulo.Parametri("TEXTP")
                        End If

                        If _VoceMenu.Modulo.Parametri.ContainsKey("FSQLP") Then
                            BoxParziale.FiltroSQL = _VoceMenu.Modulo.Parametri("FSQLP")
                        End If

                        Formato = CTabella1.VistaGriglia.Columns(BoxParziale.CampoValore)

                        If Not IsNothing(Formato) Then

                            BoxParziale.Formato = Formato.DisplayFormat

                            If DirectCast(Formato.Tag, CDati.CCampoControllo).TipoCampo = CDati.TipoCampo.Valuta Then

                                BoxParziale.TextEdit1.Properties.Mask.UseMaskAsDisplayFormat = True
                                BoxParziale.TextEdit1.Properties.Mask.Culture = BoxParziale.Formato.Format
                                BoxParziale.TextEdit1.Properties.Mask.MaskType = DevExpress.XtraEditors.Mask.MaskType.Numeric
                                BoxParziale.TextEdit1.Properties.Mask.EditMask = BoxParziale.Formato.FormatString
                            Else
                                BoxParziale.TextEdit1.Properties.Mask.UseMaskAsDisplayFormat = True
                                BoxParziale.TextEdit1.Properties.Mask.MaskType = DevExpress.XtraEditors.Mask.MaskType.Numeric
                                BoxParziale.TextEdit1.Properties.Mask.EditMask = BoxParziale.Formato.FormatString
                            End If

                            ListaBoxInfo.Add(BoxParziale)

                            UsaBox = True

                        End If

                    End If

                    If _VoceMenu.Modulo.Parametri.ContainsKey("FIELDN") AndAlso _VoceMenu.Modulo.Parametri("FIELDN") <> "" Then

                        BoxParziale = New CBoxInfo

                        BoxParziale.Tipo = CBoxInfo.TipoBoxInfo.Parziale

                        BoxParziale.CampoData = NT.NPAR(_VoceMenu.Modulo.Parametri("TOTDATA"))

                        BoxParziale.CampoValore = NT.NPAR(_VoceMenu.Modulo.Parametri("FIELDN"))

                        If _VoceMenu.Modulo.Parametri.ContainsKey("TEXTN") Then
                            BoxParziale.GroupControl1.Text = _VoceMenu.Modulo.Parametri("TEXTN")
                        End If

                        If _VoceMenu.Modulo.Parametri.ContainsKey("FSQLN") Then
                            BoxParziale.FiltroSQL = _VoceMenu.Modulo.Parametri("FSQLN")
                        End If

                        Formato = CTabella1.VistaGriglia.Columns(BoxParziale.CampoValore)

                        If Not IsNothing(Formato) Then

                            BoxParziale.Formato = Formato.DisplayFormat

                            If DirectCast(Formato.Tag, CDati.CCampoControllo).TipoCampo = CDati.TipoCampo.Valuta Then

                                BoxParziale.TextEdit1.Properties.Mask.UseMaskAsDisplayFormat = True
                                BoxParziale.TextEdit1.Properties.Mask.Culture = BoxParziale.Formato.Format
                                BoxParziale.TextEdit1.Properties.Mask.MaskType = DevExpress.XtraEditors.Mask.MaskType.Numeric
                                BoxParziale.TextEdit1.Properties.Mask.EditMask = BoxParziale.Formato.FormatString
                            Else
                                BoxParziale.TextEdit1.Properties.Mask.UseMaskAsDisplayFormat = True
                                BoxParziale.TextEdit1.Properties.Mask.MaskType = DevExpress.XtraEditors.Mask.MaskType.Numeric
                                BoxParziale.TextEdit1.Properties.Mask.EditMask = BoxParziale.Formato.FormatString
                            End If

                            ListaBoxInfo.Add(BoxParziale)

                            UsaBox = True

                        End If

                    End If

                End If

                If UsaBox Then

                    ' Boxes are right-aligned in row 0 of TableLayoutPanel7 in the order they were
                    ' added: total, then FIELDP, then FIELDN. With 5 columns and 2 boxes, indice
                    ' starts at 3 and the boxes fill columns 3 and 4.
                    indice = TableLayoutPanel7.ColumnCount - ListaBoxInfo.Count

                    For Each BoxInfo In ListaBoxInfo
                        TableLayoutPanel7.Controls.Add(BoxInfo, indice, 0)
                        BoxInfo.Margin = New Padding(15, 0, 15, 15)
                        BoxInfo.Dock = DockStyle.Fill
                        indice += 1
                    Next
                    ' Row 2 is set to 80 only when boxes exist, so without boxes that row keeps
                    ' its designer height.
                    TableLayoutPanel1.RowStyles(2).Height = 80

                End If

                'Carica i dati
                If Not CaricaDati(_VoceMenu.StringaSQL, Errore) Then
                    ' A failed data load shows the error and ends setup here, so the button states
                    ' and the per-type views below are never set up.
                    FM.VisualizzaErrore(Errore.MessaggioErrore)
                    Exit Sub
                End If

                ' La pulsante nuovo non è visibile
                If Not NT.NPER(_VoceMenu.Modulo.TabellaDB.Editabile) Then
                    ' When NT.NPER of Editabile is false, the new-record button is greyed and
                    ' disabled, and its picture and link are hidden.
                    SimpleButton2.Appearance.BackColor = Color.Silver
                    SimpleButton2.Enabled = False

                    PictureBox1.Visible = False

                    HyperlinkLabelControl1.Visible = False
                End If

                If _VoceMenu.Modulo.TabellaDB.RecordDerivativi Then

                    ' Column 3 of TableLayoutPanel10 collapses to width 0 for tables with
                    ' RecordDerivativi and is set to 100 otherwise.
                    TableLayoutPanel10.ColumnStyles(3).Width = 0

                Else

                    TableLayoutPanel10.ColumnStyles(3).Width = 100

                End If

                If _VoceMenu.Modulo.TipoModulo = CDati.TipoModulo.Anagrafica Then

                    'Durante lo sviluppo della parte enterprise gestisco la non modificabilità dei campi File
                    ' nelle Anagrafiche. Il discorso è che i file devono essere caricati sui singoli registri
                    ' da opportuni moduli (moduli di tipo Contenitore File).
                    ' Quì implementiamo quello che manca, solo a scopo cautelativo.

                    For Each CampoGriglia As DevExpress.XtraGrid.Columns.GridColumn In CTabella1.VistaGriglia.Columns
                        ' Only for Anagrafica modules, File-type columns are made read-only in the
                        ' grid, and columns whose Tag is Nothing are skipped.
                        Dim ControlCampo = DirectCast(CampoGriglia.Tag, CDati.CCampoControllo)
                        If Not IsNothing(ControlCampo) Then
                            If ControlCampo.TipoCampo = CDati.TipoCampo.File Then
                                CampoGriglia.OptionsColumn.AllowEdit = False
                            End If
                        End If
                    Next

                End If

                ' Each module type keeps only its own view. The list types (Anagrafica, Documento,
                ' Tabella) clear tab pages 2 to 4 and dispose the scheduler with its date
                ' navigator, the map and the gallery. After Dispose each field is set to Nothing,
                ' which the IsNothing checks here and in ImpostaGalleria rely on.
                If _VoceMenu.Modulo.TipoModulo = CDati.TipoModulo.Anagrafica Or _VoceMenu.Modulo.TipoModulo = CDati.TipoModulo.Documento Or _VoceMenu.Modulo.TipoModulo = CDati.TipoModulo.Tabella Then

                    XtraTabPage2.Controls.Clear()
                    XtraTabPage3.Controls.Clear()
                    XtraTabPage4.Controls.Clear()

                    If Not IsNothing(schedulerControl1) Then
                        schedulerControl1.Dispose()
                        schedulerControl1 = Nothing
                        DateNavigator1.Dispose()
                        DateNavigator1 = Nothing
                    End If

                    If Not IsNothing(mapControl1) Then
                        mapControl1.Dispose()
                        mapControl1 = Nothing
                    End If

                    If Not IsNothing(GrigliaGalleria) Then
                        GrigliaGalleria.Dispose()
                        GrigliaGalleria = Nothing
                    End If

                End If

                ' Agenda keeps the scheduler on tab page 2, shows both extra buttons and sets
                ' VisualizzaTabella to False. VIEW is read with Val, so a non-numeric value
                ' selects view 0.
                If _VoceMenu.Modulo.TipoModulo = CDati.TipoModulo.Agenda Then

                    XtraTabPage3.Controls.Clear()
                    XtraTabPage4.Controls.Clear()

                    If Not IsNothing(mapControl1) Then
                        mapControl1.Dispose()
                        mapControl1 = Nothing
                    End If

                    If Not IsNothing(GrigliaGalleria) Then
                        GrigliaGalleria.Dispose()
                        GrigliaGalleria = Nothing
                    End If

                    SimpleButton3.Visible = True
                    SimpleButton4.Visible = True

                    XtraTabControl1.SelectedTabPage = XtraTabPage2

                    VisualizzaTabella = False

                    ImpostaAgenda()

                    If _VoceMenu.Modulo.Parametri.ContainsKey("VIEW") Then
                        VisualizzaTipoAgenda(Val(_VoceMenu.Modulo.Parametri("VIEW")), False)
                    End If

                End If

                ' Mappa moves mapControl1 into the right panel of SplitContainer1 and uncollapses
                ' that panel, and button 3 becomes "Zoom". ImpostaMappa binds the points before
                ' CentraMappa is first called.
                If _VoceMenu.Modulo.TipoModulo = CDati.TipoModulo.Mappa Then

                    XtraTabPage2.Controls.Clear()
                    XtraTabPage4.Controls.Clear()

                    SplitContainer1.Panel2.Controls.Add(mapControl1)

                    SplitContainer1.Panel2Collapsed = False

                    If Not IsNothing(schedulerControl1) Then
                        schedulerControl1.Dispose()
                        schedulerControl1 = Nothing
                        DateNavigator1.Dispose()
                        DateNavigator1 = Nothing
                    End If

                    If Not IsNothing(GrigliaGalleria) Then
                        GrigliaGalleria.Dispose()
                        GrigliaGalleria = Nothing
                    End If

                    SimpleButton3.Visible = True

                    SimpleButton3.Text = "Zoom"

                    XtraTabControl1.SelectedTabPage = XtraTabPage1

                    XtraTabControl1.Refresh()

                    VisualizzaTabella = False

                    ImpostaMappa()

                    CentraMappa()

                End If

                ' Galleria keeps the gallery on tab page 4, and button 4 gets the translated
                ' GALLERY text with no image. ImpostaGalleria runs after CaricaDati, so it binds
                ' to data already loaded.
                If _VoceMenu.Modulo.TipoModulo = CDati.TipoModulo.Galleria Then

                    XtraTabPage2.Controls.Clear()
                    XtraTabPage3.Controls.Clear()

                    If Not IsNothing(schedulerControl1) Then
                        schedulerControl1.Dispose()
                        schedulerControl1 = Nothing
                        DateNavigator1.Dispose()
                        DateNavigator1 = Nothing
                    End If

                    If Not IsNothing(mapControl1) Then
                        mapControl1.Dispose()
                        mapControl1 = Nothing
                    End If

                    SimpleButton3.Visible = True

                    SimpleButton4.Text = NT.TR("GALLERY")
                    SimpleButton4.Image = Nothing

                    SimpleButton4.Visible = True

                    XtraTabControl1.SelectedTabPage = XtraTabPage4

                    VisualizzaTabella = False

                    ImpostaGalleria()

                End If

            End If

        Catch ex As Exception
            ' Any failure during setup is reported with code E382 and a message prefixed with the
            ' table name and module GUID in parentheses, followed by the exception text.
            Errore.CodiceErrore = "E382"
            Errore.MessaggioErrore = "(" & _VoceMenu.Modulo.NomeTabella & "-" & _VoceMenu.Modulo.GGUIDModulo & ") " & ex.Message
            FM.VisualizzaErrore(Errore.MessaggioErrore)
        End Try

    End Sub


    ' Proprietà comune

    Public Property VoceMenu() As FMain.CVoceMenu
        Get
            Return _VoceMenu
        End Get
        Set(value As FMain.CVoceMenu)
            ' Non facciamo nulla nel caso il valore assegnato sia Nothing
            If Not IsNothing(value) Then

                ' Se not nothing, controlliamo se siamo nel caso ci sia già un valore, allora
                ' va anche considerato il caso in cui la pagina sia già caricata e si debba 
                ' fare solo un aggiornamento
                If IsNothing(_VoceMenu) Then
                    ' Caso 1: per la prima volta

                    ' Inizializzo ...
                    _VoceMenu = value

                    ' In the setter, Inizializza runs only on this first assignment.
                    Inizializza()

                Else
                    ' Caso 2: posso avere o meno cambiato la voce Menu

                    ' Devo aggiornare solo se ...
                    If Not _VoceMenu.Equals(value) Then

                        ' Oppure va fatto un aggiornamento, per cui vecchia voceMenu = nuova

                        ' Il titolo va assegnato sempre
                        Label1.Text = value.Etichetta

                        ' A different item, as judged by Equals, only refreshes titles, data and
                        ' trash and archive state. Layout, info boxes and the per-type views from
                        ' the first Inizializza stay as they were.
                        Label2.Left = Label1.Left + Label1.Width - 5

                        If LCase(value.Etichetta) <> LCase(value.SottoEtichetta) Then
                            Label2.Text = value.SottoEtichetta
                        Else
                            Label2.Text = ""
                        End If

                        ' Data are reloaded with the new item's SQL before _VoceMenu is replaced;
                        ' on failure the error is shown, but the new item is still stored below.
                        If Not CaricaDati(value.StringaSQL, Errore) Then
                            FM.VisualizzaErrore(Errore.MessaggioErrore)
                        End If

                        _VoceMenu = value

                        _Cestino = _VoceMenu.Cestino

                        _NumeroArchivio = VoceMenu.NumeroArchivio

                        ' The current tree node is dropped and the tree repainted, so no node from
                        ' the previous item stays current.
                        _NodoAttuale = Nothing
                        Albero.Refresh()

                        FM.PostAggiornamentoAnagrafica(Me)
                    End If

                End If

                ' Runs after either branch. With both cached numbers at 0,
                ' FM.PostAggiornamentoAnagrafica is also called here, so after a change of item it
                ' runs twice. Assigning the same item again reaches only this call.
                If _NumeroArchivio = 0 And _Cestino = 0 Then
                    FM.PostAggiornamentoAnagrafica(Me)
                End If

            End If

        End Set
    End Property

    ''' <summary>
    ''' Write-only switch for buttons 1, 4 and 3. True enables them with their active colours, green
    ''' for SimpleButton1 and goldenrod for the other two, and False disables all three in dim grey.
    ''' There is no getter, so the state cannot be read back.
    ''' </summary>
    Public WriteOnly Property AbilitaPulsanti() As Boolean
        Set(value As Boolean)
            If value Then
                SimpleButton1.Enabled = True
                SimpleButton1.Appearance.BackColor = Color.MediumSeaGreen

                SimpleButton4.Enabled = True
                SimpleButton4.Appearance.BackColor = Color.Goldenrod

                SimpleButton3.Enabled = True
                SimpleButton3.Appearance.BackColor = Color.Goldenrod

            Else
                SimpleButton1.Enabled = False
                SimpleButton1.Appearance.BackColor = Color.DimGray

                SimpleButton4.Enabled = False
                SimpleButton4.Appearance.BackColor = Color.DimGray

                SimpleButton3.Enabled = False
                SimpleButton3.Appearance.BackColor = Color.DimGray
            End If
        End Set
    End Property

    ''' <summary>
    ''' Maps the gallery layout fields from module parameters. CPIM names the image field, read from
    ''' a "thumb_" column, so if NT.NPAR of CPIM returns Foto the image comes from thumb_Foto. DOB
    ''' names the caption field, and missing keys leave the designer field names. The gallery then
    ''' shares the main grid's data source, which is skipped when GrigliaGalleria was disposed and
    ''' set to Nothing.
    ''' </summary>
    Public Sub ImpostaGalleria()

        ' Imposta le colonne per le immagini e per le caption
        If _VoceMenu.Modulo.Parametri.ContainsKey("CPIM") Then

            layoutViewField_colPhoto.FieldName = "thumb_" & NT.NPAR(_VoceMenu.Modulo.Parametri("CPIM"))

        End If

        If _VoceMenu.Modulo.Parametri.ContainsKey("DOB") Then

            layoutViewField_colCaption.FieldName = NT.NPAR(_VoceMenu.Modulo.Parametri("DOB"))

        End If

        ' E infine facciamo la copia della sorgente dati nella galleria
        If (Not IsNothing(GrigliaGalleria)) Then

            GrigliaGalleria.DataSource = Tabella.Griglia.DataSource

        End If

    End Sub

    ''' <summary>
    ''' Puts map tiles from an OpenStreetMap provider on the TilesLayer layer, and points on the
    ''' punti layer fed by a ListSourceDataAdapter over CTabella1.TabellaDati. It needs mapControl1
    ''' to still exist, and only the Mappa branch of Inizializza leaves it undisposed.
    ''' </summary>
    Public Sub ImpostaMappa()

        ' CPTXT, CPGPS and LMAP are read without a key check. Any exception here stops setup at
        ' the failing step and its message is shown.
        Try

            Dim tilesProvider As New DevExpress.XtraMap.OpenStreetMapDataProvider()

            DirectCast(mapControl1.Layers("TilesLayer"), DevExpress.XtraMap.ImageTilesLayer).DataProvider = tilesProvider

            tilesProvider.Kind = CType(13, DevExpress.XtraMap.OpenStreetMapKind)

            Dim Marker As DevExpress.XtraMap.VectorItemsLayer
            Marker = mapControl1.Layers("punti")

            ' Every DataLoaded of the points layer calls ValoriCambiatiMappa, which recentres the
            ' map. The handler is attached before the data source is set.
            AddHandler ((CType(Marker, DevExpress.XtraMap.LayerBase))).DataLoaded, AddressOf ValoriCambiatiMappa

            Dim infoSource As New DevExpress.XtraMap.ListSourceDataAdapter()

            Marker.Data = infoSource

            Dim tmpPunta As String = ""
            Dim tmpPuntb As String = ""
            If _VoceMenu.Modulo.Parametri.ContainsKey("LAT") Then
                tmpPunta = NT.NPAR(_VoceMenu.Modulo.Parametri("LAT"))
            End If

            If _VoceMenu.Modulo.Parametri.ContainsKey("LNG") Then
                tmpPuntb = NT.NPAR(_VoceMenu.Modulo.Parametri("LNG"))
            End If

            ' Explicit LAT and LNG column names are used only when both are present, non-empty and
            ' not "[]". Otherwise both coordinates come from CPGPS with lat_ and lng_ prefixes, so
            ' NT.NPAR of CPGPS returning Sede gives lat_Sede and lng_Sede. One valid value with
            ' the other missing still falls back for both.
            If tmpPunta <> "" And tmpPuntb <> "" And tmpPunta <> "[]" And tmpPuntb <> "[]" Then
                infoSource.Mappings.Latitude = tmpPunta
                infoSource.Mappings.Longitude = tmpPuntb
            Else
                infoSource.Mappings.Latitude = "lat_" & NT.NPAR(_VoceMenu.Modulo.Parametri("CPGPS"))
                infoSource.Mappings.Longitude = "lng_" & NT.NPAR(_VoceMenu.Modulo.Parametri("CPGPS"))
            End If
            infoSource.Mappings.Text = NT.NPAR(_VoceMenu.Modulo.Parametri("CPTXT"))
            ' The item type mapping and the gguid attribute added below both read the table's
            ' gguid column.
            infoSource.Mappings.Type = "gguid"

            infoSource.DefaultMapItemType = CType(10, DevExpress.XtraMap.MapItemType)

            ' MI prendo il campo colore, se esiste
            CampoColoriMappa = DB.CreaCCampo(NT.Sistema, _VoceMenu.Modulo.TabellaDB.NomeTabella, NT.NPAR(_VoceMenu.Modulo.Parametri("LMAP")))

            ' Se esiste, allora lo utilizzo per la gestione dei colori
            If Not IsNothing(CampoColoriMappa) Then

                ' Colours are loaded from a stored list only when the LMAP field has a glist
                ' parameter. The colore attribute is mapped to that field whenever the field
                ' exists.
                If CampoColoriMappa.Parametri.ContainsKey("glist") Then

                    ColoriMappa = DB.RecuperaElenco(CampoColoriMappa.Parametri("glist"), NT.Sistema, Errore)

                End If

                infoSource.AttributeMappings.Add(New DevExpress.XtraMap.MapItemAttributeMapping("colore", CampoColoriMappa.NomeCampo))

            End If

            infoSource.AttributeMappings.Add(New DevExpress.XtraMap.MapItemAttributeMapping("gguid", "gguid"))

            ' The indirizzo attribute reads the CPGPS field itself, while the coordinates use its
            ' lat_ and lng_ columns unless LAT and LNG are set.
            infoSource.AttributeMappings.Add(New DevExpress.XtraMap.MapItemAttributeMapping("indirizzo", NT.NPAR(_VoceMenu.Modulo.Parametri("CPGPS"))))

            ' Assigned last, once every mapping and the DataLoaded handler are in place.
            infoSource.DataSource = CTabella1.TabellaDati

        Catch ex As Exception
            ' Unlike Inizializza, no error code is set here; only the prefixed message is shown.
            Errore.MessaggioErrore = "(" & _VoceMenu.Modulo.NomeTabella & "-" & _VoceMenu.Modulo.GGUIDModulo & ") " & ex.Message
            FM.VisualizzaErrore(Errore.MessaggioErrore)
        End Try


    End Sub

    ''' <summary>
    ''' Parameterless handler for the points layer's DataLoaded event; Visual Basic's relaxed
    ''' delegate conversion lets it stand in for the event's full signature.
    ''' </summary>
    Private Sub ValoriCambiatiMappa()

        CentraMappa()

    End Sub

End Class
