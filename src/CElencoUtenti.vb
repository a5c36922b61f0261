' Presents a dropdown field for choosing a user, bound to a form field through IControlloCampo.
' Assigning Campo fills the list with display names from the system user list, or from the easy
' list when the field parameter onlyeasy is set. ValoreCampo maps an incoming value to a shown
' name, and typing or choosing a name stores the text back into Campo and raises CambioValore. The
' third editor button, hidden unless the system grants admin options, opens a dialog that creates
' a cloud or local user and checks the input with ControllaNuovoUtenteCloud. It then writes the
' user rows, reloads the user lists and runs the Lua scripts registered for the user event. The
' _Bloccato flag is shared by these paths so that updates made by code skip the change handlers.
#Region "Imports"

Imports DevExpress.Utils
Imports System.ComponentModel
Imports DevExpress.XtraExport.Helpers
Imports DevExpress.XtraEditors.Filtering.Templates
Imports DevExpress.XtraEditors
Imports DevExpress.XtraPrinting.Native.Lines
Imports System.Drawing
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraPrinting.Native
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.ToolBar
Imports System.Windows.Forms
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports Zenrerex.Esatto

#End Region

Partial Friend Class CElencoUtenti
    Implements IControlloCampo


#Region " Proprietà "
    ' NOTE: Non ci sono le proprietà AutoSizeHeight e AutoSizeWidth perchè funzionano con Anchor

    Public Property PaginaTab As DevExpress.XtraTab.XtraTabPage Implements IControlloCampo.PaginaTab

    ''' <summary>
    ''' TabCampo receives this control before the editor takes focus, so its work is done before
    ''' GotFocus runs FocusCampo.
    ''' </summary>
    Public Sub ImpostaFocus() Implements IControlloCampo.ImpostaFocus
        MMain.NT.TabCampo(Me)

        TextEdit1.Focus()

    End Sub

    Public Event CampoLasciato(campo As CDati.CCampoControllo) Implements IControlloCampo.CampoLasciato

    Public Property ContenitoreScroll As DevExpress.XtraEditors.XtraScrollableControl Implements IControlloCampo.ContenitoreScroll

    ''' <summary>
    ''' The getter reports only the editor's visibility. The setter acts only when the value is
    ''' False, so setting True changes nothing here.
    ''' </summary>
    Public Property Visualizzabile As Boolean Implements IControlloCampo.Visualizzabile

        Get
            Return Me.TextEdit1.Visible
        End Get
        Set(ByVal value As Boolean)

            '------------------------------------
            ' Nasconde tutti i controlli del campo
            '------------------------------------
            If Not value Then
                MMain.NT.StileControlloCampoNONVisualizzabile(TextEdit1, LabelControl1, Me)
            End If

            '---------------------------------------------------------------------
            ' La propietà Visible non può essere settata da codice perchè usata 
            '  dalla tabcontrol, qundi viene usata la proprietà Visualizzabile
            '---------------------------------------------------------------------
        End Set

    End Property

    ''' <summary>
    ''' Starts from the shared border colour and is read on every paint, so a new ColoreBordo
    ''' appears at the next repaint.
    ''' </summary>
    Private _ColoreBordo As Color = MMain.NT.ColoreBordoControllo

    ''' <summary>
    ''' Draws a one-pixel solid frame around the display rectangle in the current border colour.
    ''' </summary>
    Private Sub BordoControllo_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        ControlPaint.DrawBorder(e.Graphics, Me.DisplayRectangle, _ColoreBordo, ButtonBorderStyle.Solid)
    End Sub

    ''' <summary>
    ''' HeightC, WidthC, TopC, LeftC, AnchorC, Margini and DockC pass straight through to the
    ''' control's own layout properties, so callers can position the field through the interface.
    ''' </summary>
    Public Property HeightC As Integer Implements IControlloCampo.HeightC

        Get
            Return Me.Height
        End Get
        Set(ByVal value As Integer)
            Me.Height = value

        End Set

    End Property

    Public Property WidthC As Integer Implements IControlloCampo.WidthC

        Get
            Return Me.Width
        End Get
        Set(ByVal value As Integer)
            Me.Width = value

        End Set

    End Property

    Public Property TopC As Integer Implements IControlloCampo.TopC

        Get
            Return Me.Top
        End Get
        Set(ByVal value As Integer)
            Me.Top = value

        End Set

    End Property

    Public Property LeftC As Integer Implements IControlloCampo.LeftC

        Get
            Return Me.Left
        End Get
        Set(ByVal value As Integer)
            Me.Left = value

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

    Public Property AltezzaControllo As Integer = -1 Implements IControlloCampo.AltezzaControllo

    Public Property ColoreCampo As Color Implements IControlloCampo.ColoreCampo

        Get
            Return TextEdit1.ForeColor
        End Get

        Set(ByVal value As Color)


            TextEdit1.ForeColor = value

        End Set

    End Property

    Public Property ColoreEtichetta As Color Implements IControlloCampo.ColoreEtichetta

        Get
            Return LabelControl1.ForeColor
        End Get

        Set(ByVal value As Color)

            LabelControl1.ForeColor = value

        End Set

    End Property

    Public Property ColoreBordo As Color Implements IControlloCampo.ColoreBordo
        Get
            Return _ColoreBordo
        End Get

        Set(ByVal value As Color)

            _ColoreBordo = value

        End Set

    End Property

    Public Property FontEtichetta As Font Implements IControlloCampo.FontEtichetta

        Get
            Return LabelControl1.Font
        End Get

        Set(ByVal value As Font)


            LabelControl1.Font = value

        End Set

    End Property

    Public Property FontCampo As Font Implements IControlloCampo.FontCampo

        Get
            Return TextEdit1.Font
        End Get

        Set(ByVal value As Font)


            TextEdit1.Font = value

        End Set

    End Property

    Public Property Dettaglio As IDettaglio Implements IControlloCampo.Dettaglio

    ''' <summary>
    ''' The setter paints both the editor and this container, so the frame area matches the field.
    ''' The getter reads only the editor. Editabile later compares the container colour with the
    ''' default field colour.
    ''' </summary>
    Public Property ColoreSfondoCampo As Color Implements IControlloCampo.ColoreSfondoCampo
        Get
            Return TextEdit1.BackColor
        End Get
        Set(ByVal value As Color)
            TextEdit1.BackColor = value
            Me.BackColor = value

        End Set
    End Property

    Public Property Chiave As String = "" Implements IControlloCampo.Chiave

    ''' <summary>
    ''' The backing field _Bloccato is the guard checked by TextChanged and SelectedIndexChanged.
    ''' While it is True, both return at once. The ValoreCampo and Campo setters raise it for a
    ''' short time while they change the editor from code.
    ''' </summary>
    Public Property Bloccato As Boolean = False Implements IControlloCampo.Bloccato

    Public Event CambioValore(campo As CDati.CCampoControllo) Implements IControlloCampo.CambioValore

    Public Property Obbligatorio As Boolean = False Implements IControlloCampo.Obbligatorio

    Private _ValoreCampo As Object


    ''' <summary>
    ''' BloccoMODATT becomes _Bloccato for the length of the assignment, and the previous flag is
    ''' restored afterwards. If BloccoMODATT is False, the Text assignment below fires TextChanged,
    ''' which stores the text and raises CambioValore before _ValoreCampo is set again to the same
    ''' value.
    ''' </summary>
    Public Property ValoreCampo(ByVal BloccoMODATT As Boolean) As Object Implements IControlloCampo.ValoreCampo

        Get
            Return _ValoreCampo
        End Get

        Set(ByVal value As Object)
            'Se arriva qui chiamato dalla collegato, blocco tutti gli
            '  eventi in modo che non vengono scatenati MODIT e
            '  metto Bloccato a true in modo che anche il calcolato
            '  non scateni MODIT
            Dim bBloccatoPrecedente As Boolean = _Bloccato
            _Bloccato = BloccoMODATT


            ' A value that already equals a list item is shown as it is. Any other value is
            ' resolved through RecuperaNomeUtente.
            If TextEdit1.Properties.Items.Contains(value) Then
                TextEdit1.Text = value
                _ValoreCampo = value
            Else
                Dim nomeutente As String
                nomeutente = MMain.NT.Sistema.RecuperaNomeUtente(value)

                ' An empty resolved name leaves both the editor text and the stored value as they
                ' were, so an unknown value is ignored without an error.
                If nomeutente <> "" Then
                    TextEdit1.Text = nomeutente
                    _ValoreCampo = nomeutente
                End If
            End If
            ' Restores the flag saved at entry rather than forcing False, so a field that was
            ' already locked stays locked.
            _Bloccato = bBloccatoPrecedente


        End Set

    End Property

    ''' <summary>
    ''' On disable, the background turns grey only if the container still has the default field
    ''' colour, so a custom ColoreSfondoCampo is kept. Enabling again does not reset any colour
    ''' here.
    ''' </summary>
    Public Property Editabile As Boolean Implements IControlloCampo.Editabile

        Get
            Return TextEdit1.Enabled

        End Get

        Set(ByVal value As Boolean)

            TextEdit1.Enabled = value

            'Se non è editabile, grigio lo sfondo del controllo campo
            '  Non è detto che sia grigio ed è possibile che sia bianco
            '  questo succede quando l'utente è abbastanza velcoe da
            '  chiedere un CalcolaCampiCalcolati prima che venga resettato
            '  lo sfondo del controllo (credo di aver visto qualcosa a tal proposito)

            If value = False And Me.BackColor = MMain.NT.ColoreSfondoCampo Then
                Me.TextEdit1.BackColor = MMain.NT.ColoreDisattivatoCampo
                Me.BackColor = MMain.NT.ColoreDisattivatoCampo
            End If

        End Set

    End Property

    ''' <summary>
    ''' Comes from the onlyeasy field parameter. It chooses which user list fills the dropdown and
    ''' forces the EASY check in the cloud dialog.
    ''' </summary>
    Dim SoloEasy As Boolean = False

    Private _Campo As New CDati.CCampoControllo

    ''' <summary>
    ''' The setter stores the field and, only when the onlyeasy key is present, converts its integer
    ''' to a Boolean through CONVBO. Otherwise SoloEasy keeps its earlier value. Each chosen user's
    ''' value is then appended to the existing items, and the editor is styled with the new field.
    ''' </summary>
    Public Property Campo As CDati.CCampoControllo Implements IControlloCampo.Campo

        Get

            Return _Campo

        End Get
        Set(value As CDati.CCampoControllo)
            _Campo = value

            If _Campo.Parametri.ContainsKey("onlyeasy") Then
                SoloEasy = MMain.NT.CONVBO(CType(_Campo.Parametri.Item("onlyeasy"), Integer))

            End If

            If Not SoloEasy Then
                ' Sorting the keys orders the dropdown by key, not by the display names that are
                ' added.
                Dim keys = New List(Of String)(MMain.NT.Sistema.ListaUtenti.Keys)
                keys.Sort()

                ' Locked while the items are added so that any change events raised during filling
                ' are ignored. The flag is then set to False, not to its earlier value.
                _Bloccato = True
                For Each key In keys
                    TextEdit1.Properties.Items.Add(MMain.NT.Sistema.ListaUtenti(key))
                Next
                _Bloccato = False
            Else
                Dim keys = New List(Of String)(MMain.NT.Sistema.ListaUtentiEasy.Keys)
                keys.Sort()

                _Bloccato = True
                For Each key In keys
                    TextEdit1.Properties.Items.Add(MMain.NT.Sistema.ListaUtentiEasy(key))
                Next
                _Bloccato = False
            End If

            MMain.NT.StileControlloCampoMobile(TextEdit1, LabelControl1, _Campo, Me)

        End Set
    End Property

    '----------------
    ' ElencoCampi
    '----------------
    Private _ElencoCampi As New Dictionary(Of String, CDati.CCampoControllo)
    Public Property ElencoCampi As Dictionary(Of String, CDati.CCampoControllo) Implements IControlloCampo.ElencoCampi
        Get
            Return _ElencoCampi

        End Get

        Set(value As Dictionary(Of String, CDati.CCampoControllo))

            _ElencoCampi = value

        End Set
    End Property

#End Region

    ''' <summary>
    ''' The editor and label are set up by the shared initialiser. Button index 2, the new-user
    ''' button, is hidden when there is no system or when the current user lacks admin options.
    ''' </summary>
    Public Sub New()
        InitializeComponent()

        MMain.NT.InizializzaControlloCampo(TextEdit1, LabelControl1, Me) ' Passiamo ad InzializzaControlloCampo le sole componenti grafiche, il resto ce lo opettiamo noi

        If IsNothing(MMain.NT.Sistema) OrElse Not MMain.NT.Sistema.OpzioniAdmin Then
            TextEdit1.Properties.Buttons.Item(2).Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Validation handler attached to ControllaValori of both new-user dialogs. On the first failed
    ''' rule it shows a message, sets ValoriControllati to False and returns. It sets True only
    ''' after every rule passes. It reads NOME, NOME2 (display name) and INIZIALI (initials) from
    ''' the dialog.
    ''' </summary>
    Public Sub ControllaNuovoUtenteCloud(F As FSceltaSuVGriglia)
        Dim username As String = F.Valore("NOME")
        Dim displayname As String = F.Valore("NOME2")
        Dim initials As String = F.Valore("INIZIALI")

        ' An empty NOME stops the check before the database is read.
        If username = "" Then
            MMain.FM.VisualizzaErrore(MMain.NT.TR(""))

            F.ValoriControllati = False

            Exit Sub
        End If

        Dim Tabella As DataTable
        ' Every existing local user row is loaded to collect the names already in use.
        Tabella = MMain.NT.Sistema.Tabella("SELECT * FROM so_localusers")

        Dim OldUsername As New List(Of String)

        For Each ROW As DataRow In Tabella.Rows

            ' A param value that is not valid JSON, or a DBNull that CStr cannot convert, is
            ' swallowed. param then stays Nothing and the row adds only its username.
            Dim param As JObject = Nothing
            Try
                param = JsonConvert.DeserializeObject(Of JObject)(CStr(ROW("param")))
            Catch ex As Exception
            End Try


            OldUsername.Add(CStr(ROW("username")))
            If Not IsNothing(param) Then
                ' Only the presence of the key matters here, and the out value is discarded. Empty
                ' display names and initials are not collected.
                If param.TryGetValue("display_name", Nothing) Then
                    If CStr(param("display_name")) <> "" Then
                        OldUsername.Add(CStr(param("display_name")))

                    End If
                End If

                If param.TryGetValue("initials", Nothing) Then
                    If CStr(param("initials")) <> "" Then
                        OldUsername.Add(CStr(param("initials")))

                    End If
                End If
            End If
        Next

        ' The three names of the new user must differ from one another. For example, NOME "abc"
        ' with NOME2 "abc" is rejected as DUPUSER.
        If username = displayname Or username = initials Then
            MMain.FM.VisualizzaErrore(MMain.NT.TR("DUPUSER"))

            F.ValoriControllati = False
            Exit Sub
        End If

        ' The test needs both values to be present, because two empty strings would otherwise
        ' count as a duplicate pair.
        If initials <> "" And displayname <> "" Then
            If displayname = initials Then
                MMain.FM.VisualizzaErrore(MMain.NT.TR("DUPUSER"))

                F.ValoriControllati = False
                Exit Sub
            End If
        End If

        ' Each of the three names is compared exactly, with case, against every username, display
        ' name and initials collected above. So initials "AB" already in use block a new display
        ' name "AB", but do not block "ab".
        If OldUsername.Contains(username) Or OldUsername.Contains(displayname) Or OldUsername.Contains(initials) Then
            MMain.FM.VisualizzaErrore(MMain.NT.TR("DUPUSER"))
            F.ValoriControllati = False
            Exit Sub
        End If

        ' Only the local user's dialog asks for the password twice.
        If Not MMain.NT.Sistema.Cloud AndAlso CStr(F.Valore("P1")) <> CStr(F.Valore("P2")) Then
            ' In the cloud dialog, P1 is the category row and there is no P2. This is why the
            ' Cloud test is evaluated first.
            MMain.FM.VisualizzaErrore(MMain.NT.TR("NOMATCHPASSWORD"))
            F.ValoriControllati = False
            Exit Sub
        End If

        F.ValoriControllati = True
    End Sub


#Region "MODI DEI CONTROLLI"


    Private _Etichetta As String = ""

    ''' <summary>
    ''' The star is added according to Obbligatorio at the moment of assignment, so Obbligatorio
    ''' must be set before Etichetta. The getter then returns the text with the star. A blank or
    ''' all-space label hides LabelControl1, but a mandatory field turns "" into "*", which keeps
    ''' the label visible. A later non-blank label does not show it again.
    ''' </summary>
    Public Property Etichetta As String Implements IControlloCampo.Etichetta

        Get
            Return _Etichetta
        End Get

        Set(ByVal value As String)


            _Etichetta = value

            'Se il campo è obbligatorio aggiungo * all'etichetta
            If _Obbligatorio = True Then _Etichetta = _Etichetta & "*"

            LabelControl1.Text = _Etichetta

            '--------------------------------------------------------------------
            ' Se l'etichetta contiene spazi la nascondo (dall'editor campi mobile)
            '--------------------------------------------------------------------
            If Trim(_Etichetta) = "" Then LabelControl1.Visible = False

        End Set

    End Property

    ''' <summary>
    ''' Unlike Visualizzabile, this sets the control's real Visible property.
    ''' </summary>
    Public Property VisibleC As Boolean Implements IControlloCampo.VisibleC
        Get
            Return Visible
        End Get

        Set(value As Boolean)
            Visible = value
        End Set
    End Property

