' Advances a multi-page setup wizard by one step each time Avanti runs. It reads the flow kind in
' Storia and the tab page now showing, checks that page's inputs, and does the step's work. It
' then either switches XtraTabControl1 to the next page, closes the form, or hands off to
' VaiAConferma, ConfiguraDataBase, CreaDBDaTemplate or CaricaTemplateOnLine. The work covers
' signing in to or registering an account, creating a cloud or local database, linking an existing
' database through an OLE DB connection string, and filling a new database from a template
' package. Steps share state through form fields such as SAccount, SSistema, Errore, NUOVO,
' DbLocale and PerUtente, and through the NT.AccountMCP dictionary, which is written back with
' NT.SalvaSettaggiMCP after each change. Template packages are unpacked by EstraiPacchetto into
' NT.PercorsoTemp, and estrazione.txt is read as JSON before CSincro.InstallaPacchetto applies it.
Imports System.Data.OleDb
Imports System.Globalization
Imports System.IO
Imports System.Net
Imports Ionic.Zip
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

Partial Friend Class FStart
    Inherits DevExpress.XtraEditors.XtraForm

    ''' <summary>
    ''' The order of the checks decides which branch runs. The NuovoDataBaseCloud flow is handled
    ''' first and always returns. XtraTabPage17 is tested next for every flow. Then come the blocks
    ''' for AggiungiTemplateDAFile, AggiungiTemplate and TrasformaInSQLServer. Last is a shared
    ''' block for NuovaInstallazione, AggiungiDataBase and AggiungiTemplateDAFile that dispatches on
    ''' the current page. Me.Close does not end the method, so the page and RadioGroup tests that
    ''' follow a Close must not match the page that was just handled.
    ''' </summary>
    Private Sub Avanti()
        ' The cloud flow moves from XtraTabPage3 (choose a template) to XtraTabPage10 (name the
        ' database), then fetches product details and shows plan cards on XtraTabPage18.
        ' XtraTabPage19 creates the database directly through FM.GeneraCloudZero.
        If Storia = TipoStoria.NuovoDataBaseCloud Then
            ' PerUtente is set only when the product details mark the price as per user, so this
            ' branch runs only on the per-user card layout built further down, where NavAvanti
            ' stays visible.
            If XtraTabControl1.SelectedTabPage.Equals(XtraTabPage18) And PerUtente Then
                ' Caps the requested user count at 20 before the address is built; a value of 35
                ' goes out as 20.
                If SpinEdit1.EditValue > 20 Then SpinEdit1.EditValue = 20
                ' The query carries the template seed, the user count, the database label typed in
                ' CTestone7, the currency from NT.Valuta and the current culture name, such as
                ' it-IT or en-US.
                Dim kkk As String = "https://store.example/?page=product_redirect&seed=" + CModelliOnLine1.SemeTemplate + "&cloud=1&new_cloud=cloud_users&users=" + SpinEdit1.Text + "&dblabel=" + CTestone7.TestoInserito + "&currency=" + NT.Valuta + "&locale=" + CultureInfo.CurrentCulture.Name
                ' The account token is appended only when the current account has one, so an
                ' account without a token reaches the store page without it.
                If NT.AccountMCP.Item(NT.AccountAttuale).TokenAccount <> "" Then kkk = kkk + "&token=" + NT.AccountMCP.Item(NT.AccountAttuale).TokenAccount
                ' The Uri constructor throws UriFormatException on a malformed address.
                ' AbsoluteUri gives back the escaped form that Process.Start passes to the shell,
                ' which opens it with the default handler; the wizard then closes.
                Dim uri As New Uri(kkk)

                Process.Start(uri.AbsoluteUri)
                Me.Close()
            End If
            If XtraTabControl1.SelectedTabPage.Equals(XtraTabPage19) Then
                ' FM.GeneraCloudZero gets the current system, the template seed and the typed
                ' label. On failure the message in Errore is shown and the page stays where it is.
                If Not FM.GeneraCloudZero(NT.Sistema, False, CModelliOnLine1.SemeTemplate, CTestone7.TestoInserito, Errore) Then
                    VisualizzaErrore(Errore.MessaggioErrore)
                    Exit Sub
                End If
                VecchioSistema = ""

                Me.Close()
            End If
            ' A template must be chosen in CModelliOnLine1 (a non-empty LinkTemplate). Its name is
            ' copied into both name boxes so the naming page opens prefilled. CTestone8 is hidden
            ' because no file path is needed for a cloud database.
            If XtraTabControl1.SelectedTabPage.Equals(XtraTabPage3) Then
                If CModelliOnLine1.LinkTemplate = "" Then
                    VisualizzaErrore(NT.TR("SELECTPATHTEMPLATEDB"))
                    Exit Sub
                End If
                NavIndietro.Visible = True
                Titolo = NT.TR("INSERTNAMEDBTOCREATE")

                LabelControl14.Text = NT.TR("")
                PictureBox17.Image = My.Resources.database256

                CTestone7.TestoInserito = CModelliOnLine1.NomeTemplate
                CTestone10.TestoInserito = CModelliOnLine1.NomeTemplate

                CTestone8.Visible = False
                XtraTabControl1.SelectedTabPage = XtraTabPage10
                Exit Sub
            End If
            ' The database name must be non-empty and must differ, ignoring case, from every label
            ' already held by the current account; "Sales" collides with an existing "sales".
            If XtraTabControl1.SelectedTabPage.Equals(XtraTabPage10) Then
                If CTestone7.TestoInserito = "" Then
                    VisualizzaErrore(NT.TR("INSERTNAMEDBTOCREATE"))
                    Exit Sub
                End If
                ' SAccount is taken fresh from the current account here, so the cloud name check
                ' and the later server check both use the active account.
                SAccount = NT.AccountMCP.Item(NT.AccountAttuale)
                For Each CC1 As CSistema In SAccount.Sistemi
                    If CC1.Etichetta.ToLower = CTestone7.TestoInserito.ToLower Then
                        VisualizzaErrore(NT.TR("NAMEDBALREADYEX"))
                        Exit Sub
                    End If
                Next
                Dim response As HttpWebResponse
                ' VisualizzaAttesa is an indexed property: setting it to True with a title and a
                ' text shows the wait display, and setting it to False hides it again.
                VisualizzaAttesa(NT.TR("ECOMMERCE"), NT.TR("UPLOADTEMPONLINE")) = True

                ' The product-details request carries the template seed, the currency and the
                ' lower-cased SiglaProgramma; the response body is read in full as JSON.
                response = NT.CreaConnessioneHTTP("https://app.service.example/_master/?action=product_template_details&seed=" + CModelliOnLine1.SemeTemplate + "&currency=" + NT.Valuta + "&system=" + LCase(SiglaProgramma)).GetResponse()
                Dim resStream As StreamReader = New StreamReader(response.GetResponseStream())
                ' Deserializing into Dictionary(Of String, Object) leaves nested objects as
                ' Json.NET JObject values, which is why product is read below as a JObject and
                ' indexed by key.
                Dim APIJSONRit As Dictionary(Of String, Object) = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(resStream.ReadToEnd)
                resStream.Close()
                response.Close()
                resStream.Dispose()
                response.Dispose()
                response = Nothing
                ' When an error key is present, the wait display is hidden whatever its value.
                ' Only a true error stops the step and shows error_message; a false error lets the
                ' step continue.
                If APIJSONRit.ContainsKey("error") Then
                    VisualizzaAttesa = False
                    If APIJSONRit.Item("error") = True Then
                        VisualizzaErrore(APIJSONRit.Item("error_message"))
                        Exit Sub
                    End If
                End If
                ' The seed inside the product object, not the template seed, is what the
                ' server-side name check receives.
                Dim aa As String = APIJSONRit.Item("product")("seed")
                Dim CS As New CSincro
                ' ControllaNomeDatabaseCloud returning True is treated as the name already being
                ' taken on the server, which is reported the same way as a local duplicate.
                If CS.ControllaNomeDatabaseCloud(SAccount, aa, CTestone7.TestoInserito, Errore) Then
                    VisualizzaAttesa = False
                    VisualizzaErrore(NT.TR("NAMEDBALREADYEX"))
                    Exit Sub
                End If
                Titolo = NT.TR("SELCLOUDTYPE")
                Dim BB As JObject = APIJSONRit.Item("product")
                Dim validexts As String
                ' The currency symbol is put in front of every price label; with a symbol of € and
                ' a price of 9.90 the label reads €9.90.
                validexts = BB("price_currency_symbol").ToString
                ' First resets the plan cards to the size-based layout: hand cursors, feature
                ' labels 86 pixels tall, price labels at 228 and 255, the planet images, the CLOUD
                ' S, M and L titles, and the second row of TableLayoutPanel4 collapsed to height
                ' 0. The per-user branch then overrides part of this.
                PerUtente = False
                PictureBox9.Cursor = Cursors.Hand
                PictureBox10.Cursor = Cursors.Hand
                PictureBox11.Cursor = Cursors.Hand
                Label13.Cursor = Cursors.Hand
                Label14.Cursor = Cursors.Hand
                Label15.Cursor = Cursors.Hand
                Label16.Cursor = Cursors.Hand
                Label23.Cursor = Cursors.Hand
                Label27.Cursor = Cursors.Hand
                Label7.Cursor = Cursors.Hand
                Label10.Cursor = Cursors.Hand
                Label12.Cursor = Cursors.Hand
                Panel15.Cursor = Cursors.Hand
                Panel16.Cursor = Cursors.Hand
                Panel17.Cursor = Cursors.Hand
                Label16.Height = 86
                Label23.Height = 86
                Label27.Height = 86
                Label7.Top = 228
                Label10.Top = 228
                Label12.Top = 228
                Label8.Top = 255
                Label9.Top = 255
                Label11.Top = 255
                PictureBox9.Image = My.Resources.terra
                PictureBox10.Image = My.Resources.saturno
                PictureBox11.Image = My.Resources.giove
                Label13.Text = "CLOUD S"
                Label14.Text = "CLOUD M"
                Label15.Text = "CLOUD L"
                TableLayoutPanel4.RowStyles(1).Height = 0
                ' For per-user products, the feature labels shrink from 86 to 36 pixels and the
                ' price labels move up by the same 50 pixels (228 to 178, 255 to 205). The cursors
                ' go back to default, the second table row opens to 50, and PerUtente is set so
                ' the next Avanti call on XtraTabPage18 opens the store.
                If BB("price_per_user") Then
                    Label16.Height = 36
                    Label23.Height = 36
                    Label27.Height = 36
                    Label7.Top = 178
                    Label10.Top = 178
                    Label12.Top = 178
                    Label8.Top = 205
                    Label9.Top = 205
                    Label11.Top = 205
                    PictureBox9.Image = My.Resources._2_utenti
                    PictureBox10.Image = My.Resources._3_utenti
                    PictureBox11.Image = My.Resources._5_utenti
                    PictureBox9.Cursor = Cursors.Default
                    PictureBox10.Cursor = Cursors.Default
                    PictureBox11.Cursor = Cursors.Default
                    Label13.Cursor = Cursors.Default
                    Label14.Cursor = Cursors.Default
                    Label15.Cursor = Cursors.Default
                    Label16.Cursor = Cursors.Default
                    Label23.Cursor = Cursors.Default
                    Label27.Cursor = Cursors.Default
                    Label7.Cursor = Cursors.Default
                    Label10.Cursor = Cursors.Default
                    Label12.Cursor = Cursors.Default
                    Panel15.Cursor = Cursors.Default
                    Panel16.Cursor = Cursors.Default
                    Panel17.Cursor = Cursors.Default

                    TableLayoutPanel4.RowStyles(1).Height = 50
                    XtraTabControl1.SelectedTabPage = XtraTabPage18
                    PerUtente = True
                    ' Each feature list is a JSON array joined one item per line, with a trailing
                    ' newline. The array ["A","B"] becomes "A", newline, "B", newline.
                    ' JValue.ToString yields the raw text without quotes.
                    Dim AB1 As JArray = BB("prices_users").Item("features_user_1")
                    Dim A1S As String = ""
                    For Each AB In AB1
                        A1S = A1S + AB.ToString + vbNewLine
                    Next

                    Label16.Text = A1S
                    AB1 = BB("prices_users").Item("features_user_3")
                    A1S = ""
                    For Each AB In AB1
                        A1S = A1S + AB.ToString + vbNewLine
                    Next

                    Label23.Text = A1S
                    AB1 = BB("prices_users").Item("features_user_5")
                    A1S = ""
                    For Each AB In AB1
                        A1S = A1S + AB.ToString + vbNewLine
                    Next

                    Label27.Text = A1S
                    ' Per-user price labels read symbol, price, " / " and the translated word for
                    ' user; with € and 5 this gives €5 / user. The three tiers are read from
                    ' user_1, user_3 and user_5.
                    Label7.Text = validexts + BB("prices_users").Item("user_1").ToString + " / " + NT.TR("USER")
                    Label10.Text = validexts + BB("prices_users").Item("user_3").ToString + " / " + NT.TR("USER")
                    Label12.Text = validexts + BB("prices_users").Item("user_5").ToString + " / " + NT.TR("USER")
                    Label13.Text = "1 + " + NT.TR("USERS")
                    Label14.Text = "3 + " + NT.TR("USERS")
                    Label15.Text = "5 + " + NT.TR("USERS")
                Else
                    ' Flat cloud sizes take their feature lists from features_cloud_s,
                    ' features_cloud_m and features_cloud_l under prices_cloud.
                    Dim AB1 As JArray = BB("prices_cloud").Item("features_cloud_s")
                    Dim A1S As String = ""
                    For Each AB In AB1
                        A1S = A1S + AB.ToString + vbNewLine
                    Next

                    Label16.Text = A1S

                    AB1 = BB("prices_cloud").Item("features_cloud_m")
                    A1S = ""
                    For Each AB In AB1
                        A1S = A1S + AB.ToString + vbNewLine
                    Next

                    Label23.Text = A1S

                    AB1 = BB("prices_cloud").Item("features_cloud_l")
                    A1S = ""
                    For Each AB In AB1
                        A1S = A1S + AB.ToString + vbNewLine
                    Next

                    Label27.Text = A1S
                    ' An empty discount string selects the list price. With cloud_s of 20 and an
                    ' empty discount_cloud_s the label shows 20; with a discount_cloud_s of 15 it
                    ' shows 15 instead. The same rule repeats for the M and L sizes.
                    If BB("prices_cloud").Item("discount_cloud_s").ToString = "" Then

                        Label7.Text = validexts + BB("prices_cloud").Item("cloud_s").ToString
                    Else
                        Label7.Text = validexts + BB("prices_cloud").Item("discount_cloud_s").ToString
                    End If
                    If BB("prices_cloud").Item("discount_cloud_m").ToString = "" Then
                        Label10.Text = validexts + BB("prices_cloud").Item("cloud_m").ToString
                    Else
                        Label10.Text = validexts + BB("prices_cloud").Item("discount_cloud_m").ToString
                    End If
                    If BB("prices_cloud").Item("discount_cloud_l").ToString = "" Then

                        Label12.Text = validexts + BB("prices_cloud").Item("cloud_l").ToString
                    Else
                        Label12.Text = validexts + BB("prices_cloud").Item("discount_cloud_l").ToString
                    End If
                    ' NavAvanti is hidden only on the size-card layout. The per-user layout keeps
                    ' it visible, so the next Avanti goes through the XtraTabPage18 branch above.
                    XtraTabControl1.SelectedTabPage = XtraTabPage18

                    NavAvanti.Visible = False
                    Exit Sub
                End If
            End If
            ' Every path through the cloud flow ends here, so nothing below runs while Storia is
            ' NuovoDataBaseCloud.
            Exit Sub
        End If


        ' On XtraTabPage17 the wizard moves to the first pending data page in a fixed order:
        ' information (XtraTabPage11), then counters (XtraTabPage12), then constants
        ' (XtraTabPage13). With none pending it closes. This test runs for every Storia value.
        If XtraTabControl1.SelectedTabPage.Equals(XtraTabPage17) Then
            If EsisteInfo Then
                Titolo = NT.TR("INSERTYOURDATA")
                NavIndietro.Visible = False
                XtraTabControl1.SelectedTabPage = XtraTabPage11
                VisualizzaAttesa = False
                NavAvanti.Caption = NT.TR("FORWARD")
                Exit Sub
            End If
            If EsisteContatori Then
                Titolo = NT.TR("INSERTVALUECOUNTER")
                NavIndietro.Visible = False
                XtraTabControl1.SelectedTabPage = XtraTabPage12
                VisualizzaAttesa = False
                NavAvanti.Caption = NT.TR("FORWARD")


                Exit Sub
            End If
            If EsisteCostanti Then
                Titolo = NT.TR("CHECKVALUECOUNTER")
                NavIndietro.Visible = False
                XtraTabControl1.SelectedTabPage = XtraTabPage13
                VisualizzaAttesa = False
                NavAvanti.Caption = NT.TR("FORWARD")
                Exit Sub
            End If

            Me.Close()
        End If
        ' When a template is added from a file, the naming page checks the name against the
        ' current account. It then builds the database from the package path held in CTestone9;
        ' other pages of this flow fall through to the shared block further down.
        If Storia = TipoStoria.AggiungiTemplateDAFile Then
            If XtraTabControl1.SelectedTabPage.Equals(XtraTabPage10) Then
                If CTestone7.TestoInserito = "" Then
                    VisualizzaErrore(NT.TR("INSERTNAMEDBTOCREATE"))
                    Exit Sub
                End If
                SAccount = NT.AccountMCP.Item(NT.AccountAttuale)
                For Each CC1 As CSistema In SAccount.Sistemi
                    If CC1.Etichetta.ToLower = CTestone7.TestoInserito.ToLower Then
                        VisualizzaErrore(NT.TR("NAMEDBALREADYEX"))
                        Exit Sub
                    End If
                Next

                If CreaDBDaTemplate(CTestone9.TestoInserito, Errore) = False Then
                    VisualizzaErrore(Errore.MessaggioErrore)
                    VisualizzaAttesa = False
                    Exit Sub
                End If
                Exit Sub
            End If
        Else
            ' This flow keeps the SAccount already chosen earlier, so the duplicate-name loop
            ' relies on that field having been set before this page.
            If Storia = TipoStoria.AggiungiTemplate Then
                If XtraTabControl1.SelectedTabPage.Equals(XtraTabPage10) Then
                    If CTestone7.TestoInserito = "" Then
                        VisualizzaErrore(NT.TR("INSERTNAMEDBTOCREATE"))
                        Exit Sub
                    End If
                    For Each CC1 As CSistema In SAccount.Sistemi
                        If CC1.Etichetta.ToLower = CTestone7.TestoInserito.ToLower Then
                            VisualizzaErrore(NT.TR("NAMEDBALREADYEX"))
                            Exit Sub
                        End If
                    Next
                    NavIndietro.Visible = True
                    CaricaTemplateOnLine()
                    Exit Sub
                End If
                ' Choosing the third database option (RadioGroup2 index 2) leads to the
                ' connection-string page XtraTabPage4 instead of downloading the template.
                If XtraTabControl1.SelectedTabPage.Equals(XtraTabPage3) Then
                    If RadioGroup2.SelectedIndex = 2 Then
                        LabelControl1.Text = NT.TR("DESCADVCON")
                        PictureBox17.Image = My.Resources.database256

                        CTestone8.Visible = False
                        XtraTabControl1.SelectedTabPage = XtraTabPage4
                        Exit Sub
                    End If
                    If CModelliOnLine1.LinkTemplate = "" Then
                        VisualizzaErrore(NT.TR("SELECTPATHTEMPLATEDB"))
                        Exit Sub
                    End If
                    CTestone7.TestoInserito = CModelliOnLine1.NomeTemplate
                    CTestone10.TestoInserito = CModelliOnLine1.NomeTemplate
                    ' For a purchased template the user is asked whether to install its licence.
                    ' Cancel stops the step. No leaves GGUIDAcquisto and LinkAcquisto empty, so no
                    ' licence is installed later. Yes copies both values from the template
                    ' control.
                    If CModelliOnLine1.GGUIDAcquisto <> "" Then
                        GGUIDAcquisto = ""
                        LinkAcquisto = ""
                        Dim TT As FMessaggio.TipoMessaggio = NT.CBOX(NT.TR("QUESTINSTALLLICENSENEWDB"), FMessaggio.TipoPulsanti.SINOAnnulla, FMessaggio.TipoIcona.Domanda, "OK")
                        If TT = FMessaggio.TipoMessaggio.Annulla Then Exit Sub
                        If TT = FMessaggio.TipoMessaggio.Si Then
                            GGUIDAcquisto = CModelliOnLine1.GGUIDAcquisto
                            LinkAcquisto = CModelliOnLine1.LinkAcquisto
                        End If
                    End If
                    ' Removes any package left at the fixed download path by an earlier run before
                    ' the new download is written there.
                    If File.Exists(NT.PercorsoTempUpdate + "pack.zenrerex") Then
                        File.Delete(NT.PercorsoTempUpdate + "pack.zenrerex")
                    End If

                    VisualizzaAttesa(NT.TR("LOADTEMPLATEONLINE"), NT.TR("DOWNTEMPLATESEL")) = True
                    Try
                        ' WebClient.DownloadFile runs synchronously on the UI thread. Any network
                        ' or HTTP failure arrives as an exception, whose message is shown before
                        ' the step stops.
                        Dim wClient As New Net.WebClient
                        wClient.DownloadFile(CModelliOnLine1.LinkTemplate, NT.PercorsoTempUpdate + "pack.zenrerex")
                    Catch ex As Exception

                        VisualizzaAttesa = False
                        VisualizzaErrore(ex.Message)
                        Exit Sub
                    End Try
                    VisualizzaAttesa = False
                    If CreaDBDaTemplate(NT.PercorsoTempUpdate + "pack.zenrerex", Errore) = False Then
                        VisualizzaAttesa = False
                        VisualizzaErrore(Errore.MessaggioErrore)
                        Exit Sub
                    End If
                    ' After a successful creation the flow becomes AggiungiDataBase, so later
                    ' Avanti calls are handled by the shared block below and not by this one.
                    Storia = TipoStoria.AggiungiDataBase
                    Exit Sub
                End If
            Else
                ' Moves the current database to SQL Server. The step needs a name and a connection
                ' string, opens the connection, and extracts the current system's content into a
                ' dictionary. It then creates the base schema in the new database, installs the
                ' extracted content into it, repoints NT.Sistema, saves the account settings and
                ' sets Conferma before closing.
                If Storia = TipoStoria.TrasformaInSQLServer Then
                    If XtraTabControl1.SelectedTabPage.Equals(XtraTabPage4) Then

                        If CTestone10.TestoInserito = "" Then
                            VisualizzaErrore(NT.TR("INSERTNAMEDBTOCREATE"))
                            Exit Sub
                        End If
                        If MemoEdit1.Text = "" Then
                            VisualizzaErrore(NT.TR("NOSTRINGCON"))
                            Exit Sub
                        End If
                        VisualizzaAttesa(NT.TR("CREATEDB"), NT.TR("PROGRAMCREATEDB")) = True
                        Dim CN1 As New OleDb.OleDbConnection
                        Try
                            CN1.ConnectionString = MemoEdit1.Text
                            CN1.Open()
                        Catch ex As Exception
                            VisualizzaErrore(ex.Message)
                            Exit Sub
                        End Try

                        Dim CS As New CSincro
                        ' EstraiDataBase returns Nothing on failure and puts the reason in Errore,
                        ' which is why Nothing is the check made here.
                        Dim nn As Dictionary(Of String, Object) = CS.EstraiDataBase(NT.Sistema, True, Errore)
                        If IsNothing(nn) Then
                            VisualizzaErrore(Errore.MessaggioErrore)
                            VisualizzaAttesa = False
                            Exit Sub
                        End If
                        ' The new system copies user name and the TID, TIDServer and IDUtente
                        ' identifiers from the current one. It has no file name or path, since
                        ' everything lives behind the connection string and the open CN1.
                        Dim SSS As CSistema = New CSistema
                        SSS.Cloud = False
                        SSS.NomeUtente = NT.Sistema.NomeUtente
                        SSS.TID = NT.Sistema.TID
                        SSS.TIDServer = NT.Sistema.TIDServer
                        SSS.IDUtente = NT.Sistema.IDUtente
                        SSS.TipoDB = CDati.TipoDataBase.SQLServer
                        SSS.DBCollegato = True
                        SSS.Etichetta = CTestone10.TestoInserito
                        SSS.NomeSistema = NT.CreaNomeSistema(CTestone10.TestoInserito)
                        SSS.NomeFile = ""
                        SSS.PercorsoDataBase = ""
                        SSS.CN = CN1
                        SSS.StringaDataBase = MemoEdit1.Text
                        If Not DB.CreaDataBaseBase(SSS, SSS.NomeUtente, SSS.PassWordUtente, True, Errore, True) Then
                            VisualizzaErrore(Errore.MessaggioErrore)
                            VisualizzaAttesa = False
                            Exit Sub
                        End If
                        ' Serializing and deserializing the extracted dictionary yields a fresh
                        ' copy whose nested values are Json.NET JObject and JArray values, the
                        ' same kinds produced when a package is read from estrazione.txt.
                        Dim NNS As Dictionary(Of String, Object) = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(JsonConvert.SerializeObject(nn))
                        If Not CS.InstallaPacchetto(SAccount, SSS, False, NNS, False, False, False, False, Errore, Nothing, Nothing, False) Then
                            VisualizzaErrore(Errore.MessaggioErrore)
                            VisualizzaAttesa = False
                            Exit Sub
                        End If

                        ' Only after the install succeeds is NT.Sistema switched to SQL Server,
                        ' with an empty database path and the new connection.
                        NT.Sistema.StringaDataBase = SSS.StringaDataBase
                        NT.Sistema.TipoDB = CDati.TipoDataBase.SQLServer
                        NT.Sistema.PercorsoDataBase = ""
                        NT.Sistema.CN = CN1

                        VisualizzaAttesa = False
                        If Not NT.SalvaSettaggiMCP(NT.AccountMCP, NT.CNMCP, Errore) Then
                            VisualizzaErrore(Errore.CodiceErrore)
                            VisualizzaAttesa = False
                            Exit Sub
                        End If
                        Conferma = True

                        Me.Close()
                    End If
                End If
            End If
        End If

        ' The shared block dispatches on the current page for the three listed flows. XtraTabPage4
        ' handles a database reached through a typed connection string, and the pages after it
        ' handle data entry, account setup and template choice.
        If Storia = TipoStoria.NuovaInstallazione Or Storia = TipoStoria.AggiungiDataBase Or Storia = TipoStoria.AggiungiTemplateDAFile Then
            If XtraTabControl1.SelectedTabPage.Equals(XtraTabPage4) Then
                If CTestone10.TestoInserito = "" Then
                    VisualizzaErrore(NT.TR("INSERTNAMEDBTOCREATE"))
                    Exit Sub
                End If
                ' The name typed on the connection page (CTestone10) is checked, ignoring case,
                ' against the current account's labels. It is then copied into CTestone7, which
                ' the system-building code below reads.
                SAccount = NT.AccountMCP.Item(NT.AccountAttuale)
                For Each CC1 As CSistema In SAccount.Sistemi
                    If CC1.Etichetta.ToLower = CTestone10.TestoInserito.ToLower Then
                        VisualizzaErrore(NT.TR("NAMEDBALREADYEX"))
                        Exit Sub
                    End If
                Next
                CTestone7.TestoInserito = CTestone10.TestoInserito
                If MemoEdit1.Text = "" Then
                    VisualizzaErrore(NT.TR("NOSTRINGCON"))
                    Exit Sub
                End If

                ' The connection is opened only to prove the string works and to read its
                ' provider. A provider of SQLOLEDB, in any case, selects SQL Server, and any other
                ' provider is treated as Access. The connection is closed straight after.
                Dim CN As New OleDb.OleDbConnection
                Try
                    CN.ConnectionString = MemoEdit1.Text
                    CN.Open()
                Catch ex As Exception
                    VisualizzaErrore(ex.Message)
                    Exit Sub
                End Try
                Dim TpDB As CDati.TipoDataBase = CDati.TipoDataBase.Access
                If UCase(CN.Provider) = "SQLOLEDB" Then TpDB = CDati.TipoDataBase.SQLServer
                CN.Close()

                Dim nSistema As CSistema
                ' RadioGroup3 index 4 links an existing SQL Server database as it is, with an
                ' ADMIN user and zero identifiers, whatever provider was detected. That option is
                ' enabled only when RadioGroup2 index 2 was chosen on the database-type page.
                If RadioGroup3.SelectedIndex = 4 Then
                    Dim CC As New CSistema
                    CC.Cloud = False

                    CC.NomeUtente = "ADMIN"

                    CC.TID = 0
                    CC.TIDServer = 0
                    CC.IDUtente = 0
                    CC.TipoDB = CDati.TipoDataBase.SQLServer
                    CC.DBCollegato = True
                    CC.Etichetta = CTestone7.TestoInserito
                    CC.NomeSistema = NT.CreaNomeSistema(CTestone7.TestoInserito)
                    CC.NomeFile = ""
                    CC.PercorsoDataBase = ""
                    CC.StringaDataBase = MemoEdit1.Text
                    SAccount.Sistemi.Add(CC)
                    ' The account is removed and added again under its name because Dictionary.Add
                    ' throws on an existing key. This leaves the key mapped to the SAccount object
                    ' just changed.
                    If NT.AccountMCP.ContainsKey(SAccount.NomeAccount) Then NT.AccountMCP.Remove(SAccount.NomeAccount)
                    NT.AccountMCP.Add(SAccount.NomeAccount, SAccount)
                    If Not NT.SalvaSettaggiMCP(NT.AccountMCP, NT.CNMCP, Errore) Then
                        VisualizzaErrore(Errore.CodiceErrore)
                        VisualizzaAttesa = False
                        Exit Sub
                    End If
                    SSistema = CC
                    Me.Close()
                Else


                    VisualizzaAttesa(NT.TR("CREATEDB"), NT.TR("PROGRAMCREATEDB")) = True
                    ' The detected database type and the typed connection string go to
                    ' CreaSistemaLocale, which returns Nothing on failure with the reason in
                    ' Errore.
                    nSistema = CreaSistemaLocale(SAccount, ParametriDataBase, Not DbLocale, Errore, MemoEdit1.Text, TpDB)
                    If IsNothing(nSistema) Then
                        VisualizzaErrore(Errore.MessaggioErrore)
                        VisualizzaAttesa = False
                        Exit Sub
                    End If
                    If NT.AccountMCP.ContainsKey(SAccount.NomeAccount) Then NT.AccountMCP.Remove(SAccount.NomeAccount)
                    NT.AccountMCP.Add(SAccount.NomeAccount, SAccount)
                    If Not NT.SalvaSettaggiMCP(NT.AccountMCP, NT.CNMCP, Errore) Then
                        VisualizzaErrore(Errore.CodiceErrore)
                        VisualizzaAttesa = False
                        Exit Sub
                    End If
                    SSistema = nSistema
                End If
                ' RadioGroup3 index 0 keeps the new database empty and goes straight to
                ' confirmation.
                If RadioGroup3.SelectedIndex = 0 Then
                    VisualizzaAttesa = False
                    VaiAConferma()

                    Exit Sub
                End If

                ' RadioGroup3 index 3 fills the new database from a template file. The temp folder
                ' is emptied and the package extracted, so estrazione.txt comes from this package.
                ' The step then clears so_settings, installs, adjusts currency fields, keeps the
                ' package SEED when present, and saves the system settings.
                If RadioGroup3.SelectedIndex = 3 Then
                    NT.SvuotaTEMP()

                    Using CC As ZipFile = ZipFile.Read(CTestone9.TestoInserito)

                        EstraiPacchetto(CC, NT.PercorsoTemp)
                    End Using
                    SSistema.EseguiSQL("DELETE FROM so_settings", Errore, "XXX", False)
                    Dim nn As Dictionary(Of String, Object) = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(System.IO.File.ReadAllText(NT.PercorsoTemp + "estrazione.txt"))
                    Dim CS As New CSincro
                    If Not CS.InstallaPacchetto(SAccount, SSistema, True, nn, False, False, False, False, Errore, Nothing, Nothing, False) Then
                        VisualizzaErrore(Errore.MessaggioErrore)
                        VisualizzaAttesa = False
                        Exit Sub
                    End If
                    If Not CS.CambiaCampiValuta(SSistema, Errore) Then
                        VisualizzaAttesa = False
                        VisualizzaErrore(Errore.MessaggioErrore)
                        Exit Sub
                    End If
                    If nn.ContainsKey("data") Then
                        Dim GD As JObject = nn.Item("data")
                        ' TryGetValue is used only as a presence test; the SEED value itself is
                        ' read through Item and converted on assignment.
                        If GD.TryGetValue("SEED", Nothing) Then SSistema.Seme = GD.Item("SEED")
                    End If
                    If Not SSistema.SalvaSettaggiSO(Errore) Then
                        VisualizzaErrore(Errore.CodiceErrore)
                        VisualizzaAttesa = False
                        Exit Sub
                    End If
                    VisualizzaAttesa = False
                End If

                ' RadioGroup3 index 1 copies the currently open database into the new one and
                ' takes over its Seme. A missing current system is reported as NOFINDDB.
                If RadioGroup3.SelectedIndex = 1 Then
                    Dim nSist As CSistema = NT.Sistema
                    If IsNothing(nSist) Then
                        VisualizzaErrore(NT.TR("NOFINDDB"))
                        VisualizzaAttesa = False
                        Exit Sub
                    End If
                    SSistema.Seme = nSist.Seme
                    Dim CS As New CSincro
                    Dim nn As Dictionary(Of String, Object) = CS.EstraiDataBase(nSist, True, Errore)
                    If IsNothing(nn) Then
                        VisualizzaErrore(Errore.MessaggioErrore)
                        VisualizzaAttesa = False
                        Exit Sub
                    End If
                    SSistema.EseguiSQL("DELETE FROM so_settings", Errore, "XXX", False)
                    Dim NNS As Dictionary(Of String, Object) = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(JsonConvert.SerializeObject(nn))
                    If Not CS.InstallaPacchetto(SAccount, SSistema, True, NNS, False, False, False, False, Errore, Nothing, Nothing, False) Then
                        VisualizzaErrore(Errore.MessaggioErrore)
                        VisualizzaAttesa = False
                        Exit Sub
                    End If
                    If Not SSistema.SalvaSettaggiSO(Errore) Then
                        VisualizzaErrore(Errore.CodiceErrore)
                        VisualizzaAttesa = False
                        Exit Sub
                    End If
                    VisualizzaAttesa = False
                    VaiAConferma()
                    Exit Sub
                End If


                ' RadioGroup3 index 2 installs the template chosen online. It downloads to the
                ' fixed path, extracts it and drops the package's users entry before installing,
                ' so no user records come from the template. After the install, the failures of
                ' the following steps are shown but do not stop the sequence, so ConfiguraDataBase
                ' still runs.
                If RadioGroup3.SelectedIndex = 2 Then
                    VisualizzaAttesa = False

                    If CModelliOnLine1.LinkTemplate = "" Then
                        VisualizzaErrore(NT.TR("SELECTPATHTEMPLATEDB"))
                        Exit Sub
                    End If

                    If CModelliOnLine1.GGUIDAcquisto <> "" Then
                        GGUIDAcquisto = ""
                        LinkAcquisto = ""
                        Dim TT As FMessaggio.TipoMessaggio = NT.CBOX(NT.TR("QUESTINSTALLLICENSENEWDB"), FMessaggio.TipoPulsanti.SINOAnnulla, FMessaggio.TipoIcona.Domanda, "OK")
                        If TT = FMessaggio.TipoMessaggio.Annulla Then Exit Sub
                        If TT = FMessaggio.TipoMessaggio.Si Then
                            GGUIDAcquisto = CModelliOnLine1.GGUIDAcquisto
                            LinkAcquisto = CModelliOnLine1.LinkAcquisto
                        End If
                    End If
                    If File.Exists(NT.PercorsoTempUpdate + "pack.zenrerex") Then
                        File.Delete(NT.PercorsoTempUpdate + "pack.zenrerex")
                    End If

                    VisualizzaAttesa(NT.TR("LOADTEMPLATEONLINE"), NT.TR("DOWNTEMPLATESEL")) = True
                    Try
                        Dim wClient As New Net.WebClient
                        wClient.DownloadFile(CModelliOnLine1.LinkTemplate, NT.PercorsoTempUpdate + "pack.zenrerex")
                    Catch ex As Exception

                        VisualizzaAttesa = False
                        VisualizzaErrore(ex.Message)
                        Exit Sub
                    End Try
                    VisualizzaAttesa = False
                    VisualizzaAttesa(NT.TR("CREATEDB"), NT.TR("PROGRAMCREATEDB")) = True
                    NT.SvuotaTEMP()

                    Using CC As ZipFile = ZipFile.Read(NT.PercorsoTempUpdate + "pack.zenrerex")

                        EstraiPacchetto(CC, NT.PercorsoTemp)
                    End Using
                    Dim nn As Dictionary(Of String, Object) = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(System.IO.File.ReadAllText(NT.PercorsoTemp + "estrazione.txt"))
                    ' Removing users is guarded because Dictionary.Remove on a missing key simply
                    ' returns False; the key is optional in a package.
                    If nn.ContainsKey("users") Then
                        nn.Remove("users")
                    End If
                    Dim CS As New CSincro
                    If Not CS.InstallaPacchetto(SAccount, SSistema, False, nn, False, True, False, False, Errore, Nothing, Nothing, False) Then
                        VisualizzaAttesa = False
                        VisualizzaErrore(Errore.MessaggioErrore)
                        Exit Sub
                    End If
                    If Not CS.CambiaCampiValuta(SSistema, Errore) Then
                        VisualizzaAttesa = False
                        VisualizzaErrore(Errore.MessaggioErrore)
                    End If

                    If Not SSistema.EseguiSQL("DELETE FROM so_dbversion", Errore, "214", False) Then
                        VisualizzaAttesa = False
                        VisualizzaErrore(Errore.MessaggioErrore)
                    End If
                    ' GGUIDAcquisto is non-empty only when the user answered Yes to the licence
                    ' question, so a licence is installed only then.
                    If GGUIDAcquisto <> "" Then
                        If Not InstallaLicenza(Errore) Then
                            VisualizzaAttesa = False
                            VisualizzaErrore(Errore.MessaggioErrore)
                        End If
                    End If
                    If Not SSistema.SalvaSettaggiSO(Errore) Then
                        VisualizzaErrore(Errore.MessaggioErrore)
                    End If
                    VisualizzaAttesa = False
                    ConfiguraDataBase()
                    Exit Sub
                End If
            End If


            ' On the constants page the data is saved. An existing installation then closes the
            ' wizard, while a new one (NUOVO) goes on to confirmation.
            If XtraTabControl1.SelectedTabPage.Equals(XtraTabPage13) Then
                If Not SalvaDati(Errore) Then
                    VisualizzaErrore(Errore.MessaggioErrore)
                    Exit Sub
                Else

                    If Not NUOVO Then
                        Me.Close()
                    Else
                        VaiAConferma()

                    End If

                End If
            End If
            ' On the counters page, the wizard moves to the constants page when constants exist;
            ' otherwise the data is saved and the wizard finishes the same way as on the constants
            ' page.
            If XtraTabControl1.SelectedTabPage.Equals(XtraTabPage12) Then
                If Not EsisteInfo And Not EsisteCostanti Then
                    If Not SalvaDati(Errore) Then
                        VisualizzaErrore(Errore.MessaggioErrore)
                        Exit Sub
                    Else

                        If Not NUOVO Then
                            Me.Close()
                        Else
                            VaiAConferma()

                        End If

                    End If

                End If
                If EsisteCostanti Then
                    Titolo = NT.TR("CHECKVALUECOSTANT")
                    NavIndietro.Visible = True
                    XtraTabControl1.SelectedTabPage = XtraTabPage13
                    Exit Sub
                End If
                If Not SalvaDati(Errore) Then
                    VisualizzaErrore(Errore.MessaggioErrore)
                    Exit Sub
                Else
                    If Not NUOVO Then
                        Me.Close()
                    Else
                        VaiAConferma()
                    End If
                End If
            End If
            ' The width goes up by 10 and back down by 10, so it ends where it started. Each
            ' change still makes the panel lay out its children again before Info.RiallineaCampi
            ' realigns the fields.
            If XtraTabControl1.SelectedTabPage.Equals(XtraTabPage11) Then
                PanelControl2.Width = PanelControl2.Width + 10
                PanelControl2.Width = PanelControl2.Width - 10
                Info.RiallineaCampi()
                ' With neither counters nor constants to follow, the information page saves and
                ' finishes. When counters exist, it moves on to the counters page.
                If Not EsisteContatori And Not EsisteCostanti Then
                    If Not SalvaDati(Errore) Then
                        VisualizzaErrore(Errore.MessaggioErrore)
                        Exit Sub
                    Else

                        If Not NUOVO Then
                            Me.Close()
                        Else
                            VaiAConferma()

                        End If

                    End If

                End If
                If EsisteContatori Then
                    Titolo = NT.TR("INSERTVALUECOUNTER")
                    NavIndietro.Visible = True
                    XtraTabControl1.SelectedTabPage = XtraTabPage12
                    Exit Sub
                End If
            End If
            ' The database-type page first looks for a default template. When one is found, the
            ' first option creates a database from it through the file-template path (RadioGroup3
            ' index 3, with the template in CTestone9). The second option asks for an existing
            ' file, and the third goes to the template choice.
            If XtraTabControl1.SelectedTabPage.Equals(XtraTabPage8) Then
                VisualizzaAttesa(NT.TR("LOADTEMPLATEONLINE"), NT.TR("UPLOADTEMPONLINE")) = True
                Dim STemplate As String = NT.CercaTemplateDefault
                VisualizzaAttesa = False
                If STemplate <> "" Then
                    If RadioGroup2.SelectedIndex = 0 Then
                        NUOVO = True
                        RadioGroup3.SelectedIndex = 3
                        CTestone9.TestoInserito = STemplate
                        LabelControl14.Text = NT.TR("")
                        PictureBox17.Image = My.Resources.database256

                        CTestone8.Visible = False
                        XtraTabControl1.SelectedTabPage = XtraTabPage10
                        Exit Sub
                    End If
                    If RadioGroup2.SelectedIndex = 1 Then
                        LabelControl14.Text = NT.TR("")
                        PictureBox17.Image = My.Resources.connect_to_database256

                        CTestone8.Visible = True
                        XtraTabControl1.SelectedTabPage = XtraTabPage10
                        Exit Sub
                    End If
                    If RadioGroup2.SelectedIndex = 2 Then
                        LabelControl14.Text = NT.TR("")
                        PictureBox17.Image = My.Resources.database256

                        CTestone8.Visible = False
                        XtraTabControl1.SelectedTabPage = XtraTabPage2
                        Exit Sub
                    End If
                Else
                    ' With no default template, the local option sets DbLocale. The fourth option
                    ' of RadioGroup3 (index 4, link as is) is enabled only for the third database
                    ' type. An empty name defaults to the translated DBSTANDARD, and both name
                    ' boxes are kept equal.
                    If RadioGroup2.SelectedIndex = 0 Then
                        DbLocale = True
                    End If
                    If RadioGroup2.SelectedIndex = 2 Then
                        RadioGroup3.Properties.Items(4).Enabled = True
                    Else
                        RadioGroup3.Properties.Items(4).Enabled = False
                    End If
                    Titolo = NT.TR("")
                    If CTestone7.TestoInserito = "" Then CTestone7.TestoInserito = NT.TR("DBSTANDARD")
                    CTestone10.TestoInserito = CTestone7.TestoInserito
                    NavIndietro.Visible = True
                    If RadioGroup2.SelectedIndex = 0 Then
                        Titolo = NT.TR("SELECTMODELDB")
                        If NUOVO Then RadioGroup3.SelectedIndex = 2
                        XtraTabControl1.SelectedTabPage = XtraTabPage2
                        Exit Sub
                    End If
                    If RadioGroup2.SelectedIndex = 1 Then
                        LabelControl14.Text = NT.TR("")
                        PictureBox17.Image = My.Resources.connect_to_database256

                        CTestone8.Visible = True
                        XtraTabControl1.SelectedTabPage = XtraTabPage10
                        Exit Sub
                    End If
                    If RadioGroup2.SelectedIndex = 2 Then
                        LabelControl14.Text = NT.TR("")
                        PictureBox17.Image = My.Resources.database256

                        CTestone8.Visible = False
                        XtraTabControl1.SelectedTabPage = XtraTabPage2
                        Exit Sub
                    End If
                End If
            End If
            ' The mail-code page hands the typed code to ControlloCodiceMail, which decides what
            ' happens next.
            If XtraTabControl1.SelectedTabPage.Equals(XtraTabPage20) Then
                ControlloCodiceMail()

                Exit Sub
            End If

            ' The privacy page reads nine consent boxes from the HTML page written for
            ' XtraTabPage9, so each element id must exist in that page. A ticked box reports the
            ' checked attribute as "True" and is sent as 1; anything else is sent as 0.
            If XtraTabControl1.SelectedTabPage.Equals(XtraTabPage16) Then
                VisualizzaAttesa = False
                Dim AS1 As New CSincro
                Dim CID As New Dictionary(Of String, Object)
                CID.Add("informazioni_promozionali", IIf(WebBrowser1.Document.GetElementById("flag_attivita_promozionali").GetAttribute("checked") = "True", 1, 0))
                CID.Add("invio_commerciali", IIf(WebBrowser1.Document.GetElementById("flag_info_commerciali").GetAttribute("checked") = "True", 1, 0))
                CID.Add("indagini_mercato", IIf(WebBrowser1.Document.GetElementById("flag_statistiche").GetAttribute("checked") = "True", 1, 0))
                CID.Add("soddisfazione", IIf(WebBrowser1.Document.GetElementById("flag_soddisfazione").GetAttribute("checked") = "True", 1, 0))
                CID.Add("vendita_corrispondenza", IIf(WebBrowser1.Document.GetElementById("flag_vendita_telefono").GetAttribute("checked") = "True", 1, 0))
                CID.Add("aws", IIf(WebBrowser1.Document.GetElementById("flag_amazon").GetAttribute("checked") = "True", 1, 0))
                CID.Add("centrale_rischi", IIf(WebBrowser1.Document.GetElementById("flag_centrali").GetAttribute("checked") = "True", 1, 0))
                CID.Add("intermediari", IIf(WebBrowser1.Document.GetElementById("flag_intermediari").GetAttribute("checked") = "True", 1, 0))
                CID.Add("subfornitori", IIf(WebBrowser1.Document.GetElementById("flag_subfornitori").GetAttribute("checked") = "True", 1, 0))
                ' Registers the new account with the e-mail and password from the registration
                ' page and the consent flags; Nothing means registration did not complete.
                SAccount = AS1.CreaAccountPocketSell(CTestone5.TestoInserito, CTestone4.TestoInserito, CID, Errore)
                VisualizzaAttesa(NT.TR("CREATEACCOUNT"), NT.TR("CREATEACCOUNTD")) = True
                If IsNothing(SAccount) Then
                    ' An account that still needs its e-mail confirmed is sent to the code page
                    ' with a 120-second countdown, which the label shows as -02:00. Timer4 is
                    ' started and HyperlinkLabelControl3 stays disabled.
                    If Errore.CodiceErrore = "user_requires_confirm_code" Then
                        LabelControl21.Text = "-02:00"
                        XtraTabControl1.SelectedTabPage = XtraTabPage20
                        contasecondimail = 120
                        Timer4.Enabled = True
                        HyperlinkLabelControl3.Enabled = False
                        WebBrowser1.Visible = True
                        VisualizzaAttesa = False
                        Exit Sub
                    End If

                    VisualizzaErrore(Errore.MessaggioErrore)
                    WebBrowser1.Visible = True
                    VisualizzaAttesa = False
                    Exit Sub
                End If
                ' On success, NuovoUtenteCloud marks that the account was just created before
                ' CreazioneFinaleUtente finishes the setup.
                NuovoUtenteCloud = True
                CreazioneFinaleUtente()
                AS1 = Nothing
                Exit Sub
            End If

            ' The registration page checks its fields in a fixed order: e-mail, password, repeated
            ' password, matching passwords, then the two required check boxes. The first failure
            ' is the only error shown.
            If XtraTabControl1.SelectedTabPage.Equals(XtraTabPage9) Then
                If CTestone5.TestoInserito = "" Then
                    VisualizzaErrore(NT.TR("INSERTMAILA"))
                    Exit Sub
                End If
                If CTestone4.TestoInserito = "" Then
                    VisualizzaErrore(NT.TR("INSERTPASS"))
                    Exit Sub
                End If
                If CTestone6.TestoInserito = "" Then
                    VisualizzaErrore(NT.TR("REPEATPASS"))
                    Exit Sub
                End If
                If CTestone4.TestoInserito <> CTestone6.TestoInserito Then
                    VisualizzaErrore(NT.TR("NOMATCHPASSWORD"))
                    Exit Sub
                End If

                If Not CheckEdit1.Checked Then
                    VisualizzaErrore(NT.TR("CONFIRMCHECKADULT"))
                    Exit Sub
                End If
                If Not CheckEdit2.Checked Then
                    VisualizzaErrore(NT.TR("ACCEPTCONDITION2"))
                    Exit Sub
                End If


                VisualizzaAttesa(NT.TR("ACCOUNTD"), NT.TR("ICONNECT")) = True
                Dim AS1 As New CSincro

                ' Any error message from the existence check wins over its result. A True result
                ' means the e-mail is already registered.
                Dim CC As Boolean = AS1.ControllaEsistenzaAccount(CTestone5.TestoInserito, Errore)
                VisualizzaAttesa = False
                If Errore.MessaggioErrore <> "" Then
                    VisualizzaErrore(Errore.MessaggioErrore)
                    Exit Sub
                End If
                If CC Then
                    VisualizzaErrore(NT.TR("NEWUSERALREADYEX"))
                    Exit Sub
                End If

                Try
                    ' Removing an old privacy file is best-effort; a failure is ignored because
                    ' the file is written again straight after.
                    If IO.File.Exists(NT.PercorsoTemp + "privacy.html") Then System.IO.File.Delete(NT.PercorsoTemp + "privacy.html")
                Catch ex As Exception
                End Try

                Dim CCCC As String
                CCCC = My.Resources.privacy_IT
                ' Italian users get the Italian text and everyone else the English one. The *D*
                ' marker is replaced by MMain.Distributore in both texts.
                If NT.Lingua = "it" Then
                    CCCC = Replace(My.Resources.privacy_IT, "*D*", MMain.Distributore)
                Else
                    CCCC = Replace(My.Resources.privacy_EN, "*D*", MMain.Distributore)
                End If
                System.IO.File.WriteAllText(NT.PercorsoTemp + "privacy.html", CCCC)
                With WebBrowser1
                    .ScriptErrorsSuppressed = True
                    ' The local file path becomes a file Uri, so the browser shows the privacy
                    ' page written just above.
                    .Url = New Uri(String.Format(NT.PercorsoTemp + "privacy.html"))
                End With


                ' NavAvanti is disabled and greyed until the privacy page is read; re-enabling it
                ' is left to other code.
                NavAvanti.Enabled = False
                NavAvanti.Appearance.BackColor = Color.Gray
                NavTesto.Caption = NT.TR("READPRIVACY")
                LabelControl19.Text = CTestone5.TestoInserito
                XtraTabControl1.SelectedTabPage = XtraTabPage16
                Exit Sub
            End If
            ' The sign-in page needs both e-mail and password. An account that was never confirmed
            ' is sent back to registration with its e-mail prefilled, so the confirmation mail can
            ' be requested again.
            If XtraTabControl1.SelectedTabPage.Equals(XtraTabPage7) Then
                If CTestone2.TestoInserito = "" Then
                    VisualizzaErrore(NT.TR("INSERTMAILA"))
                    Exit Sub
                End If

                If CTestone3.TestoInserito = "" Then
                    VisualizzaErrore(NT.TR("INSERTPASS"))
                    Exit Sub
                End If

                VisualizzaAttesa(NT.TR("ACCOUNTD"), NT.TR("ICONNECT")) = True
                Dim AS1 As New CSincro
                If Not AS1.AggiungiAccountPocketSell(CTestone2.TestoInserito, CTestone3.TestoInserito, Errore) Then
                    If Errore.CodiceErrore = "not_logged_unconfirmed" Then
                        VisualizzaErrore(NT.TR("REPEATREGISTERMAIL"))
                        CTestone5.TestoInserito = CTestone2.TestoInserito
                        XtraTabControl1.SelectedTabPage = XtraTabPage9
                        VisualizzaAttesa = False
                        Exit Sub
                    End If
                    VisualizzaErrore(Errore.MessaggioErrore)
                    VisualizzaAttesa = False
                    Exit Sub
                End If
                ' For a new installation, TipoNuovo and the default user credentials for the first
                ' database are set before the account is read.
                If NUOVO Then
                    TipoNuovo = 1
                    NuovoUsername = "admin"
                    NuovaPassword = "admin"
                End If
                ' AggiungiAccountPocketSell must have stored the account in NT.AccountMCP under
                ' the typed e-mail, because Item throws KeyNotFoundException for a missing key.
                SAccount = NT.AccountMCP.Item(CTestone2.TestoInserito)
                Dim ID As New Dictionary(Of String, Object)
                If NUOVO Then
                    ID = AS1.RecuperMyNios(SAccount, Errore)
                    If IsNothing(ID) Then
                        VisualizzaErrore(Errore.MessaggioErrore)
                        VisualizzaAttesa = False
                        Exit Sub
                    End If
                    CModelliOnLine1.DatiMyIxrirex = ID
                End If

                VisualizzaAttesa = False
                ' An account with no databases gets one. On a new installation it comes from the
                ' default template, or from the template choice when none is found; otherwise the
                ' database-type page is shown. An account that already has databases is saved, and
                ' the wizard closes with PrimaPartenza cleared.
                If SAccount.Sistemi.Count = 0 Then
                    If NUOVO Then
                        VisualizzaAttesa(NT.TR("LOADTEMPLATEONLINE"), NT.TR("UPLOADTEMPONLINE")) = True
                        Dim STemplate As String = NT.CercaTemplateDefault
                        VisualizzaAttesa = False
                        If STemplate <> "" Then
                            CTestone7.TestoInserito = NT.TR("DBSTANDARD")
                            CTestone10.TestoInserito = NT.TR("DBSTANDARD")

                            If CreaDBDaTemplate(STemplate, Errore) = False Then
                                VisualizzaErrore(Errore.MessaggioErrore)
                                VisualizzaAttesa = False
                                Exit Sub
                            End If
                        Else
                            Titolo = NT.TR("SELECTMODELDB")
                            CTestone7.TestoInserito = NT.TR("DBSTANDARD")
                            CTestone10.TestoInserito = NT.TR("DBSTANDARD")
                            NavIndietro.Visible = False
                            RadioGroup3.SelectedIndex = 2
                            XtraTabControl1.SelectedTabPage = XtraTabPage2
                            Exit Sub
                        End If

                    Else
                        Titolo = NT.TR("SELECTTYPEDB")
                        NavIndietro.Visible = False
                        XtraTabControl1.SelectedTabPage = XtraTabPage8
                        Exit Sub
                    End If
                Else
                    If NT.AccountMCP.ContainsKey(SAccount.NomeAccount) Then NT.AccountMCP.Remove(SAccount.NomeAccount)
                    NT.AccountMCP.Add(SAccount.NomeAccount, SAccount)
                    If Not NT.SalvaSettaggiMCP(NT.AccountMCP, NT.CNMCP, Errore) Then
                        VisualizzaErrore(Errore.CodiceErrore)
                        VisualizzaAttesa = False
                        Exit Sub
                    End If
                    PrimaPartenza = False
                    Me.Close()
                    Exit Sub
                End If
            Else
                ' Welcome slides advance through ContaSlide until it reaches SchermateIniziali -
                ' 1. With SchermateIniziali at 3, the counter goes from 0 to slide 2, then from 1
                ' to slide 3, and at 2 the account-type page opens.
                If XtraTabControl1.SelectedTabPage.Equals(XtraTabPage1) Then
                    If ContaSlide >= SchermateIniziali - 1 Then
                        Titolo = NT.TR("SELECTTYPEACCOUNTTOC")
                        NavIndietro.Visible = False
                        XtraTabControl1.SelectedTabPage = XtraTabPage5
                        Exit Sub
                    Else
                        If ContaSlide = 0 Then
                            Label1.ForeColor = SchermataInizialefc2
                            Label1.BackColor = SchermataInizialebk2
                            TableLayoutPanel3.BackColor = Label1.BackColor
                            Panel11.BackColor = Label1.BackColor
                            Label2.BackColor = Label1.BackColor
                            Label2.ForeColor = Label1.ForeColor
                            Label1.Text = NT.TRI("WELCOME2")
                            Label2.Text = NT.TRI("WELCOMEDESC2")
                            Label2.Text = Replace(Label2.Text, "*A*", vbCrLf)
                            PictureBox3.Image = My.Resources.start2
                            ContaSlide += 1
                            Exit Sub
                        Else
                            If ContaSlide = 1 Then
                                Label1.ForeColor = SchermataInizialefc3
                                Label1.BackColor = SchermataInizialebk3
                                TableLayoutPanel3.BackColor = Label1.BackColor
                                Panel11.BackColor = Label1.BackColor
                                Label2.BackColor = Label1.BackColor
                                Label2.ForeColor = Label1.ForeColor
                                Label1.Text = NT.TRI("WELCOME3")
                                Label2.Text = NT.TRI("WELCOMEDESC3")
                                Label2.Text = Replace(Label2.Text, "*A*", vbCrLf)
                                PictureBox3.Image = My.Resources.start3
                                ContaSlide += 1
                                Exit Sub
                            End If
                        End If
                        ' This is reached when ContaSlide is 2 or more but still below the limit,
                        ' for example with SchermateIniziali at 5. The wizard then jumps to the
                        ' account-type page.
                        Titolo = NT.TR("SELECTTYPEACCOUNTTOC")
                        NavIndietro.Visible = False
                        XtraTabControl1.SelectedTabPage = XtraTabPage5
                        Exit Sub

                    End If
                Else
                    ' On the account-type page, a new installation disables the
                    ' copy-current-database option (RadioGroup3 index 1). The first option is a
                    ' local account: an existing installation names it on XtraTabPage6, while a
                    ' new one creates an ANONYMOUS local account and its standard database
                    ' straight away.
                    If XtraTabControl1.SelectedTabPage.Equals(XtraTabPage5) Then
                        If NUOVO Then
                            RadioGroup3.Properties.Items(1).Enabled = False
                        End If

                        If RadioGroup1.SelectedIndex = 0 Then
                            If Not NUOVO Then
                                Titolo = NT.TR("INSERTACCOUNTLOCALNAME")
                                If CTestone1.TestoInserito = "" Then CTestone1.TestoInserito = NT.TR("ANONYMOUS")
                                NavIndietro.Visible = True
                                XtraTabControl1.SelectedTabPage = XtraTabPage6
                                Exit Sub
                            End If
                            NavIndietro.Visible = False
                            VisualizzaAttesa(NT.TR("LOADTEMPLATEONLINE"), NT.TR("UPLOADTEMPONLINE")) = True
                            Dim STemplate As String = NT.CercaTemplateDefault
                            VisualizzaAttesa = False
                            VisualizzaAttesa(NT.TR("CREATEACCOUNT"), NT.TR("CREATEACCOUNTD")) = True
                            CTestone7.TestoInserito = NomeDatabaseStandard
                            CTestone10.TestoInserito = NomeDatabaseStandard
                            CTestone1.TestoInserito = NT.TR("ANONYMOUS")
                            SAccount = CreaAccountLocale(Errore)
                            ' The local account is stored and saved before any database exists, so
                            ' it persists even if template creation fails afterwards.
                            If NT.AccountMCP.ContainsKey(SAccount.NomeAccount) Then NT.AccountMCP.Remove(SAccount.NomeAccount)
                            NT.AccountMCP.Add(SAccount.NomeAccount, SAccount)
                            If Not NT.SalvaSettaggiMCP(NT.AccountMCP, NT.CNMCP, Errore) Then
                                VisualizzaErrore(Errore.CodiceErrore)
                                VisualizzaAttesa = False
                                Exit Sub
                            End If
                            VisualizzaAttesa = False

                            If STemplate <> "" Then
                                CTestone7.TestoInserito = NomeDatabaseStandard
                                CTestone10.TestoInserito = NomeDatabaseStandard
                                If CreaDBDaTemplate(STemplate, Errore) = False Then
                                    VisualizzaErrore(Errore.MessaggioErrore)
                                    VisualizzaAttesa = False
                                    Exit Sub
                                End If
                            Else
                                DbLocale = True
                                VisualizzaAttesa = False
                                Titolo = NT.TR("SELECTMODELDB")
                                NavIndietro.Visible = False
                                RadioGroup3.SelectedIndex = 2
                                XtraTabControl1.SelectedTabPage = XtraTabPage2
                                Exit Sub
                            End If
                        End If
                        ' The second option signs in to an existing account on XtraTabPage7, and
                        ' the third registers a new one on XtraTabPage9.
                        If RadioGroup1.SelectedIndex = 1 Then
                            Titolo = NT.TR("INSERTACCOUNT")
                            NavIndietro.Visible = True
                            XtraTabControl1.SelectedTabPage = XtraTabPage7
                            Exit Sub
                        End If
                        If RadioGroup1.SelectedIndex = 2 Then
                            Titolo = NT.TR("INSERTACCOUNTNEW")
                            NavIndietro.Visible = True
                            XtraTabControl1.SelectedTabPage = XtraTabPage9

                            Exit Sub
                        End If
                    End If
                    ' The local account name must differ, ignoring case, from the names of all
                    ' accounts already stored. DbLocale is set so the databases made next are
                    ' created locally.
                    If XtraTabControl1.SelectedTabPage.Equals(XtraTabPage6) Then
                        If CTestone1.TestoInserito = "" Then
                            VisualizzaErrore(NT.TR("INSERACCOUTLOCALNAME"))
                            Exit Sub
                        End If
                        DbLocale = True

                        ' The loop walks a copy of the keys and reads each account's own
                        ' NomeAccount, which is what the typed name is compared against.
                        Dim CMCP As New List(Of String)(NT.AccountMCP.Keys)

                        For Each kk As String In CMCP
                            If UCase(NT.AccountMCP.Item(kk).NomeAccount) = UCase(CTestone1.TestoInserito) Then
                                VisualizzaErrore(NT.TR("ACCOUNTLOCALALREADYEX"))
                                Exit Sub
                            End If
                        Next
                        SAccount = CreaAccountLocale(Errore)

                        If IsNothing(SAccount) Then
                            VisualizzaErrore(Errore.MessaggioErrore)
                            Exit Sub
                        End If

                        Titolo = NT.TR("SELECTMODELDB")
                        NavIndietro.Visible = False

                        RadioGroup3.SelectedIndex = 2

                        XtraTabControl1.SelectedTabPage = XtraTabPage2

                        Exit Sub
                    End If
                    ' On the naming page the name is checked against the current account. The
                    ' first and third database types create the database, either in the cloud when
                    ' DbLocale is False or locally.
                    If XtraTabControl1.SelectedTabPage.Equals(XtraTabPage10) Then
                        If CTestone7.TestoInserito = "" Then
                            VisualizzaErrore(NT.TR("INSERTNAMEDBTOCREATE"))
                            Exit Sub
                        End If
                        For Each CC1 As CSistema In SAccount.Sistemi
                            If CC1.Etichetta.ToLower = CTestone7.TestoInserito.ToLower Then
                                VisualizzaErrore(NT.TR("NAMEDBALREADYEX"))
                                Exit Sub
                            End If
                        Next
                        If RadioGroup2.SelectedIndex = 0 Or RadioGroup2.SelectedIndex = 2 Then
                            NavIndietro.Visible = True
                            VisualizzaAttesa(NT.TR("CREATEDB"), NT.TR("PROGRAMCREATEDB")) = True
                            If Not DbLocale Then
                                Dim SincroP As New CSincro
                                Dim SUtente As String = ""
                                Dim SPassword As String = ""
                                ' Cloud credentials come from the sign-in fields for an existing
                                ' account and from the registration fields for a new one. A stored
                                ' account token is used in their place when present.
                                If Not NuovoAccount Then
                                    SUtente = CTestone2.TestoInserito
                                    SPassword = CTestone3.TestoInserito
                                Else
                                    SUtente = CTestone5.TestoInserito
                                    SPassword = CTestone4.TestoInserito
                                End If

                                If SAccount.TokenAccount <> "" Then
                                    SSistema = SincroP.CreaDataBasePocketSell(SAccount.TokenAccount, CTestone7.TestoInserito, Errore)
                                Else
                                    SSistema = SincroP.CreaDataBasePocketSell(SUtente, SPassword, CTestone7.TestoInserito, Errore)
                                End If
                                If IsNothing(SSistema) Then
                                    VisualizzaErrore(Errore.MessaggioErrore)
                                    VisualizzaAttesa = False
                                    Exit Sub
                                End If

                                If Not IsNothing(DB) Then
                                    SSistema.IDUtente = SAccount.IdAccount
                                    SAccount.Sistemi.Add(SSistema)
                                End If
                                ' The new system points back to its account through Settaggi
                                ' before the base schema is created; afterwards the server is told
                                ' the database was created.
                                SSistema.Settaggi = SAccount

                                If Not DB.CreaDataBaseBase(SSistema, SUtente, SPassword, True, Errore, False) Then
                                    VisualizzaErrore(Errore.MessaggioErrore)
                                    VisualizzaAttesa = False
                                    Exit Sub
                                End If

                                Dim CC As New CSincro
                                CC.InformaCreazionedbCloud(SAccount, SSistema)

                            Else
                                ' A local database from an online template reads the package
                                ' already downloaded to the fixed path on XtraTabPage3. Any other
                                ' choice creates an empty local Access system.
                                If RadioGroup3.SelectedIndex = 2 Then
                                    If Not CreaDBDaTemplate(NT.PercorsoTempUpdate + "pack.zenrerex", Errore) Then
                                        VisualizzaAttesa = False
                                        VisualizzaErrore(Errore.MessaggioErrore)
                                        Exit Sub
                                    End If
                                Else
                                    SSistema = CreaSistemaLocale(SAccount, ParametriDataBase, Not DbLocale, Errore, "", CDati.TipoDataBase.Access)
                                End If
                            End If
                            If IsNothing(SSistema) Then
                                VisualizzaErrore(Errore.MessaggioErrore)
                                VisualizzaAttesa = False
                                Exit Sub
                            End If
                            ' A file template is unpacked to the emptied temp folder and installed
                            ' with the last flag set. Its SEED is kept, and when the package lists
                            ' files under the file key, NT.CaricaFileDaPacchetto loads them into
                            ' the system.
                            If RadioGroup3.SelectedIndex = 3 Then


                                NT.SvuotaTEMP()
                                Using CC As ZipFile = ZipFile.Read(CTestone9.TestoInserito)

                                    EstraiPacchetto(CC, NT.PercorsoTemp)
                                End Using
                                Dim nn As Dictionary(Of String, Object) = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(System.IO.File.ReadAllText(NT.PercorsoTemp + "estrazione.txt"))
                                Dim CS As New CSincro
                                If Not CS.InstallaPacchetto(SAccount, SSistema, True, nn, False, True, False, False,
                                                        Errore, Nothing, Nothing, True) Then
                                    VisualizzaErrore(Errore.MessaggioErrore)
                                    VisualizzaAttesa = False
                                    Exit Sub
                                End If
                                If nn.ContainsKey("data") Then
                                    Dim GD As JObject = nn.Item("data")
                                    If GD.TryGetValue("SEED", Nothing) Then SSistema.Seme = GD.Item("SEED")
                                End If
                                If nn.ContainsKey("file") Then
                                    If Not NT.CaricaFileDaPacchetto(SAccount, SSistema, nn.Item("file"), Errore) Then
                                        VisualizzaErrore(Errore.MessaggioErrore)
                                        VisualizzaAttesa = False
                                        Exit Sub
                                    End If
                                End If


                                If Not SSistema.SalvaSettaggiSO(Errore) Then
                                    VisualizzaErrore(Errore.CodiceErrore)
                                    VisualizzaAttesa = False
                                    Exit Sub
                                End If
                            End If
                            ' Copying the current database takes over its Seme, extracts its
                            ' content, installs a JSON-round-tripped copy into the new system and
                            ' saves the system settings.
                            If RadioGroup3.SelectedIndex = 1 Then


                                Dim nSist As CSistema = NT.Sistema
                                If IsNothing(nSist) Then
                                    VisualizzaErrore(NT.TR("NOFINDDB"))
                                    VisualizzaAttesa = False
                                    Exit Sub
                                End If
                                SSistema.Seme = nSist.Seme
                                Dim CS As New CSincro
                                Dim nn As Dictionary(Of String, Object) = CS.EstraiDataBase(nSist, True, Errore)
                                If IsNothing(nn) Then
                                    VisualizzaErrore(Errore.MessaggioErrore)
                                    VisualizzaAttesa = False
                                    Exit Sub
                                End If
                                Dim NNS As Dictionary(Of String, Object) = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(JsonConvert.SerializeObject(nn))
                                If Not CS.InstallaPacchetto(SAccount, SSistema, True, NNS, False, False, False, False, Errore, Nothing, Nothing, False) Then
                                    VisualizzaErrore(Errore.MessaggioErrore)
                                    VisualizzaAttesa = False
                                    Exit Sub
                                End If

                                If Not SSistema.SalvaSettaggiSO(Errore) Then
                                    VisualizzaErrore(Errore.CodiceErrore)
                                    VisualizzaAttesa = False
                                    Exit Sub
                                End If
                            End If

                            ' The account is stored again under its name and saved so the new
                            ' system is kept. After that, an empty database ends the wizard (or
                            ' confirms on a new installation) and every other choice goes to
                            ' ConfiguraDataBase.
                            If NT.AccountMCP.ContainsKey(SAccount.NomeAccount) Then NT.AccountMCP.Remove(SAccount.NomeAccount)
                            NT.AccountMCP.Add(SAccount.NomeAccount, SAccount)
                            If Not NT.SalvaSettaggiMCP(NT.AccountMCP, NT.CNMCP, Errore) Then
                                VisualizzaErrore(Errore.CodiceErrore)
                                VisualizzaAttesa = False
                                Exit Sub
                            End If
                            VisualizzaAttesa = False


                            If RadioGroup3.SelectedIndex = 0 Then
                                If Not NUOVO Then

                                    Me.Close()

                                Else
                                    VaiAConferma()
                                End If
                                Exit Sub
                            Else

                                ConfiguraDataBase()
                                Exit Sub
                            End If
                        End If

                        ' The second database type links an existing Access file. It builds a Jet
                        ' connection string from the typed path, opens it, and accepts the file
                        ' only if it has a table named so_settings, ignoring case.
                        If RadioGroup2.SelectedIndex = 1 Then

                            If CTestone8.TestoInserito = "" Then
                                VisualizzaErrore(NT.TR(""))
                                Exit Sub
                            End If
                            Dim SSS As New CSistema
                            SSS.Cloud = False
                            SSS.NomeUtente = "ADMIN"

                            SSS.TID = 0
                            SSS.TIDServer = 0
                            SSS.IDUtente = 0
                            SSS.TipoDB = CDati.TipoDataBase.Access
                            SSS.DBCollegato = True
                            SSS.Etichetta = CTestone7.TestoInserito
                            SSS.NomeSistema = NT.CreaNomeSistema(CTestone7.TestoInserito)
                            SSS.NomeFile = SSS.NomeSistema
                            SSS.PercorsoDataBase = CTestone8.TestoInserito
                            SSS.StringaDataBase = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + CTestone8.TestoInserito + ";Persist Security Info=False;Jet OLEDB:Database Password=" + "DATABASE_PASSWORD"
                            Try
                                SSS.Seme = ""
                                Dim CN As New OleDb.OleDbConnection
                                CN.ConnectionString = SSS.StringaDataBase
                                CN.Open()
                                ' The four restrictions are catalog, schema, table name and table
                                ' type. Only the type is set, to TABLE, so all user tables are
                                ' listed and system tables and views are left out.
                                Dim DT As DataTable = CN.GetOleDbSchemaTable(OleDbSchemaGuid.Tables,
                                    New Object() {Nothing, Nothing, Nothing, "TABLE"})
                                Dim TrovatoSO As Boolean = False
                                For DCC As Integer = 0 To DT.Rows.Count - 1
                                    If UCase(DT.Rows(DCC)("TABLE_NAME").ToString) = UCase("so_settings") Then
                                        TrovatoSO = True
                                        Exit For
                                    End If
                                Next
                                If Not TrovatoSO Then
                                    VisualizzaErrore(NT.TRI("NODBCORRECT"))
                                    Exit Sub
                                End If
                                Dim DT1 As New DataTable
                                Dim CMDD As New OleDbCommand

                                ' Ordering by TID descending puts the settings row with the
                                ' highest TID first, and only that row's param JSON is read for
                                ' the SEED.
                                CMDD = New OleDbCommand("SELECT * FROM so_settings ORDER BY TID DESC", CN)

                                CMDD.CommandType = CommandType.Text
                                Dim DS As New OleDbDataAdapter(CMDD)
                                DS.MissingSchemaAction = MissingSchemaAction.AddWithKey
                                DS.Fill(DT1)
                                If DT1.Rows.Count > 0 Then
                                    Dim BB As JObject = JsonConvert.DeserializeObject(Of JObject)(DT1.Rows(0)("param"))
                                    If BB.TryGetValue("SEED", Nothing) Then SSS.Seme = BB("SEED").ToString
                                Else
                                    ' A file whose so_settings table has no rows is accepted only
                                    ' when NT.SuperU is set. Any exception while opening or
                                    ' reading is shown and stops the step.
                                    If Not NT.SuperU Then
                                        VisualizzaErrore(NT.TR("NOLICPROFORCON"))
                                        Exit Sub
                                    End If

                                End If
                                DT1.Dispose()
                                DT1 = Nothing
                                CN.Close()
                                CN = Nothing
                            Catch ex As Exception
                                VisualizzaErrore(ex.Message)
                                Exit Sub
                            End Try

                            ' The linked file becomes a new system of the current account, and the
                            ' account is saved before the wizard closes with SSistema set.
                            SAccount.Sistemi.Add(SSS)
                            If NT.AccountMCP.ContainsKey(SAccount.NomeAccount) Then NT.AccountMCP.Remove(SAccount.NomeAccount)
                            NT.AccountMCP.Add(SAccount.NomeAccount, SAccount)
                            If Not NT.SalvaSettaggiMCP(NT.AccountMCP, NT.CNMCP, Errore) Then
                                VisualizzaErrore(Errore.CodiceErrore)
                                VisualizzaAttesa = False
                                Exit Sub
                            End If

                            SSistema = SSS
                            Me.Close()


                        End If
                    End If
                    ' On the online template page, both name boxes take the template name. The
                    ' third database type goes to the connection-string page. Otherwise a chosen
                    ' template, and a licence answer for purchased templates, are required before
                    ' the package is downloaded to the fixed path.
                    If XtraTabControl1.SelectedTabPage.Equals(XtraTabPage3) Then
                        CTestone7.TestoInserito = CModelliOnLine1.NomeTemplate
                        CTestone10.TestoInserito = CModelliOnLine1.NomeTemplate
                        If RadioGroup2.SelectedIndex = 2 Then
                            LabelControl1.Text = NT.TR("DESCADVCON")
                            PictureBox17.Image = My.Resources.database256

                            CTestone8.Visible = False
                            XtraTabControl1.SelectedTabPage = XtraTabPage4
                            Exit Sub
                        End If
                        If CModelliOnLine1.LinkTemplate = "" Then
                            VisualizzaErrore(NT.TR("SELECTPATHTEMPLATEDB"))
                            Exit Sub
                        End If
                        If CModelliOnLine1.GGUIDAcquisto <> "" Then
                            GGUIDAcquisto = ""
                            LinkAcquisto = ""
                            Dim TT As FMessaggio.TipoMessaggio = NT.CBOX(NT.TR("QUESTINSTALLLICENSENEWDB"), FMessaggio.TipoPulsanti.SINOAnnulla, FMessaggio.TipoIcona.Domanda, "OK")
                            If TT = FMessaggio.TipoMessaggio.Annulla Then Exit Sub
                            If TT = FMessaggio.TipoMessaggio.Si Then
                                GGUIDAcquisto = CModelliOnLine1.GGUIDAcquisto
                                LinkAcquisto = CModelliOnLine1.LinkAcquisto
                            End If
                        End If
                        If File.Exists(NT.PercorsoTempUpdate + "pack.zenrerex") Then
                            File.Delete(NT.PercorsoTempUpdate + "pack.zenrerex")
                        End If

                        VisualizzaAttesa(NT.TR("LOADTEMPLATEONLINE"), NT.TR("DOWNTEMPLATESEL")) = True
                        Try
                            Dim wClient As New Net.WebClient
                            wClient.DownloadFile(CModelliOnLine1.LinkTemplate, NT.PercorsoTempUpdate + "pack.zenrerex")
                        Catch ex As Exception

                            VisualizzaAttesa = False
                            VisualizzaErrore(ex.Message)
                            Exit Sub
                        End Try


                        ' A new installation builds the database from the download at once. Other
                        ' flows go to the naming page, where the Page10 branch reads the same
                        ' downloaded package.
                        If Storia = TipoStoria.NuovaInstallazione Then
                            If CreaDBDaTemplate(NT.PercorsoTempUpdate + "pack.zenrerex", Errore) = False Then
                                VisualizzaAttesa = False
                                VisualizzaErrore(Errore.MessaggioErrore)
                                Exit Sub
                            End If
                        Else

                            VisualizzaAttesa = False
                            LabelControl14.Text = NT.TR("")
                            PictureBox17.Image = My.Resources.database256

                            CTestone8.Visible = False
                            XtraTabControl1.SelectedTabPage = XtraTabPage10
                            VisualizzaAttesa = False
                        End If
                    End If

                    ' On the template-source page, the online option (RadioGroup3 index 2) loads
                    ' the template list and stays. The third database type goes to the
                    ' connection-string page, where a copy of the current database gets its label
                    ' followed by " (COPY)" as the default name.
                    If XtraTabControl1.SelectedTabPage.Equals(XtraTabPage2) Then
                        If RadioGroup3.SelectedIndex = 2 Then
                            CaricaTemplateOnLine()


                            Exit Sub
                        End If


                        If RadioGroup2.SelectedIndex = 2 Then
                            If RadioGroup3.SelectedIndex = 1 Then
                                CTestone10.TestoInserito = NT.Sistema.Etichetta + " (COPY)"
                            End If
                            LabelControl1.Text = NT.TR("DESCADVCON")
                            PictureBox17.Image = My.Resources.database256

                            CTestone8.Visible = False
                            XtraTabControl1.SelectedTabPage = XtraTabPage4
                            Exit Sub
                        End If
                        ' A template file must be named, must exist, and after extraction must
                        ' carry data.TEMPLATE equal to 1. A value of 0 or a missing key is
                        ' reported as NOTEMPLATEDB, and a package without estrazione.txt or with
                        ' unreadable JSON shows the exception message.
                        If RadioGroup3.SelectedIndex = 3 Then
                            If CTestone9.TestoInserito = "" Then
                                VisualizzaErrore(NT.TR("SELECTPATHTEMPLATEDB"))

                                Exit Sub
                            End If
                            If Not System.IO.File.Exists(CTestone9.TestoInserito) Then
                                VisualizzaErrore(NT.TR("IMPOSSIBLEFINDTEMDB"))
                                Exit Sub
                            End If

                            NT.SvuotaTEMP()
                            Using CC As ZipFile = ZipFile.Read(CTestone9.TestoInserito)

                                EstraiPacchetto(CC, NT.PercorsoTemp)
                            End Using
                            Try
                                Dim nn As Dictionary(Of String, Object) = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(System.IO.File.ReadAllText(NT.PercorsoTemp + "estrazione.txt"))
                                Dim TT1 As Boolean = False
                                If nn.ContainsKey("data") Then
                                    Dim GD As JObject = nn.Item("data")
                                    If GD.TryGetValue("TEMPLATE", Nothing) Then If CInt(GD.Item("TEMPLATE")) = 1 Then TT1 = True
                                End If
                                If Not TT1 Then
                                    VisualizzaErrore(NT.TR("NOTEMPLATEDB"))
                                    Exit Sub
                                End If
                            Catch ex As Exception
                                VisualizzaErrore(ex.Message)
                                Exit Sub
                            End Try

                        End If
                        LabelControl14.Text = NT.TR("")
                        PictureBox17.Image = My.Resources.database256

                        CTestone8.Visible = False

                        XtraTabControl1.SelectedTabPage = XtraTabPage10
                    End If
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Unpacks a package only after checking every entry. Each entry name is resolved against the
    ''' full target folder, or the current directory when Cartella is empty. The first name that
    ''' resolves outside that folder raises an IOException, and nothing is extracted in that case
    ''' because ExtractAll runs only after the loop. Every caller here empties NT.PercorsoTemp with
    ''' NT.SvuotaTEMP first.
    ''' </summary>
    Private Shared Sub EstraiPacchetto(ByVal Archivio As ZipFile, ByVal Cartella As String)
        Dim Base As String = Path.GetFullPath(If(String.IsNullOrEmpty(Cartella), Directory.GetCurrentDirectory(), Cartella))
        ' The trailing separator keeps the prefix test exact: without it a base of C:\Temp would
        ' also accept C:\Temp2\a.txt.
        If Not Base.EndsWith(Path.DirectorySeparatorChar.ToString) Then Base += Path.DirectorySeparatorChar
        For Each Voce As ZipEntry In Archivio
            ' GetFullPath collapses .. segments, so an entry named ..\a.txt resolves to the parent
            ' folder and fails the check. A rooted entry name replaces the base in Path.Combine
            ' and fails the same way.
            Dim Destinazione As String = Path.GetFullPath(Path.Combine(Base, Voce.FileName))
            If Not Destinazione.StartsWith(Base, StringComparison.OrdinalIgnoreCase) Then
                Throw New IOException("Invalid entry name in package: " + Voce.FileName)
            End If
        Next
        Archivio.ExtractAll(Cartella)
    End Sub
End Class
