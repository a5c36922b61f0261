' Presents a configurable field as a clickable button that fits the IControlloCampo contract used
' for form fields. Assigning Campo builds the button's caption, colours, font style and optional
' 32x32 icon from the field's style and parameter dictionaries. A click hands the stored Dettaglio
' and Campo to MMain.NT.PulsanteAzioniPulsante, so both should be assigned before the user can
' click. Layout members forward to the control's own geometry, while the field value is only held
' in memory and never drawn. The Paint handler draws a solid border in the colour held by
' ColoreBordo.
Imports System.Windows.Forms

Class CPulsante
    Implements IControlloCampo

    ''' <summary>
    ''' Tab page and scroll container are only stored and handed back; nothing in this class reads
    ''' them itself.
    ''' </summary>
    Private _PaginaTab As DevExpress.XtraTab.XtraTabPage = Nothing
    Private _ContenitoreScroll As DevExpress.XtraEditors.XtraScrollableControl = Nothing

    Public Event CampoLasciato As IControlloCampo.CampoLasciatoEventHandler Implements IControlloCampo.CampoLasciato

#Region "Proprieta interfaccia"
    Private _Cella As CCella = Nothing
    Private _AltezzaControllo As Integer = -1
    ''' <summary>
    ''' Taken from MMain.NT.ColoreBordoControllo when the instance is built and used by the Paint
    ''' handler. A later change through ColoreBordo shows only after the control next repaints,
    ''' because the setter does not invalidate.
    ''' </summary>
    Private _ColoreBordo As Color = MMain.NT.ColoreBordoControllo
    Private _Dettaglio As IDettaglio = Nothing
    Private _Chiave As String = ""
    Private _Bloccato As Boolean = False
    Public Event CambioValore As IControlloCampo.CambioValoreEventHandler Implements IControlloCampo.CambioValore
    Private _Obbligatorio As Boolean = False
    ''' <summary>
    ''' Holds whatever ValoreCampo last received; the button never shows it, so it only round-trips
    ''' for callers that read it back.
    ''' </summary>
    Private _ValoreCampo As Object
    ''' <summary>
    ''' Starts as a fresh instance rather than Nothing, so the click handler has a field object even
    ''' if Campo is never assigned.
    ''' </summary>
    Private _Campo As New CDati.CCampoControllo
    Private _ElencoCampi As New Dictionary(Of String, CDati.CCampoControllo)
    Private _Etichetta As String = ""
#End Region

#Region "Interfaccia"

    Public Property PaginaTab() As DevExpress.XtraTab.XtraTabPage Implements IControlloCampo.PaginaTab
        Get
            Return _PaginaTab
        End Get
        Set(ByVal value As DevExpress.XtraTab.XtraTabPage)
            _PaginaTab = value
        End Set
    End Property

    Public Sub ImpostaFocus() Implements IControlloCampo.ImpostaFocus

    End Sub

    Public Property ContenitoreScroll() As DevExpress.XtraEditors.XtraScrollableControl Implements IControlloCampo.ContenitoreScroll
        Get
            Return _ContenitoreScroll
        End Get
        Set(ByVal value As DevExpress.XtraEditors.XtraScrollableControl)
            _ContenitoreScroll = value
        End Set
    End Property

    ''' <summary>
    ''' The getter always reports True. The setter acts only on False: it disables the button and
    ''' paints it light grey with black text. Passing True leaves the button exactly as it was.
    ''' </summary>
    Public Property Visualizzabile() As Boolean Implements IControlloCampo.Visualizzabile
        Get
            Return True
        End Get
        Set(ByVal value As Boolean)
            If value = False Then
                Me.SimpleButton2.Enabled = value
                Me.SimpleButton2.Appearance.BackColor = Color.LightGray
                Me.SimpleButton2.Appearance.ForeColor = Color.Black
            End If
        End Set
    End Property

    ''' <summary>
    ''' Draws a one-pixel solid border around DisplayRectangle on every paint, in the current
    ''' _ColoreBordo.
    ''' </summary>
    Private Sub BordoControllo_Paint(sender As Object, e As PaintEventArgs) Handles Me.Paint
        ControlPaint.DrawBorder(e.Graphics, Me.DisplayRectangle, _ColoreBordo, ButtonBorderStyle.Solid)
    End Sub

    ''' <summary>
    ''' HeightC, WidthC, TopC, LeftC, AnchorC, Margini and DockC pass straight through to the
    ''' control's own layout properties, so setting them moves or resizes this control directly.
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

    ''' <summary>
    ''' A button has no separate value area, so ColoreCampo, FontCampo and ColoreSfondoCampo return
    ''' fixed values (Empty, Nothing, White) and ignore assignments.
    ''' </summary>
    Public Property ColoreCampo() As Color Implements IControlloCampo.ColoreCampo
        Get
            Return Color.Empty
        End Get
        Set(ByVal value As Color)
        End Set
    End Property

    ''' <summary>
    ''' Maps the label colour onto the button's ForeColor.
    ''' </summary>
    Public Property ColoreEtichetta() As Color Implements IControlloCampo.ColoreEtichetta
        Get
            Return SimpleButton2.ForeColor
        End Get
        Set(ByVal value As Color)
            SimpleButton2.ForeColor = value
        End Set
    End Property

    Public Property ColoreBordo() As Color Implements IControlloCampo.ColoreBordo
        Get
            Return _ColoreBordo
        End Get
        Set(ByVal value As Color)
            _ColoreBordo = value
        End Set
    End Property

    Public Property FontEtichetta() As Font Implements IControlloCampo.FontEtichetta
        Get
            Return Me.SimpleButton2.Font
        End Get
        Set(ByVal value As Font)
            Me.SimpleButton2.Font = value
        End Set
    End Property

    Public Property FontCampo() As Font Implements IControlloCampo.FontCampo
        Get
            Return Nothing
        End Get
        Set(ByVal value As Font)
        End Set
    End Property

    Public Property Dettaglio() As IDettaglio Implements IControlloCampo.Dettaglio
        Get
            Return _Dettaglio
        End Get
        Set(ByVal value As IDettaglio)
            _Dettaglio = value
        End Set
    End Property

    Public Property ColoreSfondoCampo() As Color Implements IControlloCampo.ColoreSfondoCampo
        Get
            Return Color.White
        End Get
        Set(ByVal value As Color)
        End Set
    End Property

    Public Property Chiave() As String Implements IControlloCampo.Chiave
        Get
            Return _Chiave
        End Get
        Set(ByVal value As String)
            _Chiave = value
        End Set
    End Property

    Public Property Bloccato() As Boolean Implements IControlloCampo.Bloccato
        Get
            Return _Bloccato
        End Get
        Set(ByVal value As Boolean)
            _Bloccato = value
        End Set
    End Property

    Public Property Obbligatorio() As Boolean Implements IControlloCampo.Obbligatorio
        Get
            Return _Obbligatorio
        End Get
        Set(ByVal value As Boolean)
            _Obbligatorio = value
        End Set
    End Property

    ''' <summary>
    ''' BloccoMODATT is not consulted here; get and set only read and write _ValoreCampo.
    ''' </summary>
    Public Property ValoreCampo(ByVal BloccoMODATT As Boolean) As Object Implements IControlloCampo.ValoreCampo
        Get
            Return _ValoreCampo
        End Get
        Set(ByVal value As Object)
            _ValoreCampo = value
        End Set
    End Property


    ''' <summary>
    ''' The getter always returns False whatever was set. The setter enables or disables the button,
    ''' and on False also greys it. Setting True again re-enables it but leaves the grey and black
    ''' colours in place.
    ''' </summary>
    Public Property Editabile() As Boolean Implements IControlloCampo.Editabile
        Get
            Return False
        End Get
        Set(ByVal value As Boolean)
            Me.SimpleButton2.Enabled = value
            If value = False Then
                Me.SimpleButton2.Appearance.BackColor = Color.LightGray
                Me.SimpleButton2.Appearance.ForeColor = Color.Black
            End If
        End Set
    End Property

    ''' <summary>
    ''' Assigning a field rebuilds the button from it: the caption comes from EtichettaCampo, and
    ''' the colours, font style and icon come from the Stile and Parametri dictionaries.
    ''' </summary>
    Public Property Campo() As CDati.CCampoControllo Implements IControlloCampo.Campo
        Get
            Return _Campo
        End Get
        Set(ByVal value As CDati.CCampoControllo)
            _Campo = value
            SimpleButton2.Text = _Campo.EtichettaCampo

            ' Indexes Stile("CDT") and Stile("CDS") directly, so the field's style dictionary is
            ' expected to contain both keys. Each value is turned into a Color by MMain.NT.COLORE.
            SimpleButton2.Appearance.ForeColor = MMain.NT.COLORE(_Campo.Stile("CDT"))
            SimpleButton2.Appearance.BackColor = MMain.NT.COLORE(_Campo.Stile("CDS"))

            ' TF 1 gives a bold version of MMain.FontCampoMobile and TF 2 an italic one. Any other
            ' value keeps whatever font the button already has.
            Select Case _Campo.Stile("TF")
                Case 1
                    SimpleButton2.Appearance.Font = New Font(MMain.FontCampoMobile.Name, MMain.FontCampoMobile.Size, FontStyle.Bold)
                Case 2
                    SimpleButton2.Appearance.Font = New Font(MMain.FontCampoMobile.Name, MMain.FontCampoMobile.Size, FontStyle.Italic)
            End Select


            ' An icon is loaded only when the IMAGE parameter exists and is non-zero. Its value
            ' selects an entry in MMain.DB.TipiIconeMenu, and item 4 of that entry is scaled into
            ' a new 32x32 bitmap.
            If _Campo.Parametri.ContainsKey("IMAGE") Then
                If _Campo.Parametri("IMAGE") <> 0 Then

                    SimpleButton2.Image = New Bitmap(MMain.DB.TipiIconeMenu(_Campo.Parametri("IMAGE"))(4), New Size(32, 32))

                End If

            End If


        End Set
    End Property

    Public Property ElencoCampi() As System.Collections.Generic.Dictionary(Of String, CDati.CCampoControllo) Implements IControlloCampo.ElencoCampi
        Get
            Return _ElencoCampi
        End Get
        Set(ByVal value As System.Collections.Generic.Dictionary(Of String, CDati.CCampoControllo))
            _ElencoCampi = value
        End Set
    End Property

    ''' <summary>
    ''' The getter trims the stored text, while the setter appends "*" when Obbligatorio is already
    ''' True and shows the result after one leading space. For example, "Stampa" on a mandatory
    ''' field displays " Stampa*", and the getter returns "Stampa*". Obbligatorio must therefore be
    ''' set before Etichetta for the marker to appear.
    ''' </summary>
    Public Property Etichetta() As String Implements IControlloCampo.Etichetta
        Get
            Return Trim(_Etichetta)
        End Get
        Set(ByVal value As String)
            _Etichetta = value
            If _Obbligatorio Then
                _Etichetta &= "*"
            End If
            SimpleButton2.Text = " " & _Etichetta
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

#End Region

    ''' <summary>
    ''' Every click delegates the action to MMain.NT.PulsanteAzioniPulsante with the current detail
    ''' and field objects. The button runs no logic of its own.
    ''' </summary>
    Private Sub SimpleButton2_Click(sender As Object, e As EventArgs) Handles SimpleButton2.Click
        MMain.NT.PulsanteAzioniPulsante(_Dettaglio, _Campo)

    End Sub
End Class
