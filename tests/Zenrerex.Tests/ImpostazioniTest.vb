' Drives the program's option editors and reminder form as a user would, then checks what the
' program wrote to the database. Each test builds a fresh database and main window through Sistema
' and shows an editor with Mostra. When a dialog opens, a timer tick polls the open forms and
' fills it in, while the call that opened the dialog is still running. Private handlers and the
' grid's protected click method are reached by reflection. Results are read back with SQL, or
' through a second CSistema opened on the same database to check log-in.
Imports System.Windows.Forms
Imports Zenrerex

''' <summary>Options pages (users, counters, lists) and reminders, through the editors' own calls.</summary>
Public Class ImpostazioniTest
    ''' <summary>
    ''' One error holder is used by every call in a test. Its MessaggioErrore is passed as the
    ''' failure text of each Assert, so a failing step reports the program's own message.
    ''' </summary>
    Private E As New CPocketSell.CErrore

    ''' <summary>A new database with its user categories, as the first-run wizard makes it, and a main window.</summary>
    Private Function Sistema() As CSistema
        Dim S = Ambiente.NuovoSistema()
        ' AndAlso skips loading the categories when creating them fails, and E then holds the
        ' creation error.
        Assert.True(MMain.DB.CreaCategorie(S, E) AndAlso MMain.DB.CaricaCategorieUtenti(S, E), E.MessaggioErrore)
        ' Program code reaches the main window through MMain.FM, so it is set before any editor or
        ' card is opened.
        MMain.FM = New FMain
        Return S
    End Function

    ''' <summary>The editor shown in a window, as the Options page shows it.</summary>
    Private Function Mostra(Editor As Control) As Control
        Dim F As New Form With {.Width = 900, .Height = 600}
        ' Docked with Fill, the editor takes the whole client area of the window. DoEvents lets
        ' the window handle its pending messages before the test touches the editor.
        Editor.Dock = DockStyle.Fill : F.Controls.Add(Editor) : F.Show() : Application.DoEvents()
        Return Editor
    End Function

    ''' <summary>The Users page's "add" button, the new-user dialog filled in and confirmed, then Save.</summary>
    Private Sub AggiungiUtente(Nome As String, Password As String, Categoria As String)
        Dim U As CEditorUtenti = Mostra(New CEditorUtenti)
        ' The current users are loaded before the add button is simulated.
        Assert.True(U.CaricaUtenti(E), E.MessaggioErrore)
        ' The add button opens the new-user dialog while the Invoke below is still running. The
        ' dialog is therefore filled from this timer, which polls every 200 ms for the topmost
        ' visible FSceltaSuVGriglia.
        Dim T As New Timer With {.Interval = 200}
        AddHandler T.Tick, Sub()
                               Dim G = Application.OpenForms.OfType(Of FSceltaSuVGriglia).LastOrDefault(Function(x) x.Visible)
                               If G Is Nothing Then Return
                               ' Stopping first keeps a later tick from filling the dialog a
                               ' second time.
                               T.Stop()
                               ' Each pair is a row key of the dialog and its value: P1 and P2
                               ' both take the password, and P3 takes the user category by its
                               ' shown name.
                               For Each V In {({"NOME", Nome}), ({"P1", Password}), ({"P2", Password}), ({"P3", Categoria}), ({"NOME2", Nome & " Rossi"}), ({"INIZIALI", "XY"})}
                                   G.Valore(V(0)) = V(1)
                               Next
                               ' BeginInvoke queues the confirmation, so it runs after this tick
                               ' handler has returned.
                               G.BeginInvoke(Sub() G.PremutoInvio())
                           End Sub
        T.Start()
        ' The handler is private, so it is found by reflection and called with the AGGIUNGI key,
        ' as a press on the table's add button raises it.
        GetType(CEditorUtenti).GetMethod("CTabella1_EventoBottonePremuto", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(U, {Nothing, Nothing, "AGGIUNGI"})
        ' The dialog fills the editor's table; Salva then writes the new user to the database.
        Assert.True(U.Salva(E), E.MessaggioErrore)
    End Sub

    ''' <summary>
    ''' A user added through the Users page logs in with the dialog's password and not with another
    ''' one, and gets the category chosen there.
    ''' </summary>
    <Fact>
    Public Sub UtenteLocaleAccedeConLaSuaPassword()
        Dim S = Sistema()
        AggiungiUtente("mario", "segreta", "(default user)")
        ' A second CSistema on the same database opens it as a fresh log-in, apart from S's
        ' session.
        Dim S2 As New CSistema With {.NomeSistema = S.NomeSistema, .StringaDataBase = S.StringaDataBase, .PercorsoDataBase = S.PercorsoDataBase}
        Assert.False(S2.ApriSistema("mario", "sbagliata", E))
        Assert.True(S2.ApriSistema("mario", "segreta", E), E.MessaggioErrore)
        Assert.False(S2.OpzioniAdmin)
        ' "(default user)" is expected to map to category 2, with the admin options off.
        Assert.Equal(2.0, CDbl(S2.CategoriaUtente))
        ' The second connection is closed by hand once the checks are done.
        S2.CN.Close()
    End Sub

    <Fact>
    Public Sub ContatoreNumeraIlNuovoRecord()
        Dim S = Sistema()
        Dim C As CEditorContatori = Mostra(New CEditorContatori)
        Assert.True(C.CaricaContatori(E), E.MessaggioErrore)
        ' AggiungiRiga(True) returns the new data row, whose columns are then set directly.
        Dim R = C.CTabella6.AggiungiRiga(True)
        R("counterlabel") = "fatture" : R("countervalue") = 6 : R("countermask") = "FT-****/A"
        Assert.True(C.Salva(E), E.MessaggioErrore)
        Assert.True(MMain.DB.CreaTabella("fatture", S, E), E.MessaggioErrore)
        ' A ContatoreGlobale field takes its numbers from the counter whose gguid is in its
        ' gcounter parameter. Here that is the counter just saved, read as the first row of
        ' so_counters.
        Dim Campo As New CDati.CCampo With {.NomeCampo = "numero", .NomeTabella = "fatture", .EtichettaCampo = "numero", .TipoCampo = CDati.TipoCampo.ContatoreGlobale, .VisualizzaColonna = True}
        Campo.Parametri.Add("gcounter", S.Tabella("SELECT gguid FROM so_counters").Rows(0)(0))
        ' CaricaTabelleBase reloads the table definitions, so the new field is known when the card
        ' is built.
        Assert.True(MMain.DB.SalvaCampo(Campo, S, E, False) AndAlso MMain.DB.CaricaTabelleBase(S, E), E.MessaggioErrore)
        Dim D As CDettaglioMobile = MMain.FM.CaricaDettaglioMobile("fatture", "", E)
        ' AggiungiDettaglioMobile adds the card to the main window. Salva then stores the record
        ' and draws its number from the counter.
        Assert.True(MMain.FM.AggiungiDettaglioMobile(D, E) AndAlso D.Salva(E), E.MessaggioErrore)
        Assert.Equal("FT-0007/A", S.Tabella("SELECT numero FROM fatture").Rows(0)(0))
        Assert.Equal(7, CInt(S.Tabella("SELECT countervalue FROM so_counters").Rows(0)(0)))
    End Sub

    ' The check of all counters names the records that share a counter value.
    <Fact>
    Public Sub ContatoreDoppioNominaIRecord()
        ' The two rows with the same number are written straight by SQL, not through a card, so
        ' only the check over all counters sees them.
        Dim S = Sistema()
        Assert.True(MMain.DB.CreaTabella("fatture", S, E), E.MessaggioErrore)
        Dim Campo As New CDati.CCampo With {.NomeCampo = "numero", .NomeTabella = "fatture", .EtichettaCampo = "numero", .TipoCampo = CDati.TipoCampo.ContatoreGlobale, .VisualizzaColonna = True}
        Assert.True(MMain.DB.SalvaCampo(Campo, S, E, False) AndAlso MMain.DB.CaricaTabelleBase(S, E), E.MessaggioErrore)
        Assert.True(S.EseguiSQL("INSERT INTO fatture (gguid,numero) VALUES ('f1','FT-0007/A')", E, "T1") AndAlso S.EseguiSQL("INSERT INTO fatture (gguid,numero) VALUES ('f2','FT-0007/A')", E, "T2"), E.MessaggioErrore)
        ' Assert.Single requires exactly one warning for the one duplicated value.
        Dim Avviso = Assert.Single(MMain.DB.ControlloTotaleContatoriDoppi(S, E))
        Dim Records = CType(Avviso.Parametri("records"), IEnumerable(Of Object)).Cast(Of Dictionary(Of String, Object))
        ' The gguids are sorted, so the order in which the warning lists its records does not
        ' matter.
        Assert.Equal({"f1", "f2"}, Records.Select(Function(R) CStr(R("gguid"))).OrderBy(Function(G) G))
    End Sub

    ' A new card given the counter value of another record is refused as a duplicate.
    <Fact>
    Public Sub ContatoreDoppioRifiutaLaScheda()
        Dim S = Sistema()
        Assert.True(MMain.DB.CreaTabella("fatture", S, E), E.MessaggioErrore)
        Dim Campo As New CDati.CCampo With {.NomeCampo = "numero", .NomeTabella = "fatture", .EtichettaCampo = "numero", .TipoCampo = CDati.TipoCampo.ContatoreGlobale, .VisualizzaColonna = True}
        Assert.True(MMain.DB.SalvaCampo(Campo, S, E, False) AndAlso MMain.DB.CaricaTabelleBase(S, E), E.MessaggioErrore)
        Assert.True(S.EseguiSQL("INSERT INTO fatture (gguid,numero) VALUES ('f1','FT-0007/A')", E, "T1"), E.MessaggioErrore)
        Dim D As CDettaglioMobile = MMain.FM.CaricaDettaglioMobile("fatture", "", E)
        Assert.True(MMain.FM.AggiungiDettaglioMobile(D, E), E.MessaggioErrore)
        ' The new card's numero is given the value that row f1 already holds.
        D.ElencoCampi("numero")(False) = "FT-0007/A"
        Assert.False(D.Salva(E))
        Assert.Equal("EDOP", E.CodiceErrore)
    End Sub

    ''' <summary>A click on a grid's cell, as the user makes it: the cell becomes the current one and its editor opens.</summary>
    Private Shared Sub Clic(T As DataGridView, Colonna As Integer, Riga As Integer)
        ' Setting CurrentCell first makes the click act on the current cell, as a real click does.
        T.CurrentCell = T(Colonna, Riga)
        ' OnCellClick is protected, so it is called by reflection to raise CellClick on the given
        ' cell.
        GetType(DataGridView).GetMethod("OnCellClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(T, {New DataGridViewCellEventArgs(Colonna, Riga)})
    End Sub

    ''' <summary>What the user types goes to the focused box, in place of what is selected there.</summary>
    Private Shared Sub Digita(Dove As Control, Testo As String)
        ' Single throws unless exactly one text box under Dove has focus, which shows that the
        ' click opened an editor. Setting SelectedText replaces only the selection, as typing
        ' does.
        Ambiente.Discendenti(Dove).OfType(Of TextBoxBase).Single(Function(B) B.Focused).SelectedText = Testo
    End Sub

    ' A number typed in a counter's cell, after one click on it, is the counter saved.
    <Fact>
    Public Sub ContatoreDigitatoSalvato()
        Dim S = Sistema()
        Dim C As CEditorContatori = Mostra(New CEditorContatori)
        Assert.True(C.CaricaContatori(E), E.MessaggioErrore)
        ' The new row gets only its label; its value comes from the typed cell.
        C.CTabella6.AggiungiRiga(True)("counterlabel") = "fatture"
        Dim T = C.CTabella6.Griglia.Controls.OfType(Of DataGridView).Single
        ' The new row is the last one, so the click targets its countervalue cell.
        Clic(T, T.Columns("countervalue").Index, T.Rows.Count - 1)
        Digita(C.CTabella6.Griglia, "5")
        ' CloseEditor ends the edit, so the typed 5 is in the data row before Salva reads the
        ' table.
        C.CTabella6.VistaGriglia.CloseEditor()
        Assert.True(C.Salva(E), E.MessaggioErrore)
        Assert.Equal(5, CInt(S.Tabella("SELECT countervalue FROM so_counters").Rows(0)(0)))
    End Sub

    ' The password typed in the new-user dialog (one click on its cell) is the user's, and stays masked once typed.
    <Fact>
    Public Sub PasswordDigitataNelNuovoUtente()
        Dim S = Sistema()
        Dim U As CEditorUtenti = Mostra(New CEditorUtenti)
        Assert.True(U.CaricaUtenti(E), E.MessaggioErrore)
        ' Mostrata takes the text the grid shows in the password cell. Errore keeps any exception
        ' thrown in the tick handler, so the asserts below can see it.
        Dim Mostrata As String = Nothing, Errore As Exception = Nothing
        Dim Tm As New Timer With {.Interval = 200}
        AddHandler Tm.Tick, Sub()
                                Dim G = Application.OpenForms.OfType(Of FSceltaSuVGriglia).LastOrDefault(Function(x) x.Visible)
                                If G Is Nothing Then Return
                                Tm.Stop()
                                Try
                                    Dim T = G.VGridControl2.Controls.OfType(Of DataGridView).Single
                                    ' Riga finds a dialog row by the key in the first element of
                                    ' its Tag and returns that row's index in the grid.
                                    Dim Riga = Function(V As String) G.VGridControl2.Rows.IndexOf(G.VGridControl2.Rows.First(Function(R) R.Tag(0) = V))
                                    For Each P In {"P1", "P2"}
                                        ' Each password row is clicked and typed into, as a user
                                        ' fills P1 and then P2.
                                        Clic(T, 1, Riga(P)) : Digita(G.VGridControl2, "segreta")
                                    Next
                                    ' Clicking NOME moves off the password cell and ends its edit.
                                    ' DoEvents lets the grid update before its shown value is
                                    ' read.
                                    Clic(T, 1, Riga("NOME")) : Application.DoEvents()
                                    Mostrata = CStr(T(1, Riga("P1")).Value)
                                    For Each V In {({"NOME", "mario"}), ({"P3", "(default user)"}), ({"NOME2", "Mario Rossi"}), ({"INIZIALI", "MR"})}
                                        G.Valore(V(0)) = V(1)
                                    Next
                                    G.BeginInvoke(Sub() G.PremutoInvio())
                                Catch ex As Exception
                                    ' On error the dialog is closed, so the Invoke below returns
                                    ' and Assert.Null reports the exception.
                                    Errore = ex : G.Close()
                                End Try
                            End Sub
        Tm.Start()
        GetType(CEditorUtenti).GetMethod("CTabella1_EventoBottonePremuto", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(U, {Nothing, Nothing, "AGGIUNGI"})
        Assert.Null(Errore)
        Assert.True(U.Salva(E), E.MessaggioErrore)
        ' The expected text is seven asterisks, as many as the letters of "segreta", rather than
        ' the password itself.
        Assert.Equal("*******", Mostrata)
        Dim S2 As New CSistema With {.NomeSistema = S.NomeSistema, .StringaDataBase = S.StringaDataBase, .PercorsoDataBase = S.PercorsoDataBase}
        ' The stored password is the typed one, not the masked text: log-in with segreta succeeds.
        Assert.True(S2.ApriSistema("mario", "segreta", E), E.MessaggioErrore)
        S2.CN.Close()
    End Sub

    ' Two archives of a table that swap their indices keep their own records.
    <Fact>
    Public Sub ArchiviScambiatiTengonoIRecord()
        Dim S = Sistema()
        Assert.True(MMain.DB.CreaTabella("clienti", S, E), E.MessaggioErrore)
        Dim A As CEditorArchivi = Mostra(New CEditorArchivi)
        Assert.True(A.CaricaArchivi(E), E.MessaggioErrore)
        ' Two archives of clienti are added: vecchi with index 1 and persi with index 2.
        For Each V In {({"vecchi", 1}), ({"persi", 2})}
            Dim R = A.CTabella5.AggiungiRiga(True) : R("tablename") = "clienti" : R("archivename") = V(0) : R("arcindex") = V(1)
        Next
        Assert.True(A.Salva(E), E.MessaggioErrore)
        ' Record v goes into archive 1 and record p into archive 2, by their arc column.
        Assert.True(S.EseguiSQL("INSERT INTO clienti (gguid,arc) VALUES ('v',1)", E, "") AndAlso S.EseguiSQL("INSERT INTO clienti (gguid,arc) VALUES ('p',2)", E, ""), E.MessaggioErrore)
        ' The editor is reloaded, so its rows hold the saved archives.
        Assert.True(A.CaricaArchivi(E), E.MessaggioErrore)
        For Each R As DataRow In A.CTabella5.TabellaDati.Rows
            ' Subtracting from 3 swaps the indices: 1 becomes 2 and 2 becomes 1. NN is set on each
            ' row too.
            R("arcindex") = 3 - R("arcindex") : R("NN") = True
        Next
        Assert.True(A.Salva(E), E.MessaggioErrore)
        ' Sorted by gguid descending, v comes before p. Record v follows vecchi to 2 and p follows
        ' persi to 1, giving v2 and p1.
        Assert.Equal({"v2", "p1"}, S.Tabella("SELECT gguid,arc FROM clienti ORDER BY gguid DESC").Rows.Cast(Of DataRow).Select(Function(R) R(0) & R(1)))
    End Sub

    ''' <summary>
    ''' A list of two values saved in the Lists page is offered, in order, by an Elenco field that
    ''' points to it.
    ''' </summary>
    <Fact>
    Public Sub ValoriDellElencoOffertiDalCampo()
        Dim S = Sistema()
        Dim L As CEditorElenchi = Mostra(New CEditorElenchi With {.PrimoCaricamento = True})
        Assert.True(L.CaricaElenchi(E), E.MessaggioErrore)
        ' The list row is added first; the value rows added next in CTabella5 are saved with it.
        L.CTabella4.AggiungiRiga(True)("listname") = "colori"
        For Each V In {"rosso", "verde"}
            Dim R = L.CTabella5.AggiungiRiga(True) : R("valore") = V : R("colore") = -1
        Next
        Assert.True(L.Salva(E), E.MessaggioErrore)
        Assert.True(MMain.DB.CreaTabella("auto", S, E), E.MessaggioErrore)
        Dim Campo As New CDati.CCampo With {.NomeCampo = "colore", .NomeTabella = "auto", .EtichettaCampo = "colore", .TipoCampo = CDati.TipoCampo.Elenco}
        ' The field's glist parameter takes the gguid of the saved list, read as the first row of
        ' so_lists.
        Campo.Parametri.Add("glist", S.Tabella("SELECT gguid FROM so_lists").Rows(0)(0))
        Assert.True(MMain.DB.SalvaCampo(Campo, S, E, False), E.MessaggioErrore)
        ' The CElenco control is built from the field as reloaded from the database, so its items
        ' come from the saved list.
        Dim CE As New CElenco With {.Campo = MMain.DB.CreaCCampoControllo(MMain.DB.CreaCTabellaDB(S, "auto").Campi("colore"))}
        Assert.Equal({"rosso", "verde"}, CE.TextEdit1.Properties.Items.Cast(Of Object).Select(Function(I) I.ToString))
    End Sub

    ''' <summary>
    ''' A reminder saved from its form shows up in the main window's notification list.
    ''' </summary>
    <Fact>
    Public Sub PromemoriaSalvatoCompareNellePromemoria()
        ' Only the database and MMain.FM that Sistema sets up are needed here.
        Sistema()
        Dim F As New FPromemoria : F.Show() : Application.DoEvents()
        F.row1.Properties.Value = Now.AddDays(2) : F.row2.Properties.Value = Now.AddDays(2)
        F.row3.Properties.Value = "Chiamare" : F.row4.Properties.Value = "il cliente"
        ' A question the save asks (e.g. a reminder time already past) is answered Yes, as a user would.
        Dim T As New Timer With {.Interval = 300}
        AddHandler T.Tick, Sub()
                               Dim M = Application.OpenForms.OfType(Of FMessaggio).LastOrDefault(Function(x) x.Visible)
                               ' Each question is answered and closed, and the timer keeps
                               ' running, so later questions are answered too.
                               If M IsNot Nothing Then M.Valore = FMessaggio.TipoMessaggio.Si : M.Close()
                           End Sub
        T.Start()
        F.SimpleButton4.PerformClick()
        ' The timer is stopped once the click returns, so it answers no later form.
        T.Stop()
        ' If the reminder is not accepted, the caption of NavButton2 is shown as the failure text.
        Assert.True(F.PromemoriaCorretto, MMain.FM.NavButton2.Caption)
        ' The reminder held in F.Notifica is saved against MMain.NT.Sistema, and the list is then
        ' refreshed.
        Assert.True(MMain.DB.SalvaNotifica(MMain.NT.Sistema, F.Notifica, E), E.MessaggioErrore)
        Assert.True(MMain.FM.CNotifiche1.Aggiorna(E), E.MessaggioErrore)
        ' The items are strings, and one of them must contain the reminder's text.
        Assert.Contains(MMain.FM.CNotifiche1.Elenco.Items.Cast(Of String), Function(I) I.Contains("Chiamare"))
        ' Readable on the main window's black panel.
        Assert.NotEqual(MMain.FM.CNotifiche1.Elenco.ForeColor.ToArgb, MMain.FM.CNotifiche1.Elenco.BackColor.ToArgb)
    End Sub

    ' Two values of a list moved down together with the Down button keep their order, in the list the field offers.
    <Fact>
    Public Sub DueValoriDellElencoSpostatiInGiu()
        Dim S = Sistema()
        Dim L As CEditorElenchi = Mostra(New CEditorElenchi With {.PrimoCaricamento = True})
        Assert.True(L.CaricaElenchi(E), E.MessaggioErrore)
        L.CTabella4.AggiungiRiga(True)("listname") = "colori"
        For Each V In {"rosso", "verde", "blu"}
            Dim R = L.CTabella5.AggiungiRiga(True) : R("valore") = V : R("colore") = -1
        Next
        ' Rows 0 and 1 (rosso and verde) are selected together, leaving blu at row 2.
        L.CTabella5.VistaGriglia.ClearSelection() : L.CTabella5.VistaGriglia.SelectRow(0) : L.CTabella5.VistaGriglia.SelectRow(1)
        ' Down moves both selected values one step, so blu rises above them: rosso, verde, blu
        ' becomes blu, rosso, verde.
        SchemaTest.Premi(L.CTabella5, CTabella.TipoBottone.Giu)
        Assert.True(L.Salva(E), E.MessaggioErrore)
        ' RecuperaElenco returns the saved values in the order the field offers them, each under
        ' the key v.
        Assert.Equal({"blu", "rosso", "verde"}, MMain.DB.RecuperaElenco(S.Tabella("SELECT gguid FROM so_lists").Rows(0)(0), S, E).Select(Function(O) O("v").ToString))
    End Sub

    ' A local user added from a users field, with two different passwords typed, is refused and not saved.
    <Fact>
    Public Sub UtenteDelCampoConPasswordDiverseRifiutato()
        Dim S = Sistema()
        Dim C As CElencoUtenti = Mostra(New CElencoUtenti)
        Dim Rifiutato As Boolean = False
        Dim T As New Timer With {.Interval = 200}
        AddHandler T.Tick, Sub()
                               Dim G = Application.OpenForms.OfType(Of FSceltaSuVGriglia).LastOrDefault(Function(x) x.Visible)
                               If G Is Nothing Then Return
                               T.Stop()
                               For Each V In {({"NOME", "mario"}), ({"P1", "segreta"}), ({"P2", "segreto"})}
                                   G.Valore(V(0)) = V(1)
                               Next
                               ' PremutoInvio is called directly here, not queued, so
                               ' ValoriControllati can be read right after its check.
                               G.PremutoInvio()
                               Rifiutato = Not G.ValoriControllati
                               ' The dialog is closed here either way, so the Invoke below
                               ' returns.
                               G.Close()
                           End Sub
        T.Start()
        ' The private ButtonPressed handler is invoked by reflection with the button at index 2,
        ' as a press on that button raises it.
        GetType(CElencoUtenti).GetMethod("TextEdit1_ButtonPressed", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(C, {C.TextEdit1, New DevExpress.XtraEditors.Controls.ButtonPressedEventArgs(C.TextEdit1.Properties.Buttons(2))})
        Assert.True(Rifiutato)
        ' No so_localusers row for mario was written.
        Assert.Equal(0, S.Tabella("SELECT * FROM so_localusers WHERE username='mario'").Rows.Count)
    End Sub

    ' A user without a display name, listed after one with it, is shown by their own username.
    <Fact>
    Public Sub UtenteSenzaNomeVisualizzatoMostraIlSuo()
        Dim S = Sistema()
        ' admin gets a display name, while mario is inserted afterwards with an empty param
        ' object.
        Assert.True(S.EseguiSQL("UPDATE so_localusers SET param='{""display_name"":""Capo""}' WHERE username='admin'", E, "T1"), E.MessaggioErrore)
        Assert.True(S.EseguiSQL("INSERT INTO so_localusers (gguid,eli,username,param) VALUES ('zz',0,'mario','{}')", E, "T2"), E.MessaggioErrore)
        ' The name returned for mario is his own username, with nothing taken from admin's row.
        Assert.Equal("mario", S.RecuperaNomeUtente("mario"))
    End Sub
End Class
