''' <summary>
''' A user control that pairs a DevExpress text editor with a caption label and exposes both through
''' IControlloCampo, so layout, colors, fonts and value are set through the interface rather than on
''' the inner controls. Most geometry and color properties pass straight through to the control, the
''' editor or the label, while styling, sizing and focus handling go to helpers on MMain.NT. A value
''' moves two ways: ValoreCampo pushes it into the editor with change handling optionally
''' suppressed, and user edits flow back through EditValueChanged into _ValoreCampo and Campo before
''' CambioValore is raised. The shared _Bloccato flag decides whether that return path runs, and
''' CampoLasciato is raised both on Enter and on leaving the editor.
''' </summary>
Friend Class CTesto
  Implements IControlloCampo

  Private _PaginaTab As DevExpress.XtraTab.XtraTabPage = Nothing
  Public Property PaginaTab As DevExpress.XtraTab.XtraTabPage Implements IControlloCampo.PaginaTab
    Get
      Return Me._PaginaTab
    End Get
    Set(ByVal value As DevExpress.XtraTab.XtraTabPage)
      Me._PaginaTab = value
    End Set
  End Property

  Public Sub ImpostaFocus() Implements IControlloCampo.ImpostaFocus
    ' TabCampo is called before Focus, so it runs ahead of the FocusCampo call that the editor's
    ' GotFocus handler makes.
    MMain.NT.TabCampo(Me)
    Me.TextEdit1.Focus()
  End Sub

  Dim _ContenitoreScroll As DevExpress.XtraEditors.XtraScrollableControl = Nothing
  Public Property ContenitoreScroll As DevExpress.XtraEditors.XtraScrollableControl Implements IControlloCampo.ContenitoreScroll
    Get
      Return _ContenitoreScroll
    End Get
    Set(ByVal value As DevExpress.XtraEditors.XtraScrollableControl)
      _ContenitoreScroll = value
    End Set
  End Property

  Public Property Visualizzabile As Boolean Implements IControlloCampo.Visualizzabile
    Get
      ' Reports the editor's visibility, not the whole control's; VisibleC covers the control
      ' itself.
      Return Me.TextEdit1.Visible
    End Get
    Set(ByVal value As Boolean)
      ' Only False is acted on: assigning True leaves the current styling and visibility as they
      ' are.
      If value = False Then MMain.NT.StileControlloCampoNONVisualizzabile(TextEdit1, LabelControl1, Me)
    End Set
  End Property

  Sub BordoControllo_Paint(sender As Object, e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
    ' Draws a one-pixel solid frame in _ColoreBordo around the display area on every paint;
    ' assigning ColoreBordo does not repaint by itself, so a new color shows on the next Paint.
    System.Windows.Forms.ControlPaint.DrawBorder(e.Graphics, Me.DisplayRectangle, _ColoreBordo, ButtonBorderStyle.Solid)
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

  Public Property DockC As System.Windows.Forms.DockStyle Implements IControlloCampo.DockC
    Get
      Return Me.Dock
    End Get
    Set(value As System.Windows.Forms.DockStyle)
      Me.Dock = value
    End Set
  End Property

  Dim _Cella As CCella = Nothing
  Public Property Cella As CCella Implements IControlloCampo.Cella
    Get
      Return _Cella
    End Get
    Set(ByVal value As CCella)
      _Cella = value
    End Set
  End Property

  ''' <summary>
  ''' Starts at -1; this class only stores and returns it.
  ''' </summary>
  Dim _AltezzaControllo As Integer = -1
  Public Property AltezzaControllo As Integer Implements IControlloCampo.AltezzaControllo
    Get
      Return _AltezzaControllo
    End Get
    Set(ByVal value As Integer)
      _AltezzaControllo = value
    End Set
  End Property

  Public Property ColoreCampo As Color Implements IControlloCampo.ColoreCampo
    Get
      Return Me.TextEdit1.ForeColor
    End Get
    Set(ByVal value As Color)
      Me.TextEdit1.ForeColor = value
    End Set
  End Property

  Public Property ColoreEtichetta As Color Implements IControlloCampo.ColoreEtichetta
    Get
      Return Me.LabelControl1.ForeColor
    End Get
    Set(ByVal value As Color)
      Me.LabelControl1.ForeColor = value
    End Set
  End Property

  ''' <summary>
  ''' Read from MMain.NT once when the instance is created, so each control starts with the shared
  ''' border color and can then be given its own.
  ''' </summary>
  Dim _ColoreBordo As Color = MMain.NT.ColoreBordoControllo
  Public Property ColoreBordo As Color Implements IControlloCampo.ColoreBordo
    Get
      Return _ColoreBordo
    End Get
    Set(ByVal value As Color)
      _ColoreBordo = value
    End Set
  End Property

  Public Property FontEtichetta As Font Implements IControlloCampo.FontEtichetta
    Get
      Return Me.LabelControl1.Font
    End Get
    Set(ByVal value As Font)
      Me.LabelControl1.Font = value
    End Set
  End Property

  Public Property FontCampo As Font Implements IControlloCampo.FontCampo
    Get
      Return Me.TextEdit1.Font
    End Get
    Set(ByVal value As Font)
      Me.TextEdit1.Font = value
    End Set
  End Property

  Dim _Dettaglio As IDettaglio = Nothing
  Public Property Dettaglio As IDettaglio Implements IControlloCampo.Dettaglio
    Get
      Return _Dettaglio
    End Get
    Set(ByVal value As IDettaglio)
      _Dettaglio = value
    End Set
  End Property

  Public Property ColoreSfondoCampo As Color Implements IControlloCampo.ColoreSfondoCampo
    Get
      Return Me.TextEdit1.BackColor
    End Get
    Set(ByVal value As Color)
      ' The control's own background follows the editor's, and that is the value Editabile
      ' compares with MMain.NT.ColoreSfondoCampo when deciding whether to apply the disabled
      ' color.
      Me.TextEdit1.BackColor = value
      Me.BackColor = value
    End Set
  End Property

  Dim _Chiave As String = ""
  Public Property Chiave As String Implements IControlloCampo.Chiave
    Get
      Return _Chiave
    End Get
    Set(ByVal value As String)
      _Chiave = value
    End Set
  End Property

  ''' <summary>
  ''' While True, EditValueChanged ignores changes: typing still alters the editor, but
  ''' _ValoreCampo, Campo and CambioValore stay untouched.
  ''' </summary>
  Dim _Bloccato As Boolean = False
  Public Property Bloccato As Boolean Implements IControlloCampo.Bloccato
    Get
      Return _Bloccato
    End Get
    Set(ByVal value As Boolean)
      _Bloccato = value
    End Set
  End Property

  Public Event CambioValore(ByVal Campo As CDati.CCampoControllo) Implements IControlloCampo.CambioValore
  Public Event CampoLasciato(ByVal Campo As CDati.CCampoControllo) Implements IControlloCampo.CampoLasciato

  Dim _Obbligatorio As Boolean = False
  Public Property Obbligatorio As Boolean Implements IControlloCampo.Obbligatorio
    Get
      Return _Obbligatorio
    End Get
    Set(ByVal value As Boolean)
      _Obbligatorio = value
    End Set
  End Property

  Dim _ValoreCampo As Object
  ''' <summary>
  ''' The getter returns the last value stored by either the setter or an unblocked edit;
  ''' BloccoMODATT matters only on set. Example: ValoreCampo(True) = 5 shows 5 silently, while
  ''' ValoreCampo(False) = 5 with Bloccato False lets the change handler, if it fires, copy 5 into
  ''' Campo and raise CambioValore.
  ''' </summary>
  Public Property ValoreCampo(BloccoMODATT As Boolean) As Object Implements IControlloCampo.ValoreCampo
    Get
      Return _ValoreCampo
    End Get
    Set(ByVal value As Object)
      ' While BloccoMODATT is True, the EditValueChanged handler skips its work, so a programmatic
      ' load neither rewrites Campo nor raises CambioValore. Bloccato goes back after this setter
      ' to what it was before.
      Dim bBloccatoPrecedente As Boolean = _Bloccato
      _Bloccato = BloccoMODATT
      _ValoreCampo = value
      Me.TextEdit1.EditValue = value
      Me.TextEdit1.Refresh()
      _Bloccato = bBloccatoPrecedente
    End Set
  End Property

  Private Sub TextEdit1_EditValueChanged(sender As Object, e As EventArgs) Handles TextEdit1.EditValueChanged
    ' Runs for user edits and for unblocked ValoreCampo assignments alike.
    If _Bloccato = False Then
      _ValoreCampo = Me.TextEdit1.EditValue
      ' The new value is stored into Campo before CambioValore is raised, so handlers receive a
      ' Campo that already holds it.
      Me.Campo(False) = _ValoreCampo
      RaiseEvent CambioValore(Me.Campo)
    End If
  End Sub

  Private Sub TextEdit1_KeyUp(sender As Object, e As KeyEventArgs) Handles TextEdit1.KeyUp
    ' Enter raises CampoLasciato while the editor keeps focus; leaving the editor later raises it
    ' again through the Leave handler.
    If e.KeyCode = Keys.Enter Then RaiseEvent CampoLasciato(_Campo)
  End Sub

  Public Property Editabile As Boolean Implements IControlloCampo.Editabile
    Get
      Return Me.TextEdit1.Enabled
    End Get
    Set(ByVal value As Boolean)
      Me.TextEdit1.Enabled = value
      ' The disabled color replaces only the standard field background, so a control given a
      ' custom ColoreSfondoCampo keeps it; re-enabling does not restore the standard color here.
      If value = False And Me.BackColor = MMain.NT.ColoreSfondoCampo Then
        Me.TextEdit1.BackColor = MMain.NT.ColoreDisattivatoCampo
        Me.BackColor = MMain.NT.ColoreDisattivatoCampo
      End If
    End Set
  End Property

  Dim _Campo As New CDati.CCampoControllo
  Public Property Campo As CDati.CCampoControllo Implements IControlloCampo.Campo
    Get
      Return _Campo
    End Get
    Set(ByVal value As CDati.CCampoControllo)
      _Campo = value
      ' Styling is reapplied from the new field's data each time a Campo is assigned.
      Call MMain.NT.StileControlloCampoMobile(Me.TextEdit1, Me.LabelControl1, _Campo, Me)
      ' NCAR caps the editor's length only when present and positive: NCAR = 20 gives MaxLength
      ' 20, while a missing key or 0 leaves MaxLength as it was.
      If _Campo.Parametri.ContainsKey("NCAR") AndAlso _Campo.Parametri("NCAR") > 0 Then
        Me.TextEdit1.Properties.MaxLength = CInt(_Campo.Parametri("NCAR"))
      End If
    End Set
  End Property

  Dim _ElencoCampi As New Dictionary(Of String, CDati.CCampoControllo)
  Public Property ElencoCampi As Dictionary(Of String, CDati.CCampoControllo) Implements IControlloCampo.ElencoCampi
    Get
      Return _ElencoCampi
    End Get
    Set(ByVal value As Dictionary(Of String, CDati.CCampoControllo))
      _ElencoCampi = value
    End Set
  End Property

  Sub New()
    ' Chiamata richiesta da Progettazione componenti.
    InitializeComponent()
    ' Must follow InitializeComponent, which creates the TextEdit1 and LabelControl1 instances
    ' passed to the helper.
    Call MMain.NT.InizializzaControlloCampo(Me.TextEdit1, Me.LabelControl1, Me)
  End Sub

  Dim _Etichetta As String = ""
  Public Property Etichetta As String Implements IControlloCampo.Etichetta
    Get
      Return _Etichetta
    End Get
    Set(ByVal value As String)
      _Etichetta = value
      ' The asterisk depends on Obbligatorio at this moment, so Obbligatorio must be set before
      ' Etichetta; changing it afterwards does not update the label.
      If _Obbligatorio Then _Etichetta &= "*"
      Me.LabelControl1.Text = _Etichetta
      ' A blank or whitespace-only caption hides the label, and this setter never shows it again,
      ' so a later non-blank caption stays hidden unless other code sets Visible.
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
    ' Layout of editor and label is handed to the helper on every resize, including size changes
    ' made through HeightC and WidthC.
    Call MMain.NT.RidimensionaCampo(Me.TextEdit1, Me.LabelControl1, Me)
  End Sub

  Private Sub TextEdit1_GotFocus(sender As Object, e As EventArgs) Handles TextEdit1.GotFocus
    ' The scroll container from ContenitoreScroll is passed along and is Nothing until assigned.
    Call MMain.NT.FocusCampo(Me, Me.TextEdit1, _ContenitoreScroll)
  End Sub

  Private Sub TextEdit1_Leave(sender As Object, e As EventArgs) Handles TextEdit1.Leave
    ' Copies the editor's appearance background onto the control when focus leaves, before
    ' CampoLasciato is raised.
    Me.BackColor = TextEdit1.Properties.Appearance.BackColor
    RaiseEvent CampoLasciato(_Campo)
  End Sub

  Private Sub LabelControl1_Click(sender As Object, e As EventArgs) Handles LabelControl1.Click
    ' A click on the caption moves focus to the editor only while the editor is visible.
    If Me.TextEdit1.Visible Then Me.TextEdit1.Focus()
  End Sub
End Class
