' Drop-down record picker that lets the user choose a row from a lookup table, and optionally a
' child row from a second table, and copies mapped values into a parent. The parent is either a
' grid row (TabellaPadre with RigaAttuale) or a detail control (ControlloPadre). Setting Campo
' reads the field's parameters, builds the grid columns and a SQL template whose placeholders
' ([..], {..}, $..) are listed in Condizioni. The AggiornaSottoTabella overloads fill those
' placeholders from the parent and query only when none is left unresolved. Typing filters the
' grids, and a click or Enter calls SelezionataRiga, which writes the ABBI mappings into the
' parent, cascades into other picker boxes for nested sub-table fields sharing CampiFatti, and
' closes Contenitore. With a child table configured, choosing a main row first loads its children
' by gguidp through AggiornaTabellaSecondaria and switches to the second tab page.
Imports System.ComponentModel
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraGrid.Views.Grid.ViewInfo
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports Zenrerex.CDati
Imports Zenrerex.CPocketSell

Friend Class CBOXSottoTabella

    ''' <summary>
    ''' Names of target fields that SelezionataRiga skips. It is cleared at the start of each user
    ''' selection, and the same list instance is handed to nested picker boxes during a cascade, so
    ''' they all check one shared set.
    ''' </summary>
    Public CampiFatti As New List(Of String)

    ''' <summary>
    ''' Popup hosting this box. Selection handlers and ResetScelta call Close on it directly, so it
    ''' must be assigned before a row can be chosen or reset.
    ''' </summary>
    Public Contenitore As ToolStripDropDown = Nothing

    ''' <summary>
    ''' Row handles currently under the mouse in the main and child grid; Integer.MinValue means no
    ''' row is hot-tracked.
    ''' </summary>
    Private HotTrackRowValue As Integer = Integer.MinValue
    Private HotTrackRowValue2 As Integer = Integer.MinValue
    ''' <summary>
    ''' While True, the EditValueChanged handlers ignore text changes, so AzzeraFiltro can clear the
    ''' search boxes without filtering or writing empty text into the parent.
    ''' </summary>
    Private BloccoTesto As Boolean = False

    Private _Dettaglio As IDettaglio = Nothing
    Private _RigaAttuale As DataRow = Nothing
    ''' <summary>
    ''' SelezionataRiga uses _TabellaPadre when it and RigaAttuale are both set, and falls back to
    ''' _ControlloPadre otherwise.
    ''' </summary>
    Private _ControlloPadre As IControlloCampo = Nothing
    Private _TabellaPadre As CTabella = Nothing

    Private _NomeTabella As String = ""
    Private _Campo As CCampoControllo = Nothing

    ''' <summary>
    ''' SQL template built by Campo or PreControllo that may still hold placeholder keys of
    ''' Condizioni; AggiornaSottoTabella substitutes into a copy and leaves this string intact.
    ''' </summary>
    Public StringaSQLOriginale As String = ""
    ''' <summary>
    ''' Last SQL actually run for the main grid; an identical rebuilt query is skipped unless Forza
    ''' is passed.
    ''' </summary>
    Private StringaSQLAttuale As String = ""

    ''' <summary>
    ''' Maps each placeholder key of the cond parameter to its SQL literal; a Nothing value marks an
    ''' unresolved key, which stops the AggiornaSottoTabella overloads from querying.
    ''' </summary>
    Private _Condizioni As New Dictionary(Of String, String)

    ''' <summary>
    ''' Settings of the first subtab entry with a non-empty ntab: child table name, its own
    ''' condition template and the mappings applied when a child row is chosen.
    ''' </summary>
    Private NomeSottoTabella As String = ""
    Private SottoCondizione As String = ""
    ''' <summary>
    ''' Starts empty, so ResetAbbinamenti and the child handlers iterate nothing when no subtab is
    ''' configured.
    ''' </summary>
    Private SottoAbbinamenti As New JArray
    Private Condizione As String = ""

    ''' <summary>
    ''' Field names of main and child grid columns whose type is SottoTabella; SelezionataRiga uses
    ''' it to spot source columns whose gguid_ link must be cascaded.
    ''' </summary>
    Private CampiSottoTabella As New List(Of String)

    ''' <summary>
    ''' Main-grid row chosen when a child table exists; the child query filters on its gguid, and a
    ''' child selection applies this row's mappings first.
    ''' </summary>
    Public RigaPrincipale As DataRow = Nothing

    Public RigaSecondaria As DataRow = Nothing

    ''' <summary>
    ''' Optional form that the mouse selection handlers close once the values have been written.
    ''' </summary>
    Public FormAppoggio As XtraForm = Nothing

    ''' <summary>
    ''' When True, user column moves and resizes are not saved through SalvaFormaGriglia.
    ''' </summary>
    Public BloccaRiordinoColonne As Boolean = False

    ''' <summary>
    ''' Prepares the main grid on demand. With no data source yet, it mirrors the loading done in
    ''' Campo but without the uta filter. With a condition, it binds a table queried on gguid='x' to
    ''' supply the columns and leaves the rows to AggiornaSottoTabella. Without one, it loads every
    ''' row with eli=0 and arc&lt;9000 at once. With a data source already bound, it only rebuilds
    ''' Condizioni from the cond parameter.
    ''' </summary>
    Public Sub PreControllo()
        If IsNothing(Griglia.DataSource) = True Then
            If Condizione <> "" Then
                Dim T As DataTable = NT.Sistema.Tabella("SELECT * FROM " & _NomeTabella & " WHERE gguid='x' order by ind")
                Griglia.DataSource = T

                ' Unlike the template built in Campo, this one carries no order by clause and no
                ' uta filter.
                StringaSQLOriginale = "SELECT * FROM " & _NomeTabella & " WHERE eli=0 AND (" & Condizione & ") and arc < 9000"

                _Condizioni = NT.EstraiDizionarioCondizioni(_Campo.Parametri("cond").ToString)
            Else
                StringaSQLOriginale = "SELECT * FROM " & _NomeTabella & " WHERE eli=0 and arc < 9000 order by ind"
                Dim T As DataTable = NT.Sistema.Tabella(StringaSQLOriginale)
                Griglia.DataSource = T

            End If
        Else
            If Condizione <> "" Then
                _Condizioni = NT.EstraiDizionarioCondizioni(_Campo.Parametri("cond").ToString)
            End If
        End If
    End Sub

    Public Property Dettaglio As IDettaglio
        Get
            Return _Dettaglio
        End Get
        Set(value As IDettaglio)
            _Dettaglio = value
        End Set
    End Property

    Public Property RigaAttuale As DataRow
        Get
            Return _RigaAttuale
        End Get
        Set(value As DataRow)
            _RigaAttuale = value
        End Set
    End Property

    ''' <summary>
    ''' Clears both search boxes and their find filters and drops the grid selection. With
    ''' BloccaFiltro True, the text is cleared while BloccoTesto is raised, so
    ''' TextEdit1_EditValueChanged does not blank the parent's value or its gguid_ link. With False,
    ''' the change flows through that handler like user typing.
    ''' </summary>
    Public Sub AzzeraFiltro(BloccaFiltro As Boolean)
        If BloccaFiltro = True Then
            BloccoTesto = True
            TextEdit1.Text = ""
            BloccoTesto = False
        Else
            TextEdit1.Text = ""
        End If

        VistaGriglia.ApplyFindFilter("")

        VistaGriglia.CancelSelection()

        ' The child grid is reset in the same call, so both grids always start from an empty
        ' filter.
        AzzeraFiltro2(BloccaFiltro)

    End Sub


    ''' <summary>
    ''' Clears only the child search box, its find filter and selection, using BloccoTesto in the
    ''' same way as AzzeraFiltro.
    ''' </summary>
    Public Sub AzzeraFiltro2(BloccaFiltro As Boolean)
        If BloccaFiltro = True Then
            BloccoTesto = True
            ButtonEdit1.Text = ""
            BloccoTesto = False
        Else
            ButtonEdit1.Text = ""

        End If
        VistaGriglia2.ApplyFindFilter("")
        VistaGriglia2.CancelSelection()
    End Sub

    Public Property ControlloPadre As IControlloCampo
        Get
            Return _ControlloPadre
        End Get
        Set(value As IControlloCampo)
            _ControlloPadre = value
        End Set
    End Property

    Public Property TabellaPadre As CTabella
        Get
            Return _TabellaPadre
        End Get
        Set(value As CTabella)
            _TabellaPadre = value
        End Set
    End Property

    ''' <summary>
    ''' Returns the table taken from the ntab parameter; in this class _NomeTabella is assigned only
    ''' by the Campo setter.
    ''' </summary>
    Public Property NomeTabella As String
        Get
            Return _NomeTabella
        End Get
        Set(value As String)
        End Set
    End Property

    ''' <summary>
    ''' Puts every listed target field of the parent back to its default and clears this field's
    ''' gguid_ link. For a grid parent, it posts any open editor and works on the focused row inside
    ''' Begin/EndDataUpdate. Each field is pushed through CambioValoriRiga, plus the gguid_
    ''' companion of sub-table fields, and a failure on one field is swallowed so the rest continue.
    ''' For a control parent, it does the same through ElencoCampi and Dettaglio.CambioValoreCampo.
    ''' </summary>
    Private Sub AzzeraAbbinamenti(NomiCampi As List(Of String))
        Try
            Dim T As DataTable = Griglia.DataSource
            If IsNothing(_TabellaPadre) = False Then
                _TabellaPadre.VistaGriglia.CloseEditor()
                _TabellaPadre.VistaGriglia.PostEditor()
                _TabellaPadre.VistaGriglia.BeginDataUpdate()
                Dim TP As DataTable = _TabellaPadre.Griglia.DataSource
                Dim RigaPadre As DataRow = _TabellaPadre.VistaGriglia.GetDataRow(_TabellaPadre.VistaGriglia.FocusedRowHandle)
                If IsNothing(RigaPadre) = False Then
                    ' The expression parses as (RowState = Deleted) = False, so only rows not
                    ' marked deleted are reset.
                    If RigaPadre.RowState = DataRowState.Deleted = False Then
                        RigaPadre.Item("NN") = True
                        RigaPadre.Item("gguid_" & _Campo.NomeCampo) = ""
                        For Each NomeCampo In NomiCampi
                            Try
                                ' The default comes from the parent table's own column, so its
                                ' type matches the column being reset.
                                RigaPadre.Item(NomeCampo) = DB.ValoreDefaultRiga(TP.Columns(NomeCampo))

                                If _TabellaPadre.ElencoCampi.ContainsKey(NomeCampo) = True Then
                                    _TabellaPadre.CambioValoriRiga(_TabellaPadre.ElencoCampi(NomeCampo), RigaPadre, False)

                                    ' Sub-table targets have a gguid_ companion column, and it is
                                    ' passed to CambioValoriRiga as well so both companions are
                                    ' processed together.
                                    If _TabellaPadre.ElencoCampi(NomeCampo).TipoCampo = TipoCampo.SottoTabella Then
                                        If RigaPadre.Table.Columns.Contains("gguid_" & NomeCampo) = True Then
                                            _TabellaPadre.CambioValoriRiga(_TabellaPadre.ElencoCampi("gguid_" & NomeCampo), RigaPadre, False)
                                        End If
                                    End If
                                End If

                            Catch ex As Exception

                            End Try
                        Next
                    End If
                End If
                ' EndDataUpdate is also called in the catch block, so an exception after
                ' BeginDataUpdate still balances that call.
                _TabellaPadre.VistaGriglia.EndDataUpdate()
            End If
            If IsNothing(_ControlloPadre) = False Then
                ' Here the gguid_ name comes from the parent control's own Campo, whereas the grid
                ' branch builds it from _Campo.
                _ControlloPadre.ElencoCampi("gguid_" & _ControlloPadre.Campo.NomeCampo)(False) = ""
                For Each NomeCampo In NomiCampi
                    ' Values go into ElencoCampi first and are then copied to the on-screen
                    ' control when one exists, before the Dettaglio is notified.
                    _ControlloPadre.ElencoCampi(NomeCampo)(True) = DB.ValoreDefaultCampo(_ControlloPadre.ElencoCampi(NomeCampo).TipoCampo)
                    If IsNothing(ControlloPadre.ElencoCampi(NomeCampo).Controllo) = False Then
                        _ControlloPadre.ElencoCampi(NomeCampo).Controllo(True) = _ControlloPadre.ElencoCampi(NomeCampo)(False)
                    End If
                    _ControlloPadre.Dettaglio.CambioValoreCampo(ControlloPadre.ElencoCampi(NomeCampo))
                    If _ControlloPadre.ElencoCampi(NomeCampo).TipoCampo = TipoCampo.SottoTabella Then
                        If _ControlloPadre.ElencoCampi.ContainsKey("gguid_" & NomeCampo) = True Then
                            _ControlloPadre.Dettaglio.CambioValoreCampo(ControlloPadre.ElencoCampi("gguid_" & NomeCampo))
                        End If
                    End If
                Next
                If IsNothing(_ControlloPadre.Dettaglio) = False Then
                    _ControlloPadre.Dettaglio.MODATT = True
                End If
            End If
        Catch ex As Exception
            If IsNothing(_TabellaPadre) = False Then
                _TabellaPadre.VistaGriglia.EndDataUpdate()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Clears the fields filled by the main mappings (ABBI) and then those filled by the child
    ''' mappings, using the NPAR form of each TO entry. Without an ABBI parameter nothing is
    ''' cleared, not even the child targets.
    ''' </summary>
    Public Sub ResetAbbinamenti()
        If IsNothing(_Campo) = False Then
            If _Campo.Parametri.ContainsKey("ABBI") = True Then
                Dim Abbi As JArray = _Campo.Parametri("ABBI")
                Dim NomiCampi As New List(Of String)
                For Each JObj As JObject In Abbi
                    Dim T As String = NT.NPAR(JObj.Item("TO").ToString)
                    NomiCampi.Add(T)
                Next
                AzzeraAbbinamenti(NomiCampi)
                NomiCampi = New List(Of String)
                For Each JObj As JObject In SottoAbbinamenti
                    Dim T As String = NT.NPAR(JObj.Item("TO").ToString)
                    NomiCampi.Add(T)
                Next
                AzzeraAbbinamenti(NomiCampi)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Sets every placeholder starting with [ back to Nothing so it must be read again from the
    ''' next parent row; $ and { entries keep their values. Each pass clears at most one key and
    ''' then restarts the scan. The loop ends on a pass that finds no [ key with a value, so with
    ''' three such keys set it runs four passes. Any exception is swallowed.
    ''' </summary>
    Public Sub ResetCondizioni()
        If _Condizioni.Count = 0 Then Exit Sub
        Dim Inizio As Boolean = True
        Try
            Do While Inizio = True
                Inizio = False
                Dim L As New List(Of String)(_Condizioni.Keys)
                For Each K As String In L
                    If Mid(K, 1, 1) = "[" And Not IsNothing(_Condizioni(K)) Then
                        _Condizioni(K) = Nothing
                        Inizio = True
                        Exit For
                    End If
                Next
            Loop
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Builds the main-grid query from StringaSQLOriginale and runs it only when it is complete and
    ''' new. Unresolved keys whose NPAR form starts with gguid_ are filled with the empty SQL string
    ''' '', so a missing link becomes a comparison with an empty string instead of blocking the
    ''' load. All other resolved keys are replaced textually.
    ''' </summary>
    Public Sub AggiornaSottoTabella(Optional Forza As Boolean = False)
        If _NomeTabella = "" Then Exit Sub
        ' Example: a template ending in AND (cli=[idcli]) order by ind, with Condizioni holding
        ' [idcli] -> '42', becomes ... AND (cli='42') order by ind, and that string is then
        ' compared with StringaSQLAttuale.
        Dim Stringa As String = StringaSQLOriginale
        Dim Ok As Boolean = True
        ' A copy of the keys is iterated because entries are assigned inside the loop, and
        ' assigning while enumerating the dictionary's own Keys can throw.
        For Each K As String In New List(Of String)(_Condizioni.Keys)
            If IsNothing(_Condizioni(K)) = True Then
                If Mid(NT.NPAR(K), 1, 6) = "gguid_" Then
                    _Condizioni(K) = "''"
                End If
            End If
            If IsNothing(_Condizioni(K)) = False Then
                Stringa = Replace(Stringa, K, _Condizioni(K))
            End If
        Next

        ' The empty Then branch means a leftover [, ], {, } or $ anywhere in the SQL, including
        ' one that came from a substituted value, leaves the grid with its previous rows.
        If InStr(Stringa, "[") > 0 Or InStr(Stringa, "]") > 0 Or InStr(Stringa, "{") > 0 Or InStr(Stringa, "}") > 0 Or InStr(Stringa, "$") > 0 Then
        Else
            ' Identical SQL means the grid already shows these rows; Forza, used after creating a
            ' new record, reloads anyway.
            If Stringa = StringaSQLAttuale And Forza = False Then
                Exit Sub
            End If

            Dim T = NT.Sistema.Tabella(Stringa)

            ' SelezionataRiga compares the source table's TableName with _NomeTabella to recognise
            ' a main-grid row, so the name is set on every reload.
            T.TableName = _NomeTabella

            VistaGriglia.BeginDataUpdate()
            Griglia.DataSource = T

            VistaGriglia.EndDataUpdate()

            ' Page 3 appears only for a table without condition keys that returns no rows; a
            ' conditioned query with no matches still shows the main grid.
            If T.Rows.Count = 0 And _Condizioni.Count = 0 Then
                XtraTabControl1.SelectedTabPage = XtraTabPage3
            Else
                XtraTabControl1.SelectedTabPage = XtraTabPage1
            End If

            StringaSQLAttuale = Stringa
        End If
    End Sub

    ''' <summary>
    ''' Resolves placeholders from a grid parent row. [ keys come from the row's columns via
    ''' PreparaCampoXSQL. $ keys come from DB.Costanti, or else NT.CPARAMETRO. { keys come from the
    ''' parent control's fields and then from the parent table's Dettaglio, which wins when both
    ''' have the field. Because ResetCondizioni clears [ keys first, a column missing from this row
    ''' leaves its key Nothing and no query runs. Errors are shown to the user, not rethrown.
    ''' </summary>
    Public Sub AggiornaSottoTabella(ByVal RigaPadre As DataRow)
        ResetCondizioni()
        Try
            Dim T As DataTable = RigaPadre.Table
            For Each K As String In New List(Of String)(_Condizioni.Keys)
                If Mid(K, 1, 1) = "[" Then
                    Dim SenzaParentesi = NT.NPAR(K)
                    If Mid(SenzaParentesi, Len(SenzaParentesi) - 1, 1) = "]" Then SenzaParentesi = Mid(SenzaParentesi, 1, Len(SenzaParentesi))
                    If T.Columns.Contains(SenzaParentesi) Then
                        SenzaParentesi = Replace(SenzaParentesi, "]", "")
                        _Condizioni(K) = DB.PreparaCampoXSQL(T.Columns(SenzaParentesi), RigaPadre(SenzaParentesi))
                    End If
                ElseIf Mid(K, 1, 1) = "$" Then
                    If DB.Costanti.ContainsKey(K) = True Then
                        _Condizioni(K) = DB.Costanti(K)
                    Else
                        _Condizioni(K) = NT.CPARAMETRO(K)
                    End If
                ElseIf Mid(K, 1, 1) = "{" Then
                    Dim SenzaParentesi As String = Replace(K, "{", "")
                    SenzaParentesi = Replace(SenzaParentesi, "}", "")
                    If IsNothing(_ControlloPadre) = False Then
                        If ControlloPadre.ElencoCampi.ContainsKey(SenzaParentesi) Then
                            _Condizioni(K) = DB.PreparaCampoXSQL(ControlloPadre.ElencoCampi(SenzaParentesi).TipoCampo, NT.Sistema.TipoDB, ControlloPadre.ElencoCampi(SenzaParentesi)(False))
                        End If
                    End If

                    If IsNothing(_TabellaPadre) = False Then
                        If IsNothing(_TabellaPadre.Dettaglio) = False Then
                            If _TabellaPadre.Dettaglio.ElencoCampi.ContainsKey(SenzaParentesi) Then
                                _Condizioni(K) = DB.PreparaCampoXSQL(_TabellaPadre.Dettaglio.ElencoCampi(SenzaParentesi).TipoCampo, NT.Sistema.TipoDB, _TabellaPadre.Dettaglio.ElencoCampi(SenzaParentesi)(False))
                            End If
                        End If
                    End If

                End If
            Next
            ' Ok here means at least one key is still Nothing; the query is then not attempted and
            ' the grid keeps its current rows.
            Dim Ok As Boolean = False
            For Each K As String In New List(Of String)(_Condizioni.Keys)
                If IsNothing(_Condizioni(K)) = True Then
                    Ok = True
                    Exit For
                End If
            Next
            If Ok = True Then
                Exit Sub
            End If
            ' Called without Forza, so a query identical to the last one does not reload the grid.
            AggiornaSottoTabella()

        Catch ex As Exception
            FM.VisualizzaErrore(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Resolves placeholders from a dictionary of field controls. [ keys are matched against field
    ''' names with both brackets removed and converted by field type and database type, and $ keys
    ''' come from constants or parameters. A key starting with any other character, such as {, ends
    ''' the method at once without querying, so conditions with { placeholders are served only by
    ''' the RigaPadre overload.
    ''' </summary>
    Public Sub AggiornaSottoTabella(ByVal ElencoCampi As Dictionary(Of String, CCampoControllo))
        ResetCondizioni()
        Try
            Dim L As New List(Of String)(_Condizioni.Keys)
            For Each K As String In L
                If Mid(K, 1, 1) = "[" Then
                    Dim NomeCampo As String = Replace(K, "[", "")
                    NomeCampo = Replace(NomeCampo, "]", "")
                    If ElencoCampi.ContainsKey(NomeCampo) = True Then
                        _Condizioni(K) = DB.PreparaCampoXSQL(ElencoCampi(NomeCampo).TipoCampo, NT.Sistema.TipoDB, ElencoCampi(NomeCampo)(False))
                    End If
                ElseIf Mid(K, 1, 1) = "$" Then
                    If DB.Costanti.ContainsKey(K) = True Then
                        _Condizioni(K) = DB.Costanti(K)
                    Else
                        _Condizioni(K) = NT.CPARAMETRO(K)
                    End If
                Else
                    Exit Sub
                End If
            Next
            Dim Ok As Boolean = False
            For Each K As String In L
                If IsNothing(_Condizioni(K)) = True Then
                    Ok = True
                    Exit For
                End If
            Next
            If Ok = True Then
                Exit Sub
            End If
            AggiornaSottoTabella()
        Catch ex As Exception
            FM.VisualizzaErrore(ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Exposes the live placeholder dictionary, so readers see the values resolved so far.
    ''' </summary>
    Public Property Condizioni As Dictionary(Of String, String)
        Get
            Return _Condizioni
        End Get
        Set(value As Dictionary(Of String, String))
        End Set
    End Property

    ''' <summary>
    ''' Configures the box from a field definition; Nothing is ignored. It reads ntab, generates the
    ''' main grid columns, records sub-table columns, and builds StringaSQLOriginale and Condizioni
    ''' from cond. It then configures the child grid from the first subtab entry that has a table
    ''' name. A grid-generation failure or any exception is shown and stops the remaining setup.
    ''' </summary>
    Public Property Campo As CCampoControllo
        Get
            Return _Campo
        End Get
        Set(value As CCampoControllo)
            If IsNothing(value) = False Then
                _Campo = value
                Try
                    If _Campo.Parametri.ContainsKey("ntab") = True Then
                        _NomeTabella = _Campo.Parametri("ntab")

                        If DB.GeneraGrigliaDati(NT.Sistema, _NomeTabella, VistaGriglia, False, Errore) = False Then
                            FM.VisualizzaErrore(Errore.MessaggioErrore)
                            Exit Property
                        End If

                        Dim Condizione_Scaricabili As String = ""
                        Dim CT As CTabellaDB = DB.CreaCTabellaDB(NT.Sistema, _NomeTabella)
                        If IsNothing(CT) = False Then
                            HyperlinkLabelControl1.Text = CT.EtichettaNuovo
                            ' The uta filter is added only when CT.Scaricabile_SI is false and
                            ' CT.Scaricabile_SEL is true.
                            If NT.NPER(CT.Scaricabile_SI) = False Then
                                If NT.NPER(CT.Scaricabile_SEL) = True Then
                                    ' Wrapping uta and the pattern in | makes LIKE match a whole
                                    ' entry of a |-separated list. For user 7 the pattern is
                                    ' %|7|%, which matches '|3|7|' but not '|17|'. Quotes in the
                                    ' id are doubled.
                                    Condizione_Scaricabili = "AND '|' + uta + '|' LIKE '%|" & Replace(CStr(NT.Sistema.IDUtente), "'", "''") & "|%'"
                                End If
                            End If
                        End If


                        ' Columns of SottoTabella type are remembered so SelezionataRiga can pick
                        ' up the gguid_ link of their source values.
                        For Each Colonna As GridColumn In VistaGriglia.Columns
                            Select Case CType(Colonna.Tag, CCampoControllo).TipoCampo

                                Case TipoCampo.SottoTabella

                                    CampiSottoTabella.Add(Colonna.FieldName)

                            End Select
                        Next

                        If _Campo.Parametri.ContainsKey("cond") Then
                            Condizione = _Campo.Parametri("cond")
                        End If

                        If _NomeTabella <> "" Then
                            ' With a condition, the rows depend on values not yet known, so only
                            ' the column layout is bound now and an AggiornaSottoTabella overload
                            ' loads the rows later. Without one, all rows are loaded immediately.
                            If Condizione <> "" Then
                                Dim T As DataTable = NT.Sistema.Tabella("SELECT * FROM " & _NomeTabella & " WHERE gguid='x' order by ind")
                                Griglia.DataSource = T

                                StringaSQLOriginale = "SELECT * FROM " & _NomeTabella & " WHERE eli=0 AND arc<9000 AND (" & Condizione & ") " & Condizione_Scaricabili & " order by ind"

                                _Condizioni = NT.EstraiDizionarioCondizioni(_Campo.Parametri("cond").ToString)
                            Else
                                StringaSQLOriginale = "SELECT * FROM " & _NomeTabella & " WHERE eli=0 and arc<9000 " & Condizione_Scaricabili & " order by ind"
                                Dim T As DataTable = NT.Sistema.Tabella(StringaSQLOriginale)

                                Griglia.DataSource = T

                            End If
                        End If


                        ' Only the first subtab entry with a non-empty ntab is used; Exit For
                        ' stops at it.
                        If _Campo.Parametri.ContainsKey("subtab") Then
                            For Each JOBJ As JObject In _Campo.Parametri("subtab")
                                If JOBJ("ntab").ToString <> "" Then
                                    NomeSottoTabella = JOBJ("ntab").ToString
                                    SottoCondizione = JOBJ("cond").ToString
                                    SottoAbbinamenti = JOBJ("ABBI")

                                    If DB.GeneraGrigliaDati(NT.Sistema, NomeSottoTabella, VistaGriglia2, False, Errore) = False Then
                                        FM.VisualizzaErrore(Errore.MessaggioErrore)
                                        Exit Property
                                    End If

                                    ' Child columns without a Tag are skipped; SottoTabella ones
                                    ' join the same CampiSottoTabella list as the main grid's.
                                    For Each Colonna As GridColumn In VistaGriglia2.Columns
                                        If IsNothing(Colonna.Tag) = False Then
                                            Select Case CType(Colonna.Tag, CCampoControllo).TipoCampo

                                                Case TipoCampo.SottoTabella

                                                    CampiSottoTabella.Add(Colonna.FieldName)

                                            End Select
                                        End If

                                    Next
                                    Exit For
                                End If
                            Next
                        End If
                    End If

                Catch ex As Exception
                    FM.VisualizzaErrore(ex.Message)
                End Try
            End If
        End Set
    End Property

    ''' <summary>
    ''' Sizes the control to the tab control and hides the tab headers, so pages change only when
    ''' code sets SelectedTabPage. It then applies the shared focus colours, skins and background
    ''' colours.
    ''' </summary>
    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        XtraTabControl1.Left = 0
        XtraTabControl1.Top = 0

        Width = XtraTabControl1.Width
        Height = XtraTabControl1.Height

        XtraTabControl1.ShowTabHeader = DevExpress.Utils.DefaultBoolean.False

        TextEdit1.Properties.AppearanceFocused.Options.UseBackColor = True
        TextEdit1.Properties.AppearanceFocused.Options.UseForeColor = True

        TextEdit1.Properties.AppearanceFocused.BackColor = NT.ColoreFocusCampo
        TextEdit1.Properties.AppearanceFocused.ForeColor = NT.ColoreTestoFocusCampo
        ButtonEdit1.Properties.AppearanceFocused.Options.UseBackColor = True
        ButtonEdit1.Properties.AppearanceFocused.BackColor = NT.ColoreFocusCampo

        TextEdit1.Properties.LookAndFeel.SkinName = SkinControllo
        ButtonEdit1.Properties.LookAndFeel.SkinName = SkinControllo

        Griglia.LookAndFeel.SkinName = SkinTabella
        Griglia2.LookAndFeel.SkinName = SkinTabella

        BackColor = NT.ColoreSfondoFinestre
        TableLayoutPanel1.BackColor = NT.ColoreSfondoFinestre
        TableLayoutPanel2.BackColor = NT.ColoreSfondoFinestre


    End Sub

    ''' <summary>
    ''' Filters the child grid as the user types; unlike TextEdit1, nothing is written to the
    ''' parent.
    ''' </summary>
    Private Sub buttonEdit1_EditValueChanged(sender As Object, e As EventArgs) Handles ButtonEdit1.EditValueChanged
        If BloccoTesto = True Then Exit Sub
        VistaGriglia2.ApplyFindFilter(ButtonEdit1.Text)
        VistaGriglia2.CancelSelection()
    End Sub

    ''' <summary>
    ''' Typing in the main search box filters the grid and also writes the raw text into the parent
    ''' field while clearing its gguid_ link. The text therefore stays in the parent without a
    ''' linked record until a row is chosen. For a grid parent, RigaAttuale is written directly and
    ''' flagged with NN.
    ''' </summary>
    Private Sub TextEdit1_EditValueChanged(sender As Object, e As EventArgs) Handles TextEdit1.EditValueChanged
        If BloccoTesto = True Then Exit Sub
        VistaGriglia.ApplyFindFilter(TextEdit1.Text)
        VistaGriglia.CancelSelection()
        If IsNothing(_ControlloPadre) = False Then
            _ControlloPadre(False) = TextEdit1.Text
            _ControlloPadre.ElencoCampi("gguid_" & _ControlloPadre.Campo.NomeCampo)(False) = ""

        End If
        If IsNothing(_TabellaPadre) = False And IsNothing(_RigaAttuale) = False Then

            _RigaAttuale.Item(_Campo.NomeCampo) = TextEdit1.Text
            _RigaAttuale.Item("gguid_" & _Campo.NomeCampo) = ""
            _RigaAttuale.Item("NN") = True

        End If
    End Sub

    ''' <summary>
    ''' Enter in the child search box acts only when exactly one child row remains. The main row's
    ''' mappings are applied first and the child row's after them, so the child values are written
    ''' last for any target that both set.
    ''' </summary>
    Private Sub buttonEdit1_KeyDown(sender As Object, e As KeyEventArgs) Handles ButtonEdit1.KeyDown
        If e.KeyCode = Keys.Enter Then
            If VistaGriglia2.RowCount = 1 Then
                Dim Riga As DataRow = VistaGriglia2.GetDataRow(0)
                CampiFatti.Clear()

                If IsNothing(_TabellaPadre) = False Then
                    ' BloccaRicalcoloSottoTabelle stays True while the mapped values are written
                    ' and is lowered before one explicit ForzaRicalcoloEspressioniRiga call for
                    ' RigaAttuale.
                    _TabellaPadre.BloccaRicalcoloSottoTabelle = True
                End If
                SelezionataRiga(RigaPrincipale, _Campo.Parametri("ABBI"), Griglia.DataSource, True)
                SelezionataRiga(Riga, SottoAbbinamenti, Griglia2.DataSource, True)

                If IsNothing(_TabellaPadre) = False Then
                    TabellaPadre.BloccaRicalcoloSottoTabelle = False
                    TabellaPadre.ForzaRicalcoloEspressioniRiga(RigaAttuale, Errore, False)
                End If


            End If
        End If
    End Sub

    ''' <summary>
    ''' Enter acts only when the filter leaves exactly one row or none; with two or more, nothing
    ''' happens. With one row and no child table, the row is applied. With a child table, the row
    ''' becomes RigaPrincipale and the child page opens if it has children, otherwise the row is
    ''' applied as final. With no rows, the typed text may be kept as a new value and the popup
    ''' closes.
    ''' </summary>
    Private Sub TextEdit1_KeyDown(sender As Object, e As KeyEventArgs) Handles TextEdit1.KeyDown
        If e.KeyCode = Keys.Enter Then

            If VistaGriglia.RowCount = 1 Then
                Dim Riga As DataRow = VistaGriglia.GetDataRow(0)
                If NomeSottoTabella = "" Then
                    CampiFatti.Clear()
                    If IsNothing(_TabellaPadre) = False Then
                        _TabellaPadre.BloccaRicalcoloSottoTabelle = True
                    End If
                    SelezionataRiga(Riga, _Campo.Parametri("ABBI"), Griglia.DataSource, True)

                    If IsNothing(TabellaPadre) = False Then
                        If IsNothing(_TabellaPadre) = False Then
                            _TabellaPadre.BloccaRicalcoloSottoTabelle = False
                        End If
                        TabellaPadre.ForzaRicalcoloEspressioniRiga(RigaAttuale, Errore, False)
                    End If
                Else

                    RigaPrincipale = Riga
                    If AggiornaTabellaSecondaria() = True Then
                        XtraTabControl1.SelectedTabPage = XtraTabPage2
                        ButtonEdit1.Focus()
                    Else
                        CampiFatti.Clear()
                        If IsNothing(_TabellaPadre) = False Then
                            _TabellaPadre.BloccaRicalcoloSottoTabelle = True
                        End If
                        SelezionataRiga(Riga, _Campo.Parametri("ABBI"), Griglia.DataSource, True)
                        If IsNothing(TabellaPadre) = False Then
                            If IsNothing(_TabellaPadre) = False Then
                                _TabellaPadre.BloccaRicalcoloSottoTabelle = False
                            End If
                            TabellaPadre.ForzaRicalcoloEspressioniRiga(RigaAttuale, Errore, False)
                        End If
                    End If
                End If

            ElseIf VistaGriglia.RowCount = 0 Then
                ''Crea Nuovo
                CampiFatti.Clear()
                ' Only a txt parameter different from 0 lets the unmatched text be written as the
                ' field value; without it, the popup still closes below.
                If Campo.Parametri.ContainsKey("txt") Then
                    If Campo.Parametri("txt") <> 0 Then
                        If IsNothing(_TabellaPadre) = False And IsNothing(RigaAttuale) = False Then
                            ' The gguid_ link is cleared before the text is written, and each
                            ' change goes through CambioValoriRiga inside a data-update block of
                            ' the parent grid.
                            _TabellaPadre.VistaGriglia.BeginDataUpdate()
                            RigaAttuale.Item("gguid_" & _Campo.NomeCampo) = ""
                            _TabellaPadre.CambioValoriRiga(_TabellaPadre.ElencoCampi("gguid_" & _Campo.NomeCampo), _RigaAttuale, False)
                            RigaAttuale.Item(_Campo.NomeCampo) = TextEdit1.Text
                            _TabellaPadre.CambioValoriRiga(_TabellaPadre.ElencoCampi(_Campo.NomeCampo), _RigaAttuale, False)
                            _TabellaPadre.VistaGriglia.EndDataUpdate()
                        End If
                        If IsNothing(_ControlloPadre) = False Then
                            ' For a control parent, each value goes to the field's on-screen
                            ' control when one exists, otherwise CambioValoreCampo is called
                            ' directly.
                            _ControlloPadre.Dettaglio.ElencoCampi("gguid_" & _Campo.NomeCampo)(False) = ""

                            If IsNothing(_ControlloPadre.Dettaglio.ElencoCampi("gguid_" & _Campo.NomeCampo).Controllo) = False Then
                                _ControlloPadre.Dettaglio.ElencoCampi("gguid_" & _Campo.NomeCampo).Controllo(False) = ""
                            Else
                                _ControlloPadre.Dettaglio.CambioValoreCampo(ControlloPadre.ElencoCampi("gguid_" & _Campo.NomeCampo))
                            End If


                            _ControlloPadre.Dettaglio.ElencoCampi(Campo.NomeCampo)(False) = TextEdit1.Text


                            If IsNothing(_ControlloPadre.Dettaglio.ElencoCampi(_Campo.NomeCampo).Controllo) = False Then
                                _ControlloPadre.Dettaglio.ElencoCampi(_Campo.NomeCampo).Controllo(False) = TextEdit1.Text

                            Else
                                _ControlloPadre.Dettaglio.CambioValoreCampo(ControlloPadre.ElencoCampi(_Campo.NomeCampo))
                            End If


                        End If
                    End If
                End If
                Contenitore.Close()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Copies the chosen row into the parent. Each ABBI entry names a target (TO) and a template
    ''' (FROM) whose tokens are replaced by values of RigaDati; targets missing from the parent or
    ''' listed in CampiFatti are skipped. Sub-table targets other than this box's own field are
    ''' queued. After all mappings, the matching record is selected in their own picker box with
    ''' ChiudiBOX and CalcolaEspressioni False. Errors show the current template and target.
    ''' </summary>
    Public Sub SelezionataRiga(RigaDati As DataRow, Abbi As JArray, Tabella As DataTable, Optional ChiudiBOX As Boolean = True, Optional CalcolaEspressioni As Boolean = True)
        Dim NomeCampoTrovato As String = ""
        Dim V As String = ""

        Try
            If IsNothing(_TabellaPadre) = False And IsNothing(RigaAttuale) = False Then


                ' Each entry pairs a sub-table field definition with the gguid found for it in the
                ' source row; the cascade runs after all direct values are written.
                Dim ListaCampiRiordinati As New List(Of Object())
                Dim ForzaCalcoloEspressioni As Boolean = False

                _TabellaPadre.VistaGriglia.CloseEditor()
                _TabellaPadre.VistaGriglia.PostEditor()

                RigaAttuale.Item("NN") = True
                ' Only a row from the main table sets this field's own gguid_ link; a child-table
                ' row has a different TableName and leaves the link alone.
                If Tabella.TableName = _NomeTabella Then
                    RigaAttuale.Item("gguid_" & _Campo.NomeCampo) = RigaDati.Item("gguid")
                    _TabellaPadre.CambioValoriRiga(_TabellaPadre.ElencoCampi("gguid_" & _Campo.NomeCampo), _RigaAttuale, False)
                End If

                For Each JOBJ As JObject In Abbi
                    NomeCampoTrovato = NT.NPAR(JOBJ.Item("TO").ToString)
                    If _TabellaPadre.ElencoCampi.ContainsKey(NomeCampoTrovato) Then


                        If NomeCampoTrovato <> "" And CampiFatti.Contains(_TabellaPadre.ElencoCampi(NomeCampoTrovato).NomeCampo) = False Then
                            V = JOBJ.Item("FROM").ToString

                            ' V starts as the FROM template, and each token whose column exists in
                            ' Tabella is replaced by the row's value. For example, template 'T1 -
                            ' T2' with values X and null gives 'X - '. A null date column empties
                            ' the whole of V instead.
                            Dim ListaCampi As List(Of String) = NT.EstraiListaCondizioni(V)
                            Dim GGUIDTROVATO = ""
                            Dim NomeCampoRaw = ""
                            For Each NomeCampo In ListaCampi
                                NomeCampoRaw = NT.NPAR(NomeCampo)
                                If Tabella.Columns.Contains(NomeCampoRaw) = True Then

                                    If Tabella.Columns(NomeCampoRaw).DataType.ToString = "System.DateTime" Then
                                        If IsDBNull(RigaDati.Item(NT.NPAR(NomeCampo))) = False Then
                                            V = Replace(V, NomeCampo, RigaDati.Item(NT.NPAR(NomeCampo)))
                                        Else
                                            V = ""
                                        End If
                                    Else
                                        If IsDBNull(RigaDati.Item(NT.NPAR(NomeCampo))) = False Then
                                            V = Replace(V, NomeCampo, RigaDati.Item(NT.NPAR(NomeCampo)))
                                        Else
                                            V = Replace(V, NomeCampo, "")
                                        End If
                                    End If
                                End If

                                ' A source column of sub-table type carries its link in
                                ' gguid_<column>, which is kept in GGUIDTROVATO so the nested box
                                ' can select the same record later.
                                If CampiSottoTabella.Contains(NomeCampoRaw) And _TabellaPadre.ElencoCampi(NomeCampoTrovato).TipoCampo = TipoCampo.SottoTabella Then
                                    If _TabellaPadre.ElencoCampi(NomeCampoTrovato).NomeCampo <> Campo.NomeCampo Then
                                        If RigaDati.Table.Columns.Contains("gguid_" & NomeCampoRaw) Then
                                            GGUIDTROVATO = RigaDati.Item("gguid_" & NomeCampoRaw)
                                        End If
                                    End If
                                End If
                                ' For geographic targets, the source row's own lat_ and lng_
                                ' values are normalised in place by NT.CheckValueDBNull.
                                If _TabellaPadre.ElencoCampi(NomeCampoTrovato).TipoCampo = TipoCampo.PosizioneGeografica Then
                                    If RigaDati.Table.Columns.Contains("lat_" & NomeCampoRaw) Then
                                        RigaDati.Item("lat_" & NomeCampoRaw) = NT.CheckValueDBNull(RigaDati.Item("lat_" & NomeCampoRaw))
                                    End If
                                    If RigaDati.Table.Columns.Contains("lng_" & NomeCampoRaw) Then
                                        RigaDati.Item("lng_" & NomeCampoRaw) = NT.CheckValueDBNull(RigaDati.Item("lng_" & NomeCampoRaw))
                                    End If
                                End If
                                ' Image and signature targets copy the thumbnail bytes. When V
                                ' holds JSON, a linked CTEMPFile with Inserimento is registered
                                ' under its gguidfile, replacing any earlier entry with the same
                                ' key.
                                If _TabellaPadre.ElencoCampi(NomeCampoTrovato).TipoCampo = TipoCampo.Immagine Or _TabellaPadre.ElencoCampi(NomeCampoTrovato).TipoCampo = TipoCampo.Firma Then

                                    If _TabellaPadre.ElencoCampi(NomeCampoTrovato).NomeCampo <> Campo.NomeCampo Then
                                        If RigaDati.Table.Columns.Contains("thumb_" & NomeCampoRaw) And RigaAttuale.Table.Columns.Contains("thumb_" & NomeCampoTrovato) Then
                                            If Not IsDBNull(RigaDati.Item("thumb_" & NomeCampoRaw)) Then
                                                RigaAttuale.Item("thumb_" & NomeCampoTrovato) = RigaDati.Item("thumb_" & NomeCampoRaw)

                                                If V <> "" Then
                                                    Dim T As New CDati.CTEMPFile
                                                    Dim JOBJ3 As JObject = Newtonsoft.Json.JsonConvert.DeserializeObject(Of JObject)(V)
                                                    ' TryGetValue is used only as a presence test: a
                                                    ' link key with value 1 is added when missing, and
                                                    ' an existing one is left as it is.
                                                    If JOBJ3.TryGetValue("link", New JValue(0)) = False Then
                                                        JOBJ3.Add("link", 1)
                                                    End If
                                                    V = JsonConvert.SerializeObject(JOBJ3)
                                                    T.NomeFileIniziale = JOBJ3.Item("nomefile").ToString
                                                    T.Tipo = CTEMPFile.TipoFile.Immagine

                                                    T.GGUIDCampo = _Campo.GGUID
                                                    T.GGUIDRif = JOBJ3.Item("gguidfile").ToString
                                                    T.Operazione = CTEMPFile.TipoOperazione.Inserimento

                                                    T.GGUIDRifOLD = ""
                                                    T.NomeCampo = NomeCampoTrovato
                                                    T.NomeTabella = _TabellaPadre.NomeTabella
                                                    T.Linkata = True
                                                    Dim IM As Image = Image.FromStream(New IO.MemoryStream(CType(RigaDati.Item("thumb_" & NomeCampoRaw), Byte())))
                                                    T.Thumb = IM
                                                    T.NomeFile = JOBJ3.Item("nomefile").ToString
                                                    If _TabellaPadre.ElencoTEMPFile.ContainsKey(T.GGUIDRif) = True Then
                                                        _TabellaPadre.ElencoTEMPFile.Remove(T.GGUIDRif)
                                                    End If
                                                    _TabellaPadre.ElencoTEMPFile.Add(T.GGUIDRif, T)
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            Next

                            ' The text result is stored by the parent column type. A date is
                            ' stored only if V parses as one, otherwise the old value stays. A
                            ' string is stored as is. A Double becomes 0 when V is not numeric,
                            ' e.g. '' or 'abc'. Any other type takes V directly.
                            If RigaAttuale.Table.Columns(NomeCampoTrovato).DataType.ToString = "System.DateTime" Then
                                If IsDate(V) = True Then
                                    RigaAttuale.Item(NomeCampoTrovato) = V
                                End If
                            Else
                                If RigaAttuale.Table.Columns(NomeCampoTrovato).DataType.ToString = "System.String" Then
                                    RigaAttuale.Item(NomeCampoTrovato) = V
                                Else
                                    If RigaAttuale.Table.Columns(NomeCampoTrovato).DataType.ToString = "System.Double" Then
                                        If IsNumeric(V) = False Then
                                            RigaAttuale.Item(NomeCampoTrovato) = 0
                                        Else
                                            RigaAttuale.Item(NomeCampoTrovato) = V
                                        End If
                                    Else
                                        RigaAttuale.Item(NomeCampoTrovato) = V
                                    End If
                                End If
                            End If
                            ' An expression referencing this target, either [field] in the parent
                            ' table or [table.field] / {table.field} in its Dettaglio, triggers
                            ' one full recalculation at the end when CalcolaEspressioni allows it.
                            If _TabellaPadre.ChiaviEspressioni.ContainsKey("[" & NomeCampoTrovato & "]") Then
                                ForzaCalcoloEspressioni = True
                            End If
                            If IsNothing(_TabellaPadre.Dettaglio) = False Then
                                If ForzaCalcoloEspressioni = False Then
                                    If _TabellaPadre.Dettaglio.ChiaviEspressioni.ContainsKey("[" & Campo.NomeTabella & "." & NomeCampoTrovato & "]") Or _TabellaPadre.Dettaglio.ChiaviEspressioni.ContainsKey("{" & Campo.NomeTabella & "." & NomeCampoTrovato & "}") Then
                                        ForzaCalcoloEspressioni = True
                                    End If
                                End If
                            End If


                            If _TabellaPadre.ElencoCampi(NomeCampoTrovato).TipoCampo = TipoCampo.SottoTabella Then
                                If _TabellaPadre.ElencoCampi(NomeCampoTrovato).NomeCampo <> Campo.NomeCampo Then
                                    ListaCampiRiordinati.Add(New Object() {_TabellaPadre.ElencoCampi(NomeCampoTrovato), GGUIDTROVATO})
                                End If
                            End If
                            _TabellaPadre.CambioValoriRiga(_TabellaPadre.ElencoCampi(NomeCampoTrovato), _RigaAttuale, False)

                        End If
                    End If
                Next
                ' The focused parent row is refreshed to show the new values, then this box's own
                ' field is notified unless CampiFatti already lists it.
                _TabellaPadre.VistaGriglia.RefreshRow(_TabellaPadre.VistaGriglia.FocusedRowHandle)

                If CampiFatti.Contains(_Campo.NomeCampo) = False Then
                    _TabellaPadre.CambioValoriRiga(_Campo, _RigaAttuale, False)
                End If

                ' Cascade: the target column's editor is taken as a RepositoryItemButtonEdit whose
                ' Tag keys DB.SottoTabelle. The registered box is pointed at the same parent row
                ' and CampiFatti and selects the record with the captured gguid, without closing
                ' anything or recalculating.
                For Each OB As Object() In ListaCampiRiordinati
                    Dim C As CCampoControllo = OB(0)
                    Dim BE As RepositoryItemButtonEdit = _TabellaPadre.VistaGriglia.Columns(C.NomeCampo).ColumnEdit
                    If IsNothing(BE) = False Then
                        Dim SottoTabella As CBOXSottoTabella = DB.SottoTabelle(BE.Tag)
                        If IsNothing(SottoTabella) = False Then
                            If OB(1) <> "" Then
                                Dim C1() As DataRow = CType(SottoTabella.Griglia.DataSource, DataTable).Select("gguid='" & OB(1) & "'")
                                If C1.Count > 0 Then
                                    SottoTabella.CampiFatti = CampiFatti
                                    SottoTabella.TabellaPadre = TabellaPadre
                                    ' ControlloPadre is cleared so the nested box's
                                    ' SelezionataRiga takes the grid-row branch; the
                                    ' control-branch cascade passes the parent control instead.
                                    SottoTabella.ControlloPadre = Nothing
                                    SottoTabella.RigaAttuale = RigaAttuale
                                    SottoTabella.SelezionataRiga(C1(0), C.Parametri("ABBI"), SottoTabella.Griglia.DataSource, False, False)
                                End If
                            End If
                        End If

                    End If
                Next

                ' Nested calls pass CalcolaEspressioni False, so only the outermost selection
                ' performs the full recalculation.
                If ForzaCalcoloEspressioni = True And CalcolaEspressioni = True Then
                    _TabellaPadre.ForzaRicalcoloEspressioni(Errore)
                End If
                If ChiudiBOX = True Then
                    Contenitore.Close()
                End If
            ElseIf IsNothing(_ControlloPadre) = False Then

                Dim ListaCampiRiordinati As New List(Of Object())

                If Tabella.TableName = _NomeTabella Then
                    _ControlloPadre.Dettaglio.ElencoCampi("gguid_" & _Campo.NomeCampo)(False) = RigaDati.Item("gguid")
                    NT.CampoConfermato(_ControlloPadre.Dettaglio, _ControlloPadre.Dettaglio.ElencoCampi("gguid_" & _Campo.NomeCampo), False)
                    If IsNothing(_ControlloPadre.Dettaglio.ElencoCampi("gguid_" & _Campo.NomeCampo).Controllo) = False Then
                        _ControlloPadre.Dettaglio.ElencoCampi("gguid_" & _Campo.NomeCampo).Controllo(False) = RigaDati.Item("gguid")
                    Else
                        _ControlloPadre.Dettaglio.CambioValoreCampo(ControlloPadre.ElencoCampi("gguid_" & _Campo.NomeCampo))
                    End If

                End If

                For Each JOBJ As JObject In Abbi
                    NomeCampoTrovato = NT.NPAR(JOBJ.Item("TO").ToString)
                    If _ControlloPadre.Dettaglio.ElencoCampi.ContainsKey(NomeCampoTrovato) Then


                        If NomeCampoTrovato <> "" And CampiFatti.Contains(_ControlloPadre.Dettaglio.ElencoCampi(NomeCampoTrovato).NomeCampo) = False Then
                            V = JOBJ.Item("FROM").ToString

                            Dim ListaCampi As List(Of String) = NT.EstraiListaCondizioni(V)
                            Dim GGUIDTROVATO = ""
                            Dim NOMECAMPORAW = ""
                            ' Unlike the grid branch, a null source value leaves its token in V
                            ' unchanged, and dates do not empty V.
                            For Each NomeCampo In ListaCampi
                                NOMECAMPORAW = NT.NPAR(NomeCampo)
                                If Tabella.Columns.Contains(NOMECAMPORAW) = True Then
                                    If IsDBNull(RigaDati.Item(NOMECAMPORAW)) = False Then
                                        V = Replace(V, NomeCampo, RigaDati.Item(NOMECAMPORAW))
                                    End If
                                End If

                                If CampiSottoTabella.Contains(NOMECAMPORAW) And _ControlloPadre.Dettaglio.ElencoCampi(NomeCampoTrovato).TipoCampo = TipoCampo.SottoTabella Then
                                    If _ControlloPadre.Dettaglio.ElencoCampi(NomeCampoTrovato).NomeCampo <> Campo.NomeCampo Then
                                        If RigaDati.Table.Columns.Contains("gguid_" & NOMECAMPORAW) Then
                                            GGUIDTROVATO = RigaDati.Item("gguid_" & NOMECAMPORAW)
                                        End If
                                    End If
                                End If
                            Next
                            ' Numbers are parsed with Val after turning commas into dots, so
                            ' '12,5' becomes 12.5 and 'abc' becomes 0. Dates are set only when V
                            ' parses, and check fields take Val(V).
                            Select Case _ControlloPadre.Dettaglio.ElencoCampi(NomeCampoTrovato).TipoCampo
                                Case TipoCampo.Data
                                    If IsDate(V) = True Then
                                        _ControlloPadre.Dettaglio.ElencoCampi(NomeCampoTrovato)(False) = CDate(V)
                                    End If
                                Case TipoCampo.Check
                                    _ControlloPadre.Dettaglio.ElencoCampi(NomeCampoTrovato)(False) = Val(V)
                                Case TipoCampo.NumeroIntero, TipoCampo.NumeroInteroBIG, TipoCampo.NumeroVirgola, TipoCampo.Valuta, TipoCampo.Percentuale
                                    _ControlloPadre.Dettaglio.ElencoCampi(NomeCampoTrovato)(False) = Val(Replace(V, ",", "."))
                                ' Geographic targets copy lat_ and lng_ from the column of the
                                ' last token in the FROM list, since NOMECAMPORAW keeps the final
                                ' loop value.
                                Case TipoCampo.PosizioneGeografica

                                    If _ControlloPadre.Dettaglio.ElencoCampi(NomeCampoTrovato).TipoCampo = TipoCampo.PosizioneGeografica Then
                                        If Tabella.Columns.Contains("lat_" & NOMECAMPORAW) Then
                                            _ControlloPadre.Dettaglio.ElencoCampi("lat_" & NomeCampoTrovato)(False) = NT.CheckValueDBNull(RigaDati.Item("lat_" & NOMECAMPORAW))
                                        End If
                                        If Tabella.Columns.Contains("lng_" & NOMECAMPORAW) Then
                                            _ControlloPadre.Dettaglio.ElencoCampi("lng_" & NomeCampoTrovato)(False) = NT.CheckValueDBNull(RigaDati.Item("lng_" & NOMECAMPORAW))
                                        End If
                                    End If

                                Case Else
                                    _ControlloPadre.Dettaglio.ElencoCampi(NomeCampoTrovato)(False) = V
                            End Select

                            NT.CampoConfermato(_ControlloPadre.Dettaglio, _ControlloPadre.Dettaglio.ElencoCampi(NomeCampoTrovato), False)
                            If IsNothing(_ControlloPadre.Dettaglio.ElencoCampi(NomeCampoTrovato).Controllo) = False Then

                                ' A sub-table control receives V as its base value and is notified
                                ' only when this box's parent is a CSottoTabella. Other controls
                                ' get V directly (dates via CDate), with CambioValoreCampo only
                                ' when a CRigaVerticale is involved. Fields without a control are
                                ' always notified.
                                If _ControlloPadre.Dettaglio.ElencoCampi(NomeCampoTrovato).TipoCampo = TipoCampo.SottoTabella And TypeOf _ControlloPadre.Dettaglio.ElencoCampi(NomeCampoTrovato).Controllo Is CSottoTabella Then
                                    CType(_ControlloPadre.Dettaglio.ElencoCampi(NomeCampoTrovato).Controllo, CSottoTabella).ValoreCampoBase = V
                                    If TypeOf Me.ControlloPadre Is CSottoTabella Then
                                        _ControlloPadre.Dettaglio.CambioValoreCampo(ControlloPadre.Dettaglio.ElencoCampi(NomeCampoTrovato))
                                    End If
                                ElseIf _ControlloPadre.Dettaglio.ElencoCampi(NomeCampoTrovato).TipoCampo = TipoCampo.Data Then
                                    If IsDate(V) = True Then
                                        _ControlloPadre.Dettaglio.ElencoCampi(NomeCampoTrovato).Controllo(False) = CDate(V)
                                    End If

                                Else
                                    _ControlloPadre.Dettaglio.ElencoCampi(NomeCampoTrovato).Controllo(False) = V
                                    If TypeOf Me.ControlloPadre Is CRigaVerticale Or TypeOf _ControlloPadre.Dettaglio.ElencoCampi(NomeCampoTrovato).Controllo Is CRigaVerticale Then
                                        _ControlloPadre.Dettaglio.CambioValoreCampo(ControlloPadre.Dettaglio.ElencoCampi(NomeCampoTrovato))
                                    End If
                                End If
                            Else
                                _ControlloPadre.Dettaglio.CambioValoreCampo(ControlloPadre.Dettaglio.ElencoCampi(NomeCampoTrovato))

                            End If
                            If _ControlloPadre.Dettaglio.ElencoCampi(NomeCampoTrovato).TipoCampo = TipoCampo.SottoTabella Then
                                If _ControlloPadre.Dettaglio.ElencoCampi(NomeCampoTrovato).NomeCampo <> Campo.NomeCampo Then
                                    ListaCampiRiordinati.Add(New Object() {_ControlloPadre.Dettaglio.ElencoCampi(NomeCampoTrovato), GGUIDTROVATO})

                                End If
                            End If

                            ' For images and signatures, the thumbnail from thumb_ of the last
                            ' token's column is shown in a CImmagine or CFirma control. V is then
                            ' parsed as JSON; if that yields an object, it is saved back with link
                            ' set and registered in the Dettaglio as a linked CTEMPFile, replacing
                            ' any entry with the same gguidfile.
                            If _ControlloPadre.Dettaglio.ElencoCampi(NomeCampoTrovato).TipoCampo = TipoCampo.Immagine Or _ControlloPadre.Dettaglio.ElencoCampi(NomeCampoTrovato).TipoCampo = TipoCampo.Firma Then
                                If _ControlloPadre.Dettaglio.ElencoCampi(NomeCampoTrovato).NomeCampo <> Campo.NomeCampo Then
                                    If RigaDati.Table.Columns.Contains("thumb_" & NOMECAMPORAW) Then
                                        Dim IM As Image = Nothing
                                        If Not IsDBNull(RigaDati.Item("thumb_" & NOMECAMPORAW)) Then
                                            IM = Image.FromStream(New IO.MemoryStream(CType(RigaDati.Item("thumb_" & NOMECAMPORAW), Byte())))
                                            If IsNothing(_ControlloPadre.Dettaglio.ElencoCampi(NomeCampoTrovato).Controllo) = False Then
                                                If TypeOf _ControlloPadre.Dettaglio.ElencoCampi(NomeCampoTrovato).Controllo Is CImmagine Then
                                                    CType(_ControlloPadre.Dettaglio.ElencoCampi(NomeCampoTrovato).Controllo, CImmagine).TextEdit1.Image = IM
                                                End If
                                                If TypeOf _ControlloPadre.Dettaglio.ElencoCampi(NomeCampoTrovato).Controllo Is CFirma Then
                                                    CType(_ControlloPadre.Dettaglio.ElencoCampi(NomeCampoTrovato).Controllo, CFirma).TextEdit1.Image = IM
                                                End If
                                            End If

                                        End If


                                        Dim JOBJ3 As JObject = Newtonsoft.Json.JsonConvert.DeserializeObject(Of JObject)(V)
                                        If IsNothing(JOBJ3) = False Then
                                            If JOBJ3.TryGetValue("link", New JValue(0)) = False Then
                                                JOBJ3.Add("link", 1)
                                            End If
                                            V = JsonConvert.SerializeObject(JOBJ3)
                                            _ControlloPadre.Dettaglio.ElencoCampi(NomeCampoTrovato)(False) = V
                                            Dim T As New CDati.CTEMPFile
                                            T.NomeFileIniziale = JOBJ3.Item("nomefile").ToString
                                            T.Tipo = CTEMPFile.TipoFile.Immagine
                                            T.GGUIDCampo = _Campo.GGUID
                                            T.GGUIDRif = JOBJ3.Item("gguidfile").ToString
                                            T.Operazione = CTEMPFile.TipoOperazione.Inserimento
                                            T.GGUIDRifOLD = ""
                                            T.NomeCampo = NomeCampoTrovato
                                            T.NomeTabella = _ControlloPadre.Dettaglio.NomeTabella
                                            T.Linkata = True
                                            T.Thumb = IM
                                            T.NomeFile = JOBJ3.Item("nomefile").ToString
                                            If _ControlloPadre.Dettaglio.ElencoTEMPFile.ContainsKey(T.GGUIDRif) = True Then
                                                _ControlloPadre.Dettaglio.ElencoTEMPFile.Remove(T.GGUIDRif)
                                            End If
                                            _ControlloPadre.Dettaglio.ElencoTEMPFile.Add(T.GGUIDRif, T)
                                        End If
                                    End If
                                End If
                            End If
                        End If
                        ' This check sits inside the mapping loop, so the link takes the row's
                        ' gguid at the first mapping whose target exists in the Dettaglio, and
                        ' only if it is still empty.
                        If _ControlloPadre.Dettaglio.ElencoCampi("gguid_" & _Campo.NomeCampo)(False) = "" Then
                            _ControlloPadre.Dettaglio.ElencoCampi("gguid_" & _Campo.NomeCampo)(False) = RigaDati.Item("gguid")
                            NT.CampoConfermato(_ControlloPadre.Dettaglio, _ControlloPadre.Dettaglio.ElencoCampi("gguid_" & _Campo.NomeCampo), False)
                        End If

                    End If
                Next

                ' The nested box is found by the control's Chiave, or, when the field has no
                ' control, by scanning DB.SottoTabelle for a box on the same ntab table. Failing
                ' both, a new box is created and configured through Campo before the gguid lookup.
                For Each OB As Object() In ListaCampiRiordinati
                    Dim C As CCampoControllo = OB(0)
                    Dim SottoTabella As CBOXSottoTabella = Nothing

                    If IsNothing(C.Controllo) = False Then
                        SottoTabella = DB.SottoTabelle(C.Controllo.Chiave)
                    Else
                        Dim L As New List(Of String)(DB.SottoTabelle.Keys)
                        For Each K As String In L
                            If DB.SottoTabelle(K).NomeTabella = C.Parametri("ntab").ToString Then
                                SottoTabella = DB.SottoTabelle(K)
                                Exit For
                            End If
                        Next
                    End If

                    If IsNothing(SottoTabella) = True Then
                        SottoTabella = New CBOXSottoTabella
                        SottoTabella.Campo = C
                    End If

                    If OB(1) <> "" Then
                        Dim C1() As DataRow = CType(SottoTabella.Griglia.DataSource, DataTable).Select("gguid='" & OB(1) & "'")
                        If C1.Count > 0 Then
                            SottoTabella.ControlloPadre = _ControlloPadre
                            SottoTabella.CampiFatti = CampiFatti
                            SottoTabella.RigaAttuale = RigaAttuale
                            SottoTabella.SelezionataRiga(C1(0), C.Parametri("ABBI"), SottoTabella.Griglia.DataSource, False, False)
                        End If
                    End If

                Next

                If ChiudiBOX = True Then
                    Contenitore.Close()
                End If
            End If
        Catch ex As Exception
            FM.VisualizzaErrore(ex.Message & " - (" & V & " -> " & NomeCampoTrovato & ")")
        End Try
    End Sub

    ''' <summary>
    ''' Leaving a grid clears its hot-tracked row, which repaints that row and restores the default
    ''' cursor.
    ''' </summary>
    Private Sub VistaGriglia_MouseLeave(sender As Object, e As EventArgs) Handles VistaGriglia.MouseLeave
        HotTrackRow = Integer.MinValue
    End Sub

    Private Sub VistaGriglia2_MouseLeave(sender As Object, e As EventArgs) Handles VistaGriglia2.MouseLeave
        HotTrackRow2 = Integer.MinValue
    End Sub

    ''' <summary>
    ''' Hot-tracks the data cell under the mouse; anywhere else, the sentinel Integer.MinValue is
    ''' used.
    ''' </summary>
    Private Sub VistaGriglia2_MouseMove(sender As Object, e As MouseEventArgs) Handles VistaGriglia2.MouseMove
        Dim View As GridView = sender

        Dim hi As GridHitInfo
        hi = View.CalcHitInfo(New Point(e.X, e.Y))
        If hi.InRowCell Then
            HotTrackRow2 = hi.RowHandle
        Else
            HotTrackRow2 = Integer.MinValue
        End If
    End Sub

    Private Sub VistaGriglia_MouseMove(sender As Object, e As MouseEventArgs) Handles VistaGriglia.MouseMove
        Dim View As GridView = sender

        Dim hi As GridHitInfo
        hi = View.CalcHitInfo(New Point(e.X, e.Y))
        If hi.InRowCell Then
            HotTrackRow = hi.RowHandle
        Else
            HotTrackRow = Integer.MinValue
        End If
    End Sub

    ''' <summary>
    ''' Paints the auto-filter row with ColoreFiltro and the hot-tracked row with
    ''' ColoreFocusSfondoRiga. The filter row returns early so it never takes the hover colour, and
    ''' styling errors are ignored.
    ''' </summary>
    Private Sub VistaGriglia2_RowCellStyle(sender As Object, e As RowCellStyleEventArgs) Handles VistaGriglia2.RowCellStyle
        Try
            If VistaGriglia2.IsFilterRow(e.RowHandle) = True Then
                e.Appearance.BackColor = NT.ColoreFiltro
                Exit Sub
            End If

            If e.RowHandle = HotTrackRow2 Then
                e.Appearance.BackColor = NT.ColoreFocusSfondoRiga
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub VistaGriglia_RowCellStyle(sender As Object, e As RowCellStyleEventArgs) Handles VistaGriglia.RowCellStyle
        Try
            If VistaGriglia.IsFilterRow(e.RowHandle) = True Then
                e.Appearance.BackColor = NT.ColoreFiltro
                Exit Sub
            End If
            If e.RowHandle = HotTrackRow Then
                e.Appearance.BackColor = NT.ColoreFocusSfondoRiga
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' The setter acts only on change: the old and the new row are refreshed so RowCellStyle
    ''' redraws both. Handles of 0 or more get the hand cursor; negative handles, including the
    ''' MinValue sentinel, get the default one.
    ''' </summary>
    Private Property HotTrackRow As Integer
        Get
            Return HotTrackRowValue
        End Get
        Set(value As Integer)
            If HotTrackRowValue = value Then Exit Property
            Dim OldValue = HotTrackRowValue
            HotTrackRowValue = value
            VistaGriglia.RefreshRow(OldValue)
            VistaGriglia.RefreshRow(HotTrackRowValue)

            Try
                If HotTrackRowValue >= 0 Then
                    Griglia.Cursor = Cursors.Hand
                Else
                    Griglia.Cursor = Cursors.Default
                End If
            Catch ex As Exception

            End Try
        End Set
    End Property

    Private Property HotTrackRow2 As Integer
        Get
            Return HotTrackRowValue2
        End Get
        Set(value As Integer)
            If HotTrackRowValue2 = value Then Exit Property
            Dim OldValue = HotTrackRowValue2
            HotTrackRowValue2 = value
            VistaGriglia2.RefreshRow(OldValue)
            VistaGriglia2.RefreshRow(HotTrackRowValue2)

            Try
                If HotTrackRowValue2 >= 0 Then
                    Griglia2.Cursor = Cursors.Hand
                Else
                    Griglia2.Cursor = Cursors.Default
                End If
            Catch ex As Exception

            End Try

        End Set
    End Property

    ''' <summary>
    ''' A left click on a child-grid cell, other than the filter row, completes a two-step choice.
    ''' RigaPrincipale's mappings are applied without closing, then the clicked row's mappings close
    ''' the popup. The parent row is recalculated once, and FormAppoggio, if any, is closed.
    ''' </summary>
    Private Sub VistaGriglia2_MouseDown(sender As Object, e As MouseEventArgs) Handles VistaGriglia2.MouseDown
        Dim View As GridView

        View = sender
        Dim hi As GridHitInfo
        hi = View.CalcHitInfo(New Point(e.X, e.Y))

        If hi.InRowCell Then
            If VistaGriglia2.IsFilterRow(hi.RowHandle) = True Then
                Exit Sub
            End If
            If e.Button = Windows.Forms.MouseButtons.Left Then

                Dim Riga As DataRow = View.GetDataRow(hi.RowHandle)

                RigaSecondaria = Riga

                CampiFatti.Clear()
                If IsNothing(_TabellaPadre) = False Then
                    _TabellaPadre.BloccaRicalcoloSottoTabelle = True
                End If

                SelezionataRiga(RigaPrincipale, _Campo.Parametri("ABBI"), Griglia.DataSource, False)
                SelezionataRiga(Riga, SottoAbbinamenti, Griglia2.DataSource, True)

                If IsNothing(TabellaPadre) = False Then
                    If IsNothing(_TabellaPadre) = False Then
                        _TabellaPadre.BloccaRicalcoloSottoTabelle = False
                    End If
                    TabellaPadre.ForzaRicalcoloEspressioniRiga(RigaAttuale, Errore, False)
                End If
                If IsNothing(FormAppoggio) = False Then
                    FormAppoggio.Close()
                End If
            End If
        End If

        hi = Nothing
    End Sub

    ''' <summary>
    ''' A left click on a main-grid cell without a child table applies the row and closes the popup.
    ''' With a child table, the row becomes RigaPrincipale and the child page opens when it has
    ''' children, otherwise the row is applied as final. FormAppoggio closes only after an applied
    ''' choice, not when moving to the child page.
    ''' </summary>
    Private Sub VistaGriglia_MouseDown(sender As Object, e As MouseEventArgs) Handles VistaGriglia.MouseDown
        Dim View As GridView

        View = sender
        Dim hi As GridHitInfo
        hi = View.CalcHitInfo(New Point(e.X, e.Y))

        If hi.InRowCell Then
            If VistaGriglia.IsFilterRow(hi.RowHandle) = True Then
                Exit Sub
            End If
            If e.Button = Windows.Forms.MouseButtons.Left Then


                Dim Riga As DataRow = View.GetDataRow(hi.RowHandle)
                If NomeSottoTabella = "" Then
                    CampiFatti.Clear()
                    If IsNothing(_TabellaPadre) = False Then
                        _TabellaPadre.BloccaRicalcoloSottoTabelle = True
                    End If

                    SelezionataRiga(Riga, _Campo.Parametri("ABBI"), Griglia.DataSource, True)
                    If IsNothing(TabellaPadre) = False Then
                        If IsNothing(_TabellaPadre) = False Then
                            _TabellaPadre.BloccaRicalcoloSottoTabelle = False
                        End If
                        TabellaPadre.ForzaRicalcoloEspressioniRiga(RigaAttuale, Errore, False)
                    End If
                    If IsNothing(FormAppoggio) = False Then
                        RigaPrincipale = Riga
                        FormAppoggio.Close()
                    End If
                Else
                    RigaPrincipale = Riga
                    If AggiornaTabellaSecondaria() = True Then
                        XtraTabControl1.SelectedTabPage = XtraTabPage2
                    Else
                        CampiFatti.Clear()
                        If IsNothing(_TabellaPadre) = False Then
                            _TabellaPadre.BloccaRicalcoloSottoTabelle = True
                        End If
                        SelezionataRiga(Riga, _Campo.Parametri("ABBI"), Griglia.DataSource, True)
                        If IsNothing(TabellaPadre) = False Then
                            If IsNothing(_TabellaPadre) = False Then
                                _TabellaPadre.BloccaRicalcoloSottoTabelle = False
                            End If
                            TabellaPadre.ForzaRicalcoloEspressioniRiga(RigaAttuale, Errore, False)
                        End If
                        If IsNothing(FormAppoggio) = False Then
                            RigaPrincipale = Riga
                            FormAppoggio.Close()
                        End If
                    End If

                End If
            End If
        End If

        hi = Nothing
    End Sub

    ''' <summary>
    ''' Loads the child rows of RigaPrincipale, matching gguidp to its gguid, and returns True only
    ''' when at least one exists. Child-condition placeholders are filled from the grid parent ([
    ''' from RigaAttuale, $ constants, { from its Dettaglio) and from the control parent ([ and $
    ''' only). If any placeholder character remains, it returns False without querying. With no
    ''' child rows, the child mapping targets are reset, so the caller applies the main row alone.
    ''' Exceptions are shown and give False.
    ''' </summary>
    Private Function AggiornaTabellaSecondaria() As Boolean
        Try
            If IsNothing(RigaPrincipale) = True Then Return False
            ' Clearing ButtonEdit1 runs its EditValueChanged handler, unless BloccoTesto is set,
            ' so the old child find filter is dropped before new rows arrive.
            ButtonEdit1.Text = ""
            Dim Stringa As String = ""

            Dim CT As CTabellaDB = DB.CreaCTabellaDB(NT.Sistema, NomeSottoTabella)

            ' The same uta filter as in Campo, evaluated for the child table.
            If NT.NPER(CT.Scaricabile_SI) = False Then
                If NT.NPER(CT.Scaricabile_SEL) = True Then
                    Stringa = "AND '|' + uta + '|' LIKE '%|" & Replace(CStr(NT.Sistema.IDUtente), "'", "''") & "|%'"
                End If
            End If

            Dim T As New DataTable
            Dim CO As New OleDb.OleDbCommand
            Dim StringaSQL As String = ""
            Dim GGUIDPrincipale As String = Replace(RigaPrincipale.Item("gguid").ToString, "'", "''")
            If SottoCondizione <> "" Then
                Dim C As Dictionary(Of String, String) = NT.EstraiDizionarioCondizioni(SottoCondizione)
                ' This local Condizione shadows the field of the same name; the field is not
                ' changed here.
                Dim Condizione As String = SottoCondizione
                For Each K As String In New List(Of String)(C.Keys)
                    If IsNothing(_TabellaPadre) = False Then
                        If Mid(K, 1, 1) = "[" Then
                            Dim t1 As String = Replace(K, "[", "")
                            t1 = Replace(t1, "]", "")

                            Condizione = Replace(Condizione, K, DB.PreparaCampoXSQL(_RigaAttuale.Table.Columns(t1), _RigaAttuale.Item(t1)))
                        ElseIf Mid(K, 1, 1) = "$" Then
                            If DB.Costanti.ContainsKey(K) = True Then
                                Condizione = Replace(Condizione, K, DB.Costanti(K))
                            Else
                                Condizione = Replace(Condizione, K, NT.CPARAMETRO(K))
                            End If
                        ElseIf Mid(K, 1, 1) = "{" Then
                            Dim SenzaParentesi As String = Replace(K, "{", "")
                            SenzaParentesi = Replace(SenzaParentesi, "}", "")

                            If IsNothing(_TabellaPadre.Dettaglio) = False Then
                                Condizione = Replace(Condizione, K, DB.PreparaCampoXSQL(_TabellaPadre.Dettaglio.ElencoCampi(SenzaParentesi).TipoCampo, NT.Sistema.TipoDB, _TabellaPadre.Dettaglio.ElencoCampi(SenzaParentesi)(False)))

                            End If
                        End If
                    End If
                    If IsNothing(_ControlloPadre) = False Then

                        If Mid(K, 1, 1) = "[" Then
                            Dim t1 As String = Replace(K, "[", "")
                            t1 = Replace(t1, "]", "")

                            Condizione = Replace(Condizione, K, DB.PreparaCampoXSQL(_ControlloPadre.ElencoCampi(t1).TipoCampo, NT.Sistema.TipoDB, _ControlloPadre.ElencoCampi(t1)(False)))

                        ElseIf Mid(K, 1, 1) = "$" Then
                            If DB.Costanti.ContainsKey(K) = True Then
                                Condizione = Replace(Condizione, K, DB.Costanti(K))
                            Else
                                Condizione = Replace(Condizione, K, NT.CPARAMETRO(K))
                            End If
                        End If

                    End If

                Next

                StringaSQL = "SELECT * FROM " & NomeSottoTabella & " WHERE gguidp='" & GGUIDPrincipale & "' AND eli=0 and ARC<9000  AND (" & Condizione & ") " & Stringa & " order by ind"

                ' The check covers the whole SQL, so a bracket, brace or $ inside a substituted
                ' value also counts as unresolved.
                If InStr(StringaSQL, "[") > 0 Or InStr(StringaSQL, "]") > 0 Or InStr(StringaSQL, "{") > 0 Or InStr(StringaSQL, "}") > 0 Or InStr(StringaSQL, "$") > 0 Then
                    Return False
                End If
            Else
                ' Without a child condition, only the parent link, the eli and ARC limits and the
                ' uta filter apply.
                StringaSQL = "SELECT * FROM " & NomeSottoTabella & " WHERE gguidp='" & GGUIDPrincipale & "' and ARC<9000 AND eli=0 " & Stringa & " order by ind"
            End If

            T = NT.Sistema.Tabella(StringaSQL)


            T.TableName = NomeSottoTabella
            ' C1 only tests whether the table has a row; the table is bound to the child grid in
            ' both cases, so an empty result clears the old children.
            Dim C1 As Boolean = False
            For Each R1 As DataRow In T.Rows
                C1 = True
                Exit For
            Next
            If C1 = True Then
                Griglia2.DataSource = T

                Return True
            Else

                Griglia2.DataSource = T

                If IsNothing(_TabellaPadre) = False And IsNothing(_RigaAttuale) = False Then
                    _TabellaPadre.VistaGriglia.CloseEditor()
                    _TabellaPadre.VistaGriglia.PostEditor()
                    ' Each TO target of the child mappings is reset to its column default and
                    ' pushed through CambioValoriRiga; the row and this box's own field are then
                    ' refreshed.
                    _RigaAttuale.Item("NN") = True
                    For Each OBJ As JObject In SottoAbbinamenti
                        Dim NomeCampoUno = OBJ("FROM").ToString
                        Dim NomeCampoDue = NT.NPAR(OBJ("TO").ToString)
                        If _RigaAttuale.Table.Columns.Contains(NomeCampoDue) Then
                            _RigaAttuale.Item(NomeCampoDue) = DB.ValoreDefaultRiga(_TabellaPadre.TabellaDati.Columns(NomeCampoDue))
                            _TabellaPadre.CambioValoriRiga(_TabellaPadre.ElencoCampi(NomeCampoDue), _RigaAttuale, True)
                        End If
                    Next
                    _TabellaPadre.VistaGriglia.RefreshRow(_TabellaPadre.VistaGriglia.FocusedRowHandle)
                    _TabellaPadre.CambioValoriRiga(_Campo, _RigaAttuale, True)
                End If
                If IsNothing(_ControlloPadre) = False Then
                    For Each OBJ As JObject In SottoAbbinamenti
                        Dim NomeCampoUno = OBJ("FROM").ToString
                        Dim NomeCampoDue = NT.NPAR(OBJ("TO").ToString)
                        If ControlloPadre.ElencoCampi.ContainsKey(NomeCampoDue) = True Then

                            ControlloPadre.ElencoCampi(NomeCampoDue)(False) = DB.ValoreDefaultCampo(ControlloPadre.ElencoCampi(NomeCampoDue).TipoCampo)
                            If IsNothing(ControlloPadre.ElencoCampi(NomeCampoDue).Controllo) = False Then
                                ControlloPadre.ElencoCampi(NomeCampoDue).Controllo(False) = ControlloPadre.ElencoCampi(NomeCampoDue)(False)
                            End If

                        End If
                    Next
                End If

            End If
        Catch ex As Exception
            FM.VisualizzaErrore(ex.Message)
            Return False
        End Try
        Return False
    End Function


    ''' <summary>
    ''' Clears everything the mappings wrote into the parent and closes the popup; button 0 of both
    ''' search boxes calls it.
    ''' </summary>
    Public Sub ResetScelta()
        ResetAbbinamenti()
        Contenitore.Close()
    End Sub

    ''' <summary>
    ''' Button 0 clears the choice. Button 1 opens FColSottoTabella modally on the main grid view
    ''' and disposes it afterwards.
    ''' </summary>
    Private Sub TextEdit1_ButtonPressed(sender As Object, e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) Handles TextEdit1.ButtonPressed
        If e.Button.Index = 0 Then
            ResetScelta()
        ElseIf e.Button.Index = 1 Then
            Dim F As System.Windows.Forms.Form = New FColSottoTabella
            CType(F, FColSottoTabella).NomeTabella = NomeTabella
            CType(F, FColSottoTabella).VistaGriglia = VistaGriglia
            CType(F, FColSottoTabella).SottoTabella = Me
            F.ShowDialog()
            F.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Button 1 returns to the main page without changing the selection; button 2 opens the column
    ''' form for the child view.
    ''' </summary>
    Private Sub buttonEdit1_ButtonPressed(sender As Object, e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) Handles ButtonEdit1.ButtonPressed
        If e.Button.Index = 0 Then
            ResetScelta()
        ElseIf e.Button.Index = 1 Then
            XtraTabControl1.SelectedTabPage = XtraTabPage1
        ElseIf e.Button.Index = 2 Then
            Dim F As System.Windows.Forms.Form = New FColSottoTabella
            CType(F, FColSottoTabella).NomeTabella = NomeSottoTabella
            CType(F, FColSottoTabella).VistaGriglia = VistaGriglia2
            CType(F, FColSottoTabella).SottoTabella = Me
            F.ShowDialog()
            F.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' A user column move or resize stores the new layout at once unless BloccaRiordinoColonne is
    ''' set; failures are reported, not thrown.
    ''' </summary>
    Private Sub VistaGriglia_ColumnPositionChanged(sender As Object, e As EventArgs) Handles VistaGriglia.ColumnPositionChanged
        If BloccaRiordinoColonne = True Then Exit Sub
        If SalvaFormaGriglia(_NomeTabella, VistaGriglia, Errore) = False Then
            FM.VisualizzaErrore(Errore.MessaggioErrore)
        End If
    End Sub

    Private Sub VistaGriglia_ColumnWidthChanged(sender As Object, e As ColumnEventArgs) Handles VistaGriglia.ColumnWidthChanged
        If BloccaRiordinoColonne = True Then Exit Sub
        If SalvaFormaGriglia(_NomeTabella, VistaGriglia, Errore) = False Then
            FM.VisualizzaErrore(Errore.MessaggioErrore)
        End If
    End Sub


    ''' <summary>
    ''' The child-grid layout is stored under the child table's name, separately from the main
    ''' grid's.
    ''' </summary>
    Private Sub VistaGriglia2_ColumnPositionChanged(sender As Object, e As EventArgs) Handles VistaGriglia2.ColumnPositionChanged
        If BloccaRiordinoColonne = True Then Exit Sub
        If SalvaFormaGriglia(NomeSottoTabella, VistaGriglia2, Errore) = False Then
            FM.VisualizzaErrore(Errore.MessaggioErrore)
        End If
    End Sub

    Private Sub VistaGriglia2_ColumnWidthChanged(sender As Object, e As ColumnEventArgs) Handles VistaGriglia2.ColumnWidthChanged
        If BloccaRiordinoColonne = True Then Exit Sub
        If SalvaFormaGriglia(NomeSottoTabella, VistaGriglia2, Errore) = False Then
            FM.VisualizzaErrore(Errore.MessaggioErrore)
        End If
    End Sub

    ''' <summary>
    ''' Serialises each column of Vista as NC, IN, VS, WD and SO (NomeCampo of the Tag, visible
    ''' index, visibility via NT.CONVBO, width, sort order) and stores the array in
    ''' NT.Sistema.FormeGriglie. The key is the lower-case table name plus * and |, so Clienti gives
    ''' clienti*|. The key is queued once in FormeGriglieDaSalvare. Any exception returns False with
    ''' code E369.
    ''' </summary>
    Public Function SalvaFormaGriglia(ByVal NomeTabella As String, ByVal Vista As GridView, ByRef errore As CErrore) As Boolean
        Dim Resultevento As Boolean = False
        errore.Reset()
        Try

            Dim JS As String = ""
            Dim JA As New JArray

            For Each Colonna As GridColumn In Vista.Columns
                Dim JO As New JObject

                Dim C As CCampoControllo = Colonna.Tag
                JO.Add("NC", C.NomeCampo)
                JO.Add("IN", Colonna.VisibleIndex)
                JO.Add("VS", NT.CONVBO(Colonna.Visible))
                JO.Add("WD", Colonna.Width)
                JO.Add("SO", CInt(Colonna.SortOrder))

                JA.Add(JO)
            Next

            Dim Trovato As Boolean = False

            Dim L As New List(Of String)(NT.Sistema.FormeGriglie.Keys)
            For Each K As String In L
                ' Only the part before the first | is compared, case-insensitively, and the first
                ' matching key is overwritten in place.
                If LCase(Split(K, "|")(0)) = LCase(NomeTabella & "*") Then
                    NT.Sistema.FormeGriglie(K) = JA
                    Trovato = True
                    If NT.Sistema.FormeGriglieDaSalvare.Contains(K) = False Then
                        NT.Sistema.FormeGriglieDaSalvare.Add(K)

                    End If
                    Exit For
                End If
            Next

            If Trovato = False Then
                NT.Sistema.FormeGriglie.Add(LCase(NomeTabella & "*") & "|", JA)
                If NT.Sistema.FormeGriglieDaSalvare.Contains(LCase(NomeTabella & "*") & "|") = False Then
                    NT.Sistema.FormeGriglieDaSalvare.Add(LCase(NomeTabella & "*") & "|")
                End If
            End If

        Catch ex As Exception
            errore.CodiceErrore = "E369"
            errore.MessaggioErrore = ex.Message
            Return False
        End Try

        Return True

    End Function

    ''' <summary>
    ''' The hyperlink, whose text Campo sets to EtichettaNuovo, and the picture both open the
    ''' new-record form.
    ''' </summary>
    Private Sub HyperlinkLabelControl1_Click(sender As Object, e As EventArgs) Handles HyperlinkLabelControl1.Click
        CreaNuovaAnagrafica()
    End Sub

    ''' <summary>
    ''' Opens a modal FDettaglioA hosting a CDettaglioMobile for the main table. A non-empty GGUID
    ''' afterwards means a record was saved. The grid is reloaded with Forza, because the query text
    ''' has not changed, and if the new row is found by gguid it is applied as the selection, which
    ''' also closes the popup. The form is disposed in every case.
    ''' </summary>
    Private Sub CreaNuovaAnagrafica()
        Dim CT As CTabellaDB = DB.CreaCTabellaDB(NT.Sistema, _NomeTabella)
        Dim C As New CDettaglioMobile
        Dim F As FDettaglioA = New FDettaglioA(CT.NomeTabella)
        F.Controls.Add(C)
        C.Aggancio = DockStyle.Fill
        C.FORMD = F
        C.TabellaDB = CT
        C.Etichetta = CT.EtichettaNuovo
        F.ShowDialog()
        If C.GGUID <> "" Then
            AggiornaSottoTabella(True)

            Dim C1() As DataRow = CType(Griglia.DataSource, DataTable).Select("gguid='" & C.GGUID & "'")
            If C1.Count > 0 Then
                CampiFatti.Clear()
                SelezionataRiga(C1(0), Campo.Parametri("ABBI"), Griglia.DataSource, True)

            End If
            VistaGriglia.RefreshRow(VistaGriglia.FocusedRowHandle)
            VistaGriglia2.RefreshRow(VistaGriglia2.FocusedRowHandle)

        End If
        F.Dispose()


    End Sub

    Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click
        CreaNuovaAnagrafica()
    End Sub
End Class
