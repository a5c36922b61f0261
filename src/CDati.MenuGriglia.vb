' Runs the action picked from a popup menu on a grid cell, choosing the branch by the command
' string in the clicked item's Tag. The Tag is an object array: element 0 is the command, element
' 1 is the GridView, and for file-opening commands element 2 is an output mode. The focused row
' and column of that view give the DataRow and the field descriptor, and the field name is used as
' a suffix to reach companion columns such as lat_, lng_, dat_, file_ and thumb_. File, image and
' signature commands write a JSON descriptor into the field, set the row's NN flag and queue a
' CTEMPFile entry, keyed by file GUID, in the ElencoTEMPFile list of the CTabella held in the
' view's Tag. When a stored file can't be found locally in cloud mode, the method builds a new
' Yes/No popup whose items are wired back to this same method, carrying the SCARICA commands.
Imports System.Data.OleDb
Imports System.Windows.Forms
Partial Friend Class CDati

    ''' <summary>
    ''' Handles ItemClick for the grid popup items, and also for the Yes/No items that this method
    ''' adds itself further down. Any exception raised in any branch ends in the outer Catch, which
    ''' shows ex.Message.
    ''' </summary>
    Public Sub PremoBottonePOPDaGriglia(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs)
        Try
            Dim Vista As DevExpress.XtraGrid.Views.Grid.GridView
            ' Tag is read late-bound as an array. Every menu built in this method passes {command,
            ' Vista} or {command, Vista, COP}, so element 1 must be the GridView the menu was
            ' opened on.
            Vista = e.Item.Tag(1)

            Dim DR As DataRow
            ' GetDataRow returns Nothing when the focused handle has no data row behind it, for
            ' example on an empty view. In that case the method exits without a message.
            DR = Vista.GetDataRow(Vista.FocusedRowHandle)
            If IsNothing(DR) Then Exit Sub

            Dim CC As CCampoControllo
            ' The focused column's Tag must hold the CCampoControllo of the field. Its NomeCampo
            ' is used both as the DataRow column and as the database column, and NomeTabella names
            ' the table used in SQL and file calls.
            CC = Vista.FocusedColumn.Tag

            ' A command that matches no Case does nothing. This includes the SCARICANO item added
            ' by the EDITAFILE and EDITAIM branches, so choosing "No" there simply closes the
            ' popup.
            Select Case e.Item.Tag(0)
                Case "VISMAP"

                Case "PUNTOGPS"

                    Dim TE As DevExpress.XtraEditors.Repository.RepositoryItemButtonEdit
                    ' The editor's TextEditStyle decides what happens to a result. HideTextEditor
                    ' means the lookup result is written to the database at once with an UPDATE.
                    ' Any other style only flags the row through NN.
                    TE = CType(Vista.FocusedColumn.ColumnEdit, DevExpress.XtraEditors.Repository.RepositoryItemButtonEdit)

                    Dim TES As DevExpress.XtraEditors.Controls.TextEditStyles
                    TES = TE.TextEditStyle

                    Dim SINC As New CSincro
                    ' RecuperaGPS receives the current cell text as the address to look up. Each
                    ' element of the returned JArray is read below as having "formatted" and
                    ' "location" with "lat" and "lng". Nothing means the call failed, with details
                    ' in Errore, which is declared outside this method.
                    Dim GG As Newtonsoft.Json.Linq.JArray = SINC.RecuperaGPS(NT.AccountMCP(NT.AccountAttuale), NT.Sistema, DR(CC.NomeCampo), Errore)
                    If IsNothing(GG) Then
                        FM.VisualizzaErrore(Errore.MessaggioErrore)
                        Exit Sub
                    End If
                    ' With no candidate, the typed text is kept but the coordinates are zeroed and
                    ' the dat_ JSON is emptied, so no earlier position stays attached to a changed
                    ' address.
                    If GG.Count = 0 Then
                        'non trovati
                        FM.VisualizzaErrore(NT.TR("ERRORGPS1"))
                        DR("dat_" & CC.NomeCampo) = ""
                        DR("lat_" & CC.NomeCampo) = 0
                        DR("lng_" & CC.NomeCampo) = 0
                        'vedo se possibile inserisco
                        If TES = DevExpress.XtraEditors.Controls.TextEditStyles.HideTextEditor Then
                            Dim SQL As String
                            ' The UPDATE is keyed on the row's gguid and also stamps the tid and
                            ' ut columns. It writes the cleared lat_/lng_/dat_ values set just
                            ' above together with the address text.
                            SQL = "UPDATE " & CC.NomeTabella & " SET " & "tid=" & NT.NTID() & ","
                            SQL = SQL & "ut='" & NT.Sistema.NomeUtente & "',"
                            SQL = SQL & "lat_" & CC.NomeCampo & "=0,"
                            SQL = SQL & "lng_" & CC.NomeCampo & "=0,"
                            SQL = SQL & CC.NomeCampo & "='" & NT.CONVAP(DR(CC.NomeCampo)) & "',"
                            SQL = SQL & "dat_" & CC.NomeCampo & "='" & NT.CONVAP(DR("dat_" & CC.NomeCampo)) & "' WHERE gguid='" & DR("gguid") & "'"
                            ' If the UPDATE fails, the DataRow keeps the cleared values already
                            ' assigned, even though the database was not changed.
                            If NT.Sistema.EseguiSQL(SQL, Errore, "113", False) = False Then
                                FM.VisualizzaErrore(Errore.MessaggioErrore)
                                Exit Sub
                            End If
                        Else
                            ' In the other editor styles, nothing is written here. NN marks the
                            ' row as changed so that it is saved with the rest of the grid.
                            DR("NN") = True
                        End If
                    ElseIf GG.Count = 1 Then
                        Dim DIZ As New System.Collections.Generic.Dictionary(Of String, Object)
                        DIZ.Add("lat", GG(0)("location")("lat"))
                        DIZ.Add("lng", GG(0)("location")("lng"))

                        DR(CC.NomeCampo) = GG(0)("formatted").ToString
                        DR("lat_" & CC.NomeCampo) = GG(0)("location")("lat")
                        DR("lng_" & CC.NomeCampo) = GG(0)("location")("lng")
                        DR("dat_" & CC.NomeCampo) = Newtonsoft.Json.JsonConvert.SerializeObject(DIZ)

                        If TES = DevExpress.XtraEditors.Controls.TextEditStyles.HideTextEditor Then
                            Dim SQL As String
                            ' Same column set as the zero-result UPDATE, but it carries the new
                            ' address, the numeric coordinates and the dat_ JSON.
                            SQL = "UPDATE " & CC.NomeTabella & " SET " & "tid=" & NT.NTID() & ","
                            SQL = SQL & "ut='" & NT.Sistema.NomeUtente & "',"
                            SQL = SQL & CC.NomeCampo & "='" & NT.CONVAP(DR(CC.NomeCampo)) & "',"
                            SQL = SQL & "lat_" & CC.NomeCampo & "=" & NT.CONVI(DR("lat_" & CC.NomeCampo)) & ","
                            SQL = SQL & "lng_" & CC.NomeCampo & "=" & NT.CONVI(DR("lng_" & CC.NomeCampo)) & ","
                            SQL = SQL & "dat_" & CC.NomeCampo & "='" & NT.CONVAP(DR("dat_" & CC.NomeCampo)) & "' WHERE gguid='" & DR("gguid") & "'"
                            If NT.Sistema.EseguiSQL(SQL, Errore, "112", False) = False Then
                                FM.VisualizzaErrore(Errore.MessaggioErrore)
                                Exit Sub
                            End If
                        Else
                            DR("NN") = True
                        End If

                        ' The row is redrawn so that the new address and coordinates show in the
                        ' grid.
                        Vista.RefreshRow(Vista.FocusedRowHandle)
                        FM.VisualizzaConferma(NT.TR(""))
                    Else
                        'più di 1 indirizzo
                        Dim NC As New CBoxGPS
                        Dim LT As New System.Windows.Forms.ToolStripDropDown
                        NC.Elenco = GG
                        NC.Contenitore = LT
                        NC.TabellaPadre = Vista.Tag
                        NC.VistaGrigliaPadre = Vista
                        Dim TSCB As New System.Windows.Forms.ToolStripControlHost(NC)
                        LT.Items.Add(TSCB)
                        Dim TE1 As DevExpress.XtraEditors.Repository.RepositoryItemButtonEdit
                        TE1 = CType(Vista.FocusedColumn.ColumnEdit, DevExpress.XtraEditors.Repository.RepositoryItemButtonEdit)

                        Dim R As New Rectangle
                        ' The cell bounds come from the grid's view info in grid-control
                        ' coordinates. PointToScreen converts them so that the dropdown opens just
                        ' below the cell's bottom-left corner.
                        R = CType(Vista.GetViewInfo(), DevExpress.XtraGrid.Views.Grid.ViewInfo.GridViewInfo).GetGridCellInfo(Vista.FocusedRowHandle, Vista.FocusedColumn).Bounds
                        NC.Contenitore.Show(Vista.GridControl.PointToScreen(New Point(R.Left, R.Bottom)))
                    End If
                Case "CARICAFILE"
                    Dim AC As New OpenFileDialog
                    AC.Filter = NT.TR("FILEOFLOAD")
                    AC.Title = NT.TR("SELECTFILEOFLOAD")
                    AC.FileName = ""
                    If AC.ShowDialog() = DialogResult.OK And AC.FileName <> "" Then
                        Dim TA As CTabella = Vista.Tag
                        ' The whole file is read into memory. The bytes travel in the queue entry,
                        ' not through the DataRow.
                        Dim BUFFER As Byte() = My.Computer.FileSystem.ReadAllBytes(AC.FileName)
                        Dim GGUIDFILE As String = Guid.NewGuid.ToString
                        Dim GGUIDVECCHIO As String = ""

                        'marco file da cancellare in temp se era già valorizzato
                        DR("file_" & CC.NomeCampo) = NT.SmontaPercorso(AC.FileName).NomeFileCompleto
                        ' When the field already has a descriptor, its gguidfile becomes the old
                        ' reference. Any pending queue entry for it is dropped, so a file loaded
                        ' earlier and never saved is not inserted later. Backslashes are doubled
                        ' before parsing, as in the other branches that read file descriptors.
                        If DR(CC.NomeCampo) <> "" Then
                            GGUIDVECCHIO = Newtonsoft.Json.JsonConvert.DeserializeObject(Of System.Collections.Generic.Dictionary(Of String, Object))(Replace(DR(CC.NomeCampo), "\", "\\"))("gguidfile").ToString
                            If TA.ElencoTEMPFile.ContainsKey(GGUIDVECCHIO) Then TA.ElencoTEMPFile.Remove(GGUIDVECCHIO)
                        End If

                        ' Example: loading a file gives a descriptor like {"gguidfile":"<new
                        ' guid>","nomefile":"<value of file_ set above>","tid":"<NTID>"}. This
                        ' descriptor is the only file information kept in the field itself.
                        Dim DIZ As New Dictionary(Of String, String)
                        DIZ.Add("gguidfile", GGUIDFILE)
                        DIZ.Add("nomefile", DR("file_" & CC.NomeCampo))
                        DIZ.Add("tid", NT.NTID)
                        DR(CC.NomeCampo) = Newtonsoft.Json.JsonConvert.SerializeObject(DIZ)
                        DR("NN") = True 'riga modificata
                        Dim TEMP As New CTEMPFile
                        TEMP.NomeFileIniziale = AC.FileName
                        TEMP.Tipo = CTEMPFile.TipoFile.File                         'tipo file
                        TEMP.GGUIDCampo = CC.GGUID
                        TEMP.GGUIDRif = GGUIDFILE                               'gguid riferimento (che vado a mettere in JSON campo tabella)
                        TEMP.Operazione = CTEMPFile.TipoOperazione.Inserimento  'vedi strutture typeoperazione
                        TEMP.GGUIDRifOLD = GGUIDVECCHIO                         'gguidvecchio (in caso di UPDATE non nullo,se vuoto vuol dire che non c'era prima un file sul campo)
                        TEMP.NomeCampo = CC.NomeCampo                           'nome del campo della tabella
                        TEMP.NomeTabella = CC.NomeTabella                           'nome della tabella dove si trova il campo
                        TEMP.File = BUFFER                                      'buffer file
                        TEMP.NomeFile = DR("file_" & CC.NomeCampo)              'nome file originale
                        ' The key is the freshly generated GUID, so Add can't collide with an
                        ' existing entry. For file entries, File holds the raw byte array that
                        ' EDITAFILE reads back from the queue.
                        TA.ElencoTEMPFile.Add(GGUIDFILE, TEMP)                  'scrivo nell'elenco dei temp file
                        Vista.RefreshRow(Vista.FocusedRowHandle)
                    End If

                Case "CANCELLAFILE"
                    ' A field that holds an empty string means no file is attached, so there is
                    ' nothing to remove.
                    If DR(CC.NomeCampo) = "" Then
                        FM.VisualizzaErrore(NT.TR("NOFILETODELETE"))
                        Exit Sub
                    End If
                    'se siamo in update marco file associato alla riga e al campo in temp per cancellare
                    If DR("gguid") <> "" And Len(DR("gguid")) <> 6 Then
                        Dim SGUID As String = ""
                        If DR(CC.NomeCampo) <> "" Then SGUID = Newtonsoft.Json.JsonConvert.DeserializeObject(Of System.Collections.Generic.Dictionary(Of String, Object))(DR(CC.NomeCampo))("gguidfile").ToString
                        If SGUID <> "" Then
                            'siamo in update e uno c'era allora va cancellato
                            Dim TA As CTabella = Vista.Tag
                            Dim TEMP As New CTEMPFile
                            TEMP.NomeFileIniziale = "" 'nome del file iniziale
                            TEMP.Tipo = CTEMPFile.TipoFile.File 'tipo file
                            TEMP.GGUIDCampo = CC.GGUID 'guid del campo
                            TEMP.GGUIDRiga = DR("gguid") 'guid riga tabella (se vuoto vuol dire che è un inserimento)
                            TEMP.Operazione = CTEMPFile.TipoOperazione.Eliminazione 'vedi strutture typeoperazione
                            TEMP.GGUIDRif = SGUID 'guid del file (validino per delete file da DB)
                            TEMP.GGUIDRifOLD = "" 'gguid old vale sono per sostituzione file
                            TEMP.NomeCampo = CC.NomeCampo
                            TEMP.NomeTabella = CC.NomeTabella 'nome della tabella
                            ' Remove before Add replaces any pending entry for the same GUID, for
                            ' example an insertion not yet saved, with the deletion. This also
                            ' avoids the exception Dictionary.Add raises on a duplicate key.
                            If TA.ElencoTEMPFile.ContainsKey(SGUID) Then TA.ElencoTEMPFile.Remove(SGUID)
                            TA.ElencoTEMPFile.Add(SGUID, TEMP)
                        End If
                    End If
                    ' The name, the descriptor and the NN flag are cleared whether or not a
                    ' deletion was queued.
                    DR("file_" & CC.NomeCampo) = "" 'svuoto nome file
                    DR(CC.NomeCampo) = "" 'svuoto JSON con path e ID file
                    DR("NN") = True
                    Vista.RefreshRow(Vista.FocusedRowHandle)

                Case "EDITAFILE"
                    If DR(CC.NomeCampo) = "" Then
                        FM.VisualizzaErrore(NT.TR("NOFILEUPLOAD"))
                        Exit Sub
                    End If

                    'scarico file da db
                    Dim COP As Integer
                    ' COP selects the output. With 0 the user picks a path in a save dialog. Any
                    ' other value writes the file into the temp folder after a confirmation. Both
                    ' paths then open the written file.
                    COP = e.Item.Tag(2)

                    Dim DIZ As Dictionary(Of String, Object)

                    DIZ = Newtonsoft.Json.JsonConvert.DeserializeObject(Of System.Collections.Generic.Dictionary(Of String, Object))(Replace(DR(CC.NomeCampo), "\", "\\"))

                    Dim GG As String = DIZ("gguidfile").ToString


                    ' The local database is tried first. Only when it returns Nothing does the
                    ' code fall back to the pending queue below.
                    Dim BUFF As Byte() = DB.RecuperaFile(NT.Sistema, CC.NomeTabella, GG)
                    If IsNothing(BUFF) Then
                        Dim TA As CTabella = Vista.Tag
                        'se trovo il file in coda lo rimetto

                        If TA.ElencoTEMPFile.ContainsKey(DIZ("gguidfile").ToString) Then
                            BUFF = TA.ElencoTEMPFile(DIZ("gguidfile").ToString).File
                        End If
                    End If

                    If IsNothing(BUFF) Then
                        'se non ci sono più posso proporne il download
                        If NT.Sistema.Cloud = True Then
                            FM.ResettaPopMenu()
                            FM.AggiungiTestoPopMenu(NT.TR("FILECLOUD?"), My.Resources.Resources.download32, True)
                            AddHandler FM.AggiungiVocePopMenu(NT.TR("YES"), {"SCARICAFILESI", Vista, COP}, My.Resources.Resources.checkmark32, True).ItemClick, AddressOf PremoBottonePOPDaGriglia
                            AddHandler FM.AggiungiVocePopMenu(NT.TR("NO"), {"SCARICANO", Vista}, My.Resources.Resources.close32, True).ItemClick, AddressOf PremoBottonePOPDaGriglia
                            ' Every item collected in BottoniMenuPop since the reset is added, and
                            ' the popup opens at the current mouse position.
                            FM.PM.AddItems(FM.BottoniMenuPop.ToArray)
                            FM.PM.ShowPopup(Control.MousePosition)
                        Else
                            FM.VisualizzaErrore(NT.TR("NOFILEINDB"))
                        End If

                    Else
                        Dim VD As CPocketSell.DatPercorsoFile
                        VD = NT.SmontaPercorso(DIZ("nomefile").ToString)
                        Dim NF As String = ""
                        If COP = 0 Then
                            'file
                            Dim DL As New SaveFileDialog
                            ' Example: with extension "pdf" the filter becomes "<FILE text>
                            ' (*.pdf)|*.pdf", so the dialog only lists files of the stored file's
                            ' own type.
                            DL.Filter = NT.TR("FILE") & " (*." & VD.EstensioneFile & ")|*." & VD.EstensioneFile
                            DL.Title = NT.TR("NAMEFILESAVE")
                            DL.CheckPathExists = True
                            DL.FileName = VD.NomeFileCompleto
                            Dim RIS As DialogResult = DL.ShowDialog()
                            If DL.FileName = "" Or RIS <> DialogResult.OK Then Exit Sub
                            If DL.FileName = "" Or RIS <> DialogResult.OK Then Exit Sub
                            NF = DL.FileName
                            If NF = "" Then Exit Sub
                        Else
                            'clipboard
                            If NT.CBOX(NT.TR("VISCOPYFILE"), FMessaggio.TipoPulsanti.SINO, FMessaggio.TipoIcona.Domanda, "OK") = FMessaggio.TipoMessaggio.No Then Exit Sub
                            ' In the non-dialog mode the file goes into the temp path under its
                            ' stored name, so repeated openings reuse the same file name.
                            NF = NT.PercorsoTemp & IO.Path.GetFileName(VD.NomeFileCompleto)
                            Try
                                If IO.File.Exists(NF) = False Then
                                    IO.File.Delete(NF)
                                End If
                            Catch ex As Exception

                            End Try
                        End If
                        ' Process.Start opens the written file with the application registered for
                        ' its type. Any failure while writing or launching is caught and ignored,
                        ' so the user gets no message.
                        Try
                            If NF = "" Then Exit Sub
                            IO.File.WriteAllBytes(NF, BUFF)
                            Process.Start(NF)
                        Catch ex As Exception

                        End Try
                    End If
                Case "SCARICAFILESI"
                    Dim COP As Integer
                    COP = e.Item.Tag(2)

                    Dim TA As CTabella = Vista.Tag

                    'scarico file da server
                    Dim DIZ As Dictionary(Of String, Object)

                    DIZ = Newtonsoft.Json.JsonConvert.DeserializeObject(Of System.Collections.Generic.Dictionary(Of String, Object))(Replace(DR(CC.NomeCampo), "\", "\\"))

                    ' The file is fetched from the server by its gguidfile. Nothing means no bytes
                    ' came back, and Errore tells the two messages below apart.
                    Dim BUFF As Byte() = New CSincro().ScaricaFile(NT.AccountMCP(NT.AccountAttuale), NT.Sistema, CC.NomeTabella, DIZ("gguidfile").ToString, False, Errore)
                    If IsNothing(BUFF) Then
                        ' When the code is "E000", the generic not-found text is shown instead of
                        ' Errore's own message.
                        If Errore.CodiceErrore <> "E000" Then
                            FM.VisualizzaErrore(Errore.MessaggioErrore)
                        Else
                            FM.VisualizzaErrore(NT.TR("NOFILEINDB"))
                        End If
                        Exit Sub
                    End If

                    'se contiene il file non lo vado a reinserire nell'elenco dei file temporanei
                    If TA.ElencoTEMPFile.ContainsKey(DIZ("gguidfile").ToString) = False Then
                        Dim TEMP As New CTEMPFile
                        TEMP.NomeFileIniziale = DIZ("nomefile").ToString 'nome del file iniziale
                        TEMP.Tipo = CTEMPFile.TipoFile.File 'tipo file
                        TEMP.GGUIDCampo = CC.GGUID 'guid del campo
                        TEMP.GGUIDRif = DIZ("gguidfile").ToString 'guid del file (validino per delete file da DB)
                        TEMP.Operazione = CTEMPFile.TipoOperazione.Inserimento 'vedi strutture typeoperazione
                        TEMP.GGUIDRifOLD = "" 'gguid old vale sono per sostituzione file
                        TEMP.NomeCampo = CC.NomeCampo
                        TEMP.NomeTabella = CC.NomeTabella 'nome della tabella
                        TEMP.File = BUFF
                        TEMP.NomeFile = DR("file_" & CC.NomeCampo)
                        TA.ElencoTEMPFile.Add(TEMP.GGUIDRif, TEMP)
                    End If

                    'ricarico le scritte della grigia
                    Vista.RefreshRow(Vista.FocusedRowHandle)

                    'esco con il file

                    Dim VD As CPocketSell.DatPercorsoFile
                    VD = NT.SmontaPercorso(DIZ("nomefile").ToString)
                    Dim NF As String = ""

                    If COP = 0 Then
                        'file
                        Dim DL As New SaveFileDialog
                        DL.Filter = NT.TR("FILE") & " (*." & VD.EstensioneFile & ")|*." & VD.EstensioneFile
                        DL.Title = NT.TR("NAMEFILESAVE")
                        DL.CheckPathExists = True
                        DL.FileName = VD.NomeFileCompleto
                        Dim RIS As DialogResult = DL.ShowDialog()
                        If DL.FileName = "" Or RIS <> DialogResult.OK Then Exit Sub
                        If DL.FileName = "" Or RIS <> DialogResult.OK Then Exit Sub
                        NF = DL.FileName
                        If NF = "" Then Exit Sub
                    Else
                        'clipboard
                        If NT.CBOX(NT.TR("VISCOPYFILE"), FMessaggio.TipoPulsanti.SINO, FMessaggio.TipoIcona.Domanda, "OK") = FMessaggio.TipoMessaggio.No Then Exit Sub
                        NF = NT.PercorsoTemp & IO.Path.GetFileName(VD.NomeFileCompleto)
                        Try
                            If IO.File.Exists(NF) = False Then
                                IO.File.Delete(NF)
                            End If
                        Catch ex As Exception

                        End Try
                    End If
                    Try
                        IO.File.WriteAllBytes(NF, BUFF)
                        Process.Start(NF)
                    Catch ex As Exception

                    End Try

                Case "CARICAIM"

                    Dim AC As New OpenFileDialog
                    AC.Filter = NT.TR("IMAGEFILELOAD")
                    AC.Title = NT.TR("SELECTIMAGEOFLOAD")
                    AC.FileName = ""
                    If AC.ShowDialog() = DialogResult.OK And AC.FileName <> "" Then
                        'scelta ok carico file, vedo se ci sono dimensioni massime impostate o altro
                        Dim TA As CTabella = Vista.Tag


                        Dim IMM As Image = New Bitmap(AC.FileName)
                        ' A separate Bitmap is opened from the file for the thumbnail. It is
                        ' scaled with DimensioneThumb as both limits, and its buffer is stored in
                        ' the thumb_ column, which later branches test for image presence.
                        Dim IMT As Image = NT.ScalaImmagine(New Bitmap(AC.FileName), NT.Sistema.DimensioneThumb, NT.Sistema.DimensioneThumb, False)

                        DR("thumb_" & CC.NomeCampo) = NT.BufferImmagine(IMT)


                        Dim LH As Integer = 0
                        Dim LW As Integer = 0
                        ' MAXW and MAXH come from the field's parameters and stay 0 when absent.
                        ' They are passed on as height first, then width.
                        If CC.Parametri.ContainsKey("MAXW") = True Then
                            LW = CC.Parametri("MAXW")
                        End If
                        If CC.Parametri.ContainsKey("MAXH") = True Then
                            LH = CC.Parametri("MAXH")
                        End If

                        'se beccato qualche limite ad alta risoluzione salvo il flusso modificato
                        IMM = NT.AdattaImmagine(New Bitmap(AC.FileName), LH, LW, False)

                        Dim GGUIDFILE As String = Guid.NewGuid.ToString
                        Dim GGUIDVECCHIO As String = ""

                        ' Same replacement rule as CARICAFILE: the previous file GUID becomes
                        ' GGUIDRifOLD, and any unsaved queue entry for it is discarded.
                        If DR(CC.NomeCampo) <> "" Then
                            'marco file da cancellare in temp se era già valorizzato
                            GGUIDVECCHIO = Newtonsoft.Json.JsonConvert.DeserializeObject(Of System.Collections.Generic.Dictionary(Of String, Object))(Replace(DR(CC.NomeCampo), "\", "\\"))("gguidfile").ToString
                            If TA.ElencoTEMPFile.ContainsKey(GGUIDVECCHIO) Then TA.ElencoTEMPFile.Remove(GGUIDVECCHIO)
                        End If

                        Dim DIZ As New Dictionary(Of String, String)
                        DIZ.Add("gguidfile", GGUIDFILE)

                        ' Unlike CARICAFILE, no file_ column is written for images. The name
                        ' exists only inside the JSON descriptor.
                        DIZ.Add("nomefile", NT.SmontaPercorso(AC.FileName).NomeFileCompleto)
                        DIZ.Add("tid", NT.NTID)
                        DR(CC.NomeCampo) = Newtonsoft.Json.JsonConvert.SerializeObject(DIZ) 'immagine

                        'qua NN va usato solo come coda per salvare
                        DR("NN") = True 'riga modificata


                        Dim TEMP As New CTEMPFile
                        TEMP.NomeFileIniziale = AC.FileName                 'nome file iniziale completo dello scegli file ad explorer
                        TEMP.Tipo = CTEMPFile.TipoFile.Immagine             'tipo file
                        TEMP.GGUIDCampo = CC.GGUID                          'gguid campo
                        TEMP.GGUIDRif = GGUIDFILE                           'gguid file
                        TEMP.Operazione = CTEMPFile.TipoOperazione.Inserimento 'vedi strutture typeoperazione
                        TEMP.GGUIDRifOLD = GGUIDVECCHIO                 'gguid old vale sono per sostituzione file
                        TEMP.NomeCampo = CC.NomeCampo                       'nome campo
                        TEMP.NomeTabella = CC.NomeTabella                  'nome tabella
                        ' For image entries, File and Thumb hold Image objects, not byte arrays.
                        ' EDITAIM converts File back to bytes when it reads from the queue.
                        TEMP.File = IMM                                 'flusso file (no bmp se PNG)
                        TEMP.Thumb = IMT                                    'flusso thumb (no bmp se PNG)
                        TA.ElencoTEMPFile.Add(GGUIDFILE, TEMP)

                        Vista.RefreshRow(Vista.FocusedRowHandle)

                    End If

                Case "CANCELLAIM"
                    ' Image presence is judged by the thumb_ column being non-null, not by the
                    ' field text as in CANCELLAFILE.
                    If IsDBNull(DR("thumb_" & CC.NomeCampo)) = True Then
                        FM.VisualizzaErrore(NT.TR("NOIMAGETODELETE"))
                        Exit Sub
                    End If
                    ' Same gguid condition as CANCELLAFILE: a deletion is queued only for a
                    ' non-empty gguid whose length is not 6.
                    If DR("gguid") <> "" And Len(DR("gguid")) <> 6 Then
                        'siamo in update e uno c'era allora va cancellato
                        Dim SGUID As String = ""
                        If DR(CC.NomeCampo) <> "" Then SGUID = Newtonsoft.Json.JsonConvert.DeserializeObject(Of System.Collections.Generic.Dictionary(Of String, Object))(DR(CC.NomeCampo))("gguidfile").ToString
                        If SGUID <> "" Then
                            Dim TA As CTabella = Vista.Tag
                            Dim TEMP As New CTEMPFile
                            TEMP.NomeFileIniziale = "" 'nome del file iniziale
                            TEMP.Tipo = CTEMPFile.TipoFile.Immagine 'tipo file
                            TEMP.GGUIDCampo = CC.GGUID 'guid del campo
                            TEMP.GGUIDRiga = DR("gguid") 'guid riga tabella (se vuoto vuol dire che è un inserimento)
                            TEMP.Operazione = CTEMPFile.TipoOperazione.Eliminazione 'vedi strutture typeoperazione
                            TEMP.GGUIDRif = SGUID 'guid del file (validino per delete file da DB)
                            TEMP.GGUIDRifOLD = "" 'gguid old vale sono per sostituzione file
                            TEMP.NomeCampo = CC.NomeCampo 'nome del campo
                            TEMP.NomeTabella = CC.NomeTabella 'nome della tabella
                            If TA.ElencoTEMPFile.ContainsKey(SGUID) Then TA.ElencoTEMPFile.Remove(SGUID)
                            TA.ElencoTEMPFile.Add(SGUID, TEMP)
                        End If
                    End If
                    'qui va fatto cancella
                    DR("thumb_" & CC.NomeCampo) = DBNull.Value
                    DR(CC.NomeCampo) = ""
                    DR("NN") = True
                    Vista.RefreshRow(Vista.FocusedRowHandle)

                Case "INSERISCIFIRMA"
                    ' The signature form opens modally in editable mode. Its ImmagineFirma is read
                    ' after the form closes.
                    Dim NC As New FFirma

                    NC.Editabile = True

                    NC.ShowDialog()
                    Dim IMM As System.Drawing.Image = NC.ImmagineFirma

                    'qua arriva una firma
                    'salvo path con url e thumb_campo con immagine
                    If IsNothing(IMM) Then Exit Sub

                    Dim TA As CTabella = Vista.Tag


                    ' The signature is stored unscaled as its own thumbnail, unlike CARICAIM,
                    ' which scales through DimensioneThumb.
                    DR("thumb_" & CC.NomeCampo) = NT.BufferImmagine(IMM)


                    Dim GGUIDFILE As String = Guid.NewGuid.ToString
                    Dim GGUIDVECCHIO As String = ""

                    If DR(CC.NomeCampo) <> "" Then
                        'marco file da cancellare in temp se era già valorizzato
                        GGUIDVECCHIO = Newtonsoft.Json.JsonConvert.DeserializeObject(Of System.Collections.Generic.Dictionary(Of String, Object))(DR(CC.NomeCampo))("gguidfile").ToString
                        If TA.ElencoTEMPFile.ContainsKey(GGUIDVECCHIO) Then TA.ElencoTEMPFile.Remove(GGUIDVECCHIO)
                    End If

                    Dim DIZ As New Dictionary(Of String, String)
                    DIZ.Add("gguidfile", GGUIDFILE)
                    ' A signature has no source file, so a fresh GUID stands in as its name in
                    ' both the descriptor and NomeFileIniziale.
                    DIZ.Add("nomefile", Guid.NewGuid.ToString)
                    DIZ.Add("tid", NT.NTID)
                    DR(CC.NomeCampo) = Newtonsoft.Json.JsonConvert.SerializeObject(DIZ) 'immagine

                    'qua NN va usato solo come coda per salvare
                    DR("NN") = True 'riga modificata


                    Dim TEMP As New CTEMPFile
                    TEMP.NomeFileIniziale = DIZ("nomefile").ToString                 'nome file iniziale
                    TEMP.Tipo = CTEMPFile.TipoFile.Immagine             'tipo file
                    TEMP.GGUIDCampo = CC.GGUID                          'gguid campo
                    TEMP.GGUIDRif = GGUIDFILE                           'gguid file
                    TEMP.Operazione = CTEMPFile.TipoOperazione.Inserimento 'vedi strutture typeoperazione
                    TEMP.GGUIDRifOLD = GGUIDVECCHIO                 'gguid old vale sono per sostituzione file
                    TEMP.NomeCampo = CC.NomeCampo                       'nome campo
                    TEMP.NomeTabella = CC.NomeTabella                  'nome tabella
                    TEMP.File = IMM                                 'flusso file (no bmp se PNG)
                    ' File and Thumb refer to the same Image object.
                    TEMP.Thumb = IMM                                    'flusso thumb (no bmp se PNG)
                    TA.ElencoTEMPFile.Add(GGUIDFILE, TEMP)

                    Vista.RefreshRow(Vista.FocusedRowHandle)

                Case "EDITAIM"
                    'scarico immagine da DB
                    'modifica button se non c'è immagine
                    If IsDBNull(DR("thumb_" & CC.NomeCampo)) = True Then
                        FM.VisualizzaErrore(NT.TR("NOIMAGEUPLOAD"))
                        Exit Sub
                    End If
                    Dim DIZ As Dictionary(Of String, Object)
                    ' The descriptor is parsed without the backslash doubling used by the file
                    ' branches.
                    DIZ = Newtonsoft.Json.JsonConvert.DeserializeObject(Of System.Collections.Generic.Dictionary(Of String, Object))(DR(CC.NomeCampo))
                    Dim BUFF As Byte() = DB.RecuperaFile(NT.Sistema, CC.NomeTabella, DIZ("gguidfile").ToString)
                    If IsNothing(BUFF) Then
                        Dim TA As CTabella = Vista.Tag
                        'se trovo il file in coda lo rimetto

                        If TA.ElencoTEMPFile.ContainsKey(DIZ("gguidfile").ToString) Then
                            Dim MEMS As New System.IO.MemoryStream
                            ' A queued image entry holds an Image, so it is saved into a
                            ' MemoryStream in the format given by NT.TipoImmagine for that image,
                            ' and the stream's bytes replace the missing database buffer.
                            TA.ElencoTEMPFile(DIZ("gguidfile").ToString).File.Save(MEMS, NT.TipoImmagine(TA.ElencoTEMPFile(DIZ("gguidfile").ToString).File))
                            BUFF = MEMS.ToArray
                        End If
                    End If

                    If IsNothing(BUFF) Then
                        'se non ci sono più posso proporne il download
                        If NT.Sistema.Cloud = True Then
                            FM.ResettaPopMenu()
                            FM.AggiungiTestoPopMenu(NT.TR("IMAGECLOUD?"), My.Resources.Resources.download32, True)
                            ' Unlike the file popup, this Yes item carries no COP, because the
                            ' image is shown in a viewer form rather than written to disk.
                            AddHandler FM.AggiungiVocePopMenu(NT.TR("YES"), {"SCARICAIMMAGINESI", Vista}, My.Resources.Resources.checkmark32, True).ItemClick, AddressOf PremoBottonePOPDaGriglia
                            AddHandler FM.AggiungiVocePopMenu(NT.TR("NO"), {"SCARICANO", Vista}, My.Resources.Resources.close32, True).ItemClick, AddressOf PremoBottonePOPDaGriglia
                            FM.PM.AddItems(FM.BottoniMenuPop.ToArray)
                            FM.PM.ShowPopup(Control.MousePosition)
                        Else
                            FM.VisualizzaErrore(NT.TR("NOIMAGEINDB"))
                        End If

                    Else
                        'vado di immagine pura
                        Dim Immagine As Image
                        ' Bytes from either the database or the queue are decoded into an Image
                        ' and shown modally in FImmagine, along with the stored name when the
                        ' descriptor has one.
                        Immagine = Image.FromStream(New IO.MemoryStream(BUFF))

                        Dim NI As New FImmagine
                        If DIZ.ContainsKey("nomefile") = True Then NI.NomeFile = DIZ("nomefile")
                        NI.PictureEdit1.Image = Immagine
                        NI.ShowDialog()
                    End If

                Case "SCARICAIMMAGINESI"
                    Dim DIZ As Dictionary(Of String, Object)
                    DIZ = Newtonsoft.Json.JsonConvert.DeserializeObject(Of System.Collections.Generic.Dictionary(Of String, Object))(Replace(DR(CC.NomeCampo), "\", "\\"))
                    'scarico immagine da server
                    Dim BUFF As Byte() = New CSincro().ScaricaFile(NT.AccountMCP(NT.AccountAttuale), NT.Sistema, CC.NomeTabella, DIZ("gguidfile").ToString, False, Errore)
                    ' The method exits only when no bytes came back and the error code is not
                    ' "E000".
                    If IsNothing(BUFF) And Errore.CodiceErrore <> "E000" Then
                        FM.VisualizzaErrore(Errore.MessaggioErrore)
                        Exit Sub
                    End If

                    Dim Immagine As Image

                    Immagine = Image.FromStream(New IO.MemoryStream(BUFF))

                    'se non è nel DB lo salvo nel db
                    If DB.InserisciFile(NT.Sistema, CC.NomeTabella, DIZ("gguidfile").ToString, DIZ("nomefile").ToString, Immagine, CTEMPFile.TipoFile.Immagine, NT.NTID, Errore) = False Then
                        FM.VisualizzaErrore(Errore.MessaggioErrore)
                        Exit Sub
                    End If

                    Dim TA As CTabella = Vista.Tag
                    ' The thumbnail is rebuilt from the downloaded image, so thumb_ matches what
                    ' was fetched.
                    Dim IMT As Image = NT.ScalaImmagine(Immagine, NT.Sistema.DimensioneThumb, NT.Sistema.DimensioneThumb, False)

                    DR("thumb_" & CC.NomeCampo) = NT.BufferImmagine(IMT)

                    'qua NN va usato solo come coda per salvare
                    DR("NN") = True 'riga modificata

                    'nel caso in cui non fosse ancora nei temp lo inserisco
                    If TA.ElencoTEMPFile.ContainsKey(DIZ("gguidfile").ToString) = False Then
                        Dim TEMP As New CTEMPFile
                        TEMP.NomeFileIniziale = DIZ("nomefile").ToString      'nome file iniziale
                        TEMP.Tipo = CTEMPFile.TipoFile.Immagine     'tipo file
                        TEMP.GGUIDCampo = CC.GGUID                  'gguid campo
                        TEMP.GGUIDRif = DIZ("gguidfile").ToString           'gguid file
                        TEMP.GGUIDRiga = DR("gguid")
                        TEMP.Operazione = CTEMPFile.TipoOperazione.Inserimento 'vedi strutture typeoperazione
                        TEMP.GGUIDRifOLD = "" 'gguid old da sostituire in DB
                        TEMP.NomeCampo = CC.NomeCampo                   'nome campo
                        TEMP.NomeTabella = CC.NomeTabella  'nome tabella
                        TEMP.File = Immagine                        'flusso file (no bmp se PNG)
                        TEMP.Thumb = IMT                            'flusso thumb (no bmp se PNG)
                        TA.ElencoTEMPFile.Add(TEMP.GGUIDRif, TEMP)
                    End If

                    Vista.RefreshRow(Vista.FocusedRowHandle)

                    Dim NI As New FImmagine
                    If DIZ.ContainsKey("nomefile") = True Then NI.NomeFile = DIZ("nomefile")
                    ' The viewer also receives the file GUID, which the EDITAIM branch does not
                    ' pass.
                    NI.gguidfile = DIZ("gguidfile").ToString
                    NI.PictureEdit1.Image = Immagine
                    NI.ShowDialog()
            End Select

        Catch ex As Exception
            ' Changes made to the DataRow or the queue before an exception, such as a descriptor
            ' that fails JSON parsing, are not rolled back.
            FM.VisualizzaErrore(ex.Message)
        End Try
    End Sub


End Class
