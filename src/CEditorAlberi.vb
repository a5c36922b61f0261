' Manages the root trees stored in so_trees: it lists the non-deleted root rows in a combo editor,
' loads the chosen tree into CsAlbero1, adds new root rows and deletes a tree together with its
' descendants. ListaAlberi maps each gguid to its node name and is the shared link between the
' combo text and the tree id. CaricaListaAlberi rebuilds that map and the combo together, and the
' add and delete paths both end by calling it. The other methods find a gguid by matching the
' combo text against the stored names, ignoring case, and take the first match.
Imports System.Collections.Generic
Imports DevExpress.XtraEditors.Controls

Friend Class CEditorAlberi
  Public Sub New()

    ' Chiamata richiesta da Progettazione Windows Form.
    InitializeComponent()

    ' Aggiungi le eventuali istruzioni di inizializzazione dopo la chiamata a InitializeComponent().
    Me.BackColor = NT.ColoreSfondo
    TableLayoutPanel2.BackColor = NT.ColoreSfondo
    TableLayoutPanel1.BackColor = NT.ColoreSfondo
    Label1.Text = NT.TR("TREES")
  End Sub

  ''' <summary>
  ''' Keyed by gguid with the node name as value, so a repeated gguid in the query result would make
  ''' Add throw.
  ''' </summary>
  Dim ListaAlberi As New Dictionary(Of String, String)

  ''' <summary>
  ''' An empty id clears the tree control instead of loading anything; any other id is loaded
  ''' through CaricaAlbero, and a failure is shown from Errore.
  ''' </summary>
  Public Sub FocusRiga(ByVal GGUIDAlbero As String)
    If GGUIDAlbero = "" Then
      CsAlbero1.NodoAttuale = Nothing
      CsAlbero1.Albero.Nodes.Clear()
      Return 
    End If
    If Not CsAlbero1.CaricaAlbero(GGUIDAlbero, Errore) Then
      FM.VisualizzaErrore(Errore.MessaggioErrore)
    End If

  End Sub

  ''' <summary>
  ''' Only rows with root=1 and eli=0 are listed, ordered by name, so the first row alphabetically
  ''' becomes the selection and is loaded; with no rows the combo text is empty and the tree is
  ''' cleared.
  ''' </summary>
  Private Sub CaricaListaAlberi()
    Dim DR As DataRow
    Dim NodoPrimo as String = ""
    Dim GUIDPrimo as String = ""
    ListaAlberi.Clear()
    CsAlbero1.Albero.Nodes.Clear()
    TextEdit1.Properties.Items.Clear()
    Dim Tabella As DataTable = NT.Sistema.Tabella("SELECT * FROM so_trees WHERE eli=0 AND root=1 ORDER BY nodename")
    For Each DR In Tabella.Rows
      If NodoPrimo = "" Then 
        NodoPrimo = CStr(DR("nodename"))
        GUIDPrimo = CStr(DR("gguid"))
      End If
      TextEdit1.Properties.Items.Add(DR("nodename"))
      ListaAlberi.Add(CStr(DR("gguid")), CStr(DR("nodename")))
    Next

    TextEdit1.Text = NodoPrimo
    If NodoPrimo = "" Then
      FocusRiga("")
    Else
      FocusRiga(GUIDPrimo)
    End If

  End Sub

  Private Sub CTabella1_CambioFocusRiga(ByVal Sender As CTabella, ByVal Riga As DataRow)
  End Sub

  ''' <summary>
  ''' Empty input does nothing, and a name that matches an existing tree ignoring case (for example
  ''' "Zone" against "ZONE") is rejected before any SQL is built.
  ''' </summary>
  Public Sub AggiungiAlbero()
    Dim SQL As String
    Dim Valore As String
    Dim GGUID As String
    Valore = NT.CINPUT(NT.TR("INSERTNEWNAMETREE"), "", False)
    If Valore <>"" then
      For Each GGUID in ListaAlberi.Keys
        If UCase(ListaAlberi.Item(GGUID)) = UCase(Valore) Then
          FM.VisualizzaErrore(NT.TR("ALREADYEXISTTREE"))
          Return
        End If
      Next
      ' Each column name ends with a comma, and Mid then drops the last character, so "...dsq2,"
      ' becomes "...dsq2) VALUES('"; the values list is closed the same way further down.
      SQL = "INSERT INTO so_trees ("
      SQL = SQL & "gguid,"
      SQL = SQL & "tid,"
      SQL = SQL & "eli,"
      SQL = SQL & "arc,"
      SQL = SQL & "ut,"
      SQL = SQL & "uta,"
      SQL = SQL & "exp,"
      SQL = SQL & "gguidp,"
      SQL = SQL & "ind,"
      SQL = SQL & "nodename,"
      SQL = SQL & "root,"
      SQL = SQL & "utc,"
      SQL = SQL & "tidc,"
      SQL = SQL & "tap,"
      SQL = SQL & "dsp,"
      SQL = SQL & "dsc,"
      SQL = SQL & "dsq1,"
      SQL = SQL & "dsq2,"
      SQL = Mid(SQL,1,Len(SQL)-1) &") VALUES('"
      ' The values follow the column order: a new Guid, eli and arc at 0, an empty gguidp so the
      ' row has no parent, ind from DB.RecuperaIND, root=1, and text passed through CONVAP before
      ' it is quoted.
      SQL = SQL & Guid.NewGuid.ToString &"',"
      SQL = SQL & NT.NTID() &","
      SQL = SQL & "0,"
      SQL = SQL & "0,"
      SQL = SQL & "'"& NT.CONVAP(NT.Sistema.NomeUtente) &"',"
      SQL = SQL & "'"& NT.Sistema.IDUtente &"',"
      SQL = SQL & "'',"
      SQL = SQL & "'',"
      SQL = SQL & DB.RecuperaIND("so_trees", NT.Sistema) &","
      SQL = SQL & "'"& NT.CONVAP(Valore) &"',"
      SQL = SQL & "1,"
      SQL = SQL & "'"& NT.CONVAP(NT.Sistema.NomeUtente) &"',"
      SQL = SQL & NT.NTID() &","
      SQL = SQL & "'',"
      SQL = SQL & "'',"
      SQL = SQL & "'',"
      SQL = SQL & "0,"
      SQL = SQL & "0,"
      SQL = Mid(SQL, 1, Len(SQL) - 1) & ")"
      If Not NT.Sistema.EseguiSQL(SQL, Errore, "266", False) Then
        FM.VisualizzaErrore(Errore.MessaggioErrore)
        Return
      End If
      NT.Sistema.Tabella("SELECT * FROM so_trees WHERE eli=0 AND root=1 ORDER BY ind")
      ' The reload selects the first tree alphabetically, so the loop afterwards puts the new name
      ' back into the combo.
      CaricaListaAlberi()
      For Each GGUID in ListaAlberi.Keys
        If UCase(ListaAlberi.Item(GGUID)) = UCase(Valore) Then
          TextEdit1.Text = Valore
          return
        End If
      Next
    End If
  End Sub

  Public Sub EliminaAlbero()
    Dim GGUID As String
    Dim GGUIDSelezionato as String = ""
    Dim Tabella As DataTable
    Dim CRef As String
    Dim DR As DataRow
    Dim Parametri As Dictionary(Of String, Object)
    Dim Lista2 as new List(Of String)
    Dim LL As String
    For Each GGUID in ListaAlberi.Keys
      If UCase(ListaAlberi.Item(GGUID)) = UCase(TextEdit1.Text) Then
        GGUIDSelezionato = GGUID
        Exit For
      End If
    Next
    If GGUIDSelezionato = "" Then
      FM.VisualizzaErrore(NT.TR("SELECTTREETODELETE"))
      Return 
    End If
    ' Deletion is refused if any field of type 22 has a TREE parameter equal to the selected
    ' gguid.
    CRef = "SELECT param FROM so_fields WHERE fieldtype=22"
    Tabella = NT.Sistema.Tabella(CRef)
    For Each DR In Tabella.Rows
      Parametri = NT.ConvertiInDizionario(DR("param"))
      If Not IsNothing(Parametri) Then
        If Parametri.ContainsKey("TREE") Then
          If Parametri.Item("TREE") = GGUIDSelezionato Then
            FM.VisualizzaErrore(NT.TR("IMPODELETETREEINSFIELD"))
            Return
          End If
        End If
      End If
    Next
    ' Any answer except No goes ahead. Rows are deleted one by one, and the first failure stops
    ' the loop, leaving earlier rows deleted and the list not reloaded.
    If NT.CBOX(NT.TR("CONFIRMDELETETREE") &" ("& TextEdit1.Text & ")", FMessaggio.TipoPulsanti.SINO, FMessaggio.TipoIcona.Domanda, "OK") <> FMessaggio.TipoMessaggio.No then
      GGUIDAlbero(GGUIDSelezionato, Lista2)
      For each LL in Lista2
        If Not DB.EliminaDefinitivamenteLight(NT.Sistema, "so_trees", LL, Errore) Then
          FM.VisualizzaErrore(Errore.MessaggioErrore)
          Return 
        End If
      Next
      CaricaListaAlberi()
    End If

  End Sub

  Private Sub CTabella1_EventoBottonePremuto(ByVal sender As Object, ByVal e As DevExpress.XtraBars.Docking2010.ButtonEventArgs, ByVal Verbo As String)
    Select Case  Verbo
    Case "AGGIUNGI"
      AggiungiAlbero()
    Case "ELIMINA"
      EliminaAlbero()
    End Select
    Return 
  End Sub

  'Di questo root torna tutti gli Idalbero
  Public Sub GGUIDAlbero(ByVal GGUIDRoot As String, ByRef Lista As List(Of String))
    Dim Tabella As DataTable
    Dim DR As DataRow
    Lista.Add(GGUIDRoot)
    Tabella = NT.Sistema.Tabella("SELECT gguid FROM so_trees WHERE gguidp='"& NT.CONVAP(GGUIDRoot) &"'")
    For Each DR in Tabella.Rows
      GGUIDAlbero(CStr(DR("gguid")), Lista)
    Next
  End Sub

  ''' <summary>
  ''' Wraps CaricaListaAlberi so that any exception becomes error code E184 with its message and a
  ''' False result.
  ''' </summary>
  Public Function CaricaAlberi(ByRef errore As CPocketSell.CErrore) As Boolean
    Try
      CaricaListaAlberi()
    Catch EX As Exception
      errore.CodiceErrore = "E184"
      errore.MessaggioErrore = EX.Message
      Return false
    End Try
    Return True
  End Function

  ''' <summary>
  ''' The old name is matched exactly, not ignoring case, and the gguid is kept, so only the
  ''' displayed name changes in the combo and in ListaAlberi.
  ''' </summary>
  Private Sub CsAlbero1_RinominatoNodoRadice(ByVal Senderd As Object, ValoreOLD As String, Nodo As DevExpress.XtraTreeList.Nodes.TreeListNode) Handles CsAlbero1.RinominatoNodoRadice
    TextEdit1.Text = CStr(Nodo.GetValue(0))
    Dim GUID As String = ""
    For Each Chiave As String In ListaAlberi.Keys
      If ListaAlberi.Item(Chiave) = ValoreOLD Then
        GUID = Chiave
        Exit For
      End If
    Next
    TextEdit1.Properties.Items.Remove(ValoreOLD)
    TextEdit1.Properties.Items.Add(Nodo.GetValue(0))
    ListaAlberi.Remove(GUID)
    ListaAlberi.Add(GUID, CStr(Nodo.GetValue(0)))
  End Sub

  Private Sub CTabella1_PremutoGuida(ByVal sender As Object)
    If Not NT.LinkRedirect("tree", Errore) Then
            FM.VisualizzaErrore(Errore.MessaggioErrore)
    End If
  End Sub

    ''' <summary>
    ''' When the text matches no stored name, the current tree stays loaded.
    ''' </summary>
    Private Sub TextEdit1_SelectedValueChanged(sender As Object, e As EventArgs) Handles TextEdit1.SelectedValueChanged
        Dim Gguid As String = ""
        For Each Chiave As String In ListaAlberi.Keys
            If UCase(ListaAlberi.Item(Chiave)) = UCase(TextEdit1.Text) Then
                Gguid = Chiave
                Exit For
            End If
        Next
        If Gguid <> "" Then 
            FocusRiga(Gguid) 
        End If
  End Sub

    ''' <summary>
    ''' Buttons are told apart by Tag: 1 adds and 2 deletes, and any other tag does nothing.
    ''' </summary>
    Private Sub TextEdit1_ButtonPressed(sender As Object, e As ButtonPressedEventArgs) Handles TextEdit1.ButtonPressed
        If e.Button.Tag = 1 then
            AggiungiAlbero() 
        End If
        If e.Button.Tag = 2 then
            EliminaAlbero() 
        End If
  End Sub
End Class
