' Handles the toolbar verbs of the user table and the follow-up popup choices: exporting the grid,
' inviting a cloud user, changing a password, adding users and deleting them. CTabella1 raises
' EventoBottonePremuto with a verb string, and the handler branches on it, reading the focused
' grid row wherever a user must be selected. On a cloud system, adding opens a popup whose two
' entries both route to PremoBottonePOP, which branches on the entry's first tag element. Helpers
' report failures through the shared Errore object, whose message is shown via FM, and unexpected
' exceptions are caught and shown as well.
Imports DevExpress.XtraBars.Docking2010

Partial Friend Class CEditorUtenti
    Inherits System.Windows.Forms.UserControl
    Implements IOpzioni

    ''' <summary>
    ''' Gestione scatenatori Eventi Bottoni
    ''' </summary>
    Private Sub CTabella1_EventoBottonePremuto(ByVal sender As Object, ByVal e As DevExpress.XtraBars.Docking2010.ButtonEventArgs, ByVal Verbo As String) Handles CTabella1.EventoBottonePremuto
        Try

            ' Verbo must match one of these strings exactly; any other verb falls through and
            ' nothing happens.
            Select Case Verbo

                Case "ESPORTATABELLA"
                    ' The export is titled with the translated USERS text followed by the system
                    ' name in parentheses.
                    If Not NT.EsportaGriglia(CTabella1.Griglia, Errore, NT.TR("USERS") & " (" & NT.Sistema.NomeSistema & ")") Then
                        FM.VisualizzaErrore(Errore.MessaggioErrore)
                    Else
                        FM.VisualizzaConferma(NT.TR("EXPORTDATACOMPLETE"))
                    End If


                Case "INVITO"
                    ' GetDataRow returns Nothing when no row has focus, which the next check turns
                    ' into a "select a user" message.
                    Dim r As DataRow = DirectCast(CTabella1.VistaGriglia, DevExpress.XtraGrid.Views.Base.ColumnView).GetDataRow(DirectCast(CTabella1.VistaGriglia, DevExpress.XtraGrid.Views.Base.ColumnView).FocusedRowHandle)
                    If IsNothing(r) Then
                        FM.VisualizzaErrore(NT.TR("SELECTUSER"))
                        Exit Sub
                    End If
                    ' Only rows whose usercloud is not 0 can be invited; local users are refused
                    ' here.
                    If r("usercloud") = 0 Then
                        FM.VisualizzaErrore(NT.TR("ONLYUSERCLOUD"))
                        Exit Sub
                    End If

                    ' The "*" in the translated question is replaced by the username, and
                    ' answering No cancels before anything is sent.
                    If NT.CBOX(Replace(NT.TR("SENDINVITATION"), "*", r("username")), FMessaggio.TipoPulsanti.SINO, FMessaggio.TipoIcona.Domanda, "OK") = FMessaggio.TipoMessaggio.No Then
                        Exit Sub
                    End If

                    Me.Cursor = Cursors.WaitCursor
                    Dim S As New CSincro
                    ' The invitation is sent with the current entry of NT.AccountMCP (indexed by
                    ' NT.AccountAttuale), the system and the username; the wait cursor is reset on
                    ' both outcomes.
                    If Not S.InviaInvito(NT.AccountMCP.Item(NT.AccountAttuale), NT.Sistema, r("username"), Errore) Then
                        Me.Cursor = Cursors.Default
                        FM.VisualizzaErrore(Errore.MessaggioErrore)
                    Else
                        FM.VisualizzaConferma(NT.TR("INVITATIONCONFIRM"))
                        NT.CBOX(NT.TR("MESSINVUSER"), FMessaggio.TipoPulsanti.OK, FMessaggio.TipoIcona.Info, "OK")
                    End If
                    Me.Cursor = Cursors.Default

                Case "PASSWORD"
                    Dim r As DataRow = DirectCast(CTabella1.VistaGriglia, DevExpress.XtraGrid.Views.Base.ColumnView).GetDataRow(DirectCast(CTabella1.VistaGriglia, DevExpress.XtraGrid.Views.Base.ColumnView).FocusedRowHandle)
                    If IsNothing(r) Then
                        FM.VisualizzaErrore(NT.TR("SELECTUSER"))
                        Exit Sub
                    End If

                    ' The old values are kept so that a failed UPDATE can roll the in-memory row
                    ' back, leaving the grid matching the database.
                    Dim VecchioNN As Object = r("NN")
                    Dim VecchioHash As Object = r("password_hash")
                    Dim VecchioTid As Object = r("tid")
                    Using FR As New FSceltaSuVGriglia
                    FR.Text = NT.TR("NEWPASSWORD") & " (" & r("username") & ")"
                    ' Checking of the three entries is left to ControllaNuovaPassword, hooked to
                    ' the dialog's ControllaValori event.
                    AddHandler FR.ControllaValori, AddressOf ControllaNuovaPassword
                    FR.AggiungiRiga(NT.TR("ACTUALPASSWORD"), "P3", FSceltaSuVGriglia.TipoRiga.Password, Nothing)
                    FR.AggiungiRiga(NT.TR("PASSWORD"), "P1", FSceltaSuVGriglia.TipoRiga.Password, Nothing)
                    FR.AggiungiRiga(NT.TR("REPEATPASSWORD"), "P2", FSceltaSuVGriglia.TipoRiga.Password, Nothing)
                    FR.Height = 200
                    FR.ShowDialog()

                    ' Closing the dialog with X leaves the row and the database untouched.
                    If FR.ChiusoConX Then Exit Sub

                    ' Only P1 is stored, as a hash; P3 and P2 are only collected for the check.
                    r("NN") = True
                    ' Cifro la password Vera
                    r("password_hash") = NT.ConvertiPassWordPHP(FR.Valore("P1"))
                    End Using
                    ' tid is stamped before the UPDATE is built, because the statement reads its
                    ' values from the row.
                    r("tid") = NT.NTID

                    Dim SQL As String = ""
                    ' The UPDATE is keyed on gguid, and single quotes in each text value are
                    ' doubled so they stay inside their SQL literals.
                    SQL = "UPDATE so_localusers SET tid=" & r("tid") & ","
                    SQL &= "ut='" & Replace(NT.Sistema.NomeUtente, "'", "''") & "',"
                    SQL &= "password_hash='" & Replace(r("password_hash").ToString(), "'", "''") & "' WHERE gguid='" & Replace(r("gguid").ToString(), "'", "''") & "'"

                    ' On failure the three saved values are restored before the error is shown.
                    If Not NT.Sistema.EseguiSQL(SQL, Errore, "292", False) Then
                        r("NN") = VecchioNN
                        r("password_hash") = VecchioHash
                        r("tid") = VecchioTid
                        FM.VisualizzaErrore(Errore.MessaggioErrore)
                        Exit Sub
                    End If
                    FM.VisualizzaConferma(NT.TR("CONFIRMPASSWORDMOD"))

                Case "AGGIUNGI"

                    ' Without cloud only a local user can be created, so no choice is offered.
                    If Not NT.Sistema.Cloud Then
                        If Not AggiungiUtenteLocale(Errore) Then
                            FM.VisualizzaErrore(Errore.MessaggioErrore)
                        End If
                    Else
                        ' The popup is reset, given two entries tagged UTENTELOCALE and
                        ' UTENTECLOUD, both handled by PremoBottonePOP, and shown at the mouse
                        ' position.
                        FM.ResettaPopMenu()
                        AddHandler FM.AggiungiVocePopMenu(NT.TR("NEWLOCALUSER"), {"UTENTELOCALE"}, My.Resources.Resources.anonymous_1_32, True).ItemClick, AddressOf PremoBottonePOP
                        AddHandler FM.AggiungiVocePopMenu(NT.TR("NEWUSERCLOUD"), {"UTENTECLOUD"}, My.Resources.Resources.cloud32, True).ItemClick, AddressOf PremoBottonePOP
                        FM.PM.AddItems(FM.BottoniMenuPop.ToArray())
                        FM.PM.ShowPopup(MousePosition)
                    End If

                Case "ELIMINA"
                    Dim r As DataRow = DirectCast(CTabella1.VistaGriglia, DevExpress.XtraGrid.Views.Base.ColumnView).GetDataRow(DirectCast(CTabella1.VistaGriglia, DevExpress.XtraGrid.Views.Base.ColumnView).FocusedRowHandle)

                    If IsNothing(r) Then
                        FM.VisualizzaErrore(NT.TR("SELECTUSER"))
                        Exit Sub
                    Else

                        ' The last remaining user can never be deleted.
                        If CTabella1.TabellaDati.Rows.Count = 1 Then
                            FM.VisualizzaErrore(NT.TR("IMPDELETEUSERADMIN"))
                            Exit Sub
                        End If

                        ' The owner is protected both by id and by username matching the owner's
                        ' mail.
                        If r("id") = NT.Sistema.IDPropietario Then
                            FM.VisualizzaErrore(NT.TR("IMPDELETEUSERADMIN"))
                            Exit Sub
                        End If

                        If r("username") = NT.Sistema.MailPropietario Then
                            FM.VisualizzaErrore(NT.TR("IMPDELETEUSERADMIN"))
                            Exit Sub
                        End If

                        ' A cloud admin can't be deleted; a local admin only when another row has
                        ' the same id but a different username, e.g. rows (id 5, "a") and (id 5,
                        ' "b") let "a" be deleted.
                        If r("admin") = 1 Then
                            If r("usercloud") = 0 Then
                                Dim IDX As Single = r("id")
                                Dim CI = False
                                For Each RXX As DataRow In CTabella1.TabellaDati.Rows
                                    If RXX("username") <> r("username") And r("id") = RXX("id") Then
                                        CI = True
                                        Exit For
                                    End If
                                Next
                                If Not CI Then
                                    FM.VisualizzaErrore(NT.TR("IMPDELETEUSERADMIN"))
                                    Exit Sub
                                End If
                            Else
                                FM.VisualizzaErrore(NT.TR("IMPDELETEUSERADMIN"))
                                Exit Sub
                            End If

                        End If

                        ' Database and remote removal run only when gguid is non-empty and not 6
                        ' characters long; otherwise the row is just dropped from the table below.
                        If r("gguid") <> "" And Len(r("gguid")) <> 6 Then

                            ' For a local user the so_users row is marked eli=1 and then the
                            ' so_localusers row is deleted; the first failure stops the sequence
                            ' with the grid unchanged.
                            If r("usercloud") = 0 Then
                                If NT.CBOX(NT.TR("DELETEUSERLOC"), FMessaggio.TipoPulsanti.SINO, FMessaggio.TipoIcona.Domanda, "OK") = FMessaggio.TipoMessaggio.No Then
                                    Exit Sub
                                End If
                                If Not NT.Sistema.EseguiSQL("UPDATE so_users SET eli=1 WHERE gguid='" & Replace(r("gguid").ToString(), "'", "''") & "'", Errore, "288", False) Then
                                    FM.VisualizzaErrore(Errore.MessaggioErrore)
                                    Exit Sub
                                End If
                                If Not DB.EliminaDefinitivamenteLight(NT.Sistema, "so_localusers", r("gguid"), Errore) Then
                                    FM.VisualizzaErrore(Errore.MessaggioErrore)
                                    Exit Sub
                                End If
                            Else
                                If NT.CBOX(NT.TR("DELETEUSERCLUD"), FMessaggio.TipoPulsanti.SINO, FMessaggio.TipoIcona.Domanda, "OK") = FMessaggio.TipoMessaggio.No Then
                                    Exit Sub
                                End If
                                ' For a cloud user the guest account is removed remotely first,
                                ' then the same two database steps follow with their own error
                                ' codes.
                                Dim S As New CSincro
                                If Not S.RimuoviAccountOspite(NT.AccountMCP.Item(NT.AccountAttuale), NT.Sistema, r("gguid"), Errore) Then
                                    FM.VisualizzaErrore(Errore.MessaggioErrore)
                                    Exit Sub
                                End If
                                If Not NT.Sistema.EseguiSQL("UPDATE so_users SET eli=1 WHERE gguid='" & Replace(r("gguid").ToString(), "'", "''") & "'", Errore, "290", False) Then
                                    FM.VisualizzaErrore(Errore.MessaggioErrore)
                                    Exit Sub
                                End If
                                If Not DB.EliminaDefinitivamenteLight(NT.Sistema, "so_localusers", r("gguid"), Errore) Then
                                    FM.VisualizzaErrore(Errore.MessaggioErrore)
                                    Exit Sub
                                End If

                            End If
                        End If

                        ' The row leaves the grid's table only after every step above succeeded,
                        ' and MODATT is set to flag the table as modified.
                        CTabella1.TabellaDati.Rows.Remove(r)
                        CTabella1.MODATT = True
                    End If

            End Select

        Catch ex As Exception
            ' Resetting the cursor here covers an exception raised while the invitation's wait
            ' cursor was showing.
            Me.Cursor = Cursors.Default
            FM.VisualizzaErrore(ex.Message)
        End Try

    End Sub

    Sub PremoBottonePOP(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs)
        Try
            ' Tag holds the array passed when the popup entry was created, so its first element
            ' carries the choice.
            Select Case e.Item.Tag(0)
                Case "UTENTELOCALE"
                    If Not AggiungiUtenteLocale(Errore) Then
                        FM.VisualizzaErrore(Errore.MessaggioErrore)
                        Exit Sub
                    End If
                Case "UTENTECLOUD"

                    ' A failed cloud addition shows its message, and code E415 also opens
                    ' FSpaziofinito set to the Utenti type.
                    If Not AggiuntiUtenteCLOUD(Errore) Then
                        FM.VisualizzaErrore(Errore.MessaggioErrore)

                        If Errore.CodiceErrore = "E415" Then
                            Dim x As New FSpaziofinito
                            x.Tipo = FSpaziofinito.TipoFinito.Utenti
                            x.ShowDialog()
                        End If

                        Exit Sub
                    End If
            End Select
        Catch ex As Exception
            FM.VisualizzaErrore(ex.Message)
        End Try

    End Sub

End Class
