' Shows a grid of fields and lets the user pick one by clicking it. The constructor binds a
' three-column string DataTable to the grid. Setting ElencoCampiDummy then appends one row for
' each entry whose field has Indice -1. Mouse moves record the hovered row, and RowCellStyle
' paints that row. A left click on a data row stores its nomecampo in NomeCampoSelezionato and
' closes the form, so callers read the value after the form closes.
Imports DevExpress.XtraEditors
Imports DevExpress.XtraGrid.Views.Grid.ViewInfo
Imports DevExpress.XtraGrid.Views.Grid

Friend Class FElencoCampi
    ''' <summary>
    ''' Stays empty unless a data row is left-clicked, so empty means no field was chosen.
    ''' </summary>
    Public NomeCampoSelezionato As String = ""

    Public WriteOnly Property ElencoCampiDummy As Generic.Dictionary(Of String, CCampoMobileDummy)
        Set(value As Generic.Dictionary(Of String, CCampoMobileDummy))
            ' Relies on the DataTable bound in the constructor. Rows are appended, not replaced,
            ' so setting the property twice lists the same fields twice.
            Dim DT As DataTable = Griglia.DataSource
            ' Wrapping the additions in Begin/EndDataUpdate makes the grid refresh once instead of
            ' once per row.
            VistaGriglia.BeginDataUpdate()
            For Each CC As String In New Generic.List(Of String)(value.Keys)
                Dim CD = value(CC)
                ' Only fields whose Indice is -1 are listed; all others are skipped.
                If CD.Campo.Indice = -1 Then
                    Dim DR As DataRow = DT.NewRow
                    DR("nomecampo") = CD.Campo.NomeCampo
                    DR("etichettacampo") = CD.Campo.EtichettaCampo
                    DR("tipocampo") = CD.Campo.TipoCampo.ToString
                    DT.Rows.Add(DR)
                End If
            Next
            VistaGriglia.EndDataUpdate()
        End Set
    End Property

    Sub New()
        InitializeComponent()
        LookAndFeel.SkinName = MMain.SkinFinestra

        ' These column names must match the keys used when adding rows and when reading the
        ' clicked row.
        Dim DTC As New DataTable
        Dim DC As DataColumn
        DC = New DataColumn
        DC.ColumnName = "nomecampo"
        DC.DataType = System.Type.GetType("System.String")
        DTC.Columns.Add(DC)
        DC = New DataColumn
        DC.ColumnName = "etichettacampo"
        DC.DataType = System.Type.GetType("System.String")
        DTC.Columns.Add(DC)
        DC = New DataColumn
        DC.ColumnName = "tipocampo"
        DC.DataType = System.Type.GetType("System.String")
        DTC.Columns.Add(DC)
        Griglia.DataSource = DTC

        BackColor = MMain.NT.ColoreSfondo
        Text = MMain.NT.TR("FIELDLIST")
        GridColumn1.Caption = MMain.NT.TR("FIELDNAME")
        GridColumn2.Caption = MMain.NT.TR("LABEL")
        GridColumn3.Caption = MMain.NT.TR("TYPE")

    End Sub

    Private Sub VistaGriglia_MouseLeave(sender As Object, e As EventArgs) Handles VistaGriglia.MouseLeave
        HotTrackRow = Integer.MinValue
    End Sub

    Private Sub VistaGriglia_MouseMove(sender As Object, e As MouseEventArgs) Handles VistaGriglia.MouseMove
        Dim HI As GridHitInfo = DirectCast(sender, DevExpress.XtraGrid.Views.Grid.GridView).CalcHitInfo(New Point(e.X, e.Y))
        ' Pointing at headers, empty space or anything outside a cell clears the highlight.
        If HI.InRowCell Then
            HotTrackRow = HI.RowHandle
        Else
            HotTrackRow = Integer.MinValue
        End If
        HI = Nothing
    End Sub

    Private Sub VistaGriglia_RowCellStyle(sender As Object, e As DevExpress.XtraGrid.Views.Grid.RowCellStyleEventArgs) Handles VistaGriglia.RowCellStyle
        Try
            ' The filter row is tested first, so it keeps the filter colour even while hovered.
            If VistaGriglia.IsFilterRow(e.RowHandle) Then
                e.Appearance.BackColor = MMain.NT.ColoreFiltro
            ElseIf e.RowHandle = HotTrackRow Then
                e.Appearance.BackColor = MMain.NT.ColoreFocusSfondoRiga
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Integer.MinValue marks that no row is hovered.
    ''' </summary>
    Dim HotTrackRowValue As Integer = Integer.MinValue
    Private Property HotTrackRow As Integer
        Get
            Return HotTrackRowValue
        End Get
        Set(value As Integer)
            If HotTrackRowValue <> value Then
                Dim OldIndex As Integer = HotTrackRowValue
                HotTrackRowValue = value
                ' Both rows are repainted so the old one loses its highlight and the new one gains
                ' it.
                VistaGriglia.RefreshRow(OldIndex)
                VistaGriglia.RefreshRow(HotTrackRowValue)

                Try
                    ' Only non-negative handles get the hand cursor, so a negative handle such as
                    ' the filter row's keeps the default cursor.
                    If HotTrackRowValue >= 0 Then
                        Griglia.Cursor = Cursors.Hand
                    Else
                        Griglia.Cursor = Cursors.Default
                    End If
                Catch ex As Exception
                End Try

            End If
        End Set
    End Property

    Private Sub VistaGriglia_MouseDown(sender As Object, e As MouseEventArgs) Handles VistaGriglia.MouseDown
        Dim VG As GridView = sender


        Dim HI As GridHitInfo = VG.CalcHitInfo(New Point(e.X, e.Y))
        If HI.InRowCell Then
            ' Clicks in the filter row are ignored, leaving it for typing filters.
            If VistaGriglia.IsFilterRow(HI.RowHandle) Then
                Exit Sub
            ElseIf e.Button = MouseButtons.Left Then
                Dim DR As DataRow = VG.GetDataRow(HI.RowHandle)
                NomeCampoSelezionato = DR("nomecampo")
                Close()
            End If
        End If

        HI = Nothing
    End Sub
End Class
