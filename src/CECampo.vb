''' <summary>
''' Shows one data field as a caption label (LabelControl1) and a bracketed field name
''' (LabelControl2), with three picture buttons aligned to the right. The style properties map onto
''' the labels or the control itself; ColoreSfondoCampo and ColoreSfondoEtichetta both read and
''' write the same BackColor. Layout is recomputed by Ridimensiona on every resize and whenever
''' LEtichetta changes. Clicks on the buttons are passed to the owning cell's Dettaglio to move the
''' field up or down or to open its menu, and a right-click opens a CBoxEditaCampo popup for this
''' field.
''' </summary>
Friend Class CECampo
    Implements IECampo

#Region "Proprietà"

    Public Property Margini() As Padding Implements IECampo.Margini
        Get
            Return Me.Margin
        End Get
        Set(value As Padding)
            Me.Margin = value
        End Set
    End Property

    Public Property DockC() As DockStyle Implements IECampo.DockC
        Get
            Return Me.Dock
        End Get
        Set(value As DockStyle)
            Me.Dock = value
        End Set
    End Property

    ''' <summary>
    ''' -1 is the value until a height is assigned.
    ''' </summary>
    Private _AltezzaControllo As Integer = -1

    Public Property AltezzaControllo() As Integer Implements IECampo.AltezzaControllo
        Get
            Return _AltezzaControllo
        End Get
        Set(value As Integer)
            _AltezzaControllo = value
            ' Cella must be set before this property is assigned, because the owning cell is asked
            ' to realign straight away.
            Me._Cella.Allinea()
        End Set
    End Property

    Private Sub BordoControllo_Paint(sender As Object, e As PaintEventArgs) Handles Me.Paint
        ' The border is redrawn on every paint around DisplayRectangle, in the colour held by
        ' _ColoreBordo.
        ControlPaint.DrawBorder(e.Graphics, Me.DisplayRectangle, _ColoreBordo, ButtonBorderStyle.Solid)
    End Sub

    Private _ColoreBordo As Color = NT.ColoreBordoControllo

    Public Property BordoCampo() As Color Implements IECampo.BordoCampo
        Get
            Return _ColoreBordo
        End Get
        Set(value As Color)
            _ColoreBordo = value
            ' Invalidate forces a repaint, so the new border colour appears at once.
            Me.Invalidate()
        End Set
    End Property

    Public Property FontCampo() As Font Implements IECampo.FontCampo
        Get
            Return Me.LabelControl2.Font
        End Get
        Set(value As Font)
            Me.LabelControl2.Font = value
        End Set
    End Property

    Public Property ColoreSfondoCampo() As Color Implements IECampo.ColoreSfondoCampo
        Get
            Return Me.BackColor
        End Get
        Set(value As Color)
            Me.BackColor = value
        End Set
    End Property

    Public Property ColoreCampo() As Color Implements IECampo.ColoreCampo
        Get
            Return Me.LabelControl2.ForeColor
        End Get
        Set(value As Color)
            Me.LabelControl2.ForeColor = value
        End Set
    End Property

    Public Property FontEtichetta() As Font Implements IECampo.FontEtichetta
        Get
            Return Me.LabelControl1.Font
        End Get
        Set(value As Font)
            Me.LabelControl1.Font = value
        End Set
    End Property

    Public Property ColoreEtichetta() As Color Implements IECampo.ColoreEtichetta
        Get
            Return Me.LabelControl1.ForeColor
        End Get
        Set(value As Color)
            Me.LabelControl1.ForeColor = value
        End Set
    End Property

    Public Property ColoreSfondoEtichetta() As Color Implements IECampo.ColoreSfondoEtichetta
        Get
            Return Me.BackColor
        End Get
        Set(value As Color)
            Me.BackColor = value
        End Set
    End Property

    Public ReadOnly Property Pulsante As PictureBox Implements IECampo.Pulsante
        Get
            Return Me.PictureBox3
        End Get
    End Property

    Private _Letichetta As Integer = 100

    Public Property LEtichetta As Integer Implements IECampo.LEtichetta
        Get
            Return _Letichetta
        End Get
        Set(value As Integer)
            _Letichetta = value
            Ridimensiona()
        End Set
    End Property

    Private _Cella As CECella = Nothing

    Public Property Cella() As CECella Implements IECampo.Cella
        Get
            Return _Cella
        End Get
        Set(value As CECella)
            _Cella = value
        End Set
    End Property

    Private _Etichetta As String = ""

    Public Property Etichetta() As String Implements IECampo.Etichetta
        Get
            Return _Etichetta
        End Get
        Set(value As String)
            _Etichetta = value
            LabelControl1.Text = value
        End Set
    End Property

    Private _Campo As CDati.CCampo = Nothing

    Public Property Campo As CDati.CCampo Implements IECampo.Campo
        Get
            Return _Campo
        End Get
        Set(value As CDati.CCampo)
            _Campo = value
            ' The value must not be Nothing because NomeCampo is read here; a field named Prezzo
            ' is shown as "[Prezzo]".
            LabelControl2.Text = "[" + _Campo.NomeCampo + "]"
        End Set
    End Property

