Partial Class CCella

    Private _TABPadre As CDettaglio.CTab = Nothing
    ''' <summary>
    ''' Fields that Allinea places one per table row, in list order; an AltezzaControllo of -1 means
    ''' the field's row shares the leftover height.
    ''' </summary>
    Public Controlli As New List(Of IControlloCampo)
    Public Dettaglio As CDettaglio = Nothing
    Public Riga As CRiga = Nothing
    Private _LAPadre As TableLayoutPanel = Nothing
    Private _IndiceColonna As Integer = 0
#Region "Proprieta"

    Public Property TABPadre As CDettaglio.CTab
        Get
            Return _TABPadre
        End Get
        Set(value As CDettaglio.CTab)
            _TABPadre = value
        End Set
    End Property

    ''' <summary>
    ''' Reads and writes the colour of the inner table, not the control's own BackColor, because the
    ''' docked table covers the whole cell.
    ''' </summary>
    Public Property ColoreSfondo As Color
        Get
            Return Me.TableLayoutPanel2.BackColor
        End Get
        Set(value As Color)
            Me.TableLayoutPanel2.BackColor = value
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


    ''' <summary>
    ''' Allinea compares this with zero and with the row layout's last column index to widen the
    ''' side margins.
    ''' </summary>
    Public Property IndiceColonna As Integer
        Get
            Return _IndiceColonna
        End Get
        Set(value As Integer)
            _IndiceColonna = value
        End Set
    End Property
#End Region

    ''' <summary>
    ''' Rebuilds the rows from Controlli and docks each field in its own row, with margins of
    ''' GapControlloH above and below and GapControlloW at the sides, doubled where the field meets
    ''' an outer edge of the table.
    ''' </summary>
    Public Sub Allinea()
        ' With no fields, the existing rows and controls are left as they are.
        If Me.Controlli.Count = 0 Then
            Exit Sub
        End If
        Dim AltezzaTotControlli As Integer = 0
        Dim GapTotControlli As Integer = MMain.GapControlloH * 2

        Dim AltezzaMedia As Single = CSng(((Me.Height / Me.Controlli.Count) - (MMain.GapControlloH)) - ((MMain.GapControlloH * 2) / Me.Controlli.Count))
        ' Styles and count are reset so that each call rebuilds the rows from scratch.
        TableLayoutPanel2.RowStyles.Clear()
        TableLayoutPanel2.RowCount = 0
        For Each ctrl In Me.Controlli
            Dim IndiceStyle As Integer = 0
            If ctrl.AltezzaControllo <> -1 Then
                ' The index that RowStyles.Add returns is the row the control goes into. Example:
                ' heights 30, -1 and -1 in an 88-high cell give a 30-pixel row and two Percent 100
                ' rows that split the remaining 58 equally.
                IndiceStyle = TableLayoutPanel2.RowStyles.Add(New RowStyle(SizeType.Absolute, ctrl.AltezzaControllo))
            Else
                IndiceStyle = TableLayoutPanel2.RowStyles.Add(New RowStyle(SizeType.Percent, 100))
            End If
            TableLayoutPanel2.RowCount += 1
            TableLayoutPanel2.Controls.Add(ctrl, 0, IndiceStyle)
            Dim GapAlto As Integer = MMain.GapControlloH
            Dim GapBasso As Integer = MMain.GapControlloH
            Dim GapDx As Integer = MMain.GapControlloW
            Dim GapSx As Integer = MMain.GapControlloW
            ' The top margin doubles only for the first field of the row whose index is 0.
            If ctrl.Cella.Riga.IndiceRiga = 0 And ctrl.Equals(Me.Controlli(0)) Then
                GapAlto = MMain.GapControlloH * 2
            End If

            ' With no parent tab, every field gets the doubled bottom margin; with one, only the
            ' last field of the tab's last row does.
            If Not IsNothing(ctrl.Cella.Riga.TABPadre) Then
                If ctrl.Cella.Riga.IndiceRiga = ctrl.Cella.Riga.TABPadre.Righe.Count - 1 And ctrl.Equals(Me.Controlli(Me.Controlli.Count - 1)) Then
                    GapBasso = MMain.GapControlloH * 2
                End If
            Else
                GapBasso = MMain.GapControlloH * 2
            End If

            If ctrl.Cella.IndiceColonna = 0 Then
                GapSx = MMain.GapControlloW * 2
            End If
            If ctrl.Cella.IndiceColonna = ctrl.Cella.Riga.LA.ColumnCount - 1 Then
                GapDx = MMain.GapControlloW * 2
            End If

            ctrl.Margini = New Padding(GapSx, GapAlto, GapDx, GapBasso)
            ctrl.DockC = DockStyle.Fill
        Next
    End Sub
End Class
