''' <summary>
''' A note field for a data form: a user control that pairs a caption label with a single-line text
''' editor, plus a button that opens a larger memo box in a popup. It implements IControlloCampo, so
''' the surrounding form can place, style, fill and read it like its other field controls, and most
''' styling and layout work goes to MMain.NT. Values come in through ValoreCampo. They go out
''' through the editor's EditValueChanged handler, which copies the text into ValoreCampo and Campo
''' and raises CambioValore unless Bloccato is set. The editor gets focus through ImpostaFocus or a
''' click on the caption, and leaving it raises CampoLasciato with the current Campo.
''' </summary>
Friend Class CNota
    Inherits UserControl
    Implements IControlloCampo

    'Property per la pagina di DevExpress contenente il cotnrollo
    Public Property PaginaTab As DevExpress.XtraTab.XtraTabPage = Nothing Implements IControlloCampo.PaginaTab

    ''' <summary>
    ''' Calls MMain.NT.TabCampo before focusing, so that call finishes before the editor's GotFocus
    ''' handler runs FocusCampo.
    ''' </summary>
    Public Sub ImpostaFocus() Implements IControlloCampo.ImpostaFocus

        MMain.NT.TabCampo(Me)
        TextEdit1.Focus()

    End Sub


    'Property per il contenitore scroll in cui si trova il controllo
    Public Property ContenitoreScroll As DevExpress.XtraEditors.XtraScrollableControl = Nothing Implements IControlloCampo.ContenitoreScroll

    'Gestione evento quando il campo viene lasciato
    Public Event CampoLasciato As IControlloCampo.CampoLasciatoEventHandler Implements IControlloCampo.CampoLasciato

    'Gestione property Visualizzabile
    Public Property Visualizzabile As Boolean Implements IControlloCampo.Visualizzabile
        Get
            Dim risultato As Boolean
            ' Reports the editor's visibility rather than a stored flag, so it reflects whatever
            ' the styling call in the setter did to TextEdit1.
            risultato = Me.TextEdit1.Visible
            Return risultato
        End Get
        Set(value As Boolean)
            ' Only False is acted on; assigning True leaves the control as it is.
            If value = False Then
                MMain.NT.StileControlloCampoNONVisualizzabile(Me.TextEdit1, Me.LabelControl1, Me)
            End If
        End Set
    End Property


    Private Sub BordoControllo_Paint(sender As Object, e As PaintEventArgs) Handles Me.Paint

        ' Draws a solid border over the whole display area in _ColoreBordo. Changing ColoreBordo
        ' does not repaint, so a new colour appears on the next Paint.
        ControlPaint.DrawBorder(e.Graphics, Me.DisplayRectangle, Me._ColoreBordo, ButtonBorderStyle.Solid)
    End Sub


    ''' <summary>
    ''' These layout properties pass straight through to the UserControl's own members, so callers
    ''' using the interface can move, size and anchor the control.
    ''' </summary>
    Public Property HeightC As Integer Implements IControlloCampo.HeightC
        Get
            Return MyBase.Height
        End Get
        Set(value As Integer)
            MyBase.Height = value
        End Set
    End Property

    Public Property WidthC As Integer Implements IControlloCampo.WidthC
        Get
            Return MyBase.Width
        End Get
        Set(value As Integer)
            MyBase.Width = value
        End Set
    End Property

    Public Property TopC As Integer Implements IControlloCampo.TopC
        Get
            Return MyBase.Top
        End Get
        Set(value As Integer)
            MyBase.Top = value
        End Set
    End Property

    Public Property LeftC As Integer Implements IControlloCampo.LeftC
        Get
            Return MyBase.Left
        End Get
        Set(value As Integer)
            MyBase.Left = value
        End Set
    End Property

    Public Property AnchorC As AnchorStyles Implements IControlloCampo.AnchorC
        Get
            Return MyBase.Anchor
        End Get
        Set(value As AnchorStyles)
            MyBase.Anchor = value
        End Set
    End Property

    Public Property Margini As Padding Implements IControlloCampo.Margini
        Get
            Return MyBase.Margin
        End Get
        Set(value As Padding)
            MyBase.Margin = value
        End Set
    End Property

    Public Property DockC As DockStyle Implements IControlloCampo.DockC
        Get
            Return MyBase.Dock
        End Get
        Set(value As DockStyle)
            MyBase.Dock = value
        End Set
    End Property

    'Proprietà cella in cui si trova il controllo
    Public Property Cella As CCella = Nothing Implements IControlloCampo.Cella

    'Gestione property Altezza minima controllo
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
    ''' Read once when the control is created, so each instance starts with the border colour in
    ''' effect at that moment.
    ''' </summary>
    Private _ColoreBordo As Color = MMain.NT.ColoreBordoControllo
    Public Property ColoreBordo As Color Implements IControlloCampo.ColoreBordo
        Get
            Return _ColoreBordo
        End Get
        Set(value As Color)
            Me._ColoreBordo = value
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

    'Proprietà dettaglio in cui si trova il controllo
    Public Property Dettaglio As IDettaglio = Nothing Implements IControlloCampo.Dettaglio

    Public Property ColoreSfondoCampo As Color Implements IControlloCampo.ColoreSfondoCampo
        Get
            Return TextEdit1.BackColor
        End Get
        Set(value As Color)
            TextEdit1.BackColor = value
            ' The UserControl's background is set as well, so the area around the editor, inside
            ' the painted border, matches the field.
            Me.BackColor = value
        End Set
    End Property

    Private _Chiave As String = ""
    Public Property Chiave As String Implements IControlloCampo.Chiave
        Get
            Return _Chiave
        End Get
        Set(value As String)
            _Chiave = value
        End Set
    End Property

    Private _Bloccato As Boolean = False
    Public Property Bloccato As Boolean Implements IControlloCampo.Bloccato
        Get
            Return _Bloccato
        End Get
        Set(value As Boolean)
            _Bloccato = value
        End Set
    End Property

    'Gestione evento quando avviene la modifica del campo
    Public Event CambioValore As IControlloCampo.CambioValoreEventHandler Implements IControlloCampo.CambioValore

    Private _Obbligatorio As Boolean = False
    Public Property Obbligatorio As Boolean Implements IControlloCampo.Obbligatorio
        Get
            Return _Obbligatorio
        End Get
        Set(value As Boolean)
            _Obbligatorio = value
        End Set
    End Property

    Private _ValoreCampo As Object
    ''' <summary>
    ''' BloccoMODATT temporarily becomes Bloccato while the editor text is written. Writing Text
    ''' raises EditValueChanged, so True fills the field silently and False lets the change
    ''' propagate as if typed. For example, ValoreCampo(True) = "abc" shows abc without
    ''' CambioValore, while ValoreCampo(False) = "abc" also stores it into Campo and raises
    ''' CambioValore. Nothing shows as an empty editor because CStr turns it into an empty string.
    ''' </summary>
    Public Property ValoreCampo(BloccoMODATT As Boolean) As Object Implements IControlloCampo.ValoreCampo
        Get
            Return _ValoreCampo
        End Get
        Set(value As Object)
            Dim bBloccatoPrecedente As Boolean = _Bloccato
            _Bloccato = BloccoMODATT
            _ValoreCampo = value
            TextEdit1.Text = CStr(_ValoreCampo)
            ' Bloccato goes back after this setter to what it was before the call.
            _Bloccato = bBloccatoPrecedente
        End Set
    End Property

    Private Sub TextEdit1_EditValueChanged(sender As Object, e As EventArgs) Handles TextEdit1.EditValueChanged

        ' Skipped while Bloccato is True, which includes programmatic writes through
        ' ValoreCampo(True).
        If _Bloccato = False Then
            _ValoreCampo = TextEdit1.Text
            ' The text is stored in ValoreCampo and in the object returned by Campo before the
            ' event is raised, so handlers read the new value.
            Me.Campo(False) = _ValoreCampo
            RaiseEvent CambioValore(Me.Campo)
        End If
    End Sub


    Public Property Editabile As Boolean Implements IControlloCampo.Editabile
        Get
            Return TextEdit1.Enabled
        End Get
        Set(value As Boolean)

            Me.TextEdit1.Enabled = value

            ' Switches to the disabled colour only when the background still equals the default
            ' field colour, so a custom ColoreSfondoCampo is kept. Enabling again does not change
            ' the colours.
            If value = False And Me.BackColor = MMain.NT.ColoreSfondoCampo Then
                Me.TextEdit1.BackColor = MMain.NT.ColoreDisattivatoCampo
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
            ' A Nothing assignment is ignored and the previous Campo stays, so the styling call
            ' always receives an object.
            If Not IsNothing(value) Then
                _Campo = value
                MMain.NT.StileControlloCampoMobile(Me.TextEdit1, Me.LabelControl1, Me._Campo, Me)
            End If
        End Set
    End Property

    ''' <summary>
    ''' The setter replaces the whole dictionary reference rather than copying entries.
    ''' </summary>
    Private _ElencoCampi As New Dictionary(Of String, CDati.CCampoControllo)
    Public Property ElencoCampi As Dictionary(Of String, CDati.CCampoControllo) Implements IControlloCampo.ElencoCampi
        Get
            Return _ElencoCampi
        End Get
        Set(value As Dictionary(Of String, CDati.CCampoControllo))
            _ElencoCampi = value
        End Set
    End Property


    ''' <summary>
    ''' InitializeComponent must come first, because the MMain.NT call receives TextEdit1 and
    ''' LabelControl1, which exist only after it.
    ''' </summary>
    Public Sub New()

        ' Chiamata richiesta da Progettazione componenti.
        InitializeComponent()

        ' Inserire le eventuali istruzioni di inizializzazione dopo la chiamata a InitializeComponent().
        MMain.NT.InizializzaControlloCampo(Me.TextEdit1, Me.LabelControl1, Me)
    End Sub

    Private _Etichetta As String = ""
    Public Property Etichetta() As String Implements IControlloCampo.Etichetta
        Get
            Return _Etichetta
        End Get
        Set(value As String)
            _Etichetta = value
            ' Obbligatorio is read at assignment time, so it must be set before Etichetta for the
            ' asterisk to appear. For example, "Note" on a required field becomes "Note*", and the
            ' getter then returns "Note*".
            If _Obbligatorio = True Then
                _Etichetta = _Etichetta & "*"
            End If
            LabelControl1.Text = _Etichetta
            ' A blank caption hides the label; Trim makes a caption of only spaces count as blank.
            If Trim(_Etichetta) = "" Then
                LabelControl1.Visible = False
            End If
        End Set
    End Property


    Public Property VisibleC As Boolean Implements IControlloCampo.VisibleC
        Get
            Return MyBase.Visible
        End Get
        Set(value As Boolean)
            MyBase.Visible = value
        End Set
    End Property

    Private Sub CTesto_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        MMain.NT.RidimensionaCampo(Me.TextEdit1, Me.LabelControl1, Me)


        Try
            ' Pins SimpleButton4 to the top-right corner, one pixel inside the border: with Width
            ' 200 and a 20-pixel button, Left becomes 179. Any exception while moving it is
            ' discarded.
            SimpleButton4.Left = Me.Width - SimpleButton4.Width - 1
            SimpleButton4.Top = 1
        Catch ex As Exception

        End Try
    End Sub

    'Vado a settare i colori dei bordi se il focus è in questo controllo
    Private Sub TextEdit1_GotFocus(sender As Object, e As EventArgs) Handles TextEdit1.GotFocus
        MMain.NT.FocusCampo(Me, TextEdit1, _ContenitoreScroll)
    End Sub

    Private Sub LabelControl1_Click(sender As Object, e As EventArgs) Handles LabelControl1.Click
        ' A hidden editor is not focused, so a non-viewable field cannot be reached through its
        ' caption.
        If Me.TextEdit1.Visible = True Then Me.TextEdit1.Focus()
    End Sub

    Private Sub TextEdit1_Leave(sender As Object, e As EventArgs) Handles TextEdit1.Leave
        ' Copies the editor's appearance back colour onto the surrounding control, then reports
        ' that the field was left, passing the current Campo.
        Me.BackColor = Me.TextEdit1.Properties.Appearance.BackColor
        RaiseEvent CampoLasciato(_Campo)
    End Sub

    Private Sub TextEdit1_ButtonClick(sender As Object, e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs)


    End Sub

    Private Sub SimpleButton4_Click(sender As Object, e As EventArgs) Handles SimpleButton4.Click


        ' Builds a popup note editor: a CBoxNote hosted in a ToolStripDropDown through a
        ' ToolStripControlHost. The box gets the editor's width and references back to the
        ' dropdown and to this control.
        Dim BoxNote As New CBoxNote
        Dim Contenitore As New ToolStripDropDown
        Dim MenuHostItem As ToolStripControlHost

        BoxNote.Contenitore = Contenitore
        BoxNote.TableLayoutPanel1.Width = TextEdit1.Width
        BoxNote.Width = BoxNote.TableLayoutPanel1.Width : Contenitore.Font = Me.Font
        BoxNote.Controllo = Me
        MenuHostItem = New ToolStripControlHost(BoxNote)
        Contenitore.Items.Add(MenuHostItem)

        ' The memo starts with the current text. The popup opens at the editor's top-left corner
        ' in screen coordinates, with the memo focused for typing.
        BoxNote.MemoEdit1.Text = TextEdit1.Text


        BoxNote.Contenitore.Show(TextEdit1.PointToScreen(New Point(0, 0)))
        BoxNote.MemoEdit1.Focus()

    End Sub
End Class
