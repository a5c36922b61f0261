Partial Friend Class CDati


    ''' <summary>
    ''' Crea un oggetto contenente le informazioni relative ad una tabella del database
    ''' </summary>
    ''' <param name="Sistema"></param>
    ''' <param name="NomeTabella"></param>
    Public Function CreaCTabellaDB(ByVal Sistema As CSistema, ByVal NomeTabella As String) As CTabellaDB

        Try
            'Verifica se il CTabellaDB della tabella richiesta è già stato generato
            If ElencoTabelleDB.ContainsKey(LCase(Sistema.NomeSistema & "|" & NomeTabella)) Then
                Return ElencoTabelleDB(LCase(Sistema.NomeSistema & "|" & NomeTabella))
            End If

            Dim RigaTabella As DataRow = Nothing

            Dim tabTemp As datatable = Nothing

            Dim r As DataRow()
            ' The in-memory TabellaTabelle is searched first. so_tables is queried only when it
            ' has no matching row, and that query also requires eli=0.
            r = TabellaTabelle.Select("tablename='" & Replace(NomeTabella, "'", "''") & "'")

            If r.Count > 0 Then
                RigaTabella = r(0)
            Else
                tabTemp = Sistema.Tabella("SELECT * FROM so_tables WHERE eli=0 AND tablename='" & Replace(NomeTabella, "'", "''") & "'")

                If tabTemp.Rows.Count > 0 Then
                    RigaTabella = tabTemp.Rows(0)
                End If
            End If


            ' A deleted in-memory row returns Nothing and is not cached, so a later call checks
            ' again.
            If Not IsNothing(RigaTabella) Then

                With RigaTabella
                    'Se la tabella è già stata cancellata non possiamo ottenere le proprietà della tabella
                    If .RowState = DataRowState.Deleted Then Return Nothing

                    Dim CTabella As New CTabellaDB

                    CTabella.NomeTabella = NomeTabella

                    'Imposto i parametri della tabella
                    CTabella.Parametri = Newtonsoft.Json.JsonConvert.DeserializeObject(Of Generic.Dictionary(Of String, Object))(.Item("param"))

                    If IsNothing(CTabella.Parametri) Then
                        CTabella.Parametri = New Generic.Dictionary(Of String, Object)
                        CTabella.Parametri.Add("TTYPE", 0)
                    ElseIf Not CTabella.Parametri.ContainsKey("TTYPE") Then
                        CTabella.Parametri.Add("TTYPE", 0)
                    End If

                    Dim TabellaCampi As DataTable

                    '********************************************************
                    '******** Imposto i trigger della TABELLA ***************
                    '********************************************************
                    CTabella.TriggerLettura = New  List(Of  Newtonsoft.Json.Linq.JObject)

                    If CTabella.Parametri.ContainsKey("trigger") Then
                        ' Parametri is deserialized as a plain dictionary, so "trigger" holds a
                        ' JSON array here. Each element must be a JSON object; any other element
                        ' throws, the outer Catch returns Nothing and the table is not cached.
                        For Each Trigger As  Newtonsoft.Json.Linq.JObject In CTabella.Parametri("trigger")
                            CTabella.TriggerLettura.Add(Trigger)
                        Next
                    End If

                    CTabella.TriggerScrittura = New  List(Of  Newtonsoft.Json.Linq.JObject)

                    If CTabella.Parametri.ContainsKey("triggerw") Then
                        For Each Trigger As  Newtonsoft.Json.Linq.JObject In CTabella.Parametri("triggerw")
                            CTabella.TriggerScrittura.Add(Trigger)
                        Next
                    End If

                    If CTabella.Parametri.ContainsKey("rdev") Then
                        CTabella.RecordDerivativi = NT.CONVBO(CInt(CTabella.Parametri("rdev")))
                    Else
                        CTabella.RecordDerivativi = False
                    End If

                    CTabella.TipoTabella = CTabella.Parametri("TTYPE")

                    CTabella.StringaEspressioni = .Item("expressions")
                    ' Expressions are deserialized as a list, and an empty JSON object cannot
                    ' become a list, so "{}" is treated as an empty array.
                    If CTabella.StringaEspressioni = "{}" Then CTabella.StringaEspressioni = "[]"

                    'Carica l'elenco delle espressioni della tabella
                    CTabella.Espressioni = Newtonsoft.Json.JsonConvert.DeserializeObject(Of List(Of  Newtonsoft.Json.Linq.JObject))(CTabella.StringaEspressioni)

                    If IsNothing(CTabella.Espressioni) Then
                        CTabella.Espressioni = New List(Of  Newtonsoft.Json.Linq.JObject)
                    End If

                    CTabella.NomeTabella = LCase(.Item("tablename"))

                    CTabella.EtichettaTabella = .Item("tablelabel")
                    CTabella.EtichettaNuovo = .Item("newlabel")

                    CTabella.Editabile = .Item("editable")
                    CTabella.Visualizzabile = .Item("displayable")
                    CTabella.Eliminabile = .Item("eliminable")

                    CTabella.Scaricabile_SEL = .Item("syncsel")
                    CTabella.Scaricabile_SI = .Item("syncyes")

                    'Impostazione GRUPPO LIMITE
                    CTabella.GruppoLimite = .Item("lgroup")

                    'Imposto il campo di lista colori riga
                    If CTabella.Parametri.ContainsKey("listrowcolor") Then CTabella.CampoListaColoriRiga = NT.NPAR(CTabella.Parametri("listrowcolor"))

                    'Imposto il layout di default della lista
                    CTabella.CampiEtichetta = New List(Of String)
                    If CTabella.Parametri.ContainsKey("list_layout") Then
                        Dim etichetta As String = ""
                        Dim list_layout As Newtonsoft.Json.Linq.JObject = CType(CTabella.Parametri("list_layout"), Newtonsoft.Json.Linq.JObject)
                        If list_layout.TryGetValue("title", Nothing) Then
                            etichetta = NT.TRD(list_layout.Item("title").ToString)
                        End If
                        CTabella.CampiEtichetta = NT.EstraiListaCondizioni(etichetta)
                    End If

                    ' Every read from RigaTabella is done above, so the temporary table from
                    ' so_tables can be released here.
                    If Not IsNothing(tabTemp) Then
                        tabTemp.Dispose()
                        tabTemp = Nothing
                    End If
                    CTabella.ListaCampi = New List(Of String)

                    ' Fields come ordered by ind, so ListaCampi keeps that order.
                    TabellaCampi = Sistema.Tabella("SELECT * FROM so_fields WHERE tablename='" & Replace(NomeTabella, "'", "''") & "' AND eli=0 ORDER by ind")

                    For Each c As DataRow In TabellaCampi.Rows

                        Dim c2 As CCampo = Nothing
                        Try
                            c2 = Me.CreaCCampo(c)
                            If c2.NomeCampo = "" Then
                                'Errore nella generazione del campo
                            End If

                        Catch EX As Exception
                        End Try
                        If IsNothing(c2) Then Continue For

                        If Not CTabella.Campi.ContainsKey(c("fieldname")) AndAlso c2.Parametri.ContainsKey("def") AndAlso c2.Parametri("def").ToString <> "" Then
                            'Campo con valore di DEFAULT
                            Select Case c2.TipoCampo
                                Case TipoCampo.Data
                                    'Se il valore di default del campo DATA è una costante di sistema, esamino il valore della costante
                                    If MMain.DB.Costanti.ContainsKey(c2.Parametri("def")) Then
                                        If Val(MMain.DB.Costanti(c2.Parametri("def"))) = 1 Then
                                            CTabella.ValoriDefault.Add(c2.NomeCampo, "**NOW**")
                                        End If
                                    Else
                                        If c2.Parametri("def") = 1 Then
                                            CTabella.ValoriDefault.Add(c2.NomeCampo, "**NOW**")
                                        End If
                                    End If

                                Case TipoCampo.NumeroIntero, TipoCampo.NumeroVirgola, TipoCampo.Check, TipoCampo.Percentuale, TipoCampo.Valuta, TipoCampo.NumeroInteroBIG
                                    'Se il valore di default del campo è una costante di sistema, esamino il valore della costante
                                    If MMain.DB.Costanti.ContainsKey(c2.Parametri("def")) Then
                                        ' Val only reads a dot as the decimal separator. "3,5"
                                        ' becomes "3.5" and gives 3.5; without the Replace Val
                                        ' would stop at the comma and return 3.
                                        CTabella.ValoriDefault.Add(c2.NomeCampo, Val(Replace(MMain.DB.Costanti(c2.Parametri("def")).ToString, ",", ".")))
                                    Else
                                        CTabella.ValoriDefault.Add(c2.NomeCampo, Val(Replace(c2.Parametri("def").ToString, ",", ".")))
                                    End If

                                Case TipoCampo.ElencoUtenti, TipoCampo.ElencoStati, TipoCampo.Elenco, TipoCampo.ElencoCheck
                                    'Se il valore di default del campo ELENCO è una costante di sistema, esamino il valore della costante
                                    If MMain.DB.Costanti.ContainsKey(c2.Parametri("def")) Then
                                        CTabella.ValoriDefault.Add(c2.NomeCampo, MMain.DB.Costanti(c2.Parametri("def")))
                                    Else
                                        CTabella.ValoriDefault.Add(c2.NomeCampo, c2.Parametri("def"))
                                    End If

                                Case TipoCampo.Testo, TipoCampo.Link, TipoCampo.Email, TipoCampo.Nota, TipoCampo.Html, TipoCampo.Telefono
                                    If MMain.DB.Costanti.ContainsKey(c2.Parametri("def")) Then
                                        CTabella.ValoriDefault.Add(c2.NomeCampo, MMain.DB.Costanti(c2.Parametri("def")))
                                    Else
                                        CTabella.ValoriDefault.Add(c2.NomeCampo, c2.Parametri("def"))
                                    End If
                            End Select
                        End If

                        ' When two rows share a fieldname, the first one is kept in both Campi and
                        ' ListaCampi.
                        If Not CTabella.Campi.ContainsKey(c("fieldname")) Then
                            CTabella.Campi.Add(c("fieldname"), c2)
                        End If

                        If Not CTabella.ListaCampi.Contains(c("fieldname")) Then
                            CTabella.ListaCampi.Add(c("fieldname"))
                        End If
                    Next

                    TabellaCampi.Dispose()
                    TabellaCampi = Nothing
                    ' The table is cached only after every field has been read. An exception
                    ' anywhere above leaves no cache entry, and the next call tries again from
                    ' scratch.
                    ElencoTabelleDB.Add(LCase(Sistema.NomeSistema & "|" & NomeTabella), CTabella)

                    Return CTabella
                End With
            Else
                'La tabella non esiste nella TABELLA SO_TABLES quindi possiamo essere certi
                'che questa tabella non esiste (caso possibile solo in fase di migrazione automatica db)
                Return Nothing
            End If
        Catch ex As Exception
            ' The message is only captured. The function then returns Nothing, the same result as
            ' a table that does not exist.
            Dim a As String = ex.Message
        End Try
        Return Nothing
    End Function

    Public Function CreaCNotifica(ByVal Riga As DataRow, ByRef errore As CPocketSell.CErrore) As CNotifica
        ' The error is cleared first, so a successful call leaves it empty. Any failure sets code
        ' E251 and returns Nothing.
        errore.Reset()
        Try
            Dim Messaggio As New CNotifica

            Messaggio.GGUID = Riga("gguid")
            Messaggio.GGUIDPadre = Riga("gguidp")
            Messaggio.TabellaPadre = Riga("tap")
            Messaggio.Uta = Riga("uta")
            Messaggio.UtaProprietario = Riga("dsc")
            Messaggio.Titolo = Riga("notificationtitle")
            Messaggio.Descrizione = Riga("notificationdescription")
            Messaggio.TemplateTitolo = Riga("ttitle")
            Messaggio.TemplateDescrizione = Riga("tdescription")
            Messaggio.Tipo = Riga("notificationtype")

            ' A null date becomes Date.MinValue. The other columns are assigned directly, so a
            ' null in any of them ends in the E251 branch.
            If Not IsDBNull(Riga("date")) Then
                Messaggio.Data = Riga("date")
            Else
                Messaggio.Data = Date.MinValue
            End If

            Messaggio.DataNotifica = Riga("noticedate")
            Messaggio.CampoData = Riga("fielddate")
            Messaggio.Letto = Riga("read")
            Messaggio.Ripetizione = Riga("repeat")
            Messaggio.TempoPromemoria = Riga("remindertype")

            If Not IsDBNull(Riga("datestop")) Then
                Messaggio.DataFinoA = Riga("datestop")
            Else
                Messaggio.DataFinoA = Date.MinValue
            End If

            ' For Mail and ApriScheda rows, param must deserialize to a JSON object. If it gives
            ' Nothing, the TryGetValue calls below fail and the row ends with E251.
            Messaggio.Parametri = Newtonsoft.Json.JsonConvert.DeserializeObject(Of Newtonsoft.Json.Linq.JObject)(Riga("param"))

            'Dettaglio della notifica in base al tipo
            Select Case Messaggio.Tipo
                Case CNotifica.TipiNotifica.Mail
                    If Messaggio.Parametri.TryGetValue("GGUID", Nothing) Then
                        Messaggio.GGUIDDettaglio = Messaggio.Parametri("GGUID").ToString
                    End If
                    If Messaggio.Parametri.TryGetValue("TAP", Nothing) Then
                        Messaggio.TabellaDettaglio = Messaggio.Parametri("TAP").ToString
                        ' When TAP is present it replaces the parent table read from the row's tap
                        ' column.
                        Messaggio.TabellaPadre = Messaggio.Parametri("TAP").ToString
                    End If

                Case CNotifica.TipiNotifica.ApriScheda
                    If Messaggio.Parametri.TryGetValue("GGUID", Nothing) Then
                        Messaggio.GGUIDDettaglio = Messaggio.Parametri("GGUID").ToString
                    End If
                    If Messaggio.Parametri.TryGetValue("TAP", Nothing) Then
                        Messaggio.TabellaDettaglio = Messaggio.Parametri("TAP").ToString
                        Messaggio.TabellaPadre = Messaggio.Parametri("TAP").ToString
                    End If
            End Select

            Return Messaggio

        Catch ex As Exception
            errore.CodiceErrore = "E251"
            errore.MessaggioErrore = ex.Message
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Returns Nothing when no row matches. This query does not filter on eli, unlike the field
    ''' loop in CreaCTabellaDB.
    ''' </summary>
    Public Function CreaCCampo(ByVal Sistema As CSistema, ByVal NomeTabella As String, ByVal NomeCampo As String) As CCampo
        Dim Dati As DataTable = Sistema.Tabella("SELECT * FROM so_fields WHERE tablename='" & Replace(NomeTabella, "'", "''") & "' and fieldname='" & Replace(NomeCampo, "'", "''") & "'")

        If Dati.Rows.Count = 0 Then
            Return Nothing
        End If

        Return CreaCCampo(Dati.Rows(0))
    End Function


    Public Function CreaCCampoControllo(ByVal Campo As CCampo) As CCampoControllo
        Try
            ' Parametri and Stile are assigned as references, so the control and the source field
            ' share the same dictionaries. A change through one is seen through the other.
            Dim CampoControllo As New CCampoControllo With {.Editabile = Campo.Editabile, _
                                                            .EtichettaCampo = Campo.EtichettaCampo, _
                                                            .GGUID = Campo.GGUID, _
                                                            .Indice = Campo.Indice, _
                                                            .IndicePannello = Campo.IndicePannello, _
                                                            .Larghezza = Campo.Larghezza, _
                                                            .NomeCampo = Campo.NomeCampo, _
                                                            .NomeTabella = Campo.NomeTabella, _
                                                            .Obbligatorio = Campo.Obbligatorio, _
                                                            .Pannello = Campo.Pannello, _
                                                            .Parametri = Campo.Parametri, _
                                                            .Criptato = Campo.Criptato, _
                                                            .Speciale = Campo.Speciale, _
                                                            .TipoCampo = Campo.TipoCampo}
            CampoControllo.ValoreCampo = Campo.ValoreCampo
            CampoControllo.ValoreCampoOLD = Campo.ValoreCampoOLD
            CampoControllo.Visualizzabile = Campo.Visualizzabile
            CampoControllo.Stile = Campo.Stile
            CampoControllo.NoDuplicabile = Campo.NoDuplicabile

            'Campi usati solo dalle liste
            CampoControllo.LarghezzaColonna = Campo.LarghezzaColonna
            CampoControllo.VisualizzaColonna = Campo.VisualizzaColonna
            CampoControllo.IndiceColonna = Campo.IndiceColonna

            CampoControllo.Altezza = Campo.Altezza

            Return CampoControllo
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Builds a control description from a so_fields row. Each style key gets a theme default only
    ''' when the stored style lacks it, so stored values always win.
    ''' </summary>
    Public Function CreaCCampoControllo(ByVal Riga As DataRow) As CCampoControllo


        Dim c As New CCampoControllo
        c.NomeCampo = LCase(NT.NPAR(Riga.Item("fieldname")))
        c.GGUID = Riga.Item("gguid")
        c.NomeTabella = LCase(Riga("tablename"))
        c.TipoCampo = Riga.Item("fieldtype")
        c.Editabile = Riga.Item("editable")
        c.Visualizzabile = Riga.Item("displayable")
        c.Obbligatorio = NT.CONVBO(Riga.Item("obligatory"))
        c.Parametri = Newtonsoft.Json.JsonConvert.DeserializeObject(Of Generic.Dictionary(Of String, Object))(Riga("param"))
        c.Stile = Newtonsoft.Json.JsonConvert.DeserializeObject(Of Generic.Dictionary(Of String, Object))(Riga("style"))
        c.Indice = Riga.Item("ind")
        c.Controllo = Nothing

        'Attribuisce un valore di default al campo (cercandolo a partire dal tipo di dato)
        c.ValoreCampo = ValoreDefaultCampo(c.TipoCampo)
        ' The old value starts equal to the default, so a new control begins with no pending
        ' change.
        c.ValoreCampoOLD = c.ValoreCampo
        c.Speciale = False

        'V 2.0.1.0
        'Completamento Style e Param
        If IsNothing(c.Stile) Then c.Stile = New Generic.Dictionary(Of String, Object)

        'Se non è specificata o se è NULLA,  attribuisce una larghezza totale
        If Not c.Stile.ContainsKey("L") Then
            c.Stile.Add("L", CDati.CCampo.TipLarghezza.Totale)
        End If

        'Se non è specificata l'altezza,  attribuisce un'altezza standard da 0 (verrà considerata alta quella standard del tipo di campo)
        If Not c.Stile.ContainsKey("H") Then
            c.Stile.Add("H", 0)
        End If

        'Se non è specificato lo stile font, attribuisce un font normale
        If Not c.Stile.ContainsKey("TF") Then
            ' Bold is forced for separators and buttons only when TF was missing; a stored TF is
            ' kept as is.
            c.Stile.Add("TF", 0)

            'operazione fatta con pocketsell v 1.0.3.9
            If c.TipoCampo = TipoCampo.Separatore Or c.TipoCampo = TipoCampo.Pulsante Then
                'Se è un campo separatore,  attribuisce il font BOLD
                c.Stile("TF") = 1
            End If

        End If

        'Se non è specificato il colore carattere, attribuisce il default (nero o bianco in base al tema selezionato)
        If Not c.Stile.ContainsKey("CDT") Then
            c.Stile.Add("CDT", NT.ColoreTestoCampo.ToArgb)
        End If

        'Se non è specificato il colore di sfondo, attribuisce il default (grigio o trasparente in base al tema selezionato)
        If Not c.Stile.ContainsKey("CDS") Then
            ' For separators and buttons the background defaults to the border colour, and only
            ' when CDS was not stored.
            c.Stile.Add("CDS", NT.ColoreSfondoCampo.ToArgb)

            'operazione fatta con pocketsell v 1.0.3.9
            If c.TipoCampo = TipoCampo.Separatore Or c.TipoCampo = TipoCampo.Pulsante Then
                'Se è un campo separatore,  attribuisce il colore di sfondo come colore bordo
                c.Stile("CDS") = NT.ColoreBordoControllo.ToArgb
            End If
        End If

        'Se non è specificato il carattere dell'etichetta, attribuisce il default (nero o bianco in base al tema selezionato)
        If Not c.Stile.ContainsKey("CTE") Then
            c.Stile.Add("CTE", NT.ColoreEtichettaCampo.ToArgb)
        End If

        'Se non è specificato il carattere delle colonna, attribuisce il default (nero o bianco in base al tema selezionato)
        If Not c.Stile.ContainsKey("CCT") Then
            c.Stile.Add("CCT", NT.ColoreTestoColonna.ToArgb)
        End If

        'Se non è specificato il colore di sfondo della colonna, attribuisce il colore default (colore di sfondo del campo secondo il colore di sfondo)
        If Not c.Stile.ContainsKey("CCS") Then
            c.Stile.Add("CCS", NT.ColoreSfondoColonna.ToArgb)
        End If

        'Se non è specificato il colore del bordo, attribuisce il colore default (grigio o trasparente in base al tema selezionato)
        If Not c.Stile.ContainsKey("CBO") Then
            c.Stile.Add("CBO", NT.ColoreBordoControllo.ToArgb)
        End If

        ' An empty dictionary replaces a missing one, so the ContainsKey below and later readers
        ' of Parametri do not meet Nothing.
        If IsNothing((c.Parametri)) Then
            c.Parametri = New Generic.Dictionary(Of String, Object)
        End If

        'Imposta il parametro di criptatura  V 2.0.1.0
        If c.Parametri.ContainsKey("CRIPTDATA") Then
            ' Criptato is set only when CRIPTDATA is present; otherwise it keeps the value
            ' CCampoControllo starts with.
            c.Criptato = CBool(c.Parametri("CRIPTDATA"))
        End If
        Return c
    End Function

End Class
