' Collects the definition of one table from the system tables and returns it as a dictionary of
' three lists: "tables" (rows of so_tables), "fields" (rows of so_fields) and "sync_box" (related
' rows from so_counters, so_lists, schemes, prints and scripts, plus tree entries from
' EstraiAlbero). Tables reached through additional tables, TTYPE 4 rows tables and subtable fields
' are extracted by calling EstraiTabella again and merging their three lists into the caller's.
' The class-level TabelleEstratte list is shared across these recursive calls and stops a table or
' list from being extracted twice. A Nothing result from any step means failure, with details left
' in errore.
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

''' <summary>
''' Classe per la sincronizzazione con il server
''' </summary>
''' <remarks></remarks>
Partial Class CSincro

    Public Function EstraiTabella(Sistema As CSistema, NomeTabella As String, EsportazioneProfonda As Boolean, EsportazioneDati As Boolean, ByRef errore As CPocketSell.CErrore, Optional ISottoTabelle As Boolean = True, Optional IElenchi As Boolean = True, Optional ISchemi As Boolean = True, Optional IScript As Boolean = True, Optional IStampe As Boolean = True) As Dictionary(Of String, Object)
        ' Nested calls reset the same errore object, so when an inner call fails, its code and
        ' message are the ones the outer call leaves behind.
        errore.Reset()
        Try
            ' salvo nella lista temporanea le tabelle estratte per evitare che 
            ' ne vengano estratte troppe, in quanto lo faccio insieme agli elenchi
            If IsNothing(TabelleEstratte) Then
                ' Created only when Nothing and never cleared in this method, so names recorded by
                ' an earlier top-level call still suppress re-extraction on later calls.
                TabelleEstratte = New List(Of String)
            End If
            ' Every recursive result has the same three keys, so the merge loops below can index
            ' "tables", "fields" and "sync_box" without checking for them.
            Dim Risultato As New Dictionary(Of String, Object)

            ' aggiungo liste che conterranno la tabella/e, i campi e le infoboxes
            Risultato.Add("tables", New List(Of Object))
            Risultato.Add("fields", New List(Of Object))
            Risultato.Add("sync_box", New List(Of Object))

            ' segnalo che ho estratto questa tabella
            TabelleEstratte.Add(NomeTabella)
            ' Single quotes are doubled for the SQL literal; for example, the name a'b becomes
            ' a''b inside tablename='...'.
            Dim NomeTabellaSql As String = Replace(NomeTabella, "'", "''")
            ' estraggo i dati dalle tabelle di sistema
            Dim ParametriTabella As New Dictionary(Of String, Object)
            ' Only the first matching row is used, because of the Exit For below. If no row
            ' matches, ParametriTabella stays the empty dictionary from the line above, and its
            ' ContainsKey checks all fail.
            Dim tabellaTemp As DataTable = Sistema.Tabella("SELECT * FROM so_tables where tablename='" & (NomeTabellaSql) & "'")
            For Each rigaTemp As DataRow In tabellaTemp.Rows
                Dim descrizioneTemp As New Dictionary(Of String, Object)
                For Each dc As DataColumn In tabellaTemp.Columns
                    ' Each column value goes through MMain.DB.ControllaNull and is stored under
                    ' its column name, so the output keeps the same keys as the database row.
                    descrizioneTemp.Add(dc.ColumnName, MMain.DB.ControllaNull(dc, rigaTemp(dc.ColumnName)))
                Next
                Risultato("tables").Add(descrizioneTemp)
                ' The param column holds JSON. Nested arrays and objects deserialize as JArray and
                ' JObject values, which is why the loops below cast their elements to JValue or
                ' JObject.
                ParametriTabella = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(rigaTemp("param"))
                Exit For
            Next
            If Not (IsNothing(ParametriTabella)) Then
                If ParametriTabella.ContainsKey("additionals_tables") Then
                    ' Each element of additionals_tables is a JSON value whose Value is used as a
                    ' table name.
                    For Each ValoreTemp As JValue In ParametriTabella("additionals_tables")
                        If Not TabelleEstratte.Contains(ValoreTemp.Value) Then
                            Dim risultatoTabellaAggiuntiva As Dictionary(Of String, Object) = EstraiTabella(Sistema, ValoreTemp.Value, EsportazioneProfonda, EsportazioneDati, errore, ISottoTabelle, IElenchi, ISchemi, IScript, IStampe)
                            ' A Nothing result means the inner call already filled errore, so it
                            ' is passed straight up without further changes.
                            If IsNothing(risultatoTabellaAggiuntiva) Then
                                Return Nothing
                            Else
                                ' The additional table's tables, fields and sync_box entries are
                                ' appended after what this call has gathered so far, keeping their
                                ' own order.
                                For Each TabellaElemento As Object In risultatoTabellaAggiuntiva("tables")
                                    Risultato("tables").add(TabellaElemento)
                                Next
                                For Each CampoTemp As Object In risultatoTabellaAggiuntiva("fields")
                                    Risultato("fields").add(CampoTemp)
                                Next
                                For Each InfoBoxTemp As Object In risultatoTabellaAggiuntiva("sync_box")
                                    Risultato("sync_box").add(InfoBoxTemp)
                                Next
                            End If
                        End If
                    Next
                End If

                ' aggiungo le tabelle righe delle subtab TTYPE=4
                If ParametriTabella.ContainsKey("TTYPE") AndAlso (ParametriTabella("TTYPE") = 4 And Sistema.ListaTabelle.Contains(NomeTabella & MMain.NT.SuffissoRighe)) AndAlso Not TabelleEstratte.Contains(NomeTabella & MMain.NT.SuffissoRighe) Then
                    Dim righeTemp As Dictionary(Of String, Object) = EstraiTabella(Sistema, NomeTabella & MMain.NT.SuffissoRighe, EsportazioneProfonda, EsportazioneDati, errore, ISottoTabelle, IElenchi, ISchemi, IScript, IStampe)
                    If IsNothing(righeTemp) Then
                        Return Nothing
                    Else
                        For Each TabellaElemento As Object In righeTemp("tables")
                            Risultato("tables").add(TabellaElemento)
                        Next
                        For Each CampoTemp As Object In righeTemp("fields")
                            Risultato("fields").add(CampoTemp)
                        Next
                        For Each InfoBoxTemp As Object In righeTemp("sync_box")
                            Risultato("sync_box").add(InfoBoxTemp)
                        Next
                    End If
                End If
            End If

            ' estraggo i dati dalle tabelle di sistema
            tabellaTemp = Sistema.Tabella("SELECT * FROM so_fields where tablename='" & (NomeTabellaSql) & "'")
            ' SincroCampi defaults to True for every field. Only list and subtable types are
            ' switched off, by IElenchi and ISottoTabelle respectively.
            Dim SincroCampi As Boolean = False
            For Each rigaTemp As DataRow In tabellaTemp.Rows
                Dim TipoCampo As CDati.TipoCampo = CType(rigaTemp("fieldtype"), CDati.TipoCampo)
                ' considero il campo così come impostato nel database
                SincroCampi = True
                ' ma se è un tipo "speciale" ed è richiesto di non esportare alcuni tipi di strutture lo pongo a false
                Select Case TipoCampo
                    Case CDati.TipoCampo.Elenco,
                         CDati.TipoCampo.ElencoStati,
                         CDati.TipoCampo.ElencoCheck
                        SincroCampi = IElenchi
                    Case CDati.TipoCampo.SottoTabella
                        SincroCampi = ISottoTabelle
                    Case Else

                End Select
                If SincroCampi Then
                    Dim descrizioneTemp As New Dictionary(Of String, Object)
                    For Each dc As DataColumn In tabellaTemp.Columns
                        descrizioneTemp.Add(dc.ColumnName, MMain.DB.ControllaNull(dc, rigaTemp(dc.ColumnName)))
                    Next
                    ' The field's own row is added before anything it links to, so a skipped field
                    ' contributes neither its row nor its dependencies.
                    Risultato("fields").Add(descrizioneTemp)
                    Dim ParametriCampo As Dictionary(Of String, Object)
                    ' subito dopo il campo gestisco i casi specifici 
                    ' in cui possano esservi infoboxes e elenchi collegati
                    Select Case TipoCampo
                        Case CDati.TipoCampo.ContatoreGlobale
                            ' The global counter row is looked up by its gguid. This is not
                            ' checked against or recorded in TabelleEstratte, so each field naming
                            ' the same counter adds its rows again.
                            ParametriCampo = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(rigaTemp("param"))
                            If ParametriCampo.ContainsKey("gcounter") Then
                                Dim RecordTemp As List(Of Object) = Estrai_RigheXSynBOX(Sistema, "SELECT * FROM so_counters WHERE gguid='" & Replace(CStr(ParametriCampo("gcounter")), "'", "''") & "'", "so_counters", errore)
                                If IsNothing(RecordTemp) Then
                                    Return Nothing
                                Else
                                    For Each RecordTemp2 As Object In RecordTemp
                                        Risultato("sync_box").add(RecordTemp2)
                                    Next
                                End If
                            End If
                        Case CDati.TipoCampo.Albero
                            ParametriCampo = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(rigaTemp("param"))
                            If ParametriCampo.ContainsKey("TREE") Then
                                Dim InfoboxesAlbero As New List(Of Object)
                                ' EstraiAlbero appends straight into InfoboxesAlbero and its
                                ' result is not checked here, so unlike the other branches a tree
                                ' problem does not make this method return Nothing.
                                EstraiAlbero(Sistema, ParametriCampo("TREE"), InfoboxesAlbero)
                                For Each RecordTemp2 As Object In InfoboxesAlbero
                                    Risultato("sync_box").add(RecordTemp2)
                                Next
                            End If
                        Case CDati.TipoCampo.Elenco,
                             CDati.TipoCampo.ElencoStati,
                             CDati.TipoCampo.ElencoCheck
                            If IElenchi Then
                                ParametriCampo = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(rigaTemp("param"))
                                ' List guids share TabelleEstratte with table names, so a list
                                ' referenced by several fields or tables is exported once while
                                ' the list lives.
                                If ParametriCampo.ContainsKey("glist") AndAlso Not TabelleEstratte.Contains(ParametriCampo("glist")) Then
                                    Dim RecordTemp As List(Of Object) = Estrai_RigheXSynBOX(Sistema, "SELECT * FROM so_lists WHERE gguid='" & Replace(CStr(ParametriCampo("glist")), "'", "''") & "'", "so_lists", errore)
                                    If IsNothing(RecordTemp) Then
                                        Return Nothing
                                    Else
                                        For Each RecordTemp2 As Object In RecordTemp
                                            Risultato("sync_box").add(RecordTemp2)
                                        Next
                                        ' The guid is recorded only after its rows were read
                                        ' without failure, so a failed read does not mark the list
                                        ' as done.
                                        TabelleEstratte.Add(ParametriCampo("glist"))
                                    End If
                                End If
                            End If
                        Case CDati.TipoCampo.SottoTabella
                            If ISottoTabelle Then
                                ParametriCampo = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(rigaTemp("param"))
                                ' purtroppo con le sottotabelle pregresse non si può contare sul nuovo formato dei parametri
                                If ParametriCampo.ContainsKey("ntab") Then
                                    ' And evaluates both sides. When EsportazioneProfonda is
                                    ' False, no linked table is extracted, but the field row added
                                    ' above stays in the result.
                                    If Not TabelleEstratte.Contains(ParametriCampo("ntab")) And EsportazioneProfonda Then
                                        Dim TempTab As Dictionary(Of String, Object) = EstraiTabella(Sistema, ParametriCampo("ntab"), EsportazioneProfonda, EsportazioneDati, errore, ISottoTabelle, IElenchi, ISchemi, IScript, IStampe)
                                        If IsNothing(TempTab) Then
                                            Return Nothing
                                        Else
                                            For Each TabellaElemento As Object In TempTab("tables")
                                                Risultato("tables").add(TabellaElemento)
                                            Next
                                            For Each CampoTemp As Object In TempTab("fields")
                                                Risultato("fields").add(CampoTemp)
                                            Next
                                            For Each InfoBoxTemp As Object In TempTab("sync_box")
                                                Risultato("sync_box").add(InfoBoxTemp)
                                            Next
                                        End If
                                    End If
                                    If ParametriCampo.ContainsKey("subtab") Then
                                        ' subtab is an array of objects, each expected to carry an
                                        ' ntab key. An entry without one makes ToString fail, and
                                        ' the exception ends in the Catch below with code E275.
                                        Dim ValoriTemp As JArray = ParametriCampo("subtab")
                                        For Each ValoreTemp As JObject In ValoriTemp
                                            ' An empty ntab is skipped. The same Contains and
                                            ' EsportazioneProfonda rules as for the main ntab
                                            ' apply.
                                            If ValoreTemp("ntab").ToString <> "" And Not TabelleEstratte.Contains(ValoreTemp("ntab").ToString) And EsportazioneProfonda Then
                                                Dim TempTab As Dictionary(Of String, Object) = EstraiTabella(Sistema, ValoreTemp("ntab").ToString, EsportazioneProfonda, EsportazioneDati, errore, ISottoTabelle, IElenchi, ISchemi, IScript, IStampe)
                                                If IsNothing(TempTab) Then
                                                    Return Nothing
                                                Else
                                                    For Each TabellaElemento As Object In TempTab("tables")
                                                        Risultato("tables").add(TabellaElemento)
                                                    Next
                                                    For Each CampoTemp As Object In TempTab("fields")
                                                        Risultato("fields").add(CampoTemp)
                                                    Next
                                                    For Each InfoBoxTemp As Object In TempTab("sync_box")
                                                        Risultato("sync_box").add(InfoBoxTemp)
                                                    Next
                                                End If
                                            End If
                                        Next
                                    End If
                                End If
                            End If
                        Case Else

                    End Select
                End If
            Next

            ' esporto infine le schede, gli script e gli schemi
            If ISchemi Then
                ' The sync_box rows for this table's own schemes, prints and scripts come after
                ' the boxes of all its fields and of any linked tables merged above.
                Dim RecordTemp As List(Of Object) = Estrai_RigheXSynBOX(Sistema, "SELECT * FROM so_schemes WHERE tablename='" & (NomeTabellaSql) & "'", "so_schemes", errore)
                If IsNothing(RecordTemp) Then
                    Return Nothing
                Else
                    For Each RecordTemp2 As Object In RecordTemp
                        Risultato("sync_box").add(RecordTemp2)
                    Next
                End If
                Dim RecordTempMO As List(Of Object) = Estrai_RigheXSynBOX(Sistema, "SELECT * FROM so_schemesmo WHERE tablename='" & (NomeTabellaSql) & "'", "so_schemesmo", errore)
                If IsNothing(RecordTempMO) Then
                    Return Nothing
                Else
                    For Each RecordTemp2 As Object In RecordTempMO
                        Risultato("sync_box").add(RecordTemp2)
                    Next
                End If
            End If
            If IStampe Then
                ' Print definitions are read by table name only, so they belong to this table and
                ' not to the ones merged in from recursion.
                Dim RecordTemp As List(Of Object) = Estrai_RigheXSynBOX(Sistema, "SELECT * FROM so_prints WHERE tablename='" & (NomeTabellaSql) & "'", "so_prints", errore)
                If IsNothing(RecordTemp) Then
                    Return Nothing
                Else
                    For Each RecordTemp2 As Object In RecordTemp
                        Risultato("sync_box").add(RecordTemp2)
                    Next
                End If
            End If
            If IScript Then
                ' Scripts come from two tables, so_scripts and then so_scriptslua, each appended
                ' in that order.
                Dim RecordTemp As List(Of Object) = Estrai_RigheXSynBOX(Sistema, "SELECT * FROM so_scripts WHERE tablename='" & (NomeTabellaSql) & "'", "so_scripts", errore)
                If IsNothing(RecordTemp) Then
                    Return Nothing
                Else
                    For Each RecordTemp2 As Object In RecordTemp
                        Risultato("sync_box").add(RecordTemp2)
                    Next
                End If
                Dim RecordTempLua As List(Of Object) = Estrai_RigheXSynBOX(Sistema, "SELECT * FROM so_scriptslua WHERE tablename='" & (NomeTabellaSql) & "'", "so_scriptslua", errore)
                If IsNothing(RecordTempLua) Then
                    Return Nothing
                Else
                    For Each RecordTemp2 As Object In RecordTempLua
                        Risultato("sync_box").add(RecordTemp2)
                    Next
                End If
            End If

            ' The returned lists may contain rows from many tables. Rows in "tables" and "fields"
            ' carry their own tablename column, which tells them apart.
            Return Risultato

        Catch ex As Exception
            ' Any exception, such as a database error, bad JSON in param or a failed cast, ends
            ' here. Names already added to TabelleEstratte before the failure remain there.
            errore.CodiceErrore = "E275"
            errore.MessaggioErrore = ex.Message
            Return Nothing
        End Try
    End Function

End Class
