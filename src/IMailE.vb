''' <summary>
''' Contract for a mail message that Send dispatches, returning success.
''' </summary>
Public Interface IMailE
    Property Subject As String
    Property Text As String
    Property MailTO As String
    Property AttachmentList As List(Of String)
    Function Send(string_error As String) As Boolean
End Interface
