' Base A4 report, laid out in tenths of a millimetre, whose picture boxes listed in CampiImmagini
' are refilled each time the data row changes. A box's Tag is an array whose first element picks
' the source. "file" loads an image from the path in the second element and caches it by path.
' "field" parses the named column of the current row as JSON and asks DB.RecuperaEScaricaImmagine
' for the image. The cached bitmaps are disposed together with the report.
Imports DevExpress.XtraReports.UI
Imports Newtonsoft.Json

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Class SStampaBase
    Inherits DevExpress.XtraReports.UI.XtraReport

    'XtraReport overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' This only runs on explicit disposal. Clearing the dictionary after disposing keeps
        ' disposed bitmaps from being handed out again.
        If disposing Then
            For Each cached As Image In DizionarioImmagini.Values
                cached.Dispose()
            Next
            DizionarioImmagini.Clear()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the XtraReport designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the XtraReport designer
    'It can be modified using the XtraReport designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Detail = New DevExpress.XtraReports.UI.DetailBand()
        Me.TopMargin = New DevExpress.XtraReports.UI.TopMarginBand()
        Me.BottomMargin = New DevExpress.XtraReports.UI.BottomMarginBand()
        CType(Me, System.ComponentModel.ISupportInitialize).BeginInit()
        '
        'Detail
        '
        Me.Detail.Dpi = 254.0!
        Me.Detail.HeightF = 254.0!
        Me.Detail.Name = "Detail"
        Me.Detail.Padding = New DevExpress.XtraPrinting.PaddingInfo(0, 0, 0, 0, 254.0!)
        Me.Detail.TextAlignment = DevExpress.XtraPrinting.TextAlignment.TopLeft
        '
        'TopMargin
        '
        Me.TopMargin.Dpi = 254.0!
        Me.TopMargin.HeightF = 103.1875!
        Me.TopMargin.Name = "TopMargin"
        Me.TopMargin.Padding = New DevExpress.XtraPrinting.PaddingInfo(0, 0, 0, 0, 254.0!)
        Me.TopMargin.TextAlignment = DevExpress.XtraPrinting.TextAlignment.TopLeft
        '
        'BottomMargin
        '
        Me.BottomMargin.Dpi = 254.0!
        Me.BottomMargin.HeightF = 254.0!
        Me.BottomMargin.Name = "BottomMargin"
        Me.BottomMargin.Padding = New DevExpress.XtraPrinting.PaddingInfo(0, 0, 0, 0, 254.0!)
        Me.BottomMargin.TextAlignment = DevExpress.XtraPrinting.TextAlignment.TopLeft
        '
        'SStampaBase
        '
        Me.Bands.AddRange(New DevExpress.XtraReports.UI.Band() {Me.Detail, Me.TopMargin, Me.BottomMargin})
        Me.Dpi = 254.0!
        Me.Margins = New System.Drawing.Printing.Margins(254, 254, 103, 254)
        Me.PageHeight = 2970
        Me.PageWidth = 2100
        Me.PaperKind = System.Drawing.Printing.PaperKind.A4
        Me.ReportUnit = DevExpress.XtraReports.UI.ReportUnit.TenthsOfAMillimeter
        Me.Version = "15.2"
        CType(Me, System.ComponentModel.ISupportInitialize).EndInit()

    End Sub

    Friend WithEvents Detail As DevExpress.XtraReports.UI.DetailBand
    Friend WithEvents TopMargin As DevExpress.XtraReports.UI.TopMarginBand
    Friend WithEvents BottomMargin As DevExpress.XtraReports.UI.BottomMarginBand

    Public Template As Newtonsoft.Json.Linq.JObject
    Public CampiImmagini As New List(Of DevExpress.XtraReports.UI.XRPictureBox)
    Dim DizionarioImmagini As New Dictionary(Of String, Image)

    Private Sub SStampaBase_DataSourceRowChanged(ByVal sender As Object, ByVal e As DataSourceRowEventArgs) Handles Me.DataSourceRowChanged
        Dim t As DataTable = Me.DataSource
        ' DataSource must be a DataTable, because e.CurrentRow is used as an index into its Rows.
        Dim row As DataRow = t.Rows(e.CurrentRow)
        Try

            If CampiImmagini.Count > 0 Then
                For Each c As DevExpress.XtraReports.UI.XRPictureBox In CampiImmagini
                    If Not IsNothing(c.Tag) Then
                        ' An error on one box clears only that box, so the remaining boxes are
                        ' still filled.
                        Try
                        Dim tagList As Object() = c.Tag
                        If tagList(0) = "file" Then
                            Dim nomeFile As String = tagList(1)
                            ' The first row that needs a file opens it and later rows reuse the
                            ' same Bitmap, so a path shared by every row is read from disk once.
                            If DizionarioImmagini.ContainsKey(nomeFile) Then
                                c.Image = DizionarioImmagini(nomeFile)
                            Else
                                Dim img As Image = New Bitmap(nomeFile)
                                DizionarioImmagini.Add(nomeFile, img)
                                c.Image = img
                            End If

                        End If
                        If tagList(0) = "field" Then
                            Dim nomeCampo As String = tagList(1)

                            ' When the value passed through CheckStringDBNull is empty, the box is
                            ' cleared without asking for a download.
                            If MMain.NT.CheckStringDBNull(row.Item(nomeCampo)) <> "" Then
                                Dim json As Dictionary(Of String, Object) = Newtonsoft.Json.JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(CStr(row.Item(nomeCampo)))
                                Dim img As Image = MMain.DB.RecuperaEScaricaImmagine(MMain.NT.Sistema, t.TableName, nomeCampo, CStr(row.Item("gguid")), json, "")


                                ' When no image comes back, the box is cleared.
                                c.Image = img
                            Else
                                c.Image = Nothing
                            End If
                        End If
                        Catch exImg As Exception
                            c.Image = Nothing
                        End Try
                    End If
                Next
            End If
        Catch ex As Exception

        End Try
    End Sub
End Class
