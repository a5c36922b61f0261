''' <summary>
''' Form per la gestione delle colonne delle sottotabelle
''' </summary>
Friend Class FColSottoTabella
    ''' <summary>
    ''' Nome della sottotabella
    ''' </summary>
    Public NomeTabella As String = ""
    ''' <summary>
    ''' Puntatore alla sottotabella in oggetto
    ''' </summary>
    Public SottoTabella As CBOXSottoTabella = Nothing
    ''' <summary>
    ''' Inizializza il form
    ''' </summary>
    Sub New()

        InitializeComponent()

        'Disattiviamo la visualizzazione dei bottoni di settaggio (non servono perchè abbiamo il pulsante OK che è già di per sè un salvataggio parziale)
        CTabella1.VisualizzaBottoniSettaggi = False

        'Disattiviamo alcune funzoni che non servono in questo form
        CTabella1.VistaGriglia.OptionsCustomization.AllowColumnMoving = False
        CTabella1.VistaGriglia.OptionsCustomization.AllowColumnResizing = False
        CTabella1.VistaGriglia.OptionsCustomization.AllowFilter = False
        ' Sorting and filtering stay off so the row order built in VistaGriglia is the order the
        ' OK button turns into VisibleIndex values.
        CTabella1.VistaGriglia.OptionsCustomization.AllowSort = False
        ' Without add and delete the table keeps exactly one row per listed column.
        CTabella1.VisualizzaBottone(CTabella.TipoBottone.Aggiungi) = False
        CTabella1.VisualizzaBottone(CTabella.TipoBottone.Elimina) = False
        'Impostiamo le impostazioni estetiche
        LookAndFeel.SkinName = SkinFinestra
        BackColor = NT.ColoreSfondo
        TableLayoutPanel1.BackColor = NT.ColoreSfondo
        CTabella1.Sfondo = NT.ColoreSfondo

        SimpleButton4.Text = NT.TR("OK")
        Text = NT.TR("SELECTCOLUMNS")
    End Sub
    ''' <summary>
    ''' Vista della griglia di cui gestire le colonne
    ''' </summary>
    Public Property VistaGriglia As DevExpress.XtraGrid.Views.Grid.GridView
        Get
            Return _VistaGriglia

        End Get
        Set(value As DevExpress.XtraGrid.Views.Grid.GridView)
            _VistaGriglia = value
            Dim LTabella As New DataTable
            Dim LCol As DataColumn

            ' visibile

            LCol = New DataColumn()
            LCol.ColumnName = "visibile"
            LCol.DataType = System.Type.GetType("System.Int32")
            LTabella.Columns.Add(LCol)

            ' etichetta

            LCol = New DataColumn()
            LCol.ColumnName = "etichetta"
            LCol.DataType = System.Type.GetType("System.String")
            LTabella.Columns.Add(LCol)

            ' nomecampo

            LCol = New DataColumn()
            LCol.ColumnName = "nomecampo"
            LCol.DataType = System.Type.GetType("System.String")
            LTabella.Columns.Add(LCol)

            ' colonna ind

            LCol = New DataColumn()
            LCol.ColumnName = "ind"
            LCol.DataType = System.Type.GetType("System.Int32")
            LTabella.Columns.Add(LCol)

            Dim LListaNomiNV As New List(Of String)
            Dim LListaColonneV As New List(Of DevExpress.XtraGrid.Columns.GridColumn)

            'identifichiamo tutte le colonne che non sono visualizzabili
            For Each GridCol As DevExpress.XtraGrid.Columns.GridColumn In VistaGriglia.Columns
                ' Every column of VistaGriglia must carry a CDati.CCampoControllo in its Tag; only
                ' columns marked Visualizzabile are offered here, the rest are collected by name
                ' and never listed.
                Dim CampoControllo As CDati.CCampoControllo = GridCol.Tag
                'lo aggiungiamo al nostro elenco di colonne solo se è visibile nella sottotabella
                If NT.NPER(CampoControllo.Visualizzabile) Then
                    'la aggiungiamo al nostro elenco solo se è effettivamente visibile
                    If GridCol.Visible Then LListaColonneV.Add(GridCol)
                Else
                    LListaNomiNV.Add(GridCol.FieldName)
                End If
            Next

            'adesso abbiamo un elenco di elementi invertito....lo riordiniamo 
            For nIndex As Integer = 0 To LListaColonneV.Count - 1
                ' Swap pass over all pairs that leaves the visible columns in ascending
                ' VisibleIndex, so the rows follow the on-screen column order.
                For i As Integer = 0 To LListaColonneV.Count - 1
                    If LListaColonneV(nIndex).VisibleIndex < LListaColonneV(i).VisibleIndex Then
                        Dim l_SCO As Object = LListaColonneV(nIndex)
                        LListaColonneV(nIndex) = LListaColonneV(i)
                        LListaColonneV(i) = l_SCO

                    End If
                Next
            Next

            Dim LIndColonna As Integer = 0

            For Each GridCol As DevExpress.XtraGrid.Columns.GridColumn In LListaColonneV
                Dim LNuovaRiga As DataRow = LTabella.NewRow()

                ' Rows are numbered consecutively, visible columns first and hidden ones after: 3
                ' visible and 2 hidden give 0, 1, 2 then 3, 4.
                LNuovaRiga("ind") = LIndColonna
                LIndColonna += 1
                LNuovaRiga("visibile") = NT.CONVBO(GridCol.Visible)
                LNuovaRiga("etichetta") = GridCol.Caption
                LNuovaRiga("nomecampo") = GridCol.FieldName
                'aggiungiamo la riga ala tabella
                LTabella.Rows.Add(LNuovaRiga)
            Next
            'poi aggiungiamo le colonne non visibili........
            For Each GridCol As DevExpress.XtraGrid.Columns.GridColumn In VistaGriglia.Columns
                ' Only hidden columns that are still Visualizzabile get a row, with visibile set
                ' to 0.
                If GridCol.Visible = False And LListaNomiNV.Contains(GridCol.FieldName) = False Then
                    Dim LNuovaRiga As DataRow = LTabella.NewRow()

                    LNuovaRiga("ind") = LIndColonna
                    LIndColonna += 1
                    LNuovaRiga("visibile") = NT.CONVBO(GridCol.Visible) 'metti a true se vuoi le colonne completamente visibili
                    LNuovaRiga("etichetta") = GridCol.Caption
                    LNuovaRiga("nomecampo") = GridCol.FieldName
                    'aggiungiamo la riga ala tabella
                    LTabella.Rows.Add(LNuovaRiga)
                End If
            Next


            'Aggiungiamo la colonna visibile
            DB.AggiungiColonnaGriglia(NT.Sistema, CTabella1.VistaGriglia, CTabella1, New CDati.CCampo(CDati.TipoCampo.Check, "visibile", "visibile", 50), True, Errore, False).OptionsColumn.FixedWidth = True
            'aggiungiamo le altre colonne
            DB.AggiungiColonnaGriglia(NT.Sistema, CTabella1.VistaGriglia, CTabella1, New CDati.CCampo(CDati.TipoCampo.Testo, "etichetta", "campo", 50), False, Errore, False)

            CTabella1.TabellaDati = LTabella

        End Set
    End Property
    Private _VistaGriglia As DevExpress.XtraGrid.Views.Grid.GridView
    Private Sub SimpleButton4_Click(sender As Object, e As EventArgs) Handles SimpleButton4.Click
        Dim ltabella As DataTable = CTabella1.TabellaDati

        ' SottoTabella and NomeTabella must be set before OK is pressed; the flag stays raised
        ' while indices are rewritten and saved.
        SottoTabella.BloccaRiordinoColonne = True
        Dim FirstConfirmedColumn As DevExpress.XtraGrid.Columns.GridColumn = Nothing
        ' Pushes a pending check-box edit into the DataRow; without it the last toggle would be
        ' read as its old value.
        CTabella1.VistaGriglia.CloseEditor()
        CTabella1.VistaGriglia.PostEditor()

        Dim idx As Integer = 0
        ' Checked rows get consecutive VisibleIndex values in row order: A checked, B unchecked, C
        ' checked give A=0, C=1, and B hidden.
        For ind As Integer = 0 To CTabella1.VistaGriglia.RowCount - 1
            Dim riga As DataRow = CTabella1.VistaGriglia.GetDataRow(ind)
            If riga("nomecampo") = "codice" Then

            End If


            ' The nomecampo of each row must match a column FieldName in VistaGriglia.
            Dim colonna As DevExpress.XtraGrid.Columns.GridColumn = VistaGriglia.Columns.Item(riga("nomecampo"))
            If IsNothing(FirstConfirmedColumn) Then FirstConfirmedColumn = colonna

            If riga("visibile") = 0 Then
                colonna.Visible = False
                colonna.VisibleIndex = -1
            Else
                colonna.Visible = True
                colonna.VisibleIndex = idx
                idx += 1
            End If

        Next

        For Each riga As DataRow In ltabella.Rows
        Next
        ' On a failed save the error is shown and the form still closes.
        If SottoTabella.SalvaFormaGriglia(NomeTabella, VistaGriglia, Errore) = False Then
            FM.VisualizzaErrore(Errore.MessaggioErrore)
        End If
        SottoTabella.BloccaRiordinoColonne = False
        Close()
    End Sub
End Class
