' A user control that edits an address and ties it to geographic coordinates kept in companion
' entries of the shared ElencoCampi dictionary, whose keys are the field name prefixed with
' "dat_", "lat_" and "lng_", plus "gguid". Typing stores the text in Campo and blanks the "dat_"
' entry. The editor's button builds a popup menu whose items depend on whether "dat_" is empty,
' and PremoBottonePOP runs the chosen item. That item either opens a map in the browser at the
' stored coordinates or asks CSincro.RecuperaGPS to resolve the typed address. A single match
' fills every companion and, for a record with a gguid, writes them to the table; several matches
' open a CBoxGPS dropdown.
Imports DevExpress.XtraBars
Imports DevExpress.XtraTab
Imports DevExpress.XtraEditors
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.Utils
Imports NCalc
Imports FastColoredTextBoxNS
Imports System.Windows.Forms

Friend Class CPosizioneGeografica
    Implements IControlloCampo



#Region "IControlloCampo"

    ''' <summary>
    ''' Raised with _Campo both on Enter key-up and when the editor loses focus, so one edit can
    ''' raise it twice.
    ''' </summary>
    Public Event CampoLasciato(Campo As CDati.CCampoControllo) Implements IControlloCampo.CampoLasciato
    Private _PaginaTab As XtraTabPage = Nothing
    Private _ContenitoreScroll As XtraScrollableControl = Nothing
    Property PaginaTab As XtraTabPage Implements IControlloCampo.PaginaTab
        Set(value As XtraTabPage)
            _PaginaTab = value
        End Set
        Get
            Return _PaginaTab
        End Get
    End Property
    ''' <summary>
    ''' NT.TabCampo receives this control before the inner editor takes keyboard focus.
    ''' </summary>
    Public Sub ImpostaFocus() Implements IControlloCampo.ImpostaFocus
        NT.TabCampo(Me)
        TextEdit1.Focus()
    End Sub

    Property ContenitoreScroll As XtraScrollableControl Implements IControlloCampo.ContenitoreScroll
        Set(value As XtraScrollableControl)
            _ContenitoreScroll = value
        End Set
        Get
            Return _ContenitoreScroll
        End Get
    End Property
    ''' <summary>
    ''' The setter acts only on False: True leaves the current styling as it is. The getter reports
    ''' the editor's visibility rather than a stored flag.
    ''' </summary>
    Property Visualizzabile As Boolean Implements IControlloCampo.Visualizzabile
        Set(value As Boolean)
            If value = False Then
                NT.StileControlloCampoNONVisualizzabile(TextEdit1, LabelControl1, Me)
            End If

        End Set
        Get
            Return TextEdit1.Visible
        End Get
    End Property


#End Region
#Region "IControlloStile"
    ''' <summary>
    ''' Draws the border from _ColoreBordo on every paint, so a new ColoreBordo appears at the next
    ''' repaint.
    ''' </summary>
    Private Sub BordoControllo_Paint(sender As Object, e As PaintEventArgs) Handles Me.Paint
        ControlPaint.DrawBorder(e.Graphics, Me.DisplayRectangle, Me._ColoreBordo, ButtonBorderStyle.Solid)
    End Sub

    Property HeightC As Integer Implements IControlloCampo.HeightC
        Set(value As Integer)
            Me.Height = value
        End Set
        Get
            Return Me.Height
        End Get
    End Property

    Property WidthC As Integer Implements IControlloCampo.WidthC
        Set(value As Integer)
            Me.Width = value
        End Set
        Get
            Return Me.Width
        End Get
    End Property

    Property TopC As Integer Implements IControlloCampo.TopC
        Set(value As Integer)
            Me.Top = value
        End Set
        Get
            Return Me.Top
        End Get
    End Property

    Property LeftC As Integer Implements IControlloCampo.LeftC
        Set(value As Integer)
            Me.Left = value
        End Set
        Get
            Return Me.Left
        End Get
    End Property

    Property AnchorC As AnchorStyles Implements IControlloCampo.AnchorC
        Set(value As AnchorStyles)
            Me.Anchor = value
        End Set
        Get
            Return Me.Anchor
        End Get
    End Property


    Property Margini As Padding Implements IControlloCampo.Margini
        Set(value As Padding)
            Me.Margin = value
        End Set
        Get
            Return Me.Margin
        End Get
    End Property

    Property DockC As DockStyle Implements IControlloCampo.DockC
        Set(value As DockStyle)
            Me.Dock = value
        End Set
        Get
            Return Me.Dock
        End Get
    End Property

    Private _Cella As CCella = Nothing
    Private _AltezzaControllo As Integer = -1
    ''' <summary>
    ''' Starts from NT.ColoreBordoControllo as it is when the control is constructed.
    ''' </summary>
    Private _ColoreBordo As System.Drawing.Color = NT.ColoreBordoControllo

    Property Cella As CCella Implements IControlloCampo.Cella
        Set(value As CCella)
            _Cella = value
        End Set
        Get
            Return _Cella
        End Get
    End Property

    Property AltezzaControllo As Integer Implements IControlloCampo.AltezzaControllo
        Set(value As Integer)
            _AltezzaControllo = value
        End Set
        Get
            Return _AltezzaControllo
        End Get
    End Property

    Property ColoreCampo As Color Implements IControlloCampo.ColoreCampo
        Set(value As Color)
            TextEdit1.ForeColor = value
        End Set
        Get
            Return TextEdit1.ForeColor
        End Get
    End Property

    Property ColoreEtichetta As Color Implements IControlloCampo.ColoreEtichetta
        Set(value As Color)
            LabelControl1.ForeColor = value
        End Set
        Get
            Return LabelControl1.ForeColor
        End Get
    End Property

    Property ColoreBordo As Color Implements IControlloCampo.ColoreBordo
        Set(value As Color)
            _ColoreBordo = value
        End Set
        Get
            Return _ColoreBordo
        End Get
    End Property

    Property FontEtichetta As Font Implements IControlloCampo.FontEtichetta
        Set(value As Font)
            LabelControl1.Font = value
        End Set
        Get
            Return LabelControl1.Font
        End Get
    End Property

    Property FontCampo As Font Implements IControlloCampo.FontCampo
        Set(value As Font)
            TextEdit1.Font = value
        End Set
        Get
            Return TextEdit1.Font
        End Get
    End Property

    Private _Dettaglio As IDettaglio = Nothing
    Property Dettaglio As IDettaglio Implements IControlloCampo.Dettaglio
        Set(value As IDettaglio)
            _Dettaglio = value
        End Set
        Get
            Return _Dettaglio
        End Get
    End Property

