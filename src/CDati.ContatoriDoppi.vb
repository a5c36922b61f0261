' Finds repeated counter values and repeated values in non-duplicable fields, and works out which
' table and gguid a SQL statement touched so that it can be recorded for synchronisation.
' ControlloTotaleContatoriDoppi reads field definitions from so_fields and counts each counter
' value per table, or per year when a date field is linked. For every value that occurs more than
' once it builds a warning listing the records, using TrovaTabellaPadreDaGGUIDP to point child
' records at their parent. ControllaValoriDoppiDettaglio and ControlloSingolaRigaDoppiContatori
' check one record before it is saved, and ignore rows that carry the record's own gguid.
' SalvainSyncBOX parses an insert, update or delete statement, with DividiValori splitting insert
' values, and hands the result to another SalvainSyncBOX overload.
Imports System
Imports System.CodeDom
Imports System.Data.SqlClient
Imports DevExpress.Utils
Imports DevExpress.XtraEditors
Imports System.IO
Imports System.Linq.Expressions
Imports System.Net.NetworkInformation
Imports System.Runtime.Remoting
Imports System.Text.RegularExpressions
Imports System.Windows.Forms
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports DevExpress.Export.Xl
Imports DevExpress.CodeParser
Imports DevExpress.XtraEditors.DXErrorProvider
Imports DevExpress.XtraSpreadsheet.Model
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.Compression
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports System.Data

