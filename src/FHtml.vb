' Hosts a ribbon rich-text editor for editing the HTML of a field held by a CHtml control.
' Assigning Controllo copies that control's content in: it is exported as HTML when the control is
' in rendered mode, or taken as raw text when the control already shows source. The two check
' items then switch this editor between a rendered view and an HTML-source view, tracked by
' VisualizzaHTML. Edits raise the MODATT flag, Salva turns the current content into HTML in
' TestoSalvato, and a close with unsaved edits is cancelled until the user picks save-and-close or
' close from a popup. The window size is stored in and restored from the user parameters under the
' FORMHTML entry, and a toolbar button inserts a note hyperlink whose target is JSON written with
' HTML entities.
Imports DevExpress.XtraRichEdit
Imports DevExpress.XtraRichEdit.Export
Imports DevExpress.Utils
Imports DevExpress.Office.Services
Imports DevExpress.XtraRichEdit.API.Native
Imports DevExpress.Office.Commands
Imports DevExpress.XtraVerticalGrid.Rows
Imports Newtonsoft.Json.Linq

Partial Class FHtml
    Inherits DevExpress.XtraBars.Ribbon.RibbonForm

    Friend WithEvents TextEdit1 As DevExpress.XtraRichEdit.RichEditControl
    Friend WithEvents DocumentViewsRibbonPageGroup1 As DevExpress.XtraRichEdit.UI.DocumentViewsRibbonPageGroup
    Friend WithEvents ShowRibbonPageGroup1 As DevExpress.XtraRichEdit.UI.ShowRibbonPageGroup
    Friend WithEvents ZoomRibbonPageGroup1 As DevExpress.XtraRichEdit.UI.ZoomRibbonPageGroup
    Friend WithEvents RichEditBarController1 As DevExpress.XtraRichEdit.UI.RichEditBarController
    Friend WithEvents BarAndDockingController1 As DevExpress.XtraBars.BarAndDockingController
    Friend WithEvents BarButtonItem1 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BarButtonItem2 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BarCheckItem1 As DevExpress.XtraBars.BarCheckItem
    Friend WithEvents BarCheckItem2 As DevExpress.XtraBars.BarCheckItem
    Friend WithEvents BM As DevExpress.XtraBars.BarManager
    Friend WithEvents Bar2 As DevExpress.XtraBars.Bar
    Friend WithEvents barDockControlTop As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlBottom As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlLeft As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlRight As DevExpress.XtraBars.BarDockControl
    Friend WithEvents BarButtonItem3 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BarButtonItem4 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BarButtonItem5 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BarButtonItem6 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BarButtonItem7 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BarButtonItem8 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BarButtonItem9 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BarButtonItem10 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BarButtonItem11 As DevExpress.XtraBars.BarButtonItem

    ''' <summary>
    ''' True while the editor shows the HTML source as plain text instead of the rendered document;
    ''' the check items, the Controllo setter and Salva all branch on it.
    ''' </summary>
    Dim VisualizzaHTML As Boolean = False
    ''' <summary>
    ''' Unsaved-changes flag, set by every TextChanged and cleared after loading, showing, saving or
    ''' choosing in the close popup; FHtml_Closing prompts only while it is True.
    ''' </summary>
    Dim MODATT As Boolean = False
    Public _Controllo As CHtml
    ''' <summary>
    ''' Holds the HTML produced by Salva and stays empty when the window is closed without saving.
    ''' </summary>
    Public TestoSalvato As String = ""

    Public Property Controllo As CHtml
        Get
            Return _Controllo
        End Get

        Set(value As CHtml)
            'qua memorizzo il testo salvato, ovvero lo stesso testo che c'è nel campo, quindi non ho modificato nulla se chiudendo la finestra
            'non devo chiedere se salvare oppure no
            TestoSalvato = ""
            VisualizzaHTML = False
            ' The two check items are kept mutually exclusive by hand, here starting in rendered
            ' view to match VisualizzaHTML = False.
            Me.BarCheckItem1.Checked = True
            Me.BarCheckItem2.Checked = False

            _Controllo = value
            Me.Text = _Controllo.Campo.EtichettaCampo

            If Not _Controllo.VisualizzaHTML Then
                ' These are the same export options used in barCheckItem2 and Salva (no embedded
                ' images, Unicode, no HTML5), so the three paths produce HTML the same way.
                Dim options As HtmlDocumentExporterOptions = New HtmlDocumentExporterOptions()
                options.EmbedImages = False
                options.Encoding = System.Text.Encoding.Unicode
                options.UseHtml5 = False
                TextEdit1.HtmlText = _Controllo.TextEdit1.Document.GetHtmlText(_Controllo.TextEdit1.Document.Range, New CustomUriProvider(), options)
            Else
                ' When the source control is in source view its Text already is the markup, so it
                ' is loaded as HtmlText and rendered here.
                TextEdit1.HtmlText = _Controllo.TextEdit1.Text
            End If

            ' Loading the text above raises TextChanged, so the flag is cleared afterwards to
            ' avoid a save prompt on an untouched window.
            MODATT = False
        End Set
    End Property
    Dim fv As FSceltaSuVGriglia = Nothing

    Private listavalorilink As New List(Of String)
    Public Sub New()

        InitializeComponent()
        Me.Icon = My.Resources.AppIcon
        ' Registers the CustomUriProvider with the editor's URI provider service whenever a
        ' document is loaded.
        AddHandler Me.TextEdit1.DocumentLoaded, AddressOf richEditControl1_DocumentLoaded
        TextEdit1.CreateNewDocument(False)

        'se avevo memorizzato le dimensioni della finestra da cui sono stato chiamato 
        'le reimposto
        If NT.Sistema.ParametriUtente.ContainsKey("FORM") Then
            ' Only the S key is matched here, while FHtml_Closed also requires T = "FORM"; the
            ' first match wins.
            For Each FO As JObject In NT.Sistema.ParametriUtente("FORM")
                If FO("S") = "FORMHTML" Then
                    Me.Height = FO("HEIGHT")
                    Me.Width = FO("WIDTH")
                    Exit For
                End If
            Next
        End If
    End Sub

    Private Sub BarButtonItem1_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles BarButtonItem1.ItemClick

    End Sub

    Private Sub richEditControl1_DocumentLoaded(sender As Object, e As EventArgs)

        ' GetService can return Nothing, in which case no provider is registered.
        Dim providerService As IUriProviderService = TextEdit1.GetService(Of IUriProviderService)
        If Not (providerService Is Nothing) Then
            providerService.RegisterProvider(New CustomUriProvider())
        End If
    End Sub


    Private Sub barCheckItem1_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles BarCheckItem1.ItemClick
        Me.BarCheckItem1.Checked = True
        Me.BarCheckItem2.Checked = False
        If VisualizzaHTML Then
            ' Reparses the text typed in source view as HTML, so edits made to the markup show up
            ' in the rendered document.
            TextEdit1.HtmlText = TextEdit1.Text
            TextEdit1.Refresh()
            VisualizzaHTML = False
        End If
    End Sub

    Private Sub barCheckItem2_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles BarCheckItem2.ItemClick
        Me.BarCheckItem2.Checked = True
        Me.BarCheckItem1.Checked = False
        If Not VisualizzaHTML Then
            Dim options As HtmlDocumentExporterOptions = New HtmlDocumentExporterOptions()
            options.EmbedImages = False
            options.Encoding = System.Text.Encoding.Unicode
            options.UseHtml5 = False
            ' The exported markup replaces the document as plain text, so from here the user edits
            ' the HTML source directly.
            TextEdit1.Text = TextEdit1.Document.GetHtmlText(TextEdit1.Document.Range, New CustomUriProvider(), options)
            VisualizzaHTML = True
        End If
    End Sub

    Private Sub FHtml_Closed(sender As Object, e As EventArgs) Handles MyBase.Closed
        ' Only a normal-state size is stored, so a maximized or minimized window never overwrites
        ' the saved size.
        If Me.WindowState = FormWindowState.Normal Then
            'Memorizzo le dimensioni della finestra
            Dim TrovataImpostazione As Boolean = False
            If Not NT.Sistema.ParametriUtente.ContainsKey("FORM") Then
                Dim ta As New JArray
                NT.Sistema.ParametriUtente.Add("FORM", ta)
            End If
            ' Updates the first matching entry in place; if none matches, a new entry is appended,
            ' e.g. a first close at 800 by 600 adds
            ' {"T":"FORM","S":"FORMHTML","HEIGHT":600,"WIDTH":800}.
            For Each FO As JObject In NT.Sistema.ParametriUtente("FORM")
                If FO("T") = "FORM" AndAlso FO("S") = "FORMHTML" Then
                    FO("HEIGHT") = Me.Height
                    FO("WIDTH") = Me.Width
                    TrovataImpostazione = True
                    Exit For
                End If
            Next

            If Not TrovataImpostazione Then
                Dim NFP As New JObject
                NFP.Add("T", "FORM")
                NFP.Add("S", "FORMHTML")
                NFP.Add("HEIGHT", Me.Height)
                NFP.Add("WIDTH", Me.Width)
                CType(NT.Sistema.ParametriUtente.Item("FORM"), JArray).Add(NFP)
            End If
        End If
    End Sub

    Private Sub BarButtonItem2_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles BarButtonItem2.ItemClick
        Me.Salva()
    End Sub
    Private Sub Salva()
        ' In rendered view the document is exported with the same options used when loading; in
        ' source view the editor text already is the HTML.
        If Not VisualizzaHTML Then
            Dim options As HtmlDocumentExporterOptions = New HtmlDocumentExporterOptions()
            options.EmbedImages = False
            options.Encoding = System.Text.Encoding.Unicode
            options.UseHtml5 = False
            TestoSalvato = TextEdit1.Document.GetHtmlText(TextEdit1.Document.Range, New CustomUriProvider(), options)
        Else
            TestoSalvato = TextEdit1.Text
        End If
        MODATT = False
    End Sub

    Private Sub TextEdit1_TextChanged(sender As Object, e As EventArgs) Handles TextEdit1.TextChanged
        MODATT = True
    End Sub

    Private Sub FHtml_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        If MODATT Then
            FM.ResettaPopMenu()
            FM.AggiungiTestoPopMenu(NT.TR("SAVE?"), My.Resources.Resources.diskette32, True)
            Dim Bt As DevExpress.XtraBars.BarButtonItem
            Bt = FM.AggiungiVocePopMenu(NT.TR("YES"), New Object() {"SALVAECHIUDI"}, My.Resources.Resources.checkmark32, True)
            AddHandler Bt.ItemClick, AddressOf PremoBottonePOP
            Bt = FM.AggiungiVocePopMenu(NT.TR("NO"), New Object() {"CHIUDI"}, My.Resources.Resources.close32, True)
            AddHandler Bt.ItemClick, AddressOf PremoBottonePOP
            FM.PM.AddItems(FM.BottoniMenuPop.ToArray)
            FM.PM.ShowPopup(Control.MousePosition)
            ' Cancelling keeps the window open; the real close happens in PremoBottonePOP after
            ' the user picks an item.
            e.Cancel = True
        End If
    End Sub
    Public Sub PremoBottonePOP(sender As System.Object, e As DevExpress.XtraBars.ItemClickEventArgs)
        Try
            ' Dispatches on the first element of the item's Tag, the arrays passed to
            ' AggiungiVocePopMenu in FHtml_Closing.
            Select Case e.Item.Tag(0)
                Case "SALVAECHIUDI"
                    ' MODATT must be False before Me.Close, otherwise FHtml_Closing would cancel
                    ' the close again and show the popup once more.
                    MODATT = False
                    Salva()
                    Me.Close()
                Case "CHIUDI"
                    ' Discarding leaves TestoSalvato empty, which marks the window as closed
                    ' without a saved result.
                    TestoSalvato = ""
                    MODATT = False
                    Me.Close()
            End Select
        Catch ex As Exception

        End Try
    End Sub

    Private Sub FHtml_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        ' Clears any change flagged while the form was being prepared, so merely showing the
        ' window never counts as an edit.
        MODATT = False
    End Sub

    Private Sub BarButtonItem3_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles BarButtonItem3.ItemClick
        InserisciLinkNota(Nothing)
    End Sub

    ''' <summary>
    ''' Opens a grid dialog for label, note text and user categories, then inserts a hyperlink at
    ''' the caret; a non-Nothing Dizionario preloads the note and categories from its "note" and
    ''' "displayable" keys.
    ''' </summary>
    Private Sub InserisciLinkNota(Dizionario As JObject)
        Dim VS As New FSceltaSuVGriglia
        VS.Text = NT.TR("NOTE")
        AddHandler VS.ControllaValori, AddressOf Controllacampilink
        ' Cleared on each call so the list holds only the two keys ETICHETTA and NOTA, without
        ' duplicates from earlier calls.
        listavalorilink.Clear()
        listavalorilink.Add("ETICHETTA")
        listavalorilink.Add("NOTA")
        VS.AggiungiRiga(NT.TR("TEXT"), "ETICHETTA", FSceltaSuVGriglia.TipoRiga.Testo, Nothing)
        Dim eNOTA As EditorRow = VS.AggiungiRiga(NT.TR("NOTE"), "NOTA", FSceltaSuVGriglia.TipoRiga.Note, Nothing)
        VS.AggiungiRiga(NT.TR("DISPLAYABLE"), "PERMESSI", FSceltaSuVGriglia.TipoRiga.CategorieUtenti, Nothing)

        If Not IsNothing(Dizionario) Then
            If Dizionario.ContainsKey("note") Then VS.Valore("NOTA") = Dizionario("note").ToString
            If Dizionario.ContainsKey("displayable") Then VS.Valore("PERMESSI") = DB.GeneraStringaCategorieUtenti(NT.Sistema, Dizionario("displayable"))
        End If

        eNOTA.Height = 100
        VS.Height = 300

        VS.ShowDialog()

        ' Closing the dialog with X discards everything entered.
        If Not VS.ChiusoConX Then
            Dim Etichetta As String = VS.Valore("ETICHETTA")
            Dim Nota As String = VS.Valore("NOTA")
            Dim cims = "}"
            ' Without categories the JSON simply closes; otherwise a displayable member holding
            ' the bitwise value from DB.GeneraBitWiseCategorieUtenti is appended before the brace.
            If VS.Valore("PERMESSI") <> "" Then
                cims = ", &quot;displayable&quot;:" & DB.GeneraBitWiseCategorieUtenti(NT.Sistema, VS.Valore("PERMESSI")) & "}"
            End If

            ' An empty label or an empty note inserts nothing.
            If Etichetta = "" Or Nota = "" Then
            Else
                Dim Doc As Document = TextEdit1.Document
                Dim R As DocumentPosition = Doc.Range.Start
                ' The label is inserted at the caret, and the range this returns becomes the
                ' hyperlink's visible text.
                Dim sr As DocumentRange = Doc.InsertText(Doc.CaretPosition, Etichetta)
                Dim l As Hyperlink = Doc.Hyperlinks.Create(sr)
                Dim notal As String = System.Net.WebUtility.HtmlEncode(Newtonsoft.Json.JsonConvert.ToString(Nota))
                ' The link target is JSON written with &quot; entities so it survives inside the
                ' HTML href. The note is written as a quoted JSON string and then HTML-encoded, so a note "a&b" becomes "a&amp;b".
                ' The closing brace comes from cims.
                l.NavigateUri = "nios://{&quot;type&quot;:1,&quot;note&quot;:" & notal & ",&quot;icon&quot;:0" & cims
            End If
        End If
        ' Disposed only after all values have been read, whether or not a link was inserted.
        VS.Dispose()
    End Sub

    Private Sub BarButtonItem4_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles BarButtonItem4.ItemClick
        InserisciLinkLink(Nothing)
    End Sub
End Class
