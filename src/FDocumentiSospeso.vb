' Edits a list of rules, one grid row each, that link a parent table to a collection subtable, a
' table rows are recovered from, quantity and grouping fields, an SQL filter, an archive, and two
' JSON lists of field pairings. Setting NomeTabellaPadre builds the table schema and grid columns.
' DocumentiInSospeso then appends one row per incoming object to the table already bound to
' CTabella1, so it must be set second. Ellipsis cells call the Bottone handlers, which open a
' picker and write the choice into the focused row. Hyperlink cells open pairing dialogs whose
' result is written back as JSON, and the OK button commits the open edit and raises
' StatiDocumentiInSospeso before closing.
Imports Newtonsoft.Json

Friend Class FDocumentiSospeso

    ''' <summary>
    ''' Only the OK button handler sets this to True, so closing the form any other way leaves it
    ''' False.
    ''' </summary>
    Public StatiDocumentiInSospeso As [Boolean] = False

    Public Sub New()

        InitializeComponent()

        ' Skin and background colours come from shared settings, so the form, its two layout
        ' panels and the grid all use the same background.
        Me.LookAndFeel.SkinName = SkinFinestra
        Me.BackColor = NT.ColoreSfondo
        Me.TableLayoutPanel1.BackColor = NT.ColoreSfondo
        Me.TableLayoutPanel3.BackColor = NT.ColoreSfondo
        CTabella1.Sfondo = NT.ColoreSfondo

        ' Settings and help buttons are shown and the table button is hidden; pressing help raises
        ' PremutoGuida, handled at the end of the class.
        CTabella1.VisualizzaBottoniSettaggi = True
        CTabella1.VisualizzaBottoneTabella = False
        CTabella1.VisualizzaBottoneGuida = True

        Me.Text = NT.TR("PARAMDOCSUSP")
        Me.SimpleButton4.Text = NT.TR("OK")

    End Sub

    ''' <summary>
    ''' Write-only: each element of Lista is read by short keys, and every key is copied into one
    ''' column of a new row. Rows are added to the table CTabella1 currently holds, so the columns
    ''' named here must already exist. They exist once NomeTabellaPadre has been set. When Lista is
    ''' Nothing, the table is assigned back with no rows added.
    ''' </summary>
    Public WriteOnly Property DocumentiInSospeso() As List(Of Object)
        Set(ByVal Lista As List(Of Object))

            ' Rows are added to this same table object, which is assigned back to CTabella1 after
            ' the loop so the grid shows the new rows.
            Dim tab As DataTable = CTabella1.TabellaDati
            If Not IsNothing(Lista) Then
                Dim cont As Integer = 0
                For Each s As Object In Lista

                    Dim Riga As DataRow = tab.NewRow
                    ' Each row gets a fresh GUID, and ind is its zero-based position in Lista: the
                    ' third element gets 2. The pairing dialog numbers its rows from 1 instead.
                    Riga("gguid") = Guid.NewGuid.ToString
                    Riga("ind") = cont
                    Riga("NN") = False
                    Riga("CC") = 0
                    ' ToString is called on whatever each key returns, so every key read here must
                    ' be present with a value on each element, or the call fails on Nothing.
                    Riga("campocollegamento") = s("CPCOL").ToString
                    Riga("sottotabellaraccolta") = s("TAAR").ToString
                    Riga("campoqtasottotabellaraccolta") = s("TQTAR").ToString
                    Riga("tabellacampocollegamento") = s("TACONF").ToString
                    Riga("campocollegamentoarrivo") = s("CPCONF").ToString
                    Riga("tabellarecuperorighe") = s("TARE").ToString
                    Riga("campoqtarecupero") = s("TQTRE").ToString
                    Riga("filtrosql") = s("SQL").ToString
                    Riga("campoaccorpamento") = s("CDESC").ToString
                    ' The pairing lists are stored as JSON text because the column is a string.
                    ' PremoAbbinamenti and PremoCampiSomma later deserialize this same text.
                    Riga("abbinamenti") = JsonConvert.SerializeObject(s("ABBI"))
                    ' The label columns hold the translated text that the hyperlink cells display;
                    ' the JSON itself has no visible grid column.
                    Riga("tabbinamenti") = NT.TR("IMPOST")
                    Riga("abbinamentiaccorpamento") = JsonConvert.SerializeObject(s("ABBIA"))
                    Riga("tabbinamentiaccorpamento") = NT.TR("IMPOST")
                    Riga("tabellaarchivi") = s("TARC").ToString
                    Riga("archivio") = s("ARC").ToString

                    tab.Rows.Add(Riga)
                    cont = cont + 1
                Next
            End If
            CTabella1.TabellaDati = tab
        End Set
    End Property

    ''' <summary>
    ''' Backing field for NomeTabellaPadre; it names the table whose fields fill the first column's
    ''' picker and whose name appears in that column's caption.
    ''' </summary>
    Private _NomeTabellaPadre As String = ""
    ''' <summary>
    ''' Besides storing the name, the setter builds the whole grid. Each data column is paired with
    ''' a grid column, either from DB.AggiungiColonnaGriglia or built here with an ellipsis or
    ''' hyperlink editor.
    ''' </summary>
    Public Property NomeTabellaPadre() As String
        Get
            Return _NomeTabellaPadre
        End Get
        Set(ByVal value As String)
            _NomeTabellaPadre = value

            ' A new, empty table collects the columns and is handed to CTabella1 only at the end,
            ' after every grid column has been added.
            Dim Tabella As New DataTable
            DB.CreaCTabellaDB(NT.Sistema, _NomeTabellaPadre)
            ' Column widths are fixed, so the grid scrolls sideways. A 60-pixel header leaves room
            ' for wrapped captions, and filtering, sorting and column moving are off, so columns
            ' stay in the order built below.
            CTabella1.VistaGriglia.OptionsView.ColumnAutoWidth = False
            CTabella1.VistaGriglia.ColumnPanelRowHeight = 60
            CTabella1.VistaGriglia.OptionsCustomization.AllowFilter = False
            CTabella1.VistaGriglia.OptionsCustomization.AllowSort = False
            CTabella1.VistaGriglia.OptionsCustomization.AllowColumnMoving = False

            Dim Colonna As New DataColumn
            Colonna.ColumnName = "campocollegamento"
            Colonna.DataType = Type.GetType("System.String")
            Tabella.Columns.Add(Colonna)

            ' The helper returns Nothing on failure and leaves the reason in Errore. Each such
            ' check shows the message and returns, so later columns are not built and the new
            ' table is never bound.
            Dim Col As DevExpress.XtraGrid.Columns.GridColumn = DB.AggiungiColonnaGriglia(NT.Sistema, CTabella1.VistaGriglia, CTabella1, New CDati.CCampo("campocollegamento", _NomeTabellaPadre, CDati.TipoCampo.ElencoCampiTotali), True, Errore, True)
            If IsNothing(Col) Then
                FM.VisualizzaErrore(Errore.MessaggioErrore)
                Return
            End If
            Col.OptionsColumn.FixedWidth = True
            Col.Width = 170
            ' Cell colours group related columns: mint for the parent link and collection
            ' subtable, rose for the configuration link, yellow for row recovery, lavender for
            ' grouping, and blue for the archive.
            Col.AppearanceCell.BackColor = Color.MintCream
            Col.AppearanceHeader.Options.UseTextOptions = True
            Col.AppearanceHeader.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Center
            Col.AppearanceHeader.TextOptions.WordWrap = DevExpress.Utils.WordWrap.Wrap
            Col.Caption = NT.TR("CONNECTIONFIELDTOUSE") + " " + _NomeTabellaPadre

            Colonna = New DataColumn
            Colonna.ColumnName = "sottotabellaraccolta"
            Colonna.DataType = Type.GetType("System.String")
            Tabella.Columns.Add(Colonna)

            Col = DB.AggiungiColonnaGriglia(NT.Sistema, CTabella1.VistaGriglia, CTabella1, New CDati.CCampo("sottotabellaraccolta", _NomeTabellaPadre, CDati.TipoCampo.ElencoTabelle), True, Errore, True)
            If IsNothing(Col) Then
                FM.VisualizzaErrore(Errore.MessaggioErrore)
                Return
            End If
            Col.OptionsColumn.FixedWidth = True
            Col.Width = 170
            Col.AppearanceCell.BackColor = Color.MintCream
            Col.AppearanceHeader.Options.UseTextOptions = True
            Col.AppearanceHeader.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Center
            Col.AppearanceHeader.TextOptions.WordWrap = DevExpress.Utils.WordWrap.Wrap
            Col.Caption = NT.TR("ADDITIONTABLERACROW")

            Colonna = New DataColumn
            Colonna.ColumnName = "campoqtasottotabellaraccolta"
            Colonna.DataType = Type.GetType("System.String")
            Tabella.Columns.Add(Colonna)

            ' Built by hand rather than through the helper, because its value comes only from the
            ' Bottone2 picker and not from a list editor.
            Col = New DevExpress.XtraGrid.Columns.GridColumn
            Col.AppearanceHeader.Options.UseTextOptions = True
            Col.AppearanceHeader.TextOptions.WordWrap = DevExpress.Utils.WordWrap.Wrap
            Col.AppearanceCell.Options.UseBackColor = True
            Col.AppearanceCell.BackColor = Color.MintCream
            Col.Width = 150
            Col.FieldName = "campoqtasottotabellaraccolta"
            Col.Caption = NT.TR("FIELDQTATABRAC")
            ' Using the current column count as VisibleIndex places the column after those already
            ' added; with three columns present, it gets index 3 and shows fourth.
            Col.VisibleIndex = CTabella1.VistaGriglia.Columns.Count

            ' The ellipsis button with a hidden text editor means the cell cannot be typed into;
            ' clicking the button is the only way to change it.
            Dim ColEdit As New DevExpress.XtraEditors.Repository.RepositoryItemButtonEdit
            ColEdit.Buttons(0).Kind = DevExpress.XtraEditors.Controls.ButtonPredefines.Ellipsis
            ColEdit.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.HideTextEditor
            ' The repository item is registered with the grid control before it is assigned to the
            ' column and wired to its click handler.
            CTabella1.Griglia.RepositoryItems.Add(ColEdit)
            Col.ColumnEdit = ColEdit
            AddHandler ColEdit.ButtonClick, AddressOf Bottone2
            CTabella1.VistaGriglia.Columns.Add(Col)



            Colonna = New DataColumn
            Colonna.ColumnName = "tabellacampocollegamento"
            Colonna.DataType = Type.GetType("System.String")
            Tabella.Columns.Add(Colonna)

            ' The table picked here is the one Bottone1 requires before it offers that table's
            ' fields for the next column.
            Col = DB.AggiungiColonnaGriglia(NT.Sistema, CTabella1.VistaGriglia, CTabella1, New CDati.CCampo("tabellacampocollegamento", _NomeTabellaPadre, CDati.TipoCampo.ElencoTabelle), True, Errore, True)
            If IsNothing(Col) Then
                FM.VisualizzaErrore(Errore.MessaggioErrore)
                Return
            End If
            Col.OptionsColumn.FixedWidth = True
            Col.Width = 170
            Col.AppearanceCell.BackColor = Color.MistyRose
            Col.AppearanceHeader.Options.UseTextOptions = True
            Col.AppearanceHeader.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Center
            Col.AppearanceHeader.TextOptions.WordWrap = DevExpress.Utils.WordWrap.Wrap
            Col.Caption = NT.TR("TABCONFFIELDCOL")


            Colonna = New DataColumn
            Colonna.ColumnName = "campocollegamentoarrivo"
            Colonna.DataType = Type.GetType("System.String")
            Tabella.Columns.Add(Colonna)

            ' Receives a field of tabellacampocollegamento through Bottone1; it stays empty until
            ' that table is chosen.
            Col = New DevExpress.XtraGrid.Columns.GridColumn
            Col.AppearanceHeader.Options.UseTextOptions = True
            Col.AppearanceHeader.TextOptions.WordWrap = DevExpress.Utils.WordWrap.Wrap
            Col.AppearanceCell.Options.UseBackColor = True
            Col.AppearanceCell.BackColor = Color.MistyRose
            Col.Width = 150
            Col.FieldName = "campocollegamentoarrivo"
            Col.Caption = NT.TR("FIELDCOLTAB")
            Col.VisibleIndex = CTabella1.VistaGriglia.Columns.Count

            ColEdit = New DevExpress.XtraEditors.Repository.RepositoryItemButtonEdit
            ColEdit.Buttons(0).Kind = DevExpress.XtraEditors.Controls.ButtonPredefines.Ellipsis
            ColEdit.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.HideTextEditor
            CTabella1.Griglia.RepositoryItems.Add(ColEdit)
            Col.ColumnEdit = ColEdit
            AddHandler ColEdit.ButtonClick, AddressOf Bottone1
            CTabella1.VistaGriglia.Columns.Add(Col)




            Colonna = New DataColumn
            Colonna.ColumnName = "tabellarecuperorighe"
            Colonna.DataType = Type.GetType("System.String")
            Tabella.Columns.Add(Colonna)

            ' The recovery table chosen here is required by Bottone3, PremoCampiSomma and
            ' PremoAbbinamenti before they open.
            Col = DB.AggiungiColonnaGriglia(NT.Sistema, CTabella1.VistaGriglia, CTabella1, New CDati.CCampo("tabellarecuperorighe", _NomeTabellaPadre, CDati.TipoCampo.ElencoTabelle), True, Errore, True)
            If IsNothing(Col) Then
                FM.VisualizzaErrore(Errore.MessaggioErrore)
                Return
            End If
            Col.OptionsColumn.FixedWidth = True
            Col.Width = 170
            Col.AppearanceCell.BackColor = Color.LightYellow
            Col.AppearanceHeader.Options.UseTextOptions = True
            Col.AppearanceHeader.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Center
            Col.AppearanceHeader.TextOptions.WordWrap = DevExpress.Utils.WordWrap.Wrap
            Col.Caption = NT.TR("TABWHERERECROW")

            Colonna = New DataColumn
            Colonna.ColumnName = "filtrosql"
            Colonna.DataType = Type.GetType("System.String")
            Tabella.Columns.Add(Colonna)

            ' Created with a plain text field type, so the filter is entered as free text rather
            ' than chosen from a list.
            Col = DB.AggiungiColonnaGriglia(NT.Sistema, CTabella1.VistaGriglia, CTabella1, New CDati.CCampo("filtrosql", _NomeTabellaPadre, CDati.TipoCampo.Testo), True, Errore, True)
            If IsNothing(Col) Then
                FM.VisualizzaErrore(Errore.MessaggioErrore)
                Return
            End If
            Col.OptionsColumn.FixedWidth = True
            Col.Width = 170
            Col.AppearanceCell.BackColor = Color.LightYellow
            Col.AppearanceHeader.Options.UseTextOptions = True
            Col.AppearanceHeader.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Center
            Col.AppearanceHeader.TextOptions.WordWrap = DevExpress.Utils.WordWrap.Wrap
            Col.Caption = NT.TR("")
            Colonna = New DataColumn
            Colonna.ColumnName = "campoqtarecupero"
            Colonna.DataType = Type.GetType("System.String")
            Tabella.Columns.Add(Colonna)

            ' Receives a numeric field of the recovery table through Bottone3.
            Col = New DevExpress.XtraGrid.Columns.GridColumn
            Col.AppearanceHeader.Options.UseTextOptions = True
            Col.AppearanceHeader.TextOptions.WordWrap = DevExpress.Utils.WordWrap.Wrap
            Col.AppearanceCell.Options.UseBackColor = True
            Col.AppearanceCell.BackColor = Color.LightYellow
            Col.Width = 150
            Col.FieldName = "campoqtarecupero"
            Col.Caption = NT.TR("FIELDGESTABREC")
            Col.VisibleIndex = CTabella1.VistaGriglia.Columns.Count

            ColEdit = New DevExpress.XtraEditors.Repository.RepositoryItemButtonEdit
            ColEdit.Buttons(0).Kind = DevExpress.XtraEditors.Controls.ButtonPredefines.Ellipsis
            ColEdit.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.HideTextEditor
            CTabella1.Griglia.RepositoryItems.Add(ColEdit)
            Col.ColumnEdit = ColEdit
            AddHandler ColEdit.ButtonClick, AddressOf Bottone3
            CTabella1.VistaGriglia.Columns.Add(Col)


            Colonna = New DataColumn
            Colonna.ColumnName = "campoaccorpamento"
            Colonna.DataType = Type.GetType("System.String")
            Tabella.Columns.Add(Colonna)

            ' Receives a text field of the collection subtable through Bottone4.
            Col = New DevExpress.XtraGrid.Columns.GridColumn
            Col.AppearanceHeader.Options.UseTextOptions = True
            Col.AppearanceHeader.TextOptions.WordWrap = DevExpress.Utils.WordWrap.Wrap
            Col.AppearanceCell.Options.UseBackColor = True
            Col.AppearanceCell.BackColor = Color.LavenderBlush
            Col.Width = 150
            Col.FieldName = "campoaccorpamento"
            Col.Caption = NT.TR("FIELDTABRECDESC")
            Col.VisibleIndex = CTabella1.VistaGriglia.Columns.Count

            ColEdit = New DevExpress.XtraEditors.Repository.RepositoryItemButtonEdit
            ColEdit.Buttons(0).Kind = DevExpress.XtraEditors.Controls.ButtonPredefines.Ellipsis
            ColEdit.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.HideTextEditor
            CTabella1.Griglia.RepositoryItems.Add(ColEdit)
            Col.ColumnEdit = ColEdit
            AddHandler ColEdit.ButtonClick, AddressOf Bottone4
            CTabella1.VistaGriglia.Columns.Add(Col)

            ' Holds the JSON for the grouping pairings; it gets no grid column, and only the label
            ' column below is shown.
            Colonna = New DataColumn
            Colonna.ColumnName = "abbinamentiaccorpamento"
            Colonna.DataType = Type.GetType("System.String")
            Tabella.Columns.Add(Colonna)

            Colonna = New DataColumn
            Colonna.ColumnName = "tabbinamentiaccorpamento"
            Colonna.DataType = Type.GetType("System.String")
            Tabella.Columns.Add(Colonna)

            ' Hyperlink cell showing the label; clicking it opens PremoCampiSomma for the focused
            ' row.
            Col = New DevExpress.XtraGrid.Columns.GridColumn
            Col.FieldName = "tabbinamentiaccorpamento"
            Col.Caption = NT.TR("MATHACCORROW")
            Col.AppearanceHeader.Options.UseTextOptions = True
            Col.AppearanceHeader.TextOptions.WordWrap = DevExpress.Utils.WordWrap.Wrap
            Col.AppearanceCell.Options.UseBackColor = True
            Col.AppearanceCell.BackColor = Color.LavenderBlush
            Col.Width = 160

            Col.VisibleIndex = CTabella1.VistaGriglia.Columns.Count
            Dim Col2 As New DevExpress.XtraEditors.Repository.RepositoryItemHyperLinkEdit
            Col2.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.HideTextEditor
            AddHandler Col2.Click, AddressOf PremoCampiSomma
            Col.ColumnEdit = Col2
            CTabella1.VistaGriglia.Columns.Add(Col)

            ' Same split as the grouping pairings: tabbinamenti is the visible label and
            ' abbinamenti holds the JSON edited by PremoAbbinamenti.
            Colonna = New DataColumn
            Colonna.ColumnName = "tabbinamenti"
            Colonna.DataType = Type.GetType("System.String")
            Tabella.Columns.Add(Colonna)

            Colonna = New DataColumn
            Colonna.ColumnName = "abbinamenti"
            Colonna.DataType = Type.GetType("System.String")
            Tabella.Columns.Add(Colonna)

            Col = New DevExpress.XtraGrid.Columns.GridColumn
            Col.FieldName = "tabbinamenti"
            Col.Caption = NT.TR("MATCH")
            Col.Width = 150

            Col.VisibleIndex = CTabella1.VistaGriglia.Columns.Count
            Col2 = New DevExpress.XtraEditors.Repository.RepositoryItemHyperLinkEdit
            Col2.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.HideTextEditor
            AddHandler Col2.Click, AddressOf PremoAbbinamenti
            Col.ColumnEdit = Col2
            CTabella1.VistaGriglia.Columns.Add(Col)




            Colonna = New DataColumn
            Colonna.ColumnName = "tabellaarchivi"
            Colonna.DataType = Type.GetType("System.String")
            Tabella.Columns.Add(Colonna)

            ' The table picked here is the one passed to the archive chooser in Bottone5.
            Col = DB.AggiungiColonnaGriglia(NT.Sistema, CTabella1.VistaGriglia, CTabella1, New CDati.CCampo("tabellaarchivi", _NomeTabellaPadre, CDati.TipoCampo.ElencoTabelle), True, Errore, True)
            If IsNothing(Col) Then
                FM.VisualizzaErrore(Errore.MessaggioErrore)
                Return
            End If
            Col.OptionsColumn.FixedWidth = True
            Col.Width = 170
            Col.AppearanceCell.BackColor = Color.AliceBlue
            Col.AppearanceHeader.Options.UseTextOptions = True
            Col.AppearanceHeader.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Center
            Col.AppearanceHeader.TextOptions.WordWrap = DevExpress.Utils.WordWrap.Wrap
            Col.Caption = NT.TR("TABSELECTARCCONF")
            Colonna = New DataColumn
            Colonna.ColumnName = "archivio"
            Colonna.DataType = Type.GetType("System.String")
            Tabella.Columns.Add(Colonna)

            ' Receives an archive chosen through Bottone5; unlike the field columns, the value is
            ' stored without square brackets.
            Col = New DevExpress.XtraGrid.Columns.GridColumn
            Col.AppearanceHeader.Options.UseTextOptions = True
            Col.AppearanceHeader.TextOptions.WordWrap = DevExpress.Utils.WordWrap.Wrap
            Col.AppearanceCell.Options.UseBackColor = True
            Col.AppearanceCell.BackColor = Color.AliceBlue
            Col.Width = 150
            Col.FieldName = "archivio"
            Col.Caption = NT.TR("ARCFORCONFDOC")
            Col.VisibleIndex = CTabella1.VistaGriglia.Columns.Count

            ColEdit = New DevExpress.XtraEditors.Repository.RepositoryItemButtonEdit
            ColEdit.Buttons(0).Kind = DevExpress.XtraEditors.Controls.ButtonPredefines.Ellipsis
            ColEdit.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.HideTextEditor
            CTabella1.Griglia.RepositoryItems.Add(ColEdit)
            Col.ColumnEdit = ColEdit
            AddHandler ColEdit.ButtonClick, AddressOf Bottone5
            CTabella1.VistaGriglia.Columns.Add(Col)


            ' Binding the finished table replaces whatever table CTabella1 held before.
            CTabella1.TabellaDati = Tabella

        End Set
    End Property

    ''' <summary>
    ''' New rows get the label text and "[]" for both pairing lists, so the pairing dialogs
    ''' deserialize an empty list instead of reading an empty cell. Begin/EndDataUpdate group the
    ''' four writes into a single grid update.
    ''' </summary>
    Private Sub CTabella1_RigaAggiunta(Tabella As CTabella, Riga As DataRow) Handles CTabella1.RigaAggiunta
        CTabella1.VistaGriglia.BeginDataUpdate()
        Riga("tabbinamenti") = NT.TR("IMPOST")
        Riga("abbinamenti") = "[]"
        ' Both hyperlink cells show the same translated label, copied from the value just set.
        Riga("tabbinamentiaccorpamento") = Riga("tabbinamenti")
        Riga("abbinamentiaccorpamento") = "[]"
        CTabella1.VistaGriglia.EndDataUpdate()
    End Sub


    ''' <summary>
    ''' Edits the grouping pairings of the focused row, from fields of the recovery table to fields
    ''' of the collection subtable, each with a sum and an equality flag. Saved pairs are loaded
    ''' into FAbbinamentiDS, and only a confirmed dialog writes the list back as JSON. With no
    ''' focused row the method does nothing.
    ''' </summary>
    Private Sub PremoCampiSomma(sender As Object, e As EventArgs)
        Dim RigaRif As DataRow = CTabella1.VistaGriglia.GetDataRow(CTabella1.VistaGriglia.FocusedRowHandle)
        If Not IsNothing(RigaRif) Then
            ' Both tables must be chosen, because their field lists fill the two picker columns of
            ' the dialog.
            If RigaRif("tabellarecuperorighe") = "" Then
                FM.VisualizzaErrore(NT.TR("SELECTTABLEROWREC!"))
                Return
            End If
            If RigaRif("sottotabellaraccolta") = "" Then
                FM.VisualizzaErrore(NT.TR("SELECTTABLEROWRAC!"))
                Return
            End If

            ' The dialog's data table has four columns: two field names and two integer flags,
            ' shown below as check columns.
            Dim TabCampi As New DataTable

            Dim Colonna As New DataColumn
            Colonna.ColumnName = "campoda"
            Colonna.DataType = Type.GetType("System.String")
            TabCampi.Columns.Add(Colonna)

            Colonna = New DataColumn
            Colonna.ColumnName = "campoa"
            Colonna.DataType = Type.GetType("System.String")
            TabCampi.Columns.Add(Colonna)

            Colonna = New DataColumn
            Colonna.ColumnName = "somma"
            Colonna.DataType = Type.GetType("System.Int32")
            TabCampi.Columns.Add(Colonna)

            Colonna = New DataColumn
            Colonna.ColumnName = "uguali"
            Colonna.DataType = Type.GetType("System.Int32")
            TabCampi.Columns.Add(Colonna)

            Dim Abb As New FAbbinamentiDS
            Abb.Text = NT.TR("FIELDMATCHACCORROW")
            ' The from-column lists the fields of the recovery table, and the caption appends that
            ' table's name.
            Dim ColGriglia As DevExpress.XtraGrid.Columns.GridColumn = DB.AggiungiColonnaGriglia(NT.Sistema, Abb.CTabella1.VistaGriglia, CTabella1, New CDati.CCampo("campoda", RigaRif("tabellarecuperorighe"), CDati.TipoCampo.ElencoCampi), True, Errore, False)
            If IsNothing(ColGriglia) Then
                FM.VisualizzaErrore(Errore.MessaggioErrore)
                Return
            End If
            ColGriglia.OptionsColumn.AllowMove = False
            ColGriglia.OptionsColumn.AllowSort = DevExpress.Utils.DefaultBoolean.False
            ColGriglia.AppearanceHeader.Options.UseTextOptions = True
            ColGriglia.AppearanceHeader.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Center
            ColGriglia.AppearanceHeader.TextOptions.WordWrap = DevExpress.Utils.WordWrap.Wrap
            ColGriglia.Caption = NT.TR("FIELDFROM") + " " & RigaRif("tabellarecuperorighe")

            ' The to-column lists the fields of the collection subtable.
            ColGriglia = DB.AggiungiColonnaGriglia(NT.Sistema, Abb.CTabella1.VistaGriglia, CTabella1, New CDati.CCampo("campoa", RigaRif("sottotabellaraccolta"), CDati.TipoCampo.ElencoCampi), True, Errore, False)
            If IsNothing(ColGriglia) Then
                FM.VisualizzaErrore(Errore.MessaggioErrore)
                Return
            End If
            ColGriglia.OptionsColumn.AllowMove = False
            ColGriglia.OptionsColumn.AllowSort = DevExpress.Utils.DefaultBoolean.False
            ColGriglia.AppearanceHeader.Options.UseTextOptions = True
            ColGriglia.AppearanceHeader.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Center
            ColGriglia.AppearanceHeader.TextOptions.WordWrap = DevExpress.Utils.WordWrap.Wrap
            ColGriglia.Caption = NT.TR("FIELDTO") + " " & RigaRif("sottotabellaraccolta")

            ColGriglia = DB.AggiungiColonnaGriglia(NT.Sistema, Abb.CTabella1.VistaGriglia, Abb.CTabella1, New CDati.CCampo(CDati.TipoCampo.Check, "somma", NT.TR("SUM"), 70, NT.ColoreTestoColonna, NT.ColoreSfondoColonna), True, Errore, False)
            ColGriglia.OptionsColumn.FixedWidth = True
            ColGriglia.OptionsColumn.AllowMove = False
            ColGriglia.OptionsColumn.AllowSort = DevExpress.Utils.DefaultBoolean.False
            ColGriglia = DB.AggiungiColonnaGriglia(NT.Sistema, Abb.CTabella1.VistaGriglia, Abb.CTabella1, New CDati.CCampo(CDati.TipoCampo.Check, "uguali", NT.TR("NODIFFERENT"), 70, NT.ColoreTestoColonna, NT.ColoreSfondoColonna), True, Errore, False)
            ColGriglia.OptionsColumn.FixedWidth = True
            ColGriglia.OptionsColumn.AllowMove = False
            ColGriglia.OptionsColumn.AllowSort = DevExpress.Utils.DefaultBoolean.False

            ' The table is bound before the saved pairs are loaded, and the rows below are added
            ' to this same object.
            Abb.CTabella1.TabellaDati = TabCampi


            ' The stored JSON is read back as a list. For "[]" the list is empty and the dialog
            ' opens with no rows; each element is read as a JObject with keys FROM, TO, s and u.
            Dim Abbinamenti As List(Of Object) = JsonConvert.DeserializeObject(Of List(Of Object))(RigaRif("abbinamentiaccorpamento"))

            ' Dialog rows are numbered from 1: the first saved pair gets ind 1.
            Dim cont As Integer = 1
            If Not IsNothing(Abbinamenti) Then
                For Each r As Newtonsoft.Json.Linq.JObject In Abbinamenti

                    Dim Riga As DataRow = TabCampi.NewRow
                    Riga("gguid") = Guid.NewGuid.ToString
                    Riga("campoda") = r("FROM").ToString
                    Riga("campoa") = r("TO").ToString
                    Riga("somma") = r("s")
                    Riga("uguali") = r("u")
                    Riga("ind") = cont
                    cont = cont + 1
                    TabCampi.Rows.Add(Riga)
                Next
            End If

            Abb.ShowDialog()
            ' The pairs are written back only when the dialog reports a correct pairing; otherwise
            ' the row keeps its previous JSON.
            If Abb.AbbinamentoCorretto Then

                Dim Lista As New List(Of Object)
                Dim Tabella As DataTable = Abb.CTabella1.Griglia.DataSource
                For Each r As DataRow In Tabella.Rows
                    ' Deleted rows are skipped because reading fields of a deleted DataRow throws.
                    If r.RowState <> DataRowState.Deleted Then
                        ' The dictionary holds strings, so the integer flags are converted to
                        ' text: somma 1 and uguali 0 are saved as "s":"1" and "u":"0".
                        Dim Abbinamento As New Dictionary(Of String, String)
                        Abbinamento.Add("FROM", r("campoda"))
                        Abbinamento.Add("TO", r("campoa"))
                        Abbinamento.Add("s", r("somma"))
                        Abbinamento.Add("u", r("uguali"))
                        Lista.Add(Abbinamento)
                    End If
                Next
                RigaRif("abbinamentiaccorpamento") = Newtonsoft.Json.JsonConvert.SerializeObject(Lista)
            End If

        End If
    End Sub

    ''' <summary>
    ''' Edits the field pairings between the collection subtable and the recovery table for the
    ''' focused row. It needs a focused row and both tables, and reports an error if any is missing.
    ''' The saved JSON is reduced to FROM/TO dictionaries for FAbbinamenti, and the confirmed rows
    ''' are saved back in the same shape.
    ''' </summary>
    Private Sub PremoAbbinamenti(sender As Object, e As EventArgs)
        Dim RigaRif As DataRow = CTabella1.VistaGriglia.GetDataRow(CTabella1.VistaGriglia.FocusedRowHandle)
        If IsNothing(RigaRif) Then
            FM.VisualizzaErrore(NT.TR("SELECTGESTTOMOD"))
            Return
        End If
        If RigaRif("tabellarecuperorighe") = "" Then
            FM.VisualizzaErrore(NT.TR("SELECTTABLEROWREC!"))
            Return
        End If
        If RigaRif("sottotabellaraccolta") = "" Then
            FM.VisualizzaErrore(NT.TR("SELECTTABLEROWRAC!"))
            Return
        End If
        ' Only FROM and TO are read from each saved element; any other key in the JSON is dropped
        ' when the list is saved again.
        Dim Abbinamenti As List(Of Object) = JsonConvert.DeserializeObject(Of List(Of Object))(RigaRif("abbinamenti"))
        Dim ListaAbbinamenti As New List(Of Object)
        If Not IsNothing(Abbinamenti) Then
            For Each r As Newtonsoft.Json.Linq.JObject In Abbinamenti
                Dim s As New Dictionary(Of String, String)
                s.Add("FROM", r("FROM").ToString)
                s.Add("TO", r("TO").ToString)
                ListaAbbinamenti.Add(s)
            Next
        End If
        Dim ab As New FAbbinamenti
        ' The collection subtable is passed as the dialog's parent table and the recovery table as
        ' its child table.
        ab.NomeTabellaPadre = RigaRif("sottotabellaraccolta")
        ab.Abbinamenti = ListaAbbinamenti
        ab.NomeTabellaFiglio = RigaRif("tabellarecuperorighe")
        ab.Text = "Abbinamenti da " & RigaRif("sottotabellaraccolta") & " a " & RigaRif("tabellarecuperorighe")
        ab.ShowDialog()

        ' As in PremoCampiSomma, the row is changed only when the dialog reports a correct
        ' pairing.
        If ab.AbbinamentoCorretto Then
            Dim Lista As New List(Of Object)
            Dim Tabella As DataTable = ab.CTabella1.Griglia.DataSource
            For Each r As DataRow In Tabella.Rows
                If r.RowState <> DataRowState.Deleted Then
                    Dim s As New Dictionary(Of String, String)
                    ' The dialog's valori column becomes FROM and its nomecampo column becomes TO,
                    ' matching the keys read back when the dialog next opens.
                    s.Add("FROM", r("valori"))
                    s.Add("TO", r("nomecampo"))
                    Lista.Add(s)
                End If
            Next
            RigaRif("abbinamenti") = JsonConvert.SerializeObject(Lista)
        End If
    End Sub
    ''' <summary>
    ''' Fills the recovery quantity field from the numeric fields of the recovery table. Choosing
    ''' Qta stores "[Qta]", and an empty choice leaves the cell unchanged.
    ''' </summary>
    Private Sub Bottone3(ByVal sender As Object, ByVal e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs)
        Dim RigaRif As DataRow = CTabella1.VistaGriglia.GetDataRow(CTabella1.VistaGriglia.FocusedRowHandle)
        If Not IsNothing(RigaRif) Then
            If RigaRif("tabellarecuperorighe") = "" Then
                FM.VisualizzaErrore(NT.TR("SELECTTABLEROWREC!"))
                Return
            End If

            ' SceltaCampo gets the table name and the list of fields to offer, here limited to the
            ' numeric ones.
            Dim Campo As String = NT.SceltaCampo(RigaRif("tabellarecuperorighe"), NT.Sistema.ElencoCampiNumerici(RigaRif("tabellarecuperorighe")))
            If Campo <> "" Then
                RigaRif("campoqtarecupero") = "[" & Campo & "]"
            End If
            ' The row is refreshed even when nothing was chosen, so the grid redraws the focused
            ' row from the DataRow.
            CTabella1.VistaGriglia.RefreshRow(CTabella1.VistaGriglia.FocusedRowHandle)
        End If
    End Sub

    ''' <summary>
    ''' Fills the configuration link field from all fields of tabellacampocollegamento, wrapping the
    ''' choice in square brackets as the other pickers do.
    ''' </summary>
    Private Sub Bottone1(ByVal sender As Object, ByVal e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs)
        Dim RigaRif As DataRow = CTabella1.VistaGriglia.GetDataRow(CTabella1.VistaGriglia.FocusedRowHandle)
        If Not IsNothing(RigaRif) Then
            If RigaRif("tabellacampocollegamento") = "" Then
                FM.VisualizzaErrore(NT.TR("SELECTTABCONFFIELDCOL"))
                Return
            End If

            Dim Campo As String = NT.SceltaCampo(RigaRif("tabellacampocollegamento"), NT.Sistema.ElencoCampi(RigaRif("tabellacampocollegamento")))
            If Campo <> "" Then
                RigaRif("campocollegamentoarrivo") = "[" & Campo & "]"
            End If
            CTabella1.VistaGriglia.RefreshRow(CTabella1.VistaGriglia.FocusedRowHandle)
        End If
    End Sub

    ''' <summary>
    ''' Fills the collection quantity field from the numeric fields of the collection subtable; the
    ''' chosen name is stored in square brackets.
    ''' </summary>
    Private Sub Bottone2(ByVal sender As Object, ByVal e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs)
        Dim RigaRif As DataRow = CTabella1.VistaGriglia.GetDataRow(CTabella1.VistaGriglia.FocusedRowHandle)
        If Not IsNothing(RigaRif) Then
            If RigaRif("sottotabellaraccolta") = "" Then
                FM.VisualizzaErrore(NT.TR("SELECTTABLEROWRAC!"))
                Return
            End If

            Dim Campo As String = NT.SceltaCampo(RigaRif("sottotabellaraccolta"), NT.Sistema.ElencoCampiNumerici(RigaRif("sottotabellaraccolta")))
            If Campo <> "" Then
                RigaRif("campoqtasottotabellaraccolta") = "[" & Campo & "]"
            End If
            CTabella1.VistaGriglia.RefreshRow(CTabella1.VistaGriglia.FocusedRowHandle)
        End If
    End Sub

    ''' <summary>
    ''' Picks an archive of tabellaarchivi through NT.SceltaArchivio; the result is stored as
    ''' returned, and an empty result leaves the cell as it was.
    ''' </summary>
    Private Sub Bottone5(ByVal sender As Object, ByVal e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs)
        Dim RigaRif As DataRow = CTabella1.VistaGriglia.GetDataRow(CTabella1.VistaGriglia.FocusedRowHandle)
        If Not IsNothing(RigaRif) Then
            If RigaRif("tabellaarchivi") = "" Then
                FM.VisualizzaErrore(NT.TR("SELECTTABRECARC!"))
                Return
            End If

            Dim Campo As String = NT.SceltaArchivio(RigaRif("tabellaarchivi"))
            If Campo <> "" Then
                RigaRif("archivio") = Campo
            End If
            CTabella1.VistaGriglia.RefreshRow(CTabella1.VistaGriglia.FocusedRowHandle)
        End If
    End Sub

    ''' <summary>
    ''' Fills the grouping field from the text fields of the collection subtable; the chosen name is
    ''' stored in square brackets.
    ''' </summary>
    Private Sub Bottone4(ByVal sender As Object, ByVal e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs)

        Dim RigaRif As DataRow = CTabella1.VistaGriglia.GetDataRow(CTabella1.VistaGriglia.FocusedRowHandle)
        If Not IsNothing(RigaRif) Then
            If RigaRif("sottotabellaraccolta") = "" Then
                FM.VisualizzaErrore(NT.TR("SELECTTABLEROWRAC!"))
                Return
            End If

            Dim Campo As String = NT.SceltaCampo(RigaRif("sottotabellaraccolta"), NT.Sistema.ElencoCampiTesto(RigaRif("sottotabellaraccolta")))
            If Campo <> "" Then
                RigaRif("campoaccorpamento") = "[" & Campo & "]"
            End If
            CTabella1.VistaGriglia.RefreshRow(CTabella1.VistaGriglia.FocusedRowHandle)
        End If

    End Sub


    Private Sub SimpleButton4_Click(sender As Object, e As EventArgs) Handles SimpleButton4.Click
        ' The open cell editor is closed and its value posted to the row first, so a value still
        ' being edited is kept in the table before the form closes.
        CTabella1.VistaGriglia.CloseEditor()
        CTabella1.VistaGriglia.PostEditor()
        ' Setting the flag after the edit is posted means a True value always comes with the
        ' grid's latest values already in the table.
        StatiDocumentiInSospeso = True
        Me.Close()
    End Sub

    ''' <summary>
    ''' The help button opens the link stored under the key "susp". When that fails, the message
    ''' left in Errore is shown.
    ''' </summary>
    Private Sub CTabella1_PremutoGuida(sender As Object) Handles CTabella1.PremutoGuida
        If Not NT.LinkRedirect("susp", Errore) Then
            FM.VisualizzaErrore(Errore.MessaggioErrore)
        End If

    End Sub

End Class
