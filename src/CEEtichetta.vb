' Displays a caption-only field inside a bordered panel and implements IECampo, so a detail layout
' can handle it like any other field. Most interface properties forward directly to child
' controls, while the caption text, caption width and control height are kept in private fields.
' The control depends on its owning CECella: setting the height makes the cell realign, and the
' arrow and button images pass move and menu requests to the cell's Dettaglio.
Imports DevExpress.XtraEditors
Imports DevExpress.Utils

Friend Class CEEtichetta
    Implements IECampo
    Private _AltezzaControllo As Integer = -1
    Public Property Margini As Padding Implements IECampo.Margini
        Get
            Return MyBase.Margin
        End Get
        Set(value As Padding)
            MyBase.Margin = value
        End Set
    End Property
    Public Property DockC As DockStyle Implements IECampo.DockC
        Get
            Return MyBase.Dock
        End Get
        Set(value As DockStyle)
            MyBase.Dock = value
        End Set
    End Property
    Public Property AltezzaControllo As Integer Implements IECampo.AltezzaControllo
        Get
            Return _AltezzaControllo
        End Get
        Set(value As Integer)
            ' Cella must already be assigned, because the new height takes effect by having the
            ' owning cell realign its contents immediately.
            _AltezzaControllo = value
            _Cella.Allinea()
        End Set
    End Property

    Public Property FontCampo As Drawing.Font Implements IECampo.FontCampo
        Get
            Return LabelControl2.Font
        End Get
        Set(value As Drawing.Font)
            LabelControl2.Font = value
        End Set
    End Property

    Public Property BordoCampo As Color Implements IECampo.BordoCampo
        Get
            Return Panel1.BackColor
        End Get
        Set(value As Color)
            Panel1.BackColor = value
        End Set
    End Property

    Public Property ColoreSfondoCampo As Color Implements IECampo.ColoreSfondoCampo
        Get
            Return Panel1.BackColor
        End Get
        Set(value As Color)
            Panel1.BackColor = value
        End Set
    End Property

    Public Property ColoreCampo As Color Implements IECampo.ColoreCampo
        Get
            Return LabelControl2.ForeColor
        End Get
        Set(value As Color)
            LabelControl2.ForeColor = value
        End Set
    End Property

    Public Property FontEtichetta As Drawing.Font Implements IECampo.FontEtichetta
        Get
            Return LabelControl2.Font
        End Get
        Set(value As Drawing.Font)
            LabelControl2.Font = value
        End Set
    End Property

    Public Property ColoreEtichetta As Color Implements IECampo.ColoreEtichetta
        Get
            Return LabelControl2.ForeColor
        End Get
        Set(value As Color)
            LabelControl2.ForeColor = value
        End Set
    End Property

    Public Property ColoreSfondoEtichetta As Color Implements IECampo.ColoreSfondoEtichetta
        Get
            Return Me.BackColor
        End Get
        Set(value As Color)
            Me.BackColor = value
        End Set
    End Property

    ''' <summary>
    ''' Defaults to 300 and is only stored and returned through LEtichetta.
    ''' </summary>
    Private _Letichetta As Integer = 300
    Public ReadOnly Property Pulsante As PictureBox Implements IECampo.Pulsante
        Get
            Return PictureBox3
        End Get
    End Property


    Public Property LEtichetta As Integer Implements IECampo.LEtichetta
        Get
            Return _Letichetta
        End Get
        Set(value As Integer)
            _Letichetta = value
        End Set
    End Property

    Private _Cella As CECella = Nothing
    Public Property Cella As CECella Implements IECampo.Cella
        Get
            Return _Cella
        End Get
        Set(value As CECella)
            _Cella = value
        End Set
    End Property

    Private _Etichetta As String = ""
    Public Property Etichetta As String Implements IECampo.Etichetta
        Get
            Return _Etichetta
        End Get
        Set(value As String)
            _Etichetta = value
            ' The text is stored and also pushed to the visible label, so reading it back returns
            ' exactly what was set.
            LabelControl2.Text = _Etichetta
        End Set
    End Property

    ''' <summary>
    ''' Layout is recomputed on every resize because the label width depends on where the button
    ''' image currently sits.
    ''' </summary>
    Private Sub CEEtichetta_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        Ridimensiona()
    End Sub

    Private Sub Ridimensiona() Implements IECampo.Ridimensiona
        'valorizzazione controlli 
        On Error Resume Next
        LabelControl2.Left = MargineControlloW 'doppio perchè uno è l'etichetta
        LabelControl2.Top = PictureBox2.Top
        ' The label fills the space up to the button image, leaving one margin before it. For
        ' example, with PictureBox3.Left = 200 and MargineControlloW = 4, the label runs from 4 to
        ' 196.
        LabelControl2.Width = PictureBox3.Left - MargineControlloW * 2
    End Sub

    Public Sub New()
        ' Chiamata richiesta dalla finestra di progettazione.
        InitializeComponent()
        ' The same horizontal and vertical margins pad all four sides of the control, keeping
        ' child controls clear of the edge.
        Me.Padding = New Padding(MargineControlloW, MargineControlloH, MargineControlloW, MargineControlloH)

    End Sub

    Private _Campo As CDati.CCampo = Nothing
    Public Property Campo As CDati.CCampo Implements IECampo.Campo
        Get
            Return _Campo
        End Get
        Set(value As CDati.CCampo)
            _Campo = value
        End Set
    End Property

    Private Sub PictureBox2_Click(sender As Object, e As EventArgs) Handles PictureBox2.Click

        ' The move is delegated to the owning cell's detail, which receives this control as the
        ' field to shift up.
        Cella.Dettaglio.SpostaSU(Me)

    End Sub

    Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click

        Cella.Dettaglio.SpostaGIU(Me)
    End Sub

    Private Sub PictureBox3_MouseDown(sender As Object, e As MouseEventArgs) Handles PictureBox3.MouseDown
        If e.Button = MouseButtons.Left Then
            ' A left click asks the detail to build the field menu. A right click opens the inline
            ' editor instead, and any other button does nothing.
            Cella.Dettaglio.CreaMenuCampo(Me)
        End If
        If e.Button = MouseButtons.Right Then
            Dim boxedit As New CBoxEditaCampo
            boxedit.Campo = Me
            Dim bar1 As New ToolStripDropDown()
            bar1.BackColor = Color.White
            ' Disposal is queued with BeginInvoke so the drop-down is released only after its
            ' Closed event has finished, not while it is still being raised.
            AddHandler bar1.Closed, Sub() Me.BeginInvoke(New MethodInvoker(Sub() bar1.Dispose()))
            boxedit.Contenitore = bar1
            Dim item As New ToolStripControlHost(boxedit)
            bar1.Items.Add(item)
            ' The editor is offset by its own width, so its right edge lines up with the mouse
            ' pointer.
            boxedit.Contenitore.Show(New Point(MousePosition.X - boxedit.Width, MousePosition.Y))
        End If

    End Sub
End Class
