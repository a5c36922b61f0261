' Builds a sheet of labels in the form's final text control, one label per row of the first query
' that the template defines. GeneraEtichetta runs each template query after filling in the
' reference GUID, values from the first loaded table and constants, and loads the field
' formatters. It then works out how many labels fit across and down the page and places one text
' frame per row, filled from the template body through TInizioReport and GiraCampi, adding a page
' break while rows remain. TabellaStampa fills a DataTable from a query on NT.CNPRINTER. The
' shared collections StringheSQL, FormattazioniCampi and TabelleStringheSQL are cleared and
' refilled on every call.
Imports System.Data.OleDb
Imports TXTextControl
Imports Newtonsoft.Json.Linq

Partial Friend Class CStampa

    ''' <summary>
    ''' Runs the query text on NT.CNPRINTER and returns the table. On any exception the message is
    ''' shown through FM.VisualizzaErrore and the table is returned as far as it was filled,
    ''' possibly with no rows, so callers get no error value.
    ''' </summary>
    Public Function TabellaStampa(StringaSQL As String) As DataTable
        Dim tb As New DataTable

        Try
            Dim cm As OleDbCommand = New OleDbCommand
            cm = New OleDbCommand(StringaSQL, NT.CNPRINTER)
            cm.CommandType = CommandType.Text
            Dim da As New OleDb.OleDbDataAdapter(cm)
            ' AddWithKey brings in primary key information along with the columns.
            da.MissingSchemaAction = MissingSchemaAction.AddWithKey
            da.Fill(tb)

        Catch ex As Exception
            FM.VisualizzaErrore(ex.Message)
        End Try

        Return tb

    End Function

    ''' <summary>
    ''' Returns FM.TFinale holding the labels, or Nothing with errore set. ParametriStampa is
    ''' cleared and receives only TITOLO, and NomeTabella and TestStampa are not read here.
    ''' </summary>
    Public Function GeneraEtichetta(Sistema As CSistema, Template As Dictionary(Of String, Object), NomeTabella As String, GGUIDRiferimento As String, ByRef ParametriStampa As Dictionary(Of String, Object),
        TestStampa As Boolean, ByRef errore As CPocketSell.CErrore) As TextControl

        FM.Cursor = Cursors.WaitCursor
        TerminiTradottiListaCheck.Clear()

        Dim tf As TextControl = FM.TFinale
        tf.ResetContents()

        ParametriStampa.Clear()
        NumeroPagine = 1

        errore.Reset()

        Try
            StringheSQL.Clear()
            FormattazioniCampi.Clear()
            TabelleStringheSQL.Clear()
            Dim PrimoIDTabelleStringheSQL As String = ""

            ' Each entry's id keys both TabelleStringheSQL and StringheSQL, so a repeated id makes
            ' the Add throw and the call ends with E159A.
            For Each objstringasql As JObject In Template("stringhesql")
                'Costruzione di tutte le stringhe
                TabelleStringheSQL.Add(objstringasql("id").ToString, DB.CreaCTabellaDB(Sistema, objstringasql("tablename").ToString))
                ' The whole query is lowercased, so placeholders match whatever case the template
                ' used, and literal values in the query are lowercased too.
                Dim stringasql As String = LCase(objstringasql("stringasql").ToString)

                ' The reference GUID goes in with its single quotes doubled so it stays inside a
                ' quoted SQL literal.
                stringasql = Replace(stringasql, "[gguid]", Replace(GGUIDRiferimento, "'", "''"))
                stringasql = Replace(stringasql, "[gguidp]", Replace(GGUIDRiferimento, "'", "''"))
                stringasql = Replace(stringasql, "{gguidp}", Replace(GGUIDRiferimento, "'", "''"))

                Dim listacondizioni As List(Of String) = NT.EstraiListaCondizioni(stringasql)
                Dim nomecampo As String = ""
                Dim tipocampo As String = ""
                For Each c As String In listacondizioni
                    ' The first character is the token's prefix: "$" tokens keep everything after
                    ' it, and bracketed tokens drop both delimiters, so "{codice}" yields
                    ' "codice".
                    tipocampo = Mid(c, 1, 1)
                    If tipocampo = "$" Then
                        nomecampo = Mid(c, 2, Len(c) - 1)
                    Else
                        nomecampo = Mid(c, 2, Len(c) - 2)
                    End If
                    ' Any square-bracket token still present after the GUID replacements is
                    ' rejected.
                    If tipocampo = "[" Then
                        errore.MessaggioErrore = NT.TR("Non è permesso l'utilizzo di campi con postfissi (valori di input utente)")
                        GeneraEtichetta = Nothing
                        Exit Function
                    ElseIf tipocampo = "{" Then
                        'Recupero il valore da inserire da riga relazionata
                        If PrimoIDTabelleStringheSQL <> "" AndAlso StringheSQL(PrimoIDTabelleStringheSQL).Rows.Count > 0 Then
                            stringasql = Replace(stringasql, c,
                                                 Replace(
                                                          DB.ConvertiValoreRigaInStringa(
                                                               Sistema, StringheSQL(PrimoIDTabelleStringheSQL).Columns(nomecampo),
                                                               StringheSQL(PrimoIDTabelleStringheSQL).Rows(0)(nomecampo), True),
                                                          "'", "''")
                                                )
                        Else
                            errore.MessaggioErrore = NT.TR("Prima tabella riga collegata non trovata oppure senza dati")
                            GeneraEtichetta = Nothing
                            Exit Function
                        End If
                    ElseIf tipocampo = "$" Then
                        'sostituzione con la costante:
                        If DB.Costanti.ContainsKey(c) Then
                            stringasql = Replace(stringasql, c, DB.Costanti(c))
                        Else
                            stringasql = Replace(stringasql, c, NT.CPARAMETRO(c))
                        End If
                    End If
                Next

                ' Any bracket, brace or dollar character left over rejects the whole label set,
                ' including one written literally in the query.
                If (InStr(stringasql, "[") > 0 Or InStr(stringasql, "]") > 0 Or
                       InStr(stringasql, "{") > 0 Or InStr(stringasql, "}") > 0 Or
                       InStr(stringasql, "$") > 0) Then
                    errore.MessaggioErrore = NT.TR("Errore nella composizione della query")
                    FM.Cursor = Cursors.Default
                    GeneraEtichetta = Nothing
                    Exit Function
                End If

                'Lettura dati
                Dim dt As New DataTable

                ' With copy set to 1 the query runs on NT.CNPRINTER with key schema; otherwise it
                ' goes through Sistema.Tabella.
                If objstringasql("copy").ToObject(Of Integer) = 1 Then
                    Dim cm As OleDbCommand = New OleDbCommand
                    cm = New OleDbCommand(stringasql, NT.CNPRINTER)
                    cm.CommandType = CommandType.Text
                    Dim da As New OleDb.OleDbDataAdapter(cm)
                    da.MissingSchemaAction = MissingSchemaAction.AddWithKey
                    da.Fill(dt)
                Else
                    dt = Sistema.Tabella(stringasql)
                End If

                StringheSQL.Add(objstringasql("id").ToString, dt)
                ' Records the id loaded first; that table supplies the brace tokens of later
                ' queries and the title.
                If PrimoIDTabelleStringheSQL = "" Then PrimoIDTabelleStringheSQL = objstringasql("id").ToString

                If objstringasql.TryGetValue("formatter", Nothing) Then
                    For Each formatter As JObject In objstringasql("formatter")
                        Dim fc As New FormattazioneCampo
                        fc.CampoControllo = NT.NPAR(formatter("col1").ToString)
                        fc.Campo = NT.NPAR(formatter("col2").ToString)
                        fc.Regola = CInt(formatter("reg"))
                        fc.Valore1 = formatter("val1").ToString
                        fc.Valore2 = formatter("val2").ToString
                        fc.Stile = CInt(formatter("style"))
                        fc.Colore = NT.COLORE(CInt(formatter("color")))
                        fc.Dimensione = CInt(formatter("dim"))
                        ' Formatters are keyed by query id, a dash and the target field, so when
                        ' two formatters target the same field only the first one is kept.
                        If Not FormattazioniCampi.ContainsKey(objstringasql("id").ToString + "-" + fc.Campo) Then
                            FormattazioniCampi.Add(objstringasql("id").ToString + "-" + fc.Campo, fc)
                        End If
                    Next
                End If
            Next


            'composizione Titolo:
            Dim titolo As String = Template("titolo").ToString
            Dim listacondizioniTitolo As List(Of String) = NT.EstraiListaCondizioni(titolo)
            For Each c As String In listacondizioniTitolo
                ' Title tokens are filled from row 0 of the first table; if it has no rows the
                ' indexing throws and the call ends with E159A.
                titolo = Replace(titolo, c, StringheSQL(PrimoIDTabelleStringheSQL).Rows(0)(NT.NPAR(c)))
            Next
            ParametriStampa.Add("TITOLO", titolo)

            'caricamento parametri
            AltezzaPagina = Template("altezzapagina")
            LarghezzaPagina = Template("larghezzapagina")
            MargineSuperiore = Template("marginesuperiore")
            MargineInferiore = Template("margineinferiore")
            MargineDestro = Template("marginedestro")
            MargineSinistro = Template("marginesinistro")
            InOrizzontale = Template("inorizzontale")
            ' Label size and inner margins are read in millimetres, like the page values.
            Dim AltezzaEtichetta As Long = Template("altezzapaginae")
            Dim LarghezzaEtichetta As Long = Template("larghezzapaginae")
            Dim MargineSuperioreE As Long = Template("marginesuperioree")
            Dim MargineInferioreE As Long = Template("margineinferioree")
            Dim MargineDestroE As Long = Template("marginedestroe")
            Dim MargineSinistroE As Long = Template("marginesinistroe")
            tf.UseWaitCursor = False

            Dim buf() As Byte = System.Convert.FromBase64String(Template("corpo").ToString)

            tf.PageUnit = MeasuringUnit.Millimeter
            tf.PageMargins.Top = MargineSuperiore
            tf.PageMargins.Left = MargineSinistro
            tf.PageMargins.Right = MargineDestro
            tf.PageMargins.Bottom = MargineInferiore
            ' In landscape the page's height and width are swapped, and the usable area computed
            ' below follows the same swap.
            If InOrizzontale = False Then
                tf.PageSize.Height = AltezzaPagina
                tf.PageSize.Width = LarghezzaPagina
            Else
                tf.PageSize.Height = LarghezzaPagina
                tf.PageSize.Width = AltezzaPagina
            End If

            Dim Larghezza As Long = If(InOrizzontale, AltezzaPagina, LarghezzaPagina) - MargineSinistro - MargineDestro
            Dim Altezza As Long = If(InOrizzontale, LarghezzaPagina, AltezzaPagina) - MargineSuperiore - MargineInferiore
            Dim XNumeroEtichetteInOrizzontale As Integer = 0
            Dim SpaciaturaX As Single = 0
            Dim YNumeroEtichetteInVerticale As Integer = 0
            Dim SpaciaturaY As Single = 0
            ' A label wider than the usable width still gets one column. Example: a usable width
            ' of 190 mm with 60 mm labels gives Fix(190/60) = 3 columns, and the 10 mm left over
            ' is split over 2 gaps of 5 mm, times 56.692913386 ≈ 283.46.
            If Larghezza <= LarghezzaEtichetta Then
                XNumeroEtichetteInOrizzontale = 1
            Else
                XNumeroEtichetteInOrizzontale = CInt(Fix(Larghezza / LarghezzaEtichetta))
                ' Spacing stays 0 with a single column, which avoids dividing by zero.
                If XNumeroEtichetteInOrizzontale > 1 Then SpaciaturaX = ((Larghezza - (LarghezzaEtichetta * XNumeroEtichetteInOrizzontale)) / (XNumeroEtichetteInOrizzontale - 1)) * 56.692913386
            End If
            If Altezza <= AltezzaEtichetta Then
                YNumeroEtichetteInVerticale = 1
            Else
                YNumeroEtichetteInVerticale = CInt(Fix(Altezza / AltezzaEtichetta))
                If YNumeroEtichetteInVerticale > 1 Then SpaciaturaY = ((Altezza - (AltezzaEtichetta * YNumeroEtichetteInVerticale)) / (YNumeroEtichetteInVerticale - 1)) * 56.692913386
            End If

            'conversione delle misure delle etichette in punti
            LarghezzaEtichetta = LarghezzaEtichetta * 56.692913386
            AltezzaEtichetta = AltezzaEtichetta * 56.692913386
            'fine
            Dim X As Single = 0
            Dim Y As Single = 0
            Dim EtichettaCorrente As Integer = 0

            ' Labels iterate only over the rows of the table listed first among the StringheSQL
            ' keys; the other queries serve only tokens and field filling.
            Dim listaKeysTdb As List(Of String) = New List(Of String)(StringheSQL.Keys)
            Dim ultimaKeyopened As String = listaKeysTdb(0)
            Dim vaiavanti As Boolean = True

            ' With no rows the text control comes back empty.
            If StringheSQL(ultimaKeyopened).Rows.Count > 0 Then
                While vaiavanti
                    vaiavanti = False
                    For cy As Integer = 1 To YNumeroEtichetteInVerticale
                        ' Stops filling the page once every data row has a label.
                        If EtichettaCorrente > StringheSQL(ultimaKeyopened).Rows.Count - 1 Then Exit For
                        X = 0
                        For cx As Integer = 1 To XNumeroEtichetteInOrizzontale
                            Dim dr1 As DataRow = StringheSQL(ultimaKeyopened).Rows(EtichettaCorrente)
                            Dim tfn As New TextFrame(New Size(LarghezzaEtichetta, AltezzaEtichetta))
                            If Template("bordo") = 1 Then
                                tfn.BorderWidth = 1
                            Else
                                tfn.BorderWidth = 0
                            End If

                            ' X and Y are in the converted units; X restarts at 0 for each row,
                            ' while Y keeps growing across pages.
                            tf.TextFrames.Add(tfn, New Point(X, Y), -1, TextFrameInsertionMode.AboveTheText)
                            ' The template body is reloaded for each label so that GiraCampi,
                            ' called with the current row index, works on fresh fields.
                            FM.TInizioReport.Load(buf, BinaryStreamType.InternalUnicodeFormat)
                            GiraCampi(FM.TInizioReport, EtichettaCorrente, errore, False)
                            'controllo data e ora
                            For Each Campo As TXTextControl.TextField In FM.TInizioReport.TextFields
                                If Campo.Name = "<D>" Then Campo.Text = FormatDateTime(Now, DateFormat.ShortDate)
                                If Campo.Name = "<DH>" Then Campo.Text = Now.ToString
                                If Campo.Name = "<H>" Then Campo.Text = FormatDateTime(Now, DateFormat.ShortTime)
                            Next

                            ' Save resizes the one-element array, passed by reference, to hold the
                            ' filled label, which is then loaded into the frame.
                            Dim binaryData(0) As Byte
                            FM.TInizioReport.Save(binaryData, BinaryStreamType.InternalUnicodeFormat)
                            tfn.Selection.Load(binaryData, BinaryStreamType.InternalUnicodeFormat)

                            ' Inner margins are set in the order top, bottom, right, left, each
                            ' converted from millimetres.
                            Dim RangesEtichetta(3) As Integer
                            RangesEtichetta(0) = MargineSuperioreE * 56.692913386
                            RangesEtichetta(1) = MargineInferioreE * 56.692913386
                            RangesEtichetta(2) = MargineDestroE * 56.692913386
                            RangesEtichetta(3) = MargineSinistroE * 56.692913386

                            tfn.InternalMargins = RangesEtichetta
                            X = X + LarghezzaEtichetta + SpaciaturaX
                            EtichettaCorrente = EtichettaCorrente + 1

                            ' Ends the row early when the last data row has been used.
                            If (EtichettaCorrente > StringheSQL(ultimaKeyopened).Rows.Count - 1) Then Exit For
                        Next
                        Y = Y + AltezzaEtichetta + SpaciaturaY
                    Next
                    ' Removes the gap added after the last row and moves Y on by three times the
                    ' top margin, converted.
                    Y = Y - SpaciaturaY + (MargineSuperiore * 3 * 56.692913386)

                    ' While rows remain, a form-feed character at the selection starts another
                    ' page and the grid is filled again.
                    If EtichettaCorrente <= StringheSQL(ultimaKeyopened).Rows.Count - 1 Then
                        vaiavanti = True
                        tf.Selection.Text = Chr(12)
                    End If
                End While
            End If

        Catch ex As Exception
            ' Any exception, including a failed query, returns Nothing with code E159A and the
            ' exception message.
            errore.CodiceErrore = "E159A"
            errore.MessaggioErrore = ex.Message
            FM.Cursor = Cursors.Default
            Return Nothing
        End Try
        FM.Cursor = Cursors.Default
        Return tf

    End Function
End Class
