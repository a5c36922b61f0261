''' <summary>
''' Stacks the cell's IECampo controls vertically inside TableLayoutPanel2, one row style per
''' control, and gives each control margins that double on the outer edges of the whole grid.
''' Allinea relies on Controlli, Riga and IndiceColonna already being set, since it reads the row
''' index, the parent tab's row count and the row layout's column count. A left click on PictureBox3
''' opens the Dettaglio cell menu, and a right click opens a row-editing dropdown.
''' </summary>
Friend Class CECella
    Public Controlli As New List(Of IECampo)
    Public Dettaglio As CEDettaglio = Nothing
    Public Riga As CERiga = Nothing
    ''' <summary>
    ''' The getter reads only TableLayoutPanel1, while the setter keeps both panels the same colour.
    ''' </summary>
    Public Property ColoreSfondo As Color
        Get
            Return TableLayoutPanel1.BackColor
        End Get
        Set(value As Color)
            TableLayoutPanel1.BackColor = value
            TableLayoutPanel2.BackColor = value
        End Set
    End Property
    Public Property TabPadre As CEDettaglio.CETab
    Public Property LAPadre As TableLayoutPanel = Nothing
    Public Property IndiceColonna As Integer = 0
    Public Sub Allinea()
        If Controlli.Count = 0 Then Exit Sub
        Dim gap As Integer = GapControlloH * 2
        Dim hcontrollo As Single = (Me.Height / Controlli.Count) - GapControlloH - ((GapControlloH * 2) / Controlli.Count)
        ' Row styles and the row count are reset on each call, so repeated alignment does not pile
        ' up extra rows.
        TableLayoutPanel2.RowStyles.Clear()
        TableLayoutPanel2.RowCount = 0
        For Each ctrl As IECampo In Controlli
            Dim index As Integer = 0
            ' A height of -1 gives a percent row that shares the leftover space; any other value
            ' is a fixed pixel height.
            If ctrl.AltezzaControllo <> -1 Then
                index = TableLayoutPanel2.RowStyles.Add(New RowStyle(SizeType.Absolute, ctrl.AltezzaControllo))
            Else
                index = TableLayoutPanel2.RowStyles.Add(New RowStyle(SizeType.Percent, 100))
            End If

            TableLayoutPanel2.RowCount += 1
            TableLayoutPanel2.Controls.Add(ctrl, 0, index)
            Dim retop As Integer = GapControlloH
            Dim rebottom As Integer = GapControlloH
            Dim reright As Integer = GapControlloW
            Dim releft As Integer = GapControlloW
            If ctrl.Cella.Riga.IndiceRiga = 0 And ctrl.Equals(Controlli(0)) Then
                retop = GapControlloH * 2
            End If
            ' A row with no parent tab counts as the last row, so, with GapControlloH = 3, every
            ' control gets a bottom margin of 6.
            If Not IsNothing(ctrl.Cella.Riga.TABPadre) Then
                If ctrl.Cella.Riga.IndiceRiga = ctrl.Cella.Riga.TABPadre.Righe.Count - 1 And ctrl.Equals(Controlli(Controlli.Count - 1)) Then
                    rebottom = GapControlloH * 2
                End If
            Else
                rebottom = GapControlloH * 2
            End If
            If ctrl.Cella.IndiceColonna = 0 Then
                releft = GapControlloW * 2
            End If
            ' In a single-column row, IndiceColonna 0 is both first and last, so the left and
            ' right margins are both doubled.
            If ctrl.Cella.IndiceColonna = ctrl.Cella.Riga.LA.ColumnCount - 1 Then
                reright = GapControlloW * 2
            End If

            ctrl.Margini = New Padding(releft, retop, reright, rebottom)
            ctrl.DockC = System.Windows.Forms.DockStyle.Fill
            ctrl.Ridimensiona()
        Next
    End Sub
    Private Sub PictureBox3_MouseDown(sender As Object, e As MouseEventArgs) Handles PictureBox3.MouseDown
        If e.Button = Windows.Forms.MouseButtons.Left Then
            Dettaglio.CreaMenuCella(Me)
        End If
        If e.Button = Windows.Forms.MouseButtons.Right Then
            Dim be As New CBoxEditaRiga
            be.Cella = Me
            Dim arrow_dropdown As New ToolStripDropDown()
            arrow_dropdown.BackColor = Color.White
            be.Contenitore = arrow_dropdown
            Dim gc_host = New ToolStripControlHost(be)
            arrow_dropdown.Items.Add(gc_host)
            ' Subtracting the box width opens the dropdown to the left of the cursor.
            be.Contenitore.Show(New Point(MousePosition.X - be.Width, Windows.Forms.Control.MousePosition.Y))
        End If

    End Sub

End Class
