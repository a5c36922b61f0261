Imports Zenrerex

''' <summary>Print templates (CElencoStampe, CEditorStampa), a record printed from one (CStampa, FAnteprimaStampa), PDF export, reports page.</summary>
Public Class StampaTest
    Private Errore As New CPocketSell.CErrore

    ''' <summary>A table "clienti" with the text field "ragione" and one saved card per value, as the table editor and the card make them.</summary>
    Private Function NuoviRecord(S As CSistema, ParamArray Valori() As String) As List(Of CDettaglioMobile)
        If MMain.FM Is Nothing OrElse MMain.FM.IsDisposed Then MMain.FM = New FMain
        Assert.True(MMain.DB.CreaTabella("clienti", S, Errore, False), Errore.MessaggioErrore)
        Dim C As New CDati.CCampo With {.NomeCampo = "ragione", .TipoCampo = CDati.TipoCampo.Testo, .NomeTabella = "clienti", .EtichettaCampo = "Ragione", .EtichettaCampo2 = "Ragione", .Larghezza = 1, .Visualizzabile = 1, .Editabile = 1}
        Assert.True(MMain.DB.SalvaCampo(C, S, Errore, True, False, False), Errore.MessaggioErrore)
        MMain.DB.CaricaTabelleBase(S, Errore)
        Dim Ris As New List(Of CDettaglioMobile)
        For Each V In Valori
            Dim D As New CDettaglioMobile With {.NomeTabella = "clienti", .GGUID = ""}
            D.ElencoCampi("ragione")(False) = V
            Assert.True(MMain.DB.SalvaDettaglio(S, D, Errore), Errore.MessaggioErrore)
            Ris.Add(D)
        Next
        Return Ris
    End Function

    ''' <summary>A template on "clienti" with the field "ragione" in its detail band, saved as AggiungiStampa, InserisciCampo and SalvaStampa make it.</summary>
    Private Function NuovoModello() As String
        Dim EL As New CElencoStampe
        Dim ED As New CEditorStampa With {.GGUID = "", .ElencoStampe = EL, .NomeTabellaPadre = "clienti", .NomeStampa = "Scheda cliente"}
        ED.StringheSQL.Add(New Dictionary(Of String, Object) From {{"id", 1}, {"tablename", "clienti"}, {"copy", 1}, {"stringasql", "SELECT * FROM clienti WHERE gguid='[gguid]'"}})
        Assert.True(EL.InserisciCampo(ED.Blocchi.First(Function(B) B.TipoBlocco = CEditorStampa.TipoBlocco.Dettagli).Testo, MMain.DB.CreaCCampo(MMain.NT.Sistema, "clienti", "ragione"), 1, Errore), Errore.MessaggioErrore)
        Assert.True(EL.SalvaStampa(ED, Errore), Errore.MessaggioErrore)
        Return ED.GGUID
    End Function

    ''' <summary>Card action STAMPA: CStampa.Stampa, then the preview window gets the document.</summary>
    Private Function Anteprima(S As CSistema, GGUIDStampa As String, D As IDettaglio) As FAnteprimaStampa
        Dim TX = (New CStampa).Stampa(S, GGUIDStampa, D, New Dictionary(Of String, Object), False, Errore, True)
        Assert.True(TX IsNot Nothing, Errore.MessaggioErrore)
        Dim F As New FAnteprimaStampa With {.Dettaglio = D, .NomeTabella = D.NomeTabella}
        F.Show()
        F.Testo = TX
        Return F
    End Function

    <Fact>
    Public Sub RecordStampatoConIlModello()
        Dim S = Ambiente.NuovoSistema()
        Dim R = NuoviRecord(S, "Bianchi Srl", "Rossi Spa")
        Dim G = NuovoModello()
        Assert.Equal("Scheda cliente", S.Tabella("SELECT * FROM so_prints WHERE gguid='" & G & "'").Rows(0)("printname"))
        Dim F = Anteprima(S, G, R(1))
        Assert.Contains("Rossi Spa", F.Testo.Text)
        Assert.DoesNotContain("Bianchi", F.Testo.Text)
        Assert.DoesNotContain("<<Ragione>>", F.Testo.Text)
        ' With its rulers shown (as a list row's print opens it, or print editing), they lie beside the document, not over its first line.
        F.Edita = True : Windows.Forms.Application.DoEvents()
        Assert.False(F.TestoAnteprima.Bounds.IntersectsWith(F.RulerBar1.Bounds) OrElse F.TestoAnteprima.Bounds.IntersectsWith(F.RulerBar2.Bounds))
        F.Close()
    End Sub

    <Fact>
    Public Sub AnteprimaEsportataInPDF()
        Dim S = Ambiente.NuovoSistema()
        Dim R = NuoviRecord(S, "Rossi Spa")
        Dim F = Anteprima(S, NuovoModello(), R(0))
        Dim Nome = Path.Combine(Path.GetTempPath, Guid.NewGuid.ToString("N") & ".pdf")
        F.Testo.Save(Nome, TXTextControl.StreamType.AdobePDF)
        F.Close()
        Dim Pdf = System.Text.Encoding.GetEncoding(1252).GetString(File.ReadAllBytes(Nome))
        Assert.StartsWith("%PDF-", Pdf)
        Assert.EndsWith("%%EOF" & vbLf, Pdf)
        Dim Xref = CInt(Pdf.Split(vbLf).Reverse.Skip(2).First)
        Assert.Equal("xref", Pdf.Substring(Xref, 4))
        Assert.Contains("(Rossi Spa) Tj", Pdf)
    End Sub

    <Fact>
    Public Sub ModelloMancante()
        Dim S = Ambiente.NuovoSistema()
        Dim R = NuoviRecord(S, "Rossi Spa")
        Assert.Null((New CStampa).Stampa(S, Guid.NewGuid.ToString, R(0), New Dictionary(Of String, Object), False, Errore, True))
        Assert.Equal("Impossibile trovare la stampa richiesta!", Errore.MessaggioErrore)
    End Sub

    ''' <summary>A template with a 25 mm left and a 10 mm right margin keeps each on its side in the mobile format it is saved with.</summary>
    <Fact>
    Public Sub MarginiNelFormatoMobile()
        Dim S = Ambiente.NuovoSistema()
        NuoviRecord(S)
        Dim EL As New CElencoStampe
        Dim ED As New CEditorStampa With {.GGUID = "", .ElencoStampe = EL, .NomeTabellaPadre = "clienti", .NomeStampa = "Scheda cliente", .MargineSinistro = 25, .MargineDestro = 10}
        Assert.True(EL.SalvaStampa(ED, Errore), Errore.MessaggioErrore)
        Dim F = Newtonsoft.Json.Linq.JObject.Parse(S.Tabella("SELECT printmobile FROM so_prints WHERE gguid='" & ED.GGUID & "'").Rows(0)(0))("format")
        Assert.Equal({25, 10}, {CInt(F("box_left")), CInt(F("box_right"))})
    End Sub

    ' A template whose report header holds a field of a kind this version does not fill ("<N>", named as the editor names
    ' its fields) still prints with its pages numbered. The print runs aside, so a print that never ends fails the case.
    <Fact>
    Public Sub CampoSconosciutoNonFermaLaStampa()
        Dim S = Ambiente.NuovoSistema()
        Dim R = NuoviRecord(S, "Rossi Spa")
        Dim EL As New CElencoStampe
        Dim ED As New CEditorStampa With {.GGUID = "", .ElencoStampe = EL, .NomeTabellaPadre = "clienti", .NomeStampa = "Scheda cliente"}
        ED.StringheSQL.Add(New Dictionary(Of String, Object) From {{"id", 1}, {"tablename", "clienti"}, {"copy", 1}, {"stringasql", "SELECT * FROM clienti WHERE gguid='[gguid]'"}})
        ED.Blocchi.First(Function(B) B.TipoBlocco = CEditorStampa.TipoBlocco.InizioReport).Testo.TextFields.Add(New TXTextControl.TextField With {.Text = "<N>", .Name = "{""NC"":""<N>""}"})
        Assert.True(EL.SalvaStampa(ED, Errore), Errore.MessaggioErrore)
        Dim Stampa = Threading.Tasks.Task.Run(Function() (New CStampa).Stampa(S, ED.GGUID, R(0), New Dictionary(Of String, Object), False, Errore, True))
        Assert.True(Stampa.Wait(60000))
        Assert.True(Stampa.Result IsNot Nothing, Errore.MessaggioErrore)
    End Sub

    ' A print's between rule opened in its rule editor (FSQLStampa.PremutoImpostazione) shows its own second value.
    <Fact>
    Public Sub RegolaDiStampaTieneIlSecondoValore()
        Dim S = Ambiente.NuovoSistema()
        NuoviRecord(S)
        Using F As New FRegoleFormattazioneStampa
            F.NomeTabella = "clienti"
            F.Valori = Newtonsoft.Json.Linq.JArray.Parse("[{""col1"":""[ragione]"",""col2"":""[ragione]"",""reg"":7,""val1"":""1"",""val2"":""5"",""style"":0,""color"":0,""dim"":10}]")
            Assert.Equal("5", CStr(F.CTabella1.TabellaDati.Rows(0)("valore2")))
        End Using
    End Sub

    <Fact>
    Public Sub PaginaReport()
        Ambiente.NuovoSistema()
        MMain.FM = New FMain
        MMain.FM.ApriReport()
        Assert.Same(MMain.FM.PaginaReport.PaginaTAB, MMain.FM.ContenitoreTAB.SelectedTabPage)
    End Sub
End Class
