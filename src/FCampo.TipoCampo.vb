' Keeps a grid row and the current field type in step with the combo box's chosen value.
Imports DevExpress.XtraEditors
Imports DevExpress.XtraVerticalGrid
Imports NCalc

Partial Friend Class FCampo
    Inherits DevExpress.XtraEditors.XtraForm

    Private Sub RepositoryItemComboBox2_SelectedIndexChanged(sender As Object, e As EventArgs) Handles RepositoryItemComboBox2.SelectedIndexChanged
        Dim f As ComboBoxEdit = sender
        row1.Properties.Value = f.EditValue
        ' The current type becomes the first element of the entry looked up by that value.
        TipoCampoAttuale = ElencoTipoCampi(f.EditValue)(0)
    End Sub


End Class
