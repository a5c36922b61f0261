' Prepares data for printing with TX Text Control and stores it. It colors or resizes a field's
' text when a row's control column meets a rule, and finds the bytes for "thumb_" image columns in
' the local database, a cloud download or the row itself. It also swaps an image for a blank
' placeholder of the same size and copies extra tables into a print database by inserting rows and
' then updating them in batches. Stampa assigns SistemaLocale, which RecuperaImmagine reads.
' ScaricaImmagine keeps the user's cloud-download answer, so the question is asked only once while
' it stays set.
Imports System.Data.OleDb
Imports System.IO
Imports Newtonsoft
Imports Newtonsoft.Json

Partial Friend Class CStampa

    ''' <summary>
    ''' Formats the field's text span when the row's CampoControllo value meets the rule in
    ''' Formattazione. It returns silently on a null row or when either column is missing. Any
    ''' exception is swallowed, so a rule that cannot be evaluated leaves the field as it was.
    ''' </summary>
    Private Sub FormattaCampo(Testo As TXTextControl.TextControl, TestoCampo As TXTextControl.TextField, Formattazione As FormattazioneCampo, Riga As DataRow)
        Try
            If IsNothing(Riga) Then
                Exit Sub
            End If
            ' Both Campo and CampoControllo must exist in the table, although only CampoControllo
            ' is compared.
            If Riga.Table.Columns.Contains(Formattazione.Campo) And Riga.Table.Columns.Contains(Formattazione.CampoControllo) Then
                Dim Valore1 As Object = Formattazione.Valore1
                Dim Valore2 As Object = Formattazione.Valore2
                ' String columns compare against the raw Valore1/Valore2. Date columns need a
                ' non-null cell and a Valore1 that parses as a date. Any other type goes through
                ' Val, which stops at the first character it can't read, so "12,5" becomes 12.
                If Not Riga.Table.Columns(Formattazione.CampoControllo).DataType.ToString = "System.String" Then
                    If Riga.Table.Columns(Formattazione.CampoControllo).DataType.ToString = "System.DateTime" Then
                        If IsDBNull(Riga.Item(Formattazione.CampoControllo)) Then
                            Exit Sub
                        End If
                        If Not IsDate(Valore1) Then
                            Exit Sub
                        End If
                        Valore1 = CDate(Valore1)
                        ' Valore2 is converted only when it is a non-empty date; it matters only
                        ' for rules 7 and 8.
                        If (Valore2 <> "" And IsDate(Valore2)) Then
                            Valore2 = CDate(Valore2)
                        End If
                    Else
                        Valore1 = Val(Formattazione.Valore1)
                        Valore2 = Val(Formattazione.Valore2)
                    End If
                End If
                Dim ApplicaFormattazione As Boolean = False
                ' Regola codes run from 1 to 9; any other code leaves ApplicaFormattazione False.
                ' The comparisons are late-bound Object comparisons between the cell and the
                ' converted values.
                Select Case Formattazione.Regola
                    Case 1 'uguale
                        If Riga.Item(Formattazione.CampoControllo) = Valore1 Then
                            ApplicaFormattazione = True
                        End If
                    Case 2 'Diverso
                        If Riga.Item(Formattazione.CampoControllo) <> Valore1 Then
                            ApplicaFormattazione = True
                        End If
                    Case 3 'Minore
                        If Riga.Item(Formattazione.CampoControllo) < Valore1 Then
                            ApplicaFormattazione = True
                        End If
                    Case 4 'Minore Uguale
                        If Riga.Item(Formattazione.CampoControllo) <= Valore1 Then
                            ApplicaFormattazione = True
                        End If
                    Case 5 'Maggiore
                        If Riga.Item(Formattazione.CampoControllo) > Valore1 Then
                            ApplicaFormattazione = True
                        End If
                    Case 6 'Maggiore Uguale
                        If Riga.Item(Formattazione.CampoControllo) >= Valore1 Then
                            ApplicaFormattazione = True
                        End If
                    Case 7 ' Compreso
                        ' Inclusive range: with Valore1 10 and Valore2 20, cells 10 and 20 match
                        ' and 21 does not.
                        If Riga.Item(Formattazione.CampoControllo) >= Valore1 And Riga.Item(Formattazione.CampoControllo) <= Valore2 Then
                            ApplicaFormattazione = True
                        End If
                    Case 8 'Escluso
                        ' Strict complement of rule 7: with the same bounds, 9 and 21 match and 10
                        ' does not.
                        If Riga.Item(Formattazione.CampoControllo) < Valore1 Or Riga.Item(Formattazione.CampoControllo) > Valore2 Then
                            ApplicaFormattazione = True
                        End If
                    Case 9 'Contiene
                        ' CStr of a DBNull cell throws; the catch then leaves the field
                        ' unformatted.
                        If CStr(Riga.Item(Formattazione.CampoControllo)).Contains(Valore1) Then
                            ApplicaFormattazione = True
                        End If
                End Select
                If ApplicaFormattazione Then
                    ' TextField.Start counts from one while Selection.Start counts from zero, so
                    ' one is subtracted to cover exactly the field's characters.
                    Testo.Selection.Start = TestoCampo.Start - 1
                    Testo.Selection.Length = TestoCampo.Length
                    Testo.Selection.ForeColor = Formattazione.Colore
                    ' A Dimensione of 0 keeps the current size; otherwise it is multiplied by 10,
                    ' so 12 gives a FontSize of 120.
                    If Formattazione.Dimensione <> 0 Then
                        Testo.Selection.FontSize = Formattazione.Dimensione * 10
                    End If
                    ' Stile 1 sets bold and 2 sets italic; other values add neither, and the two
                    ' are never combined.
                    If Formattazione.Stile = 1 Then
                        Testo.Selection.Bold = True
                    End If
                    If Formattazione.Stile = 2 Then
                        Testo.Selection.Italic = True
                    End If
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' For a "thumb_X" column, column X holds JSON with "gguidfile" and "nomefile". The image is
    ''' looked up in the local database, possibly downloaded in cloud mode, and otherwise taken from
    ''' the row's thumb column. Other names simply return the row value. A missing column gives
    ''' Nothing, and an exception gives E164A with Nothing.
    ''' </summary>
    Public Function RecuperaImmagine(RigaDati As DataRow, Nometabella As String, NomeCampo As String, ByRef errore As CPocketSell.CErrore) As Object
        Dim Riga As DataRow = RigaDati
        Dim NT As CPocketSell = MMain.NT
        Dim DB As CDati = MMain.DB
        errore.Reset()
        Try
            ' Mid counts from one: "thumb_logo" gives the description column "logo".
            If Mid(NomeCampo, 1, 6) = "thumb_" Then
                Dim NomeCampoImmagine As String = Mid(NomeCampo, 7)
                If Riga.Table.Columns.Contains(NomeCampoImmagine) And Riga.Table.Columns.Contains(NomeCampo) Then
                    If NT.CheckStringDBNull(Riga(NomeCampoImmagine)) <> "" Then
                        Dim InfoImmagine As Dictionary(Of String, Object)
                        ' Backslashes are doubled before parsing so Windows paths stored in the
                        ' JSON don't act as escape sequences; C:\img is read as C:\img.
                        InfoImmagine = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(Replace(Riga.Item(NomeCampoImmagine), "\", "\\"))
                        If Not IsNothing(InfoImmagine) Then
                            'si prova a recuperare l'immagine dal db
                            Dim ImmagineDB() As Byte = DB.RecuperaFile(SistemaLocale, "", InfoImmagine("gguidfile"))
                            If IsNothing(ImmagineDB) Then
                                'si controlla se si è in cloud
                                If SistemaLocale.Cloud Then
                                    ' 0 means the user hasn't been asked yet. The first missing
                                    ' image in cloud mode asks, and later calls reuse 1 (download)
                                    ' or 2 (skip). With 2, nothing is returned here and the
                                    ' function ends with Nothing.
                                    If ScaricaImmagine = 0 Then
                                        'chiede se scaricare immagine
                                        'la chiede all'inizio della stampa e poi imposta la scaricaimmagine ad 1 se risponde si e a 2 se risponde no
                                        If NT.CBOX(NT.TR("IMAGECLOUD?"), FMessaggio.TipoPulsanti.SINO, FMessaggio.TipoIcona.Domanda, "OK") = FMessaggio.TipoMessaggio.No Then
                                            ScaricaImmagine = 2
                                        Else
                                            ScaricaImmagine = 1
                                        End If
                                    End If
                                    If ScaricaImmagine = 1 Then
                                        'scarica l'immagine dal server e la salva in locale
                                        'immagine direttamente dal server
                                        Dim Sincro As New CSincro
                                        ' Downloads the file for the current account; errore
                                        ' receives the sync result.
                                        Dim ImmagineSerer() As Byte = Sincro.ScaricaFile(MMain.NT.AccountMCP(MMain.NT.AccountAttuale), SistemaLocale, Nometabella, InfoImmagine("gguidfile").ToString, False, errore)
                                        ' A failed download falls back to whatever is already in
                                        ' the row's thumb column.
                                        If IsNothing(ImmagineSerer) And errore.CodiceErrore <> "E000" Then
                                            Return RigaDati.Item(NomeCampo)
                                        End If
                                        ' The downloaded bytes are stored locally under the same
                                        ' gguidfile so the next RecuperaFile finds them. The
                                        ' result of InserisciFile is not checked, and the
                                        ' downloaded bytes are returned either way.
                                        Using StreamImmagine As New IO.MemoryStream(ImmagineSerer), Immagine As Image = Image.FromStream(StreamImmagine)
                                            DB.InserisciFile(NT.Sistema, Nometabella, InfoImmagine("gguidfile").ToString, InfoImmagine("nomefile").ToString, Immagine, CDati.CTEMPFile.TipoFile.Immagine, NT.NTID, errore)
                                        End Using
                                        Return ImmagineSerer
                                    End If
                                Else
                                    'non si è in cloud ma sul terminale locale
                                    If IsNothing(ImmagineDB) Then
                                        ' Outside the cloud, the row's own thumb bytes are used
                                        ' when present; otherwise ImmagineDB, which is Nothing
                                        ' here, is returned.
                                        If IsDBNull(RigaDati.Item(NomeCampo)) = False Then
                                            Return RigaDati.Item(NomeCampo)
                                        Else
                                            Return ImmagineDB
                                        End If
                                    End If
                                End If
                            Else
                                Return ImmagineDB
                            End If
                        Else
                            ' The JSON parsed to Nothing, so the plain column value is used.
                            If Riga.Table.Columns.Contains(NomeCampo) Then
                                Return Riga.Item(NomeCampo)
                            End If
                        End If
                    Else
                        ' An empty description means there is no stored file, so the row value is
                        ' used.
                        If Riga.Table.Columns.Contains(NomeCampo) Then
                            Return Riga.Item(NomeCampo)
                        End If
                    End If
                Else
                    If Riga.Table.Columns.Contains(NomeCampo) Then
                        Return Riga.Item(NomeCampo)
                    End If
                End If
            Else
                If RigaDati.Table.Columns.Contains(NomeCampo) Then
                    Return RigaDati.Item(NomeCampo)
                End If
            End If
        Catch ex As Exception
            ' Any failure, including bad JSON or undecodable image bytes, ends here with Nothing.
            errore.CodiceErrore = "E164A"
            errore.MessaggioErrore = ex.Message
            Return Nothing
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Replaces CampoImmagine with the vuoto32 resource scaled to the same displayed size, keeping
    ''' its placement.
    ''' </summary>
    Private Sub ImmagineBianca(ByRef Testo As TXTextControl.TextControl, ByRef CampoImmagine As TXTextControl.Image)

        Dim ImmaginevuotoMini As System.Drawing.Image = My.Resources.Resources.vuoto32
        ' Size is in twips; dividing by 15 gives pixels at 96 dpi, and the percent scaling is then
        ' applied. For example, 3000 twips at 50% gives 3000/15/100*50 = 100 pixels.
        Dim H As Integer = CampoImmagine.Size.Height / 15 / 100 * CampoImmagine.VerticalScaling
        Dim W As Integer = CampoImmagine.Size.Width / 15 / 100 * CampoImmagine.HorizontalScaling
        Dim ImmagineMiniStampare As System.Drawing.Image = MMain.NT.ScalaImmagine(ImmaginevuotoMini, W, H, True)
        ' Position, text position and mode are read before Remove, since the original image leaves
        ' the document.
        Dim X = CampoImmagine.Location.X
        Dim Y = CampoImmagine.Location.Y
        Dim Z = CampoImmagine.TextPosition
        Dim InsMode = CampoImmagine.InsertionMode
        Testo.Images.Remove(CampoImmagine)
        Dim ImmaginePV As New TXTextControl.Image(ImmagineMiniStampare)
        ' Images that flow as characters go back at the same text position; others go back at the
        ' same point with the same insertion mode.
        If InsMode <> TXTextControl.ImageInsertionMode.AsCharacter Then
            Testo.Images.Add(ImmaginePV, New Point(X, Y), InsMode)
        Else
            Testo.Images.Add(ImmaginePV, Z)
        End If
    End Sub

    ''' <summary>
    ''' Copies every non-deleted row of Tabella into NomeTabella. Each row is inserted as a skeleton
    ''' with key, parent, tap and order index, and its columns are then set through UPDATE
    ''' statements. It returns False at the first failing statement, with errore as set by
    ''' EseguiSQL, or E165 on an exception.
    ''' </summary>
    Public Function SalvaTabellaAggiuntivaPerStampa(Sistema As CSistema, Tabella As DataTable, NomeTabella As String, GGUIDP As String, TAP As String, ByRef errore As CPocketSell.CErrore) As Boolean
        errore.Reset()
        ' SALVA T2, T3, T4 ECC
        Try

            Dim SQL As String = ""
            Dim GGUID As String = ""
            Dim CNTB As Integer = 0
            For Each Riga As DataRow In Tabella.Rows
                If Riga.RowState = DataRowState.Deleted Then
                    Continue For
                End If
                ' CNTB counts only rows that are kept, starting at 1, and is written to ind so the
                ' row order is preserved.
                CNTB += 1
                ' An empty gguid or one exactly 6 characters long gets a new Guid; any other value
                ' is reused as the key.
                If Riga.Item("gguid") = "" Or Len(Riga.Item("gguid")) = 6 Then
                    Dim id As Guid = Guid.NewGuid()
                    GGUID = id.ToString
                Else
                    GGUID = Riga.Item("gguid")
                End If
                ' The skeleton sets dsp and dsc to empty and dsq1 and dsq2 to 0; the later UPDATEs
                ' overwrite any of these that exist as columns in Tabella.
                If Not EseguiSQL("INSERT INTO " & NomeTabella & "(gguid,gguidp,tap,tid,ut,ind,dsp,dsc,dsq1,dsq2,utc,tidc) VALUES ('" & Replace(GGUID, "'", "''") & "','" & Replace(GGUIDP, "'", "''") & "','" & Replace(TAP, "'", "''") & "'," & MMain.NT.NTID() & ",'" & Replace(MMain.NT.Sistema.NomeUtente, "'", "''") & "'," & CNTB.ToString & ",'','',0,0,'" & MMain.NT.CONVAP(Sistema.NomeUtente) & "'," & MMain.NT.NTID & ")", errore) Then Return False
                SQL = "UPDATE " & NomeTabella & " SET "
                Dim UPDATE = False, CNTR As Integer = 0
                For Each C As DataColumn In Tabella.Columns
                    ' Key, parent, user and tap are already set by the INSERT; NN and CC are not
                    ' copied.
                    If C.ColumnName <> "gguid" And C.ColumnName <> "NN" And C.ColumnName <> "CC" And C.ColumnName <> "gguidp" And C.ColumnName <> "ut" And C.ColumnName <> "tap" Then
                        Select Case C.DataType.ToString
                            Case "System.String"
                                ' Nulls are replaced inside Riga itself, so the caller's DataTable
                                ' is changed: strings become "", and numbers and booleans become
                                ' 0.
                                If IsDBNull(Riga(C.ColumnName)) Then
                                    Riga(C.ColumnName) = ""
                                End If
                                UPDATE = True
                                SQL += " [" & C.ColumnName & "]='" & Replace(Riga(C.ColumnName), "'", "''") & "',"
                            Case "System.Double", "System.Int32", "System.Single"
                                If IsDBNull(Riga(C.ColumnName)) Then
                                    Riga(C.ColumnName) = 0
                                End If
                                UPDATE = True
                                ' A decimal comma becomes a dot so the literal is valid SQL: 3,5
                                ' is written as 3.5.
                                SQL += " [" & C.ColumnName & "]=" & Replace(Riga(C.ColumnName).ToString, ",", ".") & ","
                            Case "System.Boolean"
                                If IsDBNull(Riga(C.ColumnName)) Then
                                    Riga(C.ColumnName) = 0
                                End If
                                UPDATE = True
                                SQL += " [" & C.ColumnName & "]=" & MMain.NT.CONVBO(Riga(C.ColumnName)) & ","
                            Case "System.DateTime"
                                UPDATE = True
                                If Not IsDBNull(Riga(C.ColumnName)) Then
                                    ' Dates are written as a 'yyyy-MM-dd HH:mm:ss' literal; a null
                                    ' date becomes NULL.
                                    SQL += " [" & C.ColumnName & "]='" & Format(CDate(Riga(C.ColumnName)), "yyyy-MM-dd HH:mm:ss") & "',"
                                Else
                                    SQL += " [" & C.ColumnName & "]=NULL,"
                                End If
                            ' Only "thumb_" byte columns are stored. They are written at once by a
                            ' separate parameterized command rather than added to the batched SQL.
                            ' A file already in the database is preferred over the row's bytes.
                            Case "System.Byte[]"
                                'si controlla se il campo è una colonna immagine e eventualmente lo si salva nel DB
                                If Not Mid(C.ColumnName, 1, 6) = "thumb_" Then Exit Select
                                Dim NomeCampoImmagine = Mid(C.ColumnName, 7)
                                ' The matching description column must exist; if it doesn't,
                                ' Riga.Item throws and the method returns E165.
                                Dim InfoImmagine As String = Riga.Item(NomeCampoImmagine)
                                If InfoImmagine = "" Then
                                    Exit Select
                                End If
                                Dim ImmagineContainer As Dictionary(Of String, Object) = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(Replace(InfoImmagine, "\", "\\"))
                                If IsNothing(ImmagineContainer) Then Exit Select
                                Dim NomeImmagine As String = ImmagineContainer("gguidfile").ToString
                                'si controlla se l'immagine è inserita nel DB altrimenti la si inserisce
                                Dim ImmagineDB() As Byte = MMain.DB.RecuperaFile(Sistema, NomeTabella, NomeImmagine)
                                If Not IsNothing(ImmagineDB) Then
                                    Dim CMD = "UPDATE " & NomeTabella & " SET thumb_" & NomeCampoImmagine & "=@immagine WHERE GGUID='" & Replace(GGUID, "'", "''") & "'"
                                    ' For SQL Server the OleDb command uses the positional ?
                                    ' marker; other database types keep the named @immagine.
                                    If Sistema.TipoDB = CDati.TipoDataBase.SQLServer Then CMD = Replace(CMD, "@immagine", "?")
                                    Using CMD2 As New OleDbCommand(CMD, MMain.NT.CNPRINTER)
                                        Dim pa1 As OleDbParameter = New OleDbParameter("@immagine", SqlDbType.Image)
                                        pa1.Value = ImmagineDB
                                        CMD2.Parameters.Add(pa1)
                                        CMD2.ExecuteNonQuery()
                                    End Using
                                ElseIf Not IsDBNull(Riga.Item(C.ColumnName)) Then
                                    'si inserisce l'immagine nel database
                                    Dim Immagine = CType(Riga(C.ColumnName), Byte())
                                    Dim CMD = "UPDATE " & NomeTabella & " SET thumb_" & NomeCampoImmagine & "=@immagine WHERE GGUID='" & Replace(GGUID, "'", "''") & "'"
                                    If Sistema.TipoDB = CDati.TipoDataBase.SQLServer Then CMD = Replace(CMD, "@immagine", "?")
                                    Using CMD2 As New OleDbCommand(CMD, MMain.NT.CNPRINTER)
                                        Dim pa1 As OleDbParameter = New OleDbParameter("@immagine", SqlDbType.Image)
                                        pa1.Value = Immagine
                                        CMD2.Parameters.Add(pa1)
                                        CMD2.ExecuteNonQuery()
                                    End Using
                                End If
                            Case Else
                                ' An unhandled type shows a message, and that column is skipped
                                ' while the loop continues.
                                MMain.NT.CBOX("Tipo di dati " & C.DataType.ToString & " non gestito! (SalvaTabellaAggiuntiva)", FMessaggio.TipoPulsanti.OK, FMessaggio.TipoIcona.Errore, "OK")
                        End Select
                        CNTR += 1
                    End If
                    ' Statements are flushed once more than 50 columns have been added: the
                    ' trailing comma is dropped, the WHERE is appended and a new UPDATE is
                    ' started. For 120 copied columns, flushes happen at 51 and 102, and the last
                    ' 18 are written after the loop.
                    If CNTR > 50 And UPDATE = True Then
                        SQL = Mid(SQL, 1, Len(SQL) - 1) & " WHERE gguid='" & Replace(GGUID, "'", "''") & "'"
                        If Not EseguiSQL(SQL, errore) Then Return False
                        CNTR = 0
                        UPDATE = False
                        SQL = "UPDATE " & NomeTabella & " SET "
                    End If
                Next
                ' Writes the columns left over from the last batch; if none were added, no
                ' statement runs.
                If UPDATE = True Then
                    UPDATE = False
                    SQL = Mid(SQL, 1, Len(SQL) - 1) & " WHERE gguid='" & Replace(GGUID, "'", "''") & "'"
                    If Not EseguiSQL(SQL, errore) Then Return False
                End If
            Next
        Catch ex As Exception
            errore.CodiceErrore = "E165"
            errore.MessaggioErrore = ex.Message
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Loads the print definition with key GGUIDStampa that is not marked deleted. It parses its
    ''' "printwindows" JSON and hands it to the Stampa overload with the same arguments. A missing
    ''' definition sets only a message and returns Nothing, and an exception sets E306.
    ''' </summary>
    Public Function Stampa(Sistema As CSistema,
                           GGUIDStampa As String,
                           NomeTabella As String,
                           GGUIDRiferimento As String,
                           ByRef ParametriStampa As Dictionary(Of String, Object),
                           TestStampa As Boolean, ByRef errore As CPocketSell.CErrore,
                           Optional NumeroPagina As Boolean = True) As TXTextControl.TextControl

        Try
            ' Set before anything else, because RecuperaImmagine reads SistemaLocale while the
            ' print is built.
            SistemaLocale = Sistema
            CaricaValute(Sistema)
            Dim TabellaTemp As DataTable = Sistema.Tabella("SELECT * FROM so_prints WHERE eli =0 and gguid='" & Replace(GGUIDStampa, "'", "''") & "'")
            If TabellaTemp.Rows.Count = 0 Then
                errore.MessaggioErrore = "Impossibile trovare la stampa richiesta!"
                Return Nothing
            End If
            Dim StampaScelta As Dictionary(Of String, Object)
            StampaScelta = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(TabellaTemp.Rows(0).Item("printwindows"))
            Return Stampa(Sistema, StampaScelta, NomeTabella, GGUIDRiferimento, ParametriStampa, TestStampa, errore, NumeroPagina)
        Catch ex As Exception
            errore.CodiceErrore = "E306"
            errore.MessaggioErrore = ex.Message
        End Try
        Return Nothing
    End Function

End Class
