' Shows an editable decimal number with a label and keeps it in step with a bound
' CDati.CCampoControllo. Assigning Campo applies the styling and a numeric mask whose decimal
' count comes from the field's "ND" parameter. Values pushed in through ValoreCampo reach the
' editor, and edits come back through EditValueChanged, which writes them to Campo.ValoreCampo and
' raises CambioValore. The shared _Bloccato flag decides whether a change is passed on. Leaving
' the editor or releasing Enter raises CampoLasciato, while most other members pass layout and
' colours straight to the user control or its two child controls.
Imports DevExpress.XtraBars.Docking
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraEditors
Imports DevExpress.XtraTab

Friend Class CNumeroVirgola
    Implements IControlloCampo

    Public Property PaginaTab() As DevExpress.XtraTab.XtraTabPage Implements IControlloCampo.PaginaTab
    ''' <summary>
    ''' The MMain.NT.TabCampo call runs before TextEdit1 takes focus.
    ''' </summary>
    Public Sub ImpostaFocus() Implements IControlloCampo.ImpostaFocus
        MMain.NT.TabCampo(Me)
        TextEdit1.Focus()
    End Sub
    Public Event CampoLasciato As IControlloCampo.CampoLasciatoEventHandler Implements IControlloCampo.CampoLasciato

    ''' <summary>
    ''' The getter reports the editor's visibility, not the user control's own Visible, which is
    ''' exposed separately as VisibleC.
    ''' </summary>
    Public Property Visualizzabile() As Boolean Implements IControlloCampo.Visualizzabile
        Get
            Return TextEdit1.Visible
        End Get
        Set(ByVal value As Boolean)
            ' Only False has an effect; setting True leaves every control as it is.
            If value = False Then
                MMain.NT.StileControlloCampoNONVisualizzabile(TextEdit1, LabelControl1, Me)
            End If
        End Set
    End Property

    ''' <summary>
    ''' The border is redrawn on every Paint with the current _ColoreBordo. Changing ColoreBordo
    ''' does not invalidate the control, so the new colour appears at the next repaint.
    ''' </summary>
    Private Sub BordoControllo_Paint(sender As Object, e As PaintEventArgs) Handles Me.Paint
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
    Public Property AnchorC() As AnchorStyles Implements IControlloCampo.AnchorC
        Get
            Return Me.Anchor
        End Get
        Set(ByVal value As AnchorStyles)
            Me.Anchor = value
        End Set
    End Property
    Public Property Margini() As Padding Implements IControlloCampo.Margini
        Get
            Return Me.Margin
        End Get
        Set(ByVal value As Padding)
            Me.Margin = value
        End Set
    End Property
    Public Property DockC() As DockStyle Implements IControlloCampo.DockC
        Get
            Return Me.Dock
        End Get
        Set(ByVal value As DockStyle)
            Me.Dock = value
        End Set
    End Property

    Public Property Cella As CCella Implements IControlloCampo.Cella
    ''' <summary>
    ''' -1 is the value until a caller assigns one; this class only stores it and never reads it.
    ''' </summary>
    Private _AltezzaControllo As Integer = -1
    Public Property AltezzaControllo() As Integer Implements IControlloCampo.AltezzaControllo
        Get
            Return _AltezzaControllo
        End Get
        Set(ByVal value As Integer)
            _AltezzaControllo = value
        End Set
    End Property
    Public Property ColoreCampo() As System.Drawing.Color Implements IControlloCampo.ColoreCampo
        Get
            Return TextEdit1.ForeColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            TextEdit1.ForeColor = value
        End Set
    End Property
    Public Property ColoreEtichetta() As System.Drawing.Color Implements IControlloCampo.ColoreEtichetta
        Get
            Return LabelControl1.ForeColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            LabelControl1.ForeColor = value
        End Set
    End Property

    ''' <summary>
    ''' This field initializer runs before the constructor, so each instance starts with the colour
    ''' MMain.NT holds at creation time.
    ''' </summary>
    Private _ColoreBordo As System.Drawing.Color = MMain.NT.ColoreBordoControllo
    Public Property ColoreBordo() As System.Drawing.Color Implements IControlloCampo.ColoreBordo
        Get
            Return _ColoreBordo
        End Get
        Set(ByVal value As System.Drawing.Color)
            _ColoreBordo = value
        End Set
    End Property

    Public Property FontEtichetta() As System.Drawing.Font Implements IControlloCampo.FontEtichetta
        Get
            Return LabelControl1.Font
        End Get
        Set(ByVal value As System.Drawing.Font)
            LabelControl1.Font = value
        End Set
    End Property

    Public Property FontCampo() As System.Drawing.Font Implements IControlloCampo.FontCampo
        Get
            Return TextEdit1.Font
        End Get
        Set(ByVal value As System.Drawing.Font)
            TextEdit1.Font = value
        End Set
    End Property
    Public Property Dettaglio As IDettaglio Implements IControlloCampo.Dettaglio

    Public Property ColoreSfondoCampo() As System.Drawing.Color Implements IControlloCampo.ColoreSfondoCampo
        Get
            Return TextEdit1.BackColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            TextEdit1.BackColor = Value
            ' The user control's background is set too, so the area around the editor matches it.
            ' Editabile compares this background colour when deciding whether to grey the field.
            BackColor = Value
        End Set
    End Property
    Public Property ContenitoreScroll As DevExpress.XtraEditors.XtraScrollableControl Implements IControlloCampo.ContenitoreScroll
    Private _Chiave As String = ""
    Public Property Chiave() As String Implements IControlloCampo.Chiave
        Get
            Return _Chiave
        End Get
        Set(ByVal value As String)
            _Chiave = value
        End Set
    End Property

    Private _Bloccato As Boolean = False
    Public Property Bloccato() As Boolean Implements IControlloCampo.Bloccato
        Get
            Return _Bloccato
        End Get
        Set(ByVal value As Boolean)
            _Bloccato = value
        End Set
    End Property
    Public Event CambioValore As IControlloCampo.CambioValoreEventHandler Implements IControlloCampo.CambioValore
    Private _Obbligatorio As Boolean = False
    Public Property Obbligatorio() As Boolean Implements IControlloCampo.Obbligatorio
        Get
            Return _Obbligatorio
        End Get
        Set(ByVal value As Boolean)
            _Obbligatorio = value
        End Set
    End Property

    ''' <summary>
    ''' Holds either what the caller last assigned or what the editor last reported, converted to
    ''' Double when it came in as a string.
    ''' </summary>
    Private _ValoreCampo As Object = Nothing
    ''' <summary>
    ''' Assigning EditValue raises EditValueChanged at once. BloccoMODATT is stored in _Bloccato
    ''' first so that, when True, the handler neither copies the value back into Campo.Valore nor
    ''' raises CambioValore. The flag then goes back to what it was, so a Bloccato set earlier from
    ''' outside survives.
    ''' </summary>
    Public Property ValoreCampo(ByVal BloccoMODATT As Boolean) As Object Implements IControlloCampo.ValoreCampo
        Get
            ' The getter ignores BloccoMODATT.
            Return _ValoreCampo
        End Get
        Set(ByVal value As Object)
            Dim bBloccatoPrecedente As Boolean = _Bloccato
            _Bloccato = BloccoMODATT
            _ValoreCampo = value
            TextEdit1.EditValue = _ValoreCampo
            _Bloccato = bBloccatoPrecedente
        End Set
    End Property

    Private Sub TextEdit1_EditValueChanged(sender As Object, e As EventArgs) Handles TextEdit1.EditValueChanged
        ' While _Bloccato is True, a change neither updates _ValoreCampo nor reaches Campo or
        ' listeners. This covers both a lock set from outside and a ValoreCampo assignment with
        ' BloccoMODATT True.
        If _Bloccato = False Then

            'SISTEMO IL VALORE AFFINCHè SIA DOUBLE LETTO SIA LE COSE STRINGA SIA QULLE NUMERICHE

            _ValoreCampo = TextEdit1.EditValue

            ' CDbl parses with the current culture, so the dot becomes the culture's decimal
            ' separator, e.g. "3.5" becomes "3,5" under a comma culture, which parses to 3.5. A
            ' string that is not a number throws here.
            If TypeOf _ValoreCampo Is String Then
                _ValoreCampo = CDbl(Replace(_ValoreCampo, ".", Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator))
            End If

            ' Before any Campo is assigned, this writes into the default instance created with
            ' _Campo. Listeners receive the same object that was just updated.
            Campo.ValoreCampo = _ValoreCampo
            RaiseEvent CambioValore(Campo)
        End If

    End Sub

    Public Property Editabile() As Boolean Implements IControlloCampo.Editabile
        Get
            Return TextEdit1.Enabled
        End Get
        Set(ByVal value As Boolean)
            TextEdit1.Enabled = value
            ' The field is greyed only while its background still equals the default field colour,
            ' so a colour set through ColoreSfondoCampo is kept. Setting True re-enables the
            ' editor but does not restore the colour.
            If value = False And BackColor = MMain.NT.ColoreSfondoCampo Then
                TextEdit1.BackColor = MMain.NT.ColoreDisattivatoCampo
                BackColor = MMain.NT.ColoreDisattivatoCampo
            End If
        End Set
    End Property
    ''' <summary>
    ''' Starts as a new instance, so Campo and the value handler have an object to use before the
    ''' caller assigns one.
    ''' </summary>
    Private _Campo As New CDati.CCampoControllo
    Public Property Campo() As CDati.CCampoControllo Implements IControlloCampo.Campo
        Get
            Return _Campo
        End Get
        Set(ByVal value As CDati.CCampoControllo)
            ' The styling call runs before the mask lines below, so the numeric mask and precision
            ' are set after it.
            _Campo = value
            'QUI SETTA TUTTI I PARAMETRI DELLA TABELLA STILI
            ' e imposta la mask del numero con i decimali
            MMain.NT.StileControlloCampoMobile(TextEdit1, LabelControl1, _Campo, Me)
            ' Without an "ND" parameter, two decimals are used: mask "n2" and Precision 2. With ND
            ' = 3, the mask becomes "n3" and Precision 3, so 1.5 displays with three decimals.
            Dim Mask As String = "n2"
            Dim ND As Integer = 2
            If _Campo.Parametri.ContainsKey("ND") Then
                Mask = "n" & _Campo.Parametri("ND").ToString
                ' The parameter value is assigned straight to an Integer, so it must convert to a
                ' whole number or the assignment throws.
                ND = _Campo.Parametri("ND")
            End If
            Me.TextEdit1.Properties.Mask.MaskType = DevExpress.XtraEditors.Mask.MaskType.Numeric
            Me.TextEdit1.Properties.Mask.EditMask = Mask
            ' The edit mask also serves as the display format, so the value shows the same number
            ' of decimals whether or not the editor has focus.
            Me.TextEdit1.Properties.Mask.UseMaskAsDisplayFormat = True
            Me.TextEdit1.Properties.Precision = ND
        End Set

    End Property
    Private _ElencoCampi As New Dictionary(Of String, CDati.CCampoControllo)
    Public Property ElencoCampi() As Dictionary(Of String, CDati.CCampoControllo) Implements IControlloCampo.ElencoCampi
        Get
            Return _ElencoCampi
        End Get
        Set(ByVal value As Dictionary(Of String, CDati.CCampoControllo))
            _ElencoCampi = value
        End Set
    End Property

    Public Sub New()
        ' Chiamata richiesta da Progettazione Windows Form.
        InitializeComponent()

        ' Aggiungere le eventuali istruzioni di inizializzazione dopo la chiamata a InitializeComponent().
        ' IMPOSTA GLI STILI DEFAULT X IL CONTROLLO
        MMain.NT.InizializzaControlloCampo(TextEdit1, LabelControl1, Me)
    End Sub

    Private _Etichetta As String = ""
    Public Property Etichetta() As String Implements IControlloCampo.Etichetta
        Get
            Return _Etichetta
        End Get
        Set(ByVal value As String)
            _Etichetta = value
            ' The asterisk depends on Obbligatorio at the moment of assignment, so Obbligatorio
            ' has to be set first. "Prezzo" with Obbligatorio True becomes "Prezzo*".
            If _Obbligatorio Then _Etichetta = _Etichetta & "*"
            LabelControl1.Text = _Etichetta
            ' An empty or blank label hides LabelControl1. Nothing here makes it visible again
            ' when a non-blank label is set later.
            If Trim(_Etichetta) = "" Then LabelControl1.Visible = False
        End Set
    End Property
    Public Property VisibleC() As Boolean Implements IControlloCampo.VisibleC
        Get
            Return MyBase.Visible
        End Get
        Set(ByVal value As Boolean)
            MyBase.Visible = value
        End Set
    End Property

    Private Sub CTesto_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        MMain.NT.RidimensionaCampo(TextEdit1, LabelControl1, Me)
    End Sub

    Private Sub TextEdit1_GotFocus(sender As Object, e As EventArgs) Handles TextEdit1.GotFocus
        ' This passes the backing field of ContenitoreScroll, which is Nothing unless the property
        ' was assigned.
        MMain.NT.FocusCampo(Me, TextEdit1, _ContenitoreScroll)
    End Sub

    Private Sub LabelControl1_Click(sender As Object, e As EventArgs) Handles LabelControl1.Click
        ' Clicking the label moves focus to the editor only while the editor is visible.
        If TextEdit1.Visible = True Then TextEdit1.Focus()
    End Sub

    Private Sub TextEdit1_Leave(sender As Object, e As EventArgs) Handles TextEdit1.Leave
        ' On leaving, the user control's background is reset to the editor's appearance colour,
        ' which can differ from a colour set through ColoreSfondoCampo.
        BackColor = TextEdit1.Properties.Appearance.BackColor
        RaiseEvent CampoLasciato(_Campo)
    End Sub

    Private Sub TextEdit1_KeyUp(sender As Object, e As KeyEventArgs) Handles TextEdit1.KeyUp
        ' CampoLasciato fires on Enter as well as on Leave, so pressing Enter and then leaving the
        ' field raises it twice.
        If e.KeyCode = Keys.Enter Then
            RaiseEvent CampoLasciato(_Campo)
        End If
    End Sub

End Class
