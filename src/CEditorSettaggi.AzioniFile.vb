' Handlers for a settings editor control built on three vertical grids: color rows, rows for file
' and sync actions, and table and field selection rows. The color button copies default values
' into rows 1 to 22. One hyperlink handler checks which row of VGridControl2 has focus and runs
' one of four jobs: export every stored file into an empty folder tree, rebuild thumbnails for
' image and signature fields, run ScaricaTuttiIFile, or stamp file records and run
' SincronizzaMAIN. On VGridControl3, row49 takes a table name, and rows 50 and 51 take bracketed
' field names picked from that table, so a table must be chosen first. Failures are reported
' through the shared MMain.Errore object and FM.VisualizzaErrore.
Partial Friend Class CEditorSettaggi
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Writes entries 1 to 22 of ColoriDefault into row1 to row22, one entry per row; index 0 is
    ''' not read here. BeginDataUpdate/EndDataUpdate hold off grid updates so the 22 assignments are
    ''' applied together.
    ''' </summary>
    Private Sub SimpleButton4_Click(sender As Object, e As EventArgs) Handles SimpleButton4.Click
        Me.VGridControl1.BeginDataUpdate()
        row1.Properties.Value = MMain.NT.ColoriDefault(1)
        row2.Properties.Value = MMain.NT.ColoriDefault(2)
        row3.Properties.Value = MMain.NT.ColoriDefault(3)
        row4.Properties.Value = MMain.NT.ColoriDefault(4)
        row5.Properties.Value = MMain.NT.ColoriDefault(5)
        row6.Properties.Value = MMain.NT.ColoriDefault(6)
        row7.Properties.Value = MMain.NT.ColoriDefault(7)
        row8.Properties.Value = MMain.NT.ColoriDefault(8)
        row9.Properties.Value = MMain.NT.ColoriDefault(9)
        row10.Properties.Value = MMain.NT.ColoriDefault(10)
        row11.Properties.Value = MMain.NT.ColoriDefault(11)
        row12.Properties.Value = MMain.NT.ColoriDefault(12)
        row13.Properties.Value = MMain.NT.ColoriDefault(13)
        row14.Properties.Value = MMain.NT.ColoriDefault(14)
        row15.Properties.Value = MMain.NT.ColoriDefault(15)
        row16.Properties.Value = MMain.NT.ColoriDefault(16)
        row17.Properties.Value = MMain.NT.ColoriDefault(17)
        row18.Properties.Value = MMain.NT.ColoriDefault(18)
        row19.Properties.Value = MMain.NT.ColoriDefault(19)
        row20.Properties.Value = MMain.NT.ColoriDefault(20)
        row21.Properties.Value = MMain.NT.ColoriDefault(21)
        row22.Properties.Value = MMain.NT.ColoriDefault(22)
        Me.VGridControl1.EndDataUpdate()
    End Sub

    Private Sub RepositoryItemButtonEdit1_ButtonPressed(sender As Object, e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) Handles RepositoryItemButtonEdit1.ButtonPressed
        Dim f As New FolderBrowserDialog

        ' The chosen path goes into whichever VGridControl2 row has focus, which is the row whose
        ' editor raised the event. Cancel leaves the value unchanged.
        If f.ShowDialog() = DialogResult.OK Then Me.VGridControl2.FocusedRow.Properties.Value = f.SelectedPath
    End Sub

    Private Sub SimpleButton3_Click(sender As Object, e As EventArgs) Handles SimpleButton3.Click
        ' A False result shows the message held in MMain.Errore after the call.
        If MMain.NT.LinkRedirect("setting", MMain.Errore) = False Then MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
    End Sub

    ''' <summary>
    ''' Compares the focused row with row35, row38, row34 and row54 in turn. Each branch ends with
    ''' Exit Sub or is the last one, so at most one job runs, and a row matching none of them does
    ''' nothing. An exception that escapes a branch is caught at the end and reported with code
    ''' E329B.
    ''' </summary>
    Private Sub RepositoryItemHyperLinkEdit2_Click(sender As Object, e As EventArgs) Handles RepositoryItemHyperLinkEdit2.Click
        Try

            If Me.VGridControl2.FocusedRow.Equals(row35) Then
                ' Answering No stops the export before any folder dialog opens.
                If MMain.NT.CBOX(MMain.NT.TR("EXPORTALLFILE?"), FMessaggio.TipoPulsanti.SINO, FMessaggio.TipoIcona.Domanda, "OK") = FMessaggio.TipoMessaggio.No Then Exit Sub
                Dim f As New FolderBrowserDialog
                f.ShowDialog()
                ' Cancelling the dialog leaves SelectedPath empty, which ends the export here.
                If f.SelectedPath = "" Then Exit Sub
                Dim percorso As String = f.SelectedPath
                ' The target must have no files and no subfolders; both checks show the same
                ' message. So the exported tree is never merged with existing content.
                If System.IO.Directory.GetFiles(percorso).Count > 0 Then
                    MMain.FM.VisualizzaErrore(MMain.NT.TR("EMPTYFOLDER!"))
                    Exit Sub
                End If
                If System.IO.Directory.GetDirectories(percorso).Count > 0 Then
                    MMain.FM.VisualizzaErrore(MMain.NT.TR("EMPTYFOLDER!"))
                    Exit Sub
                End If


                Dim percorsodati As String = ""
                Dim titolo As String = ""
                Dim nomefile As String = ""
                ' Each key has the form "table|field", for example "orders|photo", which Split
                ' turns into arraycampo(0)="orders" and arraycampo(1)="photo". The value gives the
                ' field type.
                Dim campifile As System.Collections.Generic.Dictionary(Of String, CDati.TipoCampo) = MMain.NT.Sistema.ElencoCampiFileImmagini
                Dim elencocampi As New List(Of String)(campifile.Keys)

                For Each campo As String In elencocampi
                    ' Signature fields are left out of the export; all other field types in the
                    ' map are exported.
                    If campifile(campo) <> CDati.TipoCampo.Firma Then
                        Dim arraycampo() As String = Split(campo, "|")
                        ' Only rows with eli=0 are read, in IND order.
                        Dim dt As System.Data.DataTable = MMain.NT.Sistema.Tabella("SELECT * FROM " & arraycampo(0) & " WHERE eli=0 ORDER BY IND")

                        For Each r As System.Data.DataRow In dt.Rows
                            ' An empty field value means the row has no file attached, so it is
                            ' passed over.
                            If r.Item(arraycampo(1)) <> "" Then

                                Try
                                    ' The field holds a JSON object whose gguidfile key names the
                                    ' stored file; a nomefile key is optional. If parsing fails or
                                    ' gguidfile is missing, the inner catch drops only that row,
                                    ' and the loop goes on.
                                    Dim x As Dictionary(Of String, Object) = Newtonsoft.Json.JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(r.Item(arraycampo(1)))
                                    Dim gguidfile As String = Trim(x("gguidfile"))
                                    Dim buffer() As Byte = MMain.DB.RecuperaFile(MMain.NT.Sistema, arraycampo(0), gguidfile)
                                    ' When the buffer is Nothing, no folder is created and nothing
                                    ' is written for this row.
                                    If Not IsNothing(buffer) Then
                                        ' The output layout is target\table\title\field_file, for
                                        ' example target\orders\<title>\photo_front.png. Table and
                                        ' title pass through RimpiazzaCaratteriVietati before they
                                        ' are used as folder names.
                                        percorsodati = percorso & "\" & MMain.NT.RimpiazzaCaratteriVietati(arraycampo(0))
                                        If Not System.IO.Directory.Exists(percorsodati) Then System.IO.Directory.CreateDirectory(percorsodati)
                                        titolo = MMain.DB.CreaTitolo(MMain.NT.Sistema, arraycampo(0), r)
                                        ' When CreaTitolo returns only the table name, the row's
                                        ' gguid becomes the folder name, so each record gets its
                                        ' own folder.
                                        If titolo = arraycampo(0) Then titolo = r.Item("gguid")
                                        percorsodati = percorsodati & "\" & MMain.NT.RimpiazzaCaratteriVietati(titolo)
                                        If Not System.IO.Directory.Exists(percorsodati) Then System.IO.Directory.CreateDirectory(percorsodati)

                                        If x.ContainsKey("nomefile") Then
                                            Dim pp As CPocketSell.DatPercorsoFile = MMain.NT.SmontaPercorso(x("nomefile"))
                                            ' The field-name prefix keeps files from two fields of
                                            ' the same record apart in a shared folder.
                                            nomefile = arraycampo(1) & "_" & pp.NomeFileCompleto
                                        Else
                                            ' Without nomefile, File fields are saved with a
                                            ' ".UNKNOW" extension and every other type with
                                            ' ".jpg".
                                            If campifile(campo) = CDati.TipoCampo.File Then
                                                nomefile = arraycampo(1) & ".UNKNOW"
                                            Else
                                                nomefile = arraycampo(1) & ".jpg"
                                            End If
                                        End If
                                        ' WriteAllBytes replaces any file of the same name already
                                        ' written earlier in this run.
                                        System.IO.File.WriteAllBytes(percorsodati & "\" & nomefile, buffer)
                                    End If
                                Catch ex As Exception

                                End Try


                            End If
                        Next

                    End If
                Next

                ' The confirmation appears even when some rows were skipped by the inner catch.
                MMain.FM.VisualizzaConferma(MMain.NT.TR("ENDEXPORTFILE"))
                Exit Sub
            End If


            If Me.VGridControl2.FocusedRow.Equals(row38) Then
                ' The wait cursor is set before the question, so the No path puts the default
                ' cursor back itself.
                Me.Cursor = Cursors.WaitCursor
                If MMain.NT.CBOX(MMain.NT.TR("PROCEDE"), FMessaggio.TipoPulsanti.SINO, FMessaggio.TipoIcona.Domanda, "OK") = FMessaggio.TipoMessaggio.No Then Me.Cursor = Cursors.Default : Exit Sub
                Dim elenco As New List(Of Object())
                Dim campifile As System.Collections.Generic.Dictionary(Of String, CDati.TipoCampo) = MMain.NT.Sistema.ElencoCampiFileImmagini
                Dim elencocampi As New List(Of String)(campifile.Keys)
                For Each campo As String In elencocampi
                    ' Only image and signature fields get thumbnails.
                    If (campifile(campo) = CDati.TipoCampo.Immagine Or campifile(campo) = CDati.TipoCampo.Firma) Then
                        Dim arraycampo() As String = Split(campo, "|")
                        ' gguid is selected together with the field so the later UPDATE can target
                        ' the same record.
                        Dim dt As System.Data.DataTable = MMain.NT.Sistema.Tabella("SELECT gguid," & arraycampo(1) & " FROM " & arraycampo(0) & " WHERE eli=0 ORDER BY IND")

                        For Each r As System.Data.DataRow In dt.Rows
                            If r.Item(arraycampo(1)) <> "" Then
                                Try
                                    Dim x As Dictionary(Of String, Object) = Newtonsoft.Json.JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(r.Item(arraycampo(1)))
                                    Dim gguidfile As String = Trim(x("gguidfile"))
                                    ' Looks up the lo_file row for this file, doubling single
                                    ' quotes inside the guid literal.
                                    Dim dt2 As DataTable = MMain.NT.Sistema.Tabella("select [file],[filename] FROM lo_file WHERE gguidrif='" & Replace(gguidfile, "'", "''") & "'")
                                    ' With a lo_file row, the file is queued only if its file
                                    ' column is not null or "<gguidfile>.filenios4" exists in
                                    ' PercorsoSalvataggioFile. Without a lo_file row, it is queued
                                    ' anyway, named from the JSON nomefile or "".
                                    If dt2.Rows.Count > 0 Then
                                        Dim ce As Boolean = False
                                        If Not IsDBNull(dt2.Rows(0).Item("file")) Then ce = True
                                        If ce = False Then
                                            If MMain.NT.Sistema.PercorsoSalvataggioFile <> "" Then
                                                If System.IO.Directory.Exists(MMain.NT.Sistema.PercorsoSalvataggioFile) Then
                                                    If System.IO.File.Exists(MMain.NT.Sistema.PercorsoSalvataggioFile & "\" & gguidfile & ".filenios4") Then
                                                        ce = True
                                                    End If
                                                End If
                                            End If
                                        End If
                                        ' Entry layout: 0 table, 1 gguidfile, 2 file name, 3 field
                                        ' type, 4 field name, 5 record gguid. The loop below reads
                                        ' entries 0, 1, 4 and 5.
                                        If ce = True Then elenco.Add({arraycampo(0), gguidfile, dt2.Rows(0).Item("filename"), campifile(campo), arraycampo(1), r.Item("gguid")})
                                    Else
                                        elenco.Add({arraycampo(0), gguidfile, If(x.ContainsKey("nomefile"), x("nomefile"), ""), campifile(campo), arraycampo(1), r.Item("gguid")})
                                    End If

                                Catch ex As Exception

                                End Try


                            End If
                        Next

                    End If
                Next

                ' The counter is 1-based, so the third of ten entries shows "(3/10)" in
                ' NavButton2.
                Dim conta As Integer = 1
                For Each r() As Object In elenco
                    MMain.FM.TileNavPane1.BeginUpdate()
                    MMain.FM.TileNavPane1.Appearance.BackColor = Color.DarkOrange
                    MMain.FM.NavButton2.Caption = MMain.NT.TR("ELABDATASYNC") & " (" & conta.ToString & "/" & elenco.Count.ToString & ")"
                    MMain.FM.TileNavPane1.EndUpdate()
                    ' Refresh repaints the pane at once, because this loop runs in the click
                    ' handler and keeps the UI thread busy until it ends.
                    MMain.FM.TileNavPane1.Refresh()
                    Dim buffer() As Byte = MMain.DB.RecuperaFile(MMain.NT.Sistema, r(0), r(1))
                    ' A Nothing or zero-length buffer is skipped, and the counter still moves on.
                    If Not IsNothing(buffer) AndAlso buffer.Length > 0 Then

                        Dim ms As New System.IO.MemoryStream(buffer)
                        Dim immaginetrovata As Image
                        Dim newimage As Image
                        immaginetrovata = System.Drawing.Image.FromStream(ms)
                        newimage = New System.Drawing.Bitmap(ms)
                        ' Both the width and the height limit passed to ScalaImmagine are
                        ' DimensioneThumb.
                        Dim newimage2 As Image = MMain.NT.ScalaImmagine(newimage, MMain.NT.Sistema.DimensioneThumb, MMain.NT.Sistema.DimensioneThumb, False)
                        ' The target column is "thumb_" plus the field name, so field photo
                        ' updates thumb_photo in the record's own table.
                        Dim qu As String = "UPDATE " & r(0) & " SET thumb_" & r(4) & "=@immagine WHERE gguid=@gguid"
                        ' For SQLServer the named markers become "?". OLE DB then binds by
                        ' position, so the image parameter must be added before the gguid
                        ' parameter, matching their order in the text.
                        If MMain.NT.Sistema.TipoDB = CDati.TipoDataBase.SQLServer Then qu = Replace(Replace(qu, "@immagine", "?"), "@gguid", "?")
                        Dim cmd As New System.Data.OleDb.OleDbCommand(qu, MMain.NT.Sistema.CN)
                        Dim b() As Byte = MMain.NT.BufferImmagine(newimage2)
                        Dim p2 As New System.Data.OleDb.OleDbParameter("@immagine", SqlDbType.Image)
                        p2.Value = b
                        cmd.Parameters.Add(p2)
                        Dim p3 As New System.Data.OleDb.OleDbParameter("@gguid", System.Data.OleDb.OleDbType.VarWChar)
                        p3.Value = r(5)
                        cmd.Parameters.Add(p3)
                        ' Runs on the connection MMain.NT.Sistema.CN, which must already be open
                        ' for ExecuteNonQuery.
                        cmd.ExecuteNonQuery()
                        newimage2.Dispose()
                        newimage.Dispose()
                        immaginetrovata.Dispose()
                        ms.Dispose()
                    End If
                    conta = conta + 1
                Next
                ' After the loop, CaricaSezioniEsterne and GeneraMenu(True) are called, the same
                ' sequence that follows the download branch below.
                MMain.NT.Sistema.CaricaSezioniEsterne(MMain.Errore)
                MMain.FM.GeneraMenu(True, MMain.Errore)
                Me.Cursor = Cursors.Default
                MMain.FM.VisualizzaConferma(MMain.NT.TR("OPERATIONPERFORMED"))
                Exit Sub
            End If

            If Me.VGridControl2.FocusedRow.Equals(row34) Then
                If MMain.NT.CBOX(MMain.NT.TR("DOWNLOADALLFILE?"), FMessaggio.TipoPulsanti.SINO, FMessaggio.TipoIcona.Domanda, "OK") = FMessaggio.TipoMessaggio.No Then Exit Sub
                Dim campifile As System.Collections.Generic.Dictionary(Of String, CDati.TipoCampo) = MMain.NT.Sistema.ElencoCampiFileImmagini
                ' The whole field map goes to ScaricaTuttiIFile. On False its message is shown,
                ' and the reload and confirmation are skipped.
                If MMain.FM.ScaricaTuttiIFile(campifile, MMain.Errore) = False Then
                    MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                    Exit Sub
                End If
                MMain.NT.Sistema.CaricaSezioniEsterne(MMain.Errore)
                MMain.FM.GeneraMenu(True, MMain.Errore)
                MMain.FM.VisualizzaConferma(MMain.NT.TR("ALLFILERECEIVE"))
                Exit Sub
            End If

            If Me.VGridControl2.FocusedRow.Equals(row54) Then
                If MMain.NT.CBOX(MMain.NT.TR("CONFIRMUPLOADALLFILE"), FMessaggio.TipoPulsanti.SINO, FMessaggio.TipoIcona.Domanda, "OK") = FMessaggio.TipoMessaggio.No Then Exit Sub
                ' Sets tid to the value from NTID on every lo_file row with a nonempty gguidrif. A
                ' failure here is shown, but the sync below still runs.
                If MMain.NT.Sistema.EseguiSQL("UPDATE lo_file SET tid=" & MMain.NT.NTID().ToString & " WHERE gguidrif<>''", MMain.Errore, "SYNCIM", True) = False Then
                    MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                End If

                ' Progress appears through the same NavButton2 and TileNavPane1 that the thumbnail
                ' loop uses.
                If MMain.FM.SincronizzaMAIN(MMain.Errore, MMain.FM.NavButton2, MMain.FM.TileNavPane1, False, False) = False Then
                    MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                Else
                    MMain.FM.VisualizzaConferma(MMain.NT.TR("SYNCCOMPLETE"))
                    MMain.FM.AggiornaTitoloForm()
                End If
            End If


        Catch ex As Exception
            ' The cursor is reset because the row38 branch may have left the wait cursor on when
            ' the exception was thrown.
            Me.Cursor = Cursors.Default
            MMain.Errore.CodiceErrore = "E329B"
            MMain.Errore.MessaggioErrore = ex.Message
            MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
        End Try

    End Sub

    Private Sub RepositoryItemHyperLinkEdit3_Click(sender As Object, e As EventArgs) Handles RepositoryItemHyperLinkEdit3.Click
        ' Process.Start opens LinkUpdate through the shell.
        System.Diagnostics.Process.Start(MMain.LinkUpdate)
    End Sub

    Private Sub RepositoryItemButtonEdit2_ButtonPressed(sender As Object, e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) Handles RepositoryItemButtonEdit2.ButtonPressed
        ' Tag 0 opens the table picker; Index 1 clears the table and both field rows.
        If e.Button.Tag = 0 Then
            Dim f As New FSceltaSuTabella
            f.Text = MMain.NT.TR("SELECTTABLE")
            ' The picker grid gets two text columns, tablename and tablelabel. If
            ' AggiungiColonnaGriglia returns Nothing, its message is shown and the picker is not
            ' opened.
            If IsNothing(MMain.DB.AggiungiColonnaGriglia(MMain.NT.Sistema, f.CTabella1.VistaGriglia, f.CTabella1, New CDati.CCampo(CDati.TipoCampo.Testo, "tablename", MMain.NT.TR("TABLE"), 100), True, MMain.Errore, False)) Then MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore) : Exit Sub
            If IsNothing(MMain.DB.AggiungiColonnaGriglia(MMain.NT.Sistema, f.CTabella1.VistaGriglia, f.CTabella1, New CDati.CCampo(CDati.TipoCampo.Testo, "tablelabel", MMain.NT.TR("LABEL"), 100), True, MMain.Errore, False)) Then MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore) : Exit Sub
            f.SelezioneSingola = True
            ' Lists tables with eli=0. The brackets make the underscore literal, so only names
            ' starting with "so_" are excluded, not every name starting with "so" plus one
            ' character.
            f.CTabella1.TabellaDati = MMain.NT.Sistema.Tabella("SELECT * FROM so_tables WHERE eli=0 AND tablename NOT LIKE 'so[_]%' ORDER BY tablename")
            f.ShowDialog()
            ' Closing the picker with X leaves row49 as it was.
            If f.ChiusoConX Then Exit Sub
            Me.VGridControl3.BeginDataUpdate()
            Me.row49.Properties.Value = f.RigaSelezionata.Item("tablename")
            Me.VGridControl3.EndDataUpdate()

        End If
        If e.Button.Index = 1 Then
            Me.VGridControl3.BeginDataUpdate()
            ' The field rows are cleared with the table, since they name fields of that table.
            Me.row49.Properties.Value = ""
            Me.row50.Properties.Value = ""
            Me.row51.Properties.Value = ""
            Me.VGridControl3.EndDataUpdate()
        End If
    End Sub

    Private Sub RepositoryItemButtonEdit3_ButtonPressed(sender As Object, e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) Handles RepositoryItemButtonEdit3.ButtonPressed
        If e.Button.Tag = 0 Then
            ' A field can only be picked once row49 holds a table name.
            If Me.row49.Properties.Value = "" Then MMain.FM.VisualizzaErrore(MMain.NT.TR("SELTABLETRAD")) : Exit Sub
            ' SceltaCampo is offered the text fields of the chosen table; an empty result means
            ' nothing was picked, and row50 keeps its value.
            Dim p As String = MMain.NT.SceltaCampo(Me.row49.Properties.Value, MMain.NT.Sistema.ElencoCampiTesto(Me.row49.Properties.Value))
            If p <> "" Then
                Me.VGridControl3.BeginDataUpdate()
                ' The field name is stored in square brackets, so name becomes [name].
                Me.row50.Properties.Value = "[" & p & "]"
                Me.VGridControl3.EndDataUpdate()
            End If
        End If

        ' Tag 1 clears only row50, leaving the table and row51 as they are.
        If e.Button.Tag = 1 Then
            Me.VGridControl3.BeginDataUpdate()
            Me.row50.Properties.Value = ""
            Me.VGridControl3.EndDataUpdate()
        End If
    End Sub

    Private Sub RepositoryItemButtonEdit4_ButtonPressed(sender As Object, e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) Handles RepositoryItemButtonEdit4.ButtonPressed
        If e.Button.Tag = 0 Then
            ' Same flow as the row50 picker, but the result goes to row51.
            If Me.row49.Properties.Value = "" Then MMain.FM.VisualizzaErrore(MMain.NT.TR("SELTABLETRAD")) : Exit Sub
            Dim p As String = MMain.NT.SceltaCampo(Me.row49.Properties.Value, MMain.NT.Sistema.ElencoCampiTesto(Me.row49.Properties.Value))
            If p <> "" Then
                Me.VGridControl3.BeginDataUpdate()
                Me.row51.Properties.Value = "[" & p & "]"
                Me.VGridControl3.EndDataUpdate()
            End If
        End If

        ' Tag 1 clears only row51.
        If e.Button.Tag = 1 Then
            Me.VGridControl3.BeginDataUpdate()
            Me.row51.Properties.Value = ""
            Me.VGridControl3.EndDataUpdate()
        End If

    End Sub
End Class
