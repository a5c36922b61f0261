Partial Class CEditorSettaggi
    Inherits System.Windows.Forms.UserControl

End Class
