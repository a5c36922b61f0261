' Presents a tree-choice field as a labelled DevExpress editor whose text box is hidden, so a
' value is picked through the editor's button rather than typed. Assigning Campo reads the TREE
' parameter, builds a CBoxAlbero inside a ToolStripDropDown once per key in DB.BoxAlbero, and
' wires the button to DB.BottoneSceltaAlbero. Values pushed in through ValoreCampo are wrapped in
' CValoriElenco for display. Editor changes come back through EditValueChanged, which stores the
' plain value, copies it into Campo and raises CambioValore. The _Bloccato flag joins the two
' paths: while it is True, editor changes are neither stored nor reported.
Imports DevExpress.XtraEditors
Imports DevExpress.XtraTab

Friend Class CAlbero
    Implements IControlloCampo

    Private _PaginaTab As XtraTabPage = Nothing
    Public Property PaginaTab() As XtraTabPage Implements IControlloCampo.PaginaTab
        Get
            Return _PaginaTab
        End Get
        Set(ByVal value As XtraTabPage)
            _PaginaTab = value
        End Set
    End Property

    ''' <summary>
    ''' NT.TabCampo receives this control before the editor takes focus, so TextEdit1.Focus is the
    ''' last step.
    ''' </summary>
    Public Sub ImpostaFocus() Implements IControlloCampo.ImpostaFocus
        NT.TabCampo(Me)

        TextEdit1.Focus()

    End Sub

    Private _ContenitoreScroll As XtraScrollableControl = Nothing
    Public Property ContenitoreScroll() As XtraScrollableControl Implements IControlloCampo.ContenitoreScroll
        Get
            Return _ContenitoreScroll
        End Get
        Set(ByVal value As XtraScrollableControl)
            _ContenitoreScroll = value
        End Set
    End Property

    Public Event CampoLasciato As IControlloCampo.CampoLasciatoEventHandler Implements IControlloCampo.CampoLasciato

    ''' <summary>
    ''' The getter reads the editor's visibility, but the setter acts only on False. Passing True
    ''' changes nothing, so a field hidden this way is not shown again through this property.
    ''' </summary>
    Public Property Visualizzabile() As Boolean Implements IControlloCampo.Visualizzabile
        Get
            Return Me.TextEdit1.Visible
        End Get
        Set(ByVal value As Boolean)
            If Not value Then
                NT.StileControlloCampoNONVisualizzabile(Me.TextEdit1, Me.LabelControl1, Me)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Redraws the border on every paint with _ColoreBordo. Setting ColoreBordo does not repaint by
    ''' itself, so a new colour shows at the next paint.
    ''' </summary>
    Private Sub BordoControllo_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        ControlPaint.DrawBorder(e.Graphics, MyBase.DisplayRectangle, _ColoreBordo, ButtonBorderStyle.Solid)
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

    Private _Cella As CCella = Nothing
    Public Property Cella() As CCella Implements IControlloCampo.Cella
        Get
            Return _Cella
        End Get
        Set(ByVal value As CCella)
            _Cella = value
        End Set
    End Property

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
            Return Me.TextEdit1.ForeColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            Me.TextEdit1.ForeColor = value
        End Set
    End Property

    Public Property ColoreEtichetta() As System.Drawing.Color Implements IControlloCampo.ColoreEtichetta
        Get
            Return Me.LabelControl1.ForeColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            Me.LabelControl1.ForeColor = value
        End Set
    End Property

    ''' <summary>
    ''' Starts from NT.ColoreBordoControllo, read when the instance is created.
    ''' </summary>
    Private _ColoreBordo As Drawing.Color = NT.ColoreBordoControllo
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
            Return Me.LabelControl1.Font
        End Get
        Set(ByVal value As System.Drawing.Font)
            Me.LabelControl1.Font = value
        End Set
    End Property

    Public Property FontCampo() As System.Drawing.Font Implements IControlloCampo.FontCampo
        Get
            Return Me.TextEdit1.Font
        End Get
        Set(ByVal value As System.Drawing.Font)
            Me.TextEdit1.Font = value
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
    ''' Sets the colour on both the editor and this control, so the area around the editor, inside
    ''' the painted border, matches it.
    ''' </summary>
    Public Property ColoreSfondoCampo() As System.Drawing.Color Implements IControlloCampo.ColoreSfondoCampo
        Get
            Return Me.TextEdit1.BackColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            Me.TextEdit1.BackColor = value
            Me.BackColor = value
        End Set
    End Property

    Private _Chiave As String = ""
    Public Property Chiave() As String Implements IControlloCampo.Chiave
        Get
            Return _Chiave
        End Get
        Set(ByVal value As String)
            _Chiave = value
        End Set
    End Property

    ''' <summary>
    ''' While True, TextEdit1_EditValueChanged ignores editor changes. ValoreCampo sets it only for
    ''' the duration of its own update.
    ''' </summary>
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

    Private _ValoreCampo As Object
    ''' <summary>
    ''' The getter ignores BloccoMODATT and returns the plain stored value, not the CValoriElenco
    ''' shown in the editor.
    ''' </summary>
    Public Property ValoreCampo(ByVal BloccoMODATT As Boolean) As Object Implements IControlloCampo.ValoreCampo
        Get
            Return _ValoreCampo
        End Get

        Set(ByVal value As Object)
            ' Saved so the flag can be restored after the editor update. Passing BloccoMODATT =
            ' True keeps the EditValueChanged raised by that update from writing back into Campo
            ' or raising CambioValore.
            Dim bBloccatoPrecedente As Boolean = _Bloccato
            _Bloccato = BloccoMODATT

            ' A CValoriElenco is shown as it is, and only its valore is stored. For instance, one
            ' holding valore "A1" is displayed, while ValoreCampo later returns "A1".
            If TypeOf value Is CDati.CValoriElenco Then
                Me._ValoreCampo = value.valore
                Me.TextEdit1.EditValue = value
            Else
                ' Any other value is turned into a string and wrapped. NT.TRD of that string
                ' becomes the description, while the unwrapped original is stored.
                Me.TextEdit1.EditValue = New CDati.CValoriElenco With {.Valore = CStr(value),
                                                                       .Descrizione = NT.TRD(CStr(value))}
                Me._ValoreCampo = value
            End If
            ' _Bloccato goes back to what Bloccato held before the value was set.
            _Bloccato = bBloccatoPrecedente

        End Set
    End Property

    ''' <summary>
    ''' Stores the plain value for the editor's current content. A Date or non-empty String is kept
    ''' as it is, an empty string becomes Nothing, and a CValoriElenco yields its valore. For any
    ''' other type, _ValoreCampo keeps its previous value, yet it is still pushed to Campo and the
    ''' event is still raised.
    ''' </summary>
    Private Sub TextEdit1_EditValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextEdit1.EditValueChanged
        If Not _Bloccato Then
            If TypeOf Me.TextEdit1.EditValue Is Date Then
                _ValoreCampo = Me.TextEdit1.EditValue
            ElseIf TypeOf Me.TextEdit1.EditValue Is String Then
                If Me.TextEdit1.EditValue = "" Then
                    _ValoreCampo = Nothing
                Else
                    _ValoreCampo = Me.TextEdit1.EditValue
                End If
            ElseIf TypeOf Me.TextEdit1.EditValue Is CDati.CValoriElenco Then
                _ValoreCampo = Me.TextEdit1.EditValue.valore
            End If
            ' Writes with BloccoMODATT False, then raises CambioValore with the same Campo, so
            ' listeners see the updated value.
            Me.Campo.ValoreCampo(False) = _ValoreCampo
            RaiseEvent CambioValore(Me.Campo)
        End If

    End Sub

    Public Property Editabile() As Boolean Implements IControlloCampo.Editabile
        Get
            Return Me.TextEdit1.Enabled
        End Get
        Set(ByVal value As Boolean)
            Me.TextEdit1.Enabled = value

            ' The disabled colour is applied only when the background is still the standard
            ' NT.ColoreSfondoCampo. A custom colour set through ColoreSfondoCampo is left
            ' unchanged.
            If Not value And Me.BackColor = NT.ColoreSfondoCampo Then
                Me.TextEdit1.BackColor = NT.ColoreDisattivatoCampo
                Me.BackColor = NT.ColoreDisattivatoCampo
            End If

        End Set
    End Property

    Private _Campo As New CDati.CCampoControllo
    Public Property Campo() As CDati.CCampoControllo Implements IControlloCampo.Campo
        Get
            Return _Campo
        End Get
        Set(ByVal value As CDati.CCampoControllo)
            _Campo = value

            ' Hides the text box so that only the button remains usable.
            Me.TextEdit1.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.HideTextEditor

            Dim sAlbero As String = ""
            ' Without a TREE parameter the editor is disabled and shows the ERRORKEYTREE text.
            ' sAlbero stays empty, and the steps below still run with it.
            If Not _Campo.Parametri.ContainsKey("TREE") Then
                Me.TextEdit1.Enabled = False
                Me.TextEdit1.Text = NT.TR("ERRORKEYTREE")
            Else
                sAlbero = CStr(_Campo.Parametri.Item("TREE"))
            End If

            ' The cache key is GGUID, tree name and "C" joined together. For example, GGUID "g1"
            ' and TREE "T" give "g1TC". A box for a key is built only once and reused by later
            ' controls with the same key.
            If Not DB.BoxAlbero.ContainsKey(_Campo.GGUID & sAlbero & "C") Then
                Dim oGC As New CBoxAlbero
                ' If loading fails, the error is shown and the setter ends here. Nothing is cached
                ' and no button handler is added, so the next assignment with the same key tries
                ' loading again.
                If Not oGC.CaricaAlbero(sAlbero, Errore) Then
                    FM.VisualizzaErrore(Errore.MessaggioErrore)
                    Exit Property
                End If

                ' Gives the box this control's current Campo and sets this control as its parent
                ' control. The dropdown is its container, and TabellaPadre is left as Nothing.
                oGC.Campo = Me.Campo

                Dim oCtxMenu As New ToolStripDropDown

                oGC.Contenitore = oCtxMenu
                oGC.TabellaPadre = Nothing
                oGC.ControlloPadre = Me

                ' Hosting the box in a ToolStripControlHost lets an ordinary control appear as the
                ' single item of the dropdown.
                Dim oControlloHost As New ToolStripControlHost(oGC)
                oCtxMenu.Items.Add(oControlloHost)

                ' _Chiave is set in both branches, so DB.BottoneSceltaAlbero can look up the
                ' cached box by the same key.
                _Chiave = _Campo.GGUID & sAlbero & "C"
                DB.BoxAlbero.Add(_Campo.GGUID & sAlbero & "C", oGC)

            Else
                _Chiave = _Campo.GGUID & sAlbero & "C"
            End If
            AddHandler Me.TextEdit1.ButtonClick, AddressOf DB.BottoneSceltaAlbero
            NT.StileControlloCampoMobile(Me.TextEdit1, Me.LabelControl1, _Campo, Me)
        End Set
    End Property

    Private _ElencoCampi As New Dictionary(Of String, CDati.CCampoControllo)
    Public Property ElencoCampi() As System.Collections.Generic.Dictionary(Of String, CDati.CCampoControllo) Implements IControlloCampo.ElencoCampi
        Get
            Return _ElencoCampi
        End Get
        Set(ByVal value As System.Collections.Generic.Dictionary(Of String, CDati.CCampoControllo))
            _ElencoCampi = value
        End Set
    End Property

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.

        NT.InizializzaControlloCampo(Me.TextEdit1, Me.LabelControl1, Me)
    End Sub
    ''' <summary>
    ''' Set Obbligatorio before Etichetta, because the asterisk is added only here. For example,
    ''' with Obbligatorio True, "Nome" becomes "Nome*", and later changes to Obbligatorio do not
    ''' update the label.
    ''' </summary>
    Private _Etichetta As String = ""
    Public Property Etichetta() As String Implements IControlloCampo.Etichetta
        Get
            Return _Etichetta
        End Get
        Set(ByVal value As String)
            _Etichetta = value
            If _Obbligatorio Then _Etichetta &= "*"
            Me.LabelControl1.Text = _Etichetta
            ' The label is hidden only when the final text is blank. With Obbligatorio True, an
            ' empty value becomes "*", so the label stays visible.
            If Trim(_Etichetta) = "" Then
                Me.LabelControl1.Visible = False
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

    ''' <summary>
    ''' Layout of the editor and label is handed to NT.RidimensionaCampo on every resize of this
    ''' control.
    ''' </summary>
    Private Sub CTesto_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        NT.RidimensionaCampo(TextEdit1, LabelControl1, Me)
    End Sub

    ''' <summary>
    ''' Passes the scroll container to NT.FocusCampo along with the control and editor.
    ''' ContenitoreScroll is Nothing unless it has been assigned.
    ''' </summary>
    Private Sub TextEdit1_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextEdit1.GotFocus
        NT.FocusCampo(Me, TextEdit1, _ContenitoreScroll)
    End Sub

    ''' <summary>
    ''' Clicking the label moves focus to the editor, but only while the editor is visible.
    ''' </summary>
    Private Sub LabelControl1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LabelControl1.Click
        If Me.TextEdit1.Visible Then
            Me.TextEdit1.Focus()
        End If
    End Sub

    ''' <summary>
    ''' When focus leaves, this control takes back the editor's appearance back colour, so its
    ''' surroundings match the editor again.
    ''' </summary>
    Private Sub TextEdit1_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextEdit1.Leave
        Me.BackColor = TextEdit1.Properties.Appearance.BackColor
    End Sub

End Class
