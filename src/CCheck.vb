' Wraps a check editor and its caption label in a user control that implements IControlloCampo, so
' a form can handle the check box like its other field controls. Most interface properties simply
' forward to the control itself, to TextEdit1 or to LabelControl1. Layout, styling and focus work
' is handed to NT from the constructor, Resize, GotFocus and the Campo setter. The value is kept
' as 0 or 1 in _ValoreCampo. Code assigns it through ValoreCampo, while user clicks arrive through
' CheckedChanged, which updates Campo and raises CambioValore unless _Bloccato is set.
Imports Zenrerex.CDati
Imports System.Windows.Forms
Imports DevExpress.XtraEditors
Imports System.Drawing.Color
Imports System.Drawing

''' <summary>
''' Controllo Check.
''' </summary>
''' <remarks>Presenta un check box sfaccettato.</remarks>
Friend Class CCheck
    Inherits UserControl
    Implements IControlloCampo

    Public Sub New()

        ' Chiamata richiesta da Progettazione Windows Form.
        InitializeComponent()

        ' Runs after InitializeComponent because it receives TextEdit1 and LabelControl1, which
        ' exist only once the designer code has created them.
        NT.InizializzaControlloCampo(TextEdit1, LabelControl1, Me)

    End Sub
    Public Sub ImpostaFocus() Implements IControlloCampo.ImpostaFocus
        ' NT.TabCampo receives the control before the editor takes focus, so anything it sets up
        ' is in place when the GotFocus handler runs.
        NT.TabCampo(Me)
        Me.TextEdit1.Focus()

    End Sub
