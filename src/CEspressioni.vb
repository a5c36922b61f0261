' Computes derived values for a record's detail fields and for rows of its tables. Expression text
' is stripped of spaces, RisolviFunzioni replaces each ROO, DAYS, HOURS, IF and SUM call with its
' result, recursing into arguments, and InserisciValoriCampi swaps [field], {field} and $constant
' placeholders for values. What remains is stored directly or, when it holds an arithmetic
' operator, evaluated with NCalc. JSON trigger rules copy values from an SQL result or composed
' text into target fields once their conditions pass. The caller's CampiCalcolati list, shared
' across triggers, tells them which targets earlier triggers already filled.
Imports NCalc

Class CEspressioni
    ''' <summary>
    ''' NCalc expression rebuilt for each evaluation by the calculation methods, Risolvi_ROO and
    ''' Risolvi_IF. A new Expression is assigned every time, so no parsed state carries over from
    ''' one formula to the next. WithEvents ties its EvaluateFunction event to
    ''' ValutazioneEspressione.
    ''' </summary>
    Private WithEvents Espressione As Expression

    ''' <summary>
    ''' Filled by CalcolaTriggerTabella with the target fields of the current trigger that were
    ''' already in CampiCalcolati. It is cleared at the start of each call, so afterwards it
    ''' describes only the last trigger processed.
    ''' </summary>
    Public AbbinamentiEseguiti As New List(Of String)

    ''' <summary>
    ''' Tells InserisciValoriCampi how to handle a placeholder whose name contains a dot when no
    ''' table row is given. Nessuna makes it an error, Somma replaces it with the sum of a column of
    ''' an additional table, and Condizione has no case there, so the placeholder stays in the text.
    ''' </summary>
    Public Enum TipoFunzione
        Nessuna
        Condizione
        Somma
    End Enum

    ''' <summary>
    ''' Fills the calculated columns of one table row from the table's expression list, in list
    ''' order. Because placeholders are read from the same row, a later expression sees values
    ''' already stored by earlier ones. Each entry gives the formula in "exp" and the target column
    ''' in "key", whose first and last characters are dropped, so "[TOTALE]" gives column TOTALE.
    ''' After a value is stored, the table's compiled script and then its LUA scripts for the
    ''' calculate-expressions event run with that row and field.
    ''' </summary>
    Public Function CalcolaEspressioniTabella(ByVal Tabella As CTabella, ByVal Riga As DataRow, ByRef errore As CPocketSell.CErrore) As Boolean
        Dim CampoEspressione As String = ""
        Dim CampoCalcolato As String = ""
        Dim StringaEspressione As String = ""

        ' errore is reset once here, not per expression. RisolviFunzioni resets it again for every
        ' entry, so an E086A set while evaluating one expression is cleared when the next
        ' expression is resolved.
        errore.Reset()

        Try
            '   elaboro le espressioni della tabella (colonne condizionate)
            For Each riga_espressione In Tabella.Espressioni
                '   prendo il campo calcolato da riempire
                CampoEspressione = Replace(riga_espressione("exp").ToString, " ", "")

                '   salvo l'originale da ritornare in caso di errore
                CampoCalcolato = CampoEspressione

                '   salvo il nome del campo
                StringaEspressione = Mid(riga_espressione("key").ToString, 2, Len(riga_espressione("key").ToString) - 2)

                '   risolvo tutte le funzioni e le sostituisco con il valore calcolato
                If RisolviEspressione(Tabella.Dettaglio, Tabella, Riga, CampoEspressione, errore) = False Then Return False
                ' Placeholders are replaced only after functions are resolved. With PerEspressione
                ' True any non-numeric field value becomes "0", so the text left for NCalc holds
                ' numbers and operators unless a $ constant inserts something else. For example,
                ' "[PREZZO]*[QTA]" with a row holding 4 and 3 becomes "4*3".
                If InserisciValoriCampi(Tabella.Dettaglio, Tabella, Riga, CampoEspressione, TipoFunzione.Nessuna, errore, False, True) = False Then Return False

                '   se non e' presente nessun operatore (+ - * / ^) eseguo gia il risultato della espressione
                If (CampoEspressione.Contains("+") = True) Or (CampoEspressione.Contains("-") = True) Or (CampoEspressione.Contains("*") = True) Or (CampoEspressione.Contains("/") = True) Or (CampoEspressione.Contains("^") = True) Then
                    '   risolvo l'espressione
                    Espressione = New Expression(Replace(CampoEspressione, ",", "."))
                    ' Commas are turned into dots before parsing, so a value written with a comma
                    ' decimal, such as "2,5*4", reaches NCalc as 2.5*4 and yields 10. Because "-"
                    ' alone counts as an operator, a plain negative number such as "-5" also goes
                    ' through NCalc rather than the direct path.
                    AddHandler Espressione.EvaluateFunction, AddressOf ValutazioneEspressione
                    ' NoCache makes NCalc parse this text afresh instead of reusing a cached parse
                    ' tree from an earlier formula with the same text.
                    Espressione.Options = EvaluateOptions.NoCache

                    Try
                        '   salvo il risultato
                        Riga(StringaEspressione) = Espressione.Evaluate

                    Catch ex As Exception
                        ' A failed evaluation does not stop the loop or change the return value.
                        ' The code is recorded, the target is cleared and the next expression is
                        ' processed. CalcolaEspressioniDettaglio instead ends on the same
                        ' exception.
                        errore.CodiceErrore = "E086A"
                        errore.MessaggioErrore = ex.Message & " (" & CampoCalcolato & ")"

                        ' The reset value is chosen from the runtime type of what the column
                        ' currently holds. A Double, Int32 or Single value gets 0; anything else,
                        ' including DBNull, gets an empty string.
                        Select Case Riga(StringaEspressione).GetType.ToString
                            Case "System.Double", "System.Int32", "System.Single"
                                Riga(StringaEspressione) = 0

                            Case Else
                                Riga(StringaEspressione) = ""

                        End Select

                    End Try

                Else
                    '   non contiene operatori
                    Select Case Riga(StringaEspressione).GetType.ToString
                        ' The numeric path depends on the value already stored in the row, so a
                        ' column still holding DBNull takes the Case Else path and receives the
                        ' text as is. Val reads the leading number with a dot decimal: "7" gives
                        ' 7, and text that does not start with a number gives 0.
                        Case "System.Double", "System.Int32", "System.Single"
                            '   salvo il risultato
                            Riga(StringaEspressione) = Val(CampoEspressione)

                            '   risolvo gli eventuali modificatori
                            If Tabella.ListaModificatori.ContainsKey(StringaEspressione) AndAlso Riga(Tabella.ListaModificatori(StringaEspressione)) <> "" Then
                                ' ListaModificatori maps this column to another column whose text
                                ' lists modifiers. When that text is not empty, the value just
                                ' stored is passed through RisolviModificatori; for example, 100
                                ' with "10" becomes 90.
                                Riga(StringaEspressione) = RisolviModificatori(Riga(StringaEspressione), Riga(Tabella.ListaModificatori(StringaEspressione)))
                            End If

                        ' Non-numeric columns receive the resolved text without any evaluation.
                        Case Else
                            '   salvo il risultato
                            Riga(StringaEspressione) = CampoEspressione

                    End Select

                End If

                '   eseguo lo script
                If NT.Sistema.IndiceScript.ContainsKey(Tabella.NomeTabella & "-" & ScriptManager.EventTriggered.OnCalculateExpressions) = True Then
                    ' Script lookups use the table name, a dash and the event value as key. The
                    ' compiled script runs first, once per expression, with this row and the field
                    ' of the current target. A False result only shows the message, and the loop
                    ' goes on.
                    Dim espr As IScript = NT.Sistema.IndiceScript(Tabella.NomeTabella & "-" & ScriptManager.EventTriggered.OnCalculateExpressions)

                    If espr.Execute(FM, NT, DB, Me, Riga, Tabella.ElencoCampi(StringaEspressione), errore) = False Then FM.VisualizzaErrore(errore.MessaggioErrore)
                End If

                '   gestione LUA
                If NT.Sistema.IndiceScriptLUA.ContainsKey(Tabella.NomeTabella & "-" & ScriptManager.EventTriggered.OnCalculateExpressions) = True Then
                    ' Every LUA script registered under the same key runs after the compiled one.
                    ' The globals tableview, datarow and datafield are pointed at the current
                    ' table, row and target field before each run, so a script sees the expression
                    ' just stored. An error is shown and the next script still runs.
                    For Each espressione_lua In NT.Sistema.IndiceScriptLUA(Tabella.NomeTabella & "-" & ScriptManager.EventTriggered.OnCalculateExpressions)
                        CType(espressione_lua.Script.Globals("tableview"), CLUA.TableView).Tabella = Tabella
                        CType(espressione_lua.Script.Globals("datarow"), CLUA.DataRow).Riga = Riga
                        CType(espressione_lua.Script.Globals("datafield"), CLUA.DataField).Campo = Tabella.ElencoCampi(StringaEspressione)

                        If LUA.Esegui(espressione_lua, errore, True) = False Then FM.VisualizzaErrore(errore.MessaggioErrore)
                    Next
                End If

            Next

        Catch ex As Exception
            ' Any exception escaping the loop, such as a key naming a missing column, ends the
            ' method. CampoEspressione may already hold the substituted text while CampoCalcolato
            ' keeps the formula as read, so both appear in the message.
            errore.CodiceErrore = "E086"
            errore.MessaggioErrore = ex.Message & " - " & CampoEspressione & " - " & CampoCalcolato
            Return False

        End Try

        Return True

    End Function

    ''' <summary>
    ''' Handler for NCalc's custom-function event. Its body is empty, so it sets no result for any
    ''' function name or arguments NCalc passes to it.
    ''' </summary>
    Private Sub ValutazioneEspressione(ByVal name As String, ByVal args As FunctionArgs) Handles Espressione.EvaluateFunction
    End Sub

    ''' <summary>
    ''' Applies a list of modifiers, separated by spaces or signs, to a value in order, each acting
    ''' on the result of the previous one, so percentages compound. A bare number or a "+n" token
    ''' lowers the value by n percent, and a "-n" token raises it by n percent. "PPn" raises and
    ''' "PMn" lowers by n percent, and "VVn" replaces the value with n. Example: 100 with "10+5"
    ''' splits into "10" and "+5", giving 100 - 10 = 90 and then 90 - 4.5 = 85.5.
    ''' </summary>
    Public Function RisolviModificatori(ByVal ValoreIniziale As Single, ByVal Modificatori As String) As Single
        Dim Riga As String

        Try
            ' A space is put before every sign so that "10+5-2" splits into "10", "+5" and "-2".
            ' Tokens left empty by double spaces are neither numeric nor match any prefix, so they
            ' change nothing.
            Modificatori = Replace(Modificatori, "+", " +")
            Modificatori = Replace(Modificatori, "-", " -")
            Dim variabili As String() = Split(Modificatori, " ")

            For Each Riga In variabili
                ' Commas become dots so that Val, which only reads a dot decimal, takes "2,5" as
                ' 2.5 rather than 2.
                Riga = Replace(Riga, ",", ".")

                '   Modifiche singole (solo valore numerico o percentuale +%)
                If IsNumeric(Riga) = True And Mid(Riga, 1, 1) <> "+" And Mid(Riga, 1, 1) <> "-" Then
                    ' A token counts here only if it is numeric and unsigned. A signed token is
                    ' handled by the next Select instead, so it is not applied twice.
                    ValoreIniziale -= (ValoreIniziale / 100) * Val(Riga)
                End If
                Select Case Mid(Riga, 1, 1)
                    Case "+"
                        If IsNumeric(Mid(Riga, 2)) = True Then
                            ValoreIniziale -= (ValoreIniziale / 100) * Val(Mid(Riga, 2))
                        End If
                    ' The minus sign raises the value: 200 with "-10" gives 200 + 20 = 220.
                    Case "-"
                        If IsNumeric(Mid(Riga, 2)) = True Then
                            ValoreIniziale += (ValoreIniziale / 100) * Val(Mid(Riga, 2))
                        End If
                End Select

                '   Modifiche doppie (modificatore +**%)
                Select Case Mid(Riga, 1, 2)
                    ' The two-letter prefixes are checked for every token, after the one-character
                    ' checks. Val reads the digits after the prefix, so "PP10" on 50 gives 55, and
                    ' "VV30" sets 30 whatever came before, with later tokens acting on 30.
                    Case "PP"
                        ValoreIniziale += (ValoreIniziale / 100) * Val(Mid(Riga, 3))
                    Case "PM"
                        ValoreIniziale -= (ValoreIniziale / 100) * Val(Mid(Riga, 3))
                    Case "VV"
                        ValoreIniziale = Val(Mid(Riga, 3))
                End Select
            Next

        Catch ex As Exception
        End Try

        ' Any exception is swallowed, so the caller gets the value as modified by the tokens
        ' processed up to that point.
        Return ValoreIniziale
    End Function

    ''' <summary>
    ''' funzione principale che elabora le condizioni che determinano la modifica o meno del dettaglio
    ''' </summary>
    ''' <param name="Trigger">paramtri d'ingresso di automatism</param>
    ''' <param name="Tabella">tabella in ingresso su cui sono aggiornati i valori</param>
    ''' <param name="Riga">riga della tabella coinvolta dalla modifica</param>
    ''' <param name="Dettaglio">dettaglio a cui appartiene la tabella</param>
    ''' <returns>esito dell'operazione</returns>
    Public Function CalcolaTriggerTabella(ByVal Trigger As Newtonsoft.Json.Linq.JObject, ByVal Tabella As CTabella, ByVal Riga As DataRow, ByVal Dettaglio As IDettaglio, ByRef CampiCalcolati As List(Of String), ByRef CampiSbiancati As List(Of String), ByRef errore As CPocketSell.CErrore) As Boolean
        ' The trigger is a JSON object with three parts: an "ABBI" array of mappings, each copying
        ' a FROM source into a TO field of the row; a "cond" array of tests on row fields that
        ' must all pass; and an "sql" query text that may be empty. CampiCalcolati and
        ' CampiSbiancati are shared with the caller across triggers. A field reached by a mapping
        ' goes into the first list and out of the second, while failed conditions, empty results
        ' or query errors add targets to the second.
        Dim StringaSQL As String = ""
        Dim CampoTo As String = ""
        Dim CampoFrom As String = ""
        Dim Valore As String = ""

        errore.Reset()

        Try
            Dim Calcolo As Boolean = True

            ' The table version skips the trigger only when every target is already computed. With
            ' two mappings of which one is in CampiCalcolati, the count 1 is below 2 and the
            ' trigger is evaluated; on the query path it then rewrites both targets. An empty ABBI
            ' array gives 0 >= 0, so such a trigger does nothing.
            AbbinamentiEseguiti.Clear()

            '   controllo che tutti gli abbinamenti non siano gia stati eseguiti (in tal caso salto la riga)
            For Each Campo As Newtonsoft.Json.Linq.JObject In Trigger("ABBI")
                CampoTo = NT.NPAR(Campo("TO").ToString)

                If CampiCalcolati.Contains(CampoTo) = True Then AbbinamentiEseguiti.Add(CampoTo)
            Next

            '   se tutti gli abbinamenti derivano gia da pregressi trigger non effettuo piu il calcolo
            If AbbinamentiEseguiti.Count >= Trigger("ABBI").Count Then Return True

            ' Conditions are ANDed: the first one that fails sets Calcolo to False and leaves the
            ' loop. A CO code with no matching Case is ignored, so it never blocks the trigger.
            ' Equality and Contains compare the field's text form from
            ' DB.ConvertiValoreRigaInStringa with the V1 text. The ordering tests compare the raw
            ' row value with NT.CONVI of V1 through late-bound comparison.
            If Trigger("cond").Count > 0 Then
                '   verifica delle condizioni
                For Each cond As Newtonsoft.Json.Linq.JObject In Trigger("cond")
                    Select Case CInt(cond("CO"))
                        Case CDati.TipoCondizione.UgualeA
                            If DB.ConvertiValoreRigaInStringa(NT.Sistema, Tabella.TabellaDati.Columns(NT.NPAR(cond("C").ToString)), Riga(NT.NPAR(cond("C").ToString)), True) <> cond("V1").ToString Then
                                Calcolo = False
                                Exit For
                            End If

                        Case CDati.TipoCondizione.DiversoDa
                            If DB.ConvertiValoreRigaInStringa(NT.Sistema, Tabella.TabellaDati.Columns(NT.NPAR(cond("C").ToString)), Riga(NT.NPAR(cond("C").ToString)), True) = cond("V1").ToString Then
                                Calcolo = False
                                Exit For
                            End If

                        Case CDati.TipoCondizione.StrettamenteMinoreDi
                            If Not (Riga(NT.NPAR(cond("C").ToString)) < NT.CONVI(cond("V1").ToString)) Then
                                Calcolo = False
                                Exit For
                            End If

                        Case CDati.TipoCondizione.MinoreUgualeDi
                            If Not (Riga(NT.NPAR(cond("C").ToString)) <= NT.CONVI(cond("V1").ToString)) Then
                                Calcolo = False
                                Exit For
                            End If

                        Case CDati.TipoCondizione.StrettamenteMaggioreDi
                            If Not (Riga(NT.NPAR(cond("C").ToString)) > NT.CONVI(cond("V1").ToString)) Then
                                Calcolo = False
                                Exit For
                            End If

                        Case CDati.TipoCondizione.MaggioreUgualeDi
                            If Not (Riga(NT.NPAR(cond("C").ToString)) >= NT.CONVI(cond("V1").ToString)) Then
                                Calcolo = False
                                Exit For
                            End If

                        ' Passes only when the value lies strictly between V1 and V2: with V1 = 10
                        ' and V2 = 20, the value 15 passes while 10 and 20 fail.
                        Case CDati.TipoCondizione.CompresoTra
                            If (Riga(NT.NPAR(cond("C").ToString)) <= NT.CONVI(cond("V1").ToString)) Or (Riga(NT.NPAR(cond("C").ToString)) >= NT.CONVI(cond("V2").ToString)) Then
                                Calcolo = False
                                Exit For
                            End If

                        ' Fails when the value lies strictly between V1 and V2. With V1 = 10 and
                        ' V2 = 20, the value 15 blocks the trigger, while 10, 20 or 25 let it
                        ' through.
                        Case CDati.TipoCondizione.StrettamenteCompreso
                            If (Riga(NT.NPAR(cond("C").ToString)) > NT.CONVI(cond("V1").ToString)) And (Riga(NT.NPAR(cond("C").ToString)) < NT.CONVI(cond("V2").ToString)) Then
                                Calcolo = False
                                Exit For
                            End If

                        Case CDati.TipoCondizione.Contiene
                            If DB.ConvertiValoreRigaInStringa(NT.Sistema, Tabella.TabellaDati.Columns(NT.NPAR(cond("C").ToString)), Riga(NT.NPAR(cond("C").ToString)), True).Contains(cond("V1").ToString) = False Then
                                Calcolo = False
                                Exit For
                            End If

                    End Select
                Next
            End If

            ' A non-empty sql takes the query path. An empty one builds each target value from the
            ' row itself through DB.CreaAbbinamenti.
            If Calcolo = True Then
                StringaSQL = Trigger("sql").ToString

                If StringaSQL <> "" Then
                    '   formatto la stringa con i codici internazioni
                    If InserisciValoriCampi(Dettaglio, Tabella, Riga, StringaSQL, TipoFunzione.Nessuna, errore, True, False) = False Then Return False

                    '   aggiungo un order by automatico
                    If InStr(LCase(StringaSQL), "order") = 0 Then StringaSQL &= " order by ind"
                    ' Placeholders were substituted with PerSQL True, so field values go through
                    ' NT.CONVAP and non-numeric values are kept rather than zeroed. " order by
                    ' ind" is appended unless the lowered query contains "order" anywhere, even
                    ' inside another word; that ordering decides which row comes first.
                    Dim valore_sql As String = ""

                    Try
                        ' The query result feeds the mappings. Only its first row is used, since
                        ' the outer loop exits after one pass.
                        Dim tab As DataTable = NT.Sistema.Tabella(StringaSQL)
                        CampoFrom = ""
                        Valore = ""

                        If tab.Rows.Count > 0 Then
                            '   c'e' sicuramente il campo eseguo gli abbinamenti
                            For Each righe As DataRow In tab.Rows
                                For Each Campo As Newtonsoft.Json.Linq.JObject In Trigger("ABBI")
                                    CampoFrom = Campo("FROM").ToString
                                    CampoTo = NT.NPAR(Campo("TO").ToString)

                                    valore_sql = DB.CreaAbbinamenti(NT.Sistema, righe, CampoFrom, False)

                                    ' The conversion follows the type of the value the target
                                    ' already holds. A Double gets Val of the text; anything else,
                                    ' including DBNull, gets the text itself.
                                    If TypeOf (Riga(CampoTo)) Is Double Then
                                        Riga(CampoTo) = Val(valore_sql)

                                    Else
                                        Riga(CampoTo) = valore_sql

                                    End If

                                    ' Each write is reported to the table with CambioValoriRiga.
                                    ' The name is appended to CampiCalcolati even if already
                                    ' present, and it is taken off the blanking list.
                                    Tabella.CambioValoriRiga(Tabella.ElencoCampi(CampoTo), Riga, True)

                                    CampiCalcolati.Add(CampoTo)
                                    If CampiSbiancati.Contains(CampoTo) = True Then CampiSbiancati.Remove(CampoTo)
                                Next

                                Exit For
                            Next

                        Else
                            ' With no rows the row is left unchanged. Targets neither filled nor
                            ' already queued are added to CampiSbiancati, so this branch adds no
                            ' duplicates to the caller's list.
                            For Each Campo As Newtonsoft.Json.Linq.JObject In Trigger("ABBI")
                                CampoTo = NT.NPAR(Campo("TO").ToString)
                                If CampiCalcolati.Contains(CampoTo) = False And CampiSbiancati.Contains(CampoTo) = False Then CampiSbiancati.Add(CampoTo)
                            Next

                        End If

                    Catch ex As Exception
                        '   se non carica i dati sbianco
                        For Each Campo As Newtonsoft.Json.Linq.JObject In Trigger("ABBI")
                            ' When the query throws, every target is queued for blanking, even one
                            ' already in CampiCalcolati or CampiSbiancati.
                            CampoTo = NT.NPAR(Campo("TO").ToString)

                            CampiSbiancati.Add(CampoTo)
                        Next

                    End Try

                Else
                    '   Parametro non e' una query ma e' composizione di informazioni
                    Dim ValoreAbbinamento As String = ""
                    Dim ValoreConverito As String = ""
                    CampoFrom = ""

                    For Each Campo As Newtonsoft.Json.Linq.JObject In Trigger("ABBI")
                        ' On the composition path, each target not yet computed receives the text
                        ' DB.CreaAbbinamenti builds from FROM using this table and row. Numeric
                        ' targets take Val of it after commas become dots, so "12,50" stores 12.5.
                        CampoTo = NT.NPAR(Campo("TO").ToString)
                        CampoFrom = Campo("FROM").ToString

                        If CampiCalcolati.Contains(CampoTo) = False Then
                            ValoreAbbinamento = DB.CreaAbbinamenti(NT.Sistema, Tabella, Riga, CampoFrom)
                            If TypeOf (Riga(CampoTo)) Is Double Then
                                Try
                                    Riga(CampoTo) = Val(Replace(ValoreAbbinamento, ",", "."))
                                Catch ex As Exception
                                    Riga(CampoTo) = 0
                                End Try
                            Else
                                Riga(CampoTo) = ValoreAbbinamento
                            End If

                            Tabella.CambioValoriRiga(Tabella.ElencoCampi(CampoTo), Riga, True)

                            CampiCalcolati.Add(CampoTo)
                            If CampiSbiancati.Contains(CampoTo) = True Then CampiSbiancati.Remove(CampoTo)
                        End If
                    Next
                End If

            Else
                '   condizioni non verificate, sbianco i campi
                For Each Campo As Newtonsoft.Json.Linq.JObject In Trigger("ABBI")
                    ' Failed conditions queue every target for blanking without writing the row.
                    ' Targets already computed by other triggers are queued as well.
                    CampoTo = NT.NPAR(Campo("TO").ToString)

                    CampiSbiancati.Add(CampoTo)
                Next
            End If

        Catch ex As Exception
            ' Any exception, such as a FROM or TO naming a missing column, ends the trigger with
            ' E087.
            errore.CodiceErrore = "E087"
            errore.MessaggioErrore = ex.Message
            Return False
        End Try

        Return True

    End Function

    ''' <summary>
    ''' funzione principale che elabora le condizioni che determinano la modifica o meno del dettaglio
    ''' </summary>
    ''' <param name="Trigger">paramtri d'ingresso di automatism</param>
    ''' <param name="Dettaglio">dettaglio coinvolto</param>
    ''' <returns>esito dell'operazione</returns>
    Public Function CalcolaTriggerDettaglio(ByVal Trigger As Newtonsoft.Json.Linq.JObject, ByVal Dettaglio As IDettaglio, ByRef CampiCalcolati As List(Of String), ByRef errore As CPocketSell.CErrore) As Boolean
        ' Uses the same rule format as CalcolaTriggerTabella, applied to the fields of a detail
        ' through ElencoCampi instead of a table row. The order differs: conditions are tested
        ' first, and the trigger then runs if at least one target is still missing from
        ' CampiCalcolati. A target is added to CampiCalcolati only when a value actually came from
        ' the query or composition. Defaults written for empty or failed queries leave the name
        ' free for a later trigger.
        Dim StringaSQL As String = ""
        Dim CampoTo As String = ""
        Dim CampoFrom As String = ""
        Dim Valore As String = ""

        errore.Reset()

        Try
            Dim Calcolo As Boolean = True

            ' Field values are read with the indexer argument False, the same form used when they
            ' are written below. Text comparisons use DB.ConvertiValoreCampoInStringa; ordering
            ' tests compare the raw value with NT.CONVI of V1 or V2.
            If Trigger("cond").Count > 0 Then
                '   verifica delle condizioni
                For Each cond As Newtonsoft.Json.Linq.JObject In Trigger("cond")
                    Select Case CInt(cond("CO"))
                        Case CDati.TipoCondizione.UgualeA
                            If DB.ConvertiValoreCampoInStringa(NT.Sistema, Dettaglio.ElencoCampi(NT.NPAR(cond("C").ToString)), Dettaglio.ElencoCampi(NT.NPAR(cond("C").ToString))(False), True) <> cond("V1").ToString Then
                                Calcolo = False
                                Exit For
                            End If

                        Case CDati.TipoCondizione.DiversoDa
                            If DB.ConvertiValoreCampoInStringa(NT.Sistema, Dettaglio.ElencoCampi(NT.NPAR(cond("C").ToString)), Dettaglio.ElencoCampi(NT.NPAR(cond("C").ToString))(False), True) = cond("V1").ToString Then
                                Calcolo = False
                                Exit For
                            End If

                        Case CDati.TipoCondizione.StrettamenteMinoreDi
                            If Not (Dettaglio.ElencoCampi(NT.NPAR(cond("C").ToString))(False) < NT.CONVI(cond("V1").ToString)) Then
                                Calcolo = False
                                Exit For
                            End If

                        Case CDati.TipoCondizione.MinoreUgualeDi
                            If Not (Dettaglio.ElencoCampi(NT.NPAR(cond("C").ToString))(False) <= NT.CONVI(cond("V1").ToString)) Then
                                Calcolo = False
                                Exit For
                            End If

                        Case CDati.TipoCondizione.StrettamenteMaggioreDi
                            If Not (Dettaglio.ElencoCampi(NT.NPAR(cond("C").ToString))(False) > NT.CONVI(cond("V1").ToString)) Then
                                Calcolo = False
                                Exit For
                            End If

                        Case CDati.TipoCondizione.MaggioreUgualeDi
                            If Not (Dettaglio.ElencoCampi(NT.NPAR(cond("C").ToString))(False) >= NT.CONVI(cond("V1").ToString)) Then
                                Calcolo = False
                                Exit For
                            End If

                        Case CDati.TipoCondizione.CompresoTra
                            If (Dettaglio.ElencoCampi(NT.NPAR(cond("C").ToString))(False) <= NT.CONVI(cond("V1").ToString)) Or (Dettaglio.ElencoCampi(NT.NPAR(cond("C").ToString))(False) >= NT.CONVI(cond("V2").ToString)) Then
                                Calcolo = False
                                Exit For
                            End If

                        Case CDati.TipoCondizione.StrettamenteCompreso
                            If (Dettaglio.ElencoCampi(NT.NPAR(cond("C").ToString))(False) > NT.CONVI(cond("V1").ToString)) And (Dettaglio.ElencoCampi(NT.NPAR(cond("C").ToString))(False) < NT.CONVI(cond("V2").ToString)) Then
                                Calcolo = False
                                Exit For
                            End If

                        Case CDati.TipoCondizione.Contiene
                            If DB.ConvertiValoreCampoInStringa(NT.Sistema, Dettaglio.ElencoCampi(NT.NPAR(cond("C").ToString)), Dettaglio.ElencoCampi(NT.NPAR(cond("C").ToString))(False), True).Contains(cond("V1").ToString) = False Then
                                Calcolo = False
                                Exit For
                            End If

                    End Select
                Next
            End If

            '   se devo ancora calcolare lo faccio solo al primo giro (il calcolo restituisce tutto)
            If Calcolo = True Then
                ' Calcolo is reset and raised again only if some target is not yet in
                ' CampiCalcolati. When every target is already computed, the flow reaches the
                ' blanking branch, whose own check then leaves all of them untouched.
                Calcolo = False

                '    controllo che tutti gli abbinamenti non siano gia stati eseguiti (in tal caso salto la riga)
                For Each Campo As Newtonsoft.Json.Linq.JObject In Trigger("ABBI")
                    CampoTo = NT.NPAR(Campo("TO").ToString)

                    If CampiCalcolati.Contains(CampoTo) = False Then
                        Calcolo = True
                        Exit For
                    End If
                Next
            End If

            '   solo al primo giro eseguo il calcolo, cosi mi popola gia' tutti i risultati
            If Calcolo = True Then
                StringaSQL = Trigger("sql").ToString

                If StringaSQL <> "" Then
                    '   formatto la stringa con i codici internazioni
                    If InserisciValoriCampi(Dettaglio, Nothing, Nothing, StringaSQL, TipoFunzione.Nessuna, errore, True, False) = False Then Return False

                    '   aggiungo un order by automatico
                    If InStr(LCase(StringaSQL), "order") = 0 Then StringaSQL &= " order by ind"
                    ' No table is passed to the substitution, so only [field] and $ placeholders
                    ' are replaced from the detail. A dotted name makes the call fail under
                    ' TipoFunzione.Nessuna, and {field} placeholders remain in the query text.
                    Dim valore_sql As String = ""

                    Try
                        Dim tab As DataTable = NT.Sistema.Tabella(StringaSQL)
                        CampoFrom = ""
                        Valore = ""

                        If tab.Rows.Count > 0 Then
                            '   c'e' sicuramente il campo eseguo gli abbinamenti
                            For Each riga As DataRow In tab.Rows
                                For Each Campo As Newtonsoft.Json.Linq.JObject In Trigger("ABBI")
                                    CampoFrom = Campo("FROM").ToString
                                    CampoTo = NT.NPAR(Campo("TO").ToString)

                                    ' The value is always taken from tab.Rows(0), and the outer
                                    ' loop exits after one pass. So the first row under the
                                    ' query's ordering supplies every mapping.
                                    valore_sql = DB.CreaAbbinamenti(NT.Sistema, tab.Rows(0), CampoFrom, False)

                                    ' Targets already computed by an earlier trigger are kept. The
                                    ' others get the value in the field and, when one exists, in
                                    ' its control, and then CambioValoreCampo is called.
                                    If CampiCalcolati.Contains(CampoTo) = False Then
                                        Dettaglio.ElencoCampi(CampoTo)(False) = valore_sql
                                        If IsNothing(Dettaglio.ElencoCampi(CampoTo).Controllo) = False Then Dettaglio.ElencoCampi(CampoTo).Controllo(False) = valore_sql

                                        Dettaglio.CambioValoreCampo(Dettaglio.ElencoCampi(CampoTo))
                                        CampiCalcolati.Add(CampoTo)
                                    End If
                                Next

                                Exit For
                            Next

                        Else
                            '   se mi manca il campo da calcolare lo setto al valore di default
                            For Each Campo As Newtonsoft.Json.Linq.JObject In Trigger("ABBI")
                                CampoTo = NT.NPAR(Campo("TO").ToString)

                                If CampiCalcolati.Contains(CampoTo) = False Then
                                    ' An empty result writes the default for the field's type,
                                    ' from DB.ValoreDefaultCampo, into the field and its control.
                                    ' The name is not added to CampiCalcolati.
                                    Dettaglio.ElencoCampi(CampoTo)(False) = DB.ValoreDefaultCampo(Dettaglio.ElencoCampi(CampoTo).TipoCampo)
                                    If IsNothing(Dettaglio.ElencoCampi(CampoTo).Controllo) = False Then Dettaglio.ElencoCampi(CampoTo).Controllo(False) = Dettaglio.ElencoCampi(CampoTo)(False)

                                    Dettaglio.CambioValoreCampo(Dettaglio.ElencoCampi(CampoTo))
                                End If
                            Next

                        End If

                    Catch ex As Exception
                        '   se non carica i dati sbianco
                        For Each Campo As Newtonsoft.Json.Linq.JObject In Trigger("ABBI")
                            ' A query that throws is treated like an empty result.
                            CampoTo = NT.NPAR(Campo("TO").ToString)

                            If CampiCalcolati.Contains(CampoTo) = False Then
                                Dettaglio.ElencoCampi(CampoTo)(False) = DB.ValoreDefaultCampo(Dettaglio.ElencoCampi(CampoTo).TipoCampo)
                                If IsNothing(Dettaglio.ElencoCampi(CampoTo).Controllo) = False Then Dettaglio.ElencoCampi(CampoTo).Controllo(False) = Dettaglio.ElencoCampi(CampoTo)(False)

                                Dettaglio.CambioValoreCampo(Dettaglio.ElencoCampi(CampoTo))
                            End If
                        Next

                    End Try

                Else
                    '   Parametro non e' una query ma e' composizione di informazioni
                    Dim ValoreAbbinamento As String = ""
                    Dim ValoreConverito As String = ""
                    CampoFrom = ""

                    For Each Campo As Newtonsoft.Json.Linq.JObject In Trigger("ABBI")
                        ' On the composition path, the text built by DB.CreaAbbinamenti from FROM
                        ' and the detail is stored as is. There is no numeric conversion, unlike
                        ' the table version.
                        CampoTo = NT.NPAR(Campo("TO").ToString)
                        CampoFrom = Campo("FROM").ToString

                        If CampiCalcolati.Contains(CampoTo) = False Then
                            ValoreAbbinamento = DB.CreaAbbinamenti(NT.Sistema, Dettaglio, CampoFrom)

                            Dettaglio.ElencoCampi(CampoTo)(False) = ValoreAbbinamento
                            If IsNothing(Dettaglio.ElencoCampi(CampoTo).Controllo) = False Then Dettaglio.ElencoCampi(CampoTo).Controllo(False) = Dettaglio.ElencoCampi(CampoTo)(False)
                            Dettaglio.CambioValoreCampo(Dettaglio.ElencoCampi(CampoTo))
                            CampiCalcolati.Add(CampoTo)
                        End If
                    Next
                End If

            Else
                '   se devo sbiancare il campo in questione
                '   controllo che l'abbinamento da sbiancare non sia tra quelli di sbiancatura che ho gia verificato
                For Each Campo As Newtonsoft.Json.Linq.JObject In Trigger("ABBI")
                    ' Blanking writes defaults only to targets not already computed. Unlike the
                    ' paths above, it neither calls CambioValoreCampo nor adds to CampiCalcolati.
                    Dim CampoToSbiancare As String = NT.NPAR(Campo("TO").ToString)

                    If CampiCalcolati.Contains(CampoToSbiancare) = False Then
                        Dettaglio.ElencoCampi(CampoToSbiancare)(False) = DB.ValoreDefaultCampo(Dettaglio.ElencoCampi(CampoToSbiancare).TipoCampo)
                        If IsNothing(Dettaglio.ElencoCampi(CampoToSbiancare).Controllo) = False Then Dettaglio.ElencoCampi(CampoToSbiancare).Controllo(False) = Dettaglio.ElencoCampi(CampoToSbiancare)(False)
                    End If
                Next
            End If

        Catch ex As Exception
            ' Any exception, such as a TO naming a field absent from ElencoCampi, ends the trigger
            ' with E088.
            errore.CodiceErrore = "E088"
            errore.MessaggioErrore = ex.Message
            Return False
        End Try

        Return True

    End Function

    ''' <summary>
    ''' Detail counterpart of CalcolaEspressioniTabella: it resolves each expression of the detail
    ''' and writes the result into the field named by "key" without its first and last characters.
    ''' It differs in three ways. The separator replaced is NT.SeparatoreDecimale rather than a
    ''' fixed comma. An NCalc exception is not caught per expression, so it stops the remaining ones
    ''' with E089. No scripts run.
    ''' </summary>
    Public Function CalcolaEspressioniDettaglio(ByVal Dettaglio As IDettaglio, ByRef errore As CPocketSell.CErrore) As Boolean
        Dim CampoEspressione As String = ""
        Dim CampoCalcolato As String = ""
        Dim StringaEspressione As String = ""

        errore.Reset()

        Try
            '   elaboro le espressioni del dettaglio (colonne condizionate)
            For Each riga_espressione In Dettaglio.Espressioni
                '   prendo il campo calcolato da riempire
                CampoEspressione = Replace(riga_espressione("exp").ToString, " ", "")

                '   salvo l'originale da ritornare in caso di errore
                CampoCalcolato = CampoEspressione

                '   salvo il nome del campo
                StringaEspressione = Mid(riga_espressione("key").ToString, 2, Len(riga_espressione("key").ToString) - 2)

                '   risolvo tutte le funzioni e le sostituisco con il valore calcolato
                If RisolviEspressione(Dettaglio, Nothing, Nothing, CampoEspressione, errore) = False Then Return False
                ' Without a table, [field] placeholders read detail fields and non-numeric values
                ' become "0", while {field} placeholders are left as they are.
                If InserisciValoriCampi(Dettaglio, Nothing, Nothing, CampoEspressione, TipoFunzione.Nessuna, errore, False, True) = False Then Return False

                ' Risultato stays an Object because NCalc may return a number or a boolean, while
                ' the no-operator path leaves a string. Text without operators is only normalised,
                ' so "12,5" becomes the string "12.5" when the separator is a comma.
                Dim Risultato As Object = Nothing

                '   se non e' presente nessun operatore (+ - * / ^) eseguo gia' il risultato della espressione
                If (CampoEspressione.Contains("+") = True) Or (CampoEspressione.Contains("-") = True) Or (CampoEspressione.Contains("*") = True) Or (CampoEspressione.Contains("/") = True) Or (CampoEspressione.Contains("^") = True) Then
                    '   risolvo l'espressione
                    Espressione = New Expression(Replace(CampoEspressione, NT.SeparatoreDecimale, "."))
                    ' With SeparatoreDecimale "," the text "2,5*4" is parsed as 2.5*4 and yields
                    ' 10.
                    AddHandler Espressione.EvaluateFunction, AddressOf ValutazioneEspressione
                    Espressione.Options = EvaluateOptions.NoCache

                    '   salvo il risultato
                    Risultato = Espressione.Evaluate()

                Else
                    '   non contiene operatori
                    Risultato = Replace(CampoEspressione, NT.SeparatoreDecimale, ".")

                End If

                ' Keys not among the detail's fields are skipped without an error.
                If Dettaglio.ElencoCampi.ContainsKey(StringaEspressione) = True Then
                    '   salvo il risultato
                    Dettaglio.ElencoCampi(StringaEspressione)(False) = Risultato
                    ' When the field has a control, a numeric-looking result is turned into a
                    ' number with Val and written through the indexer with True and to the
                    ' control. The value written with False just before keeps the original object.
                    If IsNothing(Dettaglio.ElencoCampi(StringaEspressione).Controllo) = False Then
                        If IsNumeric(Risultato) = True Then Risultato = Val(Risultato)
                        Dettaglio.ElencoCampi(StringaEspressione)(True) = Risultato
                        Dettaglio.ElencoCampi(StringaEspressione).Controllo(True) = Risultato
                    End If

                    ' CambioValoreCampo is called for every stored result, with or without a
                    ' control.
                    Dettaglio.CambioValoreCampo(Dettaglio.ElencoCampi(StringaEspressione))
                End If

            Next

        Catch ex As Exception
            errore.CodiceErrore = "E089"
            errore.MessaggioErrore = ex.Message & " | " & CampoEspressione & " | " & CampoCalcolato
            Return False

        End Try

        Return True

    End Function

    ''' <summary>
    ''' Entry point used by the calculation methods and by every Risolvi_ function on its own
    ''' arguments. This recursion is how nested calls such as ROO(SUM(...)) compute the inner call
    ''' before the outer one. It only delegates to RisolviFunzioni.
    ''' </summary>
    Public Function RisolviEspressione(ByVal Dettaglio As IDettaglio, ByVal Tabella As CTabella, ByVal Riga As DataRow, ByRef Espressione As String, ByRef errore As CPocketSell.CErrore) As Boolean
        '   eseguo l'interpretazione della funzione
        If RisolviFunzioni(Dettaglio, Tabella, Riga, Espressione, errore) = False Then Return False

        Return True

    End Function

    ''' <summary>
    ''' Rewrites Espressione in place. Each function call, found by the regex as a run of letters
    ''' followed by "(", is replaced with the text its Risolvi_ function leaves in the argument
    ''' string. After each replacement the search restarts from the start of the new text, so calls
    ''' are handled left to right until no match remains. A name with no matching Case keeps its raw
    ''' argument text and loses only the name and parentheses, so "ABS(5)" becomes "5".
    ''' </summary>
    Public Function RisolviFunzioni(ByVal Dettaglio As IDettaglio, ByVal Tabella As CTabella, ByVal Riga As DataRow, ByRef Espressione As String, ByRef errore As CPocketSell.CErrore) As Boolean
        Dim ParteModificata As String = ""

        errore.Reset()

        Try
            '   elimino eventuali spazi inseriti dall'utente
            Espressione = Replace(Espressione, " ", "")

            '   trovo tutte le funzioni
            Dim TrovaFunzione As New System.Text.RegularExpressions.Regex("[A-Za-z]+\(")
            Dim Pos As Integer = 0
            Dim Match As System.Text.RegularExpressions.Match = TrovaFunzione.Match(Espressione)

            '   scorro tutte le funzioni
            While Match.Success
                ParteModificata = Espressione.Substring(Match.Index, Match.Length)

                '   cerco l'inizio della funzione (parentesi aperta della funzione trovata)
                Dim PosAperta As Integer = Match.Index + Match.Length
                Dim NomeFunzione As String = UCase(Espressione.Substring(Match.Index, Match.Length - 1))

                '   trovo la fine della funzione (inizio = apertura, fine = parentesi chiuse per lo stesso numero di aperte)
                Dim Aperte As Integer = 0
                Dim PosChiusa As Integer = PosAperta

                ' Counting starts at 1 on the opening parenthesis and stops when the depth returns
                ' to 0, leaving PosChiusa one past the closing parenthesis. In "ROO(2.5)", "(" is
                ' at position 4 and ")" at 8, so PosChiusa ends at 9.
                Do
                    ' Running off the end leaves Aperte above 0, which the check below reports as
                    ' a malformed expression.
                    If PosChiusa > Espressione.Length Then Exit Do

                    Select Case Mid(Espressione, PosChiusa, 1)
                        Case "("
                            Aperte += 1
                        Case ")"
                            Aperte -= 1
                    End Select

                    PosChiusa += 1

                Loop While Aperte > 0

                ' Unbalanced parentheses return False with the translated message and the whole
                ' expression, and no error code is set. Otherwise the arguments are the text
                ' between the parentheses: with "(" at 4 and PosChiusa 9 in "ROO(2.5)", Mid from 5
                ' for 3 characters gives "2.5".
                If Aperte <> 0 Then
                    '   errore le parentesi non sono corrette
                    errore.MessaggioErrore = NT.TR("WRONGEXPRESSION") & " (" & Espressione & ")"
                    Return False
                End If

                '   trovo i parametri
                Dim StringaParam As String = Mid(Espressione, PosAperta + 1, PosChiusa - PosAperta - 2)

                '   richiamo la funzione appropriata
                Select Case NomeFunzione
                    ' Each resolver receives StringaParam by reference and replaces it with its
                    ' result text. A False return passes its error straight up.
                    Case "ROO"  '   round
                        If Risolvi_ROO(Dettaglio, Tabella, Riga, StringaParam, errore) = False Then Return False

                    Case "DAYS"   '   DAYS
                        If Risolvi_DAY(Dettaglio, Tabella, Riga, StringaParam, errore) = False Then Return False

                    Case "HOURS"   '   HOURS
                        If Risolvi_HOURS(Dettaglio, Tabella, Riga, StringaParam, errore) = False Then Return False

                    Case "IF"   '   if
                        If Risolvi_IF(Dettaglio, Tabella, Riga, StringaParam, errore) = False Then Return False

                    Case "SUM"
                        If Risolvi_SUM(Dettaglio, Tabella, Riga, StringaParam, errore) = False Then Return False
                End Select

                ' The call is spliced out: the text before Match.Index, then the result, then the
                ' text from PosChiusa - 1, which is the 0-based index just past the closing
                ' parenthesis. For "2*ROO(2.5)+1" that gives "2*", the result and "+1".
                ParteModificata = Espressione.Substring(Pos, Match.Index) & StringaParam & Espressione.Substring(PosAperta + 1 + PosChiusa - PosAperta - 2)

                '   tolgo gli spazi aggiunti
                Espressione = Replace(ParteModificata, " ", "")

                Match = TrovaFunzione.Match(Espressione)
            End While

        Catch ex As Exception
            errore.CodiceErrore = "E090"
            errore.MessaggioErrore = ex.Message
            Return False

        End Try

        Return True
    End Function

    ''' <summary>
    ''' Rounds its argument to two decimals. The argument is first resolved for nested functions and
    ''' its placeholders substituted with PerEspressione False, so non-numeric field text is kept. A
    ''' plain number is rounded directly; text with an arithmetic operator is evaluated with NCalc
    ''' and then rounded; anything else is left unchanged. The result passes through Single and is
    ''' written back as text with the current culture's formatting.
    ''' </summary>
    Public Function Risolvi_ROO(ByVal Dettaglio As IDettaglio, ByVal Tabella As CTabella, ByVal Riga As DataRow, ByRef Parametri As String, ByRef errore As CPocketSell.CErrore) As Boolean
        errore.Reset()

        Try
            If RisolviEspressione(Dettaglio, Tabella, Riga, Parametri, errore) = False Then Return False
            If InserisciValoriCampi(Dettaglio, Tabella, Riga, Parametri, TipoFunzione.Nessuna, errore, False, False) = False Then Return False

            If IsNumeric(Parametri) = True Then
                ' Commas become dots because Val only reads a dot decimal, so "3,14159" gives
                ' 3.14.
                Dim RisultatoRound As Single = Math.Round(Val(Replace(Parametri, ",", ".")), 2)

                Parametri = RisultatoRound

            Else
                '   calcolo il risultato e lo converto
                Dim Risultato As Single = 0.0

                If (Parametri.Contains("+") = True) Or (Parametri.Contains("-") = True) Or (Parametri.Contains("*") = True) Or (Parametri.Contains("/") = True) Or (Parametri.Contains("^") = True) Then
                    '   risolvo l'espressione
                    Espressione = New Expression(Replace(Parametri, ",", "."))
                    AddHandler Espressione.EvaluateFunction, AddressOf ValutazioneEspressione
                    Espressione.Options = EvaluateOptions.NoCache

                    '   salvo il risultato
                    Risultato = Espressione.Evaluate

                    ' The NCalc result is converted to Single before rounding; for example,
                    ' "2.5*3" gives 7.5.
                    Parametri = Math.Round(Risultato, 2)

                End If
            End If

        Catch ex As Exception
            errore.CodiceErrore = "E091A"
            errore.MessaggioErrore = ex.Message
            Return False
        End Try

        Return True

    End Function

    ''' <summary>
    ''' Adds up the values of a "|"-separated list. Arguments are resolved and substituted in Somma
    ''' mode, so without a table a dotted placeholder such as [TAB.COL] becomes that column's total
    ''' over an additional table. "1,5|2|3.25" sums to 6.75, and an entry Val cannot read counts as
    ''' 0.
    ''' </summary>
    Public Function Risolvi_SUM(ByVal Dettaglio As IDettaglio, ByVal Tabella As CTabella, ByVal Riga As DataRow, ByRef Parametri As String, ByRef errore As CPocketSell.CErrore) As Boolean
        errore.Reset()

        Try
            If RisolviEspressione(Dettaglio, Tabella, Riga, Parametri, errore) = False Then Return False
            If InserisciValoriCampi(Dettaglio, Tabella, Riga, Parametri, TipoFunzione.Somma, errore) = False Then Return False

            Dim ParametriSplit As String() = Split(Parametri, "|")
            Dim Somma As Double = 0
            For Each valore In ParametriSplit
                Somma += Val(Replace(valore, ",", "."))
            Next

            ' The total is turned into text and any comma into a dot, so the next NCalc or Val
            ' step reads it as a decimal whatever the culture.
            Parametri = Replace(Val(Somma).ToString, ",", ".")

        Catch ex As Exception
            errore.CodiceErrore = "E091"
            errore.MessaggioErrore = ex.Message
            Return False
        End Try

        Return True

    End Function

    ''' <summary>
    ''' Returns the hours from the second date to the first, given as "A:B", so a later B gives a
    ''' negative result. On a table row both dates are first truncated to the minute; on a detail
    ''' they are not, and the result is rounded to five decimals instead. Either side holding DBNull
    ''' gives "0". Example: A at 10:30 and B at 08:00 on the same day give "2.5".
    ''' </summary>
    Public Function Risolvi_HOURS(ByVal Dettaglio As IDettaglio, ByVal Tabella As CTabella, ByVal Riga As DataRow, ByRef Parametri As String, ByRef errore As CPocketSell.CErrore) As Boolean
        errore.Reset()

        Try
            ' Nested functions are resolved first, but placeholders are not substituted. Each part
            ' is passed through NT.NPAR and then used directly as a column or field name.
            If RisolviEspressione(Dettaglio, Tabella, Riga, Parametri, errore) = False Then Return False

            '   splitto dividendo i due parametri da cui estrarre la differenza di giorni
            Dim param() As String = Split(Parametri, ":")

            ' Exactly two parts are required, so "A:B:C" or text without a colon returns False
            ' with a translated message and no error code.
            If param.Count <> 2 Then
                errore.MessaggioErrore = NT.TR("WRONGEXPRESSION")
                Return False
            End If

            '   elimino eventuali spazi inseriti dall'utente
            param(0) = NT.NPAR(param(0))
            ' A row, when given, takes precedence over the detail. With neither, the method
            ' returns True and leaves the two names in the text.
            param(1) = NT.NPAR(param(1))

            '   se sono su tabella (riga) leggo i valori da li
            If IsNothing(Riga) = False Then
                '   leggo i parametri e li inserisco nella stringa
                If IsDBNull(Riga(param(0))) = True Then
                    Parametri = "0"
                    Return True
                End If
                If IsDBNull(Riga(param(1))) = True Then
                    Parametri = "0"
                    Return True
                End If

                '   ora eseguo CDate
                Dim ValoreParametro0 As Date = CDate(Riga(param(0)))
                Dim ValoreParametro1 As Date = CDate(Riga(param(1)))

                ' azzero i secondi
                ValoreParametro0 = New System.DateTime(ValoreParametro0.Year, ValoreParametro0.Month, ValoreParametro0.Day, ValoreParametro0.Hour, ValoreParametro0.Minute, 0)
                ' Dropping seconds on the row path means 10:30:59 minus 08:00:00 still gives
                ' exactly 2.5 hours.
                ValoreParametro1 = New System.DateTime(ValoreParametro1.Year, ValoreParametro1.Month, ValoreParametro1.Day, ValoreParametro1.Hour, ValoreParametro1.Minute, 0)

                '   e prendo la prima differenza disponibile (in giorni non arrotondati)
                Dim Differenza As TimeSpan = ValoreParametro0 - ValoreParametro1

                ' TotalHours is converted to text with the current culture, so commas are replaced
                ' with dots for the NCalc step that follows.
                Parametri = Replace(Differenza.TotalHours.ToString, ",", ".")

                Return True

            End If

            '   se sono su dettaglio (controllo)
            If IsNothing(Dettaglio) = False Then
                '   leggo i parametri e li inserisco nella stringa
                If IsDBNull(Dettaglio.ElencoCampi(param(0))(False)) = True Then
                    Parametri = "0"
                    Return True
                End If
                If IsDBNull(Dettaglio.ElencoCampi(param(1))(False)) = True Then
                    Parametri = "0"
                    Return True
                End If

                '   ora eseguo CDate
                Dim ValoreParametro0 As Date = CDate(Dettaglio.ElencoCampi(param(0))(False))
                Dim ValoreParametro1 As Date = CDate(Dettaglio.ElencoCampi(param(1))(False))

                '   e prendo la prima differenza disponibile (in giorni non arrotondati)
                Dim Differenza As TimeSpan = ValoreParametro0 - ValoreParametro1

                ' The detail path keeps seconds and rounds to five decimals, so a difference of 1
                ' hour and 20 seconds gives 1.00556.
                Parametri = Replace(Math.Round(Differenza.TotalHours, 5).ToString, ",", ".")

                Return True

            End If

        Catch ex As Exception
            errore.CodiceErrore = "E092A"
            errore.MessaggioErrore = ex.Message & " (" & Parametri & ")"
            Return False
        End Try

        ' Reached only when neither a row nor a detail is given.
        Return True


    End Function

    ''' <summary>
    ''' Works like Risolvi_HOURS, including the "A:B" form, the DBNull check and the truncation to
    ''' the minute on rows, but returns the difference in days as an unrounded fraction; for
    ''' example, 36 hours give 1.5. TotalDays is written with the current culture's decimal
    ''' separator, and no comma is replaced here.
    ''' </summary>
    Public Function Risolvi_DAY(ByVal Dettaglio As IDettaglio, ByVal Tabella As CTabella, ByVal Riga As DataRow, ByRef Parametri As String, ByRef errore As CPocketSell.CErrore) As Boolean
        errore.Reset()

        Try
            If RisolviEspressione(Dettaglio, Tabella, Riga, Parametri, errore) = False Then Return False

            '   splitto dividendo i due parametri da cui estrarre la differenza di giorni
            Dim param() As String = Split(Parametri, ":")

            If param.Count <> 2 Then
                errore.MessaggioErrore = NT.TR("WRONGEXPRESSION")
                Return False
            End If

            '   elimino eventuali spazi inseriti dall'utente
            param(0) = NT.NPAR(param(0))
            param(1) = NT.NPAR(param(1))

            '   se sono su tabella (riga) leggo i valori da li
            If IsNothing(Riga) = False Then
                '   leggo i parametri e li inserisco nella stringa
                If IsDBNull(Riga(param(0))) = True Then
                    Parametri = "0"
                    Return True
                End If
                If IsDBNull(Riga(param(1))) = True Then
                    Parametri = "0"
                    Return True
                End If

                '   ora eseguo CDate
                Dim ValoreParametro0 As Date = CDate(Riga(param(0)))
                Dim ValoreParametro1 As Date = CDate(Riga(param(1)))

                ' azzero i secondi
                ValoreParametro0 = New System.DateTime(ValoreParametro0.Year, ValoreParametro0.Month, ValoreParametro0.Day, ValoreParametro0.Hour, ValoreParametro0.Minute, 0)
                ValoreParametro1 = New System.DateTime(ValoreParametro1.Year, ValoreParametro1.Month, ValoreParametro1.Day, ValoreParametro1.Hour, ValoreParametro1.Minute, 0)

                '   e prendo la prima differenza disponibile (in giorni non arrotondati)
                Dim Differenza As TimeSpan = ValoreParametro0 - ValoreParametro1

                Parametri = Differenza.TotalDays.ToString

                Return True

            End If

            '   se sono su dettaglio (controllo)
            If IsNothing(Dettaglio) = False Then
                '   leggo i parametri e li inserisco nella stringa
                If IsDBNull(Dettaglio.ElencoCampi(param(0))(False)) = True Then
                    Parametri = "0"
                    Return True
                End If
                If IsDBNull(Dettaglio.ElencoCampi(param(1))(False)) = True Then
                    Parametri = "0"
                    Return True
                End If

                '   ora eseguo CDate
                Dim ValoreParametro0 As Date = CDate(Dettaglio.ElencoCampi(param(0))(False))
                Dim ValoreParametro1 As Date = CDate(Dettaglio.ElencoCampi(param(1))(False))

                '   e prendo la prima differenza disponibile (in giorni non arrotondati)
                Dim Differenza As TimeSpan = ValoreParametro0 - ValoreParametro1

                Parametri = Differenza.TotalDays.ToString

                Return True

            End If

        Catch ex As Exception
            errore.CodiceErrore = "E092B"
            errore.MessaggioErrore = ex.Message
            Return False
        End Try

        Return True

    End Function

    ''' <summary>
    ''' Chooses between two results from a condition written as "condition?then:else". Nested calls
    ''' are resolved first, which removes their own ? and : before the split, so only the outer ones
    ''' remain. Only the condition gets placeholders substituted; the chosen branch text is returned
    ''' as written. Example: "[QTA]&gt;10?5:0" with QTA 12 becomes "12&gt;10", which NCalc evaluates
    ''' to True, so the text becomes "5".
    ''' </summary>
    Public Function Risolvi_IF(ByVal Dettaglio As IDettaglio, ByVal Tabella As CTabella, ByVal Riga As DataRow, ByRef Parametri As String, ByRef errore As CPocketSell.CErrore) As Boolean
        errore.Reset()

        Try
            If RisolviEspressione(Dettaglio, Tabella, Riga, Parametri, errore) = False Then Return False

            '   splitto in condizione/risultato proteggendo quelle interne
            Dim CampiIf As String() = Split(Parametri, "?")

            ' More than one "?" left after resolving nested calls, or none, returns False with a
            ' translated message and no error code.
            If CampiIf.Count <> 2 Then
                errore.MessaggioErrore = NT.TR("WRONGIFCONDITION")
                Return False
            End If

            '   splitto la parte destra (risultato) nei 2 possibili casi
            Dim CampiCondizione As String() = Split(CampiIf(1), ":")

            ' The branches must contain exactly one ":", so a branch value that itself holds a
            ' colon is rejected.
            If CampiCondizione.Count <> 2 Then
                errore.MessaggioErrore = NT.TR("WRONGIFCONDITION")
                Return False
            End If

            Dim estratto As String = CampiIf(0)

            '   inserisco eventuali valori di campo
            If InserisciValoriCampi(Dettaglio, Tabella, Riga, estratto, TipoFunzione.Condizione, errore) = False Then Return False

            ' The condition is parsed as written, without the comma-to-dot replacement applied in
            ' the other evaluations. Its result is then compared with True through late binding.
            Espressione = New Expression(estratto)
            '   e valuto il risultato (istanzio l'espressione che con LUA non e' piu NCalcExpression)
            If Espressione.Evaluate = True Then
                '   e' verificata la condizione quindi scelgo il primo risultato (sostituisco tutta l'espressione)
                Parametri = CampiCondizione(0)
            Else
                '   non e' verificata la condizione quindi scelgo il secondo risultato (sostituisco tutta l'espressione)
                Parametri = CampiCondizione(1)
            End If

        Catch ex As Exception
            errore.CodiceErrore = "E092"
            errore.MessaggioErrore = ex.Message
            Return False
        End Try

        Return True

    End Function

    ''' <summary>
    ''' Replaces in Stringa every placeholder returned by NT.EstraiListaCondizioni, and the first
    ''' character chooses the source. "[" reads a column of the row, or a field of the detail when
    ''' no table is given. "{" reads a field of the detail, and "$" reads a constant from
    ''' DB.Costanti or else NT.CPARAMETRO. PerSQL passes values through NT.CONVAP, and
    ''' PerEspressione turns non-numeric values into "0". Detail fields that do not exist become
    ''' "0", while a missing row column raises an exception reported as E093.
    ''' </summary>
    Public Function InserisciValoriCampi(ByVal Dettaglio As IDettaglio, ByVal Tabella As CTabella, ByVal Riga As DataRow, ByRef Stringa As String, ByVal Funzione As TipoFunzione, ByRef errore As CPocketSell.CErrore, Optional PerSQL As Boolean = False, Optional PerEspressione As Boolean = True) As Boolean
        Dim NomeTabella As String = ""
        Dim NomeCampo As String = ""
        Dim Valore As String = ""

        Try
            '   estraggo la lista di campi da utilizzare nella query
            Dim ElencoCondizioni As List(Of String) = NT.EstraiListaCondizioni(Stringa)
            Dim CampoCondizione As String = ""
            Dim TipoCampoCondizione As String = ""

            For Each cond In ElencoCondizioni
                ' A "$" placeholder keeps everything after the sign; the others lose their first
                ' and last characters, so "[QTA]" names QTA and "{DATA}" names DATA. Each Replace
                ' covers every occurrence, so a repeated placeholder is fully handled on its first
                ' turn.
                TipoCampoCondizione = Mid(cond, 1, 1)

                If TipoCampoCondizione = "$" Then
                    CampoCondizione = Mid(cond, 2, Len(cond) - 1)
                Else
                    CampoCondizione = Mid(cond, 2, Len(cond) - 2)
                End If

                '   nel caso sia su riga sostituisco con il valore se esiste il campo
                If IsNothing(Tabella) = False Then
                    ' With a table, names are used as given, dots included. The dotted-name
                    ' handling below applies only without a table.
                    Select Case TipoCampoCondizione
                        Case "["     '   campo su tabella
                            'Espressione corrente
                            NomeTabella = "A"
                            NomeCampo = CampoCondizione

                            ' NomeTabella and NomeCampo only feed the E093 message, telling which
                            ' placeholder was being handled.
                            If PerSQL = False Then
                                Valore = DB.ConvertiValoreRigaInStringa(NT.Sistema, Tabella.TabellaDati.Columns(CampoCondizione), Riga(CampoCondizione), False)

                                If PerEspressione = True Then
                                    If IsNumeric(Valore) = False Then Valore = "0"
                                End If

                                Stringa = Replace(Stringa, cond, Valore)

                            Else
                                ' For SQL the converted value is not forced to a number; NT.CONVAP
                                ' is applied to it before insertion.
                                Stringa = Replace(Stringa, cond, NT.CONVAP(DB.ConvertiValoreRigaInStringa(NT.Sistema, Tabella.TabellaDati.Columns(CampoCondizione), Riga(CampoCondizione), False)))

                            End If

                        Case "{"    '   campo di un dettaglio
                            ' Without a detail, a {field} placeholder becomes "0".
                            If IsNothing(Dettaglio) = False Then
                                'Espressione corrente
                                NomeTabella = Dettaglio.NomeTabella
                                NomeCampo = CampoCondizione

                                If PerSQL = False Then
                                    If Dettaglio.ElencoCampi.ContainsKey(CampoCondizione) = True Then
                                        Valore = DB.ConvertiValoreCampoInStringa(NT.Sistema, Dettaglio.ElencoCampi(CampoCondizione), Dettaglio.ElencoCampi(CampoCondizione)(False), False)
                                        If PerEspressione = True Then
                                            If IsNumeric(Valore) = False Then Valore = "0"
                                        End If
                                        Stringa = Replace(Stringa, cond, Valore)
                                    Else
                                        Stringa = Replace(Stringa, cond, "0")
                                    End If
                                Else
                                    Stringa = Replace(Stringa, cond, If(Dettaglio.ElencoCampi.ContainsKey(CampoCondizione), NT.CONVAP(DB.ConvertiValoreCampoInStringa(NT.Sistema, Dettaglio.ElencoCampi(CampoCondizione), Dettaglio.ElencoCampi(CampoCondizione)(False), False)), "0"))
                                End If

                            Else
                                Stringa = Replace(Stringa, cond, "0")

                            End If

                        ' Constants are looked up with the full placeholder, sign included, first
                        ' in DB.Costanti and otherwise through NT.CPARAMETRO. Their values are
                        ' inserted without the PerSQL or PerEspressione treatment.
                        Case "$"    '   costante / parametro
                            '   cerco se esiste un parametro sulla tabella ANAG.INI
                            If DB.Costanti.ContainsKey(cond) = True Then
                                Stringa = Replace(Stringa, cond, DB.Costanti(cond))
                            Else
                                Stringa = Replace(Stringa, cond, NT.CPARAMETRO(cond))
                            End If

                    End Select

                Else
                    '   sono nell'estensione (controllo)
                    If InStr(CampoCondizione, ".") > 0 Then
                        ' Without a table, a dotted name refers to another table. Only Somma can
                        ' use it; Nessuna fails, and Condizione leaves the placeholder in place.
                        Select Case Funzione
                            Case TipoFunzione.Nessuna
                                'errore quindi esco subito
                                errore.MessaggioErrore = NT.TR("WRONGEXPRESSION") & " (" & Stringa & ")"
                                Return False

                            Case TipoFunzione.Somma
                                Dim campistr As String() = Split(CampoCondizione, ".")

                                If Dettaglio.TabelleAggiuntive.ContainsKey(campistr(0)) Then
                                    ' DataTable.Compute returns DBNull when there are no rows to
                                    ' sum, and that is turned into 0. For example, [RIGHE.IMPORTO]
                                    ' over rows holding 10 and 5 gives "15".
                                    Dim valore_campo As Object = Dettaglio.TabelleAggiuntive(campistr(0)).TabellaDati.Compute("SUM(" & campistr(1) & ")", String.Empty)

                                    If IsDBNull(valore_campo) Then valore_campo = 0
                                    Stringa = Replace(Stringa, cond, valore_campo.ToString, , , vbBinaryCompare)

                                Else
                                    Stringa = Replace(Stringa, cond, "0")

                                End If
                        End Select
                    Else
                        Select Case TipoCampoCondizione
                            Case "["     '   campo su tabella
                                ' Without a table, [field] reads the detail field, with NT.CONVAP
                                ' applied when PerSQL is set; a missing field becomes "0".
                                If Dettaglio.ElencoCampi.ContainsKey(CampoCondizione) = True Then
                                    Valore = DB.ConvertiValoreCampoInStringa(NT.Sistema, Dettaglio.ElencoCampi(CampoCondizione), Dettaglio.ElencoCampi(CampoCondizione)(False), False)
                                    If PerEspressione = True Then
                                        If IsNumeric(Valore) = False Then Valore = "0"
                                    End If
                                    Stringa = Replace(Stringa, cond, If(PerSQL, NT.CONVAP(Valore), Valore))
                                Else
                                    Stringa = Replace(Stringa, cond, "0")
                                End If

                            Case "$"    '   costante / parametro
                                '   cerco se esiste un parametro sulla tabella ANAG.INI
                                If DB.Costanti.ContainsKey(cond) = True Then
                                    Stringa = Replace(Stringa, cond, DB.Costanti(cond))
                                Else
                                    Stringa = Replace(Stringa, cond, NT.CPARAMETRO(cond))
                                End If

                        End Select
                    End If
                End If
            Next

        Catch ex As Exception
            errore.CodiceErrore = "E093"
            errore.MessaggioErrore = ex.Message & " (" & NomeTabella & " - " & NomeCampo & " - " & Stringa & ")"
            Return False
        End Try

        ' Special keys are replaced once, after all placeholders, and only when no exception or
        ' early return occurred.
        Stringa = DB.SostituizioneChiaviSpeciali(NT.Sistema, Stringa)

        Return True

    End Function

End Class
