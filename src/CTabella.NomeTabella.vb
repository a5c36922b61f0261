' Builds a DevExpress grid for a database table and adapts the control to the IControlloCampo
' field interface. Setting NomeTabella drives the work: it loads the table definition through
' MMain.DB, resets the control's shared lists, applies the table's parameters, picks a saved
' column layout, and creates one grid column per shown field. It then registers sub-table, date
' and tree editors with this control, derives the read-only expression key columns, and adds
' conditional formatting rules. Most interface members are placeholders that return defaults and
' ignore assigned values; only VisibleC and ColoreBordo keep state.
Imports DevExpress.XtraEditors
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views
Imports DevExpress.XtraGrid.Views.Base.ViewInfo
Imports DevExpress.XtraGrid.Views.Grid.ViewInfo
Imports DevExpress.XtraGrid.Views.Layout
Imports DevExpress.XtraTreeList.Nodes
Imports Microsoft.VisualBasic.CompilerServices
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Partial Class CTabella
    Inherits System.Windows.Forms.UserControl
    Implements IControlloCampo

    ''' <summary>
    ''' The empty getter returns Nothing for every BloccoMODATT value, and the setter discards the
    ''' assigned value.
    ''' </summary>
    Public Property ValoreCampo(BloccoMODATT As Boolean) As Object Implements IControlloCampo.ValoreCampo
        Get

        End Get
        Set(value As Object)

        End Set
    End Property

    ''' <summary>
    ''' Always reads back as an empty string; assigned labels are not stored.
    ''' </summary>
    Public Property Etichetta As String Implements IControlloCampo.Etichetta
        Get
            Return ""
        End Get
        Set(value As String)
        End Set
    End Property

    ''' <summary>
    ''' Forwards to the control's own Visible property, so hiding through the interface hides the
    ''' whole grid control.
    ''' </summary>
    Public Property VisibleC As Boolean Implements IControlloCampo.VisibleC
        Get
            Return Me.Visible
        End Get
        Set(value As Boolean)
            Me.Visible = value
        End Set
    End Property

    ''' <summary>
    ''' Implemented privately, so it is reachable only through an IControlloCampo reference; it
    ''' always yields Nothing and ignores assignments.
    ''' </summary>
    Private Property IControlloCampo_ElencoCampi As Dictionary(Of String, CDati.CCampoControllo) Implements IControlloCampo.ElencoCampi
        Get
            Return Nothing
        End Get
        Set(value As Dictionary(Of String, CDati.CCampoControllo))

        End Set
    End Property

    ''' <summary>
    ''' Always returns Nothing.
    ''' </summary>
    Public Property Campo As CDati.CCampoControllo Implements IControlloCampo.Campo
        Get
            Return Nothing
        End Get
        Set(value As CDati.CCampoControllo)

        End Set
    End Property


    ''' <summary>
    ''' The empty getter returns False, so through this interface the control never reports itself
    ''' as mandatory.
    ''' </summary>
    Public Property Obbligatorio As Boolean Implements IControlloCampo.Obbligatorio
        Get
        End Get
        Set(value As Boolean)
        End Set
    End Property

    ''' <summary>
    ''' Returns False and ignores assignments, like Obbligatorio.
    ''' </summary>
    Public Property Bloccato As Boolean Implements IControlloCampo.Bloccato
        Get

        End Get
        Set(value As Boolean)

        End Set
    End Property

    ''' <summary>
    ''' Always returns an empty string.
    ''' </summary>
    Public Property Chiave As String Implements IControlloCampo.Chiave
        Get
            Return ""
        End Get
        Set(value As String)

        End Set
    End Property

    ''' <summary>
    ''' The empty getter yields the default Color structure (Color.Empty), and the setter discards
    ''' the value.
    ''' </summary>
    Public Property ColoreSfondoCampo As Color Implements IControlloCampo.ColoreSfondoCampo
        Get

        End Get
        Set(value As Color)

        End Set
    End Property
    Public Property ColoreCampo As Color Implements IControlloCampo.ColoreCampo
        Get
        End Get
        Set(value As Color)

        End Set
    End Property

    Public Property ColoreEtichetta As Color Implements IControlloCampo.ColoreEtichetta
        Get
        End Get
        Set(value As Color)

        End Set
    End Property

    ''' <summary>
    ''' The only colour property that keeps its value, stored in _ColoreBordo.
    ''' </summary>
    Public Property ColoreBordo As Color Implements IControlloCampo.ColoreBordo
        Get
            Return _ColoreBordo
        End Get
        Set(value As Color)
            _ColoreBordo = value
        End Set
    End Property

    ''' <summary>
    ''' Returns Nothing and ignores the assigned font; FontCampo below behaves the same way.
    ''' </summary>
    Public Property FontEtichetta As Font Implements IControlloCampo.FontEtichetta
        Get

        End Get
        Set(value As Font)

        End Set
    End Property

    Public Property FontCampo As Font Implements IControlloCampo.FontCampo
        Get

        End Get
        Set(value As Font)

        End Set
    End Property


    ''' <summary>
    ''' Assigning a name rebuilds the whole grid; Nothing is ignored entirely, while an empty string
    ''' is stored but triggers no rebuild.
    ''' </summary>
    Public Property NomeTabella As String
        Get
            Return _NomeTabella
        End Get
        Set(value As String)
            If Not IsNothing(value) Then
                _NomeTabella = value
                If _NomeTabella <> "" Then
                    Try
                        Dim Tabella As DataTable
                        Dim FirstTime As Boolean
                        Dim ElencoCampiEffettivi As List(Of String)
                        Dim hasScript As Boolean
                        Dim ToolRigaTabella As List(Of String)
                        Dim ColonnaIND As DevExpress.XtraGrid.Columns.GridColumn

                        ' The last step of the Try and the early Exit Property clear this flag,
                        ' so it stays True only when the build stops through an exception.
                        BloccaRiordinoColonne = True

                        ' The query's result is kept as TabellaDati and its rows are cleared
                        ' further down, so only its column structure carries forward.
                        Tabella = MMain.NT.Sistema.Tabella("SELECT * FROM " & _NomeTabella & " WHERE gguid='' AND eli=0")

                        CampiNONDuplicabili.Clear()
                        TabellaDati = Tabella

                        ' Columns, translation lists and non-duplicable fields are cleared before
                        ' rebuilding, so repeated assignments do not pile up columns from an
                        ' earlier table.
                        VistaGriglia.Columns.Clear()
                        ElencoCampiDaTradurre.Clear()
                        TerminiTradottiListaCheck.Clear()

                        FirstTime = False

                        ' Holds lowercase "table|field" keys, tested against each field later.
                        ElencoCampiEffettivi = MMain.NT.Sistema.ElencoCampiEffettivi(_NomeTabella)

                        SottoTabelleLocali.Clear()
                        ElencoCampi.Clear()
                        ' Every later step reads the table definition through _TabellaDB, so it
                        ' must be created before expressions, triggers and parameters are read.
                        TabellaDB = MMain.DB.CreaCTabellaDB(MMain.NT.Sistema, _NomeTabella)

                        'inserisce le espressioni della tabella
                        Espressioni.Clear()
                        ' Copies the expressions into the control's own list through an array, so
                        ' later edits to Espressioni do not touch the definition's list.
                        Espressioni.AddRange(_TabellaDB.Espressioni.ToArray)

                        TriggerLettura.Clear()
                        ' The old list object is emptied first, and then the field is pointed at
                        ' the definition's trigger list instead of being filled.
                        TriggerLettura = _TabellaDB.TriggerLettura

                        TriggerScrittura.Clear()
                        TriggerScrittura = _TabellaDB.TriggerScrittura

                        ' AW = 1 switches column auto width on and any other value switches it
                        ' off; when AW is absent the grid keeps its current setting.
                        If _TabellaDB.Parametri.ContainsKey("AW") Then
                            If _TabellaDB.Parametri("AW") = 1 Then
                                VistaGriglia.OptionsView.ColumnAutoWidth = True
                            Else
                                VistaGriglia.OptionsView.ColumnAutoWidth = False
                            End If
                        End If

                        If _TabellaDB.Parametri.ContainsKey("list_layout") Then
                            ' HR inside list_layout, when present, sets the height of every grid
                            ' row.
                            Dim List_Layout As JObject = _TabellaDB.Parametri.Item("list_layout")
                            If List_Layout.TryGetValue("HR", Nothing) Then
                                VistaGriglia.RowHeight = List_Layout("HR").ToObject(Of Integer)
                            End If
                        End If

                        ListaModificatori.Clear()
                        ChiaviModificatori.Clear()
                        If _TabellaDB.Parametri.ContainsKey("MOD") Then
                            ModificatoriValori = _TabellaDB.Parametri("MOD")
                            ' The modifiers button is shown as soon as MOD holds at least one
                            ' entry, even when entries later collapse as duplicates.
                            If ModificatoriValori.Count > 0 Then VisualizzaBottone(CTabella.TipoBottone.Modificatori) = True
                            For Each Modificatore As JObject In ModificatoriValori
                                ' Maps each normalized CPVAL to its CPMOD; when two entries share
                                ' a CPVAL only the first is kept, and its CPMOD is the only one
                                ' added to ChiaviModificatori.
                                If Not ListaModificatori.ContainsKey(MMain.NT.NPAR(Modificatore("CPVAL").ToString)) Then
                                    ListaModificatori.Add(MMain.NT.NPAR(Modificatore("CPVAL").ToString), MMain.NT.NPAR(Modificatore("CPMOD").ToString))
                                    ChiaviModificatori.Add(MMain.NT.NPAR(Modificatore("CPMOD").ToString))
                                End If
                            Next
                        End If

                        Commenti.Clear()
                        If _TabellaDB.Parametri.ContainsKey("NOTE") Then
                            Dim ArrayTemp As JArray = _TabellaDB.Parametri("NOTE")
                            For Each Commento As JObject In ArrayTemp
                                ' A note is kept only when its TAB names a table known to the
                                ' system, and the comments button appears only when at least one
                                ' note survives this filter.
                                If MMain.NT.Sistema.ListaTabelle.Contains(Commento("TAB").ToString) Then
                                    Commenti.Add(Commento)
                                End If
                            Next

                            If Commenti.Count > 0 Then VisualizzaBottone(CTabella.TipoBottone.Commenti) = True
                        End If

                        hasScript = False
                        ' The script button is shown if either the classic script list or the Lua
                        ' script list has a row-action script for this table; the first match ends
                        ' each search.
                        For Each Script In MMain.NT.Sistema.ElencoScript
                            If Script(0) = _NomeTabella And Script(1) = CPocketSell.TipoScript.AzioneRigaTabella Then
                                hasScript = True
                                Exit For
                            End If
                        Next
                        For Each Script In MMain.NT.Sistema.ElencoScriptLUA
                            If Script.NomeTabella = _NomeTabella And Script.TipoScript = CPocketSell.TipoScript.AzioneRigaTabella Then
                                hasScript = True
                                Exit For
                            End If
                        Next
                        VisualizzaBottone(CTabella.TipoBottone.Script) = hasScript

                        hasScript = False
                        ' The external-tool keys are copied into a list before looping over them;
                        ' the tools button reuses hasScript and shows only when some tool of type
                        ' TableRow targets this table.
                        ToolRigaTabella = New List(Of String)(MMain.NT.Sistema.ListaToolEsterni.Keys)
                        For Each ToolEsterno As String In ToolRigaTabella
                            If MMain.NT.Sistema.ListaToolEsterni(ToolEsterno).Type = IToolE.ToolType.TableRow And MMain.NT.Sistema.ListaToolEsterni(ToolEsterno).TableName = _NomeTabella Then
                                hasScript = True
                                Exit For
                            End If
                        Next
                        VisualizzaBottone(CTabella.TipoBottone.Tools) = hasScript
                        Obbligatori.Clear()
                        ColonnaIND = Nothing
                        ' Me.ColonnaIND is the control's own switch, distinct from the local
                        ' column variable of the same name; section tables never get the index
                        ' column.
                        If TabellaSezione Then Me.ColonnaIND = False
                        If Me.ColonnaIND Then
                            ' The index column is read-only, 40 pixels wide, pinned to the left at
                            ' position 0, and tagged with an integer field control so it can be
                            ' handled like a real field.
                            ColonnaIND = New DevExpress.XtraGrid.Columns.GridColumn()
                            ColonnaIND.FieldName = "ind"
                            ColonnaIND.Caption = MMain.NT.TR("IND")

                            ColonnaIND.OptionsColumn.FixedWidth = True
                            ColonnaIND.Width = 40
                            ColonnaIND.Tag = MMain.DB.CreaCCampoControllo(New CDati.CCampo(CDati.TipoCampo.NumeroIntero, _NomeTabella, "ind", ColonnaIND.Caption))
                            ColonnaIND.OptionsColumn.AllowEdit = False
                            ColonnaIND.VisibleIndex = 0
                            ColonnaIND.Fixed = FixedStyle.Left

                            ColonnaIND.AppearanceCell.BackColor = MMain.NT.ColoreColonnaIND
                            ColonnaIND.AppearanceCell.ForeColor = MMain.NT.ColoreTestoColonnaIND
                            ColonnaIND.AppearanceCell.Options.UseBackColor = True
                            ColonnaIND.AppearanceCell.Options.UseForeColor = True

                            ColonnaIND.AppearanceCell.Font = New Drawing.Font("Arial", 11, Drawing.FontStyle.Bold)

                            VistaGriglia.Columns.Add(ColonnaIND)
                        End If

                        ' Only super users get the extra gguid text column, 150 pixels wide.
                        If MMain.NT.SuperU Then MMain.DB.AggiungiColonnaGriglia(MMain.NT.Sistema, VistaGriglia, Me, New CDati.CCampo(CDati.TipoCampo.Testo, "gguid", "GGUID", 150, MMain.NT.ColoreTestoColonna, MMain.NT.ColoreSfondoColonna), True, MMain.Errore, True)

                        Dim LayoutColonne As JArray = New JArray
                        Dim ElencoChiaviFormaGriglia As List(Of String) = New List(Of String)(MMain.NT.Sistema.FormeGriglie.Keys)

                        ' Layout keys have the form "name|suffix" and only the part before the
                        ' first "|" is compared. Given a table "Ordini", a section table first
                        ' looks for "*Ordini|…" and falls back to "Ordini|…" when that yields an
                        ' empty layout; other tables look only for "Ordini|…".
                        If TabellaSezione Then
                            For Each Chiave As String In ElencoChiaviFormaGriglia
                                If Split(Chiave, "|")(0) = "*" & _NomeTabella Then
                                    LayoutColonne = MMain.NT.Sistema.FormeGriglie(Chiave)
                                    Exit For
                                End If
                            Next
                            If LayoutColonne.Count = 0 Then
                                For Each Chiave As String In ElencoChiaviFormaGriglia
                                    If Split(Chiave, "|")(0) = _NomeTabella Then
                                        LayoutColonne = MMain.NT.Sistema.FormeGriglie(Chiave)
                                        Exit For
                                    End If
                                Next
                            End If
                        Else
                            For Each Chiave As String In ElencoChiaviFormaGriglia
                                If Split(Chiave, "|")(0) = _NomeTabella Then
                                    LayoutColonne = MMain.NT.Sistema.FormeGriglie(Chiave)
                                    Exit For
                                End If
                            Next
                        End If

                        If Not IsNothing(ColonnaIND) Then
                            ' Each layout entry gives the field name (NC), visible index (IN),
                            ' visibility (VS), width (WD) and an optional sort order (SO).
                            For Each Informazioni_Colonna As JObject In LayoutColonne
                                If Informazioni_Colonna("NC").ToString = "ind" Then
                                    ColonnaIND.VisibleIndex = Informazioni_Colonna("IN")
                                    ColonnaIND.Visible = MMain.NT.CONVBO(CInt(Informazioni_Colonna("VS")))
                                    ColonnaIND.Width = Informazioni_Colonna("WD")
                                    If Informazioni_Colonna.TryGetValue("SO", Nothing) Then
                                        If VistaGriglia.OptionsCustomization.AllowSort Then
                                            ' The sort order is applied only when the grid allows
                                            ' sorting, and DisattivaOrdinamentoColonne forces
                                            ' None; this runs before the sortcoldetail check
                                            ' below, so the index column sees the flag's earlier
                                            ' value.
                                            If Not DisattivaOrdinamentoColonne Then ColonnaIND.SortOrder = CInt(Informazioni_Colonna("SO")) Else ColonnaIND.SortOrder = DevExpress.Data.ColumnSortOrder.None
                                        End If
                                    End If
                                    Exit For
                                End If
                            Next
                        End If


                        ' sortcoldetail = 1 turns column sorting back on, both for the grid and
                        ' for the field loop that follows.
                        If _TabellaDB.Parametri.ContainsKey("sortcoldetail") Then
                            If _TabellaDB.Parametri("sortcoldetail") = 1 Then
                                DisattivaOrdinamentoColonne = False
                                VistaGriglia.OptionsCustomization.AllowSort = True
                            End If
                        End If

                        For Each NomeCampo As String In _TabellaDB.ListaCampi
                            Dim Campo As CDati.CCampo = _TabellaDB.Campi(NomeCampo)

                            ' The loop does not stop at the first match, so if the layout names a
                            ' field twice its last entry wins.
                            For Each Informazioni_Colonna As JObject In LayoutColonne
                                If Informazioni_Colonna("NC").ToString = Campo.NomeCampo Then
                                    Campo.IndiceColonna = Informazioni_Colonna("IN")
                                    Campo.VisualizzaColonna = MMain.NT.CONVBO(CInt(Informazioni_Colonna("VS")))
                                    Campo.LarghezzaColonna = Informazioni_Colonna("WD")
                                    If Informazioni_Colonna.TryGetValue("SO", Nothing) Then
                                        Campo.Ordinamento = CInt(Informazioni_Colonna("SO"))
                                    End If
                                End If
                            Next

                            ' When sorting is disabled, any sort order taken from the layout is
                            ' overridden.
                            If DisattivaOrdinamentoColonne Then Campo.Ordinamento = CDati.OrdineColonna.Nessuno

                            If Campo.NoDuplicabile Then
                                CampiNONDuplicabili.Add(Campo.NomeCampo)
                            End If
                            Dim CampoCTR As CDati.CCampoControllo = MMain.DB.CreaCCampoControllo(Campo)
                            ' Only fields listed for this table as effective get a column; because
                            ' only our side is lowercased, table "Ordini" with field "Cliente"
                            ' must appear as "ordini|cliente". Separators and buttons are excluded
                            ' here.
                            If ElencoCampiEffettivi.Contains(LCase(_NomeTabella & "|" & Campo.NomeCampo)) And (Not Campo.TipoCampo = CDati.TipoCampo.Separatore) And (Not Campo.TipoCampo = CDati.TipoCampo.Pulsante) Then
                                If Campo.TipoCampo = CDati.TipoCampo.StatoDocumento Then
                                    ' State fields are keyed by name and only the first control
                                    ' for each name is kept.
                                    If CampiStati.ContainsKey(Campo.NomeCampo) = False Then CampiStati.Add(Campo.NomeCampo, CampoCTR)
                                End If
                                If Campo.Obbligatorio = True Then Obbligatori.Add(Campo.NomeCampo)
                                If Campo.TipoCampo = CDati.TipoCampo.ContatoreGlobale Then Contatori.Add(Campo.NomeCampo)
                                If Campo.TipoCampo = CDati.TipoCampo.ElencoUtenti Then ListaUtenti.Add(Campo.NomeCampo)
                                If Not ElencoCampi.ContainsKey(Campo.NomeCampo) Then ElencoCampi.Add(Campo.NomeCampo, CampoCTR)
                                ' Html fields still enter ElencoCampi above but get no grid
                                ' column.
                                If (Not Campo.TipoCampo = CDati.TipoCampo.Separatore) And (Not Campo.TipoCampo = CDati.TipoCampo.Pulsante) And (Not Campo.TipoCampo = CDati.TipoCampo.Html) Then
                                    ' The editability permission is passed to the column builder
                                    ' and also decides, below, whether the column's editor is
                                    ' registered with this control.
                                    FirstTime = MMain.NT.NPER(Campo.Editabile)
                                    Dim Colonna As GridColumn = MMain.DB.AggiungiColonnaGriglia(MMain.NT.Sistema, VistaGriglia, Me, Campo, FirstTime, MMain.Errore, False)
                                    ' A column that cannot be built stops the rebuild: the error
                                    ' is shown, the reorder flag is released, and the remaining
                                    ' fields are skipped.
                                    If IsNothing(Colonna) Then
                                        MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                                        BloccaRiordinoColonne = False
                                        Exit Property
                                    Else
                                        If Campo.VisualizzaColonna = False Then
                                            Colonna.Visible = False
                                        End If
                                        VistaGriglia.Columns.Add(Colonna)

                                        ' Fields without view permission are hidden and also
                                        ' removed from the column chooser, so the user cannot show
                                        ' them again.
                                        If MMain.NT.NPER(Campo.Visualizzabile) = False Then
                                            Colonna.Visible = False
                                            Colonna.OptionsColumn.ShowInCustomizationForm = False
                                        End If

                                        If Campo.TipoCampo = CDati.TipoCampo.SottoTabella And FirstTime Then
                                            ' The editor's Tag is the key of a shared sub-table
                                            ' editor; it is pointed at this control and also
                                            ' stored in SottoTabelleLocali under a fresh GUID, so
                                            ' its entries never collide.
                                            MMain.DB.SottoTabelle.Item(Colonna.ColumnEdit.Tag).TabellaPadre = Me
                                            SottoTabelleLocali.Add(Guid.NewGuid.ToString, MMain.DB.SottoTabelle.Item(Colonna.ColumnEdit.Tag))
                                            Dim Cmp As New CDati.CCampoControllo
                                            ' Adds a column-less pseudo field "gguid_<field>" to
                                            ' ElencoCampi for the sub-table link; Add raises an
                                            ' error if that name already exists, and the Catch
                                            ' below reports it.
                                            Cmp.NomeCampo = "gguid_" & Campo.NomeCampo
                                            Cmp.NomeTabella = CampoCTR.NomeTabella
                                            ElencoCampi.Add("gguid_" & Campo.NomeCampo, Cmp)
                                        End If

                                        If Campo.TipoCampo = CDati.TipoCampo.Data And FirstTime Then
                                            ' Date and tree editors are shared objects keyed by
                                            ' the editor Tag; each is pointed at this control and
                                            ' its field before being stored locally under a new
                                            ' GUID.
                                            MMain.DB.BoxData.Item(Colonna.ColumnEdit.Tag).TabellaPadre = Me
                                            MMain.DB.BoxData.Item(Colonna.ColumnEdit.Tag).Campo = CampoCTR
                                            BoxDataLocali.Add(Guid.NewGuid.ToString, MMain.DB.BoxData.Item(Colonna.ColumnEdit.Tag))
                                        End If
                                        If Campo.TipoCampo = CDati.TipoCampo.Albero And FirstTime Then
                                            MMain.DB.BoxAlbero.Item(Colonna.ColumnEdit.Tag).TabellaPadre = Me
                                            MMain.DB.BoxAlbero.Item(Colonna.ColumnEdit.Tag).Campo = CampoCTR
                                            BoxAlberoLocali.Add(Guid.NewGuid.ToString, MMain.DB.BoxAlbero.Item(Colonna.ColumnEdit.Tag))
                                        End If

                                        ' FCO = 1 turns on the grid footer with a sum for this
                                        ' column.
                                        If Campo.Parametri.ContainsKey("FCO") Then
                                            If Campo.Parametri("FCO") = 1 Then
                                                VistaGriglia.OptionsView.ShowFooter = True
                                                Colonna.SummaryItem.SummaryType = DevExpress.Data.SummaryItemType.Sum
                                                Colonna.SummaryItem.FieldName = Campo.NomeCampo
                                                ' Mid from position 5 keeps the format string from
                                                ' its fifth character on, dropping the first four
                                                ' characters of the summary's display format.
                                                Dim TotalSummaryFormat = Mid(Colonna.SummaryItem.DisplayFormat, 5)
                                                Colonna.SummaryItem.DisplayFormat = TotalSummaryFormat
                                            End If
                                        End If

                                    End If
                                End If
                            End If
                        Next

                        ' Must run after the field loop and after Espressioni is refilled, because
                        ' the key list it produces is used right away to lock columns.
                        Me.EstraiChiaviEspressioni()

                        ' Columns whose field is an expression key become read-only in the grid.
                        For Each Colonna As DevExpress.XtraGrid.Columns.GridColumn In VistaGriglia.Columns
                            If CampiChiaviEspressioni.Contains(Colonna.FieldName) Then
                                Colonna.OptionsColumn.AllowEdit = False
                            End If
                        Next

                        'Popola la Tabella
                        TabellaDati.Rows.Clear()

                        ' Each FRULE entry gives a condition code (REG), a source column (COL1), a
                        ' target column (COL2), fore and back colours (CR1, CR2), a style (ST) and
                        ' two numeric bounds; entries with REG 0 are skipped.
                        If _TabellaDB.Parametri.ContainsKey("FRULE") Then
                            For Each Regola As JObject In _TabellaDB.Parametri("FRULE")
                                Dim REG As Integer = Regola("REG").ToObject(Of Integer)
                                If REG <> 0 Then
                                    Dim gr As New GridFormatRule()
                                    Dim fcrv As New FormatConditionRuleValue()
                                    gr.Column = VistaGriglia.Columns(MMain.NT.NPAR(Regola("COL1").ToString))
                                    gr.ColumnApplyTo = VistaGriglia.Columns(MMain.NT.NPAR(Regola("COL2").ToString))
                                    ' Rules whose COL1 or COL2 names no grid column are skipped.
                                    If Not IsNothing(gr.Column) AndAlso Not IsNothing(gr.ColumnApplyTo) Then
                                        ' ColonneFormattate records which target columns carry a
                                        ' formatting rule.
                                        ColonneFormattate.Add(gr.ColumnApplyTo.FieldName)
                                        fcrv.Appearance.Options.UseBackColor = True
                                        fcrv.Appearance.Options.UseForeColor = True
                                        fcrv.Appearance.Options.UseFont = True
                                        fcrv.Appearance.ForeColor = MMain.NT.COLORE(Regola("CR1").ToObject(Of Integer))
                                        fcrv.Appearance.BackColor = MMain.NT.COLORE(Regola("CR2").ToObject(Of Integer))
                                        ' ST 1 makes the text bold, ST 2 italic, and any other
                                        ' value keeps the current font style.
                                        Select Case Regola("ST").ToObject(Of Integer)
                                            Case 1
                                                fcrv.Appearance.Font = New Font(fcrv.Appearance.Font.Name, fcrv.Appearance.Font.Size, FontStyle.Bold)
                                            Case 2
                                                fcrv.Appearance.Font = New Font(fcrv.Appearance.Font.Name, fcrv.Appearance.Font.Size, FontStyle.Italic)
                                            Case Else
                                        End Select
                                        ' Codes map as 1 equal, 2 not equal, 3 greater, 4 less or
                                        ' equal, 5 less, 6 greater or equal, 7 between and 8 not
                                        ' between; a code above 8 leaves the rule's default
                                        ' condition.
                                        Select Case REG
                                            Case 0
                                                fcrv.Condition = FormatCondition.None
                                            Case 1
                                                fcrv.Condition = FormatCondition.Equal
                                            Case 2
                                                fcrv.Condition = FormatCondition.NotEqual
                                            Case 3
                                                fcrv.Condition = FormatCondition.Greater
                                            Case 4
                                                fcrv.Condition = FormatCondition.LessOrEqual
                                            Case 5
                                                fcrv.Condition = FormatCondition.Less
                                            Case 6
                                                fcrv.Condition = FormatCondition.GreaterOrEqual
                                            Case 7
                                                fcrv.Condition = FormatCondition.Between
                                            Case 8
                                                fcrv.Condition = FormatCondition.NotBetween
                                        End Select
                                        ' Both bounds are read as Single; for example REG 7 with
                                        ' VAL1 10 and VAL2 20 colours target cells when the source
                                        ' value lies between 10 and 20.
                                        fcrv.Value1 = Regola("VAL1").ToObject(Of Single)
                                        fcrv.Value2 = Regola("VAL2").ToObject(Of Single)
                                        gr.Rule = fcrv
                                        VistaGriglia.FormatRules.Add(gr)
                                    End If
                                End If
                            Next
                        End If

                        ' Reached only when every step succeeded; the Catch shows the message and
                        ' leaves BloccaRiordinoColonne set.
                        BloccaRiordinoColonne = False
                    Catch ex As Exception
                        MMain.FM.VisualizzaErrore(ex.Message)
                    End Try
                End If
            End If
        End Set
    End Property


    ''' <summary>
    ''' Builds _ChiaviEspressioni from the field names that the expressions refer to, adding each
    ''' name once with a Nothing value, and fills CampiChiaviEspressioni with each expression's
    ''' normalized "key".
    ''' </summary>
    Public Sub EstraiChiaviEspressioni()
        _ChiaviEspressioni = New Dictionary(Of String, Object)
        ' Reads the current Espressioni list, so calling it before the list is filled yields an
        ' empty dictionary.
        Dim ElencoChiavi As List(Of String) = MMain.NT.EstraiCampiDaEspressioni(Espressioni)
        For Each NomeChiave As String In ElencoChiavi
            If Not _ChiaviEspressioni.ContainsKey(NomeChiave) Then
                _ChiaviEspressioni.Add(NomeChiave, Nothing)
            End If
        Next
        ' CampiChiaviEspressioni is cleared and refilled here, so keys from earlier calls do
        ' not remain.
        CampiChiaviEspressioni.Clear()
        For Each Espressione As JObject In Espressioni
            ' Every expression must carry a "key" property; without one, reading it raises an
            ' error.
            CampiChiaviEspressioni.Add(MMain.NT.NPAR(Espressione("key").ToString))
        Next
    End Sub

    ''' <summary>
    ''' Stores the margins and applies W to layout columns 0 and 2 and H to layout rows 0 and 4, so
    ''' both sides of each axis always get the same margin.
    ''' </summary>
    Public Sub SettaMargini(W As Single, H As Single)
        MargineW = W
        MargineH = H
        TableLayoutPanel1.ColumnStyles(0).Width = MargineW
        TableLayoutPanel1.ColumnStyles(2).Width = MargineW
        TableLayoutPanel1.RowStyles(0).Height = MargineH
        TableLayoutPanel1.RowStyles(4).Height = MargineH
    End Sub

End Class
