''' <summary>
''' Pagina dell'editor dello schema mobile (CEDettaglioMobile) che ospita una tabella collegata:
''' sezione superiore (riga 0), griglia CETabellaMobile (riga 1, la aggiunge InserisciCampi),
''' sezione inferiore (riga 2). Le altezze delle righe 0 e 2 le imposta InserisciCampi.
''' </summary>
Friend Class CESezioneTabella
    Inherits UserControl

    Public Tabella As CETabellaMobile = Nothing
    Public PaginaTAB As DevExpress.XtraTab.XtraTabPage = Nothing
    Friend WithEvents TableLayoutPanel1 As New TableLayoutPanel
    Friend WithEvents SchemaSuperiore As New CESezioneMobile
    Friend WithEvents SchemaInferiore As New CESezioneMobile

    Public Sub New()
        TableLayoutPanel1.ColumnCount = 1
        TableLayoutPanel1.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 100))
        TableLayoutPanel1.RowCount = 3
        TableLayoutPanel1.RowStyles.Add(New RowStyle(SizeType.Absolute, 0))
        TableLayoutPanel1.RowStyles.Add(New RowStyle(SizeType.Percent, 100))
        TableLayoutPanel1.RowStyles.Add(New RowStyle(SizeType.Absolute, 0))
        TableLayoutPanel1.Margin = New Padding(0)
        TableLayoutPanel1.Dock = DockStyle.Fill
        SchemaSuperiore.Margin = New Padding(0)
        SchemaInferiore.Margin = New Padding(0)
        SchemaSuperiore.Dock = DockStyle.Fill
        SchemaInferiore.Dock = DockStyle.Fill
        TableLayoutPanel1.Controls.Add(SchemaSuperiore, 0, 0)
        TableLayoutPanel1.Controls.Add(SchemaInferiore, 0, 2)
        Me.Controls.Add(TableLayoutPanel1)
    End Sub

    'Al ridimensionamento di una sezione la sua riga segue l'altezza dei campi
    Private Sub Schema_RidimensionatoSchema(Schema As CESezioneMobile) Handles SchemaSuperiore.RidimensionatoSchema, SchemaInferiore.RidimensionatoSchema
        TableLayoutPanel1.RowStyles(If(Schema.Equals(SchemaSuperiore), 0, 2)).Height = Schema.AltezzaMassima
    End Sub
End Class
