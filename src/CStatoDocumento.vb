' Shows a document state as an image combo box with a caption label, and implements
' IControlloCampo so the form can place, style and read it like any other field. Assigning Campo
' reads the field's "state" parameter array. Each entry becomes a combo item with a translated
' description and a colored square image, and its "mov" array is stored by state name. The entry
' flagged as default is selected. A user selection passes through EditValueChanged into
' _ValoreCampo, MovimentazioneAttuale, Campo's value and the CambioValore event, while
' programmatic writes through ValoreCampo can silence that path with _Bloccato.
Imports DevExpress.Charts.Model
Imports FirebirdSql.Data.FirebirdClient
Imports System.Drawing
Imports DevExpress.XtraEditors.Repository
Imports NCalc
Imports DevExpress.Utils.Drawing
Imports DevExpress.XtraBars
Imports DevExpress.XtraEditors.Controls
Imports Newtonsoft.Json.Linq

Friend Class CStatoDocumento
    Implements IControlloCampo

    Private _Etichetta As String = ""
    Private _PaginaTab As DevExpress.XtraTab.XtraTabPage = Nothing
    Private _ContenitoreScroll As DevExpress.XtraEditors.XtraScrollableControl = Nothing
    Private _Cella As CCella = Nothing
    Private _AltezzaControllo As Integer = -1
    ''' <summary>
    ''' Read by the Paint handler on every repaint, so a new ColoreBordo shows only when the control
    ''' next paints.
    ''' </summary>
    Private _ColoreBordo As Color = MMain.NT.ColoreBordoControllo
    Private _Dettaglio As IDettaglio = Nothing
    Private _Chiave As String = ""
    ''' <summary>
    ''' While True, TextEdit1_EditValueChanged does nothing; the ValoreCampo setter raises it only
    ''' for the length of its own write.
    ''' </summary>
    Private _Bloccato As Boolean = False
    Private _Obbligatorio As Boolean = False
    ''' <summary>
    ''' Holds the state name taken from the selected item, a DateTime, or Nothing when the editor is
    ''' cleared.
    ''' </summary>
    Private _ValoreCampo As Object
    ''' <summary>
    ''' Filled by the Campo setter with state name as key; a repeated statename makes Dictionary.Add
    ''' throw.
    ''' </summary>
    Public Movimentazioni As New Dictionary(Of String, JArray)
    ''' <summary>
    ''' Starts empty, takes the default state's "mov" array when Campo is assigned, and is replaced
    ''' on each selection whose value is a key of Movimentazioni.
    ''' </summary>
    Public MovimentazioneAttuale As JArray = New JArray
    Private _Campo As New CDati.CCampoControllo
    Private _ElencoCampi As New Dictionary(Of String, CDati.CCampoControllo)

    Public Property PaginaTab As DevExpress.XtraTab.XtraTabPage Implements IControlloCampo.PaginaTab
        Get
            Return _PaginaTab
        End Get
        Set(value As DevExpress.XtraTab.XtraTabPage)
            _PaginaTab = value
        End Set
    End Property

    ''' <summary>
    ''' Lets MMain.NT handle tabbing for this control before the editor takes focus.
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
    Public Event CampoLasciato As IControlloCampo.CampoLasciatoEventHandler Implements IControlloCampo.CampoLasciato
    ''' <summary>
    ''' The getter reflects the editor's visibility; the setter acts only on False, so assigning
    ''' True changes nothing.
    ''' </summary>
    Public Property Visualizzabile As Boolean Implements IControlloCampo.Visualizzabile
        Get
            Visualizzabile = TextEdit1.Visible
        End Get
        Set(value As Boolean)
            If value = False Then
                MMain.NT.StileControlloCampoNONVisualizzabile(Me.TextEdit1, Me.LabelControl1, Me)
            End If
        End Set
    End Property

    Private Sub BordoControllo_Paint(sender As Object, e As PaintEventArgs) Handles Me.Paint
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
    Public Property Dettaglio As IDettaglio Implements IControlloCampo.Dettaglio
        Get
            Return _Dettaglio
        End Get
        Set(value As IDettaglio)
            _Dettaglio = value
        End Set
    End Property
    ''' <summary>
    ''' Paints both the editor and the host, which keeps Me.BackColor comparable in the Editabile
    ''' setter.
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

    Public Event CambioValore As IControlloCampo.CambioValoreEventHandler Implements IControlloCampo.CambioValore
    Public Property Obbligatorio As Boolean Implements IControlloCampo.Obbligatorio
        Get
            Return _Obbligatorio
        End Get
        Set(value As Boolean)
            _Obbligatorio = value
        End Set
    End Property
    ''' <summary>
    ''' The getter ignores BloccoMODATT and returns the cached value, not the editor's current text.
    ''' </summary>
    Public Property ValoreCampo(ByVal BloccoMODATT As Boolean) As Object Implements IControlloCampo.ValoreCampo
        Get

            Return _ValoreCampo
        End Get
        Set(ByVal value As Object)
            ' BloccoMODATT True makes the EditValueChanged handler ignore this programmatic write.
            ' Afterwards _Bloccato goes back to what Bloccato held before.
            Dim bBloccatoPrecedente As Boolean = _Bloccato
            _Bloccato = BloccoMODATT
            _ValoreCampo = value
            ' When BloccoMODATT is False the handler runs here, reads the value back from the
            ' selected item and raises CambioValore; when True, _ValoreCampo keeps exactly the
            ' object passed in.
            TextEdit1.EditValue = _ValoreCampo
            _Bloccato = bBloccatoPrecedente
        End Set
    End Property
    ''' <summary>
    ''' Turns a user change in the editor into the field's value, the active movement array and a
    ''' CambioValore notification, in that order.
    ''' </summary>
    Private Sub TextEdit1_EditValueChanged(sender As Object, e As EventArgs) Handles TextEdit1.EditValueChanged

        If _Bloccato = False Then
            ' A DateTime is kept as is; any other non-string edit value, including Nothing, leaves
            ' _ValoreCampo unchanged.
            If TypeOf TextEdit1.EditValue Is DateTime Then
                _ValoreCampo = TextEdit1.EditValue
            ElseIf TypeOf TextEdit1.EditValue Is String Then
                ' An empty string clears the value; otherwise the value comes from the selected
                ' item's value (the raw state name), not from its translated description.
                If TextEdit1.EditValue = "" Then
                    _ValoreCampo = Nothing
                Else
                    _ValoreCampo = TextEdit1.SelectedItem.value
                End If
            End If

            ' A value with no matching key keeps the previous MovimentazioneAttuale rather than
            ' clearing it.
            If _ValoreCampo IsNot Nothing AndAlso Movimentazioni.ContainsKey(_ValoreCampo) Then
                MovimentazioneAttuale = Movimentazioni.Item(_ValoreCampo)
            End If
            ' Copied into Campo before the event is raised, so handlers receiving Campo see the
            ' new value.
            Me.Campo.ValoreCampoControllo(False) = _ValoreCampo

            RaiseEvent CambioValore(Me.Campo)
        End If
    End Sub
    ''' <summary>
    ''' Greys the field only when its background still equals the default field color, so custom
    ''' colors survive; enabling again does not restore the original color.
    ''' </summary>
    Public Property Editabile As Boolean Implements IControlloCampo.Editabile
        Get
            Return TextEdit1.Enabled
        End Get
        Set(value As Boolean)
            TextEdit1.Enabled = value
            If value = False And Me.BackColor = MMain.NT.ColoreSfondoCampo Then
                TextEdit1.BackColor = MMain.NT.ColoreDisattivatoCampo
                Me.BackColor = MMain.NT.ColoreDisattivatoCampo
            End If
        End Set
    End Property

    ''' <summary>
    ''' Assigning a field restyles the control and rebuilds the combo items from the field's "state"
    ''' parameter.
    ''' </summary>
    Public Property Campo As CDati.CCampoControllo Implements IControlloCampo.Campo
        Get
            Return _Campo
        End Get
        Set(value As CDati.CCampoControllo)
            _Campo = value
            MMain.NT.StileControlloCampoMobile(TextEdit1, LabelControl1, _Campo, Me)

            ' Both image sizes point at the shared image list in MMain.FM, so ImageIndex values
            ' refer to positions in that list.
            TextEdit1.Properties.LargeImages = MMain.FM.ElencoImmagini
            TextEdit1.Properties.SmallImages = MMain.FM.ElencoImmagini
            TextEdit1.Properties.Items.Clear()

            'riempimento movimentazioni
            If _Campo.Parametri.Count <> 0 Then
                Dim jarr As JArray = _Campo.Parametri("state")
                Dim jobj As JObject
                Dim i As Integer = 0
                Dim puntatore As Integer = 0
                Dim trovato As Integer = -1
                Dim trovatoStato As Integer = -1
                For Each jobj1 As JToken In jarr
                    jobj = jobj1
                    Me.Movimentazioni.Add(jobj.Item("statename").ToString, jobj.Item("mov"))
                    ' Cache key for the state's swatch, e.g. table DOC, field STATO, state Aperto
                    ' gives "DOC|STATO|Aperto", so swatches are shared across controls for the
                    ' same field.
                    Dim NomeImmagine As String = Me.Campo.NomeTabella & "|" & Me.Campo.NomeCampo & "|" & jobj.Item("statename").ToString
                    i = 0
                    trovato = -1
                    ' Linear scan for the key's position; after the loop i equals the number of
                    ' images, which is the index the next appended image receives.
                    For Each key In MMain.FM.ElencoImmagini.Images.Keys
                        If key = NomeImmagine Then
                            trovato = i
                        End If
                        i = i + 1
                    Next
                    Dim newItem As New ImageComboBoxItem
                    newItem.Description = MMain.NT.TRD(jobj.Item("statename").ToString)
                    newItem.value = jobj.Item("statename").ToString
                    Dim ColoreImm As Color = MMain.NT.COLORE(jobj.Item("statecolor"))
                    ' No cached swatch: draw a 16x16 bitmap filled from (1,1), which leaves a
                    ' one-pixel unfilled edge on the top and left.
                    If trovato = -1 Then
                        Dim bmp As New Bitmap(16, 16)
                        Dim g As Graphics = g.FromImage(bmp)
                        Using b As New SolidBrush(ColoreImm)
                            g.FillRectangle(b, 1, 1, 16, 16)
                        End Using
                        g.Dispose()
                        MMain.FM.ElencoImmagini.AddImage(bmp, NomeImmagine)
                        ' With 3 images already in the list, i is 3 and the new swatch, appended
                        ' at position 3, is the one referenced.
                        newItem.ImageIndex = i
                    Else
                        newItem.ImageIndex = trovato
                    End If
                    TextEdit1.Properties.Items.Add(newItem)
                    ' def = 1 marks the default state; if several entries have it the last one
                    ' wins, and if none does trovatoStato stays -1 and nothing is selected.
                    If jobj.Item("def").ToObject(Of Integer)() = 1 Then
                        trovatoStato = puntatore
                        MovimentazioneAttuale = jobj.Item("mov")
                    End If
                    puntatore = puntatore + 1
                Next
                TextEdit1.SelectedIndex = trovatoStato
            End If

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
        ' Questa chiamata è richiesta da Progettazione Windows Form.
        InitializeComponent()
        ' Aggiungi le eventuali istruzioni di inizializzazione successive alla chiamata a InitializeComponent().
        MMain.NT.InizializzaControlloCampo(TextEdit1, LabelControl1, Me)

    End Sub
    ''' <summary>
    ''' The asterisk is added only if Obbligatorio is already True when this is set, so Obbligatorio
    ''' must be assigned first.
    ''' </summary>
    Public Property Etichetta As String Implements IControlloCampo.Etichetta
        Get
            Return _Etichetta
        End Get
        Set(value As String)
            _Etichetta = value
            If _Obbligatorio = True Then
                _Etichetta = _Etichetta & "*"
            End If

            LabelControl1.Text = _Etichetta

            ' A blank caption hides the label, and a later non-blank caption does not make it
            ' visible again.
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
    ''' Layout of the editor and label inside the control is recomputed by MMain.NT on every resize.
    ''' </summary>
    Private Sub CTesto_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        MMain.NT.RidimensionaCampo(TextEdit1, LabelControl1, Me)
    End Sub
    Private Sub TextEdit1_GotFocus(sender As Object, e As EventArgs) Handles TextEdit1.GotFocus
        ' Passes the scroll container so MMain.NT can act on it when the editor gains focus.
        MMain.NT.FocusCampo(Me, TextEdit1, _ContenitoreScroll)
    End Sub

    ''' <summary>
    ''' Clicking the caption moves focus to the editor, but only while the editor is visible.
    ''' </summary>
    Private Sub LabelControl1_Click(sender As Object, e As EventArgs) Handles LabelControl1.Click
        If TextEdit1.Visible = True Then
            TextEdit1.Focus()
        End If
    End Sub

    ''' <summary>
    ''' On leaving, the host background goes back to the editor's appearance color.
    ''' </summary>
    Private Sub TextEdit1_Leave(sender As Object, e As EventArgs) Handles TextEdit1.Leave
        Me.BackColor = TextEdit1.Properties.Appearance.BackColor
    End Sub
End Class
