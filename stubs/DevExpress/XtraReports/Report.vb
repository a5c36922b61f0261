' Stand-in for DevExpress (can't be had here): XtraReports, only what Zenrerex calls. A report keeps its
' bands and controls as objects; CreateDocument lays them out on pages (one detail band per data row,
' in columns if asked) and ReportPrintTool shows them in a print preview.
Imports System.ComponentModel
Imports System.Drawing.Printing
Imports DevExpress.XtraPrinting

Namespace DevExpress.XtraReports.UserDesigner
    <Flags> Public Enum DesignDockPanelType
        None = 0
        PropertyGrid = 1
        ReportExplorer = 2
    End Enum
End Namespace

Namespace DevExpress.XtraReports.UI

    Public Enum ReportUnit
        HundredthsOfAnInch = 0
        TenthsOfAMillimeter = 1
        Pixels = 2
    End Enum

    Public Enum MultiColumnMode
        None = 0
        UseColumnCount = 1
        UseColumnWidth = 2
    End Enum

    Public Class DataSourceRowEventArgs
        Inherits EventArgs
        Public ReadOnly Property CurrentRow As Integer
        Public ReadOnly Property RowCount As Integer
        Public Sub New(riga As Integer, righe As Integer)
            CurrentRow = riga : RowCount = righe
        End Sub
    End Class

    ''' <summary>Bindings of a control to a column of the report's data rows.</summary>
    Public Class XRBindingCollection
        Friend ReadOnly Campi As New Dictionary(Of String, String)
        Public Sub Add(proprieta As String, sorgente As Object, campo As String)
            Campi(proprieta) = campo
        End Sub
    End Class

    Public Class XRControl
        Inherits Component
        Public Property Name As String = ""
        Public Property Text As String = ""
        Public Property Tag As Object
        Public Property LeftF As Single
        Public Property TopF As Single
        Public Property WidthF As Single = 100
        Public Property HeightF As Single = 25
        Public Property Dpi As Single = 100
        Public Property BackColor As Color = Color.Transparent
        Public Property ForeColor As Color = Color.Black
        Public Property BorderColor As Color = Color.Black
        Public Property BorderWidth As Single = 1
        Public Property Borders As BorderSide
        Public Property Font As Font = New Font("Arial", 9.75F)
        Public Property TextAlignment As TextAlignment = TextAlignment.TopLeft
        Public Property Padding As PaddingInfo
        Public Property WordWrap As Boolean = True
        Public ReadOnly Property DataBindings As New XRBindingCollection

        ''' <summary>Gives the drawing of this control with the current values (text bound to riga).</summary>
        Friend Overridable Function Istantanea(riga As DataRow) As Action(Of Graphics, RectangleF)
            Dim testo As String = TestoDi(riga)
            Return Sub(g, r)
                       Sfondo(g, r)
                       Using b As New SolidBrush(ForeColor), sf As New StringFormat
                           Dim a As Integer = CInt(TextAlignment) - 1
                           If a < 0 Then a = 0
                           sf.Alignment = {StringAlignment.Near, StringAlignment.Center, StringAlignment.Near, StringAlignment.Far}(a Mod 4)
                           sf.LineAlignment = {StringAlignment.Near, StringAlignment.Center, StringAlignment.Far}(Math.Min(a \ 4, 2))
                           If Not WordWrap Then sf.FormatFlags = StringFormatFlags.NoWrap
                           g.DrawString(testo, Font, b, r, sf)
                       End Using
                       Bordo(g, r)
                   End Sub
        End Function

        Friend Function TestoDi(riga As DataRow) As String
            Dim campo As String = Nothing
            If riga IsNot Nothing AndAlso DataBindings.Campi.TryGetValue("Text", campo) AndAlso riga.Table.Columns.Contains(campo) Then Return Convert.ToString(riga(campo))
            Return Text
        End Function
        Protected Sub Sfondo(g As Graphics, r As RectangleF)
            If BackColor.A > 0 Then
                Using b As New SolidBrush(BackColor) : g.FillRectangle(b, r) : End Using
            End If
        End Sub
        Protected Sub Bordo(g As Graphics, r As RectangleF)
            If Borders = BorderSide.None Then Return
            Using p As New Pen(BorderColor, Math.Max(1, BorderWidth))
                If (Borders And BorderSide.Left) <> 0 Then g.DrawLine(p, r.Left, r.Top, r.Left, r.Bottom)
                If (Borders And BorderSide.Top) <> 0 Then g.DrawLine(p, r.Left, r.Top, r.Right, r.Top)
                If (Borders And BorderSide.Right) <> 0 Then g.DrawLine(p, r.Right, r.Top, r.Right, r.Bottom)
                If (Borders And BorderSide.Bottom) <> 0 Then g.DrawLine(p, r.Left, r.Bottom, r.Right, r.Bottom)
            End Using
        End Sub
    End Class

    Public Class XRLabel
        Inherits XRControl
        Public Property AutoWidth As Boolean
    End Class

    Public Class XRPictureBox
        Inherits XRControl
        Public Property Image As Image
        Public Property Sizing As ImageSizeMode = ImageSizeMode.Normal
        Friend Overrides Function Istantanea(riga As DataRow) As Action(Of Graphics, RectangleF)
            Dim img As Image = Image
            Return Sub(g, r)
                       Sfondo(g, r)
                       If img IsNot Nothing Then
                           Select Case Sizing
                               Case ImageSizeMode.StretchImage
                                   g.DrawImage(img, r)
                               Case ImageSizeMode.ZoomImage, ImageSizeMode.Squeeze
                                   Dim k As Single = Math.Min(r.Width / img.Width, r.Height / img.Height)
                                   If Sizing = ImageSizeMode.Squeeze Then k = Math.Min(k, g.DpiX / Math.Max(1, img.HorizontalResolution))
                                   g.DrawImage(img, r.X + (r.Width - img.Width * k) / 2, r.Y + (r.Height - img.Height * k) / 2, img.Width * k, img.Height * k)
                               Case Else
                                   Dim st = g.Save()
                                   g.SetClip(r)
                                   g.DrawImage(img, r.X, r.Y)
                                   g.Restore(st)
                           End Select
                       End If
                       Bordo(g, r)
                   End Sub
        End Function
    End Class

    Public Class XRBarCode
        Inherits XRControl
        Public Property Symbology As DevExpress.XtraPrinting.BarCode.BarCodeGeneratorBase = New DevExpress.XtraPrinting.BarCode.Code128Generator
        Public Property [Module] As Single = 2
        Public Property ShowText As Boolean = True
        Friend Overrides Function Istantanea(riga As DataRow) As Action(Of Graphics, RectangleF)
            Dim testo As String = TestoDi(riga)
            Return Sub(g, r)
                       Sfondo(g, r)
                       If Symbology IsNot Nothing Then Symbology.Disegna(g, r, testo, ShowText, Font, ForeColor)
                       Bordo(g, r)
                   End Sub
        End Function
    End Class

    Public Class XRControlCollection
        Inherits List(Of XRControl)
    End Class

    Public Class Band
        Inherits XRControl
        Public ReadOnly Property Controls As New XRControlCollection
    End Class
    Public Class TopMarginBand
        Inherits Band
    End Class
    Public Class BottomMarginBand
        Inherits Band
    End Class
    Public Class ReportHeaderBand
        Inherits Band
    End Class
    Public Class ReportFooterBand
        Inherits Band
    End Class
    Public Class PageHeaderBand
        Inherits Band
    End Class
    Public Class PageFooterBand
        Inherits Band
    End Class

    Public Class MultiColumn
        Public Property ColumnCount As Integer = 1
        Public Property ColumnWidth As Single
        Public Property Layout As ColumnLayout = ColumnLayout.DownThenAcross
        Public Property Mode As MultiColumnMode = MultiColumnMode.None
    End Class

    Public Class DetailBand
        Inherits Band
        Public ReadOnly Property MultiColumn As New MultiColumn
    End Class

    Public Class BandCollection
        Inherits List(Of Band)
    End Class

    Public Class XtraReport
        Inherits Component
        Implements ISupportInitialize

        Public ReadOnly Property Bands As New BandCollection
        Public ReadOnly Property Pages As New List(Of Page)
        Public Property DataSource As Object
        Public Property Dpi As Single = 100
        Public Property Landscape As Boolean
        Public Property Margins As New Margins(100, 100, 100, 100)
        Public Property PageWidth As Integer = 850
        Public Property PageHeight As Integer = 1100
        Public Property PaperKind As PaperKind = PaperKind.Letter
        Public Property Version As String = ""
        Public Property ReportUnit As ReportUnit = ReportUnit.HundredthsOfAnInch
        Public Property PageSize As Size
            Get
                Return New Size(PageWidth, PageHeight)
            End Get
            Set(value As Size)
                PageWidth = value.Width : PageHeight = value.Height
            End Set
        End Property

        Public Event DataSourceRowChanged(sender As Object, e As DataSourceRowEventArgs)

        ''' <summary>Report layout files (.repx) are the vendor's format and can't be read here.</summary>
        Public Shared Function FromFile(percorso As String, caricaStato As Boolean) As XtraReport
            Throw New NotSupportedException("Report layout files can't be read: " & percorso)
        End Function

        Private Function Banda(Of T As Band)() As T
            Return Bands.OfType(Of T)().FirstOrDefault()
        End Function

        ''' <summary>Lays the bands out on pages; each detail row raises DataSourceRowChanged first.</summary>
        Public Sub CreateDocument()
            Pages.Clear()
            Dim unita As Single = If(Dpi > 0, Dpi, If(ReportUnit = ReportUnit.TenthsOfAMillimeter, 254.0F, 100.0F))
            Dim k As Single = 100.0F / unita
            Dim pw As Single = PageWidth, ph As Single = PageHeight
            If Landscape AndAlso pw < ph Then pw = PageHeight : ph = PageWidth
            Dim area As New RectangleF(Margins.Left, Margins.Top, pw - Margins.Left - Margins.Right, ph - Margins.Top - Margins.Bottom)
            Dim testaPag = Banda(Of PageHeaderBand)(), piedePag = Banda(Of PageFooterBand)(), dettaglio = Banda(Of DetailBand)()
            Dim testaRep = Banda(Of ReportHeaderBand)(), piedeRep = Banda(Of ReportFooterBand)()
            Dim altoPiede As Single = If(piedePag Is Nothing, 0, piedePag.HeightF)
            Dim disegni As List(Of Action(Of Graphics)) = Nothing
            Dim y As Single
            Dim aggiungi = Sub(b As Band, x As Single, yb As Single, larghezza As Single, riga As DataRow)
                               If b Is Nothing Then Return
                               Dim rb As New RectangleF(x, yb, larghezza, b.HeightF)
                               Dim fb = b.Istantanea(Nothing)
                               disegni.Add(Sub(g) fb(g, Scala(rb, k)))
                               For Each c In b.Controls
                                   Dim f = c.Istantanea(riga), rc As New RectangleF(x + c.LeftF, yb + c.TopF, c.WidthF, c.HeightF)
                                   disegni.Add(Sub(g) f(g, Scala(rc, k)))
                               Next
                           End Sub
            Dim nuovaPagina = Sub()
                                  disegni = New List(Of Action(Of Graphics))
                                  Dim lista = disegni
                                  Pages.Add(New Page With {.Larghezza = CInt(pw * k), .Altezza = CInt(ph * k), .Disegno = Sub(g) lista.ForEach(Sub(d) d(g))})
                                  y = area.Top
                                  If Pages.Count = 1 AndAlso testaRep IsNot Nothing Then aggiungi(testaRep, area.Left, y, area.Width, Nothing) : y += testaRep.HeightF
                                  If testaPag IsNot Nothing Then aggiungi(testaPag, area.Left, y, area.Width, Nothing) : y += testaPag.HeightF
                                  aggiungi(Banda(Of TopMarginBand)(), area.Left, 0, area.Width, Nothing)
                                  aggiungi(Banda(Of BottomMarginBand)(), area.Left, area.Bottom, area.Width, Nothing)
                                  aggiungi(piedePag, area.Left, area.Bottom - altoPiede, area.Width, Nothing)
                              End Sub
            nuovaPagina()
            If dettaglio IsNot Nothing Then
                Dim tabella = TryCast(DataSource, DataTable)
                If tabella Is Nothing AndAlso TypeOf DataSource Is DataView Then tabella = CType(DataSource, DataView).ToTable()
                Dim righe As Integer = If(tabella Is Nothing, 1, tabella.Rows.Count)
                Dim mc = dettaglio.MultiColumn, nCol As Integer = 1, largCol As Single = area.Width
                If mc.Mode = MultiColumnMode.UseColumnCount AndAlso mc.ColumnCount > 1 Then nCol = mc.ColumnCount : largCol = area.Width / nCol
                If mc.Mode = MultiColumnMode.UseColumnWidth AndAlso mc.ColumnWidth > 0 Then largCol = mc.ColumnWidth : nCol = Math.Max(1, CInt(Math.Floor(area.Width / largCol)))
                Dim alto As Single = Math.Max(dettaglio.HeightF, 1), col As Integer = 0, yInizio As Single = y
                For i = 0 To righe - 1
                    If i > 0 Then
                        If mc.Layout = ColumnLayout.AcrossThenDown AndAlso nCol > 1 Then
                            col += 1
                            If col >= nCol Then col = 0 : y += alto
                        Else
                            y += alto
                            If y + alto > area.Bottom - altoPiede AndAlso col + 1 < nCol Then col += 1 : y = yInizio
                        End If
                        If y + alto > area.Bottom - altoPiede Then nuovaPagina() : col = 0 : yInizio = y
                    End If
                    RaiseEvent DataSourceRowChanged(Me, New DataSourceRowEventArgs(i, righe))
                    aggiungi(dettaglio, area.Left + col * largCol, y, largCol, If(tabella Is Nothing, Nothing, tabella.Rows(i)))
                Next
                y += alto
            End If
            If piedeRep IsNot Nothing Then
                If y + piedeRep.HeightF > area.Bottom - altoPiede Then nuovaPagina()
                aggiungi(piedeRep, area.Left, y, area.Width, Nothing)
            End If
        End Sub

        Private Shared Function Scala(r As RectangleF, k As Single) As RectangleF
            Return New RectangleF(r.X * k, r.Y * k, r.Width * k, r.Height * k)
        End Function

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    ''' <summary>Shows a report's pages in a print preview.</summary>
    Public Class ReportPrintTool
        Implements IDisposable
        Private ReadOnly Report As XtraReport
        Public Sub New(report As XtraReport)
            Me.Report = report
        End Sub
        Public Sub ShowPreviewDialog()
            If Report Is Nothing Then Return
            If Report.Pages.Count = 0 Then Report.CreateDocument()
            MostraPagine(Report.Pages, "Report")
        End Sub
        Public Sub ShowPreview()
            ShowPreviewDialog()
        End Sub
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    ''' <summary>The visual report designer can't be had here: a dialog shows the report as the preview draws it.</summary>
    Public Class ReportDesignTool
        Private ReadOnly Report As XtraReport
        Public Sub New(report As XtraReport)
            Me.Report = report
        End Sub
        Public Sub ShowDesignerDialog(Optional lookAndFeel As Object = Nothing, Optional pannelli As DevExpress.XtraReports.UserDesigner.DesignDockPanelType = 0)
            Dim anteprima As New ReportPrintTool(Report)
            anteprima.ShowPreviewDialog()
        End Sub
    End Class

End Namespace
