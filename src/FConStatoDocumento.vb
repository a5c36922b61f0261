' A dialog that edits a list of document-state control rules in a grid, one rule per row: an
' additional table, one of its numeric fields, a comparison rule, two values, a message and a save
' behaviour. Setting NomeTabella builds the grid columns and the backing DataTable, so it has to
' run before Controlli loads rows from a JSON array into that table. The OK button commits any
' pending edit and checks every row before closing. Two cell-editor handlers keep the field column
' tied to the chosen table.
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraGrid.Columns

Friend Class FConStatoDocumento
    ''' <summary>
    ''' Becomes True only after the OK button finds every row complete; if the form is closed any
    ''' other way it keeps its False value.
    ''' </summary>
    Public ControlliCorretti As Boolean = False

    ''' <summary>
    ''' Button handler of the "campoqtata" cell editor, attached in the NomeTabella setter. It
    ''' offers the numeric fields of the row's chosen table through SceltaCampo. An empty answer
    ''' leaves the current value untouched.
    ''' </summary>
    Private Sub Bottone2(ByVal sender As System.Object, ByVal e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs)
        Dim drr As DataRow = CTabella1.VistaGriglia.GetDataRow(CTabella1.VistaGriglia.FocusedRowHandle)
        If Not IsNothing(drr) Then
            ' Without a chosen table there is no field list to offer, so the user is told to pick
            ' the table first.
            If drr("tabellaaggiuntiva") = "" Then
                MMain.FM.VisualizzaErrore(MMain.NT.TR("SELECTTABADDFORFIELD"))
                Exit Sub
            End If
            Dim NomeCampoNumerico As String = MMain.NT.SceltaCampo(drr("tabellaaggiuntiva"), MMain.NT.Sistema.ElencoCampiNumerici(drr("tabellaaggiuntiva")))
            If NomeCampoNumerico <> "" Then
                drr("campoqtata") = NomeCampoNumerico
            End If
            ' The value was written straight into the DataRow rather than through the editor, so
            ' the grid row is redrawn to show it.
            CTabella1.VistaGriglia.RefreshRow(CTabella1.VistaGriglia.FocusedRowHandle)
        End If
    End Sub

    ''' <summary>
    ''' Runs when the table combo's selection changes: the previously chosen field belonged to the
    ''' old table, so it is cleared and must be picked again through Bottone2.
    ''' </summary>
    Private Sub CambioTabellaAggiuntiva(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim drr As DataRow = CTabella1.VistaGriglia.GetDataRow(CTabella1.VistaGriglia.FocusedRowHandle)
        If Not IsNothing(drr) Then
            drr("campoqtata") = ""
        End If
    End Sub

    ''' <summary>
    ''' New rows get the first item of the rule combo and of the save combo as defaults. The writes
    ''' are wrapped in Begin/EndDataUpdate so the grid refreshes once.
    ''' </summary>
    Private Sub CTabella1_RigaAggiunta(ByVal Tabella As Zenrerex.CTabella, ByVal Riga As System.Data.DataRow) Handles CTabella1.RigaAggiunta
        If Not IsNothing(Riga) Then
            CTabella1.VistaGriglia.BeginDataUpdate()
            Riga("regola") = MMain.NT.TR("NOTHINGB")
            Riga("salvataggio") = MMain.NT.TR("STOPSAVE")
            CTabella1.VistaGriglia.EndDataUpdate()
        End If
    End Sub

    Public Sub New()

        ' Chiamata richiesta da Progettazione Windows Form.
        InitializeComponent()

        ' Aggiungere le eventuali istruzioni di inizializzazione dopo la chiamata a InitializeComponent().
        CTabella1.VistaGriglia.OptionsSelection.EnableAppearanceFocusedCell = False
        CTabella1.VistaGriglia.OptionsSelection.EnableAppearanceFocusedRow = False
        CTabella1.VistaGriglia.OptionsCustomization.AllowColumnMoving = False
        CTabella1.VistaGriglia.OptionsCustomization.AllowColumnResizing = False
        CTabella1.VistaGriglia.OptionsCustomization.AllowFilter = False

        LookAndFeel.SkinName = MMain.SkinFinestra
        Me.Text = MMain.NT.TR("CONSTATEDOC")
        Me.SimpleButton4.Text = MMain.NT.TR("OK")
        Me.BackColor = MMain.NT.ColoreSfondo
        Me.TableLayoutPanel1.BackColor = MMain.NT.ColoreSfondo
        Me.TableLayoutPanel3.BackColor = MMain.NT.ColoreSfondo
        CTabella1.Sfondo = MMain.NT.ColoreSfondo

    End Sub

    Private _NomeTabella As String = ""
    ''' <summary>
    ''' The setter passes the table name to the valore1, valore2 and messaggio field definitions.
    ''' For each rule property it adds a DataColumn to a new DataTable and a matching GridColumn
    ''' placed after the existing ones, using VisibleIndex = Columns.Count.
    ''' </summary>
    Public Property NomeTabella() As String
        Get
            Return _NomeTabella
        End Get
        Set(ByVal value As String)
            _NomeTabella = value
            ' Auto width is turned off so the fixed widths given to each column below are kept;
            ' the tall header row leaves room for the captions.
            CTabella1.VistaGriglia.OptionsView.ColumnAutoWidth = False
            CTabella1.VistaGriglia.ColumnPanelRowHeight = 60

            Dim dt As New DataTable
            Dim cl As New DataColumn
            Dim gc As GridColumn
            Dim rpbe As RepositoryItemComboBox
            Dim rpbe2 As RepositoryItemButtonEdit

            'Inserisco i campi che poi elaboro
            cl.ColumnName = "tabellaaggiuntiva"
            cl.DataType = System.Type.GetType("System.String")
            dt.Columns.Add(cl)

            gc = New GridColumn
            gc.AppearanceHeader.Options.UseTextOptions = True
            gc.AppearanceHeader.TextOptions.WordWrap = DevExpress.Utils.WordWrap.NoWrap
            gc.Width = 150
            gc.AppearanceCell.Options.UseBackColor = True
            gc.AppearanceCell.BackColor = Color.MintCream
            gc.FieldName = "tabellaaggiuntiva"
            gc.Caption = MMain.NT.TR("ADDITIONLTABSTART")
            gc.VisibleIndex = CTabella1.VistaGriglia.Columns.Count
            rpbe = New RepositoryItemComboBox
            rpbe.Tag = "##tabelleaggiuntive##"
            rpbe.TextEditStyle = TextEditStyles.DisableTextEditor

            Dim Dic As Dictionary(Of String, Double)
            Dic = MMain.NT.Sistema.ElencoTabelle()

            ' The dictionary keys are copied into a list and only the table names are used; the
            ' Double values are ignored.
            Dim keyColl As New List(Of String)(Dic.Keys)
            ' The empty first item lets the user clear the table choice, which also clears the
            ' field through CambioTabellaAggiuntiva.
            rpbe.Items.Add("")
            For Each s As String In keyColl
                Dim Visibile As Boolean = True
                ' Names starting with "so_" or "lo_" in any letter case, plus "info", are hidden.
                ' A super user sees every table, because the next line overrides both tests; for
                ' example "SO_x" is listed only for a super user.
                If LCase(Mid(s, 1, 3)) = "so_" Or LCase(Mid(s, 1, 3)) = "lo_" Then Visibile = False
                If s = "info" Then Visibile = False
                If MMain.NT.SuperU Then Visibile = True
                If Visibile Then rpbe.Items.Add(s)
            Next

            AddHandler rpbe.SelectedIndexChanged, AddressOf Me.CambioTabellaAggiuntiva
            gc.ColumnEdit = rpbe
            CTabella1.Griglia.RepositoryItems.Add(rpbe)
            CTabella1.VistaGriglia.Columns.Add(gc)

            cl = New DataColumn
            cl.ColumnName = "campoqtata"
            cl.DataType = System.Type.GetType("System.String")
            dt.Columns.Add(cl)

            gc = New GridColumn
            gc.AppearanceHeader.Options.UseTextOptions = True
            gc.AppearanceHeader.TextOptions.WordWrap = DevExpress.Utils.WordWrap.NoWrap
            gc.AppearanceCell.Options.UseBackColor = True
            gc.AppearanceCell.BackColor = Color.MintCream
            gc.Width = 150
            gc.FieldName = "campoqtata"
            gc.Caption = MMain.NT.TR("FIELDQTACONTAB")
            gc.VisibleIndex = CTabella1.VistaGriglia.Columns.Count
            ' The button editor has its text editing disabled, so the field name can only be set
            ' by the button handler Bottone2.
            rpbe2 = New RepositoryItemButtonEdit
            rpbe2.Buttons(0).Kind = ButtonPredefines.Combo
            rpbe2.TextEditStyle = TextEditStyles.DisableTextEditor
            CTabella1.Griglia.RepositoryItems.Add(rpbe2)
            gc.ColumnEdit = rpbe2
            AddHandler rpbe2.ButtonClick, AddressOf Me.Bottone2
            CTabella1.VistaGriglia.Columns.Add(gc)

            cl = New DataColumn
            cl.ColumnName = "regola"
            cl.DataType = System.Type.GetType("System.String")
            dt.Columns.Add(cl)

            gc = New GridColumn
            gc.Caption = MMain.NT.TR("RULE")
            gc.FieldName = "regola"
            gc.OptionsColumn.FixedWidth = True
            gc.Width = 150
            gc.VisibleIndex = CTabella1.VistaGriglia.Columns.Count
            rpbe = New RepositoryItemComboBox
            rpbe.TextEditStyle = TextEditStyles.DisableTextEditor
            ' The item order matches the REG codes 0 to 8 that Controlli translates. Controlli
            ' also maps code 9 to CONTAIN, a text not among these items.
            rpbe.Items.Add(MMain.NT.TR("NOTHINGB"))
            rpbe.Items.Add(MMain.NT.TR("EQUAL"))
            rpbe.Items.Add(MMain.NT.TR("NOTEQUAL"))
            rpbe.Items.Add(MMain.NT.TR("MIN"))
            rpbe.Items.Add(MMain.NT.TR("MINEQUAL"))
            rpbe.Items.Add(MMain.NT.TR("MAX"))
            rpbe.Items.Add(MMain.NT.TR("MAXEQUAL"))
            rpbe.Items.Add(MMain.NT.TR("BETWEEN"))
            rpbe.Items.Add(MMain.NT.TR("NOTBETWEEN"))
            CTabella1.Griglia.RepositoryItems.Add(rpbe)
            gc.ColumnEdit = rpbe
            CTabella1.VistaGriglia.Columns.Add(gc)

            ' The value columns are typed Single in the DataTable, while their grid columns come
            ' from AggiungiColonnaGriglia using a decimal-number field definition.
            cl = New DataColumn
            cl.ColumnName = "valore1"
            cl.DataType = System.Type.GetType("System.Single")
            dt.Columns.Add(cl)
            gc = MMain.DB.AggiungiColonnaGriglia(MMain.NT.Sistema, CTabella1.VistaGriglia, CTabella1, New CDati.CCampo("valore1", _NomeTabella, CDati.TipoCampo.NumeroVirgola), True, MMain.Errore, True)
            ' On failure the setter leaves early, so the remaining columns are never built and the
            ' new DataTable is never assigned to CTabella1.
            If IsNothing(gc) Then
                MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                Exit Property
            End If
            ' The returned column is already in the grid, so only its width, colour and header
            ' appearance are adjusted here.
            gc.OptionsColumn.FixedWidth = True
            gc.Width = 150
            gc.AppearanceCell.BackColor = Color.MintCream
            gc.AppearanceHeader.Options.UseTextOptions = True
            gc.AppearanceHeader.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Center
            gc.AppearanceHeader.TextOptions.WordWrap = DevExpress.Utils.WordWrap.NoWrap
            gc.Caption = MMain.NT.TR("VALUE1")

            cl = New DataColumn
            cl.ColumnName = "valore2"
            cl.DataType = System.Type.GetType("System.Single")
            dt.Columns.Add(cl)
            gc = MMain.DB.AggiungiColonnaGriglia(MMain.NT.Sistema, CTabella1.VistaGriglia, CTabella1, New CDati.CCampo("valore2", _NomeTabella, CDati.TipoCampo.NumeroVirgola), True, MMain.Errore, True)
            If IsNothing(gc) Then
                MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                Exit Property
            End If
            gc.OptionsColumn.FixedWidth = True
            gc.Width = 150
            gc.AppearanceCell.BackColor = Color.MintCream
            gc.AppearanceHeader.Options.UseTextOptions = True
            gc.AppearanceHeader.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Center
            gc.AppearanceHeader.TextOptions.WordWrap = DevExpress.Utils.WordWrap.NoWrap
            gc.Caption = MMain.NT.TR("VALUE2")

            cl = New DataColumn
            cl.ColumnName = "messaggio"
            cl.DataType = System.Type.GetType("System.String")
            dt.Columns.Add(cl)
            gc = MMain.DB.AggiungiColonnaGriglia(MMain.NT.Sistema, CTabella1.VistaGriglia, CTabella1, New CDati.CCampo("messaggio", _NomeTabella, CDati.TipoCampo.Testo), True, MMain.Errore, True)
            If IsNothing(gc) Then
                MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                Exit Property
            End If
            gc.OptionsColumn.FixedWidth = True
            gc.Width = 300
            ' The message column is white, while the other editable columns in this setter use
            ' MintCream.
            gc.AppearanceCell.BackColor = Color.White
            gc.AppearanceHeader.Options.UseTextOptions = True
            gc.AppearanceHeader.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Center
            gc.AppearanceHeader.TextOptions.WordWrap = DevExpress.Utils.WordWrap.NoWrap
            gc.Caption = MMain.NT.TR("MESSAGE")

            cl = New DataColumn
            cl.ColumnName = "salvataggio"
            cl.DataType = System.Type.GetType("System.String")
            dt.Columns.Add(cl)

            gc = New GridColumn
            gc.Caption = MMain.NT.TR("SAVERULE")
            gc.FieldName = "salvataggio"
            gc.OptionsColumn.FixedWidth = True
            gc.Width = 150
            gc.VisibleIndex = CTabella1.VistaGriglia.Columns.Count
            ' The item order matches the TSAV codes read by Controlli: 0 for STOPSAVE and 1 for
            ' CONFIRMSAVE.
            rpbe = New RepositoryItemComboBox
            rpbe.TextEditStyle = TextEditStyles.DisableTextEditor
            rpbe.Items.Add(MMain.NT.TR("STOPSAVE"))
            rpbe.Items.Add(MMain.NT.TR("CONFIRMSAVE"))
            CTabella1.Griglia.RepositoryItems.Add(rpbe)
            gc.ColumnEdit = rpbe
            CTabella1.VistaGriglia.Columns.Add(gc)

            ' The table is bound only after every column exists, so the grid and the DataTable
            ' share the same field names.
            CTabella1.TabellaDati = dt

        End Set
    End Property

    Private Sub SimpleButton4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SimpleButton4.Click
        ' Closing the edit form and posting the editor first writes any value still being typed
        ' into its DataRow, so the check below sees it.
        CTabella1.VistaGriglia.CloseEditForm()
        CTabella1.VistaGriglia.PostEditor()

        Dim Okkey As Boolean = False
        ' Each row needs both a table and a field. ToString turns DBNull into "", so an untouched
        ' cell fails too. The first incomplete row shows the error and keeps the form open. A
        ' table with no rows passes at once.
        For Each drr As DataRow In CTabella1.TabellaDati.Rows
            Okkey = True
            If drr("tabellaaggiuntiva").ToString = "" Then Okkey = False
            If drr("campoqtata").ToString = "" Then Okkey = False
            If Not Okkey Then
                MMain.FM.VisualizzaErrore(MMain.NT.TR("COMPILEALLDATAFORCON"))
                Exit Sub
            End If
        Next

        ControlliCorretti = True
        Me.Close()
    End Sub

    ''' <summary>
    ''' Expects a JSON array of objects with the keys TA, TAQTA, MES, REG, TSAV, VAL1 and VAL2, and
    ''' appends one grid row per object. NomeTabella must already have built the columns.
    ''' </summary>
    Public WriteOnly Property Controlli() As String
        Set(ByVal value As String)
            Dim obb = Newtonsoft.Json.JsonConvert.DeserializeObject(Of List(Of Object))(value)
            If Not IsNothing(obb) Then
                Dim i As Integer = 0
                For Each qcl As Newtonsoft.Json.Linq.JObject In obb
                    Dim drr As DataRow = CTabella1.TabellaDati.NewRow

                    ' NomeTabella does not add gguid, NN, CC or ind, so CTabella1.TabellaDati must
                    ' already contain them when this runs.
                    drr("gguid") = Guid.NewGuid.ToString()
                    drr("NN") = False
                    drr("CC") = 0

                    ' ind records the object's zero-based position in the JSON array.
                    drr("ind") = i
                    drr("tabellaaggiuntiva") = qcl("TA").ToString
                    drr("campoqtata") = qcl("TAQTA").ToString
                    drr("messaggio") = qcl("MES").ToString
                    ' The numeric rule code becomes its translated combo text, for example "3"
                    ' gives MIN. Any other code leaves regola unset.
                    Select Case qcl("REG").ToString
                        Case "0"
                            drr("regola") = MMain.NT.TR("NOTHINGB")
                        Case "1"
                            drr("regola") = MMain.NT.TR("EQUAL")
                        Case "2"
                            drr("regola") = MMain.NT.TR("NOTEQUAL")
                        Case "3"
                            drr("regola") = MMain.NT.TR("MIN")
                        Case "4"
                            drr("regola") = MMain.NT.TR("MINEQUAL")
                        Case "5"
                            drr("regola") = MMain.NT.TR("MAX")
                        Case "6"
                            drr("regola") = MMain.NT.TR("MAXEQUAL")
                        Case "7"
                            drr("regola") = MMain.NT.TR("BETWEEN")
                        Case "8"
                            drr("regola") = MMain.NT.TR("NOTBETWEEN")
                        Case "9"
                            drr("regola") = MMain.NT.TR("CONTAIN")
                    End Select
                    ' Only codes "0" and "1" are recognised; any other TSAV value leaves
                    ' salvataggio unset.
                    Select Case qcl("TSAV").ToString
                        Case "0"
                            drr("salvataggio") = MMain.NT.TR("STOPSAVE")
                        Case "1"
                            drr("salvataggio") = MMain.NT.TR("CONFIRMSAVE")
                    End Select
                    ' The JSON values are converted with CSng to match the Single type of the
                    ' value columns.
                    drr("valore1") = CSng(qcl("VAL1"))
                    drr("valore2") = CSng(qcl("VAL2"))

                    CTabella1.TabellaDati.Rows.Add(drr)
                    i = i + 1
                Next

                ' Assigning the table to itself makes the TabellaDati setter run again after all
                ' the rows have been added.
                CTabella1.TabellaDati = CTabella1.TabellaDati
            End If
        End Set
    End Property

End Class
