' Implements the tree, popup-menu and scheduler-deletion logic of the CAnagrafica page.
' CaricaAlbero fills the Albero tree from the so_trees table and must run before any node click.
' Albero_Click turns the clicked node and its descendants into a filter that is added to the menu
' entry's SQL. NodoAttuale is shared by the click handler and the cell-style handler, which
' highlights that node. Deleting an appointment runs table scripts before and after the database
' removal, and a failure before the removal cancels the deletion.
Partial Friend Class CAnagrafica
    Inherits System.Windows.Forms.UserControl
    Implements IPagina

#Region "Funzioni Globali"

    ''' <summary>
    ''' Builds the popup menu for SimpleButton1 on each click. Every item's tag array starts with a
    ''' command keyword, and every item routes to PremoBottonePOP. Table actions appear only while
    ''' the first tab page is selected. Copy and cut are offered on an editable table, paste only
    ''' when copied rows exist, and update otherwise.
    ''' </summary>
    Private Sub SimpleButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        FM.ResettaPopMenu()
        Dim BottoniTabella As New List(Of DevExpress.XtraBars.BarItem)
        Dim VoceMenuB As DevExpress.XtraBars.BarItem
        If Me.XtraTabControl1.SelectedTabPage.Equals(XtraTabPage1) Then
            If CTabella1.Editabile Then
                VoceMenuB = FM.AggiungiVocePopMenu(NT.TR("COPY"), New Object() {"COPIARIGHETABELLA"}, My.Resources.Resources.copy2, True)
                AddHandler VoceMenuB.ItemClick, AddressOf PremoBottonePOP
                VoceMenuB = FM.AggiungiVocePopMenu(NT.TR("CUT"), New Object() {"TAGLIARIGHETABELLA"}, My.Resources.Resources.scissors32, True)
                AddHandler VoceMenuB.ItemClick, AddressOf PremoBottonePOP
                If NT.RigheTabelleCopiate.Count > 0 Then
                    VoceMenuB = FM.AggiungiVocePopMenu(NT.TR("PASTE"), New Object() {"INCOLLARIGHETABELLA"}, My.Resources.Resources.paste32, True)
                    AddHandler VoceMenuB.ItemClick, AddressOf PremoBottonePOP
                End If
            Else
                VoceMenuB = FM.AggiungiVocePopMenu(NT.TR("UPDATE"), New Object() {"AGGIORNAGRIGLIA"}, My.Resources.Resources.refresh32, True)
                AddHandler VoceMenuB.ItemClick, AddressOf PremoBottonePOP
            End If
            VoceMenuB = FM.AggiungiVocePopMenu(NT.TR("SELECTCOLUMNS"), New Object() {"SCELTACOLONNE"}, My.Resources.Resources.table_header32, False)
            AddHandler VoceMenuB.ItemClick, AddressOf PremoBottonePOP
            BottoniTabella.Add(VoceMenuB)
            ' Only the opposite width mode is offered: with auto width off the item switches to
            ' automatic ("AUTOMATICA"), otherwise to fixed ("FISSA").
            If CTabella1.VistaGriglia.OptionsView.ColumnAutoWidth = False Then
                VoceMenuB = FM.AggiungiVocePopMenu(NT.TR("WIDTHCOLUMNAUTO"), New Object() {"AUTOMATICA"}, My.Resources.Resources.split_cells32, False)
                AddHandler VoceMenuB.ItemClick, AddressOf PremoBottonePOP
                BottoniTabella.Add(VoceMenuB)
            Else
                VoceMenuB = FM.AggiungiVocePopMenu(NT.TR("WIDTHCOLUMNFIX"), New Object() {"FISSA"}, My.Resources.Resources.row32, False)
                AddHandler VoceMenuB.ItemClick, AddressOf PremoBottonePOP
                BottoniTabella.Add(VoceMenuB)
            End If
            FM.AggiungiMenuPopMenu(NT.TR("TABLE"), My.Resources.Resources.table32, BottoniTabella, True)
        End If
        If NT.NPER(VoceMenu.Modulo.TabellaDB.Editabile) Then
            VoceMenuB = FM.AggiungiVocePopMenu(NT.TR("EXPORT"), New Object() {"ESPORTA"}, My.Resources.Resources.export32, True)
            AddHandler VoceMenuB.ItemClick, AddressOf PremoBottonePOP
        End If
        VoceMenuB = FM.AggiungiVocePopMenu(NT.TR("PRINTER"), New Object() {"STAMPAGRIGLIA"}, My.Resources.Resources.printer32, True)
        AddHandler VoceMenuB.ItemClick, AddressOf PremoBottonePOP
        ' The trash-emptying item depends on the label's text matching the translated "GARBAGE"
        ' caption, so it compares against the current translation.
        If Me.Label1.Text = NT.TR("GARBAGE") Then
            VoceMenuB = FM.AggiungiVocePopMenu(NT.TR("EMPTYTRASH"), New Object() {"SVUOTACESTINO"}, My.Resources.Resources.trash_empty32, True)
            AddHandler VoceMenuB.ItemClick, AddressOf PremoBottonePOP
        End If
        Dim VoceMenuTAB As DevExpress.XtraBars.BarItem
        ' Each Lua script whose table name matches this module and whose type is SuSezione becomes
        ' its own item. The script object travels as the second tag element, after the
        ' "SCRIPTAZIONEPROGRAMMA" keyword.
        For Each ScriptSU In NT.Sistema.ElencoScriptLUA
            If ScriptSU.NomeTabella = VoceMenu.Modulo.NomeTabella And ScriptSU.TipoScript = CPocketSell.TipoScript.SuSezione Then
                VoceMenuTAB = FM.AggiungiVocePopMenu(ScriptSU.NomeScript, New Object() {"SCRIPTAZIONEPROGRAMMA", ScriptSU}, My.Resources.Resources.script32, True)
                AddHandler VoceMenuTAB.ItemClick, AddressOf PremoBottonePOP
            End If
        Next
        ' The popup opens only if at least one item exists. It is placed 5 pixels below the
        ' button's bottom-left corner, converted to screen coordinates; with a button height of 23
        ' the point is (0, 28) relative to the button.
        If FM.BottoniMenuPop.Count > 0 Then
            FM.PM.AddItems(FM.BottoniMenuPop.ToArray)
            Dim p As System.Drawing.Point = SimpleButton1.PointToScreen(New System.Drawing.Point(0, SimpleButton1.Height + 5))
            FM.PM.ShowPopup(p)
        End If
    End Sub

    ''' <summary>
    ''' A double-click opens the row's detail, keyed by its "gguid" column, for every module type
    ''' except Tabella. The wait cursor covers only that call.
    ''' </summary>
    Private Sub CTabella1_DoppioClickRiga(Sender As CTabella, Riga As DataRow) Handles CTabella1.DoppioClickRiga
        If _VoceMenu.Modulo.TipoModulo <> CDati.TipoModulo.Tabella Then
            Cursor = Cursors.WaitCursor
            FM.AggiungiDettaglio(Sender, Riga.Item("gguid"), _VoceMenu.Modulo, _PaginaTAB, Nothing, Errore)
            Cursor = Cursors.Default
        End If
    End Sub
