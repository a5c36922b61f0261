' Builds a dictionary snapshot of a CSistema database for synchronisation. It has a "data" section
' of general and welcome-screen settings, the table, field and user definitions, and a "sync_box"
' list of rows. EstraiDataBase opens the shared Sistema.CN connection if needed, then calls
' Estrai_SynTabelle, Estrai_SynCampi and Estrai_SynUtenti, which share one pattern. Each reads
' pending lo_syncbox entries with typeoperation 0 for its table, scans the table when VerSync is 1
' or EstraiTutto is set, strikes off entries matched by scanned rows, and then queries the
' leftover entries one by one. Each method resets the CErrore passed by reference, and on an
' exception fills in its code and message and returns Nothing, so callers stop at the first
' Nothing.
Option Explicit On
Imports System.Data.OleDb
Imports TXTextControl.Windows.Forms
Imports TXTextControl
Imports DevExpress.XtraGrid.Views.Grid
Imports Newtonsoft.Json
Imports System.Security.Cryptography
Imports DevExpress.XtraBars
Imports DevExpress.XtraBars.Navigation
Imports DevExpress.XtraRichEdit
Imports DevExpress.XtraPrintingLinks
Imports DevExpress.XtraPrinting
Imports DevExpress.Diagram.Core
Imports MoonSharp
Imports DevExpress.XtraPrinting.Native
Imports DevExpress.Data.Filtering
Imports System.Data.SqlClient
Imports System.Net.Security
Imports System.Security.Cryptography.X509Certificates
Imports Microsoft.Web.WebView2.WinForms.WebView2

