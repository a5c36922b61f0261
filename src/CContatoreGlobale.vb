' A field control that pairs a DevExpress text editor with a label and implements IControlloCampo,
' passing its layout and colour properties straight through to itself or its two children.
' Assigning Campo styles the control and shows the translated AUTOCOMPO text in silver as a
' placeholder while the stored value stays empty. Focus clears the placeholder and leaving
' restores it. User edits flow from EditValueChanged into _ValoreCampo, then into Campo, then out
' through CambioValore. Every code path that writes the editor text sets _Bloccato around the
' write, which mutes that handler so placeholder or programmatic writes are not taken as user
' input.
Partial Class CContatoreGlobale
    Implements IControlloCampo

#Region "CONTENITORI"
    Public Property PaginaTab As DevExpress.XtraTab.XtraTabPage = Nothing Implements IControlloCampo.PaginaTab
    Public Sub ImpostaFocus() Implements IControlloCampo.ImpostaFocus
        ' TabCampo runs before the inner editor takes focus; focusing TextEdit1 then triggers its
        ' GotFocus handler, which clears the placeholder when the value is empty.
        MMain.NT.TabCampo(Me)
        Me.TextEdit1.Focus()
    End Sub
    Public Property ContenitoreScroll As DevExpress.XtraEditors.XtraScrollableControl = Nothing Implements IControlloCampo.ContenitoreScroll
    Public Event CampoLasciato(Campo As CDati.CCampoControllo) Implements IControlloCampo.CampoLasciato 'AVVISO GLI UTILIZZATORI DEL CONTROLLO CHE BISOGNA RIAGGIORNARE IL DBGRID
    ''' <summary>
    ''' The getter reports the editor's visibility; the setter acts only on False, so assigning True
    ''' changes nothing here.
    ''' </summary>
    Public Property Visualizzabile As Boolean Implements IControlloCampo.Visualizzabile
        Get
            Return Me.TextEdit1.Visible
        End Get
        Set(value As Boolean)
            If value = False Then
                MMain.NT.StileControlloCampoNONVisualizzabile(Me.TextEdit1, Me.LabelControl1, Me)
            End If
        End Set
    End Property
#End Region

#Region "BORDO"
    ''' <summary>
    ''' Starts from the shared default and is read by every Paint; a new value set through
    ''' ColoreBordo shows on the next repaint.
    ''' </summary>
    Private _ColoreBordo As Color = MMain.NT.ColoreBordoControllo
    Private Sub BordoControllo_Paint(sender As Object, e As PaintEventArgs) Handles Me.Paint
        ControlPaint.DrawBorder(e.Graphics, Me.DisplayRectangle, _ColoreBordo, ButtonBorderStyle.Solid)
    End Sub
#End Region

#Region "POSIZIONE"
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

    Public Property DockC As System.Windows.Forms.DockStyle Implements IControlloCampo.DockC
        Get
            Return Me.Dock
        End Get
        Set(value As System.Windows.Forms.DockStyle)
            Me.Dock = value
        End Set
    End Property

    Public Property Cella As CCella = Nothing Implements IControlloCampo.Cella


    ''' <summary>
    ''' Defaults to -1; nothing in this control reads it.
    ''' </summary>
    Public Property AltezzaControllo As Integer = -1 Implements IControlloCampo.AltezzaControllo
#End Region

#Region "STILE CONTROLLO"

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


    Public Property Dettaglio As IDettaglio Implements IControlloCampo.Dettaglio

    Public Property ColoreSfondoCampo As Color Implements IControlloCampo.ColoreSfondoCampo
        Get
            Return TextEdit1.BackColor
        End Get
        Set(value As Color)
            TextEdit1.BackColor = value
            ' Both the editor and the control itself are recoloured, so the area around the editor
            ' inside the drawn border matches the field.
            Me.BackColor = value
        End Set
    End Property
#End Region

#Region "SEGNALATORI"
    Public Property Chiave As String = "" Implements IControlloCampo.Chiave
    ''' <summary>
    ''' Its backing field _Bloccato is also the flag that makes TextEdit1_EditValueChanged return
    ''' early, so every code write of the editor text sets it first and clears it afterwards.
    ''' </summary>
    Public Property Bloccato As Boolean = False Implements IControlloCampo.Bloccato
    Public Event CambioValore(Campo As CDati.CCampoControllo) Implements IControlloCampo.CambioValore
    ''' <summary>
    ''' Read by the Etichetta setter, so it must be set before Etichetta for the asterisk to appear.
    ''' </summary>
    Public Property Obbligatorio As Boolean = False Implements IControlloCampo.Obbligatorio
#End Region

