' Stores and reads per-table settings in so_tables, checks per-table record quotas, and creates
' new so_lists and so_archives records, all by building SQL text and running it through the
' CSistema passed in. Both save paths write [param] and the user name into so_tables and, only
' after the UPDATE succeeds, call DB.SalvainSyncBOX with the table name prefixed by "*".
' ParametriTabella reads back the [param] JSON that SalvaParametriTabella serialises.
' ControllaLimiti counts rows whose eli is 0 and compares that count with a limit looked up in
' Sistema.LimitiDati. Each public method except ControllaLimiti reports failure through its return
' value (False, Nothing, "" or -1) and the ByRef CErrore.
Imports System.IO
Imports System.Text.RegularExpressions
Imports Newtonsoft.Json.Linq

Partial Friend Class CDati

        ' .. Salva riga tabella (da inserimento o modifica)
        Public Function SalvaRigaTabella(Sistema As CSistema, RigaTabella As DataRow, ByRef errore As CPocketSell.CErrore) As Boolean
            errore.Reset()

            Try

                ' The permission masks are computed and written back into the DataRow before the
                ' SQL is built, so the row holds the same values that are sent to the database,
                ' except for the "info" overrides below.
                RigaTabella("tid") = MMain.NT.NTID
                ' Each mask comes from MMain.DB.GeneraBitWiseCategorieUtenti applied to the
                ' matching t-prefixed column; the SQL then reads the computed columns, not the
                ' t-prefixed ones.
                RigaTabella("displayable") = MMain.DB.GeneraBitWiseCategorieUtenti(Sistema, RigaTabella("tvisualizzabile"))
                RigaTabella("editable") = MMain.DB.GeneraBitWiseCategorieUtenti(Sistema, RigaTabella("teditabile"))
                RigaTabella("eliminable") = MMain.DB.GeneraBitWiseCategorieUtenti(Sistema, RigaTabella("teliminabile"))
                RigaTabella("syncyes") = MMain.DB.GeneraBitWiseCategorieUtenti(Sistema, RigaTabella("tscaricabile_si"))
                RigaTabella("syncsel") = MMain.DB.GeneraBitWiseCategorieUtenti(Sistema, RigaTabella("tscaricabile_sel"))

                Dim SQL As String
                ' Numeric and mask columns are concatenated unquoted, while text columns go
                ' through NT.CONVAP inside single quotes; the user name has its quotes doubled
                ' with Replace instead.
                SQL = "UPDATE so_tables SET tid=" & RigaTabella("tid") & ","
                SQL = SQL & "eli=" & RigaTabella("eli").ToString & ","
                SQL = SQL & "arc=" & RigaTabella("arc").ToString & ","
                SQL = SQL & "ind=" & RigaTabella("ind").ToString & ","
                SQL = SQL & "ut='" & Replace(Sistema.NomeUtente, "'", "''") & "',"
                SQL = SQL & "tablelabel='" & MMain.NT.CONVAP(RigaTabella("tablelabel")) & "',"
                SQL = SQL & "lgroup='" & MMain.NT.CONVAP(RigaTabella("lgroup")) & "',"
                SQL = SQL & "newlabel='" & MMain.NT.CONVAP(RigaTabella("newlabel")) & "',"
                SQL = SQL & "[param]='" & MMain.NT.CONVAP(RigaTabella("param")) & "',"
                SQL = SQL & "expressions='" & MMain.NT.CONVAP(RigaTabella("expressions")) & "',"
                SQL = SQL & "displayable=" & RigaTabella("displayable") & ","
                SQL = SQL & "editable=" & RigaTabella("editable") & ","
                ' For the table named "info" the values sent are fixed: eliminable 0, syncyes
                ' PermessoTotale and syncsel 0, whatever the row's masks say. The row itself keeps
                ' the computed masks.
                If RigaTabella("tablename") = "info" Then
                    SQL = SQL & "eliminable=0,"
                    SQL = SQL & "syncyes=" & PermessoTotale.ToString & ","
                    ' The UPDATE is keyed on the row's gguid, so it changes at most the so_tables
                    ' rows that share that gguid.
                    SQL = SQL & "syncsel=0" & " WHERE gguid='" & RigaTabella("gguid") & "'"
                Else
                    SQL = SQL & "eliminable=" & RigaTabella("eliminable") & ","
                    SQL = SQL & "syncyes=" & RigaTabella("syncyes") & ","
                    SQL = SQL & "syncsel=" & RigaTabella("syncsel") & " WHERE gguid='" & RigaTabella("gguid") & "'"
                End If

                ' On failure the method returns straight away, so the sync call is skipped and NN
                ' keeps its current value.
                If Not Sistema.EseguiSQL(SQL, errore, "135", False) Then
                    Return False
                Else
                    ' Runs only after a successful UPDATE; "*" plus the table name is the key
                    ' passed for this table.
                    DB.SalvainSyncBOX(Sistema, "so_tables", "*" & RigaTabella("tablename"), 0)
                End If

                ' Setting NN to False is the last step and happens only when every earlier step
                ' succeeded.
                RigaTabella("NN") = False

            Catch ex As Exception
                ' Any exception, including one from building the SQL or from the sync call, comes
                ' back as E046 with the exception text.
                errore.CodiceErrore = "E046"
                errore.MessaggioErrore = ex.Message
                Return False
            End Try
            Return True
        End Function
        ' .. Salva parametri tabella
        Public Function SalvaParametriTabella(NomeTabella As String, Parametri As Dictionary(Of String, Object), Sistema As CSistema, ByRef errore As CPocketSell.CErrore) As Boolean
            Try
                Dim SQL As String = ""
                ' Unlike SalvaRigaTabella, this method neither resets errore first nor recomputes
                ' the permission masks; it only sets tid, ut and [param].
                SQL = "UPDATE so_tables SET tid=" & NT.NTID & ","
                SQL = SQL & "ut='" & Replace(Sistema.NomeUtente, "'", "''") & "',"
                ' The dictionary is serialised to JSON with Json.NET and its quotes are doubled.
                ' The WHERE clause matches on tablename, so every so_tables row with that name is
                ' updated, including rows whose eli is not 0.
                SQL = SQL & "[param]='" & Replace(Newtonsoft.Json.JsonConvert.SerializeObject(Parametri), "'", "''") & "' WHERE tablename='" & Replace(NomeTabella, "'", "''") & "'"

                ' The sync call runs only when the UPDATE succeeds; its key has the same
                ' "*"-prefixed form that SalvaRigaTabella uses.
                If Not Sistema.EseguiSQL(SQL, errore, "151", False) Then Return False
                DB.SalvainSyncBOX(Sistema, "so_tables", "*" & NomeTabella, 0)

            Catch ex As Exception
                ' Exceptions are reported as E047 and the method returns False.
                errore.CodiceErrore = "E047"
                errore.MessaggioErrore = ex.Message
                Return False
            End Try
            Return True
        End Function


        Public Function ParametriTabella(NomeTabella As String, Sistema As CSistema, ByRef errore As CPocketSell.CErrore) As Dictionary(Of String, Object)
            errore.Reset()
            Dim parametri As New Dictionary(Of String, Object)
            Try
                ' Only the row with eli=0 is read. If more than one row matches, Rows(0) decides
                ' which [param] is used.
                Dim DTTabella As DataTable = Sistema.Tabella("SELECT [param] FROM so_tables WHERE tablename='" & Replace(NomeTabella, "'", "''") & "' AND eli=0")

                ' A table with no such row gives an empty dictionary rather than Nothing, and
                ' errore stays reset.
                If DTTabella.Rows.Count = 0 Then Return parametri
                ' NT.ConvertiInDizionario turns the stored [param] text into the dictionary
                ' returned.
                parametri = NT.ConvertiInDizionario(DTTabella.Rows(0)("param"))
                ' When the conversion returns Nothing, the result is a new dictionary holding only
                ' AW = 1. Callers therefore never receive Nothing on this path.
                If IsNothing(parametri) Then
                    parametri = New Dictionary(Of String, Object)
                    parametri.Add("AW", 1)
                End If
            Catch ex As Exception
                errore.CodiceErrore = "E048"
                errore.MessaggioErrore = ex.Message
                ' Nothing is returned only on an exception, so callers must tell this case apart
                ' from an empty dictionary.
                Return Nothing
            End Try
            Return parametri
        End Function

        ''' <summary>
        ''' Has no Try block and no error argument, so exceptions from the count queries reach the
        ''' caller. Valido is True when the counted rows do not exceed the limit; a count equal to
        ''' the limit still passes.
        ''' </summary>
        Public Function ControllaLimiti(Sistema As CSistema, TabellaDB As CTabellaDB) As DatLimite
            Dim Risultato As DatLimite = Nothing
            ' The result starts invalid and carries the table's limit group; each branch below
            ' decides Limite, Utilizzato and Valido.
            Risultato.GruppoLimite = TabellaDB.GruppoLimite
            Risultato.Valido = False

            ' With no limits loaded, or when NT.SuperU is set, the check passes with Limite 1 and
            ' no query is run.
            If IsNothing(Sistema.LimitiDati) Then
                Risultato.Limite = 1
                Risultato.Valido = True
            ElseIf NT.SuperU Then
                Risultato.Limite = 1
                Risultato.Valido = True
            Else
                Dim Valore As JToken = Nothing
                ' The limit is looked up under the table's GruppoLimite key. When the key is
                ' absent the limit is 2000; for example, with 1999 counted rows the check passes,
                ' and with 2001 it fails.
                If Sistema.LimitiDati.TryGetValue(TabellaDB.GruppoLimite, Valore) Then
                    Risultato.Limite = CInt(Sistema.LimitiDati(TabellaDB.GruppoLimite))
                Else
                    Risultato.Limite = 2000
                End If
                Risultato.Utilizzato = 0

                ' With an empty group only this table is counted, in the Else branch further down.
                If Risultato.GruppoLimite <> "" Then
                    ' The group name is lowercased before the lookup of every so_tables entry
                    ' whose lgroup matches it.
                    Dim DTGruppo As DataTable = Sistema.Tabella("SELECT tablename FROM so_tables WHERE lgroup='" & Replace(LCase(TabellaDB.GruppoLimite), "'", "''") & "'")
                    ' When no table is registered under the group, only this table's own rows are
                    ' counted.
                    If DTGruppo.Rows.Count = 0 Then
                        Dim DTConta As DataTable = Nothing
                        ' Access gets GROUP BY with HAVING eli=0, other engines get WHERE eli=0.
                        ' Both return one row holding the count, or no row when no row has eli 0.
                        If Sistema.TipoDB = TipoDataBase.Access Then
                            DTConta = Sistema.Tabella("SELECT Count(gguid) AS CG, eli FROM " & TabellaDB.NomeTabella & " GROUP BY eli HAVING eli=0")
                        Else
                            DTConta = Sistema.Tabella("SELECT Count(gguid) AS CG, eli FROM " & TabellaDB.NomeTabella & " WHERE eli=0 GROUP BY eli")
                        End If
                        ' No row means zero live records, which always passes.
                        If DTConta.Rows.Count = 0 Then
                            Risultato.Valido = True
                        Else
                            Risultato.Utilizzato = DTConta.Rows(0)("CG")
                            If Risultato.Utilizzato <= Risultato.Limite Then
                                Risultato.Valido = True
                            End If
                        End If
                        DTConta.Dispose()
                        DTConta = Nothing
                    Else
                        ' The limit is shared by the whole group: the live rows of each member
                        ' table are added together into Utilizzato.
                        For Each Riga As DataRow In DTGruppo.Rows
                            ' Entries whose table name starts with so_ or lo_ (in any case) are
                            ' skipped, as are entries in the Deleted row state. Tables with no
                            ' live rows add nothing.
                            If Riga.RowState <> DataRowState.Deleted AndAlso (LCase(Mid(Riga("tablename"), 1, 3)) <> "so_" And LCase(Mid(Riga("tablename"), 1, 3)) <> "lo_") Then
                                Dim DTRiga As DataTable = Nothing
                                If Sistema.TipoDB = TipoDataBase.Access Then
                                    DTRiga = Sistema.Tabella("SELECT Count(gguid) AS CG, eli FROM " & Riga("tablename") & " GROUP BY eli HAVING eli=0")
                                Else
                                    DTRiga = Sistema.Tabella("SELECT Count(gguid) AS CG, eli FROM " & Riga("tablename") & " WHERE eli=0 GROUP BY eli")
                                End If
                                If DTRiga.Rows.Count > 0 Then
                                    ' Example: with limit 2000 and two group tables of 1200 and
                                    ' 900 live rows, Utilizzato becomes 2100 and the check fails.
                                    Risultato.Utilizzato = Risultato.Utilizzato + DTRiga.Rows(0)("CG")
                                End If
                            End If
                        Next
                        ' The group's total is compared once, after every member has been counted.
                        If Risultato.Utilizzato <= Risultato.Limite Then
                            Risultato.Valido = True
                        End If
                    End If
                Else
                    ' This path runs for a table with no limit group and counts its rows with the
                    ' same per-engine query.
                    Dim DTConta As DataTable = Nothing
                    If Sistema.TipoDB = TipoDataBase.Access Then
                        DTConta = Sistema.Tabella("SELECT Count(gguid) AS CG, eli FROM " & TabellaDB.NomeTabella & " GROUP BY eli HAVING eli=0")
                    Else
                        DTConta = Sistema.Tabella("SELECT Count(gguid) AS CG, eli FROM " & TabellaDB.NomeTabella & " WHERE eli=0 GROUP BY eli ")
                    End If
                    If DTConta.Rows.Count > 0 Then
                        Risultato.Utilizzato = Risultato.Utilizzato + DTConta.Rows(0)("CG")
                    End If
                    If Risultato.Utilizzato <= Risultato.Limite Then
                        Risultato.Valido = True
                    End If
                End If
            End If
            Return Risultato
        End Function

        ''' <summary>
        ''' Returns the new list's GUID, or "" on failure.
        ''' </summary>
        Public Function CreaLista(Sistema As CSistema, NomeLista As String, ByRef errore As CPocketSell.CErrore) As String
            errore.Reset()
            Try
                ' The GUID is created here so that it can be both written and returned.
                Dim GGUID As String = Guid.NewGuid.ToString
                Dim SQL As String = "INSERT INTO so_lists ("
                SQL = SQL & "gguid,"
                SQL = SQL & "tid,"
                SQL = SQL & "eli,"
                SQL = SQL & "arc,"
                SQL = SQL & "ut,"
                SQL = SQL & "uta,"
                SQL = SQL & "exp,"
                SQL = SQL & "gguidp,"
                SQL = SQL & "ind,"
                SQL = SQL & "utc,"
                SQL = SQL & "tidc,"
                SQL = SQL & "tap,"
                SQL = SQL & "dsp,"
                SQL = SQL & "dsc,"
                SQL = SQL & "dsq1,"
                SQL = SQL & "dsq2,"
                SQL = SQL & "listname,"
                SQL = SQL & "listvalue,"
                ' Each column name is followed by a comma and the final one is trimmed before ")".
                ' The VALUES part below uses the same trim, and its 18 values must stay in the
                ' same order as these 18 columns.
                SQL = Mid(SQL, 1, Len(SQL) - 1) & ")"
                SQL = SQL & " VALUES('" & GGUID & "',"
                SQL = SQL & NT.NTID & ","
                SQL = SQL & "0,"
                SQL = SQL & "0,"
                ' The user name and the DB.RecuperaIND lookup go through NT.Sistema, while the
                ' statement itself is run through the Sistema parameter.
                SQL = SQL & "'" & Replace(NT.Sistema.NomeUtente, "'", "''") & "',"
                SQL = SQL & "'',"
                SQL = SQL & "'',"
                SQL = SQL & "'',"
                SQL = SQL & DB.RecuperaIND("so_lists", NT.Sistema) & ","
                SQL = SQL & "'" & Replace(NT.Sistema.NomeUtente, "'", "''") & "',"
                SQL = SQL & NT.NTID & ","
                SQL = SQL & "'',"
                SQL = SQL & "'',"
                SQL = SQL & "'',"
                SQL = SQL & "0,"
                SQL = SQL & "0,"
                SQL = SQL & "'" & NT.CONVAP(NomeLista) & "',"
                ' A new list always starts with listvalue set to the text [] and with eli and arc
                ' set to 0.
                SQL = SQL & "'[]',"
                SQL = Mid(SQL, 1, Len(SQL) - 1) & ")"

                ' The GGUID is returned only once the INSERT succeeds. Exceptions come back as
                ' code 123Z.
                If Not Sistema.EseguiSQL(SQL, errore, "114", False) Then Return ""
                Return GGUID
            Catch ex As Exception
                errore.CodiceErrore = "123Z"
                errore.MessaggioErrore = ex.Message
                Return ""
            End Try
        End Function

        ''' <summary>
        ''' Returns the new archive index, or -1. An empty name from the prompt returns -1 with no
        ''' error code set, so callers can separate a cancelled prompt from E049 or a failed INSERT.
        ''' </summary>
        Public Function CreaArchivio(Sistema As CSistema, NomeTabella As String, ByRef NomeArchivio As String, ByRef errore As CPocketSell.CErrore) As Integer
            errore.Reset()
            Try
                ' The name is asked from the user through NT.CINPUT with the NT.TR text for
                ' INSERTNAMENEWARC, and it comes back to the caller through NomeArchivio.
                NomeArchivio = NT.CINPUT(NT.TR("INSERTNAMENEWARC"), "", False)
                If NomeArchivio = "" Then Return -1

                ' Every archive with eli=0 is read, across all tables, because both the duplicate
                ' check and the next index need them.
                Dim DTArchivi As DataTable = Sistema.Tabella("SELECT arcindex,archivename,tablename FROM so_archives WHERE eli=0")
                Dim IndiceArchivio As Integer = 0
                Dim SQL As String
                For Each Riga As DataRow In DTArchivi.Rows
                    ' A duplicate is the same name on the same table, compared without regard to
                    ' case; the same name on another table is allowed.
                    If UCase(Riga("archivename")) = UCase(NomeArchivio) And UCase(Riga("tablename")) = UCase(NomeTabella) Then
                        errore.CodiceErrore = "E049"
                        errore.MessaggioErrore = NT.TR("ARCALREADYEXIST")
                        Return -1
                    End If
                    ' The maximum is taken across the archives of all tables. For example,
                    ' existing indexes 1 and 3, each belonging to any table, make the new index 4;
                    ' with no archives the new index is 1.
                    If Riga("arcindex") > IndiceArchivio Then
                        IndiceArchivio = Riga("arcindex")
                    End If
                Next
                IndiceArchivio = IndiceArchivio + 1

                SQL = "INSERT INTO so_archives ("
                SQL = SQL & "gguid,"
                SQL = SQL & "tid,"
                SQL = SQL & "eli,"
                SQL = SQL & "arc,"
                SQL = SQL & "ut,"
                SQL = SQL & "uta,"
                SQL = SQL & "exp,"
                SQL = SQL & "gguidp,"
                SQL = SQL & "ind,"
                SQL = SQL & "tap,"
                SQL = SQL & "dsp,"
                SQL = SQL & "dsc,"
                SQL = SQL & "dsq1,"
                SQL = SQL & "dsq2,"
                SQL = SQL & "utc,"
                SQL = SQL & "tidc,"
                SQL = SQL & "tablename,"
                SQL = SQL & "arcindex,"
                SQL = SQL & "archivename,"
                ' The trailing comma is trimmed the same way as in CreaLista; the values below
                ' follow the column order exactly, including utc and tidc after dsq2.
                SQL = Mid(SQL, 1, Len(SQL) - 1) & ")"
                SQL = SQL & " VALUES('" & Guid.NewGuid.ToString & "',"
                SQL = SQL & NT.NTID & ","
                SQL = SQL & "0,"
                SQL = SQL & "0,"
                SQL = SQL & "'" & Replace(NT.Sistema.NomeUtente, "'", "''") & "',"
                SQL = SQL & "'',"
                SQL = SQL & "'',"
                SQL = SQL & "'',"
                ' The ind value comes from DB.RecuperaIND for so_archives.
                SQL = SQL & DB.RecuperaIND("so_archives", NT.Sistema) & ","
                SQL = SQL & "'',"
                SQL = SQL & "'',"
                SQL = SQL & "'',"
                SQL = SQL & "0,"
                SQL = SQL & "0,"
                SQL = SQL & "'" & Replace(NT.Sistema.NomeUtente, "'", "''") & "',"
                SQL = SQL & NT.NTID & ","
                SQL = SQL & "'" & Replace(NomeTabella, "'", "''") & "',"
                SQL = SQL & IndiceArchivio & ","
                SQL = SQL & "'" & NT.CONVAP(NomeArchivio) & "',"
                SQL = Mid(SQL, 1, Len(SQL) - 1) & ")"

                ' A failed INSERT returns -1 but leaves NomeArchivio holding the typed name; only
                ' the exception path clears it.
                If Not Sistema.EseguiSQL(SQL, errore, "138", False) Then Return -1
                Return IndiceArchivio
            Catch ex As Exception
                errore.CodiceErrore = "E050"
                errore.MessaggioErrore = ex.Message
                NomeArchivio = ""
                Return -1
            End Try
        End Function

        ''' <summary>
        ''' Pairs a displayed text with a stored value.
        ''' </summary>
        Public Class CValoriElenco
            Public Property Descrizione As String
            Public Property Valore As String

            ''' <summary>
            ''' Returning Descrizione means any list control that shows items through ToString
            ''' displays the description, while Valore is held for the code to use.
            ''' </summary>
            Public Overrides Function ToString() As String
                Return Descrizione
            End Function
        End Class

        ''' <summary>
        ''' Holds a limit group's name, label, member tables and its limit and usage figures as
        ''' Single values.
        ''' </summary>
        Private Class DatGruppi
            Public NomeGruppo As String = ""
            Public EtichettaGruppo As String = ""
            Public Tabelle As New List(Of String)
            Public Limite As Single = 0
            Public Usato As Single = 0
        End Class

        ''' <summary>
        ''' Describes one file or image attached to a record field, along with the pending operation
        ''' on it.
        ''' </summary>
        Friend Class CTEMPFile
            ''' <summary>
            ''' The enums default to Nessuna and Nessuno (0), so a new instance has no operation and
            ''' no file type until they are set.
            ''' </summary>
            Public Operazione As TipoOperazione = TipoOperazione.Nessuna
            Public GGUIDRif As String
            Public GGUIDRifOLD As String
            Public NomeTabella As String
            Public NomeCampo As String
            Public NomeFile As String
            Public GGUIDCampo As String
            Public NomeFileIniziale As String
            Public Tipo As TipoFile = TipoFile.Nessuno
            Public File As Object
            Public Thumb As Image
            Public GGUIDRiga As String = ""
            Public Linkata As Boolean = False

            Public Enum TipoFile As Integer
                Nessuno = 0
                Immagine = 1
                File = 2
            End Enum

            Public Enum TipoOperazione As Integer
                Nessuna = 0
                Inserimento = 1
                Eliminazione = 2
            End Enum
        End Class

        ''' <summary>
        ''' Holds one notification: its templates and resolved texts, its dates, the detail and
        ''' parent records it points to, and its type, repetition and reminder lead time.
        ''' </summary>
        Friend Class CNotifica
            Public ELI As Integer = 0
            Public ARC As Integer = 0
            Public GGUID As String = ""
            Public TemplateTitolo As String = ""
            Public TemplateDescrizione As String = ""
            Public Titolo As String = ""
            Public Descrizione As String = ""
            Public Parametri As New JObject
            ''' <summary>
            ''' Now is evaluated as each instance is created, so Data, DataPromemoria and
            ''' DataNotifica all start at the construction time. DataFinoA starts at Date.MinValue.
            ''' </summary>
            Public Data As Date = Now
            Public DataPromemoria As Date = Now
            Public DataNotifica As Date = Now
            Public DataFinoA As Date = Date.MinValue
            Public Uta As String = ""
            Public GGUIDDettaglio As String = ""
            Public TabellaDettaglio As String = ""
            Public TabellaPadre As String = ""
            Public UtaProprietario As String = ""
            Public GGUIDPadre As String = ""
            Public Tipo As TipiNotifica = TipiNotifica.Nessuna
            Public CampoData As String = ""
            Public Ripetizione As Integer = 0
            Public Letto As Boolean = False
            Public TempoPromemoria As TipiPromemoria = TipiPromemoria.Nessuno

            Public Enum TipiNotifica As Integer
                Nessuna = 0
                Avviso = 1
                Mail = 2
                ApriScheda = 3
                MailScheda = 4
                StampaScheda = 5
            End Enum

            Public Enum TipiPromemoria As Integer
                Nessuno = 0
                Minuti5 = 1
                Minuti10 = 2
                Minuti30 = 3
                Ora1 = 4
                Ora2 = 5
                Ore12 = 6
                Giorno1 = 7
                Giorni2 = 8
                Settimana1 = 9
            End Enum
        End Class

        Friend Class CAvvisoProgramma
            Public Tipo As TipoNodifica = TipoNodifica.Nessuna
            Public Livello As LivelloNotifica = LivelloNotifica.Nessuna
            Public Descrizione As String = ""
            Public Parametri As New Dictionary(Of String, Object)
            Public GGUIDUtente As String = ""
            Public NomeTabella As String = ""
            Public GGUIDTabella As String = ""

            Public Enum LivelloNotifica As Integer
                Nessuna = 0
                Informazione = 1
                Warning = 2
                Errore = 3
            End Enum

            Public Enum TipoNodifica As Integer
                Nessuna = 0
                ContatoriDoppi = 1
            End Enum
        End Class

        ''' <summary>
        ''' Describes one database table: labels, type, parameters, expressions, permission values,
        ''' fields, defaults and the limit group that ControllaLimiti reads together with
        ''' NomeTabella.
        ''' </summary>
        Friend Class CTabellaDB
            Public NomeTabella As String = ""
            Public EtichettaTabella As String = ""
            Public EtichettaNuovo As String = ""
            Public TipoTabella As TipoModulo = TipoModulo.Nessuno
            Public Parametri As New Dictionary(Of String, Object)
            Public Espressioni As New List(Of JObject)
            Public StringaEspressioni As String = ""
            ''' <summary>
            ''' TriggerLettura, TriggerScrittura and ListaCampi have no initialiser and stay Nothing
            ''' until assigned, unlike the other collections, which start empty.
            ''' </summary>
            Public TriggerLettura As List(Of JObject)
            Public TriggerScrittura As List(Of JObject)
            Public Editabile As Double = 0
            Public Visualizzabile As Double = 0
            Public Eliminabile As Double = 0
            Public Scaricabile_SI As Double = 0
            Public Scaricabile_SEL As Double = 0
            Public Indice As Integer = 0
            Public Campi As New Dictionary(Of String, CCampo)
            Public ListaCampi As List(Of String)
            Public GruppoLimite As String = ""
            Public GGUIDSchema As String = ""
            Public ValoriDefault As New Dictionary(Of String, Object)
            Public CampiEtichetta As New List(Of String)
            Public RecordDerivativi As Boolean = False
            Public CampoListaColoriRiga As String = ""
        End Class

        ''' <summary>
        ''' Describes one module. Each instance creates its own CTabellaDB, and both icons stay
        ''' Nothing until they are set.
        ''' </summary>
        Friend Class CModulo
            Public GGUIDModulo As String = ""
            Public NomeTabella As String = ""
            Public Parametri As New Dictionary(Of String, Object)
            Public TabellaDB As New CTabellaDB
            Public EtichettaModulo As String = ""
            Public Gruppo As String = ""
            Public TipoClient As Double = 0
            Public TipoModulo As TipoModulo = TipoModulo.Nessuno
            Public Visualizzabile As Double = 0
            Public Indice As Integer = 0
            Public Eliminato As Boolean = False
            Public IconaBianca As Image = Nothing
            Public IconaNera As Image = Nothing
        End Class
    End Class
