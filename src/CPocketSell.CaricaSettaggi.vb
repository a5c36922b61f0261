' Loads account and system settings from the MCP table and runs table-level scripts when a detail
' view closes or a field value is confirmed. CaricaSettaggiMCP reads the Data column of the first
' row, passes it through DECRIPTA and parses the result as JSON. It fills shared members such as
' default account, language, proxy and update flags, then builds one CSettaggi per account, each
' with its CSistema list. ControllaChiavi sets the edition flags of one system from the key rings
' of every system in AccountMCP. ChiusuraDettaglio and CampoConfermato find scripts under the key
' "table name-TipoScript value", running the compiled IScript first and then each LUA script
' registered under that key.
Imports System.Data.OleDb
Imports DevExpress.Utils.Frames
Imports DevExpress.Utils.IO
Imports DevExpress.XtraEditors.Filtering.Templates
Imports DevExpress.XtraRichEdit.Commands
Imports DevExpress.XtraRichEdit.Import.Html
Imports Newtonsoft.Json.Linq

Partial Class CPocketSell
    ''' <summary>
    ''' Both flags start False and are only ever set to True in the loop, so a later non-matching
    ''' key never clears an earlier match. The search covers every system of every account in
    ''' AccountMCP, not just the system passed in.
    ''' </summary>
    Public Sub ControllaChiavi(ByRef Sistema As CSistema)
        Sistema.VersioneStandard = False
        Sistema.VersionePRO = False
        For Each Chiave As String In New List(Of String)(AccountMCP.Keys)
            For Each S As CSistema In AccountMCP(Chiave).Sistemi
                For Each chiavi As Newtonsoft.Json.Linq.JObject In S.PortaChiavi
                    ' Only key entries whose PC field equals this machine's serial count; entries
                    ' for other machines are ignored.
                    If chiavi("PC").ToString = MMain.NT.SerialePC Then
                        Select Case chiavi("CH").ToString
                            ' Only these two exact CH strings have an effect; any other value
                            ' falls to Case Else and changes nothing. The second one sets both
                            ' flags.
                            Case "32a9cc9d-d8b5-41f9-bc96-7536e6005b61"
                                'Chiave standard
                                Sistema.VersioneStandard = True
                            Case "0c7aa758-74c8-4aba-8825-a9a4d15e03ed"
                                'Chiave PRO
                                Sistema.VersioneStandard = True
                                Sistema.VersionePRO = True
                            Case Else

                        End Select

                    End If
                Next
            Next
        Next
        ' A cloud system gets both flags even when no matching key was found.
        If Sistema.Cloud Then
            Sistema.VersioneStandard = True
            Sistema.VersionePRO = True
        End If
    End Sub
    ''' <summary>
    ''' Returns a dictionary keyed by account name, which is empty when the MCP table has no rows.
    ''' Any exception, including a missing required JSON key or a duplicate account name in A.Add,
    ''' sets E135 and returns Nothing rather than an empty dictionary. Accounts whose systems are
    ''' all marked Eliminato, or that have no systems left after the seed filter, are left out.
    ''' </summary>
    Public Function CaricaSettaggiMCP(ByVal CN As System.Data.OleDb.OleDbConnection, ByRef errore As CErrore) As Dictionary(Of String, CSettaggi)
        errore.Reset()
        Dim A As New Dictionary(Of String, CSettaggi)
        Try
            Dim ok As Boolean = False
            Dim CPARC As New DataTable
            Dim CMDSIS As New System.Data.OleDb.OleDbCommand
            CMDSIS = New OleDbCommand("SELECT * FROM MCP", CN)
            CMDSIS.CommandType = CommandType.Text
            Dim DASIS As New OleDb.OleDbDataAdapter(CMDSIS)
            DASIS.MissingSchemaAction = MissingSchemaAction.AddWithKey
            DASIS.Fill(CPARC)
            If CPARC.Rows.Count > 0 Then
                ' Only the first row is read. Its Data bytes are turned into a Base64 string
                ' before DECRIPTA, and a DBNull value fails the conversion and ends in E135.
                Dim JS As String = DECRIPTA(Convert.ToBase64String(CPARC.Rows(0)("Data")), "")
                Dim JSO As JToken = JToken.Parse(JS)
                Dim JF As String = JSO.ToString(Newtonsoft.Json.Formatting.Indented)
                ' ADEF, DBDEF and IDA are read without ContainsKey, so they are required; the
                ' later keys are optional and leave the current values unchanged when absent.
                Dim FF As Dictionary(Of String, Object) = Newtonsoft.Json.JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(JS)
                AccountDefault = FF("ADEF")
                DBDefault = FF("DBDEF")
                IDAnonimo = FF("IDA")
                ' MMain.DB is re-initialised only when the stored language differs from the
                ' current Lingua, so reloading the same language does not re-initialise it.
                If FF.ContainsKey("LANGUAGE") AndAlso FF("LANGUAGE") <> Lingua Then
                    'Carica lingua
                    Lingua = FF("LANGUAGE")
                    MMain.DB.Inizializza()

                End If

                If FF.ContainsKey("PROXY") Then Proxy = FF("PROXY")
                If FF.ContainsKey("PPROXY") Then PortaProxy = FF("PPROXY")
                If FF.ContainsKey("DOWNBETA") Then ScaricaBeta = FF("DOWNBETA")
                If FF.ContainsKey("DOWNAGG") Then ScaricaAggiornamenti = FF("DOWNAGG")

                ' SuperU is reset on every load, and nothing in this method sets it back to True.
                SuperU = False
                ' CLCOUNT has the form "serial|count". For example, "ABC|5" read on machine ABC
                ' sets ContaCloud to 5, while on any other machine it sets 20. Without the key,
                ' ContaCloud keeps its previous value.
                If FF.ContainsKey("CLCOUNT") Then
                    Dim C() As String = Split(FF("CLCOUNT"), "|")
                    If C(0) = SerialePC Then
                        ContaCloud = C(1)
                    Else
                        ContaCloud = 20
                    End If
                End If

                Dim SIST As JArray = FF("SIST")
                ' Ends as the last non-zero SU found across the accounts in array order, or 0 if
                ' there is none. This also counts accounts that are dropped later for having no
                ' usable system.
                UtenteIterno = 0
                For Each Setting As JObject In SIST
                    Dim Sett As New CSettaggi
                    Sett.NomeAccount = Setting("NU").ToString
                    Sett.PasswordAccount = Setting("PU").ToString
                    Sett.MailAccount = Setting("MU").ToString
                    Sett.IdAccount = Setting("IU").ToString
                    Sett.TokenAccount = Setting("TK").ToString
                    ' SU, MIN, WLABEL and CDATA are optional, while NU, PU, MU, IU, TK and ISP are
                    ' read directly and must be present.
                    If Setting.TryGetValue("SU", Nothing) Then
                        Sett.UtenteInterno = Setting("SU")
                    End If
                    If Sett.UtenteInterno <> 0 Then UtenteIterno = Sett.UtenteInterno
                    Sett.UtenteRegistrato = Setting("ISP")

                    Sett.MinutiAssistenza = 0
                    If Setting.TryGetValue("MIN", Nothing) Then
                        Sett.MinutiAssistenza = Setting("MIN")
                    End If

                    If Setting.TryGetValue("WLABEL", Nothing) Then
                        Sett.WhiteLabel = Setting("WLABEL")
                    End If

                    ' CDATA holds JSON text. If it deserialises to Nothing, for example a JSON
                    ' null, an empty dictionary is stored instead. Without the key, CustomData is
                    ' not assigned here.
                    If Setting.TryGetValue("CDATA", Nothing) Then
                        Sett.CustomData = Newtonsoft.Json.JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(Setting("CDATA").ToString)
                        If IsNothing(Sett.CustomData) Then
                            Sett.CustomData = New Dictionary(Of String, Object)
                        End If
                    End If

                    Sett.Sistemi = New List(Of CSistema)
                    Dim Carica As Boolean = False
                    For Each sis As JObject In Setting("SIS")
                        Carica = True
                        '**Carica solo sistemi in base ai semi compatibili
                        If MMain.SemiCompatibili.Count > 0 Then Carica = MMain.SemiCompatibili.Contains(UCase(sis("SEED").ToString))

                        If Carica Then
                            Dim Sistema As New CSistema
                            ' Each system keeps a reference to its owning CSettaggi.
                            Sistema.Settaggi = Sett
                            Sistema.NomeSistema = sis("N").ToString
                            Sistema.NomeFile = sis("NF").ToString
                            Sistema.NomeUtente = sis("NU").ToString
                            Sistema.Seme = sis("SEED").ToString
                            Sistema.Etichetta = sis("E").ToString
                            Sistema.StringaDataBase = sis("S").ToString
                            Sistema.DBCollegato = sis("COL")
                            Sistema.Amministratore = sis("A")
                            ' Cloud is first taken from ISP and can be overridden by the optional
                            ' CLOUD value further down.
                            Sistema.Cloud = sis("ISP")
                            If sis.TryGetValue("CH", Nothing) Then
                                Sistema.PortaChiavi = sis("CH")
                            End If

                            ' LIM is used only when present and non-empty. It goes through
                            ' DECRIPTA, and the result is parsed as a JObject; a null parse result
                            ' becomes an empty JObject.
                            If sis.TryGetValue("LIM", Nothing) AndAlso sis("LIM").ToString <> "" Then
                                Sistema.LimitiDati = Newtonsoft.Json.JsonConvert.DeserializeObject(Of Newtonsoft.Json.Linq.JObject) _
                                    (MMain.NT.DECRIPTA(sis("LIM").ToString, ""))
                                If IsNothing(Sistema.LimitiDati) Then Sistema.LimitiDati = New JObject
                            End If

                            If sis.TryGetValue("CRIP", Nothing) Then
                                Sistema.ChiaveCifratura = MMain.NT.DECRIPTA(sis("CRIP").ToString, "")
                            End If

                            ' The flags are cleared before the optional VPRO, VSTD and CLOUD
                            ' integers are converted with CONVBO, so absent keys mean False.
                            Sistema.VersionePRO = False
                            Sistema.VersioneStandard = False
                            If sis.TryGetValue("VPRO", Nothing) Then Sistema.VersionePRO = MMain.NT.CONVBO(sis("VPRO").ToObject(Of Integer))
                            If sis.TryGetValue("VSTD", Nothing) Then Sistema.VersioneStandard = MMain.NT.CONVBO(sis("VSTD").ToObject(Of Integer))
                            If sis.TryGetValue("CLOUD", Nothing) Then Sistema.Cloud = MMain.NT.CONVBO(sis("CLOUD").ToObject(Of Integer))
                            If sis.TryGetValue("TCLOUD", Nothing) Then Sistema.TaglioCloud = sis("TCLOUD").ToString
                            If sis.TryGetValue("PRUSER", Nothing) Then Sistema.Prezzo_Per_Utenti = MMain.NT.CONVBO(CInt(sis("PRUSER")))
                            If sis.TryGetValue("QTUSER", Nothing) Then Sistema.Quota_Utenti = sis("QTUSER")
                            If sis.TryGetValue("USEROWNER", Nothing) Then Sistema.MailPropietario = sis("USEROWNER")
                            If sis.TryGetValue("IDOWNER", Nothing) Then Sistema.IDPropietario = sis("IDOWNER")

                            ' TaglioCloud survives only when Cloud is still True after both ISP
                            ' and CLOUD have been applied.
                            If Sistema.Cloud = False Then
                                Sistema.TaglioCloud = ""
                            End If

                            If sis.TryGetValue("CSCAD", Nothing) Then
                                Sistema.ScadenzaTid = sis("CSCAD").ToObject(Of Double)
                            End If


                            Sistema.TipoDB = sis("T").ToObject(Of Integer)
                            ' For Access databases, the file path is extracted from the connection
                            ' string so its existence can be checked below.
                            If Sistema.TipoDB = CDati.TipoDataBase.Access Then
                                Sistema.PercorsoDataBase = EstraiPercorsoDBAcces(Sistema.StringaDataBase)

                            End If
                            If sis.TryGetValue("FOLBK", Nothing) Then
                                Sistema.CartellaBackup = sis("FOLBK").ToString
                            End If

                            If sis.TryGetValue("TBK", Nothing) Then
                                Sistema.TipoBackup = sis("TBK").ToObject(Of Integer)
                            End If

                            ' TID and UTDEF are required. IDUtente copies the owning account's IU
                            ' value.
                            Sistema.TID = sis("TID")
                            Sistema.IDUtente = Sett.IdAccount
                            Sistema.UtenteDefault = sis("UTDEF")
                            Sistema.Eliminato = False
                            ' The existence check runs once per connection-string segment
                            ' containing "data source", in any letter case. Each run tests
                            ' PercorsoDataBase with **VOLUME** replaced by the program volume, not
                            ' the text of the segment. A missing file, or any exception from the
                            ' check, marks the system Eliminato.
                            If (Sistema.TipoDB = CDati.TipoDataBase.Access) Then
                                Dim Valori() As String = Split(Sistema.StringaDataBase, ";")
                                For X As Integer = 0 To Valori.Length - 1
                                    If Valori(X).ToLower.Contains("data source") Then
                                        Dim PATH As String = Replace(Sistema.PercorsoDataBase, "**VOLUME**", MMain.NT.VolumeProgramma)
                                        ' In debug mode, a non-UNC path containing "dropbox" has
                                        ' its first three characters replaced in the connection
                                        ' string by the program volume plus a backslash. For
                                        ' example, with VolumeProgramma "C:", "D:\Dropbox\a.mdb"
                                        ' becomes "C:\Dropbox\a.mdb". The path is then
                                        ' re-extracted from the changed string.
                                        If MMain.DebugMode And InStr(LCase(PATH), "dropbox") > 0 And Mid(PATH, 1, 2) <> "\\" Then
                                            '**Considero problema di approccio del Backup necessariamente sul disco
                                            'per questo quando trovo il dbname non cloud lo ricalcolo 
                                            Sistema.StringaDataBase = Replace(Sistema.StringaDataBase, Mid(Sistema.PercorsoDataBase, 1, 3), MMain.NT.VolumeProgramma & "\")
                                            Sistema.PercorsoDataBase = EstraiPercorsoDBAcces(Sistema.StringaDataBase)
                                            PATH = Replace(Sistema.PercorsoDataBase, "**VOLUME**", MMain.NT.VolumeProgramma)
                                        End If
                                        Try
                                            If System.IO.File.Exists(PATH) = False Then
                                                Sistema.Eliminato = True
                                            End If
                                        Catch Tex As Exception
                                            Sistema.Eliminato = True
                                        End Try

                                    End If
                                Next
                            End If
                            ' Systems marked Eliminato are still added; they only affect whether
                            ' the account is kept.
                            Sett.Sistemi.Add(Sistema)
                        End If
                    Next


                    '**Controllo se ha almeno un sistema non eliminato

                    ok = False
                    ' An account is kept as soon as one of its systems is not Eliminato; an empty
                    ' Sistemi list leaves ok False.
                    For Each S As CSistema In Sett.Sistemi
                        If Not S.Eliminato Then
                            ok = True
                            Exit For
                        End If
                    Next
                    If ok Then
                        A.Add(Sett.NomeAccount, Sett)
                    End If

                Next
            End If
        Catch ex As Exception
            errore.CodiceErrore = "E135"
            errore.MessaggioErrore = ex.Message
            Return Nothing

        End Try

        Return A
    End Function

    ''' <summary>
    ''' Runs the close scripts before any teardown, so a failed script can still cancel the close
    ''' while the view is untouched. Returns False when the user cancels or an exception occurs
    ''' (E136), and True after the menu entry, tab and form have been released.
    ''' </summary>
    Public Function ChiusuraDettaglio(ByVal Dettaglio As IDettaglio, ByRef errore As CErrore) As Boolean
        errore.Reset()
        Try
            If MMain.NT.Sistema.IndiceScript.ContainsKey(Dettaglio.NomeTabella & "-" & TipoScript.ChiudiScheda) Then
                Dim SC As Zenrerex.IScript = MMain.NT.Sistema.IndiceScript(Dettaglio.NomeTabella & "-" & TipoScript.ChiudiScheda)
                ' This script receives the view being closed.
                Dim RIS As Boolean = SC.Execute(MMain.FM, MMain.NT, MMain.DB, Dettaglio, errore)
                ' A failed script shows its message and asks whether to close anyway. Answering No
                ' returns False and leaves the view open; answering Yes goes on to the remaining
                ' scripts and the teardown.
                If RIS = False Then
                    If MsgBox(errore.MessaggioErrore & vbNewLine & MMain.NT.TR("CLOSE") & "?", MsgBoxStyle.Exclamation Or MsgBoxStyle.YesNo, MMain.NomeProgramma) = MsgBoxResult.No Then Return False
                End If
            End If
            If MMain.NT.Sistema.IndiceScriptLUA.ContainsKey(Dettaglio.NomeTabella & "-" & TipoScript.ChiudiScheda) Then
                'Cerco fra gli script
                For Each SC As CLUA.CScriptLUA In MMain.NT.Sistema.IndiceScriptLUA(Dettaglio.NomeTabella & "-" & TipoScript.ChiudiScheda)
                    ' The shared dataview global of each LUA script is pointed at this view before
                    ' the script runs.
                    DirectCast(SC.Script.Globals("dataview"), CLUA.DataView).Dettaglio = Dettaglio
                    Dim RIS As Boolean = MMain.LUA.Esegui(SC, errore, True)
                    If RIS = False Then
                        If MsgBox(errore.MessaggioErrore & vbNewLine & MMain.NT.TR("CLOSE") & "?", MsgBoxStyle.Exclamation Or MsgBoxStyle.YesNo, MMain.NomeProgramma) = MsgBoxResult.No Then Return False
                    End If
                Next
            End If
            Dettaglio.MODATT = False
            '**Setto ad Fals la Nuova Nota delle tabelle aggiuntive
            For Each Kiave As String In New List(Of String)(Dettaglio.TabelleAggiuntive.Keys)
                For Each Riga As DataRow In Dettaglio.TabelleAggiuntive(Kiave).TabellaDati.Rows
                    Riga("NN") = False
                Next
            Next

            ' The menu entry is removed and disposed. When it was the last element, the MenuAperti
            ' group itself is removed from the accordion, disposed and set to Nothing.
            If IsNothing(Dettaglio.VoceMenu) = False Then
                MMain.FM.MenuAperti.Elements.Remove(Dettaglio.VoceMenu)
                Dettaglio.VoceMenu.Dispose()
                Dettaglio.VoceMenu = Nothing
                If MMain.FM.MenuAperti.Elements.Count = 0 Then
                    MMain.FM.AccordionControl1.Elements.Remove(MMain.FM.MenuAperti)
                    MMain.FM.MenuAperti.Dispose()
                    MMain.FM.MenuAperti = Nothing
                End If
            End If
            If IsNothing(Dettaglio.PaginaTAB) = False Then
                MMain.FM.ContenitoreTAB.TabPages.Remove(Dettaglio.PaginaTAB)
                Dettaglio.PaginaTAB.Dispose()
                Dettaglio.PaginaTAB = Nothing
            End If

            ' Runs after the tab is removed, so the previously active tab becomes the selected
            ' one.
            If IsNothing(Dettaglio.TABPrecedente) = False Then
                MMain.FM.ContenitoreTAB.SelectedTabPage = Dettaglio.TABPrecedente
            End If
            If IsNothing(Dettaglio.FORMD) = False Then
                Dettaglio.FORMD.Close()
            End If
        Catch EX As Exception
            ' Teardown steps finished before the exception are not undone.
            errore.CodiceErrore = "E136"
            errore.MessaggioErrore = EX.Message
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Runs the value-changed scripts for a field only when its value differs from the old value,
    ''' or when ForzaEsegui is True. Nothing is returned: failures are written to MMain.Errore and
    ''' shown with VisualizzaErrore, and the first failing script stops the scripts after it.
    ''' </summary>
    Public Sub CampoConfermato(ByVal Dettaglio As IDettaglio, ByVal Campo As CDati.CCampoControllo, Optional ByVal ForzaEsegui As Boolean = False)
        If IsNothing(MMain.NT.Sistema) = False Then
            Try
                Dim Esegui As Boolean = False
                If ForzaEsegui = False Then
                    If Campo.TipoCampo = CDati.TipoCampo.Data Then
                        ' For date fields, a change from a DBNull old value does not trigger the
                        ' scripts.
                        If Not IsDBNull(Campo.ValoreCampoOLD) AndAlso Campo.ValoreCampo <> Campo.ValoreCampoOLD Then Esegui = True
                    Else
                        If Campo.ValoreCampo <> Campo.ValoreCampoOLD Then Esegui = True
                    End If
                Else
                    Esegui = True
                End If

                If Esegui Then
                    If Me.Sistema.IndiceScript.ContainsKey(Dettaglio.NomeTabella & "-" & TipoScript.ValoreCambiatoScheda) Then
                        Dim SC As Zenrerex.IScript = Me.Sistema.IndiceScript(Dettaglio.NomeTabella & "-" & TipoScript.ValoreCambiatoScheda)
                        ' This overload of Execute also receives the confirmed field.
                        Dim RIS As Boolean = SC.Execute(MMain.FM, MMain.NT, MMain.DB, Dettaglio, Campo, MMain.Errore)
                        If RIS = False Then
                            MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                            Exit Sub
                        End If
                    End If

                    If Me.Sistema.IndiceScriptLUA.ContainsKey(Dettaglio.NomeTabella & "-" & TipoScript.ValoreCambiatoScheda) Then
                        'Cerco fra gli script
                        For Each SC As CLUA.CScriptLUA In Me.Sistema.IndiceScriptLUA(Dettaglio.NomeTabella & "-" & TipoScript.ValoreCambiatoScheda)
                            DirectCast(SC.Script.Globals("dataview"), CLUA.DataView).Dettaglio = Dettaglio
                            ' Each LUA script sees this view and field through its dataview and
                            ' datafield globals, set just before it runs.
                            DirectCast(SC.Script.Globals("datafield"), CLUA.DataField).Campo = Campo
                            Dim RIS As Boolean = MMain.LUA.Esegui(SC, MMain.Errore, True)
                            If RIS = False Then
                                MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                                Exit Sub
                            End If
                        Next
                    End If
                End If
            Catch ex As Exception
                ' MMain.Errore is cleared before the E299 details are written, so no data from an
                ' earlier failure remains.
                MMain.Errore.Reset()
                MMain.Errore.CodiceErrore = "E299"
                MMain.Errore.MessaggioErrore = ex.Message
                MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
            End Try

        End If

    End Sub


End Class
