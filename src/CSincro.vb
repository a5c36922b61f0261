' This partial class keeps the local account settings in step with a remote service and wraps
' several HTTP calls to it: GPS tracks, forward and reverse geocoding, user invitations, product
' templates and counters. AggiornaAccount logs in and reconciles each configured system against
' the server's list. It opens each matching cloud database to exchange settings and password
' hashes, then deletes or converts systems the server no longer lists, replaces the local list and
' saves it. The other functions share one pattern: build a query string from the token, system
' name and program code, send a GET or a JSON POST, deserialize the JSON reply into a dictionary,
' and copy the service's error fields into the ByRef CErrore. Each method taking a CErrore resets
' it first and reports failure through False or Nothing rather than by throwing.
Imports System.IO
Imports System.Net
Imports NCalc
Imports Newtonsoft
Imports Zenrerex.CPocketSell

Partial Class CSincro

#Region " Metodi "


    ''' <summary>
    ''' Returns False when login fails, a system's settings cannot be saved, a delete or conversion
    ''' fails, the final save fails, or an unhandled exception occurs (E268). A failure while
    ''' handling one system is only recorded as E267, so True can come back with errore still filled
    ''' in.
    ''' </summary>
    Public Function AggiornaAccount(ByRef Settaggi As CSettaggi, Sistema As CSistema, ByRef errore As CErrore) As Boolean

        Try

            errore.Reset()

            ' A Nothing result ends the update before any local system or connection is touched.
            Dim S = LoginServer(Settaggi.TokenAccount, errore)
            If IsNothing(S) Then

                Return False

            End If

            For Each SistemaServer In S.Sistemi

                For Each SistemaInterno In Settaggi.Sistemi
                    ' A pair is processed only when the names match, the local system has a
                    ' database string and is flagged as cloud; every other local system is left
                    ' for the later passes.
                    If SistemaServer.NomeSistema = SistemaInterno.NomeSistema And SistemaInterno.StringaDataBase <> "" And SistemaInterno.Cloud Then

                        ' This inner Try keeps one broken database from stopping the loop; its
                        ' exception becomes E267 and processing moves on to the next pair.
                        Try

                            If IsNothing(SistemaInterno.CN) Then
                                SistemaInterno.CN = New Data.OleDb.OleDbConnection
                            End If

                            ' State 0 is ConnectionState.Closed, so a closed connection is
                            ' replaced by a new OleDbConnection whose string has the "**VOLUME**"
                            ' placeholder replaced by NT.VolumeProgramma.
                            If SistemaInterno.CN.State = 0 Then
                                SistemaInterno.CN = New Data.OleDb.OleDbConnection
                                SistemaInterno.CN.ConnectionString = Replace(SistemaInterno.StringaDataBase, "**VOLUME**", NT.VolumeProgramma)

                                ' In debug mode, when the stored database file is missing, the
                                ' first three characters of its path are swapped in the connection
                                ' string. For example, with path "D:\dati\a.mdb", every "D:\" in
                                ' the string becomes NT.VolumeProgramma followed by a backslash.
                                If DebugMode And SistemaInterno.PercorsoDataBase <> "" Then
                                    If Not System.IO.File.Exists(SistemaInterno.PercorsoDataBase) Then
                                        SistemaInterno.CN.ConnectionString = Replace(SistemaInterno.CN.ConnectionString, Mid(SistemaInterno.PercorsoDataBase, 1, 3), NT.VolumeProgramma & "\")
                                    End If

                                End If

                            End If

                            ' An already open connection is reused, and a closed one is opened
                            ' here; if it still is not open, the settings exchange is skipped but
                            ' the deletion check below still runs.
                            If SistemaInterno.CN.State = 0 Then
                                SistemaInterno.CN.Open()
                            End If

                            If SistemaInterno.CN.State = Data.ConnectionState.Open Then

                                ' Settings are read from the database first. Identity and database
                                ' fields then flow from the local system to the server entry,
                                ' while TaglioCloud, ScadenzaTid and the owner's mail and id flow
                                ' from the server entry to the local system.
                                SistemaInterno.LeggiSettaggiSO(errore)
                                SistemaServer.TipoDB = SistemaInterno.TipoDB
                                SistemaServer.Settaggi = S
                                SistemaServer.StringaDataBase = SistemaInterno.StringaDataBase
                                SistemaServer.PercorsoDataBase = SistemaInterno.PercorsoDataBase
                                SistemaServer.TID = SistemaInterno.TID
                                SistemaServer.TIDServer = SistemaInterno.TIDServer
                                SistemaServer.UtenteDefault = SistemaInterno.UtenteDefault
                                SistemaInterno.TaglioCloud = SistemaServer.TaglioCloud
                                SistemaInterno.ScadenzaTid = SistemaServer.ScadenzaTid
                                SistemaInterno.MailPropietario = SistemaServer.MailPropietario
                                SistemaInterno.IDPropietario = SistemaServer.IDPropietario


                                ' A failed save stops the whole update, leaving later systems
                                ' unprocessed and the local list unchanged.
                                If Not SistemaInterno.SalvaSettaggiSO(errore) Then
                                    Return False
                                End If

                                ' The account's password hash is written to whichever user tables
                                ' exist, matched by the account mail as username; single quotes
                                ' are doubled so values like "o'neil" stay inside the SQL literal.
                                If DB.EsisteTabella("so_localusers", SistemaInterno) Then
                                    SistemaInterno.EseguiSQL("UPDATE so_localusers SET password_hash='" & Replace(S.PasswordAccount, "'", "''") & "' WHERE username='" & Replace(S.MailAccount, "'", "''") & "'", errore, "144", False)
                                End If

                                If DB.EsisteTabella("so_users", SistemaInterno) Then
                                    SistemaInterno.EseguiSQL("UPDATE so_users SET password_hash='" & Replace(S.PasswordAccount, "'", "''") & "' WHERE username='" & Replace(S.MailAccount, "'", "''") & "'", errore, "145", False)
                                End If

                                ' Connection cleanup: a system other than the caller's current one
                                ' is closed and released. The current one adopts Sistema.CN, first
                                ' closing its own connection if that is a different object, so the
                                ' caller keeps using one shared open connection. With no current
                                ' system, every connection is closed.
                                If Not IsNothing(Sistema) Then
                                    If Sistema.NomeSistema <> SistemaInterno.NomeSistema Then
                                        If Not IsNothing(SistemaInterno.CN) Then

                                            If SistemaInterno.CN.State = ConnectionState.Open Then

                                                SistemaInterno.CN.Close()
                                                SistemaInterno.CN.Dispose()

                                            End If

                                            SistemaInterno.CN = Nothing

                                        End If
                                    Else
                                        If Not IsNothing(SistemaInterno.CN) AndAlso SistemaInterno.CN IsNot Sistema.CN Then
                                            SistemaInterno.CN.Close()
                                            SistemaInterno.CN.Dispose()
                                        End If
                                        SistemaInterno.CN = Sistema.CN

                                    End If
                                Else
                                    If Not IsNothing(SistemaInterno.CN) Then

                                        If SistemaInterno.CN.State = ConnectionState.Open Then

                                            SistemaInterno.CN.Close()
                                            SistemaInterno.CN.Dispose()

                                        End If

                                        SistemaInterno.CN = Nothing

                                    End If

                                End If

                            End If

                            ' Systems the server marks as deleted from the cloud are removed
                            ' locally when not administered and stored in Access, left untouched
                            ' for SQL Server, and converted to local systems when administered.
                            If SistemaServer.Cloud And SistemaServer.EliminatoCloud Then
                                If SistemaServer.Amministratore = False Then
                                    If SistemaServer.TipoDB = CDati.TipoDataBase.Access Then
                                        If EliminaSistema(SistemaServer, errore) = False Then
                                            Return False
                                        End If
                                    ElseIf SistemaServer.TipoDB = CDati.TipoDataBase.SQLServer Then
                                        '25/01/2017
                                    End If
                                Else
                                    If Not TrasformaSistemaInLocale(Settaggi, SistemaServer, errore, True) Then '08/11/2016
                                        Return False
                                    End If
                                End If
                            End If


                        Catch ex As Exception
                            errore.CodiceErrore = "E267"
                            errore.MessaggioErrore = ex.Message
                        End Try

                    End If

                Next

            Next

            ' RemotiRimasti is reset for each non-administered cloud system and set back only when
            ' the server lists the same name and the local database string is not empty. For
            ' example, local "A" absent from the server list stays False and, if Access, is
            ' deleted.
            Dim RemotiRimasti As Boolean = True
            For Each SistemaInterno In Settaggi.Sistemi
                If SistemaInterno.Cloud And SistemaInterno.Amministratore = False Then
                    RemotiRimasti = False
                    For Each SistemaServer In S.Sistemi
                        If SistemaServer.NomeSistema = SistemaInterno.NomeSistema And SistemaInterno.StringaDataBase <> "" Then
                            RemotiRimasti = True
                            Exit For
                        End If
                    Next
                    If Not RemotiRimasti Then
                        If SistemaInterno.TipoDB = CDati.TipoDataBase.Access Then
                            If EliminaSistema(SistemaInterno, errore) = False Then
                                Return False
                            End If
                        ElseIf SistemaInterno.TipoDB = CDati.TipoDataBase.SQLServer Then

                        End If
                    End If
                End If
            Next


            ' Removing an item inside For Each would invalidate the enumerator, so the loop
            ' removes one deleted cloud system, leaves the scan and restarts it until a full pass
            ' removes nothing.
            Dim DaRimandare As Boolean = True
            While DaRimandare
                DaRimandare = False
                For Each SistemaServer In S.Sistemi
                    If SistemaServer.EliminatoCloud And SistemaServer.Cloud Then
                        S.Sistemi.Remove(SistemaServer)
                        DaRimandare = True
                        Exit For
                    End If
                Next
            End While

            Dim NuoviSistemiInterni As New List(Of CSistema)
            ' Builds the final list on top of the server's: non-cloud systems are appended as they
            ' are, and administered cloud systems the server no longer lists are flagged as
            ' deleted, converted to local and appended. Non-administered cloud systems come only
            ' from the server list.
            For Each Sistema In Settaggi.Sistemi

                If Not Sistema.Cloud Then
                    S.Sistemi.Add(Sistema)
                Else
                    If Sistema.Amministratore And Sistema.StringaDataBase <> "" Then
                        Dim Esiste As Boolean = False
                        For Each SistemaServer In S.Sistemi
                            If SistemaServer.NomeSistema = Sistema.NomeSistema Then
                                Esiste = True
                                Exit For
                            End If
                        Next
                        If Not Esiste Then
                            Sistema.EliminatoCloud = True
                            If Not TrasformaSistemaInLocale(Settaggi, Sistema, errore, True) Then ''08/11/2016
                                Return False
                            End If
                            S.Sistemi.Add(Sistema)
                        End If

                    End If
                End If
            Next

            ' Clear empties the old list object itself before the reference is replaced, so any
            ' other holder of that list also sees it empty; the account-level fields are then
            ' copied from the login result.
            Settaggi.Sistemi.Clear()
            Settaggi.Sistemi = S.Sistemi
            Settaggi.CustomData = S.CustomData
            Settaggi.WhiteLabel = S.WhiteLabel
            Settaggi.UtenteInterno = S.UtenteInterno
            Settaggi.MinutiAssistenza = S.MinutiAssistenza


            ' The merged settings are persisted through NT.SalvaSettaggiMCP; a failed save returns
            ' False even though the in-memory settings were already replaced.
            If Not NT.SalvaSettaggiMCP(NT.AccountMCP, NT.CNMCP, errore) Then
                Return False
            End If


        Catch ex As Exception
            errore.CodiceErrore = "E268"
            errore.MessaggioErrore = ex.Message
            Return False
        End Try

        Return True

    End Function


    ''' <summary>
    ''' Queries the stored GPS track for one system, passing the start and end as numbers from
    ''' NT.TidToNum; returns the whole reply, or Nothing with errore set from error_code and
    ''' error_message.
    ''' </summary>
    Public Function RecuperaServerGPS(Settaggi As CSettaggi, Sistema As CSistema, DataInizio As Date, Datafine As Date, ByRef errore As CErrore) As Dictionary(Of String, Object)

        errore.Reset()

        Try

            ' Disables the 100-Continue handshake on the process-wide ServicePointManager, so it
            ' affects every later request, not only this one.
            Net.ServicePointManager.Expect100Continue = False

            Dim Url = "https://app.vendorsync.example/_sync/?action=geo_track_query&token=" & Settaggi.TokenAccount & "&db=" & Sistema.NomeSistema & "&dos=Windows&dmodel=desktop&system=" & LCase(SiglaProgramma)

            ' Date is a value type, so IsNothing returns False for both arguments and the range
            ' parameters are always appended; an unset Date sends its default value.
            If Not IsNothing(DataInizio) And Not IsNothing(Datafine) Then

                Url = Url & "&tid_from=" & NT.TidToNum(DataInizio).ToString & "&tid_to=" & NT.TidToNum(Datafine)

            End If

            Dim WReq As HttpWebResponse = NT.CreaConnessioneHTTP(Url).GetResponse

            Dim WSR As New StreamReader(WReq.GetResponseStream, System.Text.Encoding.Default)
            Dim Risposta As Dictionary(Of String, Object) = Nothing
            ' Finally releases the reader and response even when the body is not valid JSON,
            ' before the exception reaches the outer catch.
            Try
                Risposta = Newtonsoft.Json.JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(WSR.ReadToEnd)
            Finally
                WSR.Close()
                WReq.Close()
            End Try

            WSR.Close()
            WReq.Close()
            WSR.Dispose()
            WReq.Dispose()
            WReq = Nothing

            ' The "error" value is converted to Boolean through late binding; a reply without that
            ' key raises KeyNotFoundException, which ends in E053G.
            If Risposta("error") Then
                errore.CodiceErrore = Risposta("error_code")
                errore.MessaggioErrore = Risposta("error_message")
                Return Nothing
            Else
                Return Risposta
            End If

        Catch ex As Exception
            errore.CodiceErrore = "E053G"
            errore.MessaggioErrore = ex.Message
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Reverse geocoding: posts {"latlng":"lat,lng"} as JSON and returns the reply's "geocoding"
    ''' array, or Nothing when the service reports an error or the call fails (E053A).
    ''' </summary>
    Public Function RecuperaGPSReverse(Settaggi As CSettaggi, Sistema As CSistema, Latitudine As Double, Longitudine As Double, ByRef errore As CErrore) As Newtonsoft.Json.Linq.JArray

        errore.Reset()

        Try

            Net.ServicePointManager.Expect100Continue = False

            ' Funz becomes "1" for a non-cloud system that is neither standard nor PRO, or a cloud
            ' system whose TaglioCloud is "0"; otherwise it stays "0". Des becomes "1" only when
            ' NT.SuperU is set.
            Dim Funz As String = "0"

            '12/02/2019
            If Not Sistema.Cloud Then
                If Not Sistema.VersioneStandard And Not Sistema.VersionePRO Then
                    Funz = "1"
                End If
            Else
                If Sistema.TaglioCloud = "0" Then
                    Funz = "1"
                End If
            End If
            '*End 12/02/2019

            Dim Des As String = "0"
            If NT.SuperU Then
                Des = "1"
            End If

            ' The idu parameter is NT.IDAnonimo immediately followed by the system name, with no
            ' separator between them.
            Dim WReq As HttpWebRequest = NT.CreaConnessioneHTTP("https://app.vendorsync.example/_master/?action=geocoding&f=" & Funz & "&d=" & Des & "&idu=" & NT.IDAnonimo & Sistema.NomeSistema & "&system=" & LCase(SiglaProgramma))
            WReq.ContentType = "application/json"
            WReq.Method = "POST"

            Dim d As New Dictionary(Of String, String)

            d.Add("latlng", NT.CONVI(Latitudine) & "," & NT.CONVI(Longitudine))

            Dim B = Text.Encoding.UTF8.GetBytes(Newtonsoft.Json.JsonConvert.SerializeObject(d))
            ' ContentLength must equal the UTF-8 byte count before the request stream is opened;
            ' writing a different number of bytes makes HttpWebRequest throw.
            WReq.ContentLength = B.Length
            Dim S As Stream = WReq.GetRequestStream()
            S.Write(B, 0, B.Length)
            S.Close()

            Dim WRes As HttpWebResponse = WReq.GetResponse
            Dim WSR As New StreamReader(WRes.GetResponseStream, System.Text.Encoding.Default)
            Dim Risposta = Newtonsoft.Json.JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(WSR.ReadToEnd)

            WSR.Close()
            WRes.Close()
            WSR.Dispose()
            WRes.Dispose()
            WRes = Nothing
            S.Dispose()
            S = Nothing

            ' A "limit" error code gets the translated LIMITGPS text instead of the server's
            ' message; any other code keeps error_message.
            If Risposta("error") Then
                errore.CodiceErrore = Risposta("error_code")
                If errore.CodiceErrore = "limit" Then
                    errore.MessaggioErrore = NT.TR("LIMITGPS")
                Else
                    errore.MessaggioErrore = Risposta("error_message")
                End If
                Return Nothing
            Else
                ' The Object value is converted implicitly to JArray; a reply whose "geocoding" is
                ' not an array fails the cast and ends in E053A.
                Return Risposta("geocoding")
            End If

        Catch ex As Exception
            errore.CodiceErrore = "E053A"
            errore.MessaggioErrore = ex.Message
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Forward geocoding of a free-text address, built like RecuperaGPSReverse but posting
    ''' {"address": ...}; errors from the call itself end in E053.
    ''' </summary>
    Public Function RecuperaGPS(Settaggi As CSettaggi, Sistema As CSistema, Indirizzo As String, ByRef errore As CErrore) As Newtonsoft.Json.Linq.JArray

        errore.Reset()

        Try

            Net.ServicePointManager.Expect100Continue = False

            Dim WReq As HttpWebRequest

            Dim Funz As String = "0"

            '12/02/2019
            If Not Sistema.Cloud Then
                If Not Sistema.VersioneStandard And Not Sistema.VersionePRO Then
                    Funz = "1"
                End If
            Else
                If Sistema.TaglioCloud = "0" Then
                    Funz = "1"
                End If
            End If
            '*End 12/02/2019

            Dim Des As String = "0"
            If NT.SuperU Then
                Des = "1"
            End If

            ' Debug mode uses the same endpoint with an added debug-session query parameter; every
            ' other parameter is identical.
            If Not DebugMode Then
                WReq = NT.CreaConnessioneHTTP("https://app.vendorsync.example/_master/?action=geocoding&f=" & Funz & "&d=" & Des & "&idu=" & NT.IDAnonimo & Sistema.NomeSistema & "&system=" & LCase(SiglaProgramma))
            Else '10/02/2017
                WReq = NT.CreaConnessioneHTTP("https://app.vendorsync.example/_master/?action=geocoding&XDEBUG_SESSION_START=session_name&f=" & Funz & "&d=" & Des & "&idu=" & NT.IDAnonimo & Sistema.NomeSistema & "&system=" & LCase(SiglaProgramma))
            End If '*End 10/02/2017
            WReq.ContentType = "application/json"
            WReq.Method = "POST"

            Dim d As New Dictionary(Of String, String)

            d.Add("address", Indirizzo)

            Dim B = Text.Encoding.UTF8.GetBytes(Newtonsoft.Json.JsonConvert.SerializeObject(d))
            WReq.ContentLength = B.Length
            Dim S As Stream = WReq.GetRequestStream()
            S.Write(B, 0, B.Length)
            S.Close()

            Dim WRes As HttpWebResponse = WReq.GetResponse
            Dim WSR As New StreamReader(WRes.GetResponseStream, System.Text.Encoding.Default)
            Dim Risposta = Newtonsoft.Json.JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(WSR.ReadToEnd)

            WSR.Close()
            WRes.Close()
            WSR.Dispose()
            WRes.Dispose()
            WRes = Nothing
            WReq = Nothing
            S.Dispose()

            If Risposta("error") Then
                errore.CodiceErrore = Risposta("error_code")
                If errore.CodiceErrore = "limit" Then
                    errore.MessaggioErrore = NT.TR("LIMITGPS")
                Else
                    errore.MessaggioErrore = Risposta("error_message")
                End If

                Return Nothing
            Else
                Return Risposta("geocoding")
            End If

        Catch ex As Exception
            errore.CodiceErrore = "E053"
            errore.MessaggioErrore = ex.Message
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Asks the service to resend an invitation to the given user of one system, in the NT.Lingua
    ''' language; True means the reply's error flag was false.
    ''' </summary>
    Public Function InviaInvito(Settaggi As CSettaggi, Sistema As CSistema, NomeUtente As String, ByRef errore As CErrore) As Boolean

        errore.Reset()

        Try

            Dim WResp As HttpWebResponse = NT.CreaConnessioneHTTP("https://app.vendorsync.example/_master/?action=user_resend_invitation&db=" & Sistema.NomeSistema & "&email=" & Uri.EscapeDataString(NomeUtente) & "&token=" & Settaggi.TokenAccount & "&lang=" & NT.Lingua).GetResponse
            Dim WSR As New StreamReader(WResp.GetResponseStream, System.Text.Encoding.Default)
            Dim Risposta = Newtonsoft.Json.JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(WSR.ReadToEnd)

            WSR.Close()
            WResp.Close()
            WSR.Dispose()
            WResp.Dispose()
            WResp = Nothing

            If Risposta("error") Then
                errore.CodiceErrore = Risposta("error_code")
                errore.MessaggioErrore = Risposta("error_message")
                Return False
            Else
                Return True
            End If

        Catch ex As Exception
            errore.CodiceErrore = "E054B"
            errore.MessaggioErrore = ex.Message
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Posts the counters list as a JSON array to the sync endpoint; this endpoint signals failure
    ''' with result "KO" and the "error" and "message" keys, not with an error flag.
    ''' </summary>
    Public Function InviaContatori(Settaggi As CSettaggi, Sistema As CSistema, Contatori As List(Of Object), ByRef errore As CErrore) As Boolean

        errore.Reset()

        Try

            Net.ServicePointManager.Expect100Continue = False

            Dim WReq As HttpWebRequest = NT.CreaConnessioneHTTP("https://app.vendorsync.example/_sync/?action=counters_set&token=" & Settaggi.TokenAccount & "&db=" & Sistema.NomeSistema & "&dos=Windows&dmodel=desktop&system=" & LCase(SiglaProgramma))
            WReq.ContentType = "application/json"
            WReq.Method = "POST"
            Dim B = Text.Encoding.UTF8.GetBytes(Newtonsoft.Json.JsonConvert.SerializeObject(Contatori))
            WReq.ContentLength = B.Length
            Dim S As Stream = WReq.GetRequestStream()
            S.Write(B, 0, B.Length)
            S.Close()

            Dim WRes As HttpWebResponse = WReq.GetResponse
            Dim WSR As New StreamReader(WRes.GetResponseStream, System.Text.Encoding.Default)
            Dim Risposta = Newtonsoft.Json.JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(WSR.ReadToEnd)

            WSR.Close()
            WRes.Close()
            WSR.Dispose()
            WRes.Dispose()
            WRes = Nothing
            S.Dispose()
            S = Nothing

            ' Any result other than "KO" counts as success; a reply lacking "result" throws and is
            ' reported as E054.
            If Risposta("result") = "KO" Then
                errore.CodiceErrore = Risposta("error").ToString
                errore.MessaggioErrore = Risposta("message").ToString
                Return False
            Else
                'contatori aggiornati con successo
            End If

        Catch ex As Exception
            errore.CodiceErrore = "E054"
            errore.MessaggioErrore = ex.Message
            Return False
        End Try

        Return True

    End Function

    ''' <summary>
    ''' Opens LinkLicenza through the shell; any failure, such as a missing default handler, is
    ''' silently ignored.
    ''' </summary>
    Public Sub VaiACondizioni()

        Try
            Diagnostics.Process.Start(LinkLicenza)
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Opens LinkResetPW in the same way, again ignoring any failure.
    ''' </summary>
    Public Sub RecuperaPassword()

        Try
            Diagnostics.Process.Start(LinkResetPW)
        Catch ex As Exception

        End Try

    End Sub

    '08/06/2018
    'aggiunto lingua come parametro per consentire cambio al volo in accettazione pdf
    Public Function RecuperaTemplate(ByRef errore As CErrore, Optional Lingua As String = "") As Dictionary(Of String, Object)

        ' Lingua falls back to NT.Lingua when empty, so a caller can request another language
        ' without changing the current one; the whole reply dictionary is returned on success.
        Dim Risultato As Dictionary(Of String, Object)
        Dim R As New Dictionary(Of String, Object)

        errore.Reset()

        Try

            If Lingua = "" Then
                Lingua = NT.Lingua
            End If

            Dim WResp As HttpWebResponse = NT.CreaConnessioneHTTP("https://app.vendorsync.example/_master/?action=products_template&system=" & LCase(SiglaProgramma) & "&lang=" & Lingua).GetResponse
            Dim WSR As New StreamReader(WResp.GetResponseStream, System.Text.Encoding.Default)
            Risultato = Newtonsoft.Json.JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(WSR.ReadToEnd)

            WSR.Close()
            WResp.Close()
            WSR.Dispose()
            WResp.Dispose()
            WResp = Nothing

            If Risultato("error") Then
                errore.CodiceErrore = Risultato("error_code")
                errore.MessaggioErrore = Risultato("error_message")
                Return Nothing
            Else
                Return Risultato
            End If

        Catch ex As Exception
            errore.CodiceErrore = "E269"
            errore.MessaggioErrore = ex.Message
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Increments a counter on the server and returns its new value. It reads the body with
    ''' WebClient and decodes it as UTF-8, unlike the other calls, and reads failures from the
    ''' "code" and "message" keys.
    ''' </summary>
    Public Function RecuperaValoreContatore(Settaggi As CSettaggi, Sistema As CSistema, GGUIDContatore As String, ByRef errore As CErrore) As Dictionary(Of String, Object)

        errore.Reset()

        Try

            Dim web As New System.Net.WebClient
            Dim htm() As Byte = web.DownloadData("https://app.vendorsync.example/_sync/?action=counter_increment&token=" & Settaggi.TokenAccount & "&gguid=" & GGUIDContatore & "&db=" & Sistema.NomeSistema & "&dos=Windows&system=" & LCase(SiglaProgramma))
            Dim C = Newtonsoft.Json.JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(System.Text.Encoding.UTF8.GetString(htm))

            If C("error") Then
                errore.CodiceErrore = C("code")
                errore.MessaggioErrore = C("message")
                Return Nothing
            Else

                Dim Cont As Newtonsoft.Json.Linq.JObject = C("counter")
                ' The keys are "valore" (value formatted by DB.FormattaMascheraContatore),
                ' "numero" and "maschera". CSng keeps whole numbers exact only up to 16,777,216;
                ' for example, 16,777,217 becomes 16,777,216.
                Dim Risultato As New Dictionary(Of String, Object) From {
                    {"valore", DB.FormattaMascheraContatore(CSng(Cont("countervalue")), Cont("countermask").ToString())},
                    {"numero", CSng(Cont("countervalue"))},
                    {"maschera", Cont("countermask").ToString}
                }
                ' The server tid is turned into a Date, shifted from UTC to local time by
                ' TimeZone.CurrentTimeZone and turned back into a number, so "data" holds the
                ' local-time tid.
                Cont("tid") = NT.TidToNum(TimeZone.CurrentTimeZone.ToLocalTime(NT.NumToTid(CDbl(Cont("tid")), False)))
                Risultato.Add("data", CDbl(Cont("tid")))

                Return Risultato

            End If


        Catch ex As Exception
            ' Here the exception message itself is stored as both the code and the message, not as
            ' a fixed code.
            errore.CodiceErrore = ex.Message
            errore.MessaggioErrore = ex.Message
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Downloads all counters of one system. A "KO" result sets errore from "code" and "message"; a
    ''' successful reply without "counters" also returns Nothing but leaves errore empty, which is
    ''' how a caller can tell the two apart.
    ''' </summary>
    Public Function RecuperaContatori(Settaggi As CSettaggi, Sistema As CSistema, ByRef errore As CErrore) As Newtonsoft.Json.Linq.JArray

        errore.Reset()

        Try

            Net.ServicePointManager.Expect100Continue = False

            Dim WResp As HttpWebResponse = NT.CreaConnessioneHTTP("https://app.vendorsync.example/_sync/?action=counters_get&token=" & Settaggi.TokenAccount & "&db=" & Sistema.NomeSistema & "&dos=Windows&dmodel=desktop&system=" & LCase(SiglaProgramma)).GetResponse
            Dim WSR As New StreamReader(WResp.GetResponseStream, System.Text.Encoding.Default)
            Dim Risposta = Newtonsoft.Json.JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(WSR.ReadToEnd)

            WSR.Close()
            WResp.Close()
            WSR.Dispose()
            WResp.Dispose()
            WResp = Nothing

            If Risposta("result") = "KO" Then
                errore.CodiceErrore = Risposta("code").ToString
                errore.MessaggioErrore = Risposta("message")
                Return Nothing
            Else
                If Not Risposta.ContainsKey("counters") Then

                    Return Nothing

                Else

                    Return Risposta("counters")

                End If
            End If

        Catch ex As Exception
            errore.CodiceErrore = "E055"
            errore.MessaggioErrore = ex.Message
            Return Nothing
        End Try

    End Function


#End Region

End Class
