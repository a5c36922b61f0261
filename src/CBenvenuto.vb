' Builds a welcome page that fills itself from the welcome settings in NT.Sistema and lets the
' user start configured actions from it. On Load, Crea sets up a picture, a title, a description,
' up to two action buttons and up to five boxes, then sizes the layout tables so that empty parts
' collapse to zero. Both buttons pass their configured action and parameter to EseguiAzione, which
' runs each TipoAzione value. The boxes receive a reference to this page through PaginaBenvenuto.
' The page carries no table or data, so most IPagina members return fixed values and ignore what
' they are given.
Imports System.IO
Imports DevExpress.XtraBars
Imports DevExpress.XtraEditors

Friend Class CBenvenuto
    Inherits System.Windows.Forms.UserControl
    Implements Zenrerex.IPagina

    Public Sub New()

        ' Chiamata richiesta dalla finestra di progettazione.
        InitializeComponent()
        ' Aggiungere le eventuali istruzioni di inizializzazione dopo la chiamata a InitializeComponent().
        Me.BackColor = ColoreSfondoBenvenuto
        ' Crea sets this visibility again on Load, so the check box follows BloccaVediBenvenuto
        ' even if the setting changes after construction.
        Me.CheckEdit1.Text = NT.TR("HIDENEXTSTART")
        Me.CheckEdit1.Visible = Not NT.Sistema.BloccaVediBenvenuto
    End Sub

    Private _VisualizzaTabella As Boolean = True
    ''' <summary>
    ''' The welcome page has no table behind it, so this always returns Nothing.
    ''' </summary>
    Public ReadOnly Property Tabella() As CTabella Implements IPagina.Tabella
        Get
            Return Nothing
        End Get
    End Property

    Public Property VisualizzaTabella() As Boolean Implements IPagina.VisualizzaTabella
        Get
            Return _VisualizzaTabella
        End Get
        Set(ByVal value As Boolean)
            _VisualizzaTabella = value
        End Set
    End Property

    ''' <summary>
    ''' Cestino and NumeroArchivio always read 0, and Editabile always reads True; their setters
    ''' discard the value.
    ''' </summary>
    Public Property Cestino() As Integer Implements IPagina.Cestino
        Get
            Return 0
        End Get
        Set(value As Integer)

        End Set
    End Property

    Public Property Editabile() As Boolean Implements IPagina.Editabile
        Get
            Return True
        End Get
        Set(value As Boolean)

        End Set
    End Property

    Public Property NumeroArchivio() As Integer Implements IPagina.NumeroArchivio
        Get
            Return 0
        End Get
        Set(value As Integer)

        End Set
    End Property
    Public Property PaginaTAB() As DevExpress.XtraTab.XtraTabPage = Nothing Implements IPagina.PaginaTAB

    Public Property TipoModulo() As CDati.TipoModulo = CDati.TipoModulo.Nessuno Implements IPagina.TipoModulo

    Public Property VoceMenu() As FMain.CVoceMenu = Nothing Implements IPagina.VoceMenu

    Public Sub PremoBottonePOP(ByVal sender As System.Object, ByVal e As ItemClickEventArgs) Implements IPagina.PremoBottonePOP
    End Sub

    ''' <summary>
    ''' Loading data is a no-op that always reports success, whatever SQL is passed.
    ''' </summary>
    Public Function CaricaDati(ByVal StringaSQL As String, ByRef errore As CPocketSell.CErrore) As Boolean Implements IPagina.CaricaDati
        Return True
    End Function
    ''' <summary>
    ''' Fills every part of the page from NT.Sistema and sizes TableLayoutPanel1, 2 and 3 to match;
    ''' any exception stops the setup where it occurs and is shown as a message.
    ''' </summary>
    Public Sub Crea()
        Try
            TableLayoutPanel2.BackColor = NT.Sistema.ColoreSfondoBenvenuto
            'Foto
            Dim FotoPresente As Boolean = False
            ' Index 0 means a custom picture file named welcome; any other index takes element 1
            ' of that entry in DB.ImmaginiBenvenuto.
            If NT.Sistema.IndiceImmagineBenvenuto = 0 Then
                Dim FileByte As Byte() = DB.RecuperaFile(NT.Sistema, "*welcome*", "welcome")
                If Not IsNothing(FileByte) Then
                    Dim MS As New System.IO.MemoryStream(FileByte)
                    PictureBox1.Image = Image.FromStream(MS)
                    FotoPresente = True
                End If
            Else
                PictureBox1.Image = DB.ImmaginiBenvenuto(NT.Sistema.IndiceImmagineBenvenuto)(1)
                FotoPresente = True
            End If

            ' With no picture, column 0 is set to width 0 so the text column gets the space.
            If Not FotoPresente Then
                TableLayoutPanel2.ColumnStyles(0).Width = 0
            End If

            Me.Label1.Text = NT.TRD(NT.Sistema.TitoloBenvenuto)
            Me.Label1.ForeColor = NT.Sistema.ColoreTitoloBenvenuto

            Me.Label2.Text = NT.TRD(NT.Sistema.DescrizioneBenvenuto)
            Me.Label2.ForeColor = NT.Sistema.ColoreDescrizioneBenvenuto

            Me.CheckEdit1.Visible = Not NT.Sistema.BloccaVediBenvenuto
            'Pulsante
            If NT.Sistema.AzionePulsanteBenvenuto = CBoxBenvenuto.TipoAzione.Nessuna Then
                SimpleButton2.Visible = False
            Else
                Dim dimensione As Size
                'Sistemo Larghezza pulsante
                dimensione = TextRenderer.MeasureText(NT.Sistema.TestoPulsanteBenvenuto, SimpleButton2.Appearance.Font)
                If dimensione.Width = 0 Then
                    SimpleButton2.Visible = False
                Else
                    SimpleButton2.Text = NT.TRD(NT.Sistema.TestoPulsanteBenvenuto)
                    SimpleButton2.Width = dimensione.Width + 40
                    SimpleButton2.Appearance.BackColor = NT.Sistema.ColorePulsanteBenvenuto
                    SimpleButton2.Appearance.ForeColor = NT.Sistema.ColoreTestoPulsanteBenvenuto
                    SimpleButton2.Visible = True
                End If
            End If

            'Pulsante1
            If NT.Sistema.AzionePulsanteBenvenuto2 = CBoxBenvenuto.TipoAzione.Nessuna Then
                SimpleButton1.Visible = False
            Else
                Dim dimensione As Size
                'Sistemo Larghezza pulsante
                dimensione = TextRenderer.MeasureText(NT.Sistema.TestoPulsanteBenvenuto2, SimpleButton1.Appearance.Font)
                If dimensione.Width = 0 Then
                    SimpleButton1.Visible = False
                Else
                    SimpleButton1.Text = NT.TRD(NT.Sistema.TestoPulsanteBenvenuto2)
                    SimpleButton1.Width = dimensione.Width + 40
                    SimpleButton1.Appearance.BackColor = NT.Sistema.ColorePulsanteBenvenuto2
                    SimpleButton1.Appearance.ForeColor = NT.Sistema.ColoreTestoPulsanteBenvenuto2
                    SimpleButton1.Visible = True
                End If
            End If

            Dim BoxPresente As Boolean = False
            CBoxBenvenuto1.PaginaBenvenuto = Me
            CBoxBenvenuto2.PaginaBenvenuto = Me
            CBoxBenvenuto3.PaginaBenvenuto = Me
            CBoxBenvenuto4.PaginaBenvenuto = Me
            CBoxBenvenuto5.PaginaBenvenuto = Me
            ' Numero is the position of the box in BoxBenvenuto; Esistenti counts only the boxes
            ' that have a title or a description.
            Dim Numero As Integer = 0
            Dim Esistenti As Integer = 0
            Dim PannelloAttuale As PanelControl = Nothing
            Dim BoxAttuale As CBoxBenvenuto = Nothing
            For Each Box As Newtonsoft.Json.Linq.JObject In NT.Sistema.BoxBenvenuto

                ' Positions 0 to 4 map to PanelControl3, 2, 4, 6 and 5 in that order, each paired
                ' with CBoxBenvenuto1 to 5.
                Select Case Numero
                    Case 0
                        PannelloAttuale = Me.PanelControl3
                        BoxAttuale = CBoxBenvenuto1
                    Case 1
                        PannelloAttuale = Me.PanelControl2
                        BoxAttuale = CBoxBenvenuto2
                    Case 2
                        PannelloAttuale = Me.PanelControl4
                        BoxAttuale = CBoxBenvenuto3
                    Case 3
                        PannelloAttuale = Me.PanelControl6
                        BoxAttuale = CBoxBenvenuto4
                    Case 4
                        PannelloAttuale = Me.PanelControl5
                        BoxAttuale = CBoxBenvenuto5
                End Select

                ' A box whose T and D are both empty hides its panel and is neither counted nor
                ' filled.
                If Box("T").ToString() = "" And Box("D").ToString() = "" Then
                    PannelloAttuale.Visible = False
                Else
                    PannelloAttuale.Visible = True
                    BoxPresente = True
                    Esistenti += 1
                    BoxAttuale.Label1.Text = NT.TRD(Box("T").ToString())
                    BoxAttuale.Label2.Text = NT.TRD(Box("D").ToString())
                    If Box("I").ToObject(Of Integer)() = 0 Then
                        Dim FileByte As Byte() = DB.RecuperaFile(NT.Sistema, "*welcome*", "welcome" & (Numero + 1).ToString)
                        If Not IsNothing(FileByte) Then
                            Dim Immagine = Image.FromStream(New MemoryStream(FileByte))
                            ' Custom images of 140 pixels or more in either dimension are scaled
                            ' to DimensioneThumb on both sides; smaller ones are shown as they
                            ' are.
                            If Immagine.Height >= 140 Or Immagine.Width >= 140 Then
                                Immagine = NT.ScalaImmagine(Immagine, NT.Sistema.DimensioneThumb, NT.Sistema.DimensioneThumb, False)
                            End If
                            BoxAttuale.PictureBox1.Image = Immagine
                        Else
                            ' With no custom file, the box falls back to element 3 of icon entry
                            ' 0, centred.
                            BoxAttuale.PictureBox1.Image = DB.TipiIconeMenu(Box("I").ToObject(Of Integer)())(3)
                            BoxAttuale.PictureBox1.SizeMode = PictureBoxSizeMode.CenterImage
                        End If
                    Else
                        BoxAttuale.PictureBox1.Image = DB.TipiIconeMenu(Box("I").ToObject(Of Integer)())(3)
                        BoxAttuale.PictureBox1.SizeMode = PictureBoxSizeMode.CenterImage
                    End If
                    BoxAttuale.LinkVideo = Box("LV").ToString()
                    BoxAttuale.LinkGuida = Box("LG").ToString()
                    ' SistemaBottoni runs only after LinkVideo and LinkGuida are set.
                    BoxAttuale.SistemaBottoni()

                    ' The action and its parameter are stored on the box, paired with this page
                    ' through PaginaBenvenuto.
                    BoxAttuale.Azione = Box("A").ToObject(Of Integer)
                    BoxAttuale.Parametro = Box("P").ToString

                End If

                Numero += 1
            Next

            ' The text column is set to width 0 only when the title, the description and
            ' LinkPulsanteBenvenuto are all empty.
            If Label1.Text = "" And Label2.Text = "" And NT.Sistema.LinkPulsanteBenvenuto = "" Then
                TableLayoutPanel2.ColumnStyles(1).Width = 0
            Else
                TableLayoutPanel2.ColumnStyles(1).Width = 50
            End If
            If Not BoxPresente Then
                TableLayoutPanel1.RowStyles(1).Height = 0
            Else
                TableLayoutPanel1.RowStyles(1).Height = 300
                ' Each counted box gets an equal share of 100, rounded to an integer, so 3 boxes
                ' give 33 each and columns 3 and 4 are set to 0; Esistenti is at least 1 here
                ' because BoxPresente is True.
                Dim Larg As Integer = 100 / Esistenti
                For i As Integer = 0 To Esistenti - 1
                    TableLayoutPanel3.ColumnStyles(i).Width = Larg
                Next
                If Esistenti < 5 Then
                    For i As Integer = Esistenti To 4
                        TableLayoutPanel3.ColumnStyles(i).Width = 0
                    Next
                End If
            End If
        Catch ex As Exception
            FM.VisualizzaErrore(ex.Message)
        End Try
    End Sub
    Private Sub CBenvenuto_Load(sender As Object, e As EventArgs) Handles Me.Load
        Crea()
    End Sub
    Private Sub SimpleButton2_Click(sender As Object, e As EventArgs) Handles SimpleButton2.Click
        EseguiAzione(NT.Sistema.AzionePulsanteBenvenuto, NT.Sistema.ParametroPulsanteBenvenuto)
    End Sub

    Private Sub SimpleButton1_Click(sender As Object, e As EventArgs) Handles SimpleButton1.Click
        EseguiAzione(NT.Sistema.AzionePulsanteBenvenuto2, NT.Sistema.ParametroPulsanteBenvenuto2)
    End Sub

    Private Sub CheckEdit1_CheckedChanged(sender As Object, e As EventArgs) Handles CheckEdit1.CheckedChanged
        ' The check box means hide at next start, so VediBenvenuto is its inverse and is saved at
        ' once.
        NT.Sistema.VediBenvenuto = Not CheckEdit1.Checked
        If Not NT.Sistema.SalvaSettaggiSO(Errore) Then
            FM.VisualizzaErrore(Errore.MessaggioErrore)
        End If
    End Sub
    ''' <summary>
    ''' Runs one welcome action with its text parameter. Actions that need a parameter do nothing
    ''' when it is empty, and any exception is shown as a message.
    ''' </summary>
    Public Sub EseguiAzione(Azione As CBoxBenvenuto.TipoAzione, Parametro As String)
        Try
            Select Case Azione
                Case CBoxBenvenuto.TipoAzione.NuovoDatabase
                    ' Changing database is refused while any menu element is open or when admin
                    ' options are off.
                    If Not IsNothing(FM.MenuAperti) AndAlso FM.MenuAperti.Elements.Count > 0 Then
                        FM.VisualizzaErrore(NT.TR("CLOSECARDCHANGEDB"))
                        Exit Sub
                    End If
                    If Not NT.Sistema.OpzioniAdmin Then
                        FM.VisualizzaErrore(NT.TR("NOADDTEMPLATEADMIN"))
                        Exit Sub
                    End If

                    Dim FStart As New FStart
                    FStart.SAccount = NT.AccountMCP(NT.AccountAttuale)
                    FStart.Storia = FStart.TipoStoria.AggiungiTemplate
                    FStart.ShowDialog()

                    ' The options page, if open, reloads its database list after the dialog, even
                    ' when no new database was chosen.
                    If Not IsNothing(FM.PaginaOpzioni) AndAlso Not FM.PaginaOpzioni.CEditorDataBase1.CaricaDataBase(Errore) Then
                        FM.VisualizzaErrore(Errore.MessaggioErrore)
                    End If

                    If Not IsNothing(FStart.SSistema) Then
                        If NT.CBOX(NT.TR("OPENDATABASE"), FMessaggio.TipoPulsanti.SINO, FMessaggio.TipoIcona.Domanda, "OK") = FMessaggio.TipoMessaggio.No Then Exit Sub

                        For Each tab As DevExpress.XtraTab.XtraTabPage In FM.ContenitoreTAB.TabPages
                            ' Before switching, every tab whose first control is a CDashBoard
                            ' saves its dashboard for the current user.
                            If TypeOf tab.Controls.Item(0) Is CDashBoard Then
                                CType(tab.Controls.Item(0), CDashBoard).SalvaDashBoard(NT.Sistema.NomeUtente, True)
                            End If
                        Next

                        NT.Sistema.SalvaSettaggi(Errore)
                        NT.Sistema.SalvaSettaggiSO(Errore)

                        ' The new database is opened before the current one is touched, so a
                        ' failure here leaves the current Sistema in place.
                        If Not FStart.SSistema.ApriSistema("", "", Errore, NT.SuperU) Then
                            FM.VisualizzaErrore(Errore.MessaggioErrore)
                            Exit Sub
                        End If
                        ' SuperU and SuperW are reset only after the new database has opened with
                        ' the old SuperU value.
                        NT.SuperU = False
                        NT.SuperW = False

                        ' The current Sistema's CN is closed just before NT.Sistema is replaced,
                        ' and the keys, form title and menu are then rebuilt for the new one.
                        NT.Sistema.CN.Close()

                        NT.Sistema = FStart.SSistema

                        NT.ControllaChiavi(NT.Sistema)

                        FM.AggiornaTitoloForm()

                        If Not FM.GeneraMenu(True, Errore) Then
                            FM.VisualizzaErrore(Errore.MessaggioErrore)
                        End If

                    End If
                Case CBoxBenvenuto.TipoAzione.Nessuna
                    Exit Sub
                Case CBoxBenvenuto.TipoAzione.ApriInfo
                    FM.ApriOpzioni()
                    FM.PaginaOpzioni.ContenitoreTAB.SelectedTabPage = FM.PaginaOpzioni.XtraTabPage15
                Case CBoxBenvenuto.TipoAzione.ApriTabInfo
                    FM.ApriOpzioni()
                    FM.PaginaOpzioni.ContenitoreTAB.SelectedTabPage = FM.PaginaOpzioni.XtraTabPage15
                    ' After the Info tab is selected, the inner Info tab whose text matches the
                    ' parameter without regard to case is chosen; the first match wins.
                    If Parametro = "" Then Exit Sub
                    For Each Tabpage As DevExpress.XtraTab.XtraTabPage In FM.PaginaOpzioni.Info.ContenitoreTAB.TabPages
                        If UCase(Tabpage.Text) = UCase(Parametro) Then
                            FM.PaginaOpzioni.Info.ContenitoreTAB.SelectedTabPage = Tabpage
                            Exit For
                        End If
                    Next
                Case CBoxBenvenuto.TipoAzione.UpgradeCloud
                    FM.UpgradeCloud2()
                Case CBoxBenvenuto.TipoAzione.ApriOpzioni
                    FM.ApriOpzioni()
                Case CBoxBenvenuto.TipoAzione.NuovaScheda
                    If Parametro = "" Then Exit Sub
                    Dim ModuloCorretto As CDati.CModulo = Nothing
                    ' The first module whose NomeTabella equals the parameter is used, skipping
                    ' Benvenuto, DashBoard and Nessuno modules, which cannot open as a card.
                    For Each Modulo As CDati.CModulo In FM.Moduli
                        If Modulo.NomeTabella = Parametro And Modulo.TipoModulo <> CDati.TipoModulo.Benvenuto And Modulo.TipoModulo <> CDati.TipoModulo.DashBoard And Modulo.TipoModulo <> CDati.TipoModulo.Nessuno Then
                            ModuloCorretto = Modulo
                            Exit For
                        End If
                    Next
                    If Not IsNothing(ModuloCorretto) Then
                        FM.AggiungiDettaglio(Me, "", ModuloCorretto, Nothing, Nothing, Errore)
                        ' Any code other than E000 after AggiungiDettaglio is shown as an error.
                        If Errore.CodiceErrore <> "E000" Then
                            FM.VisualizzaErrore(Errore.MessaggioErrore)
                        End If
                    Else
                        FM.VisualizzaErrore(NT.TR("IMPOSSIBLECREATECARD") & " " & Parametro)
                    End If
                Case CBoxBenvenuto.TipoAzione.ApriLink
                    If Parametro = "" Then Exit Sub
                    Try
                        ' The parameter is escaped and handed to Process.Start; any failure to
                        ' start it is ignored without a message.
                        System.Diagnostics.Process.Start(System.Uri.EscapeUriString(Parametro))
                    Catch ex As Exception

                    End Try
                Case CBoxBenvenuto.TipoAzione.ApriSezione
                    If Parametro = "" Then Exit Sub
                    ' Selects the first menu entry whose module NomeTabella equals the parameter;
                    ' if none matches, nothing happens.
                    For Each Voce As FMain.CVoceMenu In FM.VociMenu
                        If Voce.Modulo.NomeTabella = Parametro Then
                            FM.SelezioneVoceMenu(Voce)
                            Exit For
                        End If
                    Next
            End Select
        Catch ex As Exception
            FM.VisualizzaErrore(ex.Message)
        End Try
    End Sub

    Private Sub CBenvenuto_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        ' Keeps Label2 15 pixels narrower than FlowLayoutPanel1; any error while resizing is
        ' ignored.
        On Error Resume Next
        Me.Label2.Width = Me.FlowLayoutPanel1.Width - 15
    End Sub

End Class
