' Fills placeholder templates from a data row, a table's detail, constants and parameters, and
' uses the filled templates to keep stored reminder notifications and mobile-scheme labels in step
' with edited records. Both CreaAbbinamenti overloads take the tokens that
' NT.EstraiListaCondizioni returns, replace "[field]", "{field}" and "$name" tokens, and then call
' SostituizioneChiaviSpeciali. AggiornaPromemoriaTabella and AggiornaPromemoriaDettaglio reload
' the live notifications of one record, rebuild their title and description, recompute their dates
' from the field named in fielddate, and write an UPDATE only when something differs.
' AggiornaEtichetteSchemiMobili rewrites one column's labels inside each JSON scheme stored for a
' table. Errors go into CErrore objects with distinct codes, and the methods return False or an
' empty string.
Partial Friend Class CDati

    ''' <summary>
    ''' Returns an empty string for an empty template, and also when any step throws; in that case
    ''' code E237 is recorded in Errore. Tokens whose first character is not "[", "{" or "$" are
    ''' left in the text unchanged.
    ''' </summary>
    Public Function CreaAbbinamenti(Sistema As CSistema, Tabella As CTabella, Riga As DataRow, Abbinamento As String) As String
        If Abbinamento = "" Then
            CreaAbbinamenti = ""
            Exit Function
        End If

        Try
            Dim t As String = Abbinamento

            Dim ls As List(Of String) = NT.EstraiListaCondizioni(Abbinamento)
            Dim sK As String = ""
            Dim sT As String = ""

            For Each k As String In ls
                ' The key drops only the leading character for "$" tokens but drops both
                ' delimiters for the others. For example, "[nome]" gives "nome" and "$ABC" gives
                ' "ABC".
                sT = Mid(k, 1, 1)
                If sT = "$" Then
                    sK = Mid(k, 2, Len(k) - 1)
                Else
                    sK = Mid(k, 2, Len(k) - 2)
                End If
                Select Case sT
                    Case "["
                        ' This overload has no Contains check, so an unknown column name makes
                        ' Riga(sK) throw, and the method returns "". Replace changes every
                        ' occurrence, so a token that is listed twice simply finds nothing left to
                        ' replace the second time.
                        t = Replace(t, k, DB.ConvertiValoreRigaInStringa(Sistema, Riga.Table.Columns(sK), Riga(sK), True))
                    Case "{"
                        ' When the table has no detail, "{...}" tokens stay in the result as they
                        ' were written.
                        If (Not IsNothing(Tabella.Dettaglio)) Then
                            t = Replace(t, k, DB.ConvertiValoreCampoInStringa(Sistema, Tabella.Dettaglio.ElencoCampi(sK), Tabella.Dettaglio.ElencoCampi(sK)(False), True))
                        End If
                    Case "$"
                        ' Constants are looked up by the whole token, "$" included, not by sK. A
                        ' token that is not a constant is also passed whole to NT.CPARAMETRO.
                        If (DB.Costanti.ContainsKey(k)) Then
                            t = Replace(t, k, CStr(DB.Costanti(k)))
                        Else
                            t = Replace(t, k, NT.CPARAMETRO(k))
                        End If
                End Select
            Next k

            SostituizioneChiaviSpeciali(Sistema, t)

            CreaAbbinamenti = t

        Catch ex As Exception

            Errore.Reset()
            Errore.CodiceErrore = "E237"
            Errore.MessaggioErrore = ex.Message

            CreaAbbinamenti = ""

        End Try


    End Function

    ''' <summary>
    ''' Works like the first overload but without a table. "{...}" tokens are never replaced, and
    ''' "[field]" tokens naming a missing column are left in place instead of failing.
    ''' FormattaValore is passed on to the value conversion. Failures record E238.
    ''' </summary>
    Public Function CreaAbbinamenti(Sistema As CSistema, Riga As DataRow, Abbinamento As String, Optional FormattaValore As Boolean = True) As String
        If Abbinamento = "" Then
            CreaAbbinamenti = ""
            Exit Function
        End If

        Try
            Dim t As String = Abbinamento

            Dim ls As List(Of String) = NT.EstraiListaCondizioni(Abbinamento)
            Dim sK As String = ""
            Dim sT As String = ""

            For Each k As String In ls
                sT = Mid(k, 1, 1)
                If sT = "$" Then
                    sK = Mid(k, 2, Len(k) - 1)
                Else
                    sK = Mid(k, 2, Len(k) - 2)
                End If
                Select Case sT
                    Case "["
                        ' Checking the column first lets one template serve rows from tables that
                        ' lack some of its fields.
                        If (Riga.Table.Columns.Contains(sK)) Then
                            t = Replace(t, k, DB.ConvertiValoreRigaInStringa(Sistema, Riga.Table.Columns(sK), Riga(sK), FormattaValore))
                        End If
                    Case "$"
                        If (DB.Costanti.ContainsKey(k)) Then
                            t = Replace(t, k, CStr(DB.Costanti(k)))
                        Else
                            t = Replace(t, k, NT.CPARAMETRO(k))
                        End If
                End Select
            Next k

            SostituizioneChiaviSpeciali(Sistema, t)

            CreaAbbinamenti = t

        Catch ex As Exception

            Errore.Reset()
            Errore.CodiceErrore = "E238"
            Errore.MessaggioErrore = ex.Message

            CreaAbbinamenti = ""

        End Try


    End Function

    ''' <summary>
    ''' Returns False on the first failing UPDATE or exception, and True otherwise.
    ''' PromemoriaCambiati is only ever set to True here, never cleared, so the caller must start it
    ''' at False; it can then collect changes across several calls.
    ''' </summary>
    Public Function AggiornaPromemoriaTabella(Sistema As CSistema, Tabella As CTabella, Riga As DataRow, ByRef PromemoriaCambiati As Boolean, ByRef errore As CPocketSell.CErrore) As Boolean
        errore.Reset()
        Try
            Dim Modificato As Boolean = False
            ' Selects the record's notifications that are not marked eli, newest noticedate first.
            ' The query and the template filling go through MMain.NT.Sistema, while the user name,
            ' date format and UPDATE use the Sistema argument.
            Dim Notifiche As DataTable = MMain.NT.Sistema.Tabella("SELECT * FROM so_notifications WHERE tap='" & NT.CONVAP(Tabella.NomeTabella) & "' AND gguidp='" & Riga("gguid") & "' AND eli = 0 ORDER by noticedate DESC")
            For Each Notifica As DataRow In Notifiche.Rows
                ' Reset for each notification, so one changed notification does not force
                ' rewriting the others.
                Modificato = False
                Dim NotificationTitle As String = DB.CreaAbbinamenti(MMain.NT.Sistema, Tabella, Riga, Notifica("ttitle"))
                Dim NotificationDescription As String = DB.CreaAbbinamenti(MMain.NT.Sistema, Tabella, Riga, Notifica("tdescription"))
                Dim datea As Date ' DataA della promemoria 
                Dim dateb As Date ' DataB = Noticedate
                ' The names cross over: datea holds the stored dateb column and is written back to
                ' [dateb], while dateb holds noticedate. A DBNull in either column makes the
                ' assignment throw, which ends the whole method with E240.
                datea = Notifica("dateb")
                dateb = Notifica("noticedate")
                ' A change in the rebuilt text alone is enough to trigger an update, even when
                ' fielddate is empty and the dates stay as stored.
                If (Notifica("notificationtitle") <> NotificationTitle) Or (Notifica("notificationdescription") <> NotificationDescription) Then
                    Modificato = True
                End If
                If Notifica("fielddate") <> "" Then
                    Dim NomeCampo As String = MMain.NT.NPAR(CStr(Notifica("fielddate")))
                    ' When the field is unknown to the table or its value is DBNull, both dates
                    ' keep their stored values.
                    If Tabella.ElencoCampi.ContainsKey(NomeCampo) AndAlso Not IsDBNull(Riga(NomeCampo)) Then
                        ' Ricavo la nuova data noticedate 
                        dateb = CDate(Riga(NomeCampo))
                        ' noticedate takes the raw field value, but datea is compared with the
                        ' time computed from that value and the notification's type.
                        Dim CalcolaTempoDataNotice As DateTime = NT.CalcolaTempoPromemoria(CDate(Riga(NomeCampo)), CType(Notifica("notificationtype"), CNotifica.TipiPromemoria))
                        ' Verifico se il campo data esaminato ha il dtype e se deve visualizzare l'ora con la scheda 
                        ' allo scopo di variare anche il datea di indicazione all'utente 
                        If Tabella.ElencoCampi(NomeCampo).Stile.ContainsKey("dtype") Then
                            ' The dtype style decides how much of datea may change. Date-only
                            ' fields keep datea's own clock time, and every other case takes the
                            ' computed time whole.
                            Select Case CStr(Tabella.ElencoCampi(NomeCampo).Stile("dtype"))
                                Case "data", "date"
                                    ' Verifico solo il giorno/mese/anno e se eventualmente diverso e aggiorno la datea con l'ora originale
                                    If (datea.Year <> CalcolaTempoDataNotice.Year) Or (datea.Month <> CalcolaTempoDataNotice.Month) Or (datea.Day <> CalcolaTempoDataNotice.Day) Then
                                        ' For example, a stored datea of day 10 at 09:30:00 with a
                                        ' computed time of day 12 at 00:00 becomes day 12 at
                                        ' 09:30:00. A computed day equal to the stored one causes
                                        ' no change.
                                        datea = New Date(CalcolaTempoDataNotice.Year, CalcolaTempoDataNotice.Month, CalcolaTempoDataNotice.Day, datea.Hour, datea.Minute, datea.Second)
                                        Modificato = True
                                    End If
                                Case "ora", "dataora", "time"
                                    ' Comparing fields down to the second ignores milliseconds, so
                                    ' differences below one second do not count as a change.
                                    If (datea.Year <> CalcolaTempoDataNotice.Year) Or (datea.Month <> CalcolaTempoDataNotice.Month) Or (datea.Day <> CalcolaTempoDataNotice.Day) Or (datea.Hour <> CalcolaTempoDataNotice.Hour) Or (datea.Minute <> CalcolaTempoDataNotice.Minute) Or (datea.Second <> CalcolaTempoDataNotice.Second) Then
                                        datea = CalcolaTempoDataNotice
                                        Modificato = True
                                    End If
                                Case Else
                                    ' Verifico tutto
                                    If (datea.Year <> CalcolaTempoDataNotice.Year) Or (datea.Month <> CalcolaTempoDataNotice.Month) Or (datea.Day <> CalcolaTempoDataNotice.Day) Or (datea.Hour <> CalcolaTempoDataNotice.Hour) Or (datea.Minute <> CalcolaTempoDataNotice.Minute) Or (datea.Second <> CalcolaTempoDataNotice.Second) Then
                                        datea = CalcolaTempoDataNotice
                                        Modificato = True
                                    End If
                            End Select
                        Else
                            ' Verifico tutto
                            If (datea.Year <> CalcolaTempoDataNotice.Year) Or (datea.Month <> CalcolaTempoDataNotice.Month) Or (datea.Day <> CalcolaTempoDataNotice.Day) Or (datea.Hour <> CalcolaTempoDataNotice.Hour) Or (datea.Minute <> CalcolaTempoDataNotice.Minute) Or (datea.Second <> CalcolaTempoDataNotice.Second) Then
                                datea = CalcolaTempoDataNotice
                                Modificato = True
                            End If
                        End If

                    End If
                End If
                ' The rewrite clears the arc and read flags, stamps a new tid and the user, and
                ' stores both texts and both dates. It targets the single notification by its
                ' gguid.
                If Modificato Then
                    Dim S As String = ""
                    S = "UPDATE so_notifications SET tid=" & NT.NTID() & ","
                    S = S & "arc=0," ' Con il ripristino riporto anche gli eventuali archiviati a puliti
                    S = S & "ut='" & NT.CONVAP(Sistema.NomeUtente) & "',"
                    S = S & "notificationtitle='" & NT.CONVAP(NotificationTitle) & "',"
                    S = S & "notificationdescription='" & NT.CONVAP(NotificationDescription) & "',"
                    S = S & "noticedate=" & NT.NDATASQL(dateb, Sistema.TipoDB) & ","
                    S = S & "[dateb]=" & NT.NDATASQL(datea, Sistema.TipoDB) & ","
                    S = S & "[read]=0 WHERE gguid='" & Notifica("gguid") & "'"
                    ' On failure the method stops at once. Notifications already updated earlier
                    ' in the loop are not reverted here.
                    If Not Sistema.EseguiSQL(S, errore, "1", False) Then
                        Return False
                    End If
                    ' Only set after a successful UPDATE, so a failed statement leaves the flag
                    ' untouched for this notification.
                    PromemoriaCambiati = True
                End If
            Next
        Catch ex As Exception
            errore.CodiceErrore = "E240"
            errore.MessaggioErrore = ex.Message
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' For every scheme row of the table, rewrites the LAB and LAB2 labels of the entry whose NC
    ''' matches NomeCampo without regard to case. Only changed schemes are written back, and the
    ''' first failure returns False.
    ''' </summary>
    Public Function AggiornaEtichetteSchemiMobili(Sistema As CSistema, Nometabella As String, NomeCampo As String, Etichetta As String, Etichetta2 As String, ByRef errore As CPocketSell.CErrore) As Boolean
        errore.Reset()
        Try
            Dim Modificato As Boolean = False
            Dim ElencoSchemiMobili As DataTable = Sistema.Tabella("SELECT * FROM so_schemesmo WHERE tablename='" & NT.CONVAP(Nometabella) & "'")
            For Each SchemaMobile As DataRow In ElencoSchemiMobili.Rows
                Modificato = False
                ' Carico lo schema originale 
                Dim ds As Newtonsoft.Json.Linq.JArray = Newtonsoft.Json.JsonConvert.DeserializeObject(Of Newtonsoft.Json.Linq.JArray)(SchemaMobile("schemetable"))
                For Each d As Newtonsoft.Json.Linq.JObject In ds
                    ' An entry without NC or LAB makes ToString throw on Nothing, which aborts all
                    ' the remaining schemes.
                    If LCase(d("NC").ToString) = LCase(NomeCampo) Then
                        If d("LAB").ToString <> Etichetta Or d("LAB2").ToString <> Etichetta2 Then
                            Modificato = True
                            d("LAB") = Etichetta
                            d("LAB2") = Etichetta2
                            ' Leaves the loop after the first entry it changes. A matching entry
                            ' that already carries both labels does not stop the search, so a
                            ' later duplicate can still be updated.
                            Exit For
                        End If
                    End If
                Next
                If Modificato Then
                    Dim S As String = "UPDATE so_schemesmo SET tid=" & NT.NTID() & ","
                    ' The user name comes from NT.Sistema, not from the Sistema argument used for
                    ' the query and the UPDATE.
                    S = S & "ut='" & NT.CONVAP(NT.Sistema.NomeUtente) & "',"
                    ' The whole array, with the edited entry, is serialized again and replaces the
                    ' stored scheme.
                    S = S & "schemetable='" & NT.CONVAP(Newtonsoft.Json.JsonConvert.SerializeObject(ds)) & "' WHERE gguid='" & SchemaMobile("gguid") & "'"
                    If Not Sistema.EseguiSQL(S, errore, "2", False) Then
                        Return False
                    End If
                End If
            Next
        Catch ex As Exception
            errore.CodiceErrore = "E240A"
            errore.MessaggioErrore = ex.Message
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Same flow as AggiornaPromemoriaTabella, but the texts and field values come from the detail
    ''' object rather than a DataRow. Every database call goes through the Sistema argument.
    ''' Failures record E241, and EseguiSQL is called with the tag "3".
    ''' </summary>
    Public Function AggiornaPromemoriaDettaglio(Sistema As CSistema, Dettaglio As IDettaglio, ByRef PromemoriaCambiati As Boolean, ByRef errore As CPocketSell.CErrore) As Boolean
        errore.Reset()
        Try
            Dim Modificato As Boolean = False
            ' Notifications are matched on the detail's table name and GGUID, and both values pass
            ' through NT.CONVAP before being placed in the query.
            Dim Notifiche As DataTable = Sistema.Tabella("SELECT * FROM so_notifications WHERE tap='" & NT.CONVAP(Dettaglio.NomeTabella) & "' AND gguidp='" & NT.CONVAP(Dettaglio.GGUID) & "' AND eli = 0 ORDER by noticedate DESC")
            For Each Notifica As DataRow In Notifiche.Rows
                Modificato = False
                ' Uses a CreaAbbinamenti overload that takes the detail object, so its tokens are
                ' resolved against the detail's fields.
                Dim NotificationTitle As String = DB.CreaAbbinamenti(Sistema, Dettaglio, Notifica("ttitle"))
                Dim NotificationDescription As String = DB.CreaAbbinamenti(Sistema, Dettaglio, Notifica("tdescription"))
                Dim datea As Date
                Dim dateb As Date ' DataB = Noticedate
                datea = Notifica("dateb")
                dateb = Notifica("noticedate")
                If (Notifica("notificationtitle") <> NotificationTitle) Or (Notifica("notificationdescription") <> NotificationDescription) Then
                    Modificato = True
                End If
                If Notifica("fielddate") <> "" Then
                    Dim NomeCampo As String = NT.NPAR(CStr(Notifica("fielddate")))
                    ' Field values are read with the argument False throughout. A missing field or
                    ' a DBNull value leaves both dates unchanged.
                    If Dettaglio.ElencoCampi.ContainsKey(NomeCampo) AndAlso Not IsDBNull(Dettaglio.ElencoCampi(NomeCampo)(False)) Then
                        ' Ricavo la nuova data noticedate 
                        dateb = CDate(Dettaglio.ElencoCampi(NomeCampo)(False))
                        ' As in the table version, noticedate gets the field's own value, while
                        ' datea is checked against the time computed for the notification's type.
                        Dim CalcolaTempoDataNotice As DateTime = NT.CalcolaTempoPromemoria(CDate(Dettaglio.ElencoCampi(NomeCampo)(False)), CType(Notifica("notificationtype"), CNotifica.TipiPromemoria))
                        ' Verifico se il campo data esaminato ha il dtype e se deve visualizzare l'ora con la scheda 
                        ' allo scopo di variare anche il datea di indicazione all'utente 
                        If Dettaglio.ElencoCampi(NomeCampo).Stile.ContainsKey("dtype") Then
                            Select Case CStr(Dettaglio.ElencoCampi(NomeCampo).Stile("dtype"))
                                Case "data", "date"
                                    ' Verifico solo il giorno/mese/anno e se eventualmente diverso e aggiorno la datea con l'ora originale
                                    If (datea.Year <> CalcolaTempoDataNotice.Year) Or (datea.Month <> CalcolaTempoDataNotice.Month) Or (datea.Day <> CalcolaTempoDataNotice.Day) Then
                                        ' Keeps the stored hour, minute and second, and moves only
                                        ' the calendar day to the computed one.
                                        datea = New Date(CalcolaTempoDataNotice.Year, CalcolaTempoDataNotice.Month, CalcolaTempoDataNotice.Day, datea.Hour, datea.Minute, datea.Second)
                                        Modificato = True
                                    End If
                                Case "ora", "dataora", "time"
                                    If (datea.Year <> CalcolaTempoDataNotice.Year) Or (datea.Month <> CalcolaTempoDataNotice.Month) Or (datea.Day <> CalcolaTempoDataNotice.Day) Or (datea.Hour <> CalcolaTempoDataNotice.Hour) Or (datea.Minute <> CalcolaTempoDataNotice.Minute) Or (datea.Second <> CalcolaTempoDataNotice.Second) Then
                                        datea = CalcolaTempoDataNotice
                                        Modificato = True
                                    End If
                                Case Else
                                    ' Verifico tutto
                                    If (datea.Year <> CalcolaTempoDataNotice.Year) Or (datea.Month <> CalcolaTempoDataNotice.Month) Or (datea.Day <> CalcolaTempoDataNotice.Day) Or (datea.Hour <> CalcolaTempoDataNotice.Hour) Or (datea.Minute <> CalcolaTempoDataNotice.Minute) Or (datea.Second <> CalcolaTempoDataNotice.Second) Then
                                        datea = CalcolaTempoDataNotice
                                        Modificato = True
                                    End If
                            End Select
                        Else
                            ' Verifico tutto
                            If (datea.Year <> CalcolaTempoDataNotice.Year) Or (datea.Month <> CalcolaTempoDataNotice.Month) Or (datea.Day <> CalcolaTempoDataNotice.Day) Or (datea.Hour <> CalcolaTempoDataNotice.Hour) Or (datea.Minute <> CalcolaTempoDataNotice.Minute) Or (datea.Second <> CalcolaTempoDataNotice.Second) Then
                                datea = CalcolaTempoDataNotice
                                Modificato = True
                            End If
                        End If
                    End If
                End If
                ' Aggiornamento della notifica con il resetting del read anche degli archiviati 
                If Modificato Then
                    Dim S As String = ""
                    S = "UPDATE so_notifications SET tid=" & NT.NTID() & ","
                    S = S & "arc=0," ' Con il ripristino riporto anche gli eventuali archiviati a puliti 
                    S = S & "ut='" & NT.CONVAP(Sistema.NomeUtente) & "',"
                    S = S & "notificationtitle='" & NT.CONVAP(NotificationTitle) & "',"
                    S = S & "notificationdescription='" & NT.CONVAP(NotificationDescription) & "',"
                    S = S & "noticedate=" & NT.NDATASQL(dateb, Sistema.TipoDB) & ","
                    S = S & "[dateb]=" & NT.NDATASQL(datea, Sistema.TipoDB) & ","
                    S = S & "[read]=0 WHERE gguid='" & Notifica("gguid") & "'"
                    ' Any failed statement ends the method. Earlier notifications keep their
                    ' updates, and PromemoriaCambiati reflects only those.
                    If Not Sistema.EseguiSQL(S, errore, "3", False) Then
                        Return False
                    End If
                    PromemoriaCambiati = True
                End If
            Next
        Catch ex As Exception
            errore.CodiceErrore = "E241"
            errore.MessaggioErrore = ex.Message
            Return False
        End Try
        Return True
    End Function

End Class
