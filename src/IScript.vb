''' <summary>
''' This interface has no access modifier, so inside a namespace it defaults to Friend.
''' </summary>
Interface IScript
    Property TableName As String
    Property NT As CPocketSell
    Property DB As CDati
    Property FM As FMain
End Interface
