' Hosts a web-view box on a tab page and configures it from the module of a menu entry. The first
' non-null VoceMenu assignment stores the entry and runs Inizializza. Inizializza copies the
' module's table name and GUID into CBoxWebView1, plus any of five optional "webview_" parameters,
' then calls InizializzaWeb. Aggiorna refreshes the box, and errors are shown through
' MMain.FM.VisualizzaErrore.
Imports DevExpress.XtraBars
Imports DevExpress.XtraTab
Friend Class CWebView
    Implements IPagina

    Public Delegate Sub CallBackInizializza()

    Private _VoceMenu As FMain.CVoceMenu = Nothing

    Public Sub Aggiorna(NomeTabella As String)
        Try
            CBoxWebView1.Aggiorna()
        Catch ex As Exception
            MMain.FM.VisualizzaErrore(ex.Message)
        End Try
    End Sub

    Friend ReadOnly Property Tabella As CTabella Implements IPagina.Tabella

    Friend Property Cestino As Integer Implements IPagina.Cestino

    Friend Property NumeroArchivio As Integer Implements IPagina.NumeroArchivio

    ''' <summary>
    ''' Must run on the UI thread because it sets properties on the CBoxWebView1 control.
    ''' </summary>
    Public Sub Inizializza()
        Try
            ' Off the UI thread it queues itself through MMain.FM.Invoke and leaves with Exit Sub,
            ' so InizializzaWeb below runs only once, in the marshalled call.
            If CBoxWebView1.InvokeRequired Then
                Dim d As New CallBackInizializza(AddressOf Inizializza)
                MMain.FM.Invoke(d, New Object() {})
                Exit Sub
            Else
                CBoxWebView1.GGUIDModulo = VoceMenu.Modulo.GGUIDModulo
                ' An empty dictionary makes every ContainsKey check false, so each missing
                ' parameter leaves the matching box property unchanged.
                If IsNothing(VoceMenu.Modulo.Parametri) Then
                    VoceMenu.Modulo.Parametri = New Dictionary(Of String, Object)
                End If

                CBoxWebView1.nometabellahtml = VoceMenu.Modulo.NomeTabella
                If VoceMenu.Modulo.Parametri.ContainsKey("webview_htmlfield") Then
                    CBoxWebView1.nomecampo = MMain.NT.NPAR(CStr(VoceMenu.Modulo.Parametri("webview_htmlfield")))
                End If
                If VoceMenu.Modulo.Parametri.ContainsKey("webview_recordgguid") Then
                    CBoxWebView1.gguidrecord = CStr(VoceMenu.Modulo.Parametri("webview_recordgguid"))
                End If
                If VoceMenu.Modulo.Parametri.ContainsKey("webview_link") Then
                    CBoxWebView1.linkhtml = CStr(VoceMenu.Modulo.Parametri("webview_link"))
                End If
                If VoceMenu.Modulo.Parametri.ContainsKey("webview_html") Then
                    CBoxWebView1.corpohtml = CStr(VoceMenu.Modulo.Parametri("webview_html"))
                End If
                If VoceMenu.Modulo.Parametri.ContainsKey("webview_script") Then
                    CBoxWebView1.scriptwebview = CStr(VoceMenu.Modulo.Parametri("webview_script"))
                End If
            End If

        Catch ex As Exception
            ' The message is prefixed with table name and module GUID, for example "(Tab-123)
            ' msg", to identify the failing module.
            MMain.Errore.CodiceErrore = "E382WEB"
            MMain.Errore.MessaggioErrore = "(" & VoceMenu.Modulo.NomeTabella & "-" & VoceMenu.Modulo.GGUIDModulo & ") " & ex.Message
            MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
        End Try
        ' Runs even after a caught error, so the web view starts with whatever properties were set
        ' before the failure.
        CBoxWebView1.InizializzaWeb()
    End Sub

    Friend Property TipoModulo As CDati.TipoModulo = CDati.TipoModulo.Nessuno Implements IPagina.TipoModulo

    Public Sub New()

        ' Chiamata richiesta da Progettazione Windows Form.
        InitializeComponent()

    End Sub


    Friend Property PaginaTAB As XtraTabPage = Nothing Implements IPagina.PaginaTAB

    Friend Property VoceMenu As FMain.CVoceMenu Implements IPagina.VoceMenu
        Set(value As FMain.CVoceMenu)
            ' Only the first non-null entry is kept and initialised; Nothing and later assignments
            ' leave the page on that first entry.
            If IsNothing(value) = False Then
                If IsNothing(_VoceMenu) Then
                    _VoceMenu = value
                    Inizializza()
                Else
                    _VoceMenu.Equals(value)
                End If
            End If
        End Set
        Get
            Return _VoceMenu
        End Get
    End Property

    Friend Property Editabile As Boolean Implements IPagina.Editabile

    Friend Property VisualizzaTabella As Boolean Implements IPagina.VisualizzaTabella

    ''' <summary>
    ''' Ignores both arguments and always reports success.
    ''' </summary>
    Friend Function CaricaDati(StringaSQL As String, ByRef errore As CPocketSell.CErrore) As Boolean Implements IPagina.CaricaDati

        Return True
    End Function

    Friend Sub PremoBottonePOP(sender As System.Object, e As ItemClickEventArgs) Implements IPagina.PremoBottonePOP
        If e.Item.Tag(0) = "AGGIORNA" Then

        End If
    End Sub


End Class