Partial Friend Class CDati

    ''' <summary>
    ''' Queries every table in Sistema.ElencoTabelle whose name does not start with "so_" for a row
    ''' with the given gguid, and returns the first matching table name in lower case. The order of
    ''' the dictionary's keys decides which table wins if more than one matches. Returns "" when no
    ''' table has the gguid. Returns Nothing, with code E027 set, when a query throws.
    ''' </summary>
    Public Function TrovaTabellaPadreDaGGUIDP(ByVal Sistema As CSistema, ByVal GGUIDPadre As String, ByRef errore As CPocketSell.CErrore) As String
        Dim tabellaok As String = ""
        errore.Reset()
        Try
            Dim rk As Dictionary(Of String, Double) = Sistema.ElencoTabelle
            For Each k As String In rk.Keys
                If Mid(k, 1, 3) <> "so_" Then
                    Dim D1 As DataTable = Sistema.Tabella("Select gguid FROM " & k & " WHERE gguid='" & Replace(GGUIDPadre, "'", "''") & "'")
                    If D1.Rows.Count > 0 Then
                        D1.Dispose()
                        Return LCase(k)
                    End If
                End If
            Next
        Catch ex As Exception
            errore.CodiceErrore = "E027"
            errore.MessaggioErrore = ex.Message
            ' Nothing rather than "" lets callers tell a failed lookup apart from a gguid that was
            ' simply not found; ControlloTotaleContatoriDoppi relies on this.
            Return Nothing
        End Try
        Return tabellaok

    End Function


    ''' <summary>
    ''' Returns one warning for each counter value, or counter value and year, that is held by more
    ''' than one undeleted row. Returns an empty list when no field qualifies. Returns Nothing with
    ''' E028 on an exception, and also returns Nothing when a parent lookup fails.
    ''' </summary>
    Public Function ControlloTotaleContatoriDoppi(
                                                  ByVal Sistema As CSistema,
                                                  ByRef errore As CPocketSell.CErrore
                                                  ) As List(Of CAvvisoProgramma)
        Dim Ritorno As New List(Of CAvvisoProgramma)
        errore.Reset()
        Try
            ' Rows of fieldtype 15 are the counters to check. Rows of fieldtype 18 are only
            ' candidates for the date field that a counter may name.
            Dim Dt As DataTable = Sistema.Tabella("Select * FROM so_fields WHERE (fieldtype=15 or fieldtype=18) AND eli=0")
            If Dt.Rows.Count = 0 Then
                Dt.Dispose()
                Return Ritorno
            End If

            Dim Controlli As New List(Of Object())
            ' Caches one CTabellaDB per lower-cased table name, so each table's definition is
            ' built at most once during the scan.
            Dim ElencoTabelle As New Dictionary(Of String, CTabellaDB)
            For Each r As DataRow In Dt.Rows
                If r("fieldtype") = 15 Then
                    If Not ElencoTabelle.ContainsKey(LCase(r("tablename"))) Then
                        ElencoTabelle.Add(LCase(r("tablename")), CreaCTabellaDB(NT.Sistema, r("tablename")))
                    End If
                    ' Counters are checked only in tables whose Visualizzabile value passes
                    ' NT.NPER; all other tables are skipped.
                    If NT.NPER(ElencoTabelle(LCase(r("tablename"))).Visualizzabile) Then
                        Dim cam1 As CCampo = CreaCCampo(r)
                        Dim Cam2 As CCampo = Nothing
                        ' The cmpdata parameter names the date field. The lower-cased name of a
                        ' type 18 field in the same table must equal NT.NPAR of that parameter. If
                        ' several fields match, the last one wins. If none matches, Cam2 stays
                        ' Nothing and the counter is checked across all years.
                        If cam1.Parametri.ContainsKey("cmpdata") AndAlso cam1.Parametri("cmpdata").ToString <> "" Then
                            Dim param As String = NT.NPAR(cam1.Parametri("cmpdata"))

                            For Each r2 As DataRow In Dt.Rows
                                If r2.RowState <> DataRowState.Deleted AndAlso (r2("fieldtype") = 18 And LCase(r2("tablename")) = LCase(r("tablename")) And LCase(r2("fieldname")) = param) Then
                                    Cam2 = CreaCCampo(r2)
                                End If
                            Next
                        End If
                        Controlli.Add({cam1, Cam2})
                    End If
                End If
            Next
            If Controlli.Count = 0 Then
                Return Ritorno
            End If
            ' Each entry holds the counter field, the date field or Nothing, the repeat count, the
            ' counter value and, when a date field exists, the year.
            Dim NewControlli As New List(Of Object())
            'In controlli ho le tabelle che hanno un contatore su più righe
            For Each c() As Object In Controlli
                Dim cam1 As CCampo = c(0)
                Dim cam2 As CCampo = c(1)
                If Not IsNothing(cam2) Then
                    ' Both SQL forms group by eli as well. Access filters eli=0 in HAVING and the
                    ' other databases filter it in WHERE, so the rows returned are the same.
                    If Sistema.TipoDB = TipoDataBase.Access Then
                        Dt = Sistema.Tabella("SELECT Count(" & cam1.NomeCampo & ") AS T," & cam1.NomeCampo & ", Year(" & cam2.NomeCampo & ") AS D, eli FROM " & cam1.NomeTabella & " GROUP BY " & cam1.NomeCampo & ", YEAR(" & cam2.NomeCampo & "), eli HAVING eli=0 ORDER BY Count(" & cam1.NomeCampo & ") DESC")
                    Else
                        Dt = Sistema.Tabella("SELECT Count(" & cam1.NomeCampo & ") AS T," & cam1.NomeCampo & ", Year(" & cam2.NomeCampo & ") AS D, eli FROM " & cam1.NomeTabella & " WHERE eli=0 GROUP BY " & cam1.NomeCampo & ", YEAR(" & cam2.NomeCampo & "), eli ORDER BY Count(" & cam1.NomeCampo & ") DESC")
                    End If

                    If Dt.Rows.Count > 0 Then
                        For Each R As DataRow In Dt.Rows
                            ' Rows come sorted by count in descending order, so the first count of
                            ' 1 means every remaining value is unique. For example, counts 3, 2,
                            ' 1, 1 add two entries.
                            If R("T") = 1 Then
                                Exit For
                            End If
                            ' D is DBNull for rows whose date is empty; the next loop turns that
                            ' case into an IS NULL filter.
                            NewControlli.Add({cam1, cam2, R("T"), R(cam1.NomeCampo), R("D")})
                        Next
                    End If
                Else
                    If Sistema.TipoDB = TipoDataBase.Access Then
                        Dt = Sistema.Tabella("SELECT Count(" & cam1.NomeCampo & ") AS T, " & cam1.NomeCampo & ", eli FROM " & cam1.NomeTabella & " GROUP BY " & cam1.NomeCampo & ", eli HAVING eli=0 ORDER BY Count(" & cam1.NomeCampo & ") DESC")
                    Else
                        Dt = Sistema.Tabella("SELECT Count(" & cam1.NomeCampo & ") AS T, " & cam1.NomeCampo & ", eli FROM " & cam1.NomeTabella & " WHERE eli=0 GROUP BY " & cam1.NomeCampo & ", eli ORDER BY Count(" & cam1.NomeCampo & ") DESC")
                    End If
                    If Dt.Rows.Count > 0 Then
                        For Each R As DataRow In Dt.Rows
                            If R("T") = 1 Then
                                Exit For
                            End If
                            NewControlli.Add({cam1, Nothing, R("T"), R(cam1.NomeCampo)})
                        Next
                    End If

                End If
            Next
            Dim CC As New List(Of Object())
            For Each c() As Object In NewControlli
                Dim cam1 As CCampo = c(0)

                'Cerco i record doppi
                Dim FiltroAnno As String = ""
                ' Only entries that have a date field carry a fifth element, so c(4) is read only
                ' inside this branch.
                If Not IsNothing(c(1)) Then
                    Dim cam2 As CCampo = c(1)
                    If IsDBNull(c(4)) Then
                        FiltroAnno = " and " & cam2.NomeCampo & " IS NULL"
                    Else
                        FiltroAnno = " and Year(" & cam2.NomeCampo & ")=" & CInt(c(4)).ToString
                    End If
                End If
                ' Reads back every row that shares the duplicated value, limited to the same year
                ' when a date field exists, to get its gguid and gguidp. The value is compared as
                ' quoted text, with apostrophes doubled.
                Dt = Sistema.Tabella("SELECT gguid,gguidp,eli," & cam1.NomeCampo & " FROM " & cam1.NomeTabella & " WHERE " & cam1.NomeCampo & "='" & Replace(c(3).ToString, "'", "''") & "' and eli=0" & FiltroAnno)
                If Dt.Rows.Count > 0 Then
                    ' One warning is built for each duplicated value, or value-and-year pair. Its
                    ' "records" list names every row involved.
                    Dim ACodice As New CAvvisoProgramma
                    ACodice.Tipo = CAvvisoProgramma.TipoNodifica.ContatoriDoppi
                    ACodice.Descrizione = NT.TR("FINDDOUBLECOUNTER!")
                    ACodice.Livello = CAvvisoProgramma.LivelloNotifica.Errore
                    ACodice.GGUIDUtente = NT.Sistema.GGUIDUtente
                    ACodice.Parametri = New Dictionary(Of String, Object)
                    Dim Lista As New List(Of Object)
                    For Each R As DataRow In Dt.Rows
                        If R.RowState <> DataRowState.Deleted Then
                            ' A row that has a parent is reported as its parent record rather than
                            ' as the row itself.
                            If R("gguidp") <> "" Then
                                Dim tabellapadre As String = TrovaTabellaPadreDaGGUIDP(Sistema, R("gguidp"), errore)
                                ' A failed lookup leaves E027 in errore. The method then returns
                                ' Nothing and discards any warnings already built.
                                If IsNothing(tabellapadre) Then
                                    Return Nothing
                                End If
                                ' When no table holds the parent gguid, the row is left out of the
                                ' list.
                                If tabellapadre <> "" Then
                                    If Not ElencoTabelle.ContainsKey(tabellapadre) Then
                                        ElencoTabelle.Add(LCase(tabellapadre), CreaCTabellaDB(Sistema, tabellapadre))
                                    End If
                                    Dim p As New Dictionary(Of String, Object)
                                    p.Add("tablename", tabellapadre)
                                    p.Add("gguid", R("gguidp"))
                                    Lista.Add(p)
                                End If

                            Else
                                If Not ElencoTabelle.ContainsKey(LCase(cam1.NomeTabella)) Then
                                    ElencoTabelle.Add(LCase(cam1.NomeTabella), CreaCTabellaDB(Sistema, cam1.NomeTabella))
                                End If
                                Dim p As New Dictionary(Of String, Object)
                                p.Add("tablename", cam1.NomeTabella)
                                p.Add("gguid", R("gguid"))
                                Lista.Add(p)
                            End If
                        End If
                    Next
                    ACodice.Parametri.Add("records", Lista)
                    Ritorno.Add(ACodice)

                End If


            Next

        Catch ex As Exception
            ' Any exception during the scan discards the partial result and reports E028.
            errore.CodiceErrore = "E028"
            errore.MessaggioErrore = ex.Message
            Return Nothing
        End Try
        Return Ritorno


    End Function

    ''' <summary>
    ''' For each field in CampiNONDuplicabili that has a value, looks for undeleted rows holding the
    ''' same value. Returns False, with a message naming the field label and the value, if any such
    ''' row has a different gguid. Returns True when no conflict is found, and False with E029 on an
    ''' exception.
    ''' </summary>
    Public Function ControllaValoriDoppiDettaglio(ByVal Sistema As CSistema, ByVal Dettaglio As IDettaglio, ByRef errore As CPocketSell.CErrore) As Boolean
        errore.Reset()
        Try
            'da lasciare la gestione in SQL aiuta i database grossi
            For Each k As String In Dettaglio.CampiNONDuplicabili
                ' Empty values are never checked, so any number of records may leave a
                ' non-duplicable field blank.
                If Dettaglio.ElencoCampi(k)(NT.Dett) <> "" Then
                    Dim dt As DataTable = Sistema.Tabella("SELECT gguid," & "[" & k & "]" & " FROM " & Dettaglio.NomeTabella & " WHERE eli=0 AND [" & k & "]='" & NT.CONVAP(Dettaglio.ElencoCampi(k)(NT.Dett)) & "'")
                    If dt.Rows.Count > 0 Then
                        ' Each returned row is compared with the record's own gguid.
                        For Each dr As DataRow In dt.Rows
                            ' The record's own row is skipped, so saving an existing record again
                            ' does not report it as a duplicate of itself.
                            If dr("gguid") <> Dettaglio.ElencoCampi("gguid")(NT.Dett) Then
                                ' Only the message is set here; CodiceErrore keeps the value it
                                ' had after Reset.
                                errore.MessaggioErrore = NT.TR("FINDDOUBLEVALUE!") & "(" & NT.TRD(Dettaglio.ElencoCampi(k).EtichettaCampo) & " = " & Dettaglio.ElencoCampi(k)(NT.Dett) & ")"
                                Return False
                            End If
                        Next
                    End If
                End If
            Next
        Catch ex As Exception
            errore.CodiceErrore = "E029"
            errore.MessaggioErrore = ex.Message
            Return False
        End Try
        Return True

    End Function


    ''' <summary>
    ''' La funzione controlla se il valore del contatore è già usato da un altro record (nello stesso anno se è indicato il campo data)
    ''' </summary>
    ''' <returns>False se il contatore è già presente</returns>
    Public Function ControlloSingolaRigaDoppiContatori(
                                                  ByVal Sistema As CSistema,
                                                  ByVal GGUIDRiferimento As String,
                                                  ByVal ValoreCampo As String,
                                                  ByVal Campo As CCampoControllo,
                                                  ByVal ValoreCampoData As Date,
                                                  ByVal CampoData As CCampoControllo,
                                                  ByRef errore As CPocketSell.CErrore
                                                  ) As Boolean

        ' Any exception sets errore and the function then returns False.
        Try


            ' Without a date field, any other undeleted row with the same value counts as a
            ' duplicate. With a date field, only a row dated in the same year counts.
            If IsNothing(CampoData) Then


                ' The value is compared as text with apostrophes doubled, and only undeleted rows
                ' are read.
                Dim Dt As DataTable = Sistema.Tabella("Select gguid," & Campo.NomeCampo & " FROM " & Campo.NomeTabella & " WHERE " & Campo.NomeCampo & "='" & Replace(ValoreCampo, "'", "''") & "' AND eli=0")
                If Dt.Rows.Count > 0 Then
                    For Each r As DataRow In Dt.Rows
                        If r("gguid") <> GGUIDRiferimento Then
                            errore.CodiceErrore = "EDOP"
                            errore.MessaggioErrore = NT.TR("EXISTCOUNTER")
                            Return False
                        End If
                    Next
                End If
                Dt.Dispose()

            Else
                Dim Dt As DataTable = Sistema.Tabella("Select gguid," & Campo.NomeCampo & "," & CampoData.NomeCampo & " FROM " & Campo.NomeTabella & " WHERE " & Campo.NomeCampo & "='" & Replace(ValoreCampo, "'", "''") & "' AND eli=0")
                If Dt.Rows.Count > 0 Then
                    For Each r As DataRow In Dt.Rows
                        If r("gguid") <> GGUIDRiferimento Then
                            ' A row whose date is empty blocks the value whatever the year.
                            If IsDBNull(r(CampoData.NomeCampo)) = True Or IsDBNull(ValoreCampoData) = True Then
                                errore.CodiceErrore = "EDOP"
                                errore.MessaggioErrore = NT.TR("EXISTCOUNTER")
                                Return False
                            End If
                            Dim data1 As Date = r(CampoData.NomeCampo)

                            ' For example, another row with the same counter and a date in the
                            ' same year as ValoreCampoData gives False with EDOP. The same counter
                            ' in a different year is accepted.
                            If data1.Year = ValoreCampoData.Year Then
                                errore.CodiceErrore = "EDOP"
                                errore.MessaggioErrore = NT.TR("EXISTCOUNTER")
                                Return False
                            End If
                        End If
                    Next
                End If
                Dt.Dispose()
            End If


        Catch ex As Exception
            ' Only the message is set on an exception, and the value is still rejected.
            errore.MessaggioErrore = ex.Message
            Return False
        End Try


        Return True

    End Function

    ''' <summary>
    ''' Parametri("state") must be an array of objects, each with "statename" and "mov". Returns
    ''' "mov" from the first object whose name matches case-insensitively, or an empty array when
    ''' none matches.
    ''' </summary>
    Public Function EstraiMovimentazione(ByVal Parametri As Dictionary(Of String, Object), ByVal NomeStato As String) As JArray

        Dim state As JArray = Parametri("state")
        Dim Ritorno As New JArray
        For Each s As JObject In state
            If UCase(s("statename").ToString) = UCase(NomeStato) Then
                Return s("mov")
            End If
        Next
        Return Ritorno

    End Function
    ''' <summary>
    ''' Works out the table and gguid that the statement affects, and the kind of change (0 for
    ''' insert or update, 1 for delete). It then calls the other overload unless the table is
    ''' excluded. Any exception, including one from that overload, is swallowed, so the caller is
    ''' never told of a failure.
    ''' </summary>
    Public Sub SalvainSyncBOX(ByVal Sistema As CSistema, ByVal StringaSQL As String)

        Try
            ' Only these exact upper-case spellings are lowered, but every occurrence is,
            ' including any inside values. The keyword searches, splits and the regex below depend
            ' on the lower-case forms.
            StringaSQL = Replace(StringaSQL, "GGUID", "gguid")
            StringaSQL = Replace(StringaSQL, "UPDATE", "update")
            StringaSQL = Replace(StringaSQL, "DELETE FROM", "delete from")
            StringaSQL = Replace(StringaSQL, "INSERT INTO", "insert into")
            StringaSQL = Replace(StringaSQL, "VALUES", "values")

            Dim tabella As String = ""
            Dim GGUID As String = ""
            ' When none of the three keywords is found, Tipo stays -1 and tabella and GGUID stay
            ' empty.
            Dim Tipo As Integer = -1  '0=Insert/Update 1=Delete
            Dim Types As Boolean = False
            '###############################################################
            'Ricavo la tabella e il GGUID
            If InStr(StringaSQL, "insert into") > 0 Then
                ' Insert is tested first, then update, then delete, so the first keyword found
                ' anywhere in the text decides the branch.
                Tipo = 0
                For Each p As String In Split(StringaSQL, " ")
                    If Types And p <> "" Then
                        ' The table is the first non-empty token after "into", cut at "(". For
                        ' example, "insert into t(gguid,nome) values(...)" gives the token
                        ' "t(gguid,nome)" and so the table "t".
                        tabella = Trim(Split(p, "(")(0))
                        Exit For
                    End If
                    If p = "into" Then
                        Types = True
                    End If
                Next

                If tabella <> "" Then
                    'Recupero il GGUID
                    Dim PrimoCampo As String = ""
                    Dim PrimoValore As String = ""
                    Dim posgguid As Integer
                    Dim nparentesi As Boolean = False
                    Dim nparentesidue As Boolean = False
                    ' Walks the statement one character at a time. Text inside the first
                    ' parenthesised group goes to PrimoCampo. Text inside any later group is
                    ' appended to PrimoValore. For example, "(gguid,nome) values ('a','b')" gives
                    ' "gguid,nome" and "'a','b'".
                    For Each p As String In StringaSQL
                        If p = "(" Then
                            If PrimoCampo = "" Then
                                nparentesi = True
                            Else
                                nparentesidue = True
                            End If

                        End If
                        If p = ")" Then
                            nparentesi = False
                            nparentesidue = False
                        End If
                        If nparentesi And (p <> "(" And p <> ")") Then
                            PrimoCampo &= p
                        End If
                        If nparentesidue And (p <> "(" And p <> ")") Then
                            PrimoValore &= p
                        End If
                    Next
                    'Vedo in quale posizione è il gguid
                    posgguid = -1
                    ' The gguid is looked for only when both a column list and a value list were
                    ' captured.
                    If PrimoCampo <> "" And PrimoValore <> "" Then
                        Dim vv() As String = Split(PrimoCampo, ",")
                        For p As Integer = 0 To vv.Count - 1
                            ' Surrounding spaces are ignored, but a column written with brackets
                            ' is not recognised as gguid.
                            If LCase(Trim(vv(p))) = "gguid" Then
                                posgguid = p
                                Exit For
                            End If
                        Next
                        ' The value at the same position as the gguid column is used, trimmed and
                        ' with apostrophes removed. For example, columns "nome, gguid" take the
                        ' second value. If there are fewer values than that position, the
                        ' exception is swallowed and nothing is saved.
                        If posgguid <> -1 Then
                            'Vedo il valore in posgguid
                            vv = DividiValori(PrimoValore)
                            ' Values are split on commas outside quotes, so a comma inside a
                            ' quoted value does not shift the positions.
                            GGUID = Trim(Replace(vv(posgguid), "'", ""))
                        End If
                    End If

                End If

            ElseIf InStr(StringaSQL, "update") > 0 Then
                Tipo = 0
                'recupero la tabella
                For Each p As String In Split(StringaSQL, " ")
                    If Types And p <> "" Then
                        ' The table is the first non-empty token after "update".
                        tabella = p
                        Exit For
                    End If
                    If p = "update" Then
                        Types = True
                    End If
                Next
                'Recupero il GGUID
                If tabella <> "" Then
                    ' Matches gguid, optionally in brackets, then "=" and a quoted value made only
                    ' of letters, digits and hyphens. The search starts at character 3, and only
                    ' the first match is used. A value with any other character leaves GGUID
                    ' empty.
                    Dim pattern As String = "\b\[?gguid\]?\s*=\s*['""""""]([a-zA-Z0-9\-]+)['""""]"
                    Dim regex As New Regex(pattern)
                    Dim match As Match = regex.Match(StringaSQL, 3)
                    If match.Success Then
                        GGUID = match.Groups(1).Value
                    End If
                End If

            ElseIf InStr(StringaSQL, "delete") > 0 Then
                ' For a delete, the table is the first non-empty token after "from", and the gguid
                ' is read with the same pattern as for an update.
                Tipo = 1
                'recupero la tabella
                For Each p As String In Split(StringaSQL, " ")
                    If Types And p <> "" Then
                        tabella = p
                        Exit For
                    End If
                    If p = "from" Then
                        Types = True
                    End If
                Next
                'Recupero il GGUID
                If tabella <> "" Then
                    Dim pattern As String = "\b\[?gguid\]?\s*=\s*['""""""]([a-zA-Z0-9\-]+)['""""]"
                    Dim regex As New Regex(pattern)
                    Dim match As Match = regex.Match(StringaSQL, 3)
                    If match.Success Then
                        GGUID = match.Groups(1).Value

                    End If
                End If
                '###############################################################
            End If


            'salva tutte le tabelle tranne lo_file (file di scambio), i registri lo_syncbox lo_cleanbox lo_cleanfile,
            'lo_settings e le tabelle di sistema so_tables so_fields so_users
            Dim ok As Boolean = True
            ' The exclusion checks compare exact, case-sensitive names. A table written in another
            ' case, or with brackets, is not excluded.
            If tabella = "lo_file" Then
                ok = False
            End If

            If tabella = "lo_syncbox" Then
                ok = False
            End If

            If tabella = "lo_cleanbox" Then
                ok = False
            End If

            If tabella = "lo_cleanfile" Then
                ok = False
            End If

            If tabella = "lo_settings" Then
                ok = False
            End If

            If tabella = "so_tables" Then
                ok = False
            End If
            If tabella = "so_fields" Then
                ok = False
            End If
            If tabella = "so_users" Then
                ok = False
            End If

            If ok Then
                ' The overload is called even when parsing failed. In that case tabella and GGUID
                ' are empty and Tipo may still be -1.
                SalvainSyncBOX(Sistema, tabella, GGUID, Tipo)
            End If


        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Splits on commas that are outside single quotes. Each apostrophe flips the quoted state, so
    ''' a doubled apostrophe flips it twice and leaves it unchanged. For example, "'a,b',3" gives
    ''' "'a,b'" and "3". The pieces keep their quotes and spaces.
    ''' </summary>
    Private Function DividiValori(ByVal Testo As String) As String()
        Dim Parti As New List(Of String)
        Dim Corrente As String = ""
        Dim InApici As Boolean = False
        For Each ch As Char In Testo
            If ch = "'"c Then
                InApici = Not InApici
            End If
            If ch = ","c And Not InApici Then
                Parti.Add(Corrente)
                Corrente = ""
            Else
                Corrente &= ch
            End If
        Next
        ' The text after the last comma is always added, so the result has at least one element.
        ' Empty input gives one empty string, and a trailing comma gives an empty last element.
        Parti.Add(Corrente)
        Return Parti.ToArray()
    End Function

End Class
