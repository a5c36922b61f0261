' Reacts to edits in a detail view and builds mail text from templates. When a field is left, or
' changes, the code runs per-table scripts indexed by table name plus script type, both compiled
' and Lua. It then pushes the new value into subtable conditions, read triggers, additional
' tables, expressions, Ripartitori and pending documents. Table row edits take a narrower version
' of the same path. The BLOCCAMODATT flag stops all of this while expressions are being
' recomputed. Errors go into the shared MMain.Errore and are shown through VisualizzaErrore
' instead of being thrown.
Imports System.Data.SqlClient
Imports Zenrerex.Documentale
Imports NCalc
Imports DevExpress.XtraEditors
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports DevExpress.Utils
Imports DevExpress.XtraDiagram
Imports DevExpress.XtraLayout
Imports DevExpress.XtraGrid.Views.Grid

Imports System.IO
Imports MoonSharp.Interpreter
Imports DevExpress.LookAndFeel
Imports System.Security.Cryptography
Imports System.Drawing.Imaging
Imports DevExpress.Diagram.Core

Partial Friend Class CPocketSell


    ''' <summary>
    ''' Runs the ValoreInModificaScheda scripts for the field being left. The lookup key is the
    ''' table name, "-" and the script type. The compiled script runs first; if it fails, the error
    ''' is shown and the Lua scripts still run. The Lua scripts run in list order, and the first one
    ''' that fails stops the rest.
    ''' </summary>
    Public Sub CampoLasciato(ByVal Dettaglio As IDettaglio, ByVal Campo As CDati.CCampoControllo)
        ' Returns at once while BLOCCAMODATT is set, so values written during expression
        ' recalculation in CambioValoreCampoDettaglio do not start scripts.
        If Dettaglio.BLOCCAMODATT Then Exit Sub
        If IsNothing(MMain.NT.Sistema) = True Then Exit Sub
        Try
            If Sistema.IndiceScript.ContainsKey(Dettaglio.NomeTabella & "-" & TipoScript.ValoreInModificaScheda) Then
                If Sistema.IndiceScript(Dettaglio.NomeTabella & "-" & TipoScript.ValoreInModificaScheda).Execute(MMain.FM, MMain.NT, MMain.DB, Dettaglio, Campo, MMain.Errore) = False Then
                    MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                End If
            End If

            If Sistema.IndiceScriptLUA.ContainsKey(Dettaglio.NomeTabella & "-" & TipoScript.ValoreInModificaScheda) Then
                For Each Script As CLUA.CScriptLUA In Sistema.IndiceScriptLUA(Dettaglio.NomeTabella & "-" & TipoScript.ValoreInModificaScheda)
                    ' Lua scripts read the current detail and field from the "dataview" and
                    ' "datafield" globals. These are rebound before every run, so a script never
                    ' sees the detail or field from an earlier call.
                    DirectCast(Script.Script.Globals("dataview"), CLUA.DataView).Dettaglio = Dettaglio
                    DirectCast(Script.Script.Globals("datafield"), CLUA.DataField).Campo = Campo
                    If MMain.LUA.Esegui(Script, MMain.Errore, True) = False Then
                        MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                        Exit Sub
                    End If
                Next
            End If

        Catch ex As Exception
            ' Reset clears any earlier error before the exception is recorded under code E299B and
            ' shown.
            MMain.Errore.Reset()
            MMain.Errore.CodiceErrore = "E299B"
            MMain.Errore.MessaggioErrore = ex.Message
            MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
        End Try
    End Sub

    ''' <summary>
    ''' Finds the first local subtable whose field is NomeCampo and reapplies the selection of the
    ''' row with the given gguid, using the subtable's "ABBI" parameter. Both grid views then redraw
    ''' their focused row. Exit Sub means only the first matching subtable is handled.
    ''' </summary>
    Public Sub CambioValoreSottoTabellaDettaglio(ByVal Dettaglio As IDettaglio, ByVal NomeCampo As String, ByVal GGUIDRiga As String)
        ' The keys are copied into a list first, so the loop does not enumerate the dictionary
        ' itself.
        Dim ElencoCampi As New List(Of String)(Dettaglio.SottoTabelleLocali.Keys)
        For Each CK As String In ElencoCampi
            Dim STCD As CBOXSottoTabella = Dettaglio.SottoTabelleLocali(CK)
            If STCD.Campo.NomeCampo = NomeCampo Then
                Dim VDati As DataTable = STCD.Griglia.DataSource
                ' Looks up the row in the grid's DataTable by gguid. If no row matches, the
                ' reselection is skipped, but the focused rows are still refreshed below.
                Dim DRT() As DataRow = VDati.Select("gguid='" & GGUIDRiga & "'")
                If DRT.Count > 0 Then
                    STCD.CampiFatti.Clear()
                    STCD.SelezionataRiga(DRT(0), STCD.Campo.Parametri("ABBI"), VDati, True, True)
                End If
                STCD.VistaGriglia.RefreshRow(STCD.VistaGriglia.FocusedRowHandle)
                STCD.VistaGriglia2.RefreshRow(STCD.VistaGriglia2.FocusedRowHandle)
                Exit Sub
            End If
        Next
    End Sub

    ''' <summary>
    ''' Main propagation after a field value changes. Unlike CampoLasciato, a failing compiled
    ''' script here aborts everything, and a Lua exception is caught, shown and also aborts. The
    ''' steps after the scripts follow a fixed order: subtable conditions, detail triggers,
    ''' additional tables, detail expressions, Ripartitori and pending documents.
    ''' </summary>
    Public Sub CambioValoreCampoDettaglio(ByVal Dettaglio As IDettaglio, ByVal Campo As CDati.CCampoControllo)
        If Dettaglio.BLOCCAMODATT Then Exit Sub
        If IsNothing(MMain.NT.Sistema) = True Then Exit Sub
        If Sistema.IndiceScript.ContainsKey(Dettaglio.NomeTabella & "-" & TipoScript.ValoreCambiatoScheda) Then
            If Sistema.IndiceScript(Dettaglio.NomeTabella & "-" & TipoScript.ValoreCambiatoScheda).Execute(MMain.FM, MMain.NT, MMain.DB, Dettaglio, Campo, MMain.Errore) = False Then
                MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                Exit Sub
            End If
        End If

        If Sistema.IndiceScriptLUA.ContainsKey(Dettaglio.NomeTabella & "-" & TipoScript.ValoreCambiatoScheda) Then
            Try
                For Each Script As CLUA.CScriptLUA In Sistema.IndiceScriptLUA(Dettaglio.NomeTabella & "-" & TipoScript.ValoreCambiatoScheda)
                    DirectCast(Script.Script.Globals("dataview"), CLUA.DataView).Dettaglio = Dettaglio
                    DirectCast(Script.Script.Globals("datafield"), CLUA.DataField).Campo = Campo
                    If MMain.LUA.Esegui(Script, MMain.Errore, True) = False Then
                        MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                        Exit Sub
                    End If
                Next
            Catch ex As Exception
                MMain.FM.VisualizzaErrore(ex.Message)
                Exit Sub

            End Try
        End If

        ' The detail is marked as modified only after every script has succeeded, so a failing
        ' script leaves MODATT untouched.
        Dettaglio.MODATT = True
        Dim ElencoCampi As New List(Of String)(Dettaglio.SottoTabelleLocali.Keys)
        For Each CK As String In ElencoCampi
            Dim STCD As CBOXSottoTabella = Dettaglio.SottoTabelleLocali(CK)
            ' Only conditions already keyed "[Field]" are updated, and none are added. The stored
            ' value is Campo(False), converted to SQL text by PreparaCampoXSQL for the current
            ' database type.
            If STCD.Condizioni.ContainsKey("[" & Campo.NomeCampo & "]") Then STCD.Condizioni("[" & Campo.NomeCampo & "]") = MMain.DB.PreparaCampoXSQL(Campo.TipoCampo, MMain.NT.Sistema.TipoDB, Campo(False))
        Next

        ' A trigger is recalculated when its "key" or "cond" text names the field in bracket or
        ' brace form. For example, a field Cliente matches a cond containing "{Cliente}".
        ' ChiaviTerminate is shared by every trigger in this pass. A failure is shown and the loop
        ' goes on.
        If Dettaglio.TriggerLettura.Count > 0 Then
            Dim ChiaviTerminate As New List(Of String)
            For Each Trg As JObject In Dettaglio.TriggerLettura
                If (Trg("key").ToString.Contains("[" & Campo.NomeCampo & "]") Or Trg("key").ToString.Contains("{" & Campo.NomeCampo & "}") Or Trg("cond").ToString.Contains("[" & Campo.NomeCampo & "]") Or Trg("cond").ToString.Contains("{" & Campo.NomeCampo & "}")) Then
                    If Not MMain.CE.CalcolaTriggerDettaglio(Trg, Dettaglio, ChiaviTerminate, MMain.Errore) Then
                        MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                    End If
                End If
            Next
        End If

        ' For each additional table, subtable conditions and expression keys are matched only in
        ' brace form "{Field}". An updated condition also resets that subtable's pairings. Any
        ' failing recalculation aborts the remaining propagation.
        Dim ElencoCampiTabella As New List(Of String)(Dettaglio.TabelleAggiuntive.Keys)
        For Each Chiave As String In ElencoCampiTabella
            Dim ElencoCampiSottoTabella As New List(Of String)(Dettaglio.TabelleAggiuntive(Chiave).SottoTabelleLocali.Keys)
            For Each C As String In ElencoCampiSottoTabella
                Dim STCD As CBOXSottoTabella = Dettaglio.TabelleAggiuntive(Chiave).SottoTabelleLocali(C)
                If STCD.Condizioni.ContainsKey("{" & Campo.NomeCampo & "}") Then
                    STCD.Condizioni("{" & Campo.NomeCampo & "}") = MMain.DB.PreparaCampoXSQL(Campo.TipoCampo, MMain.NT.Sistema.TipoDB, Campo(False))
                    STCD.ResetAbbinamenti()
                End If
            Next
            If Dettaglio.TabelleAggiuntive(Chiave).ChiaviEspressioni.ContainsKey("{" & Campo.NomeCampo & "}") Then
                If Not Dettaglio.TabelleAggiuntive(Chiave).ForzaRicalcoloEspressioni(MMain.Errore) Then
                    MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                    Exit Sub
                End If
            End If
            If Dettaglio.TabelleAggiuntive(Chiave).TriggerLettura.Count > 0 Then
                ' Calcolato makes ForzaRicalcoloTrigger run at most once per table, even when
                ' several of its triggers name the field.
                Dim Calcolato As Boolean = False
                For Each Trg As JObject In Dettaglio.TabelleAggiuntive(Chiave).TriggerLettura
                    If Trg("key").ToString.Contains("{" & Campo.NomeCampo & "}") And Calcolato = False Then
                        If Not Dettaglio.TabelleAggiuntive(Chiave).ForzaRicalcoloTrigger(MMain.Errore) Then
                            MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                            Exit Sub
                        Else
                            Calcolato = True
                        End If
                    End If
                Next
            End If
        Next

        If Dettaglio.ChiaviEspressioni.Count > 0 Then
            If Dettaglio.ChiaviEspressioni.ContainsKey("[" & Campo.NomeCampo & "]") Or Dettaglio.ChiaviEspressioni.ContainsKey("{" & Campo.NomeCampo & "}") Then
                ' BLOCCAMODATT stays set while the detail expressions are computed. Any field
                ' changes those expressions make reach this method or CampoLasciato, which then
                ' return at once instead of recursing. The flag is cleared on both the success
                ' path and the failure path.
                Dettaglio.BLOCCAMODATT = True
                If Not MMain.CE.CalcolaEspressioniDettaglio(Dettaglio, MMain.Errore) Then
                    Dettaglio.BLOCCAMODATT = False
                    ' This error is shown on the detail itself, not on the main form.
                    Dettaglio.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                    Exit Sub
                End If
                Dettaglio.BLOCCAMODATT = False
            End If
        End If

        ' Each Ripartitore that lists the field is told about the new value. The first failure
        ' stops the remaining ones and the pending-documents step.
        For Each R As CLRipartitore In Dettaglio.Ripartitori
            If R.ListaCampi.Contains(Campo.NomeCampo) Then
                If Not R.ValoreCambiato(Campo, MMain.Errore) Then
                    MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                    Exit Sub
                End If
            End If
        Next

        If IsNothing(Dettaglio.DocumentiInSospeso) = False Then
            ' When the pending-documents data is loaded and its CPCOL column is this field, the
            ' data is marked as not loaded.
            If Dettaglio.DocumentiInSospeso.DatiCaricati And Dettaglio.DocumentiInSospeso.CPCOL = Campo.NomeCampo Then
                Dettaglio.DocumentiInSospeso.DatiCaricati = False
            End If
        End If

    End Sub

    ''' <summary>
    ''' Empty hook: nothing happens before table rows are deleted.
    ''' </summary>
    Public Sub PreEliminazioneRigheTabella(ByVal Dettaglio As IDettaglio, ByVal Tabella As CTabella, ByVal RigheEliminate As List(Of DataRow))
    End Sub

    Public Sub ControlloRigaEliminataTabella(ByVal Dettaglio As IDettaglio, ByVal Tabella As CTabella, ByVal Riga As DataRow)
        ' Passes the deleted row on to the pending-documents handler, but only when one exists.
        If IsNothing(Dettaglio.DocumentiInSospeso) = False Then Dettaglio.DocumentiInSospeso.ControlloRigaEliminata(Dettaglio, Tabella, Riga)
    End Sub

    ''' <summary>
    ''' Forces a full recalculation. For each additional table it runs the triggers first, unless
    ''' SaltaTriggerTabelle is set, and then the expressions. The first table failure returns False,
    ''' with errore already filled by that table. A failure in the detail-level expressions is only
    ''' shown, and the function still returns True. An exception returns False with code E378.
    ''' </summary>
    Public Function ForzaRicalcoloEspressioni(ByVal Dettaglio As IDettaglio, ByRef errore As CErrore, Optional SaltaTriggerTabelle As Boolean = False) As Boolean
        errore.Reset()
        Try

            Dim ElencoCampiTabella As New List(Of String)(Dettaglio.TabelleAggiuntive.Keys)
            For Each Chiave As String In ElencoCampiTabella
                If SaltaTriggerTabelle = False Then
                    If Not Dettaglio.TabelleAggiuntive(Chiave).ForzaRicalcoloTrigger(errore) Then Return False
                End If
                If Not Dettaglio.TabelleAggiuntive(Chiave).ForzaRicalcoloEspressioni(errore) Then Return False

            Next
            If Not MMain.CE.CalcolaEspressioniDettaglio(Dettaglio, errore) Then MMain.FM.VisualizzaErrore(errore.MessaggioErrore)

        Catch ex As Exception
            errore.CodiceErrore = "E378"
            errore.MessaggioErrore = ex.Message
            Return False
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Row-level counterpart of CambioValoreCampoDettaglio. Names are qualified with the table, as
    ''' in "[Righe.Qta]" or "{Righe.Qta}". No scripts run here, and BLOCCAMODATT is only checked,
    ''' never set.
    ''' </summary>
    Public Sub CambioValoriTabellaDettaglio(ByVal Dettaglio As IDettaglio, ByVal Tabella As CTabella, ByVal Campo As CDati.CCampoControllo, ByVal Riga As DataRow, Optional CalcoloEspressioni As Boolean = True)
        If Dettaglio.BLOCCAMODATT Then Exit Sub
        Dettaglio.MODATT = True
        ' With no Campo the triggers are skipped entirely, because there is no qualified name to
        ' match.
        If Dettaglio.TriggerLettura.Count > 0 And IsNothing(Campo) = False Then
            Dim ChiaviTerminate As New List(Of String)
            For Each Trg As JObject In Dettaglio.TriggerLettura
                If (Trg("key").ToString.Contains("[" & Tabella.NomeTabella & "." & Campo.NomeCampo & "]") Or Trg("key").ToString.Contains("{" & Tabella.NomeTabella & "." & Campo.NomeCampo & "}") Or Trg("cond").ToString.Contains("[" & Tabella.NomeTabella & "." & Campo.NomeCampo & "]") Or Trg("cond").ToString.Contains("{" & Tabella.NomeTabella & "." & Campo.NomeCampo & "}")) Then
                    If Not MMain.CE.CalcolaTriggerDettaglio(Trg, Dettaglio, ChiaviTerminate, MMain.Errore) Then
                        MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                    End If
                End If
            Next
        End If

        ' With a Campo, the expressions are recomputed only if they depend on that qualified
        ' column, and a failure is shown without stopping. With no Campo, they are always
        ' recomputed, and a failure is shown on the detail and exits before the summary refresh.
        ' CalcoloEspressioni False skips both cases.
        If Dettaglio.ChiaviEspressioni.Count > 0 And CalcoloEspressioni Then
            If IsNothing(Campo) = False Then
                If Dettaglio.ChiaviEspressioni.ContainsKey("[" & Tabella.NomeTabella & "." & Campo.NomeCampo & "]") Or Dettaglio.ChiaviEspressioni.ContainsKey("{" & Tabella.NomeTabella & "." & Campo.NomeCampo & "}") Then
                    If Not MMain.CE.CalcolaEspressioniDettaglio(Dettaglio, MMain.Errore) Then
                        MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                    End If
                End If
            Else
                If Not MMain.CE.CalcolaEspressioniDettaglio(Dettaglio, MMain.Errore) Then
                    Dettaglio.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                    Exit Sub
                End If

            End If

        End If
        ' Grid summaries are refreshed after the recalculation so totals show the new values.
        ' Pending documents are told about the change only when a row is given.
        Tabella.VistaGriglia.UpdateSummary()
        If IsNothing(Dettaglio.DocumentiInSospeso) = False And IsNothing(Riga) = False Then Dettaglio.DocumentiInSospeso.ModificatoValoreTabella(Dettaglio, Tabella, Campo, Riga)

    End Sub

    ''' <summary>
    ''' BloccoTesto is a base64 document that is loaded into the shared MMain.FM.TFinale control,
    ''' which is cleared first so nothing from an earlier call remains. Each text field's Name holds
    ''' JSON with NC (column), TC (field type) and MS (mask). The field text becomes the formatted
    ''' value from Riga, and a missing column or DBNull is formatted as Nothing. Any exception, such
    ''' as a Name that is not this JSON, shows the error and returns "".
    ''' </summary>
    Private Function GeneraBloccoTemplateMail(ByVal BloccoTesto As String, ByVal Riga As DataRow) As String
        Dim Risultato As String = ""

        With MMain.FM.TFinale
            .ResetContents()
            Try
                Dim binaryData As Byte() = Convert.FromBase64String(BloccoTesto)

                .Load(binaryData, CType(2, TXTextControl.BinaryStreamType))

                For K As Integer = 0 To .TextFields.Count - 1
                    Dim ST As TXTextControl.TextField = .TextFields(K)
                    Dim Chiave As Dictionary(Of String, Object) = Nothing
                    Chiave = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(ST.Name)
                    Dim NomeCampo As String = Chiave("NC").ToString
                    Dim TipoCampo As CDati.TipoCampo = Chiave("TC")
                    Dim Maschera As String = Chiave("MS").ToString
                    Dim Valore As String = ""
                    If Riga.Table.Columns.Contains(NomeCampo) AndAlso Not IsDBNull(Riga(NomeCampo)) Then
                        Valore = FormattaCampoTemplateMail(TipoCampo, Riga(NomeCampo), Maschera)
                    Else
                        Valore = FormattaCampoTemplateMail(TipoCampo, Nothing, Maschera)
                    End If
                    ST.Text = Valore
                    ' Clearing the name means a filled field no longer begins with "<", so the
                    ' cleanup loop below also removes it.
                    ST.Name = ""
                Next
                'Cancello tutti i campi che sono rimasti senza valori, perchè elementi grafici inseriti dalll'utente
                Dim Cont As Boolean = True
                ' Removes every text field whose name does not start with "<"; an empty name
                ' counts as not starting with "<". After each removal the scan starts again,
                ' because removing a field shifts the indexes. It ends when a full pass removes
                ' nothing.
                While Cont = True
                    Cont = False
                    For K As Integer = 0 To .TextFields.Count - 1
                        Dim ST As TXTextControl.TextField = .TextFields(K)
                        If Mid(ST.Name, 1, 1) <> "<" Then
                            .TextFields.Remove(ST, True)
                            Cont = True
                            Exit For
                        End If
                    Next
                End While

                Risultato = .Text
            Catch ex As Exception
                MMain.FM.VisualizzaErrore(ex.Message)

                Return ""
            End Try
        End With
        Return Risultato
    End Function

    ''' <summary>
    ''' Turns a row value into template text. Nothing gives a placeholder: "" for text-like types
    ''' and dates, zero for numeric types and "p" for Check. A value that is present but zero gives
    ''' "", so a null number shows as "0" while a stored zero shows as blank. Types that no Case
    ''' handles fall through to "".
    ''' </summary>
    Private Function FormattaCampoTemplateMail(ByVal Tipo As CDati.TipoCampo, ByVal Valore As Object, ByVal Maschera As String) As String
        Dim Risultato As String = ""
        If IsNothing(Valore) Then
            Select Case Tipo
                Case CDati.TipoCampo.Testo, CDati.TipoCampo.Nota, CDati.TipoCampo.Elenco, CDati.TipoCampo.Email, CDati.TipoCampo.ContatoreGlobale, CDati.TipoCampo.SottoTabella, CDati.TipoCampo.RipartitoreValore, CDati.TipoCampo.ElencoCheck, CDati.TipoCampo.ElencoUtenti
                    Return ""
                Case CDati.TipoCampo.StatoDocumento, CDati.TipoCampo.Albero, CDati.TipoCampo.PosizioneGeografica, CDati.TipoCampo.Link, CDati.TipoCampo.Telefono, CDati.TipoCampo.ElencoStati, CDati.TipoCampo.File
                    Return ""
                Case CDati.TipoCampo.Percentuale, CDati.TipoCampo.Valuta, CDati.TipoCampo.NumeroIntero, CDati.TipoCampo.NumeroVirgola, CDati.TipoCampo.NumeroInteroBIG
                    ' For a null Valuta the mask uses the pipe format digits|culture. For example,
                    ' "2|it-IT" formats 0 as "c2" in the it-IT culture. Other numeric types pass
                    ' the mask to Format, and with no mask the result is "0".
                    If Maschera <> "" Then
                        If Tipo = CDati.TipoCampo.Valuta Then
                            Dim Parametri As String() = Split(Maschera, "|")
                            Dim Locali As String = "c" & Parametri(0)
                            Dim CULocaleIn As New System.Globalization.CultureInfo(Parametri(1))
                            Dim Val As Integer = 0
                            Return Val.ToString("c" & Parametri(0), CULocaleIn)
                        Else
                            Return Format(0, Maschera)
                        End If
                    Else
                        Return "0"
                    End If
                Case CDati.TipoCampo.Check
                    Return "p"
                Case CDati.TipoCampo.Data
                    Return ""
            End Select

        Else
            Select Case Tipo
                Case CDati.TipoCampo.NumeroVirgola
                    ' The default "n2" gives two decimals with group separators in the current
                    ' culture. A mask, when given, replaces it entirely.
                    Dim Mask As String = "n2"
                    If Maschera <> "" Then Mask = Maschera
                    Dim Val As Decimal = Valore
                    If Val = 0 Then
                        Return ""
                    Else
                        Return Val.ToString(Mask)
                    End If
                Case CDati.TipoCampo.Percentuale
                    Dim Mask As String = "P0"
                    If Maschera <> "" Then Mask = Maschera
                    ' The default mask "P0" is turned into "P", so the culture's default percent
                    ' decimals apply. A Single of 0.25 is shown as 25 percent.
                    If Mask = "P0" Then Mask = "P"
                    Dim Val As Single = Valore
                    If Val = 0 Then
                        Return ""
                    Else
                        Return Val.ToString(Mask)
                    End If
                Case CDati.TipoCampo.Valuta
                    ' For a present Valuta the mask is JSON, not the pipe format used for null
                    ' values. ND is the format string and CU1 the culture name, and the defaults
                    ' are "c2" and it-IT.
                    Dim Mask As String = "c2"
                    Dim Locale As String = "it-IT"
                    Dim Val As Decimal = Valore
                    If Maschera <> "" Then
                        Dim M As Dictionary(Of String, Object) = Nothing
                        M = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(Maschera)
                        If IsNothing(M) = False Then
                            Mask = M("ND").ToString
                            Locale = M("CU1").ToString
                        End If
                    End If

                    If Val = 0 Then
                        Return ""
                    Else
                        Dim CULocaleIn As New System.Globalization.CultureInfo(Locale)
                        Return Val.ToString(Mask, CULocaleIn)
                    End If
                Case CDati.TipoCampo.Check
                    If CBool(Valore) Then
                        Return "[X]"
                    Else
                        Return "[ ]"
                    End If
                Case CDati.TipoCampo.Data
                    Dim Dt As Date = Valore
                    ' "data"/"date" give the short date, "ora"/"time" the short time and "dataora"
                    ' the full date and time. Any other mask gives "", while no mask uses
                    ' Valore.ToString.
                    If Maschera <> "" Then
                        If Maschera = "data" Or Maschera = "date" Then
                            Return Dt.ToShortDateString
                        End If
                        If Maschera = "ora" Or Maschera = "time" Then
                            Return Dt.ToShortTimeString
                        End If
                        If Maschera = "dataora" Then
                            Return Dt.ToString
                        End If
                        Return ""
                    End If
                    Return Valore.ToString
                Case Else
                    ' Present values of types without their own Case are returned through the
                    ' function's String result.
                    Return Valore
            End Select
        End If

        Return ""

    End Function

End Class
