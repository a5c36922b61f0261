' Lets Lua scripts write single fields of a wrapped data row and save it, and exposes file,
' printed-report and cart objects to scripts. setvalue converts each incoming value to match the
' column's type, marks the row changed through its "NN" column, and can fetch an image file and
' build a thumbnail for it. Full image bytes fetched by setvalue wait in the immagini dictionary
' until save() has stored the row and then writes them with one UPDATE each. Calling save() is
' therefore what persists both the row and any pending images.
Imports System.Data.SqlClient
Imports DevExpress.Spreadsheet
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraSpreadsheet
Imports Ionic.Zip
Imports MoonSharp.Interpreter
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

Partial Class CLUA

    Partial Class DataRow

        ''' <summary>
        ''' Any exception inside is swallowed, so a failed conversion or download leaves the row
        ''' partly updated and reports nothing to the script; only an unknown column prints a
        ''' message.
        ''' </summary>
        Public Sub setvalue(columnname As String, value As Object)
            Try

                If Riga.Table.Columns.Contains(columnname) Then
                    Dim rvalue As Object = value
                    ' DateTime columns take a date string, which is stored only if IsDate accepts
                    ' it and is otherwise ignored, or a number of seconds since 1970-01-01 00:00,
                    ' so 86400 becomes 1970-01-02 00:00; Nothing stores DBNull.
                    If Riga.Table.Columns(columnname).DataType = System.Type.GetType("System.DateTime") Then
                        If Not IsNothing(value) Then
                            If TypeOf value Is String Then
                                If IsDate(value) Then
                                    Riga(columnname) = value
                                End If
                            Else
                                Dim mydate As Double = CType(value, Double)
                                Dim rulerate As Date = New Date(1970, 1, 1, 0, 0, 0, 0)
                                rvalue = rulerate.AddSeconds(mydate)
                                Riga(columnname) = rvalue
                            End If
                        Else
                            Riga(columnname) = DBNull.Value
                        End If
                    ElseIf Riga.Table.Columns(columnname).DataType = System.Type.GetType("System.String") Then
                        If Not IsNothing(rvalue) Then
                            Riga(columnname) = rvalue.ToString
                            ' A value containing "gguidfile" is read as a JSON object whose
                            ' "gguidfile" key names a stored file; thumbnail work happens only
                            ' when a companion "thumb_" column exists.
                            If InStr(rvalue, "gguidfile") > 0 Then
                                If Riga.Table.Columns.Contains("thumb_" & columnname) Then
                                    Dim ctd As CDati.CTabellaDB = MMain.DB.CreaCTabellaDB(MMain.NT.Sistema, Me.tablename)
                                    If ctd.Campi(columnname).TipoCampo = CDati.TipoCampo.Immagine Then
                                        Try
                                            Dim objfile As Dictionary(Of String, Object)
                                            objfile = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(rvalue)
                                            Dim FILEDaScaricare As Byte()
                                            FILEDaScaricare = MMain.DB.RecuperaFile(MMain.NT.Sistema, "", objfile("gguidfile").ToString)
                                            If Not IsNothing(FILEDaScaricare) Then
                                                ' The thumbnail is scaled into a square of
                                                ' DimensioneThumb on each side, and its bytes go
                                                ' into the "thumb_" column at once.
                                                Dim fileimmagine As System.Drawing.Image = MMain.NT.ScalaImmagine(FILEDaScaricare, MMain.NT.Sistema.DimensioneThumb, MMain.NT.Sistema.DimensioneThumb, False)
                                                Me.Riga("thumb_" & columnname) = MMain.NT.BufferImmagine(fileimmagine)
                                                If IsNothing(Me.immagini) Then
                                                    Me.immagini = New Dictionary(Of String, Byte())
                                                End If
                                                ' Removing an old entry first lets setvalue run
                                                ' repeatedly on the same column without Add failing
                                                ' on a duplicate key; the key is the "thumb_" column
                                                ' name, which save() uses as the column to update.
                                                If Me.immagini.ContainsKey("thumb_" & columnname) Then
                                                    Me.immagini.Remove("thumb_" & columnname)
                                                End If
                                                Me.immagini.Add("thumb_" & columnname, FILEDaScaricare)
                                            End If
                                        Catch ex As Exception
                                            Me.Riga("thumb_" & columnname) = Nothing
                                        End Try
                                    End If
                                    ' For signature fields the value written just above is
                                    ' replaced by an empty string.
                                    If ctd.Campi(columnname).TipoCampo = CDati.TipoCampo.Firma Then
                                        Me.Riga(columnname) = ""
                                    End If
                                End If
                            End If
                        Else
                            Riga(columnname) = ""
                        End If
                    Else
                        ' The choice depends on the type of the value already in the cell, not of
                        ' the new value, so a DBNull cell takes the numeric path.
                        If Riga(columnname).GetType.ToString = "System.Byte[]" Then
                            Riga(columnname) = rvalue
                        Else
                            ' Values that IsNumeric rejects are stored as 0, so "abc" becomes 0.
                            If Not IsNumeric(rvalue) Then
                                Riga(columnname) = 0
                            Else
                                Riga(columnname) = rvalue
                            End If
                        End If
                    End If
                    ' Set after every branch, including an ignored date string, so the row always
                    ' counts as changed.
                    If Riga.Table.Columns.Contains("NN") Then
                        Riga("NN") = True
                    End If
                Else
                    MMain.LUA.GestoreOutput.print("** THE COLUMN " & columnname & " IN TABLE " & Me._tablename & " DOES NOT EXIST")
                End If

            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' Returns False for an empty table name or when the row save fails; pending images are
        ''' written only after the row is stored, and only when tview is Nothing.
        ''' </summary>
        Public Function save() As Boolean
            If Me.tablename = "" Then
                Return False
            End If
            If Riga.Table.Columns.Contains("NN") Then
                Riga("NN") = True
            End If
            If Not MMain.DB.SalvaDatiRiga(Me.tablename, Me.Riga, MMain.NT.Sistema, MMain.Errore, Nothing, True) Then
                Return False
            End If
            If IsNothing(Me.tview) Then
                If Not IsNothing(Me.immagini) Then
                    For Each pn As String In Me.immagini.Keys
                        ' Quotes in the gguid are doubled so the value stays inside the SQL
                        ' literal; the first file that fails to save stops the loop and returns
                        ' False, and files written before it stay stored.
                        If Not MMain.NT.Sistema.SalvaFile("UPDATE " & Me.tablename & " SET " & pn & "=@f WHERE gguid='" & Replace(Me.Riga("gguid").ToString, "'", "''") & "'", CDati.CTEMPFile.TipoFile.Immagine, Me.immagini(pn), Me.Riga("gguid"), True, MMain.Errore) Then
                            Return False
                        End If
                    Next
                End If
            End If
            Return True
        End Function

    End Class

    ''' <summary>
    ''' MoonSharpUserData makes these members callable from Lua; the wrapped System.IO.FileInfo must
    ''' be set before any method is used.
    ''' </summary>
    <MoonSharpUserData>
    Friend Class FileInfo

        Public file As System.IO.FileInfo

        Public Function dimension() As Long
            Return file.Length
        End Function

        Public Function name() As String
            Return file.Name
        End Function

        ''' <summary>
        ''' Builds an in-memory zip holding only this file and returns the archive bytes as base64;
        ''' FlattenFoldersOnExtract drops the stored folder path when the archive is extracted.
        ''' </summary>
        Public Function convertfiletobase64zip() As String

            Using MyZipFile As New ZipFile()

            MyZipFile.FlattenFoldersOnExtract = True

            MyZipFile.AddFile(file.FullName)

            Using stream As New System.IO.MemoryStream()

            MyZipFile.Save(stream)

            Dim byteDati As Byte() = stream.ToArray

            Dim dv As String = Convert.ToBase64String(stream.ToArray)

            Return dv

            End Using
            End Using

        End Function

        Public Function convertfiletobase64() As String
            Return Convert.ToBase64String(System.IO.File.ReadAllBytes(file.FullName))
        End Function

    End Class

    <MoonSharpUserData>
    Friend Class PrintedReport

        Private report As CPrintedReport

        Public Sub New(FileReport As String)
            report = New CPrintedReport(FileReport)
        End Sub

        ''' <summary>
        ''' Each get wraps the report's current table in a new CLUA.DataTable, while set replaces
        ''' the report's table with the one wrapped by the given object.
        ''' </summary>
        Public Property datatable As CLUA.DataTable
            Get
                Dim nu As CLUA.DataTable = New CLUA.DataTable
                nu.Tabella = report.TabellaDati
                Return nu
            End Get
            Set(value As CLUA.DataTable)
                report.TabellaDati = value.Tabella
            End Set
        End Property

        Public Sub setfield(namefield As String, nameobject As String)
        End Sub

        Public Sub New(ByteReport As Byte())
            report = New CPrintedReport(ByteReport)
        End Sub

        Public Sub show()
            report.Show()
        End Sub

    End Class

    <MoonSharpUserData>
    Friend Class Carttable

        Public Sub clearcartrows()
        End Sub

        Public Sub savecart()
        End Sub

    End Class
End Class
