''' <summary>
''' Shows a fixed caption as one item of a field layout by implementing IControlloCampo, so layout
''' code can place it like any data field. Geometry properties map onto the control's own bounds,
''' and the caption's text, colour and font go to LabelControl2, with Panel1 supplying the
''' background. Most data-related members return fixed defaults (no value, no key, not editable, not
''' mandatory, never locked, always displayable) and discard what is assigned to them. Each resize
''' runs Ridimensiona to lay the label out inside Panel1, and each paint draws a border in
''' _ColoreBordo just outside the padded area.
''' </summary>
Friend Class CEtichetta : Inherits System.Windows.Forms.UserControl : Implements IControlloCampo
    ''' <summary>
    ''' Only stored and returned through PaginaTab; nothing in this class reads it.
    ''' </summary>
    Dim _PaginaTab As DevExpress.XtraTab.XtraTabPage = Nothing

    Public Property PaginaTab As DevExpress.XtraTab.XtraTabPage Implements IControlloCampo.PaginaTab
        Get
            Return _PaginaTab
        End Get

        Set(ByVal value As DevExpress.XtraTab.XtraTabPage)
            _PaginaTab = value
        End Set
    End Property

    ''' <summary>
    ''' Has no body, so asking this control to take focus leaves focus where it is.
    ''' </summary>
    Public Sub ImpostaFocus() Implements IControlloCampo.ImpostaFocus

    End Sub

    ''' <summary>
    ''' Only stored and returned through ContenitoreScroll; this class does not scroll it.
    ''' </summary>
    Dim _ContenitoreScroll As DevExpress.XtraEditors.XtraScrollableControl = Nothing
    Public Property ContenitoreScroll() As DevExpress.XtraEditors.XtraScrollableControl Implements IControlloCampo.ContenitoreScroll
        Get
            Return _ContenitoreScroll
        End Get
        Set(ByVal value As DevExpress.XtraEditors.XtraScrollableControl)
            _ContenitoreScroll = value
        End Set
    End Property


    ''' <summary>
    ''' Nothing in this class raises CampoLasciato, so handlers attached here are never called by
    ''' it.
    ''' </summary>
    Public Event CampoLasciato As IControlloCampo.CampoLasciatoEventHandler Implements IControlloCampo.CampoLasciato
    ''' <summary>
    ''' Always reports True, and assigned values are discarded.
    ''' </summary>
    Public Property Visualizzabile As Boolean Implements IControlloCampo.Visualizzabile
        Get
            Return True
        End Get
        Set(ByVal value As Boolean)

        End Set
    End Property

    Private Sub BordoControllo_Paint(sender As Object, e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        ' The border is drawn one pixel outside DisplayRectangle, so it follows the padding set in the
        ' constructor rather than the outer edge of the control.
        Windows.Forms.ControlPaint.DrawBorder(e.Graphics, Rectangle.Inflate(Me.DisplayRectangle, 1, 1), _ColoreBordo, ButtonBorderStyle.Solid)
    End Sub

    ''' <summary>
    ''' This and the other geometry wrappers below read and write the control's own bounds directly,
    ''' so setting a size also raises Resize and re-runs Ridimensiona.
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
        Set(ByVal value As System.Windows.Forms.AnchorStyles)
            Me.Anchor = value
        End Set
    End Property

    Public Sub New()
        MyBase.New()

        ' Questa chiamata è richiesta dalla finestra di progettazione.
        InitializeComponent()

        ' The padding shrinks DisplayRectangle by MargineControlloW on the left and right and by
        ' MargineControlloH on the top and bottom, which is the rectangle the border is drawn
        ' around.
        Me.Padding = New System.Windows.Forms.Padding(MargineControlloW, MargineControlloH, MargineControlloW, MargineControlloH)

        ' Aggiungere le eventuali istruzioni di inizializzazione dopo la chiamata a InitializeComponent().

    End Sub

    ''' <summary>
    ''' Starts at -1 and is only stored and returned; this class never uses it for its own sizing.
    ''' </summary>
    Dim _AltezzaControllo As Integer = -1

    Public Property AltezzaControllo As Integer Implements IControlloCampo.AltezzaControllo
        Get
            Return _AltezzaControllo
        End Get
        Set(value As Integer)
            _AltezzaControllo = value
        End Set
    End Property

    ''' <summary>
    ''' Always False, and assignments are discarded.
    ''' </summary>
    Public Property Bloccato As Boolean Implements IControlloCampo.Bloccato
        Get
            Return False
        End Get
        Set(value As Boolean)

        End Set
    End Property

    ''' <summary>
    ''' Always returns Nothing, so callers that walk fields must allow for a missing Campo here.
    ''' </summary>
    Public Property Campo As CDati.CCampoControllo Implements IControlloCampo.Campo
        Get
            Return Nothing
        End Get
        Set(value As CDati.CCampoControllo)

        End Set
    End Property

    Dim _Cella As CCella = Nothing


    Public Property Cella As CCella Implements IControlloCampo.Cella
        Get
            Return _Cella
        End Get
        Set(value As CCella)
            _Cella = value
        End Set
    End Property

    Public Property Chiave As String Implements IControlloCampo.Chiave
        Get
            Return ""
        End Get
        Set(value As String)

        End Set
    End Property

    ''' <summary>
    ''' Seeded from NT.ColoreBordoControllo; the setter does not invalidate the control, so a new
    ''' colour only shows at the next repaint.
    ''' </summary>
    Dim _ColoreBordo As Color = NT.ColoreBordoControllo

    Public Property ColoreBordo As Color Implements IControlloCampo.ColoreBordo
        Get
            Return _ColoreBordo
        End Get
        Set(value As Color)
            _ColoreBordo = value
        End Set
    End Property

    ''' <summary>
    ''' ColoreCampo and ColoreEtichetta both target LabelControl2.ForeColor, so whichever is set
    ''' last decides the caption colour.
    ''' </summary>
    Public Property ColoreCampo As Color Implements IControlloCampo.ColoreCampo
        Get
            Return LabelControl2.ForeColor
        End Get
        Set(value As Color)
            LabelControl2.ForeColor = value
        End Set
    End Property

    Public Property ColoreEtichetta As Color Implements IControlloCampo.ColoreEtichetta
        Get
            Return LabelControl2.ForeColor
        End Get
        Set(value As Color)
            LabelControl2.ForeColor = value
        End Set
    End Property

    ''' <summary>
    ''' Colours Panel1 rather than the control itself, so the padded strip outside Panel1 keeps the
    ''' control's own background.
    ''' </summary>
    Public Property ColoreSfondoCampo As Color Implements IControlloCampo.ColoreSfondoCampo
        Get
            Return Panel1.BackColor
        End Get
        Set(value As Color)
            Panel1.BackColor = value
        End Set
    End Property

    Public Property Dettaglio As IDettaglio Implements IControlloCampo.Dettaglio
        Get
            Return Nothing
        End Get
        Set(value As IDettaglio)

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

    Public Property Editabile As Boolean Implements IControlloCampo.Editabile
        Get
            Return False
        End Get
        Set(value As Boolean)

        End Set
    End Property

    ''' <summary>
    ''' Always Nothing; this control carries no field list.
    ''' </summary>
    Public Property ElencoCampi As Dictionary(Of String, CDati.CCampoControllo) Implements IControlloCampo.ElencoCampi
        Get
            Return Nothing
        End Get
        Set(value As Dictionary(Of String, CDati.CCampoControllo))

        End Set
    End Property

    Dim _Etichetta As String = ""
    ''' <summary>
    ''' The getter returns the stored string, not LabelControl2.Text, so reading it gives back
    ''' exactly what was last assigned.
    ''' </summary>
    Public Property Etichetta As String Implements IControlloCampo.Etichetta
        Get
            Return _Etichetta
        End Get
        Set(value As String)
            _Etichetta = value
            LabelControl2.Text = _Etichetta
        End Set
    End Property

    ''' <summary>
    ''' The caption font is set through FontCampo; FontEtichetta below ignores assigned values and
    ''' returns Nothing.
    ''' </summary>
    Public Property FontCampo As Font Implements IControlloCampo.FontCampo
        Get
            Return LabelControl2.Font
        End Get
        Set(value As Font)
            LabelControl2.Font = value
        End Set
    End Property

    Public Property FontEtichetta As Font Implements IControlloCampo.FontEtichetta
        Get
            Return Nothing
        End Get
        Set(value As Font)

        End Set
    End Property

    ''' <summary>
    ''' Maps to Margin, the spacing outside the control, unlike the inner Padding set in the
    ''' constructor.
    ''' </summary>
    Public Property Margini() As System.Windows.Forms.Padding Implements IControlloCampo.Margini
        Get
            Return Me.Margin
        End Get
        Set(ByVal value As System.Windows.Forms.Padding)
            Me.Margin = value
        End Set
    End Property

    Public Property Obbligatorio As Boolean Implements IControlloCampo.Obbligatorio
        Get
            Return False
        End Get
        Set(value As Boolean)

        End Set
    End Property

    ''' <summary>
    ''' Returns Nothing whatever BloccoMODATT is, and assigned values are discarded.
    ''' </summary>
    Public Property ValoreCampo(ByVal BloccoMODATT As Boolean) As Object Implements IControlloCampo.ValoreCampo
        Get
            Return Nothing
        End Get
        Set(value As Object)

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


    ''' <summary>
    ''' Never raised by this class, since the caption has no value to change.
    ''' </summary>
    Public Event CambioValore As IControlloCampo.CambioValoreEventHandler Implements IControlloCampo.CambioValore

    Private Sub CEEtichetta_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        Ridimensiona()
    End Sub

    Private Sub Ridimensiona()
        ' A failing assignment is skipped and the remaining ones still run, so the label may be
        ' left partly positioned.
        On Error Resume Next
        LabelControl2.Left = MargineControlloW
        LabelControl2.Top = 0
        LabelControl2.Height = Panel1.Height
        ' The label is inset by MargineControlloW on both sides; for example, with Panel1 200 wide
        ' and a margin of 5, the label gets Left 5 and Width 190, ending 5 pixels before Panel1's
        ' right edge.
        LabelControl2.Width = Panel1.Width - MargineControlloW * 2
    End Sub
End Class
