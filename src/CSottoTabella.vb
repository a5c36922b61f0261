''' <summary>
''' Shows one field whose value is chosen through a sub-table box, using a DevExpress editor
''' (TextEdit1) with a label and implementing IControlloCampo. Layout, colour and font properties
''' pass straight through to the control itself or to TextEdit1 and LabelControl1. Assigning Campo
''' builds a CBOXSottoTabella inside a ToolStripDropDown and registers it in MMain.DB.SottoTabelle
''' under a fresh GUID kept in Chiave. It also wires TextEdit1 events to MMain.DB handlers and shows
''' or hides the editor buttons according to the "txt" and "ntab" parameters. User edits reach
''' _ValoreCampo and Campo through EditValueChanged and raise CambioValore unless _Bloccato is set,
''' while ValoreCampo and ValoreCampoBase write values in with _Bloccato raised.
''' </summary>
Friend Class CSottoTabella
    Implements IControlloCampo

    Private _PaginaTab As DevExpress.XtraTab.XtraTabPage = Nothing

    Public Property PaginaTab() As DevExpress.XtraTab.XtraTabPage Implements IControlloCampo.PaginaTab
        Get
            Return _PaginaTab
        End Get
        Set(ByVal value As DevExpress.XtraTab.XtraTabPage)
            _PaginaTab = value
        End Set
    End Property

    ''' <summary>
    ''' MMain.NT.TabCampo runs before the focus moves. Focusing TextEdit1 then fires
    ''' TextEdit1_GotFocus, which passes _ContenitoreScroll to MMain.NT.FocusCampo.
    ''' </summary>
    Public Sub ImpostaFocus() Implements IControlloCampo.ImpostaFocus

        MMain.NT.TabCampo(Me)

        TextEdit1.Focus()


    End Sub

    ''' <summary>
    ''' Stays Nothing until a caller sets ContenitoreScroll, and is handed to MMain.NT.FocusCampo
    ''' each time TextEdit1 gains focus.
    ''' </summary>
    Private _ContenitoreScroll As DevExpress.XtraEditors.XtraScrollableControl = Nothing
    Public Property ContenitoreScroll() As DevExpress.XtraEditors.XtraScrollableControl Implements IControlloCampo.ContenitoreScroll
        Get
            Return _ContenitoreScroll
        End Get
        Set(ByVal value As DevExpress.XtraEditors.XtraScrollableControl)
            _ContenitoreScroll = value
        End Set
    End Property

    ''' <summary>
    ''' Raised only from TextEdit1_Leave, carrying the current _Campo.
    ''' </summary>
    Public Event CampoLasciato(Campo As CDati.CCampoControllo) Implements IControlloCampo.CampoLasciato

    ''' <summary>
    ''' Reads TextEdit1.Visible. The setter acts only on False, applying
    ''' StileControlloCampoNONVisualizzabile; assigning True changes nothing here.
    ''' </summary>
    Public Property Visualizzabile() As Boolean Implements IControlloCampo.Visualizzabile
        Get
            Return (TextEdit1.Visible)
        End Get
        Set(ByVal value As Boolean)
            If Not (value) Then
                MMain.NT.StileControlloCampoNONVisualizzabile(TextEdit1, LabelControl1, Me)
            End If

        End Set
    End Property

    Dim _Cella As CCella = Nothing
    ''' <summary>
    ''' Starts at -1 and is only stored and returned; it is independent of the control's Height.
    ''' </summary>
    Dim _AltezzaControllo As Integer = -1

    ''' <summary>
    ''' InitializeComponent must run first so that TextEdit1 and LabelControl1 exist before they are
    ''' passed to InizializzaControlloCampo.
    ''' </summary>
    Public Sub New()

        ' Chiamata richiesta dalla finestra di progettazione.
        InitializeComponent()

        ' Aggiungere le eventuali istruzioni di inizializzazione dopo la chiamata a InitializeComponent().
        MMain.NT.InizializzaControlloCampo(TextEdit1, LabelControl1, Me)

    End Sub
    Private Sub BordoControllo_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        ' Draws a solid border around DisplayRectangle in _ColoreBordo. Because ColoreBordo does
        ' not invalidate the control, a new colour shows at the next repaint.
        System.Windows.Forms.ControlPaint.DrawBorder(e.Graphics, Me.DisplayRectangle, _ColoreBordo, System.Windows.Forms.ButtonBorderStyle.Solid)
    End Sub

    ''' <summary>
    ''' HeightC, WidthC, TopC, LeftC, AnchorC, Margini and DockC map the interface straight onto the
    ''' control's own geometry.
    ''' </summary>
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
            Return (Me.Width)
        End Get
        Set(ByVal value As Integer)
            Me.Width = value
        End Set
    End Property
    Public Property TopC() As Integer Implements IControlloCampo.TopC
        Get
            Return (Me.Top)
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
            Return (Me.Dock)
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

    Public Property ColoreCampo() As Drawing.Color Implements IControlloCampo.ColoreCampo
        Get
            Return TextEdit1.ForeColor
        End Get
        Set(ByVal value As Drawing.Color)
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
    ''' Taken from MMain.NT.ColoreBordoControllo once, when the instance is created.
    ''' </summary>
    Dim _ColoreBordo As Drawing.Color = MMain.NT.ColoreBordoControllo

    Public Property ColoreBordo() As Drawing.Color Implements IControlloCampo.ColoreBordo
        Get
            Return _ColoreBordo
        End Get
        Set(ByVal value As Drawing.Color)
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
        Set(value As System.Drawing.Font)
            TextEdit1.Font = value
        End Set
    End Property
    Private _Dettaglio As IDettaglio = Nothing
    Public Property Dettaglio() As IDettaglio Implements IControlloCampo.Dettaglio
        Get
            Return _Dettaglio
        End Get
        Set(ByVal value As IDettaglio)
            _Dettaglio = value
        End Set
    End Property
    ''' <summary>
    ''' Paints both the editor and the control itself, so the area inside the border matches the
    ''' editor.
    ''' </summary>
    Public Property ColoreSfondoCampo() As System.Drawing.Color Implements IControlloCampo.ColoreSfondoCampo
        Get
            Return TextEdit1.BackColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            TextEdit1.BackColor = value
            ' Editabile(False) switches to the disabled colour only while Me.BackColor equals
            ' MMain.NT.ColoreSfondoCampo, so a custom colour set here stays in place when the
            ' field is disabled.
            Me.BackColor = value
        End Set
    End Property
    ''' <summary>
    ''' Replaced with a new GUID on every non-Nothing assignment of Campo, so any value set earlier
    ''' through Chiave is lost at that point.
    ''' </summary>
    Dim _Chiave As String = ""

    Public Property Chiave() As String Implements IControlloCampo.Chiave
        Get
            Return _Chiave
        End Get
        Set(ByVal value As String)
            _Chiave = value
        End Set
    End Property

    Dim _Bloccato As Boolean = False

    '' Indica che il controllo non deve scatenare l'evento di CambioValore
    '1 = no eventi da controllo (aggiornamento GUI da MODATT)
    Public Property Bloccato() As Boolean Implements IControlloCampo.Bloccato
        Get
            Return _Bloccato
        End Get
        Set(ByVal value As Boolean)
            _Bloccato = value
        End Set
    End Property
    Public Event CambioValore(Campo As CDati.CCampoControllo) Implements IControlloCampo.CambioValore

    ''' <summary>
    ''' Not part of IControlloCampo; it is only stored and returned.
    ''' </summary>
    Dim _GGUIDValore As String = ""

    Public Property GGUIDValore() As String
        Get
            Return _GGUIDValore
        End Get
        Set(ByVal value As String)
            _GGUIDValore = value
        End Set
    End Property
    Dim _Obbligatorio As Boolean = False
    Public Property Obbligatorio() As Boolean Implements IControlloCampo.Obbligatorio
        Get
            Return _Obbligatorio
        End Get
        Set(ByVal value As Boolean)
            _Obbligatorio = value
        End Set
    End Property

    ''' <summary>
    ''' Holds the last value written by ValoreCampo or ValoreCampoBase, or TextEdit1.Text after a
    ''' user edit.
    ''' </summary>
    Dim _ValoreCampo As Object
    Dim _Campo As CDati.CCampoControllo = New CDati.CCampoControllo

    ''' <summary>
    ''' The BloccoMODATT argument becomes _Bloccato only while the text is written, so True keeps
    ''' EditValueChanged from raising CambioValore. Afterwards _Bloccato goes back to what it was
    ''' before this call. The text is written only when it differs from the new value.
    ''' </summary>
    Public Property ValoreCampo(BloccoMODATT As Boolean) As Object Implements IControlloCampo.ValoreCampo
        Get
            Return (_ValoreCampo)
        End Get
        Set(ByVal value As Object)
            ' Saving the flag lets the setter hand _Bloccato back unchanged, even when a caller
            ' had already raised it.
            Dim bBloccatoPrecedente As Boolean = _Bloccato
            _Bloccato = BloccoMODATT

            _ValoreCampo = value

            ' Comparing first avoids a redundant write. For example, when the text is "A" and the
            ' value is "A", no write happens, so EditValueChanged is not triggered whatever
            ' BloccoMODATT is.
            If TextEdit1.Text <> _ValoreCampo Then
                TextEdit1.Text = _ValoreCampo
            End If

            _Bloccato = bBloccatoPrecedente
        End Set
    End Property

    Public Property ValoreCampoBase As Object
        Get
            Return (_ValoreCampo)
        End Get
        Set(ByVal value As Object)
            ' This setter always writes the text, with _Bloccato forced to True. Afterwards
            ' _Bloccato is False regardless of its earlier value, unlike ValoreCampo, which
            ' restores it.
            _Bloccato = True

            _ValoreCampo = value
            TextEdit1.Text = _ValoreCampo

            _Bloccato = False
        End Set
    End Property


    ''' <summary>
    ''' Runs for every editor change, including writes made by the setters above, which is why those
    ''' setters raise _Bloccato first.
    ''' </summary>
    Private Sub TextEdit1_EditValueChanged(sender As Object, e As EventArgs) Handles TextEdit1.EditValueChanged
        If Not (_Bloccato) Then

            _ValoreCampo = TextEdit1.Text
            ' Writes the value into the current CCampoControllo through its indexed default member
            ' with argument False. CambioValore then receives that same object.
            Me.Campo(False) = _ValoreCampo

            RaiseEvent CambioValore(Me.Campo)

        End If
    End Sub

    ''' <summary>
    ''' Re-enabling does not restore the background colour that Editabile(False) replaced.
    ''' </summary>
    Public Property Editabile() As Boolean Implements IControlloCampo.Editabile
        Get
            Return TextEdit1.Enabled
        End Get
        Set(ByVal value As Boolean)
            TextEdit1.Enabled = value

            If Not (value) And Me.BackColor = MMain.NT.ColoreSfondoCampo Then
                TextEdit1.BackColor = MMain.NT.ColoreDisattivatoCampo
                Me.BackColor = MMain.NT.ColoreDisattivatoCampo
            End If

        End Set
    End Property

    Public Property Campo As CDati.CCampoControllo Implements IControlloCampo.Campo
        Get
            Return _Campo
        End Get
        Set(ByVal value As CDati.CCampoControllo)

            ' A Nothing assignment is ignored, so the previous field, box and handlers stay as
            ' they were.
            If Not IsNothing(value) Then
                _Campo = value

                ' The box receives the new field, its drop-down container, no parent table and
                ' this control as its parent. It is then hosted inside the drop-down through a
                ' ToolStripControlHost.
                Dim BoxSottoTabella As New CBOXSottoTabella
                BoxSottoTabella.Campo = Campo
                Dim Cont As New ToolStripDropDown
                BoxSottoTabella.Contenitore = Cont
                BoxSottoTabella.TabellaPadre = Nothing
                BoxSottoTabella.ControlloPadre = Me

                Dim Host As New ToolStripControlHost(BoxSottoTabella)
                Cont.Items.Add(Host)

                _Chiave = Guid.NewGuid.ToString
                ' Each assignment adds a new entry under a new key; this setter does not remove
                ' the entry registered by an earlier assignment.
                MMain.DB.SottoTabelle.Add(_Chiave, BoxSottoTabella)

                ' AddHandler attaches again on every non-Nothing assignment, so assigning Campo
                ' twice makes each MMain.DB handler run twice per event.
                AddHandler TextEdit1.EditValueChanging, AddressOf MMain.DB.CambiamentoRigaSottoTabella
                AddHandler TextEdit1.ButtonClick, AddressOf MMain.DB.BottoneRigaSottoTabella

                MMain.NT.StileControlloCampoMobile(TextEdit1, LabelControl1, _Campo, Me)

                ' Hidden text entry is the default. Only Parametri("txt") = 1 restores Standard
                ' typing, while a missing key or any other value such as 0 keeps it hidden.
                TextEdit1.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.HideTextEditor

                If Not IsNothing(_Campo.Parametri) AndAlso _Campo.Parametri.ContainsKey("txt") AndAlso _Campo.Parametri("txt") = 1 Then
                    TextEdit1.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.Standard
                End If

                ' The code needs TextEdit1 to define at least three buttons. All three are hidden
                ' unless "ntab" is present and MMain.DB.EsisteTabella confirms the table.
                If Not IsNothing(_Campo.Parametri) AndAlso _Campo.Parametri.ContainsKey("ntab") Then
                    If MMain.DB.EsisteTabella(_Campo.Parametri("ntab"), MMain.NT.Sistema) Then
                        Dim Tabella As CDati.CTabellaDB = MMain.DB.CreaCTabellaDB(MMain.NT.Sistema, _Campo.Parametri("ntab"))
                        ' For an existing table, a false NPER(Editabile) hides only button 2, and
                        ' a false NPER(Visualizzabile) hides all three. For example, Editabile
                        ' false and Visualizzabile true leave buttons 0 and 1 as designed.
                        If Not MMain.NT.NPER(Tabella.Editabile) Then
                            TextEdit1.Properties.Buttons(2).Visible = False
                        End If
                        If Not MMain.NT.NPER(Tabella.Visualizzabile) Then
                            TextEdit1.Properties.Buttons(0).Visible = False
                            TextEdit1.Properties.Buttons(1).Visible = False
                            TextEdit1.Properties.Buttons(2).Visible = False
                        End If
                    Else
                        TextEdit1.Properties.Buttons(0).Visible = False
                        TextEdit1.Properties.Buttons(1).Visible = False
                        TextEdit1.Properties.Buttons(2).Visible = False
                    End If
                Else
                    TextEdit1.Properties.Buttons(0).Visible = False
                    TextEdit1.Properties.Buttons(1).Visible = False
                    TextEdit1.Properties.Buttons(2).Visible = False
                End If

            End If

        End Set
    End Property

    ''' <summary>
    ''' Starts empty and is only stored and returned here.
    ''' </summary>
    Dim _ElencoCampi As Dictionary(Of String, CDati.CCampoControllo) = New Dictionary(Of String, CDati.CCampoControllo)

    Public Property ElencoCampi() As Dictionary(Of String, CDati.CCampoControllo) Implements IControlloCampo.ElencoCampi
        Get
            Return _ElencoCampi
        End Get
        Set(ByVal value As Dictionary(Of String, CDati.CCampoControllo))
            _ElencoCampi = value
        End Set
    End Property
    Dim _Etichetta As String = ""

    Public Property Etichetta() As String Implements IControlloCampo.Etichetta
        Get
            Return _Etichetta
        End Get
        Set(ByVal value As String)
            ' The asterisk depends on Obbligatorio at the moment of assignment, so Obbligatorio
            ' must be set first. For example, Obbligatorio True with "Nome" gives "Nome*".
            _Etichetta = value
            If _Obbligatorio Then
                _Etichetta = _Etichetta & "*"
            End If
            LabelControl1.Text = _Etichetta
            ' A blank label hides LabelControl1, but a non-blank one never shows it again. With
            ' Obbligatorio True, "" becomes "*" and the label stays visible.
            If Trim(_Etichetta) = "" Then
                LabelControl1.Visible = False
            End If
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


    Private Sub CTesto_Resize(sender As Object, e As EventArgs) Handles MyBase.Resize
        ' Re-lays out the editor and the label each time the control's size changes.
        MMain.NT.RidimensionaCampo(TextEdit1, LabelControl1, Me)
    End Sub

    Private Sub TextEdit1_GotFocus(sender As Object, e As EventArgs) Handles TextEdit1.GotFocus

        MMain.NT.FocusCampo(Me, TextEdit1, _ContenitoreScroll)

    End Sub

    Private Sub LabelControl1_Click(sender As Object, e As EventArgs) Handles LabelControl1.Click
        ' Focus is passed on only while TextEdit1 is visible, so clicking the label of a hidden
        ' field does nothing.
        If TextEdit1.Visible Then
            TextEdit1.Focus()
        End If
    End Sub

    Private Sub TextEdit1_Leave(sender As Object, e As EventArgs) Handles TextEdit1.Leave
        ' Restores the control's background to the editor's appearance colour before notifying
        ' listeners that the field was left.
        Me.BackColor = TextEdit1.Properties.Appearance.BackColor
        RaiseEvent CampoLasciato(_Campo)
    End Sub
End Class
