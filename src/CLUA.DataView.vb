' Exposes the current detail record (Dettaglio) and two mail senders to Lua scripts through
' MoonSharp. DataView reads and writes field values, converting dates to and from seconds counted
' from 1970-01-01 00:00, styles field controls, and delegates printing, saving and recalculation
' to the detail and to MMain helpers. EMailV2 serializes the message, cc/bcc lists and
' PDF-rendered documents into JSON and POSTs it to a web service, reading an error flag back.
' EMail builds a MailMessage for SmtpClient and can render a Document body to HTML through the
' shared MMain.FM.TestoCopia text control. Both senders report failure as a False result plus a
' text in messageerror instead of throwing to the script.
Imports System.IO
Imports NCalc
Imports MoonSharp.Interpreter
Imports System.Collections.Generic
Imports System.Text
Imports System.Net
Imports System.Net.Mail
Imports System.Drawing

Partial Friend Class CLUA

    Partial Friend Class DataView

        ''' <summary>
        ''' Check if it's a new record
        ''' </summary>
        ''' <returns></returns>
        Function isnew() As Boolean
            ' True only when Dettaglio.GGUID is the empty string. Setting the gguid property below
            ' therefore changes what this returns.
            Dim n As Boolean
            If Dettaglio.GGUID = "" Then
                n = True
            Else
                n = False
            End If

            Return n
        End Function

        ''' <summary>
        ''' Title form
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Property title() As String
            Get
                ' Without a form the getter returns "" and the setter does nothing, so scripts can
                ' use title on a detail that has no window.
                If Not IsNothing(Dettaglio.FORMD) Then
                    Return Dettaglio.FORMD.Text
                Else
                    Return ""
                End If
            End Get
            Set(value As String)
                If Not IsNothing(Dettaglio.FORMD) Then
                    Dettaglio.FORMD.Text = value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Print the document
        ''' </summary>
        ''' <param name="printname">The name of the print</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Function print(printname As String) As Print
            ' Looks up the print definitions stored in so_print for the detail's table. The first
            ' row's GGUID is the default, and any row whose printname matches case-insensitively
            ' replaces it. With rows A "Invoice" and B "Label", print("label") picks B and
            ' print("x") falls back to A. If two rows match, the later one wins. Returns Nothing
            ' when the table has no definitions or when CStampa produces no document.
            Dim stampa As New Print
            Dim idstampa As String = ""
            ' Quotes in the table name are doubled so it stays inside the SQL string literal.
            Dim tabellastampa As System.Data.DataTable = MMain.NT.Sistema.Tabella("SELECT * FROM so_print WHERE tablename='" & Replace(Dettaglio.NomeTabella, "'", "''") & "'")
            If tabellastampa.Rows.Count = 0 Then Return Nothing
            For Each rigastampa As System.Data.DataRow In tabellastampa.Rows
                If idstampa = "" Then
                    idstampa = rigastampa("GGUID")
                End If
                If UCase(rigastampa("printname")) = UCase(printname) Then idstampa = rigastampa("GGUID")
            Next
            If idstampa = "" Then Return Nothing
            ' An empty variable dictionary is passed, so the print sees no script-supplied
            ' variables.
            Dim listavariabili As New Dictionary(Of String, Object)
            Dim stam As New CStampa
            Dim stampadocumento As TXTextControl.TextControl
            stampadocumento = stam.Stampa(MMain.NT.Sistema, idstampa, Dettaglio, listavariabili, False, MMain.Errore, True)
            If IsNothing(stampadocumento) Then
                Return Nothing
            Else
                stampa.Stampa = stampadocumento
                Return stampa
            End If
        End Function

        ''' <summary>
        ''' Check if a record has been edited
        ''' </summary>
        ''' <returns></returns>
        Function modatt() As Boolean
            Return Dettaglio.MODATT
        End Function

        ''' <summary>
        ''' The name of the database table
        ''' </summary>
        ''' <returns></returns>
        Function tablename() As String
            Return Dettaglio.NomeTabella
        End Function

        ''' <summary>
        ''' Show a warning
        ''' </summary>
        ''' <param name="message"></param>
        Sub showwarning(message As String)
            ' A mobile detail shows the message itself. Every other detail goes through the global
            ' Lua handler. showconfirm and showerror use the same dispatch.
            If TypeOf Dettaglio Is CDettaglioMobile Then
                Dim v As CDettaglioMobile = Dettaglio
                v.VisualizzaWarning(message)
            Else
                MMain.LUA.VisualizzaWarning(message)
            End If
        End Sub

        ''' <summary>
        ''' Show a message
        ''' </summary>
        ''' <param name="message"></param>
        ''' <remarks></remarks>
        Sub showconfirm(message As String)
            If TypeOf Dettaglio Is CDettaglioMobile Then
                Dim v As CDettaglioMobile = Dettaglio
                v.VisualizzaConferma(message)
            Else
                MMain.LUA.VisualizzaConferma(message)
            End If
        End Sub

        ''' <summary>
        ''' Show an error
        ''' </summary>
        Sub showerror(message As String)
            If TypeOf Dettaglio Is CDettaglioMobile Then
                Dim v As CDettaglioMobile = Dettaglio
                v.VisualizzaErrore(message)
            Else
                MMain.LUA.VisualizzaErrore(message)
            End If
        End Sub

        ''' <summary>
        ''' Save the record
        ''' </summary>
        ''' <returns>Check if it is saved correctly</returns>
        ''' <remarks></remarks>
        Function save() As Boolean
            ' The outcome comes straight from Dettaglio.Salva. Error details are written into
            ' MMain.Errore, not returned.
            Return Dettaglio.Salva(MMain.Errore)
        End Function

        ''' <summary>
        ''' The generalized unique identifier (GUID)
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Property gguid() As String
            Get
                Return Dettaglio.GGUID
            End Get
            Set(value As String)
                Dettaglio.GGUID = value
            End Set
        End Property

        ''' <summary>
        ''' Focus on a specified field
        ''' </summary>
        ''' <param name="fieldname">Field name</param>
        Sub focus(fieldname As String)
            ' An unknown field name or a field without a control is ignored silently. This differs
            ' from getvalue and setvalue, which print a message. enablevalue, backcolorvalue,
            ' captionvalue and forecolorvalue use the same guard.
            If Dettaglio.ElencoCampi.ContainsKey(fieldname) Then
                If Not IsNothing(Dettaglio.ElencoCampi(fieldname).Controllo) Then
                    Dettaglio.ElencoCampi(fieldname).Controllo.ImpostaFocus()
                End If
            End If
        End Sub

        ''' <summary>
        ''' Enable or disable a specified control
        ''' </summary>
        ''' <param name="fieldname">Field name</param>
        ''' <param name="enabled">True for editable control, false for the control non editable</param>
        Sub enablevalue(fieldname As String, enabled As Boolean)
            If Dettaglio.ElencoCampi.ContainsKey(fieldname) Then
                If Not IsNothing(Dettaglio.ElencoCampi(fieldname).Controllo) Then
                    Dettaglio.ElencoCampi(fieldname).Controllo.Editabile = enabled
                End If
            End If
        End Sub

        ''' <summary>
        ''' Set the background color of a specified control
        ''' </summary>
        ''' <param name="fieldname">Field name</param>
        ''' <param name="color">Color</param>
        Sub backcolorvalue(fieldname As String, color As Integer)
            If Dettaglio.ElencoCampi.ContainsKey(fieldname) Then
                If Not IsNothing(Dettaglio.ElencoCampi(fieldname).Controllo) Then
                    ' The script passes an integer, and MMain.NT.COLORE turns it into the color
                    ' assigned to the control.
                    Dettaglio.ElencoCampi(fieldname).Controllo.ColoreSfondoCampo = MMain.NT.COLORE(color)
                End If
            End If
        End Sub

        ''' <summary>
        ''' Set the label of the control
        ''' </summary>
        ''' <param name="fieldname">Field name</param>
        ''' <param name="value">Label text</param>
        Sub captionvalue(fieldname As String, value As String)
            If Dettaglio.ElencoCampi.ContainsKey(fieldname) Then
                If Not IsNothing(Dettaglio.ElencoCampi(fieldname).Controllo) Then
                    Dettaglio.ElencoCampi(fieldname).Controllo.Etichetta() = value
                End If
            End If
        End Sub

        ''' <summary>
        ''' Set the foreground color of a specified control
        ''' </summary>
        ''' <param name="fieldname">Field name</param>
        ''' <param name="color">Color</param>
        Sub forecolorvalue(fieldname As String, color As Integer)
            If Dettaglio.ElencoCampi.ContainsKey(fieldname) Then
                If Not IsNothing(Dettaglio.ElencoCampi(fieldname).Controllo) Then
                    Dettaglio.ElencoCampi(fieldname).Controllo.ColoreCampo() = MMain.NT.COLORE(color)
                End If
            End If
        End Sub

        ''' <summary>
        ''' Recover field value
        ''' </summary>
        ''' <param name="fieldname">Field name</param>
        ''' <remarks></remarks>
        Function getvalue(fieldname As String) As Object
            ' DBNull and Nothing both come back as Nothing, which the script sees as nil. An
            ' unknown field prints a message and returns "" instead of nil.
            If Dettaglio.ElencoCampi.ContainsKey(fieldname) Then
                If IsDBNull(Dettaglio.ElencoCampi(fieldname).ValoreCampo) Or IsNothing(Dettaglio.ElencoCampi(fieldname).ValoreCampo) Then
                    Return Nothing
                ElseIf Dettaglio.ElencoCampi(fieldname).TipoCampo = CDati.TipoCampo.Data Then
                    ' Date fields return whole seconds counted from 1970-01-01 00:00 with no time
                    ' zone conversion, which mirrors the numeric path of setvalue. For example,
                    ' 1970-01-02 00:00 returns 86400.
                    Dim d As DateTime = CDate(Dettaglio.ElencoCampi(fieldname).ValoreCampo)
                    Dim t As Boolean = d.IsDaylightSavingTime
                    Return DateDiff(DateInterval.Second, New DateTime(1970, 1, 1), d)
                ElseIf Dettaglio.ElencoCampi(fieldname).TipoCampo = CDati.TipoCampo.Html Then
                    If Not IsNothing(Dettaglio.ElencoCampi(fieldname).Controllo) Then
                        ' The control is cast to CHtml and reloaded before ValoreCampo is read, so
                        ' an Html field with a control must be backed by that control type.
                        CType(Dettaglio.ElencoCampi(fieldname).Controllo, CHtml).ReloadHtml()
                    End If
                    Return Dettaglio.ElencoCampi(fieldname).ValoreCampo
                Else
                    Return Dettaglio.ElencoCampi(fieldname).ValoreCampo
                End If

            Else
                MMain.LUA.GestoreOutput.print("** THE FIELD " & fieldname & " IN TABLE " & Dettaglio.NomeTabella & " DOES NOT EXIST")
                Return ""
            End If
        End Function

        ''' <summary>
        ''' Set field value
        ''' </summary>
        ''' <param name="fieldname">Field name</param>
        ''' <param name="value">Value</param>
        Sub setvalue(fieldname As String, value As Object)
            ' Every write follows the same order: remember ValoreCampoOLD, set ValoreCampo, call
            ' CambioValoreCampo so the detail reacts to the change, push the value to the control
            ' with ValoreCampo(False), then restore ValoreCampoOLD. Because of that restore, a
            ' script write does not replace the remembered previous value.
            If Dettaglio.ElencoCampi.ContainsKey(fieldname) Then
                If Dettaglio.ElencoCampi(fieldname).TipoCampo = CDati.TipoCampo.Data Then
                    If Not IsNothing(value) Then
                        If TypeOf value Is String Then
                            ' A string that IsDate rejects is ignored, and the field keeps its
                            ' value.
                            If IsDate(value) Then
                                Dim valoreold = Dettaglio.ElencoCampi(fieldname).ValoreCampoOLD
                                Dettaglio.ElencoCampi(fieldname).ValoreCampo() = value
                                Dettaglio.CambioValoreCampo(Dettaglio.ElencoCampi(fieldname))
                                If Not IsNothing(Dettaglio.ElencoCampi(fieldname).Controllo) Then
                                    Dettaglio.ElencoCampi(fieldname).Controllo.ValoreCampo(False) = value
                                End If
                                Dettaglio.ElencoCampi(fieldname).ValoreCampoOLD = valoreold
                            End If
                        Else

                            ' A non-string value is read as seconds from 1970-01-01 00:00 with no
                            ' zone conversion, so 86400 gives 1970-01-02 00:00. CDbl throws on a
                            ' value it cannot convert, and nothing here catches that.
                            Dim d As Double = CDbl(value)
                            Dim oraMediorientale As DateTime = New DateTime(1970, 1, 1, 0, 0, 0, 0)
                            Dim dataCalcolata = oraMediorientale.AddSeconds(d)
                            Dim valoreold = Dettaglio.ElencoCampi(fieldname).ValoreCampoOLD
                            Dettaglio.ElencoCampi(fieldname).ValoreCampo() = dataCalcolata
                            Dettaglio.CambioValoreCampo(Dettaglio.ElencoCampi(fieldname))
                            If Not IsNothing(Dettaglio.ElencoCampi(fieldname).Controllo) Then
                                Dettaglio.ElencoCampi(fieldname).Controllo.ValoreCampo(False) = dataCalcolata
                            End If
                            Dettaglio.ElencoCampi(fieldname).ValoreCampoOLD = valoreold

                        End If
                    Else
                        ' When value is Nothing, only the control is cleared. ValoreCampo is not
                        ' touched and CambioValoreCampo is not called.
                        Dettaglio.ElencoCampi(fieldname).Controllo.ValoreCampo(False) = Nothing

                    End If
                ElseIf Dettaglio.ElencoCampi(fieldname).TipoCampo <> CDati.TipoCampo.Firma Then

                    Dim valoreold = Dettaglio.ElencoCampi(fieldname).ValoreCampoOLD
                    Dettaglio.ElencoCampi(fieldname).ValoreCampo() = value
                    Dettaglio.CambioValoreCampo(Dettaglio.ElencoCampi(fieldname))
                    If Not IsNothing(Dettaglio.ElencoCampi(fieldname).Controllo) Then
                        Dettaglio.ElencoCampi(fieldname).Controllo.ValoreCampo(False) = value
                        ' For image fields whose value contains "gguidfile", the value is parsed
                        ' as JSON and the file with that gguidfile is fetched. The control then
                        ' shows a thumbnail scaled to DimensioneThumb on both sides, or no image
                        ' when the fetch returns Nothing. Parse and fetch errors are swallowed and
                        ' leave the control's image as it was.
                        If Dettaglio.ElencoCampi(fieldname).TipoCampo = CDati.TipoCampo.Immagine AndAlso InStr(value, "gguidfile") > 0 Then
                            Try
                                Dim dizio = Newtonsoft.Json.JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(value)
                                Dim binario = MMain.DB.RecuperaFile(MMain.NT.Sistema, "", dizio("gguidfile").ToString)
                                If Not IsNothing(binario) Then
                                    Dim imm = MMain.NT.ScalaImmagine(binario, MMain.NT.Sistema.DimensioneThumb, MMain.NT.Sistema.DimensioneThumb, False)
                                    Dim myMS As New MemoryStream()
                                    imm.Save(myMS, MMain.NT.TipoImmagine(imm))
                                    CType(Dettaglio.ElencoCampi(fieldname).Controllo, CImmagine).TextEdit1.Image = imm
                                Else
                                    CType(Dettaglio.ElencoCampi(fieldname).Controllo, CImmagine).TextEdit1.Image = Nothing
                                End If

                            Catch ex As Exception
                            End Try
                        End If

                    End If
                    Dettaglio.ElencoCampi(fieldname).ValoreCampoOLD = valoreold
                End If
            Else
                MMain.LUA.GestoreOutput.print("** THE FIELD " & fieldname & " (" & Dettaglio.NomeTabella & ") DOES NOT EXIST")
            End If
        End Sub

        ''' <summary>
        ''' Recover a list of tables and the connected subtables
        ''' </summary>
        ''' <returns></returns>
        Function listatable() As List(Of String)
            ' Starts with the keys of TabelleAggiuntive, then adds each Ripartitori table name
            ' that is not empty and not already listed. Additional tables therefore come first,
            ' followed by ripartitori tables in their order.
            Dim elenco As New List(Of String)(Dettaglio.TabelleAggiuntive.Keys)
            For Each rip In Dettaglio.Ripartitori
                If Not elenco.Contains(rip.CTabella1.NomeTabella) And rip.CTabella1.NomeTabella <> "" Then
                    elenco.Add(rip.CTabella1.NomeTabella)
                End If
            Next
            Return elenco
        End Function

        ''' <summary>
        ''' Recover a table
        ''' </summary>
        ''' <param name="tablename">Table name</param>
        ''' <returns></returns>
        Function getatable(tablename As String) As TableView
            ' A name in TabelleAggiuntive takes precedence over Ripartitori, and among ripartitori
            ' the first match wins. Each call returns a new TableView wrapping the same CTabella.
            ' An unknown name prints a message and returns Nothing.
            Dim tabella As CTabella = Nothing
            If Not Dettaglio.TabelleAggiuntive.ContainsKey(tablename) Then
                For Each rip In Dettaglio.Ripartitori
                    If rip.CTabella1.NomeTabella = tablename And rip.CTabella1.NomeTabella <> "" Then
                        tabella = rip.CTabella1
                        Exit For
                    End If
                Next
            Else
                tabella = Dettaglio.TabelleAggiuntive(tablename)
            End If
            If Not IsNothing(tabella) Then
                Dim a As New TableView
                a.Tabella = tabella
                Return a
            Else
                MMain.LUA.GestoreOutput.print("** THE TABLE " & tablename & " DOES Not EXIST")
                Return Nothing
            End If
        End Function

        ''' <summary>
        ''' Update field values on the current record
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Function update() As Boolean
            ' Forces the detail's expressions to be recalculated and passes the result of
            ' ForzaRicalcoloEspressioni back to the script. Errors go into MMain.Errore.
            Return MMain.NT.ForzaRicalcoloEspressioni(Dettaglio, MMain.Errore, False)
        End Function
    End Class

