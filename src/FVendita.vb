' Shows a purchase and upgrade window. The constructor fills the fixed captions and images, and
' the form stays mostly empty until the Sistema property is assigned. Its setter fetches product
' pricing as JSON, picks either a per-user layout or a tiered Standard/Pro/Cloud S/M/L layout,
' hides TableLayoutPanel1 rows by setting their height to zero and shrinks the form by the same
' amount, then writes the prices into labels. Clicks on a tier group pass a FMain.TipoOrdine to
' FM.GeneraOrdine and close the form. A second path shows terms in WebBrowser1, and Timer1 enables
' the accept button once the page has been scrolled near its end.
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports System.IO
Imports System.Net

Friend Class FVendita

    ''' <summary>
    ''' Set to True only when the server's JSON carries error = True. An exception inside the
    ''' Sistema setter clears _Sistema but leaves this False, so callers that test only this flag
    ''' miss that case.
    ''' </summary>
    Public ErroreFinestra As Boolean = False
    ''' <summary>
    ''' Read only inside the Sistema setter, when it decides which rows to hide, so it has to be set
    ''' before Sistema is assigned.
    ''' </summary>
    Public SoloCloud As Boolean = False
    ''' <summary>
    ''' Becomes True when the per-user pricing layout is built. After that, the tier click handlers
    ''' do nothing and the hover handlers stop highlighting the tier panels.
    ''' </summary>
    Private PerUtenti As Boolean = False

    Public Sub New()

        ' Chiamata richiesta da Progettazione Windows Form.
        InitializeComponent()

        ' Aggiungere le eventuali istruzioni di inizializzazione dopo la chiamata a InitializeComponent().
        Me.LookAndFeel.SkinName = "Sharp"

        ' PictureBox3 to PictureBox5 are replaced with the user-count images if the server reports
        ' per-user pricing.
        PictureBox1.Image = My.Resources.razzo_standard
        PictureBox2.Image = My.Resources.razzo_pro
        PictureBox3.Image = My.Resources.terra
        PictureBox4.Image = My.Resources.saturno
        PictureBox5.Image = My.Resources.giove
        PictureBox6.Image = My.Resources.fasciacloud
        Label3.Text = NT.TR("DESCSTANDARD")
        Label4.Text = NT.TR("DESCPRO")
        Label8.Text = NT.TR("PERMONTH")
        Label9.Text = NT.TR("PERMONTH")
        Label11.Text = NT.TR("PERMONTH")
        Label17.Text = NT.TR("CLAIMCLOUD")
        Label18.Text = NT.TR("CLOUD").ToUpper
        Label19.Text = NT.TR("FINDOUTMORE")
        Label25.Text = NT.TR("READPRIVACY")
        SimpleButton1.Text = NT.TR("ACCEPT")
        SimpleButton1.Enabled = False
        SimpleButton1.Appearance.BackColor = Color.Gray
        ' The text returned for TRYFORFREE uses the marker *n* where a line break goes.
        Label24.Text = Replace(NT.TR("TRYFORFREE"), "*n*", vbNewLine)
        Label22.Text = NT.TR("TITLEGRATIS")
        SimpleButton2.Text = NT.TR("ACTIVE")
        HyperlinkLabelControl1.Text = NT.TR("NOTANKS")
        SimpleButton3.Text = NT.TR("BUTTONBUY")
        Label26.Text = NT.TR("QUESTNUSER")

        ' A transparent BackColor in WinForms shows the parent's background, so the labels are
        ' reparented onto PictureBox6 to let the band image show through behind them.
        Label17.BackColor = Color.Transparent
        Label17.Parent = PictureBox6
        Label18.BackColor = Color.Transparent
        Label18.Parent = PictureBox6
        Label19.BackColor = Color.Transparent
        Label19.Parent = PictureBox6

        Me.Text = NT.TR("EXECUTEUPGRADEVERS")
        ' With headers hidden, the tab pages can only be changed from code, as
        ' CaricaCondizioniCloud does with XtraTabPage3.
        XtraTabControl1.ShowTabHeader = DevExpress.Utils.DefaultBoolean.False
        Me.Height -= 20

        ' Timer1 stays off until WebBrowser1 raises DocumentCompleted, because its Tick reads the
        ' loaded document.
        Timer1.Enabled = False
        ' Row 5 starts collapsed. Only the per-user branch of the Sistema setter gives it back a
        ' height of 50 and adds 50 to the form.
        TableLayoutPanel1.RowStyles(5).Height = 0

        ' Label19 and Label21 both open LinkInfoCloud in Label19_Click, so they are hidden when
        ' there is no link to open.
        If LinkInfoCloud = "" Then
            Label19.Visible = False
            Label21.Visible = False
        End If

    End Sub

    ''' <summary>
    ''' Nothing until assigned, and reset to Nothing when loading fails, whether the server reports
    ''' an error or an exception is thrown.
    ''' </summary>
    Private _Sistema As CSistema = Nothing
    ''' <summary>
    ''' All loading happens in the setter. Assigning a value runs a network request and reshapes the
    ''' form, so it is meant to be assigned once, before the form is shown.
    ''' </summary>
    Public Property Sistema As CSistema
        Get
            Return _Sistema
        End Get
        Set(ByVal value As CSistema)
            _Sistema = value
            Try
                FM(NT.TR("ECOMMERCE"), NT.TR("UPLOADTEMPONLINE")) = False
                ' GetResponse is synchronous, so the setter waits on the network. A non-success
                ' HTTP status throws a WebException, which lands in the Catch below.
                Dim HttpWResp As HttpWebResponse = NT.CreaConnessioneHTTP("https://app.vendor.example/_master/?action=product_template_details&seed=" & _Sistema.Seme & "&currency=" & NT.Valuta & "&system=" & LCase(SiglaProgramma)).GetResponse
                Dim streamReader = New StreamReader(HttpWResp.GetResponseStream)
                Dim responseFromServer As String = streamReader.ReadToEnd()
                ' Deserializing into Dictionary(Of String, Object) leaves nested JSON objects as
                ' JObject and arrays as JArray. That is why "product" can be assigned straight to
                ' a JObject further down.
                Dim dizionarioRisposta As Dictionary(Of String, Object) = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(responseFromServer)
                streamReader.Close()
                HttpWResp.Close()
                streamReader.Dispose()
                HttpWResp.Dispose()
                HttpWResp = Nothing
                ' On a reported error the setter stops before any layout change, so the window
                ' keeps its constructor state.
                If dizionarioRisposta.ContainsKey("error") AndAlso dizionarioRisposta("error") = True Then
                    FM.VisualizzaErrore(dizionarioRisposta("error_message"))
                    _Sistema = Nothing
                    ErroreFinestra = True
                    Exit Property
                End If

                ' A missing key here or in the nested lookups below gives Nothing, and the
                ' following ToString or indexing throws. That exception is handled by the Catch at
                ' the end of the setter.
                Dim priceUser As JObject = dizionarioRisposta("product")
                Dim valutaSima As String = priceUser("price_currency_symbol").ToString

                ' The JToken is converted to Boolean. A true value selects the per-user layout,
                ' and anything else selects the tiered layout.
                If priceUser("price_per_user") Then
                    ' A system that is not Cloud gets no per-user layout at all. The terms page is
                    ' loaded instead, and the setter returns early.
                    If Not _Sistema.Cloud Then
                        CaricaCondizioniCloud()
                        Exit Property
                    End If
                    ' Rows 0 to 2 are collapsed, and row 3 as well when TaglioCloud is "0" or
                    ' "per_user". Worked: a form 900 high loses 100+100+110 = 310, or 410 with row
                    ' 3. Adding row 5's 50 back leaves 640 or 540.
                    Me.TableLayoutPanel1.RowStyles(0).Height = 0
                    Me.Height -= 100
                    Me.TableLayoutPanel1.RowStyles(1).Height = 0
                    Me.Height -= 100
                    Me.TableLayoutPanel1.RowStyles(2).Height = 0
                    Me.Height -= 110
                    If _Sistema.TaglioCloud = "0" Or LCase(_Sistema.TaglioCloud) = "per_user" Then
                        Me.TableLayoutPanel1.RowStyles(3).Height = 0
                        Me.Height -= 100
                    End If
                    Me.PictureBox3.Image = My.Resources._2_utenti
                    Me.PictureBox4.Image = My.Resources._3_utenti
                    Me.PictureBox5.Image = My.Resources._5_utenti
                    ' From here on, the tier click and hover handlers are disabled through this
                    ' flag.
                    PerUtenti = True
                    Me.TableLayoutPanel1.RowStyles(5).Height = 50
                    Me.Height += 50
                    ' Default cursors stop the tier panels from looking clickable, to match the
                    ' click handlers that PerUtenti now disables.
                    Me.PictureBox3.Cursor = Cursors.Default
                    Me.PictureBox4.Cursor = Cursors.Default
                    Me.PictureBox5.Cursor = Cursors.Default
                    Me.Label13.Cursor = Cursors.Default
                    Me.Label14.Cursor = Cursors.Default
                    Me.Label15.Cursor = Cursors.Default
                    Me.Label16.Cursor = Cursors.Default
                    Me.Label23.Cursor = Cursors.Default
                    Me.Label27.Cursor = Cursors.Default
                    Me.Label7.Cursor = Cursors.Default
                    Me.Label10.Cursor = Cursors.Default
                    Me.Label12.Cursor = Cursors.Default
                    Me.Panel3.Cursor = Cursors.Default
                    Me.Panel4.Cursor = Cursors.Default
                    Me.Panel5.Cursor = Cursors.Default

                    ' Each features array is joined into one multi-line label text, with a newline
                    ' after every element, the last one included.
                    Dim fatture As JArray = priceUser("prices_users")("features_user_1")
                    Dim textFatture As String = ""
                    For Each it In fatture
                        textFatture &= it.ToString & vbNewLine
                    Next
                    Me.Label16.Text = textFatture

                    fatture = priceUser("prices_users")("features_user_3")
                    textFatture = ""
                    For Each it In fatture
                        textFatture &= it.ToString & vbNewLine
                    Next
                    Me.Label23.Text = textFatture

                    fatture = priceUser("prices_users")("features_user_5")
                    textFatture = ""
                    For Each it In fatture
                        textFatture &= it.ToString & vbNewLine
                    Next
                    Me.Label27.Text = textFatture


                    ' Each price label becomes the currency symbol, the number, " / ", then the
                    ' text returned for the USER key. For example, with the symbol € and user_3 =
                    ' 8, it reads "€8 / " followed by that text.
                    Me.Label7.Text = valutaSima & CStr(priceUser("prices_users")("user_1")) & " / " & NT.TR("USER")
                    Me.Label10.Text = valutaSima & CStr(priceUser("prices_users")("user_3")) & " / " & NT.TR("USER")
                    Me.Label12.Text = valutaSima & CStr(priceUser("prices_users")("user_5")) & " / " & NT.TR("USER")


                    Me.Label13.Text = UCase("1 + " & NT.TR("USERS"))
                    Me.Label14.Text = UCase("3 + " & NT.TR("USERS"))
                    Me.Label15.Text = UCase("5 + " & NT.TR("USERS"))


                Else
                    ' In the tiered layout, the Cloud S, M and L feature lists go into Label16,
                    ' Label23 and Label27, each given a fixed height of 120.
                    Dim fatture As JArray = priceUser("prices_cloud")("features_cloud_s")
                    Dim textFatture As String = ""
                    For Each it In fatture
                        textFatture &= it.ToString & vbNewLine
                    Next
                    Me.Label16.Text = textFatture
                    Me.Label16.Height = 120
                    fatture = priceUser("prices_cloud")("features_cloud_m")
                    textFatture = ""
                    For Each it In fatture
                        textFatture &= it.ToString & vbNewLine
                    Next
                    Me.Label23.Text = textFatture
                    Me.Label23.Height = 120
                    fatture = priceUser("prices_cloud")("features_cloud_l")
                    textFatture = ""
                    For Each it In fatture
                        textFatture &= it.ToString & vbNewLine
                    Next
                    Me.Label27.Text = textFatture
                    Me.Label27.Height = 120

                    ' The three blocks below are separate If statements, so their conditions apply
                    ' one after another. A system with VersionePRO but not VersioneStandard
                    ' matches none of them, and Label5 to Label12 keep their designer text.
                    If Not _Sistema.VersioneStandard And Not _Sistema.VersionePRO Then
                        ' An empty discount string falls back to the list price. With standard 49
                        ' and discount_standard "", Label5 shows the symbol followed by 49. With
                        ' discount_standard 39, it shows 39 instead.
                        If priceUser("prices")("discount_standard").ToString = "" Then
                            Label5.Text = valutaSima & CStr(priceUser("prices")("standard"))
                        Else
                            Label5.Text = valutaSima & CStr(priceUser("prices")("discount_standard"))
                        End If

                        If priceUser("prices")("discount_pro").ToString = "" Then
                            Label6.Text = valutaSima & CStr(priceUser("prices")("pro"))
                        Else
                            Label6.Text = valutaSima & CStr(priceUser("prices")("discount_pro"))
                        End If
                        If priceUser("prices_cloud")("discount_cloud_s").ToString = "" Then
                            Label7.Text = valutaSima & CStr(priceUser("prices_cloud")("cloud_s"))
                        Else
                            Label7.Text = valutaSima & CStr(priceUser("prices_cloud")("discount_cloud_s"))
                        End If
                        If priceUser("prices_cloud")("discount_cloud_m").ToString = "" Then
                            Label10.Text = valutaSima & CStr(priceUser("prices_cloud")("cloud_m"))
                        Else
                            Label10.Text = valutaSima & CStr(priceUser("prices_cloud")("discount_cloud_m"))
                        End If
                        If priceUser("prices_cloud")("discount_cloud_l").ToString = "" Then
                            Label12.Text = valutaSima & CStr(priceUser("prices_cloud")("cloud_l"))
                        Else
                            Label12.Text = valutaSima & CStr(priceUser("prices_cloud")("discount_cloud_l"))
                        End If
                    End If

                    ' A Standard-only system shows "-" for Standard. The remaining prices use the
                    ' upg_standard_* keys when they are non-empty, and list prices otherwise.
                    If _Sistema.VersioneStandard And Not _Sistema.VersionePRO Then
                        Label5.Text = "-"
                        If priceUser("prices")("upg_standard_pro").ToString = "" Then
                            Label6.Text = valutaSima & CStr(priceUser("prices")("pro"))
                        Else
                            Label6.Text = valutaSima & CStr(priceUser("prices")("upg_standard_pro"))
                        End If
                        If priceUser("prices_cloud")("upg_standard_cloud_s").ToString = "" Then
                            Label7.Text = valutaSima & CStr(priceUser("prices_cloud")("cloud_s"))
                        Else
                            Label7.Text = valutaSima & CStr(priceUser("prices_cloud")("upg_standard_cloud_s"))
                        End If
                        If priceUser("prices_cloud")("upg_standard_cloud_m").ToString = "" Then
                            Label10.Text = valutaSima & CStr(priceUser("prices_cloud")("cloud_m"))
                        Else
                            Label10.Text = valutaSima & CStr(priceUser("prices_cloud")("upg_standard_cloud_m"))
                        End If
                        If priceUser("prices_cloud")("upg_standard_cloud_l").ToString = "" Then
                            Label12.Text = valutaSima & CStr(priceUser("prices_cloud")("cloud_l"))
                        Else
                            Label12.Text = valutaSima & CStr(priceUser("prices_cloud")("upg_standard_cloud_l"))
                        End If
                    End If

                    If _Sistema.VersioneStandard And _Sistema.VersionePRO Then
                        Label5.Text = "-"
                        Label6.Text = "-"
                        ' A TaglioCloud of "0" takes the discount keys, the same as a system with
                        ' neither version. Any other value takes the upg_pro_* keys.
                        If _Sistema.TaglioCloud = "0" Then
                            If priceUser("prices_cloud")("discount_cloud_s").ToString = "" Then
                                Label7.Text = valutaSima & CStr(priceUser("prices_cloud")("cloud_s"))
                            Else
                                Label7.Text = valutaSima & CStr(priceUser("prices_cloud")("discount_cloud_s"))
                            End If
                            If priceUser("prices_cloud")("discount_cloud_m").ToString = "" Then
                                Label10.Text = valutaSima & CStr(priceUser("prices_cloud")("cloud_m"))
                            Else
                                Label10.Text = valutaSima & CStr(priceUser("prices_cloud")("discount_cloud_m"))
                            End If
                            If priceUser("prices_cloud")("discount_cloud_l").ToString = "" Then
                                Label12.Text = valutaSima & CStr(priceUser("prices_cloud")("cloud_l"))
                            Else
                                Label12.Text = valutaSima & CStr(priceUser("prices_cloud")("discount_cloud_l"))
                            End If
                        Else
                            If priceUser("prices_cloud")("upg_pro_cloud_s").ToString = "" Then
                                Label7.Text = valutaSima & CStr(priceUser("prices_cloud")("cloud_s"))
                            Else
                                Label7.Text = valutaSima & CStr(priceUser("prices_cloud")("upg_pro_cloud_s"))
                            End If
                            If priceUser("prices_cloud")("upg_pro_cloud_m").ToString = "" Then
                                Label10.Text = valutaSima & CStr(priceUser("prices_cloud")("cloud_m"))
                            Else
                                Label10.Text = valutaSima & CStr(priceUser("prices_cloud")("upg_pro_cloud_m"))
                            End If
                            If priceUser("prices_cloud")("upg_pro_cloud_l").ToString = "" Then
                                Label12.Text = valutaSima & CStr(priceUser("prices_cloud")("cloud_l"))
                            Else
                                Label12.Text = valutaSima & CStr(priceUser("prices_cloud")("upg_pro_cloud_l"))
                            End If
                        End If
                    End If
                    FM("", "") = False
                    ' Without Cloud or SoloCloud, only the rows for versions the system already
                    ' has are removed: row 0 for Standard and row 1 for Pro. Otherwise both rows
                    ' go, and rows 2 and 3 go too unless SoloCloud is True and the system is not
                    ' Cloud.
                    If Not _Sistema.Cloud And Not SoloCloud Then
                        If _Sistema.VersioneStandard Then
                            Me.TableLayoutPanel1.RowStyles(0).Height = 0
                            Me.Height -= 100
                        End If

                        If _Sistema.VersionePRO Then
                            Me.TableLayoutPanel1.RowStyles(1).Height = 0
                            Me.Height -= 100
                        End If

                    Else
                        Me.TableLayoutPanel1.RowStyles(0).Height = 0
                        Me.Height -= 100
                        Me.TableLayoutPanel1.RowStyles(1).Height = 0
                        Me.Height -= 100
                        If Not SoloCloud Or _Sistema.Cloud Then
                            Me.TableLayoutPanel1.RowStyles(2).Height = 0
                            Me.TableLayoutPanel1.RowStyles(3).Height = 0
                            Me.Height -= 130 + 75
                        End If
                        ' A Cloud system with an empty TaglioCloud is treated as tier "s" from
                        ' here on, so the greying below applies to it.
                        If _Sistema.TaglioCloud = "" And _Sistema.Cloud Then _Sistema.TaglioCloud = "s"
                        ' "s", "m" and "l" all grey the Cloud S panel. "m" also greys panel 4 and
                        ' "l" also greys panel 5. The LightGray BackColor is what the hover
                        ' handlers test to leave a greyed panel untouched, and the blanked price
                        ' labels hide those prices.
                        If LCase(_Sistema.TaglioCloud) = "s" Or LCase(_Sistema.TaglioCloud) = "m" Or LCase(_Sistema.TaglioCloud) = "l" Then
                            Me.PictureBox3.Enabled = False
                            Me.Panel3.Enabled = False
                            Me.Label13.Enabled = False
                            Me.Label16.Enabled = False
                            Me.Label7.Enabled = False
                            Me.Label8.Enabled = False

                            Me.Panel3.BackColor = Color.LightGray
                            Me.Label13.ForeColor = Color.Gray

                            Me.Label7.Text = ""
                            Me.Label8.Text = ""

                        End If
                        If LCase(_Sistema.TaglioCloud) = "m" Then
                            Me.PictureBox4.Enabled = False
                            Me.Panel4.Enabled = False
                            Me.Label14.Enabled = False
                            Me.Label23.Enabled = False
                            Me.Label10.Enabled = False
                            Me.Label9.Enabled = False

                            Me.Panel4.BackColor = Color.LightGray
                            Me.Label14.ForeColor = Color.Gray

                            Me.Label10.Text = ""
                            Me.Label9.Text = ""

                        End If
                        If LCase(_Sistema.TaglioCloud) = "l" Then
                            Me.PictureBox5.Enabled = False
                            Me.Panel5.Enabled = False
                            Me.Label15.Enabled = False
                            Me.Label27.Enabled = False
                            Me.Label12.Enabled = False
                            Me.Label11.Enabled = False

                            Me.Panel5.BackColor = Color.LightGray
                            Me.Label15.ForeColor = Color.Gray

                            Me.Label12.Text = ""
                            Me.Label11.Text = ""
                        End If
                    End If

                End If

                ' The TRYFORFREE text is the default. TRYFOREVER replaces it only when "product"
                ' contains zero_expire and it converts to False. AndAlso keeps CBool from running
                ' on a missing key.
                Label20.Text = Replace(NT.TR("TRYFORFREE"), "*n*", vbNewLine)
                If (priceUser.TryGetValue("zero_expire", Nothing) AndAlso Not CBool(priceUser("zero_expire"))) Then
                    Label20.Text = Replace(NT.TR("TRYFOREVER"), "*n*", vbNewLine)
                End If

            Catch ex As Exception
                ' Any failure, such as network, parsing or a missing key, clears _Sistema and
                ' shows the message. Layout changes made before the failure are not undone.
                _Sistema = Nothing
                FM("", "") = False
                FM.VisualizzaErrore(ex.Message)

            End Try
        End Set
    End Property

    ''' <summary>
    ''' Panel14, Label20 and PictureBox8 together form the terms entry, and they stay clickable even
    ''' when PerUtenti is True.
    ''' </summary>
    Private Sub Panel14_Click(sender As Object, e As EventArgs) Handles Panel14.Click, Label20.Click, PictureBox8.Click
        CaricaCondizioniCloud()
    End Sub
    ''' <summary>
    ''' Every control in a tier group is wired to one handler. Each handler passes NT.Sistema, not
    ''' the Sistema property, to FM.GeneraOrdine along with the tier's TipoOrdine, then closes the
    ''' form.
    ''' </summary>
    Private Sub Panel1_Click(sender As Object, e As EventArgs) Handles Panel1.Click, Label1.Click, Label3.Click, Label5.Click, PictureBox1.Click
        If Not PerUtenti Then
            FM.GeneraOrdine(NT.Sistema, FMain.TipoOrdine.Standard, "", "")
            Me.Close()
        End If
    End Sub
    Private Sub Panel2_Click(sender As Object, e As EventArgs) Handles Panel2.Click, Label2.Click, Label4.Click, Label6.Click, PictureBox2.Click
        If Not PerUtenti Then
            FM.GeneraOrdine(NT.Sistema, FMain.TipoOrdine.Professional, "", "")
            Me.Close()
        End If

    End Sub
    Private Sub Panel3_Click(sender As Object, e As EventArgs) Handles Panel3.Click, Label8.Click, Label7.Click, PictureBox3.Click, Label13.Click, Label16.Click
        If Not PerUtenti Then
            FM.GeneraOrdine(NT.Sistema, FMain.TipoOrdine.CloudS, "", "")
            Me.Close()
        End If
    End Sub
    Private Sub Panel4_Click(sender As Object, e As EventArgs) Handles Panel4.Click, Label9.Click, Label10.Click, PictureBox4.Click, Label14.Click, Label23.Click
        If Not PerUtenti Then
            FM.GeneraOrdine(NT.Sistema, FMain.TipoOrdine.CloudM, "", "")
            Me.Close()
        End If
    End Sub
    Private Sub Panel5_Click(sender As Object, e As EventArgs) Handles Panel5.Click, Label11.Click, Label12.Click, PictureBox5.Click, Label15.Click, Label27.Click
        If Not PerUtenti Then
            FM.GeneraOrdine(NT.Sistema, FMain.TipoOrdine.CloudL, "", "")
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Panel14 is cleared even in per-user mode, but tier highlighting is skipped there. The
    ''' entered panel takes NT.ColoreSelezioneSfondoRiga, and every other non-LightGray panel goes
    ''' back to White, so only one highlight shows at a time.
    ''' </summary>
    Private Sub Panel1_MouseEnter(sender As Object, e As EventArgs) Handles Panel1.MouseEnter, Label1.MouseEnter, Label3.MouseEnter, Label5.MouseEnter, PictureBox1.MouseEnter
        If Me.Panel14.BackColor <> Color.LightGray Then
            Me.Panel14.BackColor = Color.White
        End If
        If Not PerUtenti Then
            Me.Panel1.BackColor = NT.ColoreSelezioneSfondoRiga
            If Me.Panel2.BackColor <> Color.LightGray Then
                Me.Panel2.BackColor = Color.White
            End If
            If Me.Panel3.BackColor <> Color.LightGray Then
                Me.Panel3.BackColor = Color.White
            End If
            If Me.Panel4.BackColor <> Color.LightGray Then
                Me.Panel4.BackColor = Color.White
            End If
            If Me.Panel5.BackColor <> Color.LightGray Then
                Me.Panel5.BackColor = Color.White
            End If
        End If
    End Sub

    ''' <summary>
    ''' Panel14 is highlighted in both layouts, which matches its click handler being active in
    ''' both.
    ''' </summary>
    Private Sub Panel14_MouseEnter(sender As Object, e As EventArgs) Handles Panel14.MouseEnter, Label20.MouseEnter, PictureBox8.MouseEnter
        Me.Panel14.BackColor = NT.ColoreSelezioneSfondoRiga
        If Me.Panel1.BackColor <> Color.LightGray Then
            Me.Panel1.BackColor = Color.White
        End If
        If Me.Panel2.BackColor <> Color.LightGray Then
            Me.Panel2.BackColor = Color.White
        End If
        If Me.Panel3.BackColor <> Color.LightGray Then
            Me.Panel3.BackColor = Color.White
        End If
        If Me.Panel4.BackColor <> Color.LightGray Then
            Me.Panel4.BackColor = Color.White
        End If
        If Me.Panel5.BackColor <> Color.LightGray Then
            Me.Panel5.BackColor = Color.White
        End If
    End Sub
    ''' <summary>
    ''' Each MouseLeave handler is wired only to the panel itself, so moving from the panel onto one
    ''' of its child labels also resets the colour. The child's MouseEnter handler then sets the
    ''' highlight again.
    ''' </summary>
    Private Sub Panel14_MouseLeave(sender As Object, e As EventArgs) Handles Panel14.MouseLeave
        Me.Panel14.BackColor = Color.White
    End Sub

    Private Sub Panel1_MouseLeave(sender As Object, e As EventArgs) Handles Panel1.MouseLeave
        Me.Panel1.BackColor = Color.White
    End Sub

    Private Sub Panel2_MouseEnter(sender As Object, e As EventArgs) Handles Panel2.MouseEnter, Label2.MouseEnter, Label4.MouseEnter, Label6.MouseEnter, PictureBox2.MouseEnter
        If Me.Panel14.BackColor <> Color.LightGray Then
            Me.Panel14.BackColor = Color.White
        End If

        If Not PerUtenti Then
            Me.Panel2.BackColor = NT.ColoreSelezioneSfondoRiga
            If Me.Panel1.BackColor <> Color.LightGray Then
                Me.Panel1.BackColor = Color.White
            End If
            If Me.Panel3.BackColor <> Color.LightGray Then
                Me.Panel3.BackColor = Color.White
            End If
            If Me.Panel4.BackColor <> Color.LightGray Then
                Me.Panel4.BackColor = Color.White
            End If
            If Me.Panel5.BackColor <> Color.LightGray Then
                Me.Panel5.BackColor = Color.White
            End If
        End If
    End Sub

    Private Sub Panel2_MouseLeave(sender As Object, e As EventArgs) Handles Panel2.MouseLeave
        Me.Panel2.BackColor = Color.White
    End Sub

    Private Sub Panel3_MouseEnter(sender As Object, e As EventArgs) Handles Panel3.MouseEnter, Label7.MouseEnter, Label8.MouseEnter, PictureBox3.MouseEnter, Label13.MouseEnter, Label16.MouseEnter
        If Me.Panel14.BackColor <> Color.LightGray Then
            Me.Panel14.BackColor = Color.White
        End If

        If Not PerUtenti Then
            Me.Panel3.BackColor = NT.ColoreSelezioneSfondoRiga
            If Me.Panel1.BackColor <> Color.LightGray Then
                Me.Panel1.BackColor = Color.White
            End If
            If Me.Panel2.BackColor <> Color.LightGray Then
                Me.Panel2.BackColor = Color.White
            End If
            If Me.Panel4.BackColor <> Color.LightGray Then
                Me.Panel4.BackColor = Color.White
            End If
            If Me.Panel5.BackColor <> Color.LightGray Then
                Me.Panel5.BackColor = Color.White
            End If
        End If
    End Sub

    Private Sub Panel3_MouseLeave(sender As Object, e As EventArgs) Handles Panel3.MouseLeave
        Me.Panel3.BackColor = Color.White
    End Sub

    Private Sub Panel4_MouseEnter(sender As Object, e As EventArgs) Handles Panel4.MouseEnter, Label9.MouseEnter, Label10.MouseEnter, PictureBox4.MouseEnter, Label14.MouseEnter, Label23.MouseEnter
        If Me.Panel14.BackColor <> Color.LightGray Then
            Me.Panel14.BackColor = Color.White
        End If

        If Not PerUtenti Then
            Me.Panel4.BackColor = NT.ColoreSelezioneSfondoRiga
            If Me.Panel1.BackColor <> Color.LightGray Then
                Me.Panel1.BackColor = Color.White
            End If
            If Me.Panel2.BackColor <> Color.LightGray Then
                Me.Panel2.BackColor = Color.White
            End If
            If Me.Panel3.BackColor <> Color.LightGray Then
                Me.Panel3.BackColor = Color.White
            End If
            If Me.Panel5.BackColor <> Color.LightGray Then
                Me.Panel5.BackColor = Color.White
            End If
        End If
    End Sub

    Private Sub Panel4_MouseLeave(sender As Object, e As EventArgs) Handles Panel4.MouseLeave
        Me.Panel4.BackColor = Color.White
    End Sub

    Private Sub Panel5_MouseEnter(sender As Object, e As EventArgs) Handles Panel5.MouseEnter, Label12.MouseEnter, Label11.MouseEnter, PictureBox5.MouseEnter, Label15.MouseEnter, Label27.MouseEnter
        If Me.Panel14.BackColor <> Color.LightGray Then
            Me.Panel14.BackColor = Color.White
        End If

        If Not PerUtenti Then
            Me.Panel5.BackColor = NT.ColoreSelezioneSfondoRiga
            If Me.Panel1.BackColor <> Color.LightGray Then
                Me.Panel1.BackColor = Color.White
            End If
            If Me.Panel2.BackColor <> Color.LightGray Then
                Me.Panel2.BackColor = Color.White
            End If
            If Me.Panel3.BackColor <> Color.LightGray Then
                Me.Panel3.BackColor = Color.White
            End If
            If Me.Panel4.BackColor <> Color.LightGray Then
                Me.Panel4.BackColor = Color.White
            End If
        End If
    End Sub

    Private Sub Panel5_MouseLeave(sender As Object, e As EventArgs) Handles Panel5.MouseLeave
        Me.Panel5.BackColor = Color.White

    End Sub

    ''' <summary>
    ''' Hovering over the bare table area clears every highlight that the enter handlers may have
    ''' left behind, while the LightGray panels keep their greyed colour.
    ''' </summary>
    Private Sub TableLayoutPanel1_MouseHover(sender As Object, e As EventArgs) Handles TableLayoutPanel1.MouseHover, TableLayoutPanel2.MouseHover
        If Not PerUtenti Then
            If Me.Panel1.BackColor <> Color.LightGray Then
                Me.Panel1.BackColor = Color.White
            End If
            If Me.Panel2.BackColor <> Color.LightGray Then
                Me.Panel2.BackColor = Color.White
            End If
            If Me.Panel3.BackColor <> Color.LightGray Then
                Me.Panel3.BackColor = Color.White
            End If
            If Me.Panel4.BackColor <> Color.LightGray Then
                Me.Panel4.BackColor = Color.White
            End If
            If Me.Panel5.BackColor <> Color.LightGray Then
                Me.Panel5.BackColor = Color.White
            End If
            If Me.Panel14.BackColor <> Color.LightGray Then
                Me.Panel14.BackColor = Color.White
            End If

        End If
    End Sub

    ''' <summary>
    ''' Process.Start hands LinkInfoCloud to the shell. Any exception is swallowed, so an unusable
    ''' link has no visible effect.
    ''' </summary>
    Private Sub Label19_Click(sender As Object, e As EventArgs) Handles Label19.Click, Label21.Click
        Try
            Process.Start(LinkInfoCloud)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub HyperlinkLabelControl1_Click(sender As Object, e As EventArgs) Handles HyperlinkLabelControl1.Click
        Me.Close()
    End Sub


    ''' <summary>
    ''' Top is moved by half of the old height before the height doubles, so the form grows around
    ''' its previous centre. For example, Top 300 and Height 400 become Top 100 and Height 800.
    ''' </summary>
    Private Sub SimpleButton2_Click(sender As Object, e As EventArgs) Handles SimpleButton2.Click
        Me.Top -= Me.Height / 2
        Me.Height *= 2

        CaricaCondizioniCloud()

    End Sub

    ''' <summary>
    ''' This is called from the Sistema setter, the Panel14 group, SimpleButton2 and outside code.
    ''' SimpleButton1 is disabled first because only Timer1's Tick turns it back on once the page
    ''' has been read.
    ''' </summary>
    Public Sub CaricaCondizioniCloud()
        Me.SimpleButton1.Enabled = False
        Try
            ' Errors from NT.SvuotaTEMP are ignored so the terms page still loads.
            NT.SvuotaTEMP()
        Catch ex As Exception

        End Try
        ' Only the exact value "it" selects the Italian HTML resource. Every other language gets
        ' the English one.
        If NT.Lingua = "it" Then
            File.WriteAllText(NT.PercorsoTemp & "cloud.html", My.Resources.cloud_lanvebex_it)
        Else
            File.WriteAllText(NT.PercorsoTemp & "cloud.html", My.Resources.cloud_lanvebex_en)
        End If
        With WebBrowser1
            ' Suppressing script errors keeps the embedded browser from popping up script error
            ' dialogs over the form.
            .ScriptErrorsSuppressed = True
            .Url = New Uri(String.Format(NT.PercorsoTemp & "cloud.html"))
        End With
        Me.XtraTabControl1.SelectedTabPage = XtraTabPage3
    End Sub

    Private Sub SimpleButton1_Click(sender As Object, e As EventArgs) Handles SimpleButton1.Click
        ' When FM.GeneraCloudZero returns False, its message is shown and the form stays open so
        ' the user can try again. Only on success does the code go on to FM.GeneraMenu and close
        ' the form.
        If Not FM.GeneraCloudZero(NT.Sistema, True, NT.Sistema.Seme, NT.Sistema.Etichetta, Errore) Then
            FM.VisualizzaErrore(Errore.MessaggioErrore)
            Exit Sub
        End If
        FM.GeneraMenu(False, Errore)
        Me.Close()
    End Sub

    Private Sub WebBrowser1_DocumentCompleted(sender As Object, e As WebBrowserDocumentCompletedEventArgs) Handles WebBrowser1.DocumentCompleted
        ' Scroll polling starts only once the document exists, since Tick dereferences
        ' WebBrowser1.Document and its body.
        Me.Timer1.Enabled = True
    End Sub

    Private Sub Timer2_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        ' The button unlocks when the body is within 70 pixels of its end. With a content height
        ' of 2000 and a browser height of 500, a ScrollTop of 1430 or more enables it. Nothing
        ' disables the button again while the page stays loaded.
        If Me.WebBrowser1.Document.GetElementsByTagName("body")(0).ScrollTop >= Me.WebBrowser1.Document.Body.ScrollRectangle.Height - Me.WebBrowser1.Height - 70 Then
            Me.SimpleButton1.Enabled = True
            Me.SimpleButton1.Appearance.BackColor = Color.SteelBlue
        End If
    End Sub

    Private Sub FVendita_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' The timer is stopped on close so Tick no longer reads the browser document while the
        ' form is going away.
        Timer1.Stop()

    End Sub
    Private Sub SimpleButton3_Click(sender As Object, e As EventArgs) Handles SimpleButton3.Click
        ' The user count is capped at 20 before the URL is built. An entry of 25 is sent as 20.
        If SpinEdit1.EditValue > 20 Then SpinEdit1.EditValue = 20
        ' The query carries the seed, the user count, the system name, the currency, the lowercase
        ' program code and the current culture name, such as "it-IT".
        Dim urlSito As String = "https://store.vendor.example/?page=product_redirect&seed=" & NT.Sistema.Seme & "&cloud=1&upgrade_from=cloud_users" &
                                "&users=" & SpinEdit1.Text & "&db=" & NT.Sistema.NomeSistema & "&currency=" & NT.Valuta & "&system=" & LCase(SiglaProgramma) & "&locale=" & Globalization.CultureInfo.CurrentCulture.Name
        ' The account token is appended only when the current account has a non-empty one.
        If NT.AccountMCP(NT.AccountAttuale).TokenAccount <> "" Then urlSito &= "&token=" & NT.AccountMCP(NT.AccountAttuale).TokenAccount
        Dim uri As New Uri(urlSito)
        ' AbsoluteUri gives the escaped form of the built address, which is then opened through
        ' the shell.
        Process.Start(uri.AbsoluteUri)
        Me.Close()
    End Sub

    Private Sub SimpleButton4_Click(sender As Object, e As EventArgs) Handles SimpleButton4.Click
        ' An empty path from NT.PresenzaFileUpdate skips both the backup and the launch.
        Dim filePatch As String = NT.PresenzaFileUpdate()
        If filePatch <> "" Then
            Try
                Dim Info = New FileInfo(Application.ExecutablePath)
                ' The running executable is copied next to itself as "<name>.<NTID>.backup".
                ' File.Copy does not overwrite, so an existing backup raises an exception, which
                ' is ignored, and the launch still happens.
                File.Copy(Application.ExecutablePath, Info.DirectoryName & "\" & Info.Name & "." & NT.NTID.ToString & ".backup")
            Catch ex As Exception
            End Try
            Process.Start(filePatch)
        End If
        ' End terminates the whole application right away, whether or not an update file was
        ' found.
        Me.Close()
        End
    End Sub

    Private Sub SimpleButton5_Click(sender As Object, e As EventArgs) Handles SimpleButton5.Click
        Me.Close()
    End Sub
End Class
