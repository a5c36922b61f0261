' A user control with a label above an image editor, used as a form field that holds one image.
' The IControlloCampo members pass layout, colours and fonts through to the child controls or to
' backing fields. Clicking the editor's context button with Tag 0 branches on the field value. An
' empty value opens an editable FFirma dialog, stores a JSON reference in the value and in
' ElencoCampi, queues a pending insertion in Dettaglio.ElencoTEMPFile and raises CambioValore. A
' non-empty value shows the stored or pending image. On a cloud system with no local copy, it
' offers a popup whose answer PremoBottonePOP handles by downloading, storing and showing the
' image.
Imports DevExpress.XtraBars
Imports Newtonsoft.Json
Friend Class CFirma

    Implements IControlloCampo

    Private _PaginaTab As DevExpress.XtraTab.XtraTabPage = Nothing
    Private _ContenitoreScroll As DevExpress.XtraEditors.XtraScrollableControl = Nothing
    Public Event CampoLasciato(Campo As CDati.CCampoControllo) Implements IControlloCampo.CampoLasciato
    Private _Cella As CCella = Nothing
    ''' <summary>
    ''' Only stored and returned by this control; -1 is its value until a caller sets it.
    ''' </summary>
    Private _AltezzaControllo As Integer = -1
    ''' <summary>
    ''' Read by the Paint handler on each repaint, so setting ColoreBordo takes effect on the next
    ''' repaint.
    ''' </summary>
    Private _ColoreBordo As Drawing.Color = MMain.NT.ColoreBordoControllo
    Private _Dettaglio As IDettaglio = Nothing
    Private _Chiave As String = ""
    Private _Bloccato As Boolean = False
    Public Event CambioValore(Campo As CDati.CCampoControllo) Implements IControlloCampo.CambioValore
    Private _Obbligatorio As Boolean = False
    ''' <summary>
    ''' Once this control has captured an image, this holds a JSON string with the keys gguidfile,
    ''' nomefile and tid. The click handler tests it against "" to choose between a first capture
    ''' and viewing an existing image.
    ''' </summary>
    Private _ValoreCampo As Object
    Private _Campo As New CDati.CCampoControllo
    Private _ElencoCampi As New Dictionary(Of String, CDati.CCampoControllo)
    Private _Etichetta As String = ""

    ''' <summary>
    ''' True when the current image is a pending insertion in Dettaglio.ElencoTEMPFile that is not
    ''' yet saved. It decides whether the dialog opens for editing or read-only.
    ''' </summary>
    Private NuovaFirma As Boolean = False
    ''' <summary>
    ''' Key of the ElencoTEMPFile entry this instance created. It starts empty and is assigned only
    ''' when a new image is captured, so the pending-insertion lookup matches only entries made by
    ''' this instance.
    ''' </summary>
    Private GuidFile As String = ""

    Public Property PaginaTab As DevExpress.XtraTab.XtraTabPage Implements IControlloCampo.PaginaTab
        Get
            Return _PaginaTab
        End Get
        Set(value As DevExpress.XtraTab.XtraTabPage)
            _PaginaTab = value
        End Set
    End Property

    ''' <summary>
    ''' Lets MMain.NT.TabCampo handle this control before the editor takes focus; TextEdit1_GotFocus
    ''' then runs FocusCampo with the scroll container.
    ''' </summary>
    Public Sub ImpostaFocus() Implements IControlloCampo.ImpostaFocus
        MMain.NT.TabCampo(Me)
        TextEdit1.Focus()
    End Sub

    Public Property ContenitoreScroll As DevExpress.XtraEditors.XtraScrollableControl Implements IControlloCampo.ContenitoreScroll
        Get
            Return _ContenitoreScroll
        End Get
        Set(value As DevExpress.XtraEditors.XtraScrollableControl)
            _ContenitoreScroll = value
        End Set
    End Property

    ''' <summary>
    ''' The getter reports the editor's visibility. The setter acts only on False, handing both
    ''' child controls to the NT styling routine; assigning True changes nothing here.
    ''' </summary>
    Public Property Visualizzabile As Boolean Implements IControlloCampo.Visualizzabile
        Get
            Return TextEdit1.Visible
        End Get
        Set(value As Boolean)
            If value = False Then
                MMain.NT.StileControlloCampoNONVisualizzabile(TextEdit1, LabelControl1, Me)
            End If
        End Set
    End Property
    ''' <summary>
    ''' Draws a solid one-colour border around DisplayRectangle using the current _ColoreBordo.
    ''' </summary>
    Private Sub BordoControllo_Paint(sender As Object, e As PaintEventArgs) Handles MyBase.Paint
        ControlPaint.DrawBorder(e.Graphics, DisplayRectangle, _ColoreBordo, ButtonBorderStyle.Solid)
    End Sub
    Public Property HeightC As Integer Implements IControlloCampo.HeightC
        Get
            Return Height
        End Get
        Set(value As Integer)
            Height = value
        End Set
    End Property

    Public Property WidthC As Integer Implements IControlloCampo.WidthC
        Get
            Return Width
        End Get
        Set(value As Integer)
            Width = value
        End Set
    End Property

    Public Property TopC As Integer Implements IControlloCampo.TopC
        Get
            Return Top
        End Get
        Set(value As Integer)
            Top = value
        End Set
    End Property

    Public Property LeftC As Integer Implements IControlloCampo.LeftC
        Get
            Return Left
        End Get
        Set(value As Integer)
            Left = value
        End Set
    End Property

    Public Property AnchorC As AnchorStyles Implements IControlloCampo.AnchorC
        Get
            Return Anchor
        End Get
        Set(value As AnchorStyles)
            Anchor = value
        End Set
    End Property
    Public Property Margini As Padding Implements IControlloCampo.Margini
        Get
            Return Margin
        End Get
        Set(value As Padding)
            Margin = value
        End Set
    End Property
    Public Property DockC As DockStyle Implements IControlloCampo.DockC
        Get
            Return Dock
        End Get
        Set(value As DockStyle)
            Dock = value
        End Set
    End Property
    Public Property Cella As CCella Implements IControlloCampo.Cella
        Get
            Return _Cella
        End Get
        Set(value As CCella)
            _Cella = value
        End Set
    End Property

    Public Property AltezzaControllo As Integer Implements IControlloCampo.AltezzaControllo
        Get
            Return _AltezzaControllo
        End Get
        Set(value As Integer)
            _AltezzaControllo = value
        End Set
    End Property

    Public Property ColoreCampo As Drawing.Color Implements IControlloCampo.ColoreCampo
        Get
            Return TextEdit1.ForeColor
        End Get
        Set(value As Drawing.Color)
            TextEdit1.ForeColor = value
        End Set
    End Property

    Public Property ColoreEtichetta As Drawing.Color Implements IControlloCampo.ColoreEtichetta
        Get
            Return LabelControl1.ForeColor
        End Get
        Set(value As Drawing.Color)
            LabelControl1.ForeColor = value
        End Set
    End Property

    Public Property ColoreBordo As Drawing.Color Implements IControlloCampo.ColoreBordo
        Get
            Return _ColoreBordo
        End Get
        Set(value As Drawing.Color)
            _ColoreBordo = value
        End Set
    End Property

    Public Property FontEtichetta As Drawing.Font Implements IControlloCampo.FontEtichetta
        Get
            Return LabelControl1.Font
        End Get
        Set(value As Drawing.Font)
            LabelControl1.Font = value
        End Set
    End Property

    Public Property FontCampo As Drawing.Font Implements IControlloCampo.FontCampo
        Get
            Return TextEdit1.Font
        End Get
        Set(value As Drawing.Font)
            TextEdit1.Font = value
        End Set
    End Property

    Public Property Dettaglio As IDettaglio Implements IControlloCampo.Dettaglio
        Get
            Return _Dettaglio
        End Get
        Set(value As IDettaglio)
            _Dettaglio = value
        End Set
    End Property
    Public Property ColoreSfondoCampo As Drawing.Color Implements IControlloCampo.ColoreSfondoCampo
        Get
            Return TextEdit1.BackColor
        End Get
        Set(value As Drawing.Color)
            ' The control's own background is set to match the editor's, so the area around the
            ' editor blends in. TextEdit1_Leave later resets it to the editor's appearance colour.
            TextEdit1.BackColor = value
            Me.BackColor = value
        End Set
    End Property

    Public Property Chiave As String Implements IControlloCampo.Chiave
        Get
            Return _Chiave
        End Get
        Set(value As String)
            _Chiave = value
        End Set
    End Property

    Public Property Bloccato As Boolean Implements IControlloCampo.Bloccato
        Get
            Return _Bloccato
        End Get
        Set(value As Boolean)
            _Bloccato = value
        End Set
    End Property

    Public Property Obbligatorio As Boolean Implements IControlloCampo.Obbligatorio
        Get
            Return _Obbligatorio
        End Get
        Set(value As Boolean)
            _Obbligatorio = value
        End Set
    End Property

    ''' <summary>
    ''' BloccoMODATT is held in _Bloccato only while the value is assigned. _Bloccato goes back to
    ''' what it held before once the setter returns.
    ''' </summary>
    Public Property ValoreCampo(BloccoMODATT As Boolean) As Object Implements IControlloCampo.ValoreCampo
        Get
            Return _ValoreCampo
        End Get
        Set(value As Object)
            Dim bBloccatoPrecedente As Boolean = _Bloccato
            _Bloccato = BloccoMODATT
            _ValoreCampo = value
            _Bloccato = bBloccatoPrecedente
        End Set
    End Property

    Public Property Editabile As Boolean Implements IControlloCampo.Editabile
        Get
            Return TextEdit1.Enabled
        End Get
        Set(value As Boolean)
            TextEdit1.Enabled = value
        End Set
    End Property

    Public Property Campo As CDati.CCampoControllo Implements IControlloCampo.Campo
        Get
            Return _Campo
        End Get
        Set(value As CDati.CCampoControllo)
            ' Each assignment re-runs the NT styling with the new field description, so styling
            ' follows whichever field is attached.
            _Campo = value
            MMain.NT.StileControlloCampoMobile(TextEdit1, LabelControl1, _Campo, Me)
        End Set
    End Property

    Public Property ElencoCampi As Dictionary(Of String, CDati.CCampoControllo) Implements IControlloCampo.ElencoCampi
        Get
            Return _ElencoCampi
        End Get
        Set(value As Dictionary(Of String, CDati.CCampoControllo))
            _ElencoCampi = value
        End Set
    End Property

    Public Sub New()

        InitializeComponent()
        ' Must follow InitializeComponent, because the NT setup works on the child controls it
        ' creates.
        MMain.NT.InizializzaControlloCampo(TextEdit1, LabelControl1, Me)

    End Sub
    Public Property Etichetta As String Implements IControlloCampo.Etichetta
        Get
            Return _Etichetta
        End Get
        Set(ByVal Value As String)
            _Etichetta = Value
            ' The asterisk is added only at assignment time, so Obbligatorio must be set before
            ' Etichetta: with Obbligatorio True, "Nome" becomes "Nome*". Setting Obbligatorio
            ' afterwards does not update the label.
            If _Obbligatorio Then _Etichetta = _Etichetta & "*"
            LabelControl1.Text = _Etichetta
            ' A blank label is hidden, and nothing in this control makes it visible again, even if
            ' a later assignment is non-blank.
            If Trim(_Etichetta) = "" Then LabelControl1.Visible = False
        End Set
    End Property
    Public Property VisibleC As Boolean Implements IControlloCampo.VisibleC
        Get
            Return Visible
        End Get
        Set(value As Boolean)
            Visible = value
        End Set
    End Property
    ''' <summary>
    ''' Lays out the children on each resize. The editor is inset 1 pixel at the left, right and
    ''' bottom and starts at y=18, so a control 100 pixels tall gets an editor 81 pixels tall. The
    ''' 16-pixel label sits at y=2 in the strip above the editor.
    ''' </summary>
    Private Sub CTesto_Resize(sender As Object, e As EventArgs) Handles MyBase.Resize
        TextEdit1.Left = 1
        TextEdit1.Width = Width - 2
        TextEdit1.Top = 18
        TextEdit1.Height = Height - TextEdit1.Top - 1
        'resize della label che contiene il campo di testo
        LabelControl1.Height = 16
        LabelControl1.Left = 5
        LabelControl1.Width = TextEdit1.Width
        LabelControl1.Top = 2
        LabelControl1.Appearance.Options.UseTextOptions = True
        LabelControl1.Appearance.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Top
    End Sub

    Private Sub TextEdit1_GotFocus(sender As Object, e As EventArgs) Handles TextEdit1.GotFocus
        MMain.NT.FocusCampo(Me, TextEdit1, _ContenitoreScroll)
    End Sub

    ''' <summary>
    ''' Clicking the label moves focus to the editor, but only while the editor is visible.
    ''' </summary>
    Private Sub LabelControl1_Click(sender As Object, e As EventArgs) Handles LabelControl1.Click
        If TextEdit1.Visible Then TextEdit1.Focus()
    End Sub

    ''' <summary>
    ''' When the editor loses focus, the container's background goes back to the editor's appearance
    ''' colour.
    ''' </summary>
    Private Sub TextEdit1_Leave(sender As Object, e As EventArgs) Handles TextEdit1.Leave
        Me.BackColor = TextEdit1.Properties.Appearance.BackColor
    End Sub

    Private Sub TextEdit1_ContextButtonClick(sender As Object, e As DevExpress.Utils.ContextItemClickEventArgs) Handles TextEdit1.ContextButtonClick
        Try
            ' Only a context item tagged 0 does anything; clicks on items with other tags fall
            ' through with no effect.
            If e.Item.Tag = 0 Then
                'Cancellazione Firma
                NuovaFirma = False
                ' A non-empty value means an image reference already exists; an empty value goes
                ' to the first-capture branch further down.
                If _ValoreCampo <> "" Then
                    ' Backslashes are doubled before parsing, so each "\" in the stored text
                    ' reaches the JSON parser as an escaped literal backslash.
                    Dim Valori As Dictionary(Of String, Object) = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(Replace(_ValoreCampo, "\", "\\"))
                    ' Fetches the stored bytes for the gguidfile key from the field's table;
                    ' Nothing means there is no local copy.
                    Dim FileDaControllare As Byte() = MMain.DB.RecuperaFile(MMain.NT.Sistema, _Campo.NomeTabella, Valori("gguidfile").ToString)
                    ' A matching entry marked Inserimento means the image was captured in this
                    ' session and is still waiting to be saved.
                    If Dettaglio.ElencoTEMPFile.ContainsKey(GuidFile) AndAlso Dettaglio.ElencoTEMPFile.Item(GuidFile).Operazione = CDati.CTEMPFile.TipoOperazione.Inserimento Then
                        NuovaFirma = True
                    End If
                    ' The image is neither stored locally nor pending, so it has to come from
                    ' elsewhere or be shown from the editor's current image.
                    If IsNothing(FileDaControllare) And Not NuovaFirma Then
                        'Scarico l'immagine
                        If MMain.NT.Sistema.Cloud Then
                            ' Rebuilds the shared popup with a prompt and two items. Their Tag
                            ' arrays hold SCARICASI or SCARICANO, and both items go to
                            ' PremoBottonePOP, which reads only the first array element.
                            MMain.FM.ResettaPopMenu()
                            MMain.FM.AggiungiTestoPopMenu(MMain.NT.TR("IMAGECLOUD?"), My.Resources.Resources.diskette32, True)
                            AddHandler MMain.FM.AggiungiVocePopMenu(MMain.NT.TR("YES"), {"SCARICASI"}, My.Resources.Resources.checkmark32, True).ItemClick, AddressOf PremoBottonePOP
                            AddHandler MMain.FM.AggiungiVocePopMenu(MMain.NT.TR("NO"), {"SCARICANO"}, My.Resources.Resources.close32, True).ItemClick, AddressOf PremoBottonePOP
                            MMain.FM.PM.AddItems(MMain.FM.BottoniMenuPop.ToArray)
                            MMain.FM.PM.ShowPopup(MousePosition)
                        Else
                            ' On a non-cloud system NuovaFirma is False at this point, so the
                            ' dialog opens with Editabile False and just shows the editor's image.
                            Dim FF As New FFirma
                            FF.PictureEdit1.Image = Me.TextEdit1.Image
                            FF.Editabile = NuovaFirma
                            FF.ShowDialog()
                            If NuovaFirma Then
                                Dim NuovaImmagine As Image = FF.ImmagineFirma
                                If Not IsNothing(NuovaImmagine) Then
                                    If Dettaglio.ElencoTEMPFile.ContainsKey(GuidFile) Then
                                        Dettaglio.ElencoTEMPFile.Item(GuidFile).File = NuovaImmagine
                                        TextEdit1.Image = NuovaImmagine
                                    End If
                                End If
                            End If
                            FF.Dispose()
                        End If
                    Else
                        ' When bytes exist, the full image is decoded from them; otherwise, for a
                        ' pending insertion, the image already shown in the editor is used.
                        Dim NuovaImmagine As Image
                        If Not IsNothing(FileDaControllare) Then
                            NuovaImmagine = Image.FromStream(New System.IO.MemoryStream(FileDaControllare))
                        Else
                            NuovaImmagine = TextEdit1.Image
                        End If

                        ' A saved image opens read-only in FImmagine with saving blocked. A
                        ' pending image reopens for editing in FFirma.
                        If Not NuovaFirma Then
                            Dim F As New FImmagine
                            F.BloccaSalvataggio = True
                            F.PictureEdit1.Image = NuovaImmagine
                            F.ShowDialog()
                            F.Dispose()
                        Else
                            Dim FF As New FFirma
                            FF.PictureEdit1.Image = NuovaImmagine
                            FF.Editabile = NuovaFirma
                            FF.ShowDialog()
                            If NuovaFirma Then
                                Dim NuovaImmagine2 As Image = FF.ImmagineFirma
                                If Not IsNothing(NuovaImmagine2) Then
                                    If Dettaglio.ElencoTEMPFile.ContainsKey(GuidFile) Then
                                        ' The redrawn image replaces the pending entry's File
                                        ' under the same GuidFile key, so the queued insertion
                                        ' keeps its reference and only its content changes.
                                        Dettaglio.ElencoTEMPFile.Item(GuidFile).File = NuovaImmagine2
                                        TextEdit1.Image = NuovaImmagine2
                                    End If
                                End If
                            End If
                            FF.Dispose()
                        End If
                    End If
                Else
                    'E' la prima volta che lo usa
                    Dim FF As New FFirma
                    ' First capture: the dialog is always editable. If ImmagineFirma comes back
                    ' Nothing, the value and the temp list stay unchanged.
                    FF.Editabile = True
                    FF.ShowDialog()

                    Dim NuovaImmagine As Image = FF.ImmagineFirma
                    FF.Dispose()
                    If Not IsNothing(NuovaImmagine) Then
                        ' A fresh GUID becomes both the JSON gguidfile and the ElencoTEMPFile key,
                        ' so the Add below does not clash with an existing entry.
                        GuidFile = Guid.NewGuid.ToString
                        Dim OLDGUID As String = ""
                        If _ValoreCampo <> "" Then
                            Dim Valori As Dictionary(Of String, Object) = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(Replace(_ValoreCampo, "\", "\\"))
                            OLDGUID = Valori("gguidfile").ToString
                            If Dettaglio.ElencoTEMPFile.ContainsKey(OLDGUID) Then
                                'Se c'è, lo tolgo
                                Dettaglio.ElencoTEMPFile.Remove(OLDGUID)
                            End If
                        End If

                        ' The serialized result looks like
                        ' {"gguidfile":"<GuidFile>","nomefile":"<guid>","tid":"<guid>"}. nomefile
                        ' and tid are separate new GUIDs, unrelated to GuidFile.
                        Dim DizDettaglio As New Dictionary(Of String, String)
                        DizDettaglio.Add("gguidfile", GuidFile)
                        DizDettaglio.Add("nomefile", Guid.NewGuid.ToString)
                        DizDettaglio.Add("tid", Guid.NewGuid.ToString)

                        ' Assigns through the parameterized setter with False, which holds
                        ' _Bloccato at False only during the assignment.
                        ValoreCampo(False) = JsonConvert.SerializeObject(DizDettaglio)
                        ' Copies the same JSON into this field's ElencoCampi entry. If no entry
                        ' exists for NomeCampo, the lookup throws and the outer Catch shows the
                        ' message.
                        ElencoCampi.Item(_Campo.NomeCampo)(False) = _ValoreCampo

                        TextEdit1.Image = NuovaImmagine
                        ' Queues the image as a pending insertion. File and Thumb both hold the
                        ' full image here, unlike PremoBottonePOP, which stores a scaled
                        ' thumbnail.
                        Dim NuovoElementoFile As New CDati.CTEMPFile
                        NuovoElementoFile.NomeFileIniziale = DizDettaglio("nomefile")
                        NuovoElementoFile.Tipo = CDati.CTEMPFile.TipoFile.Immagine
                        NuovoElementoFile.GGUIDCampo = _Campo.GGUID
                        NuovoElementoFile.Operazione = CDati.CTEMPFile.TipoOperazione.Inserimento
                        NuovoElementoFile.GGUIDRif = GuidFile
                        NuovoElementoFile.GGUIDRifOLD = OLDGUID
                        NuovoElementoFile.NomeCampo = _Campo.NomeCampo
                        NuovoElementoFile.NomeTabella = _Campo.NomeTabella
                        NuovoElementoFile.File = NuovaImmagine
                        NuovoElementoFile.Thumb = TextEdit1.Image
                        Dettaglio.ElencoTEMPFile.Add(GuidFile, NuovoElementoFile)

                        ' Raised only after the value, ElencoCampi and the temp list are all
                        ' updated, so listeners see a consistent state.
                        RaiseEvent CambioValore(_Campo)
                    End If
                End If
            End If
        Catch ex As Exception
            ' Any exception in the handler, including JSON parse or dictionary key errors, is
            ' shown as a message instead of propagating.
            MMain.FM.VisualizzaErrore(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Handler for both popup items. Only a first Tag element of "SCARICASI" does anything;
    ''' "SCARICANO" just lets the menu close.
    ''' </summary>
    Public Sub PremoBottonePOP(sender As Object, e As ItemClickEventArgs)
        'Scarica l'immagine
        If e.Item.Tag(0) = "SCARICASI" Then
            ' Each early Exit Sub below resets the cursor to Default before returning.
            MMain.FM.Cursor = Cursors.WaitCursor
            Dim Valori As Dictionary(Of String, Object) = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(Replace(_ValoreCampo, "\", "\\"))
            Dim S As New CSincro
            ' Downloads the bytes for the gguidfile key through CSincro, using the current
            ' account's entry in AccountMCP. Failures are reported through MMain.Errore.
            Dim FileDaControllare As Byte() = S.ScaricaFile(MMain.NT.AccountMCP.Item(MMain.NT.AccountAttuale), MMain.NT.Sistema, _Campo.NomeTabella, Valori("gguidfile").ToString, False, MMain.Errore)
            ' Nothing together with a code other than "E000" shows the service's own error
            ' message. Nothing or zero bytes with "E000" falls through to the NOIMAGEINDB message
            ' below.
            If IsNothing(FileDaControllare) And MMain.Errore.CodiceErrore <> "E000" Then
                MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                MMain.FM.Cursor = Cursors.Default
                Exit Sub
            End If
            If IsNothing(FileDaControllare) OrElse FileDaControllare.Length = 0 Then
                MMain.FM.VisualizzaErrore(MMain.NT.TR("NOIMAGEINDB"))
                MMain.FM.Cursor = Cursors.Default
                Exit Sub
            End If
            Dim NuovaImmagine As Image = Image.FromStream(New System.IO.MemoryStream(FileDaControllare))
            ' Stores the downloaded image locally under the same gguidfile and nomefile, so a
            ' later click finds it through RecuperaFile and skips the popup. A False result shows
            ' the error and stops.
            If Not MMain.DB.InserisciFile(MMain.NT.Sistema, _Campo.NomeTabella, Valori("gguidfile").ToString, Valori("nomefile").ToString, NuovaImmagine, CDati.CTEMPFile.TipoFile.Immagine, MMain.NT.NTID, MMain.Errore) Then
                MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                MMain.FM.Cursor = Cursors.Default
                Exit Sub
            End If
            ' Queues the image as an insertion keyed by the existing gguidfile with an empty
            ' GGUIDRifOLD, because the reference in the field value is unchanged.
            Dim NuovoElementoFile As New CDati.CTEMPFile
            NuovoElementoFile.NomeFileIniziale = Valori("nomefile").ToString
            NuovoElementoFile.Tipo = CDati.CTEMPFile.TipoFile.Immagine
            NuovoElementoFile.GGUIDCampo = _Campo.GGUID
            NuovoElementoFile.Operazione = CDati.CTEMPFile.TipoOperazione.Inserimento
            NuovoElementoFile.GGUIDRif = Valori("gguidfile").ToString
            NuovoElementoFile.GGUIDRifOLD = ""
            NuovoElementoFile.NomeCampo = _Campo.NomeCampo
            NuovoElementoFile.NomeTabella = _Campo.NomeTabella
            NuovoElementoFile.File = NuovaImmagine
            ' The editor shows a copy scaled to the system's thumbnail size in both dimensions,
            ' and that same scaled image becomes the entry's Thumb.
            TextEdit1.Image = MMain.NT.ScalaImmagine(NuovaImmagine, MMain.NT.Sistema.DimensioneThumb, MMain.NT.Sistema.DimensioneThumb, False)
            NuovoElementoFile.Thumb = TextEdit1.Image
            Dettaglio.ElencoTEMPFile.Add(NuovoElementoFile.GGUIDRif, NuovoElementoFile)
            MMain.FM.Cursor = Cursors.Default

            ' An empty GGUID means the record has no saved row yet, so only the in-memory state is
            ' updated.
            If Dettaglio.GGUID <> "" Then
                'Sovrascriviamo anche le informazioni nel database
                Try
                    Dim Imm As Byte() = MMain.NT.BufferImmagine(TextEdit1.Image)
                    ' The column name is built as "thumb_" plus the field name. For table
                    ' "clienti" and field "firma" this gives UPDATE clienti SET
                    ' thumb_firma=@immagine WHERE gguid=@gguid.
                    Dim StringaSQL As String = "UPDATE " & _Campo.NomeTabella & " SET thumb_" & _Campo.NomeCampo & "=@immagine WHERE gguid=@gguid"
                    ' On SQLServer the named markers become "?", and OleDb binds "?" markers by
                    ' position. The image parameter must therefore be added before the gguid
                    ' parameter.
                    If MMain.NT.Sistema.TipoDB = CDati.TipoDataBase.SQLServer Then
                        StringaSQL = Replace(StringaSQL, "@immagine", "?")
                        StringaSQL = Replace(StringaSQL, "@gguid", "?")
                    End If
                    Dim MyCommand = New System.Data.OleDb.OleDbCommand(StringaSQL, MMain.NT.Sistema.CN)
                    Dim ImmParameter As System.Data.OleDb.OleDbParameter = New System.Data.OleDb.OleDbParameter("@immagine", System.Data.SqlDbType.Image)
                    ImmParameter.Value = Imm
                    MyCommand.Parameters.Add(ImmParameter)
                    MyCommand.Parameters.AddWithValue("@gguid", Dettaglio.GGUID)
                    MyCommand.ExecuteNonQuery()
                    ' Exceptions anywhere in this block are dropped silently. A failed update
                    ' still leaves the local copy and the queued entry in place.
                    MMain.FM.AggiornaAnagrafiche(Dettaglio, MMain.Errore)
                Catch ex As Exception

                End Try
            End If
            ' Finally shows the full downloaded image read-only, with its file name and gguidfile
            ' passed to the viewer.
            Dim F As New FImmagine
            F.BloccaSalvataggio = True
            ' nomefile is copied only when the parsed value contains that key.
            If Valori.ContainsKey("nomefile") Then F.NomeFile = CType(Valori("nomefile"), String)
            F.gguidfile = Valori("gguidfile").ToString
            F.PictureEdit1.Image = NuovaImmagine
            F.ShowDialog()
            F.Dispose()
        End If
    End Sub
End Class
