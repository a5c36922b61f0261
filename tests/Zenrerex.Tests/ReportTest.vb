' Builds reports and print templates the way the Options and print screens do, then runs them,
' reaching non-public handlers through Premi and answering modal windows with timers
' (RispondiDialogo, Rispondi). Every test starts from Ambiente.NuovoSistema, directly or through a
' helper. NuovaTabella and NuovaRiga make tables and records with the same MMain.DB calls the
' editors use, and Vendite adds four sales over two months. Report tests go DefinisciReport, then
' EseguiReport, then read the result grid. Template tests make a template in CElencoStampe, save
' it with SalvaStampa, print a record through CStampa.Stampa and inspect the returned TextControl.
Imports System.Reflection
Imports System.Windows.Forms
Imports Zenrerex

''' <summary>Reports defined in Options › Reports (CEditorReport) and run from the reports page (CElencoReport); print-template editor (CElencoStampe, CEditorStampa, CEditorEtichetta, FSQLStampa).</summary>
Public Class ReportTest
    ''' <summary>
    ''' Shared error holder; its MessaggioErrore is the failure text of each assert.
    ''' </summary>
    Private Errore As New CPocketSell.CErrore

    ''' <summary>A table with the given fields, as the table editor makes it.</summary>
    Private Sub NuovaTabella(S As CSistema, Nome As String, ParamArray Campi() As Object)
        If MMain.FM Is Nothing OrElse MMain.FM.IsDisposed Then MMain.FM = New FMain
        Assert.True(MMain.DB.CreaCategorie(S, Errore) AndAlso MMain.DB.CaricaCategorieUtenti(S, Errore), Errore.MessaggioErrore)
        Assert.True(MMain.DB.CreaTabella(Nome, S, Errore, False), Errore.MessaggioErrore)
        ' Campi alternates name and type, so each step of 2 reads a name at i and its type at i+1.
        For i = 0 To Campi.Length - 1 Step 2
            ' Each field's name serves also as its label.
            Assert.True(MMain.DB.SalvaCampo(New CDati.CCampo(CType(Campi(i + 1), CDati.TipoCampo), Nome, CStr(Campi(i)), CStr(Campi(i))), S, Errore, False, False, False), Errore.MessaggioErrore)
        Next
        MMain.DB.CaricaTabelleBase(S, Errore)
    End Sub

    ''' <summary>A card saved as the record card saves it; returns its gguid.</summary>
    Private Function NuovaRiga(S As CSistema, Tabella As String, ParamArray Valori() As Object) As String
        Dim D As New CDettaglioMobile With {.NomeTabella = Tabella, .GGUID = ""}
        ' Valori alternates field name and value.
        For i = 0 To Valori.Length - 1 Step 2
            D.ElencoCampi(Valori(i))(False) = Valori(i + 1)
        Next
        Assert.True(MMain.DB.SalvaDettaglio(S, D, Errore), Errore.MessaggioErrore)
        ' Read back after saving, since the card started with an empty GGUID.
        Return D.ElencoCampi("gguid")(False)
    End Function

    Private Sub Premi(Oggetto As Object, Metodo As String, ParamArray Argomenti() As Object)
        ' GetMethod looks only at non-public instance methods here; a wrong name leaves it
        ' Nothing, and Invoke then throws a NullReferenceException.
        Oggetto.GetType.GetMethod(Metodo, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Oggetto, Argomenti)
    End Sub

    ''' <summary>Options › Reports: AGGIUNGI, the type chosen in the grid, the settings given, Salva.</summary>
    Private Function DefinisciReport(Nome As String, Tipo As CDati.TipoReport, Corpo As String) As CEditorReport
        Dim ED As New CEditorReport
        Assert.True(ED.CaricaReport(Errore), Errore.MessaggioErrore)
        ' AGGIUNGI appends a row, so the new report is the last row of the grid's table.
        Premi(ED, "CTabella1_EventoBottonePremuto", Nothing, Nothing, "AGGIUNGI")
        Dim R = ED.CTabella1.TabellaDati.Rows(ED.CTabella1.TabellaDati.Rows.Count - 1)
        R("reportname") = Nome
        ' TipiReport pairs a stored value (element 0) with its TipoReport (element 1), and the
        ' stored value goes into treport.
        R("treport") = MMain.DB.TipiReport.First(Function(T) T(1) = Tipo)(0)
        R("ttipo_client") = MMain.DB.GeneraStringaCategorieClient(1)
        ' Visible to the current user's category, so the reports page lists the report for this
        ' user.
        R("tvisualizzabile") = MMain.DB.GeneraStringaCategorieUtenti(MMain.NT.Sistema, MMain.NT.Sistema.CategoriaUtente)
        R("reportbody") = Corpo
        Assert.True(ED.Salva(Errore), Errore.MessaggioErrore)
        Return ED
    End Function

    ''' <summary>The reports page: the menu item clicked, the filters given, Execute pressed.</summary>
    Private Function EseguiReport(Nome As String, Optional Da As Date? = Nothing, Optional A As Date? = Nothing) As CReportBase
        Dim P As New CElencoReport
        Assert.True(P.CaricaReport(Errore), Errore.MessaggioErrore)
        ' The report is found in the menu by its name; First fails the test if it is missing.
        Dim Voce = P.AccordionControl2.Elements.First(Function(V) V.Text = Nome)
        Premi(P, "PremoVoceMenu", Voce, EventArgs.Empty)
        ' PremoVoceMenu places a CReportBase in XtraTabPage2.
        Dim RB = P.XtraTabPage2.Controls.OfType(Of CReportBase).First
        ' The date filter is set only when Da is given; A must then be given too, or A.Value
        ' throws.
        If Da.HasValue Then
            RB.Valore("CHECKDATA") = True
            RB.Valore("DADATA") = Da.Value
            RB.Valore("ADATA") = A.Value
        End If
        ' SimpleButton2 runs the report into RB's grid.
        P.SimpleButton2.PerformClick()
        Return RB
    End Function

    ''' <summary>Report settings as the settings dialogs write them: every key present, the unused ones "".</summary>
    Private Function Corpo(ParamArray Valori() As String) As String
        Dim J As New Newtonsoft.Json.Linq.JObject
        ' Seven fixed keys plus CVAL, CTEXT, CNUM and CGROUP numbered 1 to 5 make 27 keys, all set
        ' to empty.
        For Each K In {"TAB", "STAB", "CDATE", "FSQL", "CSEARCH", "CCHECK", "CSUBT"}.Concat(Enumerable.Range(1, 5).SelectMany(Function(N) {"CVAL", "CTEXT", "CNUM", "CGROUP"}.Select(Function(X) X & N)))
            J(K) = ""
        Next
        ' Pairs override the empty values: Corpo("TAB", "vendite") gives TAB vendite and leaves
        ' the other 26 keys empty.
        For i = 0 To Valori.Length - 1 Step 2
            J(Valori(i)) = Valori(i + 1)
        Next
        Return J.ToString(Newtonsoft.Json.Formatting.None)
    End Function

    Private Sub Vendite(S As CSistema)
        NuovaTabella(S, "vendite", "data", CDati.TipoCampo.Data, "importo", CDati.TipoCampo.NumeroVirgola, "cliente", CDati.TipoCampo.Testo)
        ' Four sales: 10.5 and 4.5 to Rossi on the first day of a month, 2 to Bianchi at 18:00 on
        ' its last day, and 100 to Rossi in the next month.
        NuovaRiga(S, "vendite", "data", #3/1/2026#, "importo", 10.5, "cliente", "Rossi")
        NuovaRiga(S, "vendite", "data", #3/1/2026#, "importo", 4.5, "cliente", "Rossi")
        NuovaRiga(S, "vendite", "data", #3/31/2026 18:00#, "importo", 2, "cliente", "Bianchi")
        NuovaRiga(S, "vendite", "data", #4/2/2026#, "importo", 100, "cliente", "Rossi")
    End Sub

    Private Function Colonna(T As DataTable, Nome As String) As Object()
        ' One column's values in row order.
        Return T.Rows.Cast(Of DataRow).Select(Function(R) R(Nome)).ToArray
    End Function

    <Fact>
    Public Sub ReportSommaValori()
        Dim S = Ambiente.NuovoSistema()
        Vendite(S)
        DefinisciReport("Incassi", CDati.TipoReport.SommaValori, Corpo("TAB", "vendite", "CDATE", "data", "CVAL1", "importo"))
        ' Filtered on the first month, the two first-day sales sum to 15 and the evening sale on
        ' the last day still counts, so the end date covers the whole day.
        Dim T = EseguiReport("Incassi", #3/1/2026#, #3/31/2026#).CTabella1.TabellaDati
        Assert.Equal({15.0, 2.0}, Colonna(T, "so_importo").Select(Function(V) CDbl(V)))
        ' Unfiltered, there are three rows, one for each sale date.
        Assert.Equal(3, EseguiReport("Incassi").CTabella1.TabellaDati.Rows.Count)
    End Sub

    ''' <summary>The confirm box left unchecked lists the unconfirmed rows.</summary>
    <Fact>
    Public Sub ReportSommaValoriNonConfermati()
        Dim S = Ambiente.NuovoSistema()
        NuovaTabella(S, "ordini", "data", CDati.TipoCampo.Data, "importo", CDati.TipoCampo.NumeroVirgola, "confermato", CDati.TipoCampo.Check)
        NuovaRiga(S, "ordini", "data", #3/1/2026#, "importo", 10.5, "confermato", True)
        NuovaRiga(S, "ordini", "data", #3/2/2026#, "importo", 4.5, "confermato", False)
        ' CCHECK names the confirm field; with the box left unchecked, only the unconfirmed 4.5
        ' row is listed.
        DefinisciReport("Ordini", CDati.TipoReport.SommaValori, Corpo("TAB", "ordini", "CDATE", "data", "CVAL1", "importo", "CCHECK", "confermato"))
        Dim T = EseguiReport("Ordini").CTabella1.TabellaDati
        Assert.Equal({4.5}, Colonna(T, "so_importo").Select(Function(V) CDbl(V)))
    End Sub

    <Fact>
    Public Sub ReportValoriTabella()
        Dim S = Ambiente.NuovoSistema()
        Vendite(S)
        ' Grouped by cliente, counting importo, while FSQL importo<50 drops the 100 sale.
        DefinisciReport("Per cliente", CDati.TipoReport.ValoriTabella, Corpo("TAB", "vendite", "CDATE", "data", "CTEXT1", "cliente", "CNUM1", "importo", "CGROUP1", "COUNT", "FSQL", "importo<50"))
        Dim T = EseguiReport("Per cliente").CTabella1.TabellaDati
        ' Rossi counts 10.5 and 4.5, and Bianchi counts 2, in that order.
        Assert.Equal({"Rossi", "Bianchi"}, Colonna(T, "cliente"))
        Assert.Equal({2, 1}, Colonna(T, "COUNT_importo").Select(Function(V) CInt(V)))
        ' A range with no sales gives no rows.
        Assert.Equal(0, EseguiReport("Per cliente", #1/1/2025#, #1/31/2025#).CTabella1.TabellaDati.Rows.Count)
    End Sub

    <Fact>
    Public Sub ReportValoriSottoTabella()
        Dim S = Ambiente.NuovoSistema()
        Vendite(S)
        NuovaTabella(S, "righe", "articolo", CDati.TipoCampo.Testo, "qta", CDati.TipoCampo.NumeroIntero)
        ' Sale gguids ordered by importo: G(0) is the 2 sale, G(1) the 4.5 sale, G(2) the 10.5
        ' sale and G(3) the next-month 100 sale.
        Dim G = MMain.NT.Sistema.Tabella("SELECT gguid FROM vendite ORDER BY importo").Rows.Cast(Of DataRow).Select(Function(R) R(0).ToString).ToArray
        NuovaRiga(S, "righe", "gguidp", G(1), "articolo", "Viti", "qta", 3)
        NuovaRiga(S, "righe", "gguidp", G(2), "articolo", "Viti", "qta", 4)
        NuovaRiga(S, "righe", "gguidp", G(3), "articolo", "Dadi", "qta", 9)
        ' A line with no parent sale.
        NuovaRiga(S, "righe", "gguidp", "", "articolo", "Chiodi", "qta", 1)
        DefinisciReport("Articoli", CDati.TipoReport.ValoriSottoTabella, Corpo("TAB", "vendite", "STAB", "righe", "CDATE", "data", "CTEXT1", "articolo", "CNUM1", "qta", "CGROUP1", "SUM"))
        ' Over the first month only Viti remains, at 3 + 4 = 7; Dadi hangs on the sale outside the
        ' range, and Chiodi on no sale.
        Dim T = EseguiReport("Articoli", #3/1/2026#, #3/31/2026#).CTabella1.TabellaDati
        Assert.Equal({"Viti"}, Colonna(T, "articolo"))
        Assert.Equal({7.0}, Colonna(T, "SUM_qta").Select(Function(V) CDbl(V)))
    End Sub

    ''' <summary>A sub-table report's numeric column totals its values in the footer the report turns on.</summary>
    <Fact>
    Public Sub ReportValoriSottoTabellaTotaleNelPiede()
        Dim S = Ambiente.NuovoSistema()
        Vendite(S)
        NuovaTabella(S, "righe", "articolo", CDati.TipoCampo.Testo, "qta", CDati.TipoCampo.NumeroIntero)
        ' One line under whichever sale the query returns first.
        NuovaRiga(S, "righe", "gguidp", MMain.NT.Sistema.Tabella("SELECT gguid FROM vendite").Rows(0)(0).ToString, "articolo", "Viti", "qta", 3)
        DefinisciReport("Articoli", CDati.TipoReport.ValoriSottoTabella, Corpo("TAB", "vendite", "STAB", "righe", "CDATE", "data", "CTEXT1", "articolo", "CNUM1", "qta", "CGROUP1", "SUM"))
        Dim RB = EseguiReport("Articoli")
        ' The footer summary of SUM_qta must be a sum.
        Assert.Equal(DevExpress.Data.SummaryItemType.Sum, RB.CTabella1.VistaGriglia.Columns("SUM_qta").SummaryItem.SummaryType)
    End Sub
    ''' <summary>Answers the next file dialog as the user does: the name typed in its name box, then Save.</summary>
    Private Sub RispondiDialogo(Nome As String)
        ' The ticks run while the dialog's modal loop pumps messages.
        Dim T As New Timer With {.Interval = 200}
        AddHandler T.Tick, Sub()
                               ' The last visible modal form with an AcceptButton is taken as the
                               ' dialog, and its active control as the name box.
                               Dim F = Application.OpenForms.Cast(Of Form).LastOrDefault(Function(X) X.Modal AndAlso X.Visible AndAlso X.AcceptButton IsNot Nothing)
                               If F Is Nothing Then Return
                               T.Stop()
                               F.ActiveControl.Text = Nome
                               F.AcceptButton.PerformClick()
                           End Sub
        T.Start()
    End Sub

    <Fact>
    Public Sub ReportEsportatoComePacchetto()
        Dim S = Ambiente.NuovoSistema()
        Vendite(S)
        Dim ED = DefinisciReport("Incassi", CDati.TipoReport.SommaValori, Corpo("TAB", "vendite", "CDATE", "data", "CVAL1", "importo"))
        ' A unique temporary file name, typed into the save dialog.
        Dim Nome = Path.Combine(Path.GetTempPath, Guid.NewGuid.ToString("N") & ".txt")
        RispondiDialogo(Nome)
        ' ESPORTAREPORT opens the save dialog that the timer answers, then writes the package to
        ' that file.
        Premi(ED, "CTabella1_EventoBottonePremuto", Nothing, Nothing, "ESPORTAREPORT")
        Dim P = Newtonsoft.Json.Linq.JObject.Parse(File.ReadAllText(Nome))
        ' cvalues holds JSON as a string, so it is parsed a second time to read the report's
        ' columns.
        Dim R = Newtonsoft.Json.Linq.JObject.Parse(P("sync_box")(0)("cvalues").ToString)
        ' The package's first entry is the so_reports row, carrying the report's name and its type
        ' code.
        Assert.Equal({"so_reports", "Incassi", "3"}, {P("sync_box")(0)("tablename").ToString, R("reportname").ToString, R("reporttype").ToString})
    End Sub

    <Fact>
    Public Sub ReportEliminato()
        Dim S = Ambiente.NuovoSistema()
        Vendite(S)
        Dim ED = DefinisciReport("Incassi", CDati.TipoReport.SommaValori, Corpo("TAB", "vendite", "CDATE", "data", "CVAL1", "importo"))
        ' ELIMINA is pressed with the only report row focused; Salva then writes the delete,
        ' leaving so_reports empty.
        ED.CTabella1.VistaGriglia.FocusedRowHandle = 0
        Premi(ED, "CTabella1_EventoBottonePremuto", Nothing, Nothing, "ELIMINA")
        Assert.True(ED.Salva(Errore), Errore.MessaggioErrore)
        Assert.Equal(0, S.Tabella("SELECT * FROM so_reports").Rows.Count)
    End Sub

    ''' <summary>Delete pressed on an empty report list does nothing, and the list still takes a new report.</summary>
    <Fact>
    Public Sub EliminaSenzaReport()
        Ambiente.NuovoSistema()
        If MMain.FM Is Nothing OrElse MMain.FM.IsDisposed Then MMain.FM = New FMain
        Dim ED As New CEditorReport
        Assert.True(ED.CaricaReport(Errore), Errore.MessaggioErrore)
        ' With no rows, nothing is focused; ELIMINA has to return without error and leave the grid
        ' able to take AGGIUNGI.
        Premi(ED, "CTabella1_EventoBottonePremuto", Nothing, Nothing, "ELIMINA")
        Premi(ED, "CTabella1_EventoBottonePremuto", Nothing, Nothing, "AGGIUNGI")
        Assert.Equal(1, ED.CTabella1.VistaGriglia.RowCount)
    End Sub

    <Fact>
    Public Sub ReportScriptConAzione()
        Dim S = Ambiente.NuovoSistema()
        Vendite(S)
        ' Script body: REP1 builds filter row N and column nome, REP2 fills one row from the
        ' filter, REP3 is empty, and the action Svuota clears the rows.
        Dim Corpo = New Dictionary(Of String, Object) From {{"NAME", "Clienti"}, {"REP3", ""},
            {"REP1", "filtertable.addtextrow('N', 'Nome') reporttable.addtextcolumn('nome', 'Nome', 100, true)"},
            {"REP2", "reporttable.clearrows() local r = reporttable.adddatarow() r.setvalue('nome', filtertable.getvalue('N'))"},
            {"ACTIONS", {New Dictionary(Of String, String) From {{"NAME", "Svuota"}, {"REP", "reporttable.clearrows()"}}}}}
        ' The whole dictionary is serialized, passed through MMain.NT.CRIPTA and stored under BODY
        ' in the report's JSON.
        DefinisciReport("Clienti", CDati.TipoReport.Script, Newtonsoft.Json.JsonConvert.SerializeObject(New Dictionary(Of String, String) From {{"BODY", MMain.NT.CRIPTA(Newtonsoft.Json.JsonConvert.SerializeObject(Corpo), "")}}))
        Dim P As New CElencoReport
        Assert.True(P.CaricaReport(Errore), Errore.MessaggioErrore)
        Premi(P, "PremoVoceMenu", P.AccordionControl2.Elements.First(Function(V) V.Text = "Clienti"), EventArgs.Empty)
        ' A script report opens as a CReportScript, not a CReportBase.
        Dim RS = P.XtraTabPage2.Controls.OfType(Of CReportScript).First
        ' Filter N, the first editor row, is set to Rossi.
        RS.VGridControl1.Rows.OfType(Of DevExpress.XtraVerticalGrid.Rows.EditorRow).First.Properties.Value = "Rossi"
        P.SimpleButton2.PerformClick()
        ' T is kept so the action's effect is checked on this same table.
        Dim T As DataTable = RS.Griglia.DataSource
        Assert.Equal({"Rossi"}, Colonna(T, "nome"))
        ' SimpleButton1 puts the script's actions into MMain.FM.BottoniMenuPop, where Svuota is
        ' then found.
        P.SimpleButton1.PerformClick()
        Dim Azione = MMain.FM.BottoniMenuPop.First(Function(B) B.Caption = "Svuota")
        RS.PremoBottonePOP(Azione, New DevExpress.XtraBars.ItemClickEventArgs(Azione))
        Assert.Equal(0, T.Rows.Count)
    End Sub
    ''' <summary>Answers the next modal window of type F with what the user does in it.</summary>
    Private Sub Rispondi(Of F As Form)(Azione As Action(Of F))
        Dim T As New Timer With {.Interval = 200}
        AddHandler T.Tick, Sub()
                               ' The last visible modal form of type F is passed to Azione, and
                               ' the timer stops after that one answer.
                               Dim Finestra = Application.OpenForms.OfType(Of F).LastOrDefault(Function(X) X.Modal AndAlso X.Visible)
                               If Finestra Is Nothing Then Return
                               T.Stop()
                               Azione(Finestra)
                           End Sub
        T.Start()
    End Sub

    ' The super user's report designer opens on the report it is given, drawn as the preview draws it, and closes.
    <Fact>
    Public Sub ProgettistaReportMostraIlReport()
        Ambiente.NuovoSistema()
        If MMain.FM Is Nothing OrElse MMain.FM.IsDisposed Then MMain.FM = New FMain
        MMain.NT.SuperU = True
        Try
            Dim EL As New CElencoStampe
            ' Stays −1 unless the designer was answered, so a designer that never opens fails the
            ' test.
            Dim Pagine As Integer = -1
            Rispondi(Of Form)(Sub(F)
                                  ' One control in the designer's FlowLayoutPanels means one page
                                  ' drawn.
                                  Pagine = Ambiente.Discendenti(F).OfType(Of FlowLayoutPanel).Sum(Function(P) P.Controls.Count)
                                  F.Close()
                              End Sub)
            ' BarButtonItem9 opens the designer modally, and the answer runs inside this call.
            EL.BarButtonItem9.PerformClick()
            Assert.Equal(1, Pagine)
        Finally
            ' SuperU is put back even if an assert fails.
            MMain.NT.SuperU = False
        End Try
    End Sub

    <Fact>
    Public Sub CodiceBarreNelModello()
        Dim S = Ambiente.NuovoSistema()
        NuovaTabella(S, "clienti", "ragione", CDati.TipoCampo.Testo)
        Dim G = NuovaRiga(S, "clienti", "ragione", "ROSSI01")
        Dim EL As New CElencoStampe
        ' The editor is made by hand as the list makes it: a new template (empty GGUID) on clienti
        ' in a new tab page.
        Dim ED As New CEditorStampa With {.GGUID = "", .ElencoStampe = EL, .NomeTabellaPadre = "clienti", .NomeStampa = "Etichetta", .PaginaTAB = EL.ContenitoreTAB.TabPages.Add}
        ' One SQL row for the print, reading the printed record by [gguid].
        ED.StringheSQL.Add(New Dictionary(Of String, Object) From {{"id", 1}, {"tablename", "clienti"}, {"copy", 1}, {"stringasql", "SELECT * FROM clienti WHERE gguid='[gguid]'"}})
        ED.PaginaTAB.Controls.Add(ED)
        EL.ContenitoreTAB.SelectedTabPage = ED.PaginaTAB
        Dim Testo = ED.Blocchi.First(Function(B) B.TipoBlocco = CEditorStampa.TipoBlocco.Dettagli).Testo
        Rispondi(Of FCodiceBarre)(Sub(F)
                                      ' The barcode dialog is answered with a symbology and with
                                      ' table clienti and field ragione as the code's content,
                                      ' then OK.
                                      F.row.Properties.Value = DevExpress.XtraPrinting.BarCode.Native.BarCodeSymbology.Code128 - 1
                                      F.row11.Properties.Value = 1 : F.row12.Properties.Value = "clienti" : F.row13.Properties.Value = "ragione"
                                      F.SimpleButton4.PerformClick()
                                  End Sub)
        ' The INSBARCODE item carries the details band's text control, and the list's handler
        ' opens FCodiceBarre.
        Dim Voce = MMain.FM.AggiungiVocePopMenu("", {"INSBARCODE", Testo, Nothing}, Nothing, False)
        EL.PremoBottonePOP(Voce, New DevExpress.XtraBars.ItemClickEventArgs(Voce))
        ' The inserted image's name holds its settings as JSON, with the field under NC.
        Assert.Contains("""NC"":""ragione""", Testo.Images(0).Name)
        Assert.True(EL.SalvaStampa(ED, Errore), Errore.MessaggioErrore)
        Dim D As New CDettaglioMobile With {.NomeTabella = "clienti", .GGUID = G}
        D.ElencoCampi("gguid")(False) = G
        ' Printed for the saved record, the image is rebuilt from ragione, so its name no longer
        ' has BARCODE and it has a width.
        Dim TX = (New CStampa).Stampa(S, ED.GGUID, D, New Dictionary(Of String, Object), False, Errore, True)
        Assert.True(TX IsNot Nothing, Errore.MessaggioErrore)
        Dim Img = TX.Images.Cast(Of TXTextControl.Image).Single
        Assert.DoesNotContain("BARCODE", Img.Name)
        Assert.True(Img.Size.Width > 0)
    End Sub

    ''' <summary>Column widths of a template's table (menu LARGHEZZACOLONNA): a width cleared in the grid keeps its column, OK applies the others.</summary>
    <Fact>
    Public Sub LarghezzaColonnaSvuotata()
        Ambiente.NuovoSistema()
        Dim Testo As New TXTextControl.TextControl
        ' One row and two columns, with table id 10.
        Testo.Tables.Add(1, 2, 10)
        Dim T1 = Testo.Tables.GetItem(10)
        Using FT As New FCelleStampa
            FT.Tabella = T1
            FT.Colonna = T1.Columns.GetItem
            FT.Show()
            Dim Righe = CType(FT.Griglia.DataSource, DataTable)
            ' C1 is cleared and C2 is set to 50.
            Righe.Rows(0)("C1") = DBNull.Value
            Righe.Rows(0)("C2") = 50
            FT.SimpleButton4.PerformClick()
        End Using
        Dim Larghezze As New List(Of Integer)
        For Each C As TXTextControl.TableColumn In T1.Columns
            Larghezze.Add(C.Width)
        Next
        ' Column 1 keeps 1440, and column 2 gets 50 times the factor in the assertion, converted
        ' by CInt.
        Assert.Equal({1440, CInt(50 * 56.6925562674)}, Larghezze)
    End Sub

    ''' <summary>A right click on a template's text, then the item of the given verb in the menu that opens.</summary>
    Private Sub VoceDelMenu(Testo As TXTextControl.TextControl, Verbo As String)
        ' A right mouse-up at (5,5) opens the template's menu.
        Premi(Testo, "OnMouseUp", New MouseEventArgs(MouseButtons.Right, 1, 5, 5, 0))
        ' The popup is hidden, and the item is then clicked directly.
        MMain.FM.PM.Hide()
        ' The item is picked by the verb in Tag(0), and the last match in BM.Items is taken.
        MMain.FM.BM.Items.Cast(Of DevExpress.XtraBars.BarItem).Last(Function(B) TypeOf B.Tag Is Object() AndAlso B.Tag(0) = Verbo).PerformClick()
    End Sub

    ''' <summary>File › New print over "clienti" (rows ROSSI, VERDI), its table chosen in the list; returns the editor.</summary>
    Private Function NuovoDocumento(ByRef EL As CElencoStampe, ByRef G As String()) As CEditorStampa
        Dim S = Ambiente.NuovoSistema()
        ' EL and G go back ByRef: the list, and the gguids of ROSSI and VERDI in that order.
        EL = New CElencoStampe
        NuovaTabella(S, "clienti", "ragione", CDati.TipoCampo.Testo)
        G = {NuovaRiga(S, "clienti", "ragione", "ROSSI"), NuovaRiga(S, "clienti", "ragione", "VERDI")}
        Rispondi(Of FSceltaSuTabella)(Sub(F)
                                          F.RigaSelezionata = F.CTabella1.TabellaDati.Rows.Cast(Of DataRow).First(Function(R) R("tablename") = "clienti")
                                          F.SimpleButton4.PerformClick()
                                      End Sub)
        ' BarButtonItem1 starts a new print, and FSceltaSuTabella is answered with clienti.
        EL.BarButtonItem1.PerformClick()
        ' The new editor is the first control of the selected tab.
        Return CType(EL.ContenitoreTAB.SelectedTabPage.Controls(0), CEditorStampa)
    End Function

    ''' <summary>A field double-clicked in the list goes into the band last entered, whose right-click menu inserts
    ''' the page number and the date; the record printed shows its own value, the date and the page.</summary>
    <Fact>
    Public Sub CampoEMenuNellaFascia()
        Dim EL As CElencoStampe = Nothing, G As String() = Nothing
        Dim ED = NuovoDocumento(EL, G)
        Dim Fascia = Function(T As CEditorStampa.TipoBlocco) ED.Blocchi.First(Function(B) B.TipoBlocco = T).Testo
        ' Entering the details band makes it the band that the field list inserts into.
        Premi(Fascia(CEditorStampa.TipoBlocco.Dettagli), "OnEnter", EventArgs.Empty)
        Dim Elenco = CType(ED.CSelettoreCampo1.Griglia.DataSource, DataTable)
        ' EL is hosted on a shown form for the double click, and that form is disposed afterwards.
        Using F As New Form
            F.Controls.Add(EL) : F.Show()
            ' Focuses the field list's row for ragione.
            ED.CSelettoreCampo1.VistaGriglia.FocusedRowHandle = Elenco.Rows.IndexOf(Elenco.Select("campo2='ragione'")(0))
            Premi(ED.CSelettoreCampo1, "VistaGriglia_DoubleClick", Nothing, EventArgs.Empty)
        End Using
        ' The page number and the date go into the report-header band through its menu.
        VoceDelMenu(Fascia(CEditorStampa.TipoBlocco.InizioReport), "INSPAGCOR")
        VoceDelMenu(Fascia(CEditorStampa.TipoBlocco.InizioReport), "INSDATA")
        Assert.True(EL.SalvaStampa(ED, Errore), Errore.MessaggioErrore)
        Dim D As New CDettaglioMobile With {.NomeTabella = "clienti", .GGUID = G(1)}
        D.ElencoCampi("gguid")(False) = G(1)
        ' Printed for VERDI only.
        Dim TX = (New CStampa).Stampa(MMain.NT.Sistema, ED.GGUID, D, New Dictionary(Of String, Object), False, Errore, True)
        Assert.True(TX IsNot Nothing, Errore.MessaggioErrore)
        ' Page 1, today's short date and VERDI come in that order, and ROSSI must not appear.
        Assert.Contains("1" & FormatDateTime(Now, DateFormat.ShortDate) & "VERDI", TX.Text)
        Assert.DoesNotContain("ROSSI", TX.Text)
    End Sub

    ''' <summary>File › Print preview of a new template, its SQL the default one of a record, shows the first record.</summary>
    <Fact>
    Public Sub AnteprimaDiProvaColPrimoRecord()
        Dim EL As CElencoStampe = Nothing, G As String() = Nothing
        Dim ED = NuovoDocumento(EL, G)
        ' Field ragione goes into the details band; the preview runs the template's default SQL
        ' and shows the first record, ROSSI.
        Assert.True(EL.InserisciCampo(ED.Blocchi.First(Function(B) B.TipoBlocco = CEditorStampa.TipoBlocco.Dettagli).Testo, MMain.DB.CreaCTabellaDB(MMain.NT.Sistema, "clienti").Campi("ragione"), 1, Errore), Errore.MessaggioErrore)
        ' BarButtonItem10 opens the preview.
        EL.BarButtonItem10.PerformClick()
        Using P = Application.OpenForms.OfType(Of FAnteprimaStampa).Last
            Assert.Contains("ROSSI", P.Testo.Text)
        End Using
    End Sub

    ''' <summary>A label's current-date field, inserted from its right-click menu, prints as today's date.</summary>
    <Fact>
    Public Sub EtichettaConLaData()
        ' INSDATA is inserted before the field; printing replaces <D> with today's date.
        Dim T = StampaEtichette({"ROSSI"}, Sub(ED) VoceDelMenu(ED.Testo, "INSDATA"))
        Assert.Contains(FormatDateTime(Now, DateFormat.ShortDate), T.Text)
        Assert.DoesNotContain("<D>", T.Text)
    End Sub

    ''' <summary>A label template made with its button over a table, its SQL given every row, saved, printed from a record
    ''' as the list's print verb does (CAnagrafica.Azioni.vb) and shown in the preview; returns the preview's text.</summary>
    Private Function StampaEtichette(Valori As String(), Optional Imposta As Action(Of CEditorEtichetta) = Nothing) As TXTextControl.TextControl
        Dim S = Ambiente.NuovoSistema()
        NuovaTabella(S, "clienti", "ragione", CDati.TipoCampo.Testo)
        ' One record per value, with the gguids kept in order.
        Dim G = Valori.Select(Function(V) NuovaRiga(S, "clienti", "ragione", V)).ToArray
        Dim EL As New CElencoStampe
        Rispondi(Of FSceltaSuTabella)(Sub(F)
                                          F.RigaSelezionata = F.CTabella1.TabellaDati.Rows.Cast(Of DataRow).First(Function(R) R("tablename") = "clienti")
                                          F.SimpleButton4.PerformClick()
                                      End Sub)
        ' BarButtonItem13 makes a label template over the table chosen in FSceltaSuTabella.
        EL.BarButtonItem13.PerformClick()
        Dim ED = CType(EL.ContenitoreTAB.SelectedTabPage.Controls(0), CEditorEtichetta)
        ' The SQL reads every live row ordered by ragione, so all rows print whichever record
        ' starts the print.
        ED.StringheSQL(0)("stringasql") = "SELECT * FROM clienti WHERE eli=0 ORDER BY ragione"
        ED.StringheSQL(0)("copy") = 0
        ' Imposta runs before the field goes in, so layout changes and menu items come first.
        Imposta?.Invoke(ED)
        Assert.True(EL.InserisciCampo(ED.Testo, MMain.DB.CreaCTabellaDB(S, "clienti").Campi("ragione"), 1, Errore), Errore.MessaggioErrore)
        Assert.True(EL.SalvaStampa(ED, Errore), Errore.MessaggioErrore)
        Dim D As New CDettaglioMobile With {.NomeTabella = "clienti", .GGUID = G(0)}
        D.ElencoCampi("gguid")(False) = G(0)
        ' Printed from the first record, as the list's print verb does.
        Dim TX = (New CStampa).Stampa(S, ED.GGUID, D, New Dictionary(Of String, Object), False, Errore, True)
        Assert.True(TX IsNot Nothing, Errore.MessaggioErrore)
        Dim P As New FAnteprimaStampa With {.Dettaglio = D, .NomeTabella = D.NomeTabella}
        P.Show()
        ' The preview is given the printed control, and that same control is returned.
        P.Testo = TX
        Return P.Testo
    End Function

    ''' <summary>A4 with 100 mm labels holds two a page: three rows give three labels on two pages, in the template's margins.</summary>
    <Fact>
    Public Sub EtichettePerRiga()
        Dim T = StampaEtichette({"ROSSI", "VERDI", "BIANCHI"})
        ' Rows come back ordered by ragione, and the text is split on line feeds and form feeds
        ' (page breaks).
        Assert.Equal({"BIANCHI", "ROSSI", "VERDI"}, T.Text.Split({vbLf, ChrW(12)}, StringSplitOptions.RemoveEmptyEntries))
        ' Three 100 mm labels at two per page fill two pages, with the template's top margin of
        ' 10.
        Assert.Equal({2, 10}, {T.Pages, CInt(T.PageMargins.Top)})
    End Sub

    ''' <summary>A4 landscape holds four 60 mm labels across and one row: five rows take two pages.</summary>
    <Fact>
    Public Sub EtichetteInOrizzontale()
        ' Landscape with 60 mm labels gives four across and one row per page, so five labels need
        ' two pages.
        Dim T = StampaEtichette({"ANNA", "BICE", "CARLO", "DINO", "ELIO"}, Sub(ED)
                                                                              ED.InOrizzontale = True
                                                                              ED.LarghezzaEtichetta = 60
                                                                          End Sub)
        Assert.Equal(2, T.Pages)
    End Sub
End Class
