''' <summary>
''' Hands a mail (recipients, subject, body) to the system's mail program through a mailto: link.
''' A mailto: link carries no files, so the attachments are listed at the end of the body and
''' their folder is opened for the user to attach them.
''' </summary>
Friend Class CInviaMail

    Private ReadOnly Destinatari As New List(Of String)
    Private ReadOnly Allegati As New List(Of String)

    Public Sub AddRecipientTo(Indirizzo As String)
        If Trim(Indirizzo) <> "" Then Destinatari.Add(Trim(Indirizzo))
    End Sub

    Public Sub AddAttachment(Percorso As String)
        Allegati.Add(Percorso)
    End Sub

    Public Sub SendMailPopup(Oggetto As String, Corpo As String)
        Try
            For Each A As String In Allegati
                Corpo &= vbCrLf & A
            Next
            If Allegati.Count > 0 Then Process.Start(IO.Path.GetDirectoryName(Allegati(0)))
            Process.Start("mailto:" & String.Join(",", Destinatari) & "?subject=" & Uri.EscapeDataString(Trim(Oggetto)) & "&body=" & Uri.EscapeDataString(Corpo))
        Catch ex As Exception
            MMain.FM.VisualizzaErrore(ex.Message)
        End Try
    End Sub

End Class
