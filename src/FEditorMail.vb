Imports TXTextControl

Friend Class FEditorMail
    ' Questa form viene chiamata per configurare le email
    Dim TestoSelezionato As TXTextControl.TextControl
    Private _CEditor As CEditorMail = Nothing
    Private _Riga As DataRow = Nothing

    Sub New()
        ' Chiamata richiesta dal progettazione.
        InitializeComponent()
        ' Applico la skin alla form
        LookAndFeel.SkinName = MMain.SkinFinestra
        ' Traduco
        Me.Text = MMain.NT.TR("EDITORTEMPLATEMAIL")
        Me.SimpleButton2.Text = MMain.NT.TR("SAVE")
        Me.SimpleButton1.Text = MMain.NT.TR("ACTIONS")

        ' Fields go into the body until the subject receives focus.
        TestoSelezionato = Testo

    End Sub

    Public Property CEditor() As CEditorMail
        Get
            Return _CEditor
        End Get
        Set(ByVal value As CEditorMail)
            _CEditor = value
        End Set
    End Property

    Public Property Riga() As DataRow
        Get
            Return _Riga
        End Get
        Set(ByVal value As DataRow)
            ' This setter must run before the form loads, because Load reads mailwindows from this
            ' row.
            _Riga = value
            ' Imposto il titolo della form
            Me.Label1.Text = _Riga("mailname")
            ' Carico il selettore dei campi
            If Not CaricaCampi(MMain.Errore) Then
                ' Errore nel caricamento dei campi della tabella selezionata, visualizzo un messaggio e adio
                MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
            End If
        End Set
    End Property

    ''' <summary>
    ''' On failure this returns False with code E220 and the exception message in errore.
    ''' </summary>
    Function CaricaCampi(ByRef errore As CPocketSell.CErrore) As Boolean
        ' Carica i campi della tabella associata al template
        errore.Reset()

        Try
            ' Imposto il selettore campi
            CSelettoreCampo1.ResettaTabella()

            ' Seleziono tutti i campi che appartengono alla tabella associata al template
            Dim Tab As DataTable = MMain.NT.Sistema.Tabella("SELECT * FROM so_fields WHERE tablename='" & Replace(Me._Riga("tablename").ToString, "'", "''") & "' AND eli=0")
            For Each r As DataRow In Tab.Rows
                ' Tag index 2 holds the CCampo, which CSelettoreCampo1_ClickRiga reads as
                ' Oggetto(2).
                CSelettoreCampo1.AggiungiRiga(Me._Riga("tablename"), r.Item("fieldname"), {"[" & r.Item("fieldname") & "]", 0, MMain.DB.CreaCCampo(r)})
            Next

            ' Applico la lista dei campi
            CSelettoreCampo1.ApplicaTabella()

        Catch ex As Exception
            errore.CodiceErrore = "E220"
            errore.MessaggioErrore = ex.Message
            Return False
        End Try

        Return True

    End Function

    Function InserisciCampo(ByVal Campo As CDati.CCampo, ByRef errore As CPocketSell.CErrore) As Boolean
        ' Inserisce un campo nella posizione del cursore del testo selezionato

        errore.Reset()

        Try

            ' Creo il campo e gli assegno un nome parlante 
            Dim dati As New Dictionary(Of String, Object)
            dati.Add("NC", Campo.NomeCampo)
            dati.Add("NT", Campo.NomeTabella)
            dati.Add("TC", Campo.TipoCampo)
            dati.Add("MS", "")
            ' MS holds the display format. When ND is 2, a percentage gets "P2", a decimal number
            ' gets "n2", and a currency gets JSON with "c2" plus CU1 and CU2. A date gets dtype
            ' only when the style defines it; otherwise MS stays "".
            Select Case Campo.TipoCampo
                Case CDati.TipoCampo.Percentuale
                    dati("MS") = "P" & Campo.Parametri("ND")
                Case CDati.TipoCampo.NumeroVirgola
                    dati("MS") = "n" & Campo.Parametri("ND")
                Case CDati.TipoCampo.Valuta
                    Dim Valuta As New Dictionary(Of String, String)
                    Valuta.Add("ND", "c" & Campo.Parametri("ND"))
                    Valuta.Add("CU1", Campo.Parametri("CU1"))
                    Valuta.Add("CU2", Campo.Parametri("CU2"))
                    dati("MS") = Newtonsoft.Json.JsonConvert.SerializeObject(Valuta)
                Case CDati.TipoCampo.Data
                    If Campo.Stile.ContainsKey("dtype") Then
                        dati("MS") = Campo.Stile("dtype").ToString()
                    End If
            End Select


            ' The visible text shows the label between << >>. Name carries the JSON metadata that
            ' PreparaBloccoHTML later turns into the tag. The field is not editable, so its text
            ' stays whole.
            Dim f As New TXTextControl.TextField
            f.Text = "<<" & Campo.EtichettaCampo & ">>"
            f.Name = Newtonsoft.Json.JsonConvert.SerializeObject(dati)
            f.Editable = False
            f.DoubledInputPosition = True
            f.ShowActivated = True
            ' The field goes into whichever text control last had focus.
            Me.TestoSelezionato.TextFields.Add(f)


        Catch ex As Exception
            errore.CodiceErrore = "E221"
            errore.MessaggioErrore = ex.Message
            Return False
        End Try

        Return True

    End Function

    Private Sub Testo_TextContextMenuOpening(sender As Object, e As TextContextMenuEventArgs) Handles Testo.TextContextMenuOpening, TestoOggetto.TextContextMenuOpening
        ' Tolgo sempre lo standard menù di TX Text Control
        e.Cancel = True
    End Sub

    ''' <summary>
    ''' Tag layout: index 0 is the action, index 1 is the field under the cursor when the menu
    ''' opened, and index 2 is the text control that opened it.
    ''' </summary>
    Public Sub PremoBottonePOP(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs)
        ' Eseguo il bottone scelto dal PopMenu
        Dim Testo As TextControl = e.Item.Tag(2)
        Select Case e.Item.Tag(0)
            Case "TAGLIA"
                Testo.Cut()
            Case "COPIA"
                Testo.Copy()
            Case "INCOLLA"
                Testo.Paste()
            Case "ELIMINACAMPO"
                ' Delete acts on the field at the current input position, not on the one stored in
                ' the Tag.
                Dim CampoSelezionato As TextField = Testo.TextFields.GetItem
                If Not IsNothing(CampoSelezionato) Then
                    Testo.TextFields.Remove(CampoSelezionato)
                End If
        End Select
    End Sub

    Private Sub Testo_MouseUp(sender As Object, e As MouseEventArgs) Handles TestoOggetto.MouseUp, Testo.MouseUp
        If e.Button = MouseButtons.Right Then
            Dim TestoSel As TextControl = sender
            ' This returns Nothing when no field lies at the input position. In that case the
            ' delete item is not offered.
            Dim CampoSelezionato As TextField = TestoSel.TextFields.GetItem()
            ' Mi hanno premuto il tasto destro, costruisco il popMenu per l'oggetto che stò trattando
            MMain.FM.ResettaPopMenu()
            ' Aggiungo il tasto taglia
            AddHandler MMain.FM.AggiungiVocePopMenu(MMain.NT.TR("CUT"), {"TAGLIA", CampoSelezionato, sender}, Nothing, True).ItemClick, AddressOf PremoBottonePOP
            ' Aggiungo il tasto copia 
            AddHandler MMain.FM.AggiungiVocePopMenu(MMain.NT.TR("COPY"), {"COPIA", CampoSelezionato, sender}, Nothing, True).ItemClick, AddressOf PremoBottonePOP
            ' Aggiungo il tasto incolla 
            AddHandler MMain.FM.AggiungiVocePopMenu(MMain.NT.TR("PASTE"), {"INCOLLA", CampoSelezionato, sender}, Nothing, True).ItemClick, AddressOf PremoBottonePOP
            If Not IsNothing(CampoSelezionato) Then
                ' Eventualemente aggiungo "Elimina campo" se è stato selezionato un campo sotto il cursore
                AddHandler MMain.FM.AggiungiVocePopMenu(MMain.NT.TR("DELETEFIELD"), {"ELIMINACAMPO", CampoSelezionato, sender}, Nothing, True).ItemClick, AddressOf PremoBottonePOP
            End If
            If MMain.FM.BottoniMenuPop.Count > 0 Then
                MMain.FM.PM.AddItems(MMain.FM.BottoniMenuPop.ToArray)
                MMain.FM.PM.ShowPopup(Control.MousePosition)
            End If
        End If
    End Sub

    Private Function PreparaBloccoHTML(ByVal Testo As TXTextControl.TextControl) As String
        ' Restituisce il testo HTML relativo a Testo
        Dim Testino As TXTextControl.TextControl = MMain.FM.TFinale

        ' Formatto il testo come sarà visualizzato nella email
        Testino.ResetContents()
        ' The starting size of the array does not matter, because Save hands back the whole
        ' document.
        Dim bytes(0) As Byte
        Testo.Save(bytes, BinaryStreamType.InternalUnicodeFormat)
        Testino.Load(bytes, BinaryStreamType.InternalUnicodeFormat)

        Dim CampiTrasformati As New List(Of Dictionary(Of String, String))
        For i As Integer = 0 To Testino.TextFields.Count - 1
            ' Raccolgo i dati dal TextField
            Dim TF As TextField = Testino.TextFields.Cast(Of Object).ElementAtOrDefault(i)
            ' Inserisco i dati che mi interessano in una dictonary
            Dim CampoTrasformato As New Dictionary(Of String, String)
            CampoTrasformato.Add("gguid", Guid.NewGuid.ToString)
            CampoTrasformato.Add("e", TF.Text)
            ' Quotes in the field's JSON name become &quot; so the JSON can sit inside the
            ' double-quoted href attribute written below. For example {"NC":"x"} becomes
            ' {&quot;NC&quot;:&quot;x&quot;}.
            CampoTrasformato.Add("d", Replace(TF.Name, """", "&quot;"))
            ' Modifico il campo con la GUID, poi provvedo a sostituirlo con il tag, in questo secondo tempo evito che l'aggiunta di nuov tag possa generare disordine
            TF.Text = CampoTrasformato("gguid")
            ' Aggiungo alla lista dei campi trasformati
            CampiTrasformati.Add(CampoTrasformato)
        Next

        ' Ottengo il testo HTML con i Campi trasformati in GUID
        Dim TestoHTML As String = ""
        Testino.Save(TestoHTML, StringStreamType.HTMLFormat)

        ' sotituisco le GUID con XML caratteristico e riconoscibile da poter trattare successivmente 
        For Each Record As Dictionary(Of String, String) In CampiTrasformati
            ' Every occurrence of the GUID is replaced with an empty anchor carrying the field's
            ' JSON. This is the field tag the mobile HTML relies on.
            TestoHTML = Replace(TestoHTML, Record("gguid"), "<a href =""" & Record("d") & """></a>")
        Next

        Return TestoHTML

    End Function

    Private Sub SimpleButton2_Click(sender As Object, e As EventArgs) Handles SimpleButton2.Click
        ' Salvo il documento 

        Me._CEditor.CTabella1.VistaGriglia.CloseEditor()
        Me._CEditor.CTabella1.VistaGriglia.PostEditor()

        Dim Settings As New Dictionary(Of String, Object)
        ' Salvo il testo
        Dim bytes(0) As Byte
        Testo.Save(bytes, BinaryStreamType.InternalUnicodeFormat)
        Settings.Add("body", Convert.ToBase64String(bytes))

        Dim Strings As New Dictionary(Of String, Object)
        Dim Oggetto(0) As Byte
        TestoOggetto.Save(Oggetto, BinaryStreamType.InternalUnicodeFormat)
        Settings.Add("subject", Convert.ToBase64String(Oggetto))

        Dim Mobile As New Dictionary(Of String, Object)
        Mobile.Add("body", PreparaBloccoHTML(Testo))
        Mobile.Add("subject", PreparaBloccoHTML(TestoOggetto))

        Dim SettingsStringa As String = Newtonsoft.Json.JsonConvert.SerializeObject(Settings)
        ' The stored row is marked and both forms are rewritten only when the editor-format JSON
        ' differs. mailmobile therefore always changes together with mailwindows.
        If Me._Riga("mailwindows") <> SettingsStringa Then
            Me._Riga.Item("NN") = True
            Me._Riga.Item("mailwindows") = Newtonsoft.Json.JsonConvert.SerializeObject(Settings)
            Me._Riga.Item("mailmobile") = Newtonsoft.Json.JsonConvert.SerializeObject(Mobile)
        End If

        ' The row is saved even when nothing changed and NN was not set.
        If Not Me._CEditor.SalvaRiga(_Riga, MMain.Errore) Then
            ' Errore nel salvataggio del record, visualizzo e adio
            MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
            Exit Sub
        End If

        ' Tutto O.K., registra modifiche
        MMain.FM.VisualizzaConferma(MMain.NT.TR("CONFIRMSAVETEMPMAIL"))

    End Sub

    Private Sub FEditorMail_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Inizializzo i campi di testo
        Me.TestoOggetto.Text = "Oggetto"
        Me.Testo.Text = "Descrizione"

        ' Carico i dati dal record
        Dim datiWindows As Dictionary(Of String, Object) = Newtonsoft.Json.JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(_Riga("mailwindows"))

        ' Each part is Base64 of the control's internal Unicode format, matching what the save
        ' button writes.
        If datiWindows.ContainsKey("body") Then
            Dim blob() As Byte = Convert.FromBase64String(datiWindows("body").ToString)
            Me.Testo.Load(blob, BinaryStreamType.InternalUnicodeFormat)
        End If

        If datiWindows.ContainsKey("subject") Then
            Dim oggetto() As Byte = Convert.FromBase64String(datiWindows("subject").ToString)
            Me.TestoOggetto.Load(oggetto, BinaryStreamType.InternalUnicodeFormat)
        End If

    End Sub

    Private Sub Testo_GotFocus(sender As Object, e As EventArgs) Handles Testo.GotFocus
        TestoSelezionato = Me.Testo
    End Sub

    Private Sub TestoOggetto_GotFocus(sender As Object, e As EventArgs) Handles TestoOggetto.GotFocus
        TestoSelezionato = Me.TestoOggetto
    End Sub

    Private Sub CSelettoreCampo1_ClickRiga(Selettore As CSelettoreCampo, Riga As DataRow, Oggetto() As Object) Handles CSelettoreCampo1.ClickRiga
        ' Premuto su una riga del selettore campi
        If Not InserisciCampo(Oggetto(2), MMain.Errore) Then
            ' Errore nella funzione, visualizzo e adio
            MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
        End If

    End Sub

End Class
