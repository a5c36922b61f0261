''' <summary>
''' Holds one row of a detail layout: its parent tab, containing table, row index and the list of
''' cells it owns. Inizializza builds the row's first cell and links it back to this row, its detail
''' and its tab. Allinea then passes realignment down to every cell in the list.
''' </summary>
Friend Class CERiga

    Public Dettaglio As CEDettaglio = Nothing
    Private _TABpadre As CEDettaglio.CETab = Nothing
    Private _LAPadre As TableLayoutPanel = Nothing
    Private _IndiceRiga As Integer = 0

    Public Property TABPadre As CEDettaglio.CETab
        Get
            Return _TABpadre
        End Get
        Set(value As CEDettaglio.CETab)
            _TABpadre = value
        End Set
    End Property
    Public Property LAPadre As TableLayoutPanel
        Get
            Return _LAPadre
        End Get
        Set(value As TableLayoutPanel)
            _LAPadre = value
        End Set
    End Property
    Public Property IndiceRiga As Integer
        Get
            Return _IndiceRiga
        End Get
        Set(value As Integer)
            _IndiceRiga = value
        End Set
    End Property
    Public Celle As New List(Of CECella)

    Public Sub Inizializza()
        LA.BackColor = Color.Silver
        Dim newc As New CECella
        ' With a 1-pixel right margin, a strip of LA's silver background shows beside the cell.
        newc.Margin = New Padding(0, 0, 1, 0)
        newc.Riga = Me
        newc.Dettaglio = Me.Dettaglio
        newc.IndiceColonna = 0
        newc.LAPadre = LA
        newc.TabPadre = _TABpadre
        LA.Controls.Add(newc, 0, 0)
        newc.Dock = DockStyle.Fill
        ' The cell is added to Celle so that later Allinea calls reach it.
        Celle.Add(newc)

    End Sub
    Public Sub Allinea()
        ' Cells are realigned in list order, and an empty list does nothing.
        For Each c As CECella In Celle
            c.Allinea()
        Next
    End Sub

End Class
