' Runs the sign-in dialog for the online account. Its tab pages have hidden headers, so every page
' change happens in code. Login checks the mail and password fields and converts the current
' account with them. Registration first checks that the new address is free, then shows the
' privacy text and enables the register button only once that text is scrolled near its end; it
' then creates the account or, when the server asks for it, switches to a mail-code page with a
' two-minute resend countdown. A successful login or creation sets UtenteConfermato and closes the
' form. A separate support request posts the typed message and system details as JSON.
Imports System.IO
Imports System.Net
Imports System.Text
Imports Newtonsoft.Json
Imports DevExpress.XtraEditors
Imports DevExpress.Utils
Friend Class FLoginServer

    Public Sub New()

        ' Chiamata richiesta dalla finestra di progettazione.
        InitializeComponent()

        ' Aggiungere le eventuali istruzioni di inizializzazione dopo la chiamata a InitializeComponent().
        LookAndFeel.SkinName = SkinFinestra


        ' Start on the login page and hide the headers, so the user can reach the other pages only
        ' through the links and buttons that set SelectedTabPage.
        XtraTabControl1.SelectedTabPage = XtraTabPage1
        XtraTabControl1.ShowTabHeader = DevExpress.Utils.DefaultBoolean.False

        Me.Text = NT.TR("LOGIN")
        LabelControl1.Text = NT.TR("ACCESSTOMY")
        CTestone1.PlaceHolder = NT.TR("MAIL")
        ' The registration fields reuse the login placeholders, so both pages show the same hint
        ' text.
        CTestone5.PlaceHolder = CTestone1.PlaceHolder
        CTestone2.PlaceHolder = NT.TR("PASSWORD")
        CTestone4.PlaceHolder = CTestone2.PlaceHolder

        HyperlinkLabelControl3.Text = NT.TR("CREATENEWACCOUNT")
        HyperlinkLabelControl1.Text = NT.TR("LOSTPASSWORD?")

        LabelControl2.Text = NT.TR("NEWACCOUNT")
        CTestone6.PlaceHolder = NT.TR("REPEATPASSWORD")
        Label3.Text = NT.TR("CHECKADULT")
        SimpleButton1.Text = NT.TR("FORWARD")


        SimpleButton2.Text = NT.TR("RREGISTER")

        Label1.Text = NT.TR("READPRIVACY")
        LinkLabel1.Text = NT.TR("ACCEPTCONDITION")
        ' With no reset link configured, the lost-password link is hidden instead of offering a
        ' dead action.
        If LinkResetPW = "" Then
            HyperlinkLabelControl1.Visible = False
        End If

        PictureBox3.Image = My.Resources.Resources.checkmail256

        LabelControl18.Text = NT.TR("SENDCHECKMAIL")
        LabelControl20.Text = NT.TR("SENDCHECKMAIL2")

        HyperlinkLabelControl2.Text = NT.TR("RESENDCHECKMAIL")
        CTestone11.PlaceHolder = NT.TR("INSERCODEMAIL")
        SimpleButton5.Text = NT.TR("BACK")
        SimpleButton3.Text = NT.TR("CONFIRMSAVE")


        LabelControl3.Text = NT.TR("YOUREMAIL")
        LabelControl4.Text = NT.TR("NOMINATIVE")
        SimpleButton6.Text = NT.TR("SEND")
        LabelControl5.Text = NT.TR("MESSAGE")
        LabelControl6.Text = NT.TR("TELOPTIONAL")

        HyperlinkLabelControl4.Text = NT.TR("ACCEPTPRIVACY")

    End Sub

    ''' <summary>
    ''' Becomes True only just before Me.Close on a successful login or account creation; every
    ''' other way of closing leaves it False.
    ''' </summary>
    Public UtenteConfermato As Boolean = False
    ''' <summary>
    ''' Seconds left before the confirmation code can be resent; 120 matches the "-02:00" label
    ''' shown when the countdown starts.
    ''' </summary>
    Private contasecondimail As Integer = 120

    Private Sub HyperlinkLabelControl3_Click(sender As Object, e As EventArgs) Handles HyperlinkLabelControl3.Click
        'passaggio a creazione account
        XtraTabControl1.SelectedTabPage = XtraTabPage2
    End Sub


    Private Sub SimpleButton4_Click(sender As Object, e As EventArgs) Handles SimpleButton4.Click
        'login client
        LoginUtente()
    End Sub

    ''' <summary>
    ''' Public so it can be called from outside as well as from the button and the Enter key
    ''' handlers. Each empty field stops with its own message before any server call.
    ''' </summary>
    Public Sub LoginUtente()
        If CTestone1.TestoInserito = "" Then
            FM.VisualizzaErrore(NT.TR("INSERTMAILA"))
            Exit Sub
        End If
        If CTestone2.TestoInserito = "" Then
            FM.VisualizzaErrore(NT.TR("INSERTPASS"))
            Exit Sub
        End If
        ' Each exit path below resets this FM pair to ("", "") = False, so the True setting must
        ' not be left in place on a new early return.
        FM(NT.TR("ACCOUNTD"), NT.TR("ICONNECT")) = True
        Dim e As New CSincro
        ' Checks the credentials against the current account entry; False means failure, and the
        ' message then comes from Errore.
        If e.ConvertiAccountinPocketSell(NT.AccountMCP(NT.AccountAttuale), CTestone1.TestoInserito, CTestone2.TestoInserito, Errore) = False Then
            FM.VisualizzaErrore(Errore.MessaggioErrore)
            FM("", "") = False
            Exit Sub
        Else
            ' The server's "su" (UtenteInterno) marks the super user; 0, an ordinary account, clears SuperU.
            If NT.AccountMCP(NT.AccountAttuale).UtenteInterno <> 0 Then
                NT.SuperU = True
            Else
                NT.SuperU = False
            End If
            FM("", "") = False
            UtenteConfermato = True
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Checks run in a fixed order and the first failure shows its message and returns: mail,
    ''' password, repeat, password match, adult checkbox, conditions checkbox, then whether the
    ''' address already exists.
    ''' </summary>
    Private Sub PrecontrolloUtente()
        Dim esiste As Boolean

        If CTestone5.TestoInserito = "" Then
            FM.VisualizzaErrore(NT.TR("INSERTMAILA"))
            Exit Sub
        End If
        If CTestone4.TestoInserito = "" Then
            FM.VisualizzaErrore(NT.TR("INSERTPASS"))
            Exit Sub
        End If
        If CTestone6.TestoInserito = "" Then
            FM.VisualizzaErrore(NT.TR("REPEATPASS"))
            Exit Sub
        End If
        If CTestone4.TestoInserito <> CTestone6.TestoInserito Then
            FM.VisualizzaErrore(NT.TR("NOMATCHPASSWORD"))
            Exit Sub
        End If
        If CheckEdit1.Checked = False Then
            FM.VisualizzaErrore(NT.TR("CONFIRMCHECKADULT"))
            Exit Sub
        End If
        If CheckEdit2.Checked = False Then
            FM.VisualizzaErrore(NT.TR("ACCEPTCONDITION2"))
            Exit Sub
        End If

        FM(NT.TR("ACCOUNTD"), NT.TR("ICONNECT")) = True
        Dim e As New CSincro
        esiste = e.ControllaEsistenzaAccount(CTestone5.TestoInserito, Errore)
        FM("", "") = False
        ' A non-empty MessaggioErrore means the existence check itself failed, so the esiste
        ' result is not trusted in that case.
        If Errore.MessaggioErrore <> "" Then
            FM.VisualizzaErrore(Errore.MessaggioErrore)
            Exit Sub
        End If
        If esiste = True Then
            FM.VisualizzaErrore(NT.TR("NEWUSERALREADYEX"))
            Exit Sub
        End If

        Try
            ' Any previous copy is removed first; errors while deleting are swallowed, so a locked
            ' file only surfaces later in WriteAllText.
            If File.Exists(NT.PercorsoTemp & "privacy.html") = True Then
                File.Delete(NT.PercorsoTemp & "privacy.html")
            End If

        Catch ex As Exception

        End Try

        ' Only "it" gets the Italian text; every other language falls back to the English
        ' resource.
        If NT.Lingua = "it" Then
            File.WriteAllText(NT.PercorsoTemp & "privacy.html", My.Resources.privacy_IT)
        Else
            File.WriteAllText(NT.PercorsoTemp & "privacy.html", My.Resources.privacy_EN)
        End If

        With WebBrowser1
            .ScriptErrorsSuppressed = True
            .Url = New Uri(String.Format(NT.PercorsoTemp & "privacy.html"))
        End With
        ' The register button stays disabled and grey until Timer1 sees that the privacy text has
        ' been scrolled to near its end.
        SimpleButton2.Enabled = False
        SimpleButton2.Appearance.BackColor = Color.Gray

        XtraTabControl1.SelectedTabPage = XtraTabPage3

    End Sub


    ''' <summary>
    ''' Reads the consent checkboxes from the loaded privacy page, so it depends on
    ''' PrecontrolloUtente having loaded that page first.
    ''' </summary>
    Private Sub RegistrazioneUtente()
        FM(NT.TR("CREATEACCOUNT"), NT.TR("CREATEACCOUNTD")) = True
        Dim a As New CSincro
        Dim oldd As New Dictionary(Of String, Object)
        ' Each flag becomes 1 only when the element's checked attribute reads exactly "True",
        ' otherwise 0. Example: a ticked flag_amazon sends "aws" = 1. The element ids must exist
        ' in both privacy resources.
        oldd.Add("informazioni_promozionali", IIf(WebBrowser1.Document.GetElementById("flag_attivita_promozionali").GetAttribute("checked") = "True", 1, 0))
        oldd.Add("invio_commerciali", IIf(WebBrowser1.Document.GetElementById("flag_info_commerciali").GetAttribute("checked") = "True", 1, 0))
        oldd.Add("indagini_mercato", IIf(WebBrowser1.Document.GetElementById("flag_statistiche").GetAttribute("checked") = "True", 1, 0))
        oldd.Add("soddisfazione", IIf(WebBrowser1.Document.GetElementById("flag_soddisfazione").GetAttribute("checked") = "True", 1, 0))
        oldd.Add("vendita_corrispondenza", IIf(WebBrowser1.Document.GetElementById("flag_vendita_telefono").GetAttribute("checked") = "True", 1, 0))
        oldd.Add("aws", IIf(WebBrowser1.Document.GetElementById("flag_amazon").GetAttribute("checked") = "True", 1, 0))
        oldd.Add("centrale_rischi", IIf(WebBrowser1.Document.GetElementById("flag_centrali").GetAttribute("checked") = "True", 1, 0))
        oldd.Add("intermediari", IIf(WebBrowser1.Document.GetElementById("flag_intermediari").GetAttribute("checked") = "True", 1, 0))
        oldd.Add("subfornitori", IIf(WebBrowser1.Document.GetElementById("flag_subfornitori").GetAttribute("checked") = "True", 1, 0))

        ' A Nothing result is not always a failure: the code "user_requires_confirm_code" means
        ' the account awaits mail confirmation, and any other code is shown as an error.
        If IsNothing(a.CreaAccountPocketSell(CTestone5.TestoInserito, CTestone4.TestoInserito, oldd, Errore)) = True Then
            If Errore.CodiceErrore = "user_requires_confirm_code" Then
                FM("", "") = False
                LabelControl19.Text = CTestone5.TestoInserito
                ' Restarts the two-minute countdown and disables the resend link; Timer4 enables
                ' the link again when the count reaches zero.
                contasecondimail = 120
                Timer4.Enabled = True
                LabelControl21.Text = "-02:00"
                HyperlinkLabelControl2.Enabled = False
                WebBrowser1.Visible = True
                XtraTabControl1.SelectedTabPage = XtraTabPage4
            Else
                FM.VisualizzaErrore(Errore.MessaggioErrore)
                FM("", "") = False
            End If
        Else
            ' On a direct success the new credentials are used at once to log in through
            ' CreazioneAccount.
            CreazioneAccount()
        End If
    End Sub

    ''' <summary>
    ''' Shared last step of registration, used both directly and after the mail code is confirmed;
    ''' it logs in with the registration mail and password fields.
    ''' </summary>
    Public Sub CreazioneAccount()
        Dim a As New CSincro
        FM("", "") = False
        If a.ConvertiAccountinPocketSell(NT.AccountMCP(NT.AccountAttuale), CTestone5.TestoInserito, CTestone4.TestoInserito, Errore) = False Then
            FM.VisualizzaErrore(Errore.MessaggioErrore)
            FM("", "") = False
            Exit Sub
        End If
        FM("", "") = False
        UtenteConfermato = True
        Me.Close()
    End Sub

    Private Sub SimpleButton1_Click(sender As Object, e As EventArgs) Handles SimpleButton1.Click
        'verifica utente
        PrecontrolloUtente()
    End Sub

    Private Sub HyperlinkLabelControl1_Click(sender As Object, e As EventArgs) Handles HyperlinkLabelControl1.Click
        Dim a As New CSincro

        a.RecuperaPassword()
    End Sub

    ''' <summary>
    ''' Enter in either login field logs in and then refreshes the form title, even when validation
    ''' stopped the login.
    ''' </summary>
    Private Sub CTestone1_PremutoInvio() Handles CTestone1.PremutoInvio, CTestone2.PremutoInvio
        LoginUtente()
        FM.AggiornaTitoloForm()
    End Sub

    Private Sub CTestone4_PremutoInvio() Handles CTestone4.PremutoInvio, CTestone5.PremutoInvio, CTestone6.PremutoInvio
        PrecontrolloUtente()
    End Sub

    ''' <summary>
    ''' Sends the mail, the password and the typed code together. A Nothing result means rejection,
    ''' and a valid code continues to CreazioneAccount.
    ''' </summary>
    Private Sub ControlloCodiceMail()
        Try
            If CTestone11.TestoInserito = "" Then
                FM.VisualizzaErrore(NT.TR("INSERCODEMAIL"))
                Exit Sub
            End If
            FM(NT.TR("CREATEACCOUNT"), NT.TR("CHECKMAIL")) = True
            Dim a As New CSincro
            Dim s As CPocketSell.CSettaggi = a.ControlloCodiceMail(CTestone5.TestoInserito, CTestone4.TestoInserito, CTestone11.TestoInserito, Errore)
            FM("", "") = False
            If IsNothing(s) = True Then

                ' The server's invalid-code case gets a translated message; any other failure
                ' shows the server text as it is.
                If Errore.CodiceErrore = "user_invalid_confirm_code" Then
                    FM.VisualizzaErrore(NT.TR("ERRORCODEMAIL"))
                Else
                    FM.VisualizzaErrore(Errore.MessaggioErrore)
                End If
                WebBrowser1.Visible = True
                FM("", "") = False
                Exit Sub
            Else
                CreazioneAccount()
            End If

        Catch ex As Exception
            FM("", "") = False
            ' Unexpected exceptions are recorded in Errore under this fixed code, with the
            ' exception text as the message.
            Errore.CodiceErrore = "E315B"
            Errore.MessaggioErrore = ex.Message
            FM.VisualizzaErrore(Errore.MessaggioErrore)
        End Try
    End Sub

    Private Sub SimpleButton2_Click(sender As Object, e As EventArgs) Handles SimpleButton2.Click
        'CREAZIONE QUI
        RegistrazioneUtente()
    End Sub

    ''' <summary>
    ''' Polling starts only after the page has loaded, because the scroll check reads the document
    ''' body.
    ''' </summary>
    Private Sub WebBrowser1_DocumentCompleted(sender As Object, e As WebBrowserDocumentCompletedEventArgs) Handles WebBrowser1.DocumentCompleted
        Timer1.Enabled = True
    End Sub

    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        ' Counts as read within 70 pixels of the end. Example: content 2000 px high in a 400 px
        ' browser enables the button once ScrollTop reaches 1530. The button is never disabled
        ' again after that.
        If WebBrowser1.Document.GetElementsByTagName("body")(0).ScrollTop >= WebBrowser1.Document.Body.ScrollRectangle.Height - WebBrowser1.Height - 70 Then

            'fine scroll
            SimpleButton2.Enabled = True
            SimpleButton2.Appearance.BackColor = Color.SteelBlue

        End If
    End Sub

    Private Sub LinkLabel1_Click(sender As Object, e As EventArgs) Handles LinkLabel1.Click
        ' When TRI returns something other than the key itself, that value is opened as a link and
        ' launch errors are ignored; otherwise the "licwindows" redirect is used.
        Dim s As String = NT.TRI("LICWINDOWS")
        If s <> "LICWINDOWS" Then
            'licwindows
            Try
                System.Diagnostics.Process.Start(s)
            Catch ex As Exception

            End Try
        Else

            If NT.LinkRedirect("licwindows", Errore) = False Then
                FM.VisualizzaErrore(Errore.MessaggioErrore)
            End If
        End If


    End Sub

    Private Sub SimpleButton3_Click(sender As Object, e As EventArgs) Handles SimpleButton3.Click
        'conferma codice mail
        ControlloCodiceMail()


    End Sub

    ''' <summary>
    ''' Going back stops the countdown without resetting it, so the resend link stays as it was
    ''' until a new registration restarts the count.
    ''' </summary>
    Private Sub SimpleButton5_Click(sender As Object, e As EventArgs) Handles SimpleButton5.Click
        XtraTabControl1.SelectedTabPage = XtraTabPage2
        Timer4.Enabled = False
    End Sub

    Private Sub Timer4_Tick(sender As Object, e As EventArgs) Handles Timer4.Tick
        contasecondimail = contasecondimail - 1
        ' Turns seconds into minutes and seconds. Example: 119 gives 1.98333 minutes, so minu = 1
        ' and secre = 59, and the label shows "-01:59".
        Dim secTot As Single = contasecondimail * 0.0166667
        Dim minu As Integer = Fix(secTot)
        Dim secre As Single = (secTot - minu) * 60
        LabelControl21.Text = "-" & Format(minu, "00") & ":" & Format(secre, "00")
        ' At zero the resend link is enabled and the timer stops, so the count never goes below
        ' zero.
        If contasecondimail <= 0 Then
            'invia mail
            HyperlinkLabelControl2.Enabled = True
            LabelControl21.Text = "00:00"
            Timer4.Enabled = False
        End If
    End Sub

    Private Sub HyperlinkLabelControl2_Click(sender As Object, e As EventArgs) Handles HyperlinkLabelControl2.Click
        'invia codice mail
        Dim a As New CSincro
        If a.RinviaCodiceMail(CTestone5.TestoInserito, Errore) Then
            FM.VisualizzaConferma(NT.TR("RESENDCODEMAIL"))
        Else
            FM.VisualizzaErrore(Errore.MessaggioErrore)
        End If

        ' The countdown restarts whether or not the resend succeeded, which limits resends to one
        ' every two minutes.
        HyperlinkLabelControl2.Enabled = False
        contasecondimail = 120
        LabelControl21.Text = "-02:00"
        Timer4.Enabled = True
    End Sub

    Private Sub HyperlinkLabelControl4_Click(sender As Object, e As EventArgs) Handles HyperlinkLabelControl4.Click
        If NT.LinkRedirect("privacy_support", Errore) = False Then
            FM.VisualizzaErrore(Errore.MessaggioErrore)

        End If
    End Sub

    Private Sub InviaRichiesta()
        Try
            ' Turns off the Expect: 100-continue handshake, so the JSON body is sent with the
            ' headers instead of after a server reply.
            ServicePointManager.Expect100Continue = False
            Dim linktoken As String = "&token=SOLITOTOKEN"

            ' The account's own token is used when it has one; otherwise the fixed default token
            ' stays in the query string.
            If NT.AccountMCP(NT.AccountAttuale).TokenAccount <> "" Then
                linktoken = "&token=" & NT.AccountMCP(NT.AccountAttuale).TokenAccount
            End If

            Dim request As HttpWebRequest = NT.CreaConnessioneHTTP("https://app.service.example/_master/?system=" & LCase(SiglaProgramma) & "&action=send_support_email&lang=" & NT.Lingua & "&easy=0" & linktoken)

            request.ContentType = "application/json"
            request.Method = "POST"
            Dim oldd As New Dictionary(Of String, Object)
            oldd.Add("email", TextEdit1.Text)
            oldd.Add("nominativo", TextEdit2.Text)
            oldd.Add("messaggio", TextEdit3.Text)
            oldd.Add("db", NT.Sistema.NomeSistema)
            ' Diagnostic details are sent as a list of label/value pairs. Example:
            ' AggiungiValore(lisi, "Locale", "it") adds {"label":"Locale","value":"it"}.
            Dim lisi As New List(Of Dictionary(Of String, Object))
            AggiungiValore(lisi, "Telefono", TextEdit4.Text)
            AggiungiValore(lisi, "App", SiglaProgramma)
            AggiungiValore(lisi, "Versione", Application.ProductVersion)
            AggiungiValore(lisi, "Sistema operativo", My.Computer.Info.OSFullName & " " & My.Computer.Info.OSVersion)
            AggiungiValore(lisi, "Locale", NT.Lingua)
            If NT.Sistema.Cloud = True Then
                AggiungiValore(lisi, "DB", NT.Sistema.Etichetta & "(cloud " & NT.Sistema.NomeSistema & ")")
            Else
                AggiungiValore(lisi, "DB", NT.Sistema.Etichetta & "(locale " & NT.Sistema.NomeSistema & ")")
            End If
            AggiungiValore(lisi, "DB seed", NT.Sistema.Seme)
            AggiungiValore(lisi, "Account utente", NT.Sistema.NomeUtente)
            ' The owner entry is added only when an owner mail is known, so the list length
            ' varies.
            If NT.Sistema.MailPropietario <> "" Then
                AggiungiValore(lisi, "Account proprietario", NT.Sistema.MailPropietario)
            End If
            oldd.Add("info", lisi)


            Dim jsonData As Byte() = Encoding.UTF8.GetBytes(JsonConvert.SerializeObject(oldd))
            ' ContentLength is the UTF-8 byte count, not the character count. Example: "è" takes
            ' two bytes, so using Text.Length would cut the body short.
            request.ContentLength = jsonData.Length
            Dim NwStrm As Stream = request.GetRequestStream()


            NwStrm.Write(jsonData, 0, jsonData.Length)
            NwStrm.Close()

            Dim resp As HttpWebResponse = request.GetResponse()
            Dim sr As New StreamReader(resp.GetResponseStream, System.Text.Encoding.UTF8)
            Dim risposta As Dictionary(Of String, Object) = Nothing
            Try
                risposta = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(sr.ReadToEnd())
            Finally
                sr.Close()
                resp.Close()
            End Try
            sr.Dispose()
            resp.Dispose()
            resp = Nothing
            NwStrm.Dispose()
            NwStrm = Nothing
            ' The reply must contain an "error" key that converts to Boolean. When it is true, the
            ' server's error_message is shown and the form stays open so the user can retry.
            If CBool(risposta("error")) Then
                FM.VisualizzaErrore(risposta("error_message"))
                Exit Sub
            End If
            ' Only a reply without error confirms and closes the form. Network failures, HTTP
            ' error statuses raised by GetResponse and missing keys all end in the Catch below.
            FM.VisualizzaConferma(NT.TR("REQUESTSEND"))
            Me.Close()
        Catch ex As Exception
            FM.VisualizzaErrore(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Wraps one detail as a dictionary with "label" and "value" keys and appends it to the list
    ''' that is sent as "info".
    ''' </summary>
    Private Sub AggiungiValore(Lista As List(Of Dictionary(Of String, Object)), Chiave As String, Valore As Object)
        Dim gg As New Dictionary(Of String, Object)
        gg.Add("label", Chiave)
        gg.Add("value", Valore)
        Lista.Add(gg)
    End Sub


    Private Sub SimpleButton6_Click(sender As Object, e As EventArgs) Handles SimpleButton6.Click
        'INVIO PROBLEME
        If TextEdit1.Text = "" Then
            FM.VisualizzaErrore(NT.TR("INSERTYOURMAIL"))
            Exit Sub
        End If
        If TextEdit2.Text = "" Then
            FM.VisualizzaErrore(NT.TR("INSERTYOURNAME"))
            Exit Sub
        End If
        If TextEdit3.Text = "" Then
            FM.VisualizzaErrore(NT.TR("INSERTMESSAGE"))
            Exit Sub
        End If
        ' Email, name and message are required and the phone is optional. The request is sent for
        ' any answer other than No.
        If NT.CBOX(NT.TR("SENDREQUEST"), FMessaggio.TipoPulsanti.SINO, FMessaggio.TipoIcona.Domanda, "OK") <> FMessaggio.TipoMessaggio.No Then
            InviaRichiesta()
        End If

    End Sub
End Class
