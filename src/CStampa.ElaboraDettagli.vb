' Builds the body of a printed report in TX Text Control documents from section blocks (report
' start, page start, detail, page end, report end), each holding a template text, a processed text
' and a measured height. ElaboraBlocco fills a block's fields and measures it with AltezzaTesto,
' and AggiungiBlocco appends any block to the final document while advancing the running height
' HAttuale. ElaboraDettagli appends one detail copy per data row and compares HAttuale with HReale
' to decide page breaks. At each break it adds the page end block, a form feed and the page start
' block, and FissaNumeriPagine stamps the current page number into "<p>" fields. Filler rows from
' the blank template, optionally striped, pad the last page before the report end block, while
' CaricaValute separately loads currency codes for fields.
Partial Friend Class CStampa
#Region "Definizioni"
  ''' <summary>
  ''' Mascheratore
  ''' </summary>
  ''' <remarks></remarks>
  Private Mascheratore As New DevExpress.XtraEditors.ButtonEdit()
  ''' <summary>
  ''' Numero della pagina presente da stampare
  ''' </summary>
  ''' <remarks></remarks>
  Private NumeroPagine As String = 0
  ''' <summary>
  ''' Dizionario dei termini tradotti da aggiungere al report
  ''' </summary>
  ''' <remarks></remarks>
  Private TerminiTradottiListaCheck As New Dictionary(Of String, String)
  ''' <summary>
  ''' Contenitore delle formattazioni dei campi
  ''' </summary>
  ''' <remarks></remarks>
  Private FormattazioniCampi As New Dictionary(Of String, FormattazioneCampo)
  ''' <summary>
  ''' Dizionario dei risultati delle query
  ''' </summary>
  ''' <remarks></remarks>
  Private StringheSQL As New Dictionary(Of String, DataTable)
  Private TabelleStringheSQL As New Dictionary(Of String, CDati.CTabellaDB)
  ''' <summary>
  ''' Nome del formato della pagina
  ''' </summary>
  Private NomeFormatoPagina As String = "A4"
  ''' <summary>
  ''' Dimensioni della carta utilizzata
  ''' </summary>
  ''' <remarks></remarks>
  Private AltezzaPagina As Long = 297
  ''' <summary>
  ''' Defaults describe an A4 portrait sheet, matching NomeFormatoPagina.
  ''' </summary>
  Private LarghezzaPagina As Long = 210

  ''' <summary>
  ''' Margini del foglio
  ''' </summary>
  ''' <remarks></remarks>
  Private MargineSuperiore As Long = 10
  Private MargineInferiore As Long = 10
  Private MargineDestro As Long = 10
  Private MargineSinistro As Long = 10

  ''' <summary>
  ''' Indica se in landscape
  ''' </summary>
  ''' <remarks></remarks>
  Private InOrizzontale As Boolean = False

  ''' <summary>
  ''' Altezza della pagina
  ''' </summary>
  ''' <remarks></remarks>
  Private HPagina As Long = 0
  ''' <summary>
  ''' Altezza reale della pagina
  ''' </summary>
  ''' <remarks></remarks>
  Private HReale As Long = 0
  ''' <summary>
  ''' Altezza attuale della pagina
  ''' </summary>
  ''' <remarks></remarks>
  Private HAttuale As Long = 0

  ''' <summary>
  ''' Each block holds a template (TestoBase), its processed copy (TestoElaborato) and a height
  ''' (Altezza); the page end and report end heights are the space ElaboraDettagli keeps free before
  ''' it adds a row or a filler.
  ''' </summary>
  Private BloccoInizioReport As New CBLoccoStampa
  Private BloccoInizioPagina As New CBLoccoStampa
  Private BloccoDettaglio As New CBLoccoStampa
  Private BloccoFinePagina As New CBLoccoStampa
  Private BloccoFineReport As New CBLoccoStampa


  Private CodiceBarre As New DevExpress.XtraEditors.BarCodeControl With {.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder, .BackColor = Color.White}

  Private ElencoValute As New Dictionary(Of String, String)
#End Region
#Region "Funzioni"
#Region "Elabora Dati"
  ''' <summary>
  ''' Returns False with errore filled on any failure; rows are placed from the current HAttuale
  ''' onward, so TestoFinale and HAttuale must already reflect what is on the page.
  ''' </summary>
  Private Function ElaboraDettagli(ByVal Blocco As CBLoccoStampa, ByRef TestoFinale As TXTextControl.TextControl, ByRef errore As CPocketSell.CErrore) As Boolean
    errore.Reset()
    ' Two blank copies of the detail template act as filler rows; they use shared controls on
    ' MMain.FM, so their contents are overwritten on every call.
    Dim Detail As TXTextControl.TextControl = MMain.FM.TRigaVuota
    Detail.ResetContents()
    CopiaTesto(Blocco.TestoBase, Detail)
    Dim DetailClearSearch As TXTextControl.TextControl = MMain.FM.TRigaVuota2
    DetailClearSearch.ResetContents()
    CopiaTesto(Blocco.TestoBase, DetailClearSearch)


    Try
      Blocco.TestoElaborato = CopiaTesto(Blocco.TestoBase)

      ' Both copies go through GiraCampi with the True flag and row 0, the same call SbiancaBlocco
      ' makes for a whole block.
      If Not GiraCampi(Detail, 0, errore, True) Then Return False
      If Not GiraCampi(DetailClearSearch, 0, errore, True) Then Return False

      ' Only when all three colours are set, cells painted with the marker colour ColoreS become
      ' Colore1 in one filler and Colore2 in the other, so fillers can continue the row striping.
      If Not ColoreS.IsEmpty And Not Colore1.IsEmpty And Not Colore2.IsEmpty Then
        For i As Integer = 0 To Detail.Tables.Count - 1
          Dim table As TXTextControl.Table = Detail.Tables(i)
          For k As Integer = 0 To table.Cells.Count - 1
            Dim cella As TXTextControl.TableCell = table.Cells(k)
            If cella.CellFormat.BackColor = ColoreS Then cella.CellFormat.BackColor = Colore1
          Next
        Next

        For i As Integer = 0 To DetailClearSearch.Tables.Count - 1
          Dim table As TXTextControl.Table = DetailClearSearch.Tables(i)
          For k As Integer = 0 To table.Cells.Count - 1
            Dim cella As TXTextControl.TableCell = table.Cells(k)
            If cella.CellFormat.BackColor = ColoreS Then cella.CellFormat.BackColor = Colore2
          Next
        Next
      End If

      ' AltezzaT is 0 when measurement fails, which turns off every padding loop below.
      Dim AltezzaT As Long = AltezzaTesto(Detail)

      'prima mi servo di questo blocco per sapere quale stringa SQL devo utilizzare
      Dim EseguoStringa As Boolean = True


      Dim Stringacampo As String = "0"
      ' Each field name is a JSON object; the first field whose NC value starts with neither "$"
      ' nor "<" gives the ID that keys the query results in StringheSQL, and "0" means none was
      ' found.
      For x As Integer = 0 To Blocco.TestoBase.TextFields.Count - 1
        Dim parametri As Dictionary(Of String, Object) = Newtonsoft.Json.JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(BloccoDettaglio.TestoBase.TextFields(x).Name)
        If Mid(parametri("NC").ToString, 1, 1) <> "$" And Mid(parametri("NC").ToString, 1, 1) <> "<" Then
          Stringacampo = parametri("ID").ToString
          Exit For
        End If
      Next

      If Stringacampo = "0" Then
        ' Fallback when no text field qualifies: the first image whose JSON name has a non-empty
        ' NC supplies the ID.
        For x As Integer = 0 To Blocco.TestoBase.Images.Count - 1
          Dim parametri As Dictionary(Of String, Object) = Newtonsoft.Json.JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(Blocco.TestoBase.Images(x).Name)
          If Not IsNothing(parametri) Then
            If parametri.ContainsKey("NC") Then
              If parametri("NC").ToString <> "" Then
                Stringacampo = parametri("ID").ToString
                Exit For
              End If
            End If
          End If
        Next
      End If

      ' Rows are printed only when the ID has a table in StringheSQL with at least one row;
      ' otherwise EseguoStringa stays True and the block prints no data.
      If Stringacampo <> "0" Then
        If StringheSQL.ContainsKey(Stringacampo) Then
          If StringheSQL(Stringacampo).Rows.Count > 0 Then
            EseguoStringa = False
          End If
        End If
      End If

      'It2 py mi serve da un lato per poter avere due blocchi dettaglio variabili (pari e dispari) e anche per poter completare un report se
      'li riempie completamente (spesso ho riempivo non l'ultima pagina ed effettivamente il report finiva)
      Dim It2Py As Integer = 0
      Dim ItPy As Integer = 0
      ' With no rows, the rest of the page is padded with alternating fillers while one more
      ' filler plus the report end still fits, then the report end closes the output.
      If EseguoStringa Then
        If AltezzaT > 0 Then
          While HAttuale + BloccoFineReport.Altezza + AltezzaT <= HReale
            If ItPy Mod 2 = 0 Then
              If Not AggiungiBlocco(TestoFinale, Detail, AltezzaT, errore) Then Return False
            Else
              If Not AggiungiBlocco(TestoFinale, DetailClearSearch, AltezzaT, errore) Then Return False
            End If
            ItPy += 1
          End While
        End If
        If Not AggiungiBlocco(TestoFinale, BloccoFineReport.TestoElaborato, BloccoFineReport.Altezza, errore) Then Return False
        Return True
      End If


      It2Py = 0
      ItPy = 0
      Dim DetailC As TXTextControl.TextControl = MMain.FM.TDettaglioC
      ' Rows marked Deleted are skipped and advance neither counter; It2Py is the row index passed
      ' to GiraCampi and ItPy drives the striping.
      For Each riga As DataRow In StringheSQL(Stringacampo).Rows
        If riga.RowState <> DataRowState.Deleted Then
          ' DetailC is reloaded from the template for every row so values from the previous row
          ' never carry over.
          DetailC.ResetContents()
          CopiaTesto(Blocco.TestoBase, DetailC)
          If Not GiraCampi(DetailC, It2Py, errore, False) Then Return False

          If Not ColoreS.IsEmpty And Not Colore1.IsEmpty And Not Colore2.IsEmpty Then
            Dim NewColor As Color = Color.White
            ' Even rows get Colore1 like Detail and odd rows Colore2 like DetailClearSearch, so
            ' fillers appended afterwards keep the same alternation.
            If ItPy Mod 2 = 0 Then
              NewColor = Colore1
            Else
              NewColor = Colore2
            End If

            For i As Integer = 0 To DetailC.Tables.Count - 1
              Dim table As TXTextControl.Table = DetailC.Tables(i)
              For k As Integer = 0 To table.Cells.Count - 1
                Dim cella As TXTextControl.TableCell = table.Cells(k)
                If cella.CellFormat.BackColor = ColoreS Then cella.CellFormat.BackColor = NewColor
              Next
            Next
          End If

          Dim AltezzaR As Long = AltezzaTesto(DetailC)

          'Se facendo il dettaglio, con la sua altezza, e il footer lo supero allora chiudo la pagina e inserisco un nuovo header
          If HAttuale + BloccoFinePagina.Altezza + AltezzaR >= HReale Then
            ' The break happens when the row plus the page end would reach HReale, so an exact fit
            ' also breaks; e.g. HReale 27000, HAttuale 25000, page end 1500 and row 600 give
            ' 27100, and the page is closed before the row.
            If Not AggiungiBlocco(TestoFinale, BloccoFinePagina.TestoElaborato, BloccoFinePagina.Altezza, errore) Then Return False
            ' FissaNumeriPagine runs before NumeroPagine is incremented so the closing page's
            ' "<p>" fields get that page's own number.
            TestoFinale.Selection.Text = vbFormFeed
            FissaNumeriPagine(TestoFinale)
            ' NumeroPagine is a String; += 1 converts it to a number and back to text, so "0"
            ' becomes "1".
            NumeroPagine += 1
            If Not AggiungiBlocco(TestoFinale, BloccoInizioPagina.TestoElaborato, BloccoInizioPagina.Altezza, errore) Then Return False
            ' AggiungiBlocco already added the header height, but HAttuale is set rather than
            ' added so the new page counts only the page start block.
            HAttuale = BloccoInizioPagina.Altezza
          End If
          If Not AggiungiBlocco(TestoFinale, DetailC, AltezzaR, errore) Then Return False
          It2Py += 1
          ItPy += 1
        End If
      Next
      ' After the last row, padding stops while there is still room for the report end block.
      If AltezzaT > 0 Then
        While HAttuale + BloccoFineReport.Altezza + AltezzaT <= HReale
          If ItPy Mod 2 = 0 Then
            If Not AggiungiBlocco(TestoFinale, Detail, AltezzaT, errore) Then Return False
          Else
            If Not AggiungiBlocco(TestoFinale, DetailClearSearch, AltezzaT, errore) Then Return False
          End If
          ItPy += 1
        End While
      End If

      ' If the report end no longer fits, the page is padded against the page end instead, closed,
      ' and a new page is opened, padded and finished with the report end; otherwise the report
      ' end is appended directly.
      If HReale - HAttuale < BloccoFineReport.Altezza Then
        If AltezzaT > 0 Then
          While HAttuale + BloccoFinePagina.Altezza + AltezzaT <= HReale
            If ItPy Mod 2 = 0 Then
              If Not AggiungiBlocco(TestoFinale, Detail, AltezzaT, errore) Then Return False
            Else
              If Not AggiungiBlocco(TestoFinale, DetailClearSearch, AltezzaT, errore) Then Return False
            End If
            ItPy += 1
          End While
        End If

        If Not AggiungiBlocco(TestoFinale, BloccoFinePagina.TestoElaborato, BloccoFinePagina.Altezza, errore) Then Return False


        TestoFinale.Selection.Text = vbFormFeed
        FissaNumeriPagine(TestoFinale)
        NumeroPagine += 1


        ' Striping restarts at Colore1 on the new page.
        ItPy = 0
        If Not AggiungiBlocco(TestoFinale, BloccoInizioPagina.TestoElaborato, BloccoInizioPagina.Altezza, errore) Then Return False
        HAttuale = BloccoInizioPagina.Altezza
        If AltezzaT > 0 Then
          While HAttuale + BloccoFineReport.Altezza + AltezzaT <= HReale
            If ItPy Mod 2 = 0 Then
              If Not AggiungiBlocco(TestoFinale, Detail, AltezzaT, errore) Then Return False
            Else
              If Not AggiungiBlocco(TestoFinale, DetailClearSearch, AltezzaT, errore) Then Return False
            End If
            ItPy += 1
          End While
        End If
        If Not AggiungiBlocco(TestoFinale, BloccoFineReport.TestoElaborato, BloccoFineReport.Altezza, errore) Then Return False
      Else
        If Not AggiungiBlocco(TestoFinale, BloccoFineReport.TestoElaborato, BloccoFineReport.Altezza, errore) Then Return False
      End If
      ' A final call stamps the last page's "<p>" fields.
      FissaNumeriPagine(TestoFinale)
    Catch ex As Exception
      ' Any exception here is reported as E160; whatever was already appended to TestoFinale stays
      ' there.
      errore.CodiceErrore = "E160"
      errore.MessaggioErrore = ex.Message
      Return False
    End Try

    Return True
  End Function

  ''' <summary>
  ''' Funzione che sostituisce al carattere &lt;p&gt; il numero della pagina
  ''' </summary>
  ''' <param name="TestoFinale"></param>
  ''' <remarks></remarks>
  Private Sub FissaNumeriPagine(ByRef TestoFinale As TXTextControl.TextControl)
    ' Only fields named exactly "<p>" match; once renamed, e.g. to "<p3" when NumeroPagine is "3",
    ' later calls leave them alone, so each page keeps the number current when it was closed.
    For i As Integer = 0 To TestoFinale.TextFields.Count - 1
      Dim currentField As TXTextControl.TextField = TestoFinale.TextFields(i)
      If currentField.Name = "<p>" Then
        currentField.Name = "<p" & NumeroPagine
      End If
    Next
  End Sub

  ''' <summary>
  ''' The block is copied through a binary stream in TX Text Control's internal format and appended
  ''' to the end of TestoFinale; HAttuale grows by the height the caller passes, not by a new
  ''' measurement, so that height must match the block.
  ''' </summary>
  Private Function AggiungiBlocco(ByRef TestoFinale As TXTextControl.TextControl, ByVal TestoDaInserire As TXTextControl.TextControl, ByVal AltezzaTesto As Long, ByRef errore As CPocketSell.CErrore) As Boolean
    errore.Reset()
    Try
      'Creo un BLOCCO e lo inserisco nel report
      Dim Bytes(0) As Byte
      TestoDaInserire.Save(Bytes, TXTextControl.BinaryStreamType.InternalUnicodeFormat)
      TestoFinale.Append(Bytes, TXTextControl.BinaryStreamType.InternalUnicodeFormat, TXTextControl.AppendSettings.AllowOverwriteDocumentProperties)

      HAttuale += AltezzaTesto
    Catch ex As Exception
      errore.CodiceErrore = "E161"
      errore.MessaggioErrore = ex.Message
      Return False
    End Try
    Return True
  End Function

#Region "Blocchi"
  ''' <summary>
  ''' Replaces TestoElaborato with a fresh copy of the template and runs GiraCampi with the True
  ''' flag and row 0; any exception is reported as E162.
  ''' </summary>
  Private Function SbiancaBlocco(ByRef Blocco As CBLoccoStampa, ByRef errore As CPocketSell.CErrore) As Boolean
    errore.Reset()
    Try
      Blocco.TestoElaborato = CopiaTesto(Blocco.TestoBase)
      If Not GiraCampi(Blocco.TestoElaborato, 0, errore, True) Then Return False
    Catch ex As Exception
      errore.CodiceErrore = "E162"
      errore.MessaggioErrore = ex.Message
      Return False
    End Try
    Return True
  End Function

  ''' <summary>
  ''' Fills the processed text from the template with GiraCampi (flag False, row 0) and stores its
  ''' measured height in Altezza, which ElaboraDettagli uses for its page-break and padding checks.
  ''' </summary>
  Private Function ElaboraBlocco(ByRef Blocco As CBLoccoStampa, ByRef errore As CPocketSell.CErrore) As Boolean
    errore.Reset()
    Try
      ' Top and bottom margins of the processed text are cleared, then the template is copied in
      ' with a save and load round trip.
      Blocco.TestoElaborato.PageMargins.Bottom = 0
      Blocco.TestoElaborato.PageMargins.Top = 0
      Dim Bytes(0) As Byte
      Blocco.TestoBase.Save(Bytes, TXTextControl.BinaryStreamType.InternalUnicodeFormat)
      Blocco.TestoElaborato.Load(Bytes, TXTextControl.BinaryStreamType.InternalUnicodeFormat)
      If Not GiraCampi(Blocco.TestoElaborato, 0, errore, False) Then Return False
      Blocco.Altezza = AltezzaTesto(Blocco.TestoElaborato)
    Catch ex As Exception
      errore.CodiceErrore = "E163"
      errore.MessaggioErrore = ex.Message
      Return False
    End Try
    Return True
  End Function
#End Region

#Region "Calcolo Altezza"
  ''' <summary>
  ''' Funzione che calcola l'altezza di un TextControl
  ''' </summary>
  ''' <param name="Testo"></param>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Function AltezzaTesto(ByRef Testo As TXTextControl.TextControl) As Long
    ' The text is loaded into the shared measuring control MMain.FM.TestoMisura, and the line
    ' there whose index equals the source's line count is read.
    Try
      Dim Bytes(0) As Byte
      Testo.Save(Bytes, TXTextControl.BinaryStreamType.InternalUnicodeFormat)
      MMain.FM.TestoMisura.Load(Bytes, TXTextControl.BinaryStreamType.InternalUnicodeFormat)
      Dim Altezza As Long = Testo.Lines(Testo.Lines.Count).TextBounds.Bottom
      Dim AltezzaMisura As Long = MMain.FM.TestoMisura.Lines(Testo.Lines.Count).TextBounds.Bottom
      Dim AltezzaRiga As Long = MMain.FM.TestoMisura.Lines(Testo.Lines.Count).TextBounds.Y
      ' The smaller of that line's Bottom and Y is returned, e.g. Y 5200 and Bottom 5480 give
      ' 5200; any exception yields 0.
      If AltezzaMisura < AltezzaRiga Then Return AltezzaMisura
      Return AltezzaRiga
    Catch ex As Exception
      Return 0
    End Try
  End Function
#End Region
#End Region
#Region "Funzioni Ausiliare"
  ''' <summary>
  ''' Carica l'elenco delle valute associate ai campi
  ''' </summary>
  ''' <remarks></remarks>
  Private Sub CaricaValute(ByVal Sistema As CSistema)
    ' The list is emptied first so a repeated call replaces the entries instead of adding to them.
    ElencoValute.Clear()
    Try
      ' Only type 5 fields whose param holds a CU1 entry are stored, keyed by lower-cased
      ' "table|field", e.g. "Articoli" and "Prezzo" give "articoli|prezzo"; any exception,
      ' including a duplicate key from Add, ends loading silently and keeps the entries added so
      ' far.
      Dim TabellaCampi As DataTable = Sistema.Tabella("SELECT tablename,fieldname,param FROM so_fields WHERE fieldtype=5")
      For Each Riga As DataRow In TabellaCampi.Rows
        Dim Parametri As Dictionary(Of String, Object) = MMain.NT.ConvertiInDizionario(Riga("param"))
        If Not IsNothing(Parametri) Then
          If Parametri.ContainsKey("CU1") Then
            ElencoValute.Add(LCase(Riga("tablename") & "|" & Riga("fieldname")), Parametri("CU1"))
          End If
        End If
      Next
    Catch ex As Exception

    End Try
  End Sub
#End Region
#End Region

#Region "Variabili"
  Public ScaricaImmagine As Integer = 0
#End Region
End Class
