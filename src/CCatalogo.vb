' Builds a printable catalogue from JSON page templates, using DevExpress XtraReports for the
' layout and barcodes and Newtonsoft.Json for the template data. Callers queue templates with
' AggiungiTemplate, then call Anteprima, which runs Elabora. Elabora turns each template into a
' report through CreaPagina and appends every later report's pages to the first one, giving a
' single document. CreaPagina loads the template's tables into the shared Tabelle dictionary, then
' builds each band. For every element in a band it calls AggiungiElemento, which creates labels,
' pictures or barcodes filled from fixed rows or bound to detail rows.
Imports System.IO
Imports DevExpress.Utils.Drawing
Imports DevExpress.XtraPrinting.BarCode
Imports DevExpress.XtraReports.UI
Class CCatalogo
    ''' <summary>
    ''' Report built from the first template; Elabora appends the pages of later templates to it, so
    ''' this is the object Anteprima previews.
    ''' </summary>
    Dim PrimaPagina As SStampaBase = Nothing
    ''' <summary>
    ''' Loaded tables keyed by table name. The dictionary is shared by all templates and is never
    ''' cleared. A table name that appears in a second template, or in a second call to Elabora,
    ''' reuses the rows loaded the first time, and the second filter is ignored.
    ''' </summary>
    Dim Tabelle As New Dictionary(Of String, TabellaDati)
    ''' <summary>
    ''' Templates in the order they were added; Elabora builds pages in this same order.
    ''' </summary>
    Dim ListaTemplate As New List(Of Newtonsoft.Json.Linq.JObject)
    ''' <summary>
    ''' Every picture control created by AggiungiElemento across all templates. CreaPagina gives
    ''' this same list to each report, so later reports also receive the pictures of earlier ones.
    ''' </summary>
    Dim CampiImmagini As New List(Of XRPictureBox)
    ''' <summary>
    ''' One data source declared by a template: its table name, the extra SQL condition, and the
    ''' rows loaded with that condition.
    ''' </summary>
    Public Structure TabellaDati
        Dim NomeTabella As String
        Dim FiltroSQL As String
        Dim Tabella As DataTable
    End Structure
    ''' <summary>
    ''' Numeric values of an element's "type" key. Any other value makes AggiungiElemento add
    ''' nothing.
    ''' </summary>
    Public Enum TipoElemento
        Nessuno = 0
        Testo = 1
        Immagine = 2
        CodiceBarre = 3
        Rettangolo = 4
    End Enum

    ''' <summary>
    ''' Twelve alignments, each one row (top, middle or bottom) combined with one horizontal
    ''' position. Allineamento maps them to the library's TextAlignment.
    ''' </summary>
    Public Enum TipoAllineamento
        Nessuno = 0
        AltoSinistro = 1
        AltoCentrale = 2
        AltoGiustificato = 3
        AltoDestro = 4
        MedioSinistro = 5
        MedioCentrale = 6
        MedioGiustificato = 7
        MedioDestro = 8
        BassoSinistro = 9
        BassoCentrale = 10
        BassoGiustificato = 11
        BassoDestro = 12
    End Enum

    ''' <summary>
    ''' Only queues the template. Nothing is parsed or validated until Elabora runs.
    ''' </summary>
    Public Sub AggiungiTemplate(Template As Newtonsoft.Json.Linq.JObject)
        ListaTemplate.Add(Template)
    End Sub

    ''' <summary>
    ''' Nessuno, or any value not listed, reaches the end without a Return, so the function gives
    ''' the default value of TextAlignment.
    ''' </summary>
    Public Function Allineamento(valore As TipoAllineamento) As DevExpress.XtraPrinting.TextAlignment
        Select Case valore
            Case TipoAllineamento.AltoSinistro
                Return DevExpress.XtraPrinting.TextAlignment.TopLeft
            Case TipoAllineamento.AltoCentrale
                Return DevExpress.XtraPrinting.TextAlignment.TopCenter
            Case TipoAllineamento.AltoGiustificato
                Return DevExpress.XtraPrinting.TextAlignment.TopJustify
            Case TipoAllineamento.AltoDestro
                Return DevExpress.XtraPrinting.TextAlignment.TopRight
            Case TipoAllineamento.MedioSinistro
                Return DevExpress.XtraPrinting.TextAlignment.MiddleLeft
            Case TipoAllineamento.MedioCentrale
                Return DevExpress.XtraPrinting.TextAlignment.MiddleCenter
            Case TipoAllineamento.MedioGiustificato
                Return DevExpress.XtraPrinting.TextAlignment.MiddleJustify
            Case TipoAllineamento.MedioDestro
                Return DevExpress.XtraPrinting.TextAlignment.MiddleRight
            Case TipoAllineamento.BassoSinistro
                Return DevExpress.XtraPrinting.TextAlignment.BottomLeft
            Case TipoAllineamento.BassoCentrale
                Return DevExpress.XtraPrinting.TextAlignment.BottomCenter
            Case TipoAllineamento.BassoGiustificato
                Return DevExpress.XtraPrinting.TextAlignment.BottomJustify
            Case TipoAllineamento.BassoDestro
                Return DevExpress.XtraPrinting.TextAlignment.BottomRight
        End Select
    End Function

    ''' <summary>
    ''' Rebuilds every queued template on each call. Nothing is shown if Elabora reports a failure
    ''' or if no page was produced, for example when no template was added.
    ''' </summary>
    Public Sub Anteprima()
        If Elabora() = False Then Return
        If IsNothing(PrimaPagina) Then Return
        Using PT = New DevExpress.XtraReports.UI.ReportPrintTool(PrimaPagina)
            PT.ShowPreviewDialog()
        End Using
    End Sub
    ''' <summary>
    ''' Returns the finished report, with its document already generated. Returns Nothing when any
    ''' step throws: the exception message is shown, and Pag, never assigned, keeps its default
    ''' value.
    ''' </summary>
    Private Function CreaPagina(Template As Newtonsoft.Json.Linq.JObject, ByRef errore As CPocketSell.CErrore) As SStampaBase
        Dim Pag As SStampaBase
        errore.Reset()
        Try
            Dim ReportPrincipale As New SStampaBase
            ' Template values are converted implicitly from JToken. A missing key or a value of
            ' the wrong type throws here and ends the whole page in the Catch.
            ReportPrincipale.Landscape = Template("landscape")
            ' Everything after this line is in tenths of a millimetre. Template margins and
            ' element coordinates are multiplied by 10, so they are read as millimetres. Page
            ' width and height are passed as they are.
            ReportPrincipale.ReportUnit = DevExpress.XtraReports.UI.ReportUnit.TenthsOfAMillimeter
            ReportPrincipale.PageSize = New Size(Template("pagewidth"), Template("pageheight"))
            ' Example: marginleft 15 gives a left margin of 150 tenths, which is 15 mm.
            ReportPrincipale.Margins = New System.Drawing.Printing.Margins(CInt(Template("marginleft")) * 10, CInt(Template("marginright")) * 10, CInt(Template("margintop")) * 10, CInt(Template("marginbottom")) * 10)

            ' These offsets are subtracted from element positions in AggiungiElemento, so template
            ' x and y can be measured from the page edge while the controls are placed relative to
            ' their band.
            Dim XRMargineSinistroEta10 As Integer = CInt(Template("marginleft")) * 10
            Dim XRMargineSuperioreEta10 As Integer = CInt(Template("margintop")) * 10


            ' columncount and columnwidth only take effect when columnmode, read below, selects
            ' the matching mode.
            ReportPrincipale.Detail.MultiColumn.ColumnCount = Template("columncount")
            ReportPrincipale.Detail.MultiColumn.ColumnWidth = CInt(Template("columnwidth"))
            Dim StringaSQL As String = ""

            ' Each table listed in the template is loaded at most once. It is skipped if its name
            ' is already in Tabelle, if DB.EsisteTabella returns anything other than True, or if
            ' the query returns Nothing.
            For Each Tabella As Newtonsoft.Json.Linq.JObject In Template("tables")
                Dim Tab As New TabellaDati
                Tab.NomeTabella = Tabella("tablename")
                Tab.FiltroSQL = Tabella("sql")
                If DB.EsisteTabella(Tab.NomeTabella, NT.Sistema) = True AndAlso Not Tabelle.ContainsKey(Tab.NomeTabella) Then
                    'verifica la lista 
                    StringaSQL = "SELECT * FROM " & Tab.NomeTabella & " WHERE eli=0"
                    ' The filter is wrapped in parentheses so that an OR inside it cannot bypass
                    ' eli=0. Example: tablename ARTICOLI with sql "cat=3 OR cat=4" gives SELECT *
                    ' FROM ARTICOLI WHERE eli=0 AND (cat=3 OR cat=4)  ORDER BY IND.
                    If Tab.FiltroSQL <> "" Then StringaSQL &= " AND (" & Tab.FiltroSQL & ") "
                    ' Rows are ordered by IND, and the 1-based indexrecord values in
                    ' AggiungiElemento count positions in this order.
                    StringaSQL &= " ORDER BY IND"
                    Tab.Tabella = NT.Sistema.Tabella(StringaSQL)
                    If Not IsNothing(Tab.Tabella) Then
                        Tabelle.Add(Tab.NomeTabella, Tab)
                    End If
                End If
            Next

            ' Zero selects layout value 0; any other number selects value 1.
            If CInt(Template("columnlayout")) = 0 Then
                ReportPrincipale.Detail.MultiColumn.Layout = CType(0, DevExpress.XtraPrinting.ColumnLayout)
            Else
                ReportPrincipale.Detail.MultiColumn.Layout = CType(1, DevExpress.XtraPrinting.ColumnLayout)
            End If

            ' A columnmode other than 0, 1 or 2 leaves the mode at its default.
            If CInt(Template("columnmode")) = 0 Then ReportPrincipale.Detail.MultiColumn.Mode = MultiColumnMode.None
            If CInt(Template("columnmode")) = 1 Then ReportPrincipale.Detail.MultiColumn.Mode = MultiColumnMode.UseColumnCount
            If CInt(Template("columnmode")) = 2 Then ReportPrincipale.Detail.MultiColumn.Mode = MultiColumnMode.UseColumnWidth
            ' If the template has no detail section, the detail band stays at zero height.
            ReportPrincipale.Detail.HeightF = 0
            ' The raw JSON is kept on the report, and CampiImmagini is handed over further down.
            ReportPrincipale.Template = Template
            Dim ReportInTesta As Boolean = False
            ' Each optional section follows the same pattern. It creates a band, sets its height
            ' as the template value divided by 2.54 (254 gives 100), and adds that section's
            ' elements.
            If Template.TryGetValue("reportheader", Nothing) Then
                Dim ReportHeader As Newtonsoft.Json.Linq.JObject = Template("reportheader")
                Dim Rep As New DevExpress.XtraReports.UI.ReportHeaderBand
                Rep.HeightF = CInt(ReportHeader("height")) / 2.54
                ReportPrincipale.Bands.Add(Rep)
                ' The report header always gets this fixed background and black borders on every
                ' side, whatever the template says.
                Rep.BackColor = System.Drawing.Color.MistyRose
                Rep.Borders = DevExpress.XtraPrinting.BorderSide.All
                Rep.BorderColor = System.Drawing.Color.Black
                Dim Elementi As Newtonsoft.Json.Linq.JArray = ReportHeader("elements")
                For Each Elemento As Newtonsoft.Json.Linq.JObject In Elementi
                    AggiungiElemento(Elemento, False, XRMargineSinistroEta10, XRMargineSuperioreEta10, Rep.Controls)
                Next
                ' Tells the page header that the report header has already used the top margin.
                ReportInTesta = True
            End If
            If Template.TryGetValue("pageheader", Nothing) Then
                Dim PageHeader As Newtonsoft.Json.Linq.JObject = Template("pageheader")
                Dim Rep As New DevExpress.XtraReports.UI.PageHeaderBand
                Rep.HeightF = CInt(PageHeader("height")) / 2.54
                ReportPrincipale.Bands.Add(Rep)
                Dim Elementi As Newtonsoft.Json.Linq.JArray = PageHeader("elements")
                Dim PosY As Integer = 0
                ' The page header subtracts the top margin from element y only when there is no
                ' report header. Otherwise elements are placed from the band's top (offset 0).
                ' Detail and footers always use offset 0.
                If ReportInTesta = False Then PosY = XRMargineSuperioreEta10
                For Each Elemento As Newtonsoft.Json.Linq.JObject In Elementi
                    AggiungiElemento(Elemento, False, XRMargineSinistroEta10, PosY, Rep.Controls)
                Next
            End If
            Dim StampaPer As String = ""
            If Template.TryGetValue("detail", Nothing) Then
                Dim Detail As Newtonsoft.Json.Linq.JObject = Template("detail")
                ReportPrincipale.Detail.HeightF = CInt(Detail("height")) / 2.54
                Dim Elementi As Newtonsoft.Json.Linq.JArray = Detail("elements")
                For Each Elemento As Newtonsoft.Json.Linq.JObject In Elementi
                    ' Detail elements are created with Dettaglio = True. Text, barcodes and
                    ' pictures without an indexrecord are then bound to the current data row
                    ' instead of taking a fixed value.
                    AggiungiElemento(Elemento, True, XRMargineSinistroEta10, 0, ReportPrincipale.Detail.Controls)
                Next
                ' Names the table whose rows the detail band repeats over.
                If Detail.TryGetValue("tablename", Nothing) Then StampaPer = Detail("tablename")
            End If
            If Template.TryGetValue("pagefooter", Nothing) Then
                Dim PageFooter As Newtonsoft.Json.Linq.JObject = Template("pagefooter")
                Dim Rep As New DevExpress.XtraReports.UI.PageFooterBand
                Rep.HeightF = CInt(PageFooter("height")) / 2.54
                ReportPrincipale.Bands.Add(Rep)
                Dim Elementi As Newtonsoft.Json.Linq.JArray = PageFooter("elements")
                For Each Elemento As Newtonsoft.Json.Linq.JObject In Elementi
                    AggiungiElemento(Elemento, False, XRMargineSinistroEta10, 0, Rep.Controls)
                Next
            End If
            If Template.TryGetValue("reportfooter", Nothing) Then
                Dim ReportFooter As Newtonsoft.Json.Linq.JObject = Template("reportfooter")
                Dim Rep As New DevExpress.XtraReports.UI.ReportFooterBand
                Rep.HeightF = CInt(ReportFooter("height")) / 2.54
                ReportPrincipale.Bands.Add(Rep)
                Dim Elementi As Newtonsoft.Json.Linq.JArray = ReportFooter("elements")
                For Each Elemento As Newtonsoft.Json.Linq.JObject In Elementi
                    AggiungiElemento(Elemento, False, XRMargineSinistroEta10, 0, Rep.Controls)
                Next
            End If
            ' The report is bound to data only when the detail has controls, names a table, and
            ' that table was loaded. Otherwise the detail prints once with no data source.
            If ReportPrincipale.Detail.Controls.Count > 0 And StampaPer <> "" And Tabelle.ContainsKey(StampaPer) Then
                ReportPrincipale.DataSource = Tabelle(StampaPer).Tabella
            End If
            ReportPrincipale.CampiImmagini = CampiImmagini
            ' Generates the pages now, so that Elabora can copy them from this report into the
            ' first one.
            ReportPrincipale.CreateDocument()
            Pag = ReportPrincipale
        Catch ex As Exception
            FM.VisualizzaErrore(ex.Message)
        End Try
        Return Pag

    End Function

    ''' <summary>
    ''' Bit flags from the template: 1 top, 2 bottom, 4 left, 8 right. Example: 5 gives Left plus
    ''' Top. Each side is added at most once, so the sum equals a bitwise Or. Zero gives no borders.
    ''' </summary>
    Public Function ImpostaBordo(Bordo As Integer) As DevExpress.XtraPrinting.BorderSide
        Dim NewBordo As DevExpress.XtraPrinting.BorderSide = 0
        If (4 And Bordo) <> 0 Then NewBordo = DevExpress.XtraPrinting.BorderSide.Left
        If (8 And Bordo) <> 0 Then NewBordo = NewBordo + DevExpress.XtraPrinting.BorderSide.Right
        If (1 And Bordo) <> 0 Then NewBordo = NewBordo + DevExpress.XtraPrinting.BorderSide.Top
        If (2 And Bordo) <> 0 Then NewBordo = NewBordo + DevExpress.XtraPrinting.BorderSide.Bottom
        Return NewBordo
    End Function

    ''' <summary>
    ''' ValoreCampo holds JSON text with a "gguidfile" key. The trimmed value is passed with the
    ''' table name to DB.RecuperaFile, and any bytes returned are decoded as an image.
    ''' </summary>
    Public Function RecuperaImmagineCampo(NomeTabella As String, NomeCampo As String, ValoreCampo As String) As System.Drawing.Image
        Dim Immagine As Image
        ' An empty field means no picture. No lookup is attempted.
        If ValoreCampo = "" Then Return Nothing
        Try
            Dim InfoImage As Dictionary(Of String, Object) = Newtonsoft.Json.JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(ValoreCampo)
            Dim Blob = DB.RecuperaFile(NT.Sistema, NomeTabella, Trim(InfoImage("gguidfile")))
            If Not IsNothing(Blob) Then Immagine = Image.FromStream(New MemoryStream(Blob))
        Catch ex As Exception
            ' Malformed JSON, a missing gguidfile key, or bytes that are not an image all end here
            ' and give Nothing.
            Immagine = Nothing
        End Try
        Return Immagine
    End Function

    ''' <summary>
    ''' Creates one control from an element, adds it to Controlli, and positions it. Coordinates and
    ''' sizes from the template are multiplied by 10, and the band offsets are subtracted from x and
    ''' y. Example: x 25 with a left margin of 100 gives LeftF 150.
    ''' </summary>
    Public Sub AggiungiElemento(Elemento As Newtonsoft.Json.Linq.JObject, Dettaglio As Boolean, MargineSinistro As Integer, MargineSuperiore As Integer, Controlli As XRControlCollection)
        ' The type is compared with TipoElemento. An unknown value returns before any control is
        ' created.
        Select Case CInt(Elemento("type"))
            Case TipoElemento.Testo
                Dim Label As New XRLabel
                Label.AutoWidth = False
                Controlli.Add(Label)
                Label.LeftF = (CSng(Elemento("x")) * 10) - MargineSinistro
                Label.TopF = (CSng(Elemento("y")) * 10) - MargineSuperiore
                Label.WidthF = (CInt(Elemento("width")) * 10)
                Label.HeightF = (CInt(Elemento("height")) * 10)
                Label.WordWrap = True
                Label.BackColor = NT.COLORE(Elemento("backcolor"))
                Label.ForeColor = NT.COLORE(Elemento("forecolor"))
                ' The template integer is cast straight to the library's TextAlignment, so it must
                ' hold that enum's numeric value, not a TipoAllineamento value.
                Label.TextAlignment = CInt(Elemento("alignment"))
                ' The template text is the label's content unless a field value replaces it below.
                ' An empty table, or a table that was not loaded, leaves this text as it is.
                Label.Text = Elemento("text").ToString

                ' CreaFont needs the keys bold, italic, underline, name and size.
                If Elemento.TryGetValue("font", Nothing) Then Label.Font = CreaFont(Elemento("font"))

                ' Borders, border width and border colour are applied only when borderwidth is
                ' above zero.
                If CInt(Elemento("borderwidth")) > 0 Then
                    Label.BorderWidth = CInt(Elemento("borderwidth"))
                    Label.Borders = ImpostaBordo(Elemento("borders"))
                    Label.BorderColor = NT.COLORE(Elemento("bordercolor"))
                End If
                ' indexrecord is 1-based, and -1 means it is absent. Without it, non-detail bands
                ' use row 1, and detail bands bind to the field.
                Dim NumeroRecord As Integer = -1
                If Elemento.TryGetValue("indexrecord", Nothing) Then NumeroRecord = Elemento("indexrecord")
                If Elemento.TryGetValue("fieldname", Nothing) Then
                    ' fieldname has the form "[Field]" followed by one separator and the table
                    ' name. Example: "[Nome].ARTICOLI": "]" is at 6, so the field is the 4
                    ' characters from position 2, "Nome", and the table starts at 8, "ARTICOLI".
                    Dim NomeCampo As String = Mid(Trim(Elemento("fieldname").ToString), 2, InStr(Elemento("fieldname").ToString, "]") - 2)
                    Dim NomeTabella As String = Mid(Trim(Elemento("fieldname").ToString), InStr(Elemento("fieldname").ToString, "]") + 2)

                    If Tabelle.ContainsKey(NomeTabella) = True Then
                        ' An explicit indexrecord always gives a fixed value, even in the detail
                        ' band.
                        If NumeroRecord > 0 Then
                            ' Row NumeroRecord-1 is used when the table has more rows than the
                            ' index; otherwise the last row is used. With 5 rows, indexrecord 2
                            ' reads row 1 and indexrecord 9 reads row 4. When the index equals the
                            ' count, the last row is the requested row anyway.
                            If Tabelle(NomeTabella).Tabella.Rows.Count > NumeroRecord Then
                                Label.Text = NT.CheckStringDBNull(Tabelle(NomeTabella).Tabella.Rows(NumeroRecord - 1)(NomeCampo))
                            ElseIf Tabelle(NomeTabella).Tabella.Rows.Count > 0 Then
                                Label.Text = NT.CheckStringDBNull(Tabelle(NomeTabella).Tabella.Rows(Tabelle(NomeTabella).Tabella.Rows.Count - 1)(NomeCampo))
                            End If
                            Return
                        Else
                            ' Header and footer bands cannot bind to a data row, so they take a
                            ' fixed row value.
                            If Dettaglio = False Then
                                If NumeroRecord <= 0 Then NumeroRecord = 1
                                If Tabelle(NomeTabella).Tabella.Rows.Count > NumeroRecord Then
                                    Label.Text = NT.CheckStringDBNull(Tabelle(NomeTabella).Tabella.Rows(NumeroRecord - 1)(NomeCampo))
                                ElseIf Tabelle(NomeTabella).Tabella.Rows.Count > 0 Then
                                    Label.Text = NT.CheckStringDBNull(Tabelle(NomeTabella).Tabella.Rows(Tabelle(NomeTabella).Tabella.Rows.Count - 1)(NomeCampo))

                                End If
                                Return
                            Else
                                ' Binds Text to the field with no explicit source. The detail band
                                ' then shows the value from the report's DataSource, one row per
                                ' detail.
                                Label.DataBindings.Add("Text", Nothing, NomeCampo)
                                Return
                            End If
                        End If
                    End If
                End If

            Case TipoElemento.Immagine
                Dim PictureBox As New XRPictureBox
                Controlli.Add(PictureBox)
                PictureBox.LeftF = (CSng(Elemento("x")) * 10) - MargineSinistro
                PictureBox.TopF = (CSng(Elemento("y")) * 10) - MargineSuperiore
                PictureBox.WidthF = (CInt(Elemento("width")) * 10)
                PictureBox.HeightF = (CInt(Elemento("height")) * 10)
                PictureBox.BackColor = NT.COLORE(Elemento("backcolor"))
                Dim NumeroRecord As Integer = -1
                If Elemento.TryGetValue("indexrecord", Nothing) Then NumeroRecord = Elemento("indexrecord")

                ' ZoomImage is the default. A sizeimage string that is not in the list keeps it.
                PictureBox.Sizing = DevExpress.XtraPrinting.ImageSizeMode.ZoomImage
                If Elemento.TryGetValue("sizeimage", Nothing) Then
                    Select Case Elemento("sizeimage").ToString()
                        Case "Normal"
                            PictureBox.Sizing = DevExpress.XtraPrinting.ImageSizeMode.Normal
                        Case "StretchImage"
                            PictureBox.Sizing = DevExpress.XtraPrinting.ImageSizeMode.StretchImage
                        Case "AutoSize"
                            PictureBox.Sizing = DevExpress.XtraPrinting.ImageSizeMode.AutoSize
                        Case "ZoomImage"
                            PictureBox.Sizing = DevExpress.XtraPrinting.ImageSizeMode.ZoomImage
                        Case "Squeeze"
                            PictureBox.Sizing = DevExpress.XtraPrinting.ImageSizeMode.Squeeze
                        Case "Tile"
                            PictureBox.Sizing = DevExpress.XtraPrinting.ImageSizeMode.Tile
                    End Select
                End If
                ' The Tag records where the picture should come from: {"field", name} for a detail
                ' field, or {"file", path} for a disk file. This class only sets the Tag; the
                ' pictures reach the report through CampiImmagini.
                PictureBox.Tag = Nothing
                If Elemento.TryGetValue("fieldnameim", Nothing) Then
                    Dim CampoImmagine As String = Mid(Trim(Elemento("fieldnameim").ToString), 2, InStr(Elemento("fieldnameim").ToString, "]") - 2)
                    Dim TabellaImmagine As String = Mid(Trim(Elemento("fieldnameim").ToString), InStr(Elemento("fieldnameim").ToString, "]") + 2)

                    If Tabelle.ContainsKey(TabellaImmagine) = True Then
                        ' Non-detail and indexed pictures are loaded immediately, with the same
                        ' row choice as labels. Only detail pictures without an index are deferred
                        ' through the Tag.
                        If NumeroRecord > 0 Then
                            If Tabelle(TabellaImmagine).Tabella.Rows.Count > NumeroRecord Then
                                PictureBox.Image = RecuperaImmagineCampo(TabellaImmagine, CampoImmagine, NT.CheckStringDBNull(Tabelle(TabellaImmagine).Tabella.Rows(NumeroRecord - 1)(CampoImmagine)))
                            Else
                                PictureBox.Image = RecuperaImmagineCampo(TabellaImmagine, CampoImmagine, NT.CheckStringDBNull(Tabelle(TabellaImmagine).Tabella.Rows(Tabelle(TabellaImmagine).Tabella.Rows.Count - 1)(CampoImmagine)))
                            End If
                        Else
                            If Dettaglio = False Then
                                If NumeroRecord <= 0 Then NumeroRecord = 1
                                If Tabelle(TabellaImmagine).Tabella.Rows.Count > NumeroRecord Then
                                    PictureBox.Image = RecuperaImmagineCampo(TabellaImmagine, CampoImmagine, NT.CheckStringDBNull(Tabelle(TabellaImmagine).Tabella.Rows(NumeroRecord - 1)(CampoImmagine)))
                                Else
                                    PictureBox.Image = RecuperaImmagineCampo(TabellaImmagine, CampoImmagine, NT.CheckStringDBNull(Tabelle(TabellaImmagine).Tabella.Rows(Tabelle(TabellaImmagine).Tabella.Rows.Count - 1)(CampoImmagine)))
                                End If
                            Else
                                PictureBox.Tag = New Object() {"field", CampoImmagine}
                            End If
                        End If
                    End If
                End If
                ' When a filename key exists, it overrides any field Tag set above. An empty name,
                ' or a path that File.Exists does not find, clears the Tag.
                If Elemento.TryGetValue("filename", Nothing) Then
                    If CStr(Elemento("filename")) <> "" Then
                        If File.Exists(Elemento("filename")) Then
                            PictureBox.Tag = New Object() {"file", CStr(Elemento("filename"))}

                        Else
                            PictureBox.Tag = Nothing
                        End If
                    Else
                        PictureBox.Tag = Nothing
                    End If
                End If
                If CInt(Elemento("borderwidth")) > 0 Then
                    PictureBox.BorderWidth = CInt(Elemento("borderwidth"))
                    PictureBox.Borders = ImpostaBordo(Elemento("borders"))
                    PictureBox.BorderColor = NT.COLORE(Elemento("bordercolor"))
                End If

                ' Every picture is collected here, whichever way its image is supplied.
                CampiImmagini.Add(PictureBox)

            Case TipoElemento.CodiceBarre
                Dim CodiceBarre As New XRBarCode
                Controlli.Add(CodiceBarre)
                CodiceBarre.LeftF = (CSng(Elemento("x")) * 10) - MargineSinistro
                CodiceBarre.TopF = (CSng(Elemento("y")) * 10) - MargineSuperiore
                CodiceBarre.WidthF = (CInt(Elemento("width")) * 10)
                CodiceBarre.HeightF = (CInt(Elemento("height")) * 10)
                CodiceBarre.BackColor = NT.COLORE(Elemento("backcolor"))
                ' As for labels, the alignment is the library's own numeric value.
                CodiceBarre.TextAlignment = CInt(Elemento("alignment"))
                ' module, showtext and dpi are optional, and each one overrides the control's
                ' default only when present.
                If Elemento.TryGetValue("module", Nothing) Then CodiceBarre.Module = CInt(Elemento("module"))
                If Elemento.TryGetValue("showtext", Nothing) Then CodiceBarre.ShowText = CBool(Elemento("showtext"))
                If Elemento.TryGetValue("dpi", Nothing) Then CodiceBarre.Dpi = CInt(Elemento("dpi"))

                Dim NumeroRecord As Integer = -1
                If Elemento.TryGetValue("indexrecord", Nothing) Then NumeroRecord = Elemento("indexrecord")

                If Elemento.TryGetValue("fieldname", Nothing) Then
                    Dim NomeCampo As String = Mid(Trim(Elemento("fieldname").ToString), 2, InStr(Elemento("fieldname").ToString, "]") - 2)
                    Dim NomeTabella As String = Mid(Trim(Elemento("fieldname").ToString), InStr(Elemento("fieldname").ToString, "]") + 2)

                    ' The row choice matches the label case. The cell value is assigned to Text as
                    ' it is, without the DBNull check used for labels.
                    If Tabelle.ContainsKey(NomeTabella) = True Then
                        If NumeroRecord > 0 Then
                            If Tabelle(NomeTabella).Tabella.Rows.Count > NumeroRecord Then
                                CodiceBarre.Text = Tabelle(NomeTabella).Tabella.Rows(NumeroRecord - 1)(NomeCampo)
                            Else
                                CodiceBarre.Text = Tabelle(NomeTabella).Tabella.Rows(Tabelle(NomeTabella).Tabella.Rows.Count - 1)(NomeCampo)
                            End If
                        Else
                            If Dettaglio = False Then
                                If NumeroRecord <= 0 Then NumeroRecord = 1
                                If Tabelle(NomeTabella).Tabella.Rows.Count > NumeroRecord Then
                                    CodiceBarre.Text = Tabelle(NomeTabella).Tabella.Rows(NumeroRecord - 1)(NomeCampo)
                                Else
                                    CodiceBarre.Text = Tabelle(NomeTabella).Tabella.Rows(Tabelle(NomeTabella).Tabella.Rows.Count - 1)(NomeCampo)
                                End If
                            Else
                                CodiceBarre.DataBindings.Add("Text", Nothing, NomeCampo)
                            End If
                        End If
                    End If
                End If


                If CInt(Elemento("borderwidth")) > 0 Then
                    CodiceBarre.BorderWidth = CInt(Elemento("borderwidth"))
                    CodiceBarre.Borders = ImpostaBordo(Elemento("borders"))
                    CodiceBarre.BorderColor = NT.COLORE(Elemento("bordercolor"))
                End If
                ' Without a codebar object, or with a type name not listed, the symbology stays at
                ' the control's default.
                If Elemento.TryGetValue("codebar", Nothing) Then
                    Dim Barcode As Newtonsoft.Json.Linq.JObject = Elemento("codebar")
                    ' The types that read settings expect a "param" array of objects, each holding
                    ' one or more settings. When a key repeats, the last object wins. Code11,
                    ' EAN13 and EAN8 ignore any param array.
                    Select Case Barcode("type").ToString()
                        Case "Codabar"
                            'Generate Codabar barcode
                            Dim Generator As New CodabarGenerator()
                            Dim Params As Newtonsoft.Json.Linq.JArray = Barcode("param")
                            For Each Par As Newtonsoft.Json.Linq.JObject In Params
                                If Par.TryGetValue("StartStopPair", Nothing) Then
                                    Select Case Par("StartStopPair").ToString
                                        Case "AT"
                                            Generator.StartStopPair = CodabarStartStopPair.AT
                                        Case "BN"
                                            Generator.StartStopPair = CodabarStartStopPair.BN
                                        Case "Cstar"
                                            Generator.StartStopPair = CodabarStartStopPair.Cstar
                                        Case "DE"
                                            Generator.StartStopPair = CodabarStartStopPair.DE
                                        Case "None"
                                            Generator.StartStopPair = CodabarStartStopPair.None
                                    End Select
                                End If
                                ' WideNarrowRatio is converted implicitly from the JSON value to
                                ' the generator's numeric property.
                                If Par.TryGetValue("WideNarrowRatio", Nothing) Then Generator.WideNarrowRatio = Par("WideNarrowRatio")
                            Next
                            CodiceBarre.Symbology = Generator
                        Case "Code11"
                            'Generate Code11 barcode
                            Dim Generator As New Code11Generator()
                            CodiceBarre.Symbology = Generator
                        Case "Code128"
                            'Generate Code128 barcode
                            Dim Generator As New Code128Generator()
                            Dim Params As Newtonsoft.Json.Linq.JArray = Barcode("param")
                            For Each Par As Newtonsoft.Json.Linq.JObject In Params
                                ' The character set name is matched exactly by
                                ' SelezionaCharactersetCodiceBarre, and unknown names fall back to
                                ' automatic.
                                If Par.TryGetValue("Characterset", Nothing) Then Generator.CharacterSet = SelezionaCharactersetCodiceBarre(Par("Characterset").ToString)
                            Next
                            CodiceBarre.Symbology = Generator
                        Case "Code39"
                            'Generate Code39 barcode
                            Dim Generator As New Code39Generator()
                            Dim Params As Newtonsoft.Json.Linq.JArray = Barcode("param")
                            For Each Par As Newtonsoft.Json.Linq.JObject In Params
                                If Par.TryGetValue("CalcCheckSum", Nothing) Then Generator.CalcCheckSum = Par("CalcCheckSum")
                                If Par.TryGetValue("WideNarrowRatio", Nothing) Then Generator.WideNarrowRatio = Par("WideNarrowRatio")
                            Next
                            CodiceBarre.Symbology = Generator
                        Case "Code39Extended"
                            'Generate Code39Extended barcode
                            Dim Generator As New Code39ExtendedGenerator()
                            Dim Params As Newtonsoft.Json.Linq.JArray = Barcode("param")
                            For Each Par As Newtonsoft.Json.Linq.JObject In Params
                                If Par.TryGetValue("CalcCheckSum", Nothing) Then Generator.CalcCheckSum = Par("CalcCheckSum")
                                If Par.TryGetValue("WideNarrowRatio", Nothing) Then Generator.WideNarrowRatio = Par("WideNarrowRatio")
                            Next
                            CodiceBarre.Symbology = Generator
                        Case "Code93"
                            'Generate Code93 barcode
                            Dim Generator As New Code93Generator()
                            Dim Params As Newtonsoft.Json.Linq.JArray = Barcode("param")
                            For Each Par As Newtonsoft.Json.Linq.JObject In Params
                                If Par.TryGetValue("CalcCheckSum", Nothing) Then Generator.CalcCheckSum = Par("CalcCheckSum")
                            Next
                            CodiceBarre.Symbology = Generator
                        Case "Code93Extended"
                            'Generate Code93Extended barcode
                            Dim Generator As New Code93ExtendedGenerator()
                            Dim Params As Newtonsoft.Json.Linq.JArray = Barcode("param")
                            For Each Par As Newtonsoft.Json.Linq.JObject In Params
                                If Par.TryGetValue("CalcCheckSum", Nothing) Then Generator.CalcCheckSum = Par("CalcCheckSum")
                            Next
                            CodiceBarre.Symbology = Generator
                        Case "EAN128"

                            'Generate EAN128 barcode
                            Dim Generator As New EAN128Generator()
                            Dim Params As Newtonsoft.Json.Linq.JArray = Barcode("param")
                            For Each Par As Newtonsoft.Json.Linq.JObject In Params
                                If Par.TryGetValue("Characterset", Nothing) Then Generator.CharacterSet = SelezionaCharactersetCodiceBarre(Par("Characterset").ToString)
                                ' FNC1Substitute is taken as a string; HumanReadableText is
                                ' converted implicitly to the generator's type.
                                If Par.TryGetValue("FNC1Substitute", Nothing) Then Generator.FNC1Substitute = Par("FNC1Substitute").ToString
                                If Par.TryGetValue("HumanReadableText", Nothing) Then Generator.HumanReadableText = Par("HumanReadableText")
                            Next

                            CodiceBarre.Symbology = Generator
                        Case "EAN13"
                            'Generate EAN13 barcode
                            Dim Generator As New EAN13Generator()
                            CodiceBarre.Symbology = Generator
                        Case "EAN8"
                            'Generate EAN8 barcode
                            Dim Generator As New EAN8Generator()
                            CodiceBarre.Symbology = Generator
                        Case "CodeMSI"
                            'Generate CodeMSI barcode
                            Dim Generator As New CodeMSIGenerator()
                            Dim Params As Newtonsoft.Json.Linq.JArray = Barcode("param")
                            For Each Par As Newtonsoft.Json.Linq.JObject In Params
                                If Par.TryGetValue("MSICheckSum", Nothing) Then
                                    Select Case Par("MSICheckSum").ToString
                                        Case "None"
                                            Generator.MSICheckSum = MSICheckSum.None
                                        Case "Modulo10"
                                            Generator.MSICheckSum = MSICheckSum.Modulo10
                                        Case "DoubleModulo10"
                                            Generator.MSICheckSum = MSICheckSum.DoubleModulo10
                                    End Select
                                End If
                            Next
                            CodiceBarre.Symbology = Generator
                        ' Compaction mode, error correction level and version are each matched
                        ' against exact strings. A value that is not listed leaves the generator's
                        ' default, and only versions up to 10 are recognised.
                        Case "QRCode"
                            Dim Generator As New QRCodeGenerator()
                            Dim Params As Newtonsoft.Json.Linq.JArray = Barcode("param")
                            For Each Par As Newtonsoft.Json.Linq.JObject In Params
                                If Par.TryGetValue("CompactionMode", Nothing) Then
                                    Select Case Par("CompactionMode").ToString
                                        Case "AlphaNumeric"
                                            Generator.CompactionMode = QRCodeCompactionMode.AlphaNumeric
                                        Case "Numeric"
                                            Generator.CompactionMode = QRCodeCompactionMode.Numeric
                                        Case "Byte"
                                            Generator.CompactionMode = QRCodeCompactionMode.Byte
                                    End Select
                                End If
                                If Par.TryGetValue("ErrorCorrectionLevel", Nothing) Then
                                    Select Case Par("ErrorCorrectionLevel").ToString
                                        Case "H"
                                            Generator.ErrorCorrectionLevel = QRCodeErrorCorrectionLevel.H
                                        Case "L"
                                            Generator.ErrorCorrectionLevel = QRCodeErrorCorrectionLevel.L
                                        Case "M"
                                            Generator.ErrorCorrectionLevel = QRCodeErrorCorrectionLevel.M
                                        Case "Q"
                                            Generator.ErrorCorrectionLevel = QRCodeErrorCorrectionLevel.Q
                                    End Select
                                End If
                                If Par.TryGetValue("Version", Nothing) Then
                                    Select Case Par("Version").ToString
                                        Case "AutoVersion"
                                            Generator.Version = QRCodeVersion.AutoVersion
                                        Case "Version1"
                                            Generator.Version = QRCodeVersion.Version1
                                        Case "Version2"
                                            Generator.Version = QRCodeVersion.Version2
                                        Case "Version3"
                                            Generator.Version = QRCodeVersion.Version3
                                        Case "Version4"
                                            Generator.Version = QRCodeVersion.Version4
                                        Case "Version5"
                                            Generator.Version = QRCodeVersion.Version5
                                        Case "Version6"
                                            Generator.Version = QRCodeVersion.Version6
                                        Case "Version7"
                                            Generator.Version = QRCodeVersion.Version7
                                        Case "Version8"
                                            Generator.Version = QRCodeVersion.Version8
                                        Case "Version9"
                                            Generator.Version = QRCodeVersion.Version9
                                        Case "Version10"
                                            Generator.Version = QRCodeVersion.Version10
                                    End Select
                                End If
                            Next
                            CodiceBarre.Symbology = Generator
                    End Select
                End If

            Case Else
                Return
        End Select
    End Sub
    ''' <summary>
    ''' The match is exact and case-sensitive, for example "ChartSetC" with a capital S. Anything
    ''' else, including an empty string, gives CharsetAuto.
    ''' </summary>
    Private Function SelezionaCharactersetCodiceBarre(Valore As String) As DevExpress.XtraPrinting.BarCode.Code128Charset
        Select Case Valore
            Case "ChartsetAuto"
                Return DevExpress.XtraPrinting.BarCode.Code128Charset.CharsetAuto
            Case "ChartsetA"
                Return DevExpress.XtraPrinting.BarCode.Code128Charset.CharsetA
            Case "ChartsetB"
                Return DevExpress.XtraPrinting.BarCode.Code128Charset.CharsetB
            Case "ChartSetC"
                Return DevExpress.XtraPrinting.BarCode.Code128Charset.CharsetC
        End Select
        Return DevExpress.XtraPrinting.BarCode.Code128Charset.CharsetAuto
    End Function
    ''' <summary>
    ''' The three flags produce one of eight styles. All false keeps Regular. Each of the other
    ''' seven combinations sets exactly one of the If blocks below.
    ''' </summary>
    Private Function CreaFont(DatiFont As Newtonsoft.Json.Linq.JObject) As System.Drawing.Font
        Dim Style As System.Drawing.FontStyle = System.Drawing.FontStyle.Regular
        If CBool(DatiFont("bold")) = True And CBool(DatiFont("italic")) = False And CBool(DatiFont("underline")) = False Then
            Style = System.Drawing.FontStyle.Bold
        End If
        If CBool(DatiFont("bold")) = False And CBool(DatiFont("italic")) = True And CBool(DatiFont("underline")) = False Then
            Style = System.Drawing.FontStyle.Italic
        End If
        If CBool(DatiFont("bold")) = False And CBool(DatiFont("italic")) = False And CBool(DatiFont("underline")) = True Then
            Style = System.Drawing.FontStyle.Underline
        End If
        If CBool(DatiFont("bold")) = False And CBool(DatiFont("italic")) = True And CBool(DatiFont("underline")) = True Then
            Style = System.Drawing.FontStyle.Italic Or System.Drawing.FontStyle.Underline
        End If
        If CBool(DatiFont("bold")) = True And CBool(DatiFont("italic")) = True And CBool(DatiFont("underline")) = False Then
            Style = System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic
        End If
        If CBool(DatiFont("bold")) = True And CBool(DatiFont("italic")) = False And CBool(DatiFont("underline")) = True Then
            Style = System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline
        End If
        If CBool(DatiFont("bold")) = True And CBool(DatiFont("italic")) = True And CBool(DatiFont("underline")) = True Then
            Style = System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic Or System.Drawing.FontStyle.Underline
        End If
        Dim Nome As String = DatiFont("name")
        ' Commas are changed to dots before Val, which reads only the dot form, so "10,5" becomes
        ' 10.5. Text that Val cannot read gives 0.
        Dim Dimensione As Single = Val(Replace(DatiFont("size"), ",", "."))
        Dim NewFont As System.Drawing.Font
        NewFont = New System.Drawing.Font(Nome, Dimensione, Style)
        Return NewFont
    End Function


    ''' <summary>
    ''' Returns True only when every queued template produced a report. On the first failure it
    ''' shows the error and returns False. Pages from templates already built stay in PrimaPagina,
    ''' and the tables already loaded stay in Tabelle.
    ''' </summary>
    Public Function Elabora()
        Try
            ' Cleared so that each run starts a new document, and a failed run leaves nothing
            ' stale for Anteprima.
            PrimaPagina = Nothing
            For Each Template As Newtonsoft.Json.Linq.JObject In ListaTemplate
                If IsNothing(PrimaPagina) Then
                    ' The first successful template becomes the base report. It supplies the page
                    ' settings shown in the preview.
                    PrimaPagina = CreaPagina(Template, Errore)
                    If IsNothing(PrimaPagina) Then
                        FM.VisualizzaErrore(Errore.MessaggioErrore)
                        Return False
                    End If
                Else
                    Dim NewPagina As SStampaBase = CreaPagina(Template, Errore)
                    If Not IsNothing(NewPagina) Then
                        ' Copies the generated pages of a later template into the first report.
                        ' The order of ListaTemplate becomes the page order of the preview.
                        PrimaPagina.Pages.AddRange(NewPagina.Pages.ToArray)
                    Else
                        FM.VisualizzaErrore(Errore.MessaggioErrore)
                        Return False

                    End If
                End If
            Next
        Catch ex As Exception
            FM.VisualizzaErrore(ex.Message)
            Return False
        End Try
        Return True
    End Function


End Class