Partial Friend Class CSincro
    ''' <summary>
    ''' The sync_box source depends on CopiaDati. When True, it comes from Estrai_SynBOX. When
    ''' False, it is the concatenated rows of a fixed set of so_ tables, afterwards passed through
    ''' PulisciEstrazioneDatabase. A Nothing return means errore already describes the failure,
    ''' either from a callee or as E067 from an exception raised here.
    ''' </summary>
    Public Function EstraiDataBase(Sistema As CSistema, CopiaDati As Boolean, ByRef errore As CPocketSell.CErrore) As Dictionary(Of String, Object)
        'Impostazioni
        Dim ListaObj As New Dictionary(Of String, Object)
        'Sincronizzazione delle tabelle
        Dim ListaObjSyn As List(Of Object), ListaObjSynVisibili As List(Of Object), ListaCampiObjSyn As List(Of Object)
        Dim ListaTabelleObjSyn As List(Of Object), ListaObjGenerale As List(Of Object)
        errore.Reset()
        Try
            ' The connection is created lazily and kept on Sistema, so later Sistema.Tabella calls
            ' reuse it; the "**VOLUME**" placeholder in the stored connection string is replaced
            ' with NT.VolumeProgramma before opening.
            If IsNothing(Sistema.CN) Then
                Sistema.CN = New OleDbConnection
                Sistema.CN.ConnectionString = Replace(Sistema.StringaDataBase, "**VOLUME**", NT.VolumeProgramma)
                Sistema.CN.Open()
            End If
            ' Covers a connection that already existed but was closed; one just created above is
            ' already open and skips this.
            If Sistema.CN.State = ConnectionState.Closed Then
                Sistema.CN.Open()
            End If
            ' Tables, fields and users are each read with TID 0 and EstraiTutto True, so every row
            ' is scanned. On Nothing the callee has already set errore, and returning at once
            ' keeps that code instead of overwriting it.
            ListaTabelleObjSyn = Estrai_SynTabelle(Sistema, 0, True, errore)
            If IsNothing(ListaTabelleObjSyn) Then
                Return Nothing
            End If
            ListaCampiObjSyn = Estrai_SynCampi(Sistema, 0, True, errore)
            If IsNothing(ListaCampiObjSyn) Then
                Return Nothing
            End If
            ListaObjSynVisibili = Estrai_SynUtenti(Sistema, 0, True, errore)
            If IsNothing(ListaObjSynVisibili) Then
                Return Nothing
            End If
            ' Replaces the dictionary created at the declaration, which is still empty at this
            ' point.
            ListaObj = New Dictionary(Of String, Object)

            'Campi Interni
            Dim Dati_Generale As New Dictionary(Of String, Object)
            ' Dictionary.Add throws on a duplicate key, so each key here must stay unique; such an
            ' exception would surface as E067.
            Dati_Generale.Add("SSEED", SuperSEME)
            Dati_Generale.Add("TEMPLATE", 1)
            Dati_Generale.Add("SEED", Sistema.Seme)
            Dati_Generale.Add("ETI", Sistema.Etichetta)
            Dati_Generale.Add("NF", Sistema.NomeFile)
            ' LIM carries Sistema.LimitiDati serialised to JSON by Newtonsoft and then passed
            ' through NT.CRIPTA with an empty second argument.
            Dati_Generale.Add("LIM", NT.CRIPTA(JsonConvert.SerializeObject(Sistema.LimitiDati), ""))
            ' Now.ToString formats with the current culture, so the text of DATE depends on the
            ' machine's regional settings.
            Dati_Generale.Add("DATE", Now.ToString)
            Dati_Generale.Add("WELCOME", NT.CONVBO(Sistema.VediBenvenuto))
            Dati_Generale.Add("BOXW", Sistema.BoxBenvenuto)
            Dati_Generale.Add("VIDEO", Sistema.Video)
            Dati_Generale.Add("LHELP", Sistema.LinkGuida)
            Dati_Generale.Add("TWE", Sistema.TitoloBenvenuto)
            Dati_Generale.Add("TLOGO", Sistema.TipoLogo)
            Dati_Generale.Add("DWE", Sistema.DescrizioneBenvenuto)
            Dati_Generale.Add("TBWE", Sistema.TestoPulsanteBenvenuto)
            Dati_Generale.Add("TBWE2", Sistema.TestoPulsanteBenvenuto2)
            Dati_Generale.Add("LBWE", Sistema.LinkPulsanteBenvenuto)
            Dati_Generale.Add("ABWE", Sistema.AzionePulsanteBenvenuto)
            Dati_Generale.Add("ABWE2", Sistema.AzionePulsanteBenvenuto2)
            Dati_Generale.Add("PBWE", Sistema.ParametroPulsanteBenvenuto)
            Dati_Generale.Add("PBWE2", Sistema.ParametroPulsanteBenvenuto2)
            ' Colours are stored as ARGB integers via ToArgb rather than as Color objects, so they
            ' serialise as plain numbers.
            Dati_Generale.Add("CSWE", Sistema.ColoreSfondoBenvenuto.ToArgb)
            Dati_Generale.Add("TCWE", Sistema.ColoreTitoloBenvenuto.ToArgb)
            Dati_Generale.Add("DCWE", Sistema.ColoreDescrizioneBenvenuto.ToArgb)
            Dati_Generale.Add("BCWE", Sistema.ColorePulsanteBenvenuto.ToArgb)
            Dati_Generale.Add("BCWE2", Sistema.ColorePulsanteBenvenuto2.ToArgb)
            Dati_Generale.Add("BFCWE", Sistema.ColoreTestoPulsanteBenvenuto.ToArgb)
            Dati_Generale.Add("BFCWE2", Sistema.ColoreTestoPulsanteBenvenuto2.ToArgb)
            Dati_Generale.Add("IMWE", Sistema.IndiceImmagineBenvenuto)
            Dati_Generale.Add("CSDB", Sistema.ColoreSfondoFasciaDB.ToArgb)
            Dati_Generale.Add("CTDB", Sistema.ColoreTestoFasciaDB.ToArgb)

            ' The finished dictionary has the keys "data", "tables", "fields", "users" and
            ' "sync_box".
            ListaObj.Add("data", Dati_Generale)

            ListaObj.Add("tables", ListaTabelleObjSyn)
            ListaObj.Add("fields", ListaCampiObjSyn)
            ListaObj.Add("users", ListaObjSynVisibili)

            'Recupera SyncBox
            If CopiaDati Then
                ' Called with 0 and two Nothing arguments; a Nothing result aborts the whole
                ' extraction with errore left as that call set it.
                ListaObjSyn = Estrai_SynBOX(Sistema, 0, errore, Nothing, Nothing)
                If IsNothing(ListaObjSyn) Then
                    Return Nothing
                End If
                ListaObj.Add("sync_box", ListaObjSyn)
            Else
                ' Fifteen so_ tables, read in this order; their rows are flattened into one list,
                ' so the order of this list fixes the order of sync_box.
                Dim ListaTabelleScheda As New List(Of String)
                ListaTabelleScheda.Add("so_counters")
                ListaTabelleScheda.Add("so_lists")
                ListaTabelleScheda.Add("so_schemes")
                ListaTabelleScheda.Add("so_schemesmo")
                ListaTabelleScheda.Add("so_prints")
                ListaTabelleScheda.Add("so_scripts")
                ListaTabelleScheda.Add("so_scriptslua")
                ListaTabelleScheda.Add("so_forms")
                ListaTabelleScheda.Add("so_allocators")
                ListaTabelleScheda.Add("so_constant")
                ListaTabelleScheda.Add("so_archives")
                ListaTabelleScheda.Add("so_mails")
                ListaTabelleScheda.Add("so_trees")
                ListaTabelleScheda.Add("so_categories")
                ListaTabelleScheda.Add("so_reports")
                ListaObjGenerale = New List(Of Object)
                For Each NTab As String In ListaTabelleScheda
                    ' Each table is read in full with SELECT *, and NTab is passed along so the
                    ' overload can associate rows with their table.
                    Dim ListaGenerica As List(Of Object) = Estrai_RigheXSynBOX(Sistema, "SELECT * FROM " & NTab, NTab, errore)
                    If IsNothing(ListaGenerica) Then
                        Return Nothing
                    End If
                    For Each RigaGen As Object In ListaGenerica
                        ListaObjGenerale.Add(RigaGen)
                    Next
                Next
                ListaObj.Add("sync_box", ListaObjGenerale)
                ' Runs only in the template branch, on the whole dictionary; a False result
                ' discards the extraction.
                If Not PulisciEstrazioneDatabase(ListaObj, Sistema, errore) Then
                    Return Nothing
                End If
            End If

            Return ListaObj

        Catch EX As Exception
            ' Only exceptions thrown directly in this method reach here, since each callee catches
            ' its own and returns Nothing instead.
            errore.CodiceErrore = "E067"
            errore.MessaggioErrore = EX.Message
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Returns so_users rows as dictionaries of column name to value. The rows come from two
    ''' sources: a scan of rows with tid &gt;= TID, and the pending lo_syncbox entries that the scan
    ''' did not match.
    ''' </summary>
    Public Function Estrai_SynUtenti(Sistema As CSistema, TID As Double, EstraiTutto As Boolean, ByRef errore As CPocketSell.CErrore) As List(Of Object)
        errore.Reset()
        Try
            Dim Tab As DataTable
            Dim ListaGGUID_Delete As List(Of String)
            Dim ListaOggetti As List(Of Object)
            ' Access gets the filter in HAVING after GROUP BY, other databases in WHERE. Both
            ' yield distinct (tablename, gguid, typeoperation) combinations, so each gguid enters
            ' the list at most once.
            If Sistema.TipoDB = CDati.TipoDataBase.Access Then
                Tab = Sistema.Tabella("SELECT tablename, gguid, typeoperation FROM lo_syncbox GROUP BY tablename, gguid, typeoperation HAVING typeoperation=0 AND tablename='so_users'")
            Else
                Tab = Sistema.Tabella("SELECT tablename, gguid, typeoperation FROM lo_syncbox WHERE typeoperation=0 AND tablename='so_users' GROUP BY tablename, gguid, typeoperation")
            End If
            ListaGGUID_Delete = New List(Of String)
            For Each R As DataRow In Tab.Rows
                ' An entry is either a row gguid or "*" followed by a user id, as the matching
                ' below shows.
                ListaGGUID_Delete.Add(R("gguid"))
            Next

            ListaOggetti = New List(Of Object)
            ' When VerSync is not 1 and EstraiTutto is False, the scan is skipped and only pending
            ' entries are returned.
            If Sistema.VerSync = 1 Or EstraiTutto = True Then
                'Nuova Modalita
                Tab = Sistema.Tabella("SELECT * FROM so_users where tid >= " & TID & " ORDER BY ind")
                For Each R As DataRow In Tab.Rows
                    Dim objRiga As New Dictionary(Of String, Object)
                    For Each Col As DataColumn In Tab.Columns
                        'Aggiunto il valore nullo
                        objRiga.Add(Col.ColumnName, MMain.DB.ControllaNull(Col, R(Col.ColumnName)))
                    Next
                    ListaOggetti.Add(objRiga)
                    ' Striking matched entries keeps a scanned row from being added a second time
                    ' below. Example: entries "*12" and "abc", with user id 12 having gguid "abc",
                    ' both disappear and the row appears once.
                    If ListaGGUID_Delete.Contains("*" & R("id").ToString) Then
                        ListaGGUID_Delete.Remove("*" & R("id").ToString)
                    End If
                    If ListaGGUID_Delete.Contains(R("gguid")) Then
                        ListaGGUID_Delete.Remove(R("gguid"))
                    End If
                Next
            End If
            ' Leftover entries are rows with tid below TID, or all entries when the scan was
            ' skipped. An entry that matches no row adds nothing.
            For Each Riga As String In ListaGGUID_Delete
                If Mid(Riga, 1, 1) = "*" Then
                    ' Val of the text after "*" yields 0 for non-numeric text, so such an entry
                    ' queries id=0.
                    Tab = Sistema.Tabella("SELECT * FROM so_users where id=" & Val(Mid(Riga, 2)))
                Else
                    ' Single quotes are doubled so the gguid stays inside the SQL string literal.
                    Tab = Sistema.Tabella("SELECT * FROM so_users where gguid='" & Replace(Riga, "'", "''") & "'")
                End If
                For Each R As DataRow In Tab.Rows
                    Dim objRiga As New Dictionary(Of String, Object)
                    For Each Col As DataColumn In Tab.Columns
                        objRiga.Add(Col.ColumnName, MMain.DB.ControllaNull(Col, R(Col.ColumnName)))
                    Next
                    ListaOggetti.Add(objRiga)
                Next
            Next
            Return ListaOggetti
        Catch ex As Exception
            errore.CodiceErrore = "E068"
            errore.MessaggioErrore = ex.Message
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Follows the same two-source pattern as Estrai_SynUtenti, but for so_tables, and "*" entries
    ''' name a tablename instead of an id.
    ''' </summary>
    Public Function Estrai_SynTabelle(Sistema As CSistema, TID As Double, EstraiTutto As Boolean, ByRef errore As CPocketSell.CErrore) As List(Of Object)
        errore.Reset()
        Try
            Dim Tab As DataTable
            Dim ListaGGUID_Delete As List(Of String)
            Dim ListaOggetti As List(Of Object)
            If Sistema.TipoDB = CDati.TipoDataBase.Access Then
                ' Same Access/other split as for users, filtered on 'so_tables'.
                Tab = Sistema.Tabella("SELECT tablename, gguid, typeoperation FROM lo_syncbox GROUP BY tablename, gguid, typeoperation HAVING typeoperation=0 AND tablename='so_tables'")
            Else
                Tab = Sistema.Tabella("SELECT tablename, gguid, typeoperation FROM lo_syncbox WHERE typeoperation=0 AND tablename='so_tables' GROUP BY tablename, gguid, typeoperation")
            End If
            ListaGGUID_Delete = New List(Of String)
            For Each R As DataRow In Tab.Rows
                ListaGGUID_Delete.Add(R("gguid"))
            Next

            ListaOggetti = New List(Of Object)
            If Sistema.VerSync = 1 Or EstraiTutto = True Then
                'Nuova Modalita
                Tab = Sistema.Tabella("SELECT * FROM so_tables where eli=0 AND tid >= " & TID & " ORDER BY ind")
                For Each R As DataRow In Tab.Rows
                    Dim objRiga As New Dictionary(Of String, Object)
                    For Each Col As DataColumn In Tab.Columns
                        'Aggiunto il valore nullo
                        objRiga.Add(Col.ColumnName, MMain.DB.ControllaNull(Col, R(Col.ColumnName)))
                    Next
                    ListaOggetti.Add(objRiga)
                    ' Strikes the "*tablename" form and the gguid form of this row so neither is
                    ' fetched again below.
                    If ListaGGUID_Delete.Contains("*" & R("tablename")) Then
                        ListaGGUID_Delete.Remove("*" & R("tablename"))
                    End If
                    If ListaGGUID_Delete.Contains(R("gguid")) Then
                        ListaGGUID_Delete.Remove(R("gguid"))
                    End If
                Next
            End If
            For Each Riga As String In ListaGGUID_Delete
                If Mid(Riga, 1, 1) = "*" Then
                    ' The text after "*" is a table name, with quotes doubled for the literal.
                    Tab = Sistema.Tabella("SELECT * FROM so_tables where tablename='" & Replace(Mid(Riga, 2), "'", "''") & "'")
                Else
                    Tab = Sistema.Tabella("SELECT * FROM so_tables where gguid='" & Replace(Riga, "'", "''") & "'")
                End If
                For Each R As DataRow In Tab.Rows
                    Dim objRiga As New Dictionary(Of String, Object)
                    For Each Col As DataColumn In Tab.Columns
                        objRiga.Add(Col.ColumnName, MMain.DB.ControllaNull(Col, R(Col.ColumnName)))
                    Next
                    ListaOggetti.Add(objRiga)
                Next
            Next
            Return ListaOggetti
        Catch ex As Exception
            errore.CodiceErrore = "E069"
            errore.MessaggioErrore = ex.Message
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Lists lo_cleanbox records whose gguidrif is '1', ordered by TID, reduced to their tid and
    ''' tablename; an exception gives code E070C.
    ''' </summary>
    Public Function Estrai_DelSynTabelle(Sistema As CSistema, ByRef errore As CPocketSell.CErrore) As List(Of Object)
        errore.Reset()
        Try
            Dim ListaObj As New List(Of Object)
            Dim tabTrans As DataTable = Sistema.Tabella("SELECT * FROM lo_cleanbox WHERE gguidrif = '1' ORDER BY TID")
            For Each row As DataRow In tabTrans.Rows
                Dim objRiga As New Dictionary(Of String, Object)
                objRiga.Add("tid", row("tid"))
                objRiga.Add("tablename", row("tablename"))
                ListaObj.Add(objRiga)
            Next
            Return ListaObj
        Catch ex As Exception
            errore.CodiceErrore = "E070C"
            errore.MessaggioErrore = ex.Message
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Lists lo_cleanbox records whose gguidrif is '2', where the tablename column holds
    ''' "table|field". For example, "clienti|nome" yields tablename "clienti" and fieldname "nome".
    ''' </summary>
    Public Function Estrai_DelSynCampi(Sistema As CSistema, ByRef errore As CPocketSell.CErrore) As List(Of Object)
        errore.Reset()
        Try
            Dim ListaObj As New List(Of Object)
            Dim tabTrans As DataTable = Sistema.Tabella("SELECT * FROM lo_cleanbox WHERE gguidrif = '2' ORDER BY TID")
            For Each row As DataRow In tabTrans.Rows
                Dim objRiga As New Dictionary(Of String, Object)
                Dim spl() As String = Split(row("tablename"), "|")
                ' Records without a "|" are skipped, and parts after the second are ignored.
                If spl.Length >= 2 Then
                    objRiga.Add("tid", row("tid"))
                    objRiga.Add("tablename", spl(0))
                    objRiga.Add("fieldname", spl(1))
                    ListaObj.Add(objRiga)
                End If
            Next
            Return ListaObj
        Catch ex As Exception
            errore.CodiceErrore = "E070B"
            errore.MessaggioErrore = ex.Message
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Follows the same two-source pattern for so_fields, without an eli filter, where "*" entries
    ''' hold "tablename|fieldname".
    ''' </summary>
    Public Function Estrai_SynCampi(Sistema As CSistema, TID As Double, EstraiTutto As Boolean, ByRef errore As CPocketSell.CErrore) As List(Of Object)
        errore.Reset()
        Try
            Dim Tab As DataTable
            Dim ListaGGUID_Delete As List(Of String)
            Dim ListaOggetti As List(Of Object)
            If Sistema.TipoDB = CDati.TipoDataBase.Access Then
                Tab = Sistema.Tabella("SELECT tablename, gguid, typeoperation FROM lo_syncbox GROUP BY tablename, gguid, typeoperation HAVING typeoperation=0 AND tablename='so_fields'")
            Else
                Tab = Sistema.Tabella("SELECT tablename, gguid, typeoperation FROM lo_syncbox WHERE typeoperation=0 AND tablename='so_fields' GROUP BY tablename, gguid, typeoperation")
            End If
            ListaGGUID_Delete = New List(Of String)
            For Each R As DataRow In Tab.Rows
                ListaGGUID_Delete.Add(R("gguid"))
            Next

            ListaOggetti = New List(Of Object)
            If Sistema.VerSync = 1 Or EstraiTutto = True Then
                'Nuova Modalita
                Tab = Sistema.Tabella("SELECT * FROM so_fields where tid >= " & TID & " ORDER BY ind")
                For Each R As DataRow In Tab.Rows
                    Dim objRiga As New Dictionary(Of String, Object)
                    For Each Col As DataColumn In Tab.Columns
                        'Aggiunto il valore nullo
                        objRiga.Add(Col.ColumnName, MMain.DB.ControllaNull(Col, R(Col.ColumnName)))
                    Next
                    ListaOggetti.Add(objRiga)
                    ' The key is rebuilt as "*" & tablename & "|" & fieldname, so it must match
                    ' the stored entry character for character to be struck.
                    If ListaGGUID_Delete.Contains("*" & R("tablename") & "|" & R("fieldname")) Then
                        ListaGGUID_Delete.Remove("*" & R("tablename") & "|" & R("fieldname"))
                    End If
                    If ListaGGUID_Delete.Contains(R("gguid")) Then
                        ListaGGUID_Delete.Remove(R("gguid"))
                    End If
                Next
            End If
            For Each Riga As String In ListaGGUID_Delete
                If Mid(Riga, 1, 1) = "*" Then
                    ' Spli(1) exists only if the entry contains "|". An entry without it raises an
                    ' exception, which ends the whole call as E070.
                    Dim Spli() As String = Split(Mid(Riga, 2), "|")
                    Tab = Sistema.Tabella("SELECT * FROM so_fields where tablename='" & Replace(Spli(0), "'", "''") & "' and fieldname='" & Replace(Spli(1), "'", "''") & "'")
                Else
                    Tab = Sistema.Tabella("SELECT * FROM so_fields where gguid='" & Replace(Riga, "'", "''") & "'")
                End If
                For Each R As DataRow In Tab.Rows
                    Dim objRiga As New Dictionary(Of String, Object)
                    For Each Col As DataColumn In Tab.Columns
                        objRiga.Add(Col.ColumnName, MMain.DB.ControllaNull(Col, R(Col.ColumnName)))
                    Next
                    ListaOggetti.Add(objRiga)
                Next
            Next
            ' Scanned rows come first in ind order, followed by rows fetched for leftover entries
            ' in the order the pending query returned them.
            Return ListaOggetti
        Catch ex As Exception
            errore.CodiceErrore = "E070"
            errore.MessaggioErrore = ex.Message
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Runs StringaSQL through Sistema.Tabella and hands the resulting DataTable, the table name
    ''' and the optional navigation controls to the overload that takes a DataTable. E277 is set
    ''' here only when the query itself or the call throws.
    ''' </summary>
    Public Function Estrai_RigheXSynBOX(Sistema As CSistema, StringaSQL As String, NomeTabella As String, ByRef errore As CPocketSell.CErrore, Optional NavEtichetta As NavButton = Nothing, Optional BarraEtichetta As TileNavPane = Nothing) As List(Of Object)
        errore.Reset()
        Try
            Dim Tab As DataTable = Sistema.Tabella(StringaSQL)
            Return Estrai_RigheXSynBOX(Sistema, Tab, NomeTabella, errore, NavEtichetta, BarraEtichetta)
        Catch ex As Exception
            errore.CodiceErrore = "E277"
            errore.MessaggioErrore = ex.Message
            Return Nothing
        End Try
    End Function
End Class
