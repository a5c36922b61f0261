''' <summary>
''' Shows the so_trees hierarchy under one root in a DevExpress TreeList and lets the user rename,
''' add, delete and reorder nodes, writing each change to the database. CaricaAlbero caches all rows
''' with eli=0 in tabella, and CaricaNodi builds the nodes recursively from that cache. Each node's
''' Tag holds {gguid, gguidp, ind}, so later steps work without querying the database again.
''' NodoAttuale is set by clicks and by the buttons, is drawn highlighted, and is the node the
''' buttons act on. After each change, RiallineaAlberiSezione reloads every open CAnagrafica page
''' that shows the same root.
''' </summary>
Friend Class CSAlbero
    ''' <summary>
    ''' In-memory copy of every row with eli=0, ordered by ind and filtered with Select; only
    ''' CaricaAlbero and a successful SpostaNodo refresh it, so CaricaAlbero must run before
    ''' CaricaNodi or SpostaNodo.
    ''' </summary>
    Private tabella As DataTable               'Tutti i nodi
    ''' <summary>
    ''' The one top-level node; its Tag has an empty gguidp, which is how the move buttons recognise
    ''' it.
    ''' </summary>
    Private NodoRadice As DevExpress.XtraTreeList.Nodes.TreeListNode = Nothing
    ''' <summary>
    ''' Root key from the last CaricaAlbero call, reused to rebuild the tree and to find CAnagrafica
    ''' pages showing the same tree.
    ''' </summary>
    Private GGUIDRadiceAlbero As String = ""
    Private FontEvidenziato As New System.Drawing.Font("Calibri", 10.0!, System.Drawing.FontStyle.Bold)
    ''' <summary>
    ''' Node the buttons act on; it is Nothing before loading and after a delete, and each button
    ''' checks for that first.
    ''' </summary>
    Public NodoAttuale As DevExpress.XtraTreeList.Nodes.TreeListNode = Nothing
    ''' <summary>
    ''' Raised only after the root node has been renamed in the database, with the old name and the
    ''' renamed node.
    ''' </summary>
    Public Event RinominatoNodoRadice(ByVal Senderd As Object,
                               ByVal ValoreOLD As String,
                               ByVal Nodo As DevExpress.XtraTreeList.Nodes.TreeListNode)

    ''' <summary>
    ''' InitializeComponent has to run first, because TableLayoutPanel1 only exists after it; both
    ''' surfaces then take NT.ColoreSfondo.
    ''' </summary>
    Public Sub New()
        ' Chiamata richiesta dalla finestra di progettazione.
        InitializeComponent()
        Me.BackColor = NT.ColoreSfondo
        TableLayoutPanel1.BackColor = NT.ColoreSfondo
        ' Aggiungere le eventuali istruzioni di inizializzazione dopo la chiamata a InitializeComponent().
    End Sub

