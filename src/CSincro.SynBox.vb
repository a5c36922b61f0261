' Builds the outgoing sync packet list from local tables, applies one incoming data packet,
' collects the state-driven recalculation maps, and downloads the welcome and logo images.
' Estrai_SynBOX walks the active tables in so_tables. For each one, Estrai_TabellaXSynBOX reads
' the changed rows and Estrai_RigheXSynBOX turns every row that is not deleted into an "insert"
' dictionary through Estrai_RigaXSynBOX. Pending deletions from lo_cleanbox are then appended as
' "delete" entries. Failures travel through the ByRef errore object, and a Nothing from any level
' makes every caller above it return Nothing, so a partial list is never returned.
Imports System.IO
Imports Newtonsoft.Json
Imports System.Data.SqlClient
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.TextBox
Imports DevExpress.XtraGauges.Core.Base
Imports DevExpress.XtraPivotGrid.PivotGridSerializer
Imports System.Security.Cryptography
Imports FastColoredTextBoxNS
Imports DevExpress.XtraPivotGrid.Conditions
Imports Zenrerex.MUtilsDati
Imports DevExpress.XtraEditors
Imports System.Drawing

Partial Friend Class CSincro

    ''' <summary>
    ''' Keyed by table name. EstraiDocumentiStato takes ByRef parameters with these same names, and
    ''' inside it they shadow these fields.
    ''' </summary>
    Private TabelleRicalcolo As Dictionary(Of String, DatTabellaRicalcolo)
    Private SottoTabelleRicalcolo As Dictionary(Of String, String)
    Private CampiSottoRicalcolo As List(Of String)

