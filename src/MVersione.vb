' Sends an AI prompt as a JSON POST to a configurable server and returns the server's JSON reply,
' stamped with when the call started and how many seconds it took. The module's database check
' resets the error and reports success. URLSERVER and KEYAPI are read on each call of sendrequest,
' so they must be set before it. Failures during the request or parsing are turned into a KO
' object with the same timing fields rather than an exception.
Imports System.Text
Imports System.IO
Imports Newtonsoft.Json.Linq
Imports System.Net
Imports DevExpress.XtraReports.Design

Module MVersione
  Public Function ControllaDataBaseSpecifico(Sistema As CSistema, ByRef errore As CPocketSell.CErrore) As Boolean
    errore.Reset()
    Return True
  End Function
  Public Sub AggiornaSezioniSpecifiche(NomeTabella As String, Riga As DataRow, ByRef errore As CPocketSell.CErrore)

  End Sub
  Public Sub AggiornaSezioniSpecifiche(Dettaglio As IDettaglio, ByRef errore As CPocketSell.CErrore)

  End Sub
  Public Sub AggiungiSezioniSpecifiche(ByRef Sistema As CSistema)

  End Sub
  Public Sub AggiungiPannelliSpecifici(Dettaglio As IDettaglio, NomeTabella As String)

  End Sub
End Module
Friend Class COpenAIZenrerex
  Implements IAIZenrerex

  Private _URL As String = "https://app.zenrerex.example"
  Private _KEYAPI As String = ""
  Public Property URLSERVER As String Implements IAIZenrerex.URLSERVER
    Get
      Return _URL
    End Get
    Set(value As String)
      _URL = value
    End Set
  End Property

  Public Property KEYAPI As String Implements IAIZenrerex.KEYAPI
    Get
      Return _KEYAPI
    End Get
    Set(value As String)
      _KEYAPI = value
    End Set
  End Property

  ''' <summary>
  ''' The request body combines the current system name, AI model and the current account's token
  ''' with the caller's arguments, which are passed through unchanged.
  ''' </summary>
  Public Function sendrequest(typeservice As String, prompt As String, descriptiondb As String) As JObject Implements IAIZenrerex.sendrequest
    Errore.Reset()
    Dim startdate As DateTime = Now
    Try

      Dim req As HttpWebRequest = NT.CreaConnessioneHTTP(URLSERVER & "/prompt")
      ' Imposta la richiesta come POST
      req.Method = "POST"
      ' Definisce il tipo di contenuto (JSON)
      req.ContentType = "application/json ;charset=utf-8"

      ' Prepara i dati
      Dim body As Dictionary(Of String, Object) = New Dictionary(Of String, Object) From {
        {"dbname", NT.Sistema.NomeSistema},
        {"keyai", Me.KEYAPI},
        {"token", NT.AccountMCP(NT.AccountAttuale).TokenAccount},
        {"prompt", prompt},
        {"descdb", descriptiondb},
        {"typeai", NT.Sistema.ModelloAI},
        {"typeservice", typeservice}
      }

      ' Converte l'oggetto in JSON
      Dim json As String = Newtonsoft.Json.JsonConvert.SerializeObject(body)
      ' Scrive il JSON nel corpo della richiesta
      Dim byteArray As Byte() = Encoding.UTF8.GetBytes(json)
      ' The length is the UTF-8 byte count, not the character count, so non-ASCII text in the
      ' prompt is sized correctly.
      req.ContentLength = byteArray.Length

      ' The body must be written and the stream closed before GetResponse is called.
      Dim stream = req.GetRequestStream()
      stream.Write(byteArray, 0, byteArray.Length)
      stream.Close()

      ' Gestisce la risposta
      Dim resp As String
      Using res As HttpWebResponse = CType(req.GetResponse(), HttpWebResponse)
        Using reader As New StreamReader(res.GetResponseStream(), System.Text.Encoding.UTF8)
          resp = reader.ReadToEnd()
        End Using
      End Using

      ' Timing fields are added after parsing, so a reply that already holds startdate or seconds
      ' makes Add throw, and the call ends in the KO branch.
      Dim jres = Newtonsoft.Json.JsonConvert.DeserializeObject(Of Newtonsoft.Json.Linq.JObject)(resp)
      jres.Add("startdate", startdate)
      jres.Add("seconds", SecondiRisposta(startdate))
      Return jres

    Catch ex As Exception
      ' Error code AI1 covers any exception here, whether network, HTTP status or JSON parse, and
      ' the message is the exception's own text.
      Return New JObject From {
       {"result", "KO"},
       {"error_code", "AI1"},
       {"error_message", ex.Message},
       {"startdate", startdate},
       {"seconds", SecondiRisposta(startdate)}
     }
    End Try
  End Function
  ''' <summary>
  ''' Rounds elapsed seconds to the nearest whole number with banker's rounding, so 2.5 s gives 2
  ''' and 3.6 s gives 4.
  ''' </summary>
  Public Function SecondiRisposta(DataInizio As Date) As Integer
    Return CInt(Math.Round(Now.Subtract(DataInizio).TotalSeconds, 0))
  End Function
End Class
