' Drives table parameters, Options settings, mail templates, the SQL console and the free quota
' through their own editors and buttons, then checks the database and the shared program state.
' Every test first calls Sistema, which builds a fresh system with tables clienti and anagrafe
' holding one anagrafe row (A1, Rossi Spa). ParametriTabella and Opzioni stand in for the Options
' screens that write parameters and settings. Modal dialogs are answered by a WinForms timer,
' whose ticks still run on the UI thread while the modal loop pumps messages, so the timer is
' started before the call that blocks. MMain.NT and MMain.FM are shared across tests, so flags
' such as SuperU are put back in Finally blocks.
Imports System.Reflection
Imports Zenrerex

''' <summary>Table parameters (read/write triggers), program and database settings, mail templates, SQL console, options by role, free-version quota.</summary>
Public Class ParametriTest
    ''' <summary>
    ''' Shared error holder for the whole class; its MessaggioErrore is the failure text of each
    ''' Assert.True.
    ''' </summary>
    Private E As New CPocketSell.CErrore

    ''' <summary>Tables "clienti" (codice, nome) and "anagrafe" (codice, nome) as the table and field editors make them.</summary>
    Private Function Sistema() As CSistema
        Dim S = Ambiente.NuovoSistema()
        ' Several tests reach MMain.FM for pop-menu items, so a live main form must exist.
        If MMain.FM Is Nothing OrElse MMain.FM.IsDisposed Then MMain.FM = New FMain
        ' Each test starts as a normal user; only the console test turns SuperU on, for its
        ' confirmed DELETE.
        MMain.NT.SuperU = False
        For Each T In {"clienti", "anagrafe"}
            Assert.True(MMain.DB.CreaTabella(T, S, E, False), E.MessaggioErrore)
            For Each C In {"codice", "nome"}
                ' Each field is text, visible and editable, and its name serves also as both
                ' labels.
                Assert.True(MMain.DB.SalvaCampo(New CDati.CCampo With {.NomeCampo = C, .TipoCampo = CDati.TipoCampo.Testo, .NomeTabella = T, .EtichettaCampo = C, .EtichettaCampo2 = C, .Larghezza = 1, .Visualizzabile = 1, .Editabile = 1}, S, E, True, False, False), E.MessaggioErrore)
            Next
        Next
        ' This single row is the one the read trigger looks up, the console deletes and the quota
        ' tests count.
        Assert.True(S.EseguiSQL("INSERT INTO anagrafe (gguid,ind,eli,codice,nome) VALUES ('a1',1,0,'A1','Rossi Spa')", E, "T", False), E.MessaggioErrore)
        ' Reloaded after the schema changes so that later code knows the new tables and fields.
        Assert.True(MMain.DB.CaricaTabelleBase(S, E), E.MessaggioErrore)
        Return S
    End Function

    ''' <summary>Options › Tables › PARAMETRI on the table: FTabella edited by Modifica, OK, then the tables editor saves.</summary>
    Private Sub ParametriTabella(Nome As String, Modifica As Action(Of FTabella))
        Dim ED As New CEditorTabelle
        Assert.True(ED.CaricaTabelle(E), E.MessaggioErrore)
        ' Single fails the test unless the table is listed exactly once.
        Dim R = CType(ED.CTabella2.Griglia.DataSource, DataTable).Rows.Cast(Of DataRow).Single(Function(x) x("tablename") = Nome)
        Dim F As New FTabella With {.DaEditor = False, .RigaTabella = R}
        F.Show()
        Modifica(F)
        ' OK on FTabella writes the edited triggers into the row's param column, which the first
        ' Contains checks before anything reaches the database.
        F.SimpleButton4.PerformClick()
        Assert.Contains("trigger", CStr(R("param")))
        ' Only Salva stores the grid in so_tables, as the second Contains shows.
        Assert.True(ED.Salva(E), E.MessaggioErrore)
        Assert.Contains("trigger", CStr(MMain.NT.Sistema.Tabella("SELECT param FROM so_tables WHERE tablename='" & Nome & "'").Rows(0)(0)))
        ' Reloaded so that cards built afterwards with NuovaScheda carry the new triggers.
        Assert.True(MMain.DB.CaricaTabelleBase(MMain.NT.Sistema, E), E.MessaggioErrore)
    End Sub

    ''' <summary>
    ''' An empty GGUID makes the card a new record, so SalvaDettaglio inserts it.
    ''' </summary>
    Private Function NuovaScheda(Tabella As String) As CDettaglioMobile
        Return New CDettaglioMobile With {.NomeTabella = Tabella, .GGUID = ""}
    End Function

    ''' <summary>Options › Databases › Edit › Enter encryption key, on a database with an encrypted field and no key yet:
    ''' the key is kept and nothing reports an error (the dialog queues no table's rows on this path).</summary>
    <Fact>
    Public Sub ChiaveDiCifraturaInserita()
        Dim S = Sistema()
        ' Marks clienti.nome as encrypted through its field param, which is the state in which the
        ' key is asked for.
        Assert.True(S.EseguiSQL("UPDATE so_fields SET param='{""CRIPTDATA"":1}' WHERE tablename='clienti' AND fieldname='nome'", E, "T", False), E.MessaggioErrore)
        ' Starts with no key, so the key read at the end can only come from the dialog.
        S.ChiaveCifratura = ""
        Dim Errore As String = Nothing
        ' The dialog blocks PremoBottonePOP; meanwhile the timer finds the first visible
        ' FChiaveCifratura and types the key into it.
        Dim T As New Windows.Forms.Timer With {.Interval = 200}
        AddHandler T.Tick, Sub()
                               Dim F = Windows.Forms.Application.OpenForms.OfType(Of FChiaveCifratura).FirstOrDefault(Function(x) x.Visible)
                               If F Is Nothing Then Return
                               T.Stop()
                               F.TextEdit1.Text = "abcdefghijklmnopqrstuvwx"
                               ' The dialog's private click handler is invoked by reflection, just
                               ' as a click on its element would run it.
                               GetType(FChiaveCifratura).GetMethod("NavSI_ElementClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(F, {Nothing, Nothing})
                               ' ErroreTabella is read inside the tick, right after the confirm,
                               ' and it is checked once the dialog has returned.
                               Errore = S.ErroreTabella
                           End Sub
        T.Start()
        ' A pop-menu item carries the verb in its tag, and it is handed to the database editor's
        ' handler as a click would hand it.
        Dim B = MMain.FM.AggiungiVocePopMenu("x", {"INSERISCICHIAVECIFRATURA", Nothing}, Nothing, True)
        Call New CEditorDataBase().PremoBottonePOP(B, New DevExpress.XtraBars.ItemClickEventArgs(B))
        Assert.Equal("", Errore)
        Assert.Equal("abcdefghijklmnopqrstuvwx", S.ChiaveCifratura)
    End Sub

    <Fact>
    Public Sub TriggerLetturaRiempieIlCampo()
        Dim S = Sistema()
        ' One read trigger keyed on [codice], with no conditions: its SQL runs with the value put
        ' in, and ABBI maps the result's nome to the card's nome.
        ParametriTabella("clienti", Sub(F) F.TriggerLettura.Add(New Dictionary(Of String, Object) From {
            {"key", "[codice]"}, {"sql", "SELECT nome FROM anagrafe WHERE codice='[codice]'"},
            {"ABBI", New List(Of Object) From {New Dictionary(Of String, Object) From {{"FROM", "[nome]"}, {"TO", "[nome]"}}}}, {"cond", New List(Of Object)}}))
        Dim D = NuovaScheda("clienti")
        ' The reloaded parameters have reached the new card.
        Assert.Single(D.TriggerLettura)
        D.ElencoCampi("codice")(False) = "A1"
        ' CambioValoreCampo is what an edit fires; with codice A1 the query finds Rossi Spa.
        D.CambioValoreCampo(D.ElencoCampi("codice"))
        Assert.Equal("Rossi Spa", D.ElencoCampi("nome")(False))
    End Sub

    ' A code with an apostrophe, as a surname has it: the read trigger still finds its row.
    <Fact>
    Public Sub TriggerLetturaConApostrofoNelCodice()
        Dim S = Sistema()
        ' The apostrophe is doubled only inside this SQL literal; the test expects the trigger's
        ' own quoted '[codice]' still to find D'Amico Srl.
        Assert.True(S.EseguiSQL("INSERT INTO anagrafe (gguid,ind,eli,codice,nome) VALUES ('a2',2,0,'D''Amico','D''Amico Srl')", E, "T", False), E.MessaggioErrore)
        ParametriTabella("clienti", Sub(F) F.TriggerLettura.Add(New Dictionary(Of String, Object) From {
            {"key", "[codice]"}, {"sql", "SELECT nome FROM anagrafe WHERE codice='[codice]'"},
            {"ABBI", New List(Of Object) From {New Dictionary(Of String, Object) From {{"FROM", "[nome]"}, {"TO", "[nome]"}}}}, {"cond", New List(Of Object)}}))
        Dim D = NuovaScheda("clienti")
        D.ElencoCampi("codice")(False) = "D'Amico"
        D.CambioValoreCampo(D.ElencoCampi("codice"))
        Assert.Equal("D'Amico Srl", D.ElencoCampi("nome")(False))
    End Sub

    <Fact>
    Public Sub TriggerScritturaEsegueLaSuaSQLAlSalvataggio()
        Dim S = Sistema()
        ' One write trigger with one condition on [codice] (operator 1, value A1); the UPDATE
        ' takes its placeholders from the saved card.
        ParametriTabella("clienti", Sub(F) F.TriggerScrittura.Add(New Dictionary(Of String, Object) From {
            {"sql", "UPDATE anagrafe SET nome=[nome] WHERE codice=[codice]"},
            {"cond", New List(Of Object) From {New Dictionary(Of String, Object) From {{"C", "[codice]"}, {"CO", 1}, {"V1", "A1"}}}}}))
        Dim D = NuovaScheda("clienti")
        D.ElencoCampi("codice")(False) = "B2" : D.ElencoCampi("nome")(False) = "Bianchi"
        ' B2 does not meet the condition, so anagrafe keeps Rossi Spa.
        Assert.True(MMain.DB.SalvaDettaglio(S, D, E), E.MessaggioErrore)
        Assert.Equal("Rossi Spa", S.Tabella("SELECT nome FROM anagrafe WHERE codice='A1'").Rows(0)("nome"))
        D = NuovaScheda("clienti")
        D.ElencoCampi("codice")(False) = "A1" : D.ElencoCampi("nome")(False) = "Verdi Srl"
        ' A1 meets the condition, so saving Verdi Srl runs the UPDATE on the A1 row.
        Assert.True(MMain.DB.SalvaDettaglio(S, D, E), E.MessaggioErrore)
        Assert.Equal("Verdi Srl", S.Tabella("SELECT nome FROM anagrafe WHERE codice='A1'").Rows(0)("nome"))
    End Sub

    ' In the read-trigger list a trigger copied and pasted on the first row goes in after it, and the triggers
    ' that followed that row stay.
    <Fact>
    Public Sub TriggerIncollatoTieneLeRigheSeguenti()
        Sistema()
        Dim F As New FTrigger With {.NomeTabellaPadre = "clienti"}
        ' Three read triggers whose SQL is SELECT a, SELECT b and SELECT c.
        F.Trigger = {"a", "b", "c"}.Select(Function(K) CObj(New Dictionary(Of String, Object) From {{"key", "[codice]"}, {"sql", "SELECT " & K}, {"ABBI", New List(Of Object)}, {"cond", New List(Of Object)}})).ToList
        F.Show()
        Dim V = F.CTabella1.VistaGriglia
        ' First copy row 2 (SELECT c), then paste on row 0.
        For Each P In {({2, "COPIARIGHETABELLA2"}), ({0, "INCOLLARIGHETABELLA2"})}
            ' The menu acts on the focused, selected row, so both are set before each right click.
            V.ClearSelection() : V.FocusedRowHandle = P(0) : V.SelectRow(P(0))
            MMain.NT.ClickDestroTabellaGenerica(F.CTabella1, V.GetDataRow(P(0)), Nothing)
            ' The pop item is found by the verb in Tag(1) and clicked.
            MMain.FM.BottoniMenuPop.First(Function(B) TypeOf B.Tag Is Object() AndAlso CStr(B.Tag(1)) = P(1)).PerformClick()
        Next
        ' Pasting after row 0 gives a, c, b, c: the copy goes in second, and b and the original c
        ' move down.
        Assert.Equal({"SELECT a", "SELECT c", "SELECT b", "SELECT c"}, F.CTabella1.TabellaDati.Rows.Cast(Of DataRow).Select(Function(R) CStr(R("stringasql"))))
        F.Close()
    End Sub

    Private Function Opzioni() As COpzioni
        Dim O As New COpzioni
        Assert.True(O.CaricaOpzioni(E), E.MessaggioErrore)
        ' ImpostaOpzioni is called only after CaricaOpzioni has succeeded.
        O.ImpostaOpzioni()
        Return O
    End Function

    <Fact>
    Public Sub SettaggiSalvatiSiRileggonoAlCaricamento()
        Dim S = Sistema()
        Dim O = Opzioni()
        O.ContenitoreTAB.SelectedTabPage = O.XtraTabPage20
        With O.CEditorSettaggi1
            ' The values checked later show that row26, row27 and row28 hold the proxy host, the
            ' proxy port and the flag read back as SincronizzaSuSalva.
            .row26.Properties.Value = "proxy.locale"
            .row27.Properties.Value = "8080"
            .row28.Properties.Value = True
        End With
        O.SimpleButton4.PerformClick()
        ' Next start: the settings database and the database's own settings are read again.
        MMain.NT.Proxy = "" : S.SincronizzaSuSalva = False
        ' Reads the settings-database values back into MMain.NT.
        Assert.NotNull(MMain.NT.CaricaSettaggiMCP(MMain.NT.CNMCP, E))
        Assert.Equal("proxy.locale", MMain.NT.Proxy)
        Assert.Equal("8080", CStr(MMain.NT.PortaProxy))
        ' LeggiSettaggi reads the system's own settings, where the sync flag was stored.
        Assert.True(S.LeggiSettaggi(E), E.MessaggioErrore)
        Assert.True(S.SincronizzaSuSalva)
    End Sub

    <Fact>
    Public Sub TemplateMailRiempitoDalRecord()
        Dim S = Sistema()
        Dim D = NuovaScheda("clienti")
        D.ElencoCampi("nome")(False) = "Rossi Spa"
        ' A saved card whose nome fills the template.
        Assert.True(MMain.DB.SalvaDettaglio(S, D, E), E.MessaggioErrore)
        ' Options › Mail templates: a new template on clienti, opened in FEditorMail, the field "nome" put in its body, saved.
        Dim ED As New CEditorMail
        Assert.True(ED.CaricaMail(E), E.MessaggioErrore)
        ' AggiungiRigaVuota gives a blank so_mails row, and the next line fills its columns as the
        ' editor does.
        Dim R = MMain.DB.AggiungiRigaVuota(S, CType(ED.CTabella1.Griglia.DataSource, DataTable), E)
        R("mailname") = "Benvenuto" : R("tablename") = "clienti" : R("NN") = True : R("mailwindows") = "{}" : R("mailmobile") = "{}" : R("ind") = 1
        Dim F As New FEditorMail With {.CEditor = ED, .Riga = R}
        F.Show()
        ' Puts the nome field into the body as a placeholder.
        Assert.True(F.InserisciCampo(MMain.DB.CreaCCampo(S, "clienti", "nome"), E), E.MessaggioErrore)
        ' SimpleButton2 saves the template to so_mails.
        F.SimpleButton2.PerformClick()
        F.Close()
        Dim M = S.Tabella("SELECT * FROM so_mails WHERE eli=0").Rows.Cast(Of DataRow).Single()
        ' The stored row's name, gguid and mailwindows describe the template; element 1 of the
        ' result is the body.
        Dim Testi = MMain.NT.GeneraTemplateMail(D, {M("mailname"), M("gguid"), M("mailwindows")}, E)
        Assert.Equal("", E.MessaggioErrore)
        Assert.Contains("Rossi Spa", CStr(Testi(1)))
        ' No << marker survives, which shows the placeholder was replaced.
        Assert.DoesNotContain("<<", CStr(Testi(1)))
    End Sub

    ' A list row sends the template: a date left empty (NULL in the database) gives no text, and the other fields
    ' still fill the body.
    <Fact>
    Public Sub TemplateMailConDataVuotaDallaRigaDellElenco()
        Dim S = Sistema()
        ' The date field nascita is added and the schema reloaded before the row is inserted.
        Assert.True(MMain.DB.SalvaCampo(New CDati.CCampo With {.NomeCampo = "nascita", .TipoCampo = CDati.TipoCampo.Data, .NomeTabella = "clienti", .EtichettaCampo = "nascita", .EtichettaCampo2 = "nascita", .Larghezza = 1, .Visualizzabile = 1, .Editabile = 1}, S, E, True, False, False), E.MessaggioErrore)
        Assert.True(MMain.DB.CaricaTabelleBase(S, E), E.MessaggioErrore)
        ' Inserted by SQL without nascita, so that field stays NULL.
        Assert.True(S.EseguiSQL("INSERT INTO clienti (gguid,ind,eli,nome) VALUES ('c1',1,0,'Rossi Spa')", E, "T", False), E.MessaggioErrore)
        Dim ED As New CEditorMail
        Assert.True(ED.CaricaMail(E), E.MessaggioErrore)
        Dim R = MMain.DB.AggiungiRigaVuota(S, CType(ED.CTabella1.Griglia.DataSource, DataTable), E)
        R("mailname") = "Benvenuto" : R("tablename") = "clienti" : R("NN") = True : R("mailwindows") = "{}" : R("mailmobile") = "{}" : R("ind") = 1
        Dim F As New FEditorMail With {.CEditor = ED, .Riga = R}
        F.Show()
        For Each C In {"nascita", "nome"}
            Assert.True(F.InserisciCampo(MMain.DB.CreaCCampo(S, "clienti", C), E), E.MessaggioErrore)
        Next
        F.SimpleButton2.PerformClick()
        F.Close()
        Dim M = S.Tabella("SELECT * FROM so_mails WHERE eli=0").Rows.Cast(Of DataRow).Single()
        Dim Riga = S.Tabella("SELECT * FROM clienti WHERE gguid='c1'").Rows(0)
        Assert.True(IsDBNull(Riga("nascita")))
        ' Here GeneraTemplateMail takes a DataRow, as a list sends it, instead of a card.
        Dim Testi = MMain.NT.GeneraTemplateMail(Riga, {M("mailname"), M("gguid"), M("mailwindows")}, E)
        Assert.Contains("Rossi Spa", CStr(Testi(1)))
    End Sub

    ' The run button of the console (index 0), pressed as the mouse presses it.
    Private Shared Sub Esegui(C As CSQL)
        ' Invokes ButtonEdit's non-public PremiBottone with button 0, the path a mouse press
        ' takes.
        GetType(DevExpress.XtraEditors.ButtonEdit).GetMethod("PremiBottone", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(C.ButtonEdit1, {C.ButtonEdit1.Properties.Buttons(0)})
    End Sub

    <Fact>
    Public Sub ConsoleSQLRifiutaDeletePerUtenteNormale()
        Dim S = Sistema()
        Dim C As New CSQL
        C.ButtonEdit1.Text = "DELETE FROM anagrafe"
        Esegui(C)
        ' The one row from Sistema remains, so the DELETE was refused.
        Assert.Equal(1, S.Tabella("SELECT * FROM anagrafe").Rows.Count)
        C.ButtonEdit1.Text = "SELECT * FROM anagrafe"
        Esegui(C)
        ' A SELECT still runs and fills the grid with that row.
        Assert.Equal(1, CType(C.Griglia.DataSource, DataTable).Rows.Count)
        ' The super user may, after confirming.
        MMain.NT.SuperU = True
        ' The super user's DELETE asks for confirmation in FMessaggio; the tick answers Si and
        ' closes it.
        Dim T As New System.Windows.Forms.Timer With {.Interval = 200}
        AddHandler T.Tick, Sub()
                               Dim F = System.Windows.Forms.Application.OpenForms.OfType(Of FMessaggio).LastOrDefault(Function(x) x.Visible)
                               If F IsNot Nothing Then T.Stop() : F.Valore = FMessaggio.TipoMessaggio.Si : F.Close()
                           End Sub
        T.Start()
        Try
            C.ButtonEdit1.Text = "DELETE FROM anagrafe"
            Esegui(C)
            Assert.Equal(0, S.Tabella("SELECT * FROM anagrafe").Rows.Count)
        Finally
            ' The timer and SuperU are put back even if an assert fails, since MMain.NT is shared.
            T.Stop() : MMain.NT.SuperU = False
        End Try
    End Sub

    ' Other statements that change the database (here ALTER TABLE) are refused to the normal user too.
    <Fact>
    Public Sub ConsoleSQLRifiutaAlterPerUtenteNormale()
        Dim S = Sistema()
        Dim C As New CSQL
        C.ButtonEdit1.Text = "ALTER TABLE anagrafe ADD nota TEXT(50)"
        Esegui(C)
        ' The column nota does not exist, so the ALTER did not run.
        Assert.False(S.Tabella("SELECT * FROM anagrafe").Columns.Contains("nota"))
    End Sub

    <Fact>
    Public Sub OpzioniAmministratoreNascosteAlNonAmministratore()
        Dim S = Sistema()
        ' optionsadmin is cleared for every local user, and the current user is then reread.
        Assert.True(S.EseguiSQL("UPDATE so_localusers SET optionsadmin=0", E, "T", False), E.MessaggioErrore)
        Assert.True(S.RicaricaUtenteCorrente(E), E.MessaggioErrore)
        Dim O = Opzioni()
        ' Pages 20 (settings) and 24 are hidden, while 15, which holds the info card, stays
        ' visible.
        Assert.False(O.XtraTabPage20.PageVisible)
        Assert.False(O.XtraTabPage24.PageVisible)
        Assert.True(O.XtraTabPage15.PageVisible)
    End Sub

    <Fact>
    Public Sub QuotaGratuitaRifiutaIlRecordOltreIlLimite()
        Dim S = Sistema()
        Assert.False(S.VersioneStandard)
        ' Set to False so the free-quota check runs.
        MMain.SaltaControlloGratis = False
        S.LimitiDati("general") = 1
        ' FSpaziofinito is shown modally (near the limit and at the limit): closed as the user would.
        Dim T As New System.Windows.Forms.Timer With {.Interval = 200}
        ' Closes FSpaziofinito on every tick while it is open.
        AddHandler T.Tick, Sub() System.Windows.Forms.Application.OpenForms.OfType(Of FSpaziofinito).FirstOrDefault?.Close()
        T.Start()
        Try
            ' anagrafe starts with the row from Sistema; this card still saves and brings it to 2,
            ' and the next one is refused with E998 while the count stays 2.
            Assert.True(MMain.DB.SalvaDettaglio(S, NuovaScheda("anagrafe"), E), E.MessaggioErrore)
            Assert.False(MMain.DB.SalvaDettaglio(S, NuovaScheda("anagrafe"), E))
            Assert.Equal("E998", E.CodiceErrore)
            Assert.Equal(2, S.Tabella("SELECT * FROM anagrafe").Rows.Count)
        Finally
            T.Stop()
        End Try
    End Sub

    <Fact>
    Public Sub SpazioGratisPerGruppo()
        Dim S = Sistema()
        ' Limit 3, against the one anagrafe row from Sistema.
        S.LimitiDati("general") = 3
        Dim F As New FSpazio With {.Tipo = FSpazio.TipoLettura.Gratis}
        Dim R = F.CTabella1.TabellaDati.Rows.Cast(Of DataRow).Single(Function(x) x("dati") = "general")
        ' Used is 1.0 as a Single, and free is 3 − 1 = 2, given as a string.
        Assert.Equal(1.0F, R("usato"))
        Assert.Equal("2", R("liberi"))
        Assert.Equal(4, R("CC"))
    End Sub

    <Fact>
    Public Sub TuoiDatiSalvatiNellaRigaInfo()
        Dim S = Sistema()
        ' Adds a text field ragione to table info.
        Assert.True(MMain.DB.SalvaCampo(New CDati.CCampo With {.NomeCampo = "ragione", .TipoCampo = CDati.TipoCampo.Testo, .NomeTabella = "info", .EtichettaCampo = "Ragione", .EtichettaCampo2 = "Ragione", .Larghezza = 1, .Visualizzabile = 1, .Editabile = 1}, S, E, True, False, False), E.MessaggioErrore)
        ' ElencoTabelleDB is emptied before Options loads, so the info card is built from a fresh
        ' read that includes ragione.
        MMain.DB.ElencoTabelleDB.Clear()
        Dim O = Opzioni()
        O.ContenitoreTAB.SelectedTabPage = O.XtraTabPage15
        O.Info.ElencoCampi("ragione")(False) = "Rossi Spa"
        ' OK saves the info card into its fixed row.
        O.SimpleButton4.PerformClick()
        Assert.Equal("Rossi Spa", S.Tabella("SELECT ragione FROM info WHERE gguid='00000000-0000-1111-1111-000000000000'").Rows(0)(0))
    End Sub

    <Fact>
    Public Sub BackupAllaChiusura()
        Dim S = Sistema()
        ' A unique temporary folder, so no zip from an earlier run can be found there.
        Dim Cartella = Path.Combine(Path.GetTempPath, "bk-" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(Cartella)
        ' Options › Settings: backup folder and "backup on close", saved; then the main window is closed.
        Dim O = Opzioni()
        O.ContenitoreTAB.SelectedTabPage = O.XtraTabPage20
        O.CEditorSettaggi1.row23.Properties.Value = Cartella
        ' The backup-on-close choice is given as its translated caption, the value the settings
        ' row holds.
        O.CEditorSettaggi1.row24.Properties.Value = MMain.NT.TR("CLOSEPRBACKUP")
        O.SimpleButton4.PerformClick()
        ' An account named locale is made current before the main window opens.
        MMain.NT.AccountMCP("locale") = New CPocketSell.CSettaggi With {.NomeAccount = "locale"}
        MMain.NT.AccountAttuale = "locale"
        MMain.FM = New FMain
        MMain.FM.Show()
        ' Closing FMain writes bk_<system name>.zip into the folder, and the zip must hold the
        ' database file.
        MMain.FM.Close()
        Using Z = Ionic.Zip.ZipFile.Read(Path.Combine(Cartella, "bk_" & S.NomeSistema & ".zip"))
            Assert.Contains(Z.Entries, Function(x) x.FileName = Path.GetFileName(S.PercorsoDataBase))
        End Using
    End Sub
End Class
