' Stand-in for TX Text Control's TextControl/ServerTextControl: a RichTextBox holding the document, with
' named text fields, images, tables, pages, load/save (RTF, text, HTML, its own format = RTF plus the
' field list), print and PDF. Covers only what Zenrerex calls; written from the program's callers.
Imports System.IO
Imports System.Text
Imports System.Drawing.Printing

Namespace TXTextControl

    ''' <summary>
    ''' Holds the document in a RichTextBox and keeps each named field's start and length in step
    ''' with edits, either by comparing the new text with a saved snapshot or by moving the fields
    ''' directly when text is replaced by program. Paging, printing and PDF work on plain wrapped
    ''' lines estimated from the control's font rather than from real layout as in TX Text Control.
    ''' </summary>
    Public Class TextControl
        Inherits RichTextBox

        Private Const Magia As String = "ZTXD1"
        Private _snap As String = ""
        Private _sospendi As Boolean
        Private _editMode As EditMode
        Private _scroll As ScrollBars = ScrollBars.Both
        Public ReadOnly Property TextFields As TextFieldCollection
        Public ReadOnly Property Images As New TXImageCollection
        Public ReadOnly Property Tables As TableCollection
        Public ReadOnly Property TextFrames As TextFrameCollection
        Public ReadOnly Property Selection As Selection
        Public ReadOnly Property InputPosition As InputPosition
        Public ReadOnly Property PageSize As PageDimensions
        Public ReadOnly Property PageMargins As PageDimensions
        Public Property PageUnit As MeasuringUnit = MeasuringUnit.Inch
        Public Property Landscape As Boolean
        Public Property ViewMode As ViewMode = ViewMode.PageView
        Public Property ButtonBar As ButtonBar
        Public Property RulerBar As RulerBar
            Get
                Return _Righelli(0)
            End Get
            Set(value As RulerBar)
                _Righelli(0) = value : Affianca(value)
            End Set
        End Property
        Public Property VerticalRulerBar As RulerBar
            Get
                Return _Righelli(1)
            End Get
            Set(value As RulerBar)
                _Righelli(1) = value : Affianca(value)
            End Set
        End Property
        Private ReadOnly _Righelli(1) As RulerBar
        ' The document is shown with no desk around its page: a ruler docked beside it in the same container is laid
        ' out before it (it stays over the document otherwise, hiding its first line and column).
        Private Sub Affianca(r As RulerBar)
            If r IsNot Nothing AndAlso Parent IsNot Nothing AndAlso r.Parent Is Parent AndAlso Parent.Controls.GetChildIndex(r) < Parent.Controls.GetChildIndex(Me) Then BringToFront()
        End Sub
        Public Property StatusBar As StatusBar
        Public Event Changed As EventHandler
        Public Event TextContextMenuOpening(sender As Object, e As TextContextMenuEventArgs)
        Public Event ImageRightClicked(sender As Object, e As ImageEventArgs)
        Public Event TextFrameRightClicked(sender As Object, e As TextFrameEventArgs)

        Public Sub New()
            TextFields = New TextFieldCollection(Me) : Tables = New TableCollection(Me) : TextFrames = New TextFrameCollection(Me)
            Selection = New Selection(Me) : InputPosition = New InputPosition(Me)
            PageSize = New PageDimensions(Me, 210, 297) : PageMargins = New PageDimensions(Me, 25.4, 25.4, 25.4, 25.4)
            HideSelection = False : BackColor = Color.White
        End Sub

        Public Property EditMode As EditMode
            Get
                Return _editMode
            End Get
            Set(value As EditMode)
                _editMode = value : [ReadOnly] = value <> EditMode.ReadAndWrite
            End Set
        End Property
        Public Shadows Property ScrollBars As ScrollBars
            Get
                Return _scroll
            End Get
            Set(value As ScrollBars)
                _scroll = value : MyBase.ScrollBars = CType(value, RichTextBoxScrollBars)
            End Set
        End Property

        ' ---- text fields kept in step with the text ----
        Friend Function TestoDa(start As Integer, len As Integer) As String
            Dim t = Text
            If start >= t.Length Then Return ""
            Return t.Substring(start, Math.Min(len, t.Length - start))
        End Function

        Private Sub Sposta(p As Integer, tolti As Integer, messi As Integer, escluso As TextField)
            Dim fine = p + tolti, delta = messi - tolti
            For Each f In TextFields.Lista
                If f Is escluso Then Continue For
                Dim st = f.StartIndex, fe = f.StartIndex + f.Len
                If st >= fine Then
                    f.StartIndex += delta
                ElseIf fe > p OrElse (fe = p AndAlso tolti > 0 AndAlso st = p) Then
                    Dim ns = Math.Min(st, p), ne = If(fe >= fine, fe + delta, p + messi)
                    f.StartIndex = ns : f.Len = Math.Max(0, ne - ns)
                End If
            Next
            For Each i In Images.Lista
                If i.InsertionMode = ImageInsertionMode.AsCharacter AndAlso i.TextPosition >= fine Then i.TextPosition += delta
            Next
        End Sub

        Protected Overrides Sub OnTextChanged(e As EventArgs)
            If Not _sospendi Then
                Dim n = Text, o = _snap, p = 0, s = 0
                Do While p < n.Length AndAlso p < o.Length AndAlso n(p) = o(p) : p += 1 : Loop
                Do While s < n.Length - p AndAlso s < o.Length - p AndAlso n(n.Length - 1 - s) = o(o.Length - 1 - s) : s += 1 : Loop
                If n <> o Then Sposta(p, o.Length - p - s, n.Length - p - s, Nothing)
                _snap = n
                RaiseEvent Changed(Me, EventArgs.Empty)
            End If
            MyBase.OnTextChanged(e)
        End Sub

        ''' <summary>Replaces a range of the text by program (fields after it move).</summary>
        Friend Sub Sostituisci(start As Integer, len As Integer, testo As String, Optional escluso As TextField = Nothing)
            Dim ro = [ReadOnly]
            _sospendi = True
            Try
                [ReadOnly] = False
                start = Math.Max(0, Math.Min(start, TextLength)) : len = Math.Max(0, Math.Min(len, TextLength - start))
                MyBase.Select(start, len)
                SelectedText = testo
                Sposta(start, len, testo.Length, escluso)
                _snap = Text
            Finally
                [ReadOnly] = ro : _sospendi = False
            End Try
            RaiseEvent Changed(Me, EventArgs.Empty)
        End Sub
        Friend Sub SostituisciCampo(f As TextField, testo As String)
            Sostituisci(f.StartIndex, f.Len, testo, f)
            f.Len = testo.Length
        End Sub
        Friend Sub InserisciCampo(f As TextField, pos As Integer)
            Dim t = f.Text
            Sostituisci(pos, SelectionLength, t)
            f.StartIndex = Math.Min(pos, TextLength) : f.Len = t.Length : f.Owner = Me
            TextFields.Lista.Add(f)
            TextFields.Lista.Sort(Function(a, b) a.StartIndex.CompareTo(b.StartIndex))
        End Sub

        ' ---- pages and lines ----
        Private Function Alt(ByVal i As Integer) As Double
            Return PageSize.Mm(If(Landscape Xor PageSize.Mm(0) > PageSize.Mm(1), 1 - i, i))
        End Function
        Friend ReadOnly Property LarghezzaMm As Double
            Get
                Return Alt(0)
            End Get
        End Property
        Friend ReadOnly Property AltezzaMm As Double
            Get
                Return Alt(1)
            End Get
        End Property
        Private Function RigaMm() As Double
            Return Font.SizeInPoints * 1.2 * 25.4 / 72
        End Function

        ''' <summary>Pages of the text: (start, length, wrapped lines). Form feeds start a page.</summary>
        Friend Function Impagina() As List(Of Tuple(Of Integer, Integer, List(Of String)))
            Dim ris As New List(Of Tuple(Of Integer, Integer, List(Of String)))
            Dim t = Text
            ' Lines per page and characters per line are estimated from one font size (a line at
            ' 1.2 times it, a character at half of it), so page breaks here will not match TX Text
            ' Control's formatted layout.
            Dim perPagina = Math.Max(1, CInt(Math.Floor((AltezzaMm - PageMargins.Mm(1) - PageMargins.Mm(3)) / RigaMm())))
            Dim perRiga = Math.Max(10, CInt((LarghezzaMm - PageMargins.Mm(0) - PageMargins.Mm(2)) / (Font.SizeInPoints * 0.5 * 25.4 / 72)))
            Dim inizio = 0, righe As New List(Of String), i = 0
            Dim chiudi = Sub(fine As Integer)
                             ris.Add(Tuple.Create(inizio + 1, fine - inizio, righe))
                             inizio = fine : righe = New List(Of String)
                         End Sub
            Do While i < t.Length OrElse (i = 0 AndAlso ris.Count = 0)
                Dim j = i
                Do While j < t.Length AndAlso t(j) <> vbLf AndAlso t(j) <> ChrW(12) : j += 1 : Loop
                Dim riga = t.Substring(i, j - i).TrimEnd(ChrW(13))
                Do
                    Dim pezzo = If(riga.Length > perRiga, riga.Substring(0, perRiga), riga)
                    If righe.Count >= perPagina Then chiudi(i)
                    righe.Add(pezzo) : riga = riga.Substring(pezzo.Length)
                Loop While riga.Length > 0
                i = Math.Min(j + 1, t.Length + 1)
                If j < t.Length AndAlso t(j) = ChrW(12) Then chiudi(Math.Min(i, t.Length))
                If j >= t.Length Then Exit Do
            Loop
            If righe.Count > 0 OrElse inizio < t.Length OrElse ris.Count = 0 Then chiudi(t.Length)
            Return ris
        End Function
        Public Function GetPages() As PageCollection
            Dim pc As New PageCollection
            For Each p In Impagina()
                pc.Lista.Add(New Page With {.Start = p.Item1, .Length = p.Item2, .Number = pc.Lista.Count + 1})
            Next
            Return pc
        End Function
        Public ReadOnly Property Pages As Integer
            Get
                Return Impagina().Count
            End Get
        End Property
        ''' <summary>
        ''' Each line here is a paragraph up to a line feed, not a wrapped display line as in TX
        ''' Text Control, and its TextBounds are a full-width band at a fixed height per line.
        ''' </summary>
        Public Shadows ReadOnly Property Lines As LineCollection
            Get
                Dim lc As New LineCollection, t = Text, i = 0
                Dim h = CInt(RigaMm() * 1440 / 25.4), w = CInt(LarghezzaMm * 1440 / 25.4)
                Do
                    Dim j = t.IndexOf(vbLf, i)
                    Dim fine = If(j < 0, t.Length, j + 1)
                    lc.Lista.Add(New Line With {.Start = i + 1, .Length = fine - i, .TextBounds = New Rectangle(0, lc.Lista.Count * h, w, h)})
                    i = fine
                Loop While i < t.Length
                Return lc
            End Get
        End Property

        ' ---- load / save ----
        ''' <summary>The RTF, with the characters above 255 written as \u (Mono writes them as a broken \'hex).</summary>
        Friend Function RtfCorretto() As String
            Dim r = Rtf
            For Each c In Text.Where(Function(x) AscW(x) > 255).Distinct()
                r = r.Replace("\'" & Hex(AscW(c)), "\u" & CShort(AscW(c) - If(AscW(c) > 32767, 65536, 0)) & "?")
            Next
            Return r
        End Function
        ''' <summary>
        ''' This internal format is this stub's own record of a marker, page sizes, fields, PNG
        ''' images and the RTF, not TX Text Control's internal format, so data written by one cannot
        ''' be loaded by the other.
        ''' </summary>
        Private Function Serializza() As Byte()
            Using ms As New MemoryStream, w As New BinaryWriter(ms, Encoding.UTF8)
                w.Write(Magia) : w.Write(Landscape)
                For Each v In PageSize.Mm.Take(2).Concat(PageMargins.Mm) : w.Write(v) : Next
                w.Write(TextFields.Count)
                For Each f In TextFields.Lista
                    w.Write(f.Name) : w.Write(f.StartIndex) : w.Write(f.Len) : w.Write(f.Editable) : w.Write(f.DoubledInputPosition) : w.Write(f.ShowActivated)
                Next
                w.Write(Images.Count)
                For Each im In Images.Lista
                    Dim b As Byte() = {}
                    If im.Immagine IsNot Nothing Then
                        Using ib As New MemoryStream : im.Immagine.Save(ib, Imaging.ImageFormat.Png) : b = ib.ToArray() : End Using
                    End If
                    w.Write(im.Name) : w.Write(b.Length) : w.Write(b) : w.Write(im.TextPosition) : w.Write(im.Location.X) : w.Write(im.Location.Y)
                    w.Write(im.HorizontalScaling) : w.Write(im.VerticalScaling) : w.Write(CInt(im.InsertionMode))
                Next
                w.Write(RtfCorretto()) : w.Write(TextLength)
                w.Flush()
                Return ms.ToArray()
            End Using
        End Function
        Private Function Deserializza(b As Byte()) As Boolean
            If b Is Nothing OrElse b.Length < 6 OrElse Encoding.ASCII.GetString(b, 1, 5) <> Magia Then Return False
            Using r As New BinaryReader(New MemoryStream(b), Encoding.UTF8)
                r.ReadString() : Landscape = r.ReadBoolean()
                For i = 0 To 1 : PageSize.Mm(i) = r.ReadDouble() : Next
                For i = 0 To 3 : PageMargins.Mm(i) = r.ReadDouble() : Next
                Dim campi As New List(Of TextField)
                For i = 1 To r.ReadInt32()
                    campi.Add(New TextField With {.Name = r.ReadString(), .StartIndex = r.ReadInt32(), .Len = r.ReadInt32(), .Editable = r.ReadBoolean(), .DoubledInputPosition = r.ReadBoolean(), .ShowActivated = r.ReadBoolean(), .Owner = Me})
                Next
                Dim imm As New List(Of Image)
                For i = 1 To r.ReadInt32()
                    Dim nome = r.ReadString(), dati = r.ReadBytes(r.ReadInt32())
                    Dim im As New Image(If(dati.Length > 0, System.Drawing.Image.FromStream(New MemoryStream(dati)), Nothing)) With {.Name = nome, .TextPosition = r.ReadInt32()}
                    im.Location = New Point(r.ReadInt32(), r.ReadInt32())
                    im.HorizontalScaling = r.ReadInt32() : im.VerticalScaling = r.ReadInt32() : im.InsertionMode = CType(r.ReadInt32(), ImageInsertionMode)
                    imm.Add(im)
                Next
                ImpostaTesto(r.ReadString(), True)
                If r.BaseStream.Position < r.BaseStream.Length Then TogliCodaRtf(r.ReadInt32())
                TextFields.Lista.AddRange(campi) : Images.Lista.AddRange(imm)
            End Using
            Return True
        End Function
        Private Sub ImpostaTesto(contenuto As String, rtf As Boolean)
            Svuota()
            _sospendi = True
            Try
                If rtf Then
                    Try
                        MyBase.Rtf = contenuto
                    Catch ex As ArgumentException
                        MyBase.Text = contenuto
                    End Try
                Else
                    MyBase.Text = contenuto
                End If
                _snap = Text
            Finally
                _sospendi = False
            End Try
            RaiseEvent Changed(Me, EventArgs.Empty)
        End Sub
        ''' <summary>Reading RTF may add a final line break: text beyond the saved length is dropped.</summary>
        Private Sub TogliCodaRtf(lunghezza As Integer)
            If TextLength <= lunghezza OrElse Text.Substring(lunghezza).Trim(ChrW(10), ChrW(13)) <> "" Then Return
            _sospendi = True
            MyBase.Select(lunghezza, TextLength - lunghezza) : SelectedText = ""
            _snap = Text : _sospendi = False
        End Sub
        Private Sub Svuota()
            _sospendi = True
            MyBase.Clear()
            _snap = "" : _sospendi = False
            TextFields.Lista.Clear() : Images.Lista.Clear() : Tables.Lista.Clear()
        End Sub
        Private Shared Function DaHtml(h As String) As String
            h = RegularExpressions.Regex.Replace(h, "(?is)<(head|style|script)[^>]*>.*?</\1>", "")
            h = RegularExpressions.Regex.Replace(h, "\r?\n", " ")
            h = RegularExpressions.Regex.Replace(h, "(?i)<br\s*/?>|</p>|</div>|</tr>|</h\d>", vbLf)
            h = RegularExpressions.Regex.Replace(h, "<[^>]*>", "")
            Return Net.WebUtility.HtmlDecode(RegularExpressions.Regex.Replace(h, "\r?\n\s*\r?\n\s*$", vbLf))
        End Function
        Private Function InHtml() As String
            Dim sb As New StringBuilder("<html><head><meta charset=""utf-8""></head><body style=""font-family:" & Font.Name & ";font-size:" & Font.SizeInPoints & "pt"">")
            For Each r In Text.Split(ChrW(10))
                sb.Append("<p style=""margin:0"">").Append(If(r = "", "<br>", Net.WebUtility.HtmlEncode(r) & "</p>"))
            Next
            Return sb.Append("</body></html>").ToString()
        End Function
        Private Sub Carica(b As Byte(), html As Boolean)
            If Deserializza(b) Then Return
            Dim s = If(b Is Nothing, "", Encoding.UTF8.GetString(b).TrimStart(ChrW(&HFEFF)))
            If s.StartsWith("{\rtf") Then
                ImpostaTesto(s, True)
            ElseIf html OrElse s.TrimStart().StartsWith("<") Then
                ImpostaTesto(DaHtml(s), False)
            Else
                ImpostaTesto(s, False)
            End If
        End Sub
        Public Overloads Sub Load(data As Byte(), type As BinaryStreamType)
            Carica(data, type = BinaryStreamType.HTMLFormat)
        End Sub
        Public Overloads Sub Load(data As String, type As StringStreamType)
            Carica(Encoding.UTF8.GetBytes(If(data, "")), type = StringStreamType.HTMLFormat)
        End Sub
        Public Overloads Sub Load(path As String, type As StreamType)
            Carica(File.ReadAllBytes(path), type = StreamType.HTMLFormat)
        End Sub
        Public Overloads Sub Save(ByRef data As Byte(), type As BinaryStreamType)
            Select Case type
                Case BinaryStreamType.RichTextFormat, BinaryStreamType.RTF : data = Encoding.UTF8.GetBytes(RtfCorretto())
                Case BinaryStreamType.HTMLFormat : data = Encoding.UTF8.GetBytes(InHtml())
                Case Else : data = Serializza()
            End Select
        End Sub
        Public Overloads Sub Save(ByRef data As String, type As StringStreamType)
            Select Case type
                Case StringStreamType.HTMLFormat : data = InHtml()
                Case StringStreamType.RichTextFormat : data = RtfCorretto()
                Case Else : data = Text
            End Select
        End Sub
        Public Overloads Sub Save(path As String, type As StreamType)
            Select Case type
                Case StreamType.AdobePDF : File.WriteAllBytes(path, PdfSemplice.Crea(Me))
                Case StreamType.HTMLFormat : File.WriteAllText(path, InHtml(), Encoding.UTF8)
                ' MSWord is written as RTF text, not as a Word binary document as TX Text Control
                ' writes it.
                Case StreamType.RichTextFormat, StreamType.MSWord : File.WriteAllText(path, RtfCorretto(), Encoding.ASCII)
                Case StreamType.PlainText : File.WriteAllText(path, Text, Encoding.UTF8)
                Case Else : File.WriteAllBytes(path, Serializza())
            End Select
        End Sub
        ''' <summary>Puts another document (any of the load formats) at a text position, with its fields and images.</summary>
        Friend Sub Inserisci(data As Byte(), type As BinaryStreamType, pos As Integer)
            Dim tmp As New TextControl
            tmp.Carica(data, type = BinaryStreamType.HTMLFormat)
            pos = Math.Max(0, Math.Min(pos, TextLength))
            Dim prima = TextLength
            _sospendi = True
            Try
                MyBase.Select(pos, 0)
                Try
                    If tmp.TextLength > 0 Then SelectedRtf = tmp.RtfCorretto()
                Catch ex As Exception
                    SelectedText = tmp.Text
                End Try
                Dim messi = TextLength - prima
                If messi > tmp.TextLength AndAlso Text.Substring(pos + tmp.TextLength, messi - tmp.TextLength).Trim(ChrW(10), ChrW(13)) = "" Then
                    MyBase.Select(pos + tmp.TextLength, messi - tmp.TextLength) : SelectedText = "" : messi = tmp.TextLength
                End If
                Sposta(pos, 0, messi, Nothing)
                _snap = Text
            Finally
                _sospendi = False
            End Try
            For Each f In tmp.TextFields.Lista
                f.StartIndex += pos : f.Owner = Me : TextFields.Lista.Add(f)
            Next
            TextFields.Lista.Sort(Function(a, b) a.StartIndex.CompareTo(b.StartIndex))
            For Each im In tmp.Images.Lista
                If im.InsertionMode = ImageInsertionMode.AsCharacter Then im.TextPosition += pos
                Images.Lista.Add(im)
            Next
            RaiseEvent Changed(Me, EventArgs.Empty)
        End Sub
        ''' <summary>
        ''' The settings argument is ignored: the document always goes at the end of the text, with
        ''' no new paragraph or section started for it.
        ''' </summary>
        Public Sub Append(data As Byte(), type As BinaryStreamType, settings As AppendSettings)
            Inserisci(data, type, TextLength)
        End Sub
        Public Sub ResetContents()
            Svuota()
            RaiseEvent Changed(Me, EventArgs.Empty)
        End Sub
        ''' <summary>
        ''' options is ignored here: the search always runs forward from start and ignores case,
        ''' whereas TX Text Control honours its find options such as matching case.
        ''' </summary>
        Public Overloads Function Find(testo As String, start As Integer, options As FindOptions) As Integer
            If String.IsNullOrEmpty(testo) Then Return -1
            Dim i = Text.IndexOf(testo, Math.Max(0, start), StringComparison.CurrentCultureIgnoreCase)
            If i >= 0 Then MyBase.Select(i, testo.Length)
            Return i
        End Function

        ' ---- print ----
        Public Sub Print(docName As String)
            Dim pagine = Impagina(), n = 0
            Using pd As New PrintDocument, dlg As New PrintDialog
                pd.DocumentName = docName
                pd.DefaultPageSettings.Landscape = Landscape
                dlg.Document = pd : dlg.UseEXDialog = True
                If dlg.ShowDialog() <> DialogResult.OK Then Return
                ' Each page is drawn as plain lines in the control's default font from the top
                ' margin, so character formatting, images and tables are not printed.
                AddHandler pd.PrintPage, Sub(s, e)
                                             Dim y = CSng(e.MarginBounds.Top), h = Font.GetHeight(e.Graphics)
                                             For Each r In pagine(n).Item3
                                                 e.Graphics.DrawString(r, Font, Brushes.Black, e.MarginBounds.Left, y) : y += h
                                             Next
                                             n += 1 : e.HasMorePages = n < pagine.Count
                                         End Sub
                pd.Print()
            End Using
        End Sub

        ' ---- dialogs of the editor menus ----
        Public Function FontDialog() As DialogResult
            Using d As New System.Windows.Forms.FontDialog With {.Font = If(SelectionFont, Font), .ShowColor = True, .Color = SelectionColor}
                Dim r = d.ShowDialog()
                If r = DialogResult.OK Then SelectionFont = d.Font : SelectionColor = d.Color
                Return r
            End Using
        End Function
        ''' <summary>
        ''' This dialog and the two below are never shown: each returns Cancel at once, where TX
        ''' Text Control opens its own formatting dialog.
        ''' </summary>
        Public Function ParagraphFormatDialog() As DialogResult
            Return DialogResult.Cancel
        End Function
        Public Function ImageAttributesDialog() As DialogResult
            Return DialogResult.Cancel
        End Function
        Public Function TableFormatDialog() As DialogResult
            Return DialogResult.Cancel
        End Function

        Protected Overrides Sub OnMouseUp(e As MouseEventArgs)
            MyBase.OnMouseUp(e)
            ' Every right-button release raises this with empty arguments, and ImageRightClicked
            ' and TextFrameRightClicked are never raised, so a right click on an image or frame
            ' also gets the text menu here.
            If e.Button = MouseButtons.Right Then RaiseEvent TextContextMenuOpening(Me, New TextContextMenuEventArgs)
        End Sub
    End Class

    Public Class Selection
        Private ReadOnly O As TextControl
        Friend Sub New(o As TextControl)
            Me.O = o
        End Sub
        Public Property Start As Integer
            Get
                Return O.SelectionStart
            End Get
            Set(value As Integer)
                O.SelectionStart = Math.Max(0, Math.Min(value, O.TextLength))
            End Set
        End Property
        Public Property Length As Integer
            Get
                Return O.SelectionLength
            End Get
            Set(value As Integer)
                O.SelectionLength = Math.Max(0, value)
            End Set
        End Property
        Public Property Text As String
            Get
                Return O.SelectedText
            End Get
            Set(value As String)
                Dim s = O.SelectionStart
                O.Sostituisci(s, O.SelectionLength, If(value, ""))
                O.SelectionStart = s + If(value, "").Length
            End Set
        End Property
        Private Sub Stile(st As FontStyle, attivo As Boolean)
            Dim f = If(O.SelectionFont, O.Font)
            O.SelectionFont = New Font(f, If(attivo, f.Style Or st, f.Style And Not st))
        End Sub
        Public Property Bold As Boolean
            Get
                Return If(O.SelectionFont, O.Font).Bold
            End Get
            Set(value As Boolean)
                Stile(FontStyle.Bold, value)
            End Set
        End Property
        Public Property Italic As Boolean
            Get
                Return If(O.SelectionFont, O.Font).Italic
            End Get
            Set(value As Boolean)
                Stile(FontStyle.Italic, value)
            End Set
        End Property
        Public Property FontName As String
            Get
                Return If(O.SelectionFont, O.Font).Name
            End Get
            Set(value As String)
                Dim f = If(O.SelectionFont, O.Font)
                O.SelectionFont = New Font(value, f.SizeInPoints, f.Style)
            End Set
        End Property
        ''' <summary>Font size in twips (20 per point).</summary>
        Public Property FontSize As Integer
            Get
                Return CInt(If(O.SelectionFont, O.Font).SizeInPoints * 20)
            End Get
            Set(value As Integer)
                Dim f = If(O.SelectionFont, O.Font)
                O.SelectionFont = New Font(f.FontFamily, Math.Max(1, value / 20.0F), f.Style)
            End Set
        End Property
        Public Property ForeColor As Color
            Get
                Return O.SelectionColor
            End Get
            Set(value As Color)
                O.SelectionColor = value
            End Set
        End Property
        ''' <summary>
        ''' The loaded text is put before the selection, which stays in place, whereas TX Text
        ''' Control replaces the selection with it.
        ''' </summary>
        Public Sub Load(data As Byte(), type As BinaryStreamType)
            O.Inserisci(data, type, O.SelectionStart)
        End Sub
        Public Sub Load(data As String, type As StringStreamType)
            O.Inserisci(Encoding.UTF8.GetBytes(If(data, "")), If(type = StringStreamType.HTMLFormat, BinaryStreamType.HTMLFormat, BinaryStreamType.RichTextFormat), O.SelectionStart)
        End Sub
    End Class

    ''' <summary>A TextControl used without a window.</summary>
    Public Class ServerTextControl
        Inherits TextControl
        Public Property SpellChecker As Object
        ''' <summary>
        ''' Create does nothing here, while TX Text Control needs it called before a
        ''' ServerTextControl is used.
        ''' </summary>
        Public Sub Create()
        End Sub
    End Class
End Namespace
