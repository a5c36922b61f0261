' Runs a dialog that edits a list of comment definitions for one parent table. Each definition has
' a description, a target table and a set of FROM/TO field mappings. Setting tablenamePadre builds
' the grid and its DataTable. Commenti must be set after that, because it adds rows to the table
' the first property assigned. Mappings are kept per row as a JSON string. A hyperlink cell opens
' FAbbinamenti to edit them and writes the result back. The OK button commits pending edits, sets
' StatoCommenti and closes.
Imports Newtonsoft.Json

Friend Class FCommentiDOC

    ''' <summary>
    ''' Becomes True only through the OK button. Closing the dialog any other way leaves it False.
    ''' </summary>
    Public StatoCommenti As Boolean = False
    Private _tablenamePadre As String = ""

    Public Sub New()

        ' Chiamata richiesta da Progettazione Windows Form.
        InitializeComponent()

        ' Assegna il tema alla finestra control box e funzioni
        LookAndFeel.SkinName = MMain.SkinFinestra

        ' Assegna i colori alle varie parti
        Me.BackColor = NT.ColoreSfondo

        TableLayoutPanel1.BackColor = NT.ColoreSfondo
        TableLayoutPanel3.BackColor = NT.ColoreSfondo
        CTabella1.Sfondo = NT.ColoreSfondo
        ' Shows the settings and help buttons and hides the table button. The help button raises
        ' PremutoGuida, handled at the end of the class.
        CTabella1.VisualizzaBottoniSettaggi = True
        CTabella1.VisualizzaBottoneTabella = False
        CTabella1.VisualizzaBottoneGuida = True

        SimpleButton4.Text = NT.TR("OK")

    End Sub

    Public Property tablenamePadre As String
        Get
            Return _tablenamePadre
        End Get
        Set(ByVal Value As String)
            ' Setting the name drives all of the grid construction below, and the other members
            ' read the stored value afterwards.
            _tablenamePadre = Value

            ' The new table is filled with columns and assigned to CTabella1 only at the end of
            ' the setter.
            Dim TD As New DataTable


            ' Creazione tabella dati
            DB.CreaCTabellaDB(NT.Sistema, _tablenamePadre)

            ' Modifica altezza riga titolo. Assegna altezza riga titolo
            CTabella1.VistaGriglia.ColumnPanelRowHeight = 60


            ' Disabilita filtro e ordinamento
            CTabella1.VistaGriglia.OptionsCustomization.AllowFilter = False
            CTabella1.VistaGriglia.OptionsCustomization.AllowSort = False
            CTabella1.VistaGriglia.OptionsCustomization.AllowColumnMoving = False ' Disablita spostamento colonne

            ' Asssegna tabella dati
            Dim Colonna1 As New DataColumn

            Colonna1.ColumnName = "descrizione"
            Colonna1.DataType = System.Type.GetType("System.String")
            TD.Columns.Add(Colonna1)

            Dim GridColumn2 As DevExpress.XtraGrid.Columns.GridColumn = Nothing

            GridColumn2 = DB.AggiungiColonnaGriglia(NT.Sistema, CTabella1.VistaGriglia, CTabella1, New CDati.CCampo("descrizione", _tablenamePadre, CDati.TipoCampo.Testo), True, Errore, False)

            ' AggiungiColonnaGriglia returns Nothing on failure and fills Errore. Returning here
            ' leaves TabellaDati unassigned.
            If IsNothing(GridColumn2) Then
                FM.VisualizzaErrore(Errore.MessaggioErrore)
                Return
            End If

            ' Fixed 170-pixel width with wrapped, vertically centred headers lets long translated
            ' captions fit the 60-pixel header row set above.
            GridColumn2.OptionsColumn.FixedWidth = True
            GridColumn2.Width = 170
            GridColumn2.AppearanceCell.BackColor = Color.MintCream
            GridColumn2.AppearanceHeader.Options.UseTextOptions = True
            GridColumn2.AppearanceHeader.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Center
            GridColumn2.AppearanceHeader.TextOptions.WordWrap = DevExpress.Utils.WordWrap.Wrap


            GridColumn2.Caption = NT.TR("COMMENTDESC")


            Dim Colonna2 As New DataColumn

            Colonna2.ColumnName = "tabella"
            Colonna2.DataType = System.Type.GetType("System.String")
            TD.Columns.Add(Colonna2)

            GridColumn2 = Nothing

            ' This column is declared as an ElencoTabelle field, so its cell editor is whatever
            ' AggiungiColonnaGriglia supplies for that type.
            GridColumn2 = DB.AggiungiColonnaGriglia(NT.Sistema, CTabella1.VistaGriglia, CTabella1, New CDati.CCampo("tabella", _tablenamePadre, CDati.TipoCampo.ElencoTabelle), True, Errore, False)

            If IsNothing(GridColumn2) Then
                FM.VisualizzaErrore(Errore.MessaggioErrore)
                Return
            End If

            GridColumn2.OptionsColumn.FixedWidth = True
            GridColumn2.Width = 170
            GridColumn2.AppearanceCell.BackColor = Color.MintCream
            GridColumn2.AppearanceHeader.Options.UseTextOptions = True
            GridColumn2.AppearanceHeader.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Center
            GridColumn2.AppearanceHeader.TextOptions.WordWrap = DevExpress.Utils.WordWrap.Wrap


            GridColumn2.Caption = NT.TR("TABLECONTACOMMENT")

            ' tabbinamenti holds only the link caption. abbinamenti holds the mappings as JSON and
            ' gets no grid column here.
            Dim Colonna3 As New DataColumn
            Colonna3.ColumnName = "tabbinamenti"
            Colonna3.DataType = System.Type.GetType("System.String")
            TD.Columns.Add(Colonna3)

            Dim Colonna4 As New DataColumn
            Colonna4.ColumnName = "abbinamenti"
            Colonna4.DataType = System.Type.GetType("System.String")
            TD.Columns.Add(Colonna4)

            Dim CC1 As New DevExpress.XtraGrid.Columns.GridColumn
            CC1.FieldName = "tabbinamenti"
            CC1.Caption = NT.TR("MATCH")
            CC1.Width = 150

            ' Using the current column count as the visible index places the link column last.
            CC1.VisibleIndex = CTabella1.VistaGriglia.Columns.Count
            Dim RILE_campo_abbin As New DevExpress.XtraEditors.Repository.RepositoryItemHyperLinkEdit()
            ' Hiding the text editor stops typing in the cell. A click raises Click, which opens
            ' the mapping dialog through PremoAbbinamenti.
            RILE_campo_abbin.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.HideTextEditor
            AddHandler RILE_campo_abbin.Click, AddressOf PremoAbbinamenti
            CC1.ColumnEdit = RILE_campo_abbin

            CTabella1.VistaGriglia.Columns.Add(CC1)

            CTabella1.TabellaDati = TD
        End Set
    End Property

    Public WriteOnly Property Commenti As List(Of Object)
        Set(ByVal Value As List(Of Object))
            ' Reuses the table built by tablenamePadre, so the gguid, ind, NN and CC columns must
            ' already exist there or the assignments fail.
            Dim TD As DataTable = CTabella1.TabellaDati

            If Not IsNothing(Value) Then

                Dim i As Integer = 0
                ' Each item is read by the keys DESC, TAB and ABBI. ind counts 0, 1, 2… in list
                ' order, each row gets a fresh GUID, and ABBI is re-serialized to JSON.
                For Each row2 In Value
                    Dim nuovariga As DataRow = TD.NewRow
                    nuovariga("gguid") = Guid.NewGuid.ToString
                    nuovariga("ind") = i
                    nuovariga("NN") = False
                    nuovariga("CC") = 0
                    nuovariga("descrizione") = row2("DESC").ToString
                    nuovariga("tabella") = row2("TAB").ToString
                    nuovariga("abbinamenti") = JsonConvert.SerializeObject(row2("ABBI"))
                    nuovariga("tabbinamenti") = NT.TR("IMPOST")
                    TD.Rows.Add(nuovariga)
                    i += 1
                Next

            End If
            CTabella1.TabellaDati = TD

        End Set
    End Property

    Private Sub PremoAbbinamenti(sender As Object, e As EventArgs)
        ' With no focused row GetDataRow yields Nothing, and the user is told to select one.
        Dim riga As DataRow = CTabella1.VistaGriglia.GetDataRow(CTabella1.VistaGriglia.FocusedRowHandle)
        If IsNothing(riga) Then
            FM.VisualizzaErrore(NT.TR("SELECTROWMODIFY"))
            Return
        End If
        ' Mappings need a target table, so a row with an empty table stops here.
        If riga.Item("tabella") = "" Then
            FM.VisualizzaErrore(NT.TR("SELECTTABLERCOMMENT"))
            Return
        End If

        ' Each JSON element must be an object with FROM and TO. For example,
        ' [{"FROM":"a","TO":"b"}] becomes one dictionary FROM=a, TO=b.
        Dim ABBI As List(Of Object) = JsonConvert.DeserializeObject(Of List(Of Object))(riga.Item("abbinamenti"))
        Dim ABBINAMENTI As New List(Of Object)

        If Not IsNothing(ABBI) Then
            For Each abb As Newtonsoft.Json.Linq.JObject In ABBI
                Dim rr As New Dictionary(Of String, String)
                rr.Add("FROM", abb("FROM").ToString)
                rr.Add("TO", abb("TO").ToString)
                ABBINAMENTI.Add(rr)
            Next
        End If
        Dim fabb As New FAbbinamenti
        fabb.NomeTabellaPadre = _tablenamePadre
        fabb.Abbinamenti = ABBINAMENTI
        fabb.NomeTabellaFiglio = riga.Item("tabella")
        fabb.Text = NT.TR("") + " " & _tablenamePadre & " " + NT.TR("TO") + " " & riga.Item("tabella")
        fabb.ShowDialog()


        ' Only a confirmed dialog replaces the JSON. Otherwise the row keeps its previous
        ' mappings.
        If fabb.AbbinamentoCorretto Then
            Dim J_Abbinamenti As New List(Of Object)

            ' Rows deleted in the child grid are skipped, because a deleted DataRow's values
            ' cannot be read. Each remaining row maps valori to FROM and nomecampo to TO.
            Dim dt As DataTable = CType(fabb.CTabella1.Griglia.DataSource, DataTable)
            For Each xRow As DataRow In dt.Rows
                If xRow.RowState <> DataRowState.Deleted Then
                    Dim D1 As New Dictionary(Of String, String)
                    D1.Add("FROM", xRow("valori"))
                    D1.Add("TO", xRow("nomecampo"))
                    J_Abbinamenti.Add(D1)
                End If
            Next

            ' The whole mapping list is replaced, not merged with the previous one.
            riga.Item("abbinamenti") = JsonConvert.SerializeObject(J_Abbinamenti)
        End If



    End Sub


    Private Sub CTabella1_RigaAggiunta(Tabella As CTabella, Riga As DataRow) Handles CTabella1.RigaAggiunta
        ' A new row gets the link caption and an empty JSON array. PremoAbbinamenti then reads
        ' "[]" as a list with no mappings.
        CTabella1.VistaGriglia.BeginDataUpdate()

        Riga.Item("tabbinamenti") = NT.TR("IMPOST")
        Riga.Item("abbinamenti") = "[]"

        CTabella1.VistaGriglia.EndDataUpdate()
    End Sub

    Private Sub SimpleButton4_Click(sender As Object, e As EventArgs) Handles SimpleButton4.Click
        ' Commits any cell still being edited, so the last typed value reaches the table before
        ' the caller reads it.
        Me.CTabella1.VistaGriglia.CloseEditor()
        Me.CTabella1.VistaGriglia.PostEditor()
        StatoCommenti = True
        Me.Close()
    End Sub

    Private Sub CTabella1_PremutoGuida(sender As Object) Handles CTabella1.PremutoGuida
        ' Opens the "comment" help link and shows the error if redirecting fails.
        If Not NT.LinkRedirect("comment", Errore) Then
            FM.VisualizzaErrore(Errore.MessaggioErrore)
            Return
        End If

    End Sub
End Class
