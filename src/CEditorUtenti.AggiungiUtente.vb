' Adds a new user to the grid of CEditorUtenti, either as a cloud guest account or as a local-only
' account. Both paths collect input through an FSceltaSuVGriglia dialog, whose value-check event
' is wired to a handler before it is shown. Closing the dialog with X returns True, so cancelling
' is not treated as an error. The cloud path registers the account through CSincro, then copies
' the returned grant into a grid row, the so_localusers and so_users tables, the sync box and any
' LUA scripts registered for event 46. The local path only fills a grid row, giving it a new id
' above the existing local ones.
Imports DevExpress.XtraBars
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.Data.Filtering.Helpers
Imports DevExpress.XtraEditors
Imports Ionic.Zip
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports DevExpress.Data.Helpers

Partial Class CEditorUtenti
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Returns False with errore filled on failure. Returns True on success, on cancel, when no
    ''' user_grant comes back, or when the grid already holds a row with the returned gguid.
    ''' </summary>
    Private Function AggiuntiUtenteCLOUD(ByRef errore As CPocketSell.CErrore) As Boolean
        errore.Reset()

        Try
            ' The admin check runs before any dialog opens, so non-admins get E331 without being
            ' prompted.
            If Not NT.Sistema.OpzioniAdmin Then
                errore.CodiceErrore = "E331"
                errore.MessaggioErrore = NT.TR("ONLYADMINADDUSER")
                Return False
            End If

            Using f As New FSceltaSuVGriglia
            f.Text = NT.TR("NEWUSERCLOUD")
            AddHandler f.ControllaValori, AddressOf ControllaNuovoUtenteCloud
            f.AggiungiRiga(NT.TR("ADDRESSMAIL2"), "NOME", FSceltaSuVGriglia.TipoRiga.Testo, Nothing)
            f.AggiungiRiga(NT.TR("CATEGORY"), "P1", FSceltaSuVGriglia.TipoRiga.CategorieUtenti, Nothing)
            f.AggiungiRiga(NT.TR("NAME"), "NOME2", FSceltaSuVGriglia.TipoRiga.Testo, Nothing)
            f.AggiungiRiga(NT.TR("INITIALS"), "INIZIALI", FSceltaSuVGriglia.TipoRiga.Testo, Nothing)
            f.AggiungiRiga(NT.TR("OPTIONEASY"), "EASY", FSceltaSuVGriglia.TipoRiga.Check, Nothing)
            f.Height = 250

            f.ShowDialog()
            If f.ChiusoConX Then Return True

            ' These options become the JSON saved in the param column. is_user and is_admin are
            ' fixed at 0, and easy is the check box value converted to Integer.
            Dim opz As New Dictionary(Of String, Object)
            opz.Add("is_user", 0)
            opz.Add("is_admin", 0)
            opz.Add("easy", CInt(f.Valore("EASY")))
            opz.Add("display_name", CStr(f.Valore("NOME2")))
            opz.Add("initials", CStr(f.Valore("INIZIALI")))

            Dim daggiungere As New CSincro

            ' The typed mail is lowercased and the chosen categories are turned into a bitwise
            ' value before the remote call. If the call fails, it returns Nothing and fills
            ' errore.
            Dim dati As Dictionary(Of String, Object) = daggiungere.AggiungiAccountOspite(NT.AccountMCP(NT.AccountAttuale), NT.Sistema, LCase(f.Valore("NOME")), DB.GeneraBitWiseCategorieUtenti(NT.Sistema, f.Valore("P1")), opz, errore)
            If IsNothing(dati) Then
                ' Code 415 means the account's user limit is reached, so the user is offered a
                ' mail request for more users. Any other code just shows the message. Both cases
                ' return False.
                If errore.CodiceErrore = "415" Then
                    If NT.CBOX(NT.TR("LIMITNUMBERUSER"), FMessaggio.TipoPulsanti.OKAnnulla, FMessaggio.TipoIcona.Critico, NT.TR("REQUEST")) = FMessaggio.TipoMessaggio.Ok Then Process.Start("mailto:sales@vendor.example?subject=" & NT.TR("REQUESTADDNUMUSER"))
                Else
                    FM.VisualizzaErrore(errore.MessaggioErrore)
                End If
                Return False
            End If

            Dim user_grant As JObject = dati("user_grant")
            ' Without a user_grant there is nothing to store locally, so the invite counts as
            ' lanvebex.
            If IsNothing(user_grant) Then Return True

            ' The escaped JSON is reused as is inside the quoted SQL literals for both tables.
            Dim sOpzioni As String = NT.CONVAP(JsonConvert.SerializeObject(opz))

            ' Doubling apostrophes keeps the DataTable.Select filter valid for any gguid. A
            ' matching row means the user is already listed, so nothing more is written.
            If CTabella1.TabellaDati.Select("gguid='" & CStr(dati("gguid")).Replace("'", "''") & "'").Count > 0 Then Return True

            Dim drnuovo As DataRow = CTabella1.AggiungiRiga(True)

            ' BeginDataUpdate and EndDataUpdate wrap all column assignments, so the grid view
            ' refreshes once after the row is complete.
            CTabella1.VistaGriglia.BeginDataUpdate()
            drnuovo("gguid") = CStr(dati("gguid"))
            drnuovo("NN") = False
            drnuovo("CC") = 0
            drnuovo("tid") = dati("tid_sync")
            drnuovo("eli") = 0
            drnuovo("arc") = 0
            drnuovo("ut") = NT.Sistema.NomeUtente
            drnuovo("ind") = DB.RecuperaIND("so_localusers", NT.Sistema)
            drnuovo("opzioni_admin") = 0
            drnuovo("opzioni_base") = 0
            drnuovo("opzioni_easy") = CInt(f.Valore("EASY"))
            drnuovo("iniziali_utente") = CStr(f.Valore("INIZIALI"))
            drnuovo("nome_utente") = CStr(f.Valore("NOME2"))
            drnuovo("usermail") = CType(user_grant.Item("email"), String)
            ' username, usermail and email_utente all take the email from the grant, not the
            ' address typed in the dialog.
            drnuovo("username") = drnuovo("usermail")
            drnuovo("colore") = CType(-1, Object)
            drnuovo("password_hash") = CType(user_grant("password"), String)
            ' The grant id is stored as Single here and converted back to Integer when passed to
            ' the LUA scripts.
            drnuovo("id") = CType(user_grant("id"), Single)
            drnuovo("usercloud") = 1
            drnuovo("param") = sOpzioni
            drnuovo("email_utente") = drnuovo("usermail")
            drnuovo("categories") = dati("categories")
            ' tcategorie is built from the categories returned by the server, not from the dialog
            ' choice. The UPDATE below converts it back to a bitwise value.
            drnuovo("tcategorie") = DB.GeneraStringaCategorieUtenti(NT.Sistema, drnuovo("categories"))
            CTabella1.VistaGriglia.EndDataUpdate()


            ' Any earlier records with this gguid are deleted from both tables first, so the
            ' inserts below act as a replace. Each statement returns False at its first failure,
            ' leaving the statements already run in effect.
            If Not NT.Sistema.EseguiSQL("DELETE FROM so_localusers WHERE gguid='" & NT.CONVAP(drnuovo("gguid")) & "'", errore, "283", False) Then Return False
            If Not NT.Sistema.EseguiSQL("DELETE FROM so_users WHERE gguid='" & NT.CONVAP(drnuovo("gguid")) & "'", errore, "284", False) Then Return False
            ' The INSERT sets only the key and bookkeeping columns. The UPDATE that follows fills
            ' the remaining ones.
            If Not NT.Sistema.EseguiSQL("INSERT INTO so_localusers(gguid, ind,[param],usercloud,utc,tidc) VALUES ('" & NT.CONVAP(drnuovo("gguid")) & "'," & drnuovo("ind") & ",'" & sOpzioni & "',1,'" & NT.CONVAP(NT.Sistema.NomeUtente) & "'," & NT.NTID() & ")", errore, "285", False) Then Return False

            ' Text values go through NT.CONVAP inside quotes, and tid is checked by NumeroSQL. The
            ' unused fields are reset to empty strings or zeros.
            Dim d As String = "UPDATE so_localusers SET " &
                              "tid=" & NumeroSQL(drnuovo("tid")) & "," &
                              "eli=" & drnuovo("eli").ToString() & "," &
                              "arc=" & drnuovo("arc").ToString() & "," &
                              "uta='',exp='',gguidp='',tap='',dsp='',dsc='',dsq1=0,dsq2=0," &
                              "ut='" & NT.CONVAP(NT.Sistema.NomeUtente) & "'," &
                              "username='" & NT.CONVAP(drnuovo("username")) & "'," &
                              "optionsadmin=" & drnuovo("opzioni_admin") & "," &
                              "optionsbase=" & drnuovo("opzioni_base") & "," &
                              "usermail='" & NT.CONVAP(drnuovo("usermail")) & "'," &
                              "color=" & drnuovo("colore") & "," &
                              "id=" & drnuovo("id").ToString() & "," &
                              "password_hash='" & NT.CONVAP(drnuovo("password_hash")) & "'," &
                              "categories=" & DB.GeneraBitWiseCategorieUtenti(NT.Sistema, drnuovo("tcategorie")) & " WHERE gguid='" & NT.CONVAP(drnuovo("gguid")) & "'"

            If Not NT.Sistema.EseguiSQL(d, errore, "286", False) Then Return False

            ' The so_users row is written with admin 0, an empty ut, and the same escaped options
            ' as so_localusers.
            If Not NT.Sistema.EseguiSQL("INSERT INTO so_users(gguid,tid, ind,[param],eli,arc,ut,id,admin,categories,[username],[password_hash]) VALUES ('" & NT.CONVAP(drnuovo("gguid")) & "'," &
                                        NumeroSQL(drnuovo("tid")) & "," & drnuovo("ind") & ",'" & sOpzioni & "',0,0,''," & drnuovo("id") & ",0," & NumeroSQL(drnuovo("categories")) & ",'" & NT.CONVAP(drnuovo("username")) & "','" & NT.CONVAP(drnuovo("password_hash")) & "')", errore, "287", False) Then Return False

            DB.SalvainSyncBOX(NT.Sistema, "so_users", "*" & user_grant("id").ToString(), 0)

            ' The system user list is reloaded so the new account is known before the scripts run.
            If Not NT.Sistema.CaricaListaUtenti(errore) Then Return False

            ' Each script registered under the program name and 46 gets its datauser global filled
            ' with the new user's data and is then run. A failing script shows its error, but the
            ' loop goes on and the method still returns True.
            If NT.Sistema.IndiceScriptLUA.ContainsKey("**" & NomeProgramma & "-" & 46) Then
                For Each s As CLUA.CScriptLUA In NT.Sistema.IndiceScriptLUA("**" & NomeProgramma & "-" & 46)
                    CType(s.Script.Globals("datauser"), CLUA.DataUser)._iduser = CInt(CSng(user_grant("id")))
                    CType(s.Script.Globals("datauser"), CLUA.DataUser)._username = CStr(drnuovo("username"))
                    CType(s.Script.Globals("datauser"), CLUA.DataUser)._usercategory = DB.GeneraBitWiseCategorieUtenti(NT.Sistema, drnuovo("tcategorie"))
                    CType(s.Script.Globals("datauser"), CLUA.DataUser)._usereasy = CInt(f.Valore("EASY")) <> 0
                    CType(s.Script.Globals("datauser"), CLUA.DataUser)._userinitials = CStr(f.Valore("INIZIALI"))
                    CType(s.Script.Globals("datauser"), CLUA.DataUser)._userdisplayname = CStr(f.Valore("NOME2"))
                    If Not LUA.Esegui(s, errore, True) Then FM.VisualizzaErrore(errore.MessaggioErrore)
                Next
            End If

            NT.CBOX(NT.TR("MESSINVUSER"), FMessaggio.TipoPulsanti.OK, FMessaggio.TipoIcona.Info, "OK")
            End Using
        Catch ex As Exception
            errore.CodiceErrore = "E332"
            errore.MessaggioErrore = ex.Message
            Return False
        End Try

        Return True

    End Function


    ''' <summary>
    ''' Returns the value's own text unchanged once it parses as a Double. For example, 12 gives
    ''' "12", while "abc" throws a FormatException, which the caller's Catch turns into E332.
    ''' </summary>
    Private Shared Function NumeroSQL(valore As Object) As String
        Dim s As String = CStr(valore)
        Dim n As Double
        If Not Double.TryParse(s, n) Then Throw New FormatException(s)
        Return s
    End Function

    ''' <summary>
    ''' Only the grid row is created here; this method runs no SQL. Cancelling returns True, and
    ''' exceptions become E333.
    ''' </summary>
    Private Function AggiungiUtenteLocale(ByRef errore As CPocketSell.CErrore) As Boolean
        errore.Reset()
        Try
            Using f As New FSceltaSuVGriglia
            f.Text = NT.TR("NEWLOCALUSER")
            AddHandler f.ControllaValori, AddressOf ControllaNuovoUtenteLocale
            f.AggiungiRiga(NT.TR("USERNAME"), "NOME", FSceltaSuVGriglia.TipoRiga.Testo, Nothing)
            f.AggiungiRiga(NT.TR("PASSWORD"), "P1", FSceltaSuVGriglia.TipoRiga.Password, Nothing)
            f.AggiungiRiga(NT.TR("REPEATPASSWORD"), "P2", FSceltaSuVGriglia.TipoRiga.Password, Nothing)
            f.AggiungiRiga(NT.TR("CATEGORY"), "P3", FSceltaSuVGriglia.TipoRiga.CategorieUtenti, Nothing)
            f.AggiungiRiga(NT.TR("NAME"), "NOME2", FSceltaSuVGriglia.TipoRiga.Testo, Nothing)
            f.AggiungiRiga(NT.TR("INITIALS"), "INIZIALI", FSceltaSuVGriglia.TipoRiga.Testo, Nothing)
            f.Height = 280
            f.ShowDialog()
            If f.ChiusoConX Then Return True

            ' A JObject serializes to the same JSON shape as the dictionary used for cloud users.
            ' easy is always 0 for local users.
            Dim opz As Newtonsoft.Json.Linq.JObject = New JObject
            opz.Add("is_user", 0)
            opz.Add("is_admin", 0)
            opz.Add("easy", 0)
            opz.Add("display_name", CStr(f.Valore("NOME2")))
            opz.Add("initials", CStr(f.Valore("INIZIALI")))
            Dim sOpzioni As String = NT.CONVAP(JsonConvert.SerializeObject(opz))

            ' The bitwise category value is computed once and reused for both categories and
            ' tcategorie.
            Dim sCtg As Double = DB.GeneraBitWiseCategorieUtenti(NT.Sistema, f.Valore("P3"))

            Dim drnuovo As DataRow = CTabella1.AggiungiRiga(True)

            CTabella1.VistaGriglia.BeginDataUpdate()
            drnuovo("username") = f.Valore("NOME")
            ' Only the value returned by NT.ConvertiPassWordPHP is stored, never the typed text.
            ' P2 is not read in this method.
            drnuovo("password_hash") = NT.ConvertiPassWordPHP(f.Valore("P1"))
            drnuovo("id") = 0
            drnuovo("usercloud") = 0
            drnuovo("categories") = sCtg
            drnuovo("NN") = True
            drnuovo("CC") = 0
            drnuovo("tid") = NT.NTID()
            drnuovo("eli") = 0
            drnuovo("arc") = 0
            drnuovo("ut") = NT.Sistema.NomeUtente
            drnuovo("ind") = DB.RecuperaIND("so_localusers", NT.Sistema)
            drnuovo("opzioni_admin") = 0
            drnuovo("opzioni_base") = 0
            drnuovo("opzioni_easy") = 0
            drnuovo("iniziali_utente") = CStr(f.Valore("INIZIALI"))
            drnuovo("nome_utente") = CStr(f.Valore("NOME2"))
            drnuovo("usermail") = ""
            drnuovo("colore") = CType(-1, Object)
            drnuovo("param") = sOpzioni
            drnuovo("categories") = sCtg
            drnuovo("tcategorie") = DB.GeneraStringaCategorieUtenti(NT.Sistema, sCtg)

            ' The id is one more than the highest id among local rows (usercloud 0), with a
            ' minimum of 1. For example, local ids 1 and 3 plus a cloud id 7 give 4. The new row,
            ' still holding id 0, never raises the result.
            Dim mnut As Integer = 1
            For Each riga As DataRow In CTabella1.TabellaDati.Rows
                If riga("id") >= mnut And riga("usercloud") = 0 Then mnut = riga("id") + 1
            Next

            drnuovo("id") = mnut
            CTabella1.VistaGriglia.EndDataUpdate()
            End Using

        Catch ex As Exception
            errore.CodiceErrore = "E333"
            errore.MessaggioErrore = ex.Message
            Return False
        End Try

        Return True

    End Function

End Class
