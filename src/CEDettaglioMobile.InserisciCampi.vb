Partial Friend Class CEDettaglioMobile
    Inherits System.Windows.Forms.UserControl

    'Dichiarazione delle proprietà del dettaglio
    Public Visualizzazione As TipoVisualizzazione = TipoVisualizzazione.Base
    Public GGUIDSchemaMobile As String = "" 'GUID dello schema attuale effettivamente visualizzato
    Public NomeSchemaMobile As String = "" 'Nome dello schema attuale effettivamente visualizzato
    Public NomeTABAttuale As String = "" 'Nome della TAB attualmente visulizzata
    Public Permesso As Integer = 1 'Permesso sui dati
    Private _MODATT As Boolean = False 'Ricevo come parametro per sapere se lo stato dei campi deve essere modificabile o solo visibile
    Private _Tabelle As New Dictionary(Of String, CETabellaMobile) 'Elenco dei components che descrivono le tabelle collegate
    Private _NomeTabella As String = "" 'Dichiarazione del nome della tabella del pannello attuale
    Private _ElencoCampi As New Dictionary(Of String, CCampoMobileDummy) 'Dichiarazione dell'elenco campi della tabella del pannello attuale
    Public TabelleAggiuntive As New Dictionary(Of String, CETabellaMobile) 'Dichiarazione dell'elenco delle tabelle che sono presenti nella pagina TAB del pannello
    Public Sezioni As New List(Of CESezioneMobile) 'Elenco delle istanze degli oggetti CESezioneMobile
    Public SezioniOrdinabili As New List(Of CESezioneMobile) 'Elenco delle sezioni non standard che possono essere spostate

    Public Sub New()

        ' Chiamata richiesta dalla finestra di progettazione.
        InitializeComponent()
        SimpleButton4.Text = MMain.NT.TR("SAVE")
        SimpleButton1.Text = MMain.NT.TR("ACTIONS")
        SimpleButton2.Text = MMain.NT.TR("CLOSE") ' "CHIUDI"
        TABPrincipale.Text = MMain.NT.TR("MAIN")

        'Imposta i parametri di ciascuno schema
        CeSchemaMobile1.IndicePartenza = 1000
        CeSchemaMobile2.IndicePartenza = 2000
        CeSchemaMobile3.IndicePartenza = 3000
        CeSchemaMobile4.IndicePartenza = 4000

        'Imposta le proprietà fisse degli schemi principali
        CeSchemaMobile2.GrigliaVerticale = True
        CeSchemaMobile3.GrigliaVerticale = True
        CeSchemaMobile4.GrigliaVerticale = True
        ' Scrolling is off for sections 2 to 4 because RicalcolaLayout sizes their row to their
        ' AltezzaMassima instead.
        CeSchemaMobile2.Contenitore.VerticalScroll.Visible = False
        CeSchemaMobile3.Contenitore.VerticalScroll.Visible = False
        CeSchemaMobile4.Contenitore.VerticalScroll.Visible = False
        CeSchemaMobile2.Contenitore.AutoScroll = False
        CeSchemaMobile3.Contenitore.AutoScroll = False
        CeSchemaMobile4.Contenitore.AutoScroll = False

    End Sub

    Public Property PaginaTAB As DevExpress.XtraTab.XtraTabPage
        Get
            Return _PaginaTAB
        End Get
        Set(value As DevExpress.XtraTab.XtraTabPage)
            _PaginaTAB = value
        End Set
    End Property

    Public Property TABPrecedente As DevExpress.XtraTab.XtraTabPage
        Get
            Return _TABPrecedente
        End Get
        Set(value As DevExpress.XtraTab.XtraTabPage)
            _TABPrecedente = value
        End Set
    End Property

    Private Sub SimpleButton2_Click(sender As Object, e As EventArgs) Handles SimpleButton2.Click
        ' Only in this mode is the user asked about saving the schema. Annulla keeps the detail
        ' open. No closes without saving. A failed save shows the error and keeps the detail open.
        If MODATT Then
            Dim Scelta As FMessaggio.TipoMessaggio
            Scelta = MMain.NT.CBOX(MMain.NT.TR("SAVESCHEMA"), FMessaggio.TipoPulsanti.SINOAnnulla, FMessaggio.TipoIcona.Domanda, "OK") ' vuoi salvare le modifiche allo schema?
            If Scelta = FMessaggio.TipoMessaggio.Annulla Then Exit Sub
            If Scelta = FMessaggio.TipoMessaggio.Si Then
                If Salva(MMain.Errore) = False Then
                    If Not String.IsNullOrEmpty(MMain.Errore.MessaggioErrore) Then MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                    Exit Sub
                End If
            End If
        End If
        ' A close failure is shown, and the detail may already be partly closed at that point.
        If ChiudiDettaglio(MMain.Errore) = False Then
            MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
            Exit Sub
        End If
    End Sub

    Public Sub InserisciCampi()

        'Inserisce i campi visualizzabili e con focus nel dettaglio, la tabella associata al dettaglio
        'Su qeuesta tabella sono già impostati tutti i parameteri N4P
        'Tabelle collegate sono già inserite
        'Il passaggio di parametri NPar1, NPar2... è lasciato all'evento _INIT

        'Recupera il nome dell'eventuale TAB attualmente aperta

        ContenitoreTAB.SuspendLayout()
        ' Read the selected page's caption before the pages are removed, because the page objects
        ' are rebuilt below and only the caption can be used to select it again.
        NomeTABAttuale = ContenitoreTAB.SelectedTabPage.Text

        'Recupera l'elenco delle TAB aggiuntive
        'Ripulisce le eventuali tabelle collegate impostate a standard da un programmatore
        Dim ListaTab As New List(Of String)(Tabelle.Keys)
        For Each Chiave As String In ListaTab
            ' A linked table is kept where it was only if it sits on the main tab. Any other page
            ' is cleared here, so the loop below builds a fresh one for it.
            If IsNothing(Tabelle(Chiave).PaginaTAB) = False Then
                If Tabelle(Chiave).PaginaTAB.Equals(TABPrincipale) = False Then
                    Tabelle(Chiave).PaginaTAB = Nothing
                End If
            End If
        Next

        '----------------------------------------------------------------------------------
        'PULIZIA PAGINE E SEZIONI
        '----------------------------------------------------------------------------------

        'Cicla le TAB presenti e rimuove tutte quelle che non sono default
        Dim Completato As Boolean = False
        ' Removing a page during For Each breaks the enumerator, so each pass removes one page and
        ' starts over. The loop ends when a full pass finds only TABPrincipale.
        While Completato = False
            Completato = True
            For Each Pagina As DevExpress.XtraTab.XtraTabPage In ContenitoreTAB.TabPages
                If Pagina.Equals(TABPrincipale) = False Then
                    Completato = False
                    ContenitoreTAB.TabPages.Remove(Pagina)
                    Exit For 'Rilancia il ciclo For Each
                End If
            Next
        End While

        'Cicla le sezioni presenti e rimuove tutte quelle che non sono default
        Completato = False
        ' Same restart pattern as for the pages. The four fixed sections are emptied again on
        ' every pass, so they end up empty however many passes run.
        While Completato = False
            Completato = True
            For Each Sezione As CESezioneMobile In Sezioni
                If Sezione.Equals(CeSchemaMobile1) = False And Sezione.Equals(CeSchemaMobile2) = False And Sezione.Equals(CeSchemaMobile3) = False And Sezione.Equals(CeSchemaMobile4) = False Then
                    'Prima di cercare un altro schema da rimuovere si ripulisce da un primo schema
                    Sezioni.Remove(Sezione)
                    SezioniOrdinabili.Remove(Sezione)
                    Completato = False
                    Exit For 'Rilancia il ciclo For Each
                Else
                    'Rimuove tutti i controlli e gli eventuali componenti datasource aggiunti al Panel contenitore
                    'Quando si riordinano i contenitori presenti nello schema non vengono riconosciute le CTextBox presenti
                    'quindi vengono aggiunto valori nel dizionario degli oggetti del contenitore
                    Sezione.PannelloContenitore.Controls.Clear()
                    ' This is a one-slot array, so UBound is 0 and slot 0 stays Nothing. The first
                    ' field appended later goes to index 1.
                    Sezione.ElencoCampiLocali = New CCampoMobileDummy(0) {}

                End If
            Next
        End While

        '----------------------------------------------------------------------------------
        'INSERIMENTO SEZIONI DALL'ELENCO DEI CAMPI
        '----------------------------------------------------------------------------------

        'Crea le TAB relaive alle tabelle collegate
        Dim Indice As Integer = 5000 'Indice partenza per gli schemi aggiuntivi
        Dim ListaCampi As New List(Of CDati.CCampo)
        For Each CampoNC As String In _TabellaDB.ListaCampi
            ListaCampi.Add(_TabellaDB.Campi(CampoNC))
        Next
        ' Fields are sorted by Indice so that new sections, and their tabs, are created in the
        ' order of their first field.
        ListaCampi.Sort(Function(x, y) x.Indice.CompareTo(y.Indice))

        For Each ChiaveTabellaNC As String In ListaTab

            'Verifica se esiste la Pagina TAB associata al componente CETabellaMobile
            'Alcune pagine potrebbero già essere impostate con valori custom da parte di un programmatore
            If IsNothing(Tabelle(ChiaveTabellaNC).PaginaTAB) Then

                'Crea il controllo contenitore
                Dim NuovaTab As New CESezioneTabella
                NuovaTab.Tabella = Tabelle(ChiaveTabellaNC)
                NuovaTab.PaginaTAB = New DevExpress.XtraTab.XtraTabPage
                NuovaTab.PaginaTAB.Text = Tabelle(ChiaveTabellaNC).EtichettaTabella
                NuovaTab.Margin = New Padding(0)
                NuovaTab.Dock = DockStyle.Fill

                'Aggiunge il contenitore alla pagina TAB
                NuovaTab.PaginaTAB.Controls.Add(NuovaTab)

                'Inserisce le sezioni verticali del contenitore
                If Sezioni.Contains(NuovaTab.SchemaSuperiore) = False Then
                    NuovaTab.SchemaSuperiore.IndicePartenza = Indice
                    Indice += 1000
                    NuovaTab.SchemaSuperiore.Pannello = Tabelle(ChiaveTabellaNC).NomeTabella
                    NuovaTab.SchemaSuperiore.Dettaglio = Me
                    NuovaTab.SchemaSuperiore.ElencoCampiTotali = ElencoCampi
                    Sezioni.Add(NuovaTab.SchemaSuperiore)
                End If
                If Sezioni.Contains(NuovaTab.SchemaInferiore) = False Then
                    NuovaTab.SchemaInferiore.IndicePartenza = Indice
                    Indice += 1000
                    NuovaTab.SchemaInferiore.Pannello = Tabelle(ChiaveTabellaNC).NomeTabella
                    NuovaTab.SchemaInferiore.Dettaglio = Me
                    NuovaTab.SchemaInferiore.ElencoCampiTotali = ElencoCampi
                    Sezioni.Add(NuovaTab.SchemaInferiore)
                End If

                'Aggiorna il componente CETabellaMobile
                Tabelle(ChiaveTabellaNC).PaginaTAB = NuovaTab.PaginaTAB
                Tabelle(ChiaveTabellaNC).SezioneTabella = NuovaTab
                Tabelle(ChiaveTabellaNC).Margin = New Padding(0)
                Tabelle(ChiaveTabellaNC).NomeTabella = _Tabelle(ChiaveTabellaNC).NomeTabella

                'Imposta un paio di proprietà standard della grigliacontenuta nel componente CETabellaMobile
                Tabelle(ChiaveTabellaNC).VistaGriglia.OptionsCustomization.AllowFilter = False
                Tabelle(ChiaveTabellaNC).VistaGriglia.OptionsCustomization.AllowSort = False
                ' The key is added if missing and then always overwritten, so the entry points to
                ' the current component.
                If TabelleAggiuntive.ContainsKey(Tabelle(ChiaveTabellaNC).NomeTabella) = False Then TabelleAggiuntive.Add(Tabelle(ChiaveTabellaNC).NomeTabella, Tabelle(ChiaveTabellaNC))
                TabelleAggiuntive(Tabelle(ChiaveTabellaNC).NomeTabella) = Tabelle(ChiaveTabellaNC)

                'Aggiunge l'oggetto componente CETabellaMobile al controllo contenitore
                NuovaTab.TableLayoutPanel1.Controls.Add(Tabelle(ChiaveTabellaNC), 0, 1)
                Tabelle(ChiaveTabellaNC).Dock = DockStyle.Fill

            End If
        Next

        'Crea le sezioni usate per gli altri campi
        'Le sezioni non standard possono essere spostate dall'utente
        For Each CN1 As CDati.CCampo In ListaCampi
            ' Fields with Indice -10 are never placed. Panels -2 and -4 belong to the fixed
            ' sections, so they get no new section here.
            If MMain.NT.NPER(CN1.Visualizzabile, MMain.NT.Sistema) And CN1.Indice <> -10 And CN1.Pannello <> "-2" And CN1.Pannello <> "-4" Then
                Dim NomePannello As String = ""
                NomePannello = CN1.Pannello
                ' Panel "0" is treated as the unnamed panel, and the field definition itself is
                ' changed to "".
                If NomePannello = "0" Then
                    NomePannello = ""
                    CN1.Pannello = ""
                End If
                Dim SezioneTrovata As Boolean = False
                If CN1.Pannello <> "-2" And CN1.Pannello <> "-4" Then
                    ' IndicePannello 1 and above are folded into 0 on the field, so all map to
                    ' the same section.
                    If CN1.IndicePannello >= 1 Then CN1.IndicePannello = 0
                End If
                For Each Sezione As CESezioneMobile In Sezioni
                    If Sezione.Pannello = NomePannello And Sezione.IndicePannello = CN1.IndicePannello Then
                        SezioneTrovata = True
                        Exit For
                    End If
                Next
                If SezioneTrovata = False Then
                    Dim NuovoSchema As New CESezioneMobile

                    'Aggiunge lo schema all'elenco degli schemi che possono essere ordinati dall'utente
                    SezioniOrdinabili.Add(NuovoSchema)

                    NuovoSchema.IndicePartenza = Indice
                    Indice += 1000
                    ' A new section always has IndicePannello 0, whatever the index of the field
                    ' that created it.
                    NuovoSchema.IndicePannello = 0 'Nel caso sonore più pannelli dello stesso nome prende solo il suo IndicePannello = 0
                    NuovoSchema.Pannello = CN1.Pannello
                    NuovoSchema.Dettaglio = Me
                    NuovoSchema.ElencoCampiTotali = ElencoCampi
                    Sezioni.Add(NuovoSchema)

                    NuovoSchema.PaginaTAB = ContenitoreTAB.TabPages.Add
                    ' An unnamed panel is captioned DETAIL for document modules and MAIN
                    ' otherwise. A named panel uses its own name as the caption.
                    If CN1.Pannello = "0" Or CN1.Pannello = "" Then
                        If _TabellaDB.TipoTabella = CDati.TipoModulo.Documento Then
                            NuovoSchema.PaginaTAB.Text = MMain.NT.TR("DETAIL") ' "DETTAGLIO"
                        Else
                            NuovoSchema.PaginaTAB.Text = MMain.NT.TR("MAIN") 'PRINCIPALE
                        End If
                    Else
                        NuovoSchema.PaginaTAB.Text = CN1.Pannello
                    End If
                    NuovoSchema.Dock = DockStyle.Fill
                    NuovoSchema.PaginaTAB.Controls.Add(NuovoSchema)

                End If
            End If
        Next

        '----------------------------------------------------------------------------------
        'INSERIMENTO CAMPI NELLE SEZIONI
        '----------------------------------------------------------------------------------

        Dim ListaCampiNC1 As New List(Of String)(_ElencoCampi.Keys)
        Dim NumeroOrdine As Integer = 0
        'Assegna agli schemi i codici componenti dei campi in base al pannello
        For Each ChiaveNC1Dummy As String In ListaCampiNC1
            Dim CampoNC1DUMMY As CCampoMobileDummy = _ElencoCampi.Item(ChiaveNC1Dummy)
            If CampoNC1DUMMY.Campo.Indice <> -10 Then
                NumeroOrdine += 1
                'PANNELLO NASCOSTO RAPPORTINO
                If CampoNC1DUMMY.Campo.Pannello = "-2" Then
                    ' Append pattern: grow the array by one and store the field in the new last
                    ' slot. After the reset, UBound is 0, so the first field lands at index 1.
                    Dim MisuraVecchia As Integer = UBound(CeSchemaMobile1.ElencoCampiLocali) + 1
                    ReDim Preserve CeSchemaMobile1.ElencoCampiLocali(MisuraVecchia)
                    CeSchemaMobile1.ElencoCampiLocali(MisuraVecchia) = CampoNC1DUMMY
                    CampoNC1DUMMY.Schema = CeSchemaMobile1 'Assegna l'oggeto a cui verrà assegnato il controllo
                    CeSchemaMobile1.PannelloContenitore.Controls.Add(CampoNC1DUMMY)
                    'PANNELLO 1 SCHEMA 1
                ElseIf CampoNC1DUMMY.Campo.Pannello = "-4" Then
                    ' IndicePannello 0, 1 and 2 map to fixed sections 2, 3 and 4. Any other value
                    ' leaves the field out of every section.
                    Select Case CampoNC1DUMMY.Campo.IndicePannello
                        Case 0
                            Dim MisuraVecchia As Integer = UBound(CeSchemaMobile2.ElencoCampiLocali) + 1
                            ReDim Preserve CeSchemaMobile2.ElencoCampiLocali(MisuraVecchia)
                            CeSchemaMobile2.ElencoCampiLocali(MisuraVecchia) = CampoNC1DUMMY
                            CampoNC1DUMMY.Schema = CeSchemaMobile2 'Assegna l'oggeto a cui verrà assegnato il controllo
                            CeSchemaMobile2.PannelloContenitore.Controls.Add(CampoNC1DUMMY)
                        Case 1
                            Dim MisuraVecchia As Integer = UBound(CeSchemaMobile3.ElencoCampiLocali) + 1
                            ReDim Preserve CeSchemaMobile3.ElencoCampiLocali(MisuraVecchia)
                            CeSchemaMobile3.ElencoCampiLocali(MisuraVecchia) = CampoNC1DUMMY
                            CampoNC1DUMMY.Schema = CeSchemaMobile3 'Assegna l'oggeto a cui verrà assegnato il controllo
                            CeSchemaMobile3.PannelloContenitore.Controls.Add(CampoNC1DUMMY)
                        Case 2
                            Dim MisuraVecchia As Integer = UBound(CeSchemaMobile4.ElencoCampiLocali) + 1
                            ReDim Preserve CeSchemaMobile4.ElencoCampiLocali(MisuraVecchia)
                            CeSchemaMobile4.ElencoCampiLocali(MisuraVecchia) = CampoNC1DUMMY
                            CampoNC1DUMMY.Schema = CeSchemaMobile4 'Assegna l'oggeto a cui verrà assegnato il controllo
                            CeSchemaMobile4.PannelloContenitore.Controls.Add(CampoNC1DUMMY)
                    End Select
                Else
                    'PANNELLI ALTERNATIVI
                    For Each SezioneDettaglio As CESezioneMobile In Sezioni
                        If SezioneDettaglio.Pannello = CampoNC1DUMMY.Campo.Pannello And SezioneDettaglio.IndicePannello = CampoNC1DUMMY.Campo.IndicePannello Then
                            Dim MisuraVecchia As Integer = UBound(SezioneDettaglio.ElencoCampiLocali) + 1
                            ReDim Preserve SezioneDettaglio.ElencoCampiLocali(MisuraVecchia)
                            SezioneDettaglio.ElencoCampiLocali(MisuraVecchia) = CampoNC1DUMMY
                            CampoNC1DUMMY.Schema = SezioneDettaglio 'Assegna l'oggeto a cui verrà assegnato il controllo
                            SezioneDettaglio.PannelloContenitore.Controls.Add(CampoNC1DUMMY)
                        End If
                    Next
                End If
            End If
        Next

        'Riallinea gli indici e i campi di ciascuna sezione
        For Each Sezione As CESezioneMobile In Sezioni
            Sezione.RiallineaIndiciCampi()
            Sezione.AllineaCampi()
        Next

        'Inserisce i componenti CETabellaMobile per le tabelle collegate
        For Each CETab As String In ListaTab

            'Allinea le dimensioni dello schema superiore e inferiore
            If IsNothing(Tabelle(CETab).SezioneTabella) = False Then
                ' AltezzaMassima is read after AllineaCampi has run above, so the heights reflect
                ' the fields just placed.
                Tabelle(CETab).SezioneTabella.TableLayoutPanel1.RowStyles(0).Height = Tabelle(CETab).SezioneTabella.SchemaSuperiore.AltezzaMassima
                Tabelle(CETab).SezioneTabella.TableLayoutPanel1.RowStyles(2).Height = Tabelle(CETab).SezioneTabella.SchemaInferiore.AltezzaMassima
            End If

            'Inserisce nell'interfaccia la pagina TAB relativa alla tabella collegata
            If Tabelle(CETab).PaginaTAB.Equals(TABPrincipale) = False Then
                ContenitoreTAB.TabPages.Add(Tabelle(CETab).PaginaTAB)
            End If
        Next

        'Riposiziona l'utente sulla TAB attualmente selezionata
        For Each Pagina As DevExpress.XtraTab.XtraTabPage In ContenitoreTAB.TabPages
            ' Matching is by caption. If two pages share the caption, the first one wins. If none
            ' matches, the selection is left as the control set it.
            If Pagina.Text = NomeTABAttuale Then
                ContenitoreTAB.SelectedTabPage = Pagina
                Exit For
            End If
        Next

        RicalcolaLayout()

        ContenitoreTAB.ResumeLayout()

    End Sub

    Public Sub RicalcolaLayout()
        'Allinea le grandezze dei componenti
        If _TabellaDB.TipoTabella = CDati.TipoModulo.Documento Then
            TableLayoutPanel2.RowStyles(0).Height = CeSchemaMobile1.AltezzaMassima
            Dim Massimo As Integer = CeSchemaMobile2.AltezzaMassima
            If Massimo < CeSchemaMobile3.AltezzaMassima Then
                Massimo = CeSchemaMobile3.AltezzaMassima
            End If
            If Massimo < CeSchemaMobile4.AltezzaMassima Then
                Massimo = CeSchemaMobile4.AltezzaMassima
            End If
            TableLayoutPanel2.RowStyles(2).Height = Massimo
        End If
    End Sub

    Public Function ChiudiDettaglio(ByRef errore As CPocketSell.CErrore) As Boolean

        'Funzione che chiude il dettaglio
        'Individua se il dettaglio si trova all'interno di una TAB aggiuntiva generata dal click su una riga di una tebella
        '- Se si cerca di recuperare il contenitore
        '- Se si attraverso il contenitore chiude il dettaglio
        'Se nessuna TAB aggiuntiva si trova nel form del contenitore principale del modulo e lo chiude

        errore.Reset()

        Try

            '----------------------------------------------------------------------------------
            'CHIUSURA DEL DETTAGLIO
            '----------------------------------------------------------------------------------

            'Verifica se il dettaglio rappresentava il dettaglio di una griglia all'interno di una Pagina TAB aggiuntiva
            If IsNothing(_PaginaTAB) = False Then

                'Rimuove la pagina TAB aggiuntiva
                MMain.FM.ContenitoreTAB.TabPages.Remove(_PaginaTAB)
                _PaginaTAB.Dispose()
                _PaginaTAB = Nothing
            End If

            'Visualizza l'eventuale TAB associata a una tabella collegata
            If IsNothing(_TABPrecedente) = False Then
                ' Returns the user to the tab they came from, for example the linked table whose
                ' row was double-clicked.
                MMain.FM.ContenitoreTAB.SelectedTabPage = _TABPrecedente
            End If

            'Svuota l'istanza della tabella principale in questo modo se si vuole aprire lo stesso dettaglio non legge la stessa istanza
            If MMain.DB.ElencoTabelleDB.ContainsKey(LCase(MMain.NT.Sistema.NomeSistema & "|" & _NomeTabella)) Then
                MMain.DB.ElencoTabelleDB.Remove(LCase(MMain.NT.Sistema.NomeSistema & "|" & _NomeTabella))
            End If

            'Verifica se il dettaglio è aperto all'interno di un contenitore e lo chiude
            If IsNothing(Contenitore) = False Then Contenitore.Close()

        Catch ex As Exception
            ' Any exception returns False with code E181. Steps that already ran, such as removing
            ' the page, are not undone.
            errore.CodiceErrore = "E181"
            errore.MessaggioErrore = ex.Message
            Return False
        End Try

        Return True

    End Function

End Class
