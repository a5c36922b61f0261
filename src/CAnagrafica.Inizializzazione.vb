Imports DevExpress.Utils
Imports DevExpress.XtraBars
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.Spreadsheet
Imports DevExpress.XtraTreeList.Nodes
Imports System.Net.Mail
Imports DevExpress.XtraPivotGrid
Imports System.Web
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraPrinting
Imports System.Drawing.Printing
Imports DevExpress.XtraScheduler
Imports DevExpress.XtraScheduler.Commands
Imports DevExpress.XtraScheduler.Commands.Internal
Imports DevExpress.Printing
Imports NCalc
Imports DevExpress.XtraGrid.Views.Layout
Imports DevExpress.XtraReports.UI
Imports DevExpress.XtraEditors.Mask
Imports DevExpress.XtraPrinting.Control
Imports DevExpress.XtraEditors
Imports D = DevExpress.XtraSpreadsheet.Model.DataValidationInfo
Imports DevExpress.XtraCharts.Designer.Native
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraCharts
Imports DevExpress.DXperience.Demos
Imports DevExpress.Utils.Frames
Imports Microsoft.VisualBasic.Logging
Imports DevExpress.XtraScheduler.Outlook.Interop


Partial Class CAnagrafica : Inherits UserControl : Implements IPagina

    ''' <summary>
    ''' Only a non-null value is acted on. The first assignment stores the item and runs the full
    ''' Inizializza setup. A later, different item keeps the existing controls: it relabels the
    ''' header and reloads the grid with the new item's StringaSQL. Reassigning an equal item skips
    ''' all of that. CaricaDati runs before _VoceMenu is replaced, so during that call _VoceMenu
    ''' still refers to the previous item.
    ''' </summary>
    Property VoceMenu As FMain.CVoceMenu Implements IPagina.VoceMenu
        Get
            Return _VoceMenu
        End Get
        Set(ByVal value As FMain.CVoceMenu)
            If Not IsNothing(value) Then
                If IsNothing(_VoceMenu) Then
                    _VoceMenu = value
                    Inizializza()
                Else
                    If Not _VoceMenu.Equals(value) Then
                        Label1.Text = value.Etichetta
                        ' Places the subtitle just after the title, overlapping it by 5 pixels.
                        ' For example, Left 10 and Width 120 put Label2 at 125.
                        Label2.Left = Label1.Left + Label1.Width - 5
                        ' The subtitle shows only when it differs from the title ignoring case. A
                        ' label "Clienti" with subtitle "CLIENTI" leaves Label2 empty.
                        If LCase(value.Etichetta) <> LCase(value.SottoEtichetta) Then
                            Label2.Text = value.SottoEtichetta
                        Else
                            Label2.Text = ""
                        End If
                        ' A failed reload is reported but does not stop the switch; the new item
                        ' is still stored below.
                        If Not CaricaDati(value.StringaSQL, Errore) Then
                            FM.VisualizzaErrore(Errore.MessaggioErrore)
                        End If
                        ' _VoceMenu must be assigned before the next lines, because
                        ' _NumeroArchivio is read through the VoceMenu getter and would otherwise
                        ' take the old item's archive number.
                        _VoceMenu = value
                        _Cestino = _VoceMenu.Cestino
                        _NumeroArchivio = VoceMenu.NumeroArchivio
                        ' Clearing the current tree node and refreshing Albero drops any selection
                        ' that belonged to the previous item.
                        _NodoAttuale = Nothing
                        Albero.Refresh()
                        FM.PostAggiornamentoAnagrafica(Me)
                    End If
                End If
                ' Runs for every non-null assignment, first or repeated, whenever both the archive
                ' number and the Cestino value are 0. After a changed item with those values,
                ' PostAggiornamentoAnagrafica is therefore called a second time.
                If (_NumeroArchivio = 0) And (_Cestino = 0) Then FM.PostAggiornamentoAnagrafica(Me)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Builds the whole screen from _VoceMenu in this order: header, grid options, tree, total and
    ''' partial boxes, data load, button states, then the module-specific view (agenda, map or
    ''' gallery). It must run after _VoceMenu is set, since every step reads it. Any exception is
    ''' reported under code E382.
    ''' </summary>
    Public Sub Inizializza()
        Dim Colonna As DevExpress.XtraGrid.Columns.GridColumn
        Dim i As Integer

        Try
            ' When called from a thread other than the one that owns Label1, the method re-enters
            ' itself through a CallBackInizializza delegate passed to Invoke. All control changes
            ' below then happen on the owning thread.
            If Label1.InvokeRequired Then
                Dim d As New CallBackInizializza(AddressOf Inizializza)
                FM.Invoke(d)
            Else
                Label1.Text = _VoceMenu.Etichetta
                Label2.Left = Label1.Left + Label1.Width - 5
                If LCase(_VoceMenu.Etichetta) <> LCase(_VoceMenu.SottoEtichetta) Then
                    Label2.Text = _VoceMenu.SottoEtichetta
                Else
                    Label2.Text = ""
                End If

                ' Items with linked archives get wider columns 4 and 5 in the button bar, and a
                ' 20-pixel top margin on SimpleButton1 and SimpleButton5.
                If _VoceMenu.Archivi.Count > 0 Then
                    TableLayoutPanel10.ColumnStyles.Item(4).Width = 100
                    TableLayoutPanel10.ColumnStyles.Item(5).Width = 110
                    SimpleButton1.Margin = New Padding(0, 20, 5, 8)
                    SimpleButton5.Margin = New Padding(0, 20, 15, 8)
                End If
                'Post assegnazione di voceMenu al controllo Tabella
                CTabella1.ColonnaIND = True
                CTabella1.NomeTabella = _VoceMenu.Modulo.NomeTabella

                HyperlinkLabelControl1.Text = _VoceMenu.Modulo.TabellaDB.EtichettaNuovo
                HyperlinkLabelControl2.Text = NT.TR("IMPORT")

                ' Missing parameter dictionaries are replaced with empty ones, so every
                ' ContainsKey lookup below works on modules that define no parameters.
                If IsNothing(_VoceMenu.Modulo.Parametri) Then _VoceMenu.Modulo.Parametri = New Dictionary(Of String, Object)
                If IsNothing(_VoceMenu.Modulo.TabellaDB.Parametri) Then _VoceMenu.Modulo.TabellaDB.Parametri = New Dictionary(Of String, Object)

                ' "AW" equal to 1 turns column auto width on and any other value turns it off.
                ' Without the key the grid keeps its own setting.
                If _VoceMenu.Modulo.TabellaDB.Parametri.ContainsKey("AW") Then
                    If _VoceMenu.Modulo.TabellaDB.Parametri.Item("AW") = 1 Then
                        CTabella1.VistaGriglia.OptionsView.ColumnAutoWidth = True
                    Else
                        CTabella1.VistaGriglia.OptionsView.ColumnAutoWidth = False
                    End If
                End If

                ' These copies of Cestino and NumeroArchivio are what the VoceMenu setter later
                ' tests for the 0 and 0 case.
                _Cestino = _VoceMenu.Cestino
                _NumeroArchivio = VoceMenu.NumeroArchivio

                ' "TREE" holds two entries. Index 1 names the grid field the tree is bound to, and
                ' index 0 is passed to CaricaAlbero. The tree is shown only if that field exists
                ' for the table and its Visualizzabile setting passes NT.NPER. A CaricaAlbero
                ' failure is shown, but setup goes on.
                If _VoceMenu.Modulo.Parametri.ContainsKey("TREE") Then
                    If _VoceMenu.Modulo.Parametri.Item("TREE").count > 0 Then
                        NomeCampoAlbero = NT.NPAR(_VoceMenu.Modulo.Parametri.Item("TREE")(1))
                        Dim campoA As CDati.CCampo = DB.CreaCCampo(NT.Sistema, _VoceMenu.Modulo.NomeTabella, NomeCampoAlbero)
                        If Not IsNothing(campoA) Then
                            If NT.NPER(campoA.Visualizzabile) Then
                                VisualizzaAlbero = True
                                If Not CaricaAlbero(_VoceMenu.Modulo.Parametri.Item("TREE")(0), Errore) Then FM.VisualizzaErrore(Errore.MessaggioErrore)
                            End If
                        End If
                    End If
                End If

                ' Becomes True once at least one info box has been added. Only then are the boxes
                ' placed into the layout.
                Dim TotaliDataAggiunto As Boolean = False
                ' All boxes need a non-empty "TOTDATA", and every box shares that date field. Each
                ' value field then adds one box.
                If _VoceMenu.Modulo.Parametri.ContainsKey("TOTDATA") Then
                    If _VoceMenu.Modulo.Parametri.Item("TOTDATA") <> "" Then
                        If _VoceMenu.Modulo.Parametri.ContainsKey("FIELDT") Then
                            If _VoceMenu.Modulo.Parametri.Item("FIELDT") <> "" Then
                                ' The total box needs a non-empty "FIELDT" and a grid column of
                                ' that name. Its "FSQL" filter is applied only when the module is
                                ' not of type Tabella.
                                Dim boxinfo As New CBoxInfo
                                boxinfo.Tipo = CBoxInfo.TipoBoxInfo.Totale
                                boxinfo.CampoData = NT.NPAR(_VoceMenu.Modulo.Parametri.Item("TOTDATA"))
                                boxinfo.CampoValore = NT.NPAR(_VoceMenu.Modulo.Parametri.Item("FIELDT"))

                                If _VoceMenu.Modulo.Parametri.ContainsKey("TEXTTOT") Then
                                    boxinfo.GroupControl1.Text = _VoceMenu.Modulo.Parametri.Item("TEXTTOT")
                                End If
                                If _VoceMenu.Modulo.Parametri.ContainsKey("FSQL") And _VoceMenu.Modulo.TipoModulo <> CDati.TipoModulo.Tabella Then
                                    boxinfo.FiltroSQL = _VoceMenu.Modulo.Parametri.Item("FSQL")
                                End If

                                ' The value column is looked up by field name. If the grid has no
                                ' such column, the total box is dropped.
                                Colonna = CTabella1.VistaGriglia.Columns.Item(boxinfo.CampoValore)
                                If Not IsNothing(Colonna) Then
                                    ' The box copies the column's display format. Colonna.Tag must
                                    ' hold a CCampoControllo, or the cast and the TipoCampo read
                                    ' fail into the E382 handler.
                                    boxinfo.Formato = Colonna.DisplayFormat
                                    If DirectCast(Colonna.Tag, CDati.CCampoControllo).TipoCampo = CDati.TipoCampo.Valuta Then
                                        boxinfo.TextEdit1.Properties.Mask.UseMaskAsDisplayFormat = True
                                        ' Only currency fields take the column's format provider
                                        ' as the mask culture. Other numeric fields use the same
                                        ' format string with the default culture.
                                        boxinfo.TextEdit1.Properties.Mask.Culture = boxinfo.Formato.Format
                                        boxinfo.TextEdit1.Properties.Mask.MaskType = MaskType.Numeric
                                        boxinfo.TextEdit1.Properties.Mask.EditMask = boxinfo.Formato.FormatString
                                    Else
                                        boxinfo.TextEdit1.Properties.Mask.UseMaskAsDisplayFormat = True
                                        boxinfo.TextEdit1.Properties.Mask.MaskType = MaskType.Numeric
                                        boxinfo.TextEdit1.Properties.Mask.EditMask = boxinfo.Formato.FormatString
                                    End If

                                    ListaBoxInfo.Add(boxinfo)
                                    TotaliDataAggiunto = True
                                End If
                            End If
                        End If
                        ' "FIELDP" adds a Parziale box with label "TEXTP". Unlike the total, its
                        ' filter "FSQLP" applies whatever the module type. It is dropped when no
                        ' grid column matches.
                        If _VoceMenu.Modulo.Parametri.ContainsKey("FIELDP") Then
                            If _VoceMenu.Modulo.Parametri.Item("FIELDP") <> "" Then
                                Dim boxinfo As New CBoxInfo
                                boxinfo.Tipo = CBoxInfo.TipoBoxInfo.Parziale
                                boxinfo.CampoData = NT.NPAR(_VoceMenu.Modulo.Parametri.Item("TOTDATA"))
                                boxinfo.CampoValore = NT.NPAR(_VoceMenu.Modulo.Parametri.Item("FIELDP"))
                                If _VoceMenu.Modulo.Parametri.ContainsKey("TEXTP") Then
                                    boxinfo.GroupControl1.Text = _VoceMenu.Modulo.Parametri.Item("TEXTP")
                                End If
                                If _VoceMenu.Modulo.Parametri.ContainsKey("FSQLP") Then
                                    boxinfo.FiltroSQL = _VoceMenu.Modulo.Parametri.Item("FSQLP")
                                End If

                                Colonna = CTabella1.VistaGriglia.Columns.Item(boxinfo.CampoValore)
                                If Not IsNothing(Colonna) Then
                                    boxinfo.Formato = Colonna.DisplayFormat
                                    If DirectCast(Colonna.Tag, CDati.CCampoControllo).TipoCampo = CDati.TipoCampo.Valuta Then
                                        boxinfo.TextEdit1.Properties.Mask.UseMaskAsDisplayFormat = True
                                        boxinfo.TextEdit1.Properties.Mask.Culture = boxinfo.Formato.Format
                                        boxinfo.TextEdit1.Properties.Mask.MaskType = MaskType.Numeric
                                        boxinfo.TextEdit1.Properties.Mask.EditMask = boxinfo.Formato.FormatString
                                    Else
                                        boxinfo.TextEdit1.Properties.Mask.UseMaskAsDisplayFormat = True
                                        boxinfo.TextEdit1.Properties.Mask.MaskType = MaskType.Numeric
                                        boxinfo.TextEdit1.Properties.Mask.EditMask = boxinfo.Formato.FormatString
                                    End If


                                    ListaBoxInfo.Add(boxinfo)
                                    TotaliDataAggiunto = True
                                End If
                            End If
                        End If
                        ' "FIELDN" adds a second Parziale box, labelled "TEXTN" and filtered by
                        ' "FSQLN".
                        If _VoceMenu.Modulo.Parametri.ContainsKey("FIELDN") Then
                            If _VoceMenu.Modulo.Parametri.Item("FIELDN") <> "" Then
                                Dim boxinfo As New CBoxInfo
                                boxinfo.Tipo = CBoxInfo.TipoBoxInfo.Parziale
                                boxinfo.CampoData = NT.NPAR(_VoceMenu.Modulo.Parametri.Item("TOTDATA"))
                                boxinfo.CampoValore = NT.NPAR(_VoceMenu.Modulo.Parametri.Item("FIELDN"))
                                If _VoceMenu.Modulo.Parametri.ContainsKey("TEXTN") Then
                                    boxinfo.GroupControl1.Text = _VoceMenu.Modulo.Parametri.Item("TEXTN")
                                End If
                                If _VoceMenu.Modulo.Parametri.ContainsKey("FSQLN") Then
                                    boxinfo.FiltroSQL = _VoceMenu.Modulo.Parametri.Item("FSQLN")
                                End If

                                Colonna = CTabella1.VistaGriglia.Columns.Item(boxinfo.CampoValore)
                                If Not IsNothing(Colonna) Then
                                    boxinfo.Formato = Colonna.DisplayFormat
                                    If DirectCast(Colonna.Tag, CDati.CCampoControllo).TipoCampo = CDati.TipoCampo.Valuta Then
                                        boxinfo.TextEdit1.Properties.Mask.UseMaskAsDisplayFormat = True
                                        boxinfo.TextEdit1.Properties.Mask.Culture = boxinfo.Formato.Format
                                        boxinfo.TextEdit1.Properties.Mask.MaskType = MaskType.Numeric
                                        boxinfo.TextEdit1.Properties.Mask.EditMask = boxinfo.Formato.FormatString
                                    Else
                                        boxinfo.TextEdit1.Properties.Mask.UseMaskAsDisplayFormat = True
                                        boxinfo.TextEdit1.Properties.Mask.MaskType = MaskType.Numeric
                                        boxinfo.TextEdit1.Properties.Mask.EditMask = boxinfo.Formato.FormatString
                                    End If

                                    ListaBoxInfo.Add(boxinfo)
                                    TotaliDataAggiunto = True
                                End If
                            End If
                        End If
                    End If
                End If

                If TotaliDataAggiunto Then
                    ' Boxes fill the rightmost columns of TableLayoutPanel7 in the order they were
                    ' added. With 5 columns and 2 boxes, i starts at 3, so they land in columns 3
                    ' and 4.
                    i = TableLayoutPanel7.ColumnCount - ListaBoxInfo.Count
                    For Each boxinfo As CBoxInfo In ListaBoxInfo
                        TableLayoutPanel7.Controls.Add(boxinfo, i, 0)
                        boxinfo.Margin = New Padding(15, 0, 15, 15)
                        boxinfo.Dock = DockStyle.Fill
                        i = i + 1
                    Next
                    'Default altezza
                    TableLayoutPanel1.RowStyles(2).Height = 80
                End If

                ' Grid data is loaded only after the boxes exist. On failure the method stops
                ' here, leaving buttons and module views unconfigured.
                If Not CaricaDati(_VoceMenu.StringaSQL, Errore) Then
                    FM.VisualizzaErrore(Errore.MessaggioErrore)
                    Exit Sub
                End If
                ' The import link stays visible only for tables of the Anagrafica type, and only
                ' while OpzioniBase is on.
                If (_VoceMenu.Modulo.TabellaDB.TipoTabella <> CDati.TipoModulo.Anagrafica) Or (Not NT.Sistema.OpzioniBase) Then HyperlinkLabelControl2.Visible = False

                ' SimpleButton2, PictureBox1 and both links are affected here. AbilitaPulsanti
                ' never touches SimpleButton2, so it stays disabled.
                If Not NT.NPER(_VoceMenu.Modulo.TabellaDB.Editabile) Then 'Disabilitare tutti gli elementi
                    SimpleButton2.Appearance.BackColor = Color.Silver
                    SimpleButton2.Enabled = False
                    PictureBox1.Visible = False
                    HyperlinkLabelControl1.Visible = False
                    HyperlinkLabelControl2.Visible = False
                End If

                ' Tables with RecordDerivativi collapse column 3 of the button bar to zero width;
                ' all others give it 100.
                If _VoceMenu.Modulo.TabellaDB.RecordDerivativi Then
                    TableLayoutPanel10.ColumnStyles.Item(3).Width = 0
                Else
                    TableLayoutPanel10.ColumnStyles.Item(3).Width = 100
                End If

                ' In Anagrafica modules, File columns are made read-only in the grid while still
                ' shown.
                If _VoceMenu.Modulo.TipoModulo = CDati.TipoModulo.Anagrafica Then
                    For Each Colonna In CTabella1.VistaGriglia.Columns
                        Dim Campo As CDati.CCampoControllo = CType(Colonna.Tag, CDati.CCampoControllo)
                        If Not IsNothing(Campo) Then
                            If Campo.TipoCampo = CDati.TipoCampo.File Then
                                Colonna.OptionsColumn.AllowEdit = False
                            End If
                        End If
                    Next
                End If

                ' Plain list modules remove the agenda, map and gallery tab contents and dispose
                ' their controls. Each field is set to Nothing so later IsNothing checks skip it.
                ' DateNavigator1 is disposed only together with schedulerControl1.
                If _VoceMenu.Modulo.TipoModulo = CDati.TipoModulo.Anagrafica Or _VoceMenu.Modulo.TipoModulo = CDati.TipoModulo.Documento Or
                    _VoceMenu.Modulo.TipoModulo = CDati.TipoModulo.Tabella Then
                    XtraTabPage2.Controls.Clear()
                    XtraTabPage3.Controls.Clear()
                    XtraTabPage4.Controls.Clear()
                    If Not IsNothing(schedulerControl1) Then schedulerControl1.Dispose() : schedulerControl1 = Nothing : DateNavigator1.Dispose() : DateNavigator1 = Nothing
                    If Not IsNothing(mapControl1) Then mapControl1.Dispose() : mapControl1 = Nothing
                    If Not IsNothing(GrigliaGalleria) Then GrigliaGalleria.Dispose() : GrigliaGalleria = Nothing
                End If

                ' The agenda keeps XtraTabPage2 and selects it, then sets up the scheduler.
                If _VoceMenu.Modulo.TipoModulo = CDati.TipoModulo.Agenda Then
                    XtraTabPage3.Controls.Clear()
                    XtraTabPage4.Controls.Clear()
                    If Not IsNothing(mapControl1) Then mapControl1.Dispose() : mapControl1 = Nothing
                    If Not IsNothing(GrigliaGalleria) Then GrigliaGalleria.Dispose() : GrigliaGalleria = Nothing
                    SimpleButton3.Visible = True
                    SimpleButton4.Visible = True
                    XtraTabControl1.SelectedTabPage = XtraTabPage2
                    VisualizzaTabella = False
                    ImpostaAgenda()
                    ' "VIEW" goes through Val, so "2" gives 2 and non-numeric text gives 0.
                    If _VoceMenu.Modulo.Parametri.ContainsKey("VIEW") Then
                        VisualizzaTipoAgenda(Val(_VoceMenu.Modulo.Parametri.Item("VIEW")), False)
                    End If
                End If

                ' The map is moved into the second panel of SplitContainer1 beside the grid, and
                ' the first tab stays selected. Adding a control to a new parent removes it from
                ' its previous one. ImpostaMappa must run before CentraMappa so the points layer
                ' is bound first.
                If _VoceMenu.Modulo.TipoModulo = CDati.TipoModulo.Mappa Then
                    XtraTabPage2.Controls.Clear()
                    XtraTabPage4.Controls.Clear()
                    SplitContainer1.Panel2.Controls.Add(mapControl1)
                    SplitContainer1.Panel2Collapsed = False
                    If Not IsNothing(schedulerControl1) Then schedulerControl1.Dispose() : schedulerControl1 = Nothing : DateNavigator1.Dispose() : DateNavigator1 = Nothing
                    If Not IsNothing(GrigliaGalleria) Then GrigliaGalleria.Dispose() : GrigliaGalleria = Nothing
                    SimpleButton3.Visible = True
                    SimpleButton3.Text = "Zoom"
                    XtraTabControl1.SelectedTabPage = XtraTabPage1
                    XtraTabControl1.Refresh()
                    VisualizzaTabella = False
                    ImpostaMappa()
                    CentraMappa()
                End If

                ' The gallery keeps XtraTabPage4 and selects it. SimpleButton4 gets a translated
                ' caption with no image.
                If _VoceMenu.Modulo.TipoModulo = CDati.TipoModulo.Galleria Then
                    XtraTabPage2.Controls.Clear()
                    XtraTabPage3.Controls.Clear()
                    If Not IsNothing(schedulerControl1) Then schedulerControl1.Dispose() : schedulerControl1 = Nothing : DateNavigator1.Dispose() : DateNavigator1 = Nothing
                    If Not IsNothing(mapControl1) Then mapControl1.Dispose() : mapControl1 = Nothing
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
            ' The message is prefixed with the table name and module GUID, for example
            ' "(clienti-G1) Object reference not set...".
            Errore.CodiceErrore = "E382"
            Errore.MessaggioErrore = "(" & _VoceMenu.Modulo.NomeTabella & "-" & _VoceMenu.Modulo.GGUIDModulo & ") " & ex.Message
            FM.VisualizzaErrore(Errore.MessaggioErrore)
        End Try
    End Sub

    ''' <summary>
    ''' Write-only switch for SimpleButton1, SimpleButton3 and SimpleButton4. True gives green and
    ''' goldenrod backgrounds, False disables them on dim gray. SimpleButton2 is left as Inizializza
    ''' set it.
    ''' </summary>
    Public WriteOnly Property AbilitaPulsanti As Boolean
        Set(ByVal value As Boolean)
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
    ''' Binds the gallery layout view to the table's rows. It must run only when GrigliaGalleria
    ''' exists, which holds in the Galleria branch of Inizializza.
    ''' </summary>
    Public Sub ImpostaGalleria()
#Disable Warning BC42016 ' Conversione implicita da "Object" a "String".
        ' The photo field is the "CPIM" field with a "thumb_" prefix. A CPIM of "foto" binds
        ' "thumb_foto". "DOB" names the caption field, and each field keeps its designer binding
        ' when its key is absent.
        If _VoceMenu.Modulo.Parametri.ContainsKey("CPIM") Then layoutViewField_colPhoto.FieldName = "thumb_" & NT.NPAR(_VoceMenu.Modulo.Parametri.Item("CPIM"))
        If _VoceMenu.Modulo.Parametri.ContainsKey("DOB") Then layoutViewField_colCaption.FieldName = NT.NPAR(_VoceMenu.Modulo.Parametri.Item("DOB"))
#Enable Warning BC42016 ' Conversione implicita da "Object" a "String".
        ' The gallery takes the same DataSource object as Tabella.Griglia, so both list the same
        ' rows.
        GrigliaGalleria.DataSource = Tabella.Griglia.DataSource
    End Sub

    ''' <summary>
    ''' Configures the map: a new OpenStreetMap provider for the "TilesLayer" tiles, and a list data
    ''' adapter on the "punti" layer that turns each row of CTabella1.TabellaDati into a point.
    ''' </summary>
    Public Sub ImpostaMappa()
        Dim listSourceDataAdapter As DevExpress.XtraMap.ListSourceDataAdapter
        Dim layer As DevExpress.XtraMap.VectorItemsLayer
        Dim provider As DevExpress.XtraMap.OpenStreetMapDataProvider
        Try
            provider = New DevExpress.XtraMap.OpenStreetMapDataProvider
            CType(mapControl1.Layers("TilesLayer"), DevExpress.XtraMap.ImageTilesLayer).DataProvider = provider
            provider.Kind = CType(13, DevExpress.XtraMap.OpenStreetMapKind)

            'Punti di interesse
            layer = CType(mapControl1.Layers("punti"), DevExpress.XtraMap.VectorItemsLayer)
            ' When the points layer finishes loading data, the map is recentred through
            ' ValoriCambiatiMappa.
            AddHandler layer.DataLoaded, AddressOf ValoriCambiatiMappa

            listSourceDataAdapter = New DevExpress.XtraMap.ListSourceDataAdapter
            layer.Data = listSourceDataAdapter
            Dim lat As String = ""
            Dim lng As String = ""
            ' "CPTXT", "LMAP" and "CPGPS" are read below without a ContainsKey check, so map
            ' modules must define them. "LAT" and "LNG" are optional.
            If _VoceMenu.Modulo.Parametri.ContainsKey("LAT") Then lat = NT.NPAR(_VoceMenu.Modulo.Parametri.Item("LAT"))
            If _VoceMenu.Modulo.Parametri.ContainsKey("LNG") Then lng = NT.NPAR(_VoceMenu.Modulo.Parametri.Item("LNG"))

            ' Explicit columns are used only when both are non-empty and neither is "[]".
            ' Otherwise they derive from the GPS field: a CPGPS of "sede" maps to "lat_sede" and
            ' "lng_sede".
            If lat <> "" And lng <> "" And lat <> "[]" And lng <> "[]" Then
                listSourceDataAdapter.Mappings.Latitude = lat
                listSourceDataAdapter.Mappings.Longitude = lng
            Else
                listSourceDataAdapter.Mappings.Latitude = "lat_" & NT.NPAR(_VoceMenu.Modulo.Parametri.Item("CPGPS"))
                listSourceDataAdapter.Mappings.Longitude = "lng_" & NT.NPAR(_VoceMenu.Modulo.Parametri.Item("CPGPS"))
            End If

            listSourceDataAdapter.Mappings.Text = NT.NPAR(_VoceMenu.Modulo.Parametri.Item("CPTXT"))
            ' Each point's type is mapped to the row's gguid column.
            listSourceDataAdapter.Mappings.Type = "gguid"
            listSourceDataAdapter.DefaultMapItemType = CType(10, DevExpress.XtraMap.MapItemType)

            ' "LMAP" names the field that colours the points. If that field has a "glist"
            ' parameter, its list is loaded into ColoriMappa. The field's value is exposed to map
            ' items as the "colore" attribute.
            CampoColoriMappa = DB.CreaCCampo(NT.Sistema, _VoceMenu.Modulo.TabellaDB.NomeTabella, NT.NPAR(_VoceMenu.Modulo.Parametri.Item("LMAP")))
            If Not IsNothing(CampoColoriMappa) Then
                If CampoColoriMappa.Parametri.ContainsKey("glist") Then
                    ColoriMappa = DB.RecuperaElenco(CampoColoriMappa.Parametri.Item("glist"), NT.Sistema, Errore)
                End If
                listSourceDataAdapter.AttributeMappings.Add(New DevExpress.XtraMap.MapItemAttributeMapping("colore", CampoColoriMappa.NomeCampo))

            End If
#Disable Warning BC42016 ' Conversione implicita da "Object" a "String".
            ' Every point carries its row gguid and the GPS field's value as "gguid" and
            ' "indirizzo" attributes.
            listSourceDataAdapter.AttributeMappings.Add(New DevExpress.XtraMap.MapItemAttributeMapping("gguid", "gguid"))
            listSourceDataAdapter.AttributeMappings.Add(New DevExpress.XtraMap.MapItemAttributeMapping("indirizzo", NT.NPAR(_VoceMenu.Modulo.Parametri.Item("CPGPS"))))
#Enable Warning BC42016 ' Conversione implicita da "Object" a "String".

            ' The data source is assigned last, after all mappings exist, so the points are built
            ' with the complete mappings.
            listSourceDataAdapter.DataSource = CTabella1.TabellaDati

        Catch ex As Exception
            FM.VisualizzaErrore(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The parameterless signature lets this method serve as the DataLoaded handler. It recentres
    ''' the map each time the points layer finishes loading.
    ''' </summary>
    Private Sub ValoriCambiatiMappa()
        CentraMappa()
    End Sub
End Class
