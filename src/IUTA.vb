' Contract for a user-list control holding a field value, layout, colour, editability and MODATT
' flag; ImpostaValoreIniziale sets its starting value.
Imports System.Windows.Forms

Friend Interface IUTA

    Property [DockC] As DockStyle
    Property Visibile As Boolean
    'Spazio tra i contorli
    Property Margini As Padding
    'Lista degli utenti
    Property ListaUtenti As List(Of Object())
    Property ColoreSfondo As Color
    Property ValoreCampo As String
    Property Editabile As Boolean
    Sub ImpostaValoreIniziale()
    Property MODATT As Boolean
End Interface
