' Installs and writes this application's package files. SalvaPacchetto serialises a package
' dictionary to JSON and, depending on the target extension, writes it either as text or as a
' password-protected zip holding estrazione.txt and any field files. InstallaFilePacchetto
' reverses this: it empties the temp folder, extracts the zip there, reads estrazione.txt and
' sends it to a data import, a template dialog or a configuration install. For configuration
' packages it then calls CaricaFileDaPacchetto, which reads the extracted field files from the
' same temp folder into the database and rebuilds thumbnails for image fields. Every method
' reports failure through a CErrore plus a False return.
Option Explicit On
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports DevExpress.XtraScheduler
Imports DevExpress.XtraEditors
Imports System.Net.Mail
Imports Ionic.Zip
Imports Newtonsoft.Json.Linq
Imports Newtonsoft.Json
Imports System.Math
Imports System.IO
Imports System.Text
Imports DevExpress.XtraMap
Imports DevExpress.XtraEditors.Repository
Imports BCrypt.Net
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Grid

Partial Friend Class CPocketSell

#Region "Funzioni File Pacchetto"
    ''' <summary>
    ''' Lista is the package's "file" array; each entry needs gguidrif, tablename, filename and
    ''' type. The result is False only when a non-image insert fails or an exception escapes; images
    ''' that cannot be decoded are skipped silently.
    ''' </summary>
    Public Function CaricaFileDaPacchetto(ByVal Settaggi As CSettaggi, ByVal Sistema As CSistema, ByVal Lista As JArray, ByVal errore As CErrore) As Boolean
        errore.Reset()
        Try
            ' The whole temp folder is scanned, so this relies on InstallaFilePacchetto having
            ' emptied it before extraction; otherwise leftover files could be matched.
            Dim listafile() As String = Directory.GetFiles(PercorsoTemp)

            Dim listaelementicaricati As New Dictionary(Of String, String)
            For Each elemento As String In listafile
                Dim pezzo As DatPercorsoFile = SmontaPercorso(elemento)
                ' Files are indexed by their NomeFile part. When two files share that part, the
                ' first one listed wins and later ones are ignored.
                If Not listaelementicaricati.ContainsKey(pezzo.NomeFile) Then
                    listaelementicaricati.Add(pezzo.NomeFile, pezzo.NomeFileCompleto)
                End If
            Next

            Dim listatabelle As New List(Of String)
            Dim listaguid As New List(Of String)
            For Each elemento As JObject In Lista
                ' Only entries whose gguidrif matches an extracted file that still exists are
                ' loaded; the rest are skipped without error.
                If listaelementicaricati.ContainsKey(elemento("gguidrif").ToString) AndAlso IO.File.Exists(PercorsoTemp & listaelementicaricati(elemento("gguidrif").ToString)) Then
                    Dim listabyte As Byte() = IO.File.ReadAllBytes(PercorsoTemp & listaelementicaricati(elemento("gguidrif").ToString))
                    ' Type 1 is stored as an Image so the database layer receives a decoded
                    ' picture; any other type is stored as raw bytes.
                    If CInt(elemento("type")) = 1 Then
                        'immagine
                        Dim Immagine As Image = Nothing
                        Dim STRM As MemoryStream = New MemoryStream(listabyte)
                        Try
                            ' A decode failure leaves Immagine as Nothing. The entry is then
                            ' dropped, and its table is not queued for thumbnail regeneration.
                            Immagine = Image.FromStream(STRM)
                        Catch ex As Exception
                        End Try
                        If Not IsNothing(Immagine) Then
                            MMain.DB.InserisciFile(Sistema, elemento("tablename").ToString, elemento("gguidrif").ToString, elemento("filename").ToString, Immagine, CInt(elemento("type")), NTID, errore)
                            ' Only tables that actually received an image are collected. This
                            ' limits the thumbnail pass below to those tables.
                            If Not listatabelle.Contains(elemento("tablename").ToString) Then listatabelle.Add(elemento("tablename").ToString)
                            listaguid.Add(elemento("gguidrif").ToString)
                            Immagine.Dispose()
                        End If
                        STRM.Dispose()

                    Else
                        ' For non-image files a failed insert aborts the whole load at once, so
                        ' entries later in Lista are not processed.
                        If Not MMain.DB.InserisciFile(Sistema, elemento("tablename").ToString, elemento("gguidrif").ToString, elemento("filename").ToString, listabyte, CInt(elemento("type")), NTID, errore) Then
                            Return False
                        End If
                    End If

                End If
            Next

            If listatabelle.Count > 0 Then
                ' Keys are expected in the form "table|field", as split below. For example,
                ' "clienti|foto" reads clienti.foto and writes its thumbnail to
                ' clienti.thumb_foto.
                Dim eleenco As Dictionary(Of String, CDati.TipoCampo) = Sistema.ElencoCampiFileImmagini
                'creo l'elenco dei campi immagine
                Dim listachiavi As New List(Of String)(eleenco.Keys)
                For Each campo As String In listachiavi
                    ' Entries of type File hold no picture, so only the other field types get
                    ' thumbnails.
                    If eleenco(campo) <> CDati.TipoCampo.File Then
                        Dim pezzi() As String = Split(campo, "|")
                        If listatabelle.Contains(pezzi(0)) Then
                            ' All rows not flagged as deleted (eli=0) are rescanned, not only the
                            ' rows added by this package.
                            Dim tabella As DataTable = Sistema.Tabella("SELECT gguid," & pezzi(1) & " FROM " & pezzi(0) & " WHERE eli=0 ORDER BY IND")
                            For Each riga As DataRow In tabella.Rows
                                If riga(pezzi(1)) <> "" Then
                                    Try
                                        ' The field value is a JSON object whose "gguidfile" key
                                        ' names the stored file. A value that is not valid JSON
                                        ' throws into the empty Catch, and that row is skipped.
                                        Dim dati As String = Trim(JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(riga(pezzi(1)))("gguidfile"))

                                        Dim listabyte As Byte() = MMain.DB.RecuperaFile(Sistema, pezzi(0), dati)
                                        If Not IsNothing(listabyte) Then
                                            Dim STRChe As New MemoryStream(listabyte)
                                            ' The bytes are decoded once and discarded only as a
                                            ' check. A failure throws into the empty Catch, so the
                                            ' row keeps its old thumbnail.
                                            Image.FromStream(STRChe).Dispose()
                                            Dim immagine As Image = New Bitmap(STRChe)
                                            ' The image is scaled to fit a square of
                                            ' Sistema.DimensioneThumb on each side. The False
                                            ' argument is passed through to ScalaImmagine
                                            ' unchanged.
                                            Dim IMM As Image = ScalaImmagine(immagine, Sistema.DimensioneThumb, Sistema.DimensioneThumb, False)

                                            Dim SQL As String = "UPDATE " & pezzi(0) & " SET thumb_" & pezzi(1) & "=@immagine WHERE gguid=@gguid"
                                            ' OleDb against SQL Server takes positional "?"
                                            ' markers. The parameters must therefore be added in
                                            ' statement order: image first, then gguid.
                                            If Sistema.TipoDB = CDati.TipoDataBase.SQLServer Then
                                                SQL = Replace(SQL, "@immagine", "?")
                                                SQL = Replace(SQL, "@gguid", "?")
                                            End If
                                            Dim CMD As New OleDbCommand(SQL, Sistema.CN)
                                            Dim ImmaginePerDB As Byte() = MMain.NT.BufferImmagine(IMM)
                                            IMM.Dispose()
                                            immagine.Dispose()
                                            STRChe.Dispose()
                                            Dim PRM As New OleDbParameter("@immagine", SqlDbType.Image)
                                            PRM.Value = ImmaginePerDB
                                            CMD.Parameters.Add(PRM)
                                            ' The key comes from the same row that supplied the
                                            ' image field, so each thumbnail is written back to
                                            ' its source record.
                                            Dim PRMGuid As New OleDbParameter("@gguid", riga.Item("gguid").ToString)
                                            CMD.Parameters.Add(PRMGuid)
                                            CMD.ExecuteNonQuery()
                                        End If
                                    Catch ex As Exception
                                    End Try

                                End If
                            Next
                        End If
                    End If
                Next
            End If


        Catch ex As Exception
            ' Any exception that escapes the loops, such as a failed query or a missing temp
            ' folder, ends up here with code E365DD.
            errore.CodiceErrore = "E365DD"
            errore.MessaggioErrore = ex.Message
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' The package type is decided in this order. A package with "import_data" is always a data
    ''' package, even when it has a template flag. Otherwise data.TEMPLATE=1 makes it a template
    ''' package. Anything else is treated as a configuration package.
    ''' </summary>
    Public Function InstallaFilePacchetto(ByVal Settaggi As CSettaggi, ByVal Sistema As CSistema, ByVal PercorsoFile As String, ByRef errore As CErrore) As Boolean
        errore.Reset()
        Try
            Dim Pezzi As DatPercorsoFile = SmontaPercorso(PercorsoFile)

            Dim Estrazione As New Dictionary(Of String, Object)

            ' The temp folder is cleared before extraction because CaricaFileDaPacchetto later
            ' reads every file found there.
            MMain.NT.SvuotaTEMP()
            Using SuperPacket As ZipFile = ZipFile.Read(PercorsoFile)
                ' CartellaBase is made absolute and given a trailing separator. Without the
                ' separator, a sibling folder whose name starts with the temp folder's name would
                ' also pass the StartsWith test below.
                Dim CartellaBase As String = Path.GetFullPath(If(String.IsNullOrEmpty(PercorsoTemp), ".", PercorsoTemp))
                If Not CartellaBase.EndsWith(Path.DirectorySeparatorChar.ToString) Then CartellaBase &= Path.DirectorySeparatorChar
                ' Every entry's resolved path is checked before anything is written. An entry that
                ' would land outside the temp folder aborts the whole install, and no file is
                ' extracted.
                For Each Voce As ZipEntry In SuperPacket
                    Dim Destinazione As String = Path.GetFullPath(Path.Combine(CartellaBase, Voce.FileName))
                    If Not Destinazione.StartsWith(CartellaBase, StringComparison.OrdinalIgnoreCase) Then
                        Throw New IOException("error packet")
                    End If
                Next
                SuperPacket.ExtractAll(PercorsoTemp)
            End Using

            Try
                ' estrazione.txt is the JSON manifest that SalvaPacchetto places at the zip root;
                ' if it is missing or unreadable the install stops with E365DA.
                Estrazione = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(File.ReadAllText(PercorsoTemp & "estrazione.txt"))
            Catch ex As Exception
                errore.CodiceErrore = "E365DA"
                errore.MessaggioErrore = ex.Message
                Return False
            End Try

            ' A manifest holding JSON null deserialises to Nothing, which is reported separately
            ' as E365DE.
            If IsNothing(Estrazione) Then
                errore.CodiceErrore = "E365DE"
                errore.MessaggioErrore = "error packet"
                Return False
            End If
            Dim TipoPacchetto As Integer = 2 ' 0 = pacchetto dati - 1=pacchetto template - 2=pacchetto configurazione
            If Estrazione.ContainsKey("data") Then
                Dim OGG As JObject = Estrazione("data")
                ' TryGetValue with Nothing is only used as a presence test for the TEMPLATE key.
                ' For example, {"data":{"TEMPLATE":1}} gives type 1.
                If OGG.TryGetValue("TEMPLATE", Nothing) AndAlso CInt(OGG("TEMPLATE")) = 1 Then TipoPacchetto = 1
            End If

            If Estrazione.ContainsKey("import_data") Then
                ' A data package is checked against its "seed" value first. It is then installed
                ' entirely by CSincro.InstallaPacchettoDati, and none of the configuration steps
                ' below run.
                If ControllaSeme(Sistema, Estrazione("seed").ToString, errore) = False Then Return False
                TipoPacchetto = 0
                Dim sincro As New CSincro
                If sincro.InstallaPacchettoDati(Settaggi, Sistema, Estrazione, errore) = False Then Return False
                Return True
            End If

            If TipoPacchetto = 1 Then
                'Template
                Dim FS As New FStart
                ' The template dialog is given the package path itself, not the extracted temp
                ' files.
                FS.FileTemplate = PercorsoFile
                FS.Storia = FStart.TipoStoria.AggiungiTemplateDAFile
                FS.ShowDialog()
                Dim NuovoDatabase As Boolean = FS.NuovoDatabase
                ' The database list in the options page is reloaded whether or not the user
                ' created a database in the dialog. A reload error is only shown to the user and
                ' does not stop the install.
                If Not IsNothing(MMain.FM.PaginaOpzioni) Then
                    If MMain.FM.PaginaOpzioni.CEditorDataBase1.CaricaDataBase(errore) = False Then
                        MMain.FM.VisualizzaErrore(errore.MessaggioErrore)
                    End If
                End If
                If Not IsNothing(FS.SSistema) Then
                    Dim Risposta As FMessaggio.TipoMessaggio = MMain.NT.CBOX(MMain.NT.TR("OPENDATABASE"), FMessaggio.TipoPulsanti.SINO, FMessaggio.TipoIcona.Domanda, "OK")
                    If Risposta = FMessaggio.TipoMessaggio.No Then
                        Return False
                    End If
                    ' Before switching databases, every open dashboard tab is saved and the
                    ' current settings are written. Only then is the connection closed, so nothing
                    ' is lost when ApriDatabase opens the new system.
                    For Each p As DevExpress.XtraTab.XtraTabPage In MMain.FM.ContenitoreTAB.TabPages
                        If TypeOf p.Controls(0) Is CDashBoard Then
                            CType(p.Controls(0), CDashBoard).SalvaDashBoard(Sistema.NomeUtente, True)
                        End If
                    Next
                    Sistema.SalvaSettaggiSO(errore)
                    Sistema.SalvaSettaggi(errore)
                    Sistema.CN.Close()

                    MMain.FM.ApriDatabase(FS.SSistema.NomeSistema, MMain.NT.AccountAttuale, NuovoDatabase)
                    Sistema = FS.SSistema
                End If
            ElseIf TipoPacchetto = 2 Then
                ' Configuration packages must pass ControllaSuperSeme. Any failure is reported
                ' under the fixed code E365E with a translated message, whatever error the check
                ' itself set.
                If MMain.NT.ControllaSuperSeme(Estrazione, errore) = False Then
                    errore.CodiceErrore = "E365E"
                    errore.MessaggioErrore = MMain.NT.TR("PACKNOCOMPATIBLE")
                    Return False
                End If
                ' On cloud systems the "users" section is removed before installing, so user
                ' records in the package are never applied there.
                If MMain.NT.Sistema.Cloud Then
                    If Estrazione.ContainsKey("users") Then
                        Estrazione.Remove("users")
                    End If
                End If
                Dim MessaggioTabelle As String = ""
                If Estrazione.ContainsKey("tables") Then
                    MessaggioTabelle &= CType(Estrazione("tables"), JArray).Count & " tabelle" & vbCrLf
                End If
                If Estrazione.ContainsKey("fields") Then
                    MessaggioTabelle &= CType(Estrazione("fields"), JArray).Count & " campi" & vbCrLf
                End If

                Dim Rispondi As FMessaggio.TipoMessaggio = MMain.NT.CBOX(MMain.NT.TR("ALLERTPACKET"), FMessaggio.TipoPulsanti.SINO, FMessaggio.TipoIcona.Domanda, "OK")
                If Rispondi = FMessaggio.TipoMessaggio.No Then Return False
                MMain.FM.VisualizzaWarning(MMain.NT.TR("INSTALLPACK"))
                Dim sincro As New CSincro
                ' The install runs only after the user confirms. CSincro records what it created,
                ' updated and deleted in lists that drive the sync queue and the refresh steps
                ' below.
                If sincro.InstallaPacchetto(Settaggi, Sistema, True, Estrazione, False, True, False, False, errore, MMain.FM.NavButton2, MMain.FM.TileNavPane1, True) = False Then
                    Return False
                End If

                Dim Svuotatabelle As New List(Of String)
                Dim Svuotafields As New List(Of String)
                Dim Svuotausers As New List(Of String)

                ' On cloud systems, each distinct table, field or user touched by the install is
                ' queued once in the sync box. Tables and fields are prefixed with "*" and users
                ' are not. The dedup lists are shared by both loops, so an id that is both new and
                ' updated is queued only once.
                If MMain.NT.Sistema.Cloud Then
                    For Each dato As List(Of String) In sincro.ListaNuoviDati
                        If dato(0) = "so_tables" And Not Svuotatabelle.Contains(dato(1)) Then
                            MMain.DB.SalvainSyncBOX(Sistema, "so_tables", "*" & dato(1), 0)
                            Svuotatabelle.Add(dato(1))
                        End If
                        If dato(0) = "so_fields" And Not Svuotafields.Contains(dato(1)) Then
                            MMain.DB.SalvainSyncBOX(Sistema, "so_fields", "*" & dato(1), 0)
                            Svuotafields.Add(dato(1))
                        End If
                        If dato(0) = "so_users" And Not Svuotausers.Contains(dato(1)) Then
                            MMain.DB.SalvainSyncBOX(Sistema, "so_users", dato(1), 0)
                            Svuotausers.Add(dato(1))
                        End If
                    Next
                    For Each dato As List(Of String) In sincro.ListaAggiornamentiDati
                        If dato(0) = "so_tables" And Not Svuotatabelle.Contains(dato(1)) Then
                            MMain.DB.SalvainSyncBOX(Sistema, "so_tables", "*" & dato(1), 0)
                            Svuotatabelle.Add(dato(1))
                        End If
                        If dato(0) = "so_fields" And Not Svuotafields.Contains(dato(1)) Then
                            MMain.DB.SalvainSyncBOX(Sistema, "so_fields", "*" & dato(1), 0)
                            Svuotafields.Add(dato(1))
                        End If
                        If dato(0) = "so_users" And Not Svuotausers.Contains(dato(1)) Then
                            MMain.DB.SalvainSyncBOX(Sistema, "so_users", dato(1), 0)
                            Svuotausers.Add(dato(1))
                        End If
                    Next
                End If

                '********* INSTALLA LA PARTE DEI FILE CAMPI *******************************************************
                If Estrazione.ContainsKey("file") Then
                    ' Field files run after the record install, so the image fields they refer to
                    ' are already in place when thumbnails are rebuilt.
                    If CaricaFileDaPacchetto(Settaggi, Sistema, Estrazione("file"), errore) = False Then Return False
                End If

                ' An undo package is saved only when CSincro produced one. It is labelled with the
                ' source file name.
                If sincro.AntiPacchettoCreato Then
                    MMain.NT.SalvaPacchettoRewind(Sistema, sincro.AntiPacchetto, MMain.NT.TR("PACKAGE") & " (" & Pezzi.NomeFile & ")", errore)
                End If

                ' Settings are saved before the user and the base table list are reloaded, so the
                ' reload sees the installed configuration.
                If Sistema.SalvaSettaggi(errore) = False Then Return False
                If Sistema.SalvaSettaggiSO(errore) = False Then Return False


                Sistema.RicaricaUtenteCorrente(errore)
                Sistema.ProcedureInizio(MMain.NT.SuperU, errore)
                'Reload tabelle
                MMain.DB.ElencoTabelleDB.Clear()
                MMain.DB.CaricaTabelleBase(MMain.NT.Sistema, errore)

                Dim DaRicaricareNAV As Boolean = False
                'Tabelle aggiornate
                Dim tabelle As New List(Of String)
                ' Tables that received files need a refresh, as do user tables changed by the
                ' install. Names starting with "so_" are system tables and are excluded, so
                ' "clienti" is added while "so_fields" is not.
                If Estrazione.ContainsKey("file") Then
                    For Each datofile As JObject In Estrazione("file")
                        If Not tabelle.Contains(datofile("tablename").ToString) Then tabelle.Add(datofile("tablename").ToString)
                    Next
                End If
                For Each dato As List(Of String) In sincro.ListaAggiornamentiDati
                    ' A change to so_forms sets the flag that rebuilds the whole menu. In that
                    ' case the per-table refresh and the options and report reloads are skipped.
                    If dato(0) = "so_forms" Then DaRicaricareNAV = True
                    If Mid(dato(0), 1, 3) <> "so_" AndAlso Not tabelle.Contains(dato(0)) Then tabelle.Add(dato(0))
                Next
                For Each dato As List(Of String) In sincro.ListaNuoviDati
                    If dato(0) = "so_forms" Then DaRicaricareNAV = True
                    If Mid(dato(0), 1, 3) <> "so_" AndAlso Not tabelle.Contains(dato(0)) Then tabelle.Add(dato(0))
                Next
                For Each dato As List(Of String) In sincro.ListaEliminatiDati
                    If dato(0) = "so_forms" Then DaRicaricareNAV = True
                    If Mid(dato(0), 1, 3) <> "so_" AndAlso Not tabelle.Contains(dato(0)) Then tabelle.Add(dato(0))
                Next

                If DaRicaricareNAV Then
                    MMain.FM.GeneraMenu(True, errore)
                Else
                    'riaggiorno le tabelle per refresh
                    For Each tabella As String In tabelle
                        MMain.FM.ForzaAggiornaAnagrafica(tabella, errore)
                    Next
                    If Not IsNothing(MMain.FM.PaginaOpzioni) Then MMain.FM.PaginaOpzioni.CaricaOpzioni(errore)
                    If Not IsNothing(MMain.FM.PaginaReport) Then MMain.FM.PaginaReport.CaricaReport(errore)
                End If

            End If

        Catch ex As Exception
            ' Any other unexpected exception in the install is reported as E365D.
            errore.CodiceErrore = "E365D"
            errore.MessaggioErrore = ex.Message
            Return False
        End Try
        Return True
    End Function


    ''' <summary>
    ''' The output format is chosen by the file extension. "txt" and "ec" plus the package extension
    ''' produce plain JSON text. The package extension itself produces a zip. Any other extension
    ''' writes nothing and still returns True.
    ''' </summary>
    Public Function SalvaPacchetto(ByVal PercorsoFile As String, ByVal Pacchetto As Dictionary(Of String, Object), ByRef errore As CErrore, Optional listafilecampi As Dictionary(Of String, List(Of Object())) = Nothing, Optional SistemaFile As CSistema = Nothing) As Boolean
        errore.Reset()
        Try
            Dim Pezzi As DatPercorsoFile = MMain.NT.SmontaPercorso(PercorsoFile)
            'JSON
            If LCase(Pezzi.EstensioneFile) = "txt" Then
                'esportazione per sola lettura
                Dim Testo As String = JsonConvert.SerializeObject(Pacchetto)
                File.WriteAllText(PercorsoFile, Testo)

            ElseIf LCase(Pezzi.EstensioneFile) = MMain.EstensionePacchetto Then
                'ZIP (confezione di prodotti)
                Dim Confezione As New ZipFile
                Try
                If Not IsNothing(listafilecampi) Then
                    ' Field files are added to the zip before the manifest. When no CSistema is
                    ' passed, the class's own Sistema is used. A failure returns through the
                    ' Finally, which disposes the zip.
                    If InserisciFileXEsportazione(If(SistemaFile, Sistema), Confezione, Pacchetto, listafilecampi, errore) = False Then Return False
                End If


                Dim Testo As String = JsonConvert.SerializeObject(Pacchetto)
                ' The temp folder is emptied before estrazione.txt is written there. This keeps
                ' the file added to the zip from the current call.
                SvuotaTEMP()
                File.WriteAllText(MMain.NT.PercorsoTemp & "estrazione.txt", Testo)
                ' The empty folder argument puts estrazione.txt at the zip root, which is exactly
                ' where InstallaFilePacchetto reads it after extraction.
                Confezione.AddFile(MMain.NT.PercorsoTemp & "estrazione.txt", "")
                Confezione.Password = "dif33"
                Confezione.Save(PercorsoFile)

                Confezione.Dispose()
                ' Setting Confezione to Nothing after disposing it keeps the Finally block from
                ' disposing it a second time.
                Confezione = Nothing
                Finally
                    If Not IsNothing(Confezione) Then Confezione.Dispose()
                End Try
            ElseIf LCase(Pezzi.EstensioneFile) = "ec" & LCase(MMain.EstensionePacchetto) Then

                Dim Testo As String = JsonConvert.SerializeObject(Pacchetto)
                ' This variant writes the same JSON as the txt branch, but explicitly as UTF-8.
                File.WriteAllText(PercorsoFile, Testo, Encoding.UTF8)

            End If
        Catch ex As Exception
            ' Errors while writing the file or building the zip are reported as E365C.
            errore.CodiceErrore = "E365C"
            errore.MessaggioErrore = ex.Message
            Return False
        End Try
        Return True
    End Function

#End Region

End Class
