' An e-mail entry field: a DevExpress text editor paired with a caption label, exposed to the rest
' of the program through IControlloCampo properties, most of which read and write the control, the
' editor or the label directly. Values come in through ValoreCampo, which writes the editor text
' while the blocking flag passed in is applied. User edits go out through the EditValueChanged
' handler, which copies the text into Campo and raises CambioValore unless _Bloccato is set.
' Leaving the editor or pressing Enter raises CampoLasciato with the current Campo. Pressing the
' editor's button passes the text and Dettaglio to NT.InviaEmailBaseDaDettaglio.
Imports DevExpress.XtraEditors

Friend Class CEmail
    Inherits UserControl
    Implements IControlloCampo

    ''' <summary>
    ''' While True, editor text changes are ignored by the EditValueChanged handler, so no
    ''' CambioValore is raised and Campo is not updated.
    ''' </summary>
    Private _Bloccato As Boolean = False
    Private _Obbligatorio As Boolean = False
    ''' <summary>
    ''' Holds whichever came last: a value set through ValoreCampo or the editor text copied on
    ''' change. The ValoreCampo getter returns it whatever argument is given.
    ''' </summary>
    Private _ValoreCampo As Object
    ''' <summary>
    ''' Starts as an empty object and is replaced by the Campo setter. It is the object carried by
    ''' both CambioValore and CampoLasciato.
    ''' </summary>
    Private _Campo As New CDati.CCampoControllo
    Private _ElencoCampi As New Dictionary(Of String, CDati.CCampoControllo)
    Private _Etichetta As String = ""

    '******************************************************************
    '*** Contenuto:   Costruttore                                   ***
    '***                                                            ***
    '*** Dettaglio:   Inizializzazione componenti form e impostazioni  ***
    '***              controllo                                     ***
    '******************************************************************
    Public Sub New()
        MyBase.New()

        InitializeComponent()
        ' TextEdit1 and LabelControl1 are passed here, so this call has to come after
        ' InitializeComponent, which creates them.
        NT.InizializzaControlloCampo(TextEdit1, LabelControl1, Me)
    End Sub

    Public Property Etichetta As String Implements IControlloCampo.Etichetta
        Get
            Return _Etichetta
        End Get
        Set(value As String)
            _Etichetta = value
            ' The asterisk is stored as well, so the getter returns it. Obbligatorio must already
            ' be True when Etichetta is set. For example, "Email" becomes "Email*", and setting
            ' Obbligatorio later does not change the caption.
            If _Obbligatorio Then _Etichetta += "*"
            LabelControl1.Text = _Etichetta
            ' This setter only ever hides the label; a later non-blank caption does not show it
            ' again. A blank caption on a mandatory field becomes "*", which is not blank, so the
            ' label stays visible showing just the asterisk.
            If Trim(_Etichetta) = "" Then LabelControl1.Visible = False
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
    ''' Each resize of this control passes the editor, the label and the control again to
    ''' NT.RidimensionaCampo.
    ''' </summary>
    Private Sub CTesto_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        NT.RidimensionaCampo(TextEdit1, LabelControl1, Me)
    End Sub

    '******************************************************************
    '*** Contenuto:   Evento di focus del controllo                  ***
    '***                                                            ***
    '*** Dettaglio:   Posizionamento sul controllo selezionato      ***
    '******************************************************************
    Private Sub TextEdit1_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextEdit1.GotFocus
        ' _ContenitoreScroll is Nothing here until ContenitoreScroll has been set.
        NT.FocusCampo(Me, TextEdit1, _ContenitoreScroll)
    End Sub

    Private Sub LabelControl1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LabelControl1.Click
        ' Clicking the caption moves focus to the editor, but only while the editor is visible.
        If TextEdit1.Visible Then TextEdit1.Focus()
    End Sub

    '******************************************************************
    '*** Contenuto:   Evento di fuori focus del controllo                  ***
    '******************************************************************
    Private Sub TextEdit1_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextEdit1.Leave
        ' On leaving, the control's background is set to the editor's appearance background color.
        Me.BackColor = TextEdit1.Properties.Appearance.BackColor
        ' The event carries the Campo object, not the text; Campo holds only what the last
        ' unblocked EditValueChanged wrote into it.
        RaiseEvent CampoLasciato(_Campo)
    End Sub

    Private Sub TextEdit1_ButtonPressed(sender As Object, e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) Handles TextEdit1.ButtonPressed

        ' The button does nothing while FM is Nothing.
        If Not IsNothing(FM) Then
            ' When the send call returns False, the message in Errore is shown through
            ' FM.VisualizzaErrore.
            If Not NT.InviaEmailBaseDaDettaglio(Dettaglio.NomeTabella, TextEdit1.Text, Dettaglio, Errore) Then FM.VisualizzaErrore(Errore.MessaggioErrore)
        End If


    End Sub

#Region "Proprieta"



#Region "Aspetto"

    Public Property Visualizzabile As Boolean Implements IControlloCampo.Visualizzabile
        Get
            Return TextEdit1.Visible
        End Get
        Set(value As Boolean)
            ' Only False has an effect. Setting True restores nothing, and the getter reports the
            ' editor's own Visible.
            If Not value Then NT.StileControlloCampoNONVisualizzabile(TextEdit1, LabelControl1, Me)
        End Set
    End Property

#Region "Bordo"

    ''' <summary>
    ''' This color is read on every Paint.
    ''' </summary>
    Private _ColoreBordo As Color = NT.ColoreBordoControllo

    '*************************************************************************
    '*** Contenuto:   Disegna il bordo del controllo se previsto            ***
    '*************************************************************************
    Private Sub BordoControllo_Paint(ByVal sender As System.Object, _
                                     ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        ' Draws a solid border round DisplayRectangle on each paint. Setting ColoreBordo does not
        ' repaint, so the new color shows at the next Paint.
        ControlPaint.DrawBorder(e.Graphics, Me.DisplayRectangle, _ColoreBordo, ButtonBorderStyle.Solid)
    End Sub

#End Region

#Region "Dimensione e posizione"

    ''' <summary>
    ''' HeightC, WidthC, TopC, LeftC, AnchorC, Margini and DockC read and write the UserControl's
    ''' own layout members, with no other effect.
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
    ''' Default -1; this class only stores and returns it.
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

#End Region

#Region "Font e colori"

    ''' <summary>
    ''' Sets the editor's text color only; the caption has its own ColoreEtichetta.
    ''' </summary>
    Public Property ColoreCampo As Color Implements IControlloCampo.ColoreCampo
        Get
            Return TextEdit1.ForeColor
        End Get
        Set(value As Color)
            TextEdit1.ForeColor = value
        End Set
    End Property

    Public Property ColoreEtichetta As Color Implements IControlloCampo.ColoreEtichetta
        Get
            Return LabelControl1.ForeColor
        End Get
        Set(value As Color)
            LabelControl1.ForeColor = value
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
            Return LabelControl1.Font
        End Get
        Set(value As Font)
            LabelControl1.Font = value
        End Set
    End Property

    Public Property FontCampo As Font Implements IControlloCampo.FontCampo
        Get
            Return TextEdit1.Font
        End Get
        Set(value As Font)
            TextEdit1.Font = value
        End Set
    End Property

    ''' <summary>
    ''' Read when the editor button is pressed, for its NomeTabella and as the record passed with
    ''' the text.
    ''' </summary>
    Private _Dettaglio As IDettaglio = Nothing

    Public Property Dettaglio As IDettaglio Implements IControlloCampo.Dettaglio
        Get
            Return _Dettaglio
        End Get
        Set(value As IDettaglio)
            _Dettaglio = value
        End Set
    End Property

    Public Property ColoreSfondoCampo As Color Implements IControlloCampo.ColoreSfondoCampo
        Get
            Return TextEdit1.BackColor
        End Get
        Set(value As Color)
            TextEdit1.BackColor = value
            ' The control's background is set too, so the area inside the painted border matches
            ' the editor. Editabile compares this background with NT.ColoreSfondoCampo, so a
            ' custom color here stops Editabile from applying the disabled color.
            Me.BackColor = value
        End Set
    End Property

#End Region

    Private _Chiave As String = ""

    Public Property Chiave As String Implements IControlloCampo.Chiave
        Get
            Return _Chiave
        End Get
        Set(value As String)
            _Chiave = value
        End Set
    End Property

    Public Property Bloccato As Boolean Implements IControlloCampo.Bloccato
        Get
            Return _Bloccato
        End Get
        Set(value As Boolean)
            _Bloccato = value
        End Set
    End Property

    Public Property Obbligatorio As Boolean Implements IControlloCampo.Obbligatorio
        Get
            Return _Obbligatorio
        End Get
        Set(value As Boolean)
            _Obbligatorio = value
        End Set
    End Property

    ''' <summary>
    ''' BloccoMODATT matters only when setting; it becomes _Bloccato for the duration of the
    ''' assignment.
    ''' </summary>
    Public Property ValoreCampo(BloccoMODATT As Boolean) As Object Implements IControlloCampo.ValoreCampo
        Get
            Return _ValoreCampo
        End Get
        Set(value As Object)
            Dim bBloccatoPrecedente As Boolean = _Bloccato
            _Bloccato = BloccoMODATT
            _ValoreCampo = value
            ' Setting Text can fire EditValueChanged, and at that moment _Bloccato equals
            ' BloccoMODATT. ValoreCampo(False) = "x" writes "x" into Campo and raises
            ' CambioValore; ValoreCampo(True) = "x" raises nothing.
            TextEdit1.Text = _ValoreCampo
            ' Bloccato goes back afterwards to what it was before, including any value set through
            ' the Bloccato property.
            _Bloccato = bBloccatoPrecedente
        End Set
    End Property

    Public Event CambioValore(ByVal ValoreCampo As CDati.CCampoControllo) Implements IControlloCampo.CambioValore

    '******************************************************************
    '*** Contenuto:   Evento di cambio valore sul controllo testo   ***
    '******************************************************************
    Private Sub TextEdit1_EditValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextEdit1.EditValueChanged
        If Not _Bloccato Then
            ' The text is stored as _ValoreCampo and written into the current Campo before the
            ' event, so handlers receive the updated object.
            _ValoreCampo = TextEdit1.Text
            Campo(False) = _ValoreCampo
            RaiseEvent CambioValore(Campo)
        End If
    End Sub

    Private Sub TextEdit1_KeyUp(sender As Object, e As KeyEventArgs) Handles TextEdit1.KeyUp
        ' Enter raises CampoLasciato without leaving the editor; a later Leave raises it again, so
        ' handlers may receive it twice for one edit.
        If e.KeyCode = Keys.Enter Then
            RaiseEvent CampoLasciato(_Campo)
        End If

    End Sub

    Public Property Editabile As Boolean Implements IControlloCampo.Editabile
        Get
            ' Reports True only when the editor is both enabled and not read-only.
            Return TextEdit1.Enabled AndAlso Not TextEdit1.Properties.ReadOnly
        End Get
        Set(value As Boolean)
            TextEdit1.Properties.ReadOnly = Not value
            ' The disabled color is applied only when the background is still the standard
            ' NT.ColoreSfondoCampo. Setting True clears ReadOnly but does not restore the earlier
            ' colors.
            If Not value And Me.BackColor = NT.ColoreSfondoCampo Then
                TextEdit1.BackColor = NT.ColoreDisattivatoCampo
                Me.BackColor = NT.ColoreDisattivatoCampo
            End If
        End Set
    End Property

    Public Property Campo As CDati.CCampoControllo Implements IControlloCampo.Campo
        Get
            Return _Campo
        End Get
        Set(value As CDati.CCampoControllo)
            _Campo = value
            ' Replacing Campo restyles the editor and label from the new object. Later events
            ' carry the new object, while handlers that kept the old one see no further changes.
            NT.StileControlloCampoMobile(TextEdit1, LabelControl1, _Campo, Me)
        End Set
    End Property

    Public Property ElencoCampi As Dictionary(Of String, CDati.CCampoControllo) Implements IControlloCampo.ElencoCampi
        Get
            ' Only stored and returned by this class.
            Return _ElencoCampi
        End Get
        Set(value As Dictionary(Of String, CDati.CCampoControllo))
            _ElencoCampi = value
        End Set
    End Property

#End Region

    Public Sub ImpostaFocus() Implements IControlloCampo.ImpostaFocus
        ' NT.TabCampo receives this control before the editor takes focus, so the GotFocus handler
        ' runs after it.
        NT.TabCampo(Me)
        TextEdit1.Focus()
    End Sub

#End Region

    Private _PaginaTab As DevExpress.XtraTab.XtraTabPage = Nothing

    Public Property PaginaTab As DevExpress.XtraTab.XtraTabPage Implements IControlloCampo.PaginaTab
        Get
            Return _PaginaTab
        End Get
        Set(value As DevExpress.XtraTab.XtraTabPage)
            ' Only stored and returned by this class.
            _PaginaTab = value
        End Set
    End Property

    ''' <summary>
    ''' Used as the container passed to NT.FocusCampo whenever the editor gains focus.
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

    ''' <summary>
    ''' Raised when the editor loses focus and when Enter is released in it.
    ''' </summary>
    Public Event CampoLasciato(ByVal ValoreCampo As CDati.CCampoControllo) Implements IControlloCampo.CampoLasciato

End Class