#Region "PROPRIETA' IControlloCampo"
    Public Event CampoLasciato As IControlloCampo.CampoLasciatoEventHandler Implements IControlloCampo.CampoLasciato
    Private _Cella As CCella = Nothing
    ''' <summary>
    ''' Stored and returned as given and not read elsewhere in this class; -1 is the value until a
    ''' caller assigns one.
    ''' </summary>
    Private _AltezzaControllo As Integer = -1
    Private _ColoreBordo As Color = NT.ColoreBordoControllo
    Private _Dettaglio As IDettaglio = Nothing
    Private _Chiave As String = ""
    Private _Bloccato As Boolean = False
    Private _Obbligatorio As Boolean = False
    ''' <summary>
    ''' Left as Nothing until the first assignment; the ValoreCampo getter then returns
    ''' CInt(Nothing), which is 0, so an unset control reads as unchecked.
    ''' </summary>
    Private _ValoreCampo As Object
    Private _Campo As New CCampoControllo
    Private _ElencoCampi As New Dictionary(Of String, CCampoControllo)
    Private _Etichetta As String = ""
    Public Property Etichetta() As String Implements IControlloCampo.Etichetta
        Get
            Return _Etichetta
        End Get
        Set(ByVal value As String)
            _Etichetta = value
            ' The asterisk depends on Obbligatorio at the moment of assignment, so Obbligatorio
            ' must be set first. It is added only to the label text, not to the stored caption.
            If _Obbligatorio Then LabelControl1.Text = _Etichetta & "*" Else LabelControl1.Text = _Etichetta
            ' The label is hidden for a blank caption and shown again for a non-blank one.
            Me.LabelControl1.Visible = (Trim(_Etichetta) <> "")
        End Set
    End Property
    Public Property VisibleC() As Boolean Implements IControlloCampo.VisibleC
        Get
            Return Me.Visible
        End Get
        Set(ByVal value As Boolean)
            Me.Visible = value
        End Set
    End Property
    Public Property PaginaTab As DevExpress.XtraTab.XtraTabPage Implements IControlloCampo.PaginaTab
        Get
            Return _PaginaTab
        End Get
        Set(value As DevExpress.XtraTab.XtraTabPage)
            _PaginaTab = value
        End Set
    End Property
    Public Property Visualizzabile() As Boolean Implements IControlloCampo.Visualizzabile
        Get
            Return Me.TextEdit1.Visible
        End Get
        Set(ByVal value As Boolean)
            ' Only False has an effect: assigning True does not make the editor visible again, and
            ' the getter just reports TextEdit1.Visible.
            If value = False Then
                NT.StileControlloCampoNONVisualizzabile(Me.TextEdit1, Me.LabelControl1, Me)
            End If
        End Set
    End Property
    Private Sub BordoControllo_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        ' Redrawn on every paint of the user control. The ColoreBordo setter does not invalidate,
        ' so a new colour shows at the next repaint.
        ControlPaint.DrawBorder(e.Graphics, Me.DisplayRectangle, _ColoreBordo, ButtonBorderStyle.Solid)
    End Sub
    Public Property HeightC() As Integer Implements IControlloCampo.HeightC
        Get
            Return Me.Height
        End Get
        Set(ByVal value As Integer)
            Me.Height = value
        End Set
    End Property
    Public Property WidthC() As Integer Implements IControlloCampo.WidthC
        Get
            Return Me.Width
        End Get
        Set(ByVal value As Integer)
            Me.Width = value
        End Set
    End Property
    Public Property TopC() As Integer Implements IControlloCampo.TopC
        Get
            Return Me.Top
        End Get
        Set(ByVal value As Integer)
            Me.Top = value
        End Set
    End Property
    Public Property LeftC() As Integer Implements IControlloCampo.LeftC
        Get
            Return Me.Left
        End Get
        Set(ByVal value As Integer)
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
    Public Property Margini() As System.Windows.Forms.Padding Implements IControlloCampo.Margini
        Get
            Return Me.Margin
        End Get
        Set(ByVal value As System.Windows.Forms.Padding)
            Me.Margin = value
        End Set
    End Property
    Public Property DockC() As System.Windows.Forms.DockStyle Implements IControlloCampo.DockC
        Get
            Return Me.Dock
        End Get
        Set(ByVal value As System.Windows.Forms.DockStyle)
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
    Public Property ColoreCampo() As Color Implements IControlloCampo.ColoreCampo
        Get
            Return TextEdit1.ForeColor
        End Get
        Set(ByVal value As Color)
            TextEdit1.ForeColor = value
        End Set
    End Property
    Public Property ColoreEtichetta() As Color Implements IControlloCampo.ColoreEtichetta
        Get
            Return LabelControl1.ForeColor
        End Get
        Set(ByVal value As Color)
            LabelControl1.ForeColor = value
        End Set
    End Property
    Public Property ColoreBordo() As Color Implements IControlloCampo.ColoreBordo
        Get
            Return _ColoreBordo
        End Get
        Set(ByVal value As Color)
            _ColoreBordo = value
        End Set
    End Property
    Public Property FontEtichetta() As Font Implements IControlloCampo.FontEtichetta
        Get
            Return Me.LabelControl1.Font
        End Get
        Set(ByVal value As Font)
            Me.LabelControl1.Font = value
        End Set
    End Property
    Public Property FontCampo() As Font Implements IControlloCampo.FontCampo
        Get
            Return Me.TextEdit1.Font
        End Get
        Set(ByVal value As Font)
            Me.TextEdit1.Font = value
        End Set
    End Property
    Public Property Dettaglio As IDettaglio Implements IControlloCampo.Dettaglio
        Get
            Return _Dettaglio
        End Get
        Set(ByVal value As IDettaglio)
            _Dettaglio = value
        End Set
    End Property
    Public Property ColoreSfondoCampo() As Color Implements IControlloCampo.ColoreSfondoCampo
        Get
            Return TextEdit1.BackColor
        End Get
        Set(ByVal value As Color)
            TextEdit1.BackColor = value
            ' The user control's own background is set too, so the area around the editor matches
            ' it.
            MyBase.BackColor = value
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
            ' While True, clicks on the check box leave _ValoreCampo and Campo unchanged and raise
            ' no CambioValore, because CheckedChanged exits at once.
            _Bloccato = value
        End Set
    End Property
    Public Event CambioValore As IControlloCampo.CambioValoreEventHandler Implements IControlloCampo.CambioValore
    Public Property Obbligatorio() As Boolean Implements IControlloCampo.Obbligatorio
        Get
            Return _Obbligatorio
        End Get
        Set(ByVal value As Boolean)
            _Obbligatorio = value
        End Set
    End Property
    Public Property ValoreCampo(ByVal BloccoMODATT As Boolean) As Object Implements IControlloCampo.ValoreCampo
        Get
            ' After any assignment this is 0 or 1, because the setter only ever stores those two
            ' values.
            Return CInt(_ValoreCampo)
        End Get
        Set(ByVal value As Object)
            Dim bloccatoPrecedente As Boolean = _Bloccato
            ' Setting Checked below can raise CheckedChanged while the setter is still running.
            ' With BloccoMODATT True the handler sees _Bloccato True and returns, so no
            ' CambioValore is raised. With BloccoMODATT False and Bloccato not set, the handler
            ' runs and reports the assignment as a change.
            _Bloccato = BloccoMODATT Or bloccatoPrecedente
            ' Every non-zero value collapses to checked. For example, 5 stores 1 and checks the
            ' box, while 0 stores 0 and clears it.
            If value = 0 Then
                _ValoreCampo = 0
                Me.TextEdit1.Checked = False
            Else
                _ValoreCampo = 1
                Me.TextEdit1.Checked = True
            End If
            ' Restored on exit, so a Bloccato value set earlier through the property survives an
            ' assignment to ValoreCampo.
            _Bloccato = bloccatoPrecedente
        End Set
    End Property
    Private Sub TextEdit1_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles TextEdit1.CheckedChanged
        If _Bloccato Then Exit Sub
        ' The value comes from the editor's current state through NT.CONVBO, not from the setter,
        ' so user clicks and unblocked assignments take the same path.
        _ValoreCampo = NT.CONVBO(Me.TextEdit1.Checked)
        ' Campo is updated before the event is raised, so CambioValore handlers receive the field
        ' already carrying the new value.
        Me.Campo(False) = _ValoreCampo
        RaiseEvent CambioValore(Campo)
    End Sub
    Public Property Editabile As Boolean Implements IControlloCampo.Editabile
        Get
            Return Me.TextEdit1.Enabled
        End Get
        Set(value As Boolean)
            Me.TextEdit1.Enabled = value
            ' The disabled colours are applied only when the background still equals
            ' NT.ColoreSfondoCampo, so a custom colour set through ColoreSfondoCampo is kept.
            ' Setting Editabile back to True changes no colours.
            If value = False And BackColor = NT.ColoreSfondoCampo Then
                Me.TextEdit1.BackColor = NT.ColoreDisattivatoCampo
                MyBase.BackColor = NT.ColoreDisattivatoCampo
            End If
        End Set
    End Property
    Public Property Campo() As CCampoControllo Implements IControlloCampo.Campo
        Get
            Return _Campo
        End Get
        Set(ByVal value As CCampoControllo)
            _Campo = value
            ' Each new Campo is passed to NT.StileControlloCampoMobile together with both inner
            ' controls, so assigning Campo also restyles the control.
            NT.StileControlloCampoMobile(Me.TextEdit1, Me.LabelControl1, _Campo, Me)
        End Set
    End Property
    Public Property ElencoCampi() As Dictionary(Of String, CCampoControllo) Implements IControlloCampo.ElencoCampi
        Get
            Return _ElencoCampi
        End Get
        Set(ByVal value As Dictionary(Of String, CCampoControllo))
            _ElencoCampi = value
        End Set
    End Property
