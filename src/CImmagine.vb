' A DevExpress-based field control that shows a picture for one record field, keeps its value as a
' small JSON text, and lets the user load, delete or view the picture through three context
' buttons on the editor. Loading and deleting do not write to storage directly; they put
' CDati.CTEMPFile records into Dettaglio.ElencoTEMPFile, keyed by the picture identifier stored in
' the JSON under gguidfile, and then raise CambioValore. Viewing takes the full picture from one
' of three places: the thumbnail just loaded, DB.RecuperaFile, or, on a cloud system, a download
' offered through a Yes/No popup that PremoBottonePOP handles; that handler also stores the file
' and refreshes the thumbnail column. Campo must be assigned before the buttons are used, because
' its setter numbers the buttons the click handler dispatches on, and Dettaglio must be set before
' any load or delete.
Imports DevExpress.XtraEditors
Imports Newtonsoft.Json
Imports DevExpress.XtraBars
Imports DevExpress.XtraTab
Imports DevExpress.Utils
Imports System.Drawing
Imports System.Data
Imports System.Data.OleDb
Imports System.IO

''' <summary>
''' Most IControlloCampo members here only pass through to the control's own size and layout or to
''' TextEdit1 and LabelControl1; the picture logic is in LoadImage, the context button handler and
''' PremoBottonePOP.
''' </summary>
Friend Class CImmagine
    Inherits UserControl
    Implements IControlloCampo

#Region "Proprietà standard controlli"
    ''' <summary>
    ''' Becomes True once LoadImage succeeds; from then on the view button shows TextEdit1.Image
    ''' instead of fetching the stored file, since the new picture exists only as a pending entry in
    ''' Dettaglio.ElencoTEMPFile.
    ''' </summary>
    Private caricata As Boolean = False
    Public Property PaginaTab As XtraTabPage = Nothing Implements IControlloCampo.PaginaTab

    Public Sub ImpostaFocus() Implements IControlloCampo.ImpostaFocus
        NT.TabCampo(Me)
        TextEdit1.Focus()
    End Sub

    Private _ContenitoreScroll As XtraScrollableControl = Nothing
    Public Property ContenitoreScroll As XtraScrollableControl Implements IControlloCampo.ContenitoreScroll
        Get
            Return _ContenitoreScroll
        End Get
        Set(value As XtraScrollableControl)
            _ContenitoreScroll = value
        End Set
    End Property
    Public Event CampoLasciato(Campo As CDati.CCampoControllo) Implements IControlloCampo.CampoLasciato

    ''' <summary>
    ''' The getter reads TextEdit1.Visible, while the setter acts only on False, so setting True
    ''' does not make a hidden editor visible again.
    ''' </summary>
    Public Property Visualizzabile As Boolean Implements IControlloCampo.Visualizzabile
        Get
            Return TextEdit1.Visible
        End Get
        Set(ByVal value As Boolean)
            If Not value Then
                NT.StileControlloCampoNONVisualizzabile(TextEdit1, LabelControl1, Me)
            End If
        End Set
    End Property

    Private _ColoreBordo As Color = NT.ColoreBordoControllo
    ''' <summary>
    ''' The border is drawn on every paint with _ColoreBordo; a new ColoreBordo shows at the next
    ''' repaint, as its setter does not invalidate the control.
    ''' </summary>
    Private Sub BordoControllo_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        ControlPaint.DrawBorder(e.Graphics, Me.DisplayRectangle, _ColoreBordo, ButtonBorderStyle.Solid)
    End Sub

    Public Property HeightC As Integer Implements IControlloCampo.HeightC
        Get
            Return Me.Height
        End Get
        Set(value As Integer)
            Me.Height = value
        End Set
    End Property
    Public Property WidthC As Integer Implements IControlloCampo.WidthC
        Get
            Return Me.Width
        End Get
        Set(value As Integer)
            Me.Width = value
        End Set
    End Property
    Public Property TopC As Integer Implements IControlloCampo.TopC
        Get
            Return Me.Top
        End Get
        Set(value As Integer)
            Me.Top = value
        End Set
    End Property
    Public Property LeftC As Integer Implements IControlloCampo.LeftC
        Get
            Return Me.Left
        End Get
        Set(value As Integer)
            Me.Left = value
        End Set
    End Property
    Public Property AnchorC As AnchorStyles Implements IControlloCampo.AnchorC
        Get
            Return Me.Anchor
        End Get
        Set(value As AnchorStyles)
            Me.Anchor = value
        End Set
    End Property
    Public Property Margini As Padding Implements IControlloCampo.Margini
        Get
            Return Me.Margin
        End Get
        Set(value As Padding)
            Me.Margin = value
        End Set
    End Property
    Public Property DockC As DockStyle Implements IControlloCampo.DockC
        Get
            Return Me.Dock
        End Get
        Set(value As DockStyle)
            Me.Dock = value
        End Set
    End Property

    Private _Cella As CCella = Nothing
    Public Property Cella As CCella Implements IControlloCampo.Cella
        Get
            Return _Cella
        End Get
        Set(value As CCella)
            _Cella = value
        End Set
    End Property

    Private _AltezzaControllo As Integer = -1
    Public Property AltezzaControllo As Integer Implements IControlloCampo.AltezzaControllo
        Get
            Return _AltezzaControllo
        End Get
        Set(value As Integer)
            _AltezzaControllo = value
        End Set
    End Property

    Public Property ColoreCampo As Color Implements IControlloCampo.ColoreCampo
        Get
            Return TextEdit1.ForeColor
        End Get
        Set(value As Color)
            TextEdit1.ForeColor = value
        End Set
    End Property
    Public Property ColoreEtichetta As Color Implements IControlloCampo.ColoreEtichetta
        Get
            Return LabelControl1.ForeColor
        End Get
        Set(value As Color)
            LabelControl1.ForeColor = value
        End Set
    End Property
    Public Property ColoreBordo As Color Implements IControlloCampo.ColoreBordo
        Get
            Return _ColoreBordo
        End Get
        Set(value As Color)
            _ColoreBordo = value
        End Set
    End Property
    Public Property FontEtichetta As Font Implements IControlloCampo.FontEtichetta
        Get
            Return LabelControl1.Font
        End Get
        Set(value As Font)
            LabelControl1.Font = value
        End Set
    End Property
    Public Property FontCampo As Font Implements IControlloCampo.FontCampo
        Get
            Return TextEdit1.Font
        End Get
        Set(value As Font)
            TextEdit1.Font = value
        End Set
    End Property

    Private _Dettaglio As IDettaglio = Nothing
    Public Property Dettaglio As IDettaglio Implements IControlloCampo.Dettaglio
        Get
            Return _Dettaglio
        End Get
        Set(value As IDettaglio)
            _Dettaglio = value
        End Set
    End Property
    ''' <summary>
    ''' Also sets the UserControl's own BackColor so the area around the editor matches;
    ''' TextEdit1_Leave later overwrites Me.BackColor with the editor's appearance color.
    ''' </summary>
    Public Property ColoreSfondoCampo As Color Implements IControlloCampo.ColoreSfondoCampo
        Get
            Return TextEdit1.BackColor
        End Get
        Set(value As Color)
            TextEdit1.BackColor = value
            Me.BackColor = value
        End Set
    End Property
    Private _Chiave As String = ""
    Public Property Chiave As String Implements IControlloCampo.Chiave
        Get
            Return _Chiave
        End Get
        Set(value As String)
            _Chiave = value
        End Set
    End Property
    Private _Bloccato As Boolean = False
    Public Property Bloccato As Boolean Implements IControlloCampo.Bloccato
        Get
            Return _Bloccato
        End Get
        Set(value As Boolean)
            _Bloccato = value
        End Set
    End Property
    Public Event CambioValore(Campo As CDati.CCampoControllo) Implements IControlloCampo.CambioValore
    Private _Obbligatorio As Boolean = False
    Public Property Obbligatorio As Boolean Implements IControlloCampo.Obbligatorio
        Get
            Return _Obbligatorio
        End Get
        Set(value As Boolean)
            _Obbligatorio = value
        End Set
    End Property
    Private _ValoreCampo As Object
    ''' <summary>
    ''' After a load the value is a JSON object text with keys gguidfile, nomefile and tid; after a
    ''' delete it is an empty string, and the code here parses it only when it is not empty.
    ''' </summary>
    Public Property ValoreCampo(BloccoMODATT As Boolean) As Object Implements IControlloCampo.ValoreCampo
        Get
            Return _ValoreCampo
        End Get
        Set(value As Object)
            ' _Bloccato takes BloccoMODATT only while the value is assigned and then goes back to
            ' what it was before.
            Dim bBloccatoPrecedente As Boolean = _Bloccato
            _Bloccato = BloccoMODATT
            _ValoreCampo = value
            _Bloccato = bBloccatoPrecedente
        End Set
    End Property
    ''' <summary>
    ''' The getter reads TextEdit1.Enabled, but the setter only hides button 0 (load) and button 1
    ''' (delete) when given False, leaving button 2 (view) usable; True changes nothing.
    ''' </summary>
    Public Property Editabile As Boolean Implements IControlloCampo.Editabile
        Get
            Return TextEdit1.Enabled
        End Get
        Set(value As Boolean)
            If Not value Then
                TextEdit1.Properties.ContextButtons(0).Visibility = ContextItemVisibility.Hidden
                TextEdit1.Properties.ContextButtons(1).Visibility = ContextItemVisibility.Hidden
            End If
        End Set
    End Property
    Private _Campo As New CDati.CCampoControllo
    ''' <summary>
    ''' The setter styles the editor from the new field and then numbers the context buttons 0, 1, 2
    ''' in collection order through Tag; TextEdit1_ContextButtonClick relies on 0 = load, 1 =
    ''' delete, 2 = view, so reordering the buttons changes which action each one runs.
    ''' </summary>
    Public Property Campo As CDati.CCampoControllo Implements IControlloCampo.Campo
        Get
            Return _Campo
        End Get
        Set(value As CDati.CCampoControllo)
            _Campo = value
            NT.StileControlloCampoMobile(TextEdit1, LabelControl1, _Campo, Me)
            Dim Num As Integer = 0
            For Each Bt As ContextButton In TextEdit1.Properties.ContextButtons
                Bt.Tag = Num
                Num += 1
            Next
        End Set
    End Property
    ''' <summary>
    ''' LoadImage writes the new value into the entry under _Campo.NomeCampo, so that key must be
    ''' present before a load.
    ''' </summary>
    Private _ElencoCampi As New Dictionary(Of String, CDati.CCampoControllo)
    Property ElencoCampi As Dictionary(Of String, CDati.CCampoControllo) Implements IControlloCampo.ElencoCampi
        Get
            Return _ElencoCampi
        End Get
        Set(value As Dictionary(Of String, CDati.CCampoControllo))
            _ElencoCampi = value
        End Set
    End Property
#End Region

    Public Sub New()

        ' Chiamata richiesta da Progettazione Windows Form.
        InitializeComponent()
        NT.InizializzaControlloCampo(TextEdit1, LabelControl1, Me)

    End Sub

    Private _Etichetta As String = ""
    ''' <summary>
    ''' Obbligatorio must be set first for the asterisk to appear: with Obbligatorio True, "Foto"
    ''' becomes "Foto*". A blank text hides the label, and this setter never shows it again.
    ''' </summary>
    Public Property Etichetta As String Implements IControlloCampo.Etichetta
        Get
            Return _Etichetta
        End Get
        Set(value As String)
            _Etichetta = value
            If _Obbligatorio Then _Etichetta += "*"
            LabelControl1.Text = _Etichetta
            If Trim(_Etichetta) = "" Then
                LabelControl1.Visible = False
            End If
        End Set
    End Property

    Public Property VisibleC As Boolean Implements IControlloCampo.VisibleC
        Get
            Return Me.Visible
        End Get
        Set(value As Boolean)
            Me.Visible = value
        End Set
    End Property

    ''' <summary>
    ''' Fixed layout with the label 16 pixels high at top 2 and the editor from 18 down to one pixel
    ''' above the bottom edge. Example: a 200 by 100 control gives an editor at left 1 that is 198
    ''' wide and 81 high (100 - 18 - 1).
    ''' </summary>
    Private Sub CTesto_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        '##############################################################
        ' EVENTO SCATENATO AL RIDIMENSIONAMENTO DEL CONTROLLO
        '##############################################################
        'COLLOCO IL CONTROLLO NELLO ANGOLO IN ALTO A SINISTRA DEL CONTROLLO
        TextEdit1.Left = 1
        TextEdit1.Width = Me.Width - 2
        TextEdit1.Top = 18
        TextEdit1.Height = Me.Height - TextEdit1.Top - 1

        LabelControl1.Height = 16
        LabelControl1.Left = 5
        LabelControl1.Width = TextEdit1.Width
        LabelControl1.Top = 2
        LabelControl1.Appearance.Options.UseTextOptions = True
        LabelControl1.Appearance.TextOptions.VAlignment = VertAlignment.Top

    End Sub

    Private Sub TextEdit1_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextEdit1.GotFocus
        NT.FocusCampo(Me, TextEdit1, _ContenitoreScroll)
    End Sub

    Private Sub LabelControl1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LabelControl1.Click
        If TextEdit1.Visible Then TextEdit1.Focus()
    End Sub
    ''' <summary>
    ''' Copies the editor's appearance BackColor to the control when focus leaves, replacing any
    ''' value set through ColoreSfondoCampo.
    ''' </summary>
    Private Sub TextEdit1_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextEdit1.Leave
        Me.BackColor = TextEdit1.Properties.Appearance.BackColor
    End Sub
    ''' <summary>
    ''' Loads a picture from disk and queues it as a pending insert in Dettaglio.ElencoTEMPFile
    ''' under a new gguidfile. On any exception the previous picture is restored and the message
    ''' is shown, so on failure CambioValore is not raised and caricata keeps its old value.
    ''' </summary>
    Sub LoadImage(PercorsoFile As String)
        ' Kept so the Catch can put the old picture back if reading the file or any later step
        ' fails.
        Dim ImmaginePrecedente As Image = TextEdit1.Image
        Try
            ' img is the full-size picture and ends up in Rec.File; a second Bitmap from the same
            ' path is passed to NT.AdattaImmagine, and its result is what the editor shows and
            ' what Rec.Thumb stores.
            Dim img As Image = New Bitmap(PercorsoFile)
            TextEdit1.Image = img
            Dim MAXW As Integer = 0
            Dim MAXH As Integer = 0
            ' The limits come from the field's MAXW and MAXH parameters; a missing key leaves 0
            ' for that side.
            If _Campo.Parametri.ContainsKey("MAXW") Then MAXW = _Campo.Parametri("MAXW")
            If _Campo.Parametri.ContainsKey("MAXH") Then MAXH = _Campo.Parametri("MAXH")
            TextEdit1.Image = NT.AdattaImmagine(New Bitmap(PercorsoFile), MAXH, MAXW)
            ' Each load gets a fresh identifier, so the Add at the end cannot collide with an
            ' earlier entry under that key.
            Dim gguidfile As String = Guid.NewGuid.ToString
            Dim gguidfileOLD As String = ""
            ' When a picture is replaced, the current identifier is parsed out, its pending entry
            ' (if any) is dropped, and it is recorded in GGUIDRifOLD of the new record.
            ' Backslashes are doubled before parsing so each one is read as a literal character
            ' rather than an escape.
            If _ValoreCampo <> "" Then
                gguidfileOLD = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(Replace(_ValoreCampo, "\", "\\"))("gguidfile").ToString
                If Dettaglio.ElencoTEMPFile.ContainsKey(gguidfileOLD) Then
                    Dettaglio.ElencoTEMPFile.Remove(gguidfileOLD)
                End If
            End If
            Dim ValoreJSON As New Dictionary(Of String, String)
            ValoreJSON.Add("gguidfile", gguidfile)
            ValoreJSON.Add("nomefile", NT.SmontaPercorso(PercorsoFile).NomeFileCompleto)
            ValoreJSON.Add("tid", NT.NTID)
            ' Passing False makes _Bloccato False only for the assignment itself, as the property
            ' setter describes.
            ValoreCampo(False) = JsonConvert.SerializeObject(ValoreJSON)
            ' The same value is set on this field's entry in ElencoCampi through its indexer with
            ' False; a missing key throws KeyNotFoundException and ends in the Catch.
            _ElencoCampi(_Campo.NomeCampo)(False) = _ValoreCampo

            Dim Rec As New CDati.CTEMPFile
            Rec.NomeFileIniziale = PercorsoFile
            Rec.Tipo = CDati.CTEMPFile.TipoFile.Immagine
            Rec.GGUIDCampo = _Campo.GGUID
            Rec.Operazione = CDati.CTEMPFile.TipoOperazione.Inserimento
            Rec.GGUIDRif = gguidfile
            Rec.GGUIDRifOLD = gguidfileOLD
            Rec.NomeCampo = _Campo.NomeCampo
            Rec.NomeTabella = _Campo.NomeTabella
            Rec.File = img
            Rec.Thumb = TextEdit1.Image
            ' The record is added only after the value and the field list are updated; caricata
            ' and CambioValore follow only if every step above succeeded.
            Dettaglio.ElencoTEMPFile.Add(gguidfile, Rec)
            caricata = True
            RaiseEvent CambioValore(_Campo)
        Catch ex As Exception
            TextEdit1.Image = ImmaginePrecedente
            If Not IsNothing(FM) Then FM.VisualizzaErrore(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' e.Item.Tag holds the number assigned in the Campo setter; Select Case compares it with 0, 1
    ''' and 2, and any other tag does nothing. Every error ends in FM.VisualizzaErrore when FM is
    ''' set.
    ''' </summary>
    Private Sub TextEdit1_ContextButtonClick(sender As Object, e As ContextItemClickEventArgs) Handles TextEdit1.ContextButtonClick
        Try
            Dim IDAzione As Object = e.Item.Tag
            Select Case IDAzione
                Case 1
                    'CANCELLO
                    If IsNothing(TextEdit1.Image) Then
                        If Not IsNothing(FM) Then FM.VisualizzaErrore(NT.TR("NOIMAGETODELETE"))
                        Exit Sub
                    End If
                    Dim gguidfile As String
                    ' With an empty value the picture and value are cleared and nothing is queued;
                    ' a value carrying a link key is also cleared without a deletion record.
                    If _ValoreCampo <> "" Then
                        Dim VJS As Dictionary(Of String, Object) = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(Replace(_ValoreCampo, "\", "\\"))
                        gguidfile = VJS("gguidfile").ToString
                        If Not VJS.ContainsKey("link") Then
                            ' A pending entry for this identifier is dropped first, so the
                            ' deletion replaces it and Add does not throw on a duplicate key.
                            If Dettaglio.ElencoTEMPFile.ContainsKey(gguidfile) Then Dettaglio.ElencoTEMPFile.Remove(gguidfile)
                            If Not Dettaglio.ElencoTEMPFile.ContainsKey(gguidfile) Then
                                Dim Rec As New CDati.CTEMPFile
                                Rec.NomeFileIniziale = ""
                                Rec.Tipo = CDati.CTEMPFile.TipoFile.Immagine
                                Rec.GGUIDCampo = _Campo.GGUID
                                Rec.Operazione = CDati.CTEMPFile.TipoOperazione.Eliminazione
                                Rec.GGUIDRif = gguidfile
                                Rec.GGUIDRifOLD = ""
                                Rec.NomeCampo = _Campo.NomeCampo
                                Rec.NomeTabella = _Campo.NomeTabella
                                ' The deletion record has no file and no old identifier; it is
                                ' keyed by the same identifier an insert would use, so a delete
                                ' right after a load replaces the pending insert.
                                Dettaglio.ElencoTEMPFile.Add(gguidfile, Rec)
                            End If
                        End If
                    End If
                    ' Runs whichever branch above was taken; CambioValore then tells listeners the
                    ' value is now empty.
                    TextEdit1.Image = Nothing
                    ValoreCampo(False) = ""
                    RaiseEvent CambioValore(_Campo)
                Case 0
                    Dim diag As New OpenFileDialog
                    diag.Filter = NT.TR("IMAGEFILELOAD")
                    diag.Title = NT.TR("SELECTIMAGEOFLOAD")
                    diag.FileName = ""
                    ' And evaluates both sides, so ShowDialog always runs first; the second check
                    ' rejects an empty file name even when the result is OK.
                    If (diag.ShowDialog = DialogResult.OK) And diag.FileName <> "" Then
                        'CARICA IMMAGINE
                        LoadImage(diag.FileName)
                    End If

                Case 2
                    ' Viewing needs NT.Sistema; without it the click does nothing and shows no
                    ' message.
                    If Not IsNothing(NT.Sistema) Then
                        If _ValoreCampo = "" Then
                            If Not IsNothing(FM) Then FM.VisualizzaErrore(NT.TR("NOIMAGEUPLOAD"))
                            Exit Sub
                        End If
                        Dim VJS As Dictionary(Of String, Object) = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(Replace(_ValoreCampo, "\", "\\"))
                        ' When caricata is False, the bytes come from DB.RecuperaFile using the
                        ' table name and the stored identifier, and they are decoded into a full
                        ' image for the viewer.
                        If Not caricata Then
                            'RECUPERA IMMAGINE DAL DB
                            Dim B As Byte() = DB.RecuperaFile(NT.Sistema, _Campo.NomeTabella, VJS("gguidfile").ToString)
                            ' When no bytes come back on a cloud system, a popup asks whether to
                            ' download and PremoBottonePOP handles the answer; otherwise the
                            ' viewer shows the picture currently in the editor.
                            If IsNothing(B) Then
                                If NT.Sistema.Cloud Then
                                    FM.ResettaPopMenu()
                                    FM.AggiungiTestoPopMenu(NT.TR("IMAGECLOUD?"), My.Resources.Resources.diskette32)
                                    ' Each item's tag is an array whose first element names the
                                    ' action, which PremoBottonePOP reads as Tag(0); handlers are
                                    ' attached each time the popup is built.
                                    AddHandler FM.AggiungiVocePopMenu(NT.TR("YES"), New Object() {"SCARICASI"}, My.Resources.Resources.checkmark32).ItemClick, AddressOf PremoBottonePOP
                                    AddHandler FM.AggiungiVocePopMenu(NT.TR("NO"), New Object() {"SCARICANO"}, My.Resources.Resources.close32).ItemClick, AddressOf PremoBottonePOP
                                    FM.PM.AddItems(FM.BottoniMenuPop.ToArray)
                                    FM.PM.ShowPopup(MousePosition)
                                Else
                                    Dim Immagine As New FImmagine
                                    If VJS.ContainsKey("nomefile") Then Immagine.NomeFile = VJS("nomefile")
                                    Immagine.PictureEdit1.Image = TextEdit1.Image
                                    Immagine.ShowDialog()
                                    Immagine.Dispose()
                                End If
                            Else
                                Dim IMG As Image = System.Drawing.Image.FromStream(New IO.MemoryStream(B))
                                Dim Immagine As New FImmagine
                                If VJS.ContainsKey("nomefile") Then Immagine.NomeFile = VJS("nomefile")
                                Immagine.gguidfile = VJS("gguidfile").ToString
                                Immagine.PictureEdit1.Image = IMG
                                Immagine.ShowDialog()
                                Immagine.Dispose()
                            End If
                        Else
                            ' The caricata branch shows TextEdit1.Image, the reduced picture set
                            ' by LoadImage, and passes no gguidfile to the viewer.
                            Dim Immagine As New FImmagine
                            If VJS.ContainsKey("nomefile") Then Immagine.NomeFile = VJS("nomefile")
                            Immagine.PictureEdit1.Image = TextEdit1.Image
                            Immagine.ShowDialog()
                            Immagine.Dispose()
                        End If
                    End If
            End Select
        Catch ex As Exception
            If Not IsNothing(FM) Then FM.VisualizzaErrore(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Runs from the popup built in the view branch: "SCARICASI" downloads, stores and shows the
    ''' picture, and "SCARICANO" does nothing. Each failure path returns the cursor to the default.
    ''' </summary>
    Sub PremoBottonePOP(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs)
        Try
            Dim IDAzione As Object = e.Item.Tag(0)
            Select Case IDAzione
                Case "SCARICASI"
                    FM.Cursor = Cursors.WaitCursor
                    ' The value is parsed again from the current _ValoreCampo, so the identifier
                    ' is the one held when the popup item is clicked.
                    Dim VJS As Dictionary(Of String, Object) = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(Replace(_ValoreCampo, "\", "\\"))
                    Dim cs As New CSincro
                    ' Errore is passed in, and its MessaggioErrore is read on failure.
                    Dim Stream As Byte() = cs.ScaricaFile(NT.AccountMCP(NT.AccountAttuale), NT.Sistema, _Campo.NomeTabella, VJS("gguidfile").ToString, False, Errore)
                    ' A missing stream counts as an error whatever the code, so it never
                    ' reaches FromStream.
                    If IsNothing(Stream) Then
                        FM.VisualizzaErrore(Errore.MessaggioErrore)
                        FM.Cursor = Cursors.Default
                        Exit Sub
                    End If
                    Dim IMG As Image = System.Drawing.Image.FromStream(New IO.MemoryStream(Stream))
                    ' The downloaded image is stored under the existing identifier and name before
                    ' any pending record is made; a failure here stops with the error and nothing
                    ' is queued.
                    If Not DB.InserisciFile(NT.Sistema, _Campo.NomeTabella, VJS("gguidfile").ToString, VJS("nomefile").ToString, IMG, CDati.CTEMPFile.TipoFile.Immagine, NT.NTID, Errore) Then
                        FM.VisualizzaErrore(Errore.MessaggioErrore)
                        FM.Cursor = Cursors.Default
                        Exit Sub
                    End If
                    ' The pending insert reuses the existing identifier as its key, so Add throws
                    ' if an entry for it is already queued, and the outer Catch shows that
                    ' message.
                    Dim Rec As New CDati.CTEMPFile
                    Rec.NomeFileIniziale = VJS("nomefile").ToString
                    Rec.Tipo = CDati.CTEMPFile.TipoFile.Immagine
                    Rec.GGUIDCampo = _Campo.GGUID
                    Rec.Operazione = CDati.CTEMPFile.TipoOperazione.Inserimento
                    Rec.GGUIDRif = VJS("gguidfile").ToString
                    Rec.GGUIDRifOLD = ""
                    Rec.NomeCampo = _Campo.NomeCampo
                    Rec.NomeTabella = _Campo.NomeTabella
                    Rec.File = IMG
                    ' The thumbnail is bounded by DimensioneThumb in both dimensions and becomes
                    ' both the editor picture and Rec.Thumb.
                    TextEdit1.Image = NT.ScalaImmagine(IMG, NT.Sistema.DimensioneThumb, NT.Sistema.DimensioneThumb)
                    Rec.Thumb = TextEdit1.Image
                    Dettaglio.ElencoTEMPFile.Add(Rec.GGUIDRif, Rec)
                    FM.Cursor = Cursors.Default
                    ' The thumb_ column is updated now only for a record that already has a GGUID;
                    ' otherwise no update is sent.
                    If Dettaglio.GGUID <> "" Then
                        Try
                            Dim buffer As Byte() = NT.BufferImmagine(TextEdit1.Image)
                            ' The column name is built from the field name; for example, field
                            ' foto in table clienti gives UPDATE clienti SET thumb_foto=@immagine
                            ' WHERE gguid=@gguid.
                            Dim sql As String = "UPDATE " & _Campo.NomeTabella & " SET thumb_" & _Campo.NomeCampo & "=@immagine WHERE gguid=@gguid"
                            ' For SQL Server the named markers become "?"; OleDb binds these by
                            ' position, so the parameters must be added in the same order as the
                            ' markers, picture first and then gguid.
                            If NT.Sistema.TipoDB = CDati.TipoDataBase.SQLServer Then
                                sql = Replace(sql, "@immagine", "?")
                                sql = Replace(sql, "@gguid", "?")
                            End If
                            Dim command As New OleDbCommand(sql, NT.Sistema.CN)
                            Dim p As New OleDbParameter("@immagine", SqlDbType.Image)
                            p.Value = buffer
                            command.Parameters.Add(p)
                            Dim pg As New OleDbParameter("@gguid", OleDbType.VarWChar)
                            pg.Value = Dettaglio.GGUID
                            command.Parameters.Add(pg)
                            ' Errors from the update or from FM.AggiornaAnagrafiche are caught and
                            ' ignored here, so the viewer below still opens.
                            command.ExecuteNonQuery()
                            FM.AggiornaAnagrafiche(Dettaglio, Errore)
                        Catch ex As Exception
                        End Try

                    End If
                    ' The viewer gets the full downloaded image together with its identifier.
                    Dim Immagine As New FImmagine
                    If VJS.ContainsKey("nomefile") Then Immagine.NomeFile = VJS("nomefile")
                    Immagine.gguidfile = VJS("gguidfile").ToString
                    Immagine.PictureEdit1.Image = IMG
                    Immagine.ShowDialog()
                    Immagine.Dispose()
                Case "SCARICANO"

            End Select
        Catch ex As Exception
            FM.Cursor = Cursors.Default
            FM.VisualizzaErrore(ex.Message)
        End Try
    End Sub

End Class
