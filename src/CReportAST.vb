' Builds a configurable grouped report over a parent table (TAB) and a child table (STAB), driven
' by JSON settings that name a date field, a search field, up to five text fields to group by and
' up to five numeric fields with an aggregate each. Impostazioni edits those settings in a dialog
' and returns them as JSON. Settaggi must be set before ReportBase, because the ReportBase setter
' reads the settings and the table descriptions that Settaggi loads to build the filter rows and
' grid columns. Process then reads the filter values, assembles one SQL statement and binds its
' DataTable to the grid, whose field names match the query's column names and aliases.
' PremutoBottoneAzioni opens a pop-up whose export item is handled by PremoBottonePOP.
Imports Newtonsoft.Json.Linq

Friend Class CReportAST
    Implements IReport
    Private _ElencoReport As CElencoReport = Nothing
    ''' <summary>
    ''' Description of the child table named by STAB, loaded in the Settaggi setter; the text and
    ''' numeric grid columns take their field definitions from it.
    ''' </summary>
    Private TabellaDB As CDati.CTabellaDB = Nothing
    ''' <summary>
    ''' Description of the parent table named by TAB, also loaded in the Settaggi setter; only the
    ''' date column is taken from it.
    ''' </summary>
    Private TabellaDBP As CDati.CTabellaDB = Nothing
    Private _ReportBase As CReportBase = Nothing
    ''' <summary>
    ''' Text field names, after NT.NPAR, in the order CTEXT1 to CTEXT5 were found non-empty; each
    ''' new text column looks up the entry just appended.
    ''' </summary>
    Private ListaValori As New List(Of String)
    Public Property ElencoReport() As CElencoReport Implements IReport.ElencoReport
        Get
            Return _ElencoReport
        End Get
        Set(ByVal value As CElencoReport)
            _ElencoReport = value
        End Set
    End Property
    Public Property ReportBase() As CReportBase Implements IReport.ReportBase
        Get
            Return _ReportBase
        End Get
        Set(ByVal value As CReportBase)
            _ReportBase = value
            ' The grid is set to fixed widths, no column moving and read-only, and its footer is
            ' shown so the summaries added below are visible.
            _ReportBase.CTabella1.VistaGriglia.OptionsView.ColumnAutoWidth = False
            _ReportBase.CTabella1.VistaGriglia.OptionsCustomization.AllowColumnMoving = False
            _ReportBase.CTabella1.VistaGriglia.OptionsBehavior.Editable = False
            _ReportBase.CTabella1.VistaGriglia.OptionsView.ShowFooter = True
            _ReportBase.TableLayoutPanel4.RowStyles(1).Height = 0
            Dim R As DevExpress.XtraVerticalGrid.Rows.BaseRow
            ' The date rows are added only when CDATE is set. Their tags CHECKDATA, DADATA and
            ' ADATA are the names Process reads back through Valore.
            If _Settaggi("CDATE").ToString <> "" Then
                R = _ReportBase.AggiungiRiga(CReportBase.TipoRiga.Titolo, NT.TR("DATE"), New Object() {""}, Errore)
                ' When AggiungiRiga returns Nothing, the message held in Errore is shown and the
                ' setter stops, so no later rows or columns are added.
                If IsNothing(_ReportBase.AggiungiRiga(CReportBase.TipoRiga.Check, NT.TR("FILTERFORDATE"), New Object() {"CHECKDATA"}, Errore, R)) Then
                    FM.VisualizzaErrore(Errore.MessaggioErrore)
                    Exit Property
                End If
                If IsNothing(_ReportBase.AggiungiRiga(CReportBase.TipoRiga.Data, NT.TR("FROM"), New Object() {"DADATA"}, Errore, R)) Then
                    FM.VisualizzaErrore(Errore.MessaggioErrore)
                    Exit Property
                End If
                If IsNothing(_ReportBase.AggiungiRiga(CReportBase.TipoRiga.Data, NT.TR("TO2"), New Object() {"ADATA"}, Errore, R)) Then
                    FM.VisualizzaErrore(Errore.MessaggioErrore)
                    Exit Property
                End If
            End If
            ' R now points to the FILTERS title, so the search and user rows below become its
            ' children.
            R = _ReportBase.AggiungiRiga(CReportBase.TipoRiga.Titolo, NT.TR("FILTERS"), New Object() {""}, Errore)
            If _Settaggi("CSEARCH").ToString <> "" Then
                ' The search row's caption is the child table's label for the CSEARCH field.
                Dim C As CDati.CCampo = DB.CreaCCampo(NT.Sistema, _Settaggi("STAB").ToString, NT.NPAR(_Settaggi("CSEARCH").ToString))
                If IsNothing(_ReportBase.AggiungiRiga(CReportBase.TipoRiga.Testo, C.EtichettaCampo, New Object() {"CAMPOCERCA"}, Errore, R)) Then
                    FM.VisualizzaErrore(Errore.MessaggioErrore)
                    Exit Property
                End If
            End If
            ' The row tagged UTENTE holds a user's display name, or the translated ALLS text,
            ' which Process maps back to a user key.
            Dim R3 = _ReportBase.AggiungiRiga(CReportBase.TipoRiga.Utenti, NT.TR("USER"), New Object() {"UTENTE"}, Errore, R)
            Dim CO As DevExpress.XtraGrid.Columns.GridColumn
            ' The first column is the parent table's date field, the same column Process selects
            ' first and orders by.
            CO = DB.AggiungiColonnaGriglia(NT.Sistema, _ReportBase.CTabella1.VistaGriglia, _ReportBase.CTabella1, TabellaDBP.Campi(NT.NPAR(_Settaggi("CDATE").ToString)), True, Errore, True)
            If IsNothing(CO) Then
                FM.VisualizzaErrore(Errore.MessaggioErrore)
                Exit Property
            End If
            CO.OptionsColumn.FixedWidth = True
            CO.Width = 150
            ' Each non-empty CTEXTn adds a child-table column whose field name is the plain column
            ' name that Process selects and groups by.
            For T = 1 To 5
                If _Settaggi("CTEXT" & T.ToString).ToString <> "" Then
                    ListaValori.Add(NT.NPAR(_Settaggi("CTEXT" & T.ToString).ToString))
                    CO = DB.AggiungiColonnaGriglia(NT.Sistema, _ReportBase.CTabella1.VistaGriglia, _ReportBase.CTabella1, TabellaDB.Campi(ListaValori(ListaValori.Count - 1)), True, Errore, True)
                    If IsNothing(CO) Then
                        FM.VisualizzaErrore(Errore.MessaggioErrore)
                        Exit Property
                    End If
                    CO.FieldName = CO.FieldName
                    CO.OptionsColumn.FixedWidth = True
                    CO.Width = 150
                End If
            Next
            Dim tesLabel As String = ""
            ' Each non-empty CNUMn adds a numeric column bound to the aggregate result that
            ' Process computes for it.
            For T = 1 To 5
                If _Settaggi("CNUM" & T.ToString).ToString <> "" Then
                    tesLabel = ""
                    ' The caption prefix depends on the aggregate name. Any other value leaves the
                    ' prefix empty, so the caption is the bare field label. For example, CGROUP2
                    ' "MAX" gives the LABELMAX text, a space, then the field caption.
                    Select Case _Settaggi("CGROUP" & T.ToString).ToString
                        Case "SUM"
                            tesLabel = NT.TR("LABELSUM") & " "
                        Case "MIN"
                            tesLabel = NT.TR("LABELMIN") & " "
                        Case "MAX"
                            tesLabel = NT.TR("LABELMAX") & " "
                        Case "AVG"
                            tesLabel = NT.TR("LABELAVG") & " "
                        Case "COUNT"
                            tesLabel = NT.TR("COUNT") & " "
                    End Select
                    CO = DB.AggiungiColonnaGriglia(NT.Sistema, _ReportBase.CTabella1.VistaGriglia, _ReportBase.CTabella1, TabellaDB.Campi(NT.NPAR(_Settaggi("CNUM" & T.ToString).ToString)), True, Errore, True)
                    If IsNothing(CO) Then
                        FM.VisualizzaErrore(Errore.MessaggioErrore)
                        Exit Property
                    End If
                    ' The column is rebound to the alias Process gives the aggregate: CGROUP "SUM"
                    ' over field qta becomes SUM_qta, the name of the result column.
                    CO.FieldName = _Settaggi("CGROUP" & T.ToString).ToString & "_" & CO.FieldName
                    CO.Caption = tesLabel & CO.Caption
                    CO.OptionsColumn.FixedWidth = True
                    CO.Width = 150
                    ' The footer summary is bound to the aliased field name and always sums the
                    ' column, whatever function CGROUP applied to it.
                    CO.SummaryItem.SummaryType = DevExpress.Data.SummaryItemType.Sum
                    CO.SummaryItem.FieldName = CO.FieldName
                    ' The footer shows two decimals by default. For currency or decimal-number
                    ' fields with an ND parameter, that value sets the decimals, so ND 3 gives
                    ' {0:n3}; other field types keep n2.
                    Dim n As String = "{0:n2}"
                    Dim campoNumero = TabellaDB.Campi(NT.NPAR(_Settaggi("CNUM" & T.ToString).ToString))
                    If campoNumero.TipoCampo = CDati.TipoCampo.Valuta Or campoNumero.TipoCampo = CDati.TipoCampo.NumeroVirgola Then
                        If campoNumero.Parametri.ContainsKey("ND") Then
                            n = "{0:n" & campoNumero.Parametri("ND").ToString & "}"
                        End If
                    End If
                    CO.SummaryItem.DisplayFormat = n
                End If
            Next
        End Set
    End Property
    ''' <summary>
    ''' Raw JSON settings. Each key read here or in Process is followed by ToString, so every key
    ''' the code reads must be present.
    ''' </summary>
    Private _Settaggi As JObject
    Public Property Settaggi() As JObject Implements IReport.Settaggi
        Get
            Return _Settaggi
        End Get
        Set(ByVal value As JObject)
            ' A Nothing value is ignored, keeping the earlier settings and table descriptions.
            If IsNothing(value) Then Exit Property
            _Settaggi = value
            ' The two table descriptions are loaded here, so they follow the settings in effect
            ' when ReportBase builds its columns.
            TabellaDB = DB.CreaCTabellaDB(NT.Sistema, _Settaggi("STAB").ToString)
            TabellaDBP = DB.CreaCTabellaDB(NT.Sistema, _Settaggi("TAB").ToString)
        End Set
    End Property
    Public Sub PremoBottonePOP(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Implements IReport.PremoBottonePOP
        Try
            ' The first element of the clicked item's Tag array picks the action, and only ESPORTA
            ' does anything. The export receives the grid and the report list's Label1 text.
            If e.Item.Tag(0) = "ESPORTA" Then
                If Not NT.EsportaGriglia(_ReportBase.CTabella1.Griglia, Errore, ElencoReport.Label1.Text) Then
                    FM.VisualizzaErrore(Errore.MessaggioErrore)
                Else
                    FM.VisualizzaConferma(NT.TR("EXPORTDATACOMPLETE"))
                End If
            End If
        Catch ex As Exception
            FM.VisualizzaErrore(ex.Message)
        End Try
    End Sub

    Public Sub PremutoBottoneAzioni() Implements IReport.PremutoBottoneAzioni
        ' Export needs calculated data. With no DataTable bound yet, the user is told to calculate
        ' the report first and no menu appears.
        If IsNothing(_ReportBase.CTabella1.TabellaDati) Then
            FM.VisualizzaErrore(NT.TR("CALCREPORTFOREXPORT"))
            Exit Sub
        End If
        ' The pop-up is rebuilt on each call. The single export item is wired to PremoBottonePOP
        ' before the items are handed to FM.PM.
        FM.ResettaPopMenu()
        AddHandler FM.AggiungiVocePopMenu(NT.TR("EXPORT"), New Object() {"ESPORTA"}, My.Resources.Resources.export32, True).ItemClick, AddressOf PremoBottonePOP
        If FM.BottoniMenuPop.Count > 0 Then
            FM.PM.AddItems(FM.BottoniMenuPop.ToArray)
            ' The pop-up opens in screen coordinates just under SimpleButton1, 5 pixels below its
            ' bottom edge.
            Dim P = _ElencoReport.SimpleButton1.PointToScreen(New Point(0, _ElencoReport.SimpleButton1.Height + 5))
            FM.PM.ShowPopup(P)
        End If
    End Sub

    Public Sub Process() Implements IReport.Process
        Try
            ' imposto l'utente
            _ReportBase.VGridControl2.CloseEditor()
            ' Closing and posting the active editor commits a value still being typed in the
            ' filter grid before the reads below.
            _ReportBase.VGridControl2.PostEditor()
            Dim userId As String = ""
            ' For a specific user, the display name is looked up among ListaUtenti's values and
            ' its key is used. The first match wins. If none matches, userId stays empty and no
            ' user condition is added.
            If _ReportBase("UTENTE").Properties.Value <> NT.TR("ALLS") Then
                For Each key In New List(Of String)(NT.Sistema.ListaUtenti.Keys)
                    If NT.Sistema.ListaUtenti.Item(key) = _ReportBase("UTENTE").Properties.Value Then
                        userId = key
                        Exit For
                    End If
                Next
            End If
            Dim select1 As String = ""
            Dim having1 As String = ""
            Dim group1 As String = ""
            Dim campoOrder As String
            ' costruisce la stringa SELECT
            campoOrder = _Settaggi("TAB").ToString & "." & NT.NPAR(_Settaggi("CDATE").ToString)
            ' The date column, qualified by TAB, is both the first selected column and the ORDER
            ' BY key.
            select1 = "SELECT " & campoOrder & ","
            ' The date, eli and arc columns of both tables are always grouped, because the
            ' conditions below test eli and arc. In Access they run as HAVING, which may only use
            ' grouped or aggregated columns. Every item ends with a comma, and the last one is cut
            ' before use.
            group1 = "GROUP BY " & campoOrder & "," & _Settaggi("TAB").ToString & ".eli," & _Settaggi("STAB").ToString & ".eli," & _Settaggi("TAB").ToString & ".arc," & _Settaggi("STAB").ToString & ".arc,"
            If userId <> "" Then
                ' uta is grouped only when the user condition that refers to it will be added.
                group1 = group1 & _Settaggi("TAB").ToString & ".uta,"
            End If
            For T = 1 To 5
                If _Settaggi("CTEXT" & T.ToString).ToString <> "" Then
                    ' Each text field is both selected and grouped, so each distinct combination
                    ' of date and text values becomes one row.
                    select1 = select1 & _Settaggi("STAB").ToString & "." & NT.NPAR(_Settaggi("CTEXT" & T.ToString).ToString) & ","
                    group1 = group1 & _Settaggi("STAB").ToString & "." & NT.NPAR(_Settaggi("CTEXT" & T.ToString).ToString) & ","
                End If
            Next
            For T = 1 To 5
                If _Settaggi("CNUM" & T.ToString).ToString <> "" Then
                    ' Each numeric field becomes an aliased aggregate. With CGROUP1 "SUM", STAB
                    ' righe and NT.NPAR giving qta, this appends SUM(righe.qta) AS SUM_qta
                    ' followed by a comma.
                    select1 = select1 & _Settaggi("CGROUP" & T.ToString).ToString & "(" & _Settaggi("STAB").ToString & "." & NT.NPAR(_Settaggi("CNUM" & T.ToString).ToString) & ") AS " & _Settaggi("CGROUP" & T.ToString).ToString & "_" & NT.NPAR(_Settaggi("CNUM" & T.ToString).ToString) & ","
                End If
            Next
            ' costruisce la stringa FROM
            select1 = Mid(select1, 1, Len(select1) - 1) & " FROM " & _Settaggi("STAB").ToString & " INNER JOIN " & _Settaggi("TAB").ToString & " ON " & _Settaggi("STAB").ToString & ".gguidp= " & _Settaggi("TAB").ToString & ".gguid "
            ' costruisce la stringa WHERE
            having1 = " HAVING " & _Settaggi("TAB").ToString & ".eli=0 AND " & _Settaggi("STAB").ToString & ".eli=0 AND " & _Settaggi("TAB").ToString & ".arc<9000 AND " & _Settaggi("STAB").ToString & ".arc<9000 "
            ' uta is wrapped in pipes and matched against |userId| anywhere inside it. For
            ' example, uta "3|7" becomes "|3|7|", which matches user 7 but not user 17.
            If userId <> "" Then
                ' costruisce la condizione che considera gli utenti
                having1 = having1 & "And '|' + " & _Settaggi("TAB").ToString & ".uta + '|' LIKE '%|" & userId & "|%' "
            End If
            ' The date range applies only when CHECKDATA is non-zero. A missing from or to date
            ' shows a message naming that row and returns without running any query.
            If _ReportBase.Valore("CHECKDATA") <> 0 Then
                ' imposto le colonne iniziale e finale
                Dim valoreDataDa = _ReportBase.Valore("DADATA")
                If IsNothing(valoreDataDa) Then
                    FM.VisualizzaErrore(NT.TR("NOVALUETOPROCEED") & " (" & _ReportBase("DADATA").Properties.Caption & ")")
                    Exit Sub
                End If
                Dim dataDa = CDate(valoreDataDa)
                ' The from date is cut to midnight and the to date is set to 23:59:59, so from 5
                ' to 5 of the same month covers that whole day.
                dataDa = New Date(dataDa.Year, dataDa.Month, dataDa.Day, 0, 0, 0)
                ' imposto la colonne finale
                Dim valoreDataA = _ReportBase.Valore("ADATA")
                If IsNothing(valoreDataA) Then
                    FM.VisualizzaErrore(NT.TR("NOVALUETOPROCEED") & " (" & _ReportBase("ADATA").Properties.Caption & ")")
                    Exit Sub
                End If
                Dim dataA = CDate(valoreDataA)
                dataA = New Date(dataA.Year, dataA.Month, dataA.Day, 23, 59, 59)
                ' costruisce la condizione data
                ' Other databases have no Datevalue: they compare the stored value from 00:00:00 to
                ' 23:59:59, and BETWEEN leaves out null dates.
                If NT.Sistema.TipoDB = CDati.TipoDataBase.Access Then
                    ' In Access, Datevalue drops the time part before comparing, and the isnull
                    ' test keeps null dates out.
                    having1 = having1 & " AND isnull(" & campoOrder & ")=false AND (Datevalue(" & campoOrder & ") BETWEEN " & NT.NDATA(dataDa) & " AND " & NT.NDATA(dataA) & ")"
                Else
                    having1 = having1 & " AND (" & campoOrder & " BETWEEN " & NT.NDATA(dataDa) & " AND " & NT.NDATA(dataA) & ")"
                End If
            End If
            ' costruisce la stringa group by
            If _Settaggi("CSEARCH").ToString <> "" Then
                ' imposto il testo ricerca
                ' costruisce la condizione ricerca
                Dim testoRicerca As String = _ReportBase.Valore("CAMPOCERCA")
                ' An empty search text adds no condition. Otherwise the search column is grouped
                ' so the condition may use it, and single quotes are doubled to keep the text
                ' inside the literal, so O'Neil becomes O''Neil.
                If testoRicerca <> "" Then
                    group1 = group1 & _Settaggi("STAB").ToString & "." & NT.NPAR(_Settaggi("CSEARCH").ToString) & ","
                    having1 = having1 & " AND " & _Settaggi("STAB").ToString & "." & NT.NPAR(_Settaggi("CSEARCH").ToString) & " LIKE '%" & Replace(testoRicerca, "'", "''") & "%' "
                End If
            End If
            ' The free SQL filter is appended in parentheses. Each name NT.EstraiListaCondizioni
            ' returns is grouped under STAB so that the filter can refer to it.
            If _Settaggi("FSQL").ToString <> "" Then
                Dim listaCampi = NT.EstraiListaCondizioni(_Settaggi("FSQL").ToString)
                For Each c In listaCampi
                    group1 = group1 & _Settaggi("STAB").ToString & "." & c & ","
                Next
                having1 = having1 & " AND (" & _Settaggi("FSQL").ToString & ") "
            End If
            ' In Access, the trimmed GROUP BY comes first and then the HAVING conditions. Other
            ' databases get the same conditions as a WHERE clause placed before GROUP BY, so rows
            ' are filtered before grouping.
            If NT.Sistema.TipoDB = CDati.TipoDataBase.Access Then
                select1 = select1 & Mid(group1, 1, Len(group1) - 1) & having1 & " ORDER BY " & campoOrder
            Else
                select1 = select1 & Replace(having1, "HAVING", "WHERE") & Mid(group1, 1, Len(group1) - 1) & " ORDER BY " & campoOrder
            End If
            ' The result columns carry the names the grid columns were bound to in the ReportBase
            ' setter, so the values and footer sums show up without further mapping.
            Dim Tabella As DataTable = NT.Sistema.Tabella(select1)
            _ReportBase.CTabella1.TabellaDati = Tabella
        Catch ex As Exception
            ' Any failure while building or running the query shows its message, and the grid
            ' keeps its previous data.
            FM.VisualizzaErrore(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Validation handler for the settings dialog. The first empty required row (table, child
    ''' table, date field or search field) shows an error with that row's caption and sets
    ''' ValoriControllati to False. When all four are filled, ValoriControllati is set to True.
    ''' </summary>
    Public Sub ControllaValori(F As FSceltaSuVGriglia) Implements IReport.ControllaValori
        If F.Valore("TABELLA") = "" Then
            FM.VisualizzaErrore(NT.TR("NOVALUEOBTOPROCEED") & " (" & F.RigaValore("TABELLA").Properties.Caption & ")")
            F.ValoriControllati = False
            Exit Sub
        End If
        If F.Valore("SOTTOTABELLA") = "" Then
            FM.VisualizzaErrore(NT.TR("NOVALUEOBTOPROCEED") & " (" & F.RigaValore("SOTTOTABELLA").Properties.Caption & ")")
            F.ValoriControllati = False
            Exit Sub
        End If
        If F.Valore("CAMPODATA") = "" Then
            FM.VisualizzaErrore(NT.TR("NOVALUEOBTOPROCEED") & " (" & F.RigaValore("CAMPODATA").Properties.Caption & ")")
            F.ValoriControllati = False
            Exit Sub
        End If
        If F.Valore("CAMPORICERCA") = "" Then
            FM.VisualizzaErrore(NT.TR("NOVALUEOBTOPROCEED") & " (" & F.RigaValore("CAMPORICERCA").Properties.Caption & ")")
            F.ValoriControllati = False
            Exit Sub
        End If
        F.ValoriControllati = True
    End Sub

    Public Function Impostazioni(ByVal StringaImpostazioni As String, ByRef errore As CPocketSell.CErrore) As String Implements IReport.Impostazioni
        ' errore is cleared first, so a caller sees an empty error whenever the function returns
        ' normally.
        errore.Reset()
        Try
            Using F As New FSceltaSuVGriglia
            ' The dialog raises ControllaValori to decide whether the entered values may be
            ' accepted.
            AddHandler F.ControllaValori, AddressOf ControllaValori
            F.Text = NT.TR("REPORTSETTING")
            ' Rows are added in display order. The field rows receive the editor of the TABELLA or
            ' SOTTOTABELLA row they belong to.
            F.AggiungiRiga(NT.TR("TABLEFATHER"), "TABELLA", FSceltaSuVGriglia.TipoRiga.ElencoTabelle, Nothing)
            F.AggiungiRiga(NT.TR("FIELDDATE"), "CAMPODATA", FSceltaSuVGriglia.TipoRiga.CampiData, F.RigaEditor("TABELLA"))
            F.AggiungiRiga(NT.TR("ADDITIONALTABLE"), "SOTTOTABELLA", FSceltaSuVGriglia.TipoRiga.ElencoTabelle, Nothing)
            F.AggiungiRiga(NT.TR("FIELDSEARCHSUBTAB"), "CAMPORICERCA", FSceltaSuVGriglia.TipoRiga.CampiTesto, F.RigaEditor("SOTTOTABELLA"))
            F.AggiungiRiga(NT.TR("FILTERSQL"), "FILTROSQL", FSceltaSuVGriglia.TipoRiga.Testo, Nothing)
            F.AggiungiTitolo(NT.TR("FIELDDESCSUBTAB"))
            F.AggiungiRiga(NT.TR("FIELD1"), "CAMPOTESTO1", FSceltaSuVGriglia.TipoRiga.CampiTesto, F.RigaEditor("SOTTOTABELLA"))
            F.AggiungiRiga(NT.TR("FIELD2"), "CAMPOTESTO2", FSceltaSuVGriglia.TipoRiga.CampiTesto, F.RigaEditor("SOTTOTABELLA"))
            F.AggiungiRiga(NT.TR("FIELD3"), "CAMPOTESTO3", FSceltaSuVGriglia.TipoRiga.CampiTesto, F.RigaEditor("SOTTOTABELLA"))
            F.AggiungiRiga(NT.TR("FIELD4"), "CAMPOTESTO4", FSceltaSuVGriglia.TipoRiga.CampiTesto, F.RigaEditor("SOTTOTABELLA"))
            F.AggiungiRiga(NT.TR("FIELD5"), "CAMPOTESTO5", FSceltaSuVGriglia.TipoRiga.CampiTesto, F.RigaEditor("SOTTOTABELLA"))
            F.AggiungiTitolo(NT.TR("FIELDNUMSUBTAB1"))
            F.AggiungiRiga(NT.TR("FIELD"), "CAMPONUMERO1", FSceltaSuVGriglia.TipoRiga.CampiNumero, F.RigaEditor("SOTTOTABELLA"))
            F.AggiungiRiga(NT.TR("GROUPING"), "CAMPOFUNZIONE1", FSceltaSuVGriglia.TipoRiga.FunzioniSQL, Nothing)
            F.AggiungiTitolo(NT.TR("FIELDNUMSUBTAB2"))
            F.AggiungiRiga(NT.TR("FIELD"), "CAMPONUMERO2", FSceltaSuVGriglia.TipoRiga.CampiNumero, F.RigaEditor("SOTTOTABELLA"))
            F.AggiungiRiga(NT.TR("GROUPING"), "CAMPOFUNZIONE2", FSceltaSuVGriglia.TipoRiga.FunzioniSQL, Nothing)
            F.AggiungiTitolo(NT.TR("FIELDNUMSUBTAB3"))
            F.AggiungiRiga(NT.TR("FIELD"), "CAMPONUMERO3", FSceltaSuVGriglia.TipoRiga.CampiNumero, F.RigaEditor("SOTTOTABELLA"))
            F.AggiungiRiga(NT.TR("GROUPING"), "CAMPOFUNZIONE3", FSceltaSuVGriglia.TipoRiga.FunzioniSQL, Nothing)
            F.AggiungiTitolo(NT.TR("FIELDNUMSUBTAB4"))
            F.AggiungiRiga(NT.TR("FIELD"), "CAMPONUMERO4", FSceltaSuVGriglia.TipoRiga.CampiNumero, F.RigaEditor("SOTTOTABELLA"))
            F.AggiungiRiga(NT.TR("GROUPING"), "CAMPOFUNZIONE4", FSceltaSuVGriglia.TipoRiga.FunzioniSQL, Nothing)
            F.AggiungiTitolo(NT.TR("FIELDNUMSUBTAB5"))
            F.AggiungiRiga(NT.TR("FIELD"), "CAMPONUMERO5", FSceltaSuVGriglia.TipoRiga.CampiNumero, F.RigaEditor("SOTTOTABELLA"))
            F.AggiungiRiga(NT.TR("GROUPING"), "CAMPOFUNZIONE5", FSceltaSuVGriglia.TipoRiga.FunzioniSQL, Nothing)
            ' riempio con i valori
            Dim results As Dictionary(Of String, Object) = Newtonsoft.Json.JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(StringaImpostazioni)
            ' Only keys present in the stored JSON fill their rows. If the string does not parse
            ' into a dictionary, the exception reaches the catch below and an empty string is
            ' returned.
            If results.ContainsKey("TAB") Then F.Valore("TABELLA") = results("TAB")
            If results.ContainsKey("STAB") Then F.Valore("SOTTOTABELLA") = results("STAB")
            If results.ContainsKey("CDATE") Then F.Valore("CAMPODATA") = results("CDATE")
            If results.ContainsKey("CSEARCH") Then F.Valore("CAMPORICERCA") = results("CSEARCH")
            If results.ContainsKey("CTEXT1") Then F.Valore("CAMPOTESTO1") = results("CTEXT1")
            If results.ContainsKey("CTEXT2") Then F.Valore("CAMPOTESTO2") = results("CTEXT2")
            If results.ContainsKey("CTEXT3") Then F.Valore("CAMPOTESTO3") = results("CTEXT3")
            If results.ContainsKey("CTEXT4") Then F.Valore("CAMPOTESTO4") = results("CTEXT4")
            If results.ContainsKey("CTEXT5") Then F.Valore("CAMPOTESTO5") = results("CTEXT5")
            If results.ContainsKey("FSQL") Then F.Valore("FILTROSQL") = results("FSQL")
            If results.ContainsKey("CNUM1") Then F.Valore("CAMPONUMERO1") = results("CNUM1")
            If results.ContainsKey("CGROUP1") Then F.Valore("CAMPOFUNZIONE1") = results("CGROUP1")
            If results.ContainsKey("CNUM2") Then F.Valore("CAMPONUMERO2") = results("CNUM2")
            If results.ContainsKey("CGROUP2") Then F.Valore("CAMPOFUNZIONE2") = results("CGROUP2")
            If results.ContainsKey("CNUM3") Then F.Valore("CAMPONUMERO3") = results("CNUM3")
            If results.ContainsKey("CGROUP3") Then F.Valore("CAMPOFUNZIONE3") = results("CGROUP3")
            If results.ContainsKey("CNUM4") Then F.Valore("CAMPONUMERO4") = results("CNUM4")
            If results.ContainsKey("CGROUP4") Then F.Valore("CAMPOFUNZIONE4") = results("CGROUP4")
            If results.ContainsKey("CNUM5") Then F.Valore("CAMPONUMERO5") = results("CNUM5")
            If results.ContainsKey("CGROUP5") Then F.Valore("CAMPOFUNZIONE5") = results("CGROUP5")
            F.ShowDialog()
            ' Closing the dialog with X returns the incoming settings unchanged.
            If F.ChiusoConX Then Return StringaImpostazioni
            ' All twenty keys are written every time, including blank ones, so each key that
            ' ReportBase and Process read exists in the saved settings.
            StringaImpostazioni = Newtonsoft.Json.JsonConvert.SerializeObject(New Dictionary(Of String, Object) From {
                              {"TAB", F.Valore("TABELLA")},
                              {"STAB", F.Valore("SOTTOTABELLA")},
                              {"CDATE", F.Valore("CAMPODATA")},
                              {"CSEARCH", F.Valore("CAMPORICERCA")},
                              {"FSQL", F.Valore("FILTROSQL")},
                              {"CTEXT1", F.Valore("CAMPOTESTO1")},
                              {"CTEXT2", F.Valore("CAMPOTESTO2")},
                              {"CTEXT3", F.Valore("CAMPOTESTO3")},
                              {"CTEXT4", F.Valore("CAMPOTESTO4")},
                              {"CTEXT5", F.Valore("CAMPOTESTO5")},
                              {"CNUM1", F.Valore("CAMPONUMERO1")},
                              {"CGROUP1", F.Valore("CAMPOFUNZIONE1")},
                              {"CNUM2", F.Valore("CAMPONUMERO2")},
                              {"CGROUP2", F.Valore("CAMPOFUNZIONE2")},
                              {"CNUM3", F.Valore("CAMPONUMERO3")},
                              {"CGROUP3", F.Valore("CAMPOFUNZIONE3")},
                              {"CNUM4", F.Valore("CAMPONUMERO4")},
                              {"CGROUP4", F.Valore("CAMPOFUNZIONE4")},
                              {"CNUM5", F.Valore("CAMPONUMERO5")},
                              {"CGROUP5", F.Valore("CAMPOFUNZIONE5")}})
            Return StringaImpostazioni
            End Using
        Catch ex As Exception
            ' A failure sets code E340 with the exception's message and returns an empty string
            ' instead of the settings.
            errore.CodiceErrore = "E340"
            errore.MessaggioErrore = ex.Message
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' The refresh request is accepted and does nothing for this report.
    ''' </summary>
    Public Sub Aggiorna() Implements IReport.Aggiorna
    End Sub
End Class
