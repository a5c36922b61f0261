''' <summary>
''' Base of the VB script classes (CScript_* in Generic.vb and in the Script_* templates): every
''' IScript member a script does not re-implement does nothing and returns True, so each class
''' implements only the Execute its event calls.
''' </summary>
MustInherit Class CScriptBase : Implements IScript
    Private Property NomeTabella As String = "" Implements IScript.TableName
    Private Property NTBase As CPocketSell Implements IScript.NT
    Private Property DBBase As CDati Implements IScript.DB
    Private Property FMBase As FMain Implements IScript.FM

    Private Function Nessuna(FM As FMain, NT As CPocketSell, DB As CDati, ByRef errore As CPocketSell.CErrore) As Boolean Implements IScript.Execute
        errore.Reset() : Return True
    End Function
    Private Function Nessuna(FM As FMain, NT As CPocketSell, DB As CDati, Dettaglio As IDettaglio, ByRef errore As CPocketSell.CErrore) As Boolean Implements IScript.Execute
        errore.Reset() : Return True
    End Function
    Private Function Nessuna(FM As FMain, NT As CPocketSell, DB As CDati, Dettaglio As IDettaglio, Campo As CDati.CCampoControllo, ByRef errore As CPocketSell.CErrore) As Boolean Implements IScript.Execute
        errore.Reset() : Return True
    End Function
    Private Function Nessuna(FM As FMain, NT As CPocketSell, DB As CDati, Tabella As CTabella, Riga As DataRow, ByRef errore As CPocketSell.CErrore) As Boolean Implements IScript.Execute
        errore.Reset() : Return True
    End Function
    Private Function Nessuna(FM As FMain, NT As CPocketSell, DB As CDati, NomeTabella As String, GGUID As String, ByRef errore As CPocketSell.CErrore) As Boolean Implements IScript.Execute
        errore.Reset() : Return True
    End Function
    Private Function Nessuna(FM As FMain, NT As CPocketSell, DB As CDati, Espressioni As CEspressioni, Riga As DataRow, Campo As CDati.CCampoControllo, ByRef errore As CPocketSell.CErrore) As Boolean Implements IScript.Execute
        errore.Reset() : Return True
    End Function
End Class
