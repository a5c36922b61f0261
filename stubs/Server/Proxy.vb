' Stand-in for the vendor's servers (account and store "_master", cloud sync "_sync", AI, help desk,
' online templates, error log). It covers only what this program calls. It is an HTTP proxy on
' 127.0.0.1: the program reaches it through its proxy setting (NT.Proxy/NT.PortaProxy) or the
' http_proxy variable, so its URLs stay as they are. HTTPS arrives as CONNECT and is answered with a
' certificate for the host signed by the local authority that setup-ca.sh makes.
' Start: mono Server.exe [port=8888] [folder=stubs/Server, holding ca/ and templates/] [data folder=<folder>/data]
Imports System.IO
Imports System.Net
Imports System.Net.Security
Imports System.Net.Sockets
Imports System.Security.Authentication
Imports System.Security.Cryptography.X509Certificates
Imports System.Text
Imports System.Threading

Module Proxy
    Public Cartella As String, CartellaDati As String
    Private Certificati As New Dictionary(Of String, X509Certificate2)

    Sub Main(args As String())
        Dim porta As Integer = If(args.Length > 0, CInt(args(0)), 8888)
        Cartella = Path.GetFullPath(If(args.Length > 1, args(1), Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../..")))
        CartellaDati = If(args.Length > 2, Path.GetFullPath(args(2)), Path.Combine(Cartella, "data"))
        Servizi.Carica()
        Dim ascolto As New TcpListener(IPAddress.Loopback, porta)
        ascolto.Start()
        Console.WriteLine("Zenrerex server stand-in on 127.0.0.1:" & porta & ", data in " & CartellaDati)
        Do
            Dim cliente As TcpClient = ascolto.AcceptTcpClient()
            Dim t As New Thread(Sub() Servi(cliente))
            t.IsBackground = True
            t.Start()
        Loop
    End Sub

    Private Sub Servi(cliente As TcpClient)
        Try
            Using cliente
                ' Connections are kept alive: a client may send more requests on one connection or tunnel.
                Dim flusso As Stream = cliente.GetStream(), host As String = Nothing
                Do
                    Dim riga As String = LeggiRiga(flusso)
                    If riga Is Nothing Then Return
                    Dim intestazioni = LeggiIntestazioni(flusso)
                    Dim parti() As String = riga.Split(" "c)
                    If parti(0) = "CONNECT" Then
                        host = parti(1).Split(":"c)(0)
                        Dim ok As Byte() = Encoding.ASCII.GetBytes("HTTP/1.1 200 Connection established" & vbCrLf & vbCrLf)
                        flusso.Write(ok, 0, ok.Length)
                        Dim ssl As New SslStream(flusso, False)
                        ssl.AuthenticateAsServer(Certificato(host), False, SslProtocols.Tls12, False)
                        flusso = ssl
                    ElseIf host IsNot Nothing Then
                        Rispondi(flusso, parti(0), New Uri("https://" & host & parti(1)), intestazioni)
                    Else
                        Rispondi(flusso, parti(0), If(parti(1).StartsWith("/"), New Uri("http://" & intestazioni("host") & parti(1)), New Uri(parti(1))), intestazioni)
                    End If
                Loop
            End Using
        Catch ex As Exception
            Console.WriteLine("connection: " & ex.Message)
        End Try
    End Sub

    Private Sub Rispondi(flusso As Stream, metodo As String, url As Uri, intestazioni As Dictionary(Of String, String))
        Dim corpo As Byte() = New Byte() {}
        If intestazioni.ContainsKey("expect") Then
            Dim cont As Byte() = Encoding.ASCII.GetBytes("HTTP/1.1 100 Continue" & vbCrLf & vbCrLf)
            flusso.Write(cont, 0, cont.Length)
        End If
        If intestazioni.ContainsKey("content-length") Then
            ReDim corpo(CInt(intestazioni("content-length")) - 1)
            Dim letti As Integer = 0
            While letti < corpo.Length
                Dim n As Integer = flusso.Read(corpo, letti, corpo.Length - letti)
                If n <= 0 Then Exit While
                letti += n
            End While
        End If
        Dim stato As Integer = 200, tipo As String = "application/json; charset=utf-8"
        Dim risposta As Byte()
        Try
            risposta = Servizi.Gestisci(metodo, url, corpo, stato, tipo)
        Catch ex As Exception
            stato = 500 : risposta = Encoding.UTF8.GetBytes("{""result"":""KO"",""error"":true,""code"":""500"",""message"":""stand-in: " & ex.Message.Replace("""", "'") & """}")
        End Try
        Console.WriteLine(metodo & " " & url.Host & url.PathAndQuery & " -> " & stato)
        Dim testa As String = "HTTP/1.1 " & stato & " " & If(stato = 200, "OK", "Error") & vbCrLf & "Content-Type: " & tipo & vbCrLf &
            "Content-Length: " & risposta.Length & vbCrLf & vbCrLf
        Dim b As Byte() = Encoding.ASCII.GetBytes(testa)
        flusso.Write(b, 0, b.Length)
        flusso.Write(risposta, 0, risposta.Length)
        flusso.Flush()
    End Sub

    Private Function LeggiRiga(flusso As Stream) As String
        Dim sb As New StringBuilder
        Do
            Dim c As Integer = flusso.ReadByte()
            If c < 0 Then Return If(sb.Length = 0, Nothing, sb.ToString)
            If c = 10 Then Return sb.ToString.TrimEnd(ChrW(13))
            sb.Append(ChrW(c))
        Loop
    End Function

    Private Function LeggiIntestazioni(flusso As Stream) As Dictionary(Of String, String)
        Dim d As New Dictionary(Of String, String)
        Do
            Dim r As String = LeggiRiga(flusso)
            If String.IsNullOrEmpty(r) Then Return d
            Dim i As Integer = r.IndexOf(":"c)
            If i > 0 Then d(r.Substring(0, i).Trim.ToLower) = r.Substring(i + 1).Trim
        Loop
    End Function

    ' A certificate for the host, signed by ca/ca.crt with openssl, cached in ca/hosts/.
    Private Function Certificato(host As String) As X509Certificate2
        SyncLock Certificati
            If Certificati.ContainsKey(host) Then Return Certificati(host)
            Dim ca As String = Path.Combine(Cartella, "ca")
            Dim pfx As String = Path.Combine(ca, "hosts", host & ".pfx")
            If Not File.Exists(pfx) Then
                Directory.CreateDirectory(Path.Combine(ca, "hosts"))
                Dim b As String = Path.Combine(ca, "hosts", host)
                Openssl("req -newkey rsa:2048 -nodes -keyout """ & b & ".key"" -subj ""/CN=" & host & """ -x509 -days 825 -sha256 -CA """ & ca & "/ca.crt"" -CAkey """ & ca & "/ca.key"" -addext ""subjectAltName=DNS:" & host & """ -addext ""extendedKeyUsage=serverAuth"" -out """ & b & ".crt""")
                Openssl("pkcs12 -export -inkey """ & b & ".key"" -in """ & b & ".crt"" -out """ & pfx & """ -passout pass:standin -keypbe PBE-SHA1-3DES -certpbe PBE-SHA1-3DES -macalg sha1")
            End If
            Dim c As New X509Certificate2(pfx, "standin", X509KeyStorageFlags.Exportable)
            Certificati(host) = c
            Return c
        End SyncLock
    End Function

    Private Sub Openssl(argomenti As String)
        Dim p As Process = Process.Start(New ProcessStartInfo("openssl", argomenti) With {.UseShellExecute = False, .RedirectStandardError = True})
        Dim err As String = p.StandardError.ReadToEnd()
        p.WaitForExit()
        If p.ExitCode <> 0 Then Throw New Exception("openssl: " & err)
    End Sub
End Module
