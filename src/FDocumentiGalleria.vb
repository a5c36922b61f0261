' Edits a list of cart document definitions in a grid, where each row names a main table, an
' additional table, a GUID field, a quantity field, two match lists kept as JSON text and an
' encrypted cart script. The constructor builds a ten-column string DataTable and the grid columns
' over it. The JSON and script data columns get no grid column here; instead, a visible hyperlink
' column with a fixed label opens an editor for each of them. A caller loads rows through the
' DocumentiGalleria setter and reads them back through its getter, which turns each row into a
' dictionary with oo_ keys. The click handlers work on the focused row, open a dialog or field
' picker, and write the result back into that row.
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Base
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

Friend Class FDocumentiGalleria
    Inherits DevExpress.XtraEditors.XtraForm

    ''' <summary>
    ''' Starts True and is set to False only by the OK button handler just before closing, so after
    ''' the form closes a caller can tell whether OK was used.
    ''' </summary>
    Public ChiusoConX As Boolean = True
    ''' <summary>
    ''' Used as the child table name and in the window title when editing the main matches in
    ''' PremoAbbinamenti.
    ''' </summary>
    Public NomeTabella As String = ""
    ''' <summary>
    ''' Grid column for the variant matches, kept as a field so the NomeTabellaVariante setter can
    ''' hide it; it is assigned only in the constructor.
    ''' </summary>
    Dim colonnava As GridColumn

    Private _NomeTabellaVariante As String = ""

    ''' <summary>
    ''' Setting an empty value hides the variant matches column. A non-empty value never makes it
    ''' visible again once hidden. The value is used as the child table in PremoAbbinamentiVarianti.
    ''' </summary>
    Public Property NomeTabellaVariante As String
        Get
            Return _NomeTabellaVariante
        End Get
        Set(value As String)
            _NomeTabellaVariante = value
            If value = "" Then
                colonnava.Visible = False
            End If
        End Set
    End Property

    ''' <summary>
    ''' Closing and posting the active editor first moves any cell still being edited into the
    ''' DataTable, so the list below reflects what the user sees. Each read builds a fresh list with
    ''' one dictionary per table row.
    ''' </summary>
    Public Property DocumentiGalleria As List(Of Object)
        Get
            CTabella1.Griglia.MainView.CloseEditor()
            CTabella1.Griglia.MainView.PostEditor()

            _DocumentiGalleria = New List(Of Object)

            Dim tabella As DataTable = CTabella1.TabellaDati
            For Each riga As DataRow In tabella.Rows


                Dim elemento As Dictionary(Of String, Object) = New Dictionary(Of String, Object)


                elemento.Add("oo_tablename", riga("tabellaprincipale"))

                elemento.Add("oo_rowtablename", riga("tabellaaggiuntiva"))

                elemento.Add("oo_fieldgguid", riga("campogguid"))

                elemento.Add("oo_fieldqta", riga("campoqta"))

                elemento.Add("oo_scriptcart", riga("scriptcarrello"))

                ' The abbinamenti cell holds a JSON array of objects with FROM and TO. For
                ' example, [{"FROM":"a","TO":"b"}] yields one dictionary with FROM=a and TO=b.
                ' JSON null deserializes to Nothing and gives an empty list.
                Dim tempMatches As List(Of Object) = JsonConvert.DeserializeObject(Of List(Of Object))(riga("abbinamenti"))

                Dim matches As List(Of Object) = New List(Of Object)

                If Not IsNothing(tempMatches) Then
                    For Each abbinamento As JObject In tempMatches
                        Dim mt As Dictionary(Of String, String) = New Dictionary(Of String, String)
                        mt.Add("FROM", abbinamento("FROM").ToString)
                        mt.Add("TO", abbinamento("TO").ToString)
                        matches.Add(mt)
                    Next
                End If

                elemento.Add("oo_match", matches)

                ' Same conversion for the variant matches, which are stored under oo_secmatch
                ' instead of oo_match.
                tempMatches = JsonConvert.DeserializeObject(Of List(Of Object))(riga("abbinamentivarianti"))

                matches = New List(Of Object)

                If Not IsNothing(tempMatches) Then
                    For Each abbinamento As JObject In tempMatches
                        Dim mt As Dictionary(Of String, String) = New Dictionary(Of String, String)
                        mt.Add("FROM", abbinamento("FROM").ToString)
                        mt.Add("TO", abbinamento("TO").ToString)
                        matches.Add(mt)
                    Next
                End If

                elemento.Add("oo_secmatch", matches)


                _DocumentiGalleria.Add(elemento)
            Next

            Return _DocumentiGalleria
        End Get
        Set(value As List(Of Object))
            ' Appends one row per dictionary to the current table without clearing existing rows.
            ' Every element must be a Dictionary(Of String, Object) holding all seven oo_ keys; a
            ' missing key throws when the row is filled.
            _DocumentiGalleria = value
            Dim tabella As DataTable = CTabella1.TabellaDati
            For Each elemento As Dictionary(Of String, Object) In _DocumentiGalleria

                Dim riga As DataRow = tabella.NewRow()

                riga("tabellaprincipale") = elemento("oo_tablename")

                riga("tabellaaggiuntiva") = elemento("oo_rowtablename")

                riga("campogguid") = elemento("oo_fieldgguid")

                riga("campoqta") = elemento("oo_fieldqta")

                riga("scriptcarrello") = elemento("oo_scriptcart")

                ' The match lists go back to JSON text, the same format that the getter and the
                ' Premo handlers parse.
                riga("abbinamenti") = JsonConvert.SerializeObject(elemento("oo_match"))

                riga("abbinamentivarianti") = JsonConvert.SerializeObject(elemento("oo_secmatch"))

                ' The three t-prefixed columns hold only the translated label shown as hyperlink
                ' text; the data they stand for sits in the matching column without the prefix.
                riga("tabbinamenti") = NT.TR("IMPOST")

                riga("tabbinamentivarianti") = NT.TR("IMPOST")

                riga("tscriptcarrello") = NT.TR("IMPOST")

                tabella.Rows.Add(riga)
            Next
            CTabella1.TabellaDati = tabella
        End Set
    End Property

    ''' <summary>
    ''' Backing list; the getter replaces it on every read, so what the setter stored here is not
    ''' what a later read returns.
    ''' </summary>
    Private _DocumentiGalleria As List(Of Object) = New List(Of Object)

    ''' <summary>
    ''' Sets colours, skin and translated captions, then pairs each DataTable column with its grid
    ''' column. The table is bound only at the end, after every column exists.
    ''' </summary>
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()
        Me.Icon = My.Resources.AppIcon
        ' Add any initialization after the InitializeComponent() call.
        BackColor = NT.ColoreSfondo
        TableLayoutPanel1.BackColor = NT.ColoreSfondo
        TableLayoutPanel3.BackColor = NT.ColoreSfondo
        CTabella1.Sfondo = NT.ColoreSfondo

        Text = NT.TR("DOCUMENTCART")
        SimpleButton4.Text = NT.TR("OK")

        CTabella1.VistaGriglia.OptionsSelection.EnableAppearanceFocusedCell = False
        CTabella1.VistaGriglia.OptionsSelection.EnableAppearanceFocusedRow = False
        LookAndFeel.SkinName = SkinFinestra

        Dim driga As DataTable = New DataTable()
        Dim dcolonna As DataColumn

        dcolonna = New DataColumn()
        dcolonna.ColumnName = "tabellaprincipale"
        dcolonna.DataType = Type.GetType("System.String")
        driga.Columns.Add(dcolonna)


        Dim colonna As GridColumn
        ' The helper builds a table-list column for the main table. If it returns Nothing, its
        ' error message is shown and the constructor stops, leaving the remaining columns unbuilt
        ' and no table bound.
        colonna = DB.AggiungiColonnaGriglia(NT.Sistema, CTabella1.VistaGriglia, CTabella1, New CDati.CCampo("tabellaprincipale", "", CDati.TipoCampo.ElencoTabelle), True, Errore, True)
        If IsNothing(colonna) Then
            FM.VisualizzaErrore(Errore.MessaggioErrore)
            Return
        End If

        colonna.OptionsColumn.FixedWidth = True
        colonna.Width = 100
        colonna.AppearanceHeader.Options.UseTextOptions = True
        colonna.AppearanceHeader.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Center
        colonna.AppearanceHeader.TextOptions.WordWrap = DevExpress.Utils.WordWrap.Wrap
        colonna.Caption = NT.TR("TABLEPRINC")


        dcolonna = New DataColumn()
        dcolonna.ColumnName = "tabellaaggiuntiva"
        dcolonna.DataType = Type.GetType("System.String")
        driga.Columns.Add(dcolonna)


        ' Same table-list column for the additional table, which the field pickers and match
        ' dialogs below require.
        colonna = DB.AggiungiColonnaGriglia(NT.Sistema, CTabella1.VistaGriglia, CTabella1, New CDati.CCampo("tabellaaggiuntiva", "", CDati.TipoCampo.ElencoTabelle), True, Errore, True)
        If IsNothing(colonna) Then
            FM.VisualizzaErrore(Errore.MessaggioErrore)
            Return
        End If

        colonna.OptionsColumn.FixedWidth = True
        colonna.Width = 100
        colonna.AppearanceHeader.Options.UseTextOptions = True
        colonna.AppearanceHeader.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Center
        colonna.AppearanceHeader.TextOptions.WordWrap = DevExpress.Utils.WordWrap.Wrap

        colonna.Caption = NT.TR("ADDITIONALTABLE")

        dcolonna = New DataColumn()
        dcolonna.ColumnName = "campogguid"
        dcolonna.DataType = Type.GetType("System.String")
        driga.Columns.Add(dcolonna)

        ' GUID field column: a plain grid column whose value is set only through the ellipsis
        ' button handler BottoneGGUID.
        colonna = New GridColumn()
        colonna.AppearanceHeader.Options.UseTextOptions = True
        colonna.AppearanceHeader.TextOptions.WordWrap = DevExpress.Utils.WordWrap.Wrap

        colonna.AppearanceCell.Options.UseBackColor = True
        colonna.AppearanceCell.BackColor = Color.MintCream

        colonna.Width = 100
        colonna.FieldName = "campogguid"

        colonna.Caption = NT.TR("FIELDGGUID")

        ' Using the current column count as the visible index places each new column after those
        ' already added.
        colonna.VisibleIndex = CTabella1.VistaGriglia.Columns.Count
        Dim repositoryItemButtonEdit1 As RepositoryItemButtonEdit

        repositoryItemButtonEdit1 = New RepositoryItemButtonEdit
        repositoryItemButtonEdit1.Buttons(0).Kind = DevExpress.XtraEditors.Controls.ButtonPredefines.Ellipsis
        ' HideTextEditor prevents typing in the cell, so the ellipsis button is the only way to
        ' change the value.
        repositoryItemButtonEdit1.TextEditStyle = TextEditStyles.HideTextEditor
        ' The repository item is registered with the grid before it is assigned as the column
        ' editor.
        CTabella1.Griglia.RepositoryItems.Add(repositoryItemButtonEdit1)
        colonna.ColumnEdit = repositoryItemButtonEdit1

        AddHandler repositoryItemButtonEdit1.ButtonClick, AddressOf BottoneGGUID

        CTabella1.VistaGriglia.Columns.Add(colonna)


        dcolonna = New DataColumn()
        dcolonna.ColumnName = "campoqta"
        dcolonna.DataType = Type.GetType("System.String")
        driga.Columns.Add(dcolonna)

        ' Quantity field column, built the same way as the GUID column but wired to BottoneQta.
        colonna = New GridColumn()
        colonna.AppearanceHeader.Options.UseTextOptions = True
        colonna.AppearanceHeader.TextOptions.WordWrap = DevExpress.Utils.WordWrap.Wrap

        colonna.AppearanceCell.Options.UseBackColor = True
        colonna.AppearanceCell.BackColor = Color.MintCream

        colonna.Width = 100
        colonna.FieldName = "campoqta"

        colonna.Caption = NT.TR("FIELDQTA")

        colonna.VisibleIndex = CTabella1.VistaGriglia.Columns.Count

        repositoryItemButtonEdit1 = New RepositoryItemButtonEdit
        repositoryItemButtonEdit1.Buttons(0).Kind = DevExpress.XtraEditors.Controls.ButtonPredefines.Ellipsis
        repositoryItemButtonEdit1.TextEditStyle = TextEditStyles.HideTextEditor
        CTabella1.Griglia.RepositoryItems.Add(repositoryItemButtonEdit1)
        colonna.ColumnEdit = repositoryItemButtonEdit1

        AddHandler repositoryItemButtonEdit1.ButtonClick, AddressOf BottoneQta

        CTabella1.VistaGriglia.Columns.Add(colonna)

        dcolonna = New DataColumn()
        dcolonna.ColumnName = "tabbinamenti"
        dcolonna.DataType = Type.GetType("System.String")
        driga.Columns.Add(dcolonna)

        dcolonna = New DataColumn()
        dcolonna.ColumnName = "abbinamenti"
        dcolonna.DataType = Type.GetType("System.String")
        driga.Columns.Add(dcolonna)

        ' Visible label column for the main matches; clicking its hyperlink runs PremoAbbinamenti,
        ' which edits the abbinamenti data column.
        colonna = New GridColumn()
        colonna.FieldName = "tabbinamenti"
        colonna.Caption = NT.TR("")

        colonna.Width = 150
        colonna.VisibleIndex = CTabella1.VistaGriglia.Columns.Count

        colonna.AppearanceHeader.Options.UseTextOptions = True
        colonna.AppearanceHeader.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Center
        colonna.AppearanceHeader.TextOptions.WordWrap = DevExpress.Utils.WordWrap.Wrap

        Dim renderhyperlink As RepositoryItemHyperLinkEdit = New RepositoryItemHyperLinkEdit
        renderhyperlink = New RepositoryItemHyperLinkEdit
        renderhyperlink.TextEditStyle = TextEditStyles.HideTextEditor
        AddHandler renderhyperlink.Click, AddressOf PremoAbbinamenti
        colonna.ColumnEdit = renderhyperlink
        CTabella1.VistaGriglia.Columns.Add(colonna)

        dcolonna = New DataColumn()
        dcolonna.ColumnName = "tabbinamentivarianti"
        dcolonna.DataType = Type.GetType("System.String")
        driga.Columns.Add(dcolonna)

        dcolonna = New DataColumn()
        dcolonna.ColumnName = "abbinamentivarianti"
        dcolonna.DataType = Type.GetType("System.String")
        driga.Columns.Add(dcolonna)

        ' Variant matches column, stored in colonnava so NomeTabellaVariante can hide it later.
        colonnava = New GridColumn()
        colonnava.FieldName = "tabbinamentivarianti"
        colonnava.Caption = NT.TR("MATCHVAR")
        colonnava.Width = 150
        colonnava.VisibleIndex = CTabella1.VistaGriglia.Columns.Count

        colonnava.AppearanceHeader.Options.UseTextOptions = True
        colonnava.AppearanceHeader.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Center
        colonnava.AppearanceHeader.TextOptions.WordWrap = DevExpress.Utils.WordWrap.Wrap

        renderhyperlink = New RepositoryItemHyperLinkEdit
        renderhyperlink.TextEditStyle = TextEditStyles.HideTextEditor
        AddHandler renderhyperlink.Click, AddressOf PremoAbbinamentiVarianti
        colonnava.ColumnEdit = renderhyperlink
        CTabella1.VistaGriglia.Columns.Add(colonnava)


        dcolonna = New DataColumn()
        dcolonna.ColumnName = "tscriptcarrello"
        dcolonna.DataType = Type.GetType("System.String")
        driga.Columns.Add(dcolonna)

        dcolonna = New DataColumn()
        dcolonna.ColumnName = "scriptcarrello"
        dcolonna.DataType = Type.GetType("System.String")
        driga.Columns.Add(dcolonna)

        ' Label column for the cart script; its hyperlink runs PremoScriptCarrello on the hidden
        ' scriptcarrello value.
        colonna = New GridColumn()
        colonna.FieldName = "tscriptcarrello"
        colonna.Caption = NT.TR("SCRIPTCART")
        colonna.Width = 150
        colonna.VisibleIndex = CTabella1.VistaGriglia.Columns.Count

        renderhyperlink = New RepositoryItemHyperLinkEdit
        renderhyperlink.TextEditStyle = TextEditStyles.HideTextEditor
        AddHandler renderhyperlink.Click, AddressOf PremoScriptCarrello
        colonna.ColumnEdit = renderhyperlink
        CTabella1.VistaGriglia.Columns.Add(colonna)

        CTabella1.TabellaDati = driga

    End Sub

    ''' <summary>
    ''' Needs a focused row with an additional table chosen. It parses that row's match JSON and
    ''' opens FAbbinamenti modally, with the additional table as parent and NomeTabella as child.
    ''' The row changes only if the dialog reports AbbinamentoCorretto.
    ''' </summary>
    Private Sub PremoAbbinamenti(sender As Object, e As EventArgs)
        Dim riga As DataRow = CTabella1.VistaGriglia.GetDataRow(CTabella1.VistaGriglia.FocusedRowHandle)

        If IsNothing(riga) Then
            FM.VisualizzaErrore(NT.TR("SELECTGESTTOMOD"))
            Return
        End If

        If riga("tabellaaggiuntiva") = "" Then
            FM.VisualizzaErrore(NT.TR("SELTABLEAGG"))
            Return
        End If

        ' This mirrors the getter's parsing, so the dialog receives dictionaries with string FROM
        ' and TO values.
        Dim temporanei As List(Of Object) = JsonConvert.DeserializeObject(Of List(Of Object))(riga("abbinamenti"))
        Dim abbinamenti As List(Of Object) = New List(Of Object)

        If Not IsNothing(temporanei) Then
            For Each elemento As JObject In temporanei
                Dim mt As Dictionary(Of String, String) = New Dictionary(Of String, String)
                mt.Add("FROM", elemento("FROM").ToString)
                mt.Add("TO", elemento("TO").ToString)
                abbinamenti.Add(mt)
            Next
        End If

        Dim finestra As New FAbbinamenti
        finestra.NomeTabellaPadre = riga("tabellaaggiuntiva")
        finestra.Abbinamenti = abbinamenti
        finestra.NomeTabellaFiglio = NomeTabella
        finestra.Text = "Abbinamenti da " & NomeTabella & " a " & riga("tabellaaggiuntiva")
        finestra.ShowDialog()

        If finestra.AbbinamentoCorretto Then
            Dim nuovi As List(Of Object) = New List(Of Object)
            ' The dialog's grid rows are rebuilt into the list: the valori column becomes FROM and
            ' nomecampo becomes TO, matching the keys parsed above.
            Dim tabella As DataTable = finestra.CTabella1.Griglia.DataSource
            For Each r As DataRow In tabella.Rows
                ' Field values of a deleted DataRow cannot be read, and rows removed in the dialog
                ' must not be saved, so those rows are skipped.
                If r.RowState <> DataRowState.Deleted Then
                    Dim abb As Dictionary(Of String, String) = New Dictionary(Of String, String)
                    abb.Add("FROM", r("valori"))
                    abb.Add("TO", r("nomecampo"))
                    nuovi.Add(abb)
                End If
            Next
            ' The whole list replaces the previous JSON, so pairs removed in the dialog are
            ' dropped.
            riga("abbinamenti") = JsonConvert.SerializeObject(nuovi)
        End If

    End Sub

    ''' <summary>
    ''' The script is stored encrypted. It is decrypted for the editor and encrypted again only if
    ''' the saved text differs from what was loaded. Closing the editor without changes therefore
    ''' leaves the stored value untouched.
    ''' </summary>
    Private Sub PremoScriptCarrello(sender As Object, e As EventArgs)
        Dim riga As DataRow = CTabella1.VistaGriglia.GetDataRow(CTabella1.VistaGriglia.FocusedRowHandle)
        If IsNothing(riga) Then
            FM.VisualizzaErrore(NT.TR("SELECTGESTTOMOD"))
            Return
        End If

        Dim ed As New FEditorScriptLUA
        Dim script As String = NT.DECRIPTA(riga("scriptcarrello"), "")
        ed.ScriptPartenza = script
        ' One editor button is disabled, greyed out and hidden, and another is relabelled as an
        ' update button, to fit this single-script use.
        ed.SimpleButton3.Enabled = False
        ed.SimpleButton3.Appearance.BackColor = Color.Gray
        ed.SimpleButton3.Visible = False
        ed.SimpleButton2.Text = NT.TR("UPDATE")

        ed.Label1.Text = NT.TR("SCRIPT") & " - " & NT.TR("CART")
        ' The carttable object is registered with the editor, and the objects of a generated
        ' AzioneScheda script are loaded into it before it is shown.
        ed.AggiungiOggetto("carttable")

        Dim script1 As CLUA.CScriptLUA = LUA.GeneraScript("xxx", "", CPocketSell.TipoScript.AzioneScheda, Errore)

        ed.CaricaOggetti(script1)

        ed.ShowDialog()

        If ed.ScriptSalvato <> script Then
            riga("scriptcarrello") = NT.CRIPTA(ed.ScriptSalvato, "")
        End If
    End Sub

    ''' <summary>
    ''' Same flow as PremoAbbinamenti, but it reads and writes abbinamentivarianti and uses
    ''' NomeTabellaVariante as the child table.
    ''' </summary>
    Private Sub PremoAbbinamentiVarianti(sender As Object, e As EventArgs)
        Dim riga As DataRow = CTabella1.VistaGriglia.GetDataRow(CTabella1.VistaGriglia.FocusedRowHandle)

        If IsNothing(riga) Then
            FM.VisualizzaErrore(NT.TR("SELECTGESTTOMOD"))
            Return
        End If

        If riga("tabellaaggiuntiva") = "" Then
            FM.VisualizzaErrore(NT.TR("SELTABLEAGG"))
            Return
        End If

        Dim temporanei As List(Of Object) = JsonConvert.DeserializeObject(Of List(Of Object))(riga("abbinamentivarianti"))
        Dim abbinamenti As List(Of Object) = New List(Of Object)

        If Not IsNothing(temporanei) Then
            For Each elemento As JObject In temporanei
                Dim mt As Dictionary(Of String, String) = New Dictionary(Of String, String)
                mt.Add("FROM", elemento("FROM").ToString)
                mt.Add("TO", elemento("TO").ToString)
                abbinamenti.Add(mt)
            Next
        End If

        Dim finestra As New FAbbinamenti
        finestra.NomeTabellaPadre = riga("tabellaaggiuntiva")
        finestra.Abbinamenti = abbinamenti
        finestra.NomeTabellaFiglio = NomeTabellaVariante
        finestra.Text = "Abbinamenti da " & NomeTabellaVariante & " a " & riga("tabellaaggiuntiva")
        finestra.ShowDialog()

        If finestra.AbbinamentoCorretto Then
            Dim nuovi As List(Of Object) = New List(Of Object)
            Dim tabella As DataTable = finestra.CTabella1.Griglia.DataSource
            For Each r As DataRow In tabella.Rows
                If r.RowState <> DataRowState.Deleted Then
                    Dim abb As Dictionary(Of String, String) = New Dictionary(Of String, String)
                    abb.Add("FROM", r("valori"))
                    abb.Add("TO", r("nomecampo"))
                    nuovi.Add(abb)
                End If
            Next
            riga("abbinamentivarianti") = JsonConvert.SerializeObject(nuovi)
        End If

    End Sub

    ''' <summary>
    ''' Unlike the hyperlink handlers, this returns silently when no row is focused. It offers the
    ''' text fields of the additional table and stores the chosen name in brackets, so Codice
    ''' becomes [Codice].
    ''' </summary>
    Private Sub BottoneGGUID(sender As Object, e As ButtonPressedEventArgs)
        Dim riga As DataRow = CTabella1.VistaGriglia.GetDataRow(CTabella1.VistaGriglia.FocusedRowHandle)

        If IsNothing(riga) Then
            Return
        End If

        If riga("tabellaaggiuntiva") = "" Then
            FM.VisualizzaErrore(NT.TR("SELTABLEAGG"))
            Return
        End If

        Dim risultato As String = NT.SceltaCampo(riga("tabellaaggiuntiva"), NT.Sistema.ElencoCampiTesto(riga("tabellaaggiuntiva")))
        ' An empty result, as when the picker is dismissed, keeps the previous value.
        If risultato <> "" Then
            riga("campogguid") = "[" & risultato & "]"
        End If


        ' Redraws the focused row so the new value appears at once.
        CTabella1.VistaGriglia.RefreshRow(CTabella1.VistaGriglia.FocusedRowHandle)
    End Sub

    ''' <summary>
    ''' Same as BottoneGGUID, but it offers the numeric fields of the additional table and fills
    ''' campoqta.
    ''' </summary>
    Private Sub BottoneQta(sender As Object, e As ButtonPressedEventArgs)
        Dim riga As DataRow = CTabella1.VistaGriglia.GetDataRow(CTabella1.VistaGriglia.FocusedRowHandle)
        If IsNothing(riga) Then
            Return
        End If

        If riga("tabellaaggiuntiva") = "" Then
            FM.VisualizzaErrore(NT.TR("SELTABLEAGG"))
            Return
        End If

        Dim risultato As String = NT.SceltaCampo(riga("tabellaaggiuntiva"), NT.Sistema.ElencoCampiNumerici(riga("tabellaaggiuntiva")))
        If risultato <> "" Then
            riga("campoqta") = "[" & risultato & "]"
        End If


        CTabella1.VistaGriglia.RefreshRow(CTabella1.VistaGriglia.FocusedRowHandle)
    End Sub


    ''' <summary>
    ''' Fills every column of a new row. The JSON columns start as [], which parses to an empty list
    ''' instead of a null cell, and the label columns get their hyperlink text.
    ''' </summary>
    Private Sub CTabella1_RigaAggiunta(Tabella As CTabella, Riga As DataRow) Handles CTabella1.RigaAggiunta
        ' The begin and end data update calls wrap the ten assignments, so the grid refreshes once
        ' rather than after each one.
        CTabella1.VistaGriglia.BeginDataUpdate()

        Riga("tabellaprincipale") = ""

        Riga("tabellaaggiuntiva") = ""

        Riga("campogguid") = ""

        Riga("campoqta") = ""

        Riga("tabbinamenti") = NT.TR("IMPOST")

        Riga("abbinamenti") = "[]"

        Riga("tabbinamentivarianti") = NT.TR("IMPOST")

        Riga("abbinamentivarianti") = "[]"

        Riga("tscriptcarrello") = NT.TR("IMPOST")

        Riga("scriptcarrello") = ""

        CTabella1.VistaGriglia.EndDataUpdate()
    End Sub

    ''' <summary>
    ''' This is the only place that clears ChiusoConX before closing.
    ''' </summary>
    Private Sub SimpleButton4_Click(sender As Object, e As EventArgs) Handles SimpleButton4.Click
        ChiusoConX = False
        Close()
    End Sub


End Class
