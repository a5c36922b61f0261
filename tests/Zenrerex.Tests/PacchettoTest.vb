' Exports and installs packages, exports a grid to CSV and imports CSV files, calling the
' program's methods and answering its dialogs as a user would. Databases come from
' Ambiente.NuovoSistema, mostly seeded by SistemaConClienti, and package files get unique temp
' names from NuovoFile. Rispondi is armed just before any program call that opens a file dialog or
' an FMessaggio question, so its timer finds that form and fills or confirms it. Packages are
' checked in one of two ways: by installing them into a database and querying it, or by reading
' estrazione.txt out of the zip.
Imports System.Windows.Forms
Imports Ionic.Zip
Imports Zenrerex

''' <summary>Packages (.zenrerex with estrazione.txt), grid export and spreadsheet import, through the program's own code.</summary>
Public Class PacchettoTest

    ' Answers the next file dialog with Percorso, or the next message box with Si, as the user would.
    Private Shared Sub Rispondi(Optional Percorso As String = "")
        ' Each call arms one timer, which answers one form and then stops.
        Dim T As New Timer With {.Interval = 200}
        AddHandler T.Tick, Sub()
                               ' The form is the topmost visible one whose class is named
                               ' DialogForm or whose type is FMessaggio.
                               Dim F = Application.OpenForms.OfType(Of Form).LastOrDefault(Function(x) x.Visible AndAlso (x.GetType.Name = "DialogForm" OrElse TypeOf x Is FMessaggio))
                               If F Is Nothing Then Return
                               T.Stop()
                               ' A question is answered Yes and closed, and nothing more is done
                               ' for it.
                               If TypeOf F Is FMessaggio Then CType(F, FMessaggio).Valore = FMessaggio.TipoMessaggio.Si : F.Close() : Return
                               ' The path goes into the editable ComboBox of exactly type
                               ' ComboBox, not a subclass, and the dialog's accept button then
                               ' confirms it.
                               F.Controls.OfType(Of ComboBox).First(Function(c) c.GetType Is GetType(ComboBox) AndAlso c.DropDownStyle = ComboBoxStyle.DropDown).Text = Percorso
                               CType(F.AcceptButton, Button).PerformClick()
                           End Sub
        T.Start()
    End Sub

    ' A database with the table "clienti", its text field "nome" and one row, made as the table and field editors make them.
    Private Shared Function SistemaConClienti(ByRef E As CPocketSell.CErrore) As CSistema
        Dim S As CSistema = Ambiente.NuovoSistema()
        ' The table and its field are made by the same DB methods the editors call; the row is
        ' then added by SQL.
        Assert.True(MMain.DB.CreaTabella("clienti", S, E), E.MessaggioErrore)
        Assert.True(MMain.DB.SalvaCampo(New CDati.CCampo With {.NomeTabella = "clienti", .NomeCampo = "nome", .TipoCampo = CDati.TipoCampo.Testo}, S, E), E.MessaggioErrore)
        Assert.True(S.EseguiSQL("INSERT INTO clienti (gguid,nome) VALUES ('c1','Rossi')", E, "T", False), E.MessaggioErrore)
        Return S
    End Function

    Private Shared Function NuovoFile(Estensione As String) As String
        ' A GUID in N format, 32 hex digits without hyphens, makes each file name unique in the
        ' temp folder.
        Return Path.Combine(Path.GetTempPath, "pacchetto-" & Guid.NewGuid.ToString("N") & "." & Estensione)
    End Function

    <Fact>
    Public Sub DataBaseEsportatoCreaUnNuovoDataBaseDaTemplate()
        Dim E As New CPocketSell.CErrore
        Dim S As CSistema = SistemaConClienti(E)
        ' Export as the main window's ESPORTASTRUTTURAEDATI does.
        Dim Pacchetto As Dictionary(Of String, Object) = New CSincro().EstraiDataBase(S, True, E)
        Dim File As String = NuovoFile(MMain.EstensionePacchetto)
        ' ElencoCampiFileXEsportazione picks, from these patterns, the file fields that are packed
        ' along with the data.
        Assert.True(MMain.NT.SalvaPacchetto(File, Pacchetto, E, MMain.DB.ElencoCampiFileXEsportazione(S, New List(Of String) From {"*welcome*", "*logo*", "*"})), E.MessaggioErrore)
        ' Install as InstallaFilePacchetto hands a template to FStart (AggiungiTemplateDAFile), the new database named "copia".
        Dim Account As New CPocketSell.CSettaggi With {.NomeAccount = "pacchetti"}
        ' The account is registered and made current before FStart is given it.
        MMain.NT.AccountMCP(Account.NomeAccount) = Account
        MMain.NT.AccountAttuale = Account.NomeAccount
        Dim FS As New FStart With {.Storia = FStart.TipoStoria.AggiungiTemplateDAFile, .SAccount = Account}
        FS.FileTemplate = File
        ' CTestone7 holds the name typed for the new database.
        FS.CTestone7.TestoInserito = "copia"
        Assert.True(FS.CreaDBDaTemplate(File, E), E.CodiceErrore & " " & E.MessaggioErrore)
        Dim Nuovo As CSistema = FS.SSistema
        ' The copy is made in its own database, not over the source.
        Assert.NotEqual(S.PercorsoDataBase, Nuovo.PercorsoDataBase)
        ' Opened with admin/admin, the copy holds the field definition and the row c1 of the
        ' source.
        Assert.True(Nuovo.ApriSistema("admin", "admin", E), E.MessaggioErrore)
        Assert.Equal(1, Nuovo.Tabella("SELECT * FROM so_fields WHERE tablename='clienti' AND fieldname='nome'").Rows.Count)
        Assert.Equal("Rossi", Nuovo.Tabella("SELECT nome FROM clienti WHERE gguid='c1'").Rows(0)("nome"))
    End Sub

    <Fact>
    Public Sub TabellaEsportataSiInstallaDallaFinestraPrincipale()
        Dim E As New CPocketSell.CErrore
        Dim S As CSistema = SistemaConClienti(E)
        ' Export as the table editor's ESPORTATABELLA does, with its data.
        Dim Sincro As New CSincro
        Dim Pacchetto As Dictionary(Of String, Object) = Sincro.EstraiTabella(S, "clienti", True, True, E)
        ' EstraiTabella gives the table's structure; the rows are appended to its sync_box list
        ' separately.
        CType(Pacchetto("sync_box"), List(Of Object)).AddRange(Sincro.Estrai_RigheXSynBOX(S, S.Tabella("SELECT * FROM clienti"), "clienti", E, Nothing, Nothing))
        ' The data entry holds MMain.SuperSEME, the source's seed and TEMPLATE set to 0.
        Pacchetto.Add("data", New Dictionary(Of String, Object) From {{"SSEED", MMain.SuperSEME}, {"TEMPLATE", 0}, {"SEED", S.Seme}})
        Dim File As String = NuovoFile(MMain.EstensionePacchetto)
        Assert.True(MMain.NT.SalvaPacchetto(File, Pacchetto, E, MMain.DB.ElencoCampiFileXEsportazione(S, New List(Of String) From {"clienti"})), E.MessaggioErrore)
        ' Install into another database as the INSTALLAPACCHETTO verb does, confirming its question.
        Dim Altro As CSistema = Ambiente.NuovoSistema()
        ' Installing uses the main window, which an earlier test may already have made.
        If MMain.FM Is Nothing Then MMain.FM = New FMain
        ' Rispondi is armed before the install, so its question is confirmed.
        Rispondi()
        Assert.True(MMain.NT.InstallaFilePacchetto(New CPocketSell.CSettaggi, Altro, File, E), E.CodiceErrore & " " & E.MessaggioErrore)
        Assert.Equal("Rossi", Altro.Tabella("SELECT nome FROM clienti").Rows(0)("nome"))
    End Sub

    <Fact>
    Public Sub PacchettoRischiosoODannosoRifiutato()
        Dim E As New CPocketSell.CErrore
        Dim S As CSistema = Ambiente.NuovoSistema()
        ' An entry that would land outside the temp folder: nothing is extracted, nothing installed.
        Dim Fuori As String = "fuori-" & Guid.NewGuid.ToString("N") & ".txt"
        Dim File As String = NuovoFile(MMain.EstensionePacchetto)
        Using Z As New ZipFile
            Z.AddEntry("estrazione.txt", "{""tables"":[{""tablename"":""intrusa"",""gguid"":""x1""}]}")
            ' The entry name starts with ../, which would place the file in the parent of the temp
            ' folder.
            Z.AddEntry("../" & Fuori, "x")
            Z.Save(File)
        End Using
        ' The estrazione.txt entry is well formed here, so the refusal comes from the ../ entry.
        Assert.False(MMain.NT.InstallaFilePacchetto(New CPocketSell.CSettaggi, S, File, E))
        Assert.Equal("E365D - error packet", E.MessaggioErrore)
        ' TrimEnd drops the trailing separator, so GetDirectoryName returns the temp folder's
        ' parent and not the folder itself.
        Assert.False(IO.File.Exists(Path.Combine(Path.GetDirectoryName(MMain.NT.PercorsoTemp.TrimEnd(Path.DirectorySeparatorChar)), Fuori)))
        ' The table named in estrazione.txt is not created either.
        Assert.False(MMain.DB.EsisteTabella("intrusa", S))
        ' A package whose estrazione.txt is not JSON.
        Using Z As New ZipFile
            Z.AddEntry("estrazione.txt", "non json")
            File = NuovoFile(MMain.EstensionePacchetto)
            Z.Save(File)
        End Using
        Assert.False(MMain.NT.InstallaFilePacchetto(New CPocketSell.CSettaggi, S, File, E))
        ' Content that is not JSON gives code E365DA, which differs from the message checked for
        ' the ../ entry.
        Assert.Equal("E365DA", E.CodiceErrore)
    End Sub

    ' A field unticked in the advanced table export, with one click on its tick box, is left out of the package.
    <Fact>
    Public Sub CampoToltoDallEsportazioneAvanzata()
        Dim E As New CPocketSell.CErrore
        Dim S As CSistema = SistemaConClienti(E)
        ' A second field, eta, is added so it can be unticked while nome stays in.
        Assert.True(MMain.DB.SalvaCampo(New CDati.CCampo With {.NomeTabella = "clienti", .NomeCampo = "eta", .TipoCampo = CDati.TipoCampo.NumeroIntero}, S, E), E.MessaggioErrore)
        If MMain.FM Is Nothing Then MMain.FM = New FMain
        Using F As New FEsportaTabella With {.NomeTabella = "clienti"}
            F.Show() : Application.DoEvents()
            Dim V = F.CTabella1.VistaGriglia
            Dim T = F.CTabella1.Griglia.Controls.OfType(Of DataGridView).Single
            ' Single finds the one grid row for eta by its ncampo value. Its index is then used on
            ' the inner DataGridView, with both views listing the rows in the same order.
            Dim Riga = Enumerable.Range(0, V.RowCount).Single(Function(H) V.GetDataRow(H)("ncampo") = "eta")
            T.CurrentCell = T("seleziona", Riga)
            ' The click on the row's seleziona cell unticks it.
            GetType(DataGridView).GetMethod("OnCellClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(T, {New DataGridViewCellEventArgs(T.Columns("seleziona").Index, Riga)})
            Dim File As String = NuovoFile(MMain.EstensionePacchetto)
            ' The save dialog that the export button opens gets this path.
            Rispondi(File)
            F.SimpleButton4.PerformClick()
            Using Z = ZipFile.Read(File), M As New MemoryStream
                Z("estrazione.txt").Extract(M)
                ' GetString keeps a leading byte order mark as U+FEFF, so it is trimmed off before
                ' parsing. The names are then read from the fields array.
                Dim Campi = Newtonsoft.Json.Linq.JObject.Parse(Text.Encoding.UTF8.GetString(M.ToArray).TrimStart(ChrW(&HFEFF)))("fields").Select(Function(C) CStr(C("fieldname"))).ToList
                Assert.Contains("nome", Campi)
                Assert.DoesNotContain("eta", Campi)
            End Using
        End Using
    End Sub

    ' A list field unticked in the advanced table export is left out of the package too.
    <Fact>
    Public Sub CampoElencoToltoDallEsportazioneAvanzata()
        Dim E As New CPocketSell.CErrore
        Dim S As CSistema = SistemaConClienti(E)
        ' The list is inserted straight into so_lists with gguid l1, which the field's glist
        ' parameter then points to.
        Assert.True(S.EseguiSQL("INSERT INTO so_lists (gguid,listname) VALUES ('l1','colori')", E, "T", False), E.MessaggioErrore)
        Dim Campo As New CDati.CCampo With {.NomeTabella = "clienti", .NomeCampo = "colore", .TipoCampo = CDati.TipoCampo.Elenco}
        Campo.Parametri.Add("glist", "l1")
        Assert.True(MMain.DB.SalvaCampo(Campo, S, E), E.MessaggioErrore)
        If MMain.FM Is Nothing Then MMain.FM = New FMain
        Using F As New FEsportaTabella With {.NomeTabella = "clienti"}
            F.Show() : Application.DoEvents()
            Dim V = F.CTabella1.VistaGriglia
            Dim T = F.CTabella1.Griglia.Controls.OfType(Of DataGridView).Single
            ' The row for colore is found and unticked in the same way as eta above.
            Dim Riga = Enumerable.Range(0, V.RowCount).Single(Function(H) V.GetDataRow(H)("ncampo") = "colore")
            T.CurrentCell = T("seleziona", Riga)
            GetType(DataGridView).GetMethod("OnCellClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(T, {New DataGridViewCellEventArgs(T.Columns("seleziona").Index, Riga)})
            Dim File As String = NuovoFile(MMain.EstensionePacchetto)
            Rispondi(File)
            F.SimpleButton4.PerformClick()
            Using Z = ZipFile.Read(File), M As New MemoryStream
                Z("estrazione.txt").Extract(M)
                Dim Campi = Newtonsoft.Json.Linq.JObject.Parse(Text.Encoding.UTF8.GetString(M.ToArray).TrimStart(ChrW(&HFEFF)))("fields").Select(Function(C) CStr(C("fieldname"))).ToList
                Assert.Contains("nome", Campi)
                Assert.DoesNotContain("colore", Campi)
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub GrigliaEsportataInCsv()
        Dim E As New CPocketSell.CErrore
        Dim S As CSistema = SistemaConClienti(E)
        ' The grid is never shown; its data source is enough for the export.
        Dim Griglia As New DevExpress.XtraGrid.GridControl With {.MainView = New DevExpress.XtraGrid.Views.Grid.GridView}
        Griglia.DataSource = S.Tabella("SELECT nome FROM clienti")
        Dim File As String = NuovoFile("csv")
        Rispondi(File)
        ' EsportaGriglia asks for the file with a save dialog, which Rispondi fills in.
        Assert.True(MMain.NT.EsportaGriglia(Griglia, E, "clienti"), E.MessaggioErrore)
        ' The file holds a header with the column name, then the one row.
        Assert.Equal({"nome", "Rossi"}, IO.File.ReadAllLines(File))
    End Sub

    <Fact>
    Public Sub CsvImportatoAggiungeRighe()
        Dim E As New CPocketSell.CErrore
        Dim S As CSistema = SistemaConClienti(E)
        If MMain.FM Is Nothing Then MMain.FM = New FMain
        Dim File As String = NuovoFile("csv")
        ' The two lines have no header, and each becomes a row.
        IO.File.WriteAllLines(File, {"Bianchi", "Verdi"})
        ' As a list's Import button: the file, then column A mapped to the field "nome", then Import.
        Dim Importatore As New CImportatoreDati
        ' This Rispondi answers the file dialog that LanciaImportaTabella opens.
        Rispondi(File)
        Importatore.LanciaImportaTabella("clienti", "Importa")
        ' Row 0 of the mapping table stands for column A, and "nome [nome]" is the entry for the
        ' field nome.
        CType(Importatore.VGridControl2.DataSource, DataTable).Rows(0)("nomecampo") = "nome [nome]"
        ' The second Rispondi answers the question that Importa may ask.
        Rispondi()
        Assert.True(Importatore.Importa(E), E.MessaggioErrore)
        ' The existing row stays, so there are three names.
        Assert.Equal({"Bianchi", "Rossi", "Verdi"}, S.Tabella("SELECT nome FROM clienti ORDER BY nome").Rows.Cast(Of DataRow).Select(Function(R) CStr(R("nome"))).ToArray)
    End Sub

    ' A data package (import_data) keyed by "nome": the row already there is updated, not added again.
    <Fact>
    Public Sub PacchettoDatiAggiornaLaRigaConLaStessaChiave()
        Dim E As New CPocketSell.CErrore
        Dim S As CSistema = SistemaConClienti(E)
        Dim File As String = NuovoFile(MMain.EstensionePacchetto)
        Using Z As New ZipFile
            ' The hand-built estrazione.txt carries the target database's own seed. keys_list
            ' names the key column, and values_list holds one row that matches an existing record
            ' and one that is new.
            Z.AddEntry("estrazione.txt", "{""import_data"":1,""seed"":""" & S.Seme & """,""tablename"":""clienti"",""keys_list"":[""nome""],""values_list"":[{""nome"":""Rossi""},{""nome"":""Verdi""}]}")
            Z.Save(File)
        End Using
        Assert.True(MMain.NT.InstallaFilePacchetto(New CPocketSell.CSettaggi, S, File, E), E.CodiceErrore & " " & E.MessaggioErrore)
        ' Rossi is matched by its key and updated, and Verdi is added: two rows, with no second
        ' Rossi.
        Assert.Equal({"Rossi", "Verdi"}, S.Tabella("SELECT nome FROM clienti ORDER BY nome").Rows.Cast(Of DataRow).Select(Function(R) CStr(R("nome"))).ToArray)
    End Sub

    ' A column mapped to the special field [arc] in the import dialog's list is imported into arc.
    <Fact>
    Public Sub CsvImportatoNelCampoSpecialeArc()
        Dim E As New CPocketSell.CErrore
        Dim S As CSistema = SistemaConClienti(E)
        If MMain.FM Is Nothing Then MMain.FM = New FMain
        Dim File As String = NuovoFile("csv")
        ' Semicolons split each line into columns A and B.
        IO.File.WriteAllLines(File, {"Bianchi;1", "Verdi;0"})
        Dim Importatore As New CImportatoreDati
        Rispondi(File)
        Importatore.LanciaImportaTabella("clienti", "Importa")
        CType(Importatore.VGridControl2.DataSource, DataTable).Rows(0)("nomecampo") = "nome [nome]"
        ' Row 1 of the mapping stands for column B and is sent to the special field [arc].
        CType(Importatore.VGridControl2.DataSource, DataTable).Rows(1)("nomecampo") = "[arc]"
        Rispondi()
        Assert.True(Importatore.Importa(E), E.MessaggioErrore)
        ' Bianchi's second column, 1, ends up in arc.
        Assert.Equal(1, CInt(S.Tabella("SELECT arc FROM clienti WHERE nome='Bianchi'").Rows(0)("arc")))
    End Sub

    ' A mobile card layout exported from its designer (ESPORTA) and installed in another database keeps its table.
    <Fact>
    Public Sub SchemaMobileEsportatoTieneLaTabella()
        Dim E As New CPocketSell.CErrore
        Dim S As CSistema = SistemaConClienti(E)
        MMain.FM = New FMain
        ' The designer is set up with an empty schema gguid and name, and its table is set on the
        ' next line.
        Dim D As New CEDettaglioMobile With {.Visualizzazione = CEDettaglioMobile.TipoVisualizzazione.Windows, .GGUIDSchemaMobile = "", .NomeSchemaMobile = "", .Permesso = 1}
        D.NomeTabella = "clienti"
        Dim File As String = NuovoFile(MMain.EstensionePacchetto)
        Rispondi(File)
        ' The popup handler is called with an item whose Tag holds ESPORTA, as a menu click passes
        ' it; the save dialog it opens takes File.
        D.PremoBottonePOP(Nothing, New DevExpress.XtraBars.ItemClickEventArgs(New DevExpress.XtraBars.BarButtonItem With {.Tag = {"ESPORTA"}}))
        Dim Altro As CSistema = Ambiente.NuovoSistema()
        ' A new main window is made before installing into the second database.
        MMain.FM = New FMain
        Rispondi()
        Assert.True(MMain.NT.InstallaFilePacchetto(New CPocketSell.CSettaggi, Altro, File, E), E.CodiceErrore & " " & E.MessaggioErrore)
        ' The installed layout row in so_schemesmo names clienti.
        Assert.Equal("clienti", Altro.Tabella("SELECT tablename FROM so_schemesmo").Rows(0)(0))
    End Sub
End Class
