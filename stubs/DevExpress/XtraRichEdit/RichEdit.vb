' Stand-in for DevExpress XtraRichEdit and Office services: a RichTextBox holding text and hyperlinks,
' read from and written to simple HTML. Covers only what Zenrerex calls; written from the program's callers.
Imports System.Text.RegularExpressions
Imports System.Net

Namespace DevExpress.Office
    Public Enum DocumentUnit
        Document
        Inch
        Millimeter
        Centimeter
        Point
    End Enum
End Namespace

Namespace DevExpress.Office.Utils
    Public Class OfficeImage
        Public Property Uri As String = ""
    End Class
End Namespace

Namespace DevExpress.Office.Services
    Public Interface IUriProvider
        Function CreateCssUri(rootUri As String, styleText As String, relativeUri As String) As String
        Function CreateImageUri(rootUri As String, image As DevExpress.Office.Utils.OfficeImage, relativeUri As String) As String
    End Interface
    Public Interface IUriProviderService
        Sub RegisterProvider(provider As IUriProvider)
    End Interface
End Namespace

Namespace DevExpress.XtraRichEdit.Export
    Public Class HtmlDocumentExporterOptions
        Public Property EmbedImages As Boolean
        Public Property Encoding As System.Text.Encoding = System.Text.Encoding.UTF8
        Public Property UseHtml5 As Boolean
    End Class
End Namespace

Namespace DevExpress.XtraRichEdit.UI
    Public Class DocumentViewsRibbonPageGroup
    End Class
    Public Class ShowRibbonPageGroup
    End Class
    Public Class ZoomRibbonPageGroup
    End Class
    Public Class RichEditBarController
    End Class
End Namespace

Namespace DevExpress.XtraRichEdit.API.Native
    Public Class DocumentPosition
        Public ReadOnly Property ToInt As Integer
        Friend Sub New(p As Integer)
            ToInt = p
        End Sub
        Public Shared Widening Operator CType(p As DocumentPosition) As Integer
            Return p.ToInt
        End Operator
    End Class
    Public Class DocumentRange
        Public ReadOnly Property Start As DocumentPosition
        Public ReadOnly Property Length As Integer
        Friend Sub New(s As Integer, l As Integer)
            Start = New DocumentPosition(s) : Length = l
        End Sub
    End Class
    Public Class Hyperlink
        Public Property NavigateUri As String = ""
        Public Property Range As DocumentRange
    End Class
    Public Class HyperlinkCollection
        Inherits List(Of Hyperlink)
        Public Function Create(r As DocumentRange) As Hyperlink
            Dim h As New Hyperlink With {.Range = r}
            Add(h)
            Return h
        End Function
    End Class
    Public Class Document
        Private ReadOnly R As RichEditControl
        Public ReadOnly Property Hyperlinks As New HyperlinkCollection
        Friend Sub New(r As RichEditControl)
            Me.R = r
        End Sub
        Public ReadOnly Property Range As DocumentRange
            Get
                Return New DocumentRange(0, R.TextLength)
            End Get
        End Property
        Public ReadOnly Property CaretPosition As DocumentPosition
            Get
                Return New DocumentPosition(R.SelectionStart)
            End Get
        End Property
        Public Function InsertText(pos As DocumentPosition, testo As String) As DocumentRange
            R.Select(pos.ToInt, 0)
            R.SelectedText = testo
            Return New DocumentRange(pos.ToInt, testo.Length)
        End Function
        Public Function GetHtmlText(r As DocumentRange, provider As DevExpress.Office.Services.IUriProvider, options As DevExpress.XtraRichEdit.Export.HtmlDocumentExporterOptions) As String
            Return Me.R.InHtml()
        End Function
    End Class
End Namespace

