' Saves one record held in a Dettaglio, with everything tied to it, as a single ordered pipeline
' that returns False at the first failing step and leaves the code and message in errore.
' Validation runs first: the quota check for new records, default values, duplicate and counter
' checks, mandatory fields, pre-save scripts, and the stock-availability check over the movements
' derived from state fields. None of these steps writes to the database. Then the main row is
' written, which yields the gguid that every later write uses as parent key. After it come the
' extra tables, distributors, extractions, stock movements, trigger SQL, pending documents,
' reminders, post-save scripts, cloud sync and panels. Each stage is marked in save_log.txt, so
' after a failed save the last marker shows where it stopped.
Imports DevExpress.XtraGrid
Imports System
Imports System.Data
Imports DevExpress.XtraTreeList
Imports DevExpress.Spreadsheet
Imports DevExpress.XtraSpreadsheet
Imports DevExpress.XtraSpreadsheet.Commands
Imports DevExpress.XtraEditors
Imports DevExpress.Utils
Imports DevExpress.XtraReports.UI
Imports DevExpress.XtraGrid.Columns
Imports System.Drawing
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports DevExpress.XtraGrid.Views.Base
Imports Zenrerex.CPocketSell
Imports DevExpress.XtraCharts.Demos
Imports BCrypt.Net
Imports Ionic.Zip