#Region " Carica e crea le cartelle dell'albero  "
    ''' <summary>
    ''' Returns False only when no row matches GGUIDRadice; exceptions are reported through errore's
    ''' code E168 and message, so callers should check errore as well as the result.
    ''' </summary>
    Public Function CaricaAlbero(ByVal GGUIDRadice As String, ByRef errore As CPocketSell.CErrore) As Boolean
        GGUIDRadiceAlbero = GGUIDRadice
        errore.Reset()
        Try
            tabella = NT.Sistema.Tabella("SELECT * FROM so_trees WHERE eli=0  ORDER BY ind")
            ' The key is inserted as text into the filter; if more than one row matches, only the
            ' first is used as the root.
            Dim tabellaroot() As DataRow = tabella.Select("gguid='" & GGUIDRadice & "'")
            If tabellaroot.Count = 0 Then
                errore.MessaggioErrore = NT.TR("ERRORKEYTREE")
                Return False
            End If

            ' Clears the old nodes before rebuilding, so calling this again replaces the tree
            ' instead of adding to it.
            Albero.Nodes.Clear()
            NodoRadice = Nothing
            Dim TreeNodeParent As DevExpress.XtraTreeList.Nodes.TreeListNode = Nothing
            ' A Nothing parent makes AppendNode create a top-level node.
            NodoRadice = Albero.AppendNode(New Object() {tabellaroot(0)("nodename")}, TreeNodeParent)
            'gguid,gguidp,ind
            NodoRadice.Tag = New Object() {tabellaroot(0)("gguid"), "", 0}
            NodoRadice.Expanded = True
            CaricaNodi(tabellaroot(0)("gguid"), NodoRadice)
            NodoRadice.ExpandAll()
            ' The root becomes the current node, so the highlight and the add button have a target
            ' right after loading.
            NodoAttuale = NodoRadice
            Albero.Refresh()
        Catch ex As Exception
            errore.CodiceErrore = "E168"
            errore.MessaggioErrore = ex.Message
        End Try
        Return True
    End Function
    ''' <summary>
    ''' Depth-first: for each cached row whose gguidp equals GGUIDPadre, it appends a child node and
    ''' recurses with that row's gguid, so one call builds the whole subtree under NodoPadre from
    ''' tabella.
    ''' </summary>
    Public Sub CaricaNodi(ByVal GGUIDPadre As String, ByVal NodoPadre As DevExpress.XtraTreeList.Nodes.TreeListNode)
        Dim Padri() As DataRow = tabella.Select("gguidp='" & GGUIDPadre & "'")
        ' Only parents that actually have children are expanded here; leaf nodes are expanded at
        ' creation instead.
        If Padri.Count > 0 Then
            NodoPadre.Expanded = True
        End If
        For Each rsPadre As DataRow In Padri
            Dim ChildNode As DevExpress.XtraTreeList.Nodes.TreeListNode = Albero.AppendNode(New Object() {rsPadre("nodename")}, NodoPadre)
            'gguid,gguidp,ind
            ChildNode.Tag = New Object() {rsPadre("gguid"), rsPadre("gguidp"), rsPadre("ind")}
            ChildNode.Expanded = True
            CaricaNodi(rsPadre("gguid"), ChildNode)
        Next
    End Sub
#End Region

#Region " Eventi dei nodi dell'albero "
    ''' <summary>
    ''' Highlights the current node with the focus background colour and the bold font;
    ''' Albero.Refresh after a change of NodoAttuale makes this run again.
    ''' </summary>
    Private Sub AlberoN_NodeCellStyle(ByVal sender As Object, ByVal e As DevExpress.XtraTreeList.GetCustomNodeCellStyleEventArgs) Handles Albero.NodeCellStyle
        If e.Node.Equals(NodoAttuale) Then
            e.Appearance.BackColor = NT.ColoreFocusSfondoRiga
            e.Appearance.Font = FontEvidenziato
        End If
    End Sub
    Private Sub AlberoN_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Albero.MouseLeave
        Albero.Cursor = Cursors.Default
    End Sub
    ''' <summary>
    ''' The hand cursor over a node appears only while the column is editable; when it is read-only,
    ''' the cursor is left as it is.
    ''' </summary>
    Private Sub AlberoN_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Albero.MouseMove
        If Not TreeListColumn1.OptionsColumn.ReadOnly Then
            Dim HI As DevExpress.XtraTreeList.TreeListHitInfo = Albero.CalcHitInfo(New Point(e.X, e.Y)) 'Mentre crea il nodo, non da errore
            If Not IsNothing(HI.Node) Then
                Albero.Cursor = Cursors.Hand
            Else
                Albero.Cursor = Cursors.Default
            End If
        End If
    End Sub

    ''' <summary>
    ''' A click makes the focused node the current one and repaints, so the highlight moves to it.
    ''' </summary>
    Private Sub Albero_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Albero.Click
        NodoAttuale = Albero.FocusedNode
        Albero.Refresh()
    End Sub
#End Region

