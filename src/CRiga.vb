''' <summary>
''' Holds one row of a detail view: Inizializza creates one cell, links it to this row, its detail
''' and parent tab, and docks it filling column 0 of the row's layout; Allinea forwards alignment to
''' each cell in Celle.
''' </summary>
Friend Class CRiga
	Public PaginaTab As DevExpress.XtraTab.XtraTabPage = Nothing
	Public Dettaglio As CDettaglio = Nothing
	Private _TABPadre As CDettaglio.CTab = Nothing
	Private _LAPadre As TableLayoutPanel = Nothing
	Private _IndiceRiga As Integer = 0
	Public Celle As New List(Of CCella)

	Public Sub New()
		' Chiamata richiesta da Progettazione Windows Form.
		InitializeComponent()
	End Sub

	Public Property TABPadre As CDettaglio.CTab
		Get
			Return _TABPadre
		End Get
		Set(value As CDettaglio.CTab)
			_TABPadre = value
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

	Public Property IndiceRiga() As Integer
		Get
			Return _IndiceRiga
		End Get
		Set(ByVal value As Integer)
			_IndiceRiga = value
		End Set
	End Property

	Public Sub Inizializza()
		Dim ctrllTmR As New Zenrerex.CCella
		ctrllTmR.Margin = New Padding(0, 0, 0, 0)
		ctrllTmR.Riga = Me
		ctrllTmR.Dettaglio = Dettaglio
		ctrllTmR.IndiceColonna = 0
		ctrllTmR.LAPadre = Me.LA
		' Dettaglio and _TABPadre are read here, so set them before calling Inizializza.
		ctrllTmR.TABPadre = Me._TABPadre
		Me.LA.Controls.Add(ctrllTmR, 0, 0)
		ctrllTmR.Dock = DockStyle.Fill
		Me.Celle.Add(ctrllTmR)

	End Sub

	Public Sub Allinea()
		' Does nothing until Inizializza has added a cell.
		For Each c As CCella In Me.Celle
			c.Allinea()
		Next
	End Sub

End Class
