Imports System.Threading
Imports DevExpress.Utils
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraGrid.Views.Layout
Imports DevExpress.XtraTreeList
Imports DevExpress.XtraTreeList.Nodes
Imports Microsoft.Web.WebView2.WinForms
Imports Newtonsoft.Json
Partial Class CAnagrafica
    Inherits System.Windows.Forms.UserControl
    Implements IPagina

    Dim StringaUtenti As String = ""
    Public UtentiAgenda As New List(Of String)
    Public BloccaUtentiAgenda As Boolean = False
    Public WithEvents CTabella1 As New CTabella
    Public ReadOnly Property Tabella As CTabella Implements IPagina.Tabella
        Get
            Return CTabella1
        End Get
    End Property
    Public Property VisualizzaTabella As Boolean = True Implements IPagina.VisualizzaTabella
    Dim NomeCampoAlbero As String = ""
    Private _VisualizzaAlbero As Boolean = False
    ''' <summary>
    ''' Setting this shows or hides the tree beside the table by giving column 1 of
    ''' TableLayoutPanel2 a width of 300 or 0. The constructor zeroes that column directly, so the
    ''' field and the layout agree only while both start hidden.
    ''' </summary>
    Public Property VisualizzaAlbero As Boolean
        Get
            Return Me._VisualizzaAlbero
        End Get
        Set(value As Boolean)
            Me._VisualizzaAlbero = value
            If Me._VisualizzaAlbero Then
                Me.TableLayoutPanel2.ColumnStyles(1).Width = 300
            Else
                Me.TableLayoutPanel2.ColumnStyles(1).Width = 0
            End If
        End Set
    End Property
    Public Property TipoModulo As CDati.TipoModulo = CDati.TipoModulo.Nessuno Implements IPagina.TipoModulo
    Public Property NumeroArchivio As Integer = 0 Implements IPagina.NumeroArchivio
    Public Property Cestino As Integer = 0 Implements IPagina.Cestino
    Public Property PaginaTAB As DevExpress.XtraTab.XtraTabPage = Nothing Implements IPagina.PaginaTAB
    Dim HotTrackRowValue As Integer = Integer.MinValue
    ''' <summary>
    ''' Summary boxes refreshed by CalcolaTotali; each box carries its own kind, value field, date
    ''' field and SQL filter.
    ''' </summary>
    Dim ListaBoxInfo As New List(Of CBoxInfo)
#Region "Mappa"
    Public ColoriMappa As New List(Of Dictionary(Of String, Object))
#End Region
#Region "Eventi"
    ''' <summary>
    ''' Walks every summary box and writes a sum into its editor: Totale boxes sum the whole data
    ''' table under the box's own filter, while Parziale boxes sum only the rows that also pass the
    ''' grid's active filter.
    ''' </summary>
    Public Sub CalcolaTotali()
        Try
            For Each Box As CBoxInfo In ListaBoxInfo
                If Box.Tipo = CBoxInfo.TipoBoxInfo.Totale Then
                    'prendiamo tutto, ignorando il filtro locale ma rispettando la ricerca
                    Dim dv = New DataView(Me.CTabella1.TabellaDati)
                    dv.Sort = Box.CampoData
                    Dim obj As Object = DBNull.Value
                    Try
                        ' DataTable.Compute aggregates CampoValore over the rows that match
                        ' FiltroSQL. A bad field name or filter throws, the empty Catch leaves obj
                        ' as DBNull, and the box then shows 0.
                        obj = dv.ToTable.Compute("SUM(" & Box.CampoValore & ")", Box.FiltroSQL)
                    Catch ex As Exception

                    End Try
                    ' No matching rows also gives DBNull, so an empty result reads as 0 instead of
                    ' blank.
                    If IsDBNull(obj) = True Then
                        Box.TextEdit1.EditValue = 0
                    Else
                        Box.TextEdit1.EditValue = obj
                    End If
                End If
                If Box.Tipo = CBoxInfo.TipoBoxInfo.Parziale Then
                    'prendiamo solo quanto e' attivo
                    Dim dv As New DataView(CTabella1.TabellaDati)
                    dv.Sort = Box.CampoData
                    ' The box filter is applied to the view first, and the grid filter is then
                    ' passed to Compute, so a row is counted only if it passes both.
                    dv.RowFilter = Box.FiltroSQL
                    Dim obj As Object = DBNull.Value
                    Dim Fallback As Boolean = False
                    ' Turns the grid's filter criteria into DataSet filter syntax so that Compute
                    ' can use it.
                    Dim Filtro As String = DevExpress.Data.Filtering.CriteriaToWhereClauseHelper.GetDataSetWhere(CTabella1.VistaGriglia.ActiveFilterCriteria)
                    Try
                        obj = dv.ToTable.Compute("SUM(" & Box.CampoValore & ")", Filtro)
                    Catch ex As Exception
                        ' A failure sends control to the row-by-row fallback
                        ' below.
                        obj = DBNull.Value
                        Fallback = True
                    End Try
                    ' Fallback: adds up CampoValore over the rows the grid currently shows. This
                    ' loop does not apply the box's FiltroSQL, and the result is not rounded. For
                    ' example, rows holding 1.5 and 2.25 give 3.75.
                    If Fallback = True Then
                        Dim Accumulo As Double = 0
                        For Riga As Integer = 0 To Me.CTabella1.VistaGriglia.RowCount - 1
                            Dim Dr As DataRow = Me.CTabella1.VistaGriglia.GetDataRow(Riga)
                            If Dr IsNot Nothing AndAlso Not IsDBNull(Dr(Box.CampoValore)) Then Accumulo += Dr(Box.CampoValore)
                        Next
                        Box.TextEdit1.EditValue = Accumulo
                    ElseIf IsDBNull(obj) = True Then
                        Box.TextEdit1.EditValue = 0
                    Else
                        ' Only the Compute result is rounded to two decimals, so 10.456 is shown
                        ' as 10.46.
                        Box.TextEdit1.EditValue = Math.Round(obj, 2)
                    End If
                End If
            Next
        Catch ex As Exception
            ' An error shown here also stops the loop, so the boxes after the failing one keep
            ' their old values.
            FM.VisualizzaErrore(ex.Message)
        End Try
    End Sub
