' Handles the local side of the cloud sync. It creates or refreshes so_localusers rows from server
' user records, applies and replays a document's quantity movements on parent tables and distinta
' base, compares and downloads the files of file fields, and reads the account's cloud quota.
' CalcolaDocumento extracts each movement field's movements with MMain.DB.EstraiMovimentazione and
' accumulates them through AggiungiMovimenti. It then applies the non-zero totals as SQL updates
' and stamps the field's dat_ column with {"E":1,...}. RicalcolaDocumentoInverso acts only on
' fields that carry that stamp, and it reads the snapshots that AggiungiARicalcoliInversi must
' first put in its dictionary. The list and counter fields are shared with the receive loop and
' row writer in the class's other part, which fill them while downloading.
Imports DevExpress.XtraGrid.Views.Grid.ViewInfo
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports System.Globalization
Imports System.IO
Imports System.Net
Imports System.Security.Cryptography
Imports System.Text

Partial Friend Class CSincro
    ''' <summary>
    ''' Keys are "table|column". A received value for a listed column is decrypted with DECripta
    ''' before it is typed and written.
    ''' </summary>
    Private CampiCriptati As New List(Of String)
    Private segnainterazioni As Integer = 100
    Private TIDRecord As Double = 0
    Private TIDUltimo As Double = 0
    Public TabelleEstratte As New List(Of String)
    ''' <summary>
    ''' Each entry is a two-item list {table name, gguid} that the row writer adds when it inserts a
    ''' received row. ListaAggiornamentiDati and ListaEliminatiDati use the same shape for updates
    ''' and deletions.
    ''' </summary>
    Public ListaNuoviDati As New List(Of List(Of String))
    Public ListaEliminatiDati As New List(Of List(Of String))
    Public ListaAggiornamentiDati As New List(Of List(Of String))
    Public NuoviContatori As New List(Of Newtonsoft.Json.Linq.JObject)
    Public NuoviCampiValuta As New List(Of String)
    Public AntiPacchetto As New Dictionary(Of String, Object)
    Public AntiPacchettoCreato As Boolean = False
    Private RigheSYNC As Integer = 1000
    ''' <summary>
    ''' Counts the rows received so far in the current download. It is reset to 0 before the first
    ''' block and passed to RiceviBlocco as the offset. While it is still 0 it marks the first
    ''' block, the only one whose definitions and users are installed.
    ''' </summary>
    Private ContaSYNC As Single = 0
    ''' <summary>
    ''' Incremented once per written row. Unlike ContaSYNC, it is not reset when a download starts.
    ''' </summary>
    Private ContaSYNC_Download As Single = 0
    Private ContaSYNC_DownloadNew As Single = 0
    ''' <summary>
    ''' Set to the number of rows sent in the upload phase.
    ''' </summary>
    Private ContaSYNC_Upload As Single = 0
    ''' <summary>
    ''' Holds the server's reported total for the download. The receive loop stops once ContaSYNC
    ''' reaches it or a block comes back empty.
    ''' </summary>
    Private TotaleRigheSYNC As Single = 0

    ''' <summary>
    ''' Creates or refreshes the so_localusers row for one server user record. When that record is
    ''' the current system user, it also copies the is_admin and is_user flags into
    ''' Sistema.OpzioniAdmin and OpzioniBase. Returns False with errore set if the table cannot be
    ''' created, a statement fails, or an exception is raised (E279).
    ''' </summary>
    Public Function ControllaEsistenzaUtenteLocale(ByVal Sistema As CSistema, ByVal Utente As JObject, ByVal TIDUtente As String, ByRef errore As CPocketSell.CErrore) As Boolean
        '19.1.2021
        errore.Reset()

        Try
            'QUI POSSO DARE PER CERTO CHE LE TABELLE LOCALI SONO OK

            'VADO AVANTI CONTROLLANDO SE ESISTE GIA IL RECORD
            If Not MMain.DB.crea_so_localusers(Sistema, errore) Then
                Return False
            End If

            Dim DatiParam As Dictionary(Of String, Object) = Nothing
            ' A param that is missing or is not JSON object text raises an exception that is
            ' swallowed here. DatiParam then stays Nothing, and the defaults below apply.
            Try
                DatiParam = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(Utente("param").ToString())
            Catch ex As Exception
            End Try
            If IsNothing(DatiParam) Then DatiParam = New Dictionary(Of String, Object)
            ' Both flags default to 0 when param lacks them, so the later DatiParam lookups cannot
            ' miss.
            If Not DatiParam.ContainsKey("is_admin") Then DatiParam.Add("is_admin", 0)
            If Not DatiParam.ContainsKey("is_user") Then DatiParam.Add("is_user", 0)
            If Utente("username").ToString = Sistema.NomeUtente Then
                Sistema.OpzioniAdmin = DatiParam("is_admin")
                Sistema.OpzioniBase = DatiParam("is_user")
            End If


            ' An existing row is matched by username, while the UPDATE branch targets the row with
            ' the server's gguid. The INSERT branch runs only when no row has this username.
            Dim Tabella As DataTable = Sistema.Tabella("SELECT gguid FROM so_localusers where [username]='" & NT.CONVAP(Utente("username").ToString) & "'")
            Dim Query As String = ""
            If Tabella.Rows.Count = 0 Then
                Query = "INSERT INTO so_localusers("

                Query &= "gguid,"
                Query &= "tid,"
                Query &= "eli,"
                Query &= "arc,"
                Query &= "ut,"
                Query &= "uta,"
                Query &= "exp,"
                Query &= "gguidp,"
                Query &= "ind,"

                Query &= "[username],"
                Query &= "optionsbase,"
                Query &= "optionsadmin,"
                Query &= "[param],"
                Query &= "usermail,"
                Query &= "color,"

                Query &= "id,"
                Query &= "tap,"
                Query &= "dsp,"
                Query &= "dsc,"
                Query &= "dsq1,"
                Query &= "dsq2,"

                Query &= "utc,"
                Query &= "tidc,"
                Query &= "password_hash,"
                Query &= "usercloud,"
                Query &= "[admin],"
                Query &= "[categories],"

                ' Drops the trailing comma of the column list before closing it; the VALUES list
                ' is closed the same way further down. The 27 columns here must stay in the same
                ' order as the 27 values, whose trailing numbers count the columns after gguid.
                Query = Mid(Query, 1, Len(Query) - 1) + ")"
                Query &= " VALUES('" & NT.CONVAP(Utente("gguid").ToString) & "',"
                Query &= "0," '1
                Query &= "0," '2
                Query &= "0," '3
                Query &= "'" & NT.CONVAP(Sistema.NomeUtente) & "'," '4
                Query &= "''," '5
                Query &= "''," '6
                Query &= "''," '7
                Query &= "0," '8
                Query &= "'" & NT.CONVAP(Utente("username").ToString) & "'," '9
                Query &= ValoreSQLNumerico(DatiParam("is_user")) & "," '10 - optionsbase
                Query &= ValoreSQLNumerico(DatiParam("is_admin")) & "," '11 - optionsadmin
                Query &= "'" & NT.CONVAP(Utente("param").ToString) & "'," '12
                ' usermail (13) is filled with the username, and color (14) with -1.
                Query &= "'" & NT.CONVAP(Utente("username").ToString) & "'," '13
                Query &= "-1," '14
                Query &= ValoreSQLNumerico(Utente("id")) & "," '15

                Query &= "''," '16
                Query &= "''," '17
                Query &= "''," '18
                Query &= "0," '19
                Query &= "0," '20

                Query &= "'" & NT.CONVAP(Sistema.NomeUtente) & "'," '21
                ' tidc gets the current NT.NTID while tid (1) is inserted as 0. The UPDATE branch
                ' instead sets tid to NT.NTID.
                Query &= NT.NTID & "," '22
                Query &= "'" & NT.CONVAP(Utente("password_hash").ToString) & "'," '23
                Query &= "1," '24
                Query &= ValoreSQLNumerico(Utente("admin")) & "," '25
                Query &= ValoreSQLNumerico(Utente("categories")) & "," '26

                Query = Mid(Query, 1, Len(Query) - 1) + ")"
                If Not Sistema.EseguiSQL(Query, errore, "185", True) Then
                    Return False
                End If

            Else
                ' Refreshes the server-side fields and stamps tid and ut. Columns set only on
                ' insert, such as color, usermail and usercloud, are left unchanged.
                Query = "UPDATE so_localusers SET"
                Query &= " TID=" & NT.NTID.ToString & ","
                Query &= "eli=" & ValoreSQLNumerico(Utente("eli")) & ","
                Query &= "id=" & ValoreSQLNumerico(Utente("id")) & ","
                Query &= "ut='" & NT.CONVAP(Sistema.NomeUtente) & "',"
                Query &= "[username]='" & NT.CONVAP(Utente("username").ToString) & "',"
                Query &= "password_hash='" & NT.CONVAP(Utente("password_hash").ToString) & "',"
                Query &= "[param]='" & NT.CONVAP(Utente("param").ToString) & "',"
                Query &= "[admin]=" & ValoreSQLNumerico(Utente("admin")) & ","
                Query &= "optionsadmin=" & ValoreSQLNumerico(DatiParam("is_admin")) & ","
                Query &= "optionsbase=" & ValoreSQLNumerico(DatiParam("is_user")) & ","
                Query &= "[categories]=" & ValoreSQLNumerico(Utente("categories"))
                Query &= " WHERE gguid='" & NT.CONVAP(Utente("gguid").ToString) & "'"

                If Not Sistema.EseguiSQL(Query, errore, "188", True) Then
                    Return False
                End If

            End If

        Catch ex As Exception
            errore.CodiceErrore = "E279"
            errore.MessaggioErrore = ex.Message
            Return False
        End Try


        Return True
    End Function

    ''' <summary>
    ''' Returns the value's invariant-culture text, trimmed, to be spliced unquoted into SQL, but
    ''' only if it parses as a Double (sign, decimal point and exponent allowed, no thousands
    ''' separator) or as a Boolean. For example, 2.5 gives "2.5" and True gives "True". "1,5", "abc"
    ''' or a missing value (empty text) throw FormatException, which the caller's Try turns into its
    ''' error code.
    ''' </summary>
    Private Function ValoreSQLNumerico(ByVal Valore As Object) As String
        Dim Testo As String = Convert.ToString(Valore, CultureInfo.InvariantCulture).Trim()
        Dim Numero As Double
        Dim Logico As Boolean
        If Double.TryParse(Testo, NumberStyles.Float, CultureInfo.InvariantCulture, Numero) OrElse Boolean.TryParse(Testo, Logico) Then
            Return Testo
        End If
        Throw New FormatException(Testo)
    End Function

    ''' <summary>
    ''' For every document snapshot in RicalcoliInversi, replays the movements of each listed field
    ''' whose dat_ column carries "E":1. It accumulates them through AggiungiMovimenti with its flag
    ''' True, against the snapshot's own subtable rows. It then applies the totals: non-zero quick
    ''' movements as increments to the parent's quantity column, and non-zero distinta base
    ''' movements through MovimentaDistintaBase. The first failure returns False.
    ''' </summary>
    Public Function RicalcolaDocumentoInverso(ByVal Sistema As CSistema, ByVal RicalcoliInversi As Dictionary(Of String, DatRicalcoloInverso), ByRef errore As CPocketSell.CErrore) As Boolean
        '19.1.2021
        errore.Reset()


        Try
            Dim MovimentazioniVeloci As New List(Of CDati.DatMovimentazioni)
            Dim MovimentazioniDistintaBase As New List(Of CDati.DatMovDistinta)


            Dim ChiaviRicalcoli As New List(Of String)(RicalcoliInversi.Keys)
            For Each Chiave As String In ChiaviRicalcoli
                For Each nomecampo As String In RicalcoliInversi(Chiave).NomiCampi
                    ' The dat_ column holds the JSON stamp that CalcolaDocumento writes, e.g.
                    ' {"E":1,"M":[...]}. A field whose stamp deserializes to Nothing, or whose E
                    ' is not 1, is skipped. A stamp without E raises an exception that ends as
                    ' E280.
                    Dim ValoreCampoOld As JObject = JsonConvert.DeserializeObject(Of JObject)(RicalcoliInversi(Chiave).Riga("dat_" & nomecampo))
                    If Not IsNothing(ValoreCampoOld) AndAlso ValoreCampoOld("E").ToObject(Of Integer)() = 1 Then
                        ' The movements are extracted from the snapshot's field value, not from
                        ' the M array stored in the stamp.
                        Dim Movimentazioni As JArray = MMain.DB.EstraiMovimentazione(RicalcoliInversi(Chiave).Parametri, RicalcoliInversi(Chiave).Riga(nomecampo))
                        For Each Movimentazione As JObject In Movimentazioni
                            ' A movement with both MD and M equal to "0" moves nothing and is
                            ' skipped.
                            If Movimentazione("MD").ToString <> "0" Or Movimentazione("M").ToString <> "0" Then


                                ' Each movement is matched to the snapshot subtable named by its
                                ' TA. A TA with no snapshot is skipped, and
                                ' AggiungiARicalcoliInversi stores only subtables that had rows.
                                For Each ChiaveST As DatRicalcoloInverso.DatSottoRicalcoloInverso In RicalcoliInversi(Chiave).SottoTabelle
                                    If ChiaveST.NomeTabella = Movimentazione("TA").ToString Then
                                        If Not MMain.DB.AggiungiMovimenti(Sistema, Movimentazione, MovimentazioniVeloci, MovimentazioniDistintaBase, ChiaveST.Tabella, True, Nothing, RicalcoliInversi(Chiave).Riga, errore) Then
                                            Return False
                                        End If
                                    End If
                                Next

                            End If
                        Next
                    End If
                Next
            Next

            If MovimentazioniVeloci.Count > 0 Then
                For Each Movimentazione As CDati.DatMovimentazioni In MovimentazioniVeloci

                    ' Zero totals are skipped. A positive or negative ValoreQta is added to
                    ' CampoQtaPadre of the parent row with that GGUID, further restricted by
                    ' Condizione. Because Condizione is appended after the WHERE clause, it is
                    ' either empty or starts with its own AND.
                    If Movimentazione.ValoreQta <> 0 Then

                        If Not Sistema.EseguiSQL("UPDATE " & Movimentazione.NomeTabellaPadre & " SET tid=" & NT.NTID & ",ut='" & NT.CONVAP(Sistema.NomeUtente) & "'," & Movimentazione.CampoQtaPadre & "=" & Movimentazione.CampoQtaPadre & "+" & NT.CONVI(Movimentazione.ValoreQta) & " WHERE gguid='" & Movimentazione.GGUID & "' " & Movimentazione.Condizione, errore, "189", False) Then
                            Return False
                        End If
                    End If
                Next
            End If

            If MovimentazioniDistintaBase.Count > 0 Then
                For Each Movimentazione As CDati.DatMovDistinta In MovimentazioniDistintaBase
                    If Movimentazione.ValoreQta <> 0 Then
                        If Not MMain.DB.MovimentaDistintaBase(Sistema, Movimentazione, errore) Then
                            Return False
                        End If
                    End If
                Next
            End If


            MovimentazioniVeloci.Clear()
            MovimentazioniDistintaBase.Clear()

        Catch ex As Exception
            errore.CodiceErrore = "E280"
            errore.MessaggioErrore = ex.Message
            Return False
        End Try

        Return True

    End Function

    ''' <summary>
    ''' Applies a document's own movements. For each non-deleted movement field (fieldtype 21) of
    ''' the table, it extracts the movements from the row and accumulates them against the
    ''' non-deleted rows of each movement's TA table whose gguidp is the document. It then applies
    ''' the non-zero totals, and only if something was applied does it stamp each field's dat_
    ''' column with {"E":1,"M":movements} and a new TID. A missing document returns True with no
    ''' change.
    ''' </summary>
    Public Function CalcolaDocumento(ByVal Sistema As CSistema, ByVal GGUID As String, ByVal NomeTabella As String, ByRef errore As CPocketSell.CErrore) As Boolean
        '13.5.2023
        errore.Reset()
        Try
            Dim Tabella As DataTable = Sistema.Tabella("SELECT * FROM " & NomeTabella & " WHERE gguid='" & NT.CONVAP(GGUID) & "'")
            If Tabella.Rows.Count = 0 Then Return True

            Dim Riga As DataRow = Tabella.Rows(0)

            Dim MovimentazioniVeloci As New List(Of CDati.DatMovimentazioni)
            Dim MovimentazioniDistintaBase As New List(Of CDati.DatMovDistinta)
            Dim NeedRicalcolo As Boolean

            Dim TabellaMovimentazioni As New List(Of Object())

            'Vado a vedere se c'è il campo MOV
            Dim TabellaCampo As DataTable = Sistema.Tabella("SELECT fieldname,tablename,param FROM so_fields WHERE fieldtype=21 AND eli=0 AND tablename='" & NomeTabella & "'")
            For Each CampoMovimentazione As DataRow In TabellaCampo.Rows
                'identifico il campo sottotabella LIN
                Dim Parametri As Dictionary(Of String, Object) = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(CampoMovimentazione("param"))

                'Adesso estraggo dal rec
                Dim Movimentazioni As JArray = MMain.DB.EstraiMovimentazione(Parametri, Riga(CampoMovimentazione("fieldname")))
                ' Each movement adds a {field name, whole movement array} pair. A field with three
                ' movements is therefore listed three times, and its dat_ stamp is written three
                ' times with the same value.
                For Each Movimentazione As JObject In Movimentazioni
                    'Vedo qual è la riga TA

                    TabellaMovimentazioni.Add({CampoMovimentazione("fieldname"), Movimentazioni})

                    ' The TA table is re-read for each movement, so two movements on the same TA
                    ' each run this query.
                    Dim TabellaTA As DataTable = Sistema.Tabella("SELECT * FROM " & Movimentazione("TA").ToString & " WHERE gguidp='" & Riga("gguid") & "' AND eli=0")
                    If Not MMain.DB.AggiungiMovimenti(Sistema, Movimentazione, MovimentazioniVeloci, MovimentazioniDistintaBase, TabellaTA, False, Nothing, Riga, errore) Then
                        Return False
                    End If

                Next
            Next

            NeedRicalcolo = False
            If MovimentazioniVeloci.Count > 0 Then
                For Each Movimentazione As CDati.DatMovimentazioni In MovimentazioniVeloci
                    If Movimentazione.ValoreQta <> 0 Then
                        NeedRicalcolo = True
                        If Not Sistema.EseguiSQL("UPDATE " & Movimentazione.NomeTabellaPadre & " SET tid=" & NT.NTID & ",ut='" & NT.CONVAP(Sistema.NomeUtente) & "'," & Movimentazione.CampoQtaPadre & "=" & Movimentazione.CampoQtaPadre & "+" & NT.CONVI(Movimentazione.ValoreQta) & " WHERE gguid='" & Movimentazione.GGUID & "' " & Movimentazione.Condizione, errore, "190", False) Then
                            Return False
                        End If
                    End If
                Next
            End If

            If MovimentazioniDistintaBase.Count > 0 Then
                For Each Movimentazione As CDati.DatMovDistinta In MovimentazioniDistintaBase
                    If Movimentazione.ValoreQta <> 0 Then
                        NeedRicalcolo = True
                        If Not MMain.DB.MovimentaDistintaBase(Sistema, Movimentazione, errore) Then
                            Return False
                        End If
                    End If
                Next
            End If


            ' Without a non-zero total the dat_ columns stay as they were.
            ' RicalcolaDocumentoInverso will then skip these fields unless an earlier stamp is
            ' still present.
            If NeedRicalcolo Then
                For Each Mov As Object() In TabellaMovimentazioni
                    ' Serializes to text such as {"E":1,"M":[...]}, with the movement array kept
                    ' as JSON. This is the stamp RicalcolaDocumentoInverso checks.
                    Dim IdMovimentazione As String = JsonConvert.SerializeObject(New Dictionary(Of String, Object) From {{"E", 1}, {"M", Mov(1)}})
                    If Not Sistema.EseguiSQL("UPDATE " & NomeTabella & " SET dat_" & Mov(0) & "='" & NT.CONVAP(IdMovimentazione) & "',TID=" & NT.NTID & ",ut='" & NT.CONVAP(Sistema.NomeUtente) & "' WHERE gguid='" & NT.CONVAP(GGUID) & "'", errore, "199", False) Then
                        Return False
                    End If
                Next
            End If

        Catch ex As Exception
            errore.CodiceErrore = "E281"
            errore.MessaggioErrore = ex.Message
            Return False
        End Try

        Return True

    End Function

    ''' <summary>
    ''' Snapshots a non-deleted document and its non-deleted subtable rows into RicalcoliInversi
    ''' under the document's gguid, for RicalcolaDocumentoInverso to replay later. TabelleRicalcolo
    ''' must contain NomeTabella, and Dictionary.Add throws if the gguid is already present. There
    ''' is no Try here, so both exceptions reach the caller. A missing or deleted document adds
    ''' nothing.
    ''' </summary>
    Public Sub AggiungiARicalcoliInversi(ByRef Sistema As CSistema, ByRef RicalcoliInversi As Dictionary(Of String, DatRicalcoloInverso), ByVal NomeTabella As String, ByVal GGUID As String, ByVal TabelleRicalcolo As Dictionary(Of String, DatTabellaRicalcolo))
        '10.6.2021
        Dim TabellaDocumento As DataTable = Sistema.Tabella("SELECT * FROM " & NomeTabella & " WHERE gguid='" & NT.CONVAP(GGUID) & "' AND eli=0")
        If TabellaDocumento.Rows.Count > 0 Then
            Dim Item As DatRicalcoloInverso : Item = New DatRicalcoloInverso
            Item.SottoTabelle = New List(Of DatRicalcoloInverso.DatSottoRicalcoloInverso)
            Item.GGUIDSotto = New List(Of String)
            Item.NomeTabella = NomeTabella
            Item.NomiCampi = TabelleRicalcolo(NomeTabella).NomiCampi
            ' Riga is a new row of the document's table that receives a copy of the values. It is
            ' never added to the table.
            Item.Riga = TabellaDocumento.NewRow
            Item.Parametri = TabelleRicalcolo(NomeTabella).Parametri
            Item.Riga.ItemArray = TabellaDocumento.Rows(0).ItemArray
            For Each NomeSotto As String In TabelleRicalcolo(NomeTabella).SottoTabella
                'Vado a cercar le righe di questo documento da ricalcolare
                Dim TabellaSotto As DataTable = Sistema.Tabella("SELECT * FROM " & NomeSotto & " WHERE gguidp='" & NT.CONVAP(GGUID) & "' AND eli=0")
                If TabellaSotto.Rows.Count > 0 Then
                    Dim ItemSotto As New DatRicalcoloInverso.DatSottoRicalcoloInverso
                    ItemSotto.NomeTabella = NomeSotto
                    ' Clone copies only the schema. Each row is then copied value by value, so the
                    ' snapshot is independent of the queried table.
                    ItemSotto.Tabella = TabellaSotto.Clone
                    For Each RigaSotto As DataRow In TabellaSotto.Rows
                        Dim RigaNew As DataRow
                        RigaNew = ItemSotto.Tabella.NewRow
                        RigaNew.ItemArray = RigaSotto.ItemArray
                        ItemSotto.Tabella.Rows.Add(RigaNew)

                        ' Each snapshot row is also recorded as "subtable|gguid".
                        Item.GGUIDSotto.Add(NomeSotto & "|" & RigaSotto("gguid"))
                    Next
                    Item.SottoTabelle.Add(ItemSotto)
                End If
            Next
            RicalcoliInversi.Add(GGUID, Item)
        End If
        TabellaDocumento.Dispose()
        TabellaDocumento = Nothing
    End Sub

    ''' <summary>
    ''' Downloads the stored file of a row's file field, or its thumbnail when ScaricaThumb is set,
    ''' through the service's file_download action, keyed by table name and row gguid. Returns the
    ''' bytes, or Nothing when the body is empty or the call fails. A 404 is reported as E000 with
    ''' no message, which lets callers tell a missing file from other web errors (E074W) and other
    ''' exceptions (E074).
    ''' </summary>
    Public Function ScaricaFile(ByVal Settaggi As CPocketSell.CSettaggi, ByVal Sistema As CSistema, ByVal NomeTabella As String, ByVal GGUIDRif As String, ByVal ScaricaThumb As Boolean, ByRef errore As CPocketSell.CErrore) As Byte()
        '20.11.2020
        errore.Reset()

        Try


            Dim Ws As New System.Net.WebClient
            Dim Url As String = "https://app.sync-service.example/_sync/?action=file_download&token=" & Settaggi.TokenAccount & "&db=" & Sistema.NomeSistema & "&dos=Windows&dmodel=desktop&gguid=" & GGUIDRif & "&tablename=" & NomeTabella & "&system=" & LCase(MMain.SiglaProgramma)
            If ScaricaThumb Then
                Url &= "&thumb=1"
            End If
            Dim Bytes As Byte() = Ws.DownloadData(Url)

            If Bytes.Length = 0 Then
                Bytes = Nothing
            End If

            Return Bytes
        Catch web As WebException
            If InStr(web.Message, "404") > 0 Then
                errore.CodiceErrore = "E000"
                errore.MessaggioErrore = ""
            Else
                errore.CodiceErrore = "E074W"
                errore.MessaggioErrore = web.Message
            End If
            Return Nothing
        Catch ex As Exception
            errore.CodiceErrore = "E074"
            errore.MessaggioErrore = ex.Message
            Return Nothing
        End Try
    End Function



    ''' <summary>
    ''' Compares a received file-field value (JSON with a gguidfile key) with the local row's value
    ''' and says what the local copy needs. It returns EliminaLocale when the received value is
    ''' empty, Nessuna when both are equal or no row matches, and ScaricaFile when they differ.
    ''' GGUIDOld gets the gguidfile of the local value when deleting and of the received value when
    ''' downloading. Any exception is swallowed and the answer reached so far is returned, e.g.
    ''' EliminaLocale if the local JSON fails to parse.
    ''' </summary>
    Private Function ConfrontaFile(ByVal Sistema As CSistema, ByVal NomeTabella As String, ByVal NomeCampo As String, ByVal GGUIDRiferimento As String, ByVal ValoreConfronto As String, ByRef GGUIDOld As String) As ConfrontoFile
        '20.11.2020
        Dim Risp As ConfrontoFile = ConfrontoFile.Nessuna

        Dim Cursore As DataTable
        Try
            Cursore = Sistema.Tabella("SELECT gguid,[" & NomeCampo & "] FROM " & NomeTabella & " where gguid='" & NT.CONVAP(GGUIDRiferimento) & "'")
            For Each Riga As DataRow In Cursore.Rows
                If ValoreConfronto = "" Then
                    'Eliminazione del file locale
                    Risp = ConfrontoFile.EliminaLocale
                    If Riga(NomeCampo) <> "" Then
                        ' Backslashes are doubled before parsing so that a stored value containing
                        ' raw Windows paths reads as JSON.
                        Dim dati As Dictionary(Of String, Object) = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(Replace(Riga(NomeCampo), "\", "\\"))
                        GGUIDOld = dati("gguidfile").ToString
                    End If
                    Exit For
                ElseIf ValoreConfronto = Riga(NomeCampo) Then
                    'Uguali
                    Risp = ConfrontoFile.Nessuna
                    Exit For
                ElseIf ValoreConfronto <> Riga(NomeCampo) Then
                    '20.11.2020 - cloud
                    Risp = ConfrontoFile.ScaricaFile
                    'Diversi, scarico il file
                    Dim dati As Dictionary(Of String, Object) = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(Replace(ValoreConfronto, "\", "\\"))
                    GGUIDOld = dati("gguidfile").ToString
                    Exit For
                End If
            Next
            Cursore.Dispose()
        Catch ex As Exception

        End Try



        Return Risp
    End Function

    ''' <summary>
    ''' Asks the sync service for the account's cloud storage quota and returns its JSON answer as a
    ''' dictionary. A "KO" answer copies the server's code and message into errore and returns
    ''' Nothing. Any exception gives E282 and Nothing.
    ''' </summary>
    Public Function RecuperaSpazioCloud(ByVal Settaggi As CPocketSell.CSettaggi, ByVal Sistema As CSistema, ByRef errore As CPocketSell.CErrore) As Dictionary(Of String, Object)
        '11.6.2021
        errore.Reset()
        Try

            ' Expect100Continue is a process-wide ServicePointManager setting, so this also
            ' affects requests made later in the process.
            ServicePointManager.Expect100Continue = False

            Dim Request As HttpWebRequest
            ' In debug mode the same request carries an extra debugging session parameter.
            If Not MMain.DebugMode Then
                Request = MMain.NT.CreaConnessioneHTTP("https://app.sync-service.example/_sync/?action=quota&token=" & Settaggi.TokenAccount & "&db=" & Sistema.NomeSistema & "&dos=Windows&dmodel=desktop&system=" & LCase(MMain.SiglaProgramma))
            Else
                Request = MMain.NT.CreaConnessioneHTTP("https://app.sync-service.example/_sync/?action=quota&XDEBUG_SESSION_START=session_name&token=" & Settaggi.TokenAccount & "&db=" & Sistema.NomeSistema & "&dos=Windows&dmodel=desktop&system=" & LCase(MMain.SiglaProgramma))
            End If


            Request.ContentType = "application/json"

            Dim Response As HttpWebResponse = Request.GetResponse

            Dim ResponseStream As New IO.StreamReader(Response.GetResponseStream, System.Text.Encoding.Default)
            Dim JsonRisp As Dictionary(Of String, Object)
            Try
                JsonRisp = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(ResponseStream.ReadToEnd())
            Finally
                'CHIUDO LE CONNESSIONI
                ResponseStream.Close()
                Response.Close()
                ResponseStream.Dispose()
                Response.Dispose()
            End Try
            Response = Nothing
            Request = Nothing

            ' An answer without "result" throws KeyNotFoundException here, which ends as E282.
            If JsonRisp("result") = "KO" Then
                errore.CodiceErrore = JsonRisp("code")
                errore.MessaggioErrore = JsonRisp("message")
                Return Nothing
            End If

            Return JsonRisp

        Catch ex As Exception
            errore.CodiceErrore = "E282"
            errore.MessaggioErrore = ex.Message
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' SecurityProtocol is process-wide. Creating any CSincro forces TLS 1.2 for later HTTPS
    ''' connections in the process, including the WebClient in ScaricaFile.
    ''' </summary>
    Public Sub New()
        '5.6.2023
        System.Net.ServicePointManager.SecurityProtocol = Net.SecurityProtocolType.Tls12
    End Sub

End Class
