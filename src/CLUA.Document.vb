' Builds printable output from a report stored as bytes in Stampa. The report is loaded into a TX
' Text Control and its pages are counted, then the entries of Stampe are appended after it. Every
' "<P>" field then receives the combined page count before the result is saved as HTML or PDF, or
' shown in a FAnteprimaStampa form. savehtml, savepdf and Document.show repeat this sequence and
' share the fields pagenumber, npagine and calcolato, which each of them resets once it finds
' Stampa set. DataView gives MoonSharp Lua scripts access to a bound Dettaglio, and its
' createdocument produces the Document whose Stampa, orientation, page size and pagenumber the
' three output methods use.
Imports Newtonsoft.Json
Imports DevExpress.XtraEditors
Imports DevExpress.Utils

Partial Class CLUA

    Partial Class Document

        ''' <summary>
        ''' Writes the combined report to pathfile as HTML through FM.TInizioReport, a control
        ''' shared with savepdf whose contents are cleared and replaced on each call. When Stampa is
        ''' Nothing the method returns before ViewMode, the counters or the control are touched.
        ''' </summary>
        Public Sub savehtml(ByVal pathfile As String)
            ' A failure is shown to the user and ViewMode goes back to editing.
            Try
                If IsNothing(Stampa) Then
                    Exit Sub
                End If
                ' The page size is applied in inches from pagewidth and pageheight, the values
                ' createdocument copied from the control it generated, so the reloaded text flows
                ' onto pages of the same size.
                FM.TInizioReport.ViewMode = TXTextControl.ViewMode.PrintLayoutExtendedHiddenTextBoundaries
                FM.TInizioReport.ResetContents()
                FM.TInizioReport.Load(Stampa, TXTextControl.BinaryStreamType.InternalFormat)
                FM.TInizioReport.Landscape = landscape
                FM.TInizioReport.PageUnit = TXTextControl.MeasuringUnit.Inch
                FM.TInizioReport.PageSize.Width = pagewidth
                FM.TInizioReport.PageSize.Height = pageheight
                ' pagenumber counts the main report's pages and npagine accumulates the total once
                ' entries are appended. Both start from zero here, together with calcolato.
                pagenumber = 0
                npagine = 0
                calcolato = False
                ' A fresh enumerator sits before the first page, so one MoveNext is needed before
                ' Current can be read inside the loop.
                Dim pagine = FM.TInizioReport.GetPages().GetEnumerator
                pagine.MoveNext()
                ' The upper bound is read once, when the loop starts. The enumerator moves on after
                ' every page, and pagenumber counts only pages longer than one character.
                For i As Integer = 0 To FM.TInizioReport.GetPages.Count - 1 Step 1
                    Dim pagina = pagine.Current
                    ' Page lengths of 500, 1, 0 and 300 give pagenumber 2. For the length-1 page,
                    ' one character at Start - 1 is selected and replaced by an empty string, and
                    ' the empty page is left as it is.
                    If pagina.Length = 1 Then
                        FM.TInizioReport.Select(pagina.Start - 1, 1)
                        FM.TInizioReport.Selection.Text = ""
                    ElseIf pagina.Length = 0 Then

                    Else
                        pagenumber += 1
                    End If
                    pagine.MoveNext()
                Next
                ' SistemaPagine runs here, after the trimming loop, and again after each append,
                ' so each run sees the text as it stands at that point.
                SistemaPagine(FM.TInizioReport)
                npagine += pagenumber
                ' Stampa is loaded again on every call, so npagine and calcolato start over above
                ' and sub-documents are appended and "<P>" fields filled on every call.
                If Not calcolato Then
                    ' calcolapagenumber_prec starts at the main page count and grows by each
                    ' non-Nothing entry's pagenumber, exactly as npagine does. With 3 main pages
                    ' and entries of 2 and 4 pages, both reach 9, and 9 is the text given to the
                    ' "<P>" fields.
                    Dim calcolapagenumber_prec As Integer
                    calcolapagenumber_prec = pagenumber
                    Dim cont As Integer = 1
                    Dim first As Boolean = True
                    ' Stampe must be set before the first call, and Nothing entries are skipped.
                    ' In savehtml and savepdf a Nothing list raises an exception that the Catch
                    ' shows, so no file is written.
                    For Each stamp In Stampe
                        If Not IsNothing(stamp) Then
                            ' If _pagebreak is set, a form feed (ChrW(12)) is written over a
                            ' one-character selection that starts right after the last line's end.
                            ' first limits this to a single time, just before the first
                            ' non-Nothing entry is appended.
                            If first Then
                                If _pagebreak Then
                                    FM.TInizioReport.Selection.Start = FM.TInizioReport.Lines(FM.TInizioReport.Lines.Count - 1).Start + FM.TInizioReport.Lines(FM.TInizioReport.Lines.Count - 1).Length
                                    FM.TInizioReport.Selection.Length = 1
                                    FM.TInizioReport.Selection.Text = ChrW(12)
                                End If
                                first = False
                            End If
                            ' Each entry's Stampa bytes are appended in the internal binary format
                            ' with AutoFormat, the same format createdocument saves with.
                            FM.TInizioReport.Append(stamp.Stampa, TXTextControl.BinaryStreamType.InternalFormat, TXTextControl.AppendSettings.AutoFormat)
                            ' cont advances only for non-Nothing entries, while Stampe.Count
                            ' counts every entry. With three entries whose last is Nothing, cont
                            ' is 1 and then 2 at the two appends, both below 3, so a form feed
                            ' follows each of them when _pagebreak is set.
                            If cont < Stampe.Count Then
                                If _pagebreak Then
                                    FM.TInizioReport.Selection.Start = FM.TInizioReport.Lines(FM.TInizioReport.Lines.Count - 1).Start + FM.TInizioReport.Lines(FM.TInizioReport.Lines.Count - 1).Length
                                    FM.TInizioReport.Selection.Length = 1
                                    FM.TInizioReport.Selection.Text = ChrW(12)
                                End If
                            End If
                            cont += 1
                            SistemaPagine(FM.TInizioReport)
                            npagine += stamp.pagenumber
                            calcolapagenumber_prec += stamp.pagenumber
                        End If
                    Next
                    Dim r As Boolean = True
                    ' The scan restarts from the first field after every match, because removing a
                    ' field shifts the indexes of the fields after it. The loop ends only when a
                    ' full pass finds no "<P>" field.
                    While r
                        r = False
                        For i As Integer = 0 To FM.TInizioReport.TextFields.Count - 1
                            Dim r1 As TXTextControl.TextField = FM.TInizioReport.TextFields(i)
                            ' Names are filtered on their first character before the exact
                            ' comparison, so a field named "<Q>" passes the first test but is left
                            ' untouched.
                            If Mid(r1.Name, 1, 1) = "<" Then
                                If r1.Name = "<P>" Then
                                    r1.Text = calcolapagenumber_prec.ToString
                                    ' The field's text is set to the total before Remove is called
                                    ' with True as its second argument.
                                    FM.TInizioReport.TextFields.Remove(r1, True)
                                    r = True
                                    Exit For
                                End If
                            End If
                        Next
                    End While
                End If
                calcolato = True
                ' The main report and all appended entries are written together to pathfile in
                ' HTML format.
                FM.TInizioReport.Save(pathfile, TXTextControl.StreamType.HTMLFormat)
                FM.TInizioReport.ViewMode = TXTextControl.ViewMode.Editing
            Catch ex As Exception
                FM.TInizioReport.ViewMode = TXTextControl.ViewMode.Editing
                FM.VisualizzaErrore(ex.Message)
            End Try
        End Sub
        Public Function sendftp(ByVal addressftp As String, ByVal username As String, ByVal password As String, ByVal filename As String) As Boolean
            Return Nothing
        End Function
        ''' <summary>
        ''' Produces the same combined document as savehtml in FM.TInizioReport, with the same
        ''' reset, page scan, appends and "&lt;P&gt;" filling, and differs only in saving it as
        ''' Adobe PDF. Because both methods reuse that control and the shared counters, a change to
        ''' the sequence in one needs the same change in the other to keep the two outputs matching.
        ''' </summary>
        Public Sub savepdf(ByVal pathfile As String)
            Try
                If IsNothing(Stampa) Then
                    Exit Sub
                End If
                FM.TInizioReport.ViewMode = TXTextControl.ViewMode.PrintLayoutExtendedHiddenTextBoundaries
                FM.TInizioReport.ResetContents()
                FM.TInizioReport.Load(Stampa, TXTextControl.BinaryStreamType.InternalFormat)
                FM.TInizioReport.Landscape = landscape
                FM.TInizioReport.PageUnit = TXTextControl.MeasuringUnit.Inch
                FM.TInizioReport.PageSize.Width = pagewidth
                FM.TInizioReport.PageSize.Height = pageheight
                pagenumber = 0
                npagine = 0
                calcolato = False
                Dim pagine = FM.TInizioReport.GetPages().GetEnumerator
                pagine.MoveNext()
                For i As Integer = 0 To FM.TInizioReport.GetPages.Count - 1 Step 1
                    Dim pagina = pagine.Current
                    If pagina.Length = 1 Then
                        FM.TInizioReport.Select(pagina.Start - 1, 1)
                        FM.TInizioReport.Selection.Text = ""
                    ElseIf pagina.Length = 0 Then

                    Else
                        pagenumber += 1
                    End If
                    pagine.MoveNext()
                Next
                SistemaPagine(FM.TInizioReport)
                npagine += pagenumber
                If Not calcolato Then
                    Dim calcolapagenumber_prec As Integer
                    calcolapagenumber_prec = pagenumber
                    Dim cont As Integer = 1
                    Dim first As Boolean = True
                    For Each stamp In Stampe
                        If Not IsNothing(stamp) Then
                            If first Then
                                If _pagebreak Then
                                    FM.TInizioReport.Selection.Start = FM.TInizioReport.Lines(FM.TInizioReport.Lines.Count - 1).Start + FM.TInizioReport.Lines(FM.TInizioReport.Lines.Count - 1).Length
                                    FM.TInizioReport.Selection.Length = 1
                                    FM.TInizioReport.Selection.Text = ChrW(12)
                                End If
                                first = False
                            End If
                            FM.TInizioReport.Append(stamp.Stampa, TXTextControl.BinaryStreamType.InternalFormat, TXTextControl.AppendSettings.AutoFormat)
                            If cont < Stampe.Count Then
                                If _pagebreak Then
                                    FM.TInizioReport.Selection.Start = FM.TInizioReport.Lines(FM.TInizioReport.Lines.Count - 1).Start + FM.TInizioReport.Lines(FM.TInizioReport.Lines.Count - 1).Length
                                    FM.TInizioReport.Selection.Length = 1
                                    FM.TInizioReport.Selection.Text = ChrW(12)
                                End If
                            End If
                            cont += 1
                            SistemaPagine(FM.TInizioReport)
                            npagine += stamp.pagenumber
                            calcolapagenumber_prec += stamp.pagenumber
                        End If
                    Next
                    Dim r As Boolean = True
                    While r
                        r = False
                        For i As Integer = 0 To FM.TInizioReport.TextFields.Count - 1
                            Dim r1 As TXTextControl.TextField = FM.TInizioReport.TextFields(i)
                            If Mid(r1.Name, 1, 1) = "<" Then
                                If r1.Name = "<P>" Then
                                    r1.Text = calcolapagenumber_prec.ToString
                                    FM.TInizioReport.TextFields.Remove(r1, True)
                                    r = True
                                    Exit For
                                End If
                            End If
                        Next
                    End While
                End If
                calcolato = True
                ' AdobePDF is the only step that differs from savehtml. On success ViewMode
                ' returns to Editing, as it also does in the Catch.
                FM.TInizioReport.Save(pathfile, TXTextControl.StreamType.AdobePDF)
                FM.TInizioReport.ViewMode = TXTextControl.ViewMode.Editing
            Catch ex As Exception
                FM.TInizioReport.ViewMode = TXTextControl.ViewMode.Editing
                FM.VisualizzaErrore(ex.Message)
            End Try
        End Sub
        ''' <summary>
        ''' Opens a new FAnteprimaStampa preview holding the combined report in its Testo control,
        ''' after gathering e-mail addresses and running Lua scripts for the bound Dettaglio.
        ''' Nothing happens when Stampa is Nothing, and exceptions are not caught here, so they
        ''' reach the caller.
        ''' </summary>
        Public Sub show()
            If Not IsNothing(Stampa) Then
                Dim ElencoMail As New List(Of String)
                If Not IsNothing(Dettaglio) Then
                    Dim campiemail As New List(Of String)
                    ' Field names are gathered first and their values are read in a second pass. A
                    ' field counts only if its TipoCampo is Email, and only non-empty values reach
                    ' ElencoMail, so a Dettaglio with two Email fields, one of them blank, yields
                    ' one address.
                    Dim elencocampi As New List(Of String)(Dettaglio.ElencoCampi.Keys)
                    For Each campo In elencocampi
                        If Dettaglio.ElencoCampi(campo).TipoCampo = CDati.TipoCampo.Email Then
                            campiemail.Add(campo)
                        End If
                    Next
                    For Each campo In campiemail
                        If Dettaglio.ElencoCampi(campo)(False) <> "" Then
                            ElencoMail.Add(Dettaglio.ElencoCampi(campo)(False))
                        End If
                    Next
                    ' The key joins NomeTabella, a hyphen and 11, so a table named Orders looks up
                    ' "Orders-11". Without that key no script runs.
                    If NT.Sistema.IndiceScriptLUA.ContainsKey(Dettaglio.NomeTabella & "-" & 11) Then

                        For Each scriptlua In NT.Sistema.IndiceScriptLUA(Dettaglio.NomeTabella & "-" & 11)
                            ' Each script's "dataview" global is cast to CLUA.DataView and pointed
                            ' at this Dettaglio before the script runs, so DataView members called
                            ' from the script act on it.
                            CType(scriptlua.Script.Globals.Item("dataview"), CLUA.DataView).Dettaglio = Dettaglio
                            ' When LUA.Esegui returns False for a script, Errore.MessaggioErrore
                            ' goes to FM.VisualizzaErrore and the method returns at once. Later
                            ' scripts do not run and no preview form is created.
                            If Not LUA.Esegui(scriptlua, Errore, True) Then
                                FM.VisualizzaErrore(Errore.MessaggioErrore)
                                Exit Sub
                            End If
                        Next
                    End If
                End If

                ' The form's label takes Dettaglio.Etichetta and is then replaced by _title when
                ' _title is not empty. Edita is set False before the form is shown.
                Dim f As New FAnteprimaStampa
                f.ElencoMail = ElencoMail
                If Not IsNothing(Dettaglio) Then
                    f.Dettaglio = Dettaglio
                    f.NomeTabella = Dettaglio.NomeTabella
                    f.LabelControl1.Text = Dettaglio.Etichetta
                End If
                f.Edita = False
                If Not _title = "" Then
                    f.LabelControl1.Text = _title
                End If
                ' The form is shown before Testo is loaded. The counter reset, page trimming,
                ' appends and "<P>" filling below repeat the savehtml steps on f.Testo instead of
                ' FM.TInizioReport.
                f.Show()
                f.Testo.Load(Stampa, TXTextControl.BinaryStreamType.InternalFormat)
                f.Testo.Landscape = landscape
                f.Testo.PageUnit = TXTextControl.MeasuringUnit.Inch
                f.Testo.PageSize.Width = pagewidth
                f.Testo.PageSize.Height = pageheight
                pagenumber = 0
                npagine = 0
                calcolato = False
                Dim pagine = f.Testo.GetPages().GetEnumerator
                pagine.MoveNext()
                For i As Integer = 0 To f.Testo.GetPages.Count - 1 Step 1
                    Dim pagina = pagine.Current
                    If pagina.Length = 1 Then
                        f.Testo.Select(pagina.Start - 1, 1)
                        f.Testo.Selection.Text = ""
                    ElseIf pagina.Length = 0 Then

                    Else
                        pagenumber += 1
                    End If
                    pagine.MoveNext()
                Next
                SistemaPagine(f.Testo)
                npagine += pagenumber
                If Not calcolato Then
                    Dim calcolapagenumber_prec As Integer
                    calcolapagenumber_prec = pagenumber
                    Dim cont As Integer = 1
                    Dim first As Boolean = True
                    For Each stamp In Stampe
                        If Not IsNothing(stamp) Then
                            If first Then
                                If _pagebreak Then
                                    f.Testo.Selection.Start = f.Testo.Lines(f.Testo.Lines.Count - 1).Start + f.Testo.Lines(f.Testo.Lines.Count - 1).Length
                                    f.Testo.Selection.Length = 1
                                    f.Testo.Selection.Text = ChrW(12)
                                End If
                                first = False
                            End If
                            f.Testo.Append(stamp.Stampa, TXTextControl.BinaryStreamType.InternalFormat, TXTextControl.AppendSettings.AutoFormat)
                            If cont < Stampe.Count Then
                                If _pagebreak Then
                                    f.Testo.Selection.Start = f.Testo.Lines(f.Testo.Lines.Count - 1).Start + f.Testo.Lines(f.Testo.Lines.Count - 1).Length
                                    f.Testo.Selection.Length = 1
                                    f.Testo.Selection.Text = ChrW(12)
                                End If
                            End If
                            cont += 1
                            SistemaPagine(f.Testo)
                            npagine += stamp.pagenumber
                            calcolapagenumber_prec += stamp.pagenumber
                        End If
                    Next
                    Dim r As Boolean = True
                    While r
                        r = False
                        For i As Integer = 0 To f.Testo.TextFields.Count - 1
                            Dim r1 As TXTextControl.TextField = f.Testo.TextFields(i)
                            If Mid(r1.Name, 1, 1) = "<" Then
                                If r1.Name = "<P>" Then
                                    r1.Text = calcolapagenumber_prec.ToString
                                    f.Testo.TextFields.Remove(r1, True)
                                    r = True
                                    Exit For
                                End If
                            End If
                        Next
                    End While
                End If
                ' No file is saved here, and the filled text stays in the form's Testo control.
                calcolato = True

            End If
        End Sub
    End Class
    ''' <summary>
    ''' Marks DataUser for MoonSharp so Lua scripts can call its getter methods. The public fields
    ''' hold the values those methods return.
    ''' </summary>
    <MoonSharp.Interpreter.MoonSharpUserData()>
    Class DataUser
        Public _iduser As Integer = 0
        Public _username As String = ""
        Public _usercategory As Double = 0
        Public _usereasy As Boolean = False
        Public _userinitials As String = ""
        Public _userdisplayname As String = ""
        Public Function getusercategory() As Double
            Return _usercategory
        End Function
        Public Function getusername() As String
            Return _username
        End Function
        Public Function getstringuserid() As String
            ' Formatting with "0" renders the integer with no decimals, and the two Replace calls
            ' drop any "." or ",". For _iduser 1234 the result is "1234".
            Return Replace(Replace(Format(_iduser, "0"), ".", ""), ",", "")
        End Function
        Public Function getuserid() As Integer
            Return _iduser
        End Function
        Public Function usereasy() As Boolean
            Return _usereasy
        End Function
        Public Function userinitials() As String
            Return _userinitials
        End Function
        Public Function userdisplayname() As String
            Return _userdisplayname
        End Function


    End Class
    <MoonSharp.Interpreter.MoonSharpUserData()>
    Partial Class DataView
        ''' <summary>
        ''' Dettaglio starts as Nothing. Document.show sets it through the "dataview" script global,
        ''' and disableediting, hidetabs, hideatable, newnotification and the two properties need it
        ''' to be non-Nothing when called.
        ''' </summary>
        Public Dettaglio As IDettaglio = Nothing
        Public Sub changetab(ByVal name As String)
            ' Only a CDettaglioMobile is handled. The first tab page whose Text equals name
            ' exactly becomes selected, and a name with no match leaves the selection unchanged.
            If TypeOf Dettaglio Is CDettaglioMobile Then
                Dim d As CDettaglioMobile = Dettaglio
                For Each page As DevExpress.XtraTab.XtraTabPage In d.ContenitoreTAB.TabPages
                    If page.Text = name Then
                        d.ContenitoreTAB.SelectedTabPage = page
                        Exit Sub
                    End If
                Next
            End If
        End Sub
        Public Sub disablebuttonbar()
            If TypeOf Dettaglio Is CDettaglioMobile Then
                Dim d As CDettaglioMobile = Dettaglio
                ' Row style 3 of LA gets height 0, and AbilitaSalva is set False in the same call.
                ' Other Dettaglio types are left unchanged.
                d.LA.RowStyles(3).Height = 0
                d.AbilitaSalva = False
            End If
        End Sub
        Public Sub disabletabbar()
            If TypeOf Dettaglio Is CDettaglioMobile Then
                Dim d As CDettaglioMobile = Dettaglio
                d.ContenitoreTAB.ShowTabHeader = DefaultBoolean.False
            End If
        End Sub
        Public Sub disableediting()
            Dettaglio.Editabile = False
        End Sub
        Public Sub hidebuttonsatable(ByVal tablename As String)
            ' Only the first entry of TabelleAggiuntive whose NomeTabella matches has both button
            ' flags cleared. An unknown name changes nothing.
            For Each c As CTabella In Dettaglio.TabelleAggiuntive.Values
                If c.NomeTabella = tablename Then
                    c.VisualizzaBottoni = False
                    c.VisualizzaBottoniSettaggi = False
                    Exit Sub
                End If
            Next
        End Sub
        ''' <summary>
        ''' visible maps straight onto PortaTAB.ShowTabHeader: False hides the header and True shows
        ''' it.
        ''' </summary>
        Public Sub hidetabs(ByVal visible As Boolean)
            If Not visible Then
                Dettaglio.PortaTAB.ShowTabHeader = DefaultBoolean.False
            Else
                Dettaglio.PortaTAB.ShowTabHeader = DefaultBoolean.True
            End If
        End Sub

        Public Sub hideatable(ByVal tablename As String, ByVal visible As Boolean)
            ' Only the direct child controls of each tab page are examined. The first
            ' CSezioneTabella whose NomeTabella equals tablename decides which page gets
            ' PageVisible = visible, and the search stops there.
            For Each tabpage As DevExpress.XtraTab.XtraTabPage In Dettaglio.PortaTAB.TabPages()
                For Each c As Control In tabpage.Controls
                    If TypeOf c Is CSezioneTabella Then
                        If CType(c, CSezioneTabella).NomeTabella = tablename Then
                            tabpage.PageVisible = visible
                            Exit Sub
                        End If
                    End If
                Next
            Next
        End Sub
        Public Sub hideallocator()
            ' This method and hideuserselector act only when the element they change exists, so a
            ' Dettaglio without one is left as it is.
            If Not IsNothing(Dettaglio.TABRipartitore) Then
                Dettaglio.TABRipartitore.PageVisible = False
            End If
        End Sub
        Public Sub hideuserselector()
            If Not IsNothing(Dettaglio.ControlloUTA) Then
                Dettaglio.ControlloUTA.Visibile = False
            End If
        End Sub
        ''' <summary>
        ''' Adds one new row to table for each image file the user picks. Each row gets a thumbnail
        ''' column and a JSON reference in the image field, and a CTEMPFile entry is added to
        ''' table.Tabella.ElencoTEMPFile under a fresh GUID. A Nothing table, an unknown fieldname
        ''' or a field whose TipoCampo is not Immagine ends the method without any dialog.
        ''' </summary>
        Public Sub readmultiphoto(ByVal table As TableView, ByVal fieldname As String)
            Try
                If IsNothing(table) Then
                    Exit Sub
                End If
                If Not table.Tabella.ElencoCampi.ContainsKey(fieldname) Then
                    Exit Sub
                End If
                If Not table.Tabella.ElencoCampi(fieldname).TipoCampo = CDati.TipoCampo.Immagine Then
                    Exit Sub
                End If
                Dim campo As CDati.CCampoControllo = table.Tabella.ElencoCampi(fieldname)
                Dim myfile As New OpenFileDialog
                myfile.Filter = NT.TR("IMAGEFILELOAD")
                myfile.Title = NT.TR("SELECTIMAGEOFLOAD")
                myfile.FileName = ""
                myfile.Multiselect = True
                If myfile.ShowDialog() = DialogResult.OK Then
                    For Each s As String In myfile.FileNames
                        ' The row is created before the file is opened, so a file that fails to
                        ' load raises an exception after its row exists. The Catch then ends the
                        ' loop, leaving rows and entries added for earlier files in place.
                        Dim r As System.Data.DataRow = table.Tabella.AggiungiRiga(True)
                        Dim src As New Bitmap(s)
                        ' The result of NT.ScalaImmagine, called with DimensioneThumb for both
                        ' sizes, goes through NT.BufferImmagine into the column named "thumb_"
                        ' plus the field name, for example "thumb_Foto" for a field named Foto.
                        Dim ct As Image = NT.ScalaImmagine(src, NT.Sistema.DimensioneThumb, NT.Sistema.DimensioneThumb, False)
                        r("thumb_" & campo.NomeCampo) = NT.BufferImmagine(ct)
                        Dim mh As Integer = 0
                        Dim mw As Integer = 0
                        ' MAXW and MAXH fall back to 0 when the field has no such parameter. In
                        ' the AdattaImmagine call the height goes before the width.
                        If campo.Parametri.ContainsKey("MAXW") Then
                            mw = campo.Parametri("MAXW")
                        End If
                        If campo.Parametri.ContainsKey("MAXH") Then
                            mh = campo.Parametri("MAXH")
                        End If
                        Dim cp As Image = NT.AdattaImmagine(src, mh, mw, False)
                        ' src is disposed only when AdattaImmagine returned a different image.
                        ' When it returned src itself, cp still refers to it and is kept as
                        ' TmpFile.File, so disposing it would leave that entry holding a disposed
                        ' image.
                        If Not cp Is src Then src.Dispose()
                        Dim guidfile As String = Guid.NewGuid.ToString
                        Dim oldr As String = ""
                        ' If the image field already holds JSON, its backslashes are doubled
                        ' before parsing. The "gguidfile" value then names the earlier CTEMPFile
                        ' entry, which is removed from ElencoTEMPFile and recorded as GGUIDRifOLD.
                        If r(campo.NomeCampo) <> "" Then
                            oldr = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(Replace(r(campo.NomeCampo), "\", "\\")).Item("gguidfile").ToString()
                            If table.Tabella.ElencoTEMPFile.ContainsKey(oldr) Then
                                table.Tabella.ElencoTEMPFile.Remove(oldr)
                            End If
                        End If
                        ' The field stores a JSON object with gguidfile, nomefile and tid. Its
                        ' gguidfile value is also the ElencoTEMPFile key added below, which links
                        ' the row to its pending file entry.
                        Dim d As New Dictionary(Of String, String)
                        d.Add("gguidfile", guidfile)
                        d.Add("nomefile", NT.SmontaPercorso(s).NomeFileCompleto)
                        d.Add("tid", NT.NTID)
                        r(campo.NomeCampo) = JsonConvert.SerializeObject(d)
                        r("NN") = True
                        Dim TmpFile As New CDati.CTEMPFile
                        TmpFile.NomeFileIniziale = s
                        TmpFile.Tipo = CDati.CTEMPFile.TipoFile.Immagine
                        TmpFile.GGUIDCampo = campo.GGUID
                        TmpFile.GGUIDRif = guidfile
                        TmpFile.Operazione = CDati.CTEMPFile.TipoOperazione.Inserimento
                        TmpFile.GGUIDRifOLD = oldr
                        TmpFile.NomeCampo = campo.NomeCampo
                        TmpFile.NomeTabella = campo.NomeTabella
                        TmpFile.File = cp
                        TmpFile.Thumb = ct
                        ' Dictionary.Add throws on an existing key, and each file gets its own
                        ' Guid.NewGuid value, so entries for files picked in one dialog are added
                        ' under different keys.
                        table.Tabella.ElencoTEMPFile.Add(guidfile, TmpFile)
                    Next
                End If
            Catch ex As Exception
                FM.VisualizzaErrore(ex.Message)
            End Try
        End Sub
        ''' <summary>
        ''' Loads one picked file into the field's control, which must be a CImmagine. The method
        ''' does nothing unless fieldname exists, its TipoCampo is Immagine and its Controllo is
        ''' set.
        ''' </summary>
        Public Sub readphoto(ByVal fieldname As String)
            If Dettaglio.ElencoCampi.ContainsKey(fieldname) Then
                If Dettaglio.ElencoCampi(fieldname).TipoCampo = CDati.TipoCampo.Immagine Then
                    If Not IsNothing(Dettaglio.ElencoCampi(fieldname).Controllo) Then
                        Dim myfile As New OpenFileDialog
                        myfile.Filter = NT.TR("IMAGEFILELOAD")
                        myfile.Title = NT.TR("SELECTIMAGEOFLOAD")
                        myfile.FileName = ""
                        If myfile.ShowDialog = DialogResult.OK And Not myfile.FileName = "" Then
                            CType(Dettaglio.ElencoCampi(fieldname).Controllo, CImmagine).LoadImage(myfile.FileName)
                        End If
                    End If
                End If
            End If
        End Sub
        Public Function readbarcode() As String
            Return ""
        End Function
        ''' <summary>
        ''' The notification takes the bound Dettaglio's table name and GGUID as its parent, and
        ''' also keeps a reference to Dettaglio itself.
        ''' </summary>
        Public Function newnotification() As Notification
            Dim n As New Notification
            n.Notifica.TabellaPadre = Dettaglio.NomeTabella
            n.Notifica.GGUIDPadre = Dettaglio.GGUID
            n.Dettaglio = Dettaglio
            Return n
        End Function
        ''' <summary>
        ''' actionenable and saveenable read and write AbilitaAzioni and AbilitaSalva on Dettaglio
        ''' directly and hold no value of their own. disablebuttonbar also sets AbilitaSalva False.
        ''' </summary>
        Public Property actionenable As Boolean
            Get
                Return Dettaglio.AbilitaAzioni
            End Get
            Set(value As Boolean)
                Dettaglio.AbilitaAzioni = value
            End Set
        End Property
        Public Property saveenable As Boolean
            Get
                Return Dettaglio.AbilitaSalva
            End Get
            Set(value As Boolean)
                Dettaglio.AbilitaSalva = value
            End Set
        End Property
        ''' <summary>
        ''' The two TypeOf checks are independent: a CDettaglioMobile gets the text on
        ''' HyperlinkLabelControl3, a CDettaglio gets it on SimpleButton4, and any other type is
        ''' left unchanged.
        ''' </summary>
        Public Sub captionsave(ByVal value As String)
            If TypeOf Dettaglio Is CDettaglioMobile Then
                Dim d As CDettaglioMobile = Dettaglio
                CType(d.HyperlinkLabelControl3, LabelControl).Text = value
            End If
            If TypeOf Dettaglio Is CDettaglio Then
                Dim d As CDettaglio = Dettaglio
                d.SimpleButton4.Text = value
            End If
        End Sub
        ''' <summary>
        ''' switch and show make the identical FM.AggiungiDettaglioMobile call, passing False as the
        ''' last argument.
        ''' </summary>
        Public Sub switch()
            FM.AggiungiDettaglioMobile(Dettaglio, Errore, False)
        End Sub
        Public Sub show()
            FM.AggiungiDettaglioMobile(Dettaglio, Errore, False)
        End Sub
        ''' <summary>
        ''' Builds a Document for gguidprinter and the bound Dettaglio. CStampa.Stampa produces a
        ''' TextControl, whose content and page settings are copied into the new Document for
        ''' savehtml, savepdf and show to reload. Returns Nothing when CStampa.Stampa returns
        ''' Nothing, so callers must check the result.
        ''' </summary>
        Public Function createdocument(ByVal gguidprinter As String) As Document
            Dim r As New Document()
            r.Dettaglio = Dettaglio
            Dim stampa As New CStampa
            Dim param As New Dictionary(Of String, Object)
            Dim t As TXTextControl.TextControl = stampa.Stampa(NT.Sistema, gguidprinter, Dettaglio, param, False, Errore, False)
            If IsNothing(t) Then
                Return Nothing
            Else
                ' st starts as a one-element array and is passed to Save, which fills it with the
                ' control's content in the internal binary format that the output methods later
                ' pass to Load.
                Dim st(0) As Byte
                t.Save(st, TXTextControl.BinaryStreamType.InternalFormat)
                r.landscape = t.Landscape
                r.pagewidth = t.PageSize.Width
                r.pageheight = t.PageSize.Height
                ' pagenumber is taken from t.Pages here, but savehtml, savepdf and show reset it
                ' and recount from the reloaded pages, so it holds t.Pages only until one of them
                ' runs.
                r.pagenumber = t.Pages
                r.Stampa = st
                Return r
            End If
        End Function


    End Class

End Class