#End Region

#Region "EVENTI"

    Private Sub CECampo_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        Ridimensiona()
    End Sub

#End Region

    Private _EtichettaCentrata As Boolean = True

    Public Property EtichettaCentrata() As Boolean
        Get
            Return _EtichettaCentrata
        End Get
        Set(value As Boolean)
            _EtichettaCentrata = value
        End Set
    End Property

    Public Sub Ridimensiona() Implements IECampo.Ridimensiona
        ' If any step below fails, it is skipped and the rest of the positioning still runs.
        On Error Resume Next

        NT.RidimensionaCampo(Me.LabelControl2, Me.LabelControl1, Me)

        ' The buttons are placed from right to left with 5 px gaps: a width of 200 with 16 px
        ' pictures gives lefts of 179, 158 and 137.
        Me.PictureBox2.Left = Me.Width - PictureBox2.Width - 5
        ' This centres the button vertically: a height of 30 and a picture of 16 give a top of 7.
        ' The other buttons copy this top.
        Me.PictureBox2.Top = (Me.Height - PictureBox2.Height) / 2

        Me.PictureBox1.Left = Me.PictureBox2.Left - PictureBox1.Width - 5
        Me.PictureBox1.Top = Me.PictureBox2.Top

        Me.PictureBox3.Left = Me.PictureBox1.Left - PictureBox3.Width - 5
        Me.PictureBox3.Top = Me.PictureBox2.Top

        Me.LabelControl2.Left = 5
        Me.LabelControl2.Top = PictureBox2.Top
        ' With Left at 5, the label's right edge lands exactly on PictureBox3.Left, which is 137
        ' in the example above. The caption label then takes the same width.
        Me.LabelControl2.Width = PictureBox3.Left - 5
        Me.LabelControl1.Width = Me.LabelControl2.Width

    End Sub

    Private Sub PictureBox2_Click(sender As Object, e As EventArgs) Handles PictureBox2.Click
        ' Both arrow handlers need Cella to be set, because the reordering is done by the cell's
        ' Dettaglio.
        Me.Cella.Dettaglio.SpostaSU(Me)
    End Sub

    Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click
        Me.Cella.Dettaglio.SpostaGIU(Me)
    End Sub

    Private Sub PictureBox3_MouseDown(sender As Object, e As MouseEventArgs) Handles PictureBox3.MouseDown
        ' A left click asks Dettaglio for the field menu, and a right click opens the inline
        ' editor below.
        If e.Button = MouseButtons.Left Then Me.Cella.Dettaglio.CreaMenuCampo(Me)

        If e.Button = MouseButtons.Right Then
            Dim NCPG As New CBoxEditaCampo()
            NCPG.Campo = Me
            Dim Menu As New ToolStripDropDown()
            Menu.BackColor = Color.White
            ' Dispose is deferred with BeginInvoke, so the dropdown is not disposed while its own
            ' Closed event is still running.
            AddHandler Menu.Closed, Sub(s, ev) Me.BeginInvoke(New MethodInvoker(Sub() Menu.Dispose()))
            NCPG.Contenitore = Menu
            Dim t As New ToolStripControlHost(NCPG)
            Menu.Items.Add(t)
            ' Subtracting NCPG.Width puts the popup's right edge at the cursor.
            NCPG.Contenitore.Show(New Point(Control.MousePosition.X - NCPG.Width, Control.MousePosition.Y))
        End If

    End Sub

    Public Sub New()
        InitializeComponent()
    End Sub

End Class
