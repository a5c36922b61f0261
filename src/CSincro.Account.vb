' Manages accounts on the cloud service: sign-up, login by credentials or by token, adding and
' removing guest users, turning an existing settings object into a registered account, and listing
' or marking packages. Every method resets the ByRef errore on entry, builds a query-string URL
' that carries the lowercase SiglaProgramma, parses the JSON reply into a Dictionary and reports
' failure through errore instead of throwing. The _master actions signal failure with a boolean
' "error" plus error_code and error_message, while the _sync actions signal it with "result" =
' "KO" plus code and message. Sign-up, adding and converting all follow the same order: call
' LoginServer, replace the entry in NT.AccountMCP, set the defaults, then persist with
' NT.SalvaSettaggiMCP. Both LoginServer overloads build one CSettaggi with one CSistema per
' accepted entry of the reply's "db" array, filtered by SemiCompatibili.
Imports TXTextControl

Imports System
Imports System.Collections.Generic
Imports System.Data
Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Windows.Forms


Imports System.Xml
Imports System.Globalization
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports System.Security.Cryptography
Imports System.Windows.Forms.ListBox
Partial Class CSincro

    ''' <summary>
    ''' Signs up with a JSON POST, then logs in with the same credentials so that the returned
    ''' settings carry the token and systems. It stores them as the default account and returns
    ''' them, or returns Nothing with errore filled at the first failure.
    ''' </summary>
    Public Function CreaAccountPocketSell(ByVal Username As String, ByVal Password As String, ByVal PermessiPrivacy As Dictionary(Of String, Object), ByRef errore As CPocketSell.CErrore) As CPocketSell.CSettaggi
        errore.Reset()
        Try
            Dim uriString As String = "https://app.cloud-service.example/_master/?action=user_signup&lang=" & NT.Lingua & "&system=" & LCase(SiglaProgramma)
            Dim request As HttpWebRequest = NT.CreaConnessioneHTTP(uriString)
            request.ContentType = "xxx"
            request.Method = "POST"
            Dim param As Dictionary(Of String, Object) = New Dictionary(Of String, Object)()
            param.Add("email", Username)
            ' When ControllaMail is False, the request asks the service to skip e-mail
            ' confirmation; otherwise the key is absent.
            If (Not ControllaMail) Then
                param.Add("no_email_confirmation", True)
            End If
            ' The password is sent in the form returned by NT.ConvertiPassWordPHP, and
            ' password_is_hash tells the service that this field already holds that form.
            param.Add("password", NT.ConvertiPassWordPHP(Password))
            param.Add("password_is_hash", True)
            param.Add("privacy_flags", PermessiPrivacy)

            param.Add("system", LCase(SiglaProgramma))
            param.Add("dos", "Windows")
            param.Add("dmodel", My.Computer.Info.OSFullName)
            param.Add("locale", System.Globalization.CultureInfo.CurrentCulture.Name)
            ' The whole dictionary, including the nested privacy dictionary, is serialized as one
            ' JSON object. ContentLength uses the UTF-8 byte count, so non-ASCII characters in the
            ' e-mail still match the length declared.
            Dim byteArray() As Byte = System.Text.Encoding.UTF8.GetBytes(Newtonsoft.Json.JsonConvert.SerializeObject(param))

            request.ContentLength = byteArray.Length
            Dim Stream As Stream = request.GetRequestStream()
            Stream.Write(byteArray, 0, byteArray.Length)
            Stream.Close()

            Dim responseRest As HttpWebResponse = request.GetResponse()
            Dim responseStream As StreamReader = New StreamReader(responseRest.GetResponseStream(), System.Text.Encoding.Default)
            Dim risultato As Dictionary(Of String, Object) = Nothing
            ' The Finally closes the reader and the response even when the reply is not valid
            ' JSON; that exception then reaches the outer Catch as E060.
            Try
                risultato = Newtonsoft.Json.JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(responseStream.ReadToEnd)
            Finally
                responseStream.Close()
                responseRest.Close()
            End Try
            responseStream.Dispose()
            responseRest.Dispose()
            responseRest = Nothing
            Stream.Dispose()
            Stream = Nothing
            ' A reply without an "error" key makes the indexer throw, which ends as E060.
            Dim codice As Boolean = CBool(risultato("error"))
            If Not IsNothing(FM) Then
                FM("", "") = False
            End If

            If codice Then
                errore.CodiceErrore = CType(risultato("error_code"), String)
                errore.MessaggioErrore = CType(risultato("error_message"), String)
                Return Nothing
            End If
            ' The plain Password is used here, not the converted one. On failure LoginServer has
            ' already written its own code and message into errore.
            Dim strtjo As CPocketSell.CSettaggi = LoginServer(Username, Password, errore)
            If IsNothing(strtjo) Then Return Nothing
            ' Removing before adding replaces an existing entry for the same username instead of
            ' letting Add throw on the duplicate key.
            If NT.AccountMCP.ContainsKey(Username) Then NT.AccountMCP.Remove(Username)
            NT.AccountMCP.Add(Username, strtjo)

            NT.AccountDefault = Username
            ' DBDefault is the label of the first accepted system, or "" when the login returned
            ' none that passed the seed filter.
            If strtjo.Sistemi.Count > 0 Then
                NT.DBDefault = strtjo.Sistemi(0).Etichetta
            Else
                NT.DBDefault = ""
            End If
            ' If saving fails, Nothing is returned, although the account already exists on the
            ' service and in NT.AccountMCP in memory.
            If Not NT.SalvaSettaggiMCP(NT.AccountMCP, NT.CNMCP, errore) Then Return Nothing
            Return strtjo
        Catch ex As Exception
            errore.CodiceErrore = "E060"
            errore.MessaggioErrore = ex.Message
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Removes the user identified by GGUIDUtente from the system named in the query string. The
    ''' token and db go in the URL, and the body is only {"gguid": ...}.
    ''' </summary>
    Public Function RimuoviAccountOspite(ByVal Settaggi As CPocketSell.CSettaggi, ByVal Sistema As CSistema, ByVal GGUIDUtente As String, ByRef errore As CPocketSell.CErrore) As Boolean
        errore.Reset()
        Try
            ' This is a process-wide setting: the body is sent without waiting for a 100-Continue
            ' reply.
            System.Net.ServicePointManager.Expect100Continue = False
            Dim uriString As String = "https://app.cloud-service.example/_sync/?action=user_remove&token=" & Settaggi.TokenAccount & "&db=" & Sistema.NomeSistema & "&dos=Windows&dmodel=desktop&system=" & LCase(SiglaProgramma)
            Dim request As HttpWebRequest = NT.CreaConnessioneHTTP(uriString)
            request.ContentType = "application/json"
            request.Method = "POST"

            Dim param As Dictionary(Of String, Object) = New Dictionary(Of String, Object)()
            param.Add("gguid", GGUIDUtente)

            Dim byteArray() As Byte = System.Text.Encoding.UTF8.GetBytes(Newtonsoft.Json.JsonConvert.SerializeObject(param))
            request.ContentLength = byteArray.Length
            Dim Stream As Stream = request.GetRequestStream()
            Stream.Write(byteArray, 0, byteArray.Length)
            Stream.Close()
            Dim response As HttpWebResponse = request.GetResponse()
            Dim responseStream As StreamReader = New StreamReader(response.GetResponseStream(), System.Text.Encoding.Default)
            Dim risultato As Dictionary(Of String, Object) = Newtonsoft.Json.JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(responseStream.ReadToEnd)
            responseStream.Close()
            response.Close()
            responseStream.Dispose()
            response.Dispose()
            response = Nothing
            Stream.Dispose()
            Stream = Nothing
            ' Only "KO" counts as failure, and any other value falls through to True. A reply
            ' without "result" makes the indexer throw, which ends as E060A.
            If risultato("result") = "KO" Then
                errore.CodiceErrore = risultato("code")
                errore.MessaggioErrore = risultato("message")
                Return False
            End If
        Catch ex As Exception
            errore.CodiceErrore = "E060A"
            errore.MessaggioErrore = ex.Message
            Return False
        End Try
        Return True
    End Function


    ''' <summary>
    ''' Adds a guest user and returns the service's reply with the "categories" value that was sent
    ''' added back in, or Nothing with errore filled.
    ''' </summary>
    Public Function AggiungiAccountOspite(ByVal Settaggi As CPocketSell.CSettaggi, ByVal Sistema As CSistema, ByVal NomeUtente As String, ByVal Categorie As Double, ByVal Param As Dictionary(Of String, Object), ByRef errore As CPocketSell.CErrore) As Dictionary(Of String, Object)
        errore.Reset()
        Try
            System.Net.ServicePointManager.Expect100Continue = False
            Dim uriString As String = "https://app.cloud-service.example/_sync/?action=user_add&token=" & Settaggi.TokenAccount & "&db=" & Sistema.NomeSistema & "&dos=Windows&dmodel=desktop&system=" & LCase(SiglaProgramma) & "&lang=" & NT.Lingua
            Dim request As HttpWebRequest = NT.CreaConnessioneHTTP(uriString)
            request.ContentType = "application/json"
            request.Method = "POST"
            Dim tmp As Dictionary(Of String, Object) = New Dictionary(Of String, Object)()
            tmp.Add("username", NomeUtente)
            ' Categorie is a Double, so it is serialized as a JSON number.
            tmp.Add("categories", Categorie)
            ' When Param is Nothing, the "param" key is left out of the body entirely rather than
            ' sent as null.
            If Not IsNothing(Param) Then tmp.Add("param", Param)

            Dim byteArray() As Byte = System.Text.Encoding.UTF8.GetBytes(Newtonsoft.Json.JsonConvert.SerializeObject(tmp))
            request.ContentLength = byteArray.Length
            Dim Stream As Stream = request.GetRequestStream()
            Stream.Write(byteArray, 0, byteArray.Length)
            Stream.Close()
            Dim response As HttpWebResponse = request.GetResponse()
            Dim responseStream As StreamReader = New StreamReader(response.GetResponseStream(), System.Text.Encoding.Default)
            Dim risultato As Dictionary(Of String, Object) = Newtonsoft.Json.JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(responseStream.ReadToEnd)
            responseStream.Close()
            response.Close()
            responseStream.Dispose()
            response.Dispose()
            response = Nothing
            Stream.Dispose()
            Stream = Nothing
            If risultato("result") = "KO" Then
                errore.CodiceErrore = risultato("code")
                errore.MessaggioErrore = risultato("message")
                Return Nothing
            End If
            ' Dictionary.Add throws if the reply already contains "categories", and that case
            ' lands in the Catch as E061A.
            risultato.Add("categories", tmp("categories"))
            Return risultato
        Catch ex As Exception
            errore.CodiceErrore = "E061A"
            errore.MessaggioErrore = ex.Message
        End Try
        ' This line is reached only after an exception, with errore holding E061A.
        Return Nothing
    End Function

    ''' <summary>
    ''' Logs in to an existing account and stores it exactly as sign-up does after its own login.
    ''' Returns True only when both the login and the save succeed.
    ''' </summary>
    Public Function AggiungiAccountPocketSell(ByVal Username As String, ByVal Password As String, ByRef errore As CPocketSell.CErrore) As Boolean
        errore.Reset()
        Try
            Dim strtjo As CPocketSell.CSettaggi = LoginServer(Username, Password, errore)
            If IsNothing(strtjo) Then Return False
            If NT.AccountMCP.ContainsKey(Username) Then NT.AccountMCP.Remove(Username)
            NT.AccountMCP.Add(Username, strtjo)
            NT.AccountDefault = Username
            If strtjo.Sistemi.Count > 0 Then
                NT.DBDefault = strtjo.Sistemi(0).Etichetta
            Else
                NT.DBDefault = ""
            End If
            If Not NT.SalvaSettaggiMCP(NT.AccountMCP, NT.CNMCP, errore) Then Return False
        Catch ex As Exception
            errore.CodiceErrore = "E061"
            errore.MessaggioErrore = ex.Message
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Logs in with a token instead of credentials. Unlike the other overload, it leaves
    ''' NomeAccount unset, takes PasswordAccount from the reply and keeps systems marked deleted,
    ''' recording the deleted flag, price, quota and scadenza_tid for each one.
    ''' </summary>
    Public Function LoginServer(ByVal Token As String, ByRef errore As CPocketSell.CErrore) As CPocketSell.CSettaggi
        errore.Reset()
        Dim r As New CPocketSell.CSettaggi
        Try
            Dim uriString As String = "https://app.cloud-service.example/_master/?action=user_login&token=" & Token & "&system=" & LCase(SiglaProgramma)
            Dim request As HttpWebRequest = NT.CreaConnessioneHTTP(uriString)

            Dim response As HttpWebResponse = request.GetResponse()
            Dim responseStream As StreamReader = New StreamReader(response.GetResponseStream())
            Dim Risultati As Dictionary(Of String, Object) = Newtonsoft.Json.JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(responseStream.ReadToEnd)

            responseStream.Close()
            response.Close()
            responseStream.Dispose()
            response.Dispose()
            response = Nothing
            If CBool(Risultati("error")) Then
                errore.CodiceErrore = CType(Risultati("error_code"), String)
                errore.MessaggioErrore = CType(Risultati("error_message"), String)
                Return Nothing
            End If

            Dim user As Newtonsoft.Json.Linq.JObject = CType(Risultati("user"), Newtonsoft.Json.Linq.JObject)
            ' TryGetValue with Nothing only tests for presence. The keys su, white_label,
            ' custom_data and assistenza_minuti are optional, so they are read only when the reply
            ' contains them.
            If user.TryGetValue("su", Nothing) Then r.UtenteInterno = CType(user("su"), Integer)

            If user.TryGetValue("white_label", Nothing) Then r.WhiteLabel = CType(user("white_label"), Boolean)

            If user.TryGetValue("custom_data", Nothing) Then
                Try
                    ' custom_data is turned back into text and parsed into a dictionary. A JSON
                    ' null gives an empty dictionary, and a parse error is swallowed so that the
                    ' login still succeeds.
                    r.CustomData = Newtonsoft.Json.JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(user("custom_data").ToString)
                    If IsNothing(r.CustomData) Then r.CustomData = New Dictionary(Of String, Object)
                Catch ex As Exception
                End Try
            End If

            r.MailAccount = CType(user("email"), String)
            r.IdAccount = CType(user("id"), Integer)
            r.TokenAccount = CType(user("token"), String)
            r.UtenteRegistrato = True


            r.PasswordAccount = CType(user("password"), String)
            If user.TryGetValue("assistenza_minuti", Nothing) Then r.MinutiAssistenza = CType(user("assistenza_minuti"), Single)

            Dim ris As Newtonsoft.Json.Linq.JArray = CType(Risultati("db"), Newtonsoft.Json.Linq.JArray)

            ' Each object in the reply's "db" array can become one CSistema. A reply without "db"
            ' makes the indexer throw, which ends as E062.
            For Each js As Newtonsoft.Json.Linq.JObject In ris
                Dim valido As Boolean = True

                ' An empty SemiCompatibili accepts every system. Otherwise the seed is uppercased
                ' before the lookup, so the seed "ab1" matches the entry "AB1".
                If SemiCompatibili.Count > 0 Then
                    valido = SemiCompatibili.Contains(UCase(CType(js("seed"), String)))
                End If
                If valido Then
                    Dim snc As New CSistema

                    ' Cloud systems get TipoDB Nessuno and an empty StringaDataBase, so they have
                    ' no local connection string.
                    snc.Cloud = True
                    snc.TipoDB = CDati.TipoDataBase.Nessuno
                    snc.NomeSistema = CType(js("name"), String)

                    snc.Seme = CType(js("seed"), String)

                    snc.Etichetta = js("label")
                    snc.StringaDataBase = ""
                    snc.Amministratore = js("admin")
                    snc.EliminatoCloud = js("deleted")
                    snc.Prezzo_Per_Utenti = js("price_per_user")
                    snc.Quota_Utenti = js("quota_users")
                    snc.IDUtente = r.IdAccount
                    snc.TaglioCloud = LCase(js("size").ToString)

                    snc.ScadenzaTid = CType(js("scadenza_tid"), Double)

                    ' The owner object is optional. When it is absent, IDPropietario and
                    ' MailPropietario keep whatever a new CSistema holds.
                    If js.TryGetValue("owner", Nothing) Then
                        snc.IDPropietario = CType(js("owner")("id"), Single)
                        snc.MailPropietario = js("owner")("email").ToString
                    End If


                    r.Sistemi.Add(snc)
                End If
            Next
        Catch ex As Exception
            errore.CodiceErrore = "E062"
            errore.MessaggioErrore = ex.Message
            Return Nothing
        End Try
        Return r
    End Function

    ''' <summary>
    ''' Logs in with credentials and copies the account identity onto the existing Settaggi, which
    ''' keeps its other content. It then merges the systems and makes this account the current and
    ''' default one.
    ''' </summary>
    Public Function ConvertiAccountinPocketSell(ByVal Settaggi As CPocketSell.CSettaggi, ByVal Username As String, ByVal Password As String, ByRef errore As CPocketSell.CErrore) As Boolean
        errore.Reset()
        Try
            Dim redis As CPocketSell.CSettaggi = LoginServer(Username, Password, errore)
            If IsNothing(redis) Then Return False

            Settaggi.IdAccount = redis.IdAccount
            Settaggi.UtenteRegistrato = True
            Settaggi.MailAccount = redis.MailAccount
            Settaggi.NomeAccount = redis.NomeAccount
            Settaggi.UtenteInterno = redis.UtenteInterno
            Settaggi.TokenAccount = redis.TokenAccount
            Settaggi.MinutiAssistenza = redis.MinutiAssistenza
            ' The password given by the caller is stored, not the value from the reply.
            Settaggi.PasswordAccount = Password




            ' Systems are merged by NomeSistema: a server system is added only if none in Settaggi
            ' already has that name, and existing entries keep their own values. Example: local
            ' {A, B} and server {B, C} give {A, B, C}, with the local B kept.
            Dim esistente As Boolean = False
            For Each c As CSistema In redis.Sistemi
                esistente = False
                For Each c2 As CSistema In Settaggi.Sistemi
                    If c2.NomeSistema = c.NomeSistema Then
                        esistente = True
                        Exit For
                    End If

                Next
                If Not esistente Then
                    Settaggi.Sistemi.Add(c)
                End If
            Next

            For Each c As CSistema In Settaggi.Sistemi
                If c.Cloud = False Then
                    'liscia
                Else
                    'liscia
                End If
            Next

            ' The settings are re-keyed under NomeAccount, which comes from the login. The entry
            ' of the previous current account is then removed, and the converted account becomes
            ' both current and default.
            If NT.AccountMCP.ContainsKey(Settaggi.NomeAccount) Then NT.AccountMCP.Remove(Settaggi.NomeAccount)
            If Not NT.AccountMCP.ContainsKey(Settaggi.NomeAccount) Then
                NT.AccountMCP.Add(Settaggi.NomeAccount, Settaggi)
            End If
            NT.AccountMCP.Remove(NT.AccountAttuale)
            NT.AccountAttuale = Settaggi.NomeAccount
            NT.AccountDefault = Settaggi.NomeAccount
            NT.Sistema.Amministratore = True
            ' On a failed save, False is returned with the changes still applied in memory.
            If Not NT.SalvaSettaggiMCP(NT.AccountMCP, NT.CNMCP, errore) Then Return False
        Catch ex As Exception
            errore.CodiceErrore = "E270"
            errore.MessaggioErrore = ex.Message
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Logs in with e-mail and password. Both are escaped with Uri.EscapeDataString, so characters
    ''' such as &amp; or + cannot break the query string. This overload builds the request with
    ''' WebRequest.Create instead of NT.CreaConnessioneHTTP and records the given UserName and
    ''' PassWord in the settings.
    ''' </summary>
    Public Function LoginServer(ByVal UserName As String, ByVal PassWord As String, ByRef errore As CPocketSell.CErrore) As CPocketSell.CSettaggi
        errore.Reset()
        Dim r As New CPocketSell.CSettaggi
        Try
            Dim uriString As String = "https://app.cloud-service.example/_master/?action=user_login&email=" & System.Uri.EscapeDataString(UserName) & "&password=" & System.Uri.EscapeDataString(PassWord) & "&system=" & LCase(SiglaProgramma)
            Dim request As HttpWebRequest = WebRequest.Create(uriString)


            Dim response As HttpWebResponse = request.GetResponse()
            Dim responseStream As StreamReader = New StreamReader(response.GetResponseStream())
            Dim Risultati As Dictionary(Of String, Object) = Newtonsoft.Json.JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(responseStream.ReadToEnd)

            responseStream.Close()
            response.Close()
            responseStream.Dispose()
            response.Dispose()
            response = Nothing
            If CBool(Risultati("error")) Then
                errore.CodiceErrore = CType(Risultati("error_code"), String)
                errore.MessaggioErrore = CType(Risultati("error_message"), String)
                Return Nothing
            End If

            Dim user As Newtonsoft.Json.Linq.JObject = CType(Risultati("user"), Newtonsoft.Json.Linq.JObject)
            If user.TryGetValue("su", Nothing) Then r.UtenteInterno = CType(user("su"), Integer)

            If user.TryGetValue("white_label", Nothing) Then r.WhiteLabel = CType(user("white_label"), Boolean)

            If user.TryGetValue("custom_data", Nothing) Then
                Try
                    r.CustomData = Newtonsoft.Json.JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(user("custom_data").ToString)
                    If IsNothing(r.CustomData) Then r.CustomData = New Dictionary(Of String, Object)
                Catch ex As Exception
                End Try
            End If

            r.NomeAccount = UserName
            r.PasswordAccount = PassWord
            r.MailAccount = CType(user("email"), String)
            r.IdAccount = CType(user("id"), Integer)
            r.TokenAccount = CType(user("token"), String)
            r.UtenteRegistrato = True

            Dim ris As Newtonsoft.Json.Linq.JArray = CType(Risultati("db"), Newtonsoft.Json.Linq.JArray)

            For Each js As Newtonsoft.Json.Linq.JObject In ris
                Dim valido As Boolean = True

                If SemiCompatibili.Count > 0 Then
                    valido = SemiCompatibili.Contains(UCase(CType(js("seed"), String)))
                End If
                ' Systems marked deleted are dropped after the seed filter, so this overload never
                ' returns them.
                If CType(js("deleted"), Boolean) Then valido = False
                If valido Then
                    Dim snc As New CSistema

                    snc.Cloud = True
                    snc.TipoDB = CDati.TipoDataBase.Nessuno
                    snc.NomeSistema = CType(js("name"), String)
                    snc.Etichetta = CType(js("label"), String)
                    snc.Seme = CType(js("seed"), String)
                    snc.StringaDataBase = ""
                    snc.TaglioCloud = LCase(js("size").ToString)
                    snc.Amministratore = js("admin")

                    ' The owner fields are set to 0 and "" first, so a system without an owner
                    ' object still has defined values.
                    snc.MailPropietario = ""
                    snc.IDPropietario = 0
                    snc.IDUtente = r.IdAccount

                    If js.TryGetValue("owner", Nothing) Then
                        snc.IDPropietario = CType(js("owner")("id"), Single)
                        snc.MailPropietario = js("owner")("email").ToString
                    End If


                    r.Sistemi.Add(snc)
                End If
            Next
        Catch ex As Exception
            errore.CodiceErrore = "E063"
            errore.MessaggioErrore = ex.Message
            Return Nothing
        End Try
        Return r
    End Function


    ''' <summary>
    ''' Sends no request: it only resets errore and returns True.
    ''' </summary>
    Public Function MarcaPacchettoMyNiosInstallato(ByVal Settaggi As CPocketSell.CSettaggi, ByVal GGUIDPacchetto As String, ByRef errore As CPocketSell.CErrore) As Boolean
        errore.Reset()
        Return True

    End Function

    ''' <summary>
    ''' Reports the package identified by GGUIDPacchetto as used for this account's token. Returns
    ''' True when the reply's "error" is False.
    ''' </summary>
    Public Function MarcaPacchettoMyNiosUsato(ByVal Settaggi As CPocketSell.CSettaggi, ByVal GGUIDPacchetto As String, ByRef errore As CPocketSell.CErrore) As Boolean
        errore.Reset()

        Try
            Dim uriString As String = "https://app.cloud-service.example/_master/?action=mynios_package_use&token=" & Settaggi.TokenAccount & "&gguid=" & GGUIDPacchetto & "&system=" & LCase(SiglaProgramma)
            Dim Risultato As Dictionary(Of String, Object) = Nothing
            Dim request As HttpWebRequest = NT.CreaConnessioneHTTP(uriString)
            Dim response As HttpWebResponse = request.GetResponse()
            Dim responseStream As StreamReader = New StreamReader(response.GetResponseStream, System.Text.Encoding.Default)
            Risultato = Newtonsoft.Json.JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(responseStream.ReadToEnd)
            responseStream.Close()
            response.Close()
            responseStream.Dispose()
            response.Dispose()
            response = Nothing
            ' The comparison uses late binding on an Object, so a reply without "error" throws and
            ' ends as E273.
            If Risultato("error") = False Then
                Return True
            Else
                ' Failure uses the fixed code E272 together with the service's message, not the
                ' service's own error_code.
                errore.CodiceErrore = "E272"
                errore.MessaggioErrore = CType(Risultato("error_message"), String)
                Return False
            End If
        Catch ex As Exception
            errore.CodiceErrore = "E273"
            errore.MessaggioErrore = ex.Message
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Returns the service's whole reply for the package list, which is read as UTF-8, or Nothing
    ''' with errore filled. The account name is escaped in the query string.
    ''' </summary>
    Public Function RecuperMyNios(ByVal Settaggi As CPocketSell.CSettaggi, ByRef errore As CPocketSell.CErrore) As Dictionary(Of String, Object)
        errore.Reset()
        Dim Risultato As Dictionary(Of String, Object) = Nothing
        Try
            Dim uriString As String = "https://app.cloud-service.example/_master/?action=mynios_package_list&token=" & Settaggi.TokenAccount & "&system=" & LCase(SiglaProgramma) & "&user_mail=" & System.Uri.EscapeDataString(Settaggi.NomeAccount)
            Dim request As HttpWebRequest = NT.CreaConnessioneHTTP(uriString)
            Dim response As HttpWebResponse = request.GetResponse()
            Dim responseStream As StreamReader = New StreamReader(response.GetResponseStream, System.Text.Encoding.UTF8)
            Risultato = Newtonsoft.Json.JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(responseStream.ReadToEnd)
            responseStream.Close()
            response.Close()
            responseStream.Dispose()
            response.Dispose()
            response = Nothing
            If CBool(Risultato("error")) Then
                errore.CodiceErrore = CType(Risultato("error_code"), String)
                errore.MessaggioErrore = CType(Risultato("error_message"), String)
                ' On not_logged, it refreshes the account through AggiornaPasswordAccount for
                ' NT.Sistema and then calls itself again, returning that result. If the refresh
                ' fails, Nothing is returned with the refresh's error.
                If errore.CodiceErrore = "not_logged" Then
                    FM("", "") = False
                    If Not AggiornaPasswordAccount(Settaggi, NT.Sistema, errore) Then Return Nothing
                    Return RecuperMyNios(Settaggi, errore)
                End If
                Return Nothing
            End If

        Catch ex As Exception
            errore.CodiceErrore = "E064"
            errore.MessaggioErrore = ex.Message
            Return Nothing
        End Try
        Return Risultato
    End Function

End Class
