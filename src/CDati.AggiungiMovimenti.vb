' Turns the detail rows of a document into pending quantity changes and then applies them to the
' tables those changes target. MuoviStatiDocumento loads the parent row, reads child rows for each
' JSON rule and passes them to AggiungiMovimenti. AggiungiMovimenti fills two shared lists: merged
' stock movements and bill-of-materials movements. MuoviStatiDocumento then runs the stock UPDATEs
' first and the bill-of-materials movements second. It finally refreshes each table that was
' touched, so the lists must be complete before any SQL is executed.
Imports Newtonsoft.Json.Linq

Partial Friend Class CDati

    ''' <summary>
    ''' Appends to the caller's lists instead of returning them, so MuoviStatiDocumento can call it
    ''' once per rule and collect every movement before it writes anything; on an exception it sets
    ''' E034 and returns False.
    ''' </summary>
    Public Function AggiungiMovimenti(Sistema As CSistema, Parametro As JObject, Movimentazioni As List(Of DatMovimentazioni), MovimentiDistinta As List(Of DatMovDistinta), Tabella As DataTable, Inverti As Boolean, DettaglioPadre As IDettaglio, RigaPadre As DataRow, ByRef errore As CPocketSell.CErrore) As Boolean
        errore.Reset()
        'Aggiunge un elenco di movimentazioni in base a quanto contenuto nella tabella
        Try
            ' A missing table adds nothing and counts as success.
            If IsNothing(Tabella) Then
                Return True
            End If
            Dim EseguiControlloContabilitaAnno As Boolean = False
            ' Reset for each row further down; it only decides whether the row's DatMovimentazioni
            ' was merged into an existing entry or must be appended.
            Dim Trovato As Boolean = False
            'Calcolo movimentazione del magazzino
            If Parametro("M").ToString <> "0" And Sistema.ListaTabelle.Contains(MMain.NT.NPAR(Parametro("TR").ToString)) Then
                'Dati meno variabili per le movimentazioni
                Dim CampoChiave As String = MMain.NT.NPAR(Parametro("TAGGUID").ToString)
                Dim CampoQta As String = MMain.NT.NPAR(Parametro("TAQTA").ToString)
                ' The stock block runs only when rule "M" is not "0" and the table named in "TR"
                ' is in Sistema.ListaTabelle; CampoQtaPadre holds that table name, while
                ' CampoQtaPadrePadre holds the field from "TRQTA" that gets incremented.
                Dim CampoQtaPadre As String = MMain.NT.NPAR(Parametro("TR").ToString)
                Dim CampoQtaPadrePadre As String = MMain.NT.NPAR(Parametro("TRQTA").ToString)
                Dim SQLCondizione As String = Parametro("SQLM").ToString
                ' The placeholders found in the "SQLM" text are filled in per row below, so each
                ' row can end up with a different condition.
                Dim ElencoCondizioni As List(Of String) = MMain.NT.EstraiListaCondizioni(SQLCondizione)
                ' Ciclo su tutte le righe della tabella passata per estrarre le movimentazioni
                For Each rr As DataRow In Tabella.Rows
                    ' Reading fields of a deleted DataRow throws, so such rows are skipped before
                    ' any value is touched.
                    If rr.RowState <> DataRowState.Deleted Then
                        ' A row moves stock only if its eli field is 0, its key is not empty and
                        ' its quantity is not zero.
                        If CBool(rr("eli") = 0 And rr(CampoChiave) <> "" And rr(CampoQta) <> 0) Then
                            'Se ho valori movimentabili aggiungo alla lista
                            Dim DM As New DatMovimentazioni
                            With DM
                                .NomeTabellaPadre = CampoQtaPadre
                                .GGUID = rr(CampoChiave)
                                .ValoreQta = rr(CampoQta)
                                .CampoQtaPadre = CampoQtaPadrePadre
                                .Riga = rr
                                .Condizione = SQLCondizione
                                'Controllo condizioni per eventuale escusione della movimentazione
                                For Each c As String In ElencoCondizioni
                                    Dim Campo As String = MMain.NT.NPAR(c)
                                    'Aggiunge condizione da tabella attuale
                                    If Mid(c, 1, 1) = "[" AndAlso Tabella.Columns.Contains(Campo) Then
                                        ' A "[" placeholder takes the value of the current row's
                                        ' column, with single quotes doubled so the value stays a
                                        ' valid SQL literal.
                                        .Condizione = Replace(.Condizione, c, Replace(CStr(rr(Campo)), "'", "''"))
                                    End If
                                    'Aggiunge condizione da documento padre
                                    If Mid(c, 1, 1) = "{" Then
                                        ' A "{" placeholder is resolved from the parent side:
                                        ' first from DettaglioPadre's fields, then from RigaPadre.
                                        If Not IsNothing(DettaglioPadre) AndAlso DettaglioPadre.ElencoCampi.ContainsKey(Campo) Then
                                            .Condizione = Replace(.Condizione, c, Replace(CStr(DettaglioPadre.ElencoCampi(Campo)(False)), "'", "''"))
                                        End If
                                        ' Once the first Replace has run, the placeholder text is
                                        ' gone, so when both parents have the field the
                                        ' DettaglioPadre value is the one used.
                                        If Not IsNothing(RigaPadre) AndAlso RigaPadre.Table.Columns.Contains(Campo) Then
                                            .Condizione = Replace(.Condizione, c, Replace(CStr(RigaPadre(Campo)), "'", "''"))
                                        End If
                                    End If
                                Next
                                ' Conditions are appended after the WHERE on gguid, so a leading "
                                ' AND " is added unless the trimmed text already starts with AND
                                ' in any case; for example "dep='A'" becomes " AND dep='A'".
                                If .Condizione <> "" AndAlso UCase(Mid(Trim(.Condizione), 1, 3)) <> "AND" Then .Condizione = " AND " & .Condizione
                                ' The signs combine: a quantity of 5 with mode "2" becomes -5, and
                                ' with Inverti also set it returns to 5.
                                If Parametro("M").ToString = "2" Then .ValoreQta = -.ValoreQta
                                If Inverti Then .ValoreQta = -.ValoreQta
                                Trovato = False
                                ' Entries with the same table, GGUID, target field and resolved
                                ' condition are merged, so two rows of one item with 3 and 4 give
                                ' a single movement of 7.
                                For Each dmm As DatMovimentazioni In Movimentazioni
                                    If dmm.NomeTabellaPadre = .NomeTabellaPadre And dmm.GGUID = .GGUID And dmm.CampoQtaPadre = .CampoQtaPadre And dmm.Condizione = .Condizione Then
                                        ' In mode "3" the later row replaces the quantity instead
                                        ' of adding to it, so the same 3 and 4 give 4.
                                        If Parametro("M").ToString = "3" Then
                                            dmm.ValoreQta = .ValoreQta
                                        Else
                                            dmm.ValoreQta += .ValoreQta
                                        End If
                                        Trovato = True
                                        Exit For
                                    End If
                                Next
                            End With
                            ' A new entry is appended only if no match was found.
                            If Not Trovato Then Movimentazioni.Add(DM)
                        End If
                    End If
                Next
            End If

            'Calcolo movimentazione tabella della distinta base
            If Parametro("MD").ToString <> "0" And Sistema.ListaTabelle.Contains(MMain.NT.NPAR(Parametro("TR").ToString)) And Sistema.ListaTabelle.Contains(MMain.NT.NPAR(Parametro("TD").ToString)) Then
                'Dati meno variabili per le movimentazioni
                Dim CampoChiave As String = MMain.NT.NPAR(Parametro("TAGGUID").ToString)
                Dim CampoQta As String = MMain.NT.NPAR(Parametro("TAQTA").ToString)
                ' The bill-of-materials block needs "MD" not "0" and both the "TR" and "TD" tables
                ' to be present in Sistema.ListaTabelle.
                Dim CampoQtaTD As String = MMain.NT.NPAR(Parametro("TD").ToString)
                Dim CampoQtaDistinta As String = MMain.NT.NPAR(Parametro("TDQTA").ToString)
                Dim CampoGGUIDDistinta As String = MMain.NT.NPAR(Parametro("TDGGUID").ToString)
                Dim CampoCheckQtaPadre As String = MMain.NT.NPAR(Parametro("TDCKQTA").ToString)
                Dim CampoQtaPadre As String = MMain.NT.NPAR(Parametro("TR").ToString)
                Dim CampoQtaPadrePadre As String = MMain.NT.NPAR(Parametro("TRQTA").ToString)
                Dim SQLCondizione As String = Parametro("SQLD").ToString
                Dim ElencoCondizioni As List(Of String) = MMain.NT.EstraiListaCondizioni(SQLCondizione)
                ' Ciclo su tutte le righe della tabella passata per estrarre le movimentazioni
                For Each rr As DataRow In Tabella.Rows
                    If rr.RowState <> DataRowState.Deleted Then
                        If CBool(rr("eli") = 0 And rr(CampoChiave) <> "" And rr(CampoQta) <> 0) Then
                            'Se ho valori movimentabili aggiungo alla lista
                            Dim DM As New DatMovDistinta
                            With DM
                                .NomeTabella = CampoQtaTD
                                .GGUID = rr(CampoChiave)
                                .ValoreQta = rr(CampoQta)
                                .CampoQta = CampoQtaDistinta
                                .TGGUID = CampoGGUIDDistinta
                                ' The numeric "MD" value is stored as the movement type; its
                                ' comparison with DatMovDistinta.TipoMovimento below decides the
                                ' sign.
                                .Movimento = Parametro("MD").ToObject(Of Integer)
                                .NomeTabellaPadre = CampoQtaPadre
                                .CampoQtaPadre = CampoQtaPadrePadre
                                .Inverti = Inverti
                                .Riga = rr
                                .CampoQtaControllo = CampoCheckQtaPadre
                                ' The two "Basso" types negate the quantity, and Inverti negates
                                ' it again, so such a movement under Inverti keeps its original
                                ' sign.
                                If .Movimento = DatMovDistinta.TipoMovimento.PrimoLivelloBasso Or .Movimento = DatMovDistinta.TipoMovimento.TuttiLivelliBasso Then
                                    .ValoreQta = -.ValoreQta
                                End If
                                If Inverti Then
                                    .ValoreQta = -.ValoreQta
                                End If
                                ' Unlike the stock block, the resolved condition is not given a
                                ' leading " AND " here.
                                .Condizione = SQLCondizione
                                'Controllo condizioni per eventuale escusione della movimentazione
                                For Each c As String In ElencoCondizioni
                                    Dim Campo As String = MMain.NT.NPAR(c)
                                    'Aggiunge condizione da tabella attuale
                                    If Mid(c, 1, 1) = "[" AndAlso Tabella.Columns.Contains(Campo) Then
                                        .Condizione = Replace(.Condizione, c, Replace(CStr(rr(Campo)), "'", "''"))
                                    End If
                                    'Aggiunge condizione da documento padre
                                    If Mid(c, 1, 1) = "{" Then
                                        If Not IsNothing(DettaglioPadre) AndAlso DettaglioPadre.ElencoCampi.ContainsKey(Campo) Then
                                            .Condizione = Replace(.Condizione, c, Replace(CStr(DettaglioPadre.ElencoCampi(Campo)(False)), "'", "''"))
                                        End If
                                        If Not IsNothing(RigaPadre) AndAlso RigaPadre.Table.Columns.Contains(Campo) Then
                                            .Condizione = Replace(.Condizione, c, Replace(CStr(RigaPadre(Campo)), "'", "''"))
                                        End If
                                    End If
                                Next
                            End With
                            ' Bill-of-materials movements are never merged, so each qualifying row
                            ' adds its own entry.
                            MovimentiDistinta.Add(DM)
                        End If
                    End If
                Next
            End If

        Catch e As Exception
            ' Any exception, including a missing rule key or a missing column, ends in E034 with
            ' the exception message.
            errore.CodiceErrore = "E034"
            errore.MessaggioErrore = e.Message
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Moves stock for one document identified by GGUIDPadre, applying every rule in Parametri;
    ''' Inverti flips all signs and errors come back through errore.
    ''' </summary>
    Public Function MuoviStatiDocumento(Sistema As CSistema, NomeTabella As String, GGUIDPadre As String, Parametri As JArray, Inverti As Boolean, ByRef errore As CPocketSell.CErrore) As Boolean
        errore.Reset()
        Try
            Dim Movimentazioni As New List(Of DatMovimentazioni)
            Dim MovimentiDistinta As New List(Of DatMovDistinta)
            Dim TabelleCoinvolte As New List(Of String)
            ' The parent row is read first, because its fields resolve the "{" placeholders of
            ' every rule.
            Dim TD As DataTable = Sistema.Tabella("SELECT * FROM " & NomeTabella & " WHERE gguid='" & Replace(GGUIDPadre, "'", "''") & "'")
            ' With no parent document there is nothing to move, and this counts as success.
            If TD.Rows.Count = 0 Then Return True
            For Each jRegola As JObject In Parametri
                ' A rule runs if either its stock mode or its bill-of-materials mode is not "0".
                If jRegola("MD").ToString <> "0" Or jRegola("M").ToString <> "0" Then
                    ' The child rows are the rows of the rule's "TA" table whose gguidp matches
                    ' the parent.
                    Dim TT As DataTable = Sistema.Tabella("SELECT * FROM " & jRegola("TA").ToString & " WHERE gguidp='" & Replace(GGUIDPadre, "'", "''") & "'")
                    ' DettaglioPadre is passed as Nothing, so "{" placeholders come only from the
                    ' parent row TD.Rows(0); the first failing rule stops the whole method.
                    If Not AggiungiMovimenti(Sistema, jRegola, Movimentazioni, MovimentiDistinta, TT, Inverti, Nothing, TD.Rows(0), errore) Then
                        Return False
                    End If
                End If
            Next
            'Elabora movimentazione sulle tabelle
            If Movimentazioni.Count > 0 Then
                For Each dm As DatMovimentazioni In Movimentazioni
                    ' Entries whose merged total is zero, such as +5 and -5 on the same item, run
                    ' no UPDATE and do not mark their table as involved.
                    If dm.ValoreQta <> 0 Then
                        If Not TabelleCoinvolte.Contains(dm.NomeTabellaPadre) Then TabelleCoinvolte.Add(dm.NomeTabellaPadre)
                        ' The target field is increased by the signed quantity in place, and tid
                        ' and ut are set in the same statement; the resolved rule condition
                        ' follows the gguid match.
                        If Not Sistema.EseguiSQL("UPDATE " & dm.NomeTabellaPadre & " SET" &
                                                " tid=" & MMain.NT.NTID() &
                                                ",ut='" & Replace(Sistema.NomeUtente, "'", "''") & "'" &
                                                "," & dm.CampoQtaPadre & "=" & dm.CampoQtaPadre & "+" & MMain.NT.CONVI(dm.ValoreQta) &
                                                " WHERE gguid='" & Replace(dm.GGUID, "'", "''") & "' " & dm.Condizione, errore, "120", False) Then Return False
                    End If
                Next
            End If
            ' Esegue i movimenti della distinta base
            If MovimentiDistinta.Count > 0 Then
                For Each dm As DatMovDistinta In MovimentiDistinta
                    If dm.ValoreQta <> 0 Then
                        If Not TabelleCoinvolte.Contains(dm.NomeTabellaPadre) Then TabelleCoinvolte.Add(dm.NomeTabellaPadre)
                        ' These entries run only after every stock UPDATE has been issued, and
                        ' each is handed to MovimentaDistintaBase with the same errore.
                        If Not MovimentaDistintaBase(Sistema, dm, errore) Then
                            Return False
                        End If
                    End If
                Next
            End If
            ' Forza l'aggiornamento delle anagrafiche delle tabelle coinvolte
            If Not IsNothing(MMain.FM) Then
                ' Refreshes each table that was actually changed, once per table name; this step
                ' is skipped entirely when MMain.FM is Nothing.
                For Each NomeTabellaCoinvolta As String In TabelleCoinvolte
                    If Not MMain.FM.ForzaAggiornaAnagrafica(NomeTabellaCoinvolta, errore) Then
                        Return False
                    End If
                Next
            End If
        Catch e As Exception
            ' Unexpected exceptions are reported as E035, while failures from the called methods
            ' keep the code they set in errore.
            errore.CodiceErrore = "E035"
            errore.MessaggioErrore = e.Message
            Return False
        End Try
        Return True
    End Function

End Class
