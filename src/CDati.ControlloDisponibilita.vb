' These methods queue records for cloud synchronisation and check movement quantities against
' parent records before a save. SalvaMultiInSyncBox runs a query and passes each row's gguid to
' SalvainSyncBOX, which writes one lo_syncbox record per call. ControllaDisponibilitaArticoli
' walks the state operations: it tests state conditions against additional-table rows, then
' compares direct movements with their parent quantities and hands bill-of-materials movements to
' ControllaDisponibilitaDistinta, which calls ControllaMuoviDistinta for all-level movements.
' Offending rows get column CC set to 4, and a No answer, a blocking condition or an exception
' returns False with a code and message in errore.
Imports System.Security.Cryptography
Imports System.Xml.Serialization

Imports DevExpress.Data
Imports DevExpress.XtraEditors
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraGrid.Views.Grid.ViewInfo
Imports DevExpress.XtraPrinting.Export.Pdf
Imports DevExpress.XtraReports.UI
Imports FolderSelect

Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

Imports TXTextControl

Partial Class CDati

    ''' <summary>
    ''' Salva una tabella in Sync Box
    ''' </summary>
    ''' <param name="NomeTabella"></param>
    ''' <param name="StringaSQL"></param>
    ''' <remarks></remarks>
    Public Sub SalvaMultiInSyncBox(ByVal Sistema As CSistema, ByVal NomeTabella As String, ByVal StringaSQL As String, ByVal Tipo As Integer)
        ' Any exception from the query or an insert ends the loop, so rows after the failing one
        ' are not queued and the caller gets no signal.
        Try
            Dim Tabella As DataTable
            Tabella = Sistema.Tabella(StringaSQL)

            ' Only a result with a gguid column is queued. Each row becomes one call with the same
            ' table name and Tipo, so a query returning 3 rows gives 3 inserts.
            If Tabella.Columns.Contains("gguid") Then

                For Each DR As DataRow In Tabella.Rows
                    SalvainSyncBOX(Sistema, NomeTabella, DR("gguid").ToString(), Tipo)
                Next

            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Salva una tabella in Sync Box
    ''' </summary>
    ''' <param name="NomeTabella"></param>
    ''' <param name="GGUID"></param>
    ''' <remarks></remarks>
    Public Sub SalvainSyncBOX(ByVal Sistema As CSistema, ByVal NomeTabella As String, ByVal GGUID As String, ByVal Tipo As Integer)

        Try

            ' Nothing is queued without a system, with an empty table name or GGUID, or when
            ' Sistema.Cloud is False.
            If IsNothing(Sistema) Then
                Return
            End If

            If NomeTabella = "" Or GGUID = "" Or Not Sistema.Cloud Then
                Return
            End If

            Dim s As String
            ' Tipo is written unquoted into typeoperation, while the table name and GGUID are
            ' quoted after NT.CONVAP.
            s = "INSERT INTO lo_syncbox(tablename,gguid,typeoperation) VALUES ('" & NT.CONVAP(NomeTabella) & "','" & NT.CONVAP(GGUID) & "'," & Tipo.ToString & ")"
            ' Errore is not a parameter here; it comes from the enclosing scope.
            Sistema.EseguiSQL(s, Errore, "SYNC", True)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Estrae i controlli inerenti uno stato
    ''' </summary>
    ''' <param name="Campo"></param>
    ''' <param name="NomeStato"></param>
    ''' <returns></returns>
    Private Function EstraiControlliStato(Campo As CCampoControllo, NomeStato As String) As JArray
        ' Matching on statename is case-insensitive through UCase. Every matching state whose con
        ' is present and non-empty adds its con array, so the result is an array of arrays, and it
        ' is empty when nothing matches.
        Dim stati As JArray
        stati = CType(Campo.Parametri("state"), JArray)
        Dim ritorno As JArray = New JArray
        ' Each element of state must be a JObject; any other token makes the cast throw, and
        ' nothing here catches it.
        For Each son As JObject In stati
            If UCase(son("statename").ToString()) = UCase(NomeStato) AndAlso Not IsNothing(son("con")) AndAlso son("con").HasValues Then
                ritorno.Add(son("con"))
            End If
        Next
        Return ritorno
    End Function

    ''' <summary>
    ''' Estrae le movimentazioni previste per uno stato
    ''' </summary>
    ''' <param name="Campo"></param>
    ''' <param name="NomeStato"></param>
    ''' <returns></returns>
    Private Function EstraiMovimentazione(Campo As CCampoControllo, NomeStato As String) As JArray
        ' Only the first state whose statename matches case-insensitively counts. If it has no mov
        ' key, the JObject indexer yields Nothing and that is returned rather than the empty
        ' array.
        Dim stati As JArray
        stati = CType(Campo.Parametri("state"), JArray)
        Dim ritorno As JArray = New JArray
        For Each son As JObject In stati
            If UCase(son("statename").ToString()) = UCase(NomeStato) Then
                Return CType(son("mov"), JArray)
            End If
        Next
        Return ritorno
    End Function

    ''' <summary>
    ''' Controlla a livello di ricorsione per il biletto distinta
    ''' </summary>
    ''' <param name="Movimento"></param>
    ''' <param name="GGUIDPadre"></param>
    Public Function ControllaMuoviDistinta(ByVal Sistema As CSistema, Dettaglio As IDettaglio, ByVal Movimento As DatMovDistinta, ByVal GGUIDPadre As String, ByVal Qta As Single, ByRef Righeminime As List(Of DataRow), ByRef Righemassime As List(Of DataRow), ByRef errore As CPocketSell.CErrore) As Boolean
        errore.Reset()
        Try

            ' Reads the non-deleted (eli=0) child rows of GGUIDPadre; this method goes down
            ' exactly one level and does not call itself.
            Dim RowMovDistinta As DataTable = Sistema.Tabella("SELECT * FROM " & Movimento.NomeTabella & " WHERE gguidp='" & NT.CONVAP(GGUIDPadre) & "' and eli=0 ")

            For Each RMDDistinta As DataRow In RowMovDistinta.Rows
                ' The incoming quantity scales the child's own quantity: Qta 2 with a child
                ' CampoQta of 3 gives QtaTMP 6.
                Dim QtaTMP As Single = Qta * RMDDistinta(Movimento.CampoQta)

                ' Condizione is appended directly after the gguid test, so it must be empty or
                ' begin with its own connective such as AND.
                Dim DT As DataTable = Sistema.Tabella("SELECT " & Movimento.CampoQtaPadre & "," & Movimento.CampoQtaControllo & " FROM " & Movimento.NomeTabellaPadre & " WHERE gguid='" & RMDDistinta(Movimento.TGGUID) & "' " & Movimento.Condizione)
                If DT.Rows.Count > 0 Then
                    Dim QtaControllo As Single = DT.Rows(0)(Movimento.CampoQtaControllo)

                    ' Qta Controllo è il padre delle Qta Controllo
                    If QtaTMP > QtaControllo Then
                        ' The row added is always Movimento.Riga, not the child row, so one
                        ' movement can be added several times.
                        Righemassime.Add(Movimento.Riga)
                    End If
                    If QtaControllo + QtaTMP < 0 Then
                        Righeminime.Add(Movimento.Riga)
                    End If
                End If
            Next
        Catch ex As Exception
            ' On failure the caller sees E375 through the shared errore object.
            errore.CodiceErrore = "E375"
            errore.MessaggioErrore = ex.Message
            Return False
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Controlla che tutte le qta siano coerenti
    ''' </summary>
    Public Function ControllaDisponibilitaDistinta(ByVal Sistema As CSistema, Dettaglio As IDettaglio, ByVal Movimento As DatMovDistinta, ByRef Righeminime As List(Of DataRow), ByRef Righemassime As List(Of DataRow), ByRef errore As CPocketSell.CErrore) As Boolean
        errore.Reset()
        Try

            ' Starts from the movement's own GGUID and scales by Movimento.ValoreQta instead of a
            ' passed-in quantity.
            Dim RowMovDistinta As DataTable = Sistema.Tabella("SELECT * FROM " & Movimento.NomeTabella & " WHERE gguidp='" & NT.CONVAP(Movimento.GGUID) & "' and eli=0 ")

            For Each RMDDistinta As DataRow In RowMovDistinta.Rows
                Dim QtaTMP As Single = Movimento.ValoreQta * RMDDistinta(Movimento.CampoQta)

                ' gguid is selected as well so the parent record can serve as the starting point
                ' of the next level.
                Dim DT As DataTable = Sistema.Tabella("SELECT gguid," & Movimento.CampoQtaPadre & "," & Movimento.CampoQtaControllo & " FROM " & Movimento.NomeTabellaPadre & " WHERE gguid='" & RMDDistinta(Movimento.TGGUID) & "' " & Movimento.Condizione)
                If DT.Rows.Count > 0 Then
                    Dim QtaControllo As Single = DT.Rows(0)(Movimento.CampoQtaControllo)

                    ' Qta Controllo è il padre delle Qta Controllo
                    If QtaTMP > QtaControllo Then
                        Righemassime.Add(Movimento.Riga)
                    End If
                    If QtaControllo + QtaTMP < 0 Then
                        Righeminime.Add(Movimento.Riga)
                    End If

                    ' Only the two all-levels movement types go one level deeper. There the
                    ' multiplier is the component's QtaControllo, not ValoreQta: QtaControllo 10
                    ' with a grandchild quantity of 2 gives QtaTMP 20.
                    If Movimento.Movimento = DatMovDistinta.TipoMovimento.TuttiLivelliAlto Or Movimento.Movimento = DatMovDistinta.TipoMovimento.TuttiLivelliBasso Then

                        ' The callee resets errore and fills it on failure, so its E375 reaches
                        ' the caller unchanged.
                        If Not ControllaMuoviDistinta(Sistema, Dettaglio, Movimento, CStr(DT.Rows(0)("gguid")), QtaControllo, Righeminime, Righemassime, errore) Then
                            Return False
                        End If

                    End If
                End If
            Next
        Catch ex As Exception
            errore.CodiceErrore = "E376"
            errore.MessaggioErrore = ex.Message
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Controlla la movimentazione articoli
    ''' </summary>
    ''' <param name="Sistema">Sistema in uso</param>
    ''' <returns>Ritorna vero o falso</returns>
    Public Function ControllaDisponibilitaArticoli(ByVal Sistema As CSistema, Dettaglio As IDettaglio, OperazioniStati As List(Of Object()), MovimentazioniTotali As List(Of DatMovimentazioni), MovimentiDistintaTotali As List(Of DatMovDistinta), ByRef errore As CPocketSell.CErrore) As Boolean
        errore.Reset()
        Try

            ' Each entry holds a minimum message, a maximum message, the rows below zero and the
            ' rows above the parent quantity. The entries are only shown after every state has
            ' been processed.
            Dim ListaErroriTA As New List(Of Object())
            'GESTIONE DEI CONTROLLI SUGLI STATI
            For Each itemTMP As Object() In OperazioniStati
                ' Items of OperazioniStati are arrays indexed by position: 0 the field, 1 the JSON
                ' settings, 2 direct movements, 3 bill-of-materials movements, 4 the condition
                ' arrays.
                Dim CampoTMP As CCampoControllo
                CampoTMP = CType(itemTMP(0), CCampoControllo)
                ' When index 4 is Nothing the whole state is skipped, including the movement
                ' checks further down, because they sit inside this If.
                If Not IsNothing(itemTMP(4)) Then
                    For Each Jconds As JArray In CType(itemTMP(4), IEnumerable)
                        For Each condTMP As JObject In Jconds
                            ' A condition whose TA value names no entry in
                            ' Dettaglio.TabelleAggiuntive is ignored.
                            If Dettaglio.TabelleAggiuntive.ContainsKey(condTMP("TA").ToString) Then
                                Dim LIstaRImaste As New List(Of DataRow)
                                With Dettaglio.TabelleAggiuntive(condTMP("TA").ToString).TabellaDati
                                    For Each riga As DataRow In .Rows
                                        ' A condition with an empty MES flags no rows at all.
                                        If condTMP("MES").ToString <> "" Then
                                            ' REG picks the test, and a row is collected when it
                                            ' matches that test. 1 flags rows whose string form
                                            ' differs from VAL1; 2 flags rows whose string form
                                            ' equals VAL1.
                                            Select Case CInt(condTMP("REG"))
                                                Case 1
                                                    If MMain.DB.ConvertiValoreRigaInStringa(Sistema, .Columns(condTMP("TAQTA").ToString), riga(condTMP("TAQTA").ToString), False) = condTMP("VAL1").ToString Then
                                                        'dont't do
                                                    Else
                                                        LIstaRImaste.Add(riga)
                                                    End If
                                                Case 2
                                                    If MMain.DB.ConvertiValoreRigaInStringa(Sistema, .Columns(condTMP("TAQTA").ToString), riga(condTMP("TAQTA").ToString), False) = condTMP("VAL1").ToString Then
                                                        LIstaRImaste.Add(riga)
                                                    End If
                                                Case 3
                                                    ' Cases 3 to 6 flag a row when the comparison fails.
                                                    ' For example, REG 3 with VAL1 10 flags a value of
                                                    ' 12.
                                                    If Not riga(condTMP("TAQTA").ToString) < CDbl(NT.CONVI(CDbl(condTMP("VAL1").ToString))) Then
                                                        LIstaRImaste.Add(riga)
                                                    End If
                                                Case 4
                                                    If Not riga(condTMP("TAQTA").ToString) <= CDbl(NT.CONVI(CDbl(condTMP("VAL1").ToString))) Then
                                                        LIstaRImaste.Add(riga)
                                                    End If
                                                Case 5
                                                    If Not riga(condTMP("TAQTA").ToString) > CDbl(NT.CONVI(CDbl(condTMP("VAL1").ToString))) Then
                                                        LIstaRImaste.Add(riga)
                                                    End If
                                                Case 6
                                                    If Not riga(condTMP("TAQTA").ToString) >= CDbl(NT.CONVI(CDbl(condTMP("VAL1").ToString))) Then
                                                        LIstaRImaste.Add(riga)
                                                    End If
                                                Case 7
                                                    ' Flags values strictly between VAL1 and VAL2: with
                                                    ' 5 and 10, the value 7 is flagged and 10 is not.
                                                    If Not (riga(condTMP("TAQTA").ToString) <= CDbl(NT.CONVI(CDbl(condTMP("VAL1").ToString))) Or riga(condTMP("TAQTA").ToString) >= CDbl(NT.CONVI(CDbl(condTMP("VAL2").ToString)))) Then
                                                        LIstaRImaste.Add(riga)
                                                    End If
                                                Case 8
                                                    ' Flags values from VAL2 up to VAL1 inclusive: with
                                                    ' VAL1 10 and VAL2 5, the value 7 is flagged. Any
                                                    ' REG value not listed flags nothing.
                                                    If Not (riga(condTMP("TAQTA").ToString) > CDbl(NT.CONVI(CDbl(condTMP("VAL1").ToString))) Or riga(condTMP("TAQTA").ToString) < CDbl(NT.CONVI(CDbl(condTMP("VAL2").ToString)))) Then
                                                        LIstaRImaste.Add(riga)
                                                    End If
                                                Case 9
                                                    If Not MMain.DB.ConvertiValoreRigaInStringa(Sistema, .Columns(condTMP("TAQTA").ToString), riga(condTMP("TAQTA").ToString), False).Contains(condTMP("VAL1").ToString) Then
                                                        LIstaRImaste.Add(riga)
                                                    End If
                                            End Select
                                        End If
                                    Next
                                End With
                                ' All flagged rows are marked before the user is asked, so the
                                ' marks stay even when saving goes ahead.
                                If LIstaRImaste.Count > 0 Then
                                    For Each rigaTMP As DataRow In LIstaRImaste
                                        rigaTMP("CC") = 4
                                    Next
                                    ' TSAV 0 blocks the save with MES as the message. Any other
                                    ' value asks with MES, and only a No stops the save, with the
                                    ' STOPSAVE text from NT.TR.
                                    If CInt(condTMP("TSAV")) = 0 Then
                                        errore.CodiceErrore = "E000"
                                        errore.MessaggioErrore = condTMP("MES").ToString
                                        Return False
                                    Else
                                        If NT.CBOX(CStr(condTMP("MES")), FMessaggio.TipoPulsanti.SINO, FMessaggio.TipoIcona.Domanda, "OK") = FMessaggio.TipoMessaggio.No Then
                                            errore.CodiceErrore = "E000"
                                            errore.MessaggioErrore = NT.TR("STOPSAVE")
                                            Return False
                                        End If
                                    End If
                                End If
                            End If
                        Next
                    Next

                    ' These two lists are created once per state and shared by all its JSON
                    ' entries. Rows therefore accumulate across entries, and every entry added to
                    ' ListaErroriTA for this state refers to the same lists.
                    Dim Mov As New List(Of DataRow)
                    Dim MOvdist As New List(Of DataRow)


                    For Each json As JObject In CType(itemTMP(1), IEnumerable)
                        ' With CKTAQTA set to 1, each direct movement is compared with the
                        ' CampoQtaPadre value of its parent record.
                        If json("CKTAQTA").ToObject(Of Integer)() = 1 Then

                            For Each CKMov As DatMovimentazioni In CType(itemTMP(2), IEnumerable)
                                Dim DTQta As DataTable = Sistema.Tabella("SELECT " & CKMov.CampoQtaPadre & " FROM " & CKMov.NomeTabellaPadre & " WHERE gguid='" & NT.CONVAP(CKMov.GGUID) & "' " & CKMov.Condizione)
                                If DTQta.Rows.Count > 0 Then
                                    Dim Qta As Single
                                    Qta = DTQta.Rows(0)(CKMov.CampoQtaPadre)

                                    ' ValoreQta 8 against a parent quantity of 5 goes to the
                                    ' maximum list. A parent quantity of 5 with ValoreQta -7 gives
                                    ' -2 and goes to the minimum list.
                                    If CKMov.ValoreQta > Qta Then
                                        MOvdist.Add(CKMov.Riga)
                                    End If
                                    If Qta + CKMov.ValoreQta < 0 Then
                                        Mov.Add(CKMov.Riga)
                                    End If
                                End If
                            Next
                            ListaErroriTA.Add(New Object() {json("MSAMIN").ToString, json("MSAMAX").ToString, Mov, MOvdist})
                        End If
                        If json("CKTDQTA").ToObject(Of Integer)() = 1 Then

                            'sono nella condizione CK = 1 e TD=1 qui devo andare a controllare la distinta che ogni sua componente soddisfa la TA
                            For Each CKMov As DatMovDistinta In CType(itemTMP(3), IEnumerable)
                                ' Mov and MOvdist are passed as the minimum and maximum lists, so
                                ' bill-of-materials rows join the same lists. A failure returns at
                                ' once with the callee's E375 or E376.
                                If Not ControllaDisponibilitaDistinta(Sistema, Dettaglio, CKMov, Mov, MOvdist, errore) Then
                                    Return False
                                End If
                            Next
                            ListaErroriTA.Add(New Object() {json("MSDMIN").ToString, json("MSDMAX").ToString, Mov, MOvdist})
                        End If
                    Next
                End If

            Next
            ' The minimum message is handled first, then the maximum message. An empty message
            ' suppresses both the marking and the prompt for its list, and any No ends the save
            ' with STOPSAVE.
            For Each Error1 As Object() In ListaErroriTA
                If CStr(Error1(0)) <> "" And CType(Error1(2), List(Of DataRow)).Count > 0 Then
                    For Each riga As DataRow In CType(Error1(2), List(Of DataRow))
                        riga("CC") = 4
                    Next
                    If NT.CBOX(CStr(Error1(0)), FMessaggio.TipoPulsanti.SINO, FMessaggio.TipoIcona.Domanda, "OK") = FMessaggio.TipoMessaggio.No Then
                        errore.CodiceErrore = "E000"
                        errore.MessaggioErrore = NT.TR("STOPSAVE")
                        Return False
                    End If
                End If
                If CStr(Error1(1)) <> "" And CType(Error1(3), List(Of DataRow)).Count > 0 Then
                    For Each riga As DataRow In CType(Error1(3), List(Of DataRow))
                        riga("CC") = 4
                    Next
                    If NT.CBOX(CStr(Error1(1)), FMessaggio.TipoPulsanti.SINO, FMessaggio.TipoIcona.Domanda, "OK") = FMessaggio.TipoMessaggio.No Then
                        errore.CodiceErrore = "E000"
                        errore.MessaggioErrore = NT.TR("STOPSAVE")
                        Return False
                    End If
                End If
            Next
            Return True
        Catch ex As Exception
            ' Other exceptions, such as a VAL1 that CDbl cannot parse or a missing JSON key, end
            ' up here as E377.
            errore.CodiceErrore = "E377"
            errore.MessaggioErrore = ex.Message
            Return False
        End Try
    End Function

End Class
