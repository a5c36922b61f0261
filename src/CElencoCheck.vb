' A WinForms user control that shows a field whose value is a comma-separated list of codes,
' displayed in the editor as their translated descriptions from a list loaded by the list name in
' the field's "glist" parameter. Setting Campo loads that list into listavalori and the editor
' items. Setting ValoreCampo maps codes to descriptions. TextChanged maps descriptions back to
' codes and raises CambioValore. The _Bloccato flag is shared by these paths and stops the
' text-to-value conversion while code writes the text. The editor's second button opens
' FEditorElenco and reloads the items after a save.
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraGrid

Partial Class CElencoCheck
    Implements IControlloCampo

    Private _PaginaTab As DevExpress.XtraTab.XtraTabPage = Nothing

    Public Property PaginaTab As DevExpress.XtraTab.XtraTabPage Implements IControlloCampo.PaginaTab
        Get
            Return _PaginaTab
        End Get
        Set(value As DevExpress.XtraTab.XtraTabPage)
            _PaginaTab = value
        End Set
    End Property

    ''' <summary>
    ''' Calls NT.TabCampo with this control before giving the editor the focus.
    ''' </summary>
    Public Sub ImpostaFocus() Implements IControlloCampo.ImpostaFocus
        NT.TabCampo(Me)
        TextEdit1.Focus()
    End Sub


    Private _ContenitoreScroll As DevExpress.XtraEditors.XtraScrollableControl = Nothing

    Public Property ContenitoreScroll As XtraScrollableControl Implements IControlloCampo.ContenitoreScroll
        Get
            Return _ContenitoreScroll
        End Get
        Set(value As XtraScrollableControl)
            _ContenitoreScroll = value
        End Set
    End Property

    Public Event CampoLasciato As IControlloCampo.CampoLasciatoEventHandler Implements IControlloCampo.CampoLasciato

    ''' <summary>
    ''' The getter reads the editor's visibility. Setting False applies NT's not-visible style, and
    ''' setting True changes nothing.
    ''' </summary>
    Public Property Visualizzabile As Boolean Implements IControlloCampo.Visualizzabile
        Get
            Return TextEdit1.Visible
        End Get
        Set(value As Boolean)
            If Not value Then
                NT.StileControlloCampoNONVisualizzabile(TextEdit1, LabelControl1, Me)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Draws a solid one-line border in ColoreBordo around the control's display area on every
    ''' paint.
    ''' </summary>
    Private Sub BordoControllo_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        ControlPaint.DrawBorder(e.Graphics, DisplayRectangle, _ColoreBordo, ButtonBorderStyle.Solid)
    End Sub

    ''' <summary>
    ''' HeightC through DockC only pass through to the control's own size, position, anchor, margin
    ''' and dock, so the interface can lay out any field control the same way.
    ''' </summary>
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
    ''' Starts from NT's shared border colour until ColoreBordo is set.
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

    Public Property ColoreSfondoCampo As Color Implements IControlloCampo.ColoreSfondoCampo
        Get
            Return TextEdit1.BackColor
        End Get
        Set(value As Color)
            ' Colours both the editor and the control behind it, so the area around the editor
            ' matches.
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

    Private _Obbligatorio As Boolean = False

    Public Property Obbligatorio As Boolean Implements IControlloCampo.Obbligatorio
        Get
            Return _Obbligatorio
        End Get
        Set(value As Boolean)
            _Obbligatorio = value
        End Set
    End Property

    ''' <summary>
    ''' Holds the stored codes, not the descriptions shown in the editor.
    ''' </summary>
    Private _ValoreCampo As Object

    ''' <summary>
    ''' Example: with the list 1→"Red" and 3→"Blue", the value "1, 3,x" is split on commas and each
    ''' part is trimmed. This gives "Red, Blue, x, ", and the trailing ", " is cut to show "Red,
    ''' Blue, x". Codes not in the list are shown unchanged.
    ''' </summary>
    Public Property ValoreCampo(BloccoMODATT As Boolean) As Object Implements IControlloCampo.ValoreCampo
        Get
            Return _ValoreCampo
        End Get
        Set(value As Object)
            ' While BloccoMODATT is True, _Bloccato stops TextChanged from converting the text
            ' back and raising CambioValore. It goes back to what Bloccato held before at the end.
            Dim bBloccatoPrecedente As Boolean = _Bloccato
            ' The previous flag is restored at the end, so a caller that had locked the control
            ' stays locked after the write.
            _Bloccato = BloccoMODATT
            ' mostro i valori scritti
            Dim testo = ""
            Dim trovato = False
            ' An empty value skips the mapping and clears the editor text.
            If value <> "" Then
                Dim valoricheck As String() = Split(value, ",")
                For Each v As String In valoricheck
                    trovato = False
                    v = Trim(v)
                    ' If two entries share a code, the first one's description is used.
                    For Each val As CDati.CValoriElenco In listavalori
                        If val.Valore = v Then
                            testo = testo & val.Descrizione & ", "
                            trovato = True
                            Exit For
                        End If
                    Next
                    If Not trovato Then
                        ' inserisco quello che non ho trovato
                        testo = testo & v & ", "
                    End If
                Next

                If testo <> "" Then
                    ' tolgo l'ultima virgola
                    testo = testo.Substring(0, Len(testo) - 2)
                End If
            End If

            TextEdit1.Text = testo
            _ValoreCampo = value
            _Bloccato = bBloccatoPrecedente
        End Set
    End Property


    Public Property Editabile As Boolean Implements IControlloCampo.Editabile
        Get
            Return TextEdit1.Enabled
        End Get
        Set(value As Boolean)
            TextEdit1.Enabled = value
            ' Only the default field background is swapped for the disabled colour, so a custom
            ' ColoreSfondoCampo survives disabling.
            If Not value And BackColor = NT.ColoreSfondoCampo Then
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
            ' Campo must be set before values are written, because ValoreCampo and TextChanged
            ' translate only through the listavalori that this setter fills.
            _Campo = value
            ' Without a "glist" parameter there is no list to load, so the editor and both buttons
            ' are disabled and the translated error text is shown.
            If Not _Campo.Parametri.ContainsKey("glist") Then
                TextEdit1.Enabled = False
                TextEdit1.Properties.Buttons(0).Enabled = False
                TextEdit1.Properties.Buttons(1).Enabled = False
                TextEdit1.Text = NT.TR("ERRORKEYLIST")
            Else
                ' carico gli elementi dall'elenco 
                _Bloccato = True
                ' With _Bloccato raised just above, adding items cannot trigger TextChanged's
                ' conversion or CambioValore.
                listavalori.Clear()

                ' Each row's "v" entry becomes the code, and the description is NT.TRD applied to
                ' that same code.
                Dim elencosalvato = DB.RecuperaElenco(_Campo.Parametri("glist"), NT.Sistema, Errore)
                For Each el As Dictionary(Of String, Object) In elencosalvato
                    ' inserisco il valore e la descrizione tradotta
                    listavalori.Add(New CDati.CValoriElenco With {.Valore = el("v").ToString, .Descrizione = NT.TRD(el("v").ToString)})
                    ' Adds the same CValoriElenco object to the editor items that was just added
                    ' to listavalori.
                    TextEdit1.Properties.Items.Add(listavalori(listavalori.Count - 1))
                Next
                _Bloccato = False
            End If

            NT.StileControlloCampoMobile(TextEdit1, LabelControl1, _Campo, Me)
            ' Hides the list-editor button when NT.NPER denies edit permission for the field.
            If Not NT.NPER(_Campo.Editabile) Then
                ' se non ho i permessi non può nemmeno entrare a modificare l'elenco.
                TextEdit1.Properties.Buttons(1).Visible = False
            End If
        End Set
    End Property

    Public Property ElencoCampi As Dictionary(Of String, CDati.CCampoControllo) = New Dictionary(Of String, CDati.CCampoControllo) Implements IControlloCampo.ElencoCampi

    ''' <summary>
    ''' Code and description pairs used by both conversion directions; it is filled only by the
    ''' Campo setter.
    ''' </summary>
    Dim listavalori As New List(Of CDati.CValoriElenco)

    Public Sub New()

        ' Chiamata richiesta dalla finestra di progettazione.
        InitializeComponent()

        ' NT prepares the editor and label first, then the text is cleared so the control starts
        ' empty.
        NT.InizializzaControlloCampo(TextEdit1, LabelControl1, Me)

        TextEdit1.EditValue = ""
        TextEdit1.Text = ""

        ' Aggiungere le eventuali istruzioni di inizializzazione dopo la chiamata a InitializeComponent().

    End Sub

    Private _Etichetta As String = ""

    Property Etichetta As String Implements IControlloCampo.Etichetta
        Get
            Return _Etichetta
        End Get
        Set(value As String)
            _Etichetta = value
            ' The asterisk is added only if Obbligatorio is already True when the label is set, so
            ' Obbligatorio must be assigned first.
            If _Obbligatorio Then
                _Etichetta = _Etichetta + "*"
            End If
            LabelControl1.Text = _Etichetta

            ' A blank label is hidden. Setting a non-blank label later does not show it again
            ' here.
            If Trim(_Etichetta) = "" Then
                LabelControl1.Visible = False
            End If
        End Set
    End Property

    Property VisibleC As Boolean Implements IControlloCampo.VisibleC
        Get
            Return Visible
        End Get
        Set(value As Boolean)
            Visible = value
        End Set
    End Property

    Private Sub CTesto_Resize(sender As Object, e As EventArgs) Handles MyBase.Resize
        ' NT relays out the editor and label whenever the control is resized.
        NT.RidimensionaCampo(TextEdit1, LabelControl1, Me)
    End Sub

    Private Sub TextEdit1_GotFocus(sender As Object, e As EventArgs) Handles TextEdit1.GotFocus
        ' Passes the scroll container so NT can act on it when the editor gets the focus.
        NT.FocusCampo(Me, TextEdit1, _ContenitoreScroll)
    End Sub

    Private Sub LabelControl1_Click(sender As Object, e As EventArgs) Handles LabelControl1.Click
        If TextEdit1.Visible Then
            TextEdit1.Focus()
        End If
    End Sub

    Private Sub TextEdit1_Leave(sender As Object, e As EventArgs) Handles TextEdit1.Leave
        ' Sets the control's background back to the editor's appearance colour when the focus
        ' leaves.
        BackColor = TextEdit1.Properties.Appearance.BackColor
    End Sub

    ''' <summary>
    ''' Runs only when code is not writing the text, so only user edits turn into a new value and a
    ''' CambioValore event.
    ''' </summary>
    Private Sub TextEdit1_TextChanged(sender As Object, e As EventArgs) Handles TextEdit1.TextChanged
        If Not _Bloccato Then
            ' aggiorno il campo
            ' prendo il suo valore per salvarlo
            Dim testo = ""
            ' Reverse of ValoreCampo. Example: with the list 1→"Red" and 3→"Blue", the text "Red,
            ' Blue, x" becomes "1, 3, x". Unmatched parts are kept as typed, and for duplicate
            ' descriptions the first match wins.
            If TextEdit1.Text <> "" Then
                ' elimino tutte le virgole, poi verifico tutti i valori
                Dim trovato = False
                Dim valoricheck As String() = Split(TextEdit1.Text, ",")
                For Each v As String In valoricheck
                    trovato = False
                    v = Trim(v)
                    For Each val As CDati.CValoriElenco In listavalori
                        If val.Descrizione = v Then
                            testo = testo & val.Valore & ", "
                            trovato = True
                            Exit For
                        End If
                    Next
                    If Not trovato Then
                        ' inserisco quello che non ho trovato
                        testo = testo & v & ", "
                    End If
                Next

                ' tolgo l'ultima virgola
                testo = testo.Substring(0, Len(testo) - 2)
            Else
                ' An empty text stores an empty value.
                testo = TextEdit1.Text
            End If

            _ValoreCampo = testo

            ' Passes the new value into Campo with argument False before listeners receive Campo
            ' through CambioValore.
            Me.Campo(False) = _ValoreCampo
            RaiseEvent CambioValore(Me.Campo)
        End If
    End Sub

    ''' <summary>
    ''' Only button index 1, the list-editor button, is handled here. The dialog edits the list
    ''' named by this field.
    ''' </summary>
    Private Sub TextEdit1_ButtonPressed(sender As Object, e As ButtonPressedEventArgs) Handles TextEdit1.ButtonPressed
        If e.Button.Index = 1 Then
            Dim ed As New FEditorElenco
            ed.Campo = _Campo
            ed.ShowDialog()
            If ed.ElencoSalvato Then
                ' ricarico l'elenco al volo nei pagina opzioni e anche questo controllo
                Dim testo = TextEdit1.Text

                Dim trovato As Boolean = False
                ' After a save, the items are rebuilt as plain code strings from the reloaded
                ' list. The code is what gets compared with the current text.
                TextEdit1.Properties.Items.Clear()
                Dim elencosalvato = DB.RecuperaElenco(_Campo.Parametri("glist"), NT.Sistema, Errore)
                For Each el As Dictionary(Of String, Object) In elencosalvato
                    If el("v").ToString = testo Then
                        trovato = True
                    End If
                    TextEdit1.Properties.Items.Add(el("v").ToString)
                Next

                ' ricarico anche la pagina opzioni se è aperta
                If Not IsNothing(FM.PaginaOpzioni) Then
                    ' If the options page is open, its list editor is flagged for a first load and
                    ' reloaded, so it shows the saved list too.
                    FM.PaginaOpzioni.CEditorElenchi1.PrimoCaricamento = True
                    FM.PaginaOpzioni.CEditorElenchi1.CaricaElenchi(Errore)
                End If

                ' The text captured before the reload is written back only when it equals one of
                ' the reloaded codes exactly.
                If trovato Then
                    TextEdit1.Text = testo
                End If

            End If
            ' The dialog is disposed whether or not the list was saved.
            ed.Dispose()
        End If
    End Sub

End Class