#Region "SynBOX"

    ''' <summary>
    ''' Builds one packet: the header columns copied from the row, client set to Rielabora, a fixed
    ''' "insert" command, and "cvalues" holding every column value converted by its field type. On
    ''' an exception it returns Nothing with code E278A.
    ''' </summary>
    Public Function Estrai_RigaXSynBOX(ByVal Sistema As CSistema, ByVal Riga As DataRow, ByVal NomeTabella As String, ByVal Tabella As DataTable, ByVal Campi As Dictionary(Of String, CDati.TipoCampo), ByVal Rielabora As Integer, ByRef errore As CPocketSell.CErrore) As Dictionary(Of String, Object)
        Try
            Dim oggetto As New Dictionary(Of String, Object)
            'Informazioni righa
            oggetto.Add("gguid", Riga.Item("gguid"))
            ' These columns must exist on every synced table; a missing one throws, and the row
            ' ends with E278A.
            oggetto.Add("tid", Riga.Item("tid"))
            oggetto.Add("arc", Riga.Item("arc"))
            oggetto.Add("ut", Riga.Item("ut"))
            oggetto.Add("uta", Riga.Item("uta"))
            oggetto.Add("client", Rielabora)
            oggetto.Add("tablename", NomeTabella)
            ' Every exported row is sent as "insert", whether it was new or changed; deletions
            ' come only from lo_cleanbox in Estrai_SynBOX.
            oggetto.Add("command", "insert")
            Dim values As New Dictionary(Of String, Object)
            For Each colonna As DataColumn In Tabella.Columns
                If Campi.ContainsKey(colonna.ColumnName) Then
                    Select Case Campi(colonna.ColumnName)
                        Case CDati.TipoCampo.ContatoreGlobale
                            values.Add(colonna.ColumnName, DB.ControllaNull(colonna, Riga.Item(colonna.ColumnName)))
                        Case CDati.TipoCampo.Data
                            If Not IsDBNull(Riga.Item(colonna.ColumnName)) Then
                                ' Date fields are sent as the number from NT.TidToNum, and a null
                                ' date becomes 0 instead of a null value.
                                values.Add(colonna.ColumnName, NT.TidToNum(Riga.Item(colonna.ColumnName)))
                            Else
                                values.Add(colonna.ColumnName, 0)
                            End If
                        Case Else
                            ' The lookup key is the table and column joined by a pipe, so table
                            ' "ta" with column "co" checks "ta|co"; only listed pairs go through
                            ' Cripta.
                            If CampiCriptati.Contains(NomeTabella & "|" & colonna.ColumnName) Then
                                values.Add(colonna.ColumnName, Cripta(DB.ControllaNullSYNC(colonna, Riga.Item(colonna.ColumnName))))
                            Else
                                values.Add(colonna.ColumnName, DB.ControllaNullSYNC(colonna, Riga.Item(colonna.ColumnName)))
                            End If

                    End Select
                Else
                    ' Columns without a field type are copied as they are, DBNull included, while
                    ' byte-array columns are left out of the packet altogether.
                    If colonna.DataType.ToString <> "System.Byte[]" Then
                        values.Add(colonna.ColumnName, Riga.Item(colonna.ColumnName))
                    End If
                End If
            Next
            ' The values travel as a JSON string nested inside the packet, so a reader must parse
            ' cvalues a second time.
            oggetto.Add("cvalues", JsonConvert.SerializeObject(values))
            Return oggetto
        Catch ex As Exception
            errore.CodiceErrore = "E278A"
            errore.MessaggioErrore = ex.Message
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Converts the live rows of one table into packets, optionally updating a progress caption.
    ''' Rielabora and the field types are resolved once per table and reused for each row.
    ''' </summary>
    Public Function Estrai_RigheXSynBOX(ByVal Sistema As CSistema, ByVal Tabella As DataTable, ByVal NomeTabella As String, ByRef errore As CPocketSell.CErrore, Optional ByVal NavEtichetta As DevExpress.XtraBars.Navigation.NavButton = Nothing, Optional ByVal BarraEtichetta As DevExpress.XtraBars.Navigation.TileNavPane = Nothing) As List(Of Object)
        errore.Reset()
        Try
            Dim elenco As New List(Of Object)
            Dim Rielabora As Integer = NT.CONVBO(Sistema.RielaboraDatiCloud2)

            'Tipi Campi per parametro attualmente
            Dim dizCampi As Dictionary(Of String, CDati.TipoCampo) = Sistema.ElencoTipoCampi(NomeTabella)


            'GESTIONE INTERAZIONI
            Dim numerorecord As Single = Tabella.Rows.Count
            Dim contarecord As Integer = 0
            ' Starting at 11 makes the first row update the caption whenever segnainterazioni is
            ' below 12. The counter then restarts at 0, so with segnainterazioni 10 the caption
            ' changes on rows 1, 12, 23 and so on.
            Dim numeroreintx As Integer = 11
            Dim usainterazioni As Boolean = False

            ' Progress is shown only when both controls are passed, since the caption and the pane
            ' are both used.
            If Not IsNothing(NavEtichetta) And Not IsNothing(BarraEtichetta) Then
                usainterazioni = True
            End If

            For Each riga As DataRow In Tabella.Rows
                ' Deleted rows are skipped because reading their items would throw. contarecord
                ' counts only live rows, while numerorecord counts all rows.
                If riga.RowState <> DataRowState.Deleted Then

                    If usainterazioni Then
                        numeroreintx = numeroreintx + 1
                        contarecord = contarecord + 1
                        If numeroreintx > segnainterazioni Then
                            BarraEtichetta.BeginUpdate()
                            NavEtichetta.Caption = NT.TR("PREPAREDATATABLESYNC") & " " & NomeTabella & " (" & contarecord & "/" & numerorecord & ")"
                            BarraEtichetta.EndUpdate()
                            ' The refresh repaints the form during the loop, so the caption change
                            ' becomes visible.
                            If Not IsNothing(FM) Then
                                FM.Refresh()
                            End If
                            numeroreintx = 0
                        End If

                    End If

                    Dim sbRiga As Dictionary(Of String, Object) = Estrai_RigaXSynBOX(Sistema, riga, NomeTabella, Tabella, dizCampi, Rielabora, errore)
                    ' The row has already set E278A, so returning here keeps that code; E278 is
                    ' set only for exceptions raised in this method.
                    If IsNothing(sbRiga) Then
                        Return Nothing
                    End If
                    elenco.Add(sbRiga)
                End If
            Next

            Return elenco
        Catch EX As Exception
            errore.CodiceErrore = "E278"
            errore.MessaggioErrore = EX.Message
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Selects the rows whose tid is at least TID, ordered by ind, with the table name and TID
    ''' concatenated into the SQL, and passes them to Estrai_RigheXSynBOX.
    ''' </summary>
    Public Function Estrai_TabellaXSynBOX(ByVal Sistema As CSistema, ByVal TID As Double, ByVal NomeTabella As String, ByRef errore As CPocketSell.CErrore, Optional ByVal NavEtichetta As DevExpress.XtraBars.Navigation.NavButton = Nothing, Optional ByVal BarraEtichetta As DevExpress.XtraBars.Navigation.TileNavPane = Nothing) As List(Of Object)
        errore.Reset()
        Dim elenco As New List(Of Object)
        Try
            '----------------------------------------------------------
            'MODIFICA 11/02/2025
            Dim Tabella As DataTable = Sistema.Tabella("SELECT * FROM " & NomeTabella & " where tid >=" & TID & "  ORDER BY ind")
            '----------------------------------------------------------

            elenco = Estrai_RigheXSynBOX(Sistema, Tabella, NomeTabella, errore, NavEtichetta, BarraEtichetta)
            ' Nothing from the row level is passed straight up with its error code unchanged.
            If IsNothing(elenco) Then
                Return Nothing
            End If
            Return elenco
        Catch EX As Exception
            errore.CodiceErrore = "E071"
            errore.MessaggioErrore = EX.Message
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Assembles the whole outgoing list. Inserts come first, table by table in so_tables ind
    ''' order, and are followed by the deletions recorded in lo_cleanbox.
    ''' </summary>
    Public Function Estrai_SynBOX(ByVal Sistema As CSistema, ByVal TID As Double, ByRef errore As CPocketSell.CErrore, Optional ByVal NavEtichetta As DevExpress.XtraBars.Navigation.NavButton = Nothing, Optional ByVal BarraEtichetta As DevExpress.XtraBars.Navigation.TileNavPane = Nothing) As List(Of Object)
        errore.Reset()
        Try
            Dim Tabella As DataTable = Sistema.Tabella("SELECT * FROM so_tables where eli=0  ORDER BY ind")
            Dim elenco As New List(Of Object)
            For Each riga As DataRow In Tabella.Rows
                If riga.RowState <> 0 Then
                    Dim tabelleXBOX As List(Of Object) = Estrai_TabellaXSynBOX(Sistema, TID, riga.Item("tablename"), errore, NavEtichetta, BarraEtichetta)
                    ' One failing table discards everything collected so far and returns Nothing.
                    If IsNothing(tabelleXBOX) Then
                        Return Nothing
                    End If
                    For Each RigaSynBOX As Object In tabelleXBOX
                        elenco.Add(RigaSynBOX)
                    Next
                End If
            Next

            Dim Rielabora As Integer = NT.CONVBO(Sistema.RielaboraDatiCloud2)
            ' Entries whose gguidrif is '1' or '2' are excluded. Each remaining row becomes a
            ' "delete" packet without cvalues, in TID order.
            Tabella = Sistema.Tabella("SELECT * FROM lo_cleanbox WHERE gguidrif <> '1' and gguidrif <> '2' ORDER BY TID")
            For Each RigaCleanBOX As DataRow In Tabella.Rows
                Dim riga As New Dictionary(Of String, Object)
                ' The gguid and table name are trimmed here, while insert packets carry gguid
                ' untrimmed.
                riga.Add("gguid", Trim(RigaCleanBOX.Item("gguidrif")))
                riga.Add("tid", RigaCleanBOX.Item("tid"))
                riga.Add("arc", RigaCleanBOX.Item("arc"))
                riga.Add("ut", RigaCleanBOX.Item("ut"))
                riga.Add("uta", RigaCleanBOX.Item("uta"))
                riga.Add("client", Rielabora)
                riga.Add("tablename", Trim(RigaCleanBOX.Item("tablename")))
                riga.Add("command", "delete")
                elenco.Add(riga)
            Next

            Return elenco
        Catch ex As Exception
            errore.CodiceErrore = "E072"
            errore.MessaggioErrore = ex.Message
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Reads the status fields (fieldtype 21) and fills the three caller-supplied collections. A
    ''' status field counts only if one of its "state" entries has a non-empty "mov" list. There is
    ''' no Try, so malformed param JSON or a missing "state" or "mov" key throws to the caller.
    ''' </summary>
    Public Sub EstraiDocumentiStato(ByVal Sistema As CSistema, ByRef TabelleRicalcolo As Dictionary(Of String, DatTabellaRicalcolo), ByRef SottoTabelleRicalcolo As Dictionary(Of String, String), ByRef CampiSottoRicalcolo As List(Of String))
        Dim Tabella As DataTable = Sistema.Tabella("SELECT fieldname,tablename,param FROM so_fields WHERE fieldtype=21 AND eli=0")
        For Each riga As DataRow In Tabella.Rows
            ' Nested JSON arrays come back as Json.NET tokens, which is why the states and
            ' movements are iterated as JObject.
            Dim dizionario As Dictionary(Of String, Object) = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(riga.Item("param"))
            For Each dzStato As Newtonsoft.Json.Linq.JObject In dizionario.Item("state")
                If dzStato.Item("mov").Count > 0 Then
                    If Not TabelleRicalcolo.ContainsKey(riga.Item("tablename")) Then
                        Dim ds As New DatTabellaRicalcolo
                        ds.NomeTabella = riga.Item("tablename")
                        ds.NomiCampi = New List(Of String)
                        ds.NomiCampi.Add(riga.Item("fieldname"))
                        ds.SottoTabella = New List(Of String)
                        ' Parametri stores the param of the first qualifying field of the table
                        ' only; later fields of the same table add just their names.
                        ds.Parametri = dizionario
                        TabelleRicalcolo.Add(riga.Item("tablename"), ds)
                    ElseIf Not TabelleRicalcolo.Item(riga.Item("tablename")).NomiCampi.Contains(riga.Item("fieldname")) Then
                        TabelleRicalcolo.Item(riga.Item("tablename")).NomiCampi.Add(riga.Item("fieldname"))
                    End If
                    ' The key joins table and field with a hyphen, and duplicates are ignored.
                    If Not CampiSottoRicalcolo.Contains(riga.Item("tablename") & "-" & riga.Item("fieldname")) Then
                        CampiSottoRicalcolo.Add(riga.Item("tablename") & "-" & riga.Item("fieldname"))
                    End If


                    For Each DatoMovimento As Newtonsoft.Json.Linq.JObject In dzStato.Item("mov")
                        ' The first table that claims a movement table "TA" keeps the mapping, and
                        ' only then is the TA added to that table's SottoTabella list, so a later
                        ' table with the same TA gets neither.
                        If Not SottoTabelleRicalcolo.ContainsKey(DatoMovimento.Item("TA").ToString) Then
                            SottoTabelleRicalcolo.Add(DatoMovimento.Item("TA").ToString, riga.Item("tablename"))
                            If Not TabelleRicalcolo.Item(riga.Item("tablename")).SottoTabella.Contains(DatoMovimento.Item("TA").ToString) Then
                                TabelleRicalcolo.Item(riga.Item("tablename")).SottoTabella.Add(DatoMovimento.Item("TA").ToString)
                            End If
                        End If
                    Next

                End If

            Next

        Next

    End Sub

    ''' <summary>
    ''' Applies one received packet to its table. Each object in values_list is matched to an
    ''' existing row through the key fields, or inserted as a new row, and is then updated with
    ''' every property that is a real column. A table not in ListaTabelle is skipped with True.
    ''' </summary>
    Public Function InstallaPacchettoDati(ByVal settaggi As CPocketSell.CSettaggi, ByRef Sistema As CSistema, ByVal Pacchetto As Dictionary(Of String, Object), ByRef errore As CPocketSell.CErrore) As Boolean
        errore.Reset()
        Try
            If Not Sistema.ListaTabelle.Contains(Pacchetto.Item("tablename").ToString) Then Return True
            Dim tabella As CDati.CTabellaDB = DB.CreaCTabellaDB(Sistema, Pacchetto.Item("tablename").ToString)
            Dim keys As New List(Of String)
            For Each key In Pacchetto.Item("keys_list")
                keys.Add(key.ToString)
            Next
            For Each vls As Newtonsoft.Json.Linq.JObject In Pacchetto.Item("values_list")
                Dim Codice As String = ""
                Dim trovato As Boolean = False
                Dim selectsql As String = ""
                ' These are the property names of this value object; they decide which columns the
                ' UPDATE sets.
                Dim keyss As List(Of String) = vls.Properties.Select(Function(x) x.Name).ToList

                If keys.Count > 0 Then
                    selectsql = "SELECT gguid FROM " & Pacchetto.Item("tablename").ToString & " WHERE "
                    For Each campoKey In keys
                        ' Key names that are not columns of the table are ignored; if none match,
                        ' trovato stays False and a new row is inserted.
                        If tabella.Campi.ContainsKey(campoKey) Then
                            selectsql = selectsql & campoKey & "=" & DB.PreparaCampoDaSincronizzatore(tabella.Campi(campoKey).TipoCampo, Sistema.TipoDB, vls.Item(campoKey)) & " AND "
                            trovato = True
                        End If
                    Next
                    If trovato Then
                        ' This strips the trailing " AND " (five characters): "WHERE a=1 AND b=2
                        ' AND " becomes "WHERE a=1 AND b=2".
                        selectsql = Mid(selectsql, 1, Len(selectsql) - 5)
                        Dim tbl As DataTable = Sistema.Tabella(selectsql)
                        If tbl.Rows.Count > 0 Then
                            ' When several rows match, only the first one returned is updated.
                            Codice = tbl.Rows(0).Item("gguid")
                        Else

                            trovato = False
                        End If
                    End If
                End If

                If Not trovato Then
                    Codice = Guid.NewGuid.ToString()
                    ' The new row gets a fresh GUID, the current user, ind from DB.RecuperaIND and
                    ' empty or zero system columns; the real values arrive in the UPDATE that
                    ' follows.
                    If Sistema.EseguiSQL("INSERT INTO " & Pacchetto.Item("tablename").ToString & "(gguid,utc,tidc,uta,eli,arc,ind,tap,gguidp,dsp,dsc,dsq1,dsq2) VALUES ('" & Codice & "','" & NT.CONVAP(Sistema.NomeUtente) & "'," & NT.NTID() & ",'" & Sistema.IDUtente & "',0,0," & DB.RecuperaIND(Pacchetto.Item("tablename").ToString, Sistema) & ",'','','','',0,0)", errore, "203", False) = False Then Return False
                End If
                ' The flag is reused to record whether any value property matches a column;
                ' without one the UPDATE is skipped, and a freshly inserted row keeps only its
                ' defaults.
                trovato = False
                selectsql = "UPDATE " & Pacchetto.Item("tablename").ToString & " SET "
                For Each campoKey In keyss
                    If tabella.Campi.ContainsKey(campoKey) Then
                        selectsql = selectsql & campoKey & "=" & DB.PreparaCampoDaSincronizzatore(tabella.Campi(campoKey).TipoCampo, Sistema.TipoDB, vls.Item(campoKey)) & ","
                        trovato = True
                    End If
                Next
                ' The trailing comma left by the loop is absorbed by the tid assignment, which is
                ' always appended, so every update also restamps tid with NT.NTID().
                selectsql = selectsql & " tid=" & NT.NTID() & " WHERE gguid='" & Codice & "'"
                If trovato Then If Sistema.EseguiSQL(selectsql, errore, "150", False) = False Then Return False
            Next
        Catch ex As Exception
            errore.CodiceErrore = "E073B"
            errore.MessaggioErrore = ex.Message
            Return False
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Downloads the welcome image, then welcome1 to welcome5, then logo1, storing each as an image
    ''' file. A Nothing buffer with code E000 counts as no file and is skipped; any other code stops
    ''' with False. Exceptions, undecodable images included, return False without setting an error
    ''' code.
    ''' </summary>
    Public Function ScaricaWelcome(ByVal Settaggi As CPocketSell.CSettaggi, ByVal Sistema As CSistema) As Boolean
        Try
            Dim buffer As Byte()
            buffer = ScaricaFile(Settaggi, Sistema, "*welcome*", "welcome", False, Errore)
            If IsNothing(buffer) And Errore.CodiceErrore <> "E000" Then Return False

            'Aggiunta modifica 20240923 per gestire i vari formati (anche i vecchi file caricati)
            If Not IsNothing(buffer) Then
                ' The image is decoded only to choose the extension; the original bytes are stored
                ' unchanged.
                Using ms As New MemoryStream(buffer), im As Image = Image.FromStream(ms)
                Dim estensione As String = "jpg"
                ' Only PNG gets "png"; any other format the image decodes as is stored with "jpg".
                If NT.TipoImmagine(im).Equals(System.Drawing.Imaging.ImageFormat.Png) Then
                    estensione = "png"
                End If
                If DB.InserisciFile(Sistema, "*welcome*", "welcome", "welcome." & estensione, buffer, CDati.CTEMPFile.TipoFile.Immagine, NT.NTID(), Errore) = False Then Return False
                End Using
            End If

            '----------------------------------------------
            ' 2025-2-24
            For progre As Integer = 1 To 5
                ' Each numbered image is independent, so a missing one does not stop the loop, but
                ' a failed download or insert does.
                buffer = ScaricaFile(Settaggi, Sistema, "*welcome*", "welcome" & progre.ToString, False, Errore)
                If IsNothing(buffer) And Errore.CodiceErrore <> "E000" Then Return False
                If Not IsNothing(buffer) Then
                    Using ms As New MemoryStream(buffer), im As Image = Image.FromStream(ms)
                    Dim estensione As String = "jpg"
                    If NT.TipoImmagine(im).Equals(System.Drawing.Imaging.ImageFormat.Png) Then
                        estensione = "png"
                    End If
                    If DB.InserisciFile(Sistema, "*welcome*", "welcome" & progre.ToString, "welcome" & progre.ToString & "." & estensione, buffer, CDati.CTEMPFile.TipoFile.Immagine, NT.NTID(), Errore) = False Then Return False
                    End Using
                End If
            Next


            ' The logo uses its own "*logo*" group and is handled the same way as the welcome
            ' images.
            buffer = ScaricaFile(Settaggi, Sistema, "*logo*", "logo1", False, Errore)
            If IsNothing(buffer) And Errore.CodiceErrore <> "E000" Then Return False
            If Not IsNothing(buffer) Then
                Using ms As New MemoryStream(buffer), im As Image = Image.FromStream(ms)
                Dim estensione As String = "jpg"
                If NT.TipoImmagine(im).Equals(System.Drawing.Imaging.ImageFormat.Png) Then
                    estensione = "png"
                End If
                If DB.InserisciFile(Sistema, "*logo*", "logo1", "logo1." & estensione, buffer, CDati.CTEMPFile.TipoFile.Immagine, NT.NTID(), Errore) = False Then Return False
                End Using
            End If


        Catch EX As Exception
            Return False
        End Try
        Return True
    End Function

#End Region


End Class
