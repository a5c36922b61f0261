' Contract for one chat bubble: the message text, a JSON reply, colours, widths, height, left or
' right placement and the person's icon.
Imports Newtonsoft.Json.Linq

Public Interface IChatQuadro
    Property Messaggio As String
    Property Risposta As JObject
    Property ColoreSfondo As Color
    Property ColoreQuadro As Color
    Property ColoreTesto As Color
    Property ColoreBarra As Color
    Property Larghezza As Integer
    Property LarghezzaQuadro As Integer
    Property Alto As Integer
    Property PosizioneSinistra As Boolean
    Property IconaPersona As Image
End Interface
