' Deletes a user-defined field or a whole table, together with the elements that depend on it.
' PreEliminaCampo and PreEliminaTabella are the interactive entry points. Each asks
' IsCampoEliminabile or IsTabellaEliminabile for a list of dependent operations. If the list is
' empty it asks a yes/no question; otherwise it shows the list in an FSceltaSuTabella dialog. It
' stops if the user declines or closes the dialog with X. EliminaCampo and EliminaTabella then run
' the SQL through Sistema.EseguiSQL and hand dependent operations to EseguiOperazioneEliminazione,
' and the table path first saves a rewind package. Every method resets errore, returns False on
' failure and fills errore with its own code when an exception is caught.
Imports System.Math


Imports DevExpress.XtraGrid
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraBars
Imports DevExpress.XtraEditors
Imports DevExpress.XtraPivotGrid
Imports Newtonsoft.Json.Linq
Imports DevExpress.Utils
Imports Newtonsoft.Json
Imports System.Data.SqlClient
Imports DevExpress.XtraEditors.DXErrorProvider
Imports TXTextControl

Partial Class CDati

    ''' <summary>
    ''' Riga must carry tablename, fieldname and fieldtype; fieldtype is passed on as the TipoCampo
    ''' that decides which extra columns EliminaCampo drops. True is returned only after
    ''' EliminaCampo succeeds.
    ''' </summary>
    Public Function PreEliminaCampo(ByVal Sistema As CSistema, ByVal Riga As DataRow, ByRef errore As CPocketSell.CErrore) As Boolean

        errore.Reset()

        Try

            Dim ToDo As New List(Of Object)
            If IsCampoEliminabile(NT.Sistema, Riga("tablename"), Riga("fieldname"), True, ToDo, errore, True) = False Then
                Return (False)
            End If
            ' With nothing else affected, a plain yes/no question replaces the dialog, and
            ' answering No aborts before any SQL runs.
            If ToDo.Count = 0 Then

                If NT.CBOX(NT.TR("DELETEFIELDDEF"), FMessaggio.TipoPulsanti.SINO, FMessaggio.TipoIcona.Domanda, "OK") = FMessaggio.TipoMessaggio.No Then Return False
            Else

                ' The Using block disposes the dialog on every exit, including the early Return
                ' False paths inside it.
                Using FSceltaSuTabella As New FSceltaSuTabella

                FSceltaSuTabella.TableLayoutPanel2.ColumnStyles.Item(3).Width = 135
                FSceltaSuTabella.Width = 600
                FSceltaSuTabella.Text = NT.TR("ELEMENTCHANGE")
                FSceltaSuTabella.CTabella1.VisualizzaBottoni = False
                FSceltaSuTabella.CTabella1.VisualizzaBottoniSettaggi = False
                FSceltaSuTabella.CTabella1.VistaGriglia.OptionsView.ShowIndicator = False
                FSceltaSuTabella.CTabella1.DisattivaSelezione = True

                ' t2 is the grid's data source; gruppo and descrizione get visible columns below,
                ' while CC stays a data column only.
                Dim t2 As New DataTable
                Dim column As New DataColumn()
                With column
                    .ColumnName = "gruppo"
                    .DataType = System.Type.GetType("System.String")
                End With
                t2.Columns.Add(column)

                column = New DataColumn()
                With column
                    .ColumnName = "descrizione"
                    .DataType = System.Type.GetType("System.String")
                End With
                t2.Columns.Add(column)
                column = New DataColumn()
                With column
                    .ColumnName = "CC"
                    .DataType = System.Type.GetType("System.Int32")
                End With
                t2.Columns.Add(column)

                Dim ColG As DevExpress.XtraGrid.Columns.GridColumn
                ' AggiungiColonnaGriglia returns Nothing on failure with errore already set, so
                ' the method gives up before showing the dialog.
                ColG = AggiungiColonnaGriglia(NT.Sistema, FSceltaSuTabella.CTabella1.VistaGriglia, FSceltaSuTabella.CTabella1, New CCampo("gruppo", NT.TR("GROUP"), TipoCampo.Testo), False, errore, False)
                If IsNothing(ColG) Then
                    Return False
                End If
                ColG.OptionsColumn.FixedWidth = True
                ColG.Width = 150

                If IsNothing(AggiungiColonnaGriglia(NT.Sistema, FSceltaSuTabella.CTabella1.VistaGriglia, FSceltaSuTabella.CTabella1, New CCampo("descrizione", NT.TR("DESCRIPTION"), TipoCampo.Testo), False, errore, False)) Then
                    Return False
                End If

                For Each d As Dictionary(Of String, Object) In ToDo


                    Dim r As DataRow = t2.NewRow
                    r("gruppo") = d("group")
                    r("descrizione") = d("desc")
                    r("CC") = 0
                    If d("tipo") = 1 Or d("tipo") = 2 Or d("tipo") = 3 Then
                        r("CC") = 3
                    End If
                    t2.Rows.Add(r)
                Next
                FSceltaSuTabella.CTabella1.TabellaDati = t2

                ' Selection is disabled, so the dialog only displays the list; any close other
                ' than X goes on to the deletion.
                FSceltaSuTabella.ShowDialog()


                ' ChiusoConX True cancels the deletion, and nothing has been deleted at this
                ' point.
                If FSceltaSuTabella.ChiusoConX = True Then Return False
                End Using

            End If
            Dim tabella As String = Riga("tablename")
            Dim campo As String = Riga("fieldname")

            If EliminaCampo(NT.Sistema, Riga("tablename"), Riga("fieldname"), Riga("fieldtype"), ToDo, errore) = False Then Return False
            Return (True)
        Catch ex As Exception
            errore.CodiceErrore = "E249Y"
            errore.MessaggioErrore = ex.Message
            Return (False)
        End Try
    End Function

    ''' <summary>
    ''' Only the tablename column of Riga is read here.
    ''' </summary>
    Public Function PreEliminaTabella(ByVal Sistema As CSistema, ByVal Riga As DataRow, ByRef errore As CPocketSell.CErrore) As Boolean

        errore.Reset()
        Try
            Dim tablename As String = Riga("tablename")
            Dim ToDo As New List(Of Object)

            If IsTabellaEliminabile(NT.Sistema, tablename, True, ToDo, errore) = False Then Return False

            Dim ToDoT As New List(Of Dictionary(Of String, Object))
            Dim ToDoF As New List(Of Dictionary(Of String, Object))
            For Each d As Dictionary(Of String, Object) In ToDo
                If d("NT") <> tablename And d("NC") <> "" Then
                    ToDoF.Add(d)
                End If
                If d("NT") = tablename And d("NC") = "" Then
                    ToDoT.Add(d)
                End If
            Next
            ' Both lists empty means no dependents, so a single critical-icon confirmation
            ' replaces the dialog.
            If ToDoT.Count = 0 And ToDoF.Count = 0 Then

                If NT.CBOX(NT.TR("DELETECOMPTABLE"), FMessaggio.TipoPulsanti.SINO, FMessaggio.TipoIcona.Critico, "OK") = FMessaggio.TipoMessaggio.No Then Return False
            Else

                Using FSceltaSuTabella As New FSceltaSuTabella

                FSceltaSuTabella.TableLayoutPanel2.ColumnStyles.Item(3).Width = 135
                FSceltaSuTabella.Width = 600
                FSceltaSuTabella.Text = NT.TR("ELEMENTCHANGE")
                FSceltaSuTabella.CTabella1.VisualizzaBottoni = False
                FSceltaSuTabella.CTabella1.VisualizzaBottoniSettaggi = False
                FSceltaSuTabella.CTabella1.DisattivaSelezione = True
                FSceltaSuTabella.CTabella1.VistaGriglia.OptionsView.ShowIndicator = False

                Dim t2 As New DataTable
                Dim column As New DataColumn()
                With column
                    .ColumnName = "gruppo"
                    .DataType = System.Type.GetType("System.String")
                End With
                t2.Columns.Add(column)

                column = New DataColumn()
                With column
                    .ColumnName = "descrizione"
                    .DataType = System.Type.GetType("System.String")
                End With
                t2.Columns.Add(column)
                column = New DataColumn()
                With column
                    .ColumnName = "CC"
                    .DataType = System.Type.GetType("System.Int32")
                End With
                t2.Columns.Add(column)

                Dim ColG As DevExpress.XtraGrid.Columns.GridColumn
                ColG = AggiungiColonnaGriglia(NT.Sistema, FSceltaSuTabella.CTabella1.VistaGriglia, FSceltaSuTabella.CTabella1, New CCampo("gruppo", NT.TR("GROUP"), TipoCampo.Testo), False, errore, False)
                If IsNothing(ColG) Then
                    Return False
                End If
                ColG.OptionsColumn.FixedWidth = True
                ColG.Width = 150
                If IsNothing(AggiungiColonnaGriglia(NT.Sistema, FSceltaSuTabella.CTabella1.VistaGriglia, FSceltaSuTabella.CTabella1, New CCampo("descrizione", NT.TR("DESCRIPTION"), TipoCampo.Testo), False, errore, False)) Then
                    Return False
                End If

                ' Each non-empty group is preceded by a header row with a translated label, empty
                ' descrizione and CC 5, so the grid shows a TABLE block followed by a FIELDS
                ' block.
                If ToDoT.Count > 0 Then
                    Dim r As DataRow = t2.NewRow
                    r("gruppo") = NT.TR("TABLE") : r("descrizione") = "" : r("CC") = 5 : t2.Rows.Add(r)
                    For Each d As Dictionary(Of String, Object) In ToDoT

                        Dim r2 As DataRow = t2.NewRow
                        r2("gruppo") = d("group")
                        r2("descrizione") = d("desc")
                        r2("CC") = 0
                        ' Unlike PreEliminaCampo, tipo 18 also gets CC 3 here.
                        If d("tipo") = 1 Or d("tipo") = 2 Or d("tipo") = 3 Or d("tipo") = 18 Then
                            r2("CC") = 3
                        End If
                        t2.Rows.Add(r2)
                    Next
                End If

                If ToDoF.Count > 0 Then
                    Dim r As DataRow = t2.NewRow
                    r("gruppo") = NT.TR("FIELDS") : r("descrizione") = "" : r("CC") = 5 : t2.Rows.Add(r)
                    For Each d As Dictionary(Of String, Object) In ToDoF

                        Dim r2 As DataRow = t2.NewRow
                        ' The NC value is prefixed to the group; for example, NC cliente with
                        ' group Report displays as "cliente - Report".
                        r2("gruppo") = d("NC") & " - " & d("group")
                        r2("descrizione") = d("desc")
                        r2("CC") = 0
                        If d("tipo") = 1 Or d("tipo") = 2 Or d("tipo") = 3 Or d("tipo") = 18 Then
                            r2("CC") = 3
                        End If
                        t2.Rows.Add(r2)
                    Next
                End If


                FSceltaSuTabella.CTabella1.TabellaDati = t2

                FSceltaSuTabella.ShowDialog()


                ' Closing with X cancels before the rewind package is saved or anything is
                ' deleted.
                If FSceltaSuTabella.ChiusoConX = True Then Return False
                End Using


            End If


            'salva il pacchetto di rewind
            Dim pacchetto As New Dictionary(Of String, Object)
            ' The rewind package copies this table's so_tables and so_fields rows before anything
            ' is removed. Each row becomes a column-name-to-value dictionary, with every value
            ' passed through DB.ControllaNull.
            pacchetto.Add("tables", New List(Of Object))
            pacchetto.Add("fields", New List(Of Object))

            ' Single quotes in the name are doubled so the literal stays closed; for example,
            ' ord'ini becomes 'ord''ini'.
            Dim tableRaw As DataTable = NT.Sistema.Tabella("SELECT * FROM so_tables where tablename='" + tablename.Replace("'", "''") + "'")
            For Each rigaSoTable As DataRow In tableRaw.Rows
                Dim inner As New Dictionary(Of String, Object)
                For Each column As DataColumn In tableRaw.Columns
                    inner.Add(column.ColumnName, DB.ControllaNull(column, rigaSoTable(column.ColumnName)))
                Next
                pacchetto("tables").Add(inner)
            Next
            tableRaw = NT.Sistema.Tabella("SELECT * FROM so_fields where tablename='" + tablename.Replace("'", "''") + "'")
            For Each rigaSoField As DataRow In tableRaw.Rows
                Dim inner As New Dictionary(Of String, Object)
                For Each column As DataColumn In tableRaw.Columns
                    inner.Add(column.ColumnName, DB.ControllaNull(column, rigaSoField(column.ColumnName)))
                Next
                pacchetto("fields").Add(inner)
            Next

            ' Deletion only starts after this call succeeds, so a failure to save the package
            ' leaves the table untouched.
            If NT.SalvaPacchettoRewind(NT.Sistema, pacchetto, NT.TR("DELETETABLE2") + " (" & tablename & ")", errore) = False Then Return False

            If DB.EliminaTabella(NT.Sistema, tablename, ToDo, errore) = False Then
                Return (False)
            Else
                Return (True)
            End If
        Catch ex As Exception
            errore.CodiceErrore = "E249W"
            errore.MessaggioErrore = ex.Message
            Return (False)
        End Try
    End Function

    ''' <summary>
    ''' The steps run in this order: the cloud clean-box entry, the so_fields rows, the so_tables
    ''' row, DROP TABLE, then the dependent operations. The first failing step returns False, and
    ''' the steps already done are not undone here.
    ''' </summary>
    Public Function EliminaTabella(ByVal Sistema As CSistema, ByVal NomeTabella As String, ByRef ListaOperazioni As List(Of Object), ByRef errore As CPocketSell.CErrore) As Boolean
        errore.Reset()
        Try
            If Sistema.Cloud Then
                ' On cloud systems the bare table name is queued with "1", whereas EliminaCampo
                ' queues "table|field" with "2".
                If AggiungiACleanBOX(Sistema, NomeTabella, "1", errore) = False Then Return False
            End If
            If Sistema.EseguiSQL("DELETE FROM so_fields WHERE tablename='" & NomeTabella.Replace("'", "''") & "'", errore, "25", False) = False Then Return (False)
            If Sistema.EseguiSQL("DELETE FROM so_tables WHERE tablename='" & NomeTabella.Replace("'", "''") & "'", errore, "26", False) = False Then Return (False)
            If Sistema.EseguiSQL("DROP TABLE " & NomeTabella, errore, "27", False) = False Then Return (False)
            ' This uses the same two tests as PreEliminaTabella, so only fields of other tables
            ' and table-level entries of this table are executed.
            For Each Op As Dictionary(Of String, Object) In ListaOperazioni
                If Op("NT") <> NomeTabella And Op("NC") <> "" Then
                    If EseguiOperazioneEliminazione(Sistema, Op, errore) = False Then Return (False)
                End If
                If Op("NT") = NomeTabella And Op("NC") = "" Then
                    If EseguiOperazioneEliminazione(Sistema, Op, errore) = False Then Return (False)
                End If

            Next


        Catch ex As Exception
            ' Exceptions, including a failed cast of a list item to a dictionary, are reported
            ' with code E249X.
            errore.CodiceErrore = "E249X"
            errore.MessaggioErrore = ex.Message
            Return (False)
        End Try
        Return (True)
    End Function

    ''' <summary>
    ''' The steps run in this order: the cloud clean-box entry, the so_fields row, the field's own
    ''' column, its type's extra columns, then every operation in ListaOperazioni without filtering.
    ''' </summary>
    Public Function EliminaCampo(ByVal Sistema As CSistema, ByVal NomeTabella As String, ByVal NomeCampo As String, ByVal TCampo As CDati.TipoCampo, ByVal ListaOperazioni As List(Of Object), ByRef errore As CPocketSell.CErrore) As Boolean
        errore.Reset()
        Try

            If Sistema.Cloud Then
                If AggiungiACleanBOX(Sistema, NomeTabella & "|" & NomeCampo, "2", errore) = False Then Return (False)
            End If

            ' Only the metadata row matching both table and field is removed; both names have
            ' their quotes doubled.
            If Sistema.EseguiSQL("DELETE FROM so_fields WHERE tablename='" & NomeTabella.Replace("'", "''") & "' AND fieldname='" & NomeCampo.Replace("'", "''") & "'", errore, "100", False) = False Then Return (False)

            Select Case TCampo
                ' Separatore and Pulsante fields skip the DROP COLUMN, so only their so_fields row
                ' is removed.
                Case CDati.TipoCampo.Separatore, CDati.TipoCampo.Pulsante
                Case Else
                    ' The field name is bracketed here, while the extra column names built below
                    ' are not.
                    If Sistema.EseguiSQL("ALTER TABLE " & NomeTabella & " DROP COLUMN [" & NomeCampo & "]", errore, "29", False) = False Then Return (False)

            End Select

            ' Example: an Immagine field foto in table clienti drops [foto] and then thumb_foto. A
            ' PosizioneGeografica field pos drops pos, then dat_pos, lat_pos and lng_pos, stopping
            ' at the first failure.
            Select Case TCampo
                Case CDati.TipoCampo.Immagine, CDati.TipoCampo.Firma

                    If Sistema.EseguiSQL("ALTER TABLE " & NomeTabella & " DROP COLUMN " & "thumb_" & NomeCampo, errore, "30", False) = False Then Return (False)

                Case CDati.TipoCampo.File

                    If Sistema.EseguiSQL("ALTER TABLE " & NomeTabella & " DROP COLUMN " & "file_" & NomeCampo, errore, "31", False) = False Then Return (False)

                Case CDati.TipoCampo.SottoTabella, CDati.TipoCampo.Albero

                    If Sistema.EseguiSQL("ALTER TABLE " & NomeTabella & " DROP COLUMN " & "gguid_" & NomeCampo, errore, "32", False) = False Then Return (False)

                Case CDati.TipoCampo.StatoDocumento

                    If Sistema.EseguiSQL("ALTER TABLE " & NomeTabella & " DROP COLUMN " & "dat_" & NomeCampo, errore, "33", False) = False Then Return (False)


                Case CDati.TipoCampo.PosizioneGeografica
                    If Sistema.EseguiSQL("ALTER TABLE " & NomeTabella & " DROP COLUMN " & "dat_" & NomeCampo, errore, "34", False) = False Then Return (False)
                    If Sistema.EseguiSQL("ALTER TABLE " & NomeTabella & " DROP COLUMN " & "lat_" & NomeCampo, errore, "35", False) = False Then Return (False)
                    If NT.Sistema.EseguiSQL("ALTER TABLE " & NomeTabella & " DROP COLUMN " & "lng_" & NomeCampo, errore, "36", False) = False Then Return (False)

            End Select

            ' A failing operation stops the loop, and the operations already run stay done.
            For Each Op As Dictionary(Of String, Object) In ListaOperazioni
                If EseguiOperazioneEliminazione(Sistema, Op, errore) = False Then Return (False)
            Next

        Catch ex As Exception
            ' Any exception, including a missing key or a non-dictionary item in ListaOperazioni,
            ' is reported with code E249L.
            errore.CodiceErrore = "E249L"
            errore.MessaggioErrore = ex.Message
            Return (False)
        End Try
        Return True
    End Function

End Class
