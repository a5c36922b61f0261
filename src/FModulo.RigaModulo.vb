' Loads a module record into the FModulo property grid. Assigning RigaModulo keeps the given
' DataRow, builds a detached copy in Riga, and creates editor rows in the vertical grids from the
' record's columns and from its "param" settings dictionary. The module type, read from "formtype"
' or rebuilt from "ttipo_modulo" when it is 0, decides which rows appear: totals and filter boxes
' under category2, type-specific options under category, and extra top-level categories in
' VGridControl2 for catalogue and gallery modules. The editor rows it builds are appended to
' ParametriModulo, each with a Tag naming its setting. Alberi, Raggruppamenti, Orari, Abbinamenti,
' SottoAbbinamenti, DocumentiGalleria and the script fields get form-level state, and most combo
' choices are checked against lists read from so_fields for the record's table. Any exception
' stops the build and its message goes to MMain.FM.VisualizzaErrore.
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraVerticalGrid.Rows
Imports Newtonsoft.Json.Linq

Partial Friend Class FModulo
    Inherits DevExpress.XtraEditors.XtraForm

#Region "Proprieta"
    ''' <summary>
    ''' The getter returns the row that was last assigned, not the edited copy Riga. All the work
    ''' happens in the setter, which writes straight into category, category2, row, row1, row2 and
    ''' VGridControl2, so those controls must already exist when the property is assigned.
    ''' </summary>
    Public Property RigaModulo() As DataRow
        Get
            Return _RigaModulo
        End Get
        Set(ByVal value As DataRow)
            ' The original row is stored before the Try, so the getter still returns the assigned
            ' value even when building the grid fails partway.
            _RigaModulo = value

            ' A single Try covers the whole build. The first exception skips every later section,
            ' but the rows and list entries added before it stay in place.
            Try
                ' NewRow gives a row with the same columns that is not added to the table, and
                ' copying ItemArray fills it. Later writes, such as the formtype repair below,
                ' change only this copy and leave _RigaModulo untouched. A Nothing value assigned
                ' to the property throws here and ends in the Catch.
                Riga = _RigaModulo.Table.NewRow
                Riga.ItemArray = _RigaModulo.ItemArray
                ' Both lists are emptied so that reassigning the property does not carry over tree
                ' pairs or parameter rows from the previous record. The type-specific sections
                ' below refill them.
                Alberi.Clear()
                ParametriModulo.Clear()
                ' The form caption comes from the record's formlabel column, and row1 shows the
                ' table name as stored, without the escaping used for the queries.
                Me.Text = Riga("formlabel")
                row1.Properties.Value = Riga("tablename")
                ' Single quotes are doubled because this name is pasted inside quoted literals in
                ' each so_fields query below. For example, art'x becomes art''x, which keeps the
                ' literal closed in the right place.
                Dim NomeTabella As String = Replace(Riga("tablename").ToString, "'", "''")
                ' When ConvertiInDizionario gives Nothing, an empty dictionary replaces it. Every
                ' later ContainsKey check can then run without its own null test, and each setting
                ' falls back to its default.
                Dim Param As Dictionary(Of String, Object) = MMain.NT.ConvertiInDizionario(Riga("param"))
                If IsNothing(Param) Then Param = New Dictionary(Of String, Object)
                ' The language row is only set when the key exists, so an older value in row2 is
                ' not cleared for records without a language.
                If Param.ContainsKey("language") Then row2.Properties.Value = Param("language")
                ' The cast value in TipoModuloAttuale drives every branch that follows, including
                ' the general Else block and the separate per-type sections after it.
                TipoModuloAttuale = CType(Riga("formtype"), CDati.TipoModulo)
                'se sono dei vecchi record senza tipo
                If TipoModuloAttuale = 0 Then
                    ' A formtype of 0 marks an older record. The number is rebuilt from the
                    ' ttipo_modulo text through MMain.DB.TipiModuliTONumero, written into the
                    ' copy, and cast again so the branches below see the repaired type.
                    Riga.Item("formtype") = MMain.DB.TipiModuliTONumero(Riga("ttipo_modulo"))
                    TipoModuloAttuale = CType(Riga("formtype"), CDati.TipoModulo)
                End If
                ' The three header rows (type text, table name, language) are filled for every
                ' module type before any type-specific row is created.
                row.Properties.Value = Riga("ttipo_modulo")

                'nasconde la pagina parametri modulo e imposta la TAB
                If TipoModuloAttuale = CDati.TipoModulo.DashBoard Then
                    ' Dashboard modules hide category2, the page that would hold the totals and
                    ' filters, and get only an action link under category. Its row Tag and value
                    ' both carry the translated EXECUTE text, not a setting key.
                    category2.Visible = False
                    Dim DuplicaSchede As New EditorRow
                    DuplicaSchede.Properties.Caption = MMain.NT.TR("APPLYTOUSERS")
                    DuplicaSchede.Height = 25
                    DuplicaSchede.Tag = MMain.NT.TR("EXECUTE")
                    Dim rh As New RepositoryItemHyperLinkEdit()
                    ' The repository item's Tag is a marker string, separate from the row Tag.
                    ' DisableTextEditor stops typing in the cell, so clicking the link, which
                    ' raises DuplicaDashBoard, is the only interaction.
                    rh.Tag = "###duplicadashboard##"
                    rh.TextEditStyle = TextEditStyles.DisableTextEditor
                    AddHandler rh.Click, AddressOf DuplicaDashBoard
                    ' The link editor is registered in VGridControl2's repository before being
                    ' bound to the row. The row is also added to ParametriModulo even though it
                    ' holds no setting value.
                    VGridControl2.RepositoryItems.Add(rh)
                    DuplicaSchede.Properties.RowEdit = rh
                    DuplicaSchede.Properties.Value = MMain.NT.TR("EXECUTE")
                    category.ChildRows.Add(DuplicaSchede)
                    ParametriModulo.Add(DuplicaSchede)
                Else
                    ' Vista modules only hide category2. They are also left out of every later
                    ' per-type section, so a Vista record ends up with just the three header rows.
                    If TipoModuloAttuale = CDati.TipoModulo.Vista Then
                        'nasconde
                        category2.Visible = False
                    Else


                        ' The rest of this Else runs for every type other than Dashboard and
                        ' Vista. It builds three boxes under category2 (total, positive,
                        ' negative), then rows under category that depend on the exact type. FS is
                        ' reused as the scratch value for each row.
                        Dim FS As String = ""
                        'TOTAL DATE
                        Dim ro As New EditorRow
                        ' Total box, date field: the row Tag is campodata while the stored setting
                        ' key is TOTDATA. Tags and param keys differ throughout, so both must be
                        ' known when mapping values.
                        ro.Properties.Caption = MMain.NT.TR("FIELDDATE")
                        ro.Height = 25
                        ro.Tag = "campodata"
                        Dim rowEdit As New DevExpress.XtraEditors.Repository.RepositoryItemComboBox
                        rowEdit.TextEditStyle = TextEditStyles.DisableTextEditor
                        rowEdit.Tag = "##elencocampidata##"
                        VGridControl2.RepositoryItems.Add(rowEdit)
                        ro.Properties.RowEdit = rowEdit
                        Dim Tabella As DataTable
                        ' The combo lists this table's fields of type 18 in so_fields order (ind).
                        ' A leading empty entry lets the user choose no field.
                        Tabella = MMain.NT.Sistema.Tabella("Select fieldname FROM so_fields WHERE fieldtype=18 and tablename='" & NomeTabella & "' ORDER BY ind")
                        rowEdit.Items.Add("")
                        For Each R As DataRow In Tabella.Rows
                            rowEdit.Items.Add(R("fieldname"))
                        Next
                        FS = ""
                        ' Example: with two type-18 fields, the items are "", the first name and
                        ' the second name. If TOTDATA names one of them, that name is preselected.
                        ' If the field was removed or changed type, Contains fails and FS falls
                        ' back to "", so the row never shows a name missing from its list.
                        If Param.ContainsKey("TOTDATA") Then
                            FS = MMain.NT.NPAR(Param("TOTDATA"))
                            If Not rowEdit.Items.Contains(FS) Then FS = ""
                        End If
                        ro.Properties.Value = FS
                        category2.ChildRows.Add(ro)
                        ParametriModulo.Add(ro)

                        'TOTAL FIELD
                        ro = New EditorRow
                        ' The total field row follows the same pattern, listing fields of type 3,
                        ' 5, 9 or 10 and reading FIELDT. Its repository item reuses the same Tag
                        ' marker as the date list.
                        ro.Properties.Caption = MMain.NT.TR("FIELDTOTAL")
                        ro.Height = 25
                        ro.Tag = "campototale"
                        rowEdit = New DevExpress.XtraEditors.Repository.RepositoryItemComboBox
                        rowEdit.TextEditStyle = TextEditStyles.DisableTextEditor
                        rowEdit.Tag = "##elencocampidata##"
                        VGridControl2.RepositoryItems.Add(rowEdit)
                        ro.Properties.RowEdit = rowEdit
                        ' The same type filter is queried again for the positive and negative
                        ' boxes. Each combo gets its own repository item and item list rather than
                        ' sharing this one.
                        Tabella = MMain.NT.Sistema.Tabella("Select fieldname FROM so_fields WHERE (fieldtype=3 or fieldtype=5 or fieldtype=9 or fieldtype=10) and tablename='" & NomeTabella & "' ORDER BY ind")
                        rowEdit.Items.Add("")
                        For Each R As DataRow In Tabella.Rows
                            rowEdit.Items.Add(R("fieldname"))
                        Next
                        FS = ""
                        If Param.ContainsKey("FIELDT") Then
                            FS = MMain.NT.NPAR(Param("FIELDT"))
                            If Not rowEdit.Items.Contains(FS) Then FS = ""
                        End If
                        ro.Properties.Value = FS
                        category2.ChildRows.Add(ro)
                        ParametriModulo.Add(ro)
                        'TITOLO TOTALE
                        ro = New EditorRow
                        ' The title row has no RowEdit, so it uses the grid's default text editor
                        ' and shows TEXTTOT exactly as stored, without any list check.
                        ro.Properties.Caption = MMain.NT.TR("TITLEFIELDTOTAL")
                        ro.Height = 25
                        ro.Tag = "titolototale"
                        FS = ""
                        If Param.ContainsKey("TEXTTOT") Then
                            FS = Param("TEXTTOT")
                        End If
                        ro.Properties.Value = FS
                        category2.ChildRows.Add(ro)
                        ParametriModulo.Add(ro)

                        'FILTRO SQL
                        ro = New EditorRow
                        ' The free-text SQL filter for the total box is read from FSQL and shown
                        ' as stored.
                        ro.Properties.Caption = MMain.NT.TR("FILTERSQL")
                        ro.Height = 25
                        ro.Tag = "filtrosql"
                        FS = ""
                        If Param.ContainsKey("FSQL") Then
                            FS = Param("FSQL")
                        End If
                        ro.Properties.Value = FS
                        category2.ChildRows.Add(ro)
                        ParametriModulo.Add(ro)

                        '*******************************************************************
                        'RIGA VUOTA
                        Dim rcat As New CategoryRow
                        ' This CategoryRow, captioned BOX1, separates the boxes. It holds no
                        ' value, so it is not added to ParametriModulo.
                        rcat.Height = 25
                        rcat.Properties.Caption = MMain.NT.TR("BOX1")
                        category2.ChildRows.Add(rcat)
                        'FIELD POSITIVO
                        ro = New EditorRow
                        ' Positive box: field, title and filter rows built like the total box,
                        ' from the FIELDP, TEXTP and FSQLP keys.
                        ro.Properties.Caption = MMain.NT.TR("FIELD")
                        ro.Height = 25
                        ro.Tag = "campopositivo"
                        rowEdit = New DevExpress.XtraEditors.Repository.RepositoryItemComboBox
                        rowEdit.TextEditStyle = TextEditStyles.DisableTextEditor
                        rowEdit.Tag = "##elencocampidata##"
                        VGridControl2.RepositoryItems.Add(rowEdit)
                        ro.Properties.RowEdit = rowEdit
                        Tabella = MMain.NT.Sistema.Tabella("Select fieldname FROM so_fields WHERE (fieldtype=3 or fieldtype=5 or fieldtype=9 or fieldtype=10) and tablename='" & NomeTabella & "' ORDER BY ind")
                        rowEdit.Items.Add("")
                        For Each R As DataRow In Tabella.Rows
                            rowEdit.Items.Add(R("fieldname"))
                        Next

                        FS = ""
                        If Param.ContainsKey("FIELDP") Then
                            ' The positive field is checked against its own freshly filled list,
                            ' so a stored name of a field that no longer has a listed type is
                            ' reset to "".
                            FS = MMain.NT.NPAR(Param("FIELDP"))
                            If Not rowEdit.Items.Contains(FS) Then FS = ""
                        End If
                        ro.Properties.Value = FS
                        category2.ChildRows.Add(ro)
                        ParametriModulo.Add(ro)
                        'TITOLO POSITIVO
                        ro = New EditorRow
                        ' The positive and negative boxes both use the TITLE caption for their
                        ' title rows. Only the Tag tells them apart.
                        ro.Properties.Caption = MMain.NT.TR("TITLE")
                        ro.Height = 25
                        ro.Tag = "titolopositivo"
                        FS = ""
                        If Param.ContainsKey("TEXTP") Then
                            FS = Param("TEXTP")
                        End If
                        ro.Properties.Value = FS
                        category2.ChildRows.Add(ro)
                        ParametriModulo.Add(ro)

                        'FILTRO SQL
                        ro = New EditorRow
                        ro.Properties.Caption = MMain.NT.TR("FILTERSQL")
                        ro.Height = 25
                        ' Three rows carry the FILTERSQL caption (total, positive, negative).
                        ' Their Tags filtrosql, filtrosqlpositivo and filtrosqlnegativo are what
                        ' distinguish them.
                        ro.Tag = "filtrosqlpositivo"
                        FS = ""
                        If Param.ContainsKey("FSQLP") Then
                            FS = Param("FSQLP")
                        End If
                        ro.Properties.Value = FS
                        category2.ChildRows.Add(ro)
                        ParametriModulo.Add(ro)
                        '***************************************************************************
                        'RIGA VUOTA
                        rcat = New CategoryRow
                        rcat.Height = 25
                        rcat.Properties.Caption = MMain.NT.TR("BOX1")
                        category2.ChildRows.Add(rcat)
                        'FIELD NEGATIVO
                        ro = New EditorRow
                        ' Negative box: the same three rows as the positive box, read from FIELDN,
                        ' TEXTN and FSQLN and tagged camponegativo, titolonegativo and
                        ' filtrosqlnegativo.
                        ro.Properties.Caption = MMain.NT.TR("FIELD")
                        ro.Height = 25
                        ro.Tag = "camponegativo"
                        rowEdit = New DevExpress.XtraEditors.Repository.RepositoryItemComboBox
                        rowEdit.TextEditStyle = TextEditStyles.DisableTextEditor
                        rowEdit.Tag = "##elencocampidata##"
                        VGridControl2.RepositoryItems.Add(rowEdit)
                        ro.Properties.RowEdit = rowEdit
                        Tabella = MMain.NT.Sistema.Tabella("Select fieldname FROM so_fields WHERE (fieldtype=3 or fieldtype=5 or fieldtype=9 or fieldtype=10) and tablename='" & NomeTabella & "' ORDER BY ind")
                        rowEdit.Items.Add("")
                        For Each R As DataRow In Tabella.Rows
                            rowEdit.Items.Add(R("fieldname"))
                        Next

                        FS = ""
                        If Param.ContainsKey("FIELDN") Then
                            FS = MMain.NT.NPAR(Param("FIELDN"))
                            If Not rowEdit.Items.Contains(FS) Then FS = ""
                        End If
                        ro.Properties.Value = FS
                        category2.ChildRows.Add(ro)
                        ParametriModulo.Add(ro)
                        'TITOLO NEGATIVO
                        ro = New EditorRow
                        ro.Properties.Caption = MMain.NT.TR("TITLE")
                        ro.Height = 25
                        ro.Tag = "titolonegativo"
                        FS = ""
                        If Param.ContainsKey("TEXTN") Then
                            FS = Param("TEXTN")
                        End If
                        ro.Properties.Value = FS
                        category2.ChildRows.Add(ro)
                        ParametriModulo.Add(ro)

                        'FILTRO SQL
                        ro = New EditorRow
                        ro.Properties.Caption = MMain.NT.TR("FILTERSQL")
                        ro.Height = 25
                        ro.Tag = "filtrosqlnegativo"
                        FS = ""
                        If Param.ContainsKey("FSQLN") Then
                            FS = Param("FSQLN")
                        End If
                        ro.Properties.Value = FS
                        category2.ChildRows.Add(ro)
                        ParametriModulo.Add(ro)

                        'rowcelle
                        If TipoModuloAttuale = CDati.TipoModulo.Anagrafica Or TipoModuloAttuale = CDati.TipoModulo.Documento Then
                            ' The cell style row exists only for Anagrafica and Documento. It goes
                            ' under category rather than category2, so it stays visible even when
                            ' category2 is hidden.
                            ro = New EditorRow
                            ro.Properties.Caption = MMain.NT.TR("CELLMOBILE")
                            ro.Height = 25
                            ro.Tag = "stilecella"
                            rowEdit = New DevExpress.XtraEditors.Repository.RepositoryItemComboBox
                            rowEdit.TextEditStyle = TextEditStyles.DisableTextEditor
                            rowEdit.Tag = "##stilecella##"
                            ' Seven fixed captions are added in order from STANDARD to 6COLUMN.
                            ' Their positions 0 to 6 match the SCELL numbers mapped below.
                            rowEdit.Items.Add(MMain.NT.TR("STANDARD"))
                            rowEdit.Items.Add(MMain.NT.TR("1COLUMN"))
                            rowEdit.Items.Add(MMain.NT.TR("2COLUMN"))
                            rowEdit.Items.Add(MMain.NT.TR("3COLUMN"))
                            rowEdit.Items.Add(MMain.NT.TR("4COLUMN"))
                            rowEdit.Items.Add(MMain.NT.TR("5COLUMN"))
                            rowEdit.Items.Add(MMain.NT.TR("6COLUMN"))
                            VGridControl2.RepositoryItems.Add(rowEdit)
                            ro.Properties.RowEdit = rowEdit
                            ' STANDARD is the default both when SCELL is missing and when its
                            ' value matches no Case.
                            FS = MMain.NT.TR("STANDARD")
                            If Param.ContainsKey("SCELL") Then
                                ' Example: SCELL 3 selects the 3COLUMN caption, while 9 matches no
                                ' Case and keeps STANDARD. The row stores the translated caption
                                ' text, not the number.
                                Select Case Param("SCELL")
                                    Case 0 : FS = MMain.NT.TR("STANDARD")
                                    Case 1 : FS = MMain.NT.TR("1COLUMN")
                                    Case 2 : FS = MMain.NT.TR("2COLUMN")
                                    Case 3 : FS = MMain.NT.TR("3COLUMN")
                                    Case 4 : FS = MMain.NT.TR("4COLUMN")
                                    Case 5 : FS = MMain.NT.TR("5COLUMN")
                                    Case 6 : FS = MMain.NT.TR("6COLUMN")
                                End Select
                            End If
                            ro.Properties.Value = FS
                            category.ChildRows.Add(ro)
                            ParametriModulo.Add(ro)
                        End If

                        '***************************************************************************
                        'SOTTOTITOLO
                        If TipoModuloAttuale = CDati.TipoModulo.Agenda Or TipoModuloAttuale = CDati.TipoModulo.Galleria Or TipoModuloAttuale = CDati.TipoModulo.Anagrafica Or TipoModuloAttuale = CDati.TipoModulo.Documento Then
                            ' Subtitle and value rows exist for Agenda, Galleria, Anagrafica and
                            ' Documento. They are free text from the subtitle and value keys,
                            ' shown as "" when the key is absent.
                            ro = New EditorRow
                            ro.Properties.Caption = MMain.NT.TR("FIELDSUBTITLE")
                            ro.Height = 25
                            ro.Tag = "campisottotitolo"
                            If Param.ContainsKey("subtitle") Then
                                ro.Properties.Value = Param("subtitle")
                            Else
                                ro.Properties.Value = ""
                            End If
                            category.ChildRows.Add(ro)
                            ParametriModulo.Add(ro)
                            'VALORI
                            ro = New EditorRow
                            ro.Properties.Caption = MMain.NT.TR("FIELDSVALUE")
                            ro.Height = 25
                            ro.Tag = "campivalore"
                            If Param.ContainsKey("value") Then
                                ro.Properties.Value = Param("value")
                            Else
                                ro.Properties.Value = ""
                            End If
                            category.ChildRows.Add(ro)
                            ParametriModulo.Add(ro)
                        End If
                        'LISTA DATI
                        If Not TipoModuloAttuale = CDati.TipoModulo.Agenda And Not TipoModuloAttuale = CDati.TipoModulo.Mappa And Not TipoModuloAttuale = CDati.TipoModulo.Galleria And Not TipoModuloAttuale = CDati.TipoModulo.CatalogoPDF And Not TipoModuloAttuale = CDati.TipoModulo.WebView Then
                            ' This list row is built only for types outside Agenda, Mappa,
                            ' Galleria, CatalogoPDF and WebView. Agenda and Mappa add their own
                            ' list row later (Agenda with the same LDATE key, Mappa with LMAP), so
                            ' no module gets two rows tagged etichette.
                            ro = New EditorRow
                            ro.Properties.Caption = MMain.NT.TR("LISTSTATES")
                            ro.Height = 25
                            ro.Tag = "etichette"
                            rowEdit = New DevExpress.XtraEditors.Repository.RepositoryItemComboBox
                            rowEdit.TextEditStyle = TextEditStyles.DisableTextEditor
                            rowEdit.Tag = "##elencocampi##"
                            VGridControl2.RepositoryItems.Add(rowEdit)
                            ro.Properties.RowEdit = rowEdit
                            ' List rows offer the fields of type 27, with a leading empty entry.
                            ' LDATE is validated against that list like the other combos.
                            Tabella = MMain.NT.Sistema.Tabella("Select fieldname FROM so_fields WHERE fieldtype=27 and tablename='" & NomeTabella & "' ORDER BY ind")
                            rowEdit.Items.Add("")
                            For Each R As DataRow In Tabella.Rows
                                rowEdit.Items.Add(R("fieldname"))
                            Next
                            FS = ""
                            If Param.ContainsKey("LDATE") Then
                                FS = MMain.NT.NPAR(Param("LDATE"))
                                If Not rowEdit.Items.Contains(FS) Then FS = ""
                            End If
                            ro.Properties.Value = FS
                            category.ChildRows.Add(ro)
                            ParametriModulo.Add(ro)
                        End If
                    End If
                End If


                ' Filter and tree rows are built for Agenda, Anagrafica, Documento, Mappa and
                ' Galleria. This block sits outside the Dashboard/Vista branch and lists neither
                ' of those types.
                If TipoModuloAttuale = CDati.TipoModulo.Agenda Or TipoModuloAttuale = CDati.TipoModulo.Anagrafica Or TipoModuloAttuale = CDati.TipoModulo.Documento Or TipoModuloAttuale = CDati.TipoModulo.Mappa Or TipoModuloAttuale = CDati.TipoModulo.Galleria Then
                    'riga filtro sql
                    Dim ro As New EditorRow()
                    ro = New EditorRow
                    ro.Properties.Caption = MMain.NT.TR("FILTERSQL")
                    ro.Height = 25
                    ' The view filter reads FSQLV and starts at "", so a missing key shows an
                    ' empty filter.
                    ro.Tag = "filtrosqlvista"
                    ro.Properties.Value = ""
                    If Param.ContainsKey("FSQLV") Then
                        ro.Properties.Value = Param("FSQLV")
                    End If
                    category.ChildRows.Add(ro)
                    ParametriModulo.Add(ro)

                    ' The keys of the dictionary from ElencoAlberi are the tree names the combo
                    ' may offer. A field is listed only when its tree is among them.
                    Dim Elencoalberi As Dictionary(Of String, String) = MMain.DB.ElencoAlberi(MMain.NT.Sistema)
                    Dim ALBERO As String = ""
                    Dim AlberoSelezionato As String = ""
                    If Not IsNothing(Param) Then
                        ' TREE is indexed as a collection, and only its first element counts as
                        ' the selected tree. An empty collection leaves AlberoSelezionato as "",
                        ' so nothing is preselected.
                        If Param.ContainsKey("TREE") Then
                            If Param("TREE").count > 0 Then
                                AlberoSelezionato = CStr(Param("TREE")(0))
                            End If
                        End If
                    End If
                    ro = New EditorRow
                    ro.Properties.Caption = MMain.NT.TR("SELECTTREE")
                    ro.Height = 25
                    ro.Tag = "albero"
                    Dim rowEdit As New RepositoryItemComboBox
                    rowEdit.TextEditStyle = TextEditStyles.DisableTextEditor
                    rowEdit.Tag = "##elencoalberi##"
                    VGridControl2.RepositoryItems.Add(rowEdit)
                    ro.Properties.RowEdit = rowEdit
                    'recupera i campi albero
                    Dim TAB As DataTable = MMain.NT.Sistema.Tabella("Select fieldname,gguid,[param] FROM so_fields WHERE fieldtype=22 and tablename='" & NomeTabella & "' ORDER BY ind")
                    rowEdit.Items.Add("")
                    For Each R As DataRow In TAB.Rows
                        Dim d As Dictionary(Of String, Object) = MMain.NT.ConvertiInDizionario(R("param"))
                        If Not IsNothing(d) Then
                            If d.ContainsKey("TREE") Then
                                ' Every field with a TREE goes into Alberi as a {fieldname, tree}
                                ' pair, even when that tree is not in ElencoAlberi. Alberi can
                                ' therefore hold more entries than the combo.
                                Alberi.Add({R("fieldname"), d("TREE")})
                                'guardiamo se ha un sql esistente 
                                If Elencoalberi.ContainsKey(d("TREE")) Then
                                    ' Example: field F1 uses tree A, field F2 uses tree B,
                                    ' ElencoAlberi knows only A, and TREE is [A]. Alberi gets both
                                    ' pairs, the combo lists "" and F1, and the row value becomes
                                    ' F1. The combo shows field names while the match is made on
                                    ' tree names.
                                    rowEdit.Items.Add(R("fieldname"))
                                    If d("TREE") = AlberoSelezionato Then
                                        ALBERO = R("fieldname")
                                    End If
                                End If
                            End If

                        End If
                    Next
                    ro.Properties.Value = ALBERO
                    category.ChildRows.Add(ro)
                    ParametriModulo.Add(ro)
                End If


                'Gestione opzioni agenda
                If TipoModuloAttuale = CDati.TipoModulo.Agenda Then
                    Dim ro As EditorRow
                    ' When TIME is present, Orari is reassigned to the stored value. Otherwise it
                    ' stays empty after Clear.
                    Orari.Clear()
                    If Param.ContainsKey("TIME") Then Orari = Param("TIME")
                    'raggruppamento
                    Raggruppamenti.Clear()
                    ro = New EditorRow
                    ro.Properties.Caption = MMain.NT.TR("GROUPFOR")
                    ro.Height = 25
                    ro.Tag = "raggruppo"
                    Dim rowEdit As New RepositoryItemComboBox
                    rowEdit.TextEditStyle = TextEditStyles.DisableTextEditor
                    rowEdit.Tag = "##raggruppamenti##"
                    ' The first two entries are fixed: NOGROUP maps to "" and FORUSERS maps to
                    ' "[uta]".
                    Raggruppamenti.Add(MMain.NT.TR("NOGROUP"), "")
                    rowEdit.Items.Add(MMain.NT.TR("NOGROUP"))
                    Raggruppamenti.Add(MMain.NT.TR("FORUSERS"), "[uta]")
                    rowEdit.Items.Add(MMain.NT.TR("FORUSERS"))

                    'CAMPO DATA
                    Dim Tabella As DataTable = MMain.NT.Sistema.Tabella("Select fieldname FROM so_fields WHERE fieldtype=27 and tablename='" & NomeTabella & "' ORDER BY ind")
                    For Each R As DataRow In Tabella.Rows
                        ' Each type-27 field adds one entry, keyed by the FOR caption plus the
                        ' name, with the name in square brackets as its value. A key that is
                        ' already present makes Dictionary.Add throw, which ends the setter in the
                        ' Catch.
                        Raggruppamenti.Add(MMain.NT.TR("FOR") + " " & R("fieldname"), "[" & R("fieldname") & "]")
                        rowEdit.Items.Add(MMain.NT.TR("FOR") + " " & R("fieldname"))
                    Next
                    VGridControl2.RepositoryItems.Add(rowEdit)
                    ro.Properties.RowEdit = rowEdit

                    'seleziona il campo raggruppamento
                    Dim FS As String = ""
                    FS = ""
                    ' The keys are copied into a list so the first one can be read by index and
                    ' the loop can search values without touching the dictionary.
                    Dim keys As New List(Of String)(Raggruppamenti.Keys)
                    ' This is a reverse lookup. DGROUP "[uta]" finds the FORUSERS key and selects
                    ' it. A DGROUP matching no value leaves FS as "", and a missing DGROUP selects
                    ' the first key, NOGROUP.
                    If Param.ContainsKey("DGROUP") Then
                        Dim DG As String = Param("DGROUP")
                        For Each key In keys
                            If Raggruppamenti(key) = DG Then
                                FS = key
                                Exit For
                            End If
                        Next
                    Else
                        FS = keys.Item(0)
                    End If
                    ro.Properties.Value = FS
                    category.ChildRows.Add(ro)
                    ParametriModulo.Add(ro)

                    'GESTIONE CAMPO DATA START
                    ro = New EditorRow
                    ' Start date row: lists the fields of type 18 and reads DSTART, checked
                    ' against the list.
                    ro.Properties.Caption = MMain.NT.TR("FIELDDATASTART")
                    ro.Height = 25
                    ro.Tag = "datainizio"
                    Dim rowEdit1 As New DevExpress.XtraEditors.Repository.RepositoryItemComboBox
                    rowEdit1.TextEditStyle = TextEditStyles.DisableTextEditor
                    rowEdit1.Tag = "##elencodate##"
                    VGridControl2.RepositoryItems.Add(rowEdit1)
                    ro.Properties.RowEdit = rowEdit1
                    ' The same type-18 query used by the total box supplies both agenda date rows
                    ' through a single repository item.
                    Tabella = MMain.NT.Sistema.Tabella("Select fieldname FROM so_fields WHERE fieldtype=18 and tablename='" & NomeTabella & "' ORDER BY ind")
                    rowEdit1.Items.Add("")
                    For Each R As DataRow In Tabella.Rows
                        rowEdit1.Items.Add(R("fieldname"))
                    Next
                    FS = ""
                    If Param.ContainsKey("DSTART") Then
                        FS = MMain.NT.NPAR(Param("DSTART"))
                        If Not rowEdit1.Items.Contains(FS) Then FS = ""
                    End If
                    ro.Properties.Value = FS
                    category.ChildRows.Add(ro)
                    ParametriModulo.Add(ro)

                    'GESTIONE CAMPO DATA FINE
                    ro = New EditorRow
                    ro.Properties.Caption = MMain.NT.TR("FIELDDATASTOP")
                    ro.Height = 25
                    ro.Tag = "datafine"
                    ' The end-date row reuses the start-date repository item, so both offer the
                    ' same field list and DEND is checked against it.
                    ro.Properties.RowEdit = rowEdit1
                    FS = ""
                    If Param.ContainsKey("DEND") Then
                        FS = MMain.NT.NPAR(Param("DEND"))
                        If Not rowEdit1.Items.Contains(FS) Then FS = ""
                    End If
                    ro.Properties.Value = FS
                    category.ChildRows.Add(ro)
                    ParametriModulo.Add(ro)

                    'GESTIONE CAMPO OGGETTO
                    ro = New EditorRow
                    ' Subject row: lists fields of type 1, 0 or 20, read from DOB. The gallery
                    ' label row later reads the same DOB key.
                    ro.Properties.Caption = MMain.NT.TR("FIELDSUBJECT")
                    ro.Height = 25
                    ro.Tag = "oggetto"
                    rowEdit1 = New DevExpress.XtraEditors.Repository.RepositoryItemComboBox
                    rowEdit1.TextEditStyle = TextEditStyles.DisableTextEditor
                    rowEdit1.Tag = "##elencocampi##"
                    VGridControl2.RepositoryItems.Add(rowEdit1)
                    ro.Properties.RowEdit = rowEdit1
                    ' The description row reuses this repository item, so subject and description
                    ' pick from the same list, and DDES is checked against it.
                    Tabella = MMain.NT.Sistema.Tabella("Select fieldname FROM so_fields WHERE (fieldtype=1 or fieldtype=0 or fieldtype=20) and tablename='" & NomeTabella & "' ORDER BY ind")
                    rowEdit1.Items.Add("")
                    For Each R As DataRow In Tabella.Rows
                        rowEdit1.Items.Add(R("fieldname"))
                    Next
                    FS = ""
                    If Param.ContainsKey("DOB") Then
                        FS = MMain.NT.NPAR(Param("DOB"))
                        If Not rowEdit1.Items.Contains(FS) Then FS = ""
                    End If
                    ro.Properties.Value = FS
                    category.ChildRows.Add(ro)
                    ParametriModulo.Add(ro)

                    'GESTIONE CAMPO DESCRIZIONE
                    ro = New EditorRow
                    ro.Properties.Caption = MMain.NT.TR("FIELDDESC")
                    ro.Height = 25
                    ro.Tag = "descrizione"
                    ' Because the editor is shared, adding items to it would change both rows.
                    ' This row only reads DDES and validates it.
                    ro.Properties.RowEdit = rowEdit1
                    FS = ""
                    If Param.ContainsKey("DDES") Then
                        FS = MMain.NT.NPAR(Param("DDES"))
                        If Not rowEdit1.Items.Contains(FS) Then FS = ""
                    End If
                    ro.Properties.Value = FS
                    category.ChildRows.Add(ro)
                    ParametriModulo.Add(ro)

                    'GESITONE CAMPO TUTTO IL GIORNO
                    ro = New EditorRow
                    ro.Properties.Caption = MMain.NT.TR("FIELDALLDAY")
                    ro.Height = 25
                    ro.Tag = "tuttoilgiorno"
                    ' The all-day row lists fields of type 4, reads ADAY and checks it against
                    ' that list.
                    rowEdit1 = New DevExpress.XtraEditors.Repository.RepositoryItemComboBox
                    rowEdit1.TextEditStyle = TextEditStyles.DisableTextEditor
                    rowEdit1.Tag = "##elencocheck##"
                    ' The list is filled before the editor is bound to the row a few steps below.
                    ' The item check on ADAY uses the filled list either way.
                    Tabella = MMain.NT.Sistema.Tabella("Select fieldname FROM so_fields WHERE fieldtype=4 and tablename='" & NomeTabella & "' ORDER BY ind")
                    rowEdit1.Items.Add("")
                    For Each R As DataRow In Tabella.Rows
                        rowEdit1.Items.Add(R("fieldname"))
                    Next
                    ro.Properties.RowEdit = rowEdit1
                    FS = ""
                    If Param.ContainsKey("ADAY") Then
                        FS = MMain.NT.NPAR(Param("ADAY"))
                        If Not rowEdit1.Items.Contains(FS) Then FS = ""
                    End If
                    ro.Properties.Value = FS
                    category.ChildRows.Add(ro)
                    ParametriModulo.Add(ro)

                    'ELENCO DATI
                    ro = New EditorRow
                    ' The agenda's own list row uses the LDATE key and the type-27 query, matching
                    ' the general list row that other types get.
                    ro.Properties.Caption = MMain.NT.TR("LISTSTATES")
                    ro.Height = 25
                    ro.Tag = "etichette"
                    rowEdit1 = New DevExpress.XtraEditors.Repository.RepositoryItemComboBox
                    rowEdit1.TextEditStyle = TextEditStyles.DisableTextEditor
                    rowEdit1.Tag = "##elencocampi##"
                    VGridControl2.RepositoryItems.Add(rowEdit1)
                    ro.Properties.RowEdit = rowEdit1
                    Tabella = MMain.NT.Sistema.Tabella("Select fieldname FROM so_fields WHERE fieldtype=27 and tablename='" & NomeTabella & "' ORDER BY ind")
                    rowEdit1.Items.Add("")
                    For Each R As DataRow In Tabella.Rows
                        rowEdit1.Items.Add(R("fieldname"))
                    Next
                    FS = ""
                    If Param.ContainsKey("LDATE") Then
                        FS = MMain.NT.NPAR(Param("LDATE"))
                        If Not rowEdit1.Items.Contains(FS) Then FS = ""
                    End If
                    ro.Properties.Value = FS
                    category.ChildRows.Add(ro)
                    ParametriModulo.Add(ro)

                    'ORE LAVORO
                    ro = New EditorRow
                    ' Working hours row: a link whose Tag and value both carry the translated
                    ' IMPOST text. Clicking it raises PremutoOrariLavoro, and the hours themselves
                    ' live in Orari rather than in the row.
                    ro.Properties.Caption = MMain.NT.TR("WORKINGHOURS")
                    ro.Height = 25
                    ro.Tag = MMain.NT.TR("IMPOST")
                    Dim rh1 As New RepositoryItemHyperLinkEdit()
                    rh1.Tag = "###statidocumento##"
                    rh1.TextEditStyle = TextEditStyles.DisableTextEditor
                    AddHandler rh1.Click, AddressOf PremutoOrariLavoro
                    VGridControl2.RepositoryItems.Add(rh1)
                    ro.Properties.RowEdit = rh1
                    ro.Properties.Value = MMain.NT.TR("IMPOST")
                    category.ChildRows.Add(ro)
                    ParametriModulo.Add(ro)

                    'Permette di visualizzare la riga per utente
                    ro = New EditorRow
                    ro.Properties.Caption = MMain.NT.TR("VIEWUSERAGENDA")
                    ro.Height = 25
                    ro.Tag = "checkutente"
                    ' The check editor stores 1 when checked and 0 when unchecked, and shows a
                    ' null value as unchecked.
                    Dim riCheckUtente As New RepositoryItemCheckEdit()
                    riCheckUtente.NullStyle = StyleIndeterminate.Unchecked
                    riCheckUtente.ValueChecked = 1
                    riCheckUtente.ValueUnchecked = 0
                    ro.Properties.RowEdit = riCheckUtente
                    ' viewuserapp is passed through NPAR when present. Without the key the row
                    ' defaults to 1, which is checked.
                    If Param.ContainsKey("viewuserapp") Then
                        ro.Properties.Value = MMain.NT.NPAR(Param("viewuserapp"))
                    Else
                        ro.Properties.Value = 1
                    End If
                    category.ChildRows.Add(ro)
                    ParametriModulo.Add(ro)

                End If

                'Gestione opzioni gallery
                If TipoModuloAttuale = CDati.TipoModulo.Galleria Then
                    ' Gallery options: an image field row and a label row under category.
                    Dim ro As EditorRow
                    Dim FS As String

                    FS = ""
                    'GESTIONE CAMPO IMMAGINE
                    ro = New EditorRow
                    ro.Properties.Caption = MMain.NT.TR("FIELDIMAGE")
                    ro.Height = 25
                    ro.Tag = "immagine"
                    Dim rowEdit As New DevExpress.XtraEditors.Repository.RepositoryItemComboBox
                    rowEdit.TextEditStyle = TextEditStyles.DisableTextEditor
                    rowEdit.Tag = "##immagine##"
                    VGridControl2.RepositoryItems.Add(rowEdit)
                    ro.Properties.RowEdit = rowEdit
                    ' The image row lists fields of type 2 and reads CPIM, checked against the
                    ' list.
                    Dim Tabella As DataTable = MMain.NT.Sistema.Tabella("Select fieldname FROM so_fields WHERE fieldtype=2 and tablename='" & NomeTabella & "' ORDER BY ind")
                    rowEdit.Items.Add("")
                    For Each R As DataRow In Tabella.Rows
                        rowEdit.Items.Add(R("fieldname"))
                    Next

                    FS = ""
                    If Param.ContainsKey("CPIM") Then
                        FS = MMain.NT.NPAR(Param("CPIM"))
                        If Not rowEdit.Items.Contains(FS) Then FS = ""
                    End If
                    ro.Properties.Value = FS
                    category.ChildRows.Add(ro)
                    ParametriModulo.Add(ro)

                    'GESTIONE CAMPO ETICHETTA
                    ro = New EditorRow
                    ro.Properties.Caption = MMain.NT.TR("LABEL")
                    ro.Height = 25
                    ro.Tag = "etichettagal"
                    rowEdit = New DevExpress.XtraEditors.Repository.RepositoryItemComboBox
                    rowEdit.TextEditStyle = TextEditStyles.DisableTextEditor
                    rowEdit.Tag = "##elencocampi##"
                    VGridControl2.RepositoryItems.Add(rowEdit)
                    ro.Properties.RowEdit = rowEdit
                    ' The gallery label lists fields of type 1, 0 or 20, like the agenda subject,
                    ' and reads the same DOB key.
                    Tabella = MMain.NT.Sistema.Tabella("Select fieldname FROM so_fields WHERE (fieldtype=1 or fieldtype=0 or fieldtype=20) and tablename='" & NomeTabella & "' ORDER BY ind")
                    rowEdit.Items.Add("")
                    For Each R As DataRow In Tabella.Rows
                        rowEdit.Items.Add(R("fieldname"))
                    Next
                    FS = ""
                    If Param.ContainsKey("DOB") Then
                        FS = MMain.NT.NPAR(Param("DOB"))
                        If Not rowEdit.Items.Contains(FS) Then FS = ""
                    End If
                    ro.Properties.Value = FS
                    category.ChildRows.Add(ro)
                    ParametriModulo.Add(ro)

                End If


                'gestione opzioni mappa
                If TipoModuloAttuale = CDati.TipoModulo.Mappa Then
                    ' Map options: label, position, list, latitude and longitude rows, all under
                    ' category.
                    Dim ro As EditorRow
                    Dim FS As String
                    FS = ""
                    'GESTIONE ETICHETTA
                    ro = New EditorRow
                    ro.Properties.Caption = MMain.NT.TR("FIELD")
                    ro.Height = 25
                    ro.Tag = "etichetta"
                    Dim Tabella As DataTable
                    Dim rowEdit As New DevExpress.XtraEditors.Repository.RepositoryItemComboBox
                    rowEdit.TextEditStyle = TextEditStyles.DisableTextEditor
                    rowEdit.Tag = "##etichetta##"
                    VGridControl2.RepositoryItems.Add(rowEdit)
                    ro.Properties.RowEdit = rowEdit
                    ' The label list comes from ElencoCampiTesto for the raw tablename rather than
                    ' a so_fields query. No leading empty entry is added, so when CPTXT is missing
                    ' or unknown the value "" is not one of the items.
                    Dim LC As List(Of CDati.CCampo) = MMain.NT.Sistema.ElencoCampiTesto(Riga("tablename"))
                    For Each C As CDati.CCampo In LC
                        rowEdit.Items.Add(C.NomeCampo)
                    Next
                    FS = ""
                    If Param.ContainsKey("CPTXT") Then
                        FS = MMain.NT.NPAR(Param("CPTXT"))
                        If Not rowEdit.Items.Contains(FS) Then FS = ""
                    End If
                    ro.Properties.Value = FS
                    category.ChildRows.Add(ro)
                    ParametriModulo.Add(ro)

                    'GESTIONE POSIZIONE GEOGRAFICA
                    ro = New EditorRow
                    ro.Properties.Caption = MMain.NT.TR("")
                    ro.Height = 25
                    ' The position row lists fields of type 24 and reads CPGPS.
                    ro.Tag = "posgeografica"
                    rowEdit = New DevExpress.XtraEditors.Repository.RepositoryItemComboBox
                    rowEdit.TextEditStyle = TextEditStyles.DisableTextEditor
                    rowEdit.Tag = "##posgeografica##"
                    VGridControl2.RepositoryItems.Add(rowEdit)
                    ro.Properties.RowEdit = rowEdit
                    ' Field type 24 is queried only here.
                    Tabella = MMain.NT.Sistema.Tabella("Select fieldname FROM so_fields WHERE fieldtype=24 and tablename='" & NomeTabella & "' ORDER BY ind")
                    rowEdit.Items.Add("")
                    For Each R As DataRow In Tabella.Rows
                        rowEdit.Items.Add(R("fieldname"))
                    Next
                    FS = ""
                    If Param.ContainsKey("CPGPS") Then
                        FS = MMain.NT.NPAR(Param("CPGPS"))
                        If Not rowEdit.Items.Contains(FS) Then FS = ""
                    End If
                    ro.Properties.Value = FS
                    category.ChildRows.Add(ro)
                    ParametriModulo.Add(ro)

                    'ELENCO DATI
                    ro = New EditorRow
                    ' The map's list row keeps the etichette Tag but reads LMAP instead of LDATE.
                    ro.Properties.Caption = MMain.NT.TR("LISTSTATES")
                    ro.Height = 25
                    ro.Tag = "etichette"
                    rowEdit = New DevExpress.XtraEditors.Repository.RepositoryItemComboBox
                    rowEdit.TextEditStyle = TextEditStyles.DisableTextEditor
                    rowEdit.Tag = "##elencocampi##"
                    VGridControl2.RepositoryItems.Add(rowEdit)
                    ro.Properties.RowEdit = rowEdit
                    Tabella = MMain.NT.Sistema.Tabella("Select fieldname FROM so_fields WHERE fieldtype=27 and tablename='" & NomeTabella & "' ORDER BY ind")
                    rowEdit.Items.Add("")
                    For Each R As DataRow In Tabella.Rows
                        rowEdit.Items.Add(R("fieldname"))
                    Next
                    FS = ""
                    If Param.ContainsKey("LMAP") Then
                        FS = MMain.NT.NPAR(Param("LMAP"))
                        If Not rowEdit.Items.Contains(FS) Then FS = ""
                    End If
                    ro.Properties.Value = FS
                    category.ChildRows.Add(ro)
                    ParametriModulo.Add(ro)

                    'GESTIONE LATITUDINE
                    ro = New EditorRow
                    ' Latitude and longitude each list the fields of type 10 in their own
                    ' repository item, read from LAT and LNG. Both rows therefore offer the same
                    ' names.
                    ro.Properties.Caption = MMain.NT.TR("LATITUDE")
                    ro.Height = 25
                    ro.Tag = "latitudine"
                    rowEdit = New DevExpress.XtraEditors.Repository.RepositoryItemComboBox
                    rowEdit.TextEditStyle = TextEditStyles.DisableTextEditor
                    rowEdit.Tag = "##latitudine##"
                    VGridControl2.RepositoryItems.Add(rowEdit)
                    ro.Properties.RowEdit = rowEdit
                    Tabella = MMain.NT.Sistema.Tabella("Select fieldname FROM so_fields WHERE fieldtype=10 and tablename='" & NomeTabella & "' ORDER BY ind")
                    rowEdit.Items.Add("")
                    For Each R As DataRow In Tabella.Rows
                        rowEdit.Items.Add(R("fieldname"))
                    Next
                    FS = ""
                    If Param.ContainsKey("LAT") Then
                        FS = MMain.NT.NPAR(Param("LAT"))
                        If Not rowEdit.Items.Contains(FS) Then FS = ""
                    End If
                    ro.Properties.Value = FS
                    category.ChildRows.Add(ro)
                    ParametriModulo.Add(ro)

                    'GESTIONE LONGITUIDINE
                    ro = New EditorRow
                    ro.Properties.Caption = MMain.NT.TR("LONGITUDE")
                    ro.Height = 25
                    ro.Tag = "longitudine"
                    rowEdit = New DevExpress.XtraEditors.Repository.RepositoryItemComboBox
                    rowEdit.TextEditStyle = TextEditStyles.DisableTextEditor
                    rowEdit.Tag = "##longitudine##"
                    VGridControl2.RepositoryItems.Add(rowEdit)
                    ro.Properties.RowEdit = rowEdit
                    Tabella = MMain.NT.Sistema.Tabella("Select fieldname FROM so_fields WHERE fieldtype=10 and tablename='" & NomeTabella & "' ORDER BY ind")
                    rowEdit.Items.Add("")
                    For Each R As DataRow In Tabella.Rows
                        rowEdit.Items.Add(R("fieldname"))
                    Next
                    FS = ""
                    If Param.ContainsKey("LNG") Then
                        FS = MMain.NT.NPAR(Param("LNG"))
                        If Not rowEdit.Items.Contains(FS) Then FS = ""
                    End If
                    ro.Properties.Value = FS
                    category.ChildRows.Add(ro)
                    ParametriModulo.Add(ro)
                End If


                'Gestione opzioni catalogo
                If TipoModuloAttuale = CDati.TipoModulo.CatalogoPDF Then
                    ' The catalogue search category is added at the top level of VGridControl2,
                    ' not under category. It holds a script row, a button label row and a
                    ' placeholder row.
                    Dim catsearch As New CategoryRow
                    catsearch.Properties.Caption = "Script finestra di ricerca"
                    catsearch.Height = 25
                    VGridControl2.Rows.Add(catsearch)
                    Dim rosearchone As New EditorRow
                    rosearchone = New EditorRow
                    rosearchone.Properties.Caption = MMain.NT.TR("SCRIPT")
                    rosearchone.Height = 25
                    rosearchone.Tag = "search_script"
                    ' The script button raises BottoneRigaScriptCarrello, the same handler used
                    ' later for the cart icon script. The script text is kept as the row value.
                    Dim rhscript As New RepositoryItemButtonEdit
                    rhscript.TextEditStyle = TextEditStyles.DisableTextEditor
                    AddHandler rhscript.ButtonClick, AddressOf BottoneRigaScriptCarrello
                    rosearchone.Properties.RowEdit = rhscript
                    catsearch.ChildRows.Add(rosearchone)
                    ' The row is added to ParametriModulo before its value is set. The list holds
                    ' the row object, so the value set next is what it later carries.
                    ParametriModulo.Add(rosearchone)
                    If Param.ContainsKey("search_script") Then
                        rosearchone.Properties.Value = Param("search_script")
                    Else
                        rosearchone.Properties.Value = ""
                    End If
                    rosearchone = New EditorRow
                    rosearchone.Properties.Caption = MMain.NT.TR("LABELBUTTON")
                    rosearchone.Height = 25
                    rosearchone.Tag = "search_label"
                    If Param.ContainsKey("search_label") Then
                        rosearchone.Properties.Value = Param("search_label")
                    Else
                        rosearchone.Properties.Value = ""
                    End If
                    ParametriModulo.Add(rosearchone)
                    catsearch.ChildRows.Add(rosearchone)


                    rosearchone = New EditorRow
                    rosearchone.Properties.Caption = MMain.NT.TR("PLACEHOLDERSEARCH")
                    rosearchone.Height = 25
                    rosearchone.Tag = "search_placeholder"
                    If Param.ContainsKey("search_placeholder") Then
                        rosearchone.Properties.Value = Param("search_placeholder")
                    Else
                        rosearchone.Properties.Value = ""
                    End If
                    ParametriModulo.Add(rosearchone)
                    catsearch.ChildRows.Add(rosearchone)
                End If

                'selezione immagini
                If TipoModuloAttuale = CDati.TipoModulo.Galleria Or TipoModuloAttuale = CDati.TipoModulo.CatalogoPDF Then
                    ' Galleria and CatalogoPDF share this part: additional images, cart, variant,
                    ' user-based values and the generated document. Each is a separate top-level
                    ' CategoryRow.
                    Dim rogal As New EditorRow
                    Dim catimages As New CategoryRow
                    catimages.Properties.Caption = MMain.NT.TR("ADDICTIONALIMAGE")
                    catimages.Height = 25
                    VGridControl2.Rows.Add(catimages)
                    rogal = New EditorRow
                    rogal.Properties.Caption = MMain.NT.TR("TABLE")
                    rogal.Height = 25
                    rogal.Tag = "oo_tableimages"
                    'crea elenco tabelle
                    Dim dt As Dictionary(Of String, Double) = MMain.NT.Sistema.ElencoTabelle()
                    Dim keys As New List(Of String)(dt.Keys)
                    Dim rowEdit As New RepositoryItemComboBox
                    rowEdit.Tag = "###elencotabelle##"
                    rowEdit.TextEditStyle = TextEditStyles.DisableTextEditor
                    rowEdit.Items.Add("")
                    For Each k As String In keys
                        ' Tables whose first three characters, in any case, are so_ or lo_ are
                        ' left out. SO_FIELDS and lo_x are skipped while articoli is kept, and Mid
                        ' on a shorter name returns the whole name, so a two-letter name is kept.
                        If LCase(Mid(k, 1, 3)) <> "so_" And LCase(Mid(k, 1, 3)) <> "lo_" Then
                            rowEdit.Items.Add(k)
                        End If
                    Next
                    ' This filtered table list is also bound to the oo_sectable, user_valuetable,
                    ' oo_tablename and oo_rowtablename rows. All five pick from it, and none of
                    ' them resets a stored name missing from it.
                    rogal.Properties.RowEdit = rowEdit
                    If Param.ContainsKey("oo_tableimages") Then
                        rogal.Properties.Value = Param("oo_tableimages")
                    Else
                        rogal.Properties.Value = ""
                    End If
                    ParametriModulo.Add(rogal)
                    catimages.ChildRows.Add(rogal)

                    rogal = New EditorRow
                    rogal.Properties.Caption = MMain.NT.TR("FIELDIMAGE")
                    rogal.Height = 25
                    rogal.Tag = "oo_fieldtableimages"
                    rogal.Properties.Value = ""
                    ' The additional image field is picked through a button raising
                    ' BottoneRigaCampoImmaginiAggiuntive. The stored value is shown as it comes
                    ' from NPAR.
                    Dim rogal1 As New RepositoryItemButtonEdit()
                    rogal1.TextEditStyle = TextEditStyles.DisableTextEditor
                    AddHandler rogal1.ButtonClick, AddressOf BottoneRigaCampoImmaginiAggiuntive
                    rogal.Properties.RowEdit = rogal1
                    If Param.ContainsKey("oo_fieldtableimages") Then
                        rogal.Properties.Value = MMain.NT.NPAR(Param("oo_fieldtableimages"))
                    Else
                        rogal.Properties.Value = ""
                    End If
                    catimages.ChildRows.Add(rogal)
                    ParametriModulo.Add(rogal)

                    'secione carrello
                    Dim cat As New CategoryRow
                    cat.Properties.Caption = MMain.NT.TR("CART")
                    cat.Height = 25
                    VGridControl2.Rows.Add(cat)
                    rogal = New EditorRow
                    rogal.Properties.Caption = MMain.NT.TR("STEPQTA")
                    rogal.Height = 25
                    rogal.Tag = "oo_stepqta"
                    ' The quantity step accepts decimals and defaults to 1.
                    Dim rowEditstep As New RepositoryItemSpinEdit
                    rowEditstep.IsFloatValue = True
                    rogal.Properties.RowEdit = rowEditstep
                    If Param.ContainsKey("oo_stepqta") Then
                        rogal.Properties.Value = MMain.NT.NPAR(Param("oo_stepqta"))
                    Else
                        rogal.Properties.Value = 1
                    End If
                    ParametriModulo.Add(rogal)
                    cat.ChildRows.Add(rogal)

                    'permetti modifiche qta
                    rogal = New EditorRow
                    rogal.Properties.Caption = MMain.NT.TR("FREEQTA")
                    rogal.Height = 25
                    rogal.Tag = "oo_freeqta"
                    ' Free quantity is a 1/0 check that defaults to 1 when oo_freeqta is absent.
                    Dim rowEditcheck As New RepositoryItemCheckEdit
                    rowEditcheck.NullStyle = StyleIndeterminate.Unchecked
                    rowEditcheck.ValueChecked = 1
                    rowEditcheck.ValueUnchecked = 0
                    rogal.Properties.RowEdit = rowEditcheck
                    If Param.ContainsKey("oo_freeqta") Then
                        rogal.Properties.Value = MMain.NT.NPAR(Param("oo_freeqta"))
                    Else
                        rogal.Properties.Value = 1
                    End If
                    ParametriModulo.Add(rogal)
                    cat.ChildRows.Add(rogal)

                    'script seleziona qta
                    rogal = New EditorRow
                    rogal.Properties.Caption = MMain.NT.TR("SCRIPTSELQTA")
                    rogal.Height = 25
                    rogal.Tag = "oo_scriptqta"
                    ' Quantity script row: a link showing IMPOST that raises PremutoScriptQta. The
                    ' script itself is held in ScriptQta, not in the row.
                    Dim rhscriptqta As New RepositoryItemHyperLinkEdit()
                    rhscriptqta.Tag = "###scriptoneorder##"
                    rhscriptqta.TextEditStyle = TextEditStyles.DisableTextEditor
                    AddHandler rhscriptqta.Click, AddressOf PremutoScriptQta
                    VGridControl2.RepositoryItems.Add(rhscriptqta)
                    rogal.Properties.RowEdit = rhscriptqta
                    rogal.Properties.Value = MMain.NT.TR("IMPOST")
                    cat.ChildRows.Add(rogal)
                    ParametriModulo.Add(rogal)
                    ' ScriptQta is set for every gallery or catalogue load, to "" when the key is
                    ' missing, so a previous record's script is not kept.
                    If Param.ContainsKey("oo_scriptqta") Then
                        ScriptQta = Param("oo_scriptqta")
                    Else
                        ScriptQta = ""
                    End If

                    'script da eseguire quando premo sul tasto carrello
                    rogal = New EditorRow
                    rogal.Properties.Caption = MMain.NT.TR("CARTICONSCRIPT")
                    rogal.Height = 25
                    rogal.Tag = "oo_scriptcarticon"
                    ' The cart icon script is stored directly as the row value and edited through
                    ' a button raising BottoneRigaScriptCarrello.
                    Dim rhscriptcarticon As New RepositoryItemButtonEdit()
                    rhscriptcarticon.TextEditStyle = TextEditStyles.DisableTextEditor
                    AddHandler rhscriptcarticon.ButtonClick, AddressOf BottoneRigaScriptCarrello
                    rogal.Properties.RowEdit = rhscriptcarticon
                    VGridControl2.RepositoryItems.Add(rhscriptqta)
                    cat.ChildRows.Add(rogal)
                    ParametriModulo.Add(rogal)
                    If Param.ContainsKey("oo_scriptcarticon") Then
                        rogal.Properties.Value = Param("oo_scriptcarticon")
                    Else
                        rogal.Properties.Value = ""
                    End If


                    'variante------------------------------------------------------------------------------------------------------------------------
                    Dim catvar As New CategoryRow
                    catvar.Properties.Caption = MMain.NT.TR("VARIANT")
                    catvar.Height = 25
                    VGridControl2.Rows.Add(catvar)

                    ' Variant section: source table (the shared table list), filter field,
                    ' condition, subtitle and value.
                    rogal = New EditorRow
                    rogal.Properties.Caption = MMain.NT.TR("TABLE")
                    rogal.Height = 25
                    rogal.Tag = "oo_sectable"
                    rogal.Properties.RowEdit = rowEdit
                    If Param.ContainsKey("oo_sectable") Then
                        rogal.Properties.Value = Param("oo_sectable")
                    Else
                        rogal.Properties.Value = ""
                    End If
                    ParametriModulo.Add(rogal)
                    catvar.ChildRows.Add(rogal)

                    rogal = New EditorRow
                    rogal.Properties.Caption = MMain.NT.TR("FIELDFILTER")
                    rogal.Height = 25
                    rogal.Tag = "oo_fieldfilter"
                    rogal.Properties.Value = ""
                    ' The filter field is chosen through BottoneRigaFiltro. The value comes from
                    ' oo_fieldfilter as stored.
                    Dim rogal5 As New RepositoryItemButtonEdit()
                    rogal5.TextEditStyle = TextEditStyles.DisableTextEditor
                    AddHandler rogal5.ButtonClick, AddressOf BottoneRigaFiltro
                    rogal.Properties.RowEdit = rogal5
                    If Param.ContainsKey("oo_fieldfilter") Then
                        rogal.Properties.Value = Param("oo_fieldfilter")
                    Else
                        rogal.Properties.Value = ""
                    End If
                    catvar.ChildRows.Add(rogal)
                    ParametriModulo.Add(rogal)

                    ' Condition is free text from oo_seccond, with "" when absent.
                    rogal = New EditorRow
                    rogal.Properties.Caption = MMain.NT.TR("CONDITION")
                    rogal.Height = 25
                    rogal.Tag = "oo_seccond"
                    rogal.Properties.Value = ""
                    catvar.ChildRows.Add(rogal)
                    ParametriModulo.Add(rogal)
                    If Param.ContainsKey("oo_seccond") Then
                        rogal.Properties.Value = Param("oo_seccond")
                    Else
                        rogal.Properties.Value = ""
                    End If

                    ' Variant subtitle and value read oo_subtitle and oo_value, while their Tags
                    ' are oo_campisottotitolo and oo_campivalore.
                    rogal = New EditorRow
                    rogal.Properties.Caption = MMain.NT.TR("FIELDSUBTITLE")
                    rogal.Height = 25
                    rogal.Tag = "oo_campisottotitolo"
                    If Param.ContainsKey("oo_subtitle") Then
                        rogal.Properties.Value = Param("oo_subtitle")
                    Else
                        rogal.Properties.Value = ""
                    End If
                    catvar.ChildRows.Add(rogal)
                    ParametriModulo.Add(rogal)

                    rogal = New EditorRow
                    rogal.Properties.Caption = MMain.NT.TR("FIELDSVALUE")
                    rogal.Height = 25
                    rogal.Tag = "oo_campivalore"
                    If Param.ContainsKey("oo_value") Then
                        rogal.Properties.Value = Param("oo_value")
                    Else
                        rogal.Properties.Value = ""
                    End If
                    catvar.ChildRows.Add(rogal)
                    ParametriModulo.Add(rogal)


                    'valori in base all'utente
                    Dim catvaruser As New CategoryRow
                    catvaruser.Properties.Caption = MMain.NT.TR("VALUESBASEDONUSER")
                    catvaruser.Height = 25
                    VGridControl2.Rows.Add(catvaruser)

                    'tabella valori
                    rogal = New EditorRow
                    rogal.Properties.Caption = MMain.NT.TR("TABLEVALUES")
                    rogal.Height = 25
                    rogal.Tag = "user_valuetable"
                    rogal.Properties.RowEdit = rowEdit
                    If Param.ContainsKey("user_valuetable") Then
                        rogal.Properties.Value = Param("user_valuetable")
                    Else
                        rogal.Properties.Value = ""
                    End If
                    ParametriModulo.Add(rogal)
                    catvaruser.ChildRows.Add(rogal)

                    'campo gguid utente
                    rogal = New EditorRow
                    rogal.Properties.Caption = MMain.NT.TR("FIELDGGUID")
                    rogal.Height = 25
                    rogal.Tag = "user_fieldgguid"
                    ' Only the gguid row passes its stored value through NPAR. The two value rows
                    ' show their keys as stored.
                    Dim rogal2 As New RepositoryItemButtonEdit()
                    rogal2.TextEditStyle = TextEditStyles.DisableTextEditor
                    AddHandler rogal2.ButtonClick, AddressOf BottoneCampoGGUIDValoriUtente
                    rogal.Properties.RowEdit = rogal2
                    If Param.ContainsKey("user_fieldgguid") Then
                        rogal.Properties.Value = MMain.NT.NPAR(Param("user_fieldgguid"))
                    Else
                        rogal.Properties.Value = ""
                    End If
                    ParametriModulo.Add(rogal)
                    catvaruser.ChildRows.Add(rogal)

                    rogal = New EditorRow
                    rogal.Properties.Caption = MMain.NT.TR("FIELDSVALUE")
                    rogal.Height = 25
                    rogal.Tag = "user_fieldvalue"
                    If Param.ContainsKey("user_fieldvalue") Then
                        rogal.Properties.Value = Param("user_fieldvalue")
                    Else
                        rogal.Properties.Value = ""
                    End If
                    catvaruser.ChildRows.Add(rogal)
                    ParametriModulo.Add(rogal)

                    rogal = New EditorRow
                    rogal.Properties.Caption = MMain.NT.TR("FIELDSVALUEVAR")
                    rogal.Height = 25
                    rogal.Tag = "user_fieldvaluevar"
                    If Param.ContainsKey("user_fieldvaluevar") Then
                        rogal.Properties.Value = Param("user_fieldvaluevar")
                    Else
                        rogal.Properties.Value = ""
                    End If
                    catvaruser.ChildRows.Add(rogal)
                    ParametriModulo.Add(rogal)

                    'documento da generare
                    Dim catdoc As New CategoryRow
                    catdoc.Properties.Caption = MMain.NT.TR("DOCDEFAULT")
                    catdoc.Height = 25
                    VGridControl2.Rows.Add(catdoc)

                    'tabella da cui prende i dati()
                    rogal = New EditorRow
                    rogal.Properties.Caption = MMain.NT.TR("TABLEPRINC")
                    rogal.Height = 25
                    rogal.Tag = "oo_tablename"
                    rogal.Properties.RowEdit = rowEdit
                    If Param.ContainsKey("oo_tablename") Then
                        rogal.Properties.Value = Param("oo_tablename")
                    Else
                        rogal.Properties.Value = ""
                    End If
                    ParametriModulo.Add(rogal)
                    catdoc.ChildRows.Add(rogal)

                    'tabella riga
                    rogal = New EditorRow
                    rogal.Properties.Caption = MMain.NT.TR("ADDITIONALTABLE")
                    rogal.Height = 25
                    rogal.Tag = "oo_rowtablename"
                    rogal.Properties.RowEdit = rowEdit
                    If Param.ContainsKey("oo_rowtablename") Then
                        rogal.Properties.Value = Param("oo_rowtablename")
                    Else
                        rogal.Properties.Value = ""
                    End If
                    ParametriModulo.Add(rogal)
                    catdoc.ChildRows.Add(rogal)


                    'campo gguid riga
                    rogal = New EditorRow
                    rogal.Properties.Caption = MMain.NT.TR("FIELDGGUID")
                    rogal.Height = 25
                    rogal.Tag = "oo_fieldgguid"
                    rogal2 = New RepositoryItemButtonEdit()
                    rogal2.TextEditStyle = TextEditStyles.DisableTextEditor
                    AddHandler rogal2.ButtonClick, AddressOf BottoneRigaCampi
                    rogal.Properties.RowEdit = rogal2

                    If Param.ContainsKey("oo_fieldgguid") Then
                        rogal.Properties.Value = MMain.NT.NPAR(Param("oo_fieldgguid"))
                    Else
                        rogal.Properties.Value = ""
                    End If
                    ParametriModulo.Add(rogal)
                    catdoc.ChildRows.Add(rogal)

                    'campo qta riga
                    rogal = New EditorRow
                    rogal.Properties.Caption = MMain.NT.TR("FIELDQTA")
                    rogal.Height = 25
                    rogal.Tag = "oo_fieldqta"
                    rogal2 = New RepositoryItemButtonEdit()
                    rogal2.TextEditStyle = TextEditStyles.DisableTextEditor
                    AddHandler rogal2.ButtonClick, AddressOf BottoneRigaCampi
                    rogal.Properties.RowEdit = rogal2
                    If Param.ContainsKey("oo_fieldqta") Then
                        rogal.Properties.Value = MMain.NT.NPAR(Param("oo_fieldqta"))
                    Else
                        rogal.Properties.Value = ""
                    End If
                    ParametriModulo.Add(rogal)
                    catdoc.ChildRows.Add(rogal)

                    'abbinamento
                    rogal = New EditorRow
                    rogal.Properties.Caption = MMain.NT.TR("")
                    rogal.Height = 25
                    rogal.Tag = "oo_match"
                    Dim rogalm As New RepositoryItemHyperLinkEdit()
                    rogalm.Tag = "###abbinamentisottotabella##"
                    rogalm.TextEditStyle = TextEditStyles.DisableTextEditor

                    AddHandler rogalm.Click, AddressOf PremutoAbbinamentiSottoTabelle
                    rogal.Properties.RowEdit = rogalm
                    rogal.Properties.Value = MMain.NT.TR("IMPOST")
                    ParametriModulo.Add(rogal)
                    catdoc.ChildRows.Add(rogal)

                    ' Abbinamenti is rebuilt from oo_match on each load. Example:
                    ' [{"TO":"a","FROM":"b"}] gives one dictionary with TO=a and FROM=b. An item
                    ' lacking TO or FROM throws in ToString and ends the setter in the Catch.
                    Abbinamenti = New List(Of Object)
                    If Param.ContainsKey("oo_match") Then
                        Dim aa As JArray = Param("oo_match")
                        For Each item As JObject In aa
                            Dim r As New Dictionary(Of String, String)
                            r.Add("TO", item("TO").ToString)
                            r.Add("FROM", item("FROM").ToString)
                            Abbinamenti.Add(r)
                        Next
                    End If

                    'abbinamento sotto
                    rogal = New EditorRow
                    rogal.Properties.Caption = MMain.NT.TR("MATCHVAR")
                    rogal.Height = 25
                    rogal.Tag = "oo_secmatch"
                    ' This row reuses rogalm, so clicking either matching row raises the same
                    ' PremutoAbbinamentiSottoTabelle handler. SottoAbbinamenti is rebuilt from
                    ' oo_secmatch the same way.
                    rogal.Properties.RowEdit = rogalm
                    rogal.Properties.Value = MMain.NT.TR("IMPOST")
                    ParametriModulo.Add(rogal)
                    catdoc.ChildRows.Add(rogal)
                    SottoAbbinamenti = New List(Of Object)
                    If Param.ContainsKey("oo_secmatch") Then
                        Dim aa As JArray = Param("oo_secmatch")
                        For Each item As JObject In aa
                            Dim r As New Dictionary(Of String, String)
                            r.Add("TO", item("TO").ToString)
                            r.Add("FROM", item("FROM").ToString)
                            SottoAbbinamenti.Add(r)
                        Next
                    End If


                    'script da eseguire
                    rogal = New EditorRow
                    ' Cart script row: a link raising PremutoScriptCarrello. Its text is held in
                    ' ScriptCarrello, filled from the oo_scriptcart key and reset to "" when
                    ' absent.
                    rogal.Properties.Caption = MMain.NT.TR("SCRIPTCART")
                    rogal.Height = 25
                    rogal.Tag = "oo_scriptcarrello"
                    Dim rbt As New RepositoryItemHyperLinkEdit()
                    rbt.Tag = "###scriptoneorder##"
                    rbt.TextEditStyle = TextEditStyles.DisableTextEditor
                    AddHandler rbt.Click, AddressOf PremutoScriptCarrello
                    VGridControl2.RepositoryItems.Add(rbt)
                    rogal.Properties.RowEdit = rbt
                    rogal.Properties.Value = MMain.NT.TR("IMPOST")
                    catdoc.ChildRows.Add(rogal)
                    ParametriModulo.Add(rogal)
                    If Param.ContainsKey("oo_scriptcart") Then
                        ScriptCarrello = Param("oo_scriptcart")
                    Else
                        ScriptCarrello = ""
                    End If

                    'parametri documento
                    Dim catdocf As New CategoryRow
                    catdocf.Properties.Caption = MMain.NT.TR("DOCUMENTCART")
                    catdocf.Height = 25
                    VGridControl2.Rows.Add(catdocf)

                    ' The documents row has an empty Tag and a link raising
                    ' PremutoDocumentiGalleria. The documents themselves are held in
                    ' DocumentiGalleria.
                    rogal = New EditorRow
                    rogal.Properties.Caption = MMain.NT.TR("DOCUMENTS")
                    rogal.Height = 25
                    rogal.Tag = ""
                    Dim rogaliob As New RepositoryItemHyperLinkEdit()
                    rogaliob.Tag = "###documentiaggiuntivi##"
                    rogaliob.TextEditStyle = TextEditStyles.DisableTextEditor
                    AddHandler rogaliob.Click, AddressOf PremutoDocumentiGalleria
                    rogal.Properties.RowEdit = rogaliob
                    rogal.Properties.Value = MMain.NT.TR("IMPOST")
                    ParametriModulo.Add(rogal)
                    catdocf.ChildRows.Add(rogal)
                    ' Each entry of oo_documents becomes a dictionary with five strings plus two
                    ' lists of {TO, FROM} pairs. Every entry must carry all seven keys, since a
                    ' missing one fails in ToString or in the loop and ends in the Catch.
                    DocumentiGalleria = New List(Of Object)
                    If Param.ContainsKey("oo_documents") Then
                        Dim docs As JArray = Param("oo_documents")
                        For Each D As JObject In docs
                            Dim newdoc As New Dictionary(Of String, Object)
                            newdoc.Add("oo_tablename", D("oo_tablename").ToString)
                            newdoc.Add("oo_rowtablename", D("oo_rowtablename").ToString)
                            newdoc.Add("oo_fieldgguid", D("oo_fieldgguid").ToString)
                            newdoc.Add("oo_fieldqta", D("oo_fieldqta").ToString)
                            newdoc.Add("oo_scriptcart", D("oo_scriptcart").ToString)
                            Dim ListDiabbinamenti As New List(Of Object)
                            ' The oo_match and oo_secmatch arrays of a document are parsed exactly
                            ' like the top-level matching lists, but stored inside that document's
                            ' dictionary.
                            Dim Vabb As JArray = D("oo_match")
                            For Each V As JObject In Vabb
                                Dim r As New Dictionary(Of String, String)
                                r.Add("TO", V("TO").ToString)
                                r.Add("FROM", V("FROM").ToString)
                                ListDiabbinamenti.Add(r)
                            Next
                            newdoc.Add("oo_match", ListDiabbinamenti)
                            Dim ListDiabbinamentiSec As New List(Of Object)
                            Vabb = D("oo_secmatch")
                            For Each V As JObject In Vabb
                                Dim r As New Dictionary(Of String, String)
                                r.Add("TO", V("TO").ToString)
                                r.Add("FROM", V("FROM").ToString)
                                ListDiabbinamentiSec.Add(r)
                            Next
                            newdoc.Add("oo_secmatch", ListDiabbinamentiSec)
                            DocumentiGalleria.Add(newdoc)

                        Next
                    End If
                End If

                ' WebView is not Dashboard or Vista, so the general branch has already built the
                ' totals rows in category2. Hiding category2 keeps them out of sight while they
                ' remain in ParametriModulo.
                If TipoModuloAttuale = CDati.TipoModulo.WebView Then
                    'nasconde
                    category2.Visible = False
                    Dim rot As New EditorRow
                    rot = New EditorRow
                    rot.Properties.Caption = "Link web"
                    rot.Height = 25
                    rot.Tag = "webview_link"
                    If Param.ContainsKey("webview_link") Then
                        rot.Properties.Value = Param("webview_link")
                    Else
                        rot.Properties.Value = ""
                    End If
                    category.ChildRows.Add(rot)
                    ParametriModulo.Add(rot)

                    ' The HTML row uses a memo editor and a 100-pixel height for multi-line text.
                    ' The link row above is a plain text row.
                    Dim rowhtml As New RepositoryItemMemoEdit
                    rot = New EditorRow
                    rot.Properties.Caption = "Html"
                    rot.Height = 100
                    rot.Tag = "webview_html"
                    rot.Properties.RowEdit = rowhtml
                    If Param.ContainsKey("webview_html") Then
                        rot.Properties.Value = Param("webview_html")
                    Else
                        rot.Properties.Value = ""
                    End If
                    category.ChildRows.Add(rot)
                    ParametriModulo.Add(rot)

                    rot = New EditorRow
                    rot.Properties.Caption = "Campo html"
                    rot.Height = 25
                    rot.Tag = "webview_htmlfield"
                    rot.Properties.Value = ""
                    ' The HTML field is chosen through a button raising BottoneRigaCampoHtml. The
                    ' stored value is shown as it comes from NPAR.
                    Dim rowdocnodeedit As New RepositoryItemButtonEdit()
                    rowdocnodeedit.TextEditStyle = TextEditStyles.DisableTextEditor
                    AddHandler rowdocnodeedit.ButtonClick, AddressOf BottoneRigaCampoHtml
                    rot.Properties.RowEdit = rowdocnodeedit
                    If Param.ContainsKey("webview_htmlfield") Then
                        rot.Properties.Value = MMain.NT.NPAR(Param("webview_htmlfield"))
                    Else
                        rot.Properties.Value = ""
                    End If
                    category.ChildRows.Add(rot)
                    ParametriModulo.Add(rot)

                    rot = New EditorRow
                    rot.Properties.Caption = "GGUID record"
                    rot.Height = 25
                    rot.Tag = "webview_recordgguid"
                    If Param.ContainsKey("webview_recordgguid") Then
                        rot.Properties.Value = Param("webview_recordgguid")
                    Else
                        rot.Properties.Value = ""
                    End If
                    category.ChildRows.Add(rot)
                    ParametriModulo.Add(rot)


                    ' Web script row: a link raising PremutoScriptWeb. The script is kept in
                    ' ScriptWeb, reset to "" when webview_script is absent.
                    rot = New EditorRow
                    rot.Properties.Caption = MMain.NT.TR("SCRIPT")
                    rot.Height = 25
                    rot.Tag = "webview_script"
                    Dim rbt As New RepositoryItemHyperLinkEdit()
                    rbt.Tag = "###webview_script##"
                    rbt.TextEditStyle = TextEditStyles.DisableTextEditor
                    AddHandler rbt.Click, AddressOf PremutoScriptWeb
                    VGridControl2.RepositoryItems.Add(rbt)
                    rot.Properties.RowEdit = rbt
                    rot.Properties.Value = MMain.NT.TR("IMPOST")
                    category.ChildRows.Add(rot)
                    ParametriModulo.Add(rot)
                    If Param.ContainsKey("webview_script") Then
                        ScriptWeb = Param("webview_script")
                    Else
                        ScriptWeb = ""
                    End If
                End If

            Catch ex As Exception
                ' The error is shown, not rethrown. The caller sees the assignment succeed, with
                ' the grid holding only the rows built before the failure.
                MMain.FM.VisualizzaErrore(ex.Message)
            End Try
        End Set
    End Property
#End Region

End Class
