' Shows one field of a record as a labelled image combo box whose entries come from a list fetched
' from the database, each entry a coloured square with translated text. Assigning Campo styles the
' control, binds the main form's shared image list and calls CaricaElenco to rebuild the entries.
' The editor's second button opens FEditorElenco; after a save, the entries are reloaded and grids
' on other open tabs that show the same list are refreshed. A user's selection flows out through
' EditValueChanged, which copies the chosen item's value into Campo and raises CambioValore, while
' SelectedIndexChanged reports confirmation to the Dettaglio. Writes from ValoreCampo can set
' _Bloccato for their duration so that neither handler acts.
Imports System.Drawing.Drawing2D
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraEditors.Controls
Friend Class CElencoStati
    Implements IControlloCampo

    Public Property PaginaTab As DevExpress.XtraTab.XtraTabPage Implements IControlloCampo.PaginaTab

    ''' <summary>
    ''' Hands the control to MMain.NT.TabCampo before focusing the editor, so whatever the helper
    ''' does with the tab page happens first.
    ''' </summary>
    Public Sub ImpostaFocus() Implements IControlloCampo.ImpostaFocus
        MMain.NT.TabCampo(Me)
        TextEdit1.Focus()
    End Sub

    Private _ContenitoreScroll As DevExpress.XtraEditors.XtraScrollableControl = Nothing
    Public Property ContenitoreScroll As DevExpress.XtraEditors.XtraScrollableControl Implements IControlloCampo.ContenitoreScroll
        Get
            Return _ContenitoreScroll
        End Get
        Set(ByVal value As DevExpress.XtraEditors.XtraScrollableControl)
            _ContenitoreScroll = value
        End Set
    End Property
    Public Event CampoLasciato As IControlloCampo.CampoLasciatoEventHandler Implements IControlloCampo.CampoLasciato
    Public Property Visualizzabile As Boolean Implements IControlloCampo.Visualizzabile
        Get
            Return TextEdit1.Visible
        End Get
        Set(value As Boolean)
            ' Only hiding is acted on: assigning False restyles the editor and label as not
            ' viewable, assigning True changes nothing, and the getter reads the editor's own
            ' Visible flag.
            If Not value Then
                MMain.NT.StileControlloCampoNONVisualizzabile(TextEdit1, LabelControl1, Me)
            End If
        End Set
    End Property

    Dim _Cella As CCella = Nothing

    ''' <summary>
    ''' Draws a solid single-colour border around the client area on every repaint; a new
    ''' ColoreBordo appears only at the next repaint, because its setter does not invalidate the
    ''' control.
    ''' </summary>
    Private Sub BordoControllo_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        ControlPaint.DrawBorder(e.Graphics, DisplayRectangle, _ColoreBordo, ButtonBorderStyle.Solid)
    End Sub

    ''' <summary>
    ''' HeightC through DockC, and VisibleC further down, only forward to the control's own layout
    ''' properties so callers can place it through IControlloCampo.
    ''' </summary>
    Public Property HeightC As Integer Implements IControlloCampo.HeightC
        Get
            Return Height
        End Get
        Set(ByVal value As Integer)
            Height = value
        End Set
    End Property

    Public Property WidthC As Integer Implements IControlloCampo.WidthC
        Get
            Return Width
        End Get
        Set(ByVal value As Integer)
            Width = value
        End Set
    End Property

    Public Property TopC As Integer Implements IControlloCampo.TopC
        Get
            Return Top
        End Get
        Set(ByVal value As Integer)
            Top = value
        End Set
    End Property

    Public Property LeftC As Integer Implements IControlloCampo.LeftC
        Get
            Return Left
        End Get
        Set(ByVal value As Integer)
            Left = value
        End Set
    End Property

    Public Property AnchorC As System.Windows.Forms.AnchorStyles Implements IControlloCampo.AnchorC
        Get
            Return Anchor
        End Get
        Set(ByVal value As System.Windows.Forms.AnchorStyles)
            Anchor = value
        End Set
    End Property

    Public Property Margini As System.Windows.Forms.Padding Implements IControlloCampo.Margini
        Get
            Return Margin
        End Get
        Set(ByVal value As System.Windows.Forms.Padding)
            Margin = value
        End Set
    End Property

    Public Property DockC As System.Windows.Forms.DockStyle Implements IControlloCampo.DockC
        Get
            Return Dock
        End Get
        Set(ByVal value As System.Windows.Forms.DockStyle)
            Dock = value
        End Set
    End Property

    Public Property Cella As CCella Implements IControlloCampo.Cella
        Get
            Return _Cella
        End Get
        Set(value As CCella)
            _Cella = value
        End Set
    End Property

    ''' <summary>
    ''' Defaults to -1 and is only stored and returned here.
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
        Get
            Return TextEdit1.ForeColor
        End Get
        Set(ByVal Value As Color)
            TextEdit1.ForeColor = Value
        End Set
    End Property

    Public Property ColoreEtichetta As Color Implements IControlloCampo.ColoreEtichetta
        Get
            Return LabelControl1.ForeColor
        End Get
        Set(ByVal Value As Color)
            LabelControl1.ForeColor = Value
        End Set
    End Property

    ''' <summary>
    ''' Taken from the shared default when the control is built; each instance can then override it
    ''' through ColoreBordo.
    ''' </summary>
    Dim _ColoreBordo As Color = MMain.NT.ColoreBordoControllo
    Public Property ColoreBordo As Color Implements IControlloCampo.ColoreBordo
        Get
            Return _ColoreBordo
        End Get
        Set(ByVal Value As Color)
            _ColoreBordo = Value
        End Set
    End Property

    Public Property FontEtichetta As Font Implements IControlloCampo.FontEtichetta
        Get
            Return LabelControl1.Font
        End Get
        Set(ByVal Value As Font)
            LabelControl1.Font = Value
        End Set
    End Property

    Public Property FontCampo As Font Implements IControlloCampo.FontCampo
        Get
            Return TextEdit1.Font
        End Get
        Set(ByVal Value As Font)
            TextEdit1.Font = Value
        End Set
    End Property

    Dim _Dettaglio As IDettaglio = Nothing
    Public Property Dettaglio() As IDettaglio Implements IControlloCampo.Dettaglio
        Get
            Return _Dettaglio
        End Get
        Set(ByVal value As IDettaglio)
            _Dettaglio = value
        End Set
    End Property

    Public Property ColoreSfondoCampo As Color Implements IControlloCampo.ColoreSfondoCampo
        Get
            Return TextEdit1.BackColor
        End Get
        Set(value As Color)
            ' Paints both the editor and the surrounding control; Editabile compares against this
            ' colour, and the Leave handler restores the control's background from the editor.
            TextEdit1.BackColor = value
            BackColor = value
        End Set
    End Property

    Dim _Chiave As String = ""
    Public Property Chiave As String Implements IControlloCampo.Chiave
        Get
            Return _Chiave
        End Get
        Set(value As String)
            _Chiave = value
        End Set
    End Property

    ''' <summary>
    ''' _Bloccato is shared state: Bloccato sets it lastingly, while ValoreCampo overrides it only
    ''' during its own write, and both change handlers do nothing while it is True.
    ''' </summary>
    Dim _Bloccato As Boolean = False
    Public Property Bloccato As Boolean Implements IControlloCampo.Bloccato
        Get
            Return _Bloccato
        End Get
        Set(value As Boolean)
            _Bloccato = value
        End Set
    End Property
    Public Event CambioValore As IControlloCampo.CambioValoreEventHandler Implements IControlloCampo.CambioValore

    Dim _Obbligatorio As Boolean = False
    Public Property Obbligatorio As Boolean Implements IControlloCampo.Obbligatorio
        Get
            Return _Obbligatorio
        End Get
        Set(value As Boolean)
            _Obbligatorio = value
        End Set
    End Property

    ''' <summary>
    ''' Holds the last value set from code or picked by the user, which is the selected item's Value
    ''' string, or Nothing when no item is selected.
    ''' </summary>
    Dim _ValoreCampo As Object
    Public Property ValoreCampo(BloccoMODATT As Boolean) As Object Implements IControlloCampo.ValoreCampo
        Get
            Return _ValoreCampo
        End Get
        Set(value)
            ' BloccoMODATT is held in _Bloccato only while the text is set, so the
            ' EditValueChanged and SelectedIndexChanged handlers can be kept from firing back.
            ' Afterwards _Bloccato goes back to what Bloccato held before.
            Dim bBloccatoPrecedente As Boolean = _Bloccato
            _Bloccato = BloccoMODATT
            _ValoreCampo = value
            ' When _Bloccato is True here, the change events that this text assignment raises
            ' leave _ValoreCampo and Campo untouched.
            TextEdit1.Text = _ValoreCampo
            _Bloccato = bBloccatoPrecedente
        End Set
    End Property

    ''' <summary>
    ''' Acts only on unblocked changes: it reads the selected item's Value, writes it back into
    ''' Campo without blocking, and raises CambioValore with Campo. For example, picking the entry
    ''' whose Value is "A" sets both _ValoreCampo and Campo's value to "A".
    ''' </summary>
    Private Sub TextEdit1_EditValueChanged(sender As Object, e As EventArgs) Handles TextEdit1.EditValueChanged
        If Not _Bloccato Then
            _ValoreCampo = If(TextEdit1.SelectedItem Is Nothing, Nothing, TextEdit1.SelectedItem.value)
            Me.Campo.ValoreCampo(False) = _ValoreCampo
            RaiseEvent CambioValore(Me.Campo)
        End If
    End Sub

    Public Property Editabile As Boolean Implements IControlloCampo.Editabile
        Get
            Return TextEdit1.Enabled
        End Get
        Set(value As Boolean)
            TextEdit1.Enabled = value
            ' Disabling swaps to the disabled colour only while the background still equals the
            ' standard field background, so a custom ColoreSfondoCampo is kept; enabling again
            ' does not restore the colour.
            If Not value And BackColor = MMain.NT.ColoreSfondoCampo Then
                TextEdit1.BackColor = MMain.NT.ColoreDisattivatoCampo
                BackColor = MMain.NT.ColoreDisattivatoCampo
            End If
        End Set
    End Property

    ''' <summary>
    ''' Rebuilds the combo entries from scratch. If anything throws, it returns False with code E317
    ''' and the exception text in errore; errore is reset first, so an earlier failure does not
    ''' carry over.
    ''' </summary>
    Public Function CaricaElenco(ByRef errore As CPocketSell.CErrore) As Boolean
        Dim Elenco As List(Of Dictionary(Of String, Object))
        Dim Immagine As String
        Dim Trovato As Boolean
        errore.Reset()
        Try
            Trovato = False
            ' Removes from the main form's shared image list every image whose key is
            ' table|field|description of a current entry. The inner For Each stops as soon as one
            ' image is removed, because the key collection has changed, and the Do While scans
            ' again until a pass removes nothing, which also clears repeated keys.
            For Each Elemento As ImageComboBoxItem In TextEdit1.Properties.Items
                Trovato = True
                Do While Trovato
                    Trovato = False
                    For Each NomeImmagine As String In MMain.FM.ElencoImmagini.Images.Keys
                        If NomeImmagine = _Campo.NomeTabella & "|" & _Campo.NomeCampo & "|" & Elemento.Description Then
                            MMain.FM.ElencoImmagini.Images.RemoveByName(NomeImmagine)
                            Trovato = True
                            Exit For
                        End If
                    Next
                Loop
            Next
            ' Without a glist parameter the editor is left empty and the call still returns True.
            TextEdit1.Properties.Items.Clear()
            If _Campo.Parametri.ContainsKey("glist") Then
                Elenco = MMain.DB.RecuperaElenco(_Campo.Parametri("glist"), MMain.NT.Sistema, errore)
                For Each Elemento In Elenco
                    ' The image key combines the table and field names with the raw entry value,
                    ' so fields with different table or field names keep separate squares for the
                    ' same value.
                    Immagine = _Campo.NomeTabella & "|" & _Campo.NomeCampo & "|" & Elemento("v").ToString
                    'Ora assegnmo l'indice della immagine
                    Dim PosIEM As Integer = -1
                    ' Finds the key's position in the image list. A later match overwrites an
                    ' earlier one, and after the loop Posizione equals the image count: with five
                    ' keys and a match at 2, PosIEM is 2; with no match, PosIEM stays -1 and
                    ' Posizione is 5.
                    Dim Posizione As Integer = 0
                    For Each NomeImm As String In MMain.FM.ElencoImmagini.Images.Keys
                        If NomeImm = Immagine Then
                            PosIEM = Posizione
                        End If
                        Posizione = Posizione + 1
                    Next
                    Dim NI As New ImageComboBoxItem
                    ' The displayed text is the translated value, while Value keeps the raw one,
                    ' which EditValueChanged passes on.
                    NI.Description = MMain.NT.TRD(Elemento("v").ToString)
                    Dim Colore As Color = MMain.NT.COLORE(Elemento("c"))
                    ' When there is no image yet, paints a 16x16 square starting at (1,1), leaving
                    ' the top row and left column unpainted, and appends it under the key; its
                    ' index is Posizione because the new image goes to the end, 5 in the example
                    ' above.
                    If PosIEM = -1 Then
                        Dim Immage As New Drawing.Bitmap(16, 16)
                        Using g As Graphics = Graphics.FromImage(Immage)
                        Using nb As SolidBrush = New SolidBrush(Colore)
                            g.FillRectangle(nb, 1, 1, 16, 16)
                        End Using
                        End Using
                        MMain.FM.ElencoImmagini.AddImage(Immage, Immagine)
                        NI.ImageIndex = Posizione
                    Else
                        NI.ImageIndex = PosIEM
                    End If
                    NI.Value = Elemento("v").ToString
                    TextEdit1.Properties.Items.Add(NI)
                Next
            End If
        Catch ex As Exception
            errore.CodiceErrore = "E317"
            errore.MessaggioErrore = ex.Message
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Starts as an empty CCampoControllo, so members that read _Campo before Campo is assigned do
    ''' not meet Nothing.
    ''' </summary>
    Dim _Campo As New CDati.CCampoControllo
    Public Property Campo As CDati.CCampoControllo Implements IControlloCampo.Campo
        Get
            Return _Campo
        End Get
        Set(ByVal value As CDati.CCampoControllo)
            ' Order matters: styling and the image lists are set up before CaricaElenco fills the
            ' entries, and on a load error the message is shown and the property exits, which also
            ' skips the button step below.
            _Campo = value
            MMain.NT.StileControlloCampoMobile(TextEdit1, LabelControl1, _Campo, Me)
            TextEdit1.Properties.LargeImages = MMain.FM.ElencoImmagini
            TextEdit1.Properties.SmallImages = MMain.FM.ElencoImmagini
            If Not CaricaElenco(MMain.Errore) Then
                MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                Exit Property
            End If
            ' Hides the editor's second button, the one ButtonPressed treats as clearing, when the
            ' field's Editabile value does not pass NPER.
            If Not MMain.NT.NPER(_Campo.Editabile) Then
                'Elimino i bottoni
                TextEdit1.Properties.Buttons(1).Visible = False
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

    ''' <summary>
    ''' InitializeComponent comes first because it creates TextEdit1 and LabelControl1, which the
    ''' shared initialiser then styles.
    ''' </summary>
    Sub New()
        ' Chiamata richiesta da Progettazione Windows Form.
        InitializeComponent()
        ' Aggiungere le eventuali istruzioni di inizializzazione dopo la chiamata a InitializeComponent().
        MMain.NT.InizializzaControlloCampo(TextEdit1, LabelControl1, Me)
    End Sub

    Dim _Etichetta As String = ""
    Public Property Etichetta As String Implements IControlloCampo.Etichetta
        Get
            Return _Etichetta
        End Get
        Set(ByVal value As String)
            ' The asterisk depends on Obbligatorio at the moment of assignment, so Obbligatorio
            ' has to be set first, and the getter then returns the text with the asterisk: "Stato"
            ' with Obbligatorio True reads back as "Stato*". A blank label hides LabelControl1,
            ' and a later non-blank one does not show it again.
            _Etichetta = value
            If _Obbligatorio Then
                _Etichetta += "*"
            End If
            LabelControl1.Text = _Etichetta
            If Trim(_Etichetta) = "" Then
                LabelControl1.Visible = False
            End If
        End Set
    End Property

    Public Property VisibleC As Boolean Implements IControlloCampo.VisibleC
        Get
            Return Visible
        End Get
        Set(ByVal value As Boolean)
            Visible = value
        End Set
    End Property

    ''' <summary>
    ''' Lays out the editor and label again whenever the control changes size.
    ''' </summary>
    Private Sub CTesto_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        MMain.NT.RidimensionaCampo(TextEdit1, LabelControl1, Me)
    End Sub
    Private Sub TextEdit1_GotFocus(sender As Object, e As EventArgs) Handles TextEdit1.GotFocus
        ' Passes the scroll container along with the field; it is Nothing until ContenitoreScroll
        ' is assigned.
        MMain.NT.FocusCampo(Me, TextEdit1, _ContenitoreScroll)
    End Sub
    Private Sub TextEdit1_Leave(sender As Object, e As EventArgs) Handles TextEdit1.Leave
        ' On leaving, the control's background goes back to the editor's appearance colour.
        BackColor = TextEdit1.Properties.Appearance.BackColor
    End Sub
    ''' <summary>
    ''' Clicking the label moves focus to the editor, but only while the editor is visible.
    ''' </summary>
    Private Sub LabelControl1_Click(sender As Object, e As EventArgs) Handles LabelControl1.Click
        If TextEdit1.Visible Then
            TextEdit1.Focus()
        End If
    End Sub

    Private Sub TextEdit1_ButtonPressed(sender As Object, e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) Handles TextEdit1.ButtonPressed
        ' Button 1 empties the text. Button 2 opens FEditorElenco for this field; after a save the
        ' entries are reloaded, and the previous text is put back only when an entry with that
        ' same description still exists.
        If e.Button.Index = 1 Then
            TextEdit1.Text = ""
        End If
        If e.Button.Index = 2 Then
            'Apertura elenco colori
            Using F As New FEditorElenco
            F.Campo = _Campo
            F.ShowDialog()
            If F.ElencoSalvato Then
                ' The text is captured before CaricaElenco clears the items.
                Dim Valore As String = TextEdit1.Text
                Dim Trovato As Boolean = False
                If Not CaricaElenco(MMain.Errore) Then
                    MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                    Exit Sub
                End If
                For Each Elemento As ImageComboBoxItem In TextEdit1.Properties.Items
                    If Elemento.Description = Valore Then
                        Trovato = True
                        Exit For
                    End If
                Next
                If Trovato Then
                    TextEdit1.Text = Valore
                End If
                ' Walks every tab page of the main form. For each page whose first control is a
                ' CAnagrafica bound to the same list identifier as this field's glist parameter,
                ' it runs the TabellaDB setter again with its own value and refreshes the grid
                ' data, so the edited list shows there as well.
                For Each T As DevExpress.XtraTab.XtraTabPage In MMain.FM.ContenitoreTAB.TabPages
                    If T.Controls.Count > 0 AndAlso TypeOf CType(T, DevExpress.XtraTab.XtraTabPage).Controls(0) Is IPagina Then
                        Dim P As IPagina = CType(CType(T, DevExpress.XtraTab.XtraTabPage).Controls(0), IPagina)
                        If TypeOf P Is CAnagrafica AndAlso CType(P, CAnagrafica).CTabella1.GGUIDListaColori = _Campo.Parametri("glist") Then
                            CType(P, CAnagrafica).CTabella1.TabellaDB = CType(P, CAnagrafica).CTabella1.TabellaDB
                            CType(P, CAnagrafica).CTabella1.VistaGriglia.RefreshData()
                        End If
                    End If
                Next
            End If
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Confirms the field through the shared helper when the selection changes; blocked writes from
    ''' ValoreCampo skip this.
    ''' </summary>
    Private Sub TextEdit1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles TextEdit1.SelectedIndexChanged
        If Not _Bloccato Then
            MMain.NT.CampoConfermato(_Dettaglio, Campo, True)
        End If
    End Sub
End Class
