' Routes a double click from a grid cell editor to the CTabella that contains it. Every Apri*
' method below passes sender and e unchanged to ApriCella. ApriCella climbs the control's Parent
' chain to the nearest CTabella and calls its DoppioClickRepository. The wrappers share no state
' and need no call order; they differ only in name.
Partial Friend Class CDati

  ''' <summary>
  ''' Doppio click sull'editor di una cella delle griglie (CDati.Griglie): l'editor si prende il
  ''' doppio click della griglia, quindi la riga si apre da qui con CTabella.DoppioClickRepository.
  ''' </summary>
  Private Sub ApriCella(sender As Object, e As EventArgs)
    ' TryCast gives Nothing when the sender is not a Control, so the loop below ends at once and
    ' nothing opens.
    Dim C As Control = TryCast(sender, Control)
    ' The sender counts if it is already a CTabella. Otherwise each pass moves one parent up. Past
    ' the top-level control C becomes Nothing, which also ends the loop.
    Do Until IsNothing(C) OrElse TypeOf C Is CTabella
      C = C.Parent
    Loop
    ' If there is no CTabella ancestor, the double click is ignored and no error is raised.
    If Not IsNothing(C) Then CType(C, CTabella).DoppioClickRepository()
  End Sub
  ''' <summary>
  ''' This handler and each one down to ApriValuta only forward to ApriCella. A change of behaviour
  ''' made there reaches every editor type at once.
  ''' </summary>
  Private Sub ApriAlbero(sender As Object, e As EventArgs)
    ApriCella(sender, e) : End Sub
  Private Sub ApriCategorieClient(sender As Object, e As EventArgs)
    ApriCella(sender, e) : End Sub
  Private Sub ApriCategorieClientOS(sender As Object, e As EventArgs)
    ApriCella(sender, e) : End Sub
  Private Sub ApriCategorieUtente(sender As Object, e As EventArgs)
    ApriCella(sender, e) : End Sub
  Private Sub ApriCheck(sender As Object, e As EventArgs)
    ApriCella(sender, e) : End Sub
  Private Sub ApriColore(sender As Object, e As EventArgs)
    ApriCella(sender, e) : End Sub
  Private Sub ApriData(sender As Object, e As EventArgs)
    ApriCella(sender, e) : End Sub
  Private Sub ApriElenco(sender As Object, e As EventArgs)
    ApriCella(sender, e) : End Sub
  Private Sub ApriElencoCampiTotali(sender As Object, e As EventArgs)
    ApriCella(sender, e) : End Sub
  Private Sub ApriElencoTabelle(sender As Object, e As EventArgs)
    ApriCella(sender, e) : End Sub
  Private Sub ApriElencoTipiModulo(sender As Object, e As EventArgs)
    ApriCella(sender, e) : End Sub
  Private Sub ApriElencoTipiReport(sender As Object, e As EventArgs)
    ApriCella(sender, e) : End Sub
  Private Sub ApriElencoTipiTabelle(sender As Object, e As EventArgs)
    ApriCella(sender, e) : End Sub
  Private Sub ApriElencogiorniSettimana(sender As Object, e As EventArgs)
    ApriCella(sender, e) : End Sub
  Private Sub ApriEmail(sender As Object, e As EventArgs)
    ApriCella(sender, e) : End Sub
  Private Sub ApriFile(sender As Object, e As EventArgs)
    ApriCella(sender, e) : End Sub
  Private Sub ApriFirma(sender As Object, e As EventArgs)
    ApriCella(sender, e) : End Sub
  Private Sub ApriImmagine(sender As Object, e As EventArgs)
    ApriCella(sender, e) : End Sub
  Private Sub ApriNota(sender As Object, e As EventArgs)
    ApriCella(sender, e) : End Sub
  Private Sub ApriNumeroDec(sender As Object, e As EventArgs)
    ApriCella(sender, e) : End Sub
  Private Sub ApriNumeroInt(sender As Object, e As EventArgs)
    ApriCella(sender, e) : End Sub
  Private Sub ApriNumeroIntB(sender As Object, e As EventArgs)
    ApriCella(sender, e) : End Sub
  Private Sub ApriPercentuale(sender As Object, e As EventArgs)
    ApriCella(sender, e) : End Sub
  Private Sub ApriPosizioneGeografica(sender As Object, e As EventArgs)
    ApriCella(sender, e) : End Sub
  Private Sub ApriSottoTabella(sender As Object, e As EventArgs)
    ApriCella(sender, e) : End Sub
  Private Sub ApriStatoDocumento(sender As Object, e As EventArgs)
    ApriCella(sender, e) : End Sub
  Private Sub ApriTelefono(sender As Object, e As EventArgs)
    ApriCella(sender, e) : End Sub
  Private Sub ApriTipoCampo(sender As Object, e As EventArgs)
    ApriCella(sender, e) : End Sub
  Private Sub ApriURL(sender As Object, e As EventArgs)
    ApriCella(sender, e) : End Sub
  Private Sub ApriValuta(sender As Object, e As EventArgs)
    ApriCella(sender, e) : End Sub
End Class
