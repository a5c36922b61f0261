' Saves a notification to so_notifications and reloads the base metadata tables. SalvaNotifica
' removes duplicates from the pipe-separated recipient list in Uta. It then makes sure a main row
' exists, either by inserting a new GUID or by clearing the copies tied to the existing one.
' Finally it deletes the row or rewrites every column. When there is more than one recipient, it
' adds one copy row per recipient, each linked back to the main GUID through dsp.
' CaricaTabelleBase refreshes the so_tables and so_fields data, then the lists held by Sistema.
Option Strict Off
Imports Newtonsoft.Json

Partial Friend Class CDati

    Public Function SalvaNotifica(Sistema As CSistema, Notifica As CNotifica, ByRef errore As CPocketSell.CErrore) As Boolean

        ' Cleared first so that a True result never carries a stale error; each failing step below
        ' returns False with errore as left by the failing call.
        errore.Reset()

        Try

            Dim VT() As String

            ' With "a|b|a", VT is {a,b,a}; the loop rebuilds Uta as "a|b|" and LT as {a,b}. An
            ' empty Uta splits into one empty element, so LT holds one entry and Uta ends up
            ' empty.
            VT = Split(Notifica.Uta, "|")

            Notifica.Uta = ""

            Dim LT As New List(Of String)

            For i As Integer = 0 To VT.Length - 1
                If LT.Contains(VT(i)) = False Then
                    Notifica.Uta &= VT(i) & "|"
                    LT.Add(VT(i))
                End If
            Next

            ' Drops the trailing pipe left by the loop, so "a|b|" becomes "a|b".
            If Notifica.Uta <> "" Then
                Notifica.Uta = Mid(Notifica.Uta, 1, Len(Notifica.Uta) - 1)
            End If

            Dim nletto As Boolean = Notifica.Letto
            Dim ndsc As String = ""

            ' With several recipients, the main row is written as read and dsc takes the current
            ' user's ID; the per-recipient copies below keep the notification's own Letto value.
            If LT.Count > 1 Then
                nletto = True
                ndsc = Sistema.IDUtente
            End If

            ' An empty GGUID means a new notification, so a skeleton row with only gguid, utc and
            ' tidc is inserted; the UPDATE below fills in the rest.
            If Notifica.GGUID = "" Then

                Dim GUID As String = System.Guid.NewGuid.ToString

                If Sistema.EseguiSQL("INSERT INTO so_notifications (gguid,utc,tidc) VALUES ('" & GUID & "','" & NT.CONVAP(Sistema.NomeUtente) & "'," & NT.NTID() & ")", errore, "4", False) = False Then Return False

                ' Set on the caller's object right away, so the later UPDATE and the dsp links use
                ' it, and the caller sees it even if a later step fails.
                Notifica.GGUID = GUID

            Else

                ' For an existing notification, this hands DB.EliminaDefinitivamenteDaSQLLight the
                ' rows whose dsp is this GUID, which are the copies written by an earlier save, so
                ' the loop below rebuilds them.
                DB.EliminaDefinitivamenteDaSQLLight(Sistema, "SELECT * FROM so_notifications WHERE dsp='" & NT.CONVAP(Notifica.GGUID) & "'", errore)

            End If

            ' ELI = 1 deletes the main row and stops there, skipping the update and the copies.
            If Notifica.ELI = 1 Then

                If Sistema.EseguiSQL("DELETE FROM so_notifications WHERE gguid='" & NT.CONVAP(Notifica.GGUID) & "'", errore, "5", False) = False Then Return False

                ' Only in cloud mode is the deleted GUID also passed to AggiungiACleanBOX.
                If Sistema.Cloud Then
                    If AggiungiACleanBOX(Sistema, "so_notifications", Notifica.GGUID, errore) = False Then Return False
                End If

                Return True

            Else

                Dim SQL As String = ""

                SQL = "UPDATE so_notifications SET tid=" & NT.NTID() & ","
                SQL &= "eli=" & Notifica.ELI.ToString & ","
                SQL &= "arc=" & Notifica.ARC.ToString & ","
                SQL &= "ut='" & NT.CONVAP(Sistema.NomeUtente) & "',"
                SQL &= "gguidp='" & NT.CONVAP(Notifica.GGUIDPadre) & "',"
                SQL &= "tap='" & NT.CONVAP(Notifica.TabellaPadre) & "',"
                SQL &= "uta='" & NT.CONVAP(Notifica.Uta) & "',"
                ' An empty dsp marks this as the main row; copies carry the main GUID here.
                SQL &= "dsp='',"
                SQL &= "dsc='" & NT.CONVAP(ndsc) & "',"
                SQL &= "dsq1=0,"
                SQL &= "dsq2=0,"
                SQL &= "notificationtitle='" & NT.CONVAP(Notifica.Titolo) & "',"
                SQL &= "ttitle='" & NT.CONVAP(Notifica.TemplateTitolo) & "',"
                SQL &= "notificationtype=" & CInt(Notifica.Tipo) & ","
                SQL &= "notificationsystem='" & LCase(SiglaProgramma) & "',"
                SQL &= "remindertype=" & CInt(Notifica.TempoPromemoria) & ","
                SQL &= "notificationdescription='" & NT.CONVAP(Notifica.Descrizione) & "',"
                SQL &= "tdescription='" & NT.CONVAP(Notifica.TemplateDescrizione) & "',"
                SQL &= "param='" & NT.CONVAP(JsonConvert.SerializeObject(Notifica.Parametri)) & "',"
                SQL &= "[date]=" & NT.NDATASQL(Notifica.Data, Sistema.TipoDB) & ","
                SQL &= "noticedate=" & NT.NDATASQL(Notifica.DataNotifica, Sistema.TipoDB) & ","
                SQL &= "[dateb]=" & NT.NDATASQL(Notifica.DataPromemoria, Sistema.TipoDB) & ","
                SQL &= "fielddate='" & NT.CONVAP(Notifica.CampoData) & "',"
                SQL &= "[read]=" & NT.CONVBO(nletto) & ","
                ' A DataFinoA that is Nothing, or whose year is 1 as in an unset Date, is stored
                ' as NULL.
                If IsNothing(Notifica.DataFinoA) = False Then
                    If Notifica.DataFinoA.Year = 1 Then
                        SQL &= "datestop=NULL,"
                    Else
                        SQL &= "datestop=" & NT.NDATASQL(Notifica.DataFinoA, Sistema.TipoDB) & ","
                    End If
                Else
                    SQL &= "datestop=NULL,"
                End If
                SQL &= "repeat=" & Notifica.Ripetizione & " WHERE gguid='" & NT.CONVAP(Notifica.GGUID) & "'"

                If Sistema.EseguiSQL(SQL, errore, "6", False) = False Then Return False

                If LT.Count > 1 Then

                    ' Each distinct recipient, including an empty segment such as the middle of
                    ' "a||b", gets its own row with a fresh GUID. The row is inserted and then
                    ' updated like the main one, but with uta set to that single recipient.
                    For Each utente As String In LT

                        Dim GUID As String = System.Guid.NewGuid.ToString

                        If Sistema.EseguiSQL("INSERT INTO so_notifications (gguid,utc,tidc) VALUES ('" & GUID & "','" & NT.CONVAP(Sistema.NomeUtente) & "'," & NT.NTID() & ")", errore, "4", False) = False Then Return False

                        SQL = "UPDATE so_notifications SET tid=" & NT.NTID() & ","
                        SQL &= "eli=" & Notifica.ELI.ToString & ","
                        SQL &= "arc=" & Notifica.ARC.ToString & ","
                        SQL &= "ut='" & NT.CONVAP(Sistema.NomeUtente) & "',"
                        SQL &= "gguidp='" & NT.CONVAP(Notifica.GGUIDPadre) & "',"
                        SQL &= "tap='" & NT.CONVAP(Notifica.TabellaPadre) & "',"
                        SQL &= "uta='" & NT.CONVAP(utente) & "',"
                        SQL &= "dsp='" & NT.CONVAP(Notifica.GGUID) & "',"
                        SQL &= "dsc='" & NT.CONVAP(ndsc) & "',"
                        SQL &= "dsq1=0,"
                        SQL &= "dsq2=0,"
                        SQL &= "notificationtitle='" & NT.CONVAP(Notifica.Titolo) & "',"
                        SQL &= "ttitle='" & NT.CONVAP(Notifica.TemplateTitolo) & "',"
                        SQL &= "notificationtype=" & CInt(Notifica.Tipo) & ","
                        SQL &= "notificationsystem='" & LCase(SiglaProgramma) & "',"
                        SQL &= "remindertype=" & CInt(Notifica.TempoPromemoria) & ","
                        SQL &= "notificationdescription='" & NT.CONVAP(Notifica.Descrizione) & "',"
                        SQL &= "tdescription='" & NT.CONVAP(Notifica.TemplateDescrizione) & "',"
                        SQL &= "param='" & NT.CONVAP(JsonConvert.SerializeObject(Notifica.Parametri)) & "',"
                        SQL &= "[date]=" & NT.NDATASQL(Notifica.Data, Sistema.TipoDB) & ","
                        SQL &= "noticedate=" & NT.NDATASQL(Notifica.DataNotifica, Sistema.TipoDB) & ","
                        SQL &= "[dateb]=" & NT.NDATASQL(Notifica.DataPromemoria, Sistema.TipoDB) & ","
                        SQL &= "fielddate='" & NT.CONVAP(Notifica.CampoData) & "',"
                        SQL &= "[read]=" & NT.CONVBO(Notifica.Letto) & ","
                        If IsNothing(Notifica.DataFinoA) = False Then
                            If Notifica.DataFinoA.Year = 1 Then
                                SQL &= "datestop=NULL,"
                            Else
                                SQL &= "datestop=" & NT.NDATASQL(Notifica.DataFinoA, Sistema.TipoDB) & ","
                            End If
                        Else
                            SQL &= "datestop=NULL,"
                        End If
                        ' Targets the copy's new GUID, not the main row.
                        SQL &= "repeat=" & Notifica.Ripetizione & " WHERE gguid='" & GUID & "'"

                        If Sistema.EseguiSQL(SQL, errore, "6", False) = False Then Return False

                    Next

                End If

            End If

        Catch ex As Exception

            ' Any exception becomes error E242. Uta and GGUID may already have been changed on the
            ' caller's object by then.
            errore.CodiceErrore = "E242"
            errore.MessaggioErrore = ex.Message
            Return False

        End Try

        Return True

    End Function

    Public Function CaricaTabelleBase(Sistema As CSistema, ByRef errore As CPocketSell.CErrore) As Boolean

        Try

            ' Cleared before anything is reloaded.
            Sistema.DescrizioneAI = ""

            ' Only rows with eli=0 are loaded; fields come sorted by columnindex.
            TabellaTabelle = Sistema.Tabella("SELECT * FROM so_tables WHERE eli=0")
            TabellaCampi = Sistema.Tabella("SELECT * FROM so_fields WHERE eli=0 ORDER BY columnindex")

            ' Emptied before CaricaListe runs, so no entries from a previous load survive.
            ElencoTabelleDB.Clear()

            If Sistema.CaricaListe(errore) = False Then Return False

        Catch ex As Exception

            ' Any exception during loading becomes error E001 with the exception's message. Unlike
            ' SalvaNotifica, errore is not reset on entry.
            errore.CodiceErrore = "E001"
            errore.MessaggioErrore = ex.Message
            Return False

        End Try

        Return True

    End Function

End Class
