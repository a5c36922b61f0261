' Lets the user type a question and send it, with a chosen set of help sources, to a remote
' service, either for an AI answer or for a plain search, and shows the returned HTML in
' TextEdit1. The chosen sources are kept as a bitmask in NT.Sistema.GuidaAI. CreaFonti expands
' that mask into the checked list, and both request handlers read the selection back from the
' list's comma-joined text as 0/1 flags. A button on the list fetches the user's permitted sources
' from the server and rewrites the mask. Status messages appear in Label1 in coloured states, and
' a five-second timer returns it to the ready state.
Imports System.IO
Imports System.Net
Imports Newtonsoft.Json

''' <summary>
''' Form holding the question box, the source selector, the result viewer and the status label. All
''' network calls run synchronously on the UI thread inside the click handlers.
''' </summary>
Public Class FGuidaAI
    ''' <summary>
    ''' Bit values of the source mask. Each is a distinct power of two, so any sum of a subset can
    ''' be split back with And. For example, 1 + 4 + 16 = 21 selects guide, faq and script.
    ''' </summary>
    Private Indice_Guida As Double = 1
    Private Indice_Video As Double = 2
    Private Indice_faq As Double = 4
    Private Indice_componenti As Double = 8
    Private Indice_script As Double = 16
    Private Indice_assistenze As Double = 32
    Private Indice_riccom As Double = 64
    Private Indice_procedure As Double = 128
    ''' <summary>
    ''' A System.Timers.Timer raises Elapsed on a worker thread, not the UI thread, which is why
    ''' every status method checks InvokeRequired before touching Label1.
    ''' </summary>
    Private Timer1 As New System.Timers.Timer()

    Public Sub New()
        ' Chiamata richiesta da Progettazione Windows Form.
        InitializeComponent()
        Me.LookAndFeel.SkinName = SkinFinestra
        Me.Icon = My.Resources.AppIcon
        Me.BackColor = NT.ColoreSfondo
        TableLayoutPanel1.BackColor = NT.ColoreSfondo
        TableLayoutPanel2.BackColor = NT.ColoreSfondo

        VisualizzaNormale(NT.TR("READY"))

        SimpleButton4.Text = NT.TR("AIANALYSIS")
        SimpleButton1.Text = NT.TR("SEARCH")

        ' The prompt doubles as a grey placeholder. GotFocus clears it, and both request handlers
        ' treat text equal to it as no question.
        MemoEdit1.Text = NT.TR("WRITEQUESTIONAI")
        MemoEdit1.Properties.Appearance.ForeColor = Color.Gray

        TextEdit1.Text = ""

        ' Zero means no stored selection. The default, 1 + 2 + 4 + 8 + 16 = 31, enables guide,
        ' video, faq, components and script, and leaves assistance, riccom and procedures off.
        If NT.Sistema.GuidaAI = 0 Then
            NT.Sistema.GuidaAI = Indice_Guida + Indice_Video + Indice_faq + Indice_componenti + Indice_script
        End If
        CreaFonti(NT.Sistema.GuidaAI)
        ' The timer stays idle until a warning, error or confirmation starts it. After 5000 ms it
        ' restores the ready message.
        Timer1.Stop()
        Timer1.Interval = 5000
        AddHandler Timer1.Elapsed, AddressOf Timer1_Tick

        ' Both editable fields get the shared focus colours so the active field stands out.
        MemoEdit1.Properties.AppearanceFocused.Options.UseBackColor = True
        MemoEdit1.Properties.AppearanceFocused.Options.UseForeColor = True
        MemoEdit1.Properties.AppearanceFocused.BackColor = NT.ColoreFocusCampo
        MemoEdit1.Properties.AppearanceFocused.ForeColor = NT.ColoreTestoFocusCampo

        CheckedComboBoxEdit1.Properties.AppearanceFocused.Options.UseBackColor = True
        CheckedComboBoxEdit1.Properties.AppearanceFocused.Options.UseForeColor = True
        CheckedComboBoxEdit1.Properties.AppearanceFocused.BackColor = NT.ColoreFocusCampo
        CheckedComboBoxEdit1.Properties.AppearanceFocused.ForeColor = NT.ColoreTestoFocusCampo


    End Sub

    ''' <summary>
    ''' Rebuilds the selector from a mask. For each set bit it adds the translated label as an item
    ''' and appends it to a comma-joined string, which then becomes the control text.
    ''' </summary>
    Private Sub CreaFonti(ByVal NumeroBase As Double)
        CheckedComboBoxEdit1.Properties.Items.Clear()

        Dim Testo As String = ""
        ' And on two Doubles converts both to integers, and any nonzero result counts as True. For
        ' example, 31 And 32 = 0, so with the default mask the assistance item is skipped.
        If (Indice_Guida And NumeroBase) Then
            Testo += NT.TR("GUIDE") + ","
            CheckedComboBoxEdit1.Properties.Items.Add(NT.TR("GUIDE"))
        End If
        If (Indice_Video And NumeroBase) Then
            Testo += NT.TR("VIDEO") + ","
            CheckedComboBoxEdit1.Properties.Items.Add(NT.TR("VIDEO"))
        End If
        If (Indice_faq And NumeroBase) Then
            Testo += NT.TR("FAQ") + ","
            CheckedComboBoxEdit1.Properties.Items.Add(NT.TR("FAQ"))
        End If
        If (Indice_componenti And NumeroBase) Then
            Testo += NT.TR("COMPONENTS") + ","
            CheckedComboBoxEdit1.Properties.Items.Add(NT.TR("COMPONENTS"))
        End If
        If (Indice_script And NumeroBase) Then
            Testo += NT.TR("SCRIPT") + ","
            CheckedComboBoxEdit1.Properties.Items.Add(NT.TR("SCRIPT"))
        End If
        If (Indice_assistenze And NumeroBase) Then
            Testo += NT.TR("ASSISTANCE") + ","
            CheckedComboBoxEdit1.Properties.Items.Add(NT.TR("ASSISTANCE"))
        End If
        If (Indice_riccom And NumeroBase) Then
            Testo += NT.TR("RICCOM") + ","
            CheckedComboBoxEdit1.Properties.Items.Add(NT.TR("RICCOM"))
        End If
        If (Indice_procedure And NumeroBase) Then
            Testo += NT.TR("PROCEDURES") + ","
            CheckedComboBoxEdit1.Properties.Items.Add(NT.TR("PROCEDURES"))
        End If
        ' Strips the trailing comma, turning "GUIDE,FAQ," into "GUIDE,FAQ". The empty check
        ' matters because Mid with a length of -1 would throw.
        If Testo <> "" Then
            Testo = Mid(Testo, 1, Len(Testo) - 1)
        End If
        ' The handlers read the selection from this text, so right after a rebuild every offered
        ' source counts as chosen.
        CheckedComboBoxEdit1.Text = Testo

    End Sub

    ''' <summary>
    ''' Sends the question for an AI answer and shows the nested completeresponse field as HTML.
    ''' </summary>
    Private Sub SimpleButton4_Click(sender As Object, e As EventArgs) Handles SimpleButton4.Click
        Try
            ' Validation happens before the wait cursor is set, so this early exit needs no cursor
            ' reset.
            If MemoEdit1.Text = "" Or MemoEdit1.Text = NT.TR("WRITEQUESTIONAI") Then
                VisualizzaErrore(NT.TR("WRITEQUESTIONAI"))
                Exit Sub
            End If
            Cursor = Cursors.WaitCursor
            Dim request As HttpWebRequest = NT.CreaConnessioneHTTP("https://app.helpdesk.example/guide_ai")
            request.ContentType = "application/json"
            request.Method = "POST"
            Dim response As HttpWebResponse
            ' Identifies the question, database, user, language and lower-cased program code.
            ' aitype is fixed at 1 here.
            Dim postParams = New Dictionary(Of String, Object)()
            postParams.Add("question", MemoEdit1.Text)
            postParams.Add("dbname", NT.Sistema.NomeSistema)
            postParams.Add("username", NT.Sistema.NomeUtente)
            postParams.Add("aitype", 1)
            postParams.Add("language", NT.Lingua)
            postParams.Add("system", LCase(SiglaProgramma))

            ' Each source is tested as a substring of the selector's display text. Every one of
            ' the eight keys is always added, as 1 when its label appears and 0 otherwise.
            If CheckedComboBoxEdit1.Text.Contains(NT.TR("GUIDE")) Then
                postParams.Add("guide", 1)
            Else
                postParams.Add("guide", 0)
            End If
            If CheckedComboBoxEdit1.Text.Contains(NT.TR("VIDEO")) Then
                postParams.Add("video", 1)
            Else
                postParams.Add("video", 0)
            End If
            If CheckedComboBoxEdit1.Text.Contains(NT.TR("FAQ")) Then
                postParams.Add("faq", 1)
            Else
                postParams.Add("faq", 0)
            End If
            If CheckedComboBoxEdit1.Text.Contains(NT.TR("COMPONENTS")) Then
                postParams.Add("components", 1)
            Else
                postParams.Add("components", 0)
            End If
            If CheckedComboBoxEdit1.Text.Contains(NT.TR("SCRIPT")) Then
                postParams.Add("scripts", 1)
            Else
                postParams.Add("scripts", 0)
            End If
            If CheckedComboBoxEdit1.Text.Contains(NT.TR("ASSISTANCE")) Then
                postParams.Add("assistence", 1)
            Else
                postParams.Add("assistence", 0)
            End If
            If CheckedComboBoxEdit1.Text.Contains(NT.TR("RICCOM")) Then
                postParams.Add("reqcom", 1)
            Else
                postParams.Add("reqcom", 0)
            End If
            If CheckedComboBoxEdit1.Text.Contains(NT.TR("PROCEDURES")) Then
                postParams.Add("procedures", 1)
            Else
                postParams.Add("procedures", 0)
            End If


            Dim json As String = JsonConvert.SerializeObject(postParams)

            Dim buffer As Byte() = System.Text.Encoding.UTF8.GetBytes(json)
            ' ContentLength comes from the UTF-8 byte count, not the character count, because
            ' accented characters take more than one byte.
            request.ContentLength = buffer.Length
            Dim PostData As IO.Stream = request.GetRequestStream()
            PostData.Write(buffer, 0, buffer.Length)
            ' The request stream has to be closed, which completes the body, before GetResponse is
            ' called.
            PostData.Close()

            response = request.GetResponse()


            ' The reply is decoded as UTF-8, the same encoding the request body was sent in.
            Dim reader As New System.IO.StreamReader(response.GetResponseStream(), System.Text.Encoding.UTF8)

            Dim dict As Dictionary(Of String, Object)
            ' Finally closes the reader and the response even when the JSON fails to parse; that
            ' exception then reaches the outer Catch.
            Try
                dict = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(reader.ReadToEnd())
            Finally
                reader.Close()

                response.Close()
            End Try
            ' A result of "KO" carries error_message. Otherwise, response is a nested JSON object
            ' whose completeresponse member is read through late binding.
            If dict("result") = "KO" Then
                VisualizzaErrore(dict("error_message"))
            Else
                TextEdit1.HtmlText = dict("response")("completeresponse")
            End If

        Catch myerror As WebException
            ' Closing the error response releases its connection. The exception message is shown
            ' in both branches.
            If Not IsNothing(myerror.Response) Then
                myerror.Response.Close()
                VisualizzaErrore(myerror.Message)
            Else
                VisualizzaErrore(myerror.Message)
            End If
        Catch ex As Exception
            VisualizzaErrore(ex.Message)
        End Try
        ' Sits after the Try so the cursor is restored whether the request succeeded or an
        ' exception was caught.
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Runs on a timer worker thread; VisualizzaNormale marshals to the UI. Stopping here makes
    ''' each message a one-shot five-second display.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal obj As Object, e As EventArgs)
        VisualizzaNormale(NT.TR("READY"))
        Timer1.Stop()
    End Sub
    ''' <summary>
    ''' Signature shared by the status methods so each can re-invoke itself on the UI thread.
    ''' </summary>
    Public Delegate Sub CallBackVisualizza(Messaggio As String)
    Public Sub VisualizzaWarning(Messaggio As String)
        ' Invoke is synchronous. It calls this same method again on the UI thread, where
        ' InvokeRequired is False, and the off-thread call then exits.
        If InvokeRequired Then
            Dim z As New CallBackVisualizza(AddressOf VisualizzaWarning)
            Me.Invoke(z, Messaggio)
            Exit Sub
        End If
        ' Orange marks a warning, red an error and green a confirmation. Each restarts the timer,
        ' so a new message gets a fresh five seconds.
        Label1.BackColor = Color.DarkOrange
        Label1.ForeColor = Color.White
        Label1.Text = Messaggio
        Timer1.Start()
    End Sub

    Public Sub VisualizzaErrore(ByVal Messaggio As String)
        If InvokeRequired Then
            Dim z As New CallBackVisualizza(AddressOf VisualizzaErrore)
            Me.Invoke(z, Messaggio)
            Exit Sub
        End If
        Label1.BackColor = Color.IndianRed
        Label1.ForeColor = Color.White
        Label1.Text = Messaggio
        Timer1.Start()
    End Sub
    Public Sub VisualizzaConferma(ByVal Messaggio As String)
        If InvokeRequired Then
            Dim z As New CallBackVisualizza(AddressOf VisualizzaConferma)
            Me.Invoke(z, Messaggio)
            Exit Sub
        End If
        Label1.BackColor = Color.ForestGreen
        Label1.ForeColor = Color.White
        Label1.Text = Messaggio
        Timer1.Start()
    End Sub
    ''' <summary>
    ''' Unlike the other states, it does not start the timer, so the ready message stays until
    ''' something else replaces it.
    ''' </summary>
    Private Sub VisualizzaNormale(ByVal Messaggio As String)
        If InvokeRequired Then
            Dim z As New CallBackVisualizza(AddressOf VisualizzaNormale)
            Me.Invoke(z, Messaggio)
            Exit Sub
        End If
        Label1.BackColor = Color.FromArgb(&HFF, 70, 73, 88)
        Label1.ForeColor = Color.White
        Label1.Text = Messaggio
    End Sub

    ''' <summary>
    ''' Focus goes to the selector rather than the question box, so the grey prompt stays visible
    ''' until the user enters MemoEdit1.
    ''' </summary>
    Private Sub FGuidaAI_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        CheckedComboBoxEdit1.Focus()
    End Sub

    ''' <summary>
    ''' Clears the placeholder only when it is still the exact prompt, so text the user typed
    ''' survives later focus changes.
    ''' </summary>
    Private Sub MemoEdit1_GotFocus(sender As Object, e As EventArgs) Handles MemoEdit1.GotFocus
        If MemoEdit1.Text = NT.TR("WRITEQUESTIONAI") Then
            MemoEdit1.Text = ""
            MemoEdit1.Properties.Appearance.ForeColor = Color.Black
        End If
    End Sub

    ''' <summary>
    ''' Only the button at index 1 triggers this call. It asks the server which sources this user
    ''' may use and rebuilds the mask from the answer.
    ''' </summary>
    Private Sub CheckedComboBoxEdit1_ButtonPressed(sender As Object, e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) Handles CheckedComboBoxEdit1.ButtonPressed
        If e.Button.Index = 1 Then
            Try
                Cursor = Cursors.WaitCursor
                Dim request As HttpWebRequest = NT.CreaConnessioneHTTP("https://app.helpdesk.example/guide_user")
                request.ContentType = "application/json"
                request.Method = "POST"
                Dim response As HttpWebResponse
                Dim postParams = New Dictionary(Of String, Object)()
                postParams.Add("username", NT.Sistema.NomeUtente)

                Dim json As String = JsonConvert.SerializeObject(postParams)
                Dim buffer As Byte() = System.Text.Encoding.UTF8.GetBytes(json)

                request.ContentLength = buffer.Length
                Dim PostData As IO.Stream = request.GetRequestStream()
                PostData.Write(buffer, 0, buffer.Length)
                PostData.Close()
                response = request.GetResponse()


                Dim reader As New System.IO.StreamReader(response.GetResponseStream(), System.Text.Encoding.Default)

                Dim dict = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(reader.ReadToEnd())

                reader.Close()

                response.Close()
                If dict("result") = "KO" Then
                    VisualizzaErrore(dict("error_message"))
                Else
                    ' Rebuilds the mask from the keys guide, faq, video, components, script,
                    ' assistance, comreq and procedures. For example, guide, faq and procedures
                    ' set to 1 give 1 + 4 + 128 = 133.
                    Dim NumeroFonti As Double = 0

                    If dict("guide") = 1 Then
                        NumeroFonti += Indice_Guida
                    End If
                    If dict("faq") = 1 Then
                        NumeroFonti += Indice_faq
                    End If
                    If dict("video") = 1 Then
                        NumeroFonti += Indice_Video
                    End If
                    If dict("components") = 1 Then
                        NumeroFonti += Indice_componenti
                    End If
                    If dict("script") = 1 Then
                        NumeroFonti += Indice_script
                    End If
                    If dict("assistance") = 1 Then
                        NumeroFonti += Indice_assistenze
                    End If
                    If dict("comreq") = 1 Then
                        NumeroFonti += Indice_riccom
                    End If
                    If dict("procedures") = 1 Then
                        NumeroFonti += Indice_procedure
                    End If
                    ' Stored in the shared system settings, so the next form construction starts
                    ' from it. If every flag comes back 0, the list is emptied now, and the
                    ' constructor later falls back to the default of 31.
                    NT.Sistema.GuidaAI = NumeroFonti
                    CreaFonti(NT.Sistema.GuidaAI)
                End If
            Catch ex As Exception
                VisualizzaErrore(ex.Message)
            End Try
            Me.Cursor = Cursors.Default
        End If

    End Sub

    ''' <summary>
    ''' Runs a plain search with the same body as the AI request. It differs in the endpoint and in
    ''' showing the response field directly as HTML.
    ''' </summary>
    Private Sub SimpleButton1_Click(sender As Object, e As EventArgs) Handles SimpleButton1.Click
        Try
            If MemoEdit1.Text = "" Or MemoEdit1.Text = NT.TR("WRITEQUESTIONAI") Then
                VisualizzaErrore(NT.TR("WRITEQUESTIONAI"))
                Exit Sub
            End If
            Cursor = Cursors.WaitCursor
            Dim request As HttpWebRequest = NT.CreaConnessioneHTTP("https://helpdesk.example/search_client")
            request.ContentType = "application/json"
            request.Method = "POST"
            Dim response As HttpWebResponse
            Dim postParams = New Dictionary(Of String, Object)()
            postParams.Add("question", MemoEdit1.Text)
            postParams.Add("dbname", NT.Sistema.NomeSistema)
            postParams.Add("username", NT.Sistema.NomeUtente)
            postParams.Add("aitype", 1)
            postParams.Add("language", NT.Lingua)
            postParams.Add("system", LCase(SiglaProgramma))

            If CheckedComboBoxEdit1.Text.Contains(NT.TR("GUIDE")) Then
                postParams.Add("guide", 1)
            Else
                postParams.Add("guide", 0)
            End If
            If CheckedComboBoxEdit1.Text.Contains(NT.TR("VIDEO")) Then
                postParams.Add("video", 1)
            Else
                postParams.Add("video", 0)
            End If
            If CheckedComboBoxEdit1.Text.Contains(NT.TR("FAQ")) Then
                postParams.Add("faq", 1)
            Else
                postParams.Add("faq", 0)
            End If
            If CheckedComboBoxEdit1.Text.Contains(NT.TR("COMPONENTS")) Then
                postParams.Add("components", 1)
            Else
                postParams.Add("components", 0)
            End If
            If CheckedComboBoxEdit1.Text.Contains(NT.TR("SCRIPT")) Then
                postParams.Add("scripts", 1)
            Else
                postParams.Add("scripts", 0)
            End If
            If CheckedComboBoxEdit1.Text.Contains(NT.TR("ASSISTANCE")) Then
                postParams.Add("assistence", 1)
            Else
                postParams.Add("assistence", 0)
            End If
            If CheckedComboBoxEdit1.Text.Contains(NT.TR("RICCOM")) Then
                postParams.Add("reqcom", 1)
            Else
                postParams.Add("reqcom", 0)
            End If
            If CheckedComboBoxEdit1.Text.Contains(NT.TR("PROCEDURES")) Then
                postParams.Add("procedures", 1)
            Else
                postParams.Add("procedures", 0)
            End If


            Dim json As String = JsonConvert.SerializeObject(postParams)

            Dim buffer As Byte() = System.Text.Encoding.UTF8.GetBytes(json)
            request.ContentLength = buffer.Length
            Dim PostData As IO.Stream = request.GetRequestStream()
            PostData.Write(buffer, 0, buffer.Length)
            PostData.Close()

            response = request.GetResponse()


            Dim reader As New System.IO.StreamReader(response.GetResponseStream(), System.Text.Encoding.UTF8)

            Dim dict As Dictionary(Of String, Object)
            Try
                dict = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(reader.ReadToEnd())
            Finally
                reader.Close()

                response.Close()
            End Try

            If dict("result") = "KO" Then
                VisualizzaErrore(dict("error_message"))
            Else
                ' Here response is the HTML string itself, not a nested object as in the AI reply.
                TextEdit1.HtmlText = dict("response")
            End If
        Catch myerror As WebException
            If Not IsNothing(myerror.Response) Then
                myerror.Response.Close()
                VisualizzaErrore(myerror.Message)
            Else
                VisualizzaErrore(myerror.Message)
            End If
        Catch ex As Exception
            VisualizzaErrore(ex.Message)
        End Try
        Me.Cursor = Cursors.Default

    End Sub
End Class
