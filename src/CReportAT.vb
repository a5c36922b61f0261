''' <summary>
''' Builds a configurable grouped report over one database table, with filters for date range,
''' search text and user and up to five text and five aggregated numeric columns. Impostazioni shows
''' a settings dialog and returns a JSON string; that settings object is later handed to Settaggi,
''' which also loads the table description into TabellaDB, so Settaggi must be set before
''' ReportBase. Assigning ReportBase builds the filter rows and the grid columns from those
''' settings. Process reads the filters, builds a GROUP BY query and binds the result to the grid,
''' and PremutoBottoneAzioni offers export once that data exists.
''' </summary>
Class CReportAT
    Implements IReport
    ''' <summary>
    ''' Host list control; its Label1 text is passed to the export call and its SimpleButton1 sets
    ''' where the action popup appears.
    ''' </summary>
    Private _ElencoReport As CElencoReport = Nothing
    ''' <summary>
    ''' Table description loaded by the Settaggi setter from the TAB key; the ReportBase setter
    ''' looks up each column's field definition in its Campi.
    ''' </summary>
    Private TabellaDB As CDati.CTabellaDB = Nothing
    Private _ReportBase As CReportBase = Nothing
    ''' <summary>
    ''' Collects the names of the configured text fields as the ReportBase setter adds their
    ''' columns; the newest entry is read back at once to find the field to add.
    ''' </summary>
    Private ListaValori As New List(Of String)
    ''' <summary>
    ''' Report settings keyed TAB, CDATE, CSEARCH, FSQL, CTEXT1-5, CNUM1-5 and CGROUP1-5. Every
    ''' value is read with ToString, so each key the code reads must be present; Impostazioni writes
    ''' all of them.
    ''' </summary>
    Private _Settaggi As Newtonsoft.Json.Linq.JObject
    Public Property ElencoReport As CElencoReport Implements IReport.ElencoReport
        Get
            Return _ElencoReport
        End Get
        Set(value As CElencoReport)
            _ElencoReport = value
        End Set
    End Property
    Public Property ReportBase As CReportBase Implements IReport.ReportBase
        Get
            Return _ReportBase
        End Get
        Set(value As CReportBase)
            _ReportBase = value
            ' Auto width is turned off so the fixed 150-pixel widths set below take effect. The
            ' footer is shown so the numeric summaries are visible.
            _ReportBase.CTabella1.VistaGriglia.OptionsView.ColumnAutoWidth = False
            _ReportBase.CTabella1.VistaGriglia.OptionsCustomization.AllowColumnMoving = False
            _ReportBase.CTabella1.VistaGriglia.OptionsBehavior.Editable = False
            _ReportBase.CTabella1.VistaGriglia.OptionsView.ShowFooter = True
            ' Setting row 1 of the layout panel to zero height hides that row for this report.
            _ReportBase.TableLayoutPanel4.RowStyles(1).Height = 0
            Dim RTitolo As DevExpress.XtraVerticalGrid.Rows.BaseRow
            Dim RV As DevExpress.XtraVerticalGrid.Rows.EditorRow
            ' The date filter rows are created only when a date field is configured. All three
            ' rows hang under the same title row.
            If _Settaggi("CDATE").ToString <> "" Then
                RTitolo = _ReportBase.AggiungiRiga(CReportBase.TipoRiga.Titolo, NT.TR("DATE"), {""}, Errore, Nothing)
                ' The CHECKDATA, DADATA and ADATA keys are the names Process later reads through
                ' Valore to apply the date range.
                RV = _ReportBase.AggiungiRiga(CReportBase.TipoRiga.Check, NT.TR("FILTERFORDATE"), {"CHECKDATA"}, Errore, RTitolo)
                If IsNothing(RV) Then
                    FM.VisualizzaErrore(Errore.MessaggioErrore)
                    ' Leaving here stops the setup part way, so the remaining rows and columns are
                    ' not created.
                    Exit Property
                End If
                RV = _ReportBase.AggiungiRiga(CReportBase.TipoRiga.Data, NT.TR("FROM"), {"DADATA"}, Errore, RTitolo)
                If IsNothing(RV) Then
                    FM.VisualizzaErrore(Errore.MessaggioErrore)
                    Exit Property
                End If
                RV = _ReportBase.AggiungiRiga(CReportBase.TipoRiga.Data, NT.TR("TO2"), {"ADATA"}, Errore, RTitolo)
                If IsNothing(RV) Then
                    FM.VisualizzaErrore(Errore.MessaggioErrore)
                    Exit Property
                End If
            End If
            RTitolo = _ReportBase.AggiungiRiga(CReportBase.TipoRiga.Titolo, NT.TR("FILTERS"), {""}, Errore, Nothing)
            If _Settaggi("CSEARCH").ToString <> "" Then
                ' A field object is built only to get the display label of the search field for
                ' its filter row.
                Dim CR As CDati.CCampo = DB.CreaCCampo(NT.Sistema, _Settaggi("TAB").ToString, NT.NPAR(_Settaggi("CSEARCH").ToString))
                RV = _ReportBase.AggiungiRiga(CReportBase.TipoRiga.Testo, CR.EtichettaCampo, {"CAMPOCERCA"}, Errore, RTitolo)
                If IsNothing(RV) Then
                    FM.VisualizzaErrore(Errore.MessaggioErrore)
                    Exit Property
                End If
            End If

            ' User selector row. Process compares its value with the translated "ALLS" text to
            ' decide whether to filter by user. Its result is not checked.
            RV = _ReportBase.AggiungiRiga(CReportBase.TipoRiga.Utenti, NT.TR("USER"), {"UTENTE"}, Errore, RTitolo)

            Dim GC As DevExpress.XtraGrid.Columns.GridColumn
            ' The date column is added first, matching the date field placed first in the SELECT
            ' that Process builds.
            GC = DB.AggiungiColonnaGriglia(NT.Sistema, _ReportBase.CTabella1.VistaGriglia, _ReportBase.CTabella1, TabellaDB.Campi(NT.NPAR(_Settaggi("CDATE").ToString)), True, Errore, True)
            If IsNothing(GC) Then
                FM.VisualizzaErrore(Errore.MessaggioErrore)
                Exit Property
            End If
            GC.OptionsColumn.FixedWidth = True
            GC.Width = 150

            Dim i As Integer
            ' Slots 1 to 5 are checked independently and empty ones are skipped, so filling CTEXT1
            ' and CTEXT3 gives two text columns.
            For i = 1 To 5
                If _Settaggi("CTEXT" & i.ToString).ToString <> "" Then
                    ListaValori.Add(NT.NPAR(_Settaggi("CTEXT" & i.ToString).ToString))
                    GC = DB.AggiungiColonnaGriglia(NT.Sistema, _ReportBase.CTabella1.VistaGriglia, _ReportBase.CTabella1, TabellaDB.Campi(ListaValori(ListaValori.Count - 1)), True, Errore, True)
                    If IsNothing(GC) Then
                        FM.VisualizzaErrore(Errore.MessaggioErrore)
                        Exit Property
                    End If
                    GC.FieldName = GC.FieldName
                    GC.OptionsColumn.FixedWidth = True
                    GC.Width = 150
                End If
            Next

            Dim Lbl As String = ""
            For i = 1 To 5
                If _Settaggi("CNUM" & i.ToString).ToString <> "" Then
                    Lbl = ""
                    ' The grouping function picks a caption prefix. A value outside these five
                    ' leaves the caption unprefixed.
                    Select Case _Settaggi("CGROUP" & i.ToString).ToString
                        Case "SUM"
                            Lbl = NT.TR("LABELSUM") & " "
                        Case "MIN"
                            Lbl = NT.TR("LABELMIN") & " "
                        Case "MAX"
                            Lbl = NT.TR("LABELMAX") & " "
                        Case "AVG"
                            Lbl = NT.TR("LABELAVG") & " "
                        Case "COUNT"
                            Lbl = NT.TR("COUNT") & " "
                    End Select
                    GC = DB.AggiungiColonnaGriglia(NT.Sistema, _ReportBase.CTabella1.VistaGriglia, _ReportBase.CTabella1, TabellaDB.Campi(NT.NPAR(_Settaggi("CNUM" & i.ToString).ToString)), True, Errore, True)
                    If IsNothing(GC) Then
                        FM.VisualizzaErrore(Errore.MessaggioErrore)
                        Exit Property
                    End If
                    ' Renames the bound field to the grouping function, an underscore and the
                    ' field name, the same alias form Process writes in the SELECT, so the column
                    ' binds to the aggregated value.
                    GC.FieldName = _Settaggi("CGROUP" & i.ToString).ToString & "_" & GC.FieldName
                    GC.Caption = Lbl & GC.Caption
                    GC.OptionsColumn.FixedWidth = True
                    GC.Width = 150

                    ' The footer always sums the column, whatever the grouping function. For an
                    ' AVG column, for example, it shows the sum of the averages.
                    GC.SummaryItem.SummaryType = DevExpress.Data.SummaryItemType.Sum
                    GC.SummaryItem.FieldName = GC.FieldName
                    ' Two decimals by default. A currency or decimal field with an ND parameter
                    ' overrides this, so ND = 3 gives "{0:n3}".
                    Dim FDisp As String = "{0:n2}"
                    Dim CampoNumero = TabellaDB.Campi(NT.NPAR(_Settaggi("CNUM" & i.ToString).ToString))
                    If (CampoNumero.TipoCampo = CDati.TipoCampo.Valuta Or CampoNumero.TipoCampo = CDati.TipoCampo.NumeroVirgola) AndAlso CampoNumero.Parametri.ContainsKey("ND") Then
                        FDisp = "{0:n" & CampoNumero.Parametri("ND").ToString & "}"
                    End If
                    GC.SummaryItem.DisplayFormat = FDisp
                End If
            Next

        End Set
    End Property

    Public Property Settaggi As Newtonsoft.Json.Linq.JObject Implements IReport.Settaggi
        Get
            Return _Settaggi
        End Get
        Set(value As Newtonsoft.Json.Linq.JObject)
            ' A Nothing value is ignored, keeping the previous settings and table.
            If Not IsNothing(value) Then
                _Settaggi = value
                ' TabellaDB is loaded here, which is why settings must be assigned before
                ' ReportBase.
                TabellaDB = DB.CreaCTabellaDB(NT.Sistema, _Settaggi("TAB").ToString)
            End If
        End Set
    End Property
    Public Sub PremoBottonePOP(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Implements IReport.PremoBottonePOP
        Try
            ' The tag is the string array given when the popup item was created in
            ' PremutoBottoneAzioni, so element 0 identifies the chosen action.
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
        ' Export is offered only after Process has bound a result table to the grid.
        If IsNothing(_ReportBase.CTabella1.TabellaDati) Then
            FM.VisualizzaErrore(NT.TR("CALCREPORTFOREXPORT"))
            Exit Sub
        End If
        ' The popup list is cleared before the export item is added, so items from an earlier
        ' click do not pile up.
        FM.ResettaPopMenu()
        Dim BT As DevExpress.XtraBars.BarButtonItem
        BT = FM.AggiungiVocePopMenu(NT.TR("EXPORT"), {"ESPORTA"}, My.Resources.Resources.export32, True)
        AddHandler BT.ItemClick, AddressOf PremoBottonePOP

        If FM.BottoniMenuPop.Count > 0 Then
            FM.PM.AddItems(FM.BottoniMenuPop.ToArray)
            ' The popup opens 5 pixels below the bottom-left corner of SimpleButton1, in screen
            ' coordinates.
            Dim PP As Point = Me._ElencoReport.SimpleButton1.PointToScreen(New Point(0, Me._ElencoReport.SimpleButton1.Height + 5))
            FM.PM.ShowPopup(PP)
        End If
    End Sub

    Public Sub Process() Implements IReport.Process
        Try
            ' Closing and posting the editor commits a value still being typed in the filter grid,
            ' so the Valore reads below see it.
            _ReportBase.VGridControl2.CloseEditor()
            _ReportBase.VGridControl2.PostEditor()
            Dim UT As String = ""
            ' The user row holds a display name, so the key is found by reverse lookup in
            ' ListaUtenti. With "ALLS", or when no name matches, UT stays empty and no user filter
            ' is added.
            If _ReportBase("UTENTE").Properties.Value <> NT.TR("ALLS") Then
                Dim Uti As New List(Of String)(NT.Sistema.ListaUtenti.Keys)
                For Each Chiave As String In Uti
                    If NT.Sistema.ListaUtenti(Chiave) = _ReportBase("UTENTE").Properties.Value Then
                        UT = Chiave
                        Exit For
                    End If
                Next
            End If
            Dim SQL As String = ""
            Dim SQLWhere As String = ""
            Dim SQLGroup As String = ""
            Dim [CDATE] As String = NT.NPAR(_Settaggi("CDATE").ToString)
            SQL = "SELECT " & [CDATE] & ","
            ' eli and arc are grouped because the filter tests them, and on Access that filter is
            ' a HAVING clause. uta is grouped for the same reason when a user filter applies.
            SQLGroup = "GROUP BY " & [CDATE] & ",eli,arc,"
            If UT <> "" Then
                SQLGroup = SQLGroup & "uta,"
            End If
            Dim t As Integer
            ' Example with date field d, text field c and CNUM1 = q with CGROUP1 = SUM, as
            ' returned by NPAR: SELECT becomes "SELECT d,c,SUM(q) AS SUM_q," and the grouping
            ' becomes "GROUP BY d,eli,arc,c,".
            For t = 1 To 5
                If _Settaggi("CTEXT" & t.ToString).ToString <> "" Then
                    SQL = SQL & NT.NPAR(_Settaggi("CTEXT" & t.ToString).ToString) & ","
                    SQLGroup = SQLGroup & NT.NPAR(_Settaggi("CTEXT" & t.ToString).ToString) & ","
                End If
            Next
            Dim i As Integer
            For i = 1 To 5
                If _Settaggi("CNUM" & i.ToString).ToString <> "" Then
                    SQL = SQL & _Settaggi("CGROUP" & i.ToString).ToString & "(" & NT.NPAR(_Settaggi("CNUM" & i.ToString).ToString) & ") AS " & _Settaggi("CGROUP" & i.ToString).ToString & "_" & NT.NPAR(_Settaggi("CNUM" & i.ToString).ToString) & ","
                End If
            Next
            ' Mid removes the trailing comma left by the loops before FROM is added.
            SQL = Mid(SQL, 1, Len(SQL) - 1) & " FROM " & _Settaggi("TAB").ToString & " "
            ' The clause starts as HAVING for Access. For other databases it is turned into WHERE
            ' at the end and placed before GROUP BY.
            SQLWhere = " HAVING eli=0 AND arc<9000 "
            If UT <> "" Then
                ' Wrapping uta in pipes matches the user key only as a whole entry of a
                ' pipe-separated list: "A|B" becomes "|A|B|", which matches "%|B|%", while key "A"
                ' does not match a stored "AB".
                SQLWhere = SQLWhere & "And '|' + uta + '|' LIKE '%|" & UT & "|%' "
            End If
            ' A non-zero CHECKDATA value means the date check box is ticked. Only then are both
            ' dates required.
            If _ReportBase.Valore("CHECKDATA") <> 0 Then
                Dim DA = _ReportBase.Valore("DADATA")
                If IsNothing(DA) Then
                    FM.VisualizzaErrore(NT.TR("NOVALUETOPROCEED") & " (" & _ReportBase("DADATA").Properties.Caption & ")")
                    Exit Sub
                End If
                Dim DAA As Date = CDate(DA)
                ' The start date is moved to midnight and the end date, below, to 23:59:59, so
                ' both chosen days are fully included.
                DAA = New Date(DAA.Year, DAA.Month, DAA.Day, 0, 0, 0)

                Dim A = _ReportBase.Valore("ADATA")
                If IsNothing(A) Then
                    FM.VisualizzaErrore(NT.TR("NOVALUETOPROCEED") & " (" & _ReportBase("ADATA").Properties.Caption & ")")
                    Exit Sub
                End If
                Dim AA As Date = CDate(A)
                AA = New Date(AA.Year, AA.Month, AA.Day, 23, 59, 59)
                ' Datevalue drops the time of the stored value, so the range covers whole days
                ' from DAA to AA. Rows with a null date are excluded. Other databases have no
                ' Datevalue: they compare the stored value from 00:00:00 to 23:59:59, and BETWEEN
                ' leaves out null dates.
                If NT.Sistema.TipoDB = CDati.TipoDataBase.Access Then
                    SQLWhere = SQLWhere & " AND isnull(" & [CDATE] & ")=false AND (Datevalue(" & [CDATE] & ") BETWEEN " & NT.NDATA(DAA) & " AND " & NT.NDATA(AA) & ")"
                Else
                    SQLWhere = SQLWhere & " AND (" & [CDATE] & " BETWEEN " & NT.NDATA(DAA) & " AND " & NT.NDATA(AA) & ")"
                End If
            End If
            If _Settaggi("CSEARCH").ToString <> "" Then
                Dim RS As String = _ReportBase.Valore("CAMPOCERCA")
                ' An empty search text adds no condition. When one is added, its field is grouped
                ' because Access tests it in HAVING, and single quotes are doubled so the text
                ' stays inside the SQL literal.
                If RS <> "" Then
                    SQLGroup = SQLGroup & NT.NPAR(_Settaggi("CSEARCH").ToString) & ","
                    SQLWhere = SQLWhere & " AND " & NT.NPAR(_Settaggi("CSEARCH").ToString) & " LIKE '%" & Replace(RS, "'", "''") & "%' "
                End If
            End If
            If _Settaggi("FSQL").ToString <> "" Then
                ' The free SQL filter is appended as a bracketed condition, and the columns
                ' returned by EstraiListaCondizioni are added to GROUP BY so the condition stays
                ' valid as a HAVING on Access.
                Dim ListaC As List(Of String) = NT.EstraiListaCondizioni(_Settaggi("FSQL").ToString)
                For Each CA As String In ListaC
                    SQLGroup = SQLGroup & CA & ","
                Next
                SQLWhere = SQLWhere & " AND (" & _Settaggi("FSQL").ToString & ") "
            End If
            If NT.Sistema.TipoDB = CDati.TipoDataBase.Access Then
                ' Access order: SELECT … FROM T GROUP BY … HAVING … ORDER BY date. Other
                ' databases: SELECT … FROM T WHERE … GROUP BY … ORDER BY date. In both, Mid
                ' removes the last comma from the grouping list.
                SQL = SQL & Mid(SQLGroup, 1, Len(SQLGroup) - 1) & SQLWhere & " ORDER BY " & [CDATE]
            Else
                SQL = SQL & Replace(SQLWhere, "HAVING", "WHERE") & Mid(SQLGroup, 1, Len(SQLGroup) - 1) & " ORDER BY " & [CDATE]
            End If
            ' The result columns bind by name to the grid columns created in the ReportBase
            ' setter, including the aliases such as SUM_q.
            Dim TDati As DataTable = NT.Sistema.Tabella(SQL)
            _ReportBase.CTabella1.TabellaDati = TDati
        Catch ex As Exception
            FM.VisualizzaErrore(ex.Message)
        End Try


    End Sub

    ''' <summary>
    ''' Runs when the settings dialog raises ControllaValori. It stops at the first empty value
    ''' among table, date field and search field, reports it and sets ValoriControllati to False; it
    ''' sets it to True only when all three are filled.
    ''' </summary>
    Public Sub ControllaValori(F As FSceltaSuVGriglia) Implements IReport.ControllaValori
        If F.Valore("TABELLA") = "" Then
            FM.VisualizzaErrore(NT.TR("NOVALUEOBTOPROCEED") & " (" & F.RigaValore("TABELLA").Properties.Caption & ")")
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
        ' errore is cleared first, so after a successful call it carries no earlier error.
        errore.Reset()
        Try
            Using FSel As New FSceltaSuVGriglia
            AddHandler FSel.ControllaValori, AddressOf ControllaValori
            FSel.Text = NT.TR("REPORTSETTING")
            FSel.AggiungiRiga(NT.TR("TABLE"), "TABELLA", FSceltaSuVGriglia.TipoRiga.ElencoTabelle, Nothing)
            ' Rows that list fields are created with the TABELLA row as their last argument,
            ' linking them to the chosen table.
            FSel.AggiungiRiga(NT.TR("FIELDDATE"), "CAMPODATA", FSceltaSuVGriglia.TipoRiga.CampiData, FSel.RigaEditor("TABELLA"))
            FSel.AggiungiRiga(NT.TR("FIELDSEARCH"), "CAMPORICERCA", FSceltaSuVGriglia.TipoRiga.CampiTesto, FSel.RigaEditor("TABELLA"))
            FSel.AggiungiRiga(NT.TR("FILTERSQL"), "FILTROSQL", FSceltaSuVGriglia.TipoRiga.Testo, Nothing)
            FSel.AggiungiTitolo(NT.TR("FIELDDESCTAB"))
            FSel.AggiungiRiga(NT.TR("FIELD1"), "CAMPOTESTO1", FSceltaSuVGriglia.TipoRiga.CampiTesto, FSel.RigaEditor("TABELLA"))
            FSel.AggiungiRiga(NT.TR("FIELD2"), "CAMPOTESTO2", FSceltaSuVGriglia.TipoRiga.CampiTesto, FSel.RigaEditor("TABELLA"))
            FSel.AggiungiRiga(NT.TR("FIELD3"), "CAMPOTESTO3", FSceltaSuVGriglia.TipoRiga.CampiTesto, FSel.RigaEditor("TABELLA"))
            FSel.AggiungiRiga(NT.TR("FIELD4"), "CAMPOTESTO4", FSceltaSuVGriglia.TipoRiga.CampiTesto, FSel.RigaEditor("TABELLA"))
            FSel.AggiungiRiga(NT.TR("FIELD5"), "CAMPOTESTO5", FSceltaSuVGriglia.TipoRiga.CampiTesto, FSel.RigaEditor("TABELLA"))
            FSel.AggiungiTitolo(NT.TR("FIELDNUMTAB1"))
            FSel.AggiungiRiga(NT.TR("FIELD"), "CAMPONUMERO1", FSceltaSuVGriglia.TipoRiga.CampiNumero, FSel.RigaEditor("TABELLA"))
            FSel.AggiungiRiga(NT.TR("GROUPING"), "CAMPOFUNZIONE1", FSceltaSuVGriglia.TipoRiga.FunzioniSQL, Nothing)
            FSel.AggiungiTitolo(NT.TR("FIELDNUMTAB2"))
            FSel.AggiungiRiga(NT.TR("FIELD"), "CAMPONUMERO2", FSceltaSuVGriglia.TipoRiga.CampiNumero, FSel.RigaEditor("TABELLA"))
            FSel.AggiungiRiga(NT.TR("GROUPING"), "CAMPOFUNZIONE2", FSceltaSuVGriglia.TipoRiga.FunzioniSQL, Nothing)
            FSel.AggiungiTitolo(NT.TR("FIELDNUMTAB3"))
            FSel.AggiungiRiga(NT.TR("FIELD"), "CAMPONUMERO3", FSceltaSuVGriglia.TipoRiga.CampiNumero, FSel.RigaEditor("TABELLA"))
            FSel.AggiungiRiga(NT.TR("GROUPING"), "CAMPOFUNZIONE3", FSceltaSuVGriglia.TipoRiga.FunzioniSQL, Nothing)
            FSel.AggiungiTitolo(NT.TR("FIELDNUMTAB4"))
            FSel.AggiungiRiga(NT.TR("FIELD"), "CAMPONUMERO4", FSceltaSuVGriglia.TipoRiga.CampiNumero, FSel.RigaEditor("TABELLA"))
            FSel.AggiungiRiga(NT.TR("GROUPING"), "CAMPOFUNZIONE4", FSceltaSuVGriglia.TipoRiga.FunzioniSQL, Nothing)
            FSel.AggiungiTitolo(NT.TR("FIELDNUMTAB5"))
            FSel.AggiungiRiga(NT.TR("FIELD"), "CAMPONUMERO5", FSceltaSuVGriglia.TipoRiga.CampiNumero, FSel.RigaEditor("TABELLA"))
            FSel.AggiungiRiga(NT.TR("GROUPING"), "CAMPOFUNZIONE5", FSceltaSuVGriglia.TipoRiga.FunzioniSQL, Nothing)

            ' Loads the stored settings into the dialog. A key missing from the string leaves its
            ' row unset.
            Dim SValori = Newtonsoft.Json.JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(StringaImpostazioni)
            If SValori.ContainsKey("TAB") Then
                FSel.Valore("TABELLA") = SValori("TAB")
            End If
            If SValori.ContainsKey("CDATE") Then
                FSel.Valore("CAMPODATA") = SValori("CDATE")
            End If
            If SValori.ContainsKey("CSEARCH") Then
                FSel.Valore("CAMPORICERCA") = SValori("CSEARCH")
            End If
            If SValori.ContainsKey("CTEXT1") Then
                FSel.Valore("CAMPOTESTO1") = SValori("CTEXT1")
            End If
            If SValori.ContainsKey("CTEXT2") Then
                FSel.Valore("CAMPOTESTO2") = SValori("CTEXT2")
            End If
            If SValori.ContainsKey("CTEXT3") Then
                FSel.Valore("CAMPOTESTO3") = SValori("CTEXT3")
            End If
            If SValori.ContainsKey("CTEXT4") Then
                FSel.Valore("CAMPOTESTO4") = SValori("CTEXT4")
            End If
            If SValori.ContainsKey("CTEXT5") Then
                FSel.Valore("CAMPOTESTO5") = SValori("CTEXT5")
            End If

            If SValori.ContainsKey("FSQL") Then
                FSel.Valore("FILTROSQL") = SValori("FSQL")
            End If
            If SValori.ContainsKey("CNUM1") Then
                FSel.Valore("CAMPONUMERO1") = SValori("CNUM1")
            End If
            If SValori.ContainsKey("CGROUP1") Then
                FSel.Valore("CAMPOFUNZIONE1") = SValori("CGROUP1")
            End If
            If SValori.ContainsKey("CNUM2") Then
                FSel.Valore("CAMPONUMERO2") = SValori("CNUM2")
            End If
            If SValori.ContainsKey("CGROUP2") Then
                FSel.Valore("CAMPOFUNZIONE2") = SValori("CGROUP2")
            End If
            If SValori.ContainsKey("CNUM3") Then
                FSel.Valore("CAMPONUMERO3") = SValori("CNUM3")
            End If
            If SValori.ContainsKey("CGROUP3") Then
                FSel.Valore("CAMPOFUNZIONE3") = SValori("CGROUP3")
            End If
            If SValori.ContainsKey("CNUM4") Then
                FSel.Valore("CAMPONUMERO4") = SValori("CNUM4")
            End If
            If SValori.ContainsKey("CGROUP4") Then
                FSel.Valore("CAMPOFUNZIONE4") = SValori("CGROUP4")
            End If
            If SValori.ContainsKey("CNUM5") Then
                FSel.Valore("CAMPONUMERO5") = SValori("CNUM5")
            End If
            If SValori.ContainsKey("CGROUP5") Then
                FSel.Valore("CAMPOFUNZIONE5") = SValori("CGROUP5")
            End If

            FSel.ShowDialog()

            ' Closing the dialog with X returns the input string unchanged, so the earlier
            ' settings are kept.
            If FSel.ChiusoConX Then
                Return StringaImpostazioni
            End If

            ' All nineteen keys are written, including empty ones, which gives the ReportBase
            ' setter and Process every key they read.
            Dim SInt As String = Newtonsoft.Json.JsonConvert.SerializeObject(New Dictionary(Of String, Object) From {
        {"TAB", FSel.Valore("TABELLA")},
        {"CDATE", FSel.Valore("CAMPODATA")},
        {"CSEARCH", FSel.Valore("CAMPORICERCA")},
        {"FSQL", FSel.Valore("FILTROSQL")},
        {"CTEXT1", FSel.Valore("CAMPOTESTO1")},
        {"CTEXT2", FSel.Valore("CAMPOTESTO2")},
        {"CTEXT3", FSel.Valore("CAMPOTESTO3")},
        {"CTEXT4", FSel.Valore("CAMPOTESTO4")},
        {"CTEXT5", FSel.Valore("CAMPOTESTO5")},
        {"CNUM1", FSel.Valore("CAMPONUMERO1")},
        {"CGROUP1", FSel.Valore("CAMPOFUNZIONE1")},
        {"CNUM2", FSel.Valore("CAMPONUMERO2")},
        {"CGROUP2", FSel.Valore("CAMPOFUNZIONE2")},
        {"CNUM3", FSel.Valore("CAMPONUMERO3")},
        {"CGROUP3", FSel.Valore("CAMPOFUNZIONE3")},
        {"CNUM4", FSel.Valore("CAMPONUMERO4")},
        {"CGROUP4", FSel.Valore("CAMPOFUNZIONE4")},
        {"CNUM5", FSel.Valore("CAMPONUMERO5")},
        {"CGROUP5", FSel.Valore("CAMPOFUNZIONE5")}
    })

            Return SInt
            End Using
        Catch ex As Exception
            ' Any failure returns an empty string with code E342 and the exception message in
            ' errore.
            errore.CodiceErrore = "E342"
            errore.MessaggioErrore = ex.Message
            Return ""
        End Try
    End Function

    Public Sub Aggiorna() Implements IReport.Aggiorna
    End Sub

End Class
