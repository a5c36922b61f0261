''' <summary>
''' Azioni di un pulsante di campo: il valore è il "type" del JSON salvato da FPulsante.
''' </summary>
Friend Class CAzioneCampo
  Public Enum TipoAzione
    Nessuna = 0
    OpenLink = 1
    ScriptLua = 2
    InserisciValori = 3
    Formula = 4
    FinestraFunzionale = 5
    IdModulo = 8
  End Enum
End Class
