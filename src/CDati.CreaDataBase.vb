' Creates or upgrades the schema of one system's Access database and leaves its connection open.
' On first use it builds the connection string and the folders for stored files. If the database
' file is missing it copies a template file, then opens Sistema.CN. Core metadata tables are
' created with raw DDL; the remaining tables are added through EsisteTabella, CreaTabella and
' SalvaCampo. Most of that work is gated by AggiornaDb, which is set when a table is newly
' created, when the version stored in so_dbversion differs from the running application, or when
' ForzaControllo is passed. The method then records the version and calls
' ControllaDataBaseSpecifico.
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports DevExpress.Data.Filtering
Imports NCalc
Imports System.IO
Imports System.Data

Partial Friend Class CDati

    ''' <summary>
    ''' Returns True only if every step succeeds. Each failing step returns False at once, leaving
    ''' errore as filled by the callee or by this method. No transaction wraps the steps, so tables
    ''' and fields added before a failure stay in the database. Sistema is updated in place:
    ''' connection string, file name, paths, storage settings and CN. NomeUtente and PasswordUtente
    ''' are used only when inserting the default local user and the version row. ForzaControllo
    ''' makes the full upgrade pass run even when the stored version already matches.
    ''' </summary>
    Public Function CreaDataBaseBase(ByRef Sistema As CSistema, ByVal NomeUtente As String, ByVal PasswordUtente As String, ByVal PasswordInChiaro As Boolean, ByRef errore As CPocketSell.CErrore, Optional ByVal ForzaControllo As Boolean = False) As Boolean

        ' Clear any earlier error so a True result never carries a stale code or message from a
        ' previous call.
        errore.Reset()

        ' Without a system name neither the file name nor the file-storage folder can be derived.
        ' The method fails with E020 and a translated message before touching the disk or the
        ' connection.
        If Sistema.NomeSistema = "" Then
            errore.CodiceErrore = "E020"
            errore.MessaggioErrore = NT.TR("NONAMEDATABASE")
            Return False
        End If

        ' Any exception from file copying, folder creation, opening the connection or running SQL
        ' falls to the single handler at the end and becomes error E0212.
        Try

            ' AggiornaDb decides whether the many guarded upgrade blocks below run. It starts
            ' False and is switched on by a new database, by a newly added column or table, by
            ' ForzaControllo, or by a version mismatch in so_dbversion.
            Dim AggiornaDb As Boolean = False
            ' DataBaseNuovo records that the connection string was built during this call.
            ' Together with Sistema.Cloud it decides whether the older desktop and mobile tables
            ' are created.
            Dim DataBaseNuovo As Boolean = False

            ' An empty connection string marks a system that has never been set up. A non-empty
            ' string skips this whole block and relies on Sistema already carrying TipoDB,
            ' PercorsoDataBase and the storage settings from an earlier run.
            If Sistema.StringaDataBase = "" Then

                DataBaseNuovo = True
                AggiornaDb = True

                'CREO IL NOME DEL FILE
                Sistema.NomeFile = NT.CreaNomeSistema(Sistema.NomeSistema)

                ' All three branches build the same Jet OLEDB string; they differ only in how the
                ' database folder is written into it.
                If DebugMode = False Then
                    Sistema.StringaDataBase = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & NT.PercorsoDataBase & Sistema.NomeFile & ".mdb;Persist Security Info=False;Jet OLEDB:Database Password=DB_PASSWORD_PLACEHOLDER"
                Else
                    ' In debug mode, when the program path contains the **VOLUME** token, the
                    ' program's volume prefix in the database path is swapped for that token. This
                    ' keeps the stored string independent of the volume. The token is replaced
                    ' back with NT.VolumeProgramma just before the connection is opened.
                    If InStr(NT.PercorsoProgramma, "**VOLUME**") > 0 Then
                        Sistema.StringaDataBase = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Replace(NT.PercorsoDataBase, NT.VolumeProgramma, "**VOLUME**") & Sistema.NomeFile & ".mdb;Persist Security Info=False;Jet OLEDB:Database Password=DB_PASSWORD_PLACEHOLDER"
                    Else
                        Sistema.StringaDataBase = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & NT.PercorsoDataBase & Sistema.NomeFile & ".mdb;Persist Security Info=False;Jet OLEDB:Database Password=DB_PASSWORD_PLACEHOLDER"
                    End If

                End If

                ' Only Access is set up here. The template copy and NT.EstraiPercorsoDBAcces both
                ' depend on this type.
                Sistema.TipoDB = TipoDataBase.Access

                ' The file path is read back out of the finished connection string, so
                ' PercorsoDataBase always matches the Data Source part. In debug mode it can
                ' therefore still hold the **VOLUME** token.
                Sistema.PercorsoDataBase = NT.EstraiPercorsoDBAcces(Sistema.StringaDataBase)

                ' The four file-handling settings are copied from the global NT defaults once, at
                ' creation time. Later calls keep whatever the system already stores.
                Sistema.SalvaFileInDB = NT.SalvaFileInDB
                Sistema.ScaricaFileSubito = NT.ScaricaFileSubito
                Sistema.DimensioneThumb = NT.DimensioneThumb
                Sistema.CreaThumb = NT.CreaThumb

                ' A folder for saved files is needed only when files are kept on disk rather than
                ' inside the database.
                If Sistema.SalvaFileInDB = False Then

                    ' "*" means "no standard folder". A configured standard folder that does not
                    ' exist is downgraded to "*" on NT itself. This affects every later use of
                    ' NT.PercorsoFileStandard, not only this system.
                    If NT.PercorsoFileStandard <> "*" Then
                        If System.IO.Directory.Exists(NT.PercorsoFileStandard) = False Then
                            NT.PercorsoFileStandard = "*"
                        End If
                    End If

                    ' With a usable standard folder, files go to a subfolder named after the
                    ' system. For example, a standard folder C:\Files and system Shop give
                    ' C:\Files\Shop. The subfolder is created if absent.
                    If NT.PercorsoFileStandard <> "*" Then

                        If System.IO.Directory.Exists(NT.PercorsoFileStandard + "\" + Sistema.NomeSistema) = False Then
                            System.IO.Directory.CreateDirectory(NT.PercorsoFileStandard + "\" + Sistema.NomeSistema)
                        End If

                        Sistema.PercorsoSalvataggioFile = NT.PercorsoFileStandard + "\" + Sistema.NomeSistema
                    Else

                        ' Otherwise the system's subfolder sits beside the database files.
                        ' NT.PercorsoDataBase is concatenated without a separator, so it is
                        ' expected to end with a backslash, unlike the standard-folder branch.
                        If System.IO.Directory.Exists(NT.PercorsoDataBase + Sistema.NomeSistema) = False Then
                            System.IO.Directory.CreateDirectory(NT.PercorsoDataBase + Sistema.NomeSistema)
                        End If

                        Sistema.PercorsoSalvataggioFile = NT.PercorsoDataBase + Sistema.NomeSistema
                    End If

                End If

            End If

            ' The database file is created by copying the template DUMMY.mdb from the program's
            ' Data folder. This happens whether the system is new or its file was removed. Both
            ' conditions are evaluated because the operator is And, not AndAlso.
            If System.IO.File.Exists(Sistema.PercorsoDataBase) = False And Sistema.TipoDB = TipoDataBase.Access Then

                ' File.Copy throws if the template is missing or the target folder does not exist;
                ' the handler below reports that as E0212.
                System.IO.File.Copy(NT.PercorsoProgramma + "Data\DUMMY.mdb", Sistema.PercorsoDataBase)

            End If

            ' The null check guarantees that CN.State can be read on the next line.
            If IsNothing(Sistema.CN) Then
                Sistema.CN = New OleDbConnection
            End If

            ' Any connection not currently open, including a fresh one, is replaced by a new
            ' OleDbConnection. An already open CN is reused untouched, so its connection string is
            ' not refreshed from StringaDataBase.
            If Sistema.CN.State <> ConnectionState.Open Then
                Sistema.CN = New OleDbConnection
                ' This reverses the debug-mode substitution: the **VOLUME** token becomes the
                ' actual program volume before the string reaches the provider.
                Sistema.CN.ConnectionString = Replace(Sistema.StringaDataBase, "**VOLUME**", NT.VolumeProgramma)

                ' The log lines surround Open so that a hang or failure while opening can be
                ' located from the error log outside debug mode.
                If DebugMode = False Then
                    ScriviErrorLog("** APRO CN " + Sistema.PercorsoDataBase)
                End If

                Sistema.CN.Open()

                If DebugMode = False Then
                    ScriviErrorLog("** APERTO CN " + Sistema.PercorsoDataBase)
                End If

            End If

            Dim SQL As String = ""

            ' so_tables, so_fields and so_users are created with explicit DDL instead of
            ' CreaTabella. Their column sets differ from the common layout used elsewhere, and
            ' so_fields receives the per-field metadata that the later SQL updates edit.
            If EsisteTabella("so_tables", Sistema) = False Then
                SQL = "CREATE TABLE so_tables (" &
                "gguid VARCHAR(40) Not NULL Default '' PRIMARY KEY, " &
                "tid DOUBLE NOT NULL DEFAULT 0," &
                "eli INTEGER NOT NULL DEFAULT 0," &
                "arc INTEGER NOT NULL DEFAULT 0," &
                "ut VARCHAR(255) NOT NULL DEFAULT '' , " &
                "displayable DOUBLE NOT NULL DEFAULT 0," &
                "eliminable DOUBLE NOT NULL DEFAULT 0," &
                "editable DOUBLE NOT NULL DEFAULT 0 , " &
                "tablename TEXT NOT NULL DEFAULT ''," &
                "syncyes DOUBLE NOT NULL DEFAULT 0," &
                "syncsel DOUBLE NOT NULL DEFAULT 0," &
                "[param] TEXT NOT NULL DEFAULT ''," &
                "expressions TEXT NOT NULL DEFAULT ''," &
                "tablelabel TEXT NOT NULL DEFAULT ''," &
                "newlabel TEXT NOT NULL DEFAULT '', " &
                "ind INTEGER NOT NULL DEFAULT 0," &
                "lgroup TEXT NOT NULL DEFAULT '')"

                ' The third argument of EseguiSQL is an identifying code for the statement; "90",
                ' "91" and "92" tag the three core tables.
                If Sistema.EseguiSQL(SQL, errore, "90") = False Then
                    Return False
                End If

                ' Each core table gets an index named nindex_<table> on gguid, in addition to its
                ' primary key.
                If CreaIndice(Sistema, "nindex_so_tables", "so_tables", "gguid", errore) = False Then
                    Return False
                End If

            End If

            ' so_fields holds one row per table and field, keyed by tablename and fieldname. The
            ' so_counters block later updates display flags and widths here.
            If EsisteTabella("so_fields", Sistema) = False Then
                SQL = "CREATE TABLE so_fields(" &
                "gguid VARCHAR(40) NOT NULL DEFAULT '' PRIMARY KEY, " &
                "tid DOUBLE NOT NULL DEFAULT 0," &
                "eli INTEGER NOT NULL DEFAULT 0," &
                "arc INTEGER NOT NULL DEFAULT 0," &
                "ut VARCHAR(255) NOT NULL DEFAULT '' , " &
                "displayable DOUBLE NOT NULL DEFAULT 0," &
                "eliminable DOUBLE NOT NULL DEFAULT 0," &
                "editable DOUBLE NOT NULL DEFAULT 0 , " &
                "tablename TEXT NOT NULL DEFAULT '', " &
                "fieldname TEXT NOT NULL DEFAULT '', " &
                "fieldlabel TEXT NOT NULL DEFAULT '', " &
                "fieldtype INTEGER NOT NULL DEFAULT 0, " &
                "viewcolumn INTEGER NOT NULL DEFAULT 0, " &
                "columnwidth DOUBLE NOT NULL DEFAULT 0, " &
                "obligatory INTEGER NOT NULL DEFAULT 0, " &
                "[param] TEXT NOT NULL DEFAULT '', " &
                "ofsystem INTEGER NOT NULL DEFAULT 0, " &
                "expression TEXT NOT NULL DEFAULT '', " &
                "style TEXT NOT NULL DEFAULT '', " &
                "panel TEXT NOT NULL DEFAULT '', " &
                "panelindex INTEGER NOT NULL DEFAULT 0, " &
                "fieldlabel2 TEXT NOT NULL DEFAULT '', " &
                "ind INTEGER NOT NULL DEFAULT 0, " &
                "columnindex INTEGER NOT NULL DEFAULT 0)"

                If Sistema.EseguiSQL(SQL, errore, "91") = False Then
                    Return False
                End If

                If CreaIndice(Sistema, "nindex_so_fields", "so_fields", "gguid", errore) = False Then
                    Return False
                End If

            End If

            ' so_users keeps password_hash. After an upgrade pass those hashes are copied into
            ' so_localusers through the gguidp link.
            If EsisteTabella("so_users", Sistema) = False Then
                SQL = "CREATE TABLE so_users(" &
                "gguid VARCHAR(40) NOT NULL DEFAULT '' PRIMARY KEY, " &
                "tid DOUBLE NOT NULL DEFAULT 0," &
                "eli INTEGER NOT NULL DEFAULT 0," &
                "arc INTEGER NOT NULL DEFAULT 0," &
                "ut VARCHAR(255) NOT NULL DEFAULT '' , " &
                "[username] TEXT NOT NULL DEFAULT '', " &
                "[password_hash] TEXT NOT NULL DEFAULT '', " &
                "[param] TEXT NOT NULL DEFAULT '', " &
                "categories DOUBLE NOT NULL DEFAULT 0," &
                "[admin] INTEGER NOT NULL DEFAULT 0," &
                "id INTEGER NOT NULL DEFAULT 0, " &
                "ind INTEGER NOT NULL DEFAULT 0)"

                If Sistema.EseguiSQL(SQL, errore, "92") = False Then
                    Return False
                End If

                If CreaIndice(Sistema, "nindex_so_users", "so_users", "gguid", errore) = False Then
                    Return False
                End If

            End If

            ' TABELLA SYNCBOX
            If EsisteTabella("lo_syncbox", Sistema) = False Then

                SQL = "CREATE TABLE lo_syncbox(" &
                "tablename TEXT NOT NULL DEFAULT ''," &
                "gguid TEXT NOT NULL DEFAULT '', " &
                "typeoperation INTEGER NOT NULL DEFAULT 0)"

                If Sistema.EseguiSQL(SQL, errore, "104") = False Then
                    Return False
                End If
            End If

            ' Databases created before the lgroup column existed get it added here. The schema
            ' change also switches AggiornaDb on, so the full upgrade pass runs in the same call.
            If EsisteCampo("so_tables", "lgroup", Sistema) = False Then
                SQL = "ALTER TABLE so_tables ADD lgroup TEXT NOT NULL DEFAULT ''"
                ' The ALTER statement reuses code "90", the code of so_tables creation, so both
                ' failures report the same code.
                If Sistema.EseguiSQL(SQL, errore, "90") = False Then
                    Return False
                End If
                AggiornaDb = True
            End If

            ' TABELLE NUOVE DI SO

            ' TABELLA SO_CATEGORIES
            If EsisteTabella("so_categories", Sistema) = False Then
                ' The fourth argument True is passed to every CreaTabella call here except the one
                ' for info.
                If CreaTabella("so_categories", Sistema, errore, True) = False Then
                    Return False
                End If
            End If
            ' The two so_categories fields are passed to SalvaCampo on every call, outside any
            ' AggiornaDb guard, whether or not the table was just created.
            If SalvaCampo(New CCampo("categoryname", "so_categories", TipoCampo.Testo), Sistema, errore) = False Then
                Return False
            End If
            If SalvaCampo(New CCampo("bitwiseindex", "so_categories", TipoCampo.NumeroInteroBIG), Sistema, errore) = False Then
                Return False
            End If

            ' TABELLA SO_DASHBOARD
            If EsisteTabella("so_dashboard", Sistema) = False Then

                ' so_dashboard fields are saved only when the table is created in this call.
                ' Creating it sets AggiornaDb, so an older database that lacks it gets the full
                ' upgrade pass.
                If CreaTabella("so_dashboard", Sistema, errore, True) = False Then
                    Return False
                End If

                If SalvaCampo(New CCampo("username", "so_dashboard", TipoCampo.Testo), Sistema, errore) = False Then
                    Return False
                End If

                If SalvaCampo(New CCampo("param", "so_dashboard", TipoCampo.Testo), Sistema, errore) = False Then
                    Return False
                End If

                AggiornaDb = True

            End If

            ' Forcing the check here means every guarded block below runs even if so_dbversion
            ' already holds the current version.
            If ForzaControllo = True Then
                AggiornaDb = True
            End If

            ' TABELLA so_scriptslua
            If EsisteTabella("so_scriptslua", Sistema) = False Then

                If CreaTabella("so_scriptslua", Sistema, errore, True) = False Then
                    Return False
                End If

                If SalvaCampo(New CCampo("scriptname", "so_scriptslua", TipoCampo.Testo), Sistema, errore) = False Then
                    Return False
                End If

                If SalvaCampo(New CCampo("tablename", "so_scriptslua", TipoCampo.Testo), Sistema, errore) = False Then
                    Return False
                End If

                If SalvaCampo(New CCampo("scriptbody", "so_scriptslua", TipoCampo.Testo), Sistema, errore) = False Then
                    Return False
                End If

                ' CCampo is built with two argument orders in this method: name, table, type here,
                ' and type, table, name, label in later blocks. Keep the order matching the
                ' constructor being used.
                If SalvaCampo(New CCampo("scriptenable", "so_scriptslua", TipoCampo.NumeroInteroBIG), Sistema, errore) = False Then
                    Return False
                End If

                If SalvaCampo(New CCampo("scriptclient", "so_scriptslua", TipoCampo.NumeroInteroBIG), Sistema, errore) = False Then
                    Return False
                End If

                If SalvaCampo(New CCampo("scripttype", "so_scriptslua", TipoCampo.NumeroIntero), Sistema, errore) = False Then
                    Return False
                End If

            End If

            ' TABELLE VECCHIE DI SO

            Dim DeskandMobile As Boolean = True

            ' A brand new cloud database skips all the older tables, including so_dbversion, so no
            ' version row is written for it. Example: DataBaseNuovo True and Cloud True give
            ' False; an existing cloud database keeps True.
            If DataBaseNuovo = True And Sistema.Cloud = True Then
                DeskandMobile = False
            End If

            ' ForzaControllo restores the older tables even for a new cloud database.
            If ForzaControllo = True Then
                DeskandMobile = True
            End If

            If DeskandMobile = True Then

                ' TABELLA SO_DBVERSION
                If EsisteTabella("so_dbversion", Sistema) = False Then

                    If CreaTabella("so_dbversion", Sistema, errore, True) = False Then
                        Return False
                    End If

                    ' This call passes three extra False arguments to SalvaCampo, unlike every
                    ' other field in this method.
                    If SalvaCampo(New CCampo("dbversion", "so_dbversion", TipoCampo.Testo), Sistema, errore, False, False, False) = False Then
                        Return False
                    End If

                    ' A freshly created version table is empty, so the upgrade pass must run and
                    ' finish by inserting the first version row.
                    AggiornaDb = True

                Else

                    ' The row with the highest tid is taken as the current version, because each
                    ' upgrade appends a row instead of updating one.
                    Dim TD As DataTable = Sistema.Tabella("SELECT dbversion FROM so_dbversion ORDER BY TID DESC")

                    ' An empty table counts as out of date.
                    If TD.Rows.Count = 0 Then
                        AggiornaDb = True
                    Else
                        If TD.Rows(0)("dbversion") <> My.Application.Info.Version.ToString Then
                            AggiornaDb = True
                        End If
                    End If

                    TD = Nothing

                End If

                ' From here on, each table gets its own AggiornaDb block. The table is created if
                ' missing, then every listed field goes through SalvaCampo, so fields added to an
                ' existing table in a newer release are handled too.
                If AggiornaDb = True Then
                    ' TABELLA SO_FORMS
                    If EsisteTabella("so_forms", Sistema) = False Then
                        If CreaTabella("so_forms", Sistema, errore, True) = False Then
                            Return False
                        End If
                    End If

                    ' The so_forms fields mix BIG integers, plain integers, text and a check
                    ' field. The TipoCampo passed here is the type SalvaCampo receives for each
                    ' column.
                    If SalvaCampo(New CCampo("displayable", "so_forms", TipoCampo.NumeroInteroBIG), Sistema, errore) = False Then
                        Return False
                    End If

                    If SalvaCampo(New CCampo("clienttype", "so_forms", TipoCampo.NumeroInteroBIG), Sistema, errore) = False Then
                        Return False
                    End If

                    If SalvaCampo(New CCampo("tablename", "so_forms", TipoCampo.Testo), Sistema, errore) = False Then
                        Return False
                    End If

                    If SalvaCampo(New CCampo("param", "so_forms", TipoCampo.Testo), Sistema, errore) = False Then
                        Return False
                    End If

                    If SalvaCampo(New CCampo("formlabel", "so_forms", TipoCampo.Testo), Sistema, errore) = False Then
                        Return False
                    End If

                    If SalvaCampo(New CCampo("formtype", "so_forms", TipoCampo.NumeroIntero), Sistema, errore) = False Then
                        Return False
                    End If

                    If SalvaCampo(New CCampo("formgroup", "so_forms", TipoCampo.Testo), Sistema, errore) = False Then
                        Return False
                    End If

                    If SalvaCampo(New CCampo("formicon", "so_forms", TipoCampo.NumeroIntero), Sistema, errore) = False Then
                        Return False
                    End If

                    If SalvaCampo(New CCampo("barbutton", "so_forms", TipoCampo.Check), Sistema, errore) = False Then
                        Return False
                    End If

                End If

                If AggiornaDb = True Then

                    ' TABELLA SO_LISTS
                    If EsisteTabella("so_lists", Sistema) = False Then
                        If CreaTabella("so_lists", Sistema, errore, True) = False Then
                            Return False
                        End If
                    End If

                    ' so_lists stores name and value pairs as two text fields.
                    If SalvaCampo(New CCampo("listname", "so_lists", TipoCampo.Testo), Sistema, errore) = False Then
                        Return False
                    End If
                    If SalvaCampo(New CCampo("listvalue", "so_lists", TipoCampo.Testo), Sistema, errore) = False Then
                        Return False
                    End If

                End If

                If AggiornaDb = True Then
                    ' TABELLA SO_ALLOCATORS
                    If EsisteTabella("so_allocators", Sistema) = False Then
                        If CreaTabella("so_allocators", Sistema, errore, True) = False Then
                            Return False
                        End If
                    End If
                    ' so_allocators mirrors so_lists with allocatorname and allocatorvalue.
                    If SalvaCampo(New CCampo("allocatorname", "so_allocators", TipoCampo.Testo), Sistema, errore) = False Then
                        Return False
                    End If
                    If SalvaCampo(New CCampo("allocatorvalue", "so_allocators", TipoCampo.Testo), Sistema, errore) = False Then
                        Return False
                    End If
                End If

                If AggiornaDb = True Then

                    ' so_scripts has the same field names as so_scriptslua, but scriptenable is a
                    ' plain integer here and there is no scriptclient field.
                    If EsisteTabella("so_scripts", Sistema) = False Then
                        If CreaTabella("so_scripts", Sistema, errore, True) = False Then
                            Return False
                        End If
                    End If

                    If SalvaCampo(New CCampo("scriptname", "so_scripts", TipoCampo.Testo), Sistema, errore) = False Then
                        Return False
                    End If

                    If SalvaCampo(New CCampo("tablename", "so_scripts", TipoCampo.Testo), Sistema, errore) = False Then
                        Return False
                    End If

                    If SalvaCampo(New CCampo("scriptbody", "so_scripts", TipoCampo.Testo), Sistema, errore) = False Then
                        Return False
                    End If

                    If SalvaCampo(New CCampo("scriptenable", "so_scripts", TipoCampo.NumeroIntero), Sistema, errore) = False Then
                        Return False
                    End If

                    If SalvaCampo(New CCampo("scripttype", "so_scripts", TipoCampo.NumeroIntero), Sistema, errore) = False Then
                        Return False
                    End If

                End If

                If AggiornaDb = True Then

                    ' TABELLA SO_GRIDUSERS
                    If EsisteTabella("so_gridusers", Sistema) = False Then
                        If CreaTabella("so_gridusers", Sistema, errore, True) = False Then
                            Return False
                        End If
                    End If

                    ' This block uses the four-argument CCampo form, which also carries a display
                    ' label, such as "Nome Tabella" for tablename.
                    If SalvaCampo(New CCampo(TipoCampo.NumeroInteroBIG, "so_gridusers", "id", "id"), Sistema, errore) = False Then
                        Return False
                    End If

                    If SalvaCampo(New CCampo(TipoCampo.Testo, "so_gridusers", "tablename", "Nome Tabella"), Sistema, errore) = False Then
                        Return False
                    End If

                    If SalvaCampo(New CCampo(TipoCampo.Testo, "so_gridusers", "param", "parametri"), Sistema, errore) = False Then
                        Return False
                    End If

                End If

                ' crea_so_localusers runs before anything reads or writes so_localusers, both the
                ' seeding below and the password copy after it.
                If AggiornaDb = True Then

                    If crea_so_localusers(Sistema, errore) = False Then
                        Return False
                    End If

                    ' A default user is seeded only for non-cloud systems. The user is added only
                    ' when so_localusers has no rows at all, so repeated upgrade passes never
                    ' create duplicates.
                    If Sistema.Cloud = False Then

                        If Sistema.Tabella("SELECT gguid FROM so_localusers").Rows.Count = 0 Then

                            ' The column list is built as a run of "name," pieces. The Mid call
                            ' then drops the last comma and closes the bracket; for example
                            ' "...[categories]," becomes "...[categories])".
                            SQL = "INSERT INTO so_localusers("
                            SQL += "gguid,"
                            SQL += "tid,"
                            SQL += "eli,"
                            SQL += "arc,"
                            SQL += "ut,"
                            SQL += "uta,"
                            SQL += "exp,"
                            SQL += "gguidp,"
                            SQL += "ind,"
                            SQL += "[username],"
                            SQL += "optionsbase,"
                            SQL += "optionsadmin,"
                            SQL += "[param],"
                            SQL += "usermail,"
                            SQL += "color,"
                            SQL += "id,"
                            SQL += "tap,"
                            SQL += "dsp,"
                            SQL += "dsc,"
                            SQL += "dsq1,"
                            SQL += "dsq2,"
                            SQL += "utc,"
                            SQL += "tidc,"
                            SQL += "password_hash,"
                            SQL += "usercloud,"
                            SQL += "[admin],"
                            SQL += "[categories],"

                            SQL = Mid(SQL, 1, Len(SQL) - 1) + ")"

                            ' Values follow the column order exactly, 27 in all: gguid, tid, eli,
                            ' arc, ut, uta, exp, gguidp, ind, username, optionsbase, optionsadmin,
                            ' param, usermail, color, id, tap, dsp, dsc, dsq1, dsq2, utc, tidc,
                            ' password_hash, usercloud, admin, categories. Adding a column means
                            ' adding its value at the same position.
                            SQL += " VALUES('" & Guid.NewGuid.ToString & "',"

                            ' NT.NTID supplies tid here and tidc further down. It is inserted
                            ' unquoted, so it must render as a number.
                            SQL += NT.NTID & ","

                            SQL += "0,"
                            SQL += "0,"

                            ' The user name is written into ut, username and utc, each passed
                            ' through NT.CONVAP before it is wrapped in quotes.
                            SQL += "'" & NT.CONVAP(NomeUtente) & "',"

                            SQL += "'',"
                            SQL += "'',"
                            SQL += "'',"
                            SQL += "0,"
                            SQL += "'" & NT.CONVAP(NomeUtente) & "',"
                            SQL += "1,"
                            SQL += "1,"
                            ' param starts as the empty JSON-style object "{}" instead of an empty
                            ' string, and color starts at -1.
                            SQL += "'{}',"
                            SQL += "'',"
                            SQL += "-1,"

                            ' The account id comes from Sistema.Settaggi when it is present;
                            ' otherwise 0 is stored.
                            If Not IsNothing(Sistema.Settaggi) Then
                                SQL += Sistema.Settaggi.IdAccount & ","
                            Else
                                SQL += "0,"
                            End If

                            SQL += "'',"
                            SQL += "'',"
                            SQL += "'',"
                            SQL += "0,"
                            SQL += "0,"
                            SQL += "'" & NT.CONVAP(NomeUtente) & "',"
                            SQL += NT.NTID & ","
                            ' A plain-text password is first turned into the stored form by
                            ' NT.ConvertiPassWordPHP. A value the caller has already converted is
                            ' stored as given.
                            If PasswordInChiaro = True Then
                                SQL += "'" & NT.CONVAP(NT.ConvertiPassWordPHP(PasswordUtente)) & "',"
                            Else
                                SQL += "'" & NT.CONVAP(PasswordUtente) & "',"
                            End If
                            If Sistema.Cloud = False Then
                                SQL += "0,"
                            Else
                                SQL += "1,"
                            End If
                            ' admin and categories are both set to 1 for the seeded user. The
                            ' final Mid then replaces the trailing comma with the closing bracket.
                            SQL += "1,"
                            SQL += "1,"
                            SQL = Mid(SQL, 1, Len(SQL) - 1) + ")"
                            If Sistema.EseguiSQL(SQL, errore, "99") = False Then
                                Return False
                            End If

                        End If

                    End If

                End If

                ' Every so_users row copies its password_hash onto the so_localusers rows whose
                ' gguidp equals that user's gguid. Local users with no matching so_users row keep
                ' their own hash. Any single failing update stops the method with False.
                If AggiornaDb = True Then
                    Dim Tabellina As DataTable = Sistema.Tabella("SELECT * from so_users")
                    For Each R As DataRow In Tabellina.Rows
                        If Sistema.EseguiSQL("UPDATE so_localusers SET password_hash='" & NT.CONVAP(R("password_hash")) & "' WHERE gguidp='" & R("gguid") & "'", errore, "97") = False Then
                            Return False
                        End If
                    Next
                End If

                If AggiornaDb = True Then

                    ' ro_settings records whether so_settings was created in this call.
                    Dim ro_settings As Boolean = False

                    If EsisteTabella("so_settings", Sistema) = False Then
                        If CreaTabella("so_settings", Sistema, errore, True) = False Then
                            Return False
                        End If

                        ro_settings = True
                    End If

                    ' so_settings has a single text field, param, which is saved even when the
                    ' table already existed.
                    If SalvaCampo(New CCampo("param", "so_settings", TipoCampo.Testo), Sistema, errore) = False Then
                        Return False
                    End If

                End If

                If AggiornaDb = True Then
                    ' TABELLA SO_MY
                    If EsisteTabella("so_my", Sistema) = False Then
                        If CreaTabella("so_my", Sistema, errore, True) = False Then
                            Return False
                        End If
                    End If

                    If SalvaCampo(New CCampo("url", "so_my", TipoCampo.Testo), Sistema, errore) = False Then
                        Return False
                    End If

                    If SalvaCampo(New CCampo("name", "so_my", TipoCampo.Testo), Sistema, errore) = False Then
                        Return False
                    End If

                    If SalvaCampo(New CCampo("seed", "so_my", TipoCampo.Testo), Sistema, errore) = False Then
                        Return False
                    End If

                    If SalvaCampo(New CCampo("released", "so_my", TipoCampo.Check), Sistema, errore) = False Then
                        Return False
                    End If

                    If SalvaCampo(New CCampo("system", "so_my", TipoCampo.Testo), Sistema, errore) = False Then
                        Return False
                    End If

                    If SalvaCampo(New CCampo("product_code", "so_my", TipoCampo.Testo), Sistema, errore) = False Then
                        Return False
                    End If

                    If SalvaCampo(New CCampo("installed", "so_my", TipoCampo.Check), Sistema, errore) = False Then
                        Return False
                    End If

                    If SalvaCampo(New CCampo("updated", "so_my", TipoCampo.Check), Sistema, errore) = False Then
                        Return False
                    End If

                    If SalvaCampo(New CCampo("type", "so_my", TipoCampo.NumeroIntero), Sistema, errore) = False Then
                        Return False
                    End If

                    If SalvaCampo(New CCampo("used", "so_my", TipoCampo.Check), Sistema, errore) = False Then
                        Return False
                    End If
                End If

                ' so_counters fields are saved first, because the so_fields rows updated below are
                ' the ones describing these fields.
                If AggiornaDb = True Then

                    ' TABELLA SO_COUNTERS
                    If EsisteTabella("so_counters", Sistema) = False Then
                        If CreaTabella("so_counters", Sistema, errore, True) = False Then
                            Return False
                        End If
                    End If

                    If SalvaCampo(New CCampo("tidserver", "so_counters", TipoCampo.NumeroInteroBIG), Sistema, errore) = False Then
                        Return False
                    End If

                    If SalvaCampo(New CCampo("countervalue", "so_counters", TipoCampo.NumeroIntero), Sistema, errore) = False Then
                        Return False
                    End If

                    If SalvaCampo(New CCampo("countermask", "so_counters", TipoCampo.Testo), Sistema, errore) = False Then
                        Return False
                    End If

                    If SalvaCampo(New CCampo("counterlabel", "so_counters", TipoCampo.Testo), Sistema, errore) = False Then
                        Return False
                    End If

                    ' These three updates make countervalue, countermask and counterlabel visible
                    ' and editable in columns 200 wide. They run on every upgrade pass, so manual
                    ' changes to these so_fields rows are overwritten. Codes 101 to 103 tell which
                    ' update failed.
                    If Sistema.EseguiSQL("UPDATE so_fields SET displayable=1,editable=1,viewcolumn=1,columnwidth=200 WHERE tablename='so_counters' AND fieldname='countervalue'", errore, "101") = False Then
                        Return False
                    End If

                    If Sistema.EseguiSQL("UPDATE so_fields SET displayable=1,editable=1,viewcolumn=1,columnwidth=200 WHERE tablename='so_counters' AND fieldname='countermask'", errore, "102") = False Then
                        Return False
                    End If

                    If Sistema.EseguiSQL("UPDATE so_fields SET displayable=1,editable=1,viewcolumn=1,columnwidth=200 WHERE tablename='so_counters' AND fieldname='counterlabel'", errore, "103") = False Then
                        Return False
                    End If

                End If

                If AggiornaDb = True Then
                    ' TABELLA SO_COSTANT
                    If EsisteTabella("so_constant", Sistema) = False Then
                        If CreaTabella("so_constant", Sistema, errore, True) = False Then
                            Return False
                        End If
                    End If

                    ' so_constant holds description, key and value text, with Italian display
                    ' labels.
                    If SalvaCampo(New CCampo(TipoCampo.Testo, "so_constant", "constantdescription", "Descrizione"), Sistema, errore) = False Then
                        Return False
                    End If

                    If SalvaCampo(New CCampo(TipoCampo.Testo, "so_constant", "constantkey", "Chiave"), Sistema, errore) = False Then
                        Return False
                    End If

                    If SalvaCampo(New CCampo(TipoCampo.Testo, "so_constant", "constantvalue", "Valore"), Sistema, errore) = False Then
                        Return False
                    End If

                End If

                If AggiornaDb = True Then

                    ' TABELLA SO_ARCHIVES
                    If EsisteTabella("so_archives", Sistema) = False Then
                        If CreaTabella("so_archives", Sistema, errore, True) = False Then
                            Return False
                        End If
                    End If
                    ' so_archives links a table name to an archive index and name.
                    If SalvaCampo(New CCampo(TipoCampo.Testo, "so_archives", "tablename", "Nome Tabella"), Sistema, errore) = False Then
                        Return False
                    End If
                    If SalvaCampo(New CCampo(TipoCampo.NumeroIntero, "so_archives", "arcindex", "Indice Archivio"), Sistema, errore) = False Then
                        Return False
                    End If
                    If SalvaCampo(New CCampo(TipoCampo.Testo, "so_archives", "archivename", "Nome Archivio"), Sistema, errore) = False Then
                        Return False
                    End If

                End If

                If AggiornaDb = True Then

                    ' TABELLA SO_TREES
                    If EsisteTabella("so_trees", Sistema) = False Then
                        If CreaTabella("so_trees", Sistema, errore, True) = False Then
                            Return False
                        End If
                    End If
                    ' so_trees stores a node name plus a check flag for the root node.
                    If SalvaCampo(New CCampo(TipoCampo.Testo, "so_trees", "nodename", "Nodo"), Sistema, errore) = False Then
                        Return False
                    End If
                    If SalvaCampo(New CCampo(TipoCampo.Check, "so_trees", "root", "Radice"), Sistema, errore) = False Then
                        Return False
                    End If

                End If

                If AggiornaDb = True Then

                    ' TABELLA SO_REPORTS
                    If EsisteTabella("so_reports", Sistema) = False Then
                        If CreaTabella("so_reports", Sistema, errore, True) = False Then
                            Return False
                        End If
                    End If

                    ' Besides its text and type fields, so_reports gets displayable and clienttype
                    ' as BIG integers, matching so_forms.
                    If SalvaCampo(New CCampo(TipoCampo.Testo, "so_reports", "reportname", "Nome Report"), Sistema, errore) = False Then
                        Return False
                    End If
                    If SalvaCampo(New CCampo(TipoCampo.Testo, "so_reports", "reportgroup", "Gruppo Report"), Sistema, errore) = False Then
                        Return False
                    End If
                    If SalvaCampo(New CCampo(TipoCampo.Testo, "so_reports", "reportbody", "Corpo Report"), Sistema, errore) = False Then
                        Return False
                    End If
                    If SalvaCampo(New CCampo(TipoCampo.NumeroIntero, "so_reports", "reporttype", "Tipo Report"), Sistema, errore) = False Then
                        Return False
                    End If

                    If SalvaCampo(New CCampo("displayable", "so_reports", TipoCampo.NumeroInteroBIG), Sistema, errore) = False Then
                        Return False
                    End If
                    If SalvaCampo(New CCampo("clienttype", "so_reports", TipoCampo.NumeroInteroBIG), Sistema, errore) = False Then
                        Return False
                    End If

                End If

                If AggiornaDb = True Then

                    ' TABELLA SO_PRINTS
                    If EsisteTabella("so_prints", Sistema) = False Then
                        If CreaTabella("so_prints", Sistema, errore, True) = False Then
                            Return False
                        End If
                    End If
                    ' printtype is declared as a check field, while printwindows and printmobile
                    ' are text.
                    If SalvaCampo(New CCampo(TipoCampo.Testo, "so_prints", "tablename", "Nome Tabella"), Sistema, errore) = False Then
                        Return False
                    End If
                    If SalvaCampo(New CCampo(TipoCampo.Testo, "so_prints", "printname", "Nome Stampa"), Sistema, errore) = False Then
                        Return False
                    End If
                    If SalvaCampo(New CCampo(TipoCampo.Testo, "so_prints", "printwindows", "Stampa Windows"), Sistema, errore) = False Then
                        Return False
                    End If
                    If SalvaCampo(New CCampo(TipoCampo.Testo, "so_prints", "printmobile", "Stampa Mobile"), Sistema, errore) = False Then
                        Return False
                    End If
                    If SalvaCampo(New CCampo(TipoCampo.Check, "so_prints", "printtype", "Tipo Stampa"), Sistema, errore) = False Then
                        Return False
                    End If
                    If SalvaCampo(New CCampo("displayable", "so_prints", TipoCampo.NumeroInteroBIG), Sistema, errore) = False Then
                        Return False
                    End If
                End If

                If AggiornaDb = True Then

                    ' TABELLA SO_MAILS
                    If EsisteTabella("so_mails", Sistema) = False Then
                        If CreaTabella("so_mails", Sistema, errore, True) = False Then
                            Return False
                        End If
                    End If
                    ' so_mails mirrors so_prints, without a type field.
                    If SalvaCampo(New CCampo(TipoCampo.Testo, "so_mails", "tablename", "Nome Tabella"), Sistema, errore) = False Then
                        Return False
                    End If
                    If SalvaCampo(New CCampo(TipoCampo.Testo, "so_mails", "mailname", "Nome Mail"), Sistema, errore) = False Then
                        Return False
                    End If
                    If SalvaCampo(New CCampo(TipoCampo.Testo, "so_mails", "mailwindows", "Mail Windows"), Sistema, errore) = False Then
                        Return False
                    End If
                    If SalvaCampo(New CCampo(TipoCampo.Testo, "so_mails", "mailmobile", "Mail Mobile"), Sistema, errore) = False Then
                        Return False
                    End If
                    If SalvaCampo(New CCampo("displayable", "so_mails", TipoCampo.NumeroInteroBIG), Sistema, errore) = False Then
                        Return False
                    End If

                End If

                If AggiornaDb = True Then

                    ' TABELLA SO_SCHEMES
                    If EsisteTabella("so_schemes", Sistema) = False Then
                        If CreaTabella("so_schemes", Sistema, errore, True) = False Then
                            Return False
                        End If
                    End If
                    ' so_schemes and so_schemesmo share tablename, schemename and schemetable;
                    ' only so_schemesmo also has schemetype.
                    If SalvaCampo(New CCampo(TipoCampo.Testo, "so_schemes", "tablename", "Nome Tabella"), Sistema, errore) = False Then
                        Return False
                    End If
                    If SalvaCampo(New CCampo(TipoCampo.Testo, "so_schemes", "schemename", "Nome Schema"), Sistema, errore) = False Then
                        Return False
                    End If
                    If SalvaCampo(New CCampo(TipoCampo.Testo, "so_schemes", "schemetable", "Schema"), Sistema, errore) = False Then
                        Return False
                    End If

                    If SalvaCampo(New CCampo("displayable", "so_schemes", TipoCampo.NumeroInteroBIG), Sistema, errore) = False Then
                        Return False
                    End If

                End If

                If AggiornaDb = True Then

                    ' TABELLA SO_SCHEMESMO
                    If EsisteTabella("so_schemesmo", Sistema) = False Then
                        If CreaTabella("so_schemesmo", Sistema, errore, True) = False Then
                            Return False
                        End If
                    End If

                    If SalvaCampo(New CCampo(TipoCampo.Testo, "so_schemesmo", "tablename", "Nome Tabella"), Sistema, errore) = False Then
                        Return False
                    End If
                    If SalvaCampo(New CCampo(TipoCampo.Testo, "so_schemesmo", "schemename", "Nome Schema"), Sistema, errore) = False Then
                        Return False
                    End If
                    If SalvaCampo(New CCampo(TipoCampo.Testo, "so_schemesmo", "schemetable", "Schema"), Sistema, errore) = False Then
                        Return False
                    End If

                    If SalvaCampo(New CCampo("displayable", "so_schemesmo", TipoCampo.NumeroInteroBIG), Sistema, errore) = False Then
                        Return False
                    End If

                    If SalvaCampo(New CCampo("displayable", "so_schemesmo", TipoCampo.NumeroInteroBIG), Sistema, errore) = False Then
                        Return False
                    End If

                    If SalvaCampo(New CCampo("schemetype", "so_schemesmo", TipoCampo.NumeroIntero), Sistema, errore) = False Then
                        Return False
                    End If

                End If

                If AggiornaDb = True Then

                    ' TABELLA SO_TEMPIMPORT
                    If EsisteTabella("so_tempimport", Sistema) = False Then
                        If CreaTabella("so_tempimport", Sistema, errore, True) = False Then
                            Return False
                        End If
                    End If

                    If SalvaCampo(New CCampo(TipoCampo.Testo, "so_tempimport", "timpdescription", "Descrizione"), Sistema, errore) = False Then
                        Return False
                    End If

                    If SalvaCampo(New CCampo(TipoCampo.Testo, "so_tempimport", "param", "Parametri"), Sistema, errore) = False Then
                        Return False
                    End If

                End If

                If AggiornaDb = True Then

                    ' TABELLA SO_NOTIFICATIONS
                    If EsisteTabella("so_notifications", Sistema) = False Then
                        If CreaTabella("so_notifications", Sistema, errore, True) = False Then
                            Return False
                        End If
                    End If

                    If SalvaCampo(New CCampo(TipoCampo.Testo, "so_notifications", "notificationtitle", "Titolo"), Sistema, errore) = False Then
                        Return False
                    End If

                    If SalvaCampo(New CCampo(TipoCampo.Testo, "so_notifications", "notificationdescription", "Descrizione"), Sistema, errore) = False Then
                        Return False
                    End If

                    If SalvaCampo(New CCampo(TipoCampo.Testo, "so_notifications", "ttitle", "Template titolo"), Sistema, errore) = False Then
                        Return False
                    End If

                    If SalvaCampo(New CCampo(TipoCampo.Testo, "so_notifications", "tdescription", "Template descrizione"), Sistema, errore) = False Then
                        Return False
                    End If

                    ' The param label is taken from the translation table through NT.TR, while the
                    ' other labels in this block are literal strings.
                    If SalvaCampo(New CCampo(TipoCampo.Testo, "so_notifications", "param", NT.TR("PARAMETER")), Sistema, errore) = False Then
                        Return False
                    End If

                    ' noticedate, date, dateb and datestop are date fields; fielddate is text.
                    If SalvaCampo(New CCampo(TipoCampo.Data, "so_notifications", "noticedate", "Data Avviso"), Sistema, errore) = False Then
                        Return False
                    End If

                    If SalvaCampo(New CCampo(TipoCampo.NumeroIntero, "so_notifications", "notificationtype", "Tipo"), Sistema, errore) = False Then
                        Return False
                    End If

                    If SalvaCampo(New CCampo(TipoCampo.Check, "so_notifications", "read", "Letto"), Sistema, errore) = False Then
                        Return False
                    End If
                    If SalvaCampo(New CCampo(TipoCampo.NumeroIntero, "so_notifications", "repeat", "ripeti"), Sistema, errore) = False Then
                        Return False
                    End If

                    If SalvaCampo(New CCampo(TipoCampo.Data, "so_notifications", "date", "data"), Sistema, errore) = False Then
                        Return False
                    End If

                    If SalvaCampo(New CCampo(TipoCampo.Testo, "so_notifications", "fielddate", "fielddate"), Sistema, errore) = False Then
                        Return False
                    End If

                    If SalvaCampo(New CCampo(TipoCampo.Data, "so_notifications", "dateb", "datab"), Sistema, errore) = False Then
                        Return False
                    End If

                    If SalvaCampo(New CCampo(TipoCampo.Data, "so_notifications", "datestop", "datestop"), Sistema, errore) = False Then
                        Return False
                    End If

                    If SalvaCampo(New CCampo(TipoCampo.NumeroIntero, "so_notifications", "remindertype", "remindertype"), Sistema, errore) = False Then
                        Return False
                    End If

                End If

                If AggiornaDb = True Then

                    ' TABELLA INFO
                    If EsisteTabella("info", Sistema) = False Then
                        ' info is the only table here created without the fourth CreaTabella
                        ' argument, and no fields are added to it in this method.
                        If CreaTabella("info", Sistema, errore) = False Then
                            Return False
                        End If
                    End If

                End If

            End If

            ' TABELLE NUOVE DI LO

            If EsisteTabella("so_notifications", Sistema) Then

                ' notificationsystem is checked on every call, outside the version gate. It runs
                ' only when so_notifications exists, so a new cloud database, which skips the
                ' older tables, also skips this field.
                If SalvaCampo(New CCampo(TipoCampo.Testo, "so_notifications", "notificationsystem", "Sistema"), Sistema, errore) = False Then
                    Return False
                End If

            End If

            ' The lo_ tables are built with direct DDL and given their columns only at creation,
            ' as the comment below explains. A column added to one of them later would never reach
            ' an existing database through this block.
            If AggiornaDb = True Then

                ' NUOVI DATABASE VELOCI LO_

                ' se creo una tabella solo se non esiste e i campi su tabella solo su creazione, in quanto si presume che saranno presenti e
                ' non li riaggiorno per velocizzare la procedura e non occupare spazio eccessivo su database

                ' TABELLA lO_SETTINGS
                If EsisteTabella("lo_settings", Sistema) = False Then

                    SQL = "CREATE TABLE lo_settings(" &
                    "gguid VARCHAR(40) NOT NULL DEFAULT '' PRIMARY KEY, " &
                    "tid DOUBLE NOT NULL DEFAULT 0," &
                    "[param] TEXT NOT NULL DEFAULT ''," &
                    "ut VARCHAR(255) NOT NULL DEFAULT '')"

                    ' lo_settings reuses statement code "104", the same code as lo_syncbox, so the
                    ' code alone does not tell these two failures apart.
                    If Sistema.EseguiSQL(SQL, errore, "104") = False Then
                        Return False
                    End If

                    If CreaIndice(Sistema, "nindex_lo_settings", "lo_settings", "gguid", errore) = False Then
                        Return False
                    End If

                End If

                ' TABELLA lO_CLEANBOX
                If EsisteTabella("lo_cleanbox", Sistema) = False Then

                    ' lo_cleanbox and lo_cleanfile both point at a row of another table through
                    ' tablename plus gguidrif. lo_cleanfile adds a type column.
                    SQL = "CREATE TABLE lo_cleanbox(" &
                    "gguid VARCHAR(40) NOT NULL DEFAULT '' PRIMARY KEY, " &
                    "tid DOUBLE NOT NULL DEFAULT 0," &
                    "uta TEXT NOT NULL DEFAULT ''," &
                    "ut VARCHAR(255) NOT NULL DEFAULT ''," &
                    "arc INTEGER NOT NULL DEFAULT 0," &
                    "tablename TEXT NOT NULL DEFAULT ''," &
                    "gguidrif CHAR(40) NOT NULL DEFAULT '')"

                    If Sistema.EseguiSQL(SQL, errore, "105") = False Then
                        Return False
                    End If

                    If CreaIndice(Sistema, "nindex_lo_cleanbox", "lo_cleanbox", "gguid", errore) = False Then
                        Return False
                    End If

                End If

                ' TABELLA lO_CLEANFILE
                If EsisteTabella("lo_cleanfile", Sistema) = False Then

                    SQL = "CREATE TABLE lo_cleanfile(" &
                    "gguid VARCHAR(40) NOT NULL DEFAULT '' PRIMARY KEY, " &
                    "tid DOUBLE NOT NULL DEFAULT 0," &
                    "uta TEXT NOT NULL DEFAULT ''," &
                    "ut VARCHAR(255) NOT NULL DEFAULT ''," &
                    "arc INTEGER NOT NULL DEFAULT 0," &
                    "tablename TEXT NOT NULL DEFAULT ''," &
                    "gguidrif CHAR(40) NOT NULL DEFAULT ''," &
                    "type INTEGER NOT NULL DEFAULT 0)"

                    If Sistema.EseguiSQL(SQL, errore, "106") = False Then
                        Return False
                    End If

                    If CreaIndice(Sistema, "nindex_lo_cleanfile", "lo_cleanfile", "gguid", errore) = False Then
                        Return False
                    End If

                End If

                ' TABELLA lO_FILE
                If EsisteTabella("lo_file", Sistema) = False Then

                    ' lo_file keeps file content in the OLEOBJECT column [file], together with its
                    ' file name and the owning row given by tablename and gguidrif.
                    SQL = "CREATE TABLE lo_file(" &
                    "gguid VARCHAR(40) NOT NULL DEFAULT '' PRIMARY KEY, " &
                    "tid DOUBLE NOT NULL DEFAULT 0," &
                    "uta TEXT NOT NULL DEFAULT ''," &
                    "ut VARCHAR(255) NOT NULL DEFAULT ''," &
                    "arc INTEGER NOT NULL DEFAULT 0," &
                    "tablename TEXT NOT NULL DEFAULT ''," &
                    "gguidrif CHAR(40) NOT NULL DEFAULT ''," &
                    "[type] INTEGER NOT NULL DEFAULT 0," &
                    "[file] OLEOBJECT," &
                    "filename TEXT NOT NULL DEFAULT '')"

                    If Sistema.EseguiSQL(SQL, errore, "107") = False Then
                        Return False
                    End If

                    If CreaIndice(Sistema, "nindex_lo_file", "lo_file", "gguid", errore) = False Then
                        Return False
                    End If

                End If

            End If

            ' informo di database aggiornato, salvo num di versione
            If AggiornaDb = True And DeskandMobile = True Then

                SQL = "INSERT INTO so_dbversion("
                SQL += "gguid,"
                SQL += "tid,"
                SQL += "eli,"
                SQL += "arc,"
                SQL += "ut,"
                SQL += "uta,"
                SQL += "exp,"
                SQL += "gguidp,"
                SQL += "ind,"
                SQL += "tap,"
                SQL += "dsp,"
                SQL += "dsc,"
                SQL += "dsq1,"
                SQL += "dsq2,"
                SQL += "dbversion,"

                ' The same trailing-comma trim as the user insert. The 15 values that follow match
                ' the 15 columns in order, ending with the running application version in
                ' dbversion.
                SQL = Mid(SQL, 1, Len(SQL) - 1) + ")"

                SQL += " VALUES('" & Guid.NewGuid.ToString & "',"

                SQL += NT.NTID & ","

                SQL += "0,"
                SQL += "0,"

                SQL += "'" & NT.CONVAP(NomeUtente) & "',"

                SQL += "'',"
                SQL += "'',"
                SQL += "'',"
                SQL += "0,"
                SQL += "'',"
                SQL += "'',"
                SQL += "'',"
                SQL += "0,"
                SQL += "0,"

                ' The version string is written last; the next call compares this value against
                ' the running application.
                SQL += "'" & My.Application.Info.Version.ToString & "',"

                SQL = Mid(SQL, 1, Len(SQL) - 1) + ")"
                If Sistema.EseguiSQL(SQL, errore, "109") = False Then
                    Return False
                End If

            End If

            ' The specific checks run on every successful call, whether or not the upgrade pass
            ' ran. Their failure makes the whole method return False.
            If ControllaDataBaseSpecifico(Sistema, errore) = False Then
                Return False
            End If

        Catch ex As Exception
            ' Every unexpected exception is reported under the single code E0212 with the
            ' exception text as the message, so the failing step must be found from that message.
            errore.CodiceErrore = "E0212"
            errore.MessaggioErrore = ex.Message
            Return False
        End Try

        Return True

    End Function

End Class