Namespace DevExpress.XtraRichEdit
    Public Enum RichEditViewType
        PrintLayout
        Draft
        Simple
    End Enum
    Public Enum RichEditCommentVisibility
        Auto
        Visible
        Hidden
    End Enum
    Public Enum PrintPreviewFormKind
        [Default]
        Simple
        StandardPrintPreview
    End Enum

    Public Class HyperlinkClickEventArgs
        Inherits EventArgs
        Public Property Hyperlink As API.Native.Hyperlink
        Public Property Handled As Boolean
    End Class

    Public Class RichEditCommentOptions
        Public Property ShowAllAuthors As Boolean = True
        Public Property Visibility As RichEditCommentVisibility
    End Class
    Public Class RichEditPrintingOptions
        Public Property PrintPreviewFormKind As PrintPreviewFormKind
    End Class
    Public Class RichEditControlOptions
        Public ReadOnly Property Comments As New RichEditCommentOptions
        Public ReadOnly Property Printing As New RichEditPrintingOptions
    End Class

    Public Class RichEditControl
        Inherits RichTextBox
        Implements DevExpress.Office.Services.IUriProviderService

        Private _bordo As DevExpress.XtraEditors.Controls.BorderStyles
        Public ReadOnly Property Document As API.Native.Document
        Public ReadOnly Property Options As New RichEditControlOptions
        Public ReadOnly Property LookAndFeel As New DevExpress.LookAndFeel.UserLookAndFeel
        Public Property ActiveViewType As RichEditViewType
        Public Property MenuManager As Object
        Public Property Unit As DevExpress.Office.DocumentUnit
        Public Event DocumentLoaded As EventHandler
        Public Event HyperlinkClick(sender As Object, e As HyperlinkClickEventArgs)

        Public Sub New()
            Document = New API.Native.Document(Me)
            DetectUrls = False : HideSelection = False
        End Sub
        Public Shadows Property BorderStyle As DevExpress.XtraEditors.Controls.BorderStyles
            Get
                Return _bordo
            End Get
            Set(value As DevExpress.XtraEditors.Controls.BorderStyles)
                _bordo = value
                MyBase.BorderStyle = If(value = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder, System.Windows.Forms.BorderStyle.None, System.Windows.Forms.BorderStyle.FixedSingle)
            End Set
        End Property
        Public Sub CreateNewDocument(Optional sollevaEvento As Boolean = False)
            Clear() : Document.Hyperlinks.Clear()
            RaiseEvent DocumentLoaded(Me, EventArgs.Empty)
        End Sub
        Public Overloads Function GetService(Of T)() As T
            Return If(TypeOf Me Is T, CType(CObj(Me), T), Nothing)
        End Function
        Private Sub RegisterProvider(provider As DevExpress.Office.Services.IUriProvider) Implements DevExpress.Office.Services.IUriProviderService.RegisterProvider
        End Sub

        ''' <summary>The text as HTML paragraphs, hyperlinks as anchors.</summary>
        Friend Function InHtml() As String
            Dim t = Text, sb As New System.Text.StringBuilder("<html><body>"), i = 0
            Dim link = Document.Hyperlinks.Where(Function(h) h.Range IsNot Nothing).OrderBy(Function(h) h.Range.Start.ToInt).ToList()
            Dim pezzo = Function(a As Integer, b As Integer) WebUtility.HtmlEncode(t.Substring(a, Math.Max(0, Math.Min(b, t.Length) - a))).Replace(vbLf, "<br>")
            For Each h In link
                Dim s = Math.Min(h.Range.Start.ToInt, t.Length)
                If s < i Then Continue For
                sb.Append(pezzo(i, s)).Append("<a href=""").Append(WebUtility.HtmlEncode(h.NavigateUri)).Append(""">").Append(pezzo(s, s + h.Range.Length)).Append("</a>")
                i = Math.Min(s + h.Range.Length, t.Length)
            Next
            Return sb.Append(pezzo(i, t.Length)).Append("</body></html>").ToString()
        End Function
        Public Property HtmlText As String
            Get
                Return InHtml()
            End Get
            Set(value As String)
                Dim h = Regex.Replace(If(value, ""), "(?is)<(head|style|script)[^>]*>.*?</\1>", "")
                h = Regex.Replace(h, "\r?\n", " ")
                h = Regex.Replace(h, "(?i)<br\s*/?>|</p>|</div>|</li>|</tr>|</h\d>", vbLf)
                Dim sb As New System.Text.StringBuilder, link As New List(Of API.Native.Hyperlink)
                For Each m As Match In Regex.Matches(h, "(?is)<a\s[^>]*href\s*=\s*(""[^""]*""|'[^']*'|[^\s>]+)[^>]*>(.*?)</a>|<[^>]*>|[^<]+")
                    If m.Groups(2).Success Then
                        Dim testo = WebUtility.HtmlDecode(Regex.Replace(m.Groups(2).Value, "<[^>]*>", ""))
                        link.Add(New API.Native.Hyperlink With {.NavigateUri = WebUtility.HtmlDecode(m.Groups(1).Value.Trim(""""c, "'"c)), .Range = New API.Native.DocumentRange(sb.Length, testo.Length)})
                        sb.Append(testo)
                    ElseIf Not m.Value.StartsWith("<") Then
                        sb.Append(WebUtility.HtmlDecode(m.Value))
                    End If
                Next
                Text = sb.ToString().TrimEnd(ChrW(10))
                Document.Hyperlinks.Clear() : Document.Hyperlinks.AddRange(link)
                RaiseEvent DocumentLoaded(Me, EventArgs.Empty)
            End Set
        End Property
        Protected Overrides Sub OnMouseClick(e As MouseEventArgs)
            MyBase.OnMouseClick(e)
            Dim p = GetCharIndexFromPosition(e.Location)
            Dim h = Document.Hyperlinks.FirstOrDefault(Function(x) x.Range IsNot Nothing AndAlso p >= x.Range.Start.ToInt AndAlso p < x.Range.Start.ToInt + x.Range.Length)
            If h Is Nothing Then Return
            Dim a As New HyperlinkClickEventArgs With {.Hyperlink = h}
            RaiseEvent HyperlinkClick(Me, a)
            If Not a.Handled AndAlso h.NavigateUri.StartsWith("http", StringComparison.OrdinalIgnoreCase) Then
                Try
                    Process.Start(h.NavigateUri)
                Catch ex As Exception
                End Try
            End If
        End Sub
    End Class
End Namespace
