' Barcode entry and two grid display hooks for the table control. A code entered in TextEdit1 is
' looked up in the data of a local sub-table. The result is one of three: the quantity on grid
' rows already linked to that record goes up, a new row with quantity 1 is added, or, when
' enabled, the user creates the missing record in a modal detail form and it is then added. After
' a change, the affected row's expressions and, if present, the Dettaglio expressions are
' recalculated. The grid handlers pass user-category edits to CambioValoriRiga and translate
' displayed text through NT.TRD, caching multi-value translations.
Partial Friend Class CTabella
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Event signatures for the control. The row-level ones carry the table and the DataRow
    ''' concerned, and the mouse ones also carry the MouseEventArgs.
    ''' </summary>
    Public Delegate Sub RigaAggiuntaEventHandler(ByVal Tabella As CTabella, ByVal Riga As DataRow)
    Public Delegate Sub RigaEliminataEventHandler(ByVal Tabella As CTabella, ByVal Riga As DataRow)
    Public Delegate Sub ControlloRigaEliminataEventHandler(ByVal Tabella As CTabella, ByVal Riga As DataRow)
    Public Delegate Sub ClickRigaEventHandler(Tabella As CTabella, Riga As DataRow, e As MouseEventArgs)
    Public Delegate Sub ClickDestroRigaEventHandler(Tabella As CTabella, Riga As DataRow, e As MouseEventArgs)
    Public Delegate Sub DoppioClickRigaEventHandler(Sender As CTabella, Riga As DataRow)
    Public Delegate Sub EventoBottonePremutoEventHandler(sender As Object, e As DevExpress.XtraBars.Docking2010.ButtonEventArgs, Verbo As String)
    Public Delegate Sub StileRigaEventHandler(Tabella As CTabella, e As DevExpress.XtraGrid.Views.Grid.RowCellStyleEventArgs)
    Public Delegate Sub CambioValoriTabellaEventHandler(ByVal Tabella As CTabella, Campo As CDati.CCampoControllo, ByVal Riga As DataRow, ByVal CalcolaEspressioni As Boolean)
    Public Delegate Sub CambioFocusRigaEventHandler(ByVal Tabella As CTabella, ByVal Riga As DataRow)
    Public Delegate Sub RiordinaColonneTabellaEventHandler()
    Public Delegate Sub ColonneFiltrateEventHandler()
    Public Delegate Sub RiordinateColonneEventHandler(Tabella As CTabella)
    Public Delegate Sub RiordinoRigheEventHandler(Sender As Object)
    Public Delegate Sub RigaEliminataDefinitivamenteEventHandler(Tabella As CTabella, Riga As DataRow)
    Public Delegate Sub PreEliminazioneRigheDefinitivamenteEventHandler(ByVal Tabella As CTabella, RigheEliminate As List(Of DataRow))
    Public Delegate Sub PreEliminazioneRigheELIEventHandler(ByVal Tabella As CTabella, RigheEliminate As List(Of DataRow))
    Public Delegate Sub PremutoGuidaEventHandler(ByVal sender As Object)
    Public Delegate Sub PremutoVideoEventHandler(ByVal sender As Object)
    Public Enum TipoBottone
        Nessuno
        Aggiungi
        Elimina
        Giu
        Su
        Altro
        SelezionaTutto
        Modificatori
        Commenti
        Script
        Tools
        Promemoria
        DettaglioRecord
    End Enum
    Private Structure SpostaRighe
        Dim IndiceRigaPartenza As Integer
        Dim IndiceRigaArrivo As Integer
    End Structure
    ''' <summary>
    ''' Driven by CodiceBarre_CampoSottoTabella (which sub-table field), CodiceBarre_CampoRicerca
    ''' (the column holding the code), CodiceBarre_CampoQta (the quantity column) and
    ''' CodiceBarre_Nuovo. Each stage is guarded by Fatto and by whether a source record was found,
    ''' so at most one of increment, add, or create-then-add runs.
    ''' </summary>
    Private Sub LetturaCodiceBarre(ByVal Valore As String)
        Try
            Dim RigaSoriginaria As DataRow = Nothing
            Dim SottoTabella As CBOXSottoTabella = Nothing
            ' Loops over a snapshot of the keys. SottoTabella keeps the last sub-table whose field
            ' matches even when its grid has no row for the code, and this is what lets the create
            ' stage run later.
            For Each Chiave As String In New List(Of String)(SottoTabelleLocali.Keys)
                Dim Sotto = SottoTabelleLocali(Chiave)
                If Sotto.Campo.NomeCampo = CodiceBarre_CampoSottoTabella Then
                    SottoTabella = Sotto
                    ' Builds a filter such as Campo='…' from the search column and the value
                    ' converted by NT.CONVAP. Only the first returned row is used.
                    Dim Righe() As DataRow = CType(Sotto.Griglia.DataSource, DataTable).Select(CodiceBarre_CampoRicerca & "='" & NT.CONVAP(Valore) & "'")
                    If Righe.Count > 0 Then
                        RigaSoriginaria = Righe(0)
                        Exit For
                    End If
                End If
            Next
            Dim Fatto As Boolean = False
            If Not IsNothing(RigaSoriginaria) Then ' se l' ho trovato provo aumentando
                For Each Riga2 As DataRow In _TabellaDati.Rows
                    ' Deleted rows are skipped because reading their current values throws. Every
                    ' remaining row linked to the scanned record through gguid_<field> is
                    ' incremented, not only the first. For example, scanning the same code twice
                    ' gives one row with quantity 2.
                    If Riga2.RowState <> DataRowState.Deleted And Riga2.RowState <> DataRowState.Detached Then
                        If Riga2("gguid_" & CodiceBarre_CampoSottoTabella) = RigaSoriginaria("gguid") Then
                            'Sono io
                            Riga2(CodiceBarre_CampoQta) += 1
                            ForzaRicalcoloEspressioniRiga(Riga2, Errore, False)
                            Fatto = True
                        End If
                    End If
                Next
            End If


            If Not Fatto And Not IsNothing(RigaSoriginaria) And Not IsNothing(SottoTabella) Then
                ' Uses the same sequence as after record creation below: reset CampiFatti, point
                ' RigaAttuale at the new row, set quantity 1, pass the source record to
                ' SelezionataRiga, then recalculate.
                SottoTabella.CampiFatti.Clear()

                Dim Riga As DataRow = AggiungiRiga(True)
                SottoTabella.RigaAttuale = Riga
                Riga(CodiceBarre_CampoQta) = 1
                SottoTabella.SelezionataRiga(RigaSoriginaria, SottoTabella.Campo.Parametri("ABBI"), CType(SottoTabella.Griglia.DataSource, DataTable), False, True)
                ForzaRicalcoloEspressioniRiga(Riga, Errore, False)
                Fatto = True
            End If


            If Not Fatto And IsNothing(RigaSoriginaria) And Not IsNothing(SottoTabella) Then

                ' An unknown code is offered for creation only when CodiceBarre_Nuovo = 1.
                ' Otherwise the scan changes nothing.
                If CodiceBarre_Nuovo = 1 Then
                    Dim TDB As CDati.CTabellaDB = DB.CreaCTabellaDB(NT.Sistema, SottoTabella.NomeTabella)

                    ' Builds a modal detail editor for the sub-table's DB table in insert mode.
                    ' The search column is prefilled with the scanned code, both in the field and
                    ' in its control when one exists.
                    Dim CDS As New CDettaglioMobile
                    Dim FD As New FDettaglioA(TDB.NomeTabella)
                    FD.Controls.Add(CDS)
                    CDS.Aggancio = DockStyle.Fill
                    CDS.FORMD = FD
                    CDS.TabellaDB = TDB
                    CDS.Etichetta = TDB.EtichettaNuovo
                    If CDS.ElencoCampi.ContainsKey(CodiceBarre_CampoRicerca) Then
                        CDS.ElencoCampi(CodiceBarre_CampoRicerca)(True) = Valore
                        If Not IsNothing(CDS.ElencoCampi(CodiceBarre_CampoRicerca).Controllo) Then
                            CDS.ElencoCampi(CodiceBarre_CampoRicerca).Controllo(True) = Valore
                        End If
                    End If
                    CDS.MODATT = True
                    FD.ShowDialog()
                    ' GGUID is read before the form is disposed. An empty value means nothing was
                    ' saved, and the method returns without recalculating Dettaglio.
                    Dim GGUIDNuovo = CDS.GGUID
                    FD.Dispose()
                    If GGUIDNuovo = "" Then
                        ' nessun record inserito
                        Exit Sub
                    Else
                        'Carico
                        SottoTabella.AggiornaSottoTabella(True)
                        ' The sub-table is reloaded first so that the new record is in its
                        ' DataTable. If the filter still finds nothing, no row is added and Fatto
                        ' stays False.
                        Dim Righe() As DataRow = CType(SottoTabella.Griglia.DataSource, DataTable).Select(CodiceBarre_CampoRicerca & "='" & NT.CONVAP(Valore) & "'")
                        If Righe.Count > 0 Then
                            SottoTabella.CampiFatti.Clear()

                            Dim Riga As DataRow = AggiungiRiga(True)
                            SottoTabella.RigaAttuale = Riga
                            Riga(CodiceBarre_CampoQta) = 1
                            SottoTabella.SelezionataRiga(Righe(0), SottoTabella.Campo.Parametri("ABBI"), CType(SottoTabella.Griglia.DataSource, DataTable), False, True)
                            ForzaRicalcoloEspressioniRiga(Riga, Errore, False)
                            Fatto = True
                        End If
                    End If
                End If
            End If

            If Fatto Then
                If Not IsNothing(Dettaglio) Then
                    NT.ForzaRicalcoloEspressioni(Dettaglio, Errore, False)
                End If
            End If
        Catch ex As Exception
            FM.VisualizzaErrore(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' An empty text box is ignored, so pressing the button with no code does nothing.
    ''' </summary>
    Private Sub TextEdit1_ButtonPressed(ByVal sender As Object, ByVal e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) Handles TextEdit1.ButtonPressed
        If TextEdit1.Text <> "" Then
            LetturaCodiceBarre(TextEdit1.Text)
        End If
    End Sub
    ''' <summary>
    ''' Acts only while AbilitaValueChanging is set and only for CategorieUtenti columns, so those
    ''' cells pass on each change while the edit is still in progress. The column Tag holds the
    ''' CCampoControllo.
    ''' </summary>
    Private Sub VistaGriglia_CellValueChanging(ByVal sender As Object, ByVal e As DevExpress.XtraGrid.Views.Base.CellValueChangedEventArgs) Handles VistaGriglia.CellValueChanging
        Try
            If Not AbilitaValueChanging Then Exit Sub
            Dim Campo As CDati.CCampoControllo = VistaGriglia.FocusedColumn.Tag
            If IsNothing(Campo) Then
                Exit Sub
            End If
            If Campo.TipoCampo = CDati.TipoCampo.CategorieUtenti Then
                Dim Riga As DataRow = VistaGriglia.GetDataRow(e.RowHandle)
                If IsNothing(Riga) Then
                    Exit Sub
                End If
                _MODATT = True
                ' ValoreCampoOLD receives the pending value from the event before CambioValoriRiga
                ' is called with True. _MODATT marks the table as modified.
                Campo.ValoreCampoOLD = e.Value
                CambioValoriRiga(VistaGriglia.FocusedColumn.Tag, Riga, True)
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Translates display text only when database translations are loaded and the column is listed
    ''' in ElencoCampiDaTradurre. The stored value is left unchanged.
    ''' </summary>
    Private Sub VistaGriglia_CustomColumnDisplayText(ByVal sender As Object, ByVal e As DevExpress.XtraGrid.Views.Base.CustomColumnDisplayTextEventArgs) Handles VistaGriglia.CustomColumnDisplayText
        If Not IsNothing(e.Value) Then
            If Not IsNothing(NT.TraduzioniDataBase) And ElencoCampiDaTradurre.ContainsKey(e.Column.FieldName) Then
                'Le tabelle non vengono tradotte e comunque non sono facilmente traducibili. Andrebbero cercate con ID transattivo Ai.
                If ElencoCampi(e.Column.FieldName).TipoCampo = CDati.TipoCampo.ElencoCheck Then
                    If e.Value <> "" Then
                        If TerminiTradottiListaCheck.ContainsKey(e.Value) Then
                            e.DisplayText = TerminiTradottiListaCheck(e.Value)
                            Exit Sub
                        Else
                            Dim ValM As String = ""
                            ' For example, "red,blue " splits into "red" and "blue ". Each item is
                            ' trimmed and passed to NT.TRD, giving "X, Y, ", and cutting the last
                            ' two characters leaves "X, Y".
                            For Each V0 As String In Split(e.Value, ",")
                                Dim VC As String = Trim(V0)
                                Dim V2 As String = NT.TRD(VC)
                                ValM &= V2 & ", "

                            Next
                            If ValM <> "" Then
                                ValM = ValM.Substring(0, Len(ValM) - 2)
                            End If
                            e.DisplayText = ValM
                            TerminiTradottiListaCheck.Add(e.Value, ValM)
                            Exit Sub
                        End If
                    End If

                Else
                    ' Other translatable fields are translated as one whole value.
                    e.DisplayText = NT.TRD(e.Value)
                    Exit Sub
                End If
            End If

        End If

    End Sub


End Class
