' Writes edited rows back to the database and keeps derived values in step with them. New rows are
' filled with column defaults. Saving inserts a stub record when the row has no stored gguid, then
' writes the columns as UPDATE statements split into batches. Other methods recompute a parent
' flag from its children, and fold pending quantities from source rows into the dsp, dsq1 and dsq2
' columns of target rows, queueing their parent documents in DocumentiInSospesoDaControllare. The
' methods that take errore reset it first; on an exception they set their own code and return
' False or Nothing.
Imports System.Data.SqlClient
Imports System.Data.Common
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports DevExpress.XtraEditors
Imports System.Runtime.InteropServices
Imports MoonSharp.Interpreter
Imports DevExpress.Utils
Imports DevExpress.XtraBars
Imports DevExpress.XtraRichEdit
Imports DevExpress.XtraRichEdit.API.Native

Partial Friend Class CDati

    ''' <summary>
    ''' Sets CampoPadre on the parent record (gguid = GGUIDP) to 1 when no child carries 0 in
    ''' CampoFiglio, and to 0 otherwise. On a failed UPDATE it returns False with errore set by
    ''' EseguiSQL.
    ''' </summary>
    Public Function ControllaRipartitori(ByVal Sistema As CSistema, ByVal TabellaPadre As String, ByVal CampoPadre As String, ByVal TabellaFiglio As String, ByVal CampoFiglio As String, ByVal GGUIDP As String, ByRef errore As CPocketSell.CErrore) As Boolean

        errore.Reset()
        Try

            'Legge tutti i figli
            Dim TabellaFigli As DataTable = Sistema.Tabella("SELECT " & CampoFiglio & " FROM " & TabellaFiglio & " WHERE gguidp='" & GGUIDP & "'")

            'Legge tutti i Padri
            Dim TabellaPadri As DataTable = Sistema.Tabella("SELECT " & CampoPadre & " FROM " & TabellaPadre & " WHERE gguid='" & GGUIDP & "'")

            ' With no parent record there is nothing to update, so this counts as success even if
            ' children exist.
            If TabellaPadri.Rows.Count = 0 Then Return True

            'Controlla i figli
            Dim ValoreCampo As Integer = 1
            ' ValoreCampo starts at 1 and only drops to 0. Children 1,1,0 give 0; children 1,1 or
            ' no children at all give 1.
            For Each Figlio As DataRow In TabellaFigli.Rows
                If Figlio.RowState <> DataRowState.Deleted Then
                    If Figlio(CampoFiglio) = 0 Then ValoreCampo = 0
                End If
            Next

            'AGGIORNAMENTO PADRI
            For Each Padre As DataRow In TabellaPadri.Rows
                If Padre.RowState <> DataRowState.Deleted Then
                    ' Only a parent whose stored value differs is written, and the UPDATE also
                    ' stamps a new tid and the current user in ut.
                    If Padre(CampoPadre) <> ValoreCampo Then
                        Dim SQL As String = "UPDATE " & TabellaPadre & " SET tid=" & NT.NTID() & ","
                        SQL &= "ut='" & NT.CONVAP(Sistema.NomeUtente) & "',"
                        SQL &= CampoPadre & "=" & ValoreCampo & " WHERE gguid='" & GGUIDP & "'"
                        If Sistema.EseguiSQL(SQL, errore, "130", False) = False Then Return False

                        ' The refresh through FM runs only when FM exists, and a failure there
                        ' makes the whole call return False.
                        If Not IsNothing(FM) Then
                            If FM.ForzaAggiornaAnagrafica(TabellaPadre, errore) = False Then Return False
                        End If
                    End If
                End If
            Next

        Catch ex As Exception
            errore.CodiceErrore = "E255"
            errore.MessaggioErrore = ex.Message
            Return False
        End Try

        Return True

    End Function

    ''' <summary>
    ''' Builds a new row whose every column holds ValoreDefaultRiga's default for that column, then
    ''' appends it to the caller's table.
    ''' </summary>
    Public Function AggiungiRigaVuota(ByVal Sistema As CSistema, ByRef Tabella As DataTable, ByRef errore As CPocketSell.CErrore) As DataRow
        errore.Reset()
        Try

            Dim R As DataRow = Tabella.NewRow
            Dim v As Object
            Dim uta As Boolean = False
            For Each Colonna As DataColumn In Tabella.Columns
                v = ValoreDefaultRiga(Colonna)
                R(Colonna.ColumnName) = v
                If Colonna.ColumnName = "uta" Then uta = True
            Next
            ' The uta column takes the current user ID in place of its default, but only when the
            ' table has that column and Sistema is given.
            If uta = True AndAlso IsNothing(Sistema) = False Then
                R("uta") = Sistema.IDUtente
            End If
            ' Once added, the row belongs to Tabella, so the caller sees it among the table's rows
            ' as well as through the return value.
            Tabella.Rows.Add(R)

            Return R


        Catch ex As Exception
            errore.CodiceErrore = "E038"
            errore.MessaggioErrore = ex.Message
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Writes one row to NomeTabella and returns True on success. Nothing is written unless the row
    ''' is new, its NN flag is set, the table has no NN column, or ForzaSalvataggio is True.
    ''' </summary>
    Public Function SalvaDatiRiga(ByVal NomeTabella As String, ByRef Riga As DataRow, ByVal Sistema As CSistema, ByRef errore As CPocketSell.CErrore, Optional ByVal ControlloTabella As CTabella = Nothing, Optional ByVal ForzaSalvataggio As Boolean = False) As Boolean
        errore.Reset()

        Try

            Dim ElencoCampiDaTradurre As Dictionary(Of String, Dictionary(Of String, CDati.CValoriElenco)) = Nothing
            Dim ElencoCampi As Dictionary(Of String, CDati.CCampoControllo) = Nothing
            ' List values are translated only when both the table's control and the database
            ' translations exist; otherwise ElencoCampi stays Nothing and values are stored as
            ' they are.
            If Not IsNothing(ControlloTabella) And Not IsNothing(NT.TraduzioniDataBase) Then
                ElencoCampiDaTradurre = ControlloTabella.ElencoCampiDaTradurre
                ElencoCampi = ControlloTabella.ElencoCampi
            End If

            Dim T As DataTable = Riga.Table
            Dim ControllaNN As Boolean = False
            If T.Columns.Contains("NN") Then
                ControllaNN = Riga("NN")
            Else
                ControllaNN = True
            End If

            If ForzaSalvataggio = True Then ControllaNN = True

            ' An empty gguid, or one of exactly six characters, counts as not yet stored: a record
            ' is inserted first and the full UPDATE is forced.
            If Riga("gguid") = "" Or Len(Riga("gguid")) = 6 Then

                ControllaNN = True

                Dim NuovoGGUID As String = Guid.NewGuid.ToString

                ' The INSERT writes only the key and the creation columns utc and tidc. Riga then
                ' takes the new gguid, so the UPDATE below finds the inserted record.
                If Sistema.EseguiSQL("INSERT INTO " & NomeTabella & "(gguid,utc,tidc) VALUES ('" & NuovoGGUID & "','" & NT.CONVAP(Sistema.NomeUtente) & "'," & NT.NTID() & ")", errore, "131", False) = False Then Return False

                Riga("gguid") = NuovoGGUID

            End If

            If ControllaNN = True Then

                ' tid and ut are set in the row before the column loop, so they go out with the
                ' same UPDATE.
                Riga("tid") = NT.NTID
                Riga("ut") = Sistema.NomeUtente

                Dim SQL As String = "UPDATE " & NomeTabella & " SET "
                Dim CampiDaModificare As Integer = 0
                For Each Colonna As DataColumn In T.Columns
                    ' gguid is the WHERE key and utc/tidc are written only by the INSERT. NN and
                    ' CC are reset in the row at the end and are never stored.
                    If Colonna.ColumnName <> "gguid" And
                        Colonna.ColumnName <> "NN" And
                        Colonna.ColumnName <> "CC" And
                        Colonna.ColumnName <> "utc" And
                        Colonna.ColumnName <> "tidc" Then
                        Select Case Colonna.DataType.ToString
                            Case "System.String"
                                Dim ValoreStringa As String = ""
                                If IsDBNull(Riga(Colonna.ColumnName)) Then
                                    ' A null string is also replaced in the row itself, so the row
                                    ' matches the empty text sent to the database.
                                    Riga(Colonna.ColumnName) = ""
                                Else
                                    ValoreStringa = Riga(Colonna.ColumnName)
                                End If
                                ' Translation changes only the text placed in the SQL. Riga keeps
                                ' the value it was given.
                                If Not IsNothing(ElencoCampi) AndAlso (ElencoCampi.ContainsKey(Colonna.ColumnName) And ElencoCampiDaTradurre.ContainsKey(Colonna.ColumnName)) Then
                                    If ElencoCampi(Colonna.ColumnName).TipoCampo = TipoCampo.ElencoCheck And ValoreStringa <> "" Then
                                        ' For a multi-choice value each trimmed item is translated
                                        ' on its own: "a, b" with only "a" mapped to "A" is stored
                                        ' as "A, b".
                                        Dim Valori = Split(ValoreStringa, ",")
                                        Dim NewValoreStringa As String = ""
                                        For Each v As String In Valori
                                            v = Trim(v)
                                            If ElencoCampiDaTradurre(Colonna.ColumnName).ContainsKey(v) Then
                                                NewValoreStringa &= ElencoCampiDaTradurre(Colonna.ColumnName)(v).Valore & ", "
                                            Else
                                                NewValoreStringa &= v & ", "
                                            End If
                                        Next
                                        ' Removes the trailing ", " left by the loop; the
                                        ' ValoreStringa <> "" test guarantees at least one item.
                                        ValoreStringa = NewValoreStringa.Substring(0, Len(NewValoreStringa) - 2)
                                    End If
                                    If ElencoCampi(Colonna.ColumnName).TipoCampo = TipoCampo.Elenco And ValoreStringa <> "" Then
                                        If ElencoCampiDaTradurre(Colonna.ColumnName).ContainsKey(ValoreStringa) Then
                                            ValoreStringa = ElencoCampiDaTradurre(Colonna.ColumnName)(ValoreStringa).Valore
                                        End If
                                    End If
                                End If
                                SQL &= " [" & Colonna.ColumnName & "]='" & Replace(ValoreStringa, "'", "''") & "',"
                                CampiDaModificare += 1
                            Case "System.Double", "System.Int32", "System.Single"
                                If IsDBNull(Riga(Colonna.ColumnName)) Then
                                    Riga(Colonna.ColumnName) = 0
                                End If
                                ' NaN or infinite numbers are left out of the UPDATE, so the
                                ' stored value of that column stays as it was.
                                If Not Double.IsNaN(Riga(Colonna.ColumnName)) And Not Double.IsInfinity(Riga(Colonna.ColumnName)) Then
                                    ' The row value's text may use a comma as decimal separator,
                                    ' and SQL needs a dot: 3,5 is written as 3.5.
                                    SQL &= " [" & Colonna.ColumnName & "]=" & Replace(Riga(Colonna.ColumnName).ToString, ",", ".") & ","
                                    CampiDaModificare += 1
                                End If
                            Case "System.Boolean"
                                If IsDBNull(Riga(Colonna.ColumnName)) Then
                                    Riga(Colonna.ColumnName) = False
                                End If
                                SQL &= " [" & Colonna.ColumnName & "]=" & NT.CONVBO(Riga(Colonna.ColumnName)) & ","
                                CampiDaModificare += 1
                            Case "System.DateTime"
                                If Not IsDBNull(Riga(Colonna.ColumnName)) Then
                                    ' The date literal is built by NT.NDATASQL for the database
                                    ' type in Sistema.TipoDB; a null date is written as NULL.
                                    SQL &= " [" & Colonna.ColumnName & "]=" & NT.NDATASQL(Riga(Colonna.ColumnName), Sistema.TipoDB) & ","
                                Else
                                    SQL &= " [" & Colonna.ColumnName & "]=NULL,"
                                End If
                                CampiDaModificare += 1
                            Case "System.Byte[]"
                                ' Only non-null byte columns whose name starts with "thumb_" are
                                ' saved, each through its own parameterised statement. They are
                                ' never part of the batched UPDATE.
                                If Not IsDBNull(Riga(Colonna.ColumnName)) = True And Mid(Colonna.ColumnName, 1, 6) = "thumb_" Then
                                    Sistema.SalvaFile("UPDATE " & NomeTabella & " SET " & Colonna.ColumnName & "=@f WHERE GGUID='" & Riga("gguid") & "'", CDati.CTEMPFile.TipoFile.Immagine, Riga(Colonna.ColumnName), Riga("gguid"), True, errore)
                                End If
                            Case Else
                                ' A column of any other type only raises a message box and is left
                                ' out of the UPDATE.
                                NT.CBOX("Tipo di dati " & Colonna.DataType.ToString & " non gestito! (SalvaDatiRiga)", FMessaggio.TipoPulsanti.OK, FMessaggio.TipoIcona.Errore, "OK")
                        End Select
                    End If
                    ' Once the statement passes 1000 characters it is sent and a new one is
                    ' started. A wide row thus goes out as several UPDATEs on the same gguid, each
                    ' with at least one column.
                    If Len(SQL) > 1000 And CampiDaModificare > 0 Then
                        ' Mid drops the trailing comma left by the last "column=value," pair
                        ' before the WHERE clause is added.
                        SQL = Mid(SQL, 1, Len(SQL) - 1) & " WHERE gguid='" & Riga("gguid") & "'"
                        If Sistema.EseguiSQL(SQL, errore, "132", False) = False Then Return False
                        SQL = "UPDATE " & NomeTabella & " SET "
                        CampiDaModificare = 0
                    End If
                Next

                ' Sends whatever is left after the loop; when the last batch already went out,
                ' CampiDaModificare is 0 and nothing is sent.
                If CampiDaModificare > 0 Then
                    SQL = Mid(SQL, 1, Len(SQL) - 1) & " WHERE gguid='" & Riga("gguid") & "'"
                    If Sistema.EseguiSQL(SQL, errore, "132", False) = False Then Return False
                End If

                ' Clearing NN and CC marks the row as saved, so a later call without
                ' ForzaSalvataggio skips it.
                If T.Columns.Contains("NN") Then Riga("NN") = False
                If T.Columns.Contains("CC") Then Riga("CC") = 0

            End If

        Catch ex As Exception
            errore.CodiceErrore = "E039"
            errore.MessaggioErrore = ex.Message
            Return False
        End Try

        Return True

    End Function

    ''' <summary>
    ''' For each source row, parses its dsc JSON (C = quantity column, NT = target table, ARC, LV,
    ''' and GU = list of {G, Q1, Q2}). It records the source's Q1/Q2 in each target row's dsp JSON
    ''' and stores the capped totals in dsq1 and dsq2.
    ''' </summary>
    Public Function AggiornaQtaRigheDocumentoInSospeso(ByVal Sistema As CSistema, ByVal ElencoDSC As List(Of DataRow), ByRef tabellefatte As List(Of String), ByRef errore As CPocketSell.CErrore) As Boolean
        errore.Reset()
        Try
            Dim ElencoSQL As New List(Of Object())
            Dim trovato As Boolean = False
            For Each R As DataRow In ElencoDSC
                Dim mydsc As JObject = JsonConvert.DeserializeObject(Of JObject)(R("dsc"))
                If IsNothing(mydsc) = False Then
                    Dim gu As JArray = CType(mydsc("GU"), JArray)
                    If IsNothing(gu) = False Then
                        For Each myg As JObject In gu
                            'cerca solo per calcolare le qta maggiori
                            Dim T As DataTable = Sistema.Tabella("SELECT gguidp,tap,dsc,dsp,dsq1,dsq2," & IdentificatoreSQL(mydsc("C").ToString) & " FROM " & IdentificatoreSQL(mydsc("NT").ToString) & " WHERE gguid='" & Replace(myg("G").ToString, "'", "''") & "' and eli=0")
                            If T.Rows.Count > 0 Then
                                'salva la tabella interessata (tap)
                                If tabellefatte.Contains(T.Rows(0).Item("tap")) = False Then
                                    tabellefatte.Add(T.Rows(0).Item("tap"))
                                End If
                                Dim campocalcolo = mydsc("C").ToString
                                ' Q1 and Q2 are capped at the target's quantity: with a quantity
                                ' of 5, Q1 = 8 becomes 5. These changes touch only the parsed
                                ' JSON, never the source's dsc column.
                                If CSng(myg("Q1")) > T.Rows(0).Item(campocalcolo) Then myg("Q1") = CSng(T.Rows(0).Item(campocalcolo))
                                If CSng(myg("Q2")) > T.Rows(0).Item(campocalcolo) Then myg("Q2") = CSng(T.Rows(0).Item(campocalcolo))
                                ' A target quantity of 0 forces both values to 1, so a
                                ' zero-quantity row still gets a non-zero entry.
                                If CSng(T.Rows(0).Item(campocalcolo)) = 0 Then
                                    myg("Q1") = 1
                                    myg("Q2") = 1
                                End If
                                'aggiorna la colonna in sospeso con le qta
                                Dim mydsp As JObject = JsonConvert.DeserializeObject(Of JObject)(T.Rows(0).Item("dsp"))
                                Dim myguP As JArray = Nothing
                                ' A target without dsp gets a fresh header copied from the
                                ' source's dsc, with an empty GU list.
                                If IsNothing(mydsp) Then
                                    mydsp = New JObject
                                    mydsp.Add("C", campocalcolo)
                                    mydsp.Add("NT", mydsc("NT").ToString)
                                    mydsp.Add("ARC", CInt(mydsc("ARC")))
                                    mydsp.Add("LV", mydsc("LV").ToObject(Of Integer)())

                                    myguP = New JArray
                                    mydsp.Add("GU", myguP)
                                Else
                                    myguP = CType(mydsp("GU"), JArray)
                                    If IsNothing(myguP) Then
                                        myguP = New JArray
                                        mydsp("GU") = myguP
                                    End If
                                End If
                                'cerco se il cliente e' presente
                                trovato = False
                                For Each myrigap As JObject In myguP
                                    If myrigap("G").ToString = R("gguid") Then
                                        myrigap("Q1") = CSng(myg("Q1"))
                                        myrigap("Q2") = CSng(myg("Q2"))
                                        trovato = True
                                    End If
                                Next

                                If trovato = False Then
                                    Dim myrigap1 = New JObject
                                    myrigap1.Add("G", CStr(R("gguid")))
                                    myrigap1.Add("Q1", CSng(myg("Q1")))
                                    myrigap1.Add("Q2", CSng(myg("Q2")))
                                    myguP.Add(myrigap1)
                                End If
                                'aggiorna la qta nella colonna in sospeso
                                Dim dsq1 As Single = 0
                                Dim dsq2 As Single = 0
                                For Each myrigap As JObject In myguP
                                    dsq1 += CSng(myrigap("Q1"))
                                    dsq2 += CSng(myrigap("Q2"))
                                Next
                                If dsq1 > T.Rows(0).Item(campocalcolo) Then
                                    dsq1 = CSng(T.Rows(0).Item(campocalcolo))
                                End If
                                If dsq2 > T.Rows(0).Item(campocalcolo) Then
                                    dsq2 = CSng(T.Rows(0).Item(campocalcolo))
                                End If
                                If T.Rows(0).Item(campocalcolo) = 0 Then
                                    dsq1 = 1
                                    dsq2 = 1
                                End If
                                'crea la sql
                                Dim SQL As String = "UPDATE " & IdentificatoreSQL(mydsc("NT").ToString) & " SET tid=" & NT.NTID() & ","
                                SQL &= "ut='" & NT.CONVAP(Sistema.NomeUtente) & "',"
                                SQL &= "dsq1=" & NT.CONVI(dsq1) & ","
                                SQL &= "dsq2=" & NT.CONVI(dsq2) & ","
                                SQL &= "dsp='" & Replace(JsonConvert.SerializeObject(mydsp), "'", "''") & "'"
                                SQL &= " WHERE gguid='" & Replace(myg("G").ToString, "'", "''") & "'"
                                If Sistema.EseguiSQL(SQL, errore, "137", False) = False Then Return False

                                ' Each parent document is queued once, along with its tap, target
                                ' table, ARC and LV, for a later check.
                                If T.Rows(0).Item("gguidp") <> "" AndAlso DocumentiInSospesoDaControllare.ContainsKey(T.Rows(0).Item("gguidp")) = False Then
                                    DocumentiInSospesoDaControllare.Add(T.Rows(0).Item("gguidp"), New Object() {T.Rows(0).Item("tap"), T.Rows(0).Item("gguidp"), mydsc("NT").ToString, CInt(mydsc("ARC")), mydsc("LV").ToObject(Of Integer)()})
                                End If
                            End If
                        Next
                    End If
                End If
            Next

        Catch ex As Exception
            errore.CodiceErrore = "E040"
            errore.MessaggioErrore = ex.Message
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Wraps a name in square brackets and doubles any closing bracket inside it: a]b becomes
    ''' [a]]b].
    ''' </summary>
    Private Shared Function IdentificatoreSQL(ByVal Nome As String) As String
        Return "[" & Replace(Nome, "]", "]]") & "]"
    End Function

    ''' <summary>
    ''' Returns the text for one cell. When formatting is requested and the column is a known field
    ''' of its table, the field's type, parameters and style decide the text; otherwise the column's
    ''' .NET type does.
    ''' </summary>
    Public Function ConvertiValoreRigaInStringa(ByVal Sistema As CSistema, ByVal Colonna As System.Data.DataColumn, ByVal ValoreCampo As Object, Optional ByVal FormattaValore As Boolean = True) As String

        Try

            Dim TB As CTabellaDB

            If FormattaValore = True Then

                ' CreaCTabellaDB caches each table per system, so calling this for many cells of
                ' one table reads so_tables and so_fields only once.
                TB = CreaCTabellaDB(Sistema, Colonna.Table.TableName)
                If IsNothing(TB) = False Then
                    If TB.ListaCampi.Contains(Colonna.ColumnName) Then
                        Return ConvertiValoreCampoInStringa(Sistema, TB.Campi(Colonna.ColumnName).TipoCampo, TB.Campi(Colonna.ColumnName).Parametri, TB.Campi(Colonna.ColumnName).Stile, ValoreCampo, True)
                    End If
                End If

            End If

            ' Fallback when formatting is off, or the table or column has no field description.
            Select Case Colonna.DataType.ToString
                Case "System.DateTime"
                    If IsDBNull(ValoreCampo) Then
                        Return ""
                    Else
                        ' The short date format comes from the current culture; a null date gives
                        ' an empty string.
                        Return CDate(ValoreCampo).ToShortDateString
                    End If
                Case "System.String"
                    If IsDBNull(ValoreCampo) Then ValoreCampo = ""
                    Return ValoreCampo
                Case "System.Double", "System.Int32", "System.Single"
                    If IsDBNull(ValoreCampo) Then ValoreCampo = 0
                    ' Nulls become 0, and a comma decimal separator becomes a dot: 3,5 is returned
                    ' as "3.5".
                    Return Replace(ValoreCampo.ToString, ",", ".")
                Case "System.Boolean"
                    If ValoreCampo = True Then
                        Return "1"
                    Else
                        Return "0"
                    End If
                Case Else
                    NT.CBOX("Tipo di dati " & Colonna.DataType.ToString & " non gestito! (ConvertiValoreRigaInStringa)", FMessaggio.TipoPulsanti.OK, FMessaggio.TipoIcona.Errore, "OK")
                    Return ""
            End Select

        Catch

            ' Any error while converting yields an empty string, so callers cannot tell a failure
            ' from an empty value.
            Return ""

        End Try

    End Function

End Class
