' Provides a dialog for editing conditional formatting rules in a grid. Each rule has two column
' names, a comparison rule, two numeric values, a font style and two colours. Setting
' NomeTabellaPadre must come first: it builds the DataTable schema and the matching grid columns.
' RegoleF then fills that table with one row per rule, turning the numeric rule and style codes
' into the display texts that the grid combo boxes list. Closing through the OK button commits any
' pending cell edit and sets RegoleCorrette, which the caller can read after the dialog closes.
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraEditors.Repository

Friend Class FRegoleFormattazione

    ''' <summary>
    ''' Set to True only in the OK button handler, so any other way of closing the dialog leaves it
    ''' False.
    ''' </summary>
    Public RegoleCorrette As Boolean = False
    ''' <summary>
    ''' Write-only loader for the rules. Each item is read by late-bound name (COL1, COL2, REG,
    ''' VAL1, VAL2, ST, CR1, CR2), so every item must expose all of these keys or the indexing fails
    ''' at run time.
    ''' </summary>
    Public WriteOnly Property RegoleF As List(Of Object)
        Set(value As List(Of Object))
            ' Rows are added to the table that CTabella1 currently holds, so NomeTabellaPadre must
            ' already have built it. The DataRow indexer also throws for gguid, ind, NN and CC if
            ' that table lacks those columns.
            Dim TBL As DataTable = CTabella1.TabellaDati
            ' A Nothing list adds no rows, but the table is still reassigned to CTabella1 at the
            ' end.
            If Not IsNothing(value) Then
                Dim Indice As Integer = 0
                For Each Riga In value
                    Dim R As DataRow = TBL.NewRow()
                    R("gguid") = Guid.NewGuid.ToString
                    ' Indice follows the list position, so the first rule gets 0, the second 1,
                    ' and so on.
                    R("ind") = Indice
                    R("NN") = False
                    R("CC") = 0
                    R("colonna1") = Riga("COL1").ToString
                    R("colonna2") = Riga("COL2").ToString
                    ' This default covers any REG code outside 0 to 9: such a row shows the
                    ' NOTHINGB text.
                    R("regola") = NT.TR("NOTHINGB")
                    ' Codes are compared as strings, so a REG value of 1 and one of "1" both reach
                    ' the EQUAL branch.
                    Select Case Riga("REG").ToString
                        Case "0"
                            R("regola") = NT.TR("NOTHINGB")
                        Case "1"
                            R("regola") = NT.TR("EQUAL")
                        Case "2"
                            R("regola") = NT.TR("NOTEQUAL")
                        Case "3"
                            R("regola") = NT.TR("MIN")
                        Case "4"
                            R("regola") = NT.TR("MINEQUAL")
                        Case "5"
                            R("regola") = NT.TR("MAX")
                        Case "6"
                            R("regola") = NT.TR("MAXEQUAL")
                        Case "7"
                            R("regola") = NT.TR("BETWEEN")
                        Case "8"
                            R("regola") = NT.TR("NOTBETWEEN")
                        Case "9"
                            R("regola") = NT.TR("CONTAIN")
                    End Select
                    ' CSng throws if VAL1 or VAL2 cannot be converted, which aborts the load
                    ' partway with earlier rows already added.
                    R("valore1") = CSng(Riga("VAL1"))
                    R("valore2") = CSng(Riga("VAL2"))
                    ' The same default pattern as for the rule: any ST code other than 0, 1 or 2
                    ' shows as FONTNORMAL.
                    R("stile") = NT.TR("FONTNORMAL")
                    Select Case Riga("ST").ToString
                        Case "0"
                            R("stile") = NT.TR("FONTNORMAL")
                        Case "1"
                            R("stile") = NT.TR("FONTBOLD")
                        Case "2"
                            R("stile") = NT.TR("FONTITALIC")
                    End Select
                    ' The colours are copied without conversion into the Int32 columns, so CR1 and
                    ' CR2 must already be integer-compatible.
                    R("colore1") = Riga("CR1")
                    R("colore2") = Riga("CR2")
                    TBL.Rows.Add(R)
                    Indice += 1
                Next
            End If
            ' Reassigning the table lets CTabella1 pick up the newly added rows.
            CTabella1.TabellaDati = TBL
        End Set
    End Property

    ''' <summary>
    ''' Backing field; the setter below does more than store the value.
    ''' </summary>
    Dim _NomeTabellaPadre As String = ""
    ''' <summary>
    ''' Setting this property builds the whole grid layout and data schema, so it must be set once,
    ''' before RegoleF is loaded.
    ''' </summary>
    Public Property NomeTabellaPadre As String
        Get
            Return _NomeTabellaPadre
        End Get
        Set(value As String)
            _NomeTabellaPadre = value

            ' New table holding only the rule fields; it replaces CTabella1's data at the end of
            ' the setter.
            Dim TBL As New DataTable

            Call DB.CreaCTabellaDB(NT.Sistema, _NomeTabellaPadre)

            ' Tall header row, used together with the word-wrapped, vertically centred captions
            ' set on each column below.
            CTabella1.VistaGriglia.ColumnPanelRowHeight = 60
            CTabella1.VistaGriglia.OptionsCustomization.AllowFilter = False
            CTabella1.VistaGriglia.OptionsCustomization.AllowSort = False
            CTabella1.VistaGriglia.OptionsCustomization.AllowColumnMoving = False
            CTabella1.VistaGriglia.OptionsView.ColumnAutoWidth = False

            'COLONNA1
            Dim CO1 As New DataColumn
            CO1.ColumnName = "colonna1"
            CO1.DataType = Type.GetType("System.String")
            TBL.Columns.Add(CO1)

            Dim Col1 As DevExpress.XtraGrid.Columns.GridColumn = _
                DB.AggiungiColonnaGriglia(NT.Sistema, _
                                          CTabella1.VistaGriglia, _
                                          CTabella1, _
                                          New CDati.CCampo("colonna1", _NomeTabellaPadre, CDati.TipoCampo.ElencoCampi), _
                                          True, _
                                          Errore, _
                                          False)

            ' If a column cannot be created, the error is shown and the setter stops. The
            ' partially built TBL is then never assigned, and the grid keeps whatever columns were
            ' already added.
            If IsNothing(Col1) Then
                FM.VisualizzaErrore(Errore.MessaggioErrore)
                Return
            End If
            Col1.OptionsColumn.FixedWidth = True
            Col1.Width = 150
            Col1.AppearanceCell.BackColor = Color.MintCream
            Col1.AppearanceHeader.Options.UseTextOptions = True
            Col1.AppearanceHeader.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Center
            Col1.AppearanceHeader.TextOptions.WordWrap = DevExpress.Utils.WordWrap.Wrap
            Col1.Caption = NT.TR("COLUMNTOCONTROL")

            'COLONNA2
            Dim CO2 As New DataColumn
            CO2.ColumnName = "colonna2"
            CO2.DataType = Type.GetType("System.String")
            TBL.Columns.Add(CO2)

            Dim Col2 As DevExpress.XtraGrid.Columns.GridColumn = _
                DB.AggiungiColonnaGriglia(NT.Sistema, _
                                          CTabella1.VistaGriglia, _
                                          CTabella1, _
                                          New CDati.CCampo("colonna2", _NomeTabellaPadre, CDati.TipoCampo.ElencoCampi), _
                                          True, _
                                          Errore, _
                                          False)

            If IsNothing(Col2) Then
                FM.VisualizzaErrore(Errore.MessaggioErrore)
                Return
            End If
            Col2.OptionsColumn.FixedWidth = True
            Col2.Width = 150
            Col2.AppearanceCell.BackColor = Color.MintCream
            Col2.AppearanceHeader.Options.UseTextOptions = True
            Col2.AppearanceHeader.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Center
            Col2.AppearanceHeader.TextOptions.WordWrap = DevExpress.Utils.WordWrap.Wrap
            Col2.Caption = NT.TR("COLUMNTOAPPLYST")

            'REGOLA
            Dim RE As New DataColumn
            RE.ColumnName = "regola"
            RE.DataType = Type.GetType("System.String")
            TBL.Columns.Add(RE)

            ' The rule column is built directly rather than through DB.AggiungiColonnaGriglia so
            ' that it can use a closed list of choices.
            Dim REGOLE As New GridColumn
            REGOLE.Caption = NT.TR("RULE")
            REGOLE.FieldName = "regola"
            REGOLE.OptionsColumn.FixedWidth = True
            REGOLE.Width = 150
            ' Using the current column count as VisibleIndex places this column after every column
            ' added so far.
            REGOLE.VisibleIndex = CTabella1.VistaGriglia.Columns.Count
            Dim RepItemCBREGOLE As New RepositoryItemComboBox
            ' Disabling the text editor limits the cell to the listed items, so only these texts
            ' can be stored in the column.
            RepItemCBREGOLE.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
            ' The item order matches REG codes 0 to 8 in RegoleF, so the list index equals the
            ' code for these entries.
            RepItemCBREGOLE.Items.Add(NT.TR("NOTHINGB"))
            RepItemCBREGOLE.Items.Add(NT.TR("EQUAL"))
            RepItemCBREGOLE.Items.Add(NT.TR("NOTEQUAL"))
            RepItemCBREGOLE.Items.Add(NT.TR("MIN"))
            RepItemCBREGOLE.Items.Add(NT.TR("MINEQUAL"))
            RepItemCBREGOLE.Items.Add(NT.TR("MAX"))
            RepItemCBREGOLE.Items.Add(NT.TR("MAXEQUAL"))
            RepItemCBREGOLE.Items.Add(NT.TR("BETWEEN"))
            RepItemCBREGOLE.Items.Add(NT.TR("NOTBETWEEN"))
            ' The editor is registered in the grid's repository before being attached to the
            ' column.
            CTabella1.Griglia.RepositoryItems.Add(RepItemCBREGOLE)
            REGOLE.ColumnEdit = RepItemCBREGOLE
            CTabella1.VistaGriglia.Columns.Add(REGOLE)

            'VALORE1
            Dim VA1 As New DataColumn
            VA1.ColumnName = "valore1"
            ' Single matches the CSng conversion applied to VAL1 and VAL2 in RegoleF.
            VA1.DataType = Type.GetType("System.Single")
            TBL.Columns.Add(VA1)

            Dim Val1 As DevExpress.XtraGrid.Columns.GridColumn = _
                DB.AggiungiColonnaGriglia(NT.Sistema, _
                                          CTabella1.VistaGriglia, _
                                          CTabella1, _
                                          New CDati.CCampo("valore1", _NomeTabellaPadre, CDati.TipoCampo.NumeroVirgola), _
                                          True, _
                                          Errore, _
                                          True)

            If IsNothing(Val1) Then
                FM.VisualizzaErrore(Errore.MessaggioErrore)
                Return
            End If
            Val1.OptionsColumn.FixedWidth = True
            Val1.Width = 150
            Val1.AppearanceCell.BackColor = Color.MintCream
            Val1.AppearanceHeader.Options.UseTextOptions = True
            Val1.AppearanceHeader.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Center
            Val1.AppearanceHeader.TextOptions.WordWrap = DevExpress.Utils.WordWrap.Wrap
            Val1.Caption = NT.TR("VALUE1")

            'VALORE2
            Dim VA2 As New DataColumn
            VA2.ColumnName = "valore2"
            VA2.DataType = Type.GetType("System.Single")
            TBL.Columns.Add(VA2)

            Dim Val2 As DevExpress.XtraGrid.Columns.GridColumn = _
                DB.AggiungiColonnaGriglia(NT.Sistema, _
                                          CTabella1.VistaGriglia, _
                                          CTabella1, _
                                          New CDati.CCampo("valore2", _NomeTabellaPadre, CDati.TipoCampo.NumeroVirgola), _
                                          True, _
                                          Errore, _
                                          True)

            If IsNothing(Val2) Then
                FM.VisualizzaErrore(Errore.MessaggioErrore)
                Return
            End If
            Val2.OptionsColumn.FixedWidth = True
            Val2.Width = 150
            Val2.AppearanceCell.BackColor = Color.MintCream
            Val2.AppearanceHeader.Options.UseTextOptions = True
            Val2.AppearanceHeader.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Center
            Val2.AppearanceHeader.TextOptions.WordWrap = DevExpress.Utils.WordWrap.Wrap
            Val2.Caption = NT.TR("VALUE2")

            'STILE
            Dim ST As New DataColumn
            ST.ColumnName = "stile"
            ST.DataType = Type.GetType("System.String")
            TBL.Columns.Add(ST)

            ' Built the same way as the rule column: a fixed list of font styles placed after the
            ' existing columns.
            Dim STILE As New GridColumn
            STILE.Caption = NT.TR("FONTSTYLE")
            STILE.FieldName = "stile"
            STILE.OptionsColumn.FixedWidth = True
            STILE.Width = 150
            STILE.VisibleIndex = CTabella1.VistaGriglia.Columns.Count
            Dim RepItemCBSTILE As New RepositoryItemComboBox
            RepItemCBSTILE.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
            ' Item order matches ST codes 0, 1 and 2 in RegoleF.
            RepItemCBSTILE.Items.Add(NT.TR("FONTNORMAL"))
            RepItemCBSTILE.Items.Add(NT.TR("FONTBOLD"))
            RepItemCBSTILE.Items.Add(NT.TR("FONTITALIC"))
            CTabella1.Griglia.RepositoryItems.Add(RepItemCBSTILE)
            STILE.ColumnEdit = RepItemCBSTILE
            CTabella1.VistaGriglia.Columns.Add(STILE)

            'COLORE1 
            Dim COLR As New DataColumn
            COLR.ColumnName = "colore1"
            ' Int32 type for the colour values copied from CR1 and CR2.
            COLR.DataType = Type.GetType("System.Int32")
            TBL.Columns.Add(COLR)

            ' Unlike the other columns, the two colour columns are not checked for Nothing, so the
            ' setter goes on even if their creation fails.
            Dim Cor1 As DevExpress.XtraGrid.Columns.GridColumn = _
                DB.AggiungiColonnaGriglia(NT.Sistema, _
                                          CTabella1.VistaGriglia, _
                                          CTabella1, _
                                          New CDati.CCampo(CDati.TipoCampo.Colore, "colore1", NT.TR("TEXTCOLOR"), 150, NT.ColoreTestoColonna, NT.ColoreSfondoColonna), _
                                          True, _
                                          Errore, _
                                          True)

            'COLORE2
            COLR = New DataColumn
            COLR.ColumnName = "colore2"
            COLR.DataType = Type.GetType("System.Int32")
            TBL.Columns.Add(COLR)

            Dim Cor2 As DevExpress.XtraGrid.Columns.GridColumn = _
                DB.AggiungiColonnaGriglia(NT.Sistema, _
                                          CTabella1.VistaGriglia, _
                                          CTabella1, _
                                          New CDati.CCampo(CDati.TipoCampo.Colore, "colore2", NT.TR("BACKCOLORCOLOR"), 150, NT.ColoreTestoColonna, NT.ColoreSfondoColonna), _
                                          True, _
                                          Errore, _
                                          True)

            ' Hands the complete schema to CTabella1; RegoleF adds its rows to the table set here.
            CTabella1.TabellaDati = TBL

        End Set
    End Property

    ''' <summary>
    ''' Gives each newly added row the same defaults that RegoleF uses for unmatched codes. This
    ''' keeps the rule and style cells from starting empty.
    ''' </summary>
    Private Sub CTabella1_RigaAggiunta(Tabella As CTabella, Riga As DataRow) Handles CTabella1.RigaAggiunta
        ' The two writes are wrapped in Begin/EndDataUpdate so the view refreshes once rather than
        ' after each assignment.
        CTabella1.VistaGriglia.BeginDataUpdate()

        Riga("stile") = NT.TR("FONTNORMAL")
        Riga("regola") = NT.TR("NOTHINGB")

        CTabella1.VistaGriglia.EndDataUpdate()
    End Sub

    ''' <summary>
    ''' Sets up the grid's toolbar and appearance. The up and down buttons are hidden, so the user
    ''' cannot reorder rows from here.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        CTabella1.VisualizzaBottoniSettaggi = True
        CTabella1.VisualizzaBottoneTabella = False
        CTabella1.VisualizzaBottoneGuida = True
        ' Turning off focused-cell and focused-row highlighting keeps the MintCream cell
        ' background visible on the current row.
        CTabella1.VistaGriglia.OptionsSelection.EnableAppearanceFocusedCell = False
        CTabella1.VistaGriglia.OptionsSelection.EnableAppearanceFocusedRow = False
        CTabella1.VisualizzaBottone(CTabella.TipoBottone.Su) = False
        CTabella1.VisualizzaBottone(CTabella.TipoBottone.Giu) = False
        Me.LookAndFeel.SkinName = SkinFinestra
        Me.BackColor = NT.ColoreSfondo
        TableLayoutPanel1.BackColor = NT.ColoreSfondo
        TableLayoutPanel2.BackColor = NT.ColoreSfondo
        CTabella1.Sfondo = NT.ColoreSfondo
        Me.Text = NT.TR("FORMATRULES")
        SimpleButton4.Text = NT.TR("OK")
    End Sub

    Private Sub SimpleButton4_Click(sender As Object, e As EventArgs) Handles SimpleButton4.Click
        ' The active cell editor is closed and its value posted before the flag is set. Without
        ' this, a value the user is still typing would not reach the DataTable the caller reads.
        CTabella1.VistaGriglia.CloseEditor()
        CTabella1.VistaGriglia.PostEditor()
        RegoleCorrette = True
        Me.Close()
    End Sub

    Private Sub CTabella1_PremutoGuida(sender As Object) Handles CTabella1.PremutoGuida
        ' The error message is shown only when LinkRedirect returns False.
        If Not NT.LinkRedirect("fgrid", Errore) Then FM.VisualizzaErrore(Errore.MessaggioErrore)
    End Sub
End Class
