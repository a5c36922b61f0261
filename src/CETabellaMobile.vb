' A user control that shows one database table's layout as a one-row grid, where every column
' holds an edit icon instead of data, so the user can rename, recolour, resize, reorder and hide
' that table's fields. Setting NomeTabella reads the table parameters and field definitions, then
' builds one grid column per displayable field, with the field's CCampo object stored in the
' column's Tag. Width, position and visibility changes are saved and queued for sync as soon as
' they happen. Label, colour and parameter edits from the cell popup only collect fields in
' CampiModificati until Salva writes them, after first passing the current so_fields rows to
' SalvaPacchettoRewind.
Partial Class CETabellaMobile
    Inherits UserControl

    ''' <summary>
    ''' Filled by the NomeTabella setter, keyed by field name, with only the fields that got a grid
    ''' column, including columns hidden because viewcolumn is 0.
    ''' </summary>
    Public Property ElencoCampi As Dictionary(Of String, CDati.CCampo)
    Public Property EtichettaTabella As String = ""
    Public Property ParametriTabella As Dictionary(Of String, Object)
    ''' <summary>
    ''' Fields edited through the popup but not yet written, keyed by NomeCampo. The ContainsKey
    ''' checks keep each field in it only once. Salva empties it only after every field is saved.
    ''' </summary>
    Public CampiModificati As New Dictionary(Of String, CDati.CCampo)

    ''' <summary>
    ''' Returns False at the first failing SalvaCampo and leaves CampiModificati untouched, so a
    ''' later call resends every pending field. Any exception is reported in errore as E183.
    ''' </summary>
    Public Function Salva(ByRef errore As CPocketSell.CErrore) As Boolean
        errore.Reset()
        Try
            ' The keys are copied once, and both the snapshot loop and the save loop walk this
            ' same list.
            Dim campimodificatilist As New List(Of String)(CampiModificati.Keys)
            If campimodificatilist.Count > 0 Then
                Dim risposta As New Dictionary(Of String, Object)
                ' "fields" receives one dictionary per matching so_fields row, mapping each column
                ' name to its value after ControllaNull.
                risposta.Add("fields", New List(Of Object))

                Dim listacampi As String = ""
                For Each chiave As String In campimodificatilist

                    Dim campo = CampiModificati(chiave)

                    ' For fields A and B of table T this builds "T-A,T-B,". The trailing comma is
                    ' cut later.
                    listacampi &= campo.NomeTabella & "-" & campo.NomeCampo & ","

                    ' Single quotes in the names are doubled so they stay inside the SQL string
                    ' literals.
                    Dim tabefield As DataTable = MMain.NT.Sistema.Tabella("SELECT * FROM so_fields where tablename='" & Replace(campo.NomeTabella, "'", "''") & "' AND fieldname='" & Replace(campo.NomeCampo, "'", "''") & "'")

                    For Each rowfield As DataRow In tabefield.Rows
                        Dim percampo As New Dictionary(Of String, Object)
                        For Each column As DataColumn In tabefield.Columns
                            percampo.Add(column.ColumnName, MMain.DB.ControllaNull(column, rowfield(column.ColumnName)))
                        Next
                        risposta("fields").Add(percampo)
                    Next
                Next

                ' Safe because Count > 0 guarantees at least one append. For example, "T-A,T-B,"
                ' of length 8 becomes "T-A,T-B".
                listacampi = Mid(listacampi, 1, Len(listacampi) - 1)

                ' The rows captured above reflect so_fields before SalvaCampo overwrites them
                ' below. The TR text plus the field list serves as the package description.
                MMain.NT.SalvaPacchettoRewind(MMain.NT.Sistema, risposta, MMain.NT.TR("MODIFYFIELD2") & " (" & listacampi & ")", errore)

            End If

            ' With no pending fields this loop does nothing and the function returns True.
            For Each chiave As String In campimodificatilist
                If Not MMain.DB.SalvaCampo(CampiModificati(chiave), MMain.NT.Sistema, errore, False, False, False) Then
                    Return False
                Else
                    ' The sync key has the form "*table|field", the same shape the column handlers
                    ' below use.
                    MMain.DB.SalvainSyncBOX(MMain.NT.Sistema, "so_fields", "*" & CampiModificati(chiave).NomeTabella & "|" & CampiModificati(chiave).NomeCampo, 0)
                End If

            Next

            ' Reached only when every field saved, so a failure keeps the whole pending set.
            CampiModificati.Clear()

        Catch ex As Exception
            errore.CodiceErrore = "E183"
            errore.MessaggioErrore = ex.Message
            Return False
        End Try

        Return True
    End Function

    Public PaginaTAB As DevExpress.XtraTab.XtraTabPage = Nothing

    Private _NomeTabella As String = ""
    ''' <summary>
    ''' Nothing is ignored entirely. An empty string is stored but triggers no rebuild. Any other
    ''' value rebuilds the columns and ElencoCampi from the database.
    ''' </summary>
    Public Property NomeTabella As String
        Get
            Return _NomeTabella
        End Get
        Set(value As String)
            If Not IsNothing(value) Then
                _NomeTabella = value

                If _NomeTabella <> "" Then

                    ' Each path out of this block calls EndDataUpdate, either the early exit below
                    ' or the call after the Try, so the view is never left locked.
                    VistaGriglia.BeginDataUpdate()

                    Try

                        ' Reset before the lookup, so an unknown table leaves ElencoCampi empty
                        ' while the old grid columns remain.
                        _ElencoCampi = New Dictionary(Of String, CDati.CCampo)

                        Dim tabetabelle As DataTable = MMain.NT.Sistema.Tabella("SELECT tablelabel,[param] FROM so_tables WHERE tablename='" & Replace(_NomeTabella, "'", "''") & "' AND eli=0")
                        ' No active so_tables row: the grid is left as it was.
                        If tabetabelle.Rows.Count = 0 Then
                            VistaGriglia.EndDataUpdate()
                            Exit Property
                        End If
                        'LEGGO PARAMETRI TABELLA
                        _ParametriTabella = MMain.NT.ConvertiInDizionario(tabetabelle.Rows(0).Item("param"))

                        ' Missing parameters default to AW = 1. The ContainsKey branch below then
                        ' switches auto width on.
                        If IsNothing(_ParametriTabella) Then
                            _ParametriTabella = New Dictionary(Of String, Object)
                            _ParametriTabella.Add("AW", 1)
                        End If

                        If _ParametriTabella.ContainsKey("AW") Then
                            If _ParametriTabella("AW") = 1 Then
                                VistaGriglia.OptionsView.ColumnAutoWidth = True
                            Else
                                VistaGriglia.OptionsView.ColumnAutoWidth = False
                            End If
                        Else
                            ' AW absent from stored parameters: the default 1 is added, but the
                            ' view's current ColumnAutoWidth is left as it is.
                            _ParametriTabella.Add("AW", 1)
                        End If

                        _EtichettaTabella = tabetabelle.Rows(0).Item("tablelabel")

                        'VUOTO PER OTTENERE SOLO LE COLONNE
                        Dim tabe As DataTable = MMain.NT.Sistema.Tabella("SELECT * FROM " & _NomeTabella & " WHERE gguidp='' AND eli=0")
                        ' The query is used only for its column schema; any rows returned are
                        ' discarded.
                        tabe.Rows.Clear()
                        ' Columns are typed Object so each cell can hold a bitmap rather than the
                        ' source column's type.
                        Dim datatable As New DataTable
                        For Each column As DataColumn In tabe.Columns
                            Dim cc As New DataColumn
                            cc.ColumnName = column.ColumnName
                            cc.DataType = Type.GetType("System.Object")
                            datatable.Columns.Add(cc)
                        Next
                        ' The single row puts the edit icon in every cell. It is the only row the
                        ' grid ever shows.
                        Dim riga As DataRow = datatable.NewRow
                        For Each column As DataColumn In tabe.Columns
                            riga(column.ColumnName) = My.Resources.Resources.edit18_black
                        Next
                        datatable.Rows.Add(riga)
                        Griglia.DataSource = datatable
                        ' Removes any columns from the previous table before the field columns are
                        ' added by hand.
                        VistaGriglia.Columns.Clear()

                        ' Entries are matched below as "table|field", so fields defined in
                        ' so_fields but absent from this list get no column.
                        Dim elenco = MMain.NT.Sistema.ElencoCampiEffettivi(_NomeTabella)

                        Dim campi As DataTable = MMain.NT.Sistema.Tabella("SELECT * FROM so_fields WHERE tablename='" & Replace(_NomeTabella, "'", "''") & "' AND eli=0 ORDER BY columnindex")
                        For Each record As DataRow In campi.Rows
                            ' Only displayable fields that exist in the table get a column.
                            ' Separator and button fields never do.
                            If elenco.Contains(_NomeTabella & "|" & record("fieldname")) And
                                MMain.NT.NPER(record("displayable")) And
                                record("fieldtype") <> CDati.TipoCampo.Separatore And
                                record("fieldtype") <> CDati.TipoCampo.Pulsante Then


                                Dim c As CDati.CCampo = MMain.DB.CreaCCampo(record)
                                Dim colonna As New DevExpress.XtraGrid.Columns.GridColumn

                                ' A duplicate fieldname makes Add throw. The catch reports it and
                                ' no further columns are added.
                                _ElencoCampi.Add(c.NomeCampo, c)

                                ' Two-line header, for example "Price" above "[price]". The header
                                ' word wrap lets both lines show.
                                colonna.Caption = c.EtichettaCampo2 & vbCrLf & "[" & c.NomeCampo & "]"
                                colonna.FieldName = c.NomeCampo
                                colonna.Tag = c
                                colonna.Width = c.LarghezzaColonna
                                colonna.AppearanceHeader.Options.UseTextOptions = True
                                colonna.AppearanceHeader.TextOptions.WordWrap = DevExpress.Utils.WordWrap.Wrap
                                ' Appended in columnindex order, so the first added field gets
                                ' VisibleIndex 0, the next 1, and so on.
                                colonna.VisibleIndex = VistaGriglia.Columns.Count

                                colonna.AppearanceCell.Options.UseForeColor = True
                                colonna.AppearanceCell.Options.UseBackColor = True
                                ' Stile holds colours under CCS for background and CCT for text,
                                ' converted by COLORE.
                                colonna.AppearanceCell.BackColor = MMain.NT.COLORE(c.Stile("CCS"))
                                colonna.AppearanceCell.ForeColor = MMain.NT.COLORE(c.Stile("CCT"))
                                colonna.AppearanceHeader.Options.UseTextOptions = True
                                colonna.AppearanceHeader.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Center
                                colonna.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
                                colonna.AppearanceHeader.TextOptions.WordWrap = DevExpress.Utils.WordWrap.Wrap
                                ' Cells are read-only picture editors. Clicks are handled by
                                ' MouseDown, which opens the field popup.
                                colonna.OptionsColumn.AllowEdit = False
                                colonna.ColumnEdit = RepositoryItemPictureEdit1
                                ' Hidden columns stay in the grid so the column chooser can show
                                ' them again.
                                If record("viewcolumn") = 0 Then colonna.Visible = False
                                VistaGriglia.Columns.Add(colonna)
                            End If
                        Next


                    Catch ex As Exception
                        MMain.FM.VisualizzaErrore(ex.Message)
                    End Try

                    VistaGriglia.EndDataUpdate()
                End If

            End If
        End Set
    End Property

    Private _Dettaglio As CEDettaglioMobile
    Public Property Dettaglio As CEDettaglioMobile
        Get
            Return _Dettaglio
        End Get
        Set(value As CEDettaglioMobile)
            _Dettaglio = value
        End Set
    End Property

    ''' <summary>
    ''' The sender is cast to a grid column. A column dragged out of view only has its visibility
    ''' saved. Any other move renumbers and saves every column.
    ''' </summary>
    Private Sub VistaGriglia_ColumnPositionChanged(sender As Object, e As EventArgs) Handles VistaGriglia.ColumnPositionChanged

        Dim colonna As DevExpress.XtraGrid.Columns.GridColumn = CType(sender, DevExpress.XtraGrid.Columns.GridColumn)

        'NASCONDE UNA COLONNA
        If colonna.VisibleIndex = -1 Then
            Dim C As CDati.CCampo = colonna.Tag
            C.VisualizzaColonna = False
            If Not MMain.DB.SalvaCampo(C, MMain.NT.Sistema, MMain.Errore, False, False, False) Then
                MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
            End If
            MMain.DB.SalvainSyncBOX(MMain.NT.Sistema, "so_fields", "*" & C.NomeTabella & "|" & C.NomeCampo, 0)

        Else
            Dim quante As Integer = 0
            ' Slot 0 stays Nothing, and columns are stored from index 1. That is why both loops
            ' below start at 1. Three columns give slots 0 to 3.
            Dim listacolonne(quante) As DevExpress.XtraGrid.Columns.GridColumn
            For Each gc As DevExpress.XtraGrid.Columns.GridColumn In VistaGriglia.Columns
                quante = UBound(listacolonne) + 1
                ReDim Preserve listacolonne(quante)
                listacolonne(quante) = gc
            Next

            ' This double loop swaps whenever item X's VisibleIndex is lower than item Y's, which
            ' leaves the array in ascending VisibleIndex order. For example, indexes 2, -1, 0
            ' become -1, 0, 2, so hidden columns come first.
            For X As Integer = 1 To UBound(listacolonne)
                For Y As Integer = 1 To UBound(listacolonne)
                    If listacolonne(X).VisibleIndex < listacolonne(Y).VisibleIndex Then
                        Dim colonnatemp As DevExpress.XtraGrid.Columns.GridColumn = listacolonne(X)
                        listacolonne(X) = listacolonne(Y)
                        listacolonne(Y) = colonnatemp
                    End If
                Next
            Next

            ' Columns get IndiceColonna 1, 11, 21 and so on in sorted order. Hidden columns take
            ' the lowest numbers but keep their VisualizzaColonna value.
            Dim indice As Integer = 1
            For X As Integer = 1 To UBound(listacolonne)
                Dim C As CDati.CCampo = listacolonne(X).Tag

                C.IndiceColonna = indice
                If listacolonne(X).VisibleIndex <> -1 Then
                    C.VisualizzaColonna = True
                End If
                indice += 10

                ' Each column is saved and queued for sync separately. A failure is shown but does
                ' not stop the loop.
                If Not MMain.DB.SalvaCampo(C, MMain.NT.Sistema, MMain.Errore, False, False, False) Then
                    MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                End If
                MMain.DB.SalvainSyncBOX(MMain.NT.Sistema, "so_fields", "*" & C.NomeTabella & "|" & C.NomeCampo, 0)
            Next
        End If

        EliminaGrigliaUtente()

    End Sub

    Private Sub EliminaGrigliaUtente()
    End Sub

    ''' <summary>
    ''' A resize is saved and queued at once, not deferred to Salva.
    ''' </summary>
    Private Sub VistaGriglia_ColumnWidthChanged(sender As Object, e As DevExpress.XtraGrid.Views.Base.ColumnEventArgs) Handles VistaGriglia.ColumnWidthChanged

        Dim C As CDati.CCampo = e.Column.Tag
        C.LarghezzaColonna = e.Column.Width
        If Not MMain.DB.SalvaCampo(C, MMain.NT.Sistema, MMain.Errore, False, False, False) Then
            MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
        End If
        MMain.DB.SalvainSyncBOX(MMain.NT.Sistema, "so_fields", "*" & C.NomeTabella & "|" & C.NomeCampo, 0)
        EliminaGrigliaUtente()

    End Sub

    ''' <summary>
    ''' Builds the toolbar menu from the column chooser plus one width option. The option offered is
    ''' the opposite of the current ColumnAutoWidth setting.
    ''' </summary>
    Private Sub PictureBox3_Click(sender As Object, e As EventArgs) Handles PictureBox3.Click

        MMain.FM.ResettaPopMenu()

        AddHandler MMain.FM.AggiungiVocePopMenu(MMain.NT.TR("SELECTCOLUMNS"), {"COLONNE"}, My.Resources.Resources.table_header32, True).ItemClick, AddressOf PremoBottonePOP
        If VistaGriglia.OptionsView.ColumnAutoWidth Then
            AddHandler MMain.FM.AggiungiVocePopMenu(MMain.NT.TR("WIDTHCOLUMNFIX"), {"FISSA"}, My.Resources.Resources.row32, True).ItemClick, AddressOf PremoBottonePOP
        Else
            AddHandler MMain.FM.AggiungiVocePopMenu(MMain.NT.TR("WIDTHCOLUMNAUTO"), {"AUTOMATICA"}, My.Resources.Resources.split_cells32, True).ItemClick, AddressOf PremoBottonePOP
        End If

        ' Items added since ResettaPopMenu are collected in BottoniMenuPop and handed to the popup
        ' together.
        MMain.FM.PM.AddItems(MMain.FM.BottoniMenuPop.ToArray)

        ' Places the popup 5 pixels below the picture box's bottom-left corner, in screen
        ' coordinates.
        Dim posizione As Point = PictureBox3.PointToScreen(New Point(0, PictureBox3.Height + 5))

        MMain.FM.PM.ShowPopup(posizione)
    End Sub

    ''' <summary>
    ''' Set by MouseDown just before the cell popup opens. The ETICHETTA, SFONDO, TESTO and
    ''' PARAMETRI cases read it.
    ''' </summary>
    Private ColonnaAttuale As DevExpress.XtraGrid.Columns.GridColumn = Nothing
    ''' <summary>
    ''' Dispatches on the first element of the clicked item's Tag. Width mode changes are written at
    ''' once through SalvaParametriTabella. Field edits are only queued in CampiModificati for
    ''' Salva.
    ''' </summary>
    Public Sub PremoBottonePOP(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs)

        Select Case e.Item.Tag(0)

            Case "PARAMETRI"
                Dim campo As CDati.CCampo = ColonnaAttuale.Tag
                Dim ft As New Zenrerex.FCampo
                ft.Text = campo.NomeTabella & "." & campo.NomeCampo
                ft.Campo = campo
                ft.ShowDialog()
                ' Caption and colours are refreshed only when the dialog reports the field as
                ' correct. Each colour is applied only if Stile has its key.
                If ft.CampoCorretto Then
                    ColonnaAttuale.Caption = campo.EtichettaCampo2 & vbCrLf & "[" & campo.NomeCampo & "]"

                    If campo.Stile.ContainsKey("CCT") Then
                        ColonnaAttuale.AppearanceCell.ForeColor = MMain.NT.COLORE(campo.Stile("CCT"))
                    End If

                    If campo.Stile.ContainsKey("CCS") Then
                        ColonnaAttuale.AppearanceCell.BackColor = MMain.NT.COLORE(campo.Stile("CCS"))
                    End If

                    If Not CampiModificati.ContainsKey(campo.NomeCampo) Then
                        CampiModificati.Add(campo.NomeCampo, campo)
                    End If

                End If
                ft.Dispose()

            Case "FISSA"

                VistaGriglia.OptionsView.ColumnAutoWidth = False

                ' AW is stored as 0 or 1, the same values the NomeTabella setter reads.
                _ParametriTabella("AW") = 0
                If Not MMain.DB.SalvaParametriTabella(_NomeTabella, _ParametriTabella, MMain.NT.Sistema, MMain.Errore) Then
                    MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                    Exit Sub
                End If

            Case "AUTOMATICA"

                VistaGriglia.OptionsView.ColumnAutoWidth = True

                _ParametriTabella("AW") = 1
                If Not MMain.DB.SalvaParametriTabella(_NomeTabella, _ParametriTabella, MMain.NT.Sistema, MMain.Errore) Then
                    MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                    Exit Sub
                End If

            Case "COLONNE"
                VistaGriglia.ColumnsCustomization()
            Case "ETICHETTA"

                Dim campo As CDati.CCampo = ColonnaAttuale.Tag

                ' An empty answer is treated as a cancel: label, caption and pending set stay
                ' unchanged.
                Dim x As String = MMain.NT.CINPUT(MMain.NT.TR("INSERTLABELCOLUMN"), campo.EtichettaCampo2, False)
                If x <> "" Then
                    campo.EtichettaCampo2 = x
                    ColonnaAttuale.Caption = x
                    If CampiModificati.ContainsKey(campo.NomeCampo) = False Then
                        CampiModificati.Add(campo.NomeCampo, campo)
                    End If
                End If

            Case "SFONDO"

                Dim campo As CDati.CCampo = ColonnaAttuale.Tag
                Dim cdias As New ColorDialog
                cdias.CustomColors = MMain.NT.Sistema.ColoriCustom
                ' The custom colour palette is kept in Sistema only when the dialog is not
                ' cancelled.
                If cdias.ShowDialog <> Windows.Forms.DialogResult.Cancel Then
                    MMain.NT.Sistema.ColoriCustom = cdias.CustomColors
                    ' Stored as an ARGB integer under CCS, the form COLORE reads back when columns
                    ' are rebuilt.
                    campo.Stile("CCS") = cdias.Color.ToArgb
                    ColonnaAttuale.AppearanceCell.BackColor = cdias.Color
                End If
                ' The field is queued even when the dialog was cancelled.
                If CampiModificati.ContainsKey(campo.NomeCampo) = False Then
                    CampiModificati.Add(campo.NomeCampo, campo)
                End If

            Case "TESTO"

                Dim campo As CDati.CCampo = ColonnaAttuale.Tag
                Dim cdias As New ColorDialog
                cdias.CustomColors = MMain.NT.Sistema.ColoriCustom
                If cdias.ShowDialog <> Windows.Forms.DialogResult.Cancel Then
                    MMain.NT.Sistema.ColoriCustom = cdias.CustomColors
                    ' Text colour goes under CCT as ARGB, mirroring the background case.
                    campo.Stile("CCT") = cdias.Color.ToArgb
                    ColonnaAttuale.AppearanceCell.ForeColor = cdias.Color
                End If
                If CampiModificati.ContainsKey(campo.NomeCampo) = False Then
                    CampiModificati.Add(campo.NomeCampo, campo)
                End If

        End Select

    End Sub

    ''' <summary>
    ''' Integer.MinValue means no row is hot-tracked.
    ''' </summary>
    Private HotTrackRowValue As Integer = Integer.MinValue
    Private Property HotTrackRow() As Integer
        Get
            Return HotTrackRowValue
        End Get
        Set(ByVal value As Integer)
            ' Both the old and the new row are refreshed so each redraws its hover state. The
            ' cursor becomes a hand over any real row handle.
            If HotTrackRowValue <> value Then
                Dim x As Integer = HotTrackRowValue
                HotTrackRowValue = value
                VistaGriglia.RefreshRow(x)
                VistaGriglia.RefreshRow(HotTrackRowValue)
                Try
                    If HotTrackRowValue >= 0 Then Griglia.Cursor = Cursors.Hand Else Griglia.Cursor = Cursors.Default
                Catch ex As Exception

                End Try
            End If
        End Set
    End Property

    Public Sub New()

        InitializeComponent()

        ' Sorting and filtering are switched off for the icon grid.
        VistaGriglia.OptionsCustomization.AllowFilter = False
        VistaGriglia.OptionsCustomization.AllowSort = False

    End Sub

    Public SezioneTabella As CESezioneTabella = Nothing

    ''' <summary>
    ''' A left click on a cell opens the field popup for that column. Each item's Tag carries the
    ''' action name and the field name.
    ''' </summary>
    Private Sub VistaGriglia_MouseDown(sender As Object, e As MouseEventArgs) Handles VistaGriglia.MouseDown

        Dim hit As DevExpress.XtraGrid.Views.Grid.ViewInfo.GridHitInfo = CType(sender, DevExpress.XtraGrid.Views.Grid.GridView).CalcHitInfo(New Point(e.X, e.Y))
        If hit.InRowCell Then
            ' Clicks on the filter row open no popup.
            If VistaGriglia.IsFilterRow(hit.RowHandle) Then Exit Sub
            If e.Button = Windows.Forms.MouseButtons.Left Then


                Dim campo As CDati.CCampo = hit.Column.Tag

                ColonnaAttuale = hit.Column

                MMain.FM.ResettaPopMenu()

                AddHandler MMain.FM.AggiungiVocePopMenu(MMain.NT.TR("LABEL"), {"ETICHETTA", campo.NomeCampo}, My.Resources.Resources.edit32, True).ItemClick, AddressOf PremoBottonePOP
                AddHandler MMain.FM.AggiungiVocePopMenu(MMain.NT.TR("BACKCOLORTEXT"), {"SFONDO", campo.NomeCampo}, My.Resources.Resources.page_color32, True).ItemClick, AddressOf PremoBottonePOP
                AddHandler MMain.FM.AggiungiVocePopMenu(MMain.NT.TR("FORECOLORTEXT"), {"TESTO", campo.NomeCampo}, My.Resources.Resources.font_color32, True).ItemClick, AddressOf PremoBottonePOP
                AddHandler MMain.FM.AggiungiVocePopMenu(MMain.NT.TR("PARAMETER"), {"PARAMETRI", campo.NomeCampo}, My.Resources.Resources.equipment32, True).ItemClick, AddressOf PremoBottonePOP

                MMain.FM.PM.AddItems(MMain.FM.BottoniMenuPop.ToArray)
                MMain.FM.PM.ShowPopup(MousePosition)

            End If
        End If
        hit = Nothing

    End Sub

    Private Sub VistaGriglia_MouseLeave(sender As Object, e As EventArgs) Handles VistaGriglia.MouseLeave
        ' Clears the hover row when the mouse leaves the grid.
        HotTrackRow = Integer.MinValue
    End Sub

    Private Sub VistaGriglia_MouseMove(sender As Object, e As MouseEventArgs) Handles VistaGriglia.MouseMove

        Dim hit As DevExpress.XtraGrid.Views.Grid.ViewInfo.GridHitInfo = CType(sender, DevExpress.XtraGrid.Views.Grid.GridView).CalcHitInfo(New Point(e.X, e.Y))
        ' Only cell hits set a row. Headers and empty areas clear it.
        If hit.InRowCell Then
            HotTrackRow = hit.RowHandle
        Else
            HotTrackRow = Integer.MinValue
        End If
        hit = Nothing

    End Sub
End Class
