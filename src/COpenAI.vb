' Sends a prompt to a local HTTP service as a JSON POST to "/prompt" and returns the service's
' JSON reply as a JObject. The request bundles the current system's database name, user name and
' password, the AI key held by this instance, the active account's token, the prompt and the
' request type. Every returned object, success or failure, carries "startdate" and "seconds" for
' timing. Any exception is caught and turned into a "KO" object with error code "AI1", so callers
' always get an object back.
Imports Newtonsoft.Json

Class COpenAI

    Public Enum TipoRichiesta
        Nessun
        Generica
        SQL
    End Enum

    Private URLServer As String = "http://127.0.0.1:5001"

    Private _Key_AI As String = ""
    Public Property Key_AI As String
        Get
            Return _Key_AI
        End Get
        Set(value As String)
            _Key_AI = value
        End Set
    End Property


    Public Sub New(Key_AI As String)
        _Key_AI = Key_AI
    End Sub


    Public Function InviaRichiesta(Messaggio As String, Tipo As TipoRichiesta) As Newtonsoft.Json.Linq.JObject

        Dim TheStartDate As System.DateTime = Now
        Try


            Dim Richiesta As Net.HttpWebRequest = MMain.NT.CreaConnessioneHTTP(URLServer & "/prompt")
            Richiesta.Method = "POST"
            Richiesta.ContentType = "application/json ;charset=utf-8"

            ' Both Nessun and Generica send "generic"; only SQL sends "sql".
            Dim TipoRich = "generic"

            If Tipo = TipoRichiesta.SQL Then
                TipoRich = "sql"
            End If

            Dim dati As New Dictionary(Of String, Object) From {
                {"dbname", MMain.NT.Sistema.NomeSistema},
                {"username", MMain.NT.Sistema.NomeUtente},
                {"password", MMain.NT.Sistema.PassWordUtente},
                {"keyai", _Key_AI},
                {"token", MMain.NT.AccountMCP(MMain.NT.AccountAttuale).TokenAccount},
                {"prompt", Messaggio},
                {"typeai", "openai"},
                {"modelai", "gpt-3.5-turbo-instruct"},
                {"type", TipoRich}
            }


            Dim DatiJson As String = JsonConvert.SerializeObject(dati)
            Dim datibytes As Byte() = Text.Encoding.UTF8.GetBytes(DatiJson)
            ' The length is the UTF-8 byte count, not the character count, so a non-ASCII
            ' character such as "è" counts as 2.
            Richiesta.ContentLength = datibytes.Length

            Dim dataStream As IO.Stream = Richiesta.GetRequestStream()
            dataStream.Write(datibytes, 0, datibytes.Length)
            dataStream.Close()

            Dim risposta As Newtonsoft.Json.Linq.JObject = Nothing
            Using response As Net.HttpWebResponse = Richiesta.GetResponse()
                Using reader As IO.StreamReader = New IO.StreamReader(response.GetResponseStream(), Text.Encoding.UTF8)
                    risposta = Newtonsoft.Json.JsonConvert.DeserializeObject(Of Newtonsoft.Json.Linq.JObject)(reader.ReadToEnd())
                End Using
            End Using

            ' If the reply already has "startdate" or "seconds", or the body is empty so risposta
            ' is Nothing, this line throws and the Catch returns a KO object instead.
            risposta.Add("startdate", TheStartDate)
            risposta.Add("seconds", SecondiRisposta(TheStartDate))

            Return risposta

        Catch ex As Exception

            ' A non-success HTTP status makes GetResponse throw a WebException, so server errors
            ' also end here with its message.
            Dim risposta As New Newtonsoft.Json.Linq.JObject From {{"result", "KO"}, {"error_code", "AI1"}, {"error_message", ex.Message}, {"startdate", TheStartDate}, {"seconds", SecondiRisposta(TheStartDate)}}

            Return risposta
        End Try

    End Function


    ''' <summary>
    ''' Math.Round with default banker's rounding: 2.5 elapsed seconds gives 2, 3.5 gives 4.
    ''' </summary>
    Public Function SecondiRisposta(DataInizio As Date) As Integer
        Return CInt(Math.Round(Now.Subtract(DataInizio).TotalSeconds, 0))
    End Function

End Class
