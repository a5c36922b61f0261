' Keeps the quantity links between documents and the rows that draw from them consistent, and
' deletes records either softly (eli=1) or physically. EliminaPerCestino first calls
' EliminaRigaDocumentoInSospeso. That call removes the record's GUID from the dsc/dsp link lists
' of the rows it points to, recomputes their dsq1/dsq2 totals and queues their parent documents in
' DocumentiInSospesoDaControllare. EliminaPerCestino then marks the record and its dependent
' tables as deleted. ControllaDocumentiInSospeso later drains that shared queue, recalculating
' each parent's dsq1/dsq2 flags and archive from its live rows, and clears it only when every
' entry succeeds. Every method resets errore, reports failure through it and returns False.
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

Partial Class CDati


    ''' <summary>
    ''' Drains DocumentiInSospesoDaControllare, whose values are five-element arrays filled by
    ''' EliminaRigaDocumentoInSospeso: parent table, parent GUID, row table, archive and level. For
    ''' each parent document it derives new dsq1/dsq2 flags from the non-deleted rows that reference
    ''' it. It writes them only when they differ from the stored ones and may then move the document
    ''' to another archive. A failed update returns False at once.
    ''' </summary>
    Public Function ControllaDocumentiInSospeso(ByVal Sistema As CSistema, ByRef errore As CPocketSell.CErrore) As Boolean

        errore.Reset()

        Try

            For Each GGUIDP As String In Me.DocumentiInSospesoDaControllare.Keys

                Dim TAP As String = CStr(Me.DocumentiInSospesoDaControllare(GGUIDP)(0))
                Dim GGUIDPDocumento As String = CStr(Me.DocumentiInSospesoDaControllare(GGUIDP)(1))
                Dim NomeTabella As String = CStr(Me.DocumentiInSospesoDaControllare(GGUIDP)(2))
                Dim NewArchivio As Integer = CInt(Me.DocumentiInSospesoDaControllare(GGUIDP)(3))
                Dim NewLivello As Integer = CInt(Me.DocumentiInSospesoDaControllare(GGUIDP)(4))

                ' Entries whose parent table or row table is absent from this system are skipped,
                ' but they are still removed by the final Clear.
                If Not Sistema.ListaTabelle.Contains(TAP) OrElse Not Sistema.ListaTabelle.Contains(NomeTabella) Then Continue For

                ' If the parent document no longer exists, the entry is dropped without any
                ' change.
                Dim dtDocumento As DataTable = Sistema.Tabella("SELECT dsq1,dsq2 from " & TAP & " WHERE gguid='" & NT.CONVAP(GGUIDPDocumento) & "'")

                If dtDocumento.Rows.Count > 0 Then

                    Dim DocdsqChanged1 As Single = CSng(dtDocumento.Rows(0).Item("dsq1"))
                    Dim DocdsqChanged2 As Single = CSng(dtDocumento.Rows(0).Item("dsq2"))
                    ' Both new flags start at 1 and are only lowered to 0 or replaced by a summed
                    ' quantity in the loop below. A document with no live rows therefore ends with
                    ' 1 and 1.
                    Dim DocdsqChanged1new As Single = 1.0F
                    Dim DocdsqChanged2new As Single = 1.0F

                    CreaCTabellaDB(Sistema, TAP)

                    For Each Riga As DataRow In Sistema.Tabella("SELECT * FROM " & NomeTabella & " WHERE gguidp='" & NT.CONVAP(GGUIDPDocumento) & "' AND eli=0").Rows

                        ' A live row without a dsp link list forces both flags to 0 and stops the
                        ' scan. An empty GU array below does the same.
                        If Riga("dsp") <> "" Then

                            Dim DatiDSP As JObject = JsonConvert.DeserializeObject(Of JObject)(Riga("dsp"))
                            Dim DatiDSPArrayDSP As JArray = DirectCast(DatiDSP("GU"), JArray)
                            Dim QuantitaLavoroSommataQ1 As Single = 0.0F
                            Dim QuantitaLavoroSommataQ2 As Single = 0.0F

                            ' C names the column of this row whose value is compared with the
                            ' summed Q1 and Q2 of its GU entries.
                            Dim Colonna As String = DatiDSP("C").ToString

                            If DatiDSPArrayDSP.Count > 0 Then

                                For Each Dati2 As JObject In DatiDSPArrayDSP
                                    QuantitaLavoroSommataQ1 += CSng(Dati2("Q1"))
                                    QuantitaLavoroSommataQ2 += CSng(Dati2("Q2"))

                                Next


                                ' Example: column value 10 with GU entries Q1 4 and 3 and Q2 6 and
                                ' 4 gives sums 7 and 10. Since 7 < 10 the first flag becomes 0,
                                ' while 10 is not below 10, so the second keeps its previous
                                ' value.
                                If Riga(Colonna) > 0 Then
                                    If (QuantitaLavoroSommataQ1 < Riga(Colonna)) And Riga(Colonna) > 0 Then
                                        DocdsqChanged1new = 0.0F
                                    End If
                                    If (QuantitaLavoroSommataQ2 < Riga(Colonna)) And Riga(Colonna) > 0 Then
                                        DocdsqChanged2new = 0.0F
                                    End If
                                Else
                                    ' When the column value is zero or negative, each flag instead
                                    ' takes its summed quantity if that sum is positive. This can
                                    ' restore a flag that an earlier row had set to 0.
                                    If QuantitaLavoroSommataQ1 > 0.0F Then
                                        DocdsqChanged1new = QuantitaLavoroSommataQ1
                                    End If
                                    If QuantitaLavoroSommataQ2 > 0.0F Then
                                        DocdsqChanged2new = QuantitaLavoroSommataQ2
                                    End If
                                End If

                                ' Once both flags are 0 no further row is examined, so a later row
                                ' cannot restore them through the branch above.
                                If (DocdsqChanged1new = 0.0F) And (DocdsqChanged2new = 0.0F) Then
                                    Exit For
                                End If

                            Else
                                DocdsqChanged1new = 0.0F
                                DocdsqChanged2new = 0.0F
                                Exit For
                            End If
                        Else
                            DocdsqChanged1new = 0.0F
                            DocdsqChanged2new = 0.0F
                            Exit For
                        End If
                    Next

                    ' Values are compared as Single, so any difference, including a summed
                    ' quantity replacing 1, triggers the write.
                    If (DocdsqChanged1 <> DocdsqChanged1new) Or (DocdsqChanged2 <> DocdsqChanged2new) Then

                        If Not Sistema.EseguiSQL("UPDATE " & TAP & " SET tid=" & NT.NTID & ",ut='" & NT.CONVAP(Sistema.NomeUtente) & "',dsq1=" & NT.CONVI(DocdsqChanged1new) & ",dsq2=" & NT.CONVI(DocdsqChanged2new) & " WHERE gguid='" & NT.CONVAP(GGUIDPDocumento) & "'", errore, "56", False) Then
                            Return False
                        End If

                        '---Se sei entrato qui vuol dire che la quantita spenta
                        If NewArchivio <> -1 Then
                            '----Se il nuovo archivio o livello è differente allora modifico la dri e lo metto 0 sul documento
                            'bug quando rivedevo vecchie righe del documento anche li lo cambiava
                            If NewLivello = 1 Then
                                '-devo cambiare l archivio se dsq1new è a 0 vuol dire che la quantita si è spenta
                                If DocdsqChanged1new <> 0.0F Then
                                    ' Level 1 looks at the first flag and level 2 at the second. A
                                    ' non-zero flag moves the document to NewArchivio, and a zero
                                    ' flag sets arc to 0. Any other level leaves arc unchanged,
                                    ' and an archive of -1 skips this block entirely.
                                    If Not Sistema.EseguiSQL("UPDATE " & TAP & " SET arc=" & NewArchivio.ToString & " WHERE gguid='" & NT.CONVAP(GGUIDPDocumento) & "'", errore, "52", False) Then
                                        Return False
                                    End If
                                Else
                                    If Not Sistema.EseguiSQL("UPDATE " & TAP & " SET arc=0 WHERE gguid='" & NT.CONVAP(GGUIDPDocumento) & "'", errore, "51", False) Then
                                        Return False
                                    End If
                                End If
                            ElseIf NewLivello = 2 Then
                                '-devo cambiare l archivio se dsq2new è a 0 vuol dire che la quantita si è spenta
                                If DocdsqChanged2new <> 0.0F Then
                                    If Not Sistema.EseguiSQL("UPDATE " & TAP & " SET arc=" & NewArchivio.ToString & " WHERE gguid='" & NT.CONVAP(GGUIDPDocumento) & "'", errore, "53", False) Then
                                        Return False
                                    End If
                                Else
                                    If Not Sistema.EseguiSQL("UPDATE " & TAP & " SET arc=0 WHERE gguid='" & NT.CONVAP(GGUIDPDocumento) & "'", errore, "54", False) Then
                                        Return False
                                    End If
                                End If
                            End If

                            ' The document is re-read after the updates so AggiornaAnagrafiche
                            ' receives the row with its new dsq and arc values. This happens only
                            ' for entries whose archive is not -1.
                            Dim dtDocumento_LETTO As DataTable = Sistema.Tabella("SELECT * FROM " & TAP & " WHERE gguid='" & NT.CONVAP(GGUIDPDocumento) & "'")
                            If dtDocumento_LETTO.Rows.Count > 0 Then
                                If Not MMain.FM.AggiornaAnagrafiche(TAP, dtDocumento_LETTO.Rows(0), errore) Then
                                    Return False
                                End If
                            End If
                        End If

                    End If

                End If
            Next

            ' Reached only when every entry was handled. If a call fails part way, all entries
            ' stay queued, including those already written, and are processed again on the next
            ' call.
            Me.DocumentiInSospesoDaControllare.Clear()

        Catch ex As Exception
            ' Any exception, such as a non-numeric Q1 or a missing C column, ends processing with
            ' E011 and leaves the queue intact.
            errore.CodiceErrore = "E011"
            errore.MessaggioErrore = ex.Message
            Return False
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Soft-deletes a record by setting eli=1 after detaching it from linked documents and
    ''' reverting its document-state moves. It then cascades eli=1 to every dependent table whose
    ''' rows point to it through gguidp: additional tables, the row table, extraction targets and
    ''' split targets. Notifications for the record are deleted physically. Steps run in order and
    ''' stop at the first failure, so an interrupted call keeps the earlier steps applied.
    ''' </summary>
    Public Function EliminaPerCestino(ByVal Sistema As CSistema, ByVal NomeTabella As String, ByVal GGUIDRiferimento As String, ByRef errore As CPocketSell.CErrore) As Boolean

        errore.Reset()

        Try


            ' The table definition supplies the field types and the Parametri entries that decide
            ' which dependent tables are touched.
            Dim DT As CTabellaDB = Me.CreaCTabellaDB(Sistema, NomeTabella)

            ' Detaching runs before eli is set. It also queues parent documents for
            ' ControllaDocumentiInSospeso, which this method does not call itself.
            If Not EliminaRigaDocumentoInSospeso(Sistema, NomeTabella, GGUIDRiferimento, errore) Then
                Return False
            End If

            'MODIFICA PER GESTIONE EVASA/SOSPESA
            For Each Colonna As String In DT.ListaCampi
                ' For each document-state field, the dat_ column holds JSON. When its E value is
                ' 1, the moves listed in M are passed to MuoviStatiDocumento with True, and the
                ' column is then emptied so the same moves are not reverted twice.
                If DT.Campi(Colonna).TipoCampo = TipoCampo.StatoDocumento Then
                    Dim dtdata As DataTable = Sistema.Tabella("SELECT " & "dat_" & Colonna & " FROM " & NomeTabella & " WHERE gguid='" & GGUIDRiferimento & "'")
                    If dtdata.Rows.Count > 0 Then
                        If dtdata.Rows(0)("dat_" & Colonna) <> "" Then
                            Dim controllo As JObject = JsonConvert.DeserializeObject(Of JObject)(dtdata.Rows(0)("dat_" & Colonna))
                            If controllo("E").ToObject(Of Integer) = 1 Then
                                If Not MuoviStatiDocumento(Sistema, NomeTabella, GGUIDRiferimento, CType(controllo("M"), JArray), True, errore) Then
                                    Return False
                                End If
                                'devo resetare la colonna dat_
                                If Not Sistema.EseguiSQL("UPDATE " & NomeTabella & " SET " & "dat_" & Colonna & "='' WHERE gguid='" & GGUIDRiferimento & "'", errore, "55", False) Then
                                    Return False
                                End If
                            End If
                        End If
                    End If
                End If
            Next

            ' The record itself is marked deleted only after its state moves have been reverted.
            If Not Sistema.EseguiSQL("UPDATE " & NomeTabella & " SET tid=" & NT.NTID & ",ut='" & NT.CONVAP(Sistema.NomeUtente) & "',eli=1 WHERE gguid='" & GGUIDRiferimento & "'", errore, "58", False) Then
                Return False
            End If

            '--ELIMINO ROOT DAGLI ADDITIONALS TABLES
            If DT.Parametri.ContainsKey("additionals_tables") Then
                ' additionals_tables is a JSON array of table names. For each one, the children
                ' are marked deleted and then selected by gguidp for SalvaMultiInSyncBox.
                Dim CampiAdditionalTables As JArray = CType(DT.Parametri("additionals_tables"), JArray)
                For Each TabellaRoot As JValue In CampiAdditionalTables
                    If Not Sistema.EseguiSQL("UPDATE " & TabellaRoot.ToString & " SET tid=" & NT.NTID & ",ut='" & NT.CONVAP(Sistema.NomeUtente) & "',eli=1 WHERE gguidp='" & GGUIDRiferimento & "'", errore, "57", False) Then
                        Return False
                    End If
                    MMain.DB.SalvaMultiInSyncBox(Sistema, TabellaRoot.ToString, "SELECT gguid FROM " & TabellaRoot.ToString & " WHERE gguidp='" & GGUIDRiferimento & "'", 0)
                Next
            End If

            '--ELIMINO PER RIGA
            If MMain.DB.EsisteTabella(NomeTabella & NT.SuffissoRighe, Sistema) Then
                ' The row table name is the record's table name plus the row suffix, and it is
                ' processed only when that table exists.
                If Not Sistema.EseguiSQL("UPDATE " & NomeTabella & NT.SuffissoRighe & " SET tid=" & NT.NTID & ",ut='" & NT.CONVAP(Sistema.NomeUtente) & "',eli=1 WHERE gguidp='" & GGUIDRiferimento & "'", errore, "59", False) Then
                    Return False
                End If
                MMain.DB.SalvaMultiInSyncBox(Sistema, NomeTabella & NT.SuffissoRighe, "SELECT gguid FROM " & NomeTabella & NT.SuffissoRighe & " WHERE gguidp='" & GGUIDRiferimento & "'", 0)
            End If

            '--ELIMINO GLI ESTRATTI
            If DT.Parametri.ContainsKey("extractions") Then
                ' Each extraction's TO names its target table, and targets not present in this
                ' system are skipped.
                For Each Estratto As JObject In DT.Parametri("extractions")

                    If Sistema.ListaTabelle.Contains(Estratto("TO").ToString) Then
                        If Not Sistema.EseguiSQL("UPDATE " & Estratto("TO").ToString & " SET tid=" & NT.NTID & ",ut='" & NT.CONVAP(Sistema.NomeUtente) & "',eli=1 WHERE gguidp='" & GGUIDRiferimento & "'", errore, "61", False) Then
                            Return False
                        End If
                        MMain.DB.SalvaMultiInSyncBox(Sistema, Estratto("TO").ToString, "SELECT gguid FROM " & Estratto("TO").ToString & " WHERE gguidp='" & GGUIDRiferimento & "'", 0)
                    End If

                Next
            End If

            '--ELIMINO I DATI COLLEGATI PER SPLIT O IMPORTA COLLEGATO
            If DT.Parametri.ContainsKey("SPLIT") Then
                For Each OBJT As JObject In DT.Parametri("SPLIT")
                    ' Split entries keep their target table under DAT.TAA. After marking its rows,
                    ' the target is refreshed with ForzaAggiornaAnagrafica only when MMain.FM is
                    ' set.
                    Dim Split As JObject = DirectCast(OBJT("DAT"), JObject)
                    If Sistema.ListaTabelle.Contains(Split("TAA").ToString) Then
                        If Not Sistema.EseguiSQL("UPDATE " & Split("TAA").ToString & " SET tid=" & NT.NTID & ",ut='" & NT.CONVAP(Sistema.NomeUtente) & "',eli=1 WHERE gguidp='" & GGUIDRiferimento & "'", errore, "60", False) Then
                            Return False
                        End If
                        MMain.DB.SalvaMultiInSyncBox(Sistema, Split("TAA").ToString, "SELECT gguid FROM " & Split("TAA").ToString & " WHERE gguidp='" & GGUIDRiferimento & "'", 0)
                        If Not IsNothing(MMain.FM) Then
                            If Not MMain.FM.ForzaAggiornaAnagrafica(Split("TAA").ToString, errore) Then
                                Return False
                            End If
                        End If
                    End If
                Next
            End If

            ' ELIMINO LE NOTIFICHE RELATIVE A QUESTO DOCUMENTO
            ' NON GESTITO ANCORA CON SYNCBOX
            Dim DtNotifiche As DataTable = Sistema.Tabella("SELECT gguid FROM so_notifications WHERE gguidp='" & GGUIDRiferimento & "'")
            ' DoAggiorna starts as True, so the refresh below runs whenever MMain.FM is set, even
            ' when no notification was found.
            Dim DoAggiorna As Boolean = True
            For Each RigaNOT As DataRow In DtNotifiche.Rows
                DoAggiorna = True
                ' Notifications are deleted one by one by GUID rather than marked with eli=1.
                If Not MMain.DB.EliminaDefinitivamenteLight(Sistema, "so_notifications", CStr(RigaNOT("gguid")), errore) Then
                    Return False
                End If

            Next
            If DoAggiorna Then
                If Not IsNothing(MMain.FM) Then
                    If Not MMain.FM.CNotifiche1.Aggiorna(errore) Then
                        Return False
                    End If
                End If
            End If
            ' --- FINE ELIMINAZIONE NOTIFICHE

        Catch ex As Exception
            errore.CodiceErrore = "E012"
            errore.MessaggioErrore = ex.Message
            Return False
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Undoes the quantity links of one record. Entries in its dsp point to rows whose dsc lists
    ''' this record, and entries in its dsc point to rows whose dsp lists it. The record's GUID is
    ''' removed from those lists, and rows linked through dsc get dsq1/dsq2 recomputed from the
    ''' entries left. Their parent documents are queued for ControllaDocumentiInSospeso.
    ''' </summary>
    Public Function EliminaRigaDocumentoInSospeso(Sistema As CSistema, NomeTabella As String, GGUIDRiferimento As String, ByRef errore As CPocketSell.CErrore) As Boolean

        errore.Reset()

        Try

            ' Only a record with at least one non-empty link list is read. A missing record makes
            ' the loop do nothing, and the call succeeds.
            For Each Riga As DataRow In Sistema.Tabella("SELECT tap,dsc,dsp,gguidp FROM " & NomeTabella & " WHERE gguid='" & NT.CONVAP(GGUIDRiferimento) & "' and (dsc <> '' OR dsp <>'')").Rows

                Dim Dati As JObject = Nothing
                Try
                    ' A dsp that fails to parse leaves Dati as Nothing and skips this half, while
                    ' the dsc half still runs.
                    Dati = JsonConvert.DeserializeObject(Of JObject)(Riga("dsp"))
                Catch ex As Exception

                End Try
                If Not IsNothing(Dati) Then
                    Dim ARC As Integer = Dati("ARC")
                    Dim LV As String = Dati("LV").ToObject(Of Integer)

                    ' GU holds one object per linked row with its GUID in G, and NT on the outer
                    ' object names the table those rows are read from.
                    Dim DatiArray As JArray = DirectCast(Dati("GU"), JArray)

                    If Not IsNothing(DatiArray) Then
                        For Each dato As JObject In DatiArray
                            If Not Sistema.ListaTabelle.Contains(Dati("NT").ToString) Then Continue For
                            ' Linked rows already marked deleted are ignored.
                            Dim dtCella As DataTable = Sistema.Tabella("SELECT * FROM " & Dati("NT").ToString & " WHERE gguid='" & NT.CONVAP(dato("G").ToString) & "' and eli=0")
                            If dtCella.Rows.Count > 0 Then


                                Dim CodiceDellaRigaPiuAlta As Boolean = False

                                '---CASO DOCUMENTO PER RIGA INSERITO----------------------------------------------
                                Dim DatiDSC As JObject = JsonConvert.DeserializeObject(Of JObject)(dtCella.Rows(0)("dsc"))
                                ' The linked row's dsc is parsed just above outside any inner Try,
                                ' so malformed JSON there ends the whole call with E013.
                                If Not IsNothing(DatiDSC) Then
                                    Dim DatiArraydsc As JArray = DirectCast(DatiDSC("GU"), JArray)
                                    If Not IsNothing(DatiArraydsc) Then
                                        For Each obj As JObject In DatiArraydsc
                                            ' Only the first entry with this GUID is removed, and
                                            ' Exit For also stops iterating the array right after
                                            ' it changes.
                                            If obj("G").ToString = GGUIDRiferimento Then
                                                DatiArraydsc.Remove(obj)
                                                CodiceDellaRigaPiuAlta = True
                                                Exit For
                                            End If
                                        Next
                                    End If
                                    ' The table checked and updated here is the entry's own NT,
                                    ' while the row was read from the outer NT.
                                    If CodiceDellaRigaPiuAlta AndAlso Sistema.ListaTabelle.Contains(dato("NT").ToString) Then
                                        Dim Sql As String = "UPDATE " & dato("NT").ToString & " SET tid=" & NT.NTID & ","
                                        Sql &= "ut='" & NT.CONVAP(Sistema.NomeUtente) & "',"
                                        ' The whole modified dsc object is written back, keeping
                                        ' every other entry as it was.
                                        Sql &= "dsc='" & NT.CONVAP(JsonConvert.SerializeObject(DatiDSC)) & "'"
                                        Sql &= " WHERE gguid='" & NT.CONVAP(dato("G").ToString) & "'"
                                        If Not Sistema.EseguiSQL(Sql, errore, "61", False) Then
                                            Return False
                                        End If
                                    End If
                                End If

                            End If
                        Next
                    End If

                    '---CASO DOCUMENTO INSERITO DALL ALTO---------------------------------------------------
                End If
                Dati = Nothing
                Try
                    Dati = JsonConvert.DeserializeObject(Of JObject)(Riga("dsc"))
                Catch ex As Exception

                End Try
                If Not IsNothing(Dati) Then
                    Dim DatiArray As JArray = DirectCast(Dati("GU"), JArray)
                    Dim ARC As Integer = Dati("ARC")
                    Dim LV As String = Dati("LV").ToObject(Of Integer)

                    If Not IsNothing(DatiArray) Then
                        For Each dato As JObject In DatiArray

                            If Not Sistema.ListaTabelle.Contains(Dati("NT").ToString) Then Continue For
                            Dim dtCella As DataTable = Sistema.Tabella("SELECT * FROM " & Dati("NT").ToString & " WHERE gguid='" & NT.CONVAP(dato("G").ToString) & "' and eli=0")
                            If dtCella.Rows.Count > 0 Then

                                Dim COLONNACHIAVE As String = Dati("C").ToString

                                '---CASO DOCUMENTO PER RIGA inserita AL DI SOTTO
                                Dim DatiColonnaChiave As JObject = JsonConvert.DeserializeObject(Of JObject)(dtCella.Rows(0)("dsp"))
                                ' Here the linked row's dsp is the list that contains this record.
                                ' An empty result skips straight to the queueing step below.
                                If Not IsNothing(DatiColonnaChiave) Then
                                    Dim codicetrovato As Boolean = False
                                    Dim DatiArrayDSC As JArray = DirectCast(DatiColonnaChiave("GU"), JArray)
                                    If Not IsNothing(DatiArrayDSC) Then
                                        For Each obj As JObject In DatiArrayDSC
                                            If obj("G").ToString = GGUIDRiferimento Then
                                                DatiArrayDSC.Remove(obj)
                                                codicetrovato = True
                                                Exit For
                                            End If
                                        Next

                                        If codicetrovato Then
                                            ' Totals come from the entries left after removal and
                                            ' are clamped to zero. Example: remaining Q1 values 5
                                            ' and -7 sum to -2 and are stored as 0, and an emptied
                                            ' list stores 0 and 0.
                                            Dim TotQ1 As Single = 0.0F
                                            Dim TotQ2 As Single = 0.0F

                                            For Each obj As JObject In DatiArrayDSC
                                                TotQ1 += CSng(obj("Q1"))
                                                TotQ2 += CSng(obj("Q2"))
                                            Next

                                            If TotQ1 < 0.0F Then TotQ1 = 0.0F
                                            If TotQ2 < 0.0F Then TotQ2 = 0.0F
                                            Dim Sql As String = "UPDATE " & Dati("NT").ToString & " SET tid=" & NT.NTID & ","
                                            Sql &= "ut='" & NT.CONVAP(Sistema.NomeUtente) & "',"
                                            Sql &= "dsq1=" & NT.CONVI(TotQ1) & ","
                                            Sql &= "dsq2=" & NT.CONVI(TotQ2) & ","
                                            ' Quotes in the serialized JSON are doubled so the
                                            ' text stays inside the SQL string literal.
                                            Sql &= "dsp='" & Replace(JsonConvert.SerializeObject(DatiColonnaChiave), "'", "''") & "'"
                                            Sql &= " WHERE gguid='" & NT.CONVAP(dato("G").ToString) & "'"
                                            If Not Sistema.EseguiSQL(Sql, errore, "67", False) Then
                                                Return False
                                            End If

                                            If Not Sistema.EseguiSQL(Sql, errore, "64", False) Then
                                                Return False
                                            End If
                                        End If

                                    End If

                                End If

                                ' The linked row's parent is queued whether or not this record's
                                ' GUID was found in its dsp. The values are ordered as
                                ' ControllaDocumentiInSospeso reads them: tap, parent GUID, row
                                ' table, ARC and LV. A parent already queued keeps its first
                                ' entry.
                                If dtCella.Rows(0)("gguidp") <> "" Then
                                    If Not Me.DocumentiInSospesoDaControllare.ContainsKey(CStr(dtCella.Rows(0)("gguidp"))) Then
                                        Me.DocumentiInSospesoDaControllare.Add(CStr(dtCella.Rows(0)("gguidp")), New Object() {dtCella.Rows(0)("tap"), dtCella.Rows(0)("gguidp"), Dati("NT").ToString, CInt(Dati("ARC")), Dati("LV").ToObject(Of Integer)})
                                    End If
                                End If

                            End If
                        Next
                    End If
                End If
            Next


        Catch ex As Exception
            errore.CodiceErrore = "E013"
            errore.MessaggioErrore = ex.Message
            Return False
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Physically deletes one row by GUID, and on cloud systems also records the deletion through
    ''' AggiungiACleanBOX. If the delete succeeds but that call fails, the row stays deleted and
    ''' False is returned.
    ''' </summary>
    Public Function EliminaDefinitivamenteLight(ByVal Sistema As CSistema, ByVal NomeTabella As String, ByVal GGUIDRiferimento As String, ByRef errore As CPocketSell.CErrore) As Boolean

        errore.Reset()

        Try

            If Not Sistema.EseguiSQL("DELETE FROM " & NomeTabella & " WHERE gguid='" & NT.CONVAP(GGUIDRiferimento) & "'", errore, "63", False) Then
                Return False
            End If
            If Sistema.Cloud Then
                If Not Me.AggiungiACleanBOX(Sistema, NomeTabella, GGUIDRiferimento, errore) Then
                    Return False
                End If
            End If

        Catch ex As Exception
            errore.CodiceErrore = "E014B"
            errore.MessaggioErrore = ex.Message
            Return False
        End Try

        Return True
    End Function


End Class
