' Permanently deletes database records by gguid and cascades the deletion to their dependent rows.
' EliminaDefinitivamente clears any pending-document entry, undoes document-state movements stored
' in StatoDocumento fields, removes attached files and deletes the row. On cloud systems it then
' logs the deletion in the clean box, and it recurses into child tables linked through gguidp. The
' two DaSQL functions run a query and send each returned gguid through the full or the Light
' deletion. Every function resets the shared errore first and returns False at the first failing
' step, leaving that step's error in errore.
Imports System.Data.OleDb
Imports MoonSharp.Interpreter
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

Partial Friend Class CDati

#Region "Elimina Definitivamente"
    ''' <summary>
    ''' Works on one row identified by GGUIDRiferimento. The table definition from CreaCTabellaDB
    ''' supplies both the state fields to undo and the cascade parameters (additionals_tables,
    ''' extractions, SPLIT).
    ''' </summary>
    Public Function EliminaDefinitivamente(ByVal Sistema As CSistema, ByVal NomeTabella As String, ByVal GGUIDRiferimento As String, ByRef errore As CPocketSell.CErrore) As Boolean
        errore.Reset()

        Try

            Dim Tabella As CTabellaDB = CreaCTabellaDB(Sistema, NomeTabella)

            ' Runs before any change, so a failure here returns False while the row and its
            ' children are still untouched by this function.
            If Not EliminaRigaDocumentoInSospeso(Sistema, NomeTabella, GGUIDRiferimento, errore) Then
                Return False
            End If

            If Not IsNothing(Tabella) Then

                For Each campo As String In Tabella.ListaCampi

                    If Tabella.Campi(campo).TipoCampo = CDati.TipoCampo.StatoDocumento Then

                        ' Each StatoDocumento field keeps a JSON state in the column named dat_
                        ' plus the field name, read here for the current row.
                        Dim tb As DataTable = Sistema.Tabella("SELECT dat_" & campo & " FROM " & NomeTabella & " WHERE gguid='" & MMain.NT.CONVAP(GGUIDRiferimento) & "'")

                        If tb.Rows.Count > 0 Then
                            ' Empty and "[]" values are skipped: neither holds a state to undo,
                            ' and "[]" would fail to deserialize as a JObject.
                            If tb.Rows(0)("dat_" & campo) <> "" And tb.Rows(0)("dat_" & campo) <> "[]" Then
                                Dim oStato As JObject = JsonConvert.DeserializeObject(Of JObject)(CStr(tb.Rows(0)("dat_" & campo)))
                                ' If the "E" entry is missing, oStato("E") is Nothing and ToObject
                                ' throws, which ends in the catch with code E014.
                                Dim iEliminato As Integer = oStato("E").ToObject(Of Integer)()

                                If iEliminato = 1 Then
                                    ' Only states whose "E" entry equals 1 are reversed, passing
                                    ' the "M" entry to MuoviStatiDocumento.
                                    If MuoviStatiDocumento(Sistema, NomeTabella, GGUIDRiferimento, oStato("M"), True, errore) = False Then
                                        Return False
                                    End If
                                    ' Blanking the field right after the reversal means that if a
                                    ' later step fails and the row survives, a second call finds
                                    ' no state and does not reverse it again.
                                    If Sistema.EseguiSQL("UPDATE " & NomeTabella & " SET dat_" & campo & "='' WHERE gguid='" & MMain.NT.CONVAP(GGUIDRiferimento) & "'", errore, "65") = False Then
                                        Return False
                                    End If
                                End If
                            End If

                        End If
                    End If

                Next

            End If

            ' Attached files are removed while the row still exists.
            If EliminaFileDaRiga(Sistema, NomeTabella, GGUIDRiferimento, errore) = False Then
                Return False
            End If

            ' Once this DELETE succeeds, the row is gone even if a later cascade step returns
            ' False.
            If Sistema.EseguiSQL("DELETE FROM " & NomeTabella & " WHERE gguid='" & MMain.NT.CONVAP(GGUIDRiferimento) & "'", errore, "68") = False Then
                Return False
            End If

            If Sistema.Cloud Then
                If AggiungiACleanBOX(Sistema, NomeTabella, GGUIDRiferimento, errore) = False Then Return False
            End If

            ' Without a table definition there are no cascade parameters, so the function stops
            ' after the main row.
            If IsNothing(Tabella) Then
                Return True
            End If

            If Tabella.Parametri.ContainsKey("additionals_tables") Then
                ' additionals_tables is a JSON array of table names. Child rows are found by
                ' gguidp equal to this gguid.
                Dim oAT As JArray = Tabella.Parametri("additionals_tables")

                For Each oTab As JValue In oAT

                    Dim tbt As DataTable = Sistema.Tabella("SELECT gguid FROM " & oTab.ToString & " WHERE gguidp='" & MMain.NT.CONVAP(GGUIDRiferimento) & "'")
                    For Each rw As DataRow In tbt.Rows
                        ' The recursive call goes through MMain.DB, so each child gets the full
                        ' treatment, including its own state fields, files and children.
                        If MMain.DB.EliminaDefinitivamente(Sistema, oTab.ToString, rw("gguid"), errore) = False Then Return False
                    Next

                Next

            End If

            ' The companion rows table is named NomeTabella followed by MMain.NT.SuffissoRighe and
            ' is only visited when that table exists.
            If MMain.DB.EsisteTabella(NomeTabella & MMain.NT.SuffissoRighe, Sistema) Then

                Dim tbt As DataTable = Sistema.Tabella("SELECT gguid FROM " & NomeTabella & MMain.NT.SuffissoRighe & " WHERE gguidp='" & MMain.NT.CONVAP(GGUIDRiferimento) & "'")
                For Each rw As DataRow In tbt.Rows
                    If MMain.DB.EliminaDefinitivamente(Sistema, NomeTabella & MMain.NT.SuffissoRighe, rw("gguid"), errore) = False Then Return False
                Next

            End If

            If Tabella.Parametri.ContainsKey("extractions") Then
                For Each ext As JObject In Tabella.Parametri("extractions")
                    ' Each extraction names its target table under "TO". Targets missing from
                    ' Sistema.ListaTabelle are skipped instead of failing the query.
                    If Sistema.ListaTabelle.Contains(ext("TO").ToString) Then
                        Dim tbt As DataTable = Sistema.Tabella("SELECT gguid FROM " & ext("TO").ToString & " WHERE gguidp='" & MMain.NT.CONVAP(GGUIDRiferimento) & "'")
                        For Each rw As DataRow In tbt.Rows
                            If MMain.DB.EliminaDefinitivamente(Sistema, ext("TO").ToString, rw("gguid"), errore) = False Then Return False
                        Next
                    End If
                Next
            End If

            If Tabella.Parametri.ContainsKey("SPLIT") Then

                For Each oSplit As JObject In Tabella.Parametri("SPLIT")

                    Dim oDAT As JObject = oSplit("DAT")
                    ' Each SPLIT entry keeps its target table name in its DAT object under the key
                    ' TAA.
                    Dim Chiave As String = "TAA"

                    If Sistema.ListaTabelle.Contains(oDAT(Chiave).ToString) Then
                        Dim tbt As DataTable = Sistema.Tabella("SELECT gguid FROM " & oDAT(Chiave).ToString & " WHERE gguidp='" & MMain.NT.CONVAP(GGUIDRiferimento) & "'")
                        For Each rw As DataRow In tbt.Rows
                            If MMain.DB.EliminaDefinitivamente(Sistema, oDAT(Chiave).ToString, rw("gguid"), errore) = False Then Return False
                        Next
                    End If

                Next


            End If


            Dim elSuSospeso As Boolean = False

            ' Notifications linked to this row through gguidp are deleted recursively like any
            ' other child.
            Dim tb_NOT As DataTable = Sistema.Tabella("SELECT gguid FROM so_notifications WHERE gguidp='" & MMain.NT.CONVAP(GGUIDRiferimento) & "'")

            elSuSospeso = True

            For Each rw As DataRow In tb_NOT.Rows

                elSuSospeso = True


                If MMain.DB.EliminaDefinitivamente(Sistema, "so_notifications", rw("gguid"), errore) = False Then
                    Return False
                End If

            Next


            If elSuSospeso Then
                ' The notification component is refreshed only when MMain.FM is not Nothing, so
                ' the deletion also runs without it.
                If Not IsNothing(MMain.FM) Then
                    If MMain.FM.CNotifiche1.Aggiorna(errore) = False Then
                        Return False
                    End If
                End If
            End If


        Catch ex As Exception
            errore.CodiceErrore = "E014"
            errore.MessaggioErrore = ex.Message
            Return False
        End Try

        Return True
    End Function


    ''' <summary>
    ''' Deletes each row returned by StringaSQL through EliminaDefinitivamenteLight. The table it
    ''' targets is the TableName that Sistema.Tabella gave the result, and the result must have a
    ''' gguid column.
    ''' </summary>
    Public Function EliminaDefinitivamenteDaSQLLight(ByVal Sistema As CSistema, ByVal StringaSQL As String, ByRef errore As CPocketSell.CErrore) As Boolean
        errore.Reset()

        Try

            Dim tb As DataTable = Sistema.Tabella(StringaSQL)
            Dim NomeT = tb.TableName

            For Each rw As DataRow In tb.Rows
                If EliminaDefinitivamenteLight(Sistema, NomeT, rw("gguid"), errore) = False Then
                    Return False
                End If
            Next

        Catch ex As Exception
            errore.CodiceErrore = "E015B"
            errore.MessaggioErrore = ex.Message

            Return False
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Collects the gguids first and then deletes them one by one with the full cascade. It stops
    ''' at the first failure, so rows already deleted stay deleted.
    ''' </summary>
    Public Function EliminaDefinitivamenteDaSQL(ByVal Sistema As CSistema, ByVal StringaSQL As String, ByRef errore As CPocketSell.CErrore) As Boolean
        errore.Reset()

        Try
            Dim Selezione As New List(Of String)
            Dim SelezioneConGGUIP As New List(Of DataRow)

            Dim tb As DataTable = Sistema.Tabella(StringaSQL)

            For Each rw As DataRow In tb.Rows
                ' A result without a gguid column adds nothing, and the function then returns True
                ' after only the pending-document check.
                If rw.Table.Columns.Contains("gguid") Then
                    Selezione.Add(rw("gguid"))
                End If

                If rw.Table.Columns.Contains("dsc") And rw.Table.Columns.Contains("dsp") Then
                    If rw("dsc") <> "" Or rw("dsp") <> "" Then
                        SelezioneConGGUIP.Add(rw)
                    End If
                End If
            Next

            Dim NomeT = tb.TableName


            ' The pending-document list is emptied before the batch, and
            ' ControllaDocumentiInSospeso runs once after every deletion has succeeded.
            MMain.DB.DocumentiInSospesoDaControllare.Clear()


            For Each gguid As String In Selezione

                If EliminaDefinitivamente(Sistema, NomeT, gguid, errore) = False Then
                    Return False
                End If

            Next

            If ControllaDocumentiInSospeso(Sistema, errore) = False Then
                Return False
            End If

        Catch ex As Exception
            errore.CodiceErrore = "E015"
            errore.MessaggioErrore = ex.Message

            Return False
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Records a deletion for cloud synchronisation: one lo_cleanbox row with a new Guid,
    ''' MMain.NT.NTID as tid, arc 0, the current user, an empty uta, and the table and gguid
    ''' deleted.
    ''' </summary>
    Public Function AggiungiACleanBOX(ByVal Sistema As CSistema, ByVal NomeTabella As String, ByVal GGUIDRiferimento As String, ByRef errore As CPocketSell.CErrore) As Boolean
        errore.Reset()

        Try

            Dim str As String = "INSERT INTO lo_cleanbox("

            str = str & "gguid,"

            str = str & "tid,"
            str = str & "arc,"
            str = str & "ut,"
            str = str & "uta,"
            str = str & "tablename,"
            str = str & "gguidrif,"

            ' Drops the trailing comma before closing the column list. For example,
            ' "...tablename,gguidrif," becomes "...tablename,gguidrif)".
            str = Mid(str, 1, Len(str) - 1) & ")"


            str = str & " VALUES('" & Guid.NewGuid.ToString & "',"
            str = str & MMain.NT.NTID & ","

            str = str & "0,"

            str = str & "'" & MMain.NT.CONVAP(Sistema.NomeUtente) & "',"
            str = str & "'',"

            str = str & "'" & MMain.NT.CONVAP(NomeTabella) & "',"
            str = str & "'" & MMain.NT.CONVAP(GGUIDRiferimento) & "',"


            ' Does the same for the values list, turning the final "'<gguid>'," into "'<gguid>')".
            str = Mid(str, 1, Len(str) - 1) & ")"

            If Sistema.EseguiSQL(str, errore, "66") = False Then
                Return False
            End If

            ' Also removes any lo_syncbox entry for the same table and gguid, so the deleted
            ' record is not left queued there.
            If Sistema.EseguiSQL("DELETE FROM lo_syncbox WHERE tablename='" & NomeTabella & "' AND gguid='" & MMain.NT.CONVAP(GGUIDRiferimento) & "'", errore, "66D", True) = False Then
                Return False
            End If

        Catch ex As Exception
            errore.CodiceErrore = "E016"
            errore.MessaggioErrore = ex.Message

            Return False
        End Try

        Return True
    End Function


#End Region


End Class
