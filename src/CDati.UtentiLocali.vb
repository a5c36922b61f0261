' Keeps the local user table so_localusers in step with so_users in cloud mode, and creates that
' table with its fields. Controlla_so_localusers writes columns that crea_so_localusers adds, so
' the table must have been created first. The sync copies into so_localusers each cloud user that
' has no local row, building the row from the cloud row and from the is_admin and is_user entries
' of its JSON param. Both public methods report failure through the ByRef errore; an unexpected
' exception sets code E019B.
Imports System.Net.Mail
Imports System.Globalization



Partial Friend Class CDati

    ''' <summary>
    ''' Returns True at once outside cloud mode. Equal row counts in the two tables are taken as in
    ''' step, so the row-by-row check and inserts run only when the counts differ. Local rows
    ''' without a cloud counterpart are left as they are.
    ''' </summary>
    Public Function Controlla_so_localusers(Sistema As CSistema, ByRef errore As CPocketSell.CErrore) As Boolean
        Try

            If Not Sistema.Cloud Then Return True

            Dim dt As DataTable = Sistema.Tabella("select count(gguid) as c FROM so_users")
            Dim dt2 As DataTable = Sistema.Tabella("select count(gguid) as c FROM so_localusers")

            If dt.Rows.Count > 0 And dt2.Rows.Count > 0 Then
                If dt.Rows(0)("c") = dt2.Rows(0)("c") Then Return True
            End If
          

            Dim dt0 As DataTable = Sistema.Tabella("SELECT * FROM so_users")
            Dim dt1 As DataTable = Sistema.Tabella("SELECT * FROM so_localusers")

            Dim trovato = False
            ' A local row matches a cloud user only when both username and id are equal, so a
            ' cloud user whose username changed while its id stayed the same gets a second local
            ' row.
            For Each r0 As DataRow In dt0.Rows
                trovato = False
                For Each r1 As DataRow In dt1.Rows
                    If r0("username") = r1("username") And r0("id") = r1("id") Then
                        trovato = True
                        Exit For
                    End If
                Next

                If Not trovato Then
                    'utente senza locale...lo creo

                    Dim pp As Dictionary(Of String, Object) = Nothing
                    ' A param that is empty or can't be parsed leaves pp at Nothing; the exception
                    ' is swallowed so one bad row doesn't stop the sync.
                    Try
                        pp = Newtonsoft.Json.JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(r0("param").ToString)
                    Catch ex As Exception

                    End Try

                    ' Fallback for an unreadable param: both flags are 0, so both option columns
                    ' get 0.
                    If IsNothing(pp) Then
                        pp = New Dictionary(Of String, Object)
                        pp.Add("is_admin", 0)
                        pp.Add("is_user", 0)
                    End If


                    Dim sql As String

                    ' The column list and the value list below match by position only, so adding
                    ' or moving a column means editing both lists at the same place. Each entry
                    ' ends with a comma, and Mid cuts the last one before the closing parenthesis
                    ' is added.
                    sql = "INSERT INTO so_localusers("
                    sql &= "gguid,"
                    sql &= "tid,"
                    sql &= "eli,"
                    sql &= "arc,"
                    sql &= "ut,"
                    sql &= "uta,"
                    sql &= "exp,"
                    sql &= "gguidp,"
                    sql &= "ind,"
                    sql &= "[username],"
                    sql &= "optionsbase,"
                    sql &= "optionsadmin,"
                    sql &= "[param],"
                    sql &= "usermail,"
                    sql &= "color,"
                    sql &= "id,"
                    sql &= "tap,"
                    sql &= "dsp,"
                    sql &= "dsc,"
                    sql &= "dsq1,"
                    sql &= "dsq2,"
                    sql &= "utc,"
                    sql &= "tidc,"
                    sql &= "password_hash,"
                    sql &= "usercloud,"
                    sql &= "[admin],"
                    sql &= "[categories],"
                    sql = Mid(sql, 1, Len(sql) - 1) & ")"

                    ' The new row reuses the cloud gguid, username, id, password_hash, admin and
                    ' categories. ut and utc take the current system user, usermail copies the
                    ' username, color is -1 and usercloud is 1. id, admin and categories go in
                    ' without quotes, so their text must already be valid SQL numbers. By
                    ' position, is_admin fills optionsbase and is_user fills optionsadmin.
                    sql &= " VALUES('" & r0("gguid").ToString & "',"
                    sql &= "0,"
                    sql &= "0,"
                    sql &= "0,"
                    sql &= "'" & NT.CONVAP(Sistema.NomeUtente) & "',"
                    sql &= "'',"
                    sql &= "'',"
                    sql &= "'',"
                    sql &= "0,"
                    sql &= "'" & NT.CONVAP(r0("username").ToString) & "',"
                    sql &= ValoreNumericoParam(If(pp.ContainsKey("is_admin"), pp("is_admin"), Nothing)) & ","
                    sql &= ValoreNumericoParam(If(pp.ContainsKey("is_user"), pp("is_user"), Nothing)) & ","
                    sql &= "'" & NT.CONVAP(r0("param").ToString) & "',"
                    sql &= "'" & NT.CONVAP(r0("username").ToString) & "',"           'usermail
                    sql &= "-1,"
                    sql &= r0("id").ToString & ","
                    sql &= "'',"
                    sql &= "'',"
                    sql &= "'',"
                    sql &= "0,"
                    sql &= "0,"
                    sql &= "'" & NT.CONVAP(Sistema.NomeUtente) & "',"
                    sql &= NT.NTID & ","
                    sql &= "'" & NT.CONVAP(r0("password_hash").ToString) & "',"
                    sql &= "1,"
                    sql &= r0("admin").ToString & ","
                    sql &= r0("categories").ToString & ","
                    sql = Mid(sql, 1, Len(sql) - 1) & ")"

                    If Not Sistema.EseguiSQL(sql, errore, "185BIS", True) Then Return False
                End If
            Next

            Return True
        Catch ex As Exception
            errore.CodiceErrore = "E019B"
            errore.MessaggioErrore = ex.Message
            Return False
        End Try

    End Function


    ''' <summary>
    ''' Turns a JSON flag into inline SQL number text. Booleans become "1" or "0". Anything else is
    ''' parsed as invariant-culture decimal text, so the number 1 or the text "1" gives "1", while
    ''' Nothing or "yes" gives "0".
    ''' </summary>
    Private Function ValoreNumericoParam(v As Object) As String
        If TypeOf v Is Boolean Then Return If(CBool(v), "1", "0")
        Dim d As Decimal
        If v IsNot Nothing AndAlso Decimal.TryParse(v.ToString, NumberStyles.Float, CultureInfo.InvariantCulture, d) Then
            Return d.ToString(CultureInfo.InvariantCulture)
        End If
        Return "0"
    End Function


    ''' <summary>
    ''' errore is reset first, so a True result leaves it empty. The table is created only if it is
    ''' missing, which lets the method run again on an existing table. Each SalvaCampo call passes
    ''' one field definition (type, table, column, label), and the first failure returns False with
    ''' errore as that call set it.
    ''' </summary>
    Public Function crea_so_localusers(Sistema As CSistema, ByRef errore As CPocketSell.CErrore) As Boolean

        errore.Reset()

        Try

            If Not EsisteTabella("so_localusers", Sistema) Then
                If Not CreaTabella("so_localusers", Sistema, errore, True) Then Return False
            End If

            If Not SalvaCampo(New CCampo(TipoCampo.Testo, "so_localusers", "username", "UserName"), Sistema, errore, True, True, True) Then Return False
            If Not SalvaCampo(New CCampo(TipoCampo.Check, "so_localusers", "optionsbase", "Opzioni Base"), Sistema, errore, True, True, True) Then Return False
            If Not SalvaCampo(New CCampo(TipoCampo.Check, "so_localusers", "optionsadmin", "Opzioni Admin"), Sistema, errore, True, True, True) Then Return False
            If Not SalvaCampo(New CCampo(TipoCampo.Testo, "so_localusers", "usermail", "E-Mail"), Sistema, errore, True, True, True) Then Return False
            If Not SalvaCampo(New CCampo(TipoCampo.Testo, "so_localusers", "param", NT.TR("PARAMETER")), Sistema, errore, True, True, True) Then Return False
            If Not SalvaCampo(New CCampo(TipoCampo.Colore, "so_localusers", "color", "Colore Utente"), Sistema, errore, True, True, True) Then Return False
            If Not SalvaCampo(New CCampo(TipoCampo.NumeroInteroBIG, "so_localusers", "id", "id"), Sistema, errore, True, True, True) Then Return False
            If Not SalvaCampo(New CCampo(TipoCampo.Testo, "so_localusers", "password_hash", "Password"), Sistema, errore, True, True, True) Then Return False
            If Not SalvaCampo(New CCampo(TipoCampo.Check, "so_localusers", "usercloud", "UtenteCloud"), Sistema, errore, True, True, True) Then Return False
            If Not SalvaCampo(New CCampo(TipoCampo.Check, "so_localusers", "admin", "Amministratore"), Sistema, errore, True, True, True) Then Return False
            If Not SalvaCampo(New CCampo(TipoCampo.NumeroInteroBIG, "so_localusers", "categories", "Categorie"), Sistema, errore, True, True, True) Then Return False


        Catch ex As Exception
            errore.CodiceErrore = "E019B"
            errore.MessaggioErrore = ex.Message
            Return False
        End Try

        Return True

    End Function

End Class
