' Lets an administrator change, by double-clicking a node in the permissions tree, which user
' categories may see, edit or delete a table, field, form, script, print or scheme. Each node
' carries its current permission values in Tag(2) to Tag(6), and a descriptor array in Tag(7)
' whose first element picks the object kind. A dialog shows the values as a category string,
' converts the user's choice back to a number, and writes it to the matching so_ table with the
' current tid. After a successful write the branch reloads the related editor where there is one,
' calls AggiornaNodiPermessi, then runs a silent sync.
Imports DevExpress.XtraTreeList
Imports DevExpress.Data.Filtering
Imports DevExpress.XtraTreeList.Nodes
Imports DevExpress.Utils

Partial Friend Class CEditorUtenti
    Inherits System.Windows.Forms.UserControl
    Implements IOpzioni

    ''' <summary>
    ''' Each kind has its own branch, so at most one block runs per double-click. Closing a dialog
    ''' with X, or a failed UPDATE, leaves the handler with nothing reloaded or synced.
    ''' </summary>
    Private Sub Albero_DoubleClick(sender As Object, e As EventArgs) Handles Albero.DoubleClick
        ' The event args are cast to MouseEventArgs to get the click position, which relies on the
        ' double-click coming from the mouse.
        Dim WhereHitInfo As TreeListHitInfo = CType(sender, TreeList).CalcHitInfo(New Point(CType(e, MouseEventArgs).X, CType(e, MouseEventArgs).Y))

        ' A double-click on empty space or a column header gives no node and is ignored.
        If IsNothing(WhereHitInfo.Node) = False Then
            Dim Nodo As TreeListNode = WhereHitInfo.Node
            ' In the descriptor, element 0 is the kind and element 1 is the key used in the WHERE
            ' clause. Element 2 is the name shown in the dialog title, and element 3 is an extra
            ' part of the title for fields.
            Dim DT() As Object = Nodo.Tag(7)
            ' Nodes whose kind is empty have no permissions to edit and fall through without
            ' effect.
            If DT(0) <> "" Then
                If DT(0) = "tabella" Then

                    Using FScelta As New FSceltaSuVGriglia
                    FScelta.Text = MMain.NT.TR("TABLE") & " (" & DT(1) & ")"
                    FScelta.AggiungiRiga(MMain.NT.TR("DISPLAYABLE"), "P1", FSceltaSuVGriglia.TipoRiga.CategorieUtenti, Nothing)
                    FScelta.AggiungiRiga(MMain.NT.TR("EDITABLE"), "P2", FSceltaSuVGriglia.TipoRiga.CategorieUtenti, Nothing)
                    FScelta.AggiungiRiga(MMain.NT.TR("ELIMINATED"), "P3", FSceltaSuVGriglia.TipoRiga.CategorieUtenti, Nothing)
                    FScelta.AggiungiRiga(MMain.NT.TR("SYNCFORALL"), "P4", FSceltaSuVGriglia.TipoRiga.CategorieUtenti, Nothing)
                    FScelta.AggiungiRiga(MMain.NT.TR("TABLESYNCSEL"), "P5", FSceltaSuVGriglia.TipoRiga.CategorieUtenti, Nothing)
                    FScelta.Height = 250
                    ' Tag(2) to Tag(6) hold displayable, editable, eliminable, sync-for-all and
                    ' sync-selected, in the same order as rows P1 to P5 and the UPDATE columns.
                    FScelta.Valore("P1") = MMain.DB.GeneraStringaCategorieUtenti(MMain.NT.Sistema, Nodo.Tag(2))
                    FScelta.Valore("P2") = MMain.DB.GeneraStringaCategorieUtenti(MMain.NT.Sistema, Nodo.Tag(3))
                    FScelta.Valore("P3") = MMain.DB.GeneraStringaCategorieUtenti(MMain.NT.Sistema, Nodo.Tag(4))
                    FScelta.Valore("P4") = MMain.DB.GeneraStringaCategorieUtenti(MMain.NT.Sistema, Nodo.Tag(5))
                    FScelta.Valore("P5") = MMain.DB.GeneraStringaCategorieUtenti(MMain.NT.Sistema, Nodo.Tag(6))
                    FScelta.ShowDialog()
                    ' Exiting inside Using still disposes the dialog, and the node and database
                    ' stay unchanged.
                    If FScelta.ChiusoConX = True Then Exit Sub

                    ' The node's Tag is overwritten before the UPDATE runs, so the SQL below is
                    ' built from the values just chosen.
                    Nodo.Tag(2) = MMain.DB.GeneraBitWiseCategorieUtenti(MMain.NT.Sistema, FScelta.Valore("P1"))
                    Nodo.Tag(3) = MMain.DB.GeneraBitWiseCategorieUtenti(MMain.NT.Sistema, FScelta.Valore("P2"))
                    Nodo.Tag(4) = MMain.DB.GeneraBitWiseCategorieUtenti(MMain.NT.Sistema, FScelta.Valore("P3"))
                    Nodo.Tag(5) = MMain.DB.GeneraBitWiseCategorieUtenti(MMain.NT.Sistema, FScelta.Valore("P4"))
                    Nodo.Tag(6) = MMain.DB.GeneraBitWiseCategorieUtenti(MMain.NT.Sistema, FScelta.Valore("P5"))
                    End Using

                    ' The values are concatenated straight into the statement as numbers, and tid
                    ' is stamped with NTID on every update.
                    Dim SQL As String = "UPDATE so_tables SET "
                    SQL &= "displayable=" & Nodo.Tag(2) & ","
                    SQL &= "editable=" & Nodo.Tag(3) & ","
                    SQL &= "eliminable=" & Nodo.Tag(4) & ","
                    SQL &= "syncyes=" & Nodo.Tag(5) & ","
                    SQL &= "syncsel=" & Nodo.Tag(6) & ","
                    ' Single quotes in the table name are doubled so the name stays inside the SQL
                    ' string literal, for example O'Hara becomes O''Hara.
                    SQL &= "tid=" & MMain.NT.NTID() & " WHERE tablename='" & Replace(CStr(DT(1)), "'", "''") & "'"
                    ' On failure the error held in MMain.Errore is shown and no reload or sync
                    ' follows.
                    If MMain.NT.Sistema.EseguiSQL(SQL, MMain.Errore, "SCUT", False) = False Then
                        MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                        Exit Sub
                    End If
                    ' For tables the key passed to SalvainSyncBOX carries a "*" prefix before the
                    ' table name, while the field branch passes the gguid as is.
                    MMain.DB.SalvainSyncBOX(MMain.NT.Sistema, "so_tables", "*" & DT(1), 0)
                    ' The table editor is reloaded so that it reflects the new permission columns.
                    MMain.FM.PaginaOpzioni.CEditorTabelle1.CaricaTabelle(MMain.Errore)
                    AggiornaNodiPermessi()
                    MMain.FM.SincronizzaSilenzioso()

                End If

                ' Same flow as tables, but with three rows and a WHERE clause on the field's
                ' gguid.
                If DT(0) = "campo" Then

                    Using FScelta As New FSceltaSuVGriglia
                    FScelta.Text = MMain.NT.TR("FIELD") & " (" & DT(2) & " - " & DT(3) & ")"
                    FScelta.AggiungiRiga(MMain.NT.TR("DISPLAYABLE"), "P1", FSceltaSuVGriglia.TipoRiga.CategorieUtenti, Nothing)
                    FScelta.AggiungiRiga(MMain.NT.TR("EDITABLE"), "P2", FSceltaSuVGriglia.TipoRiga.CategorieUtenti, Nothing)
                    FScelta.AggiungiRiga(MMain.NT.TR("ELIMINATED"), "P3", FSceltaSuVGriglia.TipoRiga.CategorieUtenti, Nothing)
                    FScelta.Height = 250
                    FScelta.Valore("P1") = MMain.DB.GeneraStringaCategorieUtenti(MMain.NT.Sistema, Nodo.Tag(2))
                    FScelta.Valore("P2") = MMain.DB.GeneraStringaCategorieUtenti(MMain.NT.Sistema, Nodo.Tag(3))
                    FScelta.Valore("P3") = MMain.DB.GeneraStringaCategorieUtenti(MMain.NT.Sistema, Nodo.Tag(4))
                    FScelta.ShowDialog()
                    ' Closing with X here exits before any Tag is touched, since the assignments
                    ' come after this check.
                    If FScelta.ChiusoConX = True Then Exit Sub

                    Nodo.Tag(2) = MMain.DB.GeneraBitWiseCategorieUtenti(MMain.NT.Sistema, FScelta.Valore("P1"))
                    Nodo.Tag(3) = MMain.DB.GeneraBitWiseCategorieUtenti(MMain.NT.Sistema, FScelta.Valore("P2"))
                    Nodo.Tag(4) = MMain.DB.GeneraBitWiseCategorieUtenti(MMain.NT.Sistema, FScelta.Valore("P3"))
                    End Using

                    Dim SQL As String = "UPDATE so_fields SET "
                    SQL &= "displayable=" & Nodo.Tag(2) & ","
                    SQL &= "editable=" & Nodo.Tag(3) & ","
                    SQL &= "eliminable=" & Nodo.Tag(4) & ","
                    SQL &= "tid=" & MMain.NT.NTID() & " WHERE gguid='" & Replace(CStr(DT(1)), "'", "''") & "'"
                    If MMain.NT.Sistema.EseguiSQL(SQL, MMain.Errore, "SCUT", False) = False Then
                        MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                        Exit Sub
                    End If
                    ' The changed field row is recorded in the sync box under its gguid before the
                    ' field editor reloads.
                    MMain.DB.SalvainSyncBOX(MMain.NT.Sistema, "so_fields", DT(1), 0)
                    MMain.FM.PaginaOpzioni.CEditorCampi1.CaricaCampi(MMain.Errore)
                    AggiornaNodiPermessi()
                    MMain.FM.SincronizzaSilenzioso()

                End If

                ' Forms, scripts, prints and schemes have a single displayable permission, edited
                ' through ImpostaPermessoVisualizzazione.
                If DT(0) = "sezione" Then

                    Dim NewPermesso As Double = ImpostaPermessoVisualizzazione(Nodo.Tag(2), MMain.NT.TR("FORMS") & " (" & DT(2) & ")")
                    ' An unchanged value skips the write, and -1 means the dialog was closed with
                    ' X. For example, if Tag(2) is 6 and the user confirms 6, nothing is written
                    ' or synced.
                    If NewPermesso = Nodo.Tag(2) Or NewPermesso = -1 Then Exit Sub

                    Dim SQL As String = "UPDATE so_forms SET "
                    SQL &= "displayable=" & NewPermesso & ","
                    SQL &= "tid=" & MMain.NT.NTID() & " WHERE gguid='" & Replace(CStr(DT(1)), "'", "''") & "'"
                    If MMain.NT.Sistema.EseguiSQL(SQL, MMain.Errore, "SCUT", False) = False Then
                        MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                        Exit Sub
                    End If

                    ' Unlike the table and field branches, the Tag is updated only after the
                    ' UPDATE succeeds, so a failed write leaves the node as it was.
                    Nodo.Tag(2) = NewPermesso

                    MMain.FM.PaginaOpzioni.CEditorModuli1.CaricaModuli(MMain.Errore)
                    AggiornaNodiPermessi()
                    MMain.FM.SincronizzaSilenzioso()

                End If

                ' For scripts the value goes into the scriptenable column, not displayable.
                If DT(0) = "script" Then

                    Dim NewPermesso As Double = ImpostaPermessoVisualizzazione(Nodo.Tag(2), MMain.NT.TR("SCRIPT") & " (" & DT(2) & ")")
                    If NewPermesso = Nodo.Tag(2) Or NewPermesso = -1 Then Exit Sub

                    Dim SQL As String = "UPDATE so_scriptslua SET "
                    SQL &= "scriptenable=" & NewPermesso & ","
                    SQL &= "tid=" & MMain.NT.NTID() & " WHERE gguid='" & Replace(CStr(DT(1)), "'", "''") & "'"
                    If MMain.NT.Sistema.EseguiSQL(SQL, MMain.Errore, "SCUT", False) = False Then
                        MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                        Exit Sub
                    End If
                    Nodo.Tag(2) = NewPermesso

                    ' The flag is set before CaricaScript so that the reload runs with it raised.
                    MMain.FM.PaginaOpzioni.CEditorScriptLUA1.PrimoCaricamento = True
                    MMain.FM.PaginaOpzioni.CEditorScriptLUA1.CaricaScript(MMain.Errore)
                    AggiornaNodiPermessi()
                    MMain.FM.SincronizzaSilenzioso()

                End If

                ' Print permissions go to so_prints, keyed by gguid.
                If DT(0) = "stampa" Then

                    Dim NewPermesso As Double = ImpostaPermessoVisualizzazione(Nodo.Tag(2), MMain.NT.TR("PRINTER") & " (" & DT(2) & ")")
                    If NewPermesso = Nodo.Tag(2) Or NewPermesso = -1 Then Exit Sub

                    Dim SQL As String = "UPDATE so_prints SET "
                    SQL &= "displayable=" & NewPermesso & ","
                    SQL &= "tid=" & MMain.NT.NTID() & " WHERE gguid='" & Replace(CStr(DT(1)), "'", "''") & "'"
                    If MMain.NT.Sistema.EseguiSQL(SQL, MMain.Errore, "SCUT", False) = False Then
                        MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                        Exit Sub
                    End If
                    Nodo.Tag(2) = NewPermesso

                    ' Prints and schemes have no editor page to reload, so only the tree refresh
                    ' and sync follow.
                    AggiornaNodiPermessi()
                    MMain.FM.SincronizzaSilenzioso()

                End If

                ' Scheme permissions go to so_schemesmo, keyed by gguid.
                If DT(0) = "schema" Then

                    Dim NewPermesso As Double = ImpostaPermessoVisualizzazione(Nodo.Tag(2), MMain.NT.TR("SCHEMES") & " (" & DT(2) & ")")
                    If NewPermesso = Nodo.Tag(2) Or NewPermesso = -1 Then Exit Sub

                    Dim SQL As String = "UPDATE so_schemesmo SET "
                    SQL &= "displayable=" & NewPermesso & ","
                    SQL &= "tid=" & MMain.NT.NTID() & " WHERE gguid='" & Replace(CStr(DT(1)), "'", "''") & "'"
                    If MMain.NT.Sistema.EseguiSQL(SQL, MMain.Errore, "SCUT", False) = False Then
                        MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                        Exit Sub
                    End If
                    Nodo.Tag(2) = NewPermesso

                    AggiornaNodiPermessi()
                    MMain.FM.SincronizzaSilenzioso()

                End If

            End If
        End If
    End Sub

    ''' <summary>
    ''' Shows a one-row dialog that starts from the current permission rendered as a category
    ''' string. It returns either the chosen value converted back to its numeric form, or -1 when
    ''' the dialog was closed with X.
    ''' </summary>
    Private Function ImpostaPermessoVisualizzazione(Permesso As Double, Titolo As String) As Double

        Using FScelta As New FSceltaSuVGriglia
        FScelta.Text = Titolo
        FScelta.AggiungiRiga(MMain.NT.TR("DISPLAYABLE"), "P1", FSceltaSuVGriglia.TipoRiga.CategorieUtenti, Nothing)
        FScelta.Height = 250
        FScelta.Valore("P1") = MMain.DB.GeneraStringaCategorieUtenti(MMain.NT.Sistema, Permesso)
        FScelta.ShowDialog()
        ' The -1 return is the cancel marker that callers test for before writing.
        If FScelta.ChiusoConX = True Then Return -1.0#
        ' The dialog is disposed on both return paths, because each Return sits inside the Using
        ' block.
        Return MMain.DB.GeneraBitWiseCategorieUtenti(MMain.NT.Sistema, FScelta.Valore("P1"))
        End Using

    End Function

End Class
