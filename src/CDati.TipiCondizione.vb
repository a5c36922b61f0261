Partial Friend Class CDati

  ''' <summary>Codici "CO" delle condizioni dei trigger (FTrigger: 3 = MIN ... 6 = MAXEQUAL)</summary>
  Public Enum CooperazioneCondizioni
    Uguale = 1
    Diverso = 2
    Minore = 3
    MinoreUguale = 4
    Maggiore = 5
    MaggioreUguale = 6
    Between = 7
    NotBetween = 8
    Contiene = 9
  End Enum

  ''' <summary>Stessi codici "CO" per le condizioni delle espressioni</summary>
  Public Enum TipoCondizione
    UgualeA = 1
    DiversoDa = 2
    StrettamenteMinoreDi = 3
    MinoreUgualeDi = 4
    StrettamenteMaggioreDi = 5
    MaggioreUgualeDi = 6
    CompresoTra = 7
    StrettamenteCompreso = 8
    Contiene = 9
  End Enum

  Friend Class CUtente
    ''' <summary>Bit delle categorie utente (so_localusers.categories); 1 = amministratore</summary>
    Public Enum Categoria
      CategoriaAdmin = 1
    End Enum
  End Class
End Class
