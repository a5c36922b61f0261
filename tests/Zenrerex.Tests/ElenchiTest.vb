Imports Zenrerex
Imports System.Drawing
Imports System.Windows.Forms

''' <summary>Section pages (lists, editable grids, calendar, map, gallery, views, dashboard, welcome) opened as the main window opens them.</summary>
Public Class ElenchiTest

    ' A table with a text and a date field, three rows, and a section of the given type on it, opened from the menu.
    Private Shared Function Apri(Tipo As CDati.TipoModulo, Optional Param As String = "{}", Optional Tabella As String = "clienti") As Control
        Dim S As CSistema = Ambiente.NuovoSistema()
        Dim E As New CPocketSell.CErrore
        MMain.FM = New FMain
        Assert.True(MMain.DB.CreaCategorie(S, E) AndAlso MMain.DB.CaricaCategorieUtenti(S, E), E.MessaggioErrore)
        Assert.True(MMain.DB.CreaTabella(Tabella, S, E), E.MessaggioErrore)
        ' Shown, visible and editable for the user's category, as the field editor saves them.
        Dim Cat As Double = MMain.DB.GeneraBitWiseCategorieUtenti(S, MMain.DB.GeneraStringaCategorieUtenti(S, S.CategoriaUtente))
        Assert.True(MMain.DB.SalvaCampo(New CDati.CCampo(CDati.TipoCampo.Testo, Tabella, "nome", "Nome") With {.VisualizzaColonna = True, .Visualizzabile = Cat, .Editabile = Cat}, S, E, False, False, False), E.MessaggioErrore)
        Assert.True(MMain.DB.SalvaCampo(New CDati.CCampo(CDati.TipoCampo.Data, Tabella, "quando", "Quando") With {.VisualizzaColonna = True, .Visualizzabile = Cat, .Editabile = Cat}, S, E, False, False, False), E.MessaggioErrore)
        Assert.True(MMain.DB.SalvaCampo(New CDati.CCampo(CDati.TipoCampo.PosizioneGeografica, Tabella, "sede", "Sede") With {.VisualizzaColonna = True, .Visualizzabile = Cat, .Editabile = Cat}, S, E, False, False, False), E.MessaggioErrore)
        Assert.True(MMain.DB.SalvaCampo(New CDati.CCampo(CDati.TipoCampo.Immagine, Tabella, "foto", "Foto") With {.VisualizzaColonna = True, .Visualizzabile = Cat, .Editabile = Cat}, S, E, False, False, False), E.MessaggioErrore)
        For Each N In {"Rossi", "Bianchi", "Verdi"}
            Assert.True(S.EseguiSQL("INSERT INTO " & Tabella & " (gguid,nome,quando,lat_sede,lng_sede) VALUES ('" & N & "','" & N & "'," & MMain.NT.NDATASQL(Date.Today.AddHours(10), S.TipoDB) & "," & N.Length & ",11)", E, "T1"), E.MessaggioErrore)
        Next
        Dim Editor As New CEditorSezioni
        Using F As New Form
            F.Controls.Add(Editor)
            F.Show()
            Assert.True(Editor.CaricaModuli(E), E.MessaggioErrore)
            Dim Righe As Integer = Editor.CTabella4.TabellaDati.Rows.Count
            Editor.CTabella4.AggiungiRiga()
            Dim R As DataRow = Editor.CTabella4.TabellaDati.Rows(Righe)
            R("formlabel") = "Sezione" : R("tablename") = Tabella
            R("ttipo_modulo") = MMain.DB.TipiModuli.First(Function(t) MMain.DB.TipiModuliTONumero(t(0)) = Tipo)(0)
            R("tvisualizzabile") = MMain.DB.GeneraStringaCategorieUtenti(S, S.CategoriaUtente)
            R("ttipo_client") = MMain.DB.GeneraStringaCategorieClient(1)
            R("param") = Param : R("NN") = True
            Assert.True(Editor.Salva(E), E.MessaggioErrore)
        End Using
        Assert.True(MMain.FM.GeneraMenu(True, E), E.MessaggioErrore)

        MMain.FM.SelezioneVoceMenu(MMain.FM.VociMenu.First(Function(v) v.Etichetta = "Sezione"))
        Return MMain.FM.ContenitoreTAB.SelectedTabPage.Controls(0)
    End Function

    ' A popup menu verb pressed on the page, as the page's menu items call it.
    Private Shared Sub Verbo(P As IPagina, ParamArray Tag() As Object)
        Dim B = MMain.FM.AggiungiVocePopMenu("x", Tag, Nothing, True)
        P.PremoBottonePOP(B, New DevExpress.XtraBars.ItemClickEventArgs(B))
    End Sub

    ' The first control of a type on the page (the calendar, map and gallery are the page's own controls).
    Private Shared Function Trova(Of T As Control)(C As Control, Optional Vale As Func(Of T, Boolean) = Nothing) As T
        For Each F As Control In C.Controls
            If TypeOf F Is T AndAlso (Vale Is Nothing OrElse Vale(F)) Then Return F
            Dim X As T = Trova(F, Vale)
            If X IsNot Nothing Then Return X
        Next
        Return Nothing
    End Function

    Private Shared Function Righe(Sql As String) As DataTable
        Return MMain.NT.Sistema.Tabella(Sql)
    End Function

    ' Typing in the list's filter row keeps the rows that begin with the text.
    <Fact>
    Public Sub CercaFiltraElenco()
        Dim A As CAnagrafica = Apri(CDati.TipoModulo.Anagrafica)
        Dim V = A.CTabella1.VistaGriglia
        Assert.Equal(3, V.RowCount)
        Dim Filtri = A.CTabella1.Griglia.Controls.OfType(Of Panel).Single().Controls.OfType(Of TextBox)()
        Filtri.Single(Function(t) CType(t.Tag, DataGridViewColumn).DataPropertyName = "nome").Text = "ro"
        Assert.Equal("Rossi", V.GetDataRow(0)("nome"))
        Assert.Equal(1, V.RowCount)
    End Sub

    ' The list of a table with an image field shows its rows, which have no picture yet, and a double-click
    ' with the left button on a row opens its record.
    <Fact>
    Public Sub ElencoConImmagineApreRecordConDoppioClick()
        Apri(CDati.TipoModulo.Anagrafica)
        ' Opened from the menu of the main window on screen, after the sections were saved and the menu made again.
        MMain.NT.AccountMCP("locale") = New CPocketSell.CSettaggi With {.NomeAccount = "locale"}
        MMain.NT.AccountAttuale = "locale"
        MMain.FM.Show() : Application.DoEvents()
        MMain.FM.ApriOpzioni()
        Dim E As New CPocketSell.CErrore
        ' As the Forms tab's Save does (COpzioni.vb:628-631).
        MMain.NT.Sistema.ElencoTabelle.Clear()
        MMain.DB.CaricaTabelleBase(MMain.NT.Sistema, E)
        Assert.True(MMain.FM.GeneraMenu(False, E), E.MessaggioErrore)
        MMain.FM.SelezioneVoceMenu(MMain.FM.VociMenu.First(Function(v) v.Etichetta = "Sezione"))
        Dim A As CAnagrafica = MMain.FM.ContenitoreTAB.SelectedTabPage.Controls(0)
        Application.DoEvents()
        Dim T = A.CTabella1.Griglia.Controls.OfType(Of DataGridView).Single()
        Dim Foto = T.Columns.OfType(Of DataGridViewImageColumn).Single()
        Assert.All(T.Rows.Cast(Of DataGridViewRow), Sub(R) Assert.IsAssignableFrom(Of Image)(R.Cells(Foto.Index).FormattedValue))
        Dim Prima As Integer = MMain.FormAttivi.Count
        Dim C = T.GetCellDisplayRectangle(0, 1, False)
        ' The first click of the double-click opens no editor in the read-only list.
        Dim Nome As Integer = T.Columns("nome").Index
        T.CurrentCell = T(Nome, 1)
        GetType(DataGridView).GetMethod("OnCellClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(T, {New DataGridViewCellEventArgs(Nome, 1)})
        Assert.False(T.IsCurrentCellInEditMode)
        GetType(Control).GetMethod("OnDoubleClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(T, {New MouseEventArgs(MouseButtons.Left, 2, C.X + 2, C.Y + 2, 0)})
        Assert.Equal(Prima + 1, MMain.FormAttivi.Count)
        Assert.Equal(A.CTabella1.VistaGriglia.GetDataRow(1)("gguid"), CType(MMain.FormAttivi.Last.Controls(0), CDettaglioMobile).GGUID)
        MMain.FM.Hide()
    End Sub

    ' The list's print preview shows its rows on a landscape page, with no printer installed.
    <Fact>
    Public Sub StampaElencoInOrizzontale()
        Dim A As CAnagrafica = Apri(CDati.TipoModulo.Anagrafica)
        Dim Pagine As New List(Of Bitmap)
        Dim Tm As New Timer With {.Interval = 200}
        AddHandler Tm.Tick, Sub()
                                Dim F = Application.OpenForms.Cast(Of Form).LastOrDefault(Function(x) x.Modal AndAlso x.Visible)
                                If F Is Nothing Then Return
                                Tm.Stop()
                                For Each P In Ambiente.Discendenti(F).OfType(Of FlowLayoutPanel).SelectMany(Function(L) L.Controls.Cast(Of Control))
                                    Dim B As New Bitmap(P.Width, P.Height)
                                    P.DrawToBitmap(B, New Rectangle(Point.Empty, B.Size)) : Pagine.Add(B)
                                Next
                                F.Close()
                            End Sub
        Tm.Start()
        Verbo(A, "STAMPAGRIGLIA")
        Dim Pagina = Pagine.Single()
        Assert.True(Pagina.Width > Pagina.Height)
        ' The rows are written near the top of the page.
        Assert.Contains(Enumerable.Range(0, Pagina.Width \ 2).SelectMany(Function(X) Enumerable.Range(0, Pagina.Height \ 8).Select(Function(Y) Pagina.GetPixel(2 * X, 2 * Y).R)), Function(R) R < 128)
    End Sub

    ' A row added and typed in an editable (Tabella) section is saved to the table.
    <Fact>
    Public Sub SezioneEditabileSalvaRiga()
        Dim A As CAnagrafica = Apri(CDati.TipoModulo.Tabella)
        Assert.True(A.Editabile)
        Assert.Equal(MMain.NT.TR("SAVE"), A.SimpleButton2.Text)
        Dim R As DataRow = A.CTabella1.AggiungiRiga(True)
        R("nome") = "Neri"
        Dim E As New CPocketSell.CErrore
        ' As the SAVE button (CAnagrafica.Agenda.vb:418).
        Assert.True(MMain.DB.SalvaTabella(MMain.NT.Sistema, A.CTabella1, "", "", "", 0, False, E), E.MessaggioErrore)
        Assert.Equal(1, Righe("SELECT * FROM clienti WHERE nome='Neri' AND eli=0").Rows.Count)
    End Sub

    ' Rows with a date are the calendar's appointments; the view chosen is kept in the section.
    <Fact>
    Public Sub AgendaMostraAppuntamenti()
        Dim A As CAnagrafica = Apri(CDati.TipoModulo.Agenda, "{""DSTART"":""[quando]"",""DEND"":""[quando]"",""DOB"":""[nome]"",""DGROUP"":""""}")
        Dim Lista As ListView = Trova(Of DevExpress.XtraScheduler.SchedulerControl)(A).Controls.OfType(Of ListView).Single()
        Assert.Equal({"Bianchi", "Rossi", "Verdi"}, Lista.Items.Cast(Of ListViewItem).Select(Function(i) i.SubItems(2).Text).OrderBy(Function(x) x))
        Verbo(A, "30GIORNI")
        Assert.Contains("""VIEW"":", CStr(Righe("SELECT param FROM so_forms WHERE formlabel='Sezione'").Rows(0)(0)))
    End Sub

    ' The map shows a point per row with a position, the gallery shows the rows.
    <Fact>
    Public Sub MappaEGalleria()
        Dim A As CAnagrafica = Apri(CDati.TipoModulo.Mappa, "{""CPGPS"":""[sede]"",""CPTXT"":""[nome]"",""LMAP"":""""}")
        Assert.Equal(3, CType(Trova(Of DevExpress.XtraMap.MapControl)(A).Layers("punti"), DevExpress.XtraMap.VectorItemsLayer).Data.Count)
        A = Apri(CDati.TipoModulo.Galleria, "{""CPIM"":""[foto]"",""DOB"":""[nome]""}")
        Assert.Equal(3, CType(Trova(Of DevExpress.XtraGrid.GridControl)(A, Function(g) TypeOf g.MainView Is DevExpress.XtraGrid.Views.Layout.LayoutView).DataSource, DataTable).Rows.Count)
    End Sub

    ' A partial total whose filter matches no row shows 0, not the sum of the rows the list shows.
    <Fact>
    Public Sub TotaleParzialeSenzaRigheZero()
        Apri(CDati.TipoModulo.Anagrafica, "{""TOTDATA"":""[quando]"",""FIELDP"":""[importo]"",""FSQLP"":""nome='Nessuno'""}")
        ' A number field worth 5 on every row; the section is opened again to show it.
        Dim S As CSistema = MMain.NT.Sistema, E As New CPocketSell.CErrore
        Dim Cat As Double = MMain.DB.GeneraBitWiseCategorieUtenti(S, MMain.DB.GeneraStringaCategorieUtenti(S, S.CategoriaUtente))
        Assert.True(MMain.DB.SalvaCampo(New CDati.CCampo(CDati.TipoCampo.NumeroVirgola, "clienti", "importo", "Importo") With {.VisualizzaColonna = True, .Visualizzabile = Cat, .Editabile = Cat}, S, E, False, False, False), E.MessaggioErrore)
        Assert.True(S.EseguiSQL("UPDATE clienti SET importo=5", E, "T1"), E.MessaggioErrore)
        MMain.FM = New FMain
        Assert.True(MMain.FM.GeneraMenu(True, E), E.MessaggioErrore)
        MMain.FM.SelezioneVoceMenu(MMain.FM.VociMenu.First(Function(v) v.Etichetta = "Sezione"))
        Dim A As CAnagrafica = MMain.FM.ContenitoreTAB.SelectedTabPage.Controls(0)
        A.CalcolaTotali()
        Assert.Equal(0.0, CDbl(Trova(Of CBoxInfo)(A).TextEdit1.EditValue))
    End Sub

    ' Columns hidden and the width mode chosen are saved and come back when the section is opened again.
    <Fact>
    Public Sub ColonneSceltePersistono()
        Dim A As CAnagrafica = Apri(CDati.TipoModulo.Anagrafica)
        Verbo(A, "SCELTACOLONNE")
        Dim Scelta As CheckedListBox = Application.OpenForms.Cast(Of Form).Last().Controls.OfType(Of CheckedListBox).Single()
        Scelta.SetItemChecked(Scelta.Items.IndexOf("Nome"), False)
        Scelta.FindForm().Close()
        ' The hidden column is kept in the user's grid layout (CTabella.SalvaFormaGrigliaUtente).
        Assert.False(A.CTabella1.VistaGriglia.Columns("nome").Visible)
        Dim Forma As Newtonsoft.Json.Linq.JArray = MMain.NT.Sistema.FormeGriglie.First(Function(k) k.Key.TrimStart("*"c).StartsWith("clienti|")).Value
        Assert.Equal(0, CInt(Forma.Cast(Of Newtonsoft.Json.Linq.JToken).First(Function(c) CStr(c("NC")) = "nome")("VS")))
        Verbo(A, "FISSA")
        Assert.Contains("""AW"":0", CStr(Righe("SELECT param FROM so_tables WHERE tablename='clienti'").Rows(0)(0)))
        ' Opened again, the section has fixed widths.
        MMain.FM = New FMain
        Dim E As New CPocketSell.CErrore
        Assert.True(MMain.FM.GeneraMenu(True, E), E.MessaggioErrore)
        MMain.FM.SelezioneVoceMenu(MMain.FM.VociMenu.First(Function(v) v.Etichetta = "Sezione"))
        A = MMain.FM.ContenitoreTAB.SelectedTabPage.Controls(0)
        Assert.False(A.CTabella1.VistaGriglia.OptionsView.ColumnAutoWidth)
    End Sub

    ' A new grid layout saved, then changed and saved again, is kept in the same row.
    <Fact>
    Public Sub FormaGrigliaNuovaSalvataDueVolte()
        Dim S As CSistema = Ambiente.NuovoSistema()
        Dim E As New CPocketSell.CErrore
        S.FormeGriglie.Add("clienti|", New Newtonsoft.Json.Linq.JArray(1))
        S.FormeGriglieDaSalvare.Add("clienti|")
        Assert.True(S.SalvaSettaggi(E), E.MessaggioErrore)
        Dim K As String = S.FormeGriglie.Keys.Single(Function(x) x.StartsWith("clienti"))
        S.FormeGriglie(K) = New Newtonsoft.Json.Linq.JArray(2)
        S.FormeGriglieDaSalvare.Add(K)
        Assert.True(S.SalvaSettaggi(E), E.MessaggioErrore)
        Assert.Equal("[2]", CStr(Righe("SELECT param FROM so_gridusers WHERE tablename='clienti'").Rows.Cast(Of DataRow).Single()(0)))
    End Sub

    ' A field deleted while two sections on the same table are open leaves neither list with its column.
    <Fact>
    Public Sub CampoEliminatoSparisceDaOgniElenco()
        Dim A As CAnagrafica = Apri(CDati.TipoModulo.Anagrafica)
        ' A second section on the table, as the menu makes one for each section (FMain.GeneraMenu.vb:225).
        Dim V As FMain.CVoceMenu = A.VoceMenu, M As CDati.CModulo = V.Modulo
        Dim V2 As New FMain.CVoceMenu With {.Voce = V.Voce, .Etichetta = "Sezione 2", .StringaSQL = V.StringaSQL,
            .Modulo = New CDati.CModulo With {.GGUIDModulo = Guid.NewGuid.ToString, .NomeTabella = M.NomeTabella, .TipoModulo = M.TipoModulo, .Parametri = M.Parametri, .Visualizzabile = M.Visualizzabile, .TipoClient = M.TipoClient}}
        MMain.FM.VociMenu.Add(V2)
        MMain.FM.SelezioneVoceMenu(V2)
        Dim B As CAnagrafica = MMain.FM.ContenitoreTAB.SelectedTabPage.Controls(0)
        Assert.NotSame(A, B)
        Assert.NotNull(B.CTabella1.VistaGriglia.Columns("nome"))
        ' The table editor removes a deleted field's column from the open lists (CEditorTabelle.vb:1534).
        Dim E As New CPocketSell.CErrore
        Assert.True(MMain.FM.AggiornaColonne("clienti", "nome", True, E), E.MessaggioErrore)
        Assert.Null(A.CTabella1.VistaGriglia.Columns("nome"))
        Assert.Null(B.CTabella1.VistaGriglia.Columns("nome"))
    End Sub

    ' Emptying the trash deletes the rows put in it, and only those.
    <Fact>
    Public Sub SvuotaCestino()
        Dim A As CAnagrafica = Apri(CDati.TipoModulo.Anagrafica)
        A.CTabella1.VistaGriglia.SelectRow(0)
        Verbo(A, "METTIINCESTINO")
        Assert.Equal(1, Righe("SELECT * FROM clienti WHERE eli<>0").Rows.Count)
        ' The trash entry as the menu makes it for editions that have one (FMain.GeneraMenu.vb:644).
        Dim V As FMain.CVoceMenu = A.VoceMenu
        A.VoceMenu = New FMain.CVoceMenu With {.Voce = V.Voce, .Modulo = V.Modulo, .Cestino = 1, .Etichetta = MMain.NT.TR("GARBAGE"), .StringaSQL = "SELECT * FROM clienti WHERE ELI<>0"}
        Assert.Equal(1, A.CTabella1.TabellaDati.Rows.Count)
        Verbo(A, "SVUOTACESTINO")
        Assert.Equal(0, Righe("SELECT * FROM clienti WHERE eli<>0").Rows.Count)
        Assert.Equal(2, Righe("SELECT * FROM clienti").Rows.Count)
    End Sub

    ' A web page section shows a record's HTML field; a link on it runs the program's own link handling.
    <Fact>
    Public Sub PaginaWebDelCampoHtml()
        Dim W As CWebView = Apri(CDati.TipoModulo.WebView, "{""webview_htmlfield"":""[nome]"",""webview_recordgguid"":""Rossi""}")
        Dim E As New CPocketSell.CErrore
        Assert.True(MMain.NT.Sistema.EseguiSQL("UPDATE clienti SET nome='<h3>Rossi</h3><p>Vedi <a href=""nios://{&quot;type&quot;:2,&quot;menu&quot;:[{&quot;type&quot;:1,&quot;note&quot;:&quot;ok&quot;}]}"">la nota</a>.</p>' WHERE gguid='Rossi'", E, "T1"), E.MessaggioErrore)
        W.Aggiorna("clienti")
        Dim Link As LinkLabel = Trova(Of LinkLabel)(W)
        Assert.Equal("Vedi la nota.", Link.Text)
        GetType(LinkLabel).GetMethod("OnLinkClicked", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Link, {New LinkLabelLinkClickedEventArgs(Link.Links(0))})
        Assert.Equal(MMain.NT.TR("NOTE"), MMain.FM.BottoniMenuPop.Single.Caption)
    End Sub

    ' Rows copied in one editable list and pasted are new rows once saved.
    <Fact>
    Public Sub CopiaIncollaRighe()
        Dim A As CAnagrafica = Apri(CDati.TipoModulo.Tabella)
        A.CTabella1.VistaGriglia.SelectRow(0)
        Verbo(A, "COPIARIGHETABELLA")
        Verbo(A, "INCOLLARIGHETABELLA")
        Assert.Equal(4, A.CTabella1.TabellaDati.Rows.Count)
        Dim E As New CPocketSell.CErrore
        Assert.True(MMain.DB.SalvaTabella(MMain.NT.Sistema, A.CTabella1, "", "", "", 0, False, E), E.MessaggioErrore)
        Assert.Equal(4, Righe("SELECT DISTINCT gguid FROM clienti").Rows.Count)
    End Sub

    ' A row whose deletion the table's pre-delete script refuses stays in the table once saved.
    <Fact>
    Public Sub EliminazioneRifiutataDalloScriptResta()
        Dim A As CAnagrafica = Apri(CDati.TipoModulo.Tabella)
        Dim S As CSistema = MMain.NT.Sistema, E As New CPocketSell.CErrore
        ' A VB script of type 22 as the script editor makes it from its template, answering False.
        Dim c = S.CN.CreateCommand()
        c.CommandText = "INSERT INTO so_scripts (gguid,eli,ind,tablename,scriptname,scripttype,scriptenable,scriptbody) VALUES (?,0,0,?,?,?,1,?)"
        For Each Valore In {Guid.NewGuid.ToString, "clienti", "no", CInt(CPocketSell.TipoScript.PreEliminazioneRigaTabella), MMain.NT.CRIPTA(Global.Zenrerex.My.Resources.Script_Row.Replace("Return True", "GERROR.MessaggioErrore = ""no"" : Return False"), "")}
            c.Parameters.AddWithValue("?", Valore)
        Next
        c.ExecuteNonQuery()
        Assert.True(S.CaricaElencoScript(True, E), E.MessaggioErrore)
        Dim V = A.CTabella1.VistaGriglia
        V.ClearSelection() : V.SelectRow(Enumerable.Range(0, V.RowCount).First(Function(i) V.GetDataRow(i)("nome") = "Bianchi"))
        Verbo(A, "ELIMINARIGHEDETTAGLIO")
        Assert.Equal(3, A.CTabella1.TabellaDati.Rows.Count)
        Assert.True(MMain.DB.SalvaTabella(S, A.CTabella1, "", "", "", 0, False, E), E.MessaggioErrore)
        Assert.Equal(0, Righe("SELECT * FROM clienti WHERE eli<>0").Rows.Count)
    End Sub
End Class
