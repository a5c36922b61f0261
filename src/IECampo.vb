' Contract for a labelled field element that ties a CDati.CCampo to a CECella and a button picture
' box, and exposes label and field colours and fonts, border colour, control height, docking,
' margins and a Ridimensiona call.
Imports Newtonsoft.Json.Linq

Friend Interface IECampo

    Sub Ridimensiona()
    Property Etichetta As String

    Property Campo As CDati.CCampo
    Property Cella As CECella
    Property LEtichetta As Integer
    ReadOnly Property Pulsante As PictureBox

    'Elementi grafici
    'Label
    Property ColoreSfondoEtichetta As Color
    Property ColoreEtichetta As Color
    Property FontEtichetta As Font
    Property ColoreSfondoCampo As Color
    Property ColoreCampo As Color
    Property FontCampo As Font
    'BordoCampo
    Property BordoCampo As Color
    'AltezzaControllo
    Property AltezzaControllo As Integer
    'Elementi per la posizione
    Property DockC As DockStyle
    'Spazio tra i contorli
    Property Margini As Padding

End Interface
