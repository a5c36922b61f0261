Imports DevExpress.XtraBars
Imports System.Windows.Forms
Imports Zenrerex

''' <summary>Jobs of a record card not walked in SchedaTest: history of linked records, archives, modifiers and standard comments on detail rows.</summary>
Public Class SchedaAzioniTest
    Private E As New CPocketSell.CErrore

    Private Sub Tabella(S As CSistema, Nome As String, ParamArray Campi() As Object)
        Assert.True(MMain.DB.CreaTabella(Nome, S, E), E.MessaggioErrore)
        For i = 0 To Campi.Length - 1 Step 2
            Assert.True(MMain.DB.SalvaCampo(New CDati.CCampo(CType(Campi(i + 1), CDati.TipoCampo), Nome, CStr(Campi(i)), CStr(Campi(i))) With {.VisualizzaColonna = True}, S, E, False), E.MessaggioErrore)
        Next
    End Sub

    ''' <summary>Closes the next window of type X that shows, after Azione answered it.</summary>
    Private Shared Sub Rispondi(Of X As Form)(Azione As Action(Of X))
        Dim T As New Timer With {.Interval = 200}
        AddHandler T.Tick, Sub()
                               Dim F = Application.OpenForms.OfType(Of X).LastOrDefault(Function(f1) f1.Visible)
                               If F Is Nothing Then Return
                               T.Stop()
                               Azione(F)
                               If F.Visible Then F.Close()
                           End Sub
        T.Start()
    End Sub

    ''' <summary>The item of a verb in the popup menu just built (submenus included), Nothing if not offered.</summary>
    Private Function VoceMenu(Verbo As String) As BarItem
        Dim Cerca As Func(Of IEnumerable(Of BarItem), BarItem) =
            Function(Voci) Voci.Select(Function(B) If(TypeOf B Is BarSubItem, Cerca(CType(B, BarSubItem).LinksPersistInfo.Select(Function(L) L.Item)), If(TypeOf B.Tag Is Object() AndAlso CStr(B.Tag(1)) = Verbo, B, Nothing))).FirstOrDefault(Function(B) B IsNot Nothing)
        Return Cerca(MMain.FM.BottoniMenuPop)
    End Function

    ' The card's history tab (CStorico, CERCA) lists the records of other tables that link to the record;
    ' one double-clicked opens in its own card window.
    <Fact>
    Public Sub StoricoElencaEApreIRecordCollegati()
        Dim S = Ambiente.NuovoSistema()
        MMain.FM = New FMain
        Tabella(S, "clienti", "nome", CDati.TipoCampo.Testo)
        Tabella(S, "ordini", "numero", CDati.TipoCampo.Testo)
        Dim Cliente As New CDati.CCampo(CDati.TipoCampo.SottoTabella, "ordini", "cliente", "cliente")
        Cliente.Parametri.Add("ntab", "clienti")
        Assert.True(MMain.DB.SalvaCampo(Cliente, S, E, False), E.MessaggioErrore)
        Dim Schema As New CEDettaglio With {.NomeTabella = "clienti", .NomeSchema = "Scheda"}
        Assert.True(Schema.Salva(E), E.MessaggioErrore)
        For Each V In {"clienti (gguid,nome) VALUES ('s1','Rossi')", "ordini (gguid,numero,cliente,gguid_cliente) VALUES ('o1','7','Rossi','s1')", "ordini (gguid,numero,cliente,gguid_cliente) VALUES ('o2','8','Rossi','s1')", "ordini (gguid,numero) VALUES ('o3','9')"}
            Assert.True(S.EseguiSQL("INSERT INTO " & V, E, "T1"), E.MessaggioErrore)
        Next
        Dim Scheda As IDettaglio = MMain.FM.AggiungiDettaglio(Nothing, "s1", New CDati.CModulo With {.NomeTabella = "clienti"}, Nothing, Nothing, E)
        Assert.IsType(Of CDettaglio)(Scheda)
        Dim St As CStorico = Scheda.Storico
        GetType(CStorico).GetMethod("CTabella1_EventoBottonePremuto", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(St, {Nothing, Nothing, "CERCA"})
        Assert.Equal({"o1", "o2"}, St.CTabella1.TabellaDati.Rows.Cast(Of DataRow).Select(Function(r) CStr(r("gguidd"))).OrderBy(Function(g) g))
        St.CTabella1.VistaGriglia.FocusedRowHandle = St.CTabella1.TabellaDati.Rows.IndexOf(St.CTabella1.TabellaDati.Select("gguidd='o2'")(0))
        Dim Numero As String = Nothing
        Rispondi(Of FDettaglioA)(Sub(F) Numero = CType(F.Controls.OfType(Of CDettaglioMobile).Single, IDettaglio).ElencoCampi("numero")(False))
        St.CTabella1.DoppioClickRepository()
        Assert.Equal("8", Numero)
        Assert.True(Scheda.ChiudiDettaglio(E), E.MessaggioErrore)
    End Sub

    ' Archives are refused at FREE (the card's Actions offer only the upgrade); as super user a new archive
    ' takes the saved record out of the section's list and into the archive's; removed from it, it has no archive again.
    <Fact>
    Public Sub NuovoArchivioTogliELaSchedaDallElenco()
        Dim S = Ambiente.NuovoSistema()
        Tabella(S, "clienti", "nome", CDati.TipoCampo.Testo)
        Assert.True(S.EseguiSQL("INSERT INTO so_forms (gguid,tid,ind,displayable,clienttype,tablename,param,formlabel,formtype,formgroup,formicon,barbutton) VALUES ('sezione-clienti',1,1,'7',31,'clienti','{}','Clienti',2,'',0,0)", E, "T1", False), E.MessaggioErrore)
        Assert.True(S.EseguiSQL("INSERT INTO clienti (gguid,nome) VALUES ('c1','Rossi')", E, "T1"), E.MessaggioErrore)
        Assert.True(MMain.DB.CaricaTabelleBase(S, E), E.MessaggioErrore)
        MMain.FM = New FMain
        Dim Voce As Func(Of FMain.CVoceMenu) = Function() MMain.FM.VociMenu.First(Function(V) V.Modulo.NomeTabella = "clienti" AndAlso V.Cestino = 0 AndAlso V.NumeroArchivio = 0)
        Dim D As CDettaglioMobile = MMain.FM.AggiungiDettaglio(Nothing, "c1", New CDati.CModulo With {.NomeTabella = "clienti"}, Nothing, Nothing, E)
        MMain.NT.PulsanteAzioniDettaglio(D, D)
        Assert.Null(VoceMenu("NUOVOARCHIVIO"))
        Assert.NotNull(VoceMenu("PASSSAABASIC"))
        Try
            MMain.NT.SuperU = True
            MMain.NT.PulsanteAzioniDettaglio(D, D)
            Rispondi(Of FInputBox)(Sub(F) F.Valore = "Vecchi")
            VoceMenu("NUOVOARCHIVIO").PerformClick()
            Assert.True(D.Salva(E), E.MessaggioErrore)
            Dim Arc As Integer = CInt(S.Tabella("SELECT arcindex FROM so_archives WHERE archivename='Vecchi' AND tablename='clienti'").Rows(0)(0))
            Assert.Equal(Arc, CInt(S.Tabella("SELECT arc FROM clienti").Rows(0)(0)))
            Assert.True(MMain.FM.GeneraMenu(True, E), E.MessaggioErrore)
            MMain.FM.SelezioneVoceMenu(Voce())
            Assert.Equal(0, CType(MMain.FM.ContenitoreTAB.SelectedTabPage.Controls(0), CAnagrafica).CTabella1.VistaGriglia.RowCount)
            MMain.FM.SelezioneVoceMenu(Voce().Archivi.Values.Single(Function(A) A.NumeroArchivio = Arc))
            Assert.Equal(1, CType(MMain.FM.ContenitoreTAB.SelectedTabPage.Controls(0), CAnagrafica).CTabella1.VistaGriglia.RowCount)
            ' Taken out of it (REMOVETOARC: archive "0", the first ARCHIVIO item) and saved, it is back in no archive.
            MMain.NT.PulsanteAzioniDettaglio(D, D)
            VoceMenu("ARCHIVIO").PerformClick()
            Assert.True(D.Salva(E), E.MessaggioErrore)
            Assert.Equal(0, CInt(S.Tabella("SELECT arc FROM clienti").Rows(0)(0)))
        Finally
            MMain.NT.SuperU = False
            D.ChiudiDettaglio(E)
        End Try
    End Sub

    ''' <summary>A new order's card whose detail table "righe" (listino, prezzo = [listino], sconto, descrizione) has the modifier and comment Parametri.</summary>
    Private Function Ordine(Parametri As String) As CDettaglioMobile
        Dim S = Ambiente.NuovoSistema()
        MMain.FM = New FMain
        Tabella(S, "frasi", "testo", CDati.TipoCampo.Testo)
        Tabella(S, "righe", "listino", CDati.TipoCampo.NumeroVirgola, "prezzo", CDati.TipoCampo.NumeroVirgola, "sconto", CDati.TipoCampo.Testo, "descrizione", CDati.TipoCampo.Testo)
        Tabella(S, "ordini", "numero", CDati.TipoCampo.Testo)
        For Each Q In {"so_tables SET param='{""additionals_tables"":[""righe""]}' WHERE tablename='ordini'", "so_tables SET param='" & Parametri & "',expressions='[{""key"":""[prezzo]"",""exp"":""[listino]""}]' WHERE tablename='righe'"}
            Assert.True(S.EseguiSQL("UPDATE " & Q, E, "T1"), E.MessaggioErrore)
        Next
        For Each T In {"Consegna urgente", "Fragile"}
            Assert.True(S.EseguiSQL("INSERT INTO frasi (gguid,testo) VALUES ('" & T & "','" & T & "')", E, "T2"), E.MessaggioErrore)
        Next
        Assert.True(MMain.DB.CaricaTabelleBase(S, E), E.MessaggioErrore)
        Dim D As CDettaglioMobile = MMain.FM.CaricaDettaglioMobile("ordini", "", E)
        Assert.True(D IsNot Nothing AndAlso MMain.FM.AggiungiDettaglioMobile(D, E), E.MessaggioErrore)
        For Each L In {100, 200}
            D.TabelleAggiuntive("righe").AggiungiRiga()("listino") = L
        Next
        D.TabelleAggiuntive("righe").VistaGriglia.SelectRow(0)
        Return D
    End Function

    ' The modifiers of a detail table (+%, -%, zero, reset from its Modificatori button) change the selected
    ' row's modifier cell and its price is recalculated from it; the other row stays.
    <Fact>
    Public Sub ModificatoriSulleRigheSelezionate()
        Dim D = Ordine("{""MOD"":[{""DESC"":""Sconto"",""CPVAL"":""[prezzo]"",""CPMOD"":""[sconto]""}]}")
        Dim Righe = D.TabelleAggiuntive("righe").TabellaDati.Rows
        For Each P In {({"MOD_AUMENTAPER", "10", "PP10", 110.0}), ({"MOD_DIMINUISCIPER", "50", "PP10 PM50", 55.0}), ({"MOD_AZZERA", FMessaggio.TipoMessaggio.Si, "PP10 PM50 VV0", 0.0}), ({"MOD_RESET", FMessaggio.TipoMessaggio.Si, "", 100.0})}
            MMain.NT.PulsanteModificatoriTabella(D.TabelleAggiuntive("righe"))
            Rispondi(Of Form)(Sub(F) If TypeOf F Is FInputBox Then CType(F, FInputBox).Valore = P(1) Else CType(F, FMessaggio).Valore = P(1))
            VoceMenu(P(0)).PerformClick()
            Assert.Equal({P(2), P(3)}, {CStr(Righe(0)("sconto")), CDbl(Righe(0)("prezzo"))})
        Next
        Assert.Equal(200.0, CDbl(Righe(1)("prezzo")))
        Assert.True(D.ChiudiDettaglio(E), E.MessaggioErrore)
    End Sub

    ' The table's standard comment (its Commenti button, one comment so no menu) lists the rows of the comment's
    ' table; the one clicked is copied into the selected detail row.
    <Fact>
    Public Sub CommentoStandardNellaRigaSelezionata()
        Dim D = Ordine("{""NOTE"":[{""DESC"":""Frasi"",""TAB"":""frasi"",""ABBI"":[{""FROM"":""[testo]"",""TO"":""[descrizione]""}]}]}")
        Rispondi(Of FSceltaCommenti)(Sub(F)
                                         Dim G As DataGridView = F.CTabella1.Griglia.Controls.OfType(Of DataGridView).First
                                         Dim R As Drawing.Rectangle = G.GetCellDisplayRectangle(0, G.Rows.Cast(Of DataGridViewRow).First(Function(x) CType(x.DataBoundItem, DataRowView)("testo") = "Fragile").Index, False)
                                         GetType(Control).GetMethod("OnMouseDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(G, {New MouseEventArgs(MouseButtons.Left, 1, R.X + 2, R.Y + 2, 0)})
                                     End Sub)
        MMain.NT.PulsanteCommentiTabella(D.TabelleAggiuntive("righe"))
        Dim Righe = D.TabelleAggiuntive("righe").TabellaDati.Rows
        Assert.Equal({"Fragile", ""}, {CStr(Righe(0)("descrizione")), CStr(Righe(1)("descrizione"))})
        Assert.True(D.ChiudiDettaglio(E), E.MessaggioErrore)
    End Sub

    ' A comment whose matching names a FROM field its table lacks (the picker shows no column for it) still copies
    ' the fields it has into the selected row.
    <Fact>
    Public Sub CommentoConCampoAssenteCopiaGliAltri()
        Dim D = Ordine("{""NOTE"":[{""DESC"":""Frasi"",""TAB"":""frasi"",""ABBI"":[{""FROM"":""[assente]"",""TO"":""[sconto]""},{""FROM"":""[testo]"",""TO"":""[descrizione]""}]}]}")
        Rispondi(Of FSceltaCommenti)(Sub(F)
                                         Dim G As DataGridView = F.CTabella1.Griglia.Controls.OfType(Of DataGridView).First
                                         Dim R As Drawing.Rectangle = G.GetCellDisplayRectangle(0, G.Rows.Cast(Of DataGridViewRow).First(Function(x) CType(x.DataBoundItem, DataRowView)("testo") = "Fragile").Index, False)
                                         Try
                                             GetType(Control).GetMethod("OnMouseDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(G, {New MouseEventArgs(MouseButtons.Left, 1, R.X + 2, R.Y + 2, 0)})
                                         Catch ex As Reflection.TargetInvocationException
                                         End Try
                                     End Sub)
        MMain.NT.PulsanteCommentiTabella(D.TabelleAggiuntive("righe"))
        Assert.Equal("Fragile", CStr(D.TabelleAggiuntive("righe").TabellaDati.Rows(0)("descrizione")))
        Assert.True(D.ChiudiDettaglio(E), E.MessaggioErrore)
    End Sub
End Class
