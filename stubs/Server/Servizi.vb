' Stand-in for the vendor's services behind the proxy (see Proxy.vb): only the actions this program
' calls, with the reply fields it reads. State is kept in data/state.json, files in data/files/<db>/,
' reports (stat, stat_error, client_message, support_request, mails, scripts published to the developer
' portal) in data/log.jsonl.
' Geocoding is not a real geocoder: an address gets a point derived from its text (the same text, the same
' point) and a position's reverse is its coordinates as text. The AI is no model: it answers from the request
' and from the rows held here.
Imports System.IO
Imports System.Text
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

Module Servizi
    Private Stato As JObject
    Private ReadOnly Blocco As New Object
    ' Users a cloud database may have (the login's quota_users, user_add's "415" and the quota answer).
    Private Const UtentiMassimi As Integer = 5

    Private Function Dati(nome As String) As String
        Return Path.Combine(CartellaDati, nome)
    End Function

    Sub Carica()
        Directory.CreateDirectory(Dati("files"))
        Stato = If(File.Exists(Dati("state.json")), JObject.Parse(File.ReadAllText(Dati("state.json"))), New JObject)
        For Each k In {"accounts", "dbs", "cloud", "paid"}
            If Stato(k) Is Nothing Then Stato(k) = New JObject
        Next
        If Stato("nextid") Is Nothing Then Stato("nextid") = 1
    End Sub

    Private Sub Salva()
        File.WriteAllText(Dati("state.json"), Stato.ToString(Formatting.None))
    End Sub

    ' The tid of the service: UTC time as the number yyyyMMddHHmmss, like the program's NT.NTID.
    Private Function Tid() As Double
        Return CDbl(DateTime.UtcNow.ToString("yyyyMMddHHmmss"))
    End Function

    Private Sub Registra(tipo As String, q As Specialized.NameValueCollection, corpo As String)
        Dim r As New JObject From {{"type", tipo}, {"time", Tid()}, {"body", corpo}}
        For Each k As String In q.AllKeys
            If k <> "token" AndAlso k <> "password" Then r(k) = q(k)
        Next
        File.AppendAllText(Dati("log.jsonl"), r.ToString(Formatting.None) & vbLf)
    End Sub

    Private Function Errore(codice As String, messaggio As String) As JObject
        Return New JObject From {{"error", True}, {"error_code", codice}, {"error_message", messaggio}, {"result", "KO"}, {"code", codice}, {"message", messaggio}}
    End Function

    Private Function Ok(Optional o As JObject = Nothing) As JObject
        If o Is Nothing Then o = New JObject
        o("error") = False : o("result") = "OK" : o("code") = "" : o("message") = ""
        Return o
    End Function

    Function Gestisci(metodo As String, url As Uri, corpo As Byte(), ByRef stato As Integer, ByRef tipo As String) As Byte()
        Dim q = Web.HttpUtility.ParseQueryString(url.Query)
        Dim testo As String = Encoding.UTF8.GetString(corpo)
        Dim p As String = url.AbsolutePath
        Dim r As JToken
        SyncLock Blocco
            If p.StartsWith("/_sync") AndAlso q("action") = "file_download" Then
                Dim f As String = Path.Combine(Dati("files"), q("db"), q("gguid").Replace("*", "") & If(q("thumb") = "1", ".thumb", ""))
                If File.Exists(f) Then tipo = "application/octet-stream" : Return File.ReadAllBytes(f)
                stato = 404 : Return New Byte() {}
            ElseIf p.StartsWith("/_temp/") Or p.StartsWith("/templates/") Then
                Dim f As String = Path.Combine(If(p.StartsWith("/_temp/"), Dati("temp"), Path.Combine(Cartella, "templates")), Path.GetFileName(p))
                If File.Exists(f) Then tipo = "application/octet-stream" : Return File.ReadAllBytes(f)
                stato = 404 : Return New Byte() {}
            ElseIf p.StartsWith("/_master/embed") Then
                tipo = "text/html; charset=utf-8"
                Return Encoding.UTF8.GetBytes("<html><body><p>Store stand-in: no add-ons can be bought here.</p></body></html>")
            ElseIf p.StartsWith("/_sync") Then
                r = Sync(q("action"), q, testo, corpo)
            ElseIf p.StartsWith("/_master") Then
                r = Master(q("action"), q, testo, url)
            ElseIf p.StartsWith("/_databases") Then
                r = New JArray
            ElseIf p.StartsWith("/developer/uploadscript") Then
                ' The developer portal keeps what is published; it is read back with action=log&type=uploadscript.
                Registra("uploadscript", q, testo)
                r = Ok()
            Else
                r = AI(p, testo)
            End If
            If r("error_code") IsNot Nothing AndAlso r("error_code").ToString = "refused" Then stato = 403
        End SyncLock
        Return Encoding.UTF8.GetBytes(r.ToString(Formatting.None))
    End Function

    Private Function Account(q As Specialized.NameValueCollection) As JObject
        If q("token") IsNot Nothing Then
            For Each a As JProperty In Stato("accounts")
                If a.Value("token").ToString = q("token") Then Return a.Value
            Next
        ElseIf q("email") IsNot Nothing Then
            Dim a As JObject = Stato("accounts")(q("email").ToLower)
            If a IsNot Nothing AndAlso BCrypt.Net.BCrypt.Verify(If(q("password"), ""), a("hash").ToString) Then Return a
        End If
        Return Nothing
    End Function

    Private Function DatiDb(d As JObject, a As JObject) As JObject
        Return New JObject From {{"name", d("name")}, {"seed", d("seed")}, {"label", d("label")}, {"admin", d("owner").ToString = a("email").ToString},
            {"deleted", d("deleted")}, {"price_per_user", False}, {"quota_users", UtentiMassimi}, {"size", d("size")}, {"scadenza_tid", d("scadenza_tid")},
            {"owner", New JObject From {{"id", Stato("accounts")(d("owner").ToString)("id")}, {"email", d("owner")}}}}
    End Function

    Private Function NuovoDb(a As JObject, etichetta As String, seme As String, taglio As String) As JObject
        Dim n As Integer = Stato("nextid") : Stato("nextid") = n + 1
        Dim d As New JObject From {{"name", "db" & n}, {"label", etichetta}, {"seed", seme}, {"size", taglio}, {"owner", a("email")},
            {"deleted", False}, {"scadenza_tid", CDbl(DateTime.UtcNow.AddYears(1).ToString("yyyyMMddHHmmss"))}, {"members", New JArray}}
        Stato("dbs")(d("name").ToString) = d
        Salva()
        Return New JObject From {{"db", DatiDb(d, a)}, {"owner", New JObject From {{"id", a("id")}, {"email", a("email")}}}}
    End Function

    ' The price lists FVendita shows (prices only; nothing here can be bought): prices, empty discounts, empty feature lists.
    Private Function Prezzi(Voci As String, Sconti As String, Caratteristiche As String) As JObject
        Dim o As New JObject
        For Each v In Voci.Split(","c) : o(v) = 10 : Next
        For Each v In Sconti.Split(","c).Where(Function(x) x <> "") : o(v) = "" : Next
        For Each v In Caratteristiche.Split(","c).Where(Function(x) x <> "") : o(v) = New JArray : Next
        Return o
    End Function

    Private Function Master(azione As String, q As Specialized.NameValueCollection, testo As String, url As Uri) As JObject
        Dim b As JObject = If(testo.TrimStart.StartsWith("{"), JObject.Parse(testo), New JObject)
        Dim email As String = If(b("email"), "").ToString.ToLower
        Select Case azione
            Case "user_signup_precheck"
                Return If(Stato("accounts")(email) Is Nothing, Ok(), Errore("user_duplicate", "The account exists."))
            Case "user_signup"
                If Stato("accounts")(email) IsNot Nothing Then Return Errore("user_duplicate", "The account exists.")
                Dim n As Integer = Stato("nextid") : Stato("nextid") = n + 1
                Dim codice As String = New Random().Next(100000, 999999).ToString
                Stato("accounts")(email) = New JObject From {{"id", n}, {"email", email}, {"hash", b("password")}, {"token", Guid.NewGuid.ToString("N")},
                    {"confirmed", b("no_email_confirmation") IsNot Nothing}, {"code", codice}, {"privacy_flags", b("privacy_flags")}}
                Salva()
                Registra("mail", q, "Confirmation code for " & email & ": " & codice)
                Return Ok()
            Case "user_signup_confirm"
                Dim a As JObject = Stato("accounts")(email)
                If a Is Nothing OrElse a("code").ToString <> If(b("code"), "").ToString Then Return Errore("wrong_code", "Wrong confirmation code.")
                a("confirmed") = True : Salva()
                Return Ok()
            Case "user_signup_resend_confirmation"
                If Stato("accounts")(email) Is Nothing Then Return Errore("user_not_found", "No such account.")
                Registra("mail", q, "Confirmation code for " & email & ": " & Stato("accounts")(email)("code").ToString)
                Return Ok()
            Case "stat", "stat_error", "client_message", "support_request", "send_support_email", "email_send"
                Registra(azione, q, testo)
                Dim o As JObject = Ok()
                If azione = "client_message" Then o("message") = Nothing
                If azione.StartsWith("s") AndAlso azione.Contains("support") Then o("url") = "https://app.service.example/_master/?action=log&type=" & azione
                Return o
            Case "log"
                ' Test-only reading of the stored reports: action=log[&type=stat_error]
                Dim l As New JArray
                If File.Exists(Dati("log.jsonl")) Then
                    For Each riga In File.ReadAllLines(Dati("log.jsonl"))
                        Dim o = JObject.Parse(riga)
                        If q("type") Is Nothing OrElse o("type").ToString = q("type") Then l.Add(o)
                    Next
                End If
                Return Ok(New JObject From {{"log", l}})
            Case "products_template"
                Dim prodotti As New JArray
                For Each f In Directory.GetFiles(Path.Combine(Cartella, "templates"), "*.zenrerex")
                    Dim nome As String = Path.GetFileNameWithoutExtension(f)
                    prodotti.Add(New JObject From {{"code", nome}, {"name", nome}, {"subtitle", ""}, {"short_description", ""}, {"client_description", ""}, {"cover_image", ""},
                        {"seed", nome.ToUpper}, {"color", "#FFFFFF"}, {"group", 1}, {"sync_json", "https://app.packages.example/templates/" & Path.GetFileName(f)}, {"shop_url", ""}, {"author", "stand-in"}})
                Next
                Return Ok(New JObject From {{"groups", New JArray(New JObject From {{"id", 1}, {"name", "Templates"}, {"description", ""}, {"color", "#FFFFFF"}, {"cover_image", ""}})}, {"products", prodotti}})
            Case "product_template_details"
                Return Ok(New JObject From {{"product", New JObject From {{"seed", If(q("seed"), "")}, {"price_currency_symbol", "€"}, {"price_per_user", False},
                    {"prices", Prezzi("standard,pro,upg_standard_pro", "discount_standard,discount_pro", "")}, {"prices_cloud", Prezzi("cloud_s,cloud_m,cloud_l,upg_standard_cloud_s,upg_standard_cloud_m,upg_standard_cloud_l,upg_pro_cloud_s,upg_pro_cloud_m,upg_pro_cloud_l",
                        "discount_cloud_s,discount_cloud_m,discount_cloud_l", "features_cloud_s,features_cloud_m,features_cloud_l")}, {"prices_users", Prezzi("user_1,user_3,user_5", "", "features_user_1,features_user_3,features_user_5")}, {"zero_expire", 0}}}})
            Case "package_key"
                Return Errore("refused", "Licences are not issued by the stand-in.")
            Case "geocoding"
                ' The free edition (f=1) gets the service's limit. Otherwise not a real geocoder: an address gets a point
                ' derived from an MD5 of its text, a position ("latlng") gets its coordinates as the text.
                If q("f") = "1" Then Return Errore("limit", "Geocoding is not in the free edition.")
                Dim luoghi As New JArray
                If b("latlng") IsNot Nothing Then
                    Dim ll() As String = b("latlng").ToString.Split(","c)
                    luoghi.Add(New JObject From {{"formatted", b("latlng")}, {"location", New JObject From {{"lat", Val(ll(0))}, {"lng", Val(ll(1))}}}})
                ElseIf If(b("address"), "").ToString.Trim <> "" Then
                    Dim h() As Byte = Security.Cryptography.MD5.Create.ComputeHash(Encoding.UTF8.GetBytes(b("address").ToString.Trim.ToLower))
                    luoghi.Add(New JObject From {{"formatted", b("address").ToString.Trim}, {"location", New JObject From {
                        {"lat", Math.Round(BitConverter.ToUInt32(h, 0) / UInteger.MaxValue * 180 - 90, 6)}, {"lng", Math.Round(BitConverter.ToUInt32(h, 4) / UInteger.MaxValue * 360 - 180, 6)}}}})
                End If
                Return Ok(New JObject From {{"geocoding", luoghi}})
        End Select
        Dim acc As JObject = Account(q)
        If acc Is Nothing Then Return Errore("not_logged", "Unknown account or wrong password.")
        Dim db As JObject = If(q("db") Is Nothing, Nothing, Stato("dbs")(q("db")))
        Select Case azione
            Case "user_login"
                Dim elenco As New JArray
                For Each d As JProperty In Stato("dbs")
                    If d.Value("owner").ToString = acc("email").ToString OrElse d.Value("members").Any(Function(m) m.ToString = acc("email").ToString) Then elenco.Add(DatiDb(d.Value, acc))
                Next
                Return Ok(New JObject From {{"user", New JObject From {{"su", 0}, {"white_label", False}, {"custom_data", "{}"}, {"email", acc("email")}, {"id", acc("id")},
                    {"token", acc("token")}, {"password", acc("hash")}, {"assistenza_minuti", 0}}}, {"db", elenco}})
            Case "db_create"
                Return Ok(NuovoDb(acc, If(b("label"), "").ToString, "", "s"))
            Case "db_create_cloud_zero"
                Return Ok(NuovoDb(acc, If(b("options")?("dblabel"), "").ToString, If(b("seed"), "").ToString, "0"))
            Case "db_check_label"
                Dim doppio As Boolean = Stato("dbs").Values.Any(Function(d) d("owner").ToString = acc("email").ToString AndAlso d("label").ToString = q("label") AndAlso Not CBool(d("deleted")))
                Return If(doppio, New JObject From {{"error", True}, {"label_duplicate", True}, {"error_message", "The label exists."}}, Ok(New JObject From {{"label_duplicate", False}}))
            Case "db_rename", "db_delete_flag"
                If db Is Nothing OrElse db("owner").ToString <> acc("email").ToString Then Return Errore("not_owner", "Not your database.")
                If azione = "db_rename" Then db("label") = q("label") Else db("deleted") = True
                Salva()
                Return Ok()
            Case "user_resend_invitation"
                Dim ospite = If(db Is Nothing, Nothing, Stato("cloud")(db("name").ToString)?("users").FirstOrDefault(Function(u) u("username").ToString = If(q("email"), "").ToLower))
                If ospite Is Nothing Then Return Errore("user_not_found", "No such user in this database.")
                Invito(q, db, ospite("username").ToString)
                Return Ok()
            Case "mynios_package_list"
                ' The stand-in's packages: the template files, and what a test marked with action=test_mark_paid.
                ' Nothing is paid unless marked.
                Dim pagati As JArray = If(Stato("paid")(acc("email").ToString), New JArray)
                Dim l As New JArray
                For Each pk As JObject In pagati
                    l.Add(New JObject From {{"gguid", pk("gguid")}, {"tid", pk("tid")}, {"type", pk("type")}, {"used", pk("used")}, {"paid", 1},
                        {"url", "https://app.packages.example/_master/?action=package_key&gguid=" & pk("gguid").ToString}, {"name", pk("name")}, {"seed", ""}, {"released", 1}, {"system", "zenrerex"}, {"product_code", pk("gguid")}})
                Next
                For Each f In Directory.GetFiles(Path.Combine(Cartella, "templates"), "*.zenrerex")
                    l.Add(New JObject From {{"gguid", Path.GetFileNameWithoutExtension(f)}, {"tid", 0}, {"type", 1}, {"used", 0}, {"paid", 0},
                        {"url", "https://app.packages.example/templates/" & Path.GetFileName(f)}, {"name", Path.GetFileNameWithoutExtension(f)}, {"seed", Path.GetFileNameWithoutExtension(f).ToUpper}, {"released", 1}, {"system", "zenrerex"}, {"product_code", Path.GetFileNameWithoutExtension(f)}})
                Next
                Return Ok(New JObject From {{"packages", l}})
            Case "test_mark_paid"
                ' Test-only: marks a package paid for this account (type as in mynios_package_list).
                If Stato("paid")(acc("email").ToString) Is Nothing Then Stato("paid")(acc("email").ToString) = New JArray
                CType(Stato("paid")(acc("email").ToString), JArray).Add(New JObject From {{"gguid", q("gguid")}, {"type", CInt(If(q("type"), "1"))}, {"name", If(q("name"), q("gguid"))}, {"tid", Tid()}, {"used", 0}})
                Salva()
                Return Ok()
            Case "mynios_package_use"
                Dim pk = If(Stato("paid")(acc("email").ToString), New JArray).FirstOrDefault(Function(x) x("gguid").ToString = q("gguid"))
                If pk Is Nothing Then Return Errore("not_paid", "This package is not paid.")
                pk("used") = 1 : Salva()
                Return Ok()
            Case "email_send_log"
                Return Ok(New JObject From {{"log", New JArray}})
            Case "email_send_log_details"
                Return Ok(New JObject From {{"events", New JArray}})
        End Select
        Return Errore("unknown_action", "The stand-in has no action " & azione & ".")
    End Function

    Private Function Sync(azione As String, q As Specialized.NameValueCollection, testo As String, corpo As Byte()) As JObject
        Dim acc As JObject = Account(q)
        If acc Is Nothing Then Return Errore("not_logged", "Unknown token.")
        Dim d As JObject = Stato("dbs")(If(q("db"), ""))
        If d Is Nothing OrElse CBool(d("deleted")) OrElse (d("owner").ToString <> acc("email").ToString AndAlso Not d("members").Any(Function(m) m.ToString = acc("email").ToString)) Then Return Errore("404", "No such cloud database for this account.")
        Dim c As JObject = Stato("cloud")(d("name").ToString)
        If c Is Nothing Then
            Dim prop As JObject = Stato("accounts")(d("owner").ToString), ora As Double = Tid()
            c = New JObject From {{"rows", New JObject}, {"users", New JArray}, {"counters", New JObject}, {"history", New JArray}, {"log", New JArray}}
            ' A new cloud database starts with the user categories a new local one gets (CDati.CreaCategorie: 32 fixed
            ' gguids, the first four named, one bit each from the second), its owner in the administrators' category (bit 1).
            Dim categorie As New JObject
            For i As Integer = 0 To 31
                Dim g As String = "00000000-0000-0000-0000-" & i.ToString("000000000000")
                Dim v As New JObject From {{"gguid", g}, {"tid", ora}, {"eli", 0}, {"arc", 0}, {"ut", prop("email")}, {"uta", ""}, {"exp", ""}, {"gguidp", ""}, {"ind", i + 1},
                    {"categoryname", If(i < 4, {"(nothing)", "(admin)", "(default user)", "(guest)"}(i), "")}, {"bitwiseindex", If(i = 0, 0L, CLng(2 ^ (i - 1)))},
                    {"tap", ""}, {"dsp", ""}, {"dsc", ""}, {"dsq1", 0}, {"dsq2", 0}, {"utc", prop("email")}, {"tidc", ora}}
                categorie(g) = New JObject From {{"tablename", "so_categories"}, {"gguid", g}, {"tid", ora}, {"client", 0}, {"command", "insert"}, {"cvalues", v.ToString(Formatting.None)},
                    {"ut", prop("email")}, {"uta", ""}, {"arc", 0}, {"tid_server", ora}}
            Next
            c("rows")("so_categories") = categorie
            c("users").Value(Of JArray).Add(New JObject From {{"gguid", Guid.NewGuid.ToString}, {"username", prop("email")}, {"id", prop("id")}, {"admin", 1}, {"categories", 1}, {"eli", 0},
                {"password_hash", prop("hash")}, {"param", "{""is_admin"":1,""is_user"":1}"}})
            Stato("cloud")(d("name").ToString) = c
        End If
        If c("log") Is Nothing Then c("log") = New JArray
        ' The table and field definitions held (so_tables rows by table name, so_fields rows by "table|field").
        For Each k In {"tables", "fields"}
            If c(k) Is Nothing Then c(k) = New JObject
        Next
        Select Case azione
            Case "sync_all"
                Dim b As JObject = JObject.Parse(If(testo = "", "{}", testo))
                ' Each request is kept for the cloud log's synchronisations (sync_request_log), newest first.
                Dim arrivo As DateTime = DateTime.UtcNow
                Dim voce As New JObject From {{"tid_server", Tid()}, {"tid_sync_received", Val(q("tid_sync"))}, {"tid_sync_sent", Tid()}, {"user_email", acc("email")}, {"user_id", acc("id")},
                    {"ip", "127.0.0.1"}, {"dos", q("dos")}, {"dmodel", q("dmodel")}, {"partial_from", If(q("partial_from"), "")}, {"sync_box_in_count", If(b("sync_box"), New JArray).Count},
                    {"sync_box_out_count", 0}, {"time_in", arrivo.ToString("HH:mm:ss.fff")}, {"time_out", ""}, {"time_total", ""}, {"error", ""}}
                c("log").Value(Of JArray).Insert(0, voce)
                Dim Chiudi = Sub()
                                 voce("time_out") = DateTime.UtcNow.ToString("HH:mm:ss.fff")
                                 voce("time_total") = CLng((DateTime.UtcNow - arrivo).TotalMilliseconds) & " ms"
                                 Salva()
                             End Sub
                If q("partial_send") Is Nothing Then
                    ' Receive: the rows changed since tid_sync, in blocks of "partial" from "partial_from"; the table and
                    ' field definitions changed since tid_sync; the users when asked for and on the database's first sync (tid 0).
                    Dim tidSync As Double = Val(q("tid_sync"))
                    Dim cambi = c("rows").Values(Of JProperty).SelectMany(Function(t) t.Value.Values(Of JProperty)).Select(Function(x) CType(x.Value, JObject)) _
                        .Where(Function(x) CDbl(x("tid_server")) >= tidSync).OrderBy(Function(x) CDbl(x("tid_server"))).ToList
                    Dim da As Integer = CInt(Val(q("partial_from"))), quanti As Integer = If(Val(q("partial")) > 0, CInt(Val(q("partial"))), cambi.Count)
                    voce("sync_box_out_count") = cambi.Skip(da).Take(quanti).Count
                    Chiudi()
                    Dim definizioni = Function(k As String) New JArray(c(k).Values(Of JProperty).Select(Function(x) x.Value).Where(Function(x) CDbl(x("tid_server")) >= tidSync))
                    Return Ok(New JObject From {{"tid_server", voce("tid_sync_sent")}, {"total", cambi.Count}, {"sync_box", New JArray(cambi.Skip(da).Take(quanti))},
                        {"tables", definizioni("tables")}, {"fields", definizioni("fields")}, {"users", If(q("users") = "1" OrElse tidSync = 0, c("users"), New JArray)}})
                End If
                ' Send: a table deleted takes its definition, fields and rows away, a field deleted its definition; each
                ' definition sent replaces the one of its table or field; each sync_box item replaces the server's row
                ' (insert) or marks it deleted.
                Dim ora As Double = Tid()
                For Each it As JObject In If(b("del_tables"), New JArray)
                    Dim t As String = it("tablename").ToString
                    c("tables").Value(Of JObject).Remove(t) : c("rows").Value(Of JObject).Remove(t)
                    c("fields").Value(Of JObject).Properties.Where(Function(x) x.Name.StartsWith(t & "|")).ToList.ForEach(Sub(x) x.Remove())
                Next
                For Each it As JObject In If(b("del_fields"), New JArray)
                    c("fields").Value(Of JObject).Remove(it("tablename").ToString & "|" & it("fieldname").ToString)
                Next
                For Each k In {"tables", "fields"}
                    For Each it As JObject In If(b(k), New JArray)
                        it("tid_server") = ora
                        c(k)(it("tablename").ToString & If(k = "fields", "|" & it("fieldname").ToString, "")) = it
                        c("history").Value(Of JArray).Add(New JObject From {{"tid_server", ora}, {"user_email", acc("email")}, {"user_id", acc("id")}, {"ip", "127.0.0.1"},
                            {"dos", q("dos")}, {"dmodel", q("dmodel")}, {"cvalues", it.ToString(Formatting.None)}, {"command", "insert"}, {"tablename", "so_" & k}, {"gguid", it("gguid")}})
                    Next
                Next
                For Each it As JObject In If(b("sync_box"), New JArray)
                    Dim t As String = it("tablename").ToString
                    If c("rows")(t) Is Nothing Then c("rows")(t) = New JObject
                    it("tid_server") = ora
                    c("rows")(t)(it("gguid").ToString) = it
                    c("history").Value(Of JArray).Add(New JObject From {{"tid_server", ora}, {"user_email", acc("email")}, {"user_id", acc("id")}, {"ip", "127.0.0.1"},
                        {"dos", q("dos")}, {"dmodel", q("dmodel")}, {"cvalues", it("cvalues")}, {"command", it("command")}, {"tablename", t}, {"gguid", it("gguid")}})
                Next
                voce("tid_sync_sent") = ora
                Chiudi()
                Return Ok(New JObject From {{"tid_server", ora}})
            Case "quota"
                ' Usage counted from what is held: live rows of each user table, megabytes of the rows' values and the stored
                ' files, users. Limits: 100000 rows a table, 100 MB (size "0") or 1000 MB.
                Dim cartella As String = Path.Combine(Dati("files"), d("name").ToString)
                Dim byte_ As Long = c("rows").Values(Of JProperty).SelectMany(Function(t) t.Value.Values(Of JProperty)).Sum(Function(x) CLng(If(x.Value("cvalues"), "").ToString.Length)) +
                    If(Directory.Exists(cartella), Directory.GetFiles(cartella).Sum(Function(f) New FileInfo(f).Length), 0)
                Return Ok(New JObject From {{"quota_tables", New JArray(Tabelle(c).Select(Function(t) New JObject From {{"lgroup", t}, {"limit", 100000}, {"usage", Righe(c, t).Count}}))},
                    {"quota_mbytes", New JObject From {{"limit", If(d("size").ToString = "0", 100, 1000)}, {"usage", Math.Round(byte_ / 1048576, 2)}}},
                    {"quota_users", New JObject From {{"limit", UtentiMassimi}, {"usage", c("users").Count}}}})
            Case "user_add"
                ' The invited user: an account of its own (made with a password sent in the invitation when it has none),
                ' one of the database's users and members. The answer is what CEditorUtenti reads: gguid, tid_sync, user_grant.
                Dim b As JObject = JObject.Parse(testo)
                Dim email As String = b("username").ToString.ToLower
                If c("users").Any(Function(x) x("username").ToString.ToLower = email) Then Return Errore("user_duplicate", "The user is already in this database.")
                If c("users").Count >= UtentiMassimi Then Return Errore("415", "User limit reached.")
                Dim ospite As JObject = Stato("accounts")(email)
                If ospite Is Nothing Then
                    Dim n As Integer = Stato("nextid") : Stato("nextid") = n + 1
                    Dim parola As String = Guid.NewGuid.ToString("N").Substring(0, 10)
                    ospite = New JObject From {{"id", n}, {"email", email}, {"hash", BCrypt.Net.BCrypt.HashPassword(parola)}, {"token", Guid.NewGuid.ToString("N")}, {"confirmed", True}, {"code", ""}, {"invitation", parola}}
                    Stato("accounts")(email) = ospite
                End If
                Dim u As New JObject From {{"gguid", Guid.NewGuid.ToString}, {"username", email}, {"id", ospite("id")}, {"admin", 0}, {"categories", b("categories")}, {"eli", 0},
                    {"password_hash", ospite("hash")}, {"param", If(b("param"), New JObject).ToString(Formatting.None)}}
                c("users").Value(Of JArray).Add(u)
                If Not d("members").Any(Function(m) m.ToString = email) Then d("members").Value(Of JArray).Add(email)
                Invito(q, d, email)
                Salva()
                Return Ok(New JObject From {{"gguid", u("gguid")}, {"tid_sync", Tid()}, {"user_grant", New JObject From {{"email", email}, {"password", ospite("hash")}, {"id", ospite("id")}}}})
            Case "user_remove"
                Dim g As String = JObject.Parse(testo)("gguid").ToString
                Dim u = c("users").FirstOrDefault(Function(x) x("gguid").ToString = g)
                If u IsNot Nothing Then u.Remove() : d("members").Value(Of JArray).Where(Function(m) m.ToString = u("username").ToString.ToLower).ToList.ForEach(Sub(m) m.Remove())
                Salva()
                Return Ok()
            Case "counters_set"
                For Each k As JObject In JArray.Parse(testo)
                    c("counters")(k("gguid").ToString) = k
                Next
                Salva()
                Return Ok()
            Case "counters_get"
                Return Ok(New JObject From {{"counters", New JArray(c("counters").Values)}})
            Case "counter_increment"
                Dim k As JObject = c("counters")(q("gguid"))
                If k Is Nothing Then k = New JObject From {{"gguid", q("gguid")}, {"countervalue", 0}, {"countermask", ""}, {"counterlabel", ""}} : c("counters")(q("gguid")) = k
                k("countervalue") = CDbl(k("countervalue")) + 1 : k("tid") = Tid()
                Salva()
                Return Ok(New JObject From {{"counter", k}})
            Case "file_upload"
                ' A file of a file, image or signature field, sent by the sync: kept under its gguid for file_download.
                Directory.CreateDirectory(Path.Combine(Dati("files"), d("name").ToString))
                File.WriteAllBytes(Path.Combine(Dati("files"), d("name").ToString, Path.GetFileName(q("gguid"))), corpo)
                Return Ok()
            Case "file_upload_temp"
                Directory.CreateDirectory(Dati("temp"))
                Dim nome As String = Guid.NewGuid.ToString("N") & "_" & Path.GetFileName(If(q("filename"), "file"))
                File.WriteAllBytes(Path.Combine(Dati("temp"), nome), corpo)
                Return Ok(New JObject From {{"url", "https://app.sync-service.example/_temp/" & nome}})
            Case "sync_box_history"
                Dim h = c("history").Where(Function(x) (q("tablename") Is Nothing OrElse x("tablename").ToString = q("tablename")) AndAlso
                    (q("gguid") Is Nothing OrElse x("gguid").ToString = q("gguid")))
                Return Ok(New JObject From {{"history", New JArray(h)}})
            Case "sync_permission_history"
                ' The permissions received: the rows of the tables that carry them, newest first, each permission -1 when absent.
                Dim permessi As New JArray
                For Each h As JObject In c("history").Reverse.Where(Function(x) {"so_tables", "so_fields", "so_forms", "so_prints", "so_scriptslua", "so_schemesmo"}.Contains(x("tablename").ToString) AndAlso x("cvalues") IsNot Nothing)
                    Dim v As JObject = JObject.Parse(h("cvalues").ToString)
                    Dim p As New JObject From {{"tid_server", h("tid_server")}, {"tid", v("tid")}, {"user_email", h("user_email")}, {"user_id", h("user_id")}, {"ip", h("ip")}, {"dos", h("dos")},
                        {"dmodel", h("dmodel")}, {"tablename", h("tablename")}, {"obj_tablename", If(v("tablename"), "")},
                        {"obj_name", If({"fieldname", "scriptname", "printname", "schemename", "formlabel", "tablelabel"}.Select(Function(k) v(k)).FirstOrDefault(Function(x) x IsNot Nothing), "")}}
                    For Each k In {"displayable", "editable", "eliminable", "syncyes", "syncsel", "scriptenable"}
                        p(k) = If(v(k), -1)
                    Next
                    permessi.Add(p)
                Next
                Return Ok(New JObject From {{"history", New JArray(permessi.Take(CInt(If(q("limit"), "2000"))))}})
            Case "geo_track_query"
                Return Ok(New JObject From {{"history", New JArray}, {"data", New JArray}})
            Case "sync_request_log"
                Return Ok(New JObject From {{"log", New JArray(c("log").Take(CInt(If(q("limit"), "2000"))))}})
        End Select
        Return Errore("unknown_action", "The stand-in has no action " & azione & ".")
    End Function

    ' The live rows (command insert, eli 0) held for a table of a cloud database, as the values the program sent.
    Private Function Righe(c As JObject, tabella As String) As IEnumerable(Of JObject)
        Return If(c("rows")(tabella), New JObject).Values(Of JProperty).Select(Function(x) x.Value).Where(Function(x) x("command").ToString = "insert") _
            .Select(Function(x) JObject.Parse(x("cvalues").ToString)).Where(Function(v) Val(If(v("eli"), 0).ToString) = 0)
    End Function

    ' The user tables (not so_, lo_) a cloud database has rows of here.
    Private Function Tabelle(c As JObject) As IEnumerable(Of String)
        Return CType(c("rows"), JObject).Properties.Select(Function(t) t.Name).Where(Function(t) Not t.StartsWith("so_") AndAlso Not t.StartsWith("lo_"))
    End Function

    ' The invitation to a cloud database, kept as a mail in the log; a new account's password goes with it.
    Private Sub Invito(q As Specialized.NameValueCollection, d As JObject, email As String)
        Dim parola As String = If(Stato("accounts")(email)("invitation"), "").ToString
        Registra("mail", q, "Invitation for " & email & " to the database " & d("label").ToString & If(parola = "", "", ", password: " & parola))
    End Sub

    ' The AI's SQL service: the query is all live rows of the database's table that the question names (the
    ' longest name that is a word of it), the records are the rows held for it; a question naming none gets data.error.
    Private Function RispostaSQL(b As JObject, domanda As String) As JObject
        Dim d As JObject = Stato("dbs")(If(b("dbname"), "").ToString)
        Dim c As JObject = If(d Is Nothing, Nothing, Stato("cloud")(d("name").ToString))
        Dim nomi As List(Of String) = If(c Is Nothing, New List(Of String), Tabelle(c).ToList)
        Dim nome As String = nomi.OrderByDescending(Function(t) t.Length).FirstOrDefault(Function(t) RegularExpressions.Regex.IsMatch(domanda, "\b" & RegularExpressions.Regex.Escape(t) & "\b", RegularExpressions.RegexOptions.IgnoreCase))
        Dim dati As New JObject From {{"error", nome Is Nothing}, {"error_message", ""}, {"records", New JArray(If(nome Is Nothing, New JObject() {}, Righe(c, nome).ToArray))}}
        If nome Is Nothing Then dati("error_message") = "The question names no table of this database (" & If(nomi.Count = 0, "it has none here", String.Join(", ", nomi)) & ")."
        Return New JObject From {{"query", If(nome Is Nothing, "", "SELECT * FROM " & nome & " WHERE eli=0")}, {"result", New JObject From {{"result", "OK"}, {"error_message", ""}, {"data", dati}}}}
    End Function

    ' The AI and help-desk stand-in: no model here; it answers from the request's own data.
    Private Function AI(p As String, testo As String) As JObject
        Dim b As JObject = If(testo.TrimStart.StartsWith("{"), JObject.Parse(testo), New JObject)
        Dim domanda As String = If(If(b("prompt"), b("question"))?.ToString, "")
        Dim risposta As String = "AI stand-in (no model on this machine): you asked """ & domanda & """" &
            If(b("dbname") IsNot Nothing, " about the database " & b("dbname").ToString, "") & "."
        Select Case p.TrimEnd("/"c)
            Case "/prompt"
                If If(b("typeservice"), "").ToString = "SQL" Then
                    Return New JObject From {{"result", "OK"}, {"typeresponse", "sql"}, {"body", RispostaSQL(b, domanda)}, {"prompt", domanda}, {"token", If(b("token"), "")}}
                End If
                Return New JObject From {{"result", "OK"}, {"typeresponse", "general"}, {"body", risposta}, {"prompt", domanda}, {"token", If(b("token"), "")}}
            Case "/guide_ai"
                Return New JObject From {{"result", "OK"}, {"response", New JObject From {{"completeresponse", "<p>" & Web.HttpUtility.HtmlEncode(risposta) & "</p>"}}}}
            Case "/guide_user"
                Return New JObject From {{"result", "OK"}, {"guide", New JArray}, {"faq", New JArray}, {"video", New JArray}}
            Case "/search_client"
                Return New JObject From {{"result", "OK"}, {"response", "<p>" & Web.HttpUtility.HtmlEncode(risposta) & "</p>"}}
        End Select
        Return Errore("unknown_path", "The stand-in does not serve " & p & ".")
    End Function
End Module
