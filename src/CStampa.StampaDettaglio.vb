' Copies the data of an open detail form into print tables and then renders it as a print or as a
' label. Stampa looks up the print definition by gguid and prepares every print table it will need
' through CreaTabellaStampa. It then writes the detail's own record, with fields in batched
' UPDATEs and images as binary thumbnails. Next it copies the grids, the splitter tables, the
' aggregated extraction tables and the SQL-defined tables, all under the same parent gguid, and
' hands that gguid to GeneraStampa or GeneraEtichetta. The preparation phase must run before any
' data is written, because ListaTabelleCreate gates the later copies. When a helper returns False
' the call returns Nothing and leaves that helper's message in errore.
Imports System.Data.OleDb
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

Partial Friend Class CStampa

    ''' <summary>
    ''' Returns the filled TextControl, or Nothing when the print is not found, a helper fails or an
    ''' exception is caught. errore is reset on entry, so after a Nothing it describes only this
    ''' call. ParametriStampa and TestStampa are not read here but passed to the renderer, and
    ''' NumeriPagina only reaches GeneraStampa.
    ''' </summary>
    Public Function Stampa(Sistema As CSistema, GGUIDStampa As String, Dettaglio As IDettaglio, ByRef ParametriStampa As Dictionary(Of String, Object), TestStampa As Boolean, ByRef errore As CPocketSell.CErrore, Optional NumeriPagina As Boolean = True) As TXTextControl.TextControl
        SistemaLocale = Sistema
        ' TX starts as the shared final control of the main form and is cleared here; on success
        ' it is replaced by whatever the chosen renderer returns.
        Dim TX As TXTextControl.TextControl = MMain.FM.TFinale
        TX.ResetContents()
        errore.Reset()
        Try

            'Carico le valute
            CaricaValute(Sistema)

            Dim TStampe As DataTable

            ' Only prints with eli = 0 are considered, and single quotes in the gguid are doubled
            ' so the value stays inside the literal.
            TStampe = Sistema.Tabella("SELECT * FROM so_prints WHERE eli =0 and gguid='" & Replace(GGUIDStampa, "'", "''") & "'")

            ' Only the message is set on this path, not CodiceErrore.
            If TStampe.Rows.Count = 0 Then
                errore.MessaggioErrore = "Impossibile trovare la stampa richiesta!"
                Return Nothing
            End If

            ' The printwindows column holds the print layout as JSON; its keys stringhesql and
            ' larghezzapaginae are read near the end of the method.
            Dim JStampe As Dictionary(Of String, Object) = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(TStampe.Rows(0).Item("printwindows"))

            ' ListaTabelleCreate holds the lower-cased names of tables already prepared, so each
            ' table is created once. ListaTabelleCopiate holds the names whose rows were already
            ' copied, so a table shared by a grid and a splitter is filled once.
            Dim ListaTabelleCreate As New List(Of String)
            Dim ListaTabelleCopiate As New List(Of String)

            If CreaTabellaStampa(Sistema, Dettaglio.NomeTabella, errore) = False Then
                Return Nothing
            Else
                ' Names are stored lower-cased, and the later copy checks look them up through
                ' LCase.
                ListaTabelleCreate.Add(LCase(Dettaglio.NomeTabella))
            End If

            ' The keys are copied into a list, and the same list drives the grid copy further
            ' down.
            Dim ListaDettagli As List(Of String) = New List(Of String)(Dettaglio.TabelleAggiuntive.Keys)

            For Each DET As String In ListaDettagli
                ' Closing and posting the editor commits a cell still being edited into the grid's
                ' data, so the last typed value reaches the print.
                Dettaglio.TabelleAggiuntive(DET).VistaGriglia.CloseEditor()
                Dettaglio.TabelleAggiuntive(DET).VistaGriglia.PostEditor()
                If ListaTabelleCreate.Contains(Dettaglio.TabelleAggiuntive(DET).NomeTabella) = False Then

                    If CreaTabellaStampa(Sistema, Dettaglio.TabelleAggiuntive(DET).NomeTabella, errore) = False Then
                        Return Nothing
                    Else
                        ListaTabelleCreate.Add(LCase(Dettaglio.TabelleAggiuntive(DET).NomeTabella))
                    End If

                End If
            Next

            If Dettaglio.TabellaDB.Parametri.ContainsKey("extractions") Then

                ' Each extraction's TO table receives aggregated rows later, so it must exist
                ' before that step.
                For Each A As JObject In Dettaglio.TabellaDB.Parametri("extractions")
                    If ListaTabelleCreate.Contains(A("TO").ToString) = False Then
                        If CreaTabellaStampa(Sistema, A("TO").ToString, errore) = False Then
                            Return Nothing
                        Else
                            ListaTabelleCreate.Add(LCase(A("TO").ToString))
                        End If
                    End If
                Next
            End If

            If Dettaglio.TabellaDB.Parametri.ContainsKey("SPLIT") Then
                For Each AD As JObject In Dettaglio.TabellaDB.Parametri("SPLIT")
                    ' For SPLIT entries the table name is one level down, under TAA inside the DAT
                    ' object.
                    Dim A As JObject = AD("DAT")

                    If ListaTabelleCreate.Contains(A("TAA").ToString) = False Then
                        If CreaTabellaStampa(Sistema, A("TAA").ToString, errore) = False Then
                            Return Nothing
                        Else
                            ListaTabelleCreate.Add(LCase(A("TAA").ToString))
                        End If
                    End If
                Next
            End If

            'Salvo il record della tabella del dettaglio
            Dim GGUIDP As String = ""
            ' An unsaved detail has an empty gguid, so a new one is generated; GGUIDP then links
            ' the header row to every child row written below.
            If Dettaglio.ElencoCampi("gguid")(False) = "" Then
                GGUIDP = Guid.NewGuid.ToString
            Else
                GGUIDP = Dettaglio.ElencoCampi("gguid")(False)
            End If

            ' The row is created with only its identity and creator columns, and every other field
            ' is filled by the UPDATEs that follow.
            If EseguiSQL("INSERT INTO " & Dettaglio.NomeTabella & "(gguid,utc,tidc,tid) VALUES ('" & GGUIDP & "','" & Replace(Sistema.NomeUtente, "'", "''") & "'," & MMain.NT.NTID & "," & MMain.NT.NTID & ")", errore) = False Then
                Return Nothing
            End If

            Dim SQLTemp As String = "UPDATE " & Dettaglio.NomeTabella & " SET "
            Dim UPD As Boolean = False
            Dim CAMBIAMENTI As Boolean = False
            Dim ElencoKey As New List(Of String)(Dettaglio.ElencoCampi.Keys)
            Dim I As Integer = 0
            For Each K As String In ElencoKey
                Dim Campo As CDati.CCampoControllo = Dettaglio.ElencoCampi(K)
                UPD = True
                ' gguid is already written and exp is left out; separator, button, file and html
                ' fields contribute no column value.
                If Campo.NomeCampo = "gguid" Then UPD = False
                If Campo.NomeCampo = "exp" Then UPD = False
                If Campo.TipoCampo = CDati.TipoCampo.Separatore Then UPD = False
                If Campo.TipoCampo = CDati.TipoCampo.Pulsante Then UPD = False
                If Campo.TipoCampo = CDati.TipoCampo.File Then UPD = False
                If Campo.TipoCampo = CDati.TipoCampo.Html Then UPD = False

                If UPD = True Then
                    I += 1
                    ' Dates are written in the fixed yyyy-MM-dd HH:mm:ss form, so the text does
                    ' not depend on regional settings; Nothing and DBNull both become NULL.
                    If Campo.TipoCampo = CDati.TipoCampo.Data Then
                        Dim DT As String = ""
                        If IsNothing(Campo(False)) Then
                            DT = "NULL"
                        Else
                            If IsDBNull(Campo(False)) Then
                                DT = "NULL"
                            Else
                                DT = "'" & Format(CDate(Campo(False)), "yyyy-MM-dd HH:mm:ss") & "'"
                            End If
                        End If
                        SQLTemp += "[" & Campo.NomeCampo & "]=" & DT & ","
                        CAMBIAMENTI = True
                    Else
                        ' Image and signature fields hold a JSON text that points at a file, and
                        ' that text is written here as a quoted string; the binary thumbnail goes
                        ' into a separate column afterwards.
                        If Campo.TipoCampo = CDati.TipoCampo.Immagine Or Campo.TipoCampo = CDati.TipoCampo.Firma Then
                            SQLTemp += "[" & Campo.NomeCampo & "]='" & MMain.NT.CONVAP(Campo.ValoreCampo(False)) & "',"
                            CAMBIAMENTI = True
                        Else
                            ' Other types are formatted for the database type by PreparaCampoXSQL,
                            ' which supplies any quotes itself.
                            SQLTemp += "[" & Campo.NomeCampo & "]=" & MMain.DB.PreparaCampoXSQL(Campo.TipoCampo, MMain.NT.Sistema.TipoDB, Campo(False)) & ","
                            CAMBIAMENTI = True
                        End If

                    End If
                End If

                If I > 50 And CAMBIAMENTI = True Then
                    ' Mid drops the trailing comma of the last assignment before the WHERE clause
                    ' is appended.
                    SQLTemp = Mid(SQLTemp, 1, Len(SQLTemp) - 1) & " WHERE gguid='" & GGUIDP & "'"
                    'Eseguiamo la query
                    If EseguiSQL(SQLTemp, errore) = False Then
                        Return Nothing
                    End If
                    I = 0
                    CAMBIAMENTI = False
                    SQLTemp = "UPDATE " & Dettaglio.NomeTabella & " SET "
                End If
            Next

            ' CAMBIAMENTI is False when no field was included or when the last chunk was just
            ' flushed, so an UPDATE with an empty SET list is not sent.
            If CAMBIAMENTI = True Then
                'Eliminiamo la virgola finale e aggiungiamo la clausola WHERE
                SQLTemp = Mid(SQLTemp, 1, Len(SQLTemp) - 1) & " WHERE gguid='" & GGUIDP & "'"
                'Eseguiamo la query
                If EseguiSQL(SQLTemp, errore) = False Then
                    Return Nothing
                End If
            End If

            'SALVIAMO L'IMMAGINE
            For Each C As String In ElencoKey
                ' For each image or signature field the bytes go into a thumb_ column named after
                ' the field. They come from the stored file when it can be retrieved, and
                ' otherwise from the picture shown in the control.
                If Dettaglio.ElencoCampi(C).TipoCampo = CDati.TipoCampo.Immagine Or Dettaglio.ElencoCampi(C).TipoCampo = CDati.TipoCampo.Firma Then

                    Dim gguidimmagine As String = Dettaglio.ElencoCampi(C)(False)
                    If gguidimmagine <> "" Then
                        ' Backslashes are doubled before parsing, so each single backslash in the
                        ' stored text is read as a literal character instead of starting a JSON
                        ' escape. The gguidfile key names the stored file.
                        Dim kv As Dictionary(Of String, Object) = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(Replace(gguidimmagine, "\", "\\"))
                        If Not IsNothing(kv) Then
                            Dim gg As String = kv.Item("gguidfile").ToString
                            Dim immagine As Byte() = MMain.DB.RecuperaFile(Sistema, Dettaglio.NomeTabella, gg)
                            If Not IsNothing(immagine) Then
                                'SCRIVO IL FILE NELL'IMMAGINE
                                Dim SQLImmagine As String = "UPDATE " & Dettaglio.NomeTabella & " SET thumb_" & Dettaglio.ElencoCampi(C).NomeCampo & "=@immagine WHERE GGUID='" & GGUIDP & "'"
                                ' For SQL Server the named marker is swapped for the positional ?,
                                ' and in both cases the byte array is bound as the only parameter.
                                If Sistema.TipoDB = CDati.TipoDataBase.SQLServer Then
                                    SQLImmagine = Replace(SQLImmagine, "@immagine", "?")
                                End If
                                ' The bytes are sent through an OleDbCommand on MMain.NT.CNPRINTER
                                ' rather than through EseguiSQL, because binary data must be bound
                                ' as a parameter instead of being concatenated into the SQL text.
                                Dim CMD As New OleDbCommand(SQLImmagine, MMain.NT.CNPRINTER)
                                Dim param As New OleDbParameter("@immagine", SqlDbType.Image)
                                param.Value = immagine
                                CMD.Parameters.Add(param)

                                CMD.ExecuteNonQuery()
                            Else
                                'NON HO IL CONTENUTO PERCHE NON HA FATTO IL DOWNLOAD
                                'PROVO CON LA STRUTTURA
                                If Not IsNothing(Dettaglio.ElencoCampi(C).Controllo) Then
                                    ' The fallback reads the image displayed by a CImmagine or
                                    ' CFirma control; with any other control im stays Nothing and
                                    ' no thumbnail is written.
                                    Dim im As Image = Nothing

                                    If TypeOf (Dettaglio.ElencoCampi(C).Controllo) Is CImmagine Then
                                        im = DirectCast(Dettaglio.ElencoCampi(C).Controllo, CImmagine).TextEdit1.Image
                                    End If

                                    If TypeOf (Dettaglio.ElencoCampi(C).Controllo) Is CFirma Then
                                        im = DirectCast(Dettaglio.ElencoCampi(C).Controllo, CFirma).TextEdit1.Image
                                    End If
                                    If Not IsNothing(im) Then
                                        'SCRIVO IL FILE NELL'IMMAGINE
                                        Dim SQLImmagine As String = "UPDATE " & Dettaglio.NomeTabella & " SET thumb_" & Dettaglio.ElencoCampi(C).NomeCampo & "=@immagine WHERE GGUID='" & GGUIDP & "'"
                                        If Sistema.TipoDB = CDati.TipoDataBase.SQLServer Then
                                            SQLImmagine = Replace(SQLImmagine, "@immagine", "?")
                                        End If
                                        Dim CMD As New OleDbCommand(SQLImmagine, MMain.NT.CNPRINTER)
                                        ' The image is copied into a new Bitmap before
                                        ' BufferImmagine converts it, and only that copy is
                                        ' disposed, so the control keeps its own image.
                                        Dim rimm As Image = New Bitmap(im)
                                        Dim bufferim As Byte() = MMain.NT.BufferImmagine(rimm)
                                        rimm.Dispose()
                                        Dim param As New OleDbParameter("@immagine", SqlDbType.Image)
                                        param.Value = bufferim
                                        CMD.Parameters.Add(param)

                                        CMD.ExecuteNonQuery()


                                    End If

                                End If

                            End If
                        End If

                    End If

                End If
            Next
            'Salviamo le tabelle aggiuntive
            For Each DET As String In ListaDettagli

                ' A grid table is copied only if it was prepared above and not yet copied; its
                ' rows are saved with GGUIDP as their parent.
                If ListaTabelleCreate.Contains(LCase(Dettaglio.TabelleAggiuntive(DET).NomeTabella)) And ListaTabelleCopiate.Contains(Dettaglio.TabelleAggiuntive(DET).NomeTabella) = False Then

                    If SalvaTabellaAggiuntivaPerStampa(Sistema, Dettaglio.TabelleAggiuntive(DET).TabellaDati, Dettaglio.TabelleAggiuntive(DET).NomeTabella, GGUIDP, Dettaglio.NomeTabella, errore) = False Then
                        Return Nothing
                    End If

                    ListaTabelleCopiate.Add(Dettaglio.TabelleAggiuntive(DET).NomeTabella)
                End If
            Next
            ' Splitters use the same guard, so a CTabella1 that is also a grid of the detail is
            ' not copied a second time.
            For Each R As CLRipartitore In Dettaglio.Ripartitori
                If ListaTabelleCreate.Contains(LCase(R.CTabella1.NomeTabella)) And ListaTabelleCopiate.Contains(R.CTabella1.NomeTabella) = False Then

                    If SalvaTabellaAggiuntivaPerStampa(Sistema, R.CTabella1.TabellaDati, R.CTabella1.NomeTabella, GGUIDP, Dettaglio.NomeTabella, errore) = False Then
                        Return Nothing
                    End If

                    ListaTabelleCopiate.Add(R.CTabella1.NomeTabella)
                End If
            Next

            ' Extractions aggregate the rows of a source grid (FROM) into a target table (TO)
            ' linked to GGUIDP. They group on the GRUP fields and add up the SUM fields.
            If Dettaglio.TabellaDB.Parametri.ContainsKey("extractions") Then
                'Copio i record dalle tabelle estratte con il link
                Dim CM As Integer = 0
                For Each A As JObject In Dettaglio.TabellaDB.Parametri("extractions")
                    ' An extraction whose target is not in Sistema.ListaTabelle is skipped
                    ' entirely.
                    If Sistema.ListaTabelle.Contains(A("TO").ToString) Then


                        'Cancello i record che esistono
                        If CInt(A("R")) = 1 Then
                            ' With R = 1 the target is rebuilt: existing rows for this parent are
                            ' deleted, and every aggregated row is then inserted without a merge
                            ' check.
                            If EseguiSQL("DELETE FROM " & A("TO").ToString & " WHERE gguidp='" & GGUIDP & "'", errore) = False Then
                                Return Nothing
                            End If
                        End If

                        ' ListaGruppi holds {source, target} pairs for grouping fields and
                        ' ListaSomme holds {source, target, source} for summed fields. ListaTotali
                        ' holds both kinds in ABBI order, and that order fixes the extra columns
                        ' of the INSERT. CM, declared above, numbers rows across all extractions
                        ' and feeds the ind column.
                        Dim ListaGruppi As New List(Of Object())
                        Dim ListaSomme As New List(Of Object())
                        Dim ListaTotali As New List(Of Object())
                        For Each JS As JObject In A("ABBI")
                            Dim CampoDettaglio As String = MMain.NT.NPAR(JS("FROM").ToString)
                            Dim CampoEstratto As String = MMain.NT.NPAR(JS("TO").ToString)
                            If JS("f").ToString = "SUM" Then
                                ListaSomme.Add(New Object() {CampoDettaglio, CampoEstratto, CampoDettaglio})
                                ListaTotali.Add(New Object() {CampoDettaglio, CampoEstratto})
                            End If

                            If JS("f").ToString = "GRUP" Then
                                ListaGruppi.Add(New Object() {CampoDettaglio, CampoEstratto})
                                ListaTotali.Add(New Object() {CampoDettaglio, CampoEstratto})
                            End If
                        Next

                        ' Selecting with gguid='' only serves to get the source table's schema;
                        ' any returned rows are cleared, so TEstract starts empty with the right
                        ' columns.
                        Dim TEstract As DataTable = Sistema.Tabella("SELECT * FROM " & A("FROM").ToString & " WHERE gguid=''")
                        TEstract.Rows.Clear()

                        Try
                            ' The source grid is looked up by its lower-cased name. If FROM is not
                            ' a grid of this detail, TEstract stays empty and this extraction
                            ' writes nothing beyond the optional delete.
                            If Dettaglio.TabelleAggiuntive.ContainsKey(LCase(A("FROM").ToString)) Then
                                'Verifico il tipo di relazione
                                For Each RD As DataRow In Dettaglio.TabelleAggiuntive(LCase(A("FROM").ToString)).TabellaDati.Rows
                                    Dim Record As DataRow = Nothing
                                    Dim Condizione As String = ""
                                    ' For group fields cat and size the filter becomes cat='A' AND
                                    ' size='M' after the trailing AND is cut. With no GRUP fields
                                    ' the filter stays empty and the row is skipped, so only
                                    ' grouped extractions produce rows.
                                    For Each CC As Object() In ListaGruppi
                                        Condizione &= CC(0) & "='" & MMain.NT.CONVAP(RD.Item(CC(0))) & "' AND "
                                    Next
                                    If Condizione <> "" Then
                                        'CERCO IL RECORD
                                        Condizione = Mid(Condizione, 1, Len(Condizione) - 4)

                                        ' DataTable.Select finds the existing aggregate for this
                                        ' group. Otherwise a new row is added with defaults, a new
                                        ' gguid, the group values and sums set to zero.
                                        Dim IDR() As DataRow = TEstract.Select(Condizione)
                                        If IDR.Count > 0 Then
                                            'ESISTE GIA
                                            Record = IDR(0)
                                        Else
                                            Record = TEstract.NewRow
                                            'CREO UN'ALTRA RIGA
                                            MMain.DB.RigaConValoriDefault(TEstract.TableName, Record, Sistema, errore)
                                            Record.Item("gguid") = Guid.NewGuid.ToString
                                            'INSERISCO I DATI DI GRUPPO
                                            For Each CC As Object() In ListaGruppi
                                                Record.Item(CC(0)) = RD.Item(CC(0))
                                            Next
                                            'INSERISCO I TOTALI
                                            For Each CC As Object() In ListaSomme
                                                ' Sums start at zero, so the first addition below
                                                ' starts from a known value and not from the column
                                                ' default.
                                                Record.Item(CC(2)) = 0
                                            Next
                                            TEstract.Rows.Add(Record)

                                        End If
                                        If IsNothing(Record) = False Then

                                            'Inserisco le somme
                                            For Each CC As Object() In ListaSomme
                                                ' Each source row's SUM values are added to its
                                                ' group's row. Source rows (A,5), (A,3) and (B,2),
                                                ' grouped on the first column, give two rows: A with
                                                ' 8 and B with 2.
                                                Record.Item(CC(2)) += RD.Item(CC(2))
                                            Next

                                        End If
                                    End If
                                Next
                            End If

                        Catch ex As Exception
                            Throw
                        End Try

                        Dim InserisciRecord As Boolean = False

                        If IsNothing(TEstract) = False Then

                            For Each RX As DataRow In TEstract.Rows
                                ' Deleted rows are skipped, and CM increases for every remaining
                                ' aggregated row, whether it is later inserted or merged.
                                If RX.RowState <> DataRowState.Deleted Then
                                    'Controllo se il record esiste già
                                    CM += 1

                                    InserisciRecord = False
                                    If CInt(A("R")) = 1 Then
                                        'NON CONTROLLO NE ESISTENZA RICORSIVITA
                                        InserisciRecord = True
                                    Else
                                        'VERIFICO SE ESISTE GIA IL RECORD
                                        If ListaGruppi.Count > 0 Then
                                            ' Without R = 1, an aggregate is merged into any
                                            ' target row of the same parent whose target group
                                            ' columns match, by adding the SUM values in SQL. A
                                            ' new row is inserted only when no such row exists.
                                            Dim SQLControllo As String = "SELECT * FROM " & A("TO").ToString & " WHERE "
                                            For Each CC As Object() In ListaGruppi
                                                SQLControllo &= CC(1) & "=" & MMain.DB.PreparaCampoXSQL(RX.Table.Columns(CC(0)), RX.Item(CC(0))) & " AND "
                                            Next
                                            Dim TV As DataTable = TabellaStampa(Mid(SQLControllo, 1, Len(SQLControllo) - 4) & " AND gguidp='" & GGUIDP & "'")
                                            If TV.Rows.Count = 0 Then
                                                'NON CI SONO RECORD
                                                InserisciRecord = True
                                            Else
                                                'CI SONO I RECORD, EFFETTUO LE VARIAZIONI SOMMANDO I VALORI
                                                For Each RV As DataRow In TV.Rows
                                                    SQLControllo = "UPDATE " & A("TO").ToString & " SET "
                                                    For Each CC As Object() In ListaSomme
                                                        SQLControllo &= "[" & CC(1) & "]=[" & CC(1) & "] + " & MMain.DB.PreparaCampoXSQL(RX.Table.Columns(CC(0)), RX.Item(CC(0))) & ","
                                                    Next

                                                    ' Each matching target row is updated on its own, by
                                                    ' its gguid.
                                                    If Not EseguiSQL(Mid(SQLControllo, 1, Len(SQLControllo) - 1) & " WHERE gguid='" & RV.Item("gguid") & "'", errore) Then
                                                        Return Nothing
                                                    End If
                                                Next
                                            End If
                                        Else
                                            'NON CI SONO GRUPPI, AGGIUNGO SEMPRE IL RECORD
                                            InserisciRecord = True
                                        End If
                                    End If

                                    If InserisciRecord Then

                                        'copio
                                        SQLTemp = "INSERT INTO " & A("TO").ToString & "("
                                        ' The fixed columns are filled in the same order below: a
                                        ' new gguid, NTID as tid, the detail's eli and arc, the
                                        ' user name and id, an empty exp, GGUIDP, CM as ind, the
                                        ' creator name and NTID, the main table name as tap, two
                                        ' empty strings and two zeros.
                                        SQLTemp &= "gguid,"
                                        SQLTemp &= "tid,"
                                        SQLTemp &= "eli,"
                                        SQLTemp &= "arc,"
                                        SQLTemp &= "ut,"
                                        SQLTemp &= "uta,"
                                        SQLTemp &= "exp,"
                                        SQLTemp &= "gguidp,"
                                        SQLTemp &= "ind,"
                                        SQLTemp &= "utc,"
                                        SQLTemp &= "tidc,"
                                        SQLTemp &= "tap,"
                                        SQLTemp &= "dsp,"
                                        SQLTemp &= "dsc,"
                                        SQLTemp &= "dsq1,"
                                        SQLTemp &= "dsq2,"

                                        ' The group and sum columns follow under their target
                                        ' names, and their values are taken from the aggregated
                                        ' row in the same ListaTotali order.
                                        For Each CC As Object() In ListaTotali
                                            SQLTemp &= "[" & CC(1) & "],"
                                        Next

                                        SQLTemp = Mid(SQLTemp, 1, Len(SQLTemp) - 1) & ")"
                                        SQLTemp &= " VALUES('" & Guid.NewGuid.ToString & "',"
                                        SQLTemp &= MMain.NT.NTID & ","
                                        SQLTemp &= Dettaglio.ElencoCampi("eli")(False) & ","
                                        SQLTemp &= Dettaglio.ElencoCampi("arc")(False) & ","
                                        SQLTemp &= "'" & Replace(Sistema.NomeUtente, "'", "''") & "',"
                                        SQLTemp &= "'" & Sistema.IDUtente & "',"
                                        SQLTemp &= "'',"
                                        SQLTemp &= "'" & GGUIDP & "',"
                                        SQLTemp &= CM.ToString & ","
                                        SQLTemp &= "'" & Replace(Sistema.NomeUtente, "'", "''") & "',"
                                        SQLTemp &= MMain.NT.NTID & ","
                                        SQLTemp &= "'" & Dettaglio.NomeTabella & "',"
                                        SQLTemp &= "'',"
                                        SQLTemp &= "'',"
                                        SQLTemp &= "0,"
                                        SQLTemp &= "0,"


                                        For Each CC As Object() In ListaTotali
                                            SQLTemp &= MMain.DB.PreparaCampoXSQL(RX.Table.Columns(CC(0)), RX.Item(CC(0))) & ","
                                        Next

                                        SQLTemp = Mid(SQLTemp, 1, Len(SQLTemp) - 1) & ")"
                                        If EseguiSQL(SQLTemp, errore) = False Then
                                            Return Nothing
                                        End If
                                    End If
                                End If
                            Next


                        End If
                        ' The working table is released before the next extraction builds its own.
                        TEstract.Dispose()
                        TEstract = Nothing

                    End If
                Next
            End If

            'Verifico se ci sono delle tabelle con lo stesso gguid da salvare nel database
            For Each T As JObject In JStampe("stringhesql")
                ' Entries of stringhesql describe extra tables filled by their own query. Only
                ' those with copy = 1 whose table was not prepared above are created and copied.
                If Not ListaTabelleCreate.Contains(LCase(T("tablename").ToString)) Then
                    If T("copy").ToObject(Of Integer)() = 1 Then
                        If CreaTabellaStampa(Sistema, T("tablename").ToString, errore) = False Then
                            Return Nothing
                        Else
                            Dim SQLTRASLATO As String = T("stringasql").ToString

                            Dim ListaCondizioni As List(Of String) = MMain.NT.EstraiListaCondizioni(SQLTRASLATO)

                            For Each CDX As String In ListaCondizioni
                                ' Each placeholder found by EstraiListaCondizioni is replaced with
                                ' the value of the detail field named by NPAR of that placeholder,
                                ' passed through CONVAP.
                                SQLTRASLATO = Replace(SQLTRASLATO, CDX, MMain.NT.CONVAP(Dettaglio.ElencoCampi(MMain.NT.NPAR(CDX))(False)))
                            Next

                            ' The resolved query runs through Sistema, and its result is stored
                            ' under GGUIDP in the same way as the grid tables.
                            Dim Tabella As DataTable = Sistema.Tabella(SQLTRASLATO)
                            If SalvaTabellaAggiuntivaPerStampa(Sistema, Tabella, T("tablename").ToString, GGUIDP, Dettaglio.NomeTabella, errore) = False Then
                                Return Nothing
                            End If
                        End If
                    End If

                End If
            Next

            ' A layout without larghezzapaginae is rendered as a page print that honours
            ' NumeriPagina; a layout that has it is rendered as a label, which takes no
            ' page-numbering flag.
            If Not JStampe.ContainsKey("larghezzapaginae") Then
                TX = GeneraStampa(Sistema, JStampe, Dettaglio.NomeTabella, GGUIDP, ParametriStampa, TestStampa, errore, NumeriPagina)
            Else
                TX = GeneraEtichetta(Sistema, JStampe, Dettaglio.NomeTabella, GGUIDP, ParametriStampa, TestStampa, errore)
            End If

        Catch ex As Exception
            ' Any exception, including those from the aggregation and from the direct OleDb
            ' commands, ends here with code E158 and the exception text.
            errore.CodiceErrore = "E158"
            errore.MessaggioErrore = ex.Message
            Return Nothing
        End Try

        Return TX
    End Function


End Class
