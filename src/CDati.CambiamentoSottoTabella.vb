' Opens a lookup popup when the text of a ButtonEdit begins to change, and passes the typed value
' into that popup. The editor's Parent decides the path: a CSottoTabella field or a cell in a
' GridControl. Each path finds its popup in SottoTabelle by key, links it to its caller, refreshes
' it, shows it below the editor and copies the new text into the popup's own search box.
Imports DevExpress.Spreadsheet.Commands
Imports DevExpress.Spreadsheet.Model
Imports DevExpress.Utils.Drawing
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraGrid.Views.Grid.ViewInfo
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports System.Data.SqlClient
Imports System.Net.Http
Imports System.Runtime.CompilerServices
Imports System.Runtime.Serialization.Formatters.Binary

Partial Class CDati


    Public Sub CambiamentoRigaSottoTabella(sender As Object, e As ChangingEventArgs)
        Dim about As Object = CType(sender, ButtonEdit).Parent
        If TypeOf (about) Is CSottoTabella Then
            With CType(about, CSottoTabella)
                ' A blocked field never opens its popup, so typing here only changes the field
                ' itself.
                If .Bloccato Then Return
                ' The block runs only while the popup is hidden, so once it is open later
                ' keystrokes do not reset or reposition it.
                If SottoTabelle.ContainsKey(.Chiave) AndAlso Not SottoTabelle(.Chiave).Contenitore.Visible Then
                    SottoTabelle(.Chiave).ControlloPadre = CType(about, CSottoTabella)
                    SottoTabelle(.Chiave).XtraTabControl1.SelectedTabPage = SottoTabelle(.Chiave).XtraTabPage1
                    SottoTabelle(.Chiave).AggiornaSottoTabella(.ElencoCampi)
                    SottoTabelle(.Chiave).AzzeraFiltro(True)
                    SottoTabelle(.Chiave).XtraTabControl1.Width = .TextEdit1.Width
                    ' The screen point is the bottom-left corner of TextEdit1, so the popup opens
                    ' just under the field and matches its width.
                    SottoTabelle(.Chiave).Contenitore.Show(.TextEdit1.PointToScreen(New Point(0, .TextEdit1.Height)))
                    SottoTabelle(.Chiave).TextEdit1.Focus()
                    SottoTabelle(.Chiave).TextEdit1.Text = e.NewValue
                    SottoTabelle(.Chiave).TextEdit1.Focus()
                    ' Clearing the selection and putting the caret after the last character lets
                    ' the user keep typing after the seeded value.
                    SottoTabelle(.Chiave).TextEdit1.SelectionLength = 0
                    SottoTabelle(.Chiave).TextEdit1.SelectionStart = Len(SottoTabelle(.Chiave).TextEdit1.Text)
                End If

            End With
        End If
        If TypeOf (about) Is GridControl Then
            With CType(about, GridControl)
                Dim GV As GridView = .MainView
                Dim RB As RepositoryItemButtonEdit = GV.FocusedColumn.ColumnEdit
                Dim BST As GridViewInfo = GV.GetViewInfo
                ' The key is the column editor's Tag, so every cell that shares that repository
                ' item opens the same popup.
                If SottoTabelle.ContainsKey(RB.Tag) AndAlso Not SottoTabelle(RB.Tag).Contenitore.Visible Then
                    SottoTabelle(RB.Tag).TabellaPadre = GV.Tag
                    ' These bounds are relative to the grid control, so the grid's own
                    ' PointToScreen turns their bottom-left corner into the popup position.
                    Dim BB As Rectangle = BST.GetGridCellInfo(GV.FocusedRowHandle, GV.FocusedColumn).Bounds
                    SottoTabelle(RB.Tag).XtraTabControl1.SelectedTabPage = SottoTabelle(RB.Tag).XtraTabPage1
                    SottoTabelle(RB.Tag).RigaAttuale = GV.GetDataRow(GV.FocusedRowHandle)
                    SottoTabelle(RB.Tag).AggiornaSottoTabella(SottoTabelle(RB.Tag).RigaAttuale)
                    SottoTabelle(RB.Tag).Contenitore.Show(.PointToScreen(New Point(BB.Left, BB.Bottom)))
                    SottoTabelle(RB.Tag).TextEdit1.Text = e.NewValue
                    SottoTabelle(RB.Tag).TextEdit1.Focus()
                    SottoTabelle(RB.Tag).TextEdit1.SelectionLength = 0
                    SottoTabelle(RB.Tag).TextEdit1.SelectionStart = Len(SottoTabelle(RB.Tag).TextEdit1.Text)
                End If

            End With
        End If
    End Sub

End Class
