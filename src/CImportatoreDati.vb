' Imports rows from a spreadsheet file into a chosen database table, and image files from a folder
' into an image field of a chosen table. For data, CaricaFile loads the sheet into
' SpreadsheetControl1 and shows it turned sideways in VGridControl2: one grid row per sheet
' column, where the user picks a target field and a key flag. Importa reads that grid back and
' writes every sheet row not excluded, then runs Lua scripts. The column mapping can be saved to
' and reloaded from so_tempimport as JSON, tracked through GGUIDTemplate. For images,
' BarButtonItem10 fills TabellaImmagine from a folder, BarButtonItem11 matches each file to a
' record by file name, and BarButtonItem12 writes each checked row through ImportaImmagine.
Imports System.IO
Imports DevExpress.Spreadsheet
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraGrid.Views.Grid.ViewInfo
Imports DevExpress.XtraVerticalGrid
Imports DevExpress.XtraVerticalGrid.Rows
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

''' <summary>
''' The fields below are shared by the handlers. NomeTabella, PercorsoFile and IndiciEslusi must be
''' set by a file load before Importa or a template save reads them.
''' </summary>
Friend Class CImportatoreDati
    Inherits System.Windows.Forms.UserControl
    ''' <summary>
    ''' Target table for the spreadsheet import. CaricaFile takes its own parameter of the same name
    ''' and never sets this field, so every caller assigns it.
    ''' </summary>
    Dim NomeTabella As String = ""
    ''' <summary>
    ''' Data behind the image grid, one row per image file. Its schema is built once in the
    ''' constructor and its rows are replaced on each folder pick.
    ''' </summary>
    Dim TabellaImmagine As New DataTable
    ''' <summary>
    ''' Width bound read from the chosen image field's MAXW parameter and passed to AdattaImmagine.
    ''' It stays 0 until a field with that parameter is picked, and keeps its old value when a later
    ''' field lacks it.
    ''' </summary>
    Dim MaxW As Integer = 0
    ''' <summary>
    ''' Height bound, read from MAXH and handled like MaxW.
    ''' </summary>
    Dim MaxH As Integer = 0
    ''' <summary>
    ''' Set by Importa when a key lookup finds a record whose eli is not 0. BarButtonItem2 then
    ''' shows the trash variant of the confirmation.
    ''' </summary>
    Dim DatiInCestino As Boolean = False
    ''' <summary>
    ''' Editor rows that CaricaFile adds to VGridControl2, kept so that the next load can remove
    ''' exactly those rows.
    ''' </summary>
    Dim RigheEditor As List(Of EditorRow) = New List(Of EditorRow)()
    ''' <summary>
    ''' Path of the last file loaded without error. It is saved as PATH in templates and gives the
    ''' default template name.
    ''' </summary>
    Dim PercorsoFile As String = ""
    ''' <summary>
    ''' 1-based sheet row numbers hidden with the exclude button. Importa skips them, and each load
    ''' clears them because the numbers refer to the previous file.
    ''' </summary>
    Dim IndiciEslusi As New List(Of Integer)
    ''' <summary>
    ''' gguid of the template now open or saved. An empty value makes the next save insert a new
    ''' so_tempimport row, and the rename and delete buttons are shown only while it is set.
    ''' </summary>
    Dim GGUIDTemplate As String = ""
    ''' <summary>
    ''' Description stored in timpdescription. Renaming changes only this field, so the new name
    ''' reaches the database on the next save.
    ''' </summary>
    Dim NomeTemplate As String = ""

    ''' <summary>
    ''' Target table, image field and match field for the image import, chosen in BarButtonItem11
    ''' and cleared by a new folder pick.
    ''' </summary>
    Dim TabellaImmaginiArrivo As String = ""
    Dim CampoImmaginiArrivo As String = ""
    Dim CampoImmaginiMatch As String = ""
    ''' <summary>
    ''' Record picker dropdown built by CreaBoxSottoTabella. It is Nothing while no arrival table is
    ''' chosen.
    ''' </summary>
    Dim BoxSottoTabella As CBoxSTReport
    ''' <summary>
    ''' Sets captions, keeps the sideways grid and the spreadsheet hidden until a file is loaded,
    ''' and builds the TabellaImmagine schema used by the image tab.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        Panel2.Dock = DockStyle.Fill
        VGridControl2.Visible = False
        SpreadsheetControl1.Visible = False
        Me.row.Properties.Caption = MMain.NT.TR("FIELD")
        Me.row1.Properties.Caption = MMain.NT.TR("UPGRADEDATAKEY")
        Me.BarButtonItem1.Caption = MMain.NT.TR("OPENFILE")
        Me.BarButtonItem10.Caption = MMain.NT.TR("OPENFILE")

        Me.BarButtonItem3.Caption = MMain.NT.TR("EXCLUDEROW")
        Me.BarButtonItem2.Caption = MMain.NT.TR("IMPORT")
        Me.BarButtonItem8.Caption = MMain.NT.TR("GUIDE")
        Me.BarButtonItem13.Caption = MMain.NT.TR("GUIDE")
        Me.BarButtonItem13.Glyph = Me.BarButtonItem8.Glyph

        ' The two guide buttons share one handler and stay visible only when this MMain flag is
        ' True.
        If MMain.DistributoreLanveBex = False Then
            Me.BarButtonItem13.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
            Me.BarButtonItem8.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
        End If

        Me.BarButtonItem9.Caption = MMain.NT.TR("VIDEOTUTORIALN4")

        Me.BarSubItem1.Caption = MMain.NT.TR("TEMPLATEIMPORT")
        Me.BarButtonItem4.Caption = MMain.NT.TR("OPEN")
        Me.BarButtonItem5.Caption = MMain.NT.TR("SAVE")
        Me.BarButtonItem6.Caption = MMain.NT.TR("DELETE")
        Me.BarButtonItem7.Caption = MMain.NT.TR("RENAME")
        Me.TABPrincipale.Text = MMain.NT.TR("DATAS")
        Me.XtraTabPage1.Text = MMain.NT.TR("IMAGES")
        Me.BarButtonItem10.Caption = MMain.NT.TR("SELDIRECTORY")
        Me.BarButtonItem11.Caption = MMain.NT.TR("ARRIVALTABLE")
        Me.BarButtonItem12.Caption = MMain.NT.TR("IMPORT")
        Me.BarButtonItem10.Glyph = My.Resources.Resources.folder_open32
        Me.GridColumn1.Caption = MMain.NT.TR("IMAGE")
        Me.GridColumn2.Caption = MMain.NT.TR("FILENAME")
        Me.GridColumn3.Caption = MMain.NT.TR("VALIMAGECONF")
        Me.GridColumn4.Caption = MMain.NT.TR("ARRIVALTABLE")
        Me.GridColumn5.Caption = MMain.NT.TR("IMAGEFIELDARRIVAL")
        Me.GridColumn6.Caption = MMain.NT.TR("FIELDCONF")
        Me.GridColumn7.Caption = MMain.NT.TR("OPERATION")
        Me.GridColumn8.Caption = MMain.NT.TR("FINDINGRECORD")
        ' image is typed Object so it can hold a Bitmap. valuematch receives the file name up to
        ' its first dot. check marks the rows that BarButtonItem12 imports.
        Dim NuovaColonna As New DataColumn

        NuovaColonna.ColumnName = "image"
        NuovaColonna.DataType = System.Type.GetType("System.Object")
        TabellaImmagine.Columns.Add(NuovaColonna)

        NuovaColonna = New DataColumn
        NuovaColonna.ColumnName = "filename"
        NuovaColonna.DataType = System.Type.GetType("System.String")
        TabellaImmagine.Columns.Add(NuovaColonna)

        NuovaColonna = New DataColumn
        NuovaColonna.ColumnName = "valuefieldmatch"
        NuovaColonna.DataType = System.Type.GetType("System.String")
        TabellaImmagine.Columns.Add(NuovaColonna)


        NuovaColonna = New DataColumn
        NuovaColonna.ColumnName = "valuematch"
        NuovaColonna.DataType = System.Type.GetType("System.String")
        TabellaImmagine.Columns.Add(NuovaColonna)

        NuovaColonna = New DataColumn
        NuovaColonna.ColumnName = "tablearrival"
        NuovaColonna.DataType = System.Type.GetType("System.String")
        TabellaImmagine.Columns.Add(NuovaColonna)

        NuovaColonna = New DataColumn
        NuovaColonna.ColumnName = "imagearrival"
        NuovaColonna.DataType = System.Type.GetType("System.String")
        TabellaImmagine.Columns.Add(NuovaColonna)

        NuovaColonna = New DataColumn
        NuovaColonna.ColumnName = "matcharrival"
        NuovaColonna.DataType = System.Type.GetType("System.String")
        TabellaImmagine.Columns.Add(NuovaColonna)

        NuovaColonna = New DataColumn
        NuovaColonna.ColumnName = "operation"
        NuovaColonna.DataType = System.Type.GetType("System.String")
        TabellaImmagine.Columns.Add(NuovaColonna)

        NuovaColonna = New DataColumn
        NuovaColonna.ColumnName = "gguid"
        NuovaColonna.DataType = System.Type.GetType("System.String")
        TabellaImmagine.Columns.Add(NuovaColonna)

        NuovaColonna = New DataColumn
        NuovaColonna.ColumnName = "check"
        NuovaColonna.DataType = System.Type.GetType("System.Boolean")
        TabellaImmagine.Columns.Add(NuovaColonna)
    End Sub
    ''' <summary>
    ''' Fills the field combo for NomeTabella, loads NomeFile and rebuilds the sideways grid. It
    ''' returns False with errore filled in: E287 if the file cannot be loaded, E288 for any later
    ''' failure. The cursor is reset on every return path.
    ''' </summary>
    Public Function CaricaFile(NomeFile As String, NomeTabella As String, ByRef errore As CPocketSell.CErrore) As Boolean
        errore.Reset()
        Try
            Me.Cursor = Cursors.WaitCursor
            ''''''''''''''''''''''''''''''carico l'elenco dei campi
            Dim TabellaCampi = MMain.NT.Sistema.Tabella("SELECT fieldlabel,fieldname,fieldtype FROM so_fields WHERE tablename='" & NomeTabella & "' AND eli=0 ORDER BY fieldname")
            RepositoryItemComboBox1.Items.Clear()
            RepositoryItemComboBox1.Items.Add("")
            Dim Inserire As Boolean = False
            For Each rigaCampi As DataRow In TabellaCampi.Rows
                Inserire = True
                ' Fields of these types are never offered as targets, so a column cannot be mapped
                ' to them through the combo.
                If rigaCampi("fieldtype") = CDati.TipoCampo.Immagine Then Inserire = False
                If rigaCampi("fieldtype") = CDati.TipoCampo.Colore Then Inserire = False
                If rigaCampi("fieldtype") = CDati.TipoCampo.Separatore Then Inserire = False
                If rigaCampi("fieldtype") = CDati.TipoCampo.Pulsante Then Inserire = False
                If rigaCampi("fieldtype") = CDati.TipoCampo.File Then Inserire = False
                If rigaCampi("fieldtype") = CDati.TipoCampo.Firma Then Inserire = False
                If rigaCampi("fieldtype") = CDati.TipoCampo.Html Then Inserire = False
                If rigaCampi("fieldtype") = CDati.TipoCampo.ElencoUtenti Then Inserire = False
                ' Each choice reads "label [fieldname]". Importa and the template loader take the
                ' bracketed part back out with EstraiListaCondizioni and NPAR.
                If Inserire Then RepositoryItemComboBox1.Items.Add(rigaCampi("fieldlabel") & " [" & rigaCampi("fieldname") & "]")
            Next
            ' After a blank separator, the system columns gguidp, arc, eli and tap are offered in
            ' brackets. Importa accepts these four names even though they are not in the table's
            ' Campi.
            RepositoryItemComboBox1.Items.Add("")
            RepositoryItemComboBox1.Items.Add("[gguidp]")
            RepositoryItemComboBox1.Items.Add("[arc]")
            RepositoryItemComboBox1.Items.Add("[eli]")
            RepositoryItemComboBox1.Items.Add("[tap]")
            Try
                ' A file that fails to load returns before the grid is touched, so the previous
                ' mapping stays on screen.
                SpreadsheetControl1.LoadDocument(NomeFile)
            Catch ex As Exception
                errore.CodiceErrore = "E287"
                errore.MessaggioErrore = ex.Message
                Me.Cursor = Cursors.Default
                Return (False)
            End Try
            ' The exclude and import buttons are shown only once a file has loaded.
            BarButtonItem3.Visibility = DevExpress.XtraBars.BarItemVisibility.Always
            BarButtonItem2.Visibility = DevExpress.XtraBars.BarItemVisibility.Always
            ' Only rows recorded in RigheEditor are removed, so the grid's fixed rows (field and
            ' key) survive a reload.
            VGridControl2.BeginUpdate()
            For Each fl As EditorRow In RigheEditor
                VGridControl2.Rows.Remove(fl)
            Next
            RigheEditor.Clear()
            VGridControl2.EndUpdate()

            Dim workSheet As Worksheet = Me.SpreadsheetControl1.ActiveWorksheet
            ' GetDataRange covers the used cells. RowCount and ColumnCount drive both the preview
            ' here and the full import in Importa.
            Dim range As DevExpress.Spreadsheet.Range = workSheet.GetDataRange()

            ' nomecampo holds the chosen combo text and chiave the key flag. A1..An hold preview
            ' values from sheet rows 1..n.
            Dim TabellaDati As New DataTable
            Dim NuovaColonna As New DataColumn
            NuovaColonna.ColumnName = "nomecampo"
            NuovaColonna.DataType = System.Type.GetType("System.String")
            TabellaDati.Columns.Add(NuovaColonna)

            NuovaColonna = New DataColumn
            NuovaColonna.ColumnName = "chiave"
            NuovaColonna.DataType = System.Type.GetType("System.Boolean")
            TabellaDati.Columns.Add(NuovaColonna)

            ' Number of sheet rows previewed. Up to 2000 rows are all shown, and larger sheets
            ' show 1000: 1500 rows give 1500, 5000 rows give 1000.
            Dim RC As Integer = 1000
            If range.RowCount <= 2000 Then
                RC = range.RowCount
            End If
            ' Each previewed sheet row becomes data column A{i} and a read-only editor row
            ' captioned i. The exclude button reads that caption back as the row number.
            For i As Integer = 1 To RC
                NuovaColonna = New DataColumn
                NuovaColonna.ColumnName = "A" & i.ToString()
                NuovaColonna.DataType = System.Type.GetType("System.String")
                TabellaDati.Columns.Add(NuovaColonna)
                Dim RigaEditor As New EditorRow
                RigaEditor.Properties.FieldName = NuovaColonna.ColumnName
                RigaEditor.Properties.ReadOnly = New Boolean?(True)
                RigaEditor.Properties.Caption = i.ToString()
                RigaEditor.Height = 25
                VGridControl2.Rows.Add(RigaEditor)
                RigheEditor.Add(RigaEditor)
            Next
            ' When every row fits, all of them are copied. Otherwise the first RC-1 rows are
            ' copied and the last preview slot shows a marker: with 5000 rows, A1..A999 hold data
            ' and A1000 shows "==========". The import still reads all 5000 rows.
            If RC = 1 Or RC = range.RowCount Then
                For Colonna As Integer = 1 To range.ColumnCount
                    Dim NuovaRiga As DataRow = TabellaDati.NewRow()
                    NuovaRiga("nomecampo") = ""
                    NuovaRiga("chiave") = False
                    For Riga As Integer = 1 To RC
                        ' GetCellValue takes column then row, both 0-based, hence the -1 on the
                        ' 1-based loop counters.
                        Dim VA As Object = workSheet.GetCellValue(Colonna - 1, Riga - 1)
                        NuovaRiga("A" & Riga.ToString()) = VA
                    Next
                    TabellaDati.Rows.Add(NuovaRiga)
                Next
            Else
                For Colonna As Integer = 1 To range.ColumnCount
                    Dim NuovaRiga As DataRow = TabellaDati.NewRow()
                    NuovaRiga("nomecampo") = ""
                    NuovaRiga("chiave") = False
                    For Riga As Integer = 1 To RC - 1
                        Dim VA As Object = workSheet.GetCellValue(Colonna - 1, Riga - 1)
                        NuovaRiga("A" & Riga.ToString()) = VA
                    Next
                    ' The marker only stands for the rows that are not shown; Importa reads cells
                    ' straight from the worksheet, never from these columns.
                    NuovaRiga("A" & RC.ToString()) = "=========="
                    TabellaDati.Rows.Add(NuovaRiga)
                Next
            End If
            ' Row order here equals sheet column order. Importa and PreparaDizionarioTemplate both
            ' count on that when they turn rows back into column numbers.
            Me.VGridControl2.DataSource = TabellaDati
            ' Rows excluded on the previous file no longer apply.
            IndiciEslusi.Clear()
            VGridControl2.Visible = True
            BarButtonItem5.Visibility = DevExpress.XtraBars.BarItemVisibility.Always
            ' Set only after a load without error, so a failed load leaves the template PATH
            ' unchanged.
            PercorsoFile = NomeFile
        Catch ex As Exception
            errore.CodiceErrore = "E288"
            errore.MessaggioErrore = ex.Message
            Me.Cursor = Cursors.Default
            Return (False)
        End Try
        Me.Cursor = Cursors.Default
        Return True
    End Function

    ''' <summary>
    ''' Asks for a file and then a target table, and loads the file for that table. Any loaded
    ''' template is detached afterwards, even if the load failed, so the next save creates a new
    ''' one.
    ''' </summary>
    Private Sub BarButtonItem1_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles BarButtonItem1.ItemClick
        Dim Apritore As New OpenFileDialog
        Apritore.Filter = MMain.NT.TR("IMPORTDATAFILELOAD")
        Apritore.Title = MMain.NT.TR("SELECTFILETOIMPORT")
        Apritore.CheckPathExists = True
        Dim RisultatoApertura As DialogResult = Apritore.ShowDialog()
        If Apritore.FileName = "" Or RisultatoApertura <> DialogResult.OK Then
            Return
        End If
        ' Single-choice table picker showing tablename and tablelabel.
        Dim F As New FSceltaSuTabella
        F.Text = MMain.NT.TR("SELECTTABLE")
        If IsNothing(MMain.DB.AggiungiColonnaGriglia(MMain.NT.Sistema, F.CTabella1.VistaGriglia, F.CTabella1, New CDati.CCampo(CDati.TipoCampo.Testo, "tablename", MMain.NT.TR("TABLE"), 100), True, MMain.Errore, False)) Then
            MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
            Return
        End If

        If IsNothing(MMain.DB.AggiungiColonnaGriglia(MMain.NT.Sistema, F.CTabella1.VistaGriglia, F.CTabella1, New CDati.CCampo(CDati.TipoCampo.Testo, "tablelabel", MMain.NT.TR("LABEL"), 100), True, MMain.Errore, False)) Then
            MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
            Return
        End If
        F.SelezioneSingola = True
        ' In the LIKE pattern, [_] matches a literal underscore, so tables whose names begin with
        ' so_ are not offered, nor are deleted ones.
        F.CTabella1.TabellaDati = MMain.NT.Sistema.Tabella("SELECT * FROM so_tables WHERE eli=0 AND tablename NOT LIKE 'so[_]%' ORDER BY tablename")
        F.ShowDialog()
        ' Nothing happens when the picker was closed with its X.
        If Not F.ChiusoConX Then
            NomeTabella = F.RigaSelezionata.Item("tablename")
            If Not CaricaFile(Apritore.FileName, NomeTabella, MMain.Errore) Then
                MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
            End If
            ' Clearing the template id and hiding rename/delete means BarButtonItem5 will insert a
            ' new template rather than overwrite the old one.
            GGUIDTemplate = ""
            BarButtonItem6.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
            BarButtonItem7.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
        End If
    End Sub

    ''' <summary>Come BarButtonItem1 (apri file), con la tabella di arrivo già scelta</summary>
    Public Sub LanciaImportaTabella(NomeTabella As String, Titolo As String)
        Dim Apritore As New OpenFileDialog With {.Filter = MMain.NT.TR("IMPORTDATAFILELOAD"), .Title = Titolo, .CheckPathExists = True}
        If Apritore.ShowDialog() <> DialogResult.OK Or Apritore.FileName = "" Then Return
        ' Me. is needed because the parameter hides the field of the same name, and CaricaFile
        ' does not set the field itself.
        Me.NomeTabella = NomeTabella
        If Not CaricaFile(Apritore.FileName, NomeTabella, MMain.Errore) Then MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
        GGUIDTemplate = ""
        BarButtonItem6.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
        BarButtonItem7.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
    End Sub

    ''' <summary>
    ''' Hides the focused preview row and records its sheet row number in IndiciEslusi so that
    ''' Importa skips that row.
    ''' </summary>
    Private Sub BarButtonItem3_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles BarButtonItem3.ItemClick
        Dim br As BaseRow
        br = VGridControl2.FocusedRow
        If IsNothing(br) Then Return
        If TypeOf br Is EditorRow Then
            Dim RigaSelezionata As EditorRow = br
            ' Only the A{i} rows that CaricaFile built qualify, never the fixed field/key rows.
            ' Only rows within the preview can therefore be excluded.
            If Mid(RigaSelezionata.Properties.FieldName, 1, 1) = "A" Then
                ' The caption text (for example "12") is turned into the Integer 12 when added to
                ' the list.
                IndiciEslusi.Add(RigaSelezionata.Properties.Caption)
                RigaSelezionata.Visible = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Writes every sheet row, not only the previewed ones, into NomeTabella. Rows excluded by the
    ''' user and rows with no usable mapped value are skipped. A matched key updates the existing
    ''' records, and anything else inserts a new one. When the user declines the prompt it returns
    ''' False with errore still reset, and BarButtonItem2 uses CodiceErrore to tell that apart from
    ''' a failure.
    ''' </summary>
    Public Function Importa(ByRef errore As CPocketSell.CErrore) As Boolean
        errore.Reset()
        DatiInCestino = False
        Try
            ' Commits a pending combo or checkbox edit to the DataSource before it is read.
            VGridControl2.CloseEditor()
            VGridControl2.PostEditor()
            ' Declining here returns False without touching the database.
            If MMain.NT.CBOX(MMain.NT.TR("INITIATEIMPORT"), FMessaggio.TipoPulsanti.SINO, FMessaggio.TipoIcona.Domanda, "OK") = FMessaggio.TipoMessaggio.No Then Return False
            Dim workSheet As Worksheet = Me.SpreadsheetControl1.ActiveWorksheet
            Dim range As DevExpress.Spreadsheet.Range = workSheet.GetDataRange()

            ' Metadata for the target table. Campi is looked up by field name to validate each
            ' mapping and to choose how PreparaValore quotes the value.
            Dim TabellaDatabaseAttiva As CDati.CTabellaDB = MMain.DB.CreaCTabellaDB(MMain.NT.Sistema, NomeTabella)
            Dim CampiDaImportare As New Dictionary(Of Integer, CDati.CCampo)
            Dim CampiChiave As New Dictionary(Of Integer, CDati.CCampo)
            ' Each row is one sheet column, in sheet order, with the user's field choice and key
            ' flag.
            Dim datiImportazione As DataTable = VGridControl2.DataSource
            ' 1-based sheet column number. It advances for every grid row, mapped or not, so
            ' dictionary keys are real column numbers: with column 1 unmapped and column 2 set to
            ' "Name [name]", the key is 2.
            Dim Colonna As Integer = 1
            For Each Rg As DataRow In datiImportazione.Rows
                ' When the combo text yields items, the first one through NPAR is the field name.
                ' Otherwise the raw text is used, and an empty choice gives an empty name.
                Dim campi = MMain.NT.EstraiListaCondizioni(Rg("nomecampo"))
                Dim NomeDB As String = ""
                If campi.Count > 0 Then
                    NomeDB = MMain.NT.NPAR(campi(0))
                Else
                    If Rg("nomecampo") <> "" Then
                        NomeDB = Rg("nomecampo")
                    Else
                        NomeDB = ""
                    End If
                End If
                ' A name that is neither a table field nor one of the four system columns is
                ' ignored, and that column is not imported.
                If NomeDB <> "" And (TabellaDatabaseAttiva.Campi.ContainsKey(NomeDB) OrElse NomeDB = "gguidp" OrElse NomeDB = "tap" OrElse NomeDB = "arc" OrElse NomeDB = "eli") Then
                    If TabellaDatabaseAttiva.Campi.ContainsKey(NomeDB) Then
                        CampiDaImportare.Add(Colonna, TabellaDatabaseAttiva.Campi(NomeDB))
                        If Rg("chiave") Then
                            CampiChiave.Add(Colonna, TabellaDatabaseAttiva.Campi(NomeDB))
                        End If
                        Colonna += 1
                    Else
                        ' The system columns get a made-up CCampo: gguidp and tap as text, arc and
                        ' eli as decimal numbers. This decides how PreparaValore turns their cells
                        ' into SQL.
                        Dim NuovoCampo As CDati.CCampo = Nothing
                        If NomeDB = "gguidp" OrElse NomeDB = "tap" Then
                            NuovoCampo = New CDati.CCampo(CDati.TipoCampo.Testo, NomeDB)
                        ElseIf NomeDB = "arc" OrElse NomeDB = "eli" Then
                            NuovoCampo = New CDati.CCampo(CDati.TipoCampo.NumeroVirgola, NomeDB)
                        End If
                        CampiDaImportare.Add(Colonna, NuovoCampo)
                        If Rg("chiave") Then
                            CampiChiave.Add(Colonna, NuovoCampo)
                        End If
                        Colonna += 1
                    End If
                Else
                    Colonna += 1
                End If
            Next
            ' E289: nothing was mapped.
            If CampiDaImportare.Count = 0 Then
                errore.CodiceErrore = "E289"
                errore.MessaggioErrore = MMain.NT.TR("SELECTONEFIELDTOIMPORT")
                Return False
            End If
            ''''''Ora recupero il contenuto del file
            Dim ElencoGguid As New List(Of String)
            Dim Comando As String = ""
            Dim ComandoUPD As String = ""
            Dim ComandoSEL As String = ""
            Dim DatiDaAggiornare As Boolean = False
            Dim asd As Boolean = False
            Dim RigaEsistente As Boolean = False
            ' Column numbers are copied into lists so each row walks the mapped and key columns in
            ' a fixed order.
            Dim lcd As New List(Of Integer)(CampiDaImportare.Keys)
            Dim LCChiavi As New List(Of Integer)(CampiChiave.Keys)
            ' Starting ind value for new records. It is raised by one after each insert, so rows
            ' created in one run get consecutive values.
            Dim IndiceINDatabase As Integer = MMain.DB.RecuperaIND(NomeTabella, MMain.NT.Sistema)
            Dim VelocePROGRESSO = 0

            ' Shows a row counter and colours the nav pane while the loop runs. The caption is
            ' refreshed only after more than 100 processed rows, to limit redraws.
            MMain.FM.NavButton2.Caption = MMain.NT.TR("LOADDATA") & " " & "0" & "/" & range.RowCount
            MMain.FM.TileNavPane1.BeginUpdate()
            MMain.FM.TileNavPane1.Appearance.BackColor = Color.DarkOrange
            MMain.FM.TileNavPane1.EndUpdate()
            MMain.FM.TileNavPane1.Refresh()
            ' Runs over every row of the data range. A header row is imported as data unless the
            ' user excluded it.
            For Riga As Integer = 1 To range.RowCount
                ' Excluded rows do not count toward the progress step.
                If Not IndiciEslusi.Contains(Riga) Then
                    VelocePROGRESSO += 1
                    If VelocePROGRESSO > 100 Then
                        MMain.FM.TileNavPane1.BeginUpdate()
                        MMain.FM.NavButton2.Caption = MMain.NT.TR("LOADDATA") & " " & Riga.ToString() & "/" & range.RowCount
                        MMain.FM.TileNavPane1.EndUpdate()
                        MMain.FM.TileNavPane1.Refresh()
                        MMain.FM.Refresh()
                        VelocePROGRESSO = 0
                    End If
                    Dim CampiInseriti As New List(Of String)
                    ' The UPDATE always sets tid and ut. Each mapped column with a non-empty value
                    ' adds "[field]=value,", and the trailing comma is cut off when the statement
                    ' runs.
                    ComandoUPD = "UPDATE " & NomeTabella & " set tid=" & MMain.NT.NTID & ",ut='" & MMain.NT.Sistema.NomeUtente & "',"
                    DatiDaAggiornare = False
                    For Each CO As Integer In lcd
                        ' When two columns map to the same field, only the first column in lcd
                        ' order is used, even if its cell gives an empty value.
                        If Not CampiInseriti.Contains(CampiDaImportare(CO).NomeCampo) Then
                            Dim VA As String = PreparaValore(workSheet.GetCellValue(CO - 1, Riga - 1), CampiDaImportare(CO))
                            If VA <> "" Then
                                ComandoUPD &= "[" & CampiDaImportare(CO).NomeCampo & "]=" & VA & ","
                                DatiDaAggiornare = True
                            End If
                            CampiInseriti.Add(CampiDaImportare(CO).NomeCampo)
                        End If
                    Next
                    ' A row where every mapped cell gives an empty value writes nothing: no insert
                    ' and no update.
                    If DatiDaAggiornare Then
                        RigaEsistente = False
                        ' With key columns, each non-empty key value is ANDed into a lookup, for
                        ' example WHERE [code]='A1' AND [name]='X'. If all key cells are empty, or
                        ' no key is marked, a new gguid is made and the row is inserted.
                        If CampiChiave.Count > 0 Then
                            ComandoSEL = "SELECT eli,gguid FROM " & NomeTabella & " WHERE "
                            asd = False
                            For Each CO As Integer In LCChiavi
                                Dim VA As String = PreparaValore(workSheet.GetCellValue(CO - 1, Riga - 1), CampiChiave(CO))
                                If VA <> "" Then
                                    ComandoSEL = ComandoSEL & "[" & CampiChiave(CO).NomeCampo & "]=" & VA & " AND "
                                    asd = True
                                End If
                            Next
                            If asd Then
                                ' Drops the trailing " AND " (5 characters).
                                ComandoSEL = Mid(ComandoSEL, 1, Len(ComandoSEL) - 5)
                                Dim TabellaInserimento = MMain.NT.Sistema.Tabella(ComandoSEL)
                                ' No match gives one new gguid. Otherwise every matching record is
                                ' kept, deleted ones included, and each will receive the same
                                ' UPDATE. A second sheet row with the same key therefore updates
                                ' the record that the first one inserted.
                                If TabellaInserimento.Rows.Count = 0 Then
                                    ElencoGguid.Clear()
                                    ElencoGguid.Add(System.Guid.NewGuid().ToString())
                                Else
                                    ElencoGguid.Clear()
                                    For Each RigaTrovata As DataRow In TabellaInserimento.Rows
                                        ElencoGguid.Add(RigaTrovata("gguid"))
                                        If RigaTrovata("eli") <> 0 Then
                                            DatiInCestino = True
                                        End If
                                    Next
                                    RigaEsistente = True
                                End If
                            Else
                                ElencoGguid.Clear()
                                ElencoGguid.Add(System.Guid.NewGuid().ToString())
                            End If
                        Else
                            ElencoGguid.Clear()
                            ElencoGguid.Add(System.Guid.NewGuid().ToString())
                        End If
                        ' A new record is written in two steps: this INSERT with default system
                        ' values, then the shared UPDATE below, which fills in the imported
                        ' fields.
                        If Not RigaEsistente Then
                            Comando = "INSERT INTO " & NomeTabella & "("
                            Comando &= "gguid,"
                            Comando &= "tid,"
                            Comando &= "eli,"
                            Comando &= "arc,"
                            Comando &= "ut,"
                            Comando &= "uta,"
                            Comando &= "exp,"
                            Comando &= "gguidp,"
                            Comando &= "ind,"
                            Comando &= "tap,"
                            Comando &= "dsp,"
                            Comando &= "dsc,"
                            Comando &= "dsq1,"
                            Comando &= "dsq2,"
                            Comando &= "utc,"
                            Comando &= "tidc,"
                            ' Removes the last comma of the column list and closes it.
                            Comando = Mid(Comando, 1, Len(Comando) - 1) & ")"
                            Comando &= " VALUES('" & ElencoGguid(0) & "',"
                            Comando &= MMain.NT.NTID & ","
                            Comando &= "0,"
                            Comando &= "0,"
                            Comando &= "'" & MMain.NT.Sistema.NomeUtente & "',"
                            Comando &= "'',"
                            Comando &= "'',"
                            Comando &= "'',"
                            ' Each insert takes the next ind value.
                            Comando &= IndiceINDatabase & ","
                            IndiceINDatabase += 1
                            Comando &= "'',"
                            Comando &= "'',"
                            Comando &= "'',"
                            Comando &= "0,"
                            Comando &= "0,"
                            Comando &= "'" & MMain.NT.Sistema.NomeUtente & "',"
                            Comando &= MMain.NT.NTID & ","
                            Comando = Mid(Comando, 1, Len(Comando) - 1) & ")"
                            If Not MMain.NT.Sistema.EseguiSQL(Comando, errore, "300", False) Then
                                Return False
                            End If
                        End If
                        ' For an insert this runs once on the new gguid. For key matches it runs
                        ' once for each matching record.
                        For Each idd As String In ElencoGguid
                            If Not MMain.NT.Sistema.EseguiSQL(Mid(ComandoUPD, 1, Len(ComandoUPD) - 1) & " WHERE gguid='" & idd & "'", errore, "301", False) Then
                                Return False
                            End If
                        Next
                    End If
                End If
            Next
            ' After all rows, Lua scripts indexed under the program's "&&I-…-47" key run first,
            ' then "**…-47", then every other key ending in "-47". The first script that fails
            ' stops the chain and returns False.
            If MMain.NT.Sistema.IndiceScriptLUA.ContainsKey("&&I-" & MMain.NomeProgramma & "-" & 47) Then
                For Each Script As CLUA.CScriptLUA In MMain.NT.Sistema.IndiceScriptLUA("&&I-" & MMain.NomeProgramma & "-" & 47)
                    If Not MMain.LUA.Esegui(Script, errore, True) Then
                        Return (False)
                    End If
                Next
            End If
            If MMain.NT.Sistema.IndiceScriptLUA.ContainsKey("**" & MMain.NomeProgramma & "-" & 47) Then
                For Each Script As CLUA.CScriptLUA In MMain.NT.Sistema.IndiceScriptLUA("**" & MMain.NomeProgramma & "-" & 47)
                    If Not MMain.LUA.Esegui(Script, errore, True) Then
                        Return (False)
                    End If
                Next
            End If
            ' The two keys already handled are skipped here so their scripts do not run twice.
            For Each cid As String In MMain.NT.Sistema.IndiceScriptLUA.Keys
                If cid.EndsWith("-47") AndAlso cid <> "&&I-" & MMain.NomeProgramma & "-" & 47 AndAlso cid <> "**" & MMain.NomeProgramma & "-" & 47 Then
                    For Each Script As CLUA.CScriptLUA In MMain.NT.Sistema.IndiceScriptLUA(cid)
                        If Not MMain.LUA.Esegui(Script, errore, True) Then
                            Return (False)
                        End If
                    Next
                End If
            Next


        Catch ex As Exception
            ' E290: any exception during the import.
            errore.CodiceErrore = "E290"
            errore.MessaggioErrore = ex.Message
            Return (False)
        End Try

        Return True
    End Function
    ''' <summary>
    ''' Turns a cell into the SQL literal text for the field's type. An empty string means "no
    ''' value", and Importa then leaves that column out of the row. Any exception also gives an
    ''' empty string.
    ''' </summary>
    Public Function PreparaValore(Valore As DevExpress.Spreadsheet.CellValue, Campo As CDati.CCampo) As String
        Try
            Select Case Campo.TipoCampo
                ' Text-like types are wrapped in single quotes after CONVAP.
                Case CDati.TipoCampo.Pulsante, CDati.TipoCampo.Testo, CDati.TipoCampo.Nota, CDati.TipoCampo.Immagine, CDati.TipoCampo.Separatore, CDati.TipoCampo.Elenco, CDati.TipoCampo.Email, CDati.TipoCampo.ContatoreGlobale, CDati.TipoCampo.SottoTabella, CDati.TipoCampo.StatoDocumento, CDati.TipoCampo.Albero, CDati.TipoCampo.PosizioneGeografica, CDati.TipoCampo.Link, CDati.TipoCampo.Telefono, CDati.TipoCampo.ElencoStati, CDati.TipoCampo.File, CDati.TipoCampo.RipartitoreValore, CDati.TipoCampo.Firma, CDati.TipoCampo.ElencoCheck, CDati.TipoCampo.ElencoUtenti, CDati.TipoCampo.Html
                    Return "'" & MMain.NT.CONVAP(Valore.ToString()) & "'"
                ' Numeric types take a numeric cell through CONVI. Text is accepted when, with
                ' commas turned into dots, it is numeric: "3,5" becomes 3.5. Other text falls
                ' through to the empty result.
                Case CDati.TipoCampo.NumeroInteroBIG, CDati.TipoCampo.NumeroVirgola, CDati.TipoCampo.NumeroIntero, CDati.TipoCampo.Valuta, CDati.TipoCampo.Percentuale, CDati.TipoCampo.Colore
                    If Valore.IsNumeric Then
                        Return MMain.NT.CONVI(Valore.NumericValue.ToString())
                    Else
                        ' With neither a number nor text, the NumericValue string is returned, so
                        ' the column is written rather than skipped.
                        If IsNothing(Valore.TextValue) Then
                            Return (Valore.NumericValue.ToString())
                        Else
                            ' Only the first of these checks passes the value through CONVI; text
                            ' that passes is returned without it.
                            Dim ValT As String = Valore.TextValue.Replace(",", ".")
                            If IsNumeric(ValT) Then
                                Return ValT
                            End If
                        End If
                    End If
                ' A numeric cell is returned as its number, and a boolean cell goes through
                ' CONVBO. Any other cell gives an empty result.
                Case CDati.TipoCampo.Check
                    If Valore.IsNumeric Then
                        Return Valore.NumericValue
                    Else
                        If Valore.IsBoolean Then
                            Return MMain.NT.CONVBO(Valore.NumericValue <> 0)
                        End If
                    End If
                ' Only real date cells are converted with NDATASQL. Dates stored as text give an
                ' empty result.
                Case CDati.TipoCampo.Data
                    If Valore.IsDateTime Then
                        Return MMain.NT.NDATASQL(Valore.DateTimeValue, MMain.NT.Sistema.TipoDB)
                    End If
                Case Else
                    Return ("")
            End Select
            ' Reached when a type branch found no usable value.
            Return ("")
        Catch ex As Exception
            Return ("")
        End Try
    End Function

    ''' <summary>
    ''' Runs Importa under a wait cursor, refreshes the table's records in the main form, then
    ''' confirms.
    ''' </summary>
    Private Sub BarButtonItem2_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles BarButtonItem2.ItemClick
        MMain.FM.Cursor = Cursors.WaitCursor
        Dim Riuscito As Boolean = Importa(MMain.Errore)
        MMain.FM.Cursor = Cursors.Default
        If Not Riuscito Then
            ' An E000 code here means nothing failed (for example the user declined the prompt),
            ' so the main form is only reset to its normal state.
            If MMain.Errore.CodiceErrore <> "E000" Then
                MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
            Else
                MMain.FM.VisualizzaNormale()
            End If
            Return
        End If
        ' A failed refresh stops before the confirmation, even though the data is already written.
        If Not IsNothing(MMain.FM) Then
            If Not MMain.FM.ForzaAggiornaAnagrafica(NomeTabella, MMain.Errore) Then
                MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                Return
            End If
        End If
        ' The trash variant warns that some updated records were found with eli not 0.
        If DatiInCestino = False Then
            MMain.FM.VisualizzaConferma(MMain.NT.TR("IMPORTDATACONFIRM"))
            MMain.NT.CBOX(MMain.NT.TR("IMPORTDATACONFIRM"), FMessaggio.TipoPulsanti.OK, FMessaggio.TipoIcona.Info, "OK")
        Else
            MMain.FM.VisualizzaConferma(MMain.NT.TR("IMPORTDATACONFIRMTRASH"))
            MMain.NT.CBOX(MMain.NT.TR("IMPORTDATACONFIRMTRASH"), FMessaggio.TipoPulsanti.OK, FMessaggio.TipoIcona.Critico, "OK")
        End If
    End Sub

    ''' <summary>
    ''' Saves the current mapping as a template. Without an open template it first asks for a name,
    ''' defaulting to the file name, and inserts a so_tempimport row. In every case it then UPDATEs
    ''' param and timpdescription on GGUIDTemplate, which also stores a name changed by the rename
    ''' button.
    ''' </summary>
    Private Sub BarButtonItem5_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles BarButtonItem5.ItemClick
        Try
            VGridControl2.CloseEditor()
            VGridControl2.PostEditor()
            Dim comando As String = ""

            ' An empty name from the input box cancels the save.
            If GGUIDTemplate = "" Then
                Dim DatiFile As CPocketSell.DatPercorsoFile = MMain.NT.SmontaPercorso(PercorsoFile)
                ' This local hides the field; the field is only set after the insert succeeds.
                Dim NomeTemplate As String = MMain.NT.CINPUT(MMain.NT.TR("TEMPLATEIMNAME"), DatiFile.NomeFile, False)
                If NomeTemplate = "" Then Return

                ' New template id. It is kept in GGUIDTemplate only after the INSERT succeeds.
                Dim GguidT As String = System.Guid.NewGuid().ToString()
                comando = "INSERT INTO so_tempimport("
                comando &= "gguid,"
                comando &= "tid,"
                comando &= "eli,"
                comando &= "arc,"
                comando &= "ut,"
                comando &= "uta,"
                comando &= "exp,"
                comando &= "gguidp,"
                comando &= "ind,"
                comando &= "utc,"
                comando &= "tidc,"
                comando &= "tap,"
                comando &= "dsp,"
                comando &= "dsc,"
                comando &= "dsq1,"
                comando &= "dsq2,"
                comando &= "timpdescription,"
                comando &= "[param],"
                comando = Mid(comando, 1, Len(comando) - 1) & ")"
                comando &= " VALUES('" & GguidT & "',"
                comando &= MMain.NT.NTID & ","
                comando &= "0,"
                comando &= "0,"
                comando &= "'" & MMain.NT.Sistema.NomeUtente & "',"
                comando &= "'" & MMain.NT.Sistema.IDUtente & "',"
                comando &= "'',"
                comando &= "'',"
                comando &= MMain.DB.RecuperaIND("so_tempimport", MMain.NT.Sistema) & ","
                comando &= "'" & MMain.NT.Sistema.NomeUtente & "',"
                comando &= MMain.NT.NTID & ","
                comando &= "'',"
                comando &= "'',"
                comando &= "'',"
                comando &= "0,"
                comando &= "0,"
                comando &= "'" & MMain.NT.CONVAP(NomeTemplate) & "',"
                Dim dd As String = JsonConvert.SerializeObject(PreparaDizionarioTemplate())
                ' param holds the JSON from PreparaDizionarioTemplate; the UPDATE below writes it
                ' again.
                comando &= "'" & MMain.NT.CONVAP(JsonConvert.SerializeObject(PreparaDizionarioTemplate())) & "',"
                comando = Mid(comando, 1, Len(comando) - 1) & ")"
                If Not MMain.NT.Sistema.EseguiSQL(comando, MMain.Errore, "302", False) Then
                    MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                    Return
                End If
                GGUIDTemplate = GguidT
                Me.NomeTemplate = NomeTemplate
            End If
            ' Runs for new and existing templates alike, so param and the description always match
            ' the current grid.
            comando = "UPDATE so_tempimport SET tid=" & MMain.NT.NTID & ","
            comando &= "ut='" & MMain.NT.Sistema.NomeUtente & "',"
            comando &= "[param]='" & MMain.NT.CONVAP(JsonConvert.SerializeObject(PreparaDizionarioTemplate())) & "',"
            comando &= "timpdescription='" & MMain.NT.CONVAP(Me.NomeTemplate) & "' WHERE gguid='" & GGUIDTemplate & "'"
            If Not MMain.NT.Sistema.EseguiSQL(comando, MMain.Errore, "303", False) Then
                MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                Return
            End If
            ' The template now exists, so it can be renamed or deleted.
            BarButtonItem6.Visibility = DevExpress.XtraBars.BarItemVisibility.Always
            BarButtonItem7.Visibility = DevExpress.XtraBars.BarItemVisibility.Always
        Catch EX As Exception
            MMain.FM.VisualizzaErrore(EX.Message)
            Return
        End Try
        MMain.FM.VisualizzaConferma(MMain.NT.TR("TEMPIMPSAVESUCCES"))
    End Sub
    ''' <summary>
    ''' Builds {"PATH", "TABLE", "NC"}, where NC has one {"CA": combo text, "CH": CONVBO of the key
    ''' flag} entry per grid row, in sheet column order. BarButtonItem4 reapplies the entries by
    ''' that position.
    ''' </summary>
    Public Function PreparaDizionarioTemplate() As Dictionary(Of String, Object)
        VGridControl2.CloseEditor()
        VGridControl2.PostEditor()
        Dim JDic As New Dictionary(Of String, Object)
        ' Path of the last file loaded, not of any file picked later.
        JDic.Add("PATH", PercorsoFile)
        JDic.Add("TABLE", NomeTabella)
        Dim ListaCampi As New List(Of Dictionary(Of String, Object))
        Dim DatiImportazione As DataTable = VGridControl2.DataSource
        ' Empty choices are kept as entries too, so positions stay aligned with sheet columns.
        For Each Rg As DataRow In DatiImportazione.Rows
            Dim NomeCampo As String = Rg("nomecampo")
            Dim Campo As New Dictionary(Of String, Object)
            Campo.Add("CA", NomeCampo)
            Campo.Add("CH", MMain.NT.CONVBO(Rg("chiave")))
            ListaCampi.Add(Campo)
        Next
        JDic.Add("NC", ListaCampi)
        Return JDic
    End Function

    ''' <summary>
    ''' Opens a saved template: reloads its file into NomeTabella's place (asking for a new file if
    ''' the saved path is gone), then puts each saved field choice and key flag back on the grid row
    ''' at the same position.
    ''' </summary>
    Private Sub BarButtonItem4_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles BarButtonItem4.ItemClick
        Dim F As New FSceltaSuTabella
        F.Text = MMain.NT.TR("TEMPLATEIMPORT")
        If IsNothing(MMain.DB.AggiungiColonnaGriglia(MMain.NT.Sistema, F.CTabella1.VistaGriglia, F.CTabella1, New CDati.CCampo(CDati.TipoCampo.Testo, "table", "timpdescription", MMain.NT.TR("TEMPLATEIMPORT")), True, MMain.Errore, False)) Then
            MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
            Return
        End If
        F.SelezioneSingola = True
        ' Deleted templates are not offered.
        F.CTabella1.TabellaDati = MMain.NT.Sistema.Tabella("SELECT * FROM so_tempimport WHERE eli=0 ORDER by timpdescription")
        F.ShowDialog()
        If F.ChiusoConX Then Return
        If IsNothing(F.RigaSelezionata) Then Return
        ' param must hold JSON with PATH, TABLE and NC; otherwise the lookups below throw and the
        ' catch shows the message.
        Dim JDic As JObject = JsonConvert.DeserializeObject(Of JObject)(F.RigaSelezionata("param"))
        Try
            Dim path As String = JDic("PATH").ToString()
            ''''controllo se il file esiste
            If Not System.IO.File.Exists(path) Then
                ' The file picker is then opened with the old file name prefilled, and cancelling
                ' stops the load.
                MMain.FM.VisualizzaErrore(MMain.NT.TR("FILENOEXIST"))

                Dim Apritore As New OpenFileDialog
                Apritore.Filter = MMain.NT.TR("IMPORTDATAFILELOAD")
                Apritore.Title = MMain.NT.TR("SELECTFILETOIMPORT")
                Apritore.CheckPathExists = True
                ' Only the file name is prefilled; the dialog's folder is not set from the saved
                ' path.
                Dim DatiPercorso As CPocketSell.DatPercorsoFile = MMain.NT.SmontaPercorso(path)
                Apritore.FileName = DatiPercorso.NomeFile
                Dim RisultatoApertura As DialogResult = Apritore.ShowDialog()
                If Apritore.FileName = "" Or RisultatoApertura <> DialogResult.OK Then
                    Return
                End If
                path = Apritore.FileName
            End If
            Dim Tabella As String = JDic("TABLE").ToString()
            ' CaricaFile rebuilds the grid with blank choices, which are filled in next.
            If Not CaricaFile(path, Tabella, MMain.Errore) Then
                MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                Return
            End If
            ' One entry per sheet column, in order, as written by PreparaDizionarioTemplate.
            Dim CampiColonnaFile As JArray = JDic("NC")
            VGridControl2.BeginDataUpdate()

            Dim TabellaCampiImport As DataTable = VGridControl2.DataSource
            Dim NUMC As Integer = 0
            Dim CAP As String = ""
            Dim elencorighe As List(Of String)
            ' Entries go onto grid rows by position, so if the new file has columns in a different
            ' order the fields land on different columns.
            For Each nc As JObject In CampiColonnaFile
                Dim cae As String = nc("CA").ToString
                ' A saved CA is replaced by a combo item when it equals that item's bracketed
                ' field name, or the whole text of an item without brackets. Otherwise it is
                ' written unchanged.
                If cae <> "" Then
                    For Each cap1 As String In RepositoryItemComboBox1.Items
                        If cap1 <> "" Then
                            elencorighe = MMain.NT.EstraiListaCondizioni(cap1)
                            If elencorighe.Count > 0 Then
                                CAP = MMain.NT.NPAR(elencorighe(0))
                            Else
                                CAP = cap1
                            End If
                            If CAP = cae Then
                                cae = cap1
                                Exit For
                            End If
                        End If
                    Next
                End If
                ' Row NUMC is the grid row for sheet column NUMC+1.
                TabellaCampiImport.Rows(NUMC)("nomecampo") = cae
                ' CH passes through CInt, then CONVBO, to give the key flag.
                TabellaCampiImport.Rows(NUMC)("chiave") = MMain.NT.CONVBO(CInt(nc("CH")))
                NUMC += 1
                ' Stops when the file has fewer columns than the template; extra template entries
                ' are ignored. Extra file columns keep blank choices.
                If NUMC > TabellaCampiImport.Rows.Count - 1 Then Exit For
            Next

            VGridControl2.EndDataUpdate()
            ' Set here too, so a file picked in place of a missing path becomes the template's new
            ' PATH on the next save.
            PercorsoFile = path
            NomeTabella = Tabella
            GGUIDTemplate = F.RigaSelezionata("gguid")
            NomeTemplate = F.RigaSelezionata("timpdescription")
            BarButtonItem6.Visibility = DevExpress.XtraBars.BarItemVisibility.Always
            BarButtonItem7.Visibility = DevExpress.XtraBars.BarItemVisibility.Always
        Catch EX As Exception
            MMain.FM.VisualizzaErrore(EX.Message)
            Return
        End Try
    End Sub

    ''' <summary>
    ''' Changes the name in memory only; BarButtonItem5 writes it with its UPDATE. An empty answer
    ''' keeps the old name.
    ''' </summary>
    Private Sub BarButtonItem7_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles BarButtonItem7.ItemClick
        Dim NOMEK As String = MMain.NT.CINPUT(MMain.NT.TR("TEMPLATEIMNAME"), NomeTemplate, False)
        If NOMEK <> "" Then
            NomeTemplate = NOMEK
        End If
    End Sub

    ''' <summary>
    ''' Deletes the open template after confirmation. The grid mapping stays on screen, and with
    ''' GGUIDTemplate cleared the next save creates a new template.
    ''' </summary>
    Private Sub BarButtonItem6_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles BarButtonItem6.ItemClick
        If MMain.NT.CBOX(MMain.NT.TR("DELETETEMPIM"), FMessaggio.TipoPulsanti.SINO, FMessaggio.TipoIcona.Domanda, "OK") = FMessaggio.TipoMessaggio.No Then Return
        ' The template is removed through EliminaDefinitivamenteLight by its gguid.
        If Not MMain.DB.EliminaDefinitivamenteLight(MMain.NT.Sistema, "so_tempimport", GGUIDTemplate, MMain.Errore) Then
            MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
            Return
        End If
        ' Detaches the grid from the deleted template.
        GGUIDTemplate = ""
        BarButtonItem6.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
        BarButtonItem7.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
        MMain.FM.VisualizzaConferma(MMain.NT.TR("CONFDELTETEMPIN"))
    End Sub

    ''' <summary>
    ''' Both guide buttons go through LinkRedirect with the "import" key and only show an error if
    ''' it fails.
    ''' </summary>
    Private Sub BarButtonItem8_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles BarButtonItem8.ItemClick, BarButtonItem13.ItemClick
        If Not MMain.NT.LinkRedirect("import", MMain.Errore) Then
            MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
        End If
    End Sub

    ''' <summary>
    ''' Same as the guide buttons, with the "import_v" key.
    ''' </summary>
    Private Sub BarButtonItem9_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles BarButtonItem9.ItemClick
        If Not MMain.NT.LinkRedirect("import_v", MMain.Errore) Then
            MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
        End If
    End Sub

    ''' <summary>
    ''' Loads png, jpg and jpeg files from the chosen folder into the image grid. It clears any
    ''' arrival table choice, so BarButtonItem11 must be run again before importing.
    ''' </summary>
    Private Sub BarButtonItem10_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles BarButtonItem10.ItemClick
        Try
            Dim PrendiLink As New FolderBrowserDialog
            PrendiLink.Description = MMain.NT.TR("SELECTDIRFORNEWDB")
            If PrendiLink.ShowDialog <> DialogResult.OK Or PrendiLink.SelectedPath = "" Then
                Return
            End If
            MMain.FM.Cursor = Cursors.WaitCursor
            ' Each arrival setting is cleared because the new rows have no match results yet.
            Me.TabellaImmaginiArrivo = ""
            Me.CampoImmaginiArrivo = ""
            Me.CampoImmaginiMatch = ""
            Me.VistaGriglia.CloseEditor()
            Me.VistaGriglia.PostEditor()
            ''''''ripulisco la tabella
            For Each rr As DataRow In TabellaImmagine.Rows
                ' Bitmaps held by the old rows are disposed before the rows are cleared.
                If rr.RowState <> DataRowState.Deleted AndAlso TypeOf rr.Item("image") Is Image Then CType(rr.Item("image"), Image).Dispose()
            Next
            ' Rows are cleared instead of the table being replaced, so the schema built in the
            ' constructor is kept.
            TabellaImmagine.Rows.Clear()

            ' Only files directly in the folder are listed; subfolders are not searched.
            Dim TabellaImmagineDirectory() As String = Directory.GetFiles(PrendiLink.SelectedPath)
            Dim ElencoImmagini As New List(Of FileInfo)

            Dim ContoImage = 0
            For Each p As String In TabellaImmagineDirectory
                Dim DatiFile As New IO.FileInfo(p)
                ' Extensions are compared in lower case, so ".JPG" qualifies too.
                If LCase(DatiFile.Extension) = ".png" Or LCase(DatiFile.Extension) = ".jpg" Or LCase(DatiFile.Extension) = ".jpeg" Then
                    ContoImage += 1
                    ' At most 100 files are kept; the rest are dropped.
                    If ElencoImmagini.Count < 100 Then ElencoImmagini.Add(DatiFile)
                End If
            Next
            ' Reached when 100 or more images were found. Answering Yes goes on with the first
            ' 100.
            If ElencoImmagini.Count >= 100 Then
                If MMain.NT.CBOX(MMain.NT.TR("MAXDOWNLOADIMAGE") & vbCrLf & MMain.NT.TR("PROCEDE"), FMessaggio.TipoPulsanti.SINO, FMessaggio.TipoIcona.Domanda, "OK") = FMessaggio.TipoMessaggio.No Then
                    MMain.FM.Cursor = Cursors.Default
                    Return
                End If
            End If


            ' Each Bitmap is built from the file and stays in the row until the next folder pick
            ' disposes it.
            For Each DatiFile As FileInfo In ElencoImmagini
                Dim NI As New Bitmap(DatiFile.FullName)
                Dim NuovaRiga = TabellaImmagine.NewRow
                NuovaRiga.Item("image") = NI
                NuovaRiga.Item("filename") = DatiFile.FullName
                ' Text before the first dot of the name: "ABC.123.jpg" gives "ABC". This is the
                ' value matched against the arrival table's match field.
                NuovaRiga.Item("valuematch") = Mid(DatiFile.Name, 1, InStr(DatiFile.Name, ".") - 1)
                NuovaRiga.Item("valuefieldmatch") = ""
                NuovaRiga.Item("tablearrival") = ""
                NuovaRiga.Item("imagearrival") = ""
                NuovaRiga.Item("matcharrival") = ""
                NuovaRiga.Item("operation") = ""
                NuovaRiga.Item("gguid") = ""
                ' Every row starts checked, so by default all of them are imported.
                NuovaRiga.Item("check") = True
                TabellaImmagine.Rows.Add(NuovaRiga)
            Next

            ' The grid is rebound to TabellaImmagine.
            Griglia.DataSource = TabellaImmagine

            Griglia.Visible = True
            MMain.FM.Cursor = Cursors.Default
        Catch ex As Exception
            MMain.FM.Cursor = Cursors.Default
            MMain.FM.VisualizzaErrore(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Colours image rows by their planned operation. The filter row gets the filter colour
    ''' instead.
    ''' </summary>
    Private Sub VistaGriglia_RowCellStyle(sender As Object, e As DevExpress.XtraGrid.Views.Grid.RowCellStyleEventArgs) Handles VistaGriglia.RowCellStyle
        Try
            If VistaGriglia.IsFilterRow(e.RowHandle) Then
                e.Appearance.BackColor = MMain.NT.ColoreFiltro
                Return
            End If
            ' operation holds the caption text (NEWRECORD, UPDATEIMAGE or LOADIMAGE), so colours
            ' are chosen by comparing against those same caption strings.
            Dim Row As DataRow = VistaGriglia.GetDataRow(e.RowHandle)
            ' Rows that will create a record are shown in MistyRose; rows updating or loading an
            ' image in LemonChiffon.
            If Row("operation") = MMain.NT.TR("NEWRECORD") Then
                e.Appearance.BackColor = Color.MistyRose
            End If
            If Row("operation") = MMain.NT.TR("UPDATEIMAGE") Then
                e.Appearance.BackColor = Color.LemonChiffon
            End If
            If Row("operation") = MMain.NT.TR("LOADIMAGE") Then
                e.Appearance.BackColor = Color.LemonChiffon
            End If
        Catch ex As Exception
            MMain.FM.VisualizzaErrore(ex.Message)
        End Try
    End Sub

    Public Sub Controllavalori(F As FSceltaSuVGriglia)
    End Sub

    ''' <summary>
    ''' Builds the record picker for the arrival table: a CBoxSTReport inside a ToolStripDropDown
    ''' through a ToolStripControlHost. Its selection event fills the focused image row.
    ''' </summary>
    Private Sub CreaBoxSottoTabella()
        Try
            ' With no arrival table there is no picker; RepositoryItemButtonEdit1 checks the table
            ' before showing it.
            If TabellaImmaginiArrivo = "" Then
                BoxSottoTabella = Nothing
                Return
            End If
            MMain.DB.CreaCCampo(MMain.NT.Sistema, TabellaImmaginiArrivo, CampoImmaginiMatch)
            ' A new picker is built on every arrival choice, so it always lists the current table.
            BoxSottoTabella = New CBoxSTReport
            AddHandler BoxSottoTabella.EventoRigaSelezionata, AddressOf RigaSelezionataBoxSottoTabella

            BoxSottoTabella.Riga = Nothing
            BoxSottoTabella.NomeTabella = TabellaImmaginiArrivo
            ' The dropdown is kept in Contenitore so the button handler can show it under the
            ' focused cell.
            Dim MyToolStripDropDown As New ToolStripDropDown()
            BoxSottoTabella.Contenitore = MyToolStripDropDown
            Dim tsch As New ToolStripControlHost(BoxSottoTabella)
            BoxSottoTabella.Contenitore.Items.Add(tsch)
        Catch ex As Exception
            MMain.FM.VisualizzaErrore(ex.Message)

        End Try
    End Sub
    ''' <summary>
    ''' Links the record picked in the dropdown to the focused image row: stores its gguid, chooses
    ''' UPDATEIMAGE or LOADIMAGE, and sets valuefieldmatch to the record's title.
    ''' </summary>
    Public Sub RigaSelezionataBoxSottoTabella(Riga As DataRow)
        Try
            ' Nothing happens when no image row has focus.
            Dim br As DataRow = VistaGriglia.GetDataRow(VistaGriglia.FocusedRowHandle)
            If IsNothing(br) Then Return
            VistaGriglia.BeginDataUpdate()
            br("gguid") = Riga("gguid")
            ' UPDATEIMAGE only when a match field is set and the picked record's image field is
            ' not empty; every other case gives LOADIMAGE.
            If CampoImmaginiMatch <> "" Then
                If Riga(CampoImmaginiArrivo) <> "" Then
                    br("operation") = MMain.NT.TR("UPDATEIMAGE")
                Else
                    br("operation") = MMain.NT.TR("LOADIMAGE")
                End If
            Else
                br("operation") = MMain.NT.TR("LOADIMAGE")
            End If
            ' Title of the record, built by CreaTitolo, shown in the match column.
            br("valuefieldmatch") = (MMain.DB.CreaTitolo(MMain.NT.Sistema, TabellaImmaginiArrivo, Riga))
            VistaGriglia.EndDataUpdate()
        Catch ex As Exception
            MMain.FM.VisualizzaErrore(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Asks for the arrival table, image field and match field, rebuilds the record picker, reads
    ''' the image size limits, and re-matches every image row against the table.
    ''' </summary>
    Private Sub BarButtonItem11_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles BarButtonItem11.ItemClick

        Try
            Dim F As New FSceltaSuVGriglia
            AddHandler F.ControllaValori, AddressOf Controllavalori
            ' The image-field and match-field rows are tied to the TABELLA row, so their choices
            ' follow the chosen table.
            F.AggiungiRiga(MMain.NT.TR("ARRIVALTABLE"), "TABELLA", FSceltaSuVGriglia.TipoRiga.ElencoTabelle, Nothing)
            F.AggiungiRiga(MMain.NT.TR("IMAGEFIELDARRIVAL"), "CAMPOIMMAGINE", FSceltaSuVGriglia.TipoRiga.CampiImmagini, F.RigaEditor("TABELLA"))
            F.AggiungiRiga(MMain.NT.TR("FIELDCONF"), "CAMPOCODICE", FSceltaSuVGriglia.TipoRiga.CampiTesto, F.RigaEditor("TABELLA"))
            F.Text = MMain.NT.TR("IMPORTIMAGES")
            F.Height = 200
            ' Current choices are shown again, with field names in brackets as the dialog lists
            ' them.
            F.Valore("TABELLA") = TabellaImmaginiArrivo
            If CampoImmaginiArrivo <> "" Then F.Valore("CAMPOIMMAGINE") = "[" & CampoImmaginiArrivo & "]"
            If CampoImmaginiMatch <> "" Then F.Valore("CAMPOCODICE") = "[" & CampoImmaginiMatch & "]"


            F.ShowDialog()
            If F.ChiusoConX Then Return

            ' NPAR turns the bracketed choices back into bare field names.
            TabellaImmaginiArrivo = F.Valore("TABELLA")
            CampoImmaginiArrivo = MMain.NT.NPAR(F.Valore("CAMPOIMMAGINE"))
            CampoImmaginiMatch = MMain.NT.NPAR(F.Valore("CAMPOCODICE"))
            ' Must run after the table is set, because the picker is built for
            ' TabellaImmaginiArrivo.
            CreaBoxSottoTabella()
            Dim CampoImmagine As CDati.CCampo = MMain.DB.CreaCTabellaDB(MMain.NT.Sistema, TabellaImmaginiArrivo).Campi(CampoImmaginiArrivo)
            ' Missing parameters leave MaxW and MaxH at their previous values.
            If CampoImmagine.Parametri.ContainsKey("MAXW") Then
                MaxW = CampoImmagine.Parametri("MAXW")
            End If
            If CampoImmagine.Parametri.ContainsKey("MAXH") Then
                MaxH = CampoImmagine.Parametri("MAXH")
            End If
            Me.VistaGriglia.CloseEditor()
            Me.VistaGriglia.PostEditor()
            VistaGriglia.BeginDataUpdate()
            Dim TabellaDati As DataTable = Me.Griglia.DataSource
            ' Each live row gets the arrival settings and its planned operation.
            For Each br As DataRow In TabellaDati.Rows
                If (br.RowState <> DataRowState.Deleted And br.RowState <> DataRowState.Detached) Then
                    br("tablearrival") = TabellaImmaginiArrivo
                    br("imagearrival") = CampoImmaginiArrivo
                    br("matcharrival") = CampoImmaginiMatch
                    Dim TabDati As DataTable
                    ' With a match field, live records (eli=0) whose match field equals the row's
                    ' valuematch are looked up. Without one, the lookup filters on an empty gguid
                    ' and eli=2 instead of a match value.
                    If CampoImmaginiMatch <> "" Then
                        TabDati = MMain.NT.Sistema.Tabella("SELECT * FROM " & TabellaImmaginiArrivo & " WHERE " & CampoImmaginiMatch & "='" & MMain.NT.CONVAP(br("valuematch")) & "' AND eli=0")
                    Else
                        TabDati = MMain.NT.Sistema.Tabella("SELECT * FROM " & TabellaImmaginiArrivo & " WHERE  gguid ='" & "" & "' AND eli=2")
                    End If

                    ' No match: a new record will be created. Existing gguid and title are
                    ' cleared.
                    If TabDati.Rows.Count = 0 Then
                        br("operation") = MMain.NT.TR("NEWRECORD")
                        br("valuefieldmatch") = ""
                        br("gguid") = ""
                    Else
                        ' Only the first matching record is used. UPDATEIMAGE if its image field
                        ' already has content, otherwise LOADIMAGE.
                        If TabDati.Rows(0).Item(CampoImmaginiArrivo) <> "" Then
                            br("operation") = MMain.NT.TR("UPDATEIMAGE")
                        Else
                            br("operation") = MMain.NT.TR("LOADIMAGE")
                        End If
                        br("valuefieldmatch") = (MMain.DB.CreaTitolo(MMain.NT.Sistema, TabellaImmaginiArrivo, TabDati.Rows(0)))
                        br("gguid") = TabDati.Rows(0).Item("gguid")
                    End If
                End If
            Next
            VistaGriglia.EndDataUpdate()
            ' TabellaImmagine is reassigned to the grid's DataSource table.
            TabellaImmagine = TabellaDati
        Catch ex As Exception
            MMain.FM.VisualizzaErrore(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Imports every checked image row into the arrival table. Messages end in 1 to 4 to show where
    ''' a row failed: 1 saving a new record, 2 and 3 writing the image, 4 an exception. After
    ''' failures 1 and 4 the user may cancel or skip to the next row; failures 2 and 3 stop the
    ''' import.
    ''' </summary>
    Private Sub BarButtonItem12_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles BarButtonItem12.ItemClick
        Try
            Dim reR As Boolean = Me.VistaGriglia.CloseEditForm
            Me.VistaGriglia.PostEditor()
            ' Both a table and an image field are required before anything is written.
            If Me.TabellaImmaginiArrivo = "" Then
                MMain.FM.VisualizzaErrore(MMain.NT.TR("SELARRIVALTABLE"))
                Return
            End If
            If Me.CampoImmaginiArrivo = "" Then
                MMain.FM.VisualizzaErrore(MMain.NT.TR("SELFIELDARRIVAL"))
                Return
            End If
            TabellaImmagine = Me.Griglia.DataSource
            Dim righeselez As Boolean = False
            ' Stops at the first live checked row; with none, nothing is imported.
            For Each br As DataRow In TabellaImmagine.Rows
                If (br.RowState <> DataRowState.Deleted And br.RowState <> DataRowState.Detached) Then
                    If br("check") <> True Then
                        Continue For
                    End If
                    righeselez = True
                    Exit For
                End If
            Next
            If righeselez = False Then
                MMain.FM.VisualizzaErrore(MMain.NT.TR("NOIMPORTIMAGE"))
                Return
            End If
            ' Declining leaves the database untouched.
            If MMain.NT.CBOX(MMain.NT.TR("IMPORTIMAGE?"), FMessaggio.TipoPulsanti.SINO, FMessaggio.TipoIcona.Domanda, "OK") = FMessaggio.TipoMessaggio.No Then Return

            ' Filtered on gguid 'X'. It is used only as the table that AggiungiRigaVuota adds new
            ' blank rows to.
            Dim TabDati As DataTable = MMain.NT.Sistema.Tabella("SELECT * FROM " & TabellaImmaginiArrivo & " WHERE gguid='X'")


            Me.Cursor = Cursors.WaitCursor
            ' Rows are handled in grid order, and deleted or detached rows are skipped.
            For Each br As DataRow In TabellaImmagine.Rows
                If (br.RowState <> DataRowState.Deleted And br.RowState <> DataRowState.Detached) Then
                    If br("check") <> True Then Continue For
                    Try
                        ' A new record gets utc, tidc and, when a match field is set, the file's
                        ' valuematch, so a later run matches it.
                        If br("operation") = MMain.NT.TR("NEWRECORD") Then
                            Dim NuovaRiga As DataRow = MMain.DB.AggiungiRigaVuota(MMain.NT.Sistema, TabDati, MMain.Errore)
                            NuovaRiga("utc") = MMain.NT.Sistema.NomeUtente
                            NuovaRiga("tidc") = MMain.NT.NTID()
                            If CampoImmaginiMatch <> "" Then NuovaRiga(CampoImmaginiMatch) = br("valuematch")
                            If Not MMain.DB.SalvaDatiRiga(TabellaImmaginiArrivo, NuovaRiga, MMain.NT.Sistema, MMain.Errore, Nothing, True) Then
                                ' Save failure: OK skips this file, Cancel stops the whole import.
                                MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore + " (" + br("filename") + ") 1")
                                Me.Cursor = Cursors.Default
                                If MMain.NT.CBOX(MMain.Errore.MessaggioErrore + " (" + br("filename") + ") 1", FMessaggio.TipoPulsanti.OKAnnulla, FMessaggio.TipoIcona.Errore, "OK") = FMessaggio.TipoMessaggio.Annulla Then
                                    Return
                                End If
                                Continue For
                            End If

                            ' The image goes onto the gguid of the record just saved.
                            If Not ImportaImmagine(NuovaRiga.Item("gguid"), br.Item("filename")) Then
                                MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore + " (" + br("filename") + ") 2")
                                Me.Cursor = Cursors.Default
                                MMain.NT.CBOX(MMain.Errore.MessaggioErrore + " (" + br("filename") + ") 2", FMessaggio.TipoPulsanti.OKAnnulla, FMessaggio.TipoIcona.Errore, "OK")
                                Return
                            End If
                            br("operation") = MMain.NT.TR("UPDATEIMAGE")
                        End If
                        If br("operation") = MMain.NT.TR("UPDATEIMAGE") Or br("operation") = MMain.NT.TR("LOADIMAGE") Then
                            If Not ImportaImmagine(br.Item("gguid"), br.Item("filename")) Then
                                MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore + " (" + br("filename") + ") 3")
                                Me.Cursor = Cursors.Default
                                MMain.NT.CBOX(MMain.Errore.MessaggioErrore + " (" + br("filename") + ") 3", FMessaggio.TipoPulsanti.OKAnnulla, FMessaggio.TipoIcona.Errore, "OK")
                                Return
                            End If
                            br("operation") = MMain.NT.TR("UPDATEIMAGE")
                        End If
                    Catch ex As Exception
                        ' OK continues with the next file, Cancel stops.
                        If MMain.NT.CBOX(ex.Message + " (" + br("filename") + ") 4", FMessaggio.TipoPulsanti.OKAnnulla, FMessaggio.TipoIcona.Errore, "OK") = FMessaggio.TipoMessaggio.Annulla Then
                            Return
                        End If
                    End Try

                End If
            Next
            Me.Cursor = Cursors.Default
            ' The arrival table's records are refreshed in the main form once the loop ends.
            MMain.FM.ForzaAggiornaAnagrafica(TabellaImmaginiArrivo, MMain.Errore)
            MMain.FM.VisualizzaConferma(MMain.NT.TR("SUCCESIMPORTIMAGE"))
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            MMain.FM.VisualizzaErrore(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Writes one image file onto record GGUID in TabellaImmaginiArrivo. The image field gets JSON
    ''' naming a new file id, the thumb_ column gets a thumbnail, and the fitted image is stored
    ''' under that same id. It returns False with MMain.Errore set on any failure.
    ''' </summary>
    Public Function ImportaImmagine(GGUID As String, PercorsoImmagine As String) As Boolean
        Try
            MMain.Errore.Reset()
            ' The file is read twice, once for the thumbnail and once for the stored copy, so
            ' neither resize affects the other.
            Dim Originale As New Bitmap(PercorsoImmagine)
            Dim NuovaImmagine As Image = MMain.NT.ScalaImmagine(Originale, MMain.NT.Sistema.DimensioneThumb, MMain.NT.Sistema.DimensioneThumb, False)
            ' The original is disposed only when the resize returned a different object.
            If Not Object.ReferenceEquals(NuovaImmagine, Originale) Then Originale.Dispose()
            ' This id is written into the field JSON and used again with InserisciFile, so both
            ' must use the same value.
            Dim IDFILE As String = System.Guid.NewGuid().ToString()

            ' Field value: gguidfile, nomefile and tid as a JSON object.
            Dim Apex As String = Newtonsoft.Json.JsonConvert.SerializeObject(New Dictionary(Of String, String) From {
                    {"gguidfile", IDFILE},
                    {"nomefile", MMain.NT.SmontaPercorso(PercorsoImmagine).NomeFileCompleto},
                    {"tid", MMain.NT.NTID()}})
            ' Field and table names are placed in the statement text directly; only the JSON value
            ' is quoted.
            If Not MMain.NT.Sistema.EseguiSQL("UPDATE " & TabellaImmaginiArrivo & " SET " & CampoImmaginiArrivo & "='" & MMain.NT.CONVAP(Apex) & "',tid=" & MMain.NT.NTID & " WHERE gguid='" & GGUID & "'", MMain.Errore, "IIM", False) Then
                Return False
            End If
            ' The thumbnail, sized to DimensioneThumb on both sides, goes into the column named
            ' thumb_ plus the image field, passed as @f.
            If Not MMain.NT.Sistema.SalvaFile("UPDATE " & TabellaImmaginiArrivo & " SET thumb_" & CampoImmaginiArrivo & "=@f WHERE gguid='" & GGUID & "'", CDati.CTEMPFile.TipoFile.Immagine, NuovaImmagine, GGUID, True, MMain.Errore) Then
                Return False
            End If

            ' The stored copy is fitted to MaxH and MaxW, passed in that order. Both are 0 when
            ' the field defines no limits.
            Dim Originale1 As New Bitmap(PercorsoImmagine)
            Dim NuovaImmagine1 As Image = MMain.NT.AdattaImmagine(Originale1, MaxH, MaxW, False)
            If Not Object.ReferenceEquals(NuovaImmagine1, Originale1) Then Originale1.Dispose()
            ' The fitted image is stored under IDFILE.
            If Not MMain.DB.InserisciFile(MMain.NT.Sistema, TabellaImmaginiArrivo, IDFILE, PercorsoImmagine, NuovaImmagine1, CDati.CTEMPFile.TipoFile.Immagine, MMain.NT.NTID(), MMain.Errore) Then
                Return (False)
            End If
            NuovaImmagine1.Dispose()
        Catch ex As Exception
            ' The exception text goes into MMain.Errore so the caller can show it with the file
            ' name.
            MMain.Errore.MessaggioErrore = ex.Message
            Return False
        End Try
        Return True

    End Function

    Private Sub barButtonItem111_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs)
        Dim br As DataRow = VistaGriglia.GetDataRow(VistaGriglia.FocusedRowHandle)
        If IsNothing(br) Then
            MMain.FM.VisualizzaErrore(MMain.NT.TR("SELIMAGETOIMP"))
        End If
    End Sub

    ''' <summary>
    ''' Cell buttons in the image grid: the button tagged 1 opens the record picker under the
    ''' focused cell, and the one tagged 0 opens the detail of the matched record.
    ''' </summary>
    Private Sub RepositoryItemButtonEdit1_ButtonPressed(sender As Object, e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) Handles RepositoryItemButtonEdit1.ButtonPressed
        Try
            ' Needs an arrival table, which also guarantees that CreaBoxSottoTabella built
            ' BoxSottoTabella.
            If e.Button.Tag = 1 Then
                If TabellaImmaginiArrivo = "" Then
                    MMain.FM.VisualizzaErrore(MMain.NT.TR("SELARRIVALTABLE"))
                    Return
                End If
                ' Cell bounds are turned into screen coordinates so the dropdown opens right below
                ' the cell.
                Dim r As Rectangle = TryCast(VistaGriglia.GetViewInfo(), GridViewInfo).GetGridCellInfo(VistaGriglia.FocusedRowHandle, VistaGriglia.FocusedColumn).Bounds
                BoxSottoTabella.Contenitore.Show(Griglia.PointToScreen(New Point(r.Left, r.Bottom)))
            End If
            ' Opens the linked record, if any.
            If e.Button.Tag = 0 Then
                Dim r As DataRow = VistaGriglia.GetDataRow(VistaGriglia.FocusedRowHandle)
                If IsNothing(r) Then Return
                ' Rows without a matched record (empty gguid) have nothing to open.
                If r.Item("gguid") = "" Then Return

                ' The panel for the arrival table and gguid is created first, then passed again as
                ' a CDettaglioMobile with False.
                Dim pannello As IDettaglio = MMain.FM.AggiungiDettaglioMobile(TabellaImmaginiArrivo, r.Item("gguid"), MMain.Errore)
                MMain.FM.AggiungiDettaglioMobile(CType(pannello, CDettaglioMobile), MMain.Errore, False)

            End If
        Catch ex As Exception
            MMain.FM.VisualizzaErrore(ex.Message)
        End Try
    End Sub
End Class
