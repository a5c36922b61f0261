' A user-control page that hosts a CTabella grid beside a tree column, and fills info boxes with
' sums of the grid's data. The constructor docks the grid, hides the tree column and other layout
' slots, translates the labels and paints the background. Its properties mostly store values for
' other code to read, except VisualizzaAlbero, which resizes the layout. CalcolaTotali reads the
' data table and grid view through Tabella and writes each result into the box's own editor.
Partial Class CAnagrafica
    Inherits System.Windows.Forms.UserControl

    Implements IPagina

    ''' <summary>
    ''' CalcolaTotali reads the data table and the grid view through this property, so it always
    ''' refers to CTabella1.
    ''' </summary>
    Public ReadOnly Property Tabella() As CTabella
        Get
            Return CTabella1
        End Get
    End Property

    Private _VisualizzaTabella As Boolean = True
    ''' <summary>
    ''' The setter only stores the flag and does not change the layout itself.
    ''' </summary>
    Public Property VisualizzaTabella() As Boolean
        Get
            Return _VisualizzaTabella
        End Get
        Set(ByVal value As Boolean)
            _VisualizzaTabella = value
        End Set
    End Property

    Public Property NodoAttuale As DevExpress.XtraTreeList.Nodes.TreeListNode = Nothing

    ''' <summary>
    ''' Showing the tree sets column 1 of TableLayoutPanel2 to 300 wide, and hiding it sets the
    ''' column to 0. The constructor sets that width directly without going through this setter.
    ''' </summary>
    Public Property VisualizzaAlbero As Boolean
        Get
            Return _VisualizzaAlbero
        End Get
        Set(ByVal value As Boolean)
            _VisualizzaAlbero = value
            If _VisualizzaAlbero Then
                TableLayoutPanel2.ColumnStyles.Item(1).Width = 300
            Else
                TableLayoutPanel2.ColumnStyles.Item(1).Width = 0
            End If
        End Set
    End Property


    Private _TipoModulo As CDati.TipoModulo = CDati.TipoModulo.Nessuno
    Public Property TipoModulo() As CDati.TipoModulo
        Get
            Return _TipoModulo
        End Get
        Set(ByVal value As CDati.TipoModulo)
            _TipoModulo = value
        End Set
    End Property

    Private _NumeroArchivio As Integer = 0
    Public Property NumeroArchivio() As Integer
        Get
            Return _NumeroArchivio
        End Get
        Set(ByVal value As Integer)
            _NumeroArchivio = value
        End Set
    End Property

    Private _Cestino As Integer = 0
    Public Property Cestino() As Integer
        Get
            Return _Cestino
        End Get
        Set(ByVal value As Integer)
            _Cestino = value
        End Set
    End Property

    Public Property PaginaTAB() As DevExpress.XtraTab.XtraTabPage
        Get
            Return _PaginaTAB
        End Get
        Set(ByVal value As DevExpress.XtraTab.XtraTabPage)
            _PaginaTAB = value
        End Set
    End Property


    Dim Orari As New List(Of Object())


    ''' <summary>
    ''' Each info box is handled by its Tipo. Totale sums every row of the data table that matches
    ''' the box's FiltroSQL. Parziale applies FiltroSQL and the grid's current filter together. Any
    ''' exception outside the inner Try blocks stops the remaining boxes, and the message goes to
    ''' FM.VisualizzaErrore.
    ''' </summary>
    Public Sub CalcolaTotali()
        Try
            For Each R In ListaBoxInfo
                If R.Tipo = CBoxInfo.TipoBoxInfo.Totale Then
                    Dim DV As New DataView(Tabella.TabellaDati)
                    ' Sorting only orders the copied rows, so it does not change a SUM.
                    DV.Sort = R.CampoData

                    Dim Valore As Object = DBNull.Value
                    Try
                        ' A failed Compute leaves Valore as DBNull, which is shown as 0, the same
                        ' as when no row matches. For example, matching values 10 and 20.5 show
                        ' 30.5.
                        Valore = DV.ToTable.Compute("SUM(" & R.CampoValore & ")", R.FiltroSQL)
                    Catch EX As Exception
                    End Try
                    If IsDBNull(Valore) Then
                        R.TextEdit1.EditValue = 0
                    Else
                        R.TextEdit1.EditValue = Valore
                    End If
                End If

                If R.Tipo = CBoxInfo.TipoBoxInfo.Parziale Then
                    Dim DV As New DataView(Tabella.TabellaDati)
                    DV.Sort = R.CampoData
                    ' The box's filter narrows the view first, and Compute below applies the grid
                    ' filter to the copy, so only rows passing both are summed.
                    DV.RowFilter = R.FiltroSQL

                    Dim Valore As Object = DBNull.Value

                    ' The grid's active criteria are converted to DataSet filter syntax so they
                    ' can be passed to Compute.
                    Dim SpecBase As String = DevExpress.Data.Filtering.CriteriaToWhereClauseHelper.GetDataSetWhere(Tabella.VistaGriglia.ActiveFilterCriteria)

                    ' Compute fails when the grid filter can't be expressed as a DataSet
                    ' expression, and gives DBNull when no row matches, which counts as 0; only
                    ' the failure falls through to the row loop below.
                    Try
                        Valore = DV.ToTable.Compute("SUM(" & R.CampoValore & ")", SpecBase)
                        If IsDBNull(Valore) Then Valore = 0
                    Catch EX As Exception
                        Valore = DBNull.Value
                    End Try
                    If IsDBNull(Valore) Then
                        ' This sums the rows the grid shows right now. An empty grid gives 0.
                        ' Double keeps about 15 significant digits.
                        Dim Somma As Double = 0
                        For I As Integer = 0 To Tabella.VistaGriglia.RowCount - 1
                            Somma += Tabella.VistaGriglia.GetDataRow(I).Item(R.CampoValore)
                        Next
                        ' This fallback total is not rounded, unlike the Compute path.
                        R.TextEdit1.EditValue = Somma
                    Else
                        ' The Compute result is rounded to two decimals, so 30.4567 shows 30.46.
                        R.TextEdit1.EditValue = Math.Round(Valore, 2)
                    End If
                End If
            Next
        Catch ex As Exception
            FM.VisualizzaErrore(ex.Message)
        End Try
    End Sub

    Public Sub New()
        InitializeComponent()

        ' The timer starts disabled.
        Timer1.Enabled = False

        ' These settings make the grid read-only and allow multi-row selection with its own
        ' buttons hidden.
        CTabella1.EvidenziaSelezione = False
        CTabella1.VisualizzaBottoni = False
        CTabella1.SelezioneMultipla = True
        CTabella1.Editabile = False
        CTabella1.TabellaSezione = True
        ' The grid goes into the first split panel, and collapsing the second panel lets it fill
        ' the split.
        SplitContainer1.Panel1.Controls.Add(CTabella1)
        SplitContainer1.Panel2Collapsed = True
        CTabella1.Dock = DockStyle.Fill

        ' Tab headers are hidden and the table page is selected first.
        XtraTabControl1.ShowTabHeader = DevExpress.Utils.DefaultBoolean.False
        XtraTabControl1.SelectedTabPage = XtraTabPage1

        VisualizzaTabella = True

        ' A width or height of 0 hides the slot. Column 1 of TableLayoutPanel2 is the slot
        ' VisualizzaAlbero widens to 300.
        TableLayoutPanel2.ColumnStyles.Item(1).Width = 0
        TableLayoutPanel10.ColumnStyles.Item(5).Width = 0
        TableLayoutPanel1.RowStyles.Item(2).Height = 0

        ' Page titles copy the translated button texts so each pair reads the same.
        SimpleButton4.Text = NT.TR("AGENDA")
        XtraTabPage2.Text = SimpleButton4.Text
        XtraTabPage3.Text = NT.TR("MAP")
        SimpleButton3.Text = NT.TR("TABLE")
        XtraTabPage1.Text = SimpleButton3.Text
        SimpleButton2.Text = NT.TR("NEW")
        SimpleButton1.Text = NT.TR("ACTIONS")
        SimpleButton5.Text = NT.TR("ARCHIVES")
        XtraTabPage4.Text = NT.TR("GALLERY")

        ' The control, its panels, the grid and every tab page get the same background colour.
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

        ' The tree's captions and rows are both set to Calibri 10.
        Albero.Appearance.Caption.Font = New Font("Calibri", 10)
        Albero.Appearance.Row.Font = New Font("Calibri", 10)
    End Sub
End Class
