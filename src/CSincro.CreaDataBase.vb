' Creates cloud databases and handles the signup steps of an account against a remote service,
' using query-string parameters and JSON request bodies. Most public methods follow the same
' pattern: they clear the ByRef error object, build a URL from an action name, a token or
' credentials and language values, post a UTF-8 JSON body, and parse the JSON reply into a
' dictionary whose "error" flag picks the branch. The database-creation paths fill a CSistema from
' the reply and then call InformaCreazionedbCloud to send a background statistics event.
' TrasformaInCloudZero first calls ControllaNomeDatabaseCloud to find a free label, and
' ControlloCodiceMail ends by logging in and saving the account settings.
Imports System.Net
Imports System.IO
Imports System.Text
Imports System.Globalization
Imports System.Threading.Tasks
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

Partial Class CSincro

    ''' <summary>
    ''' Posts the seed and options with upgrade False, and returns a new CSistema owned by the
    ''' account in Settaggi. On failure it returns Nothing with errore filled. A reply with the
    ''' error flag set copies the service's code and message, and any exception (network, missing
    ''' key, bad cast) becomes E055AA with the exception message.
    ''' </summary>
    Public Function CreaNuovoCloudZero(Settaggi As CPocketSell.CSettaggi, seme As String, etichetta As String, ByRef errore As CPocketSell.CErrore) As CSistema
        errore.Reset()
        Try
            Dim url As String
            url = "https://app.storeservice.example/_master/?action=db_create_cloud_zero&token=" & Settaggi.TokenAccount & "&lang=" & NT.Lingua & "&system=" & LCase(SiglaProgramma) & "&dos=windows"
            Dim oRequest As HttpWebRequest = NT.CreaConnessioneHTTP(url)
            oRequest.ContentType = "xxx"
            oRequest.Method = "POST"

            ' The body has this shape: {"seed":…, "options":{"dblabel":…, "upgrade":false,
            ' "currency":…, "locale":…}}. The locale is the current culture name, for example
            ' "it-IT".
            Dim richieste As New Dictionary(Of String, Object)
            richieste.Add("seed", seme)
            Dim options As New Dictionary(Of String, Object)
            options.Add("dblabel", etichetta)
            options.Add("upgrade", False)
            options.Add("currency", NT.Valuta)
            options.Add("locale", CultureInfo.CurrentCulture.Name)
            richieste.Add("options", options)

            ' ContentLength must be the UTF-8 byte count, not the string length. For example,
            ' "Caffè" has 5 characters but 6 bytes. It must also be set before GetRequestStream,
            ' because HttpWebRequest rejects the change once writing has started.
            Dim param = Encoding.UTF8.GetBytes(JsonConvert.SerializeObject(richieste))
            oRequest.ContentLength = param.Length
            Dim newStream As Stream = oRequest.GetRequestStream()
            newStream.Write(param, 0, param.Length)
            newStream.Close()

            ' GetResponse throws WebException for HTTP error statuses, so those failures reach the
            ' Catch block, not the error-flag branch.
            Dim oResponse As HttpWebResponse = oRequest.GetResponse()
            Dim sr As StreamReader = New StreamReader(oResponse.GetResponseStream(), Encoding.UTF8)

            ' Newtonsoft leaves nested objects in a Dictionary(Of String, Object) as JObject,
            ' which is why "db" is cast to JObject below. A reply without an "error" key throws
            ' KeyNotFoundException and is caught.
            Dim richiesta = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(sr.ReadToEnd())
            sr.Close()
            oResponse.Close()

            sr.Dispose()
            oResponse.Dispose()
            oResponse = Nothing
            newStream.Dispose()
            newStream = Nothing

            If CBool(richiesta("error")) Then
                errore.CodiceErrore = CStr(richiesta("error_code"))
                errore.MessaggioErrore = CStr(richiesta("error_message"))
                Return Nothing
            Else
                ' The creating account becomes the user and administrator of the new database. Its
                ' password is stored in the form returned by NT.ConvertiPassWordPHP, and TID
                ' starts at 0.
                Dim db As JObject = CType(richiesta("db"), JObject)
                Dim Sistema As New CSistema
                Sistema.Cloud = True
                Sistema.NomeUtente = Settaggi.NomeAccount
                Sistema.Seme = db("seed").ToString
                Sistema.PassWordUtente = NT.ConvertiPassWordPHP(Settaggi.PasswordAccount)
                Sistema.Amministratore = True
                Sistema.UtenteDefault = Sistema.NomeUtente
                Sistema.IDUtente = Settaggi.IdAccount

                Sistema.NomeSistema = db("name").ToString
                Sistema.Etichetta = db("label").ToString
                Sistema.TaglioCloud = LCase(db("size").ToString)
                Sistema.TID = 0
                Sistema.ScadenzaTid = CDbl(db("scadenza_tid"))


                ' TryGetValue with a discarded out value only tests whether the key exists,
                ' because "owner" inside "db" is optional. The owner id is converted with CSng.
                If db.TryGetValue("owner", Nothing) Then
                    Sistema.IDPropietario = CSng(db("owner")("id"))
                    Sistema.MailPropietario = db("owner")("email").ToString
                End If

                ' InformaCreazionedbCloud swallows its own exceptions, so a failed statistics call
                ' never turns a successful creation into an error.
                InformaCreazionedbCloud(Settaggi, Sistema)

                Return Sistema
            End If
        Catch ex As Exception
            errore.CodiceErrore = "E055AA"
            errore.MessaggioErrore = ex.Message
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Returns True only when the reply has both "error" and "label_duplicate" true. Every other
    ''' outcome returns False, including a free label, a network failure or an unreadable reply, so
    ''' False means "not known to be a duplicate". errore is reset but never filled here. The label
    ''' is escaped before it goes into the URL.
    ''' </summary>
    Public Function ControllaNomeDatabaseCloud(Settaggi As CPocketSell.CSettaggi, Seme As String, Etichetta As String, ByRef errore As CPocketSell.CErrore) As Boolean
        errore.Reset()
        Try
            Dim url As String
            url = "https://app.storeservice.example/_master/?action=db_check_label&label=" & Uri.EscapeDataString(Etichetta) & "&seed=" & Seme & "&token=" & Settaggi.TokenAccount & "&system=" & LCase(SiglaProgramma)
            Dim oRequest As HttpWebRequest = NT.CreaConnessioneHTTP(url)
            Dim oResponse As HttpWebResponse = oRequest.GetResponse()
            Dim sr As StreamReader = New StreamReader(oResponse.GetResponseStream(), Encoding.Default)
            Dim richiesta = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(sr.ReadToEnd())
            sr.Close()
            oResponse.Close()

            ' AndAlso reads "label_duplicate" only when "error" is true. If that key is missing,
            ' the lookup throws and the Catch returns False.
            If CBool(richiesta("error")) AndAlso CBool(richiesta("label_duplicate")) Then
                Return True
            End If
        Catch ex As Exception
            Return False
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Converts an existing Sistema in place (ByRef). It picks a free label, posts the request with
    ''' upgrade True, copies the reply into Sistema, sends the statistics event and then calls
    ''' TrasformaSistemaInCloud. It returns True only if every step succeeds. Exceptions become
    ''' E055AB.
    ''' </summary>
    Public Function TrasformaInCloudZero(Settaggi As CPocketSell.CSettaggi, ByRef Sistema As CSistema, ByRef errore As CPocketSell.CErrore) As Boolean
        errore.Reset()
        Try

            Dim ok As Boolean = True
            Dim i As Integer = 0
            Dim Etichetta = Sistema.Etichetta
            ' Each suffix is added to the original label, not to the previous candidate. For
            ' example, if "Negozio" and "Negozio 1" are taken, the loop checks "Negozio", then
            ' "Negozio 1", then "Negozio 2", and stops at the first check that returns False. A
            ' failed check also returns False, so a network error ends the loop with the current
            ' candidate.
            Do While ok
                ok = False
                If ControllaNomeDatabaseCloud(Settaggi, Sistema.Seme, Etichetta, errore) Then
                    i = i + 1
                    Etichetta = Sistema.Etichetta & " " & i.ToString
                    ok = True
                End If
            Loop

            Sistema.Etichetta = Etichetta

            Dim url As String
            url = "https://app.storeservice.example/_master/?action=db_create_cloud_zero&token=" & Settaggi.TokenAccount & "&lang=" & NT.Lingua & "&system=" & LCase(SiglaProgramma) & "&dos=windows"
            Dim oRequest As HttpWebRequest = NT.CreaConnessioneHTTP(url)
            oRequest.ContentType = "xxx"
            oRequest.Method = "POST"

            ' Unlike the new-database request, this body carries the existing seed and upgrade
            ' True, with no currency or locale.
            Dim richieste As New Dictionary(Of String, Object)
            richieste.Add("seed", Sistema.Seme)
            Dim options As New Dictionary(Of String, Object)
            options.Add("dblabel", Sistema.Etichetta)
            options.Add("upgrade", True)
            richieste.Add("options", options)

            Dim param = Encoding.UTF8.GetBytes(JsonConvert.SerializeObject(richieste))
            oRequest.ContentLength = param.Length
            Dim newStream As Stream = oRequest.GetRequestStream()
            newStream.Write(param, 0, param.Length)
            newStream.Close()

            Dim oResponse As HttpWebResponse = oRequest.GetResponse()
            Dim sr As StreamReader = New StreamReader(oResponse.GetResponseStream(), Encoding.UTF8)

            Dim richiesta = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(sr.ReadToEnd())
            sr.Close()
            oResponse.Close()

            sr.Dispose()
            oResponse.Dispose()
            oResponse = Nothing
            newStream.Dispose()
            newStream = Nothing

            If CBool(richiesta("error")) Then
                errore.CodiceErrore = CStr(richiesta("error_code"))
                errore.MessaggioErrore = CStr(richiesta("error_message"))
                Return False
            Else
                ' Only the fields below are overwritten. Seme, Amministratore and any other values
                ' already on the passed Sistema are kept.
                Dim db As JObject = CType(richiesta("db"), JObject)
                Sistema.Cloud = True
                Sistema.NomeUtente = Settaggi.NomeAccount
                Sistema.PassWordUtente = NT.ConvertiPassWordPHP(Settaggi.PasswordAccount)
                Sistema.UtenteDefault = Sistema.NomeUtente
                Sistema.IDUtente = Settaggi.IdAccount

                Sistema.NomeSistema = db("name").ToString
                Sistema.Etichetta = db("label").ToString
                Sistema.TaglioCloud = LCase(db("size").ToString)
                Sistema.TID = 0
                Sistema.ScadenzaTid = CDbl(db("scadenza_tid"))

                If db.TryGetValue("owner", Nothing) Then
                    Sistema.IDPropietario = CSng(db("owner")("id"))
                    Sistema.MailPropietario = db("owner")("email").ToString
                End If

                ' The statistics event is sent before TrasformaSistemaInCloud, so it goes out even
                ' if that later step fails.
                InformaCreazionedbCloud(Settaggi, Sistema)

                ' When TrasformaSistemaInCloud fails, its errore is returned unchanged. Sistema
                ' has already been modified by then and is not restored.
                If Not TrasformaSistemaInCloud(Settaggi, Sistema, errore) Then
                    Return False
                End If
            End If

        Catch ex As Exception
            errore.CodiceErrore = "E055AB"
            errore.MessaggioErrore = ex.Message
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Token-based creation. An empty label is rejected with E057 before any network call.
    ''' Otherwise it posts {"label":…} and builds a cloud CSistema with no local database type or
    ''' connection string. Exceptions become E058.
    ''' </summary>
    Public Function CreaDataBasePocketSell(Token As String, Etichetta As String, ByRef errore As CPocketSell.CErrore) As CSistema

        errore.Reset()
        If Etichetta = "" Then
            errore.CodiceErrore = "E057"
            errore.MessaggioErrore = NT.TR("NONAMEDATABASE")
            Return Nothing
        End If

        Try
            Dim url As String
            url = "https://app.storeservice.example/_master/?action=db_create&token=" & Token & "&lang=" & NT.Lingua & "&system=" & LCase(SiglaProgramma)
            Dim oRequest As HttpWebRequest = NT.CreaConnessioneHTTP(url)
            oRequest.ContentType = "xxx"
            oRequest.Method = "POST"

            Dim richieste As New Dictionary(Of String, Object)
            richieste.Add("label", Etichetta)

            Dim param = Encoding.UTF8.GetBytes(JsonConvert.SerializeObject(richieste))
            oRequest.ContentLength = param.Length
            Dim newStream As Stream = oRequest.GetRequestStream()
            newStream.Write(param, 0, param.Length)
            newStream.Close()

            Dim oResponse As HttpWebResponse = oRequest.GetResponse()
            Dim sr As StreamReader = New StreamReader(oResponse.GetResponseStream(), Encoding.UTF8)

            Dim richiesta = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(sr.ReadToEnd())
            sr.Close()
            oResponse.Close()

            sr.Dispose()
            oResponse.Dispose()
            oResponse = Nothing
            newStream.Dispose()
            newStream = Nothing

            If CBool(richiesta("error")) Then
                errore.CodiceErrore = CStr(richiesta("error_code"))
                errore.MessaggioErrore = CStr(richiesta("error_message"))
                Return Nothing
            Else
                Dim Sistema As New CSistema
                Sistema.Cloud = True
                Sistema.TipoDB = CDati.TipoDataBase.Nessuno

                ' These values come through late-bound indexing into the reply's "db" object and
                ' are converted implicitly to the property types.
                Sistema.NomeSistema = richiesta("db")("name")
                Sistema.Etichetta = richiesta("db")("label")

                Sistema.StringaDataBase = ""
                Sistema.Amministratore = richiesta("db")("admin")
                Sistema.IDUtente = 0
                ' The seed depends on NT.Lingua. For Italian it is "BASICIT"; for any other
                ' language the upper-cased code is appended, so "en" gives "BASICITEN".
                Sistema.Seme = "BASICIT"
                If NT.Lingua <> "it" Then
                    Sistema.Seme = "BASICIT" & UCase(NT.Lingua)
                End If

                ' Here "owner" is looked up at the top level of the reply, while the cloud-zero
                ' methods look for it inside "db".
                If richiesta.ContainsKey("owner") Then
                    Sistema.IDPropietario = richiesta("owner")("id")
                    Sistema.MailPropietario = richiesta("owner")("email").ToString
                End If


                ' Settaggi is Nothing here, so the statistics event is sent with an empty
                ' user_mail.
                InformaCreazionedbCloud(Nothing, Sistema)

                Return Sistema
            End If

        Catch ex As Exception
            errore.CodiceErrore = "E058"
            errore.MessaggioErrore = ex.Message
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Sends a "db_created" statistics event as a GET request and does not wait for it. The
    ''' continuation disposes the response only when the request completes, so a faulted request is
    ''' simply dropped. Exceptions thrown while building the request are swallowed, so callers never
    ''' see a failure from this method.
    ''' </summary>
    Public Sub InformaCreazionedbCloud(Settaggi As CPocketSell.CSettaggi, Sistema As CSistema)
        Try
            Dim Utente As String = ""
            If Not IsNothing(Settaggi) Then
                Utente = Settaggi.NomeAccount
            End If
            Dim db As String = ""
            ' The database name is added only for cloud systems. Every caller in this class sets
            ' Cloud to True before calling.
            If Sistema.Cloud Then
                ' The If(x, "") fallback stops a Nothing value from reaching Uri.EscapeDataString,
                ' which throws on null.
                db = "&db=" & Uri.EscapeDataString(If(Sistema.NomeSistema, ""))
            End If
            Dim url As String
            ' The locale joins the language with the upper-cased value of NT.Localita; for
            ' example, "it" and "it" give "it_IT".
            url = "https://app.storeservice.example/_master/?action=stat&system=" & LCase(SiglaProgramma) & "&ida=" & NT.IDAnonimo & "&user_mail=" & Uri.EscapeDataString(If(Utente, "")) & "&event=db_created&lang=" & NT.Lingua & "&seed=" & Sistema.Seme & "&locale=" & NT.Lingua & "_" & UCase(NT.Localita) & "&dos=Windows" & db
            NT.CreaConnessioneHTTP(url).GetResponseAsync().ContinueWith(Sub(t)
                                                                            If t.Status = TaskStatus.RanToCompletion Then t.Result.Dispose()
                                                                        End Sub)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Credential-based creation. The email and password are escaped and sent in the query string
    ''' instead of a token. Unlike the token overload, it does no empty-label check and sets no
    ''' Seme. Otherwise the reply is handled the same way, and exceptions become E059.
    ''' </summary>
    Public Function CreaDataBasePocketSell(Username As String, Password As String, Etichetta As String, ByRef errore As CPocketSell.CErrore) As CSistema

        errore.Reset()
        Try
            Dim url As String
            url = "https://app.storeservice.example/_master/?action=db_create&email=" & Uri.EscapeDataString(Username) & "&password=" & Uri.EscapeDataString(Password) & "&lang=" & NT.Lingua & "&system=" & LCase(SiglaProgramma)
            Dim oRequest As HttpWebRequest = NT.CreaConnessioneHTTP(url)
            oRequest.ContentType = "xxx"
            oRequest.Method = "POST"

            Dim richieste As New Dictionary(Of String, Object)
            richieste.Add("label", Etichetta)

            Dim param = Encoding.UTF8.GetBytes(JsonConvert.SerializeObject(richieste))
            oRequest.ContentLength = param.Length
            Dim newStream As Stream = oRequest.GetRequestStream()
            newStream.Write(param, 0, param.Length)
            newStream.Close()

            Dim oResponse As HttpWebResponse = oRequest.GetResponse()
            Dim sr As StreamReader = New StreamReader(oResponse.GetResponseStream(), Encoding.UTF8)

            Dim richiesta = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(sr.ReadToEnd())
            sr.Close()
            oResponse.Close()

            sr.Dispose()
            oResponse.Dispose()
            oResponse = Nothing
            newStream.Dispose()
            newStream = Nothing

            If CBool(richiesta("error")) Then
                errore.CodiceErrore = CStr(richiesta("error_code"))
                errore.MessaggioErrore = CStr(richiesta("error_message"))
                Return Nothing
            Else
                Dim Sistema As New CSistema
                Sistema.Cloud = True
                Sistema.TipoDB = CDati.TipoDataBase.Nessuno

                Sistema.NomeSistema = richiesta("db")("name")
                Sistema.Etichetta = richiesta("db")("label")

                Sistema.StringaDataBase = ""
                Sistema.Amministratore = richiesta("db")("admin")
                Sistema.IDUtente = 0

                If richiesta.ContainsKey("owner") Then
                    Sistema.IDPropietario = richiesta("owner")("id")
                    Sistema.MailPropietario = richiesta("owner")("email").ToString
                End If


                InformaCreazionedbCloud(Nothing, Sistema)

                Return Sistema
            End If

        Catch ex As Exception
            errore.CodiceErrore = "E059"
            errore.MessaggioErrore = ex.Message
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Returns True only when the service answers with an error whose code is "user_duplicate". A
    ''' reply without an error returns False with errore clear, and any other error returns False
    ''' with errore filled. Callers must check errore to tell "free" apart from "failed".
    ''' </summary>
    Public Function ControllaEsistenzaAccount(Username As String, ByRef errore As CPocketSell.CErrore) As Boolean
        errore.Reset()
        Try

            Dim url As String

            url = "https://app.storeservice.example/_master/?action=user_signup_precheck&system=" & LCase(SiglaProgramma)

            Dim oRequest As HttpWebRequest = NT.CreaConnessioneHTTP(url)
            oRequest.ContentType = "xxx"
            oRequest.Method = "POST"

            Dim richieste As New Dictionary(Of String, Object)
            richieste.Add("email", Username)

            Dim param = Encoding.UTF8.GetBytes(JsonConvert.SerializeObject(richieste))
            oRequest.ContentLength = param.Length
            Dim newStream As Stream = oRequest.GetRequestStream()
            newStream.Write(param, 0, param.Length)
            newStream.Close()

            Dim oResponse As HttpWebResponse = oRequest.GetResponse()
            Dim sr As StreamReader = New StreamReader(oResponse.GetResponseStream(), Encoding.Default)


            Dim richiesta = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(sr.ReadToEnd())
            sr.Close()
            oResponse.Close()

            sr.Dispose()
            oResponse.Dispose()
            oResponse = Nothing
            newStream.Dispose()
            newStream = Nothing


            If CBool(richiesta("error")) Then
                ' The Object value is compared with the string through late binding.
                If richiesta("error_code") = "user_duplicate" Then
                    Return True
                Else
                    errore.CodiceErrore = CStr(richiesta("error_code"))
                    errore.MessaggioErrore = CStr(richiesta("error_message"))
                    Return False
                End If
            End If


        Catch ex As Exception
            errore.CodiceErrore = "E060A"
            errore.MessaggioErrore = ex.Message
            Return False
        End Try

        Return False

    End Function

    ''' <summary>
    ''' Confirms the signup code for the email. On success it logs in with the given password and
    ''' stores the resulting settings as the default account. The default database becomes the label
    ''' of the first system, or "" if there are none, and the settings are then saved. Any failing
    ''' step returns Nothing, with errore set by that step.
    ''' </summary>
    Public Function ControlloCodiceMail(Username As String, Password As String, Codice As String, ByRef errore As CPocketSell.CErrore) As CPocketSell.CSettaggi
        errore.Reset()
        Try

            Dim url As String

            url = "https://app.storeservice.example/_master/?action=user_signup_confirm&lang=" & NT.Lingua & "&system=" & LCase(SiglaProgramma)

            Dim oRequest As HttpWebRequest = NT.CreaConnessioneHTTP(url)
            oRequest.ContentType = "xxx"
            oRequest.Method = "POST"

            Dim richieste As New Dictionary(Of String, Object)
            richieste.Add("email", Username)
            richieste.Add("code", Codice)

            Dim param = Encoding.UTF8.GetBytes(JsonConvert.SerializeObject(richieste))
            oRequest.ContentLength = param.Length
            Dim newStream As Stream = oRequest.GetRequestStream()
            newStream.Write(param, 0, param.Length)
            newStream.Close()

            Dim oResponse As HttpWebResponse = oRequest.GetResponse()
            Dim sr As StreamReader = New StreamReader(oResponse.GetResponseStream(), Encoding.Default)

            Dim richiesta = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(sr.ReadToEnd())
            sr.Close()
            oResponse.Close()

            sr.Dispose()
            oResponse.Dispose()
            oResponse = Nothing
            newStream.Dispose()
            newStream = Nothing

            Dim errori As Boolean = CBool(richiesta("error"))
            ' This assignment runs before the error flag is checked, so it happens whatever the
            ' reply says, unless FM is Nothing.
            If Not IsNothing(FM) Then
                FM("", "") = False
            End If
            If errori Then
                errore.CodiceErrore = CStr(richiesta("error_code"))
                errore.MessaggioErrore = CStr(richiesta("error_message"))
                Return Nothing
            Else
                ' LoginServer fills errore on failure, so returning Nothing here passes its error
                ' on to the caller.
                Dim Settaggi As CPocketSell.CSettaggi = LoginServer(Username, Password, errore)
                If IsNothing(Settaggi) Then
                    Return Nothing
                End If
                ' Dictionary.Add throws on a duplicate key. Removing the entry first lets a
                ' repeated confirmation replace the stored settings for the same username.
                If NT.AccountMCP.ContainsKey(Username) Then
                    NT.AccountMCP.Remove(Username)
                End If
                NT.AccountMCP.Add(Username, Settaggi)
                NT.AccountDefault = Username

                If Settaggi.Sistemi.Count > 0 Then
                    NT.DBDefault = Settaggi.Sistemi(0).Etichetta
                Else
                    NT.DBDefault = ""
                End If

                ' If saving fails, the in-memory account table and defaults have already been
                ' changed and are not rolled back.
                If Not NT.SalvaSettaggiMCP(NT.AccountMCP, NT.CNMCP, errore) Then
                    Return Nothing

                End If

                Return Settaggi
            End If

        Catch ex As Exception
            errore.CodiceErrore = "E060B"
            errore.MessaggioErrore = ex.Message
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Asks the service to resend the confirmation code. It returns True only when the reply has no
    ''' error. An exception fills E060C and falls through to the final Return False.
    ''' </summary>
    Public Function RinviaCodiceMail(Username As String, ByRef errore As CPocketSell.CErrore) As Boolean
        errore.Reset()
        Try
            Dim url As String

            url = "https://app.storeservice.example/_master/?action=user_signup_resend_confirmation&lang=" & NT.Lingua & "&system=" & LCase(SiglaProgramma)

            Dim oRequest As HttpWebRequest = NT.CreaConnessioneHTTP(url)
            oRequest.ContentType = "xxx"
            oRequest.Method = "POST"

            Dim richieste As New Dictionary(Of String, Object)
            richieste.Add("email", Username)

            Dim param = Encoding.UTF8.GetBytes(JsonConvert.SerializeObject(richieste))
            oRequest.ContentLength = param.Length
            Dim newStream As Stream = oRequest.GetRequestStream()
            newStream.Write(param, 0, param.Length)
            newStream.Close()

            Dim oResponse As HttpWebResponse = oRequest.GetResponse()
            Dim sr As StreamReader = New StreamReader(oResponse.GetResponseStream(), Encoding.Default)

            Dim richiesta = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(sr.ReadToEnd())
            sr.Close()
            oResponse.Close()

            sr.Dispose()
            oResponse.Dispose()
            oResponse = Nothing
            newStream.Dispose()
            newStream = Nothing

            Dim errori As Boolean = CBool(richiesta("error"))
            ' As in ControlloCodiceMail, this runs before the error branch, so it applies whatever
            ' the reply says.
            If Not IsNothing(FM) Then
                FM("", "") = False
            End If
            If errori Then
                errore.CodiceErrore = CStr(richiesta("error_code"))
                errore.MessaggioErrore = CStr(richiesta("error_message"))
                Return False
            Else
                Return True
            End If

        Catch ex As Exception
            errore.CodiceErrore = "E060C"
            errore.MessaggioErrore = ex.Message
        End Try
        Return False
    End Function

End Class