#End Region
#Region "Agenda"
    Dim Orari As List(Of Object()) = New List(Of Object())
    Public GGUIDAlbero As String = ""
#End Region
    Dim originalCardMinSize As Size = Size.Empty

    Public Sub New()
        InitializeComponent()
        Timer1.Enabled = False
        ' The embedded table is read-only, allows selecting many rows, hides its own buttons and
        ' fills Panel1 of the split. Panel2 starts collapsed.
        CTabella1.EvidenziaSelezione = False
        CTabella1.VisualizzaBottoni = False
        CTabella1.SelezioneMultipla = True
        CTabella1.Editabile = False
        CTabella1.TabellaSezione = True
        SplitContainer1.Panel1.Controls.Add(CTabella1)
        SplitContainer1.Panel2Collapsed = True
        CTabella1.Dock = DockStyle.Fill
        ' Tab headers are hidden, so the visible page changes only when code sets SelectedTabPage.
        ' The page starts on the table.
        XtraTabControl1.ShowTabHeader = DefaultBoolean.False
        XtraTabControl1.SelectedTabPage = XtraTabPage1
        VisualizzaTabella = True
        ' Starts with the tree column, column 5 of TableLayoutPanel10 and row 2 of
        ' TableLayoutPanel1 all sized to zero.
        TableLayoutPanel2.ColumnStyles(1).Width = 0
        TableLayoutPanel10.ColumnStyles(5).Width = 0
        TableLayoutPanel1.RowStyles(2).Height = 0
        ' Labels come from the NT.TR translation lookup. The table and agenda pages copy their
        ' button's text, so each button and its page always show the same word.
        SimpleButton4.Text = NT.TR("AGENDA")
        XtraTabPage2.Text = SimpleButton4.Text
        XtraTabPage3.Text = NT.TR("MAP")
        SimpleButton3.Text = NT.TR("TABLE")
        XtraTabPage1.Text = SimpleButton3.Text
        SimpleButton2.Text = NT.TR("NEW")
        SimpleButton1.Text = NT.TR("ACTIONS")
        SimpleButton5.Text = NT.TR("ARCHIVES")
        XtraTabPage4.Text = NT.TR("GALLERY")
        ' The same background colour is applied to every container and tab page, so no panel
        ' stands out against the others.
        Me.BackColor = NT.ColoreSfondo
        Panel1.BackColor = NT.ColoreSfondo
        TableLayoutPanel1.BackColor = NT.ColoreSfondo
        TableLayoutPanel2.BackColor = NT.ColoreSfondo
        TableLayoutPanel3.BackColor = NT.ColoreSfondo
        TableLayoutPanel4.BackColor = NT.ColoreSfondo
        TableLayoutPanel5.BackColor = NT.ColoreSfondo
        TableLayoutPanel6.BackColor = NT.ColoreSfondo
        TableLayoutPanel7.BackColor = NT.ColoreSfondo
        TableLayoutPanel8.BackColor = NT.ColoreSfondo
        TableLayoutPanel9.BackColor = NT.ColoreSfondo
        CTabella1.Sfondo = NT.ColoreSfondo
        XtraTabPage1.BackColor = NT.ColoreSfondo
        XtraTabPage2.BackColor = NT.ColoreSfondo
        XtraTabPage3.BackColor = NT.ColoreSfondo
        XtraTabPage4.BackColor = NT.ColoreSfondo
        XtraTabPage5.BackColor = NT.ColoreSfondo
        ' The tree's captions and rows get an explicit font, set here in code rather than in the
        ' designer.
        Albero.Appearance.Caption.Font = New Font("Calibri", 10)
        Albero.Appearance.Row.Font = New Font("Calibri", 10)
    End Sub

End Class
