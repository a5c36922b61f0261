' Provides a form field control that pairs a caption label with a single-line text editor and
' fulfils the IControlloCampo contract. Layout, color and font properties are forwarded to the
' control itself or to TextEdit1 and LabelControl1. Each edit copies the editor text into the
' stored value and into the Campo object, then raises CambioValore, unless the Bloccato flag is
' set at that moment. CampoLasciato is raised when Enter is released and when the editor loses
' focus. Pressing an editor button passes the current text to Process.Start.
Imports System.Windows.Forms
Imports System.Drawing
Imports DevExpress.XtraEditors

Friend Class CLink
    Inherits UserControl
    Implements IControlloCampo

    Private _PaginaTab As DevExpress.XtraTab.XtraTabPage = Nothing
    Public Property PaginaTab As DevExpress.XtraTab.XtraTabPage Implements IControlloCampo.PaginaTab
        Get
            Return _PaginaTab
        End Get
        Set(ByVal value As DevExpress.XtraTab.XtraTabPage)
            _PaginaTab = value
        End Set
    End Property
    Public Sub ImpostaFocus() Implements IControlloCampo.ImpostaFocus
        NT.TabCampo(Me)
        TextEdit1.Focus()
    End Sub
    Private _ContenitoreScroll As DevExpress.XtraEditors.XtraScrollableControl = Nothing
    Public Property ContenitoreScroll As DevExpress.XtraEditors.XtraScrollableControl Implements IControlloCampo.ContenitoreScroll
        Get
            Return _ContenitoreScroll
        End Get
        Set(ByVal value As DevExpress.XtraEditors.XtraScrollableControl)
            _ContenitoreScroll = value
        End Set
    End Property
    Public Event CampoLasciato(Campo As CDati.CCampoControllo) Implements IControlloCampo.CampoLasciato

    ''' <summary>
    ''' The getter reports the editor's own visibility.
    ''' </summary>
    Public Property Visualizzabile As Boolean Implements IControlloCampo.Visualizzabile
        Get
            Return TextEdit1.Visible
        End Get
        Set(ByVal value As Boolean)
            ' Only False has an effect here; assigning True runs no code, so this property cannot
            ' make the field visible again.
            If Not value Then NT.StileControlloCampoNONVisualizzabile(TextEdit1, LabelControl1, Me)
        End Set
    End Property
    Private Sub BordoControllo_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        ' The border is redrawn in _ColoreBordo on every paint. Setting ColoreBordo does not
        ' invalidate the control, so a new color appears at the next repaint.
        ControlPaint.DrawBorder(e.Graphics, Me.DisplayRectangle, _ColoreBordo, System.Windows.Forms.ButtonBorderStyle.Solid)
    End Sub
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
    Public Property AnchorC() As AnchorStyles Implements IControlloCampo.AnchorC
        Get
            Return Me.Anchor
        End Get
        Set(value As AnchorStyles)
            Me.Anchor = value
        End Set
    End Property
    Public Property Margini() As Padding Implements IControlloCampo.Margini
        Get
            Return Me.Margin
        End Get
        Set(value As Padding)
            Me.Margin = value
        End Set
    End Property
    Public Property DockC() As DockStyle Implements IControlloCampo.DockC
        Get
            Return Me.Dock
        End Get
        Set(value As DockStyle)
            Me.Dock = value
        End Set
    End Property

    Dim _Cella As CCella = Nothing
    Public Property Cella As CCella Implements IControlloCampo.Cella
        Get
            Return _Cella
        End Get
        Set(ByVal value As CCella)
            _Cella = value
        End Set
    End Property

    ''' <summary>
    ''' Starts at -1. Nothing in this class reads it; it is only stored for callers of the
    ''' interface.
    ''' </summary>
    Dim _AltezzaControllo As Integer = -1
    Public Property AltezzaControllo As Integer Implements IControlloCampo.AltezzaControllo
        Get
            Return _AltezzaControllo
        End Get
        Set(ByVal value As Integer)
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
    ''' The value is taken from NT.ColoreBordoControllo once, when the instance is created, and
    ''' afterwards changes only through ColoreBordo.
    ''' </summary>
    Dim _ColoreBordo As System.Drawing.Color = NT.ColoreBordoControllo
    Public Property ColoreBordo As System.Drawing.Color Implements IControlloCampo.ColoreBordo
        Get
            Return _ColoreBordo
        End Get
        Set(ByVal value As System.Drawing.Color)
            _ColoreBordo = value
        End Set
    End Property
    Public Property FontEtichetta As Font Implements IControlloCampo.FontEtichetta
        Get
            Return LabelControl1.Font
        End Get
        Set(ByVal value As Font)
            LabelControl1.Font = value
        End Set
    End Property
    Public Property FontCampo As Font Implements IControlloCampo.FontCampo
        Get
            Return TextEdit1.Font
        End Get
        Set(ByVal value As Font)
            TextEdit1.Font = value
        End Set
    End Property
    Dim _Dettaglio As IDettaglio = Nothing
    Public Property Dettaglio As IDettaglio Implements IControlloCampo.Dettaglio
        Get
            Return _Dettaglio
        End Get
        Set(ByVal value As IDettaglio)
            _Dettaglio = value
        End Set
    End Property
    Public Property ColoreSfondoCampo As System.Drawing.Color Implements IControlloCampo.ColoreSfondoCampo
        Get
            Return TextEdit1.BackColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            ' The control's own background is set too, so the area around the editor, inside the
            ' painted border, matches the field.
            TextEdit1.BackColor = value
            Me.BackColor = value
        End Set
    End Property

    Dim _Chiave As String = ""
    Public Property Chiave As String Implements IControlloCampo.Chiave
        Get
            Return _Chiave
        End Get
        Set(ByVal value As String)
            _Chiave = value
        End Set
    End Property
    Dim _Bloccato As Boolean = False
    Public Property Bloccato As Boolean Implements IControlloCampo.Bloccato
        Get
            Return _Bloccato
        End Get
        Set(ByVal value As Boolean)
            _Bloccato = value
        End Set
    End Property

    Public Event CambioValore(Campo As CDati.CCampoControllo) Implements IControlloCampo.CambioValore

    Dim _Obbligatorio As Boolean = False
    Public Property Obbligatorio As Boolean Implements IControlloCampo.Obbligatorio
        Get
            Return _Obbligatorio
        End Get
        Set(ByVal value As Boolean)
            _Obbligatorio = value
        End Set
    End Property

    Dim _ValoreCampo As Object
    ''' <summary>
    ''' Setting the value with BloccoMODATT True makes the EditValueChanged handler skip, so Campo
    ''' is not updated and CambioValore is not raised. The flag then goes back to what Bloccato held
    ''' before the call.
    ''' </summary>
    Public Property ValoreCampo(BloccoMODATT As Boolean) As Object Implements IControlloCampo.ValoreCampo
        Get
            Return _ValoreCampo
        End Get
        Set(ByVal value As Object)
            Dim bBloccatoPrecedente As Boolean = _Bloccato
            _Bloccato = BloccoMODATT
            ' The original object is kept, so the getter returns it unchanged (for example an
            ' Integer 5) until the user edits the text, after which it holds a String.
            _ValoreCampo = value
            TextEdit1.Text = CStr(_ValoreCampo)
            _Bloccato = bBloccatoPrecedente
        End Set
    End Property
    Private Sub TextEdit1_EditValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextEdit1.EditValueChanged
        If Not _Bloccato Then
            ' A user edit replaces the stored value with the editor text, so ValoreCampo then
            ' returns a String whatever type was set before.
            _ValoreCampo = TextEdit1.Text
            ' This writes the text into the current Campo object through its default indexed
            ' property with argument False. The same object is then passed to CambioValore
            ' listeners.
            Campo(False) = _ValoreCampo
            RaiseEvent CambioValore(Campo)
        End If
    End Sub

    Private Sub TextEdit1_KeyUp(sender As Object, e As KeyEventArgs) Handles TextEdit1.KeyUp
        ' Only Enter triggers the event, on key-up. Focus stays in the editor, so leaving the
        ' field afterwards raises CampoLasciato a second time.
        If e.KeyCode = System.Windows.Forms.Keys.Enter Then
            RaiseEvent CampoLasciato(_Campo)
        End If
    End Sub

    ''' <summary>
    ''' The getter reads ReadOnly, the flag the setter changes.
    ''' </summary>
    Public Property Editabile() As Boolean Implements IControlloCampo.Editabile
        Get
            Return Not TextEdit1.Properties.ReadOnly
        End Get
        Set(ByVal value As Boolean)
            TextEdit1.Properties.ReadOnly = Not value
            ' And evaluates both sides. The disabled color is applied only when the background
            ' still equals NT.ColoreSfondoCampo, so a custom background survives. Example:
            ' background NT.ColoreSfondoCampo with Editabile=False turns grey, but Editabile=True
            ' later leaves it grey.
            If Not value And Me.BackColor = NT.ColoreSfondoCampo Then
                TextEdit1.BackColor = NT.ColoreDisattivatoCampo
                Me.BackColor = NT.ColoreDisattivatoCampo
            End If
        End Set
    End Property

    ''' <summary>
    ''' The default instance created here is never passed to NT.StileControlloCampoMobile; the
    ''' styling runs only when Campo is assigned.
    ''' </summary>
    Private _Campo As New CDati.CCampoControllo
    Public Property Campo As CDati.CCampoControllo Implements IControlloCampo.Campo
        Get
            Return _Campo
        End Get
        Set(ByVal value As Zenrerex.CDati.CCampoControllo)
            _Campo = value
            ' Each assignment restyles the editor and label from the new Campo object, so
            ' assigning it again reapplies the styling.
            NT.StileControlloCampoMobile(TextEdit1, LabelControl1, _Campo, Me)
        End Set
    End Property

    ''' <summary>
    ''' The dictionary is only stored and exposed; the class never reads or fills it.
    ''' </summary>
    Private _ElencoCampi As New Dictionary(Of String, CDati.CCampoControllo)
    Public Property ElencoCampi As Dictionary(Of String, CDati.CCampoControllo) Implements IControlloCampo.ElencoCampi
        Get
            Return _ElencoCampi
        End Get
        Set(ByVal value As Dictionary(Of String, CDati.CCampoControllo))
            _ElencoCampi = value
        End Set
    End Property
    Public Sub New()

        ' Chiamata richiesta dalla finestra di progettazione.
        InitializeComponent()
        ' This must follow InitializeComponent because TextEdit1 and LabelControl1 exist only
        ' after that call.
        NT.InizializzaControlloCampo(TextEdit1, LabelControl1, Me)
        ' Aggiungere le eventuali istruzioni di inizializzazione dopo la chiamata a InitializeComponent().

    End Sub
    Private _Etichetta As String = ""
    Public Property Etichetta() As String Implements IControlloCampo.Etichetta
        Get
            Return _Etichetta
        End Get
        Set(ByVal value As String)
            _Etichetta = value
            ' Obbligatorio must already be True when Etichetta is assigned. Example:
            ' Obbligatorio=True, then Etichetta="Nome" gives "Nome*", and the getter also returns
            ' "Nome*". If Obbligatorio is set later, the caption is not updated.
            If _Obbligatorio Then _Etichetta += "*"
            LabelControl1.Text = _Etichetta
            ' The label is hidden for a blank caption but never shown again by this setter. A
            ' mandatory blank caption becomes "*", which is not blank, so the label stays visible.
            If Trim(_Etichetta) = "" Then LabelControl1.Visible = False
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

    Private Sub CTesto_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        ' Every resize, including the size changes made through HeightC and WidthC, hands the
        ' editor, the label and the control to NT.RidimensionaCampo.
        NT.RidimensionaCampo(TextEdit1, LabelControl1, Me)
    End Sub

    Private Sub TextEdit1_GotFocus(sender As Object, e As EventArgs) Handles TextEdit1.GotFocus
        ' _ContenitoreScroll is passed as it stands, so it is Nothing unless ContenitoreScroll was
        ' assigned.
        NT.FocusCampo(Me, TextEdit1, _ContenitoreScroll)
    End Sub

    Private Sub LabelControl1_Click(sender As Object, e As EventArgs) Handles LabelControl1.Click
        ' A hidden editor is not focused, so clicking the caption of a non-visible field does
        ' nothing.
        If TextEdit1.Visible Then TextEdit1.Focus()
    End Sub

    Private Sub TextEdit1_Leave(sender As Object, e As EventArgs) Handles TextEdit1.Leave
        ' On leaving, the control background is reset from the editor's Appearance.BackColor
        ' before listeners are told the field was left.
        Me.BackColor = TextEdit1.Properties.Appearance.BackColor
        RaiseEvent CampoLasciato(_Campo)
    End Sub

    Private Sub TextEdit1_ButtonPressed(sender As Object, e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) Handles TextEdit1.ButtonPressed
        Try
            ' An empty editor is ignored. Any other text goes to Process.Start as a single string,
            ' and any exception is caught here so that only its message reaches
            ' FM.VisualizzaErrore.
            If TextEdit1.Text = "" Then Exit Sub
            System.Diagnostics.Process.Start(TextEdit1.Text)
        Catch ex As Exception
            FM.VisualizzaErrore(ex.Message)
        End Try
    End Sub


End Class
