''' <summary>
''' Shows a read-only grid of used and remaining quota per item, either as the local free-edition
''' limits table or as quota figures fetched from the cloud account. The constructor locks the grid,
''' applies colours and adds the three columns dati, usato and liberi. Setting Tipo then fills the
''' rows, so the columns already exist when the data arrives. On any load error the message is shown
''' and the grid keeps its previous content.
''' </summary>
Friend Class FSpazio
  Public Enum TipoLettura
    Nessuna
    Gratis
    Cloud
  End Enum

  ''' <summary>
  ''' With the default Nessuna, nothing is loaded until Tipo is set to Gratis or Cloud.
  ''' </summary>
  Private _tipo As TipoLettura = TipoLettura.Nessuna
  ''' <summary>
  ''' Write-only: each assignment, even of the same value, reruns the matching load.
  ''' </summary>
  Public WriteOnly Property Tipo As TipoLettura
    Set(value As TipoLettura)
      _tipo = value

      If _tipo = TipoLettura.Gratis Then
        Dim Tabella As DataTable = DB.EstraiLimitiGratis(NT.Sistema, Errore)
        If IsNothing(Tabella) Then ' Se non sono riuscito a scaricare gli spazi
          FM.VisualizzaErrore(Errore.MessaggioErrore)
          Exit Property ' Non proseguo
        End If

        CTabella1.TabellaDati = Tabella  ' Definisco la tabella da visualizzare
        CTabella1.VistaGriglia.OptionsView.ShowAutoFilterRow = False
      End If

      ' Cloud
      If _tipo = TipoLettura.Cloud Then
        ' The indexed FM property set to True shows a busy notice with this title and text. It is
        ' reset on the next step before the null check, so the notice is cleared on failure too.
        FM(NT.TR("CLOUD"), NT.TR("DOWNDATASIZECLOUD")) = True    ' Segnalo che sto scaricando
        Dim Info As Dictionary(Of String, Object) = New CSincro().RecuperaSpazioCloud(NT.AccountMCP(NT.AccountAttuale), NT.Sistema, Errore)
        FM("", "") = False
        If IsNothing(Info) Then
          FM.VisualizzaErrore(Errore.MessaggioErrore)
          Exit Property ' Non proseguo
        End If

        ' Here the table is only a template for its columns: its rows are cleared and rebuilt from
        ' the cloud data.
        Dim Tabella As DataTable = DB.EstraiLimitiGratis(NT.Sistema, Errore)
        If IsNothing(Tabella) Then
          FM.VisualizzaErrore(Errore.MessaggioErrore)
          Exit Property ' Non proseguo
        End If

        ' Paired with EndDataUpdate at the end of this block, so the grid redraws once after all
        ' rows are added.
        CTabella1.VistaGriglia.BeginDataUpdate()
        Tabella.Rows.Clear()
        ' Each quota_tables entry becomes one row with liberi = limit - usage. For example, limit
        ' 100 and usage 97 give liberi 3 and CC 4. Limit 50 and usage 50 give liberi 0 and CC 1.
        ' Anything above 5 keeps CC 0.
        For Each Elemento As Newtonsoft.Json.Linq.JObject In Info("quota_tables")
          Dim Riga As DataRow = Tabella.NewRow
          Riga("dati") = Elemento("lgroup").ToString
          Riga("usato") = Elemento("usage").ToObject(Of Single)
          Riga("liberi") = Elemento("limit").ToObject(Of Single) - Elemento("usage").ToObject(Of Single)
          Riga("CC") = 0
          If Riga("liberi") <= 0 Then
            Riga("CC") = 1
          ElseIf Riga("liberi") <= 5 Then
            Riga("CC") = 4
          End If
          Tabella.Rows.Add(Riga)
        Next

        ' The users row is added only when the system prices by user, and it uses the same
        ' thresholds as the table rows.
        If NT.Sistema.Prezzo_Per_Utenti Then
          Dim RigaUtenti As DataRow = Tabella.NewRow
          RigaUtenti("dati") = NT.TR("USERS")
          RigaUtenti("usato") = Info("quota_users")("usage").ToObject(Of Single)
          RigaUtenti("liberi") = Info("quota_users")("limit").ToObject(Of Single) - Info("quota_users")("usage").ToObject(Of Single)
          RigaUtenti("CC") = 0
          If RigaUtenti("liberi") <= 0 Then
            RigaUtenti("CC") = 1
          ElseIf RigaUtenti("liberi") <= 5 Then
            RigaUtenti("CC") = 4
          End If
          Tabella.Rows.Add(RigaUtenti)
        End If

        ' Spazio totale in Mbyte
        Dim MbyteSpazio As Newtonsoft.Json.Linq.JObject = Info("quota_mbytes")
        ' The storage row is always added with CC 2, whatever space remains, because it gets no
        ' threshold check.
        Dim RigaSpazio As DataRow = Tabella.NewRow
        RigaSpazio("CC") = 2
        RigaSpazio("dati") = NT.TR("MBYTECLOUD")
        RigaSpazio("usato") = MbyteSpazio("usage").ToObject(Of Single)
        RigaSpazio("liberi") = MbyteSpazio("limit").ToObject(Of Single) - MbyteSpazio("usage").ToObject(Of Single)
        Tabella.Rows.Add(RigaSpazio)

        CTabella1.TabellaDati = Tabella   ' Definisco la tabella da visualizzare
        CTabella1.VistaGriglia.OptionsView.ShowAutoFilterRow = False
        CTabella1.VistaGriglia.EndDataUpdate()
      End If
    End Set
  End Property

  Sub New()
    ' La chiamata è richiesta da Progettazione Windows Form.
    InitializeComponent()

    ' Aggiungi le eventuali istruzioni di inizializzazione dopo la chiamata a InitializeComponent().
    Text = NT.TR("SPACEUTILES")

    ' Hides the buttons and blocks moving, resizing, filtering and sorting, so the grid only
    ' displays data.
    CTabella1.VisualizzaBottoniSettaggi = False
    CTabella1.VisualizzaBottoni = False
    CTabella1.VistaGriglia.OptionsCustomization.AllowColumnMoving = False
    CTabella1.VistaGriglia.OptionsCustomization.AllowColumnResizing = False
    CTabella1.VistaGriglia.OptionsCustomization.AllowFilter = False
    CTabella1.VistaGriglia.OptionsCustomization.AllowSort = False
    CTabella1.VistaGriglia.OptionsView.ShowIndicator = False

		LookAndFeel.SkinName = SkinFinestra ' Setto lo skin
    BackColor = NT.ColoreSfondo
    TableLayoutPanel1.BackColor = NT.ColoreSfondo
    CTabella1.Sfondo = NT.ColoreSfondo

    SimpleButton4.Text = NT.TR("OK")

    ' Creo le colonne
    DB.AggiungiColonnaGriglia(NT.Sistema, CTabella1.VistaGriglia, CTabella1, New CDati.CCampo(CDati.TipoCampo.Testo, "dati", NT.TR("DATAS"), 200, NT.ColoreTestoColonna, NT.ColoreSfondoColonna), False, Errore, False).AppearanceCell.BackColor = NT.ColoreSfondoColonna
    With DB.AggiungiColonnaGriglia(NT.Sistema, CTabella1.VistaGriglia, CTabella1, New CDati.CCampo(CDati.TipoCampo.NumeroVirgola, "usato", NT.TR("DATAUSES"), 70, NT.ColoreTestoColonna, NT.ColoreSfondoColonna), False, Errore, False)
      .OptionsColumn.FixedWidth = True
      .AppearanceCell.BackColor = NT.ColoreSfondoColonna
    End With
    With DB.AggiungiColonnaGriglia(NT.Sistema, CTabella1.VistaGriglia, CTabella1, New CDati.CCampo(CDati.TipoCampo.NumeroVirgola, "liberi", NT.TR("DATAFREE"), 70, NT.ColoreTestoColonna, NT.ColoreSfondoColonna), False, Errore, False)
      .OptionsColumn.FixedWidth = True
      .AppearanceCell.BackColor = NT.ColoreSfondoColonna
    End With
    ' Rows cannot be selected, and no selection highlight is drawn.
    CTabella1.DisattivaSelezione = True  ' Disabilito la selezione delle righe
    CTabella1.EvidenziaSelezione = False
  End Sub

  Private Sub SimpleButton4_Click(sender As Object, e As EventArgs) Handles SimpleButton4.Click
    Close()
  End Sub

  ''' <summary>
  ''' Per-group record holding a name, a label, a list of table names, and a limit and used amount,
  ''' both starting at 0.
  ''' </summary>
  Private Class DatGruppi
    Public NomeGruppo As String = ""
    Public EtichettaGruppo As String = ""
    Public Tabelle As List(Of String) = New List(Of String)
    Public Limite As Single = 0
    Public Usato As Single = 0
  End Class

  Private Gruppi As Dictionary(Of String, DatGruppi) = New Dictionary(Of String, DatGruppi)
End Class
