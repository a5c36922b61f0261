' Connects a DevExpress grid view inside the CTabella user control to the field descriptors kept
' in each column's Tag (CDati.CCampoControllo) and to the table catalogue cached in
' DB.ElencoTabelleDB. When the user moves, hides or sorts columns, the handlers copy the new state
' into the descriptors, mirror it into the catalogue and save the user's grid layout. When list
' editors change, they write values into the focused DataRow, set its "NN" column to True and call
' CambioValoriRiga. BloccaRiordinoColonne must be raised while ApplicaParametri reshapes columns
' so that persistence stays quiet. Errore is shared by all calls to receive failure messages.
Imports DevExpress.XtraEditors
Imports DevExpress.Utils
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraEditors.Repository
Imports Newtonsoft.Json.Linq
Imports DevExpress.XtraEditors.Controls

Partial Friend Class CTabella
    Inherits System.Windows.Forms.UserControl
    Implements IControlloCampo

    ''' <summary>
    ''' A column with VisibleIndex -1 has been hidden. Only its own descriptor and catalogue entry
    ''' are updated, and nothing goes through SalvaCampo. Any other move rescans every column, then
    ''' saves the layout and raises RiordinateColonne. Exceptions are swallowed, so a failure part
    ''' way leaves the remaining columns unsaved and the event unraised.
    ''' </summary>
    Private Sub VistaGriglia_ColumnPositionChanged(sender As Object, e As EventArgs) Handles VistaGriglia.ColumnPositionChanged
        Try
            ' ApplicaParametri holds this flag True while it sets widths and appearance, so those
            ' changes are not persisted as user reordering.
            If BloccaRiordinoColonne = True Then Exit Sub
            Dim Colonna As GridColumn = CType(sender, GridColumn)
            If IsNothing(Colonna.Tag) Then Exit Sub
            ' Columns whose descriptor has no table name are treated as unbound and never
            ' persisted.
            If CType(Colonna.Tag, CDati.CCampoControllo).NomeTabella = "" Then Exit Sub

            If Colonna.VisibleIndex = -1 Then
                Dim Campo As CDati.CCampoControllo
                Campo = CType(Colonna.Tag, CDati.CCampoControllo)
                Campo.VisualizzaColonna = False
                ' Catalogue keys are the system name and table name joined by "|". The "ind" field
                ' is never mirrored into the catalogue.
                If DB.ElencoTabelleDB.ContainsKey(NT.Sistema.NomeSistema & "|" & Campo.NomeTabella) And Campo.NomeCampo <> "ind" Then
                    DB.ElencoTabelleDB(NT.Sistema.NomeSistema & "|" & Campo.NomeTabella).Campi(Campo.NomeCampo).VisualizzaColonna = Campo.VisualizzaColonna
                    DB.ElencoTabelleDB(NT.Sistema.NomeSistema & "|" & Campo.NomeTabella).Campi(Campo.NomeCampo).IndiceColonna = Campo.IndiceColonna
                    DB.ElencoTabelleDB(NT.Sistema.NomeSistema & "|" & Campo.NomeTabella).Campi(Campo.NomeCampo).Ordinamento = Campo.Ordinamento
                End If
            Else
                For Each Colonna2 As GridColumn In VistaGriglia.Columns
                    Dim Campo As CDati.CCampoControllo = CType(Colonna2.Tag, CDati.CCampoControllo)
                    If IsNothing(Campo) Then Continue For
                    ' A column is processed when its visible position no longer matches the stored
                    ' IndiceColonna, and the moved column is always processed. Example: dragging a
                    ' column from position 3 to 1 shifts the columns at 1 and 2 to 2 and 3, so
                    ' three descriptors are saved.
                    If Colonna2.VisibleIndex <> Campo.IndiceColonna Or Colonna2.FieldName = Colonna.FieldName Then
                        If Colonna2.VisibleIndex = -1 Then
                            Campo.VisualizzaColonna = False
                        Else
                            Campo.IndiceColonna = Colonna2.VisibleIndex
                            Campo.VisualizzaColonna = True
                        End If
                        If Not DB.SalvaCampo(Campo, NT.Sistema, Errore) Then
                            FM.VisualizzaErrore(Errore.MessaggioErrore)
                        End If
                        ' The sync entry key is "*" followed by table and field joined by "|", and
                        ' it is queued for every processed column even when SalvaCampo failed.
                        DB.SalvainSyncBOX(NT.Sistema, "so_fields", "*" & Campo.NomeTabella & "|" & Campo.NomeCampo, 0)
                        If DB.ElencoTabelleDB.ContainsKey(NT.Sistema.NomeSistema & "|" & Campo.NomeTabella) And Campo.NomeCampo <> "ind" Then
                            DB.ElencoTabelleDB(NT.Sistema.NomeSistema & "|" & Campo.NomeTabella).Campi(Campo.NomeCampo).VisualizzaColonna = Campo.VisualizzaColonna
                            DB.ElencoTabelleDB(NT.Sistema.NomeSistema & "|" & Campo.NomeTabella).Campi(Campo.NomeCampo).IndiceColonna = Campo.IndiceColonna
                            DB.ElencoTabelleDB(NT.Sistema.NomeSistema & "|" & Campo.NomeTabella).Campi(Campo.NomeCampo).Ordinamento = Campo.Ordinamento
                        End If
                    End If
                Next
            End If

            ' The layout is saved after either branch, and its error is shown only when FM exists.
            If Not SalvaFormaGrigliaUtente(Errore) Then
                If Not IsNothing(FM) Then FM.VisualizzaErrore(Errore.MessaggioErrore)
            End If

            RaiseEvent RiordinateColonne(Me)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Scans handles 0 to RowCount-1 and focuses the first handle whose DataRow equals Riga. If the
    ''' row is not among the view's rows, for example because it is filtered out, focus is left
    ''' unchanged.
    ''' </summary>
    Public Sub MettiAFuocoRiga(ByVal Riga As DataRow)
        For x = 0 To VistaGriglia.RowCount - 1
            If VistaGriglia.GetDataRow(x).Equals(Riga) Then
                VistaGriglia.FocusedRowHandle = x
                Exit Sub
            End If
        Next
    End Sub


    Private Sub VistaGriglia_FocusedRowChanged(sender As Object, e As DevExpress.XtraGrid.Views.Base.FocusedRowChangedEventArgs) Handles VistaGriglia.FocusedRowChanged
        ' When the focused handle is not a data row, GetDataRow gives Nothing and CambioFocusRiga
        ' is still raised with it.
        Dim Riga As DataRow = VistaGriglia.GetDataRow(VistaGriglia.FocusedRowHandle)
        RaiseEvent CambioFocusRiga(Me, Riga)
    End Sub


    ''' <summary>
    ''' Stores the check state as 0 or 1 in the focused column's field: an EditValue equal to 0
    ''' becomes 0 and anything else becomes 1. It then sets "NN" to True and passes the column's
    ''' descriptor to CambioValoriRiga. Nothing happens when no data row is focused.
    ''' </summary>
    Public Sub CambioValoreCheck(sender As Object, e As EventArgs)
        Dim Riga As DataRow = VistaGriglia.GetDataRow(VistaGriglia.FocusedRowHandle)
        If IsNothing(Riga) = False Then
            If CType(sender, CheckEdit).EditValue = 0 Then
                Riga(VistaGriglia.FocusedColumn.FieldName) = 0
            Else
                Riga(VistaGriglia.FocusedColumn.FieldName) = 1
            End If
            Riga("NN") = True
            CambioValoriRiga(CType(VistaGriglia.FocusedColumn.Tag, CDati.CCampoControllo), Riga, True)

        End If
    End Sub

    ''' <summary>
    ''' Only the editor button with index 1 opens FEditorElenco for the focused column's field. If
    ''' the list was saved, options are reloaded through DB.RecuperaElenco using the field's "glist"
    ''' parameter, and the column's repository items are rebuilt.
    ''' </summary>
    Public Sub BottoneElenco(sender As Object, e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs)
        If e.Button.Index = 1 Then
            Dim Campo As CDati.CCampoControllo = CType(VistaGriglia.FocusedColumn.Tag, CDati.CCampoControllo)

            Dim Riga As DataRow = VistaGriglia.GetDataRow(VistaGriglia.FocusedRowHandle)

            Dim FE As New FEditorElenco
            FE.Campo = Campo
            FE.ShowDialog()
            If FE.ElencoSalvato Then
                VistaGriglia.BeginDataUpdate()
                Try
                ' The current cell value is captured before the items are cleared. It is an empty
                ' string when no data row is focused.
                Dim VecchioValore As String = If(IsNothing(Riga), "", Riga(Campo.NomeCampo).ToString)
                Dim TrovatoVecchioValore As Boolean = False
                If Campo.TipoCampo = CDati.TipoCampo.Elenco Or Campo.TipoCampo = CDati.TipoCampo.ElencoCheck Then
                    Dim ComboColonna As RepositoryItemComboBox = VistaGriglia.FocusedColumn.ColumnEdit
                    ComboColonna.Items.Clear()
                    Dim ElencoOpzioni As List(Of Dictionary(Of String, Object))
                    ElencoOpzioni = DB.RecuperaElenco(CType(Campo.Parametri("glist"), String), NT.Sistema, Errore)
                    For Each OValue In ElencoOpzioni
                        If OValue("v").ToString = VecchioValore Then
                            TrovatoVecchioValore = True
                        End If
                        ComboColonna.Items.Add(OValue("v").ToString)
                    Next
                    ' The old value is written back only if it still appears among the reloaded
                    ' options. Otherwise the row is left untouched.
                    If TrovatoVecchioValore = True AndAlso Not IsNothing(Riga) Then
                        Riga(Campo.NomeCampo) = VecchioValore
                    End If

                    ' For plain lists "NN" is set whether or not the old value survived.
                    If Not IsNothing(Riga) Then Riga("NN") = True
                ElseIf Campo.TipoCampo = CDati.TipoCampo.ElencoStati Then

                    ' State lists use an image combo: each option shows a 16x16 square in
                    ' FM.ElencoImmagini keyed "table|field|value".
                    Dim ComboColonna As RepositoryItemImageComboBox = VistaGriglia.FocusedColumn.ColumnEdit
                    TrovatoVecchioValore = False

                    ' se di questo campo già ho una lista immagini lo rimuovo
                    For Each Opzione As ImageComboBoxItem In ComboColonna.Items
                        ' For each existing option, every image keyed by its description is
                        ' removed. The key scan restarts after each removal because the Keys
                        ' collection is modified. The While loop ends only after a full pass finds
                        ' no match.
                        TrovatoVecchioValore = True
                        While TrovatoVecchioValore
                            TrovatoVecchioValore = False
                            For Each ChiavEImage As String In FM.ElencoImmagini.Images.Keys
                                If ChiavEImage = Campo.NomeTabella & "|" & Campo.NomeCampo & "|" & Opzione.Description Then
                                    FM.ElencoImmagini.Images.RemoveByName(ChiavEImage)
                                    TrovatoVecchioValore = True
                                    Exit For
                                End If
                            Next
                        End While
                    Next

                    ' The items are cleared only after the image cleanup, because their
                    ' descriptions are needed to build the keys.
                    ComboColonna.Items.Clear()

                    TrovatoVecchioValore = False
                    Dim ElencoOpzioni As List(Of Dictionary(Of String, Object))
                    ElencoOpzioni = DB.RecuperaElenco(CType(Campo.Parametri("glist"), String), NT.Sistema, Errore)
                    For Each ValoriOpzioni In ElencoOpzioni

                        Dim ValoreChiave As String = Campo.NomeTabella & "|" & Campo.NomeCampo & "|" & ValoriOpzioni("v").ToString

                        ' NumIcona ends as the position of the last key equal to ValoreChiave.
                        ' When none matches, i ends equal to the number of images in the list.
                        Dim NumIcona As Integer = -1
                        Dim i As Integer = 0
                        For Each KiavEIcona As String In FM.ElencoImmagini.Images.Keys
                            If KiavEIcona = ValoreChiave Then
                                NumIcona = i
                            End If
                            i += 1
                        Next

                        Dim Opzione As New ImageComboBoxItem

                        Opzione.Description = ValoriOpzioni("v").ToString
                        ' NT.COLORE converts the option's stored "c" value into the fill colour.
                        Dim ColoreImage As Color = NT.COLORE(ValoriOpzioni("c"))

                        ' A missing image is appended at the end of the list, so its index is the
                        ' count before adding, which is i. Example: with 5 images and no match, i
                        ' is 5 and the new square gets ImageIndex 5.
                        If NumIcona = -1 Then
                            Dim Immagine As New Bitmap(16, 16)
                            Dim GrafDaImage As Graphics
                            GrafDaImage = Graphics.FromImage(Immagine)
                            Using PennelloColore = New SolidBrush(ColoreImage)
                                ' The fill starts at 1,1, so the top row and left column of the
                                ' new bitmap keep their initial transparent pixels.
                                GrafDaImage.FillRectangle(PennelloColore, 1, 1, 16, 16)
                            End Using
                            GrafDaImage.Dispose()
                            FM.ElencoImmagini.AddImage(Immagine, ValoreChiave)
                            Opzione.ImageIndex = i
                        Else
                            Opzione.ImageIndex = NumIcona
                        End If

                        Opzione.Value = ValoriOpzioni("v").ToString
                        ' Description and Value both hold the option's "v" text, so the old value
                        ' is compared against either.
                        If Opzione.Description = VecchioValore Then
                            TrovatoVecchioValore = True
                        End If
                        ComboColonna.Items.Add(Opzione)

                    Next

                    If TrovatoVecchioValore = True AndAlso Not IsNothing(Riga) Then
                        Riga(Campo.NomeCampo) = VecchioValore
                    End If

                End If
                Finally
                ' EndDataUpdate runs in Finally so the grid is released even if reloading the list
                ' throws.
                VistaGriglia.EndDataUpdate()
                End Try

            End If
        End If

    End Sub

    ''' <summary>
    ''' Generic change handler for repository editors on the focused row. "NN" is set before the
    ''' editor type is checked, so any sender marks the row. Check editors store 0 or 1. Combo
    ''' editors store a string EditValue directly.
    ''' </summary>
    Public Sub CambioValoreRepository(sender As Object, e As EventArgs)
        Dim Riga As DataRow = VistaGriglia.GetDataRow(VistaGriglia.FocusedRowHandle)
        If IsNothing(Riga) = False Then
            Riga("NN") = True

            If TypeOf (sender) Is CheckEdit Then
                If CType(sender, CheckEdit).EditValue = 0 Then
                    Riga(VistaGriglia.FocusedColumn.FieldName) = 0
                Else
                    Riga(VistaGriglia.FocusedColumn.FieldName) = 1
                End If
                CambioValoriRiga(CType(VistaGriglia.FocusedColumn.Tag, CDati.CCampoControllo), Riga, True)
            End If
            If TypeOf (sender) Is ComboBoxEdit Then
                Dim Combo As ComboBoxEdit = CType(sender, ComboBoxEdit)
                If TypeOf Combo.EditValue Is String Then
                    Riga(VistaGriglia.FocusedColumn.FieldName) = Combo.EditValue
                    CambioValoriRiga(CType(VistaGriglia.FocusedColumn.Tag, CDati.CCampoControllo), Riga, True)
                Else
                    ' A non-string combo value is read late-bound through its descrizione and
                    ' valore members. The description goes through the view first, then valore is
                    ' written to the same field of the DataRow.
                    VistaGriglia.SetRowCellValue(VistaGriglia.FocusedRowHandle, VistaGriglia.FocusedColumn, Combo.EditValue.descrizione)
                    Riga(VistaGriglia.FocusedColumn.FieldName) = Combo.EditValue.valore
                    CambioValoriRiga(CType(VistaGriglia.FocusedColumn.Tag, CDati.CCampoControllo), Riga, True)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Maps each selected row handle to its DataRow in selection order. The list is empty when
    ''' nothing is selected.
    ''' </summary>
    Public Function RigheSelezionate() As List(Of DataRow)
        Dim Ritorno As New List(Of DataRow)
        Dim RigaSelezionata As Integer = 0
        Dim Righe() As Integer = VistaGriglia.GetSelectedRows
        For Each RigaSelezionata In Righe
            Ritorno.Add(VistaGriglia.GetDataRow(RigaSelezionata))
        Next
        Return Ritorno
    End Function


    ''' <summary>
    ''' Raises the same DoppioClickRiga event as a grid double-click, but for the focused row.
    ''' Nothing happens when no data row is focused.
    ''' </summary>
    Public Sub DoppioClickRepository()
        Dim Riga As DataRow = VistaGriglia.GetDataRow(VistaGriglia.FocusedRowHandle)
        If IsNothing(Riga) = False Then
            RaiseEvent DoppioClickRiga(Me, Riga)
        End If
    End Sub

    ''' <summary>
    ''' Hit-tests the double-click location. Only a left-button double-click on a cell of a row
    ''' other than the auto-filter row, which resolves to a DataRow, raises DoppioClickRiga.
    ''' </summary>
    Private Sub VistaGriglia_DoubleClick(sender As Object, e As EventArgs) Handles VistaGriglia.DoubleClick
        Dim E2 As DXMouseEventArgs = CType(e, DXMouseEventArgs)
        Dim Vista As DevExpress.XtraGrid.Views.Grid.GridView
        Vista = CType(sender, DevExpress.XtraGrid.Views.Grid.GridView)
        Dim Info As DevExpress.XtraGrid.Views.Grid.ViewInfo.GridHitInfo
        Info = Vista.CalcHitInfo(E2.Location)
        If Info.InRowCell Then
            If E2.Button = MouseButtons.Left Then
                If VistaGriglia.IsFilterRow(Info.RowHandle) = True Then Exit Sub
                Dim Riga As DataRow = CType(sender, DevExpress.XtraGrid.Views.Grid.GridView).GetDataRow(Info.RowHandle)
                If IsNothing(Riga) = False Then
                    RaiseEvent DoppioClickRiga(Me, Riga)
                End If

            End If
        End If
        Info = Nothing
    End Sub

    ''' <summary>
    ''' Applies a saved grid shape from JSON. "AW" equal to 1 turns on column auto-width. "HR" sets
    ''' the row height. Each entry of "CO" is matched by "NC" against the descriptor's field name
    ''' and sets width ("W"), text colour ("CT"), cell colour ("CS") and font ("F"). A missing key
    ''' throws, and the Finally still clears BloccaRiordinoColonne.
    ''' </summary>
    Sub ApplicaParametri(ByVal Parametri As JObject)
        BloccaRiordinoColonne = True
        Try
        If Parametri("AW").ToObject(Of Integer) = 1 Then
            VistaGriglia.OptionsView.ColumnAutoWidth = True
        Else
            VistaGriglia.OptionsView.ColumnAutoWidth = False
        End If
        VistaGriglia.RowHeight = Parametri("HR").ToObject(Of Integer)
        Dim Colonne As JArray = CType(Parametri("CO"), JArray)
        For Each Colonna As JObject In Colonne
            For Each Colonna2 As GridColumn In VistaGriglia.Columns
                If Colonna("NC").ToString = CType(Colonna2.Tag, CDati.CCampoControllo).NomeCampo Then
                    Colonna2.Width = Colonna("W").ToObject(Of Integer)
                    Colonna2.AppearanceCell.ForeColor = NT.COLORE(Colonna("CT").ToObject(Of Integer))
                    Colonna2.AppearanceCell.BackColor = NT.COLORE(Colonna("CS").ToObject(Of Integer))
                    Colonna2.AppearanceCell.Font = NT.CARATTERE(CType(Colonna("F"), JObject))
                End If
            Next
        Next
        Finally
        BloccaRiordinoColonne = False
        End Try
    End Sub

    ''' <summary>
    ''' Redraws the rows selected after the change so their appearance is recomputed. Rows that were
    ''' just deselected are not refreshed here.
    ''' </summary>
    Private Sub VistaGriglia_SelectionChanged(sender As Object, e As DevExpress.Data.SelectionChangedEventArgs) Handles VistaGriglia.SelectionChanged
        Dim Riga As Integer
        Dim Righe() As Integer = VistaGriglia.GetSelectedRows()
        For Each Riga In Righe
            VistaGriglia.RefreshRow(Riga)
        Next


    End Sub

    Private Sub VistaGriglia_ColumnFilterChanged(sender As Object, e As EventArgs) Handles VistaGriglia.ColumnFilterChanged
        RaiseEvent ColonneFiltrate()
    End Sub


    ''' <summary>
    ''' Runs only when ColonnaAttuale has a descriptor bound to a table. The loop then copies every
    ''' tagged column's SortOrder, ColonnaAttuale included, into its descriptor and the catalogue,
    ''' and saves the user layout.
    ''' </summary>
    Private Sub VistaGriglia_EndSorting(sender As Object, e As EventArgs) Handles VistaGriglia.EndSorting
        If IsNothing(ColonnaAttuale) = False Then
            If IsNothing(ColonnaAttuale.Tag) = False Then
                If CType(ColonnaAttuale.Tag, CDati.CCampoControllo).NomeTabella <> "" Then
                    Dim Campo As CDati.CCampoControllo
                    Campo = ColonnaAttuale.Tag
                    Campo.Ordinamento = ColonnaAttuale.SortOrder

                    For Each Colonna As GridColumn In VistaGriglia.Columns
                        If IsNothing(Colonna.Tag) Then Continue For
                        Campo = Colonna.Tag
                        Campo.Ordinamento = Colonna.SortOrder
                        If DB.ElencoTabelleDB.ContainsKey(NT.Sistema.NomeSistema & "|" & Campo.NomeTabella) And Campo.NomeCampo <> "ind" Then
                            DB.ElencoTabelleDB(NT.Sistema.NomeSistema & "|" & Campo.NomeTabella).Campi(Campo.NomeCampo).Ordinamento = Campo.Ordinamento
                        End If
                    Next

                    If Not SalvaFormaGrigliaUtente(Errore) Then
                        If Not IsNothing(FM) Then FM.VisualizzaErrore(Errore.MessaggioErrore)
                    End If

                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Write-only: applies one background colour to the control and its four container panels
    ''' together.
    ''' </summary>
    Public WriteOnly Property Sfondo As Color
        Set(value As Color)
            BackColor = value
            TableLayoutPanel1.BackColor = value
            TableLayoutPanel2.BackColor = value
            BottoniSecondari.BackColor = value
            PannelloBottoni.BackColor = value
        End Set
    End Property

    Private Sub Griglia_Click(sender As Object, e As EventArgs) Handles Griglia.Click

    End Sub

    ''' <summary>
    ''' Enter with non-empty text passes that text to LetturaCodiceBarre. The box is not cleared
    ''' here.
    ''' </summary>
    Private Sub TextEdit1_KeyDown(sender As Object, e As KeyEventArgs) Handles TextEdit1.KeyDown
        If e.KeyCode = Keys.Enter And TextEdit1.Text <> "" Then
            LetturaCodiceBarre(TextEdit1.Text)
        End If
    End Sub


End Class