Partial Class CDati
    ''' <summary>
    ''' Returns True only when every stage completes. On failure errore holds the code set by the
    ''' failing step, and no rollback is issued in this method, so stages that already wrote to the
    ''' database stay as they are. Passing AggiornaAnagrafiche as False skips the
    ''' ForzaAggiornaAnagrafica and AggiornaAnagrafiche calls on MMain.FM.
    ''' </summary>
    Public Function SalvaDettaglio(Sistema As CSistema, Dettaglio As IDettaglio, ByRef errore As CErrore, Optional ByVal AggiornaAnagrafiche As Boolean = True) As Boolean
        ' Resets errore first so that a code left over from an earlier call is not read as a
        ' failure of this one.
        errore.Reset()
        Try
            ' Deletes and recreates the log on every call, so the file only ever describes the
            ' latest save.
            MMain.NT.EliminaFileLog(MMain.NT.PercorsoProgramma & "save_log.txt")
            MMain.NT.SalvaFileLog(MMain.NT.PercorsoProgramma & "save_log.txt", "INIZIO SALVATAGGIO")
            ' The quota check applies only to records that have no GGUID yet, outside the standard
            ' version, and only when SaltaControlloGratis is off. Existing records are never
            ' stopped here.
            If Not MMain.SaltaControlloGratis AndAlso (Dettaglio.GGUID = "" And Not MMain.NT.Sistema.VersioneStandard) Then

                Dim limite = MMain.DB.ControllaLimiti(Sistema, Dettaglio.TabellaDB)
                ' When the limit is exceeded the save ends with E998 and the Gratis dialog before
                ' anything is written.
                If Not limite.Valido Then
                    errore.CodiceErrore = "E998"
                    errore.MessaggioErrore = MMain.NT.TR("ENDLIMITFREE")
                    Dim FSf = New FSpaziofinito
                    FSf.Tipo = FSpaziofinito.TipoFinito.Gratis
                    FSf.ShowDialog()
                    Return False
                Else
                    ' Shows a warning only and lets the save continue. For example, Limite 100 and
                    ' Utilizzato 96 leave 4, which is at most 5, so the QuasiGratis dialog appears
                    ' unless SuperU is set.
                    If limite.Limite - limite.Utilizzato <= 5 AndAlso MMain.NT.SuperU = False Then
                        Dim FSf = New FSpaziofinito
                        FSf.Tipo = FSpaziofinito.TipoFinito.QuasiGratis
                        FSf.ShowDialog()
                    End If
                End If
            End If

            ' Snapshots of the field names and extra-table names, reused by every later loop over
            ' fields and extra tables.
            Dim ListaCampi As New List(Of String)(Dettaglio.ElencoCampi.Keys)
            Dim ListaTabAgg As New List(Of String)(Dettaglio.TabelleAggiuntive.Keys)

            For Each k In ListaCampi
                ' Fields whose current value (the indexer with False) is Nothing receive the
                ' default for their TipoCampo, so the checks and SQL below work on a typed value.
                If IsNothing(Dettaglio.ElencoCampi(k)(False)) Then
                    Dettaglio.ElencoCampi(k)(False) = MMain.DB.ValoreDefaultCampo(Dettaglio.ElencoCampi(k).TipoCampo)
                End If
            Next

            'CONTROLLO CAMPI DOPPI
            If Not MMain.DB.ControllaValoriDoppiDettaglio(Sistema, Dettaglio, errore) Then
                ' ControllaValoriDoppiDettaglio has already filled errore.
                Return False
            Else
                ' Counter fields are checked one by one for uniqueness. When a counter's cmpdata
                ' parameter names another field (resolved through NPAR) that holds a non-null
                ' value, that field and its date are passed on as the scope of the check.
                ' Otherwise controllo is passed as Nothing.
                Dim controllo As CCampoControllo = Nothing
                For Each k In Dettaglio.Contatori
                    controllo = Nothing
                    Dim trovato As Boolean = False
                    Dim dt As Date
                    ' Counters that are unchanged from ValoreCampoOLD, or empty, are skipped.
                    ' Re-saving a record therefore never compares its own number against itself.
                    If Dettaglio.ElencoCampi(k)(False) <> Dettaglio.ElencoCampi(k).ValoreCampoOLD And Dettaglio.ElencoCampi(k)(False) <> "" Then
                        If Dettaglio.ElencoCampi(k).Parametri.ContainsKey("cmpdata") Then
                            If Dettaglio.ElencoCampi(k).Parametri("cmpdata").ToString <> "" Then
                                If Dettaglio.ElencoCampi.ContainsKey(MMain.NT.NPAR(Dettaglio.ElencoCampi(k).Parametri("cmpdata").ToString)) Then
                                    controllo = Dettaglio.ElencoCampi(MMain.NT.NPAR(Dettaglio.ElencoCampi(k).Parametri("cmpdata").ToString))
                                    If Not IsDBNull(controllo(False)) Then
                                        dt = CDate(controllo(False))
                                        trovato = True
                                    End If
                                End If
                            End If
                        End If
                        If trovato = False Then
                            controllo = Nothing
                        End If
                        If Not MMain.DB.ControlloSingolaRigaDoppiContatori(Sistema, Dettaglio.ElencoCampi("gguid")(False), Dettaglio.ElencoCampi(k)(False), Dettaglio.ElencoCampi(k), dt, controllo, errore) Then
                            ' EDOP marks a duplicate number, and the field is tinted MistyRose
                            ' when it has an on-screen control. Every other code is returned as
                            ' ControlloSingolaRigaDoppiContatori left it.
                            If errore.CodiceErrore = "EDOP" Then
                                If Not IsNothing(Dettaglio.ElencoCampi(k).Controllo) Then
                                    Dettaglio.ElencoCampi(k).Controllo.ColoreSfondoCampo = Color.MistyRose
                                End If
                                Return False
                            Else
                                Return False
                            End If
                        End If
                    End If
                Next

                For Each k In ListaTabAgg
                    ' Each extra table then checks its own counter columns. The first table to
                    ' fail stops the save.
                    If Not Dettaglio.TabelleAggiuntive(k).ControllaCampiContatori(errore) Then
                        Return False
                    End If
                Next
            End If

            MMain.NT.SalvaFileLog(MMain.NT.PercorsoProgramma & "save_log.txt", "CONTROLLO CAMPI OBBLIGATORI")

            Dim controllo1 As CCampoControllo
            ' Each mandatory field first gets its default background back, so a field tinted by an
            ' earlier failed save is cleared once it is filled. Only the first empty field is
            ' reported: it receives focus, the MistyRose tint and a message carrying its
            ' translated label.
            For Each k In Dettaglio.Obbligatori
                controllo1 = Dettaglio.ElencoCampi(k)
                If controllo1.Obbligatorio Then
                    If Not IsNothing(controllo1.Controllo) Then
                        controllo1.Controllo.ColoreSfondoCampo = MMain.NT.ColoreSfondoCampo
                    End If
                    If MMain.DB.ObbligatorioCompilatoCampo(controllo1) = False Then
                        errore.MessaggioErrore = MMain.NT.TR("FIELDOBBLIGATORYNO") & " (" & MMain.NT.TRD(controllo1.EtichettaCampo) & ")"
                        If Not IsNothing(controllo1.Controllo) Then
                            controllo1.Controllo.ImpostaFocus()
                            controllo1.Controllo.ColoreSfondoCampo = Color.MistyRose
                        End If
                        Return False
                    End If
                End If
            Next

            For Each k In ListaTabAgg
                ' Mandatory columns of the extra tables are checked only after every header field
                ' has passed.
                If Not Dettaglio.TabelleAggiuntive(k).ControllaCampiObbligatori(errore) Then
                    Return False
                End If
            Next

            Dim NuovoDocumento As Boolean = False
            ' Captured before SalvaCampiDettaglio assigns the gguid, so it still tells whether the
            ' record existed when the save started.
            If Dettaglio.GGUID = "" Then
                NuovoDocumento = True
            End If

            ' Cleared before the scripts run. A pre-save script can set it to stop the save
            ' without setting an error code.
            Dettaglio.BloccaSalvataggioPerScript = False
            ' The script index key is the table name, a dash and the numeric value of the script
            ' type. Compiled scripts run first, then LUA scripts.
            If Sistema.IndiceScript.ContainsKey(Dettaglio.NomeTabella & "-" & CInt(CPocketSell.TipoScript.PreSalvataggioScheda)) Then
                With Sistema.IndiceScript(Dettaglio.NomeTabella & "-" & CInt(CPocketSell.TipoScript.PreSalvataggioScheda))
                    If .Execute(MMain.FM, MMain.NT, MMain.DB, Dettaglio, errore) = False Then
                        Return False
                    End If
                End With
            End If

            If Sistema.IndiceScriptLUA.ContainsKey(Dettaglio.NomeTabella & "-" & CInt(CPocketSell.TipoScript.PreSalvataggioScheda)) Then
                For Each S In Sistema.IndiceScriptLUA(Dettaglio.NomeTabella & "-" & CInt(CPocketSell.TipoScript.PreSalvataggioScheda))
                    ' The dataview global of each LUA script is pointed at this Dettaglio before
                    ' it runs, so the script reads and writes this record's fields.
                    CType(S.Script.Globals("dataview"), CLUA.DataView).Dettaglio = Dettaglio
                    If Not MMain.LUA.Esegui(S, errore, True) Then
                        Return False
                    End If
                Next
            End If

            If Dettaglio.BloccaSalvataggioPerScript Then
                Return False
            End If
            MMain.NT.SalvaFileLog(MMain.NT.PercorsoProgramma & "save_log.txt", "ESTRAZIONE MOVIMENTI INVERSI MAGAZZINO")
            ' These accumulators collect every stock and bill-of-materials movement applied after
            ' the save. First come the reversals of movements applied by the previous save, then
            ' the movements for the current state values.
            Dim ElencoMovimentazioniDaEstrarre As New List(Of DatMovimentazioni)

            Dim ElencoMovimentazioneDistintaDaEstrarre As New List(Of DatMovDistinta)

            Dim CampiStato As New List(Of Object())
            ' Only an existing record can have applied movements. The dat_ companion of a
            ' StatoDocumento field holds JSON in which E equals 1 once movements have been
            ' applied, and "[]" is treated as empty.
            If NuovoDocumento = False Then
                For Each k In ListaCampi
                    If Dettaglio.ElencoCampi(k).TipoCampo = CDati.TipoCampo.StatoDocumento Then
                        If Dettaglio.ElencoCampi("dat_" & k).ValoreCampoOLD = "[]" Then
                            Dettaglio.ElencoCampi("dat_" & k).ValoreCampoOLD = ""
                        End If
                        ' When E is 1, the movements for the state field's previous value are
                        ' rebuilt from ValoreCampoOLD. The flag pair (False, True) sets this pass
                        ' over the old value apart from the later pass over the current value,
                        ' which uses (True, False).
                        If Dettaglio.ElencoCampi("dat_" & k).ValoreCampoOLD <> "" AndAlso JsonConvert.DeserializeObject(Of JObject)(CStr(Dettaglio.ElencoCampi("dat_" & k).ValoreCampoOLD))("E").ToObject(Of Integer)() = 1 Then
                            Dim MovInversi = EstraiMovimentazione(Dettaglio.ElencoCampi(k), Dettaglio.ElencoCampi(k).ValoreCampoOLD)
                            EstraiRigheMovimentazione(Sistema, Dettaglio, MovInversi, False, True, ElencoMovimentazioniDaEstrarre, ElencoMovimentazioneDistintaDaEstrarre)
                        End If
                    End If
                Next
            End If

            For Each k In ListaCampi
                ' Only StatoDocumento fields with parameters take part. Each one's rows go both
                ' into its own lists and into the shared lists.
                If Dettaglio.ElencoCampi(k).TipoCampo = CDati.TipoCampo.StatoDocumento And Dettaglio.ElencoCampi(k).Parametri.Count > 0 Then
                    Dim MovimentazioniInverse = EstraiMovimentazione(Dettaglio.ElencoCampi(k), Dettaglio.ElencoCampi(k)(False))
                    Dim ControlliStatoDaEseguire = EstraiControlliStato(Dettaglio.ElencoCampi(k), Dettaglio.ElencoCampi(k)(False))

                    Dim ElencoMovimentazioniDaEstrarre1 As New List(Of DatMovimentazioni)
                    Dim ElencoMovimentazioneDistintaDaEstrarre1 As New List(Of DatMovDistinta)

                    EstraiRigheMovimentazione(Sistema, Dettaglio, MovimentazioniInverse, True, False, ElencoMovimentazioniDaEstrarre1, ElencoMovimentazioneDistintaDaEstrarre1)

                    For Each k1 In ElencoMovimentazioniDaEstrarre1
                        ElencoMovimentazioniDaEstrarre.Add(k1)
                    Next
                    For Each k1 In ElencoMovimentazioneDistintaDaEstrarre1
                        ElencoMovimentazioneDistintaDaEstrarre.Add(k1)
                    Next
                    ' Layout of each CampiStato entry: 0 is the field, 1 the movements, 2 the
                    ' stock rows, 3 the bill-of-materials rows and 4 the state checks to run.
                    ' Index 1 is later stored in dat_ as M.
                    CampiStato.Add(New Object() {Dettaglio.ElencoCampi(k), MovimentazioniInverse, ElencoMovimentazioniDaEstrarre1, ElencoMovimentazioneDistintaDaEstrarre1, ControlliStatoDaEseguire})
                End If
            Next

            If CampiStato.Count > 0 Then
                ' Availability is checked against all the collected rows before the main row is
                ' written, so a shortage ends the save with nothing saved.
                If Not ControllaDisponibilitaArticoli(Sistema, Dettaglio, CampiStato, ElencoMovimentazioniDaEstrarre, ElencoMovimentazioneDistintaDaEstrarre, errore) Then
                    For Each k In ListaTabAgg
                        With Dettaglio.TabelleAggiuntive(k)
                            .TabellaDati = .TabellaDati
                        End With

                    Next
                    Return False
                End If
            End If

            ' CONTROLLO ESPRESSIONE
            If Dettaglio.TabellaDB.Parametri.ContainsKey("SEXP") Then
                ' With SEXP set to 1, exp stores a JSON object that maps the main table name and
                ' each extra table name to its Espressioni. Two tables with the same name make
                ' Dictionary.Add throw, which ends in E030.
                If Dettaglio.TabellaDB.Parametri("SEXP") = 1 Then
                    Dim DicArrayEspressioni As New Dictionary(Of String, Object)
                    DicArrayEspressioni.Add(Dettaglio.NomeTabella, Dettaglio.Espressioni)
                    For Each k1 In ListaTabAgg
                        DicArrayEspressioni.Add(Dettaglio.TabelleAggiuntive(k1).NomeTabella, Dettaglio.TabelleAggiuntive(k1).Espressioni)
                    Next
                    Dettaglio.ElencoCampi("exp")(False) = JsonConvert.SerializeObject(DicArrayEspressioni)
                Else
                    Dettaglio.ElencoCampi("exp")(False) = ""
                End If
            Else
                Dettaglio.ElencoCampi("exp")(False) = ""
            End If

            ' cutempok is the uta list that the rows written below receive, as user ids separated
            ' by pipes.
            Dim cutempok As String = Dettaglio.ElencoCampi("uta")(False)
            If Dettaglio.CampiElenchiUtenti.Count = 0 Then
                ' Without user-list fields, the value comes from ControlloUTA when that control
                ' exists. It is then deduplicated in first-seen order, for example "a|b|a" becomes
                ' "a|b".
                If Not IsNothing(Dettaglio.ControlloUTA) Then

                    If Dettaglio.ElencoCampi("uta")(False) <> Dettaglio.ControlloUTA.ValoreCampo Then

                    End If
                    Dettaglio.ElencoCampi("uta")(False) = Dettaglio.ControlloUTA.ValoreCampo
                    cutempok = Dettaglio.ElencoCampi("uta")(False)
                End If
                Dim dict As New List(Of String)
                Dim vett() = Split(cutempok, "|")
                cutempok = ""
                For Each s In vett
                    If Not dict.Contains(s) Then
                        cutempok &= s & "|"
                        dict.Add(s)
                    End If
                Next
                ' Trims the trailing pipe. An empty uta splits to a single empty element, becomes
                ' "|" and is trimmed back to empty.
                If Len(cutempok) > 0 Then
                    cutempok = Mid(cutempok, 1, Len(cutempok) - 1)
                End If
            Else
                ' With user-list fields, the list is rebuilt from every user whose ListaUtenti
                ' value equals one of those fields, plus users found through ListaAliasUtenti. For
                ' example, fields holding "A" and "B", with u1 mapped to "A" and alias "B" mapped
                ' to u3, give "u1|u3". An empty ListaUtenti yields no users at all, aliases
                ' included.
                cutempok = ""
                Dim dict As New List(Of String)
                Dim listautenti = New List(Of String)(Sistema.ListaUtenti.Keys)
                For Each k In listautenti
                    For Each k1 In Dettaglio.CampiElenchiUtenti
                        If Dettaglio.ElencoCampi(k1)(False) = Sistema.ListaUtenti(k) And Not dict.Contains(k) Then
                            dict.Add(k)
                        End If

                        If Sistema.ListaAliasUtenti.ContainsKey(Dettaglio.ElencoCampi(k1)(False)) Then
                            If Not dict.Contains(Sistema.ListaAliasUtenti(Dettaglio.ElencoCampi(k1)(False))) Then
                                dict.Add(Sistema.ListaAliasUtenti(Dettaglio.ElencoCampi(k1)(False)))
                            End If
                        End If
                    Next
                Next

                For Each k In dict
                    cutempok &= k & "|"
                Next
                If cutempok <> "" Then
                    cutempok = Mid(cutempok, 1, Len(cutempok) - 1)
                End If

                If Dettaglio.ElencoCampi("uta")(False) <> cutempok Then

                End If
                Dettaglio.ElencoCampi("uta")(False) = cutempok
            End If

            ' An empty list falls back to the current user's id. The fallback goes only to the
            ' rows written below; the uta field keeps its value.
            If cutempok = "" Then
                cutempok = MMain.NT.Sistema.IDUtente
            End If
            MMain.NT.SalvaFileLog(MMain.NT.PercorsoProgramma & "save_log.txt", "SALVATAGGIO CAMPI DETTAGLIO")

            ' The main row is written before anything that needs a parent key.
            If MMain.DB.SalvaCampiDettaglio(Dettaglio, Sistema, errore) = False Then
                Return False
            End If

            ' SettaGGUID takes the gguid that SalvaCampiDettaglio left in the field. For a new
            ' record, this is where GGUID stops being empty, which the child tables, extractions
            ' and panels rely on.
            Dettaglio.SettaGGUID(Dettaglio.ElencoCampi("gguid")(False))

            MMain.NT.SalvaFileLog(MMain.NT.PercorsoProgramma & "save_log.txt", "SALVO TABELLE AGGIUNTIVE")
            For Each k In ListaTabAgg
                Dim tabella As CTabella = Dettaglio.TabelleAggiuntive(k)
                ' Each extra table is saved under the parent's GGUID and table name, with the
                ' computed uta list and the record's eli value.
                If MMain.DB.SalvaTabella(Sistema, tabella, Dettaglio.GGUID, Dettaglio.NomeTabella, cutempok, Dettaglio.ElencoCampi("eli")(False), True, errore) = False Then
                    Return False
                End If

                ' After its table has been saved, every row gets CC set to 0.
                For Each r As DataRow In tabella.TabellaDati.Rows
                    r("CC") = 0
                Next
            Next

            MMain.NT.SalvaFileLog(MMain.NT.PercorsoProgramma & "save_log.txt", "SALVATAGGIO RIPARTIORI")

            For Each r In Dettaglio.Ripartitori
                ' The matches of each distributor are recomputed before its CTabella1 is saved.
                ' When MMain.FM is set and AggiornaAnagrafiche is True, the related master table
                ' is refreshed as well.
                r.RifaiAbbinamenti()
                If MMain.DB.SalvaTabella(Sistema, r.CTabella1, Dettaglio.GGUID, Dettaglio.NomeTabella, cutempok, Dettaglio.ElencoCampi("eli")(False), True, errore) = False Then
                    Return False
                End If
                If Not IsNothing(MMain.FM) And AggiornaAnagrafiche = True Then
                    If Not MMain.FM.ForzaAggiornaAnagrafica(r.CTabella1.NomeTabella, errore) Then
                        Return False
                    End If
                End If
            Next

            MMain.NT.SalvaFileLog(MMain.NT.PercorsoProgramma & "save_log.txt", "SALVATAGGIO ESTRATTORI")
            ' An exception anywhere in the extraction step ends that step only. The save then goes
            ' on to the stock movements.
            Try
                ' Each extraction reads TO (target table), FROM (extra table), R (1 means replace)
                ' and ABBI (column mappings). It runs only when TO is a known table and FROM is a
                ' loaded extra table.
                If Dettaglio.TabellaDB.Parametri.ContainsKey("extractions") Then
                    Dim contatore As Integer = 0
                    For Each est As JObject In Dettaglio.TabellaDB.Parametri.Item("extractions")
                        If Sistema.ListaTabelle.Contains(est("TO").ToString) And Dettaglio.TabelleAggiuntive.ContainsKey(est("FROM").ToString) Then
                            ' In replace mode, every target row whose gguidp is this record's
                            ' gguid is deleted before the insert. On cloud systems each deleted
                            ' gguid is also passed to AggiungiACleanBOX.
                            If CInt(est("R")) = 1 Then
                                Dim dt = Sistema.Tabella("Select gguid FROM " & est("TO").ToString & " WHERE gguidp='" & MMain.NT.CONVAP(Dettaglio.ElencoCampi("gguid")(False)) & "'")
                                For Each r As DataRow In dt.Rows
                                    Sistema.EseguiSQL("DELETE FROM " & est("TO").ToString & " WHERE gguid='" & MMain.NT.CONVAP(r("gguid")) & "'", errore, "110", False)
                                    If Sistema.Cloud Then
                                        AggiungiACleanBOX(Sistema, est("TO").ToString, r("gguid"), errore)
                                    End If
                                Next
                            End If
                            ' Creo 3 liste di elementi [CampoFrom, CampoTo]
                            ' ElementiGroupBY
                            ' ElementiSum (con CampoFrom anche come terzo elemento)
                            ' ElementiDoppi
                            Dim ElementiGroupBy As New List(Of Object())
                            Dim ElementiSum As New List(Of Object())
                            Dim ElementiDoppi As New List(Of Object())
                            Dim CampiToInseriti As New List(Of String)

                            ' The first mapping to a target column wins, and later mappings to the
                            ' same TO are ignored. For example, GRUP art to cod plus SUM qta to q
                            ' gives GroupBy [art,cod], Sum [qta,q,qta] and Doppi
                            ' [art,cod],[qta,q].
                            For Each k As JObject In est("ABBI")
                                Dim CampoFrom = MMain.NT.NPAR(k("FROM").ToString)
                                Dim CampoTo = MMain.NT.NPAR(k("TO").ToString)
                                If k("f").ToString = "SUM" Then
                                    If Not CampiToInseriti.Contains(CampoTo) Then
                                        ElementiSum.Add(New Object() {CampoFrom, CampoTo, CampoFrom})
                                        ElementiDoppi.Add(New Object() {CampoFrom, CampoTo})
                                        CampiToInseriti.Add(CampoTo)
                                    End If
                                End If
                                If k("f").ToString = "GRUP" Then
                                    If Not CampiToInseriti.Contains(CampoTo) Then
                                        ElementiGroupBy.Add(New Object() {CampoFrom, CampoTo})
                                        ElementiDoppi.Add(New Object() {CampoFrom, CampoTo})
                                        CampiToInseriti.Add(CampoTo)
                                    End If
                                End If
                            Next

                            'Carico la tabella di estrazione
                            Dim dtP = Sistema.Tabella("SELECT * FROM " & est("FROM").ToString & " WHERE gguid=''")
                            ' The rows are cleared so that only the schema of the FROM table is
                            ' kept, leaving an empty buffer for aggregation.
                            dtP.Rows.Clear()

                            ' Aggregates the extra table by its group columns. Source rows (X,2),
                            ' (Y,1), (X,3) with art grouped and qta summed give buffer rows (X,5)
                            ' and (Y,1). Without any GRUP mapping the filter stays empty and no
                            ' row is added.
                            For Each r As DataRow In Dettaglio.TabelleAggiuntive(LCase(est("FROM").ToString)).TabellaDati.Rows
                                Dim riga As DataRow = Nothing
                                ' Estraggo i valori di Gruop by e se trovo una riga la sovrascrivo
                                Dim valore As String = ""
                                For Each e In ElementiGroupBy
                                    valore = valore & e(0) & "='" & MMain.NT.CONVAP(r.Item(e(0))) & "' AND "
                                Next
                                If valore <> "" Then
                                    ' Cutting four characters removes the trailing "AND " and
                                    ' leaves a space, which DataTable.Select accepts.
                                    valore = Mid(valore, 1, Len(valore) - 4)
                                    Dim dr = dtP.Select(valore)

                                    If dr.Count > 0 Then
                                        riga = dr(0)
                                    Else
                                        ' A new buffer row gets the table defaults, a fresh gguid,
                                        ' the group values and zeroed sums, so the addition below
                                        ' starts from 0.
                                        riga = dtP.NewRow
                                        MMain.DB.RigaConValoriDefault(dtP.TableName, riga, Sistema, errore)
                                        riga("gguid") = Guid.NewGuid.ToString
                                        For Each e In ElementiGroupBy
                                            riga.Item(e(0)) = r.Item(e(0))
                                        Next

                                        For Each e In ElementiSum
                                            riga.Item(e(2)) = 0
                                        Next
                                        dtP.Rows.Add(riga)
                                    End If

                                    If Not IsNothing(riga) Then
                                        For Each e In ElementiSum
                                            riga.Item(e(2)) += r.Item(e(2))
                                        Next
                                    End If
                                End If
                            Next
                            Dim Inserito As Boolean = False
                            ' contatore is declared outside the extraction loop. It numbers the
                            ' rows written across all extractions of this save and is stored as
                            ' ind.
                            For Each dr As DataRow In dtP.Rows

                                If dr.RowState <> DataRowState.Deleted Then
                                    contatore = contatore + 1
                                    Inserito = False
                                    ' Procedo con la scrittura/aggiornamento
                                    If CInt(est("R")) = 1 Then
                                        Inserito = True
                                    Else
                                        ' Otherwise, target rows of this parent with the same
                                        ' group values are looked up. When none exists the buffer
                                        ' row is inserted; otherwise each match has its sum
                                        ' columns incremented.
                                        If ElementiGroupBy.Count > 0 Then
                                            Dim sqlSel = "SELECT gguid FROM " & est("TO").ToString & " WHERE "
                                            For Each e In ElementiGroupBy
                                                sqlSel = sqlSel & e(1) & "=" & MMain.DB.PreparaCampoXSQL(dr.Table.Columns.Item(e(0)), dr.Item(e(0))) & " AND "
                                            Next
                                            ' The cut of four characters drops the trailing "AND "
                                            ' before the gguidp condition is appended.
                                            Dim dts = Sistema.Tabella(Mid(sqlSel, 1, Len(sqlSel) - 4) & " AND gguidp='" & MMain.NT.CONVAP(Dettaglio.ElencoCampi("gguid")(False)) & "'")
                                            If dts.Rows.Count = 0 Then
                                                Inserito = True
                                            Else
                                                If ElementiSum.Count > 0 Then
                                                    For Each drs As DataRow In dts.Rows
                                                        ' Update Sum
                                                        sqlSel = "UPDATE " & est("TO").ToString & " SET "
                                                        For Each es In ElementiSum
                                                            sqlSel = sqlSel & "[" & es(1) & "]=[" & es(1) & "] + " & MMain.DB.PreparaCampoXSQL(dr.Table.Columns.Item(es(0)), dr.Item(es(0))) & ","
                                                        Next

                                                        Sistema.EseguiSQL(Mid(sqlSel, 1, Len(sqlSel) - 1) & " WHERE gguid='" & MMain.NT.CONVAP(drs("gguid")) & "'", errore, "111", False)

                                                    Next
                                                End If
                                            End If
                                        Else
                                            Inserito = True
                                        End If
                                    End If
                                    If Inserito Then
                                        ' The system column list and the VALUES list must stay in
                                        ' the same order. Adding a column means adding its value
                                        ' at the same position.
                                        Dim sqlIns = "INSERT INTO " & est("TO").ToString & "("
                                        sqlIns = sqlIns & "gguid,"
                                        sqlIns = sqlIns & "tid,"
                                        sqlIns = sqlIns & "eli,"
                                        sqlIns = sqlIns & "arc,"
                                        sqlIns = sqlIns & "ut,"
                                        sqlIns = sqlIns & "uta,"
                                        sqlIns = sqlIns & "exp,"
                                        sqlIns = sqlIns & "gguidp,"
                                        sqlIns = sqlIns & "ind,"
                                        sqlIns = sqlIns & "utc,"
                                        sqlIns = sqlIns & "tidc,"
                                        sqlIns = sqlIns & "tap,"
                                        sqlIns = sqlIns & "dsp,"
                                        sqlIns = sqlIns & "dsc,"
                                        sqlIns = sqlIns & "dsq1,"
                                        sqlIns = sqlIns & "dsq2,"

                                        For Each e In ElementiDoppi
                                            sqlIns = sqlIns & "[" & e(1) & "],"
                                        Next

                                        sqlIns = Mid(sqlIns, 1, Len(sqlIns) - 1) & ")"
                                        ' Values in order: new guid, NTID, eli, arc, user name,
                                        ' uta list, empty exp, parent gguid, contatore as ind,
                                        ' user name, NTID, parent table name, two empty strings
                                        ' and two zeros. The mapped columns follow.
                                        sqlIns = sqlIns & " VALUES('" & Guid.NewGuid.ToString & "',"
                                        sqlIns = sqlIns & MMain.NT.NTID() & ","
                                        sqlIns = sqlIns & Dettaglio.ElencoCampi("eli")(False) & ","
                                        sqlIns = sqlIns & Dettaglio.ElencoCampi("arc")(False) & ","
                                        sqlIns = sqlIns & "'" & MMain.NT.CONVAP(Sistema.NomeUtente) & "',"
                                        sqlIns = sqlIns & "'" & MMain.NT.CONVAP(cutempok) & "',"
                                        sqlIns = sqlIns & "'',"
                                        sqlIns = sqlIns & "'" & MMain.NT.CONVAP(Dettaglio.ElencoCampi("gguid")(False)) & "',"
                                        sqlIns = sqlIns & contatore.ToString & ","
                                        sqlIns = sqlIns & "'" & MMain.NT.CONVAP(Sistema.NomeUtente) & "',"
                                        sqlIns = sqlIns & MMain.NT.NTID() & ","
                                        sqlIns = sqlIns & "'" & MMain.NT.CONVAP(Dettaglio.NomeTabella) & "',"
                                        sqlIns = sqlIns & "'',"
                                        sqlIns = sqlIns & "'',"
                                        sqlIns = sqlIns & "0,"
                                        sqlIns = sqlIns & "0,"

                                        For Each e In ElementiDoppi
                                            sqlIns = sqlIns & MMain.DB.PreparaCampoXSQL(dr.Table.Columns.Item(e(0)), dr.Item(e(0))) & ","
                                        Next

                                        sqlIns = Mid(sqlIns, 1, Len(sqlIns) - 1) & ")"
                                        Sistema.EseguiSQL(sqlIns, errore, "114", False)
                                    End If
                                End If
                            Next
                        End If
                    Next
                End If
            Catch ex As Exception

            End Try

            MMain.NT.SalvaFileLog(MMain.NT.PercorsoProgramma & "save_log.txt", "MOVIMENTI MAGAZZINO")
            Dim MustAggiornaAnagrafiche = False
            Dim TabelleInteressate As New List(Of String)
            ' Each movement with a nonzero ValoreQta adds that amount to CampoQtaPadre on the
            ' parent row, restricted by its Condizione, and stamps tid, ut and uta. Reversals and
            ' new movements use the same update, so the direction comes from ValoreQta as built
            ' earlier.
            If ElencoMovimentazioniDaEstrarre.Count > 0 Then
                For Each i In ElencoMovimentazioniDaEstrarre
                    If i.ValoreQta <> 0 Then
                        If Not TabelleInteressate.Contains(i.NomeTabellaPadre) Then
                            TabelleInteressate.Add(i.NomeTabellaPadre)
                        End If
                        MustAggiornaAnagrafiche = True
                        If Sistema.EseguiSQL("UPDATE " & i.NomeTabellaPadre & " SET tid=" & MMain.NT.NTID & ",ut='" & MMain.NT.CONVAP(Sistema.NomeUtente) & "'," & i.CampoQtaPadre & "=" & i.CampoQtaPadre & "+" & MMain.NT.CONVI(i.ValoreQta) & ",uta='" & MMain.NT.CONVAP(cutempok) & "' WHERE gguid='" & MMain.NT.CONVAP(i.GGUID) & "' " & i.Condizione, errore, "116", False) = False Then
                            Return False
                        End If
                    End If
                Next
            End If
            If ElencoMovimentazioneDistintaDaEstrarre.Count > 0 Then
                For Each i As DatMovDistinta In ElencoMovimentazioneDistintaDaEstrarre
                    If i.ValoreQta <> 0 Then
                        If Not TabelleInteressate.Contains(i.NomeTabellaPadre) Then
                            TabelleInteressate.Add(i.NomeTabellaPadre)
                        End If
                        MustAggiornaAnagrafiche = True
                        ' Bill-of-materials movements go through MovimentaDistintaBase. Zero
                        ' quantities are skipped here too.
                        If MovimentaDistintaBase(Sistema, i, errore) = False Then
                            Return False
                        End If
                    End If
                Next
            End If

            ' Runs only when some quantity actually moved. Each state field's dat_ is set to
            ' {"E":1,"M":movements} both in memory and in the table, so the next save sees E equal
            ' to 1 and reverses the movements of the field's previous value.
            If MustAggiornaAnagrafiche Then
                For Each i In CampiStato
                    Dim MovEseguite As New Dictionary(Of String, Object)
                    MovEseguite.Add("E", 1)
                    MovEseguite.Add("M", i(1))
                    Dettaglio.ElencoCampi("dat_" & CType(i(0), CCampoControllo).NomeCampo).ValoreCampoOLD = JsonConvert.SerializeObject(MovEseguite)
                    If Sistema.EseguiSQL("UPDATE " & Dettaglio.NomeTabella & " SET dat_" & CType(i(0), CCampoControllo).NomeCampo & "='" & MMain.NT.CONVAP(Dettaglio.ElencoCampi("dat_" & CType(i(0), CCampoControllo).NomeCampo).ValoreCampoOLD) & "' WHERE gguid='" & MMain.NT.CONVAP(Dettaglio.GGUID) & "'", errore, "119", False) = False Then
                        Return False
                    End If
                Next
            End If

            ' Each parent table touched by a movement is refreshed once, because
            ' TabelleInteressate holds no duplicates.
            If Not IsNothing(MMain.FM) And AggiornaAnagrafiche = True Then
                For Each k In TabelleInteressate
                    If MMain.FM.ForzaAggiornaAnagrafica(k, errore) = False Then
                        Return False
                    End If
                Next
            End If


            MMain.NT.SalvaFileLog(MMain.NT.PercorsoProgramma & "save_log.txt", "ESECUZIONE TRIGGER DI SCRITTURA")
            ' An exception in the trigger step ends it without failing the save.
            Try
                Dim evaso As Boolean = True
                For Each tg In Dettaglio.TriggerScrittura
                    evaso = True
                    ' All conditions must hold. The first one that fails clears evaso and skips
                    ' the trigger, and a trigger with no conditions always runs.
                    If tg.Item("cond").Count > 0 Then
                        For Each c As JObject In tg.Item("cond")
                            Select Case CInt(c("CO"))
                                Case CooperazioneCondizioni.Uguale
                                    ' Equality, inequality and Contiene compare the string form
                                    ' from ConvertiValoreCampoInStringa, while the numeric cases
                                    ' compare the raw value with V1 (or V2) after CDbl and CONVI.
                                    If Not MMain.DB.ConvertiValoreCampoInStringa(Sistema, Dettaglio.ElencoCampi(MMain.NT.NPAR(c("C").ToString)), Dettaglio.ElencoCampi(MMain.NT.NPAR(c("C").ToString))(False), True) = c("V1").ToString Then
                                        evaso = False
                                        Exit For
                                    End If
                                Case CooperazioneCondizioni.Diverso
                                    If Not MMain.DB.ConvertiValoreCampoInStringa(Sistema, Dettaglio.ElencoCampi(MMain.NT.NPAR(c("C").ToString)), Dettaglio.ElencoCampi(MMain.NT.NPAR(c("C").ToString))(False), True) <> c("V1").ToString Then
                                        evaso = False
                                        Exit For
                                    End If
                                Case CooperazioneCondizioni.Maggiore
                                    If Not Dettaglio.ElencoCampi(MMain.NT.NPAR(c("C").ToString))(False) > CDbl(MMain.NT.CONVI(CDbl(c("V1").ToString))) Then
                                        evaso = False
                                        Exit For
                                    End If
                                Case CooperazioneCondizioni.MaggioreUguale
                                    If Not Dettaglio.ElencoCampi(MMain.NT.NPAR(c("C").ToString))(False) >= CDbl(MMain.NT.CONVI(CDbl(c("V1").ToString))) Then
                                        evaso = False
                                        Exit For
                                    End If
                                Case CooperazioneCondizioni.Minore
                                    If Not Dettaglio.ElencoCampi(MMain.NT.NPAR(c("C").ToString))(False) < CDbl(MMain.NT.CONVI(CDbl(c("V1").ToString))) Then
                                        evaso = False
                                        Exit For
                                    End If
                                Case CooperazioneCondizioni.MinoreUguale
                                    If Not Dettaglio.ElencoCampi(MMain.NT.NPAR(c("C").ToString))(False) <= CDbl(MMain.NT.CONVI(CDbl(c("V1").ToString))) Then
                                        evaso = False
                                        Exit For
                                    End If
                                Case CooperazioneCondizioni.Between
                                    ' Between is exclusive: with V1 10 and V2 20, a value of 15
                                    ' passes while 10 and 20 fail.
                                    If Dettaglio.ElencoCampi(MMain.NT.NPAR(c("C").ToString))(False) <= CDbl(MMain.NT.CONVI(CDbl(c("V1").ToString))) _
                                    Or Dettaglio.ElencoCampi(MMain.NT.NPAR(c("C").ToString))(False) >= CDbl(MMain.NT.CONVI(CDbl(c("V2").ToString))) Then
                                        evaso = False
                                        Exit For
                                    End If
                                Case CooperazioneCondizioni.NotBetween
                                    ' NotBetween fails only strictly inside the range, so with V1
                                    ' 10 and V2 20 a value of 10 passes and 15 fails.
                                    If Dettaglio.ElencoCampi(MMain.NT.NPAR(c("C").ToString))(False) > CDbl(MMain.NT.CONVI(CDbl(c("V1").ToString))) _
                                    And Dettaglio.ElencoCampi(MMain.NT.NPAR(c("C").ToString))(False) < CDbl(MMain.NT.CONVI(CDbl(c("V2").ToString))) Then
                                        evaso = False
                                        Exit For
                                    End If
                                Case CooperazioneCondizioni.Contiene
                                    If Not MMain.DB.ConvertiValoreCampoInStringa(Sistema, Dettaglio.ElencoCampi(MMain.NT.NPAR(c("C").ToString)), Dettaglio.ElencoCampi(MMain.NT.NPAR(c("C").ToString))(False), True).Contains(c("V1").ToString) Then
                                        evaso = False
                                        Exit For
                                    End If
                            End Select
                        Next
                    End If

                    If evaso = True Then
                        ' Each placeholder whose NPAR name is a field is replaced by that field's
                        ' current value as an SQL literal. Placeholders that match no field stay
                        ' in the text.
                        Dim bloccoEspressioni = MMain.NT.EstraiListaCondizioni(tg.Item("sql").ToString)
                        ' SQL
                        Dim sql = tg.Item("sql").ToString
                        If sql <> "" Then
                            For Each k In bloccoEspressioni
                                Dim key = MMain.NT.NPAR(k)
                                If Dettaglio.ElencoCampi.ContainsKey(key) Then
                                    sql = Replace(sql, k, MMain.DB.PreparaCampoXSQL(Dettaglio.ElencoCampi(key).TipoCampo, Sistema.TipoDB, Dettaglio.ElencoCampi(key)(False)))
                                End If
                            Next
                            sql = Replace(sql, "*NUSER*", MMain.NT.CONVAP(Sistema.NomeUtente))
                            sql = Replace(sql, "*NTID*", MMain.NT.NTID.ToString)
                            sql = Replace(sql, "*NOW*", Now.ToString)
                            sql = Replace(sql, "*LANG*", MMain.NT.Lingua)
                            ' The result of this statement is not checked, so a failing trigger
                            ' leaves the save successful.
                            Sistema.EseguiSQL(sql, errore, "115", False)
                        End If
                    End If
                Next
            Catch ex As Exception

            End Try

            ' The master-table refresh runs after the movements and triggers have been written.
            If Not IsNothing(MMain.FM) And AggiornaAnagrafiche = True Then
                If Not MMain.FM.AggiornaAnagrafiche(Dettaglio, errore) Then
                    Return False
                End If
            End If

            ' Temporary files listed for the record are forgotten once the data is saved.
            Dettaglio.ElencoTEMPFile.Clear()

            MMain.NT.SalvaFileLog(MMain.NT.PercorsoProgramma & "save_log.txt", "SALVATAGGIO DOCUMENTI IN SOSPESO")
            ' Pending documents are saved only when their data was loaded. DatiCaricati stays
            ' False while the list refreshes and is set back to True after the screen update.
            If Not IsNothing(Dettaglio.DocumentiInSospeso) AndAlso Dettaglio.DocumentiInSospeso.DatiCaricati Then
                If Not Dettaglio.DocumentiInSospeso.Salva(errore) Then
                    Return False
                End If
                Dettaglio.DocumentiInSospeso.DatiCaricati = False
                Dettaglio.DocumentiInSospeso.Refresh()
                If Dettaglio.DocumentiInSospeso.Attivo Then

                    For Each s In Dettaglio.DocumentiInSospeso.Sospesi
                        ' ValoreCambiato is called with the field named by CPCOL of the first
                        ' pending entry only, because the loop exits after one pass.
                        Dettaglio.DocumentiInSospeso.ValoreCambiato(Dettaglio.ElencoCampi(s.CPCOL), True)
                        Exit For
                    Next

                    Dettaglio.DocumentiInSospeso.AggiornaSchermata()
                    Dettaglio.DocumentiInSospeso.DatiCaricati = True
                End If
            End If


            MMain.NT.SalvaFileLog(MMain.NT.PercorsoProgramma & "save_log.txt", "AGGIORNAMENTO PROMEMORIA")
            Dim AggiornaCampanella = False
            ' When AggiornaPromemoriaDettaglio returns the flag set to True, the record's reminder
            ' control is refreshed and so are the notifications on MMain.FM, when MMain.FM is set.
            If MMain.DB.AggiornaPromemoriaDettaglio(Sistema, Dettaglio, AggiornaCampanella, errore) = False Then
                Return False
            End If
            If AggiornaCampanella Then
                If Not Dettaglio.ControlloPromemoria.Aggiorna(errore) Then
                    Return False
                End If
                If Not IsNothing(MMain.FM) Then
                    If Not MMain.FM.CNotifiche1.Aggiorna(errore) Then
                        Return False
                    End If
                End If
            End If


            ' Post-save scripts use the same keying as the pre-save ones and now see the record
            ' with its GGUID set.
            If Sistema.IndiceScript.ContainsKey(Dettaglio.NomeTabella & "-" & CInt(CPocketSell.TipoScript.PostSalvataggioScheda)) Then
                With Sistema.IndiceScript(Dettaglio.NomeTabella & "-" & CInt(CPocketSell.TipoScript.PostSalvataggioScheda))
                    If .Execute(MMain.FM, MMain.NT, MMain.DB, Dettaglio, errore) = False Then
                        Return False
                    End If
                End With
            End If
            If Sistema.IndiceScriptLUA.ContainsKey(Dettaglio.NomeTabella & "-" & CInt(CPocketSell.TipoScript.PostSalvataggioScheda)) Then
                For Each S In Sistema.IndiceScriptLUA(Dettaglio.NomeTabella & "-" & CInt(CPocketSell.TipoScript.PostSalvataggioScheda))
                    CType(S.Script.Globals("dataview"), CLUA.DataView).Dettaglio = Dettaglio
                    If Not MMain.LUA.Esegui(S, errore, True) Then
                        Return False
                    End If
                Next
            End If

            ' On cloud systems DASINCRONIZZARE is set and a silent sync starts. Any exception here
            ' is dropped, so a sync problem never fails the save.
            If Not IsNothing(MMain.NT.Sistema) AndAlso Sistema.Cloud Then
                Try
                    MMain.DB.DASINCRONIZZARE = True
                    MMain.FM.SincronizzaSilenzioso()
                Catch ex As Exception
                End Try
            End If

            For Each p In Dettaglio.ListaPannelli
                ' Each panel receives the record's GGUID before saving. Its own error message is
                ' copied into errore under P-EX-SAVE.
                p.GGUID = Dettaglio.GGUID
                Dim err As New CZenrerex.CError
                If Not p.Save(err) Then
                    errore.CodiceErrore = "P-EX-SAVE"
                    errore.MessaggioErrore = err.Message
                    Return False
                End If
            Next

            MMain.NT.SalvaFileLog(MMain.NT.PercorsoProgramma & "save_log.txt", "FINITO SALVATAGGIO")
            ' MODATT is cleared only after every stage succeeds. Any earlier return leaves it as
            ' it was.
            Dettaglio.MODATT = False
        Catch ex As Exception
            ' Exceptions not caught by the inner blocks end the save with E030 and the exception
            ' message.
            errore.CodiceErrore = "E030"
            errore.MessaggioErrore = ex.Message
            Return False
        End Try
        Return True
    End Function
End Class
