' Wraps a notification record and printable documents in small classes. Notification maps its
' properties onto the wrapped Notifica object. The hide flag becomes an ARC threshold, dates
' become whole seconds since 1970, and recipients are a pipe-separated string of identifiers
' matched against MMain.DB.ElencoUTA rows, where column 1 is the identifier and column 2 the
' display name. Document holds a serialized text-control document plus child documents;
' uploadtoserver and gethtml load it into a shared form control, drop one-character pages, fill
' page-number fields, append the children and export PDF for upload or HTML. Print and Document
' carry the MoonSharp user-data attribute, so scripts can reach them.
Partial Friend Class CLUA
    Partial Friend Class Notification
        ''' <summary>
        ''' Used only by save, and only when it is a CDettaglioMobile, whose CPromemoria1 then
        ''' receives it.
        ''' </summary>
        Public Dettaglio As IDettaglio

        ''' <summary>
        ''' Makes the notification open a record: the parameters are cleared first so only GGUID and
        ''' TAP remain, with no values left from an earlier action.
        ''' </summary>
        Sub actionopendataview(tablename As String, gguid As String)
            Notifica.Tipo = CDati.CNotifica.TipiNotifica.ApriScheda
            Notifica.Parametri.RemoveAll()
            Notifica.Parametri.Add("GGUID", gguid)
            Notifica.Parametri.Add("TAP", tablename)
        End Sub

        ''' <summary>
        ''' Any ARC of 9000 or more reads as hidden; setting writes exactly 9000 or 0, so an
        ''' existing ARC such as 9500 or 5 is replaced by one of those two.
        ''' </summary>
        Public Property hide As Boolean
            Get
                If Notifica.ARC < 9000 Then
                    Return False
                Else
                    Return True
                End If
            End Get
            Set(value As Boolean)
                If value Then
                    Notifica.ARC = 9000
                Else
                    Notifica.ARC = 0
                End If
            End Set
        End Property

        Public Property read As Boolean
            Get
                Return Notifica.Letto
            End Get
            Set(value As Boolean)
                Notifica.Letto = value
            End Set
        End Property


        ''' <summary>
        ''' The getter counts whole seconds from the 1970 origin with DateDiff and the setter adds
        ''' them back, so 86400 stores 2 January 1970; neither direction converts between local time
        ''' and UTC.
        ''' </summary>
        Public Property datecreation() As Double
            Get
                Return DateDiff(DateInterval.Second, #1/1/1970#, Notifica.Data)
            End Get
            Set(ByVal value As Double)
                Dim secondi As Double = value
                Dim origine As New Date(1970, 1, 1, 0, 0, 0, 0) 'UTC time
                Notifica.Data = origine.AddSeconds(secondi)
            End Set
        End Property


        Public Property dateuntil() As Double
            Get
                ' Year 1 is the default, never-set Date and is reported as 0. Setting 0 stores 1
                ' January 1970 instead, which also reads back as 0 because DateDiff from the
                ' origin to itself is 0.
                If Notifica.DataFinoA.Year = 1 Then
                    Return 0
                Else
                    Return DateDiff(DateInterval.Second, #1/1/1970#, Notifica.DataFinoA)
                End If
            End Get
            Set(ByVal value As Double)
                Dim secondi As Double = value
                Dim origine As New Date(1970, 1, 1, 0, 0, 0, 0) 'UTC time
                Notifica.DataFinoA = origine.AddSeconds(secondi)
            End Set
        End Property


        ''' <summary>
        ''' Same seconds conversion as datecreation. typebefore derives the reminder date from this
        ''' value, so it should be set before typebefore.
        ''' </summary>
        Public Property datenotification() As Double
            Get
                Return DateDiff(DateInterval.Second, #1/1/1970#, Notifica.DataNotifica)
            End Get
            Set(ByVal value As Double)
                Dim secondi As Double = value
                Dim origine As New Date(1970, 1, 1, 0, 0, 0, 0) 'UTC time
                Notifica.DataNotifica = origine.AddSeconds(secondi)
            End Set
        End Property

        ''' <summary>
        ''' Same seconds conversion; a later set of typebefore recomputes DataPromemoria and
        ''' overwrites what is written here.
        ''' </summary>
        Public Property datereminder() As Double
            Get
                Return DateDiff(DateInterval.Second, #1/1/1970#, Notifica.DataPromemoria)
            End Get
            Set(ByVal value As Double)
                Dim secondi As Double = value
                Dim origine As New Date(1970, 1, 1, 0, 0, 0, 0) 'UTC time
                Notifica.DataPromemoria = origine.AddSeconds(secondi)
            End Set
        End Property


        ''' <summary>
        ''' Returns display names for the identifiers in Uta, in Uta order. Empty and repeated
        ''' identifiers are skipped, so "a||b|a" looks up a and b once each; an identifier with no
        ''' matching row adds nothing, and one matching several rows adds each of their names.
        ''' </summary>
        Public Function listusers() As System.Collections.Generic.List(Of String)
            Dim lista As New Generic.List(Of String)
            Dim users() As String = Split(Notifica.Uta, "|")
            Dim usersija As New Generic.List(Of String)
            ' The user table is read once per call and scanned for every identifier.
            Dim listaija As List(Of Object()) = MMain.DB.ElencoUTA("", MMain.NT.Sistema, MMain.Errore)
            For Each username As String In users
                If username <> "" And Not (usersija.Contains(username)) Then
                    For Each record In listaija
                        If username = record(1) Then
                            lista.Add(record(2))
                        End If
                    Next
                    usersija.Add(username)
                End If

            Next
            Return lista
        End Function
        ''' <summary>
        ''' Maps the display name to an identifier through the first row whose column 2 matches.
        ''' With no match it returns False and leaves Uta unchanged; otherwise Uta is rebuilt
        ''' without that identifier and with duplicates dropped, e.g. removing b from "a|b|a" gives
        ''' "a".
        ''' </summary>
        Public Function removeuser(username As String) As Boolean
            Dim lista As List(Of Object()) = MMain.DB.ElencoUTA("", MMain.NT.Sistema, MMain.Errore)
            Dim userija As String = ""
            For Each record In lista
                If record(2) = username Then
                    userija = record(1)
                    Exit For
                End If
            Next
            If userija = "" Then
                Return False
            Else
                Dim newful As String = ""
                Dim users() As String = Split(Notifica.Uta, "|")
                Dim usersija As New Generic.List(Of String)
                For Each user As String In users
                    If user <> userija And Not (usersija.Contains(user)) Then
                        newful += user + "|"
                        usersija.Add(user)
                    End If
                Next
                ' Drops the trailing separator; if nothing is left, Uta becomes an empty string.
                If newful.Length > 0 Then newful = Mid(newful, 1, Len(newful) - 1)
                Notifica.Uta = newful
                Return True
            End If
        End Function
        ''' <summary>
        ''' Uses the same name-to-identifier lookup as removeuser and returns False when no row
        ''' matches. Otherwise it rebuilds Uta without duplicates and appends the identifier only if
        ''' it is absent.
        ''' </summary>
        Public Function adduser(username As String) As Boolean
            Dim lista As List(Of Object()) = MMain.DB.ElencoUTA("", MMain.NT.Sistema, MMain.Errore)
            Dim userija As String = ""
            For Each record In lista
                If record(2) = username Then
                    userija = record(1)
                    Exit For
                End If
            Next
            If userija = "" Then
                Return False
            Else
                Dim newful As String = ""
                Dim users() As String = Split(Notifica.Uta, "|")
                Dim userpresent As Boolean = False
                Dim usersija As New Generic.List(Of String)
                For Each user As String In users
                    If Not (usersija.Contains(user)) Then
                        newful += user + "|"
                        If user = userija Then userpresent = True
                        usersija.Add(user)
                    End If
                Next
                If Not (userpresent) Then
                    newful += userija + "|"
                End If
                If newful.Length > 0 Then newful = Mid(newful, 1, Len(newful) - 1)
                ' An empty Uta splits into one empty entry, so adding x builds "|x|", then "|x"
                ' after trimming, and this strip leaves "x".
                If Mid(newful, 1, 1) = "|" Then newful = Mid(newful, 2)
                Notifica.Uta = newful
                Return True
            End If
        End Function
        Public Property repetition As Integer
            Get
                Return Notifica.Ripetizione
            End Get
            Set(value As Integer)
                Notifica.Ripetizione = value
            End Set
        End Property
        ''' <summary>
        ''' Setting the value also recomputes DataPromemoria from the current DataNotifica through
        ''' CalcolaTempoPromemoria, so the notification date must already be set.
        ''' </summary>
        Public Property typebefore As Integer
            Get
                Return Notifica.TempoPromemoria
            End Get
            Set(value As Integer)
                Notifica.TempoPromemoria = value
                Notifica.DataPromemoria = MMain.NT.CalcolaTempoPromemoria(Notifica.DataNotifica, Notifica.TempoPromemoria)
            End Set
        End Property
        Public Property description As String
            Get
                Return Notifica.Descrizione
            End Get
            Set(value As String)
                Notifica.Descrizione = value
            End Set
        End Property

        Public Property title As String
            Get
                Return Notifica.Titolo
            End Get
            Set(value As String)
                Notifica.Titolo = value
            End Set
        End Property
        ''' <summary>
        ''' Sets the ELI flag to 1 and saves the record, returning whether SalvaNotifica succeeded.
        ''' </summary>
        Public Function delete() As Boolean
            Notifica.ELI = 1
            If Not (MMain.DB.SalvaNotifica(MMain.NT.Sistema, Notifica, MMain.Errore)) Then
                Return False
            Else
                Return True
            End If
        End Function
        ''' <summary>
        ''' Dettaglio is linked only after a successful save; a failed save returns False and leaves
        ''' the link as it was.
        ''' </summary>
        Public Function save() As Boolean
            If Not (MMain.DB.SalvaNotifica(MMain.NT.Sistema, Notifica, MMain.Errore)) Then
                Return False

            Else
                If Not (IsNothing(Dettaglio)) Then
                    If TypeOf (Dettaglio) Is CDettaglioMobile Then
                        With DirectCast(Dettaglio, CDettaglioMobile)
                            .CPromemoria1.Dettaglio = Dettaglio
                        End With
                    End If
                End If
                Return True
            End If
        End Function
        Public ReadOnly Property gguid As String
            Get
                Return Notifica.GGUID
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Dispose releases the control and clears the reference, so Stampa is Nothing afterwards.
    ''' </summary>
    <MoonSharp.Interpreter.MoonSharpUserDataAttribute()> Friend Class Print
        Public Stampa As TXTextControl.TextControl
        Public Sub Dispose()
            Stampa.Dispose()
            Stampa = Nothing
        End Sub
    End Class

    <MoonSharp.Interpreter.MoonSharpUserDataAttribute()> Partial Friend Class Document
        ''' <summary>
        ''' Serialized document in the control's internal Unicode format; both exports load it, and
        ''' adddocument accepts children only while it is set.
        ''' </summary>
        Public Stampa() As Byte
        ''' <summary>
        ''' Child documents appended after this one in list order; Nothing entries are skipped
        ''' during export.
        ''' </summary>
        Public Stampe As New Generic.List(Of Document)
        Public Dettaglio As IDettaglio = Nothing
        Private _title As String = ""
        ''' <summary>
        ''' Pages counted by the last export. Parent exports read a child's value, which stays 0 if
        ''' that child was never exported itself.
        ''' </summary>
        Private _pagenumber As Integer = 0
        Private _landscape As Boolean = False
        Private _pagewidth As Single = 0
        Private _pageheight As Single = 0
        ''' <summary>
        ''' Set to True at the end of each export; both exports reset it first.
        ''' </summary>
        Public calcolato As Boolean = False
        ''' <summary>
        ''' npagine is reset at the start of each export, as the document is loaded again.
        ''' </summary>
        Public npagine As Integer = 0
        ''' <summary>
        ''' Exports to PDF and uploads it, returning the URL from the server reply. It returns ""
        ''' when Stampa is Nothing, when the reply's result is KO, or on any exception. The shared
        ''' control MMain.FM.TInizioReport is overwritten, so its earlier content is lost.
        ''' </summary>
        Function uploadtoserver(filename As String) As String
            Try
                If IsNothing(Stampa) Then Return ""
                MMain.FM.TInizioReport.ViewMode = TXTextControl.ViewMode.PageLayout
                MMain.FM.TInizioReport.ResetContents()
                MMain.FM.TInizioReport.Load(Stampa, TXTextControl.BinaryStreamType.InternalUnicodeFormat)
                MMain.FM.TInizioReport.Landscape = landscape
                MMain.FM.TInizioReport.PageUnit = TXTextControl.MeasuringUnit.Inch
                MMain.FM.TInizioReport.PageSize.Width = pagewidth
                MMain.FM.TInizioReport.PageSize.Height = pageheight
                ' Counters start from zero so repeated exports do not add onto the previous
                ' totals.
                pagenumber = 0
                npagine = 0
                calcolato = False
                Dim pages As TXTextControl.PageCollection.PageEnumerator = MMain.FM.TInizioReport.GetPages().GetEnumerator()
                pages.MoveNext()
                ' The bound is read once. Only pages longer than one character are counted, and
                ' the enumerator moves on after every page. A one-character page has that
                ' character deleted.
                For i As Integer = 0 To MMain.FM.TInizioReport.GetPages().Count - 1
                    Dim page As TXTextControl.Page = pages.Current
                    If page.Length = 1 Then
                        ' Clearing the lone character removes the content of that page instead of
                        ' counting it.
                        MMain.FM.TInizioReport.[Select](page.Start - 1, 1)
                        MMain.FM.TInizioReport.Selection.Text = ""
                    ElseIf page.Length = 0 Then
                    Else
                        pagenumber += 1

                    End If
                    pages.MoveNext()
                Next

                ' npagine is still 0 here, so a field named "<p3>" in the main document becomes "
                ' 3", with the leading space that Str gives positive numbers.
                SistemaPagine(MMain.FM.TInizioReport)
                npagine += pagenumber

                ' calcolato starts over above, as Stampa was loaded again, so the children are
                ' appended and the <P> fill runs on every upload or export.
                If calcolato = False Then
                    ' ii collects the grand total written into every <P> field: a 2-page document
                    ' with children of 3 and 1 pages gives 6.
                    Dim ii As Integer = pagenumber
                    Dim iii As Integer = 1
                    Dim primo As Boolean = True
                    For Each dcu As Document In Stampe
                        If Not IsNothing(dcu) Then
                            If primo Then
                                If _pagebreak Then
                                    ' Puts a form feed at the end of the last line so the first
                                    ' child starts on a new page; later breaks go between children
                                    ' but not after the last.
                                    MMain.FM.TInizioReport.Selection.Start = MMain.FM.TInizioReport.Lines(MMain.FM.TInizioReport.Lines.Count - 1).Start + MMain.FM.TInizioReport.Lines(MMain.FM.TInizioReport.Lines.Count - 1).Length
                                    MMain.FM.TInizioReport.Selection.Length = 1
                                    MMain.FM.TInizioReport.Selection.Text = Chr(12)
                                End If
                                primo = False
                            End If
                            MMain.FM.TInizioReport.Append(dcu.Stampa, TXTextControl.BinaryStreamType.InternalUnicodeFormat, TXTextControl.AppendSettings.Merge)
                            If iii < Stampe.Count Then
                                If _pagebreak Then
                                    MMain.FM.TInizioReport.Selection.Start = MMain.FM.TInizioReport.Lines(MMain.FM.TInizioReport.Lines.Count - 1).Start + MMain.FM.TInizioReport.Lines(MMain.FM.TInizioReport.Lines.Count - 1).Length
                                    MMain.FM.TInizioReport.Selection.Length = 1
                                    MMain.FM.TInizioReport.Selection.Text = Chr(12)

                                End If
                            End If
                            iii += 1
                            ' Filled before npagine grows by this child, so its "<p1>" field gets
                            ' the count of all earlier pages: with 2 main pages and a 3-page first
                            ' child, the second child's "<p1>" becomes " 6".
                            SistemaPagine(MMain.FM.TInizioReport)
                            npagine += dcu.pagenumber
                            ii += dcu.pagenumber
                        End If
                    Next
                    Dim agaha As Boolean = True
                    ' Removing a field changes the TextFields collection, so the scan restarts
                    ' after each fill until no <P> field remains.
                    While agaha = True
                        agaha = False
                        For iolp As Integer = 0 To MMain.FM.TInizioReport.TextFields.Count - 1
                            Dim tf As TXTextControl.TextField = MMain.FM.TInizioReport.TextFields(iolp)
                            If Mid(tf.Name, 1, 1) = "<" Then

                                If tf.Name = "<P>" Then
                                    tf.Text = ii.ToString
                                    MMain.FM.TInizioReport.TextFields.Remove(tf, True)
                                    agaha = True
                                    Exit For
                                End If
                            End If
                        Next
                    End While
                End If
                calcolato = True
                ' A new GUID gives each export its own file name in the temporary folder.
                Dim agapo As String = MMain.NT.PercorsoTemp + System.Guid.NewGuid.ToString + ".pdf"
                MMain.FM.TInizioReport.Save(agapo, TXTextControl.StreamType.AdobePDF)
                ' The control goes back to WebLayout once the PDF is written.
                MMain.FM.TInizioReport.ViewMode = TXTextControl.ViewMode.WebLayout

                Dim data() As Byte = IO.File.ReadAllBytes(agapo)
                ' Spaces in the file name become underscores before the name is escaped as a query value.
                Dim req As Net.HttpWebRequest = MMain.NT.CreaConnessioneHTTP(Uri.EscapeUriString("https://app.example/_sync/?action=file_upload_temp&token=" & MMain.NT.AccountMCP(MMain.NT.AccountAttuale).TokenAccount & "&db=" & MMain.NT.Sistema.NomeSistema & "&filename=") & Uri.EscapeDataString(Replace(filename, " ", "_")))
                req.ContentType = "xxx"
                req.Method = "POST"
                req.ContentLength = data.Length
                Dim s As System.IO.Stream = req.GetRequestStream()
                s.Write(data, 0, data.Length)
                s.Close()
                Dim risposta As Net.HttpWebResponse = req.GetResponse()
                ' The reply is read with the system default encoding and parsed as a JSON object
                ' with result, message and url keys.
                Dim resr As New System.IO.StreamReader(risposta.GetResponseStream, System.Text.Encoding.Default)
                Dim responso As String = resr.ReadToEnd
                resr.Close()
                risposta.Close()
                Dim jsonj As Generic.Dictionary(Of String, Object) = Newtonsoft.Json.JsonConvert.DeserializeObject(Of Generic.Dictionary(Of String, Object))(responso)
                ' Only the value KO counts as failure; any other result returns the url value, and
                ' a missing key raises an exception that ends in the empty return below.
                If jsonj("result") = "KO" Then
                    If Not (IsNothing(MMain.FM)) Then
                        MMain.FM.VisualizzaErrore(jsonj("message"))
                    End If
                    Return ""
                Else
                    Return jsonj("url").ToString
                End If
            Catch ex As Exception

            End Try
            Return ""
        End Function
        ''' <summary>
        ''' Runs the same page and field pipeline on MMain.FM.TestoCopia and returns HTML. When
        ''' MMain.FM is Nothing no Return runs, so the function yields Nothing; any exception
        ''' returns "".
        ''' </summary>
        Function gethtml() As String
            Try
                If Not (IsNothing(MMain.FM)) Then
                    ' The control is reset in WebLayout and switched to PageLayout before loading,
                    ' so the page count below comes from page layout.
                    MMain.FM.TestoCopia.ViewMode = TXTextControl.ViewMode.WebLayout
                    MMain.FM.TestoCopia.ResetContents()
                    MMain.FM.TestoCopia.ViewMode = TXTextControl.ViewMode.PageLayout

                    MMain.FM.TestoCopia.Load(Stampa, TXTextControl.BinaryStreamType.InternalUnicodeFormat)
                    MMain.FM.TestoCopia.Landscape = landscape

                    MMain.FM.TestoCopia.PageUnit = TXTextControl.MeasuringUnit.Inch
                    MMain.FM.TestoCopia.PageSize.Width = pagewidth
                    MMain.FM.TestoCopia.PageSize.Height = pageheight

                    pagenumber = 0
                    npagine = 0
                    calcolato = False
                    Dim pages As TXTextControl.PageCollection.PageEnumerator = MMain.FM.TestoCopia.GetPages().GetEnumerator()
                    pages.MoveNext()
                    For i As Integer = 0 To MMain.FM.TestoCopia.GetPages().Count - 1
                        Dim page As TXTextControl.Page = pages.Current
                        If page.Length = 1 Then
                            MMain.FM.TestoCopia.Select(page.Start - 1, 1)
                            MMain.FM.TestoCopia.Selection.Text = ""
                        ElseIf page.Length = 0 Then
                        Else
                            pagenumber += 1

                        End If
                        pages.MoveNext()
                    Next
                    SistemaPagine(MMain.FM.TestoCopia)
                    npagine += pagenumber
                    If calcolato = False Then
                        Dim ii As Integer = pagenumber
                        Dim iii As Integer = 1
                        Dim primo As Boolean = True
                        For Each dcu As Document In Stampe
                            If Not IsNothing(dcu) Then
                                If primo Then
                                    If _pagebreak Then
                                        MMain.FM.TestoCopia.Selection.Start = MMain.FM.TestoCopia.Lines(MMain.FM.TestoCopia.Lines.Count - 1).Start + MMain.FM.TestoCopia.Lines(MMain.FM.TestoCopia.Lines.Count - 1).Length
                                        MMain.FM.TestoCopia.Selection.Length = 1
                                        MMain.FM.TestoCopia.Selection.Text = Chr(12)
                                    End If
                                    primo = False
                                End If
                                MMain.FM.TestoCopia.Append(dcu.Stampa, TXTextControl.BinaryStreamType.InternalUnicodeFormat, TXTextControl.AppendSettings.Merge)
                                If iii < Stampe.Count Then
                                    If _pagebreak Then
                                        MMain.FM.TestoCopia.Selection.Start = MMain.FM.TestoCopia.Lines(MMain.FM.TestoCopia.Lines.Count - 1).Start + MMain.FM.TestoCopia.Lines(MMain.FM.TestoCopia.Lines.Count - 1).Length
                                        MMain.FM.TestoCopia.Selection.Length = 1
                                        MMain.FM.TestoCopia.Selection.Text = Chr(12)

                                    End If
                                End If
                                iii += 1
                                SistemaPagine(MMain.FM.TestoCopia)
                                npagine += dcu.pagenumber
                                ii += dcu.pagenumber
                            End If
                        Next
                        Dim agaha As Boolean = True
                        While agaha = True
                            agaha = False
                            For iolp As Integer = 0 To MMain.FM.TestoCopia.TextFields.Count - 1
                                Dim tf As TXTextControl.TextField = MMain.FM.TestoCopia.TextFields(iolp)
                                If Mid(tf.Name, 1, 1) = "<" Then

                                    If tf.Name = "<P>" Then
                                        tf.Text = ii.ToString
                                        MMain.FM.TestoCopia.TextFields.Remove(tf, True)
                                        agaha = True
                                        Exit For
                                    End If
                                End If
                            Next
                        End While
                    End If
                    calcolato = True
                    Dim a As String = ""
                    ' A failed HTML save is caught and leaves a as "", so the caller gets an empty
                    ' string.
                    Try
                        MMain.FM.TestoCopia.Save(a, TXTextControl.StringStreamType.HTMLFormat)
                    Catch ex As Exception

                    End Try
                    Return a
                End If
            Catch ex As Exception
                Return ""
            End Try
        End Function
        Public Property title As String
            Get
                Return _title
            End Get
            Set(value As String)
                _title = value
            End Set
        End Property

        ''' <summary>
        ''' Set during export to the number of pages whose length is above one.
        ''' </summary>
        Public Property pagenumber
            Get
                Return _pagenumber
            End Get
            Set(value)
                _pagenumber = value
            End Set
        End Property

        Public Property landscape As Boolean
            Get
                Return _landscape
            End Get
            Set(value As Boolean)
                _landscape = value
            End Set
        End Property

        Public Property pagewidth As Single
            Get
                Return _pagewidth
            End Get
            Set(value As Single)
                _pagewidth = value
            End Set
        End Property

        Public Property pageheight As Single
            Get
                Return _pageheight
            End Get
            Set(value As Single)
                _pageheight = value
            End Set
        End Property

        ''' <summary>
        ''' A child is added only when this document has content of its own.
        ''' </summary>
        Sub adddocument(document As Document)
            If Not (IsNothing(Stampa)) Then
                Stampe.Add(document)

            End If
        End Sub

        ''' <summary>
        ''' Fills each field whose name starts with "&lt;p" with the number after those two
        ''' characters plus npagine, then removes the field. The scan restarts after every removal
        ''' because the collection shifts.
        ''' </summary>
        Friend Sub SistemaPagine(Testo As TXTextControl.TextControl)
            Dim Continua As Boolean = True
            While Continua

                Continua = False
                For iolp As Integer = 0 To Testo.TextFields.Count - 1
                    Dim tf As TXTextControl.TextField = Testo.TextFields(iolp)
                    If Mid(tf.Name, 1, 1) = "<" Then
                        If Mid(tf.Name, 1, 2) = "<p" Then
                            ' Val reads the leading digits, so "<p2>" with npagine 4 becomes " 6".
                            tf.Text = Str(Val(Mid(tf.Name, 3)) + npagine)
                            Testo.TextFields.Remove(tf, True)
                            Continua = True
                            Exit For
                        End If
                    End If
                Next

            End While
        End Sub
        ''' <summary>
        ''' Controls whether form feeds separate the children in both exports.
        ''' </summary>
        Dim _pagebreak As Boolean = False
        Public Property pagebreak As Boolean
            Get
                Return _pagebreak
            End Get
            Set(value As Boolean)
                _pagebreak = value
            End Set
        End Property
    End Class
End Class