#Region "EMailV2"
    <MoonSharpUserData()>
    Friend Class EMailV2

        ''' <summary>
        ''' The script sets these public fields before calling send. The constructor starts them all
        ''' as "", so the JSON carries empty strings rather than nulls.
        ''' </summary>
        Public sendfrom As String
        Public sendfromname As String
        Public sendto As String
        Public subject As String
        Public replyto As String
        Public body As String
        Public bodyhtml As String
        Public messageerror As String
        ''' <summary>
        ''' Each entry is a two-element array {Document, file name}. Documents are converted to PDF
        ''' only when send runs, so changes made to a document before sending are included.
        ''' </summary>
        Private listdocument As List(Of Object())


        Sub New()
            sendfrom = ""
            sendfromname = ""
            sendto = ""
            subject = ""
            replyto = ""
            body = ""
            bodyhtml = ""
            messageerror = ""
            listdocument = New List(Of Object())
        End Sub

        ''' <summary>
        ''' Both lists are serialized as JSON arrays. They keep their entries across sends until
        ''' clearcc or clearbcc is called.
        ''' </summary>
        Private listcc As List(Of String) = New List(Of String)()
        Private listncc As List(Of String) = New List(Of String)()

        Sub addcc(email As String)
            listcc.Add(email)
        End Sub
        Sub addbcc(email As String)
            listncc.Add(email)
        End Sub
        Sub clearcc()
            listcc.Clear()
        End Sub
        Sub clearbcc()
            listncc.Clear()
        End Sub


        Sub adddocument(document As Document, namefile As String)
            listdocument.Add(New Object() {document, namefile})
        End Sub

        ''' <summary>
        ''' Builds a dictionary with the keys from, fromName, to, subject, replyTo, text, cc, bcc
        ''' and attachments, plus html only when bodyhtml is not empty. It serializes the dictionary
        ''' to UTF-8 JSON and POSTs it. A reply whose "error" is true copies error_message into
        ''' messageerror and returns False. Any exception, including a reply without an "error" key,
        ''' also ends in False with its message.
        ''' </summary>
        Function send() As Boolean
            messageerror = ""
            Try
                Dim pacchetto As New Dictionary(Of String, Object)
                pacchetto.Add("from", sendfrom)
                pacchetto.Add("fromName", sendfromname)
                pacchetto.Add("to", sendto)
                pacchetto.Add("subject", subject)
                pacchetto.Add("replyTo", replyto)
                pacchetto.Add("text", body)
                If bodyhtml <> "" Then pacchetto.Add("html", bodyhtml)

                pacchetto.Add("cc", listcc)
                pacchetto.Add("bcc", listncc)

                'Attachments
                Dim lista As List(Of Dictionary(Of String, Object)) = New List(Of Dictionary(Of String, Object))
                For Each obj In listdocument
                    Dim docum As Document = obj(0)
                    Dim namefile As String = obj(1)

                    ' ".pdf" is added unless the name already ends with lowercase ".pdf". "offer"
                    ' becomes "offer.pdf", while "offer.PDF" becomes "offer.PDF.pdf".
                    If Right(namefile, 4) <> ".pdf" Then namefile = namefile & ".pdf"
                    Dim percorso As String = MMain.NT.CreaDocumentoPDF(namefile, docum)
                    ' When CreaDocumentoPDF returns an empty path, that attachment is skipped
                    ' without an error.
                    If percorso <> "" Then
                        Dim af As New Dictionary(Of String, Object)
                        af.Add("filename", namefile)
                        ' The attachment content is the raw bytes of the created PDF file, encoded
                        ' as base64.
                        Dim conv = Convert.ToBase64String(File.ReadAllBytes(percorso))
                        af.Add("content", conv)
                        lista.Add(af)
                    End If
                Next

                pacchetto.Add("attachments", lista)

                ' ContentLength is set from the encoded byte count, not the string length, so
                ' characters that take several UTF-8 bytes are counted correctly.
                Dim bytesData As Byte() = Encoding.UTF8.GetBytes(Newtonsoft.Json.JsonConvert.SerializeObject(pacchetto))

                ' The current account's token and the system name travel as query parameters, and
                ' EscapeUriString escapes the whole address.
                Dim strurl As String = "https://app.mobileshop.example/_master/?action=email_send&token=" & MMain.NT.AccountMCP(MMain.NT.AccountAttuale).TokenAccount & "&db=" & MMain.NT.Sistema.NomeSistema
                Dim url As String = Uri.EscapeUriString(strurl)
                Dim httpWR As HttpWebRequest = MMain.NT.CreaConnessioneHTTP(url)
                httpWR.ContentType = "xxx"
                httpWR.Method = "POST"
                httpWR.ContentLength = bytesData.Length
                Dim stream As Stream = httpWR.GetRequestStream()
                stream.Write(bytesData, 0, bytesData.Length)
                stream.Close()

                Dim rispostaweb As HttpWebResponse = httpWR.GetResponse()

                ' The reply is decoded with Encoding.Default, not with UTF-8 as the request was.
                Dim risposta As String = New StreamReader(rispostaweb.GetResponseStream(), Encoding.Default).ReadToEnd()
                Dim dizionario2 = Newtonsoft.Json.JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(risposta)
                If dizionario2("error") = True Then
                    messageerror = dizionario2("error_message")
                    Return False
                End If


            Catch ex As Exception
                messageerror = ex.Message
                Return False
            End Try
            Return True
        End Function


    End Class
#End Region

#Region "Email"
    <MoonSharpUserData()>
    Friend Class EMail
        ''' <summary>
        ''' Connection settings and message fields are set by the script before send. portserver
        ''' starts at 0 and is assigned to SmtpClient.Port as is.
        ''' </summary>
        Public username As String = ""
        Public password As String = ""
        Public smtpserver As String = ""
        Public portserver As Integer = 0
        Public enablessl As Boolean = False
        Public subject As String = ""
        Public body As String = ""
        Public sendfrom As String = ""
        Public sendto As String = ""
        Public messageerror As String = ""

        ''' <summary>
        ''' listfile holds paths that are attached as they are. listdocument holds {Document, name}
        ''' pairs converted to PDF at send time; unlike EMailV2, no ".pdf" is appended to the name
        ''' here.
        ''' </summary>
        Private listfile As New List(Of String)
        Private listcc As New List(Of String)
        Private listncc As New List(Of String)
        Private listdocument As New List(Of Object())

        Private documentocorpo As Document = Nothing
        Property bodydocument() As Document
            Get
                Return documentocorpo
            End Get
            Set(ByVal value As Document)
                documentocorpo = value
            End Set
        End Property
        Sub adddocument(document As Document, namefile As String)
            listdocument.Add(New Object() {document, namefile})
        End Sub
        Sub cleardocument()
            listdocument.Clear()
        End Sub
        Sub addfile(path As String)
            listfile.Add(path)
        End Sub
        Sub clearfile()
            listfile.Clear()
        End Sub
        Sub addcc(email As String)
            listcc.Add(email)
        End Sub
        Sub addbcc(email As String)
            listncc.Add(email)
        End Sub
        Sub clearcc()
            listcc.Clear()
        End Sub
        Sub clearbcc()
            listncc.Clear()
        End Sub

        Function send() As Boolean
            ' The client is created with smtpserver before the Try, so the remaining settings are
            ' applied to it only after the message is complete.
            Dim SmtpMail As SmtpClient = New SmtpClient(smtpserver)

            Try
                Dim MittenteMail As MailAddress = New MailAddress(sendfrom)
                Dim DestinatarioMail As MailAddress = New MailAddress(sendto)
                Dim MyMailMessage As MailMessage = New MailMessage(MittenteMail, DestinatarioMail)
                ' Addresses are added as plain strings. A malformed one throws inside the Try,
                ' which ends in the general Catch and returns False.
                For Each rigacc In listcc
                    MyMailMessage.CC.Add(rigacc)
                Next
                For Each rigacc In listncc
                    MyMailMessage.Bcc.Add(rigacc)
                Next
                For Each pat In listfile
                    Dim att = New Attachment(pat)
                    MyMailMessage.Attachments.Add(att)
                Next

                'FILE DOCUMENTO
                For Each obj In listdocument
                    Dim docum As Document = obj(0)
                    Dim namefile As String = obj(1)

                    Dim percorso As String = MMain.NT.CreaDocumentoPDF(namefile, docum)
                    If percorso <> "" Then
                        Dim at = New Attachment(percorso)
                        MyMailMessage.Attachments.Add(at)
                    End If
                Next

                MyMailMessage.Subject = subject

                ' Without bodydocument, the plain body text is used. Otherwise the document is
                ' rendered to HTML through MMain.FM.TestoCopia. If MMain.FM is Nothing, the body
                ' stays empty.
                If IsNothing(documentocorpo) Then
                    MyMailMessage.Body = body
                Else
                    If Not IsNothing(MMain.FM) Then
                        MMain.FM.TestoCopia.ViewMode = TXTextControl.ViewMode.WebLayout

                        MyMailMessage.IsBodyHtml = True

                        MMain.FM.TestoCopia.ResetContents()
                        ' The contents are reset and the RTF is loaded in page view, with
                        ' orientation and page size in inches taken from the document, so the page
                        ' breaks below follow the document's own layout.
                        MMain.FM.TestoCopia.ViewMode = TXTextControl.ViewMode.PageView
                        MMain.FM.TestoCopia.Load(documentocorpo.Stampa, TXTextControl.BinaryStreamType.RTF)
                        MMain.FM.TestoCopia.Landscape = documentocorpo.landscape

                        MMain.FM.TestoCopia.PageUnit = TXTextControl.MeasuringUnit.Inch
                        MMain.FM.TestoCopia.PageSize.Width = documentocorpo.pagewidth
                        MMain.FM.TestoCopia.PageSize.Height = documentocorpo.pageheight

                        documentocorpo.pagenumber = 0
                        ' A page holding exactly one character has that character deleted, and the
                        ' enumerator does not advance. An empty page is passed over the same way.
                        ' Every other page adds one to pagenumber and advances the enumerator.
                        ' With pages of lengths 500 and 1, pagenumber ends at 1 and the lone
                        ' character is removed.
                        Dim pagina As TXTextControl.PageCollection.PageEnumerator = MMain.FM.TestoCopia.GetPages.GetEnumerator
                        pagina.MoveNext()
                        For x = 0 To MMain.FM.TestoCopia.GetPages().Count - 1
                            Dim pagine As TXTextControl.Page = pagina.Current
                            If pagine.Length = 1 Then
                                MMain.FM.TestoCopia.Select(pagine.Start - 1, 1)
                                MMain.FM.TestoCopia.Selection.Text = ""
                            ElseIf pagine.Length = 0 Then
                            Else
                                documentocorpo.pagenumber += 1
                                pagina.MoveNext()
                            End If
                        Next
                        ' After SistemaPagine, npagine grows by the counted pages, so the
                        ' document's running page total includes this body.
                        documentocorpo.SistemaPagine(MMain.FM.TestoCopia)
                        documentocorpo.npagine += documentocorpo.pagenumber
                        Dim testo As String = ""
                        ' A failed HTML export is swallowed, and the message is sent with an empty
                        ' body.
                        Try
                            MMain.FM.TestoCopia.Save(testo, TXTextControl.StringStreamType.HTMLFormat)
                        Catch ex As Exception
                        End Try

                        MyMailMessage.Body = testo
                    End If

                End If

                ' Credentials are always set from username and password, even when both are empty.
                SmtpMail.UseDefaultCredentials = False
                SmtpMail.Credentials = New Net.NetworkCredential(username, password)
                SmtpMail.Port = portserver
                SmtpMail.EnableSsl = enablessl
                SmtpMail.Send(MyMailMessage)
            Catch ex As SmtpException
                If Not IsNothing(MMain.FM) Then
                    MMain.FM.TestoCopia.ViewMode = TXTextControl.ViewMode.WebLayout
                End If
                If Not IsNothing(ex.InnerException) Then
                    messageerror = ex.InnerException.Message
                Else
                    messageerror = ex.Message
                End If
                Return False
            Catch ex As Exception
                If Not IsNothing(MMain.FM) Then
                    MMain.FM.TestoCopia.ViewMode = TXTextControl.ViewMode.WebLayout
                End If
                messageerror = ex.Message
                Return False
            End Try
            Return True
        End Function


    End Class
#End Region

#Region "DataBase (qua)"
    <MoonSharpUserData()>
    Partial Friend Class DataBase
        ''' <summary>
        ''' MoonSharp exposes this public field to scripts as a member of DataBase.
        ''' </summary>
        Public Sistema As CSistema

    End Class
#End Region

End Class
