''' <summary>
''' Shows a colour value in a DevExpress TextEdit with a caption in LabelControl1, and exposes both
''' through IControlloCampo. Size, position, anchor, margin, dock and visibility properties pass
''' straight through to the control's own, and colours and fonts go to TextEdit1 or LabelControl1.
''' ValoreCampo formats a value with MMain.NT.COLORE into the editor. When Bloccato is False, the
''' EditValueChanged handler copies the editor's value into Campo and raises CambioValore. Styling
''' goes to MMain.NT at construction, when Campo is assigned, on resize and when the field is
''' hidden.
''' </summary>
Friend Class CColore : Implements IControlloCampo

    Public Property PaginaTab As DevExpress.XtraTab.XtraTabPage = Nothing Implements IControlloCampo.PaginaTab
    ''' <summary>
    ''' TabCampo receives this control before TextEdit1 takes focus, so whatever it does runs before
    ''' focus moves.
    ''' </summary>
    Public Sub ImpostaFocus() Implements IControlloCampo.ImpostaFocus
        MMain.NT.TabCampo(Me)
        TextEdit1.Focus()
    End Sub

    Public Property ContenitoreScroll As DevExpress.XtraEditors.XtraScrollableControl = Nothing Implements IControlloCampo.ContenitoreScroll

    Public Event CampoLasciato As IControlloCampo.CampoLasciatoEventHandler Implements IControlloCampo.CampoLasciato

    ''' <summary>
    ''' The getter reports the editor's visibility. Only False is acted on, by applying
    ''' StileControlloCampoNONVisualizzabile, and True leaves everything unchanged.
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
    ''' The solid border is drawn in _ColoreBordo on every paint. The ColoreBordo setter does not
    ''' repaint, so a new colour appears at the next paint.
    ''' </summary>
    Private Sub BordoControllo_Paint(sender As Object, e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint

        ControlPaint.DrawBorder(e.Graphics, Me.DisplayRectangle, _ColoreBordo, ButtonBorderStyle.Solid)

    End Sub

    ''' <summary>
    ''' HeightC through DockC keep no state of their own and read and write the matching property of
    ''' this control.
    ''' </summary>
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

    Public Property AltezzaControllo As Integer = -1 Implements IControlloCampo.AltezzaControllo

    ''' <summary>
    ''' Only the editor's text colour changes here, and the caption keeps its own through
    ''' ColoreEtichetta.
    ''' </summary>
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
    ''' The default border colour is read from MMain.NT.ColoreBordoControllo once, when the instance
    ''' is created.
    ''' </summary>
    Private _ColoreBordo As Color = MMain.NT.ColoreBordoControllo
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

    Public Property Dettaglio As IDettaglio = Nothing Implements IControlloCampo.Dettaglio

    ''' <summary>
    ''' The editor and the control behind it get the same background. Editabile compares this
    ''' control's BackColor with the default to decide whether to grey it.
    ''' </summary>
    Public Property ColoreSfondoCampo As System.Drawing.Color Implements IControlloCampo.ColoreSfondoCampo
        Get
            Return TextEdit1.BackColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            TextEdit1.BackColor = value
            Me.BackColor = value
        End Set
    End Property

    Public Property Chiave As String = "" Implements IControlloCampo.Chiave

    Public Property Bloccato As Boolean = False Implements IControlloCampo.Bloccato

    Public Event CambioValore As IControlloCampo.CambioValoreEventHandler Implements IControlloCampo.CambioValore

    Public Property Obbligatorio As Boolean = False Implements IControlloCampo.Obbligatorio

    ''' <summary>
    ''' This holds the raw value passed to the setter, not the formatted EditValue. After an
    ''' unblocked edit it holds TextEdit1.EditValue instead.
    ''' </summary>
    Private _ValoreCampo As Object
    ''' <summary>
    ''' The getter ignores BloccoMODATT and returns whatever _ValoreCampo holds.
    ''' </summary>
    Public Property ValoreCampo(BloccoMODATT As Boolean) As Object Implements IControlloCampo.ValoreCampo

        Get
            Return _ValoreCampo
        End Get
        Set(ByVal value As Object)
            ' BloccoMODATT suppresses the EditValueChanged handler while EditValue is set below,
            ' so a value loaded from code is not written back to Campo or reported through
            ' CambioValore. Bloccato goes back to what it held before once this setter returns.
            Dim bBloccatoPrecedente As Boolean = _Bloccato
            _Bloccato = BloccoMODATT

            _ValoreCampo = value

            ' Example: after ValoreCampo(True) = x, the handler sees Bloccato True and writes
            ' nothing. After ValoreCampo(False) = x, the handler replaces _ValoreCampo with the
            ' formatted EditValue, writes Campo and raises CambioValore. If EditValue does not
            ' change, no handler runs at all.
            TextEdit1.EditValue = MMain.NT.COLORE(_ValoreCampo)

            _Bloccato = bBloccatoPrecedente

        End Set
    End Property

    Private Sub TextEdit1_EditValueChanged(sender As Object, e As EventArgs) Handles TextEdit1.EditValueChanged
        If Not _Bloccato Then

            _ValoreCampo = TextEdit1.EditValue

            ' Campo receives the new value before CambioValore is raised, so subscribers get a
            ' Campo that already holds it.
            _Campo(False) = _ValoreCampo

            RaiseEvent CambioValore(_Campo)

        End If
    End Sub

    ''' <summary>
    ''' Disabling greys the editor only while the background still equals
    ''' MMain.NT.ColoreSfondoCampo, and custom backgrounds are kept. Enabling again does not restore
    ''' the colour.
    ''' </summary>
    Public Property Editabile As Boolean Implements IControlloCampo.Editabile
        Get
            Return TextEdit1.Enabled
        End Get
        Set(ByVal value As Boolean)
            TextEdit1.Enabled = value

            If value = False And Me.BackColor = MMain.NT.ColoreSfondoCampo Then
                TextEdit1.BackColor = MMain.NT.ColoreDisattivatoCampo
                Me.BackColor = MMain.NT.ColoreDisattivatoCampo
            End If

        End Set

    End Property

    ''' <summary>
    ''' Starting with a new CCampoControllo lets the edit handler write into Campo even before a
    ''' Campo is assigned.
    ''' </summary>
    Private _Campo As CDati.CCampoControllo = New CDati.CCampoControllo
    Public Property Campo As CDati.CCampoControllo Implements IControlloCampo.Campo
        Get
            Return _Campo
        End Get
        Set(ByVal value As CDati.CCampoControllo)

            _Campo = value

            ' Each new Campo reapplies StileControlloCampoMobile to the editor, caption and
            ' control.
            MMain.NT.StileControlloCampoMobile(TextEdit1, LabelControl1, _Campo, Me)

        End Set
    End Property

    Public Property ElencoCampi As Dictionary(Of String, CDati.CCampoControllo) = New Dictionary(Of String, CDati.CCampoControllo) Implements IControlloCampo.ElencoCampi

    ''' <summary>
    ''' InitializeComponent creates TextEdit1 and LabelControl1, so it must run before
    ''' InizializzaControlloCampo uses them.
    ''' </summary>
    Public Sub New()

        ' Chiamata richiesta da Progettazione Windows Form.
        InitializeComponent()

        ' Aggiungere le eventuali istruzioni di inizializzazioni dopo la chiamata a InitializeComponent().

        MMain.NT.InizializzaControlloCampo(TextEdit1, LabelControl1, Me)

    End Sub

    Private _Etichetta As String = ""
    ''' <summary>
    ''' The asterisk depends on Obbligatorio at the moment of assignment, so Obbligatorio must be
    ''' set first. For example, with Obbligatorio True, "Colore" becomes "Colore*", and the getter
    ''' returns it with the asterisk.
    ''' </summary>
    Public Property Etichetta As String Implements IControlloCampo.Etichetta
        Get
            Return _Etichetta
        End Get
        Set(ByVal value As String)

            _Etichetta = value

            If _Obbligatorio Then

                _Etichetta &= "*"

            End If

            LabelControl1.Text = _Etichetta

            ' A blank or all-space caption hides the label, and a later non-blank one does not
            ' show it again. A required blank caption becomes " *", which is not blank, so the
            ' label stays visible.
            If Trim(_Etichetta) = "" Then

                LabelControl1.Visible = False

            End If

        End Set
    End Property

    ''' <summary>
    ''' This shows or hides the whole control, unlike Visualizzabile, which restyles the editor and
    ''' caption.
    ''' </summary>
    Public Property VisibleC As Boolean Implements IControlloCampo.VisibleC
        Get
            Return Me.Visible
        End Get
        Set(ByVal value As Boolean)

            Me.Visible = value

        End Set
    End Property

    Private Sub CTesto_Resize(sender As Object, e As EventArgs) Handles Me.Resize

        ' Every resize hands the placement of the editor and caption to RidimensionaCampo.
        MMain.NT.RidimensionaCampo(TextEdit1, LabelControl1, Me)

    End Sub

End Class
