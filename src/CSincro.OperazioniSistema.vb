' Provides the column encryption helpers and the operations that act on a whole system: refreshing
' currency field parameters, adding new cloud systems, renaming or deleting a cloud database,
' switching a system between cloud and local use, and changing the account password on every
' system. DES, DESEncrypt and DESDecrypt are shared by all calls and stay Nothing until CreateDES
' runs with a non-empty key, so Cripta and DECripta return values unchanged until then. Public
' functions report failure by returning False and filling errore, with an E268 code from their
' Catch or the code a server or callee supplied. Steps completed before a failure are not undone.
Imports System.IO
Imports Newtonsoft.Json.Linq
Imports Newtonsoft.Json

Partial Friend Class CSincro

#Region "Proprietà e Oggetti Privati"

    ''' <summary>
    ''' Oggetto utilizzato per la CIFRATURA e DECIFRATURA DES delle colonne protette
    ''' </summary>
    ''' <remarks>Se nothing le colonne criptate non vengono criptate / decriptate</remarks>
    Private DES As System.Security.Cryptography.TripleDESCryptoServiceProvider
    ''' <summary>
    ''' Oggetti usati per la cifratura DES
    ''' </summary>
    Private DESEncrypt, DESDecrypt As System.Security.Cryptography.ICryptoTransform

#End Region

#Region "Proprietà e Oggetti Pubblici"

#End Region

    Private RicalcoliInversi As Dictionary(Of String, DatRicalcoloInverso)
    Private DocumentiDaRicalcolare As Dictionary(Of String, String)

#Region "Funzioni Private"

    ''' <summary>
    ''' Cripta in formato DES logico
    ''' </summary>
    ''' <param name="Valore">Dato in chiaro da criptare</param>
    ''' <returns>Dato criptato oppure il dato in chiaro se l'oggetto DES non è caricato</returns>
    Private Function Cripta(valore As String) As String
        ' With no DES object, because CreateDES has not run or the key was empty, the value is
        ' returned as is, so callers can call this in every case.
        If IsNothing(DES) Then
            Return valore
        Else
            Try
                Dim clearBytes As Byte() = System.Text.Encoding.UTF8.GetBytes(valore)
                ' TransformFinalBlock pads each value to whole 8-byte Triple DES blocks under the
                ' provider's default PKCS7 padding. For example, a 5-byte UTF-8 value becomes one
                ' 8-byte block, which is 12 Base64 characters. The Base64 text is what DECripta
                ' expects.
                Return Convert.ToBase64String(DESEncrypt.TransformFinalBlock(clearBytes, 0, clearBytes.Length))
            Catch ex As Exception
                ' Any exception, from encoding or from the transform, gives back the input
                ' unchanged instead of raising.
                Return valore
            End Try
        End If
    End Function

    ''' <summary>
    ''' Decripta in formato DES logico
    ''' </summary>
    ''' <param name="Valore">Dato criptato da decriptare</param>
    ''' <returns>Dato in chiaro oppure lo stesso dato se l'oggetto DES non è caricato</returns>
    Private Function DECripta(valore As String) As String
        If IsNothing(DES) Then
            Return valore
        Else
            Try
                ' Input that is not valid Base64, or that does not decrypt to valid padding under
                ' the current key, throws here, and the Catch then returns it unchanged.
                Dim cipherBytes As Byte() = Convert.FromBase64String(valore)
                Return System.Text.Encoding.UTF8.GetString(DESDecrypt.TransformFinalBlock(cipherBytes, 0, cipherBytes.Length))
            Catch ex As Exception
                Return valore
            End Try
        End If
    End Function

    ''' <summary>
    ''' Crea e carica l'oggetto DES per cifrare e decifrare i dati
    ''' </summary>
    Private Sub CreateDES(Sistema As CSistema)
        ' An empty key leaves DES as Nothing, which makes Cripta and DECripta return their input
        ' unchanged.
        If Sistema.ChiaveCifratura = "" Then Exit Sub
        ' The objects are built only once, so a later call with a different system keeps the first
        ' system's key.
        If IsNothing(DES) Then
            DES = New System.Security.Cryptography.TripleDESCryptoServiceProvider()
            ' The key is the UTF-8 bytes of the key text. Triple DES accepts only 16 or 24 bytes,
            ' and any other length makes this setter throw, with no Catch in this method.
            DES.Key = System.Text.Encoding.UTF8.GetBytes(Sistema.ChiaveCifratura)
            ' ECB uses no IV, so the same clear value always encrypts to the same text.
            DES.Mode = Security.Cryptography.CipherMode.ECB
            ' One encryptor and one decryptor are kept and reused by every call, each call being a
            ' single TransformFinalBlock.
            DESEncrypt = DES.CreateEncryptor()
            DESDecrypt = DES.CreateDecryptor()
        End If
    End Sub