#End Region

#Region "Albero"

    ''' <summary>
    ''' Returns False with errore filled in when the root is missing ("NOFINDTREE") or any exception
    ''' occurs (code "E218"). It reads every row of so_trees with eli=0 in a single query, ordered
    ''' by ind. It then builds the whole tree in memory starting from the row whose gguid is
    ''' GGUIDRadice.
    ''' </summary>
    Public Function CaricaAlbero(ByVal GGUIDRadice As String, ByRef errore As CPocketSell.CErrore) As Boolean
        errore.Reset()
        Try
            GGUIDAlbero = GGUIDRadice
            Dim DTAlberi = NT.Sistema.Tabella("Select * FROM so_trees WHERE eli=0  ORDER BY ind")
            Dim DRAlbero() = DTAlberi.Select("gguid='" & GGUIDRadice & "'")
            If DRAlbero.Count = 0 Then
                errore.MessaggioErrore = NT.TR("NOFINDTREE")
                Return False
            End If
            Me.Albero.Nodes.Clear()
            Dim n11 As DevExpress.XtraTreeList.Nodes.TreeListNode = Nothing
            ' Passing a Nothing parent makes the root a top-level node. Its caption is the
            ' translated "nodename" of the root row.
            Dim tastonode As DevExpress.XtraTreeList.Nodes.TreeListNode = Me.Albero.AppendNode(New Object() {NT.TRD(DRAlbero(0).Item("nodename"))}, n11)
            ' The root's tag holds an empty string instead of a gguid, which is what makes
            ' Albero_Click load the unfiltered query for it.
            tastonode.Tag = New Object() {""}
            CaricaNodi(DTAlberi, DRAlbero(0).Item("gguid"), tastonode)
            tastonode.ExpandAll()
            tastonode.Expanded = True
            ' Starting with the root as NodoAttuale makes it the highlighted node before any
            ' click.
            NodoAttuale = tastonode
            Me.Albero.Refresh()
            DTAlberi.Dispose()
        Catch ex As Exception
            errore.CodiceErrore = "E218"
            errore.MessaggioErrore = ex.Message
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Recursively adds, depth-first, every row whose gguidp equals GGUIDPadre under NodoPadre.
    ''' Each child's tag holds its own gguid, and that gguid is used as the parent key for the next
    ''' level. Recursion stops at rows that have no children.
    ''' </summary>
    Public Sub CaricaNodi(ByVal Tabella As DataTable, ByVal GGUIDPadre As String, ByVal NodoPadre As DevExpress.XtraTreeList.Nodes.TreeListNode)
        Dim DR() = Tabella.Select("gguidp='" & GGUIDPadre & "'")
        If DR.Count > 0 And IsNothing(NodoPadre) = False Then
            NodoPadre.Expanded = True
        End If
        For Each Riga In DR
            Dim n11 As DevExpress.XtraTreeList.Nodes.TreeListNode = Me.Albero.AppendNode(New Object() {NT.TRD(Riga.Item("nodename"))}, NodoPadre)
            n11.Tag = New Object() {Riga.Item("gguid")}
            CaricaNodi(Tabella, Riga.Item("gguid"), n11)
            n11.Expanded = True
        Next
    End Sub


    ''' <summary>
    ''' Shared and created once, so every instance reuses the same bold font for the highlighted
    ''' node.
    ''' </summary>
    Private Shared ReadOnly FontNodoAttuale As New Font("Calibri", 10, FontStyle.Bold)
    ''' <summary>
    ''' Paints the cell of NodoAttuale with the row focus colour and bold font, and leaves all other
    ''' nodes unchanged. Albero.Refresh after a change of NodoAttuale is what moves the highlight.
    ''' </summary>
    Private Sub AlberoN_NodeCellStyle(ByVal sender As Object, ByVal e As DevExpress.XtraTreeList.GetCustomNodeCellStyleEventArgs)
        If IsNothing(Me.NodoAttuale) = False Then
            If e.Node.Equals(Me.NodoAttuale) Then
                e.Appearance.BackColor = NT.ColoreFocusSfondoRiga
                e.Appearance.Font = FontNodoAttuale
            End If
        End If
    End Sub

    Private Sub AlberoN_MouseLeave(ByVal sender As Object, ByVal e As EventArgs)
        Me.Albero.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' The hand cursor over a node appears only while the tree column is editable. With a read-only
    ''' column the cursor is left as it is.
    ''' </summary>
    Private Sub AlberoN_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs)
        If Not Me.TreeListColumn1.OptionsColumn.ReadOnly Then
            If IsNothing(Me.Albero.CalcHitInfo(New System.Drawing.Point(e.X, e.Y)).Node) = False Then
                Me.Albero.Cursor = Cursors.Hand
            Else
                Me.Albero.Cursor = Cursors.Default
            End If
        End If
    End Sub

    ''' <summary>
    ''' Makes the focused node current and reloads the data for it. The root loads
    ''' _VoceMenu.StringaSQL unchanged. Any other node adds an OR filter on the "gguid_" &amp;
    ''' NomeCampoAlbero field that covers the node and all its descendants. Because the filter is
    ''' added with " AND ", the base SQL must already contain a WHERE clause.
    ''' </summary>
    Private Sub Albero_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        NodoAttuale = Albero.FocusedNode
        Albero.Refresh()
        If IsNothing(NodoAttuale) = False Then
            Dim Stringa = _VoceMenu.StringaSQL
            If NodoAttuale.Tag(0) = "" Then
                If CaricaDati(Stringa, Errore) = False Then
                    FM.VisualizzaErrore(Errore.MessaggioErrore)
                End If
            Else
                Dim AlberoStr As String = "("
                CreaGGUIDAlbero(AlberoStr, NodoAttuale, "gguid_" & NomeCampoAlbero)
                ' Removes the trailing " OR " (4 characters) and closes the parenthesis. For a
                ' node A with one child B, "(gguid_x='A' OR gguid_x='B' OR " becomes "(gguid_x='A'
                ' OR gguid_x='B')".
                AlberoStr = Mid(AlberoStr, 1, Len(AlberoStr) - 4) & ")"
                Dim OrderBy As String = ""
                If InStrRev(LCase(Stringa), "order by") > 0 Then
                    OrderBy = Mid(Stringa, InStrRev(LCase(Stringa), "order by"))
                    ' The filter is spliced in just before the last "order by", matched in any case,
                    ' so the ORDER BY clause stays at the end of the query.
                    Stringa = Mid(Stringa, 1, InStrRev(LCase(Stringa), "order by") - 1) & " AND " & AlberoStr & " " & OrderBy
                    If CaricaDati(Stringa, Errore) = False Then
                        FM.VisualizzaErrore(Errore.MessaggioErrore)
                    End If
                Else
                    ' With no ORDER BY in the query, the filter is simply added at the end.
                    Stringa = Stringa & " AND " & AlberoStr
                    If CaricaDati(Stringa, Errore) = False Then
                        FM.VisualizzaErrore(Errore.MessaggioErrore)
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Walks the node and its subtree in pre-order and adds "NomeCampo='tag' OR " for each node
    ''' that has a tag. Every fragment ends with " OR ", which the caller must strip afterwards.
    ''' </summary>
    Private Sub CreaGGUIDAlbero(ByRef Stringa As String, ByVal Nodo As DevExpress.XtraTreeList.Nodes.TreeListNode, ByVal NomeCampo As String)
        If IsNothing(Nodo.Tag) = False Then
            Stringa = Stringa & NomeCampo & "='" & Nodo.Tag(0) & "' OR "
        End If
        If Nodo.HasChildren Then
            For Each Nod As DevExpress.XtraTreeList.Nodes.TreeListNode In Nodo.Nodes
                CreaGGUIDAlbero(Stringa, Nod, NomeCampo)
            Next
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Decides whether the scheduler may delete an appointment. A Cestino value of 1 means
    ''' permanent removal with scripts "-22" before and "-23" after. Any other value moves the row
    ''' to the trash with "-19" before and "-20" after. A failing script before the removal, or a
    ''' failed removal, sets e.Allow to False. Failures in the after-scripts are only shown.
    ''' </summary>
    Private Sub schedulerControl_AllowAppointmentDelete(sender As Object, e As DevExpress.XtraScheduler.AppointmentOperationEventArgs)
        Try
            Dim appointmentView = CType(e.Appointment.GetRow(SchedulerStorage1), DataRowView)
            ' Without a backing row the handler returns without touching e.Allow.
            If IsNothing(appointmentView) Then Exit Sub
            Dim rowAppointment = appointmentView.Row
            Dim gguid As String = rowAppointment.Item("gguid")
            If _VoceMenu.Cestino = 1 Then

                Dim Continua As Boolean
                Continua = True
                'esecuzione script
                If NT.Sistema.IndiceScript.ContainsKey(CTabella1.NomeTabella & "-22") Then
                    If NT.Sistema.IndiceScript(CTabella1.NomeTabella & "-22").Execute(FM, NT, DB, CTabella1, rowAppointment, Errore) = False Then
                        FM.VisualizzaErrore(Errore.MessaggioErrore)
                        Continua = False
                    End If
                End If
                'LUA
                If NT.Sistema.IndiceScriptLUA.ContainsKey(CTabella1.NomeTabella & "-22") Then
                    ' Every Lua script in the list runs even after one of them fails; a single
                    ' failure is enough to cancel the deletion. The "tableview" and "datarow"
                    ' globals are set before each run so the script sees this table and this row.
                    For Each ScriptLUA In NT.Sistema.IndiceScriptLUA(CTabella1.NomeTabella & "-22")
                        CType(ScriptLUA.Script.Globals.Item("tableview"), CLUA.TableView).Tabella = CTabella1
                        CType(ScriptLUA.Script.Globals.Item("datarow"), CLUA.DataRow).Riga = rowAppointment
                        If LUA.Esegui(ScriptLUA, Errore, True) = False Then
                            FM.VisualizzaErrore(Errore.MessaggioErrore)
                            Continua = False
                        End If
                    Next
                End If

                If Continua Then
                    If DB.EliminaDefinitivamente(NT.Sistema, _VoceMenu.Modulo.TabellaDB.NomeTabella, gguid, Errore) = False Then
                        FM.VisualizzaErrore(Errore.MessaggioErrore)
                        Continua = False
                    End If
                End If
                ' Returning here skips the after-scripts and the grid cleanup below, so the row
                ' stays in both the grid and the scheduler.
                If Not Continua Then
                    e.Allow = False
                    Exit Sub
                End If

                'esecuzione script
                If NT.Sistema.IndiceScript.ContainsKey(CTabella1.NomeTabella & "-23") Then
                    If NT.Sistema.IndiceScript(CTabella1.NomeTabella & "-23").Execute(FM, NT, DB, CTabella1, rowAppointment, Errore) = False Then
                        FM.VisualizzaErrore(Errore.MessaggioErrore)
                    End If
                End If
                'LUA
                If NT.Sistema.IndiceScriptLUA.ContainsKey(CTabella1.NomeTabella & "-23") Then
                    For Each ScriptLUA In NT.Sistema.IndiceScriptLUA(CTabella1.NomeTabella & "-23")
                        CType(ScriptLUA.Script.Globals.Item("tableview"), CLUA.TableView).Tabella = CTabella1
                        CType(ScriptLUA.Script.Globals.Item("datarow"), CLUA.DataRow).Riga = rowAppointment
                        If LUA.Esegui(ScriptLUA, Errore, True) = False Then
                            FM.VisualizzaErrore(Errore.MessaggioErrore)
                        End If
                    Next
                End If


            Else

                Dim Continua As Boolean
                Continua = True
                'esecuzione script
                If NT.Sistema.IndiceScript.ContainsKey(CTabella1.NomeTabella & "-19") Then
                    If NT.Sistema.IndiceScript(CTabella1.NomeTabella & "-19").Execute(FM, NT, DB, CTabella1, rowAppointment, Errore) = False Then
                        FM.VisualizzaErrore(Errore.MessaggioErrore)
                        Continua = False
                    End If
                End If
                'LUA
                If NT.Sistema.IndiceScriptLUA.ContainsKey(CTabella1.NomeTabella & "-19") Then
                    For Each ScriptLUA In NT.Sistema.IndiceScriptLUA(CTabella1.NomeTabella & "-19")
                        CType(ScriptLUA.Script.Globals.Item("tableview"), CLUA.TableView).Tabella = CTabella1
                        CType(ScriptLUA.Script.Globals.Item("datarow"), CLUA.DataRow).Riga = rowAppointment
                        If LUA.Esegui(ScriptLUA, Errore, True) = False Then
                            FM.VisualizzaErrore(Errore.MessaggioErrore)
                            Continua = False
                        End If
                    Next
                End If

                If Continua Then
                    ' Same pattern as the permanent branch, but the row goes through
                    ' EliminaPerCestino instead of EliminaDefinitivamente.
                    If DB.EliminaPerCestino(NT.Sistema, _VoceMenu.Modulo.TabellaDB.NomeTabella, gguid, Errore) = False Then
                        FM.VisualizzaErrore(Errore.MessaggioErrore)
                        Continua = False
                    End If
                End If
                If Not Continua Then
                    e.Allow = False
                    Exit Sub
                End If

                'esecuzione script
                If NT.Sistema.IndiceScript.ContainsKey(CTabella1.NomeTabella & "-20") Then
                    If NT.Sistema.IndiceScript(CTabella1.NomeTabella & "-20").Execute(FM, NT, DB, CTabella1, rowAppointment, Errore) = False Then
                        FM.VisualizzaErrore(Errore.MessaggioErrore)
                    End If
                End If
                'LUA
                If NT.Sistema.IndiceScriptLUA.ContainsKey(CTabella1.NomeTabella & "-20") Then
                    For Each ScriptLUA In NT.Sistema.IndiceScriptLUA(CTabella1.NomeTabella & "-20")
                        CType(ScriptLUA.Script.Globals.Item("tableview"), CLUA.TableView).Tabella = CTabella1
                        CType(ScriptLUA.Script.Globals.Item("datarow"), CLUA.DataRow).Riga = rowAppointment
                        If LUA.Esegui(ScriptLUA, Errore, True) = False Then
                            FM.VisualizzaErrore(Errore.MessaggioErrore)
                        End If
                    Next
                End If

            End If
            ' Runs after either branch has succeeded. The row is removed from CTabella1's data
            ' only when this check returns True; otherwise only the error is shown.
            If DB.ControllaDocumentiInSospeso(NT.Sistema, Errore) = False Then
                FM.VisualizzaErrore(Errore.MessaggioErrore)
            Else
                ' Begin/EndDataUpdate wrap the removal so the grid refreshes once. Afterwards the
                ' scheduler is refreshed and DocumentiInSospesoDaControllare is cleared.
                CTabella1.VistaGriglia.BeginDataUpdate()
                CTabella1.TabellaDati.Rows.Remove(rowAppointment)
                CTabella1.VistaGriglia.EndDataUpdate()
                schedulerControl1.RefreshData()
                DB.DocumentiInSospesoDaControllare.Clear()
            End If
        Catch ex As Exception
            ' An exception is only shown, and e.Allow keeps its incoming value.
            FM.VisualizzaErrore(ex.Message)
        End Try
    End Sub


End Class
