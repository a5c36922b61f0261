''' <summary>
''' Contract for a table-backed tab page: CaricaDati loads it from an SQL string and returns failure
''' details by reference, and PremoBottonePOP handles bar item clicks.
''' </summary>
Friend Interface IPagina
    Function CaricaDati(StringaSQL As String, ByRef errore As CPocketSell.CErrore) As Boolean
    Sub PremoBottonePOP(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs)
    ReadOnly Property Tabella As CTabella
    Property VisualizzaTabella As Boolean
    Property TipoModulo As CDati.TipoModulo
    Property NumeroArchivio As Integer
    Property Cestino As Integer
    Property PaginaTAB As DevExpress.XtraTab.XtraTabPage
    Property Editabile As Boolean
    Property VoceMenu As FMain.CVoceMenu
End Interface
