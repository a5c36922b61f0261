' Edits a list of triggers, each made of an SQL string and a JSON-encoded list of conditions.
' Assigning the Trigger property builds the grid columns and fills one row per incoming object
' from its "sql" and "cond" entries. Clicking a row's conditions link runs PremoCondizioni, which
' decodes that row's JSON into a nested grid of field, operator and two values, then writes the
' edited list back as JSON into the same row. NomeTabellaPadre should be set before conditions are
' edited, because the field and value columns of the nested grid are built from it. The OK button
' commits pending edits and sets TriggerCorretti before closing.
Imports DevExpress.Utils
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

Friend Class FTriggerW
    ''' <summary>
    ''' Stays False unless the OK button closes the form, so the caller can tell OK apart from any
    ''' other way of closing.
    ''' </summary>
    Public TriggerCorretti As Boolean = False

    ''' <summary>
    ''' Applies the shared skin and background colour, shows the settings and help buttons, hides
    ''' the table button and sets the translated captions.
    ''' </summary>
    Public Sub New()

        ' Chiamata necessaria per la finestra di progettazione.
        InitializeComponent()

        ' Aggiungere le eventuali istruzioni di inizializzazione dopo la chiamata a InitializeComponent().
        Me.LookAndFeel.SkinName = MMain.SkinFinestra
        Me.BackColor = MMain.NT.ColoreSfondo
        Me.TableLayoutPanel1.BackColor = MMain.NT.ColoreSfondo
        Me.TableLayoutPanel2.BackColor = MMain.NT.ColoreSfondo

        Me.CTabella1.Sfondo = MMain.NT.ColoreSfondo
        Me.CTabella1.VisualizzaBottoniSettaggi = True
        Me.CTabella1.VisualizzaBottoneTabella = False
        Me.CTabella1.VisualizzaBottoneGuida = True

        Me.Text = MMain.NT.TR("WRITETRIGGER")
        Me.SimpleButton4.Text = MMain.NT.TR("OK")

    End Sub

    ''' <summary>
    ''' New rows get the link caption and an empty JSON array, so PremoCondizioni can deserialize
    ''' them straight away and shows an empty condition grid.
    ''' </summary>
    Private Sub CTabella1_RigaAggiunta(Tabella As CTabella, Riga As DataRow) Handles CTabella1.RigaAggiunta
        Riga("tcondizioni") = MMain.NT.TR("IMPOST")
        Riga("condizioni") = "[]"
    End Sub

    Private _NomeTabellaPadre As String = ""
    ''' <summary>
    ''' Table whose fields fill the nested grid's field column and are passed to its two value
    ''' columns.
    ''' </summary>
    Public Property NomeTabellaPadre As String
        Get
            Return _NomeTabellaPadre
        End Get
        Set(value As String)
            _NomeTabellaPadre = value
        End Set
    End Property

    ''' <summary>
    ''' Click handler of the hyperlink editor added in Trigger; it works on whichever row has the
    ''' focus.
    ''' </summary>
    Private Sub PremoCondizioni(sender As Object, e As EventArgs)
        Try
            ' Closing and posting the active editor first makes the focused row hold the latest
            ' typed value before it is read.
            CTabella1.VistaGriglia.CloseEditor()
            CTabella1.VistaGriglia.PostEditor()
            ' GetDataRow yields Nothing when no data row has the focus, for example on an empty
            ' grid.
            Dim riga As DataRow = CTabella1.VistaGriglia.GetDataRow(CTabella1.VistaGriglia.FocusedRowHandle)
            If IsNothing(riga) Then
                MMain.FM.VisualizzaErrore(MMain.NT.TR("SELECTTRIGGERTOMOD"))
                Exit Sub
            End If

            Dim F As New FSceltaSuTabella
            F.Text = MMain.NT.TR("SETCONDITIONSTRIGGER")
            F.Width = 800
            ' One row per condition; the loop below also fills gguid, CC and ind, which are not
            ' among the four columns added here and come from CreaColonneBase.
            Dim tabelle2 As New DataTable
            Dim colonna2 As DataColumn

            colonna2 = New DataColumn
            colonna2.ColumnName = "nomecampo"
            colonna2.DataType = Type.GetType("System.String")
            tabelle2.Columns.Add(colonna2)

            colonna2 = New DataColumn
            colonna2.ColumnName = "condizione"
            colonna2.DataType = Type.GetType("System.String")
            tabelle2.Columns.Add(colonna2)

            colonna2 = New DataColumn
            colonna2.ColumnName = "valore1"
            colonna2.DataType = Type.GetType("System.String")
            tabelle2.Columns.Add(colonna2)

            colonna2 = New DataColumn
            colonna2.ColumnName = "valore2"
            colonna2.DataType = Type.GetType("System.String")
            tabelle2.Columns.Add(colonna2)

            ' On failure AggiungiColonnaGriglia returns Nothing and the error text is read from
            ' MMain.Errore; the dialog is then abandoned without opening.
            Dim gc3 As DevExpress.XtraGrid.Columns.GridColumn = MMain.DB.AggiungiColonnaGriglia(MMain.NT.Sistema, F.CTabella1.VistaGriglia, F.CTabella1, New CDati.CCampo("nomecampo", _NomeTabellaPadre, CDati.TipoCampo.ElencoCampi), True, MMain.Errore, False)
            If IsNothing(gc3) Then

                MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                Exit Sub
            End If
            gc3.OptionsColumn.FixedWidth = True
            gc3.Width = 150
            gc3.Caption = MMain.NT.TR("FIELD")

            ' The operator column is built by hand; the order of the combo items matches the
            ' numeric codes 1 to 9 stored in the JSON.
            gc3 = New DevExpress.XtraGrid.Columns.GridColumn
            gc3.Caption = MMain.NT.TR("CONDITION")
            gc3.FieldName = "condizione"
            gc3.OptionsColumn.FixedWidth = True
            gc3.Width = 150
            gc3.VisibleIndex = F.CTabella1.VistaGriglia.Columns.Count

            Dim edit7 As New DevExpress.XtraEditors.Repository.RepositoryItemComboBox
            ' Blocking free text keeps the cell to the listed labels, which matters because saving
            ' maps the label back to a code and any other text would become 0.
            edit7.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
            edit7.Items.Add(MMain.NT.TR("EQUAL"))
            edit7.Items.Add(MMain.NT.TR("NOTEQUAL"))
            edit7.Items.Add(MMain.NT.TR("MIN"))
            edit7.Items.Add(MMain.NT.TR("MINEQUAL"))
            edit7.Items.Add(MMain.NT.TR("MAX"))
            edit7.Items.Add(MMain.NT.TR("MAXEQUAL"))
            edit7.Items.Add(MMain.NT.TR("BETWEEN"))
            edit7.Items.Add(MMain.NT.TR("NOTBETWEEN"))
            edit7.Items.Add(MMain.NT.TR("CONTAIN"))
            F.CTabella1.Griglia.RepositoryItems.Add(edit7)
            gc3.ColumnEdit = edit7
            F.CTabella1.VistaGriglia.Columns.Add(gc3)

            gc3 = MMain.DB.AggiungiColonnaGriglia(MMain.NT.Sistema, F.CTabella1.VistaGriglia, F.CTabella1, New CDati.CCampo("valore1", _NomeTabellaPadre, CDati.TipoCampo.Testo), True, MMain.Errore, True)
            If IsNothing(gc3) Then

                MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                Exit Sub
            End If
            gc3.OptionsColumn.FixedWidth = True
            gc3.Width = 150
            gc3.AppearanceCell.BackColor = Color.MintCream
            gc3.AppearanceHeader.Options.UseTextOptions = True
            gc3.AppearanceHeader.TextOptions.VAlignment = VertAlignment.Center
            gc3.AppearanceHeader.TextOptions.WordWrap = WordWrap.NoWrap
            gc3.Caption = MMain.NT.TR("VALUE1")

            gc3 = MMain.DB.AggiungiColonnaGriglia(MMain.NT.Sistema, F.CTabella1.VistaGriglia, F.CTabella1, New CDati.CCampo("valore2", _NomeTabellaPadre, CDati.TipoCampo.Testo), True, MMain.Errore, True)
            If IsNothing(gc3) Then
                MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                Exit Sub
            End If
            gc3.OptionsColumn.FixedWidth = True
            gc3.Width = 150
            gc3.AppearanceCell.BackColor = Color.MintCream
            gc3.AppearanceHeader.Options.UseTextOptions = True
            gc3.AppearanceHeader.TextOptions.VAlignment = VertAlignment.Center
            gc3.AppearanceHeader.TextOptions.WordWrap = WordWrap.NoWrap
            gc3.Caption = MMain.NT.TR("VALUE2")

            MMain.DB.CreaColonneBase(tabelle2)
            Dim i2 As Integer = 0
            ' Newtonsoft turns each JSON object inside a List(Of Object) into a JObject, read here
            ' by the keys C, CO, V1 and V2; a missing key makes the ToString call fail and lands
            ' in the Catch.
            Dim Condizioni As List(Of Object) = JsonConvert.DeserializeObject(Of List(Of Object))(riga("condizioni"))
            If Not IsNothing(Condizioni) Then
                ' Here ind counts from 1, while Trigger numbers its rows from 0.
                Dim j As Integer = 1
                Dim c1 As JObject
                Dim dr1 As DataRow
                For Each c1 In Condizioni
                    dr1 = tabelle2.NewRow
                    dr1("gguid") = Guid.NewGuid.ToString
                    dr1("CC") = 0
                    dr1("ind") = j : j += 1
                    dr1("nomecampo") = c1("C").ToString
                    i2 = CInt(c1("CO"))
                    ' Example: CO 7 shows the translated BETWEEN label; a code outside 1 to 9
                    ' leaves the operator cell empty.
                    Select Case i2
                        Case 1 : dr1("condizione") = MMain.NT.TR("EQUAL")
                        Case 2 : dr1("condizione") = MMain.NT.TR("NOTEQUAL")
                        Case 3 : dr1("condizione") = MMain.NT.TR("MIN")
                        Case 4 : dr1("condizione") = MMain.NT.TR("MINEQUAL")
                        Case 5 : dr1("condizione") = MMain.NT.TR("MAX")
                        Case 6 : dr1("condizione") = MMain.NT.TR("MAXEQUAL")
                        Case 7 : dr1("condizione") = MMain.NT.TR("BETWEEN")
                        Case 8 : dr1("condizione") = MMain.NT.TR("NOTBETWEEN")
                        Case 9 : dr1("condizione") = MMain.NT.TR("CONTAIN")
                    End Select
                    dr1("valore1") = c1("V1").ToString
                    dr1("valore2") = c1("V2").ToString

                    tabelle2.Rows.Add(dr1)
                Next
            End If
            F.CTabella1.TabellaDati = tabelle2

            F.ShowDialog()
            ' When ChiusoConX is set, the row's condizioni string is left as it was.
            If F.ChiusoConX Then Exit Sub

            ' The grid's data source holds the rows as edited, including ones the user added.
            Dim tab2 As DataTable = F.CTabella1.Griglia.DataSource
            Dim _Condizioni_new As List(Of Object) = New List(Of Object)

            For Each riga2 As DataRow In tab2.Rows
                ' Deleted rows are skipped because reading fields of a deleted DataRow throws.
                If riga2.RowState <> DataRowState.Deleted Then
                    Dim c As Dictionary(Of String, Object) = New Dictionary(Of String, Object)
                    c.Add("C", riga2("nomecampo"))
                    i2 = 0
                    ' Reverses the earlier mapping by comparing with the same translated labels,
                    ' for example the NOTEQUAL label gives 2; an empty or unknown text leaves 0.
                    Select Case riga2("condizione")
                        Case MMain.NT.TR("EQUAL") : i2 = 1
                        Case MMain.NT.TR("NOTEQUAL") : i2 = 2
                        Case MMain.NT.TR("MIN") : i2 = 3
                        Case MMain.NT.TR("MINEQUAL") : i2 = 4
                        Case MMain.NT.TR("MAX") : i2 = 5
                        Case MMain.NT.TR("MAXEQUAL") : i2 = 6
                        Case MMain.NT.TR("BETWEEN") : i2 = 7
                        Case MMain.NT.TR("NOTBETWEEN") : i2 = 8
                        Case MMain.NT.TR("CONTAIN") : i2 = 9
                    End Select
                    c.Add("CO", i2)
                    c.Add("V1", riga2("valore1"))
                    c.Add("V2", riga2("valore2"))
                    _Condizioni_new.Add(c)
                End If
            Next

            ' The whole list replaces the stored string; tcondizioni keeps its link caption.
            riga("condizioni") = JsonConvert.SerializeObject(_Condizioni_new)
        Catch ex As Exception
            ' Any failure, such as malformed JSON in the row, is only shown as a message and the
            ' row keeps its previous conditions.
            MMain.FM.VisualizzaErrore(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the grid from scratch: disables moving, resizing, filtering and sorting, clears
    ''' columns, then creates the SQL column and the conditions link column before loading rows.
    ''' </summary>
    Public WriteOnly Property Trigger() As List(Of Object)
        Set(value As List(Of Object))
            CTabella1.VistaGriglia.OptionsCustomization.AllowColumnMoving = False
            CTabella1.VistaGriglia.OptionsCustomization.AllowColumnResizing = False
            CTabella1.VistaGriglia.OptionsCustomization.AllowFilter = False
            CTabella1.VistaGriglia.OptionsCustomization.AllowSort = False
            CTabella1.VistaGriglia.Columns.Clear()

            Dim tabelle2 As New DataTable
            Dim colonna2 As DataColumn

            colonna2 = New DataColumn
            colonna2.ColumnName = "stringasql"
            colonna2.DataType = Type.GetType("System.String")
            tabelle2.Columns.Add(colonna2)

            colonna2 = New DataColumn
            colonna2.ColumnName = "tcondizioni"
            colonna2.DataType = Type.GetType("System.String")
            tabelle2.Columns.Add(colonna2)

            colonna2 = New DataColumn
            colonna2.ColumnName = "condizioni"
            colonna2.DataType = Type.GetType("System.String")
            tabelle2.Columns.Add(colonna2)

            MMain.DB.CreaColonneBase(tabelle2)

            CTabella1.VistaGriglia.Columns.Clear()
            ' If this column cannot be created, Exit Property leaves the grid with no data table
            ' assigned.
            Dim gc As DevExpress.XtraGrid.Columns.GridColumn = MMain.DB.AggiungiColonnaGriglia(MMain.NT.Sistema, CTabella1.VistaGriglia, CTabella1, New CDati.CCampo(CDati.TipoCampo.Testo, "stringasql", MMain.NT.TR(""), 50, MMain.NT.ColoreTestoColonna, MMain.NT.ColoreSfondoColonna), True, MMain.Errore, False)
            If IsNothing(gc) Then
                MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                Exit Property
            End If

            ' The conditions cell acts as a button: text editing is off, it always shows the
            ' IMPOST label, and its Click is wired to PremoCondizioni.
            gc = New DevExpress.XtraGrid.Columns.GridColumn
            gc.FieldName = "tcondizioni"
            gc.Caption = MMain.NT.TR("CONDICTIONS")
            gc.VisibleIndex = CTabella1.VistaGriglia.Columns.Count
            gc.OptionsColumn.FixedWidth = True
            gc.Width = 100
            Dim edit16 As New DevExpress.XtraEditors.Repository.RepositoryItemHyperLinkEdit
            edit16.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
            AddHandler edit16.Click, AddressOf PremoCondizioni
            gc.ColumnEdit = edit16
            CTabella1.Griglia.RepositoryItems.Add(edit16)
            CTabella1.VistaGriglia.Columns.Add(gc)

            ' A Nothing list still leaves the columns and an empty table in place.
            If IsNothing(value) = False Then
                Dim j As Integer = 0
                ' Each element is indexed late-bound by "sql" and "cond"; "cond" is re-serialized
                ' so the row always stores conditions as a JSON string.
                For Each T As Object In value
                    Dim R As DataRow = tabelle2.NewRow
                    R("gguid") = Guid.NewGuid.ToString
                    R("ind") = j
                    R("NN") = False
                    R("CC") = 0
                    R("stringasql") = T("sql").ToString
                    R("condizioni") = JsonConvert.SerializeObject(T("cond"))
                    R("tcondizioni") = MMain.NT.TR("IMPOST")
                    tabelle2.Rows.Add(R)
                    j += 1
                Next
            End If

            ' The table is assigned only after all rows are added.
            CTabella1.TabellaDati = tabelle2
        End Set
    End Property

    Private Sub SimpleButton4_Click(sender As Object, e As EventArgs) Handles SimpleButton4.Click
        ' Committing the active editor here keeps a value still being typed from being lost when
        ' the form closes.
        CTabella1.VistaGriglia.CloseEditor()
        CTabella1.VistaGriglia.PostEditor()
        TriggerCorretti = True
        Me.Close()
    End Sub

    Private Sub CTabella1_PremutoGuida(sender As Object) Handles CTabella1.PremutoGuida
        ' Opens the help entry keyed "triggerw"; a False result means the error text is in
        ' MMain.Errore.
        If MMain.NT.LinkRedirect("triggerw", MMain.Errore) = False Then
            MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
        End If
    End Sub

End Class
