Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Imports System.Data.SqlClient
Imports DevExpress.XtraRichEdit.API.Native
Imports DevExpress.XtraTab
Imports DevExpress.XtraEditors
Imports DevExpress.Office.Services
Imports DevExpress.Office.Utils
Imports DevExpress.XtraRichEdit.Export
Imports DevExpress.Utils

Class CHtml
    Inherits UserControl
    Implements IControlloCampo
    ''' <summary>
    ''' True while the editor holds the HTML source as plain text; False while it shows the rendered
    ''' document. ReloadHtml, the two check items and the FHtml dialog result all branch on it.
    ''' </summary>
    Public VisualizzaHTML As Boolean = False
    Private _PaginaTab As XtraTabPage = Nothing
    Private _ContenitoreScroll As XtraScrollableControl = Nothing
    Private _Cella As CCella = Nothing
    Private _AltezzaControllo As Integer = -1
    ''' <summary>
    ''' Initial border color, applied to the control's own BackColor by the ColoreBordo and Campo
    ''' setters.
    ''' </summary>
    Private _ColoreBordo As System.Drawing.Color = NT.ColoreBordoControllo
    Private _Dettaglio As IDettaglio = Nothing
    Private _Chiave As String = ""
    ''' <summary>
    ''' Only stored here; the ValoreCampo setter swaps it for the duration of a load.
    ''' </summary>
    Private _Bloccato As Boolean = False
    Public Event CambioValore As IControlloCampo.CambioValoreEventHandler Implements IControlloCampo.CambioValore
    Public Event CampoLasciato As IControlloCampo.CampoLasciatoEventHandler Implements IControlloCampo.CampoLasciato
    Private _Obbligatorio As Boolean = False
    ''' <summary>
    ''' Holds the last value read or written through ValoreCampo; the getter overwrites it with a
    ''' fresh export on every read.
    ''' </summary>
    Private _ValoreCampo As Object
    Private _Campo As New CDati.CCampoControllo
    ''' <summary>
    ''' Decides the addresses written into exported HTML: every stylesheet gets an empty URI and
    ''' every image keeps its own Uri. With EmbedImages False, an image therefore appears as a link
    ''' to its source instead of inline data.
    ''' </summary>
    Public Class CustomUriProvider
        Implements IUriProvider

        Public Sub New()
        End Sub

        Function CreateCssUri(ByVal rootUri As String, ByVal styleText As String, ByVal relativeUri As String) As String Implements IUriProvider.CreateCssUri
            Return String.Empty
        End Function

        Function CreateImageUri(ByVal rootUri As String, ByVal image As OfficeImage, ByVal relativeUri As String) As String Implements IUriProvider.CreateImageUri
            Return image.Uri
        End Function


    End Class
    Private _ElencoCampi As New Dictionary(Of String, CDati.CCampoControllo)
    Private _Etichetta As String = ""
    Public Sub New()

        ' Chiamata richiesta da Progettazione Windows Form.
        InitializeComponent()
        ' The handler is attached before the first document is created, so the provider is
        ' registered for documents loaded from then on.
        AddHandler TextEdit1.DocumentLoaded, AddressOf richEditControl1_DocumentLoaded
        TextEdit1.CreateNewDocument(False)

        TextEdit1.Dock = DockStyle.Fill
    End Sub
    Private Sub richEditControl1_DocumentLoaded(sender As Object, e As EventArgs)
        ' Registers a fresh CustomUriProvider on each loaded document; if the editor offers no URI
        ' service, the handler does nothing.
        Dim service As IUriProviderService = TextEdit1.GetService(Of IUriProviderService)()
        If service Is Nothing Then
            Return
        End If
        service.RegisterProvider(New CustomUriProvider())
    End Sub
    ''' <summary>
    ''' Writes the editor's current content into Campo.ValoreCampo(False) as a string. In the
    ''' rendered view, an empty Text gives "" instead of an exported empty page; otherwise the
    ''' document is exported with images linked, leaving Encoding and UseHtml5 at their defaults,
    ''' unlike the ValoreCampo getter. In the source view, Text already is the markup, so it is
    ''' copied as it stands.
    ''' </summary>
    Public Sub ReloadHtml()
        If Not VisualizzaHTML Then
            If TextEdit1.Text <> "" Then
                Dim ro As New DevExpress.XtraRichEdit.Export.HtmlDocumentExporterOptions
                ro.EmbedImages = False

                Dim html As String = TextEdit1.Document.GetHtmlText(TextEdit1.Document.Range, New CustomUriProvider, ro)

                ' Reverses the escaping done by the ValoreCampo setter, so a stored &quot; comes
                ' back unchanged after a load and save.
                Me.Campo.ValoreCampo(False) = Replace(html, "&amp;quot;", "&quot;")
            Else
                Me.Campo.ValoreCampo(False) = ""

            End If

        Else
            Me.Campo.ValoreCampo(False) = TextEdit1.Text

        End If


    End Sub
    Public Property PaginaTab() As XtraTabPage Implements IControlloCampo.PaginaTab
        Get
            Return _PaginaTab
        End Get
        Set(value As XtraTabPage)
            _PaginaTab = value
        End Set
    End Property
    Public Sub ImpostaFocus() Implements IControlloCampo.ImpostaFocus
        MMain.NT.TabCampo(Me)
        TextEdit1.Focus()


    End Sub


    Public Property ContenitoreScroll() As XtraScrollableControl Implements IControlloCampo.ContenitoreScroll
        Get
            Return _ContenitoreScroll
        End Get
        Set(value As XtraScrollableControl)
            _ContenitoreScroll = value
        End Set
    End Property
    ''' <summary>
    ''' Only hiding is handled: False hides the editor, greys the field and disables the view
    ''' switches and the dialog button. True changes nothing, so a hidden editor stays hidden. The
    ''' getter reads the editor's visibility, not the control's.
    ''' </summary>
    Public Property Visualizzabile() As Boolean Implements IControlloCampo.Visualizzabile

        Get
            Return TextEdit1.Visible

        End Get
        Set(value As Boolean)
            If Not value Then
                TextEdit1.Visible = False
                Me.ColoreSfondoCampo = Color.LightGray
                barCheckItem1.Enabled = False
                barCheckItem2.Enabled = False
                barButtonItem1.Enabled = False

            End If

        End Set
    End Property

    Private Sub BordoControllo_Paint(sender As Object, e As PaintEventArgs) Handles Me.Paint
    End Sub


    ''' <summary>
    ''' HeightC, WidthC, TopC, LeftC, AnchorC, Margini and DockC pass straight through to the
    ''' UserControl's own layout properties.
    ''' </summary>
    Public Property HeightC() As Integer Implements IControlloCampo.HeightC
        Get
            Return Me.Height
        End Get
        Set(value As Integer)
            Me.Height = value
        End Set
    End Property
    Public Property WidthC() As Integer Implements IControlloCampo.WidthC
        Get
            Return Me.Width
        End Get
        Set(value As Integer)
            Me.Width = value
        End Set
    End Property
    Public Property TopC() As Integer Implements IControlloCampo.TopC
        Get
            Return Me.Top
        End Get
        Set(value As Integer)
            Me.Top = value
        End Set
    End Property
    Public Property LeftC() As Integer Implements IControlloCampo.LeftC
        Get
            Return Me.Left
        End Get
        Set(value As Integer)
            Me.Left = value
        End Set
    End Property
    Public Property AnchorC() As System.Windows.Forms.AnchorStyles Implements IControlloCampo.AnchorC
        Get
            Return Me.Anchor
        End Get
        Set(value As System.Windows.Forms.AnchorStyles)
            Me.Anchor = value
        End Set
    End Property
    Public Property Margini() As System.Windows.Forms.Padding Implements IControlloCampo.Margini
        Get
            Return Me.Margin
        End Get
        Set(value As System.Windows.Forms.Padding)
            Me.Margin = value
        End Set
    End Property
    Public Property DockC() As System.Windows.Forms.DockStyle Implements IControlloCampo.DockC
        Get
            Return Me.Dock
        End Get
        Set(value As System.Windows.Forms.DockStyle)
            Me.Dock = value
        End Set
    End Property
    Public Property Cella() As CCella Implements IControlloCampo.Cella
        Get
            Return _Cella
        End Get
        Set(ByVal value As CCella)
            _Cella = value
        End Set
    End Property
    Public Property AltezzaControllo() As Integer Implements IControlloCampo.AltezzaControllo
        Get
            Return _AltezzaControllo
        End Get
        Set(ByVal value As Integer)
            _AltezzaControllo = value
        End Set
    End Property
    Public Property ColoreCampo() As System.Drawing.Color Implements IControlloCampo.ColoreCampo
        Get

            Return TextEdit1.ForeColor

        End Get
        Set(value As System.Drawing.Color)

            TextEdit1.ForeColor = value

        End Set
    End Property
    Public Property ColoreEtichetta() As System.Drawing.Color Implements IControlloCampo.ColoreEtichetta
        Get

            Return LabelControl1.ForeColor
        End Get
        Set(value As System.Drawing.Color)
            LabelControl1.ForeColor = value
        End Set
    End Property


    Private Sub CTesto_Resize(sender As Object, e As EventArgs) Handles Me.Resize

    End Sub
    Private Sub TextEdit1_GotFocus(sender As Object, e As EventArgs)

    End Sub
    Private Sub TextEdit1_Leave(sender As Object, e As EventArgs)
    End Sub
    ''' <summary>
    ''' Stored and applied at once to the control's own BackColor; the Campo setter applies the
    ''' stored value again.
    ''' </summary>
    Public Property ColoreBordo() As System.Drawing.Color Implements IControlloCampo.ColoreBordo
        Get

            Return _ColoreBordo
        End Get
        Set(ByVal value As System.Drawing.Color)
            _ColoreBordo = value
            Me.BackColor = _ColoreBordo

        End Set
    End Property
    Public Property FontEtichetta() As System.Drawing.Font Implements IControlloCampo.FontEtichetta
        Get
            Return LabelControl1.Font
        End Get
        Set(ByVal value As System.Drawing.Font)
            LabelControl1.Font = value

        End Set
    End Property

    Public Property FontCampo() As System.Drawing.Font Implements IControlloCampo.FontCampo
        Get
            Return TextEdit1.Font

        End Get
        Set(ByVal value As System.Drawing.Font)
            TextEdit1.Font = value
        End Set
    End Property
    Public Property Dettaglio() As IDettaglio Implements IControlloCampo.Dettaglio
        Get

            Return _Dettaglio
        End Get
        Set(ByVal value As IDettaglio)
            _Dettaglio = value
        End Set
    End Property

    ''' <summary>
    ''' Also forced to LightGray when Visualizzabile is set to False.
    ''' </summary>
    Public Property ColoreSfondoCampo() As System.Drawing.Color Implements IControlloCampo.ColoreSfondoCampo
        Get
            Return TextEdit1.BackColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            TextEdit1.BackColor = value
        End Set
    End Property

    Public Property Chiave() As String Implements IControlloCampo.Chiave
        Get
            Return _Chiave
        End Get
        Set(ByVal value As String)
            _Chiave = value
        End Set
    End Property
    Public Property Bloccato() As Boolean Implements IControlloCampo.Bloccato
        Get
            Return _Bloccato
        End Get
        Set(ByVal value As Boolean)
            _Bloccato = value
        End Set
    End Property
    Public Property Obbligatorio() As Boolean Implements IControlloCampo.Obbligatorio
        Get
            Return _Obbligatorio
        End Get
        Set(ByVal value As Boolean)
            _Obbligatorio = value
        End Set
    End Property
    ''' <summary>
    ''' Every read exports the whole document afresh, without embedded images, Unicode-encoded and
    ''' not as HTML5, then turns each "&amp;amp;quot;" back into "&amp;quot;". Example: a value
    ''' stored as "a &amp;quot;b&amp;quot;" is loaded as "a &amp;amp;quot;b&amp;amp;quot;", shows
    ''' the literal text &amp;quot;, is exported as "&amp;amp;quot;" and is returned as "&amp;quot;"
    ''' again. BloccoMODATT plays no part in the getter, and the getter does not check
    ''' VisualizzaHTML.
    ''' </summary>
    Public Property ValoreCampo(ByVal BloccoMODATT As Boolean) As Object Implements IControlloCampo.ValoreCampo
        Get
            Dim ro As New DevExpress.XtraRichEdit.Export.HtmlDocumentExporterOptions
            ro.EmbedImages = False
            ro.Encoding = System.Text.Encoding.Unicode
            ro.UseHtml5 = False

            _ValoreCampo = Replace(TextEdit1.Document.GetHtmlText(TextEdit1.Document.Range, New CustomUriProvider, ro), "&amp;quot;", "&quot;")
            Return _ValoreCampo

        End Get
        Set(ByVal value As Object)
            ' While HtmlText is replaced, Bloccato reports BloccoMODATT. Afterwards it goes back to
            ' what it was before the call.
            Dim bBloccatoPrecedente As Boolean = _Bloccato
            _Bloccato = BloccoMODATT
            _ValoreCampo = value
            ' Each "&quot;" is escaped once more before parsing, so the editor keeps the entity as
            ' literal text instead of turning it into a quote character; the getter reverses this.
            TextEdit1.HtmlText = Replace(CStr(value), "&quot;", "&amp;quot;")
            TextEdit1.Refresh()
            _Bloccato = bBloccatoPrecedente
        End Set
    End Property
    ''' <summary>
    ''' A read-only editor also disables the dialog and clear buttons; the view switches stay
    ''' enabled, so the markup can still be viewed.
    ''' </summary>
    Public Property Editabile() As Boolean Implements IControlloCampo.Editabile
        Get

            Return Not TextEdit1.ReadOnly

        End Get
        Set(ByVal value As Boolean)
            TextEdit1.ReadOnly = Not value
            barButtonItem1.Enabled = value
            barButtonItem2.Enabled = value

        End Set
    End Property
    ''' <summary>
    ''' Replacing the field descriptor reapplies the border color and rewrites the toolbar caption
    ''' from its EtichettaCampo with one leading space. A later Etichetta assignment overwrites that
    ''' caption.
    ''' </summary>
    Public Property Campo() As CDati.CCampoControllo Implements IControlloCampo.Campo
        Get
            Return _Campo

        End Get
        Set(value As CDati.CCampoControllo)
            _Campo = value
            Me.BackColor = _ColoreBordo
            barStaticItem1.Caption = " " + Me.Campo.EtichettaCampo
        End Set
    End Property
    Public Property ElencoCampi() As Dictionary(Of String, CDati.CCampoControllo) Implements IControlloCampo.ElencoCampi
        Get
            Return _ElencoCampi
        End Get
        Set(value As Dictionary(Of String, CDati.CCampoControllo))
            _ElencoCampi = value
        End Set
    End Property
    ''' <summary>
    ''' The asterisk is added only if Obbligatorio is already True when the label is set, so
    ''' Obbligatorio must be set first. Example: Obbligatorio True and "Note" give label "Note*" and
    ''' caption " Note*", and the getter then returns "Note*". A blank label hides LabelControl1,
    ''' and nothing here shows it again.
    ''' </summary>
    Public Property Etichetta() As String Implements IControlloCampo.Etichetta
        Get
            Return _Etichetta

        End Get
        Set(value As String)
            _Etichetta = value
            If _Obbligatorio Then _Etichetta += "*"
            LabelControl1.Text = _Etichetta
            barStaticItem1.Caption = " " + _Etichetta

            If Trim(_Etichetta) = "" Then
                LabelControl1.Visible = False

            End If

        End Set
    End Property
    Public Property VisibleC() As Boolean Implements IControlloCampo.VisibleC
        Get
            Return Me.Visible

        End Get
        Set(value As Boolean)
            Me.Visible = value

        End Set
    End Property
   
    Private Sub LabelControl1_Click(sender As Object, e As EventArgs)
        If TextEdit1.Visible Then TextEdit1.Focus()
    End Sub

    ''' <summary>
    ''' Switches to the rendered view. In the source view Text holds the markup, so assigning it to
    ''' HtmlText parses it back into a formatted document; no &amp;quot; escaping is applied on this
    ''' path. Clicking while already rendered only updates the check states.
    ''' </summary>
    Private Sub barCheckItem1_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles barCheckItem1.ItemClick
        barCheckItem1.Checked = True
        barCheckItem2.Checked = False
        If Me.VisualizzaHTML Then
            TextEdit1.HtmlText = TextEdit1.Text
            TextEdit1.Refresh()
            VisualizzaHTML = False

        End If
    End Sub

    ''' <summary>
    ''' Switches to the source view by exporting with the same options as the ValoreCampo getter and
    ''' putting the markup into the editor as plain text. No &amp;quot; unescaping is applied here,
    ''' so entities show as the exporter wrote them.
    ''' </summary>
    Private Sub barCheckItem2_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles barCheckItem2.ItemClick
        barCheckItem2.Checked = True
        barCheckItem1.Checked = False
        If Not Me.VisualizzaHTML Then

            Dim ro As New DevExpress.XtraRichEdit.Export.HtmlDocumentExporterOptions
            ro.EmbedImages = False
            ro.Encoding = System.Text.Encoding.Unicode
            ro.UseHtml5 = False


            TextEdit1.Text = TextEdit1.Document.GetHtmlText(TextEdit1.Document.Range, New CustomUriProvider, ro)
            VisualizzaHTML = True
        End If

    End Sub

    Private Sub TextEdit1_TextChanged(sender As Object, e As EventArgs) Handles TextEdit1.TextChanged

    End Sub

    ''' <summary>
    ''' FH is created once and reused afterwards; the dialog receives this control through Controllo
    ''' and runs modally. An empty TestoSalvato leaves the editor untouched. Otherwise the saved
    ''' text goes into HtmlText or Text depending on the current view. Dettaglio must be set,
    ''' because MODATT is flagged on it.
    ''' </summary>
    Private Sub barButtonItem1_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles barButtonItem1.ItemClick
        If IsNothing(FH) Then FH = New FHtml
        FH.Controllo = Me
        FH.ShowDialog()
        If FH.TestoSalvato <> "" Then
            If Not Me.VisualizzaHTML Then

                TextEdit1.HtmlText = FH.TestoSalvato
            Else

                TextEdit1.Text = FH.TestoSalvato

            End If

            Me.Dettaglio.MODATT = True
        End If

    End Sub

    Private Sub TextEdit1_HyperlinkClick(sender As Object, e As DevExpress.XtraRichEdit.HyperlinkClickEventArgs) Handles TextEdit1.HyperlinkClick
        If Mid(e.Hyperlink.NavigateUri, 1, 7) = "nios://" Then

            ' Marks the click as handled so the editor does not try to navigate to the custom
            ' scheme itself.
            e.Handled = True

            Dim strJsonParametri As String = Trim(System.Net.WebUtility.HtmlDecode(Replace(Mid(e.Hyperlink.NavigateUri, 8), "&amp;quot;", "&quot;")))

            Dim oggetto As Newtonsoft.Json.Linq.JObject = Nothing

            Try

                ' Malformed JSON throws; the error is only written to the console, oggetto stays
                ' Nothing and no action follows.
                oggetto = Newtonsoft.Json.Linq.JObject.Parse(strJsonParametri)

            Catch ex As System.Exception
                Console.WriteLine("Errore parsing JSON: " & ex.Message)
            End Try

            If Not IsNothing(oggetto) Then
                FM.GestisciLinkNios(oggetto, False, False)

            End If


        End If
    End Sub

    ''' <summary>
    ''' Clears the editor in either view and flags the detail as modified, so Dettaglio must be set.
    ''' </summary>
    Private Sub barButtonItem2_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles barButtonItem2.ItemClick
        TextEdit1.Text = ""
        Me.Dettaglio.MODATT = True
    End Sub
End Class
