Imports System.Windows.Forms
Imports DevExpress.XtraVerticalGrid.Rows
Imports Zenrerex

''' <summary>Jobs of the field editor: document states with their moves (FStatoDocumento, FMovStatoDocumento) and field matching (FAbbinamenti).</summary>
Public Class StatiDocumentoTest
    Private E As New CPocketSell.CErrore

    Private Function NuovaTabella(S As CSistema, Nome As String, ParamArray Campi() As Object) As String
        Assert.True(MMain.DB.CreaTabella(Nome, S, E), E.MessaggioErrore)
        For i = 0 To Campi.Length - 1 Step 2
            Assert.True(MMain.DB.SalvaCampo(New CDati.CCampo(CType(Campi(i + 1), CDati.TipoCampo), Nome, CStr(Campi(i)), CStr(Campi(i))), S, E, False), E.MessaggioErrore)
        Next
        Return Nome
    End Function

    ''' <summary>The field editor of an existing field as Options > Fields opens it (ApriParametriCampo).</summary>
    Private Function EditorCampo(S As CSistema, Tabella As String, Nome As String) As FCampo
        Assert.True(MMain.DB.CreaCategorie(S, E) AndAlso MMain.DB.CaricaCategorieUtenti(S, E), E.MessaggioErrore)
        MMain.NT.AccountMCP("locale") = New CPocketSell.CSettaggi With {.NomeAccount = "locale"}
        MMain.NT.AccountAttuale = "locale"
        If MMain.FM Is Nothing OrElse MMain.FM.IsDisposed Then MMain.FM = New FMain
        If MMain.FM.PaginaOpzioni Is Nothing Then MMain.FM.ApriOpzioni()
        Dim Ed As CEditorCampi = MMain.FM.PaginaOpzioni.CEditorCampi1
        Assert.True(Ed.CaricaCampi(E), E.MessaggioErrore)
        Dim F As New FCampo
        F.Riga = Ed.CTabella3.TabellaDati.Select("tablename='" & Tabella & "' AND fieldname='" & Nome & "'")(0)
        F.Campo = MMain.DB.CreaCCampo(F.Riga)
        F.EditorCampi = Ed
        F.Show()
        Return F
    End Function

    ''' <summary>Answers each dialog of type X once, when it shows.</summary>
    Private Sub Rispondi(Of X As Form)(Azione As Action(Of X))
        Dim Fatti As New HashSet(Of Form)
        Dim T As New Timer With {.Interval = 200}
        AddHandler T.Tick, Sub()
                               Dim F = Application.OpenForms.OfType(Of X).LastOrDefault(Function(f1) f1.Visible)
                               If F Is Nothing OrElse Not Fatti.Add(F) Then Return
                               Azione(F)
                           End Sub
        T.Start()
        Timers.Add(T)
    End Sub
    Private Timers As New List(Of Timer)

    ''' <summary>Orders with detail rows (righe) and an article in stock (a1, 10); the state field's editor defines Aperto and Evaso, Evaso set up by Evaso (with the row focused).</summary>
    Private Function Ordini(Evaso As Action(Of FStatoDocumento)) As CSistema
        Dim S = Ambiente.NuovoSistema()
        NuovaTabella(S, "articoli", "giacenza", CDati.TipoCampo.NumeroVirgola)
        NuovaTabella(S, "righe", "codart", CDati.TipoCampo.Testo, "qta", CDati.TipoCampo.NumeroVirgola)
        NuovaTabella(S, "ordini", "stato", CDati.TipoCampo.StatoDocumento)
        Assert.True(S.EseguiSQL("UPDATE so_tables SET param='{""additionals_tables"":[""righe""]}' WHERE tablename='ordini'", E, "T1"), E.MessaggioErrore)
        Assert.True(S.EseguiSQL("INSERT INTO articoli (gguid,giacenza) VALUES ('a1',10)", E, "T2"), E.MessaggioErrore)
        Assert.True(MMain.DB.CaricaTabelleBase(S, E), E.MessaggioErrore)
        Dim F = EditorCampo(S, "ordini", "stato")
        Rispondi(Of FStatoDocumento)(Sub(D)
                                         For Each Nome In {"Aperto", "Evaso"}
                                             D.CTabella1.AggiungiRiga()("nomestato") = Nome
                                         Next
                                         D.CTabella1.VistaGriglia.FocusedRowHandle = 1
                                         Evaso(D)
                                         D.SimpleButton4.PerformClick()
                                     End Sub)
        F.category1.ChildRows.OfType(Of EditorRow).First(Function(r) r.Tag = "statidocumento").Properties.RowEdit.RaiseClick(Nothing, EventArgs.Empty)
        Timers.ForEach(Sub(T) T.Stop())
        F.SimpleButton4.PerformClick()
        Assert.True(F.CampoCorretto, MMain.FM.NavButton2.Caption)
        F.Close()
        Return S
    End Function

    ''' <summary>A new order's card with a row of Qta pieces of a1, its state picked as Evaso.</summary>
    Private Function OrdineEvaso(Qta As Double) As CDettaglioMobile
        Dim D As CDettaglioMobile = MMain.FM.CaricaDettaglioMobile("ordini", "", E)
        Assert.True(D IsNot Nothing AndAlso MMain.FM.AggiungiDettaglioMobile(D, E), E.MessaggioErrore)
        Dim Stato As CStatoDocumento = D.ElencoCampi("stato").Controllo
        Assert.Equal({"Aperto", "Evaso"}, Stato.TextEdit1.Properties.Items.Cast(Of Object).Select(Function(i) CStr(i.Value)))
        Assert.Equal("Aperto", D.ElencoCampi("stato")(False))
        Dim Riga = D.TabelleAggiuntive("righe").AggiungiRiga()
        Riga("codart") = "a1" : Riga("qta") = Qta
        Stato.TextEdit1.SelectedIndex = 1
        Return D
    End Function

    Private Function Giacenza(S As CSistema) As Double
        Return CDbl(S.Tabella("SELECT giacenza FROM articoli").Rows(0)(0))
    End Function

    ' States and a move defined in the field editor; the card offers the states and saving the
    ' document in the state with the move takes its rows' quantities off the stock.
    <Fact>
    Public Sub StatiDefinitiNelCampoMuovonoLaGiacenza()
        Rispondi(Of FMovStatoDocumento)(Sub(M)
                                            Dim R = M.CTabella1.AggiungiRiga()
                                            R("tabellaaggiuntiva") = "righe" : R("campogguidta") = "codart" : R("campoqtata") = "qta"
                                            R("tabellaarrivo") = "articoli" : R("campoqtaarrivo") = "giacenza" : R("movimentazione") = MMain.NT.TR("ONBOTTON")
                                            M.SimpleButton4.PerformClick()
                                        End Sub)
        Dim S = Ordini(Sub(D) D.CTabella1.VistaGriglia.Columns("tmovimentazioni").ColumnEdit.RaiseClick(Nothing, EventArgs.Empty))
        Dim D1 = OrdineEvaso(3)
        Assert.True(D1.Salva(E), E.MessaggioErrore)
        Assert.Equal("Evaso", S.Tabella("SELECT stato FROM ordini").Rows(0)(0))
        Assert.Equal(7.0, Giacenza(S))
        D1.FORMD.Close()
    End Sub

    ' Changing a move's bill-of-materials table clears that table's fields and keeps the arrival table's.
    <Fact>
    Public Sub CambioTabellaDistintaSvuotaISuoiCampi()
        Dim S = Ambiente.NuovoSistema()
        NuovaTabella(S, "articoli", "giacenza", CDati.TipoCampo.NumeroVirgola)
        Using M As New FMovStatoDocumento
            M.NomeTabella = "articoli"
            Dim R = M.CTabella1.AggiungiRiga()
            R("tabellaarrivo") = "articoli" : R("campoqtaarrivo") = "giacenza" : R("campoqtacontrolomov") = "giacenza"
            R("tabelladistinta") = "articoli" : R("campogguidmov") = "gguid" : R("campoqtamov") = "giacenza"
            CType(M.CTabella1.VistaGriglia.Columns("tabelladistinta").ColumnEdit, DevExpress.XtraEditors.Repository.RepositoryItemComboBox).RaiseSelectedIndexChanged(Nothing, EventArgs.Empty)
            Assert.Equal({"giacenza", "giacenza", "", ""}, {R("campoqtaarrivo"), R("campoqtacontrolomov"), R("campogguidmov"), R("campoqtamov")})
        End Using
    End Sub

    ' The bill-of-materials GUID field picked with its "..." while the grid is scrolled to it is written in the move.
    <Fact>
    Public Sub CampoDistintaSceltoAGrigliaScorsa()
        Dim S = Ambiente.NuovoSistema()
        NuovaTabella(S, "articoli", "giacenza", CDati.TipoCampo.NumeroVirgola)
        Using M As New FMovStatoDocumento
            M.NomeTabella = "articoli"
            M.Show()
            Dim R = M.CTabella1.AggiungiRiga()
            R("tabelladistinta") = "articoli"
            Dim V = M.CTabella1.VistaGriglia
            V.FocusedColumn = V.Columns("campogguidmov") 'scrolls the grid right to the column
            Rispondi(Of FSceltaSuTabella)(Sub(F)
                                              F.RigaSelezionata = F.CTabella1.TabellaDati.Rows.Cast(Of DataRow).First(Function(x) x("nomecampo") = "gguid")
                                              F.SimpleButton4.PerformClick()
                                          End Sub)
            Dim B As DevExpress.XtraEditors.Repository.RepositoryItemButtonEdit = V.Columns("campogguidmov").ColumnEdit
            B.RaiseButtonClick(Nothing, New DevExpress.XtraEditors.Controls.ButtonPressedEventArgs(B.Buttons(0)))
            Timers.ForEach(Sub(T) T.Stop())
            Assert.Equal("gguid", R("campogguidmov"))
        End Using
    End Sub

    ' A condition of the state (FConStatoDocumento) that stops the save refuses it with the condition's own message.
    <Fact>
    Public Sub CondizioneDelloStatoFermaIlSalvataggio()
        Rispondi(Of FConStatoDocumento)(Sub(C)
                                            Dim R = C.CTabella1.AggiungiRiga()
                                            R("tabellaaggiuntiva") = "righe" : R("campoqtata") = "qta" : R("regola") = MMain.NT.TR("MIN")
                                            R("valore1") = 5 : R("messaggio") = "Troppi pezzi"
                                            C.SimpleButton4.PerformClick()
                                        End Sub)
        Dim S = Ordini(Sub(D) D.CTabella1.VistaGriglia.Columns("tcontrolli").ColumnEdit.RaiseClick(Nothing, EventArgs.Empty))
        Dim D1 = OrdineEvaso(8)
        Assert.False(D1.Salva(E))
        Assert.Equal("Troppi pezzi", E.MessaggioErrore)
        Assert.Equal(0, S.Tabella("SELECT * FROM ordini").Rows.Count)
        D1.FORMD.Close()
    End Sub

    ' A matching set in the lookup field's editor (FAbbinamenti, the value picked in FEditorAbbinamento);
    ' picking the linked record on the card fills the matched field.
    <Fact>
    Public Sub AbbinamentoRiempieIlCampoDalRecordScelto()
        Dim S = Ambiente.NuovoSistema()
        NuovaTabella(S, "clienti", "nome", CDati.TipoCampo.Testo, "citta", CDati.TipoCampo.Testo)
        NuovaTabella(S, "ordini", "citta", CDati.TipoCampo.Testo)
        Dim C As New CDati.CCampo(CDati.TipoCampo.SottoTabella, "ordini", "cliente", "cliente")
        C.Parametri("ntab") = "clienti"
        Assert.True(MMain.DB.SalvaCampo(C, S, E, False), E.MessaggioErrore)
        Assert.True(S.EseguiSQL("INSERT INTO clienti (gguid,eli,nome,citta) VALUES ('c1',0,'Rossi','Roma')", E, "T1"), E.MessaggioErrore)

        Dim F = EditorCampo(S, "ordini", "cliente")
        Rispondi(Of FEditorAbbinamento)(Sub(Ed)
                                            Dim V = Ed.CSelettoreCampo1.VistaGriglia
                                            V.FocusedRowHandle = Enumerable.Range(0, V.RowCount).First(Function(i) V.GetDataRow(i)("campo2") = "citta")
                                            GetType(Control).GetMethod("OnDoubleClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Ed.CSelettoreCampo1.Griglia.Controls.OfType(Of DataGridView).First, {EventArgs.Empty})
                                            Ed.SimpleButton2.PerformClick()
                                        End Sub)
        Rispondi(Of FAbbinamenti)(Sub(A)
                                      A.CTabella1.AggiungiRiga()("nomecampo") = "[citta]"
                                      A.CTabella1.VistaGriglia.FocusedRowHandle = 0
                                      Dim B As DevExpress.XtraEditors.Repository.RepositoryItemButtonEdit = A.CTabella1.VistaGriglia.Columns("valori").ColumnEdit
                                      B.RaiseButtonClick(Nothing, New DevExpress.XtraEditors.Controls.ButtonPressedEventArgs(B.Buttons(0)))
                                      A.SimpleButton4.PerformClick()
                                  End Sub)
        F.category1.ChildRows.OfType(Of EditorRow).First(Function(r) r.Tag = "abbinamenti").Properties.RowEdit.RaiseClick(Nothing, EventArgs.Empty)
        Timers.ForEach(Sub(T) T.Stop())
        F.SimpleButton4.PerformClick()
        Assert.True(F.CampoCorretto, MMain.FM.NavButton2.Caption)
        F.Close()

        Dim D As CDettaglioMobile = MMain.FM.CaricaDettaglioMobile("ordini", "", E)
        Assert.True(D IsNot Nothing AndAlso MMain.FM.AggiungiDettaglioMobile(D, E), E.MessaggioErrore)
        Dim Campo As CSottoTabella = D.ElencoCampi("cliente").Controllo
        Dim Box As CBOXSottoTabella = MMain.DB.SottoTabelle(Campo.Chiave)
        Box.PreControllo() : Box.AggiornaSottoTabella(Campo.ElencoCampi) 'as the field's list button opens it
        Box.SelezionataRiga(Box.VistaGriglia.GetDataRow(0), Campo.Campo.Parametri("ABBI"), Box.Griglia.DataSource) 'a row clicked
        Assert.Equal("Roma", D.ElencoCampi("citta")(False))
        D.FORMD.Close()
    End Sub

    ' A list field switched to tree and back to list in its editor still saves with the list picked.
    <Fact>
    Public Sub ElencoDopoAlberoSiSalva()
        Dim S = Ambiente.NuovoSistema()
        NuovaTabella(S, "clienti", "zona", CDati.TipoCampo.Elenco)
        Assert.NotEqual("", MMain.DB.CreaLista(S, "Zone", E))
        Dim F = EditorCampo(S, "clienti", "zona")
        F.TipoCampoAttuale = CDati.TipoCampo.Albero
        F.TipoCampoAttuale = CDati.TipoCampo.Elenco
        F.category1.ChildRows.OfType(Of EditorRow).First(Function(r) r.Tag = "elenco").Properties.Value = "Zone"
        F.SimpleButton4.PerformClick()
        Assert.True(F.CampoCorretto, MMain.FM.NavButton2.Caption)
        F.Close()
    End Sub

    ' A global counter field switched to text and back to counter in its editor keeps the counter picked.
    <Fact>
    Public Sub ContatoreDopoTestoSiSalvaColContatore()
        Dim S = Ambiente.NuovoSistema()
        Assert.True(S.EseguiSQL("INSERT INTO so_counters (gguid,eli,counterlabel,countervalue,countermask) VALUES ('k1',0,'fatture',0,'')", E, "T1"), E.MessaggioErrore)
        Assert.True(MMain.DB.CreaTabella("fatture", S, E), E.MessaggioErrore)
        Dim C As New CDati.CCampo(CDati.TipoCampo.ContatoreGlobale, "fatture", "numero", "numero")
        C.Parametri("gcounter") = "k1"
        Assert.True(MMain.DB.SalvaCampo(C, S, E, False), E.MessaggioErrore)
        Dim F = EditorCampo(S, "fatture", "numero")
        F.TipoCampoAttuale = CDati.TipoCampo.Testo
        F.TipoCampoAttuale = CDati.TipoCampo.ContatoreGlobale
        F.category1.ChildRows.OfType(Of EditorRow).First(Function(r) r.Tag = "contatore").Properties.Value = "fatture"
        F.SimpleButton4.PerformClick()
        Assert.True(F.CampoCorretto, MMain.FM.NavButton2.Caption)
        F.Close()
        Assert.Contains("""gcounter"":""k1""", CStr(S.Tabella("SELECT param FROM so_fields WHERE tablename='fatture' AND fieldname='numero'").Rows(0)(0)))
    End Sub

    ' A counter made with the "+" of the counter field's editor is the one the field saves.
    <Fact>
    Public Sub ContatoreNuovoDalPiuSiSalvaColCampo()
        Dim S = Ambiente.NuovoSistema()
        NuovaTabella(S, "fatture", "numero", CDati.TipoCampo.ContatoreGlobale)
        Dim F = EditorCampo(S, "fatture", "numero")
        Assert.True(MMain.FM.PaginaOpzioni.CEditorContatori1.CaricaContatori(E), E.MessaggioErrore)
        Rispondi(Of FInputBox)(Sub(I)
                                   I.Valore = "fatture"
                                   I.Close()
                               End Sub)
        Dim B As DevExpress.XtraEditors.Repository.RepositoryItemComboBox = F.category1.ChildRows.OfType(Of EditorRow).First(Function(r) r.Tag = "contatore").Properties.RowEdit
        B.RaiseButtonClick(Nothing, New DevExpress.XtraEditors.Controls.ButtonPressedEventArgs(B.Buttons(0)))
        Timers.ForEach(Sub(T) T.Stop())
        F.SimpleButton4.PerformClick()
        Assert.True(F.CampoCorretto, MMain.FM.NavButton2.Caption)
        F.Close()
        Dim K As String = S.Tabella("SELECT gguid FROM so_counters WHERE counterlabel='fatture'").Rows(0)(0)
        Assert.Contains("""gcounter"":""" & K & """", CStr(S.Tabella("SELECT param FROM so_fields WHERE tablename='fatture' AND fieldname='numero'").Rows(0)(0)))
    End Sub

    ' A list field switched to another list kind in its editor still shows the list picked.
    <Fact>
    Public Sub ElencoCambiatoDiGenereMostraLaLista()
        Dim S = Ambiente.NuovoSistema()
        Assert.True(MMain.DB.CreaTabella("clienti", S, E), E.MessaggioErrore)
        Dim C As New CDati.CCampo(CDati.TipoCampo.Elenco, "clienti", "zona", "zona")
        C.Parametri("glist") = MMain.DB.CreaLista(S, "Zone", E)
        Assert.True(MMain.DB.SalvaCampo(C, S, E, False), E.MessaggioErrore)
        Dim F = EditorCampo(S, "clienti", "zona")
        F.TipoCampoAttuale = CDati.TipoCampo.ElencoCheck
        Assert.Equal("Zone", F.category1.ChildRows.OfType(Of EditorRow).First(Function(r) r.Tag = "elenco").Properties.Value)
        F.Close()
    End Sub

    ' The numeric fields offered to a move list an integer field of the table once.
    <Fact>
    Public Sub CampoInteroUnaVoltaTraINumerici()
        Dim S = Ambiente.NuovoSistema()
        NuovaTabella(S, "articoli", "pezzi", CDati.TipoCampo.NumeroIntero)
        Assert.Single(S.ElencoCampiNumerici("articoli").Where(Function(c) c.NomeCampo = "pezzi"))
    End Sub

    ' A suspended document whose rows sum to a fractional quantity keeps it under a decimal-comma locale
    ' (ControllaDocumentiInSospeso, CDati.DocumentiInSospeso.vb:88).
    <Fact>
    Public Sub QuantitaSospesaFrazionariaConVirgolaLocale()
        Dim S = Ambiente.NuovoSistema()
        NuovaTabella(S, "righe", "qta", CDati.TipoCampo.NumeroVirgola)
        NuovaTabella(S, "ordini", "numero", CDati.TipoCampo.Testo)
        Assert.True(MMain.DB.CaricaTabelleBase(S, E), E.MessaggioErrore)
        Assert.True(S.EseguiSQL("INSERT INTO ordini (gguid,dsq1,dsq2) VALUES ('o1',1,1)", E, "T1"), E.MessaggioErrore)
        Assert.True(S.EseguiSQL("INSERT INTO righe (gguid,gguidp,qta,dsp) VALUES ('r1','o1',0,'{""C"":""qta"",""GU"":[{""Q1"":0.5,""Q2"":0.5}]}')", E, "T2"), E.MessaggioErrore)
        MMain.DB.DocumentiInSospesoDaControllare("o1") = New Object() {"ordini", "o1", "righe", -1, 1}
        Dim Prima As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("it-IT")
        Try
            Assert.True(MMain.DB.ControllaDocumentiInSospeso(S, E), E.MessaggioErrore)
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = Prima
        End Try
        Assert.Equal(0.5, CDbl(S.Tabella("SELECT dsq1 FROM ordini WHERE gguid='o1'").Rows(0)(0)))
    End Sub

    ' A quantity typed in a card row that takes a suspended document's row, with no document focused
    ' in the list, counts against that row.
    <Fact>
    Public Sub QuantitaSospesaModificataSenzaDocumentoAttuale()
        Dim S = Ambiente.NuovoSistema()
        NuovaTabella(S, "righe", "qta", CDati.TipoCampo.NumeroVirgola)
        NuovaTabella(S, "ordini", "cliente", CDati.TipoCampo.Testo)
        NuovaTabella(S, "righefatt", "qta", CDati.TipoCampo.NumeroVirgola)
        NuovaTabella(S, "fatture", "cliente", CDati.TipoCampo.Testo)
        Assert.True(S.EseguiSQL("UPDATE so_tables SET param='{""additionals_tables"":[""righefatt""],""DIS"":[{""TAAR"":""righefatt"",""TACONF"":""ordini"",""TARE"":""righe"",""TQTAR"":""[qta]"",""TQTRE"":""[qta]"",""CDESC"":"""",""CPCOL"":""[cliente]"",""TARC"":"""",""ARC"":"""",""ABBI"":[]}]}' WHERE tablename='fatture'", E, "T1"), E.MessaggioErrore)
        Assert.True(MMain.DB.CaricaTabelleBase(S, E), E.MessaggioErrore)
        MMain.FM = New FMain
        Dim D As CDettaglioMobile = MMain.FM.CaricaDettaglioMobile("fatture", "", E)
        Dim C As New CDocumentiSospeso With {.Dettaglio = D}
        Dim Doc As New CDocumentiSospeso.CSospeso.DatDocumento With {.GGUID = "o1", .Sospeso = C.Sospesi.Single}
        Doc.Righe.Add(New CDocumentiSospeso.CSospeso.DatRiga With {.GGUID = "r1", .Documento = Doc, .Qta1 = 5})
        C.ElencoDocumenti.Add(Doc)
        Dim Riga = D.TabelleAggiuntive("righefatt").AggiungiRiga()
        Riga("dsc") = "{""GU"":[{""G"":""r1""}]}" : Riga("qta") = 2
        C.ModificatoValoreTabella(D, D.TabelleAggiuntive("righefatt"), New CDati.CCampoControllo With {.NomeCampo = "qta"}, Riga)
        Assert.Equal(2, CDbl(Newtonsoft.Json.Linq.JObject.Parse(Riga("dsc"))("GU")(0)("Q1")))
    End Sub

    ' Striking rows still shown in the second grid when no document is current (e.g. after including a
    ' group) asks for a document instead of closing the program.
    <Fact>
    Public Sub DepennaRigheSenzaDocumentoAttuale()
        Ambiente.NuovoSistema()
        MMain.FM = New FMain
        Dim C As New CDocumentiSospeso
        Dim T As New DataTable
        For Each Nome In {"gguid", "xxqtausataxx", "xxqtausabilexx"} : T.Columns.Add(Nome) : Next
        T.Rows.Add("r1", 1, 0)
        Using F As New Form
            F.Controls.Add(C) : F.Show()
            C.Griglia2.DataSource = T
            C.SimpleButton2.PerformClick()
            C.SimpleButton3.PerformClick()
        End Using
        Assert.Equal("Selezionare documento da depennare!", MMain.FM.NavButton2.Caption)
        Assert.Equal(1, T.Rows.Count)
    End Sub

    ' Suspended documents whose rows are in the table they are looked up in (a row with a parent is a
    ' line of that parent): the row is read with all its columns and added to its document.
    <Fact>
    Public Sub RigaSospesaNellaStessaTabellaAggiuntaAlDocumento()
        Dim S = Ambiente.NuovoSistema()
        NuovaTabella(S, "ordini", "numero", CDati.TipoCampo.Testo)
        NuovaTabella(S, "righe", "cliente", CDati.TipoCampo.Testo, "qta", CDati.TipoCampo.NumeroVirgola)
        NuovaTabella(S, "righefatt", "qta", CDati.TipoCampo.NumeroVirgola)
        NuovaTabella(S, "fatture", "cliente", CDati.TipoCampo.Testo)
        Assert.True(S.EseguiSQL("UPDATE so_tables SET param='{""additionals_tables"":[""righefatt""],""DIS"":[{""TAAR"":""righefatt"",""TACONF"":""righe"",""CPCONF"":""[cliente]"",""TARE"":""righe"",""TQTAR"":""[qta]"",""TQTRE"":""[qta]"",""CDESC"":"""",""CPCOL"":""[cliente]"",""TARC"":"""",""ARC"":"""",""ABBI"":[],""SQL"":""""}]}' WHERE tablename='fatture'", E, "T1"), E.MessaggioErrore)
        Assert.True(S.EseguiSQL("INSERT INTO ordini (gguid,numero) VALUES ('o1','1')", E, "T2"), E.MessaggioErrore)
        Assert.True(S.EseguiSQL("INSERT INTO righe (gguid,gguidp,tap,cliente,qta) VALUES ('r1','o1','ordini','Rossi',5)", E, "T3"), E.MessaggioErrore)
        Assert.True(MMain.DB.CaricaTabelleBase(S, E), E.MessaggioErrore)
        MMain.FM = New FMain
        Dim D As CDettaglioMobile = MMain.FM.CaricaDettaglioMobile("fatture", "", E)
        Dim C As New CDocumentiSospeso With {.Dettaglio = D}
        MMain.FM.NavButton2.Caption = ""
        C.ValoreCambiato(New CDati.CCampoControllo With {.NomeCampo = "cliente", .ValoreCampo = "Rossi"}, True)
        Assert.Equal("o1", C.ElencoDocumenti.Single.GGUID)
        Assert.Equal(5, C.ElencoDocumenti.Single.Righe.Single.Qta1)
        Assert.Equal("", MMain.FM.NavButton2.Caption)
    End Sub
End Class
