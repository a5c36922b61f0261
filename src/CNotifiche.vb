Imports System.Data.OleDb

''' <summary>
''' Notifications and reminders panel of FMain: the signed-in user's unread notifications
''' (so_notifications), soonest first. After a failed Aggiorna it shows the error (ERRORE view).
''' </summary>
Friend Class CNotifiche : Inherits UserControl

    Public Enum TipoVisualizzazione
        Prossime = 0
        ERRORE = 1
    End Enum

    Public Property Visualizzazione As TipoVisualizzazione = TipoVisualizzazione.Prossime

    Friend WithEvents Titolo As New Label With {.Dock = DockStyle.Top, .Height = 30, .TextAlign = ContentAlignment.MiddleLeft, .Font = New Font("Calibri", 12)}
    Friend WithEvents Elenco As New ListBox With {.Dock = DockStyle.Fill, .BorderStyle = BorderStyle.None, .IntegralHeight = False}

    Public Sub New()
        Me.BackColor = MMain.NT.ColoreSfondo
        Controls.Add(Elenco)
        Controls.Add(Titolo)
    End Sub

    Public Function Aggiorna(ByRef errore As CPocketSell.CErrore) As Boolean
        errore.Reset()
        Try
            Titolo.Text = MMain.NT.TR("NOTIFY")
            Elenco.Items.Clear()
            ' uta is a pipe-separated list of user ids, matched whole as in CDPromemoria.
            Dim T As New DataTable
            Using CMD As New OleDbCommand("SELECT * FROM so_notifications WHERE eli=0 AND [read]=0 AND '|' + uta + '|' LIKE ? ORDER BY noticedate", MMain.NT.Sistema.CN)
                CMD.Parameters.AddWithValue("uta", "%|" & CStr(MMain.NT.Sistema.IDUtente) & "|%")
                Using DA As New OleDbDataAdapter(CMD)
                    DA.Fill(T)
                End Using
            End Using
            For Each R As DataRow In T.Rows
                Dim N As CDati.CNotifica = MMain.DB.CreaCNotifica(R, errore)
                If N Is Nothing Then Exit Try
                Elenco.Items.Add(Format(N.DataNotifica, "g") & "  " & MMain.NT.TRD(N.Titolo) & "  " & MMain.NT.TRD(N.Descrizione))
            Next
            Visualizzazione = TipoVisualizzazione.Prossime
            Return True
        Catch ex As Exception
            errore.CodiceErrore = "E964"
            errore.MessaggioErrore = ex.Message
        End Try
        Visualizzazione = TipoVisualizzazione.ERRORE
        Elenco.Items.Clear()
        Elenco.Items.Add(errore.MessaggioErrore)
        Return False
    End Function

End Class
