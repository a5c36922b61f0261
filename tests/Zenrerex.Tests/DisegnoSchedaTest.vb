Imports Zenrerex
Imports System.Windows.Forms

''' <summary>Card layouts designed as Options > Forms designs them, then used by the card opened for a record.</summary>
Partial Public Class DisegnoSchedaTest

    Private Shared Function Tabella(Nome As String, ParamArray Campi As String()) As CSistema
        Dim S As CSistema = Ambiente.NuovoSistema()
        Dim E As New CPocketSell.CErrore
        MMain.FM = New FMain
        Assert.True(MMain.DB.CreaTabella(Nome, S, E), E.MessaggioErrore)
        For Each C In Campi
            Assert.True(MMain.DB.SalvaCampo(New CDati.CCampo(CDati.TipoCampo.Testo, Nome, C, C), S, E, False, False, False), E.MessaggioErrore)
        Next
        Return S
    End Function

    ' A menu voice of the designer pressed as the user presses it.
    Private Shared Sub Voce(Gestore As Action(Of Object, DevExpress.XtraBars.ItemClickEventArgs), ParamArray Tag As Object())
        Gestore(Nothing, New DevExpress.XtraBars.ItemClickEventArgs(New DevExpress.XtraBars.BarButtonItem With {.Tag = Tag}))
    End Sub

    ' The row whose column has the value is picked in the next choice window (FSceltaSuTabella) that opens, then OK.
    Private Shared Sub Scegli(Colonna As String, Valore As String, Optional Prima As Action(Of DataTable) = Nothing)
        Dim T As New Timer With {.Interval = 200}
        AddHandler T.Tick, Sub()
                               Dim F As FSceltaSuTabella = Application.OpenForms.OfType(Of FSceltaSuTabella).LastOrDefault(Function(x) x.Visible)
                               If F Is Nothing Then Return
                               T.Stop()
                               If Prima IsNot Nothing Then Prima(F.CTabella1.TabellaDati)
                               F.RigaSelezionata = F.CTabella1.TabellaDati.Rows.Cast(Of DataRow).FirstOrDefault(Function(r) r(Colonna).ToString = Valore)
                               F.SimpleButton4.PerformClick()
                           End Sub
        T.Start()
    End Sub

    Private Shared Function Celle(C As Control) As IEnumerable(Of CECella)
        Return If(TypeOf C Is CECella, {CType(C, CECella)}, Enumerable.Empty(Of CECella)).Concat(C.Controls.Cast(Of Control).SelectMany(Function(x) Celle(x)))
    End Function

    ' A field inserted in a new column of the first row (CEDettaglio, NUOVOSCHEMA) and saved in so_schemes;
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
Partial Public Class DisegnoSchedaTest
    ' The next input boxes (NT.CINPUT, a String answer) and messages (NT.CBOX, a TipoMessaggio) that open are answered in turn.
    Private Shared Sub Rispondi(ParamArray Risposte As Object())
        Dim Coda As New Queue(Of Object)(Risposte)
        Dim T As New Timer With {.Interval = 200}
        AddHandler T.Tick, Sub()
                               Dim F As Form = Application.OpenForms.Cast(Of Form).LastOrDefault(Function(x) x.Visible AndAlso (TypeOf x Is FInputBox OrElse TypeOf x Is FMessaggio))
                               If F Is Nothing Then Return
                               ' as their OK/Yes/No buttons (NavSI/NavNO_ElementClick) do
                               If TypeOf F Is FInputBox Then CType(F, FInputBox).Valore = Coda.Dequeue() Else CType(F, FMessaggio).Valore = Coda.Dequeue()
                               F.Close()
                               If Coda.Count = 0 Then T.Stop()
                           End Sub
        T.Start()
    End Sub

    ' A field moved by CEDettaglioMobile (EDITASCHEDEMOBILE, Windows) to a new panel at half width and saved
    ' in so_schemesmo; the card opened for a record with no desktop schema is a CDettaglioMobile with that field
    ' on the panel's tab page, the others on the main page.
    <Fact>
    Public Sub SchemaMobileNellaScheda()
        Dim S As CSistema = Tabella("ordini", "numero", "nota")
        Dim E As New CPocketSell.CErrore
        Dim D As New CEDettaglioMobile With {.Visualizzazione = CEDettaglioMobile.TipoVisualizzazione.Windows, .GGUIDSchemaMobile = "", .NomeSchemaMobile = "", .Permesso = 1}
        D.NomeTabella = "ordini"
        Using F As New Form
            F.Controls.Add(D)
            F.Show()
            Rispondi("Extra")
            Voce(AddressOf D.PremoBottonePOP, "PALTRO", D.ElencoCampi("nota"))
            Voce(AddressOf D.PremoBottonePOP, "LMETA", D.ElencoCampi("nota"))
            Assert.Equal("Extra", D.ElencoCampi("nota").Campo.Pannello)
            Assert.True(D.Salva(E), E.MessaggioErrore)
        End Using
        Assert.Equal(1, S.Tabella("SELECT * FROM so_schemesmo WHERE tablename='ordini'").Rows.Count)

        Assert.True(S.EseguiSQL("INSERT INTO ordini (gguid,numero,nota) VALUES ('o1','7','urgente')", E, "T2"), E.MessaggioErrore)
        Dim Scheda As IDettaglio = MMain.FM.AggiungiDettaglio(Nothing, "o1", New CDati.CModulo With {.NomeTabella = "ordini"}, Nothing, Nothing, E)
        Assert.True(TypeOf Scheda Is CDettaglioMobile, E.CodiceErrore & " " & E.MessaggioErrore)
        Dim Nota As CDati.CCampoControllo = Scheda.ElencoCampi("nota")
        Assert.Equal("Extra", Nota.Controllo.PaginaTab.Text)
        Assert.Equal(CDati.CCampo.TipLarghezza.Mezzo, Nota.Larghezza)
        Assert.Same(CType(Scheda, CDettaglioMobile).TABPrincipale, Scheda.ElencoCampi("numero").Controllo.PaginaTab)
    End Sub
End Class
Partial Public Class DisegnoSchedaTest
    ' On the table diagram (Options > Tables > DIAGRAMMATABELLA) a calendar section is made from the table:
    ' a row in so_forms of that table and type, its preset fields in the table, the section in the menu.
    <Fact>
    Public Sub SezioneDalDiagramma()
        Dim S As CSistema = Tabella("visite", "medico")
        Dim E As New CPocketSell.CErrore
        Assert.True(MMain.DB.CreaCategorie(S, E) AndAlso MMain.DB.CaricaCategorieUtenti(S, E), E.MessaggioErrore)
        MMain.NT.AccountMCP("locale") = New CPocketSell.CSettaggi With {.NomeAccount = "locale"}
        MMain.NT.AccountAttuale = "locale"
        MMain.FM.Show()
        Try
            MMain.FM.ApriOpzioni()
            Dim Editor As CEditorTabelle = MMain.FM.PaginaOpzioni.CEditorTabelle1
            Editor.VisualizzaDiagramma()
            Editor.Diagramma.SelezionaTabella("visite")
            Rispondi("Visite", FMessaggio.TipoMessaggio.Si)
            Voce(AddressOf Editor.Diagramma.PremoBottonePOP, "NUOVASEZIONE", CDati.TipoModulo.Agenda)
            Dim R As DataRow = S.Tabella("SELECT * FROM so_forms WHERE formlabel='Visite' AND eli=0").Rows.Cast(Of DataRow).Single()
            Assert.Equal({"visite", CStr(CInt(CDati.TipoModulo.Agenda))}, {R("tablename").ToString, R("formtype").ToString})
            ' The start date the calendar reads is a new date field of the table.
            Dim Inizio As String = Newtonsoft.Json.Linq.JObject.Parse(R("param").ToString)("DSTART").ToString.Trim("["c, "]"c)
            Assert.Equal(CStr(CInt(CDati.TipoCampo.Data)), S.Tabella("SELECT fieldtype FROM so_fields WHERE tablename='visite' AND fieldname='" & Inizio & "'").Rows(0)(0).ToString)
            Assert.Contains(MMain.FM.VociMenu, Function(v) v.Modulo.EtichettaModulo = "Visite")
        Finally
            MMain.FM.Dispose()
        End Try
    End Sub
End Class
Partial Public Class DisegnoSchedaTest
    ' A saved schema reopened (APRISCHEMA), renamed and made visible to no category is not used by the
    ' card (the mobile card opens); deleted, its row leaves so_schemes.
    <Fact>
    Public Sub NomePermessiEliminaSchema()
        Dim S As CSistema = Tabella("fornitori", "ragione")
        Dim E As New CPocketSell.CErrore
        Assert.True(MMain.DB.CreaCategorie(S, E) AndAlso MMain.DB.CaricaCategorieUtenti(S, E), E.MessaggioErrore)
        Dim D As New CEDettaglio With {.NomeTabella = "fornitori", .NomeSchema = "A"}
        Assert.True(D.Salva(E), E.MessaggioErrore)
        Dim G As String = D.GGUIDSchema
        D = New CEDettaglio With {.NomeTabella = "fornitori", .NomeSchema = "A"}
        Using F As New Form
            F.Controls.Add(D)
            F.Show()
            D.GGUIDSchema = G
            Rispondi("Scheda B")
            Voce(AddressOf D.PremoBottonePOP, "NOMESCHEMA")
            Scegli("sel", "", Sub(T) T.Rows.Cast(Of DataRow).ToList.ForEach(Sub(x) x("sel") = 0))
            Voce(AddressOf D.PremoBottonePOP, "PERMESSI")
            Assert.True(D.Salva(E), E.MessaggioErrore)
            Dim R As DataRow = S.Tabella("SELECT * FROM so_schemes WHERE gguid='" & G & "'").Rows(0)
            Assert.Equal({"Scheda B", "0"}, {R("schemename").ToString, R("displayable").ToString})
            Assert.True(TypeOf MMain.FM.AggiungiDettaglio(Nothing, "", New CDati.CModulo With {.NomeTabella = "fornitori"}, Nothing, Nothing, E) Is CDettaglioMobile, E.MessaggioErrore)

            Voce(AddressOf D.PremoBottonePOP, "ELIMINASCHEMA")
            Assert.Equal(0, S.Tabella("SELECT * FROM so_schemes WHERE gguid='" & G & "'").Rows.Count)
        End Using
    End Sub
End Class
Partial Public Class DisegnoSchedaTest
    ' A mobile schema of one table copied to another (DUPCARDMOBILE of the Tables tab, the same call the
    ' diagram makes), then reopened (EDITASCHEDAMOBILE) and deleted: the copy stays, the card goes back to so_fields.
    <Fact>
    Public Sub SchedaMobileDuplicataEliminata()
        Dim S As CSistema = Tabella("ordini", "nota")
        Dim E As New CPocketSell.CErrore
        Assert.True(MMain.DB.CreaTabella("ordini2", S, E), E.MessaggioErrore)
        Assert.True(MMain.DB.SalvaCampo(New CDati.CCampo(CDati.TipoCampo.Testo, "ordini2", "nota", "nota"), S, E, False, False, False), E.MessaggioErrore)
        Dim D As New CEDettaglioMobile With {.Visualizzazione = CEDettaglioMobile.TipoVisualizzazione.Windows, .GGUIDSchemaMobile = "", .NomeSchemaMobile = "", .Permesso = 1}
        D.NomeTabella = "ordini"
        Rispondi("Extra")
        Voce(AddressOf D.PremoBottonePOP, "PALTRO", D.ElencoCampi("nota"))
        Assert.True(D.Salva(E), E.MessaggioErrore)
        Dim G As String = D.GGUIDSchemaMobile

        MMain.NT.AccountMCP("locale") = New CPocketSell.CSettaggi With {.NomeAccount = "locale"}
        MMain.NT.AccountAttuale = "locale"
        MMain.FM.ApriOpzioni()
        Dim Editor As CEditorTabelle = MMain.FM.PaginaOpzioni.CEditorTabelle1
        Scegli("tablename", "ordini")
        Voce(AddressOf Editor.PremoBottonePOP, "DUPCARDMOBILE", S.Tabella("SELECT * FROM so_tables WHERE tablename='ordini2'").Rows(0))
        Dim Copia As DataRow = S.Tabella("SELECT * FROM so_schemesmo WHERE tablename='ordini2'").Rows.Cast(Of DataRow).Single()
        Assert.Equal(S.Tabella("SELECT schemetable FROM so_schemesmo WHERE gguid='" & G & "'").Rows(0)(0), Copia("schemetable"))

        Dim Scheda As CDettaglioMobile = MMain.FM.AggiungiDettaglioMobile("ordini", "", E)
        Assert.Equal("Extra", Scheda.ElencoCampi("nota").Controllo.PaginaTab.Text)
        Voce(AddressOf Editor.PremoBottonePOP, "EDITASCHEDAMOBILE", S.Tabella("SELECT * FROM so_tables WHERE tablename='ordini'").Rows(0), CEDettaglioMobile.TipoVisualizzazione.Windows, G, "", 1)
        D = CType(MMain.FM.ContenitoreTAB.SelectedTabPage.Controls(0), CEDettaglioMobile)
        Voce(AddressOf D.PremoBottonePOP, "ELIMINASCHEMA")
        Assert.Equal(0, S.Tabella("SELECT * FROM so_schemesmo WHERE gguid='" & G & "'").Rows.Count)
        Scheda = MMain.FM.AggiungiDettaglioMobile("ordini", "", E)
        Assert.Same(Scheda.TABPrincipale, Scheda.ElencoCampi("nota").Controllo.PaginaTab)
    End Sub
End Class
Partial Public Class DisegnoSchedaTest
    ' A label of a cell (AGGIUNGIETICHETTA_CELLA) with a fixed height goes back to automatic height (ALTEZZA_AUTOMATICA).
    <Fact>
    Public Sub EtichettaAltezzaAutomatica()
        Tabella("clienti", "nome")
        Dim D As New CEDettaglio With {.NomeTabella = "clienti", .NomeSchema = "A"}
        Using F As New Form
            F.Controls.Add(D)
            F.Show()
            Dim Cella As CECella = Celle(D).First(Function(c) c.Riga.TABPadre IsNot Nothing)
            Rispondi("Titolo")
            Voce(AddressOf D.PremoBottonePOP, "AGGIUNGIETICHETTA_CELLA", Cella)
            Dim Etichetta As CEEtichetta = Cella.Controlli.OfType(Of CEEtichetta).Single()
            Etichetta.AltezzaControllo = 40
            Voce(AddressOf D.PremoBottonePOP, "ALTEZZA_AUTOMATICA", Etichetta)
            Assert.Equal(-1, Etichetta.AltezzaControllo)
        End Using
    End Sub

    ' A table inserted in a cell (INSERISCITABELLA_CELLA) and deleted (ELIMINA_TABELLA) leaves the cell and the saved schema.
    <Fact>
    Public Sub TabellaEliminataDallaCella()
        Dim S As CSistema = Tabella("clienti", "nome")
        Dim E As New CPocketSell.CErrore
        Assert.True(MMain.DB.CreaTabella("ordini", S, E), E.MessaggioErrore)
        Dim D As New CEDettaglio With {.NomeTabella = "clienti", .NomeSchema = "A"}
        Using F As New Form
            F.Controls.Add(D)
            F.Show()
            Dim Cella As CECella = Celle(D).First(Function(c) c.Riga.TABPadre IsNot Nothing)
            Scegli("tablename", "ordini")
            Voce(AddressOf D.PremoBottonePOP, "INSERISCITABELLA_CELLA", Cella)
            Voce(AddressOf D.PremoBottonePOP, "ELIMINA_TABELLA", Cella.Controlli.OfType(Of CETabella).Single())
            Assert.Contains(Cella.PictureBox3, Ambiente.Discendenti(Cella))
            Assert.True(D.Salva(E), E.MessaggioErrore)
        End Using
        Assert.DoesNotContain("ordini", CStr(S.Tabella("SELECT schemetable FROM so_schemes").Rows(0)(0)))
    End Sub
End Class
Partial Public Class DisegnoSchedaTest
    ' A new desktop layout "A" of clienti in a form: Azioni get it and the first cell of its first tab, then it is saved.
    Private Shared Function Disegna(Azioni As Action(Of CEDettaglio, CECella)) As CEDettaglio
        Dim E As New CPocketSell.CErrore
        Dim D As New CEDettaglio With {.NomeTabella = "clienti", .NomeSchema = "A"}
        Using F As New Form
            F.Controls.Add(D)
            F.Show()
            Azioni(D, Celle(D).First(Function(c) c.Riga.TABPadre IsNot Nothing))
            Assert.True(D.Salva(E), E.MessaggioErrore)
        End Using
        Return D
    End Function

    ' The fields of each cell of the saved rows of the first tab (so_schemes.schemetable), one string per row, cells by ",".
    Private Shared Function RigheSalvate(S As CSistema) As String()
        Dim Schema As Newtonsoft.Json.Linq.JObject = Newtonsoft.Json.Linq.JObject.Parse(CStr(S.Tabella("SELECT schemetable FROM so_schemes").Rows(0)(0)))
        Return Schema("TAB")(0)("R").Select(Function(r) String.Join(",", r("C").Select(Function(c) String.Join("+", c("CA").Select(Function(x) x("NC").ToString))))).ToArray
    End Function

    ' A column added (AGGIUNGICOLONNA_CELLA) next to a cell that is not the last one goes right after it,
    ' and the cell that was after it is saved one place further on.
    <Fact>
    Public Sub ColonnaAccantoACellaNonUltima()
        Dim S As CSistema = Tabella("clienti", "nome", "citta")
        Disegna(Sub(D, Cella)
                    Voce(AddressOf D.PremoBottonePOP, "AGGIUNGICOLONNA_CELLA", Cella)
                    Scegli("nomecampo", "citta")
                    Voce(AddressOf D.PremoBottonePOP, "INSERISCICAMPO_CELLA", Cella.Riga.Celle(1))
                    Voce(AddressOf D.PremoBottonePOP, "AGGIUNGICOLONNA_CELLA", Cella)
                End Sub)
        Assert.Equal({",,citta"}, RigheSalvate(S))
    End Sub

    ' Rows added (AGGIUNGIRIGA_CELLA) under the first row of a tab that already has several rows go right under it;
    ' the first row then deleted (ELIMINARIGA_CELLA), the other two are saved in their order.
    <Fact>
    Public Sub RigaAggiuntaInTabConPiuRighe()
        Dim S As CSistema = Tabella("clienti", "nome", "citta")
        Disegna(Sub(D, Cella)
                    Voce(AddressOf D.PremoBottonePOP, "AGGIUNGIRIGA_CELLA", Cella)
                    Scegli("nomecampo", "citta")
                    Voce(AddressOf D.PremoBottonePOP, "INSERISCICAMPO_CELLA", Cella.TabPadre.Righe(1).Celle(0))
                    Voce(AddressOf D.PremoBottonePOP, "AGGIUNGIRIGA_CELLA", Cella)
                    Voce(AddressOf D.PremoBottonePOP, "ELIMINARIGA_CELLA", Cella)
                End Sub)
        Assert.Equal({"", "citta"}, RigheSalvate(S))
    End Sub

    ' A saved schema with three rows in its tab reopened (GGUIDSchema) and its first row deleted is saved with the other two.
    <Fact>
    Public Sub RigaEliminataInSchemaRiaperto()
        Dim S As CSistema = Tabella("clienti", "nome")
        Dim E As New CPocketSell.CErrore
        Dim G As String = Disegna(Sub(Nuovo, Cella)
                                      Voce(AddressOf Nuovo.PremoBottonePOP, "AGGIUNGIRIGA_CELLA", Cella)
                                      Voce(AddressOf Nuovo.PremoBottonePOP, "AGGIUNGIRIGA_CELLA", Cella)
                                  End Sub).GGUIDSchema
        Dim D = New CEDettaglio With {.NomeTabella = "clienti", .NomeSchema = "A"}
        Using F As New Form
            F.Controls.Add(D)
            F.Show()
            D.GGUIDSchema = G
            Voce(AddressOf D.PremoBottonePOP, "ELIMINARIGA_CELLA", Celle(D).First(Function(c) c.Riga.TABPadre IsNot Nothing))
            Assert.True(D.Salva(E), E.MessaggioErrore)
        End Using
        Assert.Equal(2, RigheSalvate(S).Length)
    End Sub
End Class
