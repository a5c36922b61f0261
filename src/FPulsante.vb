' Edits the list of actions tied to a button as a grid whose columns are the action kind, a
' clickable set link, a read-only shown value and a hidden stored value (tvalore). A caller loads
' rows through AzioniPulsante, may set nometabella before the form is shown, and reads
' ParametriPulsanteCorretti after it closes. Clicking the set link calls PremoImposta, which opens
' a chooser or editor suited to the row's action and writes the result into valore and tvalore.
' The Load handler offers the match and expression actions only when nometabella is non-empty.
Imports DevExpress.XtraEditors.Repository

Friend Class FPulsante


    Sub New()

        ' Chiamata richiesta da Progettazione Windows Form.
        InitializeComponent()
        Me.Icon = My.Resources.AppIcon

        ' Aggiungere le eventuali istruzioni di inizializzazione dopo la chiamata a InitializeComponent().
        CTabella1.VisualizzaBottoniSettaggi = True
        CTabella1.VisualizzaBottoneTabella = False
        CTabella1.VistaGriglia.OptionsSelection.EnableAppearanceFocusedCell = False
        CTabella1.VistaGriglia.OptionsSelection.EnableAppearanceFocusedRow = False
        LookAndFeel.SkinName = SkinFinestra

        ' The grid's backing table holds four string columns: the action name, the set-link
        ' caption, the shown value and the stored value.
        Dim TabLista As New Data.DataTable()
        Dim Col As Data.DataColumn


        Col = New Data.DataColumn()
        Col.ColumnName = "azione"
        Col.DataType = System.Type.GetType("System.String")
        TabLista.Columns.Add(Col)

        Col = New Data.DataColumn()
        Col.ColumnName = "imposta"
        Col.DataType = System.Type.GetType("System.String")
        TabLista.Columns.Add(Col)

        Col = New Data.DataColumn()
        Col.ColumnName = "valore"
        Col.DataType = System.Type.GetType("System.String")
        TabLista.Columns.Add(Col)

        Col = New Data.DataColumn()
        Col.ColumnName = "tvalore"
        Col.DataType = System.Type.GetType("System.String")
        TabLista.Columns.Add(Col)

        Dim Colonna As DevExpress.XtraGrid.Columns.GridColumn
        Colonna = New DevExpress.XtraGrid.Columns.GridColumn()
        Colonna.FieldName = "azione"
        Colonna.Caption = NT.TR("ACTION")
        ' Setting VisibleIndex to the current column count puts each new column after the ones
        ' already added.
        Colonna.VisibleIndex = CTabella1.VistaGriglia.Columns.Count
        Colonna.OptionsColumn.FixedWidth = True
        Colonna.Width = 100
        ' This replaces the combo created by the field initializer, and FPulsante_Load later adds
        ' items to this same instance.
        reps = New RepositoryItemComboBox()
        ' With the text editor disabled, the action can only be picked from the list, so the
        ' action text always matches one of the translated names that PremoImposta compares
        ' against.
        reps.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        reps.Items.Add(NT.TR("NOTHINGB"))
        reps.Items.Add(NT.TR("LINK"))
        reps.Items.Add(NT.TR("SCRIPT"))
        reps.Items.Add(NT.TR("NEWCARD"))
        reps.Items.Add(NT.TR("OPENSECTION"))
        Colonna.ColumnEdit = reps
        CTabella1.VistaGriglia.Columns.Add(Colonna)

        Colonna = New DevExpress.XtraGrid.Columns.GridColumn()
        Colonna.FieldName = "imposta"
        Colonna.Caption = ""
        Colonna.VisibleIndex = CTabella1.VistaGriglia.Columns.Count
        Colonna.OptionsColumn.FixedWidth = True
        Colonna.Width = 100
        Dim RepFare As DevExpress.XtraEditors.Repository.RepositoryItemHyperLinkEdit
        RepFare = New DevExpress.XtraEditors.Repository.RepositoryItemHyperLinkEdit()
        RepFare.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        ' Clicking the link cell is the only path into PremoImposta.
        AddHandler RepFare.Click, AddressOf PremoImposta
        Colonna.ColumnEdit = RepFare
        CTabella1.VistaGriglia.Columns.Add(Colonna)


        Colonna = New DevExpress.XtraGrid.Columns.GridColumn()
        Colonna.FieldName = "valore"
        Colonna.Caption = NT.TR("VALUE")
        Colonna.VisibleIndex = CTabella1.VistaGriglia.Columns.Count
        ' The shown value cannot be typed in directly; only PremoImposta changes it.
        Colonna.OptionsColumn.AllowEdit = False
        CTabella1.VistaGriglia.Columns.Add(Colonna)

        CTabella1.TabellaDati = TabLista

        Me.BackColor = NT.ColoreSfondo
        TableLayoutPanel1.BackColor = NT.ColoreSfondo
        TableLayoutPanel2.BackColor = NT.ColoreSfondo

        CTabella1.Sfondo = NT.ColoreSfondo

        Text = NT.TR("ACTIONSBUTTON")
        SimpleButton4.Text = NT.TR("OK")
    End Sub

    ''' <summary>
    ''' Only the OK button sets this to True, so closing the form any other way leaves it False.
    ''' </summary>
    Public ParametriPulsanteCorretti As Boolean = False
    Public nometabella As String = ""
    ''' <summary>
    ''' The field initializer runs before the constructor body, which then reassigns reps, so Load
    ''' adds items to the combo that is actually attached to the action column.
    ''' </summary>
    Dim reps As New RepositoryItemComboBox()


    Private Sub PremoImposta(sender As Object, e As EventArgs)

        ' Uses the focused row, which is the row whose link cell was clicked, and changes that
        ' DataRow directly.
        Dim riga As Data.DataRow = CTabella1.VistaGriglia.GetDataRow(CTabella1.VistaGriglia.FocusedRowHandle)
        Dim azione = riga("azione")
        Dim quale As String


        ' Each branch compares the row's action text with the translated names, so it relies on
        ' the same NT.TR strings used to fill the combo and AzioniPulsante.
        If azione = NT.TR("OPENSECTION") Then

            Dim form As New FSceltaSuTabella
            form.Text = NT.TR("OPENSECTION")
            form.SelezioneSingola = True
            Dim Tab As New Data.DataTable
            Dim col As Data.DataColumn
            col = New Data.DataColumn()
            col.ColumnName = "sectionname"
            col.DataType = System.Type.GetType("System.String")
            Tab.Columns.Add(col)
            ' The loop below writes NN and CC into each row, so those columns have to exist after
            ' this call.
            DB.CreaColonneBase(Tab)
            form.CTabella1.VistaGriglia.Columns.Clear()
            DB.AggiungiColonnaGriglia(NT.Sistema, form.CTabella1.VistaGriglia, form.CTabella1, New CDati.CCampo(CDati.TipoCampo.Testo, "sectionname", NT.TR("FORMNAME"), 150, NT.ColoreTestoColonna, NT.ColoreSfondoColonna), False, Errore, False)

            Dim TabF As New Data.DataTable
            ' Lists the labels of forms whose eli is 0, ordered by ind; the chosen label is stored
            ' as both the shown and the stored value.
            TabF = NT.Sistema.Tabella("SELECT * FROM so_forms WHERE eli=0  ORDER BY ind")

            For Each ft As Data.DataRow In TabF.Rows
                Dim rigan = Tab.NewRow()
                rigan("sectionname") = ft("formlabel")
                rigan("NN") = False
                rigan("CC") = 0
                Tab.Rows.Add(rigan)
            Next

            form.CTabella1.TabellaDati = Tab
            form.ShowDialog()
            ' Closing the chooser with X leaves the row unchanged, while confirming with nothing
            ' selected clears both values.
            If form.ChiusoConX = False Then
                If IsNothing(form.RigaSelezionata) Then

                    CTabella1.VistaGriglia.BeginDataUpdate()
                    riga("tvalore") = ""
                    riga("valore") = ""
                    CTabella1.VistaGriglia.EndDataUpdate()

                Else
                    CTabella1.VistaGriglia.BeginDataUpdate()
                    riga("tvalore") = form.RigaSelezionata("sectionname")
                    riga("valore") = form.RigaSelezionata("sectionname")
                    CTabella1.VistaGriglia.EndDataUpdate()
                End If
            End If
            form.Dispose()

        ElseIf azione = NT.TR("NEWCARD") Then


            Dim form As New FSceltaSuTabella
            form.Text = NT.TR("SELECTTABLE")
            form.SelezioneSingola = True
            Dim Tab As New Data.DataTable
            Dim col As Data.DataColumn
            col = New Data.DataColumn()
            col.ColumnName = "tablename"
            col.DataType = System.Type.GetType("System.String")
            Tab.Columns.Add(col)
            col = New Data.DataColumn()
            col.ColumnName = "etichetta"
            col.DataType = System.Type.GetType("System.String")
            Tab.Columns.Add(col)
            DB.CreaColonneBase(Tab)
            form.CTabella1.VistaGriglia.Columns.Clear()
            DB.AggiungiColonnaGriglia(NT.Sistema, form.CTabella1.VistaGriglia, form.CTabella1, New CDati.CCampo(CDati.TipoCampo.Testo, "etichetta", NT.TR("TABLE"), 150, NT.ColoreTestoColonna, NT.ColoreSfondoColonna), False, Errore, False)

            Dim TabF As New Data.DataTable
            ' The brackets make the underscore literal in the LIKE pattern, so only tables whose
            ' names start with "so_" are left out; the table name is stored while its label is
            ' shown in the chooser.
            TabF = NT.Sistema.Tabella("SELECT * FROM so_tables WHERE tablename NOT LIKE 'so[_]%' AND eli=0  ORDER BY ind")

            For Each ft As Data.DataRow In TabF.Rows
                Dim rigan = Tab.NewRow()
                rigan("tablename") = ft("tablename")
                rigan("etichetta") = ft("tablelabel")
                rigan("NN") = False
                rigan("CC") = 0
                Tab.Rows.Add(rigan)
            Next

            form.CTabella1.TabellaDati = Tab
            form.ShowDialog()
            If form.ChiusoConX = False Then
                If IsNothing(form.RigaSelezionata) Then
                    CTabella1.VistaGriglia.BeginDataUpdate()
                    riga("tvalore") = ""
                    riga("valore") = ""
                    CTabella1.VistaGriglia.EndDataUpdate()
                Else
                    CTabella1.VistaGriglia.BeginDataUpdate()
                    riga("tvalore") = form.RigaSelezionata("tablename")
                    riga("valore") = form.RigaSelezionata("tablename")
                    CTabella1.VistaGriglia.EndDataUpdate()
                End If
            End If
            form.Dispose()

        ElseIf azione = NT.TR("EXPRESSION2") Then
            Dim Form As New FEditorAbbinamento

            Form.Text = NT.TR("EXPRESSION2")
            Form.Label1.Text = NT.TR("EXPRESSION2")
            Form.PerEspressioni = True
            Form.NomeTabella = nometabella
            Form.TableLayoutPanel3.RowStyles(0).Height = 35

            ' An existing value is split into the field and the expression at the first "=" only,
            ' so "a = b = c" gives field "a" and text " b = c", keeping any later signs in the
            ' expression.
            If riga("valore") <> "" And InStr(CStr(riga("valore")), "=") > 0 Then
                quale = riga("valore")
                Dim vett = Split(quale, "=", 2)
                Form.TextEdit1.Text = Trim(vett(0))
                Form.Testo.Text = vett(1)
            End If

            Form.ShowDialog()

            If Form.AbbinamentoCorretto Then
                CTabella1.VistaGriglia.BeginDataUpdate()
                ' The value is rebuilt as "field = text", which is the shape the split above reads
                ' back on the next edit.
                riga("tvalore") = Form.TextEdit1.Text & " = " & Form.Testo.Text
                riga("valore") = Form.TextEdit1.Text & " = " & Form.Testo.Text
                CTabella1.VistaGriglia.EndDataUpdate()
            End If
            Form.Dispose()

        ElseIf azione = NT.TR("MATCH2") Then

            Dim Form As New FEditorAbbinamento

            Form.Text = NT.TR("MATCH2")
            Form.Label1.Text = NT.TR("MATCH2")
            Form.PerEspressioni = False
            Form.NomeTabella = nometabella
            Form.TableLayoutPanel3.RowStyles(0).Height = 35

            If riga("valore") <> "" And InStr(CStr(riga("valore")), "=") > 0 Then
                quale = riga("valore")
                ' Without a limit, Split breaks at every "="; only the first two pieces are used,
                ' so "x = y = z" reopens with field "x" and text "y".
                Dim vett = Split(quale, "=")
                Form.TextEdit1.Text = Trim(vett(0))
                Form.Testo.Text = Trim(vett(1))

            End If


            Form.ShowDialog()

            If Form.AbbinamentoCorretto Then
                CTabella1.VistaGriglia.BeginDataUpdate()
                riga("tvalore") = Form.TextEdit1.Text & " = " & Form.Testo.Text
                riga("valore") = Form.TextEdit1.Text & " = " & Form.Testo.Text
                CTabella1.VistaGriglia.EndDataUpdate()

            End If
            Form.Dispose()


        ElseIf azione = NT.TR("SCRIPT") Then

            Dim form As New FSceltaSuTabella
            form.Text = "Script LUA"
            Dim Tab As New Data.DataTable
            Dim col As Data.DataColumn

            col = New Data.DataColumn()
            col.ColumnName = "valore"
            col.DataType = System.Type.GetType("System.String")
            Tab.Columns.Add(col)
            col = New Data.DataColumn()
            col.ColumnName = "gguid"
            col.DataType = System.Type.GetType("System.String")
            Tab.Columns.Add(col)

            Dim etichetta = NT.TR("BUTTONPROGRAM")
            ' Program-button scripts are listed by default; when a table name is set, form-button
            ' scripts are listed instead.
            Dim TipoS = CPocketSell.TipoScript.PulsanteProgramma

            If nometabella <> "" Then
                etichetta = NT.TR("BUTTONFORM")
                TipoS = CPocketSell.TipoScript.PulsanteScheda
            End If
            ' If the chooser column cannot be added, the error is shown and the handler returns
            ' before the chooser opens.
            If IsNothing(DB.AggiungiColonnaGriglia(NT.Sistema, form.CTabella1.VistaGriglia, form.CTabella1, New CDati.CCampo("valore", etichetta, CDati.TipoCampo.Testo), True, Errore, False)) Then
                FM.VisualizzaErrore(Errore.MessaggioErrore)
                Return
            End If
            form.SelezioneSingola = True

            ' Only scripts of the selected kind are offered; each row keeps the script's GGUID
            ' next to its name.
            For Each sc In NT.Sistema.ElencoScriptLUA
                If sc.TipoScript = TipoS Then
                    Dim rigan = Tab.NewRow()
                    rigan("valore") = sc.NomeScript
                    rigan("gguid") = sc.GGUID
                    Tab.Rows.Add(rigan)
                End If
            Next

            form.CTabella1.TabellaDati = Tab
            form.ShowDialog()
            If form.ChiusoConX = False AndAlso Not IsNothing(form.RigaSelezionata) Then
                CTabella1.VistaGriglia.BeginDataUpdate()
                ' For scripts the stored value is the GGUID and the shown value is the script
                ' name, so the two columns differ.
                riga("tvalore") = form.RigaSelezionata("gguid")
                riga("valore") = form.RigaSelezionata("valore")
                CTabella1.VistaGriglia.EndDataUpdate()
            End If
            form.Dispose()

        ElseIf azione = NT.TR("LINK") Then

            ' With a table name the link is edited as a match expression, prefilled from the
            ' stored value; without one a plain input box is used.
            If nometabella <> "" Then

                Dim Form As New FEditorAbbinamento

                Form.Text = NT.TR("LINK")
                Form.Label1.Text = NT.TR("MATCH2")
                Form.Testo.Text = riga("tvalore")
                Form.PerEspressioni = False
                Form.NomeTabella = nometabella

                Form.ShowDialog()

                If Form.AbbinamentoCorretto Then
                    CTabella1.VistaGriglia.BeginDataUpdate()
                    riga("tvalore") = Form.Testo.Text
                    riga("valore") = Form.Testo.Text
                    CTabella1.VistaGriglia.EndDataUpdate()
                End If
                Form.Dispose()

            Else
                Dim rit = NT.CINPUT(NT.TR("LINK"), riga("tvalore"), False)
                ' An empty answer from the input box leaves the row unchanged, so a link cannot be
                ' cleared this way.
                If rit <> "" Then
                    CTabella1.VistaGriglia.BeginDataUpdate()
                    riga("tvalore") = rit
                    riga("valore") = rit
                    CTabella1.VistaGriglia.EndDataUpdate()
                End If

            End If

        End If

    End Sub

    Private Sub SimpleButton4_Click(ByVal sender As Object, ByVal e As EventArgs) Handles SimpleButton4.Click

        ' Closing the edit form and posting the active editor commit any pending cell change into
        ' the data row before the form reports success and closes.
        CTabella1.VistaGriglia.CloseEditForm()
        CTabella1.VistaGriglia.PostEditor()

        Dim riga As Data.DataRow
        For Each riga In CTabella1.TabellaDati.Rows

        Next
        ParametriPulsanteCorretti = True


        Close()

    End Sub

    ''' <summary>
    ''' Each new grid row starts with the "do nothing" action, the set-link caption and empty
    ''' values.
    ''' </summary>
    Private Sub CTabella1_RigaAggiunta(ByVal Tabella As CTabella, ByVal Riga As Data.DataRow) Handles CTabella1.RigaAggiunta

        Riga("azione") = NT.TR("NOTHINGB")
        Riga("imposta") = NT.TR("IMPOST")
        Riga("valore") = ""
        Riga("tvalore") = ""

    End Sub

    ''' <summary>
    ''' Load runs after the caller has had a chance to set nometabella, so the extra actions depend
    ''' on the value set before the form is shown.
    ''' </summary>
    Private Sub FPulsante_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load

        If nometabella <> "" Then
            reps.Items.Add(NT.TR("MATCH2"))
            reps.Items.Add(NT.TR("EXPRESSION2"))
        End If

    End Sub

    ''' <summary>
    ''' Each item supplies type, desc and param; type codes 0 to 5 and 8 map to action names (6, 7
    ''' and any other code leave azione unset), desc fills the shown value and param fills the
    ''' stored value.
    ''' </summary>
    Public WriteOnly Property AzioniPulsante As List(Of Object)
        Set(ByVal Value As List(Of Object))
            Dim val
            Dim particica = 0
            For Each val In Value

                Dim rigaa = CTabella1.TabellaDati.NewRow
                Select Case val("type").ToString()
                    Case "0"
                        rigaa("azione") = NT.TR("NOTHINGB")
                    Case "1"
                        rigaa("azione") = NT.TR("LINK")
                    Case "2"
                        rigaa("azione") = NT.TR("SCRIPT")
                    Case "3"
                        rigaa("azione") = NT.TR("MATCH2")
                    Case "4"
                        rigaa("azione") = NT.TR("EXPRESSION2")
                    Case "5"
                        rigaa("azione") = NT.TR("NEWCARD")
                    Case "8"
                        rigaa("azione") = NT.TR("OPENSECTION")
                End Select
                rigaa("imposta") = NT.TR("IMPOST")
                rigaa("valore") = val("desc").ToString()
                rigaa("tvalore") = val("param").ToString()
                ' Each loaded row gets a fresh GUID, and ind numbers the rows from 0 in input
                ' order, so three items get ind 0, 1 and 2.
                rigaa("gguid") = Guid.NewGuid.ToString()
                rigaa("ind") = particica
                rigaa("NN") = False
                rigaa("CC") = 0
                CTabella1.TabellaDati.Rows.Add(rigaa)
                particica = particica + 1
            Next

            ' Hands the same table back through the TabellaDati setter, the one the constructor
            ' used to bind the grid, after the rows have been added.
            CTabella1.TabellaDati = CTabella1.TabellaDati

        End Set
    End Property
End Class
