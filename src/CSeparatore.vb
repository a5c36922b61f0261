''' <summary>
''' Separator control that fulfils the IControlloCampo field contract with a bordered label and no
''' editable value. Size, position, anchor, margin, dock and visibility pass straight through to the
''' underlying UserControl, so layout code typed against the interface can place it like any real
''' field. The label is styled either from a field definition, using its style codes, or from plain
''' text, which gains a required-field marker. Value, focus and field-colour members only store
''' their input or return fixed values.
''' </summary>
Friend Class CSeparatore
    Inherits UserControl
    Implements IControlloCampo

    Public Property PaginaTab As DevExpress.XtraTab.XtraTabPage = Nothing Implements IControlloCampo.PaginaTab
    ''' <summary>
    ''' Does nothing, so callers that move focus across fields can include the separator without
    ''' effect.
    ''' </summary>
    Public Sub ImpostaFocus() Implements IControlloCampo.ImpostaFocus
    End Sub

    Public Property ContenitoreScroll As DevExpress.XtraEditors.XtraScrollableControl = Nothing Implements IControlloCampo.ContenitoreScroll
    Public Event CampoLasciato As IControlloCampo.CampoLasciatoEventHandler Implements IControlloCampo.CampoLasciato
    ''' <summary>
    ''' Always reports True and discards assignments, so the separator is never filtered out as
    ''' non-displayable.
    ''' </summary>
    Public Property Visualizzabile As Boolean Implements IControlloCampo.Visualizzabile
        Get
            Return True
        End Get
        Set(value As Boolean)
        End Set
    End Property
    ''' <summary>
    ''' Draws a solid border around DisplayRectangle on every Paint, reading _ColoreBordo at that
    ''' moment. Because the ColoreBordo setter only assigns the field, a new colour appears on the
    ''' next repaint.
    ''' </summary>
    Private Sub BordoControllo_Paint(sender As Object, e As PaintEventArgs) Handles Me.Paint

        ControlPaint.DrawBorder(
            e.Graphics, Me.DisplayRectangle,
            _ColoreBordo, ButtonBorderStyle.Solid)

    End Sub

    Public Property HeightC As Integer Implements IControlloCampo.HeightC
        Get
            ' The C-suffixed properties read and write the matching base UserControl members one
            ' to one, giving interface callers direct control of geometry.
            Return CType(Me, UserControl).Height
        End Get
        Set(value As Integer)
            CType(Me, UserControl).Height = value
        End Set
    End Property

    Public Property WidthC As Integer Implements IControlloCampo.WidthC
        Get
            Return CType(Me, UserControl).Width
        End Get
        Set(value As Integer)
            CType(Me, UserControl).Width = value
        End Set
    End Property

    Public Property TopC As Integer Implements IControlloCampo.TopC
        Get
            Return CType(Me, UserControl).Top
        End Get
        Set(value As Integer)
            CType(Me, UserControl).Top = value
        End Set
    End Property

    Public Property LeftC As Integer Implements IControlloCampo.LeftC
        Get
            Return CType(Me, UserControl).Left
        End Get
        Set(value As Integer)
            CType(Me, UserControl).Left = value
        End Set
    End Property

    Public Property AnchorC As AnchorStyles Implements IControlloCampo.AnchorC
        Get
            Return CType(Me, UserControl).Anchor
        End Get
        Set(value As AnchorStyles)
            CType(Me, UserControl).Anchor = value
        End Set
    End Property

    Public Property Margini As Padding Implements IControlloCampo.Margini
        Get
            Return CType(Me, UserControl).Margin
        End Get

        Set(value As Padding)
            CType(Me, UserControl).Margin = value
        End Set
    End Property

    Public Property DockC As DockStyle Implements IControlloCampo.DockC
        Get
            Return CType(Me, UserControl).Dock
        End Get
        Set(value As DockStyle)
            CType(Me, UserControl).Dock = value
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
    ''' Starts at -1. This class never reads it and only keeps it for callers.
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

    Public Property ColoreCampo As Color Implements IControlloCampo.ColoreCampo
        Set(value As Color)
        End Set
        Get
            ' Returning Nothing for the Color structure yields its default value, Color.Empty. The
            ' setter discards its input.
            Return Nothing
        End Get
    End Property

    Public Property ColoreEtichetta As Color Implements IControlloCampo.ColoreEtichetta
        Set(value As Color)
            Me.LabelControl1.ForeColor = value
        End Set
        Get
            Return Me.LabelControl1.ForeColor
        End Get
    End Property
    ''' <summary>
    ''' The initial border colour is taken from NT.ColoreBordoControllo when the control is
    ''' constructed.
    ''' </summary>
    Private _ColoreBordo As Color = NT.ColoreBordoControllo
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
        Set(value As Font)
        End Set
        Get
            ' The separator has no field font. Assignments are dropped and the getter returns
            ' Nothing.
            Return Nothing
        End Get
    End Property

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
        Set(value As Color)
        End Set
        Get
            ' Always White, whatever was assigned.
            Return Color.White
        End Get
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
            ' Only stored. Nothing in this class reacts to the locked state.
            _Bloccato = value
        End Set
    End Property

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
    Private _ValoreCampo As Object = Nothing

    ''' <summary>
    ''' The BloccoMODATT argument is ignored. The object is stored and returned unchanged, with no
    ''' conversion or event.
    ''' </summary>
    Public Property ValoreCampo(BloccoMODATT As Boolean) As Object Implements IControlloCampo.ValoreCampo
        Get
            Return _ValoreCampo
        End Get
        Set(value As Object)
            _ValoreCampo = value
        End Set
    End Property

    Public Property Editabile As Boolean Implements IControlloCampo.Editabile
        Get
            ' Always False and assignments are ignored, so the separator is never editable.
            Return False
        End Get
        Set(value As Boolean)

        End Set
    End Property
    ''' <summary>
    ''' Starts as a fresh definition, so the getter is not Nothing until Nothing is explicitly
    ''' assigned.
    ''' </summary>
    Private _Campo As New CDati.CCampoControllo
    Public Property Campo As CDati.CCampoControllo Implements IControlloCampo.Campo
        Get
            Return _Campo
        End Get
        Set(value As CDati.CCampoControllo)
            _Campo = value
            ' Assigning a definition restyles the label. The text is EtichettaCampo prefixed with
            ' a space, and the label is made visible even when that text is blank.
            Me.LabelControl1.Text = " " + _Campo.EtichettaCampo
            Me.LabelControl1.Visible = True
            ' The "CDT" and "CDS" style entries are converted with CInt and passed to NT.COLORE
            ' for the text and background colours.
            Me.LabelControl1.Appearance.ForeColor = NT.COLORE(CInt(_Campo.Stile("CDT")))
            Me.LabelControl1.BackColor = NT.COLORE(CInt(_Campo.Stile("CDS")))
            ' A "TF" value of 1 gives bold and 2 gives italic, both in FontCampoMobile's family
            ' and size. Any other value leaves the current label font as it is.
            Select Case _Campo.Stile("TF")
                Case 1
                    Me.LabelControl1.Appearance.Font = New System.Drawing.Font(FontCampoMobile.Name, FontCampoMobile.Size, FontStyle.Bold)
                Case 2
                    Me.LabelControl1.Appearance.Font = New System.Drawing.Font(FontCampoMobile.Name, FontCampoMobile.Size, FontStyle.Italic)
            End Select

        End Set
    End Property

    ''' <summary>
    ''' Stored and returned only. This class does not read the dictionary.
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

    Private _Etichetta As String = ""
    Public Property Etichetta As String Implements IControlloCampo.Etichetta
        Get
            ' The getter trims the text. An assigned " Note " reads back as "Note", while the
            ' label keeps the untrimmed text.
            Return Trim(_Etichetta)
        End Get
        Set(value As String)
            _Etichetta = value
            ' The marker depends on Obbligatorio at the moment of assignment. Setting Obbligatorio
            ' later does not change the label. For example, with Obbligatorio True, "Note" becomes
            ' "Note*" and the label shows " Note*".
            If _Obbligatorio = True Then
                _Etichetta &= "*"
            End If
            Me.LabelControl1.Text = " " + _Etichetta
            ' The label hides when the trimmed text is empty. With Obbligatorio True, an empty
            ' assignment becomes "*", so the label stays visible.
            If Trim(_Etichetta) = "" Then
                Me.LabelControl1.Visible = False
            Else
                Me.LabelControl1.Visible = True
            End If
        End Set
    End Property

    Public Property VisibleC As Boolean Implements IControlloCampo.VisibleC
        Get
            ' Maps to the control's own Visible, unlike Visualizzabile, which is fixed at True.
            Return Me.Visible
        End Get
        Set(value As Boolean)
            Me.Visible = value
        End Set
    End Property


End Class
