' Shows HTML in a WebView2 control, taken from a URL, a given HTML string, a database field or a
' Lua script's output, chosen in that order by Aggiorna. All HTML except a URL is first rewritten
' by PreparaHtml. It fills quoted JSON field references with column values, turns img tags
' carrying a field JSON into local PNG files, and replaces each remaining link with a random https
' URL stored in LinkPagina. WebView_NavigationStarting matches clicked URLs against that list and
' passes the link's JSON to FM instead of navigating. InizializzaWeb must run first, because
' Aggiorna and the handlers need CoreWebView2.
Imports System.Text.RegularExpressions
Imports DevExpress.XtraEditors
Imports Microsoft.Web.WebView2.Core
Imports Newtonsoft.Json.Linq

Friend Class CBoxWebView
    ''' <summary>
    ''' Aggiorna uses the first source that is set: linkhtml, then corpohtml, then nometabellahtml
    ''' with gguidrecord and nomecampo, then scriptwebview.
    ''' </summary>
    Public linkhtml As String = ""
    Public corpohtml As String = ""
    Public nomecampo As String = ""
    ''' <summary>
    ''' Either a plain gguid, or a "|"-separated list whose "gguid!userid" entries are picked per
    ''' user by RecuperaHtml.
    ''' </summary>
    Public gguidrecord As String = ""
    Public nometabellahtml As String = ""
    Public scriptwebview As String = ""
    ''' <summary>
    ''' Key under which the Lua script leaves its HTML in NT.Sistema.ParametriLUA.
    ''' </summary>
    Public GGUIDModulo As String = ""
    ''' <summary>
    ''' Random per instance, so each control writes and later deletes its own HTML file.
    ''' </summary>
    Public GGUIDControllo As String = Guid.NewGuid().ToString()
    Public Form As DevExpress.XtraEditors.XtraForm = Nothing
    ''' <summary>
    ''' Rebuilt by every PreparaHtml call, so only the links of the last prepared page are
    ''' intercepted.
    ''' </summary>
    Private LinkPagina As System.Collections.Generic.List(Of LinkEstratto)

    Private Class LinkEstratto
        Public Property Href As String
        Public Property Testo As String
        Public Property TagCompleto As String
        Public Property Json As JObject = Nothing
        Public Property LinkFake As String
    End Class

    ''' <summary>
    ''' Builds webview\&lt;NomeSistema&gt; under the program path, which holds both the temporary
    ''' HTML files and the cached PNG images.
    ''' </summary>
    Private Sub CreaCartelleWeb()

        If Not System.IO.Directory.Exists(NT.PercorsoProgramma & "webview") Then System.IO.Directory.CreateDirectory(NT.PercorsoProgramma & "webview")
        If Not System.IO.Directory.Exists(NT.PercorsoProgramma & "webview\" & NT.Sistema.NomeSistema) Then System.IO.Directory.CreateDirectory(NT.PercorsoProgramma & "webview\" & NT.Sistema.NomeSistema)



    End Sub

    ''' <summary>
    ''' Doubles single quotes for a SQL string literal, e.g. O'Neil becomes O''Neil.
    ''' </summary>
    Private Function ValoreSql(valore As String) As String
        Return Replace(valore, "'", "''")
    End Function

    ''' <summary>
    ''' Brackets an identifier and doubles any "]", e.g. a]b becomes [a]]b].
    ''' </summary>
    Private Function NomeSql(nome As String) As String
        Return "[" & Replace(nome, "]", "]]") & "]"
    End Function


    ''' <summary>
    ''' Any exception is shown through FM when it is set, otherwise through NT.CBOX. Before
    ''' InizializzaWeb completes, CoreWebView2 is Nothing and the URL branch fails into that
    ''' handler.
    ''' </summary>
    Public Sub Aggiorna()
        Try
            If linkhtml <> "" Then
                WebView21.CoreWebView2.Navigate(linkhtml)
            ElseIf corpohtml <> "" Then
                WebView21.NavigateToString(PreparaHtml(corpohtml))
            ElseIf nometabellahtml <> "" And gguidrecord <> "" And nomecampo <> "" Then
                Dim ST As String = RecuperaHtml()
                If ST <> "" Then
                    CreaCartelleWeb()
                    ' The file name is the same on every refresh, so each refresh overwrites the
                    ' previous page.
                    System.IO.File.WriteAllText(NT.PercorsoProgramma & "webview\" & NT.Sistema.NomeSistema & "\" & GGUIDControllo & ".html", ST)
                    ' Going through about:blank makes the next assignment a real change of Source,
                    ' so the rewritten file is loaded again even when its URL is unchanged.
                    WebView21.Source = New System.Uri("about:blank")
                    WebView21.Source = New Uri("file:///" & NT.PercorsoProgramma & "webview\" & NT.Sistema.NomeSistema & "\" & GGUIDControllo & ".html")
                End If
            ElseIf scriptwebview <> "" Then
                ' The script runs each time Aggiorna is called, and it is expected to leave its
                ' HTML in ParametriLUA under GGUIDModulo.
                Dim S As CLUA.CScriptLUA = LUA.GeneraScript("", scriptwebview, CPocketSell.TipoScript.AzioneProgramma, Errore)
                If Not IsNothing(S) Then
                    If Not LUA.Esegui(S, Errore, False) Then
                        WebView21.Source = New System.Uri("about:blank")
                        If Not IsNothing(FM) Then
                            FM.VisualizzaErrore(Errore.MessaggioErrore)
                        Else
                            NT.CBOX(Errore.MessaggioErrore, FMessaggio.TipoPulsanti.OK, FMessaggio.TipoIcona.Errore, "OK")
                        End If
                        Return
                    End If
                    If NT.Sistema.ParametriLUA.ContainsKey(GGUIDModulo) And GGUIDModulo <> "" Then
                        Dim CORPO As String = PreparaHtml(NT.Sistema.ParametriLUA(GGUIDModulo))

                        CreaCartelleWeb()
                        System.IO.File.WriteAllText(NT.PercorsoProgramma & "webview\" & NT.Sistema.NomeSistema & "\" & GGUIDControllo & ".html", CORPO)
                        WebView21.Source = New System.Uri("about:blank")
                        WebView21.Source = New Uri("file:///" & NT.PercorsoProgramma & "webview\" & NT.Sistema.NomeSistema & "\" & GGUIDControllo & ".html")
                        ' The entry is removed once it is shown, so a later run that stores
                        ' nothing shows a blank page rather than stale HTML.
                        NT.Sistema.ParametriLUA.Remove(GGUIDModulo)
                    Else
                        WebView21.Source = New System.Uri("about:blank")
                    End If
                End If
            Else
                WebView21.Source = New System.Uri("about:blank")
            End If
        Catch ex As Exception
            If Not IsNothing(FM) Then
                FM.VisualizzaErrore(ex.Message)
            Else
                NT.CBOX(ex.Message, FMessaggio.TipoPulsanti.OK, FMessaggio.TipoIcona.Errore, "OK")
            End If
        End Try
    End Sub
    Public Sub New()
        InitializeComponent()
    End Sub
    ''' <summary>
    ''' Each link was rewritten to a fake URL, so any click on a page link arrives here. A link
    ''' without parsed JSON still cancels navigation and hands Nothing to FM.
    ''' </summary>
    Private Sub WebView_NavigationStarting(sender As Object, e As Microsoft.Web.WebView2.Core.CoreWebView2NavigationStartingEventArgs)
        Dim ST As String = e.Uri
        If Not IsNothing(LinkPagina) Then
            For Each L As LinkEstratto In LinkPagina
                If L.LinkFake = ST Then
                    e.Cancel = True
                    If Not IsNothing(FM) Then FM.GestisciLinkNios(L.Json, True, True)

                    Exit For
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Works on its parameter copy and returns it. On any exception the error is shown and the HTML
    ''' is returned as far as it has been rewritten.
    ''' </summary>
    Private Function PreparaHtml(corpohtml As String) As String

        Try
            ' Group 1 is the whole img tag, and group json is the still HTML-encoded text inside
            ' field="...".
            Dim listaconjson = EstraiJson(corpohtml, "(<img\b[^>]*\sfield\s*=\s*""(?<json>\{[^""]*?\})""[^>]*\/?>)")

            For Each m In listaconjson
                ' Each entry is {Match, group 1 text, parsed JObject, decoded JSON text}, and
                ' slots 2 and 3 are filled in here.
                Dim JSONSTR As String = m(1)
                Dim JSONSTRB1 As String = m(0).Groups("json").Value
                JSONSTRB1 = Trim(System.Net.WebUtility.HtmlDecode(JSONSTRB1))
                m(3) = JSONSTRB1
                Dim objjson As JObject = Nothing
                Try
                    objjson = JObject.Parse(JSONSTRB1)
                Catch ex As Exception

                End Try
                ' Stays Nothing when parsing fails, and the later steps skip such entries, leaving
                ' their text untouched.
                m(2) = objjson
            Next
            ' Lazily matches any quoted {...}, which also catches the field attributes of img tags
            ' and JSON hrefs; the loops below drop those overlaps.
            Dim listajson = EstraiJson(corpohtml, """(\{.*?\})""")
            For Each m In listajson
                Dim JSONSTR As String = m(0).Groups(1).Value
                Dim JSONSTRB1 As String = JSONSTR
                JSONSTRB1 = Trim(System.Net.WebUtility.HtmlDecode(JSONSTRB1))
                m(3) = JSONSTRB1
                Dim objjson As JObject = Nothing
                Try
                    objjson = JObject.Parse(JSONSTRB1)
                Catch ex As Exception

                End Try
                m(2) = objjson
            Next
            LinkPagina = EstraiTagA(corpohtml)
            For Each j1 In listaconjson
                For Each j2 In listajson
                    If j1(3) = j2(3) Then
                        ' Exit For is required because removing an item while enumerating the same
                        ' list would throw on the next iteration. It also means only one duplicate
                        ' is removed per image.
                        listajson.Remove(j2)
                        Exit For
                    End If
                Next
            Next
            ' Links whose decoded href equals a field JSON get a database value there instead of a
            ' fake URL.
            For Each j1 In listaconjson
                For Each j3 In LinkPagina
                    If Trim(System.Net.WebUtility.HtmlDecode(j3.Href)) = j1(3) Then
                        LinkPagina.Remove(j3)
                        Exit For
                    End If
                Next
            Next
            For Each j1 In listajson
                For Each j3 In LinkPagina
                    If Trim(System.Net.WebUtility.HtmlDecode(j3.Href)) = j1(3) Then
                        LinkPagina.Remove(j3)
                        Exit For
                    End If
                Next
            Next

            For Each l In LinkPagina
                If LCase(Mid(l.Href, 1, 7)) = "nios://" Then
                    Dim dasp As String = Trim(System.Net.WebUtility.HtmlDecode(Replace(Mid(l.Href, 8), "&amp;quot;", "&quot;")))
                    Try
                        Dim JSONObject As JObject = JObject.Parse(dasp)
                        l.Json = JSONObject
                    Catch ex As Exception
                        Console.WriteLine("Errore parsing JSON: " & ex.Message)
                    End Try
                End If
            Next
            ' This must run before hrefs are replaced, since TagCompleto still contains the
            ' original href text.
            For Each l In LinkPagina
                If Not IsNothing(l.Json) Then
                    ' A non-numeric displayable makes CDbl throw, which ends preparation early.
                    ' Removal cuts from TagCompleto through the following closing </a> tag.
                    If l.Json.TryGetValue("displayable", Nothing) Then
                        If NT.NPER(CDbl(l.Json("displayable"))) = False Then
                            corpohtml = Regex.Replace(corpohtml, Regex.Escape(l.TagCompleto) & "(?:.*?</a\s*>)?", "", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
                        End If
                    End If
                End If
            Next
            For Each l In LinkPagina
                Dim newGuid As Guid = Guid.NewGuid()

                ' Converte il GUID in una stringa
                Dim guidString As String = newGuid.ToString()
                ' Every occurrence of the href text in the page is replaced, not only the one in
                ' this tag.
                corpohtml = Replace(corpohtml, l.Href, "https://" & guidString)
                l.LinkFake = "https://" & guidString & "/"
            Next

            For Each m In listajson
                If Not IsNothing(m(2)) Then
                    ' The JSON must carry NT (table), NC (column) and gguid. A missing key makes
                    ' ToString fail and ends preparation through the outer handler.
                    Dim TABL As DataTable = NT.Sistema.Tabella("SELECT " & NomeSql(m(2)("NC").ToString()) & " FROM " & NomeSql(m(2)("NT").ToString()) & " WHERE gguid='" & ValoreSql(m(2)("gguid").ToString()) & "'")
                    If TABL.Rows.Count > 0 Then
                        ' Only the braces are replaced and the quotes stay, e.g. value="{...}"
                        ' becomes value="<column value>"; a missing row leaves value="".
                        corpohtml = Replace(corpohtml, m(1), TABL.Rows(0)(m(2)("NC").ToString()).ToString())
                    Else
                        corpohtml = Replace(corpohtml, m(1), "")
                    End If
                End If
            Next

            CreaCartelleWeb()
            For Each m In listaconjson
                If Not IsNothing(m(2)) Then
                    Dim TABL As DataTable = NT.Sistema.Tabella("SELECT " & NomeSql(m(2)("NC").ToString()) & " FROM " & NomeSql(m(2)("NT").ToString()) & " WHERE gguid='" & ValoreSql(m(2)("gguid").ToString()) & "'")
                    If TABL.Rows.Count > 0 Then
                        Dim valore As String = TABL.Rows(0)(m(2)("NC").ToString()).ToString()
                        If valore <> "" Then
                            Dim JSONDizionario As Dictionary(Of String, Object)
                            Try
                                ' Every backslash is doubled so it is read as a literal backslash,
                                ' not as a JSON escape.
                                JSONDizionario = Newtonsoft.Json.JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(Replace(valore, "\", "\\"))
                                ' Images are cached by gguidfile, so each is downloaded only when
                                ' its PNG is not yet on disk.
                                If Not System.IO.File.Exists(NT.PercorsoProgramma & "webview\" & NT.Sistema.NomeSistema & "\" & JSONDizionario("gguidfile") & ".png") Then
                                    Dim MB As Bitmap = DB.RecuperaEScaricaImmagine(NT.Sistema, m(2)("NT").ToString(), m(2)("NC").ToString(), m(2)("gguid").ToString(), JSONDizionario, "")
                                    If Not IsNothing(MB) Then
                                        MB.Save(NT.PercorsoProgramma & "webview\" & NT.Sistema.NomeSistema & "\" & JSONDizionario("gguidfile") & ".png")
                                        MB.Dispose()
                                    End If
                                End If
                                If System.IO.File.Exists(NT.PercorsoProgramma & "webview\" & NT.Sistema.NomeSistema & "\" & JSONDizionario("gguidfile") & ".png") Then
                                    Dim pezzo1 As String = Mid(m(1), 1, InStr(m(1), "}"))
                                    Dim percorso As String = (New System.Uri(NT.PercorsoProgramma & "webview\" & NT.Sistema.NomeSistema & "\" & JSONDizionario("gguidfile") & ".png")).AbsoluteUri
                                    corpohtml = Replace(corpohtml, pezzo1, "<img src=""" & percorso)
                                End If
                            Catch ex As Exception
                                ' A value that is not a usable image description removes the whole
                                ' tag. An empty column value leaves the tag as it was.
                                corpohtml = Replace(corpohtml, m(1), "")
                            End Try

                        End If
                    Else
                        corpohtml = Replace(corpohtml, m(1), "")
                    End If
                End If
            Next
        Catch ex As Exception

            If Not IsNothing(FM) Then
                FM.VisualizzaErrore(ex.Message)
            Else
                NT.CBOX(ex.Message, FMessaggio.TipoPulsanti.OK, FMessaggio.TipoIcona.Errore, "OK")
            End If
        End Try
        Return corpohtml
    End Function

    ''' <summary>
    ''' TagCompleto is the matched text from "&lt;a" through the closing quote of href, not the
    ''' whole element.
    ''' </summary>
    Private Function EstraiTagA(html As String) As System.Collections.Generic.List(Of LinkEstratto)
        Dim linkEstratti As New System.Collections.Generic.List(Of LinkEstratto)
        Dim pattern As String = "<a\s+(?:[^>]*?\s+)?href\s*=\s*[""']([^""']+)[""']"
        Dim regex As New System.Text.RegularExpressions.Regex(pattern, RegexOptions.IgnoreCase Or RegexOptions.Singleline)
        Dim matches As System.Text.RegularExpressions.MatchCollection = regex.Matches(html)

        For Each match As System.Text.RegularExpressions.Match In matches
            Dim href As String = match.Groups(1).Value
            Dim testoInterno As String = match.Groups(2).Value
            Dim tagCompleto As String = match.Value
            linkEstratti.Add(New LinkEstratto With {.Href = href, .Testo = testoInterno, .TagCompleto = tagCompleto})
        Next
        Return linkEstratti
    End Function


    ''' <summary>
    ''' Slots 2 and 3 of each returned array are left Nothing for the caller to fill.
    ''' </summary>
    Public Function EstraiJson(html As String, pattern As String) As System.Collections.Generic.List(Of Object())

        Dim listaMatch As New Generic.List(Of Object())
        Dim regexImg As New System.Text.RegularExpressions.Regex(pattern, RegexOptions.IgnoreCase Or RegexOptions.Singleline)
        Dim matchesImg As System.Text.RegularExpressions.MatchCollection = regexImg.Matches(html)
        For Each match As System.Text.RegularExpressions.Match In matchesImg
            Dim jsonField As String = match.Groups(1).Value
            listaMatch.Add(New Object() {match, match.Groups(1).Value, Nothing, Nothing})
        Next

        Return listaMatch
    End Function
    ''' <summary>
    ''' Any failure, a missing row or no usable gguid gives "", which makes Aggiorna leave the
    ''' current page as it is.
    ''' </summary>
    Private Function RecuperaHtml() As String
        Try

            ' With the list "A!5|B|C!7", user 7 gets C and user 9 gets B; the scan stops at the
            ' first match for the current user.
            If InStr(gguidrecord, "!") > 0 Then
                Dim GGUIDSCELTO As String = ""
                Dim GGUIDCHIARO As String = ""
                For Each Riga In Split(gguidrecord, "|")
                    If InStr(Riga, "!") > 0 Then
                        Dim punt() As String = Split(Riga, "!")
                        If punt(1) = NT.Sistema.IDUtente.ToString() Then
                            GGUIDSCELTO = punt(0)
                            Exit For
                        End If
                    Else
                        ' Each plain entry overwrites the previous one, so the last plain entry is
                        ' the fallback.
                        GGUIDCHIARO = Trim(Riga)
                    End If
                Next
                If GGUIDSCELTO = "" And GGUIDCHIARO <> "" Then GGUIDSCELTO = GGUIDCHIARO
                If GGUIDSCELTO = "" Then Return ""
                Dim TABL As DataTable = NT.Sistema.Tabella("SELECT " & NomeSql(nomecampo) & " FROM " & NomeSql(nometabellahtml) & " WHERE gguid='" & ValoreSql(GGUIDSCELTO) & "'")
                If TABL.Rows.Count = 0 Then Return ""
                Return PreparaHtml(TABL.Rows(0)(nomecampo))
            Else
                Dim TABL As DataTable = NT.Sistema.Tabella("SELECT " & NomeSql(nomecampo) & " FROM " & NomeSql(nometabellahtml) & " WHERE gguid='" & ValoreSql(gguidrecord) & "'")
                If TABL.Rows.Count = 0 Then Return ""
                Return PreparaHtml(TABL.Rows(0)(nomecampo))

            End If

        Catch ex As Exception
            Return ""
        End Try
        Return ""
    End Function

    ''' <summary>
    ''' Replaces the browser's own context menu with FM's popup, which is rebuilt on each request,
    ''' but only when FM is set.
    ''' </summary>
    Private Sub WebView_ContextMenuRequested(sender As Object, e As CoreWebView2ContextMenuRequestedEventArgs)
        If Not IsNothing(FM) Then
            e.Handled = True
            FM.ResettaPopMenu()
            ' The Tag array's first element tells PremoBottonePOP which action was chosen.
            AddHandler FM.AggiungiVocePopMenu("Aggiorna", New Object() {"AGGIORNA"}, Nothing, True).ItemClick, AddressOf PremoBottonePOP
            If FM.BottoniMenuPop.Count > 0 Then
                FM.Focus()
                FM.PM.AddItems(FM.BottoniMenuPop.ToArray())
                FM.PM.ShowPopup(MousePosition)
            End If
        End If
    End Sub

    Friend Sub PremoBottonePOP(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs)

        ' Tag(0) selects the action; for AZIONEWEB, Tag(1) holds the link data passed to FM.
        Dim A As Object = e.Item.Tag(0)
        If A = "AGGIORNA" Then
            Me.Aggiorna()
        ElseIf A = "AZIONEWEB" Then
            If Not IsNothing(FM) Then
                FM.GestisciLinkNios(e.Item.Tag(1), True, True)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Removes this instance's temporary HTML file. Errors such as a locked file are ignored so
    ''' disposal still completes.
    ''' </summary>
    Private Sub CBoxWebView_Disposed(sender As Object, e As EventArgs) Handles Me.Disposed
        Try
            If System.IO.File.Exists(NT.PercorsoProgramma & "webview\" & NT.Sistema.NomeSistema & "\" & GGUIDControllo & ".html") Then System.IO.File.Delete(NT.PercorsoProgramma & "webview\" & NT.Sistema.NomeSistema & "\" & GGUIDControllo & ".html")
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Async Sub, so callers cannot await it. The first Aggiorna runs right after CoreWebView2 is
    ''' ready, before the link and menu handlers are attached.
    ''' </summary>
    Public Async Sub InizializzaWeb()
        Try

            Await WebView21.EnsureCoreWebView2Async(Nothing)
            Me.Aggiorna()
            AddHandler WebView21.CoreWebView2.NavigationStarting, AddressOf WebView_NavigationStarting
            AddHandler WebView21.CoreWebView2.ContextMenuRequested, AddressOf WebView_ContextMenuRequested

            Me.WebView21.CoreWebView2.Settings.IsZoomControlEnabled = False
        Catch ex As Exception
            If Not IsNothing(FM) Then
                FM.VisualizzaErrore(ex.Message)
            Else
                NT.CBOX(ex.Message, FMessaggio.TipoPulsanti.OK, FMessaggio.TipoIcona.Errore, "OK")
            End If
        End Try

    End Sub


End Class