#Region " Spostamento di un nodo "
    ''' <summary>
    ''' Swaps the node with its nearest sibling by ind. With Alto True the partner is the sibling
    ''' with the smallest ind above the node's; with False it is the one with the largest ind below.
    ''' For sibling inds 3, 5, 8 and the node at 5, True picks 8 and False picks 3. The two
    ''' TreeListNode objects stay where they are and exchange their text, gguid and gguidp, while
    ''' the two rows exchange ind in the database.
    ''' </summary>
    Public Sub SpostaNodo(ByVal Nodo As DevExpress.XtraTreeList.Nodes.TreeListNode, ByVal Alto As Boolean)
        Try
            ' Column 0 holds the node's displayed name, not its key; the key comes from Tag(0).
            Dim GGUIDDI As String = Nodo.GetValue(0) 'gguid,gguidp,ind
            Dim GGUDIDN As String = Nodo.Tag(0)
            Dim GGUDIP As String = Nodo.Tag(1)
            Dim IND As Single = Nodo.Tag(2)
            'Carico tutti i nodi
            Dim NodiFRATELLI() As DataRow = tabella.Select("gguidp='" & GGUDIP & "'")
            If NodiFRATELLI.Count <= 1 Then
                Exit Sub
            End If
            'So quanti fratelli ci sono prima e dopo di me, nello stesso padre
            Dim IND_NODI As New List(Of Single)
            ' Keyed by ind; two qualifying siblings with the same ind make Add throw, and the
            ' outer Catch shows that message.
            Dim IND_NODIROW As New Dictionary(Of Single, DataRow)
            For Each ROW As DataRow In NodiFRATELLI
                If Alto Then
                    If ROW("ind") > IND Then
                        IND_NODI.Add(ROW("ind"))
                        IND_NODIROW.Add(ROW("ind"), ROW)
                    End If
                Else
                    If ROW("ind") < IND Then
                        IND_NODI.Add(ROW("ind"))
                        IND_NODIROW.Add(ROW("ind"), ROW)
                    End If
                End If
            Next
            If IND_NODI.Count = 0 Then      'Non ci sono nodi da scambiare
                Exit Sub
            End If
            ' After sorting ascending, index 0 is the closest greater ind and the last index is
            ' the closest smaller one.
            IND_NODI.Sort()             'Rendo ordinato l'elenco
            Dim NODITROVATO2 As DataRow
            If Alto Then
                NODITROVATO2 = IND_NODIROW(IND_NODI(0))
            Else
                NODITROVATO2 = IND_NODIROW(IND_NODI(IND_NODI.Count - 1))
            End If

            If IsNothing(NODITROVATO2) Then
                Exit Sub
            End If

            'Ok, per prima cosa carico il nodo con il gguid da scampiare
            Dim NodoScambio As DevExpress.XtraTreeList.Nodes.TreeListNode = Nothing
            ' Finds the partner's node among the visible siblings by gguid; the buttons never pass
            ' the root, so ParentNode is present.
            For Each NODOX As DevExpress.XtraTreeList.Nodes.TreeListNode In Nodo.ParentNode.Nodes
                If NODOX.Tag(0) = NODITROVATO2("gguid") Then
                    NodoScambio = NODOX
                    Exit For
                End If
            Next
            If IsNothing(NodoScambio) Then
                Exit Sub
            End If

            'Ci sono, bisogna scambiare il campo ind in SQL e il TAG 
            Dim GGUIDNS As String = NodoScambio.GetValue(0) 'gguid,gguidp,ind
            Dim GGUDIDNS As String = NodoScambio.Tag(0)
            Dim GGUDIPS As String = NodoScambio.Tag(1)
            Dim INDS As Single = NodoScambio.Tag(2)
            ' EndUpdate sits in Finally, so the tree repaints again even on an early Exit Sub or
            ' an exception.
            Albero.BeginUpdate()
            Try
            ' Each node takes the other's name and keys but keeps its own ind, so the content
            ' moves while positions and sort values stay in place.
            Nodo.SetValue(0, GGUIDNS)
            Nodo.Tag = New Object() {GGUDIDNS, GGUDIPS, IND}
            NodoScambio.SetValue(0, GGUIDDI)
            NodoScambio.Tag = New Object() {GGUDIDN, GGUDIP, INDS}

            ' The children belong to the gguid the node held before, so they are removed and
            ' reloaded after the database update.
            NodoScambio.Nodes.Clear()
            Nodo.Nodes.Clear()

            'Cambio gli IND al loro scambio
            If Not NT.Sistema.EseguiSQL("UPDATE so_trees SET ind=" & IND & " WHERE gguid='" & GGUDIDNS & "'",
                                        Errore, "ETR1", False) Then
                FM.VisualizzaErrore(Errore.MessaggioErrore)
                Exit Sub
            End If
            ' If the second update fails, the partner row gets its old ind back and the whole tree
            ' is rebuilt from the database, undoing the changes already made in the tree.
            If Not NT.Sistema.EseguiSQL("UPDATE so_trees SET ind=" & INDS & " WHERE gguid='" & GGUDIDN & "'",
                                        Errore, "ETR1", False) Then
                FM.VisualizzaErrore(Errore.MessaggioErrore)
                NT.Sistema.EseguiSQL("UPDATE so_trees SET ind=" & INDS & " WHERE gguid='" & GGUDIDNS & "'",
                                        Errore, "ETR1", False)
                CaricaAlbero(GGUIDRadiceAlbero, Errore)
                Exit Sub
            End If
            'Ok, hanno gli stessi ID nel DB i due nodi scambiati. Ora ricarichero tutto l'albero
            tabella = NT.Sistema.Tabella("SELECT * FROM so_trees WHERE eli=0  ORDER BY ind")

            ' NodoScambio now carries the moved node's gguid, so that node's children are rebuilt
            ' under it, and the partner's children go under Nodo.
            CaricaNodi(GGUDIDN, NodoScambio)
            CaricaNodi(GGUDIDNS, Nodo)
            NodoScambio.Expanded = True
            Nodo.Expanded = True
            Finally
                Albero.EndUpdate()
            End Try


            'Ora lo rimetto qui
            NodoAttuale = Nothing
            Albero.Refresh()
            NodoAttuale = NodoScambio
            Albero.RefreshNode(NodoAttuale)
            RiallineaAlberiSezione()

        Catch ex As Exception
            FM.VisualizzaErrore(ex.Message)
        End Try
    End Sub
#End Region

#Region " Bottoni dell'albero  "
    'Rinomina, Aggiunge, Elimina, Muove Su, Muove Giu
    Private Sub PannelloBottoni_ButtonClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.Docking2010.ButtonEventArgs) Handles PannelloBottoni.ButtonClick
        ' The button's Tag is read with Val: 3 and 4 move, 0 renames, 1 adds, 2 deletes; a Tag
        ' that is not numeric gives 0 and acts as rename.
        If TypeOf e.Button Is DevExpress.XtraBars.Docking2010.WindowsUIButton Then
            Dim Indice As Integer = Val(CType(e.Button, DevExpress.XtraEditors.ButtonPanel.BaseButton).Tag)
            Select Case Indice
                Case 3
                    If IsNothing(NodoAttuale) Then
                        Exit Sub
                    End If
                    ' An empty gguidp identifies the root, which has no siblings and cannot be
                    ' moved.
                    If NodoAttuale.Tag(1) = "" Then     'NodoRadice
                        Exit Sub
                    End If
                    SpostaNodo(NodoAttuale, True)

                Case 4
                    If IsNothing(NodoAttuale) Then
                        Exit Sub
                    End If
                    If NodoAttuale.Tag(1) = "" Then     'NodoRadice
                        Exit Sub
                    End If
                    SpostaNodo(NodoAttuale, False)


                Case 0
                    If IsNothing(NodoAttuale) Then
                        FM.VisualizzaErrore(NT.TR("SELECTNODETORENAME"))
                        Exit Sub
                    End If
                    ' The prompt starts with the current name; an empty answer or an unchanged
                    ' name ends the action.
                    Dim strInput As String = NT.CINPUT(NT.TR("INSERTNAMENODE"), NodoAttuale.GetValue(0), False)
                    If strInput = "" Or NodoAttuale.GetValue(0) = strInput Then Exit Sub
                    Dim VecchioNome As String = NodoAttuale.GetValue(0)
                    NodoAttuale.SetValue(TreeListColumn1, strInput)
                    Dim GGUIDN As String = NodoAttuale.Tag(0)
                    ' Besides the name, the update stamps tid and ut; user name and new name go
                    ' through NT.CONVAP before being quoted.
                    Dim strSQL As String = "UPDATE so_trees SET tid=" & NT.NTID & ","
                    strSQL = strSQL & "ut='" & NT.CONVAP(NT.Sistema.NomeUtente) & "',"
                    strSQL = strSQL & "nodename='" & NT.CONVAP(strInput) & "' WHERE gguid='" & GGUIDN & "'"
                    If Not NT.Sistema.EseguiSQL(strSQL, Errore, "245", False) Then
                        FM.VisualizzaErrore(Errore.MessaggioErrore)
                        Exit Sub
                    End If
                    If NodoRadice.Equals(NodoAttuale) Then
                        RaiseEvent RinominatoNodoRadice(Me, VecchioNome, NodoAttuale)
                    End If
                    RiallineaAlberiSezione()


                Case 1
                    If IsNothing(NodoAttuale) Then
                        FM.VisualizzaErrore(NT.TR("SELECTFIRSTNODE"))
                        Exit Sub
                    End If
                    Dim strInput As String = NT.CINPUT(NT.TR("INSERTNAMENODE"), "", False)
                    If strInput = "" Then Exit Sub
                    ' The new key is a fresh GUID and its ind comes from DB.RecuperaIND, so the
                    ' local node can be built without reading back the row.
                    Dim NEWGuid As String = Guid.NewGuid.ToString()
                    Dim NEWIND As Integer = DB.RecuperaIND("so_trees", NT.Sistema)
                    Dim strSQL As String = "INSERT INTO so_trees ("
                    strSQL = strSQL & "gguid,"      '1
                    strSQL = strSQL & "tid,"        '2
                    strSQL = strSQL & "eli,"        '3
                    strSQL = strSQL & "arc,"        '4
                    strSQL = strSQL & "ut,"         '5
                    strSQL = strSQL & "uta,"        '6
                    strSQL = strSQL & "exp,"        '7
                    strSQL = strSQL & "gguidp,"     '8
                    strSQL = strSQL & "ind,"        '9
                    strSQL = strSQL & "nodename,"   '10
                    strSQL = strSQL & "root,"       '11
                    strSQL = strSQL & "tap,"        '12
                    strSQL = strSQL & "dsp,"        '13
                    strSQL = strSQL & "dsc,"        '14
                    strSQL = strSQL & "dsq1,"       '15
                    strSQL = strSQL & "dsq2,"       '16
                    strSQL = strSQL & "utc,"        '17
                    strSQL = strSQL & "tidc,"       '18
                    strSQL = Mid(strSQL, 1, Len(strSQL) - 1) & ")"

                    strSQL = strSQL & " VALUES('" & NEWGuid & "',"      '1
                    strSQL = strSQL & NT.NTID & ","                     '2
                    strSQL = strSQL & "0,"                              '3
                    strSQL = strSQL & "0,"                              '4
                    strSQL = strSQL & "'" & NT.CONVAP(NT.Sistema.NomeUtente) & "',"  '5
                    strSQL = strSQL & "'" & NT.Sistema.IDUtente & "',"  '6
                    strSQL = strSQL & "'',"                             '7
                    ' The new row's parent is the current node, so the new node becomes its child.
                    strSQL = strSQL & "'" & NodoAttuale.Tag(0) & "'," & NEWIND.ToString() & "," '8 & 9
                    strSQL = strSQL & "'" & NT.CONVAP(strInput) & "',"   'nodename '10
                    strSQL = strSQL & "0,"                              '11 root
                    strSQL = strSQL & "'',"                             '12 tap
                    strSQL = strSQL & "'',"                             '13 dsp
                    strSQL = strSQL & "'',"                             '14 dsc
                    strSQL = strSQL & "0,"                              '15 dsq1
                    strSQL = strSQL & "0,"                              '16 dsq2
                    strSQL = strSQL & "'" & NT.CONVAP(NT.Sistema.NomeUtente) & "'," '17 utc
                    strSQL = strSQL & NT.NTID & ","                     '18 tidc

                    strSQL = Mid(strSQL, 1, Len(strSQL) - 1) & ")"


                    If Not NT.Sistema.EseguiSQL(strSQL, Errore, "246", False) Then
                        FM.VisualizzaErrore(Errore.MessaggioErrore)
                        Exit Sub
                    End If

                    ' The new node is appended locally instead of reloading the tree, with a Tag
                    ' in the same layout CaricaNodi uses.
                    Dim ChildNode As DevExpress.XtraTreeList.Nodes.TreeListNode = Albero.AppendNode(New Object() {strInput}, NodoAttuale)
                    'gguid,gguidp,ind
                    ChildNode.Tag = New Object() {NEWGuid, NodoAttuale.Tag(0), NEWIND}
                    ChildNode.Expanded = True
                    NodoAttuale.Expanded = True
                    RiallineaAlberiSezione()

                Case 2
                    If IsNothing(NodoAttuale) Then
                        FM.VisualizzaErrore(NT.TR("SELECTNODETODELETE"))
                        Exit Sub
                    End If
                    If NodoRadice.Equals(NodoAttuale) Then
                        FM.VisualizzaErrore(NT.TR("IMPDELETENODEROOT"))
                        Exit Sub
                    End If
                    Dim GGUIDN As String = NodoAttuale.Tag(0)
                    Dim ListaNODI As New List(Of String)
                    'Carico tutti i nodi FIGLI -> TUTTI devono essere eliminati e non deve essere fatto nessun tipo
                    'di controllo, hanno già fatto i controlli su queste sezioni . . . 
                    GGUIDAlbero(GGUIDN, ListaNODI)
                    For Each rs As String In ListaNODI
                        ' Stops at the first failed deletion; rows already deleted stay deleted,
                        ' and the tree node is not removed.
                        If Not DB.EliminaDefinitivamenteLight(NT.Sistema, "so_trees", rs, Errore) Then
                            FM.VisualizzaErrore(Errore.MessaggioErrore)
                            Exit Sub
                        End If
                    Next
                    ' Removing the node from its parent also removes its whole subtree from view.
                    NodoAttuale.ParentNode.Nodes.Remove(NodoAttuale)
                    NodoAttuale = Nothing
                    RiallineaAlberiSezione()

            End Select
        End If
    End Sub
    ''' <summary>
    ''' Clears DB.BoxAlbero, then looks at the first control of each tab page; every CAnagrafica
    ''' showing the same root key reloads its tree, with errors going to MMain.Errore.
    ''' </summary>
    Public Sub RiallineaAlberiSezione()
        DB.BoxAlbero.Clear()
        For Each TABVALUE As DevExpress.XtraTab.XtraTabPage In FM.ContenitoreTAB.TabPages
            If TABVALUE.Controls.Count > 0 Then
                If TypeOf (TABVALUE.Controls(0)) Is IPagina Then
                    If TypeOf (TABVALUE.Controls(0)) Is CAnagrafica Then
                        Dim SSS As CAnagrafica = TABVALUE.Controls(0)
                        If SSS.GGUIDAlbero = GGUIDRadiceAlbero Then
                            'aggiorno la sezione
                            SSS.CaricaAlbero(SSS.GGUIDAlbero, MMain.Errore)
                        End If

                    End If
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Pre-order walk that queries the database at each level, without the eli filter, ordered by
    ''' ind. For root A with children B and C, and D under B, the list becomes A, B, D, C.
    ''' </summary>
    Public Sub GGUIDAlbero(ByVal GGUIDRoot As String, ByRef Lista As List(Of String))
        Lista.Add(GGUIDRoot)
        Dim Figli As DataTable = NT.Sistema.Tabella("SELECT gguid FROM so_trees WHERE gguidp='" & GGUIDRoot & "' order by ind")
        For Each RsFigli As DataRow In Figli.Rows
            GGUIDAlbero(RsFigli("gguid"), Lista)
        Next
    End Sub

#End Region




End Class
