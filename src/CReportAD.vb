' Configures and runs a report that sums up to five numeric columns of a chosen table, grouped by
' a date column, and shows the result as a grid with footer totals and a line chart. Impostazioni
' edits the settings in a dialog and returns them as JSON with the keys TAB, CDATE, FSQL, CVAL1 to
' CVAL5, CSEARCH and CCHECK. The Settaggi setter takes that object as parsed JSON and builds the
' table descriptor. The ReportBase setter must come after it, because it reads _Settaggi and
' TabellaDB to build the filter rows, the grid columns and ListaValori. Process then reads the
' filters, builds a grouped query from ListaValori and binds the result to the grid and the chart,
' after which PremutoBottoneAzioni can offer export.
Imports TXTextControl.Textbox.ExtendedFormat
Imports TXTextControl
Imports TXTextControl.IO
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraGrid.Columns
Imports System.Dynamic


Class CReportAD
    Implements IReport
    Private _ElencoReport As CElencoReport = Nothing
    ''' <summary>
    ''' Report settings as parsed JSON, read by key throughout the class; Impostazioni writes all
    ''' ten keys, even empty ones, so each lookup finds a property.
    ''' </summary>
    Private _Settaggi As Newtonsoft.Json.Linq.JObject
    ''' <summary>
    ''' Field descriptors of the TAB table, used to build grid columns and to choose the decimals of
    ''' each footer total.
    ''' </summary>
    Private TabellaDB As CDati.CTabellaDB = Nothing
    Private _ReportBase As CReportBase = Nothing
    ''' <summary>
    ''' Column names of the non-empty CVAL1..CVAL5 settings, in that order; the ReportBase setter
    ''' appends to it and never clears it, and Process reads it for the SELECT list and the chart
    ''' series.
    ''' </summary>
    Private ListaValori As New List(Of String)
    Public Property ElencoReport As CElencoReport Implements IReport.ElencoReport
        Get
            Return _ElencoReport
        End Get
        Set(value As CElencoReport)
            _ElencoReport = value
        End Set
    End Property
    Public Property Settaggi As Newtonsoft.Json.Linq.JObject Implements IReport.Settaggi
        Get
            Return _Settaggi
        End Get
        Set(value As Newtonsoft.Json.Linq.JObject)
            ' Nothing is ignored, so the previous settings and TabellaDB stay in place.
            If IsNothing(value) Then Exit Property
            _Settaggi = value
            ' Rebuilt on every assignment from TAB; the ReportBase setter reads TabellaDB.Campi,
            ' so Settaggi has to be assigned first.
            TabellaDB = MMain.DB.CreaCTabellaDB(MMain.NT.Sistema, _Settaggi.Item("TAB").ToString)


        End Set
    End Property
    Public Property ReportBase As CReportBase Implements IReport.ReportBase
        Get
            Return _ReportBase
        End Get
        Set(value As CReportBase)
            _ReportBase = value
            ' Fixed column layout, a read-only grid and a visible footer, which the Sum summaries
            ' added below need.
            _ReportBase.CTabella1.VistaGriglia.OptionsView.ColumnAutoWidth = False
            _ReportBase.CTabella1.VistaGriglia.OptionsCustomization.AllowColumnMoving = False
            _ReportBase.CTabella1.VistaGriglia.OptionsBehavior.Editable = False
            _ReportBase.CTabella1.VistaGriglia.OptionsView.ShowFooter = True
            Dim r As DevExpress.XtraVerticalGrid.Rows.EditorRow

            Dim rt As DevExpress.XtraVerticalGrid.Rows.BaseRow
            'creazione filtri
            If _Settaggi.Item("CDATE").ToString <> "" Then
                ' The date group appears only when a date column is configured; Process reads its
                ' rows CHECKDATA, DADATA and ADATA by these names.
                rt = _ReportBase.AggiungiRiga(CReportBase.TipoRiga.Titolo, MMain.NT.TR("DATE"), {""}, Errore, Nothing)

                ' Each failed row shows its error and leaves the setter at once, so the rows and
                ' grid columns after it are not built.
                If IsNothing(_ReportBase.AggiungiRiga(CReportBase.TipoRiga.Check, MMain.NT.TR("FILTERFORDATE"), {"CHECKDATA"}, Errore, rt)) Then
                    MMain.FM.VisualizzaErrore(Errore.MessaggioErrore)
                    Exit Property
                End If

                If IsNothing(_ReportBase.AggiungiRiga(CReportBase.TipoRiga.Data, MMain.NT.TR("FROM"), {"DADATA"}, Errore, rt)) Then
                    MMain.FM.VisualizzaErrore(Errore.MessaggioErrore)
                    Exit Property
                End If

                If IsNothing(_ReportBase.AggiungiRiga(CReportBase.TipoRiga.Data, MMain.NT.TR("TO2"), {"ADATA"}, Errore, rt)) Then
                    MMain.FM.VisualizzaErrore(Errore.MessaggioErrore)
                    Exit Property
                End If
            End If
            ' The FILTERS title is always created; the search, check and user rows hang beneath
            ' it.
            rt = _ReportBase.AggiungiRiga(CReportBase.TipoRiga.Titolo, MMain.NT.TR("FILTERS"), {""}, Errore, Nothing)

            If _Settaggi.Item("CSEARCH").ToString <> "" Then
                ' The row label comes from the field definition of the configured search column,
                ' not from a translation.
                Dim cc = MMain.DB.CreaCCampo(MMain.NT.Sistema, _Settaggi.Item("TAB").ToString, MMain.NT.NPAR(_Settaggi.Item("CSEARCH").ToString))
                If IsNothing(_ReportBase.AggiungiRiga(CReportBase.TipoRiga.Testo, cc.EtichettaCampo, {"CAMPOCERCA"}, Errore, rt)) Then
                    MMain.FM.VisualizzaErrore(Errore.MessaggioErrore)
                    Exit Property
                End If
            End If

            If _Settaggi.Item("CCHECK").ToString <> "" Then
                Dim cc = MMain.DB.CreaCCampo(MMain.NT.Sistema, _Settaggi.Item("TAB").ToString, MMain.NT.NPAR(_Settaggi.Item("CCHECK").ToString))
                If IsNothing(_ReportBase.AggiungiRiga(CReportBase.TipoRiga.Check, cc.EtichettaCampo, {"CCHECK"}, Errore, rt)) Then
                    MMain.FM.VisualizzaErrore(Errore.MessaggioErrore)
                    Exit Property
                End If
            End If

            r = _ReportBase.AggiungiRiga(CReportBase.TipoRiga.Utenti, MMain.NT.TR("USER"), {"UTENTE"}, Errore, rt)
            ' Hides the FILTERS title when no row was attached beneath it.
            If rt.ChildRows.Count = 0 Then
                rt.Visible = False
            End If

            Dim gc As GridColumn
            ' The date column keeps its own field name, which matches the plain date column
            ' selected first in Process.
            gc = MMain.DB.AggiungiColonnaGriglia(MMain.NT.Sistema, _ReportBase.CTabella1.VistaGriglia, _ReportBase.CTabella1, TabellaDB.Campi(MMain.NT.NPAR(_Settaggi.Item("CDATE").ToString)), True, Errore, True)

            If IsNothing(gc) Then
                MMain.FM.VisualizzaErrore(Errore.MessaggioErrore)
                Exit Property
            End If
            gc.OptionsColumn.FixedWidth = True
            gc.Width = 150
            ' Walks CVAL1..CVAL5 and skips empty ones: with CVAL1 empty and CVAL2 and CVAL4 set,
            ' ListaValori holds two names and two summed columns are added.
            For i = 1 To 5
                If _Settaggi.Item("CVAL" & i.ToString).ToString <> "" Then
                    ListaValori.Add(MMain.NT.NPAR(_Settaggi.Item("CVAL" & i.ToString).ToString))
                    gc = MMain.DB.AggiungiColonnaGriglia(MMain.NT.Sistema, _ReportBase.CTabella1.VistaGriglia, _ReportBase.CTabella1, TabellaDB.Campi(ListaValori(ListaValori.Count - 1)), True, Errore, True)
                    If IsNothing(gc) Then
                        MMain.FM.VisualizzaErrore(Errore.MessaggioErrore)
                        Exit Property
                    End If
                    ' The so_ prefix matches the alias "sum(x) AS so_x" built in Process, so the
                    ' column binds to the summed value.
                    gc.FieldName = "so_" & gc.FieldName
                    gc.OptionsColumn.FixedWidth = True
                    gc.Width = 150

                    ' A footer total over the same prefixed field.
                    gc.SummaryItem.SummaryType = DevExpress.Data.SummaryItemType.Sum
                    gc.SummaryItem.FieldName = gc.FieldName
                    ' Two decimals by default; a Valuta or NumeroVirgola field with an ND
                    ' parameter uses it, so ND = 3 gives "{0:n3}".
                    Dim dps = "{0:n2}"
                    If (TabellaDB.Campi(ListaValori(ListaValori.Count - 1)).TipoCampo = CDati.TipoCampo.Valuta Or TabellaDB.Campi(ListaValori(ListaValori.Count - 1)).TipoCampo = CDati.TipoCampo.NumeroVirgola) AndAlso TabellaDB.Campi(ListaValori(ListaValori.Count - 1)).Parametri.ContainsKey("ND") Then
                        dps = "{0:n" & TabellaDB.Campi(ListaValori(ListaValori.Count - 1)).Parametri("ND").ToString & "}"
                    End If
                    gc.SummaryItem.DisplayFormat = dps
                End If
            Next
        End Set

    End Property

    ''' <summary>
    ''' Offers export only after Process has filled TabellaDati. The popup menu is reset, gets one
    ''' item tagged ESPORTA that is wired to PremoBottonePOP, and opens 5 pixels below the bottom
    ''' edge of SimpleButton1.
    ''' </summary>
    Public Sub PremutoBottoneAzioni() Implements IReport.PremutoBottoneAzioni
        If IsNothing(_ReportBase.CTabella1.TabellaDati) Then
            MMain.FM.VisualizzaErrore(MMain.NT.TR("CALCREPORTFOREXPORT"))
            Exit Sub
        End If


        Dim bs As DevExpress.XtraBars.BarButtonItem
        MMain.FM.ResettaPopMenu()
        bs = MMain.FM.AggiungiVocePopMenu(MMain.NT.TR("EXPORT"), {"ESPORTA"}, My.Resources.Resources.export32, True)
        AddHandler bs.ItemClick, AddressOf PremoBottonePOP
        If MMain.FM.BottoniMenuPop.Count > 0 Then
            MMain.FM.PM.AddItems(MMain.FM.BottoniMenuPop.ToArray)
            Dim pos As Point = _ElencoReport.SimpleButton1.PointToScreen(New Point(0, _ElencoReport.SimpleButton1.Height + 5))
            MMain.FM.PM.ShowPopup(pos)
        End If

    End Sub
    ''' <summary>
    ''' Dispatches on the first tag element; the export uses the text of Label1, and both failure
    ''' and success are reported in a message.
    ''' </summary>
    Public Sub PremoBottonePOP(sender As System.Object, e As DevExpress.XtraBars.ItemClickEventArgs) Implements IReport.PremoBottonePOP
        Try
            If e.Item.Tag(0) = "ESPORTA" Then
                If Not MMain.NT.EsportaGriglia(_ReportBase.CTabella1.Griglia, Errore, ElencoReport.Label1.Text) Then
                    MMain.FM.VisualizzaErrore(Errore.MessaggioErrore)
                Else
                    MMain.FM.VisualizzaConferma(MMain.NT.TR("EXPORTDATACOMPLETE"))
                End If
            End If
        Catch ex As Exception
            MMain.FM.VisualizzaErrore(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Builds and runs the query from the current filters, then rebinds the grid and rebuilds the
    ''' chart; any exception is shown as a message.
    ''' </summary>
    Public Sub Process() Implements IReport.Process
        Try
            ' Commits a value still being edited in the filter grid, so the Valore reads below see
            ' it.
            _ReportBase.VGridControl2.CloseEditor()
            _ReportBase.VGridControl2.PostEditor()
            Dim codUten = ""
            ' Matches the shown user name back to its key in ListaUtenti; the ALLS choice, or a
            ' name with no match, leaves codUten empty and applies no user filter.
            If _ReportBase("UTENTE").Properties.Value <> MMain.NT.TR("ALLS") Then
                Dim lu As New List(Of String)(MMain.NT.Sistema.ListaUtenti.Keys)
                For Each k As String In lu
                    If MMain.NT.Sistema.ListaUtenti(k) = _ReportBase("UTENTE").Properties.Value Then
                        codUten = k
                        Exit For
                    End If
                Next
            End If

            Dim Query As String = ""
            Dim grp As String = ""
            Dim flt As String = ""
            Dim cd As String = _Settaggi.Item("CDATE").ToString
            ' With cd = "data" and ListaValori = {"imp","qta"}, this gives "SELECT data,sum(imp)
            ' AS so_imp,sum(qta) AS so_qta," before the last comma is cut.
            Query = "SELECT " & cd & ","
            For Each cv As String In ListaValori
                Query &= "sum(" & cv & ") AS so_" & cv & ","
            Next
            ' Drops the trailing comma left by the loop, or the one after the date column when no
            ' value column exists.
            Query = Mid(Query, 1, Len(Query) - 1) & " FROM " & _Settaggi.Item("TAB").ToString & " "
            ' Every column tested in flt is also added to grp, because in the Access form the
            ' conditions stand in HAVING; grp always ends with a comma, which is cut at the end.
            grp = "GROUP BY " & cd & ",eli,arc," 'campi tabella che devono essere in group
            If codUten <> "" Then
                grp &= "uta,"
            End If
            ' flt starts as a HAVING clause; for databases other than Access it is later turned
            ' into WHERE and placed before GROUP BY.
            flt = " HAVING eli=0 AND arc<9000 " 'campi tabella che devono essere in where
            If codUten <> "" Then
                ' The pipes around uta make the code match only as a whole item: uta "A|B" becomes
                ' "|A|B|", which matches code B but not code "A|".
                flt &= "And '|' + uta + '|' LIKE '%|" & codUten & "|%' "
            End If

            ' A non-zero CHECKDATA turns on the date range, and a missing bound stops the run with
            ' a message naming that row's caption.
            If _ReportBase.Valore("CHECKDATA") <> 0 Then
                Dim d = _ReportBase.Valore("DADATA")
                If IsNothing(d) Then
                    MMain.FM.VisualizzaErrore(MMain.NT.TR("NOVALUETOPROCEED") & " (" & _ReportBase("DADATA").Properties.Caption & ")")
                    Exit Sub
                End If
                Dim da As Date = d
                ' The range covers whole days: the start is moved to 00:00:00 and the end, below,
                ' to 23:59:59.
                da = New Date(da.Year, da.Month, da.Day, 0, 0, 0)

                d = _ReportBase.Valore("ADATA")
                If IsNothing(d) Then
                    MMain.FM.VisualizzaErrore(MMain.NT.TR("NOVALUETOPROCEED") & " (" & _ReportBase("ADATA").Properties.Caption & ")")
                    Exit Sub
                End If
                Dim a As Date = d
                a = New Date(a.Year, a.Month, a.Day, 23, 59, 59)

                ' Rows with a null date are excluded, and Datevalue drops the time part before the
                ' range test. Other databases have no Datevalue: they compare the stored value from
                ' 00:00:00 to 23:59:59, and BETWEEN leaves out null dates.
                If MMain.NT.Sistema.TipoDB = CDati.TipoDataBase.Access Then
                    flt &= " AND isnull(" & cd & ")=false AND (Datevalue(" & cd & ") BETWEEN " & MMain.NT.NDATA(da) & " AND " & MMain.NT.NDATA(a) & ")"
                Else
                    flt &= " AND (" & cd & " BETWEEN " & MMain.NT.NDATA(da) & " AND " & MMain.NT.NDATA(a) & ")"
                End If
            End If

            If _Settaggi.Item("CSEARCH").ToString <> "" Then
                Dim v As String = _ReportBase.Valore("CAMPOCERCA")
                If v <> "" Then
                    grp &= MMain.NT.NPAR(_Settaggi.Item("CSEARCH").ToString) & ","
                    ' The search column joins the grouping, and doubling the quotes keeps the text
                    ' inside the literal, so O'Neil becomes O''Neil.
                    flt &= " AND " & MMain.NT.NPAR(_Settaggi.Item("CSEARCH").ToString) & " LIKE '%" & Replace(v, "'", "''") & "%' "
                End If
            End If
            If _Settaggi.Item("CCHECK").ToString <> "" Then
                grp &= MMain.NT.NPAR(_Settaggi.Item("CCHECK").ToString) & ","
                ' Once CCHECK is configured, the filter is always applied: ticked selects non-zero
                ' rows, unticked selects rows equal to 0.
                If _ReportBase.Valore("CCHECK") = 1 Then
                    flt &= " AND " & MMain.NT.NPAR(_Settaggi.Item("CCHECK").ToString) & "<>0 "
                Else
                    flt &= " AND " & MMain.NT.NPAR(_Settaggi.Item("CCHECK").ToString) & "=0 "
                End If
            End If
            'filtro applicazione
            If _Settaggi.Item("FSQL").ToString <> "" Then
                ' Columns named in the application filter are grouped so the condition is valid in
                ' HAVING; the parentheses keep an OR inside it from mixing with the ANDs before
                ' it.
                Dim lc = MMain.NT.EstraiListaCondizioni(_Settaggi.Item("FSQL").ToString)
                For Each c As String In lc
                    grp &= c & ","
                Next
                flt &= " AND (" & _Settaggi.Item("FSQL").ToString & ") "
            End If
            ' Access gets "FROM t GROUP BY data,eli,arc HAVING eli=0 AND arc<9000 ORDER BY data";
            ' the others get "FROM t  WHERE eli=0 AND arc<9000 GROUP BY data,eli,arc ORDER BY
            ' data".
            If MMain.NT.Sistema.TipoDB = CDati.TipoDataBase.Access Then
                Query &= Mid(grp, 1, Len(grp) - 1) & flt & " ORDER BY " & cd
            Else
                Query &= Replace(flt, "HAVING", "WHERE") & Mid(grp, 1, Len(grp) - 1) & " ORDER BY " & cd
            End If
            Dim res As DataTable = MMain.NT.Sistema.Tabella(Query)
            _ReportBase.CTabella1.TabellaDati = res
            ' The series are rebuilt on each run: one line per value column, with the date column
            ' as the argument and the legend taken from the grid caption.
            _ReportBase.ChartControl1.Series.Clear()

            For Each cv As String In ListaValori
                Dim csr As New DevExpress.XtraCharts.Series
                csr.LegendText = _ReportBase.CTabella1.VistaGriglia.Columns("so_" & cv).Caption
                csr.ValueDataMembers(0) = "so_" & cv
                csr.Label.Visible = False
                csr.DataSource = res
                Dim sv As New DevExpress.XtraCharts.LineSeriesView
                sv.LineMarkerOptions.Visible = False
                csr.View = sv
                csr.ValueScaleType = DevExpress.XtraCharts.ScaleType.Numerical
                csr.ArgumentDataMember = MMain.NT.NPAR(cd)
                csr.ArgumentScaleType = DevExpress.XtraCharts.ScaleType.DateTime
                _ReportBase.ChartControl1.Series.Add(csr)
            Next
        Catch ex As Exception
            MMain.FM.VisualizzaErrore(ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Validation handler for the settings dialog: it needs a table, a date field and at least one
    ''' value field, sets ValoriControllati to False and stops at the first failure, and sets it to
    ''' True only when every check passes.
    ''' </summary>
    Public Sub ControllaValori(ByVal F As FSceltaSuVGriglia) Implements IReport.ControllaValori
        If F.Valore("TABELLA") = "" Then
            MMain.FM.VisualizzaErrore(MMain.NT.TR("NOVALUEOBTOPROCEED") & " (" & F.RigaValore("TABELLA").Properties.Caption & ")")
            F.ValoriControllati = False
            Exit Sub
        End If


        If F.Valore("CAMPODATA") = "" Then
            MMain.FM.VisualizzaErrore(MMain.NT.TR("NOVALUEOBTOPROCEED") & " (" & F.RigaValore("CAMPODATA").Properties.Caption & ")")
            F.ValoriControllati = False
            Exit Sub
        End If
        Dim v As Boolean = False

        If F.Valore("CAMPOVALORE1") <> "" Then
            v = True
        End If
        If F.Valore("CAMPOVALORE2") <> "" Then
            v = True
        End If
        If F.Valore("CAMPOVALORE3") <> "" Then
            v = True
        End If
        If F.Valore("CAMPOVALORE4") <> "" Then
            v = True
        End If
        If F.Valore("CAMPOVALORE5") <> "" Then
            v = True
        End If

        If Not v Then
            MMain.FM.VisualizzaErrore("Occorre compilare almeno un campo valore")
            F.ValoriControllati = False
            Exit Sub
        End If

        F.ValoriControllati = True

    End Sub


    ''' <summary>
    ''' Opens the settings dialog filled from the JSON string. It returns the input unchanged when
    ''' the dialog is closed with X and new JSON otherwise; on an exception it sets code E338 and
    ''' returns an empty string.
    ''' </summary>
    Public Function Impostazioni(StringaImpostazioni As String, ByRef errore As CPocketSell.CErrore) As String Implements IReport.Impostazioni
        errore.Reset()
        Dim ris As String
        Try

            Using F As New FSceltaSuVGriglia
            AddHandler F.ControllaValori, AddressOf ControllaValori
            F.Text = MMain.NT.TR("REPORTSETTING")
            F.AggiungiRiga(MMain.NT.TR("TABLE"), "TABELLA", FSceltaSuVGriglia.TipoRiga.ElencoTabelle, Nothing)

            F.AggiungiRiga(MMain.NT.TR("FIELDDATE"), "CAMPODATA", FSceltaSuVGriglia.TipoRiga.CampiData, F.RigaEditor("TABELLA"))
            F.AggiungiRiga(MMain.NT.TR("FIELDSEARCH"), "CAMPORICERCA", FSceltaSuVGriglia.TipoRiga.CampiTesto, F.RigaEditor("TABELLA"))
            F.AggiungiRiga(MMain.NT.TR("FIELDCONFIRM"), "CAMPOCONFERMA", FSceltaSuVGriglia.TipoRiga.CampiCheck, F.RigaEditor("TABELLA"))
            F.AggiungiRiga(MMain.NT.TR("FILTERSQL"), "FILTROSQL", FSceltaSuVGriglia.TipoRiga.Testo, Nothing)
            F.AggiungiRiga(MMain.NT.TR("SUMFIELD1"), "CAMPOVALORE1", FSceltaSuVGriglia.TipoRiga.CampiNumero, F.RigaEditor("TABELLA"))
            F.AggiungiRiga(MMain.NT.TR("SUMFIELD2"), "CAMPOVALORE2", FSceltaSuVGriglia.TipoRiga.CampiNumero, F.RigaEditor("TABELLA"))
            F.AggiungiRiga(MMain.NT.TR("SUMFIELD3"), "CAMPOVALORE3", FSceltaSuVGriglia.TipoRiga.CampiNumero, F.RigaEditor("TABELLA"))
            F.AggiungiRiga(MMain.NT.TR("SUMFIELD4"), "CAMPOVALORE4", FSceltaSuVGriglia.TipoRiga.CampiNumero, F.RigaEditor("TABELLA"))
            F.AggiungiRiga(MMain.NT.TR("SUMFIELD5"), "CAMPOVALORE5", FSceltaSuVGriglia.TipoRiga.CampiNumero, F.RigaEditor("TABELLA"))

            ' A JSON null gives Nothing, which is replaced by an empty dictionary, so every key
            ' check fails and the dialog opens blank.
            Dim comodo As Dictionary(Of String, Object) = Newtonsoft.Json.JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(StringaImpostazioni)
            If IsNothing(comodo) Then comodo = New Dictionary(Of String, Object)
            If comodo.ContainsKey("TAB") Then
                F.Valore("TABELLA") = comodo("TAB")
            End If
            If comodo.ContainsKey("CDATE") Then
                F.Valore("CAMPODATA") = comodo("CDATE")
            End If
            If comodo.ContainsKey("FSQL") Then
                F.Valore("FILTROSQL") = comodo("FSQL")
            End If
            If comodo.ContainsKey("CVAL1") Then
                F.Valore("CAMPOVALORE1") = comodo("CVAL1")
            End If
            If comodo.ContainsKey("CVAL2") Then
                F.Valore("CAMPOVALORE2") = comodo("CVAL2")
            End If
            If comodo.ContainsKey("CVAL3") Then
                F.Valore("CAMPOVALORE3") = comodo("CVAL3")
            End If
            If comodo.ContainsKey("CVAL4") Then
                F.Valore("CAMPOVALORE4") = comodo("CVAL4")
            End If
            If comodo.ContainsKey("CVAL5") Then
                F.Valore("CAMPOVALORE5") = comodo("CVAL5")
            End If
            If comodo.ContainsKey("CSEARCH") Then
                F.Valore("CAMPORICERCA") = comodo("CSEARCH")
            End If
            If comodo.ContainsKey("CCHECK") Then
                F.Valore("CAMPOCONFERMA") = comodo("CCHECK")
            End If
            F.ShowDialog()
            ' Closing with X keeps the stored settings as they were.
            If F.ChiusoConX Then
                Return StringaImpostazioni
            End If

            ' All ten keys are written even when empty, using the key names that the Settaggi and
            ' ReportBase readers expect.
            Dim c As New Dictionary(Of String, Object)
            c.Add("TAB", F.Valore("TABELLA"))
            c.Add("CDATE", F.Valore("CAMPODATA"))
            c.Add("FSQL", F.Valore("FILTROSQL"))
            c.Add("CVAL1", F.Valore("CAMPOVALORE1"))
            c.Add("CVAL2", F.Valore("CAMPOVALORE2"))
            c.Add("CVAL3", F.Valore("CAMPOVALORE3"))
            c.Add("CVAL4", F.Valore("CAMPOVALORE4"))
            c.Add("CVAL5", F.Valore("CAMPOVALORE5"))
            c.Add("CSEARCH", F.Valore("CAMPORICERCA"))
            c.Add("CCHECK", F.Valore("CAMPOCONFERMA"))

            ris = Newtonsoft.Json.JsonConvert.SerializeObject(c)

            End Using
        Catch ex As Exception
            errore.CodiceErrore = "E338"
            errore.MessaggioErrore = ex.Message
            ris = ""
        End Try
        Return ris

    End Function

    ''' <summary>
    ''' Required by IReport; it does nothing for this report.
    ''' </summary>
    Public Sub Aggiorna() Implements IReport.Aggiorna

    End Sub
End Class
