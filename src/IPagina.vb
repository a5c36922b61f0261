Friend Interface IPagina
    ''' <summary>
    ''' errore is ByRef, so the implementation may hand the caller a new error object.
    ''' </summary>
    Function CaricaDati(StringaSQL As String, ByRef errore As CPocketSell.CErrore) As Boolean
    Sub PremoBottonePOP(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs)
End Interface