#End Region

#Region " Resize "

    ''' <summary>
    ''' Every resize hands the layout of the editor and label to the shared routine.
    ''' </summary>
    Private Sub CTesto_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize

        MMain.NT.RidimensionaCampo(TextEdit1, LabelControl1, Me)

    End Sub

#End Region

    ''' <summary>
    ''' Passes the scroll container set through ContenitoreScroll, together with this control and
    ''' its editor, to the shared focus routine.
    ''' </summary>
    Private Sub TextEdit1_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextEdit1.GotFocus

        MMain.NT.FocusCampo(Me, TextEdit1, _ContenitoreScroll)

    End Sub

    ''' <summary>
    ''' Clicking the label moves focus to the editor only while the editor is visible.
    ''' </summary>
    Private Sub LabelControl1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LabelControl1.Click
        If TextEdit1.Visible = True Then
            TextEdit1.Focus()
        End If
    End Sub

    ''' <summary>
    ''' On leaving, the container's background takes the editor's appearance colour, which undoes
    ''' any change the focus routine made to the frame.
    ''' </summary>
    Private Sub TextEdit1_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextEdit1.Leave
        Me.BackColor = TextEdit1.Properties.Appearance.BackColor

    End Sub

    ''' <summary>
    ''' Picking an item confirms the field through CampoConfermato, unless the field is locked.
    ''' </summary>
    Private Sub TextEdit1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles TextEdit1.SelectedIndexChanged
        ' Se è bloccato esco subito
        If _Bloccato = True Then Exit Sub
        MMain.NT.CampoConfermato(_Dettaglio, Campo, True)
    End Sub

    ''' <summary>
    ''' Runs for typing and for list picks alike. The stored value is the visible text, meaning a
    ''' display name and not a key, and it is written into the bound Campo before CambioValore is
    ''' raised.
    ''' </summary>
    Private Sub TextEdit1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextEdit1.TextChanged

        ' Se è bloccato esco subito
        If _Bloccato = True Then Exit Sub

        _ValoreCampo = TextEdit1.Text
        Campo(False) = _ValoreCampo
        RaiseEvent CambioValore(Campo)

    End Sub

    Private Sub TextEdit1_ButtonPressed(sender As Object, e As ButtonPressedEventArgs) Handles TextEdit1.ButtonPressed
        ' Button index 1 clears the text. Unless the field is locked, TextChanged then stores ""
        ' and raises CambioValore.
        If e.Button.Index = 1 Then
            TextEdit1.Text = ""
            Return
        End If

        ' Button index 2 creates a new user. MMain.Errore is reset first, so any message shown
        ' afterwards comes from this attempt.
        If e.Button.Index = 2 Then
            MMain.Errore.Reset()

            Try

                ' In cloud mode the account is created on the server first, and its answer is then
                ' copied into the local tables.
                If MMain.NT.Sistema.Cloud Then

                    Dim fresp As FSceltaSuVGriglia = New FSceltaSuVGriglia

                    fresp.Text = MMain.NT.TR("NEWUSERCLOUD")
                    AddHandler fresp.ControllaValori, AddressOf ControllaNuovoUtenteCloud

                    ' In this dialog NOME is the mail address, P1 the category, NOME2 the display
                    ' name and INIZIALI the initials. ControllaNuovoUtenteCloud reads the same
                    ' keys.
                    fresp.AggiungiRiga(MMain.NT.TR("ADDRESSMAIL2"), "NOME", FSceltaSuVGriglia.TipoRiga.Testo, Nothing)
                    fresp.AggiungiRiga(MMain.NT.TR("CATEGORY"), "P1", FSceltaSuVGriglia.TipoRiga.CategorieUtenti, Nothing)
                    fresp.AggiungiRiga(MMain.NT.TR("NAME"), "NOME2", FSceltaSuVGriglia.TipoRiga.Testo, Nothing)
                    fresp.AggiungiRiga(MMain.NT.TR("INITIALS"), "INIZIALI", FSceltaSuVGriglia.TipoRiga.Testo, Nothing)
                    Dim easyEditor = fresp.AggiungiRiga(MMain.NT.TR("OPTIONEASY"), "EASY", FSceltaSuVGriglia.TipoRiga.Check, Nothing)
                    ' A field limited to easy users can only create easy users, so the check is
                    ' set to 1 and locked.
                    If SoloEasy Then
                        easyEditor.Properties.Value = 1
                        easyEditor.Properties.ReadOnly = True
                    End If

                    fresp.Height = 260
                    fresp.ShowDialog()

                    ' Closing the dialog with X ends the action without writing anything.
                    If fresp.ChiusoConX Then Exit Sub

                    ' The chosen categories are turned into the bitwise value sent to the server.
                    Dim Categories = MMain.DB.GeneraBitWiseCategorieUtenti(MMain.NT.Sistema, fresp.Valore("P1"))

                    ' The same dictionary is sent to the server and, serialised to JSON, saved as
                    ' the param column. ControllaNuovoUtenteCloud later reads display_name and
                    ' initials back from that column.
                    Dim customuserparam = New Dictionary(Of String, Object)

                    customuserparam.Add("is_user", 0)
                    customuserparam.Add("is_admin", 0)

                    customuserparam.Add("easy", CInt(fresp.Valore("EASY")))

                    customuserparam.Add("display_name", CStr(fresp.Valore("NOME2")))
                    customuserparam.Add("initials", CStr(fresp.Valore("INIZIALI")))

                    Dim sincro As New CSincro
                    ' The address is lowercased before it is sent. A Nothing result means the
                    ' server call failed, and the message shown is taken from MMain.Errore.
                    Dim nd = sincro.AggiungiAccountOspite(MMain.NT.AccountMCP.Item(MMain.NT.AccountAttuale), MMain.NT.Sistema, LCase(fresp.Valore("NOME")), Categories, customuserparam, MMain.Errore)

                    If IsNothing(nd) Then
                        MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)

                        Exit Sub
                    End If

                    ' Without user_grant there is no id, email or password to save, so the method
                    ' exits without a message and writes no local rows.
                    Dim ugr = CType(nd("user_grant"), JObject)

                    If IsNothing(ugr) Then

                        Exit Sub
                    End If


                    ' The JSON text goes through CONVAP, like every other value placed between
                    ' quotes in these statements.
                    Dim paramsave = MMain.NT.CONVAP(JsonConvert.SerializeObject(customuserparam))

                    'inserisce i nuovi dati nel database locale
                    If Not MMain.NT.Sistema.EseguiSQL("DELETE FROM so_localusers WHERE gguid='" & MMain.NT.CONVAP(nd("gguid")) & "'", MMain.Errore, "283", False) Then
                        MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)

                        Exit Sub

                    End If
                    If Not MMain.NT.Sistema.EseguiSQL("DELETE FROM so_users WHERE gguid='" & MMain.NT.CONVAP(nd("gguid")) & "'", MMain.Errore, "284", False) Then
                        MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)

                        Exit Sub

                    End If


                    ' One ind value is taken and used for both the so_localusers row and the
                    ' so_users row.
                    Dim ind As String = MMain.DB.RecuperaIND("so_localusers", MMain.NT.Sistema).ToString

                    ' The insert writes only the key columns: usercloud 1, the creating user in
                    ' utc and NTID in tidc. The UPDATE that follows fills in the rest.
                    If Not MMain.NT.Sistema.EseguiSQL("INSERT INTO so_localusers(gguid, ind,[param],usercloud,utc,tidc) VALUES ('" & MMain.NT.CONVAP(CStr(nd("gguid"))) & "'," & ind & ",'" & paramsave & "',1,'" & MMain.NT.CONVAP(MMain.NT.Sistema.NomeUtente) & "'," & MMain.NT.NTID() & ")", MMain.Errore, "285", False) Then
                        MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)

                        Exit Sub

                    End If

                    ' The remaining columns come from the server answer. tid is tid_sync, username
                    ' and usermail are both the user_grant email, id is the user_grant id,
                    ' password_hash is the server password, and categories is the server's value
                    ' rather than the locally computed one.
                    Dim sql As String = "UPDATE so_localusers SET tid=" & nd("tid_sync").ToString & ","
                    sql &= "eli=0,"
                    sql &= "arc=0,"
                    sql &= "uta='',exp='',gguidp='',tap='',dsp='',dsc='',dsq1=0,dsq2=0,"
                    sql &= "ut='" & MMain.NT.CONVAP(MMain.NT.Sistema.NomeUtente) & "',"
                    sql &= "username='" & MMain.NT.CONVAP(CStr(ugr("email"))) & "',"
                    sql &= "optionsadmin=0,"
                    sql &= "optionsbase=0,"
                    sql &= "usermail='" & MMain.NT.CONVAP(CStr(ugr("email"))) & "',"
                    sql &= "color=-1,"
                    sql &= "id=" & CSng(ugr("id")).ToString & ","
                    sql &= "password_hash='" & MMain.NT.CONVAP(CStr(ugr("password"))) & "',"
                    sql &= "categories=" & CStr(nd("categories")) & " WHERE gguid='" & MMain.NT.CONVAP(CStr(nd("gguid"))) & "'"

                    If Not MMain.NT.Sistema.EseguiSQL(sql, MMain.Errore, "286", False) Then
                        MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)

                        Exit Sub

                    End If


                    'nuovo utente
                    If Not MMain.NT.Sistema.EseguiSQL("INSERT INTO so_users(gguid,tid, ind,[param],eli,arc,ut,id,admin,categories,[username],[password_hash]) VALUES ('" & MMain.NT.CONVAP(CStr(nd("gguid"))) & "'," & nd("tid_sync").ToString & "," & ind & ",'" & paramsave & "',0,0,''," &
                         CSng(ugr("id")).ToString & ",0," & nd("categories").ToString & ",'" & MMain.NT.CONVAP(CStr(ugr("email"))) & "','" & MMain.NT.CONVAP(CStr(ugr("password"))) & "')", MMain.Errore, "287", False) Then
                        ' A failure here leaves the so_localusers row already written, because the
                        ' statements run one by one without a rollback.
                        MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)

                        Exit Sub

                    End If

                    ' After both tables hold the user, the so_users entry keyed as "*" followed by
                    ' the server id is passed to SalvainSyncBOX.
                    MMain.DB.SalvainSyncBOX(MMain.NT.Sistema, "so_users", "*" & ugr("id").ToString(), 0)

                    ' The shown name is the display name, else the initials, else the lowercased
                    ' address. For example, an empty NOME2 with INIZIALI "XY" shows "XY".
                    Dim nomevisualizzato As String = ""
                    If CStr(fresp.Valore("NOME2")) <> "" Then nomevisualizzato = CStr(fresp.Valore("NOME2"))
                    If nomevisualizzato = "" AndAlso CStr(fresp.Valore("INIZIALI")) <> "" Then nomevisualizzato = CStr(fresp.Valore("INIZIALI"))
                    If nomevisualizzato = "" Then nomevisualizzato = LCase(fresp.Valore("NOME"))

                    ' The field is not locked here, so setting Text fires TextChanged, which
                    ' stores the name and raises CambioValore.
                    TextEdit1.Properties.Items.Add(nomevisualizzato)
                    TextEdit1.Text = nomevisualizzato

                    ' The system user list is reloaded. On failure the options page refresh and
                    ' the scripts are skipped.
                    If Not MMain.NT.Sistema.CaricaListaUtenti(MMain.Errore) Then
                        MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)

                        Exit Sub

                    End If

                    ' If the options page is open, its user editor is reloaded too, so it shows
                    ' the new user.
                    If Not IsNothing(MMain.FM.PaginaOpzioni) Then
                        MMain.FM.PaginaOpzioni.CEditorUtenti1.CaricaUtenti(MMain.Errore)
                    End If


                    ' Every script registered under this key gets the new user's data in its
                    ' datauser global and is run. A script that fails shows its error, and the
                    ' loop goes on to the next one.
                    If MMain.NT.Sistema.IndiceScriptLUA.ContainsKey("**" & NomeProgramma & "-" & 46) Then
                        For Each tmpscript As CLUA.CScriptLUA In MMain.NT.Sistema.IndiceScriptLUA.Item("**" & NomeProgramma & "-" & 46)

                            DirectCast(tmpscript.Script.Globals("datauser"), CLUA.DataUser)._iduser = CInt(CSng(ugr("id")))
                            DirectCast(tmpscript.Script.Globals("datauser"), CLUA.DataUser)._username = CStr(ugr("email"))
                            DirectCast(tmpscript.Script.Globals("datauser"), CLUA.DataUser)._usercategory = Categories
                            DirectCast(tmpscript.Script.Globals("datauser"), CLUA.DataUser)._usereasy = CType(fresp.Valore("EASY"), Integer)
                            DirectCast(tmpscript.Script.Globals("datauser"), CLUA.DataUser)._userinitials = CStr(fresp.Valore("INIZIALI"))
                            DirectCast(tmpscript.Script.Globals("datauser"), CLUA.DataUser)._userdisplayname = CStr(fresp.Valore("NOME2"))

                            If Not MMain.LUA.Esegui(tmpscript, MMain.Errore, True) Then
                                MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)

                            End If
                        Next
                    End If
                Else

                    'Aggiunta contatto

                    Dim fresp2 As FSceltaSuVGriglia = New FSceltaSuVGriglia

                    ' In local mode no server is involved. The user is written only to
                    ' so_localusers, and no so_users row and no SyncBOX entry are created.
                    fresp2.Text = MMain.NT.TR("NEWLOCALUSER")
                    ' The same validator is used. Here P1 and P2 are the two password rows, which
                    ' it compares, and P3 is the category.
                    AddHandler fresp2.ControllaValori, AddressOf ControllaNuovoUtenteCloud

                    'nuova funzionalità newuser cconnect
                    fresp2.AggiungiRiga(MMain.NT.TR("USERNAME"), "NOME", FSceltaSuVGriglia.TipoRiga.Testo, Nothing)
                    fresp2.AggiungiRiga(MMain.NT.TR("PASSWORD"), "P1", FSceltaSuVGriglia.TipoRiga.Password, Nothing)
                    fresp2.AggiungiRiga(MMain.NT.TR("REPEATPASSWORD"), "P2", FSceltaSuVGriglia.TipoRiga.Password, Nothing)
                    fresp2.AggiungiRiga(MMain.NT.TR("CATEGORY"), "P3", FSceltaSuVGriglia.TipoRiga.CategorieUtenti, Nothing)
                    fresp2.AggiungiRiga(MMain.NT.TR("NAME"), "NOME2", FSceltaSuVGriglia.TipoRiga.Testo, Nothing)
                    fresp2.AggiungiRiga(MMain.NT.TR("INITIALS"), "INIZIALI", FSceltaSuVGriglia.TipoRiga.Testo, Nothing)

                    fresp2.Height = 250

                    fresp2.ShowDialog()

                    If fresp2.ChiusoConX Then Exit Sub

                    ' Local users are always saved with easy set to 0.
                    Dim descrizione As JObject = New JObject
                    descrizione.Add("is_user", 0)
                    descrizione.Add("is_admin", 0)
                    descrizione.Add("easy", 0)

                    descrizione.Add("display_name", CStr(fresp2.Valore("NOME2")))
                    descrizione.Add("initials", CStr(fresp2.Valore("INIZIALI")))


                    Dim paramsave As String = MMain.NT.CONVAP(JsonConvert.SerializeObject(descrizione))
                    Dim bit = MMain.DB.GeneraBitWiseCategorieUtenti(MMain.NT.Sistema, fresp2.Valore("P3"))

                    Dim IND As String = MMain.DB.RecuperaIND("so_localusers", MMain.NT.Sistema).ToString()

                    ' The new id is one more than the highest id among local rows (usercloud 0),
                    ' in any row order, and at least 1. For example, local ids 1 and 4 plus a
                    ' cloud id 90 give 5.
                    Dim id As Single = 1
                    Dim Tabella As DataTable

                    Tabella = MMain.NT.Sistema.Tabella("select * from so_localusers")

                    For Each ROW As DataRow In Tabella.Rows
                        If (ROW("id") >= id) And (ROW("usercloud") = 0) Then id = ROW("id") + 1
                    Next

                    ' A fresh GUID identifies the row, and the UPDATE below finds the row by it.
                    Dim GGUIDUSER = System.Guid.NewGuid.ToString()

                    If Not MMain.NT.Sistema.EseguiSQL("INSERT INTO so_localusers(gguid, ind,[param],usercloud,utc,tidc) VALUES ('" & GGUIDUSER & "'," & IND & ",'" & paramsave & "',0,'" & MMain.NT.CONVAP(MMain.NT.Sistema.NomeUtente) & "'," & CStr(MMain.NT.NTID()) & ")", MMain.Errore, "285", False) Then
                        MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)

                        Exit Sub

                    End If

                    ' Local rows take NTID as tid, an empty usermail, the typed name as username
                    ' and the password converted by ConvertiPassWordPHP.
                    Dim sql As String = "UPDATE so_localusers SET tid=" & MMain.NT.NTID().ToString & ","
                    sql &= "eli=0,"
                    sql &= "arc=0,"
                    sql &= "uta='',exp='',gguidp='',tap='',dsp='',dsc='',dsq1=0,dsq2=0,"
                    sql &= "ut='" & MMain.NT.CONVAP(MMain.NT.Sistema.NomeUtente) & "',"
                    sql &= "username='" & MMain.NT.CONVAP(CStr(fresp2.Valore("NOME"))) & "',"
                    sql &= "optionsadmin=0,"
                    sql &= "optionsbase=0,"
                    sql &= "usermail='',"
                    sql &= "color=-1,"
                    sql &= "id=" & id.ToString & ","
                    sql &= "password_hash='" & MMain.NT.ConvertiPassWordPHP(CStr(fresp2.Valore("P1"))) & "',"
                    sql &= "categories=" & bit & " WHERE gguid='" & GGUIDUSER & "'"


                    If Not MMain.NT.Sistema.EseguiSQL(sql, MMain.Errore, "286", False) Then
                        MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)

                        Exit Sub

                    End If

                    ' Uses the same choice of shown name as the cloud branch, and setting Text
                    ' again raises CambioValore.
                    Dim nomevisualizzato As String = ""
                    If CStr(fresp2.Valore("NOME2")) <> "" Then nomevisualizzato = CStr(fresp2.Valore("NOME2"))
                    If nomevisualizzato = "" AndAlso CStr(fresp2.Valore("INIZIALI")) <> "" Then nomevisualizzato = CStr(fresp2.Valore("INIZIALI"))
                    If nomevisualizzato = "" Then nomevisualizzato = LCase(fresp2.Valore("NOME"))

                    TextEdit1.Properties.Items.Add(nomevisualizzato)

                    '---------------------------------------

                    TextEdit1.Text = nomevisualizzato

                    ' Reloads the user list and the options page as the cloud branch does, so the
                    ' new local user appears in both.
                    If Not MMain.NT.Sistema.CaricaListaUtenti(MMain.Errore) Then
                        MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)

                        Exit Sub

                    End If

                    If Not IsNothing(MMain.FM.PaginaOpzioni) Then
                        MMain.FM.PaginaOpzioni.CEditorUtenti1.CaricaUtenti(MMain.Errore)
                    End If

                    ' The scripts receive the computed local id, the typed name, the category bits
                    ' and easy as False.
                    If MMain.NT.Sistema.IndiceScriptLUA.ContainsKey("**" & NomeProgramma & "-" & 46) Then
                        For Each tmpscript As CLUA.CScriptLUA In MMain.NT.Sistema.IndiceScriptLUA.Item("**" & NomeProgramma & "-" & 46)

                            DirectCast(tmpscript.Script.Globals("datauser"), CLUA.DataUser)._iduser = id
                            DirectCast(tmpscript.Script.Globals("datauser"), CLUA.DataUser)._username = CStr(fresp2.Valore("NOME"))
                            DirectCast(tmpscript.Script.Globals("datauser"), CLUA.DataUser)._usercategory = bit
                            DirectCast(tmpscript.Script.Globals("datauser"), CLUA.DataUser)._usereasy = CBool(0)
                            DirectCast(tmpscript.Script.Globals("datauser"), CLUA.DataUser)._userinitials = CStr(fresp2.Valore("INIZIALI"))
                            DirectCast(tmpscript.Script.Globals("datauser"), CLUA.DataUser)._userdisplayname = CStr(fresp2.Valore("NOME2"))

                            If Not MMain.LUA.Esegui(tmpscript, MMain.Errore, True) Then
                                MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)

                            End If
                        Next
                    End If
                End If

            Catch ex As Exception
                ' Any exception in either branch is recorded in MMain.Errore under code E332B and
                ' shown. Rows written before the exception stay in place.
                MMain.Errore.CodiceErrore = "E332B"
                MMain.Errore.MessaggioErrore = ex.Message

                MMain.FM.VisualizzaErrore(ex.Message)

            End Try

        End If

    End Sub

End Class
