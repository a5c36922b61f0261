' Stand-in for System.Windows.Forms.WebBrowser (Internet Explorer's control; Mono's has no engine here) and
' the HtmlDocument/HtmlElement it answers: only what the program calls. Compiled into the program, in the
' framework's namespace, so the designer files stay as they are. Url and Navigate load the page and show it
' plainly (PaginaSemplice.vb), raising Navigating (cancellable) then DocumentCompleted. The document answers
' an element by id (a check box: its "checked" attribute) and the body's scroll position and height.
Namespace Global.System.Windows.Forms

    Public Class WebBrowser
        Inherits Control

        Private WithEvents Pagina As New StandIn.PaginaSemplice
        Public Property ScriptErrorsSuppressed As Boolean
        Public Event Navigating As WebBrowserNavigatingEventHandler
        Public Event DocumentCompleted As WebBrowserDocumentCompletedEventHandler

        Public Sub New()
            Controls.Add(Pagina)
        End Sub

        Public Property Url As Uri
            Get
                Return Pagina.Indirizzo
            End Get
            Set(value As Uri)
                Dim e As New WebBrowserNavigatingEventArgs(value, "")
                RaiseEvent Navigating(Me, e)
                If e.Cancel Then Return
                Pagina.Apri(value)
                RaiseEvent DocumentCompleted(Me, New WebBrowserDocumentCompletedEventArgs(value))
            End Set
        End Property

        Public Sub Navigate(urlString As String)
            Url = New Uri(urlString)
        End Sub

        Private Sub Pagina_Collegamento(Destinazione As String) Handles Pagina.Collegamento
            Navigate(Destinazione)
        End Sub

        Public ReadOnly Property Document As HtmlDocument
            Get
                Return New HtmlDocument(Pagina)
            End Get
        End Property
    End Class

    Public Class HtmlDocument
        Private ReadOnly Pagina As StandIn.PaginaSemplice
        Friend Sub New(P As StandIn.PaginaSemplice)
            Pagina = P
        End Sub

        ''' <summary>Nothing when the page has no check box with that id.</summary>
        Public Function GetElementById(id As String) As HtmlElement
            Return If(Pagina.Caselle.ContainsKey(id), New HtmlElement(Pagina, Pagina.Caselle(id)), Nothing)
        End Function

        ''' <summary>Of the page's elements only the body is kept.</summary>
        Public Function GetElementsByTagName(tagName As String) As List(Of HtmlElement)
            Return If(tagName.ToLowerInvariant = "body", New List(Of HtmlElement) From {Body}, New List(Of HtmlElement))
        End Function

        Public ReadOnly Property Body As HtmlElement
            Get
                Return New HtmlElement(Pagina, Nothing)
            End Get
        End Property
    End Class

    Public Class HtmlElement
        Private ReadOnly Pagina As StandIn.PaginaSemplice, Casella As CheckBox
        Friend Sub New(P As StandIn.PaginaSemplice, C As CheckBox)
            Pagina = P : Casella = C
        End Sub

        ''' <summary>A check box's "checked" reads "True" or "False"; other attributes are empty.</summary>
        Public Function GetAttribute(attributeName As String) As String
            Return If(Casella IsNot Nothing AndAlso attributeName.ToLowerInvariant = "checked", Casella.Checked.ToString, "")
        End Function

        Public ReadOnly Property ScrollTop As Integer
            Get
                Return If(Casella Is Nothing, -Pagina.AutoScrollPosition.Y, 0)
            End Get
        End Property

        Public ReadOnly Property ScrollRectangle As Rectangle
            Get
                Return If(Casella Is Nothing, New Rectangle(0, -Pagina.AutoScrollPosition.Y, Pagina.DisplayRectangle.Width, Pagina.DisplayRectangle.Height), Casella.Bounds)
            End Get
        End Property
    End Class

End Namespace
