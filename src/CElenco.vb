' Implements a form field that lets the user pick one value from a list loaded from the database,
' shown through a DevExpress combo editor (TextEdit1) with a caption label (LabelControl1).
' Assigning Campo loads the list named by the "glist" parameter into listavalori and into the
' editor items, pairing each stored value with its translated description. The shared _Bloccato
' flag silences the change handlers while values are loaded or set from code. User edits map the
' shown description back to its stored value and report it through CambioValore or
' NT.CampoConfermato. A button opens a list editor and, after a save, reloads the list and
' refreshes open pages that use the same list.
Partial Friend Class CElenco
    Implements IControlloCampo

    Private _PaginaTab As DevExpress.XtraTab.XtraTabPage = Nothing
    Public Property PaginaTab() As DevExpress.XtraTab.XtraTabPage Implements IControlloCampo.PaginaTab
        Get
            Return _PaginaTab
        End Get
        Set(ByVal value As DevExpress.XtraTab.XtraTabPage)
            _PaginaTab = value
        End Set
    End Property

    ''' <summary>
    ''' NT.TabCampo is called with this control before TextEdit1 gets focus.
    ''' </summary>
    Public Sub ImpostaFocus() Implements IControlloCampo.ImpostaFocus
        NT.TabCampo(Me)
        TextEdit1.Focus()
    End Sub

    Private _ContenitoreScroll As DevExpress.XtraEditors.XtraScrollableControl = Nothing
    Public Property ContenitoreScroll() As DevExpress.XtraEditors.XtraScrollableControl Implements IControlloCampo.ContenitoreScroll
        Get
            Return _ContenitoreScroll
        End Get
        Set(ByVal value As DevExpress.XtraEditors.XtraScrollableControl)
            _ContenitoreScroll = value
        End Set
    End Property

    Public Event CampoLasciato As IControlloCampo.CampoLasciatoEventHandler Implements IControlloCampo.CampoLasciato

    ''' <summary>
    ''' Only False has an effect: it hands the editor, label and control to the shared non-visible
    ''' style, and setting True does nothing.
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
    ''' Draws the border on every paint in the colour held by _ColoreBordo, so a new ColoreBordo
    ''' shows from the next repaint.
    ''' </summary>
    Private Sub BordoControllo_Paint(sender As Object, e As PaintEventArgs) Handles Me.Paint
        ControlPaint.DrawBorder(e.Graphics, Me.DisplayRectangle, _ColoreBordo, ButtonBorderStyle.Solid)
    End Sub

    Public Property HeightC As Integer Implements IControlloCampo.HeightC
        Get
            Return Height
        End Get
        Set(value As Integer)
            Me.Height = value
        End Set
    End Property

    Public Property WidthC As Integer Implements IControlloCampo.WidthC
        Get
            Return Width
        End Get
        Set(value As Integer)
            Me.Width = value
        End Set
    End Property

    Public Property TopC As Integer Implements IControlloCampo.TopC
        Get
            Return Top
        End Get
        Set(value As Integer)
            Me.Top = value
        End Set
    End Property

    Public Property LeftC As Integer Implements IControlloCampo.LeftC
        Get
            Return Left
        End Get
        Set(value As Integer)
            Me.Left = value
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

    Public Property DockC As DockStyle Implements IControlloCampo.DockC
        Get
            Return Dock
        End Get
        Set(value As DockStyle)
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
    Public Property AltezzaControllo() As Integer Implements IControlloCampo.AltezzaControllo
        Get
            Return _AltezzaControllo
        End Get
        Set(ByVal value As Integer)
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
    ''' Sets both the editor and the control background, so the area around the editor matches the
    ''' field colour.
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
        Set(ByVal value As String)
            _Chiave = value
        End Set
    End Property

    Private _Bloccato As Boolean = False
    Public Property Bloccato As Boolean Implements IControlloCampo.Bloccato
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

    Private _ValoreCampo As Object = Nothing
    ''' <summary>
    ''' BloccoMODATT becomes _Bloccato while the text is set and the earlier value is restored on
    ''' both exits, so True keeps the TextChanged and SelectedIndexChanged handlers from reporting a
    ''' change made by code.
    ''' </summary>
    Public Property ValoreCampo(ByVal BloccoMODATT As Boolean) As Object Implements IControlloCampo.ValoreCampo
        Get
            Return _ValoreCampo
        End Get
        Set(ByVal value As Object)
            Dim bBloccatoPrecedente As Boolean = _Bloccato
            _Bloccato = BloccoMODATT
            ' When value equals a loaded Valore, the editor shows that entry's description;
            ' otherwise the value is stored but the shown text stays as it was.
            For Each Elem As CDati.CValoriElenco In listavalori
                If Elem.Valore = value Then
                    TextEdit1.Text = Elem.Descrizione
                    _ValoreCampo = Elem.Valore
                    _Bloccato = bBloccatoPrecedente
                    Exit Property
                End If
            Next
            _ValoreCampo = value
            _Bloccato = bBloccatoPrecedente
        End Set
    End Property

    ''' <summary>
    ''' A disabled field is recoloured only when its background still has the default field colour,
    ''' so a colour set through ColoreSfondoCampo is kept.
    ''' </summary>
    Public Property Editabile As Boolean Implements IControlloCampo.Editabile
        Get
            Return TextEdit1.Enabled
        End Get
        Set(ByVal value As Boolean)
            TextEdit1.Enabled = value
            If Not value And BackColor = NT.ColoreSfondoCampo Then
                TextEdit1.BackColor = NT.ColoreDisattivatoCampo
                BackColor = NT.ColoreDisattivatoCampo
            End If
        End Set
    End Property

    ''' <summary>
    ''' listavalori holds the same CValoriElenco objects added to the editor items, so descriptions
    ''' and stored values for both come from one source.
    ''' </summary>
    Private _Campo As New CDati.CCampoControllo
    Private listavalori As New List(Of CDati.CValoriElenco)
    Public Property Campo() As CDati.CCampoControllo Implements IControlloCampo.Campo
        Get
            Return _Campo
        End Get
        Set(ByVal value As CDati.CCampoControllo)
            _Campo = value
            ' Without a "glist" parameter there is no list to load: the editor and its first two
            ' buttons are disabled and a translated error text is shown instead of a value.
            If Not _Campo.Parametri.ContainsKey("glist") Then
                TextEdit1.Enabled = False
                TextEdit1.Properties.Buttons(0).Enabled = False
                TextEdit1.Properties.Buttons(1).Enabled = False
                TextEdit1.Text = NT.TR("ERRORKEYLIST")
            Else
                listavalori.Clear()
                ' Blocked while the items are added so the loading does not raise change events;
                ' released after the loop.
                _Bloccato = True
                Dim elenco As List(Of Dictionary(Of String, Object)) = DB.RecuperaElenco(_Campo.Parametri("glist"), NT.Sistema, Errore)
                For Each Riga As Dictionary(Of String, Object) In elenco
                    ' Each row's "v" is the stored value and its NT.TRD translation is the text
                    ' the user sees and picks from.
                    listavalori.Add(New CDati.CValoriElenco With {
                                    .Valore = Riga("v").ToString,
                                    .Descrizione = NT.TRD(Riga("v").ToString)
                                    })
                    TextEdit1.Properties.Items.Add(listavalori(listavalori.Count - 1))
                Next
                _Bloccato = False
            End If
            NT.StileControlloCampoMobile(TextEdit1, LabelControl1, _Campo, Me)
            ' When the field is not editable, button 1, the one that clears the text, is hidden.
            If Not NT.NPER(_Campo.Editabile) Then
                TextEdit1.Properties.Buttons(1).Visible = False
            End If
        End Set
    End Property

    Private _ElencoCampi As Dictionary(Of String, CDati.CCampoControllo) = New Dictionary(Of String, CDati.CCampoControllo)
    Public Property ElencoCampi() As Dictionary(Of String, CDati.CCampoControllo) Implements IControlloCampo.ElencoCampi
        Get
            Return _ElencoCampi
        End Get
        Set(ByVal value As Dictionary(Of String, CDati.CCampoControllo))
            _ElencoCampi = value
        End Set
    End Property

    ''' <summary>
    ''' InitializeComponent must run first, since NT.InizializzaControlloCampo works on TextEdit1
    ''' and LabelControl1, which it creates.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        NT.InizializzaControlloCampo(TextEdit1, LabelControl1, Me)
    End Sub

    Private _Etichetta As String = ""
    Public Property Etichetta As String Implements IControlloCampo.Etichetta
        Get
            Return _Etichetta
        End Get
        Set(value As String)
            _Etichetta = value
            ' The asterisk depends on Obbligatorio at the moment the caption is set, so
            ' Obbligatorio has to be set before Etichetta.
            If _Obbligatorio = True Then _Etichetta = _Etichetta & "*"
            LabelControl1.Text = _Etichetta
            ' A blank caption hides the label; a later non-blank caption does not make it visible
            ' again.
            If Trim(_Etichetta) = "" Then LabelControl1.Visible = False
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
        ' Passes the scroll container so NT.FocusCampo can work with the area that holds this
        ' field.
        NT.FocusCampo(Me, TextEdit1, _ContenitoreScroll)
    End Sub

    Private Sub LabelControl1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LabelControl1.Click
        If TextEdit1.Visible = True Then
            TextEdit1.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Copies the editor's appearance background back onto the control when focus leaves.
    ''' </summary>
    Private Sub TextEdit1_Leave(sender As Object, e As EventArgs) Handles TextEdit1.Leave
        Me.BackColor = TextEdit1.Properties.Appearance.BackColor
    End Sub

    ''' <summary>
    ''' Picking an entry finds the entry whose description matches the shown text and stores its
    ''' Valore; text that matches no entry is stored as typed. The field is then confirmed through
    ''' NT.CampoConfermato with the detail.
    ''' </summary>
    Private Sub TextEdit1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextEdit1.SelectedIndexChanged
        ' Skips changes made while values are loaded or set from code.
        If _Bloccato Then Exit Sub
        For Each Elem As CDati.CValoriElenco In listavalori
            If Elem.Descrizione = TextEdit1.Text Then
                _ValoreCampo = Elem.Valore
                Campo(False) = _ValoreCampo
                NT.CampoConfermato(_Dettaglio, Campo, True)
                Exit Sub
            End If
        Next
        _ValoreCampo = TextEdit1.Text
        Campo(False) = _ValoreCampo
        NT.CampoConfermato(_Dettaglio, Campo, True)
        Return
    End Sub

    ''' <summary>
    ''' Same mapping as the selection handler, but reports through the CambioValore event instead of
    ''' confirming. For example, if a row with v "K" translates to "Kappa", typing "Kappa" stores
    ''' "K", while typing "Kap" stores "Kap".
    ''' </summary>
    Private Sub TextEdit1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextEdit1.TextChanged
        If _Bloccato Then Exit Sub
        For Each Elem As CDati.CValoriElenco In listavalori
            If Elem.Descrizione = TextEdit1.Text Then
                _ValoreCampo = Elem.Valore
                Campo(False) = _ValoreCampo
                RaiseEvent CambioValore(Campo)
                Exit Sub
            End If
        Next
        _ValoreCampo = TextEdit1.Text
        Campo(False) = _ValoreCampo
        RaiseEvent CambioValore(Campo)
    End Sub

    Private Sub TextEdit1_ButtonPressed(ByVal sender As Object, ByVal e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) Handles TextEdit1.ButtonPressed
        ' Button 1 empties the text, which runs TextChanged and stores an empty value unless the
        ' field is blocked.
        If e.Button.Index = 1 Then TextEdit1.Text = ""
        If e.Button.Index = 2 Then
            ' Button 2 opens the list editor modally for this field; nothing is reloaded unless
            ' the editor reports that the list was saved.
            Dim Editor As New FEditorElenco
            Editor.Campo = _Campo
            Editor.ShowDialog()
            If Editor.ElencoSalvato Then
                ' The current text is kept so it can be shown again after the reload, but only if
                ' it is still the description of an entry.
                Dim valore As String = TextEdit1.Text
                Dim trovato As Boolean = False
                TextEdit1.Properties.Items.Clear()
                listavalori.Clear()
                ' Rebuilds the items and listavalori from the same "glist" key, clearing both
                ' first so entries are not duplicated.
                Dim elenco As List(Of Dictionary(Of String, Object)) = DB.RecuperaElenco(_Campo.Parametri("glist"), NT.Sistema, Errore)
                For Each Riga As Dictionary(Of String, Object) In elenco
                    If NT.TRD(Riga("v").ToString) = valore Then
                        trovato = True
                    End If
                    listavalori.Add(New CDati.CValoriElenco With {
                                    .Valore = Riga("v").ToString,
                                    .Descrizione = NT.TRD(Riga("v").ToString)
                                    })
                    TextEdit1.Properties.Items.Add(listavalori(listavalori.Count - 1))
                Next
                ' Walks the open tabs and, for each CAnagrafica page whose table uses the same
                ' list key, assigns TabellaDB to itself and refreshes the grid view so the grid
                ' shows the edited list.
                For Each Pagina As DevExpress.XtraTab.XtraTabPage In FM.ContenitoreTAB.TabPages
                    If Pagina.Controls.Count > 0 Then
                        If TypeOf Pagina.Controls(0) Is IPagina Then
                            Dim Elemento As IPagina = Pagina.Controls(0)
                            If TypeOf Elemento Is CAnagrafica Then
                                If CType(Elemento, CAnagrafica).CTabella1.GGUIDListaColori = _Campo.Parametri("glist") Then
                                    CType(Elemento, CAnagrafica).CTabella1.TabellaDB = CType(Elemento, CAnagrafica).CTabella1.TabellaDB
                                    CType(Elemento, CAnagrafica).CTabella1.VistaGriglia.RefreshData()
                                End If
                            End If
                        End If
                    End If
                Next
                ' When the options page is open, marks its list editor for a first load and
                ' reloads its lists so it matches the saved list.
                If Not IsNothing(FM.PaginaOpzioni) Then
                    FM.PaginaOpzioni.CEditorElenchi1.PrimoCaricamento = True
                    FM.PaginaOpzioni.CEditorElenchi1.CaricaElenchi(Errore)
                End If
                If trovato Then TextEdit1.Text = valore
            End If
            ' The editor is disposed whether or not the list was saved.
            Editor.Dispose()
        End If
    End Sub
End Class
