' Backs a user control that shows one database table as a mobile layout. Setting NomeTabella
' builds the table definition and assigns TabellaDB, and that setter does the real work. It
' overlays field layout and style from a stored mobile schema, then picks either a document layout
' (header sections plus a rows grid) or a single-section layout. It wraps each field in a
' CCampoMobileDummy kept in ElencoCampi, registers extra tables listed in the table's params, then
' calls InserisciCampi. MODATT reports pending changes by combining the per-field flags, the
' modified fields of every table in Tabelle, and its own stored flag.
Partial Friend Class CEDettaglioMobile
    Inherits System.Windows.Forms.UserControl


    ''' <summary>
    ''' Returns True as soon as any field dummy reports MODATT or any table in _Tabelle has modified
    ''' fields. The stored flag decides only when neither holds, so setting False does not clear
    ''' changes still held by fields or tables.
    ''' </summary>
    Public Property MODATT() As Boolean
        Get
            ' Iterates a snapshot list of the keys rather than the live key collection.
            For Each ch As String In New List(Of String)(_ElencoCampi.Keys)
                If _ElencoCampi(ch).MODATT Then
                    Return True
                End If
            Next

            For Each ch As String In New List(Of String)(_Tabelle.Keys)
                If _Tabelle(ch).CampiModificati.Count > 0 Then
                    Return True
                End If
            Next

            Return _MODATT
        End Get
        Set(value As Boolean)
            _MODATT = value
        End Set
    End Property


    Public Property Tabelle As Dictionary(Of String, CETabellaMobile)
        Get
            Return _Tabelle
        End Get
        Set(value As Dictionary(Of String, CETabellaMobile))
            _Tabelle = value
        End Set
    End Property

    Public Property NomeTabella As String
        Get
            Return _NomeTabella
        End Get
        Set(value As String)
            _NomeTabella = value
            ' Assigning TabellaDB runs its setter, which rebuilds the whole layout and then
            ' overwrites _NomeTabella with the name held by the built table.
            TabellaDB = MMain.DB.CreaCTabellaDB(MMain.NT.Sistema, value)
        End Set
    End Property

    Public Property ElencoCampi() As Dictionary(Of String, CCampoMobileDummy)
        Get
            Return _ElencoCampi
        End Get
        Set(value As Dictionary(Of String, CCampoMobileDummy))
            _ElencoCampi = value
        End Set
    End Property
    Public Property TabellaDB() As CDati.CTabellaDB
        Get
            Return _TabellaDB
        End Get
        Set(value As CDati.CTabellaDB)
            ' Any exception is only shown to the user through MMain.FM.VisualizzaErrore and not
            ' rethrown, so a failure midway leaves the layout partly built.
            Try
                _TabellaDB = value
                ' The schema overlay runs only when there is both a schema GGUID and a table.
                ' Quotes in the GGUID are doubled to fit the SQL literal, e.g. a'b becomes a''b.
                If GGUIDSchemaMobile <> "" AndAlso Not IsNothing(value) Then
                    Dim dt As DataTable = MMain.NT.Sistema.Tabella("SELECT * FROM so_schemesmo WHERE gguid='" & Replace(GGUIDSchemaMobile, "'", "''") & "'")
                    If dt.Rows.Count > 0 Then
                        ' schemetable holds a JSON array of objects, one per field, each naming
                        ' its field in NC. Entries whose NC is not in ListaCampi are skipped.
                        Dim jajson As Newtonsoft.Json.Linq.JArray = Newtonsoft.Json.JsonConvert.DeserializeObject(Of Newtonsoft.Json.Linq.JArray)(dt.Rows(0)("schemetable"))
                        For Each cjj As Newtonsoft.Json.Linq.JObject In jajson
                            If _TabellaDB.ListaCampi.Contains(cjj("NC").ToString) Then
                                _TabellaDB.Campi(cjj("NC").ToString).Indice = cjj("IND")
                                _TabellaDB.Campi(cjj("NC").ToString).IndicePannello = cjj("INDPA")
                                _TabellaDB.Campi(cjj("NC").ToString).Pannello = cjj("PAN").ToString
                                _TabellaDB.Campi(cjj("NC").ToString).EtichettaCampo = cjj("LAB").ToString
                                _TabellaDB.Campi(cjj("NC").ToString).EtichettaCampo2 = cjj("LAB2").ToString
                                If Not IsNothing(cjj("PARA")) Then
                                    _TabellaDB.Campi(cjj("NC").ToString).Parametri = cjj("PARA").ToObject(Of Dictionary(Of String, Object))
                                End If
                                ' STYLE must be present because Larghezza comes from its L entry:
                                ' L = 2 gives CInt 2, cast to TipLarghezza. H sets Altezza only
                                ' when that key exists.
                                _TabellaDB.Campi(cjj("NC").ToString).Stile = cjj("STYLE").ToObject(Of Dictionary(Of String, Object))
                                _TabellaDB.Campi(cjj("NC").ToString).Larghezza = CType(CInt(_TabellaDB.Campi(cjj("NC").ToString).Stile("L")), CDati.CCampo.TipLarghezza)
                                If _TabellaDB.Campi(cjj("NC").ToString).Stile.ContainsKey("H") Then _TabellaDB.Campi(cjj("NC").ToString).Altezza = CInt(_TabellaDB.Campi(cjj("NC").ToString).Stile("H"))
                            End If
                        Next
                    End If
                End If
                ' Clearing happens before the null check, so assigning Nothing still empties
                ' Tabelle and resets the caption.
                Tabelle.Clear()
                If NomeSchemaMobile = "" Then
                    ' Without a schema name, the caption is the translated MOBILESCHEMA text plus
                    ' the table name when a table is set.
                    Label1.Text = MMain.NT.TR("MOBILESCHEMA") & If(IsNothing(_TabellaDB), "", " " & _TabellaDB.NomeTabella)
                Else
                    Label1.Text = NomeSchemaMobile
                End If
                If IsNothing(value) Then Exit Property
                _TabellaDB = value
                _NomeTabella = _TabellaDB.NomeTabella
                ' A document gets the header-plus-rows layout only if the rows table (its name
                ' plus SuffissoRighe) exists. Otherwise it is downgraded to Anagrafica, so the
                ' single-section branch below handles it.
                If _TabellaDB.TipoTabella = CDati.TipoModulo.Documento Then
                    If MMain.DB.EsisteTabella(_NomeTabella & MMain.NT.SuffissoRighe, MMain.NT.Sistema) Then
                        Dim ctm As New CETabellaMobile
                        ctm.PaginaTAB = Me.TABPrincipale
                        ctm.Margin = New Padding(0)
                        ctm.NomeTabella = _TabellaDB.NomeTabella & MMain.NT.SuffissoRighe
                        ctm.VistaGriglia.OptionsCustomization.AllowFilter = False
                        ctm.VistaGriglia.OptionsCustomization.AllowSort = False
                        ' The rows grid is keyed in lower case in TabelleAggiuntive but by its
                        ' name as is in _Tabelle.
                        TabelleAggiuntive.Add(LCase(ctm.NomeTabella), ctm)
                        TableLayoutPanel2.Controls.Add(ctm, 0, 1)
                        ctm.Dock = DockStyle.Fill
                        _Tabelle.Add(ctm.NomeTabella, ctm)

                        ' The first section takes panel -2 and the other three take panel -4. All
                        ' four share the same field dictionary, owner and tab page.
                        CeSchemaMobile1.Pannello = "-2"
                        CeSchemaMobile2.Pannello = "-4"
                        CeSchemaMobile3.Pannello = "-4"
                        CeSchemaMobile4.Pannello = "-4"
                        CeSchemaMobile1.ElencoCampiTotali = _ElencoCampi
                        CeSchemaMobile2.ElencoCampiTotali = _ElencoCampi
                        CeSchemaMobile3.ElencoCampiTotali = _ElencoCampi
                        CeSchemaMobile4.ElencoCampiTotali = _ElencoCampi

                        CeSchemaMobile1.Dettaglio = Me
                        CeSchemaMobile2.Dettaglio = Me
                        CeSchemaMobile3.Dettaglio = Me
                        CeSchemaMobile4.Dettaglio = Me
                        CeSchemaMobile1.PaginaTAB = Me.TABPrincipale
                        CeSchemaMobile2.PaginaTAB = Me.TABPrincipale
                        CeSchemaMobile3.PaginaTAB = Me.TABPrincipale
                        CeSchemaMobile4.PaginaTAB = Me.TABPrincipale

                        Sezioni.Add(CeSchemaMobile1)
                        Sezioni.Add(CeSchemaMobile2)
                        Sezioni.Add(CeSchemaMobile3)
                        Sezioni.Add(CeSchemaMobile4)

                    Else
                        _TabellaDB.TipoTabella = CDati.TipoModulo.Anagrafica
                    End If
                End If
                If _TabellaDB.TipoTabella = CDati.TipoModulo.Anagrafica Or _TabellaDB.TipoTabella = CDati.TipoModulo.Nessuno Or _TabellaDB.TipoTabella = CDati.TipoModulo.Agenda Then

                    ' Single-section layout: row 0 fills the panel while rows 1 and 2 collapse to
                    ' zero height, hiding the rows area.
                    TableLayoutPanel2.RowStyles(0).SizeType = SizeType.Percent
                    TableLayoutPanel2.RowStyles(0).Height = 100

                    TableLayoutPanel2.RowStyles(2).Height = 0
                    TableLayoutPanel2.RowStyles(1).Height = 0

                    CeSchemaMobile1.Pannello = ""
                    CeSchemaMobile1.Dettaglio = Me
                    CeSchemaMobile1.PaginaTAB = Me.TABPrincipale
                    CeSchemaMobile1.ElencoCampiTotali = _ElencoCampi
                    Sezioni.Add(CeSchemaMobile1)
                End If
                ' Each field gets a dummy coloured through MMain.NT.COLORE from style codes: CDS
                ' for the background, CDT for LabelControl2 and CTE for LabelControl1.
                For Each ch As String In _TabellaDB.ListaCampi
                    Dim c As New CCampoMobileDummy

                    c.Campo = _TabellaDB.Campi(ch)
                    c.BackColor = MMain.NT.COLORE(CInt(c.Campo.Stile("CDS")))
                    c.LabelControl2.ForeColor = MMain.NT.COLORE(CInt(c.Campo.Stile("CDT")))
                    c.LabelControl1.ForeColor = MMain.NT.COLORE(CInt(c.Campo.Stile("CTE")))
                    ' TF picks the value font: 0 regular, 1 bold, 2 italic. Any other value keeps
                    ' the control's default font.
                    If CInt(c.Campo.Stile("TF")) = 0 Then
                        c.LabelControl2.Font = New Font(MMain.FontCampoMobile.Name, MMain.FontCampoMobile.Size)
                    End If

                    If CInt(c.Campo.Stile("TF")) = 1 Then
                        c.LabelControl2.Font = New Font(MMain.FontCampoMobile.Name, MMain.FontCampoMobile.Size, FontStyle.Bold)
                    End If


                    If CInt(c.Campo.Stile("TF")) = 2 Then
                        c.LabelControl2.Font = New Font(MMain.FontCampoMobile.Name, MMain.FontCampoMobile.Size, FontStyle.Italic)
                    End If

                    ' An existing entry with the same field name is kept, so the first dummy added
                    ' for a name wins.
                    If Not _ElencoCampi.ContainsKey(c.Campo.NomeCampo) Then
                        _ElencoCampi.Add(c.Campo.NomeCampo, c)
                    End If
                Next
                ' Extra tables come from the so_tables row's param column, under
                ' additionals_tables, as a JSON array of table names. The table name is
                ' quote-doubled like the GGUID above.
                Dim dt1 As DataTable = MMain.NT.Sistema.Tabella("SELECT * FROM so_tables WHERE tablename='" & Replace(_NomeTabella, "'", "''") & "'")
                If dt1.Rows.Count > 0 Then
                    Dim param As Dictionary(Of String, Object) = MMain.NT.ConvertiInDizionario(dt1.Rows(0)("param"))
                    If Not IsNothing(param) Then
                        If param.ContainsKey("additionals_tables") Then
                            Dim aja As Newtonsoft.Json.Linq.JArray
                            aja = param("additionals_tables")
                            For Each ccc As Newtonsoft.Json.Linq.JValue In aja
                                If Not Tabelle.ContainsKey(ccc.ToString) Then
                                    Dim ctm As New CETabellaMobile
                                    ctm.NomeTabella = ccc.ToString
                                    ctm.Dettaglio = Me
                                    ' Keys are new GUIDs, so the ContainsKey test above matches
                                    ' only entries keyed by name, such as the rows grid.
                                    Tabelle.Add(Guid.NewGuid().ToString, ctm)
                                End If
                            Next
                        End If
                    End If
                End If
                ' Runs last, once ElencoCampi, Sezioni and Tabelle have been filled for the new
                ' table.
                InserisciCampi()
            Catch ex As Exception
                MMain.FM.VisualizzaErrore(ex.Message)
            End Try

        End Set
    End Property
End Class
