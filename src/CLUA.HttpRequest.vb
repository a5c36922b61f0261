' Lets Lua scripts run by MoonSharp call back into the host and reports how those scripts end.
' SubScript runs a stored script again through MMain.LUA.Esegui and copies any failure into its
' own errorn object. HttpRequest sends GET requests or form-encoded POST requests with headers
' supplied by the script, and returns either the raw text or a JSON dictionary passed through
' sistemadizionario. Failures come back as a dictionary with result, error, code and message, so a
' script gets the same shape of answer either way. Esegui runs a script body, then reads the
' script's global "errorn" and maps interpreter exceptions to codes eLUA1 to eLUA5.
Imports MoonSharp.Interpreter
Imports System.Net
Imports Newtonsoft.Json.Linq
Imports System.Text
Imports System.IO
Imports Newtonsoft.Json

Partial Friend Class CLUA

#Region "Definizione Classe"

#Region "SubScript"
    ''' <summary>
    ''' The MoonSharpUserData attribute lets MoonSharp expose instances of this class to Lua, so
    ''' scripts can call execute and read errorn directly.
    ''' </summary>
    <MoonSharpUserDataAttribute>
    Friend Class SubScript
        ' Inserite le funzioni che possono essere eseguite dallo script 

        Public LUAScript As CScriptLUA = Nothing
        ''' <summary>
        ''' errorn is cleared at the start of every execute call, so after a run it holds only that
        ''' run's failure, or empty strings on success.
        ''' </summary>
        Public errorn As New CLUA.Errorn

        ''' <summary>
        ''' Returns True when Esegui succeeds. On failure it copies the code and message from the
        ''' shared MMain.Errore, which Esegui has just filled, and returns False.
        ''' </summary>
        Function execute() As Boolean
            errorn.errorcode = ""
            errorn.errormessage = ""
            ' LUAScript must be set before this call. Esegui gets its default BYPassaAcquisto of
            ' True here, so the upgrade check in Esegui never stops this path.
            If MMain.LUA.Esegui(LUAScript, MMain.Errore) = False Then
                errorn.errorcode = MMain.Errore.CodiceErrore
                errorn.errormessage = MMain.Errore.MessaggioErrore
                Return False
            End If

            Return True
        End Function

    End Class

#End Region


