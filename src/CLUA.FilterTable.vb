' Three script-facing helpers are nested in CLUA here. ReportTable builds a DataTable and a
' DevExpress GridView one column at a time, adding each field to both and rebinding the grid after
' every change. FilterTable fills a vertical grid with editor rows and records each one in Righe,
' so setvalue and getvalue can find rows by key and convert values; dates go in and out as seconds
' since 1970-01-01. FormTable sets up an FSceltaSuTabella dialog, holds its size and title, and
' applies them only when show is called.
Imports DevExpress.Utils
Imports DevExpress.XtraBars
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraVerticalGrid
Imports DevExpress.XtraVerticalGrid.Rows
Imports DevExpress.XtraVerticalGrid.ViewInfo

Partial Class CLUA
    Partial Friend Class ReportTable

        ''' <summary>
        ''' Does nothing if Tabella already has fieldname, even when the caption or precision
        ''' differ. The new Double column goes after all existing grid columns because VisibleIndex
        ''' takes the current column count. Precision builds the mask: 2 gives "n2", so values show
        ''' two decimals.
        ''' </summary>
        Public Sub addnumbercolumn(fieldname As String, caption As String, width As Integer, visible As Boolean, precision As Integer, sum As Boolean)
            If Not Tabella.Columns.Contains(fieldname) Then
                Dim c As New DataColumn
                c.ColumnName = fieldname
                c.DataType = Type.GetType("System.Double")
                Tabella.Columns.Add(c)
                Dim gc As New GridColumn
                gc.FieldName = fieldname
                gc.Caption = caption
                gc.VisibleIndex = VistaGriglia.Columns.Count
                gc.Width = width
                gc.Visible = visible
                gc.DisplayFormat.FormatType = FormatType.Numeric
                gc.AppearanceHeader.Options.UseTextOptions = True
                gc.AppearanceHeader.TextOptions.WordWrap = WordWrap.Wrap
                Dim ce As New RepositoryItemCalcEdit
                ce.Mask.MaskType = DevExpress.XtraEditors.Mask.MaskType.Numeric
                ce.Mask.EditMask = "n" & precision.ToString
                ce.Precision = precision
                ce.Mask.UseMaskAsDisplayFormat = True
                gc.ColumnEdit = ce
                ' Turning the footer on affects the whole view, not just this column. The footer
                ' total reuses the cell mask, so with precision 2 the format becomes "{0:n2}" and
                ' the total shows the same decimals as the cells.
                If sum = True Then
                    VistaGriglia.OptionsView.ShowFooter = True
                    gc.SummaryItem.SummaryType = DevExpress.Data.SummaryItemType.Sum
                    gc.SummaryItem.FieldName = fieldname
                    Dim mask As String = Mid(gc.SummaryItem.DisplayFormat, 5)
                    gc.SummaryItem.DisplayFormat = "{0:" & ce.Mask.EditMask & "}"
                End If
                VistaGriglia.Columns.Add(gc)
                ' Rebinding after each schema change makes the grid pick up the new column.
                VistaGriglia.GridControl.DataSource = Tabella
            End If
        End Sub

        ''' <summary>
        ''' Adds a String column that cannot be edited in the grid. It follows the same rule as
        ''' addnumbercolumn: an existing fieldname is left untouched.
        ''' </summary>
        Public Sub addtextcolumn(fieldname As String, caption As String, width As Integer, visible As Boolean)
            If Not Tabella.Columns.Contains(fieldname) Then
                Dim c As New DataColumn
                c.ColumnName = fieldname
                c.DataType = Type.GetType("System.String")
                Tabella.Columns.Add(c)
                Dim gc As New GridColumn
                gc.FieldName = fieldname
                gc.Caption = caption
                gc.VisibleIndex = VistaGriglia.Columns.Count
                gc.Width = width
                gc.Visible = visible
                gc.OptionsColumn.AllowEdit = False
                gc.AppearanceHeader.Options.UseTextOptions = True
                gc.AppearanceHeader.TextOptions.WordWrap = WordWrap.Wrap
                VistaGriglia.Columns.Add(gc)
                VistaGriglia.GridControl.DataSource = Tabella
            End If
        End Sub

        ''' <summary>
        ''' Removes every row but keeps the columns, then rebinds.
        ''' </summary>
        Public Sub clearrows()
            Tabella.Rows.Clear()
            VistaGriglia.GridControl.DataSource = Tabella
        End Sub

        ''' <summary>
        ''' Tabella is replaced by a new empty table rather than emptied. Rows taken earlier through
        ''' getrows still belong to the old table and are no longer shown.
        ''' </summary>
        Public Sub clearcolumns()
            VistaGriglia.Columns.Clear()
            Tabella = New System.Data.DataTable
            VistaGriglia.GridControl.DataSource = Tabella
        End Sub

        ''' <summary>
        ''' DB.AggiungiRigaVuota supplies the new row. Defaults are then filled only for the columns
        ''' that exist: gguid gets a short id, utc the user name, tidc NT.NTID, NN True and CC 0.
        ''' Unlike getrows, the returned wrapper has no tablename.
        ''' </summary>
        Public Function adddatarow() As DataRow
            Dim r As New DataRow
            r.Riga = DB.AggiungiRigaVuota(NT.Sistema, Tabella, Errore)
            If Tabella.Columns.Contains("gguid") Then
                r.Riga("gguid") = DB.GGUIDCORTO()
            End If
            If Tabella.Columns.Contains("utc") Then
                r.Riga("utc") = NT.Sistema.NomeUtente
            End If
            If Tabella.Columns.Contains("tidc") Then
                r.Riga("tidc") = NT.NTID
            End If
            If Tabella.Columns.Contains("NN") Then
                r.Riga("NN") = True
            End If
            If Tabella.Columns.Contains("CC") Then
                r.Riga("CC") = 0
            End If
            Return r
        End Function

        ''' <summary>
        ''' Rows marked with Delete stay in Rows until changes are accepted, so they are skipped
        ''' here. A table that is Nothing counts as 0.
        ''' </summary>
        Public Function countrows() As Single
            If IsNothing(Tabella) Then
                Return 0
            End If
            Dim i As Single = 0
            For Each riga As System.Data.DataRow In Tabella.Rows
                If riga.RowState <> DataRowState.Deleted Then
                    i = i + 1
                End If
            Next
            Return i
        End Function

        ''' <summary>
        ''' Closing and posting the editor first commits any cell the user is still typing in, so
        ''' the returned rows carry that value. Each wrapper holds the live System.Data.DataRow, so
        ''' writing to it changes Tabella.
        ''' </summary>
        Public Function getrows() As List(Of DataRow)
            VistaGriglia.CloseEditor()
            VistaGriglia.PostEditor()
            Dim l As New List(Of DataRow)
            If Not IsNothing(Tabella) Then
                For Each riga As System.Data.DataRow In Tabella.Rows
                    If riga.RowState <> DataRowState.Deleted Then
                        Dim r As New DataRow
                        r.tablename = Tabella.TableName
                        r.Riga = riga
                        l.Add(r)
                    End If
                Next
            End If
            Return l
        End Function

        ''' <summary>
        ''' Must be set before any add or clear method runs; none of them check it for Nothing.
        ''' </summary>
        Public VistaGriglia As DevExpress.XtraGrid.Views.Grid.GridView

        ''' <summary>
        ''' The column methods use this table without a null check; only countrows and getrows
        ''' accept Nothing.
        ''' </summary>
        Public Tabella As System.Data.DataTable

    End Class

    ''' <summary>
    ''' The MoonSharp attribute lets Lua scripts receive this class as user data and call its public
    ''' members.
    ''' </summary>
    <MoonSharp.Interpreter.MoonSharpUserData>
    Friend Class FilterTable
        ''' <summary>
        ''' Every add*row method silently does nothing while this is Nothing, so it must be assigned
        ''' first.
        ''' </summary>
        Public Controllo As VGridControl = Nothing
        ''' <summary>
        ''' Each entry is {key, EditorRow, kind}. Kind 0 is a plain row, kind 1 a sub-table picker
        ''' with its CBoxSTReport at index 3, and kind 2 a date row. Keys are not checked for
        ''' duplicates: setvalue updates every entry with the key, while getvalue returns the first
        ''' usable one.
        ''' </summary>
        Private Righe As New List(Of Object())

        Public Sub setvalue(key As String, value As Object)
            ' The Finally block always ends the batched update, even if a conversion below throws.
            Controllo.BeginDataUpdate()
            Try
            For Each row() As Object In Righe
                If row(0) = key Then
                    Dim er As EditorRow = row(1)
                    ' For a sub-table picker, every non-deleted row and every column of the
                    ' picker's table is compared with value. Exit For only leaves the column loop,
                    ' so when several rows match, the last matching row ends up selected.
                    If row(2) = 1 Then
                        Dim cbs As CBoxSTReport = row(3)
                        Dim dt As System.Data.DataTable = cbs.Griglia.DataSource
                        For Each r As System.Data.DataRow In dt.Rows
                            If r.RowState <> DataRowState.Deleted Then
                                For Each c As DataColumn In dt.Columns
                                    If StessoValore(r(c.ColumnName), value) Then
                                        cbs.RigaSelezionata = r
                                        er.Properties.Value = DB.CreaAbbinamenti(NT.Sistema, er, cbs.Abbinamento)
                                        cbs.Valore = cbs.Espressione & r("gguid") & "'"
                                        Exit For
                                    End If
                                Next
                            End If
                        Next
                        ' Skips the date and plain handling below for this entry.
                        Continue For
                    End If
                    ' A string is used only if IsDate accepts it; otherwise the row keeps its old
                    ' value. Any other value is converted to Double and read as seconds from
                    ' 1970-01-01 00:00, so 86400 gives 1970-01-02 00:00. No time-zone shift is
                    ' applied.
                    If row(2) = 2 Then
                        If TypeOf value Is String Then
                            If IsDate(value) Then
                                er.Properties.Value = value
                            End If
                        Else
                            ' A value that cannot convert to Double throws here, and the exception
                            ' reaches the caller.
                            Dim d As Double = value
                            Dim utcdate As DateTime = New DateTime(1970, 1, 1, 0, 0, 0, 0)
                            Dim recdate As DateTime = utcdate.AddSeconds(d)
                            er.Properties.Value = recdate
                        End If
                    Else
                        er.Properties.Value = value
                    End If
                End If
            Next
            Finally
                Controllo.EndDataUpdate()
            End Try
        End Sub

        ''' <summary>
        ''' If either side is DBNull there is no match. Otherwise the comparison is late-bound, so
        ''' the string "5" and the number 5 compare equal. Pairs that cannot be compared raise
        ''' InvalidCastException, which counts as no match; other exceptions still propagate.
        ''' </summary>
        Private Shared Function StessoValore(a As Object, b As Object) As Boolean
            If IsDBNull(a) OrElse IsDBNull(b) Then Return False
            Try
                Return a = b
            Catch ex As InvalidCastException
                Return False
            End Try
        End Function

        Public Function getvalue(key As String) As Object
            ' Commits the value the user is still editing before it is read.
            Controllo.CloseEditor()
            Controllo.PostEditor()

            For Each row() As Object In Righe
                If row(0) = key Then
                    Dim r As EditorRow = row(1)
                    ' If the picker has no selected row, the search moves on to later entries with
                    ' the same key and can end by returning Nothing.
                    If row(2) = 1 Then
                        Dim cbs As CBoxSTReport = row(3)
                        If IsNothing(cbs.RigaSelezionata) Then Continue For
                        Return New DataRow With {.Riga = cbs.RigaSelezionata}
                    End If
                    ' This reverses the conversion in setvalue: an editor value of 1970-01-02
                    ' 00:00 returns 86400. DateDiff counts whole seconds.
                    If row(2) = 2 Then
                        Dim v As DateTime = r.Properties.Value
                        v.IsDaylightSavingTime()
                        Return DateDiff(DateInterval.Second, #1/1/1970#, v)
                    End If
                    ' Plain rows return the raw editor value: text or "" for list and text rows,
                    ' and 1 or 0 for check rows.
                    Return r.Properties.Value
                End If
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' Clears both Righe and the grid rows, including category rows, so the two lists stay
        ''' matched.
        ''' </summary>
        Public Sub clear()
            If IsNothing(Controllo) Then Exit Sub
            Righe.Clear()
            Controllo.Rows.Clear()
        End Sub

        ''' <summary>
        ''' The combo box cannot be typed into. Its first item is blank so the user can pick "no
        ''' value", and the row starts on "".
        ''' </summary>
        Public Sub addlistrow(key As String, caption As String, values As List(Of String))
            If IsNothing(Controllo) Then Exit Sub
            Dim r As New EditorRow
            r.Properties.Caption = caption
            r.Height = 25
            Dim tbi As New RepositoryItemComboBox
            tbi.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
            tbi.Items.Add("")
            If Not IsNothing(values) Then
                For Each v As String In values
                    tbi.Items.Add(v)
                Next
            End If

            r.Properties.Value = ""
            r.Properties.RowEdit = tbi
            r.Tag = New Object() {key}
            Controllo.Rows.Add(r)
            Righe.Add(New Object() {key, r, 0})
        End Sub

        Public Sub addtextrow(key As String, caption As String)
            If IsNothing(Controllo) Then Exit Sub
            Dim r As New EditorRow
            r.Properties.Caption = caption
            r.Height = 25
            Dim tbi As New RepositoryItemTextEdit
            r.Properties.RowEdit = tbi
            r.Properties.Value = ""
            r.Tag = New Object() {key}
            Controllo.Rows.Add(r)
            Righe.Add(New Object() {key, r, 0})
        End Sub

        ''' <summary>
        ''' The row starts at 0.0F, and the mask follows the same "n" plus precision rule as
        ''' addnumbercolumn.
        ''' </summary>
        Public Sub addnumberrow(key As String, caption As String, precision As Integer)
            If IsNothing(Controllo) Then Exit Sub
            Dim r As New EditorRow
            r.Properties.Caption = caption
            r.Height = 25

            r.Properties.Format.FormatType = FormatType.Numeric

            Dim tbi As New RepositoryItemCalcEdit
            tbi.Mask.MaskType = DevExpress.XtraEditors.Mask.MaskType.Numeric
            tbi.Mask.EditMask = "n" & precision.ToString
            tbi.Precision = precision
            tbi.Mask.UseMaskAsDisplayFormat = True

            r.Properties.RowEdit = tbi
            r.Properties.Value = 0.0F
            r.Tag = New Object() {key}
            Controllo.Rows.Add(r)
            Righe.Add(New Object() {key, r, 0})
        End Sub

        ''' <summary>
        ''' The spin editor accepts whole numbers from 0 to 32767 only.
        ''' </summary>
        Public Sub addintegerrow(key As String, caption As String)
            If IsNothing(Controllo) Then Exit Sub
            Dim r As New EditorRow
            r.Properties.Caption = caption
            r.Height = 25
            Dim tbi As New RepositoryItemSpinEdit
            tbi.IsFloatValue = False
            tbi.MinValue = 0D
            tbi.MaxValue = 32767D
            r.Properties.Value = 0.0F
            r.Properties.RowEdit = tbi
            r.Tag = New Object() {key}
            Controllo.Rows.Add(r)
            Righe.Add(New Object() {key, r, 0})
        End Sub

        ''' <summary>
        ''' The check editor stores 1 and 0 instead of True and False, so getvalue returns 1 or 0.
        ''' </summary>
        Public Sub addcheckrow(key As String, caption As String)
            If IsNothing(Controllo) Then Exit Sub
            Dim r As New EditorRow
            r.Properties.Caption = caption
            r.Height = 25
            Dim tbi As New RepositoryItemCheckEdit
            tbi.Tag = "##DATA##"
            tbi.ValueChecked = 1
            tbi.ValueUnchecked = 0
            r.Properties.Value = 0
            r.Properties.RowEdit = tbi
            r.Tag = New Object() {key}
            Controllo.Rows.Add(r)
            Righe.Add(New Object() {key, r, 0})
        End Sub

        ''' <summary>
        ''' Builds a read-only ButtonEdit with two buttons. The button tagged "0" opens the picker
        ''' and the one tagged "1" clears it. The table name and filter reach CBoxSTReport through
        ''' the ntab and cond parameters of a CCampo. The picker sits inside a ToolStripDropDown.
        ''' </summary>
        Public Sub addsubtablerow(key As String, caption As String, tablename As String, filter As String)
            If IsNothing(Controllo) Then Exit Sub
            Dim r As New EditorRow
            r.Properties.Caption = caption
            r.Height = 25
            Dim tbi As New RepositoryItemButtonEdit
            tbi.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor

            tbi.Buttons.Clear()

            Dim bc As New DevExpress.XtraEditors.Controls.EditorButton
            bc.Kind = DevExpress.XtraEditors.Controls.ButtonPredefines.Combo
            bc.Tag = "0"
            tbi.Buttons.Add(bc)

            Dim bx As New DevExpress.XtraEditors.Controls.EditorButton
            bx.Kind = DevExpress.XtraEditors.Controls.ButtonPredefines.Delete
            bx.Tag = "1"
            tbi.Buttons.Add(bx)

            Dim c As New CDati.CCampo
            c.Parametri.Add("ntab", tablename)
            c.Parametri.Add("cond", filter)
            Dim cbs As New CBoxSTReport
            cbs.Riga = r
            cbs.Campo = c
            Dim tsdd As New ToolStripDropDown
            cbs.Contenitore = tsdd
            Dim tscb As New ToolStripControlHost(cbs)
            cbs.Contenitore.Items.Add(tscb)

            AddHandler tbi.ButtonClick, AddressOf BottoneRigaSottoTabella
            ' BottoneRigaSottoTabella reads the picker from index 1 of the focused row's Tag, so
            ' the order of this array matters.
            r.Tag = New Object() {key, cbs}
            tbi.Tag = New Object() {r, cbs}
            r.Properties.RowEdit = tbi
            Righe.Add(New Object() {key, r, 1, cbs})
            Controllo.Rows.Add(r)

        End Sub

        ''' <summary>
        ''' The picker is found through the focused row, which is the row whose editor was clicked.
        ''' Its screen rectangle is looked up among the visible row view infos, falling back to the
        ''' first visible row. The drop-down then opens at the row's lower-left corner, converted to
        ''' screen coordinates.
        ''' </summary>
        Public Sub BottoneRigaSottoTabella(sender As Object, e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs)
            Dim ctl As ButtonEdit = sender
            If e.Button.Tag = "0" Then
                Dim cbs As CBoxSTReport = Controllo.FocusedRow.Tag(1)
                Dim rvr As RowViewInfoReadOnlyCollection = Controllo.ViewInfo.RowsViewInfo
                Dim t As Rectangle = rvr(0).RowRect
                For Each ri In rvr
                    If ri.Row.Equals(Controllo.FocusedRow) Then
                        t = ri.RowRect
                        Exit For
                    End If
                Next
                cbs.Contenitore.Show(Controllo.PointToScreen(New Point(t.Left, t.Bottom)))
            End If
            ' Clearing drops the selection, the filter value and the shown text, so getvalue then
            ' finds no selected row for this key.
            If e.Button.Tag = "1" Then
                Dim cbs As CBoxSTReport = Controllo.FocusedRow.Tag(1)
                cbs.Valore = ""
                cbs.RigaSelezionata = Nothing
                cbs.Riga.Properties.Value = ""
            End If

        End Sub

        ''' <summary>
        ''' The row starts at the current time and is registered as kind 2, so scripts read and
        ''' write it as seconds since 1970-01-01.
        ''' </summary>
        Public Sub adddaterow(key As String, caption As String)
            If IsNothing(Controllo) Then Exit Sub
            Dim r As New EditorRow
            r.Properties.Caption = caption
            r.Height = 25
            Dim tbi As New RepositoryItemDateEdit
            tbi.Tag = "##DATA##"
            r.Properties.RowEdit = tbi
            r.Properties.Value = Now
            r.Tag = New Object() {key}
            Controllo.Rows.Add(r)
            Righe.Add(New Object() {key, r, 2})
        End Sub

        ''' <summary>
        ''' Category rows only group rows visually; they are not added to Righe, so they have no
        ''' key.
        ''' </summary>
        Public Sub addcategoryrow(caption As String)
            If IsNothing(Controllo) Then Exit Sub
            Dim cr As New CategoryRow
            cr.Properties.Caption = caption
            cr.Height = 25
            Controllo.Rows.Add(cr)
        End Sub
    End Class

    <MoonSharp.Interpreter.MoonSharpUserData>
    Partial Friend Class FormTable
        Private f As FSceltaSuTabella = Nothing
        Public Tabella As System.Data.DataTable = Nothing
        Private _height = 200
        Private _width = 200
        Public closewithx As Boolean = True
        Private _title As String = "formtable"
        ''' <summary>
        ''' The dialog is created once here and its grid is set up for viewing: command and settings
        ''' buttons hidden, no row indicator, selection off and an auto-filter row shown.
        ''' </summary>
        Public Sub New()
            Tabella = New System.Data.DataTable
            f = New FSceltaSuTabella
            f.FormBorderStyle = FormBorderStyle.SizableToolWindow
            f.CTabella1.VisualizzaBottoni = False
            f.CTabella1.VisualizzaBottoniSettaggi = False
            f.CTabella1.VistaGriglia.OptionsView.ShowIndicator = False
            f.CTabella1.DisattivaSelezione = True
            f.CTabella1.VistaGriglia.OptionsView.ShowAutoFilterRow = True
        End Sub
        Public Sub setheight(height As Integer)
            _height = height
        End Sub
        Public Sub setwidth(width As Integer)
            _width = width
        End Sub

        ''' <summary>
        ''' Height, width and title are applied only here, so the setters can be called in any order
        ''' before show. Until they are called, the dialog is 200 by 200 with the title "formtable".
        ''' After the modal dialog closes, closewithx takes the value of ChiusoConX from the form.
        ''' </summary>
        Public Sub show()
            If IsNothing(f) Then
                f = New FSceltaSuTabella
            End If
            f.Height = _height
            f.Width = _width
            f.Text = _title
            f.ShowDialog()
            closewithx = f.ChiusoConX
        End Sub

        Public Sub settitle(title As String)
            _title = title
        End Sub

        ''' <summary>
        ''' Adds a DateTime column shown with the "g" format (short date plus short time), editable
        ''' only if editable is True. As with the other column methods, a fieldname already in
        ''' Tabella is ignored. Binding happens here, so show displays Tabella only once at least
        ''' one column has been added.
        ''' </summary>
        Public Sub adddatehourcolumn(fieldname As String, caption As String, width As Integer, visible As Boolean, editable As Boolean)
            If Not Tabella.Columns.Contains(fieldname) Then
                Dim c As New DataColumn
                c.ColumnName = fieldname
                c.DataType = Type.GetType("System.DateTime")
                Tabella.Columns.Add(c)
                Dim gc As New GridColumn
                gc.FieldName = fieldname
                gc.Caption = caption
                gc.VisibleIndex = f.CTabella1.VistaGriglia.Columns.Count
                gc.Width = width
                gc.Visible = visible
                gc.OptionsColumn.AllowEdit = editable

                gc.AppearanceHeader.Options.UseTextOptions = True
                gc.AppearanceHeader.TextOptions.WordWrap = WordWrap.Wrap
                gc.DisplayFormat.FormatType = FormatType.DateTime
                gc.DisplayFormat.FormatString = "g"
                f.CTabella1.VistaGriglia.Columns.Add(gc)
                f.CTabella1.VistaGriglia.GridControl.DataSource = Tabella
            End If

        End Sub

    End Class
End Class
