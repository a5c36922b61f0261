' Handles three hyperlink-cell clicks on FTabella. Each one opens a modal dialog, fills it from
' the form's current settings and, when the user confirms, rewrites those settings in place. The
' mobile-filter and additional-table handlers build an in-memory DataTable for FSceltaSuTabella.
' Entries already held in FiltriMobile or TabelleAggiuntive come first and are ticked, and every
' other field or table read from so_fields or so_tables follows unticked. On confirm the stored
' collection is cleared and refilled from the ticked, non-deleted grid rows. The
' suspended-documents link passes DocumentiInSospeso to FDocumentiSospeso and rebuilds it from
' that dialog's rows as dictionaries.
Imports Zenrerex.CDati
Imports CDocumenti
Imports CTabelle
Imports DevExpress.Utils
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraLayout
Imports DevExpress.XtraReports.UI
Imports DevExpress.XtraTreeList.Nodes
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

Imports Zenrerex.Toolbox


Partial Friend Class FTabella
    Inherits DevExpress.XtraEditors.XtraForm


    ''' <summary>
    ''' Lets the user choose which fields of the current table act as mobile filters, whether each
    ''' is searchable and how it sorts. The result is stored back into FiltriMobile as one JObject
    ''' per ticked field.
    ''' </summary>
    Private Sub RepositoryItemHyperLinkEdit2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RepositoryItemHyperLinkEdit2.Click
        Dim f As New FSceltaSuTabella
        f.Text = MMain.NT.TR("SELECTFIELDSORDSEARCHM")
        f.Width = 500
        f.CTabella1.VisualizzaBottone(CTabella.TipoBottone.Aggiungi) = False
        f.CTabella1.VisualizzaBottone(CTabella.TipoBottone.Elimina) = False
        f.CTabella1.VisualizzaBottoniSettaggi = True
        f.CTabella1.VisualizzaBottoneTabella = False
        f.CTabella1.VisualizzaBottoneGuida = True
        f.LinkGuida = "morder"

        ' "sel" and "src" are Int32 check columns holding 0 or 1. "ind" numbers the rows in the
        ' order they are added. "asc" holds the translated text shown in the sort combo, not a
        ' number.
        Dim TabellaCampi As New DataTable

        Dim ColCodice As New DataColumn
        ColCodice.ColumnName = "nomecampo"
        ColCodice.DataType = System.Type.GetType("System.String")
        TabellaCampi.Columns.Add(ColCodice)

        ColCodice = New DataColumn
        ColCodice.ColumnName = "etichetta"
        ColCodice.DataType = System.Type.GetType("System.String")
        TabellaCampi.Columns.Add(ColCodice)

        ColCodice = New DataColumn
        ColCodice.ColumnName = "ind"
        ColCodice.DataType = System.Type.GetType("System.Int32")
        TabellaCampi.Columns.Add(ColCodice)

        ColCodice = New DataColumn
        ColCodice.ColumnName = "asc"
        ColCodice.DataType = System.Type.GetType("System.String")
        TabellaCampi.Columns.Add(ColCodice)

        ColCodice = New DataColumn
        ColCodice.ColumnName = "sel"
        ColCodice.DataType = System.Type.GetType("System.Int32")
        TabellaCampi.Columns.Add(ColCodice)

        ColCodice = New DataColumn
        ColCodice.ColumnName = "src"
        ColCodice.DataType = System.Type.GetType("System.Int32")
        TabellaCampi.Columns.Add(ColCodice)

        ' The NN and CC values set on every row below are not declared in this method, so they
        ' come from this call.
        MMain.DB.CreaColonneBase(TabellaCampi)

        f.CTabella1.VistaGriglia.Columns.Clear()
        Dim Coll As DevExpress.XtraGrid.Columns.GridColumn
        Coll = MMain.DB.AggiungiColonnaGriglia(MMain.NT.Sistema, f.CTabella1.VistaGriglia, f.CTabella1, New CCampo(TipoCampo.Check, "sel", MMain.NT.TR("SEL."), 60, MMain.NT.ColoreTestoColonna, MMain.NT.ColoreSfondoColonna), True, MMain.Errore, False)
        Coll.OptionsColumn.FixedWidth = True
        Coll = MMain.DB.AggiungiColonnaGriglia(MMain.NT.Sistema, f.CTabella1.VistaGriglia, f.CTabella1, New CCampo(TipoCampo.Testo, "etichetta", MMain.NT.TR("FIELD"), 150, MMain.NT.ColoreTestoColonna, MMain.NT.ColoreDisattivatoCampo), False, MMain.Errore, False)
        Coll = MMain.DB.AggiungiColonnaGriglia(MMain.NT.Sistema, f.CTabella1.VistaGriglia, f.CTabella1, New CCampo(TipoCampo.Check, "src", MMain.NT.TR("SEARCH"), 60, MMain.NT.ColoreTestoColonna, MMain.NT.ColoreSfondoColonna), True, MMain.Errore, False)
        Coll.OptionsColumn.FixedWidth = True

        ' The sort column is built by hand so it can use a combo editor. Setting VisibleIndex to
        ' the current column count places it last.
        Coll = New DevExpress.XtraGrid.Columns.GridColumn
        Coll.FieldName = "asc"
        Coll.Caption = MMain.NT.TR("SORTING")
        Coll.VisibleIndex = f.CTabella1.VistaGriglia.Columns.Count
        Coll.OptionsColumn.FixedWidth = True
        Coll.Width = 100
        Coll.AppearanceHeader.Options.UseTextOptions = True
        Coll.AppearanceHeader.TextOptions.VAlignment = VertAlignment.Center
        Coll.AppearanceHeader.TextOptions.WordWrap = WordWrap.NoWrap

        Dim comboBox As New DevExpress.XtraEditors.Repository.RepositoryItemComboBox
        comboBox.TextEditStyle = TextEditStyles.DisableTextEditor
        comboBox.Items.Add(MMain.NT.TR("NO"))
        comboBox.Items.Add(MMain.NT.TR("ASCENDING"))
        comboBox.Items.Add(MMain.NT.TR("DESCENDING"))

        Coll.ColumnEdit = comboBox
        f.CTabella1.VistaGriglia.Columns.Add(Coll)

        Dim ListaCampiTemplate As New List(Of String)
        Dim Indice As Integer = 0
        ' Single quotes in the table name are doubled so the name stays inside the SQL string
        ' literal. The rows come back ordered by fieldname.
        Dim TabellaCampiDB As DataTable = MMain.NT.Sistema.Tabella("SELECT * FROM so_fields WHERE tablename = '" & Replace(_RigaTabella.Item("tablename").ToString(), "'", "''") & "' ORDER BY fieldname")

        Dim EsisteCampoNel As Boolean = False
        Dim EtichettaCampoNel As String = ""
        ' First pass: saved filters come first, in their stored order, and are ticked. A filter
        ' whose field no longer exists in so_fields is skipped, so it vanishes from FiltriMobile
        ' once the dialog is confirmed.
        For Each filtro As JObject In FiltriMobile
            EsisteCampoNel = False
            EtichettaCampoNel = ""
            For Each campo As DataRow In TabellaCampiDB.Rows
                If campo.Item("fieldname") = filtro.Item("field") Then
                    EtichettaCampoNel = campo.Item("fieldlabel")
                    EsisteCampoNel = True
                    Exit For
                End If
            Next
            If EsisteCampoNel Then
                Dim NuovaRiga As DataRow = TabellaCampi.NewRow()
                NuovaRiga.Item("nomecampo") = filtro.Item("field")
                NuovaRiga.Item("etichetta") = EtichettaCampoNel
                NuovaRiga("ind") = Indice
                Indice = Indice + 1
                NuovaRiga("sel") = 1
                NuovaRiga.Item("src") = filtro.Item("src")
                Dim JToken As JToken = Nothing
                ' A missing "asc" key means no sorting. When the key is present, 0 shows as
                ' descending and any other integer shows as ascending.
                If filtro.TryGetValue("asc", JToken) Then
                    If CInt(filtro.Item("asc")) = 0 Then
                        NuovaRiga.Item("asc") = MMain.NT.TR("DESCENDING")
                    Else
                        NuovaRiga.Item("asc") = MMain.NT.TR("ASCENDING")
                    End If
                Else
                    NuovaRiga.Item("asc") = MMain.NT.TR("NO")
                End If
                NuovaRiga("NN") = False
                NuovaRiga("CC") = 0
                TabellaCampi.Rows.Add(NuovaRiga)
                ' Remembers the field so the second pass does not list it again.
                ListaCampiTemplate.Add(NuovaRiga.Item("nomecampo"))
            End If

        Next
        ' Second pass appends every remaining field unticked, in fieldname order, and continues
        ' the "ind" numbering. For example, with saved filters b (src 1) and x, and fields a, b
        ' and c in so_fields, the grid shows b (ind 0, ticked, search on), then a (ind 1) and c
        ' (ind 2). The x filter is dropped.
        For Each campo As DataRow In TabellaCampiDB.Rows
            If Not ListaCampiTemplate.Contains(campo.Item("fieldname")) Then
                Dim NuovaRiga As DataRow = TabellaCampi.NewRow()
                NuovaRiga.Item("nomecampo") = campo.Item("fieldname")
                NuovaRiga.Item("etichetta") = campo.Item("fieldlabel")
                NuovaRiga("ind") = Indice
                Indice = Indice + 1
                NuovaRiga("sel") = 0
                NuovaRiga("src") = 0
                NuovaRiga("asc") = MMain.NT.TR("NO")
                NuovaRiga("NN") = False
                NuovaRiga("CC") = 0
                TabellaCampi.Rows.Add(NuovaRiga)
            End If
        Next

        f.CTabella1.TabellaDati = TabellaCampi

        f.ShowDialog()
        Dim Tabella As DataTable
        ' Closing with the X leaves FiltriMobile untouched. The collection is cleared only after
        ' the user confirms.
        If Not f.ChiusoConX Then

            FiltriMobile.Clear()

            Tabella = f.CTabella1.Griglia.DataSource
            For Each rigaScelta As DataRow In Tabella.Rows
                ' Deleted rows are skipped because reading their values throws.
                If rigaScelta.RowState <> DataRowState.Deleted Then
                    If rigaScelta.Item("sel") = 1 Then
                        Dim NuovoFiltro As New JObject()
                        NuovoFiltro.Add("field", CStr(rigaScelta.Item("nomecampo")))
                        If rigaScelta.Item("asc") <> MMain.NT.TR("NO") Then
                            If rigaScelta.Item("asc") = MMain.NT.TR("DESCENDING") Then
                                NuovoFiltro.Add("asc", 0)
                            ElseIf rigaScelta.Item("asc") = MMain.NT.TR("ASCENDING") Then
                                NuovoFiltro.Add("asc", 1)
                            End If
                        End If
                        ' "src" is always written as an integer, even when it is 0.
                        NuovoFiltro.Add("src", CInt(rigaScelta.Item("src")))

                        FiltriMobile.Add(NuovoFiltro)
                    End If

                End If
            Next
        End If

    End Sub

    ''' <summary>
    ''' Opens the suspended-document parameter dialog on the current DocumentiInSospeso.
    ''' DocumentiInSospeso is rebuilt only when the dialog reports StatiDocumentiInSospeso as True.
    ''' </summary>
    Private Sub RepositoryItemHyperLinkEdit7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RepositoryItemHyperLinkEdit7.Click

        Dim f As New FDocumentiSospeso
        f.Text = MMain.NT.TR("PARAMFORSUSPENDDOCFORTAB") & " " & Riga.Item("tablename")
        f.NomeTabellaPadre = NomeTabellaText
        f.DocumentiInSospeso = DocumentiInSospeso
        f.ShowDialog()
        If f.StatiDocumentiInSospeso Then
            ' Cleared first so the collection ends up with exactly one entry per row left in the
            ' dialog's table.
            DocumentiInSospeso.Clear()
            For Each row As DataRow In f.CTabella1.TabellaDati.Rows
                Dim JsonItem = New Dictionary(Of String, Object)()

                ' Each text setting is stored lower-cased under its short key.
                JsonItem.Add("CPCOL", LCase(row("campocollegamento")))
                JsonItem.Add("TAAR", LCase(row("sottotabellaraccolta")))
                JsonItem.Add("TQTAR", LCase(row("campoqtasottotabellaraccolta")))
                JsonItem.Add("TACONF", LCase(row("tabellacampocollegamento")))
                JsonItem.Add("CPCONF", LCase(row("campocollegamentoarrivo")))
                JsonItem.Add("TARE", LCase(row("tabellarecuperorighe")))
                JsonItem.Add("TQTRE", LCase(row("campoqtarecupero")))
                JsonItem.Add("SQL", LCase(row("filtrosql")))
                JsonItem.Add("CDESC", LCase(row("campoaccorpamento")))
                JsonItem.Add("TARC", LCase(row("tabellaarchivi")))
                JsonItem.Add("ARC", LCase(row("archivio")))


                ' ABBI and ABBIA are held in the row as JSON text and parsed into lists of
                ' objects, so they nest as arrays rather than as strings.
                JsonItem.Add("ABBI", JsonConvert.DeserializeObject(Of List(Of Object))(row("abbinamenti")))
                JsonItem.Add("ABBIA", JsonConvert.DeserializeObject(Of List(Of Object))(row("abbinamentiaccorpamento")))

                DocumentiInSospeso.Add(JsonItem)


            Next
        End If


    End Sub

    ''' <summary>
    ''' Lets the user tick which other tables are linked to the current one as additional tables.
    ''' The ticked table names are stored back into TabelleAggiuntive.
    ''' </summary>
    Private Sub RepositoryItemHyperLinkEdit1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RepositoryItemHyperLinkEdit1.Click
        Dim f As New FSceltaSuTabella
        f.Text = MMain.NT.TR("ACDITIONALTABLEFORTAB") & " " & NomeTabellaText
        f.CTabella1.VisualizzaBottoni = True
        f.CTabella1.VisualizzaBottone(CTabella.TipoBottone.Aggiungi) = False
        f.CTabella1.VisualizzaBottone(CTabella.TipoBottone.Elimina) = False
        f.CTabella1.VisualizzaBottoniSettaggi = False
        f.SimpleButton1.Visible = True
        f.LinkGuida = "atable"

        Dim TabellaCampi As New DataTable


        ' Unlike the filter picker, numbering in "ind" starts at 1 here, not 0.
        Dim ColCodice As New DataColumn
        ColCodice.ColumnName = "tablename"
        ColCodice.DataType = System.Type.GetType("System.String")
        TabellaCampi.Columns.Add(ColCodice)

        ColCodice = New DataColumn
        ColCodice.ColumnName = "etichetta"
        ColCodice.DataType = System.Type.GetType("System.String")
        TabellaCampi.Columns.Add(ColCodice)

        ColCodice = New DataColumn
        ColCodice.ColumnName = "sel"
        ColCodice.DataType = System.Type.GetType("System.Int32")
        TabellaCampi.Columns.Add(ColCodice)

        ColCodice = New DataColumn
        ColCodice.ColumnName = "ind"
        ColCodice.DataType = System.Type.GetType("System.Int32")
        TabellaCampi.Columns.Add(ColCodice)

        MMain.DB.CreaColonneBase(TabellaCampi)

        f.CTabella1.VistaGriglia.Columns.Clear()
        Dim Coll As DevExpress.XtraGrid.Columns.GridColumn
        Coll = MMain.DB.AggiungiColonnaGriglia(MMain.NT.Sistema, f.CTabella1.VistaGriglia, f.CTabella1, New CCampo(TipoCampo.Check, "sel", MMain.NT.TR("SEL."), 60, MMain.NT.ColoreTestoColonna, MMain.NT.ColoreSfondoColonna), True, MMain.Errore, False)
        Coll.OptionsColumn.FixedWidth = True
        Coll = MMain.DB.AggiungiColonnaGriglia(MMain.NT.Sistema, f.CTabella1.VistaGriglia, f.CTabella1, New CCampo(TipoCampo.Testo, "tablename", MMain.NT.TR("TABLE"), 150, MMain.NT.ColoreTestoColonna, MMain.NT.ColoreDisattivatoCampo), False, MMain.Errore, False)


        Dim TabellaCampiDB As New DataTable
        ' Only tables with eli = 0 are listed. The LIKE pattern escapes the underscore with
        ' brackets, so the underscore matches literally and any table whose name begins with "so_"
        ' is excluded. The rows come back ordered by ind.
        TabellaCampiDB = MMain.NT.Sistema.Tabella("SELECT * FROM so_tables WHERE tablename NOT LIKE 'so[_]%' AND eli=0  ORDER BY ind")

        Dim Indice As Integer = 1


        Dim ListaCampiTemplate As New List(Of String)

        ' First pass: tables already chosen are listed first, ticked, in their stored order. An
        ' entry is kept only when it still exists in so_tables and is not the current table. The
        ' list stops the same name from being added twice.
        For Each tabellaAgg As JValue In TabelleAggiuntive
            For Each campo As DataRow In TabellaCampiDB.Rows
                If campo.Item("tablename") = tabellaAgg.ToString() And
                    campo.Item("tablename") <> _RigaTabella.Item("tablename") And
                    Not ListaCampiTemplate.Contains(campo.Item("tablename")) Then

                    ListaCampiTemplate.Add(campo.Item("tablename"))

                    Dim NuovaRiga As DataRow = TabellaCampi.NewRow()

                    NuovaRiga.Item("ind") = Indice
                    Indice = Indice + 1
                    NuovaRiga.Item("tablename") = campo.Item("tablename")
                    NuovaRiga.Item("etichetta") = campo.Item("tablelabel")
                    NuovaRiga.Item("NN") = False
                    NuovaRiga.Item("CC") = 0
                    NuovaRiga.Item("sel") = 1
                    TabellaCampi.Rows.Add(NuovaRiga)

                    Exit For
                End If

            Next
        Next

        ' Second pass: every other eligible table except the current one is appended after the
        ' chosen ones.
        For Each rigaTabellaDB As DataRow In TabellaCampiDB.Rows
            If rigaTabellaDB.Item("tablename") <> _RigaTabella.Item("tablename") And Not ListaCampiTemplate.Contains(rigaTabellaDB.Item("tablename")) Then

                ListaCampiTemplate.Add(rigaTabellaDB.Item("tablename"))
                Dim NuovaRiga As DataRow = TabellaCampi.NewRow()

                NuovaRiga.Item("ind") = Indice
                Indice = Indice + 1
                NuovaRiga.Item("tablename") = rigaTabellaDB.Item("tablename")
                NuovaRiga.Item("etichetta") = rigaTabellaDB.Item("tablelabel")
                NuovaRiga.Item("NN") = False
                NuovaRiga.Item("CC") = 0
                NuovaRiga.Item("sel") = 0

                For Each tabellaAgg As JValue In TabelleAggiuntive
                    If rigaTabellaDB.Item("tablename") = tabellaAgg.ToString() Then
                        NuovaRiga.Item("sel") = 1
                        Exit For
                    End If
                Next
                TabellaCampi.Rows.Add(NuovaRiga)
            End If
        Next
        f.CTabella1.TabellaDati = TabellaCampi

        f.ShowDialog()
        Dim Tabella As DataTable
        ' As with the filters, TabelleAggiuntive is cleared only after the user confirms. Each
        ' ticked row then adds its table name as a plain string.
        If Not f.ChiusoConX Then

            TabelleAggiuntive.Clear()

            Tabella = f.CTabella1.Griglia.DataSource
            For Each rigaScelta As DataRow In Tabella.Rows
                If rigaScelta.RowState <> DataRowState.Deleted Then
                    If rigaScelta.Item("sel") = 1 Then
                        TabelleAggiuntive.Add(CStr(rigaScelta.Item("tablename")))
                    End If

                End If
            Next
        End If

    End Sub
End Class
