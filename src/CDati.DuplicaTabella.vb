' Creates user tables and copies an existing one, keeping the metadata that describes them in
' so_tables, so_fields, so_schemes, so_schemesmo and so_scriptslua in step. CreaTabella is the
' base step: it builds the physical table with the fixed system columns, indexes it and registers
' one so_tables row. DuplicaTabella calls it for the new table, then overwrites that row and
' re-adds every live field, scheme and Lua script of the source table. CreatabelleMinime creates
' so_categories (filled by CreaCategorie) and so_settings when they are missing. Every method
' returns False on failure with the details left in the ByRef errore, and stops at the first
' failing statement without undoing the steps already done.
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

Partial Friend Class CDati


    ''' <summary>
    ''' Copies the structure and metadata of NomeTabellaPadre into a new table NomeTabellaFiglio.
    ''' Source rows are copied only when they are live (eli=0). The new table receives the parent's
    ''' permissions, fields, schemes and scripts, but no data rows.
    ''' </summary>
    Public Function DuplicaTabella(Sistema As CSistema, NomeTabellaPadre As String, NomeTabellaFiglio As String, ByRef errore As CPocketSell.CErrore) As Boolean
        errore.Reset()
        Try

            ' Both names are lowercased because CreaTabella stores the lowercase name in
            ' so_tables, and the later WHERE tablename= lookups must match it.
            NomeTabellaPadre = LCase(NomeTabellaPadre)
            NomeTabellaFiglio = LCase(NomeTabellaFiglio)

            ' Without a live so_tables row for the parent, nothing is created and the method
            ' returns E252.
            Dim tbinfo As DataTable = Sistema.Tabella("SELECT * FROM so_tables WHERE tablename='" & MMain.NT.CONVAP(NomeTabellaPadre) & "' AND eli=0")
            If tbinfo.Rows.Count = 0 Then
                errore.CodiceErrore = "E252"
                errore.MessaggioErrore = MMain.NT.TR("IMPOSSIBLEINFOTABLE")
                Return False
            End If

            'CREO LA TABELLA
            If Not MMain.DB.CreaTabella(NomeTabellaFiglio, Sistema, errore) Then Return False

            Dim param As String = CType(tbinfo.Rows(0).Item("param"), String)
            Dim expressions As String = CType(tbinfo.Rows(0).Item("expressions"), String)

            ' After CreaTabella the child row carries default permissions and param {"TTYPE":0}.
            ' This statement replaces them with the parent's values and gives the row a fresh tid.
            ' The child keeps its own labels and lgroup from CreaTabella.
            Dim Sql As String = "UPDATE so_tables SET tid=" & MMain.NT.NTID & ","
            Sql += "displayable=" & tbinfo.Rows(0).Item("displayable") & ","
            Sql += "eliminable=" & tbinfo.Rows(0).Item("eliminable") & ","
            Sql += "editable=" & tbinfo.Rows(0).Item("editable") & ","
            Sql += "syncyes=" & tbinfo.Rows(0).Item("syncyes") & ","
            Sql += "syncsel=" & tbinfo.Rows(0).Item("syncsel") & ","

            Sql += "param='" & MMain.NT.CONVAP(param) & "',"
            Sql += "expressions='" & MMain.NT.CONVAP(expressions) & "',"
            Sql += "ut='" & MMain.NT.CONVAP(Sistema.NomeUtente) & "' WHERE tablename='" & MMain.NT.CONVAP(NomeTabellaFiglio) & "'"
            If Not Sistema.EseguiSQL(Sql, errore, "80") Then Return False
            ' The so_tables change is passed to SalvainSyncBOX under the key "*"+table. Fields
            ' below use the key "*table|field".
            MMain.DB.SalvainSyncBOX(Sistema, "so_tables", "*" & NomeTabellaFiglio, 0)

            Dim dtCampi As DataTable = Sistema.Tabella("SELECT * FROM so_fields WHERE tablename='" & MMain.NT.CONVAP(NomeTabellaPadre) & "' AND eli=0")
            For Each row As DataRow In dtCampi.Rows
                ' SalvaCampo creates the column from only its name and type. The UPDATE that
                ' follows copies the parent's descriptive metadata onto the new so_fields row,
                ' matching it by table and field name.
                If Not SalvaCampo(New CCampo(CType(row("fieldname"), String), NomeTabellaFiglio, CType(row("fieldtype"), TipoCampo)), Sistema, errore, False, True, False) Then Return False
                Sql = "UPDATE so_fields SET tid=" & MMain.NT.NTID() & ","
                Sql += "displayable=" & row("displayable") & ","
                Sql += "eliminable=" & row("eliminable") & ","
                Sql += "editable=" & row("editable") & ","
                Sql += "fieldlabel='" & MMain.NT.CONVAP(CType(row("fieldlabel"), String)) & "',"
                Sql += "viewcolumn=" & row("viewcolumn") & ","
                Sql += "ind=" & row("ind") & ","
                Sql += "columnwidth=" & row("columnwidth") & ","
                Sql += "obligatory=" & row("obligatory") & ","
                Sql += "param='" & MMain.NT.CONVAP(CType(row("param"), String)) & "',"
                ' ofsystem is always written as 0, so a copied field is never flagged as a system
                ' field, even when the parent's field was.
                Sql += "ofsystem=0,"
                Sql += "expression='" & MMain.NT.CONVAP(CType(row("expression"), String)) & "',"
                Sql += "style='" & MMain.NT.CONVAP(CType(row("style"), String)) & "',"
                Sql += "panel='" & MMain.NT.CONVAP(CType(row("panel"), String)) & "',"
                Sql += "panelindex=" & row("panelindex") & ","
                Sql += "fieldlabel2='" & MMain.NT.CONVAP(CType(row("fieldlabel2"), String)) & "',"

                Sql += "columnindex=" & row("columnindex") & " WHERE tablename='" & MMain.NT.CONVAP(NomeTabellaFiglio) & "' AND fieldname='" & MMain.NT.CONVAP(CType(row("fieldname"), String)) & "'"
                If Not Sistema.EseguiSQL(Sql, errore, "82") Then Return False
                MMain.DB.SalvainSyncBOX(Sistema, "so_fields", "*" & NomeTabellaFiglio & "|" & row("fieldname"), 0)
            Next

            Dim dtEventi As DataTable = Sistema.Tabella("SELECT * FROM so_schemes WHERE tablename='" & MMain.NT.CONVAP(NomeTabellaPadre) & "' AND eli=0")
            For Each row As DataRow In dtEventi.Rows


                ' Each scheme becomes a new row with a fresh GUID and tid. All bookkeeping columns
                ' are reset to empty or zero, and only schemename, schemetable and displayable are
                ' taken from the parent.
                Sql = "INSERT INTO so_schemes("
                Sql += "gguid,"
                Sql += "tid,"
                Sql += "eli,"
                Sql += "arc,"
                Sql += "ut,"
                Sql += "uta,"
                Sql += "exp,"
                Sql += "gguidp,"
                Sql += "ind,"
                Sql += "tap,"
                Sql += "dsp,"
                Sql += "dsc,"
                Sql += "dsq1,"
                Sql += "dsq2,"
                Sql += "utc,"
                Sql += "tidc,"
                Sql += "tablename,"
                Sql += "schemename,"
                Sql += "schemetable,"
                Sql += "displayable,"

                ' Every column name is appended with a trailing comma. Mid drops the last
                ' character so the column list closes cleanly. The quote opened by " VALUES('"
                ' belongs to the GUID added next.
                Sql = Mid(Sql, 1, Len(Sql) - 1) & ")"
                Sql += " VALUES('"
                Sql += System.Guid.NewGuid.ToString & "',"
                Sql += MMain.NT.NTID() & ","
                Sql += "0,"
                Sql += "0,"
                ' The ut and utc values come from the global MMain.NT.Sistema, not from the
                ' Sistema argument.
                Sql += "'" & MMain.NT.CONVAP(MMain.NT.Sistema.NomeUtente) & "',"
                Sql += "'',"
                Sql += "'',"
                Sql += "'',"
                Sql += "0,"
                Sql += "'',"
                Sql += "'',"
                Sql += "'',"
                Sql += "'0',"
                Sql += "0,"
                Sql += "'" & MMain.NT.CONVAP(MMain.NT.Sistema.NomeUtente) & "',"
                Sql += MMain.NT.NTID() & ","
                Sql += "'" & MMain.NT.CONVAP(NomeTabellaFiglio) & "',"
                Sql += "'" & MMain.NT.CONVAP(CType(row("schemename"), String)) & "',"
                'gli eventi json dicono a quale tabella appartengono
                Dim obj As Dictionary(Of String, Object) = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(CType(row("schemetable"), String))
                obj("NT") = NomeTabellaFiglio
                Sql += "'" & MMain.NT.CONVAP(JsonConvert.SerializeObject(obj)) & "',"
                Sql += row("displayable") & ","
                ' This removes the comma left after the last value before the parenthesis is
                ' closed.
                Sql = Mid(Sql, 1, Len(Sql) - 1) & ")"

                If Not Sistema.EseguiSQL(Sql, errore, "81") Then Return False


            Next

            Dim dtMoEventi As DataTable = Sistema.Tabella("SELECT * FROM so_schemesmo WHERE tablename='" & MMain.NT.CONVAP(NomeTabellaPadre) & "' AND eli=0")
            For Each row As DataRow In dtMoEventi.Rows


                Sql = "INSERT INTO so_schemesmo("
                Sql += "gguid,"
                Sql += "tid,"
                Sql += "eli,"
                Sql += "arc,"
                Sql += "ut,"
                Sql += "uta,"
                Sql += "exp,"
                Sql += "gguidp,"
                Sql += "ind,"
                Sql += "tap,"
                Sql += "dsp,"
                Sql += "dsc,"
                Sql += "dsq1,"
                Sql += "dsq2,"
                Sql += "utc,"
                Sql += "tidc,"
                Sql += "tablename,"
                Sql += "schemename,"
                Sql += "schemetable,"
                Sql += "displayable,"
                Sql += "schemetype,"

                Sql = Mid(Sql, 1, Len(Sql) - 1) & ")"
                Sql += " VALUES('"
                Sql += System.Guid.NewGuid.ToString & "',"
                Sql += MMain.NT.NTID() & ","
                Sql += "0,"
                Sql += "0,"
                Sql += "'" & MMain.NT.CONVAP(MMain.NT.Sistema.NomeUtente) & "',"
                Sql += "'',"
                Sql += "'',"
                Sql += "'',"
                Sql += "0,"
                Sql += "'',"
                Sql += "'',"
                Sql += "'',"
                Sql += "'0',"
                Sql += "0,"
                Sql += "'" & MMain.NT.CONVAP(MMain.NT.Sistema.NomeUtente) & "',"
                Sql += MMain.NT.NTID() & ","
                Sql += "'" & MMain.NT.CONVAP(NomeTabellaFiglio) & "',"
                Sql += "'" & MMain.NT.CONVAP(CType(row("schemename"), String)) & "',"
                ' schemesmo JSON must be an array. It is parsed and serialized again without
                ' change, so unlike so_schemes it keeps no reference to the child table.
                ' Formatting of the text may differ from the source.
                Dim obj As JArray = JsonConvert.DeserializeObject(Of JArray)(CType(row("schemetable"), String))
                Sql += "'" & MMain.NT.CONVAP(JsonConvert.SerializeObject(obj)) & "',"
                Sql += row("displayable") & ","
                Sql += row("schemetype") & ","

                Sql = Mid(Sql, 1, Len(Sql) - 1) & ")"

                If Not Sistema.EseguiSQL(Sql, errore, "95") Then Return False


            Next

            ' Lua scripts are copied with their name, body and flags unchanged. Only the owning
            ' table is switched to the child.
            Dim dtScriptsLua As DataTable = Sistema.Tabella("SELECT * FROM so_scriptslua WHERE tablename='" & MMain.NT.CONVAP(NomeTabellaPadre) & "' AND eli=0")
            For Each row As DataRow In dtScriptsLua.Rows


                Sql = "INSERT INTO so_scriptslua("
                Sql += "gguid,"
                Sql += "tid,"
                Sql += "eli,"
                Sql += "arc,"
                Sql += "ut,"
                Sql += "uta,"
                Sql += "exp,"
                Sql += "gguidp,"
                Sql += "ind,"
                Sql += "tap,"
                Sql += "dsp,"
                Sql += "dsc,"
                Sql += "dsq1,"
                Sql += "dsq2,"
                Sql += "utc,"
                Sql += "tidc,"
                Sql += "tablename,"
                Sql += "scriptname,"
                Sql += "scriptbody,"
                Sql += "scriptenable,"
                Sql += "scriptclient,"
                Sql += "scripttype,"

                Sql = Mid(Sql, 1, Len(Sql) - 1) & ")"
                Sql += " VALUES('"
                Sql += System.Guid.NewGuid.ToString & "',"
                Sql += MMain.NT.NTID() & ","
                Sql += "0,"
                Sql += "0,"
                Sql += "'" & MMain.NT.CONVAP(MMain.NT.Sistema.NomeUtente) & "',"
                Sql += "'',"
                Sql += "'',"
                Sql += "'',"
                Sql += "0,"
                Sql += "'',"
                Sql += "'',"
                Sql += "'',"
                Sql += "'0',"
                Sql += "0,"
                Sql += "'" & MMain.NT.CONVAP(MMain.NT.Sistema.NomeUtente) & "',"
                Sql += MMain.NT.NTID() & ","
                Sql += "'" & MMain.NT.CONVAP(NomeTabellaFiglio) & "',"
                Sql += "'" & MMain.NT.CONVAP(CType(row("scriptname"), String)) & "',"
                Sql += "'" & MMain.NT.CONVAP(CType(row("scriptbody"), String)) & "',"
                Sql += row("scriptenable") & ","
                Sql += row("scriptclient") & ","
                Sql += row("scripttype") & ","

                Sql = Mid(Sql, 1, Len(Sql) - 1) & ")"

                If Not Sistema.EseguiSQL(Sql, errore, "95CC") Then Return False
            Next

        Catch ex As Exception
            ' Any exception ends the copy with E253. This includes a JSON parse error and a NULL
            ' in a column that is cast to String. Metadata rows already written stay in place.
            errore.CodiceErrore = "E253"
            errore.MessaggioErrore = ex.Message
            Return False
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Creates the system tables so_categories and so_settings when they do not exist. A table that
    ''' already exists is left untouched.
    ''' </summary>
    Public Function CreatabelleMinime(Sistema As CSistema, ByRef errore As CPocketSell.CErrore, Optional SuperUtente As Boolean = False) As Boolean
        errore.Reset()
        Try

            'categorie
            If Not EsisteTabella("so_categories", Sistema) Then
                ' Both system tables are created with SuperUtente set to True.
                If Not CreaTabella("so_categories", Sistema, errore, True) Then Return False
                If Not SalvaCampo(New CCampo("categoryname", "so_categories", TipoCampo.Testo), Sistema, errore, True, True, True) Then Return False
                If Not SalvaCampo(New CCampo("bitwiseindex", "so_categories", TipoCampo.NumeroInteroBIG), Sistema, errore, True, True, True) Then Return False
                ' Creating the category columns here also leads CreaCategorie straight to the
                ' insert of its 32 rows.
                If Not CreaCategorie(Sistema, errore) Then Return False
            End If

            'impostazioni
            If Not EsisteTabella("so_settings", Sistema) Then
                If Not CreaTabella("so_settings", Sistema, errore, True) Then Return False
                If Not MMain.DB.SalvaCampo(New CCampo("param", "so_settings", TipoCampo.Testo), Sistema, errore, True, True, True) Then Return False

                Dim param As String
                ' param becomes a JSON object {"SEED": Sistema.Seme}, with single quotes doubled
                ' so the value fits inside the SQL literal.
                param = Replace(JsonConvert.SerializeObject(New Dictionary(Of String, String) From {
                {"SEED", Sistema.Seme}
                }), "'", "''")

                ' The single settings row gets a fixed gguid rather than a new GUID. It is
                ' inserted only right after the table has been created, so the primary key cannot
                ' clash.
                Dim Sql = "INSERT INTO so_settings (gguid,tid,ut,[param],eli,arc,uta,exp,gguidp,ind,tap,dsp,dsc,dsq1,dsq2,utc,tidc) VALUES ('" & "10000000-0000-0000-0000-000000000001" & "'," & MMain.NT.NTID() & ",'" & MMain.NT.CONVAP(Sistema.NomeUtente) & "','" & param & "',0,0,'0','','',0,'','','',0,0,'admin'," & MMain.NT.NTID() & ")"
                If Not Sistema.EseguiSQL(Sql, errore, "96SS") Then Return False

            End If

        Catch ex As Exception
            errore.CodiceErrore = "E253BB"
            errore.MessaggioErrore = ex.Message
            Return False
        End Try

        Return True
    End Function
    ''' <summary>
    ''' Creates an empty table with the standard system columns and registers it in so_tables. It
    ''' refuses forbidden names and names that already exist, returning the reason in
    ''' errore.MessaggioErrore.
    ''' </summary>
    Public Function CreaTabella(NomeTabella As String, Sistema As CSistema, ByRef errore As CPocketSell.CErrore, Optional SuperUtente As Boolean = False) As Boolean
        errore.Reset()
        Try
            ' A caller's True is kept. A False is replaced by MMain.NT.SuperU whenever a global
            ' system exists.
            If SuperUtente = False AndAlso Not IsNothing(MMain.NT.Sistema) Then SuperUtente = MMain.NT.SuperU
            NomeTabella = LCase(NomeTabella)
            ' The forbidden-name check runs on the lowercased name before hyphens are replaced.
            ' The name that gets created can therefore differ from the name that was checked.
            If MMain.NT.IsNomeVietato(NomeTabella, SuperUtente) Then
                errore.MessaggioErrore = MMain.NT.TR("ERRORCREATETABLE1")
                Return False
            End If
            ' For example, "Clienti-Nord" becomes "clienti-nord" and then "clienti_nord". The
            ' indexes are named nindex_clienti_nord and nindex2_clienti_nord.
            NomeTabella = Replace(NomeTabella, "-", "_")

            'VEDO SE ESISTE GIA' LA TABELLA 
            If EsisteTabella(NomeTabella, Sistema) Then
                errore.MessaggioErrore = MMain.NT.TR("ERRORCREATETABLE2")
                Return False
            End If

            Dim TABELLA As String = ""
            ' Live so_tables and so_fields rows left over under this name are deleted, so the
            ' registration added below is the only live one.
            If Not Sistema.EseguiSQL("DELETE FROM so_tables WHERE eli=0 AND tablename='" & MMain.NT.CONVAP(NomeTabella) & "'", errore, "84") Then Return False
            If Not Sistema.EseguiSQL("DELETE FROM so_fields WHERE eli=0 AND tablename='" & MMain.NT.CONVAP(NomeTabella) & "'", errore, "85") Then Return False

            ' Every table gets the same bookkeeping columns: gguid as the primary key, tid, eli,
            ' arc, ut, and the rest. The functions in this class that insert rows supply all of
            ' them.
            TABELLA = "CREATE TABLE " & LCase(NomeTabella) & " (gguid VARCHAR(40) NOT NULL DEFAULT '' PRIMARY KEY, tid DOUBLE NOT NULL DEFAULT 0," &
          "eli INTEGER NOT NULL DEFAULT 0,arc INTEGER NOT NULL DEFAULT 0,ut VARCHAR(255) NOT NULL DEFAULT '',uta TEXT NOT NULL DEFAULT '',exp TEXT NOT NULL DEFAULT '',gguidp VARCHAR(40) NOT NULL DEFAULT '', ind INTEGER NOT NULL DEFAULT 0,tap TEXT NOT NULL DEFAULT '',dsp TEXT NOT NULL DEFAULT '',dsc TEXT NOT NULL DEFAULT '', dsq1 SINGLE NOT NULL DEFAULT 0, dsq2 SINGLE NOT NULL DEFAULT 0,utc VARCHAR(255) NOT NULL DEFAULT '', tidc DOUBLE NOT NULL DEFAULT 0)"
            If Not Sistema.EseguiSQL(TABELLA, errore, "86", True) Then Return False

            If Not CreaIndice(Sistema, "nindex_" & LCase(NomeTabella), LCase(NomeTabella), "gguid", errore) Then Return False
            If Not CreaIndice(Sistema, "nindex2_" & LCase(NomeTabella), LCase(NomeTabella), "gguidp", errore) Then Return False

            Dim gguid As String = System.Guid.NewGuid.ToString

            ' A placeholder row is inserted with a new GUID and then filled in by an UPDATE that
            ' finds it by that GUID.
            If Not Sistema.EseguiSQL("INSERT INTO so_tables (gguid,lgroup) VALUES ('" & gguid & "','')", errore, "88", True) Then Return False

            ' The permission columns get 7 unless the name starts with "so_" or "lo_", in which
            ' case they get PermessoTotale.
            Dim PERMESSO As Double = 7

            If LCase(Mid(NomeTabella, 1, 3)) = "so_" Or LCase(Mid(NomeTabella, 1, 3)) = "lo_" Then
                PERMESSO = PermessoTotale
            End If

            TABELLA = "UPDATE so_tables SET tid=" & MMain.NT.NTID() & ","
            TABELLA += "eli=0,"
            TABELLA += "arc=0,"
            ' ind comes from RecuperaIND for so_tables and is written before the row's other
            ' values.
            TABELLA += "ind=" & MMain.DB.RecuperaIND("so_tables", Sistema) & ","
            TABELLA += "ut='" & MMain.NT.CONVAP(Sistema.NomeUtente) & "',"
            TABELLA += "eliminable=" & PERMESSO.ToString & ","
            TABELLA += "editable=" & PERMESSO.ToString & ","
            TABELLA += "displayable=" & PERMESSO.ToString & ","
            TABELLA += "syncsel=" & PERMESSO.ToString & ","
            TABELLA += "syncyes=" & PERMESSO.ToString & ","
            TABELLA += "lgroup='general',"
            TABELLA += "tablename='" & MMain.NT.CONVAP(LCase(NomeTabella)) & "',"

            Dim TTYPE As New Dictionary(Of String, Object)
            TTYPE.Add("TTYPE", 0)
            ' The table type is saved as the JSON object {"TTYPE":0}. DuplicaTabella later
            ' overwrites it with the parent's param.
            TABELLA += "[param]='" & MMain.NT.CONVAP(JsonConvert.SerializeObject(TTYPE)) & "',"
            TABELLA += "expressions='',"
            TABELLA += "newlabel='" & MMain.NT.CONVAP(MMain.NT.TR("NEW") & " " & NomeTabella) & "',"
            TABELLA += "tablelabel='" & MMain.NT.CONVAP(NomeTabella) & "'"

            TABELLA += " WHERE gguid='" & gguid & "'"
            If Not Sistema.EseguiSQL(TABELLA, errore, "108", True) Then Return False


        Catch ex As Exception
            errore.CodiceErrore = "E018"
            errore.MessaggioErrore = ex.Message
            Return False
        End Try

        Return True

    End Function

    ''' <summary>
    ''' Fills so_categories with 32 fixed category rows. If valid rows already exist, the table is
    ''' left as it is.
    ''' </summary>
    Public Function CreaCategorie(ByRef Sistema As CSistema, ByRef errore As CPocketSell.CErrore) As Boolean
        errore.Reset()
        Try

            Dim cat As DataTable = Sistema.Tabella("SELECT * FROM so_categories")
            ' When rows exist but either column is missing, both fields are added, every row is
            ' deleted and all categories are generated again. When both columns exist, the method
            ' returns True without changes.
            If cat.Rows.Count > 0 Then

                If Not cat.Columns.Contains("categoryname") Or Not cat.Columns.Contains("bitwiseindex") Then
                    If Not SalvaCampo(New CCampo("categoryname", "so_categories", TipoCampo.Testo), Sistema, errore, True, True, True) Then Return False
                    If Not SalvaCampo(New CCampo("bitwiseindex", "so_categories", TipoCampo.NumeroInteroBIG), Sistema, errore, True, True, True) Then Return False
                    If Not Sistema.EseguiSQL("DELETE FROM so_categories", errore, "89") Then Return False
                    '...e ricrea anche le categorie
                    GoTo CategorieVuote

                Else
                    cat.Dispose() : cat = Nothing : Return True
                End If


            End If
