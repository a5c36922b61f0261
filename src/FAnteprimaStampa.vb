' Shows a TX Text Control document in a print-preview form, from which it can be printed, made
' editable, exported to PDF, Word, RTF or HTML, or attached as a PDF to a mail. A caller copies a
' document in through Testo and may fill ElencoMail, NomeTabella, Dettaglio or RigaDati before the
' user presses the actions button. That button rebuilds a shared popup menu through FM and tags
' each item with an object array whose first slot names the action. Every leaf item routes to
' PremoBottonePOP, which dispatches on that slot. Mail actions go through CreaAllegato, which
' saves the preview as a PDF in the temp folder for CInviaMail to attach.
Imports System.IO
Imports TXTextControl
Imports DevExpress.XtraBars

Friend Class FAnteprimaStampa
    ''' <summary>
    ''' Setting copies the given control's content into the preview through an in-memory buffer in
    ''' the internal Unicode format, so the preview holds its own copy of the text. Orientation and
    ''' page size are copied separately, then one-character pages are trimmed. Getting returns the
    ''' preview control itself.
    ''' </summary>
    Public Property Testo As TextControl
        Get
            Return TestoAnteprima
        End Get
        Set(value As TextControl)
            ' The one-byte array is only a starting value; Save fills tcstream with the serialized
            ' document before Load reads it back.
            Dim tcstream() As Byte = {0}
            value.Save(tcstream, BinaryStreamType.InternalUnicodeFormat)
            TestoAnteprima.Load(tcstream, BinaryStreamType.InternalUnicodeFormat)
            TestoAnteprima.Landscape = value.Landscape
            TestoAnteprima.PageUnit = MeasuringUnit.Millimeter
            TestoAnteprima.PageSize.Width = value.PageSize.Width
            TestoAnteprima.PageSize.Height = value.PageSize.Height

            'Queste righe cercano in fondo al documento, eventuali pagine completamente vuote e le rimuove
            ' in teoria alla fine dovrebbero essere sempre due una vuota e l'originale
            Dim Pagina As PageCollection.PageEnumerator = TestoAnteprima.GetPages.GetEnumerator
            Pagina.MoveNext()
            ' The upper bound is evaluated once, so the loop runs as many times as there were
            ' pages before any deletion. A page of length 0 does not advance the enumerator, so
            ' later passes look at that same page again.
            For I As Integer = 0 To TestoAnteprima.GetPages.Count - 1
                Dim P As Page = Pagina.Current
                ' Only a page of exactly one character is cleared, by deleting that character. The
                ' enumerator is advanced after a deletion too.
                If P.Length = 1 Then
                    ' With P.Start = 120, the character at offset 119 is selected and replaced by
                    ' an empty string.
                    TestoAnteprima.Select(P.Start - 1, 1)
                    TestoAnteprima.Selection.Text = ""
                    Pagina.MoveNext()
                ElseIf P.Length <> 0 Then
                    Pagina.MoveNext()
                End If
            Next
        End Set
    End Property
    ''' <summary>
    ''' Mail addresses offered as recipients; each one adds its own "send to" entry to the actions
    ''' menu.
    ''' </summary>
    Public ElencoMail As New List(Of String)
    ''' <summary>
    ''' Table name used to pick mail templates from so_mails when the actions menu is built.
    ''' </summary>
    Public NomeTabella As String = ""
    ''' <summary>
    ''' Data sources passed to NT.GeneraTemplateMail when a mail is sent with a template.
    ''' </summary>
    Public Dettaglio As IDettaglio = Nothing
    Public RigaDati As DataRow = Nothing
    Public Parametri As New Dictionary(Of String, Object)
    ''' <summary>
    ''' Backing field for Edita; only the property setter applies the layout and edit-mode changes.
    ''' </summary>
    Private _Edita As Boolean = False
    ''' <summary>
    ''' Captions are set through NT.TR after InitializeComponent, which has to run first so the
    ''' buttons exist.
    ''' </summary>
    Public Sub New()
        ' Chiamata richiesta da Progettazione Windows Form.
        InitializeComponent()
        SimpleButton4.Text = NT.TR("PRINTER")
        SimpleButton2.Text = NT.TR("CLOSE")
        SimpleButton1.Text = NT.TR("ACTIONS")
        Text = NT.TR("PRINTPREVIEW")
    End Sub
    ''' <summary>
    ''' True shows the top layout row at height 28 and both rulers and lets the text be changed;
    ''' False collapses that row to 0 and leaves the text selectable only.
    ''' </summary>
    Public Property Edita As Boolean
        Get
            Return _Edita
        End Get
        Set(value As Boolean)
            _Edita = value
            If Edita Then
                TableLayoutPanel1.RowStyles(0).Height = 28
                RulerBar1.Visible = True
                RulerBar2.Visible = True
                TestoAnteprima.EditMode = EditMode.ReadAndWrite
            Else
                TableLayoutPanel1.RowStyles(0).Height = 0
                RulerBar1.Visible = False
                RulerBar2.Visible = False
                TestoAnteprima.EditMode = EditMode.ReadAndSelect
            End If
        End Set
    End Property
    Private Sub FAnteprimaStampa_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        ' After closing, the Testo getter returns Nothing.
        If Not IsNothing(TestoAnteprima) Then
            TestoAnteprima = Nothing
        End If
    End Sub
    Private Sub SimpleButton2_Click(sender As Object, e As EventArgs) Handles SimpleButton2.Click
        Me.Close()
    End Sub
    Private Sub SimpleButton4_Click(sender As Object, e As EventArgs) Handles SimpleButton4.Click
        ' The form caption is passed to Print as the document name.
        TestoAnteprima.Print(Text)
    End Sub
    Private Sub SimpleButton1_Click(sender As Object, e As EventArgs) Handles SimpleButton1.Click
        ' Run before any item is added; the menu is rebuilt on every click from the current Edita,
        ' ElencoMail and template rows.
        FM.ResettaPopMenu()
        Dim BI As BarItem
        Dim ListaExport As New List(Of BarItem)
        ' Only the edit toggle matching the current state is offered; its tag flips Edita in
        ' PremoBottonePOP.
        If Not Edita Then
            BI = FM.AggiungiVocePopMenu(NT.TR("ENABLEPRINTEDIT"), {"EDITASTAMPA"}, My.Resources.Resources.edit32, True)
            AddHandler BI.ItemClick, AddressOf PremoBottonePOP
        Else
            BI = FM.AggiungiVocePopMenu(NT.TR("DISABLEPRINTEDIT"), {"NOEDITASTAMPA"}, My.Resources.Resources.noedit32, True)
            AddHandler BI.ItemClick, AddressOf PremoBottonePOP
        End If
        ' The last argument is True for items placed straight on the menu and False for items
        ' gathered into a list that AggiungiMenuPopMenu turns into a submenu, as with these four
        ' export formats.
        BI = FM.AggiungiVocePopMenu(NT.TR("FORMATPDF"), {"ESPORTAPDF"}, My.Resources.Resources.file_format_pdf32, False)
        AddHandler BI.ItemClick, AddressOf PremoBottonePOP
        ListaExport.Add(BI)
        BI = FM.AggiungiVocePopMenu(NT.TR("FORMATDOC"), {"ESPORTADOC"}, My.Resources.Resources.file_format_doc32, False)
        AddHandler BI.ItemClick, AddressOf PremoBottonePOP
        ListaExport.Add(BI)
        BI = FM.AggiungiVocePopMenu(NT.TR("FORMATRTF"), {"ESPORTARTF"}, My.Resources.Resources.file_format_rtf32, False)
        AddHandler BI.ItemClick, AddressOf PremoBottonePOP
        ListaExport.Add(BI)
        BI = FM.AggiungiVocePopMenu("HTML", {"ESPORTAHTML"}, Nothing, False)
        AddHandler BI.ItemClick, AddressOf PremoBottonePOP
        ListaExport.Add(BI)
        FM.AggiungiMenuPopMenu(NT.TR("EXPORT"), My.Resources.Resources.export32, ListaExport, True)
        Dim ListaTemplateMail As New List(Of Object())
        ' Rows with eli=0 for this table, sorted by name; quotes in NomeTabella are doubled so the
        ' name stays inside the SQL literal. Each row becomes {mailname, gguid, mailwindows},
        ' which is carried whole in the item tag.
        Dim DTT As DataTable = NT.Sistema.Tabella("SELECT * FROM so_mails WHERE tablename='" & Replace(NomeTabella, "'", "''") & "' AND eli=0 ORDER by mailname")
        For Each RT As DataRow In DTT.Rows
            ListaTemplateMail.Add({RT("mailname"), RT("gguid"), RT("mailwindows")})
        Next
        ' Four layouts follow, chosen by whether any template exists and whether ElencoMail has
        ' addresses. Tag slot 1 holds the recipient, empty for none. For template items, slot 2
        ' holds the template row, or Nothing for a mail without a template.
        If ListaTemplateMail.Count = 0 Then
            If ElencoMail.Count = 0 Then
                BI = FM.AggiungiVocePopMenu(NT.TR("SENDVIAMAIL"), {"INVIAMAIL", ""}, My.Resources.Resources.address32, True)
                AddHandler BI.ItemClick, AddressOf PremoBottonePOP
            Else
                ' One generic send item plus one item per address; with two addresses in
                ' ElencoMail the submenu has three entries.
                Dim ListaDestinatari As New List(Of BarItem)
                BI = FM.AggiungiVocePopMenu(NT.TR("SEND"), {"INVIAMAIL", ""}, My.Resources.Resources.address32, False)
                AddHandler BI.ItemClick, AddressOf PremoBottonePOP
                ListaDestinatari.Add(BI)
                For Each Ds As String In ElencoMail
                    BI = FM.AggiungiVocePopMenu(NT.TR("SENDTO") & " " & Ds, {"INVIAMAIL", Ds}, My.Resources.Resources.address32, False)
                    AddHandler BI.ItemClick, AddressOf PremoBottonePOP
                    ListaDestinatari.Add(BI)
                Next
                If ListaDestinatari.Count = 1 Then
                    BI = FM.AggiungiVocePopMenu(NT.TR("SENDVIAMAIL"), {"INVIAMAIL", ""}, My.Resources.Resources.address32, True)
                    AddHandler BI.ItemClick, AddressOf PremoBottonePOP
                Else
                    FM.AggiungiMenuPopMenu(NT.TR("SENDVIAMAIL"), My.Resources.Resources.address_book32, ListaDestinatari, True)
                End If
            End If
        Else
            If ElencoMail.Count = 0 Then
                ' With two templates and no addresses, the submenu holds three entries: the
                ' empty-template one first, then the two templates by name, all without a
                ' recipient.
                Dim ListaTemplate As New List(Of BarItem)
                BI = FM.AggiungiVocePopMenu(NT.TR("TEMPLATEMAILEMPTY"), {"INVIAMAILTEMPLATE", "", Nothing}, My.Resources.Resources.inbox32b, False)
                AddHandler BI.ItemClick, AddressOf PremoBottonePOP
                ListaTemplate.Add(BI)
                For Each ORG As Object() In ListaTemplateMail
                    BI = FM.AggiungiVocePopMenu(ORG(0), {"INVIAMAILTEMPLATE", "", ORG}, My.Resources.Resources.inbox32b, False)
                    AddHandler BI.ItemClick, AddressOf PremoBottonePOP
                    ListaTemplate.Add(BI)
                Next
                FM.AggiungiMenuPopMenu(NT.TR("SENDVIAMAIL"), My.Resources.Resources.address32, ListaTemplate, True)
            Else
                ' Two templates and three addresses give an outer submenu of four entries: one
                ' without a recipient, then one per address. Each opens the same three choices
                ' (empty template and the two templates), tagged with that entry's recipient.
                Dim ListaDestinatari As New List(Of BarItem)
                Dim ListaTemplate As New List(Of BarItem)
                BI = FM.AggiungiVocePopMenu(NT.TR("TEMPLATEMAILEMPTY"), {"INVIAMAILTEMPLATE", "", Nothing}, My.Resources.Resources.inbox32b, False)
                AddHandler BI.ItemClick, AddressOf PremoBottonePOP
                ListaTemplate.Add(BI)
                For Each ORG As Object() In ListaTemplateMail
                    BI = FM.AggiungiVocePopMenu(ORG(0), {"INVIAMAILTEMPLATE", "", ORG}, My.Resources.Resources.inbox32b, False)
                    AddHandler BI.ItemClick, AddressOf PremoBottonePOP
                    ListaTemplate.Add(BI)
                Next
                Dim MenuPadre As BarItem = FM.AggiungiMenuPopMenu(NT.TR("SENDVIAMAIL"), My.Resources.Resources.address32, ListaTemplate, False)
                ListaDestinatari.Add(MenuPadre)
                For Each Ds As String In ElencoMail
                    Dim ListaTemplateMultiplo As New List(Of BarItem)
                    BI = FM.AggiungiVocePopMenu(NT.TR("TEMPLATEMAILEMPTY"), {"INVIAMAILTEMPLATE", Ds, Nothing}, My.Resources.Resources.inbox32b, False)
                    AddHandler BI.ItemClick, AddressOf PremoBottonePOP
                    ListaTemplateMultiplo.Add(BI)
                    For Each ORG As Object() In ListaTemplateMail
                        BI = FM.AggiungiVocePopMenu(ORG(0), {"INVIAMAILTEMPLATE", Ds, ORG}, My.Resources.Resources.inbox32b, False)
                        AddHandler BI.ItemClick, AddressOf PremoBottonePOP
                        ListaTemplateMultiplo.Add(BI)
                    Next
                    Dim MenuPadreMultiplo As BarItem = FM.AggiungiMenuPopMenu(NT.TR("SENDTO") & " " & Ds, My.Resources.Resources.address32, ListaTemplateMultiplo, False)
                    ListaDestinatari.Add(MenuPadreMultiplo)
                Next
                If ListaDestinatari.Count = 1 Then
                    Dim ListaTemplateMultiplo As New List(Of BarItem)
                    BI = FM.AggiungiVocePopMenu(NT.TR("TEMPLATEMAILEMPTY"), {"INVIAMAILTEMPLATE", "", Nothing}, My.Resources.Resources.inbox32b, False)
                    AddHandler BI.ItemClick, AddressOf PremoBottonePOP
                    ListaTemplateMultiplo.Add(BI)
                    For Each ORG As Object() In ListaTemplateMail
                        BI = FM.AggiungiVocePopMenu(ORG(0), {"INVIAMAILTEMPLATE", "", ORG}, My.Resources.Resources.inbox32b, False)
                        AddHandler BI.ItemClick, AddressOf PremoBottonePOP
                        ListaTemplateMultiplo.Add(BI)
                    Next
                    FM.AggiungiMenuPopMenu(NT.TR("SENDVIAMAIL"), My.Resources.Resources.address32, ListaTemplateMultiplo, True)
                Else
                    FM.AggiungiMenuPopMenu(NT.TR("SENDVIAMAIL"), My.Resources.Resources.address_book32, ListaDestinatari, True)
                End If
            End If
        End If

        ' The popup is placed 5 units below the button's bottom-left corner, converted to screen
        ' coordinates.
        If FM.BottoniMenuPop.Count > 0 Then
            FM.PM.AddItems(FM.BottoniMenuPop.ToArray)
            FM.PM.ShowPopup(SimpleButton1.PointToScreen(New Point(0, SimpleButton1.Height + 5)))
        End If
    End Sub
    ''' <summary>
    ''' Saves the preview as a PDF in NT.PercorsoTemp, named after LabelControl1's text with
    ''' forbidden characters replaced, and returns its path. On any failure it fills errore with
    ''' code E369D and the exception message and returns an empty string, which each caller checks
    ''' before attaching.
    ''' </summary>
    Private Function CreaAllegato(ByRef errore As CPocketSell.CErrore) As String
        Try
            Dim NomeFile As String = NT.PercorsoTemp & NT.RimpiazzaCaratteriVietati(LabelControl1.Text) & ".pdf"
            ' An older file with the same name is removed first. A failed delete is ignored here,
            ' and any resulting failure of Save is caught by the outer handler.
            If File.Exists(NomeFile) Then
                Try
                    File.Delete(NomeFile)
                Catch ex As Exception
                End Try
            End If
            TestoAnteprima.Save(NomeFile, StreamType.AdobePDF)
            Return NomeFile
        Catch ex As Exception
            errore.CodiceErrore = "E369D"
            errore.MessaggioErrore = ex.Message
            Return ""
        End Try
    End Function
    ''' <summary>
    ''' Handler for every popup leaf item; Tag(0) picks the action. Exceptions are reported both in
    ''' a message box and through FM.VisualizzaErrore.
    ''' </summary>
    Public Sub PremoBottonePOP(ByVal sender As Object, ByVal e As ItemClickEventArgs)
        Try
            Dim t0 As Object = e.Item.Tag(0)
            Select Case t0
                Case "EDITASTAMPA"
                    Edita = True
                Case "NOEDITASTAMPA"
                    Edita = False
                Case "ESPORTAPDF"
                    Dim sfd As New SaveFileDialog()
                    sfd.Filter = NT.TR("FILETYPEPDF")
                    sfd.Title = NT.TR("NAMEFILEEXPORT")
                    sfd.CheckPathExists = True
                    ' The suggested name is the label text in upper case with forbidden characters
                    ' replaced; the DOC, HTML and RTF cases do the same with their own extension.
                    sfd.FileName = UCase(NT.RimpiazzaCaratteriVietati(LabelControl1.Text)) & ".pdf"
                    ' Show the FileDialog.
                    Dim Risultato As DialogResult = sfd.ShowDialog()
                    ' Cancelling the dialog or clearing the name leaves without saving.
                    If sfd.FileName = "" Or Risultato <> Windows.Forms.DialogResult.OK Then
                        Exit Sub
                    End If
                    TestoAnteprima.Save(sfd.FileName, StreamType.AdobePDF)
                Case "ESPORTADOC"
                    Dim sfd As New SaveFileDialog()
                    sfd.Filter = NT.TR("FILETYPEDOC")
                    sfd.Title = NT.TR("NAMEFILEEXPORT")
                    sfd.CheckPathExists = True
                    sfd.FileName = UCase(NT.RimpiazzaCaratteriVietati(LabelControl1.Text)) & ".doc"
                    ' Show the FileDialog.
                    Dim Risultato As DialogResult = sfd.ShowDialog()
                    If sfd.FileName = "" Or Risultato <> Windows.Forms.DialogResult.OK Then
                        Exit Sub
                    End If
                    TestoAnteprima.Save(sfd.FileName, StreamType.MSWord)
                Case "INVIAMAILTEMPLATE"
                    ' This local array hides the class field Parametri within this Case; slot 1 is
                    ' the recipient and slot 2 the template row or Nothing.
                    Dim Parametri As Object() = e.Item.Tag
                    ' Nothing marks the empty-template entry: the PDF is attached and the popup
                    ' opens with single spaces for both arguments.
                    If IsNothing(Parametri(2)) Then
                        Dim CIM As New CInviaMail
                        CIM.AddRecipientTo(Parametri(1))
                        ' Salvo il file come PDF in cartella temporanea
                        Dim Fileallegato As String = CreaAllegato(Errore)
                        If Fileallegato = "" Then
                            FM.VisualizzaErrore(Errore.MessaggioErrore)
                            Exit Sub
                        End If
                        CIM.AddAttachment(Fileallegato)
                        CIM.SendMailPopup(" ", " ")
                    Else
                        Dim CIM As New CInviaMail
                        CIM.AddRecipientTo(Parametri(1))
                        Dim Fileallegato As String = CreaAllegato(Errore)
                        If Fileallegato = "" Then
                            FM.VisualizzaErrore(Errore.MessaggioErrore)
                            Exit Sub
                        End If
                        CIM.AddAttachment(Fileallegato)

                        ' Default pair when neither data source is set; its two slots feed the two
                        ' arguments of SendMailPopup.
                        Dim DatiTemplate As Object() = {"", ""}
                        If Not IsNothing(Dettaglio) Then
                            DatiTemplate = NT.GeneraTemplateMail(Dettaglio, CType(Parametri(2), Object()), Errore)
                        End If
                        ' Applied after Dettaglio, so RigaDati's result replaces Dettaglio's when
                        ' both are set.
                        If Not IsNothing(RigaDati) Then
                            DatiTemplate = NT.GeneraTemplateMail(RigaDati, CType(Parametri(2), Object()), Errore)
                        End If
                        CIM.SendMailPopup(DatiTemplate(0), DatiTemplate(1))
                    End If
                Case "INVIAMAIL"
                    Dim CIM As New CInviaMail
                    CIM.AddRecipientTo(e.Item.Tag(1))
                    Dim Fileallegato As String = CreaAllegato(Errore)
                    If Fileallegato = "" Then
                        FM.VisualizzaErrore(Errore.MessaggioErrore)
                        Exit Sub
                    End If
                    CIM.AddAttachment(Fileallegato)
                    ' Without a template, the label text is passed as the first argument, with the
                    ' same PDF attachment.
                    CIM.SendMailPopup(LabelControl1.Text, " ")
                Case "ESPORTAHTML"
                    Dim sfd As New SaveFileDialog()
                    sfd.Filter = "html *.html|*.html"
                    sfd.Title = NT.TR("NAMEFILEEXPORT")
                    sfd.CheckPathExists = True
                    sfd.FileName = UCase(NT.RimpiazzaCaratteriVietati(LabelControl1.Text)) & ".html"
                    ' Show the FileDialog.
                    Dim Risultato As DialogResult = sfd.ShowDialog()
                    If sfd.FileName = "" Or Risultato <> Windows.Forms.DialogResult.OK Then
                        Exit Sub
                    End If
                    TestoAnteprima.Save(sfd.FileName, StreamType.HTMLFormat)
                Case "ESPORTARTF"
                    Dim sfd As New SaveFileDialog()
                    sfd.Filter = NT.TR("FILETYPERTF")
                    sfd.Title = NT.TR("NAMEFILEEXPORT")
                    sfd.CheckPathExists = True
                    sfd.FileName = UCase(NT.RimpiazzaCaratteriVietati(LabelControl1.Text)) & ".rtf"
                    ' Show the FileDialog.
                    Dim Risultato As DialogResult = sfd.ShowDialog()
                    If sfd.FileName = "" Or Risultato <> Windows.Forms.DialogResult.OK Then
                        Exit Sub
                    End If
                    TestoAnteprima.Save(sfd.FileName, StreamType.RichTextFormat)
            End Select
        Catch ex As Exception
            MsgBox(ex.Message, vbExclamation, NomeProgramma)
            FM.VisualizzaErrore(ex.Message)
            Exit Sub
        End Try


    End Sub

End Class
