Imports DevExpress.XtraEditors
Imports Newtonsoft.Json.Linq
Imports Newtonsoft.Json
Imports DevExpress.Utils

Friend Class CChatAI
    Inherits UserControl
    Public ImmagineBot As Image = Nothing
    Public ImmaginePersona As Image = Nothing
    Public ImmagineErrore As Image = Nothing
    Public UrlServer As String = ""
    Private ColoreSfondo As Color = Color.FromArgb(50, 50, 50)
    Public CAI As IAIZenrerex = Nothing
    Private LarghezzaStandard As Integer = 0
    Private tipologieservizi As New List(Of String)
    Private UtenteAbilitato As Boolean = False
    'imposto la usercontrol
    Public Sub New()

        ' Vengono chiamati dalla finestra di progettazione.
        InitializeComponent()
        'creo la lista dei servizi e assegno il primo nella lista
        tipologieservizi.AddRange(Split(NT.Sistema.ServiziAI, ","))
        If tipologieservizi.Count > 0 Then
            ' The button text is the selected service name, which InviaMessaggio passes to
            ' sendrequest as the first argument.
            SimpleButton1.Text = tipologieservizi(0)
        Else
            SimpleButton1.Text = "-"
        End If
        ''verifico se l'utente è abilitato ad utilizzare il chatAI  
        If NT.Sistema.UtentiAI = "" Then
            ' An empty UtentiAI means no user is enabled.
            UtenteAbilitato = False
        Else
            Dim VUtenti() As String = Split(NT.Sistema.UtentiAI, ",")
            For Each utenteab As String In VUtenti
                ' Each entry is trimmed before lookup, so a list like "a, b" matches too. The loop
                ' stops at the first entry whose username equals the current user.
                If NT.Sistema.RecuperaUsername(Trim(utenteab)) = NT.Sistema.NomeUtente Then
                    UtenteAbilitato = True
                    Exit For
                End If
            Next

        End If

    End Sub
    'gestisco l'invio del prompt
    Private Sub TextEdit1_KeyDown(sender As Object, e As KeyEventArgs) Handles TextEdit1.KeyDown

        ' Enter with an empty box sends nothing.
        If e.KeyCode = Keys.Enter And TextEdit1.Text <> "" Then
            ' When CAI is set, the message is sent without checking UtenteAbilitato; the flag only
            ' chooses which error bubble appears when CAI is missing.
            If Not IsNothing(CAI) Then
                'invio il Messaggio
                InviaMessaggio(TextEdit1.Text)
            Else
                If UtenteAbilitato = False Then
                    'l' utente non è abilitato al sistema IA
                    CreaRiquadro(NT.TR("USERNOTAUTH"), Color.IndianRed, Color.White, Color.DarkRed, True, ImmagineErrore, Nothing)
                Else
                    CreaRiquadro(NT.TR("NOMODELAI"), Color.IndianRed, Color.White, Color.DarkRed, True, ImmagineErrore, Nothing)
                End If

            End If
        End If
    End Sub
    'ottengo una stringa formattata in json partendo da un Jobject
    Private Function FormattaJson(Dizionario As JObject) As String
        Try
            ' The object is serialized and parsed back so it can be printed indented. If that
            ' fails, the compact form is shown instead.
            Return JToken.Parse(JsonConvert.SerializeObject(Dizionario)).ToString(Formatting.Indented)
        Catch ex As Exception
            Return JsonConvert.SerializeObject(Dizionario)
        End Try
    End Function
    'gestisco l'invio del messaggio
    Public Sub InviaMessaggio(Messaggio As String)
        Try
            'inserisco il messaggio nella chat 
            CreaRiquadro(Messaggio, ColoreSfondo, Color.White, Color.DimGray, False, ImmaginePersona, Nothing)
            'invio il prompt al SAI
            Dim dizionario As Newtonsoft.Json.Linq.JObject = CAI.sendrequest(SimpleButton1.Text, Messaggio, NT.Sistema.DescrizioneAI)
            ' If the reply has no "result", "typeresponse", "body", "error_code" or
            ' "error_message" key, ToString is called on Nothing and throws, and the catch below
            ' shows that as an error bubble.
            If dizionario("result").ToString = "OK" Then
                Select Case dizionario("typeresponse").ToString
                    Case "test"
                        CreaRiquadro(FormattaJson(dizionario), ColoreSfondo, Color.White, Color.FromArgb(20, 20, 20), True, ImmagineBot, dizionario)
                    Case "general"
                        CreaRiquadro(dizionario("body").ToString, ColoreSfondo, Color.White, Color.FromArgb(20, 20, 20), True, ImmagineBot, dizionario)
                    Case "sql"
                        ' The whole reply goes to the table, not only its body.
                        CreaTabella(dizionario, ColoreSfondo, Color.White, Color.FromArgb(20, 20, 20), True, ImmagineBot)
                    Case Else
                        CreaRiquadro(FormattaJson(dizionario), ColoreSfondo, Color.White, Color.FromArgb(20, 20, 20), True, ImmagineBot, dizionario)
                End Select
            Else
                CreaRiquadro(dizionario("error_code").ToString & "-" & dizionario("error_message").ToString, Color.IndianRed, Color.White, Color.DarkRed, True, ImmagineErrore, Nothing)
            End If
            'inserisco il messaggio nell'elenco
            TextEdit1.Properties.Items.Insert(0, TextEdit1.Text)
            'azzero il messaggio
            TextEdit1.Text = ""
        Catch ex As Exception
            ' On failure the box is neither stored nor cleared, so the user can send the same text
            ' again.
            CreaRiquadro(ex.Message, Color.IndianRed, Color.White, Color.DarkRed, True, ImmagineErrore, Nothing)
        End Try

    End Sub
    'creo una tabella da visualizzare sulla parte sinistra o destra in base alla direzione
    Public Function CreaTabella(Dizionario As JObject, ColoreQuadro As Color, ColoreTesto As Color,
                                 Colorebarra As Color, Sinistra As Boolean, Icona As Image) As CChatAITabella
        'determino la larghezza dell'oggetto
        Dim nuovoquadro As New CChatAITabella
        ' Layout is suspended while the bubble is sized and added, then resumed before scrolling.
        Contenitore.SuspendLayout()
        ' The width is taken once, from the first bubble, so later resizes of Contenitore do not
        ' change it. Example: width 615 gives 595, and the inner box is 595 / 1.05, about 566.7.
        If LarghezzaStandard = 0 Then
            LarghezzaStandard = Contenitore.Width - 20
        End If
        'assegno le proprieta al nuovo quadro
        nuovoquadro.IconaPersona = Icona
        nuovoquadro.ColoreSfondo = Contenitore.BackColor
        nuovoquadro.Alto = 10
        nuovoquadro.Larghezza = LarghezzaStandard
        ' Example: 595 / 1.05 is about 566.7, leaving room beside the box for the icon.
        nuovoquadro.LarghezzaQuadro = LarghezzaStandard / 1.05
        nuovoquadro.PosizioneSinistra = Sinistra
        nuovoquadro.ColoreQuadro = ColoreQuadro
        nuovoquadro.ColoreTesto = ColoreTesto
        nuovoquadro.ColoreBarra = Colorebarra
        nuovoquadro.Risposta = Dizionario
        nuovoquadro.Messaggio = ""
        'determino dove inserire il quadro ed in base all' orientamento determino anche il valore di top e bottom
        If Contenitore.Controls.Count = 0 Then
            'è il primo quadro lo inserisco in cima
            Contenitore.Controls.Add(nuovoquadro)
        Else
            'sono già presenti dei controlli all interno
            Dim posizione As Double = 10
            ' The new bubble starts at the lowest bottom edge among existing children, and never
            ' above 10.
            For Each ctrl As Control In Contenitore.Controls
                If ctrl.Top + ctrl.Height > posizione Then posizione = ctrl.Top + ctrl.Height

            Next
            'aggiorno l' area del controllo
            nuovoquadro.Alto = posizione
            Me.Text = nuovoquadro.Alto
            'inserisco il nuovo quadro sotto i controlli
            Contenitore.Controls.Add(nuovoquadro)

        End If
        Contenitore.ResumeLayout()
        'scrollo il contenitore eliminando il relativo offset
        Scrolla(Contenitore, False)
        ' aggiorno il contenitore
        Me.Refresh()
        'restituisco l'oggetto
        Return nuovoquadro
    End Function

    'creo un quadro da visualizzare sulla parte sinistra o destra in base alla direzione
    Public Function CreaRiquadro(Messaggio As String, ColoreQuadro As Color, ColoreTesto As Color,
                                 ColoreBarra As Color, Sinistra As Boolean, Icona As Image, Risposta As JObject) As CChatAIQuadro

        Dim nuovoquadro As IChatQuadro
        If Not IsNothing(Risposta) Then
            ' Every branch builds a CChatAIQuadro and keeps the reply in Risposta.
            If Risposta.TryGetValue("typeresponse", Nothing) Then
                Select Case Risposta("typeresponse").ToString
                    Case "raw"
                        nuovoquadro = New CChatAIQuadro
                        nuovoquadro.Risposta = Risposta
                    Case Else
                        nuovoquadro = New CChatAIQuadro

                        nuovoquadro.Risposta = Risposta
                End Select

            Else
                nuovoquadro = New CChatAIQuadro
                nuovoquadro.Risposta = Risposta
            End If

        Else
            nuovoquadro = New CChatAIQuadro
            nuovoquadro.Risposta = Nothing
        End If
        'determino la larghezza dell'oggetto
        Contenitore.SuspendLayout()
        If LarghezzaStandard = 0 Then
            LarghezzaStandard = Contenitore.Width - 20
        End If
        'assegno le proprieta al nuovo quadro
        nuovoquadro.IconaPersona = Icona
        nuovoquadro.ColoreSfondo = Contenitore.BackColor
        nuovoquadro.Alto = 10
        nuovoquadro.Larghezza = LarghezzaStandard
        nuovoquadro.LarghezzaQuadro = LarghezzaStandard / 1.05
        nuovoquadro.PosizioneSinistra = Sinistra
        nuovoquadro.ColoreQuadro = ColoreQuadro
        nuovoquadro.ColoreTesto = ColoreTesto
        nuovoquadro.ColoreBarra = ColoreBarra
        nuovoquadro.Messaggio = Messaggio
        'determino dove inserire il quadro ed in base all' orientamento determino anche il valore di top e bottom
        If Contenitore.Controls.Count = 0 Then
            'è il primo quadro lo inserisco in cima
            Contenitore.Controls.Add(nuovoquadro)
        Else
            'sono già presenti dei controlli all interno
            Dim posizione As Double = 10
            ' The new bubble starts at the lowest bottom edge among existing children, and never
            ' above 10.
            For Each ctrl As Control In Contenitore.Controls
                If ctrl.Top + ctrl.Height > posizione Then posizione = ctrl.Top + ctrl.Height

            Next
            'aggiorno l' area del controllo
            nuovoquadro.Alto = posizione
            Me.Text = nuovoquadro.Alto
            'inserisco il nuovo quadro sotto i controlli
            Contenitore.Controls.Add(nuovoquadro)

        End If
        Contenitore.ResumeLayout()
        'scrollo il contenitore eliminando il relativo offset
        Scrolla(Contenitore, False)
        ' aggiorno il contenitore
        Me.Refresh()
        'restituisco l'oggetto
        Return nuovoquadro
    End Function
    'scrollo il contenitore eliminando il relativo offset
    Public Sub Scrolla(ctrl As XtraScrollableControl, top As Boolean)
        Dim posizione As Double
        If ctrl.Controls.Count > 0 Then
            If top = True Then
                ctrl.Controls(0).Select()
            Else
                posizione = 0
                For Each Controllo As Control In Contenitore.Controls
                    ' This estimates the content height as each height plus a 10 gap. Example:
                    ' three bubbles 60 high give 210, and the target is 310, beyond the last
                    ' bubble.
                    posizione = posizione + Controllo.Height + 10
                Next
                Contenitore.AutoScrollPosition = New Point(0, posizione + 100)

            End If

        End If
    End Sub
End Class
