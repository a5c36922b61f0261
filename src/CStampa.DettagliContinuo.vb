Partial Friend Class CStampa
  ''' <summary>
  ''' Variante di ElaboraDettagli per il modulo continuo ("mcontinuo"): le righe dei dati si
  ''' accodano senza salti pagina, piè di pagina né righe vuote di riempimento (i numeri di pagina
  ''' restano vuoti), poi il piè del report. La query è quella del primo campo dati del blocco.
  ''' </summary>
  Private Function ElaboraDettagliContinuo(ByVal Blocco As CBLoccoStampa, ByRef TestoFinale As TXTextControl.TextControl, ByRef errore As CPocketSell.CErrore) As Boolean
    errore.Reset()
    Try
      Blocco.TestoElaborato = CopiaTesto(Blocco.TestoBase)
      Dim Stringacampo As String = "0"
      For x As Integer = 0 To Blocco.TestoBase.TextFields.Count - 1
        Dim parametri As Dictionary(Of String, Object) = Newtonsoft.Json.JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(Blocco.TestoBase.TextFields(x).Name)
        If Mid(parametri("NC").ToString, 1, 1) <> "$" And Mid(parametri("NC").ToString, 1, 1) <> "<" Then Stringacampo = parametri("ID").ToString : Exit For
      Next
      For x As Integer = 0 To Blocco.TestoBase.Images.Count - 1
        If Stringacampo <> "0" Then Exit For
        Dim parametri As Dictionary(Of String, Object) = Newtonsoft.Json.JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(Blocco.TestoBase.Images(x).Name)
        If Not IsNothing(parametri) AndAlso parametri.ContainsKey("NC") AndAlso parametri("NC").ToString <> "" Then Stringacampo = parametri("ID").ToString
      Next

      If StringheSQL.ContainsKey(Stringacampo) Then
        Dim DetailC As TXTextControl.TextControl = MMain.FM.TDettaglioC
        Dim It2Py As Integer = 0
        For Each riga As DataRow In StringheSQL(Stringacampo).Rows
          If riga.RowState = DataRowState.Deleted Then Continue For
          DetailC.ResetContents()
          CopiaTesto(Blocco.TestoBase, DetailC)
          If Not GiraCampi(DetailC, It2Py, errore, False) Then Return False
          ' righe a colori alterni come in ElaboraDettagli
          If Not ColoreS.IsEmpty And Not Colore1.IsEmpty And Not Colore2.IsEmpty Then
            For i As Integer = 0 To DetailC.Tables.Count - 1
              Dim table As TXTextControl.Table = DetailC.Tables(i)
              For k As Integer = 0 To table.Cells.Count - 1
                Dim cella As TXTextControl.TableCell = table.Cells(k)
                If cella.CellFormat.BackColor = ColoreS Then cella.CellFormat.BackColor = If(It2Py Mod 2 = 0, Colore1, Colore2)
              Next
            Next
          End If
          If Not AggiungiBlocco(TestoFinale, DetailC, AltezzaTesto(DetailC), errore) Then Return False
          It2Py += 1
        Next
      End If
      If Not AggiungiBlocco(TestoFinale, BloccoFineReport.TestoElaborato, BloccoFineReport.Altezza, errore) Then Return False
    Catch ex As Exception
      errore.CodiceErrore = "E160C"
      errore.MessaggioErrore = ex.Message
      Return False
    End Try
    Return True
  End Function
End Class
