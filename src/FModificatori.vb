''' <summary>
''' Dialog for mapping modifiers to fields of a parent table through a grid. Setting tablenamePadre
''' builds the grid layout and binds a new empty table. Setting Modificatori adds rows to whatever
''' table the grid holds at that moment. Because tablenamePadre replaces the bound table, it must be
''' set before Modificatori, or the loaded rows are dropped. Combo buttons in the two yellow columns
''' open field pickers and store the chosen field in brackets. The OK button commits any pending
''' edit and raises StatoModificatori before closing, so the caller can tell a confirmed close from
''' any other.
''' </summary>
Class FModificatori
    ''' <summary>
    ''' Becomes True only through the OK button; closing the form any other way leaves it False.
    ''' </summary>
    Public StatoModificatori As Boolean = False

    Public Sub New()
        InitializeComponent()
        Me.LookAndFeel.SkinName = SkinFinestra

        Me.BackColor = NT.ColoreSfondo
        TableLayoutPanel1.BackColor = NT.ColoreSfondo
        TableLayoutPanel3.BackColor = NT.ColoreSfondo
        CTabella1.Sfondo = NT.ColoreSfondo
        CTabella1.VisualizzaBottoniSettaggi = True
        CTabella1.VisualizzaBottoneTabella = False
        CTabella1.VisualizzaBottoneGuida = True

        Me.Text = NT.TR("MODIFIERS")
        Me.Label1.Text = NT.TR("ALLERTMODIFIER")
        Me.SimpleButton4.Text = NT.TR("OK")
    End Sub

    ''' <summary>
    ''' Each list item is read by string key ("DESC", "CPMOD", "CPVAL"), so every element must
    ''' support that indexer at run time. A Nothing list adds no rows but still rebinds the current
    ''' table.
    ''' </summary>
    Public WriteOnly Property Modificatori As List(Of Object)
        Set(value As List(Of Object))
            Dim td As DataTable = CTabella1.TabellaDati
            If IsNothing(value) = False Then
                Dim cont As Integer = 0
                For Each x In value
                    Dim row As DataRow = td.NewRow
                    row.Item("gguid") = Guid.NewGuid.ToString
                    ' ind records the item's position in the list, so the third item gets 2.
                    row.Item("ind") = cont
                    row.Item("NN") = False
                    row.Item("CC") = 0
                    row.Item("descrizione") = x("DESC").ToString
                    row.Item("camposalvataggio") = x("CPMOD").ToString
                    row.Item("campovalore") = x("CPVAL").ToString
                    td.Rows.Add(row)
                    cont += 1
                Next
            End If
            ' Reassigning the same table makes the grid pick up the rows added above.
            CTabella1.TabellaDati = td
        End Set
    End Property

    Private _tablenamePadre As String = ""
    ''' <summary>
    ''' The setter builds the whole grid layout for the given parent table, so calling it again
    ''' replaces the bound table.
    ''' </summary>
    Public Property tablenamePadre As String
        Get
            Return _tablenamePadre
        End Get
        Set(value As String)
            _tablenamePadre = value

            Dim dt As New DataTable
            DB.CreaCTabellaDB(NT.Sistema, _tablenamePadre)
            CTabella1.VistaGriglia.OptionsView.ColumnAutoWidth = True
            CTabella1.VistaGriglia.ColumnPanelRowHeight = 60
            CTabella1.VistaGriglia.OptionsCustomization.AllowFilter = False
            CTabella1.VistaGriglia.OptionsCustomization.AllowSort = False
            CTabella1.VistaGriglia.OptionsCustomization.AllowColumnMoving = False

            Dim CD As New DataColumn
            CD.ColumnName = "descrizione"
            CD.DataType = Type.GetType("System.String")
            dt.Columns.Add(CD)

            ' If the helper returns Nothing, the error is shown and the setter exits early. The
            ' two field columns are then never added and the new table is never bound.
            Dim NC As DevExpress.XtraGrid.Columns.GridColumn = DB.AggiungiColonnaGriglia(NT.Sistema, CTabella1.VistaGriglia, CTabella1, New CDati.CCampo("descrizione", _tablenamePadre, CDati.TipoCampo.Testo), True, Errore, False)
            If IsNothing(NC) Then FM.VisualizzaErrore(Errore.MessaggioErrore) : Exit Property
            NC.OptionsColumn.FixedWidth = True
            NC.Width = 170
            NC.AppearanceCell.BackColor = Color.MintCream
            NC.AppearanceHeader.Options.UseTextOptions = True
            NC.AppearanceHeader.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Center
            NC.AppearanceHeader.TextOptions.WordWrap = DevExpress.Utils.WordWrap.Wrap
            NC.Caption = NT.TR("DESCMODIFIERS")
            CD = New DataColumn
            CD.ColumnName = "camposalvataggio"
            CD.DataType = Type.GetType("System.String")
            dt.Columns.Add(CD)
            NC = New DevExpress.XtraGrid.Columns.GridColumn
            NC.AppearanceHeader.Options.UseTextOptions = True
            NC.AppearanceHeader.TextOptions.WordWrap = DevExpress.Utils.WordWrap.Wrap
            NC.AppearanceCell.Options.UseBackColor = True
            NC.AppearanceCell.BackColor = Color.LightYellow
            NC.Width = 150
            NC.FieldName = "camposalvataggio"
            NC.Caption = NT.TR("FIELDTOSAVEMODIFIER")
            ' Using the current column count places the new column after every existing one.
            NC.VisibleIndex = CTabella1.VistaGriglia.Columns.Count
            Dim RIB As New DevExpress.XtraEditors.Repository.RepositoryItemButtonEdit
            RIB.Buttons(0).Kind = DevExpress.XtraEditors.Controls.ButtonPredefines.Combo
            ' Hiding the text editor means the cell can be changed only through the combo button,
            ' not by typing.
            RIB.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.HideTextEditor
            CTabella1.Griglia.RepositoryItems.Add(RIB)
            NC.ColumnEdit = RIB
            ' The handler does not use the sender; it works on whichever grid row has focus.
            AddHandler RIB.ButtonClick, AddressOf Bottone1
            CTabella1.VistaGriglia.Columns.Add(NC)

            CD = New DataColumn
            CD.ColumnName = "campovalore"
            CD.DataType = Type.GetType("System.String")
            dt.Columns.Add(CD)
            NC = New DevExpress.XtraGrid.Columns.GridColumn
            NC.AppearanceHeader.Options.UseTextOptions = True
            NC.AppearanceHeader.TextOptions.WordWrap = DevExpress.Utils.WordWrap.Wrap
            NC.AppearanceCell.Options.UseBackColor = True
            NC.AppearanceCell.BackColor = Color.LightYellow
            NC.Width = 150
            NC.FieldName = "campovalore"
            NC.Caption = NT.TR("FIELDTOAPPLYMODIFIER")
            NC.VisibleIndex = CTabella1.VistaGriglia.Columns.Count
            RIB = New DevExpress.XtraEditors.Repository.RepositoryItemButtonEdit
            RIB.Buttons(0).Kind = DevExpress.XtraEditors.Controls.ButtonPredefines.Combo
            RIB.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.HideTextEditor
            CTabella1.Griglia.RepositoryItems.Add(RIB)
            NC.ColumnEdit = RIB
            AddHandler RIB.ButtonClick, AddressOf Bottone2
            CTabella1.VistaGriglia.Columns.Add(NC)

            ' This replaces any table bound earlier, including rows already loaded through
            ' Modificatori.
            CTabella1.TabellaDati = dt
        End Set
    End Property

    Private Sub Bottone1(sender As Object, e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs)
        ' GetDataRow returns Nothing when the focused handle is not a data row, so the click then
        ' does nothing.
        Dim riga As DataRow = CTabella1.VistaGriglia.GetDataRow(CTabella1.VistaGriglia.FocusedRowHandle)
        If IsNothing(riga) = False Then
            ' Only text fields of the parent table are offered. An empty result means nothing was
            ' chosen, and the cell keeps its value; choosing Note stores "[Note]".
            Dim campo As String = NT.SceltaCampo(_tablenamePadre, NT.Sistema.ElencoCampiTesto(_tablenamePadre))
            If campo <> "" Then riga("camposalvataggio") = "[" & campo & "]"
            CTabella1.VistaGriglia.RefreshRow(CTabella1.VistaGriglia.FocusedRowHandle)
        End If
    End Sub
    Private Sub Bottone2(sender As Object, e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs)
        Dim riga As DataRow = CTabella1.VistaGriglia.GetDataRow(CTabella1.VistaGriglia.FocusedRowHandle)
        If IsNothing(riga) = False Then
            ' Unlike Bottone1, only numeric fields are offered, because this column holds the
            ' field the modifier's value applies to.
            Dim campo As String = NT.SceltaCampo(_tablenamePadre, NT.Sistema.ElencoCampiNumerici(_tablenamePadre))

            If campo <> "" Then riga("campovalore") = "[" & campo & "]"
            CTabella1.VistaGriglia.RefreshRow(CTabella1.VistaGriglia.FocusedRowHandle)
        End If
    End Sub

    Private Sub SimpleButton4_Click(sender As Object, e As EventArgs) Handles SimpleButton4.Click
        ' Commits a cell edit still in progress, so the caller reads the latest values after the
        ' form closes.
        CTabella1.VistaGriglia.CloseEditor()
        CTabella1.VistaGriglia.PostEditor()
        StatoModificatori = True
        Me.Close()
    End Sub
    Private Sub CTabella1_PremutoGuida(sender As Object) Handles CTabella1.PremutoGuida
        ' The help button opens the link registered under the key "mod"; if that fails, the error
        ' message is shown.
        If NT.LinkRedirect("mod", Errore) = False Then FM.VisualizzaErrore(Errore.MessaggioErrore)
    End Sub

End Class
