' Dialog that edits a stored list of value and color pairs. Assigning Campo reads the list named
' by the field's "glist" parameter, fills a two-column grid and keeps the stored JSON text. The OK
' button turns the remaining grid rows back into JSON. Campo must be set before OK is pressed,
' because the save step reads the same "glist" key. The row in so_lists is only updated when the
' new JSON text differs from the text read at load, and ElencoSalvato tells the caller whether
' that write happened.
Imports Newtonsoft.Json
Imports DevExpress.XtraEditors
Friend Class FEditorElenco
    Public ElencoSalvato As Boolean = False
    Dim _Campo As CDati.CCampoControllo = Nothing
    ''' <summary>
    ''' Holds listvalue exactly as read from so_lists. It stays empty when no row matches, so even
    ''' an empty grid, which serializes to "[]", counts as a change and is written.
    ''' </summary>
    Dim ElencoAttuale As String = ""

    Public Sub New()

        ' Chiamata richiesta da Progettazione Windows Form.
        InitializeComponent()
        CTabella1.VisualizzaBottoniSettaggi = False
        CTabella1.VistaGriglia.OptionsCustomization.AllowColumnMoving = False
        CTabella1.VistaGriglia.OptionsCustomization.AllowColumnResizing = False
        CTabella1.VistaGriglia.OptionsCustomization.AllowFilter = False
        CTabella1.VistaGriglia.OptionsCustomization.AllowSort = False
        Me.LookAndFeel.SkinName = SkinFinestra
        Me.BackColor = NT.ColoreSfondo
        TableLayoutPanel1.BackColor = NT.ColoreSfondo
        CTabella1.Sfondo = NT.ColoreSfondo
        SimpleButton4.Text = NT.TR("OK")
    End Sub
    Private Sub SimpleButton4_Click(sender As Object, e As EventArgs) Handles SimpleButton4.Click
        Dim dizelementi As New List(Of Object)
        ' Commits a cell that is still being edited, so its value reaches the DataTable before the
        ' rows are read.
        CTabella1.VistaGriglia.CloseEditor()
        CTabella1.VistaGriglia.PostEditor()
        Dim t As DataTable = CTabella1.Griglia.DataSource
        For Each r As DataRow In t.Rows
            ' Deleted rows are skipped because their field values cannot be read. The other rows
            ' are written as {"v":value,"c":color} in table order.
            If r.RowState <> DataRowState.Deleted Then
                Dim dizel As New Dictionary(Of String, Object)
                dizel.Add("v", r("valore"))
                dizel.Add("c", r("colore"))
                dizelementi.Add(dizel)
            End If
        Next
        Dim serialstring As String = JsonConvert.SerializeObject(dizelementi)
        If serialstring <> ElencoAttuale Then
            Dim s As String
            s = "UPDATE so_lists SET tid=" & NT.NTID() & ",ut='" & NT.CONVAP(NT.Sistema.NomeUtente) & "',listvalue='" & NT.CONVAP(serialstring) & "' WHERE gguid='" & NT.CONVAP(CStr(Campo.Parametri("glist"))) & "'"
            ' On failure the dialog stays open and ElencoSalvato stays False, so the user can
            ' press OK again.
            If Not NT.Sistema.EseguiSQL(s, Errore, "258", False) Then
                FM.VisualizzaErrore(Errore.MessaggioErrore)
                Exit Sub
            End If
            ElencoSalvato = True
        End If
        Me.Close()
    End Sub


    Public Property Campo As CDati.CCampoControllo
        Get
            Return Me._Campo
        End Get
        Set(value As CDati.CCampoControllo)
            ' The field is stored before loading starts, so it stays set even when a later step
            ' fails and leaves the property early.
            Me._Campo = value
            Dim t As New DataTable
            Dim c2 As New DataColumn
            c2.ColumnName = "valore"
            c2.DataType = Type.GetType("System.String")
            t.Columns.Add(c2)
            c2 = New DataColumn
            c2.ColumnName = "colore"
            c2.DataType = Type.GetType("System.Int32")
            t.Columns.Add(c2)
            DB.CreaColonneBase(t)

            Dim el As List(Of Dictionary(Of String, Object)) = DB.RecuperaElenco(CStr(Me._Campo.Parametri("glist")), NT.Sistema, Errore)
            If IsNothing(el) Then
                FM.VisualizzaErrore(Errore.MessaggioErrore)
                Exit Property
            End If

            Dim tt As DataTable = NT.Sistema.Tabella("SELECT listname,listvalue FROM so_lists WHERE gguid='" & NT.CONVAP(CStr(Me._Campo.Parametri("glist"))) & "'")
            If tt.Rows.Count > 0 Then
                Me.Text = tt.Rows(0).Item("listname")
                ElencoAttuale = tt.Rows(0).Item("listvalue")
            Else
                Me.Text = ""
            End If
            CTabella1.SelezioneMultipla = False
            If IsNothing(DB.AggiungiColonnaGriglia(NT.Sistema, CTabella1.VistaGriglia, CTabella1, New CDati.CCampo(CDati.TipoCampo.Testo, "valore", NT.TR("VALUE"), 50, NT.ColoreTestoColonna, NT.ColoreSfondoColonna), True, Errore, False)) Then
                FM.VisualizzaErrore(Errore.MessaggioErrore)
                Exit Property
            End If

            Dim gc As DevExpress.XtraGrid.Columns.GridColumn = DB.AggiungiColonnaGriglia(NT.Sistema, CTabella1.VistaGriglia, CTabella1, New CDati.CCampo(CDati.TipoCampo.Colore, "colore", NT.TR("COLOR"), 150, NT.ColoreTestoColonna, NT.ColoreSfondoColonna), True, Errore, False)
            If IsNothing(gc) Then
                FM.VisualizzaErrore(Errore.MessaggioErrore)
                Exit Property
            End If
            gc.OptionsColumn.FixedWidth = True
            Dim i As Integer = 0
            For Each dd As Dictionary(Of String, Object) In el
                Dim rr As DataRow = t.NewRow
                rr.Item("gguid") = DB.GGUIDCORTO()
                rr.Item("valore") = dd.Item("v").ToString
                rr.Item("colore") = CInt(dd.Item("c"))
                ' ind records each item's position (0, 1, 2, and so on) in the loaded list's
                ' order. The gguid, ind, NN and CC columns are not added above, so the table
                ' relies on DB.CreaColonneBase for them.
                rr.Item("ind") = i
                rr.Item("NN") = False
                rr.Item("CC") = 0
                i = i + 1
                t.Rows.Add(rr)
            Next
            CTabella1.TabellaDati = t
        End Set
    End Property
End Class
