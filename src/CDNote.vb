' Shows a title label across the top and a memo that fills the rest of the control, and serves the
' dashboard through the widget contract. The title moves between the Titolo field, the Parametri
' JSON and the label. A click on the label hands the widget to its parent for the widget menu.
Imports Newtonsoft.Json.Linq

''' <summary>
''' Dashboard note widget: a free text area under a title. The text is not stored; CDashBoard
''' offers to save it to a file before the panel is refilled.
''' </summary>
Friend Class CDNote : Inherits UserControl
    Implements IWidget

    Friend WithEvents LabelControl1 As New DevExpress.XtraEditors.LabelControl With {.Dock = DockStyle.Top, .Height = 30}
    Friend WithEvents MemoEdit1 As New DevExpress.XtraEditors.MemoEdit With {.Dock = DockStyle.Fill}
    Private Titolo As String = MMain.NT.TR("NOTE")
    Private _Parametri As JObject = New JObject

    Public Property NomeWidget As String = MMain.NT.TR("NOTE") Implements IWidget.NomeWidget
    Public ReadOnly Property TipoWidget As CDashBoard.TipoWidget = CDashBoard.TipoWidget.Note Implements IWidget.TipoWidget
    Public Property Padre As CDashBoard Implements IWidget.Padre
    Public Property VisualizzaBordo As Boolean Implements IWidget.VisualizzaBordo

    Public Property TagC As Object Implements IWidget.TagC
        Get
            Return Me.Tag
        End Get
        Set(value As Object)
            Me.Tag = value
        End Set
    End Property

    Public Property DockC As DockStyle Implements IWidget.DockC
        Get
            Return Me.Dock
        End Get
        Set(value As DockStyle)
            Me.Dock = value
        End Set
    End Property

    ''' <summary>
    ''' Only the title (TITLE) is kept in the parameters.
    ''' </summary>
    Public Property Parametri As JObject Implements IWidget.Parametri
        Get
            ' The getter writes the current title in before returning, so TITLE matches even after
            ' ImpostaParametri changed only Titolo; other keys already in the object are kept.
            _Parametri("TITLE") = Titolo
            Return _Parametri
        End Get
        Set(value As JObject)
            _Parametri = value
            ' An object without TITLE keeps the previous title, and the label is refreshed either
            ' way.
            If _Parametri.ContainsKey("TITLE") Then Titolo = _Parametri("TITLE").ToString
            LabelControl1.Text = MMain.NT.TRD(Titolo)
        End Set
    End Property

    Public Sub New()
        ' Docking is laid out in reverse order of addition, so the label, added last, takes the
        ' top strip first and the memo fills the rest.
        Controls.Add(MemoEdit1)
        Controls.Add(LabelControl1)
        LabelControl1.Text = Titolo
    End Sub

    Public Sub ImpostaParametri() Implements IWidget.ImpostaParametri
        Dim FSV As New FSceltaSuVGriglia
        FSV.Text = MMain.NT.TR("PARAMNOTE")
        FSV.AggiungiRiga(MMain.NT.TR("TITLE"), "NOME", FSceltaSuVGriglia.TipoRiga.Testo, Nothing)
        FSV.Valore("NOME") = Titolo
        FSV.Height = 200
        FSV.ShowDialog()
        ' Closing with the X discards the edit. Otherwise the title is shown and the dashboard
        ' saved, which needs Padre to be set.
        If FSV.ChiusoConX = False Then
            Titolo = FSV.Valore("NOME")
            LabelControl1.Text = MMain.NT.TRD(Titolo)
            Padre.SalvaDashBoard(MMain.NT.Sistema.NomeUtente, True)
        End If
    End Sub

    ''' <summary>
    ''' Does nothing, since the note reads no table.
    ''' </summary>
    Public Sub AggiornaDati(NomeTabella As String) Implements IWidget.AggiornaDati
    End Sub

    Private Sub LabelControl1_Click(sender As Object, e As EventArgs) Handles LabelControl1.Click
        ' Tag holds the hosting Panel, as for the other widgets.
        MMain.FM.ResettaPopMenu()
        Padre.CreaMenuWidget(Me, CType(Me.Tag, Panel))
    End Sub

End Class
