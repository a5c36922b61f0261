' Builds a clickable list of template cards from a JSON catalogue and records which template the
' user picks. Assigning ElencoTemplate turns the groups and products into DatPannello records in
' PannelliTotali, marking products that match an unused package in DatiMyIxrirex as purchased
' cards. It then calls GeneraPrimaSchermata to fold grouped products into one tile per group, and
' VisualizzaPannelli lays the result out in Contenitore. Clicking a group tile redraws the list
' with that group's products, and clicking a product card copies its link, seed and name into the
' public fields. Cover images download asynchronously per card and are cached in Foto.
Imports System.Collections.Generic
Imports System.Drawing
Imports System.IO
Imports System.Net
Imports System.Windows.Forms
Imports DevExpress.XtraBars.Navigation
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

Class CModelliOnLine
    Public LinkTemplate As String = ""
    Public SemeTemplate As String = ""
    Public NomeTemplate As String = ""
    Public GGUIDAcquisto As String = ""
    Public LinkAcquisto As String = ""
    Public FORMSTART As FStart = Nothing
    ''' <summary>
    ''' Every product card built by the ElencoTemplate setter. Group tiles are never stored here, so
    ''' PannelloClick highlighting and the first download lookup only see product cards.
    ''' </summary>
    Private PannelliTotali As New Generic.List(Of DatPannello)
    ''' <summary>
    ''' The list last passed to VisualizzaPannelli, including any freshly built group tiles. It
    ''' stays Nothing until the first render.
    ''' </summary>
    Private PannelliAttuali As Generic.List(Of DatPannello) = Nothing

    ''' <summary>
    ''' Only its "packages" entry is read: a sequence of JObjects, each needing type, used, seed,
    ''' name, gguid and url keys.
    ''' </summary>
    Public DatiMyIxrirex As Dictionary(Of String, Object) = Nothing
    Public PrimaSchermata As Boolean = True
    Public Gruppi As New Dictionary(Of Integer, JObject)
    ''' <summary>
    ''' GeneraPrimaSchermata builds new group tiles with no cached Foto, so group covers are
    ''' downloaded again on every return.
    ''' </summary>
    Public Sub TornaPrimaPagina()
        PrimaSchermata = True
        VisualizzaPannelli(GeneraPrimaSchermata)
    End Sub
    ''' <summary>
    ''' Stacks cards downward from Y = 20, each 150 high with a 20 gap, so the second card starts at
    ''' 190. A purchased card first takes a 25-high banner at Y, which pushes the card itself to Y +
    ''' 25.
    ''' </summary>
    Public Sub VisualizzaPannelli(Pannelli As Generic.List(Of DatPannello))
        PannelliAttuali = Pannelli
        Contenitore.Controls.Clear()
        Dim Y As Integer = 20
        ' Cleared by the first purchased card in list order, so only that card gets the focus
        ' colour and presets the selection fields.
        Dim InteressatoFocus As Boolean = True
        For Each x As DatPannello In Pannelli
            If x.CasellaGruppo Then
                ' GRUPPO
                '***************************
                Contenitore.Controls.Add(x.Base)
                x.Base.Left = 10
                ' Each card sits 10 from the left and is 40 narrower than the container.
                x.Base.Width = Contenitore.Width - 40
                x.Base.BackColor = Color.WhiteSmoke
                x.Base.Top = Y
                x.Base.Height = 150
                x.Base.LookAndFeel.SetFlatStyle()
                x.Base.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder

                x.Immagine.BackColor = Color.DarkGray
                x.Base.Controls.Add(x.Immagine)
                x.Immagine.Top = 10
                x.Immagine.Left = 10
                ' The image is a square of 150 - 20 = 130, so the text column starts at 10 + 130 +
                ' 5 = 145.
                x.Immagine.Height = x.Base.Height - 20
                x.Immagine.Width = x.Immagine.Height
                x.Immagine.BackColor = Color.FromArgb(164, 215, 232)
                x.Immagine.SizeMode = PictureBoxSizeMode.Zoom
                x.Immagine.Image = My.Resources.Resources.database256
                x.Immagine.BackColor = x.Colore
                ' Every clickable control carries the card in Tag, so a click on the panel, image
                ' or labels resolves to the same DatPannello.
                x.Immagine.Tag = x
                x.Base.Tag = x

                x.Base.Cursor = Cursors.Hand
                x.Immagine.Cursor = Cursors.Hand

                ' Moves down by card height plus the 20 gap. For a card at Top 20, the next item
                ' starts at 190.
                Y = x.Base.Top + x.Base.Height + 20

                AddHandler x.Base.Click, AddressOf PannelloGruppoClick
                AddHandler x.Immagine.Click, AddressOf PannelloGruppoClick

                Dim Titolo As New DevExpress.XtraEditors.LabelControl
                Titolo.Font = New Font("Calibri", 14, FontStyle.Bold)
                Titolo.Text = x.Nome
                x.Base.Controls.Add(Titolo)
                Titolo.Top = 10
                Titolo.Left = x.Immagine.Left + x.Immagine.Width + 5
                Titolo.Width = x.Base.Width - Titolo.Left


                Dim Desc As New DevExpress.XtraEditors.LabelControl
                Desc.Appearance.Options.UseTextOptions = True
                Desc.Appearance.TextOptions.WordWrap = DevExpress.Utils.WordWrap.Wrap
                Desc.Appearance.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Top
                Desc.Appearance.TextOptions.Trimming = DevExpress.Utils.Trimming.EllipsisCharacter
                Desc.Font = New Font("Calibri", 12)
                Desc.Text = x.Descrizione
                x.Base.Controls.Add(Desc)
                Desc.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.None
                Desc.Top = Titolo.Top + Titolo.Height + 5
                Desc.Left = x.Immagine.Left + x.Immagine.Width + 5
                ' Fills the rest of the tile, 10 in from the right and bottom edges, with text
                ' trimmed by an ellipsis.
                Desc.Width = x.Base.Width - Desc.Left - 10
                Desc.Height = x.Base.Height - Desc.Top - 10

                AddHandler Titolo.Click, AddressOf PannelloGruppoClick
                AddHandler Desc.Click, AddressOf PannelloGruppoClick

                Titolo.Tag = x
                Desc.Tag = x



                '**************************
            Else
                ' PANNELLO
                Contenitore.Controls.Add(x.Base)
                x.Base.Left = 10
                x.Base.Width = Contenitore.Width - 40
                x.Base.BackColor = Color.WhiteSmoke
                ' A non-empty GGUIDAcquisto marks a purchased card, which is built only by the
                ' package matching in ElencoTemplate.
                If x.GGUIDAcquisto <> "" Then
                    x.Base.Appearance.BorderColor = Color.IndianRed
                    Dim Acquisto As New Label
                    Contenitore.Controls.Add(Acquisto)
                    Acquisto.AutoSize = False
                    Acquisto.Left = 10
                    Acquisto.Top = Y
                    Acquisto.Height = 25
                    Acquisto.TextAlign = ContentAlignment.MiddleLeft
                    ' The banner occupies the space above the card, so the card's Top is set only
                    ' after Y has advanced.
                    Y = Y + Acquisto.Height
                    Acquisto.Width = x.Base.Width
                    Acquisto.Text = x.Acquisto
                    Acquisto.BackColor = Color.IndianRed
                    Acquisto.ForeColor = Color.White
                    Acquisto.Font = New Font("Calibri", 12, FontStyle.Bold)
                    If InteressatoFocus Then
                        InteressatoFocus = False
                        ' The first purchased card starts out selected, as if clicked.
                        ' SemeTemplate and NomeTemplate are not set here, only in PannelloClick.
                        x.Base.BackColor = NT.ColoreFocusCampo
                        LinkTemplate = x.LinkTemplate
                        GGUIDAcquisto = x.GGUIDAcquisto
                        LinkAcquisto = x.LinkAcquisto
                    End If

                End If
                x.Base.Top = Y
                x.Base.Height = 150
                x.Base.LookAndFeel.SetFlatStyle()
                x.Base.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder

                x.Immagine.BackColor = Color.DarkGray
                x.Base.Controls.Add(x.Immagine)
                x.Immagine.Top = 10
                x.Immagine.Left = 10
                x.Immagine.Height = x.Base.Height - 20
                x.Immagine.Width = x.Immagine.Height
                x.Immagine.BackColor = Color.FromArgb(164, 215, 232)
                x.Immagine.SizeMode = PictureBoxSizeMode.Zoom
                x.Immagine.Image = My.Resources.Resources.database256
                x.Immagine.BackColor = x.Colore
                x.Immagine.Tag = x
                x.Base.Tag = x

                x.Base.Cursor = Cursors.Hand
                x.Immagine.Cursor = Cursors.Hand


                Y = x.Base.Top + x.Base.Height + 20

                AddHandler x.Base.Click, AddressOf PannelloClick
                AddHandler x.Immagine.Click, AddressOf PannelloClick

                Dim Titolo As New DevExpress.XtraEditors.LabelControl
                Titolo.Font = New Font("Calibri", 14, FontStyle.Bold)
                Titolo.Text = x.Nome
                x.Base.Controls.Add(Titolo)
                Titolo.Top = 10
                Titolo.Left = x.Immagine.Left + x.Immagine.Width + 5
                Titolo.Width = x.Base.Width - Titolo.Left

                ' YTMP is the description's top. It sits under the title, or under the author line
                ' when one is shown.
                Dim YTMP As Integer = Titolo.Top + Titolo.Height + 5
                Dim Autore As New DevExpress.XtraEditors.LabelControl
                Autore.Appearance.Options.UseTextOptions = True
                Autore.Appearance.TextOptions.WordWrap = DevExpress.Utils.WordWrap.Wrap
                Autore.Appearance.TextOptions.Trimming = DevExpress.Utils.Trimming.EllipsisCharacter
                Autore.Font = New Font("Calibri", 12)
                Autore.ForeColor = Color.SteelBlue
                Autore.Text = x.Autore
                x.Base.Controls.Add(Autore)
                Autore.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.None
                Autore.Top = Titolo.Top + Titolo.Height + 3
                Autore.Left = x.Immagine.Left + x.Immagine.Width + 5
                Autore.Width = x.Base.Width - Autore.Left - 10
                Autore.Height = 18
                ' An empty author hides the line, and the description moves up into its space.
                If x.Autore = "" Then
                    Autore.Visible = False
                Else
                    YTMP = Autore.Top + Autore.Height + 5
                End If



                Dim Desc As New DevExpress.XtraEditors.LabelControl
                Desc.Appearance.Options.UseTextOptions = True
                Desc.Appearance.TextOptions.WordWrap = DevExpress.Utils.WordWrap.Wrap
                Desc.Appearance.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Top
                Desc.Appearance.TextOptions.Trimming = DevExpress.Utils.Trimming.EllipsisCharacter
                Desc.Font = New Font("Calibri", 12)
                Desc.Text = x.Descrizione
                x.Base.Controls.Add(Desc)
                Desc.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.None
                Desc.Top = YTMP
                Desc.Left = x.Immagine.Left + x.Immagine.Width + 5
                Desc.Width = x.Base.Width - Desc.Left - 10
                ' Subtracting 38 rather than 10 keeps the description clear of the 32-pixel icons
                ' placed 38 from the bottom edge.
                Desc.Height = x.Base.Height - Desc.Top - 38

                Dim Info As New PictureBox
                Info.Image = My.Resources.Resources.info32
                Info.Width = 32
                Info.Height = 32
                Info.SizeMode = PictureBoxSizeMode.Zoom
                Info.BackColor = Color.Transparent
                Info.Cursor = Cursors.Hand
                ' The long description travels in Tag and is read back by InfoClick.
                Info.Tag = x.DescrizioneLunga
                x.Base.Controls.Add(Info)
                Info.BringToFront()
                Info.Left = x.Base.Width - 38
                Info.Top = x.Base.Height - 38
                AddHandler Info.Click, AddressOf InfoClick

                ' Purchased cards never set LinkSito, so only plain catalogue cards can show the
                ' site icon.
                If x.LinkSito <> "" Then
                    Dim Mondo As New PictureBox
                    Mondo.Image = My.Resources.Resources.world32
                    Mondo.Width = 32
                    Mondo.Height = 32
                    Mondo.SizeMode = PictureBoxSizeMode.Zoom
                    Mondo.BackColor = Color.Transparent
                    Mondo.Cursor = Cursors.Hand
                    Mondo.Tag = x.LinkSito
                    x.Base.Controls.Add(Mondo)
                    Mondo.BringToFront()
                    ' Placed 38 to the left of the info icon: 32 for the icon and a 6 gap.
                    Mondo.Left = Info.Left - 38
                    Mondo.Top = x.Base.Height - 38
                    AddHandler Mondo.Click, AddressOf MondoClick
                End If

                Titolo.Tag = x
                Autore.Tag = x
                Desc.Tag = x
                Titolo.Cursor = Cursors.Hand
                Desc.Cursor = Cursors.Hand
                AddHandler Titolo.Click, AddressOf PannelloClick
                AddHandler Autore.Click, AddressOf PannelloClick
                AddHandler Desc.Click, AddressOf PannelloClick
            End If
            ' Cards with a cover reuse the cached Foto, or start a download the first time. Cards
            ' without one get a white image area.
            If Not x.LinkImmagine = "" Then
                If IsNothing(x.Foto) Then
                    ' The WebClient stays on the card so w_DownloadDataCompleted can match the
                    ' event sender back to this card.
                    x.w = New WebClient
                    AddHandler x.w.DownloadDataCompleted, AddressOf w_DownloadDataCompleted
                    x.w.DownloadDataAsync(New Uri("https://templates.example/uploads/" + x.LinkImmagine))
                Else
                    x.Immagine.Image = x.Foto
                End If

            Else
                x.Immagine.BackColor = Color.White
            End If

        Next
    End Sub
    ''' <summary>
    ''' Rebuilds all cards from a catalogue dictionary. The value must not be Nothing, and nothing
    ''' is drawn unless it has a "products" key.
    ''' </summary>
    Public WriteOnly Property ElencoTemplate As Dictionary(Of String, Object)
        Set(value As Dictionary(Of String, Object))
            PannelliTotali.Clear()
            Gruppi.Clear()
            If value.ContainsKey("groups") Then
                For Each x As JObject In value("groups")
                    ' Dictionary.Add throws if the catalogue repeats a group id.
                    Gruppi.Add(x("id"), x)
                Next
            End If

            If value.ContainsKey("products") Then
                ' Purchased cards are built only when DatiMyIxrirex is set before this property is
                ' assigned. Otherwise every product falls through to the plain list below.
                If Not IsNothing(DatiMyIxrirex) Then
                    For Each x As JObject In value("products")
                        For Each k As JObject In DatiMyIxrirex("packages")
                            ' A product becomes purchased only with a package of type 8, used 0
                            ' and the same seed. The first such package wins.
                            If CInt(k("type")) = 8 And CInt(k("used")) = 0 And k("seed").ToString = x("seed").ToString Then
                                Dim TT As New DatPannello
                                TT.Colore = Drawing.ColorTranslator.FromHtml(x("color").ToString)
                                TT.Codice = x("code").ToString
                                TT.Nome = x("name").ToString
                                TT.LinkTemplate = x("sync_json").ToString
                                TT.Sottotitolo = x("subtitle").ToString
                                TT.Seme = x("seed").ToString
                                TT.Descrizione = x("client_description").ToString
                                TT.LinkImmagine = x("cover_image").ToString
                                ' The banner text joins the translated NT.TR label with the
                                ' package name.
                                TT.Acquisto = NT.TR("LICENSEBUYED") + " - " + k("name").ToString
                                TT.DescrizioneLunga = x("client_description").ToString
                                TT.GGUIDAcquisto = k("gguid").ToString
                                TT.LinkAcquisto = k("url").ToString
                                If x.TryGetValue("author", Nothing) Then TT.Autore = x("author").ToString
                                TT.Foto = Nothing
                                ' An empty SemiCompatibili keeps every product. Otherwise only
                                ' products whose seed it contains are kept.
                                If SemiCompatibili.Count > 0 Then
                                    If SemiCompatibili.Contains(TT.Seme) Then
                                        PannelliTotali.Add(TT)
                                    End If

                                Else
                                    PannelliTotali.Add(TT)
                                End If

                                ' Overwriting code in the caller's JObject marks the product as
                                ' consumed, so the plain pass below skips it and it is not listed
                                ' twice.
                                x("code") = "***"
                                Exit For
                            End If
                        Next
                    Next
                End If
                ' Every product not already turned into a purchased card becomes a plain card with
                ' a short description and a shop link.
                For Each x As JObject In value("products")
                    If Not x("code").ToString = "***" Then
                        Dim TT As New DatPannello
                        ' A non-empty group value is converted to the Integer id. An empty one
                        ' leaves -1, which keeps the card ungrouped.
                        If Not x("group").ToString = "" Then TT.Gruppo = x("group")
                        TT.Colore = Drawing.ColorTranslator.FromHtml(x("color").ToString)
                        TT.Codice = x("code").ToString
                        TT.Nome = x("name").ToString
                        TT.LinkTemplate = x("sync_json").ToString
                        TT.Sottotitolo = x("subtitle").ToString
                        TT.Descrizione = x("short_description").ToString
                        TT.DescrizioneLunga = x("client_description").ToString
                        TT.LinkImmagine = x("cover_image").ToString
                        TT.Seme = x("seed").ToString
                        TT.LinkSito = x("shop_url").ToString
                        TT.Foto = Nothing
                        If x.TryGetValue("author", Nothing) Then TT.Autore = x("author").ToString
                        If SemiCompatibili.Count > 0 Then
                            If SemiCompatibili.Contains(TT.Seme) Then
                                PannelliTotali.Add(TT)
                            End If

                        Else
                            PannelliTotali.Add(TT)
                        End If

                    End If
                Next
                ' Purchased cards never get a group, so they always appear on the top-level
                ' screen.
                VisualizzaPannelli(GeneraPrimaSchermata)
            End If
        End Set
    End Property


    ''' <summary>
    ''' Builds the top-level list in catalogue order. Ungrouped cards appear as they are. Grouped
    ''' cards collapse into one new tile per group, placed where the group's first member was. Cards
    ''' whose group id is not in Gruppi are left out. Example: products A(-1), B(3), C(3), D(-1)
    ''' give A, tile for group 3, D.
    ''' </summary>
    Private Function GeneraPrimaSchermata() As Generic.List(Of DatPannello)
        Dim TempoRitorno As New Generic.List(Of DatPannello)
        Dim GruppiUsati As New Generic.List(Of Integer)
        For Each x As DatPannello In PannelliTotali
            If x.Gruppo <> -1 Then
                If Gruppi.ContainsKey(x.Gruppo) And Not GruppiUsati.Contains(x.Gruppo) Then
                    Dim Nuovo As New DatPannello
                    Nuovo.CasellaGruppo = True
                    Nuovo.Gruppo = x.Gruppo
                    Nuovo.Nome = Gruppi(x.Gruppo)("name").ToString
                    Nuovo.Descrizione = Gruppi(x.Gruppo)("description").ToString
                    Nuovo.Foto = Nothing
                    Nuovo.Colore = Drawing.ColorTranslator.FromHtml(Gruppi(x.Gruppo)("color").ToString)
                    Nuovo.LinkImmagine = Gruppi(x.Gruppo)("cover_image").ToString

                    TempoRitorno.Add(Nuovo)
                    GruppiUsati.Add(Nuovo.Gruppo)
                End If
            Else
                ' Reset so a card is always handled as a product in VisualizzaPannelli.
                x.CasellaGruppo = False
                TempoRitorno.Add(x)
            End If
        Next
        Return TempoRitorno
    End Function


    ''' <summary>
    ''' Finds the card whose WebClient raised the event, decodes the bytes into its image and caches
    ''' them in Foto. The client is then disposed and cleared so later renders reuse Foto.
    ''' </summary>
    Private Sub w_DownloadDataCompleted(sender As Object, e As DownloadDataCompletedEventArgs)
        Dim Trovato As Boolean = False
        For Each X As DatPannello In PannelliTotali
            If Not IsNothing(X.w) Then
                If X.w.Equals(sender) Then
                    Dim ms As New MemoryStream(e.Result)
                    X.Immagine.Image = System.Drawing.Image.FromStream(ms)
                    X.Foto = X.Immagine.Image
                    X.w.Dispose()
                    X.w = Nothing
                    Trovato = True
                    Exit For
                End If
            End If
        Next
        ' Group tiles exist only in PannelliAttuali, so their downloads are matched on this second
        ' pass.
        If Not Trovato Then
            If Not IsNothing(PannelliAttuali) Then
                For Each X As DatPannello In PannelliAttuali
                    If Not IsNothing(X.w) Then
                        If X.w.Equals(sender) Then
                            Dim ms As New MemoryStream(e.Result)
                            X.Immagine.Image = System.Drawing.Image.FromStream(ms)
                            X.Foto = X.Immagine.Image
                            X.w.Dispose()
                            X.w = Nothing
                            Trovato = True
                            Exit For
                        End If
                    End If
                Next
            End If
        End If
    End Sub
    ''' <summary>
    ''' Shows the card's long description in a 300 by 300 drop-down at the mouse position.
    ''' </summary>
    Private Sub InfoClick(sender As Object, e As EventArgs)
        Dim Tooltip As New System.Windows.Forms.ToolStripDropDown
        Dim lbl As New Label With {.Text = CType(sender, PictureBox).Tag, .AutoSize = False, .Width = 300, .Height = 300, .BackColor = Color.White, .Font = New Font("Calibri", 12)}
        Dim Host As New System.Windows.Forms.ToolStripControlHost(lbl)
        Tooltip.Items.Add(Host)
        Tooltip.AutoSize = False
        Tooltip.Width = 300
        Tooltip.Height = 300
        Tooltip.Show(MousePosition)
    End Sub
    Private Sub MondoClick(sender As Object, e As EventArgs)
        Try
            Dim Indirizzo As String = CStr(CType(sender, PictureBox).Tag)
            If Indirizzo.StartsWith("http://", StringComparison.OrdinalIgnoreCase) OrElse Indirizzo.StartsWith("https://", StringComparison.OrdinalIgnoreCase) Then
                Diagnostics.Process.Start(Indirizzo)
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Shows every product card whose group id matches the clicked tile, then reveals NavIndietro
    ''' on FORMSTART when it is set. TornaPrimaPagina returns to the top level.
    ''' </summary>
    Private Sub PannelloGruppoClick(sender As Object, e As EventArgs)
        ' Tag is read late-bound, so the sender may be any control that carries the card in Tag.
        Dim Sel As DatPannello = CType(sender, Object).tag
        Dim PannelliTMP As New Generic.List(Of DatPannello)
        For Each m As DatPannello In PannelliTotali
            If Not m.CasellaGruppo And m.Gruppo = Sel.Gruppo Then
                PannelliTMP.Add(m)
            End If
        Next
        PrimaSchermata = False
        VisualizzaPannelli(PannelliTMP)
        If Not IsNothing(FORMSTART) Then
            FORMSTART.NavIndietro.Visible = True
        End If

    End Sub
    ''' <summary>
    ''' Highlights the clicked card by reference and clears every other product card, then copies
    ''' the card's link, seed, name and purchase data into the public selection fields.
    ''' </summary>
    Private Sub PannelloClick(sender As Object, e As EventArgs)
        Dim Sel As DatPannello = CType(sender, Object).tag
        For Each m As DatPannello In PannelliTotali
            If m.Equals(Sel) Then
                m.Base.BackColor = NT.ColoreFocusCampo
            Else
                m.Base.BackColor = Color.WhiteSmoke
            End If
        Next
        LinkTemplate = Sel.LinkTemplate
        SemeTemplate = Sel.Seme
        NomeTemplate = Sel.Nome
        GGUIDAcquisto = Sel.GGUIDAcquisto
        LinkAcquisto = Sel.LinkAcquisto
    End Sub

    ''' <summary>
    ''' One card's data and its controls. Base and Immagine are created with the record and reused
    ''' on every render.
    ''' </summary>
    Public Class DatPannello
        ''' <summary>
        ''' True only for the synthetic group tiles made by GeneraPrimaSchermata.
        ''' </summary>
        Public CasellaGruppo As Boolean = False
        Public Immagine As New PictureBox
        Public Codice As String
        ''' <summary>
        ''' -1 means ungrouped. Any other value is a group id looked up in Gruppi.
        ''' </summary>
        Public Gruppo As Integer = -1
        Public Base As New DevExpress.XtraEditors.PanelControl
        Public LinkTemplate As String = ""
        ''' <summary>
        ''' Set only while a cover download is pending, and back to Nothing once it completes.
        ''' </summary>
        Public w As WebClient
        Public Colore As Color = Color.WhiteSmoke
        Public Nome As String = ""
        Public Autore As String = ""
        Public LinkImmagine As String = ""
        Public LinkSito As String = ""
        Public Seme As String = ""
        ''' <summary>
        ''' The downloaded cover, reused by VisualizzaPannelli instead of downloading it again.
        ''' </summary>
        Public Foto As Image = Nothing
        Public Sottotitolo As String = ""
        Public Descrizione As String = ""
        Public DescrizioneLunga As String = ""
        Public Acquisto As String = ""
        Public GGUIDAcquisto As String = ""
        Public LinkAcquisto As String = ""

    End Class

End Class
