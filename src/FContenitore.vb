Friend Class FContenitore
    Inherits DevExpress.XtraEditors.XtraForm
    Sub New()

        ' Chiamata richiesta da Progettazione Windows Form.
        InitializeComponent()

        'Carichi le impostazioni di visualizzazione
        LookAndFeel.SkinName = SkinFinestra
        ' Sets the application icon at runtime; the designer sets none.
        Icon = My.Resources.AppIcon

    End Sub
End Class
