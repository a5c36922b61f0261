''' <summary>
''' A form field for a single value that pairs an editor box (TextEdit1) with a caption label
''' (LabelControl1) and exposes both through IControlloCampo. Layout, color and font properties pass
''' straight through to the control or to one of the two child controls. Shared styling, focus,
''' resizing and hiding are handed to helpers on MMain.NT. The value goes two ways: code writes it
''' through ValoreCampo, which can suppress change notification through the Bloccato flag. User
''' edits flow through EditValueChanged into _ValoreCampo and the Campo object, then out as
''' CambioValore; CampoLasciato is raised on Enter and again when the editor loses focus.
''' </summary>
Friend Class CNumeroIntero
    Implements IControlloCampo

    Property PaginaTab As DevExpress.XtraTab.XtraTabPage = Nothing Implements IControlloCampo.PaginaTab
    Public Sub ImpostaFocus() Implements IControlloCampo.ImpostaFocus
        ' The shared helper runs before the editor takes focus, so any tab page switching happens
        ' first and Focus lands on a control that can receive it.
        MMain.NT.TabCampo(Me)
        Me.TextEdit1.Focus()
    End Sub
    Property ContenitoreScroll As DevExpress.XtraEditors.XtraScrollableControl = Nothing Implements IControlloCampo.ContenitoreScroll
    Public Event CampoLasciato(DatiCampo As CDati.CCampoControllo) Implements IControlloCampo.CampoLasciato

    Public Property Visualizzabile As Boolean Implements IControlloCampo.Visualizzabile
        Get
            Return TextEdit1.Visible
        End Get
        Set(value As Boolean)
            ' Only hiding has an effect; setting True leaves the control as it is, and the getter
            ' reports the editor's own visibility.
            If value = False Then
                MMain.NT.StileControlloCampoNONVisualizzabile(TextEdit1, LabelControl1, Me)
            End If
        End Set
    End Property

    Private Sub BordoControllo_Paint(sender As System.Object, e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        ' Draws the border in the current ColoreBordo over the control's display area on every
        ' repaint, so a new color shows at the next paint.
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

    Public Property Cella As CCella = Nothing Implements IControlloCampo.Cella
    ''' <summary>
    ''' Starts at -1 and is never read or changed inside this class.
    ''' </summary>
    Public Property AltezzaControllo As Integer = -1 Implements IControlloCampo.AltezzaControllo

    Public Property ColoreCampo As System.Drawing.Color Implements IControlloCampo.ColoreCampo
        Get
            Return TextEdit1.ForeColor
        End Get
        Set(value As System.Drawing.Color)
            TextEdit1.ForeColor = value
        End Set
    End Property

    Public Property ColoreEtichetta As System.Drawing.Color Implements IControlloCampo.ColoreEtichetta
        Get
            Return LabelControl1.ForeColor
        End Get
        Set(value As System.Drawing.Color)
            LabelControl1.ForeColor = value
        End Set
    End Property

    ''' <summary>
    ''' Defaults to the shared border color from MMain.NT; the Paint handler reads its backing
    ''' field.
    ''' </summary>
    Public Property ColoreBordo As System.Drawing.Color = MMain.NT.ColoreBordoControllo Implements IControlloCampo.ColoreBordo

    Public Property FontEtichetta As System.Drawing.Font Implements IControlloCampo.FontEtichetta
        Get
            Return LabelControl1.Font
        End Get
        Set(value As System.Drawing.Font)
            LabelControl1.Font = value
        End Set
    End Property

    Public Property FontCampo As System.Drawing.Font Implements IControlloCampo.FontCampo
        Get
            Return TextEdit1.Font
        End Get
        Set(value As System.Drawing.Font)
            TextEdit1.Font = value
        End Set
    End Property

    Public Property Dettaglio As IDettaglio = Nothing Implements IControlloCampo.Dettaglio

    Public Property ColoreSfondoCampo As System.Drawing.Color Implements IControlloCampo.ColoreSfondoCampo
        Get
            Return TextEdit1.BackColor
        End Get
        Set(value As System.Drawing.Color)
            ' The control's own background is set too, so the border area matches the editor, and
            ' Editabile compares Me.BackColor against the standard field color.
            TextEdit1.BackColor = value
            Me.BackColor = value
        End Set
    End Property

    Public Property Chiave As String = "" Implements IControlloCampo.Chiave
    Public Property Bloccato As Boolean = False Implements IControlloCampo.Bloccato


    Public Event CambioValore(DatiCampo As CDati.CCampoControllo) Implements IControlloCampo.CambioValore

    Public Property Obbligatorio As Boolean = False Implements IControlloCampo.Obbligatorio

    Private _ValoreCampo As Object
    Public Property ValoreCampo(BloccoMODATT As Boolean) As Object Implements IControlloCampo.ValoreCampo
        Get
            Return _ValoreCampo
        End Get
        Set(value As Object)


            ' Blocking stops EditValueChanged from raising CambioValore for a value loaded by
            ' code. Afterwards Bloccato goes back to what it was before.
            Dim bBloccatoPrecedente As Boolean = Me._Bloccato
            ' With BloccoMODATT = False the assignment below can still raise CambioValore when the
            ' editor's value actually changes; True silences it for this one load.
            Me._Bloccato = BloccoMODATT
            _ValoreCampo = value
            TextEdit1.EditValue = _ValoreCampo
            Me._Bloccato = bBloccatoPrecedente
        End Set
    End Property
    Private Sub TextEdit1_EditValueChanged(sender As System.Object, e As System.EventArgs) Handles TextEdit1.EditValueChanged
        ' Runs for user edits and for unblocked code loads alike; a blocked load updates only
        ' _ValoreCampo, not Campo.
        If Me._Bloccato = False Then
            _ValoreCampo = TextEdit1.EditValue
            ' Campo has no parameters, so this writes through the default indexed member of the
            ' current CCampoControllo object, with False as its argument.
            Campo(False) = _ValoreCampo
            ' Listeners receive the same Campo object that was just updated, not a copy of the
            ' value.
            RaiseEvent CambioValore(Campo)
        End If
    End Sub
    Private Sub TextEdit1_KeyUp(sender As System.Object, e As System.Windows.Forms.KeyEventArgs) Handles TextEdit1.KeyUp
        ' Enter raises CampoLasciato at once; if focus then leaves the editor, TextEdit1_Leave
        ' raises it a second time.
        If e.KeyCode = Keys.Enter Then
            RaiseEvent CampoLasciato(_Campo)
        End If
    End Sub

    Public Property Editabile As Boolean Implements IControlloCampo.Editabile
        Get
            Return TextEdit1.Enabled
        End Get
        Set(value As Boolean)
            TextEdit1.Enabled = value
            ' Disabled colors are applied only while the background is still the standard field
            ' color, so custom backgrounds are kept. Enabling again does not restore the earlier
            ' colors.
            If value = False And Me.BackColor = MMain.NT.ColoreSfondoCampo Then
                TextEdit1.BackColor = MMain.NT.ColoreDisattivatoCampo
                Me.BackColor = MMain.NT.ColoreDisattivatoCampo
            End If
        End Set
    End Property

    Private _Campo As New CDati.CCampoControllo
    Public Property Campo As CDati.CCampoControllo Implements IControlloCampo.Campo
        Get
            Return _Campo
        End Get
        Set(value As CDati.CCampoControllo)
            _Campo = value
            ' Replacing the Campo object also restyles the editor and label to suit it.
            MMain.NT.StileControlloCampoMobile(TextEdit1, LabelControl1, _Campo, Me)
        End Set
    End Property

    Public Property ElencoCampi As Dictionary(Of String, CDati.CCampoControllo) = New Dictionary(Of String, CDati.CCampoControllo) Implements IControlloCampo.ElencoCampi

    Sub New()
        MyBase.New()
        InitializeComponent()
        ' Must follow InitializeComponent, which creates TextEdit1 and LabelControl1 before the
        ' shared helper styles them.
        MMain.NT.InizializzaControlloCampo(TextEdit1, LabelControl1, Me)
    End Sub

    Private _Etichetta As String = ""
    Public Property Etichetta As String Implements IControlloCampo.Etichetta
        Get
            Return _Etichetta
        End Get
        Set(value As String)
            _Etichetta = value
            ' Obbligatorio is read only at this moment, so it must be set first. For example,
            ' "Quantità" on a required field becomes "Quantità*", and the getter then returns the
            ' text with the asterisk.
            If _Obbligatorio = True Then _Etichetta = _Etichetta & "*"
            LabelControl1.Text = _Etichetta
            ' A blank or all-space caption hides the label, and nothing in this class shows it
            ' again.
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

    Private Sub CTesto_Resize(sender As System.Object, e As System.EventArgs) Handles MyBase.Resize
        MMain.NT.RidimensionaCampo(TextEdit1, LabelControl1, Me)
    End Sub

    Private Sub TextEdit1_GotFocus(sender As System.Object, e As System.EventArgs) Handles TextEdit1.GotFocus
        ' Passes the scroll container so the shared helper can act on the surrounding area when
        ' the field gains focus.
        MMain.NT.FocusCampo(Me, Me.TextEdit1, _ContenitoreScroll)
    End Sub

    Private Sub LabelControl1_Click(sender As System.Object, e As System.EventArgs) Handles LabelControl1.Click
        ' A click on the caption moves focus to the editor only while the editor is visible.
        If TextEdit1.Visible = True Then
            TextEdit1.Focus()
        End If
    End Sub

    Private Sub TextEdit1_Leave(sender As System.Object, e As System.EventArgs) Handles TextEdit1.Leave
        ' The control background is reset to the editor's appearance color before listeners hear
        ' that the field was left.
        Me.BackColor = TextEdit1.Properties.Appearance.BackColor
        RaiseEvent CampoLasciato(_Campo)
    End Sub
End Class
