' Drives the schema layer the way the Options pages do. Tables and fields are created, altered,
' duplicated and dropped through MMain.DB on a new system, and the Tables, Fields and Forms
' editors are hosted in plain forms and worked through their grid buttons. Premi finds a
' CTabella's button by its kind and clicks it, and Rispondi answers the modal windows that those
' clicks open by polling with a timer. Svuota empties a grid cell through its editor, while Campo
' and Testi read back field rows and menu captions for the assertions. Other tests check that the
' Jet-style SQL the program sends runs on the store.
Imports Zenrerex
Imports System.Windows.Forms

''' <summary>Tables, fields and menu sections defined as the Options page defines them; rows through the program's own SQL.</summary>
Public Class SchemaTest

    Private Shared Function Campo(S As CSistema, Tabella As String, Nome As String) As DataRow
        ' Rows(0) throws when the table has no such field, which fails the calling test at the
        ' lookup.
        Return S.Tabella("SELECT * FROM so_fields WHERE tablename='" & Tabella & "' AND fieldname='" & Nome & "'").Rows(0)
    End Function

    ' A table and its fields created, altered and dropped, rows inserted, read, updated and deleted, on a new file.
    <Fact>
    Public Sub TabellaCampiERighe()
        Dim S As CSistema = Ambiente.NuovoSistema()
        Dim E As New CPocketSell.CErrore
        ' Made as "Clienti" but used below as "clienti", so these steps depend on table names
        ' matching without regard to case.
        Assert.True(MMain.DB.CreaTabella("Clienti", S, E, False), E.MessaggioErrore)
        ' One field per kind, named and labelled after the kind's enum name; the columns are then
        ' found under that name in lower case.
        Dim Tipi = {CDati.TipoCampo.Testo, CDati.TipoCampo.NumeroIntero, CDati.TipoCampo.NumeroVirgola, CDati.TipoCampo.Data, CDati.TipoCampo.Elenco, CDati.TipoCampo.Check}
        For Each T In Tipi
            Assert.True(MMain.DB.SalvaCampo(New CDati.CCampo(T, "clienti", T.ToString, T.ToString), S, E, False, False, False), E.MessaggioErrore)
        Next
        Dim Colonne As DataColumnCollection = S.Tabella("SELECT * FROM clienti").Columns
        ' Expected column types, in the same order as Tipi: Elenco is stored as text and Check as
        ' an integer.
        Assert.Equal({GetType(String), GetType(Integer), GetType(Double), GetType(DateTime), GetType(String), GetType(Integer)}, Tipi.Select(Function(T) Colonne(LCase(T.ToString)).DataType))

        ' Label, parameters and kind changed as FCampo saves an existing field.
        Dim C As CDati.CCampo = MMain.DB.CreaCCampo(Campo(S, "clienti", "testo"))
        C.EtichettaCampo = "Cognome" : C.Parametri("NCAR") = 30 : C.TipoCampo = CDati.TipoCampo.Email
        Assert.True(MMain.DB.SalvaCampo(C, S, E, False, False, False), E.MessaggioErrore)
        Dim R As DataRow = Campo(S, "clienti", "testo")
        ' fieldtype is compared as the text of the enum's integer value, and param as the JSON
        ' written from Parametri.
        Assert.Equal({"Cognome", CStr(CInt(CDati.TipoCampo.Email)), "{""NCAR"":30}"}, {R("fieldlabel"), R("fieldtype").ToString, R("param")})

        ' The field dropped as the Fields tab deletes it.
        Dim Dip As New List(Of Object)
        ' Dip is passed from the check to the drop, so EliminaCampo receives whatever dependencies
        ' IsCampoEliminabile gathered.
        Assert.True(MMain.DB.IsCampoEliminabile(S, "clienti", "elenco", True, Dip, E, True), E.MessaggioErrore)
        Assert.True(MMain.DB.EliminaCampo(S, "clienti", "elenco", CDati.TipoCampo.Elenco, Dip, E), E.MessaggioErrore)
        ' Dropping removes both the table column and the field's so_fields row.
        Assert.False(S.Tabella("SELECT * FROM clienti").Columns.Contains("elenco"))
        Assert.Equal(0, S.Tabella("SELECT * FROM so_fields WHERE tablename='clienti' AND fieldname='elenco'").Rows.Count)

        ' NDATASQL writes the date literal for S.TipoDB, so the insert does not depend on the
        ' database kind.
        Assert.True(S.EseguiSQL("INSERT INTO clienti (gguid,testo,numerointero,numerovirgola,data) VALUES ('g1','Rossi',3,2.5," & MMain.NT.NDATASQL(#5/1/2024 10:00#, S.TipoDB) & ")", E, "T1"), E.MessaggioErrore)
        Assert.True(S.EseguiSQL("UPDATE clienti SET testo='Bianchi', numerovirgola=numerovirgola+1 WHERE gguid='g1'", E, "T2"), E.MessaggioErrore)
        R = S.Tabella("SELECT * FROM clienti WHERE gguid='g1'").Rows(0)
        ' numerovirgola goes from 2.5 to 3.5. It is formatted with the invariant culture so the
        ' decimal point does not depend on the thread, and the date is compared as text to the
        ' minute.
        Assert.Equal({"Bianchi", "3", "3.5", "2024-05-01 10:00"}, {R("testo"), R("numerointero").ToString, CDbl(R("numerovirgola")).ToString(Globalization.CultureInfo.InvariantCulture), CDate(R("data")).ToString("yyyy-MM-dd HH:mm")})
        Assert.True(S.EseguiSQL("DELETE FROM clienti WHERE gguid='g1'", E, "T3"), E.MessaggioErrore)
        Assert.Equal(0, S.Tabella("SELECT * FROM clienti").Rows.Count)
    End Sub

    ' Duplicate, empty and delete a table as the Tables tab does.
    <Fact>
    Public Sub DuplicaSvuotaEliminaTabella()
        Dim S As CSistema = Ambiente.NuovoSistema()
        Dim E As New CPocketSell.CErrore
        Assert.True(MMain.DB.CreaTabella("articoli", S, E), E.MessaggioErrore)
        Assert.True(MMain.DB.SalvaCampo(New CDati.CCampo(CDati.TipoCampo.Testo, "articoli", "nome", "Nome"), S, E, False, False, False), E.MessaggioErrore)
        ' Duplicating copies both the columns and the so_fields rows, so the label "Nome" is found
        ' under articoli2.
        Assert.True(MMain.DB.DuplicaTabella(S, "articoli", "articoli2", E), E.MessaggioErrore)
        Assert.True(S.Tabella("SELECT * FROM articoli2").Columns.Contains("nome"))
        Assert.Equal("Nome", Campo(S, "articoli2", "nome")("fieldlabel"))

        Assert.True(S.EseguiSQL("INSERT INTO articoli2 (gguid,nome) VALUES ('a1','vite')", E, "T4"), E.MessaggioErrore)
        ' The rows that the query selects are deleted for good, while the table itself remains.
        Assert.True(MMain.DB.EliminaDefinitivamenteDaSQL(S, "SELECT * FROM articoli2", E), E.MessaggioErrore)
        Assert.Equal(0, S.Tabella("SELECT * FROM articoli2").Rows.Count)

        Dim Dip As New List(Of Object)
        ' As with fields, the dependency list from the check is handed to the drop. Afterwards
        ' neither the table nor its so_tables row exists.
        Assert.True(MMain.DB.IsTabellaEliminabile(S, "articoli2", True, Dip, E), E.MessaggioErrore)
        Assert.True(MMain.DB.EliminaTabella(S, "articoli2", Dip, E), E.MessaggioErrore)
        Assert.False(MMain.DB.EsisteTabella("articoli2", S))
        Assert.Equal(0, S.Tabella("SELECT * FROM so_tables WHERE tablename='articoli2'").Rows.Count)
    End Sub

    ' A section added on the Forms tab and saved appears in the main window's accordion menu.
    <Fact>
    Public Sub SezioneNelMenu()
        Dim S As CSistema = Ambiente.NuovoSistema()
        Dim E As New CPocketSell.CErrore
        ' The user categories made as the first-run wizard makes them (FStart.CreaSistema.vb:153).
        Assert.True(MMain.DB.CreaCategorie(S, E) AndAlso MMain.DB.CaricaCategorieUtenti(S, E), E.MessaggioErrore)
        Assert.True(MMain.DB.CreaTabella("fornitori", S, E), E.MessaggioErrore)
        MMain.FM = New FMain
        Dim Editor As New CEditorSezioni
        ' The editor is hosted in a shown form because Premi clicks a real WinForms button, and
        ' Button.PerformClick does nothing on a control that cannot be selected.
        Using F As New Form
            F.Controls.Add(Editor)
            F.Show()
            Assert.True(Editor.CaricaModuli(E), E.MessaggioErrore)
            ' The row count before "+" is the index of the row that Aggiungi adds.
            Dim Righe As Integer = Editor.CTabella4.TabellaDati.Rows.Count
            Premi(Editor.CTabella4, CTabella.TipoBottone.Aggiungi)
            Dim R As DataRow = Editor.CTabella4.TabellaDati.Rows(Righe)
            R("formlabel") = "Fornitori"
            R("tablename") = "fornitori"
            R("ttipo_modulo") = MMain.DB.TipiModuli(CDati.TipoModulo.Anagrafica)(0)
            ' Visibility is generated from the current user's category, so the section can be
            ' shown to the user whose menu is built.
            R("tvisualizzabile") = MMain.DB.GeneraStringaCategorieUtenti(S, S.CategoriaUtente)
            R("ttipo_client") = MMain.DB.GeneraStringaCategorieClient(1)
            R("NN") = True
            Assert.True(Editor.Salva(E), E.MessaggioErrore)
        End Using
        Dim W As DataRow = S.Tabella("SELECT * FROM so_forms WHERE formlabel='Fornitori' AND tablename='fornitori'").Rows.Cast(Of DataRow).Single()
        ' NPER must accept the saved displayable value, and clienttype must have bit 1 set. On
        ' failure, the raw values and the category are printed.
        Assert.True(MMain.NT.NPER(W("displayable")) AndAlso (CInt(W("clienttype")) And 1) = 1, W("displayable") & "/" & W("clienttype") & "/" & S.CategoriaUtente)
        Assert.True(MMain.FM.GeneraMenu(False, E), E.MessaggioErrore)
        ' Testi flattens the accordion's nested elements, so the caption is found at any depth.
        Assert.Contains(Testi(MMain.FM.AccordionControl1.Elements), Function(t) t = "Fornitori")
    End Sub

    ' The parameters window of a new section of the given type on table clienti, as the Forms tab opens it (ApriParametriModulo).
    Private Shared Function ParametriSezione(S As CSistema, Tipo As CDati.TipoModulo, Param As String) As FModulo
        Dim E As New CPocketSell.CErrore
        ' The user categories must exist before the editor loads its modules.
        Assert.True(MMain.DB.CreaCategorie(S, E) AndAlso MMain.DB.CaricaCategorieUtenti(S, E), E.MessaggioErrore)
        MMain.FM = New FMain
        Dim Editor As New CEditorSezioni
        Assert.True(Editor.CaricaModuli(E), E.MessaggioErrore)
        ' The row is added through the grid's AggiungiRiga with no button press, then filled as
        ' the Forms tab fills it.
        Dim R As DataRow = Editor.CTabella4.AggiungiRiga()
        R("formlabel") = "Clienti" : R("tablename") = "clienti" : R("param") = Param
        ' The type's display text is the entry of TipiModuli whose numeric code equals Tipo.
        R("ttipo_modulo") = MMain.DB.TipiModuli.First(Function(t) MMain.DB.TipiModuliTONumero(t(0)) = Tipo)(0)
        Dim F As New FModulo
        F.RigaModulo = R
        ' Shown but not disposed here; the callers wrap it in Using.
        F.Show()
        Return F
    End Function

    ' A card section saved with six columns per cell keeps six when its parameters are opened and confirmed.
    <Fact>
    Public Sub SezioneASeiColonneLeTiene()
        Dim S As CSistema = Ambiente.NuovoSistema()
        Dim E As New CPocketSell.CErrore
        Assert.True(MMain.DB.CreaTabella("clienti", S, E), E.MessaggioErrore)
        Using F = ParametriSezione(S, CDati.TipoModulo.Anagrafica, "{""SCELL"":6}")
            ' SimpleButton4 confirms the window, which writes the parameters back into
            ' RigaModulo("param"); the six columns must survive that round trip.
            F.SimpleButton4.PerformClick()
            Assert.Contains("""SCELL"":6", CStr(F.RigaModulo("param")))
        End Using
    End Sub

    ' A tree field saved with no tree picked leaves the section's parameters whole, with the tree choice.
    <Fact>
    Public Sub SezioneConCampoAlberoSenzaAlbero()
        Dim S As CSistema = Ambiente.NuovoSistema()
        Dim E As New CPocketSell.CErrore
        Assert.True(MMain.DB.CreaTabella("clienti", S, E), E.MessaggioErrore)
        Assert.True(MMain.DB.SalvaCampo(New CDati.CCampo(CDati.TipoCampo.Albero, "clienti", "zona", "Zona"), S, E, False, False, False), E.MessaggioErrore)
        Using F = ParametriSezione(S, CDati.TipoModulo.Anagrafica, "{}")
            ' The window must still offer the tree choice, a row of its category tagged "albero",
            ' although the field has no tree picked.
            Assert.Contains(F.category.ChildRows.OfType(Of DevExpress.XtraVerticalGrid.Rows.EditorRow), Function(r) r.Tag = "albero")
        End Using
    End Sub

    Private Shared Function Testi(Elementi As IEnumerable) As IEnumerable(Of String)
        ' Depth-first: each element's own caption comes first, then its children's, so submenu
        ' captions are included.
        Return Elementi.Cast(Of DevExpress.XtraBars.Navigation.AccordionControlElement).SelectMany(Function(x) {x.Text}.Concat(Testi(x.Elements)))
    End Function

    ' A button of a CTabella pressed as the user presses it.
    Friend Shared Sub Premi(T As CTabella, Tipo As CTabella.TipoBottone)
        ' Breadth-first search of T's control tree for the Button whose Tag is a WindowsUIButton
        ' carrying Tipo as its own tag; Val reads a non-numeric tag as 0.
        Dim Coda As New Queue(Of Control)({T})
        While Coda.Count > 0
            Dim C As Control = Coda.Dequeue()
            ' Only the first match is clicked, and the search ends there.
            If TypeOf C Is Button AndAlso TypeOf C.Tag Is DevExpress.XtraBars.Docking2010.WindowsUIButton AndAlso Val(CType(C.Tag, DevExpress.XtraBars.Docking2010.WindowsUIButton).Tag) = Tipo Then CType(C, Button).PerformClick() : Return
            For Each Figlio As Control In C.Controls
                Coda.Enqueue(Figlio)
            Next
        End While
        ' When no button matches, the test fails with the button kind in the message.
        Throw New InvalidOperationException("button " & Tipo.ToString)
    End Sub

    ' The next modal windows are answered in turn: a String fills an input box, a TipoMessaggio a message, any other is closed.
    Private Shared Function Rispondi(ParamArray Risposte As Object()) As List(Of Form)
        ' Answers are consumed in order, one per modal window.
        Dim Coda As New Queue(Of Object)(Risposte), Chiuse As New List(Of Form)
        ' A WinForms timer ticks on the UI thread, so it keeps running inside the modal loop that
        ' a click opens; every 200 ms it looks for the topmost visible modal form.
        Dim T As New Timer With {.Interval = 200}
        AddHandler T.Tick, Sub()
                               Dim F As Form = Application.OpenForms.Cast(Of Form).LastOrDefault(Function(x) x.Modal AndAlso x.Visible)
                               If F Is Nothing Then Return
                               ' Every modal window takes the next answer, even one that is just
                               ' closed, so answers must be queued in the order the windows will
                               ' appear.
                               Dim R = Coda.Dequeue()
                               If TypeOf F Is FInputBox Then CType(F, FInputBox).Valore = R
                               If TypeOf F Is FMessaggio Then CType(F, FMessaggio).Valore = R
                               ' Each window is recorded before it closes. The list is returned at
                               ' once and fills as the windows appear, so callers read it after
                               ' the click returns.
                               Chiuse.Add(F) : F.Close()
                               ' The timer stops after the last answer, so it does not close
                               ' windows that later steps open.
                               If Coda.Count = 0 Then T.Stop()
                           End Sub
        T.Start()
        Return Chiuse
    End Function

    ' "+" and "-" of Options > Tables and Fields reach the editors: a forbidden name asked again, the table made
    ' and its first field's window opened, the new-field window opened, field and table dropped once confirmed.
    <Fact>
    Public Sub PiuEMenoSuTabelleECampi()
        Dim S As CSistema = Ambiente.NuovoSistema()
        Dim E As New CPocketSell.CErrore
        MMain.FM = New FMain
        Dim T As New CEditorTabelle, C As New CEditorCampi
        Using F As New Form
            F.Controls.Add(T) : F.Controls.Add(C) : F.Show()
            Assert.True(T.CaricaTabelle(E), E.MessaggioErrore)
            ' Three windows, in order: the name "so_x" is refused and asked again, "clienti" is
            ' accepted, and the field window that follows is closed.
            Dim Chiuse = Rispondi("so_x", "clienti", "")
            Premi(T.CTabella2, CTabella.TipoBottone.Aggiungi)
            Assert.True(MMain.DB.EsisteTabella("clienti", S) And Not MMain.DB.EsisteTabella("so_x", S))
            ' The last window closed is the field window opened for the new table's first field.
            Assert.IsType(Of FCampo)(Chiuse.Last)
            Assert.True(MMain.DB.SalvaCampo(New CDati.CCampo(CDati.TipoCampo.Testo, "clienti", "nome", "Nome"), S, E, False, False, False), E.MessaggioErrore)
            Assert.True(C.CaricaCampi(E), E.MessaggioErrore)
            ' A single answer, for the field window opened by "+"; that window's EditorCampi must
            ' be the Fields editor C.
            Chiuse = Rispondi("")
            Premi(C.CTabella3, CTabella.TipoBottone.Aggiungi)
            Assert.Same(C, CType(Chiuse.Single, FCampo).EditorCampi)

            ' The row of "nome" is focused so "-" acts on it, and one Si answers the confirmation.
            C.CTabella3.VistaGriglia.FocusedRowHandle = C.CTabella3.TabellaDati.Rows.IndexOf(C.CTabella3.TabellaDati.Select("fieldname='nome'")(0))
            Rispondi(FMessaggio.TipoMessaggio.Si)
            Premi(C.CTabella3, CTabella.TipoBottone.Elimina)
            Assert.False(MMain.DB.EsisteCampo("clienti", "nome", S))
            ' The table's row is focused the same way before its "-" and confirmation.
            T.CTabella2.VistaGriglia.FocusedRowHandle = T.CTabella2.TabellaDati.Rows.IndexOf(T.CTabella2.TabellaDati.Select("tablename='clienti'")(0))
            Rispondi(FMessaggio.TipoMessaggio.Si)
            Premi(T.CTabella2, CTabella.TipoBottone.Elimina)
            Assert.False(MMain.DB.EsisteTabella("clienti", S))
        End Using
    End Sub

    ' After "-" drops a table, the rest of the list keeps its permission columns and the page still saves.
    <Fact>
    Public Sub TabelleDopoEliminazione()
        Dim S As CSistema = Ambiente.NuovoSistema()
        Dim E As New CPocketSell.CErrore
        MMain.FM = New FMain
        Assert.True(MMain.DB.CreaTabella("clienti", S, E, False), E.MessaggioErrore)
        Assert.True(MMain.DB.CreaTabella("ordini", S, E, False), E.MessaggioErrore)
        Dim T As New CEditorTabelle
        Using F As New Form
            F.Controls.Add(T) : F.Show()
            Assert.True(T.CaricaTabelle(E), E.MessaggioErrore)
            T.CTabella2.VistaGriglia.FocusedRowHandle = T.CTabella2.TabellaDati.Rows.IndexOf(T.CTabella2.TabellaDati.Select("tablename='clienti'")(0))
            Rispondi(FMessaggio.TipoMessaggio.Si)
            Premi(T.CTabella2, CTabella.TipoBottone.Elimina)
            Assert.False(MMain.DB.EsisteTabella("clienti", S))
            ' After the drop, the remaining ordini row must still hold a tvisualizzabile that
            ' matches its displayable value, and the page must still save.
            Dim R As DataRow = T.CTabella2.TabellaDati.Select("tablename='ordini'")(0)
            Assert.Equal(MMain.DB.GeneraStringaCategorieUtenti(S, R("displayable")), R("tvisualizzabile"))
            Assert.True(T.Salva(E), E.MessaggioErrore)
        End Using
    End Sub

    ' Names a normal user may not give a table; an existing field is reported, not made twice.
    <Fact>
    Public Sub NomiVietatiECampoEsistente()
        Dim S As CSistema = Ambiente.NuovoSistema()
        Dim E As New CPocketSell.CErrore
        ' The naming rules are checked for a user without SuperU, so the test first asserts it is
        ' off.
        Assert.False(MMain.NT.SuperU)
        ' A so_ prefix and a leading digit are refused, and "Ordini" is refused once "ordini"
        ' exists, since the names are compared without case.
        Assert.False(MMain.DB.CreaTabella("so_x", S, E, False))
        Assert.False(MMain.DB.EsisteTabella("so_x", S))
        Assert.False(MMain.DB.CreaTabella("1tab", S, E, False))
        Assert.True(MMain.DB.CreaTabella("ordini", S, E, False), E.MessaggioErrore)
        Assert.False(MMain.DB.CreaTabella("Ordini", S, E, False))
        Assert.True(MMain.DB.SalvaCampo(New CDati.CCampo(CDati.TipoCampo.Testo, "ordini", "nota", "Nota"), S, E, False, False, False), E.MessaggioErrore)
        ' The field lookup also ignores case, and saving "NOTA" again fails with code E044.
        Assert.True(MMain.DB.EsisteCampo("ORDINI", "Nota", S))
        Assert.False(MMain.DB.SalvaCampo(New CDati.CCampo(CDati.TipoCampo.Testo, "ordini", "NOTA", "x"), S, E, False, False, False))
        Assert.Equal("E044", E.CodiceErrore)
    End Sub

    ' Jet forms the program sends that SQLite reads otherwise: TOP, #date#, LIKE 'so[_]%', '|' + x + '|', case-insensitive =.
    <Fact>
    Public Sub SqlJet()
        Dim S As CSistema = Ambiente.NuovoSistema()
        Dim E As New CPocketSell.CErrore
        Assert.True(MMain.DB.CreaTabella("prove", S, E), E.MessaggioErrore)
        Assert.True(MMain.DB.SalvaCampo(New CDati.CCampo(CDati.TipoCampo.Data, "prove", "quando", "Quando"), S, E, False, False, False), E.MessaggioErrore)
        For i As Integer = 1 To 3
            ' Rows p1 to p3 get ind 1 to 3, uta u1 to u3, and dates in months 1 to 3 of the same
            ' year.
            Assert.True(S.EseguiSQL("INSERT INTO prove (gguid,ind,uta,quando) VALUES ('p" & i & "'," & i & ",'u" & i & "'," & MMain.NT.NDATASQL(New Date(2024, i, 10), S.TipoDB) & ")", E, "T5"), E.MessaggioErrore)
        Next
        ' CDati.CampiBase.vb:285
        Dim T As DataTable = S.Tabella("Select top 1 gguid,ind FROM prove order by ind desc")
        ' TOP 1 with descending ind keeps only p3.
        Assert.Equal("p3", T.Rows.Cast(Of DataRow).Single()("gguid"))
        ' The BETWEEN range covers the second and third months, so two rows match; NDATA gives the
        ' date in the #date# form.
        Assert.Equal(2, S.Tabella("SELECT * FROM prove WHERE [quando] BETWEEN " & MMain.NT.NDATA(New Date(2024, 2, 1)) & " AND " & MMain.NT.NDATA(New Date(2024, 3, 31))).Rows.Count)
        ' The concatenation with '+' must match only the row whose uta is u2.
        Assert.Equal(1, S.Tabella("SELECT * FROM prove WHERE '|' + uta + '|' LIKE '%|u2|%'").Rows.Count)
        ' GGUID='P1' must find the row stored as p1, so the comparison ignores case.
        Assert.Equal(1, S.Tabella("SELECT * FROM prove WHERE GGUID='P1'").Rows.Count)
        ' CEditorTabelle.vb:110 lists the user tables without the system ones.
        Dim Nomi = S.Tabella("SELECT * FROM so_tables WHERE tablename NOT LIKE 'so[_]%' ORDER BY tablename").Rows.Cast(Of DataRow).Select(Function(x) CStr(x("tablename"))).ToList()
        Assert.Contains("prove", Nomi)
        Assert.DoesNotContain(Nomi, Function(n) n.StartsWith("so_"))
    End Sub

    ' A table cell of a grid emptied in its editor, as the user does after picking one: the grid writes a null.
    Private Shared Sub Svuota(T As CTabella, R As DataRow, Campo As String, Valore As String)
        ' The value is set first, as if picked, so the editor opens on a filled cell.
        R(Campo) = Valore
        ' The WinForms grid is found among what Discendenti returns for T. The current cell is R's
        ' row, in the column bound to Campo.
        Dim G = Discendenti(T).OfType(Of DataGridView).First
        G.CurrentCell = G.Rows(T.TabellaDati.Rows.IndexOf(R)).Cells(G.Columns.Cast(Of DataGridViewColumn).First(Function(C) C.DataPropertyName = Campo).Index)
        G.BeginEdit(False)
        ' Clearing the combo box inside the ComboBoxEdit and then closing the editor writes the
        ' null, which the assertion requires instead of an empty string.
        Discendenti(Discendenti(T).OfType(Of DevExpress.XtraEditors.ComboBoxEdit).First).OfType(Of ComboBox).First.Text = ""
        T.VistaGriglia.CloseEditor()
        Assert.True(IsDBNull(R(Campo)))
    End Sub

    ' The extractions of a table (FEstrazioni) with a row whose arrival table was emptied: OK shows the message and keeps the window.
    <Fact>
    Public Sub EstrazioneConTabellaSvuotata()
        Dim S As CSistema = Ambiente.NuovoSistema()
        Dim E As New CPocketSell.CErrore
        Assert.True(MMain.DB.CreaTabella("clienti", S, E), E.MessaggioErrore)
        MMain.FM = New FMain
        Using F As New FEstrazioni
            ' The first so_tables row serves as the table whose extractions are edited.
            F.RigaTabella = S.Tabella("SELECT * FROM so_tables").Rows(0)
            F.Show()
            Dim R = F.CTabella1.AggiungiRiga()
            R("tabellaaggiuntiva") = "righe"
            ' The arrival table is emptied through the grid's editor, which leaves a null there.
            Svuota(F.CTabella1, R, "tabella", "clienti")
            ' SimpleButton4 confirms. The check must fail, and the warning appears as the caption
            ' of the main window's NavButton2.
            F.SimpleButton4.PerformClick()
            Assert.False(F.EstrazioniCorrette)
            Assert.Equal(MMain.NT.TR("WRONGDATACOMPILED"), MMain.FM.NavButton2.Caption)
        End Using
    End Sub

    ' The matches of an extraction with a row whose formula was emptied: OK shows the message and keeps the matches.
    <Fact>
    Public Sub AbbinamentoConFormulaSvuotata()
        Dim S As CSistema = Ambiente.NuovoSistema()
        Dim E As New CPocketSell.CErrore
        Assert.True(MMain.DB.CreaTabella("clienti", S, E) AndAlso MMain.DB.CreaTabella("righe", S, E), E.MessaggioErrore)
        MMain.FM = New FMain
        Using F As New FEstrazioni
            F.RigaTabella = S.Tabella("SELECT * FROM so_tables").Rows(0)
            F.Show()
            Dim R = F.CTabella1.AggiungiRiga()
            R("tabellaaggiuntiva") = "righe" : R("tabella") = "clienti"
            Dim Messaggio As String = Nothing
            ' The timer handles the matches dialog that the column's button opens, which stays
            ' modal until it is closed.
            Dim T As New Timer With {.Interval = 200}
            AddHandler T.Tick, Sub()
                                   Dim D = Application.OpenForms.OfType(Of FSceltaSuTabella).LastOrDefault(Function(x) x.Visible)
                                   If D Is Nothing Then Return
                                   ' Stopped first, so no later tick re-enters while the dialog is
                                   ' being filled.
                                   T.Stop()
                                   Dim A = D.CTabella1.AggiungiRiga()
                                   A("tabella1") = "gguid" : A("tabella2") = "gguid"
                                   ' The formula is emptied through its editor, which leaves a
                                   ' null in the match row.
                                   Svuota(D.CTabella1, A, "formula", "SUM")
                                   D.SimpleButton4.PerformClick()
                                   ' The caption is read before the dialog closes.
                                   Messaggio = MMain.FM.NavButton2.Caption
                                   D.Close()
                               End Sub
            T.Start()
            F.CTabella1.VistaGriglia.Columns("tabbinamenti").ColumnEdit.RaiseClick(Nothing, EventArgs.Empty)
            ' Stopped again in case the dialog never opened.
            T.Stop()
            Assert.Equal(MMain.NT.TR("MOSTCOMPILEALLDATA"), Messaggio)
            ' The matches column stays empty, so the rejected matches were not written to the row.
            Assert.Equal("", R("abbinamenti"))
        End Using
    End Sub
End Class
