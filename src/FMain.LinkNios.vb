' Sends queued error reports to a remote endpoint as JSON POST requests, and turns link objects
' read from JSON into actions. GestisciLinkNios branches on the link's "type": it shows a note,
' builds a pop-up menu of further links, opens a web address, opens a record detail, runs a stored
' Lua script with parameters, or selects a navigation menu entry. Pop-up menu items carry their
' own link object and the FocusFM flag to PremoBottonePOP, so a chosen item is handled later from
' there. CVoceMenu holds one navigation entry and links to its parent and its archive children.
Imports Zenrerex.CDati

Partial Friend Class FMain
    Inherits DevExpress.XtraEditors.XtraForm

    ''' <summary>
    ''' Callbacks that take errore receive it ByRef, so the target can hand an error object back to
    ''' the caller.
    ''' </summary>
    Public Delegate Sub CallBackAggiornaAnagrafiche(NomeTabella As String, Riga As DataRow, ByRef errore As CPocketSell.CErrore)
    Public Delegate Sub CallBackGeneraMenu(ChiudiTutto As String, ByRef errore As CPocketSell.CErrore)
    Public Delegate Sub CallBackIconaSinc()
    Public Delegate Sub CallBackScattaOrologio(state As Object)
    Public Delegate Sub CallBackTitoloForm()
    Public Delegate Sub CallBackVisualizzaErrore(messaggio As String)

    Private Structure DatMessaggio

        Dim Tipo As String
        Dim Messaggio As String
        Dim Link As String

    End Structure

    Public Enum TipoOrdine As Integer
        Nessuno = 0
        Standard = 1
        Professional = 2
        CloudS = 3
        CloudM = 4
        CloudL = 5
        CloudZero = 9
        NuovoCloudS = 6
        NuovoCloudM = 7
        NuovoCloudL = 8
        NuovoCloudZero = 9
    End Enum

    Async Sub InviaErrori()

        ' With Expect100Continue off, the POST body goes out with the headers instead of waiting
        ' for a 100-Continue reply.
        Net.ServicePointManager.Expect100Continue = False

        ' Each report has its own Try, so a failed post is skipped silently and the loop moves on
        ' to the next report.
        Try

            ' Each report is read by the keys ida, lingua, codice, seme, user and descrizione. A
            ' missing key throws, and the inner Catch skips that report. A Nothing value is sent
            ' as an empty string, and every value is URL-escaped.
            For Each ErroreDaInviare As Dictionary(Of String, String) In NT.ElencoMessaggiErrori
                Try

                Dim myHttpWebRequest As Net.HttpWebRequest


                ' When the current account's IdAccount is 0 the user_mail parameter is left out.
                ' Otherwise the report's "user" value is added between ida and lang.
                If NT.AccountMCP(NT.AccountAttuale).IdAccount = 0 Then

                    myHttpWebRequest = NT.CreaConnessioneHTTP("https://app.errorlog.example/_master/?action=stat_error&system=" & Uri.EscapeDataString(LCase(SiglaProgramma)) & "&ida=" & Uri.EscapeDataString(If(ErroreDaInviare("ida"), "")) & "&lang=" & Uri.EscapeDataString(If(ErroreDaInviare("lingua"), "")) & "&error_code=" & Uri.EscapeDataString(If(ErroreDaInviare("codice"), "")) & "&seed=" & Uri.EscapeDataString(If(ErroreDaInviare("seme"), "")))

                Else

                    myHttpWebRequest = NT.CreaConnessioneHTTP("https://app.errorlog.example/_master/?action=stat_error&system=" & Uri.EscapeDataString(LCase(SiglaProgramma)) & "&ida=" & Uri.EscapeDataString(If(ErroreDaInviare("ida"), "")) & "&user_mail=" & Uri.EscapeDataString(If(ErroreDaInviare("user"), "")) & "&lang=" & Uri.EscapeDataString(If(ErroreDaInviare("lingua"), "")) & "&error_code=" & Uri.EscapeDataString(If(ErroreDaInviare("codice"), "")) & "&seed=" & Uri.EscapeDataString(If(ErroreDaInviare("seme"), "")))

                End If


                myHttpWebRequest.ContentType = "application/json" 'sets content type
                myHttpWebRequest.Method = "POST" 'sets request method

                'Write JSON byte[] into a Stream
                Dim messaggio As New Dictionary(Of String, String)
                ' The body is a JSON object with the single property error_message, for example
                ' {"error_message":"text"}, encoded as UTF-8. ContentLength has to be set before
                ' GetRequestStream is called.
                messaggio.Add("error_message", ErroreDaInviare("descrizione"))

                Dim buf() As Byte = System.Text.Encoding.UTF8.GetBytes(Newtonsoft.Json.JsonConvert.SerializeObject(messaggio))

                myHttpWebRequest.ContentLength = buf.Length 'sets content length - prolly don't need this line

                myHttpWebRequest.ContentLength = buf.Length 'sets content length

                Dim newStream As IO.Stream
                ' The Finally closes the request stream even when Write fails, before the
                ' exception reaches the inner Catch.
                newStream = myHttpWebRequest.GetRequestStream()
                Try
                    newStream.Write(buf, 0, buf.Length)
                Finally
                    newStream.Close()
                End Try
                Dim myHttpWebResponse As Net.HttpWebResponse
                ' GetResponse sends the request and waits for the reply. An error status raises a
                ' WebException, which the inner Catch swallows. The reply body is never used; the
                ' reader and the response are only closed.
                myHttpWebResponse = myHttpWebRequest.GetResponse
                Dim readerAccount As New IO.StreamReader(myHttpWebResponse.GetResponseStream(), System.Text.Encoding.Default)
                readerAccount.Close()
                myHttpWebResponse.Close()
                readerAccount.Dispose()
                myHttpWebResponse.Dispose()
                myHttpWebResponse = Nothing
                myHttpWebRequest = Nothing

                Catch exInvio As Exception
                End Try

            Next

        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' FocusFM decides whether the form takes focus before a pop-up menu is shown, and it travels
    ''' with every pop-up item. ControllaPermessi enables the per-item "displayable" check. Any
    ''' exception in a case is shown as a message instead of propagating.
    ''' </summary>
    Sub GestisciLinkNios(Link As Newtonsoft.Json.Linq.JObject, FocusFM As Boolean, ControllaPermessi As Boolean)

        Try

            'Se link è nullo esco subito, succedde p.e. quando il cursore entra su un immagine o lo sviluppatore non ha messo un comportamento
            If IsNothing(Link) = True Then Exit Sub

            ' Types other than 1 to 6 do nothing.
            Select Case CInt(Link("type"))

                Case 1

                    NT.CBOX(Link("note"), FMessaggio.TipoPulsanti.OK, FMessaggio.TipoIcona.Info, "OK")

                    Exit Sub

                Case 2

                    ' The pop-up collection is cleared first, so items from an earlier menu are
                    ' not shown again.
                    MMain.FM.ResettaPopMenu()

                    Dim AlmenoUnElementoMenu As Boolean = False

                    For Each MenuPop As Newtonsoft.Json.Linq.JObject In Link("menu")

                        ' The flag is reset to True for each item. Items without "displayable", or
                        ' any item when ControllaPermessi is False, are always added. Otherwise
                        ' NT.NPER's result decides.
                        AlmenoUnElementoMenu = True

                        If ControllaPermessi Then

                            If MenuPop.TryGetValue("displayable", Nothing) Then

                                AlmenoUnElementoMenu = NT.NPER(MenuPop("displayable"))

                            End If

                        End If

                        If AlmenoUnElementoMenu Then

                            Dim labelvoce As String = ""

                            ' The label depends on the item's own type. Types not listed here,
                            ' such as 2, get an empty label.
                            Select Case CInt(MenuPop("type"))

                                Case 1
                                    labelvoce = NT.TR("NOTE")
                                Case 3
                                    labelvoce = MenuPop("linkweb").ToString
                                Case 4
                                    labelvoce = MenuPop("descrecord").ToString
                                Case 5
                                    labelvoce = MenuPop("description").ToString
                                Case 6
                                    labelvoce = MenuPop("description").ToString

                            End Select

                            ' The array {"AZIONEWEB", MenuPop, FocusFM} is passed to
                            ' AggiungiVocePopMenu with the item, and its ItemClick goes to
                            ' PremoBottonePOP.
                            AddHandler AggiungiVocePopMenu(labelvoce, {"AZIONEWEB", MenuPop, FocusFM}, Nothing, True).ItemClick, AddressOf PremoBottonePOP

                        End If

                    Next

                    ' The menu opens at the mouse position only if at least one item was added.
                    If MMain.FM.BottoniMenuPop.Count > 0 Then

                        If FocusFM Then Me.Focus()

                        PM.AddItems(MMain.FM.BottoniMenuPop.ToArray)
                        PM.ShowPopup(MousePosition)

                    End If

                    Exit Sub

                Case 3

                    'Apro il link nel browser

                    Dim indirizzo As String = CStr(Link("linkweb")).Trim()
                    Dim u As Uri = Nothing

                    If Not Uri.TryCreate(indirizzo, UriKind.Absolute, u) Then

                        Uri.TryCreate("http://" & indirizzo, UriKind.Absolute, u)

                    End If

                    If u IsNot Nothing AndAlso (u.Scheme = Uri.UriSchemeHttp OrElse u.Scheme = Uri.UriSchemeHttps) Then

                        Process.Start(u.AbsoluteUri)

                    End If

                Case 4

                    ' The first call builds the detail from tablename and gguidrecord. Nothing
                    ' means it failed, and the message left in MMain.Errore is shown. Otherwise
                    ' the second overload adds the built detail, passing False.
                    Dim d As IDettaglio = MMain.FM.AggiungiDettaglioMobile(Link("tablename"), Link("gguidrecord"), MMain.Errore)

                    If IsNothing(d) Then

                        VisualizzaErrore(MMain.Errore.MessaggioErrore)

                    Else

                        MMain.FM.AggiungiDettaglioMobile(d, MMain.Errore, False)

                    End If

                Case 5

                    'Eseguo lo script relativo

                    Dim dts As System.Data.DataTable = NT.Sistema.Tabella("SELECT * FROM so_scriptslua WHERE gguid='" & Replace(CStr(Link("gguidscript")), "'", "''") & "'")

                    If dts.Rows.Count > 0 Then

                        If Link.TryGetValue("setparams", Nothing) Then

                            For Each par As Newtonsoft.Json.Linq.JProperty In Link("setparams")

                                'La variabile può esistere già, in questo caso la cancello e ne creo una nuova
                                'Le variabili di tipo stringa possono servire per gestire ad esempio sotto syncronizzazioni
                                If NT.Sistema.ParametriLUA.ContainsKey(par.Name) Then

                                    NT.Sistema.ParametriLUA.Remove(par.Name)

                                End If

                                If par.Value.Type = Newtonsoft.Json.Linq.JTokenType.String Then

                                    NT.Sistema.ParametriLUA.Add(par.Name, par.Value.ToString)

                                Else

                                    ' Non-string tokens go through CDbl, so a JSON 3 is stored as
                                    ' 3.0. A token that cannot convert throws, and the outer Catch
                                    ' shows the error.
                                    NT.Sistema.ParametriLUA.Add(par.Name, CDbl(par.Value))

                                End If

                            Next

                        End If

                        ' Only the first matching row is used. If Esegui returns False, the
                        ' message in MMain.Errore is shown.
                        Dim s As CLUA.CScriptLUA = MMain.LUA.GeneraScript(dts.Rows(0)("gguid"), dts.Rows(0)("scriptbody"), dts.Rows(0)("scripttype"), MMain.Errore)

                        If MMain.LUA.Esegui(s, MMain.Errore, False) Then

                        Else

                            VisualizzaErrore(MMain.Errore.MessaggioErrore)

                        End If

                    End If

                Case 6

                    ' Each entry is matched against "section" by module label, then by table name,
                    ' then by GGUID. The first entry matching any of the three is selected, and
                    ' the loop stops.
                    Dim n As String = Link("section")

                    For Each v As CVoceMenu In MMain.FM.VociMenu

                        If v.Modulo.EtichettaModulo = n Then

                            MMain.FM.SelezioneVoceMenu(v)

                            Exit For

                        ElseIf v.Modulo.NomeTabella = n Then

                            MMain.FM.SelezioneVoceMenu(v)

                            Exit For

                        ElseIf v.Modulo.GGUIDModulo = n Then

                            MMain.FM.SelezioneVoceMenu(v)

                            Exit For

                        End If

                    Next

            End Select

        Catch ex As Exception

            ' This also reports missing keys and failed conversions from any case above.
            MMain.FM.VisualizzaErrore(ex.Message)

        End Try


    End Sub


    ''' <summary>
    ''' Padre points to the parent entry. Archivi holds child entries by string key, so adding an
    ''' existing key throws.
    ''' </summary>
    Friend Class CVoceMenu
        Public Voce As DevExpress.XtraBars.Navigation.AccordionControlElement = Nothing
        Public Modulo As CModulo = Nothing
        Public Parametri As New List(Of Object)
        Public StringaSQL As String = ""
        Public Etichetta As String = ""
        Public SottoEtichetta As String = ""
        Public Cestino As Integer = 0
        Public NumeroArchivio As Integer = 0
        Public VisualizzaArchivi As Boolean = False
        Public Padre As CVoceMenu = Nothing

        Public Archivi As New Dictionary(Of String, CVoceMenu)

    End Class

End Class
