' Collects the files referenced by the configured tables into a zip and describes each one in the
' package's "file" list for export. It also supplies small helpers for the rest of the class:
' opening a language-specific web page, modal input and message dialogs, a month-name parameter,
' plain text log files, and pasting copied grid rows after the focused row. The export reads
' lo_file once and matches every reference against it in memory. The paste works from the class's
' RigheCopiate list, which must be filled before it is called.
Imports Newtonsoft.Json
Imports System.IO

Partial Friend Class CPocketSell

    ''' <summary>
    ''' Goes through the keys of listafilecampi in order. "*logo*" and "*welcome*" export fixed
    ''' images, and any other key is a table whose listed fields hold file references. Each file
    ''' found adds bytes to z and a metadata dictionary to Pacchetto("file"). On any exception it
    ''' returns False with E365DD, and whatever was already added stays in z and Pacchetto.
    ''' </summary>
    Private Function InserisciFileXEsportazione(Sistema As CSistema, z As Ionic.Zip.ZipFile, Pacchetto As Dictionary(Of String, Object), listafilecampi As Dictionary(Of String, List(Of Object())), ByRef errore As CErrore) As Boolean
        Dim tabellafile As DataTable
        Dim tabellafilecampo As DataTable
        Dim stringarecordfile As String
        Dim txtrecord As String
        Dim d As Dictionary(Of String, Object)
        Dim righe As DataRow()
        Dim bytefile() As Byte
        Dim rr As Object()
        Dim txtarc As String
        Dim percorsoFile As DatPercorsoFile
        Dim elencocampi As List(Of String)
        errore.Reset()
        Try
            ' The keys are copied into a list, so their order sets the order in which files are
            ' added.
            elencocampi = New List(Of String)(listafilecampi.Keys)
            txtrecord = ""
            ' lo_file is read once here, and every lookup below is an in-memory Select on this
            ' table rather than a new query.
            tabellafile = Sistema.Tabella("SELECT gguidrif,gguid,tid,uta,ut,arc,filename,tablename FROM lo_file")
            'LOGO
            For Each t In elencocampi
                If t = "*logo*" Then
                    righe = tabellafile.Select("gguidrif='logo1'")
                    If righe.Count > 0 Then
                        ' Only the first lo_file row matching logo1 is used, and nothing is
                        ' exported when RecuperaFile returns Nothing.
                        bytefile = MMain.DB.RecuperaFile(Sistema, "*logo*", "logo1")
                        If Not IsNothing(bytefile) Then
                            ' The "file" list is created on the first file found, so a package
                            ' with no exported files has no "file" key at all.
                            If Not Pacchetto.ContainsKey("file") Then Call Pacchetto.Add("file", New List(Of Object))

                            ' The entry is named by the stored filename. If that name is already
                            ' in the zip, the bytes are not added again, but the metadata below is
                            ' still appended.
                            If Not z.ContainsEntry(righe(0)("filename")) Then
                                Call z.AddEntry(righe(0)("filename"), bytefile)
                            End If

                            d = New Dictionary(Of String, Object)
                            Call d.Add("gguid", righe(0)("gguid"))
                            Call d.Add("tid", righe(0)("tid"))
                            Call d.Add("uta", righe(0)("uta"))
                            Call d.Add("ut", righe(0)("ut"))
                            Call d.Add("arc", righe(0)("arc"))
                            Call d.Add("tablename", "*logo*")
                            Call d.Add("fieldname", "")
                            Call d.Add("gguidrec", "")
                            Call d.Add("gguidrif", "logo1")
                            Call d.Add("type", CDati.CTEMPFile.TipoFile.Immagine)
                            Call d.Add("filename", righe(0)("filename"))
                            Call Pacchetto("file").Add(d)
                        End If
                    End If
                ElseIf t = "*welcome*" Then
                    ' Six welcome slots are tried, one for each j: j=1 gives "welcome" and j=2..6
                    ' give "welcome1".."welcome5". Slots with no lo_file row are skipped.
                    For j As Integer = 1 To 6
                        Select Case j
                            Case 1
                                txtarc = "welcome"
                            Case 2
                                txtarc = "welcome1"
                            Case 3
                                txtarc = "welcome2"
                            Case 4
                                txtarc = "welcome3"
                            Case 5
                                txtarc = "welcome4"
                            Case 6
                                txtarc = "welcome5"
                        End Select

                        righe = tabellafile.Select("gguidrif='" & txtarc & "'")
                        If righe.Count > 0 Then
                            bytefile = MMain.DB.RecuperaFile(Sistema, "*welcome*", txtarc)
                            If Not IsNothing(bytefile) Then
                                If Not Pacchetto.ContainsKey("file") Then Call Pacchetto.Add("file", New List(Of Object))

                                If Not z.ContainsEntry(righe(0)("filename")) Then
                                    Call z.AddEntry(righe(0)("filename"), bytefile)
                                End If

                                d = New Dictionary(Of String, Object)
                                Call d.Add("gguid", righe(0)("gguid"))
                                Call d.Add("tid", righe(0)("tid"))
                                Call d.Add("uta", righe(0)("uta"))
                                Call d.Add("ut", righe(0)("ut"))
                                Call d.Add("arc", righe(0)("arc"))
                                Call d.Add("tablename", "*welcome*")
                                Call d.Add("fieldname", "")
                                Call d.Add("gguidrec", "")
                                Call d.Add("gguidrif", txtarc)
                                Call d.Add("type", CDati.CTEMPFile.TipoFile.Immagine)
                                Call d.Add("filename", righe(0)("filename"))
                                Call Pacchetto("file").Add(d)
                            End If
                        End If
                    Next


                Else
                    ' For a table key, each element of its list names a field in rr(0) and gives
                    ' that field's kind in rr(1). Only records whose field is not empty are read.
                    For Each rr In listafilecampi(t)
                        'esporto tutti i file collegati in in un campo o un alias
                        tabellafilecampo = Sistema.Tabella("SELECT gguid," & rr(0) & " FROM " & t & " WHERE " & rr(0) & "<> ''")
                        For Each riga As DataRow In tabellafilecampo.Rows
                            stringarecordfile = riga(rr(0))

                            ' The field holds JSON with a gguidfile key. Backslashes are doubled
                            ' first so that path-like text parses as literal backslashes instead
                            ' of JSON escape sequences.
                            d = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(Replace(stringarecordfile, "\", "\\"))

                            'recupero i dati del file dalla tabella lo_file
                            righe = tabellafile.Select("gguidrif='" & d("gguidfile") & "'")

                            If righe.Count > 0 Then
                                ' The file bytes are fetched by table name and gguidfile, and a
                                ' reference with no lo_file row or no bytes is skipped.
                                bytefile = MMain.DB.RecuperaFile(Sistema, t, d("gguidfile"))
                                If Not IsNothing(bytefile) Then
                                    If Not Pacchetto.ContainsKey("file") Then Call Pacchetto.Add("file", New List(Of Object))
                                    ' The zip entry is named by gguidfile plus the extension of
                                    ' the stored filename. For example, gguidfile abc with
                                    ' filename foto.jpg gives abc.jpg when SmontaPercorso yields
                                    ' jpg. With no filename or extension, the entry is just abc.
                                    txtrecord = d("gguidfile")
                                    If righe(0)("filename") <> "" Then
                                        percorsoFile = SmontaPercorso(righe(0)("filename"))
                                        If percorsoFile.EstensioneFile <> "" Then txtrecord &= "." & percorsoFile.EstensioneFile
                                    End If

                                    ' When several records point to the same file, only the first
                                    ' one adds an entry and a metadata record, so each file
                                    ' appears once in the package.
                                    If Not z.ContainsEntry(txtrecord) Then
                                        Call z.AddEntry(txtrecord, bytefile)
                                        d = New Dictionary(Of String, Object)
                                        Call d.Add("gguid", righe(0)("gguid"))
                                        Call d.Add("tid", righe(0)("tid"))
                                        Call d.Add("uta", righe(0)("uta"))
                                        Call d.Add("ut", righe(0)("ut"))
                                        Call d.Add("arc", righe(0)("arc"))
                                        Call d.Add("tablename", Trim(righe(0)("tablename")))
                                        ' fieldname and gguidrec record which field of which
                                        ' record referenced the file, unlike the logo and welcome
                                        ' entries, which leave both empty.
                                        Call d.Add("fieldname", rr(0))
                                        Call d.Add("gguidrec", Trim(riga("gguid")))
                                        Call d.Add("gguidrif", Trim(righe(0)("gguidrif")))
                                        '17/01/2025
                                        If rr(1) = CDati.TipoCampo.Immagine Or rr(1) = CDati.TipoCampo.Firma Then
                                            d.Add("type", CDati.CTEMPFile.TipoFile.Immagine)
                                        ElseIf rr(1) = CDati.TipoCampo.File Then
                                            d.Add("type", CDati.CTEMPFile.TipoFile.File)
                                        Else
                                            ' Image and signature fields are exported as images
                                            ' and file fields as files. Any other field kind keeps
                                            ' the type stored in lo_file.
                                            d.Add("type", righe(0)("type"))
                                        End If
                                        'fine 17/01/2025
                                        Call d.Add("filename", Trim(righe(0)("filename")))
                                        Call Pacchetto("file").Add(d)
                                    End If
                                End If
                            End If
                        Next
                    Next
                End If
            Next
        Catch ex As Exception
            ' Returning here leaves z and Pacchetto partly filled, so callers must check the
            ' result before using them.
            errore.CodiceErrore = "E365DD"
            errore.MessaggioErrore = ex.Message
            Return False
        End Try
        Return True
    End Function

    Public Function LinkRedirect(Link As String, ByRef errore As CErrore) As Boolean
        errore.Reset()
        Try
            Dim linkraggiungibile As String = ""
            ' The language picks the suffix. For example, Link "promo" becomes "promo_it" in
            ' Italian, "promo_es" in Spanish, and "promo_en" for any other language.
            Select Case MMain.NT.Lingua
                Case "it"
                    linkraggiungibile = Link & "_it"
                Case "es"
                    linkraggiungibile = Link & "_es"
                Case Else
                    linkraggiungibile = Link & "_en"
            End Select

            If linkraggiungibile <> "" Then
                ' The suffixed name is appended to a fixed address and handed to Process.Start. A
                ' failure to start is caught below and reported as E365B.
                Dim A As System.Diagnostics.Process = System.Diagnostics.Process.Start("https://shop.example/r/" & linkraggiungibile)
            End If
        Catch ex As Exception
            errore.CodiceErrore = "E365B"
            errore.MessaggioErrore = ex.Message
            Return False
        End Try

        Return True
    End Function

    Public Function CINPUT(Messaggio As String, Optional ValoreDefault As String = "", Optional Password As Boolean = False) As String
        Dim f As FInputBox = New FInputBox
        Call f.Imposta(Messaggio, ValoreDefault, Password)
        f.TopMost = True
        Call f.ShowDialog()
        ' Valore is read before Dispose, because the form's values are no longer reliable once it
        ' is disposed.
        CINPUT = f.Valore
        Call f.Dispose()
    End Function

    Public Function CPARAMETRO(Chiave As String) As String
        If LCase(Chiave) = "$monthname" Then
            ' The key is matched case-insensitively, and only "$monthname" is known. It returns
            ' the current month's name in lower case in the current culture, and any other key
            ' returns an empty string.
            CPARAMETRO = LCase(MonthName(Now.Date.Month))
        Else
            CPARAMETRO = ""
        End If
    End Function

    Public Function CBOX(Messaggio As String, Pulsanti As FMessaggio.TipoPulsanti, Icona As FMessaggio.TipoIcona, Optional TestoPulsante As String = "OK") As FMessaggio.TipoMessaggio
        Dim f As FMessaggio = New FMessaggio
        Call f.Imposta(Messaggio, Pulsanti, Icona, TestoPulsante)
        f.TopMost = True
        Call f.ShowDialog()
        ' Same pattern as CINPUT: a modal topmost dialog whose result is read before the form is
        ' disposed.
        CBOX = f.Valore
        Call f.Dispose()
    End Function

    Public Sub EliminaFileLog(NomeFile As String)
        Try
            If System.IO.File.Exists(NomeFile) Then
                ' Errors from the delete are swallowed, so clearing a log never interrupts the
                ' caller.
                System.IO.File.Delete(NomeFile)
            End If
        Catch ex As Exception

        End Try
    End Sub

    Public Sub SalvaFileLog(NomeFile As String, Riga As String)
        Try
            If Not System.IO.File.Exists(NomeFile) Then
                Using sw As StreamWriter = System.IO.File.CreateText(NomeFile)
                    ' Each line is prefixed by the current date and time in the current culture,
                    ' followed by three spaces. Write errors are swallowed like the delete in
                    ' EliminaFileLog.
                    sw.WriteLine(Now.ToString & "   " & Riga)
                End Using
            Else
                Using sw As StreamWriter = System.IO.File.AppendText(NomeFile)
                    sw.WriteLine(Now.ToString & "   " & Riga)
                End Using
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Pastes RigheCopiate just after the grid's focused row. The rows below the focused row are
    ''' taken out, the copies are added, and the taken-out rows are then added back at the end. For
    ''' example, with A,B,C,D and focus on B, pasting X gives A,B, then the new copy of X, then C,D.
    ''' With no focused data row, the copies are added without moving anything.
    ''' </summary>
    Public Function IncollaRigheTabellaGenerica(Tabella As CTabella, ByRef errore As CErrore) As Boolean
        Dim rw As DataRow
        Dim newRow As DataRow
        Dim pri As Boolean

        errore.Reset()
        Dim ElencoRighecancellate As New List(Of DataRow)
        Try
            ' Grid updates are suspended while rows are removed and re-added. EndDataUpdate in
            ' Finally resumes them on every path.
            Call Tabella.VistaGriglia.BeginDataUpdate()
            Dim riga As DataRow = Tabella.VistaGriglia.GetDataRow(Tabella.VistaGriglia.FocusedRowHandle)
            If Not IsNothing(riga) Then
                pri = False
                Dim righeveldopivecchie As New List(Of DataRow)
                For Each rw In Tabella.TabellaDati.Rows
                    ' pri turns true only after the focused row has been passed, so the focused
                    ' row itself stays in place and only later rows that are not deleted are
                    ' moved.
                    If pri AndAlso rw.RowState <> DataRowState.Deleted Then
                        newRow = Tabella.TabellaDati.NewRow
                        newRow.ItemArray = rw.ItemArray
                        Call ElencoRighecancellate.Add(newRow)
                        Call righeveldopivecchie.Add(rw)
                        ' A copied row among them is pasted from its copy, since a removed row
                        ' has no values left to read.
                        If RigheCopiate.Contains(rw) Then RigheCopiate(RigheCopiate.IndexOf(rw)) = newRow
                    End If
                    If rw.Equals(riga) Then
                        pri = True
                    End If
                Next

                ' The originals are removed only after the loop over Rows, because removing them
                ' during the For Each would change the collection being enumerated.
                For Each row As DataRow In righeveldopivecchie
                    If (row.RowState <> DataRowState.Deleted) Then
                        Call Tabella.TabellaDati.Rows.Remove(row)
                    End If
                Next
            End If
            ' Copied rows marked Deleted are skipped, and each remaining row becomes a new row
            ' from AggiungiRiga(True).
            For Each riga In RigheCopiate
                If (riga.RowState <> DataRowState.Deleted) Then
                    Dim ROC = Tabella.AggiungiRiga(True)
                    For Each col As DataColumn In riga.Table.Columns
                        ' gguid and tid are not copied, so the pasted row keeps what AggiungiRiga
                        ' gave it and gets a new tid below. Columns missing from the target table
                        ' are ignored, which lets rows be pasted between tables whose columns
                        ' differ.
                        If col.ColumnName <> "gguid" And col.ColumnName <> "tid" Then
                            If ROC.Table.Columns.Contains(col.ColumnName) Then
                                ROC(col.ColumnName) = riga(col.ColumnName)
                            End If
                        End If
                    Next
                    If ROC.Table.Columns.Contains("tid") Then
                        ROC("tid") = NTID()
                    End If
                    If ROC.Table.Columns.Contains("NN") Then
                        ' NN is set on every pasted row when the table has that column.
                        ROC("NN") = True
                    End If
                End If
            Next
        Catch ex As Exception
            errore.CodiceErrore = "E365"
            errore.MessaggioErrore = ex.Message
            Return False
        Finally
            ' The rows taken out go back even when the paste fails.
            For Each newRow In ElencoRighecancellate
                ' Rows.Add appends at the end, so the saved rows land after every row pasted
                ' above, which places the paste right after the focused row.
                Call Tabella.TabellaDati.Rows.Add(newRow)
            Next
            Call Tabella.VistaGriglia.EndDataUpdate()
        End Try

        ' Reached only when no exception occurred. On failure the Catch has already returned
        ' False, after the Finally restored the rows.
        Return True
    End Function

End Class
