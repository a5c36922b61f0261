' Shows a drop-down field whose choices are the allocatorname values of so_allocators rows with
' eli=0, and converts between each stored value and its shown description. Assigning Campo fills
' the editor items and listavalori together. The ValoreCampo setter puts the description for a
' value into the editor, and the SelectedIndexChanged handler maps the chosen text back to a
' value, writes it into Campo and raises CambioValore. _Bloccato is the shared flag that silences
' that handler while the code itself writes. Campo should be assigned before ValoreCampo, because
' the lookup list starts empty.
Imports System.ComponentModel
Imports System.Drawing.Printing
Friend Class CRipartitore
    Implements IControlloCampo

#Region "Dichiarazione variabili"

    Private _PaginaTab As DevExpress.XtraTab.XtraTabPage = Nothing
    Public Property PaginaTab As DevExpress.XtraTab.XtraTabPage Implements IControlloCampo.PaginaTab
        Get
            Return _PaginaTab
        End Get
        Set(value As DevExpress.XtraTab.XtraTabPage)
            _PaginaTab = value
        End Set
    End Property

    Public Sub ImpostaFocus() Implements IControlloCampo.ImpostaFocus
        NT.TabCampo(Me)
        TextEdit1.Focus()
    End Sub

    Private _ContenitoreScroll As DevExpress.XtraEditors.XtraScrollableControl = Nothing
    Public Property ContenitoreScroll As DevExpress.XtraEditors.XtraScrollableControl Implements IControlloCampo.ContenitoreScroll
        Get
            Return _ContenitoreScroll
        End Get
        Set(value As DevExpress.XtraEditors.XtraScrollableControl)
            _ContenitoreScroll = value
        End Set
    End Property

    Public Event CampoLasciato As IControlloCampo.CampoLasciatoEventHandler Implements IControlloCampo.CampoLasciato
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
    ''' Draws a solid border in _ColoreBordo on every paint. The ColoreBordo setter does not
    ''' invalidate, so a new colour appears only at the next repaint.
    ''' </summary>
    Private Sub BordoControllo_Paint(sender As Object, e As PaintEventArgs) Handles MyBase.Paint
        ControlPaint.DrawBorder(e.Graphics, DisplayRectangle, _ColoreBordo, ButtonBorderStyle.Solid)
    End Sub
    Public Property HeightC As Integer Implements IControlloCampo.HeightC
        Get
            Return Height
        End Get
        Set(value As Integer)
            Height = value
        End Set
    End Property
    Public Property WidthC As Integer Implements IControlloCampo.WidthC
        Get
            Return Width
        End Get
        Set(value As Integer)
            Width = value
        End Set
    End Property

    Public Property TopC As Integer Implements IControlloCampo.TopC
        Get
            Return Top
        End Get
        Set(value As Integer)
            Top = value
        End Set
    End Property

    Public Property LeftC As Integer Implements IControlloCampo.LeftC
        Get
            Return Left
        End Get
        Set(value As Integer)
            Left = value
        End Set
    End Property

    Public Property AnchorC As AnchorStyles Implements IControlloCampo.AnchorC
        Get
            Return Anchor
        End Get
        Set(value As AnchorStyles)
            Anchor = value
        End Set
    End Property

    Public Property Margini As Padding Implements IControlloCampo.Margini
        Get
            Return Margin
        End Get
        Set(value As Padding)
            Margin = value
        End Set
    End Property

    Public Property DockC As Windows.Forms.DockStyle Implements IControlloCampo.DockC
        Get
            Return Dock
        End Get
        Set(value As Windows.Forms.DockStyle)
            Dock = value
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

    ''' <summary>
    ''' Read once, when the instance is created.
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
    Private _Dettaglio As IDettaglio = Nothing
    Public Property Dettaglio As IDettaglio Implements IControlloCampo.Dettaglio
        Get
            Return _Dettaglio
        End Get
        Set(value As IDettaglio)
            _Dettaglio = value
        End Set
    End Property
    ''' <summary>
    ''' Sets both the editor and the control background. Editabile later compares the control's
    ''' BackColor with NT.ColoreSfondoCampo, so a colour set here decides whether disabling
    ''' recolours.
    ''' </summary>
    Public Property ColoreSfondoCampo As Color Implements IControlloCampo.ColoreSfondoCampo
        Get
            Return TextEdit1.BackColor
        End Get
        Set(value As Color)
            TextEdit1.BackColor = value
            BackColor = value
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
    ''' <summary>
    ''' True makes TextEdit1_SelectedIndexChanged do nothing. The Campo setter sets it while loading
    ''' items, and the ValoreCampo setter sets it for the length of a write. It can also be set from
    ''' outside.
    ''' </summary>
    Private _Bloccato As Boolean = False
    Public Property Bloccato As Boolean Implements IControlloCampo.Bloccato
        Get
            Return _Bloccato
        End Get
        Set(value As Boolean)
            _Bloccato = value
        End Set
    End Property
    Public Event CambioValore As IControlloCampo.CambioValoreEventHandler Implements IControlloCampo.CambioValore
    ''' <summary>
    ''' Etichetta reads this only when the label text is assigned, so it must be set first for the
    ''' asterisk to appear.
    ''' </summary>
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
    ''' The getter ignores BloccoMODATT and returns the last stored value. For example, if
    ''' listavalori holds Valore "X" whose Descrizione is the NT.TRD result for "X", then setting
    ''' "X" shows that description and stores "X".
    ''' </summary>
    Public Property ValoreCampo(ByVal BloccoMODATT As Boolean) As Object Implements IControlloCampo.ValoreCampo
        Get
            Return _ValoreCampo
        End Get
        Set(value As Object)
            ' While the text is written, _Bloccato holds BloccoMODATT, so with True the
            ' SelectedIndexChanged handler neither updates Campo nor raises CambioValore. Both
            ' exits put back what _Bloccato held before.
            Dim bBloccatoPrecedente As Boolean = _Bloccato
            _Bloccato = BloccoMODATT
            For Each cvalore As CDati.CValoriElenco In listavalori
                If cvalore.Valore = value Then
                    TextEdit1.Text = cvalore.Descrizione
                    _ValoreCampo = cvalore.Valore
                    _Bloccato = bBloccatoPrecedente
                    Exit Property
                End If
            Next
            '/se non trova valori corrispondenti
            TextEdit1.Text = value
            _ValoreCampo = value
            _Bloccato = bBloccatoPrecedente
        End Set
    End Property

    ''' <summary>
    ''' Disabling changes the colours only while BackColor equals NT.ColoreSfondoCampo, so a custom
    ''' background is kept. Enabling again does not restore the earlier colour.
    ''' </summary>
    Public Property Editabile As Boolean Implements IControlloCampo.Editabile
        Get
            Return TextEdit1.Enabled
        End Get
        Set(value As Boolean)
            TextEdit1.Enabled = value
            If value = False And BackColor = NT.ColoreSfondoCampo Then
                TextEdit1.BackColor = NT.ColoreDisattivatoCampo
                BackColor = NT.ColoreDisattivatoCampo
            End If
        End Set
    End Property
    Private _Campo As New CDati.CCampoControllo

    Public Property Campo As CDati.CCampoControllo Implements IControlloCampo.Campo
        Get
            Return _Campo
        End Get
        Set(value As CDati.CCampoControllo)
            _Campo = value
            ' Without this flag, adding items could reach the SelectedIndexChanged handler and
            ' write into the Campo that was just assigned.
            _Bloccato = True
            ' The query runs again on every assignment of Campo, so the choices reflect the table
            ' at that moment.
            Dim dt As DataTable = NT.Sistema.Tabella("SELECT allocatorname FROM so_allocators WHERE eli=0 ORDER BY allocatorname")
            TextEdit1.Properties.Items.Clear()
            listavalori.Clear()
            For Each dr As DataRow In dt.Rows
                ' Valore keeps the raw name, and Descrizione holds what NT.TRD returns for it. The
                ' descriptions are the text matched against the editor in both directions.
                Dim CValo As New CDati.CValoriElenco With {.Valore = dr("allocatorname"), .Descrizione = NT.TRD(dr("allocatorname"))}
                ' Items and listavalori are filled in step and must stay aligned. Each assignment
                ' of Campo clears both lists before the rows are added again.
                TextEdit1.Properties.Items.Add(CValo)
                listavalori.Add(CValo)
            Next
            ' Resets the flag to False rather than to its earlier value. The ValoreCampo setter
            ' instead restores what the flag held before.
            _Bloccato = False
            NT.StileControlloCampoMobile(TextEdit1, LabelControl1, _Campo, Me)
        End Set
    End Property

    Private _ElencoCampi As Dictionary(Of String, CDati.CCampoControllo) = New Dictionary(Of String, CDati.CCampoControllo)
    Public Property ElencoCampi As Dictionary(Of String, CDati.CCampoControllo) Implements IControlloCampo.ElencoCampi
        Get
            Return _ElencoCampi
        End Get
        Set(value As Dictionary(Of String, CDati.CCampoControllo))
            _ElencoCampi = value
        End Set
    End Property
    ''' <summary>
    ''' The lookup table behind both directions of conversion. It stays parallel to
    ''' TextEdit1.Properties.Items.
    ''' </summary>
    Dim listavalori As New List(Of CDati.CValoriElenco)
#End Region

    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()
        ' Runs after InitializeComponent, because TextEdit1 and LabelControl1 exist only once that
        ' call has created them.
        NT.InizializzaControlloCampo(TextEdit1, LabelControl1, Me)
        ' Add any initialization after the InitializeComponent() call.
    End Sub

    ''' <summary>
    ''' The stored text includes any asterisk. For example, "Nome" with Obbligatorio True becomes
    ''' "Nome*", and the getter returns "Nome*".
    ''' </summary>
    Private _Etichetta As String = ""
    Public Property Etichetta As String Implements IControlloCampo.Etichetta
        Get
            Return _Etichetta
        End Get
        Set(value As String)
            _Etichetta = value
            If _Obbligatorio = True Then
                _Etichetta &= "*"
            End If
            LabelControl1.Text = _Etichetta
            ' A blank or all-space label hides LabelControl1. This setter never shows it again,
            ' even if a later label is non-blank.
            If Trim(_Etichetta) = "" Then
                LabelControl1.Visible = False
            End If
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

    Private Sub CTesto_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        NT.RidimensionaCampo(TextEdit1, LabelControl1, Me)
    End Sub

    Private Sub TextEdit1_GotFocus(sender As Object, e As EventArgs) Handles TextEdit1.GotFocus
        NT.FocusCampo(Me, TextEdit1, _ContenitoreScroll)
    End Sub

    ''' <summary>
    ''' Clicking the label moves focus to the editor, but only while the editor is visible.
    ''' </summary>
    Private Sub LabelControl1_Click(sender As Object, e As EventArgs) Handles LabelControl1.Click
        If TextEdit1.Visible = True Then
            TextEdit1.Focus()
        End If
    End Sub

    ''' <summary>
    ''' On leaving the editor, the control's own background takes the editor's appearance BackColor,
    ''' which keeps the border area matching the editor.
    ''' </summary>
    Private Sub TextEdit1_Leave(sender As Object, e As EventArgs) Handles TextEdit1.Leave
        BackColor = TextEdit1.Properties.Appearance.BackColor
    End Sub

    ''' <summary>
    ''' The first entry whose Descrizione equals the editor text wins, so duplicate descriptions
    ''' resolve to the earlier row. For example, choosing the description of "X" stores "X" in
    ''' _ValoreCampo and writes it into Campo.
    ''' </summary>
    Private Sub TextEdit1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles TextEdit1.SelectedIndexChanged
        If _Bloccato = False Then
            For Each cvalore As CDati.CValoriElenco In listavalori
                If cvalore.Descrizione = TextEdit1.Text Then
                    _ValoreCampo = cvalore.Valore
                    Campo.ValoreCampo(False) = _ValoreCampo
                    RaiseEvent CambioValore(Campo)
                    Exit Sub
                End If
            Next
            'Se non trova corrispondenza con la descrizione lo ceca nel valore
            _ValoreCampo = TextEdit1.Text
            Campo.ValoreCampo(False) = _ValoreCampo
            RaiseEvent CambioValore(Campo)
        End If
    End Sub

End Class
