' A phone-number field built from a label and a text editor, exposing the IControlloCampo layout,
' colour, font and visibility settings by mapping them onto itself or its two child controls.
' Values come in through ValoreCampo, which writes the editor text while Bloccato keeps the change
' handler from reporting it. User edits go out through EditValueChanged into the bound Campo
' object and the CambioValore event. Leaving the editor or pressing Enter raises CampoLasciato
' with that same Campo object. A button on the editor hands a "tel:" URI built from the current
' text to the shell.
Partial Class CTelefono
    Implements IControlloCampo
    Public Property PaginaTab As DevExpress.XtraTab.XtraTabPage = Nothing Implements IControlloCampo.PaginaTab
    Public Sub ImpostaFocus() Implements IControlloCampo.ImpostaFocus
        ' MMain.NT.TabCampo gets the control first, and only then does the editor take focus.
        MMain.NT.TabCampo(Me)
        Me.TextEdit1.Focus()
    End Sub
    Public Property ContenitoreScroll As DevExpress.XtraEditors.XtraScrollableControl = Nothing Implements IControlloCampo.ContenitoreScroll

    Public Event CampoLasciato(Campo As CDati.CCampoControllo) Implements IControlloCampo.CampoLasciato
    ''' <summary>
    ''' The getter reports the editor's visibility, but the setter acts only on False; setting True
    ''' changes nothing here.
    ''' </summary>
    Public Property Visualizzabile As Boolean Implements IControlloCampo.Visualizzabile
        Get
            Return Me.TextEdit1.Visible
        End Get
        Set(value As Boolean)
            If value = False Then
                MMain.NT.StileControlloCampoNONVisualizzabile(TextEdit1,
                                                              LabelControl1,
                                                              Me)
            End If
        End Set
    End Property
    Private _ColoreBordo As Color = MMain.NT.ColoreBordoControllo
    ''' <summary>
    ''' The border colour is read from _ColoreBordo on each paint, so a new ColoreBordo shows only
    ''' once the control repaints.
    ''' </summary>
    Private Sub BordoControllo_Paint(sender As Object, e As PaintEventArgs) Handles Me.Paint
        ControlPaint.DrawBorder(e.Graphics, Me.DisplayRectangle, _ColoreBordo, ButtonBorderStyle.Solid)
    End Sub
    ''' <summary>
    ''' These size, position, anchor, margin and dock properties pass straight through to the
    ''' control's own members.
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
    ''' <summary>
    ''' Starts at -1, and nothing in this class changes it.
    ''' </summary>
    Public Property AltezzaControllo As Integer = -1 Implements IControlloCampo.AltezzaControllo
    Public Property ColoreCampo As Color Implements IControlloCampo.ColoreCampo
        Get
            Return Me.TextEdit1.ForeColor
        End Get
        Set(value As Color)
            Me.TextEdit1.ForeColor = value
        End Set
    End Property
    Public Property ColoreEtichetta As Color Implements IControlloCampo.ColoreEtichetta
        Get
            Return Me.LabelControl1.ForeColor
        End Get
        Set(value As Color)
            Me.LabelControl1.ForeColor = value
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
            Return Me.LabelControl1.Font
        End Get
        Set(value As Font)
            Me.LabelControl1.Font = value
        End Set
    End Property
    Public Property FontCampo As Font Implements IControlloCampo.FontCampo
        Get
            Return Me.TextEdit1.Font
        End Get
        Set(value As Font)
            Me.TextEdit1.Font = value
        End Set
    End Property
    Public Property Dettaglio As IDettaglio = Nothing Implements IControlloCampo.Dettaglio
    Public Property ColoreSfondoCampo As Color Implements IControlloCampo.ColoreSfondoCampo
        Get
            Return Me.TextEdit1.BackColor
        End Get
        Set(value As Color)
            ' Both backgrounds are set so the area around the editor and inside the border matches
            ' the editor.
            Me.TextEdit1.BackColor = value
            Me.BackColor = value
        End Set
    End Property
    Public Property Chiave As String = "" Implements IControlloCampo.Chiave
    Public Property Bloccato As Boolean = False Implements IControlloCampo.Bloccato
    Public Event CambioValore(Campo As CDati.CCampoControllo) Implements IControlloCampo.CambioValore
    Public Property Obbligatorio As Boolean = False Implements IControlloCampo.Obbligatorio


    Private _ValoreCampo As Object
    ''' <summary>
    ''' BloccoMODATT is applied to Bloccato only while the text is assigned. With True, the
    ''' EditValueChanged raised by that assignment sees _Bloccato set, so Campo is not updated and
    ''' CambioValore is not raised. With False, a programmatic load is reported like a user edit.
    ''' </summary>
    Public Property ValoreCampo(BloccoMODATT As Boolean) As Object Implements IControlloCampo.ValoreCampo
        Get
            Return _ValoreCampo
        End Get
        Set(value As Object)
            Dim bBloccatoPrecedente As Boolean = Me.Bloccato
            Me.Bloccato = BloccoMODATT
            _ValoreCampo = value

            Me.TextEdit1.Text = _ValoreCampo

            ' The flag goes back afterwards to what Bloccato held before this call.
            Me.Bloccato = bBloccatoPrecedente
        End Set
    End Property
    ''' <summary>
    ''' Runs for every text change, typed or assigned. When not blocked, it copies the text into
    ''' _ValoreCampo and into Campo's value with False, then raises CambioValore passing the Campo
    ''' object.
    ''' </summary>
    Private Sub TextEdit1_EditValueChanged(sender As Object, e As EventArgs) Handles TextEdit1.EditValueChanged
        If Not _Bloccato Then
            _ValoreCampo = Me.TextEdit1.Text
            _Campo.ValoreCampo(False) = _ValoreCampo
            RaiseEvent CambioValore(_Campo)
        End If
    End Sub
    ''' <summary>
    ''' Enter raises CampoLasciato without moving focus, so a later Leave raises it again.
    ''' </summary>
    Private Sub TextEdit1_KeyUp(sender As Object, e As KeyEventArgs) Handles TextEdit1.KeyUp
        If e.KeyCode = Keys.Enter Then
            RaiseEvent CampoLasciato(_Campo)
        End If
    End Sub
    Public Property Editabile As Boolean Implements IControlloCampo.Editabile
        Get
            Return Not Me.TextEdit1.Properties.ReadOnly
        End Get
        Set(value As Boolean)
            ' Going read-only changes colours only when the background still equals
            ' MMain.NT.ColoreSfondoCampo. Custom colours set through ColoreSfondoCampo are kept,
            ' and setting True does not restore the colours.
            Me.TextEdit1.Properties.ReadOnly = Not value
            If Not value = True And Me.BackColor = MMain.NT.ColoreSfondoCampo Then
                Me.TextEdit1.BackColor = MMain.NT.ColoreDisattivatoCampo
                Me.BackColor = MMain.NT.ColoreDisattivatoCampo
            End If
        End Set
    End Property

    ''' <summary>
    ''' Starts as a fresh instance, so the handlers have an object to update and pass in events
    ''' before any Campo is assigned.
    ''' </summary>
    Private _Campo As CDati.CCampoControllo = New CDati.CCampoControllo
    Public Property Campo As CDati.CCampoControllo Implements IControlloCampo.Campo
        Get
            Return _Campo
        End Get
        Set(value As CDati.CCampoControllo)
            ' The new object is stored before MMain.NT.StileControlloCampoMobile receives it
            ' together with the editor and label.
            _Campo = value
            MMain.NT.StileControlloCampoMobile(Me.TextEdit1,
                                               Me.LabelControl1,
                                               _Campo,
                                               Me)
        End Set
    End Property

    ''' <summary>
    ''' The setter replaces the dictionary reference and does not copy its entries.
    ''' </summary>
    Private _ElencoCampi As Dictionary(Of String, CDati.CCampoControllo) = New Dictionary(Of String, CDati.CCampoControllo)
    Public Property ElencoCampi As Dictionary(Of String, CDati.CCampoControllo) Implements IControlloCampo.ElencoCampi
        Get
            Return _ElencoCampi
        End Get
        Set(value As Dictionary(Of String, CDati.CCampoControllo))
            _ElencoCampi = value
        End Set
    End Property
    Public Sub New()

        ' Chiamata richiesta da Progettazione Windows Form.
        InitializeComponent()
        ' This runs after InitializeComponent because TextEdit1 and LabelControl1 are created
        ' there.
        MMain.NT.InizializzaControlloCampo(TextEdit1,
                                           LabelControl1,
                                           Me)
    End Sub

    Private _Etichetta As String = ""
    Public Property Etichetta As String Implements IControlloCampo.Etichetta
        Get
            Return _Etichetta
        End Get
        Set(value As String)
            _Etichetta = value
            ' Obbligatorio is read at assignment time, so it must be set before Etichetta. For
            ' example, Obbligatorio True with "Telefono" stores and shows "Telefono*", and the
            ' getter then returns the starred text.
            If _Obbligatorio = True Then _Etichetta = _Etichetta & "*"
            Me.LabelControl1.Text = _Etichetta
            ' A blank or whitespace-only label is hidden, and this setter never makes the label
            ' visible again.
            If Trim(_Etichetta) = "" Then Me.LabelControl1.Visible = False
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
    Private Sub CTesto_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        MMain.NT.RidimensionaCampo(Me.TextEdit1,
                                   Me.LabelControl1,
                                   Me)
    End Sub

    Private Sub TextEdit1_GotFocus(sender As Object, e As EventArgs) Handles TextEdit1.GotFocus
        ' The scroll container is passed along with the control and the editor, and it is Nothing
        ' unless ContenitoreScroll was set.
        MMain.NT.FocusCampo(Me, Me.TextEdit1, _ContenitoreScroll)
    End Sub
    Private Sub LabelControl1_Click(sender As Object, e As EventArgs) Handles LabelControl1.Click
        ' Clicking the label focuses the editor only while the editor is visible.
        If Me.TextEdit1.Visible = True Then Me.TextEdit1.Focus()
    End Sub
    Private Sub TextEdit1_Leave(sender As Object, e As EventArgs) Handles TextEdit1.Leave
        ' On leaving, the control background takes the editor's appearance colour before
        ' CampoLasciato is raised.
        Me.BackColor = Me.TextEdit1.Properties.Appearance.BackColor
        RaiseEvent CampoLasciato(_Campo)
    End Sub

    Private Sub TextEdit1_ButtonPressed(sender As Object, e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) Handles TextEdit1.ButtonPressed
        Try
            ' Empty text launches nothing. Otherwise the text is appended to "tel:" unchanged, for
            ' example "tel:0123 456", and any exception from the launch is caught and discarded,
            ' so the user sees no error.
            If Me.TextEdit1.Text <> "" Then
                Process.Start("tel:" & Me.TextEdit1.Text)
            End If
        Catch ex As Exception

        End Try

    End Sub


End Class
