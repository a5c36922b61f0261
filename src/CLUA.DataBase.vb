' Wraps database operations as lowercase public methods of a nested DataBase class. They cover
' reading and writing image and file fields, uploading stored files over HTTP, counters, printing
' a record into a Document, editing field and list definitions in so_fields and so_lists, and
' deleting rows. Image and file fields hold a small JSON object: its gguidfile key names the
' stored file and its nomefile key keeps the original name, which loadfile writes and
' savefieldimage and uploadfiletoserver read back. date_format, subtable_addpairing,
' subtable_tablename and viewcolumn share one order: update so_fields with tid and ut stamped,
' then pass the row key to SalvainSyncBOX. Depending on the method, errors surface through
' LUA.GestoreErrore, MMain.Errore or a call to VisualizzaErrore.
Imports System.Data.OleDb
Imports System.Net
Imports TXTextControl
Imports Newtonsoft.Json.Linq
Imports Newtonsoft.Json

Partial Friend Class CLUA
    Partial Friend Class DataBase

        ''' <summary>
        ''' Writes the file referenced by an image field of one record to disk, named rootname plus
        ''' the stored file name. On failure it returns False with errorcode and errormessage set:
        ''' S001 for bad input or missing data, 912L for an exception.
        ''' </summary>
        Public Function savefieldimage(tablename As String, fieldname As String, gguidrecord As String, savepath As String, rootname As String) As Boolean
            Dim dt As System.Data.DataTable
            Dim dr As System.Data.DataRow
            Dim valore As Dictionary(Of String, Object)
            Dim gguidfile As String
            Dim nomefile As String
            Try
                ' Clears the previous error so that a caller reading GestoreErrore after a True
                ' result sees empty values.
                LUA.GestoreErrore.errorcode = ""
                LUA.GestoreErrore.errormessage = ""

                If tablename = "" Then
                    LUA.GestoreErrore.errorcode = "S001"
                    LUA.GestoreErrore.errormessage = "table name is missing"
                    Return False
                End If
                If fieldname = "" Then
                    LUA.GestoreErrore.errorcode = "S001"
                    LUA.GestoreErrore.errormessage = "field name is missing"
                    Return False
                End If
                If gguidrecord = "" Then
                    LUA.GestoreErrore.errorcode = "S001"
                    LUA.GestoreErrore.errormessage = "record value is missing"
                    Return False
                End If
                If gguidrecord = "" Then
                    LUA.GestoreErrore.errorcode = "S001"
                    LUA.GestoreErrore.errormessage = "record value is missing"
                    Return False
                End If
                If savepath = "" Then
                    LUA.GestoreErrore.errorcode = "S001"
                    LUA.GestoreErrore.errormessage = "File save path is missing"
                    Return False
                End If
                ' Mid starting at Len(savepath) yields the last character. For C:\img that is g,
                ' so the path becomes C:\img\ before the file name is appended.
                If Mid(savepath, Len(savepath)) <> "\" Then
                    savepath = savepath & "\"
                End If

                ' Single quotes in the gguid are doubled so a quote cannot end the SQL literal
                ' early. Only the first matching row is used.
                dt = NT.Sistema.Tabella("SELECT * from " & tablename & " WHERE gguid='" & Replace(gguidrecord, "'", "''") & "'")
                If dt.Rows.Count = 0 Then
                    LUA.GestoreErrore.errorcode = "S001"
                    LUA.GestoreErrore.errormessage = "image data not found"
                    Return False
                End If
                dr = dt.Rows(0)
                ' An empty field value gets the same image data not found error as a missing row.
                If NT.CheckStringDBNull(dr.Item(fieldname)) = "" Then
                    LUA.GestoreErrore.errorcode = "S001"
                    LUA.GestoreErrore.errormessage = "image data not found"
                    Return False
                End If
                ' The JSON must contain both gguidfile and nomefile. A missing key makes the
                ' Dictionary indexer throw, which ends in the 912L branch.
                valore = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(dr.Item(fieldname))
                gguidfile = valore("gguidfile")
                nomefile = NT.SmontaPercorso(valore("nomefile")).NomeFileCompleto
                ' With no stored original name the gguid plus .jpg is used, so gguid abc gives
                ' abc.jpg. Rootname is then prefixed, so rootname img_ gives img_abc.jpg.
                If nomefile = "" Then nomefile = gguidfile & ".jpg"
                nomefile = rootname & nomefile

                ' The whole parsed JSON is passed along with the full target path, savepath plus
                ' nomefile. True follows whenever this call returns without an exception.
                DB.RecuperaEScaricaImmagine(NT.Sistema, tablename, fieldname, gguidrecord, valore, (savepath & nomefile))
            Catch ex As Exception
                LUA.GestoreErrore.errorcode = "912L"
                LUA.GestoreErrore.errormessage = ex.Message
                Return False
            End Try
            Return True
        End Function
        ''' <summary>
        ''' Sends a stored file's bytes in a POST and returns the url key of the JSON reply. It
        ''' returns an empty string when no bytes are found, when the reply's result is KO, or on
        ''' any exception.
        ''' </summary>
        Public Function uploadfiletoserver(gguidfile As String, filename As String) As String
            Dim dati As Byte()
            Dim Req As HttpWebRequest
            Dim Res As HttpWebResponse
            Dim stream As System.IO.Stream
            Dim resJ As Dictionary(Of String, Object)

            Try
                dati = Nothing

                ' A value starting with { after trimming is treated as field JSON, such as
                ' {"gguidfile":"abc","nomefile":"a.pdf"}, and its gguidfile key is used. Malformed
                ' JSON returns an empty string at once.
                If Mid(Trim(gguidfile), 1, 1) = "{" Then
                    Try
                        Dim val As Dictionary(Of String, Object) = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(gguidfile)
                        If val.ContainsKey("gguidfile").ToString Then
                            dati = DB.RecuperaFile(NT.Sistema, "", val("gguidfile").ToString)
                        End If
                    Catch ex As Exception
                        Return ""
                    End Try
                Else
                    dati = DB.RecuperaFile(NT.Sistema, "", gguidfile)
                End If

                ' Returns an empty string when no bytes were obtained by either path.
                If IsNothing(dati) Then Return ""

                ' The query carries the current account's token, the system name and the file name
                ' with spaces turned into underscores, so my file.pdf becomes my_file.pdf.
                ' EscapeUriString then escapes the assembled URL.
                Req = NT.CreaConnessioneHTTP(Uri.EscapeUriString("https://app.cloudsync.example/_sync/?action=file_upload_temp&token=" & NT.AccountMCP.Item(NT.AccountAttuale).TokenAccount & "&db=" & NT.Sistema.NomeSistema & "&filename=" & Replace(filename, " ", "_")))
                Req.ContentType = "xxx"
                Req.Method = "POST"
                ' ContentLength has to equal the exact byte count and be set before
                ' GetRequestStream opens the body.
                Req.ContentLength = dati.Length
                stream = Req.GetRequestStream()
                stream.Write(dati, 0, dati.Length)
                ' Closing the request stream completes the body before GetResponse waits for the
                ' reply.
                stream.Close()
                Res = Req.GetResponse
                ' The reply is decoded with the system default encoding and parsed as a flat JSON
                ' object.
                Using Lettore As New System.IO.StreamReader(Res.GetResponseStream(), System.Text.Encoding.Default)
                    resJ = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(Lettore.ReadToEnd)
                End Using
                ' A KO reply passes its message key to VisualizzaErrore and yields an empty
                ' string. Any other reply must contain url, otherwise the catch handles the
                ' missing key.
                If resJ("result") = "KO" Then
                    If Not IsNothing(FM) Then FM.VisualizzaErrore(resJ("message"))
                    Return ""
                End If

                Return resJ("url").ToString
            Catch ex As Exception
                If Not IsNothing(FM) Then FM.VisualizzaErrore(ex.Message)
                Return ""
            End Try
        End Function
        ''' <summary>
        ''' Stores a disk file into an image or file field of one record and returns True only after
        ''' every step succeeds. Failed preconditions return False without a message: a missing
        ''' file, an empty gguid, no table definition, an unknown field, a wrong field type, or no
        ''' record. Exceptions go to VisualizzaErrore.
        ''' </summary>
        Public Function loadfile(pathfile As String, tablename As String, fieldname As String, gguidrecord As String) As Boolean
            Try
                Dim cbase As CDati.CTabellaDB
                If System.IO.File.Exists(pathfile) = False Then
                    Return False
                End If
                If gguidrecord = "" Then Return False
                cbase = DB.CreaCTabellaDB(NT.Sistema, tablename)
                If IsNothing(cbase) Then Return False
                If cbase.Campi.ContainsKey(fieldname) = False Then Return False
                ' Only Immagine and File fields pass. These are exactly the two branches below, so
                ' the final Return False is normally not reached.
                If Not cbase.Campi.Item(fieldname).TipoCampo = CDati.TipoCampo.Immagine And Not cbase.Campi.Item(fieldname).TipoCampo = CDati.TipoCampo.File Then Return False

                Dim dt As System.Data.DataTable
                Dim dr As System.Data.DataRow

                dt = NT.Sistema.Tabella("SELECT * FROM " & tablename & " WHERE gguid='" & Replace(gguidrecord, "'", "''") & "'")
                If dt.Rows.Count = 0 Then Return False
                dr = dt.Rows(0)

                If cbase.Campi(fieldname).TipoCampo = CDati.TipoCampo.Immagine Then
                    Dim fileinfo As New System.IO.FileInfo(pathfile)
                    ' The extension is compared lowercased, so photo.JPG passes while photo.gif
                    ' returns False.
                    If fileinfo.Extension.ToLower <> ".png" And fileinfo.Extension.ToLower <> ".jpg" And fileinfo.Extension.ToLower <> ".jpeg" Then
                        Return False
                    End If

                    Dim gguidfile As String
                    Dim json As Dictionary(Of String, String)
                    Dim imagebuffer As Byte()
                    Dim img As Image
                    Dim thimage As Image
                    Dim cm As OleDbCommand
                    Dim z As OleDbParameter
                    Dim bufferimg As Byte()
                    Dim sql As String

                    ' A fresh gguid on every load means a new stored file each time, and the field
                    ' is repointed to it.
                    gguidfile = System.Guid.NewGuid.ToString

                    json = New Dictionary(Of String, String)
                    json.Add("gguidfile", gguidfile)
                    ' These are the gguidfile and nomefile keys that savefieldimage reads back.
                    json.Add("nomefile", NT.SmontaPercorso(pathfile).NomeFileCompleto)

                    imagebuffer = System.IO.File.ReadAllBytes(pathfile)
                    ' The same decoded Image feeds both InserisciFile and the thumbnail below.
                    img = Image.FromStream(New System.IO.MemoryStream(imagebuffer))
                    ' The file is inserted before the field is updated, so a failed insert leaves
                    ' the record's field untouched.
                    If Not DB.InserisciFile(NT.Sistema, tablename, gguidfile, pathfile, img, CDati.CTEMPFile.TipoFile.Immagine, NT.NTID, MMain.Errore) Then
                        Return False
                    End If

                    If Not NT.Sistema.EseguiSQL("UPDATE " & tablename & " SET " & fieldname & "='" & NT.CONVAP(JsonConvert.SerializeObject(json)) & "' WHERE gguid='" & Replace(gguidrecord, "'", "''") & "'", MMain.Errore, "LUAFILE", False) Then
                        Return False
                    End If

                    ' A thumbnail sized by DimensioneThumb in both dimensions goes to a companion
                    ' column named thumb_ plus the field name, such as thumb_foto for field foto.
                    thimage = NT.ScalaImmagine(img, NT.Sistema.DimensioneThumb, NT.Sistema.DimensioneThumb, False)
                    sql = "UPDATE " & tablename & " SET " & "thumb_" & fieldname & "=@immagine WHERE gguid='" & Replace(gguidrecord, "'", "''") & "'"
                    ' On SQL Server the named placeholder becomes ?, and the single parameter then
                    ' binds by position.
                    If NT.Sistema.TipoDB = CDati.TipoDataBase.SQLServer Then
                        sql = Replace(sql, "@immagine", "?")
                    End If
                    cm = New OleDbCommand(sql, NT.Sistema.CN)
                    bufferimg = NT.BufferImmagine(thimage)
                    z = New OleDbParameter("@immagine", SqlDbType.Image)
                    z.Value = bufferimg
                    cm.Parameters.Add(z)
                    ' ExecuteNonQuery needs NT.Sistema.CN to be open at this point.
                    cm.ExecuteNonQuery()

                    Return True
                ElseIf cbase.Campi(fieldname).TipoCampo = CDati.TipoCampo.File Then
                    Dim gguidfile As String
                    Dim json As Dictionary(Of String, String)
                    Dim filebuffer As Byte()

                    gguidfile = System.Guid.NewGuid.ToString

                    json = New Dictionary(Of String, String)
                    json.Add("gguidfile", gguidfile)
                    json.Add("nomefile", NT.SmontaPercorso(pathfile).NomeFileCompleto)
                    ' File fields also record tid in their JSON, which image fields do not.
                    json.Add("tid", NT.NTID)

                    filebuffer = System.IO.File.ReadAllBytes(pathfile)
                    If Not DB.InserisciFile(NT.Sistema, tablename, gguidfile, pathfile, filebuffer, CDati.CTEMPFile.TipoFile.File, NT.NTID, MMain.Errore) Then
                        Return False
                    End If

                    ' Besides the JSON, a companion column named file_ plus the field name
                    ' receives the plain file name, such as file_doc set to report.pdf for field
                    ' doc.
                    If Not NT.Sistema.EseguiSQL("UPDATE " & tablename & " SET " & fieldname & "='" & NT.CONVAP(JsonConvert.SerializeObject(json)) & "',file_" & fieldname & "='" & NT.NPAR(NT.SmontaPercorso(pathfile).NomeFileCompleto) & "' WHERE gguid='" & Replace(gguidrecord, "'", "''") & "'", MMain.Errore, "LUAFILE", False) Then
                        Return False
                    End If

                    Return True
                End If

                Return False
            Catch ex As Exception
                FM.VisualizzaErrore(ex.Message)
                Return False
            End Try
        End Function
        ''' <summary>
        ''' Gets a counter value as a string, or an empty string on any exception. A cloud system
        ''' asks CSincro using the current account. Otherwise ValoreNuovoContatore is called with a
        ''' Single of 0 and True.
        ''' </summary>
        Public Function incrementcounter(gguidcounter As String) As String
            Try
                Dim val As Dictionary(Of String, Object)
                Dim sync As CSincro

                If NT.Sistema.Cloud Then
                    sync = New CSincro
                    val = sync.RecuperaValoreContatore(NT.AccountMCP(NT.AccountAttuale), NT.Sistema, gguidcounter, Errore)
                    If IsNothing(val) Then Return ""
                    ' The reply must contain valore; if it is missing the indexer throws and an
                    ' empty string is returned.
                    Return val("valore")
                Else
                    Dim valore As Single
                    valore = 0
                    Return DB.ValoreNuovoContatore(NT.Sistema, gguidcounter, valore, True)
                End If
            Catch ex As Exception
                Return ""
            End Try
        End Function
        ''' <summary>
        ''' Prints a record through CStampa with the given printer gguid and packs the result into a
        ''' Document: saved content plus orientation, page size and page count. It returns Nothing
        ''' when Stampa returns Nothing, and with no Try here, exceptions reach the caller.
        ''' </summary>
        Public Function createdocument(gguidprinter As String, tablename As String, gguid As String) As Document
            Dim document As Document
            Dim s As CStampa
            Dim lstparam As Dictionary(Of String, Object)
            Dim tx As TXTextControl.TextControl
            Dim buffer(0) As Byte
            document = New Document
            ' Dettaglio stays Nothing; only the print-related members are filled.
            document.Dettaglio = Nothing

            s = New CStampa
            lstparam = New Dictionary(Of String, Object)
            tx = s.Stampa(NT.Sistema, gguidprinter, tablename, gguid, lstparam, False, Errore, False)
            If IsNothing(tx) Then
                Return Nothing
            End If

            ' The content is saved in the internal Unicode binary format into buffer, which
            ' becomes Document.Stampa.
            tx.Save(buffer, TXTextControl.BinaryStreamType.InternalUnicodeFormat)
            document.landscape = tx.Landscape
            document.pagewidth = tx.PageSize.Width
            document.pageheight = tx.PageSize.Height
            document.pagenumber = tx.Pages
            document.Stampa = buffer

            Return document
        End Function

        ''' <summary>
        ''' Sistema starts as Nothing, so iscloud, date_format, the list and subtable methods and
        ''' viewcolumn all need it assigned before use. getind and addsyncbox use NT.Sistema
        ''' instead.
        ''' </summary>
        Public Sub New()
            Sistema = Nothing
        End Sub
        Public Function iscloud() As Boolean
            Return Sistema.Cloud
        End Function
        Public Function getind(tablename As String) As Single
            Return DB.RecuperaIND(tablename, NT.Sistema)
        End Function
        Public Sub addsyncbox(tablename As String, gguid As String)
            DB.SalvainSyncBOX(NT.Sistema, tablename, gguid, 0)
        End Sub

        ''' <summary>
        ''' Sets the dtype key in the style JSON of a field's so_fields row: format 0 gives data, 1
        ''' gives ora and 2 gives dataora. Any other number just removes dtype. A missing field row
        ''' changes nothing and still returns True.
        ''' </summary>
        Public Function date_format(tablename As String, fieldname As String, format As Integer) As Boolean
            Dim dt As System.Data.DataTable
            Dim param As Dictionary(Of String, Object)
            Dim param_str As String
            Dim sql As String
            dt = NT.Sistema.Tabella("SELECT * FROM so_fields WHERE tablename='" & Replace(tablename, "'", "''") & "' and fieldname='" & Replace(fieldname, "'", "''") & "'")
            If dt.Rows.Count > 0 Then
                param = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(dt.Rows(0).Item("style"))
                ' Removing the key first keeps Add from throwing when dtype already exists, for
                ' example when changing dataora to data.
                If param.ContainsKey("dtype") Then param.Remove("dtype")
                Select Case format
                    Case 0
                        param.Add("dtype", "data")
                    Case 1
                        param.Add("dtype", "ora")
                    Case 2
                        param.Add("dtype", "dataora")
                End Select
                param_str = JsonConvert.SerializeObject(param)

                sql = "UPDATE so_fields SET tid=" & NT.NTID & ","
                sql = sql & "ut='" & Sistema.NomeUtente & "',"
                sql = sql & "[style]='" & NT.CONVAP(param_str) & "' WHERE gguid='" & dt.Rows(0).Item("gguid") & "'"
                If Not Sistema.EseguiSQL(sql, MMain.Errore, "241", False) Then
                    Return False
                End If
                ' The gguid goes to SalvainSyncBOX only after the update succeeded.
                DB.SalvainSyncBOX(NT.Sistema, "so_fields", dt.Rows(0).Item("gguid"), 0)
            End If
            Return True
        End Function
        ''' <summary>
        ''' Collects the v value of each entry of listvalue from every so_lists row with this name.
        ''' A name with no rows returns Nothing while a list with no entries returns an empty list,
        ''' so callers can tell the two apart. A parse error also returns Nothing.
        ''' </summary>
        Public Function list_getvalues(listname As String) As List(Of String)
            Dim dt As System.Data.DataTable
            Dim val As List(Of String)
            Dim jsonval As JArray
            Dim trovato As Boolean
            Try
                val = New List(Of String)
                trovato = False
                dt = Sistema.Tabella("SELECT * FROM so_lists WHERE listname='" & Replace(listname, "'", "''") & "'")
                For Each dr As System.Data.DataRow In dt.Rows
                    trovato = True
                    jsonval = JsonConvert.DeserializeObject(Of JArray)(dr.Item("listvalue"))
                    ' Each array element must be an object with a v key, so [{"v":"Red","c":-1}]
                    ' yields Red.
                    For Each t As JObject In jsonval
                        val.Add(t("v").ToString)
                    Next
                Next
                If Not trovato Then Return Nothing
                Return val
            Catch ex As Exception
                Return Nothing
            End Try
        End Function
        ''' <summary>
        ''' Appends value to each so_lists row with this name that does not already contain it,
        ''' using an exact, case-sensitive match. A new entry gets c set to -1, and no result is
        ''' reported back.
        ''' </summary>
        Public Sub list_addvalue(listname As String, value As String)
            Dim dt As System.Data.DataTable
            Dim jsonval As JArray
            Dim obj As JObject
            Dim trovato As Boolean
            Dim newjson As String
            Dim sql As String

            dt = Sistema.Tabella("SELECT * FROM so_lists WHERE listname='" & Replace(listname, "'", "''") & "'")
            For Each dr As System.Data.DataRow In dt.Rows
                ' Reset for each row so that every row with this name is checked on its own.
                trovato = False
                jsonval = JsonConvert.DeserializeObject(Of JArray)(dr.Item("listvalue"))
                For Each t As JObject In jsonval
                    If t("v").ToString = value Then
                        trovato = True
                        Exit For
                    End If
                Next
                If Not trovato Then
                    obj = New JObject
                    obj.Add("v", value)
                    obj.Add("c", -1)
                    jsonval.Add(obj)
                    newjson = JsonConvert.SerializeObject(jsonval)
                    sql = "UPDATE so_lists SET tid=" & NT.NTID & ","
                    sql = sql & "ut='" & Sistema.NomeUtente & "',"
                    sql = sql & "listvalue='" & NT.CONVAP(newjson) & "' WHERE gguid='" & dr.Item("gguid") & "'"
                    Sistema.EseguiSQL(sql, MMain.Errore, "236", False)
                End If
            Next
        End Sub
        ''' <summary>
        ''' Adds a FROM and TO pair to the ABBI array in a field's param JSON unless an equal pair
        ''' exists, compared case-insensitively. The param is then written back and the gguid passed
        ''' to SalvainSyncBOX, even when the pair was already there. With no field row it returns
        ''' True.
        ''' </summary>
        Public Function subtable_addpairing(tablename As String, fieldname As String, fromvalue As String, tovalue As String) As Boolean
            Dim dt As System.Data.DataTable
            Dim param As Dictionary(Of String, Object)
            Dim param_str As String
            Dim sql As String
            Dim trovato As Boolean
            Dim o As JObject
            dt = NT.Sistema.Tabella("SELECT gguid,[param] FROM so_fields WHERE tablename='" & Replace(tablename, "'", "''") & "' and fieldname='" & Replace(fieldname, "'", "''") & "'")
            If dt.Rows.Count > 0 Then
                param = NT.ConvertiInDizionario(dt.Rows(0).Item("param"))
                ' tovalue is bracketed unless it already starts with [ or { and ends with ] or }:
                ' abc becomes [abc], [abc becomes [abc], and {x} stays. This happens before the
                ' comparison, so stored and compared forms match.
                If Left(tovalue, 1) <> "[" And Left(tovalue, 1) <> "{" Then tovalue = "[" & tovalue
                If Right(tovalue, 1) <> "]" And Right(tovalue, 1) <> "}" Then tovalue = tovalue & "]"
                trovato = False
                ' param must contain an ABBI array. A missing key throws, and with no Try here it
                ' reaches the caller.
                For Each c As JObject In param("ABBI")
                    If c("FROM").ToString.ToLower = fromvalue.ToLower And c("TO").ToString.ToLower = tovalue.ToLower Then
                        trovato = True
                        Exit For
                    End If
                Next
                If Not trovato Then
                    o = New JObject
                    o.Add("FROM", fromvalue)
                    o.Add("TO", tovalue)
                    param("ABBI").add(o)
                End If
                param_str = JsonConvert.SerializeObject(param)
                sql = "UPDATE so_fields SET tid=" & NT.NTID & ","
                sql = sql & "ut='" & Sistema.NomeUtente & "',"
                sql = sql & "[param]='" & NT.CONVAP(param_str) & "' WHERE gguid='" & dt.Rows(0).Item("gguid") & "'"
                If Not Sistema.EseguiSQL(sql, MMain.Errore, "234", False) Then
                    Return False
                End If
                DB.SalvainSyncBOX(NT.Sistema, "so_fields", dt.Rows(0).Item("gguid"), 0)
            End If
            Return True
        End Function
        ''' <summary>
        ''' Sets the ntab key of the field's param JSON to totablename, adding or overwriting it,
        ''' then writes back and passes the gguid to SalvainSyncBOX. A missing field row changes
        ''' nothing and returns True.
        ''' </summary>
        Public Function subtable_tablename(tablename As String, fieldname As String, totablename As String) As Boolean
            Dim dt As System.Data.DataTable
            Dim param As Dictionary(Of String, Object)
            Dim param_str As String
            Dim sql As String
            dt = NT.Sistema.Tabella("SELECT gguid,[param] FROM so_fields WHERE tablename='" & Replace(tablename, "'", "''") & "' and fieldname='" & Replace(fieldname, "'", "''") & "'")
            If dt.Rows.Count > 0 Then
                param = NT.ConvertiInDizionario(dt.Rows(0).Item("param"))
                param("ntab") = totablename
                param_str = JsonConvert.SerializeObject(param)
                sql = "UPDATE so_fields SET tid=" & NT.NTID & ","
                sql = sql & "ut='" & Sistema.NomeUtente & "',"
                sql = sql & "[param]='" & NT.CONVAP(param_str) & "' WHERE gguid='" & dt.Rows(0).Item("gguid") & "'"
                If Not Sistema.EseguiSQL(sql, MMain.Errore, "239", False) Then
                    Return False
                End If
                DB.SalvainSyncBOX(NT.Sistema, "so_fields", dt.Rows(0).Item("gguid"), 0)
            End If
            Return True
        End Function
        ''' <summary>
        ''' Returns a DataField whose Campo already holds a new CCampoControllo, so callers can set
        ''' its members directly.
        ''' </summary>
        Public Function newdatafield() As DataField
            Dim df As DataField
            df = New DataField
            df.Campo = New CDati.CCampoControllo
            Return df
        End Function

        ''' <summary>
        ''' Updates viewcolumn by table and field name without reading the row, so no gguid is
        ''' known. SalvainSyncBOX gets the key * plus table|field instead, such as *orders|total.
        ''' </summary>
        Public Function viewcolumn(tablename As String, fieldname As String, value As Boolean) As Boolean
            Dim sql As String
            sql = "UPDATE so_fields SET tid=" & NT.NTID & ","
            sql = sql & "ut='" & Sistema.NomeUtente & "',"
            sql = sql & "viewcolumn=" & NT.CONVBO(value) & " WHERE tablename='" & Replace(tablename, "'", "''") & "' and fieldname='" & Replace(fieldname, "'", "''") & "'"
            If Not Sistema.EseguiSQL(sql, MMain.Errore, "237", False) Then
                Return False
            End If
            DB.SalvainSyncBOX(NT.Sistema, "so_fields", "*" & tablename & "|" & fieldname, 0)
            Return True
        End Function
        ''' <summary>
        ''' MMain.Errore is reset first, so any error it holds afterwards comes from this deletion.
        ''' Exceptions set code E102L and return False.
        ''' </summary>
        Public Function deletedatarowsql(sql As String) As Boolean
            MMain.Errore.Reset()
            Try
                Return DB.EliminaDefinitivamenteDaSQLLight(NT.Sistema, sql, MMain.Errore)
            Catch ex As Exception
                MMain.Errore.CodiceErrore = "E102L"
                MMain.Errore.MessaggioErrore = ex.Message
                Return False
            End Try
        End Function
        ''' <summary>
        ''' Deletes a row by its tablename and gguid. A Nothing row, a missing Riga, an empty gguid
        ''' or a gguid of exactly six characters count as nothing to delete and return True.
        ''' Exceptions set E101L and return False.
        ''' </summary>
        Public Function deletedatarow(row As DataRow) As Boolean
            MMain.Errore.Reset()
            Try
                If IsNothing(row) Then Return True
                If IsNothing(row.Riga) Then Return True
                If row.Riga.Item("gguid") = "" Or Len(row.Riga.Item("gguid")) = 6 Then Return True

                Return DB.EliminaDefinitivamente(NT.Sistema, row.tablename, row.Riga.Item("gguid"), MMain.Errore)
            Catch ex As Exception
                MMain.Errore.CodiceErrore = "E101L"
                MMain.Errore.MessaggioErrore = ex.Message
                Return False
            End Try
        End Function

    End Class
End Class
