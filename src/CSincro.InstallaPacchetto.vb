Imports System.Data.OleDb
Imports DevExpress.XtraBars.Navigation
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

Partial Friend Class CSincro
    ''' <summary>
    ''' Installs a package (estrazione.txt of a .zenrerex, as EstraiDataBase and the exports write it) into Sistema:
    ''' "tables" (so_tables rows; a missing table is created), "fields" (so_fields rows; a missing column is added),
    ''' "users" (so_users rows), "sync_box" (rows of any table: tablename, gguid, tid, ut, uta, arc, cvalues) and,
    ''' with ImpostaDati, "data" (seed and welcome page). A data package (tablename, keys_list, values_list) goes to
    ''' InstallaPacchettoDati. Rows are matched by gguid: an existing row is updated, a new one inserted.
    ''' NuovoTID gives installed rows the current tid (templates and store packages), otherwise they keep the package's
    ''' (copies of a database). With CreaAntiPacchetto the replaced rows are kept in AntiPacchetto for a rewind.
    ''' Opzione1, Opzione2 and Opzione3 are False at every caller and change nothing. Errors are E073P.
    ''' </summary>
    Public Function InstallaPacchetto(ByVal Settaggi As CPocketSell.CSettaggi, ByVal Sistema As CSistema, ByVal ImpostaDati As Boolean, ByVal Pacchetto As Dictionary(Of String, Object),
                                      ByVal Opzione1 As Boolean, ByVal NuovoTID As Boolean, ByVal Opzione2 As Boolean, ByVal Opzione3 As Boolean, ByRef errore As CPocketSell.CErrore,
                                      ByVal NavEtichetta As NavButton, ByVal BarraEtichetta As TileNavPane, ByVal CreaAntiPacchetto As Boolean) As Boolean
        errore.Reset()
        Try
            If IsNothing(Sistema.CN) Then
                Sistema.CN = New OleDbConnection
                Sistema.CN.ConnectionString = Replace(Sistema.StringaDataBase, "**VOLUME**", NT.VolumeProgramma)
            End If
            If Sistema.CN.State = ConnectionState.Closed Then Sistema.CN.Open()
            If Pacchetto.ContainsKey("tablename") AndAlso Pacchetto.ContainsKey("values_list") Then Return InstallaPacchettoDati(Settaggi, Sistema, Pacchetto, errore)
            AntiPacchetto = New Dictionary(Of String, Object) From {{"sync_box", New List(Of Object)}}
            AntiPacchettoCreato = False
            Dim Tid As Double = NT.NTID()

            For Each T As JObject In ElencoPacchetto(Pacchetto, "tables")
                Dim NomeTabella As String = LCase(T("tablename").ToString)
                Avanzamento(NavEtichetta, BarraEtichetta, NomeTabella)
                If Not DB.EsisteTabella(NomeTabella, Sistema) Then
                    If Not DB.CreaTabella(NomeTabella, Sistema, errore, True) Then Return False
                End If
                ' The table's own so_tables row (CreaTabella's, or the one a new database already has) gives way to the package's.
                If Not EseguiParametri(Sistema, "DELETE FROM so_tables WHERE tablename=? AND gguid<>?", {NomeTabella, T("gguid").ToString}) Then Return False
                If Not InstallaRiga(Sistema, "so_tables", T, NuovoTID, Tid, False) Then Return False
            Next
            For Each C As JObject In ElencoPacchetto(Pacchetto, "fields")
                Dim NomeTabella As String = LCase(C("tablename").ToString)
                If DB.EsisteTabella(NomeTabella, Sistema) AndAlso Not DB.EsisteCampo(NomeTabella, C("fieldname").ToString, Sistema) Then
                    If Not DB.CreaCampoInTabella(CType(CInt(C("fieldtype")), CDati.TipoCampo), NomeTabella, C("fieldname").ToString, Sistema, errore) Then Return False
                End If
                If Not EseguiParametri(Sistema, "DELETE FROM so_fields WHERE tablename=? AND fieldname=? AND gguid<>?", {C("tablename").ToString, C("fieldname").ToString, C("gguid").ToString}) Then Return False
                If Not InstallaRiga(Sistema, "so_fields", C, NuovoTID, Tid, False) Then Return False
            Next
            For Each U As JObject In ElencoPacchetto(Pacchetto, "users")
                If Not InstallaRiga(Sistema, "so_users", U, NuovoTID, Tid, False) Then Return False
            Next
            Dim TipiCampi As New Dictionary(Of String, Dictionary(Of String, CDati.TipoCampo))
            For Each R As JObject In ElencoPacchetto(Pacchetto, "sync_box")
                Dim NomeTabella As String = LCase(R("tablename").ToString)
                If Not TipiCampi.ContainsKey(NomeTabella) Then
                    If Not DB.EsisteTabella(NomeTabella, Sistema) Then Continue For
                    TipiCampi.Add(NomeTabella, Sistema.ElencoTipoCampi(NomeTabella))
                    Avanzamento(NavEtichetta, BarraEtichetta, NomeTabella)
                End If
                Dim Valori As JObject = If(R("cvalues").Type = JTokenType.String, JObject.Parse(R("cvalues").ToString), CType(R("cvalues"), JObject))
                For Each N As String In {"gguid", "tid", "arc", "ut", "uta"}
                    If IsNothing(Valori(N)) AndAlso Not IsNothing(R(N)) Then Valori(N) = R(N)
                Next
                ' Dates travel as numbers (TidToNum).
                For Each P As JProperty In Valori.Properties.ToList
                    If TipiCampi(NomeTabella).ContainsKey(P.Name) AndAlso TipiCampi(NomeTabella)(P.Name) = CDati.TipoCampo.Data AndAlso
                        (P.Value.Type = JTokenType.Float Or P.Value.Type = JTokenType.Integer) Then
                        P.Value = If(CDbl(P.Value) = 0, JValue.CreateNull, New JValue(NT.NumToTid(CDbl(P.Value))))
                    End If
                Next
                If Not InstallaRiga(Sistema, NomeTabella, Valori, NuovoTID, Tid, CreaAntiPacchetto) Then Return False
            Next

            If ImpostaDati AndAlso Pacchetto.ContainsKey("data") Then
                Dim D As JObject = JObject.FromObject(Pacchetto("data"))
                If Not IsNothing(D("SEED")) Then Sistema.Seme = D("SEED").ToString
                ' Welcome page texts and options, then its colours (ARGB). The data limits (LIM) stay as they are.
                For Each Voce As String() In ("WELCOME:VediBenvenuto BOXW:BoxBenvenuto VIDEO:Video LHELP:LinkGuida TWE:TitoloBenvenuto TLOGO:TipoLogo " &
                        "DWE:DescrizioneBenvenuto TBWE:TestoPulsanteBenvenuto TBWE2:TestoPulsanteBenvenuto2 LBWE:LinkPulsanteBenvenuto " &
                        "ABWE:AzionePulsanteBenvenuto ABWE2:AzionePulsanteBenvenuto2 PBWE:ParametroPulsanteBenvenuto PBWE2:ParametroPulsanteBenvenuto2 " &
                        "IMWE:IndiceImmagineBenvenuto").Split(" "c).Select(Function(x) x.Split(":"c))
                    If Not IsNothing(D(Voce(0))) Then CallByName(Sistema, Voce(1), CallType.Let, If(D(Voce(0)).Type = JTokenType.Array, D(Voce(0)), CType(D(Voce(0)), JValue).Value))
                Next
                For Each Voce As String() In ("CSWE:ColoreSfondoBenvenuto TCWE:ColoreTitoloBenvenuto DCWE:ColoreDescrizioneBenvenuto BCWE:ColorePulsanteBenvenuto " &
                        "BCWE2:ColorePulsanteBenvenuto2 BFCWE:ColoreTestoPulsanteBenvenuto BFCWE2:ColoreTestoPulsanteBenvenuto2 CSDB:ColoreSfondoFasciaDB " &
                        "CTDB:ColoreTestoFasciaDB").Split(" "c).Select(Function(x) x.Split(":"c))
                    If Not IsNothing(D(Voce(0))) Then CallByName(Sistema, Voce(1), CallType.Let, Color.FromArgb(CInt(D(Voce(0)))))
                Next
            End If
            AntiPacchettoCreato = CType(AntiPacchetto("sync_box"), List(Of Object)).Count > 0
            If Not Sistema.CaricaListe(errore) Then Return False
            Avanzamento(NavEtichetta, BarraEtichetta, "")
            Return True
        Catch ex As Exception
            errore.CodiceErrore = "E073P"
            errore.MessaggioErrore = ex.Message
            Return False
        End Try
    End Function

    ' The list under Chiave, whether the package was read from JSON (JArray) or built in memory (List of Dictionary).
    Private Function ElencoPacchetto(Pacchetto As Dictionary(Of String, Object), Chiave As String) As IEnumerable(Of JObject)
        If Not Pacchetto.ContainsKey(Chiave) OrElse IsNothing(Pacchetto(Chiave)) Then Return New List(Of JObject)
        Return JArray.FromObject(Pacchetto(Chiave)).OfType(Of JObject)()
    End Function

    Private Sub Avanzamento(NavEtichetta As NavButton, BarraEtichetta As TileNavPane, NomeTabella As String)
        If IsNothing(NavEtichetta) OrElse IsNothing(BarraEtichetta) Then Return
        BarraEtichetta.BeginUpdate()
        NavEtichetta.Caption = If(NomeTabella = "", "", NT.TR("PACKAGE") & " " & NomeTabella)
        BarraEtichetta.EndUpdate()
        If Not IsNothing(FM) Then FM.Refresh()
    End Sub

    Private Function EseguiParametri(Sistema As CSistema, SQL As String, Valori As IEnumerable(Of Object)) As Boolean
        Using CMD As OleDbCommand = Sistema.CN.CreateCommand
            CMD.CommandText = SQL
            For Each V As Object In Valori
                CMD.Parameters.AddWithValue("?", If(IsNothing(V), DBNull.Value, V))
            Next
            CMD.ExecuteNonQuery()
        End Using
        Return True
    End Function

    ' Writes one row by gguid (UPDATE when it exists, INSERT otherwise) with the values whose column exists in the table.
    Private Function InstallaRiga(Sistema As CSistema, NomeTabella As String, Valori As JObject, NuovoTID As Boolean, Tid As Double, Anti As Boolean) As Boolean
        Dim GGUID As String = Valori("gguid").ToString
        Dim Esistente As New DataTable
        Using CMD As OleDbCommand = Sistema.CN.CreateCommand
            CMD.CommandText = "SELECT * FROM " & NomeTabella & " WHERE gguid=?"
            CMD.Parameters.AddWithValue("?", GGUID)
            Using DA As New OleDbDataAdapter(CMD)
                DA.Fill(Esistente)
            End Using
        End Using
        If NuovoTID AndAlso Esistente.Columns.Contains("tid") Then Valori("tid") = Tid
        Dim Nomi As List(Of String) = Valori.Properties.Select(Function(P) P.Name).Where(Function(N) Esistente.Columns.Contains(N) AndAlso N <> "gguid").ToList
        Dim Dati As List(Of Object) = Nomi.Select(Function(N) CType(If(Valori(N).Type = JTokenType.Null, DBNull.Value, CType(Valori(N), JValue).Value), Object)).ToList
        ' What changed, for the caller's refresh and cloud queue: a table by name, a field as "table|field", other rows by gguid.
        Dim Chiave As String = If(NomeTabella = "so_tables", CStr(Valori("tablename")), If(NomeTabella = "so_fields", Valori("tablename").ToString & "|" & Valori("fieldname").ToString, GGUID))
        Call If(Esistente.Rows.Count > 0, ListaAggiornamentiDati, ListaNuoviDati).Add(New List(Of String) From {NomeTabella, Chiave})
        If Esistente.Rows.Count > 0 Then
            If Anti Then
                Dim Riga As Dictionary(Of String, Object) = Estrai_RigaXSynBOX(Sistema, Esistente.Rows(0), NomeTabella, Esistente, Sistema.ElencoTipoCampi(NomeTabella), 0, New CPocketSell.CErrore)
                If Not IsNothing(Riga) Then CType(AntiPacchetto("sync_box"), List(Of Object)).Add(Riga)
            End If
            If Nomi.Count = 0 Then Return True
            Dati.Add(GGUID)
            Return EseguiParametri(Sistema, "UPDATE " & NomeTabella & " SET " & String.Join(",", Nomi.Select(Function(N) "[" & N & "]=?")) & " WHERE gguid=?", Dati)
        End If
        Nomi.Insert(0, "gguid") : Dati.Insert(0, GGUID)
        Return EseguiParametri(Sistema, "INSERT INTO " & NomeTabella & " (" & String.Join(",", Nomi.Select(Function(N) "[" & N & "]")) & ") VALUES (" & String.Join(",", Nomi.Select(Function(N) "?")) & ")", Dati)
    End Function
End Class
