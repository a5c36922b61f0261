' Contract for sending a typed prompt and a database description to a server, with the reply
' returned as JSON.
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Public Interface IAIZenrerex
    Property URLSERVER As String
    Property KEYAPI As String
    Function sendrequest(ByVal typerequest As String, ByVal prompt As String, ByVal descriptiondb As String) As JObject
End Interface
