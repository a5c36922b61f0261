' Handles the files and images attached to records, and moves records into an archive.
' InserisciFile replaces the lo_file row for a reference GUID and hands the content to
' Sistema.SalvaFile. RecuperaFile reads content back, first from the lo_file [file] column and
' then from a password-protected zip under Sistema.PercorsoSalvataggioFile.
' RecuperaEScaricaImmagine works on top of that lookup: in cloud mode it downloads a missing
' image, stores it through InserisciFile and rewrites the record's thumbnail. The other methods
' clear file fields, queue deletions and set archive numbers, and each reports failure through a
' CErrore code and message.
Imports Zenrerex.CPocketSell
Imports System.Data.OleDb
Imports System.Collections.Generic
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.IO
Imports Newtonsoft.Json.Linq
Imports Newtonsoft.Json
Imports Ionic.Zip
Imports Microsoft.Win32

Partial Class CDati

    ''' <summary>
    ''' Returns True and writes nothing when File is Nothing. Otherwise it deletes every lo_file row
    ''' for this gguidrif, inserts one new row under a fresh GUID with arc 0, and then stores the
    ''' content. A failing EseguiSQL or SalvaFile returns False and leaves errore as that call set
    ''' it.
    ''' </summary>
    Public Function InserisciFile(ByVal Sistema As CSistema, ByVal NomeTabella As String, ByVal GGUIDRIferimento As String, ByVal NomeFile As String, ByVal File As Object, ByVal Tipo As CDati.CTEMPFile.TipoFile, ByVal TID As Double, ByRef errore As CPocketSell.CErrore) As Boolean
        errore.Reset()

        Try

            ' This check comes before the delete, so a Nothing file keeps the content already
            ' stored for the reference.
            If IsNothing(File) Then

                Return True

            End If

            ' The delete runs first so that, after this method, the new row is the only lo_file
            ' row with this gguidrif that a later RecuperaFile can find.
            If Not Sistema.EseguiSQL("DELETE FROM lo_file WHERE gguidrif='" + NT.CONVAP(GGUIDRIferimento) + "'", errore, "38", False) Then

                Return False

            End If

            Dim GGUID As String = System.Guid.NewGuid().ToString

            Dim SQL As String

            SQL = "INSERT INTO lo_file("
            SQL += "gguid,"
            SQL += "tid,"
            SQL += "arc,"
            SQL += "ut,"
            SQL += "uta,"
            SQL += "tablename,"
            SQL += "gguidrif,"
            SQL += "[type],"
            SQL += "filename,"
            ' Every column and value is appended with a trailing comma, and Mid trims the last
            ' one; for example "...filename," becomes "...filename)". The value list built next
            ' must keep the same order as these columns.
            SQL = Mid(SQL, 1, Len(SQL) - 1) + ")"
            SQL += " VALUES('" + GGUID + "',"
            SQL += TID.ToString + ","
            SQL += "0,"
            SQL += "'" + NT.CONVAP(Sistema.NomeUtente) + "',"
            SQL += "'',"
            SQL += "'" + NT.CONVAP(NomeTabella) + "',"
            SQL += "'" + NT.CONVAP(GGUIDRIferimento) + "',"
            ' CStr on the enum writes its numeric value into [type], not its name.
            SQL += CStr(Tipo) + ","
            SQL += "'" + NT.CONVAP(NomeFile) + "',"
            SQL = Mid(SQL, 1, Len(SQL) - 1) + ")"

            If Not Sistema.EseguiSQL(SQL, errore, "37", False) Then

                Return False

            End If

            ' The bytes go in through a second, parameterised statement that updates only the row
            ' just inserted, using the new GGUID. Where the content ends up depends on
            ' Sistema.SalvaFileInDB inside SalvaFile.
            If Not Sistema.SalvaFile("UPDATE lo_file SET [file]=@f WHERE gguid='" + GGUID + "'", Tipo, File, GGUIDRIferimento, Sistema.SalvaFileInDB, errore) Then

                Return False

            End If

        Catch ex As Exception

            ' Exceptions, including those raised by EseguiSQL or SalvaFile, are reported as E002
            ' with the exception text.
            errore.CodiceErrore = "E002"
            errore.MessaggioErrore = ex.Message


            Return False

        End Try

        Return True
    End Function

    ''' <summary>
    ''' Errors go to the class's own Errore rather than to a parameter. A local hit is decoded and
    ''' returned. A miss returns Nothing unless Sistema.Cloud is set; in that case the bytes are
    ''' downloaded, cached, turned into a thumbnail and the full image is returned.
    ''' </summary>
    Public Function RecuperaEScaricaImmagine(ByVal Sistema As CSistema, ByVal NomeTabella As String, ByVal NomeCampo As String, ByVal GGUIDRecord As String, ByVal Valori As Dictionary(Of String, Object), Optional ByVal PercorsoSalvataggio As String = "") As System.Drawing.Image
        Errore.Reset()

        Dim GGuidFile As String

        ' This line runs outside the Try, so a Valori without a "gguidfile" key throws to the
        ' caller instead of setting E003B.
        GGuidFile = Trim(Valori("gguidfile"))

        Try

            Dim buffer() As Byte

            buffer = DB.RecuperaFile(Sistema, "", GGuidFile)

            If IsNothing(buffer) Then

                If Sistema.Cloud Then

                    Dim sincro As New CSincro

                    Dim bufferIMM() As Byte
                    bufferIMM = sincro.ScaricaFile(NT.AccountMCP(NT.AccountAttuale), Sistema, NomeTabella, GGuidFile, False, Errore)

                    If IsNothing(bufferIMM) Then
                        Return Nothing
                    End If

                    ' idfile starts from NT.NTID(). If a lo_file row already refers to this file
                    ' GUID, that row's tid replaces it, so the re-inserted row keeps that tid.
                    Dim idfile As Double = NT.NTID()

                    Dim dt As DataTable

                    dt = NT.Sistema.Tabella("select tid FROM lo_file WHERE gguidrif='" + NT.CONVAP(GGuidFile) + "'")

                    If dt.Rows.Count > 0 Then

                        idfile = dt.Rows(0).Item("tid")

                    End If

                    Dim imm As Drawing.Image = Image.FromStream(New MemoryStream(bufferIMM))

                    ' The Image object is passed as the content, and the Boolean result is
                    ' ignored. A failed cache write still lets the thumbnail update and the return
                    ' go ahead.
                    DB.InserisciFile(Sistema, NomeTabella, GGuidFile, Valori("nomefile").ToString, imm, CDati.CTEMPFile.TipoFile.Immagine, idfile, Errore)

                    Dim immagine As Drawing.Image = NT.ScalaImmagine(imm, Sistema.DimensioneThumb, Sistema.DimensioneThumb, False)

                    Dim SQL As String

                    ' The thumbnail column name is derived from the field; for example, NomeCampo
                    ' "foto" targets thumb_foto on the row whose gguid matches GGUIDRecord.
                    SQL = "UPDATE " + NomeTabella + " SET thumb_" + NomeCampo + "=@immagine WHERE gguid='" + NT.CONVAP(GGUIDRecord) + "'"

                    If Sistema.TipoDB = TipoDataBase.SQLServer Then

                        ' OleDb binds parameters by position, so the named marker becomes "?" and
                        ' is filled by the single parameter added below.
                        SQL = Replace(SQL, "@immagine", "?")

                    End If

                    Using Comando As New OleDbCommand(SQL, Sistema.CN)

                    Dim buffimage() As Byte

                    buffimage = NT.BufferImmagine(immagine)

                    ' The scaled copy is disposed once its bytes are taken, but only when it is a
                    ' separate object, because imm itself is returned to the caller.
                    If immagine IsNot Nothing AndAlso immagine IsNot imm Then immagine.Dispose()

                    Dim Dati As New OleDbParameter("@immagine", SqlDbType.Image)

                    Dati.Value = buffimage

                    Comando.Parameters.Add(Dati)

                    Comando.ExecuteNonQuery()

                    End Using

                    If PercorsoSalvataggio <> "" Then

                        If Not IsNothing(imm) Then

                            ' Every "/" in the path, not only in the file name, becomes "_" before
                            ' saving.
                            imm.Save(Replace(PercorsoSalvataggio, "/", "_"))

                        End If

                    End If

                    ' Ownership of imm passes to the caller; nothing here disposes it.
                    Return imm

                Else

                    Return Nothing

                End If

            Else

                ' The MemoryStream is not disposed, because GDI+ needs an image's source stream to
                ' stay open for as long as the image is used.
                Dim immagine As Drawing.Image = Image.FromStream(New IO.MemoryStream(buffer))

                If PercorsoSalvataggio <> "" Then

                    If Not IsNothing(immagine) Then

                        immagine.Save(Replace(PercorsoSalvataggio, "/", "_"))

                    End If

                End If

                Return immagine

            End If

        Catch ex As Exception

            Errore.CodiceErrore = "E003B"
            Errore.MessaggioErrore = ex.Message

            Return Nothing

        End Try

    End Function

    ''' <summary>
    ''' The database is tried before the disk. The first lo_file row with a non-null [file] wins, so
    ''' rows that carry only metadata are skipped. With no such row, the zip named after the
    ''' reference is read from the storage folder.
    ''' </summary>
    Public Function RecuperaFile(ByVal Sistema As CSistema, ByVal NomeTabella As String, ByVal GGUIDRiferimento As String) As Byte()
        Errore.Reset()

        ' Trimming matters because the same value becomes part of the disk file name below.
        GGUIDRiferimento = Trim(GGUIDRiferimento)
        Try
            Dim dt As System.Data.DataTable

            dt = Sistema.Tabella("SELECT [file] FROM lo_file WHERE gguidrif='" + NT.CONVAP(GGUIDRiferimento) + "'")

            For Each rw As DataRow In dt.Rows

                If Not IsDBNull(rw("file")) Then

                    Return rw("file")

                End If

            Next

            ' With no folder configured the result is Nothing. E152PP is set only when
            ' SalvaFileInDB is off; with database storage, a missing file is a plain Nothing with
            ' no error.
            If Sistema.PercorsoSalvataggioFile = "" Then

                If Not Sistema.SalvaFileInDB Then

                    Errore.CodiceErrore = "E152PP"
                    Errore.MessaggioErrore = NT.TR("NOPATHFILE")

                End If

                Return Nothing

            End If

            If Not System.IO.Directory.Exists(Sistema.PercorsoSalvataggioFile) Then

                If Not Sistema.SalvaFileInDB Then

                    Errore.CodiceErrore = "E152PP"
                    Errore.MessaggioErrore = NT.TR("NOPATHFILE")

                End If

                Return Nothing

            End If

            ' The disk copy is expected at <folder>\<GGUIDRiferimento>.filenios4; for example,
            ' reference "abc" maps to "abc.filenios4".
            If System.IO.File.Exists(Sistema.PercorsoSalvataggioFile + "\" + GGUIDRiferimento + ".filenios4") Then

                Using ZipTemp As Ionic.Zip.ZipFile = Ionic.Zip.ZipFile.Read(Sistema.PercorsoSalvataggioFile + "\" + GGUIDRiferimento + ".filenios4")

                    ZipTemp.Password = "dif33"

                    Dim MemoryStream1 As New System.IO.MemoryStream()

                    ' Only the first entry is extracted, and any others are ignored. An archive
                    ' with no entries throws and is reported as E003.
                    ZipTemp.Entries(0).Extract(MemoryStream1)

                    Return MemoryStream1.ToArray()

                End Using

            Else

                Return Nothing

            End If

        Catch ex As Exception

            Errore.CodiceErrore = "E003"
            Errore.MessaggioErrore = ex.Message

            Return Nothing
        End Try
    End Function

    'Alla fine della funzione delle estrazioni devo pulire il file dalla riga selezionata.

    Public Function EliminaFileDaRiga(ByVal Sistema As CSistema, ByVal NomeTabella As String, ByVal GGUIDRiferimento As String, ByVal errore As CPocketSell.CErrore) As Boolean

        ' Only the record's own columns are changed: image fields are blanked and their thumb_
        ' column set to NULL, and file fields are blanked along with their file_ column. lo_file
        ' rows and disk copies are left alone. Nothing to do, or no matching row, still returns
        ' True.
        errore.Reset()

        Try

            ' Each entry holds the field name at index 0 and a type code at index 1. Code 2 is
            ' treated as an image, 28 as a file, and any other code is skipped.
            Dim ListaCampiFile As List(Of Object()) = Sistema.ElencoCampiFileImmaginiTabella(NomeTabella)

            If ListaCampiFile.Count = 0 Then

                Return True

            End If

            Dim Tabella As DataTable = Sistema.Tabella("SELECT * FROM " + NomeTabella + " WHERE gguid='" + NT.CONVAP(GGUIDRiferimento) + "'")

            For Each rwSorgente As DataRow In Tabella.Rows

                For Each Campo As Object() In ListaCampiFile

                    ' Empty or DBNull fields are skipped. Any other value must parse as a JSON
                    ' object, and a parse error ends the method with E004.
                    If NT.CheckStringDBNull(rwSorgente(Campo(0))) <> "" Then
                        Dim datiFileStringa As String = rwSorgente(Campo(0))
                        Dim dictionary As Dictionary(Of String, Object) = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(datiFileStringa)

                        If Not IsNothing(dictionary) Then
                            ' A field whose JSON has a "link" key keeps its value.
                            If Not dictionary.ContainsKey("link") Then
                                Dim TipoFile As CDati.CTEMPFile.TipoFile = CDati.CTEMPFile.TipoFile.Nessuno

                                If Campo(1) = 2 Then

                                    TipoFile = CDati.CTEMPFile.TipoFile.Immagine

                                End If

                                If Campo(1) = 28 Then

                                    TipoFile = CDati.CTEMPFile.TipoFile.File

                                End If

                                If TipoFile = CDati.CTEMPFile.TipoFile.Immagine Then

                                    Dim SQL As String

                                    ' For field "foto" this produces "[foto]='',thumb_foto=NULL"
                                    ' along with a new tid and the current user, limited to the
                                    ' one record.
                                    SQL = "UPDATE " + NomeTabella + " SET tid=" + CStr(NT.NTID()) + ","
                                    SQL += "ut='" + NT.CONVAP(Sistema.NomeUtente) + "',"
                                    SQL = SQL + "[" & Campo(0) & "]" & "='',"
                                    SQL = SQL + "thumb_" & Campo(0) & "=NULL WHERE gguid='" & NT.CONVAP(GGUIDRiferimento) & "'"

                                    If Not Sistema.EseguiSQL(SQL, errore, "39", False) Then
                                        Return False
                                    End If


                                End If

                                If TipoFile = CDati.CTEMPFile.TipoFile.File Then

                                    Dim SQL As String

                                    SQL = "UPDATE " + NomeTabella + " SET tid=" + CStr(NT.NTID()) + ","
                                    SQL += "ut='" + NT.CONVAP(Sistema.NomeUtente) + "',"
                                    SQL = SQL + "[" & Campo(0) & "]" & "='',"
                                    ' Unlike the image case, the companion file_ column is set to
                                    ' an empty string, not NULL.
                                    SQL = SQL + "file_" & Campo(0) & "='" & "'" & " WHERE gguid='" & NT.CONVAP(GGUIDRiferimento) & "'"

                                    If Not Sistema.EseguiSQL(SQL, errore, "40", False) Then
                                        Return False
                                    End If

                                End If
                            End If
                        End If
                    End If
                Next

            Next

        Catch ex As Exception

            errore.CodiceErrore = "E004"
            errore.MessaggioErrore = ex.Message

            Return False

        End Try

        Return True

    End Function


    Public Function EliminaFile(ByVal Sistema As CSistema, ByVal NomeTabella As String, ByVal GGUIDRiferimento As String, ByVal Tipo As CDati.CTEMPFile.TipoFile, ByRef errore As CPocketSell.CErrore) As Boolean

        ' The order is: queue a lo_cleanfile row, delete the lo_file rows, then remove the disk
        ' zip. If the queue insert fails, nothing is deleted.
        errore.Reset()

        Try

            Dim SQL As String

            SQL = "INSERT INTO lo_cleanfile("
            SQL += "gguid,"
            SQL += "tid,"
            SQL += "arc,"
            SQL += "ut,"
            SQL += "uta,"
            SQL += "tablename,"
            SQL += "gguidrif,"
            SQL += "type,"
            SQL = Mid(SQL, 1, Len(SQL) - 1) + ")"
            SQL += " VALUES('" + System.Guid.NewGuid.ToString + "',"
            SQL += CStr(NT.NTID()) + ","
            SQL += "0,"
            SQL += "'" + NT.CONVAP(Sistema.NomeUtente) + "',"
            SQL += "'',"
            SQL += "'" + NT.CONVAP(NomeTabella) + "',"
            SQL += "'" + NT.CONVAP(GGUIDRiferimento) + "',"
            ' The file type is stored as its numeric enum value, as in InserisciFile.
            SQL += CStr(Tipo) + ","
            SQL = Mid(SQL, 1, Len(SQL) - 1) + ")"

            If Not Sistema.EseguiSQL(SQL, errore, "62", False) Then

                Return False

            End If

            If Not Sistema.EseguiSQL("DELETE FROM lo_file WHERE gguidrif='" + NT.CONVAP(GGUIDRiferimento) + "'", errore, "45", False) Then

                Return False

            End If


            If Sistema.PercorsoSalvataggioFile <> "" Then

                ' Errors while deleting the disk copy are swallowed. The database changes have
                ' already been made, so the method still returns True.
                Try

                    If System.IO.File.Exists(Sistema.PercorsoSalvataggioFile + "\" + GGUIDRiferimento + ".filenios4") Then

                        System.IO.File.Delete(Sistema.PercorsoSalvataggioFile + "\" + GGUIDRiferimento + ".filenios4")

                    End If

                Catch ex As Exception

                End Try

            End If

        Catch ex As Exception

            errore.CodiceErrore = "E005"
            errore.MessaggioErrore = ex.Message

            Return False

        End Try

        Return True

    End Function


    ' Inserisci nulla tabella di riferemnto e inserisci numero di archivio
    Public Function InserisciInArchivio(ByVal Sistema As CSistema, ByVal NomeTabella As String, ByVal GGUIDRiferimento As String, ByVal NumeroArchivio As Integer, ByRef errore As CPocketSell.CErrore) As Boolean

        ' Runs pre-archive scripts, then sets arc, a new tid and the user on the record, its
        ' document rows, its additional tables and its extraction targets, then runs post-archive
        ' scripts. The first failure returns False; no transaction is opened here, so updates that
        ' have already run stay applied.
        errore.Reset()

        Try

            Dim TabellaDB As CTabellaDB

            ' Script keys join the table name, "-" and the numeric value of the TipoScript enum,
            ' because & converts the enum to its number.
            If Sistema.IndiceScript.ContainsKey(NomeTabella + "-" & TipoScript.PreArchiviazioneScheda) Then

                If Sistema.IndiceScript(NomeTabella + "-" & TipoScript.PreArchiviazioneScheda).Execute(FM, NT, DB, NomeTabella, GGUIDRiferimento, errore) = False Then

                    Return False

                End If

            End If

            If Sistema.IndiceScriptLUA.ContainsKey(NomeTabella + "-" & TipoScript.PreArchiviazioneScheda) Then

                For Each script As CLUA.CScriptLUA In Sistema.IndiceScriptLUA(NomeTabella + "-" & TipoScript.PreArchiviazioneScheda)

                    ' These globals are set on each script object before it runs, so every script
                    ' sees the current record, table and archive number.
                    script.Script.Globals("gguidrow") = GGUIDRiferimento
                    script.Script.Globals("tablename") = NomeTabella
                    script.Script.Globals("arc") = NumeroArchivio

                    If Not LUA.Esegui(script, errore, False) Then

                        Return False

                    End If

                Next

            End If

            ' The table description is built only after the pre-archive scripts have passed.
            TabellaDB = CreaCTabellaDB(Sistema, NomeTabella)

            ' Tabella principale
            If Not Sistema.EseguiSQL("UPDATE " + NomeTabella + " SET tid=" + CStr(NT.NTID()) + ",ut='" + NT.CONVAP(Sistema.NomeUtente) + "',arc=" + NumeroArchivio.ToString + " WHERE gguid='" + NT.CONVAP(GGUIDRiferimento) + "'", errore, "41", False) Then

                Return False

            End If

            'MODULO DOCUMENTI
            If TabellaDB.TipoTabella = TipoModulo.Documento Then

                ' Document rows live in NomeTabella plus NT.SuffissoRighe and link to the header
                ' through gguidp. They are updated only when that table exists.
                If DB.EsisteTabella(NomeTabella + NT.SuffissoRighe, NT.Sistema) Then

                    If Not Sistema.EseguiSQL("UPDATE " + NomeTabella + NT.SuffissoRighe + " SET tid=" + CStr(NT.NTID()) + ",ut='" + NT.CONVAP(Sistema.NomeUtente) + "',arc=" + NumeroArchivio.ToString + " WHERE gguidp='" + NT.CONVAP(GGUIDRiferimento) + "'", errore, "42", False) Then

                        Return False

                    End If

                    ' The result of this call is ignored, so it cannot stop the archiving.
                    DB.SalvaMultiInSyncBox(Sistema, NomeTabella + NT.SuffissoRighe, "SELECT gguid FROM " + NomeTabella + NT.SuffissoRighe + " WHERE gguidp='" + NT.CONVAP(GGUIDRiferimento) + "'", 0)

                End If

            End If

            'MODULO TABELLA ADDIZIONAL
            If TabellaDB.Parametri.ContainsKey("additionals_tables") Then

                ' "additionals_tables" is read as a JSON array of table names. Unlike extraction
                ' targets, these names are not checked against Sistema.ListaTabelle before the
                ' update.
                Dim listaAdditional As JArray = TabellaDB.Parametri("additionals_tables")

                For Each addtable As JValue In listaAdditional

                    If Not Sistema.EseguiSQL("UPDATE " + addtable.ToString + " SET tid=" + CStr(NT.NTID()) + ",ut='" + NT.CONVAP(Sistema.NomeUtente) + "',arc=" + NumeroArchivio.ToString + " WHERE gguidp='" + NT.CONVAP(GGUIDRiferimento) + "'", errore, "43", False) Then

                        Return False

                    End If

                    DB.SalvaMultiInSyncBox(Sistema, addtable.ToString, "SELECT gguid FROM " + addtable.ToString + " WHERE gguidp='" + NT.CONVAP(GGUIDRiferimento) + "'", 0)

                Next

            End If

            If TabellaDB.Parametri.ContainsKey("extractions") Then

                For Each extraction As JObject In TabellaDB.Parametri("extractions")

                    ' An extraction whose "TO" table is not in Sistema.ListaTabelle is skipped,
                    ' not treated as an error.
                    If Sistema.ListaTabelle.Contains(extraction("TO").ToString) Then

                        If Not Sistema.EseguiSQL("UPDATE " + extraction("TO").ToString + " SET tid=" + CStr(NT.NTID()) + ",ut='" + NT.CONVAP(Sistema.NomeUtente) + "',arc=" + NumeroArchivio.ToString + " WHERE gguidp='" + NT.CONVAP(GGUIDRiferimento) + "'", errore, "44", False) Then

                            Return False

                        End If

                        DB.SalvaMultiInSyncBox(Sistema, extraction("TO").ToString, "SELECT gguid FROM " + extraction("TO").ToString + " WHERE gguidp='" + NT.CONVAP(GGUIDRiferimento) + "'", 0)

                    End If

                Next

            End If

            ' Post-archive scripts run after all the updates, so a failure here returns False with
            ' the archive numbers already written.
            If Sistema.IndiceScript.ContainsKey(NomeTabella + "-" & TipoScript.PostArchiviazioneScheda) Then

                If Sistema.IndiceScript(NomeTabella + "-" & TipoScript.PostArchiviazioneScheda).Execute(FM, NT, DB, NomeTabella, GGUIDRiferimento, errore) = False Then

                    Return False

                End If

            End If

            If Sistema.IndiceScriptLUA.ContainsKey(NomeTabella + "-" & TipoScript.PostArchiviazioneScheda) Then

                For Each script As CLUA.CScriptLUA In Sistema.IndiceScriptLUA(NomeTabella + "-" & TipoScript.PostArchiviazioneScheda)

                    script.Script.Globals("gguidrow") = GGUIDRiferimento
                    script.Script.Globals("tablename") = NomeTabella
                    script.Script.Globals("arc") = NumeroArchivio

                    If Not LUA.Esegui(script, errore, False) Then

                        Return False

                    End If

                Next

            End If

        Catch ex As Exception

            errore.CodiceErrore = "E006"
            errore.MessaggioErrore = ex.Message

            Return False

        End Try

        Return True

    End Function

End Class
