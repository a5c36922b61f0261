''' <summary>
''' This interface has no access modifier, so inside a namespace it defaults to Friend.
''' </summary>
Interface IScript
    Property TableName As String
    ''' <summary>
    ''' These three properties have the same types as the first three parameters shared by every
    ''' Execute overload below.
    ''' </summary>
    Property NT As CPocketSell
    Property DB As CDati
    Property FM As FMain
    ''' <summary>
    ''' Every overload returns a Boolean and takes errore ByRef, so an implementation can hand an
    ''' error back to the caller.
    ''' </summary>
    Function Execute(FM As FMain, NT As CPocketSell, DB As CDati, ByRef errore As CPocketSell.CErrore) As Boolean
    Function Execute(FM As FMain, NT As CPocketSell, DB As CDati, Dettaglio As IDettaglio, ByRef errore As CPocketSell.CErrore) As Boolean
    Function Execute(FM As FMain, NT As CPocketSell, DB As CDati, Dettaglio As IDettaglio, Campo As CDati.CCampoControllo, ByRef errore As CPocketSell.CErrore) As Boolean
    Function Execute(FM As FMain, NT As CPocketSell, DB As CDati, Tabella As CTabella, Riga As DataRow, ByRef errore As CPocketSell.CErrore) As Boolean
    ''' <summary>
    ''' Identifies the target by table name and GGUID string rather than by a CTabella and DataRow.
    ''' </summary>
    Function Execute(FM As FMain, NT As CPocketSell, DB As CDati, NomeTabella As String, GGUID As String, ByRef errore As CPocketSell.CErrore) As Boolean
    Function Execute(FM As FMain, NT As CPocketSell, DB As CDati, Espressioni As CEspressioni, Riga As DataRow, Campo As CDati.CCampoControllo, ByRef errore As CPocketSell.CErrore) As Boolean
End Interface
