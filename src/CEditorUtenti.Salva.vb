' Saves the users grid of the editor back to the database and keeps the running session's user
' data in step. Salva checks the live rows for clashing names and initials, ensures that rows
' flagged admin and the logged-in user keep full rights, then for every row marked NN creates the
' so_localusers record when needed, updates so_localusers and so_users, calls the sync helper and
' runs the user-change Lua scripts. It then reloads the system's user list and, when users were
' created, rebuilds open agenda pages. AggiornaCategorieUtenti realigns the grid with the current
' user-category list and marks changed rows so that the next Salva writes them.
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

Partial Friend Class CEditorUtenti
    Inherits System.Windows.Forms.UserControl
    Implements IOpzioni

    Public Function Salva(ByRef errore As CPocketSell.CErrore) As Boolean Implements IOpzioni.Salva
        ' Reset first because every failure path below fills CodiceErrore and MessaggioErrore on
        ' this same object.
        errore.Reset()
        Try
            ' Commits the cell being edited into the DataTable; without this the last typed value
            ' would be missing from the rows read below.
            CTabella1.VistaGriglia.CloseEditor()
            CTabella1.VistaGriglia.PostEditor()

            Dim dt As DataTable = CTabella1.Griglia.DataSource
            ' One list holds every name seen so far: usernames as stored, and display names and
            ' initials upper-cased, so a display name or initials may not repeat any earlier name
            ' of any kind.
            Dim lusername As New List(Of String)
            Dim contaAdmin As Boolean = 0
            For Each dr As DataRow In dt.Rows
                If dr.RowState <> DataRowState.Deleted Then
                    ' The row's own username is added before its display name is checked, so with
                    ' usernames "mario" and "ANNA", a display name "anna" on any row becomes
                    ' "ANNA", matches, and the save fails with DUPUSER; usernames are not
                    ' upper-cased, so a stored "anna" would not match.
                    lusername.Add(dr!username)

                    If dr!nome_utente <> "" Then
                        If lusername.Contains(UCase(dr!nome_utente)) Then
                            errore.CodiceErrore = "DUPUSER"
                            errore.MessaggioErrore = NT.TR("DUPUSER") & " (" & dr!nome_utente & ")"
                            Return False
                        End If
                        lusername.Add(UCase(dr!nome_utente))
                    End If

                    If dr!iniziali_utente <> "" Then
                        If lusername.Contains(UCase(dr!iniziali_utente)) Then
                            errore.CodiceErrore = "DUPUSER"
                            errore.MessaggioErrore = NT.TR("DUPUSER") & " (" & dr!iniziali_utente & ")"
                            Return False
                        End If
                        lusername.Add(UCase(dr!iniziali_utente))
                    End If

                    ' Set as soon as one live row has both the admin and the base option at 1.
                    If dr!opzioni_admin = 1 And dr!opzioni_base = 1 Then contaAdmin = 1


                End If
            Next

            ' With no such row, every live row whose admin column is 1 is given full options and
            ' NN, so it is written below.
            If contaAdmin = 0 Then
                For Each dr As DataRow In dt.Rows
                    If dr.RowState <> DataRowState.Deleted Then
                        If dr!admin = 1 Then
                            dr!NN = True
                            dr!opzioni_base = 1
                            dr!opzioni_admin = 1
                            dr!opzioni_easy = 0

                        End If
                    End If
                Next
            End If
            '' per sicurezza: quelle dell'utente che ha fatto il login non possono togliere all'utente medesimo
            For Each dr As DataRow In dt.Rows
                If dr.RowState <> DataRowState.Deleted Then
                    ' Any attempt to take rights away from the logged-in user is reverted before
                    ' anything is written.
                    If NT.Sistema.NomeUtente = dr("username") And (dr!opzioni_easy = 1 Or dr!opzioni_admin = 0 Or dr!opzioni_base = 0) Then
                        dr!NN = True
                        dr!opzioni_base = 1
                        dr!opzioni_admin = 1
                        dr!opzioni_easy = 0
                    End If
                End If
            Next

            Dim SQL As String = ""
            Dim fa_Nully As Boolean = False
            For Each dr As DataRow In dt.Rows
                If dr.RowState <> DataRowState.Deleted Then
                    ' An empty gguid or one exactly six characters long marks a user not yet in
                    ' so_localusers: a new index and GUID are obtained and a minimal row is
                    ' inserted, then NN forces the full UPDATE below to fill in the rest.
                    If dr!gguid = "" Or Len(dr!gguid) = 6 Then
                        dr!NN = True
                        dr!ind = DB.RecuperaIND("so_localusers", NT.Sistema)
                        Dim NGUID As String = Guid.NewGuid.ToString
                        ' A failure returns False at once; rows already handled stay written and
                        ' keep NN cleared.
                        If Not NT.Sistema.EseguiSQL("INSERT INTO so_localusers(gguid, ind,[param],usercloud,utc,tidc,[username]) VALUES ('" & NGUID & "'," & dr!ind & ",'',0,'" & NT.CONVAP(NT.Sistema.NomeUtente) & "'," & NT.NTID & ",'" & NT.CONVAP(dr!username) & "')", errore, "295", False) Then Return False
                        dr!gguid = NGUID
                        ' Remembers that users were added so that agenda pages are rebuilt after
                        ' the loop.
                        fa_Nully = True
                    End If
                    If dr!NN = True Then
                        dr!tid = NT.NTID
                        ' The bit mask is rebuilt from the tcategorie text and written to both
                        ' tables.
                        dr!categories = DB.GeneraBitWiseCategorieUtenti(NT.Sistema, dr!tcategorie)
                        SQL = "UPDATE so_localusers SET tid=" & dr!tid & ","
                        SQL &= "eli=" & dr!eli.ToString & ","
                        SQL &= "ind=" & dr!ind.ToString & ","
                        SQL &= "arc=" & dr!arc.ToString & ","
                        ' These columns are blanked on every save of the row.
                        SQL &= "uta='',exp='',gguidp='',tap='',dsp='',dsc='',dsq1=0,dsq2=0,"
                        SQL &= "ut='" & NT.CONVAP(NT.Sistema.NomeUtente) & "',"
                        SQL &= "optionsadmin=" & dr!opzioni_admin & ","
                        SQL &= "optionsbase=" & dr!opzioni_base & ","
                        SQL &= "usermail='" & NT.CONVAP(dr!usermail) & "',"
                        SQL &= "color=" & dr!colore & ","
                        SQL &= "id=" & dr!id.ToString & ","
                        SQL &= "password_hash='" & NT.CONVAP(dr!password_hash) & "',"
                        SQL &= "categories=" & dr!categories & ","
                        Try
                            Dim json As JObject = Nothing
                            Try
                                ' Existing param JSON is kept and only the five keys below are
                                ' overwritten or added; param that fails to parse is ignored and
                                ' replaced by a new object, losing its old content.
                                json = JsonConvert.DeserializeObject(Of JObject)(dr!param)
                            Catch ex As Exception

                            End Try

                            If IsNothing(json) Then json = New JObject
                            If json.TryGetValue("is_user", Nothing) Then
                                json("is_user") = CInt(dr!opzioni_base)
                            Else
                                json.Add("is_user", CInt(dr!opzioni_base))
                            End If
                            If json.TryGetValue("is_admin", Nothing) Then
                                json("is_admin") = CInt(dr!opzioni_admin)
                            Else
                                json.Add("is_admin", CInt(dr!opzioni_admin))
                            End If

                            If json.TryGetValue("easy", Nothing) Then
                                json("easy") = CInt(dr!opzioni_easy)
                            Else
                                json.Add("easy", CInt(dr!opzioni_easy))
                            End If

                            If json.TryGetValue("initials", Nothing) Then
                                json("initials") = CStr(dr!iniziali_utente)
                            Else
                                json.Add("initials", CStr(dr!iniziali_utente))
                            End If
                            If json.TryGetValue("display_name", Nothing) Then
                                json("display_name") = CStr(dr!nome_utente)
                            Else
                                json.Add("display_name", CStr(dr!nome_utente))
                            End If

                            ' The session's parameters point at the same JObject that is
                            ' serialised into param here.
                            If NT.Sistema.NomeUtente = dr!username Then NT.Sistema.ParametriUtente = json

                            SQL &= "param='" & NT.CONVAP(JsonConvert.SerializeObject(json)) & "'"

                        Catch ex As Exception
                            ' Rethrown so that the outer handler reports it as E215.
                            Throw
                        End Try

                        SQL &= " WHERE gguid='" & NT.CONVAP(dr!gguid) & "'"
                        If Not NT.Sistema.EseguiSQL(SQL, errore, "293", False) Then Return False

                        ' so_users gets only these five keys, built from scratch rather than
                        ' merged with its previous parameters.
                        Dim mjson As String = JsonConvert.SerializeObject(New Dictionary(Of String, Object) From {
                            {"is_user", dr!opzioni_base},
                            {"is_admin", dr!opzioni_admin},
                            {"easy", dr!opzioni_easy},
                            {"display_name", dr!nome_utente},
                            {"initials", dr!iniziali_utente}
                        })


                        SQL = "UPDATE so_users SET tid=" & dr!tid & ","
                        SQL &= "ut='" & NT.CONVAP(NT.Sistema.NomeUtente) & "',"
                        SQL &= "categories=" & dr!categories & ",param='" & NT.CONVAP(mjson) & "' WHERE id=" & dr!id.ToString
                        If Not NT.Sistema.EseguiSQL(SQL, errore, "294", False) Then Return False

                        ' Passes the so_users table and the user's id prefixed with an asterisk.
                        DB.SalvainSyncBOX(NT.Sistema, "so_users", "*" & dr!id.ToString, 0)

                        ' Clearing NN means a repeated save skips this row until it is edited
                        ' again.
                        dr!NN = False

                        ' When the saved row is the logged-in user, the session values are
                        ' refreshed so the change takes effect without a new login.
                        If NT.Sistema.NomeUtente = dr!username Then
                            NT.Sistema.CategoriaUtente = dr!categories
                            NT.Sistema.IDUtente = dr!id
                            NT.Sistema.GGUIDUtente = dr!gguid
                            NT.Sistema.UtenteEasy = dr!opzioni_easy
                            NT.Sistema.InizialiUtente = dr!iniziali_utente
                            NT.Sistema.NomeVisUtente = dr!nome_utente
                        End If

                        ' Scripts registered under the program name and the ModificaUtenti script
                        ' type run once per saved row, with the datauser global filled from that
                        ' row; a script error is only displayed and does not stop the save.
                        If NT.Sistema.IndiceScriptLUA.ContainsKey("**" & NomeProgramma & "-" & CPocketSell.TipoScript.ModificaUtenti) Then
                            For Each sc As CLUA.CScriptLUA In NT.Sistema.IndiceScriptLUA("**" & NomeProgramma & "-" & CPocketSell.TipoScript.ModificaUtenti)
                                CType(sc.Script.Globals("datauser"), CLUA.DataUser)._iduser = dr!id
                                CType(sc.Script.Globals("datauser"), CLUA.DataUser)._username = dr!username
                                CType(sc.Script.Globals("datauser"), CLUA.DataUser)._usercategory = dr!categories
                                CType(sc.Script.Globals("datauser"), CLUA.DataUser)._usereasy = dr!opzioni_easy
                                CType(sc.Script.Globals("datauser"), CLUA.DataUser)._userinitials = dr!iniziali_utente
                                CType(sc.Script.Globals("datauser"), CLUA.DataUser)._userdisplayname = dr!nome_utente
                                If Not LUA.Esegui(sc, errore, True) Then
                                    FM.VisualizzaErrore(errore.MessaggioErrore)
                                End If
                            Next
                        End If

                    End If
                End If
            Next

            ' Reloads the users from the database so the rest of the program sees the saved
            ' values.
            If Not NT.Sistema.CaricaListaUtenti(errore) Then Return False

            If fa_Nully Then
                For Each itab As DevExpress.XtraTab.XtraTabPage In FM.ContenitoreTAB.TabPages
                    ' Only tabs whose first control is an IPagina are inspected; of those,
                    ' CAnagrafica pages on the Agenda module are reconfigured and refreshed.
                    If itab.Controls.Count > 0 AndAlso TypeOf itab.Controls(0) Is IPagina Then
                        Dim pagina As IPagina = itab.Controls(0)
                        If TypeOf pagina Is CAnagrafica Then
                            Dim ana As CAnagrafica = pagina
                            If ana.VoceMenu.Modulo.TipoModulo = CDati.TipoModulo.Agenda Then
                                ana.ImpostaAgenda()
                                ana.AggiornaAgenda()
                            End If
                        End If
                    End If
                Next
            End If


            ' MODATT is cleared only after every step succeeded, so after a failure the grid stays
            ' flagged as modified.
            CTabella1.MODATT = False
        Catch ex As Exception
            ' Any exception, including one rethrown from the JSON block, ends the save with E215
            ' and the exception's message.
            errore.CodiceErrore = "E215"
            errore.MessaggioErrore = ex.Message
            Return False
        End Try
        Return True
    End Function

    Public Function AggiornaCategorieUtenti(ByRef errore As CPocketSell.CErrore) As Boolean
        errore.Reset()
        ' Pending cell edits are committed first so the rows reflect what the user typed.
        CTabella1.VistaGriglia.CloseEditor()
        CTabella1.VistaGriglia.PostEditor()
        Try
            ' Suspends grid refreshes during the bulk edits; the Finally block resumes them even
            ' when an error occurs.
            CTabella1.VistaGriglia.BeginDataUpdate()
            For Each dr As DataRow In CTabella1.TabellaDati.Rows
                ' Bits are rebuilt from each row's current text before the text is regenerated
                ' from those bits below, so the final text is the round trip of what the row
                ' showed.
                dr!categories = DB.GeneraBitWiseCategorieUtenti(NT.Sistema, dr!tcategorie)
            Next
            '' devo aggiornare anche le checkedcombobox dei repositoryitemcheckedcombobox
            For Each ri In CTabella1.VistaGriglia.GridControl.RepositoryItems
                If TypeOf ri Is DevExpress.XtraEditors.Repository.RepositoryItemCheckedComboBoxEdit Then
                    Dim cboc As DevExpress.XtraEditors.Repository.RepositoryItemCheckedComboBoxEdit = ri
                    ' Only the editor tagged "##categorieutenti##" gets its items replaced with
                    ' the current category names.
                    If cboc.Tag = "##categorieutenti##" Then
                        cboc.Items.Clear()
                        For Each cbc As CDati.DatCategoriaBitWise In NT.Sistema.CategorieUtenti
                            cboc.Items.Add(cbc.NomeCategoria)
                        Next
                    End If
                End If
            Next
            For Each dr As DataRow In CTabella1.TabellaDati.Rows
                Dim tcat As String = DB.GeneraStringaCategorieUtenti(NT.Sistema, dr!categories)
                ' Rows whose text changes in the round trip get NN so that the next Salva writes
                ' them.
                If tcat <> dr!tcategorie Then
                    dr!tcategorie = tcat
                    dr!NN = True
                End If
            Next
        Catch ex As Exception
            errore.CodiceErrore = "E216"
            errore.MessaggioErrore = ex.Message
            Return False
        Finally
            CTabella1.VistaGriglia.EndDataUpdate()
        End Try
        Return True
    End Function

    Private Sub CTabella1_PremutoGuida(ByVal sender As Object) Handles CTabella1.PremutoGuida
        ' Uses the class-level Errore object; a failed redirect is only shown to the user.
        If Not NT.LinkRedirect("user", Errore) Then FM.VisualizzaErrore(Errore.MessaggioErrore)
    End Sub
End Class
