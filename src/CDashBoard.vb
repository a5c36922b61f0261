' Shows a dashboard page made of a grid of white panels, each holding one widget, and stores the
' layout as JSON with a GRIDTYPE number and a WIDGET array of TYPE/PARAM entries. Setting VoceMenu
' loads the layout. It first tries the user's newest so_dashboard row. Otherwise it takes or seeds
' an entry in the module's USERS map, which is written to so_forms. It then sets TipoGriglia to
' build empty panels and calls CaricaDashBoard to fill them in list order. CreaMenuWidget builds a
' popup whose item tags PremoBottonePOP dispatches to replace a widget, change the grid or edit
' parameters. Each such change ends in SalvaDashBoard, which rebuilds the JSON from the panels and
' writes it back.
Imports DevExpress.XtraBars
Imports Newtonsoft.Json.Linq
Imports Newtonsoft.Json

''' <summary>
''' Most IPagina members below return fixed values and ignore assignments. The real state of the
''' page is the panel grid, the Pannelli list and the DashUtente JSON.
''' </summary>
Friend Class CDashBoard
    Implements IPagina

    ''' <summary>
    ''' These numbers are what gets stored as TYPE in the saved JSON and read back with ToObject in
    ''' CaricaDashBoard, which has a Case for each of these twelve members. Renumbering them would
    ''' change which widget class an existing saved layout loads.
    ''' </summary>
    Public Enum TipoWidget
        Nessuno = 0
        GraficoIstogramma = 1
        Note = 2
        ObbiettivoRotondo = 3
        GraficoTorta = 4
        GraficoLinea = 5
        Indicatore = 6
        TabellaRiepilogativa = 7
        Promemoria = 8
        TabellaGenerica = 9
        Testo = 10
        Pulsanti = 11
    End Enum

    ''' <summary>
    ''' Only stored and returned through VisualizzaTabella; nothing else in this class reads it.
    ''' </summary>
    Private _VisualizzaTabella As Boolean = True
    Private _PaginaTAB As DevExpress.XtraTab.XtraTabPage = Nothing
    Private _TipoModulo As CDati.TipoModulo = CDati.TipoModulo.Nessuno
    Private _VoceMenu As FMain.CVoceMenu = Nothing
    ''' <summary>
    ''' Current user's layout: a JObject with GRIDTYPE (an integer picked up by TipoGriglia) and
    ''' WIDGET (an array of objects with TYPE and PARAM). It is set by VoceMenu and SalvaDashBoard,
    ''' and CaricaDashBoard reads WIDGET from it, so it must be set before any grid is loaded.
    ''' </summary>
    Private DashUtente As JObject
    ''' <summary>
    ''' Defaults to 1, but no panels exist until the TipoGriglia setter runs. SalvaDashBoard writes
    ''' this value as GRIDTYPE.
    ''' </summary>
    Private _TipoGriglia As Integer = 1
    ''' <summary>
    ''' Panels in the order AggiungiPannello created them, and that order is the widget index:
    ''' Pannelli(i) receives WIDGET(i) on load and gives back entry i on save. Code here reads
    ''' Controls(0) of each panel as an IWidget, so once loaded every panel should hold exactly one
    ''' widget.
    ''' </summary>
    Public Pannelli As New List(Of Panel)

    ''' <summary>
    ''' Full gap kept around the outer edge of the grid.
    ''' </summary>
    Dim Margine As Integer = 20
    ''' <summary>
    ''' Stays 0 until the TipoGriglia setter computes it. It is used on panel edges that face a
    ''' neighbour, so two halves side by side add up to one full Margine.
    ''' </summary>
    Dim MezzoMargine As Integer

    Public Sub New()

        ' Chiamata richiesta da Progettazione.
        InitializeComponent()

        ' Aggiungere le eventuali istruzioni di inizializzazione dopo la chiamata a InitializeComponent().
        XtraTabControl1.ShowTabHeader = DevExpress.Utils.DefaultBoolean.False
        ' The grid also uses NT.ColoreSfondo, so the gaps between the white panels show this
        ' color.
        Me.BackColor = NT.ColoreSfondo

    End Sub

    ''' <summary>
    ''' Creates a white panel in the given cell of LA1 and appends it to Pannelli, so the call order
    ''' inside the TipoGriglia setter decides which saved widget each panel receives.
    ''' </summary>
    Private Function AggiungiPannello(LA1 As TableLayoutPanel, IndiceColonna As Integer, IndiceRiga As Integer, Margini As Padding) As Panel
        Dim p1 As New Panel With {.BackColor = Color.White, .Margin = Margini}
        LA1.Controls.Add(p1, IndiceColonna, IndiceRiga)
        p1.Dock = DockStyle.Fill
        Pannelli.Add(p1)
        Return p1
    End Function

    ''' <summary>
    ''' Every row is added with a Percent weight of 100, and percent styles share space in
    ''' proportion to their weights. Two rows added this way each get half the height unless a
    ''' caller changes a Height afterwards.
    ''' </summary>
    Private Sub AggiungiRiga(LA1 As TableLayoutPanel)
        LA1.RowCount += 1
        LA1.RowStyles.Add(New RowStyle(SizeType.Percent, 100))
    End Sub

    ''' <summary>
    ''' Like AggiungiRiga, each column gets weight 100. Callers that set one column to 25 get a
    ''' 100:25 split, that is 80% and 20% of the width.
    ''' </summary>
    Private Sub AggiungiColonna(LA1 As TableLayoutPanel)
        LA1.ColumnCount += 1
        LA1.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 100))
    End Sub

    ''' <summary>
    ''' Assigning rebuilds the whole panel grid for the chosen shape. The new panels are empty, so
    ''' CaricaDashBoard has to run afterwards to put widgets in them.
    ''' </summary>
    Public Property TipoGriglia As Integer
        Get
            Return _TipoGriglia
        End Get
        Set(value As Integer)
            _TipoGriglia = value

            ' CInt(20 / 2) gives 10, so inner edges get 10 and outer edges 20.
            MezzoMargine = CInt(Margine / 2)

            ' Clears both tab pages, which removes the previous grid and its widgets from view.
            ' Only XtraTabPage1 is filled again below.
            XtraTabPage1.Controls.Clear()
            XtraTabPage2.Controls.Clear()

            ' Indices restart at 0 for the new shape. Old panels are no longer reachable through
            ' Pannelli, so CaricaDashBoard cannot see the widgets they held.
            Pannelli.Clear()

            Dim Griglia As New TableLayoutPanel With {.BackColor = NT.ColoreSfondo}

            ' Panel counts by shape: 1→1, 2 and 3→2, 8 and 9→3, 4 to 7→4, 10, 11 and 13 to 16→5,
            ' 12→9. A value outside 1 to 16 matches no Case and leaves the grid with no panels at
            ' all.
            Select Case TipoGriglia
                Case 1
                    AggiungiRiga(Griglia)
                    AggiungiPannello(Griglia, 0, 0, New Padding(Margine))

                Case 2
                    AggiungiRiga(Griglia)
                    AggiungiRiga(Griglia)

                    ' Two stacked panels: the edges where they meet get MezzoMargine, so the gap
                    ' between them is 10 + 10 = 20, the same as the outer margin.
                    AggiungiPannello(Griglia, 0, 0, New Padding(Margine, Margine, Margine, MezzoMargine))
                    AggiungiPannello(Griglia, 0, 1, New Padding(Margine, MezzoMargine, Margine, Margine))

                Case 3
                    AggiungiColonna(Griglia)
                    AggiungiColonna(Griglia)

                    ' Two panels side by side, with half margins on the vertical edge they share.
                    AggiungiPannello(Griglia, 0, 0, New Padding(Margine, Margine, MezzoMargine, Margine))
                    AggiungiPannello(Griglia, 1, 0, New Padding(MezzoMargine, Margine, Margine, Margine))

                Case 4
                    AggiungiRiga(Griglia)
                    AggiungiRiga(Griglia)
                    AggiungiColonna(Griglia)
                    AggiungiColonna(Griglia)

                    ' 2x2 grid, filled row by row. The top-left panel gets Padding(20, 20, 10,
                    ' 10): full margin on the outer left and top, half on the right and bottom
                    ' that face its neighbours. Its right neighbour has a left margin of 10, so
                    ' the gap between them is 20.
                    AggiungiPannello(Griglia, 0, 0, New Padding(Margine, Margine, MezzoMargine, MezzoMargine))
                    AggiungiPannello(Griglia, 1, 0, New Padding(MezzoMargine, Margine, Margine, MezzoMargine))
                    AggiungiPannello(Griglia, 0, 1, New Padding(Margine, MezzoMargine, MezzoMargine, Margine))
                    AggiungiPannello(Griglia, 1, 1, New Padding(MezzoMargine, MezzoMargine, Margine, Margine))

                Case 5
                    AggiungiColonna(Griglia)
                    AggiungiColonna(Griglia)

                    ' Column 0 keeps weight 100 and column 1 gets 25, so the left panel takes 80%
                    ' of the width and the right stack takes 20%.
                    Griglia.ColumnStyles(1).Width = 25

                    AggiungiPannello(Griglia, 0, 0, New Padding(Margine, Margine, MezzoMargine, Margine))

                    ' The nested grid has zero margin so its own panels' margins line up with the
                    ' outer grid's edges. Pannelli index 0 is the large left panel, and 1 to 3 are
                    ' the right stack from top to bottom.
                    Dim Griglia2 As New TableLayoutPanel With {.Margin = New Padding(0)}
                    Griglia.Controls.Add(Griglia2, 1, 0)
                    Griglia2.Dock = DockStyle.Fill

                    AggiungiRiga(Griglia2)
                    AggiungiRiga(Griglia2)
                    AggiungiRiga(Griglia2)

                    AggiungiPannello(Griglia2, 0, 0, New Padding(MezzoMargine, Margine, Margine, MezzoMargine))
                    AggiungiPannello(Griglia2, 0, 1, New Padding(MezzoMargine, MezzoMargine, Margine, MezzoMargine))
                    AggiungiPannello(Griglia2, 0, 2, New Padding(MezzoMargine, MezzoMargine, Margine, Margine))

                Case 6
                    AggiungiRiga(Griglia)
                    ' The height is set while only row 0 exists. The row added later keeps weight
                    ' 100, so the top row gets 33/133, about 25% of the height.
                    Griglia.RowStyles(0).Height = 33

                    Dim Griglia2 As New TableLayoutPanel With {.Margin = New Padding(0)}
                    Griglia.Controls.Add(Griglia2, 0, 0)
                    Griglia2.Dock = DockStyle.Fill

                    AggiungiColonna(Griglia2)
                    AggiungiColonna(Griglia2)
                    AggiungiColonna(Griglia2)

                    ' Indices 0 to 2 are the three top panels, left to right. The wide bottom
                    ' panel added afterwards becomes index 3.
                    AggiungiPannello(Griglia2, 0, 0, New Padding(Margine, Margine, MezzoMargine, MezzoMargine))
                    AggiungiPannello(Griglia2, 1, 0, New Padding(MezzoMargine, Margine, MezzoMargine, MezzoMargine))
                    AggiungiPannello(Griglia2, 2, 0, New Padding(MezzoMargine, Margine, Margine, MezzoMargine))

                    AggiungiRiga(Griglia)

                    AggiungiPannello(Griglia, 0, 1, New Padding(Margine, MezzoMargine, Margine, Margine))

                Case 7
                    AggiungiRiga(Griglia)
                    AggiungiPannello(Griglia, 0, 0, New Padding(Margine, Margine, Margine, MezzoMargine))
                    AggiungiRiga(Griglia)
                    ' Mirror of shape 6: index 0 is the wide top panel, and the bottom row at
                    ' weight 33 (about 25% of the height) holds indices 1 to 3.
                    Griglia.RowStyles(1).Height = 33

                    Dim Griglia2 As New TableLayoutPanel With {.Margin = New Padding(0)}
                    Griglia.Controls.Add(Griglia2, 0, 1)
                    Griglia2.Dock = DockStyle.Fill

                    AggiungiColonna(Griglia2)
                    AggiungiColonna(Griglia2)
                    AggiungiColonna(Griglia2)

                    AggiungiPannello(Griglia2, 0, 0, New Padding(Margine, MezzoMargine, MezzoMargine, Margine))
                    AggiungiPannello(Griglia2, 1, 0, New Padding(MezzoMargine, MezzoMargine, MezzoMargine, Margine))
                    AggiungiPannello(Griglia2, 2, 0, New Padding(MezzoMargine, MezzoMargine, Margine, Margine))

                Case 8
                    AggiungiColonna(Griglia)
                    AggiungiColonna(Griglia)
                    AggiungiColonna(Griglia)

                    ' All three weights are equal, so each column gets a third; 33 each gives the
                    ' same split as 100 each.
                    Griglia.ColumnStyles(0).Width = 33
                    Griglia.ColumnStyles(1).Width = 33
                    Griglia.ColumnStyles(2).Width = 33

                    AggiungiPannello(Griglia, 0, 0, New Padding(Margine, Margine, MezzoMargine, Margine))
                    AggiungiPannello(Griglia, 1, 0, New Padding(MezzoMargine, Margine, MezzoMargine, Margine))
                    AggiungiPannello(Griglia, 2, 0, New Padding(MezzoMargine, Margine, Margine, Margine))

                Case 9
                    AggiungiRiga(Griglia)
                    AggiungiRiga(Griglia)
                    AggiungiRiga(Griglia)

                    ' Three equal rows, indices 0 to 2 from top to bottom.
                    Griglia.RowStyles(0).Height = 33
                    Griglia.RowStyles(1).Height = 33
                    Griglia.RowStyles(2).Height = 33

                    AggiungiPannello(Griglia, 0, 0, New Padding(Margine, Margine, Margine, MezzoMargine))
                    AggiungiPannello(Griglia, 0, 1, New Padding(Margine, MezzoMargine, Margine, MezzoMargine))
                    AggiungiPannello(Griglia, 0, 2, New Padding(Margine, MezzoMargine, Margine, Margine))

                ' Left column nests two side-by-side panels (indices 0 and 1), and the right
                ' column nests three stacked panels (indices 2 to 4).
                Case 10
                    AggiungiColonna(Griglia)
                    Dim Griglia2 As New TableLayoutPanel With {.Margin = New Padding(0)}
                    Griglia.Controls.Add(Griglia2, 0, 0)
                    Griglia2.Dock = DockStyle.Fill

                    AggiungiColonna(Griglia2)
                    AggiungiColonna(Griglia2)

                    AggiungiPannello(Griglia2, 0, 0, New Padding(Margine, Margine, MezzoMargine, Margine))
                    AggiungiPannello(Griglia2, 1, 0, New Padding(MezzoMargine, Margine, MezzoMargine, Margine))

                    AggiungiColonna(Griglia)
                    ' This weight is set after the second column exists, giving the columns
                    ' 100:25. The left pair shares 80% of the width, so each gets 40%, and the
                    ' right stack gets 20%.
                    Griglia.ColumnStyles(1).Width = 25

                    Dim Griglia3 As New TableLayoutPanel With {.Margin = New Padding(0)}
                    Griglia.Controls.Add(Griglia3, 1, 0)
                    Griglia3.Dock = DockStyle.Fill

                    AggiungiRiga(Griglia3)
                    AggiungiRiga(Griglia3)
                    AggiungiRiga(Griglia3)

                    AggiungiPannello(Griglia3, 0, 0, New Padding(MezzoMargine, Margine, Margine, MezzoMargine))
                    AggiungiPannello(Griglia3, 0, 1, New Padding(MezzoMargine, MezzoMargine, Margine, MezzoMargine))
                    AggiungiPannello(Griglia3, 0, 2, New Padding(MezzoMargine, MezzoMargine, Margine, Margine))

                Case 11
                    ' Left column holds two stacked panels (indices 0 and 1), and the right
                    ' column, again at weight 25, holds three stacked panels (indices 2 to 4).
                    AggiungiColonna(Griglia)

                    Dim Griglia3 As New TableLayoutPanel With {.Margin = New Padding(0)}
                    Griglia.Controls.Add(Griglia3, 0, 0)
                    Griglia3.Dock = DockStyle.Fill

                    AggiungiRiga(Griglia3)
                    AggiungiRiga(Griglia3)

                    AggiungiPannello(Griglia3, 0, 0, New Padding(Margine, Margine, MezzoMargine, MezzoMargine))
                    AggiungiPannello(Griglia3, 0, 1, New Padding(Margine, MezzoMargine, MezzoMargine, Margine))

                    AggiungiColonna(Griglia)
                    Griglia.ColumnStyles(1).Width = 25

                    Dim Griglia4 As New TableLayoutPanel With {.Margin = New Padding(0)}
                    Griglia.Controls.Add(Griglia4, 1, 0)
                    Griglia4.Dock = DockStyle.Fill

                    AggiungiRiga(Griglia4)
                    AggiungiRiga(Griglia4)
                    AggiungiRiga(Griglia4)

                    AggiungiPannello(Griglia4, 0, 0, New Padding(MezzoMargine, Margine, Margine, MezzoMargine))
                    AggiungiPannello(Griglia4, 0, 1, New Padding(MezzoMargine, MezzoMargine, Margine, MezzoMargine))
                    AggiungiPannello(Griglia4, 0, 2, New Padding(MezzoMargine, MezzoMargine, Margine, Margine))

                ' 3x3 grid filled row by row, indices 0 to 8. Corner panels have full margins on
                ' their two outer sides. The centre panel, index 4, has half margins on all four
                ' sides.
                Case 12
                    AggiungiColonna(Griglia)
                    AggiungiColonna(Griglia)
                    AggiungiColonna(Griglia)

                    AggiungiRiga(Griglia)
                    AggiungiRiga(Griglia)
                    AggiungiRiga(Griglia)

                    AggiungiPannello(Griglia, 0, 0, New Padding(Margine, Margine, MezzoMargine, MezzoMargine))
                    AggiungiPannello(Griglia, 1, 0, New Padding(MezzoMargine, Margine, MezzoMargine, MezzoMargine))
                    AggiungiPannello(Griglia, 2, 0, New Padding(MezzoMargine, Margine, Margine, MezzoMargine))

                    AggiungiPannello(Griglia, 0, 1, New Padding(Margine, MezzoMargine, MezzoMargine, MezzoMargine))
                    AggiungiPannello(Griglia, 1, 1, New Padding(MezzoMargine, MezzoMargine, MezzoMargine, MezzoMargine))
                    AggiungiPannello(Griglia, 2, 1, New Padding(MezzoMargine, MezzoMargine, Margine, MezzoMargine))

                    AggiungiPannello(Griglia, 0, 2, New Padding(Margine, MezzoMargine, MezzoMargine, Margine))
                    AggiungiPannello(Griglia, 1, 2, New Padding(MezzoMargine, MezzoMargine, MezzoMargine, Margine))
                    AggiungiPannello(Griglia, 2, 2, New Padding(MezzoMargine, MezzoMargine, Margine, Margine))

                ' Top row at weight 33 (about 25%) holds three panels, indices 0 to 2. The bottom
                ' row at weight 100 nests two side-by-side panels, indices 3 and 4.
                Case 13
                    AggiungiRiga(Griglia)
                    Griglia.RowStyles(0).Height = 33

                    Dim Griglia2 As New TableLayoutPanel With {.Margin = New Padding(0)}
                    Griglia.Controls.Add(Griglia2, 0, 0)
                    Griglia2.Dock = DockStyle.Fill

                    AggiungiColonna(Griglia2)
                    AggiungiColonna(Griglia2)
                    AggiungiColonna(Griglia2)

                    AggiungiPannello(Griglia2, 0, 0, New Padding(Margine, Margine, MezzoMargine, MezzoMargine))
                    AggiungiPannello(Griglia2, 1, 0, New Padding(MezzoMargine, Margine, MezzoMargine, MezzoMargine))
                    AggiungiPannello(Griglia2, 2, 0, New Padding(MezzoMargine, Margine, Margine, MezzoMargine))

                    AggiungiRiga(Griglia)

                    Dim Griglia3 As New TableLayoutPanel With {.Margin = New Padding(0)}
                    Griglia.Controls.Add(Griglia3, 0, 1)
                    Griglia3.Dock = DockStyle.Fill

                    AggiungiColonna(Griglia3)
                    AggiungiColonna(Griglia3)

                    AggiungiPannello(Griglia3, 0, 0, New Padding(Margine, MezzoMargine, MezzoMargine, Margine))
                    AggiungiPannello(Griglia3, 1, 0, New Padding(MezzoMargine, MezzoMargine, Margine, Margine))

                ' Same top row of three as shape 13, but the bottom area stacks its two panels
                ' (indices 3 and 4) one above the other.
                Case 14
                    AggiungiRiga(Griglia)
                    Griglia.RowStyles(0).Height = 33

                    Dim Griglia2 As New TableLayoutPanel With {.Margin = New Padding(0)}
                    Griglia.Controls.Add(Griglia2, 0, 0)
                    Griglia2.Dock = DockStyle.Fill

                    AggiungiColonna(Griglia2)
                    AggiungiColonna(Griglia2)
                    AggiungiColonna(Griglia2)

                    AggiungiPannello(Griglia2, 0, 0, New Padding(Margine, Margine, MezzoMargine, MezzoMargine))
                    AggiungiPannello(Griglia2, 1, 0, New Padding(MezzoMargine, Margine, MezzoMargine, MezzoMargine))
                    AggiungiPannello(Griglia2, 2, 0, New Padding(MezzoMargine, Margine, Margine, MezzoMargine))

                    AggiungiRiga(Griglia)

                    Dim Griglia3 As New TableLayoutPanel With {.Margin = New Padding(0)}
                    Griglia.Controls.Add(Griglia3, 0, 1)
                    Griglia3.Dock = DockStyle.Fill

                    AggiungiRiga(Griglia3)
                    AggiungiRiga(Griglia3)

                    AggiungiPannello(Griglia3, 0, 0, New Padding(Margine, MezzoMargine, Margine, MezzoMargine))
                    AggiungiPannello(Griglia3, 0, 1, New Padding(Margine, MezzoMargine, Margine, Margine))

                ' Top row at weight 100 holds two side-by-side panels (indices 0 and 1). The
                ' bottom row at weight 33 (about 25%) holds three panels, indices 2 to 4.
                Case 15
                    AggiungiRiga(Griglia)

                    Dim Griglia2 As New TableLayoutPanel With {.Margin = New Padding(0)}
                    Griglia.Controls.Add(Griglia2, 0, 0)
                    Griglia2.Dock = DockStyle.Fill

                    AggiungiColonna(Griglia2)
                    AggiungiColonna(Griglia2)

                    AggiungiPannello(Griglia2, 0, 0, New Padding(Margine, Margine, MezzoMargine, MezzoMargine))
                    AggiungiPannello(Griglia2, 1, 0, New Padding(MezzoMargine, Margine, Margine, MezzoMargine))

                    AggiungiRiga(Griglia)
                    Griglia.RowStyles(1).Height = 33

                    Dim Griglia3 As New TableLayoutPanel With {.Margin = New Padding(0)}
                    Griglia.Controls.Add(Griglia3, 0, 1)
                    Griglia3.Dock = DockStyle.Fill

                    AggiungiColonna(Griglia3)
                    AggiungiColonna(Griglia3)
                    AggiungiColonna(Griglia3)

                    AggiungiPannello(Griglia3, 0, 0, New Padding(Margine, MezzoMargine, MezzoMargine, Margine))
                    AggiungiPannello(Griglia3, 1, 0, New Padding(MezzoMargine, MezzoMargine, MezzoMargine, Margine))
                    AggiungiPannello(Griglia3, 2, 0, New Padding(MezzoMargine, MezzoMargine, Margine, Margine))

                ' Top area stacks two full-width panels (indices 0 and 1), and the shorter bottom
                ' row at weight 33 holds three panels (indices 2 to 4).
                Case 16
                    AggiungiRiga(Griglia)

                    Dim Griglia2 As New TableLayoutPanel With {.Margin = New Padding(0)}
                    Griglia.Controls.Add(Griglia2, 0, 0)
                    Griglia2.Dock = DockStyle.Fill

                    AggiungiRiga(Griglia2)
                    AggiungiRiga(Griglia2)

                    AggiungiPannello(Griglia2, 0, 0, New Padding(Margine, Margine, Margine, MezzoMargine))
                    AggiungiPannello(Griglia2, 0, 1, New Padding(Margine, MezzoMargine, Margine, MezzoMargine))

                    AggiungiRiga(Griglia)
                    Griglia.RowStyles(1).Height = 33

                    Dim Griglia3 As New TableLayoutPanel With {.Margin = New Padding(0)}
                    Griglia.Controls.Add(Griglia3, 0, 1)
                    Griglia3.Dock = DockStyle.Fill

                    AggiungiColonna(Griglia3)
                    AggiungiColonna(Griglia3)
                    AggiungiColonna(Griglia3)

                    AggiungiPannello(Griglia3, 0, 0, New Padding(Margine, MezzoMargine, MezzoMargine, Margine))
                    AggiungiPannello(Griglia3, 1, 0, New Padding(MezzoMargine, MezzoMargine, MezzoMargine, Margine))
                    AggiungiPannello(Griglia3, 2, 0, New Padding(MezzoMargine, MezzoMargine, Margine, Margine))
            End Select

            ' The grid is placed on the page only after all cells are built, then docked to fill
            ' it.
            XtraTabPage1.Controls.Add(Griglia)
            Griglia.Dock = DockStyle.Fill
        End Set
    End Property

    ''' <summary>
    ''' The dashboard has no CTabella of its own, so this always returns Nothing.
    ''' </summary>
    Public ReadOnly Property Tabella As CTabella Implements IPagina.Tabella
        Get
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Stored and returned only; the class does not act on it.
    ''' </summary>
    Public Property VisualizzaTabella As Boolean Implements IPagina.VisualizzaTabella
        Set(value As Boolean)
            _VisualizzaTabella = value
        End Set
        Get
            Return _VisualizzaTabella
        End Get
    End Property

    ''' <summary>
    ''' Getter always gives 0 and the setter discards the value.
    ''' </summary>
    Public Property Cestino As Integer Implements IPagina.Cestino
        Get
            Return 0
        End Get
        Set(value As Integer)

        End Set
    End Property

    ''' <summary>
    ''' Getter always gives False and the setter discards the value.
    ''' </summary>
    Public Property Editabile As Boolean Implements IPagina.Editabile
        Set(value As Boolean)

        End Set
        Get
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Getter always gives 0 and the setter discards the value.
    ''' </summary>
    Public Property NumeroArchivio As Integer Implements IPagina.NumeroArchivio
        Set(value As Integer)

        End Set
        Get
            Return 0
        End Get
    End Property

    ''' <summary>
    ''' Stored so the owner of the page can look it up; nothing here reads it.
    ''' </summary>
    Public Property PaginaTAB As DevExpress.XtraTab.XtraTabPage Implements IPagina.PaginaTAB
        Set(value As DevExpress.XtraTab.XtraTabPage)
            _PaginaTAB = value
        End Set
        Get
            Return _PaginaTAB
        End Get
    End Property

    ''' <summary>
    ''' Stored and returned only.
    ''' </summary>
    Public Property TipoModulo As CDati.TipoModulo Implements IPagina.TipoModulo
        Set(value As CDati.TipoModulo)
            _TipoModulo = value
        End Set
        Get
            Return _TipoModulo
        End Get
    End Property

    ''' <summary>
    ''' Builds a fresh layout of shape 4 with four entries, exactly one for each panel of that
    ''' shape. Every entry has TYPE GraficoIstogramma and takes its PARAM from the Parametri of the
    ''' single CDGraficoLinea created here. Each call returns a new JObject, so two callers never
    ''' share one tree.
    ''' </summary>
    Private Function CreaDashBoardDefault() As JObject
        Dim Dash As New JObject()

        Dash.Add("GRIDTYPE", 4)

        Dim Collezione As New JArray()

        Dim GraficoDB As New CDGraficoLinea

        For IndiceWidget As Integer = 1 To 4
            Dim DatiW As New JObject

            DatiW.Add("TYPE", TipoWidget.GraficoIstogramma)
            DatiW.Add("PARAM", GraficoDB.Parametri)
            Collezione.Add(DatiW)
        Next

        Dash.Add("WIDGET", Collezione)

        Return Dash
    End Function

    ''' <summary>
    ''' Writes the layout to so_dashboard under the logged-in user and the module's GUID, whatever
    ''' user the layout belongs to. It updates the newest existing row or inserts a new one. Returns
    ''' True on success or when nothing changed; on failure returns False with errore filled.
    ''' </summary>
    Private Function SalvaDUtente(Dashboard As JObject, ByRef errore As CPocketSell.CErrore) As Boolean
        ' Cleared first so a True result never leaves an earlier error in the caller's object.
        errore.Reset()

        Try
            Dim sql As String = ""

            ' Rows come newest first by tid, and only row 0 is used, so with several rows the one
            ' with the highest tid is updated.
            Dim DBDUtente As DataTable = NT.Sistema.Tabella("SELECT [param],gguid FROM so_dashboard WHERE [username]='" & NT.CONVAP(NT.Sistema.NomeUtente) & "' AND gguidp='" & _VoceMenu.Modulo.GGUIDModulo & "' ORDER BY tid DESC")

            If DBDUtente.Rows.Count > 0 Then
                Dim ss As String = JsonConvert.SerializeObject(Dashboard)

                ' AndAlso means the UPDATE runs only when the serialized text differs from what is
                ' stored. When they match, nothing is written and the function still returns True.
                ' The target row is picked by its gguid.
                If DBDUtente.Rows(0).Item("param") <> ss AndAlso NT.Sistema.EseguiSQL("UPDATE so_dashboard SET tid=" & NT.NTID & ",ut='" & NT.CONVAP(NT.Sistema.NomeUtente) & "',[param]='" & NT.CONVAP(ss) & "' WHERE gguid='" & DBDUtente.Rows(0).Item("gguid") & "'", errore, "278", False) = False Then
                    Return False
                End If
            Else
                'ins

                sql = "INSERT INTO so_dashboard ("
                sql += "gguid,"
                sql += "tid,"
                sql += "eli,"
                sql += "arc,"
                sql += "ut,"
                sql += "uta,"
                sql += "exp,"
                sql += "gguidp,"
                sql += "ind,"
                sql += "utc,"
                sql += "tidc,"
                sql += "tap,"
                sql += "dsp,"
                sql += "dsc,"
                sql += "dsq1,"
                sql += "dsq2,"
                sql += "username,"
                sql += "param,"
                sql = Mid(sql, 1, Len(sql) - 1) + ")"

                ' Each inserted row gets a new GUID as its key; SalvaDUtente later finds the row
                ' again through username and gguidp.
                sql += " VALUES('" + Guid.NewGuid.ToString + "',"
                ' NT.NTID is used both here for tid and below for tidc.
                sql &= NT.NTID & ","
                sql += "0,"                             'eli
                sql += "0,"                             'arc
                sql += "'" + NT.CONVAP(NT.Sistema.NomeUtente) + "'," 'ut
                sql &= "'" & NT.Sistema.IDUtente & "',"            'uta
                ' The columns from exp onward, apart from gguidp, ut, utc, username and param,
                ' take fixed empty strings or zeros.
                sql += "'',"                            'exp
                ' gguidp links the row to the module; the SELECTs in this class filter on it
                ' together with username.
                sql += "'" + _VoceMenu.Modulo.GGUIDModulo + "'," 'gguidp
                sql += "0,"                             'ind
                sql += "'" + NT.CONVAP(NT.Sistema.NomeUtente) + "'," 'utc
                sql &= NT.NTID & ","                    'tidc
                sql += "'',"                            'tap
                sql += "'',"                            'dsp
                sql += "'',"                            'dsc
                sql += "0,"                             'dsq1
                sql += "0,"                             'dsq2
                ' Must hold the same name the SELECTs in SalvaDUtente and VoceMenu filter on, or
                ' the row would never be found again.
                sql += "'" + NT.CONVAP(NT.Sistema.NomeUtente) + "'," 'username
                sql += "'" + NT.CONVAP(JsonConvert.SerializeObject(Dashboard)) + "'," 'param

                ' Same trailing-comma trim as for the column list, closing the VALUES bracket.
                sql = Mid(sql, 1, Len(sql) - 1) + ")"

                If NT.Sistema.EseguiSQL(sql, errore, "282", False) = False Then
                    Return False
                End If

            End If
        Catch ex As Exception
            ' Any exception, including one from building the SQL, is reported with this code and
            ' the exception message.
            errore.CodiceErrore = "E999A"
            errore.MessaggioErrore = ex.Message
            Return False
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Seeds an empty module: the current user gets the default layout inside a new USERS object in
    ''' Parametri, saved to so_forms, and a matching row in so_dashboard. It must only run when
    ''' Parametri has no USERS key, because JObject.Add throws when the key already exists.
    ''' </summary>
    Private Sub CreaPrimaDashBoard()
        Dim Users As New JObject
        Users.Add(NT.Sistema.NomeUtente, CreaDashBoardDefault)

        _VoceMenu.Modulo.Parametri.Add("USERS", Users)
        ' Serializes the whole Parametri object, not just USERS, into the so_forms row whose gguid
        ' is the module's GUID.
        If NT.Sistema.EseguiSQL("UPDATE so_forms SET tid=" & NT.NTID & ",ut='" & NT.CONVAP(NT.Sistema.NomeUtente) & "',[param]='" & NT.CONVAP(JsonConvert.SerializeObject(_VoceMenu.Modulo.Parametri)) & "' WHERE gguid='" & _VoceMenu.Modulo.GGUIDModulo & "'", Errore, "279", False) = False Then
            FM.VisualizzaErrore(Errore.MessaggioErrore)
        End If

        ' A second call to CreaDashBoardDefault builds a separate tree, so the so_dashboard copy
        ' does not share objects with the one inside Parametri.
        If SalvaDUtente(CreaDashBoardDefault, Errore) = False Then
            FM.VisualizzaErrore(Errore.MessaggioErrore)
        End If
    End Sub

    ''' <summary>
    ''' Setting this loads the page. If the user's newest so_dashboard row exists, it is used as is.
    ''' Otherwise the user's entry in the module's USERS map is used, and it is created first when
    ''' missing. Either way the grid is built, filled and refreshed.
    ''' </summary>
    Public Property VoceMenu As FMain.CVoceMenu Implements IPagina.VoceMenu
        Set(value As FMain.CVoceMenu)
            _VoceMenu = value

            ' Same query as in SalvaDUtente, so loading reads the row that saving updates.
            Dim sql As String = "SELECT param FROM so_dashboard WHERE [username]='" + NT.CONVAP(NT.Sistema.NomeUtente) + "' AND gguidp='" + _VoceMenu.Modulo.GGUIDModulo + "' ORDER BY tid DESC"
            Dim Totale As DataTable = NT.Sistema.Tabella(sql)

            If Totale.Rows.Count > 0 Then
                Dim PU As String = Totale.Rows(0).Item("param")
                DashUtente = JsonConvert.DeserializeObject(Of JObject)(PU)

                ' The grid must be built before CaricaDashBoard, which fills Pannelli in index
                ' order.
                TipoGriglia = DashUtente.Item("GRIDTYPE").ToObject(Of Integer)

                CaricaDashBoard()

                For Each p As Panel In Pannelli
                    CType(p.Controls(0), IWidget).AggiornaDati("")
                Next
            Else

                ' With no so_dashboard row, the layout comes from the module's Parametri. An empty
                ' Parametri means the module has no dashboard at all yet.
                If _VoceMenu.Modulo.Parametri.Count = 0 Then
                    CreaPrimaDashBoard()
                Else

                    If _VoceMenu.Modulo.Parametri.ContainsKey("USERS") Then
                        Dim Users As JObject = CType(_VoceMenu.Modulo.Parametri("USERS"), JObject)
                        ' The user has no entry in USERS yet, so a source layout to copy is
                        ' searched for. The "*" template is tried first.
                        If IsNothing(DirectCast(Users(NT.Sistema.NomeUtente), JObject)) Then
                            Dim DSource As JObject = DirectCast(Users("*"), JObject)

                            If IsNothing(DSource) = True Then
                                ' so_localusers is scanned only when there is no "*" template.
                                Dim DT As DataTable = NT.Sistema.Tabella("SELECT * FROM so_localusers")

                                ' Each row for another user overwrites DSource, and the loop stops
                                ' early only on a user with an entry and admin = 1. If no admin
                                ' qualifies, DSource keeps whatever the last other user's lookup
                                ' returned, which may be Nothing or a non-admin's layout.
                                For Each dr As DataRow In DT.Rows
                                    If dr.Item("username") <> NT.Sistema.NomeUtente Then
                                        DSource = DirectCast(Users(dr.Item("username")), JObject)
                                        If IsNothing(DSource) = False AndAlso dr.Item("admin") = 1 Then
                                            Exit For
                                        End If
                                    End If
                                Next

                                ' Second pass, run only when DSource is still Nothing: takes the
                                ' first other user in table order who has any entry.
                                If IsNothing(DSource) = True Then
                                    For Each dr As DataRow In DT.Rows
                                        If dr.Item("username") <> NT.Sistema.NomeUtente Then
                                            DSource = DirectCast(Users(dr.Item("username")), JObject)
                                            If IsNothing(DSource) = False Then
                                                Exit For
                                            End If
                                        End If
                                    Next
                                End If
                            End If

                            If IsNothing(DSource) = True Then
                                ' Last lookup: a USERS key literally named "admin". Only the
                                ' Boolean result of TryGetValue is used.
                                If DirectCast(Users, JObject).TryGetValue("admin", Nothing) = True Then
                                    DSource = DirectCast(Users("admin"), JObject)
                                End If
                            End If

                            If IsNothing(DSource) = True Then
                                ' No source was found, so the user gets the built-in default
                                ' layout.
                                DirectCast(_VoceMenu.Modulo.Parametri("USERS"), JObject).Add(NT.Sistema.NomeUtente, CreaDashBoardDefault)
                            Else

                                ' DeepClone gives the new user an independent copy, so later
                                ' changes to this user's layout do not alter the source entry in
                                ' the same tree.
                                DirectCast(_VoceMenu.Modulo.Parametri("USERS"), JObject).Add(NT.Sistema.NomeUtente, DirectCast(DSource, JToken).DeepClone)
                            End If

                            ' The updated Parametri, now including the new user's entry, is
                            ' written back to so_forms. No so_dashboard row is created on this
                            ' path; SalvaDashBoard creates it on the first save.
                            Dim PU As String = JsonConvert.SerializeObject(_VoceMenu.Modulo.Parametri)
                            If NT.Sistema.EseguiSQL("UPDATE so_forms SET tid=" & NT.NTID & ",ut='" & NT.CONVAP(NT.Sistema.NomeUtente) & "',[param]='" & NT.CONVAP(PU) & "' WHERE gguid='" & _VoceMenu.Modulo.GGUIDModulo & "'", Errore, "280", False) = False Then
                                FM.VisualizzaErrore(Errore.MessaggioErrore)
                            End If

                        End If
                    Else
                        ' dash non valida
                        _VoceMenu.Modulo.Parametri.Clear()
                        ' A non-empty Parametri without USERS is wiped and seeded as if the module
                        ' were new.
                        CreaPrimaDashBoard()
                    End If

                End If

                ' DashUtente now points at the live entry inside Parametri, not a copy. Since
                ' CaricaDashBoard hands widgets their PARAM objects from it, widget changes to
                ' those objects also change Parametri until SalvaDashBoard replaces the entry.
                DashUtente = _VoceMenu.Modulo.Parametri("USERS")(NT.Sistema.NomeUtente)

                TipoGriglia = DashUtente.Item("GRIDTYPE").ToObject(Of Integer)

                CaricaDashBoard()

                For Each p As Panel In Pannelli
                    CType(p.Controls(0), IWidget).AggiornaDati("")
                Next
            End If
        End Set
        Get
            Return _VoceMenu
        End Get
    End Property

    ''' <summary>
    ''' Fills each panel from the WIDGET array of DashUtente by index, puts an empty widget in
    ''' panels with no entry, then refreshes every widget. Callers set TipoGriglia first so Pannelli
    ''' holds the panels of the current shape.
    ''' </summary>
    Private Sub CaricaDashBoard()
        For Each p As Panel In Pannelli
            ' Before a panel's widget is replaced, its unsaved text can be written out. Note
            ' widgets ask the user first, while text widgets write to their own path without
            ' asking.
            If p.Controls.Count > 0 Then

                Dim I As IWidget = p.Controls(0)
                If TypeOf (I) Is CDNote Then
                    Dim T As CDNote = I
                    ' The note's label text is shown in brackets in the question. Only a Si answer
                    ' opens the save dialog.
                    If NT.CBOX(NT.TR("SAVENOTE?") + " (" + T.LabelControl1.Text + ")", FMessaggio.TipoPulsanti.SINO, FMessaggio.TipoIcona.Domanda, "OK") = FMessaggio.TipoMessaggio.Si Then
                        Dim path As New SaveFileDialog()
                        path.Filter = NT.TR("FILETYPETXT")
                        path.CheckPathExists = True

                        Dim result As DialogResult = path.ShowDialog()

                        ' Writes only when the dialog returned OK and a file name was chosen. And
                        ' evaluates both tests.
                        If path.FileName <> "" And result = DialogResult.OK Then
                            System.IO.File.WriteAllText(path.FileName, T.MemoEdit1.Text)
                        End If
                    End If
                End If

                ' A CDTesto with a non-empty Percorso has its memo text written straight to that
                ' path.
                If TypeOf (I) Is CDTesto Then
                    Dim T As CDTesto = I
                    If T.Percorso <> "" Then
                        System.IO.File.WriteAllText(T.Percorso, T.MemoEdit1.Text)
                    End If
                End If

            End If
        Next

        ' Counts panels filled from saved entries. It is also the first index left for empty
        ' placeholders.
        Dim idx As Integer = 0

        For Each W As JObject In DashUtente.Item("WIDGET")
            ' Entries beyond the panel count are skipped. Going from shape 4 (four widgets) to
            ' shape 8 (three panels) drops entry 3, and the SalvaDashBoard call that follows in
            ' PremoBottonePOP writes only three entries, so that widget is gone from the saved
            ' layout.
            If idx <= Pannelli.Count - 1 Then
                Dim NW As IWidget = Nothing

                ' Maps each stored TYPE number to its widget class, one Case per TipoWidget
                ' member.
                Select Case W.Item("TYPE").ToObject(Of TipoWidget)
                    Case TipoWidget.Pulsanti
                        NW = New CDPulsanti
                    Case TipoWidget.Nessuno
                        NW = New CDVuoto
                    Case TipoWidget.TabellaRiepilogativa
                        NW = New CDTabellaRiassunto
                    Case TipoWidget.TabellaGenerica
                        NW = New CDTabella
                    Case TipoWidget.Promemoria
                        NW = New CDPromemoria
                    Case TipoWidget.GraficoLinea
                        NW = New CDGraficoLinea
                    Case TipoWidget.GraficoIstogramma
                        NW = New CDGraficoIstogramma
                    Case TipoWidget.Note
                        NW = New CDNote
                    Case TipoWidget.Testo
                        NW = New CDTesto
                    Case TipoWidget.ObbiettivoRotondo
                        NW = New CDObbiettivoR
                    Case TipoWidget.GraficoTorta
                        NW = New CDGraficoTorta
                    Case TipoWidget.Indicatore
                        NW = New CDIndicatore
                End Select

                NW.VisualizzaBordo = False

                ' A missing or non-object PARAM gives the widget an empty JObject. An object PARAM
                ' is passed by reference, so the widget works on the same object held in
                ' DashUtente.
                If TypeOf (W.Item("PARAM")) Is JObject Then
                    NW.Parametri = DirectCast(W.Item("PARAM"), JObject)
                Else
                    NW.Parametri = New JObject
                End If

                ' The panel is cleared first so the new widget is Controls(0), which
                ' SalvaDashBoard and AggiornaDati read.
                Pannelli(idx).Controls.Clear()
                Pannelli(idx).Controls.Add(NW)
                NW.TagC = Pannelli(idx)
                NW.Padre = Me
                NW.DockC = DockStyle.Fill

                idx += 1
            End If
        Next

        ' Shortfall case: three saved entries on shape 12 (nine panels) leave panels 3 to 8 with a
        ' CDVuoto each, so every panel has a widget.
        If idx < Pannelli.Count Then
            For x = idx To Pannelli.Count - 1
                Dim NW As New CDVuoto

                Pannelli(x).Controls.Clear()
                Pannelli(x).Controls.Add(NW)
                NW.Tag = Pannelli(x)
                NW.Padre = Me
                NW.Dock = DockStyle.Fill
            Next
        End If

        ' Every widget, including the placeholders, is refreshed with an empty table name.
        For Each p As Panel In Pannelli
            CType(p.Controls(0), IWidget).AggiornaDati("")
        Next
    End Sub

    ''' <summary>
    ''' Rebuilds the layout from the panels now shown and stores it under NomeUtente in USERS;
    ''' passing "*" sets the template for new users. Parametri is serialised before and after, and
    ''' so_forms is written only when SalvaInDataBase is True and the text has changed. Any
    ''' exception is shown as an error message.
    ''' </summary>
    Public Sub SalvaDashBoard(NomeUtente As String, SalvaInDataBase As Boolean)
        Try
            ' Snapshot taken before any change. It is compared with PU2 below to decide whether
            ' so_forms needs writing.
            Dim PU As String = JsonConvert.SerializeObject(_VoceMenu.Modulo.Parametri)
            Dim Users As New JObject

            If _VoceMenu.Modulo.Parametri.ContainsKey("USERS") Then
                ' Users is the same object stored under USERS, so the Remove acts on Parametri
                ' directly. The old entry is removed because JObject.Add throws on an existing
                ' key.
                Users = _VoceMenu.Modulo.Parametri("USERS")
                Users.Remove(NomeUtente)
            End If

            Dim NewDU As New JObject

            NewDU.Add("GRIDTYPE", _TipoGriglia)

            Dim Array As New JArray

            For Each p As Panel In Pannelli
                ' Reads the single widget at Controls(0) of each panel, in Pannelli order, so
                ' entry i of the saved array matches panel i on the next load.
                Dim W As IWidget = p.Controls(0)
                Dim NwDU As New JObject

                NwDU.Add("TYPE", W.TipoWidget)
                ' The widget's current Parametri is stored as PARAM. The widget's TipoWidget value
                ' becomes TYPE, which CaricaDashBoard maps back to a class.
                NwDU.Add("PARAM", W.Parametri)

                Array.Add(NwDU)

                ' Text widgets with a Percorso also have their memo text written to that file on
                ' every save.
                If TypeOf (W) Is CDTesto Then
                    Dim T As CDTesto = W

                    If T.Percorso <> "" Then
                        System.IO.File.WriteAllText(T.Percorso, T.MemoEdit1.Text)
                    End If
                End If
            Next

            NewDU.Add("WIDGET", Array)

            DashUtente = NewDU

            Users.Add(NomeUtente, NewDU)

            ' A count of 1 means this layout is now the only entry, so it also becomes the "*"
            ' template that VoceMenu copies for users without an entry.
            If Users.Count = 1 Then
                Users.Add("*", NewDU)
            End If

            ' Removed and added again because JObject.Add throws when USERS is already present.
            _VoceMenu.Modulo.Parametri.Remove("USERS")
            _VoceMenu.Modulo.Parametri.Add("USERS", Users)
            Dim PU2 As String = JsonConvert.SerializeObject(_VoceMenu.Modulo.Parametri)

            ' And evaluates both sides. The database is touched only when asked and when the
            ' serialized Parametri actually changed.
            If SalvaInDataBase And PU <> PU2 Then

                If NT.Sistema.EseguiSQL("UPDATE so_forms SET tid=" & NT.NTID & ",ut='" & NT.CONVAP(NT.Sistema.NomeUtente) & "',[param]='" & NT.CONVAP(PU2) & "' WHERE gguid='" & _VoceMenu.Modulo.GGUIDModulo & "'", Errore, "281", False) = False Then
                    FM.VisualizzaErrore(Errore.MessaggioErrore)
                End If

                ' When FM.PaginaOpzioni is set, CaricaModuli is called on its CEditorModuli1 after
                ' the so_forms write, and any failure is shown.
                If IsNothing(FM.PaginaOpzioni) = False Then
                    If FM.PaginaOpzioni.CEditorModuli1.CaricaModuli(Errore) = False Then
                        FM.VisualizzaErrore(Errore.MessaggioErrore)
                    End If
                End If

            End If

            ' Runs whatever SalvaInDataBase is. SalvaDUtente keys the row by the logged-in user,
            ' so calling with "*" also writes the shown layout as that user's own so_dashboard
            ' row.
            If SalvaDUtente(DashUtente, Errore) = False Then
                FM.VisualizzaErrore(Errore.MessaggioErrore)
            End If

        Catch ex As Exception
            FM.VisualizzaErrore(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Each menu item's Tag is an object array built in CreaMenuWidget. Index 0 is the action key,
    ''' and index 1, when present, is the target panel or widget. A key matching no Case does
    ''' nothing.
    ''' </summary>
    Public Sub PremoBottonePOP(sender As Object, e As ItemClickEventArgs) Implements IPagina.PremoBottonePOP
        Select Case e.Item.Tag(0)
            Case "DEFAULT"
                ' Stores the layout now shown as the "*" template in USERS, which VoceMenu copies
                ' for users who have no entry yet.
                SalvaDashBoard("*", True)
                FM.VisualizzaConferma(NT.TR("DASHIMPDEFNEWUSERS"))

            Case "NESSUNWIDGET"
                ' Every widget-type case follows this pattern: empty the panel, add a new widget
                ' with an empty Parametri, link it to the panel and to this page, then save. The
                ' old widget and its settings are dropped from the saved layout.
                Dim P As Panel = e.Item.Tag(1)
                P.Controls.Clear()
                Dim W As New CDVuoto
                W.Parametri = New JObject
                P.Controls.Add(W)
                W.Tag = P
                W.Padre = Me
                W.Dock = DockStyle.Fill
                SalvaDashBoard(NT.Sistema.NomeUtente, True)

            Case "NOTEWIDGET"
                Dim P As Panel = e.Item.Tag(1)
                P.Controls.Clear()
                Dim W As New CDNote
                W.Parametri = New JObject
                P.Controls.Add(W)
                W.Tag = P
                W.Padre = Me
                W.Dock = DockStyle.Fill
                SalvaDashBoard(NT.Sistema.NomeUtente, True)

            Case "TESTOWIDGET"
                Dim P As Panel = e.Item.Tag(1)
                P.Controls.Clear()
                Dim W As New CDTesto
                W.Parametri = New JObject
                P.Controls.Add(W)
                W.Tag = P
                W.Padre = Me
                W.Dock = DockStyle.Fill
                SalvaDashBoard(NT.Sistema.NomeUtente, True)

            Case "OBBIETTIVOAWIDGET"
                Dim P As Panel = e.Item.Tag(1)
                P.Controls.Clear()
                Dim W As New CDObbiettivoR
                W.Parametri = New JObject
                P.Controls.Add(W)
                W.Tag = P
                W.Padre = Me
                W.Dock = DockStyle.Fill
                SalvaDashBoard(NT.Sistema.NomeUtente, True)

            Case "BOTTONI"
                Dim P As Panel = e.Item.Tag(1)
                P.Controls.Clear()
                Dim W As New CDPulsanti
                W.Parametri = New JObject
                P.Controls.Add(W)
                W.Tag = P
                W.Padre = Me
                W.Dock = DockStyle.Fill
                SalvaDashBoard(NT.Sistema.NomeUtente, True)

            Case "TABELLAGEN"
                Dim P As Panel = e.Item.Tag(1)
                P.Controls.Clear()
                Dim W As New CDTabella
                W.Parametri = New JObject
                P.Controls.Add(W)
                W.Tag = P
                W.Padre = Me
                W.Dock = DockStyle.Fill
                SalvaDashBoard(NT.Sistema.NomeUtente, True)

            Case "TABELLARIEPI"
                Dim P As Panel = e.Item.Tag(1)
                P.Controls.Clear()
                Dim W As New CDTabellaRiassunto
                W.Parametri = New JObject
                P.Controls.Add(W)
                W.Tag = P
                W.Padre = Me
                W.Dock = DockStyle.Fill
                SalvaDashBoard(NT.Sistema.NomeUtente, True)

            Case "PROMEMORIA"
                Dim P As Panel = e.Item.Tag(1)
                P.Controls.Clear()
                Dim W As New CDPromemoria
                W.Parametri = New JObject
                P.Controls.Add(W)
                W.Tag = P
                W.Padre = Me
                W.Dock = DockStyle.Fill
                SalvaDashBoard(NT.Sistema.NomeUtente, True)
                ' This case also refreshes the new widget after saving.
                W.AggiornaDati("")

            Case "GRAFICOWIDGET"
                Dim P As Panel = e.Item.Tag(1)
                P.Controls.Clear()
                Dim W As New CDGraficoLinea
                W.Parametri = New JObject
                P.Controls.Add(W)
                W.Tag = P
                W.Padre = Me
                W.Dock = DockStyle.Fill
                SalvaDashBoard(NT.Sistema.NomeUtente, True)

            Case "ISTOGRAMMAWIDGET"
                Dim P As Panel = e.Item.Tag(1)
                P.Controls.Clear()
                Dim W As New CDGraficoIstogramma
                W.Parametri = New JObject
                P.Controls.Add(W)
                W.Tag = P
                W.Padre = Me
                W.Dock = DockStyle.Fill
                SalvaDashBoard(NT.Sistema.NomeUtente, True)

            Case "TORTAWIDGET"
                Dim P As Panel = e.Item.Tag(1)
                P.Controls.Clear()
                Dim W As New CDGraficoTorta
                W.Parametri = New JObject
                P.Controls.Add(W)
                W.Tag = P
                W.Padre = Me
                W.Dock = DockStyle.Fill
                SalvaDashBoard(NT.Sistema.NomeUtente, True)

            Case "INDICATOREWIDGET"
                Dim P As Panel = e.Item.Tag(1)
                P.Controls.Clear()
                Dim W As New CDIndicatore
                W.Parametri = New JObject
                P.Controls.Add(W)
                W.Tag = P
                W.Padre = Me
                W.Dock = DockStyle.Fill
                SalvaDashBoard(NT.Sistema.NomeUtente, True)

            Case "PARAMETRI"
                ' Here Tag(1) is the widget itself, not its panel. Its new parameters are saved
                ' right after ImpostaParametri returns.
                Dim IW As IWidget = e.Item.Tag(1)
                IW.ImpostaParametri()
                SalvaDashBoard(NT.Sistema.NomeUtente, True)

            Case "1Q"
                ' Every grid case does the same three steps in this order: rebuild empty panels
                ' for the new shape, refill them from the last saved DashUtente, then save so
                ' GRIDTYPE and any dropped entries are persisted.
                TipoGriglia = 1
                CaricaDashBoard()
                SalvaDashBoard(NT.Sistema.NomeUtente, True)

            Case "2Q"
                TipoGriglia = 2
                CaricaDashBoard()
                SalvaDashBoard(NT.Sistema.NomeUtente, True)

            Case "3Q"
                TipoGriglia = 3
                CaricaDashBoard()
                SalvaDashBoard(NT.Sistema.NomeUtente, True)

            Case "4Q"
                TipoGriglia = 4
                CaricaDashBoard()
                SalvaDashBoard(NT.Sistema.NomeUtente, True)

            Case "5Q"
                TipoGriglia = 5
                CaricaDashBoard()
                SalvaDashBoard(NT.Sistema.NomeUtente, True)

            Case "6Q"
                TipoGriglia = 6
                CaricaDashBoard()
                SalvaDashBoard(NT.Sistema.NomeUtente, True)

            Case "7Q"
                TipoGriglia = 7
                CaricaDashBoard()
                SalvaDashBoard(NT.Sistema.NomeUtente, True)

            Case "8Q"
                TipoGriglia = 8
                CaricaDashBoard()
                SalvaDashBoard(NT.Sistema.NomeUtente, True)

            Case "9Q"
                TipoGriglia = 9
                CaricaDashBoard()
                SalvaDashBoard(NT.Sistema.NomeUtente, True)

            Case "10Q"
                TipoGriglia = 10
                CaricaDashBoard()
                SalvaDashBoard(NT.Sistema.NomeUtente, True)

            Case "11Q"
                TipoGriglia = 11
                CaricaDashBoard()
                SalvaDashBoard(NT.Sistema.NomeUtente, True)

            Case "12Q"
                TipoGriglia = 12
                CaricaDashBoard()
                SalvaDashBoard(NT.Sistema.NomeUtente, True)

            Case "13Q"
                TipoGriglia = 13
                CaricaDashBoard()
                SalvaDashBoard(NT.Sistema.NomeUtente, True)

            Case "14Q"
                TipoGriglia = 14
                CaricaDashBoard()
                SalvaDashBoard(NT.Sistema.NomeUtente, True)

            Case "15Q"
                TipoGriglia = 15
                CaricaDashBoard()
                SalvaDashBoard(NT.Sistema.NomeUtente, True)

            Case "16Q"
                TipoGriglia = 16
                CaricaDashBoard()
                SalvaDashBoard(NT.Sistema.NomeUtente, True)

        End Select
    End Sub

    ''' <summary>
    ''' Builds the popup for one widget: a parameters item, a submenu to swap the widget type, a
    ''' submenu of grid shapes and, for administrators, the default-template item. Every item's Tag
    ''' key has to match a Case in PremoBottonePOP, which each item is wired to.
    ''' </summary>
    Public Sub CreaMenuWidget(Widget As IWidget, Pannello As Panel)
        ' The widget goes into the Tag so PremoBottonePOP can call ImpostaParametri on it
        ' directly.
        Dim VM As BarItem = FM.AggiungiVocePopMenu(NT.TR("PARAMWIDGET"), New Object() {"PARAMETRI", Widget}, My.Resources.Resources.equipment32, True)
        AddHandler VM.ItemClick, AddressOf PremoBottonePOP

        Dim CW As New List(Of BarItem)

        ' Type items carry the panel at index 1, which is the one PremoBottonePOP reads, and the
        ' widget at index 2.
        VM = FM.AggiungiVocePopMenu(NT.TR("NOTHINGA"), New Object() {"NESSUNWIDGET", Pannello, Widget}, My.Resources.Resources.check_box_empty32, False)
        AddHandler VM.ItemClick, AddressOf PremoBottonePOP
        CW.Add(VM)

        VM = FM.AggiungiVocePopMenu(NT.TR("NOTE"), New Object() {"NOTEWIDGET", Pannello, Widget}, My.Resources.Resources.notepad32, False)
        AddHandler VM.ItemClick, AddressOf PremoBottonePOP
        CW.Add(VM)

        VM = FM.AggiungiVocePopMenu(NT.TR("TEXT"), New Object() {"TESTOWIDGET", Pannello, Widget}, My.Resources.Resources.document32, False)
        AddHandler VM.ItemClick, AddressOf PremoBottonePOP
        CW.Add(VM)

        VM = FM.AggiungiVocePopMenu(NT.TR("CHART"), New Object() {"GRAFICOWIDGET", Pannello, Widget}, My.Resources.Resources.diagram32, False)
        AddHandler VM.ItemClick, AddressOf PremoBottonePOP
        CW.Add(VM)

        VM = FM.AggiungiVocePopMenu(NT.TR("CHARTPIE"), New Object() {"TORTAWIDGET", Pannello, Widget}, My.Resources.Resources.piechart32, False)
        AddHandler VM.ItemClick, AddressOf PremoBottonePOP
        CW.Add(VM)

        VM = FM.AggiungiVocePopMenu(NT.TR("CHARTHISTOGRAM"), New Object() {"ISTOGRAMMAWIDGET", Pannello, Widget}, My.Resources.Resources.istogramma32, False)
        AddHandler VM.ItemClick, AddressOf PremoBottonePOP
        CW.Add(VM)

        VM = FM.AggiungiVocePopMenu(NT.TR("VALUEGOAL"), New Object() {"OBBIETTIVOAWIDGET", Pannello, Widget}, My.Resources.Resources.target24, False)
        AddHandler VM.ItemClick, AddressOf PremoBottonePOP
        CW.Add(VM)

        VM = FM.AggiungiVocePopMenu(NT.TR("INDICATOR"), New Object() {"INDICATOREWIDGET", Pannello, Widget}, My.Resources.Resources.indicatore32, False)
        AddHandler VM.ItemClick, AddressOf PremoBottonePOP
        CW.Add(VM)

        VM = FM.AggiungiVocePopMenu(NT.TR("SUMMARYTABLE"), New Object() {"TABELLARIEPI", Pannello, Widget}, My.Resources.Resources.table32, False)
        AddHandler VM.ItemClick, AddressOf PremoBottonePOP
        CW.Add(VM)

        VM = FM.AggiungiVocePopMenu(NT.TR("REMINDER"), New Object() {"PROMEMORIA", Pannello, Widget}, My.Resources.Resources.bell32, False)
        AddHandler VM.ItemClick, AddressOf PremoBottonePOP
        CW.Add(VM)

        VM = FM.AggiungiVocePopMenu(NT.TR("TABLE"), New Object() {"TABELLAGEN", Pannello, Widget}, My.Resources.Resources.table32, False)
        AddHandler VM.ItemClick, AddressOf PremoBottonePOP
        CW.Add(VM)

        VM = FM.AggiungiVocePopMenu(NT.TR("BUTTONS"), New Object() {"BOTTONI", Pannello, Widget}, My.Resources.Resources.button32, False)
        AddHandler VM.ItemClick, AddressOf PremoBottonePOP
        CW.Add(VM)

        FM.AggiungiMenuPopMenu(NT.TR("TYPE"), My.Resources.Resources.dash32, CW, True)

        ' Grid shapes are grouped by panel count: 1SQUARE→1, 2SQUARE→2 and 3, 3SQUARE→8 and 9,
        ' 4SQUARE→4 to 7, 5SQUARE→10, 11 and 13 to 16, 9SQUARE→12.
        Dim LFF As New List(Of BarItem)

        VM = FM.AggiungiVocePopMenu(NT.TR("1SQUARE"), New Object() {"1Q"}, My.Resources.Resources.dash1, False)
        AddHandler VM.ItemClick, AddressOf PremoBottonePOP
        LFF.Add(VM)

        Dim LF1 As New List(Of BarItem)

        VM = FM.AggiungiVocePopMenu("", New Object() {"2Q"}, My.Resources.Resources.dash2, False)
        AddHandler VM.ItemClick, AddressOf PremoBottonePOP
        LF1.Add(VM)

        VM = FM.AggiungiVocePopMenu("", New Object() {"3Q"}, My.Resources.Resources.dash3, False)
        AddHandler VM.ItemClick, AddressOf PremoBottonePOP
        LF1.Add(VM)

        Dim SM As BarItem = FM.AggiungiMenuPopMenu(NT.TR("2SQUARE"), My.Resources.Resources.dash2, LF1, False)
        LFF.Add(SM)

        Dim LF3 As New List(Of BarItem)

        VM = FM.AggiungiVocePopMenu("", New Object() {"8Q"}, My.Resources.Resources.dash8, False)
        AddHandler VM.ItemClick, AddressOf PremoBottonePOP
        LF3.Add(VM)

        VM = FM.AggiungiVocePopMenu("", New Object() {"9Q"}, My.Resources.Resources.dash9, False)
        AddHandler VM.ItemClick, AddressOf PremoBottonePOP
        LF3.Add(VM)

        Dim SM2 As BarItem = FM.AggiungiMenuPopMenu(NT.TR("3SQUARE"), My.Resources.Resources.dash8, LF3, False)
        LFF.Add(SM2)

        Dim LF2 As New List(Of BarItem)

        VM = FM.AggiungiVocePopMenu("", New Object() {"4Q"}, My.Resources.Resources.dash4, False)
        AddHandler VM.ItemClick, AddressOf PremoBottonePOP
        LF2.Add(VM)

        VM = FM.AggiungiVocePopMenu("", New Object() {"5Q"}, My.Resources.Resources.dash5, False)
        AddHandler VM.ItemClick, AddressOf PremoBottonePOP
        LF2.Add(VM)

        VM = FM.AggiungiVocePopMenu("", New Object() {"6Q"}, My.Resources.Resources.dash6, False)
        AddHandler VM.ItemClick, AddressOf PremoBottonePOP
        LF2.Add(VM)

        VM = FM.AggiungiVocePopMenu("", New Object() {"7Q"}, My.Resources.Resources.dash7, False)
        AddHandler VM.ItemClick, AddressOf PremoBottonePOP
        LF2.Add(VM)

        Dim SM1 As BarItem = FM.AggiungiMenuPopMenu(NT.TR("4SQUARE"), My.Resources.Resources.dash4, LF2, False)
        LFF.Add(SM1)

        Dim LF4 As New List(Of BarItem)

        VM = FM.AggiungiVocePopMenu("", New Object() {"10Q"}, My.Resources.Resources.dash10, False)
        AddHandler VM.ItemClick, AddressOf PremoBottonePOP
        LF4.Add(VM)

        VM = FM.AggiungiVocePopMenu("", New Object() {"11Q"}, My.Resources.Resources.dash11, False)
        AddHandler VM.ItemClick, AddressOf PremoBottonePOP
        LF4.Add(VM)

        VM = FM.AggiungiVocePopMenu("", New Object() {"13Q"}, My.Resources.Resources.dash13, False)
        AddHandler VM.ItemClick, AddressOf PremoBottonePOP
        LF4.Add(VM)

        VM = FM.AggiungiVocePopMenu("", New Object() {"14Q"}, My.Resources.Resources.dash14, False)
        AddHandler VM.ItemClick, AddressOf PremoBottonePOP
        LF4.Add(VM)

        VM = FM.AggiungiVocePopMenu("", New Object() {"15Q"}, My.Resources.Resources.dash15, False)
        AddHandler VM.ItemClick, AddressOf PremoBottonePOP
        LF4.Add(VM)

        VM = FM.AggiungiVocePopMenu("", New Object() {"16Q"}, My.Resources.Resources.dash16, False)
        AddHandler VM.ItemClick, AddressOf PremoBottonePOP
        LF4.Add(VM)

        Dim SM5 As BarItem = FM.AggiungiMenuPopMenu(NT.TR("5SQUARE"), My.Resources.Resources.dash10, LF4, False)
        LFF.Add(SM5)

        Dim LF5 As New List(Of BarItem)
        VM = FM.AggiungiVocePopMenu("", New Object() {"12Q"}, My.Resources.Resources.dash12, False)
        AddHandler VM.ItemClick, AddressOf PremoBottonePOP
        LF5.Add(VM)

        Dim SM3 As BarItem = FM.AggiungiMenuPopMenu(NT.TR("9SQUARE"), My.Resources.Resources.dash12, LF5, False)
        LFF.Add(SM3)

        FM.AggiungiMenuPopMenu(NT.TR("GRIDSHAPE"), My.Resources.Resources.gridw32, LFF, True)

        ' Only administrators get the item that saves the current layout as the "*" template.
        If NT.Sistema.Amministratore = True Then
            VM = FM.AggiungiVocePopMenu(NT.TR("SETDEFDASHBOARD"), New Object() {"DEFAULT"}, My.Resources.Resources.flag32, True)
            AddHandler VM.ItemClick, AddressOf PremoBottonePOP
        End If

        ' Control.MousePosition is in screen coordinates, so the popup opens at the cursor.
        FM.PM.AddItems(FM.BottoniMenuPop.ToArray)
        FM.PM.ShowPopup(Control.MousePosition)
    End Sub

    ''' <summary>
    ''' The SQL text is ignored and True is always returned.
    ''' </summary>
    Public Function CaricaDati(StringaSQL As String, ByRef errore As CPocketSell.CErrore) As Boolean Implements IPagina.CaricaDati
        Return True
    End Function

    ''' <summary>
    ''' Passes the table name to every widget. An exception from one widget stops the loop, so later
    ''' widgets are not refreshed, and the message is shown.
    ''' </summary>
    Public Sub AggiornaDati(NomeTabella As String)
        Try
            For Each p As Panel In Pannelli
                CType(p.Controls(0), IWidget).AggiornaDati(NomeTabella)
            Next
        Catch ex As Exception
            FM.VisualizzaErrore(ex.Message)
        End Try
    End Sub

End Class
