''' <summary>
''' Builds a grouped summary report that joins a child table (STAB) to its parent table (TAB) on
''' gguidp = gguid and aggregates up to five numeric child fields per group. Impostazioni edits the
''' report's JSON settings in a dialog, and the parsed object is then assigned to Settaggi. Settaggi
''' must be set before ReportBase, because the ReportBase setter reads the settings and the two
''' table descriptions that Settaggi builds. The ReportBase setter adds the filter rows and grid
''' columns, and Process later reads those same filter rows by key, builds the SQL and binds the
''' result to the grid. PremutoBottoneAzioni offers an export menu only after Process has filled the
''' grid, and it routes the click to PremoBottonePOP.
''' </summary>
Friend Class CReportAST_STAB
    Implements IReport

    Dim _ElencoReport As CElencoReport = Nothing
    ''' <summary>
    ''' Field descriptions of the child table named by the STAB setting; the text and numeric grid
    ''' columns are built from it.
    ''' </summary>
    Dim TabellaDB As CDati.CTabellaDB = Nothing
    ''' <summary>
    ''' Field descriptions of the parent table named by the TAB setting; only the date column is
    ''' built from it.
    ''' </summary>
    Dim TabellaDBP As CDati.CTabellaDB = Nothing

    Private _ReportBase As CReportBase = Nothing

    Property ElencoReport As CElencoReport Implements IReport.ElencoReport
        Set(value As CElencoReport)
            _ElencoReport = value
        End Set
        Get
            Return _ElencoReport
        End Get
    End Property

    Property ReportBase As CReportBase Implements IReport.ReportBase
        Get
            Return _ReportBase

        End Get
        Set(value As CReportBase)
            _ReportBase = value
            ' The grid is read-only and has fixed-width columns, and it shows a footer so the
            ' numeric columns can display their summaries.
            _ReportBase.CTabella1.VistaGriglia.OptionsView.ColumnAutoWidth = False
            _ReportBase.CTabella1.VistaGriglia.OptionsCustomization.AllowColumnMoving = False
            _ReportBase.CTabella1.VistaGriglia.OptionsBehavior.Editable = False
            _ReportBase.CTabella1.VistaGriglia.OptionsView.ShowFooter = True

            ' Setting the height of layout row 1 to zero collapses that row of the panel.
            _ReportBase.TableLayoutPanel4.RowStyles(1).Height = 0


            Dim CategoriaOp As DevExpress.XtraVerticalGrid.Rows.BaseRow
            ' The date filter group is created only when a date field is configured. Its keys
            ' CHECKDATA, DADATA and ADATA are the ones Process reads back.
            If _Settaggi("CDATE").ToString <> "" Then
                CategoriaOp = _ReportBase.AggiungiRiga(CReportBase.TipoRiga.Titolo, NT.TR("DATE"), New Object() {""}, Errore)
                If IsNothing(_ReportBase.AggiungiRiga(CReportBase.TipoRiga.Check, NT.TR("FILTERFORDATE"), New Object() {"CHECKDATA"}, Errore, CategoriaOp)) Then
                    FM.VisualizzaErrore(Errore.MessaggioErrore)
                    Exit Property
                End If

                If IsNothing(_ReportBase.AggiungiRiga(CReportBase.TipoRiga.Data, NT.TR("FROM"), New Object() {"DADATA"}, Errore, CategoriaOp)) Then
                    FM.VisualizzaErrore(Errore.MessaggioErrore)
                    Exit Property
                End If

                If IsNothing(_ReportBase.AggiungiRiga(CReportBase.TipoRiga.Data, NT.TR("TO2"), New Object() {"ADATA"}, Errore, CategoriaOp)) Then
                    FM.VisualizzaErrore(Errore.MessaggioErrore)
                    Exit Property
                End If
            End If

            ' Every row created from here on goes under the FILTERS title.
            CategoriaOp = _ReportBase.AggiungiRiga(CReportBase.TipoRiga.Titolo, NT.TR("FILTERS"), New Object() {""}, Errore)

            ' The sub-table picker needs both a link field and a child table. Process reads its
            ' condition through the key SOTTOTAB.
            If _Settaggi("CSUBT") <> "" And _Settaggi("STAB") <> "" Then
                If IsNothing(_ReportBase.AggiungiSottoTabella(New Object() {"SOTTOTAB"}, _Settaggi("STAB").ToString, NT.NPAR(_Settaggi("CSUBT").ToString), Errore, CategoriaOp)) Then
                    FM.VisualizzaErrore(Errore.MessaggioErrore)
                    Exit Property
                End If
            End If

            ' Process reads the user row by the key UTENTE. Unlike the other rows, a failure here
            ' is not checked.
            _ReportBase.AggiungiRiga(CReportBase.TipoRiga.Utenti, NT.TR("USER"), New Object() {"UTENTE"}, Errore, CategoriaOp)

            Dim c As DevExpress.XtraGrid.Columns.GridColumn
            ' The first grid column is the parent's date field, taken from TabellaDBP. This
            ' matches the first item of the SELECT that Process builds.
            c = DB.AggiungiColonnaGriglia(NT.Sistema, _ReportBase.CTabella1.VistaGriglia, _ReportBase.CTabella1, TabellaDBP.Campi(NT.NPAR(_Settaggi("CDATE").ToString)), True, Errore, True)
            If IsNothing(c) Then
                FM.VisualizzaErrore(Errore.MessaggioErrore)
                Exit Property
            End If
            c.OptionsColumn.FixedWidth = True
            c.Width = 150

            ' Each CTEXT1..CTEXT5 setting that is not empty adds a column from the child table, in
            ' slot order. These are the same fields Process selects and groups by.
            For i = 1 To 5
                If _Settaggi("CTEXT" & i.ToString).ToString <> "" Then
                    ' ListaValori collects the resolved field names, and the column is looked up
                    ' by the last name added.
                    ListaValori.Add(NT.NPAR(_Settaggi("CTEXT" & i.ToString).ToString))
                    c = DB.AggiungiColonnaGriglia(NT.Sistema, _ReportBase.CTabella1.VistaGriglia, _ReportBase.CTabella1, TabellaDB.Campi(ListaValori(ListaValori.Count - 1)), True, Errore, True)
                    If IsNothing(c) Then
                        FM.VisualizzaErrore(Errore.MessaggioErrore)
                        Exit Property
                    End If
                    c.FieldName = c.FieldName
                    c.OptionsColumn.FixedWidth = True
                    c.Width = 150

                End If
            Next
            Dim lab As String = ""
            For i = 1 To 5
                ' Each CNUM slot that is not empty becomes an aggregated column. The CGROUP slot
                ' with the same index picks both the caption prefix and the SQL function.
                If _Settaggi("CNUM" & i.ToString).ToString <> "" Then
                    lab = ""
                    ' A grouping value outside the five listed cases leaves the caption without a
                    ' prefix.
                    Select Case _Settaggi("CGROUP" & i.ToString).ToString
                        Case "SUM" : lab = NT.TR("LABELSUM") & " "
                        Case "MIN" : lab = NT.TR("LABELMIN") & " "
                        Case "MAX" : lab = NT.TR("LABELMAX") & " "
                        Case "AVG" : lab = NT.TR("LABELAVG") & " "
                        Case "COUNT" : lab = NT.TR("COUNT") & " "
                    End Select
                    c = DB.AggiungiColonnaGriglia(NT.Sistema, _ReportBase.CTabella1.VistaGriglia, _ReportBase.CTabella1, TabellaDB.Campi(NT.NPAR(_Settaggi("CNUM" & i.ToString).ToString)), True, Errore, True)
                    If IsNothing(c) Then
                        FM.VisualizzaErrore(Errore.MessaggioErrore)
                        Exit Property
                    End If
                    ' The column is renamed to match the alias Process gives in SQL. For example,
                    ' CGROUP1 = "SUM" on field q gives the column SUM_q, which binds to
                    ' "SUM(STAB.q) AS SUM_q".
                    c.FieldName = _Settaggi("CGROUP" & i.ToString).ToString & "_" & c.FieldName
                    c.Caption = lab & c.Caption
                    c.OptionsColumn.FixedWidth = True
                    c.Width = 150
                    ' The footer of each numeric column shows the sum of its displayed values.
                    c.SummaryItem.SummaryType = DevExpress.Data.SummaryItemType.Sum
                    c.SummaryItem.FieldName = c.FieldName
                    ' Two decimals is the default. A currency or decimal field with an ND
                    ' parameter uses that count instead, so ND = 3 gives "{0:n3}".
                    Dim df As String = "{0:n2}"
                    If (TabellaDB.Campi(NT.NPAR(_Settaggi("CNUM" & i.ToString).ToString)).TipoCampo = CDati.TipoCampo.Valuta Or TabellaDB.Campi(NT.NPAR(_Settaggi("CNUM" & i.ToString).ToString)).TipoCampo = CDati.TipoCampo.NumeroVirgola) AndAlso TabellaDB.Campi(NT.NPAR(_Settaggi("CNUM" & i.ToString).ToString)).Parametri.ContainsKey("ND") Then
                        df = "{0:n" & TabellaDB.Campi(NT.NPAR(_Settaggi("CNUM" & i.ToString).ToString)).Parametri("ND").ToString & "}"
                    End If
                    c.SummaryItem.DisplayFormat = df
                End If
            Next
        End Set
    End Property

    Dim _Settaggi As Newtonsoft.Json.Linq.JObject

    Property Settaggi As Newtonsoft.Json.Linq.JObject Implements IReport.Settaggi
        Get
            Return _Settaggi
        End Get
        Set(value As Newtonsoft.Json.Linq.JObject)
            ' Nothing is ignored, which keeps the previous settings and table descriptions.
            If Not IsNothing(value) Then
                _Settaggi = value
                ' The descriptions are rebuilt on every assignment, so ReportBase sees the tables
                ' named by the latest settings.
                TabellaDB = DB.CreaCTabellaDB(NT.Sistema, _Settaggi("STAB").ToString)
                TabellaDBP = DB.CreaCTabellaDB(NT.Sistema, _Settaggi("TAB").ToString)
            End If

        End Set
    End Property

    ''' <summary>
    ''' Names of the text fields resolved while the columns are built in the ReportBase setter.
    ''' </summary>
    Dim ListaValori As New List(Of String)

    Sub PremoBottonePOP(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Implements IReport.PremoBottonePOP
        Try

            ' Only the menu item tagged ESPORTA, added by PremutoBottoneAzioni, triggers the
            ' export. Its file name comes from the report list's label text.
            If e.Item.Tag(0) = "ESPORTA" Then
                If NT.EsportaGriglia(_ReportBase.CTabella1.Griglia, Errore, ElencoReport.Label1.Text) = False Then
                    FM.VisualizzaErrore(Errore.MessaggioErrore)
                Else
                    FM.VisualizzaConferma(NT.TR("EXPORTDATACOMPLETE"))
                End If
            End If
        Catch ex As Exception
            FM.VisualizzaErrore(ex.Message)
        End Try
    End Sub

    Sub PremutoBottoneAzioni() Implements IReport.PremutoBottoneAzioni
        ' Export requires a computed result, so the menu is refused until Process has set
        ' TabellaDati.
        If IsNothing(_ReportBase.CTabella1.TabellaDati) Then
            FM.VisualizzaErrore(NT.TR("CALCREPORTFOREXPORT"))
            Exit Sub
        End If

        ' The shared popup menu is cleared first so items from an earlier report do not remain.
        ' The handler is then attached to the new export item.
        FM.ResettaPopMenu()
        AddHandler FM.AggiungiVocePopMenu(NT.TR("EXPORT"), New Object() {"ESPORTA"}, My.Resources.Resources.export32, True).ItemClick, AddressOf PremoBottonePOP

        If FM.BottoniMenuPop.Count > 0 Then
            FM.PM.AddItems(FM.BottoniMenuPop.ToArray)
            ' The popup opens at the left edge of SimpleButton1, 5 pixels below its bottom, in
            ' screen coordinates.
            Dim pt As Point = _ElencoReport.SimpleButton1.PointToScreen(New Point(0, _ElencoReport.SimpleButton1.Height + 5))
            FM.PM.ShowPopup(pt)
        End If
    End Sub

    Sub Process() Implements IReport.Process
        Try
            ' Closing and posting the active editor commits a value still being typed, so the
            ' filter values read below are current.
            _ReportBase.VGridControl2.CloseEditor()
            _ReportBase.VGridControl2.PostEditor()
            Dim MSQL As String
            Dim MFiltro As String
            Dim _Utente As String = ""

            ' ListaUtenti maps user ids to display names. When the selection is not the translated
            ' "all" entry, the first id whose name matches is kept. If no name matches, _Utente
            ' stays empty and no user filter is applied.
            If _ReportBase("UTENTE").Properties.Value <> NT.TR("ALLS") Then
                'cerco l'id dell'utente
                Dim l As List(Of String) = New List(Of String)(NT.Sistema.ListaUtenti.Keys)
                For Each s In l
                    If NT.Sistema.ListaUtenti(s) = _ReportBase("UTENTE").Properties.Value Then
                        _Utente = s
                        Exit For
                    End If
                Next
            End If

            MSQL = ""
            Dim MFiltroAppoggio As String = ""
            MFiltro = ""
            ' The date field is qualified with the parent table name, and it is used for the first
            ' SELECT column, the grouping and the ordering.
            Dim campodata As String = _Settaggi("TAB").ToString & "." & NT.NPAR(_Settaggi("CDATE").ToString)
            MSQL = "SELECT " & campodata & ","
            ' Every non-aggregated column and every column the filter tests must be grouped. That
            ' is why the deletion and archive flags of both tables, and the parent's uta when
            ' filtering by user, are listed here.
            MFiltroAppoggio = "GROUP BY " & campodata & "," & _Settaggi("TAB").ToString & ".eli," & _Settaggi("STAB").ToString & ".eli," & _Settaggi("TAB").ToString & ".arc," & _Settaggi("STAB").ToString & ".arc,"
            If _Utente <> "" Then
                MFiltroAppoggio = MFiltroAppoggio & _Settaggi("TAB").ToString & ".uta,"
            End If
            For i = 1 To 5
                If _Settaggi("CTEXT" & i.ToString).ToString <> "" Then
                    MSQL &= _Settaggi("STAB").ToString & "." & NT.NPAR(_Settaggi("CTEXT" & i.ToString).ToString) & ","
                    MFiltroAppoggio &= _Settaggi("STAB").ToString & "." & NT.NPAR(_Settaggi("CTEXT" & i.ToString).ToString) & ","
                End If
            Next
            For i = 1 To 5
                If _Settaggi("CNUM" & i.ToString).ToString <> "" Then
                    ' Each numeric slot adds "FUNC(STAB.field) AS FUNC_field", which gives the
                    ' alias the grid column was renamed to.
                    MSQL &= _Settaggi("CGROUP" & i.ToString).ToString & "(" & _Settaggi("STAB").ToString & "." & NT.NPAR(_Settaggi("CNUM" & i.ToString).ToString) & ") AS " & _Settaggi("CGROUP" & i.ToString).ToString & "_" & NT.NPAR(_Settaggi("CNUM" & i.ToString).ToString) & ","
                End If
            Next
            ' Mid drops the trailing comma of the select list. The child rows are then joined to
            ' their parent through gguidp = gguid.
            MSQL = Mid(MSQL, 1, Len(MSQL) - 1) & " FROM " & _Settaggi("STAB").ToString & " INNER JOIN " & _Settaggi("TAB").ToString & " ON " & _Settaggi("STAB").ToString & ".gguidp= " & _Settaggi("TAB").ToString & ".gguid "
            ' Only rows with eli = 0 and arc below 9000 in both tables pass. The filter starts as
            ' HAVING, and for databases other than Access it is turned into WHERE below.
            MFiltro = " HAVING " & _Settaggi("TAB").ToString & ".eli=0 AND " & _Settaggi("STAB").ToString & ".eli=0 AND " & _Settaggi("TAB").ToString & ".arc<9000 AND " & _Settaggi("STAB").ToString & ".arc<9000 "
            If _Utente <> "" Then
                ' The parent's uta is wrapped in pipes and matched against |id|, so whole ids are
                ' compared. For example, uta "3|12" becomes "|3|12|", which matches id 12 but not
                ' id 1 or 2.
                MFiltro &= "And '|' + " & _Settaggi("TAB").ToString & ".uta + '|' LIKE '%|" & _Utente & "|%' "
            End If
            ' When the date check is on, both dates are required, and the first missing one stops
            ' Process with an error naming that row.
            If _ReportBase.Valore("CHECKDATA") <> 0 Then

                Dim prov = _ReportBase.Valore("DADATA")
                If IsNothing(prov) Then
                    FM.VisualizzaErrore(NT.TR("NOVALUETOPROCEED") & " (" & _ReportBase("DADATA").Properties.Caption & ")")
                    Exit Sub
                End If


                Dim DataIniziale As Date = prov
                ' The start is moved to 00:00:00 and the end to 23:59:59, so the whole of both
                ' chosen days falls inside the range.
                DataIniziale = New Date(DataIniziale.Year, DataIniziale.Month, DataIniziale.Day, 0, 0, 0)

                Dim prov2 = _ReportBase.Valore("ADATA")
                If IsNothing(prov2) Then
                    FM.VisualizzaErrore(NT.TR("NOVALUETOPROCEED") & " (" & _ReportBase("ADATA").Properties.Caption & ")")
                    Exit Sub
                End If

                Dim DataFinale As Date = prov2
                DataFinale = New Date(DataFinale.Year, DataFinale.Month, DataFinale.Day, 23, 59, 59)
                ' Null dates are excluded, and Datevalue drops the time part so both ends of the
                ' range are inclusive. Other databases have no Datevalue: they compare the stored value
                ' from 00:00:00 to 23:59:59, and BETWEEN leaves out null dates.
                If NT.Sistema.TipoDB = CDati.TipoDataBase.Access Then
                    MFiltro &= " AND isnull(" & campodata & ")=false AND (Datevalue(" & campodata & ") BETWEEN " &
                        NT.NDATA(DataIniziale) & " AND " &
                        NT.NDATA(DataFinale) & ")"
                Else
                    MFiltro &= " AND (" & campodata & " BETWEEN " & NT.NDATA(DataIniziale) & " AND " & NT.NDATA(DataFinale) & ")"
                End If

            End If

            ' An empty value means no sub-table entry is selected. Otherwise its condition is
            ' added, and the gguid_ column of the CSUBT field is grouped so the condition can
            ' reference it.
            Dim valore As String = _ReportBase.ValoreSottoTabella("SOTTOTAB")
            If valore <> "" Then
                MFiltroAppoggio &= "gguid_" & NT.NPAR(_Settaggi("CSUBT").ToString) & ","
                MFiltro &= " AND " & valore & " "
            End If

            If _Settaggi("FSQL").ToString <> "" Then
                ' The field names extracted from the free SQL filter are each grouped as
                ' child-table columns, and then the whole filter text is added in parentheses.
                Dim liv As List(Of String) = NT.EstraiListaCondizioni(_Settaggi("FSQL").ToString)
                For Each p In liv
                    MFiltroAppoggio &= _Settaggi("STAB").ToString & "." & p & ","
                Next
                MFiltro &= " AND (" & _Settaggi("FSQL").ToString & ") "
            End If

            ' Access gets "GROUP BY ... HAVING ...". Other databases get "WHERE ... GROUP BY ...",
            ' because a WHERE clause must come before GROUP BY. In both cases Mid drops the
            ' grouping list's trailing comma.
            If NT.Sistema.TipoDB = CDati.TipoDataBase.Access Then
                MSQL &= Mid(MFiltroAppoggio, 1, Len(MFiltroAppoggio) - 1) & MFiltro & " ORDER BY " & campodata
            Else
                MSQL &= Replace(MFiltro, "HAVING", "WHERE") & Mid(MFiltroAppoggio, 1, Len(MFiltroAppoggio) - 1) & " ORDER BY " & campodata
            End If

            Dim Tabella As DataTable
            Tabella = NT.Sistema.Tabella(MSQL)

            ' Assigning TabellaDati fills the grid and enables the export menu. Any exception is
            ' shown as a message and leaves the previous data in place.
            _ReportBase.CTabella1.TabellaDati = Tabella
        Catch ex As Exception
            FM.VisualizzaErrore(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The dialog calls this through its ControllaValori event. It checks the four required
    ''' settings in order, reports only the first empty one, and sets ValoriControllati to tell the
    ''' dialog whether to accept.
    ''' </summary>
    Sub ControllaValori(F As FSceltaSuVGriglia) Implements IReport.ControllaValori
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

        If F.Valore("CAMPOSOTTO") = "" Then
            FM.VisualizzaErrore(NT.TR("NOVALUEOBTOPROCEED") & " (" & F.RigaValore("CAMPOSOTTO").Properties.Caption & ")")
            F.ValoriControllati = False
            Exit Sub
        End If

        F.ValoriControllati = True

    End Sub

    ''' <summary>
    ''' The settings JSON is shown in an editing dialog, and a new JSON is returned. The input is
    ''' returned unchanged if the dialog is closed with X. On any exception, including input that
    ''' fails to parse, the function returns an empty string and fills errore.
    ''' </summary>
    Function Impostazioni(StringaImpostazioni As String, ByRef errore As CPocketSell.CErrore) As String Implements IReport.Impostazioni
        errore.Reset()
        Try
            Dim RitornoJson As String
            Using F As FSceltaSuVGriglia = New FSceltaSuVGriglia
            ' The handler is attached before ShowDialog so the dialog can validate its values
            ' before it closes.
            AddHandler F.ControllaValori, AddressOf Me.ControllaValori
            F.Text = NT.TR("REPORTSETTING")
            F.AggiungiRiga(NT.TR("TABLEFATHER"), "TABELLA", FSceltaSuVGriglia.TipoRiga.ElencoTabelle, Nothing)
            ' Passing the editor of the TABELLA row lets this row list the date fields of the
            ' table chosen there. The rows below that take SOTTOTABELLA's editor list the fields
            ' of the child table the same way.
            F.AggiungiRiga(NT.TR("FIELDDATE"), "CAMPODATA", FSceltaSuVGriglia.TipoRiga.CampiData, F.RigaEditor("TABELLA"))
            F.AggiungiRiga(NT.TR("ADDITIONALTABLE"), "SOTTOTABELLA", FSceltaSuVGriglia.TipoRiga.ElencoTabelle, Nothing)
            F.AggiungiRiga(NT.TR("FIELDSUBTABLE"), "CAMPOSOTTO", FSceltaSuVGriglia.TipoRiga.CampiSottoTabella, F.RigaEditor("SOTTOTABELLA"))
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

            ' Keys missing from the stored JSON leave their dialog rows at their defaults.
            Dim d = Newtonsoft.Json.JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(StringaImpostazioni)
            If d.ContainsKey("TAB") Then
                F.Valore("TABELLA") = d("TAB")
            End If
            If d.ContainsKey("STAB") Then
                F.Valore("SOTTOTABELLA") = d("STAB")

            End If
            If d.ContainsKey("CDATE") Then
                F.Valore("CAMPODATA") = d("CDATE")

            End If
            If d.ContainsKey("CSUBT") Then
                F.Valore("CAMPOSOTTO") = d("CSUBT")

            End If
            If d.ContainsKey("CTEXT1") Then
                F.Valore("CAMPOTESTO1") = d("CTEXT1")

            End If
            If d.ContainsKey("CTEXT2") Then
                F.Valore("CAMPOTESTO2") = d("CTEXT2")

            End If
            If d.ContainsKey("CTEXT3") Then
                F.Valore("CAMPOTESTO3") = d("CTEXT3")

            End If
            If d.ContainsKey("CTEXT4") Then
                F.Valore("CAMPOTESTO4") = d("CTEXT4")

            End If
            If d.ContainsKey("CTEXT5") Then
                F.Valore("CAMPOTESTO5") = d("CTEXT5")

            End If
            If d.ContainsKey("FSQL") Then
                F.Valore("FILTROSQL") = d("FSQL")

            End If
            If d.ContainsKey("CNUM1") Then
                F.Valore("CAMPONUMERO1") = d("CNUM1")

            End If
            If d.ContainsKey("CGROUP1") Then
                F.Valore("CAMPOFUNZIONE1") = d("CGROUP1")

            End If
            If d.ContainsKey("CNUM2") Then
                F.Valore("CAMPONUMERO2") = d("CNUM2")

            End If
            If d.ContainsKey("CGROUP2") Then
                F.Valore("CAMPOFUNZIONE2") = d("CGROUP2")

            End If
            If d.ContainsKey("CNUM3") Then
                F.Valore("CAMPONUMERO3") = d("CNUM3")

            End If
            If d.ContainsKey("CGROUP3") Then
                F.Valore("CAMPOFUNZIONE3") = d("CGROUP3")

            End If
            If d.ContainsKey("CNUM4") Then
                F.Valore("CAMPONUMERO4") = d("CNUM4")

            End If
            If d.ContainsKey("CGROUP4") Then
                F.Valore("CAMPOFUNZIONE4") = d("CGROUP4")

            End If
            If d.ContainsKey("CNUM5") Then
                F.Valore("CAMPONUMERO5") = d("CNUM5")

            End If
            If d.ContainsKey("CGROUP5") Then
                F.Valore("CAMPOFUNZIONE5") = d("CGROUP5")

            End If

            F.ShowDialog()

            If F.ChiusoConX Then
                RitornoJson = StringaImpostazioni
            Else
                ' All twenty keys are always written, even empty ones. This lets Settaggi
                ' consumers index keys such as CTEXT1 or CGROUP5 without checking whether they
                ' exist.
                RitornoJson = Newtonsoft.Json.JsonConvert.SerializeObject(New Dictionary(Of String, Object) From {
                    {"TAB", F.Valore("TABELLA")},
                    {"STAB", F.Valore("SOTTOTABELLA")},
                    {"CDATE", F.Valore("CAMPODATA")},
                    {"CSUBT", F.Valore("CAMPOSOTTO")},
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
                    {"CGROUP5", F.Valore("CAMPOFUNZIONE5")}
                })

            End If

            Return RitornoJson
            End Using
        Catch ex As Exception
            errore.CodiceErrore = "E341"
            errore.MessaggioErrore = ex.Message
            Return ""
        End Try
    End Function

    Sub Aggiorna() Implements IReport.Aggiorna

    End Sub
End Class
