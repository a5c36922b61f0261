' A dashboard widget that shows the current user's non-deleted notifications from so_notifications
' in a DevExpress grid, newest first. A left click on a row opens the notification for editing and
' saves it. The host dashboard drives the widget through IWidget. Padre and Tag must be set before
' the menu icon is clicked. Parametri saves and restores the title, and AggiornaDati reloads the
' grid. Mouse movement stores the row under the pointer in HotTrackRow, which the RowCellStyle
' handler reads to highlight that row.
Imports DevExpress.XtraGrid
Imports DevExpress.XtraBars
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraGrid.Views.Grid.ViewInfo

Partial Friend Class CDPromemoria
    Implements IWidget

    Dim _NomeTabellaDati As String = ""
    ''' <summary>
    ''' Integer.MinValue means no row cell is under the mouse; it is the start value and the value
    ''' written on leave or on a miss.
    ''' </summary>
    Private HotTrackRowValue As Integer = Integer.MinValue
    Private _NomeWidget As String = MMain.NT.TR("REMINDER")
    Private Titolo As String = MMain.NT.TR("REMINDER")

    Public Property VisualizzaBordo As Boolean Implements IWidget.VisualizzaBordo
        Get
            ' Reports a border only when the panel uses the Default style, so any other style
            ' reads as False.
            If Me.PanelControl1.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.Default Then
                VisualizzaBordo = True
            Else
                VisualizzaBordo = False
            End If
        End Get

        Set(TBordo As Boolean)
            ' Setting True restores only the border; the zero-height header row, hidden Panel1,
            ' colours, font and zero-width first column set by False stay as they are.
            If TBordo = True Then
                Me.PanelControl1.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.Default
            Else
                Me.PanelControl1.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
                TableLayoutPanel1.RowStyles(1).Height = 0
                Me.Panel1.Visible = False
                Me.LabelControl1.BackColor = MMain.NT.ColoreSfondo
                Me.LabelControl2.BackColor = MMain.NT.ColoreSfondo
                Me.TableLayoutPanel2.BackColor = MMain.NT.ColoreSfondo
                Me.LabelControl1.Font = New System.Drawing.Font(Me.LabelControl1.Font.Name, 14)
                Me.LabelControl1.ForeColor = Color.Gray
                Me.TableLayoutPanel2.ColumnStyles(0).Width = 0
            End If
        End Set

    End Property

    Public Property DockC As DockStyle Implements IWidget.DockC
        Get
            Return Dock
        End Get

        Set(TDock As DockStyle)
            Dock = TDock
        End Set
    End Property

    Public Property NomeWidget As String Implements IWidget.NomeWidget
        Get
            Return _NomeWidget
        End Get
        Set(TNomeWidget As String)
            _NomeWidget = TNomeWidget

        End Set
    End Property

    Public Sub AggiornaDati(ByVal NomeTabella As String) Implements IWidget.AggiornaDati
        Try
            ' When called off the UI thread, the same method is re-run through the main form's
            ' Invoke with the delegate declared below, so grid access always happens on the UI
            ' thread.
            If Me.Griglia.InvokeRequired Then
                Dim dele As New CallBackAggiornaDati(AddressOf AggiornaDati)
                MMain.FM.Invoke(dele, NomeTabella)
            Else
                Resetta()
                ' Wrapping uta in pipes matches the user ID only as a whole entry of a
                ' pipe-separated list: with uta "3|12", '|3|12|' matches '%|12|%' for user 12 but
                ' not '%|2|%' for user 2. Quotes in the ID are doubled before concatenation.
                Me.Griglia.DataSource = MMain.NT.Sistema.Tabella("SELECT * FROM so_notifications WHERE eli=0 AND '|' + uta + '|' LIKE '%|" & CStr(MMain.NT.Sistema.IDUtente).Replace("'", "''") & "|%' ORDER BY dateb DESC")
            End If
        Catch ex As Exception
            MMain.FM.VisualizzaErrore(ex.Message)
        End Try
    End Sub

    Public Sub ImpostaParametri() Implements IWidget.ImpostaParametri
        Dim FSV As New FSceltaSuVGriglia
        FSV.Text = MMain.NT.TR("PARAMNOTE")
        FSV.AggiungiRiga(MMain.NT.TR("TITLE"), "NOME", FSceltaSuVGriglia.TipoRiga.Testo, Nothing)
        FSV.Valore("NOME") = Titolo
        FSV.Height = 200
        FSV.ShowDialog()
        ' The title changes and the dashboard is saved and synced only when the dialog was not
        ' closed with X. Titolo keeps the raw text, while the label shows its TRD form.
        If FSV.ChiusoConX = False Then
            Titolo = FSV.Valore("NOME")
            LabelControl1.Text = MMain.NT.TRD(FSV.Valore("NOME"))
            Padre.SalvaDashBoard(MMain.NT.Sistema.NomeUtente, True)
            MMain.FM.SincronizzaSilenzioso()
        End If
    End Sub

    Public Delegate Sub CallBackAggiornaDati(ByVal NomeTabella As String)

    Private Sub Resetta()
        Me.LabelControl2.Text = ""
        ' Clearing the source between Begin and EndDataUpdate lets the view rebuild once instead
        ' of reacting to each step.
        Me.VistaGriglia.BeginDataUpdate()
        Me.Griglia.DataSource = Nothing
        Me.VistaGriglia.EndDataUpdate()
    End Sub

    Public Sub PremoBottonePOP(sender As Object, e As ItemClickEventArgs)

        ' The item Tag is the string array attached when the menu entry is created in
        ' PictureBox1_Click, so element 0 selects the action.
        If e.Item.Tag(0) = "ESPORTA" Then
            If MMain.NT.EsportaGriglia(Me.Griglia, MMain.Errore, LabelControl1.Text) = False Then
                MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
            Else
                MMain.FM.VisualizzaConferma(MMain.NT.TR("EXPORTDATACOMPLETE"))
            End If
        End If


    End Sub

    Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click
        ' Tag must hold the host Panel, and that panel's first control is taken as this widget for
        ' the dashboard menu.
        Dim P As Panel = Me.Tag
        Dim W As IWidget = P.Controls(0)
        MMain.FM.ResettaPopMenu()

        ' The export entry is offered only when the data source is a DataTable with at least one
        ' row; the cast assumes AggiornaDati's result is a DataTable.
        If IsNothing(Me.Griglia.DataSource) = False Then
            If CType(Me.Griglia.DataSource, DataTable).Rows.Count > 0 Then
                ' ResettaPopMenu runs first, so each click builds a new item and attaches
                ' PremoBottonePOP to it.
                AddHandler MMain.FM.AggiungiVocePopMenu(MMain.NT.TR("EXPORT"), {"ESPORTA"}, My.Resources.Resources.export32, True).ItemClick, AddressOf PremoBottonePOP
            End If
        End If

        Padre.CreaMenuWidget(W, P)

    End Sub

    Public Sub New()
        InitializeComponent()
        ' Sets the default translated title; a later Parametri assignment can replace it.
        Me.LabelControl1.Text = Titolo
        Me.GridColumn1.Caption = MMain.NT.TR("DATA")
        Me.GridColumn2.Caption = MMain.NT.TR("DESCRIPTION")
    End Sub

    Private _Padre As CDashBoard
    Public Property Padre As CDashBoard Implements IWidget.Padre
        Get
            Return _Padre
        End Get
        Set(TPadre As CDashBoard)
            _Padre = TPadre
        End Set
    End Property

    Private _Parametri As New Newtonsoft.Json.Linq.JObject
    Public Property Parametri As Newtonsoft.Json.Linq.JObject Implements IWidget.Parametri
        Get
            ' Remove before Add keeps a single TITLE key holding the current title. JObject.Remove
            ' simply returns False when the key is absent.
            _Parametri.Remove("TITLE")
            _Parametri.Add("TITLE", Titolo)
            Return _Parametri
        End Get
        Set(P As Newtonsoft.Json.Linq.JObject)
            _Parametri = P
            ' An empty object leaves the title unchanged. A non-empty one must contain TITLE, or
            ' the ToString call fails on Nothing.
            If _Parametri.Count > 0 Then
                Titolo = _Parametri("TITLE").ToString
                LabelControl1.Text = MMain.NT.TRD(Titolo)


            End If
        End Set
    End Property

    Public Property TagC As Object Implements IWidget.TagC
        Get
            Return Me.Tag
        End Get
        Set(T As Object)
            Me.Tag = T
        End Set
    End Property

    ''' <summary>
    ''' Fixed at Promemoria; the property exposing it is read-only.
    ''' </summary>
    Dim _TipoWidget As CDashBoard.TipoWidget = CDashBoard.TipoWidget.Promemoria
    Public ReadOnly Property TipoWidget As CDashBoard.TipoWidget Implements IWidget.TipoWidget
        Get
            Return _TipoWidget
        End Get

    End Property

    Private Sub VistaGriglia_MouseLeave(sender As Object, e As EventArgs) Handles VistaGriglia.MouseLeave
        ' Leaving the grid clears the highlight through the HotTrackRow setter.
        HotTrackRow = Integer.MinValue
    End Sub

    Private Sub VistaGriglia_MouseMove(sender As Object, e As MouseEventArgs) Handles VistaGriglia.MouseMove
        Dim hi As GridHitInfo = CType(sender, GridView).CalcHitInfo(New Point(e.X, e.Y))
        ' Only a hit inside a row cell counts; headers, empty space and indicators clear the hot
        ' row.
        If hi.InRowCell Then
            HotTrackRow = hi.RowHandle
        Else
            HotTrackRow = Integer.MinValue
        End If
        hi = Nothing
    End Sub

    Private Property HotTrackRow As Integer
        Get
            Return HotTrackRowValue
        End Get

        Set(value As Integer)
            ' Both the old and new rows are refreshed so RowCellStyle repaints the old one plain
            ' and the new one highlighted. Nothing happens when the value is unchanged, which
            ' avoids repainting on every mouse move within one row.
            If HotTrackRowValue <> value Then
                Dim Oldrow As Integer = HotTrackRowValue
                HotTrackRowValue = value
                VistaGriglia.RefreshRow(Oldrow)
                VistaGriglia.RefreshRow(HotTrackRowValue)
                Try
                    ' Only non-negative handles, which are data rows, get the hand cursor;
                    ' negative handles such as the filter row get the default.
                    If HotTrackRowValue >= 0 Then
                        Me.Griglia.Cursor = System.Windows.Forms.Cursors.Hand
                    Else
                        Me.Griglia.Cursor = System.Windows.Forms.Cursors.Default
                    End If

                Catch ex As Exception

                End Try

            End If
        End Set
    End Property

    Private Sub VistaGriglia_RowCellStyle(sender As Object, e As RowCellStyleEventArgs) Handles VistaGriglia.RowCellStyle
        Try
            ' The filter row is checked first, so it keeps its filter colour even while hovered.
            If VistaGriglia.IsFilterRow(e.RowHandle) Then
                e.Appearance.BackColor = MMain.NT.ColoreFiltro
            Else
                If e.RowHandle = HotTrackRow Then
                    e.Appearance.BackColor = MMain.NT.ColoreFocusSfondoRiga
                    e.Appearance.ForeColor = MMain.NT.ColoreFocusTestoRiga
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub VistaGriglia_MouseDown(sender As Object, e As MouseEventArgs) Handles VistaGriglia.MouseDown

        If e.Button = System.Windows.Forms.MouseButtons.Left Then
            ' Only left clicks on a row cell that resolves to a DataRow open the editor.
            Dim hi As GridHitInfo = CType(sender, GridView).CalcHitInfo(New Point(e.X, e.Y))
            If hi.InRowCell Then
                Dim R As DataRow = Me.VistaGriglia.GetDataRow(hi.RowHandle)
                If IsNothing(R) = False Then

                    Dim F As New FPromemoria
                    F.Dettaglio = Nothing
                    ' The row is converted to a CNotifica; on failure the message left in
                    ' MMain.Errore is shown and nothing opens.
                    Dim CN As CDati.CNotifica = MMain.DB.CreaCNotifica(R, MMain.Errore)
                    If IsNothing(CN) = True Then
                        MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                        Exit Sub
                    End If
                    F.Notifica = CN
                    F.TabellaPadre = CN.TabellaPadre
                    F.GGUIDPadre = CN.GGUIDPadre
                    F.ShowDialog()

                    ' Stops without saving unless the dialog reports a confirmed reminder.
                    If F.PromemoriaCorretto = False Then
                        Exit Sub
                    End If


                    ' For a notification that is still live (ELI 0) and linked to a parent record,
                    ' title and description are rebuilt from their templates against that parent
                    ' record before saving.
                    If F.Notifica.ELI = 0 And F.Notifica.GGUIDPadre <> "" Then

                        F.Notifica.Titolo = MMain.DB.CreaAbbinamenti(MMain.NT.Sistema, F.Notifica.TabellaPadre, F.Notifica.GGUIDPadre, F.Notifica.TemplateTitolo)
                        F.Notifica.Descrizione = MMain.DB.CreaAbbinamenti(MMain.NT.Sistema, F.Notifica.TabellaPadre, F.Notifica.GGUIDPadre, F.Notifica.TemplateDescrizione)


                    End If

                    ' The save must succeed before the main form's notification list is refreshed;
                    ' each failure shows the MMain.Errore message and stops.
                    If MMain.DB.SalvaNotifica(MMain.NT.Sistema, F.Notifica, MMain.Errore) = False Then
                        MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                        Exit Sub
                    End If


                    If MMain.FM.CNotifiche1.Aggiorna(MMain.Errore) = False Then
                        MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                        Exit Sub
                    End If


                End If
            End If
        End If
    End Sub
End Class