#Region "PROPRIETÀ"

    Private _ValoreCampo As Object
    ''' <summary>
    ''' BloccoMODATT matters only when setting; the getter ignores it and returns the stored object.
    ''' </summary>
    Public Property ValoreCampo(BloccoMODATT As Boolean) As Object Implements IControlloCampo.ValoreCampo

        Get

            Return _ValoreCampo
        End Get
        Set(value As Object)
            ' Bloccato's backing field doubles as the flag that mutes EditValueChanged, so
            ' BloccoMODATT = True writes the value without updating Campo or raising CambioValore.
            ' The flag then goes back to what Bloccato held before.
            Dim bBloccatoPrecedente As Boolean = _Bloccato
            _Bloccato = BloccoMODATT
            _ValoreCampo = value
            ' This assignment fires EditValueChanged, so _Bloccato must already be set here and
            ' only restored afterwards.
            Me.TextEdit1.EditValue = _ValoreCampo
            ' When the field's style has a "CDT" entry, it is converted with CInt and passed to
            ' COLORE for the text colour; otherwise the shared field text colour applies.
            If _Campo.Stile.ContainsKey("CDT") Then
                Me.TextEdit1.Properties.Appearance.ForeColor = MMain.NT.COLORE(CInt(_Campo.Stile("CDT")))
            Else
                Me.TextEdit1.Properties.Appearance.ForeColor = MMain.NT.ColoreTestoCampo 'RESTITUISCO IL COLORE uniforme AI CAMPI
            End If
            _Bloccato = bBloccatoPrecedente
        End Set
    End Property


    Public Property Editabile As Boolean Implements IControlloCampo.Editabile
        Get

            Return TextEdit1.Enabled
        End Get
        Set(value As Boolean)

            Me.TextEdit1.Enabled = value
            ' Only a control still on the standard field background switches to the disabled
            ' colour; a custom background is left as it is.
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
            ' Setting Campo after ValoreCampo wipes the value back to empty and shows the
            ' placeholder again, so the field must be assigned first.
            _Campo = value
            MMain.NT.StileControlloCampoMobile(Me.TextEdit1, Me.LabelControl1, _Campo, Me)
            _Bloccato = True
            _ValoreCampo = ""
            ' Muted by _Bloccato, so the placeholder text never reaches _ValoreCampo or Campo
            ' through EditValueChanged.
            TextEdit1.Text = MMain.NT.TR("AUTOCOMPO")
            ' The value is left as "" so GotFocus and Leave recognise the field as empty and swap
            ' the placeholder in and out.
            _ValoreCampo = ""
            _Bloccato = False
            TextEdit1.ForeColor = Color.Silver
        End Set
    End Property

    Private _ElencoCampi As New Dictionary(Of String, CDati.CCampoControllo)
    Public Property ElencoCampi As Dictionary(Of String, CDati.CCampoControllo) Implements IControlloCampo.ElencoCampi
        Get
            Return _ElencoCampi
        End Get
        Set(value As Dictionary(Of String, CDati.CCampoControllo))
            ' Replaces the whole dictionary reference; this control does not read its contents.
            _ElencoCampi = value
        End Set
    End Property
#End Region

#Region "SUBNEW"
    Public Sub New()

        ' Chiamata richiesta da Progettazione Windows Form.
        InitializeComponent()

        ' Aggiungere le eventuali istruzioni di inizializzazione dopo la chiamata a InitializeComponent().
        MMain.NT.InizializzaControlloCampo(Me.TextEdit1, Me.LabelControl1, Me)

    End Sub
#End Region

#Region "ETICHETTA"
    Private _Etichetta As String = ""
    Public Property Etichetta As String Implements IControlloCampo.Etichetta
        Get
            Return _Etichetta
        End Get
        Set(value As String)
            _Etichetta = value
            ' For example, with Obbligatorio True, "Nome" becomes "Nome*", and the getter then
            ' returns "Nome*".
            If _Obbligatorio Then _Etichetta = _Etichetta & "*"
            Me.LabelControl1.Text = _Etichetta
            ' An empty or whitespace-only label hides the label control.
            If Trim(_Etichetta) = "" Then LabelControl1.Visible = False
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

#End Region

#Region "ALTRO"
    Private Sub CTesto_Resize(sender As System.Object, e As System.EventArgs) Handles Me.Resize
        ' Every resize hands the layout of the editor and label to RidimensionaCampo.
        MMain.NT.RidimensionaCampo(Me.TextEdit1, Me.LabelControl1, Me)
    End Sub
#End Region

#Region "CONTROLLO"


    Private Sub TextEdit1_EditValueChanged(sender As System.Object, e As System.EventArgs) Handles TextEdit1.EditValueChanged
        If _Bloccato Then Exit Sub
        ' The value is taken from Text, so after a user edit _ValoreCampo always holds a string.
        _ValoreCampo = TextEdit1.Text
        Me.Campo.ValoreCampo(False) = _ValoreCampo
        RaiseEvent CambioValore(Me.Campo)
    End Sub

    Private Sub TextEdit1_KeyUp(sender As Object, e As KeyEventArgs) Handles TextEdit1.KeyUp
        Select Case e.KeyCode
            Case Keys.Enter
                ' Enter raises CampoLasciato without moving focus, so a later Leave raises it a
                ' second time for the same field.
                RaiseEvent CampoLasciato(_Campo)
        End Select
    End Sub

    Private Sub TextEdit1_GotFocus(sender As System.Object, e As System.EventArgs) Handles TextEdit1.GotFocus
        ' Only an empty value clears the editor; the clearing is muted so it does not count as an
        ' edit.
        If _ValoreCampo = "" Then
            _Bloccato = True
            TextEdit1.Text = ""
            _Bloccato = False
            TextEdit1.ForeColor = MMain.NT.ColoreTestoCampo
        End If
        MMain.NT.FocusCampo(Me, TextEdit1, Me._ContenitoreScroll)
    End Sub

    Private Sub TextEdit1_Leave(sender As Object, e As System.EventArgs) Handles TextEdit1.Leave
        ' Resets the control background to the editor's appearance background.
        Me.BackColor = TextEdit1.Properties.Appearance.BackColor
        RaiseEvent CampoLasciato(_Campo)
        ' An empty field gets the silver placeholder back, muted as in the Campo setter, with the
        ' stored value kept as "".
        If _ValoreCampo = "" Then
            _Bloccato = True
            TextEdit1.Text = MMain.NT.TR("AUTOCOMPO")
            _ValoreCampo = ""
            _Bloccato = False
            TextEdit1.ForeColor = Color.Silver
        End If
    End Sub
#End Region

End Class
