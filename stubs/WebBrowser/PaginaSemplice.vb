' Part of the stand-ins for the web page controls (WebBrowser.vb here, and stubs/WebView2/), compiled into
' both: there is no browser engine here, so a page is read (a file, an http(s) address through the
' environment's proxy, WebRequest.DefaultWebProxy) and shown plainly, top to bottom: its text in
' paragraphs, its links as links, each <input type="checkbox"> as a check box. Scripts and styles are not run.
Imports System.Text
Imports System.Text.RegularExpressions

Namespace Global.StandIn

    Friend Class PaginaSemplice
        Inherits FlowLayoutPanel

        ''' <summary>The page's check boxes by their id.</summary>
        Friend ReadOnly Caselle As New Dictionary(Of String, CheckBox)(StringComparer.OrdinalIgnoreCase)
        ''' <summary>The shown page's address (Nothing for a page given as text).</summary>
        Friend Indirizzo As Uri
        ''' <summary>A link of the page was clicked: its absolute address.</summary>
        Friend Event Collegamento(Destinazione As String)

        Sub New()
            Dock = DockStyle.Fill : AutoScroll = True : FlowDirection = FlowDirection.TopDown : WrapContents = False
            BackColor = Color.White
        End Sub

        ''' <summary>The text of the page at an address; about:blank and other schemes are empty.</summary>
        Private Shared Function Leggi(u As Uri) As String
            If u.IsFile Then Return IO.File.ReadAllText(u.LocalPath.Replace("\"c, "/"c))
            If u.Scheme <> Uri.UriSchemeHttp AndAlso u.Scheme <> Uri.UriSchemeHttps Then Return ""
            Using W As New Net.WebClient With {.Encoding = Encoding.UTF8}
                Return W.DownloadString(u)
            End Using
        End Function

        ''' <summary>Shows the page at an address; one that can't be read shows why, as a browser does.</summary>
        Friend Sub Apri(u As Uri)
            Dim Html As String
            Try
                Html = Leggi(u)
            Catch ex As Exception
                Html = "<p>" & Net.WebUtility.HtmlEncode(u.ToString & ": " & ex.Message) & "</p>"
            End Try
            Mostra(Html, u)
        End Sub

        Friend Sub Mostra(Html As String, Optional u As Uri = Nothing)
            Indirizzo = u
            SuspendLayout()
            For Each C As Control In Controls.Cast(Of Control).ToList
                C.Dispose()
            Next
            Caselle.Clear()
            Html = Regex.Replace(Html, "<!--.*?-->|<![^>]*>|<(head|script|style)\b.*?</\1\s*>", "", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
            Dim Testo As New StringBuilder, Links As New List(Of LinkArea), Mete As New List(Of String)
            Dim Casella As CheckBox = Nothing, Titolo As Boolean, Inizio As Integer = -1, Meta As String = Nothing
            ' A paragraph ends at a block tag: it becomes a check box, a label with links or a label.
            Dim Chiudi = Sub()
                             Dim T As String = Testo.ToString.Trim
                             If T <> "" OrElse Casella IsNot Nothing Then
                                 Dim Blocco As Control = If(CType(Casella, Control), If(Links.Count > 0, New LinkLabel, New Label))
                                 Blocco.Text = T : Blocco.AutoSize = True : Blocco.Margin = New Padding(8, 4, 8, 4)
                                 If TypeOf Blocco Is LinkLabel Then
                                     Dim LL As LinkLabel = CType(Blocco, LinkLabel)
                                     LL.Links.Clear()
                                     For i = 0 To Links.Count - 1
                                         If Links(i).Start < T.Length Then LL.Links.Add(Links(i).Start, Math.Min(Links(i).Length, T.Length - Links(i).Start), Mete(i))
                                     Next
                                     AddHandler LL.LinkClicked, Sub(s, e) RaiseEvent Collegamento(Assoluto(CStr(e.Link.LinkData)))
                                 End If
                                 Controls.Add(Blocco)
                                 If Titolo Then Blocco.Font = New Font(Blocco.Font, FontStyle.Bold)
                             End If
                             Testo.Clear() : Links.Clear() : Mete.Clear() : Casella = Nothing
                         End Sub
            For Each M As Match In Regex.Matches(Html, "<(/?)(\w+)([^>]*)>|[^<]+")
                Dim Tag As String = M.Groups(2).Value.ToLowerInvariant
                If Tag = "" Then
                    Dim Pezzo As String = Regex.Replace(Net.WebUtility.HtmlDecode(M.Value), "\s+", " ")
                    If Testo.Length = 0 OrElse Testo.Chars(Testo.Length - 1) = " "c Then Pezzo = Pezzo.TrimStart
                    Testo.Append(Pezzo)
                ElseIf Tag = "a" AndAlso M.Groups(1).Value = "" Then
                    Meta = Attributo(M.Groups(3).Value, "href") : Inizio = Testo.Length
                ElseIf Tag = "a" Then
                    If Meta IsNot Nothing AndAlso Testo.Length > Inizio Then Links.Add(New LinkArea(Inizio, Testo.Length - Inizio)) : Mete.Add(Meta)
                    Meta = Nothing
                ElseIf Tag = "input" AndAlso Attributo(M.Groups(3).Value, "type").ToLowerInvariant = "checkbox" Then
                    Chiudi()
                    Casella = New CheckBox With {.Checked = Regex.IsMatch(M.Groups(3).Value, "\schecked\b", RegexOptions.IgnoreCase)}
                    Caselle(Attributo(M.Groups(3).Value, "id")) = Casella
                ElseIf Regex.IsMatch(Tag, "^(p|div|br|h[1-6]|li|tr|table|ul|ol|hr|td|th|body|section|article|header|footer|form|label|blockquote|pre)$") Then
                    Chiudi()
                    Titolo = Regex.IsMatch(Tag, "^h[1-6]$") AndAlso M.Groups(1).Value = ""
                End If
            Next
            Chiudi()
            ResumeLayout()
            Adatta()
        End Sub

        Private Shared Function Attributo(Attributi As String, Nome As String) As String
            Dim M As Match = Regex.Match(Attributi, "\b" & Nome & "\s*=\s*(""([^""]*)""|'([^']*)'|([^\s>]+))", RegexOptions.IgnoreCase)
            Return Net.WebUtility.HtmlDecode(M.Groups(2).Value & M.Groups(3).Value & M.Groups(4).Value)
        End Function

        Private Function Assoluto(Meta As String) As String
            Dim U As Uri = Nothing
            If Uri.TryCreate(Meta, UriKind.Absolute, U) OrElse (Indirizzo IsNot Nothing AndAlso Uri.TryCreate(Indirizzo, Meta, U)) Then Return U.AbsoluteUri
            Return Meta
        End Function

        ''' <summary>Paragraphs wrap at the page's width.</summary>
        Private Sub Adatta()
            For Each C As Control In Controls
                C.MaximumSize = New Size(Math.Max(ClientSize.Width - 40, 50), 0)
            Next
        End Sub

        Protected Overrides Sub OnResize(e As EventArgs)
            MyBase.OnResize(e)
            Adatta()
        End Sub
    End Class

End Namespace
