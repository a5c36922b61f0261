' Saves the edited rows of a CTabella grid and runs the side effects tied to each save. It commits
' the grid editor and runs the duplicate and mandatory checks first. It then walks the data rows,
' flags a row as changed (NN) when its user or eli value differs, and for flagged rows stamps ids,
' fills counter fields (from so_counters locally, or through CSincro when Sistema.Cloud is true),
' runs the "-17", "-18" and "-40" scripts, writes the row, records state movements and fires write
' triggers. After the loop it applies pending file operations, updates quantities of documents,
' deletes or bins the rows in RigheEliminate and resets MODATT.
Imports System.Data.SqlClient
Imports Newtonsoft.Json
Imports System.IO
Imports Newtonsoft.Json.Linq
Imports System.Windows.Forms

Partial Friend Class CDati

    ''' <summary>
    ''' Returns True only when every step succeeded; the first failing step returns False with
    ''' errore as filled by the callee, and work already done (rows written, counters advanced) is
    ''' not undone here. UTA is reassigned inside the row loop and never reset, so a later row can
    ''' inherit the user found for an earlier one.
    ''' </summary>
    Public Function SalvaTabella(Sistema As CSistema, Tabella As CTabella, GGUIDP As String, TAP As String, UTA As String, Eli As Integer, EliminazioneDefinitiva As Boolean, ByRef errore As CPocketSell.CErrore) As Boolean
        ' Cleared first so that a False return carries only errors raised during this call.
        errore.Reset()
        Try

            ' Closing and posting the editor pushes a value still being typed into TabellaDati;
            ' without it the last edited cell would escape both the checks and the save loop.
            Tabella.VistaGriglia.CloseEditor()
            Tabella.VistaGriglia.PostEditor()

            'Controllo i campi non duplicabili
            If Not Tabella.ControllaCampiNONDuplicabili(errore) Then Return False
            'Controllo i campi obbligatori
            If Not Tabella.ControllaCampiObbligatori(errore) Then Return False

            ' Rows with a non-empty dsc, gathered while saving and passed to
            ' AggiornaQtaRigheDocumentoInSospeso only after every row has been written.
            Dim DocumentiOUT As New List(Of DataRow)
            Dim ModificaAnagrafica As Boolean = False

            ' Every row is visited, but only those whose NN ends up True are written; NN is raised
            ' here when uta or eli differ from the values passed in.
            For Each riga As DataRow In Tabella.TabellaDati.Rows
                'Verifica se l'utenti è corretto
                If Tabella.ListaUtenti.Count > 0 Then
                    ' The first user column of the table is compared with each value in
                    ' Sistema.ListaUtenti; the key of the first match replaces UTA, while a row
                    ' with no match keeps whatever UTA already held.
                    For Each utente As String In Sistema.ListaUtenti.Keys
                        If riga(Tabella.ListaUtenti(0)) = Sistema.ListaUtenti(utente) Then
                            UTA = utente
                            Exit For
                        End If
                    Next
                End If
                If riga("uta") <> UTA Then riga("NN") = True
                ' eli is only enforced when the column exists; a differing value is overwritten
                ' with Eli and the row is flagged, so changing Eli forces every row to be saved
                ' again.
                If Tabella.TabellaDati.Columns.Contains("eli") Then
                    If riga("eli") <> Eli Then
                        riga("eli") = Eli
                        riga("NN") = True
                    End If
                End If


                ' Everything from here to the end of the loop body runs only for flagged rows, in
                ' the order check, counters, scripts, write, states, triggers.
                If riga("NN") = True Then 'Salva
                    Tabella.DatiModificati = True
                    'Verifica ID
                    If riga("gguidp") = "" Then
                        riga("gguidp") = GGUIDP
                    End If


                    'Verifica utente
                    If riga("tap") <> TAP Then
                        riga("tap") = TAP
                    End If
                    If riga("uta") <> UTA Then
                        riga("uta") = UTA
                    End If

                    If riga("dsc") <> "" Then
                        'Un prodotto modificato deve essere aggiornato subito in AA
                        DocumentiOUT.Add(riga)
                    End If


                    'Controllo se bisogna aggiornare il Contatore
                    If Sistema.Cloud = False Then
                        ' A row counts as new when gguid is empty or exactly 6 characters long;
                        ' the same test sets NuovoDocumento and guards the cloud branch, so all
                        ' three must change together.
                        If riga("gguid") = "" Or Len(riga("gguid")) = 6 Then
                            For Each cmp As String In Tabella.Contatori
                                'Lo Incremento solo me sono nuovo
                                If riga(cmp) = "" And Tabella.ElencoCampi(cmp).Parametri.ContainsKey("gcounter") Then
                                    ' The gcounter parameter of the field holds the gguid of the
                                    ' so_counters record; valoreNC starts at 0 and is the number
                                    ' later written to countervalue.
                                    Dim gguidcontatore As String = Tabella.ElencoCampi(cmp).Parametri.Item("gcounter").ToString
                                    Dim valoreNC As Single = 0
                                    riga(cmp) = ValoreNuovoContatore(Sistema, gguidcontatore, valoreNC, False)
                                    ' The counter record is updated right after each value is
                                    ' taken, with tid from NTID and the user name passed through
                                    ' CONVAP.
                                    Dim sqlcounter As String = "UPDATE so_counters SET tid=" & NT.NTID() & ","
                                    sqlcounter &= "ut='" & NT.CONVAP(Sistema.NomeUtente) & "',"
                                    sqlcounter &= "[countervalue]=" & valoreNC.ToString & " WHERE gguid='" & NT.CONVAP(gguidcontatore) & "'"
                                    If Not Sistema.EseguiSQL(sqlcounter, errore, "128", False) Then Return False
                                    ' "-40" scripts, compiled and LUA, run after each counter
                                    ' assignment with the row as it stands; any failure here
                                    ' aborts the whole save.
                                    If Sistema.IndiceScript.ContainsKey(Tabella.NomeTabella & "-40") Then
                                        If Sistema.IndiceScript(Tabella.NomeTabella & "-40").Execute(FM, NT, DB, Tabella, riga, errore) = False Then Return False
                                    End If
                                    If Sistema.IndiceScriptLUA.ContainsKey(Tabella.NomeTabella & "-40") Then
                                        For Each _Script As CLUA.CScriptLUA In Sistema.IndiceScriptLUA(Tabella.NomeTabella & "-40")
                                            ' The tableview and datarow globals are set right
                                            ' before each run so the script sees this table and
                                            ' the current row.
                                            CType(_Script.Script.Globals("tableview"), CLUA.TableView).Tabella = Tabella
                                            CType(_Script.Script.Globals("datarow"), CLUA.DataRow).Riga = riga
                                            If MMain.LUA.Esegui(_Script, errore, True) = False Then Return False
                                        Next
                                    End If
                                End If
                            Next
                        End If
                    Else
                        'devo salvare l'incremento per il modo mobile solo alla fine del salvataggio all'interno dei dati in LL
                        'anche se il valore del contatore sul progressivo dovesse variare
                        'quindi salvo il valore della LL su una lista1
                        'preparo dei dati e riempio una lista2
                        Dim contatoriincremento As New List(Of Object())
                        'Controllo se bisogna aggiornare il Contatore
                        If riga("gguid") = "" Or Len(riga("gguid")) = 6 Then
                            ' In cloud mode each empty counter field is first described by a
                            ' dictionary holding the counter gguid, the field name and, when
                            ' cmpsync names a field the table has, that field as campodata.
                            Dim datipercontatore As New List(Of Dictionary(Of String, Object))
                            For Each cmp As String In Tabella.Contatori
                                'Lo Incremento solo se sono nuovo
                                If riga(cmp) = "" And Tabella.ElencoCampi(cmp).Parametri.ContainsKey("gcounter") Then
                                    Dim datoperContatore As New Dictionary(Of String, Object)
                                    datoperContatore.Add("gguid", Tabella.ElencoCampi(cmp).Parametri.Item("gcounter").ToString)
                                    datoperContatore.Add("campo", cmp)
                                    If Tabella.ElencoCampi(cmp).Parametri.ContainsKey("cmpsync") Then
                                        Dim nomecampo As String = Tabella.ElencoCampi(cmp).Parametri("cmpsync").ToString
                                        If Tabella.ElencoCampi.ContainsKey(nomecampo) Then
                                            datoperContatore.Add("campodata", nomecampo)
                                        End If
                                    End If
                                    datipercontatore.Add(datoperContatore)
                                End If
                            Next
                            ' The warning covers the whole fetch and is replaced by
                            ' VisualizzaNormale afterwards; both steps are skipped when FM is
                            ' Nothing.
                            If datipercontatore.Count > 0 Then
                                'per i contatori con sync dei documenti devo avvisare che stiamo incrementando con sync
                                If Not IsNothing(MMain.FM) Then MMain.FM.VisualizzaWarning(NT.TR("DOWNCOUNTER"))
                                Dim sincro As New CSincro()
                                For Each datoperContatore In datipercontatore
                                    ' A Nothing result only shows a warning: the field stays empty
                                    ' and the save goes on.
                                    Dim datoContatore As Dictionary(Of String, Object) = sincro.RecuperaValoreContatore(NT.AccountMCP.Item(NT.AccountAttuale), Sistema, datoperContatore.Item("gguid"), errore)
                                    If IsNothing(datoContatore) Then
                                        If Not IsNothing(MMain.FM) Then MMain.FM.VisualizzaWarning(errore.MessaggioErrore)
                                    Else
                                        ' The fetched numero and data are kept in
                                        ' contatoriincremento so so_counters is updated only after
                                        ' all fields of this row are filled.
                                        riga(datoperContatore.Item("campo")) = datoContatore.Item("valore").ToString
                                        'creo questa lista da inserire in lista1
                                        contatoriincremento.Add(New Object() {datoperContatore.Item("gguid"), datoContatore.Item("numero"), datoContatore.Item("data")})
                                        ' NumToTid turns the counter's date into the value stored
                                        ' in the campodata field.
                                        If datoperContatore.ContainsKey("campodata") Then riga(datoperContatore.Item("campodata")) = NT.NumToTid(datoContatore.Item("data"), False)
                                        If Sistema.IndiceScript.ContainsKey(Tabella.NomeTabella & "-40") Then
                                            ' Unlike the local branch, a "-40" compiled script
                                            ' failure here only shows an error and the save
                                            ' continues, and no LUA "-40" scripts run.
                                            If Sistema.IndiceScript(Tabella.NomeTabella & "-40").Execute(FM, NT, DB, Tabella, riga, errore) = False Then
                                                MMain.FM.VisualizzaErrore(errore.MessaggioErrore)
                                            End If
                                        End If
                                    End If
                                Next
                                If Not IsNothing(MMain.FM) Then MMain.FM.VisualizzaNormale()
                            End If
                        End If
                        ' One UPDATE per fetched counter, storing numero as countervalue; for rows
                        ' that are not new the list is empty and nothing runs.
                        For Each contatoreincremento In contatoriincremento
                            Dim sqlcounter As String = "UPDATE so_counters SET tid=" & NT.NTID() & ","
                            sqlcounter &= "ut='" & NT.CONVAP(Sistema.NomeUtente) & "',"
                            sqlcounter &= "[countervalue]=" & contatoreincremento(1).ToString & " WHERE gguid='" & NT.CONVAP(contatoreincremento(0).ToString) & "'"

                            If Not Sistema.EseguiSQL(sqlcounter, errore, "123", False) Then Return False
                        Next
                    End If
                    'Sbianco le date di stato
                    If Tabella.CampiStati.Count > 0 And riga("gguid") <> "" And Len(riga("gguid")) <> 6 Then
                        For Each cmp As String In Tabella.CampiStati.Keys
                            Dim campostato As CCampoControllo = Tabella.CampiStati(cmp)
                            If riga("dat_" & cmp) <> "" Then
                                Dim jDATI As JObject = JsonConvert.DeserializeObject(Of JObject)(riga("dat_" & cmp))
                                If jDATI("E").ToObject(Of Integer) = 1 Then
                                    If MuoviStatiDocumento(Sistema, Tabella.NomeTabella, riga("gguid"), jDATI("M"), True, errore) = False Then Return False
                                End If
                            End If
                        Next
                    End If
                    ' "-17" scripts run just before the write and may change the row; a compiled
                    ' script failure aborts, a LUA failure only shows an error.
                    If Sistema.IndiceScript.ContainsKey(Tabella.NomeTabella & "-17") Then
                        'Modifica riga
                        If Sistema.IndiceScript(Tabella.NomeTabella & "-17").Execute(FM, NT, DB, Tabella, riga, errore) = False Then Return False
                    End If
                    If Sistema.IndiceScriptLUA.ContainsKey(Tabella.NomeTabella & "-17") Then
                        For Each _Script As CLUA.CScriptLUA In Sistema.IndiceScriptLUA(Tabella.NomeTabella & "-17")
                            CType(_Script.Script.Globals("tableview"), CLUA.TableView).Tabella = Tabella
                            CType(_Script.Script.Globals("datarow"), CLUA.DataRow).Riga = riga
                            If MMain.LUA.Esegui(_Script, errore, True) = False Then
                                MMain.FM.VisualizzaErrore(errore.MessaggioErrore)
                            End If
                        Next
                    End If

                    ' Decided before SalvaDatiRiga runs, using the gguid as it is at that moment.
                    Dim NuovoDocumento As Boolean = False
                    'Carico i dati
                    If riga("gguid") = "" Or Len(riga("gguid")) = 6 Then
                        NuovoDocumento = True
                    End If
                    If Not DB.SalvaDatiRiga(Tabella.NomeTabella, riga, Sistema, errore, Tabella, False) Then Return False

                    ' Only existing rows update reminders; ModificaAnagrafica is handed over here
                    ' and read near the end.
                    If NuovoDocumento = False Then
                        If Not DB.AggiornaPromemoriaTabella(Sistema, Tabella, riga, ModificaAnagrafica, errore) Then Return False
                    End If
                    ' "-18" scripts run after the row is written; a failure of either kind aborts
                    ' the save.
                    If Sistema.IndiceScript.ContainsKey(Tabella.NomeTabella & "-18") Then
                        'Salvato
                        If Sistema.IndiceScript(Tabella.NomeTabella & "-18").Execute(FM, NT, DB, Tabella, riga, errore) = False Then Return False
                    End If
                    If Sistema.IndiceScriptLUA.ContainsKey(Tabella.NomeTabella & "-18") Then
                        For Each _Script As CLUA.CScriptLUA In Sistema.IndiceScriptLUA(Tabella.NomeTabella & "-18")
                            CType(_Script.Script.Globals("tableview"), CLUA.TableView).Tabella = Tabella
                            CType(_Script.Script.Globals("datarow"), CLUA.DataRow).Riga = riga
                            If MMain.LUA.Esegui(_Script, errore, True) = False Then Return False
                        Next
                    End If

                    'Movimento di stato
                    If Tabella.CampiStati.Count > 0 Then
                        ' EstraiMovimentazione derives a movement from the field's current value;
                        ' when there is one it is applied with False and stored as
                        ' {"E":1,"M":movement} in dat_ plus the field name, which the step above
                        ' reads on the next save.
                        For Each cmp As String In Tabella.CampiStati.Keys
                            Dim nuovomov As JArray = EstraiMovimentazione(Tabella.CampiStati(cmp), riga(Tabella.CampiStati(cmp).NomeCampo))
                            If Not IsNothing(nuovomov) Then
                                If MuoviStatiDocumento(Sistema, Tabella.NomeTabella, riga("gguid"), EstraiMovimentazione(Tabella.CampiStati(cmp), riga(Tabella.CampiStati(cmp).NomeCampo)), False, errore) = False Then Return False
                                Dim dati As New Dictionary(Of String, Object)
                                dati.Add("E", 1)
                                dati.Add("M", nuovomov)

                                riga("dat_" & Tabella.CampiStati(cmp).NomeCampo) = JsonConvert.SerializeObject(dati)

                                ' The direct UPDATE is needed because the row was already written
                                ' by SalvaDatiRiga before dat_ was set.
                                If Sistema.EseguiSQL("UPDATE " & Tabella.NomeTabella & " SET dat_" & Tabella.CampiStati(cmp).NomeCampo & "='" & NT.CONVAP(riga("dat_" & Tabella.CampiStati(cmp).NomeCampo)) & "' WHERE gguid='" & NT.CONVAP(riga("gguid")) & "'", errore, "122", False) = False Then Return False
                            End If
                        Next

                    End If

                    'Controllo se i trigger scatterebbero, e nel caso li esegue
                    Dim Esegui As Boolean = True
                    ' Conditions of a trigger are combined with AND: the first failing one clears
                    ' Esegui and stops the check, while a trigger with an empty cond list always
                    ' fires.
                    For Each Trigger As JObject In Tabella.TriggerScrittura
                        Esegui = True

                        If Trigger("cond").Count > 0 Then
                            For Each cond As JObject In Trigger("cond")
                                ' Codes 1, 2 and 9 compare the field's text from
                                ' ConvertiValoreRigaInStringa with V1; the other codes compare the
                                ' raw value with V1 or V2 converted by CONVI; an unknown code
                                ' never blocks the trigger.
                                Select Case CInt(cond("CO"))
                                    Case 1  'UGUALE
                                        If DB.ConvertiValoreRigaInStringa(Sistema, Tabella.TabellaDati.Columns(NT.NPAR(cond("C").ToString)), riga(NT.NPAR(cond("C").ToString)), True) <> cond("V1").ToString Then
                                            Esegui = False
                                            Exit For
                                        End If
                                    Case 2  'DIVERSO
                                        If DB.ConvertiValoreRigaInStringa(Sistema, Tabella.TabellaDati.Columns(NT.NPAR(cond("C").ToString)), riga(NT.NPAR(cond("C").ToString)), True) = cond("V1").ToString Then
                                            Esegui = False
                                            Exit For
                                        End If
                                    Case 3  'MAGGIORE
                                        If Not riga(NT.NPAR(cond("C").ToString)) < NT.CONVI(cond("V1").ToString) Then
                                            Esegui = False
                                            Exit For
                                        End If
                                    Case 4  'MAGGIORE O UGUALE
                                        If Not riga(NT.NPAR(cond("C").ToString)) <= NT.CONVI(cond("V1").ToString) Then
                                            Esegui = False
                                            Exit For
                                        End If
                                    Case 5  'MINORE
                                        If Not riga(NT.NPAR(cond("C").ToString)) > NT.CONVI(cond("V1").ToString) Then
                                            Esegui = False
                                            Exit For
                                        End If
                                    Case 6  'MINORE O UGUALE
                                        If Not riga(NT.NPAR(cond("C").ToString)) >= NT.CONVI(cond("V1").ToString) Then
                                            Esegui = False
                                            Exit For
                                        End If
                                    Case 7  'TRA
                                        ' Both bounds are exclusive: with V1=10 and V2=20 a value
                                        ' of 15 lets the trigger run, while 10 or 20 stops it.
                                        If riga(NT.NPAR(cond("C").ToString)) <= NT.CONVI(cond("V1").ToString) Or
                                            riga(NT.NPAR(cond("C").ToString)) >= NT.CONVI(cond("V2").ToString) Then
                                            Esegui = False
                                            Exit For
                                        End If
                                    Case 8  'NON TRA
                                        ' Reverse of the previous case: with V1=10 and V2=20 a
                                        ' value of 15 stops the trigger, while 10 or 25 lets it
                                        ' run.
                                        If riga(NT.NPAR(cond("C").ToString)) > NT.CONVI(cond("V1").ToString) And riga(NT.NPAR(cond("C").ToString)) < NT.CONVI(cond("V2").ToString) Then
                                            Esegui = False
                                            Exit For
                                        End If
                                    Case 9  'CONTIENE 1+2+4
                                        If Not DB.ConvertiValoreRigaInStringa(Sistema, Tabella.TabellaDati.Columns(NT.NPAR(cond("C").ToString)), riga(NT.NPAR(cond("C").ToString)), True).Contains(cond("V1").ToString) Then
                                            Esegui = False
                                            Exit For
                                        End If
                                End Select
                            Next
                        End If

                        If Esegui Then
                            ' Placeholders found by EstraiListaCondizioni that start with [ and
                            ' name a column take the row's value via PreparaCampoXSQL; those
                            ' starting with { use the current value of the matching Dettaglio
                            ' field; any other placeholder is left as written.
                            Dim Sql As String = Trigger("sql").ToString
                            Dim Condizioni As List(Of String) = NT.EstraiListaCondizioni(Trigger("sql"))
                            For Each C As String In Condizioni
                                Dim Campo As String = NT.NPAR(C)
                                If Mid(C, 1, 1) = "[" AndAlso Tabella.TabellaDati.Columns.Contains(Campo) Then 'Cmp Testata
                                    Sql = Replace(Sql, C, PreparaCampoXSQL(Tabella.TabellaDati.Columns(Campo), riga(Campo)))
                                End If
                                If Mid(C, 1, 1) = "{" And Not IsNothing(Tabella.Dettaglio) Then 'Cmp Dettaglio
                                    If Tabella.Dettaglio.ElencoCampi.ContainsKey(Campo) Then
                                        Sql = Replace(Sql, C, PreparaCampoXSQL(Tabella.Dettaglio.ElencoCampi(Campo).TipoCampo, Sistema.TipoDB, Tabella.Dettaglio.ElencoCampi(Campo).ValoreCampo(False)))
                                    End If
                                End If
                            Next
                            ' Fixed tokens are replaced after the field placeholders: *NUSER* with
                            ' the quoted user name, *NTID* with NTID, *LANG* with the language.
                            Sql = Replace(Sql, "*NUSER*", NT.CONVAP(Sistema.NomeUtente))
                            Sql = Replace(Sql, "*NTID*", NT.NTID.ToString)
                            Sql = Replace(Sql, "*LANG*", NT.Lingua)
                            ' A failing trigger statement aborts the save, though rows and
                            ' triggers already processed stay written.
                            If Sistema.EseguiSQL(Sql, errore, "121", False) = False Then Return False
                        End If
                    Next
                End If
            Next

            'File Allegati
            For Each idtf As String In Tabella.ElencoTEMPFile.Keys
                ' Pending file operations run only after the row loop; an inserted image also
                ' stores its thumbnail, while a deleted image with a known row only sets its
                ' thumb_ column to NULL.
                Dim TF As CTEMPFile = Tabella.ElencoTEMPFile(idtf)
                If TF.Operazione = CTEMPFile.TipoOperazione.Inserimento Then
                    'Inserimento
                    If TF.Tipo = CTEMPFile.TipoFile.Immagine AndAlso Not IsNothing(TF.Thumb) Then
                        'Devo aggiornare anche il Thumb
                        Dim rigathumb As String = ""
                        ' The owning row is the first whose field JSON has gguidfile equal to
                        ' GGUIDRif; with no match the thumbnail is not stored but the file itself
                        ' is still inserted.
                        For Each rigatabella As DataRow In Tabella.TabellaDati.Rows
                            If rigatabella(TF.NomeCampo) <> "" Then
                                Dim ValoreCampo As Dictionary(Of String, Object) = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(rigatabella(TF.NomeCampo))
                                If ValoreCampo("gguidfile").ToString = TF.GGUIDRif Then
                                    rigathumb = rigatabella("gguid")
                                    Exit For
                                End If
                            End If
                        Next
                        If rigathumb <> "" Then
                            If Sistema.SalvaFile("UPDATE " & Tabella.NomeTabella & " SET thumb_" & TF.NomeCampo & "=@f WHERE gguid='" & NT.CONVAP(rigathumb) & "'", CTEMPFile.TipoFile.Immagine, TF.Thumb, rigathumb, True, errore) = False Then Return False
                        End If
                    End If

                    ' Every inserted file is written through InserisciFile with the current NTID,
                    ' whatever its type.
                    If InserisciFile(Sistema, TF.NomeTabella, TF.GGUIDRif, TF.NomeFileIniziale, TF.File, TF.Tipo, NT.NTID(), errore) = False Then Return False
                ElseIf TF.Operazione = CTEMPFile.TipoOperazione.Eliminazione Then
                    'Cancellazione file
                    If TF.Tipo = CTEMPFile.TipoFile.Immagine And TF.GGUIDRiga <> "" Then
                        'Elimino il Thumb
                        If Sistema.EseguiSQL("UPDATE " & Tabella.NomeTabella & " SET thumb_" & TF.NomeCampo & "=NULL WHERE gguid='" & NT.CONVAP(TF.GGUIDRiga) & "'", errore, "125", False) = False Then Return False
                    End If
                End If

            Next
            ' Cleared only after all file operations succeed; an earlier failure returns with the
            ' list intact.
            Tabella.ElencoTEMPFile.Clear()

            ' Filled by AggiornaQtaRigheDocumentoInSospeso with the names FM is asked to refresh
            ' through ForzaAggiornaAnagrafica.
            Dim ListaagiornamentoPromemoria As New List(Of String)

            'Aggiorno le qta evase-impegnate
            'Eseguo al termine tutte le operazioni
            DB.DocumentiInSospesoDaControllare.Clear()
            ' DocumentiInSospesoDaControllare is emptied just before this update and checked by
            ' ControllaDocumentiInSospeso only after the deletions below.
            If DocumentiOUT.Count > 0 Then
                If Not AggiornaQtaRigheDocumentoInSospeso(Sistema, DocumentiOUT, ListaagiornamentoPromemoria, errore) Then Return False
            End If
            'Aggiorno le anagrafiche indicate nella lista

            If IsNothing(MMain.FM) = False Then
                For Each tabc As String In ListaagiornamentoPromemoria
                    MMain.FM.ForzaAggiornaAnagrafica(tabc, errore)
                Next
            End If

            ' Definitive removal runs "-22" LUA scripts, EliminaDefinitivamente, then "-23"
            ' scripts; a "-22" failure aborts, a "-23" failure only shows an error. Scripts come
            ' from MMain.NT.Sistema, not the Sistema argument, and rows already in Deleted state
            ' are skipped.
            If EliminazioneDefinitiva Then
                For Each riga As DataRow In Tabella.RigheEliminate
                    If riga.RowState <> DataRowState.Deleted Then
                        If MMain.NT.Sistema.IndiceScriptLUA.ContainsKey(Tabella.NomeTabella & "-22") Then
                            For Each _Script As CLUA.CScriptLUA In MMain.NT.Sistema.IndiceScriptLUA(Tabella.NomeTabella & "-22")
                                CType(_Script.Script.Globals("tableview"), CLUA.TableView).Tabella = Tabella
                                CType(_Script.Script.Globals("datarow"), CLUA.DataRow).Riga = riga
                                If MMain.LUA.Esegui(_Script, errore, True) = False Then Return False
                            Next
                        End If

                        If EliminaDefinitivamente(Sistema, Tabella.NomeTabella, riga("gguid"), errore) = False Then Return False
                        If MMain.NT.Sistema.IndiceScriptLUA.ContainsKey(Tabella.NomeTabella & "-23") Then
                            For Each _Script As CLUA.CScriptLUA In MMain.NT.Sistema.IndiceScriptLUA(Tabella.NomeTabella & "-23")
                                CType(_Script.Script.Globals("tableview"), CLUA.TableView).Tabella = Tabella
                                CType(_Script.Script.Globals("datarow"), CLUA.DataRow).Riga = riga
                                If MMain.LUA.Esegui(_Script, errore, True) = False Then '23 non ha bisogno di stare in sospeso
                                    MMain.FM.VisualizzaErrore(errore.MessaggioErrore)
                                End If
                            Next
                        End If
                    End If
                Next
            Else
                ' Otherwise each deleted row that is not in Deleted state is sent to the bin
                ' through EliminaPerCestino; RigheEliminate itself is not cleared here.
                For Each riga As DataRow In Tabella.RigheEliminate
                    If riga.RowState <> DataRowState.Deleted Then
                        If EliminaPerCestino(Sistema, Tabella.NomeTabella, riga("gguid"), errore) = False Then Return False
                    End If
                Next
            End If
            ' Runs last so it sees both the saved rows and the deletions.
            If ControllaDocumentiInSospeso(Sistema, errore) = False Then Return False

            ' ModificaAnagrafica starts False in this function and reaches here only after being
            ' passed to AggiornaPromemoriaTabella; the notification refresh also needs FM.
            If ModificaAnagrafica Then
                If Not IsNothing(MMain.FM) Then
                    If MMain.FM.CNotifiche1.Aggiorna(errore) = False Then Return False
                End If
            End If


            'Metto le info corrette che ho modificato i dati
            Tabella.MODATT = False
            ' MODATT is reset and CreaCopiaTabella called only when every earlier step succeeded;
            ' a failed save leaves both untouched.
            Tabella.CreaCopiaTabella()

        Catch ex As Exception
            ' Any exception, such as malformed JSON in a dat_ or file field or a missing column,
            ' becomes E036 with the exception message, and work already done stays in place.
            errore.CodiceErrore = "E036"
            errore.MessaggioErrore = ex.Message
            Return False
        End Try


        Return True
    End Function
End Class