#End Region
#Region "IControlloDati"
    ''' <summary>
    ''' Both the editor and the control get the colour, so the strip around the editor that Paint
    ''' outlines matches the field.
    ''' </summary>
    Property ColoreSfondoCampo As Color Implements IControlloCampo.ColoreSfondoCampo
        Set(value As Color)
            TextEdit1.BackColor = value
            Me.BackColor = value
        End Set
        Get
            Return TextEdit1.BackColor
        End Get
    End Property

    Private _Chiave As String = ""
    Property Chiave As String Implements IControlloCampo.Chiave
        Get
            Return _Chiave
        End Get
        Set(value As String)
            _Chiave = value
        End Set
    End Property

    Private _Bloccato As Boolean = False
    Property Bloccato As Boolean Implements IControlloCampo.Bloccato
        Set(value As Boolean)
            _Bloccato = value
        End Set
        Get
            Return _Bloccato
        End Get
    End Property

    Public Event CambioValore(Campo As CDati.CCampoControllo) Implements IControlloCampo.CambioValore
    Private _Obbligatorio As Boolean = False
    Property Obbligatorio As Boolean Implements IControlloCampo.Obbligatorio
        Set(value As Boolean)
            _Obbligatorio = value
        End Set
        Get
            Return _Obbligatorio
        End Get
    End Property

    Private _ValoreCampo As Object
    ''' <summary>
    ''' The setter puts BloccoMODATT into _Bloccato while it writes TextEdit1, then restores the
    ''' earlier value. With True, the EditValueChanged handler returns early, so neither Campo nor
    ''' "dat_" is touched. With False, the handler runs as for typed input. The getter ignores the
    ''' argument.
    ''' </summary>
    Property ValoreCampo(BloccoMODATT As Boolean) As Object Implements IControlloCampo.ValoreCampo
        Set(value As Object)
            Dim bBloccatoPrecedente As Boolean = _Bloccato
            _Bloccato = BloccoMODATT
            _ValoreCampo = value
            TextEdit1.Text = _ValoreCampo
            _Bloccato = bBloccatoPrecedente

        End Set
        Get
            Return _ValoreCampo
        End Get
    End Property


    ''' <summary>
    ''' Ignored while blocked. Otherwise the text goes to _Campo and the "dat_" companion is
    ''' blanked, marking the coordinates as no longer resolved for this text.
    ''' TextEdit1_ButtonPressed tests that blank to decide which menu items to offer.
    ''' </summary>
    Private Sub TextEdit1_EditValueChanged(sender As Object, e As EventArgs) Handles TextEdit1.EditValueChanged
        If _Bloccato = True Then Exit Sub
        _ValoreCampo = TextEdit1.Text
        _Campo.ValoreCampo(False) = _ValoreCampo
        ' Needs the companion key to exist; for a field named "indirizzo" the key is
        ' "dat_indirizzo", and an absent key makes the dictionary indexer throw.
        _ElencoCampi("dat_" & _Campo.NomeCampo).ValoreCampo(False) = ""

        RaiseEvent CambioValore(_Campo)
    End Sub


    Private Sub TextEdit1_KeyUp(sender As Object, e As KeyEventArgs) Handles TextEdit1.KeyUp
        If e.KeyCode = Keys.Enter Then RaiseEvent CampoLasciato(_Campo)
    End Sub
    ''' <summary>
    ''' Disabling turns the background grey only when it currently equals NT.ColoreSfondoCampo, so a
    ''' custom background is kept. Enabling does not restore any colour.
    ''' </summary>
    Property Editabile As Boolean Implements IControlloCampo.Editabile
        Set(value As Boolean)
            TextEdit1.Enabled = value
            If value = False And Me.BackColor = NT.ColoreSfondoCampo Then
                TextEdit1.BackColor = NT.ColoreDisattivatoCampo
                Me.BackColor = NT.ColoreDisattivatoCampo
            End If
        End Set
        Get
            Return TextEdit1.Enabled
        End Get
    End Property

    ''' <summary>
    ''' A default instance, so the handlers have an object to use before Campo is assigned.
    ''' </summary>
    Private _Campo As New CDati.CCampoControllo
    Property Campo As CDati.CCampoControllo Implements IControlloCampo.Campo
        Set(value As CDati.CCampoControllo)
            ' The mobile field styling is reapplied on every assignment, using the new field's
            ' settings.
            _Campo = value
            NT.StileControlloCampoMobile(TextEdit1, LabelControl1, _Campo, Me)
        End Set
        Get
            Return _Campo
        End Get
    End Property

    Private _ElencoCampi As New Dictionary(Of String, CDati.CCampoControllo)
    Property ElencoCampi As Dictionary(Of String, CDati.CCampoControllo) Implements IControlloCampo.ElencoCampi
        Get
            Return _ElencoCampi
        End Get
        Set(value As Dictionary(Of String, CDati.CCampoControllo))
            _ElencoCampi = value
        End Set
    End Property
    Public Sub New()

        ' Chiamata richiesta dalla finestra di progettazione.
        InitializeComponent()

        ' Aggiungere le eventuali istruzioni di inizializzazione dopo la chiamata a InitializeComponent().
        NT.InizializzaControlloCampo(TextEdit1, LabelControl1, Me)
    End Sub
    Private _Etichetta As String = ""
    ''' <summary>
    ''' The asterisk depends on Obbligatorio at the moment of the set, so Obbligatorio has to be set
    ''' first. A blank label hides LabelControl1, and a later non-blank label does not show it
    ''' again.
    ''' </summary>
    Property Etichetta As String Implements IControlloCampo.Etichetta
        Set(value As String)
            _Etichetta = value
            If _Obbligatorio = True Then _Etichetta = _Etichetta + "*"
            LabelControl1.Text = _Etichetta
            If Trim(_Etichetta) = "" Then LabelControl1.Visible = False
        End Set
        Get
            Return _Etichetta
        End Get
    End Property

    Property VisibleC As Boolean Implements IControlloCampo.VisibleC
        Set(value As Boolean)
            Me.Visible = value
        End Set
        Get
            Return Me.Visible
        End Get
    End Property

#End Region


    ''' <summary>
    ''' Every resize lays the editor and the label out again through NT.RidimensionaCampo.
    ''' </summary>
    Private Sub CTesto_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        NT.RidimensionaCampo(TextEdit1, LabelControl1, Me)
    End Sub

    Private Sub TextEdit1_GotFocus(sender As Object, e As EventArgs) Handles TextEdit1.GotFocus
        NT.FocusCampo(Me, TextEdit1, _ContenitoreScroll)
    End Sub


    Private Sub LabelControl1_Click(sender As Object, e As EventArgs) Handles LabelControl1.Click
        If TextEdit1.Visible Then TextEdit1.Focus()
    End Sub

    ''' <summary>
    ''' The control's background is reset to the editor's appearance colour before the event is
    ''' raised.
    ''' </summary>
    Private Sub TextEdit1_Leave(sender As Object, e As EventArgs) Handles TextEdit1.Leave
        Me.BackColor = TextEdit1.Properties.Appearance.BackColor
        RaiseEvent CampoLasciato(_Campo)
    End Sub
    ''' <summary>
    ''' Tag(0) is the first element of the string array passed when the menu item was created,
    ''' either "PUNTOGPS" or "VISMAPPA".
    ''' </summary>
    Public Sub PremoBottonePOP(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs)
        Select Case e.Item.Tag(0)
            Case "VISMAPPA"
                ' The URL takes the form "@lat,lng,15z". Commas in the values become dots, because
                ' a number formatted with a comma decimal separator would break the URL. For
                ' example, 45,46 and 9,19 give "@45.46,9.19,15z".
                Dim URL As String = "https://www.google.com/maps/@" & Replace(_ElencoCampi("lat_" & _Campo.NomeCampo).ValoreCampo(False).ToString, ",", ".") & "," & Replace(_ElencoCampi("lng_" & _Campo.NomeCampo).ValoreCampo(False).ToString, ",", ".") & ",15z"
                Process.Start(URL)
            Case "PUNTOGPS"
                ' The account settings are the NT.AccountMCP entry for NT.AccountAttuale, and the
                ' lookup uses the editor's current text as the address.
                Dim AccountMCP As CPocketSell.CSettaggi = NT.AccountMCP.Item(NT.AccountAttuale)
                Dim Sincro As New CSincro
                Dim JSON As JArray = Sincro.RecuperaGPS(AccountMCP, NT.Sistema, TextEdit1.Text, Errore)
                ' Nothing means the lookup failed. Error code "401" shows the translated
                ' "LOGFORGPS" text, and any other failure shows the message returned by the
                ' service.
                If IsNothing(JSON) Then
                    If Errore.CodiceErrore = "401" Then
                        FM.VisualizzaErrore(NT.TR("LOGFORGPS"))
                    Else
                        Dim messaggio = Errore.MessaggioErrore
                        FM.VisualizzaErrore(messaggio)
                    End If
                    Exit Sub
                End If
                ' No matches reset the companions to an empty "dat_" and zero coordinates before
                ' the message is shown.
                If JSON.Count = 0 Then
                    _ElencoCampi("dat_" & _Campo.NomeCampo).ValoreCampo(False) = ""
                    _ElencoCampi("lat_" & _Campo.NomeCampo).ValoreCampo(False) = 0
                    _ElencoCampi("lng_" & _Campo.NomeCampo).ValoreCampo(False) = 0
                    FM.VisualizzaErrore(NT.TR("ERRORGPS1"))
                    Exit Sub
                End If
                ' Exactly one match is applied at once, with no choice offered to the user.
                If JSON.Count = 1 Then
                    Dim DictCampoControllo As New Dictionary(Of String, Object)
                    DictCampoControllo.Add("lat", JSON(0)("location")("lat"))
                    DictCampoControllo.Add("lng", JSON(0)("location")("lng"))
                    ' Going through ValoreCampo(False) lets the edit handler run, which updates
                    ' Campo and blanks "dat_". The "dat_" entry must therefore be written after
                    ' this line, or the handler would erase it.
                    ValoreCampo(False) = JSON(0)("formatted").ToString

                    ' "dat_" holds a JSON object with the keys "lat" and "lng", for example
                    ' {"lat":45.4,"lng":9.1}, while "lat_" and "lng_" hold the same values as
                    ' Double.
                    _ElencoCampi("dat_" & _Campo.NomeCampo).ValoreCampo(False) = JsonConvert.SerializeObject(DictCampoControllo)
                    _ElencoCampi("lat_" & _Campo.NomeCampo).ValoreCampo(False) = JSON(0)("location")("lat").ToObject(Of Double)
                    _ElencoCampi("lng_" & _Campo.NomeCampo).ValoreCampo(False) = JSON(0)("location")("lng").ToObject(Of Double)
                    ' The values are persisted only for a record whose "gguid" entry is non-empty.
                    ' Otherwise they stay in the in-memory fields.
                    If _ElencoCampi("gguid").ValoreCampo(False) <> "" Then
                        ' A single UPDATE, filtered on gguid, sets tid, ut, the address, lat, lng
                        ' and dat. Text passes through NT.CONVAP and numbers through NT.CONVI. The
                        ' address is read from the ElencoCampi entry keyed by the plain field
                        ' name.
                        Dim Sql As String = "UPDATE " & _Campo.NomeTabella & " SET tid=" & NT.NTID() & ","
                        Sql = Sql & "ut='" & NT.CONVAP(NT.Sistema.NomeUtente) & "',"
                        Sql = Sql & _Campo.NomeCampo & "='" & NT.CONVAP(_ElencoCampi(_Campo.NomeCampo).ValoreCampo(False)) & "',"
                        Sql = Sql & "lat_" & _Campo.NomeCampo & "=" & NT.CONVI(_ElencoCampi("lat_" & _Campo.NomeCampo).ValoreCampo(False)) & ","

                        Sql = Sql & "lng_" & _Campo.NomeCampo & "=" & NT.CONVI(_ElencoCampi("lng_" & _Campo.NomeCampo).ValoreCampo(False)) & ","

                        Sql = Sql & "dat_" & _Campo.NomeCampo & "='" & NT.CONVAP(_ElencoCampi("dat_" & _Campo.NomeCampo).ValoreCampo(False)) & "' WHERE gguid='" & NT.CONVAP(CStr(_ElencoCampi("gguid").ValoreCampo(False))) & "'"
                        ' On failure the error is shown and the method returns without the
                        ' confirmation.
                        If NT.Sistema.EseguiSQL(Sql, Errore, "246", False) = False Then
                            Dim messaggio = Errore.MessaggioErrore
                            FM.VisualizzaErrore(messaggio)
                            Exit Sub
                        End If
                    End If
                    FM.VisualizzaConferma(NT.TR(""))
                Else

                    ' For several matches, the CBoxGPS list is wrapped in a ToolStripControlHost
                    ' inside a ToolStripDropDown and shown just below the editor's bottom-left
                    ' corner. ControlloPadre gives the box a reference back to this control.
                    Dim BoxGPS As New CBoxGPS
                    Dim ContenitoreBox As New ToolStripDropDown
                    BoxGPS.Elenco = JSON
                    BoxGPS.Contenitore = ContenitoreBox
                    BoxGPS.ControlloPadre = Me
                    Dim items As New ToolStripControlHost(BoxGPS)
                    ContenitoreBox.Items.Add(items)
                    BoxGPS.Contenitore.Show(TextEdit1.PointToScreen(New Point(0, TextEdit1.Height)))
                End If

        End Select
    End Sub
    ''' <summary>
    ''' The shared popup menu is rebuilt on every button press. An empty "dat_" means no resolved
    ''' coordinates. In that case an enabled editor gets a message item when its text is empty, or
    ''' the lookup item when it has text. When "dat_" is non-empty, the lookup item is added only if
    ''' the editor is enabled. The map item is added even when the editor is disabled.
    ''' </summary>
    Private Sub TextEdit1_ButtonPressed(sender As Object, e As ButtonPressedEventArgs) Handles TextEdit1.ButtonPressed
        Try
            FM.ResettaPopMenu()
            If _ElencoCampi("dat_" & _Campo.NomeCampo).ValoreCampo(False) = "" Then
                If TextEdit1.Enabled Then
                    If TextEdit1.Text = "" Then
                        'sistema l'indirizzo 
                        FM.AggiungiTestoPopMenu(NT.TR("REQUESTIGP"), My.Resources.Resources.close32, True)
                    Else
                        'recupero indirizzo GPS
                        Dim Voce1 As DevExpress.XtraBars.BarButtonItem = FM.AggiungiVocePopMenu(NT.TR("RECOVERGPS"), {"PUNTOGPS"}, My.Resources.Resources.round32, True)
                        ' The click handler is attached to the item that FM returns, so
                        ' PremoBottonePOP receives its tag.
                        AddHandler Voce1.ItemClick, New DevExpress.XtraBars.ItemClickEventHandler(AddressOf PremoBottonePOP)
                    End If
                End If
            Else
                'visualizza mappa
                If TextEdit1.Enabled Then
                    'cerca punto GPS
                    Dim Voce1 As DevExpress.XtraBars.BarButtonItem = FM.AggiungiVocePopMenu(NT.TR("SRCPGPS"), {"PUNTOGPS"}, My.Resources.Resources.round32, True)
                    AddHandler Voce1.ItemClick, New DevExpress.XtraBars.ItemClickEventHandler(AddressOf PremoBottonePOP)
                End If
                Dim Voce2 As DevExpress.XtraBars.BarButtonItem = FM.AggiungiVocePopMenu(NT.TR("VIEWONMAP"), {"VISMAPPA"}, My.Resources.Resources.world32, True)
                AddHandler Voce2.ItemClick, New DevExpress.XtraBars.ItemClickEventHandler(AddressOf PremoBottonePOP)
            End If
            ' The menu opens at the mouse only when some item was added. A disabled editor with an
            ' empty "dat_" adds none, so nothing opens.
            If FM.BottoniMenuPop.Count > 0 Then
                FM.PM.AddItems(FM.BottoniMenuPop.ToArray)
                FM.PM.ShowPopup(MousePosition)
            End If
        Catch EX As Exception
            FM.VisualizzaErrore(EX.Message)
        End Try
    End Sub

End Class
