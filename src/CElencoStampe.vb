' Runs the tabbed designer for prints and labels: each tab holds one IEditorStampa, either a
' CEditorStampa report made of typed blocks or a CEditorEtichetta label with a single text,
' created by AggiungiStampa, copied by DuplicaStampa or loaded from so_prints by ApriStampa. Every
' editor carries StringheSQL, a list of query dictionaries with id, tablename, copy and
' stringasql; CaricaCampi turns that list into the field selector, and InserisciCampo tags each
' inserted field or image with a JSON name holding the query id and table. GeneraFileStampa
' serializes an editor twice, into a WINDOWS dictionary with base64 TX Text Control blocks and a
' MOBILE dictionary with HTML made by PreparaBloccoHTML; SalvaStampa writes both to so_prints.
' ApriStampa reads the WINDOWS form when present and otherwise rebuilds the editor from the MOBILE
' HTML through ConvertiHtmlInTesto, while ImpostaMenuPOP builds context menus whose item tags
' PremoBottonePOP dispatches.
Imports Zenrerex.CPocketSell
Imports DevExpress.XtraReports
Imports DevExpress.XtraPrinting
Imports System.IO
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports DevExpress.Spreadsheet
Imports Ionic.Zip
Imports TXTextControl
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraVerticalGrid
Imports DevExpress.XtraBars
Imports System.Text.RegularExpressions
Friend Class CElencoStampe
    ''' <summary>
    ''' Sets the caption of each bar item from NT.TR with a fixed key, then hides two items by
    ''' condition; every other item keeps the visibility set in the designer until
    ''' VisualizzaMenuStampa changes it.
    ''' </summary>
    Public Sub New()

        InitializeComponent()

        BarSubItem1.Caption = NT.TR("FILE")
        BarButtonItem1.Caption = NT.TR("NEWPRINT")
        BarButtonItem13.Caption = NT.TR("NEWLABEL")
        BarButtonItem2.Caption = NT.TR("OPENPRINT")
        BarButtonItem3.Caption = NT.TR("SAVE")
        BarButtonItem4.Caption = NT.TR("SAVEWITHNAME")
        BarButtonItem7.Caption = NT.TR("RENAME")
        BarButtonItem5.Caption = NT.TR("CLOSE")
        BarButtonItem6.Caption = NT.TR("DELETE")
        BarButtonItem8.Caption = NT.TR("")
        BarButtonItem9.Caption = NT.TR("")
        BarButtonItem11.Caption = NT.TR("EXPORTPRINT")
        BarButtonItem12.Caption = NT.TR("DUPLICATE")
        BarButtonItem10.Caption = NT.TR("PRINTPREVIEW")
        BarButtonItem14.Caption = NT.TR("GUIDE")

        ' The guide item (BarButtonItem14, which opens NT.LinkRedirect("print")) only stays
        ' visible when DistributoreLanveBex is True.
        If DistributoreLanveBex = False Then
            BarButtonItem14.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
        End If

        ' BarButtonItem9 opens the DevExpress report designer in its click handler; it stays
        ' hidden unless NT.SuperU is True, and VisualizzaMenuStampa never touches it, so this
        ' choice holds for the life of the control.
        If NT.SuperU = False Then
            BarButtonItem9.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
        End If

    End Sub

    ''' <summary>
    ''' Copies an open editor onto a parent table the user picks: a new editor of the same class
    ''' gets the page settings, colors, block contents and queries of the original, with every
    ''' reference to the old parent table and its rows table (parent name plus NT.SuffissoRighe)
    ''' retargeted to the new one. Returns Nothing, opening no tab, when the grid column can't be
    ''' added or the picker is closed with X.
    ''' </summary>
    Public Function DuplicaStampa(ByVal StampaIniziale As IEditorStampa) As IEditorStampa

        Dim f1 As New FSceltaSuTabella
        f1.Text = NT.TR("SELECTTABLETOPRINT")
        Dim TD As New DataTable
        Dim CL As New DataColumn
        CL.ColumnName = "tablename"
        CL.DataType = Type.GetType("System.String")
        TD.Columns.Add(CL)
        ' The picker grid needs its tablename column before data is bound; if
        ' DB.AggiungiColonnaGriglia returns Nothing the error in Errore is passed to
        ' FM.VisualizzaErrore and the method stops before showing any dialog.
        If IsNothing(DB.AggiungiColonnaGriglia(NT.Sistema, f1.CTabella1.VistaGriglia, f1.CTabella1, New CDati.CCampo("tablename", NT.TR("TABLENAME"), CDati.TipoCampo.Testo), False, Errore)) Then
            FM.VisualizzaErrore(Errore.MessaggioErrore)
            Return Nothing
        End If

        ' Lists every key of NT.Sistema.ElencoTabelle except those whose first three characters,
        ' lowercased, are "so_" or "lo_"; for example "SO_prints" and "lo_x" are left out while
        ' "orders" is offered. Names shorter than three characters are compared whole and are
        ' kept.
        Dim T = NT.Sistema.ElencoTabelle
        ' Iterates over a List copy of the keys rather than the key collection itself.
        For Each NT1 As String In New List(Of String)(T.Keys)
            If LCase(Mid(NT1, 1, 3)) <> "so_" And LCase(Mid(NT1, 1, 3)) <> "lo_" Then
                Dim RW = TD.NewRow
                RW.Item("tablename") = NT1
                TD.Rows.Add(RW)
            End If
        Next
        ' Single selection means RigaSelezionata is the one chosen row, read below for the new
        ' parent table name.
        f1.SelezioneSingola = True
        f1.CTabella1.TabellaDati = TD
        f1.ShowDialog()

        If f1.ChiusoConX = True Then
            Return Nothing
        End If

        Dim Stampa As IEditorStampa = Nothing

        ' The new editor mirrors the class of the source; only these two classes are handled, so
        ' Stampa stays Nothing for any other implementation of IEditorStampa.
        If TypeOf StampaIniziale Is CEditorStampa Then
            Stampa = New CEditorStampa
        End If

        If TypeOf StampaIniziale Is CEditorEtichetta Then
            Stampa = New CEditorEtichetta
        End If

        ' An empty GGUID makes the first SalvaStampa insert a fresh so_prints row instead of
        ' overwriting the source print.
        Stampa.GGUID = ""
        Stampa.ElencoStampe = Me
        Stampa.NomeTabellaPadre = f1.RigaSelezionata.Item("tablename")
        Stampa.StringheSQL = New List(Of Dictionary(Of String, Object))

        Dim Primo As Boolean = True

        ' The first query is taken as the parent query and is rebuilt from scratch with id 1, copy
        ' 1 and a SELECT filtered on gguid='[gguid]' for the new table; every later query keeps
        ' its id and copy so field tags that point at those ids stay valid.
        For Each Sql As Dictionary(Of String, Object) In StampaIniziale.StringheSQL
            If Primo = True Then
                Dim RS As New Dictionary(Of String, Object)
                RS.Add("id", 1)
                RS.Add("tablename", Stampa.NomeTabellaPadre)
                RS.Add("copy", 1)
                RS.Add("stringasql", "SELECT * FROM " & Stampa.NomeTabellaPadre & " WHERE gguid='[gguid]'")
                Stampa.StringheSQL.Add(RS)
                Primo = False
            Else
                Dim RS As New Dictionary(Of String, Object)
                RS.Add("id", Sql.Item("id"))

                ' Only a query on the old rows table is retargeted. Example: duplicating from
                ' "orders" to "invoices" with suffix "_r", an entry with tablename "orders_r"
                ' becomes "invoices_r" and every "orders_r" inside its SQL text is replaced by
                ' "invoices_r"; entries on any other table are copied unchanged.
                If Sql.Item("tablename") = StampaIniziale.NomeTabellaPadre & NT.SuffissoRighe Then
                    RS.Add("tablename", Stampa.NomeTabellaPadre & NT.SuffissoRighe)
                    RS.Add("stringasql", Replace(Sql.Item("stringasql"), StampaIniziale.NomeTabellaPadre & NT.SuffissoRighe, Stampa.NomeTabellaPadre & NT.SuffissoRighe))
                Else
                    RS.Add("tablename", Sql.Item("tablename"))
                    RS.Add("stringasql", Sql.Item("stringasql"))
                End If


                RS.Add("copy", Sql.Item("copy"))
                Stampa.StringheSQL.Add(RS)
            End If
        Next

        ' Page format, size, orientation, margins, name and Visualizzabile are copied as they are;
        ' the tab caption shows the copied name followed by the new parent table in parentheses.
        Stampa.NomeFormatoPagina = StampaIniziale.NomeFormatoPagina
        Stampa.LarghezzaPagina = StampaIniziale.LarghezzaPagina
        Stampa.AltezzaPagina = StampaIniziale.AltezzaPagina
        Stampa.InOrizzontale = StampaIniziale.InOrizzontale
        Stampa.MargineSuperiore = StampaIniziale.MargineSuperiore
        Stampa.MargineInferiore = StampaIniziale.MargineInferiore
        Stampa.MargineDestro = StampaIniziale.MargineDestro
        Stampa.MargineSinistro = StampaIniziale.MargineSinistro
        Stampa.NomeStampa = StampaIniziale.NomeStampa
        Stampa.Visualizzabile = StampaIniziale.Visualizzabile
        ' The editor is docked to fill a new tab page and that page is selected, so the tab
        ' lookups through SelectedTabPage.Controls(0) in the menu handlers find this editor.
        Stampa.PaginaTAB = ContenitoreTAB.TabPages.Add
        Stampa.PaginaTAB.Text = Stampa.NomeStampa & " (" & Stampa.NomeTabellaPadre & ")"
        Stampa.DockC = DockStyle.Fill
        Stampa.PaginaTAB.Controls.Add(Stampa)
        ContenitoreTAB.SelectedTabPage = Stampa.PaginaTAB

        If TypeOf StampaIniziale Is CEditorStampa Then
            If TypeOf Stampa Is CEditorStampa Then

                ' CloseEditor and PostEditor push any value still being typed in the source
                ' property grid into its rows, so the colors read next include the pending edit.
                DirectCast(StampaIniziale, CEditorStampa).VGridControl2.CloseEditor()
                DirectCast(StampaIniziale, CEditorStampa).VGridControl2.PostEditor()

                ' The three color rows (row10, row11, row12) are copied inside
                ' BeginDataUpdate/EndDataUpdate, grouping the changes into one grid update.
                DirectCast(Stampa, CEditorStampa).VGridControl2.BeginDataUpdate()

                DirectCast(Stampa, CEditorStampa).row10.Properties.Value = DirectCast(StampaIniziale, CEditorStampa).row10.Properties.Value
                DirectCast(Stampa, CEditorStampa).row11.Properties.Value = DirectCast(StampaIniziale, CEditorStampa).row11.Properties.Value
                DirectCast(Stampa, CEditorStampa).row12.Properties.Value = DirectCast(StampaIniziale, CEditorStampa).row12.Properties.Value

                DirectCast(Stampa, CEditorStampa).VGridControl2.EndDataUpdate()

            End If

            ' Each source block is saved to a byte array in TX Text Control internal format and
            ' loaded into every target block of the same TipoBlocco; CorpoStampa is declared with
            ' one element and handed to Save, which fills it before Load reads it.
            For Each BlocSta In DirectCast(StampaIniziale, CEditorStampa).Blocchi
                Dim CorpoStampa(0) As Byte
                BlocSta.Testo.Save(CorpoStampa, TXTextControl.BinaryStreamType.InternalFormat)

                ' Matching is by block type, not by position, so a source block type missing from
                ' the new editor is simply not copied.
                For Each BlocSta1 In DirectCast(Stampa, CEditorStampa).Blocchi
                    If BlocSta.TipoBlocco = BlocSta1.TipoBlocco Then
                        BlocSta1.Testo.Load(CorpoStampa, TXTextControl.BinaryStreamType.InternalFormat)
                    End If
                Next
            Next

            Dim mccr As Boolean = False

            ' After the copy, each text field and image still carries JSON whose "NT" key names
            ' the old tables; this pass rewrites those keys so field lookups resolve against the
            ' new parent table and its rows table.
            For Each BlocEdi As CBloccoEditor In DirectCast(Stampa, CEditorStampa).Blocchi

                ' Removing a field shifts the indexes of TextFields, so after a removal the For
                ' loop exits and the Do loop restarts the scan from index 0; the scan ends only
                ' after one full pass with no removal.
                Dim GO_RICARICA_TESTFIELD As Boolean = True
                Do While GO_RICARICA_TESTFIELD = True
                    GO_RICARICA_TESTFIELD = False
                    For i As Integer = 0 To CInt(BlocEdi.Testo.TextFields.Count - 1)
                        ' mccr is reset for each field so a field is re-serialized only when one
                        ' of its own "NT" values changed.
                        mccr = False
                        Dim NomeNC As TextField = BlocEdi.Testo.TextFields(i)
                        Dim NC As Dictionary(Of String, Object) = Nothing
                        Try
                            ' A name that fails to deserialize leaves NC as Nothing because the
                            ' exception is swallowed; such fields are treated as foreign and
                            ' removed below.
                            NC = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(NomeNC.Name)
                        Catch ex As Exception

                        End Try

                        If IsNothing(NC) Then
                            BlocEdi.Testo.TextFields.Remove(NomeNC, False)
                            GO_RICARICA_TESTFIELD = True
                            Exit For
                        End If

                        ' Both tests run in sequence on the same dictionary: an "NT" equal to the
                        ' old parent becomes the new parent, and an "NT" equal to the old parent
                        ' plus NT.SuffissoRighe becomes the new parent plus the suffix.
                        If NC.ContainsKey("NT") Then
                            If NC.Item("NT") = StampaIniziale.NomeTabellaPadre Then
                                NC.Item("NT") = Stampa.NomeTabellaPadre
                                mccr = True
                            End If
                            If NC.Item("NT") = StampaIniziale.NomeTabellaPadre & NT.SuffissoRighe Then
                                NC.Item("NT") = Stampa.NomeTabellaPadre & NT.SuffissoRighe
                                mccr = True
                            End If
                            If mccr = True Then
                                NomeNC.Name = JsonConvert.SerializeObject(NC)
                            End If
                        End If
                    Next
                Loop


                ' Images get the same "NT" rewrite, but an image whose name is not JSON is left in
                ' place rather than removed; since nothing sets GO_RICARICA_TESTFIELD again inside
                ' this loop, it makes a single pass.
                GO_RICARICA_TESTFIELD = True
                Do While GO_RICARICA_TESTFIELD = True
                    GO_RICARICA_TESTFIELD = False
                    For i As Integer = 0 To CInt(BlocEdi.Testo.Images.Count - 1)
                        mccr = False
                        Dim ImmaCa As TXTextControl.Image = BlocEdi.Testo.Images(i)
                        Dim OGG As Dictionary(Of String, Object) = Nothing
                        Try
                            OGG = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(ImmaCa.Name)
                        Catch ex As Exception

                        End Try

                        If IsNothing(OGG) = False Then
                            If OGG.ContainsKey("NT") Then
                                If OGG.Item("NT") = StampaIniziale.NomeTabellaPadre Then
                                    OGG.Item("NT") = Stampa.NomeTabellaPadre
                                    mccr = True
                                End If
                                If OGG.Item("NT") = StampaIniziale.NomeTabellaPadre & NT.SuffissoRighe Then
                                    OGG.Item("NT") = Stampa.NomeTabellaPadre & NT.SuffissoRighe
                                    mccr = True
                                End If
                                If mccr = True Then
                                    ImmaCa.Name = JsonConvert.SerializeObject(OGG)
                                End If
                            End If
                        End If
                    Next
                Loop

            Next
        End If

        ' The field selector is rebuilt from the new StringheSQL; a failure is passed to
        ' FM.VisualizzaErrore but the new editor is still returned and its tab stays open.
        If CaricaCampi(Stampa, Errore) = False Then
            FM.VisualizzaErrore(Errore.MessaggioErrore)
        End If

        Return Stampa

    End Function

    ''' <summary>
    ''' Creates a new report (Etichetta False) or label (Etichetta True) on a parent table chosen by
    ''' the user, seeds its StringheSQL, fills the field selector, opens it in a new tab and pushes
    ''' the page size and margins from the property grid into the text controls. Returns Nothing
    ''' when the column setup fails or the picker is closed with X.
    ''' </summary>
    Public Function AggiungiStampa(ByVal Etichetta As Boolean) As IEditorStampa

        Dim f1 As New FSceltaSuTabella
        f1.Text = NT.TR("SELECTTABLETOPRINT")
        Dim TD As New DataTable
        Dim CL As New DataColumn
        CL.ColumnName = "tablename"
        CL.DataType = Type.GetType("System.String")
        TD.Columns.Add(CL)
        If IsNothing(DB.AggiungiColonnaGriglia(NT.Sistema, f1.CTabella1.VistaGriglia, f1.CTabella1, New CDati.CCampo("tablename", NT.TR("TABLENAME"), CDati.TipoCampo.Testo), False, Errore)) Then
            FM.VisualizzaErrore(Errore.MessaggioErrore)
            Return Nothing
        End If

        Dim T = NT.Sistema.ElencoTabelle
        For Each NT1 As String In New List(Of String)(T.Keys)
            If LCase(Mid(NT1, 1, 3)) <> "so_" And LCase(Mid(NT1, 1, 3)) <> "lo_" Then
                Dim RW = TD.NewRow
                RW.Item("tablename") = NT1
                TD.Rows.Add(RW)
            End If
        Next
        f1.SelezioneSingola = True
        f1.CTabella1.TabellaDati = TD
        f1.ShowDialog()

        If f1.ChiusoConX = True Then
            Return Nothing
        End If

        ' The tab container is made visible only after a table has been chosen, so cancelling
        ' leaves it as it was.
        ContenitoreTAB.Visible = True

        Dim Stampa As IEditorStampa = Nothing

        If Etichetta = False Then
            Stampa = New CEditorStampa
        Else
            Stampa = New CEditorEtichetta
        End If

        Stampa.GGUID = ""
        Stampa.ElencoStampe = Me
        Stampa.NomeTabellaPadre = f1.RigaSelezionata.Item("tablename")

        ' ID numbers the queries consecutively from 1; these ids are what InserisciCampo stores in
        ' each field's "ID" and what GeneraFileStampa uses to map fields back to tables.
        Dim ID As Integer = 1

        Dim RS As New Dictionary(Of String, Object)
        RS.Add("id", ID)
        RS.Add("tablename", Stampa.NomeTabellaPadre)
        RS.Add("copy", 1)

        ' Both branches build the same SQL; the parent query filters on gguid='[gguid]', a
        ' placeholder the printing code fills with the key of the record being printed.
        If Etichetta = True Then
            RS.Add("stringasql", "SELECT * FROM " & Stampa.NomeTabellaPadre & " WHERE gguid='[gguid]'")
        Else
            RS.Add("stringasql", "SELECT * FROM " & Stampa.NomeTabellaPadre & " WHERE gguid='[gguid]'")
        End If

        Stampa.StringheSQL.Add(RS)

        ' Only reports get child queries; a label keeps just the parent query.
        If Etichetta = False Then

            ' DB.CreaCTabellaDB supplies the table description used for its module type and its
            ' Parametri dictionary.
            Dim TABB = DB.CreaCTabellaDB(NT.Sistema, Stampa.NomeTabellaPadre)

            ' CHE_AGPP records every table already given a query so the additional tables and the
            ' info table are never added twice.
            Dim CHE_AGPP As New List(Of String)

            ' For a Documento table whose rows table exists, a second query reads the rows whose
            ' gguidp equals the parent key. Example: parent "X" with suffix "_r" gives id 2, table
            ' "X_r", SQL "SELECT * FROM X_r WHERE gguidp='[gguid]'".
            If TABB.TipoTabella = CDati.TipoModulo.Documento Then
                If DB.EsisteTabella(Stampa.NomeTabellaPadre & NT.SuffissoRighe, NT.Sistema) = True Then
                    ID = ID + 1
                    Dim RSS As New Dictionary(Of String, Object)
                    RSS.Add("id", ID)
                    RSS.Add("tablename", Stampa.NomeTabellaPadre & NT.SuffissoRighe)
                    RSS.Add("copy", 1)
                    RSS.Add("stringasql", "SELECT * FROM " & Stampa.NomeTabellaPadre & NT.SuffissoRighe & " WHERE gguidp='[gguid]'")
                    Stampa.StringheSQL.Add(RSS)
                    CHE_AGPP.Add(Stampa.NomeTabellaPadre & NT.SuffissoRighe)
                End If
            End If

            ' Each name in the "additionals_tables" JArray of the table parameters becomes a query
            ' filtered on gguidp, skipping names already in CHE_AGPP. Example: Documento "X" with
            ' a rows table and additionals ["pay","info"] yields ids 1 "X", 2 "X_r", 3 "pay", 4
            ' "info".
            If TABB.Parametri.ContainsKey("additionals_tables") Then
                Dim TAGG As JArray = TABB.Parametri("additionals_tables")
                For Each nome_tabella As JValue In TAGG
                    If CHE_AGPP.Contains(nome_tabella.ToString) = False Then

                        ID = ID + 1

                        Dim RSap As New Dictionary(Of String, Object)
                        RSap.Add("id", ID)
                        RSap.Add("tablename", nome_tabella.ToString)
                        RSap.Add("copy", 1)
                        RSap.Add("stringasql", "SELECT * FROM " & nome_tabella.ToString & " WHERE gguidp='[gguid]'")

                        Stampa.StringheSQL.Add(RSap)
                        CHE_AGPP.Add(nome_tabella.ToString)

                    End If
                Next
            End If

            ' An unfiltered query on "info" with copy 0 is appended last unless "info" already
            ' came from the additional tables; in the example above "info" keeps id 4 and copy 1
            ' and this step is skipped.
            If CHE_AGPP.Contains("info") = False Then

                ID = ID + 1

                Dim RSinf As New Dictionary(Of String, Object)
                RSinf.Add("id", ID)
                RSinf.Add("tablename", "info")
                RSinf.Add("copy", 0)
                RSinf.Add("stringasql", "SELECT * FROM info")

                Stampa.StringheSQL.Add(RSinf)
                CHE_AGPP.Add("info")

            End If


        End If

        ' The tab page is created before CaricaCampi runs and before NomeStampa is shown in its
        ' caption; the Boolean result of CaricaCampi is not checked here, so a failed load leaves
        ' an empty selector with no message.
        Stampa.PaginaTAB = ContenitoreTAB.TabPages.Add
        Stampa.NomeStampa = NT.TR("NEWPRINT")

        CaricaCampi(Stampa, Errore)

        Stampa.PaginaTAB.Text = Stampa.NomeStampa & " (" & Stampa.NomeTabellaPadre & ")"
        Stampa.DockC = DockStyle.Fill
        Stampa.PaginaTAB.Controls.Add(Stampa)
        ContenitoreTAB.SelectedTabPage = Stampa.PaginaTAB

        ' The text controls are only sized after the editor is docked in its tab. Each report
        ' block (or the single label text) gets Landscape from InOrizzontale, page width from row5
        ' and height from row6 in portrait, swapped in landscape.
        If Etichetta = False Then

            With CType(Stampa, CEditorStampa)

                For Each blo In .Blocchi
                    blo.Testo.Landscape = .InOrizzontale
                    ' Example: row5 = 2100 and row6 = 2970 give width 2100 and height 2970 in
                    ' portrait, and width 2970 and height 2100 when InOrizzontale is True.
                    If .InOrizzontale = False Then
                        blo.Testo.PageSize.Height = .row6.Properties.Value
                        blo.Testo.PageSize.Width = .row5.Properties.Value
                    Else
                        blo.Testo.PageSize.Height = .row5.Properties.Value
                        blo.Testo.PageSize.Width = .row6.Properties.Value
                    End If

                    ' Margins map row1 to top, row2 to bottom, row4 to left and row3 to right; the
                    ' same mapping is used for labels below.
                    blo.Testo.PageMargins.Top = .row1.Properties.Value
                    blo.Testo.PageMargins.Bottom = .row2.Properties.Value
                    blo.Testo.PageMargins.Left = .row4.Properties.Value
                    blo.Testo.PageMargins.Right = .row3.Properties.Value
                Next

            End With

        Else
            With CType(Stampa, CEditorEtichetta)
                .Testo.Landscape = .InOrizzontale
                If .InOrizzontale = False Then
                    .Testo.PageSize.Height = .row6.Properties.Value
                    .Testo.PageSize.Width = .row5.Properties.Value
                Else
                    .Testo.PageSize.Height = .row5.Properties.Value
                    .Testo.PageSize.Width = .row6.Properties.Value
                End If

                .Testo.PageMargins.Top = .row1.Properties.Value
                .Testo.PageMargins.Bottom = .row2.Properties.Value
                .Testo.PageMargins.Left = .row4.Properties.Value
                .Testo.PageMargins.Right = .row3.Properties.Value

            End With

        End If

        Return Stampa

    End Function

    ''' <summary>
    ''' Shows or hides together the items that act on an open editor: save, duplicate, save as,
    ''' close, delete, SQL (BarButtonItem8), rename, preview and export. The new-print, new-label,
    ''' open, guide and designer items are not affected.
    ''' </summary>
    Public WriteOnly Property VisualizzaMenuStampa As Boolean
        Set(value As Boolean)

            Dim VIS As BarItemVisibility = BarItemVisibility.Always

            If value = True Then
                VIS = BarItemVisibility.Always
            Else
                VIS = BarItemVisibility.Never
            End If

            BarButtonItem3.Visibility = VIS
            BarButtonItem12.Visibility = VIS
            BarButtonItem4.Visibility = VIS
            BarButtonItem5.Visibility = VIS
            BarButtonItem6.Visibility = VIS
            BarButtonItem8.Visibility = VIS
            BarButtonItem7.Visibility = VIS
            BarButtonItem10.Visibility = VIS
            BarButtonItem11.Visibility = VIS

        End Set
    End Property

    ''' <summary>
    ''' The result is cast to CEditorStampa; a cancelled dialog gives Nothing, which passes the
    ''' cast, so the menu is only shown when an editor was actually created.
    ''' </summary>
    Private Sub BarButtonItem1_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles BarButtonItem1.ItemClick
        Dim NuovaStampa = CType(AggiungiStampa(False), CEditorStampa)
        If IsNothing(NuovaStampa) = False Then
            VisualizzaMenuStampa = True
        End If
    End Sub

    ''' <summary>
    ''' Each tab page holds exactly one control, the editor added by the create, duplicate or open
    ''' paths, so Controls(0) of the selected page is the editor to save.
    ''' </summary>
    Private Sub BarButtonItem3_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles BarButtonItem3.ItemClick
        Dim StampaSelezionata As IEditorStampa = ContenitoreTAB.SelectedTabPage.Controls(0)
        If SalvaStampa(StampaSelezionata, Errore) = False Then
            FM.VisualizzaErrore(Errore.MessaggioErrore)
            Exit Sub
        End If
        ' When FM.PaginaOpzioni exists its VotoRicaricaNodiPermessi flag is set after a successful
        ' save, as it is after save-as and delete, since the set of saved prints has changed.
        If IsNothing(FM.PaginaOpzioni) = False Then
            FM.PaginaOpzioni.VotoRicaricaNodiPermessi = True
        End If
        FM.VisualizzaConferma(NT.TR("PRINTSAVECORRECT"))
        ' The caption is rebuilt from NomeStampa and NomeTabellaPadre after the save.
        StampaSelezionata.PaginaTAB.Text = StampaSelezionata.NomeStampa & " (" & StampaSelezionata.NomeTabellaPadre & ")"
    End Sub

    ''' <summary>
    ''' Builds the saved form of an editor as a dictionary with two entries: "WINDOWS" holds the
    ''' page settings, queries and each block in base64 internal format, and "MOBILE" holds the same
    ''' settings under English keys with each block converted to HTML. Returns Nothing with errore
    ''' set when a block fails to convert or any step throws.
    ''' </summary>
    Public Function GeneraFileStampa(ByVal Editor As IEditorStampa, ByRef errore As CErrore) As Dictionary(Of String, Object)

        errore.Reset()

        Try

            ' TitoloStampa is overwritten with NomeStampa on every generation, so the stored title
            ' always equals the print name at save time.
            Editor.TitoloStampa = Editor.NomeStampa

            ' The MOBILE dictionary: gguid, name, table and title, then a "format" dictionary,
            ' "sql_list" and either "blocks" (reports) or "body" (labels); ApriStampa reads
            ' exactly these keys back on its fallback path.
            Dim WEB As New Dictionary(Of String, Object)
            WEB.Add("gguid", Editor.GGUID)
            WEB.Add("name", Editor.NomeStampa)
            WEB.Add("table", Editor.NomeTabellaPadre)
            WEB.Add("title", Editor.NomeStampa)


            ' Page geometry goes under "box_*" keys; landscape and cform carry orientation and the
            ' ModuloContinuo flag.
            Dim PAR As New Dictionary(Of String, Object)
            PAR.Add("box_w", Editor.LarghezzaPagina)
            PAR.Add("box_h", Editor.AltezzaPagina)
            PAR.Add("box_top", Editor.MargineSuperiore)
            PAR.Add("box_left", Editor.MargineSinistro)
            PAR.Add("box_bottom", Editor.MargineInferiore)
            PAR.Add("box_right", Editor.MargineDestro)
            PAR.Add("box_name", Editor.NomeFormatoPagina)
            PAR.Add("landscape", Editor.InOrizzontale)
            PAR.Add("box_kind", Editor.KindPagina)
            PAR.Add("cform", Editor.ModuloContinuo)

            ' Labels add the size and margins of a single label under "_lb" keys alongside the
            ' sheet size.
            If TypeOf Editor Is CEditorEtichetta Then
                PAR.Add("box_w_lb", CType(Editor, CEditorEtichetta).LarghezzaEtichetta)
                PAR.Add("box_h_lb", CType(Editor, CEditorEtichetta).AltezzaEtichetta)
                PAR.Add("box_top_lb", CType(Editor, CEditorEtichetta).MargineSuperioreEtichetta)
                PAR.Add("box_left_lb", CType(Editor, CEditorEtichetta).MargineSinistroEtichetta)
                PAR.Add("box_bottom_lb", CType(Editor, CEditorEtichetta).MargineInferioreEtichetta)
                PAR.Add("box_right_lb", CType(Editor, CEditorEtichetta).MargineDestroEtichetta)
            End If

            ' Report colors are stored as signed ARGB integers from Color.ToArgb; for example
            ' opaque red gives -65536. ApriStampa turns the integers back into colors with
            ' NT.COLORE.
            If TypeOf Editor Is CEditorStampa Then
                Dim COLOREv As System.Drawing.Color = CType(Editor, CEditorStampa).row10.Properties.Value
                PAR.Add("colors", COLOREv.ToArgb)
                Dim COLOREi As System.Drawing.Color = CType(Editor, CEditorStampa).row11.Properties.Value
                PAR.Add("color1", COLOREi.ToArgb)
                Dim COLOREii As System.Drawing.Color = CType(Editor, CEditorStampa).row12.Properties.Value
                PAR.Add("color2", COLOREii.ToArgb)
            End If

            WEB.Add("format", PAR)

            ' The WINDOWS dictionary uses its own key set (tablename, titolo, nomestampa,
            ' formatopagina and so on), which is the set ApriStampa reads on its preferred path.
            Dim WIN As New Dictionary(Of String, Object)
            WIN.Add("gguid", Editor.GGUID)
            WIN.Add("tablename", Editor.NomeTabellaPadre)
            WIN.Add("titolo", Editor.TitoloStampa)
            WIN.Add("nomestampa", Editor.NomeStampa)
            WIN.Add("formatopagina", Editor.NomeFormatoPagina)
            WIN.Add("kindpagina", Editor.KindPagina)
            WIN.Add("altezzapagina", Editor.AltezzaPagina)
            WIN.Add("larghezzapagina", Editor.LarghezzaPagina)
            WIN.Add("marginesuperiore", Editor.MargineSuperiore)
            WIN.Add("margineinferiore", Editor.MargineInferiore)
            WIN.Add("marginedestro", Editor.MargineDestro)
            WIN.Add("marginesinistro", Editor.MargineSinistro)
            WIN.Add("inorizzontale", Editor.InOrizzontale)
            WIN.Add("mcontinuo", Editor.ModuloContinuo)

            ' For labels the border value is passed through NT.CONVBO before storing, and
            ' ApriStampa passes the stored integer through NT.CONVBO again when loading.
            If TypeOf Editor Is CEditorEtichetta Then
                WIN.Add("altezzapaginae", CType(Editor, CEditorEtichetta).AltezzaEtichetta)
                WIN.Add("larghezzapaginae", CType(Editor, CEditorEtichetta).LarghezzaEtichetta)
                WIN.Add("marginesuperioree", CType(Editor, CEditorEtichetta).MargineSuperioreEtichetta)
                WIN.Add("margineinferioree", CType(Editor, CEditorEtichetta).MargineInferioreEtichetta)
                WIN.Add("marginedestroe", CType(Editor, CEditorEtichetta).MargineDestroEtichetta)
                WIN.Add("marginesinistroe", CType(Editor, CEditorEtichetta).MargineSinistroEtichetta)
                WIN.Add("bordo", NT.CONVBO(DirectCast(Editor, CEditorEtichetta).Bordo))
            End If

            If TypeOf Editor Is CEditorStampa Then
                Dim COLOREv As System.Drawing.Color = CType(Editor, CEditorStampa).row10.Properties.Value
                WIN.Add("colors", COLOREv.ToArgb)
                Dim COLOREi As System.Drawing.Color = CType(Editor, CEditorStampa).row11.Properties.Value
                WIN.Add("color1", COLOREi.ToArgb)
                Dim COLOREii As System.Drawing.Color = CType(Editor, CEditorStampa).row12.Properties.Value
                WIN.Add("color2", COLOREii.ToArgb)
            End If

            ' Both dictionaries point at the same StringheSQL list object; they become separate
            ' strings only when SalvaStampa serializes each one.
            WIN.Add("stringhesql", Editor.StringheSQL)

            WEB.Add("sql_list", Editor.StringheSQL)

            Dim NC As TextField = Nothing


            Dim mccr As Boolean = False

            ' Before each report block is saved, every field and image tagged with an "ID" gets
            ' its "NT" reset to the tablename of the query with that id. Example: a field with ID
            ' 2 while query 2 reads "X_r" is re-tagged "NT":"X_r", so edits made in the SQL dialog
            ' carry into the fields.
            If TypeOf Editor Is CEditorStampa Then

                Dim JAB As New List(Of Dictionary(Of String, Object))
                Dim LISCOR As New List(Of String)

                For Each BlocEdi As CBloccoEditor In DirectCast(Editor, CEditorStampa).Blocchi

                    For i As Integer = 0 To CInt(BlocEdi.Testo.TextFields.Count - 1)
                        NC = BlocEdi.Testo.TextFields(i)
                        Dim OGG As Dictionary(Of String, Object) = Nothing
                        If IsNothing(NC) = False Then
                            ' Only text field names containing "{" are parsed, so plain-named
                            ' fields pass through untouched.
                            If NC.Name.Contains("{") Then
                                OGG = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(NC.Name)
                            End If
                        End If
                        If IsNothing(OGG) = False Then
                            If OGG.ContainsKey("ID") Then
                                For Each SQ In Editor.StringheSQL
                                    ' Ids are compared late-bound, so a deserialized numeric "ID"
                                    ' matches an Integer "id" of equal value.
                                    If OGG.Item("ID") = SQ.Item("id") Then
                                        OGG.Item("NT") = SQ.Item("tablename")
                                        NC.Name = JsonConvert.SerializeObject(OGG)
                                    End If
                                Next
                            End If
                        End If
                    Next

                    ' Image names are parsed with no "{" check; a name that is not valid JSON
                    ' throws here and the whole call ends in the outer Catch with code E307.
                    For i As Integer = 0 To CInt(BlocEdi.Testo.Images.Count - 1)
                        Dim ImmaCa As TXTextControl.Image = BlocEdi.Testo.Images(i)
                        Dim OGG As Dictionary(Of String, Object) = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(ImmaCa.Name)
                        If IsNothing(OGG) = False Then
                            If OGG.ContainsKey("ID") Then
                                For Each SQ In Editor.StringheSQL
                                    If OGG.Item("ID") = SQ.Item("id") Then
                                        OGG.Item("NT") = SQ.Item("tablename")
                                        ImmaCa.Name = JsonConvert.SerializeObject(OGG)
                                    End If
                                Next
                            End If
                        End If
                    Next


                    ' The block is saved in internal format and kept as base64 under "corpo";
                    ' ApriStampa decodes it positionally into the blocks of the reopened editor,
                    ' so block order here must match the order of Blocchi there.
                    Dim JAB_C As New Dictionary(Of String, Object)
                    Dim BufferBlocco(0) As Byte
                    BlocEdi.Testo.Save(BufferBlocco, TXTextControl.BinaryStreamType.InternalFormat)
                    JAB_C.Add("corpo", Convert.ToBase64String(BufferBlocco))
                    JAB.Add(JAB_C)

                    ' mccr must be True before the call because PreparaBloccoHTML only writes it;
                    ' it comes back False when the HTML conversion threw.
                    mccr = True
                    LISCOR.Add(PreparaBloccoHTML(BlocEdi.Testo, mccr))
                    ' The first block that fails stops the whole generation; the error code names
                    ' the block type, E307A for report start, E307B page start, E307C details,
                    ' E307D page end and E307E report end.
                    If mccr = False Then

                        If BlocEdi.TipoBlocco = CEditorStampa.TipoBlocco.InizioReport Then
                            errore.CodiceErrore = "E307A"
                            errore.MessaggioErrore = NT.TR("") & " (" & NT.TR("STARTPRINTREPORT") & ")"
                        End If
                        If BlocEdi.TipoBlocco = CEditorStampa.TipoBlocco.InizioPagina Then
                            errore.CodiceErrore = "E307B"
                            errore.MessaggioErrore = NT.TR("") & " (" & NT.TR("STARTPRINTPAGE") & ")"
                        End If
                        If BlocEdi.TipoBlocco = CEditorStampa.TipoBlocco.Dettagli Then
                            errore.CodiceErrore = "E307C"
                            errore.MessaggioErrore = NT.TR("") & " (" & NT.TR("DETAILPRINT") & ")"
                        End If
                        If BlocEdi.TipoBlocco = CEditorStampa.TipoBlocco.FinePagina Then
                            errore.CodiceErrore = "E307D"
                            errore.MessaggioErrore = NT.TR("") & " (" & NT.TR("ENDPRINTPAGE") & ")"
                        End If
                        If BlocEdi.TipoBlocco = CEditorStampa.TipoBlocco.FineReport Then
                            errore.CodiceErrore = "E307E"
                            errore.MessaggioErrore = NT.TR("") & " (" & NT.TR("ENDPRINTREPORT") & ")"
                        End If
                        Return Nothing

                    End If

                Next

                WIN.Add("blocchi", JAB)

                WEB.Add("blocks", LISCOR)

            End If

            ' A label has one text control: its internal-format bytes go to WINDOWS "corpo" and
            ' its HTML to MOBILE "body"; a failed conversion reuses code E307E.
            If TypeOf Editor Is CEditorEtichetta Then

                Dim JAB_C(0) As Byte

                CType(Editor, CEditorEtichetta).Testo.Save(JAB_C, TXTextControl.BinaryStreamType.InternalFormat)
                WIN.Add("corpo", Convert.ToBase64String(JAB_C))

                mccr = True
                WEB.Add("body", PreparaBloccoHTML(CType(Editor, CEditorEtichetta).Testo, mccr))
                If mccr = False Then
                    errore.CodiceErrore = "E307E"
                    errore.MessaggioErrore = NT.TR("")
                    Return Nothing
                End If

            End If

            Dim RIS As New Dictionary(Of String, Object) From {
                {"WINDOWS", WIN},
                {"MOBILE", WEB}
            }

            Return RIS


        Catch ex As Exception
            errore.CodiceErrore = "E307"
            errore.MessaggioErrore = ex.Message
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Persists an editor into so_prints: generates the file, inserts a row when the editor has no
    ''' GGUID yet, then updates every column of that row. Returns False with errore filled when
    ''' generation or either SQL statement fails, True otherwise.
    ''' </summary>
    Public Function SalvaStampa(ByVal Editor As IEditorStampa, ByRef errore As CErrore) As Boolean

        errore.Reset()

        Try

            ' GeneraFileStampa resets and fills the same errore, so a generation failure returns
            ' here with its code already set.
            Dim RIS_C As Dictionary(Of String, Object) = GeneraFileStampa(Editor, errore)

            If IsNothing(RIS_C) Then
                Return False
            End If

            ' A print with an empty GGUID gets a new GUID first and an INSERT with that gguid, ind
            ' from DB.RecuperaIND, the user name and NT.NTID(); the UPDATE below then fills the
            ' rest of the row.
            If Editor.GGUID = "" Then
                Editor.GGUID = System.Guid.NewGuid.ToString
                If NT.Sistema.EseguiSQL("INSERT INTO so_prints (gguid,ind,utc,tidc) VALUES ('" & Editor.GGUID & "'," & DB.RecuperaIND("so_prints", NT.Sistema) & ",'" & NT.CONVAP(NT.Sistema.NomeUtente) & "'," & NT.NTID() & ")", errore, "253") = False Then
                    Return False
                End If
            End If

            ' The UPDATE writes fixed values to the bookkeeping columns (eli=0, arc=0, empty
            ' texts, zero quantities) on every save, together with the user, table and print data;
            ' text values pass through NT.CONVAP before being placed between quotes.
            Dim sSql As String = "UPDATE so_prints SET tid=" & NT.NTID() & ","
            sSql = sSql & "eli=0,"
            sSql = sSql & "arc=0,"
            sSql = sSql & "uta='',"
            sSql = sSql & "gguidp='',"
            sSql = sSql & "tap='',"
            sSql = sSql & "exp='',"
            sSql = sSql & "dsp='',"
            sSql = sSql & "dsc='',"
            sSql = sSql & "dsq1=0,"
            sSql = sSql & "dsq2=0,"
            sSql = sSql & "ut='" & NT.CONVAP(NT.Sistema.NomeUtente) & "',"
            sSql = sSql & "tablename='" & NT.CONVAP(Editor.NomeTabellaPadre) & "',"

            ' printtype 0 marks a report and 1 a label; ApriStampa creates a CEditorStampa for 0
            ' and a CEditorEtichetta for anything else.
            If TypeOf Editor Is CEditorStampa Then
                sSql = sSql & "printtype=0,"
            Else
                sSql = sSql & "printtype=1,"
            End If

            sSql = sSql & "printname='" & NT.CONVAP(Editor.NomeStampa) & "',"
            sSql = sSql & "displayable=" & Editor.Visualizzabile.ToString & ","
            ' Each half of the generated file is serialized to JSON separately into printwindows
            ' and printmobile.
            sSql = sSql & "printwindows='" & NT.CONVAP(JsonConvert.SerializeObject(RIS_C.Item("WINDOWS"))) & "',"
            sSql = sSql & "printmobile='" & NT.CONVAP(JsonConvert.SerializeObject(RIS_C.Item("MOBILE"))) & "'"
            sSql = sSql & " WHERE gguid='" & Editor.GGUID & "'"

            If NT.Sistema.EseguiSQL(sSql, errore, "254") = False Then
                Return False
            End If

            ' On cloud systems a silent sync is requested after the save; every exception in this
            ' part is swallowed, so a sync failure never turns a completed save into a False
            ' result.
            Try


                If IsNothing(NT.Sistema) = False Then
                    If NT.Sistema.Cloud = True Then
                        Try
                            DB.DASINCRONIZZARE = True
                            FM.SincronizzaSilenzioso()
                        Catch ex As Exception

                        End Try
                    End If
                End If

            Catch ex As Exception

            End Try

        Catch ex As Exception
            ' Any exception raised outside the sync part, including from the INSERT string
            ' building, ends with code E234.
            errore.CodiceErrore = "E234"
            errore.MessaggioErrore = ex.Message
            Return False
        End Try

        Return True

    End Function

    ''' <summary>
    ''' Converts a text control into HTML that still carries the field and image tags: fields become
    ''' empty anchors whose href is the field's JSON name, and tagged images become img elements
    ''' with a field attribute and computed size. On any exception riuscito is set False and a fixed
    ''' error text is returned.
    ''' </summary>
    Private Function PreparaBloccoHTML(ByVal Testo As TextControl, ByRef riuscito As Boolean) As String

        Try

            riuscito = True

            ' The work is done on FM.TFinale, loaded with a copy of the input, so the replacements
            ' below never touch the editor's own control; a failure of ResetContents is ignored
            ' because Load replaces the contents anyway.
            Dim TESTO_PULITO As TextControl = FM.TFinale
            Try
                TESTO_PULITO.ResetContents()
            Catch ex As Exception

            End Try

            Dim CorpoStampa(0) As Byte
            Testo.Save(CorpoStampa, TXTextControl.BinaryStreamType.InternalFormat)
            TESTO_PULITO.Load(CorpoStampa, TXTextControl.BinaryStreamType.InternalFormat)

            Dim LI_SO As New List(Of Dictionary(Of String, String))

            ' Each field's visible text is replaced by a fresh GUID so it can be found
            ' unambiguously in the HTML afterwards; "e" keeps the original text and "d" the JSON
            ' name with double quotes turned into &quot; so it fits inside an href attribute.
            For ctf As Integer = 0 To TESTO_PULITO.TextFields.Count - 1
                Dim mio_tef As TextField = TESTO_PULITO.TextFields(ctf)

                Dim VAR As New Dictionary(Of String, String)
                VAR.Add("gguid", System.Guid.NewGuid.ToString)
                VAR.Add("e", mio_tef.Text)
                VAR.Add("d", Replace(mio_tef.Name, Chr(34), "&quot;"))
                mio_tef.Text = VAR.Item("gguid")
                LI_SO.Add(VAR)
            Next

            ' IMG_INSERITE and INDI are filled only for images whose name deserializes to a
            ' dictionary; TARE numbers those images from 1 and is the key shared by both.
            Dim IMG_INSERITE As New List(Of Object())
            Dim TARE As Integer = 0
            Dim INDI As New Dictionary(Of Integer, Object())

            For ctf As Integer = 0 To TESTO_PULITO.Images.Count - 1

                Dim mio_tef As TXTextControl.Image = TESTO_PULITO.Images(ctf)
                Dim JSON As Dictionary(Of String, Object) = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(mio_tef.Name)
                If IsNothing(JSON) = False Then

                    ' TARE is the 1-based index passed to ImmagineRimpiazzo, so each tagged image
                    ' gets its own replacement bitmap for indexes 1 to 40; higher indexes fall
                    ' back to the first one.
                    TARE += 1

                    Dim PTX As Integer = mio_tef.Location.X
                    Dim PTY As Integer = mio_tef.Location.Y
                    Dim PTyText As Integer = mio_tef.TextPosition

                    Dim WWW As Integer = 0
                    Dim HHH As Integer = 0
                    ' "W" and "H" are the sizes set through the PARAMETRIIMMAGINE menu; 0 means
                    ' not set and is resolved in the sizing step below.
                    If JSON.ContainsKey("W") Then
                        WWW = CInt(JSON.Item("W"))
                    End If
                    If JSON.ContainsKey("H") Then
                        HHH = CInt(JSON.Item("H"))
                    End If

                    INDI.Add(TARE, New Object() {WWW, HHH})

                    ' The original image is removed and a placeholder bitmap inserted where it
                    ' was, at the same point for floating images or at the same text position for
                    ' images inserted as characters, so the HTML export embeds the known bitmap
                    ' that can be recognised later.
                    Dim imMOD As TXTextControl.ImageInsertionMode = mio_tef.InsertionMode
                    TESTO_PULITO.Images.Remove(mio_tef)
                    Dim NEWIMM As System.Drawing.Image = ImmagineRimpiazzo(TARE)
                    Dim mionewText As New TXTextControl.Image(NEWIMM)
                    If imMOD <> TXTextControl.ImageInsertionMode.AsCharacter Then
                        TESTO_PULITO.Images.Add(mionewText, New Point(PTX, PTY), imMOD)
                    Else
                        TESTO_PULITO.Images.Add(mionewText, PTyText)
                    End If

                    ' Each entry holds, in order: the escaped JSON name, the TARE index, the
                    ' placeholder bitmap, the original image and the inserted placeholder; the
                    ' sizing code reads the original image from index 3.
                    IMG_INSERITE.Add({Replace(mio_tef.Name, Chr(34), "&quot;"), TARE, NEWIMM, mio_tef, mionewText})

                End If

            Next

            Dim Lstringa As String = ""
            ' If saving straight to HTML throws, the document is round-tripped through a temporary
            ' file in internal Unicode format under NT.PercorsoTemp and saved to HTML again; a
            ' second failure reaches the outer Catch.
            Dim nomedisco As String = System.Guid.NewGuid.ToString & ".txt"

            Try
                TESTO_PULITO.Save(Lstringa, TXTextControl.StringStreamType.HTMLFormat)
            Catch ex As Exception

                TESTO_PULITO.Save(NT.PercorsoTemp & nomedisco, TXTextControl.StreamType.InternalUnicodeFormat)
                TESTO_PULITO.Load(NT.PercorsoTemp & nomedisco, TXTextControl.StreamType.InternalUnicodeFormat)
                TESTO_PULITO.Save(Lstringa, TXTextControl.StringStreamType.HTMLFormat)

            End Try

            ' Every GUID placeholder is replaced by an empty anchor of the form <a href
            ' ="..."></a>; ConvertiHtmlInTesto looks for exactly this href form when it rebuilds
            ' fields.
            For Each SOST As Dictionary(Of String, String) In LI_SO
                Lstringa = Replace(Lstringa, SOST.Item("gguid"), "<a href =" & Chr(34) & SOST.Item("d") & Chr(34) & "></a>")
            Next

            If IMG_INSERITE.Count > 0 Then

                ' Each img tag is matched lazily up to the first ">", and the second
                ' space-separated token is taken as the src attribute carrying inline base64 data.
                Dim regexImg As Regex = New Regex("<img src(.*?)>")

                Dim matches As MatchCollection = regexImg.Matches(Lstringa)

                For Each IMG As Match In matches

                    ' The base64 payload is everything after the first comma of that token, minus
                    ' its last character (the closing quote); it is decoded into an image for
                    ' comparison.
                    Dim Li_c_parti As String() = Split(IMG.Value, " ")
                    Dim CODICE_SRC As String = Mid(Li_c_parti(1), InStr(Li_c_parti(1), ",") + 1)
                    CODICE_SRC = Mid(CODICE_SRC, 1, Len(CODICE_SRC) - 1)
                    Dim IMGTT As System.Drawing.Image = System.Drawing.Image.FromStream(New MemoryStream(Convert.FromBase64String(CODICE_SRC)))

                    For Each IMM_T As Object() In IMG_INSERITE
                        Dim IMM_AB_ti As System.Drawing.Image = IMM_T(2)
                        ' The decoded image is compared pixel by pixel with every placeholder
                        ' bitmap; a match identifies which tagged image this img element stands
                        ' for.
                        If StessaImmagine(IMGTT, IMM_AB_ti) = True Then

                            Dim TXI As TXTextControl.Image = CType(IMM_T(3), TXTextControl.Image)

                            Dim SOTH As Single = TXI.Size.Width
                            Dim SOTV As Single = TXI.Size.Height

                            ' The default size divides the stored width by VerticalScaling and the
                            ' height by HorizontalScaling, times 1.8, rounded. Example: width 1000
                            ' and VerticalScaling 100 give 1000 / 100 * 1.8 = 18.
                            SOTH = Math.Round(SOTH / TXI.VerticalScaling * 1.8, 0)

                            SOTV = Math.Round(SOTV / TXI.HorizontalScaling * 1.8, 0)

                            ' Stored W and H override the default: both non-zero are used as they
                            ' are; only W keeps the aspect ratio, so a 180 x 90 default with W =
                            ' 300 gives 300 x 150; only H works the same way from the height.
                            If INDI.ContainsKey(CInt(IMM_T(1))) Then
                                If INDI(CInt(IMM_T(1)))(0) <> 0 And INDI(CInt(IMM_T(1)))(1) <> 0 Then
                                    SOTH = INDI(CInt(IMM_T(1)))(0)
                                    SOTV = INDI(CInt(IMM_T(1)))(1)
                                End If
                                If INDI(CInt(IMM_T(1)))(0) <> 0 And INDI(CInt(IMM_T(1)))(1) = 0 Then
                                    Dim R1 As Single = SOTH / SOTV
                                    SOTH = INDI(CInt(IMM_T(1)))(0)
                                    SOTV = CInt(INDI(CInt(IMM_T(1)))(0)) / R1
                                End If
                                If INDI(CInt(IMM_T(1)))(0) = 0 And INDI(CInt(IMM_T(1)))(1) <> 0 Then
                                    Dim R1 As Single = SOTH / SOTV
                                    SOTV = INDI(CInt(IMM_T(1)))(1)
                                    SOTH = CInt(INDI(CInt(IMM_T(1)))(1)) / R1
                                End If
                            End If

                            ' The src token is swapped for field="name" with "thumb_" removed from
                            ' the escaped JSON name, and width and height values of 24 or 30 are
                            ' swapped for the computed size; other width or height values are left
                            ' as exported.
                            Dim SOS_1 As String = IMG.Value
                            SOS_1 = Replace(SOS_1, Li_c_parti(1), "field=""" & Replace(IMM_T(0), "thumb_", "") & """")
                            SOS_1 = Replace(SOS_1, "width=""24""", "width=""" & SOTH.ToString & """")
                            SOS_1 = Replace(SOS_1, "height=""24""", "height=""" & SOTV.ToString & """")
                            SOS_1 = Replace(SOS_1, "width=""30""", "width=""" & SOTH.ToString & """")
                            SOS_1 = Replace(SOS_1, "height=""30""", "height=""" & SOTV.ToString & """")

                            ' Every occurrence of this exact tag text in the HTML is replaced, not
                            ' only the matched position.
                            Lstringa = Replace(Lstringa, IMG.Value, SOS_1)

                        End If
                    Next
                Next

            End If


            Return Lstringa

        Catch ex As Exception
            riuscito = False
            Return "ERROR CONVERT HTML"
        End Try

    End Function

    ''' <summary>
    ''' Returns True only when both images have equal width and height and every pixel matches; both
    ''' images are cast to Bitmap, so any other Image subclass throws here.
    ''' </summary>
    Public Function StessaImmagine(ByVal Immagine1 As System.Drawing.Image, ByVal Immagine2 As System.Drawing.Image) As Boolean

        If Immagine1.Width <> Immagine2.Width Then
            Return False
        End If

        If Immagine1.Height <> Immagine2.Height Then
            Return False
        End If

        Dim BTM1 As Bitmap = CType(Immagine1, Bitmap)
        Dim BTM2 As Bitmap = CType(Immagine2, Bitmap)

        For xA As Double = 0 To BTM1.Width - 1
            For yA As Double = 0 To BTM2.Height - 1
                If BTM1.GetPixel(xA, yA) <> BTM2.GetPixel(xA, yA) Then
                    Return False
                End If
            Next
        Next

        Return True

    End Function

    ''' <summary>
    ''' Maps the 1-based index used by PreparaBloccoHTML to one of forty distinct placeholder
    ''' resources; any index outside 1 to 40 returns the resource for index 1.
    ''' </summary>
    Public Function ImmagineRimpiazzo(ByVal Indice As Integer) As System.Drawing.Image

        Select Case Indice
            Case 1 : Return My.Resources.notifica_1
            Case 2 : Return My.Resources.notifica_2
            Case 3 : Return My.Resources.notifica_3
            Case 4 : Return My.Resources.notifica_4
            Case 5 : Return My.Resources.notifica_5
            Case 6 : Return My.Resources.notifica_6
            Case 7 : Return My.Resources.notifica_7
            Case 8 : Return My.Resources.notifica_8
            Case 9 : Return My.Resources.notifica_9
            Case 10 : Return My.Resources.notifica_10
            Case 11 : Return My.Resources.notifica_11
            Case 12 : Return My.Resources.notifica_12
            Case 13 : Return My.Resources.notifica_13
            Case 14 : Return My.Resources.notifica_14
            Case 15 : Return My.Resources.notifica_15
            Case 16 : Return My.Resources.notifica_16
            Case 17 : Return My.Resources.notifica_17
            Case 18 : Return My.Resources.notifica_18
            Case 19 : Return My.Resources.notifica_19
            Case 20 : Return My.Resources.notifica_20
            Case 21 : Return My.Resources.notifica_21
            Case 22 : Return My.Resources.notifica_22
            Case 23 : Return My.Resources.notifica_23
            Case 24 : Return My.Resources.notifica_24
            Case 25 : Return My.Resources.notifica_25
            Case 26 : Return My.Resources.notifica_26
            Case 27 : Return My.Resources.notifica_27
            Case 28 : Return My.Resources.notifica_28
            Case 29 : Return My.Resources.notifica_29
            Case 30 : Return My.Resources.notifica_30
            Case 31 : Return My.Resources.notifica_31
            Case 32 : Return My.Resources.notifica_32
            Case 33 : Return My.Resources.notifica_33
            Case 34 : Return My.Resources.notifica_34
            Case 35 : Return My.Resources.notifica_35
            Case 36 : Return My.Resources.notifica_36
            Case 37 : Return My.Resources.notifica_37
            Case 38 : Return My.Resources.notifica_38
            Case 39 : Return My.Resources.notifica_39
            Case 40 : Return My.Resources.notifica_40
            Case Else : Return My.Resources.notifica_1
        End Select

    End Function

    ''' <summary>
    ''' ApriStampa returns True both on success and when the user closes the picker, so
    ''' FM.VisualizzaErrore is only reached on a real failure.
    ''' </summary>
    Private Sub BarButtonItem2_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles BarButtonItem2.ItemClick
        If ApriStampa(Errore) = False Then
            FM.VisualizzaErrore(Errore.MessaggioErrore)
        End If
    End Sub

    ''' <summary>
    ''' Lets the user pick a saved print and opens it in a new tab, rebuilding the editor from the
    ''' printwindows JSON when present and from printmobile otherwise. PASSAGGIO records the last
    ''' step reached and is put into the error code, e.g. "E224 (3)" when the label fields failed to
    ''' load.
    ''' </summary>
    Public Function ApriStampa(ByRef errore As CErrore) As Boolean

        errore.Reset()

        Dim PASSAGGIO As Integer = 0

        Try

            Dim f As New FSceltaSuTabella
            f.Width = 500
            f.Text = NT.TR("SELECTPRINTTOOPEN")

            ' Both grid columns must be added before data is bound; a Nothing result returns False
            ' with the error left by DB.AggiungiColonnaGriglia.
            Dim C1 = DB.AggiungiColonnaGriglia(NT.Sistema, f.CTabella1.VistaGriglia, f.CTabella1, New CDati.CCampo(CDati.TipoCampo.Testo, "tablename", NT.TR("TABLENAME"), 150, NT.ColoreTestoColonna, NT.ColoreSfondoColonna), True, errore)
            If IsNothing(C1) Then
                Return False
            End If
            C1.OptionsColumn.FixedWidth = True
            C1.Width = 100

            Dim C2 = DB.AggiungiColonnaGriglia(NT.Sistema, f.CTabella1.VistaGriglia, f.CTabella1, New CDati.CCampo(CDati.TipoCampo.Testo, "printname", NT.TR("PRINTNAME"), 150, NT.ColoreTestoColonna, NT.ColoreSfondoColonna), True, errore)
            If IsNothing(C2) Then
                Return False
            End If

            f.CTabella1.VistaGriglia.OptionsBehavior.Editable = False
            f.SelezioneSingola = True
            ' Only rows with eli=0 are offered, ordered by table; printtype and displayable are
            ' read from the selected row later, not from the JSON.
            f.CTabella1.TabellaDati = NT.Sistema.Tabella("SELECT printname, gguid, tablename, displayable, printtype FROM so_prints WHERE eli=0 ORDER BY tablename")
            f.ShowDialog()
            ' Closing with X is not an error, so True is returned and no tab is opened.
            If f.ChiusoConX = True Then
                Return True
            End If

            ContenitoreTAB.Visible = True

            PASSAGGIO = 1

            ' An empty result set makes Rows(0) throw, reported as "E224 (1)".
            Dim DT = NT.Sistema.Tabella("SELECT printwindows,printmobile FROM so_prints WHERE gguid='" & NT.CONVAP(CStr(f.RigaSelezionata.Item("gguid"))) & "'")

            'printwindows
            'printmobile

            If DT.Rows(0).Item("printwindows") <> "" Then
                ' The preferred path: the WINDOWS JSON is turned into a Dictionary whose nested
                ' values are Newtonsoft JObject and JArray, which is why StringheSQL and blocks
                ' are read as JObject below.
                Dim RIS As Dictionary(Of String, Object) = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(DT.Rows(0).Item("printwindows"))
                PASSAGGIO = 2
                Dim Stampa As IEditorStampa = Nothing
                If f.RigaSelezionata.Item("printtype") = 0 Then
                    Stampa = New CEditorStampa
                Else
                    Stampa = New CEditorEtichetta
                End If

                PASSAGGIO = 23

                Stampa.ElencoStampe = Me
                Stampa.GGUID = f.RigaSelezionata.Item("gguid")
                Stampa.NomeTabellaPadre = RIS.Item("tablename").ToString
                Stampa.NomeStampa = RIS.Item("nomestampa").ToString
                Stampa.TitoloStampa = RIS.Item("titolo").ToString
                Stampa.NomeFormatoPagina = RIS.Item("formatopagina").ToString
                ' KindPagina goes through Val and sizes and margins through CLng, so a value
                ' stored with decimals is rounded when loaded.
                Stampa.KindPagina = Val(RIS.Item("kindpagina"))
                Stampa.LarghezzaPagina = CLng(RIS.Item("larghezzapagina"))
                Stampa.AltezzaPagina = CLng(RIS.Item("altezzapagina"))
                Stampa.MargineSuperiore = CLng(RIS.Item("marginesuperiore"))
                Stampa.MargineInferiore = CLng(RIS.Item("margineinferiore"))
                Stampa.MargineDestro = CLng(RIS.Item("marginedestro"))
                Stampa.MargineSinistro = CLng(RIS.Item("marginesinistro"))
                Stampa.InOrizzontale = CBool(RIS.Item("inorizzontale"))
                ' "mcontinuo" is optional; without it ModuloContinuo keeps the editor's own value.
                If RIS.ContainsKey("mcontinuo") Then
                    Stampa.ModuloContinuo = CBool(RIS.Item("mcontinuo"))
                End If
                Stampa.Visualizzabile = f.RigaSelezionata.Item("displayable")

                PASSAGGIO = 3

                ' Label dimensions and border are loaded before AggiornaFormatoEtichetta, which is
                ' called again before the body is loaded.
                If TypeOf Stampa Is CEditorEtichetta Then
                    DirectCast(Stampa, CEditorEtichetta).LarghezzaEtichetta = CLng(RIS.Item("larghezzapaginae"))
                    DirectCast(Stampa, CEditorEtichetta).AltezzaEtichetta = CLng(RIS.Item("altezzapaginae"))
                    DirectCast(Stampa, CEditorEtichetta).MargineSuperioreEtichetta = CLng(RIS.Item("marginesuperioree"))
                    DirectCast(Stampa, CEditorEtichetta).MargineInferioreEtichetta = CLng(RIS.Item("margineinferioree"))
                    DirectCast(Stampa, CEditorEtichetta).MargineDestroEtichetta = CLng(RIS.Item("marginedestroe"))
                    DirectCast(Stampa, CEditorEtichetta).MargineSinistroEtichetta = CLng(RIS.Item("marginesinistroe"))
                    DirectCast(Stampa, CEditorEtichetta).Bordo = NT.CONVBO(CInt(RIS.Item("bordo")))
                    DirectCast(Stampa, CEditorEtichetta).AggiornaFormatoEtichetta()
                End If

                PASSAGGIO = 4

                ' Each color key is optional; when absent the row keeps the value the new editor
                ' already had.
                If TypeOf Stampa Is CEditorStampa Then
                    If RIS.ContainsKey("colors") Then
                        DirectCast(Stampa, CEditorStampa).row10.Properties.Value = NT.COLORE(CInt(RIS.Item("colors")))
                    End If
                    If RIS.ContainsKey("color1") Then
                        DirectCast(Stampa, CEditorStampa).row11.Properties.Value = NT.COLORE(CInt(RIS.Item("color1")))
                    End If
                    If RIS.ContainsKey("color2") Then
                        DirectCast(Stampa, CEditorStampa).row12.Properties.Value = NT.COLORE(CInt(RIS.Item("color2")))
                    End If

                End If

                PASSAGGIO = 5

                Stampa.StringheSQL = New List(Of Dictionary(Of String, Object))

                ' Each stored query is copied into a plain dictionary with "id" as Integer, so
                ' later comparisons with field ids work; "formatter" is kept when present and
                ' otherwise set to an empty JArray.
                For Each SQ As JObject In RIS.Item("stringhesql")
                    Dim s As New Dictionary(Of String, Object)
                    s.Add("copy", SQ.Item("copy"))
                    s.Add("id", SQ.Item("id").ToObject(Of Integer))
                    s.Add("tablename", SQ.Item("tablename").ToString)
                    s.Add("stringasql", SQ.Item("stringasql").ToString)
                    If SQ.TryGetValue("formatter", Nothing) Then
                        s.Add("formatter", SQ.Item("formatter"))
                    Else
                        s.Add("formatter", New JArray)
                    End If
                    Stampa.StringheSQL.Add(s)
                Next

                ' Fields are loaded before the tab is created; the result of CaricaCampi is not
                ' checked.
                CaricaCampi(Stampa, errore)

                Stampa.PaginaTAB = ContenitoreTAB.TabPages.Add
                Stampa.PaginaTAB.Text = Stampa.NomeStampa & " (" & Stampa.NomeTabellaPadre & ")"
                Stampa.DockC = DockStyle.Fill
                Stampa.PaginaTAB.Controls.Add(Stampa)

                ContenitoreTAB.SelectedTabPage = Stampa.PaginaTAB

                PASSAGGIO = 6
                ' Saved blocks fill the editor's blocks in order; blocks beyond the editor's count
                ' are skipped. A block that fails to load shows its message and does not advance
                ' CONUME, so the next saved block loads into the same slot.
                If TypeOf Stampa Is CEditorStampa Then
                    DirectCast(Stampa, CEditorStampa).AggiornaFormatoPagina()

                    Dim CONUME As Integer = 0

                    For Each B1 As JObject In RIS.Item("blocchi")
                        Try
                            If CONUME <= CType(Stampa, CEditorStampa).Blocchi.Count - 1 Then
                                Dim CorpoStampa() As Byte = Convert.FromBase64String(B1.Item("corpo").ToString)
                                CType(Stampa, CEditorStampa).Blocchi(CONUME).Testo.Load(CorpoStampa, TXTextControl.BinaryStreamType.InternalFormat)
                                CONUME += 1
                            End If
                        Catch ex As Exception
                            FM.VisualizzaErrore(ex.Message)
                        End Try
                    Next

                End If

                PASSAGGIO = 7
                ' A label body is a single base64 "corpo" entry loaded after the label format has
                ' been refreshed.
                If TypeOf Stampa Is CEditorEtichetta Then
                    DirectCast(Stampa, CEditorEtichetta).AggiornaFormatoEtichetta()
                    Dim CorpoStampa() As Byte = Convert.FromBase64String(RIS.Item("corpo").ToString)
                    CType(Stampa, CEditorEtichetta).Testo.Load(CorpoStampa, TXTextControl.BinaryStreamType.InternalFormat)
                End If

                PASSAGGIO = 8


            ElseIf DT.Rows(0).Item("printmobile") <> "" Then

                ' The fallback path for prints with only a mobile form: it always builds a
                ' CEditorStampa and reads the English keys written by GeneraFileStampa.
                Dim RIS As Dictionary(Of String, Object) = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(DT.Rows(0).Item("printmobile"))

                Dim Stampa As IEditorStampa = Nothing

                Stampa = New CEditorStampa

                Dim FORMAT As JObject = RIS.Item("format")
                Dim BLOCKS As JArray = RIS.Item("blocks")

                Stampa.ElencoStampe = Me
                Stampa.GGUID = f.RigaSelezionata.Item("gguid")
                Stampa.NomeTabellaPadre = RIS.Item("table").ToString
                Stampa.NomeStampa = RIS.Item("name").ToString
                Stampa.TitoloStampa = RIS.Item("title").ToString
                Stampa.NomeFormatoPagina = FORMAT.Item("box_name").ToString
                Stampa.KindPagina = Val(FORMAT.Item("box_kind").ToString)
                Stampa.LarghezzaPagina = Val(FORMAT.Item("box_w").ToString)
                Stampa.AltezzaPagina = Val(FORMAT.Item("box_h").ToString)
                ' Margins are read through CSng before CLng, so a stored value such as 12.6
                ' becomes 13.
                Stampa.MargineSuperiore = CLng(CSng(FORMAT.Item("box_top")))
                Stampa.MargineInferiore = CLng(CSng(FORMAT.Item("box_bottom")))
                Stampa.MargineDestro = CLng(CSng(FORMAT.Item("box_right")))
                Stampa.MargineSinistro = CLng(CSng(FORMAT.Item("box_left")))
                Stampa.InOrizzontale = CBool(FORMAT.Item("landscape"))
                If FORMAT.TryGetValue("cform", Nothing) Then
                    Stampa.ModuloContinuo = CBool(FORMAT.Item("cform"))
                End If
                If FORMAT.TryGetValue("colors", Nothing) Then
                    DirectCast(Stampa, CEditorStampa).row10.Properties.Value = NT.COLORE(CInt(FORMAT.Item("colors")))
                End If
                If FORMAT.TryGetValue("color1", Nothing) Then
                    DirectCast(Stampa, CEditorStampa).row11.Properties.Value = NT.COLORE(CInt(FORMAT.Item("color1")))
                End If
                If FORMAT.TryGetValue("color2", Nothing) Then
                    DirectCast(Stampa, CEditorStampa).row12.Properties.Value = NT.COLORE(CInt(FORMAT.Item("color2")))
                End If


                Stampa.Visualizzabile = f.RigaSelezionata.Item("displayable")

                Stampa.StringheSQL = New List(Of Dictionary(Of String, Object))

                ' Queries from "sql_list" get no "formatter" key here, unlike the WINDOWS path.
                For Each SQ As JObject In RIS.Item("sql_list")
                    Dim s As New Dictionary(Of String, Object)
                    s.Add("copy", SQ.Item("copy"))
                    s.Add("id", SQ.Item("id").ToObject(Of Integer))
                    s.Add("tablename", SQ.Item("tablename").ToString)
                    s.Add("stringasql", SQ.Item("stringasql").ToString)
                    Stampa.StringheSQL.Add(s)
                Next

                CaricaCampi(Stampa, errore)

                Stampa.PaginaTAB = ContenitoreTAB.TabPages.Add
                Stampa.PaginaTAB.Text = Stampa.NomeStampa & " (" & Stampa.NomeTabellaPadre & ")"
                Stampa.DockC = DockStyle.Fill
                Stampa.PaginaTAB.Controls.Add(Stampa)
                ContenitoreTAB.SelectedTabPage = Stampa.PaginaTAB

                If TypeOf Stampa Is CEditorStampa Then
                    DirectCast(Stampa, CEditorStampa).AggiornaFormatoPagina()
                    Dim CONUME As Integer = 0

                    ' Each HTML string in "blocks" is loaded into the block at the same position;
                    ' the first failed conversion returns False with the error from
                    ' ConvertiHtmlInTesto, leaving the tab already open.
                    For Each B1 As JValue In BLOCKS
                        If CONUME <= CType(Stampa, CEditorStampa).Blocchi.Count - 1 Then
                            If ConvertiHtmlInTesto(CType(Stampa, CEditorStampa).Blocchi(CONUME).Testo, B1.ToString, errore) = False Then
                                Return False
                            End If
                            CONUME += 1
                        End If
                    Next

                End If

            End If

            ' The print menu is shown whenever the method gets past the dialog without an
            ' exception, including when both JSON columns were empty and no tab was opened.
            VisualizzaMenuStampa = True


        Catch ex As Exception

            ' The exception message is kept and the step counter appended to the code to show how
            ' far loading went.
            errore.CodiceErrore = "E224 (" & PASSAGGIO.ToString & ")"
            errore.MessaggioErrore = ex.Message
            Return False

        End Try

        Return True

    End Function

    ''' <summary>
    ''' Loads HTML from PreparaBloccoHTML into a text control and turns each field anchor back into
    ''' a TextField. Each distinct anchor is first swapped for a token "*£n£*" so the HTML loader
    ''' doesn't alter it, then each token is located in the loaded text and replaced by a field
    ''' built from the anchor's JSON.
    ''' </summary>
    Private Function ConvertiHtmlInTesto(ByRef Testo As TextControl, ByVal Stringa As String, ByRef errore As CErrore) As Boolean

        errore.Reset()

        Try

            Dim tablelabels As New List(Of String)
            Dim dizionario As New Dictionary(Of String, String)

            ' Matches an href attribute with quoted or unquoted value; the whole match, like href
            ' ="{...}", is used to rebuild the anchor text exactly as PreparaBloccoHTML wrote it,
            ' space included.
            Dim pattern As String = "href\s*=\s*(?:[""'](?<1>[^""']*)[""']|(?<1>\S+))"
            Dim oregex As New System.Text.RegularExpressions.Regex(pattern)

            Dim objekt As Integer = 1

            Dim ollableMatches As MatchCollection = oregex.Matches(Stringa)
            For Each onMatch As Match In ollableMatches

                Dim valor As String = "<a " & onMatch.Value & "></a>"
                ' Duplicate anchors get a single token, so one token may stand for several fields
                ' with the same JSON name.
                If Not tablelabels.Contains(valor) Then
                    tablelabels.Add(valor)
                    dizionario.Add("*£" + objekt.ToString + "£*", "<a " & onMatch.Value & "></a>")
                    objekt = objekt + 1
                End If

            Next

            Dim keys As List(Of String) = New List(Of String)(dizionario.Keys)

            For Each k As String In keys

                Stringa = Replace(Stringa, dizionario.Item(k), k)

            Next

            ' The string is encoded as UTF-16 bytes before loading as HTML.
            Dim ByteArray() As Byte = System.Text.Encoding.Unicode.GetBytes(Stringa)

            Testo.Load(ByteArray, TXTextControl.BinaryStreamType.HTMLFormat)

            Dim FindALL As Boolean = False

            ' Recovers the JSON from each anchor: &quot; becomes a double quote, then the four
            ' opening forms and the closing quote-plus-</a> are stripped. Example: <a href
            ' ="{&quot;NC&quot;:&quot;x&quot;}"></a> becomes {"NC":"x"}.
            For Each k As String In keys
                Stringa = Replace(dizionario.Item(k), "&quot;", Chr(34))
                Stringa = Replace(Stringa, "<a href=" & Chr(34), "")
                Stringa = Replace(Stringa, "<a href=", "")
                Stringa = Replace(Stringa, "<a href =" & Chr(34), "")
                Stringa = Replace(Stringa, "<a href =", "")
                Stringa = Replace(Stringa, Chr(34) & "></a>", "")
                Dim NC As Dictionary(Of String, Object) = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(Stringa)
                FindALL = True
                Do While FindALL = True
                    FindALL = False
                    ' Find searches from position 0 each time; after a hit the token is selected,
                    ' cleared and a field inserted, so the next search finds the next copy, and
                    ' the loop ends when Find returns -1.
                    Dim inde As Integer = Testo.Find(k, 0, TXTextControl.FindOptions.NoMessageBox)
                    If inde <> -1 Then
                        Testo.Select(inde, Len(k))
                        Dim CP As New TextField
                        ' The field text is the "NC" value, a name without "NC" throws and ends
                        ' the method with E224B; Editable False, DoubledInputPosition and
                        ' ShowActivated match the settings used when fields are first inserted.
                        CP.Text = NC.Item("NC")
                        CP.Name = JsonConvert.SerializeObject(NC)
                        Testo.Selection.Text = ""
                        CP.Editable = False
                        CP.DoubledInputPosition = True
                        CP.ShowActivated = True
                        Testo.TextFields.Add(CP)
                        FindALL = True
                    End If
                Loop
            Next


        Catch ex As Exception

            errore.CodiceErrore = "E224B"
            errore.MessaggioErrore = ex.Message
            Return False

        End Try

        Return True


    End Function

    ''' <summary>
    ''' Save-as: asks for a name, clears GGUID so SalvaStampa inserts a new so_prints row, and
    ''' leaves the original row unchanged; an empty answer does nothing.
    ''' </summary>
    Private Sub BarButtonItem4_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles BarButtonItem4.ItemClick

        Dim NN = NT.CINPUT(NT.TR("PRINTNAME"))
        If NN <> "" Then
            Dim StampaSelezionata As IEditorStampa = ContenitoreTAB.SelectedTabPage.Controls(0)
            StampaSelezionata.NomeStampa = NN
            StampaSelezionata.GGUID = ""
            StampaSelezionata.PaginaTAB.Text = StampaSelezionata.NomeStampa & " (" & StampaSelezionata.NomeTabellaPadre & ")"
            If SalvaStampa(StampaSelezionata, Errore) = False Then
                FM.VisualizzaErrore(Errore.MessaggioErrore)
                Exit Sub
            End If
            If IsNothing(FM.PaginaOpzioni) = False Then
                FM.PaginaOpzioni.VotoRicaricaNodiPermessi = True
            End If
            FM.VisualizzaConferma(NT.TR("PRINTSAVECORRECT"))
        End If

    End Sub

    ''' <summary>
    ''' Removing the last tab hides the print menu and the tab container.
    ''' </summary>
    Private Sub BarButtonItem5_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles BarButtonItem5.ItemClick
        Dim StampaSelezionata As IEditorStampa = ContenitoreTAB.SelectedTabPage.Controls(0)
        ContenitoreTAB.TabPages.Remove(StampaSelezionata.PaginaTAB)
        If ContenitoreTAB.TabPages.Count = 0 Then
            VisualizzaMenuStampa = False
            ContenitoreTAB.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Asks for confirmation, deletes the so_prints row only when the print was saved (non-empty
    ''' GGUID), then closes its tab; an unsaved print is just closed. A failed delete keeps the tab
    ''' open.
    ''' </summary>
    Private Sub BarButtonItem6_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles BarButtonItem6.ItemClick
        Dim crisp = NT.CBOX(NT.TR("DELETECURRENTROW"), FMessaggio.TipoPulsanti.SINO, FMessaggio.TipoIcona.Domanda, "OK")
        If crisp = FMessaggio.TipoMessaggio.No Then
            Exit Sub
        End If
        Dim StampaSelezionata As IEditorStampa = ContenitoreTAB.SelectedTabPage.Controls(0)
        If StampaSelezionata.GGUID <> "" Then
            If DB.EliminaDefinitivamenteLight(NT.Sistema, "so_prints", StampaSelezionata.GGUID, Errore) = False Then
                FM.VisualizzaErrore(Errore.MessaggioErrore)
                Exit Sub
            End If
        End If
        If IsNothing(FM.PaginaOpzioni) = False Then
            FM.PaginaOpzioni.VotoRicaricaNodiPermessi = True
        End If
        ContenitoreTAB.TabPages.Remove(StampaSelezionata.PaginaTAB)
        If ContenitoreTAB.TabPages.Count = 0 Then
            VisualizzaMenuStampa = False
        End If
    End Sub

    ''' <summary>
    ''' Renames only in memory, changing NomeStampa, TitoloStampa and the caption; the database row
    ''' changes at the next save.
    ''' </summary>
    Private Sub BarButtonItem7_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles BarButtonItem7.ItemClick
        Dim StampaSelezionata As IEditorStampa = ContenitoreTAB.SelectedTabPage.Controls(0)
        Dim NN = NT.CINPUT(NT.TR("PRINTNAME"), StampaSelezionata.NomeStampa)
        If NN <> "" Then
            StampaSelezionata.NomeStampa = NN
            StampaSelezionata.TitoloStampa = NN
            StampaSelezionata.PaginaTAB.Text = StampaSelezionata.NomeStampa & " (" & StampaSelezionata.NomeTabellaPadre & ")"
        End If
    End Sub

    ''' <summary>
    ''' The SQL dialog edits the editor's own StringheSQL list; the field selector is rebuilt from
    ''' it afterwards whether or not anything changed.
    ''' </summary>
    Private Sub BarButtonItem8_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles BarButtonItem8.ItemClick
        Dim StampaSelezionata As IEditorStampa = ContenitoreTAB.SelectedTabPage.Controls(0)
        Dim DDD As New FSQLStampa
        DDD.Editor = StampaSelezionata
        DDD.StringheSQL = StampaSelezionata.StringheSQL
        DDD.ShowDialog()
        If CaricaCampi(StampaSelezionata, Errore) = False Then
            FM.VisualizzaErrore(Errore.MessaggioErrore)
        End If
    End Sub

    ''' <summary>
    ''' Opens the DevExpress report designer on a new empty XtraReport with the property grid and
    ''' report explorer panels.
    ''' </summary>
    Private Sub BarButtonItem9_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles BarButtonItem9.ItemClick
        Dim Designer As New DevExpress.XtraReports.UI.ReportDesignTool(New DevExpress.XtraReports.UI.XtraReport())
        Designer.ShowDesignerDialog(BarAndDockingController1.LookAndFeel, DevExpress.XtraReports.UserDesigner.DesignDockPanelType.PropertyGrid Or DevExpress.XtraReports.UserDesigner.DesignDockPanelType.ReportExplorer)
    End Sub

    ''' <summary>
    ''' Previews the current editor against real data: generates the file without saving, takes the
    ''' first non-deleted record of the first query's table as key, and shows the result of
    ''' CStampa.Stampa in a preview window.
    ''' </summary>
    Private Sub BarButtonItem10_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles BarButtonItem10.ItemClick
        Dim Report As IEditorStampa = ContenitoreTAB.SelectedTabPage.Controls(0)

        Dim FILESTAMPA As Dictionary(Of String, Object) = GeneraFileStampa(Report, Errore)
        If IsNothing(FILESTAMPA) Then
            FM.VisualizzaErrore(Errore.MessaggioErrore)
            Exit Sub
        End If
        Dim FILEWIN As Dictionary(Of String, Object) = FILESTAMPA("WINDOWS")
        ' Serializing and deserializing the WINDOWS part turns nested dictionaries and lists into
        ' JObject and JArray, the same shapes CStampa would receive from a stored printwindows
        ' value.
        FILEWIN = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(JsonConvert.SerializeObject(FILEWIN))

        ' PK stays empty when the table has no row with eli=0, and that empty key is still passed
        ' to CStampa.Stampa.
        Dim DectTable As DataTable = NT.Sistema.Tabella("SELECT gguid FROM " & Report.StringheSQL(0).Item("tablename") & " WHERE eli=0")

        Dim PK As String = ""

        If DectTable.Rows.Count > 0 Then
            PK = DectTable.Rows(0).Item("gguid")
        End If

        Dim C As New CStampa

        Dim CError As New Dictionary(Of String, Object)

        Dim TEX As TextControl = C.Stampa(NT.Sistema, FILEWIN, Report.StringheSQL(0).Item("tablename"), PK, CError, True, Errore)

        If IsNothing(TEX) Then
            FM.VisualizzaErrore(Errore.MessaggioErrore)
            Exit Sub
        End If

        Dim MIO_ANTEPRIMA As New FAnteprimaStampa

        ' LabelControl1.Text is set twice; the second assignment leaves it empty.
        MIO_ANTEPRIMA.LabelControl1.Text = NT.TR("PRINTPREVIEW")
        MIO_ANTEPRIMA.Edita = False
        MIO_ANTEPRIMA.LabelControl1.Text = ""

        ' The window is shown before Testo is assigned.
        MIO_ANTEPRIMA.Show()
        MIO_ANTEPRIMA.Testo = TEX

    End Sub

    ''' <summary>
    ''' Exports the current print as a package file: it must already have a GGUID, is saved again,
    ''' then its so_prints row is wrapped in a sync payload, written to a temporary text file and
    ''' zipped with a password into the file the user chose.
    ''' </summary>
    Private Sub BarButtonItem11_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles BarButtonItem11.ItemClick

        Dim StampaSelezionata As IEditorStampa = ContenitoreTAB.SelectedTabPage.Controls(0)

        If StampaSelezionata.GGUID = "" Then
            FM.VisualizzaErrore(NT.TR(""))
            Exit Sub
        End If

        If SalvaStampa(StampaSelezionata, Errore) = False Then
            FM.VisualizzaErrore(Errore.MessaggioErrore)
            Exit Sub
        End If

        Dim ritor As DialogResult
        Dim SaveFileDialog As New SaveFileDialog

        ' The filter text comes from NT.TR("FILETYPE2") with "*n*" replaced by
        ' EstensionePacchetto, and the default file name is the print name passed through
        ' NT.RimpiazzaCaratteriVietati plus that extension.
        SaveFileDialog.Filter = Replace(NT.TR("FILETYPE2"), "*n*", EstensionePacchetto)
        SaveFileDialog.Title = NT.TR("SELECTFILENAME")
        SaveFileDialog.CheckPathExists = True
        SaveFileDialog.FileName = NT.RimpiazzaCaratteriVietati(StampaSelezionata.NomeStampa) & "." & EstensionePacchetto

        ritor = SaveFileDialog.ShowDialog()
        If SaveFileDialog.FileName = "" Or Not ritor = DialogResult.OK Then
            Exit Sub
        End If

        Dim sync_temp As Dictionary(Of String, Object)

        sync_temp = New Dictionary(Of String, Object)
        Dim sync_temp_ssync As New Dictionary(Of String, Object)
        ' The payload holds a "data" dictionary (SSEED, TEMPLATE 0, SEED) and a "sync_box" list
        ' with the so_prints row as produced by CSincro.Estrai_RigheXSynBOX.
        sync_temp_ssync.Add("SSEED", SuperSEME)
        sync_temp_ssync.Add("TEMPLATE", 0)
        sync_temp_ssync.Add("SEED", NT.Sistema.Seme)
        sync_temp.Add("data", sync_temp_ssync)

        Dim MIO_S As New CSincro
        Dim DTAP As DataTable = NT.Sistema.Tabella("SELECT * FROM so_prints WHERE gguid='" & StampaSelezionata.GGUID & "'")
        Dim rigXXX As List(Of Object) = MIO_S.Estrai_RigheXSynBOX(NT.Sistema, DTAP, "so_prints", Errore, Nothing, Nothing)
        If IsNothing(rigXXX) Then
            FM.VisualizzaErrore(Errore.MessaggioErrore)
            Exit Sub
        End If

        sync_temp.Add("sync_box", rigXXX)

        Dim json As String = JsonConvert.SerializeObject(sync_temp)

        ' estrazione.txt under NT.PercorsoTemp is deleted first, then written with the JSON, and
        ' added to the zip root.
        If IO.File.Exists(NT.PercorsoTemp & "estrazione.txt") = True Then
            IO.File.Delete(NT.PercorsoTemp & "estrazione.txt")
        End If
        IO.File.WriteAllText(NT.PercorsoTemp & "estrazione.txt", json)

        Using zip As ZipFile = New ZipFile()
            zip.AddFile(NT.PercorsoTemp & "estrazione.txt", "")
            zip.Password = "<zip-password>"
            zip.Save(SaveFileDialog.FileName)
        End Using

        FM.VisualizzaConferma(NT.TR("EXPORTSUCCESS"))

    End Sub

    ''' <summary>
    ''' Duplicates the selected editor onto a table the user picks; the menu is shown only when a
    ''' copy was created.
    ''' </summary>
    Private Sub BarButtonItem12_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles BarButtonItem12.ItemClick
        Dim StampaSelezionata As IEditorStampa = ContenitoreTAB.SelectedTabPage.Controls(0)
        Dim NuovaStampa = DuplicaStampa(StampaSelezionata)
        If IsNothing(NuovaStampa) = False Then
            VisualizzaMenuStampa = True
        End If
    End Sub

    ''' <summary>
    ''' Same as the new-print handler, but creates a label editor.
    ''' </summary>
    Private Sub BarButtonItem13_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles BarButtonItem13.ItemClick
        Dim NuovaStampa = CType(AggiungiStampa(True), CEditorEtichetta)
        If IsNothing(NuovaStampa) = False Then
            VisualizzaMenuStampa = True
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the field selector of an editor from its StringheSQL: for each query it adds an
    ''' "ind" pseudo-field and every non-deleted so_fields row of the query's table, each tagged
    ''' with the query id. Returns False with code E220 if any step throws.
    ''' </summary>
    Public Function CaricaCampi(ByVal scp As IEditorStampa, ByRef errore As CErrore) As Boolean

        errore.Reset()

        Try

            ' The selector is cleared first and ApplicaTabella runs only after all rows were
            ' added, so a failure partway leaves rows added but not applied.
            scp.SelettoreCampo.ResettaTabella()

            For Each RS As Dictionary(Of String, Object) In scp.StringheSQL

                Dim DTCampi As DataTable = NT.Sistema.Tabella("SELECT * FROM so_fields WHERE tablename='" & NT.CONVAP(CStr(RS.Item("tablename"))) & "' AND eli=0")
                ' Each row is added with an array of four values: the bracketed field name, 0, the
                ' CDati.CCampo and the query id; the id is what InserisciCampo receives later as
                ' IDSql.
                Dim CCI As New CDati.CCampo("ind", RS.Item("tablename"), CDati.TipoCampo.NumeroIntero)
                CCI.EtichettaCampo = "ind"
                scp.SelettoreCampo.AggiungiRiga(RS.Item("tablename"), "ind", {"[ind]", 0, CCI, RS.Item("id")})


                ' Table names are compared through NT.CONVAP; a table with no so_fields rows still
                ' gets its "ind" entry.
                For Each RRow As DataRow In DTCampi.Rows
                    scp.SelettoreCampo.AggiungiRiga(RS.Item("tablename"), RRow.Item("fieldname"), {"[" & RRow.Item("fieldname") & "]", 0, DB.CreaCCampo(RRow), RS.Item("id")})
                Next

            Next

            scp.SelettoreCampo.ApplicaTabella()

        Catch ex As Exception
            errore.CodiceErrore = "E220"
            errore.MessaggioErrore = ex.Message
            Return False
        End Try

        Return True

    End Function


    ''' <summary>
    ''' Builds and shows the context menu of a text control at the mouse position; Tipo chooses
    ''' which sections follow the common items. Every item's Tag is an array starting with a command
    ''' string, the text control and the field under the caret (Nothing when there is none), which
    ''' PremoBottonePOP reads back. Exceptions are swallowed so a failing menu simply does not
    ''' appear.
    ''' </summary>
    Public Sub ImpostaMenuPOP(ByVal Testo As TextControl, ByVal Tipo As TipoPop, ByVal Oggetto As Object)

        Try

            'TEXTFIELD
            Dim NC As TextField = Testo.TextFields.GetItem
            ' The menu is reset before items are added; cut, copy, paste, HTML view and clear-all
            ' are added for every Tipo.
            FM.ResettaPopMenu()
            Dim BRT As BarItem = FM.AggiungiVocePopMenu(NT.TR("CUT"), {"TAGLIA", Testo, NC}, My.Resources.scissors32, True)
            AddHandler BRT.ItemClick, AddressOf PremoBottonePOP
            BRT = FM.AggiungiVocePopMenu(NT.TR("COPY"), {"COPIA", Testo, NC}, My.Resources.copy232, True)
            AddHandler BRT.ItemClick, AddressOf PremoBottonePOP
            BRT = FM.AggiungiVocePopMenu(NT.TR("PASTE"), {"INCOLLA", Testo, NC}, My.Resources.paste32, True)
            AddHandler BRT.ItemClick, AddressOf PremoBottonePOP
            BRT = FM.AggiungiVocePopMenu(NT.TR("HTML"), {"HTML", Testo, NC}, My.Resources.world32, True)
            AddHandler BRT.ItemClick, AddressOf PremoBottonePOP
            BRT = FM.AggiungiVocePopMenu(NT.TR("DELETE"), {"CANCELLATUTTO", Testo, NC}, My.Resources.cancel32, True)
            AddHandler BRT.ItemClick, AddressOf PremoBottonePOP

            ' Field items only appear when the caret is on a text field: field format is offered
            ' unless the "NC" value starts with "$" or "<", which excludes the special fields such
            ' as page and date, and delete is always offered.
            If IsNothing(NC) = False Then

                Dim OGG As Dictionary(Of String, Object) = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(NC.Name)
                If IsNothing(OGG) = False Then
                    If Mid(OGG.Item("NC").ToString, 1, 1) <> "$" And Mid(OGG.Item("NC").ToString, 1, 1) <> "<" Then
                        BRT = FM.AggiungiVocePopMenu(NT.TR("FIELDPFORMAT"), {"FORMATOCAMPO", Testo, NC}, My.Resources.field_edit32, True)
                        AddHandler BRT.ItemClick, AddressOf PremoBottonePOP
                    End If
                End If

                BRT = FM.AggiungiVocePopMenu(NT.TR("FIELDPDELETE"), {"ELIMINACAMPO", Testo, NC}, My.Resources.delete_registry32, True)
                AddHandler BRT.ItemClick, AddressOf PremoBottonePOP
            End If

            ' Normale adds character and paragraph formatting and an INSERT submenu with table,
            ' image, barcode and a special-fields submenu; Frame matches no branch and keeps only
            ' the common and field items.
            If Tipo = TipoPop.Normale Then
                BRT = FM.AggiungiVocePopMenu(NT.TR("CHARPFORMAT"), {"CARATTERE", Testo, NC}, My.Resources.alphabet_latin32, True)
                AddHandler BRT.ItemClick, AddressOf PremoBottonePOP
                BRT = FM.AggiungiVocePopMenu(NT.TR("PARAGPFORMAT"), {"PARAGRAFO", Testo, NC}, My.Resources.align_justify32, True)
                AddHandler BRT.ItemClick, AddressOf PremoBottonePOP

                'TABELLA
                Dim LIS_SATR As New List(Of BarItem)

                BRT = FM.AggiungiVocePopMenu(NT.TR("TABLE"), {"INSTABELLA", Testo, NC}, My.Resources.table32, False)
                AddHandler BRT.ItemClick, AddressOf PremoBottonePOP
                LIS_SATR.Add(BRT)

                BRT = FM.AggiungiVocePopMenu(NT.TR("IMAGE"), {"INSIMMAGINE", Testo, NC}, My.Resources.field_image32, False)
                AddHandler BRT.ItemClick, AddressOf PremoBottonePOP
                LIS_SATR.Add(BRT)

                BRT = FM.AggiungiVocePopMenu(NT.TR("BARCODE"), {"INSBARCODE", Testo, NC}, My.Resources.barcode32, False)
                AddHandler BRT.ItemClick, AddressOf PremoBottonePOP
                LIS_SATR.Add(BRT)

                Dim LIS_BRT_SS As List(Of BarItem) = New List(Of BarItem)

                BRT = FM.AggiungiVocePopMenu(NT.TR("CURRENTPAGE"), {"INSPAGCOR", Testo, NC}, My.Resources.field_binary32, False)
                AddHandler BRT.ItemClick, AddressOf PremoBottonePOP
                LIS_BRT_SS.Add(BRT)

                BRT = FM.AggiungiVocePopMenu(NT.TR("TOTALPAGE"), {"INSPAGTOT", Testo, NC}, My.Resources.field_number32, False)
                AddHandler BRT.ItemClick, AddressOf PremoBottonePOP
                LIS_BRT_SS.Add(BRT)

                BRT = FM.AggiungiVocePopMenu(NT.TR("CURRENTDATE"), {"INSDATA", Testo, NC}, My.Resources.field_date32, False)
                AddHandler BRT.ItemClick, AddressOf PremoBottonePOP
                LIS_BRT_SS.Add(BRT)

                BRT = FM.AggiungiVocePopMenu(NT.TR("CURRENTHOUR"), {"INSORA", Testo, NC}, My.Resources.field_date32, False)
                AddHandler BRT.ItemClick, AddressOf PremoBottonePOP
                LIS_BRT_SS.Add(BRT)

                BRT = FM.AggiungiVocePopMenu(NT.TR("CURRENTDATEH"), {"INSDATAORA", Testo, NC}, My.Resources.field_date32, False)
                AddHandler BRT.ItemClick, AddressOf PremoBottonePOP
                LIS_BRT_SS.Add(BRT)

                Dim ITEMC = FM.AggiungiMenuPopMenu(NT.TR("FIELDSPECIAL"), My.Resources.field_star32, LIS_BRT_SS, False)
                LIS_SATR.Add(ITEMC)


                FM.AggiungiMenuPopMenu(NT.TR("INSERT"), My.Resources.arrow_down32, LIS_SATR, True)

            End If

            'IMMAGINE
            If Tipo = TipoPop.CodiceBarre Then
                ' For barcodes and images Oggetto is added as the fourth Tag element, which the
                ' barcode-format and image-parameters commands read.
                BRT = FM.AggiungiVocePopMenu(NT.TR("BARCODEFORMAT"), {"FORMATOBARCODE", Testo, NC, Oggetto}, My.Resources.barcode_edit32, True)
                AddHandler BRT.ItemClick, AddressOf PremoBottonePOP
            End If

            If Tipo = TipoPop.Immagine Then
                BRT = FM.AggiungiVocePopMenu(NT.TR("IMAGEPFORMAT"), {"FORMATOIMMAGINE", Testo, NC, Oggetto}, My.Resources.field_image_edit32, True)
                AddHandler BRT.ItemClick, AddressOf PremoBottonePOP
                ' Field-format and parameter items for an image need a non-empty name; the
                ' field-format Tag places Oggetto second, where FORMATOCAMPOIM reads it.
                If Oggetto.name <> "" Then
                    Dim OGG As Dictionary(Of String, Object) = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(Oggetto.Name)
                    If IsNothing(OGG) = False Then
                        If Mid(OGG.Item("NC").ToString, 1, 1) <> "$" And Mid(OGG.Item("NC").ToString, 1, 1) <> "<" Then
                            BRT = FM.AggiungiVocePopMenu(NT.TR("FIELDPFORMAT"), {"FORMATOCAMPOIM", Testo, Oggetto}, My.Resources.field_edit32, True)
                            AddHandler BRT.ItemClick, AddressOf PremoBottonePOP
                        End If
                    End If
                    BRT = FM.AggiungiVocePopMenu(NT.TR("PARAMETERS"), {"PARAMETRIIMMAGINE", Testo, NC, Oggetto}, My.Resources.equipment32, True)
                    AddHandler BRT.ItemClick, AddressOf PremoBottonePOP
                End If

            End If

            ' Tabella adds formatting, column and cell width, merge/split items gated by what the
            ' current table allows, a DELETE submenu and an INSERT submenu with row and column
            ' placement.
            If Tipo = TipoPop.Tabella Then
                BRT = FM.AggiungiVocePopMenu(NT.TR("CHARPFORMAT"), {"CARATTERE", Testo, NC}, My.Resources.alphabet_latin32, True)
                AddHandler BRT.ItemClick, AddressOf PremoBottonePOP
                BRT = FM.AggiungiVocePopMenu(NT.TR("PARAGPFORMAT"), {"PARAGRAFO", Testo, NC}, My.Resources.align_justify32, True)
                AddHandler BRT.ItemClick, AddressOf PremoBottonePOP
                BRT = FM.AggiungiVocePopMenu(NT.TR("TABLEPFORMAT"), {"FORMATOTABELLA", Testo, NC}, My.Resources.table_edit32, True)
                AddHandler BRT.ItemClick, AddressOf PremoBottonePOP
                BRT = FM.AggiungiVocePopMenu(NT.TR("COLUMNPWIDTH"), {"LARGHEZZACOLONNA", Testo, NC}, My.Resources.column_edit32, True)
                AddHandler BRT.ItemClick, AddressOf PremoBottonePOP
                BRT = FM.AggiungiVocePopMenu(NT.TR("CELLPWIDTH"), {"LARGHEZZACELLA", Testo, NC}, My.Resources.larghezzac32, True)
                AddHandler BRT.ItemClick, AddressOf PremoBottonePOP


                Dim CTABLE As TXTextControl.Table = Testo.Tables.GetItem
                If IsNothing(CTABLE) = False Then
                    If CTABLE.CanMergeCells Then
                        BRT = FM.AggiungiVocePopMenu(NT.TR("MERGECELL"), {"UNISCICELLE", Testo, NC}, My.Resources.merge_columns32, True)
                        AddHandler BRT.ItemClick, AddressOf PremoBottonePOP
                    End If
                    If CTABLE.CanSplitCells Then
                        BRT = FM.AggiungiVocePopMenu(NT.TR("DIVIDECELL"), {"DIVIDICELLE", Testo, NC}, My.Resources.split_cells32, True)
                        AddHandler BRT.ItemClick, AddressOf PremoBottonePOP
                    End If
                    If CTABLE.CanSplit Then
                        BRT = FM.AggiungiVocePopMenu(NT.TR("DIVIDETABLE"), {"DIVIDITABELLA", Testo, NC}, My.Resources.split_table32, True)
                        AddHandler BRT.ItemClick, AddressOf PremoBottonePOP
                    End If
                End If

                Dim LIS_BRT_SUB As List(Of BarItem) = New List(Of BarItem)
                BRT = FM.AggiungiVocePopMenu(NT.TR("TABLE"), {"ELIMINATABELLA", Testo, NC}, My.Resources.table_close32, False)
                AddHandler BRT.ItemClick, AddressOf PremoBottonePOP
                LIS_BRT_SUB.Add(BRT)
                BRT = FM.AggiungiVocePopMenu(NT.TR("ROW"), {"ELIMINARIGA", Testo, NC}, My.Resources.row_close32, False)
                AddHandler BRT.ItemClick, AddressOf PremoBottonePOP
                LIS_BRT_SUB.Add(BRT)
                BRT = FM.AggiungiVocePopMenu(NT.TR("COLUMN"), {"ELIMINACOLONNA", Testo, NC}, My.Resources.column_close32, False)
                AddHandler BRT.ItemClick, AddressOf PremoBottonePOP
                LIS_BRT_SUB.Add(BRT)
                BRT = FM.AggiungiVocePopMenu(NT.TR("CELL"), {"ELIMINACELLA", Testo, NC}, My.Resources.field_close32, False)
                AddHandler BRT.ItemClick, AddressOf PremoBottonePOP
                LIS_BRT_SUB.Add(BRT)
                FM.AggiungiMenuPopMenu(NT.TR("DELETE"), My.Resources.close32, LIS_BRT_SUB, True)

                Dim LIS_SATR As New List(Of BarItem)

                BRT = FM.AggiungiVocePopMenu(NT.TR("TABLE"), {"INSTABELLA", Testo, NC}, My.Resources.insert_table32, False)
                AddHandler BRT.ItemClick, AddressOf PremoBottonePOP
                LIS_SATR.Add(BRT)

                BRT = FM.AggiungiVocePopMenu(NT.TR("IMAGE"), {"INSIMMAGINE", Testo, NC}, My.Resources.insert_image32, False)
                AddHandler BRT.ItemClick, AddressOf PremoBottonePOP
                LIS_SATR.Add(BRT)

                BRT = FM.AggiungiVocePopMenu(NT.TR("BARCODE"), {"INSBARCODE", Testo, NC}, My.Resources.barcode32, False)
                AddHandler BRT.ItemClick, AddressOf PremoBottonePOP
                LIS_SATR.Add(BRT)

                Dim LIS_BRT_SUB_R As List(Of BarItem) = New List(Of BarItem)
                BRT = FM.AggiungiVocePopMenu(NT.TR("BEFORE"), {"INSERISCIRIGAPRIMA", Testo, NC}, My.Resources.row_up32, False)
                AddHandler BRT.ItemClick, AddressOf PremoBottonePOP
                LIS_BRT_SUB_R.Add(BRT)
                BRT = FM.AggiungiVocePopMenu(NT.TR("AFTER"), {"INSERISCIRIGADOPO", Testo, NC}, My.Resources.row_down32, False)
                AddHandler BRT.ItemClick, AddressOf PremoBottonePOP
                LIS_BRT_SUB_R.Add(BRT)
                Dim ITEMA = FM.AggiungiMenuPopMenu(NT.TR("ROW"), My.Resources.add_row32, LIS_BRT_SUB_R, False)
                LIS_SATR.Add(ITEMA)

                Dim LIS_BRT_SUB_sssxs As List(Of BarItem) = New List(Of BarItem)
                BRT = FM.AggiungiVocePopMenu(NT.TR("BEFORE"), {"INSERISCICOLONNAPRIMA", Testo, NC}, My.Resources.column_up32, False)
                AddHandler BRT.ItemClick, AddressOf PremoBottonePOP
                LIS_BRT_SUB_sssxs.Add(BRT)
                BRT = FM.AggiungiVocePopMenu(NT.TR("AFTER"), {"INSERISCICOLONNADOPO", Testo, NC}, My.Resources.column_down32, False)
                AddHandler BRT.ItemClick, AddressOf PremoBottonePOP
                LIS_BRT_SUB_sssxs.Add(BRT)
                Dim ITEMs = FM.AggiungiMenuPopMenu(NT.TR("COLUMN"), My.Resources.add_column32, LIS_BRT_SUB_sssxs, False)
                LIS_SATR.Add(ITEMs)

                'CAMPI
                Dim LIS_BRT_SUB_CP As List(Of BarItem) = New List(Of BarItem)
                BRT = FM.AggiungiVocePopMenu(NT.TR("CURRENTPAGE"), {"INSPAGCOR", Testo, NC}, My.Resources.field_binary32, False)
                AddHandler BRT.ItemClick, AddressOf PremoBottonePOP
                LIS_BRT_SUB_CP.Add(BRT)
                BRT = FM.AggiungiVocePopMenu(NT.TR("TOTALPAGE"), {"INSPAGTOT", Testo, NC}, My.Resources.field_number32, False)
                AddHandler BRT.ItemClick, AddressOf PremoBottonePOP
                LIS_BRT_SUB_CP.Add(BRT)
                BRT = FM.AggiungiVocePopMenu(NT.TR("CURRENTDATE"), {"INSDATA", Testo, NC}, My.Resources.field_date32, False)
                AddHandler BRT.ItemClick, AddressOf PremoBottonePOP
                LIS_BRT_SUB_CP.Add(BRT)
                BRT = FM.AggiungiVocePopMenu(NT.TR("CURRENTHOUR"), {"INSORA", Testo, NC}, My.Resources.field_date32, False)
                AddHandler BRT.ItemClick, AddressOf PremoBottonePOP
                LIS_BRT_SUB_CP.Add(BRT)
                BRT = FM.AggiungiVocePopMenu(NT.TR("CURRENTDATEH"), {"INSDATAORA", Testo, NC}, My.Resources.field_date32, False)
                AddHandler BRT.ItemClick, AddressOf PremoBottonePOP
                LIS_BRT_SUB_CP.Add(BRT)
                Dim ITEMd = FM.AggiungiMenuPopMenu(NT.TR("FIELDSPECIAL"), My.Resources.field_star32, LIS_BRT_SUB_CP, False)
                LIS_SATR.Add(ITEMd)

                FM.AggiungiMenuPopMenu(NT.TR("INSERT"), My.Resources.arrow_down32, LIS_SATR, True)

            End If


            ' The popup is shown only when at least one item was collected.
            If FM.BottoniMenuPop.Count > 0 Then
                FM.PM.AddItems(FM.BottoniMenuPop.ToArray)
                FM.PM.ShowPopup(MousePosition)
            End If

        Catch ex As Exception

        End Try


    End Sub

    ''' <summary>
    ''' Runs the context-menu command stored in Tag(0) of the clicked item on the text control in
    ''' Tag(1). Exceptions from any command are passed to FM.VisualizzaErrore.
    ''' </summary>
    Sub PremoBottonePOP(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs)

        Dim TEXTT As TextControl = e.Item.Tag(1)

        Try
            Dim tipo As Object = e.Item.Tag(0)

            ' Clearing the whole text asks for confirmation first; a No answer leaves the text
            ' untouched.
            If tipo = "CANCELLATUTTO" Then
                If NT.CBOX(NT.TR("ELIMINATES?"), FMessaggio.TipoPulsanti.SINO, FMessaggio.TipoIcona.Domanda, "OK") = FMessaggio.TipoMessaggio.No Then
                    Exit Sub
                End If
                TEXTT.ResetContents()

            ElseIf tipo = "HTML" Then
                ' Saves the text as HTML to html.txt under NT.PercorsoTemp and opens that file
                ' with Process.Start, letting the system handler for .txt show it.
                Dim lstringa As String = ""
                TEXTT.Save(lstringa, TXTextControl.StringStreamType.HTMLFormat)
                IO.File.WriteAllText(NT.PercorsoTemp & "html.txt", lstringa)
                Process.Start(NT.PercorsoTemp & "html.txt")

            ElseIf tipo = "PARAMETRIIMMAGINE" Then

                ' Reads any stored "W" and "H" from the image name, lets the user edit them and
                ' writes them back, adding keys or creating a new JSON name as needed;
                ' PreparaBloccoHTML uses these values, 0 meaning keep the computed size.
                Dim WIMMA As Integer = 0
                Dim HIMMA As Integer = 0

                Dim IMMAM As TXTextControl.Image = e.Item.Tag(3)
                If IMMAM.Name <> "" Then
                    Dim OGG As Dictionary(Of String, Object) = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(IMMAM.Name)
                    If OGG.ContainsKey("W") Then
                        WIMMA = OGG.Item("W")
                    End If
                    If OGG.ContainsKey("H") Then
                        HIMMA = OGG.Item("H")
                    End If
                End If

                Dim f1 As New FSceltaSuVGriglia
                f1.Text = NT.TR("PARAMETERS")
                f1.AggiungiRiga(NT.TR("WIDTH"), "W", FSceltaSuVGriglia.TipoRiga.NumeroIntero, Nothing)
                f1.AggiungiRiga(NT.TR("HEIGHT"), "H", FSceltaSuVGriglia.TipoRiga.NumeroIntero, Nothing)
                f1.Valore("W") = WIMMA
                f1.Valore("H") = HIMMA

                f1.Height = 200
                f1.ShowDialog()

                If f1.ChiusoConX = True Then
                    Exit Sub
                End If

                If IMMAM.Name <> "" Then
                    Dim OGG As Dictionary(Of String, Object) = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(IMMAM.Name)
                    If OGG.ContainsKey("W") Then
                        OGG.Item("W") = f1.Valore("W")
                    Else
                        OGG.Add("W", f1.Valore("W"))
                    End If
                    If OGG.ContainsKey("H") Then
                        OGG.Item("H") = f1.Valore("H")
                    Else
                        OGG.Add("H", f1.Valore("H"))
                    End If
                    IMMAM.Name = JsonConvert.SerializeObject(OGG)
                Else
                    Dim OGG As New Dictionary(Of String, Object)
                    OGG.Add("W", f1.Valore("W"))
                    OGG.Add("H", f1.Valore("H"))
                    IMMAM.Name = JsonConvert.SerializeObject(OGG)
                End If

            ElseIf tipo = "INSPAGCOR" Then
                ' The special fields differ only by their "NC" value, which is also the visible
                ' text: "<p>" for the current page, "<P>" total pages, "<D>" date, "<H>" hour and
                ' "<DH>" date and hour; the leading "<" is what hides the field-format item for
                ' them.
                If IsNothing(TEXTT) Then
                    FM.VisualizzaErrore(NT.TR("SELECTTEXTWHEREINFIELD"))
                    Exit Sub
                End If

                Dim NC As New Dictionary(Of String, Object)
                NC.Add("NC", "<p>")
                Dim TE As New TextField
                TE.Text = "<p>"
                TE.Name = JsonConvert.SerializeObject(NC)
                TE.Editable = False
                TE.DoubledInputPosition = True
                TE.ShowActivated = True
                TEXTT.TextFields.Add(TE)

            ElseIf tipo = "INSPAGTOT" Then
                If IsNothing(TEXTT) Then
                    FM.VisualizzaErrore(NT.TR("SELECTTEXTWHEREINFIELD"))
                    Exit Sub
                End If

                Dim NC As New Dictionary(Of String, Object)
                NC.Add("NC", "<P>")
                Dim TE As New TextField
                TE.Text = "<P>"
                TE.Name = JsonConvert.SerializeObject(NC)
                TE.Editable = False
                TE.DoubledInputPosition = True
                TE.ShowActivated = True
                TEXTT.TextFields.Add(TE)

            ElseIf tipo = "INSDATA" Then
                If IsNothing(TEXTT) Then
                    FM.VisualizzaErrore(NT.TR("SELECTTEXTWHEREINFIELD"))
                    Exit Sub
                End If

                Dim NC As New Dictionary(Of String, Object)
                NC.Add("NC", "<D>")
                Dim TE As New TextField
                TE.Text = "<D>"
                TE.Name = JsonConvert.SerializeObject(NC)
                TE.Editable = False
                TE.DoubledInputPosition = True
                TE.ShowActivated = True
                TEXTT.TextFields.Add(TE)

            ElseIf tipo = "INSORA" Then
                If IsNothing(TEXTT) Then
                    FM.VisualizzaErrore(NT.TR("SELECTTEXTWHEREINFIELD"))
                    Exit Sub
                End If

                Dim NC As New Dictionary(Of String, Object)
                NC.Add("NC", "<H>")
                Dim TE As New TextField
                TE.Text = "<H>"
                TE.Name = JsonConvert.SerializeObject(NC)
                TE.Editable = False
                TE.DoubledInputPosition = True
                TE.ShowActivated = True
                TEXTT.TextFields.Add(TE)

            ElseIf tipo = "INSDATAORA" Then
                If IsNothing(TEXTT) Then
                    FM.VisualizzaErrore(NT.TR("SELECTTEXTWHEREINFIELD"))
                    Exit Sub
                End If

                Dim NC As New Dictionary(Of String, Object)
                NC.Add("NC", "<DH>")
                Dim TE As New TextField
                TE.Text = "<DH>"
                TE.Name = JsonConvert.SerializeObject(NC)
                TE.Editable = False
                TE.DoubledInputPosition = True
                TE.ShowActivated = True
                TEXTT.TextFields.Add(TE)

            ElseIf tipo = "TAGLIA" Then
                TEXTT.Cut()

            ElseIf tipo = "COPIA" Then
                TEXTT.Copy()

            ElseIf tipo = "INCOLLA" Then
                TEXTT.Paste()

            ElseIf tipo = "FORMATOCAMPOIM" Then
                ' For FORMATOCAMPOIM the image sits in Tag(2), since ImpostaMenuPOP builds this
                ' Tag without the field entry; the field dialog opens only for "NC" values not
                ' starting with "$" or "<".
                Dim IMMAT As TXTextControl.Image = e.Item.Tag(2)
                Dim NC As Dictionary(Of String, Object) = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(IMMAT.Name)
                If IsNothing(NC) = False Then
                    If Mid(NC.Item("NC").ToString, 1, 1) <> "$" And Mid(NC.Item("NC").ToString, 1, 1) <> "<" Then
                        Dim FOR_CAMPI As New FCampoStampa
                        FOR_CAMPI.Scp = CType(ContenitoreTAB.SelectedTabPage.Controls(0), IEditorStampa)
                        FOR_CAMPI.CampoImmagine = IMMAT
                        FOR_CAMPI.ShowDialog()
                    End If
                End If

            ElseIf tipo = "FORMATOCAMPO" Then
                ' The field is read again from the caret position when the command runs, not from
                ' the Tag.
                Dim NC As TextField = TEXTT.TextFields.GetItem
                If IsNothing(NC) = False Then
                    Dim OGG As Dictionary(Of String, Object) = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(NC.Name)
                    If IsNothing(OGG) = False Then
                        If Mid(OGG.Item("NC").ToString, 1, 1) <> "$" And Mid(OGG.Item("NC").ToString, 1, 1) <> "<" Then
                            Dim FOR_CAMPI As New FCampoStampa
                            FOR_CAMPI.Scp = CType(ContenitoreTAB.SelectedTabPage.Controls(0), IEditorStampa)
                            FOR_CAMPI.Campo = NC
                            FOR_CAMPI.ShowDialog()
                        End If
                    End If
                End If

            ElseIf tipo = "ELIMINACAMPO" Then
                Dim NC As TextField = TEXTT.TextFields.GetItem
                Try
                    If IsNothing(NC) = False Then
                        TEXTT.TextFields.Remove(NC)
                    End If
                Catch ex As Exception
                    FM.VisualizzaErrore(ex.Message)
                End Try

            ElseIf tipo = "CARATTERE" Then
                ' The DialogResult of FontDialog is compared to OK but nothing follows in either
                ' case.
                If TEXTT.FontDialog = DialogResult.OK Then
                End If

            ElseIf tipo = "PARAGRAFO" Then
                TEXTT.ParagraphFormatDialog()

            ElseIf tipo = "FORMATOBARCODE" Then
                Dim barcodeform As New FCodiceBarre
                barcodeform.Scp = CType(ContenitoreTAB.SelectedTabPage.Controls(0), IEditorStampa)
                barcodeform.Testo = TEXTT
                barcodeform.Immagine = e.Item.Tag(3)
                barcodeform.ShowDialog()

            ElseIf tipo = "INSBARCODE" Then
                ' A new barcode starts as a placeholder image named with BARCODE 0, ID 0, empty NC
                ' and NT and IR -1; the barcode dialog edits it, and it is inserted at the input
                ' position after the dialog closes whatever the user chose.
                Dim IMGFAK As New Dictionary(Of String, Object)
                IMGFAK.Add("BARCODE", 0)
                IMGFAK.Add("ID", 0)
                IMGFAK.Add("NC", "")
                IMGFAK.Add("NT", "")
                IMGFAK.Add("IR", -1)
                Dim NWI As New TXTextControl.Image(My.Resources.placebarcode)
                NWI.Name = JsonConvert.SerializeObject(IMGFAK)
                Dim barcodeform As New FCodiceBarre
                barcodeform.Scp = CType(ContenitoreTAB.SelectedTabPage.Controls(0), IEditorStampa)
                barcodeform.Testo = TEXTT
                barcodeform.Immagine = NWI
                barcodeform.ShowDialog()
                TEXTT.Images.Add(NWI, TEXTT.InputPosition.TextPosition)

            ElseIf tipo = "INSIMMAGINE" Then
                ' A file name is required; the image is inserted only when the dialog returned OK.
                Dim [OF] As New OpenFileDialog
                [OF].Filter = NT.TR("IMAGEFILELOAD")
                [OF].Title = NT.TR("SELECTIMAGEOFLOAD")
                [OF].FileName = ""
                Dim R1 = [OF].ShowDialog()
                If [OF].FileName = "" Then
                    Exit Sub
                End If
                If R1 = DialogResult.OK Then
                    Dim IMGM As System.Drawing.Image = New Bitmap([OF].FileName)
                    Dim INSIMG As New TXTextControl.Image(IMGM)
                    TEXTT.Images.Add(INSIMG, TEXTT.InputPosition.TextPosition)
                End If

            ElseIf tipo = "FORMATOIMMAGINE" Then
                TEXTT.ImageAttributesDialog()

            ElseIf tipo = "FORMATOTABELLA" Then
                TEXTT.TableFormatDialog()

            ElseIf tipo = "LARGHEZZACELLA" Then
                ' Width dialogs get the table under the caret plus the current cell or column;
                ' nothing happens when the caret is outside a table.
                Dim T1 As TXTextControl.Table = TEXTT.Tables.GetItem
                If IsNothing(T1) = False Then
                    Dim CL As TXTextControl.TableCell = T1.Cells.GetItem
                    Dim FT As New FCelleStampa
                    FT.Tabella = T1
                    FT.Cella = CL
                    FT.ShowDialog()
                End If

            ElseIf tipo = "LARGHEZZACOLONNA" Then
                Dim T1 As TXTextControl.Table = TEXTT.Tables.GetItem
                If IsNothing(T1) = False Then
                    Dim CL As TXTextControl.TableColumn = T1.Columns.GetItem
                    Dim FT As New FCelleStampa
                    FT.Tabella = T1
                    FT.Colonna = CL
                    FT.ShowDialog()
                End If

            ElseIf tipo = "ELIMINATABELLA" Then
                Dim T1 As TXTextControl.Table = TEXTT.Tables.GetItem
                If IsNothing(T1) = False Then
                    TEXTT.Tables.Remove(T1.ID)
                End If

            ElseIf tipo = "ELIMINARIGA" Then
                Dim T1 As TXTextControl.Table = TEXTT.Tables.GetItem
                If IsNothing(T1) = False Then
                    If IsNothing(T1.Rows.GetItem) = False Then
                        T1.Rows.Remove()
                    End If
                End If

            ElseIf tipo = "ELIMINACOLONNA" Then
                Dim T1 As TXTextControl.Table = TEXTT.Tables.GetItem
                If IsNothing(T1) = False Then
                    If IsNothing(T1.Columns.GetItem) = False Then
                        T1.Columns.Remove()
                    End If
                End If

            ElseIf tipo = "ELIMINACELLA" Then
                Dim T1 As TXTextControl.Table = TEXTT.Tables.GetItem
                If IsNothing(T1) = False Then
                    If IsNothing(T1.Cells.GetItem) = False Then
                        T1.Cells.Remove()
                    End If
                End If

            ElseIf tipo = "INSERISCIRIGAPRIMA" Then
                Dim T1 As TXTextControl.Table = TEXTT.Tables.GetItem
                If IsNothing(T1) = False Then
                    T1.Rows.Add(TXTextControl.TableAddPosition.Before, 1)
                End If

            ElseIf tipo = "INSERISCIRIGADOPO" Then
                Dim T1 As TXTextControl.Table = TEXTT.Tables.GetItem
                If IsNothing(T1) = False Then
                    T1.Rows.Add(TXTextControl.TableAddPosition.After, 1)
                End If

            ElseIf tipo = "INSERISCICOLONNAPRIMA" Then
                Dim T1 As TXTextControl.Table = TEXTT.Tables.GetItem
                If IsNothing(T1) = False Then
                    T1.Columns.Add(TXTextControl.TableAddPosition.Before)
                End If

            ElseIf tipo = "INSERISCICOLONNADOPO" Then
                Dim T1 As TXTextControl.Table = TEXTT.Tables.GetItem
                If IsNothing(T1) = False Then
                    T1.Columns.Add(TXTextControl.TableAddPosition.After)
                End If

            ElseIf tipo = "UNISCICELLE" Then
                Dim T1 As TXTextControl.Table = TEXTT.Tables.GetItem
                If IsNothing(T1) = False Then
                    T1.MergeCells()
                End If

            ElseIf tipo = "DIVIDICELLE" Then
                Dim T1 As TXTextControl.Table = TEXTT.Tables.GetItem
                If IsNothing(T1) = False Then
                    T1.SplitCells()
                End If

            ElseIf tipo = "DIVIDITABELLA" Then
                Dim T1 As TXTextControl.Table = TEXTT.Tables.GetItem
                If IsNothing(T1) = False Then
                    T1.Split(TXTextControl.TableAddPosition.After)
                End If

            ElseIf tipo = "INSTABELLA" Then
                ' Inserts a table through the Tables.Add call with no arguments.
                TEXTT.Tables.Add()

            End If


        Catch ex As Exception

            FM.VisualizzaErrore(ex.Message)

        End Try


    End Sub

    ''' <summary>
    ''' Inserts a field from the selector at the caret: image and signature fields become a
    ''' placeholder image, every other type a read-only TextField showing &lt;&lt;label&gt;&gt;.
    ''' Both carry a JSON name with ID (the query id), NC, NT, TC, MS (format spec), IR -1 and QV
    ''' True. Returns False with code E221 if any step throws.
    ''' </summary>
    Public Function InserisciCampo(ByVal Testo As TextControl, ByVal Campo As CDati.CCampo, ByVal IDSql As Integer, ByRef errore As CErrore) As Boolean

        errore.Reset()

        Try
            'TEXTFIELD
            Dim OGG As New Dictionary(Of String, Object)
            OGG.Add("ID", IDSql)
            OGG.Add("NC", Campo.NomeCampo)
            OGG.Add("NT", Campo.NomeTabella)
            OGG.Add("TC", Campo.TipoCampo)
            OGG.Add("MS", "")
            OGG.Add("IR", -1)
            OGG.Add("QV", True)

            Select Case Campo.TipoCampo
                ' Percentages get "P" plus the decimal count from "ND", with "P0" shortened to
                ' "P"; no "ND" also gives "P". Example: ND 2 gives "P2".
                Case CDati.TipoCampo.Percentuale
                    If Campo.Parametri.ContainsKey("ND") Then
                        Dim VALERROREDECIMALI As Integer = Campo.Parametri.Item("ND")
                        OGG.Item("MS") = "P" & Campo.Parametri.Item("ND").ToString
                        If OGG.Item("MS") = "P0" Then
                            OGG.Item("MS") = "P"
                        End If
                    Else
                        OGG.Item("MS") = "P"
                    End If
                ' Decimal numbers use "n" plus "ND", e.g. "n3", defaulting to "n2".
                Case CDati.TipoCampo.NumeroVirgola
                    If Campo.Parametri.ContainsKey("ND") Then
                        OGG.Item("MS") = "n" & Campo.Parametri.Item("ND")
                    Else
                        OGG.Item("MS") = "n2"
                    End If
                ' Currency stores a nested JSON string whose "ND" is "c" plus the decimals
                ' (default "c2") with empty CU1 and CU2, e.g. {"ND":"c2","CU1":"","CU2":""}.
                Case CDati.TipoCampo.Valuta
                    Dim DoP As New Dictionary(Of String, String)
                    If Campo.Parametri.ContainsKey("ND") Then
                        DoP.Add("ND", "c" & Campo.Parametri.Item("ND"))
                    Else
                        DoP.Add("ND", "c2")
                    End If
                    DoP.Add("CU1", "")
                    DoP.Add("CU2", "")
                    OGG.Item("MS") = JsonConvert.SerializeObject(DoP)
                ' Dates copy the "dtype" style when present and otherwise keep an empty MS.
                Case CDati.TipoCampo.Data
                    If Campo.Stile.ContainsKey("dtype") Then
                        OGG.Item("MS") = Campo.Stile.Item("dtype").ToString
                    End If
            End Select

            ' Image and signature fields get "thumb_" prepended to NC, e.g. "photo" becomes
            ' "thumb_photo"; PreparaBloccoHTML strips it again when it writes the field attribute
            ' of the img tag.
            If Campo.TipoCampo = CDati.TipoCampo.Immagine Or Campo.TipoCampo = CDati.TipoCampo.Firma Then

                Dim NWI As New TXTextControl.Image(My.Resources.placeholder)
                OGG.Item("NC") = "thumb_" & OGG.Item("NC")

                NWI.Name = JsonConvert.SerializeObject(OGG)
                Testo.Images.Add(NWI, Testo.InputPosition.TextPosition)

            Else

                ' The label text is for display only; the JSON name is what GeneraFileStampa and
                ' the HTML conversion read back.
                Dim NC As New TextField
                NC.Text = "<<" & Campo.EtichettaCampo & ">>"
                NC.Name = JsonConvert.SerializeObject(OGG)
                NC.Editable = False
                NC.DoubledInputPosition = True
                NC.ShowActivated = True
                Testo.TextFields.Add(NC)

            End If

        Catch ex As Exception
            errore.CodiceErrore = "E221"
            errore.MessaggioErrore = ex.Message
            Return False
        End Try

        Return True

    End Function

    ''' <summary>
    ''' Shows the error left in Errore when NT.LinkRedirect("print") returns False.
    ''' </summary>
    Private Sub BarButtonItem14_ItemClick(sender As System.Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles BarButtonItem14.ItemClick
        If NT.LinkRedirect("print", Errore) = False Then
            FM.VisualizzaErrore(Errore.MessaggioErrore)
        End If
    End Sub

    ''' <summary>
    ''' Chooses which sections ImpostaMenuPOP adds after the common items; Frame has no branch of
    ''' its own.
    ''' </summary>
    Public Enum TipoPop
        Normale
        Immagine
        Frame
        Tabella
        CodiceBarre
    End Enum

End Class
