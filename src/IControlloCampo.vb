''' <summary>
''' Contract for controls that show one data field. It exposes position, size, anchoring and
''' docking, colors, fonts, label text, the bound field and a dictionary of fields, plus required,
''' locked and editable flags. It declares two events, CambioValore and CampoLasciato, that each
''' carry the field. A default property ValoreCampo, keyed by a Boolean, lets a control's value be
''' read as control(flag).
''' </summary>
Friend Interface IControlloCampo
    Property HeightC As Integer
    Property WidthC As Integer
    Property TopC As Integer
    Property LeftC As Integer
    Property AnchorC As AnchorStyles
    Property Margini As Padding
    Property DockC As DockStyle
    Property Cella As CCella
    Property AltezzaControllo As Integer
    Property Etichetta As String
    Property VisibleC As Boolean
    Property ElencoCampi As Dictionary(Of String, CDati.CCampoControllo)
    Property Campo As CDati.CCampoControllo
    Property Obbligatorio As Boolean
    Property Bloccato As Boolean
    Event CambioValore(ByVal Campo As CDati.CCampoControllo)
    Event CampoLasciato(ByVal Campo As CDati.CCampoControllo)
    Property Chiave As String
    Property ColoreSfondoCampo As Color
    Property ColoreCampo As Color
    Property ColoreEtichetta As Color
    Property ColoreBordo As Color
    Property FontEtichetta As Font
    Property FontCampo As Font
    Property Visualizzabile As Boolean
    Property ContenitoreScroll As DevExpress.XtraEditors.XtraScrollableControl
    Property PaginaTab As DevExpress.XtraTab.XtraTabPage
    Sub ImpostaFocus()
    Property Dettaglio As IDettaglio
    Property Editabile As Boolean
    Default Property ValoreCampo(BloccoMODATT As Boolean) As Object
End Interface
