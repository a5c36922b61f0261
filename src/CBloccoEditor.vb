''' <summary>
''' Una fascia dell'editor di stampa CEditorStampa (inizio report, inizio pagina, dettagli, fine
''' pagina, fine report): il nome a sinistra, il testo TX a destra; il bordo inferiore libero è la
''' presa di RidimensionaBlocco. Il blocco su cui si scrive diventa il BloccoSelezionato del padre
''' e usa le sue barre (pulsanti, righello, stato).
''' </summary>
Friend Class CBloccoEditor
  Inherits System.Windows.Forms.UserControl

  Public Visibile As Boolean = True
  Public Ridimensiona As CEditorStampa.RidimensionaBlocco
  Public TipoBlocco As CEditorStampa.TipoBlocco
  Public ContenitorePadre As CEditorStampa
  Public AltezzaBlocco As Integer = 200
  Friend WithEvents Testo As New TXTextControl.TextControl With {.Dock = DockStyle.Fill, .Font = New Font("Arial", 10.0!)}
  Private Etichetta As New Label With {.Dock = DockStyle.Left, .Width = 110, .TextAlign = ContentAlignment.MiddleCenter, .BorderStyle = BorderStyle.FixedSingle}

  Sub New()
    Me.Padding = New Padding(0, 0, 0, 5)
    Me.BackColor = MMain.NT.ColoreSfondo
    Me.Controls.Add(Testo)
    Me.Controls.Add(Etichetta)
  End Sub

  Public Property NomeBlocco As String
    Get
      Return Etichetta.Text
    End Get
    Set(value As String)
      Etichetta.Text = value
    End Set
  End Property

  Private Sub Testo_Enter(sender As Object, e As EventArgs) Handles Testo.Enter
    If IsNothing(ContenitorePadre) Then Exit Sub
    ContenitorePadre.BloccoSelezionato = Me
    ContenitorePadre.TestoSelezionato = Testo
    Testo.ButtonBar = ContenitorePadre.ButtonBar1
    Testo.RulerBar = ContenitorePadre.RulerBar1
    Testo.StatusBar = ContenitorePadre.StatusBar1
  End Sub

  Private Sub Testo_MouseUp(sender As Object, e As MouseEventArgs) Handles Testo.MouseUp
    If e.Button <> MouseButtons.Right OrElse IsNothing(ContenitorePadre) Then Exit Sub
    If IsNothing(Testo.Tables.GetItem()) Then
      ContenitorePadre.ElencoStampe.ImpostaMenuPOP(Testo, CElencoStampe.TipoPop.Normale, Nothing)
    Else
      ContenitorePadre.ElencoStampe.ImpostaMenuPOP(Testo, CElencoStampe.TipoPop.Tabella, Nothing)
    End If
  End Sub
End Class
