''' <summary>
''' A percentage input field built from a DevExpress text editor and a label, exposed to the rest of
''' the program through IControlloCampo. Assigning Campo styles the editor and sets a numeric "P"
''' mask. ValoreCampo writes a value into the editor and can suppress the change handler while doing
''' so. When the user edits the value, the handler stores it in Campo and raises CambioValore.
''' Leaving the editor, or pressing Enter in it, raises CampoLasciato. Obbligatorio must be set
''' before Etichetta for the required-field asterisk to appear.
''' </summary>
Friend Class CPercentuale
    Implements IControlloCampo

#Region "IControlloCampo"
    'V4
    Private _PaginaTab As DevExpress.XtraTab.XtraTabPage = Nothing
    Public Property PaginaTab As DevExpress.XtraTab.XtraTabPage Implements IControlloCampo.PaginaTab
        Get
            Return _PaginaTab
        End Get
        Set(value As DevExpress.XtraTab.XtraTabPage)
            _PaginaTab = value
        End Set
    End Property
    ''' <summary>
    ''' The NT.TabCampo call comes before the editor takes focus.
    ''' </summary>
    Public Sub ImpostaFocus() Implements IControlloCampo.ImpostaFocus
        NT.TabCampo(Me)
        TextEdit1.Focus()
    End Sub
    'V6
    Private _ContenitoreScroll As DevExpress.XtraEditors.XtraScrollableControl = Nothing
    Public Property ContenitoreScroll As DevExpress.XtraEditors.XtraScrollableControl Implements IControlloCampo.ContenitoreScroll
        Get
            Return _ContenitoreScroll
        End Get
        Set(value As DevExpress.XtraEditors.XtraScrollableControl)
            _ContenitoreScroll = value
        End Set
    End Property
    Public Event CampoLasciato(Campo As CDati.CCampoControllo) Implements IControlloCampo.CampoLasciato

    ''' <summary>
    ''' The getter reads the editor's visibility. The setter acts only on False, so assigning True
    ''' leaves the control as it is.
    ''' </summary>
    Public Property Visualizzabile() As Boolean Implements IControlloCampo.Visualizzabile
        Get
            Return TextEdit1.Visible
        End Get
        Set(ByVal value As Boolean)
            If Not value Then
                NT.StileControlloCampoNONVisualizzabile(TextEdit1, LabelControl1, Me)
            End If
        End Set
    End Property
    ''' <summary>
    ''' The border is drawn around DisplayRectangle with whatever _ColoreBordo holds at the moment
    ''' of painting. Assigning ColoreBordo does not trigger a repaint on its own.
    ''' </summary>
    Private Sub BordoControllo_Paint(sender As Object, e As PaintEventArgs) Handles Me.Paint
        ControlPaint.DrawBorder(e.Graphics, DisplayRectangle, _ColoreBordo, ButtonBorderStyle.Solid)
    End Sub
    ''' <summary>
    ''' HeightC, WidthC, TopC, LeftC, AnchorC, Margini and DockC each pass straight through to the
    ''' control's own layout property of the same meaning.
    ''' </summary>
    Public Property HeightC() As Integer Implements IControlloCampo.HeightC
        Get
            Return Height
        End Get
        Set(ByVal value As Integer)
            Height = value
        End Set
    End Property
    Public Property WidthC() As Integer Implements IControlloCampo.WidthC
        Get
            Return Width
        End Get
        Set(ByVal value As Integer)
            Width = value
        End Set
    End Property
    Public Property TopC() As Integer Implements IControlloCampo.TopC
        Get
            Return Top
        End Get
        Set(ByVal value As Integer)
            Top = value
        End Set
    End Property
    Public Property LeftC() As Integer Implements IControlloCampo.LeftC
        Get
            Return Left
        End Get
        Set(ByVal value As Integer)
            Left = value
        End Set
    End Property
    Public Property AnchorC() As System.Windows.Forms.AnchorStyles Implements IControlloCampo.AnchorC
        Get
            Return Anchor
        End Get
        Set(ByVal value As System.Windows.Forms.AnchorStyles)
            Anchor = value
        End Set
    End Property
    Public Property Margini() As Padding Implements IControlloCampo.Margini
        Get
            Return Margin
        End Get
        Set(ByVal value As Padding)
            Margin = value
        End Set
    End Property
    Public Property DockC() As DockStyle Implements IControlloCampo.DockC
        Get
            Return Dock
        End Get
        Set(ByVal value As DockStyle)
            Dock = value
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
    ''' <summary>
    ''' Starts at -1. Apart from its own getter, nothing in this class reads it.
    ''' </summary>
    Private _AltezzaControllo As Integer = -1
    Public Property AltezzaControllo As Integer Implements IControlloCampo.AltezzaControllo
        Get
            Return _AltezzaControllo
        End Get
        Set(value As Integer)
            _AltezzaControllo = value
        End Set
    End Property
    Public Property ColoreCampo As System.Drawing.Color Implements IControlloCampo.ColoreCampo
        Get
            Return TextEdit1.ForeColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            TextEdit1.ForeColor = value
        End Set
    End Property
    Public Property ColoreEtichetta As System.Drawing.Color Implements IControlloCampo.ColoreEtichetta
        Get
            Return LabelControl1.ForeColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            LabelControl1.ForeColor = value
        End Set
    End Property
    ''' <summary>
    ''' Read by BordoControllo_Paint each time the border is drawn.
    ''' </summary>
    Private _ColoreBordo As System.Drawing.Color = NT.ColoreBordoControllo
    Public Property ColoreBordo As System.Drawing.Color Implements IControlloCampo.ColoreBordo
        Get
            Return _ColoreBordo
        End Get
        Set(ByVal value As System.Drawing.Color)
            _ColoreBordo = value
        End Set
    End Property
    Public Property FontEtichetta As System.Drawing.Font Implements IControlloCampo.FontEtichetta
        Get
            Return LabelControl1.Font
        End Get
        Set(ByVal value As System.Drawing.Font)
            LabelControl1.Font = value
        End Set
    End Property
    Public Property FontCampo As System.Drawing.Font Implements IControlloCampo.FontCampo
        Get
            Return TextEdit1.Font
        End Get
        Set(ByVal value As System.Drawing.Font)
            TextEdit1.Font = value
        End Set
    End Property
    Private _Dettaglio As IDettaglio = Nothing
    Public Property Dettaglio() As IDettaglio Implements IControlloCampo.Dettaglio
        Get
            Return _Dettaglio
        End Get
        Set(ByVal value As IDettaglio)
            _Dettaglio = value
        End Set
    End Property

    ''' <summary>
    ''' Both the editor and the surrounding control take the colour, so the area around the editor
    ''' matches it. The getter returns only the editor's colour.
    ''' </summary>
    Public Property ColoreSfondoCampo As System.Drawing.Color Implements IControlloCampo.ColoreSfondoCampo
        Get
            Return TextEdit1.BackColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            TextEdit1.BackColor = value
            BackColor = value
        End Set
    End Property
    Private _Chiave As String = ""
    Public Property Chiave As String Implements IControlloCampo.Chiave
        Get
            Return _Chiave
        End Get
        Set(ByVal value As String)
            _Chiave = value
        End Set
    End Property
    ''' <summary>
    ''' While True, TextEdit1_EditValueChanged ignores editor changes. No value is copied into Campo
    ''' and CambioValore is not raised.
    ''' </summary>
    Private _Bloccato As Boolean = False
    Public Property Bloccato As Boolean Implements IControlloCampo.Bloccato
        Get
            Return _Bloccato
        End Get
        Set(ByVal value As Boolean)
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
    ''' The getter returns the cached _ValoreCampo rather than reading the editor. That cache is
    ''' refreshed by this setter and by the change handler.
    ''' </summary>
    Public Overloads Property ValoreCampo(BloccoMODATT As Boolean) As Object Implements IControlloCampo.ValoreCampo
        Get
            Return _ValoreCampo
        End Get
        Set(ByVal value As Object)
            ' The flag is raised only for the assignment below, so the EditValueChanged handler
            ' skips the change and CambioValore is not fired. It goes back afterwards to what it was,
            ' so a Bloccato value set from outside survives.
            Dim bBloccatoPrecedente As Boolean = _Bloccato
            _Bloccato = BloccoMODATT
            _ValoreCampo = value
            TextEdit1.EditValue = _ValoreCampo
            _Bloccato = bBloccatoPrecedente
        End Set
    End Property
    ''' <summary>
    ''' String values are converted to Double after dots are replaced with commas. For example
    ''' "12.5" becomes "12,5". CDbl then parses with the current culture, so the result is 12.5 only
    ''' where the comma is the decimal separator. A non-numeric string makes CDbl throw. Any value
    ''' that is not a string is stored as it is.
    ''' </summary>
    Private Sub TextEdit1_EditValueChanged(sender As Object, e As EventArgs) Handles TextEdit1.EditValueChanged
        If Not _Bloccato Then
            _ValoreCampo = TextEdit1.EditValue
            If TypeOf (_ValoreCampo) Is String Then
                _ValoreCampo = CDbl(Replace(_ValoreCampo, ".", ","))
            End If
            ' The value is written through Campo's indexed property with argument False, and then
            ' the event carries that same Campo object.
            Campo(False) = _ValoreCampo
            RaiseEvent CambioValore(Campo)
        End If
    End Sub
    ''' <summary>
    ''' Disabling changes the background to the disabled colour only when the current background
    ''' equals NT.ColoreSfondoCampo. A custom colour set through ColoreSfondoCampo is therefore
    ''' kept. Enabling again does not restore any colour.
    ''' </summary>
    Public Property Editabile As Boolean Implements IControlloCampo.Editabile
        Get
            Return TextEdit1.Enabled
        End Get
        Set(value As Boolean)
            TextEdit1.Enabled = value
            If Not value And BackColor = NT.ColoreSfondoCampo Then
                TextEdit1.BackColor = NT.ColoreDisattivatoCampo
                BackColor = NT.ColoreDisattivatoCampo
            End If
        End Set
    End Property
    ''' <summary>
    ''' Created up front, so Campo is not Nothing before the first assignment.
    ''' </summary>
    Private _Campo As New CDati.CCampoControllo
    Public Property Campo As CDati.CCampoControllo Implements IControlloCampo.Campo
        Get
            Return _Campo
        End Get
        Set(value As CDati.CCampoControllo)
            ' The style is applied first and the mask is set up afterwards, using the new field's
            ' Parametri.
            _Campo = value
            NT.StileControlloCampoMobile(TextEdit1, LabelControl1, _Campo, Me)
            'Maschera di editing
            Dim MAsk As String = "P"
            ' With no "ND" entry, the mask is "P" and Precision is 2. With ND = 3 it becomes "P3"
            ' and Precision 3. With ND = 0, "P0" is reduced to "P" while Precision becomes 0.
            Dim ND As Integer = 2
            If _Campo.Parametri.ContainsKey("ND") Then
                MAsk = "P" & _Campo.Parametri("ND").ToString
                If MAsk = "P0" Then MAsk = "P"
                ND = _Campo.Parametri("ND")
            End If
            TextEdit1.Properties.Mask.MaskType = DevExpress.XtraEditors.Mask.MaskType.Numeric
            TextEdit1.Properties.Mask.EditMask = MAsk
            ' The mask also governs how the value is displayed when the editor is not being
            ' edited.
            TextEdit1.Properties.Mask.UseMaskAsDisplayFormat = True
            TextEdit1.Properties.Precision = ND
        End Set
    End Property
    Private _ElencoCampi As New Dictionary(Of String, CDati.CCampoControllo)
    Public Property ElencoCampi As Dictionary(Of String, CDati.CCampoControllo) Implements IControlloCampo.ElencoCampi
        Get
            Return _ElencoCampi
        End Get
        Set(value As Dictionary(Of String, CDati.CCampoControllo))
            _ElencoCampi = value
        End Set
    End Property
