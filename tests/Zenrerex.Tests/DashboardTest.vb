Imports Zenrerex
Imports System.Windows.Forms

''' <summary>The dashboard section (CDashBoard) opened from the menu as the main window opens it, and its widgets.</summary>
Public Class DashboardTest

    ' A table "vendite" with a date and a number field, rows dated today (12.5 + 30) and one a year ago (100),
    ' and a dashboard section whose module parameters are Param, opened from the menu.
    Private Shared Function Apri(Param As String) As CDashBoard
        Dim S As CSistema = Ambiente.NuovoSistema()
        Dim E As New CPocketSell.CErrore
        MMain.FM = New FMain
        Assert.True(MMain.DB.CreaCategorie(S, E) AndAlso MMain.DB.CaricaCategorieUtenti(S, E), E.MessaggioErrore)
        Assert.True(MMain.DB.CreaTabella("vendite", S, E), E.MessaggioErrore)
        Dim Cat As Double = MMain.DB.GeneraBitWiseCategorieUtenti(S, MMain.DB.GeneraStringaCategorieUtenti(S, S.CategoriaUtente))
        Assert.True(MMain.DB.SalvaCampo(New CDati.CCampo(CDati.TipoCampo.Data, "vendite", "quando", "Quando") With {.VisualizzaColonna = True, .Visualizzabile = Cat, .Editabile = Cat}, S, E, False, False, False), E.MessaggioErrore)
        Assert.True(MMain.DB.SalvaCampo(New CDati.CCampo(CDati.TipoCampo.Valuta, "vendite", "importo", "Importo") With {.VisualizzaColonna = True, .Visualizzabile = Cat, .Editabile = Cat}, S, E, False, False, False), E.MessaggioErrore)
        For Each V In {Tuple.Create("a", 12.5, Date.Today), Tuple.Create("b", 30.0, Date.Today), Tuple.Create("c", 100.0, Date.Today.AddYears(-1))}
            Assert.True(S.EseguiSQL("INSERT INTO vendite (gguid,importo,quando) VALUES ('" & V.Item1 & "'," & V.Item2.ToString(Globalization.CultureInfo.InvariantCulture) & "," & MMain.NT.NDATASQL(V.Item3.AddHours(10), S.TipoDB) & ")", E, "T1"), E.MessaggioErrore)
        Next
        Dim Editor As New CEditorSezioni
        Using F As New Form
            F.Controls.Add(Editor)
            F.Show()
            Assert.True(Editor.CaricaModuli(E), E.MessaggioErrore)
            Dim Righe As Integer = Editor.CTabella4.TabellaDati.Rows.Count
            Editor.CTabella4.AggiungiRiga()
            Dim R As DataRow = Editor.CTabella4.TabellaDati.Rows(Righe)
            R("formlabel") = "Cruscotto"
            R("ttipo_modulo") = MMain.DB.TipiModuli.First(Function(t) MMain.DB.TipiModuliTONumero(t(0)) = CDati.TipoModulo.DashBoard)(0)
            R("tvisualizzabile") = MMain.DB.GeneraStringaCategorieUtenti(S, S.CategoriaUtente)
            R("ttipo_client") = MMain.DB.GeneraStringaCategorieClient(1)
            R("param") = Param : R("NN") = True
            Assert.True(Editor.Salva(E), E.MessaggioErrore)
        End Using
        Assert.True(MMain.FM.GeneraMenu(True, E), E.MessaggioErrore)
        MMain.FM.SelezioneVoceMenu(MMain.FM.VociMenu.First(Function(v) v.Etichetta = "Cruscotto"))
        Return MMain.FM.ContenitoreTAB.SelectedTabPage.Controls(0)
    End Function

    ' The first control of a type inside C (a widget's chart or gauge).
    Private Shared Function Trova(Of T As Control)(C As Control) As T
        For Each F As Control In C.Controls
            If TypeOf F Is T Then Return F
            Dim X As T = Trova(Of T)(F)
            If X IsNot Nothing Then Return X
        Next
        Return Nothing
    End Function

    ' A popup menu verb pressed on the page, as the page's menu items call it.
    Private Shared Sub Verbo(P As IPagina, ParamArray Tag() As Object)
        Dim B = MMain.FM.AggiungiVocePopMenu("x", Tag, Nothing, True)
        P.PremoBottonePOP(B, New DevExpress.XtraBars.ItemClickEventArgs(B))
    End Sub

    ' The user's layout as SalvaDashBoard keeps it under USERS: three panels (grid 8), a pie chart of this year's
    ' sales (all, and those over 20), a goal of 85 for this year's sales and a line of this year's sales, with the
    ' keys ImpostaParametri stores.
    Private Const Cruscotto As String = "{""USERS"":{""admin"":{""GRIDTYPE"":8,""WIDGET"":[" &
        "{""TYPE"":4,""PARAM"":{""TITLE"":""Vendite"",""PERIOD"":3,""SERIES"":[{""TABLE"":""vendite"",""CDATE"":""[quando]"",""LABEL"":""Tutte"",""CNUMBER"":""[importo]"",""COLOR"":-65536,""SQL"":""""}," &
        "{""TABLE"":""vendite"",""CDATE"":""[quando]"",""LABEL"":""Grandi"",""CNUMBER"":""[importo]"",""COLOR"":-16776961,""SQL"":""importo>20""}]}}," &
        "{""TYPE"":3,""PARAM"":{""TITLE"":""Obiettivo"",""TABLE"":""vendite"",""CDATE"":""[quando]"",""CNUMBER"":""[importo]"",""CVALUE"":85.0,""PERIOD"":3,""COLOR"":-16744448,""SQL"":""""}}," &
        "{""TYPE"":5,""PARAM"":{""TITLE"":""Andamento"",""PERIOD"":3,""SERIES"":[{""TABLE"":""vendite"",""CDATE"":""[quando]"",""LABEL"":"""",""CNUMBER"":""[importo]"",""CARGUMENT"":"""",""COLOR"":-16776961,""SQL"":""""}]}}]}}}"

    Private Shared Function Punti(W As Control) As String()
        Return Trova(Of DevExpress.XtraCharts.ChartControl)(W).Series(0).Points.Select(Function(p) CStr(p.Argument) & "=" & CDbl(p.Values(0))).ToArray()
    End Function

    ' The pie chart of the opened dashboard holds one slice per series, the sum of this year's rows.
    <Fact>
    Public Sub TortaSommaPerSerie()
        Dim D As CDashBoard = Apri(Cruscotto)
        Assert.IsType(Of CDGraficoTorta)(D.Pannelli(0).Controls(0))
        Assert.Equal({"Tutte=42.5", "Grandi=30"}, Punti(D.Pannelli(0).Controls(0)))
    End Sub

    ' The goal gauge shows this year's sum as a share of its goal, and the two values.
    <Fact>
    Public Sub ObiettivoMostraPercentuale()
        Dim D As CDashBoard = Apri(Cruscotto)
        Dim G As DevExpress.XtraGauges.Win.Gauges.Circular.CircularGauge = Trova(Of DevExpress.XtraGauges.Win.GaugeControl)(D.Pannelli(1).Controls(0)).Gauges(0)
        Assert.Equal(50.0F, G.RangeBars(0).Value)
        Assert.Equal({"42.50", "85.00"}, G.Labels.Select(Function(l) l.Text.Replace(",", ".")))
    End Sub

    ' The line chart is bound to this year's rows, ordered by date, drawn as a line.
    <Fact>
    Public Sub LineaMostraRighe()
        Dim D As CDashBoard = Apri(Cruscotto)
        Dim S = Trova(Of DevExpress.XtraCharts.ChartControl)(D.Pannelli(2).Controls(0)).Series.Single()
        Assert.IsType(Of DevExpress.XtraCharts.LineSeriesView)(S.View)
        Assert.Equal("quando", S.ArgumentDataMember)
        Assert.Equal({12.5, 30.0}, CType(S.DataSource, DataTable).Rows.Cast(Of DataRow).Select(Function(r) CDbl(r(S.ValueDataMembers(0)))).OrderBy(Function(v) v))
    End Sub

    ' A line series left without a date field is skipped, and the series after it is still drawn.
    <Fact>
    Public Sub LineaSaltaSerieIncompleta()
        Dim D As CDashBoard = Apri("{""USERS"":{""admin"":{""GRIDTYPE"":1,""WIDGET"":[{""TYPE"":5,""PARAM"":{""TITLE"":""Andamento"",""PERIOD"":3,""SERIES"":[" &
            "{""TABLE"":""vendite"",""CDATE"":"""",""LABEL"":"""",""CNUMBER"":""[importo]"",""CARGUMENT"":"""",""COLOR"":-65536,""SQL"":""""}," &
            "{""TABLE"":""vendite"",""CDATE"":""[quando]"",""LABEL"":"""",""CNUMBER"":""[importo]"",""CARGUMENT"":"""",""COLOR"":-16776961,""SQL"":""""}]}}]}}}")
        Dim S = Trova(Of DevExpress.XtraCharts.ChartControl)(D.Pannelli(0).Controls(0)).Series.Single()
        Assert.Equal("quando", S.ArgumentDataMember)
    End Sub

    ' A grid chosen from the menu is saved for the user and comes back, widgets and titles included, on reopening.
    <Fact>
    Public Sub LayoutSalvatoTornaAllaRiapertura()
        Dim D As CDashBoard = Apri(Cruscotto)
        Verbo(D, "4Q")
        MMain.FM = New FMain
        Dim E As New CPocketSell.CErrore
        Assert.True(MMain.FM.GeneraMenu(True, E), E.MessaggioErrore)
        MMain.FM.SelezioneVoceMenu(MMain.FM.VociMenu.First(Function(v) v.Etichetta = "Cruscotto"))
        D = MMain.FM.ContenitoreTAB.SelectedTabPage.Controls(0)
        Assert.Equal(4, D.TipoGriglia)
        Assert.Equal({"CDGraficoTorta", "CDObbiettivoR", "CDGraficoLinea", "CDVuoto"}, D.Pannelli.Select(Function(p) p.Controls(0).GetType.Name))
        Assert.Equal("Vendite", CStr(CType(D.Pannelli(0).Controls(0), IWidget).Parametri("TITLE")))
        Assert.Equal({"Tutte=42.5", "Grandi=30"}, Punti(D.Pannelli(0).Controls(0)))
    End Sub
End Class
