' A date/time field: a DevExpress text editor with a caption label, plugged into a form layout
' through IControlloCampo. The CCampoControllo given to Campo picks the editor's date, time or
' date-and-time mask from its "dtype" style entry. The editor's button opens a CBoxData calendar
' in a drop-down. Values come in through ValoreCampo, which silences the editor's change handler
' while BloccoMODATT is True, and go out on user edits through Campo(False) and the CambioValore
' event.
Imports DevExpress.XtraEditors
Imports DevExpress.XtraTab

Class CDataV

    Inherits UserControl

    Implements IControlloCampo

    Public Property PaginaTab() As XtraTabPage Implements IControlloCampo.PaginaTab
    ''' <summary>
    ''' Calls NT.TabCampo with this control before focusing the editor; focusing then runs
    ''' TextEdit1_GotFocus.
    ''' </summary>
    Public Sub ImpostaFocus() Implements IControlloCampo.ImpostaFocus
        NT.TabCampo(Me)
        TextEdit1.Focus()
    End Sub

    ''' <summary>
    ''' Its backing field _ContenitoreScroll is what TextEdit1_GotFocus passes to NT.FocusCampo.
    ''' </summary>
    Public Property ContenitoreScroll() As XtraScrollableControl Implements IControlloCampo.ContenitoreScroll


    Public Event CampoLasciato(Campo As CDati.CCampoControllo) Implements IControlloCampo.CampoLasciato

    ''' <summary>
    ''' The setter acts only when given False, handing editor, label and control to
    ''' NT.StileControlloCampoNONVisualizzabile.
    ''' </summary>
    Public Property Visualizzabile As Boolean Implements IControlloCampo.Visualizzabile
        Get
            Return TextEdit1.Visible
        End Get
        Set(value As Boolean)
            If value = False Then
                NT.StileControlloCampoNONVisualizzabile(TextEdit1, LabelControl1, Me)
            End If
        End Set
    End Property


    ''' <summary>
    ''' Border colour drawn by BordoControllo_Paint; it starts from NT.ColoreBordoControllo and is
    ''' replaced through ColoreBordo.
    ''' </summary>
    Private _ColoreBordo As Color = NT.ColoreBordoControllo

    Private Sub BordoControllo_Paint(sender As Object, e As PaintEventArgs) Handles Me.Paint
        ' Draws a one-pixel solid frame around the display rectangle on each paint, so a new
        ' ColoreBordo appears at the next repaint.
        ControlPaint.DrawBorder(e.Graphics, Me.DisplayRectangle, _ColoreBordo, ButtonBorderStyle.Solid)
    End Sub

    Public Property HeightC() As Integer Implements IControlloCampo.HeightC
        Get
            Return Me.Height
        End Get
        Set(ByVal Value As Integer)
            Me.Height = Value
        End Set
    End Property

    Public Property WidthC() As Integer Implements IControlloCampo.WidthC
        Get
            Return Me.Width
        End Get
        Set(ByVal Value As Integer)
            Me.Width = Value
        End Set
    End Property

    Public Property TopC() As Integer Implements IControlloCampo.TopC
        Get
            Return Me.Top
        End Get
        Set(ByVal Value As Integer)
            Me.Top = Value
        End Set
    End Property

    Public Property LeftC() As Integer Implements IControlloCampo.LeftC
        Get
            Return Me.Left
        End Get
        Set(ByVal Value As Integer)
            Me.Left = Value
        End Set
    End Property

    Public Property AnchorC() As AnchorStyles Implements IControlloCampo.AnchorC
        Get
            Return Me.Anchor
        End Get
        Set(ByVal Value As AnchorStyles)
            Me.Anchor = Value
        End Set
    End Property

    Public Property Margini() As Padding Implements IControlloCampo.Margini
        Get
            Return Me.Margin
        End Get
        Set(ByVal Value As Padding)
            Me.Margin = Value
        End Set
    End Property

    Public Property DockC() As DockStyle Implements IControlloCampo.DockC
        Get
            Return Me.Dock
        End Get
        Set(ByVal Value As DockStyle)
            Me.Dock = Value
        End Set
    End Property

    Private _Cella As CCella = Nothing

    Public Property Cella() As CCella Implements IControlloCampo.Cella
        Get
            Return _Cella
        End Get
        Set(ByVal Value As CCella)
            _Cella = Value
        End Set
    End Property

    Private _AltezzaControllo As Integer = -1

    Public Property AltezzaControllo() As Integer Implements IControlloCampo.AltezzaControllo
        Get
            Return _AltezzaControllo
        End Get
        Set(ByVal Value As Integer)
            _AltezzaControllo = Value
        End Set
    End Property

    Public Property ColoreCampo() As Color Implements IControlloCampo.ColoreCampo
        Get
            Return TextEdit1.ForeColor
        End Get
        Set(ByVal Value As Color)
            TextEdit1.ForeColor = Value
        End Set
    End Property

    Public Property ColoreEtichetta() As Color Implements IControlloCampo.ColoreEtichetta
        Get
            Return LabelControl1.ForeColor
        End Get
        Set(ByVal Value As Color)
            LabelControl1.ForeColor = Value
        End Set
    End Property

    Public Property ColoreBordo() As Color Implements IControlloCampo.ColoreBordo
        Get
            Return _ColoreBordo
        End Get
        Set(ByVal Value As Color)
            _ColoreBordo = Value
        End Set
    End Property

    Public Property FontEtichetta() As Font Implements IControlloCampo.FontEtichetta
        Get
            Return LabelControl1.Font
        End Get
        Set(ByVal Value As Font)
            LabelControl1.Font = Value
        End Set
    End Property

    Public Property FontCampo() As Font Implements IControlloCampo.FontCampo
        Get
            Return TextEdit1.Font
        End Get
        Set(ByVal Value As Font)
            TextEdit1.Font = Value
        End Set
    End Property

    Private _Dettaglio As IDettaglio = Nothing
    Public Property Dettaglio() As IDettaglio Implements IControlloCampo.Dettaglio
        Get
            Return _Dettaglio
        End Get
        Set(ByVal Value As IDettaglio)
            _Dettaglio = Value
        End Set
    End Property

    ''' <summary>
    ''' Gives the editor and the control the same colour, which lets Editabile recognise a
    ''' still-default background by checking Me.BackColor alone.
    ''' </summary>
    Public Property ColoreSfondoCampo() As Color Implements IControlloCampo.ColoreSfondoCampo
        Get
            Return TextEdit1.BackColor
        End Get
        Set(ByVal Value As Color)
            TextEdit1.BackColor = Value
            Me.BackColor = Value
        End Set
    End Property

    Private _Chiave As String = ""

    Public Property Chiave() As String Implements IControlloCampo.Chiave
        Get
            Return _Chiave
        End Get
        Set(ByVal Value As String)
            _Chiave = Value
        End Set
    End Property

    ''' <summary>
    ''' ValoreCampo also overrides this flag for the length of a set; while it is True, user edits
    ''' update neither _ValoreCampo nor Campo.
    ''' </summary>
    Private _Bloccato As Boolean = False

    Public Property Bloccato() As Boolean Implements IControlloCampo.Bloccato
        Get
            Return _Bloccato
        End Get
        Set(ByVal Value As Boolean)
            _Bloccato = Value
        End Set
    End Property

    Public Event CambioValore(Campo As CDati.CCampoControllo) Implements IControlloCampo.CambioValore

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
    ''' BloccoMODATT is held in _Bloccato while EditValue is assigned. When True, the
    ''' EditValueChanged handler this assignment triggers does nothing, and CambioValore is raised
    ''' once, here. When False and the editor value really changes, the handler also runs, writes
    ''' Campo(False) and raises CambioValore itself before this setter raises it.
    ''' </summary>
    Public Property ValoreCampo(BloccoMODATT As Boolean) As Object Implements IControlloCampo.ValoreCampo
        Get
            Return _ValoreCampo
        End Get
        Set(ByVal value As Object)
            Dim bBloccatoPrecedente As Boolean = _Bloccato
            _Bloccato = BloccoMODATT
            _ValoreCampo = value
            TextEdit1.EditValue = _ValoreCampo
            RaiseEvent CambioValore(Campo)
            ' _Bloccato goes back to what it held before, so an earlier Bloccato = True survives.
            _Bloccato = bBloccatoPrecedente
        End Set
    End Property


    ''' <summary>
    ''' Skipped while _Bloccato is True, whether set through Bloccato or during a ValoreCampo set.
    ''' </summary>
    Private Sub TextEdit1_EditValueChanged(sender As Object, e As EventArgs) Handles TextEdit1.EditValueChanged
        If Not _Bloccato Then
            ' A DateTime is stored as is. An empty string becomes Nothing, so clearing the text
            ' leaves ValoreCampo as Nothing. Any other value type leaves _ValoreCampo unchanged,
            ' yet Campo(False) and CambioValore still run.
            If TypeOf TextEdit1.EditValue Is DateTime Then
                _ValoreCampo = TextEdit1.EditValue
            ElseIf TypeOf TextEdit1.EditValue Is String Then
                If TextEdit1.EditValue = "" Then
                    _ValoreCampo = Nothing
                Else
                    _ValoreCampo = TextEdit1.EditValue
                End If
            End If
            ' The value is written through Campo before notifying, so CambioValore listeners find
            ' Campo already updated.
            Campo(False) = _ValoreCampo
            RaiseEvent CambioValore(Campo)
        End If
    End Sub

    Public Property Editabile As Boolean Implements IControlloCampo.Editabile
        Get
            Return TextEdit1.Enabled
        End Get
        Set(value As Boolean)
            TextEdit1.Enabled = value
            ' Disabling recolours only when the background still equals NT.ColoreSfondoCampo, so a
            ' custom colour set through ColoreSfondoCampo is kept.
            If value = False And Me.BackColor = NT.ColoreSfondoCampo Then
                Me.TextEdit1.BackColor = NT.ColoreDisattivatoCampo
                Me.BackColor = NT.ColoreDisattivatoCampo
            End If
        End Set
    End Property

    ''' <summary>
    ''' Until a caller assigns Campo, it returns this new empty instance rather than Nothing.
    ''' </summary>
    Private _Campo As New CDati.CCampoControllo
    Public Property Campo() As CDati.CCampoControllo Implements IControlloCampo.Campo
        Get
            Return _Campo
        End Get
        Set(ByVal Value As CDati.CCampoControllo)
            _Campo = Value

            ' The mask settings below are made after this NT call.
            NT.StileControlloCampoMobile(TextEdit1, LabelControl1, _Campo, Me)

            ' With no "dtype" key, or a value not matched below, the editor mask stays as it was.
            ' "d" is a short date, "t" a short time and "g" a short date plus short time,
            ' following the current culture. UseMaskAsDisplayFormat shows the same pattern when
            ' not editing.
            If _Campo.Stile.ContainsKey("dtype") Then
                Dim DimensioneDATO As Object = _Campo.Stile("dtype")
                ' Italian and English values select the same mask ("data"/"date", "ora"/"time");
                ' "dataora" is matched alone.
                If DimensioneDATO = "data" OrElse DimensioneDATO = "date" Then
                    TextEdit1.Properties.Mask.MaskType = DevExpress.XtraEditors.Mask.MaskType.DateTime
                    TextEdit1.Properties.Mask.EditMask = "d"
                    TextEdit1.Properties.Mask.UseMaskAsDisplayFormat = True
                ElseIf DimensioneDATO = "ora" OrElse DimensioneDATO = "time" Then
                    TextEdit1.Properties.Mask.MaskType = DevExpress.XtraEditors.Mask.MaskType.DateTime
                    TextEdit1.Properties.Mask.EditMask = "t"
                    TextEdit1.Properties.Mask.UseMaskAsDisplayFormat = True
                ElseIf DimensioneDATO = "dataora" Then
                    TextEdit1.Properties.Mask.MaskType = DevExpress.XtraEditors.Mask.MaskType.DateTime
                    TextEdit1.Properties.Mask.EditMask = "g"
                    TextEdit1.Properties.Mask.UseMaskAsDisplayFormat = True
                End If
            End If


        End Set
    End Property

    Private _ElencoCampi As New Dictionary(Of String, CDati.CCampoControllo)
    Public Property ElencoCampi() As Dictionary(Of String, CDati.CCampoControllo) Implements IControlloCampo.ElencoCampi
        Get
            Return _ElencoCampi
        End Get
        Set(ByVal Value As Dictionary(Of String, CDati.CCampoControllo))
            _ElencoCampi = Value
        End Set
    End Property

    Private _Etichetta As String = ""

    Public Sub New()

        InitializeComponent()
        ' InitializeComponent must run first, since it creates TextEdit1 and LabelControl1, which
        ' this call receives.
        NT.InizializzaControlloCampo(TextEdit1, LabelControl1, Me)
    End Sub

    Public Property Etichetta() As String Implements IControlloCampo.Etichetta
        Get
            Return _Etichetta
        End Get
        Set(ByVal Value As String)
            _Etichetta = Value
            ' The asterisk is added only at assignment, so Obbligatorio must be set first:
            ' Obbligatorio True, then Etichetta "Data" gives "Data*", and _Etichetta keeps the
            ' starred text.
            If _Obbligatorio Then
                _Etichetta &= "*"
            End If

            LabelControl1.Text = _Etichetta

            ' A blank or whitespace-only caption hides the label; a required field's caption is
            ' never blank because of the asterisk.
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

    Private Sub CTesto_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        ' Each resize hands editor, label and control to NT.RidimensionaCampo.
        NT.RidimensionaCampo(TextEdit1, LabelControl1, Me)
    End Sub

    Private Sub TextEdit1_GotFocus(sender As Object, e As EventArgs) Handles TextEdit1.GotFocus
        NT.FocusCampo(Me, TextEdit1, _ContenitoreScroll)
    End Sub

    Private Sub LabelControl1_Click(sender As Object, e As EventArgs) Handles LabelControl1.Click
        ' Clicking the caption moves focus to the editor, but only when the editor is visible.
        If TextEdit1.Visible Then
            TextEdit1.Focus()
        End If
    End Sub

    Private Sub TextEdit1_Leave(sender As Object, e As EventArgs) Handles TextEdit1.Leave
        ' On leaving the editor, the control's background takes the editor's appearance background
        ' colour.
        Me.BackColor = TextEdit1.Properties.Appearance.BackColor
    End Sub

    Private Sub TextEdit1_ButtonPressed(sender As Object, e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) Handles TextEdit1.ButtonPressed
        ' A new CBoxData popup inside a new ToolStripDropDown is built on each button press.
        Dim BOXSTampa As New CBoxData()
        Dim Tooldrop As New ToolStripDropDown

        BOXSTampa.Contenitore = Tooldrop
        ' The current edit mask ("d", "t", "g" or whatever else is set) goes to the popup as
        ' TipoCalendario, with this control as ControlloPadre.
        BOXSTampa.TipoCalendario = TextEdit1.Properties.Mask.EditMask
        BOXSTampa.ControlloPadre = Me
        ' An empty field opens the calendar at Now, the current date and time; otherwise at the
        ' stored value.
        If IsNothing(_ValoreCampo) Then
            BOXSTampa.CalendarControl1.EditValue = Now
        Else
            BOXSTampa.CalendarControl1.EditValue = _ValoreCampo
        End If

        Dim hostRP As ToolStripControlHost = New ToolStripControlHost(BOXSTampa)
        Tooldrop.Items.Add(hostRP)
        ' PointToScreen(0, Height) is the editor's bottom-left corner on screen, so the drop-down
        ' opens just below it: an editor 20 pixels high whose top-left is at screen (300, 400)
        ' opens it at (300, 420).
        BOXSTampa.Contenitore.Show(TextEdit1.PointToScreen(New Point(0, TextEdit1.Height)))
    End Sub
End Class
