' Gives Lua scripts one object to reach the host application: it opens modal dialogs and HTML
' windows, creates wrapper objects, reads the current user and geocodes addresses. HTML windows
' are kept in FinestreHtmlLUA under a script-chosen identifier, so showhtml registers a window
' that dismisspresentation and refreshpresentation can later find by the same identifier. The
' ParametriLUA dictionary on the shared Sistema object lets scripts pass values to one another
' through setparam and getparam. Most methods only forward to MMain services; loadspreadsheet and
' newdatauser build their results themselves from a worksheet and from user tables.
Imports System.Data.SqlClient
Imports DevExpress.Spreadsheet
Imports DevExpress.Utils
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraLayout
Imports DevExpress.XtraLayout.Utils
Imports DevExpress.XtraPrinting
Imports DevExpress.XtraReports.UI
Imports DevExpress.XtraSpreadsheet
Imports DevExpress.XtraSplashScreen
Imports Ionic.Zip
Imports MoonSharp.Interpreter
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

Partial Class CLUA

    <MoonSharpUserData>
    Friend Partial Class Program

        ''' <summary>
        ''' Returns Nothing when the table or the field is unknown; otherwise blocks on a modal
        ''' picker and returns a two-element list with the gguids of the chosen main and secondary
        ''' rows, where an empty string means no row was picked.
        ''' </summary>
        Public Function showsubtable(tablename As String, fieldsubtable As String, statusfield As String) As List(Of String)

            Dim ctd As CDati.CTabellaDB = MMain.DB.CreaCTabellaDB(MMain.NT.Sistema, tablename)
            If IsNothing(ctd) Then
                Return Nothing
            End If
            If Not ctd.ListaCampi.Contains(fieldsubtable) Then
                Return Nothing
            End If
            Dim cbt As CBOXSottoTabella = New CBOXSottoTabella
            cbt.Campo = MMain.DB.CreaCCampoControllo(ctd.Campi(fieldsubtable))
            Dim lform As XtraForm = New XtraForm
            cbt.FormAppoggio = lform
            lform.Text = ctd.Campi(fieldsubtable).EtichettaCampo & " (" & ctd.EtichettaTabella & ")"
            lform.StartPosition = FormStartPosition.CenterScreen
            lform.FormBorderStyle = FormBorderStyle.SizableToolWindow
            lform.LookAndFeel.SkinName = "Sharp"
            lform.LookAndFeel.UseDefaultLookAndFeel = False
            lform.Width = 740
            lform.Height = 370
            cbt.Dock = DockStyle.Fill
            lform.Controls.Add(cbt)
            Dim myret As List(Of String) = New List(Of String)
            myret.Add("")
            myret.Add("")

            lform.ShowDialog()

            If Not IsNothing(cbt.RigaPrincipale) Then
                myret(0) = cbt.RigaPrincipale("gguid")
            End If
            If Not IsNothing(cbt.RigaSecondaria) Then
                myret(1) = cbt.RigaSecondaria("gguid")
            End If

            Return myret

        End Function

        Public Function useranonymous() As Boolean
            Return Not MMain.NT.AccountMCP(MMain.NT.AccountAttuale).UtenteRegistrato
        End Function

        Public Sub showlogin()
            Dim flogin As New FLoginServer
            flogin.ShowDialog()

        End Sub

        Public Function getcarttable(tablename As String) As CLUA.Carttable
            Return New CLUA.Carttable
        End Function

        ''' <summary>
        ''' An empty identifier shows nothing. A window already registered under the identifier is
        ''' only dropped from the registry, not closed, before the new one takes its place.
        ''' </summary>
        Public Sub showhtml(html As String, style As Integer, identifier As String)
            If identifier = "" Then
                Return
            End If
            If MMain.NT.Sistema.FinestreHtmlLUA.ContainsKey(identifier) Then
                MMain.NT.Sistema.FinestreHtmlLUA.Remove(identifier)
            End If

            Dim lform As XtraForm = New XtraForm
            lform.Text = ""
            lform.StartPosition = FormStartPosition.CenterScreen
            Dim lusercontrol As CBoxWebView

            ' Styles 0 to 3 all use 688 by 451, and style 3 also opens maximized; any other value
            ' leaves the form's default size.
            Select Case style
                Case 0
                    lform.Width = 688
                    lform.Height = 451
                Case 1
                    lform.Width = 688
                    lform.Height = 451
                Case 2
                    lform.Width = 688
                    lform.Height = 451
                Case 3
                    lform.Width = 688
                    lform.Height = 451
                    lform.WindowState = FormWindowState.Maximized
            End Select
            lform.FormBorderStyle = FormBorderStyle.FixedToolWindow
            lform.LookAndFeel.SkinName = "Sharp"
            lform.LookAndFeel.UseDefaultLookAndFeel = False

            lusercontrol = New CBoxWebView()
            lusercontrol.corpohtml = html
            lusercontrol.Form = lform
            lusercontrol.Dock = DockStyle.Fill
            lform.Controls.Add(lusercontrol)

            ' The control is initialised and registered before ShowDialog, because ShowDialog
            ' blocks and scripts run while the window is open must find it through
            ' dismisspresentation or refreshpresentation.
            lusercontrol.InizializzaWeb()

            MMain.NT.Sistema.FinestreHtmlLUA.Add(identifier, lusercontrol)

            lform.ShowDialog()
            ' The entry is removed only if it is still this control, since dismisspresentation may
            ' have removed it already or a later showhtml call with the same identifier may have
            ' replaced it.
            If MMain.NT.Sistema.FinestreHtmlLUA.ContainsKey(identifier) AndAlso MMain.NT.Sistema.FinestreHtmlLUA(identifier) Is lusercontrol Then
                MMain.NT.Sistema.FinestreHtmlLUA.Remove(identifier)
            End If
            lform.Dispose()
        End Sub
        ''' <summary>
        ''' Hiding and closing the form ends the ShowDialog call waiting in showhtml; the control is
        ''' then disposed and its identifier is freed.
        ''' </summary>
        Public Sub dismisspresentation(identifier As String)
            If MMain.NT.Sistema.FinestreHtmlLUA.ContainsKey(identifier) Then
                MMain.NT.Sistema.FinestreHtmlLUA(identifier).Form.Visible = False
                MMain.NT.Sistema.FinestreHtmlLUA(identifier).Form.Close()
                MMain.NT.Sistema.FinestreHtmlLUA(identifier).Dispose()
                MMain.NT.Sistema.FinestreHtmlLUA.Remove(identifier)
            End If
        End Sub
        Public Sub refreshpresentation(identifier As String)
            If MMain.NT.Sistema.FinestreHtmlLUA.ContainsKey(identifier) Then
                MMain.NT.Sistema.FinestreHtmlLUA(identifier).Aggiorna()
            End If
        End Sub

        ''' <summary>
        ''' Loads the script row by gguid from so_scriptslua and compiles it; returns Nothing when
        ''' no row matches or GeneraScript returns Nothing, and otherwise copies the name, table and
        ''' gguid onto the compiled script.
        ''' </summary>
        Public Function newsubscript(gguidscript As String) As CLUA.SubScript
            Dim rd As System.Data.DataTable
            Dim retscript As SubScript
            rd = MMain.NT.Sistema.Tabella("SELECT * from so_scriptslua WHERE gguid='" & Replace(gguidscript, "'", "''") & "'")
            If rd.Rows.Count = 0 Then
                Return Nothing
            End If
            Dim luascript As Zenrerex.CLUA.CScriptLUA = MMain.LUA.GeneraScript(rd.Rows(0)("gguid"), rd.Rows(0)("scriptbody"), rd.Rows(0)("scripttype"), MMain.Errore)
            If IsNothing(luascript) Then
                Return Nothing
            End If
            luascript.NomeScript = rd.Rows(0)("scriptname")
            luascript.NomeTabella = rd.Rows(0)("tablename")
            luascript.GGUID = rd.Rows(0)("gguid")
            retscript = New SubScript
            retscript.LUAScript = luascript

            Return retscript
        End Function

        Public Function newprintedreportfrompath(path As String)

            Return New PrintedReport(path)
        End Function
        Public Function newprintedreportfromfile(gguid As String)
            Dim pdf As Byte

            Return New PrintedReport(pdf)
        End Function
        ''' <summary>
        ''' Passing Nothing deletes the key, which is harmless if the key is absent; any other value
        ''' adds the key or overwrites its value. The dictionary lives on Sistema, so every script
        ''' sees the same values until clearparam.
        ''' </summary>
        Public Sub setparam(key As String, value As Object)
            If IsNothing(value) Then
                If MMain.NT.Sistema.ParametriLUA.ContainsKey(key) Then
                    MMain.NT.Sistema.ParametriLUA.Remove(key)
                    Return

                Else
                    Return
                End If
            End If
            If MMain.NT.Sistema.ParametriLUA.ContainsKey(key) Then
                MMain.NT.Sistema.ParametriLUA(key) = value
            Else
                MMain.NT.Sistema.ParametriLUA.Add(key, value)
            End If
        End Sub
        ''' <summary>
        ''' Lua tables are converted by SistemaDizionario before they are returned, other values
        ''' come back as stored, and an unknown key gives Nothing.
        ''' </summary>
        Public Function getparam(key As String) As Object
            If MMain.NT.Sistema.ParametriLUA.ContainsKey(key) Then
                If MMain.NT.Sistema.ParametriLUA(key).GetType.ToString = "MoonSharp.Interpreter.Table" Then
                    Dim luatabl As MoonSharp.Interpreter.Table
                    luatabl = MMain.NT.Sistema.ParametriLUA(key)
                    Return MMain.NT.SistemaDizionario(luatabl)
                Else
                    Return MMain.NT.Sistema.ParametriLUA(key)
                End If

            Else
                Return Nothing
            End If
        End Function

        Public Sub clearparam()
            MMain.NT.Sistema.ParametriLUA.Clear()
        End Sub
        Public Sub insertcart(tablename As String, gguid As String, gguidvariant As String, qta As Single)

        End Sub

        Public Function newnotification() As CLUA.Notification
            Return New CLUA.Notification
        End Function
        ''' <summary>
        ''' Failures from creating the detail and any exception are shown to the user in an error
        ''' dialog, not returned to the script.
        ''' </summary>
        Public Sub showdataview(tablename As String, gguid As String)
            Try

                Dim dett As IDettaglio = MMain.FM.AggiungiDettaglioMobile(tablename, gguid, MMain.Errore)
                If IsNothing(dett) Then
                    MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                    Exit Sub
                End If

                Dim dw As CLUA.DataView = New DataView
                dw.Dettaglio = dett
                dw.gguid = gguid
                MMain.FM.AggiungiDettaglioMobile(CType(dett, CDettaglioMobile), MMain.Errore, True)
            Catch ex As Exception
                MMain.FM.VisualizzaErrore(ex.Message)
            End Try
        End Sub
        ''' <summary>
        ''' The flag is set first so that the silent sync that follows has work to do.
        ''' </summary>
        Public Sub forcesync()
            MMain.DB.DASINCRONIZZARE = True
            MMain.FM.SincronizzaSilenzioso()
        End Sub
        ''' <summary>
        ''' Each result contributes its "formatted" string; when the service returns Nothing the
        ''' list comes back empty.
        ''' </summary>
        Public Function geocodingreverse(lat As Double, lng As Double) As List(Of String)
            Dim af As New List(Of String)
            Dim Msinc As New CSincro
            Dim op As JArray = Msinc.RecuperaGPSReverse(MMain.NT.AccountMCP(MMain.NT.AccountAttuale), MMain.NT.Sistema, lat, lng, MMain.Errore)
            If IsNothing(op) Then
                Return af
            End If
            For Each rw As JObject In op
                af.Add(rw("formatted").ToString)
            Next
            Return af
        End Function
        ''' <summary>
        ''' Each match becomes a list of three items, the formatted address, then latitude and
        ''' longitude as Double; when the service returns Nothing the outer list is empty.
        ''' </summary>
        Public Function geocoding(address As String) As List(Of List(Of Object))
            Dim af As New List(Of List(Of Object))
            Dim Msinc As New CSincro
            Dim op As JArray = Msinc.RecuperaGPS(MMain.NT.AccountMCP(MMain.NT.AccountAttuale), MMain.NT.Sistema, address, MMain.Errore)
            If IsNothing(op) Then
                Return af
            End If
            For Each rw As JObject In op
                Dim mrw As New List(Of Object)
                mrw.Add(rw("formatted").ToString)
                mrw.Add(CType(rw("location")("lat"), Double))
                mrw.Add(CType(rw("location")("lng"), Double))
                af.Add(mrw)
            Next
            Return af
        End Function
        Public Function geolocation() As List(Of Double)

            Dim lista As List(Of Double) = New List(Of Double)
            lista.Add(0)
            lista.Add(0)
            lista.Add(0)
            Return lista

        End Function
        Public Sub showwarning(message As String)
            MMain.LUA.VisualizzaWarning(message)
        End Sub
        Public Sub showconfirm(message As String)
            MMain.LUA.VisualizzaConferma(message)
        End Sub
        Public Sub showerror(message As String)
            MMain.LUA.VisualizzaErrore(message)
        End Sub

        Public Function showinputbox(title As String, defaultvalue As String, ispassword As Boolean) As String
            Return MMain.NT.CINPUT(title, defaultvalue, ispassword)
        End Function

        ''' <summary>
        ''' titolo, pulsantiera (integer 0 message ok, 1 message ok cancel,2 message  yes no, 3 message yes no cancel, 4 combobox
        ''' </summary>
        Public Function showmessagebox(title As String, stylebutton As Integer, styleicon As Integer) As Integer
            Return MMain.NT.CBOX(title, stylebutton, styleicon, "OK")
        End Function
        ''' <summary>
        ''' Only the first menu entry whose module gguid matches is selected in the accordion and
        ''' opened; if none matches, nothing happens.
        ''' </summary>
        Public Sub opensection(gguidsection As String)
            For Each vm As FMain.CVoceMenu In MMain.FM.VociMenu
                If vm.Modulo.GGUIDModulo = gguidsection Then
                    MMain.FM.AccordionControl1.SelectElement(vm.Voce)
                    MMain.FM.SelezioneVoceMenu(vm)
                    Exit Sub
                End If
            Next
        End Sub
        ''' <summary>
        ''' Does nothing when the main form does not exist.
        ''' </summary>
        Public Sub refreshsection(tablename As String)
            If Not IsNothing(MMain.FM) Then
                MMain.FM.ForzaAggiornaAnagrafica(tablename, MMain.Errore)
            End If
        End Sub
        Public Function type() As Integer

            Return 1

        End Function

        ''' <summary>
        ''' Returns Nothing for a path that does not name an existing file, so scripts must check
        ''' the result.
        ''' </summary>
        Public Function newfileinfo(pathfile As String) As CLUA.FileInfo
            If Not System.IO.File.Exists(pathfile) Then
                Return Nothing
            End If

            Dim fi As New FileInfo
            fi.file = New System.IO.FileInfo(pathfile)
            Return fi
        End Function
        Public Function newemailv2() As EMailV2
            Return New EMailV2
        End Function
        Public Function newemail() As EMail
            Return New EMail
        End Function

        ''' <summary>
        ''' Only the active worksheet is read. Every column is a String named by its letter (A, B,
        ''' ...), and the first sheet row becomes data, not headers. On any failure the error code
        ''' is set to "1" with the exception message and Nothing is returned.
        ''' </summary>
        Public Function loadspreadsheet(pathfile As String) As DataTable
            MMain.Errore.Reset()
            Try

                Using SpreadsheetControl As New SpreadsheetControl()

                SpreadsheetControl.LoadDocument(pathfile)
                Dim foglio As Worksheet = SpreadsheetControl.ActiveWorksheet

                Dim dataRange As Range = foglio.GetDataRange()

                ' Ottieni la tabella di dati del foglio di lavoro

                Dim tabellaFoglio As New System.Data.DataTable()

                ' Popola la DataTable con i dati del foglio di lavoro

                For colIdx As Integer = 1 To dataRange.ColumnCount
                    Dim col As New System.Data.DataColumn
                    col.ColumnName = GetExcelColumnName(colIdx)
                    col.DataType = System.Type.GetType("System.String")
                    tabellaFoglio.Columns.Add(col)
                Next

                For rowIdx As Integer = 1 To dataRange.RowCount
                    Dim row As System.Data.DataRow = tabellaFoglio.NewRow()
                    For colIdx As Integer = 1 To dataRange.ColumnCount
                        ' GetCellValue takes a zero-based column and row, hence the minus one, and
                        ' reading starts at A1 for as many rows and columns as the data range
                        ' spans.
                        Dim cellValue As Object = foglio.GetCellValue(colIdx - 1, rowIdx - 1)
                        row(GetExcelColumnName(colIdx)) = cellValue
                    Next

                    tabellaFoglio.Rows.Add(row)
                Next

                Dim ridt As CLUA.DataTable = New CLUA.DataTable
                ridt.Tabella = tabellaFoglio

                Return ridt
                End Using

            Catch ex As Exception
                MMain.Errore.CodiceErrore = "1"
                MMain.Errore.MessaggioErrore = ex.Message
                Return Nothing
            End Try

        End Function

        ''' <summary>
        ''' Turns a one-based index into letters in base 26 with no zero digit: for 28, (28-1) Mod
        ''' 26 = 1 gives "B", then (28-1)/26 rounds to 1, whose digit 0 gives "A", so the result is
        ''' "AB"; 26 gives "Z".
        ''' </summary>
        Private Function GetExcelColumnName(columnNumber As Integer) As String
            Dim dividend As Integer = columnNumber
            Dim columnName As String = String.Empty

            While dividend > 0
                Dim modulo As Integer = (dividend - 1) Mod 26
                columnName = Convert.ToChar(65 + modulo).ToString() & columnName
                dividend = CInt((dividend - modulo) / 26)
            End While

            Return columnName
        End Function

        ''' <summary>
        ''' Returns Nothing when the main form is missing or the detail cannot be created, so it has
        ''' to be checked before use.
        ''' </summary>
        Public Function newdataview(tablename As String, gguid As String) As CLUA.DataView

            If IsNothing(MMain.FM) Then
                Return Nothing
            End If

            Dim dett As IDettaglio = MMain.FM.AggiungiDettaglioMobile(tablename, gguid, MMain.Errore)
            If IsNothing(dett) Then
                Return Nothing
            End If
            Dim dw As CLUA.DataView = New DataView
            dw.Dettaglio = dett
            dw.gguid = gguid
            Return dw
        End Function
        Public Function newhttprequest() As HttpRequest
            Return New HttpRequest
        End Function

        Public Function newformtable() As FormTable
            Return New FormTable
        End Function

        ''' <summary>
        ''' The value is first resolved to a username, and an empty result gives Nothing.
        ''' </summary>
        Public Function searchdatauser(value As String) As DataUser
            Dim usn As String = MMain.NT.Sistema.RecuperaUsername(value)
            If usn <> "" Then
                Return newdatauser(usn)

            End If

            Return Nothing
        End Function

        Public Function newdatauser(username As String) As DataUser

            Dim lduser As New DataUser

            Dim rt As System.Data.DataRow = Nothing

            ' Local users are looked up first and so_users only when there is no local match;
            ' quotes are doubled to keep the name inside the SQL literal.
            Dim tbl As System.Data.DataTable = MMain.NT.Sistema.Tabella("SELECT * FROM so_localusers WHERE username='" & Replace(username, "'", "''") & "'")
            If tbl.Rows.Count = 0 Then
                tbl = MMain.NT.Sistema.Tabella("SELECT * FROM so_users WHERE username='" & Replace(username, "'", "''") & "'")
                If tbl.Rows.Count = 0 Then
                    Return Nothing
                Else
                    rt = tbl.Rows(0)
                End If
            Else
                rt = tbl.Rows(0)
            End If
            lduser._iduser = rt("id")
            lduser._usercategory = rt("categories")
            lduser._username = rt("username")
            Dim objparam As JObject = Nothing
            ' A param value that is missing or not valid JSON is ignored, leaving display name,
            ' initials and easy flag unset.
            Try
                objparam = JsonConvert.DeserializeObject(Of JObject)(rt("param"))
            Catch ex As Exception
            End Try
            If Not IsNothing(objparam) Then
                If objparam.TryGetValue("display_name", Nothing) Then
                    lduser._userdisplayname = CType(objparam("display_name"), String)
                End If
                If objparam.TryGetValue("initials", Nothing) Then
                    lduser._userinitials = CType(objparam("initials"), String)
                End If
                If objparam.TryGetValue("easy", Nothing) Then
                    ' Any nonzero "easy" value counts as True.
                    lduser._usereasy = CType(objparam("easy"), Integer) <> 0
                End If

            End If

            Return lduser
        End Function
        Public Function newdataform() As DataForm
            Return New DataForm
        End Function
        ''' <summary>
        ''' Returns Nothing when the dialog is cancelled or no file is chosen; otherwise it passes
        ''' the chosen path to the overload below.
        ''' </summary>
        Public Function loadxmldocument() As XMlDocument
            Dim file As New OpenFileDialog
            file.Filter = "XML document (*.xml)|*.xml"
            file.Title = "xml document"
            file.CheckPathExists = True
            Dim res As DialogResult = file.ShowDialog

            If file.FileName = "" Or res <> Windows.Forms.DialogResult.OK Then
                Return Nothing
            End If
            Return loadxmldocument(file.FileName)

        End Function

        ''' <summary>
        ''' Exceptions from loading a missing or malformed file are not caught here and reach the
        ''' caller.
        ''' </summary>
        Public Function loadxmldocument(path As String) As XMlDocument
            Dim tipi As New XMlDocument
            tipi.Documento = New Xml.XmlDocument
            tipi.Documento.Load(path)
            Return tipi

        End Function
        ''' <summary>
        ''' Both overloads return a document that holds only an XML 1.0 UTF-8 declaration.
        ''' </summary>
        Public Function newxmldocument(typedocument As Object, hrefdocument As Object) As XMlDocument
            Dim tipi As New XMlDocument
            tipi.Documento = New Xml.XmlDocument
            Dim xmlDecletration As Xml.XmlDeclaration = tipi.Documento.CreateXmlDeclaration("1.0", "UTF-8", Nothing)
            tipi.Documento.AppendChild(xmlDecletration)
            Return tipi
        End Function
        Public Function newxmldocument() As XMlDocument
            Dim tipi As New XMlDocument
            tipi.Documento = New Xml.XmlDocument
            Dim xmlDecletration As Xml.XmlDeclaration = tipi.Documento.CreateXmlDeclaration("1.0", "UTF-8", Nothing)
            tipi.Documento.AppendChild(xmlDecletration)
            Return tipi
        End Function
        ''' <summary>
        ''' Parsing through Uri rejects malformed text, and any parse or launch error is silently
        ''' ignored.
        ''' </summary>
        Public Sub openurl(url As String)
            Try
                Dim uriResult As Uri = New Uri(url)
                System.Diagnostics.Process.Start(uriResult.AbsoluteUri)
            Catch ex As Exception
            End Try
        End Sub
        ''' <summary>
        ''' Reads the token from the account entry selected by AccountAttuale; the other user
        ''' functions below read the current session from Sistema.
        ''' </summary>
        Public Function usertoken() As String

            Return MMain.NT.AccountMCP(MMain.NT.AccountAttuale).TokenAccount

        End Function
        Public Function useradmin() As Boolean
            Return MMain.NT.Sistema.Amministratore
        End Function
        Public Function usereasy() As Boolean
            Return MMain.NT.Sistema.UtenteEasy
        End Function
        Public Function userinitials() As String
            Return MMain.NT.Sistema.InizialiUtente
        End Function
        Public Function userdisplayname() As String
            Return MMain.NT.Sistema.NomeVisUtente
        End Function
        Public Function getusercategory() As Double
            Return MMain.NT.Sistema.CategoriaUtente
        End Function
    End Class

End Class
