' Contract for a dashboard widget under a CDashBoard parent, configured through JSON Parametri and
' refreshed for a named table by AggiornaDati.
Imports Newtonsoft.Json.Linq

Friend Interface IWidget

    Property NomeWidget As String
    Property Parametri As JObject
    Sub ImpostaParametri()
    ReadOnly Property TipoWidget As CDashBoard.TipoWidget

    Property Padre As CDashBoard
    Property TagC As Object
    'Elementi per la posizione
    Property DockC As DockStyle

    Sub AggiornaDati(NomeTabella As String)
    Property VisualizzaBordo As Boolean
End Interface
