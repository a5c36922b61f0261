' Propagates quantity changes down a parent/child hierarchy stored in database tables, and loads
' detail records. MovimentaDistintaBase reads the children of one GGUID and adds each child's
' scaled quantity to its matching row in the parent table. For the two "all levels" movement types
' it then descends through MuoviDistinta, multiplying the quantity again at each level. The first
' failed update stops the walk and is reported through the ByRef error object.
Imports DevExpress.Spreadsheet
Imports Newtonsoft.Json.Linq
Imports DevExpress.Utils
Partial Class CDati
#Region "Dati normali"

    ''' <summary>
    ''' Qta arrives already scaled by every level above. For example, Qta 2 and a child quantity of
    ''' 3 adds 6 to that child's row and passes 6 down to its children. Recursion ends only where a
    ''' GGUID has no rows with eli=0.
    ''' </summary>
    Private Function MuoviDistinta(Sistema As CSistema, Movimento As DatMovDistinta, GGUIDPadre As String, Qta As Single, ByRef errore As CPocketSell.CErrore) As Boolean
        errore.Reset()
        Try
            Dim R = Sistema.Tabella("SELECT * FROM " & Movimento.NomeTabella & " WHERE gguidp='" & Replace(GGUIDPadre, "'", "''") & "' and eli=0")
            For Each RG As DataRow In R.Rows
                Dim QtaD As Single = Qta * RG(Movimento.CampoQta)
                ' The quantity is incremented in SQL (field = field + value) rather than
                ' overwritten. Condizione is appended as is after the quoted GGUID, so it has to
                ' be empty or begin with its own connector such as AND.
                Dim Q = "UPDATE " & Movimento.NomeTabellaPadre & " SET tid=" & NT.NTID & ",ut='" & Replace(Sistema.NomeUtente, "'", "''") & "'," & Movimento.CampoQtaPadre & "=" & Movimento.CampoQtaPadre & "+" & NT.CONVI(QtaD) & " WHERE gguid='" & Replace(RG(Movimento.TGGUID).ToString, "'", "''") & "' " & Movimento.Condizione
                ' Updates already executed at higher levels stay applied when a later one fails.
                If Not Sistema.EseguiSQL(Q, errore, "117", False) Then Return False
                If Not MuoviDistinta(Sistema, Movimento, RG(Movimento.TGGUID), QtaD, errore) Then Return False
            Next
        Catch ex As Exception
            ' E031 marks an exception inside the recursion, while E032 marks one at the top level.
            errore.CodiceErrore = "E031"
            errore.MessaggioErrore = ex.Message
            Return False
        End Try
        Return True
    End Function

    Public Function MovimentaDistintaBase(Sistema As CSistema, Movimento As DatMovDistinta, ByRef errore As CPocketSell.CErrore) As Boolean

        errore.Reset()
        Try
            Dim R = Sistema.Tabella("SELECT * FROM " & Movimento.NomeTabella & " WHERE gguidp='" & Replace(Movimento.GGUID, "'", "''") & "' and eli=0")
            For Each RG As DataRow In R.Rows
                Dim QtaD As Single = Movimento.ValoreQta * RG(Movimento.CampoQta)
                Dim Q = "UPDATE " & Movimento.NomeTabellaPadre & " SET tid=" & NT.NTID & ",ut='" & Replace(Sistema.NomeUtente, "'", "''") & "'," &
                        Movimento.CampoQtaPadre & "=" & Movimento.CampoQtaPadre & "+ " & NT.CONVI(QtaD) & " WHERE gguid='" & Replace(RG(Movimento.TGGUID).ToString, "'", "''") & "' " & Movimento.Condizione
                If Not Sistema.EseguiSQL(Q, errore, "118", False) Then Return False
                ' Both all-levels types descend the same way here. Any other type updates only the
                ' direct children.
                If (Movimento.Movimento = DatMovDistinta.TipoMovimento.TuttiLivelliAlto) Or (Movimento.Movimento = DatMovDistinta.TipoMovimento.TuttiLivelliBasso) Then
                    If Not MuoviDistinta(Sistema, Movimento, RG(Movimento.TGGUID), QtaD, errore) Then Return False
                End If
            Next
        Catch ex As Exception
            errore.CodiceErrore = "E032"
            errore.MessaggioErrore = ex.Message
            Return False
        End Try

        Return True
    End Function
    Public Sub EstraiRigheMovimentazione(Sistema As CSistema, Dettaglio As IDettaglio, Parametri As JArray, TabellaOriginale As Boolean, Inverti As Boolean, ByRef Movimentazioni As List(Of DatMovimentazioni), ByRef MovimentiDistinta As List(Of DatMovDistinta))
        Dim Movs As New List(Of DatMovimentazioni)
        For Each Params As JObject In Parametri
            ' A parameter is used only when its MD or M flag is not "0" and its TA names an
            ' existing additional table of the detail.
            If (Params("MD").ToString <> "0" Or Params("M").ToString <> "0") AndAlso Dettaglio.TabelleAggiuntive.ContainsKey(Params("TA").ToString) Then
                Dim Tabella As DataTable
                If TabellaOriginale Then
                    Tabella = Dettaglio.TabelleAggiuntive(Params("TA").ToString).TabellaDati
                Else
                    Tabella = Dettaglio.TabelleAggiuntive(Params("TA").ToString).CopiaTabella

                End If

                ' A failure is shown to the user and the loop moves on to the next parameter.
                If Not AggiungiMovimenti(Sistema, Params, Movimentazioni, MovimentiDistinta, Tabella, Inverti, Dettaglio, Nothing, Errore) Then
                    FM.VisualizzaErrore(Errore.MessaggioErrore)
                End If
            End If

        Next


    End Sub

    Public Function CaricaDettaglio(Sistema As CSistema, Dettaglio As IDettaglio, ByRef errore As CPocketSell.CErrore) As Boolean
        errore.Reset()

        Try
            ' The detail is read by GGUID, and the first matching row goes to the overload that
            ' fills the detail.
            Dim R As DataTable = Sistema.Tabella("Select * FROM " & Dettaglio.TabellaDB.NomeTabella & " WHERE GGUID='" & Replace(Dettaglio.GGUID, "'", "''") & "'")
            If R.Rows.Count > 0 Then
                Return CaricaDettaglio(Sistema, Dettaglio, R.Rows(0), errore)
            Else
                ' An empty GGUID means a new record and gets the table's "new" label. A GGUID with
                ' no matching row gets the error label instead. Both cases still return True; only
                ' an exception returns False.
                If Dettaglio.GGUID <> "" Then
                    Dettaglio.Etichetta = NT.TR("ERRORREAD")

                    If Not IsNothing(Dettaglio.VoceMenu) Then
                        Dettaglio.VoceMenu.Text = Dettaglio.Etichetta
                    End If
                Else
                    Dettaglio.Etichetta = Dettaglio.TabellaDB.EtichettaNuovo
                End If
            End If
        Catch ex As Exception
            errore.MessaggioErrore = ex.Message
            Return False
        End Try

        Return True
    End Function


#End Region


End Class
