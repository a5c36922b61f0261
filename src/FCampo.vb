' Declares the controls of a DevExpress form: two vertical grids with category and editor rows,
' the combo box, color picker, checked combo, check, text and spin repository editors kept next to
' them, and three table layout panels with buttons. Every control field is declared WithEvents, so
' handlers bound with Handles follow the field if it is reassigned. The form also carries a
' DataRow in Riga and a CEditorCampi reference, and its Dispose override frees the components
' container before the base form cleanup.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class FCampo
    Inherits DevExpress.XtraEditors.XtraForm

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    Friend WithEvents TableLayoutPanel1 As TableLayoutPanel
    Friend WithEvents SimpleButton4 As DevExpress.XtraEditors.SimpleButton
    ''' <summary>
    ''' Vertical grid: properties are laid out as rows, and the category rows below group the editor
    ''' rows for display.
    ''' </summary>
    Friend WithEvents VGridControl1 As DevExpress.XtraVerticalGrid.VGridControl
    ''' <summary>
    ''' Repository items are editor templates; a grid row uses one through its row editor setting,
    ''' and a single item can serve several rows, so changing one may affect every row bound to it.
    ''' </summary>
    Friend WithEvents RepositoryItemComboBox1 As DevExpress.XtraEditors.Repository.RepositoryItemComboBox
    Friend WithEvents RepositoryItemComboBox2 As DevExpress.XtraEditors.Repository.RepositoryItemComboBox
    Friend WithEvents RepositoryItemComboBox3 As DevExpress.XtraEditors.Repository.RepositoryItemComboBox
    Friend WithEvents RepositoryItemComboBox4 As DevExpress.XtraEditors.Repository.RepositoryItemComboBox
    Friend WithEvents RepositoryItemColorPickEdit1 As DevExpress.XtraEditors.Repository.RepositoryItemColorPickEdit
    ''' <summary>
    ''' CategoryRow only groups and folds the editor rows under it and holds no value of its own.
    ''' </summary>
    Friend WithEvents category As DevExpress.XtraVerticalGrid.Rows.CategoryRow
    Friend WithEvents row As DevExpress.XtraVerticalGrid.Rows.EditorRow
    Friend WithEvents row1 As DevExpress.XtraVerticalGrid.Rows.EditorRow
    Friend WithEvents row2 As DevExpress.XtraVerticalGrid.Rows.EditorRow
    Friend WithEvents row3 As DevExpress.XtraVerticalGrid.Rows.EditorRow
    Friend WithEvents row4 As DevExpress.XtraVerticalGrid.Rows.EditorRow
    Friend WithEvents category2 As DevExpress.XtraVerticalGrid.Rows.CategoryRow
    Friend WithEvents row5 As DevExpress.XtraVerticalGrid.Rows.EditorRow
    Friend WithEvents row6 As DevExpress.XtraVerticalGrid.Rows.EditorRow
    Friend WithEvents row7 As DevExpress.XtraVerticalGrid.Rows.EditorRow
    Friend WithEvents row8 As DevExpress.XtraVerticalGrid.Rows.EditorRow
    Friend WithEvents row9 As DevExpress.XtraVerticalGrid.Rows.EditorRow
    Friend WithEvents row10 As DevExpress.XtraVerticalGrid.Rows.EditorRow
    ''' <summary>
    ''' Second vertical grid, declared apart from VGridControl1.
    ''' </summary>
    Friend WithEvents VGridControl2 As DevExpress.XtraVerticalGrid.VGridControl
    Friend WithEvents RepositoryItemCheckedComboBoxEdit1 As DevExpress.XtraEditors.Repository.RepositoryItemCheckedComboBoxEdit
    Friend WithEvents category3 As DevExpress.XtraVerticalGrid.Rows.CategoryRow
    Friend WithEvents row11 As DevExpress.XtraVerticalGrid.Rows.EditorRow
    Friend WithEvents row12 As DevExpress.XtraVerticalGrid.Rows.EditorRow
    Friend WithEvents row13 As DevExpress.XtraVerticalGrid.Rows.EditorRow
    Friend WithEvents RepositoryItemCheckEdit1 As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
    Friend WithEvents row15 As DevExpress.XtraVerticalGrid.Rows.EditorRow
    Friend WithEvents row14 As DevExpress.XtraVerticalGrid.Rows.EditorRow
    Friend WithEvents row16 As DevExpress.XtraVerticalGrid.Rows.EditorRow
    Friend WithEvents category1 As DevExpress.XtraVerticalGrid.Rows.CategoryRow
    Friend WithEvents RepositoryItemTextEdit1 As DevExpress.XtraEditors.Repository.RepositoryItemTextEdit
    Friend WithEvents RepositoryItemCheckEdit2 As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
    Friend WithEvents row17 As DevExpress.XtraVerticalGrid.Rows.EditorRow
    ''' <summary>
    ''' Table layout panels place the buttons and grids by row and column cells rather than fixed
    ''' coordinates.
    ''' </summary>
    Friend WithEvents TableLayoutPanel2 As TableLayoutPanel
    Friend WithEvents SimpleButton1 As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents row18 As DevExpress.XtraVerticalGrid.Rows.EditorRow
    Friend WithEvents TableLayoutPanel3 As TableLayoutPanel
    Friend WithEvents SimpleButton2 As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents RepositoryItemSpinEdit1 As DevExpress.XtraEditors.Repository.RepositoryItemSpinEdit
    Friend WithEvents row19 As DevExpress.XtraVerticalGrid.Rows.EditorRow
    Friend WithEvents row20 As DevExpress.XtraVerticalGrid.Rows.EditorRow
    Friend WithEvents RepositoryItemComboBox5 As DevExpress.XtraEditors.Repository.RepositoryItemComboBox

    ''' <summary>
    ''' Public field holding a reference to the row, so edits to its columns act on the row object
    ''' itself and show in its DataTable, and any caller can replace it.
    ''' </summary>
    Public Riga As DataRow

    ' ATTENZIONE: chiunque modifichi nuove funzionalità sulle estensioni deve applicare le stesse modifiche nel manuale "estensioni_di_nios"
    ' (Utilizzare per testare/ applicare le modifiche il campo di test indicato nel manuale nella tabella clienti ente 2)

    Private _EditorCampi As CEditorCampi

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' When disposing is False the call comes from finalization, where other managed objects
        ' must not be touched. The Nothing check covers a form whose container was never created.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' Runs in both cases so the base form always releases its window handle and its own
        ' resources.
        MyBase.Dispose(disposing)
    End Sub

End Class
