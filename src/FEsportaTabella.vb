''' <summary>
''' Builds an export package for one database table after letting the user choose what goes into it.
''' Assigning NomeTabella stores the name, loads a CTabellaDB and hands it to TabellaDB, whose
''' setter fills three grids: the table's fields in CTabella1, linked tables with per-table child
''' rows in CTabella2, and global options in CTabella3. Grid rows are linked through gguid and
''' gguidp, and the two CambioValoriTabella handlers follow that link to copy a tick from a parent
''' row to the rows under it. The OK button reads the ticks from all three grids, collects rows
''' under the "tables", "fields" and "sync_box" keys of finale, adds a "data" block and passes
''' finale to NT.SalvaPacchetto.
''' </summary>
Friend Class FEsportaTabella
    ''' <summary>
    ''' Maps each linked table name to the gguid of the CTabella1 field row that first named it, or
    ''' to "" for the rows-suffix table and for names from additionals_tables. Its keys decide which
    ''' header rows AggiungiTabella creates in CTabella2, and each value becomes that header's
    ''' gguidp, which both the CTabella1 handler and the additionals_tables rebuild at export rely
    ''' on.
    ''' </summary>
    Dim etabella As New Dictionary(Of String, String)
    ''' <summary>
    ''' Set only through TabellaDB; the setter reads Campi, TipoTabella and Parametri from it
    ''' straight away, so the value must not be Nothing.
    ''' </summary>
    Dim _tabelladb As CDati.CTabellaDB = Nothing
    ''' <summary>
    ''' Used in the caption, the default file name and every SQL filter of the export; NomeTabella
    ''' stores it before assigning TabellaDB, and the Documento check in the TabellaDB setter relies
    ''' on that order.
    ''' </summary>
    Dim _nometabella As String = ""
    Dim TabelleDaFare As List(Of String) = New List(Of String)
    Dim TabelleFatte As List(Of String) = New List(Of String)
    ''' <summary>
    ''' Rebuilt at the start of each export, so the "data" key added at the end never collides with
    ''' one from an earlier run.
    ''' </summary>
    Dim finale As New Dictionary(Of String, Object)

    Public Property TabellaDB As CDati.CTabellaDB
        Get
            Return _tabelladb
        End Get
        Set(ByVal value As CDati.CTabellaDB)
            ' Everything below rebuilds the grids from the new value; assigning it directly,
            ' without going through NomeTabella, leaves _nometabella at "", so the rows-suffix
            ' check for Documento tables then tests a name made of NT.SuffissoRighe alone.
            _tabelladb = value

            ' Grid 1 lists the fields of the table; column moving, resizing and the indicator are
            ' turned off and the column widths follow the grid width.
            CTabella1.VistaGriglia.OptionsCustomization.AllowColumnMoving = False
            CTabella1.VistaGriglia.OptionsCustomization.AllowColumnResizing = False
            CTabella1.VistaGriglia.OptionsView.ColumnAutoWidth = True
            CTabella1.VistaGriglia.OptionsView.ShowIndicator = False
            CTabella1.VisualizzaBottoni = False
            CTabella1.VisualizzaBottoniSettaggi = False

            '#1
            DB.AggiungiColonnaGriglia(NT.Sistema, CTabella1.VistaGriglia, CTabella1, New CDati.CCampo(CDati.TipoCampo.Testo, "nomecampo", NT.TR("FIELD"), 50, Color.Black, Color.White), False, Errore, True)
            DB.AggiungiColonnaGriglia(NT.Sistema, CTabella1.VistaGriglia, CTabella1, New CDati.CCampo(CDati.TipoCampo.Testo, "tipocampo", NT.TR("TYPE"), 50, Color.Black, Color.White), False, Errore, True)
            ' Only nomecampo, tipocampo and seleziona get grid columns; the other DataTable
            ' columns built below carry data for the handlers and the export: ncampo is matched to
            ' so_fields.fieldname, gguid links to CTabella2 rows through gguidp, tcampo is tested
            ' by the CTabella1 handler and the export, and glist keeps a list gguid.
            DB.AggiungiColonnaGriglia(NT.Sistema, CTabella1.VistaGriglia, CTabella1, New CDati.CCampo(CDati.TipoCampo.Check, "seleziona", NT.TR("SEL."), 50, NT.ColoreTestoColonna, NT.ColoreSfondoColonna), True, Errore, True).OptionsColumn.FixedWidth = True


            Dim dt As New Data.DataTable
            Dim dc As Data.DataColumn

            dc = New Data.DataColumn
            dc.ColumnName = "nomecampo"
            dc.DataType = Type.GetType("System.String")
            dt.Columns.Add(dc)

            dc = New Data.DataColumn
            dc.ColumnName = "ncampo"
            dc.DataType = Type.GetType("System.String")
            dt.Columns.Add(dc)

            dc = New Data.DataColumn
            dc.ColumnName = "gguid"
            dc.DataType = Type.GetType("System.String")
            dt.Columns.Add(dc)

            dc = New Data.DataColumn
            dc.ColumnName = "tipocampo"
            dc.DataType = Type.GetType("System.String")
            dt.Columns.Add(dc)

            dc = New Data.DataColumn
            dc.ColumnName = "seleziona"
            dc.DataType = Type.GetType("System.Int32")
            dt.Columns.Add(dc)

            dc = New Data.DataColumn
            dc.ColumnName = "CC"
            dc.DataType = Type.GetType("System.Int32")
            dt.Columns.Add(dc)

            dc = New Data.DataColumn
            dc.ColumnName = "tcampo"
            dc.DataType = Type.GetType("System.Int32")
            dt.Columns.Add(dc)

            dc = New Data.DataColumn
            dc.ColumnName = "glist"
            dc.DataType = Type.GetType("System.String")
            dt.Columns.Add(dc)


            'TIPI SOTTOTABELLE
            Dim ElencoTipi As Dictionary(Of String, Object()) = DB.ElencoTipoCampi(True)

            ' ElencoTipi is keyed by type name and element 0 of each value is the numeric type, so
            ' this builds the reverse lookup used to print each field's type name: an entry k
            ' whose value starts with n becomes n -> k. Two names sharing a number make Add throw,
            ' and a field type missing from the map makes the later ElencoTipiCampi lookups throw
            ' KeyNotFoundException.
            Dim ElencoTipiCampi As New Dictionary(Of Integer, String)
            Dim ListaTipiCampi As List(Of String) = New List(Of String)(ElencoTipi.Keys)
            For Each ch As String In ListaTipiCampi
                ElencoTipiCampi.Add(ElencoTipi(ch)(0), ch)
            Next
            'FINE TIPI SOTTOTABELLE


            Dim tc As CDati.CCampo

            ' The key list is copied before the loop; each field of the table yields exactly one
            ' row in dt, in the order Campi returns its keys.
            Dim ListaCampi As List(Of String) = New List(Of String)(_tabelladb.Campi.Keys)
            For Each ch As String In ListaCampi

                tc = _tabelladb.Campi(ch)

                Dim dr As Data.DataRow = dt.NewRow

                dr.Item("gguid") = tc.GGUID
                dr.Item("nomecampo") = tc.EtichettaCampo
                ' CC starts at 0 and becomes 4 only for subtable fields; glist starts as "" and is
                ' filled only for list fields whose list is found in so_lists.
                dr.Item("CC") = 0
                dr.Item("tcampo") = tc.TipoCampo
                dr.Item("ncampo") = tc.NomeCampo
                dr.Item("glist") = ""

                ' For a subtable field the names from NomiTabelleSTAB are joined for display, and
                ' each new name is registered in etabella with this field's gguid; a name already
                ' present keeps the gguid of the field that added it first. Example: names A and B
                ' give st "A,B,", which the trim below turns into "A,B", shown as the type name
                ' followed by " (A,B)".
                If tc.TipoCampo = CDati.TipoCampo.SottoTabella Then
                    Dim ListaTabelle As List(Of String) = NomiTabelleSTAB(tc.Parametri)
                    Dim st As String = ""
                    For Each cha As String In ListaTabelle
                        st = st & cha & ","
                        If Not etabella.ContainsKey(cha) Then
                            etabella.Add(cha, dr.Item("gguid"))
                        End If
                    Next

                    ' Drops the trailing comma; st is non-empty here, so Len(st) - 1 is never
                    ' negative.
                    If st <> "" Then st = Mid(st, 1, Len(st) - 1)


                    If st <> "" Then
                        dr.Item("tipocampo") = ElencoTipiCampi(tc.TipoCampo) & " (" & st & ")"
                    Else
                        dr.Item("tipocampo") = ElencoTipiCampi(tc.TipoCampo) & " (?)"
                    End If
                    dr.Item("CC") = 4
                ElseIf tc.TipoCampo = CDati.TipoCampo.Elenco Or tc.TipoCampo = CDati.TipoCampo.ElencoCheck Or tc.TipoCampo = CDati.TipoCampo.ElencoStati Then
                    If tc.Parametri.ContainsKey("glist") Then
                        Dim edt As DataTable = NT.Sistema.Tabella("SELECT listname FROM so_lists WHERE gguid='" & Replace(tc.Parametri("glist").ToString, "'", "''") & "'")
                        If edt.Rows.Count > 0 Then
                            dr.Item("tipocampo") = ElencoTipiCampi(tc.TipoCampo) & " (" & edt.Rows(0).Item("listname") & ")"
                            dr.Item("glist") = tc.Parametri("glist").ToString

                        Else
                            dr.Item("tipocampo") = ElencoTipiCampi(tc.TipoCampo) & " (?)"
                        End If
                    Else
                        dr.Item("tipocampo") = ElencoTipiCampi(tc.TipoCampo) & " (?)"
                    End If
                Else
                    dr.Item("tipocampo") = ElencoTipiCampi(tc.TipoCampo)
                End If

                ' Every field starts ticked, so an export with no changes includes all of them.
                dr.Item("seleziona") = 1

                dt.Rows.Add(dr)
            Next

            CTabella1.TabellaDati = dt

            '#2
            CTabella2.VistaGriglia.OptionsCustomization.AllowColumnMoving = False
            ' Grid 2 shows one header row per linked table followed by its child rows, all built
            ' by AggiungiTabella.
            CTabella2.VistaGriglia.OptionsCustomization.AllowColumnResizing = False
            CTabella2.VistaGriglia.OptionsView.ColumnAutoWidth = True
            CTabella2.VistaGriglia.OptionsView.ShowIndicator = False
            CTabella2.VisualizzaBottoni = False
            CTabella2.VisualizzaBottoniSettaggi = False

            DB.AggiungiColonnaGriglia(NT.Sistema, CTabella2.VistaGriglia, CTabella2, New CDati.CCampo(CDati.TipoCampo.Testo, "nometabella", NT.TR("ADDITIONALTABLE"), 50, Color.Black, Color.White), False, Errore, True)
            DB.AggiungiColonnaGriglia(NT.Sistema, CTabella2.VistaGriglia, CTabella2, New CDati.CCampo(CDati.TipoCampo.Check, "seleziona", NT.TR("SEL."), 50, NT.ColoreTestoColonna, NT.ColoreSfondoColonna), True, Errore, True).OptionsColumn.FixedWidth = True

            ' Header rows carry tipo 0, a fresh gguid and a gguidp equal to their etabella value;
            ' child rows carry the header's gguid in gguidp and the table name in nt. Fixed
            ' children use tipo 1, 2 or 3, subtable rows and found list rows take tipo from
            ' CDati.TipoCampo, other list rows keep 1, and glist holds a list gguid or a
            ' comma-joined list of table names.
            Dim dt2 As New Data.DataTable

            dc = New Data.DataColumn
            dc.ColumnName = "nometabella"
            dc.DataType = Type.GetType("System.String")
            dt2.Columns.Add(dc)

            dc = New Data.DataColumn
            dc.ColumnName = "gguid"
            dc.DataType = Type.GetType("System.String")
            dt2.Columns.Add(dc)

            dc = New Data.DataColumn
            dc.ColumnName = "seleziona"
            dc.DataType = Type.GetType("System.Int32")
            dt2.Columns.Add(dc)

            dc = New Data.DataColumn
            dc.ColumnName = "gguidp"
            dc.DataType = Type.GetType("System.String")
            dt2.Columns.Add(dc)

            dc = New Data.DataColumn
            dc.ColumnName = "nt"
            dc.DataType = Type.GetType("System.String")
            dt2.Columns.Add(dc)

            dc = New Data.DataColumn
            dc.ColumnName = "tipo"
            dc.DataType = Type.GetType("System.Int32")
            dt2.Columns.Add(dc)

            dc = New Data.DataColumn
            dc.ColumnName = "CC"
            dc.DataType = Type.GetType("System.Int32")
            dt2.Columns.Add(dc)

            dc = New Data.DataColumn
            dc.ColumnName = "glist"
            dc.DataType = Type.GetType("System.String")
            dt2.Columns.Add(dc)

            ' Documento tables also get a header for the table named by _nometabella plus
            ' NT.SuffissoRighe when DB.EsisteTabella returns True for it. It is registered with
            ' "", so its header has an empty gguidp and, when ticked, is written into
            ' additionals_tables at export.
            If _tabelladb.TipoTabella = CDati.TipoModulo.Documento Then
                If DB.EsisteTabella(_nometabella & NT.SuffissoRighe, NT.Sistema) AndAlso Not etabella.ContainsKey(_nometabella & NT.SuffissoRighe) Then
                    etabella.Add(_nometabella & NT.SuffissoRighe, "")
                End If
            End If

            ' The keys are snapshotted into a list before the loop; each key produces one header
            ' and its children, with etabella(s) passed as the header's gguidp.
            Dim ll As List(Of String) = New List(Of String)(etabella.Keys)
            For Each s In ll
                AggiungiTabella(dt2, s, ElencoTipiCampi, etabella(s))
            Next

            'RECUPERA LE TABELLE ADDIZIONALI DAI PARAMETRI
            If _tabelladb.Parametri.ContainsKey("additionals_tables") Then
                ' Names stored in the table's additionals_tables parameter become top-level
                ' headers unless already present; the parameter value is enumerated late-bound, so
                ' it must be enumerable and yield strings.
                For Each s As String In _tabelladb.Parametri("additionals_tables")
                    If Not etabella.ContainsKey(s) Then
                        AggiungiTabella(dt2, s, ElencoTipiCampi, "")
                        etabella.Add(s, "")
                    End If
                Next
            End If

            CTabella2.TabellaDati = dt2


            '#3'
            CTabella3.VistaGriglia.OptionsCustomization.AllowColumnMoving = False
            ' Grid 3 holds five fixed option rows for the main table, each ticked at start and
            ' told apart by tipo.
            CTabella3.VistaGriglia.OptionsCustomization.AllowColumnResizing = False
            CTabella3.VistaGriglia.OptionsView.ColumnAutoWidth = True
            CTabella3.VistaGriglia.OptionsView.ShowIndicator = False
            CTabella3.VisualizzaBottoni = False
            CTabella3.VisualizzaBottoniSettaggi = False
            DB.AggiungiColonnaGriglia(NT.Sistema, CTabella3.VistaGriglia, CTabella3, New CDati.CCampo(CDati.TipoCampo.Testo, "opzioni", NT.TR("OPTIONS"), 50, Color.Black, Color.White), False, Errore, True)
            DB.AggiungiColonnaGriglia(NT.Sistema, CTabella3.VistaGriglia, CTabella3, New CDati.CCampo(CDati.TipoCampo.Check, "seleziona", NT.TR("SEL."), 50, NT.ColoreTestoColonna, NT.ColoreSfondoColonna), True, Errore, True).OptionsColumn.FixedWidth = True

            Dim dt3 As New Data.DataTable

            dc = New Data.DataColumn
            dc.ColumnName = "opzioni"
            dc.DataType = Type.GetType("System.String")
            dt3.Columns.Add(dc)

            dc = New Data.DataColumn
            dc.ColumnName = "seleziona"
            dc.DataType = Type.GetType("System.Int32")
            dt3.Columns.Add(dc)

            dc = New Data.DataColumn
            dc.ColumnName = "tipo"
            dc.DataType = Type.GetType("System.Int32")
            dt3.Columns.Add(dc)

            ' At export, tipo 1 pulls so_prints rows, 2 so_scripts and so_scriptslua rows, 3
            ' so_schemes and so_schemesmo rows, each filtered on the main table's name; tipo 4
            ' adds all rows of every name in sb.TabelleEstratte that DB.EsisteTabella accepts, and
            ' tipo 5 turns on file collection through DB.ElencoCampiFileXEsportazione.
            Dim dr3 As Data.DataRow = dt3.NewRow
            dr3.Item("opzioni") = NT.TR("PRINTS")
            dr3.Item("tipo") = 1
            dr3.Item("seleziona") = 1

            dt3.Rows.Add(dr3)

            Dim dr4 As Data.DataRow = dt3.NewRow
            dr4.Item("opzioni") = NT.TR("SCRIPTS")
            dr4.Item("tipo") = 2
            dr4.Item("seleziona") = 1
            dt3.Rows.Add(dr4)

            Dim dr5 As Data.DataRow = dt3.NewRow
            dr5.Item("opzioni") = NT.TR("MOBILESCHEMA")
            dr5.Item("tipo") = 3
            dr5.Item("seleziona") = 1
            dt3.Rows.Add(dr5)

            Dim dr6 As Data.DataRow = dt3.NewRow
            dr6.Item("opzioni") = NT.TR("DATAS")
            dr6.Item("tipo") = 4
            dr6.Item("seleziona") = 1
            dt3.Rows.Add(dr6)

            Dim dr7 As Data.DataRow = dt3.NewRow
            dr7.Item("opzioni") = NT.TR("FILE")
            dr7.Item("tipo") = 5
            dr7.Item("seleziona") = 1
            dt3.Rows.Add(dr7)

            CTabella3.TabellaDati = dt3

        End Set
    End Property

    ''' <summary>
    ''' Appends one header row for NomeTabella to Tabella, then one child per subtable or list field
    ''' of that table, then three fixed children. Children point at the header through gguidp, which
    ''' is how the CTabella2 handler and the export find them. Any exception is passed to
    ''' FM.VisualizzaErrore and the rows already added stay in Tabella, so a failure can leave a
    ''' header without all its children.
    ''' </summary>
    Private Sub AggiungiTabella(Tabella As Data.DataTable, NomeTabella As String, ElencoTipiCampi As Dictionary(Of Integer, String), gguidpadre As String)
        Try
            Dim dr As Data.DataRow = Tabella.NewRow

            Dim tabelladb2 As CDati.CTabellaDB = DB.CreaCTabellaDB(NT.Sistema, NomeTabella)

            ' The header gguid is new on each call rather than read from the database, so it only
            ' links rows inside this grid.
            Dim id As Guid = Guid.NewGuid
            Dim gguid As String = id.ToString
            dr.Item("gguid") = gguid
            dr.Item("gguidp") = gguidpadre
            dr.Item("nometabella") = NomeTabella
            dr.Item("nt") = ""
            dr.Item("seleziona") = 1
            dr.Item("tipo") = 0
            dr.Item("CC") = 5
            dr.Item("glist") = ""

            Tabella.Rows.Add(dr)

            ' Only fields of the four types tested below get a child row; other field types are
            ' not listed under a linked table.
            Dim dl As List(Of String) = New List(Of String)(tabelladb2.Campi.Keys)
            For Each ch In dl
                Dim tc As CDati.CCampo = tabelladb2.Campi(ch)
                If tc.TipoCampo = CDati.TipoCampo.SottoTabella Or tc.TipoCampo = CDati.TipoCampo.Elenco Or tc.TipoCampo = CDati.TipoCampo.ElencoCheck Or tc.TipoCampo = CDati.TipoCampo.ElencoStati Then
                    Dim dr3 As Data.DataRow = Tabella.NewRow
                    dr3.Item("gguid") = tc.GGUID
                    dr3.Item("gguidp") = gguid
                    dr3.Item("nt") = NomeTabella

                    dr3.Item("glist") = ""
                    ' tipo starts at 1; a subtable field overwrites it with the SottoTabella
                    ' value, and a list field whose list is found overwrites it with the Elenco
                    ' value, so all three list kinds reach the same Elenco branch at export.
                    dr3.Item("tipo") = 1
                    If tc.TipoCampo = CDati.TipoCampo.SottoTabella Then
                        dr3.Item("tipo") = CDati.TipoCampo.SottoTabella
                        ' Same joining as for the main table's fields, but these names are not
                        ' added to etabella, so they get no header here and are exported only
                        ' through this row's glist.
                        Dim ListaTabelle As List(Of String) = NomiTabelleSTAB(tc.Parametri)
                        Dim st As String = ""
                        For Each cha As String In ListaTabelle
                            st = st & cha & ","
                        Next

                        If st <> "" Then st = Mid(st, 1, Len(st) - 1)


                        If st <> "" Then

                            dr3.Item("nometabella") = "     " & ElencoTipiCampi(tc.TipoCampo) & " (" & st & ")"
                        Else
                            dr3.Item("nometabella") = "     " & ElencoTipiCampi(tc.TipoCampo) & " (?)"
                        End If

                        ' Keeps the joined names, possibly "", which the export splits on commas
                        ' to extract each subtable.
                        dr3.Item("glist") = st
                        dr3.Item("CC") = 4
                    ElseIf tc.TipoCampo = CDati.TipoCampo.Elenco Or tc.TipoCampo = CDati.TipoCampo.ElencoCheck Or tc.TipoCampo = CDati.TipoCampo.ElencoStati Then
                        If tc.Parametri.ContainsKey("glist") Then
                            Dim edt As DataTable = NT.Sistema.Tabella("SELECT listname FROM so_lists WHERE gguid='" & Replace(tc.Parametri("glist").ToString, "'", "''") & "'")
                            If edt.Rows.Count > 0 Then
                                dr3.Item("nometabella") = "     " & ElencoTipiCampi(tc.TipoCampo) & " (" & edt.Rows(0).Item("listname") & ")"
                                dr3.Item("glist") = tc.Parametri("glist").ToString
                                dr3.Item("tipo") = CDati.TipoCampo.Elenco
                            Else
                                dr3.Item("nometabella") = "     " & ElencoTipiCampi(tc.TipoCampo) & " (?)"
                            End If
                        Else
                            dr3.Item("nometabella") = "     " & ElencoTipiCampi(tc.TipoCampo) & " (?)"
                        End If
                        dr3.Item("CC") = 0
                    End If
                    dr3.Item("seleziona") = 1
                    Tabella.Rows.Add(dr3)
                End If

            Next

            ' The three fixed children get fresh gguids and tipo 1, 2 and 3; their ticks set the
            ' flags passed to EstraiTabella for this table at export.
            Dim dr4 As Data.DataRow = Tabella.NewRow
            dr4.Item("gguid") = Guid.NewGuid.ToString
            dr4.Item("CC") = 0
            dr4.Item("gguidp") = gguid
            dr4.Item("nometabella") = "     " & NT.TR("PRINTS")
            dr4.Item("nt") = NomeTabella
            dr4.Item("seleziona") = 1
            dr4.Item("tipo") = 1
            Tabella.Rows.Add(dr4)

            Dim dr5 As Data.DataRow = Tabella.NewRow
            dr5.Item("gguid") = Guid.NewGuid.ToString
            dr5.Item("CC") = 0
            dr5.Item("gguidp") = gguid
            dr5.Item("nometabella") = "     " & NT.TR("SCRIPTS")
            dr5.Item("nt") = NomeTabella

            dr5.Item("seleziona") = 1
            dr5.Item("tipo") = 2
            Tabella.Rows.Add(dr5)

            Dim dr6 As Data.DataRow = Tabella.NewRow
            dr6.Item("gguid") = Guid.NewGuid.ToString
            dr6.Item("CC") = 0
            dr6.Item("gguidp") = gguid
            dr6.Item("nometabella") = "     " & NT.TR("MOBILESCHEMA")
            dr6.Item("nt") = NomeTabella
            dr6.Item("seleziona") = 1
            dr6.Item("tipo") = 3
            Tabella.Rows.Add(dr6)

        Catch ex As Exception
            FM.VisualizzaErrore(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Gathers the table names a subtable field points to: the top-level "ntab" value when present,
    ''' then the non-empty "ntab" of each object in the "subtab" array, keeping duplicates. Example:
    ''' ntab "A" with subtab entries "B" and "" returns A, B. A missing or non-JArray "subtab" makes
    ''' the lookup or cast throw, and an element without ntab makes ToString run on Nothing and
    ''' throw NullReferenceException.
    ''' </summary>
    Private Function NomiTabelleSTAB(Parametri As Dictionary(Of String, Object)) As List(Of String)
        Dim ListaTabelle As List(Of String) = New List(Of String)

        If Parametri.ContainsKey("ntab") Then
            ' The top-level value is added even when it is empty, unlike the array entries, which
            ' are filtered.
            ListaTabelle.Add(Parametri("ntab"))
        End If

        Dim rr As Newtonsoft.Json.Linq.JArray = Parametri("subtab")

        For Each tb As Newtonsoft.Json.Linq.JObject In rr
            If tb("ntab").ToString <> "" Then
                ListaTabelle.Add(tb("ntab").ToString)
            End If
        Next
        Return ListaTabelle
    End Function

    ''' <summary>
    ''' Applies window colours and skin, sets DisattivaSelezione on all three grids and sets the OK
    ''' button caption; the grids stay empty until NomeTabella or TabellaDB is assigned.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        Me.LookAndFeel.SkinName = MMain.SkinFinestra

        Me.BackColor = NT.ColoreSfondoFinestre
        Me.TableLayoutPanel1.BackColor = NT.ColoreSfondoFinestre
        Me.TableLayoutPanel2.BackColor = NT.ColoreSfondoFinestre
        Me.TableLayoutPanel3.BackColor = NT.ColoreSfondoFinestre
        Me.TableLayoutPanel4.BackColor = NT.ColoreSfondoFinestre

        Me.CTabella1.Sfondo = NT.ColoreSfondoFinestre
        Me.CTabella2.Sfondo = NT.ColoreSfondoFinestre
        Me.CTabella3.Sfondo = NT.ColoreSfondoFinestre

        Me.CTabella1.DisattivaSelezione = True
        Me.CTabella2.DisattivaSelezione = True
        Me.CTabella3.DisattivaSelezione = True

        Me.SimpleButton4.Text = NT.TR("OK")
    End Sub

    ''' <summary>
    ''' When the tick of a header row (tipo 0) changes, the same value is copied to every row whose
    ''' gguidp is that header's gguid, that is, its direct children; deeper rows are not touched.
    ''' BeginDataUpdate and EndDataUpdate wrap the loop so the grid refreshes once instead of per
    ''' row.
    ''' </summary>
    Private Sub CTabella2_CambioValoriTabella(Tabella As CTabella, Campo As CDati.CCampoControllo, Riga As DataRow, CalcolaEspressioni As Boolean) Handles CTabella2.CambioValoriTabella
        If Campo.NomeCampo = "seleziona" Then
            If Riga("tipo") = 0 Then
                CTabella2.VistaGriglia.BeginDataUpdate()
                Dim dt2 As DataTable = CTabella2.TabellaDati
                For Each r As DataRow In dt2.Rows
                    If r("gguidp") = Riga("gguid") Then
                        r("seleziona") = Riga("seleziona")
                    End If
                Next
                CTabella2.VistaGriglia.EndDataUpdate()
            End If
        End If
    End Sub

    ''' <summary>
    ''' When the tick of a field row whose tcampo is 20 changes, the CTabella2 rows holding that
    ''' field's gguid in gguidp take the same value, and tp keeps the gguid of the last such row in
    ''' dt2 order. The second pass then copies the value to rows whose gguidp equals tp, the
    ''' children of that header. If no row matches, tp stays "" and the second pass is skipped.
    ''' </summary>
    Private Sub CTabella1_CambioValoriTabella(Tabella As CTabella, Campo As CDati.CCampoControllo, Riga As DataRow, CalcolaEspressioni As Boolean) Handles CTabella1.CambioValoriTabella
        If Campo.NomeCampo = "seleziona" Then
            If Riga("tcampo") = 20 Then
                CTabella2.VistaGriglia.BeginDataUpdate()
                Dim dt2 As DataTable = CTabella2.TabellaDati
                Dim tp As String = ""
                For Each r As DataRow In dt2.Rows
                    If r("gguidp") = Riga("gguid") Then
                        tp = r("gguid")
                        r("seleziona") = Riga("seleziona")
                    End If
                Next

                If tp <> "" Then
                    For Each r As DataRow In dt2.Rows
                        ' Deleted rows are skipped because reading their fields throws
                        ' DeletedRowInaccessibleException.
                        If r.RowState <> DataRowState.Deleted AndAlso r("gguidp") = tp Then
                            r("seleziona") = Riga("seleziona")
                        End If
                    Next
                End If

                CTabella2.VistaGriglia.EndDataUpdate()
            End If
        End If
    End Sub


    ''' <summary>
    ''' The setter order matters: the name is stored first because the TabellaDB setter reads
    ''' _nometabella, then a fresh CTabellaDB is loaded for it and the grids are rebuilt.
    ''' </summary>
    Public Property NomeTabella As String
        Get
            Return _nometabella
        End Get
        Set(value As String)
            _nometabella = value
            Me.Text = NT.TR("EXPORTTABLE") & " (" & _nometabella & ")"
            TabellaDB = DB.CreaCTabellaDB(NT.Sistema, _nometabella)
        End Set
    End Property

    ''' <summary>
    ''' Works in stages: the main table's so_tables row, its ticked fields, list rows for ticked
    ''' list fields, each ticked linked table with its subtables and lists, the grid 3 options, then
    ''' optional data rows and files. When TrasformaRiga, Estrai_RigheXSynBOX or EstraiTabella
    ''' returns Nothing, Errore.MessaggioErrore is shown and the method returns before
    ''' NT.SalvaPacchetto; a Nothing from EstraiCampo is just skipped.
    ''' </summary>
    Private Sub SimpleButton4_Click(sender As Object, e As EventArgs) Handles SimpleButton4.Click
        Try
            Dim odlg As New System.Windows.Forms.SaveFileDialog
            ' The filter text gets its "*n*" placeholder replaced by EstensionePacchetto; the
            ' suggested file name is the table name passed through NT.RimpiazzaCaratteriVietati.
            odlg.Filter = Replace(NT.TR("FILETYPE2"), "*n*", EstensionePacchetto)
            odlg.Title = NT.TR("NAMEFILEEXPORT")
            odlg.CheckPathExists = True

            odlg.FileName = NT.RimpiazzaCaratteriVietati(_nometabella)

            Dim windresult As DialogResult = odlg.ShowDialog

            ' Cancelling or leaving the name empty returns before any state changes.
            If odlg.FileName = "" Or windresult <> Windows.Forms.DialogResult.OK Then
                Return
            End If


            TabelleDaFare.Clear()
            TabelleFatte.Clear()

            Dim nomef As String = odlg.FileName

            'CHIUDO ALLA VELOCITA
            CTabella1.VistaGriglia.CloseEditor()
            ' Ends any open cell editor so a check box still being edited is committed to its
            ' DataTable before the rows are read.
            CTabella1.VistaGriglia.PostEditor()
            CTabella2.VistaGriglia.CloseEditor()
            CTabella2.VistaGriglia.PostEditor()
            CTabella3.VistaGriglia.CloseEditor()
            CTabella3.VistaGriglia.PostEditor()

            Dim dt As DataTable = CTabella1.TabellaDati
            Dim dt2 As DataTable = CTabella2.TabellaDati
            Dim dt3 As DataTable = CTabella3.TabellaDati

            ' The three lists are List(Of Object) held as Object values, so every later .Add on
            ' them is late-bound.
            finale = New Dictionary(Of String, Object)
            finale.Add("tables", New List(Of Object))
            finale.Add("fields", New List(Of Object))
            finale.Add("sync_box", New List(Of Object))

            'inserisco la tabella corrente
            Dim dd As DataTable = NT.Sistema.Tabella("SELECT * FROM so_tables WHERE tablename='" & Replace(_nometabella, "'", "''") & "'")

            ' If so_tables has no row for the table, no table entry is written and the export goes
            ' on with the fields. Otherwise the param JSON is parsed and, when it has
            ' additionals_tables, that list is refilled from CTabella2 before the row is
            ' converted.
            If dd.Rows.Count > 0 Then
                Dim oparam As Dictionary(Of String, Object) = NT.ConvertiInDizionario(dd.Rows(0).Item("param"))

                If oparam.ContainsKey("additionals_tables") Then
                    oparam("additionals_tables").clear()
                    For Each r As DataRow In dt2.Rows
                        ' Only ticked top-level headers count: tipo 0 with an empty gguidp, which
                        ' are the rows-suffix table and the names from additionals_tables. Headers
                        ' reached through a subtable field carry that field's gguid in gguidp and
                        ' are left out.
                        If (r("tipo") = 0 And r("gguidp") = "" And r("seleziona") = 1) Then
                            oparam("additionals_tables").add(r("nometabella"))
                        End If
                    Next

                    ' The new param is written into the in-memory row only; no update statement
                    ' runs here, so the stored so_tables row is left as it was.
                    dd.Rows(0).Item("param") = Newtonsoft.Json.JsonConvert.SerializeObject(oparam)
                End If

                ' The main table becomes the first entry in "tables"; TrasformaRiga copies every
                ' column of the row.
                Dim dtab As Dictionary(Of String, Object) = TrasformaRiga(dd.Rows(0), dd, Errore)
                If IsNothing(dtab) Then
                    FM.VisualizzaErrore(Errore.MessaggioErrore)
                    Return
                Else
                    finale("tables").Add(dtab)
                    TabelleFatte.Add(_nometabella)
                End If

            End If


            'recupero i campi base della tabella
            Dim trovato As Boolean = False


            ' Each so_fields row of the main table is kept only when a ticked dt row has the same
            ' ncampo, so fields missing from the grid are dropped. The inner loop stops at the
            ' first match, so the cost is at most rows times fields.
            dd = NT.Sistema.Tabella("SELECT * FROM so_fields WHERE tablename='" & Replace(_nometabella, "'", "''") & "'")

            For Each rr As DataRow In dd.Rows
                trovato = False
                For Each dr As Data.DataRow In dt.Rows
                    If dr("ncampo") = rr.Item("fieldname") And dr("seleziona") = 1 Then
                        trovato = True
                        Exit For
                    End If
                Next
                If trovato Then
                    Dim dcam As Dictionary(Of String, Object) = TrasformaRiga(rr, dd, Errore)
                    If IsNothing(dcam) Then
                        FM.VisualizzaErrore(Errore.MessaggioErrore)
                        Return
                    Else
                        finale("fields").Add(dcam)
                    End If
                End If
            Next


            ' sb.TabelleEstratte serves as the done-list for both table names and list gguids;
            ' putting the main table in first keeps the linked-table loop from extracting it
            ' again.
            Dim sb As New CSincro
            sb.TabelleEstratte.Add(_nometabella)


            'recupero delle altre tabelle
            'CONTROLLO LE SOTTOTABELLE
            For Each dr2 As Data.DataRow In dt.Rows
                ' For each ticked list-type field of the main table, the so_fields row returned by
                ' EstraiCampo is added when found, and the so_lists row for its glist is fetched
                ' at most once per export, since that gguid is put into TabelleEstratte
                ' afterwards.
                If (dr2("tcampo") = CDati.TipoCampo.Elenco Or dr2("tcampo") = CDati.TipoCampo.ElencoCheck Or dr2("tcampo") = CDati.TipoCampo.ElencoStati) And dr2("seleziona") = 1 Then
                    Dim otabella As Dictionary(Of String, Object) = EstraiCampo(dr2("gguid"), Errore)
                    If Not IsNothing(otabella) Then
                        finale("fields").add(otabella)
                    End If
                    If dr2("glist") <> "" Then
                        If Not sb.TabelleEstratte.Contains(dr2("glist")) Then
                            Dim dts As List(Of Object) = sb.Estrai_RigheXSynBOX(NT.Sistema, "SELECT * FROM so_lists WHERE gguid='" & Replace(dr2("glist"), "'", "''") & "'", "so_lists", Errore)
                            If IsNothing(dts) Then
                                FM.VisualizzaErrore(Errore.MessaggioErrore)
                                Return
                            Else
                                For Each sordts As Object In dts
                                    finale("sync_box").add(sordts)
                                Next
                            End If
                            sb.TabelleEstratte.Add(dr2("glist"))
                        End If
                    End If
                End If
            Next

            ' Each ticked header whose name is not yet in sb.TabelleEstratte is extracted with
            ' flags taken from its ticked fixed children; headers are walked in dt2 order.
            For Each dr2 As Data.DataRow In dt2.Rows
                If dr2("tipo") = 0 And Not sb.TabelleEstratte.Contains(dr2("nometabella")) And dr2("seleziona") = 1 Then

                    Dim alt As Boolean = False
                    Dim mob As Boolean = False
                    Dim stam As Boolean = False
                    ' The flags come from which ticked child row kinds exist under this header: 1 sets
                    ' alt, 2 sets stam, 3 sets mob. They are passed to EstraiTabella in the order
                    ' mob, stam, alt.
                    For Each drx As Data.DataRow In dt2.Rows
                        If drx("gguidp") = dr2("gguid") And drx("seleziona") = 1 Then
                            If drx("tipo") = 1 Then
                                alt = True
                            End If
                            If drx("tipo") = 2 Then
                                stam = True
                            End If
                            If drx("tipo") = 3 Then
                                mob = True
                            End If
                        End If
                    Next


                    ' The last three arguments carry mob, stam and alt in that order; the other
                    ' booleans are fixed here and differ from those of the subtable call below.
                    Dim ress As Dictionary(Of String, Object) = sb.EstraiTabella(NT.Sistema, dr2("nometabella"), True, False, Errore, False, False, mob, stam, alt)
                    If IsNothing(ress) Then
                        FM.VisualizzaErrore(Errore.MessaggioErrore)
                        Return
                    Else
                        ' ress must hold "tables", "fields" and "sync_box", each enumerable; their
                        ' items are appended to the matching lists of finale.
                        For Each ross As Object In ress("tables")
                            finale("tables").add(ross)
                        Next
                        For Each ross As Object In ress("fields")
                            finale("fields").add(ross)
                        Next
                        For Each ross As Object In ress("sync_box")
                            finale("sync_box").add(ross)
                        Next

                        'SOTTO TABELLE
                        For Each dbl As Data.DataRow In dt2.Rows
                            ' Only ticked children of this header are used: subtable rows pull in
                            ' the tables named in their glist, list rows pull in their so_lists
                            ' row.
                            If dbl("gguidp") = dr2("gguid") And dbl("seleziona") = 1 Then
                                If dbl("tipo") = CDati.TipoCampo.SottoTabella Then
                                    Dim otabella As Dictionary(Of String, Object) = EstraiCampo(dbl("gguid"), Errore)
                                    If Not IsNothing(otabella) Then
                                        finale("fields").add(otabella)
                                    End If

                                    ' The whole glist string is checked against TabelleEstratte
                                    ' first, then each comma-separated name. Example: glist "A,B"
                                    ' splits into A and B, each extracted unless already present;
                                    ' empty parts, such as the one from "", are skipped. Subtables
                                    ' reuse the parent header's mob, stam and alt flags.
                                    If Not sb.TabelleEstratte.Contains(dbl("glist")) Then

                                        Dim ListaTabelle() As String = Split(dbl("glist"), ",")
                                        For Each ctd As String In ListaTabelle
                                            If Not sb.TabelleEstratte.Contains(ctd) And ctd <> "" Then

                                                ress = sb.EstraiTabella(NT.Sistema, ctd, True, False, Errore, True, True, mob, stam, alt)
                                                If IsNothing(ress) Then
                                                    FM.VisualizzaErrore(Errore.MessaggioErrore)
                                                    Return
                                                Else

                                                    For Each ross As Object In ress("tables")
                                                        finale("tables").add(ross)
                                                    Next
                                                    For Each ross As Object In ress("fields")
                                                        finale("fields").add(ross)
                                                    Next
                                                    For Each ross As Object In ress("sync_box")
                                                        finale("sync_box").add(ross)
                                                    Next

                                                End If
                                            End If
                                        Next
                                    End If


                                End If


                                ' A child has the Elenco value as tipo only when its list was
                                ' found in so_lists, which is also when its glist was filled.
                                If dbl("tipo") = CDati.TipoCampo.Elenco Then

                                    Dim otabella As Dictionary(Of String, Object) = EstraiCampo(dbl("gguid"), Errore)
                                    If Not IsNothing(otabella) Then
                                        finale("fields").add(otabella)
                                    End If

                                    If dbl("glist") <> "" Then
                                        If Not sb.TabelleEstratte.Contains(dbl("glist")) Then


                                            Dim dts As List(Of Object) = sb.Estrai_RigheXSynBOX(NT.Sistema, "SELECT * FROM so_lists WHERE gguid='" & Replace(dbl("glist"), "'", "''") & "'", "so_lists", Errore)

                                            If IsNothing(dts) Then
                                                FM.VisualizzaErrore(Errore.MessaggioErrore)
                                                Return
                                            Else
                                                For Each sordts As Object In dts
                                                    finale("sync_box").add(sordts)
                                                Next
                                            End If
                                            If dbl("glist") <> "" Then
                                                sb.TabelleEstratte.Add(dbl("glist"))
                                            End If

                                        End If
                                    End If
                                End If

                            End If
                        Next
                    End If

                End If

            Next


            'AGGIUNGE LE RIGHE DALLE ALTRE TABELLE
            Dim stamp As Boolean = False
            ' stamp and allegati only mark options for use after the loop; options 1 to 3 fetch
            ' rows at once, each filtered on the main table's name, so they do not cover linked
            ' tables, whose equivalents come from their child rows in CTabella2.
            Dim allegati As Boolean = False
            For Each dr2 As Data.DataRow In dt3.Rows
                If dr2("tipo") = 4 And dr2("seleziona") = 1 Then
                    stamp = True
                End If
                If dr2("tipo") = 5 And dr2("seleziona") = 1 Then
                    allegati = True
                End If
                If dr2("tipo") = 1 And dr2("seleziona") = 1 Then
                    Dim dls As List(Of Object) = sb.Estrai_RigheXSynBOX(NT.Sistema, "SELECT * FROM so_prints WHERE tablename='" & Replace(_nometabella, "'", "''") & "'", "so_prints", Errore, Nothing, Nothing)
                    If IsNothing(dls) Then
                        FM.VisualizzaErrore(Errore.MessaggioErrore)
                        Return
                    Else
                        For Each ro As Object In dls
                            finale("sync_box").Add(ro)
                        Next
                    End If
                End If
                If dr2("tipo") = 2 And dr2("seleziona") = 1 Then
                    Dim dls As List(Of Object) = sb.Estrai_RigheXSynBOX(NT.Sistema, "SELECT * FROM so_scripts WHERE tablename='" & Replace(_nometabella, "'", "''") & "'", "so_scripts", Errore, Nothing, Nothing)
                    If IsNothing(dls) Then
                        FM.VisualizzaErrore(Errore.MessaggioErrore)
                        Return
                    Else
                        For Each ro As Object In dls
                            finale("sync_box").Add(ro)
                        Next
                    End If

                    Dim dls2 As List(Of Object) = sb.Estrai_RigheXSynBOX(NT.Sistema, "SELECT * FROM so_scriptslua WHERE tablename='" & Replace(_nometabella, "'", "''") & "'", "so_scriptslua", Errore, Nothing, Nothing)
                    If IsNothing(dls2) Then
                        FM.VisualizzaErrore(Errore.MessaggioErrore)
                        Return
                    Else
                        For Each ro As Object In dls2
                            finale("sync_box").Add(ro)
                        Next
                    End If

                End If
                If dr2("tipo") = 3 And dr2("seleziona") = 1 Then
                    Dim dls As List(Of Object) = sb.Estrai_RigheXSynBOX(NT.Sistema, "SELECT * FROM so_schemes WHERE tablename='" & Replace(_nometabella, "'", "''") & "'", "so_schemes", Errore, Nothing, Nothing)
                    If IsNothing(dls) Then
                        FM.VisualizzaErrore(Errore.MessaggioErrore)
                        Return
                    Else
                        For Each ro As Object In dls
                            finale("sync_box").Add(ro)
                        Next
                    End If
                    Dim dls2 As List(Of Object) = sb.Estrai_RigheXSynBOX(NT.Sistema, "SELECT * FROM so_schemesmo WHERE tablename='" & Replace(_nometabella, "'", "''") & "'", "so_schemesmo", Errore, Nothing, Nothing)
                    If IsNothing(dls2) Then
                        FM.VisualizzaErrore(Errore.MessaggioErrore)
                        Return
                    Else
                        For Each ro As Object In dls2
                            finale("sync_box").Add(ro)
                        Next
                    End If
                End If
            Next


            ' With the data option ticked, every name in TabelleEstratte for which
            ' DB.EsisteTabella returns True has all its rows added to sync_box. TabelleEstratte
            ' also holds list gguids, which go through the same check.
            If stamp Then
                For Each s In sb.TabelleEstratte
                    If DB.EsisteTabella(s, NT.Sistema) Then
                        Dim dls As List(Of Object) = sb.Estrai_RigheXSynBOX(NT.Sistema, "SELECT * FROM " & s, s, Errore, Nothing, Nothing)
                        If IsNothing(dls) Then
                            FM.VisualizzaErrore(Errore.MessaggioErrore)
                            Return
                        End If
                        For Each ro As Object In dls
                            finale("sync_box").Add(ro)
                        Next
                    End If

                Next
            End If


            ' dfile stays empty unless the file option is ticked, in which case it is built from
            ' every name in TabelleEstratte.
            Dim dfile As New Dictionary(Of String, List(Of Object()))
            If allegati Then
                dfile = DB.ElencoCampiFileXEsportazione(NT.Sistema, sb.TabelleEstratte)
            End If


            ' The "data" block holds SuperSEME, a TEMPLATE value of 0 and NT.Sistema.Seme; it is
            ' added last, after all rows are gathered.
            Dim datax As New Dictionary(Of String, Object)
            datax.Add("SSEED", SuperSEME)
            datax.Add("TEMPLATE", 0)
            datax.Add("SEED", NT.Sistema.Seme)

            finale.Add("data", datax)

            ' NT.SalvaPacchetto gets the file name, finale, Errore and dfile; a True result shows
            ' the confirmation, otherwise Errore.MessaggioErrore is shown.
            If NT.SalvaPacchetto(nomef, finale, Errore, dfile) Then
                FM.VisualizzaConferma(NT.TR("EXPORTSUCCESS"))
            Else
                FM.VisualizzaErrore(Errore.MessaggioErrore)
                Return
            End If
        Catch ex As Exception
            ' Any exception, including a failing late-bound call on finale or ress, shows
            ' ex.Message and ends the export without saving.
            FM.VisualizzaErrore(ex.Message)
            Return
        End Try
    End Sub

    ''' <summary>
    ''' Returns the first so_fields row with the given gguid as a column-name-to-value map, each
    ''' value passed through DB.ControllaNull. No matching row and an exception both give Nothing;
    ''' only the exception sets CodiceErrore "E600E", and the export skips a Nothing result without
    ''' showing the error.
    ''' </summary>
    Private Function EstraiCampo(gguidcampo As String, ByRef errore As CPocketSell.CErrore) As Dictionary(Of String, Object)

        errore.Reset()
        Try
            Dim dt1 As DataTable = NT.Sistema.Tabella("SELECT * FROM so_fields where gguid='" & Replace(gguidcampo, "'", "''") & "'")

            For Each R1 As DataRow In dt1.Rows
                Dim dri As New Dictionary(Of String, Object)
                For Each ch As DataColumn In dt1.Columns
                    dri.Add(ch.ColumnName, DB.ControllaNull(ch, R1(ch.ColumnName)))
                Next
                Return dri
            Next

            Return Nothing
        Catch ex As Exception
            errore.CodiceErrore = "E600E"
            errore.MessaggioErrore = ex.Message
            Return Nothing
        End Try

    End Function


    ''' <summary>
    ''' Copies each column of Tabella from Riga into a dictionary keyed by column name, values
    ''' passed through DB.ControllaNull. Riga must hold every column of Tabella; a missing one
    ''' throws, which is caught and turned into code "E501D" and Nothing. Errore is reset first, so
    ''' after a Nothing result it describes this failure alone.
    ''' </summary>
    Private Function TrasformaRiga(Riga As DataRow, Tabella As DataTable, ByRef errore As CPocketSell.CErrore) As Dictionary(Of String, Object)
        Try
            errore.Reset()
            Dim datix As New Dictionary(Of String, Object)
            For Each c As DataColumn In Tabella.Columns
                datix.Add(c.ColumnName, DB.ControllaNull(c, Riga(c.ColumnName)))
            Next
            Return datix
        Catch ex As Exception
            errore.CodiceErrore = "E501D"
            errore.MessaggioErrore = ex.Message
            Return Nothing
        End Try
    End Function

End Class
