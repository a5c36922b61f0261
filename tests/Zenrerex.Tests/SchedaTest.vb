' Exercises the record card and the list page of a user table by working the program through its
' own menus and editors. Sezione builds a table with one field of each kind plus a menu section,
' then opens a new main window over them. NuovaScheda opens an unsaved card through the main
' window's popup verb and types values into its editors, and VoceMenuRiga rebuilds the list's
' right-click menu to find a verb's item. Tests chain these helpers, then check stored rows with
' Righe and the grid with Pagina. They all share MMain's main window and database, so Sezione runs
' before the helpers that need that window; later tests also drive custom panels, decimal parsing
' and an allocator.
Imports DevExpress.XtraBars
Imports Zenrerex

''' <summary>
''' Records of a user table with a field of each kind and a menu section: the card saves and shows
''' them again, the list page's and the main window's popup verbs run their code.
''' </summary>
Public Class SchedaTest
    ''' <summary>
    ''' Passed to the program's calls throughout; assertions give its MessaggioErrore as the failure
    ''' text, so a broken step shows the program's own reason.
    ''' </summary>
    Private E As New CPocketSell.CErrore

    ''' <summary>Table "clienti", its fields and section made as the program makes them, in a new main window.</summary>
    Private Function Sezione(Optional Obbligatorio As String = "") As FMain.CVoceMenu
        MMain.FM = Nothing ' the window of an earlier test shows another database
        ' Each call gives a new system, and the table, list and section below are made in that
        ' one.
        Dim S As CSistema = Ambiente.NuovoSistema()
        Assert.True(MMain.DB.CreaTabella("clienti", S, E), E.MessaggioErrore)
        ' The list is made before the fields because the string it returns becomes the "glist"
        ' parameter of the Elenco field.
        Dim Lista As String = MMain.DB.CreaLista(S, "colori", E)
        ' Each pair holds a field name, which is also used as the label, and the field's kind.
        ' Only the field whose name equals Obbligatorio is required, so without the argument no
        ' field is.
        For Each C In {({"nome", CDati.TipoCampo.Testo}), ({"eta", CDati.TipoCampo.NumeroIntero}), ({"nascita", CDati.TipoCampo.Data}), ({"colore", CDati.TipoCampo.Elenco}), ({"attivo", CDati.TipoCampo.Check})}
            Dim Campo As New CDati.CCampo With {.NomeCampo = C(0), .NomeTabella = "clienti", .EtichettaCampo = C(0), .TipoCampo = C(1), .VisualizzaColonna = True, .Obbligatorio = (C(0) = Obbligatorio)}
            If C(1) = CDati.TipoCampo.Elenco Then Campo.Parametri.Add("glist", Lista)
            Assert.True(MMain.DB.SalvaCampo(Campo, S, E, False), E.MessaggioErrore)
        Next
        ' The section is written straight into so_forms on table clienti. Only after that are the
        ' base tables reloaded and a new FMain made, so GeneraMenu builds its entries from data
        ' that include the section.
        Assert.True(S.EseguiSQL("INSERT INTO so_forms (gguid,tid,ind,displayable,clienttype,tablename,param,formlabel,formtype,formgroup,formicon,barbutton) VALUES ('sezione-clienti',1,1,'7',31,'clienti','{}','Clienti',2,'',0,0)", E, "T1", False), E.MessaggioErrore)
        Assert.True(MMain.DB.CaricaTabelleBase(S, E), E.MessaggioErrore)
        MMain.FM = New FMain
        Assert.True(MMain.FM.GeneraMenu(True, E), E.MessaggioErrore)
        ' The table gets more than one menu entry: Cestino = 0 picks the normal list, while the
        ' entry with Cestino = 1 is the trash view that the trash test opens.
        Return MMain.FM.VociMenu.First(Function(V) V.Modulo.NomeTabella = "clienti" AndAlso V.Cestino = 0)
    End Function

    ''' <summary>A new card from the main window's "+" menu (verb AGGIUNGID), values typed in its editors.</summary>
    Private Function NuovaScheda(Voce As FMain.CVoceMenu, Nome As String) As IDettaglio
        ' Counted before the click, so the assertion proves the verb opened exactly one new form.
        Dim Prima As Integer = MMain.FormAttivi.Count
        ' The item's tag holds the verb and the section's GGUIDModulo. PremoBottonePOP is attached
        ' by hand so that PerformClick runs the same handler a popup click would.
        Dim B As BarItem = MMain.FM.AggiungiVocePopMenu("", {"AGGIUNGID", Voce.Modulo.GGUIDModulo}, Nothing, False)
        AddHandler B.ItemClick, AddressOf MMain.FM.PremoBottonePOP
        B.PerformClick()
        Assert.Equal(Prima + 1, MMain.FormAttivi.Count)
        ' The card is the first control of the last opened form. Its empty GGUID marks a record
        ' not yet saved; Salva fills it later.
        Dim D As CDettaglioMobile = MMain.FormAttivi.Last.Controls(0)
        Assert.Equal("", D.GGUID)
        ' Values go through each editor's own control, as a user would type them, so Salva must
        ' read them back from the editors. The list field takes its value as text and the check
        ' field as Checked.
        CType(D.ElencoCampi("nome").Controllo, CTesto).TextEdit1.EditValue = Nome
        CType(D.ElencoCampi("eta").Controllo, CNumeroIntero).TextEdit1.EditValue = 42
        CType(D.ElencoCampi("nascita").Controllo, CDataV).TextEdit1.EditValue = New Date(1980, 5, 17)
        CType(D.ElencoCampi("colore").Controllo, CElenco).TextEdit1.Text = "rosso"
        CType(D.ElencoCampi("attivo").Controllo, CCheck).TextEdit1.Checked = True
        Return D
    End Function

    Private Function Pagina() As CAnagrafica
        ' Single fails the test unless exactly one open tab page holds a CAnagrafica as its first
        ' control.
        Return MMain.FM.ContenitoreTAB.TabPages.Cast(Of DevExpress.XtraTab.XtraTabPage).Select(Function(P) P.Controls(0)).OfType(Of CAnagrafica).Single
    End Function

    ''' <summary>The row menu of the list's first row (as a right click builds it); the item of a verb, Nothing if not offered.</summary>
    Private Function VoceMenuRiga(Verbo As String) As BarItem
        Dim A As CAnagrafica = Pagina()
        ' Row 0 is selected before the menu is built, as a right click does; the search below
        ' reads the resulting items from MMain.FM.BottoniMenuPop.
        A.CTabella1.VistaGriglia.SelectRow(0)
        A.CreaMenuDestro(A.CTabella1.VistaGriglia.GetDataRow(0), False)
        ' Cerca descends into each sub-menu through its links and yields the first item whose Tag
        ' is an object array with the verb first. With no match it gives Nothing, which is how a
        ' verb's absence is asserted.
        Dim Cerca As Func(Of IEnumerable(Of BarItem), BarItem) =
            Function(Voci) Voci.Select(Function(B) If(TypeOf B Is BarSubItem, Cerca(CType(B, BarSubItem).LinksPersistInfo.Select(Function(L) L.Item)), If(TypeOf B.Tag Is Object() AndAlso CStr(B.Tag(0)) = Verbo, B, Nothing))).FirstOrDefault(Function(B) B IsNot Nothing)
        Return Cerca(MMain.FM.BottoniMenuPop)
    End Function

    Private Function Righe() As DataRowCollection
        ' Reads the table itself rather than the grid, so trashed rows that the list hides are
        ' still counted.
        Return MMain.NT.Sistema.Tabella("SELECT * FROM clienti").Rows
    End Function

    <Fact>
    Public Sub SchedaSalvaERiapreOgniTipoDiCampo()
        Dim Voce As FMain.CVoceMenu = Sezione()
        ' The list page is opened first so the saved record can be seen in its grid at the end.
        MMain.FM.SelezioneVoceMenu(Voce)
        Dim D As IDettaglio = NuovaScheda(Voce, "Mario")
        Assert.True(D.MODATT)
        Assert.True(D.Salva(E), E.MessaggioErrore)
        ' Salva assigns the new row's GGUID, which is kept to reopen the record after the card is
        ' closed.
        Dim G As String = D.GGUID
        Assert.NotEqual("", G)
        Assert.True(D.ChiudiDettaglio(E), E.MessaggioErrore)

        ' Reopening by GGUID loads the stored row into a new card, so each assertion checks a
        ' value's round trip through the database. Controllo(False) reads the editor's value, and
        ' the check field comes back as 1.
        Dim R As IDettaglio = MMain.FM.AggiungiDettaglio(Nothing, G, Voce.Modulo, Nothing, Nothing, E)
        Assert.IsType(Of CDettaglioMobile)(R)
        Assert.Equal("Mario", R.ElencoCampi("nome").Controllo(False))
        Assert.Equal(42, CInt(R.ElencoCampi("eta").Controllo(False)))
        Assert.Equal(New Date(1980, 5, 17), CDate(R.ElencoCampi("nascita").Controllo(False)))
        Assert.Equal("rosso", R.ElencoCampi("colore").Controllo(False))
        Assert.Equal(1, CInt(R.ElencoCampi("attivo").Controllo(False)))
        ' The list that has been open since the start shows the saved row, so saving also reached
        ' the list page.
        Assert.Equal(1, Pagina().CTabella1.VistaGriglia.RowCount)
        Assert.True(R.ChiudiDettaglio(E), E.MessaggioErrore)
    End Sub

    <Fact>
    Public Sub CampoObbligatorioVuotoRifiutaIlSalvataggio()
        ' Only "nome" is required and NuovaScheda types an empty name. Salva must therefore fail
        ' with the translated required-field message and leave the table empty.
        Dim D As IDettaglio = NuovaScheda(Sezione("nome"), "")
        Assert.False(D.Salva(E))
        Assert.Contains(MMain.NT.TR("FIELDOBBLIGATORYNO"), E.MessaggioErrore)
        Assert.Equal(0, Righe.Count)
        Assert.True(D.ChiudiDettaglio(E), E.MessaggioErrore)
    End Sub

    <Fact>
    Public Sub CestinoRipristinoEliminazioneDallaLista()
        Dim Voce As FMain.CVoceMenu = Sezione()
        Dim D As IDettaglio = NuovaScheda(Voce, "Anna")
        Assert.True(D.Salva(E), E.MessaggioErrore)
        Assert.True(D.ChiudiDettaglio(E), E.MessaggioErrore)
        MMain.FM.SelezioneVoceMenu(Voce)
        ' The free version offers deleting for good but no trash
        Assert.Null(VoceMenuRiga("METTIINCESTINO"))
        Assert.NotNull(VoceMenuRiga("ELIMINADEFINITIVAMENTE"))
        Try
            ' SuperU is set inside Try so that Finally turns it off even when an assertion fails.
            ' The menu is then rebuilt under the new setting, and Voce is taken from the new
            ' VociMenu.
            MMain.NT.SuperU = True
            Assert.True(MMain.FM.GeneraMenu(True, E), E.MessaggioErrore)
            Voce = MMain.FM.VociMenu.First(Function(V) V.Modulo.NomeTabella = "clienti" AndAlso V.Cestino = 0)
            MMain.FM.SelezioneVoceMenu(Voce)
            VoceMenuRiga("METTIINCESTINO").PerformClick()
            ' Trashing only sets eli to 1: the row stays in the table, while the normal list no
            ' longer shows it.
            Assert.Equal(1, CInt(Righe(0)("eli")))
            Assert.Equal(0, Pagina().CTabella1.VistaGriglia.RowCount)

            ' The Cestino = 1 entry is the trash view of the same table. Restoring sets eli back
            ' to 0, so the row leaves the trash list and its count is again 0.
            MMain.FM.SelezioneVoceMenu(MMain.FM.VociMenu.First(Function(V) V.Modulo.NomeTabella = "clienti" AndAlso V.Cestino = 1))
            VoceMenuRiga("RIPRISTINA").PerformClick()
            Assert.Equal(0, CInt(Righe(0)("eli")))
            Assert.Equal(0, Pagina().CTabella1.VistaGriglia.RowCount)
        Finally
            MMain.NT.SuperU = False
        End Try
        ' With SuperU off again, deleting for good removes the row from the table itself, not only
        ' from the list.
        MMain.FM.SelezioneVoceMenu(Voce)
        VoceMenuRiga("ELIMINADEFINITIVAMENTE").PerformClick()
        Assert.Equal(0, Righe.Count)
        Assert.Equal(0, Pagina().CTabella1.VistaGriglia.RowCount)
    End Sub

    <Fact>
    Public Sub DuplicaRigaApreUnaCopiaNonSalvata()
        Dim Voce As FMain.CVoceMenu = Sezione()
        Dim D As IDettaglio = NuovaScheda(Voce, "Luca")
        Assert.True(D.Salva(E), E.MessaggioErrore)
        Assert.True(D.ChiudiDettaglio(E), E.MessaggioErrore)
        MMain.FM.SelezioneVoceMenu(Voce)
        ' DUPLICARIGA opens a copy holding the row's values but an empty GGUID. The table keeps
        ' one row until the copy is saved, and has two after.
        VoceMenuRiga("DUPLICARIGA").PerformClick()
        Dim Copia As IDettaglio = MMain.FormAttivi.Last.Controls(0)
        Assert.Equal("", Copia.GGUID)
        Assert.Equal("Luca", Copia.ElencoCampi("nome")(False))
        Assert.Equal(42, CInt(Copia.ElencoCampi("eta")(False)))
        Assert.Equal(1, Righe.Count)
        Assert.True(Copia.Salva(E), E.MessaggioErrore)
        Assert.Equal(2, Righe.Count)
    End Sub

    ''' <summary>A row changed elsewhere (as a document's save sends it) reaches the open list although an empty tab comes before it.</summary>
    <Fact>
    Public Sub RigaAggiornataRaggiungeLaListaDopoUnaPaginaVuota()
        ' Only the section is needed here. The row is written by SQL, so the list can show it only
        ' through AggiornaAnagrafiche.
        Sezione()
        Dim A As CAnagrafica = Pagina()
        ' A blank page at index 0, with no controls, comes before the list's tab, so the update
        ' must pass over it to reach the list.
        MMain.FM.ContenitoreTAB.TabPages.Insert(0, New DevExpress.XtraTab.XtraTabPage)
        Assert.True(MMain.NT.Sistema.EseguiSQL("INSERT INTO clienti (gguid,tid,eli,arc,ut,uta,ind,nome) VALUES ('g1',1,0,0,'','',1,'Rossi')", E, "T1", False), E.MessaggioErrore)
        Assert.True(MMain.FM.AggiornaAnagrafiche("clienti", Righe(0), E), E.CodiceErrore & " " & E.MessaggioErrore)
        Assert.Equal(1, A.CTabella1.VistaGriglia.RowCount)
    End Sub

    ''' <summary>A custom panel whose Load and Delete fail with its own message.</summary>
    Private Class PannelloCheNonCarica
        Implements IPanelE
        Public Property GGUID As String Implements IPanelE.GGUID
        Public Property SEED As String = "*" Implements IPanelE.SEED
        Public Property TableName As String = "clienti" Implements IPanelE.TableName
        Public Property PanelName As String Implements IPanelE.PanelName
        Public Property PanelControl As Windows.Forms.Control Implements IPanelE.PanelControl
        Public Property Detail As CZenrerex.CDetail Implements IPanelE.Detail
        Public Property N4 As CZenrerex Implements IPanelE.N4
        Public Property Version As Integer Implements IPanelE.Version
        ''' <summary>
        ''' Load records its message and returns False. Delete calls Load, so a failed delete
        ''' reports the same text, which both panel tests look for.
        ''' </summary>
        Public Function Load(errorn As CZenrerex.CError) As Boolean Implements IPanelE.Load
            errorn.Message = "archivio del pannello assente"
            Return False
        End Function
        Public Function Save(errorn As CZenrerex.CError) As Boolean Implements IPanelE.Save
            Return True
        End Function
        Public Function Setup(errorn As CZenrerex.CError) As Boolean Implements IPanelE.Setup
            Return True
        End Function
        Public Function Update(errorn As CZenrerex.CError) As Boolean Implements IPanelE.Update
            Return True
        End Function
        Public Function Delete(errorn As CZenrerex.CError) As Boolean Implements IPanelE.Delete
            Return Load(errorn)
        End Function
    End Class

    ''' <summary>A saved record's card reloaded with a panel that cannot load gives the panel's message.</summary>
    <Fact>
    Public Sub PannelloCheNonCaricaDaIlSuoErrore()
        Sezione()
        Assert.True(MMain.NT.Sistema.EseguiSQL("INSERT INTO clienti (gguid,tid,eli,arc,ut,uta,ind,nome) VALUES ('g1',1,0,0,'','',1,'Rossi')", E, "T1", False), E.MessaggioErrore)
        Dim D As CDettaglioMobile = MMain.FM.CaricaDettaglioMobile("clienti", "g1", E)
        ' The panel is added after the card is loaded. CaricaDettaglio then reloads the card with
        ' the panel in ListaPannelli, and only the panel's message in E is checked.
        D.ListaPannelli.Add(New PannelloCheNonCarica)
        MMain.DB.CaricaDettaglio(MMain.NT.Sistema, D, E)
        Assert.Contains("archivio del pannello assente", E.MessaggioErrore)
    End Sub

    ''' <summary>A record put in the trash with a panel that cannot delete gives the panel's message.</summary>
    <Fact>
    Public Sub PannelloCheNonEliminaDaIlSuoErrore()
        Sezione()
        Assert.True(MMain.NT.Sistema.EseguiSQL("INSERT INTO clienti (gguid,tid,eli,arc,ut,uta,ind,nome) VALUES ('g1',1,0,0,'','',1,'Rossi')", E, "T1", False), E.MessaggioErrore)
        Dim D As IDettaglio = MMain.FM.CaricaDettaglioMobile("clienti", "g1", E)
        D.ListaPannelli.Add(New PannelloCheNonCarica)
        ' Trashing must stop with False when a panel's Delete fails, and it must carry the panel's
        ' own message.
        Assert.False(MMain.DB.EliminaPerCestino(MMain.NT.Sistema, D, E))
        Assert.Contains("archivio del pannello assente", E.MessaggioErrore)
    End Sub

    ''' <summary>An amount given as text with the local decimal comma keeps its cents in the card's field.</summary>
    <Fact>
    Public Sub ImportoConVirgolaLocaleTieneIDecimali()
        ' The thread's culture is kept and restored in Finally, so the tests after this one run
        ' under the culture they started with.
        Dim Prima As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
        ' Under it-IT the comma is the decimal separator, so "12,5" must be stored as 12.5 and
        ' keep its fraction.
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("it-IT")
        Try
            Dim Importo As New CDati.CCampoControllo With {.NomeCampo = "importo", .TipoCampo = CDati.TipoCampo.Valuta}
            Importo(False) = "12,5"
            Assert.Equal(12.5, CDbl(Importo(False)))
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = Prima
        End Try
    End Sub

    ''' <summary>An amount in the millions split by an allocator keeps its cents in every share.</summary>
    <Fact>
    Public Sub RipartitoreTieneICentesimi()
        Dim S As CSistema = Ambiente.NuovoSistema()
        For Each C In {({"fatture", "data", CDati.TipoCampo.Data}), ({"fatture", "importo", CDati.TipoCampo.Valuta}), ({"fatture", "pagato", CDati.TipoCampo.Check}), ({"fatture", "piano", CDati.TipoCampo.RipartitoreValore}),
                       ({"rate", "scadenza", CDati.TipoCampo.Data}), ({"rate", "quota", CDati.TipoCampo.Valuta}), ({"rate", "pagata", CDati.TipoCampo.Check})}
            ' A table is created only when its name is not yet listed, so the later fields of the
            ' same table only add columns.
            If Not S.ListaTabelle.Contains(C(0)) Then Assert.True(MMain.DB.CreaTabella(C(0), S, E), E.MessaggioErrore)
            Assert.True(MMain.DB.SalvaCampo(New CDati.CCampo With {.NomeTabella = C(0), .NomeCampo = C(1), .EtichettaCampo = C(1), .TipoCampo = C(2), .VisualizzaColonna = True}, S, E, False), E.MessaggioErrore)
        Next
        ' The allocator "30-70" has two entries, with P 30 and 70. 1234567.89 × 30/100 =
        ' 370370.367 and 1234567.89 × 70/100 = 864197.523. These are the quotas asserted below,
        ' and they add back to 1234567.89.
        Assert.True(S.EseguiSQL("INSERT INTO so_allocators (gguid,eli,ind,allocatorname,allocatorvalue) VALUES ('piano3070',0,1,'30-70','[{""P"":30,""G"":0,""F"":0},{""P"":70,""G"":30,""F"":0}]')", E, "T1", False), E.MessaggioErrore)
        Assert.True(MMain.DB.CaricaTabelleBase(S, E), E.MessaggioErrore)
        MMain.FM = New FMain
        ' A card built on fatture's table definition without any window. Its fields are set as
        ' plain values, and "piano" names the allocator by its allocatorname.
        Dim D As New CDettaglioMobile With {.TabellaDB = MMain.DB.CreaCTabellaDB(S, "fatture")}
        D.ElencoCampi("data")(False) = New Date(2026, 3, 1)
        D.ElencoCampi("importo")(False) = 1234567.89
        D.ElencoCampi("pagato")(False) = False
        D.ElencoCampi("piano")(False) = "30-70"
        ' As the full card joins the split of its table's SPLIT parameter (CDettaglio.vb:502-508).
        Dim LL As New CLRipartitore With {.Struttura = Newtonsoft.Json.Linq.JObject.Parse("{""DES"":""Rate"",""DAT"":{""A"":1,""TAA"":""rate"",""CDP"":""[data]"",""CVP"":""[importo]"",""PAP"":""[pagato]"",""CRIP"":""[piano]"",""CDA"":""[scadenza]"",""CVA"":""[quota]"",""PAA"":""[pagata]"",""RIB"":0,""ABBI"":[]}}")}
        LL.Dettaglio = D
        ' Reporting the amount as changed makes the allocator fill one rate row per share.
        ' Rounding to three places absorbs floating-point noise, while a share cut to whole units
        ' would fail the assertion.
        Assert.True(LL.ValoreCambiato(D.ElencoCampi("importo"), E), E.MessaggioErrore)
        Assert.Equal({370370.367, 864197.523}, LL.CTabella1.TabellaDati.Rows.Cast(Of DataRow).Select(Function(R) Math.Round(CDbl(R("quota")), 3)))
    End Sub
End Class
