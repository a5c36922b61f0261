' Builds a new detail record as a copy of an existing one, for the same table or another one, and
' returns it ready for editing or returns Nothing with errore filled in. The copy is made in three
' stages. First, main fields are copied by matching name and then by explicit FROM/TO mappings
' read from the "duplications_fields" parameter of the source table. Second, the rows of each
' additional table are copied with fresh identifiers. Third, the source's ripartitori and a forced
' expression recalculation are run on the new record. The three lists of rules are rebuilt for
' each table they apply to.
Imports Newtonsoft
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports System.Data
Imports System.IO
Imports System.Security.Cryptography
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraGrid.Views.Layout
Imports DevExpress.XtraTreeList
Imports DevExpress.XtraEditors
Imports NCalc
Imports DevExpress.XtraScheduler
Imports MoonSharp.Interpreter
Imports System.Xml.XPath
Partial Friend Class CPocketSell

    ''' <summary>
    ''' Error codes tell the caller where the copy stopped: S1 means the source has temp files in
    ''' edit mode, E302 the main fields, E303 the additional tables, and E304 anything else. A False
    ''' from a ripartitore or from the recalculation returns Nothing without a code set here.
    ''' </summary>
    Function DuplicaDettaglio(Dettaglio As IDettaglio, NomeTabella As String, GGUIDSchema As String, ByRef errore As CPocketSell.CErrore) As IDettaglio
        ' Clears any earlier state so the caller sees only this call's outcome in errore.
        errore.Reset()
        Try
            ' Both conditions are always evaluated, because the code uses And rather than AndAlso.
            ' The copy is refused only when temp files are pending while MODATT is set.
            If Dettaglio.ElencoTEMPFile.Count > 0 And Dettaglio.MODATT Then
                errore.CodiceErrore = "S1"
                errore.MessaggioErrore = NT.TR("SAVEFIRSTCARDDUP")
                Return Nothing
            End If
            Dim NDettaglio As IDettaglio = Nothing
            ' NR is written into every copied "arc" field and row, and it stays 0 on every path,
            ' including when the table names differ.
            Dim NR As Integer = 0
            ' An empty schema id selects CDettaglioMobile; any other value builds a CDettaglio
            ' bound to that schema.
            If GGUIDSchema = "" Then
                NDettaglio = New CDettaglioMobile
                NDettaglio.NomeTabella = NomeTabella
            Else
                NDettaglio = New CDettaglio
                NDettaglio.NomeTabella = NomeTabella
                CType(NDettaglio, CDettaglio).GGUIDSchema = GGUIDSchema
            End If
            If LCase(Dettaglio.NomeTabella) <> LCase(NomeTabella) Then
                NR = 0
            End If
            ' The icon is looked up for the target table, not the source, so a copy into another
            ' table shows that table's icon.
            NDettaglio.IconaBianca = FM.TrovaIconaBianca(NomeTabella)
            Dim CampiDaNonDuplicare As New List(Of String)
            Dim CampiDaDuplicare As New List(Of Object())
            Dim CampiSaltati As New List(Of String)
            ' Each rule entry names a target table and a list of fields. For example,
            ' {"FROM":"a","TO":"b","SKIP":0} puts a in CampiSaltati and the pair (a,b) in
            ' CampiDaDuplicare, while {"FROM":"a","TO":"a","SKIP":1} puts "a|a" in
            ' CampiDaNonDuplicare. All names first pass through NT.NPAR.
            If Dettaglio.TabellaDB.Parametri.ContainsKey("duplications_fields") Then
                For Each Duplic As JObject In Dettaglio.TabellaDB.Parametri("duplications_fields")
                    ' The entry's tablename must equal the lowercased target name; entries for
                    ' other tables are ignored here and used later by the additional-table pass.
                    If Duplic("tablename") = LCase(NomeTabella) Then
                        For Each campo As JObject In Duplic("fields")
                            If CInt(campo("SKIP")) = 1 Then
                                CampiDaNonDuplicare.Add(NT.NPAR(campo("FROM").ToString) + "|" + NT.NPAR(campo("TO").ToString))
                            Else
                                CampiSaltati.Add(NT.NPAR(campo("FROM").ToString))
                                CampiDaDuplicare.Add({NT.NPAR(campo("FROM").ToString), NT.NPAR(campo("TO").ToString)})
                            End If

                        Next
                    End If
                Next
            End If
            ' Iterates a snapshot of the source field names, so the loop does not depend on the
            ' dictionary while the new record is filled.
            Dim ListaCampi As List(Of String) = New List(Of String)(Dettaglio.ElencoCampi.Keys)
            ' The type table is loaded once and passed to every GruppoCampo call below, so fields
            ' are compared by type group rather than exact type.
            Dim ElencoTipiCampi As Dictionary(Of String, Object()) = DB.ElencoTipoCampi(True)
            Try
                For Each NomeCampo As String In ListaCampi
                    ' Signature fields are never copied. Source fields that have a non-skip
                    ' mapping are left out of the same-name pass, so they reach the target only
                    ' through their mapped name.
                    If Not (Dettaglio.ElencoCampi(NomeCampo).TipoCampo = CDati.TipoCampo.Firma) And Not (CampiSaltati.Contains(NomeCampo)) Then
                        ' The per-field Try swallows any failure. A missing target field or a
                        ' failed cast leaves that target field at its default and moves on to the
                        ' next name.
                        Try
                            ' Reserved system fields get fresh or neutral values instead of the
                            ' source's: identifiers are cleared or regenerated, counters are
                            ' zeroed, and arc gets NR.
                            Select Case NomeCampo
                                Case "gguid"
                                    NDettaglio.ElencoCampi(NomeCampo)(False) = ""
                                Case "gguidp"
                                    NDettaglio.ElencoCampi(NomeCampo)(False) = ""
                                Case "tid"
                                    NDettaglio.ElencoCampi(NomeCampo)(False) = NTID()
                                Case "arc"
                                    NDettaglio.ElencoCampi(NomeCampo)(False) = NR
                                ' exp and tap have empty branches, so the new record keeps
                                ' whatever value it was created with.
                                Case "exp"
                                Case "ind"
                                    ' ind is fetched from DB.RecuperaIND for the target table
                                    ' instead of being copied from the source.
                                    NDettaglio.ElencoCampi(NomeCampo)(False) = DB.RecuperaIND(NDettaglio.NomeTabella, Sistema)
                                Case "tap"
                                Case "dsp"
                                    NDettaglio.ElencoCampi(NomeCampo)(False) = ""
                                Case "dsc"
                                    NDettaglio.ElencoCampi(NomeCampo)(False) = ""
                                Case "dsq1"
                                    NDettaglio.ElencoCampi(NomeCampo)(False) = 0
                                Case "dsq2"
                                    NDettaglio.ElencoCampi(NomeCampo)(False) = 0
                                Case "eli"
                                    NDettaglio.ElencoCampi(NomeCampo)(False) = 0
                                Case Else
                                    ' Only a skip entry whose FROM and TO are both this name
                                    ' blocks the same-name copy. A skip pair with different names
                                    ' has no effect here.
                                    If NDettaglio.ElencoCampi.ContainsKey(NomeCampo) And Not (CampiDaNonDuplicare.Contains(NomeCampo + "|" + NomeCampo)) Then
                                        ' Copying requires both fields to fall in the same type
                                        ' group. Global counters in the target are never
                                        ' overwritten, so they keep their own numbering.
                                        If DB.GruppoCampo(NDettaglio.ElencoCampi(NomeCampo).TipoCampo, ElencoTipiCampi) = DB.GruppoCampo(Dettaglio.ElencoCampi(NomeCampo).TipoCampo, ElencoTipiCampi) And Not (NDettaglio.ElencoCampi(NomeCampo).TipoCampo = CDati.TipoCampo.ContatoreGlobale) Then
                                            NDettaglio.ElencoCampi(NomeCampo)(False) = Dettaglio.ElencoCampi(NomeCampo)(False)
                                            ' Controllo(True) pushes the value into the visible
                                            ' control, keeping the form in step with the stored
                                            ' value when a control exists.
                                            If Not IsNothing(NDettaglio.ElencoCampi(NomeCampo).Controllo) Then NDettaglio.ElencoCampi(NomeCampo).Controllo(True) = Dettaglio.ElencoCampi(NomeCampo)(False)
                                            If NDettaglio.ElencoCampi(NomeCampo).TipoCampo = CDati.TipoCampo.Immagine Then
                                                ' Images travel through the controls themselves, so
                                                ' an image is only carried over when the source has
                                                ' a control loaded.
                                                If Not IsNothing(Dettaglio.ElencoCampi(NomeCampo).Controllo) Then CType(NDettaglio.ElencoCampi(NomeCampo).Controllo, CImmagine).TextEdit1.Image = CType(Dettaglio.ElencoCampi(NomeCampo).Controllo, CImmagine).TextEdit1.Image
                                            End If
                                            If NDettaglio.ElencoCampi(NomeCampo).TipoCampo = CDati.TipoCampo.SottoTabella Then
                                                ' Sub-table, file, document-state and geo fields
                                                ' keep extra data in companion fields named with a
                                                ' prefix plus the field name, such as gguid_x,
                                                ' file_x, dat_x, lat_x and lng_x. These are copied
                                                ' alongside the main value.
                                                NDettaglio.ElencoCampi("gguid_" + NomeCampo)(False) = Dettaglio.ElencoCampi("gguid_" + NomeCampo)(False)
                                            End If
                                            If NDettaglio.ElencoCampi(NomeCampo).TipoCampo = CDati.TipoCampo.File Then
                                                NDettaglio.ElencoCampi("file_" + NomeCampo)(False) = Dettaglio.ElencoCampi("file_" + NomeCampo)(False)
                                                If Not IsNothing(NDettaglio.ElencoCampi(NomeCampo).Controllo) Then CType(NDettaglio.ElencoCampi(NomeCampo).Controllo, CFile).TextEdit1.Text = Dettaglio.ElencoCampi("file_" + NomeCampo)(False)
                                            End If
                                            If NDettaglio.ElencoCampi(NomeCampo).TipoCampo = CDati.TipoCampo.StatoDocumento Then NDettaglio.ElencoCampi("dat_" + NomeCampo)(False) = Dettaglio.ElencoCampi("dat_" + NomeCampo)(False)
                                            If NDettaglio.ElencoCampi(NomeCampo).TipoCampo = CDati.TipoCampo.PosizioneGeografica Then
                                                NDettaglio.ElencoCampi("dat_" + NomeCampo)(False) = Dettaglio.ElencoCampi("dat_" + NomeCampo)(False)
                                                NDettaglio.ElencoCampi("lat_" + NomeCampo)(False) = Dettaglio.ElencoCampi("lat_" + NomeCampo)(False)
                                                NDettaglio.ElencoCampi("lng_" + NomeCampo)(False) = Dettaglio.ElencoCampi("lng_" + NomeCampo)(False)
                                            End If
                                        End If
                                    End If
                            End Select
                        Catch ex As Exception
                        End Try
                    End If
                Next

                    ' Runs after the same-name pass, so mapped values override it. Each mapping has
                    ' its own Try, so a failure leaves that target at its default and the loop goes on.
                    For Each Campo() As Object In CampiDaDuplicare
                        Try
                        ' The source must have FROM, the target must have TO, and the exact
                        ' FROM|TO pair must not also be listed with SKIP=1.
                        If Dettaglio.ElencoCampi.ContainsKey(Campo(0)) And NDettaglio.ElencoCampi.ContainsKey(Campo(1)) And Not (CampiDaNonDuplicare.Contains(Campo(0) & "|" & Campo(1))) Then
                            If DB.GruppoCampo(NDettaglio.ElencoCampi(Campo(1)).TipoCampo, ElencoTipiCampi) = DB.GruppoCampo(Dettaglio.ElencoCampi(Campo(0)).TipoCampo, ElencoTipiCampi) And Not (NDettaglio.ElencoCampi(Campo(1)).TipoCampo = CDati.TipoCampo.ContatoreGlobale) Then
                                NDettaglio.ElencoCampi(Campo(1))(False) = Dettaglio.ElencoCampi(Campo(0))(False)
                                If Not IsNothing(NDettaglio.ElencoCampi(Campo(1)).Controllo) Then NDettaglio.ElencoCampi(Campo(1)).Controllo(True) = Dettaglio.ElencoCampi(Campo(0))(False)
                                If NDettaglio.ElencoCampi(Campo(1)).TipoCampo = CDati.TipoCampo.Immagine Then
                                    ' This branch checks both controls, unlike the same-name pass,
                                    ' because FROM and TO may belong to different forms or types.
                                    If Not IsNothing(Dettaglio.ElencoCampi(Campo(0)).Controllo) AndAlso Not IsNothing(NDettaglio.ElencoCampi(Campo(1)).Controllo) Then CType(NDettaglio.ElencoCampi(Campo(1)).Controllo, CImmagine).TextEdit1.Image = CType(Dettaglio.ElencoCampi(Campo(0)).Controllo, CImmagine).TextEdit1.Image
                                End If
                                If NDettaglio.ElencoCampi(Campo(1)).TipoCampo = CDati.TipoCampo.SottoTabella Then
                                    ' Companion fields are read with the source name and written
                                    ' with the target name. For example, mapping a to b copies
                                    ' gguid_a into gguid_b.
                                    NDettaglio.ElencoCampi("gguid_" & Campo(1))(False) = Dettaglio.ElencoCampi("gguid_" & Campo(0))(False)
                                End If
                                If NDettaglio.ElencoCampi(Campo(1)).TipoCampo = CDati.TipoCampo.File Then
                                    NDettaglio.ElencoCampi("file_" & Campo(1))(False) = Dettaglio.ElencoCampi("file_" & Campo(0))(False)
                                    If Not IsNothing(NDettaglio.ElencoCampi(Campo(1)).Controllo) Then CType(NDettaglio.ElencoCampi(Campo(1)).Controllo, CFile).TextEdit1.Text = Dettaglio.ElencoCampi("file_" & Campo(0))(False)
                                End If
                                If NDettaglio.ElencoCampi(Campo(1)).TipoCampo = CDati.TipoCampo.StatoDocumento Then NDettaglio.ElencoCampi("dat_" & Campo(1))(False) = Dettaglio.ElencoCampi("dat_" & Campo(0))(False)
                                If NDettaglio.ElencoCampi(Campo(1)).TipoCampo = CDati.TipoCampo.PosizioneGeografica Then
                                    NDettaglio.ElencoCampi("dat_" & Campo(1))(False) = Dettaglio.ElencoCampi("dat_" & Campo(0))(False)
                                    NDettaglio.ElencoCampi("lat_" & Campo(1))(False) = Dettaglio.ElencoCampi("lat_" & Campo(0))(False)
                                    NDettaglio.ElencoCampi("lng_" & Campo(1))(False) = Dettaglio.ElencoCampi("lng_" & Campo(0))(False)
                                End If
                            End If
                        End If
                        Catch ex As Exception
                        End Try
                    Next
                ' The ControlloUTA value is copied only when both records have one; otherwise the
                ' new record keeps its own.
                If Not IsNothing(NDettaglio.ControlloUTA) And Not IsNothing(Dettaglio.ControlloUTA) Then NDettaglio.ControlloUTA.ValoreCampo = Dettaglio.ControlloUTA.ValoreCampo
            Catch ex As Exception
                ' A failure outside the per-field Try blocks aborts the whole copy; the
                ' field-level failures above never reach this handler.
                errore.CodiceErrore = "E302"
                errore.MessaggioErrore = ex.Message
                Return Nothing
            End Try
            Try
                ' IndR renumbers the copied rows from 1 within each target table, in source row
                ' order.
                Dim IndR As Integer = 0
                ' TabelleScritte records target tables already filled by name match, so the
                ' rule-driven pass below does not fill them a second time.
                Dim TabelleScritte As New List(Of String)
                Dim ElencoTabelle As List(Of String) = New List(Of String)(Dettaglio.TabelleAggiuntive.Keys)
                For Each NomeTabEl As String In ElencoTabelle
                    Dim NR_T As String = NomeTabEl
                    ' Row tables follow the renamed main table. Mid takes the last Len(suffix)
                    ' characters; for a 10-character name and a 4-character suffix it starts at
                    ' position 7. When those characters match the suffix, the target becomes the
                    ' new table name plus the suffix.
                    If NR_T.Length > 5 Then
                        If Mid(LCase(NomeTabEl), Len(NomeTabEl) - Len(NT.SuffissoRighe) + 1) = LCase(SuffissoRighe) Then
                            NR_T = NDettaglio.NomeTabella + NT.SuffissoRighe
                        End If
                    End If
                    ' Source tables with no counterpart in the new record are not copied by name,
                    ' though their rules may still send rows elsewhere below.
                    If NDettaglio.TabelleAggiuntive.ContainsKey(NR_T) Then
                        TabelleScritte.Add(NR_T)
                        Dim TabDati As DataTable = NDettaglio.TabelleAggiuntive(NR_T).TabellaDati
                        Dim TabOrig As DataTable = Dettaglio.TabelleAggiuntive(NomeTabEl).TabellaDati
                        IndR = 1
                        ' The rule lists are rebuilt for this table; from here on, the main-field
                        ' rules no longer apply.
                        CampiDaNonDuplicare.Clear()
                        CampiDaDuplicare.Clear()
                        CampiSaltati.Clear()
                        If Dettaglio.TabelleAggiuntive(NomeTabEl).TabellaDB.Parametri.ContainsKey("duplications_fields") Then
                            For Each Duplic As JObject In Dettaglio.TabelleAggiuntive(NomeTabEl).TabellaDB.Parametri("duplications_fields")
                                ' These rules come from the source additional table's parameters
                                ' and must name the resolved target table in lowercase.
                                If Duplic("tablename") = LCase(NR_T) Then
                                    For Each campo As JObject In Duplic("fields")
                                        If CInt(campo("SKIP")) = 1 Then
                                            CampiDaNonDuplicare.Add(NT.NPAR(campo("FROM").ToString) + "|" + NT.NPAR(campo("TO").ToString))
                                        Else
                                            CampiSaltati.Add(NT.NPAR(campo("FROM").ToString))
                                            CampiDaDuplicare.Add({NT.NPAR(campo("FROM").ToString), NT.NPAR(campo("TO").ToString)})
                                        End If
                                    Next
                                End If
                            Next
                        End If
                        For Each riga As DataRow In TabOrig.Rows
                            Dim NRiga As DataRow = TabDati.NewRow
                            ' The new row is first filled with the target table's defaults, so any
                            ' column the source lacks or that is not copied keeps a valid value.
                            DB.RigaConValoriDefault(TabDati.TableName, NRiga, Sistema, errore)
                            For Each colonna As DataColumn In TabOrig.Columns
                                Dim NomeColonna As String = colonna.ColumnName
                                Select Case NomeColonna
                                    Case "exp"
                                        ' exp survives only when the main table is unchanged; the
                                        ' names are compared exactly here, while the earlier check
                                        ' lowercases them.
                                        If Not NDettaglio.NomeTabella = Dettaglio.NomeTabella Then
                                            NRiga(colonna.ColumnName) = ""
                                        Else
                                            NRiga(colonna.ColumnName) = riga(colonna.ColumnName)
                                        End If
                                    Case "ind"
                                        ' Rows are renumbered densely. Three source rows with ind
                                        ' 4, 9 and 12 become 1, 2 and 3 in the copy.
                                        NRiga(colonna.ColumnName) = IndR
                                        IndR += 1
                                    Case "tap"
                                        NRiga(colonna.ColumnName) = NDettaglio.NomeTabella
                                    Case "NN"
                                        NRiga(colonna.ColumnName) = True
                                    Case "gguidp"
                                        NRiga(colonna.ColumnName) = ""
                                    Case "gguid"
                                        ' Each copied row gets a new short GGUID and a new tid, so
                                        ' it never shares identity with its source row.
                                        NRiga(colonna.ColumnName) = DB.GGUIDCORTO
                                    Case "tid"
                                        NRiga(colonna.ColumnName) = NTID()
                                    Case "dsp"
                                        NRiga(colonna.ColumnName) = ""
                                    Case "dsc"
                                        NRiga(colonna.ColumnName) = ""
                                    Case "dsq1"
                                        NRiga(colonna.ColumnName) = 0
                                    Case "dsq2"
                                        NRiga(colonna.ColumnName) = 0
                                    Case "eli"
                                        NRiga(colonna.ColumnName) = 0
                                    Case "arc"
                                        NRiga(colonna.ColumnName) = NR
                                    Case Else
                                        ' The same-name copy needs the column in the target, no
                                        ' non-skip mapping on it, no name|name skip entry, and an
                                        ' identical DataType.
                                        If TabDati.Columns.Contains(colonna.ColumnName) And Not (CampiSaltati.Contains(colonna.ColumnName)) And Not (CampiDaNonDuplicare.Contains(colonna.ColumnName + "|" + colonna.ColumnName)) Then
                                            If TabDati.Columns(colonna.ColumnName).DataType = TabOrig.Columns(colonna.ColumnName).DataType Then
                                                If Not IsDBNull(riga(colonna.ColumnName)) Then
                                                    NRiga(colonna.ColumnName) = riga(colonna.ColumnName)
                                                Else
                                                    ' A DBNull source value is replaced by the default
                                                    ' DB.ValoreDefaultRiga gives for the source column,
                                                    ' not the target column.
                                                    NRiga(colonna.ColumnName) = DB.ValoreDefaultRiga(colonna)
                                                End If
                                            End If
                                        End If
                                End Select
                                ' The mappings run after every column, not once per row. Whatever
                                ' order the columns come in, a mapped target ends with the mapped
                                ' value even if a same-name copy wrote it first.
                                For Each Campo() As Object In CampiDaDuplicare
                                    If TabOrig.Columns.Contains(Campo(0)) And TabDati.Columns.Contains(Campo(1)) Then
                                        If TabDati.Columns(Campo(1)).DataType = TabOrig.Columns(Campo(0)).DataType Then
                                            If Not IsDBNull(riga(Campo(0))) Then
                                                NRiga(Campo(1)) = riga(Campo(0))
                                            Else
                                                NRiga(Campo(1)) = DB.ValoreDefaultRiga(TabDati.Columns(Campo(1)))
                                            End If
                                        End If
                                    End If
                                Next
                            Next
                            ' The row is added only after all columns and mappings are set, so a
                            ' failure midway leaves no partial row and aborts with E303.
                            TabDati.Rows.Add(NRiga)
                        Next
                    End If
                    ' Rules of a source additional table may also send its rows into other target
                    ' tables. This runs whether or not the name match above found a target.
                    If Dettaglio.TabelleAggiuntive(NomeTabEl).TabellaDB.Parametri.ContainsKey("duplications_fields") Then
                        For Each Duplic As JObject In Dettaglio.TabelleAggiuntive(NomeTabEl).TabellaDB.Parametri("duplications_fields")
                            ' Only tables that exist in the new record and that are not yet in
                            ' TabelleScritte at this point are filled. Tables filled by name match
                            ' later in the loop are not excluded.
                            If Not (TabelleScritte.Contains(Duplic("tablename"))) And NDettaglio.TabelleAggiuntive.ContainsKey(Duplic("tablename")) Then
                                CampiDaNonDuplicare.Clear()
                                CampiDaDuplicare.Clear()
                                CampiSaltati.Clear()
                                For Each campo As JObject In Duplic("fields")
                                    If CInt(campo("SKIP")) = 1 Then
                                        CampiDaNonDuplicare.Add(NT.NPAR(campo("FROM").ToString) + "|" + NT.NPAR(campo("TO").ToString))
                                    Else
                                        CampiSaltati.Add(NT.NPAR(campo("FROM").ToString))
                                        CampiDaDuplicare.Add({NT.NPAR(campo("FROM").ToString), NT.NPAR(campo("TO").ToString)})
                                    End If
                                Next
                                ' Rows are read from this source table and written into the table
                                ' named by the rule, which may differ from the one matched by
                                ' name.
                                Dim TabDati As DataTable = NDettaglio.TabelleAggiuntive(Duplic("tablename")).TabellaDati
                                Dim TabOrig As DataTable = Dettaglio.TabelleAggiuntive(NomeTabEl).TabellaDati
                                IndR = 1
                                For Each riga As DataRow In TabOrig.Rows
                                    Dim NRiga As DataRow = TabDati.NewRow
                                    ' Only mapped columns are copied here. ind, NN, gguid, tid and
                                    ' arc are set directly, so the target table needs those
                                    ' columns or the copy aborts with E303.
                                    DB.RigaConValoriDefault(TabDati.TableName, NRiga, Sistema, errore)
                                    NRiga("ind") = IndR
                                    IndR = IndR + 1
                                    NRiga("NN") = True
                                    NRiga("gguid") = DB.GGUIDCORTO
                                    NRiga("tid") = NTID()
                                    NRiga("arc") = NR
                                    For Each Campo() As Object In CampiDaDuplicare
                                        If TabOrig.Columns.Contains(Campo(0)) And TabDati.Columns.Contains(Campo(1)) Then
                                            If TabDati.Columns(Campo(1)).DataType = TabOrig.Columns(Campo(0)).DataType Then
                                                If Not IsDBNull(riga(Campo(0))) Then
                                                    NRiga(Campo(1)) = riga(Campo(0))
                                                Else
                                                    NRiga(Campo(1)) = DB.ValoreDefaultRiga(TabDati.Columns(Campo(1)))
                                                End If
                                            End If
                                        End If
                                    Next
                                    TabDati.Rows.Add(NRiga)
                                Next
                            End If
                        Next
                    End If
                Next
            Catch ex As Exception
                ' Any failure while copying tables discards the new record, including rows already
                ' added.
                errore.CodiceErrore = "E303"
                errore.MessaggioErrore = ex.Message
                Return Nothing
            End Try
            ''RIPARTITORE
            For Each ripartitore As CLRipartitore In Dettaglio.Ripartitori
                ' Each ripartitore of the source is re-run against the new record's copy of its
                ' first field. A False result stops the copy and returns Nothing.
                If Not ripartitore.ValoreCambiato(NDettaglio.ElencoCampi(ripartitore.ListaCampi(0)), errore) Then
                    Return Nothing
                End If
            Next
            ' Expressions are recalculated on the finished copy, after every field and row has
            ' been set.
            If Not NT.ForzaRicalcoloEspressioni(NDettaglio, errore, True) Then Return Nothing
            ' The copy is handed back already in edit mode.
            NDettaglio.MODATT = True
            Return NDettaglio
        Catch ex As Exception
            ' Catches anything not handled by the inner blocks, including exceptions from the
            ' ripartitori and the recalculation.
            errore.CodiceErrore = "E304"
            errore.MessaggioErrore = ex.Message
            Return Nothing
        End Try
    End Function

End Class
