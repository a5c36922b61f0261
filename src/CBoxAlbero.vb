' Drop-down control that shows a tree read from the so_trees table, lets the user pick one node,
' and writes the pick back to the caller. CaricaAlbero builds the nodes below a given root gguid
' through the recursive CaricaNodi, and SelezionaGGUID can then mark the current value.
' NodoAttuale is the shared selection: a click sets it, NodeCellStyle paints it, and the OK button
' commits it. The caller must set Contenitore, Campo and either ControlloPadre or TabellaPadre
' with RigaAttuale before a button is pressed.
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraGrid.Columns
Imports Newtonsoft.Json
Imports Zenrerex.CPocketSell
Imports DevExpress.XtraTreeList
Imports DevExpress.XtraTreeList.Nodes
Imports DevExpress.XtraEditors
Imports System.Math
Imports DevExpress.XtraSpreadsheet.Model
Imports DevExpress.XtraPrinting.Export.Pdf
Imports DevExpress.XtraCharts.Native

Friend Class CBoxAlbero
    Inherits UserControl

    ''' <summary>
    ''' Popup that hosts this control. Both buttons close it, so it must be assigned before either
    ''' is clicked.
    ''' </summary>
    Public Contenitore As ToolStripDropDown

    ''' <summary>
    ''' Holds the so_trees rows only while CaricaAlbero builds the nodes, because CaricaNodi filters
    ''' it on each level.
    ''' </summary>
    Private Tabella As DataTable = Nothing
    Private _Campo As CDati.CCampoControllo = Nothing

    Private _RigaAttuale As DataRow = Nothing

    Private _ControlloPadre As IControlloCampo = Nothing

    Private _TabellaPadre As CTabella = Nothing

    Private NodoRadice As TreeListNode = Nothing
    ''' <summary>
    ''' Selected node. It stays Nothing until a click or SelezionaGGUID sets it, and OK does nothing
    ''' but close while it is Nothing.
    ''' </summary>
    Private NodoAttuale As TreeListNode = Nothing

    ''' <summary>
    ''' Shared so every instance reuses one font when highlighting the selected node.
    ''' </summary>
    Private Shared ReadOnly FontNodoAttuale As New Font("Calibri", 10, FontStyle.Bold)

    Public Property Campo() As CDati.CCampoControllo
        Get
            Return _Campo
        End Get
        Set(ByVal value As CDati.CCampoControllo)
            _Campo = value
        End Set
    End Property

    Public Property RigaAttuale() As DataRow
        Get
            Return _RigaAttuale
        End Get
        Set(ByVal value As DataRow)
            _RigaAttuale = value
        End Set
    End Property

    Public Property ControlloPadre() As IControlloCampo
        Get
            Return _ControlloPadre
        End Get
        Set(ByVal value As IControlloCampo)
            _ControlloPadre = value
        End Set
    End Property

    Public Sub New()
        InitializeComponent()

        Me.TableLayoutPanel1.Left = 0
        Me.TableLayoutPanel1.Top = 0

        Me.Width = Me.TableLayoutPanel1.Width
        Me.Height = Me.TableLayoutPanel1.Height

        Me.Albero.LookAndFeel.SkinName = SkinControllo
        Me.BackColor = NT.ColoreSfondoFinestre
        Me.TableLayoutPanel1.BackColor = NT.ColoreSfondoFinestre
        Me.TableLayoutPanel2.BackColor = NT.ColoreSfondoFinestre
        Me.SimpleButton4.Text = NT.TR("OK")
        Me.SimpleButton1.Text = NT.TR("RESET2")
    End Sub

    Public Property TabellaPadre() As CTabella
        Get
            Return _TabellaPadre
        End Get
        Set(ByVal value As CTabella)
            _TabellaPadre = value
        End Set
    End Property

    ''' <summary>
    ''' Returns False with a message when the root gguid is not among the non-deleted rows. It also
    ''' returns False with code E167 when loading throws.
    ''' </summary>
    Public Function CaricaAlbero(ByVal GGUIDRadice As String, ByRef errore As CErrore) As Boolean
        errore.Reset()

        Try
            Tabella = NT.Sistema.Tabella("SELECT * FROM " & "so_trees" & " WHERE " & "eli" & "=0 " & " ORDER BY ind")
            Dim RR As DataRow() = Tabella.Select("gguid='" & GGUIDRadice & "'")

            If RR.Count = 0 Then
                errore.MessaggioErrore = "Impossibile trovare l'Albero richiesto."
                Return False
            End If

            ' Clears any earlier tree so the control can be reloaded with another root.
            Albero.Nodes.Clear()
            NodoRadice = Nothing

            ' The root row itself is not added. Its children become top-level nodes because the
            ' parent node is Nothing. For example, with root A, row B (gguidp A) and row C (gguidp
            ' B), B is appended at top level and C is appended under B.
            CaricaNodi(RR(0)("gguid"), NodoRadice)

            NodoAttuale = NodoRadice
            Albero.Refresh()

            Tabella.Dispose()
        Catch ex As Exception
            errore.CodiceErrore = "E167"
            errore.MessaggioErrore = ex.Message
            Return False
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Depth-first build: each row whose gguidp equals GGUIDPadre becomes a child, and the method
    ''' recurses on that row's gguid. Order follows the ind sort of Tabella.
    ''' </summary>
    Public Sub CaricaNodi(ByVal GGUIDPadre As String, ByVal NodoPadre As TreeListNode)
        Dim RR As DataRow() = Tabella.Select("gguidp='" & GGUIDPadre & "'")

        ' A top-level call has no parent node, so the expand step is skipped for that call.
        If RR.Count > 0 And Not IsNothing(NodoPadre) Then
            NodoPadre.Expanded = True
        End If

        For Each R In RR
            ' The cell value keeps the raw nodename as Valore and its translation as Descrizione.
            ' OK writes Valore to the field and passes the whole object to the bound control.
            Dim NN As TreeListNode = Me.Albero.AppendNode(New Object() {New CDati.CValoriElenco With {.Valore = R("nodename"), .Descrizione = NT.TRD(R("nodename"))}}, NodoPadre)
            ' Tag is a one-element array holding the gguid. SelezionaGGUID and OK both read
            ' Tag(0).
            NN.Tag = New Object() {R("gguid")}
            CaricaNodi(R("gguid"), NN)
            NN.Expanded = True
        Next
    End Sub

    ''' <summary>
    ''' Paints only the node held in NodoAttuale, so each change to it is followed by
    ''' Albero.Refresh.
    ''' </summary>
    Private Sub AlberoN_NodeCellStyle(sender As Object, e As GetCustomNodeCellStyleEventArgs) Handles Albero.NodeCellStyle
        If Not IsNothing(NodoAttuale) Then
            If e.Node.Equals(NodoAttuale) Then
                e.Appearance.BackColor = NT.ColoreFocusSfondoRiga
                e.Appearance.Font = FontNodoAttuale
            End If
        End If
    End Sub

    Private Sub AlberoN_MouseLeave(sender As Object, e As EventArgs) Handles Albero.MouseLeave
        Albero.Cursor = Cursors.Default
    End Sub

    Private Sub AlberoN_MouseMove(sender As Object, e As MouseEventArgs) Handles Albero.MouseMove
        ' The hand cursor is shown only when the column is editable and the pointer is over a
        ' node.
        If TreeListColumn1.OptionsColumn.ReadOnly = False Then
            If Not IsNothing(Albero.CalcHitInfo(New Point(e.X, e.Y)).Node) Then
                Albero.Cursor = Cursors.Hand
            Else
                Albero.Cursor = Cursors.Default
            End If
        End If
    End Sub

    Private Sub Albero_Click(sender As Object, e As EventArgs) Handles Albero.Click
        NodoAttuale = Albero.FocusedNode
        Albero.Refresh()
    End Sub

    ''' <summary>
    ''' Clears the selection and then searches each top-level subtree in turn. If no node matches,
    ''' NodoAttuale stays Nothing.
    ''' </summary>
    Public Sub SelezionaGGUID(ByVal GGUIDNodo As String)
        NodoAttuale = Nothing
        For Each NN As TreeListNode In Albero.Nodes
            SelezionaGGUID(NN, GGUIDNodo)
            If Not IsNothing(NodoAttuale) Then
                Exit For
            End If
        Next
        Albero.Refresh()
    End Sub

    ''' <summary>
    ''' The search checks this node first, then its children, and stops at the first match because
    ''' the loop exits once NodoAttuale is set.
    ''' </summary>
    Public Sub SelezionaGGUID(ByVal Nodo As TreeListNode, ByVal GGUIDNodo As String)
        If Nodo.Tag(0) = GGUIDNodo Then
            NodoAttuale = Nodo
            Albero.Refresh()
            Exit Sub
        End If

        For Each NN As TreeListNode In Nodo.Nodes
            SelezionaGGUID(NN, GGUIDNodo)
            If Not IsNothing(NodoAttuale) Then
                Exit For
            End If
        Next

    End Sub

    ''' <summary>
    ''' Reset clears both the display field and its "gguid_" companion field, in the parent field
    ''' list and in the grid row, before closing.
    ''' </summary>
    Private Sub SimpleButton1_Click(sender As Object, e As EventArgs) Handles SimpleButton1.Click
        If Not IsNothing(_ControlloPadre) Then
            _ControlloPadre.ElencoCampi("gguid_" & _Campo.NomeCampo).ValoreCampo = ""
            _ControlloPadre.ElencoCampi(_Campo.NomeCampo).ValoreCampo = ""
            If Not IsNothing(_ControlloPadre.ElencoCampi(_Campo.NomeCampo).Controllo) Then
                _ControlloPadre.ElencoCampi(_Campo.NomeCampo).Controllo.ValoreCampo(False) = ""
            End If
        End If

        ' The grid edit runs only when both a table and a row are set. BeginDataUpdate and
        ' EndDataUpdate bracket the three writes so the view refreshes once.
        If Not IsNothing(_TabellaPadre) And Not IsNothing(_RigaAttuale) Then
            Me._TabellaPadre.VistaGriglia.BeginDataUpdate()
            _RigaAttuale("NN") = True
            _RigaAttuale(_Campo.NomeCampo) = ""
            _RigaAttuale("gguid_" & _Campo.NomeCampo) = ""
            Me._TabellaPadre.VistaGriglia.EndDataUpdate()
        End If

        Contenitore.Close()
    End Sub

    Private Sub SimpleButton4_Click(sender As Object, e As EventArgs) Handles SimpleButton4.Click
        If IsNothing(NodoAttuale) Then
            Contenitore.Close()
            Exit Sub
        End If

        If Not IsNothing(_ControlloPadre) Then
            ' The "gguid_" field gets the node's gguid, and the plain field gets the node name.
            _ControlloPadre.ElencoCampi("gguid_" & _Campo.NomeCampo).ValoreCampo = NodoAttuale.Tag(0)
            _ControlloPadre.ElencoCampi(_Campo.NomeCampo).ValoreCampo = NodoAttuale.GetValue(0).valore
            If Not IsNothing(_ControlloPadre.ElencoCampi(_Campo.NomeCampo).Controllo) Then
                _ControlloPadre.ElencoCampi(_Campo.NomeCampo).Controllo.ValoreCampo(False) = NodoAttuale.GetValue(0)
            End If
        End If

        If Not IsNothing(_TabellaPadre) And Not IsNothing(_RigaAttuale) Then
            Me._TabellaPadre.VistaGriglia.BeginDataUpdate()
            _RigaAttuale("NN") = True
            _RigaAttuale(_Campo.NomeCampo) = NodoAttuale.GetValue(0).valore
            _RigaAttuale("gguid_" & _Campo.NomeCampo) = NodoAttuale.Tag(0)
            Me._TabellaPadre.VistaGriglia.EndDataUpdate()
        End If

        Contenitore.Close()
    End Sub

End Class