#Region "httprequest"
    <MoonSharpUserDataAttribute>
    Partial Friend Class HttpRequest
        ''' <summary>
        ''' Each entry is a two-element array of key and value. Entries stay until clearheader is
        ''' called, so every header added applies to all later sendget and sendform calls.
        ''' </summary>
        Private testa As New List(Of Object())
        Public messageerror As String = ""
        ''' <summary>
        ''' When accept is empty, the request keeps whatever Accept value CreaConnessioneHTTP gave
        ''' it.
        ''' </summary>
        Public accept As String = ""

        Public Sub clearheader()
            testa.Clear()
        End Sub

        Public Sub addheader(key As String, value As String)
            testa.Add(New Object() {key, value})
        End Sub


        ''' <summary>
        ''' No return type is declared, so the result is an Object. With parse False it is a String;
        ''' with parse True it is whatever sistemadizionario returns. No exception leaves this
        ''' method: a WebException with a response body gives 900, one without gives 901, and any
        ''' other error gives 902.
        ''' </summary>
        Function sendget(url As String, parse As Boolean)
            Try
                messageerror = ""
                Dim request As HttpWebRequest = MMain.nt.CreaConnessioneHTTP(url)

                For Each k As Object() In testa
                    ' Headers.Add can throw here, for example for a restricted header. That
                    ' exception reaches the general Catch and comes back as code 902.
                    request.Headers.Add(k(0), k(1))
                Next

                If accept <> "" Then
                    request.Accept = accept
                End If

                ' GetResponse throws a WebException for non-success HTTP statuses, which is why
                ' error bodies are read in the Catch below rather than here.
                Dim response As HttpWebResponse = CType(request.GetResponse, HttpWebResponse)
                Dim stream = New StreamReader(response.GetResponseStream)

                If parse Then
                    Dim ress As String = stream.ReadToEnd
                    stream.Close()
                    response.Close()
                    ' The body is deserialized before anything is written to the output box. A
                    ' body that is a JSON array or is not JSON throws here and is reported by the
                    ' outer general Catch as code 902.
                    Dim Dict_json As Dictionary(Of String, Object) = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(ress)
                    ' Testo is cast to a DevExpress TextEdit. The body is parsed a second time
                    ' only to append an indented copy on a new line.
                    If IsNothing(MMain.LUA.GestoreOutput.Testo) = False Then
                        Dim o As JToken = JToken.Parse(ress)
                        CType(MMain.LUA.GestoreOutput.Testo, DevExpress.XtraEditors.TextEdit).Text &= vbCrLf & o.ToString(Formatting.Indented)
                    End If
                    Return sistemadizionario(Dict_json)
                Else
                    Dim ris As String = stream.ReadToEnd
                    stream.Close()
                    response.Close()
                    If IsNothing(MMain.LUA.GestoreOutput.Testo) = False Then
                        CType(MMain.LUA.GestoreOutput.Testo, DevExpress.XtraEditors.TextEdit).Text &= vbCrLf & ris
                    End If
                    Return ris
                End If

            Catch ex As WebException
                ' A non-Nothing ex.Response means the server answered with an error status. Its
                ' body is read with Encoding.Default before any JSON handling.
                If IsNothing(ex.Response) = False Then
                    Dim reader As New StreamReader(ex.Response.GetResponseStream, System.Text.Encoding.Default)
                    Dim responseText As String = reader.ReadToEnd()
                    reader.Close()
                    ex.Response.Close()
                    If parse Then
                        Try
                            messageerror = ex.Message
                            Dim Dict_json As Dictionary(Of String, Object) = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(responseText)

                            ' DeserializeObject returns Nothing for an empty body or a literal
                            ' null. In that case a 900 dictionary carrying the raw body as message
                            ' is built. If the output box is set, JToken.Parse on an empty body
                            ' throws, and the inner Catch returns the same kind of dictionary.
                            If IsNothing(Dict_json) Then
                                Dict_json = New Dictionary(Of String, Object)
                                Dict_json.Add("result", "KO")
                                Dict_json.Add("error", 900)
                                Dict_json.Add("code", 900)
                                Dict_json.Add("message", responseText)

                                If IsNothing(MMain.LUA.GestoreOutput.Testo) = False Then
                                    Dim l As JToken = JToken.Parse(responseText)
                                    CType(MMain.LUA.GestoreOutput.Testo, DevExpress.XtraEditors.TextEdit).Text &= vbCrLf & l.ToString(Formatting.Indented)
                                End If

                                ' Every exit from this Catch resets the cursor of MMain.FM to
                                ' Default before returning.
                                MMain.FM.Cursor = Cursors.Default
                                Return sistemadizionario(Dict_json)
                            End If

                            If IsNothing(MMain.LUA.GestoreOutput.Testo) = False Then
                                Dim l As JToken = JToken.Parse(responseText)
                                CType(MMain.LUA.GestoreOutput.Testo, DevExpress.XtraEditors.TextEdit).Text &= vbCrLf & l.ToString(Formatting.Indented)
                            End If
                            MMain.FM.Cursor = Cursors.Default
                            Return sistemadizionario(Dict_json)

                        Catch exx As Exception
                            messageerror = exx.Message
                            Dim Dict_json As Dictionary(Of String, Object) = New Dictionary(Of String, Object)
                            Dict_json.Add("result", "KO")
                            Dict_json.Add("error", 900)
                            Dict_json.Add("code", 900)
                            Dict_json.Add("message", responseText)
                            If IsNothing(MMain.LUA.GestoreOutput.Testo) = False Then
                                CType(MMain.LUA.GestoreOutput.Testo, DevExpress.XtraEditors.TextEdit).Text &= vbCrLf & messageerror
                            End If
                            MMain.FM.Cursor = Cursors.Default
                            Return sistemadizionario(Dict_json)
                        End Try

                    Else
                        ' In this branch messageerror stays empty, so the caller receives the
                        ' server's error body as if it were ordinary text.
                        MMain.FM.Cursor = Cursors.Default
                        Return responseText
                    End If
                Else
                    ' No response at all, such as a refused connection, a name lookup failure or a
                    ' timeout, gives code 901 with the exception text as message.
                    If parse Then
                        messageerror = ex.Message
                        Dim Dict_json As Dictionary(Of String, Object) = New Dictionary(Of String, Object)
                        Dict_json.Add("result", "KO")
                        Dict_json.Add("error", 901)
                        Dict_json.Add("code", 901)
                        Dict_json.Add("message", ex.Message)
                        MMain.FM.Cursor = Cursors.Default
                        Return sistemadizionario(Dict_json)
                    Else
                        messageerror = ex.Message
                        MMain.FM.Cursor = Cursors.Default
                        Return ex.Message
                    End If
                End If

            Catch ex As Exception
                ' Any failure that is not a WebException, including JSON errors on a successful
                ' response, gives code 902.
                If parse Then
                    messageerror = ex.Message
                    Dim Dict_json As Dictionary(Of String, Object) = New Dictionary(Of String, Object)
                    Dict_json.Add("result", "KO")
                    Dict_json.Add("error", 902)
                    Dict_json.Add("code", 902)
                    Dict_json.Add("message", ex.Message)
                    MMain.FM.Cursor = Cursors.Default
                    Return sistemadizionario(Dict_json)
                Else
                    messageerror = ex.Message
                    MMain.FM.Cursor = Cursors.Default
                    Return ex.Message
                End If
            End Try


        End Function

        Property contenttype As String = "application/json"

        ''' <summary>
        ''' Sends a POST whose body is built from the json dictionary. The result and the
        ''' 900/901/902 dictionaries have the same shape as in sendget. The Catch branches here do
        ''' not write to the output box or change the cursor.
        ''' </summary>
        Function sendform(url As String, json As Dictionary(Of String, Object), parse As Boolean)
            Try
                messageerror = ""
                Dim request As HttpWebRequest = MMain.nt.CreaConnessioneHTTP(url)
                ' The content type is set literally to form encoding on each request, whatever
                ' value the contenttype property holds.
                request.ContentType = "application/x-www-form-urlencoded"
                request.Method = "POST"

                For Each k As Object() In testa
                    request.Headers.Add(k(0), k(1))
                Next

                If accept <> "" Then
                    request.Accept = accept
                End If


                ' Only the values are escaped, not the keys. For example, {"a":"1","b":"x y"}
                ' builds "a=1&b=x%20y&" and the trailing ampersand is then cut. An empty
                ' dictionary leaves parms empty, so Mid is skipped and ContentLength becomes 0.
                Dim parms As String = ""
                For Each key As String In json.Keys
                    parms = parms & key & "=" & Uri.EscapeDataString(json(key)) & "&"
                Next
                If Len(parms) > 0 Then
                    parms = Mid(parms, 1, Len(parms) - 1)
                End If
                Dim byteArray As Byte() = Encoding.UTF8.GetBytes(parms)
                ' ContentLength is the count of UTF-8 bytes, not of characters, so non-ASCII
                ' values are sized correctly. It has to be set before GetRequestStream is opened.
                request.ContentLength = byteArray.Length

                Dim dataStream As Stream = request.GetRequestStream()
                dataStream.Write(byteArray, 0, byteArray.Length)
                ' The request stream is closed before GetResponse so that the whole body has been
                ' sent.
                dataStream.Close()

                Dim response As HttpWebResponse = CType(request.GetResponse, HttpWebResponse)
                ' A successful response body is read as UTF-8, while error bodies below are read
                ' with Encoding.Default.
                Dim reader As New StreamReader(response.GetResponseStream, System.Text.Encoding.UTF8)

                If parse Then
                    Dim ress As String = reader.ReadToEnd
                    reader.Close()
                    response.Close()
                    Dim json_response As Dictionary(Of String, Object) = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(ress)
                    If IsNothing(MMain.LUA.GestoreOutput.Testo) = False Then
                        Dim o As JToken = JToken.Parse(ress)
                        CType(MMain.LUA.GestoreOutput.Testo, DevExpress.XtraEditors.TextEdit).Text &= vbCrLf & o.ToString(Formatting.Indented)
                    End If
                    Return sistemadizionario(json_response)
                Else
                    Dim s As String = reader.ReadToEnd
                    reader.Close()
                    response.Close()
                    If IsNothing(MMain.LUA.GestoreOutput.Testo) = False Then
                        CType(MMain.LUA.GestoreOutput.Testo, DevExpress.XtraEditors.TextEdit).Text &= vbCrLf & s
                    End If
                    Return s
                End If

            Catch ex As WebException
                If IsNothing(ex.Response) = False Then
                    Dim reader As New StreamReader(ex.Response.GetResponseStream, System.Text.Encoding.Default)
                    Dim erjsons As String = reader.ReadToEnd
                    reader.Close()
                    ex.Response.Close()
                    If parse Then
                        Try
                            messageerror = ex.Message
                            Dim json_response As Dictionary(Of String, Object) = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(erjsons)
                            ' A null or empty error body becomes a 900 dictionary holding the raw
                            ' text. In both branches messageerror keeps the WebException message.
                            If IsNothing(json_response) Then
                                json_response = New Dictionary(Of String, Object)
                                json_response.Add("result", "KO")
                                json_response.Add("error", 900)
                                json_response.Add("code", 900)
                                json_response.Add("message", erjsons)
                                Return sistemadizionario(json_response)
                            Else
                                Return sistemadizionario(json_response)
                            End If
                        Catch exx As Exception
                            messageerror = exx.Message
                            Dim json_response As Dictionary(Of String, Object) = New Dictionary(Of String, Object)
                            json_response.Add("result", "KO")
                            json_response.Add("error", 900)
                            json_response.Add("code", 900)
                            json_response.Add("message", erjsons)
                            Return sistemadizionario(json_response)
                        End Try
                    Else
                        ' messageerror is not set here, so with parse False an HTTP error body
                        ' comes back just like a successful response.
                        Return erjsons
                    End If
                Else
                    ' Without a response, parse True gives code 901 carrying the exception
                    ' message.
                    If parse Then
                        messageerror = ex.Message
                        Dim json_response As Dictionary(Of String, Object) = New Dictionary(Of String, Object)
                        json_response.Add("result", "KO")
                        json_response.Add("error", 901)
                        json_response.Add("code", 901)
                        json_response.Add("message", ex.Message)
                        Return sistemadizionario(json_response)
                    Else
                        messageerror = ex.Message
                        Return ex.Message
                    End If
                End If

            Catch ex As Exception
                ' Exceptions that are not WebExceptions, including a successful body that is not a
                ' JSON object, are reported as 902.
                If parse Then
                    messageerror = ex.Message
                    Dim json_response As Dictionary(Of String, Object) = New Dictionary(Of String, Object)
                    json_response.Add("result", "KO")
                    json_response.Add("error", 902)
                    json_response.Add("code", 902)
                    json_response.Add("message", ex.Message)
                    Return sistemadizionario(json_response)
                Else
                    messageerror = ex.Message
                    Return ex.Message
                End If
            End Try

        End Function



    End Class
#End Region

#Region "CScriptLUA"
    ''' <summary>
    ''' Holds one script's source and the MoonSharp Script it runs in. Script must be set whenever
    ''' CorpoScript is not empty. GGUID is put in front of every error message that Esegui produces.
    ''' </summary>
    Friend Class CScriptLUA
        Public GGUID As String = ""
        Public Script As MoonSharp.Interpreter.Script = Nothing
        Public Oggetti As New List(Of Object)
        Public CorpoScript As String = ""
        Public Abilitati As Double = 0

        Public NomeTabella As String = ""
        Public NomeScript As String = ""
        Public TipoScript As CPocketSell.TipoScript = CPocketSell.TipoScript.Nessuno
    End Class
#End Region

#End Region


    ''' <summary>
    ''' Returns True for an empty body, or when the script leaves errorn.errorcode as "" or "E000".
    ''' errore is written only on failure, so after True it still holds its earlier contents.
    ''' </summary>
    Public Function Esegui(ByVal ScriptLUA As CScriptLUA, ByRef errore As CPocketSell.CErrore, Optional BYPassaAcquisto As Boolean = True) As Boolean
        Try

            ' Skipped in debug mode. Otherwise, when BYPassaAcquisto is False and SuperU,
            ' VersionePRO and VersioneStandard are all False, UpgradeVersione is shown and False
            ' is returned without writing to errore.
            If MMain.DebugMode = False Then
                If MMain.Nt.SuperU = False AndAlso (MMain.Nt.Sistema.VersionePRO = False And MMain.Nt.Sistema.VersioneStandard = False) AndAlso BYPassaAcquisto = False Then
                    MMain.FM.UpgradeVersione()
                    Return False
                End If
            End If

            ' GestoreErrore is cleared before each run, so the script starts with no error code.
            GestoreErrore.errorcode = ""
            GestoreErrore.errormessage = ""

            If ScriptLUA.CorpoScript = "" Then Return True

            ' DoString compiles and runs the whole body in the same Script instance every time, so
            ' globals set by one run are still there in the next.
            ScriptLUA.Script.DoString(ScriptLUA.CorpoScript)

            ' The script's globals must hold an Errorn under the name "errorn". If it is missing
            ' or of another type, this line or the next throws, and the error is reported as
            ' eLUA5.
            Dim erroreScript As Errorn = CType(ScriptLUA.Script.Globals("errorn"), Errorn)

            ' Example: errorcode "E000" or "" counts as success, while "E105" copies the code and
            ' message into errore and returns False.
            If erroreScript.errorcode <> "E000" And erroreScript.errorcode <> "" Then
                errore.CodiceErrore = erroreScript.errorcode
                errore.MessaggioErrore = erroreScript.errormessage
                Return False
            End If

        Catch ex As DynamicExpressionException
            errore.CodiceErrore = "eLUA1"
            errore.MessaggioErrore = "(" & ScriptLUA.GGUID & ") " & ex.DecoratedMessage
            Return False

        Catch ex As InternalErrorException
            errore.CodiceErrore = "eLUA2"
            errore.MessaggioErrore = "(" & ScriptLUA.GGUID & ") " & ex.DecoratedMessage
            Return False

        Catch ex As ScriptRuntimeException
            errore.CodiceErrore = "eLUA3"
            errore.MessaggioErrore = "(" & ScriptLUA.GGUID & ") " & ex.DecoratedMessage
            Return False

        Catch ex As MoonSharp.Interpreter.SyntaxErrorException
            errore.CodiceErrore = "eLUA4"
            errore.MessaggioErrore = "(" & ScriptLUA.GGUID & ") " & ex.DecoratedMessage
            Return False

        Catch ex As Exception
            errore.CodiceErrore = "eLUA5"
            errore.MessaggioErrore = "(" & ScriptLUA.GGUID & ") " & ex.Message
            Return False
        End Try


        ' Reached only when the script finished and left an errorcode of "" or "E000".
        Return True
    End Function

End Class
