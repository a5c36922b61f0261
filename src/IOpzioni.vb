''' <summary>
''' Options contract with a read-only MODATT flag and Salva, returning errors by reference.
''' </summary>
Friend Interface IOpzioni
    ReadOnly Property MODATT As Boolean
    Function Salva(ByRef errore As CPocketSell.CErrore) As Boolean
End Interface
