' Builds one CECampoDA box per field of the assigned section and keeps the boxes stacked in a
' scrolling panel. Setting Sezione rebuilds the boxes and calls RiallineaIndiciCampi, which sorts
' them by the field's Indice and then calls AllineaCampi to place them. AllineaCampi runs again on
' every resize. Width choices from the popup menu are written onto the field the box refers to,
' and the section picks them up when Back makes it lay itself out again.
Imports DevExpress.XtraBars

''' <summary>
''' Vista "dati aggiuntivi" di una sezione della scheda (CSezioneMobile.PictureBox3): elenca i
''' campi della sezione come riquadri CECampoDA, uno per riga, in ordine di Indice. I riquadri
''' spostano il campo su o giu' (CECampoDA) e ne cambiano la larghezza (CreaMenuCampo); Indietro
''' torna alla sezione, riallineata.
''' </summary>
Friend Class CDatiAggiuntivi
    Inherits UserControl

    Public PaginaTAB As DevExpress.XtraTab.XtraTabPage = Nothing
    Public Attiva As Boolean = False
    Public ElencoCampiLocali() As CECampoDA      'Indice 0 vuoto, come in CSezioneMobile
    Friend WithEvents Contenitore As New DevExpress.XtraEditors.XtraScrollableControl
    Friend WithEvents PannelloContenitore As New Panel
    Friend WithEvents SimpleButton1 As New DevExpress.XtraEditors.SimpleButton

    Public Sub New()
        ReDim ElencoCampiLocali(0)
        SimpleButton1.Text = NT.TR("BACK")
        SimpleButton1.Dock = DockStyle.Top
        SimpleButton1.Height = 32
        Contenitore.AutoScroll = True
        Contenitore.Dock = DockStyle.Fill
        PannelloContenitore.Dock = DockStyle.Top
        Contenitore.Controls.Add(PannelloContenitore)
        Me.BackColor = NT.ColoreSfondoFinestre
        Me.Controls.Add(Contenitore)
        ' Added after Contenitore so that, under WinForms docking order, the top-docked button
        ' takes its strip first and the scroll area fills the rest.
        Me.Controls.Add(SimpleButton1)
    End Sub

    Private _Sezione As CSezioneMobile = Nothing
    Public Property Sezione As CSezioneMobile
        Get
            Return _Sezione
        End Get
        Set(value As CSezioneMobile)
            _Sezione = value
            ' Both the panel and the array are cleared before the Nothing check, so assigning
            ' Nothing leaves an empty view.
            PannelloContenitore.Controls.Clear()
            ReDim ElencoCampiLocali(0)
            If IsNothing(value) Then Exit Property
            For i As Integer = 1 To UBound(value.ElencoCampiSchema)
                Dim C As New CECampoDA
                C.Campo = value.ElencoCampiSchema(i)
                C.Etichetta = C.Campo.EtichettaCampo
                C.Schema = Me
                ReDim Preserve ElencoCampiLocali(i)
                ElencoCampiLocali(i) = C
                PannelloContenitore.Controls.Add(C)
            Next
            RiallineaIndiciCampi()
        End Set
    End Property

    'Ordina i riquadri per Indice del campo e li riallinea
    Public Sub RiallineaIndiciCampi()
        Dim Lista As New List(Of CECampoDA)
        For i As Integer = 1 To UBound(ElencoCampiLocali)
            Lista.Add(ElencoCampiLocali(i))
        Next
        ' OrderBy is stable, so fields with equal Indice keep their schema order: Indice 3, 1, 3
        ' become 1, 3, 3, with the two 3s in their original order.
        Lista = Lista.OrderBy(Function(x) x.Campo.Indice).ToList
        For i As Integer = 1 To Lista.Count
            ElencoCampiLocali(i) = Lista(i - 1)
        Next
        AllineaCampi()
    End Sub

    Public Sub AllineaCampi()
        Dim TopC As Integer = 10
        Contenitore.AutoScrollPosition = New Point(0, 0)
        For i As Integer = 1 To UBound(ElencoCampiLocali)
            ElencoCampiLocali(i).LeftC = 10
            ' Each box fills the width minus 10 pixels on each side, but never less than 50. Each
            ' row takes the standard control height plus a 5-pixel gap, so with a height of 30 the
            ' third box starts at 10 + 2×35 = 80.
            ElencoCampiLocali(i).WidthC = Math.Max(Contenitore.ClientSize.Width - 20, 50)
            ElencoCampiLocali(i).TopC = TopC
            ElencoCampiLocali(i).HeightC = MMain.AltezzaControlloStandard
            TopC += MMain.AltezzaControlloStandard + 5
        Next
        ' The panel is sized to the last row plus a margin, which sets how far the container can
        ' scroll.
        PannelloContenitore.Height = TopC + 10
    End Sub

    'Menu del riquadro: larghezza del campo nella sezione
    Public Sub CreaMenuCampo(Controllo As CECampoDA)
        FM.ResettaPopMenu()
        For Each V As Object() In {New Object() {"FULL", CDati.CCampo.TipLarghezza.Totale}, New Object() {"HALF", CDati.CCampo.TipLarghezza.Mezzo},
                                   New Object() {"AQUARTER", CDati.CCampo.TipLarghezza.Quarto}, New Object() {"ONEEIGHTH", CDati.CCampo.TipLarghezza.Ottavo}}
            ' PremoBottonePOP reads the item's Tag as this same pair: element 0 is the width and
            ' element 1 is the box it applies to.
            AddHandler FM.AggiungiVocePopMenu(NT.TR(V(0)), New Object() {V(1), Controllo}, My.Resources.Resources.columns322, True).ItemClick, AddressOf PremoBottonePOP
        Next
        FM.PM.AddItems(FM.BottoniMenuPop.ToArray)
        FM.PM.ShowPopup(MousePosition)
    End Sub

    Private Sub PremoBottonePOP(sender As Object, e As ItemClickEventArgs)
        Dim Controllo As CECampoDA = e.Item.Tag(1)
        ' Only the field's Larghezza changes here and nothing is laid out again; the section
        ' applies it when Back calls its AllineaCampi.
        Controllo.Campo.Larghezza = e.Item.Tag(0)
    End Sub

    Private Sub CDatiAggiuntivi_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        AllineaCampi()
    End Sub

    'Indietro: torna alla sezione, che si riallinea con i nuovi indici e larghezze
    Private Sub SimpleButton1_Click(sender As Object, e As EventArgs) Handles SimpleButton1.Click
        Attiva = False
        Me.Visible = False
        If IsNothing(_Sezione) Then Exit Sub
        _Sezione.Visible = True
        _Sezione.AllineaCampi()
    End Sub
End Class
