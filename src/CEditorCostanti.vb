' Edits the rows of the so_constant table in a grid hosted by CTabella2 and writes the changes
' back. CaricaCostanti builds the key, value and description columns and binds the rows where eli
' is 0. Salva then walks that bound table: it inserts rows that lack a usable gguid, updates every
' row flagged NN, and refreshes the global constants. MODATT reports pending edits from the NN
' flags or from the grid's own flag, which Salva clears. CaricaCostanti must run before Salva, so
' that Griglia.DataSource holds a DataTable.
Imports System.Windows.Forms


''' <summary>Editor costanti</summary>
Partial Friend Class CEditorCostanti : Implements IOpzioni

    Public ReadOnly Property MODATT As Boolean Implements IOpzioni.MODATT

        Get

            ' Deleted rows are skipped because reading an item from a deleted DataRow throws.
            For Each rTemp As DataRow In CTabella2.TabellaDati.Rows
                If rTemp.RowState <> DataRowState.Deleted AndAlso rTemp.Item("NN") = True Then Return True
            Next

            ' With no NN row pending, the grid's own modified flag decides.
            If CTabella2.MODATT Then
                Return True
            Else
                Return False
            End If

        End Get

    End Property

    Public Sub New()
        Me.InitializeComponent()
        ' The form and the grid get the same background colour.
        Me.BackColor = NT.ColoreSfondo
        CTabella2.Sfondo = NT.ColoreSfondo
    End Sub

    Public Function Salva(ByRef errore As CPocketSell.CErrore) As Boolean Implements IOpzioni.Salva

        ' The error is reset so the caller sees only this call's outcome.
        errore.Reset()

        Try

            ' The open cell editor is closed and posted first, so the value being typed reaches
            ' the DataTable before the rows are read.
            CTabella2.VistaGriglia.CloseEditor()
            CTabella2.VistaGriglia.PostEditor()

            Dim dt As DataTable = CTabella2.Griglia.DataSource

            Dim sSQL As String = ""
            Dim lElenco As New List(Of String)

            For Each rTemp As DataRow In dt.Rows

                If rTemp.RowState <> DataRowState.Deleted Then

                    ' aggiungo il guid se non è nuova
                    If rTemp.Item("gguid") = "" Or Len(rTemp.Item("gguid")) = 6 Then
                        ' A row whose gguid is empty or 6 characters long counts as new. It is
                        ' flagged NN so the UPDATE below fills in all its columns. The INSERT
                        ' creates the record with only ind, the user and tidc. The new GUID then
                        ' replaces the old value so that the UPDATE's WHERE finds the record.
                        rTemp.Item("NN") = True
                        Dim sNuovoguid As String = Guid.NewGuid.ToString()
                        ' A failed insert ends the save. Rows already processed keep NN False, and
                        ' later rows keep their flags for the next attempt.
                        If Not NT.Sistema.EseguiSQL("INSERT INTO so_constant(gguid,ind,utc,tidc) VALUES ('" & sNuovoguid & "'," & rTemp.Item("ind") & ",'" & NT.CONVAP(NT.Sistema.NomeUtente) & "'," & NT.NTID() & ")", errore, "270", False) Then Return False
                        rTemp.Item("gguid") = sNuovoguid
                    End If


                    If rTemp.Item("NN") = True Then

                        ' The new tid is also written into the row, so the grid matches what is
                        ' stored.
                        rTemp.Item("tid") = NT.NTID()
                        ' Text columns are wrapped in quotes after NT.CONVAP. The eli, arc, ind,
                        ' dsq1 and dsq2 values go in unquoted, as their ToString.
                        sSQL = "UPDATE so_constant SET tid=" & rTemp.Item("tid") & ","

                        sSQL &= "eli=" & rTemp.Item("eli").ToString() & ","
                        sSQL &= "arc=" & rTemp.Item("arc").ToString() & ","

                        sSQL &= "ind=" & rTemp.Item("ind").ToString() & ","
                        sSQL &= "ut='" & NT.CONVAP(NT.Sistema.NomeUtente) & "',"
                        sSQL &= "uta='" & NT.CONVAP(rTemp.Item("uta").ToString()) & "',"
                        sSQL &= "gguidp='" & NT.CONVAP(rTemp.Item("gguidp").ToString()) & "',"

                        sSQL &= "exp='" & NT.CONVAP(rTemp.Item("exp").ToString()) & "',"
                        sSQL &= "tap='" & NT.CONVAP(rTemp.Item("tap").ToString()) & "',"
                        sSQL &= "dsp='" & NT.CONVAP(rTemp.Item("dsp").ToString()) & "',"
                        sSQL &= "dsc='" & NT.CONVAP(rTemp.Item("dsc").ToString()) & "',"
                        sSQL &= "dsq1=" & rTemp.Item("dsq1").ToString() & ","
                        sSQL &= "dsq2=" & rTemp.Item("dsq2").ToString() & ","

                        sSQL &= "constantdescription='" & NT.CONVAP(rTemp.Item("constantdescription").ToString()) & "',"
                        sSQL &= "constantkey='" & NT.CONVAP(rTemp.Item("constantkey").ToString()) & "',"


                        ' The row is matched on gguid, which the insert step above has already
                        ' replaced for a new row.
                        sSQL &= "constantvalue='" & NT.CONVAP(rTemp.Item("constantvalue").ToString()) & "' WHERE gguid='" & rTemp.Item("gguid") & "'"


                        ' FINITE LE COLONNE DA SALVARE
                        If Not NT.Sistema.EseguiSQL(sSQL, errore, "271", False) Then Return False

                        ' appena salvato rimetto false a nn
                        rTemp.Item("NN") = False

                    End If

                End If

            Next

            'aggiorno le variabili globali costanti 
            DB.Costanti = DB.ElencoCostanti(NT.Sistema)


            '   ricarico elenco tabelleDB per aggiornare le propietà 
            DB.ElencoTabelleDB.Clear()

            ' rimetto modatt falsa 
            CTabella2.MODATT = False

        Catch ex As Exception
            ' Updates that ran before the exception stay in the database. Only the in-memory
            ' refresh steps may be left undone.
            errore.CodiceErrore = "E195"
            errore.MessaggioErrore = ex.Message
            Return False
        End Try

        Return True

    End Function

    ''' <summary>
    ''' Configures the grid once, then replaces its data with the constants read from the database.
    ''' </summary>
    Public Function CaricaCostanti(ByRef errore As CPocketSell.CErrore) As Boolean

        errore.Reset()


        Try


            'aggiornamento colonne griglia
            If CTabella2.VistaGriglia.Columns.Count = 0 Then

                ' The columns are set up only while the grid has none, so reloading does not add
                ' duplicate columns. Moving, resizing, filtering and sorting are turned off.
                CTabella2.VistaGriglia.OptionsCustomization.AllowColumnMoving = False
                CTabella2.VistaGriglia.OptionsCustomization.AllowColumnResizing = False
                CTabella2.VistaGriglia.OptionsCustomization.AllowFilter = False
                CTabella2.VistaGriglia.OptionsCustomization.AllowSort = False

                CTabella2.VisualizzaBottoniSettaggi = True
                CTabella2.VisualizzaBottoneTabella = False
                CTabella2.VisualizzaBottoneGuida = True

                Dim Colonna As DevExpress.XtraGrid.Columns.GridColumn

                'aggiorno elenco colonne
                Colonna = DB.AggiungiColonnaGriglia(NT.Sistema, CTabella2.VistaGriglia, CTabella2, New CDati.CCampo(CDati.TipoCampo.Testo, "constantkey", NT.TR("KEY"), 150, NT.ColoreTestoColonna, NT.ColoreSfondoColonna), True, errore, False)
                ' If a column cannot be added, the load stops and returns False.
                If IsNothing(Colonna) Then Return False
                Colonna.ToolTip = ""
                Colonna.OptionsColumn.FixedWidth = True


                Colonna = DB.AggiungiColonnaGriglia(NT.Sistema, CTabella2.VistaGriglia, CTabella2, New CDati.CCampo(CDati.TipoCampo.Testo, "constantvalue", NT.TR("VALUE"), 150, NT.ColoreTestoColonna, NT.ColoreSfondoColonna), True, errore, False)
                If IsNothing(Colonna) Then Return False
                Colonna.ToolTip = ""
                Colonna.OptionsColumn.FixedWidth = True


                ' Unlike the key and value columns, the description column is not given a fixed
                ' width.
                Colonna = DB.AggiungiColonnaGriglia(NT.Sistema, CTabella2.VistaGriglia, CTabella2, New CDati.CCampo(CDati.TipoCampo.Testo, "constantdescription", NT.TR("DESCRIPTION"), 150, NT.ColoreTestoColonna, NT.ColoreSfondoColonna), True, errore, False)
                If IsNothing(Colonna) Then Return False
                Colonna.ToolTip = ""


            End If

            ' la carico da dll sistema
            Dim tCostanti As DataTable
            ' Only rows with eli=0 are read, ordered by ind. The result replaces whatever the grid
            ' held.
            tCostanti = NT.Sistema.Tabella("SELECT * FROM so_constant WHERE eli=0 ORDER BY ind")
            CTabella2.TabellaDati = tCostanti


        Catch ex As Exception
            errore.CodiceErrore = "E196"
            errore.MessaggioErrore = ex.Message
            Return False
        End Try

        Return True

    End Function

    Private Sub CTabella2_PremutoGuida(sender As Object) Handles CTabella2.PremutoGuida

        ' The help button opens the "constant" link and shows its error message if that fails.
        If Not NT.LinkRedirect("constant", Errore) Then
            FM.VisualizzaErrore(Errore.MessaggioErrore)
        End If

    End Sub

End Class
