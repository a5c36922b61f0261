' A dialog for editing table widths in a grid with one data row, with one column per table cell or
' per table column. Callers set Tabella, then either Cella (edit the cells sharing that cell's
' row) or Colonna (edit every column of the table). Either setter fills celle in position order
' and calls CreaGriglia, which builds the grid columns and the row riga. The OK button writes
' riga's values back to the cells or columns.
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Base
Friend Class FCelleStampa
    Public Tabella As TXTextControl.Table
    Dim tabelladati As New DataTable
    ''' <summary>
    ''' Holds one editable width; only one of Cella or Colonna is set, and NomeCampo links it to its
    ''' grid field.
    ''' </summary>
    Private Class cel
        Public indice As Integer
        Public Cella As TXTextControl.TableCell
        Public Colonna As TXTextControl.TableColumn
        Public Larghezza As Integer
        Public NomeCampo As String
        Public Attuale As Boolean = False
    End Class
    Private celle As New List(Of cel)
    Private colonnaattuale As String
    ''' <summary>
    ''' Holds the starting total width, so the label can show it next to the edited total.
    ''' </summary>
    Private larghezzaattuale As Single = 0

    Sub New()
        InitializeComponent()
        LookAndFeel.SkinName = MMain.SkinFinestra
        BackColor = MMain.NT.ColoreSfondo
        TableLayoutPanel1.BackColor = MMain.NT.ColoreSfondo
        SimpleButton4.Text = MMain.NT.TR("OK")
    End Sub
#Region "Properties"
    Dim riga As DataRow
    Dim _Cella As TXTextControl.TableCell = Nothing
    Public Property Cella() As TXTextControl.TableCell
        Get
            Return _Cella
        End Get
        Set(ByVal value As TXTextControl.TableCell)
            _Cella = value
            Text = Replace(MMain.NT.TR("CELLPWIDTH"), ".", "")
            ' Tabella must already be set, because both setters read it.
            Dim riga As TXTextControl.TableRow = Tabella.Rows(_Cella.Row - 1)
            For Each TeC As TXTextControl.TableCell In Tabella.Cells
                If TeC.Row = _Cella.Row Then
                    Dim cl As New cel
                    cl.Cella = TeC
                    ' The chosen cell is found by its Start position, and that position also sets
                    ' its order in the grid.
                    If TeC.Start = _Cella.Start Then cl.Attuale = True
                    cl.indice = TeC.Start
                    ' Widths are divided by this constant for display and multiplied back in
                    ' SimpleButton4_Click. Storing the result in an Integer rounds it.
                    cl.Larghezza = TeC.Width / 56.6925562674
                    celle.Add(cl)
                End If
            Next
            ' Sorting by Start puts the grid columns in the order of the cells' positions in the
            ' text.
            celle = (From x In celle Order By x.indice).ToList
            CreaGriglia()
        End Set
    End Property

    Dim _Colonna As TXTextControl.TableColumn = Nothing
    Public Property Colonna() As TXTextControl.TableColumn
        Get
            Return _Colonna
        End Get
        Set(ByVal value As TXTextControl.TableColumn)
            _Colonna = value
            Text = Replace(MMain.NT.TR("COLUMNPWIDTH"), ".", "")
            For Each TeC As TXTextControl.TableColumn In Tabella.Columns
                Dim cl As New cel
                cl.Colonna = TeC
                If TeC.Position = _Colonna.Position Then cl.Attuale = True
                cl.indice = TeC.Position
                cl.Larghezza = TeC.Width / 56.6925562674
                celle.Add(cl)
            Next
            celle = (From x In celle Order By x.indice).ToList
            CreaGriglia()
        End Set
    End Property
#End Region
    ''' <summary>
    ''' Each cel gets a grid field C1, C2, and so on, captioned with its number and starting width.
    ''' Every starting width is then copied into the one row riga. For example, widths 20, 30 and 50
    ''' give a total of 100, and the label shows "&lt;- 100 (100) -&gt;".
    ''' </summary>
    Private Sub CreaGriglia()
        Dim larghezzatotale As Integer = 0
        Dim i As Integer = 1
        For Each cella As cel In celle
            Dim c As New DataColumn
            c.ColumnName = "C" & i.ToString : c.DataType = Type.GetType("System.Int32") : tabelladati.Columns.Add(c)
            Dim gc As New GridColumn
            gc.Caption = i.ToString & " (" & cella.Larghezza.ToString & ")" : gc.FieldName = "C" & i.ToString : gc.ColumnEdit = RepositoryItemCalcEdit1
            ' colonnaattuale marks the field of the chosen cell or column, so RowCellStyle can
            ' highlight it.
            cella.NomeCampo = gc.FieldName : If cella.Attuale Then colonnaattuale = cella.NomeCampo
            gc.VisibleIndex = i - 1 : gc.Tag = cella : VistaGriglia.Columns.Add(gc)
            i += 1
        Next

        riga = tabelladati.NewRow()
        For Each gc As GridColumn In VistaGriglia.Columns
            Dim cella As cel = gc.Tag
            riga(cella.NomeCampo) = cella.Larghezza
            larghezzatotale += cella.Larghezza
        Next
        larghezzaattuale = larghezzatotale
        Label1.Text = "<- " & larghezzatotale.ToString & " (" & larghezzaattuale.ToString & ")" & " ->"

        tabelladati.Rows.Add(riga)
        Griglia.DataSource = tabelladati
    End Sub
    Private Sub FCelleStampa_Load(sender As Object, e As EventArgs) Handles Me.Load
    End Sub
    Private Sub VistaGriglia_RowCellStyle(sender As Object, e As DevExpress.XtraGrid.Views.Grid.RowCellStyleEventArgs) Handles VistaGriglia.RowCellStyle
        Try
            If VistaGriglia.IsFilterRow(e.RowHandle) Then
                e.Appearance.BackColor = MMain.NT.ColoreFiltro : Exit Sub
            End If
            ' Only the column of the chosen cell or column gets the focus colour.
            If e.Column.FieldName = colonnaattuale Then
                e.Appearance.BackColor = MMain.NT.ColoreFocusSfondoRiga
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Adds up every field of riga to show the new total beside the starting total. If a cell has
    ''' been cleared, its DBNull value makes the sum fail, and the label keeps its previous text.
    ''' </summary>
    Private Sub VistaGriglia_CellValueChanged(sender As Object, e As CellValueChangedEventArgs) Handles VistaGriglia.CellValueChanged
        Try
            Dim ntotali As Single = 0
            For Each c As DataColumn In tabelladati.Columns
                ntotali += riga(c.ColumnName)
            Next
            Label1.Text = "<- " & ntotali.ToString & " (" & larghezzaattuale.ToString & ")" & " ->"
        Catch ex As Exception

        End Try
    End Sub
    Private Sub SimpleButton4_Click(sender As Object, e As EventArgs) Handles SimpleButton4.Click
        ' This commits any value still in the editor to riga before the widths are read.
        VistaGriglia.CloseEditor()
        VistaGriglia.PostEditor()
        For Each gc As GridColumn In VistaGriglia.Columns
            Dim cella As cel = gc.Tag
            ' A cleared cell leaves that width unchanged.
            If IsDBNull(riga(gc.FieldName)) Then Continue For
            If Not IsNothing(cella.Cella) Then
                cella.Cella.Width = riga(gc.FieldName) * 56.6925562674
            ElseIf Not IsNothing(cella.Colonna) Then
                cella.Colonna.Width = riga(gc.FieldName) * 56.6925562674
            End If
        Next
        Close()
    End Sub
End Class
