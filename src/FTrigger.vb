' Edits the list of triggers attached to a parent table, one grid row per trigger, each row
' holding a field selection, an SQL string, a set of conditions and a set of field matches. The
' Trigger setter builds the grid columns and loads the incoming items. Conditions and matches live
' as JSON text in the hidden columns "condizioni" and "abbinamenti". PremoCondizioni and
' PremoAbbinamenti each decode that JSON for the focused row, open a sub-dialog, and write the
' edited result back as JSON. NomeTabellaPadre has to be assigned before Trigger, because the
' setter reads it to build the field list and the captions.
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.Utils
Imports DevExpress.XtraGrid.Columns
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Friend Class FTrigger
    ''' <summary>
    ''' Set to True only by the OK button; closing the form any other way leaves it False.
    ''' </summary>
    Public TriggerCorretti As Boolean = False
    ''' <summary>
    ''' Parent table name, used for the field lists, the column caption, the default SELECT in
    ''' PremoAbbinamenti and the match dialog's title.
    ''' </summary>
    Private _NomeTabellaPadre As String = ""
    ''' <summary>
    ''' Applies the skin and background colours held in MMain, turns on the grid's settings and help
    ''' buttons and multiple selection, and translates the title and the OK caption.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        Me.LookAndFeel.SkinName = MMain.SkinFinestra
        Me.BackColor = MMain.NT.ColoreSfondo
        TableLayoutPanel1.BackColor = MMain.NT.ColoreSfondo
        TableLayoutPanel2.BackColor = MMain.NT.ColoreSfondo
        CTabella1.Sfondo = MMain.NT.ColoreSfondo
        CTabella1.VisualizzaBottoniSettaggi = True
        CTabella1.VisualizzaBottoneGuida = True
        CTabella1.SelezioneMultipla = True
        Me.Text = MMain.NT.TR("READTRIGGER")
        SimpleButton4.Text = MMain.NT.TR("OK")
    End Sub
    Public Property NomeTabellaPadre As String
        Get
            Return _NomeTabellaPadre
        End Get
        Set(value As String)
            ' Changing the name after Trigger has been set does not rebuild the grid, so the field
            ' column keeps the old list and caption.
            _NomeTabellaPadre = value
        End Set
    End Property
    ''' <summary>
    ''' Rebuilds the grid columns and the data table from scratch on every assignment. Each item is
    ''' read by the keys "key", "sql", "cond" and "ABBI".
    ''' </summary>
    Public WriteOnly Property Trigger As List(Of Object)
        Set(valore As List(Of Object))
            ' Column layout is locked and sorting and filtering are off, so rows appear in the
            ' data table's order.
            CTabella1.VistaGriglia.OptionsCustomization.AllowColumnMoving = False
            CTabella1.VistaGriglia.OptionsCustomization.AllowColumnResizing = False
            CTabella1.VistaGriglia.OptionsCustomization.AllowFilter = False
            CTabella1.VistaGriglia.OptionsCustomization.AllowSort = False
            CTabella1.VistaGriglia.Columns.Clear()

            ' The t-prefixed columns only hold the clickable link label, while their partners
            ' "condizioni" and "abbinamenti" hold the JSON the dialogs read and write.
            Dim TabellaDati As New DataTable
            Dim rigadati As DataRow, Colonna As DataColumn
            Colonna = New DataColumn
            Colonna.ColumnName = "stringasql"
            Colonna.DataType = System.Type.GetType("System.String")
            TabellaDati.Columns.Add(Colonna)
            Colonna = New DataColumn
            Colonna.ColumnName = "abbinamenti"
            Colonna.DataType = System.Type.GetType("System.String")
            TabellaDati.Columns.Add(Colonna)
            Colonna = New DataColumn
            Colonna.ColumnName = "tabbinamenti"
            Colonna.DataType = System.Type.GetType("System.String")
            TabellaDati.Columns.Add(Colonna)
            Colonna = New DataColumn
            Colonna.ColumnName = "nomecampo"
            Colonna.DataType = System.Type.GetType("System.String")
            TabellaDati.Columns.Add(Colonna)
            Colonna = New DataColumn
            Colonna.ColumnName = "tcondizioni"
            Colonna.DataType = System.Type.GetType("System.String")
            TabellaDati.Columns.Add(Colonna)
            Colonna = New DataColumn
            Colonna.ColumnName = "condizioni"
            Colonna.DataType = System.Type.GetType("System.String")
            TabellaDati.Columns.Add(Colonna)
            ' Rows added below fill gguid, ind, NN and CC, so the table must carry these base
            ' columns after this call.
            MMain.DB.CreaColonneBase(TabellaDati)

            CTabella1.VistaGriglia.Columns.Clear()
            'aggiungiamo le colonne in popup
            Dim ColonnaCampi As GridColumn = MMain.DB.AggiungiColonnaGriglia(MMain.NT.Sistema, CTabella1.VistaGriglia, CTabella1, New CDati.CCampo("nomecampo", _NomeTabellaPadre, CDati.TipoCampo.ElencoCampiCheck), True, MMain.Errore, False)
            If IsNothing(ColonnaCampi) Then
                MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                Exit Property
            End If
            ColonnaCampi.OptionsColumn.FixedWidth = True
            ColonnaCampi.Width = 150

            ColonnaCampi.AppearanceHeader.Options.UseTextOptions = True
            ColonnaCampi.AppearanceHeader.TextOptions.VAlignment = VertAlignment.Center
            ColonnaCampi.AppearanceHeader.TextOptions.WordWrap = WordWrap.NoWrap

            ColonnaCampi.Caption = MMain.NT.TR("FIELDS") + " " + _NomeTabellaPadre

            ' Link column for conditions. VisibleIndex equal to the current column count places it
            ' after the columns already added, and a click runs PremoCondizioni.
            ColonnaCampi = New GridColumn
            ColonnaCampi.FieldName = "tcondizioni"
            ColonnaCampi.Caption = MMain.NT.TR("CONDICTIONS")
            ColonnaCampi.VisibleIndex = CTabella1.VistaGriglia.Columns.Count
            ColonnaCampi.OptionsColumn.FixedWidth = True
            ColonnaCampi.Width = 100
            Dim RepositoryHyper As New RepositoryItemHyperLinkEdit
            RepositoryHyper.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.HideTextEditor
            AddHandler RepositoryHyper.Click, AddressOf PremoCondizioni
            ColonnaCampi.ColumnEdit = RepositoryHyper
            ' The editor is registered with the grid's repository as well as being assigned to the
            ' column.
            CTabella1.Griglia.RepositoryItems.Add(RepositoryHyper)
            CTabella1.VistaGriglia.Columns.Add(ColonnaCampi)
            ' Text column bound to "stringasql", placed after the conditions link.
            ColonnaCampi = MMain.DB.AggiungiColonnaGriglia(MMain.NT.Sistema, CTabella1.VistaGriglia, CTabella1, New CDati.CCampo(CDati.TipoCampo.Testo, "stringasql", MMain.NT.TR(""), 50, MMain.NT.ColoreTestoColonna, MMain.NT.ColoreSfondoColonna), True, MMain.Errore, True)
            If IsNothing(ColonnaCampi) Then
                MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                Exit Property
            End If

            ' Link column for matches, placed last. A click runs PremoAbbinamenti.
            ColonnaCampi = New GridColumn
            ColonnaCampi.FieldName = "tabbinamenti"
            ColonnaCampi.Caption = MMain.NT.TR("MATCH")
            ColonnaCampi.VisibleIndex = CTabella1.VistaGriglia.Columns.Count
            ColonnaCampi.OptionsColumn.FixedWidth = True
            ColonnaCampi.Width = 100
            Dim RepositoryHyper1 As New RepositoryItemHyperLinkEdit
            RepositoryHyper1.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.HideTextEditor
            AddHandler RepositoryHyper1.Click, AddressOf PremoAbbinamenti
            ColonnaCampi.ColumnEdit = RepositoryHyper1
            CTabella1.Griglia.RepositoryItems.Add(RepositoryHyper1)
            CTabella1.VistaGriglia.Columns.Add(ColonnaCampi)
            ' A Nothing list still produces the empty table with every column, so the user can add
            ' triggers from scratch.
            If Not IsNothing(valore) Then
                Dim ind As Integer = 0
                For Each row In valore

                    rigadati = TabellaDati.NewRow
                    ' Each load gives every row a fresh gguid, and ind records the 0-based
                    ' position in the incoming list.
                    rigadati("gguid") = Guid.NewGuid.ToString
                    rigadati("ind") = ind
                    rigadati("NN") = False
                    rigadati("CC") = 0
                    ' "cond" and "ABBI" are turned back into JSON text for the dialogs to decode.
                    ' A Nothing value serialises to null, which later decodes to Nothing and loads
                    ' no rows.
                    rigadati("condizioni") = JsonConvert.SerializeObject(row("cond"))
                    ' The same IMPOST label goes on every row and does not reflect the content.
                    rigadati("tcondizioni") = MMain.NT.TR("IMPOST")
                    rigadati("nomecampo") = row("key").ToString
                    rigadati("stringasql") = row("sql").ToString
                    rigadati("abbinamenti") = JsonConvert.SerializeObject(row("ABBI"))
                    rigadati("tabbinamenti") = MMain.NT.TR("IMPOST")
                    TabellaDati.Rows.Add(rigadati)
                    ind = ind + 1
                Next
            End If
            ' The data table is bound only after all columns exist, so each column finds its
            ' field.
            CTabella1.TabellaDati = TabellaDati
        End Set
    End Property
    ''' <summary>
    ''' New rows start with empty JSON arrays, so both dialogs decode them to empty lists instead of
    ''' failing on a null cell.
    ''' </summary>
    Private Sub CTabella1_RigaAggiunta(Tabella As CTabella, Riga As DataRow) Handles CTabella1.RigaAggiunta
        Riga("tabbinamenti") = MMain.NT.TR("IMPOST")
        Riga("tcondizioni") = MMain.NT.TR("IMPOST")
        Riga("abbinamenti") = "[]"
        Riga("condizioni") = "[]"
    End Sub
    ''' <summary>
    ''' Shows a dialog with field, condition and two value columns for the focused trigger. It loads
    ''' the row's condition JSON into that dialog and, unless the dialog is closed with X, replaces
    ''' the JSON with the edited set.
    ''' </summary>
    Private Sub PremoCondizioni(ByVal sender As System.Object, ByVal e As System.EventArgs)
        'scatta il popup con le condizioni
        Try
            'intanto x sicurezza togliamo l'editor
            CTabella1.VistaGriglia.CloseEditor()
            CTabella1.VistaGriglia.PostEditor()
            ' Taken from the focused row, which is the row whose link was clicked. With no focused
            ' data row, GetDataRow gives Nothing and the user is asked to select a trigger.
            Dim rigadati As DataRow = CTabella1.VistaGriglia.GetDataRow(CTabella1.VistaGriglia.FocusedRowHandle)
            If IsNothing(rigadati) Then
                MMain.FM.VisualizzaErrore(MMain.NT.TR("SELECTTRIGGERTOMOD"))
                Exit Sub
            End If
            Dim FCondizioni As New FSceltaSuTabella
            FCondizioni.Text = MMain.NT.TR("SETCONDITIONSTRIGGER")
            FCondizioni.Width = 800
            ' Scratch table whose four string columns match the dialog grid's field names.
            Dim TabellaAppoggio As New DataTable
            Dim Colonna As DataColumn
            Colonna = New DataColumn
            Colonna.ColumnName = "nomecampo"
            Colonna.DataType = System.Type.GetType("System.String")
            TabellaAppoggio.Columns.Add(Colonna)
            Colonna = New DataColumn
            Colonna.ColumnName = "condizione"
            Colonna.DataType = System.Type.GetType("System.String")
            TabellaAppoggio.Columns.Add(Colonna)
            Colonna = New DataColumn
            Colonna.ColumnName = "valore1"
            Colonna.DataType = System.Type.GetType("System.String")
            TabellaAppoggio.Columns.Add(Colonna)
            Colonna = New DataColumn
            Colonna.ColumnName = "valore2"
            Colonna.DataType = System.Type.GetType("System.String")
            TabellaAppoggio.Columns.Add(Colonna)
            ' Uses ElencoCampi, one field per condition, whereas the trigger grid uses the
            ' check-list variant.
            Dim ColonnaCampi As GridColumn = MMain.DB.AggiungiColonnaGriglia(MMain.NT.Sistema, FCondizioni.CTabella1.VistaGriglia, FCondizioni.CTabella1, New CDati.CCampo("nomecampo", _NomeTabellaPadre, CDati.TipoCampo.ElencoCampi), True, MMain.Errore, False)
            If IsNothing(ColonnaCampi) Then
                MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                Exit Sub
            End If
            ColonnaCampi.OptionsColumn.FixedWidth = True
            ColonnaCampi.Width = 150
            ColonnaCampi.Caption = MMain.NT.TR("FIELD")
            'andiamo sulla colonna cond
            ColonnaCampi = New GridColumn
            ColonnaCampi.Caption = MMain.NT.TR("CONDITION")
            ColonnaCampi.FieldName = "condizione"
            ColonnaCampi.OptionsColumn.FixedWidth = True
            ColonnaCampi.Width = 150
            ColonnaCampi.VisibleIndex = FCondizioni.CTabella1.VistaGriglia.Columns.Count
            ' The item order matches the codes 1 to 9 used in both Select Case blocks below, and
            ' any added operator must be mapped in both.
            Dim RepositoryCombo As New RepositoryItemComboBox
            RepositoryCombo.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.HideTextEditor
            RepositoryCombo.Items.Add(MMain.NT.TR("EQUAL"))
            RepositoryCombo.Items.Add(MMain.NT.TR("NOTEQUAL"))
            RepositoryCombo.Items.Add(MMain.NT.TR("MIN"))
            RepositoryCombo.Items.Add(MMain.NT.TR("MINEQUAL"))
            RepositoryCombo.Items.Add(MMain.NT.TR("MAX"))
            RepositoryCombo.Items.Add(MMain.NT.TR("MAXEQUAL"))
            RepositoryCombo.Items.Add(MMain.NT.TR("BETWEEN"))
            RepositoryCombo.Items.Add(MMain.NT.TR("NOTBETWEEN"))
            RepositoryCombo.Items.Add(MMain.NT.TR("CONTAIN"))
            FCondizioni.CTabella1.Griglia.RepositoryItems.Add(RepositoryCombo)
            ColonnaCampi.ColumnEdit = RepositoryCombo
            FCondizioni.CTabella1.VistaGriglia.Columns.Add(ColonnaCampi)
            'DUE COLONNE PER I DUE VALORI
            ColonnaCampi = MMain.DB.AggiungiColonnaGriglia(MMain.NT.Sistema, FCondizioni.CTabella1.VistaGriglia, FCondizioni.CTabella1, New CDati.CCampo("valore1", _NomeTabellaPadre, CDati.TipoCampo.Testo), True, MMain.Errore, True)
            If IsNothing(ColonnaCampi) Then
                MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                Exit Sub
            Else
                ColonnaCampi.OptionsColumn.FixedWidth = True
                ColonnaCampi.Width = 150
                ColonnaCampi.AppearanceCell.BackColor = Drawing.Color.MintCream
                ColonnaCampi.AppearanceHeader.Options.UseTextOptions = True
                ColonnaCampi.AppearanceHeader.TextOptions.VAlignment = VertAlignment.Center
                ColonnaCampi.AppearanceHeader.TextOptions.WordWrap = WordWrap.NoWrap
                ColonnaCampi.Caption = MMain.NT.TR("VALUE1")
            End If
            ColonnaCampi = MMain.DB.AggiungiColonnaGriglia(MMain.NT.Sistema, FCondizioni.CTabella1.VistaGriglia, FCondizioni.CTabella1, New CDati.CCampo("valore2", _NomeTabellaPadre, CDati.TipoCampo.Testo), True, MMain.Errore, True)
            If IsNothing(ColonnaCampi) Then
                MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                Exit Sub
            Else
                ColonnaCampi.OptionsColumn.FixedWidth = True
                ColonnaCampi.Width = 150
                ColonnaCampi.AppearanceCell.BackColor = Drawing.Color.MintCream
                ColonnaCampi.AppearanceHeader.Options.UseTextOptions = True
                ColonnaCampi.AppearanceHeader.TextOptions.VAlignment = VertAlignment.Center
                ColonnaCampi.AppearanceHeader.TextOptions.WordWrap = WordWrap.NoWrap
                ColonnaCampi.Caption = MMain.NT.TR("VALUE2")
            End If
            ' Base columns must exist before the rows below set gguid, CC and ind.
            MMain.DB.CreaColonneBase(TabellaAppoggio)
            'dobbiamo caricare le condizioni già impostate
            Dim cond As Integer = 0
            ' Expects a JSON array of objects with keys C, CO, V1 and V2. For example,
            ' {"C":"Cognome","CO":7,"V1":"A","V2":"M"} becomes a row showing the BETWEEN label
            ' with A and M.
            Dim ValoriCondizioni As List(Of Object) = JsonConvert.DeserializeObject(Of List(Of Object))(CStr(rigadati("condizioni")))
            Dim R1 As DataRow
            If Not IsNothing(ValoriCondizioni) Then
                ' Numbering here starts at 1, unlike the 0-based ind in the trigger grid.
                Dim ind As Integer = 1
                For Each Riga As JObject In ValoriCondizioni
                    R1 = TabellaAppoggio.NewRow
                    R1("gguid") = Guid.NewGuid().ToString()
                    R1("CC") = 0
                    R1("ind") = ind
                    ind = ind + 1
                    R1("nomecampo") = Riga("C").ToString
                    ' A code outside 1 to 9 matches no Case and leaves the condition cell empty.
                    cond = CInt(Riga("CO"))
                    Select Case cond
                        Case 1
                            R1("condizione") = MMain.NT.TR("EQUAL")
                        Case 2
                            R1("condizione") = MMain.NT.TR("NOTEQUAL")
                        Case 3
                            R1("condizione") = MMain.NT.TR("MIN")
                        Case 4
                            R1("condizione") = MMain.NT.TR("MINEQUAL")
                        Case 5
                            R1("condizione") = MMain.NT.TR("MAX")
                        Case 6
                            R1("condizione") = MMain.NT.TR("MAXEQUAL")
                        Case 7
                            R1("condizione") = MMain.NT.TR("BETWEEN")
                        Case 8
                            R1("condizione") = MMain.NT.TR("NOTBETWEEN")
                        Case 9
                            R1("condizione") = MMain.NT.TR("CONTAIN")
                    End Select
                    R1("valore1") = Riga("V1").ToString
                    R1("valore2") = Riga("V2").ToString
                    TabellaAppoggio.Rows.Add(R1)
                Next
            End If
            FCondizioni.CTabella1.TabellaDati = TabellaAppoggio
            ' The dialog is modal. If it is closed with X, the row keeps its previous JSON
            ' untouched.
            FCondizioni.ShowDialog()
            If FCondizioni.ChiusoConX Then Exit Sub
            ' Deleted rows are skipped below because their current values can no longer be read.
            Dim TD As DataTable = FCondizioni.CTabella1.Griglia.DataSource
            Dim Condizioni As New List(Of Object)
            For Each Riga As DataRow In TD.Rows
                If Riga.RowState <> DataRowState.Deleted Then
                    Dim R As New System.Collections.Generic.Dictionary(Of String, Object)
                    R.Add("C", Riga("nomecampo"))
                    cond = 0
                    ' The code is recovered by comparing the label with the translated operator
                    ' names, so a label that matches none is saved with CO 0.
                    Select Case Riga("condizione")
                        Case MMain.NT.TR("EQUAL")
                            cond = 1
                        Case MMain.NT.TR("NOTEQUAL")
                            cond = 2
                        Case MMain.NT.TR("MIN")
                            cond = 3
                        Case MMain.NT.TR("MINEQUAL")
                            cond = 4
                        Case MMain.NT.TR("MAX")
                            cond = 5
                        Case MMain.NT.TR("MAXEQUAL")
                            cond = 6
                        Case MMain.NT.TR("BETWEEN")
                            cond = 7
                        Case MMain.NT.TR("NOTBETWEEN")
                            cond = 8
                        Case MMain.NT.TR("CONTAIN")
                            cond = 9
                    End Select
                    R.Add("CO", cond)
                    R.Add("V1", Riga("valore1"))
                    R.Add("V2", Riga("valore2"))
                    Condizioni.Add(R)
                End If
            Next
            ' An emptied dialog grid is stored as "[]", the same shape a newly added row starts
            ' with.
            rigadati("condizioni") = JsonConvert.SerializeObject(Condizioni)
        Catch ex As Exception
            MMain.FM.VisualizzaErrore(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Works out a child table from the trigger's SQL and drops dialog rows whose field is not a
    ''' column of that table. It then opens the match dialog with the saved pairs and, if the dialog
    ''' confirms, stores the pairs as JSON.
    ''' </summary>
    Private Sub PremoAbbinamenti(ByVal sender As System.Object, ByVal e As System.EventArgs)
        'scatta la finestra degli abbinamenti
        Try
            CTabella1.VistaGriglia.CloseEditor()
            CTabella1.VistaGriglia.PostEditor()
            Dim rigadati As DataRow = CTabella1.VistaGriglia.GetDataRow(CTabella1.VistaGriglia.FocusedRowHandle)
            If IsNothing(rigadati) Then
                MMain.FM.VisualizzaErrore(MMain.NT.TR("SELECTTRIGGERTOMOD"))
                Exit Sub
            End If
            Dim stringasql As String = CStr(rigadati("stringasql"))
            ' An empty SQL string falls back to the whole parent table, for example "SELECT * FROM
            ' " followed by NomeTabellaPadre.
            If stringasql = "" Then stringasql = "SELECT * FROM " + _NomeTabellaPadre
            ' Only statements whose first seven characters are "select ", in any letter case, pass
            ' this check.
            If LCase(Mid(stringasql, 1, 7)) <> "select " Then
                MMain.FM.VisualizzaErrore(MMain.NT.TR("SQLONLYSELECT"))
                Exit Sub
            End If
            Dim stringa As String = stringasql
            ' Tokens are split on single spaces and compared exactly with the active table names
            ' from so_tables. Each match replaces the query with a plain SELECT * of that table,
            ' so the last matching table in result order wins. For example, "SELECT a FROM ordini
            ' WHERE x=1" becomes "SELECT * FROM ordini" if ordini is listed. A token such as
            ' "ordini," with a trailing comma matches nothing, and the original SQL is kept.
            Dim NomeTab() As String = Split(stringasql, " ")

            Dim tabelle As DataTable = MMain.NT.Sistema.Tabella("SELECT tablename FROM so_tables WHERE eli=0")
            For Each Riga2 As DataRow In tabelle.Rows
                If NomeTab.Contains(CStr(Riga2("tablename"))) Then
                    stringa = "SELECT * FROM " & Riga2("tablename")
                End If
            Next
            If stringa = "" Then
                MMain.FM.VisualizzaErrore(MMain.NT.TR("SQLNOCORRET"))
                Exit Sub
            End If
            Dim TabellaEstesa As New DataTable
            Try
                ' Query errors are shown in place of the generic message, and the dialog is not
                ' opened.
                TabellaEstesa = MMain.NT.Sistema.Tabella(stringa)
            Catch ex As Exception
                MMain.FM.VisualizzaErrore(ex.Message)
                Exit Sub
            End Try
            ' The returned table's name doubles as the child table name, so an unnamed result is
            ' treated as bad SQL.
            If TabellaEstesa.TableName = "" Then
                MMain.FM.VisualizzaErrore(MMain.NT.TR("SQLNOCORRET"))
                Exit Sub
            End If
            MMain.DB.CreaColonneBase(TabellaEstesa)
            Dim FAbbinamento As New FAbbinamenti
            FAbbinamento.Text = MMain.NT.TR("") + " " + TabellaEstesa.TableName + " " + MMain.NT.TR("TO") + " " + _NomeTabellaPadre
            FAbbinamento.NomeTabellaPadre = _NomeTabellaPadre
            ' Saved pairs are reduced to string FROM/TO dictionaries before being handed to the
            ' dialog.
            Dim AbbinamentoOriginale As List(Of Object) = JsonConvert.DeserializeObject(Of List(Of Object))(CStr(rigadati("abbinamenti")))
            'rimuoviamo le colonne del padre non corrette
            Dim ListaAbb As New List(Of Object)
            If Not IsNothing(AbbinamentoOriginale) Then
                For Each riga As JObject In AbbinamentoOriginale
                    Dim rigadecodificata As New Dictionary(Of String, String)
                    rigadecodificata.Add("FROM", riga("FROM").ToString)
                    rigadecodificata.Add("TO", riga("TO").ToString)
                    ListaAbb.Add(rigadecodificata)
                Next
            End If
            FAbbinamento.Abbinamenti = ListaAbb
            FAbbinamento.NomeTabellaFiglio = TabellaEstesa.TableName
            Dim cerca As Boolean = True
            Dim trovato As Boolean = False
            ' Removing a row inside a For Each over the same rows breaks the enumeration. Each
            ' pass therefore removes at most one row and starts over, until a full pass removes
            ' nothing.
            While cerca = True
                cerca = False
                For Each Riga As DataRow In FAbbinamento.CTabella2.TabellaDati.Rows
                    trovato = False
                    For Each ColonnaF As DataColumn In TabellaEstesa.Columns
                        ' A row survives only if its nomecampo equals, case-sensitively, a column
                        ' name of the queried table.
                        If ColonnaF.ColumnName = Riga("nomecampo") Then
                            trovato = True
                            Exit For
                        End If
                    Next
                    If Not trovato Then
                        'non è un ammissibile lo rimuoviamo
                        FAbbinamento.CTabella2.TabellaDati.Rows.Remove(Riga)
                        cerca = True
                        Exit For
                    End If
                Next
            End While

            FAbbinamento.ShowDialog()
            ' If the dialog is not confirmed, the row's existing match JSON stays as it was.
            If Not FAbbinamento.AbbinamentoCorretto Then Exit Sub
            'ricostruiamo la stringa degli abbinamenti che deve risultare così tipo Cognome FROM campofiglio TO CAMPO DEL PADRE
            Dim ListaAbbinamenti As New List(Of Object)
            ' Each surviving row becomes a pair whose FROM value comes from "valori" and whose TO
            ' value comes from "nomecampo". This is the same shape that is read back at the start
            ' of this method.
            Dim TD As DataTable = FAbbinamento.CTabella1.Griglia.DataSource
            For Each Riga As DataRow In TD.Rows
                If Riga.RowState <> DataRowState.Deleted Then
                    Dim R As New System.Collections.Generic.Dictionary(Of String, String)
                    R.Add("FROM", CStr(Riga("valori")))
                    R.Add("TO", CStr(Riga("nomecampo")))
                    ListaAbbinamenti.Add(R)
                End If
            Next
            rigadati("abbinamenti") = JsonConvert.SerializeObject(ListaAbbinamenti)

        Catch ex As Exception
            MMain.FM.VisualizzaErrore(ex.Message)
        End Try
    End Sub
    Private Sub SimpleButton4_Click(sender As Object, e As EventArgs) Handles SimpleButton4.Click
        ' Commits any value still being edited in a cell before the flag is set and the form
        ' closes.
        CTabella1.VistaGriglia.CloseEditor()
        CTabella1.VistaGriglia.PostEditor()
        TriggerCorretti = True
        Me.Close()
    End Sub
    Private Sub CTabella1_ClickDestroRiga(Tabella As CTabella, Riga As DataRow, e As MouseEventArgs) Handles CTabella1.ClickDestroRiga
        ' A right-click away from any data row gives Nothing and shows no menu.
        If IsNothing(Riga) Then Exit Sub
        MMain.NT.ClickDestroTabellaGenerica(Tabella, Riga, e)
    End Sub
    Private Sub CTabella1_PremutoGuida(sender As Object) Handles CTabella1.PremutoGuida
        ' Opens the help link stored under the key "triggerl", and shows MMain.Errore's message if
        ' that fails.
        If Not MMain.NT.LinkRedirect("triggerl", MMain.Errore) Then
            MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
        End If
    End Sub
End Class
