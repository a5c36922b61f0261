''' <summary>
''' Pagina della scheda a runtime (CDettaglioMobile) che ospita una tabella collegata: sezione
''' superiore (riga 0), griglia CTabella (riga 1), sezione inferiore (riga 2). E' la controparte di
''' CESezioneTabella dell'editor; CLUA.hideatable la cerca per NomeTabella.
''' </summary>
Friend Class CSezioneTabella
    Inherits UserControl

    ''' <summary>
    ''' The linked grid. NomeTabella returns "" while this is Nothing, so a lookup by table name
    ''' never matches an empty page.
    ''' </summary>
    Public Tabella As CTabella = Nothing
    Public PaginaTAB As DevExpress.XtraTab.XtraTabPage = Nothing
    Friend WithEvents TableLayoutPanel1 As New TableLayoutPanel
    Friend WithEvents SchemaSuperiore As New CSezioneMobile
    Friend WithEvents SchemaInferiore As New CSezioneMobile

    Public ReadOnly Property NomeTabella As String
        Get
            If IsNothing(Tabella) Then Return ""
            Return Tabella.NomeTabella
        End Get
    End Property

    ''' <summary>
    ''' The constructor places only the two sections, in rows 0 and 2. Row 1, at 100 percent, takes
    ''' all the height they leave free.
    ''' </summary>
    Public Sub New()
        TableLayoutPanel1.ColumnCount = 1
        TableLayoutPanel1.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 100))
        TableLayoutPanel1.RowCount = 3
        ' Rows 0 and 2 start with an absolute height of 0, so a section with no fields takes no
        ' space.
        TableLayoutPanel1.RowStyles.Add(New RowStyle(SizeType.Absolute, 0))
        TableLayoutPanel1.RowStyles.Add(New RowStyle(SizeType.Percent, 100))
        TableLayoutPanel1.RowStyles.Add(New RowStyle(SizeType.Absolute, 0))
        TableLayoutPanel1.Margin = New Padding(0)
        TableLayoutPanel1.Dock = DockStyle.Fill
        For Each S As CSezioneMobile In {SchemaSuperiore, SchemaInferiore}
            S.Pannello = ""
            S.Margin = New Padding(0)
            S.Dock = DockStyle.Fill
        Next
        TableLayoutPanel1.Controls.Add(SchemaSuperiore, 0, 0)
        TableLayoutPanel1.Controls.Add(SchemaInferiore, 0, 2)
        Me.Controls.Add(TableLayoutPanel1)
    End Sub

    Private Sub Schema_RidimensionatoSchema(Schema As CSezioneMobile) Handles SchemaSuperiore.RidimensionatoSchema, SchemaInferiore.RidimensionatoSchema
        ' The row is chosen by which section raised the event: the upper one maps to 0, any other
        ' to 2. A field array whose upper bound is 0 counts as empty and collapses the row;
        ' otherwise the row takes AltezzaMassima.
        TableLayoutPanel1.RowStyles(If(Schema.Equals(SchemaSuperiore), 0, 2)).Height = If(UBound(Schema.ElencoCampiSchema) = 0, 0, Schema.AltezzaMassima)
    End Sub

    'Le righe 0 e 2 seguono l'altezza dei campi delle due sezioni (0 se vuote)
    Public Sub AllineaSezioni()
        ' The fields are aligned first, so that AltezzaMassima is current when the row heights are
        ' read.
        SchemaSuperiore.AllineaCampi()
        SchemaInferiore.AllineaCampi()
        TableLayoutPanel1.RowStyles(0).Height = If(UBound(SchemaSuperiore.ElencoCampiSchema) = 0, 0, SchemaSuperiore.AltezzaMassima)
        TableLayoutPanel1.RowStyles(2).Height = If(UBound(SchemaInferiore.ElencoCampiSchema) = 0, 0, SchemaInferiore.AltezzaMassima)
    End Sub
End Class
