' Fills an empty dashboard panel with the background colour and a hand cursor. It has no
' configuration or data refresh, so its only behaviour is handing itself and its hosting panel to
' the parent's widget menu on click.
Imports Newtonsoft.Json.Linq

''' <summary>
''' Dashboard panel with no widget. A click opens the widget menu, where the user picks one.
''' </summary>
Friend Class CDVuoto : Inherits UserControl
    Implements IWidget

    Public Property NomeWidget As String = MMain.NT.TR("NOTHINGA") Implements IWidget.NomeWidget
    ''' <summary>
    ''' A plain auto-property: the assigned object comes back unchanged, with no keys added.
    ''' </summary>
    Public Property Parametri As JObject = New JObject Implements IWidget.Parametri
    Public ReadOnly Property TipoWidget As CDashBoard.TipoWidget = CDashBoard.TipoWidget.Nessuno Implements IWidget.TipoWidget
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

    Public Sub New()
        Me.BackColor = MMain.NT.ColoreSfondo
        Me.Cursor = Cursors.Hand
    End Sub

    Public Sub ImpostaParametri() Implements IWidget.ImpostaParametri
    End Sub

    Public Sub AggiornaDati(NomeTabella As String) Implements IWidget.AggiornaDati
    End Sub

    Private Sub CDVuoto_Click(sender As Object, e As EventArgs) Handles Me.Click
        ' Tag holds the hosting Panel, as for the other widgets.
        MMain.FM.ResettaPopMenu()
        ' Padre must be assigned before the first click, as it is used without a check.
        Padre.CreaMenuWidget(Me, CType(Me.Tag, Panel))
    End Sub

End Class
