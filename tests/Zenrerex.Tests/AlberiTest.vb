Imports System.Windows.Forms
Imports DevExpress.XtraTreeList.Nodes
Imports Zenrerex

''' <summary>The screens that show trees (users' permissions, Options > Trees, the tree field's picker, the view editor).</summary>
Public Class AlberiTest
    Private E As New CPocketSell.CErrore

    ''' <summary>A new database with table "clienti" and its field "nome", and a main window.</summary>
    Private Function Sistema() As CSistema
        Dim S = Ambiente.NuovoSistema()
        Assert.True(MMain.DB.CreaCategorie(S, E) AndAlso MMain.DB.CaricaCategorieUtenti(S, E), E.MessaggioErrore)
        Assert.True(MMain.DB.CreaTabella("clienti", S, E), E.MessaggioErrore)
        Assert.True(MMain.DB.SalvaCampo(New CDati.CCampo(CDati.TipoCampo.Testo, "clienti", "nome", "Nome"), S, E, False, False, False), E.MessaggioErrore)
        Assert.True(MMain.DB.CaricaTabelleBase(S, E), E.MessaggioErrore)
        MMain.FM = New FMain
        Return S
    End Function

    Private Shared Function Mostra(Of T As Control)(Editor As T) As T
        Dim F As New Form With {.Width = 900, .Height = 600}
        Editor.Dock = DockStyle.Fill : F.Controls.Add(Editor) : F.Show() : Application.DoEvents()
        Return Editor
    End Function

    ''' <summary>The next input boxes (NT.CINPUT) that open are answered in turn.</summary>
    Private Shared Sub Rispondi(ParamArray Risposte As String())
        Dim Coda As New Queue(Of String)(Risposte)
        Dim T As New Timer With {.Interval = 200}
        AddHandler T.Tick, Sub()
                               Dim F = Application.OpenForms.OfType(Of FInputBox).LastOrDefault(Function(x) x.Visible)
                               If F Is Nothing Then Return
                               F.Valore = Coda.Dequeue() : F.Close()
                               If Coda.Count = 0 Then T.Stop()
                           End Sub
        T.Start()
    End Sub

    ''' <summary>The button above the tree whose Tag is the given one, pressed.</summary>
    Private Shared Sub Premi(Albero As DevExpress.XtraTreeList.TreeList, Tag As Integer)
        Albero.Parent.Controls.OfType(Of DevExpress.XtraBars.Docking2010.WindowsUIButtonPanel).Single().Controls.OfType(Of Button).First(Function(b) CInt(CType(b.Tag, DevExpress.XtraBars.Docking2010.WindowsUIButton).Tag) = Tag).PerformClick()
    End Sub

    Private Shared Function Testi(Nodi As TreeListNodes) As String()
        Return Nodi.Select(Function(n) n.GetValue(0).ToString()).ToArray()
    End Function

    ' The Users page builds a node per user table, with a "Campi" group holding its fields, and
    ' shows the focused user's (the admin's) permission in each node.
    <Fact>
    Public Sub PermessiPerTabellaECampo()
        Sistema()
        Dim U = Mostra(New CEditorUtenti)
        Assert.True(U.CaricaUtenti(E), E.MessaggioErrore)
        Dim Tabella As TreeListNode = U.Albero.Nodes.Single(Function(n) CStr(n.GetValue(0)) = "clienti")
        Assert.Equal({"Campi"}, Testi(Tabella.Nodes))
        Assert.Contains("Nome", Testi(Tabella.Nodes(0).Nodes))
        Dim Si As String = UCase(MMain.NT.TR("YES"))
        Assert.Equal({Si, Si}, {Tabella.GetValue(1), Tabella.Nodes(0).Nodes(0).GetValue(1)})
    End Sub

    ' 3.x Options > Trees: a tree added (AggiungiAlbero) and two nodes added under its root (button 1)
    ' are saved in so_trees; the editor loaded again shows them under the root.
    <Fact>
    Public Sub AlberoConIsuoiNodi()
        Dim S = Sistema()
        Dim A = Mostra(New CEditorAlberi)
        Assert.True(A.CaricaAlberi(E), E.MessaggioErrore)
        Rispondi("Categorie")
        A.AggiungiAlbero()
        Assert.Equal({"Categorie"}, Testi(A.CsAlbero1.Albero.Nodes))
        Rispondi("Libri", "Dischi")
        Premi(A.CsAlbero1.Albero, 1)
        Premi(A.CsAlbero1.Albero, 1)
        Assert.Equal(3, S.Tabella("SELECT gguid FROM so_trees WHERE eli=0").Rows.Count)
        Assert.True(A.CaricaAlberi(E), E.MessaggioErrore)
        Dim Radice As TreeListNode = A.CsAlbero1.Albero.Nodes.Single()
        Assert.Equal("Categorie", Radice.GetValue(0))
        Assert.Equal({"Libri", "Dischi"}, Testi(Radice.Nodes))
    End Sub

    ' A tree field's button on a new card opens its picker (CBoxAlbero) with the tree's nodes under the
    ' root; the node clicked and OK fill the field and its gguid, which the card saves.
    <Fact>
    Public Sub SceltaDalCampoAlbero()
        Dim S = Sistema()
        For Each N In {({"r", "", "Generi", 1}), ({"a", "r", "Libri", 2}), ({"b", "r", "Dischi", 3}), ({"c", "b", "Jazz", 4})}
            Assert.True(S.EseguiSQL("INSERT INTO so_trees (gguid,tid,eli,arc,gguidp,ind,nodename,root) VALUES ('" & N(0) & "',1,0,0,'" & N(1) & "'," & N(3) & ",'" & N(2) & "'," & If(N(1) = "", 1, 0) & ")", E, "T1", False), E.MessaggioErrore)
        Next
        Dim Campo As New CDati.CCampo(CDati.TipoCampo.Albero, "clienti", "genere", "Genere")
        Campo.Parametri.Add("TREE", "r")
        Assert.True(MMain.DB.SalvaCampo(Campo, S, E, False, False, False) AndAlso MMain.DB.CaricaTabelleBase(S, E), E.MessaggioErrore)
        Dim D As IDettaglio = MMain.FM.AggiungiDettaglio(Nothing, "", New CDati.CModulo With {.NomeTabella = "clienti"}, Nothing, Nothing, E)
        Dim C As CAlbero = D.ElencoCampi("genere").Controllo
        Discendenti(C.TextEdit1).OfType(Of Button).First().PerformClick()
        Dim Box As CBoxAlbero = MMain.DB.BoxAlbero(C.Chiave)
        Assert.True(Box.Contenitore.Visible)
        Assert.Equal({"Libri", "Dischi"}, Testi(Box.Albero.Nodes))
        Assert.Equal({"Jazz"}, Testi(Box.Albero.Nodes(1).Nodes))
        ' OK lies inside the picker, which is as wide as the field.
        Assert.InRange(Box.PointToClient(Box.SimpleButton4.PointToScreen(New Drawing.Point(Box.SimpleButton4.Width, 0))).X, 0, Box.Width)
        Box.Albero.FocusedNode = Box.Albero.Nodes(1)
        GetType(Control).GetMethod("OnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Box.Albero, {EventArgs.Empty})
        Box.SimpleButton4.PerformClick()
        Assert.True(D.Salva(E), E.MessaggioErrore)
        Dim R As DataRow = S.Tabella("SELECT genere,gguid_genere FROM clienti").Rows(0)
        Assert.Equal({"Dischi", "b"}, {R(0).ToString, R(1).ToString})
    End Sub

    ''' <summary>The view editor of the section "Vista" opened from the menu.</summary>
    ' A menu section of type Vista with the views in Param, shown in the main window of a local account.
    Private Sub SezioneVista(S As CSistema, Param As String)
        Assert.True(S.EseguiSQL("INSERT INTO so_forms (gguid,tid,ind,displayable,clienttype,tablename,param,formlabel,formtype,formgroup,formicon,barbutton) VALUES ('sezione-vista',1,1,'7',31,'','" & Param & "','Vista'," & CInt(CDati.TipoModulo.Vista) & ",'',0,0)", E, "T1", False), E.MessaggioErrore)
        MMain.NT.AccountMCP("locale") = New CPocketSell.CSettaggi With {.NomeAccount = "locale"}
        MMain.NT.AccountAttuale = "locale"
        MMain.FM.Show()
    End Sub

    Private Shared Function ApriVista(S As CSistema, E As CPocketSell.CErrore) As CEditorVista
        Assert.True(MMain.DB.CaricaTabelleBase(S, E) AndAlso MMain.FM.GeneraMenu(True, E), E.MessaggioErrore)
        MMain.FM.SelezioneVoceMenu(MMain.FM.VociMenu.First(Function(v) v.Etichetta = "Vista"))
        Return Discendenti(MMain.FM.ContenitoreTAB.SelectedTabPage).OfType(Of CEditorVista).Single()
    End Function

    ' In a new view page (section of type Vista) the table chosen with the tree's "+" becomes a
    ' node and its fields are listed; the field ticked and the page saved, the section opened again shows
    ' the same tree and the table's records.
    <Fact>
    Public Sub VistaConLeSueTabelle()
        Dim S = Sistema()
        Assert.True(S.EseguiSQL("INSERT INTO clienti (gguid,nome) VALUES ('c1','Rossi')", E, "T1", False), E.MessaggioErrore)
        SezioneVista(S, "{}")
        Try
            Dim V = ApriVista(S, E)
            Dim T As New Timer With {.Interval = 200}
            AddHandler T.Tick, Sub()
                                   Dim F = Application.OpenForms.OfType(Of FSceltaSuTabella).LastOrDefault(Function(x) x.Visible)
                                   If F Is Nothing Then Return
                                   T.Stop()
                                   F.RigaSelezionata = F.CTabella1.TabellaDati.Rows.Cast(Of DataRow).First(Function(r) r("tablename").ToString = "clienti")
                                   F.SimpleButton4.PerformClick()
                               End Sub
            T.Start()
            Premi(V.Albero, 1)
            Assert.Equal({"clienti"}, Testi(V.Albero.Nodes))
            Dim Nome As DataRow = CType(V.Griglia.DataSource, DataTable).Select("fieldname='nome'").Single()
            Nome("seleziona") = True
            CType(V.ContenitoreVista, CVista).SimpleButton2.PerformClick()
            Assert.Contains("""VIEWS""", CStr(S.Tabella("SELECT param FROM so_forms WHERE gguid='sezione-vista'").Rows(0)(0)))
            MMain.FM.ContenitoreTAB.TabPages.Remove(MMain.FM.ContenitoreTAB.SelectedTabPage)
            V = ApriVista(S, E)
            Assert.Equal({"clienti"}, Testi(V.Albero.Nodes))
            Assert.Equal("Rossi", V.CTabella3.TabellaDati.Rows(0)("clienti.nome"))
        Finally
            MMain.FM.Dispose()
        End Try
    End Sub

    ' A view of customers with their orders: the second order of a customer has a row of its own that
    ' takes the customer's name from the row above. The name changed in that row's box and saved is the
    ' customer's.
    <Fact>
    Public Sub NomeCambiatoNellaRigaDelSecondoOrdine()
        Dim S = Sistema()
        Assert.True(MMain.DB.CreaTabella("ordini", S, E) AndAlso MMain.DB.SalvaCampo(New CDati.CCampo(CDati.TipoCampo.Testo, "ordini", "articolo", "Articolo"), S, E, False, False, False), E.MessaggioErrore)
        For Each Q In {"INSERT INTO clienti (gguid,nome) VALUES ('c1','Rossi')", "INSERT INTO ordini (gguid,gguidp,ind,articolo) VALUES ('o1','c1',1,'viti')", "INSERT INTO ordini (gguid,gguidp,ind,articolo) VALUES ('o2','c1',2,'bulloni')"}
            Assert.True(S.EseguiSQL(Q, E, "T1", False), E.MessaggioErrore)
        Next
        Dim Campo = Function(T As String, C As String) "{""gguid"":""" & C & """,""tablename"":""" & T & """,""fieldname"":""" & C & """,""sel"":true,""cond"":"""",""tfield"":0,""tcond"":0}"
        Dim Viste As String = "{""VIEWS"":[{""gguid"":""v1"",""title"":""Ordini"",""default"":true,""fields"":[" & Campo("clienti", "nome") & "," & Campo("ordini", "articolo") & "]," &
            """tables"":[{""gguid"":""n1"",""tname"":""clienti"",""fname"":"""",""fvalue"":"""",""snodes"":[{""gguid"":""n2"",""tname"":""ordini"",""fname"":""gguidp"",""fvalue"":""gguid"",""snodes"":[]}]}]}]}"
        SezioneVista(S, Viste)
        Try
            Dim V = ApriVista(S, E)
            Dim Righe = V.CTabella3.TabellaDati.Rows
            Assert.Equal({"Rossi", "Rossi"}, {Righe(0)("clienti.nome"), Righe(1)("clienti.nome")})
            Dim Box As New FBoxVista With {.VistaPadre = V, .Riga = Righe(1)}
            CType(Box.ElencoCampi("clienti.nome").Controllo, CTesto).TextEdit1.EditValue = "Bianchi"
            Assert.True(Box.Salva(E), E.MessaggioErrore)
            Assert.Equal("Bianchi", S.Tabella("SELECT nome FROM clienti WHERE gguid='c1'").Rows(0)(0))
        Finally
            MMain.FM.Dispose()
        End Try
    End Sub

    ' A field ticked in the view editor's field grid stays ticked when another table is removed from the tree.
    <Fact>
    Public Sub CampoSpuntatoRestaDopoLaRimozioneDiUnaTabella()
        Dim S = Sistema()
        Assert.True(MMain.DB.CreaTabella("ordini", S, E), E.MessaggioErrore)
        Dim Viste As String = "{""VIEWS"":[{""gguid"":""v1"",""title"":""Ordini"",""default"":true,""fields"":[],""tables"":[" &
            "{""gguid"":""n1"",""tname"":""clienti"",""fname"":"""",""fvalue"":"""",""snodes"":[]},{""gguid"":""n2"",""tname"":""ordini"",""fname"":"""",""fvalue"":"""",""snodes"":[]}]}]}"
        SezioneVista(S, Viste)
        Try
            Dim V = ApriVista(S, E)
            V.VistaEditazione = True : Application.DoEvents()
            CType(V.Griglia.DataSource, DataTable).Select("fieldname='nome'").Single()("seleziona") = True
            V.Albero.FocusedNode = V.Albero.Nodes(1)
            GetType(Control).GetMethod("OnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(V.Albero, {EventArgs.Empty})
            Premi(V.Albero, 2)
            Assert.Equal({"clienti"}, Testi(V.Albero.Nodes))
            Assert.True(CType(V.Griglia.DataSource, DataTable).Select("fieldname='nome'").Single()("seleziona"))
        Finally
            MMain.FM.Dispose()
        End Try
    End Sub

    ' A view of customers with their orders through the orders' link field: the error that stops the
    ' loading of the records is shown in the status bar.
    <Fact>
    Public Sub ErroreNelCaricamentoDellaVistaMostrato()
        Dim S = Sistema()
        Assert.True(MMain.DB.CreaTabella("ordini", S, E), E.MessaggioErrore)
        Dim Cliente As New CDati.CCampo(CDati.TipoCampo.SottoTabella, "ordini", "cliente", "Cliente")
        Cliente.Parametri.Add("ntab", "clienti")
        Assert.True(MMain.DB.SalvaCampo(Cliente, S, E, False), E.MessaggioErrore)
        Assert.True(S.EseguiSQL("INSERT INTO clienti (gguid,nome) VALUES ('c1','Rossi')", E, "T1", False), E.MessaggioErrore)
        Dim Viste As String = "{""VIEWS"":[{""gguid"":""v1"",""title"":""Clienti"",""default"":true,""fields"":[{""gguid"":""a"",""tablename"":""clienti"",""fieldname"":""nome"",""sel"":true,""cond"":"""",""tfield"":0,""tcond"":0}]," &
            """tables"":[{""gguid"":""n1"",""tname"":""clienti"",""fname"":"""",""fvalue"":"""",""snodes"":[{""gguid"":""n2"",""tname"":""ordini"",""fname"":""gguid_cliente"",""fvalue"":""gguid"",""snodes"":[]}]}]}]}"
        SezioneVista(S, Viste)
        Try
            ApriVista(S, E)
            Assert.Contains("cliente", MMain.FM.NavButton2.Caption)
        Finally
            MMain.FM.Dispose()
        End Try
    End Sub

    ' A view of customers, their orders and the orders' lines: a child table selected in the tree and
    ' removed is gone from under its parent, and from the view's tables.
    <Fact>
    Public Sub TabellaFigliaRimossaDallaVista()
        Dim S = Sistema()
        Assert.True(MMain.DB.CreaTabella("ordini", S, E) AndAlso MMain.DB.CreaTabella("righe", S, E), E.MessaggioErrore)
        Dim Viste As String = "{""VIEWS"":[{""gguid"":""v1"",""title"":""Ordini"",""default"":true,""fields"":[],""tables"":[{""gguid"":""n1"",""tname"":""clienti"",""fname"":"""",""fvalue"":"""",""snodes"":[" &
            "{""gguid"":""n2"",""tname"":""ordini"",""fname"":""gguidp"",""fvalue"":""gguid"",""snodes"":[{""gguid"":""n3"",""tname"":""righe"",""fname"":""gguidp"",""fvalue"":""gguid"",""snodes"":[]}]}]}]}]}"
        SezioneVista(S, Viste)
        Try
            Dim V = ApriVista(S, E)
            V.VistaEditazione = True : Application.DoEvents()
            V.Albero.FocusedNode = V.Albero.Nodes(0).Nodes(0)
            GetType(Control).GetMethod("OnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(V.Albero, {EventArgs.Empty})
            Premi(V.Albero, 2)
            Assert.Empty(V.Albero.Nodes(0).Nodes)
            Assert.Equal({"clienti"}, V.ElencoTabelle)
        Finally
            MMain.FM.Dispose()
        End Try
    End Sub

    ' A view of customers, their orders and the orders' lines, where two customers in a row have no
    ' orders: the rows are loaded with no error.
    <Fact>
    Public Sub ClientiSenzaOrdiniInFilaNellaVista()
        Dim S = Sistema()
        Assert.True(MMain.DB.CreaTabella("ordini", S, E) AndAlso MMain.DB.CreaTabella("righe", S, E), E.MessaggioErrore)
        For Each Q In {"INSERT INTO clienti (gguid,nome,ind) VALUES ('c1','Rossi',1)", "INSERT INTO clienti (gguid,nome,ind) VALUES ('c2','Verdi',2)"}
            Assert.True(S.EseguiSQL(Q, E, "T1", False), E.MessaggioErrore)
        Next
        Dim Viste As String = "{""VIEWS"":[{""gguid"":""v1"",""title"":""Ordini"",""default"":true,""fields"":[{""gguid"":""a"",""tablename"":""clienti"",""fieldname"":""nome"",""sel"":true,""cond"":"""",""tfield"":0,""tcond"":0}],""tables"":[{""gguid"":""n1"",""tname"":""clienti"",""fname"":"""",""fvalue"":"""",""snodes"":[" &
            "{""gguid"":""n2"",""tname"":""ordini"",""fname"":""gguidp"",""fvalue"":""gguid"",""snodes"":[{""gguid"":""n3"",""tname"":""righe"",""fname"":""gguidp"",""fvalue"":""gguid"",""snodes"":[]}]}]}]}]}"
        SezioneVista(S, Viste)
        Try
            MMain.FM.NavButton2.Caption = ""
            Dim V = ApriVista(S, E)
            Assert.Equal({"Rossi", "Verdi"}, V.CTabella3.TabellaDati.Rows.Cast(Of DataRow).Select(Function(r) r("clienti.nome").ToString).ToArray())
            Assert.Equal("", MMain.FM.NavButton2.Caption)
        Finally
            MMain.FM.Dispose()
        End Try
    End Sub

    ' A condition on a date field of a view's table: "equal" to a day, then "between" two days written
    ' with a comma, each keeps only the customers of those days.
    <Fact>
    Public Sub CondizioneSuUnaDataDellaVista()
        Dim S = Sistema()
        Assert.True(MMain.DB.SalvaCampo(New CDati.CCampo(CDati.TipoCampo.Data, "clienti", "nato", "Nato"), S, E, False, False, False), E.MessaggioErrore)
        For Each Q In {"INSERT INTO clienti (gguid,nome,nato,ind) VALUES ('c1','Rossi','2026-03-01 00:00:00',1)", "INSERT INTO clienti (gguid,nome,nato,ind) VALUES ('c2','Verdi','2026-05-01 00:00:00',2)", "INSERT INTO clienti (gguid,nome,nato,ind) VALUES ('c3','Bianchi','2026-09-01 00:00:00',3)"}
            Assert.True(S.EseguiSQL(Q, E, "T1", False), E.MessaggioErrore)
        Next
        SezioneVista(S, "{}")
        Try
            For Each Caso In {({"2026-05-01", "1"}, {"Verdi"}), ({"2026-02-01,2026-06-01", "7"}, {"Rossi", "Verdi"})}
                Dim Viste As String = "{""VIEWS"":[{""gguid"":""v1"",""title"":""Clienti"",""default"":true,""fields"":[" &
                    "{""gguid"":""nome"",""tablename"":""clienti"",""fieldname"":""nome"",""sel"":true,""cond"":"""",""tfield"":0,""tcond"":0}," &
                    "{""gguid"":""nato"",""tablename"":""clienti"",""fieldname"":""nato"",""sel"":false,""cond"":""" & Caso.Item1(0) & """,""tfield"":" & CInt(CDati.TipoCampo.Data) & ",""tcond"":" & Caso.Item1(1) & "}]," &
                    """tables"":[{""gguid"":""n1"",""tname"":""clienti"",""fname"":"""",""fvalue"":"""",""snodes"":[]}]}]}"
                Assert.True(S.EseguiSQL("UPDATE so_forms SET param='" & Viste & "' WHERE gguid='sezione-vista'", E, "T1", False), E.MessaggioErrore)
                Dim V = ApriVista(S, E)
                Assert.Equal(Caso.Item2, V.CTabella3.TabellaDati.Rows.Cast(Of DataRow).Select(Function(r) r("clienti.nome").ToString).ToArray())
                MMain.FM.ContenitoreTAB.TabPages.Remove(MMain.FM.ContenitoreTAB.SelectedTabPage)
            Next
        Finally
            MMain.FM.Dispose()
        End Try
    End Sub
End Class
