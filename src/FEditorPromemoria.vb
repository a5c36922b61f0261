' Dialog for editing a list of reminder templates held as a JSON array of objects with DES, CDATA,
' CTITLE and CDESC keys. Assigning TemplatePromemoria builds a DataTable with one row per object,
' adds a description column and a clickable style column to the grid, and binds the table.
' Clicking a style cell opens a chooser for the focused row's date field, title and description.
' The getter returns the array as assigned, since nothing here writes edits back to it; edits stay
' in the grid's rows, and OK sets PromemoriaCorretti before closing.
Imports DevExpress.Data
Imports DevExpress.Utils
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Base
Imports Newtonsoft.Json.Linq

Class FEditorPromemoria
    ''' <summary>
    ''' Passed to the chooser in ImpostaPromemoria, so it should be set before a style cell is
    ''' clicked.
    ''' </summary>
    Public NomeTabella As String = ""
    ''' <summary>
    ''' Starts as an empty array so the getter never returns Nothing before the setter runs.
    ''' </summary>
    Private _TemplatePromemoria As JArray = New JArray
    Sub New()

        ' Chiamata richiesta dalla finestra di progettazione.
        InitializeComponent()
        Text = MMain.NT.TR("TEMPLATEREMINDER")
        CTabella1.VisualizzaBottoniSettaggi = True
        CTabella1.VisualizzaBottoneTabella = False
        CTabella1.VisualizzaBottoneGuida = True

        CTabella1.VistaGriglia.OptionsSelection.EnableAppearanceFocusedCell = False
        CTabella1.VistaGriglia.OptionsSelection.EnableAppearanceFocusedRow = False

        LookAndFeel.SkinName = MMain.SkinFinestra
        BackColor = MMain.NT.ColoreSfondo
        TableLayoutPanel1.BackColor = MMain.NT.ColoreSfondo
        TableLayoutPanel2.BackColor = MMain.NT.ColoreSfondo
        CTabella1.Sfondo = MMain.NT.ColoreSfondo
        SimpleButton4.Text = MMain.NT.TR("OK")
        ' Aggiungere le eventuali istruzioni di inizializzazione dopo la chiamata InitializeComponent().

    End Sub
    ''' <summary>
    ''' Rows added by the user get the same link text as loaded rows, so their style cell is
    ''' clickable too; the other fields remain unset.
    ''' </summary>
    Private Sub CTabella1_RigaAggiunta(Tabella As CTabella, Riga As DataRow) Handles CTabella1.RigaAggiunta
        CTabella1.VistaGriglia.BeginDataUpdate()
        Riga.Item("timposta") = MMain.NT.TR("IMPOST")
        CTabella1.VistaGriglia.EndDataUpdate()
    End Sub

    ''' <summary>
    ''' Wired to the hyperlink editor's Click in the setter. With no focused data row it does
    ''' nothing. Values are written back only when the chooser was not closed with the X, so that
    ''' path discards the choices.
    ''' </summary>
    Private Sub ImpostaPromemoria(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim Riga As DataRow = CTabella1.VistaGriglia.GetDataRow(CTabella1.VistaGriglia.FocusedRowHandle)
        If IsNothing(Riga) = False Then
            Dim FS As New Zenrerex.FSceltaSuVGriglia
            FS.Text = MMain.NT.TR("STYLE")
            FS.NomeTabella = NomeTabella
            FS.AggiungiRiga(MMain.NT.TR("FIELDDATE"), "DATA", FSceltaSuVGriglia.TipoRiga.ElencoCampiData, Nothing)
            FS.AggiungiRiga(MMain.NT.TR("TITLE"), "TITOLOD", FSceltaSuVGriglia.TipoRiga.Abbinamento, Nothing)
            FS.AggiungiRiga(MMain.NT.TR("DESCRIPTION"), "DESCRIZIONED", FSceltaSuVGriglia.TipoRiga.Abbinamento, Nothing)
            FS.Valore("DATA") = Riga.Item("campodata")
            FS.Valore("TITOLOD") = Riga.Item("titolo")
            FS.Valore("DESCRIZIONED") = Riga.Item("descrizionep")
            FS.ShowDialog()
            If FS.ChiusoConX = False Then
                Riga.Item("campodata") = FS.Valore("DATA")
                Riga.Item("titolo") = FS.Valore("TITOLOD")
                Riga.Item("descrizionep") = FS.Valore("DESCRIZIONED")
            End If
            FS.Dispose()

        End If

    End Sub
    Public Property TemplatePromemoria As JArray
        Get
            Return _TemplatePromemoria
        End Get
        Set
            ' The array is replaced before the table is built, so a failure below still leaves the
            ' new array in place.
            _TemplatePromemoria = Value

            Dim tb As New DataTable
            Dim col As DataColumn

            col = New DataColumn
            col.ColumnName = "descrizione"
            col.DataType = Type.GetType("System.String")
            tb.Columns.Add(col)
            Dim cg As GridColumn = MMain.DB.AggiungiColonnaGriglia(MMain.NT.Sistema, CTabella1.VistaGriglia, CTabella1, New CDati.CCampo(CDati.TipoCampo.Testo, "descrizione", MMain.NT.TR("DESCRIPTION"), 150, MMain.NT.ColoreTestoColonna, MMain.NT.ColoreSfondoColonna), True, Errore, True)
            ' A Nothing result means the column could not be added and Errore holds the message;
            ' the property exits before binding, leaving the grid without the new table.
            If IsNothing(cg) Then
                MMain.FM.VisualizzaErrore(Errore.MessaggioErrore)
                Exit Property
            End If
            col = New DataColumn
            ' Data-only column with no grid column; loaded rows always store an empty string in
            ' it.
            col.ColumnName = "imposta"
            col.DataType = Type.GetType("System.String")
            tb.Columns.Add(col)

            col = New DataColumn
            col.ColumnName = "timposta"
            col.DataType = Type.GetType("System.String")
            tb.Columns.Add(col)

            ' Built by hand rather than through AggiungiColonnaGriglia so it can use a hyperlink
            ' editor; VisibleIndex equal to the column count places it after the columns already
            ' present.
            cg = New GridColumn
            cg.FieldName = "timposta"
            cg.Caption = MMain.NT.TR("STYLE")
            cg.AppearanceHeader.Options.UseTextOptions = True
            cg.AppearanceHeader.TextOptions.WordWrap = WordWrap.Wrap
            cg.AppearanceCell.Options.UseBackColor = True
            cg.AppearanceCell.BackColor = Color.LavenderBlush
            cg.Width = 100

            cg.OptionsColumn.FixedWidth = True
            cg.VisibleIndex = CTabella1.VistaGriglia.Columns.Count
            Dim r As New RepositoryItemHyperLinkEdit
            ' Hiding the text editor makes the cell behave as a link instead of editable text.
            r.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.HideTextEditor
            AddHandler r.Click, AddressOf ImpostaPromemoria
            cg.ColumnEdit = r
            CTabella1.VistaGriglia.Columns.Add(cg)


            col = New DataColumn
            col.ColumnName = "campodata"
            col.DataType = Type.GetType("System.String")
            tb.Columns.Add(col)

            col = New DataColumn
            col.ColumnName = "titolo"
            col.DataType = Type.GetType("System.String")
            tb.Columns.Add(col)

            col = New DataColumn
            col.ColumnName = "descrizionep"
            col.DataType = Type.GetType("System.String")
            tb.Columns.Add(col)


            ' Must provide gguid, ind, NN and CC, because the loop writes them and DataRow.Item
            ' throws on an unknown column.
            MMain.DB.CreaColonneBase(tb)
            Dim Pos As Integer = 0

            ' A non-object element fails the cast, and a missing key yields Nothing so ToString
            ' throws. ind is the zero-based position: three templates get 0, 1 and 2.
            For Each item As JObject In _TemplatePromemoria
                Dim Riga As DataRow = tb.NewRow
                Riga.Item("gguid") = Guid.NewGuid.ToString
                Riga.Item("ind") = Pos
                Riga.Item("NN") = False
                Riga.Item("CC") = 0
                Riga.Item("descrizione") = item.Item("DES").ToString
                Riga.Item("timposta") = MMain.NT.TR("IMPOST")
                Riga.Item("campodata") = item.Item("CDATA").ToString
                Riga.Item("titolo") = item.Item("CTITLE").ToString
                Riga.Item("descrizionep") = item.Item("CDESC").ToString
                Riga.Item("imposta") = ""
                Pos += 1
                tb.Rows.Add(Riga)
            Next

            ' Binding comes last so the grid receives the fully filled table.
            CTabella1.TabellaDati = tb
        End Set
    End Property

    Private Sub SimpleButton4_Click(sender As Object, e As EventArgs) Handles SimpleButton4.Click
        ' Commits a cell still being edited so the last typed value reaches its DataRow before the
        ' form closes.
        CTabella1.VistaGriglia.CloseEditor()
        CTabella1.VistaGriglia.PostEditor()
        PromemoriaCorretti = True
        Me.Close()
    End Sub

    ''' <summary>
    ''' Stays False when the form is closed any way other than the OK button.
    ''' </summary>
    Public PromemoriaCorretti As Boolean = False

    Private Sub CTabella1_PremutoGuida(sender As Object) Handles CTabella1.PremutoGuida
        ' On failure Errore carries the message shown to the user.
        If MMain.NT.LinkRedirect("reminder", Errore) = False Then
            MMain.FM.VisualizzaErrore(Errore.MessaggioErrore)
        End If
    End Sub
End Class