' An empty table falls through to this point directly; the column-repair case arrives through
' GoTo.
CategorieVuote:

            Dim Sql As String = ""
            Dim bitwiseindex As Double = 0
            Dim ggname As String = ""
            ' i runs from 0 to 31, giving 32 rows with ind set to i+1, that is 1 to 32.
            For i As Integer = 0 To 31

                ' The GUID ends in i padded to 12 digits, for example i=5 gives
                ' 00000000-0000-0000-0000-000000000005.
                Dim GGUID As String = "00000000-0000-0000-0000-" & Format(i, "000000000000")

                ' The first four rows are named and have bitwiseindex values 0, 1, 2 and 4. Rows
                ' from i=4 on are unnamed.
                If i = 0 Then
                    ggname = "(" & LCase((MMain.NT.TR("NOTHINGA"))) & ")"
                    bitwiseindex = 0
                ElseIf i = 1 Then
                    ggname = "(admin)"
                    bitwiseindex = 1
                ElseIf i = 2 Then
                    ggname = "(default user)"
                    bitwiseindex = 2
                ElseIf i = 3 Then
                    ggname = "(guest)"
                    bitwiseindex = 4
                Else
                    ggname = ""
                    ' bitwiseindex doubles on each step from 4 onward: i=4 gives 8, i=5 gives 16,
                    ' and i=31 gives 2^30 = 1073741824. For any i of 3 or more the value is
                    ' 2^(i-1).
                    bitwiseindex *= 2
                End If
                Sql = "INSERT INTO so_categories(gguid,tid,eli,arc,ut,uta,exp,gguidp,ind,categoryname,bitwiseindex,tap,dsp,dsc,dsq1,dsq2,utc,tidc) VALUES ('" & GGUID & "',0,0,0,'" & MMain.NT.CONVAP(Sistema.NomeUtente) & "','','',''," & (i + 1).ToString & ",'" & MMain.NT.CONVAP(ggname) & "'," & bitwiseindex.ToString & ",'','','',0,0,'',0)"

                If Not Sistema.EseguiSQL(Sql, errore, "96") Then Return False

            Next

            ' On this path the table was empty or has been regenerated. The earlier branch
            ' disposes cat itself before returning.
            cat.Dispose() : cat = Nothing

        Catch ex As Exception
            ' An exception from any SQL step or from the translation call ends in E019. Rows
            ' already inserted are kept.
            errore.CodiceErrore = "E019"
            errore.MessaggioErrore = ex.Message
            Return False
        End Try
        Return True
    End Function


End Class
