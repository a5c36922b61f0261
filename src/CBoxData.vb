''' <summary>
''' A date and time picker panel, shown inside the ToolStripDropDown held in Contenitore, that edits
''' one field of either a parent control (ControlloPadre), a grid DataRow (RigaAttuale) belonging to
''' TabellaPadre, or both. Campo must be assigned before RigaAttuale, because the RigaAttuale setter
''' reads Campo.NomeCampo to load the calendar's starting value. OK and double-click write the
''' calendar value to every target that is set, while reset writes an empty string or DBNull. Each
''' of these three handlers ends by closing Contenitore, so Contenitore must be assigned before the
''' panel is shown.
''' </summary>
Friend Class CBoxData
    Public Contenitore As ToolStripDropDown = Nothing
    Dim _RigaAttuale As DataRow = Nothing
    Dim _ControlloPadre As IControlloCampo = Nothing
    Dim _TabellaPadre As CTabella = Nothing
    Dim _Campo As CDati.CCampoControllo = Nothing

    Public Sub New()

        ' Chiamata richiesta da Progettazione.
        InitializeComponent()

        ' Aggiungere le eventuali istruzioni aggiuntive di inizializzazione.
        TableLayoutPanel1.Left = 0
        TableLayoutPanel1.Top = 0
        Me.Width = TableLayoutPanel1.Width
        Me.Height = TableLayoutPanel1.Height


        CalendarControl1.LookAndFeel.SkinName = MMain.SkinControllo

        Me.BackColor = MMain.NT.ColoreSfondoFinestre
        TableLayoutPanel1.BackColor = MMain.NT.ColoreSfondoFinestre
        TableLayoutPanel2.BackColor = MMain.NT.ColoreSfondoFinestre


        SimpleButton4.Text = MMain.NT.TR("OK")
        SimpleButton1.Text = MMain.NT.TR("RESET2")

    End Sub
    Public Property RigaAttuale As DataRow
        Get
            Return _RigaAttuale
        End Get
        Set(value As DataRow)
            ' Assigning Nothing is ignored and the previous row is kept. A DBNull field opens the
            ' calendar on the current date and time rather than on an empty value.
            If IsNothing(value) = False Then
                _RigaAttuale = value
                If IsDBNull(RigaAttuale(Campo.NomeCampo)) Then
                    Me.CalendarControl1.EditValue = Now
                Else
                    Me.CalendarControl1.EditValue = RigaAttuale(Campo.NomeCampo)
                End If
            End If
        End Set
    End Property
    Public Property ControlloPadre As IControlloCampo
        Get
            Return _ControlloPadre
        End Get
        Set(value As IControlloCampo)
            _ControlloPadre = value
        End Set
    End Property
    Public Property TabellaPadre As CTabella
        Get
            Return _TabellaPadre
        End Get
        Set(value As CTabella)
            _TabellaPadre = value
        End Set
    End Property
    Public Property Campo As CDati.CCampoControllo
        Get
            Return _Campo
        End Get
        Set(value As CDati.CCampoControllo)
            _Campo = value
        End Set
    End Property

    Private Sub CalendarControl1_TodayClick(sender As Object, e As EventArgs) Handles CalendarControl1.TodayClick
        Me.CalendarControl1.EditValue = Now
    End Sub
    ''' <summary>
    ''' "d" turns off time editing and sets the panel width to 300. "t" turns off date editing and
    ''' sets the panel to 300 by 250. Any other value leaves the calendar and the panel as they are.
    ''' </summary>
    WriteOnly Property TipoCalendario As String
        Set(value As String)
            Select Case value
                Case "d"
                    Me.CalendarControl1.CalendarTimeEditing = DevExpress.Utils.DefaultBoolean.[False]
                    Me.TableLayoutPanel1.Width = 300
                Case "t"
                    Me.CalendarControl1.CalendarDateEditing = False
                    Me.TableLayoutPanel1.Width = 300
                    Me.TableLayoutPanel1.Height = 250
                Case Else
            End Select
        End Set
    End Property
    Private Sub SimpleButton4_Click(sender As Object, e As EventArgs) Handles SimpleButton4.Click

        If IsNothing(_ControlloPadre) = False Then
            ' The parent control's default property is set with the argument False.
            ' CampoConfermato is then called with the control's Dettaglio and Campo.
            _ControlloPadre(False) = Me.CalendarControl1.EditValue
            ' OK and double-click both call CampoConfermato.
            MMain.NT.CampoConfermato(_ControlloPadre.Dettaglio, _ControlloPadre.Campo, False)
        End If

        If IsNothing(RigaAttuale) = False Then
            ' The NN column is set to True on every write from this panel, including reset.
            RigaAttuale("NN") = True
            RigaAttuale(Campo.NomeCampo) = Me.CalendarControl1.EditValue
            ' Only the grid's focused row is redrawn, so RigaAttuale is expected to be that row.
            ' CambioValoriRiga is then told which field changed.
            TabellaPadre.VistaGriglia.RefreshRow(TabellaPadre.VistaGriglia.FocusedRowHandle)
            TabellaPadre.CambioValoriRiga(Campo, RigaAttuale, True)
        End If
        Contenitore.Close()
    End Sub

    Private Sub SimpleButton1_Click(sender As Object, e As EventArgs) Handles SimpleButton1.Click

        If IsNothing(_ControlloPadre) = False Then
            ' On reset the parent control receives an empty string, while the row field receives
            ' DBNull.
            _ControlloPadre(False) = ""
        End If

        If IsNothing(RigaAttuale) = False Then
            RigaAttuale("NN") = True
            RigaAttuale(Campo.NomeCampo) = DBNull.Value
            TabellaPadre.VistaGriglia.RefreshRow(TabellaPadre.VistaGriglia.FocusedRowHandle)
            TabellaPadre.CambioValoriRiga(Campo, RigaAttuale, True)
        End If
        Contenitore.Close()
    End Sub

    ''' <summary>
    ''' These are the same steps as the OK handler, so a date can be confirmed without pressing OK.
    ''' Any change to one handler should be copied to the other.
    ''' </summary>
    Private Sub CalendarControl1_DoubleClick(sender As Object, e As EventArgs) Handles CalendarControl1.DoubleClick

        If IsNothing(_ControlloPadre) = False Then
            _ControlloPadre(False) = Me.CalendarControl1.EditValue
            MMain.NT.CampoConfermato(_ControlloPadre.Dettaglio, _ControlloPadre.Campo, False)
        End If

        If IsNothing(RigaAttuale) = False Then
            RigaAttuale("NN") = True
            RigaAttuale(Campo.NomeCampo) = Me.CalendarControl1.EditValue
            TabellaPadre.VistaGriglia.RefreshRow(TabellaPadre.VistaGriglia.FocusedRowHandle)
            TabellaPadre.CambioValoriRiga(Campo, RigaAttuale, True)
        End If
        Contenitore.Close()
    End Sub
End Class
