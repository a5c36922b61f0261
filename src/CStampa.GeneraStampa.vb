' Produces a complete report in FM.TFinale from a template. It reads the main row by GUID, runs
' each template query after filling placeholders from that row, an earlier query, constants or the
' GUID itself, and stores the results and field formatters in the class collections that the block
' routines read. Five block bodies are then loaded into pairs of form text controls, one raw and
' one processed, and run through ElaboraBlocco, and the heading is appended with AggiungiBlocco.
' Details go through ElaboraDettagli followed by FissaNumeriPagine, or through
' ElaboraDettagliContinuo for multi-column templates, and a last pass fills the date, time and
' page fields. The CopiaTesto overloads copy content between text controls through the internal
' binary format.
Partial Friend Class CStampa

    ' array usato per tradurre i termini delle liste di checkbox

    ' formattazioni e stringhe sql del report

    ' dimensioni pagina

    ' dimensioni utili

    ' blocchi della stampa

    ' colori

    Function GeneraStampa(Sistema As CSistema, Template As Dictionary(Of String, Object), NomeTabella As String, GGUIDRiferimento As String, ByRef ParametriStampa As Dictionary(Of String, Object), TestStampa As Boolean, ByRef errore As CPocketSell.CErrore, Optional NumeroPagina As Boolean = True) As TXTextControl.TextControl
        ' la function controlla l'oggetto report da estrarre e compila il testo base
        ' all'eventuale nome tabella richiesta viene concatenato il gguid riferimento da ricevere tra parentesi quadre

        ' inizializza
        MMain.FM.Cursor = Cursors.WaitCursor

        ' resetta gli array per le liste
        TerminiTradottiListaCheck.Clear()

        ' inizializza variabili generali
        Dim Testo As TXTextControl.TextControl = MMain.FM.TFinale
        ' An A4 size in millimetres is set first; the template's sizes replace it further down.
        Testo.PageSize.Height = 297
        Testo.PageSize.Width = 210
        Testo.ResetContents()
        ParametriStampa.Clear()

        ' When the template has mcontinuo, its value selects the continuous detail layout and
        ' blanks the page fields at the end.
        Dim MultiColonna As Boolean = False
        ' multicolonna
        If Template.ContainsKey("mcontinuo") Then
            MultiColonna = CBool(Template("mcontinuo"))
        End If

        ' In a test print the table name passed in is ignored and taken from the template.
        If TestStampa Then
            ' dato arriva como anteprimatabella (!!)
            NomeTabella = CStr(Template("tablename"))
        End If

        ' inizializza parametri di funzionamento
        NumeroPagine = 1
        errore.Reset()

        Try

            ' legge colori report
            If Template.ContainsKey("colors") Then ColoreS = MMain.NT.COLORE(CInt(Template("colors")))
            If Template.ContainsKey("color1") Then Colore1 = MMain.NT.COLORE(CInt(Template("color1")))
            If Template.ContainsKey("color2") Then Colore2 = MMain.NT.COLORE(CInt(Template("color2")))

            ' inserisce stringhe sql in ingresso
            ' in StringheSQL(0) metto sempre i valori della riga principale

            ' inizializza collections
            StringheSQL.Clear()
            FormattazioniCampi.Clear()
            TabelleStringheSQL.Clear()


            ' carica tabella valori principale
            Dim TabellaPrincipale As String = ""
            ' Quotes are doubled once here, so every later use of GGUIDRiferimento, including the
            ' query below, is already escaped.
            GGUIDRiferimento = Replace(GGUIDRiferimento, "'", "''")
            ' NomeTabella is joined into the query as given; when no row matches, the bracket
            ' tokens below fall back to the GUID rules.
            Dim TabellaValoriPrincipale As DataTable = Sistema.Tabella("SELECT * FROM " & NomeTabella & " WHERE gguid='" & GGUIDRiferimento & "'")

            ' carica stringhe secondarie
            If 1 = 1 Then

                ' Entries are read in order, and an id already seen is skipped, so only its first
                ' query runs.
                For Each stringa As Newtonsoft.Json.Linq.JObject In Template("stringhesql")

                    ' verifica esistenza tabella sql
                    If Not TabelleStringheSQL.ContainsKey(stringa("id").ToString) Then

                        ' carica tabella sql
                        TabelleStringheSQL.Add(stringa("id").ToString, MMain.DB.CreaCTabellaDB(Sistema, stringa("tablename").ToString))

                        ' carica stringa sql
                        Dim StringaSQL As String = LCase(stringa("stringasql").ToString)

                        ' verifica condizioni
                        Dim Codici As List(Of String) = MMain.NT.EstraiListaCondizioni(StringaSQL)
                        Dim Codice As String = ""
                        Dim Prefisso As String = ""

                        For Each Condizione As String In Codici

                            ' preleva prefisso
                            Prefisso = Mid(Condizione, 1, 1)
                            If Prefisso = "$" Then
                                ' "$" tokens keep everything after the prefix, and bracketed
                                ' tokens drop both delimiters.
                                Codice = Mid(Condizione, 2, Len(Condizione) - 1)
                            Else
                                Codice = Mid(Condizione, 2, Len(Condizione) - 2)
                            End If

                            ' Square-bracket tokens come from the main row or from the GUID. For a
                            ' query on a different table with a non-empty GUID, a found main row
                            ' supplies the column value with its quotes doubled; with no row, only
                            ' [gguid] and [gguidp] are accepted.
                            If Prefisso = "[" Then
                                ' parametro da gguid o da campo tabella
                                If stringa("tablename").ToString <> Template("tablename") Then
                                    ' la condizione va verificata in maniera indipendente con i id gguid descritti nella stringa
                                    ' querye nia stregua sdi stringhe indipendenti
                                    If Not GGUIDRiferimento = "" Then
                                        ' va cercato un gguid relativo
                                        If TabellaValoriPrincipale.Rows.Count > 0 Then
                                            ' prende il valore come campo della tabella principale
                                            If TabellaValoriPrincipale.Columns.Contains(Codice) Then
                                                ' A column missing from the main row leaves the
                                                ' token in place, and the check after the loop then
                                                ' rejects the query.
                                                StringaSQL = Replace(StringaSQL, Condizione, Replace(CStr(TabellaValoriPrincipale.Rows(0)(Codice)), "'", "''"))
                                            End If
                                        Else
                                            ' verifica parametro gguid riferimento per tabelle non gguid (eveceduto singolare)
                                            If Condizione = "[gguid]" Then
                                                ' The GUID was escaped at the top, so it goes in
                                                ' without further quoting.
                                                StringaSQL = Replace(StringaSQL, Condizione, GGUIDRiferimento)
                                                'da usare solo per eccezeco
                                            ElseIf Condizione = "[gguidp]" Then
                                                StringaSQL = Replace(StringaSQL, Condizione, GGUIDRiferimento)
                                            Else
                                                ' Any other square-bracket token without a main row
                                                ' ends the report with a translated empty message.
                                                errore.MessaggioErrore = MMain.NT.TR("")
                                                Return Nothing
                                            End If
                                        End If
                                    Else
                                        ' With an empty GUID the value is read from the template's
                                        ' table where gguid is empty. A found row supplies it;
                                        ' otherwise the GUID tokens become "X" and other tokens
                                        ' stay behind for the final check.
                                        Dim TabellaParametro As DataTable = Sistema.Tabella("SELECT " & Codice & " FROM " & Template("tablename") & " WHERE gguid='" & GGUIDRiferimento & "'")
                                        If TabellaParametro.Rows.Count > 0 Then
                                            StringaSQL = Replace(StringaSQL, Condizione, Replace(CStr(TabellaParametro.Rows(0)(Codice)), "'", "''"))
                                        Else
                                            If Condizione = "[gguid]" Then
                                                StringaSQL = Replace(StringaSQL, Condizione, "X")
                                            ElseIf Condizione = "[gguidp]" Then
                                                StringaSQL = Replace(StringaSQL, Condizione, "X")
                                            End If
                                        End If
                                        TabellaParametro.Dispose()
                                        TabellaParametro = Nothing
                                    End If
                                Else
                                    ' prende il valore come campo della tabella principale
                                    If TabellaValoriPrincipale.Rows.Count > 0 Then
                                        ' For the template's own table the value comes from the
                                        ' main row, and a missing column again leaves the token
                                        ' for the final check.
                                        If TabellaValoriPrincipale.Columns.Contains(Codice) Then
                                            StringaSQL = Replace(StringaSQL, Condizione, Replace(CStr(TabellaValoriPrincipale.Rows(0)(Codice)), "'", "''"))
                                        End If
                                    Else
                                        ' verifica parametro gguid riferimento per tabelle non gguid (es. lingue)
                                        If GGUIDRiferimento = "" Then GGUIDRiferimento = "X"
                                        ' With no main row, an empty GUID becomes "X" for the rest
                                        ' of the call, so GUID tokens never go in empty.
                                        If Condizione = "[gguid]" Then
                                            StringaSQL = Replace(StringaSQL, Condizione, GGUIDRiferimento)
                                        ElseIf Condizione = "[gguidp]" Then
                                            StringaSQL = Replace(StringaSQL, Condizione, GGUIDRiferimento)
                                        Else
                                            errore.MessaggioErrore = MMain.NT.TR("")
                                            Return Nothing
                                        End If
                                    End If
                                End If
                            ElseIf Prefisso = "{" Then
                                ' Brace tokens read row 0 of the first table loaded, turned into
                                ' text by DB.ConvertiValoreRigaInStringa with quotes doubled, so
                                ' the first query cannot use them.
                                If TabellaPrincipale <> "" AndAlso StringheSQL(TabellaPrincipale).Rows.Count > 0 Then
                                    ' parametro da stringa precedente
                                    StringaSQL = Replace(StringaSQL, Condizione, Replace(MMain.DB.ConvertiValoreRigaInStringa(Sistema, StringheSQL(TabellaPrincipale).Columns(Codice), StringheSQL(TabellaPrincipale).Rows(0)(Codice), True), "'", "''"))
                                Else
                                    errore.MessaggioErrore = MMain.NT.TR("")
                                    Return Nothing
                                End If
                            ElseIf Prefisso = "$" Then
                                ' parametro da costante
                                If MMain.DB.Costanti.ContainsKey(Condizione) Then
                                    StringaSQL = Replace(StringaSQL, Condizione, CStr(MMain.DB.Costanti(Condizione)))
                                Else
                                    StringaSQL = Replace(StringaSQL, Condizione, MMain.NT.CPARAMETRO(Condizione))
                                End If
                            End If
                        Next

                        ' verifica correttezza scrittura qurye


                        If InStr(StringaSQL, "[") > 0 Or InStr(StringaSQL, "]") > 0 Or InStr(StringaSQL, "{") > 0 Or InStr(StringaSQL, "}") > 0 Or InStr(StringaSQL, "$") > 0 Then
                            ' Any bracket, brace or dollar character left over rejects the report,
                            ' even one written in the query itself.
                            errore.MessaggioErrore = MMain.NT.TR("")
                            MMain.FM.Cursor = Cursors.Default
                            Return Nothing
                        End If

                        ' inserisce stringa attuale
                        Dim DT As New DataTable

                        ' With copy set to 1 the query reads from NT.CNPRINTER. A failing fill
                        ' returns at once with E159BIS and the query text appended; after a
                        ' successful fill, the table kept is the one TabellaStampa returns for the
                        ' same query.
                        If stringa("copy").ToObject(Of Integer) = 1 Then
                            Dim cmd000 As New OleDb.OleDbCommand
                            cmd000 = New OleDb.OleDbCommand(StringaSQL, MMain.NT.CNPRINTER)

                            cmd000.CommandType = CommandType.Text
                            Dim da000 As New OleDb.OleDbDataAdapter(cmd000)
                            da000.MissingSchemaAction = MissingSchemaAction.AddWithKey
                            Try
                                da000.Fill(DT)
                            Catch ex As Exception
                                errore.CodiceErrore = "E159BIS"
                                errore.MessaggioErrore = ex.Message & " (" & StringaSQL & ")"
                                MMain.FM.Cursor = Cursors.Default
                                Return Nothing
                            End Try
                            DT = TabellaStampa(StringaSQL)
                        Else
                            ' All other queries go through Sistema.Tabella.
                            DT = Sistema.Tabella(StringaSQL)
                        End If

                        StringheSQL.Add(stringa("id").ToString, DT)

                        ' memorizza la tabella principale del report (quella che non era uguale alla tabella del report e che avento tutto vuoto avanti a s‚
                        If TabellaPrincipale = "" Then
                            TabellaPrincipale = stringa("id").ToString
                        End If

                        ' carica formatters
                        If stringa.TryGetValue("formatter", Nothing) Then
                            For Each formatter As Newtonsoft.Json.Linq.JObject In stringa("formatter")
                                Dim nuovoformatter As New FormattazioneCampo
                                nuovoformatter.CampoControllo = MMain.NT.NPAR(formatter("col1").ToString)
                                nuovoformatter.Campo = MMain.NT.NPAR(formatter("col2").ToString)
                                nuovoformatter.Regola = CInt(formatter("reg"))
                                nuovoformatter.Valore1 = formatter("val1").ToString
                                nuovoformatter.Valore2 = formatter("val2").ToString
                                nuovoformatter.Stile = CInt(formatter("style"))
                                nuovoformatter.Colore = MMain.NT.COLORE(CInt(formatter("color")))
                                nuovoformatter.Dimensione = CInt(formatter("dim"))
                                ' The key is the query id, a dash and the target field, so a
                                ' second formatter for the same field is dropped.
                                If Not FormattazioniCampi.ContainsKey(stringa("id").ToString & "-" & nuovoformatter.Campo) Then
                                    FormattazioniCampi.Add(stringa("id").ToString & "-" & nuovoformatter.Campo, nuovoformatter)
                                End If
                            Next
                        End If

                    End If

                Next

            End If


            ' carica dati globali
            Dim NomePrinc As String = Template("titolo").ToString

            ' ricava nome
            Dim Codici1 As List(Of String) = MMain.NT.EstraiListaCondizioni(NomePrinc)
            For Each Codice6 As String In Codici1
                ' Title tokens are filled from row 0 of TabellaPrincipale; an empty table makes
                ' this throw and end with E159.
                NomePrinc = Replace(NomePrinc, Codice6, CStr(StringheSQL(TabellaPrincipale).Rows(0)(MMain.NT.NPAR(Codice6))))
            Next
            ParametriStampa.Add("TITOLO", NomePrinc)

            ' inserento dei blocchi
            ' inizializza blocchi
            BloccoInizioReport = New CStampa.CBLoccoStampa
            BloccoInizioPagina = New CStampa.CBLoccoStampa
            BloccoDettaglio = New CStampa.CBLoccoStampa
            BloccoFinePagina = New CStampa.CBLoccoStampa()
            BloccoFineReport = New CStampa.CBLoccoStampa()

            ' carica blocchi nel textcontrol per la loro elaborazione
            MMain.FM.TInizioReport.UseWaitCursor = False
            MMain.FM.TInizioReportC.UseWaitCursor = False
            MMain.FM.TInizioPagina.UseWaitCursor = False
            MMain.FM.TInizioPaginaC.UseWaitCursor = False
            MMain.FM.TDettaglio.UseWaitCursor = False
            MMain.FM.TDettaglioC.UseWaitCursor = False
            MMain.FM.TFinePagina.UseWaitCursor = False
            MMain.FM.TFinePaginaC.UseWaitCursor = False
            MMain.FM.TFineReport.UseWaitCursor = False
            MMain.FM.TFineReportC.UseWaitCursor = False

            BloccoInizioReport.TestoBase = MMain.FM.TInizioReport
            BloccoInizioPagina.TestoBase = MMain.FM.TInizioPagina
            BloccoDettaglio.TestoBase = MMain.FM.TDettaglio
            BloccoFinePagina.TestoBase = MMain.FM.TFinePagina
            BloccoFineReport.TestoBase = MMain.FM.TFineReport

            BloccoInizioReport.TestoElaborato = MMain.FM.TInizioReportC
            BloccoInizioPagina.TestoElaborato = MMain.FM.TInizioPaginaC
            BloccoDettaglio.TestoElaborato = MMain.FM.TDettaglioC
            BloccoFinePagina.TestoElaborato = MMain.FM.TFinePaginaC
            BloccoFineReport.TestoElaborato = MMain.FM.TFineReportC

            Dim i As Integer = 0
            ' Block bodies are positional: the first five entries fill start of report, start of
            ' page, detail, end of page and end of report. i advances only after a successful
            ' load, so after a failed load the next body takes the failed slot, and entries past
            ' the fifth are not loaded.
            For Each Blocco As Newtonsoft.Json.Linq.JObject In Template("blocchi")
                ' A body that is not valid Base64 throws outside the inner Try and ends the report
                ' with E159.
                Dim bytes() As Byte = Convert.FromBase64String(Blocco("corpo").ToString)
                Try
                    Select Case i
                        Case 0
                            BloccoInizioReport.TestoBase.Load(bytes, TXTextControl.BinaryStreamType.InternalUnicodeFormat)
                        Case 1
                            BloccoInizioPagina.TestoBase.Load(bytes, TXTextControl.BinaryStreamType.InternalUnicodeFormat)
                        Case 2
                            BloccoDettaglio.TestoBase.Load(bytes, TXTextControl.BinaryStreamType.InternalUnicodeFormat)
                        Case 3
                            BloccoFinePagina.TestoBase.Load(bytes, TXTextControl.BinaryStreamType.InternalUnicodeFormat)
                        Case 4
                            BloccoFineReport.TestoBase.Load(bytes, TXTextControl.BinaryStreamType.InternalUnicodeFormat)
                    End Select

                    i += 1
                Catch ex As Exception
                    MMain.FM.VisualizzaErrore(ex.Message)
                End Try
            Next

            ' effettua elaborazione
            If Not ElaboraBlocco(BloccoInizioReport, errore) Then
                MMain.FM.Cursor = Cursors.Default
                Return Nothing
            End If

            If Not ElaboraBlocco(BloccoInizioPagina, errore) Then
                MMain.FM.Cursor = Cursors.Default
                Return Nothing
            End If

            If Not ElaboraBlocco(BloccoFinePagina, errore) Then
                MMain.FM.Cursor = Cursors.Default
                Return Nothing
            End If

            If Not ElaboraBlocco(BloccoFineReport, errore) Then
                MMain.FM.Cursor = Cursors.Default
                Return Nothing
            End If

            ' offset blocchi fine perchè sembrano troppo corti rispetto a tutti gli altri
            BloccoFineReport.Altezza = BloccoFineReport.Altezza + 144 + 10
            BloccoFinePagina.Altezza = BloccoFinePagina.Altezza + 144 + 10

            ' carica dimensioni del foglio
            AltezzaPagina = Template("altezzapagina")
            LarghezzaPagina = Template("larghezzapagina")
            MargineSuperiore = Template("marginesuperiore")
            MargineInferiore = Template("margineinferiore")
            MargineDestro = Template("marginedestro")
            MargineSinistro = Template("marginesinistro")
            InOrizzontale = Template("inorizzontale")

            ' inizializza report finale
            Testo.UseWaitCursor = False
            Testo.PageMargins.Top = MargineSuperiore
            Testo.PageMargins.Left = MargineSinistro
            Testo.PageMargins.Right = MargineDestro
            Testo.PageMargins.Bottom = MargineInferiore
            Testo.PageSize.Height = AltezzaPagina
            Testo.PageSize.Width = LarghezzaPagina

            ' imposta l'horizzontalità a true ma tarattando le altezze per imgostare l'orizzontalità
            BloccoInizioReport.TestoBase.Landscape = InOrizzontale
            BloccoInizioPagina.TestoBase.Landscape = InOrizzontale
            BloccoDettaglio.TestoBase.Landscape = InOrizzontale
            BloccoFinePagina.TestoBase.Landscape = InOrizzontale
            BloccoFineReport.TestoBase.Landscape = InOrizzontale
            Testo.Landscape = InOrizzontale

            ' assegna H da usare per i dettagli
            If Not InOrizzontale Then
                HPagina = CLng(Testo.PageSize.Height * 56.6925562674)
                HReale = CLng((Testo.PageSize.Height - Testo.PageMargins.Bottom - Testo.PageMargins.Top) * 56.6925562674)
            Else
                HPagina = CLng(Testo.PageSize.Width * 56.6925562674)
                HReale = CLng((Testo.PageSize.Width - Testo.PageMargins.Bottom - Testo.PageMargins.Top) * 56.6925562674)
            End If

            ' HAttuale starts at 0 before the heading is added.
            HAttuale = 0

            ' inserisce intestazione iniziale
            NumeroPagine = 1
            ' When the heading cannot be added, its processed text is saved as a Word file in the
            ' program folder before returning.
            If Not AggiungiBlocco(Testo, BloccoInizioReport.TestoElaborato, BloccoInizioReport.Altezza, errore) Then
                BloccoInizioReport.TestoElaborato.Save(MMain.NT.PercorsoProgramma & "blocconizioreport.doc", TXTextControl.StreamType.MSWord)
                MMain.FM.Cursor = Cursors.Default
                Return Nothing
            End If


            ' senza multicolonna chiude la partre per il numero di pagina (viene messo dopo quando il numero totale è finito)
            If Not MultiColonna Then

                ' inserisce dettagli e piè di pagina (fino alla fine)
                If Not ElaboraDettagli(BloccoDettaglio, Testo, errore) Then
                    MMain.FM.Cursor = Cursors.Default
                    Return Nothing
                End If
                FissaNumeriPagine(Testo)

            Else
                If Not ElaboraDettagliContinuo(BloccoDettaglio, Testo, errore) Then
                    MMain.FM.Cursor = Cursors.Default
                    Return Nothing
                End If

            End If

            ' rimuove i campi comuni dall'elenco per permettere la ricerca dei campi non ricoscuti (stlye {campo})
            ' rimuove anche i dati comuni supportati
            Dim riprova As Boolean = True
            While riprova
                riprova = False
                For i = 0 To Testo.TextFields.Count - 1
                    Dim Campo As TXTextControl.TextField = CType(Testo.TextFields(i), TXTextControl.TextField)
                    ' Only fields whose name starts with "<" are handled; all others stay as
                    ' fields.
                    If Mid(Campo.Name, 1, 1) = "<" Then

                        'controllo data
                        If Campo.Name = "<D>" Then
                            Campo.Text = FormatDateTime(Now, DateFormat.ShortDate)
                            ' Remove with True drops the field but keeps the text just set in the
                            ' document.
                            Testo.TextFields.Remove(Campo, True)
                            riprova = True
                            Exit For

                        ElseIf Campo.Name = "<DH>" Then
                            Campo.Text = Now.ToString
                            Testo.TextFields.Remove(Campo, True)
                            riprova = True
                            Exit For

                        ElseIf Campo.Name = "<H>" Then
                            Campo.Text = FormatDateTime(Now, DateFormat.ShortTime)
                            Testo.TextFields.Remove(Campo, True)
                            riprova = True
                            Exit For

                        End If

                        ' When NumeroPagina is False, the page-number fields are left untouched.
                        If NumeroPagina Then

                            ' controllo numero pagina
                            If Campo.Name = "<P>" Then
                                If Not MultiColonna Then
                                    ' <P> takes the value NumeroPagine holds at this point; in
                                    ' multi-column mode it is blanked.
                                    Campo.Text = NumeroPagine.ToString
                                Else
                                    Campo.Text = ""
                                End If
                                Testo.TextFields.Remove(Campo, True)
                                riprova = True
                                Exit For
                            End If

                            ' controllo totale pagine
                            If Mid(Campo.Name, 1, 2) = "<p" Then
                                If Not MultiColonna Then
                                    ' A field named "<p" followed by digits shows that number:
                                    ' "<p12>" gives Val("12>") = 12, and Str adds a leading space,
                                    ' giving " 12".
                                    Campo.Text = Str(Val(Mid(Campo.Name, 3)))
                                Else
                                    Campo.Text = ""
                                End If
                                Testo.TextFields.Remove(Campo, True)
                                riprova = True
                                Exit For
                            End If

                        End If

                    End If
                Next
            End While

        Catch ex As Exception
            ' Any other exception ends the report with code E159 and its message.
            errore.CodiceErrore = "E159"
            errore.MessaggioErrore = ex.Message
            MMain.FM.Cursor = Cursors.Default
            Return Nothing
        End Try

        ' ritorna report
        MMain.FM.Cursor = Cursors.Default
        Return Testo

    End Function

    ''' <summary>
    ''' Sets the destination's top and bottom margins to zero, then loads the source's content
    ''' through a byte buffer that Save resizes.
    ''' </summary>
    Private Sub CopiaTesto(TestoPartenza As TXTextControl.TextControl, ByRef TestoArrivo As TXTextControl.TextControl)

        ' copia un testo base nell'altro

        ' imposto margini inferiore e superiore a 0
        TestoArrivo.PageMargins.Bottom = 0
        TestoArrivo.PageMargins.Top = 0

        ' copia testo
        Dim VByte(0) As Byte
        TestoPartenza.Save(VByte, TXTextControl.BinaryStreamType.InternalUnicodeFormat)
        TestoArrivo.Load(VByte, TXTextControl.BinaryStreamType.InternalUnicodeFormat)

    End Sub

    ''' <summary>
    ''' Resets the single shared FM.TestoCopia, copies the text into it and returns that control, so
    ''' each call overwrites the previous copy and all callers get the same instance.
    ''' </summary>
    Private Function CopiaTesto(Testo As TXTextControl.TextControl) As TXTextControl.TextControl

        ' copia testo
        Dim VByte(0) As Byte
        Testo.Save(VByte, TXTextControl.BinaryStreamType.InternalUnicodeFormat)
        MMain.FM.TestoCopia.ResetContents()
        MMain.FM.TestoCopia.Load(VByte, TXTextControl.BinaryStreamType.InternalUnicodeFormat)
        Return MMain.FM.TestoCopia

    End Function

End Class