#End Region

#Region "Funzioni Pubbliche"

    ''' <summary>
    ''' Vengono verificati i cambiamenti degli elementi Valuta che dipendono dal linguaggio del sistema
    ''' </summary>
    Public Function CambiaCampiValuta(Sistema As CSistema, errore As CPocketSell.CErrore) As Boolean
        errore.Reset()

        Try

            ' Only rows with fieldtype 5 are read, and only those also listed in NuoviCampiValuta
            ' are rewritten.
            Dim Dati As DataTable = Sistema.Tabella("SELECT gguid,tablename,fieldname,param FROM so_fields WHERE fieldtype=5")
            Dim sql As String

            For Each dr As DataRow In Dati.Rows
                ' The lookup key is the lower-cased table and field joined by a pipe. For example,
                ' table "Orders" with field "Total" gives "orders|total".
                If NuoviCampiValuta.Contains(LCase(dr.Item("tablename") & "|" & dr.Item("fieldname"))) Then
                    Dim Parametri As Dictionary(Of String, Object) = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(dr.Item("param"))
                    ' A param holding the JSON text null deserializes to Nothing, and that row is
                    ' skipped.
                    If Not IsNothing(Parametri) Then
                        ' CU1 takes the current culture name, such as "it-IT", and CU2 takes that
                        ' region's ISO currency, "EUR" for it-IT. A neutral or invariant culture
                        ' name makes RegionInfo throw, which ends in E268D.
                        If Parametri.ContainsKey("CU1") Then Parametri("CU1") = Globalization.CultureInfo.CurrentCulture.Name Else Parametri.Add("CU1", Globalization.CultureInfo.CurrentCulture.Name)
                        If Parametri.ContainsKey("CU2") Then Parametri("CU2") = New System.Globalization.RegionInfo(Globalization.CultureInfo.CurrentCulture.Name).ISOCurrencySymbol Else Parametri.Add("CU2", New System.Globalization.RegionInfo(Globalization.CultureInfo.CurrentCulture.Name).ISOCurrencySymbol)
                        Dim parametriJson As String = JsonConvert.SerializeObject(Parametri)
                        sql = "UPDATE so_fields SET tid=" & NT.NTID & ","
                        sql = sql & "ut='" & Replace(Sistema.NomeUtente, "'", "''") & "',"
                        sql = sql & "param='" & NT.CONVAP(parametriJson) & "' WHERE gguid='" & dr.Item("gguid") & "'"
                        ' The first failed update returns False, and rows updated before it keep
                        ' their new param.
                        If Not Sistema.EseguiSQL(sql, errore, "139", False) Then Return False
                        DB.SalvainSyncBOX(Sistema, "so_fields", dr.Item("gguid"), 0)
                    End If
                End If
            Next
            Return True

        Catch ex As Exception
            errore.CodiceErrore = "E268D"
            errore.MessaggioErrore = ex.Message
            Return False
        End Try
    End Function

    ''' <summary>
    ''' In base al Settaggio Generale Sistema.LoginEmail o Sistema.LoginCloud la funzione recupera i Sistemi dell'Utente Cloud
    ''' e aggiunge i Sistemi Nuovi se non già presenti in Locale
    ''' </summary>
    ''' <remarks>Questa funzione verifica solo la presenza di nuovi Database associati all'Utente</remarks>
    Public Function AggiornaAccountVeloce(ByRef Settaggi As CPocketSell.CSettaggi, ByRef errore As CPocketSell.CErrore) As Boolean
        errore.Reset()

        Try
            ' Without a stored token there is nothing to ask the server, so this counts as
            ' success.
            If Settaggi.TokenAccount = "" Then Return True
            Dim SettaggiServer As CPocketSell.CSettaggi = LoginServer(Settaggi.TokenAccount, errore)
            ' A Nothing result from LoginServer returns False with errore as LoginServer left it.
            If IsNothing(SettaggiServer) Then Return False

            Dim trovato As Boolean = False
            ' Systems are matched only by NomeSistema. Server systems missing locally are
            ' appended, and local ones are never removed or updated. For example, server A, B, C
            ' against local A, C adds B.
            For Each SistemaServer As CSistema In SettaggiServer.Sistemi
                trovato = False
                For Each SistemaLocale As CSistema In Settaggi.Sistemi
                    If SistemaServer.NomeSistema = SistemaLocale.NomeSistema Then
                        trovato = True
                        Exit For
                    End If
                Next
                If Not trovato Then Settaggi.Sistemi.Add(SistemaServer)
            Next
        Catch ex As Exception
            errore.CodiceErrore = "E268A"
            errore.MessaggioErrore = ex.Message
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Rinomina il mome del sistema su Cloud
    ''' </summary>
    ''' <remarks>La cosa riguarda solo l'etichetta e non l'origine del Sistema</remarks>
    Public Function RinominaSistema(Settaggi As CPocketSell.CSettaggi, Sistema As CSistema, Etichetta As String, ByRef errore As CPocketSell.CErrore) As Boolean
        errore.Reset()

        Try
            ' Every query value goes through Uri.EscapeDataString, so a label with spaces or "&"
            ' stays one parameter. The program code is sent in lower case.
            Dim smartURL As String = "https://app.cloudsync.example/_master/?action=db_rename&token=" & Uri.EscapeDataString(Settaggi.TokenAccount) & "&db=" & Uri.EscapeDataString(Sistema.NomeSistema) & "&label=" & Uri.EscapeDataString(Etichetta) & "&system=" & Uri.EscapeDataString(LCase(SiglaProgramma))
            Dim response As System.Net.HttpWebResponse = NT.CreaConnessioneHTTP(smartURL).GetResponse()
            Dim sr As StreamReader = Nothing
            Dim datiJson As Dictionary(Of String, Object) = Nothing
            Try
                sr = New StreamReader(response.GetResponseStream, System.Text.Encoding.Default)
                datiJson = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(sr.ReadToEnd)
            Finally
                If Not IsNothing(sr) Then sr.Close() : sr.Dispose()
                response.Close() : response.Dispose()
            End Try
            response = Nothing

            ' The reply must be a JSON object with an "error" key. A missing key or a null body
            ' throws, which ends in E268B.
            If CBool(datiJson("error")) Then
                ' On a server-reported error, its own code and message are passed back in errore.
                errore.CodiceErrore = datiJson("error_code")
                errore.MessaggioErrore = datiJson("error_message")
                Return False
            End If

            Return True

        Catch ex As Exception
            errore.CodiceErrore = "E268B"
            errore.MessaggioErrore = ex.Message
            Return False
        End Try

    End Function

    ''' <summary>
    ''' ELIMINA SOLO I DATABASE SU CLOUD
    ''' </summary>
    Public Function EliminaSistema(Sistema As CSistema, ByRef errore As Zenrerex.CPocketSell.CErrore) As Boolean
        errore.Reset()
        Try
            ' These checks return True without deleting anything unless the system is a cloud
            ' Access database with a connection string and no Amministratore flag, so True alone
            ' does not mean that anything was deleted.
            If Sistema.TipoDB <> CDati.TipoDataBase.Access Then Return True
            If Sistema.StringaDataBase = "" Then Return True
            If Sistema.Amministratore Then Return True
            If Not Sistema.Cloud Then Return True
            'ELIMINA File dal Database
            If Sistema.PercorsoSalvataggioFile <> "" Then
                ' Each lo_file row names one stored file,
                ' PercorsoSalvataggioFile\<gguidrif>.filenios4, and each file is deleted only if
                ' it exists.
                Dim dati As DataTable = Sistema.Tabella("select * from lo_file")
                For Each dr As DataRow In dati.Rows
                    If File.Exists(Sistema.PercorsoSalvataggioFile & "\" & dr.Item("gguidrif") & ".filenios4") Then
                        File.Delete(Sistema.PercorsoSalvataggioFile & "\" & dr.Item("gguidrif") & ".filenios4")
                    End If
                Next
            End If
            If File.Exists(Sistema.PercorsoDataBase) Then
                File.Delete(Sistema.PercorsoDataBase)
            End If
            ' TrasformaSistemaInLocale reads this flag to skip its own server call.
            Sistema.EliminatoCloud = True
        Catch ex As Exception
            errore.CodiceErrore = "E268C"
            errore.MessaggioErrore = ex.Message
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Trasforma il Sistema locale in Cloud
    ''' </summary>
    Public Function TrasformaSistemaInCloud(ByRef Settaggi As CPocketSell.CSettaggi, ByRef Sistema As CSistema, ByRef errore As CPocketSell.CErrore) As Boolean
        errore.Reset()

        Try
            ' Every table in ElencoTabelle is queried below for gguid and uta.
            Dim tabelle As Dictionary(Of String, Double) = Sistema.ElencoTabelle
            Dim ListaTabelle As New List(Of String)(tabelle.Keys)

            Dim campiuta As String = ""
            Dim ModificataUTA As Boolean = False
            Dim DatiTabella As DataTable, sqlc As String

            For Each striga As String In ListaTabelle
                DatiTabella = Sistema.Tabella("SELECT gguid,uta FROM " & striga)
                For Each dr As DataRow In DatiTabella.Rows
                    ModificataUTA = False
                    campiuta = NT.CheckStringDBNull(dr.Item("uta"))
                    ' uta is a pipe-separated list of user ids, and each "0" is replaced by the
                    ' current IDUtente. For example, "0|5|0" with IDUtente 12 builds "12|5|12|",
                    ' trimmed to "12|5|12". Rows with no "0" are not written.
                    Dim CampiUtente() As String = Split(campiuta, "|")
                    campiuta = ""
                    For Each cuta As String In CampiUtente
                        If cuta = "0" Then
                            ModificataUTA = True
                            cuta = Sistema.IDUtente.ToString
                        End If
                        campiuta = campiuta & cuta & "|"
                    Next
                    If ModificataUTA Then
                        ' The loop leaves a trailing pipe after every item, and Mid drops the last
                        ' one.
                        campiuta = Mid(campiuta, 1, Len(campiuta) - 1)
                        sqlc = "UPDATE " & striga & " SET uta='" & campiuta & "',tid=" & NT.NTID & " WHERE gguid='" & dr.Item("gguid") & "'"
                        If Not Sistema.EseguiSQL(sqlc, errore, "140", False) Then Return False
                    End If
                Next
            Next
            ' Settings are saved before the counters are sent and the sync runs, and they are
            ' saved again after the sync.
            If Not Sistema.SalvaSettaggiSO(errore) Then Return False
            If Not NT.SalvaSettaggiMCP(NT.AccountMCP, NT.CNMCP, errore) Then Return False

            'SINCRONIZZA I CONTATORI
            Dim ldc As DataTable = Sistema.Tabella("SELECT * FROM so_counters WHERE eli=0")
            Dim listacnt As New List(Of Object)
            For Each drc As DataRow In ldc.Rows
                Dim datocnt As New Dictionary(Of String, Object)
                datocnt.Add("gguid", drc.Item("gguid").ToString)
                datocnt.Add("tid", drc.Item("tidserver"))
                datocnt.Add("countervalue", drc.Item("countervalue"))
                datocnt.Add("countermask", drc.Item("countermask"))
                datocnt.Add("counterlabel", drc.Item("counterlabel"))
                listacnt.Add(datocnt)
            Next
            If listacnt.Count > 0 Then
                If Not InviaContatori(Settaggi, Sistema, listacnt, errore) Then Return False
            End If
            ' A full sync runs only after the counters have been sent, and its failure returns
            ' False before the second settings save.
            If Not Sincronizza(Settaggi, Sistema, errore, 0, FM.NavButton2, FM.TileNavPane1, False) Then Return False
            If Not Sistema.SalvaSettaggiSO(errore) Then Return False
        Catch ex As Exception
            errore.CodiceErrore = "E268D"
            errore.MessaggioErrore = ex.Message
            Return False
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Trasforma il sistema Locale
    ''' </summary>
    Public Function TrasformaSistemaInLocale(ByRef Settaggi As CPocketSell.CSettaggi, ByRef Sistema As CSistema, ByRef errore As CPocketSell.CErrore, Optional ChiudiCN As Boolean = True) As Boolean
        Try
            ' Both flags are cleared before anything else, so they stay cleared even when a later
            ' step fails or the file is missing.
            Sistema.DemoCloud = False
            Sistema.Cloud = False

            ' If the database file does not exist, only the two flags change and the result is
            ' True.
            If Not File.Exists(Sistema.PercorsoDataBase) Then Return True

            ' The server is asked to mark the cloud database as deleted unless EliminaSistema has
            ' already set EliminatoCloud. An error the server reports returns False with the
            ' server's code.
            If Not Sistema.EliminatoCloud Then
                Dim smartURL As String = "https://app.cloudsync.example/_master/?action=db_delete_flag&token=" & Settaggi.TokenAccount & "&db=" & Sistema.NomeSistema & "&system=" & LCase(SiglaProgramma)
                Dim response As System.Net.HttpWebResponse = NT.CreaConnessioneHTTP(smartURL).GetResponse()
                Dim sr As StreamReader = New StreamReader(response.GetResponseStream, System.Text.Encoding.Default)
                Dim datiJson As Dictionary(Of String, Object) = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(sr.ReadToEnd)
                sr.Close() : response.Close() : sr.Dispose() : response.Dispose()
                response = Nothing
                If CBool(datiJson("error")) Then
                    errore.CodiceErrore = datiJson("error_code")
                    errore.MessaggioErrore = datiJson("error_message")
                    Return False
                End If
            End If

            Sistema.EliminatoCloud = False

            If IsNothing(Sistema.CN) Then Sistema.CN = New OleDb.OleDbConnection
            ' An open connection is reused. A closed one is replaced by a new one whose string has
            ' **VOLUME** replaced, so "Data Source=**VOLUME**\db.mdb" with volume "D:" gives "Data
            ' Source=D:\db.mdb".
            If Sistema.CN.State = ConnectionState.Closed Then
                Sistema.CN = New OleDb.OleDbConnection
                Sistema.CN.ConnectionString = Replace(Sistema.StringaDataBase, "**VOLUME**", NT.VolumeProgramma)
                ' In DebugMode, when the stored path does not exist, its first three characters
                ' are swapped for the program volume. For example, "C:\dati\x.mdb" with volume
                ' "E:" becomes "E:\dati\x.mdb".
                If DebugMode And Sistema.PercorsoDataBase <> "" Then If Not File.Exists(Sistema.PercorsoDataBase) Then Sistema.CN.ConnectionString = Replace(Sistema.CN.ConnectionString, Mid(Sistema.PercorsoDataBase, 1, 3), NT.VolumeProgramma & "\")
            End If
            If Sistema.CN.State = ConnectionState.Closed Then Sistema.CN.Open()
            ' Every local rewrite below runs only on an open connection. If the connection is not
            ' open, the function still returns True.
            If Sistema.CN.State = ConnectionState.Open Then

                ' CANCELLA TUTTI GLI UTENTI
                If Not Sistema.EseguiSQL("DELETE FROM so_users", errore, "149", False) Then Return False

                Dim dt As DataTable = Sistema.Tabella("SELECT * FROM so_tables"), sql As String
                For Each dr As DataRow In dt.Rows
                    ' Tables whose names start with so_ or lo_, in any case, are skipped. Every
                    ' row of each other table gets the new tid, and its uta becomes the single
                    ' account id, which replaces any list of users.
                    If LCase(Mid(dr.Item("tablename"), 1, 3)) <> "so_" And LCase(Mid(dr.Item("tablename"), 1, 3)) <> "lo_" Then
                        If DB.EsisteTabella(dr.Item("tablename"), Sistema) Then
                            sql = "UPDATE [" & dr.Item("tablename") & "] SET tid=" & NT.NTID & ",uta='" & Settaggi.IdAccount & "'"
                            If Not Sistema.EseguiSQL(sql, errore, "141", False) Then Return False
                        End If
                    End If
                Next

                'ELIMINA TUTTI GLI ALTRI ACCOUNT DALLA TABELLA LOCALI
                If DB.EsisteTabella("so_localusers", Sistema) Then
                    dt = Sistema.Tabella("SELECT * FROM so_localusers")
                    For Each dr As DataRow In dt.Rows
                        ' Every local user whose id differs from the current account is deleted
                        ' one row at a time, by gguid.
                        If dr.Item("id") <> Settaggi.IdAccount Then
                            sql = "DELETE FROM so_localusers WHERE gguid='" & NT.CONVAP(dr.Item("gguid")) & "'"
                            If Not Sistema.EseguiSQL(sql, errore, "142", False) Then Return False
                        End If
                    Next
                End If

                If Not Sistema.SalvaSettaggiSO(errore) Then Return False

                'CHIUDE LA CONNESSIONE
                If Not IsNothing(Sistema.CN) And ChiudiCN Then
                    If Sistema.CN.State = ConnectionState.Open Then
                        Sistema.CN.Close()
                        Sistema.CN.Dispose()
                    End If
                    Sistema.CN = Nothing
                End If

            End If

        Catch ex As Exception
            errore.CodiceErrore = "E268C"
            errore.MessaggioErrore = ex.Message
            Return False
        End Try

        Return True
    End Function

    ''' <summary>
    ''' AGGIORNA LA PASSWORD DELL'UTENTE SU UN SISTEMA OPPORTUNO
    ''' </summary>
    Public Function AggiornaPasswordAccount(ByRef Settaggi As CPocketSell.CSettaggi, Sistema As CSistema, ByRef errore As CPocketSell.CErrore) As Boolean
        errore.Reset()
        Dim ErroreSistemi As String = ""

        Try

            Dim f As FSceltaSuVGriglia = New FSceltaSuVGriglia
            f.Text = NT.TR("UPDATEPASSDB")
            f.AggiungiRiga(NT.TR("PASSUSERCLOUD"), "PASSWORD", FSceltaSuVGriglia.TipoRiga.Password, Nothing)
            f.Height = 140
            f.ShowDialog()

            ' Closing the dialog, or an empty password on the next check, returns True with
            ' nothing changed.
            If f.ChiusoConX Then Return True

            Dim nuovapass As String = f.Valore("PASSWORD")
            If nuovapass = "" Then Return True
            ' The new password is checked by a server login first, so a failed login returns False
            ' before any local change.
            Dim SettaggiServer As CPocketSell.CSettaggi = LoginServer(Settaggi.NomeAccount, nuovapass, errore)
            If IsNothing(SettaggiServer) Then Return False

            ' The token and password come from the server reply, not from the text typed in the
            ' dialog.
            Settaggi.TokenAccount = SettaggiServer.TokenAccount
            Settaggi.PasswordAccount = SettaggiServer.PasswordAccount

            ' Each system has its own Try, so a failure on one is recorded in ErroreSistemi and
            ' the loop goes on. Only the last such message is kept.
            For Each si As CSistema In Settaggi.Sistemi
                Try
                    If si.StringaDataBase <> "" Then
                        If IsNothing(si.CN) Then si.CN = New OleDb.OleDbConnection
                        If si.CN.State = ConnectionState.Closed Then
                            si.CN = New OleDb.OleDbConnection
                            si.CN.ConnectionString = Replace(si.StringaDataBase, "**VOLUME**", NT.VolumeProgramma)
                            If DebugMode And si.PercorsoDataBase <> "" Then If Not File.Exists(si.PercorsoDataBase) Then si.CN.ConnectionString = Replace(si.CN.ConnectionString, Mid(si.PercorsoDataBase, 1, 3), NT.VolumeProgramma & "\")
                        End If
                        If si.CN.State = ConnectionState.Closed Then si.CN.Open()
                        ' Both so_users and so_localusers get the hash from ConvertiPassWordPHP,
                        ' matched on username and account id. A failed update is recorded but does
                        ' not stop the following steps.
                        If Not si.EseguiSQL("UPDATE so_users SET password_hash='" & NT.ConvertiPassWordPHP(nuovapass) & "',tid=" & NT.NTID & " WHERE [username]='" & Replace(Settaggi.NomeAccount, "'", "''") & "' AND id=" & Settaggi.IdAccount, errore, "147", False) Then ErroreSistemi = errore.MessaggioErrore
                        DB.SalvainSyncBOX(si, "so_users", "*" & Settaggi.IdAccount.ToString, 0)
                        If Not si.EseguiSQL("UPDATE so_localusers SET password_hash='" & NT.ConvertiPassWordPHP(nuovapass) & "',tid=" & NT.NTID & " WHERE [username]='" & Replace(Settaggi.NomeAccount, "'", "''") & "' AND id=" & Settaggi.IdAccount, errore, "143", False) Then ErroreSistemi = errore.MessaggioErrore

                        ' Other systems have their connection closed and released after the
                        ' update. The system passed in keeps its connection and reloads its user
                        ' list. With Sistema Nothing, every connection is left open.
                        If Not IsNothing(Sistema) Then
                            If Sistema.NomeSistema <> si.NomeSistema Then
                                If Not IsNothing(si.CN) Then
                                    If si.CN.State = ConnectionState.Open Then
                                        si.CN.Close()
                                        si.CN.Dispose()
                                    End If
                                    si.CN = Nothing
                                End If
                            Else
                                si.CaricaListaUtenti(errore)
                            End If
                        End If
                    End If
                Catch ex As Exception
                    errore.CodiceErrore = "E268D"
                    errore.MessaggioErrore = ex.Message
                    ErroreSistemi = errore.MessaggioErrore
                End Try
            Next


            ' MCP settings are saved once after the loop, and a failure here returns False at
            ' once, ahead of any per-system message.
            If Not NT.SalvaSettaggiMCP(NT.AccountMCP, NT.CNMCP, errore) Then Return False
        Catch ex As Exception
            errore.CodiceErrore = "E268D"
            errore.MessaggioErrore = ex.Message
            Return False
        End Try

        If ErroreSistemi <> "" Then
            ' The systems' own updates reset errore, so the failing one's message is given back here.
            errore.Reset()
            errore.MessaggioErrore = ErroreSistemi
            errore.CodiceErrore = "E268D"
            Return False
        End If
        Return True
    End Function

#End Region

End Class
