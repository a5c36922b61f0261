' Splits a header amount into dated installment rows in an embedded grid table, using a split code
' that the database turns into entries with a percentage, a day offset and a month-end flag. The
' Struttura setter reads the JSON configuration: the header field names, the row column names, and
' the FROM/TO mappings. Dettaglio supplies the header record whose values feed the calculation.
' ValoreCambiato handles header edits: a change to the date, amount or split field rebuilds the
' rows, a confirm change is copied into every row, and any other field refreshes only the mappings
' that reference it. Row confirm edits flow back to the header through
' CTabella1_CambioValoriTabella, with BloccaRicalcolo guarding that write.
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports DevExpress.XtraGrid.Views.Base

Partial Friend Class CLRipartitore


    Dim _Dettaglio As IDettaglio = Nothing
    Public Property Dettaglio As IDettaglio
        Get
            Return _Dettaglio
        End Get
        Set(ByVal value As IDettaglio)
            _Dettaglio = value
            ' The label lists the labels of the date, split and amount fields, looked up by names
            ' that the Struttura setter fills, so Struttura has to be assigned before Dettaglio
            ' for the label to name the configured fields.
            Label1.Text = NT.TR("FORCALCRIP") & vbCrLf & vbCrLf & NT.TRD(_Dettaglio.ElencoCampi(CampoData).EtichettaCampo) & vbCrLf & _Dettaglio.ElencoCampi(CampoRipartitore).EtichettaCampo & vbCrLf & _Dettaglio.ElencoCampi(CampoValore).EtichettaCampo
        End Set
    End Property
    Dim _Struttura As JObject

    ''' <summary>
    ''' Header field names this component reads: the four configured fields, then one entry per
    ''' mapping FROM expression. The Struttura setter appends without clearing, so assigning it
    ''' twice adds duplicates.
    ''' </summary>
    Public ListaCampi As New List(Of String)

    Sub New()

        InitializeComponent()

        Me.BackColor = NT.ColoreSfondoFinestre

        ' Add, delete and reorder buttons are hidden because rows are produced only by the split
        ' calculation.
        CTabella1.VisualizzaBottone(CTabella.TipoBottone.Aggiungi) = False
        CTabella1.VisualizzaBottone(CTabella.TipoBottone.Elimina) = False
        CTabella1.VisualizzaBottone(CTabella.TipoBottone.Su) = False
        CTabella1.VisualizzaBottone(CTabella.TipoBottone.Giu) = False
        CTabella1.Sfondo = NT.ColoreSfondoFinestre

        ' Both controls fill the same area and start hidden. ValoreCambiato shows the table when
        ' every split input is present and shows the explanatory label otherwise.
        CTabella1.Visible = False
        CTabella1.Dock = DockStyle.Fill
        Label1.Dock = DockStyle.Fill
        Label1.Visible = False

    End Sub


    ''' <summary>
    ''' When set, the header amount and every value-mapped amount are negated before being split.
    ''' </summary>
    Dim Ribalta As Boolean = False

    ''' <summary>
    ''' These three hold column names in the row table, while the Campo* fields below hold field
    ''' names in the header record.
    ''' </summary>
    Dim CData As String = ""
    Dim CValore As String = ""
    Dim CConferma As String = ""

    Public CampoData As String = ""
    Dim CampoValore As String = ""
    Dim CampoConferma As String = ""
    Dim CampoRipartitore As String = ""

    Dim RigheDaEliminare As New List(Of String)

    ''' <summary>
    ''' Each element has FROM, an expression over header fields and constants, and TO, the row
    ''' column that receives its evaluated value.
    ''' </summary>
    Dim Abbinamenti As JArray = New JArray
    Dim AbbinamentiValori As JArray = New JArray
    Property Struttura As JObject
        Get
            Return _Struttura
        End Get
        Set(ByVal value As JObject)
            _Struttura = value
            Dim DAT As JObject = _Struttura("DAT")
            CTabella1.NomeTabella = DAT("TAA").ToString

            CampoData = NT.NPAR(DAT("CDP").ToString)
            CampoValore = NT.NPAR(DAT("CVP").ToString)
            CampoConferma = NT.NPAR(DAT("PAP").ToString)
            CampoRipartitore = NT.NPAR(DAT("CRIP").ToString)
            ListaCampi.Add(CampoData)
            ListaCampi.Add(CampoValore)
            ListaCampi.Add(CampoConferma)
            ListaCampi.Add(CampoRipartitore)
            CData = NT.NPAR(DAT("CDA").ToString)
            CValore = NT.NPAR(DAT("CVA").ToString)
            CConferma = NT.NPAR(DAT("PAA").ToString)

            ' The integer from the configuration becomes the Boolean flag, so any nonzero value
            ' turns sign reversal on.
            Ribalta = DAT("RIB").ToObject(Of Integer)

            Abbinamenti = DAT("ABBI")
            For Each Abb As JObject In Abbinamenti
                ListaCampi.Add(NT.NPAR(Abb("FROM").ToString))
            Next
            ' ABBIV is optional, and without it AbbinamentiValori stays an empty array, so no
            ' prorated value columns are written.
            If DAT.TryGetValue("ABBIV", Nothing) Then
                AbbinamentiValori = DAT("ABBIV")
            End If

        End Set
    End Property

    ''' <summary>
    ''' Re-evaluates every mapping and writes the results into all rows, for example after the
    ''' header record has been reloaded.
    ''' </summary>
    Sub RifaiAbbinamenti()
        For Each Abb As JObject In Abbinamenti
            ImpostaAbbinamenti(Abb("FROM").ToString, Abb("TO").ToString)
        Next
    End Sub

    Sub ImpostaAbbinamenti(CampoPartenza As String, CampoArrivo As String)
        Dim Valore As Object
        Try

            ' The expression is evaluated once, and the same result goes into every row.
            Valore = CreaAbbinamenti(CampoPartenza)
            CampoArrivo = NT.NPAR(CampoArrivo)

            CTabella1.VistaGriglia.BeginDataUpdate()
            Try
            For Each R As DataRow In CTabella1.TabellaDati.Rows

                If Not IsDBNull(R(CampoArrivo)) Then
                    ' A row is touched only when its cell is null or differs, and each touched row
                    ' gets its NN flag set so the grid records it as modified.
                    If IsDBNull(Valore) OrElse R(CampoArrivo) <> Valore Then
                        R("NN") = True
                        R(CampoArrivo) = Valore
                    End If
                Else
                    R("NN") = True
                    R(CampoArrivo) = Valore
                End If
            Next
            Finally
                CTabella1.VistaGriglia.EndDataUpdate()
            End Try

        Catch ex As Exception
            ' Failures are recorded in the global MMain.Errore rather than thrown, so callers such
            ' as ValoreCambiato carry on.
            MMain.Errore.CodiceErrore = "E321B"
            MMain.Errore.MessaggioErrore = ex.Message

        End Try

    End Sub

    ''' <summary>
    ''' Evaluates a mapping expression by replacing each token with its value. A "$" token names a
    ''' constant or parameter and keeps everything after the "$". Any other token loses its first
    ''' and last characters, so "[X]" gives X. The result is the expression text after all
    ''' replacements.
    ''' </summary>
    Private Function CreaAbbinamenti(ByVal Abbinamento As String)

        Dim Valore As String
        Valore = Abbinamento
        Dim Lista As List(Of String) = NT.EstraiListaCondizioni(Abbinamento)
        Dim nome As String = ""
        Dim TipoCampo = ""
        For Each S As String In Lista
            TipoCampo = Mid(S, 1, 1)
            If TipoCampo = "$" Then
                nome = Mid(S, 2, Len(S) - 1)
            Else
                nome = Mid(S, 2, Len(S) - 2)
            End If


            Select Case TipoCampo
                Case "["

                    ' An expression made of a single date field returns the raw field value, so
                    ' the row column receives a Date rather than its text form. An expression such
                    ' as "[A]-[B]" instead becomes a string with both fields converted.
                    If _Dettaglio.ElencoCampi(nome).TipoCampo = CDati.TipoCampo.Data And Lista.Count = 1 Then

                        Return _Dettaglio.ElencoCampi(nome)(False)
                    End If

                    Valore = Replace(Valore, S, MMain.DB.ConvertiValoreCampoInStringa(NT.Sistema, _Dettaglio.ElencoCampi(nome), _Dettaglio.ElencoCampi(nome)(False), True))
                Case "$"
                    ' A database constant of the same name takes priority, and NT.CPARAMETRO
                    ' supplies the value only when no such constant exists.
                    If MMain.DB.Costanti.ContainsKey(S) Then
                        Valore = Replace(Valore, S, MMain.DB.Costanti(S))
                    Else
                        Valore = Replace(Valore, S, NT.CPARAMETRO(S))
                    End If

            End Select

        Next

        Return Valore

    End Function
    ''' <summary>
    ''' Returns False only when an exception is caught, with errore carrying code E321. Every other
    ''' path returns True.
    ''' </summary>
    Function ValoreCambiato(Campo As CDati.CCampoControllo, ByRef errore As CPocketSell.CErrore) As Boolean
        Try
            errore.Reset()
            ' While CambioValoriTabella writes the confirm value back to the header, this flag
            ' makes the call return at once without touching the rows.
            If BloccaRicalcolo Then Return True
            Dim trovato As Boolean = False

            If CampoData = Campo.NomeCampo Then
                trovato = True
            ElseIf CampoValore = Campo.NomeCampo Then
                trovato = True
            ElseIf CampoConferma = Campo.NomeCampo Then
                ' The header confirm value is pushed into every row, and any row that changes is
                ' flagged in NN. The rows are not rebuilt, because trovato ends False.
                CTabella1.VistaGriglia.BeginDataUpdate()

                For Each R As DataRow In CTabella1.TabellaDati.Rows

                    If IsDBNull(R(CConferma)) OrElse R(CConferma) <> Campo(False) Then
                        R(CConferma) = Campo(False)
                        R("NN") = True
                    End If

                Next
                CTabella1.VistaGriglia.EndDataUpdate()
                trovato = False
            ElseIf CampoRipartitore = Campo.NomeCampo Then
                trovato = True
            End If
            ' Fields outside the four split inputs only refresh the mappings whose FROM text
            ' contains "[" + field + "]".
            If Not trovato Then

                For Each Abb As JObject In Abbinamenti
                    ' A mapping is refreshed only when its FROM text contains "[" plus the
                    ' field name plus "]". For example, FROM "[X] [Y]" matches field X.
                    If InStr(Abb("FROM").ToString, "[" & Campo.NomeCampo & "]") > 0 Then
                        ImpostaAbbinamenti(Abb("FROM").ToString, Abb("TO").ToString)
                    End If
                Next

                Return True

            End If

            Dim rip As Boolean = True

            ' The split runs only when date, amount, confirm and split code all hold a value.
            If IsDBNull(_Dettaglio.ElencoCampi(CampoData)(False)) Then rip = False
            If IsNothing(_Dettaglio.ElencoCampi(CampoData)(False)) Then rip = False
            If IsDBNull(_Dettaglio.ElencoCampi(CampoValore)(False)) Then rip = False
            If IsNothing(_Dettaglio.ElencoCampi(CampoValore)(False)) Then rip = False

            If IsDBNull(_Dettaglio.ElencoCampi(CampoConferma)(False)) Then rip = False
            If IsDBNull(_Dettaglio.ElencoCampi(CampoRipartitore)(False)) Then rip = False
            If IsNothing(_Dettaglio.ElencoCampi(CampoConferma)(False)) Then rip = False

            If rip Then
                CTabella1.Visible = True
                Label1.Visible = False

                Dim CampoTesta1 As Date = _Dettaglio.ElencoCampi(CampoData)(False)
                Dim CampoTesta2 As Double = Val(_Dettaglio.ElencoCampi(CampoValore)(False))
                Dim CampoTesta3 As Boolean = _Dettaglio.ElencoCampi(CampoConferma)(False)
                Dim CampoTesta4 As String = _Dettaglio.ElencoCampi(CampoRipartitore)(False)

                Dim Dati As DataTable = CTabella1.TabellaDati

                ' Since rip is True inside this block, the condition always holds. Every existing
                ' row is therefore copied into RigheEliminate and the table is emptied before the
                ' new shares are written.
                If CampoTesta4 = "" Or rip Then
                    CTabella1.VistaGriglia.BeginDataUpdate()
                    For Each R As DataRow In Dati.Rows
                        Dim R1 As DataRow = Dati.NewRow

                        R1.ItemArray = R.ItemArray
                        CTabella1.RigheEliminate.Add(R1)
                    Next
                    Dati.Rows.Clear()
                    CTabella1.VistaGriglia.EndDataUpdate()
                End If

                If Ribalta Then CampoTesta2 = -CampoTesta2
                ' When the lookup returns Nothing, the rows are left as they are and the method
                ' still returns True. Any problem reaches the caller only through errore.
                Dim RipCur As JArray = MMain.DB.RecuperaRipartitore(NT.Sistema, CampoTesta4, errore)

                If Not IsNothing(RipCur) Then
                    Dim Riga As DataRow
                    Dim Data1 As Date
                    Dim Conta As Integer
                    CTabella1.VistaGriglia.BeginDataUpdate()
                    Try
                    ' Rows not marked Deleted are reused in order before new rows are added, so
                    ' the Conta-th nonzero share lands in the Conta-th existing row.
                    Dim RigheCorrenti As New List(Of DataRow)
                    For Each Riga In Dati.Rows
                        If Riga.RowState <> DataRowState.Deleted Then RigheCorrenti.Add(Riga)
                    Next

                    Conta = 0

                    ' Mapping values are evaluated once per recalculation and copied unchanged
                    ' into every generated row.
                    Dim ColonneDestinazione As New List(Of Object())
                    For Each Abb As JObject In Abbinamenti
                        ColonneDestinazione.Add({NT.NPAR(Abb("TO").ToString), CreaAbbinamenti(Abb("FROM").ToString)})
                    Next
                    ' Each pair names a row column (TO) and a header field (FROM), and the header
                    ' value is prorated by P like the main amount.
                    Dim AbbinamentiVal As New List(Of Object())
                    For Each Abb As JObject In AbbinamentiValori
                        AbbinamentiVal.Add({NT.NPAR(Abb("TO").ToString), NT.NPAR(Abb("FROM").ToString)})
                    Next

                    For Each RipAtom As JObject In RipCur

                        ' Entries whose share is zero produce no row and do not advance Conta.
                        If CampoTesta2 / 100 * RipAtom("P").ToObject(Of Single) <> 0 Then


                            Dim CurRow As DataRow
                            If Conta + 1 > RigheCorrenti.Count Then
                                CurRow = CTabella1.AggiungiRiga(True)
                            Else
                                CurRow = RigheCorrenti(Conta)

                            End If

                            CurRow("NN") = True

                            ' The installment date is the header date plus G days.
                            Data1 = CampoTesta1.AddDays(RipAtom("G").ToObject(Of Integer))

                            If RipAtom("F").ToObject(Of Integer) = 1 Then
                                ' F = 1 moves the date to the last day of its month: day 17
                                ' becomes day 1, then the first of the next month, then one day
                                ' back.
                                Data1 = Data1.Date.AddDays(-Data1.Day + 1).AddMonths(1).AddDays(-1)
                            End If
                            CurRow(CData) = Data1
                            ' The share is the total divided by 100, times P. For example, a total
                            ' of 1000 with P 30 gives 300. The arithmetic is in Double precision.
                            CurRow(CValore) = CampoTesta2 / 100 * RipAtom("P").ToObject(Of Double)
                            CurRow(CConferma) = _Dettaglio.ElencoCampi(CampoConferma)(False)

                            For Each Ris() As Object In ColonneDestinazione
                                CurRow(Ris(0)) = Ris(1)
                            Next

                            For Each Ris() As Object In AbbinamentiVal
                                ' A header value of 200 with P 25 writes 50, or -50 when Ribalta
                                ' is set.
                                Dim Valore As Double = Val(_Dettaglio.ElencoCampi(CStr(Ris(1)))(False))
                                If Ribalta Then Valore = -Valore
                                CurRow(Ris(0)) = Valore / 100 * RipAtom("P").ToObject(Of Double)
                            Next

                            Conta += 1

                        End If
                    Next

                    ' Rows beyond the last share written are removed from the table.
                    For j As Integer = Conta To RigheCorrenti.Count - 1
                        ' Only rows whose gguid is longer than 6 characters are copied into
                        ' RigheEliminate before removal. Shorter or empty ones are simply dropped.
                        If RigheCorrenti(j)("gguid") <> "" And Len(RigheCorrenti(j)("gguid")) > 6 Then
                            Dim R As DataRow = Dati.NewRow


                            R.ItemArray = RigheCorrenti(j).ItemArray
                            CTabella1.RigheEliminate.Add(R)
                        End If
                        Dati.Rows.Remove(RigheCorrenti(j))
                    Next
                    RigheCorrenti.Clear()
                    Finally
                        CTabella1.VistaGriglia.EndDataUpdate()
                    End Try
                End If
            Else
                CTabella1.Visible = False
                Label1.Visible = True
            End If


        Catch ex As Exception
            errore.CodiceErrore = "E321"
            errore.MessaggioErrore = ex.Message
            Return False

        End Try

        Return True

    End Function

    ''' <summary>
    ''' Any cell edit sets MODATT on the header. An edit to the confirm column also recomputes the
    ''' header confirm value.
    ''' </summary>
    Private Sub CTabella1_CambioValoriTabella(Tabella As CTabella, Campo As CDati.CCampoControllo, Riga As DataRow, CalcolaEspressioni As Boolean) Handles CTabella1.CambioValoriTabella
        Dettaglio.MODATT = True
        If Campo.NomeCampo = CConferma Then
            ' The header value is 1 only when no row has 0 in its confirm column, and an empty
            ' table also gives 1.
            Dim CconfGlob As Integer = 1
            For Each R As DataRow In Tabella.TabellaDati.Rows
                If R(CConferma) = 0 Then CconfGlob = 0
            Next
            ' The write to the header field and its control is wrapped in this flag, so any
            ' ValoreCambiato call it causes returns at once instead of pushing the value back into
            ' every row.
            BloccaRicalcolo = True
            _Dettaglio.ElencoCampi(CampoConferma)(False) = CconfGlob
            If Not IsNothing(_Dettaglio.ElencoCampi(CampoConferma).Controllo) Then
                _Dettaglio.ElencoCampi(CampoConferma).Controllo(False) = CconfGlob
            End If

            BloccaRicalcolo = False
        End If
    End Sub
    Dim BloccaRicalcolo As Boolean = False
End Class
