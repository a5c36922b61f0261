' Lets the user edit the archive definitions in so_archives through a grid and writes the edits
' back. CaricaArchivi builds the three grid columns once, loads the non-deleted rows ordered by
' ind, and records each row's gguid and arcindex in archiviold. Salva relies on that snapshot, so
' it must run after a load. Salva validates every row before any write, inserts rows that lack a
' stored gguid, and rewrites rows flagged NN. It also retags records in the linked tables when an
' archive's index changed, releases the records of removed archives, and rebuilds the menu if
' anything was written.
Imports System.ComponentModel
Imports DevExpress.Utils
Imports Zenrerex.ZForms
Imports DevExpress.XtraGrid.Columns
Imports Zenrerex.CPocketSell

Partial Friend Class CEditorArchivi
    Implements IOpzioni

    ''' <summary>
    ''' Forwards the grid control's own MODATT flag, which Salva clears after a fully successful
    ''' save.
    ''' </summary>
    Public ReadOnly Property MODATT As Boolean Implements IOpzioni.MODATT
        Get
            If CTabella5.MODATT Then Return True Else Return False
        End Get
    End Property

    ''' <summary>
    ''' Maps each loaded archive's gguid to its arcindex at load time; Salva uses it to spot index
    ''' changes and to find records still tagged with the old index.
    ''' </summary>
    Dim archiviold As New Dictionary(Of String, Integer)

    Public Sub New()

        ' Chiamata richiesta dalla finestra di progettazione.
        InitializeComponent()

        BackColor = NT.ColoreSfondo
        CTabella5.Sfondo = NT.ColoreSfondo
    End Sub

    ''' <summary>
    ''' Returns False with errore filled on failure; columns are built only when the grid has none
    ''' or no table is bound, so later calls just reload the rows.
    ''' </summary>
    Public Function CaricaArchivi(ByRef errore As CErrore) As Boolean
        errore.Reset()

        Try
            If CTabella5.VistaGriglia.Columns.Count = 0 Or IsNothing(CTabella5.TabellaDati) Then
                CTabella5.VistaGriglia.Columns.Clear()
                CTabella5.ColonneBloccate = True
                CTabella5.VisualizzaBottoniSettaggi = True
                CTabella5.VisualizzaBottoneTabella = False
                CTabella5.VisualizzaBottoneGuida = True

                ' A Nothing result stops the load at once, and any column already added stays in
                ' the grid.
                If IsNothing(
                DB.AggiungiColonnaGriglia(
                            NT.Sistema, CTabella5.VistaGriglia,
                             CTabella5,
                            New CDati.CCampo(CDati.TipoCampo.ElencoTabelle, "tablename", NT.TR("TABLENAME"), 50, NT.ColoreTestoColonna, NT.ColoreSfondoColonna),
                                True, errore, False)) Then
                    Return False
                End If


                If IsNothing(
                DB.AggiungiColonnaGriglia(
                            NT.Sistema, CTabella5.VistaGriglia,
                             CTabella5,
                            New CDati.CCampo(CDati.TipoCampo.Testo, "archivename", NT.TR("ARCNAME"), 50, NT.ColoreTestoColonna, NT.ColoreSfondoColonna),
                                True, errore, False)) Then
                    Return False
                End If


                If IsNothing(
                DB.AggiungiColonnaGriglia(
                            NT.Sistema, CTabella5.VistaGriglia,
                             CTabella5,
                            New CDati.CCampo(CDati.TipoCampo.NumeroIntero, "arcindex", NT.TR("ARCINDEX"), 50, NT.ColoreTestoColonna, NT.ColoreSfondoColonna),
                                True, errore, False)) Then
                    Return False
                End If
            End If
            ' Add throws on a duplicate gguid, which the catch turns into E186.
            archiviold.Clear()
            Dim dt = NT.Sistema.Tabella($"SELECT * FROM so_archives WHERE eli=0 ORDER BY ind")
            For Each r As DataRow In dt.Rows
                archiviold.Add(r("gguid"), r("arcindex"))
            Next
            CTabella5.TabellaDati = dt


        Catch ex As Exception
            errore.CodiceErrore = "E186"
            errore.MessaggioErrore = ex.Message
            Return False
        End Try

        Return True
    End Function



    Public Function Salva(ByRef errore As CErrore) As Boolean Implements IOpzioni.Salva
        Try
            Dim RefreshMenu As Boolean = False
            ' Posting the editor first makes a cell still being edited part of the DataTable read
            ' below.
            CTabella5.VistaGriglia.CloseEditor()
            CTabella5.VistaGriglia.PostEditor()
            Dim dt = CTabella5.TabellaDati
            Dim numeriarco As New List(Of String)
            Dim spostamenti As New List(Of String)
            ' This whole pass runs before any SQL, so one bad row aborts with nothing written. The
            ' duplicate key joins arcindex and tablename, so 3 and "orders" become "3orders", and
            ' a second such row gives E286.
            For Each r As DataRow In dt.Rows
                If Trim(r("archivename")) = "" Then
                    errore.CodiceErrore = "E284"
                    errore.MessaggioErrore = NT.TR("NOCREATEARCWITHOUTNAME")
                    Return False
                End If
                If Trim(r("arcindex")) = 0 Then
                    errore.CodiceErrore = "E285"
                    errore.MessaggioErrore = NT.TR("NOARCWITHZERO")
                    Return False
                End If

                If Not numeriarco.Contains(r("arcindex") & r("tablename")) Then
                    numeriarco.Add(r("arcindex") & r("tablename"))
                Else
                    errore.CodiceErrore = "E286"
                    errore.MessaggioErrore = NT.TR("NO2ARCWITHSAMEI") & " (" & r("tablename") & ")"
                    Return False
                End If

            Next
            ' Rows with arcindex 9000 or more are neither inserted nor updated.
            For Each r As DataRow In dt.Rows
                If r("arcindex") < 9000 Then


                    ' A row whose gguid is empty or six characters long gets a fresh GUID. A
                    ' minimal so_archives record is inserted under it, and NN is forced so the
                    ' full UPDATE below fills in the other fields.
                    If r("gguid") = "" Or Len(r("gguid")) = 6 Then
                        r("NN") = True


                        Dim gg = Guid.NewGuid.ToString

                        If Not NT.Sistema.EseguiSQL("INSERT INTO so_archives(gguid,ind,utc,tidc) VALUES ('" & gg & "'," & r("ind") & ",'" & NT.CONVAP(NT.Sistema.NomeUtente) & "'," & NT.NTID & ")", errore, "267", False) Then Return False

                        r("gguid") = gg

                    End If


                    ' Only rows flagged NN are written; the flag drops after a successful UPDATE,
                    ' so a retry after a later failure does not rewrite them.
                    If r("NN") = True Then
                        RefreshMenu = True
                        Dim sqla = "UPDATE so_archives SET tid=" & NT.NTID & ","
                        sqla &= "eli=" & r("eli").ToString & ","
                        sqla &= "arc=" & r("arc").ToString & ","
                        sqla &= "ind=" & r("ind").ToString & ","
                        sqla &= "ut='" & NT.CONVAP(NT.Sistema.NomeUtente) & "',"
                        sqla &= "uta='" & NT.CONVAP(r("uta").ToString) & "',"
                        sqla &= "gguidp='" & NT.CONVAP(r("gguidp").ToString) & "',"
                        sqla &= "exp='" & NT.CONVAP(r("exp").ToString) & "',"
                        sqla &= "tablename='" & NT.CONVAP(r("tablename")) & "',"
                        sqla &= "archivename='" & NT.CONVAP(r("archivename")) & "',"
                        sqla &= "tap='" & NT.CONVAP(r("tap").ToString) & "',"
                        sqla &= "dsp='" & NT.CONVAP(r("dsp").ToString) & "',"
                        sqla &= "dsc='" & NT.CONVAP(r("dsc").ToString) & "',"
                        sqla &= "dsq1=" & r("dsq1").ToString & ","
                        sqla &= "dsq2=" & r("dsq2").ToString & ","
                        sqla &= "arcindex=" & r("arcindex") & " WHERE gguid='" & NT.CONVAP(r("gguid").ToString) & "'"

                        If Not NT.Sistema.EseguiSQL(sqla, errore, "269", False) Then Return False
                        r("NN") = False

                        ' When the index differs from the snapshot, records tagged with the old
                        ' index are first passed to SalvaMultiInSyncBox and then retagged. For
                        ' example, an archive moved from 2 to 5 turns records with arc=2 into
                        ' arc=-5.
                        If archiviold.ContainsKey(r("gguid")) AndAlso archiviold(r("gguid")) <> r("arcindex") Then
                            DB.SalvaMultiInSyncBox(NT.Sistema, r("tablename"), "SELECT gguid FROM " & r("tablename") & " WHERE arc=" & archiviold(r("gguid")).ToString, 0)
                            ' Records first take the negative of their new index, so that two
                            ' archives swapping indices do not merge; the sign is dropped below.
                            If Not NT.Sistema.EseguiSQL("UPDATE " & r("tablename") & " SET arc=-(" & r("arcindex") & "),tid=" & NT.NTID & ",ut='" & NT.CONVAP(NT.Sistema.NomeUtente) & "' WHERE arc=" & archiviold(r("gguid")).ToString, errore, "268", False) Then Return False
                            If Not spostamenti.Contains(r("tablename")) Then spostamenti.Add(r("tablename"))
                        End If
                    End If
                End If
            Next
            ' Runs once per affected table after every archive is handled, so -5 becomes 5 only
            ' when no old index is still waiting to be moved.
            For Each tn In spostamenti
                If Not NT.Sistema.EseguiSQL("UPDATE " & tn & " SET arc=-arc WHERE arc<0", errore, "268", False) Then Return False
            Next
            ' Rows already in the Deleted state are skipped. For each other removed row, records
            ' tagged with its arcindex are reset to arc=0 and then its so_archives record is
            ' removed.
            For Each r In CTabella5.RigheEliminate
                If r.RowState <> DataRowState.Deleted Then

                    DB.SalvaMultiInSyncBox(NT.Sistema, r("tablename"), "SELECT gguid FROM " & r("tablename") & " WHERE arc=" & r("arcindex"), 0)
                    If Not NT.Sistema.EseguiSQL("UPDATE " & r("tablename") & " SET arc=0,tid=" & NT.NTID & ",ut='" & NT.CONVAP(NT.Sistema.NomeUtente) & "' WHERE arc=" & r("arcindex"), errore, "268", False) Then Return False

                    RefreshMenu = True
                    If Not DB.EliminaDefinitivamenteLight(NT.Sistema, "so_archives", r("gguid"), errore) Then Return False
                End If
            Next

            ' Reached only when every write succeeded; any earlier return leaves the pending
            ' removals and the modified flag set.
            CTabella5.RigheEliminate.Clear()
            CTabella5.MODATT = False



            ' The menu is rebuilt only when an archive was updated or removed.
            If RefreshMenu AndAlso Not FM.GeneraMenu(False, errore) Then Return False

        Catch ex As Exception
            errore.CodiceErrore = "E187"
            errore.MessaggioErrore = ex.Message
            Return False
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Opens the "archive" help link and shows the error message if that fails.
    ''' </summary>
    Private Sub CTabella5_PremutoGuida(sender As Object) Handles CTabella5.PremutoGuida
        If Not NT.LinkRedirect("archive", Errore) Then FM.VisualizzaErrore(Errore.MessaggioErrore)
    End Sub
End Class
