Imports Zenrerex
Imports System.Windows.Forms

''' <summary>Card layouts designed as Options > Forms designs them, then used by the card opened for a record.</summary>
Public Class DisegnoSchedaTest

    Private Shared Function Tabella(Nome As String, ParamArray Campi As String()) As CSistema
        Dim S As CSistema = Ambiente.NuovoSistema()
        Dim E As New CPocketSell.CErrore
        Assert.True(MMain.DB.CreaTabella(Nome, S, E), E.MessaggioErrore)
        For Each C In Campi
            Assert.True(MMain.DB.SalvaCampo(New CDati.CCampo(CDati.TipoCampo.Testo, Nome, C, C), S, E, False, False, False), E.MessaggioErrore)
        Next
        MMain.FM = New FMain
        Return S
    End Function

    ' A menu voice of the designer pressed as the user presses it.
    Private Shared Sub Voce(Gestore As Action(Of Object, DevExpress.XtraBars.ItemClickEventArgs), ParamArray Tag As Object())
        Gestore(Nothing, New DevExpress.XtraBars.ItemClickEventArgs(New DevExpress.XtraBars.BarButtonItem With {.Tag = Tag}))
    End Sub

    ' The row whose column has the value is clicked in the next choice window (FSceltaSuTabella) that opens.
    Private Shared Sub Scegli(Colonna As String, Valore As String)
        Dim T As New Timer With {.Interval = 200}
        AddHandler T.Tick, Sub()
                               Dim F As FSceltaSuTabella = Application.OpenForms.OfType(Of FSceltaSuTabella).FirstOrDefault()
                               If F Is Nothing Then Return
                               T.Stop()
                               F.RigaSelezionata = F.CTabella1.TabellaDati.Rows.Cast(Of DataRow).First(Function(r) r(Colonna).ToString = Valore)
                               F.SimpleButton4.PerformClick()
                           End Sub
        T.Start()
    End Sub

    Private Shared Function Celle(C As Control) As IEnumerable(Of CECella)
        Return If(TypeOf C Is CECella, {CType(C, CECella)}, Enumerable.Empty(Of CECella)).Concat(C.Controls.Cast(Of Control).SelectMany(Function(x) Celle(x)))
    End Function

    ' 3.24: a field inserted in a new column of the first row (CEDettaglio, NUOVOSCHEMA) and saved in so_schemes;
    ' the card opened for a record (FMain.AggiungiDettaglio) is a CDettaglio with the field in that column.
    <Fact>
    Public Sub SchemaDesktopNellaScheda()
        Dim S As CSistema = Tabella("clienti", "nome", "citta")
        Dim E As New CPocketSell.CErrore
        Dim D As New CEDettaglio With {.NomeTabella = "clienti", .NomeSchema = "Scheda clienti"}
        Using F As New Form
            F.Controls.Add(D)
            F.Show()
            Dim Cella As CECella = Celle(D).First(Function(c) c.Riga.TABPadre IsNot Nothing)
            Voce(AddressOf D.PremoBottonePOP, "AGGIUNGICOLONNA_CELLA", Cella)
            Scegli("nomecampo", "citta")
            Voce(AddressOf D.PremoBottonePOP, "INSERISCICAMPO_CELLA", Cella.Riga.Celle(1))
            Assert.True(D.ElencoCampi.ContainsKey("citta"), "INSERISCICAMPO_CELLA")
            Assert.True(D.Salva(E), E.MessaggioErrore)
        End Using
        Dim R As DataRow = S.Tabella("SELECT * FROM so_schemes WHERE tablename='clienti'").Rows.Cast(Of DataRow).Single()
        Assert.Equal("Scheda clienti", R("schemename"))

        Assert.True(S.EseguiSQL("INSERT INTO clienti (gguid,nome,citta) VALUES ('c1','Rossi','Roma')", E, "T1"), E.MessaggioErrore)
        Dim Scheda As IDettaglio = MMain.FM.AggiungiDettaglio(Nothing, "c1", New CDati.CModulo With {.NomeTabella = "clienti"}, Nothing, Nothing, E)
        Assert.True(TypeOf Scheda Is CDettaglio, "scheda " & E.CodiceErrore & " " & E.MessaggioErrore)
        Dim Campo As IControlloCampo = Scheda.ElencoCampi("citta").Controllo
        Assert.Equal(1, Campo.Cella.IndiceColonna)
        Assert.Same(Scheda.PortaTAB.TabPages(0), Campo.Cella.Riga.TABPadre.Tab)
        Assert.False(Scheda.ElencoCampi.ContainsKey("nome") AndAlso Scheda.ElencoCampi("nome").Controllo IsNot Nothing)
    End Sub
End Class
