' Builds and prepares Lua scripts run through the MoonSharp interpreter, and generates template
' Lua text that copies one table's row into another. The constructor registers this assembly's
' MoonSharp user-data types and creates one set of handler objects. InizializzaScript creates a
' fresh Script and binds those same handler instances as Lua globals, so every script made by one
' CLUA instance shares their state. GeneraScript calls InizializzaScript, loads the script body,
' and adds the extra globals that the given script type expects. The three Visualizza methods send
' a message to MMain.FM when it exists and otherwise append it to the console editor.
Imports MoonSharp
Imports MoonSharp.Interpreter
Imports MoonSharp.Interpreter.Compatibility
Imports DevExpress.XtraEditors

<MoonSharpUserData()> Partial Friend Class CLUA
    ''' <summary>
    ''' Handler instances created once in New and bound by InizializzaScript as the globals output,
    ''' program, database, utility and errorn; every script built from this CLUA receives the same
    ''' objects rather than copies.
    ''' </summary>
    Public GestoreOutput As Output = Nothing
    Public GestoreProgramma As Program = Nothing
    Public GestoreDataBase As DataBase = Nothing
    Public GestoreUtility As Utility = Nothing
    Public GestoreErrore As Errorn = Nothing
    ''' <summary>
    ''' Stays Nothing unless assigned. The Visualizza methods read this field through MMain.LUA, so
    ''' only the value on the instance stored there counts; when it is Nothing and MMain.FM is also
    ''' Nothing, messages are dropped.
    ''' </summary>
    Public TestoConsole As MemoEdit = Nothing

    ''' <summary>
    ''' Returns Lua source text, not a result: for each field of the destination table it writes a
    ''' row_end.setvalue line copying from row_start. Fields with no source match are written
    ''' commented out with "?" placeholders, followed by the unused source fields. row_start is
    ''' emitted as nil, so the text must be edited before it can run.
    ''' </summary>
    Public Function ScriptDuplicaTabella(Sistema As CSistema, NomeTabellaPartenza As String, NomeTabellaArrivo As String) As String
        ' Runs before the two CreaCTabellaDB calls, with MMain.Errore as its error holder.
        MMain.DB.CaricaTabelleBase(Sistema, MMain.Errore)

        Dim TabellaPartenzaDB As CDati.CTabellaDB = MMain.DB.CreaCTabellaDB(Sistema, NomeTabellaPartenza)
        Dim TabellaArrivoDB As CDati.CTabellaDB = MMain.DB.CreaCTabellaDB(Sistema, NomeTabellaArrivo)
        ' Collects the source keys already mapped, so that the final loop can list only the source
        ' fields that no destination field used.
        Dim ListaCampiTrovati As List(Of String) = New List(Of String)
        Dim CampoTrovato As Boolean = False
        ' The result opens and closes with a line of "=" inside a Lua comment, and the two
        ' sections are split by a line of "-", so the text can be pasted into a larger script as
        ' one block.
        Dim Testo As String = "--=======================================================================" & vbCrLf
        Testo = Testo & "row_end = database.newdatarow(""" & NomeTabellaArrivo & """)" & vbCrLf
        Testo = Testo & "row_start = nil -- row from start to table " & NomeTabellaPartenza & vbCrLf

        For Each NomeCampoTabellaArrivo As String In TabellaArrivoDB.Campi.Keys
            ' Separatore and Pulsante fields are skipped on both sides, so they never produce a
            ' setvalue line.
            If Not TabellaArrivoDB.Campi(NomeCampoTabellaArrivo).TipoCampo = CDati.TipoCampo.Separatore And Not TabellaArrivoDB.Campi(NomeCampoTabellaArrivo).TipoCampo = CDati.TipoCampo.Pulsante Then
                ' Reset for each destination field; the second pass and the placeholder lines run
                ' only while this is still False.
                CampoTrovato = False
                'CAMPI LOCALI
                For Each NomeCampoTabellaPartenza In TabellaPartenzaDB.Campi.Keys
                    ' First pass: exact match, meaning the same field type and the same NomeCampo
                    ' property. The dictionary key itself is not compared, and the emitted line
                    ' uses the destination key for both setvalue and getvalue.
                    If TabellaArrivoDB.Campi(NomeCampoTabellaArrivo).TipoCampo = TabellaPartenzaDB.Campi(NomeCampoTabellaPartenza).TipoCampo And
                            TabellaArrivoDB.Campi(NomeCampoTabellaArrivo).NomeCampo = TabellaPartenzaDB.Campi(NomeCampoTabellaPartenza).NomeCampo Then
                        ListaCampiTrovati.Add(NomeCampoTabellaPartenza)
                        Testo = Testo & "row_end.setvalue(""" & NomeCampoTabellaArrivo & """,row_start.getvalue(""" & NomeCampoTabellaArrivo & """))" & vbCrLf
                        ' Composite types carry companion columns sharing the field name: Albero
                        ' and SottoTabella add gguid_, File adds file_, StatoDocumento adds dat_.
                        ' PosizioneGeografica adds dat_, lat_ and lng_, so one such field of that
                        ' type yields four copy lines.
                        If TabellaArrivoDB.Campi(NomeCampoTabellaArrivo).TipoCampo = CDati.TipoCampo.Albero Or TabellaArrivoDB.Campi(NomeCampoTabellaArrivo).TipoCampo = CDati.TipoCampo.SottoTabella Then
                            Testo = Testo & "row_end.setvalue(""gguid_" & NomeCampoTabellaArrivo & """,row_start.getvalue(""gguid_" & NomeCampoTabellaArrivo & """))" & vbCrLf
                        End If
                        If TabellaArrivoDB.Campi(NomeCampoTabellaArrivo).TipoCampo = CDati.TipoCampo.File Then
                            Testo = Testo & "row_end.setvalue(""file_" & NomeCampoTabellaArrivo & """,row_start.getvalue(""file_" & NomeCampoTabellaArrivo & """))" & vbCrLf
                        End If
                        If TabellaArrivoDB.Campi(NomeCampoTabellaArrivo).TipoCampo = CDati.TipoCampo.StatoDocumento Or TabellaArrivoDB.Campi(NomeCampoTabellaArrivo).TipoCampo = CDati.TipoCampo.PosizioneGeografica Then
                            Testo = Testo & "row_end.setvalue(""dat_" & NomeCampoTabellaArrivo & """,row_start.getvalue(""dat_" & NomeCampoTabellaArrivo & """))" & vbCrLf
                        End If
                        If TabellaArrivoDB.Campi(NomeCampoTabellaArrivo).TipoCampo = CDati.TipoCampo.PosizioneGeografica Then
                            Testo = Testo & "row_end.setvalue(""lat_" & NomeCampoTabellaArrivo & """,row_start.getvalue(""lat_" & NomeCampoTabellaArrivo & """))" & vbCrLf
                            Testo = Testo & "row_end.setvalue(""lng_" & NomeCampoTabellaArrivo & """,row_start.getvalue(""lng_" & NomeCampoTabellaArrivo & """))" & vbCrLf
                        End If
                        CampoTrovato = True
                        ' Stops at the first source match, so each destination field produces at
                        ' most one mapping and adds only one source key to ListaCampiTrovati.
                        Exit For
                    End If
                Next
                If CampoTrovato = False Then
                    ' Second pass, tried only when no exact match was found. Two fields count as
                    ' compatible when they share a NomeCampo and the default values of their types
                    ' give the same ToString. For example, if both types default to a value
                    ' printed as "0", a same-named field of a different type is still copied.
                    ' Companion columns are not copied here.
                    For Each NomeCampoTabellaPartenza In TabellaPartenzaDB.Campi.Keys
                        If MMain.DB.ValoreDefaultCampo(TabellaArrivoDB.Campi(NomeCampoTabellaArrivo).TipoCampo).ToString = MMain.DB.ValoreDefaultCampo(TabellaPartenzaDB.Campi(NomeCampoTabellaPartenza).TipoCampo).ToString And
                                TabellaArrivoDB.Campi(NomeCampoTabellaArrivo).NomeCampo = TabellaPartenzaDB.Campi(NomeCampoTabellaPartenza).NomeCampo Then
                            ListaCampiTrovati.Add(NomeCampoTabellaPartenza)
                            Testo = Testo & "row_end.setvalue(""" & NomeCampoTabellaArrivo & """,row_start.getvalue(""" & NomeCampoTabellaArrivo & """))" & vbCrLf
                            CampoTrovato = True
                            Exit For
                        End If
                    Next
                    ' Only the main placeholder depends on the second pass. The companion
                    ' placeholder lines below are still written whenever the first pass failed,
                    ' even if the second pass matched.
                    If CampoTrovato = False Then Testo = Testo & "--row_end.setvalue(""" & NomeCampoTabellaArrivo & """,""?"")" & vbCrLf
                    If TabellaArrivoDB.Campi(NomeCampoTabellaArrivo).TipoCampo = CDati.TipoCampo.Albero Or TabellaArrivoDB.Campi(NomeCampoTabellaArrivo).TipoCampo = CDati.TipoCampo.SottoTabella Then
                        Testo = Testo & "--row_end.setvalue(""gguid_" & NomeCampoTabellaArrivo & """,""?"")" & vbCrLf
                    End If
                    If TabellaArrivoDB.Campi(NomeCampoTabellaArrivo).TipoCampo = CDati.TipoCampo.File Then
                        Testo = Testo & "--row_end.setvalue(""file_" & NomeCampoTabellaArrivo & """,""?"")" & vbCrLf
                    End If
                    If TabellaArrivoDB.Campi(NomeCampoTabellaArrivo).TipoCampo = CDati.TipoCampo.StatoDocumento Or TabellaArrivoDB.Campi(NomeCampoTabellaArrivo).TipoCampo = CDati.TipoCampo.PosizioneGeografica Then
                        Testo = Testo & "--row_end.setvalue(""dat_" & NomeCampoTabellaArrivo & """,""?"")" & vbCrLf
                    End If
                    If TabellaArrivoDB.Campi(NomeCampoTabellaArrivo).TipoCampo = CDati.TipoCampo.PosizioneGeografica Then
                        ' Geographic placeholders suggest 0 for lat_ and lng_ instead of "?".
                        Testo = Testo & "--row_end.setvalue(""lat_" & NomeCampoTabellaArrivo & """,0)" & vbCrLf
                        Testo = Testo & "--row_end.setvalue(""lng_" & NomeCampoTabellaArrivo & """,0)" & vbCrLf
                    End If
                End If
            End If
        Next
        Testo = Testo & "-------------------------------------------------------------------------" & vbCrLf

        ' Lists every remaining usable source field as a commented line with "?" as the
        ' destination name, including its companion columns, so nothing from the source is
        ' silently omitted.
        For Each NomeCampoTabellaPartenza As String In TabellaPartenzaDB.Campi.Keys
            ' A source key can be excluded here even when only its second-pass match used it,
            ' because both passes add to the same list.
            If Not ListaCampiTrovati.Contains(NomeCampoTabellaPartenza) And Not TabellaPartenzaDB.Campi(NomeCampoTabellaPartenza).TipoCampo = CDati.TipoCampo.Separatore And Not TabellaPartenzaDB.Campi(NomeCampoTabellaPartenza).TipoCampo = CDati.TipoCampo.Pulsante Then
                Testo = Testo & "--row_end.setvalue(""?"",row_start.getvalue(""" & NomeCampoTabellaPartenza & """))" & vbCrLf
                If TabellaPartenzaDB.Campi(NomeCampoTabellaPartenza).TipoCampo = CDati.TipoCampo.Albero Or TabellaPartenzaDB.Campi(NomeCampoTabellaPartenza).TipoCampo = CDati.TipoCampo.SottoTabella Then
                    Testo = Testo & "--row_end.setvalue(""?"",row_start.getvalue(""gguid_" & NomeCampoTabellaPartenza & """))" & vbCrLf
                End If
                If TabellaPartenzaDB.Campi(NomeCampoTabellaPartenza).TipoCampo = CDati.TipoCampo.File Then
                    Testo = Testo & "--row_end.setvalue(""?"",row_start.getvalue(""file_" & NomeCampoTabellaPartenza & """))" & vbCrLf
                End If
                If TabellaPartenzaDB.Campi(NomeCampoTabellaPartenza).TipoCampo = CDati.TipoCampo.StatoDocumento Or TabellaPartenzaDB.Campi(NomeCampoTabellaPartenza).TipoCampo = CDati.TipoCampo.PosizioneGeografica Then
                    Testo = Testo & "--row_end.setvalue(""?"",row_start.getvalue(""dat_" & NomeCampoTabellaPartenza & """))" & vbCrLf
                End If
                If TabellaPartenzaDB.Campi(NomeCampoTabellaPartenza).TipoCampo = CDati.TipoCampo.PosizioneGeografica Then
                    Testo = Testo & "--row_end.setvalue(""?"",row_start.getvalue(""lat_" & NomeCampoTabellaPartenza & """))" & vbCrLf
                    Testo = Testo & "--row_end.setvalue(""?"",row_start.getvalue(""lng_" & NomeCampoTabellaPartenza & """))" & vbCrLf
                End If
            End If
        Next

        Testo = Testo & "--=======================================================================" & vbCrLf
        Return Testo
    End Function

    ''' <summary>
    ''' Sends the message to MMain.FM when it is set. Otherwise it appends the message and a CRLF to
    ''' the console editor, moves the caret to the end and scrolls, so the newest line stays
    ''' visible. With neither available, the message is dropped.
    ''' </summary>
    Public Sub VisualizzaErrore(Messaggio As String)
        If IsNothing(MMain.FM) = False Then
            MMain.FM.VisualizzaErrore(Messaggio)
        Else
            If IsNothing(MMain.LUA.TestoConsole) = False Then
                MMain.LUA.TestoConsole.Text = MMain.LUA.TestoConsole.Text & Messaggio.ToString & vbCrLf
                MMain.LUA.TestoConsole.SelectionStart = MMain.LUA.TestoConsole.Text.Length
                MMain.LUA.TestoConsole.ScrollToCaret()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same routing as VisualizzaErrore, but it calls the warning display on MMain.FM; the console
    ''' fallback does not mark the message as a warning.
    ''' </summary>
    Public Sub VisualizzaWarning(Messaggio As String)
        If IsNothing(MMain.FM) = False Then
            MMain.FM.VisualizzaWarning(Messaggio)
        Else
            If IsNothing(MMain.LUA.TestoConsole) = False Then
                MMain.LUA.TestoConsole.Text = MMain.LUA.TestoConsole.Text & Messaggio.ToString & vbCrLf
                MMain.LUA.TestoConsole.SelectionStart = MMain.LUA.TestoConsole.Text.Length
                MMain.LUA.TestoConsole.ScrollToCaret()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same routing again for confirmation messages; in the console fallback all three kinds look
    ''' the same.
    ''' </summary>
    Public Sub VisualizzaConferma(Messaggio As String)
        If IsNothing(MMain.FM) = False Then
            MMain.FM.VisualizzaConferma(Messaggio)
        Else
            If IsNothing(MMain.LUA.TestoConsole) = False Then
                MMain.LUA.TestoConsole.Text = MMain.LUA.TestoConsole.Text & Messaggio.ToString & vbCrLf
                MMain.LUA.TestoConsole.SelectionStart = MMain.LUA.TestoConsole.Text.Length
                MMain.LUA.TestoConsole.ScrollToCaret()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Rewrites two non-Lua spellings into Lua syntax. For example, "if a != b" becomes "if a ~= b"
    ''' and "x = = 1" becomes "x == 1". Plain text replacement also changes matches inside Lua
    ''' string literals.
    ''' </summary>
    Public Function PreparaScript(CorpoScript As String) As String
        Dim CorpoScript1 As String = Replace(CorpoScript, "!=", "~=")
        Dim CorpoScript2 As String = Replace(CorpoScript1, "= =", "==")
        Return CorpoScript2
    End Function

    ''' <summary>
    ''' Returns a ready Script wrapper, or Nothing with errore set to code E405 and the exception
    ''' message when any step inside the Try throws. errore must not be Nothing, because Reset runs
    ''' before the Try and its exception would not be caught.
    ''' </summary>
    Public Function GeneraScript(GGUIDScript As String, CorpoScript As String, Tipo As CPocketSell.TipoScript, ByRef errore As CPocketSell.CErrore) As CScriptLUA
        ' Clears earlier error data, so that after a successful call the caller sees no stale
        ' code.
        errore.Reset()
        Try
            ' Base globals (gguidscript plus the shared handlers) are bound first; the Select
            ' below only adds to them or overrides them.
            Dim Scrip As CScriptLUA = InizializzaScript(GGUIDScript)
            Scrip.TipoScript = Tipo
            ' An empty body leaves CorpoScript at whatever CScriptLUA sets by default, and the
            ' globals are still bound.
            If CorpoScript <> "" Then
                'decodifica corpo script
                Dim CorpoScriptDecriptato As String = Trim(MMain.NT.DECRIPTA(CorpoScript, ""))
                Dim CorpoScriptJSon As Dictionary(Of String, String)
                ' A decrypted text starting with "{" is read as a JSON object of string values,
                ' and its "BODY" entry becomes the script. A missing BODY key or invalid JSON
                ' throws and ends in E405. Only this branch goes through PreparaScript; other text
                ' is used exactly as decrypted.
                If Mid(CorpoScriptDecriptato, 1, 1) = "{" Then
                    CorpoScriptJSon = Newtonsoft.Json.JsonConvert.DeserializeObject(Of Dictionary(Of String, String))(CorpoScriptDecriptato)
                    Scrip.CorpoScript = PreparaScript(CorpoScriptJSon.Item("BODY"))
                Else
                    Scrip.CorpoScript = CorpoScriptDecriptato
                End If
            End If

            ' Each script type gets fresh context objects bound to fixed global names (dataview,
            ' datafield, datarow, tableview, datasync, datauser). Each one is also added to
            ' Oggetti next to the base handlers. Types not listed, and the empty cases at the end,
            ' keep only the base globals.
            Select Case Tipo
                Case CPocketSell.TipoScript.ModificaUtenti
                    Dim DYNValueDataUser As DynValue = UserData.Create(New DataUser)
                    Scrip.Script.Globals("datauser") = DYNValueDataUser
                    Scrip.Oggetti.Add(DYNValueDataUser)

                Case CPocketSell.TipoScript.NuovaScheda
                    Dim DYNValueDataView As DynValue = UserData.Create(New DataView)
                    Scrip.Script.Globals("dataview") = DYNValueDataView
                    ' NuovaScheda replaces the program global set by InizializzaScript with a new
                    ' Program. Scripts of this type therefore do not see the shared
                    ' GestoreProgramma, while its DynValue stays in Oggetti.
                    Dim DYNValuePrograma As DynValue = UserData.Create(New Program)
                    Scrip.Script.Globals("program") = DYNValuePrograma
                    Scrip.Oggetti.Add(DYNValueDataView)
                    Scrip.Oggetti.Add(DYNValuePrograma)

                Case CPocketSell.TipoScript.ApriScheda
                    Dim DYNValueDataView As DynValue = UserData.Create(New DataView)
                    Scrip.Script.Globals("dataview") = DYNValueDataView
                    Scrip.Oggetti.Add(DYNValueDataView)

                Case CPocketSell.TipoScript.PreSalvataggioScheda
                    Dim DYNValueDataView As DynValue = UserData.Create(New DataView)
                    Scrip.Script.Globals("dataview") = DYNValueDataView
                    Scrip.Oggetti.Add(DYNValueDataView)

                Case CPocketSell.TipoScript.AcquisizioneContatoreScheda
                    Dim DYNValueDataView As DynValue = UserData.Create(New DataView)
                    Scrip.Script.Globals("dataview") = DYNValueDataView
                    Scrip.Oggetti.Add(DYNValueDataView)

                Case CPocketSell.TipoScript.PostSalvataggioScheda
                    Dim DYNValueDataView As DynValue = UserData.Create(New DataView)
                    Scrip.Script.Globals("dataview") = DYNValueDataView
                    Scrip.Oggetti.Add(DYNValueDataView)

                Case CPocketSell.TipoScript.PreCestinoScheda
                    Dim DYNValueDataView As DynValue = UserData.Create(New DataView)
                    Scrip.Script.Globals("dataview") = DYNValueDataView
                    Scrip.Oggetti.Add(DYNValueDataView)

                Case CPocketSell.TipoScript.PostCestinoScheda
                    Dim DYNValueDataView As DynValue = UserData.Create(New DataView)
                    Scrip.Script.Globals("dataview") = DYNValueDataView
                    Scrip.Oggetti.Add(DYNValueDataView)

                Case CPocketSell.TipoScript.PreEliminazioneScheda
                    Dim DYNValueDataView As DynValue = UserData.Create(New DataView)
                    Scrip.Script.Globals("dataview") = DYNValueDataView
                    Scrip.Oggetti.Add(DYNValueDataView)

                Case CPocketSell.TipoScript.PostEliminazioneScheda
                    Dim DYNValueDataView As DynValue = UserData.Create(New DataView)
                    Scrip.Script.Globals("dataview") = DYNValueDataView
                    Scrip.Oggetti.Add(DYNValueDataView)

                Case CPocketSell.TipoScript.RipristinoScheda
                    Dim DYNValueDataView As DynValue = UserData.Create(New DataView)
                    Scrip.Script.Globals("dataview") = DYNValueDataView
                    Scrip.Oggetti.Add(DYNValueDataView)

                Case CPocketSell.TipoScript.PreStampaScheda
                    Dim DYNValueDataView As DynValue = UserData.Create(New DataView)
                    Scrip.Script.Globals("dataview") = DYNValueDataView
                    Scrip.Oggetti.Add(DYNValueDataView)

                Case CPocketSell.TipoScript.PostStampaScheda
                    Dim DYNValueDataView As DynValue = UserData.Create(New DataView)
                    Scrip.Script.Globals("dataview") = DYNValueDataView
                    Scrip.Oggetti.Add(DYNValueDataView)

                Case CPocketSell.TipoScript.AzioneScheda
                    Dim DYNValueDataView As DynValue = UserData.Create(New DataView)
                    Scrip.Script.Globals("dataview") = DYNValueDataView
                    Scrip.Oggetti.Add(DYNValueDataView)

                Case CPocketSell.TipoScript.PulsanteScheda
                    Dim DYNValueDataView As DynValue = UserData.Create(New DataView)
                    Scrip.Script.Globals("dataview") = DYNValueDataView
                    Scrip.Oggetti.Add(DYNValueDataView)

                Case CPocketSell.TipoScript.AzioneStampaScheda
                    Dim DYNValueDataView As DynValue = UserData.Create(New DataView)
                    Scrip.Script.Globals("dataview") = DYNValueDataView
                    Scrip.Oggetti.Add(DYNValueDataView)

                Case CPocketSell.TipoScript.ChiudiScheda
                    Dim DYNValueDataView As DynValue = UserData.Create(New DataView)
                    Scrip.Script.Globals("dataview") = DYNValueDataView
                    Scrip.Oggetti.Add(DYNValueDataView)

                ' Value-edit scripts get both the view and a DataField, so they can reach the form
                ' and the single field involved.
                Case CPocketSell.TipoScript.ValoreInModificaScheda
                    Dim DYNValueDataView As DynValue = UserData.Create(New DataView)
                    Scrip.Script.Globals("dataview") = DYNValueDataView
                    Dim DYNValueDataField As DynValue = UserData.Create(New DataField)
                    Scrip.Script.Globals("datafield") = DYNValueDataField
                    Scrip.Oggetti.Add(DYNValueDataView)
                    Scrip.Oggetti.Add(DYNValueDataField)

                Case CPocketSell.TipoScript.ValoreCambiatoScheda
                    Dim DYNValueDataView As DynValue = UserData.Create(New DataView)
                    Scrip.Script.Globals("dataview") = DYNValueDataView
                    Dim DYNValueDataField As DynValue = UserData.Create(New DataField)
                    Scrip.Script.Globals("datafield") = DYNValueDataField
                    Scrip.Oggetti.Add(DYNValueDataView)
                    Scrip.Oggetti.Add(DYNValueDataField)

                ' Row-level table events get a DataRow together with a TableView instead of a
                ' DataView.
                Case CPocketSell.TipoScript.AggiuntaRigaTabella
                    Dim DYNValueDataRow As DynValue = UserData.Create(New DataRow)
                    Scrip.Script.Globals("datarow") = DYNValueDataRow
                    Dim DYNValueTableView As DynValue = UserData.Create(New TableView)
                    Scrip.Script.Globals("tableview") = DYNValueTableView
                    Scrip.Oggetti.Add(DYNValueDataRow)
                    Scrip.Oggetti.Add(DYNValueTableView)

                Case CPocketSell.TipoScript.PreSalvataggioRigaTabella
                    Dim DYNValueDataRow As DynValue = UserData.Create(New DataRow)
                    Scrip.Script.Globals("datarow") = DYNValueDataRow
                    Dim DYNValueTableView As DynValue = UserData.Create(New TableView)
                    Scrip.Script.Globals("tableview") = DYNValueTableView
                    Scrip.Oggetti.Add(DYNValueDataRow)
                    Scrip.Oggetti.Add(DYNValueTableView)

                Case CPocketSell.TipoScript.PreStampaRiga
                    Dim DYNValueDataRow As DynValue = UserData.Create(New DataRow)
                    Scrip.Script.Globals("datarow") = DYNValueDataRow
                    Dim DYNValueTableView As DynValue = UserData.Create(New TableView)
                    Scrip.Script.Globals("tableview") = DYNValueTableView
                    Scrip.Oggetti.Add(DYNValueDataRow)
                    Scrip.Oggetti.Add(DYNValueTableView)

                Case CPocketSell.TipoScript.PostStampaRiga
                    Dim DYNValueDataRow As DynValue = UserData.Create(New DataRow)
                    Scrip.Script.Globals("datarow") = DYNValueDataRow
                    Dim DYNValueTableView As DynValue = UserData.Create(New TableView)
                    Scrip.Script.Globals("tableview") = DYNValueTableView
                    Scrip.Oggetti.Add(DYNValueDataRow)
                    Scrip.Oggetti.Add(DYNValueTableView)

                Case CPocketSell.TipoScript.AcquisizioneContatoreRiga
                    Dim DYNValueDataRow As DynValue = UserData.Create(New DataRow)
                    Scrip.Script.Globals("datarow") = DYNValueDataRow
                    Dim DYNValueTableView As DynValue = UserData.Create(New TableView)
                    Scrip.Script.Globals("tableview") = DYNValueTableView
                    Scrip.Oggetti.Add(DYNValueDataRow)
                    Scrip.Oggetti.Add(DYNValueTableView)

                Case CPocketSell.TipoScript.PostSalvataggioRigaTabella
                    Dim DYNValueDataRow As DynValue = UserData.Create(New DataRow)
                    Scrip.Script.Globals("datarow") = DYNValueDataRow
                    Dim DYNValueTableView As DynValue = UserData.Create(New TableView)
                    Scrip.Script.Globals("tableview") = DYNValueTableView
                    Scrip.Oggetti.Add(DYNValueDataRow)
                    Scrip.Oggetti.Add(DYNValueTableView)

                Case CPocketSell.TipoScript.PreCestinoRitaTabella
                    Dim DYNValueDataRow As DynValue = UserData.Create(New DataRow)
                    Scrip.Script.Globals("datarow") = DYNValueDataRow
                    Dim DYNValueTableView As DynValue = UserData.Create(New TableView)
                    Scrip.Script.Globals("tableview") = DYNValueTableView
                    Scrip.Oggetti.Add(DYNValueDataRow)
                    Scrip.Oggetti.Add(DYNValueTableView)

                Case CPocketSell.TipoScript.PostCestinoRigaTabella
                    Dim DYNValueDataRow As DynValue = UserData.Create(New DataRow)
                    Scrip.Script.Globals("datarow") = DYNValueDataRow
                    Dim DYNValueTableView As DynValue = UserData.Create(New TableView)
                    Scrip.Script.Globals("tableview") = DYNValueTableView
                    Scrip.Oggetti.Add(DYNValueDataRow)
                    Scrip.Oggetti.Add(DYNValueTableView)

                Case CPocketSell.TipoScript.RipristinoRigaTabella
                    Dim DYNValueDataRow As DynValue = UserData.Create(New DataRow)
                    Scrip.Script.Globals("datarow") = DYNValueDataRow
                    Dim DYNValueTableView As DynValue = UserData.Create(New TableView)
                    Scrip.Script.Globals("tableview") = DYNValueTableView
                    Scrip.Oggetti.Add(DYNValueDataRow)
                    Scrip.Oggetti.Add(DYNValueTableView)

                Case CPocketSell.TipoScript.PreEliminazioneRigaTabella
                    Dim DYNValueDataRow As DynValue = UserData.Create(New DataRow)
                    Scrip.Script.Globals("datarow") = DYNValueDataRow
                    Dim DYNValueTableView As DynValue = UserData.Create(New TableView)
                    Scrip.Script.Globals("tableview") = DYNValueTableView
                    Scrip.Oggetti.Add(DYNValueDataRow)
                    Scrip.Oggetti.Add(DYNValueTableView)

                Case CPocketSell.TipoScript.PostEliminazioneRigaTabella
                    Dim DYNValueDataRow As DynValue = UserData.Create(New DataRow)
                    Scrip.Script.Globals("datarow") = DYNValueDataRow
                    Dim DYNValueTableView As DynValue = UserData.Create(New TableView)
                    Scrip.Script.Globals("tableview") = DYNValueTableView
                    Scrip.Oggetti.Add(DYNValueDataRow)
                    Scrip.Oggetti.Add(DYNValueTableView)

                Case CPocketSell.TipoScript.AzioneRigaTabella
                    Dim DYNValueDataRow As DynValue = UserData.Create(New DataRow)
                    Scrip.Script.Globals("datarow") = DYNValueDataRow
                    Dim DYNValueTableView As DynValue = UserData.Create(New TableView)
                    Scrip.Script.Globals("tableview") = DYNValueTableView
                    Scrip.Oggetti.Add(DYNValueDataRow)
                    Scrip.Oggetti.Add(DYNValueTableView)

                ' Only row event with three context objects: the row, the table view and the
                ' changed field.
                Case CPocketSell.TipoScript.ValoreCambiatoRigaTabella
                    Dim DYNValueDataRow As DynValue = UserData.Create(New DataRow)
                    Scrip.Script.Globals("datarow") = DYNValueDataRow
                    Dim DYNValueTableView As DynValue = UserData.Create(New TableView)
                    Scrip.Script.Globals("tableview") = DYNValueTableView
                    Dim DYNValueDataField As DynValue = UserData.Create(New DataField)
                    Scrip.Script.Globals("datafield") = DYNValueDataField
                    Scrip.Oggetti.Add(DYNValueDataRow)
                    Scrip.Oggetti.Add(DYNValueTableView)
                    Scrip.Oggetti.Add(DYNValueDataField)

                Case CPocketSell.TipoScript.PreArchiviazioneScheda
                    Dim DYNValueDataView As DynValue = UserData.Create(New DataView)
                    Scrip.Script.Globals("dataview") = DYNValueDataView
                    Scrip.Oggetti.Add(DYNValueDataView)

                Case CPocketSell.TipoScript.PostArchiviazioneScheda
                    Dim DYNValueDataView As DynValue = UserData.Create(New DataView)
                    Scrip.Script.Globals("dataview") = DYNValueDataView
                    Scrip.Oggetti.Add(DYNValueDataView)

                Case CPocketSell.TipoScript.PreArchiviazioneRiga
                    ' Row archiving binds plain placeholder values (empty strings and 0) instead
                    ' of user-data objects, so nothing is added to Oggetti for these types.
                    Scrip.Script.Globals("gguidrow") = ""
                    Scrip.Script.Globals("tablename") = ""
                    Scrip.Script.Globals("arc") = 0

                Case CPocketSell.TipoScript.PostArchiviazioneRiga
                    Scrip.Script.Globals("gguidrow") = ""
                    Scrip.Script.Globals("tablename") = ""
                    Scrip.Script.Globals("arc") = 0

                Case CPocketSell.TipoScript.RicezioneNuoviDatiSync
                    ' New and updated sync data both receive a fresh DataSync object.
                    Dim DYNValueDataSync As DynValue = UserData.Create(New DataSync)
                    Scrip.Script.Globals("datasync") = DYNValueDataSync
                    Scrip.Oggetti.Add(DYNValueDataSync)

                Case CPocketSell.TipoScript.RicezioneAggiornamentiDatiSync
                    Dim DYNValueDataSync As DynValue = UserData.Create(New DataSync)
                    Scrip.Script.Globals("datasync") = DYNValueDataSync
                    Scrip.Oggetti.Add(DYNValueDataSync)
                Case CPocketSell.TipoScript.RicezioneEliminazioneDatiSync
                    ' Sync deletion binds only two placeholder strings, gguid and tablename; this
                    ' uses the name gguid, not gguidrow as the archive cases do.
                    Scrip.Script.Globals("gguid") = ""
                    Scrip.Script.Globals("tablename") = ""

                Case CPocketSell.TipoScript.ImportazioneDati

                Case CPocketSell.TipoScript.SuSezione


                Case CPocketSell.TipoScript.Funzione

            End Select
            ' Returned Nothing only from the Catch block; every type in the Select, listed or not,
            ' reaches this return.
            Return Scrip
        Catch ex As Exception
            errore.CodiceErrore = "E405"
            errore.MessaggioErrore = ex.Message
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Creates a new MoonSharp Script for each call, stores it in a new CScriptLUA and binds
    ''' gguidscript and the five shared handlers as globals. Each handler DynValue is also added to
    ''' Oggetti. UserData.Create works only for types MoonSharp already knows, which New arranges by
    ''' registering the assembly.
    ''' </summary>
    Public Function InizializzaScript(GGUIDScript As String) As CScriptLUA
        Dim Scrip As CScriptLUA = New CScriptLUA
        Dim ScriptLua As Script = New Script
        Scrip.Script = ScriptLua
        ScriptLua.Globals("gguidscript") = GGUIDScript

        ' Wraps the shared GestoreOutput instance, so output written by one script goes to the
        ' same object for all scripts.
        Dim DYNValueOutput As DynValue = UserData.Create(GestoreOutput)
        ScriptLua.Globals("output") = DYNValueOutput
        Scrip.Oggetti.Add(DYNValueOutput)

        Dim DYNValueUtility As DynValue = UserData.Create(GestoreUtility)
        ScriptLua.Globals("utility") = DYNValueUtility
        Scrip.Oggetti.Add(DYNValueUtility)

        Dim DYNValueDataBase As DynValue = UserData.Create(GestoreDataBase)
        ScriptLua.Globals("database") = DYNValueDataBase
        Scrip.Oggetti.Add(DYNValueDataBase)

        ' GeneraScript overwrites this global for NuovaScheda scripts.
        Dim DYNValueProgram As DynValue = UserData.Create(GestoreProgramma)
        ScriptLua.Globals("program") = DYNValueProgram
        Scrip.Oggetti.Add(DYNValueProgram)

        Dim DYNValueErrorn As DynValue = UserData.Create(GestoreErrore)
        ScriptLua.Globals("errorn") = DYNValueErrorn
        Scrip.Oggetti.Add(DYNValueErrorn)

        Return Scrip
    End Function
    ''' <summary>
    ''' RegisterAssembly registers the types marked MoonSharpUserData in the calling assembly, this
    ''' class included. It must run before any UserData.Create, which is why it comes before the
    ''' handlers are built and before any script is generated.
    ''' </summary>
    Public Sub New()
        UserData.RegisterAssembly()

        ' Each handler is created once per CLUA and then shared by every script this instance
        ' initializes.
        GestoreOutput = New Output
        GestoreProgramma = New Program
        GestoreDataBase = New DataBase
        GestoreUtility = New Utility
        GestoreErrore = New Errorn
    End Sub

End Class
