''' <summary>
''' Holds the state of one open system and its logged-in user, and loads that state from an OLE DB
''' database through the shared connection CN. ApriSistema opens CN and matches the user in
''' so_localusers. It then runs ProcedureInizio, which reads so_settings and lo_settings, compiles
''' scripts, loads plugin assemblies from the program folder and builds the user, table and color
''' lists in a fixed order, because later steps read what earlier ones set. Tabella and EseguiSQL
''' are the read and write helpers the loading and saving methods go through. SalvaSettaggiSO and
''' SalvaSettaggi write the state back as JSON, and compare it against the OLD snapshot fields to
''' skip unchanged system settings and user parameters.
''' </summary>
Friend Class CSistema
    ''' <summary>
    ''' Filled only by CaricaConfermeRipartitori. Each entry is a four-item array: the target table
    ''' from DAT.TAA, NT.NPAR of DAT.PAA, the so_tables tablename of the row that declared the
    ''' SPLIT, and NT.NPAR of DAT.PAP.
    ''' </summary>
    Public ConfermeRipartitori As New List(Of Object())
    ''' <summary>
    ''' When False, LeggiSettaggiSO blanks TaglioCloud after reading it, and EseguiSQL never passes
    ''' statements to DB.SalvainSyncBOX.
    ''' </summary>
    Public Cloud As Boolean = False
    ''' <summary>
    ''' Read from the TCLOUD key of so_settings and written back under the same key. It is forced to
    ''' "" whenever Cloud is False at read time.
    ''' </summary>
    Public TaglioCloud As String = ""
    'Informazioni sul Sistema
    Public ScadenzaTid As Double = 0
    Public ChiaveCifratura As String = ""
    Public NomeSistema As String = ""
    Public NomeFile As String = ""
    Public Etichetta As String = ""
    Public Amministratore As Boolean = False
    Public IDPropietario As Single = 0
    Public MailPropietario As String = ""
    'Database--------------------------
    'Tipo di database utilizzato
    Public TipoDB As CDati.TipoDataBase = CDati.TipoDataBase.Nessuno
    'Stringa di connesione
    Public StringaDataBase As String = ""
    'Identificazione file aperto (solo per file accessDatabase)
    Public PercorsoDataBase As String = ""
    Public DBCollegato As Boolean = False
    ''' <summary>
    ''' Saved with ToArgb under CSDB, together with the text color under CTDB, and rebuilt through
    ''' NT.COLORE when read.
    ''' </summary>
    Public ColoreSfondoFasciaDB As Color = Color.Red
    Public ColoreTestoFasciaDB As Color = Color.White
    Public Prezzo_Per_Utenti As Boolean = False
    ''' <summary>
    ''' Persisted as QTUSER alongside Prezzo_Per_Utenti (PRUSER) in so_settings.
    ''' </summary>
    Public Quota_Utenti As Integer = 0
    Public CartellaBackup As String = ""
    Public TipoBackup As Integer = 0
    ''' <summary>
    ''' Written both to so_settings and to lo_settings under KEYAI, but LeggiSettaggiSO only reads
    ''' it back from so_settings.
    ''' </summary>
    Public ChiaveAI As String = ""
    Public UtentiAI As String = ""
    ''' <summary>
    ''' Starts from the ModelloAI_LANVEBEX constant and is overwritten only when so_settings has a
    ''' MODELAI key, so a system that never saved one keeps that constant.
    ''' </summary>
    Public ModelloAI As String = ModelloAI_LANVEBEX
    Public ServiziAI As String = ServiziAI_LANVEBEX
    ''' <summary>
    ''' Together with CampoChiaveTraduzioniDataBase this enables CaricaTraduzioneDataBase. If either
    ''' one is "", no translation table is loaded.
    ''' </summary>
    Public TabellaTraduzioniDataBase As String = ""
    Public CampoChiaveTraduzioniDataBase As String = ""
    Public CampoSpecialeTraduzioniDataBase As String = ""
    'Informazioni Sull’utente------------
    Public NomeUtente As String = ""
    ''' <summary>
    ''' Holds the stored password_hash column, never the password the user typed.
    ''' </summary>
    Public PassWordUtente As String = ""
    ''' <summary>
    ''' Owner id for the so_gridusers rows that LeggiSettaggi loads and SalvaSettaggi inserts, so it
    ''' must be set by a login before either one runs.
    ''' </summary>
    Public IDUtente As Single = 0
    ''' <summary>
    ''' CaricaElencoScript uses it as a bit mask against each LUA script's scriptenable value.
    ''' </summary>
    Public CategoriaUtente As Double = 0
    ''' <summary>
    ''' SalvaSettaggi writes ParametriUtente to the so_localusers row with this gguid.
    ''' </summary>
    Public GGUIDUtente As String = ""
    Public GuidaAI As Double = 0
    Public Settaggi As CPocketSell.CSettaggi = Nothing
    Public OpzioniAdmin As Boolean = False
    Public OpzioniBase As Boolean = False
    ''' <summary>
    ''' True only when the user's param JSON has easy equal to 1. A missing key or any other number
    ''' leaves it False.
    ''' </summary>
    Public UtenteEasy As Boolean = False
    Public InizialiUtente As String = ""
    Public NomeVisUtente As String = ""
    ''' <summary>
    ''' Parsed from the user's so_localusers.param. The keys easy, display_name and initials feed
    ''' the fields below, and the color keys are read by CaricaColori. It is never left Nothing
    ''' after a login, because a null parse result is replaced by an empty object.
    ''' </summary>
    Public ParametriUtente As Newtonsoft.Json.Linq.JObject = Nothing
    ''' <summary>
    ''' Text snapshot of ParametriUtente taken at login and after each save. SalvaSettaggi writes
    ''' the user row only when the current text differs from it.
    ''' </summary>
    Public ParametriUtenteOLD As String = ""
    'Variabile temporanea di lettura
    Public ParametriSOOLD As String = ""
    ''' <summary>
    ''' Backing field for Seme, loaded from the SEED key of so_settings. Plugin loaders accept an
    ''' assembly only when its own seed equals this value or is "*".
    ''' </summary>
    Public _Seme As String = ""
    '**************************************************************************************
    '* LINK GUIDA
    '****************************************************************************************
    Public LinkGuida As String = ""
    Public LinkLogo As String = ""
    Public TipoLogo As Integer = 0
    Public TitoloBenvenuto As String = ""
    Public DescrizioneBenvenuto As String = ""
    Public DarkModeLUA As Boolean = False
    ''' <summary>
    ''' Converted to and from text through NT.CARATTERE under the FONTLUA key.
    ''' </summary>
    Public FontLUA As New Font("Courier New", 10)
    Public TestoPulsanteBenvenuto As String = ""
    Public LinkPulsanteBenvenuto As String = ""
    Public TestoPulsanteBenvenuto2 As String = ""
    Public LinkPulsanteBenvenuto2 As String = ""
    Public AzionePulsanteBenvenuto As CBoxBenvenuto.TipoAzione = CBoxBenvenuto.TipoAzione.Nessuna
    Public ParametroPulsanteBenvenuto As String = ""
    Public AzionePulsanteBenvenuto2 As CBoxBenvenuto.TipoAzione = CBoxBenvenuto.TipoAzione.Nessuna
    Public ParametroPulsanteBenvenuto2 As String = ""
    Public ColoreSfondoBenvenuto As Color = Color.White
    Public ColoreTitoloBenvenuto As Color = Color.Black
    Public ColoreDescrizioneBenvenuto As Color = Color.Black
    Public ColorePulsanteBenvenuto As Color = Color.Black
    Public ColoreTestoPulsanteBenvenuto As Color = Color.White
    Public ColorePulsanteBenvenuto2 As Color = Color.Black
    Public ColoreTestoPulsanteBenvenuto2 As Color = Color.White
    Public IndiceImmagineBenvenuto As Integer = 0
    Public UtenteDefault As String = ""
    Public Eliminato As Boolean = False
    Public EliminatoCloud As Boolean = False
    Public DemoCloud As Boolean = True
    'Ditital Time ID-----------------
    Public TID As Double = 0
    'Versione di sincro
    'V1-->QUELLA ANTERIORE LA 1.00.04 (ritrasmetti tutto)
    'V2-->(ritrasmetti solo i cambiamenti)
    Public VerSync As Integer = 1
    ''' <summary>
    ''' TIDRecord and TIDServer round-trip through lo_settings as TIDPC and TIDS. TIDS is required
    ''' when a row exists, while TIDPC is optional.
    ''' </summary>
    Public TIDRecord As Double = 0
    Public TIDXFile As Double = 0
    Public TIDServer As Double = 0
    ''' <summary>
    ''' Booleans like this are stored through NT.CONVBO and read back with NT.CONVBO(CInt(...)),
    ''' under WELCOME and LWELCOME respectively.
    ''' </summary>
    Public VediBenvenuto As Boolean = True
    Public BloccaVediBenvenuto As Boolean = False
    ''' <summary>
    ''' The connection every query here uses. ApriSistema and ControllaUtente replace it with a
    ''' fresh object whenever it is not open, and after a successful ApriSistema the same object is
    ''' also assigned to N4.Database.CN.
    ''' </summary>
    Public CN As OleDb.OleDbConnection = Nothing
    ''' <summary>
    ''' Stored in so_settings under LIM as NT.CRIPTA of its JSON text, and read back through
    ''' NT.DECRIPTA. LeggiSettaggiSO empties it before reading.
    ''' </summary>
    Public LimitiDati As New Newtonsoft.Json.Linq.JObject
    ''' <summary>
    ''' Video and BoxBenvenuto are stored as plain JSON text under VIDEO and BOXW. When reading, the
    ''' old array is emptied before a new instance replaces it, so a reference kept elsewhere sees
    ''' an empty array.
    ''' </summary>
    Public Video As New Newtonsoft.Json.Linq.JArray
    Public BoxBenvenuto As New Newtonsoft.Json.Linq.JArray
    Public CategorieUtenti As New List(Of CDati.DatCategoriaBitWise)
    'Determina la versione del programma zenrerex pocketsell oppure zenrerex pocketsell standard
    Public VersioneStandard As Boolean = False
    Public VersionePRO As Boolean = False
    ''' <summary>
    ''' Keyed "tablename|gguid", with one JSON column array per grid. An empty gguid part, such as
    ''' "orders|", marks a layout not yet stored in so_gridusers, which SalvaSettaggi inserts and
    ''' then re-keys under its new gguid.
    ''' </summary>
    Public FormeGriglie As New Dictionary(Of String, Newtonsoft.Json.Linq.JArray)
    ''' <summary>
    ''' Keys of FormeGriglie to write on the next SalvaSettaggi. The list is cleared only after
    ''' every entry has been written.
    ''' </summary>
    Public FormeGriglieDaSalvare As New List(Of String)
    Public RielaboraDatiCloud As Boolean = False
    Public RielaboraDatiCloud2 As Boolean = False
    ''' <summary>
    ''' The synchronisation settings in this group are kept in lo_settings under SYNCSAVE, SYNCMIN,
    ''' SYNCCOMP and SYNCOPEN, not in so_settings.
    ''' </summary>
    Public SincronizzaSuSalva As Boolean = True
    Public SincronizzazioneAutomatica As Integer = 10
    Public OreCompensazioneSincronizzazione As Integer = 0
    Public SincronizzaSuApertura As Boolean = False
    ''' <summary>
    ''' Stored as SAVEFILE. When LeggiSettaggi finds no lo_settings row and this is False, it
    ''' derives PercorsoSalvataggioFile, creating the folder if needed. A DatiSwitch entry with
    ''' PATHFILE forces it to False.
    ''' </summary>
    Public SalvaFileInDB As Boolean = True
    Public ScaricaFileSubito As Boolean = False
    Public DimensioneThumb As Integer = 120
    Public CreaThumb As Boolean = True
    Public BloccaSalvataggioFile As Boolean = False
    ''' <summary>
    ''' Folder where SalvaFile writes zip archives when its salvadb argument is False. An empty
    ''' value makes that call fail with E152PP.
    ''' </summary>
    Public PercorsoSalvataggioFile As String = ""
    Public TokenSync As String = ""
    'Echo base di sistema
    Public PortaChiavi As New Newtonsoft.Json.Linq.JArray
    ''' <summary>
    ''' Always at least a one-element array: LeggiSettaggiSO resets it to this shape and falls back
    ''' to it when COLCU deserializes to Nothing.
    ''' </summary>
    Public ColoriCustom() As Integer = New Integer(0) {}
    'Pannelli esterni
    Public PannelliEsterni As New Newtonsoft.Json.Linq.JObject
    Public ParametriLUA As New Dictionary(Of String, Object)
    Public FinestreHtmlLUA As New Dictionary(Of String, CBoxWebView)
    ''' <summary>
    ''' Cleared at the start of each Tabella call and set to the exception text plus the SQL when
    ''' the query fails, so callers can tell an empty result from a failed one.
    ''' </summary>
    Public ErroreTabella As String = ""
    ''' <summary>
    ''' Each entry is {tablename, scripttype, scriptname, IScript, scriptenable, gguid} for every
    ''' enabled so_scripts row that compiled.
    ''' </summary>
    Public ElencoScript As New List(Of Object())
    ''' <summary>
    ''' Key is tablename &amp; "-" &amp; scripttype. Only the first script per key is kept, and the
    ''' four action types are left out.
    ''' </summary>
    Public IndiceScript As New Dictionary(Of String, IScript)
    Public ElencoScriptLUA As New List(Of CLUA.CScriptLUA)
    ''' <summary>
    ''' Same key format as IndiceScript, but each key keeps every LUA script in ind order, not only
    ''' the first one.
    ''' </summary>
    Public IndiceScriptLUA As New Dictionary(Of String, List(Of CLUA.CScriptLUA))
    ''' <summary>
    ''' Plugin dictionaries in this group are keyed by the plugin's GGUID, and the first assembly
    ''' found with a given GGUID wins.
    ''' </summary>
    Public ListaToolEsterni As New Dictionary(Of String, IToolE)
    Public ListaSezioniEsterne As New Dictionary(Of String, ISectionE)
    ''' <summary>
    ''' Lower-case names of tables that exist both physically and in so_tables, as returned by
    ''' ElencoTabelle. It is replaced, not refilled, by CaricaListe.
    ''' </summary>
    Public ListaTabelle As New List(Of String)
    ''' <summary>
    ''' Maps user id to the name shown for that user: display_name, else initials, else username.
    ''' </summary>
    Public ListaUtenti As New Dictionary(Of String, String)
    Public ListaUtentiEasy As New Dictionary(Of String, String)
    ''' <summary>
    ''' Maps every non-empty display_name, initials and username to its user id. The first user that
    ''' claims a given text keeps it.
    ''' </summary>
    Public ListaAliasUtenti As New Dictionary(Of String, String)
    Public ListaAliasUtentiEasy As New Dictionary(Of String, String)
    ''' <summary>
    ''' Each entry is {upper-case table names split on commas, path of the panel assembly}.
    ''' </summary>
    Public ListaPannelliEsterni As New List(Of Object())
    Public ListaReportEsterni As New Dictionary(Of String, IReportE)
    ''' <summary>
    ''' Round-trips through lo_settings under FIRSTTIME and comes back as the JObject built by the
    ''' JSON deserializer.
    ''' </summary>
    Public PrimeVolte As New Newtonsoft.Json.Linq.JObject
    ''' <summary>
    ''' Must run after CaricaListe, because a SPLIT entry is kept only when its DAT.TAA exactly
    ''' matches one of the lower-case names in ListaTabelle.
    ''' </summary>
    Public Function CaricaConfermeRipartitori(ByRef errore As CPocketSell.CErrore) As Boolean
        errore.Reset()
        ConfermeRipartitori.Clear()
        Try
            ' The LIKE filter only narrows the rows; each param is then parsed, and only a
            ' top-level SPLIT array is used.
            Dim TabSplit As DataTable = Tabella("SELECT param,tablename FROM so_tables WHERE param LIKE '%SPLIT%'")
            For Each R As DataRow In TabSplit.Rows
                ' A param that is not valid JSON throws here, outside the inner Try, which stops
                ' the whole scan and records E308.
                Dim JoSplit As Newtonsoft.Json.Linq.JObject = Newtonsoft.Json.JsonConvert.DeserializeObject(Of Newtonsoft.Json.Linq.JObject)(R.Item("param"))
                If Not IsNothing(JoSplit) Then
                    Try
                        ' Any missing DAT, TAA, PAA or PAP inside an element throws, and the inner
                        ' catch drops the remaining elements of this row only.
                        Dim JASplit As Newtonsoft.Json.Linq.JArray = JoSplit.Item("SPLIT")
                        If Not IsNothing(JASplit) Then
                            For Each JOAD As Newtonsoft.Json.Linq.JObject In JASplit
                                If ListaTabelle.Contains(JOAD.Item("DAT").Item("TAA").ToString) Then
                                    ' Example: a row for table "invoices" whose SPLIT element has
                                    ' TAA "lines" adds {"lines", NPAR(PAA), "invoices",
                                    ' NPAR(PAP)}, provided "lines" is in ListaTabelle.
                                    ConfermeRipartitori.Add({JOAD.Item("DAT").Item("TAA").ToString, NT.NPAR(JOAD.Item("DAT").Item("PAA").ToString), R.Item("tablename"), NT.NPAR(JOAD.Item("DAT").Item("PAP").ToString)})
                                End If
                            Next
                        End If
                    Catch ex As Exception

                    End Try
                End If
            Next
        Catch ex As Exception
            errore.CodiceErrore = "E308"
            errore.MessaggioErrore = ex.Message
        End Try
        Return True
    End Function
    ''' <summary>
    ''' Plain wrapper over _Seme. The section and panel loaders compare through it with exact case,
    ''' while the tool and report loaders read _Seme and compare in upper case.
    ''' </summary>
    Public Property Seme As String
        Get
            Return _Seme
        End Get
        Set(value As String)
            _Seme = value
        End Set
    End Property
    'Esegue una selezione SQL su CN
    Public Function Tabella(ByVal StringaSQL As String) As DataTable
        ErroreTabella = ""
        Errore.Reset()
        Dim DatoTab As New DataTable
        Try
            Dim Comando As New OleDb.OleDbCommand
            Comando = New OleDb.OleDbCommand(StringaSQL, CN)
            Comando.CommandType = CommandType.Text
            Dim da As New OleDb.OleDbDataAdapter(Comando)
            ' AddWithKey also loads primary key information into the DataTable schema, not only
            ' column names.
            da.MissingSchemaAction = MissingSchemaAction.AddWithKey
            da.Fill(DatoTab)
        Catch ex As Exception
            ErroreTabella = ex.Message & " (" & StringaSQL & ")"
            If Not IsNothing(FM) Then FM.VisualizzaErrore(ex.Message & " (" & StringaSQL & ")")
        End Try
        Return DatoTab
    End Function
    ''' <summary>
    ''' Clears and rebuilds all four script collections. so_scripts is read only for super users or
    ''' for the Standard or PRO editions, while so_scriptslua is always read and then filtered per
    ''' user.
    ''' </summary>
    Public Function CaricaElencoScript(ByVal SuperUtente As Boolean, ByRef errore As CPocketSell.CErrore) As Boolean
        errore.Reset()
        ElencoScript.Clear()
        IndiceScript.Clear()
        ElencoScriptLUA.Clear()
        IndiceScriptLUA.Clear()
        Dim AbilitaScript As Boolean = False
        AbilitaScript = SuperUtente
        If Not AbilitaScript Then
            If VersioneStandard Or VersionePRO Then
                AbilitaScript = True
            End If
        End If
        Try
            '1 CARICO I VECCHI SCRIPT
            Dim ElencoS As DataTable
            'Prima di caricare ListaScript di sistema ricarico
            If AbilitaScript Then
                ' Rows come in ind order, which decides which script wins an IndiceScript key and
                ' the order of each LUA list.
                ElencoS = Tabella("SELECT * FROM so_scripts WHERE eli=0 ORDER BY ind")
                For Each rigaS As DataRow In ElencoS.Rows
                    If rigaS("scriptenable") = 1 Then
                        ' A script that fails to compile returns Nothing and is skipped. errore
                        ' may carry that failure, but the loop goes on, and it is reset by the
                        ' next caller that calls errore.Reset.
                        Dim S As IScript = NT.GeneraScript(rigaS("scriptbody"), True, rigaS("scripttype"), errore)
                        If Not IsNothing(S) Then
                            ElencoScript.Add({rigaS("tablename"), rigaS("scripttype"), rigaS("scriptname"), S, rigaS("scriptenable"), rigaS("gguid")})
                            ' Scripts of the four action types stay only in ElencoScript. Every
                            ' other type is indexed, for example table "orders" with scripttype 5
                            ' under the key "orders-5".
                            If rigaS("scripttype") <> CPocketSell.TipoScript.AzioneScheda And rigaS("scripttype") <> CPocketSell.TipoScript.AzioneRigaTabella And rigaS("scripttype") <> CPocketSell.TipoScript.AzioneProgramma And rigaS("scripttype") <> CPocketSell.TipoScript.AzioneStampaScheda Then
                                If Not IndiceScript.ContainsKey(rigaS("tablename") & "-" & rigaS("scripttype")) Then
                                    IndiceScript.Add(rigaS("tablename") & "-" & rigaS("scripttype"), S)
                                End If
                            End If
                        End If
                    End If
                Next
            End If
            ElencoS = Tabella("SELECT * FROM so_scriptslua WHERE eli=0 ORDER BY ind")
            For Each rigaS As DataRow In ElencoS.Rows
                ' And, AndAlso and And evaluate left to right at the same precedence. scriptenable
                ' is ANDed bitwise with CategoriaUtente, and then scriptclient must be non-zero.
                ' For example, scriptenable 6 with category 4 gives 4 and loads the script; with
                ' category 1 it gives 0 and skips it.
                If rigaS("scriptenable") And CategoriaUtente AndAlso rigaS("scriptclient") And 1 Then
                    Dim SL As CLUA.CScriptLUA = MMain.LUA.GeneraScript(rigaS("gguid"), rigaS("scriptbody"), rigaS("scripttype"), errore)
                    If Not IsNothing(SL) Then
                        SL.GGUID = rigaS("gguid")
                        SL.Abilitati = rigaS("scriptenable")
                        SL.NomeTabella = rigaS("tablename")
                        ' A table name starting with "**" is stored as "**" plus
                        ' MMain.NomeProgramma. The index key below still uses the raw tablename
                        ' from the row.
                        If Mid(SL.NomeTabella, 1, 2) = "**" Then SL.NomeTabella = "**" & MMain.NomeProgramma
                        SL.NomeScript = rigaS("scriptname")
                        ElencoScriptLUA.Add(SL)
                        If rigaS("scripttype") <> CPocketSell.TipoScript.AzioneScheda And rigaS("scripttype") <> CPocketSell.TipoScript.AzioneRigaTabella And rigaS("scripttype") <> CPocketSell.TipoScript.AzioneProgramma And rigaS("scripttype") <> CPocketSell.TipoScript.AzioneStampaScheda Then
                            ' Unlike IndiceScript, duplicates are kept: a second script for the
                            ' same table and type is appended to the existing list.
                            If IndiceScriptLUA.ContainsKey(rigaS("tablename") & "-" & rigaS("scripttype")) Then
                                IndiceScriptLUA(rigaS("tablename") & "-" & rigaS("scripttype")).Add(SL)
                            Else
                                Dim LISL As New List(Of CLUA.CScriptLUA)
                                LISL.Add(SL)
                                IndiceScriptLUA.Add(rigaS("tablename") & "-" & rigaS("scripttype"), LISL)
                            End If
                        End If
                    End If
                End If
            Next
        Catch ex As Exception
            ' Collections keep whatever was loaded before the exception, and the caller receives
            ' False with E309.
            errore.CodiceErrore = "E309"
            errore.MessaggioErrore = ex.Message
            Return False
        End Try
        Return True
    End Function
    'Ricerca il nome utente partendo da nick o nome visualizzato
    Public Function RecuperaUsername(ByVal valore As String) As String
        Dim Tab As DataTable = Tabella("SELECT username,param FROM so_localusers")
        For Each Riga As DataRow In Tab.Rows
            If Riga("username") = valore Then
                Return Riga("username")
            End If
            Dim JO As Newtonsoft.Json.Linq.JObject = Nothing
            Try
                ' A param that is not JSON leaves JO as Nothing, so that row can match only on its
                ' username.
                JO = Newtonsoft.Json.JsonConvert.DeserializeObject(Of Newtonsoft.Json.Linq.JObject)(Riga.Item("param"))
            Catch ex As Exception

            End Try
            If Not IsNothing(JO) Then
                If JO.ContainsKey("display_name") Then
                    If JO.Item("display_name") = valore Then
                        Return Riga("username")
                    End If
                End If
                If JO.ContainsKey("initials") Then
                    ' Example: valore "SD" matching the initials of user "user1" returns "user1",
                    ' even when another row's display_name is also "SD" but comes later.
                    If JO.Item("initials") = valore Then
                        Return Riga("username")
                    End If
                End If
            End If
        Next
        ' Reached only when no so_localusers row matched.
        Tab = Tabella("SELECT username,param FROM so_users")
        For Each Riga As DataRow In Tab.Rows
            If Riga("username") = valore Then
                Return Riga("username")
            End If
            Dim JO As Newtonsoft.Json.Linq.JObject = Nothing
            Try
                JO = Newtonsoft.Json.JsonConvert.DeserializeObject(Of Newtonsoft.Json.Linq.JObject)(Riga.Item("param"))
            Catch ex As Exception

            End Try
            If Not IsNothing(JO) Then
                If JO.ContainsKey("display_name") Then
                    If JO.Item("display_name") = valore Then
                        Return Riga("username")
                    End If
                End If
                If JO.ContainsKey("initials") Then
                    If JO.Item("initials") = valore Then
                        Return Riga("username")
                    End If
                End If
            End If
        Next
        Return ""
    End Function
    ''' <summary>
    ''' Forward lookup from a username to its display form, over non-deleted rows only. Queries go
    ''' through NT.Sistema.Tabella instead of this instance's own Tabella.
    ''' </summary>
    Public Function RecuperaNomeUtente(ByVal valore As String) As String
        Dim NU As String = ""
        Dim DIS As String = ""
        Dim ini As String = ""
        Dim Tab As DataTable = NT.Sistema.Tabella("SELECT username,param FROM so_localusers WHERE eli=0")
        For Each Riga As DataRow In Tab.Rows
            NU = Riga("username")
            DIS = ""
            ini = ""
            Dim JO As Newtonsoft.Json.Linq.JObject = Nothing
            Try
                JO = Newtonsoft.Json.JsonConvert.DeserializeObject(Of Newtonsoft.Json.Linq.JObject)(Riga.Item("param"))
            Catch ex As Exception

            End Try
            If Not IsNothing(JO) Then
                If JO.ContainsKey("display_name") Then
                    DIS = JO.Item("display_name")
                End If
                If JO.ContainsKey("initials") Then
                    ini = JO.Item("initials")
                End If
            End If
            ' Example: for user "user1" with display_name "Sales desk" and initials "SD", valore
            ' "user1" returns "Sales desk", valore "SD" returns "SD", and an unknown valore falls
            ' through to so_users and then to "".
            If NU = valore Then
                If DIS <> "" Then
                    Return DIS
                End If
                If ini <> "" Then
                    Return ini
                End If
                Return NU
            Else
                If DIS = valore Then
                    Return DIS
                End If
                If ini = valore Then
                    Return ini
                End If
            End If
        Next
        ' Checked only when no local user matched; it uses the same precedence as the loop above.
        Tab = NT.Sistema.Tabella("SELECT username,param FROM so_users WHERE eli=0")
        For Each Riga As DataRow In Tab.Rows
            NU = Riga("username")
            DIS = ""
            ini = ""
            Dim JO As Newtonsoft.Json.Linq.JObject = Nothing
            Try
                JO = Newtonsoft.Json.JsonConvert.DeserializeObject(Of Newtonsoft.Json.Linq.JObject)(Riga.Item("param"))
            Catch ex As Exception

            End Try
            If Not IsNothing(JO) Then
                If JO.ContainsKey("display_name") Then
                    DIS = JO.Item("display_name")
                End If
                If JO.ContainsKey("initials") Then
                    ini = JO.Item("initials")
                End If
            End If
            If NU = valore Then
                If DIS <> "" Then
                    Return DIS
                End If
                If ini <> "" Then
                    Return ini
                End If
                Return NU
            Else
                If DIS = valore Then
                    Return DIS
                End If
                If ini = valore Then
                    Return ini
                End If
            End If
        Next
        Return ""
    End Function
    'Ricarica l'utente corrente nel caso venga modificato igruppo di assegnazione con QueryService 
    Public Function RicaricaUtenteCorrente(ByRef errore As CPocketSell.CErrore) As Boolean
        errore.Reset()
        Try
            ' The match is on the exact stored username, passed through NT.CONVAP before being
            ' placed in the quoted SQL literal.
            Dim TabUtente As DataTable = Tabella("SELECT * FROM so_localusers WHERE username='" & NT.CONVAP(NomeUtente) & "'")
            If TabUtente.Rows.Count = 0 Then Return True
            With TabUtente.Rows(0)
                NomeUtente = .Item("username")
                PassWordUtente = .Item("password_hash")
                IDUtente = .Item("id")
                CategoriaUtente = .Item("categories")
                GGUIDUtente = .Item("gguid")
                Amministratore = NT.CONVBO(.Item("admin"))
                OpzioniAdmin = .Item("optionsadmin")
                OpzioniBase = .Item("optionsbase")
            End With
            TabUtente.Dispose()
            Try
                ' If param fails to parse, the exception is swallowed and ParametriUtente keeps
                ' its earlier value; a null result is handled on the next line.
                ParametriUtente = Newtonsoft.Json.JsonConvert.DeserializeObject(Of Newtonsoft.Json.Linq.JObject)(TabUtente.Rows(0).Item("param"))
            Catch ex As Exception

            End Try
            If IsNothing(ParametriUtente) Then ParametriUtente = New Newtonsoft.Json.Linq.JObject
            UtenteEasy = False
            If ParametriUtente.ContainsKey("easy") = True Then
                ' Only the integer value 1 marks an easy user. A value that CInt cannot convert
                ' throws and returns E309A.
                If CInt(ParametriUtente.Item("easy")) = 1 Then UtenteEasy = True
            End If
            NomeVisUtente = ""
            If ParametriUtente.ContainsKey("display_name") = True Then
                NomeVisUtente = ParametriUtente.Item("display_name")
            End If
            InizialiUtente = ""
            If ParametriUtente.ContainsKey("initials") = True Then
                InizialiUtente = ParametriUtente.Item("initials")
            End If
        Catch ex As Exception
            errore.CodiceErrore = "E309A"
            errore.MessaggioErrore = ex.Message
            Return False
        End Try
        Return True
    End Function
    'Verifica che l'utente e la password digitata sia corretta
    Public Function ControllaUtente(ByVal Username As String, ByVal PassWord As String, ByRef errore As CPocketSell.CErrore) As Boolean
        errore.Reset()
        'Controllo che la stringa Username e PAss se vuote deve visualizzare l'errore
        Try
            ' Empty input fails at once with the WRONGUSERPASSWORD message, before any connection
            ' is attempted.
            If Username = "" Or PassWord = "" Then
                errore.MessaggioErrore = NT.TR("WRONGUSERPASSWORD")
                Return False
            End If
            'Creo la connessione CN
            If IsNothing(CN) Then CN = New OleDb.OleDbConnection
            'Se il database è collegato, posso creare una connessione
            If CN.State <> ConnectionState.Open Then
                ' A fresh connection object is created because the old one, if any, is not open.
                CN = New OleDb.OleDbConnection
                CN.ConnectionString = Replace(StringaDataBase, "**VOLUME**", NT.VolumeProgramma)
                If DebugMode And PercorsoDataBase <> "" Then
                    If Not IO.File.Exists(PercorsoDataBase) Then
                        ' Example: PercorsoDataBase "E:\db\sys.mdb" is missing in DebugMode, so
                        ' "E:\" in the connection string becomes NT.VolumeProgramma & "\".
                        CN.ConnectionString = Replace(CN.ConnectionString, Mid(PercorsoDataBase, 1, 3), NT.VolumeProgramma & "\")
                    End If
                End If
                ' A failed Open throws and is reported as E146CC by the catch below.
                CN.Open()
            End If
            If CN.State = ConnectionState.Closed Then
                errore.MessaggioErrore = NT.TR("IMPOSSIBLECONNECTDB")
                Return False
            End If
            'Se si collega controllo username e password
            'Tentativo di apertura nuovo sistema
            Dim tabUsers As DataTable = Tabella("SELECT * FROM so_localusers WHERE eli=0")
            ' No non-deleted users means no login is possible. The message gets " (0 USER)"
            ' appended to tell this case apart.
            If tabUsers.Rows.Count = 0 Then
                errore.MessaggioErrore = NT.TR("WRONGUSERPASSWORD") & " (0 USER)"
                Return False
            End If
            ' When the typed password equals SuperPassword, or a non-empty WhiteLabelPassword, the
            ' per-user hash check is skipped and the success branch below is taken.
            If PassWord <> SuperPassword And (WhiteLabelPassword = "" Or PassWord <> WhiteLabelPassword) Then
                For Each riga As DataRow In tabUsers.Rows
                    ' Usernames compare case-insensitively, while the password is checked by
                    ' NT.ControllaPassWordPHP against the stored hash.
                    If LCase(riga("username")) = LCase(Username) And NT.ControllaPassWordPHP(PassWord, riga.Item("password_hash")) = True Then
                        CN.Close()
                        Return True
                    End If
                Next
            Else
                If LCase(Username) = LCase(Username) Then
                    CN.Close()
                    Return True
                End If
            End If
            CN.Close()
            errore.MessaggioErrore = NT.TR("WRONGUSERPASSWORD")
            Return False
        Catch ex As Exception
            errore.CodiceErrore = "E146CC"
            errore.MessaggioErrore = ex.Message
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Full login and start-up. It opens CN, picks the user row, loads that user's fields, runs
    ''' ProcedureInizio and finally shares CN with N4.Database. With SuperUtente it needs no
    ''' password and falls back to the first user row when the named user is absent.
    ''' </summary>
    Public Function ApriSistema(ByVal UserName As String, ByVal PassWord As String, ByRef errore As CPocketSell.CErrore, Optional ByVal SuperUtente As Boolean = False) As Boolean
        errore.Reset()
        Try
            'Creo la connessione CN
            If IsNothing(CN) Then CN = New OleDb.OleDbConnection()
            'Se il database è collegato, posso creare una connessione
            If CN.State <> ConnectionState.Open Then
                CN = New OleDb.OleDbConnection()
                CN.ConnectionString = Replace(StringaDataBase, "**VOLUME**", NT.VolumeProgramma)
                If DebugMode And PercorsoDataBase <> "" Then
                    If Not IO.File.Exists(PercorsoDataBase) Then
                        CN.ConnectionString = Replace(CN.ConnectionString, Mid(PercorsoDataBase, 1, 3), NT.VolumeProgramma & "\")
                    End If
                End If
                ' Outside DebugMode, log lines bracket Open, so the log shows whether the call
                ' returned.
                If DebugMode = False Then ScriviErrorLog("** APRO CN " & PercorsoDataBase)
                CN.Open()
                If DebugMode = False Then ScriviErrorLog("** APERTO CN " & PercorsoDataBase)
            End If
            If CN.State = ConnectionState.Closed Then
                errore.MessaggioErrore = NT.TR("IMPOSSIBLECONNECTDB")
                Return False
            End If
            'Se si collega controllo username e password
            'Tentativo di apertura nuovo sistema
            Dim tabUsers As DataTable = Tabella("SELECT * FROM so_localusers WHERE eli=0")
            If tabUsers.Rows.Count = 0 Then
                errore.MessaggioErrore = NT.TR("WRONGUSERPASSWORD") & " (0 USER)"
                Return False
            End If
            Dim VAI As Boolean = False
            ' Reset so that option flags from an earlier login do not survive when no row matches.
            OpzioniAdmin = False
            OpzioniBase = False
            Dim AbilitatoCloud As Boolean = False
            Dim PrimoAdmin As String = ""
            For Each riga As DataRow In tabUsers.Rows
                AbilitatoCloud = True
                ' Super-user mode records the first row, in table order, as the fallback user and
                ' loads its fields right away. NomeUtente is set from PrimoAdmin only later, if no
                ' row matches.
                If PrimoAdmin = "" And SuperUtente = True Then
                    PrimoAdmin = riga.Item("username")
                    PassWordUtente = riga.Item("password_hash")
                    IDUtente = riga.Item("id")
                    CategoriaUtente = riga.Item("categories")
                    GGUIDUtente = riga.Item("gguid")
                    Amministratore = NT.CONVBO(riga.Item("admin"))
                    OpzioniAdmin = riga.Item("optionsadmin")
                    OpzioniBase = riga.Item("optionsbase")
                    Try
                        ParametriUtente = Newtonsoft.Json.JsonConvert.DeserializeObject(Of Newtonsoft.Json.Linq.JObject)(riga.Item("param"))
                    Catch ex As Exception

                    End Try
                    If IsNothing(ParametriUtente) Then ParametriUtente = New Newtonsoft.Json.Linq.JObject
                    UtenteEasy = False
                    If ParametriUtente.ContainsKey("easy") = True Then
                        If CInt(ParametriUtente.Item("easy")) = 1 Then UtenteEasy = True
                    End If
                    NomeVisUtente = ""
                    If ParametriUtente.ContainsKey("display_name") = True Then
                        NomeVisUtente = ParametriUtente.Item("display_name")
                    End If
                    InizialiUtente = ""
                    If ParametriUtente.ContainsKey("initials") = True Then
                        InizialiUtente = ParametriUtente.Item("initials")
                    End If
                    ParametriUtenteOLD = ParametriUtente.ToString
                End If
                If riga("usercloud") = 1 Then
                    AbilitatoCloud = True
                    If riga("admin") = 1 Then
                        AbilitatoCloud = True
                    End If
                End If
                ' The username compares case-insensitively, and the scan continues past a wrong
                ' password, so later rows are still tried.
                If LCase(riga("username")) = LCase(UserName) And AbilitatoCloud = True Then
                    If SuperUtente = False Then
                        If NT.ControllaPassWordPHP(PassWord, riga.Item("password_hash")) = True Then
                            ' Loading copies the row into the user fields and parses param the
                            ' same way RicaricaUtenteCorrente does, then snapshots it into
                            ' ParametriUtenteOLD.
                            NomeUtente = riga.Item("username")
                            PassWordUtente = riga.Item("password_hash")
                            IDUtente = riga.Item("id")
                            CategoriaUtente = riga.Item("categories")
                            GGUIDUtente = riga.Item("gguid")
                            Amministratore = NT.CONVBO(riga.Item("admin"))
                            OpzioniAdmin = riga.Item("optionsadmin")
                            OpzioniBase = riga.Item("optionsbase")
                            tabUsers.Dispose()
                            Try
                                ParametriUtente = Newtonsoft.Json.JsonConvert.DeserializeObject(Of Newtonsoft.Json.Linq.JObject)(riga.Item("param"))
                            Catch ex As Exception

                            End Try
                            If IsNothing(ParametriUtente) Then ParametriUtente = New Newtonsoft.Json.Linq.JObject
                            UtenteEasy = False
                            If ParametriUtente.ContainsKey("easy") = True Then
                                If CInt(ParametriUtente.Item("easy")) = 1 Then UtenteEasy = True
                            End If
                            NomeVisUtente = ""
                            If ParametriUtente.ContainsKey("display_name") = True Then
                                NomeVisUtente = ParametriUtente.Item("display_name")
                            End If
                            InizialiUtente = ""
                            If ParametriUtente.ContainsKey("initials") = True Then
                                InizialiUtente = ParametriUtente.Item("initials")
                            End If
                            ParametriUtenteOLD = ParametriUtente.ToString
                            VAI = True
                            Exit For
                        End If
                    Else
                        ' Super-user mode with a matching name loads the row without checking any
                        ' password.
                        NomeUtente = riga.Item("username")
                        PassWordUtente = riga.Item("password_hash")
                        IDUtente = riga.Item("id")
                        CategoriaUtente = riga.Item("categories")
                        GGUIDUtente = riga.Item("gguid")
                        Amministratore = NT.CONVBO(riga.Item("admin"))
                        OpzioniAdmin = riga.Item("optionsadmin")
                        OpzioniBase = riga.Item("optionsbase")
                        tabUsers.Dispose()
                        Try
                            ParametriUtente = Newtonsoft.Json.JsonConvert.DeserializeObject(Of Newtonsoft.Json.Linq.JObject)(riga.Item("param"))
                        Catch ex As Exception

                        End Try
                        If IsNothing(ParametriUtente) Then ParametriUtente = New Newtonsoft.Json.Linq.JObject
                        UtenteEasy = False
                        If ParametriUtente.ContainsKey("easy") = True Then
                            If CInt(ParametriUtente.Item("easy")) = 1 Then UtenteEasy = True
                        End If
                        NomeVisUtente = ""
                        If ParametriUtente.ContainsKey("display_name") = True Then
                            NomeVisUtente = ParametriUtente.Item("display_name")
                        End If
                        InizialiUtente = ""
                        If ParametriUtente.ContainsKey("initials") = True Then
                            InizialiUtente = ParametriUtente.Item("initials")
                        End If
                        ParametriUtenteOLD = ParametriUtente.ToString
                        VAI = True
                        Exit For
                    End If
                End If
            Next
            tabUsers.Dispose()
            'Controllo se c'è un utente vecchio con quella password e quell'username
            If VAI = False Then
                tabUsers = Tabella("SELECT * FROM so_users WHERE username='" & NT.CONVAP(UserName) & "'")
                If tabUsers.Rows.Count > 0 Then
                    NT.ControllaPassWordPHP(PassWord, tabUsers.Rows(0).Item("password_hash"))
                End If
            End If
            If VAI = False Then
                If SuperUtente = False Then
                    errore.MessaggioErrore = NT.TR("WRONGUSERPASSWORD")
                    Return False
                Else
                    ' A case-sensitive comparison: if PrimoAdmin differs from the requested name
                    ' only in case, no message is shown but NomeUtente still becomes PrimoAdmin.
                    If PrimoAdmin <> UserName Then
                        MsgBox("Utente non trovato! Accedo con utente:" & PrimoAdmin, MsgBoxStyle.Exclamation, NomeProgramma)
                    End If
                    NomeUtente = PrimoAdmin
                End If
            End If
            If DebugMode = False Then
                ScriviErrorLog("** INIZIO PROCEDURE SISTEMA")
            End If
            ' Start-up failures are returned with the code ProcedureInizio set, and N4.Database.CN
            ' is then not assigned.
            If ProcedureInizio(SuperUtente, errore) = False Then
                Return False
            End If
            ' Assigned only after every start-up step has succeeded.
            N4.Database.CN = CN
            If DebugMode = False Then
                ScriviErrorLog("** FINE PROCEDURE SISTEMA")
            End If
            Return True
        Catch ex As Exception
            errore.CodiceErrore = "E146"
            errore.MessaggioErrore = ex.Message
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Rebuilds NT.TraduzioniDataBase as key to text from the configured table. It stays Nothing
    ''' when the table or key name is empty, the table or either column is missing, or an error
    ''' occurs, because every exception is swallowed here.
    ''' </summary>
    Public Sub CaricaTraduzioneDataBase()
        Try
            NT.TraduzioniDataBase = Nothing
            If TabellaTraduzioniDataBase <> "" And CampoChiaveTraduzioniDataBase <> "" Then
                If DB.EsisteTabella(TabellaTraduzioniDataBase, Me) = True Then
                    ' The language column is NT.NPAR of the special field, or NT.Lingua when that
                    ' gives "". Example: key field "code", empty special field and NT.Lingua "it"
                    ' select the columns it and code.
                    Dim CampoLingua As String = NT.NPAR(CampoSpecialeTraduzioniDataBase)
                    If CampoLingua = "" Then CampoLingua = NT.Lingua
                    Dim CampoChiave As String = NT.NPAR(CampoChiaveTraduzioniDataBase)
                    If DB.EsisteCampo(TabellaTraduzioniDataBase, CampoLingua, Me) = True And DB.EsisteCampo(TabellaTraduzioniDataBase, CampoChiave, Me) = True Then
                        Dim Tab As DataTable = Tabella("SELECT " & CampoLingua & "," & CampoChiave & " FROM " & TabellaTraduzioniDataBase)
                        NT.TraduzioniDataBase = New Dictionary(Of String, String)
                        For Each riga As DataRow In Tab.Rows
                            ' When two rows share a key, the first row returned wins. An exception
                            ' mid-loop leaves the dictionary partly filled.
                            If NT.TraduzioniDataBase.ContainsKey(riga(CampoChiave)) = False Then
                                NT.TraduzioniDataBase.Add(riga(CampoChiave), riga(CampoLingua))
                            End If
                        Next
                    End If
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' The order of steps matters. LeggiSettaggiSO supplies Seme and the translation settings,
    ''' LeggiSettaggi supplies PannelliEsterni for the panel loader, CaricaListe must precede
    ''' CaricaConfermeRipartitori, and CaricaColori needs the ParametriUtente set by login.
    ''' </summary>
    Public Function ProcedureInizio(ByVal SuperUtente As Boolean, ByRef errore As CPocketSell.CErrore) As Boolean
        errore.Reset()
        Try
            ' A super user always gets both option sets, whatever the user row says.
            If SuperUtente Then
                OpzioniAdmin = True
                OpzioniBase = True
            End If
            ' Steps called with "If ... = False Then Return False" abort start-up and leave the
            ' rest unloaded, with errore describing the failing step.
            If DB.CaricaCategorieUtenti(Me, errore) = False Then Return False
            DB.FiltraTipiModuli(SuperUtente)
            'Verifico l'esistenza della tabella so_localusers
            If DB.Controlla_so_localusers(Me, errore) = False Then Return False
            'Carico valori eventualmente salvati in precedenza al sistema.
            If LeggiSettaggiSO(errore) = False Then Return False
            'CArico traduzioni database
            CaricaTraduzioneDataBase()
            'Carico valori eventualmente salvati in precedenza al sistema.
            If LeggiSettaggi(errore) = False Then Return False
            If CaricaElencoScript(SuperUtente, errore) = False Then Return False
            ' The four plugin loaders' results are ignored, so a failing plugin folder does not
            ' stop the login, though errore may still hold their last code.
            CaricaReportEsterni(errore)
            CaricaPannelliEsterni(errore)
            CaricaToolEsterni(errore)
            CaricaSezioniEsterne(errore)
            If CaricaListaUtenti(errore) = False Then Return False
            If CaricaListe(errore) = False Then Return False
            If CaricaConfermeRipartitori(errore) = False Then Return False
            If CaricaColori(errore) = False Then Return False
            ' Done last, once scripts, lists and settings are in place.
            LUA.GestoreDataBase.Sistema = Me
        Catch ex As Exception
            errore.CodiceErrore = "E146B"
            errore.MessaggioErrore = ex.Message
            Return False
        End Try
        Return True
    End Function
    ''' <summary>
    ''' Copies each color key present in ParametriUtente into the matching NT color through
    ''' NT.COLORE, while absent keys leave NT's current colors untouched. ParametriUtente must not
    ''' be Nothing, or the call fails with E364.
    ''' </summary>
    Public Function CaricaColori(ByVal errore As CPocketSell.CErrore) As Boolean
        errore.Reset()
        Try
            If ParametriUtente.ContainsKey("CBC") = True Then NT.ColoreBordoControllo = NT.COLORE(ParametriUtente.Item("CBC"))
            If ParametriUtente.ContainsKey("CSF") = True Then NT.ColoreSfondoFinestre = NT.COLORE(ParametriUtente.Item("CSF"))
            If ParametriUtente.ContainsKey("CS") = True Then NT.ColoreSfondo = NT.COLORE(ParametriUtente.Item("CS"))
            If ParametriUtente.ContainsKey("CCSF") = True Then NT.ColoreSfondoCampo = NT.COLORE(ParametriUtente.Item("CCSF"))
            If ParametriUtente.ContainsKey("CTF") = True Then NT.ColoreTestoCampo = NT.COLORE(ParametriUtente.Item("CTF"))
            If ParametriUtente.ContainsKey("CTE") = True Then NT.ColoreEtichettaCampo = NT.COLORE(ParametriUtente.Item("CTE"))
            If ParametriUtente.ContainsKey("CSC") = True Then NT.ColoreSfondoColonna = NT.COLORE(ParametriUtente.Item("CSC"))
            If ParametriUtente.ContainsKey("CTC") = True Then NT.ColoreTestoColonna = NT.COLORE(ParametriUtente.Item("CTC"))
            If ParametriUtente.ContainsKey("CFI") = True Then NT.ColoreFiltro = NT.COLORE(ParametriUtente.Item("CFI"))
            If ParametriUtente.ContainsKey("CSI") = True Then NT.ColoreColonnaIND = NT.COLORE(ParametriUtente.Item("CSI"))
            If ParametriUtente.ContainsKey("CTI") = True Then NT.ColoreTestoColonnaIND = NT.COLORE(ParametriUtente.Item("CTI"))
            If ParametriUtente.ContainsKey("CSFR") = True Then NT.ColoreFocusSfondoRiga = NT.COLORE(ParametriUtente.Item("CSFR"))
            If ParametriUtente.ContainsKey("CTFR") = True Then NT.ColoreFocusTestoRiga = NT.COLORE(ParametriUtente.Item("CTFR"))
            If ParametriUtente.ContainsKey("CSSR") = True Then NT.ColoreSelezioneSfondoRiga = NT.COLORE(ParametriUtente.Item("CSSR"))
            If ParametriUtente.ContainsKey("CTSR") = True Then NT.ColoreSelezioneTestoRiga = NT.COLORE(ParametriUtente.Item("CTSR"))
            If ParametriUtente.ContainsKey("CDI") = True Then NT.ColoreDisattivatoCampo = NT.COLORE(ParametriUtente.Item("CDI"))
            If ParametriUtente.ContainsKey("CSFF") = True Then NT.ColoreFocusCampo = NT.COLORE(ParametriUtente.Item("CSFF"))
            If ParametriUtente.ContainsKey("CTFF") = True Then NT.ColoreTestoFocusCampo = NT.COLORE(ParametriUtente.Item("CTFF"))
            If ParametriUtente.ContainsKey("CSM") = True Then NT.ColoreSfondoMenu = NT.COLORE(ParametriUtente.Item("CSM"))
            If ParametriUtente.ContainsKey("CVG") = True Then NT.ColoreVoceGruppo = NT.COLORE(ParametriUtente.Item("CVG"))
            If ParametriUtente.ContainsKey("CVH") = True Then NT.ColoreVoceHover = NT.COLORE(ParametriUtente.Item("CVH"))
            If ParametriUtente.ContainsKey("CVS") = True Then NT.ColoreVoceSelezionata = NT.COLORE(ParametriUtente.Item("CVS"))
        Catch ex As Exception
            errore.CodiceErrore = "E364"
            errore.MessaggioErrore = ex.Message
            Return False
        End Try
        Return True
    End Function
    ''' <summary>
    ''' Rebuilds the four user dictionaries from non-deleted so_localusers rows first, then adds
    ''' so_users rows whose id is still missing. The Easy dictionaries only receive keys just added
    ''' to their full counterparts, so their Add calls cannot meet a duplicate.
    ''' </summary>
    Public Function CaricaListaUtenti(errore As CPocketSell.CErrore) As Boolean
        errore.Reset()
        ListaUtenti.Clear()
        ListaUtentiEasy.Clear()
        ListaAliasUtenti.Clear()
        ListaAliasUtentiEasy.Clear()
        Try
            Dim [ALIAS] As String = ""
            Dim ElUt As DataTable = Tabella("SELECT [username],[id],[param] FROM so_localusers WHERE eli=0")
            For Each R As DataRow In ElUt.Rows
                If R.Item("username") <> "" Then
                    Dim JO As Newtonsoft.Json.Linq.JObject = Nothing
                    Dim EasyUt As Integer = 0
                    Try
                        JO = Newtonsoft.Json.JsonConvert.DeserializeObject(Of Newtonsoft.Json.Linq.JObject)(R.Item("param"))
                    Catch ex As Exception

                    End Try
                    [ALIAS] = ""
                    If Not IsNothing(JO) Then
                        If JO.ContainsKey("easy") Then
                            ' A value that cannot convert to Integer throws here and ends the
                            ' whole load with E310A.
                            EasyUt = JO.Item("easy")
                        End If
                        If JO.ContainsKey("display_name") Then
                            [ALIAS] = JO.Item("display_name")
                            If Not ListaAliasUtenti.ContainsKey([ALIAS]) And [ALIAS] <> "" Then
                                ListaAliasUtenti.Add([ALIAS], R.Item("id"))
                                If EasyUt = 1 Then ListaAliasUtentiEasy.Add([ALIAS], R.Item("id"))
                            End If
                        End If
                        If JO.ContainsKey("initials") Then
                            ' Initials become the alias only when display_name was missing or "".
                            ' Example: display_name "", initials "AB" and username "u7" with id 7
                            ' give ListaUtenti 7 to "AB", and ListaAliasUtenti "AB" and "u7" both
                            ' to 7.
                            If [ALIAS] = "" Then [ALIAS] = JO.Item("initials")
                            If Not ListaAliasUtenti.ContainsKey(JO.Item("initials")) And JO.Item("initials") <> "" Then
                                ListaAliasUtenti.Add(JO.Item("initials"), R.Item("id"))
                                If EasyUt = 1 Then ListaAliasUtentiEasy.Add(JO.Item("initials"), R.Item("id"))
                            End If
                        End If
                    End If
                    If [ALIAS] = "" Then [ALIAS] = R.Item("username")
                    If Not ListaAliasUtenti.ContainsKey(R.Item("username")) And R.Item("username") <> "" Then
                        ListaAliasUtenti.Add(R.Item("username"), R.Item("id"))
                        If EasyUt = 1 Then ListaAliasUtentiEasy.Add(R.Item("username"), R.Item("id"))
                    End If
                    If Not ListaUtenti.ContainsKey(R.Item("id")) Then
                        ListaUtenti.Add(R.Item("id"), [ALIAS])
                        If EasyUt = 1 Then ListaUtentiEasy.Add(R.Item("id"), [ALIAS])
                    Else
                        ' A repeated id replaces its existing name only when that name is "admin";
                        ' otherwise the first row's alias stays.
                        If ListaUtenti.Item(R.Item("id")) = "admin" Then
                            ListaUtenti.Item(R.Item("id")) = [ALIAS]
                            If EasyUt = 1 Then ListaUtentiEasy.Item(R.Item("id")) = [ALIAS]
                        End If
                    End If
                End If
            Next
            ElUt = Tabella("SELECT [username],[id],[param] FROM so_users")
            For Each R As DataRow In ElUt.Rows
                ' Rows of so_users are not filtered on eli, and any id already taken from
                ' so_localusers is skipped entirely, aliases included.
                If R.Item("username") <> "" And Not ListaUtenti.ContainsKey(R.Item("id")) Then
                    Dim JO As Newtonsoft.Json.Linq.JObject = Nothing
                    Dim EasyUt As Integer = 0
                    Try
                        JO = Newtonsoft.Json.JsonConvert.DeserializeObject(Of Newtonsoft.Json.Linq.JObject)(R.Item("param"))
                    Catch ex As Exception

                    End Try
                    [ALIAS] = ""
                    If Not IsNothing(JO) Then
                        If JO.ContainsKey("easy") Then
                            EasyUt = JO.Item("easy")
                        End If
                        If JO.ContainsKey("display_name") Then
                            [ALIAS] = JO.Item("display_name")
                            If Not ListaAliasUtenti.ContainsKey([ALIAS]) And [ALIAS] <> "" Then
                                ListaAliasUtenti.Add([ALIAS], R.Item("id"))
                                If EasyUt = 1 Then ListaAliasUtentiEasy.Add([ALIAS], R.Item("id"))
                            End If
                        End If
                        If JO.ContainsKey("initials") Then
                            If [ALIAS] = "" Then [ALIAS] = JO.Item("initials")
                            If Not ListaAliasUtenti.ContainsKey(JO.Item("initials")) And JO.Item("initials") <> "" Then
                                ListaAliasUtenti.Add(JO.Item("initials"), R.Item("id"))
                                If EasyUt = 1 Then ListaAliasUtentiEasy.Add(JO.Item("initials"), R.Item("id"))
                            End If
                        End If
                    End If
                    If [ALIAS] = "" Then [ALIAS] = R.Item("username")
                    If Not ListaAliasUtenti.ContainsKey(R.Item("username")) And R.Item("username") <> "" Then
                        ListaAliasUtenti.Add(R.Item("username"), R.Item("id"))
                        If EasyUt = 1 Then ListaAliasUtentiEasy.Add(R.Item("username"), R.Item("id"))
                    End If
                    If Not ListaUtenti.ContainsKey(R.Item("id")) Then
                        ListaUtenti.Add(R.Item("id"), [ALIAS])
                        If EasyUt = 1 Then ListaUtentiEasy.Add(R.Item("id"), [ALIAS])
                    End If
                End If
            Next
        Catch ex As Exception
            errore.CodiceErrore = "E310A"
            errore.MessaggioErrore = ex.Message
            Return False
        End Try
        Return True
    End Function
    ''' <summary>
    ''' ListaTabelle is replaced by a new list, so any reference to the old list taken earlier keeps
    ''' its old contents.
    ''' </summary>
    Public Function CaricaListe(errore As CPocketSell.CErrore) As Boolean
        errore.Reset()
        Try
            ListaTabelle.Clear()
            Dim ElencoT As Dictionary(Of String, Double) = ElencoTabelle()
            ListaTabelle = New List(Of String)(ElencoT.Keys)
        Catch ex As Exception
            errore.CodiceErrore = "E310"
            errore.MessaggioErrore = ex.Message
            Return False
        End Try
        Return True
    End Function
    ''' <summary>
    ''' Loads section plugins from "section_*.dll" in the program folder and from every dll in its
    ''' section subfolder, which is created if missing. NT.PercorsoProgramma is concatenated
    ''' directly, so it must end with a path separator.
    ''' </summary>
    Public Function CaricaSezioniEsterne(ByRef errore As CPocketSell.CErrore) As Boolean
        errore.Reset()
        Try
            ListaSezioniEsterne.Clear()
            If IO.Directory.Exists(NT.PercorsoProgramma & "section") = False Then
                IO.Directory.CreateDirectory(NT.PercorsoProgramma & "section")
            End If
            Dim Ar As String() = IO.Directory.GetFiles(NT.PercorsoProgramma, "section_*.dll")
            Dim Are2 As String() = IO.Directory.GetFiles(NT.PercorsoProgramma & "section", "*.dll")
            Dim elencoListe As New List(Of String)
            elencoListe.AddRange(Ar)
            elencoListe.AddRange(Are2)
            For Each P As String In elencoListe
                Try
                    NT.SmontaPercorso(P)
                    ' The assembly is loaded from the file's bytes, not from its path.
                    Dim assembly As Reflection.Assembly = Reflection.Assembly.Load(IO.File.ReadAllBytes(P))
                    For Each t As Type In assembly.DefinedTypes
                        If t.Name = "CSectionZenrerex" Then
                            Dim O As ISectionE = Activator.CreateInstance(assembly.GetType(t.FullName))
                            ' The seed comparison is case-sensitive. A type with the expected name
                            ' but another seed does not end the scan, so other types in the same
                            ' assembly are still checked.
                            If (O.SEED = Seme Or O.SEED = "*") Then
                                O.N4 = N4
                                ' When two assemblies expose the same GGUID, the first one
                                ' enumerated is kept and the later one is dropped silently.
                                If Not ListaSezioniEsterne.ContainsKey(O.GGUID) Then ListaSezioniEsterne.Add(O.GGUID, O)
                                Exit For
                            End If
                        End If
                    Next
                Catch ex As Exception

                End Try
            Next
            ' Runs even when no assembly was found, so the built-in sections are added on every
            ' load.
            AggiungiSezioniSpecifiche(Me)
        Catch ex As Exception
            errore.CodiceErrore = "E311B"
            errore.MessaggioErrore = ex.Message
            Return False
        End Try
        Return True
    End Function
    ''' <summary>
    ''' Same scan as CaricaSezioniEsterne, but both folders require the tool_ prefix. The seed
    ''' comparison uses _Seme in upper case, so "abc" and "ABC" match.
    ''' </summary>
    Public Function CaricaToolEsterni(ByRef errore As CPocketSell.CErrore) As Boolean
        errore.Reset()
        Try
            ListaToolEsterni.Clear()
            If IO.Directory.Exists(NT.PercorsoProgramma & "tool") = False Then
                IO.Directory.CreateDirectory(NT.PercorsoProgramma & "tool")
            End If
            Dim Ar As String() = IO.Directory.GetFiles(NT.PercorsoProgramma, "tool_*.dll")
            Dim Are2 As String() = IO.Directory.GetFiles(NT.PercorsoProgramma & "tool", "tool_*.dll")
            Dim elencoListe As New List(Of String)
            elencoListe.AddRange(Ar)
            elencoListe.AddRange(Are2)
            For Each P As String In elencoListe
                Try
                    NT.SmontaPercorso(P)
                    Dim assembly As Reflection.Assembly = Reflection.Assembly.Load(IO.File.ReadAllBytes(P))
                    For Each t As Type In assembly.DefinedTypes
                        If t.Name = "CToolZenrerex" Then
                            Dim O As IToolE = Activator.CreateInstance(assembly.GetType(t.FullName))
                            If (UCase(O.Seed) = UCase(_Seme) Or UCase(O.Seed) = "*") Then
                                O.N4 = N4
                                If Not ListaToolEsterni.ContainsKey(O.GGUID) Then ListaToolEsterni.Add(O.GGUID, O)
                                Exit For
                            End If
                        End If
                    Next
                Catch ex As Exception

                End Try
            Next
        Catch ex As Exception
            errore.CodiceErrore = "E311"
            errore.MessaggioErrore = ex.Message
            Return False
        End Try
        Return True
    End Function
    ''' <summary>
    ''' Loads panel plugins the same way and runs a panel's Setup only when its GGUID is new, or
    ''' when its Version is higher than the one recorded in PannelliEsterni. Example: recorded 2 and
    ''' Version 3 run Setup and record 3, while recorded 3 and Version 3 skip it.
    ''' </summary>
    Public Function CaricaPannelliEsterni(ByRef errore As CPocketSell.CErrore) As Boolean
        errore.Reset()
        Try
            Dim elencoPanelli As New List(Of String)
            ListaPannelliEsterni.Clear()
            If IO.Directory.Exists(NT.PercorsoProgramma & "panel") = False Then
                IO.Directory.CreateDirectory(NT.PercorsoProgramma & "panel")
            End If
            Dim Ar As String() = IO.Directory.GetFiles(NT.PercorsoProgramma, "panel_*.dll")
            Dim Are2 As String() = IO.Directory.GetFiles(NT.PercorsoProgramma & "panel", "*.dll")

            Dim elencoListe As New List(Of String)
            elencoListe.AddRange(Ar)
            elencoListe.AddRange(Are2)
            For Each PP As String In elencoListe
                Try
                    NT.SmontaPercorso(PP)
                    Dim assembly As Reflection.Assembly = Reflection.Assembly.Load(IO.File.ReadAllBytes(PP))
                    Dim O11 As IPanelE
                    Dim VersioneAgg As Boolean = False
                    For Each t As Type In assembly.DefinedTypes
                        If t.Name = "CPanelZenrerex" Then
                            O11 = Activator.CreateInstance(assembly.GetType(t.FullName))
                            If (O11.SEED = Seme Or O11.SEED = "*") Then
                                O11.N4 = N4
                                ' Deduplicates by GGUID within this load only; the first assembly
                                ' found for a GGUID is the one registered.
                                If Not elencoPanelli.Contains(O11.GGUID) Then
                                    ' Example: TableName "orders,Items" becomes {"ORDERS",
                                    ' "ITEMS"}.
                                    Dim TN As String() = Split(UCase(O11.TableName), ",")
                                    ListaPannelliEsterni.Add({TN, PP})
                                    elencoPanelli.Add(O11.GGUID)
                                    VersioneAgg = False
                                    If PannelliEsterni.ContainsKey(O11.GGUID) = False Then
                                        VersioneAgg = True
                                    Else
                                        If CInt(PannelliEsterni.Item(O11.GGUID)) < O11.Version Then
                                            VersioneAgg = True
                                            ' The old entry is removed before Setup, so a Setup
                                            ' that fails or throws leaves no entry and is tried
                                            ' again on the next load.
                                            PannelliEsterni.Remove(O11.GGUID)
                                        End If
                                    End If
                                    If VersioneAgg Then
                                        ' A Setup that returns False stops the whole load at once
                                        ' with False, so panels in later files are not registered.
                                        If O11.Setup(New CZenrerex.CError) = False Then
                                            Return False
                                        End If
                                        ' Recorded only after a successful Setup; SalvaSettaggi
                                        ' persists the dictionary as PANADD.
                                        PannelliEsterni.Add(O11.GGUID, O11.Version)
                                    End If
                                End If
                            End If
                            O11 = Nothing
                        End If
                    Next
                Catch ex As Exception

                End Try
            Next
        Catch ex As Exception
            errore.CodiceErrore = "E384"
            errore.MessaggioErrore = ex.Message
            Return False
        End Try
        Return True
    End Function
    ''' <summary>
    ''' Loads report plugins with the same folder scan, case-insensitive seed check and GGUID
    ''' deduplication. Here the first type with the expected name ends the scan of its assembly
    ''' whether or not its seed matches, and per-file failures are written with ScriviErrorLog.
    ''' </summary>
    Public Function CaricaReportEsterni(ByRef errore As CPocketSell.CErrore) As Boolean
        errore.Reset()
        Try
            ListaReportEsterni.Clear()
            If IO.Directory.Exists(NT.PercorsoProgramma & "report") = False Then
                IO.Directory.CreateDirectory(NT.PercorsoProgramma & "report")
            End If
            Dim elencoListe As New List(Of String)
            Dim Ar As String() = IO.Directory.GetFiles(NT.PercorsoProgramma, "report_*.dll")
            Dim Are2 As String() = IO.Directory.GetFiles(NT.PercorsoProgramma & "report", "*.dll")
            elencoListe.AddRange(Ar)
            elencoListe.AddRange(Are2)
            For Each P As String In elencoListe
                Try
                    NT.SmontaPercorso(P)
                    Dim assembly As Reflection.Assembly = Reflection.Assembly.Load(IO.File.ReadAllBytes(P))
                    For Each t As Type In assembly.DefinedTypes
                        If t.Name = "CReportZenrerex" Then
                            Dim O As IReportE = Activator.CreateInstance(assembly.GetType(t.FullName))
                            If (UCase(O.Seed) = UCase(_Seme) Or UCase(O.Seed) = "*") Then
                                O.N4 = N4
                                If Not ListaReportEsterni.ContainsKey(O.GGUID) Then ListaReportEsterni.Add(O.GGUID, O)
                            End If
                            Exit For
                        End If
                    Next
                Catch ex As Exception
                    ScriviErrorLog(ex.Message)
                End Try
            Next
            ' Cleared first so that removing the mail assembly from disk takes effect on the next
            ' load.
            NT.MailEsterna = Nothing
            If IO.File.Exists(NT.PercorsoProgramma & "mailnios4.dll") = True Then
                NT.SmontaPercorso(NT.PercorsoProgramma & "mailnios4.dll")
                Dim t As Type
                ' Unlike the plugins above, this one is loaded by path, and a failure here is not
                ' caught per file, so it returns E312.
                Dim assembly As Reflection.Assembly = Reflection.Assembly.LoadFrom(NT.PercorsoProgramma & "mailnios4.dll")
                For Each t In assembly.DefinedTypes
                    If t.Name = "CMailZenrerex" Then
                        Dim ty As Type = assembly.GetType(t.FullName)
                        NT.MailEsterna = Activator.CreateInstance(ty)
                        Exit For
                    End If
                Next
            End If
        Catch ex As Exception
            errore.CodiceErrore = "E312"
            errore.MessaggioErrore = ex.Message
            Return False
        End Try
        Return True
    End Function
    ''' <summary>
    ''' Writes the system settings to the newest so_settings row, creating the row when the table is
    ''' empty. Key-ring entries already stored in that row are merged into PortaChiavi first, so
    ''' keys saved there are not lost.
    ''' </summary>
    Public Function SalvaSettaggiSO(ByRef errore As CPocketSell.CErrore) As Boolean
        errore.Reset()
        Try
            ' Opens the shared connection if it is closed, because Tabella and EseguiSQL both need
            ' it open.
            If CN.State = ConnectionState.Closed Then CN.Open()
            Dim GGUID As String = ""
            Dim StringaSQL As String = ""
            Dim TabSettings As DataTable = Tabella("SELECT gguid,[param] FROM so_settings ORDER BY TID DESC")
            If TabSettings.Rows.Count = 0 Then
                GGUID = "10000000-0000-0000-0000-000000000001"
                ' The new row starts with an empty param. It is filled by the UPDATE at the end,
                ' which targets this same gguid.
                StringaSQL = "INSERT INTO so_settings (gguid,tid,ut,[param],eli,arc,uta,exp,gguidp,ind,tap,dsp,dsc,dsq1,dsq2,utc,tidc) VALUES ('" & GGUID & "'," & NT.NTID & ",'" & NT.CONVAP(NomeUtente) & "','',0,0,'0','','',0,'','','',0,0,'admin'," & NT.NTID & ")"
                If EseguiSQL(StringaSQL, errore, "209") = False Then
                    Return False
                End If
            Else
                GGUID = TabSettings.Rows(0).Item("gguid")
                Dim Settings As Newtonsoft.Json.Linq.JObject = Newtonsoft.Json.JsonConvert.DeserializeObject(Of Newtonsoft.Json.Linq.JObject)(TabSettings.Rows(0).Item("param"))
                Dim Nuovachiave As Boolean = False
                If Not IsNothing(Settings) Then
                    'Aggiungo ls chiavi nuove alla portachiavi
                    If Settings.ContainsKey("KEY") Then
                        Dim PortaChiaviSalva As Newtonsoft.Json.Linq.JArray = Newtonsoft.Json.JsonConvert.DeserializeObject(Of Newtonsoft.Json.Linq.JArray)(NT.DECRIPTA(Settings.Item("KEY").ToString))
                        If Not IsNothing(PortaChiaviSalva) Then
                            For Each JV As Newtonsoft.Json.Linq.JValue In PortaChiaviSalva
                                Nuovachiave = True
                                For Each JOP As Newtonsoft.Json.Linq.JObject In PortaChiavi
                                    ' Entries are matched as the exact text "PC|CH". Example:
                                    ' PortaChiavi holds PC "A" and CH "1", so a stored "A|1" is
                                    ' skipped and a stored "B|2" is added.
                                    If JOP.Item("PC").ToString & "|" & JOP.Item("CH").ToString = JV.ToString Then
                                        Nuovachiave = False
                                        Exit For
                                    End If
                                Next
                                If Nuovachiave Then
                                    Dim JO1 As New Newtonsoft.Json.Linq.JObject
                                    ' A stored entry without "|" makes ar(1) throw, and the whole
                                    ' save fails with E313.
                                    Dim ar() As String = Split(JV.ToString, "|")
                                    JO1.Add("PC", Trim(ar(0)))
                                    JO1.Add("CH", Trim(ar(1)))
                                    PortaChiavi.Add(JO1)
                                End If
                            Next
                        End If
                    End If
                End If
            End If
            TabSettings.Dispose()
            TabSettings = Nothing
            Dim di As New Dictionary(Of String, Object)
            di.Add("SEED", Seme)
            di.Add("SSEED", SuperSEME)
            di.Add("TEMPLATE", 0)
            di.Add("LIM", NT.CRIPTA(Newtonsoft.Json.JsonConvert.SerializeObject(LimitiDati)))
            di.Add("BOXW", Newtonsoft.Json.JsonConvert.SerializeObject(BoxBenvenuto))
            di.Add("VIDEO", Newtonsoft.Json.JsonConvert.SerializeObject(Video))
            di.Add("LHELP", LinkGuida)
            di.Add("LLOGO", LinkLogo)
            di.Add("TWE", TitoloBenvenuto)
            di.Add("TLOGO", TipoLogo)
            di.Add("DWE", DescrizioneBenvenuto)
            di.Add("TBWE", TestoPulsanteBenvenuto)
            di.Add("TBWE2", TestoPulsanteBenvenuto2)
            di.Add("LBWE", LinkPulsanteBenvenuto)
            di.Add("ABWE", AzionePulsanteBenvenuto)
            di.Add("ABWE2", AzionePulsanteBenvenuto2)
            di.Add("PBWE", ParametroPulsanteBenvenuto)
            di.Add("PBWE2", ParametroPulsanteBenvenuto2)
            ' Colors are saved as ARGB integers and turned back into Color by NT.COLORE in
            ' LeggiSettaggiSO.
            di.Add("CSWE", ColoreSfondoBenvenuto.ToArgb)
            di.Add("TCWE", ColoreTitoloBenvenuto.ToArgb)
            di.Add("DCWE", ColoreDescrizioneBenvenuto.ToArgb)
            di.Add("BCWE", ColorePulsanteBenvenuto.ToArgb)
            di.Add("BCWE2", ColorePulsanteBenvenuto2.ToArgb)
            di.Add("BFCWE", ColoreTestoPulsanteBenvenuto.ToArgb)
            di.Add("BFCWE2", ColoreTestoPulsanteBenvenuto2.ToArgb)
            di.Add("IMWE", IndiceImmagineBenvenuto)
            di.Add("VSYNC", VerSync)
            ' Booleans go through NT.CONVBO here and are read back with NT.CONVBO(CInt(...)).
            di.Add("WELCOME", NT.CONVBO(VediBenvenuto))
            di.Add("LWELCOME", NT.CONVBO(BloccaVediBenvenuto))
            di.Add("TCLOUD", TaglioCloud)
            di.Add("DCLOUD", NT.CONVBO(DemoCloud))
            di.Add("CSCAD", ScadenzaTid)
            di.Add("CSDB", ColoreSfondoFasciaDB.ToArgb)
            di.Add("CTDB", ColoreTestoFasciaDB.ToArgb)
            di.Add("COLCU", ColoriCustom)
            di.Add("PRUSER", NT.CONVBO(Prezzo_Per_Utenti))
            di.Add("QTUSER", Quota_Utenti)
            di.Add("DKLUA", NT.CONVBO(DarkModeLUA))
            di.Add("FONTLUA", NT.CARATTERE(FontLUA))
            di.Add("KEYAI", ChiaveAI)
            di.Add("USERAI", UtentiAI)
            di.Add("MODELAI", ModelloAI)
            di.Add("SERVICESAI", ServiziAI)
            di.Add("GUIDEAI", GuidaAI)
            di.Add("TABLETRADFIELD", TabellaTraduzioniDataBase)
            di.Add("KEYTRADFIELD", CampoChiaveTraduzioniDataBase)
            di.Add("SPECTRADFIELD", CampoSpecialeTraduzioniDataBase)
            ' The key ring is flattened to "PC|CH" strings before NT.CRIPTA, which is the shape
            ' LeggiSettaggiSO splits again.
            Dim JO As New Newtonsoft.Json.Linq.JArray
            For Each JO1 As Newtonsoft.Json.Linq.JObject In PortaChiavi
                JO.Add(JO1.Item("PC").ToString & "|" & JO1.Item("CH").ToString)
            Next
            'PORTA CHIAVI
            di.Add("KEY", NT.CRIPTA(Newtonsoft.Json.JsonConvert.SerializeObject(JO)))
            ' Apostrophes are doubled so the JSON can sit inside a single-quoted SQL literal.
            Dim SerializeSO As String = Replace(Newtonsoft.Json.JsonConvert.SerializeObject(di), "'", "''")
            ' The text is parsed back so it is formatted the same way as Settings.ToString, which
            ' produced ParametriSOOLD.
            Dim JOM As Newtonsoft.Json.Linq.JObject = Newtonsoft.Json.JsonConvert.DeserializeObject(Of Newtonsoft.Json.Linq.JObject)(SerializeSO)
            If ParametriSOOLD <> JOM.ToString Then
                StringaSQL = "UPDATE so_settings SET tid=" & NT.NTID & ",ut='" & NT.CONVAP(NomeUtente) & "',[param]='" & SerializeSO & "' WHERE gguid='" & GGUID & "'"
                If EseguiSQL(StringaSQL, errore, "193") = False Then Return False
            End If
        Catch ex As Exception
            errore.CodiceErrore = "E313"
            errore.MessaggioErrore = ex.Message
            Return False
        End Try
        Return True
    End Function
    ''' <summary>
    ''' Saves the local settings, the user's parameters and any pending grid layouts. When CN is
    ''' closed it returns True without writing anything.
    ''' </summary>
    Public Function SalvaSettaggi(ByRef errore As CPocketSell.CErrore) As Boolean
        errore.Reset()
        Try
            If CN.State = ConnectionState.Closed Then
                Return True
            End If
            ' lo_settings keeps one row: it is emptied here and a single new row is inserted
            ' below. BloccaSinc True means neither statement sets DB.DASINCRONIZZARE or reaches
            ' DB.SalvainSyncBOX.
            If EseguiSQL("DELETE FROM lo_settings", errore, "SVSET1", True) = False Then Return False
            ' When NT forces file handling, SalvaFileInDB follows NT.SalvaFileInDB, and while it
            ' is True the save folder is recomputed and created.
            If NT.BloccaSalvataggioFile = True Then
                If SalvaFileInDB <> NT.SalvaFileInDB Then SalvaFileInDB = NT.SalvaFileInDB
                If SalvaFileInDB = True Then
                    Dim PathSave As String = ""
                    ' A standard path that no longer exists is replaced by "*", which selects the
                    ' database-folder branch below.
                    If NT.PercorsoFileStandard <> "*" AndAlso IO.Directory.Exists(NT.PercorsoFileStandard) = False Then
                        NT.PercorsoFileStandard = "*"
                    End If
                    If NT.PercorsoFileStandard <> "*" Then
                        If IO.Directory.Exists(NT.PercorsoFileStandard & "\" & NomeSistema) = False Then
                            IO.Directory.CreateDirectory(NT.PercorsoFileStandard & "\" & NomeSistema)
                        End If
                        ' Example: PercorsoFileStandard "D:\files" with NomeSistema "shop" gives
                        ' "D:\files\shop". In the other branch NT.PercorsoDataBase is concatenated
                        ' without a separator, so it must end with one.
                        PathSave = NT.PercorsoFileStandard & "\" & NT.Sistema.NomeSistema
                    Else
                        If IO.Directory.Exists(NT.PercorsoDataBase & NomeSistema) = False Then
                            IO.Directory.CreateDirectory(NT.PercorsoDataBase & NomeSistema)
                        End If
                        PathSave = NT.PercorsoDataBase & NomeSistema
                    End If
                    If PathSave <> PercorsoSalvataggioFile Then
                        PercorsoSalvataggioFile = PathSave
                    End If
                End If
            End If
            Dim di As New Dictionary(Of String, Object)
            di.Add("TID", TID)
            di.Add("TIDPC", TIDRecord)
            di.Add("TIDS", TIDServer)
            di.Add("ECLOUD", RielaboraDatiCloud)
            di.Add("ECLOUD2", RielaboraDatiCloud2)
            di.Add("SYNCSAVE", SincronizzaSuSalva)
            di.Add("SYNCOPEN", SincronizzaSuApertura)
            di.Add("SYNCMIN", SincronizzazioneAutomatica)
            di.Add("SYNCCOMP", OreCompensazioneSincronizzazione)
            di.Add("SAVEFILE", SalvaFileInDB)
            di.Add("DOWNLOADFILE", ScaricaFileSubito)
            di.Add("PATHSAVEFILE", PercorsoSalvataggioFile)
            di.Add("PANADD", PannelliEsterni)
            di.Add("FIRSTTIME", PrimeVolte)
            di.Add("KEYAI", ChiaveAI)
            di.Add("CREATETHUMB", CreaThumb)
            di.Add("DIMENSIONTHUMB", DimensioneThumb)
            di.Add("LOCKDOWNLOADFILE", BloccaSalvataggioFile)
            di.Add("TOKENSYNC", TokenSync)
            ' Apostrophes are doubled before NT.CRIPTA is applied, and LeggiSettaggi reverses this
            ' through NT.DECRIPTA.
            Dim SERS As String = NT.CRIPTA(Replace(Newtonsoft.Json.JsonConvert.SerializeObject(di), "'", "''"))
            Dim s As String = "INSERT INTO lo_settings (gguid,tid,ut,[param]) VALUES ('" & System.Guid.NewGuid.ToString & "'," & NT.NTID & ",'" & NT.CONVAP(NomeUtente) & "','" & SERS & "')"
            If EseguiSQL(s, errore, "SVSET2", True) = False Then Return False
            If IsNothing(ParametriUtente) = False Then
                ' The user row is written only when ParametriUtente's text changed, and the
                ' snapshot is refreshed only after that write succeeds.
                If ParametriUtenteOLD <> ParametriUtente.ToString Then
                    SERS = NT.CONVAP(Newtonsoft.Json.JsonConvert.SerializeObject(ParametriUtente))
                    s = "UPDATE so_localusers SET tid=" & NT.NTID & ","
                    s &= "ut='" & NT.CONVAP(NomeUtente) & "',"
                    s &= "[param]='" & SERS & "' WHERE gguid='" & GGUIDUtente & "'"
                    If EseguiSQL(s, errore, "195") = False Then Return False
                    ParametriUtenteOLD = ParametriUtente.ToString
                End If
            End If
            For Each R As String In FormeGriglieDaSalvare
                Dim Rar() As String = Split(R, "|")
                ' A key without "|" makes Rar(1) throw and the whole save returns E147. Keys no
                ' longer present in FormeGriglie are skipped.
                If Rar(1) = "" And FormeGriglie.ContainsKey(R) Then
                    Dim nuovoGGUID As String = System.Guid.NewGuid.ToString
                    s = "INSERT INTO so_gridusers("
                    s &= "gguid,"
                    s &= "tid,"
                    s &= "eli,"
                    s &= "arc,"
                    s &= "ut,"
                    s &= "uta,"
                    s &= "exp,"
                    s &= "gguidp,"
                    s &= "ind,"
                    s &= "tap,"
                    s &= "dsp,"
                    s &= "dsc,"
                    s &= "dsq1,"
                    s &= "dsq2,"
                    s &= "utc,"
                    s &= "tidc,"
                    s &= "id,"
                    s &= "tablename,"
                    s &= "[param],"
                    ' Removes the trailing comma left by the column loop before closing the list;
                    ' the VALUES list is closed the same way below.
                    s = Mid(s, 1, Len(s) - 1) & ")"
                    s &= " VALUES('" & nuovoGGUID & "',"
                    s &= NT.NTID & ","
                    s &= "0,"
                    s &= "0,"
                    s &= "'" & NT.CONVAP(NomeUtente) & "',"
                    s &= "'',"
                    s &= "'',"
                    s &= "'',"
                    s &= "0,"
                    s &= "'',"
                    s &= "'',"
                    s &= "'',"
                    s &= "0,"
                    s &= "0,"
                    s &= "'" & NT.CONVAP(NomeUtente) & "',"
                    s &= NT.NTID & ","
                    ' The layout belongs to the current user through IDUtente, which is the id
                    ' LeggiSettaggi filters on.
                    s &= IDUtente & ","
                    s &= "'" & NT.CONVAP(Rar(0)) & "',"
                    s &= "'" & NT.CONVAP(Newtonsoft.Json.JsonConvert.SerializeObject(FormeGriglie(R))) & "',"
                    s = Mid(s, 1, Len(s) - 1) & ")"
                    If EseguiSQL(s, errore, "194") = False Then Return False
                    Dim FG As Newtonsoft.Json.Linq.JArray = FormeGriglie(R)
                    FormeGriglie.Remove(R)
                    ' Re-keyed with the new gguid, so the next save updates this row instead of
                    ' inserting another.
                    FormeGriglie.Add(Rar(0) & "|" & nuovoGGUID, FG)
                ElseIf FormeGriglie.ContainsKey(R) Then
                    s = "UPDATE so_gridusers SET tid=" & NT.NTID & ",ut='" & NT.CONVAP(NomeUtente) & "',[param]='" & NT.CONVAP(Newtonsoft.Json.JsonConvert.SerializeObject(FormeGriglie(R))) & "' WHERE gguid='" & Rar(1) & "'"
                    If EseguiSQL(s, errore, "197") = False Then Return False
                End If
            Next
            ' Reached only when every entry was saved. After an early failure the list stays, and
            ' the already inserted "table|" keys are then skipped, because FormeGriglie no longer
            ' has them.
            FormeGriglieDaSalvare.Clear()
        Catch ex As Exception
            errore.CodiceErrore = "E147"
            errore.MessaggioErrore = ex.Message
            Return False
        End Try
        Return True
    End Function
    ''' <summary>
    ''' Loads system settings from the newest so_settings row, creating the table with its param
    ''' field when it is missing. Only keys present in the JSON overwrite fields, except Seme and
    ''' LimitiDati, which are emptied before reading.
    ''' </summary>
    Public Function LeggiSettaggiSO(ByRef errore As CPocketSell.CErrore) As Boolean
        errore.Reset()
        Try
            ColoriCustom = New Integer(0) {}
            If CN.State = ConnectionState.Closed Then
                CN.Open()
            End If
            'Verifico l'esistenza della tabella so_settings
            If DB.EsisteTabella("so_settings", Me) = False Then
                If DB.CreaTabella("so_settings", Me, errore, True) = False Then Return False
                If DB.SalvaCampo(New CDati.CCampo("param", "so_settings", CDati.TipoCampo.Testo), Me, errore, True, True, True) = False Then Return False
            End If
            Dim TabInfo As DataTable = Tabella("SELECT * FROM so_settings ORDER BY TID DESC")
            If TabInfo.Rows.Count > 0 Then
                ' A param that is not valid JSON throws and returns E314. A null result skips all
                ' loading, and Seme keeps its earlier value.
                Dim Settings As Newtonsoft.Json.Linq.JObject = Newtonsoft.Json.JsonConvert.DeserializeObject(Of Newtonsoft.Json.Linq.JObject)(TabInfo.Rows(0).Item("param"))
                If Not IsNothing(Settings) Then
                    _Seme = ""
                    If IsNothing(LimitiDati) = False Then LimitiDati.RemoveAll()
                    ParametriSOOLD = Settings.ToString
                    If Settings.ContainsKey("SEED") = True Then _Seme = Settings.Item("SEED").ToString
                    If Settings.ContainsKey("DKLUA") = True Then DarkModeLUA = NT.CONVBO(CInt(Settings.Item("DKLUA")))
                    If Settings.ContainsKey("FONTLUA") = True Then FontLUA = NT.CARATTERE(Settings.Item("FONTLUA"))
                    ' An empty LIM string is skipped, leaving LimitiDati emptied, not Nothing.
                    If Settings.ContainsKey("LIM") = True AndAlso Settings.Item("LIM").ToString <> "" Then
                        LimitiDati = Newtonsoft.Json.JsonConvert.DeserializeObject(Of Newtonsoft.Json.Linq.JObject)(NT.DECRIPTA(Settings.Item("LIM").ToString))
                        If IsNothing(LimitiDati) Then LimitiDati = New Newtonsoft.Json.Linq.JObject
                    End If
                    If Settings.ContainsKey("BOXW") = True Then
                        BoxBenvenuto.RemoveAll()
                        BoxBenvenuto = Newtonsoft.Json.JsonConvert.DeserializeObject(Of Newtonsoft.Json.Linq.JArray)(Settings.Item("BOXW").ToString)
                        If IsNothing(BoxBenvenuto) Then BoxBenvenuto = New Newtonsoft.Json.Linq.JArray
                    End If
                    If Settings.ContainsKey("VIDEO") = True Then
                        Video.RemoveAll()
                        Video = Newtonsoft.Json.JsonConvert.DeserializeObject(Of Newtonsoft.Json.Linq.JArray)(Settings.Item("VIDEO").ToString)
                        If IsNothing(Video) Then Video = New Newtonsoft.Json.Linq.JArray
                    End If
                    If Settings.ContainsKey("LHELP") = True Then LinkGuida = Settings.Item("LHELP").ToString
                    If Settings.ContainsKey("LLOGO") = True Then LinkLogo = Settings.Item("LLOGO").ToString
                    If Settings.ContainsKey("TWE") = True Then TitoloBenvenuto = Settings.Item("TWE").ToString
                    If Settings.ContainsKey("TLOGO") = True Then TipoLogo = Settings.Item("TLOGO")
                    If Settings.ContainsKey("DWE") = True Then DescrizioneBenvenuto = Settings.Item("DWE").ToString
                    If Settings.ContainsKey("TBWE") = True Then TestoPulsanteBenvenuto = Settings.Item("TBWE").ToString
                    If Settings.ContainsKey("TBWE2") = True Then TestoPulsanteBenvenuto2 = Settings.Item("TBWE2").ToString
                    If Settings.ContainsKey("LBWE") = True Then LinkPulsanteBenvenuto = Settings.Item("LBWE").ToString
                    ' The action enum is saved as its number and converted back here from that
                    ' number's text.
                    If Settings.ContainsKey("ABWE") = True Then AzionePulsanteBenvenuto = Settings.Item("ABWE").ToString
                    If Settings.ContainsKey("ABWE2") = True Then AzionePulsanteBenvenuto2 = Settings.Item("ABWE2").ToString
                    If Settings.ContainsKey("PBWE") = True Then ParametroPulsanteBenvenuto = Settings.Item("PBWE").ToString
                    If Settings.ContainsKey("PBWE2") = True Then ParametroPulsanteBenvenuto2 = Settings.Item("PBWE2").ToString
                    If Settings.ContainsKey("CSWE") = True Then ColoreSfondoBenvenuto = NT.COLORE(Settings.Item("CSWE"))
                    If Settings.ContainsKey("TCWE") = True Then ColoreTitoloBenvenuto = NT.COLORE(Settings.Item("TCWE"))
                    If Settings.ContainsKey("DCWE") = True Then ColoreDescrizioneBenvenuto = NT.COLORE(Settings.Item("DCWE"))
                    If Settings.ContainsKey("BCWE") = True Then ColorePulsanteBenvenuto = NT.COLORE(Settings.Item("BCWE"))
                    If Settings.ContainsKey("BCWE2") = True Then ColorePulsanteBenvenuto2 = NT.COLORE(Settings.Item("BCWE2"))
                    If Settings.ContainsKey("BFCWE") = True Then ColoreTestoPulsanteBenvenuto = NT.COLORE(Settings.Item("BFCWE"))
                    If Settings.ContainsKey("BFCWE2") = True Then ColoreTestoPulsanteBenvenuto2 = NT.COLORE(Settings.Item("BFCWE2"))
                    If Settings.ContainsKey("IMWE") = True Then IndiceImmagineBenvenuto = Settings.Item("IMWE").ToObject(Of Integer)
                    If Settings.ContainsKey("WELCOME") = True Then VediBenvenuto = NT.CONVBO(CInt(Settings.Item("WELCOME")))
                    If Settings.ContainsKey("LWELCOME") = True Then BloccaVediBenvenuto = NT.CONVBO(CInt(Settings.Item("LWELCOME")))

                    If Settings.ContainsKey("TCLOUD") = True Then TaglioCloud = Settings.Item("TCLOUD").ToString
                    If Settings.ContainsKey("DCLOUD") = True Then DemoCloud = NT.CONVBO(CInt(Settings.Item("DCLOUD")))
                    If Settings.ContainsKey("VSYNC") = True Then VerSync = Settings.Item("VSYNC")
                    If Settings.ContainsKey("CSCAD") = True Then ScadenzaTid = Settings.Item("CSCAD").ToObject(Of Double)
                    If Settings.ContainsKey("CSDB") = True Then ColoreSfondoFasciaDB = NT.COLORE(Settings.Item("CSDB"))
                    If Settings.ContainsKey("CTDB") = True Then ColoreTestoFasciaDB = NT.COLORE(Settings.Item("CTDB"))
                    If Settings.ContainsKey("PRUSER") = True Then Prezzo_Per_Utenti = NT.CONVBO(CInt(Settings.Item("PRUSER")))
                    If Settings.ContainsKey("QTUSER") = True Then Quota_Utenti = Settings.Item("QTUSER")

                    If Settings.ContainsKey("KEYAI") = True Then ChiaveAI = Settings.Item("KEYAI")
                    If Settings.ContainsKey("USERAI") = True Then UtentiAI = Settings.Item("USERAI")
                    If Settings.ContainsKey("MODELAI") = True Then ModelloAI = Settings.Item("MODELAI")
                    If Settings.ContainsKey("SERVICESAI") = True Then ServiziAI = Settings.Item("SERVICESAI")
                    If Settings.ContainsKey("GUIDEAI") = True Then GuidaAI = Settings.Item("GUIDEAI")
                    If Settings.ContainsKey("TABLETRADFIELD") = True Then TabellaTraduzioniDataBase = Settings.Item("TABLETRADFIELD")
                    If Settings.ContainsKey("KEYTRADFIELD") = True Then CampoChiaveTraduzioniDataBase = Settings.Item("KEYTRADFIELD")
                    If Settings.ContainsKey("SPECTRADFIELD") = True Then CampoSpecialeTraduzioniDataBase = Settings.Item("SPECTRADFIELD")

                    If Settings.ContainsKey("COLCU") = True Then
                        ' A COLCU value that deserializes to Nothing falls back to the one-element
                        ' default array.
                        ColoriCustom = Settings.Item("COLCU").ToObject(Of Integer())
                        If IsNothing(ColoriCustom) Then ColoriCustom = New Integer(0) {}
                    End If
                    If Cloud = False Then
                        TaglioCloud = ""
                    End If
                    ' Emptied before the KEY check, so a row without KEY leaves the key ring
                    ' empty.
                    PortaChiavi.Clear()
                    If Settings.ContainsKey("KEY") = True Then
                        PortaChiavi = New Newtonsoft.Json.Linq.JArray
                        Dim PortaChiaviSalva As Newtonsoft.Json.Linq.JArray = Newtonsoft.Json.JsonConvert.DeserializeObject(Of Newtonsoft.Json.Linq.JArray)(NT.DECRIPTA(Settings.Item("KEY").ToString))
                        If Not IsNothing(PortaChiaviSalva) Then
                            For Each JV As Newtonsoft.Json.Linq.JValue In PortaChiaviSalva
                                Dim JO As New Newtonsoft.Json.Linq.JObject
                                ' Example: the stored text " A | 1 " becomes PC "A" and CH "1".
                                ' Text without "|" throws and returns E314.
                                Dim ar() As String = Split(JV, "|")
                                JO.Add("PC", Trim(ar(0)))
                                JO.Add("CH", Trim(ar(1)))
                                PortaChiavi.Add(JO)
                            Next
                        End If
                    End If
                    ' Runs only when the settings row parsed, after PortaChiavi has been rebuilt.
                    NT.ControllaChiavi(Me)
                End If
            End If
            TabInfo.Dispose()
            TabInfo = Nothing
        Catch ex As Exception
            errore.CodiceErrore = "E314"
            errore.MessaggioErrore = ex.Message
            Return False
        End Try
        Return True
    End Function
    ''' <summary>
    ''' Loads the single lo_settings row. With no row it takes file-handling defaults from NT and
    ''' returns early, so grid layouts are neither cleared nor loaded in that case.
    ''' </summary>
    Public Function LeggiSettaggi(ByRef errore As CPocketSell.CErrore) As Boolean
        errore.Reset()
        Try
            Dim Tab As DataTable = Tabella("SELECT * FROM lo_settings")
            If Tab.Rows.Count = 0 Then
                TID = 0
                TIDServer = 0
                SalvaFileInDB = NT.SalvaFileInDB
                ScaricaFileSubito = NT.ScaricaFileSubito
                DimensioneThumb = NT.DimensioneThumb
                CreaThumb = NT.CreaThumb
                BloccaSalvataggioFile = NT.BloccaSalvataggioFile
                If SalvaFileInDB = False Then
                    If NT.PercorsoFileStandard <> "*" AndAlso IO.Directory.Exists(NT.PercorsoFileStandard) = False Then
                        NT.PercorsoFileStandard = "*"
                    End If
                    If NT.PercorsoFileStandard <> "*" Then
                        If IO.Directory.Exists(NT.PercorsoFileStandard & "\" & NomeSistema) = False Then
                            IO.Directory.CreateDirectory(NT.PercorsoFileStandard & "\" & NomeSistema)
                        End If
                        PercorsoSalvataggioFile = NT.PercorsoFileStandard & "\" & NomeSistema
                    Else
                        If IO.Directory.Exists(NT.PercorsoDataBase & NomeSistema) = False Then
                            IO.Directory.CreateDirectory(NT.PercorsoDataBase & NomeSistema)
                        End If
                        PercorsoSalvataggioFile = NT.PercorsoDataBase & NomeSistema
                    End If
                End If
                Return True
            End If
            ' The decoded JSON becomes Dictionary(Of String, Object). Primitives come back as
            ' Json.NET values and nested objects, such as PANADD and FIRSTTIME, as JObject.
            Dim di As Dictionary(Of String, Object) = Newtonsoft.Json.JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(NT.DECRIPTA(Tab.Rows(0).Item("param")))
            ' TID and TIDS are required: a row without either one throws KeyNotFoundException and
            ' returns E148.
            TID = di.Item("TID")
            TIDServer = di.Item("TIDS")
            If di.ContainsKey("TIDPC") = True Then TIDRecord = di.Item("TIDPC")
            If di.ContainsKey("ECLOUD") = True Then RielaboraDatiCloud = di.Item("ECLOUD")
            If di.ContainsKey("ECLOUD2") = True Then RielaboraDatiCloud2 = di.Item("ECLOUD2")
            If di.ContainsKey("SYNCSAVE") = True Then SincronizzaSuSalva = di.Item("SYNCSAVE")
            If di.ContainsKey("SYNCOPEN") = True Then SincronizzaSuApertura = di.Item("SYNCOPEN")
            If di.ContainsKey("SYNCMIN") = True Then SincronizzazioneAutomatica = di.Item("SYNCMIN")
            If di.ContainsKey("SYNCCOMP") = True Then OreCompensazioneSincronizzazione = di.Item("SYNCCOMP")
            If di.ContainsKey("PANADD") = True Then
                PannelliEsterni = di.Item("PANADD")
            End If
            If di.ContainsKey("FIRSTTIME") = True Then
                PrimeVolte = di.Item("FIRSTTIME")
            End If
            If di.ContainsKey("SAVEFILE") = True Then SalvaFileInDB = di.Item("SAVEFILE")
            If di.ContainsKey("PATHSAVEFILE") = True Then PercorsoSalvataggioFile = di.Item("PATHSAVEFILE")
            If di.ContainsKey("DOWNLOADFILE") = True Then ScaricaFileSubito = di.Item("DOWNLOADFILE")
            If di.ContainsKey("DIMENSIONTHUMB") = True Then DimensioneThumb = di.Item("DIMENSIONTHUMB")
            If di.ContainsKey("CREATETHUMB") = True Then CreaThumb = di.Item("CREATETHUMB")
            If di.ContainsKey("LOCKDOWNLOADFILE") = True Then BloccaSalvataggioFile = di.Item("LOCKDOWNLOADFILE")
            If di.ContainsKey("TOKENSYNC") = True Then TokenSync = di.Item("TOKENSYNC")
            'DATI SWITCH
            If NT.DatiSwitch.ContainsKey(NomeSistema) Then
                Dim JOSW As Newtonsoft.Json.Linq.JObject = NT.DatiSwitch.Item(NomeSistema)
                If JOSW.ContainsKey("PATHFILE") Then
                    SalvaFileInDB = False
                    PercorsoSalvataggioFile = JOSW.Item("PATHFILE").ToString
                End If
            End If
            'FORME DELLE GRIGLIE
            FormeGriglie.Clear()
            ' This local list shadows the ListaTabelle field and only tracks which tables already
            ' have a layout.
            Dim ListaTabelle As New List(Of String)
            Dim TabGriglie As DataTable = Tabella("SELECT gguid,tablename,[param] FROM so_gridusers WHERE id=" & IDUtente & " AND eli=0 ORDER by tid desc")
            For Each RigaGriglia As DataRow In TabGriglie.Rows
                ' Rows come newest first, so only the most recent layout per table is kept.
                ' Example: two "orders" rows with tid 200 and 100 load only the tid 200 row.
                If Not ListaTabelle.Contains(RigaGriglia.Item("tablename")) Then
                    Dim JAG As Newtonsoft.Json.Linq.JArray = Newtonsoft.Json.JsonConvert.DeserializeObject(Of Newtonsoft.Json.Linq.JArray)(RigaGriglia.Item("param"))
                    For Each JOC As Newtonsoft.Json.Linq.JObject In JAG
                        ' Columns saved without SO get SO 0, so code reading the layouts can rely
                        ' on the key.
                        If Not JOC.ContainsKey("SO") Then
                            JOC.Add("SO", 0)
                        End If
                    Next
                    ListaTabelle.Add(RigaGriglia.Item("tablename"))
                    FormeGriglie.Add(RigaGriglia.Item("tablename") & "|" & RigaGriglia.Item("gguid"), JAG)
                End If
            Next
        Catch EX As Exception
            errore.CodiceErrore = "E148"
            errore.MessaggioErrore = EX.Message
            Return False
        End Try
        Return True
    End Function
    ''' <summary>
    ''' One entry per matching field, so a table with two such fields appears twice. Names keep
    ''' their stored case.
    ''' </summary>
    Public Function ElencoTabelleConFileImmagini() As List(Of String)
        Dim ListaTabelle As New List(Of String)
        Dim ElencoCampi As DataTable = Tabella("SELECT tablename,fieldtype FROM so_fields WHERE (fieldtype = 2 or fieldtype =28 or fieldtype =30) and eli=0")
        For Each R As DataRow In ElencoCampi.Rows
            ListaTabelle.Add(R.Item("tablename"))
        Next
        Return ListaTabelle
    End Function
    ''' <summary>
    ''' Concatenates the single-type results in the order of TipiCampi, and each part is sorted by
    ''' fieldname.
    ''' </summary>
    Public Function ElenecoCampiSpecifici(ByVal NomeTabella As String, ByVal TipiCampi As List(Of CDati.TipoCampo)) As List(Of CDati.CCampo)
        Dim ListaCampi As New List(Of CDati.CCampo)
        'Carico la lista degli effettivi
        For Each T As CDati.TipoCampo In TipiCampi
            Dim LSC As List(Of CDati.CCampo) = ElenecoCampiSpecifici(NomeTabella, T)
            For Each CMM As CDati.CCampo In LSC
                ListaCampi.Add(CMM)
            Next
        Next
        Return ListaCampi
    End Function
    Public Function ElenecoCampiSpecifici(ByVal NomeTabella As String, ByVal TipoCampo As CDati.TipoCampo) As List(Of CDati.CCampo)
        Dim ListaCampi As New List(Of CDati.CCampo)
        'Carico la lista degli effettivi
        Dim ElencoCampi As DataTable = Tabella("SELECT fieldname,fieldlabel,fieldtype FROM so_fields WHERE fieldtype = " & TipoCampo & " and eli=0 and tablename='" & NT.CONVAP(NomeTabella) & "' order by fieldname")
        For Each R As DataRow In ElencoCampi.Rows
            ' Every field is built with width 100, and its type comes from the fieldtype number
            ' stored in so_fields.
            ListaCampi.Add(New CDati.CCampo(R.Item("fieldtype"), R.Item("fieldname"), R.Item("fieldlabel"), 100))
        Next
        Return ListaCampi
    End Function
    Public Function ElencoCampiImmagini(ByVal NomeTabella As String) As List(Of CDati.CCampo)
        Dim ListaCampi As New List(Of CDati.CCampo)
        'Carico la lista degli effettivi
        Dim ElencoCampi As DataTable = Tabella("SELECT fieldname,fieldlabel,fieldtype FROM so_fields WHERE fieldtype = 2 and eli=0 and tablename='" & NT.CONVAP(NomeTabella) & "' order by fieldname")
        For Each R As DataRow In ElencoCampi.Rows
            ListaCampi.Add(New CDati.CCampo(R.Item("fieldtype"), R.Item("fieldname"), R.Item("fieldlabel"), 100))
        Next
        Return ListaCampi
    End Function
    ''' <summary>
    ''' Each item is {fieldname, fieldtype} for the fields of the three file and image types in one
    ''' table.
    ''' </summary>
    Public Function ElencoCampiFileImmaginiTabella(ByVal NomeTabella As String) As List(Of Object())
        Dim ListaCampi As New List(Of Object())
        'Carico la lista degli effettivi
        Dim ElencoCampi As DataTable = Tabella("SELECT tablename,fieldname,fieldtype FROM so_fields WHERE (fieldtype = 2 or fieldtype =28 or fieldtype = 30) and eli=0 and tablename='" & NT.CONVAP(NomeTabella) & "'")
        For Each R As DataRow In ElencoCampi.Rows
            ListaCampi.Add({R.Item("fieldname"), R.Item("fieldtype")})
        Next
        Return ListaCampi
    End Function
    Public Function ElencoTabelleFileImmagini() As List(Of String)
        Dim ListaTabelle As New List(Of String)
        Dim Elenco As DataTable = Tabella("SELECT tablename FROM so_fields WHERE (fieldtype = 2 or fieldtype =28 or fieldtype =30) and eli=0")
        For Each R As DataRow In Elenco.Rows
            ' Lower-cased, so the result can be passed to ElencoCampiFileImmagini, whose filter
            ' compares lower-case names. Duplicates appear as in ElencoTabelleConFileImmagini.
            ListaTabelle.Add(LCase(R.Item("tablename")))
        Next
        Return ListaTabelle
    End Function
    ''' <summary>
    ''' Keys are "table|field" in lower case. ListaTabelle must hold lower-case names to match. A
    ''' repeated key throws from Dictionary.Add, and this method does not catch it.
    ''' </summary>
    Public Function ElencoCampiFileImmagini(ByVal ListaTabelle As List(Of String)) As Dictionary(Of String, CDati.TipoCampo)
        Dim Il As New Dictionary(Of String, CDati.TipoCampo)
        'Carico la lista degli effettivi
        Dim ElencoCampi As DataTable = Tabella("SELECT tablename,fieldname,fieldtype FROM so_fields WHERE (fieldtype = 2 or fieldtype =28 or fieldtype =30) and eli=0")
        For Each R As DataRow In ElencoCampi.Rows
            If ListaTabelle.Contains(LCase(R.Item("tablename"))) Then
                Il.Add(LCase(R.Item("tablename") & "|" & R.Item("fieldname")), R.Item("fieldtype"))
            End If
        Next
        Return Il
    End Function
    ''' <summary>
    ''' Same as the overload above but without the table filter, so the same duplicate-key rule
    ''' applies.
    ''' </summary>
    Public Function ElencoCampiFileImmagini() As Dictionary(Of String, CDati.TipoCampo)
        Dim Il As New Dictionary(Of String, CDati.TipoCampo)
        'Carico la lista degli effettivi
        Dim ElencoCampi As DataTable = Tabella("SELECT tablename,fieldname,fieldtype FROM so_fields WHERE (fieldtype = 2 or fieldtype =28 or fieldtype =30) and eli=0")
        For Each R As DataRow In ElencoCampi.Rows
            Il.Add(LCase(R.Item("tablename") & "|" & R.Item("fieldname")), R.Item("fieldtype"))
        Next
        Return Il
    End Function
    ''' <summary>
    ''' Each item is {gguid, username}. A query or read error returns what was collected so far.
    ''' </summary>
    Public Function ElencoSO_Users() As List(Of Object())
        Dim lista As New List(Of Object())
        Try
            Dim t As DataTable = Tabella("SELECT gguid,tid,username FROM so_users")
            For Each R As DataRow In t.Rows
                lista.Add({R.Item("gguid"), R.Item("username")})
            Next
        Catch ex As Exception

        End Try
        Return lista
    End Function
    ''' <summary>
    ''' Maps gguid to tid for any table name. A repeated gguid or a null tid throws, and the
    ''' dictionary built so far is returned.
    ''' </summary>
    Public Function ElencoGGUID(ByVal NomeTabella As String) As Dictionary(Of String, Double)
        Dim Ar As New Dictionary(Of String, Double)
        Try
            Dim t As DataTable = Tabella("SELECT gguid,tid FROM " & NomeTabella)
            For Each R As DataRow In t.Rows
                Ar.Add(R.Item("gguid"), R.Item("tid"))
            Next
        Catch ex As Exception

        End Try
        Return Ar
    End Function
    ''' <summary>
    ''' Returns only fields both defined in so_fields and physically present in the table. The match
    ''' is case-sensitive through List.Contains, so a definition "Price" for a column "price" is
    ''' left out, and the first definition of a name wins.
    ''' </summary>
    Public Function ElencoTipoCampi(ByVal NomeTabella As String) As Dictionary(Of String, CDati.TipoCampo)
        Dim elencoCampiEffettivi As New List(Of String)
        Dim ELO As DataTable = Me.CN.GetOleDbSchemaTable(OleDb.OleDbSchemaGuid.Columns, New Object() {Nothing, Nothing, NomeTabella, Nothing})
        For i As Integer = 0 To ELO.Rows.Count - 1
            elencoCampiEffettivi.Add(ELO.Rows(i).Item("COLUMN_NAME").ToString)
        Next
        Dim ElencoCampi As New Dictionary(Of String, CDati.TipoCampo)
        Dim CTT As DataTable = Tabella("SELECT fieldname,fieldtype FROM so_fields WHERE tablename='" & NT.CONVAP(NomeTabella) & "' AND eli=0 ORDER BY fieldname")
        For Each riga As DataRow In CTT.Rows
            If elencoCampiEffettivi.Contains(riga.Item("fieldname")) And Not ElencoCampi.ContainsKey(riga.Item("fieldname")) Then
                ElencoCampi.Add(riga.Item("fieldname"), riga.Item("fieldtype"))
            End If
        Next
        Return ElencoCampi
    End Function
    ''' <summary>
    ''' Returns Nothing, not an empty list, for an empty table name. Defined fields of the listed
    ''' types come first, then physical columns with DATA_TYPE 130 that are not yet included, each
    ''' added as Testo labelled with its column name.
    ''' </summary>
    Public Function ElencoCampiTesto(ByVal NomeTabella As String) As List(Of CDati.CCampo)
        If NomeTabella = "" Then Return Nothing
        Dim ElencoCampi As New List(Of CDati.CCampo)
        Dim TAB As CDati.CTabellaDB = DB.CreaCTabellaDB(Me, NomeTabella)
        Dim elencoCampiAggiunti As New List(Of String)
        For Each campo As CDati.CCampo In TAB.Campi.Values
            Select Case campo.TipoCampo
                Case CDati.TipoCampo.Testo, CDati.TipoCampo.Nota, CDati.TipoCampo.Immagine, CDati.TipoCampo.Separatore, CDati.TipoCampo.Elenco, CDati.TipoCampo.Email,
                     CDati.TipoCampo.ContatoreGlobale, CDati.TipoCampo.SottoTabella, CDati.TipoCampo.StatoDocumento, CDati.TipoCampo.Albero, CDati.TipoCampo.PosizioneGeografica,
                     CDati.TipoCampo.Link, CDati.TipoCampo.Telefono, CDati.TipoCampo.ElencoStati, CDati.TipoCampo.File, CDati.TipoCampo.RipartitoreValore, CDati.TipoCampo.Firma, CDati.TipoCampo.Html
                    elencoCampiAggiunti.Add(campo.NomeCampo)
                    ElencoCampi.Add(campo)

                Case Else
                    'Da escludere
            End Select
        Next
        Dim ELO As DataTable = Me.CN.GetOleDbSchemaTable(OleDb.OleDbSchemaGuid.Columns, New Object() {Nothing, Nothing, NomeTabella, Nothing})
        For r As Integer = 0 To ELO.Rows.Count - 1
            If ELO.Rows(r).Item("DATA_TYPE").ToString = "130" And Not elencoCampiAggiunti.Contains(ELO.Rows(r).Item("COLUMN_NAME").ToString) Then
                'Non è incluso.
                ElencoCampi.Add(New CDati.CCampo(CDati.TipoCampo.Testo, ELO.Rows(r).Item("COLUMN_NAME").ToString, ELO.Rows(r).Item("COLUMN_NAME").ToString, 100))
            End If
        Next
        Return ElencoCampi
    End Function
    ''' <summary>
    ''' Same pattern for numbers: defined numeric fields first, then undefined physical columns,
    ''' with DATA_TYPE 3 as NumeroIntero and 5 as NumeroVirgola. Unlike ElencoCampiTesto, there is
    ''' no guard for an empty name.
    ''' </summary>
    Public Function ElencoCampiNumerici(ByVal NomeTabella As String) As List(Of CDati.CCampo)

        Dim TAB As CDati.CTabellaDB = DB.CreaCTabellaDB(Me, NomeTabella)
        Dim ElencoCampiEffettivi As New List(Of String)
        Dim ElencoCampi As New List(Of CDati.CCampo)
        For Each campo As CDati.CCampo In TAB.Campi.Values
            Select Case campo.TipoCampo
                Case CDati.TipoCampo.Percentuale, CDati.TipoCampo.Valuta, CDati.TipoCampo.Colore, CDati.TipoCampo.NumeroIntero, CDati.TipoCampo.NumeroVirgola, CDati.TipoCampo.NumeroInteroBIG
                    ElencoCampiEffettivi.Add(campo.NomeCampo)
                    ElencoCampi.Add(campo)
                Case Else
                    'Escludo
            End Select
        Next
        Dim ELO As DataTable = Me.CN.GetOleDbSchemaTable(OleDb.OleDbSchemaGuid.Columns, New Object() {Nothing, Nothing, NomeTabella, Nothing})
        For i As Integer = 0 To ELO.Rows.Count - 1
            If (ELO.Rows(i).Item("DATA_TYPE").ToString = "3" Or ELO.Rows(i).Item("DATA_TYPE").ToString = "5") And Not ElencoCampiEffettivi.Contains(ELO.Rows(i).Item("COLUMN_NAME").ToString) Then
                'Non è incluso.
                If ELO.Rows(i).Item("DATA_TYPE").ToString = "3" Then
                    ElencoCampi.Add(New CDati.CCampo(CDati.TipoCampo.NumeroIntero, ELO.Rows(i).Item("COLUMN_NAME").ToString, ELO.Rows(i).Item("COLUMN_NAME").ToString, 100))
                End If
                If ELO.Rows(i).Item("DATA_TYPE").ToString = "5" Then
                    ElencoCampi.Add(New CDati.CCampo(CDati.TipoCampo.NumeroVirgola, ELO.Rows(i).Item("COLUMN_NAME").ToString, ELO.Rows(i).Item("COLUMN_NAME").ToString, 100))
                End If
            End If
        Next
        Return ElencoCampi
    End Function
    Public Function ElencoCampi(ByVal NomeTabella As String) As List(Of CDati.CCampo)
        'IN ORDINE SPARSO
        Dim ListaCampi As New List(Of CDati.CCampo)
        ' Every defined field is included, whatever its type; only undefined physical columns are
        ' filtered by DATA_TYPE.
        Dim TAB As CDati.CTabellaDB = DB.CreaCTabellaDB(Me, NomeTabella)
        Dim ElencoCampiEffettivi As New List(Of String)
        For Each campo As CDati.CCampo In TAB.Campi.Values
            ElencoCampiEffettivi.Add(campo.NomeCampo)
            ListaCampi.Add(campo)
        Next
        Dim ELO As DataTable = Me.CN.GetOleDbSchemaTable(OleDb.OleDbSchemaGuid.Columns, New Object() {Nothing, Nothing, NomeTabella, Nothing})
        For i As Integer = 0 To ELO.Rows.Count - 1
            If Not ElencoCampiEffettivi.Contains(ELO.Rows(i).Item("COLUMN_NAME").ToString) Then
                'Non è incluso.
                ElencoCampiEffettivi.Add(ELO.Rows(i).Item("COLUMN_NAME").ToString)
                If ELO.Rows(i).Item("DATA_TYPE").ToString = "130" Then
                    ListaCampi.Add(New CDati.CCampo(CDati.TipoCampo.Testo, ELO.Rows(i).Item("COLUMN_NAME").ToString, ELO.Rows(i).Item("COLUMN_NAME").ToString, 100))
                End If
                If ELO.Rows(i).Item("DATA_TYPE").ToString = "3" Then
                    ListaCampi.Add(New CDati.CCampo(CDati.TipoCampo.NumeroIntero, ELO.Rows(i).Item("COLUMN_NAME").ToString, ELO.Rows(i).Item("COLUMN_NAME").ToString, 100))
                End If
                If ELO.Rows(i).Item("DATA_TYPE").ToString = "5" Then
                    ListaCampi.Add(New CDati.CCampo(CDati.TipoCampo.NumeroVirgola, ELO.Rows(i).Item("COLUMN_NAME").ToString, ELO.Rows(i).Item("COLUMN_NAME").ToString, 100))
                End If
            End If
        Next
        Return ListaCampi
    End Function
    ''' <summary>
    ''' Entries are "table|column" fully lower-cased.
    ''' </summary>
    Public Function ElencoCampiEffettivi(ByVal NomeTabella As String) As List(Of String)
        Dim ElencoCampi As New List(Of String)
        Dim ELO As DataTable = Me.CN.GetOleDbSchemaTable(OleDb.OleDbSchemaGuid.Columns, New Object() {Nothing, Nothing, NomeTabella, Nothing})
        For i As Integer = 0 To ELO.Rows.Count - 1
            ElencoCampi.Add(LCase(NomeTabella & "|" & ELO.Rows(i).Item("COLUMN_NAME").ToString))
        Next
        Return ElencoCampi
    End Function
    ''' <summary>
    ''' Table names are already lower case from ElencoTabelle, but column names keep their case
    ''' here: "orders|Price", not "orders|price" as in the single-table overload.
    ''' </summary>
    Public Function ElencoCampiEffettivi() As List(Of String)
        Dim ListaTotaleTabelle As Dictionary(Of String, Double) = Me.ElencoTabelle()
        Dim ElencoTabelle As New List(Of String)(ListaTotaleTabelle.Keys)
        Dim ElencoCampi As New List(Of String)
        For Each nometabella As String In ElencoTabelle
            Dim ELO As DataTable = Me.CN.GetOleDbSchemaTable(OleDb.OleDbSchemaGuid.Columns, New Object() {Nothing, Nothing, nometabella, Nothing})
            For i As Integer = 0 To ELO.Rows.Count - 1
                ElencoCampi.Add(nometabella & "|" & ELO.Rows(i).Item("COLUMN_NAME").ToString)
            Next
        Next
        Return ElencoCampi
    End Function
    Public Function ElencoSchemi(ByVal NomeTabella As String) As List(Of Object())
        Dim Lista As New List(Of Object())
        Dim TAB As DataTable = Tabella("SELECT * FROM so_schemes WHERE eli=0 AND tablename='" & NT.CONVAP(NomeTabella) & "'")
        For Each riga As DataRow In TAB.Rows
            ' Each item is {gguid, schemename, displayable} for a non-deleted scheme of the table.
            Lista.Add({riga("gguid"), riga("schemename"), riga("displayable")})
        Next
        TAB.Dispose()
        Return Lista
    End Function
    ''' <summary>
    ''' Keys are "table|field" in lower case. Each so_fields definition, deleted or not, gives its
    ''' tid, and physical columns without a definition get 0. Example: a defined "orders|total" with
    ''' tid 1500 keeps 1500, while an undefined column "Note" becomes "orders|note" with 0. On error
    ''' it returns Nothing.
    ''' </summary>
    Public Function ElencoTabelleCampi(ByVal NomeTabella As String) As Dictionary(Of String, Double)
        Try
            Dim ListaTotaleCampi As New List(Of String)
            Dim DICO As New Dictionary(Of String, Double)
            Dim ELO As DataTable = Me.CN.GetOleDbSchemaTable(OleDb.OleDbSchemaGuid.Columns, New Object() {Nothing, Nothing, NomeTabella, Nothing})
            Dim T As DataTable
            For i As Integer = 0 To ELO.Rows.Count - 1
                ListaTotaleCampi.Add(LCase(NomeTabella & "|" & ELO.Rows(i).Item("COLUMN_NAME").ToString))
            Next
            T = Tabella("SELECT tablename,tid,fieldname FROM so_fields WHERE tablename='" & NT.CONVAP(NomeTabella) & "'")
            For Each riga As DataRow In T.Rows
                If Not DICO.ContainsKey(LCase(riga.Item("tablename") & "|" & riga.Item("fieldname"))) Then
                    DICO.Add(LCase(riga.Item("tablename") & "|" & riga.Item("fieldname")), riga.Item("tid"))
                End If
            Next
            For Each CS As String In ListaTotaleCampi
                If Not DICO.ContainsKey(CS) Then DICO.Add(CS, 0)
            Next
            Return DICO
        Catch ex As Exception

        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Merges the per-table results, where the first value for a key wins. If one table returns
    ''' Nothing, reading its Keys throws and the whole call returns Nothing.
    ''' </summary>
    Public Function ElencoTabelleCampi(ByVal NomiTabelle As List(Of String)) As Dictionary(Of String, Double)
        Try
            Dim DICO As New Dictionary(Of String, Double)
            'in DICO ci sono tutti i campi di nome tabella, devo mettere anche i possibili
            For Each NomeTabella As String In NomiTabelle
                Dim DicoLoc As Dictionary(Of String, Double) = ElencoTabelleCampi(NomeTabella)
                Dim EleCam As New List(Of String)(DicoLoc.Keys)
                For Each CS As String In EleCam
                    If Not DICO.ContainsKey(CS) Then DICO.Add(CS, DicoLoc.Item(CS))
                Next
            Next
            Return DICO
        Catch ex As Exception

        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Covers every table returned by ElencoTabelle, so both physical presence and a so_tables
    ''' entry are required.
    ''' </summary>
    Public Function ElencoTabelleCampi() As Dictionary(Of String, Double)
        Dim ListaTotaleTabelle As Dictionary(Of String, Double) = Me.ElencoTabelle()
        Dim ElencoTabelle As New List(Of String)(ListaTotaleTabelle.Keys)
        Return ElencoTabelleCampi(ElencoTabelle)
    End Function
    ''' <summary>
    ''' Lower-case so_tables names mapped to tid, whether or not the table physically exists. The
    ''' first row per name wins, in tablename order.
    ''' </summary>
    Public Function ElencoTabelleDefinite() As Dictionary(Of String, Double)
        Dim TA As DataTable = Tabella("SELECT tablename,tid FROM so_tables ORDER BY tablename")
        Dim Definite As New Dictionary(Of String, Double)
        For Each riga As DataRow In TA.Rows
            If Not Definite.ContainsKey(LCase(riga.Item("tablename"))) Then
                Definite.Add(LCase(riga.Item("tablename")), riga.Item("tid"))
            End If
        Next
        Return Definite
    End Function
    ''' <summary>
    ''' Keeps only tables that both exist in the OLE DB schema as TABLE and are listed in so_tables,
    ''' keyed in lower case with the so_tables tid. Physical names starting with "~" are ignored.
    ''' Example: a so_tables entry "Orders" with a physical table "orders" gives "orders".
    ''' </summary>
    Public Function ElencoTabelle() As Dictionary(Of String, Double)
        Dim ListaTotaleTabelle As New List(Of String)
        Dim EL As DataTable = Me.CN.GetOleDbSchemaTable(OleDb.OleDbSchemaGuid.Tables, New Object() {Nothing, Nothing, Nothing, "TABLE"})
        For i As Integer = 0 To EL.Rows.Count - 1
            If Mid(EL.Rows(i).Item("TABLE_NAME").ToString, 1, 1) <> "~" Then
                ListaTotaleTabelle.Add(LCase(EL.Rows(i).Item("TABLE_NAME").ToString))
            End If
        Next
        Dim TA As DataTable = Tabella("SELECT tablename,tid FROM so_tables ORDER BY tablename")
        Dim ElencoTabelleDefinite As New Dictionary(Of String, Double)
        For Each riga As DataRow In TA.Rows
            If ListaTotaleTabelle.Contains(LCase(riga.Item("tablename"))) = True And Not ElencoTabelleDefinite.ContainsKey(LCase(riga.Item("tablename"))) Then
                ElencoTabelleDefinite.Add(LCase(riga.Item("tablename")), riga.Item("tid"))
            End If
        Next
        Return ElencoTabelleDefinite
    End Function
    Public Function SalvaFile(ByVal StringaSQL As String, ByVal Tipo As CDati.CTEMPFile.TipoFile, ByVal File As Object, ByVal gguidrif As String, ByVal salvadb As Boolean, ByRef errore As CPocketSell.CErrore) As Boolean
        errore.Reset()
        Dim SottoCodice As String = "X"
        Try
            If salvadb Then 'SALVO IL FILE NEL DATABASE
                If Tipo = CDati.CTEMPFile.TipoFile.Immagine Then
                    If TipoDB = CDati.TipoDataBase.SQLServer Then
                        ' OLE DB binds parameters by position through ? markers, so the named
                        ' placeholder is replaced for SQL Server.
                        StringaSQL = Replace(StringaSQL, "@f", "?")
                    End If
                    Dim CMD As New OleDb.OleDbCommand(StringaSQL, CN)
                    Dim byImg As Byte()
                    ' Byte arrays are stored as they are. Any other value is treated as an Image
                    ' and encoded in the format NT.TipoImmagine picks for it.
                    If TypeOf File Is Byte() Then
                        byImg = File
                    Else
                        Using ms As New IO.MemoryStream
                            Dim imagein As Image = File
                            imagein.Save(ms, NT.TipoImmagine(imagein))
                            ms.Position = 0
                            byImg = ms.ToArray()
                        End Using
                    End If
                    Dim param As New OleDb.OleDbParameter("@f", SqlDbType.Image)
                    param.Value = byImg
                    CMD.Parameters.Add(param)
                    CMD.ExecuteNonQuery()
                Else
                    If TipoDB = CDati.TipoDataBase.SQLServer Then StringaSQL = Replace(StringaSQL, "@f", "?")
                    Dim CMD As New OleDb.OleDbCommand(StringaSQL, CN)
                    Dim param As New OleDb.OleDbParameter("@f", SqlDbType.Image)
                    param.Value = File
                    CMD.Parameters.Add(param)
                    CMD.ExecuteNonQuery()
                End If
            Else
                'SALVO IL FILE NELLA PATH 
                If PercorsoSalvataggioFile = "" Then
                    errore.CodiceErrore = "E152PP"
                    errore.MessaggioErrore = NT.TR("NOPATHFILE")
                    Return False
                End If
                If IO.Directory.Exists(PercorsoSalvataggioFile) = False Then
                    Try
                        IO.Directory.CreateDirectory(PercorsoSalvataggioFile)
                    Catch ex As Exception

                    End Try
                End If
                If IO.Directory.Exists(PercorsoSalvataggioFile) = False Then
                    errore.CodiceErrore = "E152PP"
                    errore.MessaggioErrore = NT.TR("NOPATHFILE")
                    Return False
                End If
                Dim byImg As Byte()
                If Not TypeOf File Is Byte() Then
                    If Tipo = CDati.CTEMPFile.TipoFile.Immagine Then
                        ' Set before converting the image, so a value that is not an Image fails
                        ' with code E152IMAGE-WRONG.
                        SottoCodice = "IMAGE-WRONG"
                        Using ms As New IO.MemoryStream
                            Dim imagein As Image = File
                            imagein.Save(ms, NT.TipoImmagine(imagein))
                            ms.Position = 0
                            byImg = ms.ToArray()
                        End Using
                    Else
                        ' Non-image types must already be byte arrays, otherwise this conversion
                        ' throws and the error code is E152X.
                        byImg = File
                    End If
                Else
                    byImg = File
                End If
                'Salvo il file dal buffer al file locale su hdd
                Try
                    ' An older archive for the same gguidrif is removed first, and a failed delete
                    ' is ignored, leaving the Save below to overwrite or fail.
                    If IO.File.Exists(PercorsoSalvataggioFile & "\" & gguidrif & ".filenios4") = True Then
                        IO.File.Delete(PercorsoSalvataggioFile & "\" & gguidrif & ".filenios4")
                    End If
                Catch ex As Exception

                End Try
                Using zip1 As Ionic.Zip.ZipFile = New Ionic.Zip.ZipFile()
                    ' The archive holds one entry named exactly gguidrif, for example "abc" for
                    ' gguidrif "abc".
                    zip1.AddEntry(gguidrif, byImg)
                    zip1.Save(PercorsoSalvataggioFile & "\" & gguidrif & ".filenios4")
                End Using
            End If
        Catch ex As Exception
            errore.CodiceErrore = "E152" & SottoCodice
            errore.MessaggioErrore = ex.Message & " (" & StringaSQL & ")"
            Return False
        End Try
        Return True
    End Function
    ''' <summary>
    ''' Runs one non-query statement on CN, returning False with a code built from SottoCodice.
    ''' Example: SottoCodice "209" with CN Nothing gives E150-209. Unless BloccaSinc is True, a
    ''' successful statement sets DB.DASINCRONIZZARE and, with Cloud, is queued through
    ''' DB.SalvainSyncBOX.
    ''' </summary>
    Public Function EseguiSQL(ByVal StringaSQL As String, ByRef errore As CPocketSell.CErrore, ByVal SottoCodice As String, Optional ByVal BloccaSinc As Boolean = False) As Boolean
        errore.Reset()
        If StringaSQL = "" Then
            errore.CodiceErrore = "E149-" & SottoCodice
            ' An empty statement is rejected before CN is touched.
            errore.MessaggioErrore = NT.TR("")
            Return False
        End If
        If IsNothing(CN) Then
            errore.CodiceErrore = "E150-" & SottoCodice
            errore.MessaggioErrore = NT.TR("CONNECTIONCLOSED")
            Return False
        End If
        If CN.State <> ConnectionState.Open Then
            errore.CodiceErrore = "E151-" & SottoCodice
            errore.MessaggioErrore = NT.TR("CONNECTIONCLOSED")
            Return False
        End If
        ' Rewrites Access type names and "DELETE *" for SQL Server. Replace is case-sensitive here
        ' and needs the leading space, so "ADD c DOUBLE" becomes "ADD c FLOAT", while a lower-case
        ' "double" is left as it is.
        If TipoDB = CDati.TipoDataBase.SQLServer Then
            StringaSQL = Replace(StringaSQL, " DOUBLE", " FLOAT")
            StringaSQL = Replace(StringaSQL, " SINGLE", " FLOAT")
            StringaSQL = Replace(StringaSQL, " MEMO", " NVARCHAR(MAX)")
            StringaSQL = Replace(StringaSQL, " TEXT", " NVARCHAR(MAX)")
            StringaSQL = Replace(StringaSQL, " OLEOBJECT", " VARBINARY(MAX)")
            StringaSQL = Replace(StringaSQL, "DELETE *", "DELETE ")
        End If
        Try
            Dim CMD As OleDb.OleDbCommand = CN.CreateCommand
            CMD.CommandText = StringaSQL
            ' The statement runs through ExecuteReader, and any provider error jumps to the
            ' catches below before the synchronisation steps.
            Dim RAFF As Integer = CMD.ExecuteReader.RecordsAffected
            'PASSO SEMAFORO
            If BloccaSinc = False Then
                DB.DASINCRONIZZARE = True
            End If
            'PASSO SEMAFORO
            CMD.Dispose()
            ' The queued text is the rewritten statement, not the one the caller passed.
            If BloccaSinc = False And Cloud = True Then
                DB.SalvainSyncBOX(Me, StringaSQL)
            End If
        Catch ex As OleDb.OleDbException
            ' The message is upper-cased with periods removed and compared against the two known
            ' "query too complex" texts, so callers can spot this case by the QCOMP code, whose
            ' message carries no SQL.
            Dim M As String = Replace(UCase(ex.Message), ".", "")
            If M = "QUERY TROPPO COMPLESSA" Or M = "QUERY IS TOO COMPLEX" Then
                errore.CodiceErrore = "QCOMP"
                errore.MessaggioErrore = ex.Message
                Return False
            Else
                errore.CodiceErrore = "E152-" & SottoCodice
                errore.MessaggioErrore = ex.Message & " (" & StringaSQL & ")"
                Return False
            End If
        Catch ex As Exception
            errore.CodiceErrore = "E152-" & SottoCodice
            errore.MessaggioErrore = ex.Message & " (" & StringaSQL & ")"
            Return False
        End Try
        Return True
    End Function
    ''' <summary>
    ''' Built on first read by DB.CreaDescrizioneAI(Me, True) and cached. Because "" means not built
    ''' yet, an empty result is rebuilt on every read, and setting "" forces a rebuild.
    ''' </summary>
    Public Property DescrizioneAI As String
        Get
            If _DescrizioneAI <> "" Then Return _DescrizioneAI
            _DescrizioneAI = DB.CreaDescrizioneAI(Me, True)
            Return _DescrizioneAI
        End Get
        Set(value As String)
            _DescrizioneAI = value
        End Set
    End Property
    ''' <summary>
    ''' Backing store for DescrizioneAI; assigning it directly bypasses nothing, since the getter
    ''' only rebuilds when it is "".
    ''' </summary>
    Public _DescrizioneAI As String = ""
End Class
