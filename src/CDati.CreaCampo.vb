' Builds field definitions from database rows, adds the physical columns a new field needs to a
' data table, picks default widths and UI controls for each field type, and turns field values
' into SQL literal text. CreaCCampo fills a CCampo from a row, parses its JSON columns and fills
' in missing style keys. CreaCampoInTabella runs its ALTER and UPDATE statements one after another
' through CSistema.EseguiSQL, stops at the first failure, and on success reloads TabellaCampi and
' drops the table's entry from ElencoTabelleDB. ControllaNull and the two PreparaCampoXSQL
' overloads replace DBNull with a default for each type, and the overloads return text meant to be
' placed inside SQL strings.
Imports Newtonsoft.Json

Partial Friend Class CDati

    ''' <summary>
    ''' Copies each column of the row into a new CCampo. Table and field names are lowercased here,
    ''' just as CreaCampoInTabella lowercases them, so both paths use the same spelling. The
    ''' returned field has no control attached and holds the default value for its type.
    ''' </summary>
    Public Function CreaCCampo(ByVal Riga As System.Data.DataRow) As CCampo
        Dim Campo = New CCampo
        Campo.NomeCampo = LCase(Riga("fieldname"))
        Campo.GGUID = Riga("gguid")
        Campo.Eli = Riga("eli")
        Campo.Arc = Riga("arc")
        Campo.NomeTabella = LCase(Riga("tablename"))
        Campo.EtichettaCampo = Riga("fieldlabel")
        Campo.EtichettaCampo2 = Riga("fieldlabel2")
        Campo.LarghezzaColonna = Riga("columnwidth")
        Campo.TipoCampo = Riga("fieldtype")
        Campo.Editabile = Riga("editable")
        Campo.Visualizzabile = Riga("displayable")
        Campo.VisualizzaColonna = NT.CONVBO(Riga("viewcolumn").ToString)
        Campo.Eliminabile = Riga("eliminable")
        Campo.diBase = Riga("ofsystem")
        Campo.Pannello = Riga("panel")
        ' A stored panel of "0" means the field has no panel, so it is stored as an empty string.
        If Campo.Pannello = "0" Then Campo.Pannello = ""
        Campo.IndicePannello = Riga("panelindex")
        Campo.Obbligatorio = NT.CONVBO(CInt(Riga("obligatory")))
        If Riga("param") = "" Then Riga("param") = "{}"
        If Riga("style") = "" Then Riga("style") = "{}"
        If Riga("expression") = "" Then Riga("expression") = "{}"
        Campo.Parametri = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(Riga("param"))
        Campo.Stile = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(Riga("style"))
        Campo.Espressione = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(Riga("expression"))
        Campo.Indice = Riga("ind")
        Campo.IndiceColonna = Riga("columnindex")
        Campo.Controllo = Nothing
        ' The current value and the OLD value both start at the type's default, so the two are
        ' equal on a newly built field.
        Campo.ValoreCampo = ValoreDefaultCampo(Campo.TipoCampo)
        Campo.ValoreCampoOLD = Campo.ValoreCampo
        Campo.Speciale = False
        If IsNothing(Campo.Parametri) Then Campo.Parametri = New Dictionary(Of String, Object)
        If IsNothing(Campo.Espressione) Then Campo.Espressione = New Dictionary(Of String, Object)
        ' NODUP and CRIPTDATA are read as integers through CInt, then NT.CONVBO turns them into
        ' flags. If a key is missing, the property keeps whatever value CCampo gives it.
        If Campo.Parametri.ContainsKey("NODUP") Then Campo.NoDuplicabile = NT.CONVBO(CInt(Campo.Parametri("NODUP")))
        If Campo.Parametri.ContainsKey("CRIPTDATA") Then Campo.Criptato = NT.CONVBO(CInt(Campo.Parametri("CRIPTDATA")))
        If IsNothing(Campo.Stile) Then Campo.Stile = New Dictionary(Of String, Object)
        ' Each style key gets a default only when the stored JSON lacks it, so values saved by the
        ' user always win. L defaults to a full-width layout.
        If Not Campo.Stile.ContainsKey("L") Then Campo.Stile.Add("L", CCampo.TipLarghezza.Totale)
        If Not Campo.Stile.ContainsKey("TF") Then
            Campo.Stile.Add("TF", 0)
            ' Separators and buttons get TF 1 instead of 0.
            If Campo.TipoCampo = TipoCampo.Separatore Or Campo.TipoCampo = TipoCampo.Pulsante Then
                Campo.Stile("TF") = 1
            End If
        End If
        If Not Campo.Stile.ContainsKey("CDT") Then Campo.Stile.Add("CDT", NT.ColoreTestoCampo.ToArgb())
        If Not Campo.Stile.ContainsKey("CDS") Then
            Campo.Stile.Add("CDS", NT.ColoreSfondoCampo.ToArgb())
            ' For separators and buttons, the default background (CDS) is the control border
            ' colour, not the field background colour. All colours are stored as ARGB integers.
            If Campo.TipoCampo = TipoCampo.Separatore Or Campo.TipoCampo = TipoCampo.Pulsante Then
                Campo.Stile("CDS") = NT.ColoreBordoControllo.ToArgb()
            End If
        End If
        If Not Campo.Stile.ContainsKey("CTE") Then Campo.Stile.Add("CTE", NT.ColoreEtichettaCampo.ToArgb())
        If Not Campo.Stile.ContainsKey("CCT") Then Campo.Stile.Add("CCT", NT.ColoreTestoColonna.ToArgb())
        If Not Campo.Stile.ContainsKey("CCS") Then Campo.Stile.Add("CCS", NT.ColoreSfondoColonna.ToArgb())
        If Not Campo.Stile.ContainsKey("CBO") Then Campo.Stile.Add("CBO", NT.ColoreBordoControllo.ToArgb())
        If Not Campo.Stile.ContainsKey("H") Then Campo.Stile.Add("H", 0)
        ' Json.NET reads JSON integers into an Object dictionary as Long, so L and H are converted
        ' implicitly when they are assigned here.
        Campo.Larghezza = Campo.Stile("L")
        Campo.Altezza = Campo.Stile("H")
        ' A column width equal to Nothing (zero for a numeric property) is worked out from the
        ' layout width. For example, a field whose style has L = Mezzo and whose stored
        ' columnwidth is 0 ends up with LarghezzaColonna 400. Any L value other than the four
        ' listed leaves the width unchanged.
        If Campo.LarghezzaColonna = Nothing Then
            If Campo.Larghezza = CCampo.TipLarghezza.Totale Then
                Campo.LarghezzaColonna = 600
            End If
            If Campo.Larghezza = CCampo.TipLarghezza.Mezzo Then
                Campo.LarghezzaColonna = 400
            End If
            If Campo.Larghezza = CCampo.TipLarghezza.Quarto Then
                Campo.LarghezzaColonna = 200
            End If
            If Campo.Larghezza = CCampo.TipLarghezza.Ottavo Then
                Campo.LarghezzaColonna = 100
            End If
        End If
        Return Campo
    End Function

    ''' <summary>
    ''' Adds to NomeTabella the column or columns that a field of type Tipo needs. It returns True
    ''' without touching the database when either name is empty, or for separators and buttons,
    ''' which store no data. Failures come back as False, with details in the ByRef errore.
    ''' </summary>
    Public Function CreaCampoInTabella(ByVal Tipo As TipoCampo, ByVal NomeTabella As String, ByVal NomeCampo As String, ByVal Sistema As CSistema, ByRef errore As CPocketSell.CErrore) As Boolean
        ' The error is cleared first, so a message left from an earlier call cannot be mistaken
        ' for this call's result.
        errore.Reset()
        Try
            NomeTabella = LCase(NomeTabella)
            NomeCampo = LCase(NomeCampo)
            If NomeTabella = "" Or NomeCampo = "" Then Return True
            Dim Query As String
            Dim Query2 As String
            Query = ""
            Query2 = ""
            'Modifico eventualmente la tabella in base al campo
            Select Case Tipo
                Case TipoCampo.Separatore, TipoCampo.Pulsante
                    Return True 'Qui non vi devono capitare, almeno non ora...
                ' Text-like types use a MEMO column defaulting to ''. The UPDATE then sets every
                ' row already in the table to '' explicitly.
                Case TipoCampo.Testo, TipoCampo.Nota, TipoCampo.Immagine, TipoCampo.Elenco, TipoCampo.Email, TipoCampo.ContatoreGlobale, TipoCampo.SottoTabella, TipoCampo.StatoDocumento, TipoCampo.Albero, TipoCampo.PosizioneGeografica, TipoCampo.Link, TipoCampo.Telefono, TipoCampo.ElencoStati, TipoCampo.File, TipoCampo.RipartitoreValore, TipoCampo.Firma, TipoCampo.ElencoCheck, TipoCampo.ElencoUtenti, TipoCampo.Html
                    Query = "ALTER TABLE " & NomeTabella & " ADD [" & NomeCampo & "] MEMO NOT NULL DEFAULT ''"
                    Query2 = "UPDATE " & NomeTabella & " SET [" & NomeCampo & "]=''"
                Case TipoCampo.Percentuale, TipoCampo.Valuta, TipoCampo.NumeroVirgola, TipoCampo.NumeroInteroBIG
                    Query = "ALTER TABLE " & NomeTabella & " ADD [" & NomeCampo & "] DOUBLE NOT NULL DEFAULT 0"
                    Query2 = "UPDATE " & NomeTabella & " SET [" & NomeCampo & "]=0"
                ' Dates get a nullable DATETIME column with no default, so no UPDATE follows. An
                ' empty date is stored as NULL, which matches PreparaCampoXSQL returning NULL.
                Case TipoCampo.Data
                    Query = "ALTER TABLE " & NomeTabella & " ADD [" & NomeCampo & "] DATETIME"
                    Query2 = ""
                Case TipoCampo.Check, TipoCampo.Colore, TipoCampo.NumeroIntero
                    Query = "ALTER TABLE " & NomeTabella & " ADD [" & NomeCampo & "] INTEGER NOT NULL DEFAULT 0"
                    Query2 = "UPDATE " & NomeTabella & " SET [" & NomeCampo & "]=0"
                ' Any type not listed fails before any SQL runs, so the table is left unchanged.
                Case Else
                    errore.MessaggioErrore = "Tipo campo " & Tipo.ToString & " non gestito (CreaCampoInTabella)"
                    Return False
            End Select
            ' Each EseguiSQL call carries its own code string, so a failure can be traced to the
            ' statement that caused it. The method returns at the first failure, and statements
            ' that already ran are not undone here.
            If Not Sistema.EseguiSQL(Query, errore, "83", True) Then Return False 'Creo il campo
            If Query2 <> "" Then
                If Not Sistema.EseguiSQL(Query2, errore, "69", True) Then Return False 'Assegno ad ogni record un valore di default
            End If
            ' Some types need extra columns, named by a prefix placed before the field name. For
            ' example, a PosizioneGeografica field "pos" on table "clienti" ends up with the
            ' columns pos, dat_pos, lat_pos and lng_pos.
            If Tipo = TipoCampo.Immagine Or Tipo = TipoCampo.Firma Then
                If Not Sistema.EseguiSQL("ALTER TABLE " & NomeTabella & " ADD thumb_" & NomeCampo & " OLEOBJECT", errore, "70", True) Then Return False
            End If
            If Tipo = TipoCampo.File Then
                If Not Sistema.EseguiSQL("ALTER TABLE " & NomeTabella & " ADD file_" & NomeCampo & " MEMO NOT NULL DEFAULT ''", errore, "71", True) Then Return False
            End If
            If Tipo = TipoCampo.SottoTabella Or Tipo = TipoCampo.Albero Then
                ' SottoTabella and Albero fields also get a gguid_ text column, which is set to ''
                ' on existing rows.
                If Not Sistema.EseguiSQL("ALTER TABLE " & NomeTabella & " ADD gguid_" & NomeCampo & " MEMO NOT NULL DEFAULT ''", errore, "72", True) Then Return False
                If Not Sistema.EseguiSQL("UPDATE " & NomeTabella & " SET gguid_" & NomeCampo & "=''", errore, "73", True) Then Return False
            End If
            If Tipo = TipoCampo.StatoDocumento Or Tipo = TipoCampo.PosizioneGeografica Then
                If Not Sistema.EseguiSQL("ALTER TABLE " & NomeTabella & " ADD dat_" & NomeCampo & " MEMO NOT NULL DEFAULT ''", errore, "74", True) Then Return False
                If Not Sistema.EseguiSQL("UPDATE " & NomeTabella & " SET dat_" & NomeCampo & "=''", errore, "79", True) Then Return False
            End If
            ' Latitude and longitude are DOUBLE columns, and existing rows are set to 0.
            If Tipo = TipoCampo.PosizioneGeografica Then
                If Not Sistema.EseguiSQL("ALTER TABLE " & NomeTabella & " ADD lat_" & NomeCampo & " DOUBLE NOT NULL DEFAULT 0", errore, "75", True) Then Return False
                If Not Sistema.EseguiSQL("UPDATE " & NomeTabella & " SET lat_" & NomeCampo & "=0", errore, "76", True) Then Return False
                If Not Sistema.EseguiSQL("ALTER TABLE " & NomeTabella & " ADD lng_" & NomeCampo & " DOUBLE NOT NULL DEFAULT 0", errore, "77", True) Then Return False
                If Not Sistema.EseguiSQL("UPDATE " & NomeTabella & " SET lng_" & NomeCampo & "=0", errore, "78", True) Then Return False
            End If
            ' Once every statement has succeeded, the field list is reloaded from so_fields,
            ' leaving out rows whose eli is not 0. The entry for this table, keyed as
            ' "NomeSistema|tabella", is then removed from ElencoTabelleDB so that no stale
            ' structure for the altered table is kept there.
            TabellaCampi = Sistema.Tabella("SELECT * FROM so_fields WHERE eli=0")
            ElencoTabelleDB.Remove(Sistema.NomeSistema & "|" & NomeTabella)
        Catch ex As Exception
            errore.CodiceErrore = "E017"
            errore.MessaggioErrore = ex.Message
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Gives the default layout width for each field type. Two separate cases both give Quarto, and
    ''' any type not listed falls back to Totale.
    ''' </summary>
    Public Function LarghezzaDefaultCampo(ByVal Tipo As TipoCampo) As CCampo.TipLarghezza
        Dim Valore As CCampo.TipLarghezza
        Select Case Tipo
            Case TipoCampo.Pulsante
                Valore = CCampo.TipLarghezza.Ottavo
            Case TipoCampo.Nota, TipoCampo.Separatore, TipoCampo.Html
                Valore = CCampo.TipLarghezza.Totale
            Case TipoCampo.Testo, TipoCampo.Immagine, TipoCampo.Elenco, TipoCampo.Email, TipoCampo.SottoTabella, TipoCampo.PosizioneGeografica, TipoCampo.Link, TipoCampo.File, TipoCampo.RipartitoreValore, TipoCampo.Firma, TipoCampo.ElencoCheck, TipoCampo.ElencoUtenti
                Valore = CCampo.TipLarghezza.Mezzo
            Case TipoCampo.Valuta, TipoCampo.NumeroIntero, TipoCampo.NumeroVirgola, TipoCampo.NumeroInteroBIG, TipoCampo.Telefono, TipoCampo.ElencoStati
                Valore = CCampo.TipLarghezza.Quarto
            Case TipoCampo.Percentuale, TipoCampo.Colore, TipoCampo.ContatoreGlobale, TipoCampo.Data, TipoCampo.StatoDocumento, TipoCampo.Albero
                Valore = CCampo.TipLarghezza.Quarto
            Case TipoCampo.Check
                Valore = CCampo.TipLarghezza.Ottavo
            Case Else
                Valore = CCampo.TipLarghezza.Totale
        End Select
        Return Valore
    End Function

    ''' <summary>
    ''' Creates the UI control class that matches the field's type. Only Campo.TipoCampo is read;
    ''' the field itself is not passed to the control. NumeroIntero and NumeroInteroBIG share
    ''' CNumeroIntero.
    ''' </summary>
    Public Function CreaControlloCampo(ByVal Campo As CCampoControllo) As IControlloCampo
        Dim Controllo As IControlloCampo = Nothing
        Select Case Campo.TipoCampo
            Case TipoCampo.ElencoUtenti
                Controllo = New CElencoUtenti()
            Case TipoCampo.ElencoStati
                Controllo = New CElencoStati()
            Case TipoCampo.Telefono
                Controllo = New CTelefono()
            Case TipoCampo.File
                Controllo = New CFile()
            Case TipoCampo.Immagine
                Controllo = New CImmagine()
            Case TipoCampo.Firma
                Controllo = New CFirma()
            Case TipoCampo.PosizioneGeografica
                Controllo = New CPosizioneGeografica()
            Case TipoCampo.Link
                Controllo = New CLink()
            Case TipoCampo.Email
                Controllo = New CEmail()
            Case TipoCampo.StatoDocumento
                Controllo = New CStatoDocumento()
            Case TipoCampo.Albero
                Controllo = New CAlbero()
            Case TipoCampo.Colore
                Controllo = New CColore()
            Case TipoCampo.Testo
                Controllo = New CTesto()
            Case TipoCampo.Html
                Controllo = New CHtml()
            Case TipoCampo.RipartitoreValore
                Controllo = New CRipartitore()
            Case TipoCampo.Pulsante
                Controllo = New CPulsante()
            Case TipoCampo.Separatore
                Controllo = New CSeparatore()
            Case TipoCampo.NumeroIntero, TipoCampo.NumeroInteroBIG
                Controllo = New CNumeroIntero()
            Case TipoCampo.Valuta
                Controllo = New CValuta()
            Case TipoCampo.Check
                Controllo = New CCheck()
            Case TipoCampo.Elenco
                Controllo = New CElenco()
            Case TipoCampo.ElencoCheck
                Controllo = New CElencoCheck()
            Case TipoCampo.ContatoreGlobale
                Controllo = New CContatoreGlobale()
            Case TipoCampo.Nota
                Controllo = New CNota()
            Case TipoCampo.Percentuale
                Controllo = New CPercentuale()
            Case TipoCampo.NumeroVirgola
                Controllo = New CNumeroVirgola()
            Case TipoCampo.Data
                Controllo = New CDataV()
            Case TipoCampo.SottoTabella
                Controllo = New CSottoTabella()
            ' For an unknown type, a message box is shown and Nothing is returned, so callers must
            ' check the result before using it.
            Case Else
                NT.CBOX("Tipo campo " & Campo.TipoCampo.ToString & " non gestito (CreaControlloCampo)", FMessaggio.TipoPulsanti.OK, FMessaggio.TipoIcona.Errore, "OK")
                Return Nothing
        End Select
        Return Controllo
    End Function

    ''' <summary>
    ''' Turns a value into SQL literal text based on the .NET type of the column. Strings are
    ''' wrapped in single quotes, with any quote inside doubled, so O'Neil becomes 'O''Neil'. DBNull
    ''' becomes '' for strings and 0 for numbers.
    ''' </summary>
    Public Function PreparaCampoXSQL(ByVal Colonna As DataColumn, ByVal ValoreCampo As Object) As String
        Select Case Colonna.DataType.ToString
            Case "System.String"
                If IsDBNull(ValoreCampo) Then ValoreCampo = ""
                Return "'" & Replace(ValoreCampo, "'", "''") & "'"
            Case "System.Double", "System.Int32", "System.Single"
                If IsDBNull(ValoreCampo) Then ValoreCampo = 0
                ' Numbers are turned into text with the current culture, and any comma is then
                ' replaced by a dot. For example, 3,5 under a decimal-comma locale becomes 3.5.
                Return Replace(ValoreCampo.ToString, ",", ".")
            Case "System.Boolean"
                If ValoreCampo = True Then
                    Return "1"
                Else
                    Return "0"
                End If
            ' Column types not listed show a message box and return an empty string.
            Case Else
                NT.CBOX("Tipo di dati " & Colonna.DataType.ToString & " non gestito! (PreparaCampoXSQL)", FMessaggio.TipoPulsanti.OK, FMessaggio.TipoIcona.Errore, "OK")
                Return ""
        End Select
    End Function

    ''' <summary>
    ''' Replaces DBNull with a default for the field type: "" for text-like types and buttons, 0 for
    ''' numeric types and colours. A date becomes Nothing instead of DBNull, and a Check value is
    ''' returned unchanged even when it is DBNull.
    ''' </summary>
    Public Function ControllaNull(ByVal Tipo As TipoCampo, ByVal ValoreCampo As Object) As Object
        Select Case Tipo
            Case TipoCampo.Pulsante
                If IsDBNull(ValoreCampo) Then ValoreCampo = ""
            Case TipoCampo.Testo, TipoCampo.Nota, TipoCampo.Immagine, TipoCampo.Separatore, TipoCampo.Elenco, TipoCampo.Email, TipoCampo.ContatoreGlobale, TipoCampo.SottoTabella, TipoCampo.StatoDocumento, TipoCampo.Albero, TipoCampo.PosizioneGeografica, TipoCampo.Link, TipoCampo.Telefono, TipoCampo.ElencoStati, TipoCampo.File, TipoCampo.RipartitoreValore, TipoCampo.Firma, TipoCampo.ElencoCheck, TipoCampo.ElencoUtenti, TipoCampo.Html
                If IsDBNull(ValoreCampo) Then ValoreCampo = ""
            Case TipoCampo.Percentuale, TipoCampo.Valuta, TipoCampo.Colore, TipoCampo.NumeroIntero, TipoCampo.NumeroVirgola, TipoCampo.NumeroInteroBIG
                If IsDBNull(ValoreCampo) Then ValoreCampo = 0
            Case TipoCampo.Data
                If Not IsDBNull(ValoreCampo) Then Return ValoreCampo
                Return Nothing
            Case TipoCampo.Check
                Return ValoreCampo
            ' For a type not listed, DBNull is not a String, so a DBNull value follows the Else
            ' path and comes back as 0.
            Case Else
                If TypeOf (ValoreCampo) Is String Then
                    If IsDBNull(ValoreCampo) Then Return ""
                Else
                    If IsDBNull(ValoreCampo) Then Return 0
                End If
        End Select
        Return ValoreCampo
    End Function

    ''' <summary>
    ''' Builds SQL literal text from the field type instead of the column type, and uses TipoDB only
    ''' to format dates. Colore is treated as a number here, which matches the INTEGER column
    ''' CreaCampoInTabella creates for it.
    ''' </summary>
    Public Function PreparaCampoXSQL(ByVal Tipo As TipoCampo, ByVal TipoDB As TipoDataBase, ByVal ValoreCampo As Object) As String
        Select Case Tipo
            Case TipoCampo.Pulsante
                If IsDBNull(ValoreCampo) Then ValoreCampo = ""
                Return "'" & Replace(ValoreCampo, "'", "''") & "'"
            Case TipoCampo.Testo, TipoCampo.Nota, TipoCampo.Immagine, TipoCampo.Separatore, TipoCampo.Elenco, TipoCampo.Email, TipoCampo.ContatoreGlobale, TipoCampo.SottoTabella, TipoCampo.StatoDocumento, TipoCampo.Albero, TipoCampo.PosizioneGeografica, TipoCampo.Link, TipoCampo.Telefono, TipoCampo.ElencoStati, TipoCampo.File, TipoCampo.RipartitoreValore, TipoCampo.Firma, TipoCampo.ElencoCheck, TipoCampo.ElencoUtenti, TipoCampo.Html
                If IsDBNull(ValoreCampo) Then ValoreCampo = ""
                Return "'" & Replace(ValoreCampo, "'", "''") & "'"
            Case TipoCampo.Check
                ' Check values are turned into 1 or 0 through CBool.
                If CBool(ValoreCampo) Then
                    Return "1"
                Else
                    Return "0"
                End If
            Case TipoCampo.Percentuale, TipoCampo.Valuta, TipoCampo.Colore, TipoCampo.NumeroIntero, TipoCampo.NumeroVirgola, TipoCampo.NumeroInteroBIG
                If IsDBNull(ValoreCampo) Then ValoreCampo = 0
                Return Replace(ValoreCampo.ToString, ",", ".")
            Case TipoCampo.Data
                ' Both Nothing and DBNull become an unquoted NULL, which fits the nullable
                ' DATETIME column. Other values are converted with CDate and formatted by
                ' NT.NDATASQL for the given database type.
                If IsNothing(ValoreCampo) Then
                    Return "NULL"
                ElseIf IsDBNull(ValoreCampo) Then
                    Return "NULL"
                Else
                    Return NT.NDATASQL(CDate(ValoreCampo), TipoDB)
                End If
            ' For a type not listed, the runtime type of the value decides whether it is quoted as
            ' text or written as a number.
            Case Else
                If TypeOf (ValoreCampo) Is String Then
                    If IsDBNull(ValoreCampo) Then ValoreCampo = ""
                    Return "'" & Replace(ValoreCampo, "'", "''") & "'"
                Else
                    If IsDBNull(ValoreCampo) Then ValoreCampo = 0
                    Return Replace(ValoreCampo.ToString, ",", ".")
                End If
        End Select
    End Function

End Class
