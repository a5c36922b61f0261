' Presents a labelled currency field as a DevExpress text editor with a currency mask, and
' implements IControlloCampo so a host can place, style and read it through that interface.
' Layout, colour and font members pass straight through to the user control, its editor or its
' label, while styling, focus and resizing are delegated to MMain.NT. Assigning Campo sets the
' mask's decimal count and culture from the field's parameters. Values come in through ValoreCampo
' and go out through the editor's EditValueChanged handler, which updates _ValoreCampo and Campo
' and raises CambioValore. The Bloccato flag connects the two paths, so a value loaded in code can
' skip the change event.
Imports DevExpress.XtraEditors.Repository

Partial Class CValuta
    Inherits System.Windows.Forms.UserControl
    Implements IControlloCampo

    Private _PaginaTab As DevExpress.XtraTab.XtraTabPage = Nothing
    Private _ContenitoreScroll As DevExpress.XtraEditors.XtraScrollableControl = Nothing
    Public Property PaginaTab As DevExpress.XtraTab.XtraTabPage Implements IControlloCampo.PaginaTab
        Get
            Return _PaginaTab
        End Get
        Set(value As DevExpress.XtraTab.XtraTabPage)
            _PaginaTab = value
        End Set
    End Property
    ''' <summary>
    ''' NT.TabCampo runs before the editor takes focus, so the host gets the control first.
    ''' </summary>
    Public Sub ImpostaFocus() Implements IControlloCampo.ImpostaFocus
        MMain.NT.TabCampo(Me)
        Me.TextEdit1.Focus()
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
    ''' The getter reads the editor's Visible, but the setter only acts on False; assigning True
    ''' changes nothing.
    ''' </summary>
    Public Property Visualizzabile As Boolean Implements IControlloCampo.Visualizzabile
        Get
            Return Me.TextEdit1.Visible
        End Get
        Set(value As Boolean)
            If value = False Then
                MMain.NT.StileControlloCampoNONVisualizzabile(TextEdit1, LabelControl1, Me)
            End If
        End Set
    End Property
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
    ''' <summary>
    ''' Taken from NT once, when the instance is created; later changes to NT's value do not reach
    ''' existing controls.
    ''' </summary>
    Private _ColoreBordo As Color = MMain.NT.ColoreBordoControllo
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
    ''' <summary>
    ''' Both the editor and the user control are recoloured, because Editabile compares the
    ''' control's own BackColor when it decides whether to apply the disabled colour.
    ''' </summary>
    Public Property ColoreSfondoCampo As Color Implements IControlloCampo.ColoreSfondoCampo
        Get
            Return Me.TextEdit1.BackColor
        End Get
        Set(value As Color)
            Me.TextEdit1.BackColor = value
            Me.BackColor = value
        End Set
    End Property
    Public Property Chiave As String = "" Implements IControlloCampo.Chiave
    Public Property Bloccato As Boolean = False Implements IControlloCampo.Bloccato
    Public Event CambioValore As IControlloCampo.CambioValoreEventHandler Implements IControlloCampo.CambioValore
    Public Property Obbligatorio As Boolean = False Implements IControlloCampo.Obbligatorio
    ''' <summary>
    ''' Setting the editor's EditValue fires EditValueChanged. With BloccoMODATT True, Bloccato
    ''' suppresses that handler, so a programmatic load raises no CambioValore. Bloccato is forced
    ''' back to False afterwards, whatever it held before.
    ''' </summary>
    Public Property ValoreCampo(BloccoMODATT As Boolean) As Object Implements IControlloCampo.ValoreCampo
        Get
            Return _ValoreCampo
        End Get
        Set(ByVal value As Object)
            Bloccato = BloccoMODATT
            Me._ValoreCampo = value
            Me.TextEdit1.EditValue = Me._ValoreCampo
            Bloccato = False
        End Set
    End Property
    Private _ValoreCampo As Object
    ''' <summary>
    ''' Only user-driven changes pass the Bloccato check. The value is copied into _ValoreCampo,
    ''' written into Campo, and then announced through CambioValore.
    ''' </summary>
    Private Sub TextEdit1_EditValueChanged(sender As Object, e As EventArgs) Handles TextEdit1.EditValueChanged
        If Bloccato = False Then
            Me._ValoreCampo = Me.TextEdit1.EditValue
            ' A String edit value has its dots turned into the culture's decimal separator before
            ' CDbl converts it, and CDbl reads the text with the current culture. A non-numeric
            ' string throws here.
            If TypeOf Me._ValoreCampo Is String Then
                Me._ValoreCampo = CDbl(Replace(CStr(Me._ValoreCampo), ".", Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator))
            End If
            ' Campo takes no parameters, so this indexes the field object's default property with
            ' False and stores the new value there.
            Campo(False) = Me._ValoreCampo
            RaiseEvent CambioValore(Campo)
        End If
    End Sub
    ''' <summary>
    ''' Enter raises the same event as leaving the editor. Pressing Enter and then leaving raises
    ''' CampoLasciato twice.
    ''' </summary>
    Private Sub TextEdit1_KeyUp(sender As Object, e As KeyEventArgs) Handles TextEdit1.KeyUp
        If e.KeyCode = Keys.Enter Then
            RaiseEvent CampoLasciato(_Campo)
        End If
    End Sub

    ''' <summary>
    ''' Disabling swaps in the disabled colour only while the control still shows NT's normal field
    ''' background, so a custom colour is kept. Re-enabling does not restore the original colour.
    ''' </summary>
    Public Property Editabile As Boolean Implements IControlloCampo.Editabile
        Get
            Return Me.TextEdit1.Enabled
        End Get
        Set(value As Boolean)
            Me.TextEdit1.Enabled = value
            If value = False And Me.BackColor = MMain.NT.ColoreSfondoCampo Then
                Me.TextEdit1.BackColor = MMain.NT.ColoreDisattivatoCampo
                Me.BackColor = MMain.NT.ColoreDisattivatoCampo
            End If
        End Set
    End Property
    Private _Campo As New CDati.CCampoControllo
    ''' <summary>
    ''' The mask, display format and precision are set only here, so the currency format follows
    ''' whichever field was assigned last.
    ''' </summary>
    Public Property Campo As CDati.CCampoControllo Implements IControlloCampo.Campo
        Get
            Return _Campo
        End Get
        Set(value As CDati.CCampoControllo)
            _Campo = value
            MMain.NT.StileControlloCampoMobile(TextEdit1, LabelControl1, _Campo, Me)
            ' Without an "ND" parameter the format is "c2" with precision 2. With ND = 3 it
            ' becomes "c3" with precision 3. ND must convert with CInt.
            Dim Mask As String = "c2"
            Dim Nd As Integer = 2
            If _Campo.Parametri.ContainsKey("ND") Then
                Mask = "c" & CStr(_Campo.Parametri("ND").ToString)
                Nd = CInt(_Campo.Parametri("ND"))
            End If
            ' "CU1" overrides the it-IT default. A name CultureInfo does not recognise throws
            ' CultureNotFoundException before the mask is touched.
            Dim Culture As String = "it-IT"
            If _Campo.Parametri.ContainsKey("CU1") Then
                Culture = CStr(_Campo.Parametri("CU1"))
            End If
            Dim CultureDefault As String = System.Globalization.CultureInfo.CurrentCulture.Name
            Dim CulturaLocale As New System.Globalization.CultureInfo(Culture)
            Me.TextEdit1.Properties.Mask.Culture = New System.Globalization.CultureInfo(Culture)
            Me.TextEdit1.Properties.DisplayFormat.FormatString = Mask
            Me.TextEdit1.Properties.EditMask = Mask
            Me.TextEdit1.Properties.Precision = Nd
        End Set
    End Property
    Public Property ElencoCampi As New Dictionary(Of String, CDati.CCampoControllo) Implements IControlloCampo.ElencoCampi


    ''' <summary>
    ''' InitializeComponent has to run first, because NT's initialisation receives TextEdit1 and
    ''' LabelControl1, which it creates.
    ''' </summary>
    Public Sub New()
        ' Chiamata richiesta da Progettazione Windows Form.
        InitializeComponent()
        ' Aggiungere le eventuali istruzioni di inizializzazione dopo la chiamata a InitializeComponent().
        MMain.NT.InizializzaControlloCampo(Me.TextEdit1, Me.LabelControl1, Me)
    End Sub
    Private _Etichetta As String = ""
    ''' <summary>
    ''' The getter returns the stored text, including any added asterisk. For example, "Importo"
    ''' with Obbligatorio True becomes "Importo*". Obbligatorio must therefore be set before
    ''' Etichetta.
    ''' </summary>
    Public Property Etichetta As String Implements IControlloCampo.Etichetta
        Get
            Return _Etichetta
        End Get
        Set(value As String)
            _Etichetta = value
            If _Obbligatorio = True Then _Etichetta = _Etichetta & "*"
            Me.LabelControl1.Text = _Etichetta
            ' A blank label hides LabelControl1, and a later non-blank value does not show it
            ' again.
            If Trim(_Etichetta) = "" Then
                Me.LabelControl1.Visible = False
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
    Private Sub CTesto_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        MMain.NT.RidimensionaCampo(TextEdit1, LabelControl1, Me)
    End Sub
    Private Sub TextEdit1_GotFocus(sender As Object, e As EventArgs) Handles TextEdit1.GotFocus
        MMain.NT.FocusCampo(Me, TextEdit1, _ContenitoreScroll)
    End Sub
    ''' <summary>
    ''' Clicking the label moves focus to the editor only when the editor is visible.
    ''' </summary>
    Private Sub LabelControl1_Click(sender As Object, e As EventArgs) Handles LabelControl1.Click
        If Me.TextEdit1.Visible = True Then
            Me.TextEdit1.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Resets the control's background to the editor's appearance colour before CampoLasciato is
    ''' raised.
    ''' </summary>
    Private Sub TextEdit1_Leave(sender As Object, e As EventArgs) Handles TextEdit1.Leave
        Me.BackColor = Me.TextEdit1.Properties.Appearance.BackColor
        RaiseEvent CampoLasciato(_Campo)
    End Sub

    ''' <summary>
    ''' The border is drawn with _ColoreBordo on each paint. Setting ColoreBordo does not invalidate
    ''' the control, so the new colour only appears at the next repaint.
    ''' </summary>
    Private Sub BordoControllo_Paint(sender As Object, e As PaintEventArgs) Handles Me.Paint
        Dim rc As Rectangle = Me.DisplayRectangle
        ControlPaint.DrawBorder(e.Graphics, rc, _ColoreBordo, ButtonBorderStyle.Solid)
    End Sub
End Class
