' Handles the archive, trash and restore lifecycle of a record held as an IDettaglio. Archiving
' and trashing place their field changes between pre-event and post-event scripts. Each script is
' looked up by the record's table name, a dash and the script type: the compiled script runs
' first, then each LUA script bound to that key. The in-memory variants set "arc" or "eli" on the
' main fields and the additional tables, and trash and restore also set them on the Ripartitori
' rows, setting "NN" on each row they rewrite. The restore overload taking a table name works
' through SQL, and trashing calls the table-name overload of EliminaPerCestino for the record's
' gguid; every method resets errore first and reports failure by returning False.
Imports PocketSell
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports DevExpress.XtraEditors

Partial Class CDati

    ''' <summary>
    ''' Stamps NumeroArchivio on the record between the PreArchiviazioneScheda and
    ''' PostArchiviazioneScheda scripts. The compiled scripts here receive Me, the CDati instance,
    ''' rather than the record. A script returning False ends the call with False and leaves errore
    ''' as the script filled it. If a pre-script fails, no "arc" value has been set yet.
    ''' </summary>
    Public Function InserisciInArchivio(ByVal Sistema As CSistema, ByVal Dettaglio As IDettaglio, ByVal NumeroArchivio As Integer, ByRef errore As CPocketSell.CErrore) As Boolean
        errore.Reset()
        Try
            'eseguo gli script assegnati all'evento PreArchive
            If Sistema.IndiceScript.ContainsKey(Dettaglio.NomeTabella & "-" & CPocketSell.TipoScript.PreArchiviazioneScheda) Then
                With MMain.NT.Sistema.IndiceScript(Dettaglio.NomeTabella & "-" & CPocketSell.TipoScript.PreArchiviazioneScheda)
                    If .Execute(MMain.FM, MMain.NT, MMain.DB, Me, errore) = False Then Return False
                End With
            End If

            If Sistema.IndiceScriptLUA.ContainsKey(Dettaglio.NomeTabella & "-" & CPocketSell.TipoScript.PreArchiviazioneScheda) Then
                For Each ScriptLUA In Sistema.IndiceScriptLUA(Dettaglio.NomeTabella & "-" & CPocketSell.TipoScript.PreArchiviazioneScheda)
                    ' Each LUA script gets the record through its "dataview" global before it
                    ' runs, so it sees the record as it stands at this step. Scripts under the
                    ' same key run in list order, and the first failure stops the rest.
                    CType(ScriptLUA.Script.Globals("dataview"), CLUA.DataView).Dettaglio = Dettaglio
                    If MMain.LUA.Esegui(ScriptLUA, errore, False) = False Then Return False
                Next
            End If

            ' The number goes on the main "arc" field, on each additional table's ValoreARC and on
            ' every row of its data table. Ripartitori rows are not touched in this method.
            Dettaglio.ElencoCampi("arc").ValoreCampo = NumeroArchivio
            For Each Chiave In Dettaglio.TabelleAggiuntive.Keys
                Dettaglio.TabelleAggiuntive(Chiave).ValoreARC = NumeroArchivio
                For Each rig As DataRow In Dettaglio.TabelleAggiuntive(Chiave).TabellaDati.Rows
                    ' Each row whose value is rewritten also gets "NN" set to True, the same
                    ' pattern used for "eli" in the restore and trash methods.
                    rig("NN") = True
                    rig("arc") = NumeroArchivio
                Next
            Next

            'eseguo gli script assegnati all'evento OnArchive
            If Sistema.IndiceScript.ContainsKey(Dettaglio.NomeTabella & "-" & CPocketSell.TipoScript.PostArchiviazioneScheda) Then
                With Sistema.IndiceScript(Dettaglio.NomeTabella & "-" & CPocketSell.TipoScript.PostArchiviazioneScheda)
                    If .Execute(MMain.FM, MMain.NT, MMain.DB, Me, errore) = False Then Return False
                End With
            End If

            If Sistema.IndiceScriptLUA.ContainsKey(Dettaglio.NomeTabella & "-" & CPocketSell.TipoScript.PostArchiviazioneScheda) Then
                For Each ScriptLUA In Sistema.IndiceScriptLUA(Dettaglio.NomeTabella & "-" & CPocketSell.TipoScript.PostArchiviazioneScheda)
                    CType(ScriptLUA.Script.Globals("dataview"), CLUA.DataView).Dettaglio = Dettaglio
                    If MMain.LUA.Esegui(ScriptLUA, errore, False) = False Then Return False
                Next
            End If
        Catch ex As Exception
            ' An exception anywhere in the sequence, including a row lacking the "arc" or "NN"
            ' column, ends with code E007 and the exception message.
            errore.CodiceErrore = "E007"
            errore.MessaggioErrore = ex.Message
            Return False
        End Try

        'tutto ok
        Return True
    End Function

    ''' <summary>
    ''' Clears the trash flag in memory. "eli" becomes 0 on the main fields, on each additional
    ''' table and its rows, and on each ripartitore's CTabella1 rows. No scripts run here, and
    ''' failure is reported as E008.
    ''' </summary>
    Public Function RipristinaDaCestino(ByVal Dettaglio As IDettaglio, ByRef errore As CPocketSell.CErrore) As Boolean
        errore.Reset()
        Try
            Dettaglio.ElencoCampi("eli").ValoreCampo = 0
            For Each Chiave In Dettaglio.TabelleAggiuntive.Keys
                Dettaglio.TabelleAggiuntive(Chiave).ValoreELI = 0
                For Each rig As DataRow In Dettaglio.TabelleAggiuntive(Chiave).TabellaDati.Rows
                    rig("NN") = True
                    rig("eli") = 0
                Next
            Next

            ' Ripartitori rows are reset too, matching what EliminaPerCestino sets to 1, so a
            ' record trashed and then restored in memory ends with these rows back at 0 and
            ' flagged "NN".
            For Each ripartitore In Dettaglio.Ripartitori
                For Each rig As DataRow In ripartitore.CTabella1.TabellaDati.Rows
                    rig("NN") = True
                    rig("eli") = 0
                Next
            Next

        Catch ex As Exception
            errore.CodiceErrore = "E008"
            errore.MessaggioErrore = ex.Message
            Return False
        End Try

        'tutto ok
        Return True
    End Function

    ''' <summary>
    ''' Restores a record through SQL by setting eli=0, plus tid and ut for the current user, on the
    ''' main row with the given gguid and on child rows whose gguidp matches. Child tables are
    ''' processed in a fixed order: additionals_tables, the row table, extractions, then SPLIT. Each
    ''' child update is followed by SalvaMultiInSyncBox over the gguids of the restored rows, and
    ''' the first failing statement returns False with errore as EseguiSQL left it.
    ''' </summary>
    Public Function RipristinaDaCestino(ByVal Sistema As CSistema, ByVal NomeTabella As String, ByVal GGUIDRiferimento As String, ByRef errore As CPocketSell.CErrore) As Boolean
        errore.Reset()
        Try
            Dim descrittore = CreaCTabellaDB(Sistema, NomeTabella)
            ' Single quotes are doubled before the gguid goes into the SQL text, so a value such
            ' as ab'c is written as 'ab''c'.
            Dim gguidSQL As String = Replace(GGUIDRiferimento, "'", "''")

            ' The main row is matched on its own gguid, while every later statement matches
            ' children on gguidp. The main table gets no SalvaMultiInSyncBox call in this method.
            If Sistema.EseguiSQL("UPDATE " & NomeTabella & " SET tid=" & MMain.NT.NTID & ",ut='" & MMain.NT.CONVAP(Sistema.NomeUtente) & "',eli=0 WHERE gguid='" & gguidSQL & "'", errore, "47", False) = False Then Return False

            'gestione tabelle aggiuntive
            If descrittore.Parametri.ContainsKey("additionals_tables") Then
                Dim elenco_additionals_tables = DirectCast(descrittore.Parametri("additionals_tables"), JArray)
                For Each tabella_aggiuntiva As JValue In elenco_additionals_tables
                    If Sistema.EseguiSQL("UPDATE " & tabella_aggiuntiva.ToString & " SET tid=" & MMain.NT.NTID & ",ut='" & MMain.NT.CONVAP(Sistema.NomeUtente) & "',eli=0 WHERE gguidp='" & gguidSQL & "'", errore, "48", False) = False Then Return False
                    MMain.DB.SalvaMultiInSyncBox(Sistema, tabella_aggiuntiva.ToString, "SELECT gguid FROM " & tabella_aggiuntiva.ToString & " WHERE gguidp='" & gguidSQL & "'", 0)
                Next
            End If

            ' gestione tabella righe
            If MMain.DB.EsisteTabella(NomeTabella & MMain.NT.SuffissoRighe, Sistema) Then
                ' The row table name is NomeTabella plus MMain.NT.SuffissoRighe, and it is updated
                ' only when EsisteTabella reports that the table exists.
                If Sistema.EseguiSQL("UPDATE " & NomeTabella & MMain.NT.SuffissoRighe & " SET tid=" & MMain.NT.NTID & ",ut='" & MMain.NT.CONVAP(Sistema.NomeUtente) & "',eli=0 WHERE gguidp='" & gguidSQL & "'", errore, "46", False) = False Then Return False
                MMain.DB.SalvaMultiInSyncBox(Sistema, NomeTabella & MMain.NT.SuffissoRighe, "SELECT gguid FROM " & NomeTabella & MMain.NT.SuffissoRighe & " WHERE gguidp='" & gguidSQL & "'", 0)
            End If

            'gestione estrazione
            If descrittore.Parametri.ContainsKey("extractions") Then
                For Each estrazione As JObject In descrittore.Parametri("extractions")
                    ' Extraction targets named under "TO" are skipped unless Sistema.ListaTabelle
                    ' contains them, so a descriptor naming an absent table does not make the
                    ' restore fail.
                    If Sistema.ListaTabelle.Contains(estrazione("TO").ToString) = True Then
                        If Sistema.EseguiSQL("UPDATE " & estrazione("TO").ToString & " SET tid=" & MMain.NT.NTID & ",ut='" & MMain.NT.CONVAP(Sistema.NomeUtente) & "',eli=0 WHERE gguidp='" & gguidSQL & "'", errore, "49", False) = False Then Return False
                        MMain.DB.SalvaMultiInSyncBox(Sistema, estrazione("TO").ToString, "SELECT gguid FROM " & estrazione("TO").ToString & " WHERE gguidp='" & gguidSQL & "'", 0)
                    End If
                Next
            End If

            ' gestione split
            If descrittore.Parametri.ContainsKey("SPLIT") Then
                For Each split As JObject In descrittore.Parametri("SPLIT")
                    ' For splits the target table sits one level down, under "DAT" and then "TAA".
                    ' After it is restored, ForzaAggiornaAnagrafica is called for that table when
                    ' MMain.FM is set, and a failure there also aborts.
                    Dim split_dettaglio As JObject = split("DAT")
                    If Sistema.ListaTabelle.Contains(split_dettaglio("TAA").ToString) = True Then
                        If Sistema.EseguiSQL("UPDATE " & split_dettaglio("TAA").ToString & " SET tid=" & MMain.NT.NTID & ",ut='" & MMain.NT.CONVAP(Sistema.NomeUtente) & "',eli=0 WHERE gguidp='" & gguidSQL & "'", errore, "50", False) = False Then Return False
                        MMain.DB.SalvaMultiInSyncBox(Sistema, split_dettaglio("TAA").ToString, "SELECT gguid FROM " & split_dettaglio("TAA").ToString & " WHERE gguidp='" & gguidSQL & "'", 0)
                        If IsNothing(MMain.FM) = False AndAlso MMain.FM.ForzaAggiornaAnagrafica(split_dettaglio("TAA").ToString, errore) = False Then Return False
                    End If
                Next
            End If
        Catch ex As Exception
            ' A descriptor entry of the wrong JSON shape, such as additionals_tables not being an
            ' array or an extraction not being an object, throws in the casts above and lands here
            ' as E009.
            errore.CodiceErrore = "E009"
            errore.MessaggioErrore = ex.Message
            Return False
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Funzione che elimina un documento per la modalità con cestino
    ''' </summary>
    Public Function EliminaPerCestino(ByVal Sistema As CSistema, ByRef Dettaglio As IDettaglio, ByRef errore As CPocketSell.CErrore) As Boolean
        ' Runs in this order: PreCestinoScheda scripts, eli=1 in memory, the table-name trash call
        ' with the pending-document check, notification deletion, panel deletion, then
        ' PostCestinoScheda scripts. Unlike archiving, the compiled scripts receive the record
        ' itself rather than Me.
        errore.Reset()
        Try
            'eseguo gli script assegnati all'evento PreDelete
            If Sistema.IndiceScript.ContainsKey(Dettaglio.NomeTabella & "-" & CPocketSell.TipoScript.PreCestinoScheda) Then
                With Sistema.IndiceScript(Dettaglio.NomeTabella & "-" & CPocketSell.TipoScript.PreCestinoScheda)
                    If .Execute(MMain.FM, MMain.NT, MMain.DB, Dettaglio, errore) = False Then Return False
                End With
            End If

            If Sistema.IndiceScriptLUA.ContainsKey(Dettaglio.NomeTabella & "-" & CPocketSell.TipoScript.PreCestinoScheda) Then
                For Each ScriptLUA In Sistema.IndiceScriptLUA(Dettaglio.NomeTabella & "-" & CPocketSell.TipoScript.PreCestinoScheda)
                    CType(ScriptLUA.Script.Globals("dataview"), CLUA.DataView).Dettaglio = Dettaglio
                    If MMain.LUA.Esegui(ScriptLUA, errore, False) = False Then Return False
                Next
            End If

            'rendo il record eliminato
            Dettaglio.ElencoCampi("eli").ValoreCampo = 1
            For Each Chiave In Dettaglio.TabelleAggiuntive.Keys
                Dettaglio.TabelleAggiuntive(Chiave).ValoreELI = 1
                For Each rig As DataRow In Dettaglio.TabelleAggiuntive(Chiave).TabellaDati.Rows
                    rig("NN") = True
                    rig("eli") = 1
                Next
            Next

            For Each ripartitore In Dettaglio.Ripartitori
                For Each rig As DataRow In ripartitore.CTabella1.TabellaDati.Rows
                    rig("NN") = True
                    rig("eli") = 1
                Next
            Next

            'inserisco nel documenti in sospeso
            If Dettaglio.ElencoCampi("gguid").ValoreCampo <> "" Then
                ' The shared DocumentiInSospesoDaControllare list is emptied first. The table-name
                ' overload then runs for this gguid, followed by ControllaDocumentiInSospeso. An
                ' empty gguid skips all three.
                MMain.DB.DocumentiInSospesoDaControllare.Clear()
                If EliminaPerCestino(Sistema, Dettaglio.NomeTabella, Dettaglio.ElencoCampi("gguid").ValoreCampo, errore) = False Then Return False
                If ControllaDocumentiInSospeso(Sistema, errore) = False Then Return False
            End If

            'notifiche
            Dim tabellaNotifiche As DataTable = Sistema.Tabella("SELECT gguid FROM so_notifications WHERE gguidp='" & Replace(Convert.ToString(Dettaglio.ElencoCampi("gguid").ValoreCampo), "'", "''") & "'")
            Dim esistonoNotifiche As Boolean = True
            For Each rigaNotifica As DataRow In tabellaNotifiche.Rows
                esistonoNotifiche = True
                If MMain.DB.EliminaDefinitivamenteLight(Sistema, "so_notifications", rigaNotifica("gguid").ToString, errore) = False Then Return False
            Next
            ' The notification list on MMain.FM is refreshed only when MMain.FM is set; without it
            ' this step is skipped.
            If esistonoNotifiche = True AndAlso IsNothing(MMain.FM) = False AndAlso MMain.FM.CNotifiche1.Aggiorna(errore) = False Then Return False

            'script CPANNELLIE

            For Each tabella In Dettaglio.ListaPannelli

                ' Each panel gets a fresh CZenrerex.CError. A failed Delete copies its Message
                ' into errore under code P-EX-SAVE and stops before the remaining panels and the
                ' post-delete scripts.
                Dim MyError As New CZenrerex.CError

                If tabella.Delete(MyError) = False Then
                    errore.CodiceErrore = "P-EX-SAVE"
                    errore.MessaggioErrore = MyError.Message
                    Return False
                End If

            Next

            'Aggiungo la gestione degli scriptLUA
            'eseguo gli script assegnati all'evento onDelete
            If Sistema.IndiceScript.ContainsKey(Dettaglio.NomeTabella & "-" & CPocketSell.TipoScript.PostCestinoScheda) Then
                With Sistema.IndiceScript(Dettaglio.NomeTabella & "-" & CPocketSell.TipoScript.PostCestinoScheda)
                    If .Execute(MMain.FM, MMain.NT, MMain.DB, Dettaglio, errore) = False Then Return False
                End With
            End If

            ' Post-delete LUA scripts see the record already carrying eli=1, with its panels
            ' deleted.
            If Sistema.IndiceScriptLUA.ContainsKey(Dettaglio.NomeTabella & "-" & CPocketSell.TipoScript.PostCestinoScheda) Then
                For Each ScriptLUA In Sistema.IndiceScriptLUA(Dettaglio.NomeTabella & "-" & CPocketSell.TipoScript.PostCestinoScheda)
                    CType(ScriptLUA.Script.Globals("dataview"), CLUA.DataView).Dettaglio = Dettaglio
                    If MMain.LUA.Esegui(ScriptLUA, errore, False) = False Then Return False
                Next
            End If
        Catch ex As Exception
            ' E010 covers exceptions from any step, including the script hosts, the notification
            ' query and the panel deletions.
            errore.CodiceErrore = "E010"
            errore.MessaggioErrore = ex.Message
            Return False
        End Try

        Return True
    End Function
End Class