#End Region
#Region "GESTIONE EVENTI FORM"
    Private Sub CTesto_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        ' Any resize of the user control, including changes through HeightC, WidthC or DockC, runs
        ' NT.RidimensionaCampo on the editor and label.
        NT.RidimensionaCampo(Me.TextEdit1, Me.LabelControl1, Me)
    End Sub
    Private _PaginaTab As DevExpress.XtraTab.XtraTabPage = Nothing
    ''' <summary>
    ''' Stays Nothing unless a caller assigns ContenitoreScroll; whatever is stored is passed to
    ''' NT.FocusCampo each time the editor gets focus.
    ''' </summary>
    Private _ContenitoreScroll As DevExpress.XtraEditors.XtraScrollableControl = Nothing
    Public Property ContenitoreScroll As DevExpress.XtraEditors.XtraScrollableControl Implements IControlloCampo.ContenitoreScroll
        Get
            Return _ContenitoreScroll
        End Get
        Set(value As DevExpress.XtraEditors.XtraScrollableControl)
            _ContenitoreScroll = value
        End Set
    End Property
    Private Sub TextEdit1_GotFocus(ByVal sender As Object, ByVal e As EventArgs) Handles TextEdit1.GotFocus
        NT.FocusCampo(Me, Me.TextEdit1, _ContenitoreScroll)
    End Sub
    Private Sub LabelControl1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles LabelControl1.Click
        ' A click on the caption moves focus only while the editor is visible, so a field hidden
        ' through Visualizzabile does not take focus from its label.
        If Me.TextEdit1.Visible Then Me.TextEdit1.Focus()
    End Sub
#End Region
    Private Sub TextEdit1_Leave(sender As Object, e As EventArgs) Handles TextEdit1.Leave
        ' On leaving, the user control's background is reset from the editor's appearance colour
        ' rather than from TextEdit1.BackColor.
        Me.BackColor = Me.TextEdit1.Properties.Appearance.BackColor
    End Sub

End Class
