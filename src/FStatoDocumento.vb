' A dialog that edits a list of document states in a grid: each row holds a name, a color, a
' default flag and two rule lists (movements and pre-save controls) kept as JSON text in hidden
' columns. The caller loads rows through the write-only StatiDocumenti property before showing the
' form. Clicking a row's movements or controls link opens a child dialog on that row's JSON. When
' the child dialog reports success, its rows are turned into dictionaries with short keys and
' numeric codes and serialized back into the row. The OK button commits the open cell edit,
' rejects case-insensitive duplicate names, and only then sets StatiDocumentiCorretti and closes.
Imports DevExpress.Utils
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Base
Imports Newtonsoft.Json

Friend Class FStatoDocumento
    ''' <summary>
    ''' Becomes True only in the OK handler after the duplicate-name check passes; any other way of
    ''' closing leaves it False.
    ''' </summary>
    Public StatiDocumentiCorretti As Boolean = False
    Private RigaElencoAttuale As DataRow = Nothing
    ''' <summary>
    ''' Passed unchanged to both child dialogs before they are shown.
    ''' </summary>
    Public NomeTabella As String = ""

    ''' <summary>
    ''' Seeds every new row so the hidden JSON columns always hold parseable text and the link
    ''' columns show their caption. A row is made the default only when the table holds exactly one
    ''' row at this point.
    ''' </summary>
    Private Sub CTabella4_RigaAggiunta(Tabella As CTabella, Riga As DataRow) Handles CTabella1.RigaAggiunta
        Dim RCorr As Int32 = 0
        For Each R As DataRow In CTabella1.TabellaDati.Rows
            RCorr += 1
        Next
        ' The def column is Int32, so True is stored as 1, which matches the checkbox's
        ' ValueChecked.
        If RCorr = 1 Then Riga("def") = True
        ' An empty JSON array means a new state starts with no movements; the controls column gets
        ' the same treatment below.
        Riga("movimentazioni") = "[]"
        ' The visible column only carries a fixed translated caption for the link; the real data
        ' stays in movimentazioni.
        Riga("tmovimentazioni") = MMain.NT.TR("IMPOST")
        Riga("controlli") = "[]"
        Riga("tcontrolli") = MMain.NT.TR("IMPOST")

    End Sub

    Public Sub New()
        InitializeComponent()

        ' Definizione skin della form
        LookAndFeel.SkinName = MMain.SkinFinestra

        ' Backing table for the grid. The JSON columns and their caption twins come in pairs:
        ' movimentazioni/tmovimentazioni and controlli/tcontrolli.
        Dim tabacc As New DataTable

        Dim dc As DataColumn

        dc = New DataColumn
        dc.ColumnName = "nomestato"
        dc.DataType = System.Type.GetType("System.String")
        tabacc.Columns.Add(dc)

        dc = New DataColumn
        dc.ColumnName = "colore"
        dc.DataType = System.Type.GetType("System.Int32")
        tabacc.Columns.Add(dc)

        dc = New DataColumn
        ' Stored as 0/1 integers so that the checkbox editor's ValueChecked and ValueUnchecked map
        ' directly onto it.
        dc.ColumnName = "def"
        dc.DataType = System.Type.GetType("System.Int32")
        tabacc.Columns.Add(dc)

        dc = New DataColumn
        dc.ColumnName = "movimentazioni"
        dc.DataType = System.Type.GetType("System.String")
        tabacc.Columns.Add(dc)

        dc = New DataColumn
        dc.ColumnName = "tmovimentazioni"
        dc.DataType = System.Type.GetType("System.String")
        tabacc.Columns.Add(dc)

        dc = New DataColumn
        dc.ColumnName = "controlli"
        dc.DataType = System.Type.GetType("System.String")
        tabacc.Columns.Add(dc)

        dc = New DataColumn
        dc.ColumnName = "tcontrolli"
        dc.DataType = System.Type.GetType("System.String")
        tabacc.Columns.Add(dc)

        ' Name and color go through the shared column helper. The default, movements and controls
        ' columns are built by hand below because each needs its own repository editor and event
        ' handler.
        Dim newcolonna As GridColumn = MMain.DB.AggiungiColonnaGriglia(MMain.NT.Sistema, CTabella1.VistaGriglia, CTabella1, New CDati.CCampo(CDati.TipoCampo.Testo, "nomestato", MMain.NT.TR("NAMESTATE"), 150, MMain.NT.ColoreTestoColonna, MMain.NT.ColoreSfondoColonna), True, MMain.Errore, False)
        newcolonna = MMain.DB.AggiungiColonnaGriglia(MMain.NT.Sistema, CTabella1.VistaGriglia, CTabella1, New CDati.CCampo(CDati.TipoCampo.Colore, "colore", MMain.NT.TR("COLOR"), 70, MMain.NT.ColoreTestoColonna, MMain.NT.ColoreSfondoColonna), True, MMain.Errore, False)

        newcolonna = New GridColumn
        newcolonna.FieldName = "def"
        newcolonna.Caption = MMain.NT.TR("DEFAULT")
        newcolonna.Width = 100
        ' Using the current column count appends the column after those already added, so the
        ' order of these blocks sets the on-screen column order.
        newcolonna.VisibleIndex = CTabella1.VistaGriglia.Columns.Count
        newcolonna.OptionsColumn.FixedWidth = True
        Dim checkBox1 As New RepositoryItemCheckEdit()
        checkBox1.NullStyle = DevExpress.XtraEditors.Controls.StyleIndeterminate.Grayed
        checkBox1.ValueChecked = 1
        checkBox1.ValueUnchecked = 0
        ' Any check change runs CambioDefault, which keeps a single default row across the table.
        AddHandler checkBox1.CheckedChanged, New EventHandler(AddressOf CambioDefault)
        newcolonna.ColumnEdit = checkBox1
        CTabella1.Griglia.RepositoryItems.Add(checkBox1)
        CTabella1.VistaGriglia.Columns.Add(newcolonna)

        newcolonna = New GridColumn
        newcolonna.FieldName = "tmovimentazioni"
        newcolonna.Caption = MMain.NT.TR("MOVEMENTS")
        newcolonna.Width = 110
        newcolonna.VisibleIndex = CTabella1.VistaGriglia.Columns.Count
        newcolonna.OptionsColumn.FixedWidth = True
        Dim cCalcEdit5 As New RepositoryItemHyperLinkEdit()
        ' Hiding the text editor turns the cell into a clickable link, so the caption cannot be
        ' edited and a click only opens the dialog.
        cCalcEdit5.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.HideTextEditor
        AddHandler cCalcEdit5.Click, New EventHandler(AddressOf PremoMovimentazioni)
        newcolonna.ColumnEdit = cCalcEdit5
        CTabella1.Griglia.RepositoryItems.Add(cCalcEdit5)
        CTabella1.VistaGriglia.Columns.Add(newcolonna)

        newcolonna = New GridColumn
        newcolonna.FieldName = "tcontrolli"
        newcolonna.Caption = MMain.NT.TR("CONTROLSPRESAVE")
        newcolonna.Width = 110
        newcolonna.VisibleIndex = CTabella1.VistaGriglia.Columns.Count
        newcolonna.OptionsColumn.FixedWidth = True
        Dim cCalcEdit6 As New RepositoryItemHyperLinkEdit()
        cCalcEdit6.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.HideTextEditor
        AddHandler cCalcEdit6.Click, New EventHandler(AddressOf PremoControlli)
        newcolonna.ColumnEdit = cCalcEdit6
        newcolonna.AppearanceHeader.Options.UseTextOptions = True
        newcolonna.AppearanceHeader.TextOptions.WordWrap = DevExpress.Utils.WordWrap.NoWrap
        CTabella1.Griglia.RepositoryItems.Add(cCalcEdit6)
        CTabella1.VistaGriglia.Columns.Add(newcolonna)

        ' The table is bound after all grid columns are defined, so each column finds its field by
        ' FieldName.
        CTabella1.TabellaDati = tabacc
        CTabella1.VistaGriglia.OptionsSelection.EnableAppearanceFocusedCell = False
        CTabella1.VistaGriglia.OptionsSelection.EnableAppearanceFocusedRow = False
        CTabella1.VistaGriglia.OptionsCustomization.AllowColumnMoving = False
        CTabella1.VistaGriglia.OptionsCustomization.AllowSort = False


        'COLORE DI BACKGROUND
        Me.BackColor = MMain.NT.ColoreSfondo

        'COLORI DI STILE
        Me.TableLayoutPanel1.BackColor = MMain.NT.ColoreSfondo
        Me.TableLayoutPanel3.BackColor = MMain.NT.ColoreSfondo
        Me.CTabella1.Sfondo = MMain.NT.ColoreSfondo

        Me.Text = MMain.NT.TR("PARMASTATEDOCUMENT")

        Me.SimpleButton4.Text = MMain.NT.TR("OK")

    End Sub

    ''' <summary>
    ''' Makes the focused row the only default: every other row gets False (0) and the focused row
    ''' gets True (1). This relies on the click having focused the row being checked.
    ''' BeginDataUpdate and EndDataUpdate wrap the loop so the grid redraws once rather than per
    ''' row.
    ''' </summary>
    Private Sub CambioDefault(sender As Object, e As EventArgs)
        CTabella1.VistaGriglia.BeginDataUpdate()
        Dim r As DataRow = CTabella1.VistaGriglia.GetDataRow(CTabella1.VistaGriglia.FocusedRowHandle)
        For Each rw As DataRow In CTabella1.TabellaDati.Rows
            If rw.Equals(r) Then
                rw("def") = True
            Else
                rw("def") = False
            End If
        Next
        CTabella1.VistaGriglia.EndDataUpdate()
    End Sub

    ''' <summary>
    ''' Does nothing when no row is focused. When the dialog is cancelled or not confirmed, the
    ''' row's JSON is left as it was.
    ''' </summary>
    Private Sub PremoControlli(sender As Object, e As EventArgs)

        Dim r As DataRow = CTabella1.VistaGriglia.GetDataRow(CTabella1.VistaGriglia.FocusedRowHandle)
        If Not IsNothing(r) Then
            Dim ff As New FConStatoDocumento
            ff.NomeTabella = NomeTabella

            ff.Controlli = r("controlli")
            ff.ShowDialog()

            If ff.ControlliCorretti Then

                Dim listacontrolli As New List(Of Object)

                For Each rr As DataRow In ff.CTabella1.TabellaDati.Rows

                    ' Each dialog row becomes one dictionary with short keys, and the list of them
                    ' is what gets stored.
                    Dim cmsdc As New Dictionary(Of String, Object)
                    cmsdc.Add("TA", rr("tabellaaggiuntiva"))
                    cmsdc.Add("TAQTA", rr("campoqtata"))
                    cmsdc.Add("MES", rr("messaggio"))
                    ' REG defaults to 0 and is then matched against the translated rule texts to
                    ' get a code from 0 to 9. For example, a rule equal to TR("BETWEEN") gives 7.
                    ' Text that matches none of them stays 0.
                    cmsdc.Add("REG", 0)
                    If rr("regola") = MMain.NT.TR("NOTHINGB") Then cmsdc("REG") = 0
                    If rr("regola") = MMain.NT.TR("EQUAL") Then cmsdc("REG") = 1
                    If rr("regola") = MMain.NT.TR("NOTEQUAL") Then cmsdc("REG") = 2
                    If rr("regola") = MMain.NT.TR("MIN") Then cmsdc("REG") = 3
                    If rr("regola") = MMain.NT.TR("MINEQUAL") Then cmsdc("REG") = 4
                    If rr("regola") = MMain.NT.TR("MAX") Then cmsdc("REG") = 5
                    If rr("regola") = MMain.NT.TR("MAXEQUAL") Then cmsdc("REG") = 6
                    If rr("regola") = MMain.NT.TR("BETWEEN") Then cmsdc("REG") = 7
                    If rr("regola") = MMain.NT.TR("NOTBETWEEN") Then cmsdc("REG") = 8
                    If rr("regola") = MMain.NT.TR("CONTAIN") Then cmsdc("REG") = 9
                    ' The save behaviour is coded the same way: STOPSAVE gives 0 and CONFIRMSAVE
                    ' gives 1. Any other text stays 0.
                    cmsdc.Add("TSAV", 0)
                    If rr("salvataggio") = MMain.NT.TR("STOPSAVE") Then cmsdc("TSAV") = 0
                    If rr("salvataggio") = MMain.NT.TR("CONFIRMSAVE") Then cmsdc("TSAV") = 1
                    ' CSng throws if valore1 or valore2 holds DBNull or non-numeric text, so the
                    ' row is not updated.
                    cmsdc.Add("VAL1", CSng(rr("valore1")))
                    cmsdc.Add("VAL2", CSng(rr("valore2")))
                    listacontrolli.Add(cmsdc)

                Next

                ' The new list replaces the old JSON entirely; a dialog with zero rows yields
                ' "[]".
                r("controlli") = JsonConvert.SerializeObject(listacontrolli)

            End If
            ' Disposed only after its table has been read, since the rows are taken from
            ' ff.CTabella1 after ShowDialog returns.
            ff.Dispose()

        End If

    End Sub

    ''' <summary>
    ''' Same flow as PremoControlli, applied to the movements dialog and the movimentazioni column.
    ''' </summary>
    Private Sub PremoMovimentazioni(sender As Object, e As EventArgs)

        Dim r As DataRow = CTabella1.VistaGriglia.GetDataRow(CTabella1.VistaGriglia.FocusedRowHandle)
        If Not IsNothing(r) Then
            Dim ff As New FMovStatoDocumento
            ff.NomeTabella = NomeTabella
            ff.Movimentazioni = r("movimentazioni")
            ff.ShowDialog()

            If ff.MovimentazioniCorrette Then

                Dim listamov As New List(Of Object)

                For Each rr As DataRow In ff.CTabella1.TabellaDati.Rows

                    Dim cmsdc As New Dictionary(Of String, Object)
                    cmsdc.Add("TA", rr("tabellaaggiuntiva"))
                    cmsdc.Add("TAGGUID", rr("campogguidta"))
                    cmsdc.Add("TAQTA", rr("campoqtata"))
                    cmsdc.Add("TR", rr("tabellaarrivo"))
                    cmsdc.Add("TRQTA", rr("campoqtaarrivo"))
                    cmsdc.Add("SQLM", rr("condizionemov"))
                    cmsdc.Add("SQLD", rr("condizionedis"))
                    ' M maps the movement text to 0 to 3 and MD maps the bill-level text to 0 to
                    ' 4. In both cases, unmatched text stays 0.
                    cmsdc.Add("M", 0)
                    If rr("movimentazione") = MMain.NT.TR("NOTHINGB") Then cmsdc("M") = 0
                    If rr("movimentazione") = MMain.NT.TR("ONTOP") Then cmsdc("M") = 1
                    If rr("movimentazione") = MMain.NT.TR("ONBOTTON") Then cmsdc("M") = 2
                    If rr("movimentazione") = MMain.NT.TR("FIXVALUE") Then cmsdc("M") = 3
                    cmsdc.Add("MD", 0)
                    If rr("movdistinta") = MMain.NT.TR("NOTHINGB") Then cmsdc("MD") = 0
                    If rr("movdistinta") = MMain.NT.TR("FIRSTLEVEL") Then cmsdc("MD") = 1
                    If rr("movdistinta") = MMain.NT.TR("ALLLEVEL") Then cmsdc("MD") = 2
                    If rr("movdistinta") = MMain.NT.TR("FIRSTLEVELDOWN") Then cmsdc("MD") = 3
                    If rr("movdistinta") = MMain.NT.TR("ALLLEVELDOWN") Then cmsdc("MD") = 4
                    cmsdc.Add("TD", rr("tabelladistinta"))
                    cmsdc.Add("TDGGUID", rr("campogguidmov"))
                    cmsdc.Add("TDQTA", rr("campoqtamov"))
                    cmsdc.Add("TDCKQTA", rr("campoqtacontrolomov"))
                    cmsdc.Add("CKTAQTA", MMain.NT.CONVBO(rr("checkcampoqtaarrivo")))
                    cmsdc.Add("CKTDQTA", MMain.NT.CONVBO(rr("checkcampoqtamov")))
                    cmsdc.Add("MSAMIN", rr("messaggiominarrivo"))
                    cmsdc.Add("MSAMAX", rr("messaggiomaxarrivo"))
                    cmsdc.Add("MSDMIN", rr("messaggiominmov"))
                    cmsdc.Add("MSDMAX", rr("messaggiomaxmov"))
                    listamov.Add(cmsdc)

                Next

                ' Overwrites the row's previous movements JSON with the rebuilt list.
                r("movimentazioni") = JsonConvert.SerializeObject(listamov)

            End If
            ff.Dispose()

        End If

    End Sub

    ''' <summary>
    ''' Appends one row per item without clearing existing rows. Each item is read late-bound by
    ''' string key, so it must support that indexer. The ind column numbers rows from 0 in list
    ''' order, and mov and con are re-serialized into JSON text.
    ''' </summary>
    Public WriteOnly Property StatiDocumenti As List(Of Object)
        Set(value As List(Of Object))
            Dim i As Int32 = 0
            For Each s As Object In value
                Dim r As DataRow = CTabella1.TabellaDati.NewRow
                r("nomestato") = s("statename")
                r("gguid") = s("gguid")
                r("colore") = s("statecolor")
                r("ind") = i
                r("NN") = False
                r("CC") = 0
                r("def") = s("def")
                r("movimentazioni") = JsonConvert.SerializeObject(s("mov"))
                r("tmovimentazioni") = MMain.NT.TR("IMPOST")
                r("controlli") = JsonConvert.SerializeObject(s("con"))
                r("tcontrolli") = MMain.NT.TR("IMPOST")

                CTabella1.TabellaDati.Rows.Add(r)
                i += 1
            Next
            ' Reassigned after all rows are added so the property setter runs once with the filled
            ' table.
            CTabella1.TabellaDati = CTabella1.TabellaDati
        End Set
    End Property

    Private Sub SimpleButton4_Click(sender As Object, e As EventArgs) Handles SimpleButton4.Click

        ' Closing and posting the editor commits a name still being typed, so the duplicate check
        ' sees it.
        CTabella1.VistaGriglia.CloseEditor()
        CTabella1.VistaGriglia.PostEditor()
        Dim tabellamov As DataTable = CTabella1.Griglia.DataSource

        ' Compares every pair of live rows; deleted rows are skipped because their fields cannot
        ' be read. Names are lowercased, so "Open" and "open" clash, and two empty names also
        ' count as duplicates. The first clash shows an error and returns, leaving the form open
        ' and the flag False.
        For Each r As DataRow In tabellamov.Rows
            If r.RowState <> DataRowState.Deleted Then

                For Each rr As DataRow In tabellamov.Rows
                    If rr.RowState <> DataRowState.Deleted AndAlso Not r.Equals(rr) Then
                        If LCase(r("nomestato").ToString()) = LCase(rr("nomestato").ToString()) Then
                            MMain.FM.VisualizzaErrore(MMain.NT.TR("NODUOBLESTATENAME"))
                            Exit Sub
                        End If
                    End If
                Next

            End If

        Next

        ' Reached only when no two live rows share a name.
        Me.StatiDocumentiCorretti = True
        Me.Close()

    End Sub

End Class
