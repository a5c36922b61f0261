Imports System.Windows.Forms
Imports Newtonsoft.Json
Imports Zenrerex

''' <summary>The special fields of a card (file, image, lookup, detail rows, button) through their editors and the card's save.</summary>
Public Class CampiTest

    ''' <summary>A new table with the given fields, made as the table designer makes it (DB.CreaTabella, DB.SalvaCampo).</summary>
    Private Function NuovaTabella(S As CSistema, Nome As String, ParamArray Campi() As Object) As String
        Dim Errore As New CPocketSell.CErrore
        Nome &= Guid.NewGuid.ToString("N").Substring(0, 4)
        Assert.True(MMain.DB.CreaTabella(Nome, S, Errore), Errore.MessaggioErrore)
        For i = 0 To Campi.Length - 1 Step 2
            Assert.True(MMain.DB.SalvaCampo(New CDati.CCampo(Campi(i), Nome, Campi(i + 1)), S, Errore, False), Errore.MessaggioErrore)
        Next
        Return Nome
    End Function

    ''' <summary>A card of the table as the main window opens it (in its window).</summary>
    Private Function NuovaScheda(Tabella As String, Optional GGUID As String = "") As CDettaglioMobile
        If MMain.FM Is Nothing OrElse MMain.FM.IsDisposed Then MMain.FM = New FMain
        Dim Errore As New CPocketSell.CErrore
        Dim D As CDettaglioMobile = MMain.FM.CaricaDettaglioMobile(Tabella, GGUID, Errore)
        Assert.True(D IsNot Nothing, Errore.MessaggioErrore)
        Assert.True(MMain.FM.AggiungiDettaglioMobile(D, Errore), Errore.MessaggioErrore)
        Return D
    End Function

    ''' <summary>Presses the N-th button of the field editor, answering the file dialog it opens (if any) with Percorso.</summary>
    Private Sub PremiBottone(Editor As Control, N As Integer, Optional Percorso As String = Nothing)
        Dim T As New Timer With {.Interval = 300}
        AddHandler T.Tick, Sub()
                               Dim F = Application.OpenForms.Cast(Of Form).LastOrDefault(Function(x) x.Modal AndAlso x.Visible AndAlso Discendenti(x).OfType(Of Button).Any(Function(y) {"Open", "Save"}.Contains(y.Text.Replace("&", ""))))
                               If F Is Nothing Then Return
                               T.Stop()
                               Discendenti(F).OfType(Of ComboBox).First(Function(c) c.DropDownStyle <> ComboBoxStyle.DropDownList).Text = Percorso
                               Discendenti(F).OfType(Of Button).First(Function(x) {"Open", "Save"}.Contains(x.Text.Replace("&", ""))).PerformClick()
                           End Sub
        If Percorso IsNot Nothing Then T.Start()
        Dim B = Discendenti(Editor).OfType(Of Button).ToList()
        Dim Contesto = B.FirstOrDefault(Function(x) TypeOf x.Tag Is DevExpress.Utils.ContextItem AndAlso CInt(CType(x.Tag, DevExpress.Utils.ContextItem).Tag) = N)
        Call If(Contesto, B(N)).PerformClick()
        T.Stop()
    End Sub

    <Fact>
    Public Sub FileAllegatoSalvatoERiletto()
        Dim S = Ambiente.NuovoSistema()
        Dim Tab = NuovaTabella(S, "allegati", "documento", CDati.TipoCampo.File)
        Dim D = NuovaScheda(Tab)
        Dim Origine = Path.Combine(Path.GetTempPath, Guid.NewGuid.ToString("N") & ".txt")
        File.WriteAllText(Origine, "contenuto del file")
        PremiBottone(D.ElencoCampi("documento").Controllo, 0, Origine)
        Dim Errore As New CPocketSell.CErrore
        Assert.True(D.Salva(Errore), Errore.MessaggioErrore)
        Dim R As DataRow = S.Tabella("SELECT * FROM " & Tab).Rows(0)
        Assert.Equal(Path.GetFileName(Origine), R("file_documento"))
        Dim GG As String = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(R("documento"))("gguidfile").ToString
        Assert.Equal("contenuto del file", System.Text.Encoding.UTF8.GetString(MMain.DB.RecuperaFile(S, Tab, GG)))
        D.FORMD.Close()
    End Sub

    <Fact>
    Public Sub ImmagineSalvataConMiniatura()
        Dim S = Ambiente.NuovoSistema()
        S.DimensioneThumb = 120 'as the settings page sets it (a new database copies NT.DimensioneThumb, which nothing sets)
        Dim Tab = NuovaTabella(S, "foto", "immagine", CDati.TipoCampo.Immagine)
        Dim D = NuovaScheda(Tab)
        Dim Origine = Path.Combine(Path.GetTempPath, Guid.NewGuid.ToString("N") & ".png")
        Using B As New Drawing.Bitmap(800, 600)
            B.Save(Origine, Drawing.Imaging.ImageFormat.Png)
        End Using
        PremiBottone(D.ElencoCampi("immagine").Controllo, 0, Origine)
        Dim Errore As New CPocketSell.CErrore
        Assert.True(D.Salva(Errore), Errore.MessaggioErrore)
        Dim R As DataRow = S.Tabella("SELECT * FROM " & Tab).Rows(0)
        Using Miniatura = Drawing.Image.FromStream(New MemoryStream(CType(R("thumb_immagine"), Byte())))
            Assert.Equal({120, 90}, {Miniatura.Width, Miniatura.Height})
        End Using
        Dim GG As String = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(R("immagine"))("gguidfile").ToString
        Assert.Equal(800, Drawing.Image.FromStream(New MemoryStream(MMain.DB.RecuperaFile(S, Tab, GG))).Width)
        D.FORMD.Close()
    End Sub

    <Fact>
    Public Sub PulsanteConFormulaScriveIlCampo()
        Dim S = Ambiente.NuovoSistema()
        Dim Errore As New CPocketSell.CErrore
        Dim Tab = NuovaTabella(S, "pulsanti", "qta", CDati.TipoCampo.NumeroVirgola)
        Dim P As New CDati.CCampo("calcola", Tab, CDati.TipoCampo.Pulsante)
        P.Parametri("actions") = Newtonsoft.Json.Linq.JArray.Parse("[{""type"":" & CInt(CAzioneCampo.TipoAzione.Formula) & ",""param"":""[qta]=3*2.5""}]")
        Assert.True(MMain.DB.SalvaCampo(P, S, Errore, False), Errore.MessaggioErrore)
        Dim D = NuovaScheda(Tab)
        Discendenti(CType(D.ElencoCampi("calcola").Controllo, Control)).OfType(Of Button).First().PerformClick()
        Assert.Equal(7.5, CDbl(D.ElencoCampi("qta")(False)))
        Assert.True(D.Salva(Errore), Errore.MessaggioErrore)
        Assert.Equal(7.5, CDbl(S.Tabella("SELECT qta FROM " & Tab).Rows(0)(0)))
        D.FORMD.Close()
    End Sub

    <Fact>
    Public Sub PulsanteConFormulaConUgualeUsaTuttaLaFormula()
        Dim S = Ambiente.NuovoSistema()
        Dim Errore As New CPocketSell.CErrore
        Dim Tab = NuovaTabella(S, "pulsanti", "qta", CDati.TipoCampo.NumeroVirgola)
        Dim P As New CDati.CCampo("calcola", Tab, CDati.TipoCampo.Pulsante)
        P.Parametri("actions") = Newtonsoft.Json.Linq.JArray.Parse("[{""type"":" & CInt(CAzioneCampo.TipoAzione.Formula) & ",""param"":""[qta]=if(1+1=2, 3*2.5, 0)""}]")
        Assert.True(MMain.DB.SalvaCampo(P, S, Errore, False), Errore.MessaggioErrore)
        Dim D = NuovaScheda(Tab)
        Discendenti(CType(D.ElencoCampi("calcola").Controllo, Control)).OfType(Of Button).First().PerformClick()
        Assert.Equal(7.5, CDbl(D.ElencoCampi("qta")(False)))
        D.FORMD.Close()
    End Sub

    <Fact>
    Public Sub CampoSottoTabellaMemorizzaIlRecordScelto()
        Dim S = Ambiente.NuovoSistema()
        Dim Errore As New CPocketSell.CErrore
        Dim Clienti = NuovaTabella(S, "clienti", "nome", CDati.TipoCampo.Testo)
        Dim DC = NuovaScheda(Clienti)
        DC.ElencoCampi("nome")(False) = "Rossi"
        Assert.True(DC.Salva(Errore), Errore.MessaggioErrore)
        DC.FORMD.Close()
        Dim Tab = NuovaTabella(S, "ordini")
        Dim C As New CDati.CCampo("cliente", Tab, CDati.TipoCampo.SottoTabella)
        C.Parametri("ntab") = Clienti
        C.Parametri("ABBI") = Newtonsoft.Json.Linq.JArray.Parse("[{""FROM"":""[nome]"",""TO"":""[cliente]""}]")
        Assert.True(MMain.DB.SalvaCampo(C, S, Errore, False), Errore.MessaggioErrore)
        Dim D = NuovaScheda(Tab)
        Dim Campo As CSottoTabella = D.ElencoCampi("cliente").Controllo
        Dim Box As CBOXSottoTabella = MMain.DB.SottoTabelle(Campo.Chiave)
        Box.PreControllo() : Box.AggiornaSottoTabella(Campo.ElencoCampi) 'as the field's list button opens it
        Box.SelezionataRiga(Box.VistaGriglia.GetDataRow(0), Campo.Campo.Parametri("ABBI"), Box.Griglia.DataSource) 'a row clicked
        Assert.True(D.Salva(Errore), Errore.MessaggioErrore)
        Dim R As DataRow = S.Tabella("SELECT * FROM " & Tab).Rows(0)
        Assert.Equal(DC.GGUID, R("gguid_cliente"))
        Assert.Equal("Rossi", R("cliente"))
        D.FORMD.Close()
    End Sub

    ''' <summary>Options › Fields › "+", type changed to sub-table: the new field's "free text" row shows ticked.</summary>
    <Fact>
    Public Sub CampoSottoTabellaNuovoConTestoLiberoSpuntato()
        Dim S = Ambiente.NuovoSistema()
        Dim F As New FCampo With {.NomeTabella = NuovaTabella(S, "ordini")}
        F.Show()
        F.TipoCampoAttuale = CDati.TipoCampo.SottoTabella
        Dim Riga = F.category1.ChildRows.OfType(Of DevExpress.XtraVerticalGrid.Rows.EditorRow).Single(Function(R) R.Tag = "txt")
        Assert.Equal(CType(Riga.Properties.RowEdit, DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit).ValueChecked, Riga.Properties.Value)
        F.Close()
    End Sub

    <Fact>
    Public Sub NotaConfermataDalPopup()
        Dim S = Ambiente.NuovoSistema()
        Dim Errore As New CPocketSell.CErrore
        Dim Tab = NuovaTabella(S, "note", "nota", CDati.TipoCampo.Nota)
        Dim D = NuovaScheda(Tab)
        Dim Campo As CNota = D.ElencoCampi("nota").Controllo
        Campo.SimpleButton4.PerformClick()
        Application.DoEvents()
        ' The drop-down the button opened (Mono keeps its tool strips in ToolStripManager).
        Dim Aperte = CType(GetType(ToolStripManager).GetField("toolstrips", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static).GetValue(Nothing), IEnumerable)
        Dim Popup = Aperte.Cast(Of WeakReference).Select(Function(w) TryCast(w.Target, ToolStripDropDown)).Single(Function(x) x IsNot Nothing AndAlso x.Visible AndAlso Discendenti(x).OfType(Of CBoxNote).Any)
        Dim Box = Discendenti(Popup).OfType(Of CBoxNote).Single
        ' OK lies inside the popup, which is as wide as the field.
        Assert.True(Popup.ClientRectangle.Contains(Popup.PointToClient(Box.SimpleButton4.PointToScreen(New Drawing.Point(Box.SimpleButton4.Width, Box.SimpleButton4.Height)))))
        Box.MemoEdit1.Text = "una nota"
        Box.SimpleButton4.PerformClick()
        Assert.True(D.Salva(Errore), Errore.MessaggioErrore)
        Assert.Equal("una nota", S.Tabella("SELECT nota FROM " & Tab).Rows(0)(0))
        D.FORMD.Close()
    End Sub

    ' A button that inserts a plain amount ("[prezzo]=2.5") keeps its decimals, with a dot as the
    ' decimal separator and, on an Italian system, with the local comma.
    <Fact>
    Public Sub PulsanteInserisceUnImportoConIDecimali()
        Dim S = Ambiente.NuovoSistema()
        Dim Errore As New CPocketSell.CErrore
        Dim Tab = NuovaTabella(S, "listino", "prezzo", CDati.TipoCampo.Valuta)
        For Each Azione In {({"punto", "[prezzo]=2.5"}), ({"virgola", "[prezzo]=1,5"})}
            Dim P As New CDati.CCampo(Azione(0), Tab, CDati.TipoCampo.Pulsante)
            P.Parametri("actions") = Newtonsoft.Json.Linq.JArray.Parse("[{""type"":" & CInt(CAzioneCampo.TipoAzione.InserisciValori) & ",""param"":""" & Azione(1) & """}]")
            Assert.True(MMain.DB.SalvaCampo(P, S, Errore, False), Errore.MessaggioErrore)
        Next
        Dim Prima As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
        Try
            Dim D = NuovaScheda(Tab)
            Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("en-US")
            Discendenti(CType(D.ElencoCampi("punto").Controllo, Control)).OfType(Of Button).First().PerformClick()
            Assert.Equal(2.5, CDbl(D.ElencoCampi("prezzo")(False)))
            Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("it-IT")
            Discendenti(CType(D.ElencoCampi("virgola").Controllo, Control)).OfType(Of Button).First().PerformClick()
            Assert.Equal(1.5, CDbl(D.ElencoCampi("prezzo")(False)))
            Assert.True(D.Salva(Errore), Errore.MessaggioErrore)
            Assert.Equal(1.5, CDbl(S.Tabella("SELECT prezzo FROM " & Tab).Rows(0)(0)))
            D.FORMD.Close()
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = Prima
        End Try
    End Sub

    ' A state list field emptied with its Delete button saves an empty value.
    <Fact>
    Public Sub ElencoStatiSvuotatoColBottoneCancella()
        Dim S = Ambiente.NuovoSistema()
        Dim Errore As New CPocketSell.CErrore
        Dim Lista As String = MMain.DB.CreaLista(S, "stati", Errore)
        Assert.True(S.EseguiSQL("UPDATE so_lists SET listvalue='[{""v"":""aperto"",""c"":255}]' WHERE gguid='" & Lista & "'", Errore, "T1"), Errore.MessaggioErrore)
        Dim Tab = NuovaTabella(S, "pratiche")
        Dim C As New CDati.CCampo("stato", Tab, CDati.TipoCampo.ElencoStati)
        C.Parametri("glist") = Lista
        Assert.True(MMain.DB.SalvaCampo(C, S, Errore, False), Errore.MessaggioErrore)
        Dim D = NuovaScheda(Tab)
        Dim Campo As CElencoStati = D.ElencoCampi("stato").Controllo
        Campo.TextEdit1.SelectedIndex = 0
        Assert.Equal("aperto", D.ElencoCampi("stato")(False))
        ' The Delete button, pressed with the mouse (the drop-down arrow has no button of its own).
        Dim Cancella = Discendenti(Campo.TextEdit1).OfType(Of Button).First()
        GetType(Control).GetMethod("OnMouseDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Cancella, {New MouseEventArgs(MouseButtons.Left, 1, 1, 1, 0)})
        Assert.Equal("", Campo.TextEdit1.Text)
        Assert.True(D.Salva(Errore), Errore.MessaggioErrore)
        Assert.Equal("", S.Tabella("SELECT stato FROM " & Tab).Rows(0)(0))
        D.FORMD.Close()
    End Sub

    ' An image loaded and then deleted before the card is saved is not stored.
    <Fact>
    Public Sub ImmagineCaricataEPoiEliminataNonSalvata()
        Dim S = Ambiente.NuovoSistema()
        Dim Tab = NuovaTabella(S, "foto", "immagine", CDati.TipoCampo.Immagine)
        Dim D = NuovaScheda(Tab)
        Dim Origine = Path.Combine(Path.GetTempPath, Guid.NewGuid.ToString("N") & ".png")
        Using B As New Drawing.Bitmap(80, 60)
            B.Save(Origine, Drawing.Imaging.ImageFormat.Png)
        End Using
        PremiBottone(D.ElencoCampi("immagine").Controllo, 0, Origine)
        PremiBottone(D.ElencoCampi("immagine").Controllo, 1)
        Dim Errore As New CPocketSell.CErrore
        Assert.True(D.Salva(Errore), Errore.MessaggioErrore)
        Dim R As DataRow = S.Tabella("SELECT * FROM " & Tab).Rows(0)
        Assert.Equal("", R("immagine"))
        Assert.True(IsDBNull(R("thumb_immagine")))
        D.FORMD.Close()
    End Sub
End Class
