Imports DevExpress.XtraEditors
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports NCalc
Imports System.IO
Imports System.Linq
Imports DevExpress.XtraGrid.Views.Base


Partial Friend Class CDati

    Public Function CaricaDettaglio(Sistema As CSistema, Dettaglio As IDettaglio, RigaRecord As DataRow, ByRef errore As CPocketSell.CErrore) As Boolean
        ' The error is cleared first so that a code from an earlier call does not remain.
        errore.Reset()

        'imposto flag (ricalcolato ad ogni cambio record
        Dim ANT_UTI = "0"

        'Resetto i controlli del dettaglio
        Dim VCG = IsNothing(Dettaglio.TabellaDB)
        Dim CD As Boolean
        ' An empty GGUID means a new card. RigaRecord is not read in this branch.
        If Dettaglio.GGUID = "" Then

            'setto etichetta
            If Dettaglio.TabellaDB.EtichettaNuovo <> "" Then
                ' The table's own new-card label takes precedence over the translated default.
                Dettaglio.Etichetta = Dettaglio.TabellaDB.EtichettaNuovo
            Else
                Dettaglio.Etichetta = MMain.NT.TR("NEWCARD")
            End If

            'imposto nel dettaglio
            If Not IsNothing(Dettaglio.VoceMenu) Then Dettaglio.VoceMenu.Text = Dettaglio.Etichetta


            'Se il dettaglio è a uta allora lo imposto con valore iniziale quello dell' uta
            If Not IsNothing(Dettaglio.ControlloUTA) Then
                ' A new card starts from the UTA control's initial value.
                Dettaglio.ControlloUTA.ImpostaValoreIniziale()
            End If

            CD = True
        Else
            ' ANT_UTI records the stage reached. It is used only to build the error code in the
            ' catch.
            ANT_UTI = "1"
            Try

                'blocco modifica attributo
                Dettaglio.BLOCCAMODATT = True

                'copio l'elenco delle chiavi
                Dim ELE_V As New List(Of String)(Dettaglio.ElencoCampi.Keys)

                'scorro spazi campi
                For Each CMP In ELE_V

                    'prendo riferimento alla classe campocontrollo
                    Dim CC = Dettaglio.ElencoCampi(CMP)

                    'verifico che non sia un separatore (non deve essere aggiornato)
                    If CC.TipoCampo = TipoCampo.Separatore Or CC.TipoCampo = TipoCampo.Pulsante Then
                        Continue For
                    End If

                    'verifico che sia un campo immagine o file per copiare o meno il campo GGUIDfile
                    If CC.TipoCampo = TipoCampo.Immagine Or CC.TipoCampo = TipoCampo.Firma Then

                        'imposto il nuovo valore del campo
                        CC.ValoreCampo(False) = ControllaNull(CC.TipoCampo, RigaRecord(CC.NomeCampo))
                        CC.ValoreCampoOLD = CC.ValoreCampo(False)

                        'se il controllo è collegato mostro i dati
                        If Not IsNothing(CC.Controllo) Then

                            'aggiorno il controllo
                            CC.Controllo.ValoreCampo(True) = CC.ValoreCampo(False)

                            'controllo se json o meno
                            If CC.ValoreCampo(False) <> "" Then

                                'deserializzo
                                Dim DATI_JSON = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(CC.ValoreCampo(False))

                                'carico immagine file
                                Dim BITM = RecuperaFile(Sistema, Dettaglio.TabellaDB.NomeTabella, DATI_JSON("gguidfile").ToString)

                                'se immagine in versione più pesante, copio l'immagine semplice
                                If IsNothing(BITM) Then
                                    If Not IsDBNull(RigaRecord("thumb_" & CC.NomeCampo)) Then
                                        Dim IMG_BYT = DirectCast(RigaRecord("thumb_" & CC.NomeCampo), Byte())
                                        Dim IMG_STM As New IO.MemoryStream(IMG_BYT)
                                        Try
                                            Dim IMG As Image = New Bitmap(IMG_STM)
                                            ' A vertical grid row takes the image directly. Other
                                            ' controls are cast by field type.
                                            If TypeOf CC.Controllo Is CRigaVerticale Then
                                                DirectCast(CC.Controllo, CRigaVerticale).Immagine = IMG
                                            Else
                                                If CC.TipoCampo = TipoCampo.Immagine Then
                                                    DirectCast(CC.Controllo, CImmagine).TextEdit1.Image = IMG
                                                End If
                                                If CC.TipoCampo = TipoCampo.Firma Then
                                                    DirectCast(CC.Controllo, CFirma).TextEdit1.Image = IMG
                                                End If
                                            End If

                                        Catch ex As Exception

                                        End Try
                                    End If
                                Else
                                    'normale
                                    Dim IMG_STM As New IO.MemoryStream(BITM)
                                    Dim IMG As Image = New Bitmap(IMG_STM)
                                    If TypeOf CC.Controllo Is CRigaVerticale Then
                                        DirectCast(CC.Controllo, CRigaVerticale).Immagine = IMG
                                    Else
                                        If CC.TipoCampo = TipoCampo.Immagine Then
                                            DirectCast(CC.Controllo, CImmagine).TextEdit1.Image = IMG
                                        End If
                                        If CC.TipoCampo = TipoCampo.Firma Then
                                            DirectCast(CC.Controllo, CFirma).TextEdit1.Image = IMG
                                        End If
                                    End If


                                End If

                            End If


                        End If

                    ElseIf CC.TipoCampo = TipoCampo.File Then

                        'imposto il nuovo valore del campo
                        CC.ValoreCampo(True) = ControllaNull(CC.TipoCampo, RigaRecord(CC.NomeCampo))
                        CC.ValoreCampoOLD = CC.ValoreCampo(False)

                        'se il controlli è collegato mostro i dati
                        If Not IsNothing(CC.Controllo) Then

                            'aggiorno il controllo
                            CC.Controllo.ValoreCampo(True) = CC.ValoreCampo(False)

                            'avendo gia gguidfile posso caricare non mostro nome file
                            If Not IsDBNull(RigaRecord("file_" & CC.NomeCampo)) Then
                                ' The "file_<field>" column holds the file name shown in the
                                ' editor. ElencoCampi must also contain a "file_<field>" entry, or
                                ' the load fails with "E033-1".
                                CType(CC.Controllo, CFile).TextEdit1.Text = RigaRecord("file_" & CC.NomeCampo)
                            End If


                        End If


                        'leggo anche i dati non modificabili del file
                        Dettaglio.ElencoCampi("file_" & CC.NomeCampo).ValoreCampo(False) = ControllaNull(TipoCampo.Testo, RigaRecord("file_" & CC.NomeCampo))
                        Dettaglio.ElencoCampi("file_" & CC.NomeCampo).ValoreCampoOLD = Dettaglio.ElencoCampi("file_" & CC.NomeCampo).ValoreCampo(False)

                    ElseIf CC.TipoCampo = TipoCampo.PosizioneGeografica Then

                        'leggo il valore principale
                        CC.ValoreCampo(True) = ControllaNull(CC.TipoCampo, RigaRecord(CC.NomeCampo))
                        CC.ValoreCampoOLD = CC.ValoreCampo(False)

                        'se il controllo è collegato mostro i dati
                        If Not IsNothing(CC.Controllo) Then
                            'aggiorno il controllo
                            CC.Controllo.ValoreCampo(True) = CC.ValoreCampo(False)
                        End If

                        'leggo anche i dati non modificabili del file
                        Dettaglio.ElencoCampi("dat_" & CC.NomeCampo).ValoreCampo(False) = ControllaNull(TipoCampo.Testo, RigaRecord("dat_" & CC.NomeCampo))
                        ' A geographic position needs the companion fields dat_, lat_ and lng_.
                        ' Latitude and longitude are read as decimal numbers.
                        Dettaglio.ElencoCampi("lat_" & CC.NomeCampo).ValoreCampo(False) = ControllaNull(TipoCampo.NumeroVirgola, RigaRecord("lat_" & CC.NomeCampo))
                        Dettaglio.ElencoCampi("lng_" & CC.NomeCampo).ValoreCampo(False) = ControllaNull(TipoCampo.NumeroVirgola, RigaRecord("lng_" & CC.NomeCampo))

                        Dettaglio.ElencoCampi("dat_" & CC.NomeCampo).ValoreCampoOLD = Dettaglio.ElencoCampi("dat_" & CC.NomeCampo).ValoreCampo(False)
                        Dettaglio.ElencoCampi("lat_" & CC.NomeCampo).ValoreCampoOLD = Dettaglio.ElencoCampi("lat_" & CC.NomeCampo).ValoreCampo(False)
                        Dettaglio.ElencoCampi("lng_" & CC.NomeCampo).ValoreCampoOLD = Dettaglio.ElencoCampi("lng_" & CC.NomeCampo).ValoreCampo(False)
                    ElseIf CC.TipoCampo = TipoCampo.StatoDocumento Then

                        'leggo il valore principale
                        CC.ValoreCampo(True) = ControllaNull(CC.TipoCampo, RigaRecord(CC.NomeCampo))
                        CC.ValoreCampoOLD = CC.ValoreCampo(False)

                        'se il controllo è collegato mostro i dati
                        If Not IsNothing(CC.Controllo) Then

                            'aggiorno il controllo
                            CC.Controllo.ValoreCampo(True) = CC.ValoreCampo(False)

                            'aggiorno la combobox
                            If Not IsDBNull(RigaRecord("dat_" & CC.NomeCampo)) Then
                                ' The shown text comes from the main column, and only when the
                                ' dat_ column is not null.
                                If TypeOf CC.Controllo Is CStatoDocumento Then
                                    DirectCast(CC.Controllo, CStatoDocumento).TextEdit1.Text = RigaRecord(CC.NomeCampo)
                                Else
                                    DirectCast(CC.Controllo, CRigaVerticale).Riga.Properties.Value = RigaRecord(CC.NomeCampo)
                                End If
                            End If

                        End If

                        'leggo anche i dati non modificabili del file
                        Dettaglio.ElencoCampi("dat_" & CC.NomeCampo).ValoreCampo(False) = ControllaNull(TipoCampo.Testo, RigaRecord("dat_" & CC.NomeCampo))
                        Dettaglio.ElencoCampi("dat_" & CC.NomeCampo).ValoreCampoOLD = Dettaglio.ElencoCampi("dat_" & CC.NomeCampo).ValoreCampo(False)

                    ElseIf CC.TipoCampo = TipoCampo.ElencoUtenti Then

                        'leggo il valore principale
                        CC.ValoreCampo(True) = ControllaNull(CC.TipoCampo, RigaRecord(CC.NomeCampo))
                        CC.ValoreCampoOLD = CC.ValoreCampo(False)

                        'se il controllo è collegato mostro i dati
                        If Not IsNothing(CC.Controllo) Then

                            'leggo il valore del controllo e lo metto nella variabile che verrò poi modificata
                            CC.Controllo.ValoreCampo(True) = CC.ValoreCampo(False)
                            ' The control may hand back a different value than the one it was
                            ' given. In that case its value is adopted, while ValoreCampoOLD keeps
                            ' the value read from the record.
                            If CC.Controllo.ValoreCampo(True) <> CC.ValoreCampo(False) Then
                                CC.ValoreCampo(False) = CC.Controllo.ValoreCampo(True)
                                Dettaglio.ElencoCampi(CC.NomeCampo).ValoreCampo(False) = CC.ValoreCampo(False)
                            End If

                        End If

                    Else
                        'imposto il nuovo valore del campo
                        CC.ValoreCampo(True) = ControllaNull(CC.TipoCampo, RigaRecord(CC.NomeCampo))
                        CC.ValoreCampoOLD = CC.ValoreCampo(False)

                        'se il controlli è collegato mostro i dati
                        If Not IsNothing(CC.Controllo) Then

                            'aggiorno il controllo
                            CC.Controllo.ValoreCampo(True) = CC.ValoreCampo(False)

                        End If

                    End If

                Next

                'aggiorno titolo
                ANT_UTI = "2"
                Dettaglio.Etichetta = MMain.DB.CreaTitolo(MMain.NT.Sistema, Dettaglio)
                If Not IsNothing(Dettaglio.VoceMenu) Then Dettaglio.VoceMenu.Text = Dettaglio.Etichetta

                'imposto il gguid
                ANT_UTI = "3"
                Dettaglio.ElencoCampi("gguid").ValoreCampo(False) = Dettaglio.GGUID
                Dettaglio.ElencoCampi("gguid").ValoreCampoOLD = Dettaglio.ElencoCampi("gguid").ValoreCampo(False)

                'al termine imposto anche il campo uta
                ANT_UTI = "4"
                If Not IsNothing(Dettaglio.ControlloUTA) Then
                    ' The row must have a "uta" column. Its value is passed on as it is, DBNull
                    ' included.
                    Dettaglio.ControlloUTA.ValoreCampo = RigaRecord("uta")
                End If

                'scorro spazi campi
                ANT_UTI = "5"
                For Each CMP In ELE_V

                    'verifico che non sia un ok utente
                    'verifico che il campo non sia un elencoutenti, non bisogna mettere il valore originale
                    If Dettaglio.ElencoCampi(CMP).TipoCampo <> TipoCampo.ElencoUtenti Then
                        ' Every field gets its stored value pushed again, now that the title,
                        ' gguid and UTA are set. User-list fields are skipped, so a value adopted
                        ' from the control above is not overwritten.
                        Dettaglio.ElencoCampi(CMP).ValoreCampo(True) = Dettaglio.ElencoCampi(CMP).ValoreCampoOLD
                    End If

                Next

                'carico le tabelle aggiuntive
                ANT_UTI = "6"
                Dim ELE_TA = New List(Of String)(Dettaglio.TabelleAggiuntive.Keys)
                Dim TROVAC = False
                For Each KEY In ELE_TA
                    TROVAC = False
                    ' Only rows whose gguidp is this record's GGUID and whose eli matches are
                    ' read, ordered by ind. Quotes in the GGUID are doubled, so O'X becomes
                    ' 'O''X'. The eli value is inserted as it stands.
                    Dim TA As DataTable = Sistema.Tabella("SELECT * FROM " & Dettaglio.TabelleAggiuntive(KEY).NomeTabella & " WHERE gguidp='" & Replace(Dettaglio.GGUID, "'", "''") & "' AND eli=" & Dettaglio.ElencoCampi("eli").ValoreCampo(False).ToString & " ORDER BY ind")

                    'creo in automatico le colonne base
                    MMain.DB.CreaColonneBase(TA)

                    'verifio se le colonne sono 0 per metter trovato
                    If Dettaglio.TabelleAggiuntive(KEY).VistaGriglia.Columns.Count = 0 Then TROVAC = True

                    ' BeginDataUpdate/EndDataUpdate bracket the source swap, so the view refreshes
                    ' once.
                    Dettaglio.TabelleAggiuntive(KEY).VistaGriglia.BeginDataUpdate()
                    Dettaglio.TabelleAggiuntive(KEY).TabellaDati = TA
                    Dettaglio.TabelleAggiuntive(KEY).VistaGriglia.EndDataUpdate()
                    ' The table is marked unmodified and copied straight after loading, so the
                    ' copy matches the stored rows.
                    Dettaglio.TabelleAggiuntive(KEY).DatiModificati = False
                    Dettaglio.TabelleAggiuntive(KEY).CreaCopiaTabella()

                    'se ho trovato colonne vuote è necessario ricaricare la tabella
                    If TROVAC = True Then
                        Dettaglio.TabelleAggiuntive(KEY).VistaGriglia.Columns.Clear()
                    End If

                Next

                'CARICO RIPARTITORI
                ANT_UTI = "7"
                For Each RI In Dettaglio.Ripartitori
                    TROVAC = False
                    Dim RP As DataTable = Sistema.Tabella("SELECT * FROM " & RI.CTabella1.NomeTabella & " WHERE gguidp='" & Replace(Dettaglio.GGUID, "'", "''") & "' AND eli=" & Dettaglio.ElencoCampi("eli").ValoreCampo(False).ToString & " ORDER BY ind")

                    'creo in automatico le colonne base
                    MMain.DB.CreaColonneBase(RP)

                    'verifio se le colonne sono 0 per metter trovato
                    If RI.CTabella1.VistaGriglia.Columns.Count = 0 Then TROVAC = True

                    RI.CTabella1.VistaGriglia.BeginDataUpdate()
                    RI.CTabella1.TabellaDati = RP
                    RI.CTabella1.VistaGriglia.EndDataUpdate()

                    'rendo visibile il riquadro se è presente qualche record
                    If RP.Rows.Count > 0 Then
                        RI.CTabella1.Visible = True
                        RI.Label1.Visible = False
                    End If

                    RI.CTabella1.DatiModificati = False
                    RI.CTabella1.CreaCopiaTabella()

                    'se ho trovato colonne vuote è necessario ricaricare la tabella
                    If TROVAC = True Then
                        RI.CTabella1.VistaGriglia.Columns.Clear()
                    End If
                Next

                'tolgo stato modificato
                Dettaglio.MODATT = False

                'Imposto gli utenti delle tabelle aggiuntive in modo che tutti abbiano N.N
                ANT_UTI = "6b"
                Dim ELE_TA2 = New List(Of String)(Dettaglio.TabelleAggiuntive.Keys)
                For Each KEY In ELE_TA2
                    ' DataSource must be a DataTable with NN and CC columns. This pass runs after
                    ' MODATT is cleared and after the copies are made.
                    Dim DT As DataTable = Dettaglio.TabelleAggiuntive(KEY).Griglia.DataSource
                    For Each RW As DataRow In DT.Rows
                        ' Deleted rows are skipped because their fields cannot be read or written.
                        If RW.RowState <> DataRowState.Deleted Then
                            RW.Item("NN") = False
                            RW.Item("CC") = 0
                        End If
                    Next
                Next


                'leggo anche le espressioni
                ANT_UTI = "9"
                Dim LEG_ESP As Boolean = True
                ' Setting the SEXP parameter to 1 turns off reading saved expressions.
                If Dettaglio.TabellaDB.Parametri.ContainsKey("SEXP") AndAlso Dettaglio.TabellaDB.Parametri("SEXP") = 1 Then LEG_ESP = False
                If MMain.NT.CheckStringDBNull(RigaRecord("exp")) <> "" And LEG_ESP Then
                    Dim ES_JS = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(RigaRecord("exp"))
                    ' This lookup matches TabellaDB.NomeTabella exactly, with case. If the key is
                    ' missing it throws, and the load fails with "E033-9". The loop below matches
                    ' names without case.
                    Dim SMT_TAB As String = JsonConvert.SerializeObject(CType(ES_JS(Dettaglio.TabellaDB.NomeTabella), JArray))
                    ' A mismatch only warns and sets EspressioniDiverse. The saved expressions are
                    ' still loaded below.
                    If SMT_TAB <> Dettaglio.TabellaDB.StringaEspressioni Then
                        MMain.FM.VisualizzaWarning(MMain.NT.TR("EXPRESSIONDIFFERENT") & " " & Dettaglio.NomeTabella)
                        Dettaglio.EspressioniDiverse = True
                    End If
                    For Each KE In ES_JS.Keys
                        If LCase(KE) = LCase(Dettaglio.NomeTabella) Then
                            ' Tabella padre
                            Dettaglio.Espressioni.Clear()
                            For Each Riga In ES_JS(KE)
                                Dettaglio.Espressioni.Add(Riga)
                            Next
                        End If

                        ' Tabelle figlie
                        If ELE_TA2.Contains(LCase(KE)) Then
                            Dettaglio.TabelleAggiuntive(LCase(KE)).Espressioni.Clear()
                            For Each Riga In ES_JS(KE)
                                Dettaglio.TabelleAggiuntive(LCase(KE)).Espressioni.Add(Riga)
                            Next
                        End If
                    Next
                End If

                'forzo il ricalcolo dei documenti
                ANT_UTI = "10"
                ' Clearing DatiCaricati makes the pending documents load again for this record.
                If Not IsNothing(Dettaglio.DocumentiInSospeso) Then Dettaglio.DocumentiInSospeso.DatiCaricati = False

                ' Superusers see the GGUID appended to the label. The menu entry keeps the label
                ' without it.
                If MMain.NT.SuperU = True Then Dettaglio.Etichetta = Dettaglio.Etichetta & " (" & Dettaglio.GGUID & ")"
                Dettaglio.BLOCCAMODATT = False

                'carico tab custom
                For Each PNL In Dettaglio.ListaPannelli
                    Dim CT As New CZenrerex.CDetail
                    CT.Dettaglio = Dettaglio
                    PNL.Detail = CT
                    Dim CE As New CZenrerex.CError
                    ' A failing panel does not stop the loop or make the function return False.
                    ' Only errore is written.
                    If Not PNL.Load(CE) Then
                        errore.CodiceErrore = "P-EX-SAVE"
                        errore.MessaggioErrore = CE.Message
                    End If
                Next


                ANT_UTI = "11"

            Catch ex As Exception
                'gestione errore caricamento dettaglio
                errore.CodiceErrore = "E033-" & ANT_UTI
                errore.MessaggioErrore = ex.Message
                Return False
            End Try
            CD = True
        End If

        ' True for both a new and a loaded card. False is returned only from the catch.
        Return CD

    End Function


End Class
