' Builds and refreshes a tree of per-table permissions for the user editor. CaricaNodiPermessi
' reads every table in so_tables whose name does not start with so_ or lo_, together with its
' fields, forms, schemes, prints and Lua scripts, into Albero. AggiornaNodiPermessi then fills the
' six value columns with yes, no or partial markers for the user categories of the row focused in
' CTabella1. The two methods share ElencoNodi, which holds one six-slot array per table, and each
' node's Tag, so a refresh before any load finds nothing to update. Focus and category changes in
' CTabella1 trigger refreshes, and Albero_NodeCellStyle colors each cell from the text the refresh
' wrote.
Imports DevExpress.XtraTreeList
Imports DevExpress.XtraTreeList.Nodes

Partial Friend Class CEditorUtenti
    Inherits System.Windows.Forms.UserControl
    Implements IOpzioni

    ''' <summary>
    ''' Rebuilds the whole tree from the catalog tables, so any values shown before are lost until
    ''' AggiornaNodiPermessi runs again.
    ''' </summary>
    Public Sub CaricaNodiPermessi()
        Try
            ' Without admin options the method returns before touching the tree, so Albero and
            ' ElencoNodi keep whatever they held.
            If Not MMain.NT.Sistema.OpzioniAdmin Then Exit Sub

            ' BeginUpdate suspends redrawing during the bulk insert; both the normal path and the
            ' Catch call EndUpdate so the tree is never left frozen.
            Albero.BeginUpdate()
            Albero.Nodes.Clear()
            ' ElencoNodi is cleared together with the nodes so it never points at nodes from an
            ' earlier load.
            Me.ElencoNodi.Clear()
            Albero.Refresh()

            For Each R As DataRow In MMain.NT.Sistema.Tabella("SELECT gguid,tablename,tablelabel,displayable,editable,eliminable,syncyes,syncsel FROM so_tables WHERE eli=0 ORDER BY tablename").Rows
                'Nodo radice
                Dim T As String = CStr(R("tablename"))
                ' Tables whose names begin with so_ or lo_ get no node and no ElencoNodi entry.
                If Mid(T, 1, 3) <> "so_" And Mid(T, 1, 3) <> "lo_" Then
                    ' Seven cells per node: the label, then six empty value cells that
                    ' AggiornaNodiPermessi fills later. The parent is the Me.NodoRadice field, not
                    ' the local of the same name declared here.
                    Dim NodoRadice As DevExpress.XtraTreeList.Nodes.TreeListNode = Albero.AppendNode(New Object() {R("tablelabel"), "", "", "", "", "", ""}, Me.NodoRadice)
                    ' Tag layout shared by all nodes: slot 0 is the table node, slot 1 is the
                    ' group node, slots 2 to 6 are the stored permission values, and slot 7 is a
                    ' descriptor array whose first item names the kind of object.
                    NodoRadice.Tag = New Object() {Nothing, Nothing, R("displayable"), R("editable"), R("eliminable"), R("syncyes"), R("syncsel"), New [Object]() {"tabella", T}}

                    ' A group variable stays Nothing when its query returns no rows; that Nothing
                    ' is stored in ElencoNodi and tested before each group is refreshed.
                    Dim NodoCampi As DevExpress.XtraTreeList.Nodes.TreeListNode = Nothing
                    Dim NodoSezioni As DevExpress.XtraTreeList.Nodes.TreeListNode = Nothing
                    Dim NodoSchemi As DevExpress.XtraTreeList.Nodes.TreeListNode = Nothing
                    Dim NodoStampe As DevExpress.XtraTreeList.Nodes.TreeListNode = Nothing
                    Dim NodoScript As DevExpress.XtraTreeList.Nodes.TreeListNode = Nothing

                    Dim Tab As DataTable

                    'NOdi campi
                    Tab = MMain.NT.Sistema.Tabella("SELECT gguid,fieldname,fieldlabel,displayable,editable,eliminable FROM so_fields WHERE tablename='" & Replace(T, "'", "''") & "' and eli =0 order by fieldname")
                    ' A group node is created only when rows exist, so no group node is ever
                    ' empty.
                    If Tab.Rows.Count > 0 Then
                        NodoCampi = Albero.AppendNode(New Object() {"Campi", "", "", "", "", "", ""}, NodoRadice)
                        ' Group nodes carry -1 in every value slot, the marker the refresh treats
                        ' as having no value of its own.
                        NodoCampi.Tag = New Object() {NodoRadice, Nothing, -1, -1, -1, -1, -1, New [Object]() {"", ""}}
                        For Each Riga As DataRow In Tab.Rows
                            Dim NodoCampo As DevExpress.XtraTreeList.Nodes.TreeListNode = Albero.AppendNode(New Object() {Riga("fieldlabel"), "", "", "", "", "", ""}, NodoCampi)
                            ' Field nodes carry displayable, editable and eliminable, with -1 in
                            ' the two sync slots. The descriptor adds the gguid, table name and
                            ' field name.
                            NodoCampo.Tag = New Object() {NodoRadice, NodoCampi, Riga("displayable"), Riga("editable"), Riga("eliminable"), -1, -1, New [Object]() {"campo", Riga("gguid"), T, Riga("fieldname")}}
                        Next
                    End If

                    'Nodi Sezioni
                    Tab = MMain.NT.Sistema.Tabella("SELECT gguid,formlabel,displayable FROM so_forms WHERE tablename='" & Replace(T, "'", "''") & "' order by formlabel")
                    If Tab.Rows.Count > 0 Then
                        NodoSezioni = Albero.AppendNode(New Object() {"Sezioni", "", "", "", "", "", ""}, NodoRadice)
                        NodoSezioni.Tag = New Object() {NodoRadice, Nothing, -1, -1, -1, -1, -1, New [Object]() {"""", ""}}
                        For Each Riga As DataRow In Tab.Rows
                            Dim NodoSezione As DevExpress.XtraTreeList.Nodes.TreeListNode = Albero.AppendNode(New Object() {Riga("formlabel"), "", "", "", "", "", ""}, NodoSezioni)
                            ' Form nodes carry only a displayable value; slots 3 to 6 are -1, so
                            ' the refresh fills only column 1 for them.
                            NodoSezione.Tag = New Object() {NodoRadice, NodoSezioni, Riga("displayable"), -1, -1, -1, -1, New [Object]() {"sezione", Riga("gguid"), Riga("formlabel")}}
                        Next

                    End If

                    'Nodi schemi
                    Tab = MMain.NT.Sistema.Tabella("SELECT gguid,schemename,displayable FROM so_schemesmo WHERE tablename='" & Replace(T, "'", "''") & "' order by schemename")
                    If Tab.Rows.Count > 0 Then
                        NodoSchemi = Albero.AppendNode(New Object() {"Schemi", "", "", "", "", "", ""}, NodoRadice)
                        NodoSchemi.Tag = New Object() {NodoRadice, Nothing, -1, -1, -1, -1, -1, New [Object]() {"", ""}}
                        For Each Riga As DataRow In Tab.Rows
                            Dim NodoSchema As DevExpress.XtraTreeList.Nodes.TreeListNode = Albero.AppendNode(New Object() {Riga("schemename"), "", "", "", "", "", ""}, NodoSchemi)
                            ' Scheme nodes follow the same pattern as forms: displayable in slot
                            ' 2, -1 elsewhere.
                            NodoSchema.Tag = New Object() {NodoRadice, NodoSchemi, Riga("displayable"), -1, -1, -1, -1, New [Object]() {"schema", Riga("gguid"), Riga("schemename")}}
                        Next

                    End If

                    'Nodi stampe
                    Tab = MMain.NT.Sistema.Tabella("SELECT gguid,printname,displayable FROM so_prints WHERE tablename='" & Replace(T, "'", "''") & "' order by printname")
                    If Tab.Rows.Count > 0 Then
                        NodoStampe = Albero.AppendNode(New Object() {"Stampe", "", "", "", "", "", ""}, NodoRadice)
                        NodoStampe.Tag = New Object() {NodoRadice, Nothing, -1, -1, -1, -1, -1, New [Object]() {"", ""}}
                        For Each Riga As DataRow In Tab.Rows
                            Dim NodoStampa As DevExpress.XtraTreeList.Nodes.TreeListNode = Albero.AppendNode(New Object() {Riga("printname"), "", "", "", "", "", ""}, NodoStampe)
                            ' Print nodes likewise store only displayable.
                            NodoStampa.Tag = New Object() {NodoRadice, NodoStampe, Riga("displayable"), -1, -1, -1, -1, New [Object]() {"stampa", Riga("gguid"), Riga("printname")}}
                        Next

                    End If

                    'NodI script
                    Tab = MMain.NT.Sistema.Tabella("SELECT gguid,scriptname,scriptenable FROM so_scriptslua WHERE tablename='" & Replace(T, "'", "''") & "' order by scriptname")
                    If Tab.Rows.Count > 0 Then
                        NodoScript = Albero.AppendNode(New Object() {"Script", "", "", "", "", "", ""}, NodoRadice)
                        NodoScript.Tag = New Object() {NodoRadice, Nothing, -1, -1, -1, -1, -1, New [Object]() {"", ""}}
                        For Each Riga As DataRow In Tab.Rows
                            Dim NodoScripts As DevExpress.XtraTreeList.Nodes.TreeListNode = Albero.AppendNode(New Object() {Riga("scriptname"), "", "", "", "", "", ""}, NodoScript)
                            ' Script nodes keep scriptenable in slot 2, but the refresh writes it
                            ' to column 6 rather than column 1.
                            NodoScripts.Tag = New Object() {NodoRadice, NodoScript, Riga("scriptenable"), -1, -1, -1, -1, New [Object]() {"script", Riga("gguid"), Riga("scriptname")}}
                        Next

                    End If

                    ' The slot order here (table, fields, forms, schemes, prints, scripts) must
                    ' match the indices AggiornaNodiPermessi reads back.
                    Me.ElencoNodi.Add(New Object() {NodoRadice, NodoCampi, NodoSezioni, NodoSchemi, NodoStampe, NodoScript})
                End If
            Next

            Albero.EndUpdate()
        Catch ex As Exception
            Albero.EndUpdate()
            ' Any failure while querying or building nodes ends the update and shows the message
            ' with an E900 prefix. Nodes already added stay in the tree.
            MMain.FM.VisualizzaErrore("E900 - " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Recomputes every value cell from the stored permission values and the categories of the
    ''' focused grid row. Only the cell text changes; nodes are neither added nor removed.
    ''' </summary>
    Public Sub AggiornaNodiPermessi()
        If Not MMain.NT.Sistema.OpzioniAdmin Then Exit Sub

        'Imposto il valore del nodo
        Dim R As DataRow = CTabella1.VistaGriglia.GetDataRow(CTabella1.VistaGriglia.FocusedRowHandle)
        ' With no focused row the value is 0, so every And below yields 0 and every non-blank cell
        ' shows NO.
        If IsNothing(R) Then Me.ValoreNodoPermesso = 0 Else Me.ValoreNodoPermesso = MMain.DB.GeneraBitWiseCategorieUtenti(MMain.NT.Sistema, CStr(R("tcategorie")))

        'Modifica dell'albero
        Albero.BeginUpdate()
        Try
            Me.Cursor = Cursors.WaitCursor


            ' Each entry is the six-slot array built by CaricaNodiPermessi; absent groups come
            ' back as Nothing from the casts.
            For Each Elemento As Object() In Me.ElencoNodi

                Dim NodoRadice As DevExpress.XtraTreeList.Nodes.TreeListNode = DirectCast(Elemento(0), TreeListNode)
                Dim NodoCampi As DevExpress.XtraTreeList.Nodes.TreeListNode = DirectCast(Elemento(1), TreeListNode)
                Dim NodoSezioni As DevExpress.XtraTreeList.Nodes.TreeListNode = DirectCast(Elemento(2), TreeListNode)
                Dim NodoSchemi As DevExpress.XtraTreeList.Nodes.TreeListNode = DirectCast(Elemento(3), TreeListNode)
                Dim NodoStampa As DevExpress.XtraTreeList.Nodes.TreeListNode = DirectCast(Elemento(4), TreeListNode)
                Dim Nodoscript As DevExpress.XtraTreeList.Nodes.TreeListNode = DirectCast(Elemento(5), TreeListNode)

                ' The Si/No pairs gather results across all groups of one table for the table row.
                ' The Sezioni pair feeds column 1 from field visibility, forms, schemes and
                ' prints. Modifica feeds column 2, Eliminazione column 3, and Stampe column 6 from
                ' scripts. SiCampi/NoCampi are reset before each group and only summarize that
                ' group's own cell.
                Dim SiCampi As Boolean = False
                Dim NoCampi As Boolean = False
                Dim SiSezioni As Boolean = False
                Dim NoSezioni As Boolean = False
                Dim SiModifica As Boolean = False
                Dim NoModifica As Boolean = False
                Dim SiEliminazione As Boolean = False
                Dim NoEliminazione As Boolean = False
                Dim SiStampe As Boolean = False
                Dim NoStampe As Boolean = False

                If Not IsNothing(NodoCampi) Then
                    'Setto il valore dei nodi campi
                    SiCampi = False
                    NoCampi = False
                    For Each Nodo As TreeListNode In NodoCampi.Nodes
                        Dim Campo As Object() = DirectCast(Nodo.Tag, Object())
                        ' The -1 test must come before the And, because -1 has every bit set and
                        ' would otherwise show SI for any non-zero category value. For integer
                        ' values, a category value of 6 with a stored 4 gives 4 (SI), while a
                        ' stored 1 gives 0 (NO).
                        If Nodo.Tag(2) = "-1" Then
                            Nodo.SetValue(1, "")
                        ElseIf ValoreNodoPermesso And Nodo.Tag(2) Then
                            Nodo.SetValue(1, Me.ValoreSI)
                            SiCampi = True
                            SiSezioni = True
                        Else
                            Nodo.SetValue(1, Me.ValoreNO)
                            NoCampi = True
                            NoSezioni = True
                        End If
                    Next
                    ' The group cell becomes partial when its children mix SI and NO. Otherwise it
                    ' is SI only if at least one child is SI, and NO in every other case.
                    NodoCampi.SetValue(1, Me.StringaValoreNodoPermesso(SiCampi, NoCampi))

                    'Setto il valore dei nodi campi (colonna Modifica)
                    SiCampi = False
                    NoCampi = False
                    For Each Nodo As TreeListNode In NodoCampi.Nodes
                        Dim Campo As Object() = DirectCast(Nodo.Tag, Object())
                        ' Same pass over slot 3 (editable) into column 2. Only field nodes have
                        ' real values here.
                        If Nodo.Tag(3) = "-1" Then
                            Nodo.SetValue(2, "")
                        ElseIf ValoreNodoPermesso And Nodo.Tag(3) Then
                            Nodo.SetValue(2, Me.ValoreSI)
                            SiCampi = True
                            SiModifica = True
                        Else
                            Nodo.SetValue(2, Me.ValoreNO)
                            NoCampi = True
                            NoModifica = True
                        End If
                    Next
                    NodoCampi.SetValue(2, Me.StringaValoreNodoPermesso(SiCampi, NoCampi))

                    'Setto il valore dei nodi campi (colonna eliminazione)
                    SiCampi = False
                    NoCampi = False
                    For Each Nodo As TreeListNode In NodoCampi.Nodes
                        Dim Campo As Object() = DirectCast(Nodo.Tag, Object())
                        ' Same pass over slot 4 (eliminable) into column 3.
                        If Nodo.Tag(4) = "-1" Then
                            Nodo.SetValue(3, "")
                        ElseIf ValoreNodoPermesso And Nodo.Tag(4) Then
                            Nodo.SetValue(3, Me.ValoreSI)
                            SiCampi = True
                            SiEliminazione = True
                        Else
                            Nodo.SetValue(3, Me.ValoreNO)
                            NoCampi = True
                            NoEliminazione = True
                        End If
                    Next
                    NodoCampi.SetValue(3, Me.StringaValoreNodoPermesso(SiCampi, NoCampi))
                End If

                If Not IsNothing(NodoSezioni) Then
                    'Setto il valore dei nodi sezioni
                    SiCampi = False
                    NoCampi = False
                    For Each Nodo As TreeListNode In NodoSezioni.Nodes
                        Dim Campo As Object() = DirectCast(Nodo.Tag, Object())
                        ' Forms reuse the Sezioni flags, so a form denied while fields are granted
                        ' already makes the table's column 1 partial.
                        If Nodo.Tag(2) = "-1" Then
                            Nodo.SetValue(1, "")
                        ElseIf ValoreNodoPermesso And Nodo.Tag(2) Then
                            Nodo.SetValue(1, Me.ValoreSI)
                            SiCampi = True
                            SiSezioni = True
                        Else
                            Nodo.SetValue(1, Me.ValoreNO)
                            NoCampi = True
                            NoSezioni = True
                        End If
                    Next
                    NodoSezioni.SetValue(1, Me.StringaValoreNodoPermesso(SiCampi, NoCampi))

                End If

                If Not IsNothing(NodoSchemi) Then
                    'Setto il valore dei nodi schemi
                    SiCampi = False
                    NoCampi = False
                    For Each Nodo As TreeListNode In NodoSchemi.Nodes
                        Dim Schema As Object() = DirectCast(Nodo.Tag, Object())
                        ' Schemes also feed the Sezioni flags and therefore the table's column 1.
                        If Nodo.Tag(2) = "-1" Then
                            Nodo.SetValue(1, "")
                        ElseIf ValoreNodoPermesso And Nodo.Tag(2) Then
                            Nodo.SetValue(1, Me.ValoreSI)
                            SiCampi = True
                            SiSezioni = True
                        Else
                            Nodo.SetValue(1, Me.ValoreNO)
                            NoCampi = True
                            NoSezioni = True
                        End If
                    Next
                    NodoSchemi.SetValue(1, Me.StringaValoreNodoPermesso(SiCampi, NoCampi))

                End If

                If Not IsNothing(NodoStampa) Then
                    'Setto il valore dei nodi stampe
                    SiCampi = False
                    NoCampi = False
                    For Each Nodo As TreeListNode In NodoStampa.Nodes
                        Dim Stampa As Object() = DirectCast(Nodo.Tag, Object())
                        ' Prints feed the Sezioni flags as well, despite the separate Stampe pair.
                        If Nodo.Tag(2) = "-1" Then
                            Nodo.SetValue(1, "")
                        ElseIf ValoreNodoPermesso And Nodo.Tag(2) Then
                            Nodo.SetValue(1, Me.ValoreSI)
                            SiCampi = True
                            SiSezioni = True
                        Else
                            Nodo.SetValue(1, Me.ValoreNO)
                            NoCampi = True
                            NoSezioni = True
                        End If
                    Next
                    NodoStampa.SetValue(1, Me.StringaValoreNodoPermesso(SiCampi, NoCampi))

                End If

                If Not IsNothing(Nodoscript) Then
                    'Setto il valore dei nodi script
                    SiCampi = False
                    NoCampi = False
                    For Each Nodo As TreeListNode In Nodoscript.Nodes
                        Dim Stampa As Object() = DirectCast(Nodo.Tag, Object())
                        ' Script results go to column 6 and feed the Stampe pair, which sets the
                        ' table's column 6 further below.
                        If Nodo.Tag(2) = "-1" Then
                            Nodo.SetValue(6, "")
                        ElseIf ValoreNodoPermesso And Nodo.Tag(2) Then
                            Nodo.SetValue(6, Me.ValoreSI)
                            SiCampi = True
                            SiStampe = True
                        Else
                            Nodo.SetValue(6, Me.ValoreNO)
                            NoCampi = True
                            NoStampe = True
                        End If
                    Next
                    Nodoscript.SetValue(6, Me.StringaValoreNodoPermesso(SiCampi, NoCampi))

                End If


                ' The table's own stored value decides between SI and NO, and a mix among its
                ' children turns that into the partial variant. A granted table with one granted
                ' field and one denied form shows SI partial; the same children under a denied
                ' table show NO partial.
                If ValoreNodoPermesso And NodoRadice.Tag(2) Then
                    If SiSezioni And NoSezioni Then
                        NodoRadice.SetValue(1, Me.ValoreSIParziale)
                    Else
                        NodoRadice.SetValue(1, Me.ValoreSI)
                    End If
                Else
                    If SiSezioni And NoSezioni Then
                        NodoRadice.SetValue(1, Me.ValoreNOParziale)
                    Else
                        NodoRadice.SetValue(1, Me.ValoreNO)
                    End If
                End If

                ' Column 2 uses the editable slot and the Modifica flags, which only field nodes
                ' set.
                If ValoreNodoPermesso And NodoRadice.Tag(3) Then
                    If SiModifica And NoModifica Then
                        NodoRadice.SetValue(2, Me.ValoreSIParziale)
                    Else
                        NodoRadice.SetValue(2, Me.ValoreSI)
                    End If
                Else
                    If SiModifica And NoModifica Then
                        NodoRadice.SetValue(2, Me.ValoreNOParziale)
                    Else
                        NodoRadice.SetValue(2, Me.ValoreNO)
                    End If
                End If

                ' Column 3 uses the eliminable slot and the Eliminazione flags, again set only by
                ' field nodes.
                If ValoreNodoPermesso And NodoRadice.Tag(4) Then
                    If SiEliminazione And NoEliminazione Then
                        NodoRadice.SetValue(3, Me.ValoreSIParziale)
                    Else
                        NodoRadice.SetValue(3, Me.ValoreSI)
                    End If
                Else
                    If SiEliminazione And NoEliminazione Then
                        NodoRadice.SetValue(3, Me.ValoreNOParziale)
                    Else
                        NodoRadice.SetValue(3, Me.ValoreNO)
                    End If
                End If

                ' The two sync columns exist only on table nodes, so they have no partial state.
                If ValoreNodoPermesso And NodoRadice.Tag(5) Then
                    NodoRadice.SetValue(4, Me.ValoreSI)
                Else
                    NodoRadice.SetValue(4, Me.ValoreNO)
                End If

                If ValoreNodoPermesso And NodoRadice.Tag(6) Then
                    NodoRadice.SetValue(5, Me.ValoreSI)
                Else
                    NodoRadice.SetValue(5, Me.ValoreNO)
                End If

                ' Column 6 of the table is written only when the table has scripts; otherwise it
                ' keeps the empty text from loading.
                If Not IsNothing(Nodoscript) Then
                    NodoRadice.SetValue(6, StringaValoreNodoPermesso(SiStampe, NoStampe))
                End If

            Next


            Albero.EndUpdate()
            Albero.Refresh()   'Questa primavera piaveva dei problemi a ridisegnare l'albero, cosi lo forzo io
            Me.Cursor = Cursors.Default
        Catch ex As Exception
            ' Errors during the refresh are swallowed: redrawing resumes and the cursor resets,
            ' but no message is shown and cells already written keep their new text.
            Albero.EndUpdate()
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Maps a pair of flags to the display text: both set gives partial, only Si gives SI, and the
    ''' remaining two combinations give NO.
    ''' </summary>
    Private Function StringaValoreNodoPermesso(Si As Boolean, No As Boolean) As Object
        If Si And No Then Return Me.ValoreParziale
        If Si And Not No Then Return Me.ValoreSI
        If Not Si And No Then Return Me.ValoreNO
        If Not Si And Not No Then Return Me.ValoreNO
        Return Nothing
    End Function

    ''' <summary>
    ''' One shared font instance is reused for every table-row label instead of being created on
    ''' each paint.
    ''' </summary>
    Private Shared ReadOnly FontNodoRadice As New System.Drawing.Font("Arial", 10, FontStyle.Bold)

    ''' <summary>
    ''' Chooses a look for every cell from the text the refresh stored. The column names
    ''' TreeListColumn1 to TreeListColumn7 map to value indices 0 to 6.
    ''' </summary>
    Private Sub Albero_NodeCellStyle(sender As Object, e As GetCustomNodeCellStyleEventArgs) Handles Albero.NodeCellStyle
        Dim ColorazioneModifica As Boolean = False
        Dim Colorazione As String = ""
        ' The label column is only styled for bold: nodes without a parent are the table nodes,
        ' which get the larger bold font.
        If e.Column.Name = "TreeListColumn1" Then
            If IsNothing(e.Node.ParentNode) Then e.Appearance.Font = FontNodoRadice
        ElseIf e.Column.Name = "TreeListColumn2" Then
            Colorazione = e.Node.GetValue(1)
            ColorazioneModifica = True
        End If
        If e.Column.Name = "TreeListColumn3" Then
            Colorazione = e.Node.GetValue(2)
            ColorazioneModifica = True
        End If
        If e.Column.Name = "TreeListColumn4" Then
            Colorazione = e.Node.GetValue(3)
            ColorazioneModifica = True
        End If
        If e.Column.Name = "TreeListColumn5" Then
            Colorazione = e.Node.GetValue(4)
            ColorazioneModifica = True
        End If
        If e.Column.Name = "TreeListColumn6" Then
            Colorazione = e.Node.GetValue(5)
            ColorazioneModifica = True
        End If
        If e.Column.Name = "TreeListColumn7" Then
            Colorazione = e.Node.GetValue(6)
            ColorazioneModifica = True
        End If

        ' Blank cells (not applicable) get a neutral grey. Full and partial SI share green, and
        ' full and partial NO share red. Only the group-level partial value gets yellow. The
        ' checks run in order, so the first matching value wins.
        If ColorazioneModifica = True Then  'Stabilisco la colorazione sul campo modifica
            If Colorazione = "" Then
                e.Appearance.BackColor = System.Drawing.Color.FromArgb(240, 240, 240)
            ElseIf Colorazione = ValoreSI Or Colorazione = Me.ValoreSIParziale Then
                e.Appearance.BackColor = System.Drawing.Color.LightGreen
                e.Appearance.ForeColor = System.Drawing.Color.ForestGreen
            ElseIf Colorazione = ValoreNO Or Colorazione = Me.ValoreNOParziale Then
                e.Appearance.BackColor = System.Drawing.Color.MistyRose
                e.Appearance.ForeColor = System.Drawing.Color.IndianRed
            ElseIf Colorazione = ValoreParziale Then
                e.Appearance.BackColor = System.Drawing.Color.LemonChiffon
                e.Appearance.ForeColor = System.Drawing.Color.DarkOrange
            End If
        End If
    End Sub

    ''' <summary>
    ''' Moving to another user row recomputes the whole tree for that row's categories.
    ''' </summary>
    Private Sub CTabella1_CambioFocusRiga(Tabella As CTabella, Riga As DataRow) Handles CTabella1.CambioFocusRiga
        AggiornaNodiPermessi()
    End Sub

    ''' <summary>
    ''' Only changes to a user-categories field trigger a refresh. Other field edits leave the tree
    ''' as it is.
    ''' </summary>
    Private Sub CTabella1_CambioValoriTabella(Tabella As CTabella, Campo As CDati.CCampoControllo, Riga As DataRow, CalcolaEspressioni As Boolean) Handles CTabella1.CambioValoriTabella
        If Campo.TipoCampo = CDati.TipoCampo.CategorieUtenti Then
            ' The row's tcategorie is set from Campo.ValoreCampoOLD first, because
            ' AggiornaNodiPermessi reads tcategorie from the focused grid row.
            Riga("tcategorie") = Campo.ValoreCampoOLD
            AggiornaNodiPermessi()
        End If
    End Sub

End Class