#End Region
    ''' <summary>
    ''' NT.InizializzaControlloCampo is given TextEdit1 and LabelControl1, so it must run after
    ''' InitializeComponent, which creates them.
    ''' </summary>
    Public Sub New()
        ' Chiamata richiesta da Progettazione Windows Form.
        InitializeComponent()
        ' Aggiungere le eventuali istruzioni di inizializzazione dopo la chiamata a InitializeComponent().
        NT.InizializzaControlloCampo(TextEdit1, LabelControl1, Me)

    End Sub

    Private _Etichetta As String = ""
    Public Property Etichetta() As String Implements IControlloCampo.Etichetta
        Get
            Return _Etichetta
        End Get
        Set(ByVal value As String)
            ' The asterisk depends on Obbligatorio at the moment this setter runs. For example,
            ' with Obbligatorio True, "Sconto" becomes "Sconto*". Setting Obbligatorio afterwards
            ' leaves the label unchanged.
            _Etichetta = value
            If _Obbligatorio Then
                _Etichetta = _Etichetta & "*"
            End If
            LabelControl1.Text = _Etichetta
            ' A blank label is hidden, but with Obbligatorio True a blank value becomes "*" and
            ' stays visible. A later non-blank value does not make a hidden label visible again.
            If Trim(_Etichetta) = "" Then
                LabelControl1.Visible = False
            End If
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
    ''' Every resize hands the layout of the editor and label to NT.RidimensionaCampo.
    ''' </summary>
    Private Sub CTesto_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        NT.RidimensionaCampo(TextEdit1, LabelControl1, Me)
    End Sub
    Private Sub TextEdit1_GotFocus(sender As Object, e As EventArgs) Handles TextEdit1.GotFocus
        ' The scroll container is passed along together with the editor. It stays Nothing unless
        ' ContenitoreScroll was assigned.
        NT.FocusCampo(Me, TextEdit1, _ContenitoreScroll)
    End Sub

    ''' <summary>
    ''' Clicking the label moves focus to the editor, but only while the editor is visible.
    ''' </summary>
    Private Sub LabelControl1_Click(sender As Object, e As EventArgs) Handles LabelControl1.Click
        If TextEdit1.Visible Then
            TextEdit1.Focus()
        End If
    End Sub

    Private Sub TextEdit1_Leave(sender As Object, e As EventArgs) Handles TextEdit1.Leave
        ' The control's background is reset to the editor's appearance colour before listeners are
        ' told the field was left.
        BackColor =  TextEdit1.Properties.Appearance.BackColor
        RaiseEvent CampoLasciato(_Campo)
    End Sub

    ''' <summary>
    ''' Enter raises CampoLasciato without focus moving. Leaving the editor afterwards raises it
    ''' again, so a handler can receive the same field twice.
    ''' </summary>
    Private Sub TextEdit1_KeyUp(sender As Object, e As KeyEventArgs) Handles TextEdit1.KeyUp
        If e.KeyCode = Keys.Enter Then
            RaiseEvent CampoLasciato(_Campo)
        End If
    End Sub
End Class
