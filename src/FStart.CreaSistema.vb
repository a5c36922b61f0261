' Builds and saves the data behind the FStart setup form. CreaSistemaLocale turns the name typed
' in CTestone7 into a unique system name, prepares its file folder and Access database, creates
' the base schema and categories, and registers the result in the account's system list.
' CreaDBDaTemplate calls it and then fills the new system from an extracted template package.
' SalvaDati writes edited counters and constants from the two grids back to the database of
' SSistema. Failures travel through a CErrore passed by reference, while form fields such as
' SAccount, SSistema and NuovoDatabase carry state between steps.
Imports Ionic.Zip
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports DevExpress.XtraEditors
Imports DevExpress.XtraBars.Navigation
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraEditors.DXErrorProvider
Imports DevExpress.Utils

Partial Friend Class FStart
    Inherits DevExpress.XtraEditors.XtraForm

    ''' <summary>
    ''' Returns the new CSistema, or Nothing with errore filled in. The system is added to
    ''' Settaggi.Sistemi only after database, settings and categories all succeed, so a failed
    ''' attempt is not registered, though any folder or .mdb already created stays on disk.
    ''' </summary>
    Public Function CreaSistemaLocale(ByVal Settaggi As CPocketSell.CSettaggi, ByVal Parametri As Dictionary(Of String, Object), ByVal Cloud As Boolean, ByRef errore As CPocketSell.CErrore, Optional ByVal StringaDatabase As String = "", Optional ByVal TipoDatabase As CDati.TipoDataBase = CDati.TipoDataBase.Access) As CSistema
        errore.Reset()
        Try
            ' An empty name stops here with E112 before anything is created.
            If CTestone7.TestoInserito = "" Then
                errore.CodiceErrore = "E112"
                errore.MessaggioErrore = MMain.NT.TR("MISSINGNAMEDB")
                CreaSistemaLocale = Nothing
                Exit Function
            End If
            Dim S As New CSistema
            S.Cloud = Cloud
            If Settaggi.UtenteRegistrato Then
                S.NomeFile = Settaggi.NomeAccount
            Else
                S.NomeUtente = MMain.NT.TR("ADMINB")
                S.MailPropietario = "admin"
            End If
            S.TID = 0
            S.TIDServer = 0
            S.IDUtente = 0
            S.TipoDB = TipoDatabase
            S.Etichetta = CTestone7.TestoInserito
            S.NomeSistema = MMain.NT.CreaNomeSistema(CTestone7.TestoInserito)
            'Vedo se il nome sistema è già utilizzato
            Dim DpAggiuntoNome As Boolean = True
            Dim NomeAggiuntivo As Integer = 0
            Dim NSBase As String = S.NomeSistema
            ' Rescans the whole list after each clash, always appending the suffix to the original
            ' name so suffixes do not pile up: with systems 'shop' and 'shop_0' present, 'shop'
            ' becomes 'shop_0', then 'shop_1', which is kept.
            Do While DpAggiuntoNome
                DpAggiuntoNome = False
                Dim it As CSistema
                For Each it In Settaggi.Sistemi
                    If it.NomeSistema = NSBase Then
                        NSBase = S.NomeSistema & "_" & NomeAggiuntivo.ToString
                        NomeAggiuntivo = NomeAggiuntivo + 1
                        DpAggiuntoNome = True
                        Exit For
                    End If
                Next
            Loop
            S.NomeSistema = NSBase
            S.NomeFile = S.NomeSistema
            S.Settaggi = Settaggi
            S.Seme = "BASICIT"
            S.SalvaFileInDB = MMain.NT.SalvaFileInDB
            'creazione DB
            If MMain.NT.PercorsoFileStandard <> "*" AndAlso Not IO.Directory.Exists(MMain.NT.PercorsoFileStandard) Then
                'Probabilmente è cambiato il GGUID
                MMain.NT.PercorsoFileStandard = "*"
            End If
            ' Files go in a subfolder named after the system, under the standard path when one is
            ' set, otherwise under the database path, which is joined without adding a backslash.
            If MMain.NT.PercorsoFileStandard <> "*" Then
                If Not IO.Directory.Exists(MMain.NT.PercorsoFileStandard & "\" & S.NomeSistema) Then
                    IO.Directory.CreateDirectory(MMain.NT.PercorsoFileStandard & "\" & S.NomeSistema)
                End If
                S.PercorsoSalvataggioFile = MMain.NT.PercorsoFileStandard & "\" & S.NomeSistema
            Else
                If Not IO.Directory.Exists(MMain.NT.PercorsoDataBase & S.NomeSistema) Then
                    IO.Directory.CreateDirectory(MMain.NT.PercorsoDataBase & S.NomeSistema)
                End If
                S.PercorsoSalvataggioFile = MMain.NT.PercorsoDataBase & S.NomeSistema
            End If

            'Impostazione lingua Sistema se diversa da Italia
            If MMain.NT.Lingua <> "it" Then
                ' For example, language 'en' gives seed 'BASICITEN'.
                S.Seme = "BASICIT" & UCase(MMain.NT.Lingua)
            End If
            'Vedo se ha un semecompatibile altrimenti assegno il primo valore della lista
            If Not MMain.SemiCompatibili.Contains(UCase(S.Seme)) And MMain.SemiCompatibili.Count > 0 AndAlso MMain.SemiCompatibili(0) <> "*" Then
                S.Seme = MMain.SemiCompatibili(0)
            End If
            ' Without a connection string the system gets its own Access file named after it,
            ' copied from DUMMY.mdb only if it does not exist yet; PercorsoDataBase is set only in
            ' this branch.
            If StringaDatabase = "" Then
                S.StringaDataBase = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & MMain.NT.PercorsoDataBase & S.NomeSistema & ".mdb;Persist Security Info=False;Jet OLEDB:Database Password=DB_PASSWORD"
                If Not IO.File.Exists(MMain.NT.PercorsoDataBase & S.NomeSistema & ".mdb") Then
                    IO.File.Copy(MMain.NT.PercorsoProgramma & "Data\" & "DUMMY.mdb", MMain.NT.PercorsoDataBase & S.NomeSistema & ".mdb")
                End If
                S.PercorsoDataBase = MMain.NT.PercorsoDataBase & S.NomeSistema & ".mdb"
            Else
                S.StringaDataBase = StringaDatabase
            End If

            Dim NomeUtente As String = ""
            Dim PasswordUtente As String = ""


            If Settaggi.UtenteRegistrato Then
                If NuovoAccount = False Then
                    'Nome utente e password vengono inseriti sotto quindi non posso metterli qui
                    NomeUtente = MMain.NT.TR("ADMINB")
                    PasswordUtente = MMain.NT.TR("ADMINB")
                Else
                    NomeUtente = MMain.NT.TR("ADMINB")
                    PasswordUtente = MMain.NT.TR("ADMINB")
                End If
            Else
                NomeUtente = MMain.NT.TR("ADMINB")
                PasswordUtente = MMain.NT.TR("ADMINB")
            End If
            ' Refills either credential with the ADMINB text if it ended up empty, before the
            ' overrides below.
            If NomeUtente = "" Then
                NomeUtente = MMain.NT.TR("ADMINB")
            End If
            If PasswordUtente = "" Then
                PasswordUtente = MMain.NT.TR("ADMINB")
            End If

            'se il sistema principale è stato già creato occorre usare le credenziali di quel sistema. Succede se ci si logga e non si è mai connessi a 4.
            Dim Admin As Boolean = True
            ' When a main system already exists its credentials are reused and the new database is
            ' created without the admin flag.
            If (Not IsNothing(MMain.NT.Sistema)) Then
                NomeUtente = MMain.NT.Sistema.NomeUtente
                PasswordUtente = MMain.NT.Sistema.PassWordUtente
                Admin = False
            End If

            ' Runs last, so when an account is being added the ADMINB defaults win even over the
            ' existing system's credentials.
            If AggiuntaAccount Then
                NomeUtente = MMain.NT.TR("ADMINB")
                PasswordUtente = MMain.NT.TR("ADMINB")
            End If

            ' Each step reports through errore; on failure the function returns Nothing at once,
            ' leaving later steps undone.
            If Not MMain.DB.CreaDataBaseBase(S, NomeUtente, PasswordUtente, Admin, errore, False) Then
                CreaSistemaLocale = Nothing
                Exit Function
            End If

            If Not S.SalvaSettaggiSO(errore) Then
                CreaSistemaLocale = Nothing
                Exit Function
            End If

            If Not MMain.DB.CreaCategorie(S, errore) Then
                CreaSistemaLocale = Nothing
                Exit Function
            End If

            Settaggi.Sistemi.Add(S)
            'Creazione database su server
            Dim Si As New CSincro
            ' The server is told about the new database only after local registration;
            ' NuovoDatabase tells the form that a database was created.
            Si.InformaCreazionedbCloud(Settaggi, S)
            NuovoDatabase = True

            Return S
        Catch ex As Exception
            ' Any exception, including file or directory errors, becomes E113.
            errore.CodiceErrore = "E113"
            errore.MessaggioErrore = ex.Message
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Returns False at the first failing save, with earlier updates already applied; counters and
    ''' constants are saved only when their sections exist.
    ''' </summary>
    Private Function SalvaDati(ByRef errore As CPocketSell.CErrore) As Boolean
        errore.Reset()
        Try
            If EsisteInfo Then
                If Not Info.Salva(errore) Then
                    Return False
                End If
            End If

            Dim Strsql As String = ""

            If EsisteContatori Then
                ' Commits the cell being edited into the bound DataTable, otherwise the last
                ' change would be missed.
                GridView1.CloseEditor()
                GridView1.PostEditor()
                Dim TabellaGrid As DataTable = GridControl1.DataSource
                For Each r As DataRow In TabellaGrid.Rows
                    ' Deleted rows are skipped since their fields cannot be read through the
                    ' normal row indexer.
                    If r.RowState <> DataRowState.Deleted Then
                        ' Each update matches the row by gguid, doubles single quotes in text
                        ' values and stamps TID with NTID().
                        Strsql = "UPDATE so_counters SET countervalue=" & r("numero") & ",countermask='" & Replace(r("maschera").ToString, "'", "''") & "',TID=" & MMain.NT.NTID() & " WHERE gguid='" & Replace(r("gguid").ToString, "'", "''") & "'"
                        If Not SSistema.EseguiSQL(Strsql, errore, "202", False) Then
                            Return False
                        End If
                    End If
                Next
            End If

            If EsisteCostanti Then
                GridView2.CloseEditor()
                GridView2.PostEditor()
                Dim TabellaGrid As DataTable = GridControl2.DataSource
                For Each r As DataRow In TabellaGrid.Rows
                    If r.RowState <> DataRowState.Deleted Then
                        Strsql = "UPDATE so_constant SET constantvalue='" & Replace(r("valore").ToString, "'", "''") & "',TID=" & MMain.NT.NTID() & " WHERE gguid='" & Replace(r("gguid").ToString, "'", "''") & "'"
                        If Not SSistema.EseguiSQL(Strsql, errore, "204", False) Then
                            Return False
                        End If
                    End If
                Next
            End If
        Catch ex As Exception
            errore.CodiceErrore = "E114"
            errore.MessaggioErrore = ex.Message
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Leaves only the close button visible, marks the title as finished and closes the form.
    ''' </summary>
    Private Sub VaiAConferma()
        NavChiudi.Visible = True
        NavAvanti.Visible = False
        NavIndietro.Visible = False
        Titolo = "Finito"
        Close()
    End Sub

    Private Sub NavAvanti_ElementClick(sender As Object, e As NavElementEventArgs) Handles NavAvanti.ElementClick
        Avanti()
    End Sub

    ''' <summary>
    ''' Returns True when the system was built; every failure path hides the wait panel first, and
    ''' the form closes or moves to database configuration only on success.
    ''' </summary>
    Public Function CreaDBDaTemplate(ByVal PercorsoTemplate As String, ByRef errore As CPocketSell.CErrore) As Boolean
        errore.Reset()
        Try
            VisualizzaAttesa(MMain.NT.TR("CREATEDB"), MMain.NT.TR("PROGRAMCREATEDB")) = True
            ' The temp folder is emptied first so files from an earlier template cannot mix with
            ' this one; the package must contain estrazione.txt, read as JSON.
            MMain.NT.SvuotaTEMP()
            Using zip As ZipFile = ZipFile.Read(PercorsoTemplate)
                zip.ExtractAll(MMain.NT.PercorsoTemp)
            End Using
            Dim vvalori As Dictionary(Of String, Object) = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(IO.File.ReadAllText(MMain.NT.PercorsoTemp & "estrazione.txt"))
            'Vale per tutti i template, non solo kids
            If vvalori.ContainsKey("users") Then
                vvalori.Remove("users")
            End If
            Dim V As JObject
            If vvalori.ContainsKey("data") Then
                ' Nested JSON objects arrive as JObject, so V is the object held in vvalori and
                ' changing SSEED here changes what InstallaPacchetto later receives.
                V = vvalori("data")
                If V.TryGetValue("SSEED", Nothing) Then
                    V("SSEED") = CInt(MMain.SuperSEME)
                End If
            End If

            ' Ensures the DBTYPE key exists, empty if it was missing.
            If ParametriDataBase.ContainsKey("DBTYPE") = False Then ParametriDataBase.Add("DBTYPE", "")

            'creazione database base
            Dim S As CSistema
            ' Cloud is the inverse of DbLocale, and the default Access database is used since no
            ' connection string is passed.
            S = CreaSistemaLocale(SAccount, ParametriDataBase, Not DbLocale, errore)
            If IsNothing(S) Then
                VisualizzaAttesa("", "") = False
                Return False
            End If
            ' Clears settings so the package can install its own.
            S.EseguiSQL("DELETE FROM so_settings", errore, "XXX", False)
            Dim Si As New CSincro
            If Not Si.InstallaPacchetto(SAccount, S, False, vvalori, False, True, False, False, errore, Nothing, Nothing, True) Then
                VisualizzaAttesa("", "") = False
                Return False
            End If
            If Not Si.CambiaCampiValuta(S, errore) Then
                VisualizzaAttesa("", "") = False
                Return False
            End If
            'Dati e patch
            If Not S.EseguiSQL("DELETE FROM so_dbversion", errore, "206", False) Then
                VisualizzaAttesa("", "") = False
                Return False
            End If
            If vvalori.ContainsKey("data") Then
                V = vvalori("data")
                ' The template's SEED, when present, replaces the seed chosen in CreaSistemaLocale
                ' and drives the final choice below.
                If V.TryGetValue("SEED", Nothing) Then S.Seme = V("SEED")
            End If
            If vvalori.ContainsKey("file") Then
                If Not MMain.NT.CaricaFileDaPacchetto(SAccount, S, vvalori("file"), errore) Then
                    VisualizzaAttesa("", "") = False
                    Return False
                End If
            End If
            If Not S.SalvaSettaggiSO(errore) Then
                VisualizzaAttesa("", "") = False
                Return False
            End If
            ' Removing any existing entry first lets Add below refresh it, since Dictionary.Add
            ' throws on a duplicate key.
            If MMain.NT.AccountMCP.ContainsKey(SAccount.NomeAccount) Then MMain.NT.AccountMCP.Remove(SAccount.NomeAccount)
            SSistema = S
            NuovoDatabase = True
            ' A licence is installed only when a purchase GGUID is set.
            If GGUIDAcquisto <> "" Then
                If Not InstallaLicenza(errore) Then
                    VisualizzaAttesa("", "") = False
                    Return False
                End If
            End If

            MMain.NT.AccountMCP.Add(SAccount.NomeAccount, SAccount)
            If Not MMain.NT.SalvaSettaggiMCP(MMain.NT.AccountMCP, MMain.NT.CNMCP, errore) Then
                VisualizzaAttesa("", "") = False
                Return False
            End If

            VisualizzaAttesa("", "") = False

            ' Basic seeds need no further setup, so the form closes; for example 'BASICITEN'
            ' starts with 'BASIC'. Any other seed continues to ConfiguraDataBase.
            If Mid(S.Seme, 1, 5) = "BASIC" Or Mid(S.Seme, 1, 7) = "DBBASIC" Then
                Close()
            Else
                ConfiguraDataBase()
            End If
        Catch ex As Exception
            VisualizzaAttesa("", "") = False
            ' Exceptions, including an unreadable zip or JSON, become E315.
            errore.CodiceErrore = "E315"
            errore.MessaggioErrore = ex.Message
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Checks the mail confirmation code against the server using CTestone5 and CTestone4 with the
    ''' code in CTestone11, and reports problems on screen through the shared MMain.Errore instead
    ''' of returning them.
    ''' </summary>
    Private Sub ControlloCodiceMail()
        Try
            If CTestone11.TestoInserito = "" Then
                VisualizzaErrore(MMain.NT.TR("INSERCODEMAIL"))
                Exit Sub
            End If
            VisualizzaAttesa(MMain.NT.TR("CREATEACCOUNT"), MMain.NT.TR("CHECKMAIL")) = True
            Dim Si As New CSincro
            SAccount = Si.ControlloCodiceMail(CTestone5.TestoInserito, CTestone4.TestoInserito, CTestone11.TestoInserito, MMain.Errore)
            Si = Nothing
            VisualizzaAttesa("", "") = False
            If IsNothing(SAccount) Then
                ' An invalid code gets a translated message; any other failure shows the server's
                ' own text, and the browser view is shown again.
                If MMain.Errore.CodiceErrore = "user_invalid_confirm_code" Then
                    VisualizzaErrore(MMain.NT.TR("ERRORCODEMAIL"))
                Else
                    VisualizzaErrore(MMain.Errore.MessaggioErrore)
                End If
                WebBrowser1.Visible = True
                VisualizzaAttesa("", "") = False
                Exit Sub
            End If
            ' A confirmed account is flagged as a new cloud user before the final account creation
            ' runs.
            NuovoUtenteCloud = True
            CreazioneFinaleUtente()
        Catch ex As Exception
            VisualizzaAttesa("", "") = False
            MMain.Errore.CodiceErrore = "E315B"
            MMain.Errore.MessaggioErrore = ex.Message
            VisualizzaErrore(MMain.Errore.MessaggioErrore)
        End Try
    End Sub

End Class
