''' <summary>
''' Builds a report that groups the rows of a chosen table by a date field and up to five text
''' fields, and aggregates up to five numeric fields with SUM, MIN, MAX, AVG or COUNT. Impostazioni
''' edits the settings in a dialog and returns them as JSON. Settaggi takes the same keys as a
''' JObject and loads the table's field metadata into TabellaDB. Settaggi must be set before
''' ReportBase, because the ReportBase setter reads both to build the filter rows and the grid
''' columns. Process reads the filters, builds one grouped SQL query and binds the result to the
''' grid. PremutoBottoneAzioni offers export only once that result exists.
''' </summary>
Friend Class CReportAT_STAB
    Implements IReport
    ''' <summary>
    ''' Host list form; its Label1 text is passed to the export and its SimpleButton1 places the
    ''' action popup.
    ''' </summary>
    Private _ElencoReport As CElencoReport = Nothing
    ''' <summary>
    ''' Field metadata for the table named by the TAB setting, created in the Settaggi setter; Campi
    ''' is looked up by field name to build grid columns and pick summary formats.
    ''' </summary>
    Private TabellaDB As CDati.CTabellaDB = Nothing
    Private _ReportBase As CReportBase = Nothing
    ''' <summary>
    ''' Collects the text field names in the order their columns are added; the column loop reads
    ''' the entry it has just added.
    ''' </summary>
    Private ListaValori As New List(Of String)
    ''' <summary>
    ''' Keys read here are TAB, CDATE, CSUBT, FSQL, CTEXT1-5, CNUM1-5 and CGROUP1-5; Impostazioni
    ''' writes every one of them, so settings saved by it give each lookup a value.
    ''' </summary>
    Private _Settaggi As Newtonsoft.Json.Linq.JObject
    Public Property ElencoReport() As CElencoReport Implements IReport.ElencoReport
        Get
            Return _ElencoReport
        End Get
        Set(ByVal value As CElencoReport)
            _ElencoReport = value
        End Set
    End Property

    Public Property ReportBase As CReportBase Implements IReport.ReportBase
        Get
            Return _ReportBase
        End Get
        Set(value As CReportBase)
            ' The rest of the setter runs only when a base is assigned, and it reads _Settaggi and
            ' TabellaDB, so Settaggi has to be set first.
            _ReportBase = value

            _ReportBase.CTabella1.VistaGriglia.OptionsView.ColumnAutoWidth = False
            _ReportBase.CTabella1.VistaGriglia.OptionsCustomization.AllowColumnMoving = False
            _ReportBase.CTabella1.VistaGriglia.OptionsBehavior.Editable = False
            _ReportBase.CTabella1.VistaGriglia.OptionsView.ShowFooter = True
            _ReportBase.TableLayoutPanel4.RowStyles(1).Height = 0
            Dim R As DevExpress.XtraVerticalGrid.Rows.BaseRow

            ' The date filter rows (check box, from, to) exist only when a date field is
            ' configured; Process reads them by the names CHECKDATA, DADATA and ADATA.
            If Not _Settaggi("CDATE").ToString = "" Then

                R = _ReportBase.AggiungiRiga(CReportBase.TipoRiga.Titolo, NT.TR("DATE"), {""}, Errore, Nothing)
                ' Each failed row stops the setup at once and shows the error, so later rows and
                ' columns are not added.
                If IsNothing(_ReportBase.AggiungiRiga(CReportBase.TipoRiga.Check, NT.TR("FILTERFORDATE"), {"CHECKDATA"}, Errore, R)) Then
                    FM.VisualizzaErrore(Errore.MessaggioErrore)
                    Exit Property
                End If
                If IsNothing(_ReportBase.AggiungiRiga(CReportBase.TipoRiga.Data, NT.TR("FROM"), {"DADATA"}, Errore, R)) Then
                    FM.VisualizzaErrore(Errore.MessaggioErrore)
                    Exit Property
                End If
                If IsNothing(_ReportBase.AggiungiRiga(CReportBase.TipoRiga.Data, NT.TR("TO2"), {"ADATA"}, Errore, R)) Then
                    FM.VisualizzaErrore(Errore.MessaggioErrore)
                    Exit Property
                End If
            End If

            R = _ReportBase.AggiungiRiga(CReportBase.TipoRiga.Titolo, NT.TR("FILTERS"), {""}, Errore, Nothing)
            ' The sub-table filter needs both a sub-table field and a table; its value is read
            ' back in Process under the name SOTTOTAB.
            If _Settaggi("CSUBT") <> "" And _Settaggi("TAB") <> "" Then
                If IsNothing(_ReportBase.AggiungiSottoTabella({"SOTTOTAB"}, _Settaggi("TAB").ToString, NT.NPAR(_Settaggi("CSUBT").ToString), Errore, R)) Then
                    FM.VisualizzaErrore(Errore.MessaggioErrore)
                    Exit Property
                End If
            End If

            _ReportBase.AggiungiRiga(CReportBase.TipoRiga.Utenti, NT.TR("USER"), {"UTENTE"}, Errore, R)

            Dim C As DevExpress.XtraGrid.Columns.GridColumn
            ' The date field is always the first grid column, matching the first column of the
            ' SELECT that Process builds.
            C = DB.AggiungiColonnaGriglia(NT.Sistema, _ReportBase.CTabella1.VistaGriglia, _ReportBase.CTabella1, TabellaDB.Campi(NT.NPAR(_Settaggi("CDATE").ToString)), True, Errore, True)
            If IsNothing(C) Then
                FM.VisualizzaErrore(Errore.MessaggioErrore)
                Exit Property
            End If
            C.OptionsColumn.FixedWidth = True
            C.Width = 150

            ' Settings slots 1 to 5 are scanned in order and empty slots are skipped, so columns
            ' keep the slot order even when some are blank.
            For CA As Integer = 1 To 5
                If _Settaggi("CTEXT" & CA.ToString).ToString <> "" Then
                    ListaValori.Add(NT.NPAR(_Settaggi("CTEXT" & CA.ToString).ToString))
                    C = DB.AggiungiColonnaGriglia(NT.Sistema, _ReportBase.CTabella1.VistaGriglia, _ReportBase.CTabella1, TabellaDB.Campi(ListaValori(ListaValori.Count - 1)), True, Errore, True)
                    If IsNothing(C) Then
                        FM.VisualizzaErrore(Errore.MessaggioErrore)
                        Exit Property
                    End If
                    C.FieldName = C.FieldName
                    C.OptionsColumn.FixedWidth = True
                    C.Width = 150
                End If
            Next

            Dim TT As String = ""
            For CN As Integer = 1 To 5
                If _Settaggi("CNUM" & CN.ToString).ToString <> "" Then
                    TT = ""
                    ' Picks the caption prefix from the grouping function; a value outside these
                    ' five leaves the prefix empty.
                    Select Case _Settaggi("CGROUP" & CN.ToString).ToString
                        Case "SUM"
                            TT = NT.TR("LABELSUM") & " "
                        Case "MIN"
                            TT = NT.TR("LABELMIN") & " "
                        Case "MAX"
                            TT = NT.TR("LABELMAX") & " "
                        Case "AVG"
                            TT = NT.TR("LABELAVG") & " "
                        Case "COUNT"
                            TT = NT.TR("COUNT") & " "
                    End Select

                    ' A numeric field that is not in the table metadata gets no column and no
                    ' error.
                    If TabellaDB.Campi.ContainsKey(NT.NPAR(_Settaggi("CNUM" & CN.ToString).ToString)) Then
                        C = DB.AggiungiColonnaGriglia(NT.Sistema, _ReportBase.CTabella1.VistaGriglia, _ReportBase.CTabella1, TabellaDB.Campi(NT.NPAR(_Settaggi("CNUM" & CN.ToString).ToString)), True, Errore, True)
                        If IsNothing(C) Then
                            FM.VisualizzaErrore(Errore.MessaggioErrore)
                            Exit Property
                        End If
                        ' Names the column GROUP_field, the same pattern Process uses for the
                        ' alias of the aggregate, for example SUM_imp for SUM over imp.
                        C.FieldName = _Settaggi("CGROUP" & CN.ToString).ToString & "_" & C.FieldName
                        C.Caption = TT & C.Caption
                        C.OptionsColumn.FixedWidth = True
                        C.Width = 150
                        ' The footer always adds up the per-row results, whatever grouping
                        ' function produced them, so with MIN or AVG it shows a sum of minima or
                        ' averages.
                        C.SummaryItem.SummaryType = DevExpress.Data.SummaryItemType.Sum
                        C.SummaryItem.FieldName = C.FieldName
                        ' Two decimals by default; for currency or decimal fields with an ND
                        ' parameter of 3 the format becomes {0:n3}.
                        Dim f As String = "{0:n2}"
                        If TabellaDB.Campi(NT.NPAR(_Settaggi("CNUM" & CN.ToString).ToString)).TipoCampo = CDati.TipoCampo.Valuta Or TabellaDB.Campi(NT.NPAR(_Settaggi("CNUM" & CN.ToString).ToString)).TipoCampo = CDati.TipoCampo.NumeroVirgola Then
                            If TabellaDB.Campi(NT.NPAR(_Settaggi("CNUM" & CN.ToString).ToString)).Parametri.ContainsKey("ND") Then
                                f = "{0:n" & TabellaDB.Campi(NT.NPAR(_Settaggi("CNUM" & CN.ToString).ToString)).Parametri("ND").ToString & "}"
                            End If
                        End If
                        C.SummaryItem.DisplayFormat = f
                    End If
                End If
            Next
        End Set
    End Property

    Public Property Settaggi() As Newtonsoft.Json.Linq.JObject Implements IReport.Settaggi
        Get
            Return _Settaggi
        End Get
        Set(value As Newtonsoft.Json.Linq.JObject)
            ' A null value is ignored, keeping the previous settings and TabellaDB.
            If Not IsNothing(value) Then
                _Settaggi = value
                TabellaDB = DB.CreaCTabellaDB(NT.Sistema, _Settaggi("TAB").ToString)
            End If
        End Set
    End Property

    Public Sub PremoBottonePOP(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Implements IReport.PremoBottonePOP
        Try
            ' The tag array is the one given to the menu item in PremutoBottoneAzioni, so only the
            ' export item reaches this branch.
            If e.Item.Tag(0) = "ESPORTA" Then
                ' Exports the grid's current contents, passing the report list label text; failure
                ' shows the error, success a confirmation.
                If Not NT.EsportaGriglia(_ReportBase.CTabella1.Griglia, Errore, ElencoReport.Label1.Text) Then
                    FM.VisualizzaErrore(Errore.MessaggioErrore)
                    Exit Sub
                Else
                    FM.VisualizzaConferma(NT.TR("EXPORTDATACOMPLETE"))
                End If
            End If
        Catch ex As Exception
            FM.VisualizzaErrore(ex.Message)
        End Try
    End Sub

    Public Sub PremutoBottoneAzioni() Implements IReport.PremutoBottoneAzioni
        ' TabellaDati is set only by Process, so export is refused until the report has been
        ' calculated.
        If IsNothing(_ReportBase.CTabella1.TabellaDati) Then
            FM.VisualizzaErrore(NT.TR("CALCREPORTFOREXPORT"))
            Exit Sub
        End If

        ' The popup menu is shared, so it is reset before adding the export item and wiring its
        ' click to PremoBottonePOP.
        FM.ResettaPopMenu()
        AddHandler FM.AggiungiVocePopMenu(NT.TR("EXPORT"), {"ESPORTA"}, My.Resources.Resources.export32, True).ItemClick, AddressOf Me.PremoBottonePOP

        If FM.BottoniMenuPop.Count > 0 Then
            FM.PM.AddItems(FM.BottoniMenuPop.ToArray)
            ' Opens the menu at the left edge of the host button, 5 pixels below its bottom edge.
            FM.PM.ShowPopup(_ElencoReport.SimpleButton1.PointToScreen(New System.Drawing.Point(0, _ElencoReport.SimpleButton1.Height + 5)))
        End If

    End Sub

    Public Sub Process() Implements IReport.Process
        Try
            ' Closing and posting the active editor commits a value still being typed in the
            ' vertical grid before the filters are read.
            _ReportBase.VGridControl2.CloseEditor()
            _ReportBase.VGridControl2.PostEditor()

            Dim Ut As String
            Ut = ""
            ' The user row shows a display name; unless it shows the translated all-users text,
            ' the name is mapped back to its key by scanning ListaUtenti. With no match Ut stays
            ' empty and no user filter is applied.
            If _ReportBase("UTENTE").Properties.Value <> NT.TR("ALLS") Then
                Dim Lus As New List(Of String)(NT.Sistema.ListaUtenti.Keys)
                For Each Ch As String In Lus
                    If NT.Sistema.ListaUtenti(Ch) = _ReportBase("UTENTE").Properties.Value Then
                        Ut = Ch
                        Exit For
                    End If
                Next
            End If


            Dim Sql As String
            Dim SqlS As String
            Dim SEL As String


            Sql = ""
            SqlS = ""
            SEL = ""

            Dim CD As String = NT.NPAR(_Settaggi("CDATE").ToString)

            Sql = "SELECT " & CD & ","

            ' The grouping list starts with the date field plus eli and arc, and uta when a user
            ' is chosen, because these columns are tested in the HAVING clause and Access accepts
            ' there only grouped or aggregated columns.
            SqlS = "GROUP BY " & CD & ",eli,arc,"
            If Ut <> "" Then SqlS &= "uta,"

            For CA As Integer = 1 To 5
                If _Settaggi("CTEXT" & CA.ToString).ToString <> "" Then
                    Sql &= NT.NPAR(_Settaggi("CTEXT" & CA.ToString).ToString) & ","
                    SqlS &= NT.NPAR(_Settaggi("CTEXT" & CA.ToString).ToString) & ","
                End If
            Next


            For CN As Integer = 1 To 5
                If _Settaggi("CNUM" & CN.ToString).ToString <> "" Then
                    ' Each numeric slot adds GROUP(field) AS GROUP_field, for example SUM(imp) AS
                    ' SUM_imp, which matches the grid column name set in the ReportBase setter.
                    Sql &= _Settaggi("CGROUP" & CN.ToString).ToString & "(" & NT.NPAR(_Settaggi("CNUM" & CN.ToString).ToString) & ") AS " & _Settaggi("CGROUP" & CN.ToString).ToString & "_" & NT.NPAR(_Settaggi("CNUM" & CN.ToString).ToString) & ","
                End If
            Next

            ' Drops the trailing comma left by the loops; the list always has at least the date
            ' field, so there is always a comma to remove.
            Sql = Mid(Sql, 1, Len(Sql) - 1) & " FROM " & _Settaggi("TAB").ToString & " "

            ' The base filter keeps rows with eli equal to 0 and arc below 9000.
            SEL = " HAVING eli=0 AND arc<9000 "
            ' Wrapping the stored value and the key in pipes matches whole entries only: uta A|BC
            ' becomes |A|BC|, which matches %|BC|% but not %|B|%. Single quotes in the key are
            ' doubled.
            If Ut <> "" Then SEL &= "And '|' + uta + '|' LIKE '%|" & Replace(Ut, "'", "''") & "|%' "
            If _ReportBase.Valore("CHECKDATA") <> 0 Then
                Dim dad = _ReportBase.Valore("DADATA")
                If IsNothing(dad) Then
                    FM.VisualizzaErrore(NT.TR("NOVALUETOPROCEED") & " (" & _ReportBase("DADATA").Properties.Caption & ")")
                    Exit Sub
                Else
                    Dim da1 As Date = CDate(dad)
                    ' The start is cut to midnight and the end set to 23:59:59, so both chosen
                    ' days are included whole.
                    da1 = New Date(da1.Year, da1.Month, da1.Day, 0, 0, 0)
                    Dim ad = _ReportBase.Valore("ADATA")
                    If IsNothing(ad) Then
                        FM.VisualizzaErrore(NT.TR("NOVALUETOPROCEED") & " (" & _ReportBase("ADATA").Properties.Caption & ")")
                        Exit Sub
                    Else
                        Dim a1 As Date = CDate(ad)
                        a1 = New Date(a1.Year, a1.Month, a1.Day, 23, 59, 59)
                        ' Rows with no date are excluded. Only the date part of the field is
                        ' compared. Other databases have no Datevalue: they compare the stored
                        ' value from 00:00:00 to 23:59:59, and BETWEEN leaves out null dates.
                        If NT.Sistema.TipoDB = CDati.TipoDataBase.Access Then
                            SEL &= " AND  isnull(" & CD & ")=false AND (Datevalue(" & CD & ") BETWEEN " & NT.NDATA(da1) & " AND " & NT.NDATA(a1) & ")"
                        Else
                            SEL &= " AND (" & CD & " BETWEEN " & NT.NDATA(da1) & " AND " & NT.NDATA(a1) & ")"
                        End If
                    End If
                End If
            End If

            ' A non-empty sub-table filter adds the gguid_ column of the sub-table field to the
            ' grouping list and appends the filter text to the conditions.
            Dim Filtro As String = _ReportBase.ValoreSottoTabella("SOTTOTAB")

            If Not Filtro = "" Then
                SqlS &= "gguid_" & NT.NPAR(_Settaggi("CSUBT").ToString) & ","
                SEL &= " AND " & Filtro & " "
            End If

            ' The free SQL filter is added as one bracketed condition, and each item returned by
            ' NT.EstraiListaCondizioni is added to the grouping list so the Access HAVING form can
            ' refer to it.
            If _Settaggi("FSQL").ToString <> "" Then
                Dim ListaCondizioni As List(Of String)
                ListaCondizioni = NT.EstraiListaCondizioni(_Settaggi("FSQL").ToString)

                For Each CH As String In ListaCondizioni
                    SqlS &= CH & ","
                Next
                SEL &= " AND (" & _Settaggi("FSQL").ToString & ") "
            End If


            ' Access gets GROUP BY followed by HAVING; other databases get the same conditions as
            ' WHERE before GROUP BY, by replacing the keyword HAVING. With date field data, text
            ' field cli and SUM over imp on table T, that gives SELECT data,cli,SUM(imp) AS
            ' SUM_imp FROM T  WHERE eli=0 AND arc<9000 GROUP BY data,eli,arc,cli ORDER BY data.
            If NT.Sistema.TipoDB = CDati.TipoDataBase.Access Then
                Sql &= Mid(SqlS, 1, Len(SqlS) - 1) & SEL & " ORDER BY " & CD
            Else
                Sql &= Replace(SEL, "HAVING", "WHERE") & Mid(SqlS, 1, Len(SqlS) - 1) & " ORDER BY " & CD
            End If

            Dim Tabella As DataTable = NT.Sistema.Tabella(Sql)
            ' Binding the result here is what lets PremutoBottoneAzioni offer export.
            _ReportBase.CTabella1.TabellaDati = Tabella
        Catch ex As Exception
            FM.VisualizzaErrore(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Validation handler for the settings dialog: table, date field and sub-table field are
    ''' required. It stops at the first empty one, shows its caption, and sets ValoriControllati to
    ''' tell the dialog whether to accept.
    ''' </summary>
    Public Sub ControllaValori(ByVal F As FSceltaSuVGriglia) Implements IReport.ControllaValori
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
        If F.Valore("CAMPOSOTTO") = "" Then
            FM.VisualizzaErrore(NT.TR("NOVALUEOBTOPROCEED") & " (" & F.RigaValore("CAMPOSOTTO").Properties.Caption & ")")
            F.ValoriControllati = False
            Exit Sub
        End If
        F.ValoriControllati = True
    End Sub

    Public Function Impostazioni(StringaImpostazioni As String, ByRef errore As CPocketSell.CErrore) As String Implements IReport.Impostazioni
        errore.Reset()
        Try
            ' The dialog is disposed when the Using block ends, on either return path or after an
            ' exception.
            Using F1 As New FSceltaSuVGriglia
            AddHandler F1.ControllaValori, AddressOf ControllaValori

            F1.Text = NT.TR("REPORTSETTING")
            F1.AggiungiRiga(NT.TR("TABLEFATHER"), "TABELLA", FSceltaSuVGriglia.TipoRiga.ElencoTabelle, Nothing)
            ' Rows given the TABELLA editor list the fields of the chosen table, filtered by the
            ' kind named in the row type.
            F1.AggiungiRiga(NT.TR("FIELDDATE"), "CAMPODATA", FSceltaSuVGriglia.TipoRiga.CampiData, F1.RigaEditor("TABELLA"))
            F1.AggiungiRiga(NT.TR("FIELDSUBTABLE"), "CAMPOSOTTO", FSceltaSuVGriglia.TipoRiga.CampiSottoTabella, F1.RigaEditor("TABELLA"))
            F1.AggiungiRiga(NT.TR("FILTERSQL"), "FILTROSQL", FSceltaSuVGriglia.TipoRiga.Testo, Nothing)

            F1.AggiungiTitolo(NT.TR("FIELDDESCTAB"))
            F1.AggiungiRiga(NT.TR("FIELD1"), "CAMPOTESTO1", FSceltaSuVGriglia.TipoRiga.CampiTesto, F1.RigaEditor("TABELLA"))
            F1.AggiungiRiga(NT.TR("FIELD2"), "CAMPOTESTO2", FSceltaSuVGriglia.TipoRiga.CampiTesto, F1.RigaEditor("TABELLA"))
            F1.AggiungiRiga(NT.TR("FIELD3"), "CAMPOTESTO3", FSceltaSuVGriglia.TipoRiga.CampiTesto, F1.RigaEditor("TABELLA"))
            F1.AggiungiRiga(NT.TR("FIELD4"), "CAMPOTESTO4", FSceltaSuVGriglia.TipoRiga.CampiTesto, F1.RigaEditor("TABELLA"))
            F1.AggiungiRiga(NT.TR("FIELD5"), "CAMPOTESTO5", FSceltaSuVGriglia.TipoRiga.CampiTesto, F1.RigaEditor("TABELLA"))

            F1.AggiungiTitolo(NT.TR("FIELDNUMSUBTAB1"))
            F1.AggiungiRiga(NT.TR("FIELD"), "CAMPONUMERO1", FSceltaSuVGriglia.TipoRiga.CampiNumero, F1.RigaEditor("TABELLA"))
            F1.AggiungiRiga(NT.TR("GROUPING"), "CAMPOFUNZIONE1", FSceltaSuVGriglia.TipoRiga.FunzioniSQL, Nothing)

            F1.AggiungiTitolo(NT.TR("FIELDNUMSUBTAB2"))
            F1.AggiungiRiga(NT.TR("FIELD"), "CAMPONUMERO2", FSceltaSuVGriglia.TipoRiga.CampiNumero, F1.RigaEditor("TABELLA"))
            F1.AggiungiRiga(NT.TR("GROUPING"), "CAMPOFUNZIONE2", FSceltaSuVGriglia.TipoRiga.FunzioniSQL, Nothing)

            F1.AggiungiTitolo(NT.TR("FIELDNUMSUBTAB3"))
            F1.AggiungiRiga(NT.TR("FIELD"), "CAMPONUMERO3", FSceltaSuVGriglia.TipoRiga.CampiNumero, F1.RigaEditor("TABELLA"))
            F1.AggiungiRiga(NT.TR("GROUPING"), "CAMPOFUNZIONE3", FSceltaSuVGriglia.TipoRiga.FunzioniSQL, Nothing)

            F1.AggiungiTitolo(NT.TR("FIELDNUMSUBTAB4"))
            F1.AggiungiRiga(NT.TR("FIELD"), "CAMPONUMERO4", FSceltaSuVGriglia.TipoRiga.CampiNumero, F1.RigaEditor("TABELLA"))
            F1.AggiungiRiga(NT.TR("GROUPING"), "CAMPOFUNZIONE4", FSceltaSuVGriglia.TipoRiga.FunzioniSQL, Nothing)

            F1.AggiungiTitolo(NT.TR("FIELDNUMSUBTAB5"))
            F1.AggiungiRiga(NT.TR("FIELD"), "CAMPONUMERO5", FSceltaSuVGriglia.TipoRiga.CampiNumero, F1.RigaEditor("TABELLA"))
            F1.AggiungiRiga(NT.TR("GROUPING"), "CAMPOFUNZIONE5", FSceltaSuVGriglia.TipoRiga.FunzioniSQL, Nothing)

            ' Only keys present in the incoming JSON are loaded, so rows for missing keys keep
            ' their default values.
            Dim OSettaggi As Dictionary(Of String, Object) = Newtonsoft.Json.JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(StringaImpostazioni)
            If OSettaggi.ContainsKey("TAB") Then F1.Valore("TABELLA") = OSettaggi("TAB")
            If OSettaggi.ContainsKey("CDATE") Then F1.Valore("CAMPODATA") = OSettaggi("CDATE")
            If OSettaggi.ContainsKey("CSUBT") Then F1.Valore("CAMPOSOTTO") = OSettaggi("CSUBT")
            If OSettaggi.ContainsKey("CTEXT1") Then F1.Valore("CAMPOTESTO1") = OSettaggi("CTEXT1")
            If OSettaggi.ContainsKey("CTEXT2") Then F1.Valore("CAMPOTESTO2") = OSettaggi("CTEXT2")
            If OSettaggi.ContainsKey("CTEXT3") Then F1.Valore("CAMPOTESTO3") = OSettaggi("CTEXT3")
            If OSettaggi.ContainsKey("CTEXT4") Then F1.Valore("CAMPOTESTO4") = OSettaggi("CTEXT4")
            If OSettaggi.ContainsKey("CTEXT5") Then F1.Valore("CAMPOTESTO5") = OSettaggi("CTEXT5")
            If OSettaggi.ContainsKey("FSQL") Then F1.Valore("FILTROSQL") = OSettaggi("FSQL")

            If OSettaggi.ContainsKey("CNUM1") Then F1.Valore("CAMPONUMERO1") = OSettaggi("CNUM1")
            If OSettaggi.ContainsKey("CGROUP1") Then F1.Valore("CAMPOFUNZIONE1") = OSettaggi("CGROUP1")
            If OSettaggi.ContainsKey("CNUM2") Then F1.Valore("CAMPONUMERO2") = OSettaggi("CNUM2")
            If OSettaggi.ContainsKey("CGROUP2") Then F1.Valore("CAMPOFUNZIONE2") = OSettaggi("CGROUP2")
            If OSettaggi.ContainsKey("CNUM3") Then F1.Valore("CAMPONUMERO3") = OSettaggi("CNUM3")
            If OSettaggi.ContainsKey("CGROUP3") Then F1.Valore("CAMPOFUNZIONE3") = OSettaggi("CGROUP3")
            If OSettaggi.ContainsKey("CNUM4") Then F1.Valore("CAMPONUMERO4") = OSettaggi("CNUM4")
            If OSettaggi.ContainsKey("CGROUP4") Then F1.Valore("CAMPOFUNZIONE4") = OSettaggi("CGROUP4")
            If OSettaggi.ContainsKey("CNUM5") Then F1.Valore("CAMPONUMERO5") = OSettaggi("CNUM5")
            If OSettaggi.ContainsKey("CGROUP5") Then F1.Valore("CAMPOFUNZIONE5") = OSettaggi("CGROUP5")

            F1.ShowDialog()

            ' Closing with X discards every edit and returns the incoming string unchanged.
            If F1.ChiusoConX Then
                Return StringaImpostazioni
            Else
                ' Every key is written, even for empty rows, so settings saved here give the other
                ' members a value for each key they read.
                Return Newtonsoft.Json.JsonConvert.SerializeObject(New Dictionary(Of String, Object) From
                {
                    {"TAB", F1.Valore("TABELLA")},
                    {"CDATE", F1.Valore("CAMPODATA")},
                    {"CSUBT", F1.Valore("CAMPOSOTTO")},
                    {"FSQL", F1.Valore("FILTROSQL")},
                    {"CTEXT1", F1.Valore("CAMPOTESTO1")},
                    {"CTEXT2", F1.Valore("CAMPOTESTO2")},
                    {"CTEXT3", F1.Valore("CAMPOTESTO3")},
                    {"CTEXT4", F1.Valore("CAMPOTESTO4")},
                    {"CTEXT5", F1.Valore("CAMPOTESTO5")},
                    {"CNUM1", F1.Valore("CAMPONUMERO1")},
                    {"CGROUP1", F1.Valore("CAMPOFUNZIONE1")},
                    {"CNUM2", F1.Valore("CAMPONUMERO2")},
                    {"CGROUP2", F1.Valore("CAMPOFUNZIONE2")},
                    {"CNUM3", F1.Valore("CAMPONUMERO3")},
                    {"CGROUP3", F1.Valore("CAMPOFUNZIONE3")},
                    {"CNUM4", F1.Valore("CAMPONUMERO4")},
                    {"CGROUP4", F1.Valore("CAMPOFUNZIONE4")},
                    {"CNUM5", F1.Valore("CAMPONUMERO5")},
                    {"CGROUP5", F1.Valore("CAMPOFUNZIONE5")}
                            })
            End If

            End Using
        Catch ex As Exception
            ' Any failure, including malformed incoming JSON, is reported through the error object
            ' with code E343 and an empty return.
            errore.CodiceErrore = "E343"
            errore.MessaggioErrore = ex.Message
            Return ""
        End Try
    End Function

    Public Sub Aggiorna() Implements IReport.Aggiorna

    End Sub
End Class
