' Stand-in for Microsoft.Web.WebView2 (the WinForms WebView2 control and CoreWebView2; its browser runtime
' doesn't exist here): only what the program calls. The page (NavigateToString, Source, CoreWebView2.Navigate,
' a clicked link) is shown plainly by ../WebBrowser/PaginaSemplice.vb; each navigation raises NavigationStarting
' with its address (cancellable) and then NavigationCompleted. A right click raises ContextMenuRequested.
Imports System.ComponentModel
Imports System.Threading.Tasks

Namespace Microsoft.Web.WebView2.WinForms

    Public Class WebView2
        Inherits Control
        Implements ISupportInitialize

        Private WithEvents Pagina As New StandIn.PaginaSemplice
        ''' <summary>
        ''' Stored only in this stub; the real control uses it to allow or refuse files dropped onto
        ''' the page.
        ''' </summary>
        Public Property AllowExternalDrop As Boolean
        Public Property CreationProperties As Object
        ''' <summary>
        ''' Stored only: unlike WebView2, the page shown is not scaled by this factor.
        ''' </summary>
        Public Property ZoomFactor As Double = 1
        ''' <summary>
        ''' Settable from outside here, while WebView2 exposes it read-only and creates it itself.
        ''' </summary>
        Public Property CoreWebView2 As Core.CoreWebView2

        Public Sub New()
            Controls.Add(Pagina)
        End Sub

        Public Property DefaultBackgroundColor As Color
            Get
                Return Pagina.BackColor
            End Get
            Set(value As Color)
                Pagina.BackColor = value
            End Set
        End Property

        ''' <summary>Makes the CoreWebView2 at once: there is no runtime to wait for.</summary>
        Public Function EnsureCoreWebView2Async(environment As Object) As Task
            If CoreWebView2 Is Nothing Then CoreWebView2 = New Core.CoreWebView2(Me)
            Return Task.CompletedTask
        End Function

        Public Property Source As Uri
            Get
                Return Pagina.Indirizzo
            End Get
            Set(value As Uri)
                Naviga(value.AbsoluteUri, Sub() Pagina.Apri(value))
            End Set
        End Property

        Public Sub NavigateToString(htmlContent As String)
            Naviga("about:blank", Sub() Pagina.Mostra(htmlContent))
        End Sub

        Friend Sub Naviga(Indirizzo As String, Carica As Action)
            Dim e As New Core.CoreWebView2NavigationStartingEventArgs(Indirizzo)
            If CoreWebView2 IsNot Nothing Then CoreWebView2.Inizia(e)
            If e.Cancel Then Return
            Carica()
            If CoreWebView2 IsNot Nothing Then CoreWebView2.Completa()
        End Sub

        Private Sub Pagina_Collegamento(Destinazione As String) Handles Pagina.Collegamento
            Source = New Uri(Destinazione)
        End Sub

        Private Sub Pagina_MouseUp(sender As Object, e As MouseEventArgs) Handles Pagina.MouseUp
            If e.Button = MouseButtons.Right AndAlso CoreWebView2 IsNot Nothing Then CoreWebView2.Menu()
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

End Namespace

Namespace Microsoft.Web.WebView2.Core

    Public Class CoreWebView2
        Private ReadOnly Controllo As WinForms.WebView2
        Public ReadOnly Property Settings As New CoreWebView2Settings
        Public Event NavigationStarting As EventHandler(Of CoreWebView2NavigationStartingEventArgs)
        Public Event NavigationCompleted As EventHandler(Of CoreWebView2NavigationCompletedEventArgs)
        Public Event ContextMenuRequested As EventHandler(Of CoreWebView2ContextMenuRequestedEventArgs)

        Friend Sub New(C As WinForms.WebView2)
            Controllo = C
        End Sub

        Public Sub Navigate(uri As String)
            Controllo.Source = New Uri(uri)
        End Sub

        Friend Sub Inizia(e As CoreWebView2NavigationStartingEventArgs)
            RaiseEvent NavigationStarting(Me, e)
        End Sub
        Friend Sub Completa()
            RaiseEvent NavigationCompleted(Me, New CoreWebView2NavigationCompletedEventArgs)
        End Sub
        Friend Sub Menu()
            RaiseEvent ContextMenuRequested(Me, New CoreWebView2ContextMenuRequestedEventArgs)
        End Sub
    End Class

    Public Class CoreWebView2Settings
        ''' <summary>Kept only: the plain page has no zoom.</summary>
        Public Property IsZoomControlEnabled As Boolean = True
    End Class

    Public Class CoreWebView2NavigationStartingEventArgs
        Inherits EventArgs
        Public ReadOnly Property Uri As String
        Public Property Cancel As Boolean
        Friend Sub New(Indirizzo As String)
            Uri = Indirizzo
        End Sub
    End Class

    Public Class CoreWebView2NavigationCompletedEventArgs
        Inherits EventArgs
    End Class

    Public Class CoreWebView2ContextMenuRequestedEventArgs
        Inherits EventArgs
        ''' <summary>
        ''' Ignored by this stub; in WebView2 it suppresses the default context menu.
        ''' </summary>
        Public Property Handled As Boolean
    End Class

End Namespace
