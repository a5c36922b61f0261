' Builds a report that sums up to five numeric fields of a configured table, grouped by a date
' field, and shows the totals in a grid with footer sums and as line series in a chart.
' Impostazioni edits the settings in a dialog that ControllaValori checks, and returns them as
' JSON with the keys TAB, CDATE, FSQL, CVAL1 to CVAL5, CSUBT and CCHECK. Settaggi must be assigned
' before ReportBase, because the ReportBase setter reads _Settaggi and TabellaDB to build the
' filter rows and grid columns, and it fills ListaValori. Process reads the filter rows and
' ListaValori to build the SQL, then binds the result to the grid and the chart.
' PremutoBottoneAzioni offers export only after Process has bound data.
Imports Newtonsoft.Json

Class CReportAD_STAB
    Implements IReport

    ''' <summary>
    ''' The hosting list form: its SimpleButton1 anchors the actions popup, and the text of its
    ''' Label1 is passed to the grid export.
    ''' </summary>
    Private _ElencoReport As CElencoReport = Nothing
    Public Property ElencoReport As CElencoReport Implements IReport.ElencoReport
        Get
            Return _ElencoReport
        End Get
        Set(value As CElencoReport)
            _ElencoReport = value
        End Set
    End Property

    Private _Settaggi As Newtonsoft.Json.Linq.JObject

    ''' <summary>
    ''' Field metadata for the TAB table, rebuilt on each non-null Settaggi assignment; its Campi
    ''' give the definitions used for grid columns and footer formats.
    ''' </summary>
    Private TabellaDB As CDati.CTabellaDB = Nothing

    Public Property Settaggi As Newtonsoft.Json.Linq.JObject Implements IReport.Settaggi
        Get
            Return _Settaggi
        End Get
        Set(value As Newtonsoft.Json.Linq.JObject)
            ' A Nothing value is ignored, so the previous settings and TabellaDB stay in place.
            If Not IsNothing(value) Then
                ' Valorizziamo la variabile _Settaggi con il valore
                _Settaggi = value

                TabellaDB = DB.CreaCTabellaDB(NT.Sistema, _Settaggi("TAB").ToString)
            End If
        End Set
    End Property

    Private _ReportBase As CReportBase = Nothing

    Public Property ReportBase As CReportBase Implements IReport.ReportBase
        Get
            Return _ReportBase
        End Get
        Set(value As CReportBase)
            ' From here the setter relies on _Settaggi and TabellaDB being set already, so
            ' Settaggi has to be assigned first.
            _ReportBase = value

            ' The grid is fixed-layout and read-only, and the footer is shown so that the Sum
            ' summaries on the value columns are visible.
            _ReportBase.CTabella1.VistaGriglia.OptionsView.ColumnAutoWidth = False

            _ReportBase.CTabella1.VistaGriglia.OptionsCustomization.AllowColumnMoving = False

            _ReportBase.CTabella1.VistaGriglia.OptionsBehavior.Editable = False

            _ReportBase.CTabella1.VistaGriglia.OptionsView.ShowFooter = True


            Dim RigaData As DevExpress.XtraVerticalGrid.Rows.BaseRow
            ' Date rows exist only when a date field is configured; Process reads them under the
            ' keys CHECKDATA, DADATA and ADATA.
            If _Settaggi("CDATE").ToString <> "" Then
                RigaData = _ReportBase.AggiungiRiga(CReportBase.TipoRiga.Titolo, NT.TR("DATE"), New String() {""}, Errore)

                If IsNothing(_ReportBase.AggiungiRiga(CReportBase.TipoRiga.Check, NT.TR("FILTERFORDATE"), New String() {"CHECKDATA"}, Errore, RigaData)) Then
                    FM.VisualizzaErrore(Errore.MessaggioErrore)

                    ' Returning at the first failed row skips every later filter row and all grid
                    ' columns for this assignment.
                    Exit Property
                End If

                If IsNothing(_ReportBase.AggiungiRiga(CReportBase.TipoRiga.Data, NT.TR("FROM"), New String() {"DADATA"}, Errore, RigaData)) Then
                    FM.VisualizzaErrore(Errore.MessaggioErrore)

                    Exit Property
                End If

                If IsNothing(_ReportBase.AggiungiRiga(CReportBase.TipoRiga.Data, NT.TR("TO2"), New String() {"ADATA"}, Errore, RigaData)) Then
                    FM.VisualizzaErrore(Errore.MessaggioErrore)

                    Exit Property
                End If
            End If
            Dim RigaFiltri As DevExpress.XtraVerticalGrid.Rows.BaseRow

            RigaFiltri = _ReportBase.AggiungiRiga(CReportBase.TipoRiga.Titolo, NT.TR("FILTERS"), New String() {""}, Errore)


            If CStr(_Settaggi("CSUBT")) <> "" And CStr(_Settaggi("TAB")) <> "" Then
                ' Added only when both CSUBT and TAB are set; Process reads the "SOTTOTAB" value
                ' as a ready-made SQL condition.
                If IsNothing(_ReportBase.AggiungiSottoTabella(New String() {"SOTTOTAB"}, _Settaggi("TAB").ToString, NT.NPAR(_Settaggi("CSUBT").ToString), Errore, RigaFiltri)) Then
                    FM.VisualizzaErrore(Errore.MessaggioErrore)

                    Exit Property
                End If
            End If

            If _Settaggi("CCHECK").ToString <> "" Then
                ' The check row is captioned with the label of the CCHECK field taken from the
                ' field definitions of the TAB table.
                Dim cCampoCheck = DB.CreaCCampo(NT.Sistema, _Settaggi("TAB").ToString, NT.NPAR(_Settaggi("CCHECK").ToString))

                If IsNothing(_ReportBase.AggiungiRiga(CReportBase.TipoRiga.Check, cCampoCheck.EtichettaCampo, New String() {"CCHECK"}, Errore, RigaFiltri)) Then
                    FM.VisualizzaErrore(Errore.MessaggioErrore)
                    Exit Property
                End If

            End If

            ' The result is not checked here; Process compares this row's value with the
            ' translated "ALLS" text to decide whether to filter by user.
            _ReportBase.AggiungiRiga(CReportBase.TipoRiga.Utenti, NT.TR("USER"), New String() {"UTENTE"}, Errore, RigaFiltri)
            If RigaFiltri.ChildRows.Count = 0 Then RigaFiltri.Visible = False


            ' The first column shows the date field, which is also the grouping key and the chart
            ' argument in Process.
            Dim c = DB.AggiungiColonnaGriglia(NT.Sistema, _ReportBase.CTabella1.VistaGriglia, _ReportBase.CTabella1, TabellaDB.Campi(NT.NPAR(_Settaggi("CDATE").ToString)), True, Errore, True)

            If IsNothing(c) Then
                FM.VisualizzaErrore(Errore.MessaggioErrore)

                Exit Property
            End If

            c.OptionsColumn.FixedWidth = True
            c.Width = 150

            Dim i As Integer


            ' Only non-empty CVAL1 to CVAL5 entries are used, in order; for example, with only
            ' CVAL1 and CVAL3 set, ListaValori gets two entries and the grid gets two value
            ' columns.
            For i = 1 To 5
                If _Settaggi("CVAL" & i.ToString).ToString <> "" Then
                    ListaValori.Add(NT.NPAR(_Settaggi("CVAL" & i.ToString).ToString))
                    c = DB.AggiungiColonnaGriglia(NT.Sistema, _ReportBase.CTabella1.VistaGriglia, _ReportBase.CTabella1, TabellaDB.Campi(ListaValori(ListaValori.Count - 1)), True, Errore, True)
                    If IsNothing(c) Then
                        FM.VisualizzaErrore(Errore.MessaggioErrore)

                        Exit Property
                    End If
                    ' The "so_" prefix matches the alias "sum(X) AS so_X" that Process writes, so
                    ' the column and its footer Sum bind to the summed value.
                    c.FieldName = "so_" & c.FieldName
                    c.OptionsColumn.FixedWidth = True
                    c.Width = 150
                    c.SummaryItem.SummaryType = DevExpress.Data.SummaryItemType.Sum
                    c.SummaryItem.FieldName = c.FieldName
                    ' Defaults to two decimals; a currency or decimal field whose parameters
                    ' contain ND uses it, so ND=3 gives "{0:n3}".
                    Dim formatto As String = "{0:n2}"
                    If (TabellaDB.Campi(ListaValori(ListaValori.Count - 1)).TipoCampo = CDati.TipoCampo.Valuta Or TabellaDB.Campi(ListaValori(ListaValori.Count - 1)).TipoCampo = CDati.TipoCampo.NumeroVirgola) AndAlso TabellaDB.Campi(ListaValori(ListaValori.Count - 1)).Parametri.ContainsKey("ND") Then formatto = "{0:n" & TabellaDB.Campi(ListaValori(ListaValori.Count - 1)).Parametri("ND").ToString & "}"
                    c.SummaryItem.DisplayFormat = formatto

                End If
            Next

        End Set
    End Property

    ''' <summary>
    ''' Field names of the value columns in settings order; the ReportBase setter fills it, and
    ''' Process uses it for the SELECT list and for one chart series per entry.
    ''' </summary>
    Private ListaValori As New List(Of String)

    Public Sub PremutoBottoneAzioni() Implements IReport.PremutoBottoneAzioni
        ' Export makes sense only once Process has bound a table to the grid.
        If IsNothing(_ReportBase.CTabella1.TabellaDati) Then
            FM.VisualizzaErrore(NT.TR("CALCREPORTFOREXPORT"))

            Exit Sub
        End If

        FM.ResettaPopMenu()
        ' The popup is reset and rebuilt on each press; its single entry carries the tag
        ' "ESPORTA", which PremoBottonePOP checks.
        AddHandler FM.AggiungiVocePopMenu(NT.TR("EXPORT"), New String() {"ESPORTA"}, My.Resources.Resources.export32, True).ItemClick, AddressOf PremoBottonePOP

        If FM.BottoniMenuPop.Count > 0 Then
            FM.PM.AddItems(FM.BottoniMenuPop.ToArray)

            ' The popup opens 5 pixels below the bottom edge of SimpleButton1, converted to screen
            ' coordinates.
            Dim p As Point = _ElencoReport.SimpleButton1.PointToScreen(New Point(0, _ElencoReport.SimpleButton1.Height + 5))

            FM.PM.ShowPopup(p)
        End If


    End Sub

    Public Sub PremoBottonePOP(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Implements IReport.PremoBottonePOP
        Try
            ' The item tag is read as an array whose first element is the action key given to
            ' AggiungiVocePopMenu.
            If e.Item.Tag(0) = "ESPORTA" Then

                If Not NT.EsportaGriglia(_ReportBase.CTabella1.Griglia, Errore, ElencoReport.Label1.Text) Then
                    FM.VisualizzaErrore(Errore.MessaggioErrore)

                    Exit Sub
                Else
                    FM.VisualizzaConferma(NT.TR("EXPORTDATACOMPLETE"))
                End If
            End If
        Catch ex As Exception
            FM.VisualizzaErrore(ex.Message)

            Exit Sub
        End Try
    End Sub

    Public Sub Process() Implements IReport.Process

        Try

            ' Closing and posting the active editor commits a value still being typed, so the
            ' Valore reads below see the latest filter entries.
            _ReportBase.VGridControl2.CloseEditor()
            _ReportBase.VGridControl2.PostEditor()

            Dim Utente As String = ""
            Dim L As String = ""
            Dim G As String = ""
            Dim F As String

            ' Utente stays empty for "all users"; otherwise the loop looks up the key whose
            ' display name equals the selected text, and the first match wins.
            If _ReportBase("UTENTE").Properties.Value <> NT.TR("ALLS") Then
                Dim ListaUtenti As New List(Of String)(NT.Sistema.ListaUtenti.Keys)
                For Each U As String In ListaUtenti
                    If NT.Sistema.ListaUtenti(U) = _ReportBase("UTENTE").Properties.Value Then
                        Utente = U

                        Exit For
                    End If
                Next
            End If

            Dim CampoData As String = ""

            CampoData = _Settaggi("CDATE").ToString

            ' The query is built in three parts: F holds SELECT and FROM, G the GROUP BY list, and
            ' L the conditions; each list item ends with a comma that is trimmed later.
            F = "SELECT " & CampoData & ","


            For Each CV As String In ListaValori
                F &= "sum(" & CV & ") AS so_" & CV & ","
            Next

            F = Mid(F, 1, Len(F) - 1) & " FROM " & _Settaggi("TAB").ToString & " "

            ' eli and arc are grouped because the conditions in L test them; uta is added only
            ' when a user is chosen, because only then is it tested.
            G = "GROUP BY " & CampoData & ",eli,arc,"

            If Utente <> "" Then
                G &= "uta,"
            End If

            L = " HAVING eli=0 and arc<9000 "

            If Utente <> "" Then
                ' Pipes on both sides match whole entries of a pipe-separated list: uta "A|BC"
                ' becomes "|A|BC|", which matches user "BC" but not user "B"; single quotes in the
                ' name are doubled.
                L &= "And '|' + uta + '|' LIKE '%|" & Replace(Utente, "'", "''") & "|%' "
            End If

            If _ReportBase.Valore("CHECKDATA") <> 0 Then
                Dim vDa As Object = _ReportBase.Valore("DADATA")
                If IsNothing(vDa) Then
                    FM.VisualizzaErrore(NT.TR("NOVALUETOPROCEED") & " (" + _ReportBase("DADATA").Properties.Caption + ")")

                    ' Exit Try stops before the query runs, so the grid and chart keep their
                    ' previous data.
                    Exit Try
                End If
                Dim DaData As Date = CType(vDa, Date)
                ' The start is set to midnight and the end to 23:59:59, so a range from 5 March
                ' 14:30 to 7 March covers all three whole days.
                DaData = New Date(DaData.Year, DaData.Month, DaData.Day, 0, 0, 0)

                Dim vA As Object = _ReportBase.Valore("ADATA")
                If IsNothing(vA) Then
                    FM.VisualizzaErrore(NT.TR("NOVALUETOPROCEED") & " (" + _ReportBase("ADATA").Properties.Caption + ")")

                    Exit Try
                End If
                Dim AData As Date = CType(vA, Date)
                AData = New Date(AData.Year, AData.Month, AData.Day, 23, 59, 59)

                ' Datevalue compares only the date part of the field, and null dates are excluded.
                ' Other databases have no Datevalue: they compare the stored value from 00:00:00 to
                ' 23:59:59, and BETWEEN leaves out null dates.
                If NT.Sistema.TipoDB = CDati.TipoDataBase.Access Then
                    L &= " AND isnull(" & CampoData & ")=false AND (Datevalue(" & CampoData & ") BETWEEN " & NT.NDATA(DaData) & " AND " & NT.NDATA(AData) & ")"
                Else
                    L &= " AND (" & CampoData & " BETWEEN " & NT.NDATA(DaData) & " AND " & NT.NDATA(AData) & ")"
                End If
            End If

            Dim TTS As String = _ReportBase.ValoreSottoTabella("SOTTOTAB")

            ' A non-empty sub-table condition is appended, and its gguid_ column is grouped so
            ' that the condition can refer to it.
            If TTS <> "" Then
                G &= "gguid_" & NT.NPAR(_Settaggi("CSUBT").ToString) & ","
                L &= " AND " & TTS & " "
            End If

            ' Once a check field is configured, it always filters: a ticked box keeps only
            ' non-zero rows, and an unticked box keeps only zero rows, never both.
            If _Settaggi("CCHECK").ToString <> "" Then
                G &= NT.NPAR(_Settaggi("CCHECK").ToString) & ","

                If _ReportBase.Valore("CCHECK") = 1 Then
                    L &= " AND " & NT.NPAR(_Settaggi("CCHECK").ToString) & "<>0 "
                Else
                    L &= " AND " & NT.NPAR(_Settaggi("CCHECK").ToString) & "=0 "
                End If
            End If

            ' Se abbiamo inserito una sql in output
            If _Settaggi("FSQL").ToString <> "" Then

                ' The columns named in the custom SQL filter are added to the grouping so that the
                ' condition can use them, and the whole expression is ANDed in brackets.
                Dim ListaCondizioni As List(Of String) = NT.EstraiListaCondizioni(_Settaggi("FSQL").ToString())
                For Each CND In ListaCondizioni
                    G &= CND & ","
                Next

                L &= " AND (" & _Settaggi("FSQL").ToString & ") "
            End If

            ' Access gets GROUP BY followed by HAVING. Other databases turn HAVING into WHERE
            ' placed before GROUP BY, for example "... FROM tab  WHERE eli=0 and arc<9000  GROUP
            ' BY dat,eli,arc ORDER BY dat".
            If NT.Sistema.TipoDB = CDati.TipoDataBase.Access Then
                F &= Mid(G, 1, Len(G) - 1) & L & " ORDER BY " & CampoData
            Else
                F &= Replace(L, "HAVING", "WHERE") & Mid(G, 1, Len(G) - 1) & " ORDER BY " & CampoData
            End If

            Dim dt As DataTable = NT.Sistema.Tabella(F)

            _ReportBase.CTabella1.TabellaDati = dt


            ' Series are rebuilt on each run: one line per value field, with its legend taken from
            ' the grid column caption, its values from the so_ alias and its argument from the
            ' date field.
            _ReportBase.ChartControl1.Series.Clear()

            For Each campoValore In ListaValori
                Dim SR As New DevExpress.XtraCharts.Series()
                SR.LegendText = _ReportBase.CTabella1.VistaGriglia.Columns("so_" + campoValore).Caption
                SR.ValueDataMembers(0) = "so_" + campoValore
                SR.Label.Visible = False
                SR.DataSource = dt

                Dim view As New DevExpress.XtraCharts.LineSeriesView()
                view.LineMarkerOptions.Visible = False
                SR.View = view

                SR.ValueScaleType = DevExpress.XtraCharts.ScaleType.Numerical
                SR.ArgumentDataMember = NT.NPAR(CampoData)
                SR.ArgumentScaleType = DevExpress.XtraCharts.ScaleType.DateTime
                _ReportBase.ChartControl1.Series.Add(SR)
            Next


        Catch ex As Exception
            FM.VisualizzaErrore(ex.Message)

            Exit Sub
        End Try

    End Sub

    Public Sub ControllaValori(F As FSceltaSuVGriglia) Implements IReport.ControllaValori
        ' Stops at the first missing item and sets ValoriControllati to False. The table, the date
        ' field and at least one of the five value fields are required.
        If F.Valore("TABELLA") = "" Then
            FM.VisualizzaErrore(NT.TR("NOVALUEOBTOPROCEED") & " (" + F.RigaValore("TABELLA").Properties.Caption + ")")
            F.ValoriControllati = False
            Exit Sub
        End If
        If F.Valore("CAMPODATA") = "" Then
            FM.VisualizzaErrore(NT.TR("NOVALUEOBTOPROCEED") & " (" + F.RigaValore("CAMPODATA").Properties.Caption + ")")
            F.ValoriControllati = False
            Exit Sub
        End If
        Dim okCampiValore As Boolean = False
        If F.Valore("CAMPOVALORE1") <> "" Then
            okCampiValore = True
        End If
        If F.Valore("CAMPOVALORE2") <> "" Then
            okCampiValore = True
        End If
        If F.Valore("CAMPOVALORE3") <> "" Then
            okCampiValore = True
        End If
        If F.Valore("CAMPOVALORE4") <> "" Then
            okCampiValore = True
        End If
        If F.Valore("CAMPOVALORE5") <> "" Then
            okCampiValore = True
        End If
        If okCampiValore = False Then
            FM.VisualizzaErrore("Occorre compilare almeno un campo valore")
            F.ValoriControllati = False
            Exit Sub
        End If
        F.ValoriControllati = True
    End Sub
    ''' <summary>
    ''' Opens the settings dialog pre-filled from the JSON and returns the new JSON. If the dialog
    ''' is closed with the X, the input comes back unchanged; on an exception, the error code is
    ''' E339 and the result is an empty string.
    ''' </summary>
    Public Function Impostazioni(StringaImpostazioni As String, ByRef errore As CPocketSell.CErrore) As String Implements IReport.Impostazioni

        errore.Reset()

        Try

            Using FImpostazioni As New FSceltaSuVGriglia()
            AddHandler FImpostazioni.ControllaValori, AddressOf ControllaValori
            FImpostazioni.Text = NT.TR("REPORTSETTING")

            FImpostazioni.AggiungiRiga(NT.TR("TABLE"), "TABELLA", FSceltaSuVGriglia.TipoRiga.ElencoTabelle, Nothing)
            FImpostazioni.AggiungiRiga(NT.TR("FIELDDATE"), "CAMPODATA", FSceltaSuVGriglia.TipoRiga.CampiData, FImpostazioni.RigaEditor("TABELLA"))
            FImpostazioni.AggiungiRiga(NT.TR("FIELDSUBTABLE"), "CAMPOSOTTO", FSceltaSuVGriglia.TipoRiga.CampiSottoTabella, FImpostazioni.RigaEditor("TABELLA"))
            FImpostazioni.AggiungiRiga(NT.TR("FIELDCONFIRM"), "CAMPOCONFERMA", FSceltaSuVGriglia.TipoRiga.CampiCheck, FImpostazioni.RigaEditor("TABELLA"))
            FImpostazioni.AggiungiRiga(NT.TR("FILTERSQL"), "FILTROSQL", FSceltaSuVGriglia.TipoRiga.Testo, Nothing)
            FImpostazioni.AggiungiRiga(NT.TR("SUMFIELD1"), "CAMPOVALORE1", FSceltaSuVGriglia.TipoRiga.CampiNumero, FImpostazioni.RigaEditor("TABELLA"))
            FImpostazioni.AggiungiRiga(NT.TR("SUMFIELD2"), "CAMPOVALORE2", FSceltaSuVGriglia.TipoRiga.CampiNumero, FImpostazioni.RigaEditor("TABELLA"))
            FImpostazioni.AggiungiRiga(NT.TR("SUMFIELD3"), "CAMPOVALORE3", FSceltaSuVGriglia.TipoRiga.CampiNumero, FImpostazioni.RigaEditor("TABELLA"))
            FImpostazioni.AggiungiRiga(NT.TR("SUMFIELD4"), "CAMPOVALORE4", FSceltaSuVGriglia.TipoRiga.CampiNumero, FImpostazioni.RigaEditor("TABELLA"))
            FImpostazioni.AggiungiRiga(NT.TR("SUMFIELD5"), "CAMPOVALORE5", FSceltaSuVGriglia.TipoRiga.CampiNumero, FImpostazioni.RigaEditor("TABELLA"))

            ' Ora impostiamo i valori
            Dim sSettaggi As Dictionary(Of String, Object) = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(StringaImpostazioni)

            If sSettaggi.ContainsKey("TAB") Then
                FImpostazioni.Valore("TABELLA") = sSettaggi("TAB")
            End If

            If sSettaggi.ContainsKey("CDATE") Then
                FImpostazioni.Valore("CAMPODATA") = sSettaggi("CDATE")
            End If

            If sSettaggi.ContainsKey("FSQL") Then
                FImpostazioni.Valore("FILTROSQL") = sSettaggi("FSQL")
            End If
            If sSettaggi.ContainsKey("CVAL1") Then
                FImpostazioni.Valore("CAMPOVALORE1") = sSettaggi("CVAL1")
            End If
            If sSettaggi.ContainsKey("CVAL2") Then
                FImpostazioni.Valore("CAMPOVALORE2") = sSettaggi("CVAL2")
            End If
            If sSettaggi.ContainsKey("CVAL3") Then
                FImpostazioni.Valore("CAMPOVALORE3") = sSettaggi("CVAL3")
            End If
            If sSettaggi.ContainsKey("CVAL4") Then
                FImpostazioni.Valore("CAMPOVALORE4") = sSettaggi("CVAL4")
            End If
            If sSettaggi.ContainsKey("CVAL5") Then
                FImpostazioni.Valore("CAMPOVALORE5") = sSettaggi("CVAL5")
            End If

            If sSettaggi.ContainsKey("CSUBT") Then
                FImpostazioni.Valore("CAMPOSOTTO") = sSettaggi("CSUBT")
            End If
            If sSettaggi.ContainsKey("CCHECK") Then
                FImpostazioni.Valore("CAMPOCONFERMA") = sSettaggi("CCHECK")
            End If

            FImpostazioni.ShowDialog()
            If FImpostazioni.ChiusoConX Then
                Return StringaImpostazioni
            End If

            ' The output always holds all ten keys, even when empty, so the Settaggi lookups in
            ' the other methods find every key.
            Dim Ris As New Dictionary(Of String, Object) From {{"TAB", FImpostazioni.Valore("TABELLA")}, {"CDATE", FImpostazioni.Valore("CAMPODATA")}, {"FSQL", FImpostazioni.Valore("FILTROSQL")}, {"CVAL1", FImpostazioni.Valore("CAMPOVALORE1")}, {"CVAL2", FImpostazioni.Valore("CAMPOVALORE2")}, {"CVAL3", FImpostazioni.Valore("CAMPOVALORE3")}, {"CVAL4", FImpostazioni.Valore("CAMPOVALORE4")}, {"CVAL5", FImpostazioni.Valore("CAMPOVALORE5")}, {"CSUBT", FImpostazioni.Valore("CAMPOSOTTO")}, {"CCHECK", FImpostazioni.Valore("CAMPOCONFERMA")}}

            Return JsonConvert.SerializeObject(Ris)
            End Using
        Catch ex As Exception
            errore.CodiceErrore = "E339"
            errore.MessaggioErrore = ex.Message

            Return ""
        End Try

    End Function

    ''' <summary>
    ''' Required by IReport; nothing is refreshed here.
    ''' </summary>
    Public Sub Aggiorna() Implements IReport.Aggiorna

    End Sub

End Class
