' Each test builds a throwaway table with fields of one special kind and opens a card of a record
' in it, as the main window does. Then it drives that field's own dialog and saves the card, then
' reopens the record by its GGUID to check what came back from the database. Modal dialogs block
' the click that opens them, so Rispondi and RispondiFile must start their timer before that
' click. The timer then acts from inside the dialog's message loop. Premi and Mouse stand in for
' real input: one clicks buttons found in the control tree, the other raises protected mouse
' handlers through reflection.
Imports System.Windows.Forms
Imports Zenrerex

''' <summary>Signature, rich HTML, file and image fields: filled through their own dialogs, saved with the card and shown again when it is reopened.</summary>
Public Class CampiSpecialiTest
    ''' <summary>
    ''' Shared by the helpers and the test steps of one test instance; any failing call leaves its
    ''' reason here, which the assertions print as their message.
    ''' </summary>
    Private E As New CPocketSell.CErrore

    ''' <summary>A new table with the given fields (name, kind...), made as the table designer makes it.</summary>
    Private Function Tabella(S As CSistema, ParamArray Campi() As Object) As String
        ' Six hex characters of a fresh GUID after "t", for example "t3f9a1c", so several tables
        ' made in one database do not clash.
        Dim Nome = "t" & Guid.NewGuid.ToString("N").Substring(0, 6)
        Assert.True(MMain.DB.CreaTabella(Nome, S, E), E.MessaggioErrore)
        ' Campi is read in pairs, name then kind: ("documento", File, "foto", Immagine) runs i = 0
        ' and i = 2. An odd count reads past the end and throws.
        For i = 0 To Campi.Length - 1 Step 2
            Assert.True(MMain.DB.SalvaCampo(New CDati.CCampo(Campi(i), Nome, Campi(i + 1)) With {.VisualizzaColonna = True}, S, E, False), E.MessaggioErrore)
        Next
        Return Nome
    End Function

    ''' <summary>The card of a record (new if G is empty) as the main window opens it, in its own window.</summary>
    Private Function Scheda(Tab As String, Optional G As String = "") As CDettaglioMobile
        ' The main window is made again when a test has none or has disposed it, since loading and
        ' adding the card both go through it.
        If MMain.FM Is Nothing OrElse MMain.FM.IsDisposed Then MMain.FM = New FMain
        ' Nothing means the card could not be built; the reason is then in E and becomes the
        ' assertion message.
        Dim D = MMain.FM.CaricaDettaglioMobile(Tab, G, E)
        Assert.True(D IsNot Nothing, E.MessaggioErrore)
        ' Adding the card gives it the window that tests later close through D.FORMD.
        Assert.True(MMain.FM.AggiungiDettaglioMobile(D, E), E.MessaggioErrore)
        Return D
    End Function

    ''' <summary>Runs Risposta on the dialog Trova picks once it shows (the dialog's own message loop runs the timer).</summary>
    Private Function Rispondi(Trova As Func(Of Form, Boolean), Risposta As Action(Of Form)) As Timer
        ' A Windows Forms timer ticks through the message loop of the UI thread, so it still ticks
        ' while a modal dialog's own loop is running.
        Dim T As New Timer With {.Interval = 200}
        AddHandler T.Tick, Sub()
                               ' Of the visible forms Trova accepts, the last one in OpenForms is
                               ' taken, which is the most recently opened.
                               Dim F = Application.OpenForms.Cast(Of Form).LastOrDefault(Function(x) x.Visible AndAlso Trova(x))
                               If F Is Nothing Then Return
                               ' The timer stops before Risposta runs, so the answer is given once
                               ' even if the dialog stays open for a while.
                               T.Stop() : Risposta(F)
                           End Sub
        T.Start()
        Return T
    End Function

    ''' <summary>Answers the file dialog (open or save) with Percorso.</summary>
    Private Function RispondiFile(Percorso As String) As Timer
        ' A file dialog is recognised as a form with a button whose text, with any '&' accelerator
        ' removed, is "Open" or "Save".
        Dim Bottone = Function(F As Form) Discendenti(F).OfType(Of Button).FirstOrDefault(Function(x) {"Open", "Save"}.Contains(x.Text.Replace("&", "")))
        ' Requiring a modal form keeps the answer away from non-modal windows that may hold such a
        ' button.
        Return Rispondi(Function(F) F.Modal AndAlso Bottone(F) IsNot Nothing,
                        Sub(F)
                            ' The path goes into the first combo box that can be typed in, which
                            ' excludes the drop-down-list kind.
                            Discendenti(F).OfType(Of ComboBox).First(Function(c) c.DropDownStyle <> ComboBoxStyle.DropDownList).Text = Percorso
                            Bottone(F).PerformClick()
                        End Sub)
    End Function

    ''' <summary>Presses the field editor's button N (a button of its ButtonEdit or its context button tagged N).</summary>
    Private Sub Premi(Editor As Control, N As Integer)
        Dim B = Discendenti(Editor).OfType(Of Button).ToList()
        ' A button whose ContextItem tag equals N wins. Otherwise it is the Nth button in tree
        ' order, so N = 2 with no such tag presses the third button, and too few buttons throw.
        Call If(B.FirstOrDefault(Function(x) TypeOf x.Tag Is DevExpress.Utils.ContextItem AndAlso CInt(CType(x.Tag, DevExpress.Utils.ContextItem).Tag) = N), B(N)).PerformClick()
    End Sub

    Private Sub Mouse(C As Control, Evento As String, X As Integer, Y As Integer)
        ' OnMouseDown and the like are protected members of Control, so they are found on Control
        ' itself and invoked on C. This raises a single left click at (X, Y) without real input.
        GetType(Control).GetMethod(Evento, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(C, {New MouseEventArgs(MouseButtons.Left, 1, X, Y, 0)})
    End Sub

    <Fact>
    Public Sub FirmaDisegnataTornaAllaRiapertura()
        Dim Tab = Tabella(Ambiente.NuovoSistema(), "firma", CDati.TipoCampo.Firma)
        Dim D = Scheda(Tab)
        ' Armed before the field's button is pressed, because that press shows FFirma and does not
        ' return until it closes.
        Rispondi(Function(F) TypeOf F Is FFirma, Sub(F)
                                                     Dim P As Control = CType(F, FFirma).PictureEdit1
                                                     ' A horizontal stroke at y = 40 from x = 20 to x =
                                                     ' 120 in 5-pixel steps; x = 70 lies on it, which the
                                                     ' later pixel checks rely on.
                                                     Mouse(P, "OnMouseDown", 20, 40)
                                                     For X = 20 To 120 Step 5 : Mouse(P, "OnMouseMove", X, 40) : Next
                                                     P.Refresh()
                                                     CType(F, FFirma).SimpleButton4.PerformClick()
                                                 End Sub)
        Premi(D.ElencoCampi("firma").Controllo, 0)
        Assert.True(D.Salva(E), E.MessaggioErrore)
        D.FORMD.Close()
        ' Reopened by GGUID after closing the first card, so the image is the one read back from
        ' the saved record.
        Dim R = Scheda(Tab, D.GGUID)
        Dim Firma As Drawing.Bitmap = CType(R.ElencoCampi("firma").Controllo, CFirma).TextEdit1.Image
        ' A point on the stroke must be black, and one 40 pixels below it must be white.
        Assert.Equal(Drawing.Color.Black.ToArgb, Firma.GetPixel(70, 40).ToArgb)
        Assert.Equal(Drawing.Color.White.ToArgb, Firma.GetPixel(70, 80).ToArgb)
        R.FORMD.Close()
    End Sub

    <Fact>
    Public Sub HtmlModificatoSalvatoNelRecord()
        Dim S = Ambiente.NuovoSistema()
        Dim Tab = Tabella(S, "testo", CDati.TipoCampo.Html)
        Dim D = Scheda(Tab)
        Rispondi(Function(F) TypeOf F Is FHtml, Sub(F)
                                                    Dim H As FHtml = F
                                                    ' The '&' checks the round trip: it is stored
                                                    ' escaped as "&amp;" and is shown as a plain '&'
                                                    ' again after reopening.
                                                    H.TextEdit1.Text = "Ciao mondo & co"
                                                    H.BarButtonItem2.PerformClick()
                                                    H.Close()
                                                End Sub)
        ' The field's bar button shows FHtml, which the timer fills and closes; MODATT must then
        ' be set, as the card counts as changed.
        CType(D.ElencoCampi("testo").Controllo, CHtml).barButtonItem1.PerformClick()
        Assert.True(D.MODATT)
        Assert.True(D.Salva(E), E.MessaggioErrore)
        Assert.Contains("Ciao mondo &amp; co", CStr(S.Tabella("SELECT testo FROM " & Tab).Rows(0)(0)))
        D.FORMD.Close()
        Dim R = Scheda(Tab, D.GGUID)
        Assert.Equal("Ciao mondo & co", CType(R.ElencoCampi("testo").Controllo, CHtml).TextEdit1.Text)
        R.FORMD.Close()
    End Sub

    <Fact>
    Public Sub MenuLinkHtmlConVoceDiAltroTipoSiSalva()
        Ambiente.NuovoSistema()
        MMain.FM = New FMain
        ' The link menu editor the HTML editor opens, loaded with a submenu item (type 2) beside a web link, then OK.
        Using F As New FPulsantiWidget With {.PerPulsanti = False}
            F.ParametriLink = "nios://" & Replace("{""type"":2,""menu"":[{""type"":2,""menu"":[]},{""type"":3,""title"":""Sito"",""linkweb"":""http://sito.it""}]}", """", "&quot;")
            F.Show()
            F.SimpleButton4.PerformClick()
            ' OK must accept the mixed items and keep the web link in ParametriLink.
            Assert.True(F.ParametriPulsantiCorretti)
            Assert.Contains("http://sito.it", F.ParametriLink)
        End Using
    End Sub

    <Fact>
    Public Sub FileEImmagineTornanoAllaRiapertura()
        Dim S = Ambiente.NuovoSistema()
        Dim Tab = Tabella(S, "documento", CDati.TipoCampo.File, "foto", CDati.TipoCampo.Immagine)
        Dim D = Scheda(Tab)
        ' A folder of the test's own holds the text file and a 300 × 200 PNG; the width 300 is
        ' what proves the picture came back.
        Dim Cartella = Path.Combine(Path.GetTempPath, Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(Cartella)
        File.WriteAllText(Path.Combine(Cartella, "nota.txt"), "contenuto")
        Using B As New Drawing.Bitmap(300, 200)
            B.Save(Path.Combine(Cartella, "foto.png"), Drawing.Imaging.ImageFormat.Png)
        End Using
        ' Each file answer is armed just before its press, because button 0 opens the file dialog
        ' modally.
        RispondiFile(Path.Combine(Cartella, "nota.txt"))
        Premi(D.ElencoCampi("documento").Controllo, 0)
        RispondiFile(Path.Combine(Cartella, "foto.png"))
        Premi(D.ElencoCampi("foto").Controllo, 0)
        Assert.True(D.Salva(E), E.MessaggioErrore)
        D.FORMD.Close()

        Dim R = Scheda(Tab, D.GGUID)
        Assert.Equal("nota.txt", CType(R.ElencoCampi("documento").Controllo, CFile).TextEdit1.Text)
        Assert.Equal(300, CType(R.ElencoCampi("foto").Controllo, CImmagine).TextEdit1.Image.Width)
        ' "save as" writes the stored file back out
        Dim Copia = Path.Combine(Cartella, "copia.txt")
        RispondiFile(Copia)
        ' Button 2 writes the stored file out through a save dialog answered with Copia.
        Premi(R.ElencoCampi("documento").Controllo, 2)
        Assert.Equal("contenuto", File.ReadAllText(Copia))
        ' both removed: the record is emptied and the stored files deleted
        Dim Salvati = {"documento", "foto"}.Select(Function(C) Newtonsoft.Json.Linq.JObject.Parse(R.ElencoCampi(C)(False))("gguidfile").ToString).ToList
        ' Button 1 of each editor removes its file; saving must then leave both columns empty and
        ' RecuperaFile must find nothing for either id.
        Premi(R.ElencoCampi("documento").Controllo, 1)
        Premi(R.ElencoCampi("foto").Controllo, 1)
        Assert.True(R.Salva(E), E.MessaggioErrore)
        Assert.Equal({"", ""}, {CStr(S.Tabella("SELECT documento FROM " & Tab).Rows(0)(0)), CStr(S.Tabella("SELECT foto FROM " & Tab).Rows(0)(0))})
        Assert.All(Salvati, Sub(G) Assert.Null(MMain.DB.RecuperaFile(S, Tab, G)))
        R.FORMD.Close()
    End Sub

    ' An image field limited to a width only (MAXW) shows a tall picture shrunk to that width, keeping its
    ' proportions.
    <Fact>
    Public Sub ImmagineAltaRidottaAllaLarghezzaMassima()
        Dim S = Ambiente.NuovoSistema()
        Dim Tab = Tabella(S, "foto", CDati.TipoCampo.Immagine)
        ' MAXW is written straight into the field's param. The base tables are then reloaded so
        ' the card opened next reads the changed definition.
        Assert.True(S.EseguiSQL("UPDATE so_fields SET param='{""MAXW"":100}' WHERE tablename='" & Tab & "' AND fieldname='foto'", E, "T1"), E.MessaggioErrore)
        Assert.True(MMain.DB.CaricaTabelleBase(S, E), E.MessaggioErrore)
        Dim D = Scheda(Tab)
        Dim Foto = Path.Combine(Path.GetTempPath, Guid.NewGuid.ToString("N") & ".png")
        ' A 200 × 400 picture with a width limit of 100 is scaled by 100 / 200 = 0.5, so it must
        ' show as 100 × 200.
        Using B As New Drawing.Bitmap(200, 400)
            B.Save(Foto, Drawing.Imaging.ImageFormat.Png)
        End Using
        RispondiFile(Foto)
        Premi(D.ElencoCampi("foto").Controllo, 0)
        Dim Immagine = CType(D.ElencoCampi("foto").Controllo, CImmagine).TextEdit1.Image
        Assert.Equal({100, 200}, {Immagine.Width, Immagine.Height})
        Assert.True(D.Salva(E), E.MessaggioErrore)
        D.FORMD.Close()
    End Sub

    <Fact>
    Public Sub FileCaricatoNellaRigaDellaScheda()
        Dim S = Ambiente.NuovoSistema()
        Dim Righe = Tabella(S, "allegato", CDati.TipoCampo.File)
        Dim Tab = Tabella(S, "nome", CDati.TipoCampo.Testo)
        ' Listing Righe under additionals_tables in Tab's param puts a table of Righe rows inside
        ' each Tab card; reloading the base tables applies it.
        Assert.True(S.EseguiSQL("UPDATE so_tables SET param='{""additionals_tables"":[""" & Righe & """]}' WHERE tablename='" & Tab & "'", E, "T1"), E.MessaggioErrore)
        Assert.True(MMain.DB.CaricaTabelleBase(S, E), E.MessaggioErrore)
        Dim D = Scheda(Tab)
        Dim T = D.TabelleAggiuntive(Righe)
        T.AggiungiRiga()
        Dim Pagina As Control = T
        ' Walks up from the table to the tab page that holds it and selects that page, so the grid
        ' is on the shown page before its cell is edited.
        While Not TypeOf Pagina Is DevExpress.XtraTab.XtraTabPage : Pagina = Pagina.Parent : End While
        D.ContenitoreTAB.SelectedTabPage = Pagina
        ' the file cell clicked: its menu's "load file" answered with a file
        Dim Griglia = Discendenti(T).OfType(Of DataGridView).First
        ' The row's file cell is the column bound to "file_allegato".
        Griglia.CurrentCell = Griglia.Rows(0).Cells(Griglia.Columns.Cast(Of DataGridViewColumn).First(Function(C) C.DataPropertyName = "file_allegato").Index)
        ' Starting the edit puts a ButtonEdit in the cell; a click on its inner TextBox builds the
        ' menu from which "CARICAFILE" is pressed.
        Griglia.BeginEdit(False)
        Dim Cella = Discendenti(T).OfType(Of DevExpress.XtraEditors.ButtonEdit).First
        Mouse(Discendenti(Cella).OfType(Of TextBox).First, "OnClick", 5, 5)
        Dim Origine = Path.Combine(Path.GetTempPath, Guid.NewGuid.ToString("N") & ".txt")
        File.WriteAllText(Origine, "riga")
        RispondiFile(Origine)
        MMain.FM.BottoniMenuPop.First(Function(B) TypeOf B.Tag Is Object() AndAlso CStr(B.Tag(0)) = "CARICAFILE").PerformClick()
        Assert.True(D.Salva(E), E.MessaggioErrore)
        Dim R As DataRow = S.Tabella("SELECT * FROM " & Righe).Rows(0)
        ' The row keeps the file's name in file_allegato. The allegato JSON holds the gguidfile id
        ' by which the stored bytes come back as UTF-8 "riga".
        Assert.Equal(Path.GetFileName(Origine), R("file_allegato"))
        Assert.Equal("riga", System.Text.Encoding.UTF8.GetString(MMain.DB.RecuperaFile(S, Righe, Newtonsoft.Json.Linq.JObject.Parse(R("allegato"))("gguidfile").ToString)))
        D.FORMD.Close()
    End Sub

    ' "Open" on a saved file whose temp copy a viewer still holds: the write error is shown, not the stale copy opened.
    <Fact>
    Public Sub FileApertoConCopiaTempBloccata()
        Dim S = Ambiente.NuovoSistema()
        Dim Tab = Tabella(S, "documento", CDati.TipoCampo.File)
        Dim D = Scheda(Tab)
        Dim Origine = Path.Combine(Path.GetTempPath, Guid.NewGuid.ToString("N") & ".txt")
        File.WriteAllText(Origine, "nuovo")
        RispondiFile(Origine)
        Premi(D.ElencoCampi("documento").Controllo, 0)
        Assert.True(D.Salva(E), E.MessaggioErrore)
        ' The card opens files from a copy named after the file under PercorsoTemp; a stale copy
        ' with other content is put there first.
        Dim Temp = MMain.NT.PercorsoTemp & Path.GetFileName(Origine)
        File.WriteAllText(Temp, "vecchio")
        ' FileShare.None holds the copy as a viewer would, and Atteso records the exact message a
        ' write to it fails with.
        Using Visore As New FileStream(Temp, FileMode.Open, FileAccess.Read, FileShare.None)
            Dim Atteso = Assert.ThrowsAny(Of IOException)(Sub() File.WriteAllBytes(Temp, {1})).Message
            ' The confirmation message is answered with Si, so the open goes ahead and meets the
            ' locked copy.
            Rispondi(Function(F) TypeOf F Is FMessaggio, Sub(F)
                                                             CType(F, FMessaggio).Valore = FMessaggio.TipoMessaggio.Si
                                                             F.Close()
                                                         End Sub)
            Premi(D.ElencoCampi("documento").Controllo, 3)
            ' Button 3 opens the file; the caption must show the write error instead of the stale
            ' copy being opened.
            Assert.Equal(Atteso, MMain.FM.NavButton2.Caption)
        End Using
        D.FORMD.Close()
    End Sub

    ' A card whose extra table Righe holds one saved row, with that table's page shown; T is the table.
    Private Function SchedaConRigaSalvata(S As CSistema, Righe As String, ByRef T As CTabella) As CDettaglioMobile
        Dim Tab = Tabella(S, "nome", CDati.TipoCampo.Testo)
        Assert.True(S.EseguiSQL("UPDATE so_tables SET param='{""additionals_tables"":[""" & Righe & """]}' WHERE tablename='" & Tab & "'", E, "T1"), E.MessaggioErrore)
        Assert.True(MMain.DB.CaricaTabelleBase(S, E), E.MessaggioErrore)
        Dim D = Scheda(Tab)
        T = D.TabelleAggiuntive(Righe)
        ' The row is saved once here, so tests that use it start from a row already in the
        ' database.
        T.AggiungiRiga()
        Assert.True(D.Salva(E), E.MessaggioErrore)
        Dim Pagina As Control = T
        While Not TypeOf Pagina Is DevExpress.XtraTab.XtraTabPage : Pagina = Pagina.Parent : End While
        D.ContenitoreTAB.SelectedTabPage = Pagina
        Return D
    End Function

    ' A file loaded on a row already saved, then deleted before the card is saved again, leaves the row without a file.
    <Fact>
    Public Sub FileCaricatoEPoiEliminatoNellaRigaSalvata()
        Dim S = Ambiente.NuovoSistema()
        Dim Righe = Tabella(S, "allegato", CDati.TipoCampo.File)
        Dim T As CTabella = Nothing
        Dim D = SchedaConRigaSalvata(S, Righe, T)
        Dim Griglia = Discendenti(T).OfType(Of DataGridView).First
        ' Each verb selects the file cell again, starts editing and clicks it. The item whose tag
        ' starts with the verb is then taken from the menu that click built.
        Dim Voce = Function(Verbo As String)
                       Griglia.CurrentCell = Griglia.Rows(0).Cells(Griglia.Columns.Cast(Of DataGridViewColumn).First(Function(C) C.DataPropertyName = "file_allegato").Index)
                       Griglia.BeginEdit(False)
                       Mouse(Discendenti(Discendenti(T).OfType(Of DevExpress.XtraEditors.ButtonEdit).First).OfType(Of TextBox).First, "OnClick", 5, 5)
                       Return MMain.FM.BottoniMenuPop.First(Function(B) TypeOf B.Tag Is Object() AndAlso CStr(B.Tag(0)) = Verbo)
                   End Function
        Dim Origine = Path.Combine(Path.GetTempPath, Guid.NewGuid.ToString("N") & ".txt")
        File.WriteAllText(Origine, "riga")
        RispondiFile(Origine)
        Voce("CARICAFILE").PerformClick()
        Voce("CANCELLAFILE").PerformClick()
        Assert.True(D.Salva(E), E.MessaggioErrore)
        Dim R As DataRow = S.Tabella("SELECT * FROM " & Righe).Rows(0)
        ' Loading and then deleting before the second save must leave both the name column and the
        ' file column empty.
        Assert.Equal({"", ""}, {CStr(R("file_allegato")), CStr(R("allegato"))})
        D.FORMD.Close()
    End Sub

    ' An image loaded on a row already saved, then deleted before the card is saved again, leaves the row without an image.
    <Fact>
    Public Sub ImmagineCaricataEPoiEliminataNellaRigaSalvata()
        Dim S = Ambiente.NuovoSistema()
        Dim Righe = Tabella(S, "foto", CDati.TipoCampo.Immagine)
        Dim T As CTabella = Nothing
        Dim D = SchedaConRigaSalvata(S, Righe, T)
        Dim Griglia = Discendenti(T).OfType(Of DataGridView).First
        Griglia.CurrentCell = Griglia.Rows(0).Cells(Griglia.Columns.Cast(Of DataGridViewColumn).First(Function(C) C.DataPropertyName = "thumb_foto").Index)
        ' the image cell's menu items, as its click makes them
        Dim Voce = Function(Verbo As String)
                       ' Builds the image cell's menu item as its click does: the verb, the grid
                       ' view and the focused column's tag, handled by PremoBottonePOPDaGriglia.
                       Dim B = MMain.FM.AggiungiVocePopMenu("", {Verbo, T.VistaGriglia, T.VistaGriglia.FocusedColumn.Tag}, Nothing, False)
                       AddHandler B.ItemClick, AddressOf MMain.DB.PremoBottonePOPDaGriglia
                       Return B
                   End Function
        Dim Foto = Path.Combine(Path.GetTempPath, Guid.NewGuid.ToString("N") & ".png")
        Using B As New Drawing.Bitmap(30, 20)
            B.Save(Foto, Drawing.Imaging.ImageFormat.Png)
        End Using
        RispondiFile(Foto)
        Voce("CARICAIM").PerformClick()
        Voce("CANCELLAIM").PerformClick()
        Assert.True(D.Salva(E), E.MessaggioErrore)
        Dim R As DataRow = S.Tabella("SELECT * FROM " & Righe).Rows(0)
        ' The image column must be an empty string, while the thumbnail must be NULL.
        Assert.Equal("", CStr(R("foto")))
        Assert.True(IsDBNull(R("thumb_foto")))
        D.FORMD.Close()
    End Sub

    ' A file that is not a picture, loaded as a row's image, says why it was not loaded.
    <Fact>
    Public Sub FileNonImmagineNellaRigaMostraLErrore()
        Dim S = Ambiente.NuovoSistema()
        Dim Righe = Tabella(S, "foto", CDati.TipoCampo.Immagine)
        Dim T As CTabella = Nothing
        Dim D = SchedaConRigaSalvata(S, Righe, T)
        Dim Griglia = Discendenti(T).OfType(Of DataGridView).First
        Griglia.CurrentCell = Griglia.Rows(0).Cells(Griglia.Columns.Cast(Of DataGridViewColumn).First(Function(C) C.DataPropertyName = "thumb_foto").Index)
        Dim B = MMain.FM.AggiungiVocePopMenu("", {"CARICAIM", T.VistaGriglia, T.VistaGriglia.FocusedColumn.Tag}, Nothing, False)
        AddHandler B.ItemClick, AddressOf MMain.DB.PremoBottonePOPDaGriglia
        Dim Foto = Path.Combine(Path.GetTempPath, Guid.NewGuid.ToString("N") & ".png")
        ' A ".png" file holding text, so only its content shows it is not a picture.
        File.WriteAllText(Foto, "non una foto")
        RispondiFile(Foto)
        ' The caption is cleared first, so any text after the click can only come from this load.
        MMain.FM.NavButton2.Caption = ""
        B.PerformClick()
        Assert.NotEqual("", MMain.FM.NavButton2.Caption)
        D.FORMD.Close()
    End Sub

    ''' <summary>The link the HTML editor's link button L writes from a link dialog filled with Valori (key, value...), read back as its click reads it.</summary>
    Private Function LinkInserito(L As Func(Of FHtml, DevExpress.XtraBars.BarButtonItem), ParamArray Valori() As String) As Newtonsoft.Json.Linq.JObject
        Ambiente.NuovoSistema()
        ' The user categories the first-installation wizard makes, for the links' display restriction.
        Assert.True(MMain.DB.CreaCategorie(MMain.NT.Sistema, E) AndAlso MMain.DB.CaricaCategorieUtenti(MMain.NT.Sistema, E), E.MessaggioErrore)
        Using H As New FHtml
            Rispondi(Function(F) TypeOf F Is FSceltaSuVGriglia, Sub(F)
                                                                    Dim V As FSceltaSuVGriglia = F
                                                                    ' Valori is read in key and value pairs into the
                                                                    ' dialog, which PremutoInvio then confirms.
                                                                    For i = 0 To Valori.Length - 1 Step 2 : V.Valore(Valori(i)) = Valori(i + 1) : Next
                                                                    V.PremutoInvio()
                                                                End Sub)
            L(H).PerformClick()
            Dim Uri = H.TextEdit1.Document.Hyperlinks.Single().NavigateUri
            Return Newtonsoft.Json.Linq.JObject.Parse(Net.WebUtility.HtmlDecode(Mid(Uri, 8)))
        End Using
    End Function

    <Fact>
    Public Sub NotaConVirgoletteLeggibileDalLink()
        Dim J = LinkInserito(Function(H) H.BarButtonItem3, "ETICHETTA", "nota", "NOTA", "Vedi ""Rossi""")
        ' The quotes in the note must come back unchanged through the HTML encoding of the link.
        Assert.Equal("Vedi ""Rossi""", J("note").ToString)
    End Sub

    <Fact>
    Public Sub LinkScriptTieneIParametri()
        Dim J = LinkInserito(Function(H) H.BarButtonItem6, "ETICHETTA", "Esegui", "GGUID", "g1", "PARAM", "{""a"":""1""}")
        ' The PARAM text is stored as a JSON object under setparams, and the label becomes the
        ' description.
        Assert.Equal("1", J("setparams")("a").ToString)
        Assert.Equal("Esegui", J("description").ToString)
    End Sub

    <Fact>
    Public Sub LinkMenuTieneLeCategorie()
        Dim J = LinkInserito(Function(H) H.BarButtonItem7, "ETICHETTA", "Menu", "VALORI", "nios://{&quot;type&quot;:2,&quot;menu&quot;:[]}", "PERMESSI", "(guest)")
        ' The "(guest)" permission must come back in the link as displayable 4.
        Assert.Equal(4, CInt(J("displayable")))
    End Sub
End Class
