Imports Newtonsoft.Json.Linq
Imports DevExpress.XtraEditors
Imports System.Data.DataTableExtensions
Imports System.Data.SqlClient
Imports DevExpress.XtraReports.UI
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraPivotGrid
Imports System.Drawing.Printing
Imports DevExpress.XtraPrinting
Imports BCrypt.Net
Imports DevExpress.XtraRichEdit.Import.Html
Imports DevExpress.XtraCharts
Imports TXTextControl.Web
Imports System.Runtime.Remoting.Metadata.W3cXsd2001
Imports DevExpress.XtraEditors.Filtering.Templates
Imports DevExpress.XtraDiagram
Imports System.Runtime.Serialization.Formatters.Binary
Imports TXTextControl.DocumentServer
Imports DevExpress.DataAccess.Native.Web
Imports TXTextControl
Imports DevExpress.DataProcessing.InMemoryDataProcessor
Imports DevExpress.XtraRichEdit.Utils
Imports DevExpress.Diagram.Core
Imports DevExpress.XtraBars
Imports doneres
Imports DevExpress.XtraTreeList
Imports DevExpress.XtraTreeList.Columns
Imports DevExpress.XtraTreeList.Nodes
Imports DevExpress.XtraScheduler


Partial Class CAnagrafica
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' The node last clicked in the tree. AlberoN_NodeCellStyle highlights it, and CaricaAlbero
    ''' resets it to the root.
    ''' </summary>
    Public Property NodoAttuale As DevExpress.XtraTreeList.Nodes.TreeListNode
    ''' <summary>
    ''' Builds the pop-up menu fresh on every click. Each item carries an Object array whose first
    ''' element is the command key read by PremoBottonePOP. Script items also carry their CScriptLUA
    ''' as the second element.
    ''' </summary>
    Private Sub SimpleButton1_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        FM.ResettaPopMenu()
        'POPUP MENU MENU TABELLA
        Dim BD As List(Of BarItem)
        Dim B As BarItem
        BD = New List(Of BarItem)
        ' The table submenu (copy, cut, paste, refresh, columns, width) is built only while the
        ' first tab page is selected.
        If Me.XtraTabControl1.SelectedTabPage.Equals(Me.XtraTabPage1) Then
            ' SE LA TABELLA E' EDITABILE POSSO INSERIRE INSERIRE                                
            If Me.CTabella1.Editabile Then
                B = FM.AggiungiVocePopMenu(NT.TR("COPY"), New Object() {"COPIARIGHETABELLA"}, My.Resources.Resources.copy2, True)
                AddHandler B.ItemClick, AddressOf PremoBottonePOP
                B = FM.AggiungiVocePopMenu(NT.TR("CUT"), New Object() {"TAGLIARIGHETABELLA"}, My.Resources.Resources.scissors32, True)
                AddHandler B.ItemClick, AddressOf PremoBottonePOP
                If NT.RigheTabelleCopiate.Count > 0 Then
                    B = FM.AggiungiVocePopMenu(NT.TR("PASTE"), New Object() {"INCOLLARIGHETABELLA"}, My.Resources.Resources.paste32, True) 'paste
                    AddHandler B.ItemClick, AddressOf PremoBottonePOP
                End If
            Else
                B = FM.AggiungiVocePopMenu(NT.TR("UPDATE"), New Object() {"AGGIORNAGRIGLIA"}, My.Resources.Resources.refresh32, True)
                AddHandler B.ItemClick, AddressOf PremoBottonePOP
            End If
            'MENU SELEZIONE COLONNE
            B = FM.AggiungiVocePopMenu(NT.TR("SELECTCOLUMNS"), New Object() {"SCELTACOLONNE"}, My.Resources.Resources.table_header32, False)
            AddHandler B.ItemClick, AddressOf PremoBottonePOP
            BD.Add(B)
            ' IMPOSTA LA LARGHEZZA DELLE COLONNE
            If CTabella1.VistaGriglia.OptionsView.ColumnAutoWidth = False Then
                B = FM.AggiungiVocePopMenu(NT.TR("WIDTHCOLUMNAUTO"), New Object() {"AUTOMATICA"}, My.Resources.Resources.split_cells32, False)
                AddHandler B.ItemClick, AddressOf PremoBottonePOP
                BD.Add(B)
            Else
                B = FM.AggiungiVocePopMenu(NT.TR("WIDTHCOLUMNFIX"), New Object() {"FISSA"}, My.Resources.Resources.row32, False)
                AddHandler B.ItemClick, AddressOf PremoBottonePOP
                BD.Add(B)
            End If
            Dim BC As BarItem
            BC = FM.AggiungiMenuPopMenu(NT.TR("TABLE"), My.Resources.Resources.table32, BD, True)
        End If
        ' The export item depends on NT.NPER applied to the module table's Editabile value.
        If NT.NPER(VoceMenu.Modulo.TabellaDB.Editabile) Then
            B = FM.AggiungiVocePopMenu(NT.TR("EXPORT"), New Object() {"ESPORTA"}, My.Resources.Resources.export32, True)
            AddHandler B.ItemClick, AddressOf PremoBottonePOP
        End If
        B = FM.AggiungiVocePopMenu(NT.TR("PRINTER"), New Object() {"STAMPAGRIGLIA"}, My.Resources.Resources.printer32, True)
        AddHandler B.ItemClick, AddressOf PremoBottonePOP
        If Me.Label1.Text = NT.TR("GARBAGE") Then
            B = FM.AggiungiVocePopMenu(NT.TR("EMPTYTRASH"), New Object() {"SVUOTACESTINO"}, My.Resources.Resources.trash_empty32, True)
            AddHandler B.ItemClick, AddressOf PremoBottonePOP
        End If
        ' Both conditions are evaluated for every script because And does not short-circuit. A
        ' script is listed only when its table is this module's table and its type is SuSezione.
        For Each ScriptLUA As CLUA.CScriptLUA In NT.Sistema.ElencoScriptLUA
            If ScriptLUA.NomeTabella = VoceMenu.Modulo.NomeTabella And ScriptLUA.TipoScript = CPocketSell.TipoScript.SuSezione Then
                B = FM.AggiungiVocePopMenu(ScriptLUA.NomeScript, New Object() {"SCRIPTAZIONEPROGRAMMA", ScriptLUA}, My.Resources.Resources.script32, True)
                AddHandler B.ItemClick, AddressOf PremoBottonePOP
            End If
        Next
        ' The pop-up appears 5 pixels below the button's bottom-left corner. For example, a button
        ' 30 pixels high gives the point (0, 35) in button coordinates, which is then converted to
        ' screen coordinates.
        If FM.BottoniMenuPop.Count > 0 Then
            FM.PM.AddItems(FM.BottoniMenuPop.ToArray)
            Dim P As Point = SimpleButton1.PointToScreen(New Point(0, SimpleButton1.Height + 5))
            FM.PM.ShowPopup(P)
        End If
    End Sub

    ''' <summary>
    ''' A double-click opens the record's detail unless the module type is Tabella. The wait cursor
    ''' covers the AggiungiDettaglio call.
    ''' </summary>
    Private Sub CTabella1_DoppioClickRiga(Sender As CTabella, Riga As DataRow) Handles CTabella1.DoppioClickRiga
        If _VoceMenu.Modulo.TipoModulo <> CDati.TipoModulo.Tabella Then
            Cursor = Cursors.WaitCursor

            FM.AggiungiDettaglio(Sender, CStr(Riga("gguid")), _VoceMenu.Modulo, _PaginaTAB, Nothing, Errore)
            Cursor = Cursors.Default
        End If
    End Sub
    ''' <summary>
    ''' Returns False with NOFINDTREE when the root gguid is missing or its row has eli&lt;&gt;0.
    ''' Otherwise it rebuilds the tree: one root node with an empty-string tag, then descendants
    ''' added recursively by CaricaNodi from the same in-memory table. Exceptions set code E218 in
    ''' errore.
    ''' </summary>
    Public Function CaricaAlbero(ByVal GGUIDRadice As String, ByRef errore As CPocketSell.CErrore) As Boolean
        errore.Reset()
        Try
            GGUIDAlbero = GGUIDRadice
            Dim Tabella As DataTable
            ' All live tree rows are read in one query. CaricaNodi then filters this DataTable in
            ' memory, so the tree's depth does not add database round trips.
            Tabella = NT.Sistema.Tabella("Select * FROM so_trees WHERE eli=0  ORDER BY ind")
            Dim Righe() As DataRow
            Righe = Tabella.Select("gguid='" & GGUIDRadice & "'")
            If Righe.Count = 0 Then
                errore.MessaggioErrore = NT.TR("NOFINDTREE")
                Return False
            End If
            ' Existing nodes are cleared only after the root is confirmed. A missing root leaves
            ' the previous tree in place.
            Albero.Nodes.Clear()
            Dim nodepadre As DevExpress.XtraTreeList.Nodes.TreeListNode
            nodepadre = Nothing
            Dim Nodo As TreeListNode
            Nodo = Albero.AppendNode(New Object() {NT.TRD(CStr(Righe(0)("nodename")))}, nodepadre)
            ' The empty-string tag marks the root. Albero_Click then loads the base query with no
            ' tree filter.
            Nodo.Tag = New Object() {""}
            CaricaNodi(Tabella, CStr(Righe(0)("gguid")), Nodo)
            Nodo.ExpandAll()
            Nodo.Expanded = True
            ' The root becomes the current node, so it starts highlighted.
            NodoAttuale = Nodo
            Albero.Refresh()
            Tabella.Dispose()
        Catch ex As Exception
            errore.CodiceErrore = "E218"
            errore.MessaggioErrore = ex.Message
            Return False
        End Try
        Return True
    End Function
    ''' <summary>
    ''' Depth-first build: every row whose gguidp equals GGUIDPadre is appended under NodoPadre,
    ''' then its own children are added before its next sibling. The gguidp links must form a tree
    ''' without cycles, or the recursion does not end.
    ''' </summary>
    Public Sub CaricaNodi(Tabella As DataTable, GGUIDPadre As String, NodoPadre As DevExpress.XtraTreeList.Nodes.TreeListNode)
        Dim Righe() As DataRow
        Righe = Tabella.Select("gguidp='" & GGUIDPadre & "'")
        If Righe.Count > 0 And Not IsNothing(NodoPadre) Then
            NodoPadre.Expanded = True
        End If
        For Each Riga As DataRow In Righe
            Dim Nodo As TreeListNode
            Nodo = Albero.AppendNode(New Object() {NT.TRD(CStr(Riga("nodename")))}, NodoPadre)
            Nodo.Tag = New Object() {Riga("gguid")}
            CaricaNodi(Tabella, CStr(Riga("gguid")), Nodo)
            Nodo.Expanded = True
        Next
    End Sub
    Private Shared ReadOnly FontNodoAttuale As New Font("Calibri", 10, FontStyle.Bold)
    ''' <summary>
    ''' Paints the current node with the focus row background and bold Calibri 10. Other nodes keep
    ''' their default look.
    ''' </summary>
    Private Sub AlberoN_NodeCellStyle(sender As Object, e As DevExpress.XtraTreeList.GetCustomNodeCellStyleEventArgs)
        If Not IsNothing(NodoAttuale) Then
            If e.Node.Equals(NodoAttuale) Then
                e.Appearance.BackColor = NT.ColoreFocusSfondoRiga
                e.Appearance.Font = FontNodoAttuale
            End If
        End If
    End Sub
    Private Sub AlberoN_MouseLeave(sender As Object, e As EventArgs)
        Albero.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' The hand cursor over nodes is shown only while the tree column is not read-only.
    ''' </summary>
    Private Sub AlberoN_MouseMove(sender As Object, e As System.Windows.Forms.MouseEventArgs)
        If Not Me.TreeListColumn1.OptionsColumn.ReadOnly Then
            Dim hint As DevExpress.XtraTreeList.TreeListHitInfo = Me.Albero.CalcHitInfo(New Point(e.X, e.Y))
            If Not IsNothing(hint.Node) Then
                Albero.Cursor = Cursors.Hand
            Else
                Albero.Cursor = Cursors.Default
            End If
        End If
    End Sub
    ''' <summary>
    ''' Moves the highlight to the focused node and reloads the grid. The root runs the module's
    ''' base SQL unchanged. Any other node adds a filter matching that node and all of its
    ''' descendants, so selecting a parent category also shows its subcategories' records.
    ''' </summary>
    Private Sub Albero_Click(sender As Object, e As EventArgs)
        NodoAttuale = Albero.FocusedNode
        Albero.Refresh()
        If Not IsNothing(NodoAttuale) Then
            Dim NC As String = _VoceMenu.StringaSQL
            If NodoAttuale.Tag(0) = "" Then
                If Not CaricaDati(NC, Errore) Then
                    FM.VisualizzaErrore(Errore.MessaggioErrore)
                End If
            Else
                Dim SQLAlbero As String
                SQLAlbero = "("
                CreaGGUIDAlbero(SQLAlbero, NodoAttuale, "gguid_" & NomeCampoAlbero)
                ' Drops the trailing " OR " (4 characters) and closes the bracket. For example,
                ' node A with child B builds "(gguid_x='A' OR gguid_x='B' OR ", which becomes
                ' "(gguid_x='A' OR gguid_x='B')".
                SQLAlbero = Mid(SQLAlbero, 1, Len(SQLAlbero) - 4) & ")"
                Dim Orderby As String
                Orderby = ""
                ' The split is made at the last ORDER BY clause found in the SQL. For
                ' example, "SELECT * FROM t WHERE eli=0 ORDER BY name" becomes "SELECT * FROM t
                ' WHERE eli=0  AND (...) ORDER BY name". In both branches the base SQL must
                ' already contain a WHERE clause for the appended AND to be valid.
                Dim PosOrder As Integer = 0
                Dim MOrder As System.Text.RegularExpressions.MatchCollection = System.Text.RegularExpressions.Regex.Matches(NC, "\border\s+by\b", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
                If MOrder.Count > 0 Then PosOrder = MOrder(MOrder.Count - 1).Index + 1
                If PosOrder > 0 Then
                    Orderby = Mid(NC, PosOrder)
                    NC = Mid(NC, 1, PosOrder - 1) & " AND " & SQLAlbero & " " & Orderby
                    If Not CaricaDati(NC, Errore) Then
                        FM.VisualizzaErrore(Errore.MessaggioErrore)
                    End If
                Else
                    NC = NC & " AND " & SQLAlbero
                    If Not CaricaDati(NC, Errore) Then
                        FM.VisualizzaErrore(Errore.MessaggioErrore)
                    End If
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Pre-order walk that appends "NomeCampo='gguid' OR " for the node and then for each
    ''' descendant. A node whose Tag is Nothing adds nothing, but its children are still visited.
    ''' </summary>
    Private Sub CreaGGUIDAlbero(ByRef Stringa As String, Nodo As TreeListNode, NomeCampo As String)
        If Not IsNothing(Nodo.Tag) Then
            Stringa = Stringa & NomeCampo & "='" & Nodo.Tag(0) & "' OR "
        End If
        If Nodo.HasChildren Then
            For Each Nodo1 As TreeListNode In Nodo.Nodes
                CreaGGUIDAlbero(Stringa, Nodo1, NomeCampo)
            Next
        End If
    End Sub
    ''' <summary>
    ''' Deletes the record behind a calendar entry. When Cestino is 1 the record is removed
    ''' permanently (before scripts 22, after scripts 23); otherwise it is binned (before 19, after
    ''' 20). Errors thrown anywhere in the handler are caught and shown.
    ''' </summary>
    Private Sub schedulerControl_AllowAppointmentDelete(ByVal sender As Object, ByVal e As AppointmentOperationEventArgs)
        Try
            Dim row As DataRowView = DirectCast(e.Appointment.GetRow(Me.SchedulerStorage1), DataRowView)
            If IsNothing(row) Then
                Return
            End If
            Dim riga As DataRow = row.Row
            Dim GGUID As String
            GGUID = CStr(riga("gguid"))
            Dim Eliminato As Boolean = False
            ' Both branches follow the same order: before scripts, delete, after scripts, then the
            ' shared pending-document check and grid cleanup.
            If Me._VoceMenu.Cestino = 1 Then
                'CESTINO
                Dim CancellaSenzaEntrare As Boolean
                CancellaSenzaEntrare = True
                'SCRIPTAZIONE PROGRAMMATICA
                If NT.Sistema.IndiceScript.ContainsKey(Me.CTabella1.NomeTabella & "-" & 22) Then
                    If NT.Sistema.IndiceScript(Me.CTabella1.NomeTabella & "-" & 22).Execute(FM, NT, DB, Me.CTabella1, riga, Errore) = False Then
                        FM.VisualizzaErrore(Errore.MessaggioErrore)
                        CancellaSenzaEntrare = False
                    End If
                End If
                If NT.Sistema.IndiceScriptLUA.ContainsKey(Me.CTabella1.NomeTabella & "-" & 22) Then
                    For Each ScriptLUA As CLUA.CScriptLUA In NT.Sistema.IndiceScriptLUA.Item(Me.CTabella1.NomeTabella & "-" & 22)
                        ' The Lua globals tableview and datarow are set before each run, so the
                        ' script sees this grid and the row being deleted.
                        CType(ScriptLUA.Script.Globals("tableview"), CLUA.TableView).Tabella = Me.CTabella1
                        CType(ScriptLUA.Script.Globals("datarow"), CLUA.DataRow).Riga = riga
                        If LUA.Esegui(ScriptLUA, Errore, True) = False Then
                            FM.VisualizzaErrore(Errore.MessaggioErrore)
                            CancellaSenzaEntrare = False
                        End If
                    Next
                End If
                ' All before scripts run even after one fails. Any single failure cancels the
                ' database delete.
                If CancellaSenzaEntrare = True Then
                    If Not DB.EliminaDefinitivamente(NT.Sistema, _VoceMenu.Modulo.TabellaDB.NomeTabella, GGUID, Errore) Then
                        FM.VisualizzaErrore(Errore.MessaggioErrore)
                    Else
                        Eliminato = True
                    End If
                End If
                ' The after scripts run only when the delete succeeded.
                If Eliminato AndAlso NT.Sistema.IndiceScript.ContainsKey(Me.CTabella1.NomeTabella & "-" & 23) Then
                    If NT.Sistema.IndiceScript(Me.CTabella1.NomeTabella & "-" & 23).Execute(FM, NT, DB, Me.CTabella1, riga, Errore) = False Then
                        FM.VisualizzaErrore(Errore.MessaggioErrore)
                    End If
                End If
                If Eliminato AndAlso NT.Sistema.IndiceScriptLUA.ContainsKey(Me.CTabella1.NomeTabella & "-" & 23) Then
                    For Each ScriptLUA As CLUA.CScriptLUA In NT.Sistema.IndiceScriptLUA.Item(Me.CTabella1.NomeTabella & "-" & 23)
                        CType(ScriptLUA.Script.Globals("tableview"), CLUA.TableView).Tabella = Me.CTabella1
                        CType(ScriptLUA.Script.Globals("datarow"), CLUA.DataRow).Riga = riga
                        If LUA.Esegui(ScriptLUA, Errore, True) = False Then
                            FM.VisualizzaErrore(Errore.MessaggioErrore)
                        End If
                    Next
                End If
            Else
                'GARBAGE
                Dim CancellaSenzaEntrare As Boolean
                CancellaSenzaEntrare = True
                'SCRIPTAZIONE PROGRAMMATICA
                If NT.Sistema.IndiceScript.ContainsKey(Me.CTabella1.NomeTabella & "-" & 19) Then
                    If NT.Sistema.IndiceScript(Me.CTabella1.NomeTabella & "-" & 19).Execute(FM, NT, DB, Me.CTabella1, riga, Errore) = False Then
                        FM.VisualizzaErrore(Errore.MessaggioErrore)
                        CancellaSenzaEntrare = False
                    End If
                End If
                If NT.Sistema.IndiceScriptLUA.ContainsKey(Me.CTabella1.NomeTabella & "-" & 19) Then
                    For Each ScriptLUA As CLUA.CScriptLUA In NT.Sistema.IndiceScriptLUA.Item(Me.CTabella1.NomeTabella & "-" & 19)
                        CType(ScriptLUA.Script.Globals("tableview"), CLUA.TableView).Tabella = Me.CTabella1
                        CType(ScriptLUA.Script.Globals("datarow"), CLUA.DataRow).Riga = riga
                        If LUA.Esegui(ScriptLUA, Errore, True) = False Then
                            FM.VisualizzaErrore(Errore.MessaggioErrore)
                            CancellaSenzaEntrare = False
                        End If
                    Next
                End If
                If CancellaSenzaEntrare = True Then
                    If Not DB.EliminaPerCestino(NT.Sistema, _VoceMenu.Modulo.TabellaDB.NomeTabella, GGUID, Errore) Then
                        FM.VisualizzaErrore(Errore.MessaggioErrore)
                    Else
                        Eliminato = True
                    End If
                End If
                If Eliminato AndAlso NT.Sistema.IndiceScript.ContainsKey(Me.CTabella1.NomeTabella & "-" & 20) Then
                    If NT.Sistema.IndiceScript(Me.CTabella1.NomeTabella & "-" & 20).Execute(FM, NT, DB, Me.CTabella1, riga, Errore) = False Then
                        FM.VisualizzaErrore(Errore.MessaggioErrore)
                    End If
                End If
                If Eliminato AndAlso NT.Sistema.IndiceScriptLUA.ContainsKey(Me.CTabella1.NomeTabella & "-" & 20) Then
                    For Each ScriptLUA As CLUA.CScriptLUA In NT.Sistema.IndiceScriptLUA.Item(Me.CTabella1.NomeTabella & "-" & 20)
                        CType(ScriptLUA.Script.Globals("tableview"), CLUA.TableView).Tabella = Me.CTabella1
                        CType(ScriptLUA.Script.Globals("datarow"), CLUA.DataRow).Riga = riga
                        If LUA.Esegui(ScriptLUA, Errore, True) = False Then
                            FM.VisualizzaErrore(Errore.MessaggioErrore)
                        End If
                    Next
                End If
            End If
            ' If the pending-document check fails, the method returns early. The row stays in the
            ' grid and DocumentiInSospesoDaControllare is not cleared.
            If DB.ControllaDocumentiInSospeso(NT.Sistema, Errore) = False Then
                FM.VisualizzaErrore(Errore.MessaggioErrore)
                Return
            End If
            ' Wrapping the removal in BeginDataUpdate/EndDataUpdate makes the grid refresh once.
            ' RefreshData then drops the entry from the calendar.
            If Eliminato Then
                Me.CTabella1.VistaGriglia.BeginDataUpdate()
                'cancello la riga dalla tabella dati
                CTabella1.TabellaDati.Rows.Remove(riga)
                Me.CTabella1.VistaGriglia.EndDataUpdate()
                Me.schedulerControl1.RefreshData()
            Else
                e.Allow = False
            End If
            DB.DocumentiInSospesoDaControllare.Clear()
        Catch ex As Exception
            FM.VisualizzaErrore(ex.Message)
        End Try
    End Sub
End Class
