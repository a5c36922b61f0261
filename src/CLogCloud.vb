' Shows cloud-side history logs in a DevExpress grid hosted in CTabella1, with the combo editor
' TextEdit1 choosing what to show. With Dettaglio set, the combo lists the detail's main table and
' its additional tables, and a search loads the history of the current record (cerca) or of its
' child records (cercatabella), compared against the data currently loaded. Without Dettaglio,
' caricatabelle lists three pseudo entries and all tables, and a search loads the email, sync or
' permission log, or the history of a whole table (cercatutto). Every search sends a request built
' by NT.CreaConnessioneHTTP, deserializes the JSON reply with Newtonsoft.Json, builds a new
' DataTable and binds it to CTabella1.TabellaDati, removing the dynamic columns of the previous
' search listed in Colonne. Inizializza must run before any search, because it creates the five
' base columns (xdatax, xuserx, xipx, xdosx, xmodelx) that each search shows or hides by name.
Imports System.IO
Imports System.Net
Imports Newtonsoft.Json, Newtonsoft.Json.Linq
Imports DevExpress.XtraGrid, DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Controls

''' <summary>
''' Holds the state shared by all searches: the detail that scopes record-mode searches and the
''' dynamic columns created by the most recent search.
''' </summary>
Friend Class CLogCloud

    ''' <summary>
    ''' Backing field of Dettaglio. When it is Nothing, TextEdit1_ButtonPressed works in general
    ''' mode and sends searches to the pseudo entries or cercatutto instead of cerca and
    ''' cercatabella.
    ''' </summary>
    Private _Dettaglio As IDettaglio = Nothing
    ''' <summary>
    ''' Grid columns created by the latest search on top of the five base columns. Each search walks
    ''' this list to remove those columns from VistaGriglia before it adds its own. A column that
    ''' never goes into this list therefore stays in the grid across searches.
    ''' </summary>
    Dim Colonne As New List(Of GridColumn)
    ''' <summary>
    ''' Field names that already have a grid column and a DataTable column in cerca, cercatutto and
    ''' cercatabella, kept in first-seen order. It stops a key that appears in several history
    ''' entries from getting a second column. cerca's fill and filter passes also iterate it.
    ''' </summary>
    Dim listacolonne As New List(Of String)

    Public Sub New()

        ' Chiamata richiesta dalla finestra di progettazione.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' The record detail that scopes searches to one record. cerca and cercatabella read
    ''' NomeTabella, GGUID, ElencoCampi and TabelleAggiuntive from it, so it must be set before
    ''' either of them runs.
    ''' </summary>
    Public Property Dettaglio As IDettaglio
        Get
            Return _Dettaglio
        End Get

        Set(value As IDettaglio)
            _Dettaglio = value

            ' Setting Nothing only clears the field, and items added by an earlier assignment stay
            ' in the combo. Items are appended and never cleared, so a second assignment adds its
            ' tables after those of the first.
            If Not IsNothing(value) Then
                ' The main table goes first so that SelectedIndex 0 below selects it, which makes
                ' the default search run cerca.
                TextEdit1.Properties.Items.Add(_Dettaglio.NomeTabella)

                ' The keys of TabelleAggiuntive are copied into a list in dictionary order. Each
                ' of them later reaches cercatabella as nometabella and is used to index
                ' TabelleAggiuntive again.
                Dim lista As New List(Of String)(_Dettaglio.TabelleAggiuntive.Keys)
                For Each tabella In lista
                    TextEdit1.Properties.Items.Add(tabella)
                Next

                TextEdit1.SelectedIndex = 0

                ' Hides the editor button at index 2 while a detail is attached, so that button
                ' can't be pressed in record mode.
                TextEdit1.Properties.Buttons.Item(2).Visible = False

            End If

        End Set
    End Property

    ''' <summary>
    ''' Must run once before any search. Each search sets Visible on the five base columns by field
    ''' name, so those columns have to exist in VistaGriglia when a search runs. They are not put
    ''' into Colonne, so no search ever removes them; searches only show or hide them.
    ''' </summary>
    Public Sub Inizializza()
        Me.TableLayoutPanel1.BackColor = NT.ColoreSfondoFinestre
        CTabella1.VistaGriglia.OptionsCustomization.AllowColumnMoving = False
        CTabella1.VistaGriglia.OptionsCustomization.AllowColumnResizing = False

        ' The standard row buttons are hidden because the grid only shows log rows that the
        ' searches build, never data the user adds, deletes or reorders.
        CTabella1.VisualizzaBottone(CTabella.TipoBottone.Aggiungi) = False
        CTabella1.VisualizzaBottone(CTabella.TipoBottone.Elimina) = False
        CTabella1.VisualizzaBottone(CTabella.TipoBottone.Su) = False
        CTabella1.VisualizzaBottone(CTabella.TipoBottone.Giu) = False
        CTabella1.VisualizzaBottoniSettaggi = False
        CTabella1.VisualizzaBottoni = False

        CTabella1.AggiungiBottone("Cerca", "CERCA", My.Resources.Resources.refresh16)
        ' With ColumnAutoWidth off, every column keeps the width it was given (150 for most
        ' columns here) and the grid scrolls horizontally instead of squeezing the dynamic field
        ' columns into the visible area.
        CTabella1.VistaGriglia.OptionsView.ColumnAutoWidth = False
        CTabella1.Sfondo = NT.ColoreSfondoFinestre

        ' NCol is reassigned by each AggiungiColonnaGriglia call below, so the GridColumn created
        ' here is replaced straight away.
        Dim NCol As New GridColumn
        ' First base column: the history timestamp, bound to field xdatax, with a caption
        ' translated by NT.TR, a width of 150 and editing off.
        NCol = DB.AggiungiColonnaGriglia(NT.Sistema, CTabella1.VistaGriglia, CTabella1, New CDati.CCampo(CDati.TipoCampo.Data, "xdatax", NT.TR("DATE"), 150, NT.ColoreTestoColonna, NT.ColoreSfondoColonna), False, Errore, False)
        NCol.OptionsColumn.FixedWidth = True
        NCol.OptionsColumn.AllowEdit = False
        NCol.DisplayFormat.FormatType = DevExpress.Utils.FormatType.DateTime
        ' Format "g" is the .NET general date/time pattern of the current culture (short date plus
        ' short time). FixedStyle.Left pins the date so it stays visible while the dynamic columns
        ' scroll.
        NCol.DisplayFormat.FormatString = "g"
        NCol.Fixed = FixedStyle.Left

        ' The user, IP, DOS and model columns follow the same pattern as the date: fixed width,
        ' not editable. Their captions are literal strings, not passed through NT.TR.
        NCol = DB.AggiungiColonnaGriglia(NT.Sistema, CTabella1.VistaGriglia, CTabella1, New CDati.CCampo(CDati.TipoCampo.Testo, "xuserx", "User", 150, NT.ColoreTestoColonna, NT.ColoreSfondoColonna), False, Errore, False)
        NCol.OptionsColumn.FixedWidth = True
        NCol.OptionsColumn.AllowEdit = False

        NCol = DB.AggiungiColonnaGriglia(NT.Sistema, CTabella1.VistaGriglia, CTabella1, New CDati.CCampo(CDati.TipoCampo.Testo, "xipx", "IP", 150, NT.ColoreTestoColonna, NT.ColoreSfondoColonna), False, Errore, False)
        NCol.OptionsColumn.FixedWidth = True
        NCol.OptionsColumn.AllowEdit = False

        NCol = DB.AggiungiColonnaGriglia(NT.Sistema, CTabella1.VistaGriglia, CTabella1, New CDati.CCampo(CDati.TipoCampo.Testo, "xdosx", "DOS", 150, NT.ColoreTestoColonna, NT.ColoreSfondoColonna), False, Errore, False)
        NCol.OptionsColumn.FixedWidth = True
        NCol.OptionsColumn.AllowEdit = False

        NCol = DB.AggiungiColonnaGriglia(NT.Sistema, CTabella1.VistaGriglia, CTabella1, New CDati.CCampo(CDati.TipoCampo.Testo, "xmodelx", "MODEL", 150, NT.ColoreTestoColonna, NT.ColoreSfondoColonna), False, Errore, False)
        NCol.OptionsColumn.FixedWidth = True
        NCol.OptionsColumn.AllowEdit = False

    End Sub

    ''' <summary>
    ''' Fills the combo for general mode, when no Dettaglio is set. The three entries starting with
    ''' "**" are not tables: TextEdit1_ButtonPressed sends them to cercaemail, cercasync and
    ''' cercapermessi, and sends every other entry to cercatutto as a table name.
    ''' </summary>
    Public Sub caricatabelle()

        Dim listatabelle As New List(Of String)

        listatabelle.Add("**EMail")
        listatabelle.Add("**Sync")
        listatabelle.Add("**Permissions")

        ' Table names come from DB.TabellaTabelle. Rows marked Deleted are skipped, because
        ' reading a field of a deleted DataRow without a version argument throws.
        For Each riga As DataRow In DB.TabellaTabelle.Rows
            If riga.RowState <> DataRowState.Deleted Then
                listatabelle.Add(riga("tablename"))
            End If
        Next

        ' The three system tables are listed by hand. Their history can be searched, but the
        ' restore branch of TextEdit1_ButtonPressed refuses them.
        listatabelle.Add("so_users")
        listatabelle.Add("so_tables")
        listatabelle.Add("so_fields")

        ' List.Sort uses the default culture-aware string comparer, so where the "**" entries end
        ' up relative to the table names depends on the current culture.
        listatabelle.Sort()

        ' AddRange appends to the items already present, so calling this method twice lists every
        ' name twice. Selecting index 0 makes the first sorted entry the default search.
        TextEdit1.Properties.Items.AddRange(listatabelle.ToArray)
        If listatabelle.Count > 0 Then
            TextEdit1.SelectedIndex = 0
        End If

    End Sub

    ''' <summary>
    ''' Loads the change history of the current record (Dettaglio.GGUID) in the main table. Each
    ''' history entry becomes a row, and the row shows only the fields whose stored value differs
    ''' from the record's current value in Dettaglio.ElencoCampi. Messages go through Dettaglio, so
    ''' Dettaglio must be set.
    ''' </summary>
    Public Sub cerca()

        Try
            Me.Cursor = Cursors.WaitCursor


            ' The base columns may have been hidden by cercaemail, cercasync, cercapermessi or
            ' dettagliomail, whose tables have none of these fields, so they are shown again
            ' before the new data arrives.
            CTabella1.VistaGriglia.Columns("xdatax").Visible = True
            CTabella1.VistaGriglia.Columns("xuserx").Visible = True
            CTabella1.VistaGriglia.Columns("xipx").Visible = True
            CTabella1.VistaGriglia.Columns("xdosx").Visible = True
            CTabella1.VistaGriglia.Columns("xmodelx").Visible = True

            ' The query carries the account token, the system name, the record's table and GGUID,
            ' the lower-cased program code and struct=1. Values are appended as plain text.
            Dim strurl As String = "https://app.synccloud.example/_sync/?action=sync_box_history" + _
                                                           "&token=" + NT.AccountMCP(NT.AccountAttuale).TokenAccount + _
                                                           "&db=" + NT.Sistema.NomeSistema + _
                                                           "&tablename=" + Dettaglio.NomeTabella + _
                                                           "&gguid=" + Dettaglio.GGUID + _
                                                           "&system=" + LCase(SiglaProgramma) + _
                                                           "&struct=1"

            ' GetResponse blocks the UI thread until the reply arrives, and the wait cursor set
            ' above is all the user sees in the meantime. An HTTP error status raises a
            ' WebException, which the Catch reports.
            Dim wrGETURL As WebRequest = NT.CreaConnessioneHTTP(strurl)
            Dim resp As HttpWebResponse = wrGETURL.GetResponse()

            Dim stream = New StreamReader(resp.GetResponseStream)

            ' The top-level JSON object becomes a dictionary whose nested arrays and objects stay
            ' as Json.NET tokens (JArray, JObject). That is why the history entries below are
            ' iterated as JObject.
            Dim risp As Dictionary(Of String, Object) = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(stream.ReadToEnd)
            ' The reader and the response are released as soon as the body text has been read and
            ' parsed, before any of the data is processed.
            stream.Close()
            resp.Close()
            stream.Dispose()
            resp.Dispose()
            resp = Nothing

            ' risp("error") is converted to Boolean through late binding. A reply without an
            ' "error" key throws KeyNotFoundException, which lands in the Catch. On a server-side
            ' error, the cursor is reset here because Exit Sub skips the reset at the end of the
            ' Try.
            If risp("error") Then
                Dettaglio.VisualizzaErrore(risp("message"))
                Me.Cursor = Cursors.Default
                Exit Sub
            End If


            ' Fixed columns of the result table: the five base fields that match the grid's base
            ' columns, xvalorix with the raw cvalues JSON, xdifferenzax with the changed keys, and
            ' CC, which is 0 for an insert entry and 1 for any other command.
            Dim TabellaHistory As New DataTable
            Dim colonnaTabella As DataColumn
            colonnaTabella = New DataColumn()
            colonnaTabella.ColumnName = "xdatax"
            colonnaTabella.DataType = Type.GetType("System.DateTime")
            TabellaHistory.Columns.Add(colonnaTabella)

            colonnaTabella = New DataColumn()
            colonnaTabella.ColumnName = "xuserx"
            colonnaTabella.DataType = Type.GetType("System.String")
            TabellaHistory.Columns.Add(colonnaTabella)

            colonnaTabella = New DataColumn()
            colonnaTabella.ColumnName = "xipx"
            colonnaTabella.DataType = Type.GetType("System.String")
            TabellaHistory.Columns.Add(colonnaTabella)

            colonnaTabella = New DataColumn()
            colonnaTabella.ColumnName = "xdosx"
            colonnaTabella.DataType = Type.GetType("System.String")
            TabellaHistory.Columns.Add(colonnaTabella)

            colonnaTabella = New DataColumn()
            colonnaTabella.ColumnName = "xmodelx"
            colonnaTabella.DataType = Type.GetType("System.String")
            TabellaHistory.Columns.Add(colonnaTabella)

            colonnaTabella = New DataColumn()
            colonnaTabella.ColumnName = "xvalorix"
            colonnaTabella.DataType = Type.GetType("System.String")
            TabellaHistory.Columns.Add(colonnaTabella)

            colonnaTabella = New DataColumn()
            colonnaTabella.ColumnName = "xdifferenzax"
            colonnaTabella.DataType = Type.GetType("System.String")
            TabellaHistory.Columns.Add(colonnaTabella)

            colonnaTabella = New DataColumn()
            colonnaTabella.ColumnName = "CC"
            colonnaTabella.DataType = Type.GetType("System.Int32")
            TabellaHistory.Columns.Add(colonnaTabella)

            ' Removes the previous search's dynamic columns from the grid. Both lists are then
            ' emptied so this search detects its own keys from scratch.
            For Each c In Colonne
                CTabella1.VistaGriglia.Columns.Remove(c)
            Next

            listacolonne.Clear()
            Colonne.Clear()

            ' Each history entry becomes one row. Rows whose known fields all match the current
            ' values are removed by the filter pass further down.
            For Each History As JObject In risp("history")

                Dim rigaTabella As DataRow
                rigaTabella = TabellaHistory.NewRow

                ' CC records the entry kind: 0 when command is "insert", 1 for every other
                ' command.
                If History("command") = "insert" Then
                    rigaTabella("CC") = 0
                Else
                    rigaTabella("CC") = 1
                End If

                ' tid_server is turned into a DateTime by NT.NumToTid and converted to local time
                ' for display.
                rigaTabella("xdatax") = NT.NumToTid(History("tid_server"), False).ToLocalTime
                rigaTabella("xuserx") = History("user_email").ToString
                rigaTabella("xipx") = History("ip").ToString
                rigaTabella("xdosx") = History("dos").ToString
                rigaTabella("xmodelx") = History("dmodel").ToString
                rigaTabella("xvalorix") = History("cvalues").ToString

                ' dif collects the keys to show for this entry, each prefixed with a comma, for
                ' example ",name,city". The fill pass later splits it and skips the leading empty
                ' piece.
                Dim dif As String = ""
                ' cvalues holds the record's field values as a JSON object string. It is parsed
                ' here to compare the fields, and xvalorix keeps the raw text so the fill pass can
                ' parse it again.
                Dim rowv As Dictionary(Of String, Object) = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(History("cvalues").ToString)
                Dim chiavi As New List(Of String)(rowv.Keys)

                For Each chiave In chiavi

                    ' The tid key is never compared and never gets a column, so a changed tid
                    ' alone doesn't make an entry show.
                    Dim inserisci = True
                    If chiave = "tid" Then
                        inserisci = False
                    End If
                    If inserisci Then
                        Dim nuovo As Boolean = False
                        Dim c As String = ""

                        ' For a known field, ElencoCampi(chiave)(False) is the record's current
                        ' value. The key counts as changed only when that value is not Nothing and
                        ' its trimmed text differs from the history text. Example: current "Rossi
                        ' " and history "Rossi" match after the trim, so nothing is added, while
                        ' history "Bianchi" appends ",name" and asks for a column.
                        If Dettaglio.ElencoCampi.ContainsKey(chiave) Then
                            If Not IsNothing(Dettaglio.ElencoCampi(chiave)(False)) AndAlso Trim(Dettaglio.ElencoCampi(chiave)(False).ToString) <> Convert.ToString(rowv(chiave)) Then
                                ' A known field gets its translated field label as the column
                                ' caption.
                                c = NT.TRD(Dettaglio.ElencoCampi(chiave).EtichettaCampo)
                                dif &= "," & chiave
                                nuovo = True
                            End If
                        Else
                            ' A key with no field in the detail is always listed, with the raw key
                            ' as its caption, because there is no current value to compare it
                            ' with.
                            c = chiave
                            dif &= "," & chiave
                            nuovo = True
                        End If


                        ' A column is created only the first time a key is listed. Later entries
                        ' with the same key reuse it. The key also names the DataTable column,
                        ' which is how the grid column binds to the data.
                        If nuovo And Not listacolonne.Contains(chiave) Then
                            listacolonne.Add(chiave)
                            Dim colonna As GridColumn = DB.AggiungiColonnaGriglia(NT.Sistema, CTabella1.VistaGriglia, CTabella1, New CDati.CCampo(CDati.TipoCampo.Testo, chiave, c, 150, NT.ColoreTestoColonna, NT.ColoreSfondoColonna), False, Errore, True)
                            ' AllowEdit together with ReadOnly lets the cell editor open, for
                            ' example to select and copy text, while the value can't be changed.
                            colonna.OptionsColumn.FixedWidth = False
                            colonna.OptionsColumn.AllowEdit = True
                            colonna.OptionsColumn.ReadOnly = True
                            Colonne.Add(colonna)

                            ' Every new grid column gets a matching string column in
                            ' TabellaHistory. The table grows while rows are being added, and rows
                            ' added earlier hold DBNull in the new column until the fill pass sets
                            ' them.
                            colonnaTabella = New DataColumn()
                            colonnaTabella.ColumnName = chiave
                            colonnaTabella.DataType = Type.GetType("System.String")
                            TabellaHistory.Columns.Add(colonnaTabella)
                            ' For known fields, a format rule shows in grey italics every cell
                            ' equal to the record's current value. Since the fill pass puts the
                            ' current value into every unchanged cell, the grey cells mark values
                            ' that didn't change and the normal cells mark values that did.
                            If Dettaglio.ElencoCampi.ContainsKey(chiave) Then
                                Dim FormatRule As New GridFormatRule()
                                Dim Condition As New FormatConditionRuleValue()

                                FormatRule.Column = colonna
                                FormatRule.ColumnApplyTo = colonna
                                Condition.Appearance.Options.UseBackColor = True
                                Condition.Appearance.Options.UseForeColor = True
                                Condition.Appearance.Options.UseFont = True

                                Condition.Appearance.ForeColor = Color.Gray
                                Condition.Appearance.Font = New Font(Condition.Appearance.Font.Name, Condition.Appearance.Font.Size, FontStyle.Italic)

                                ' FormatCondition.Equal compares each cell with Value1, which is
                                ' the current value as text when the column is created.
                                Condition.Condition = FormatCondition.Equal
                                Condition.Value1 = Dettaglio.ElencoCampi(chiave)(False).ToString
                                FormatRule.Rule = Condition
                                CTabella1.VistaGriglia.FormatRules.Add(FormatRule)
                            End If

                        End If

                    End If
                Next

                ' Stored so the fill pass can turn the list back into column names once every
                ' column exists.
                rigaTabella("xdifferenzax") = dif

                TabellaHistory.Rows.Add(rigaTabella)
            Next


            ' Fill pass. First every dynamic column gets a baseline: the record's current value
            ' for known fields, or DB.ValoreDefaultRiga's default for the column for other keys.
            ' Then the keys in xdifferenzax are overwritten with this entry's history values. Each
            ' row therefore shows the full current state with that entry's changed fields swapped
            ' in.
            For Each rigaTabella As DataRow In TabellaHistory.Rows
                If rigaTabella.RowState <> DataRowState.Deleted Then
                    For Each colonnatesto In listacolonne
                        If Not Dettaglio.ElencoCampi.ContainsKey(colonnatesto) Then
                            rigaTabella(colonnatesto) = DB.ValoreDefaultRiga(TabellaHistory.Columns(colonnatesto))
                        Else
                            rigaTabella(colonnatesto) = Dettaglio.ElencoCampi(colonnatesto)(False).ToString
                        End If
                    Next

                    Dim rowv As Dictionary(Of String, Object) = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(rigaTabella("xvalorix"))
                    ' Splitting ",name,city" gives "", "name" and "city". The empty first piece is
                    ' skipped by the check below.
                    Dim dif() = Split(rigaTabella("xdifferenzax"), ",")
                    For Each campo In dif
                        If campo <> "" Then
                            rigaTabella(campo) = Convert.ToString(rowv(campo))
                        End If
                    Next
                End If
            Next

            ' Filter pass. A row stays only if at least one known-field column differs from the
            ' record's current trimmed value. Rows that differ only in keys the detail doesn't
            ' know, and rows with no dynamic columns at all, are removed. Example: with columns
            ' name (known) and notes (unknown), a row whose name equals the current name is
            ' dropped even if its notes differ.
            Dim cont As Boolean = True
            While cont = True

                cont = False

                ' Removing a row while For Each walks the collection would break the enumerator.
                ' So the loop removes one row, sets cont and starts a new scan from the top, and
                ' it stops only after a full pass removes nothing.
                For Each rigaTabella As DataRow In TabellaHistory.Rows
                    Dim canc As Boolean = True
                    If rigaTabella.RowState <> DataRowState.Deleted Then
                        For Each chiave In listacolonne

                            If Dettaglio.ElencoCampi.ContainsKey(chiave) AndAlso Not IsNothing(Dettaglio.ElencoCampi(chiave)(False)) AndAlso Trim(Dettaglio.ElencoCampi(chiave)(False).ToString) <> rigaTabella(chiave) Then
                                canc = False
                                Exit For
                            End If
                        Next
                    End If

                    If canc = True Then
                        TabellaHistory.Rows.Remove(rigaTabella)
                        cont = True
                        Exit For
                    End If

                Next
            End While

            ' Binding replaces whatever the grid showed before. The message then tells whether any
            ' entry survived the filter.
            CTabella1.TabellaDati = TabellaHistory
            If TabellaHistory.Rows.Count = 0 Then
                Dettaglio.VisualizzaWarning(NT.TR("NOFINDCARD"))
            Else
                Dettaglio.VisualizzaConferma(NT.TR("FINDCARD"))
            End If

            Me.Cursor = Cursors.Default

        Catch ex As Exception
            ' Network, JSON, missing-key and conversion failures all end here and are reported
            ' through Dettaglio. Changes already made to the grid, such as removed columns, stay
            ' as they are.
            Dettaglio.VisualizzaErrore(ex.Message)
            Me.Cursor = Cursors.Default

        End Try

    End Sub

    ''' <summary>
    ''' Dispatches the editor buttons by Tag. Tag 2 opens the details of an email or restores a
    ''' history row, and Tag 1 runs the search chosen by mode and combo text. Both checks run one
    ''' after the other, but a button has a single tag, so at most one branch acts.
    ''' </summary>
    Private Sub TextEdit1_ButtonPressed(sender As Object, e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) Handles TextEdit1.ButtonPressed
        If e.Button.Tag = 2 Then
            ' The sync and permission logs have no per-row action.
            If TextEdit1.Text = "**Sync" Or TextEdit1.Text = "**Permissions" Then
                Exit Sub
            End If

            If TextEdit1.Text = "**EMail" Then
                ' Email details need a selected row that carries a ref value. The "ref" column
                ' comes from cercaemail's table, so this check rejects views without it, such as
                ' the sync and permission logs.
                Dim riga As DataRow = CTabella1.RigaAttualeTabella
                If IsNothing(riga) Then
                    FM.VisualizzaErrore(NT.TR("SELMAILTOCHECK"))
                    Exit Sub
                End If

                If Not CTabella1.TabellaDati.Columns.Contains("ref") Then
                    FM.VisualizzaErrore(NT.TR("SELMAILTOCHECK"))
                    Exit Sub
                End If

                dettagliomail(riga)
            Else
                ' Any other entry restores the selected history row. The row must come from a
                ' table with an xvalorix column, as cercatutto builds. For any other table,
                ' reading that column throws inside the Try below and the error is shown.
                Dim riga As DataRow = CTabella1.RigaAttualeTabella
                If IsNothing(riga) Then
                    FM.VisualizzaErrore(NT.TR("SELRESTORERECORD"))
                    Exit Sub
                End If
                ' The three system tables are refused before the user is asked anything.
                If TextEdit1.Text = "so_fields" Or TextEdit1.Text = "so_tables" Or TextEdit1.Text = "so_users" Then
                    FM.VisualizzaErrore(NT.TR("IMPRECRECORD"))
                    Exit Sub
                End If

                ' Only an explicit No cancels. Any other answer goes on to the restore.
                If NT.CBOX(NT.TR("RESTORERECORD?"), FMessaggio.TipoPulsanti.SINO, FMessaggio.TipoIcona.Domanda, "OK") = FMessaggio.TipoMessaggio.No Then
                    Exit Sub
                End If

                Try
                    ' The stored cvalues become the values of a new insert. The tid is replaced
                    ' with the value of NT.NTID, so the restored version does not carry its
                    ' historical tid.
                    Dim rowv As Dictionary(Of String, Object) = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(riga("xvalorix"))
                    rowv("tid") = NT.NTID
                    ' The package entry has the shape of a sync entry: gguid, command insert, arc
                    ' as Integer, tid as Double, ut, uta, client 1, the table name from the combo,
                    ' and cvalues re-serialized with the new tid. If gguid, arc, ut or uta is
                    ' missing from cvalues, a KeyNotFoundException goes to the Catch, and so does
                    ' a failed numeric conversion.
                    Dim objSync As New JObject
                    objSync.Add("gguid", rowv("gguid").ToString)
                    objSync.Add("command", "insert")
                    objSync.Add("arc", CInt(rowv("arc")))
                    objSync.Add("tid", CDbl(rowv("tid")))
                    objSync.Add("ut", rowv("ut").ToString)
                    objSync.Add("uta", rowv("uta").ToString)
                    objSync.Add("client", 1)
                    objSync.Add("tablename", TextEdit1.Text)
                    objSync.Add("cvalues", JsonConvert.SerializeObject(rowv))

                    ' InstallaPacchetto receives a dictionary whose sync_box key holds a JArray
                    ' with this single entry. The add call on the Object value is resolved through
                    ' late binding.
                    Dim sync As New Dictionary(Of String, Object)
                    sync.Add("sync_box", New JArray)
                    sync("sync_box").add(objSync)

                    Dim S As New CSincro
                    ' On False, the failure text is read from Errore, which the call fills. On
                    ' True, a confirmation is shown.
                    If Not S.InstallaPacchetto(NT.AccountMCP(NT.AccountAttuale), NT.Sistema, True, sync, False, True, False, False, Errore, FM.NavButton2, FM.TileNavPane1, True) Then
                        FM.VisualizzaErrore(Errore.MessaggioErrore)
                    Else
                        FM.VisualizzaConferma(NT.TR("RECORDRESTORED"))
                    End If

                    ' Tables whose names start with "so_" skip the forced refresh. For every other
                    ' table, FM.ForzaAggiornaAnagrafica runs after the install, whether the
                    ' install succeeded or not.
                    If Mid(TextEdit1.Text, 1, 3) <> "so_" Then

                        If Not FM.ForzaAggiornaAnagrafica(TextEdit1.Text, Errore) Then
                            FM.VisualizzaErrore(Errore.MessaggioErrore)
                        End If
                    End If


                Catch ex As Exception
                    FM.VisualizzaErrore(ex.Message)
                End Try
            End If
        End If


        ' Search. With a detail attached, the record must already have a GGUID, because both
        ' record-mode queries filter on it.
        If e.Button.Tag = 1 Then

            If Not IsNothing(_Dettaglio) Then
                If Dettaglio.GGUID = "" Then
                    Dettaglio.VisualizzaErrore(NT.TR("IMPSEARCHNEWCARD"))
                    Exit Sub
                End If

                ' The main table's name runs cerca. Any other text runs cercatabella as a key of
                ' TabelleAggiuntive, and text that isn't one of those keys makes the lookup there
                ' throw inside its Try.
                If TextEdit1.Text = _Dettaglio.NomeTabella Then
                    cerca()
                Else
                    cercatabella(TextEdit1.Text)
                End If

            Else

                ' Without a detail, the three pseudo entries from caricatabelle pick their log
                ' views, and any other text is treated as a table name for cercatutto.
                If TextEdit1.Text = "**Sync" Then
                    cercasync()
                Else
                    If TextEdit1.Text = "**Permissions" Then
                        cercapermessi()
                    Else
                        If TextEdit1.Text = "**EMail" Then
                            cercaemail()
                        Else
                            cercatutto(TextEdit1.Text)
                        End If
                    End If
                End If

            End If
        End If

    End Sub

    ''' <summary>
    ''' Turns a category value from the permission log into display text and caches it per value in
    ''' the dictionary the caller passes. DB.GeneraStringaCategorieUtenti therefore runs once per
    ''' distinct value in one cercapermessi call. -1 gives an empty string and is not cached.
    ''' Example: editable 4 and syncyes 4 mean the first call computes and stores the text and the
    ''' second reads it from categorie.
    ''' </summary>
    Private Function converticategoria(ByVal Valore As Double, ByRef categorie As Dictionary(Of Double, String)) As String
        If Valore = -1 Then
            Return ""
        End If

        If categorie.ContainsKey(Valore) Then
            Return categorie(Valore)
        Else
            Dim nomecategorie = DB.GeneraStringaCategorieUtenti(NT.Sistema, Valore)
            categorie.Add(Valore, nomecategorie)
            Return nomecategorie
        End If

    End Function

    ''' <summary>
    ''' Builds the duplicate key for cercapermessi by joining nine fields with "|": subject table,
    ''' object table, object name and the six permission values. Timestamps, user and device are not
    ''' part of the key, so repeated entries with the same permission set collapse into the first
    ''' one received. A missing field makes the indexer return Nothing and ToString throw, which
    ''' cercapermessi reports.
    ''' </summary>
    Private Function creachiavepermessi(ByVal obj As JObject) As String
        Return obj("tablename").ToString & "|" & _
                obj("obj_tablename").ToString & "|" & _
                obj("obj_name").ToString & "|" & _
                obj("displayable").ToString & "|" & _
                obj("editable").ToString & "|" & _
                obj("eliminable").ToString & "|" & _
                obj("syncyes").ToString & "|" & _
                obj("syncsel").ToString & "|" & _
                obj("scriptenable").ToString
    End Function

    ''' <summary>
    ''' Shows the delivery events of one sent email, identified by the ref value of the given email
    ''' log row, and replaces the grid's table. Messages go through FM, because this runs in general
    ''' mode, where Dettaglio may be Nothing.
    ''' </summary>
    Public Sub dettagliomail(ByVal riga As DataRow)

        Try

            Me.Cursor = Cursors.WaitCursor

            ' The ref value is appended as its text, with limit 2000 capping the number of events
            ' returned.
            Dim strurl As String = "https://app.synccloud.example/_master/?action=email_send_log_details" + _
                                                          "&token=" + NT.AccountMCP(NT.AccountAttuale).TokenAccount + _
                                                          "&db=" + NT.Sistema.NomeSistema + _
                                                          "&limit=2000" + _
                                                          "&ref=" & riga("ref")

            Dim wrGETURL As WebRequest = NT.CreaConnessioneHTTP(strurl)
            Dim resp As HttpWebResponse = wrGETURL.GetResponse()

            Dim stream = New StreamReader(resp.GetResponseStream)

            Dim risp As Dictionary(Of String, Object) = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(stream.ReadToEnd)
            stream.Close()
            resp.Close()


            ' Same reply protocol as the other searches: a truthy "error" shows "message", resets
            ' the cursor and stops.
            If risp("error") Then
                FM.VisualizzaErrore(risp("message"))
                Me.Cursor = Cursors.Default
                Exit Sub
            End If


            ' Event table: tid as a local DateTime, plus email, event and reason as strings.
            Dim TabellaHistory As New DataTable
            Dim colonnaTabella As DataColumn
            colonnaTabella = New DataColumn()
            colonnaTabella.ColumnName = "tid"
            colonnaTabella.DataType = Type.GetType("System.DateTime")
            TabellaHistory.Columns.Add(colonnaTabella)

            colonnaTabella = New DataColumn()
            colonnaTabella.ColumnName = "email"
            colonnaTabella.DataType = Type.GetType("System.String")
            TabellaHistory.Columns.Add(colonnaTabella)

            colonnaTabella = New DataColumn()
            colonnaTabella.ColumnName = "event"
            colonnaTabella.DataType = Type.GetType("System.String")
            TabellaHistory.Columns.Add(colonnaTabella)

            colonnaTabella = New DataColumn()
            colonnaTabella.ColumnName = "reason"
            colonnaTabella.DataType = Type.GetType("System.String")
            TabellaHistory.Columns.Add(colonnaTabella)

            ' The events arrive as a JArray under "events", and each element is read as a JObject.
            For Each History As JObject In risp("events")

                Dim rigaTabella As DataRow
                rigaTabella = TabellaHistory.NewRow

                ' NumToTid turns the numeric tid into a DateTime, which is then converted to local
                ' time.
                rigaTabella("tid") = NT.NumToTid(History("tid"), False).ToLocalTime
                rigaTabella("email") = History("email").ToString
                rigaTabella("event") = History("event").ToString
                rigaTabella("reason") = History("reason").ToString

                TabellaHistory.Rows.Add(rigaTabella)

            Next

            ' Drops the previous search's dynamic columns before the four event columns are added.
            For Each c In Colonne
                CTabella1.VistaGriglia.Columns.Remove(c)
            Next

            Dim colonna As GridColumn

            ' SettaColonnaSync sets up an editable but read-only editor. AllowEdit is then
            ' switched off again for the date column alone.
            colonna = SettaColonnaSync(DB.AggiungiColonnaGriglia(NT.Sistema, CTabella1.VistaGriglia, CTabella1, New CDati.CCampo(CDati.TipoCampo.Data, "tid", NT.TR("DATE"), 200, NT.ColoreTestoColonna, NT.ColoreSfondoColonna), False, Errore, True))
            colonna.OptionsColumn.AllowEdit = False

            Colonne.Add(colonna)
            colonna = SettaColonnaSync(DB.AggiungiColonnaGriglia(NT.Sistema, CTabella1.VistaGriglia, CTabella1, New CDati.CCampo(CDati.TipoCampo.Testo, "email", "email", 200, NT.ColoreTestoColonna, NT.ColoreSfondoColonna), False, Errore, True))
            Colonne.Add(colonna)

            colonna = SettaColonnaSync(DB.AggiungiColonnaGriglia(NT.Sistema, CTabella1.VistaGriglia, CTabella1, New CDati.CCampo(CDati.TipoCampo.Testo, "event", "event", 200, NT.ColoreTestoColonna, NT.ColoreSfondoColonna), False, Errore, True))
            Colonne.Add(colonna)

            colonna = SettaColonnaSync(DB.AggiungiColonnaGriglia(NT.Sistema, CTabella1.VistaGriglia, CTabella1, New CDati.CCampo(CDati.TipoCampo.Testo, "reason", "reason", 200, NT.ColoreTestoColonna, NT.ColoreSfondoColonna), False, Errore, True))
            Colonne.Add(colonna)

            ' After binding, the base history columns are hidden because this table has none of
            ' their fields.
            CTabella1.TabellaDati = TabellaHistory

            CTabella1.VistaGriglia.Columns("xdatax").Visible = False
            CTabella1.VistaGriglia.Columns("xuserx").Visible = False
            CTabella1.VistaGriglia.Columns("xipx").Visible = False
            CTabella1.VistaGriglia.Columns("xdosx").Visible = False
            CTabella1.VistaGriglia.Columns("xmodelx").Visible = False

            Me.Cursor = Cursors.Default

        Catch ex As Exception
            Me.Cursor = Cursors.Default
            FM.VisualizzaErrore(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Loads up to 2000 entries of the account's email send log. Its "ref" column is what the Tag 2
    ''' button checks and reads to open dettagliomail for the selected row.
    ''' </summary>
    Public Sub cercaemail()

        Try

            Me.Cursor = Cursors.WaitCursor

            Dim strurl As String = "https://app.synccloud.example/_master/?action=email_send_log" + _
                                                           "&token=" + NT.AccountMCP(NT.AccountAttuale).TokenAccount + _
                                                           "&db=" + NT.Sistema.NomeSistema + _
                                                           "&limit=2000"

            Dim wrGETURL As WebRequest = NT.CreaConnessioneHTTP(strurl)
            Dim resp As HttpWebResponse = wrGETURL.GetResponse()

            Dim stream = New StreamReader(resp.GetResponseStream)

            Dim risp As Dictionary(Of String, Object) = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(stream.ReadToEnd)
            stream.Close()
            resp.Close()


            ' A truthy "error" in the reply shows "message" through FM and ends the load with the
            ' cursor reset.
            If risp("error") Then
                FM.VisualizzaErrore(risp("message"))
                Me.Cursor = Cursors.Default
                Exit Sub
            End If


            ' Log table: sent as a local DateTime, subject, type, recipient, ref, an Int32 error
            ' flag and the error message text.
            Dim TabellaHistory As New DataTable
            Dim colonnaTabella As DataColumn


            colonnaTabella = New DataColumn()
            colonnaTabella.ColumnName = "sent"
            colonnaTabella.DataType = Type.GetType("System.DateTime")
            TabellaHistory.Columns.Add(colonnaTabella)

            colonnaTabella = New DataColumn()
            colonnaTabella.ColumnName = "subject"
            colonnaTabella.DataType = Type.GetType("System.String")
            TabellaHistory.Columns.Add(colonnaTabella)

            colonnaTabella = New DataColumn()
            colonnaTabella.ColumnName = "type"
            colonnaTabella.DataType = Type.GetType("System.String")
            TabellaHistory.Columns.Add(colonnaTabella)

            colonnaTabella = New DataColumn()
            colonnaTabella.ColumnName = "to"
            colonnaTabella.DataType = Type.GetType("System.String")
            TabellaHistory.Columns.Add(colonnaTabella)

            colonnaTabella = New DataColumn()
            colonnaTabella.ColumnName = "ref"
            colonnaTabella.DataType = Type.GetType("System.String")
            TabellaHistory.Columns.Add(colonnaTabella)

            colonnaTabella = New DataColumn()
            colonnaTabella.ColumnName = "error"
            colonnaTabella.DataType = Type.GetType("System.Int32")
            TabellaHistory.Columns.Add(colonnaTabella)

            colonnaTabella = New DataColumn()
            colonnaTabella.ColumnName = "error_message"
            colonnaTabella.DataType = Type.GetType("System.String")
            TabellaHistory.Columns.Add(colonnaTabella)

            ' The entries arrive under "log". Each one is read as a JObject and copied into one
            ' row.
            For Each History As JObject In risp("log")

                Dim rigaTabella As DataRow
                rigaTabella = TabellaHistory.NewRow

                ' sent arrives as a number and is converted the same way as the history
                ' timestamps.
                rigaTabella("sent") = NT.NumToTid(History("sent"), False).ToLocalTime
                rigaTabella("subject") = History("subject").ToString
                rigaTabella("type") = History("type").ToString
                rigaTabella("to") = History("to").ToString
                rigaTabella("ref") = History("ref").ToString

                ' The JSON error flag is stored as 1 or 0 in the Int32 column that the grid shows
                ' through a column of type CDati.TipoCampo.Check.
                If History("error") Then
                    rigaTabella("error") = 1
                Else
                    rigaTabella("error") = 0
                End If
                rigaTabella("error_message") = History("error_message").ToString
                TabellaHistory.Rows.Add(rigaTabella)
            Next

            For Each c In Colonne
                CTabella1.VistaGriglia.Columns.Remove(c)
            Next

            Dim colonna As GridColumn

            ' The grid column order differs from the DataTable order: date, recipient, subject,
            ' type, error flag, error message, ref.
            colonna = SettaColonnaSync(DB.AggiungiColonnaGriglia(NT.Sistema, CTabella1.VistaGriglia, CTabella1, New CDati.CCampo(CDati.TipoCampo.Data, "sent", NT.TR("DATE"), 200, NT.ColoreTestoColonna, NT.ColoreSfondoColonna), False, Errore, True))
            colonna.OptionsColumn.AllowEdit = False

            Colonne.Add(colonna)
            colonna = SettaColonnaSync(DB.AggiungiColonnaGriglia(NT.Sistema, CTabella1.VistaGriglia, CTabella1, New CDati.CCampo(CDati.TipoCampo.Testo, "to", "to", 200, NT.ColoreTestoColonna, NT.ColoreSfondoColonna), False, Errore, True))
            Colonne.Add(colonna)

            colonna = SettaColonnaSync(DB.AggiungiColonnaGriglia(NT.Sistema, CTabella1.VistaGriglia, CTabella1, New CDati.CCampo(CDati.TipoCampo.Testo, "subject", "subject", 200, NT.ColoreTestoColonna, NT.ColoreSfondoColonna), False, Errore, True))
            Colonne.Add(colonna)

            colonna = SettaColonnaSync(DB.AggiungiColonnaGriglia(NT.Sistema, CTabella1.VistaGriglia, CTabella1, New CDati.CCampo(CDati.TipoCampo.Testo, "type", "type", 200, NT.ColoreTestoColonna, NT.ColoreSfondoColonna), False, Errore, True))
            Colonne.Add(colonna)

            colonna = SettaColonnaSync(DB.AggiungiColonnaGriglia(NT.Sistema, CTabella1.VistaGriglia, CTabella1, New CDati.CCampo(CDati.TipoCampo.Check, "error", "error", 200, NT.ColoreTestoColonna, NT.ColoreSfondoColonna), False, Errore, True))
            Colonne.Add(colonna)

            colonna = SettaColonnaSync(DB.AggiungiColonnaGriglia(NT.Sistema, CTabella1.VistaGriglia, CTabella1, New CDati.CCampo(CDati.TipoCampo.Testo, "error_message", "error_message", 200, NT.ColoreTestoColonna, NT.ColoreSfondoColonna), False, Errore, True))
            Colonne.Add(colonna)

            colonna = SettaColonnaSync(DB.AggiungiColonnaGriglia(NT.Sistema, CTabella1.VistaGriglia, CTabella1, New CDati.CCampo(CDati.TipoCampo.Testo, "ref", "ref", 200, NT.ColoreTestoColonna, NT.ColoreSfondoColonna), False, Errore, True))
            Colonne.Add(colonna)

            CTabella1.TabellaDati = TabellaHistory

            CTabella1.VistaGriglia.Columns("xdatax").Visible = False
            CTabella1.VistaGriglia.Columns("xuserx").Visible = False
            CTabella1.VistaGriglia.Columns("xipx").Visible = False
            CTabella1.VistaGriglia.Columns("xdosx").Visible = False
            CTabella1.VistaGriglia.Columns("xmodelx").Visible = False

            Me.Cursor = Cursors.Default

        Catch ex As Exception
            Me.Cursor = Cursors.Default
            FM.VisualizzaErrore(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Loads up to 2000 entries of the permission change log, drops repeated permission sets
    ''' through creachiavepermessi, translates the system subject tables and category values, and
    ''' shows the result read-only.
    ''' </summary>
    Public Sub cercapermessi()

        Try

            Me.Cursor = Cursors.WaitCursor

            ' Per-call cache for converticategoria, shared by all six permission columns of every
            ' row.
            Dim categorie As New Dictionary(Of Double, String)

            Dim strurl As String = "https://app.synccloud.example/_sync/?action=sync_permission_history" + _
                                                           "&token=" + NT.AccountMCP(NT.AccountAttuale).TokenAccount + _
                                                           "&db=" + NT.Sistema.NomeSistema + _
                                                           "&limit=2000"

            Dim wrGETURL As WebRequest = NT.CreaConnessioneHTTP(strurl)
            Dim resp As HttpWebResponse = wrGETURL.GetResponse()

            Dim stream = New StreamReader(resp.GetResponseStream)

            Dim risp As Dictionary(Of String, Object) = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(stream.ReadToEnd)
            stream.Close()
            resp.Close()

            If risp("error") Then
                FM.VisualizzaErrore(risp("message"))
                Me.Cursor = Cursors.Default
                Exit Sub
            End If


            ' Two timestamps, tid_server and tid, are stored as local DateTime values. The six
            ' permission values are strings, because converticategoria replaces the numbers with
            ' category names.
            Dim TabellaHistory As New DataTable
            Dim colonnaTabella As DataColumn

            colonnaTabella = New DataColumn()
            colonnaTabella.ColumnName = "tid_server"
            colonnaTabella.DataType = Type.GetType("System.DateTime")
            TabellaHistory.Columns.Add(colonnaTabella)

            colonnaTabella = New DataColumn()
            colonnaTabella.ColumnName = "tid"
            colonnaTabella.DataType = Type.GetType("System.DateTime")
            TabellaHistory.Columns.Add(colonnaTabella)

            colonnaTabella = New DataColumn()
            colonnaTabella.ColumnName = "user_email"
            colonnaTabella.DataType = Type.GetType("System.String")
            TabellaHistory.Columns.Add(colonnaTabella)

            colonnaTabella = New DataColumn()
            colonnaTabella.ColumnName = "user_id"
            colonnaTabella.DataType = Type.GetType("System.String")
            TabellaHistory.Columns.Add(colonnaTabella)

            colonnaTabella = New DataColumn()
            colonnaTabella.ColumnName = "ip"
            colonnaTabella.DataType = Type.GetType("System.String")
            TabellaHistory.Columns.Add(colonnaTabella)

            colonnaTabella = New DataColumn()
            colonnaTabella.ColumnName = "dos"
            colonnaTabella.DataType = Type.GetType("System.String")
            TabellaHistory.Columns.Add(colonnaTabella)

            colonnaTabella = New DataColumn()
            colonnaTabella.ColumnName = "dmodel"
            colonnaTabella.DataType = Type.GetType("System.String")
            TabellaHistory.Columns.Add(colonnaTabella)

            colonnaTabella = New DataColumn()
            colonnaTabella.ColumnName = "tablename"
            colonnaTabella.DataType = Type.GetType("System.String")
            TabellaHistory.Columns.Add(colonnaTabella)

            colonnaTabella = New DataColumn()
            colonnaTabella.ColumnName = "CC"
            colonnaTabella.DataType = Type.GetType("System.Int32")
            TabellaHistory.Columns.Add(colonnaTabella)

            colonnaTabella = New DataColumn()
            colonnaTabella.ColumnName = "obj_tablename"
            colonnaTabella.DataType = Type.GetType("System.String")
            TabellaHistory.Columns.Add(colonnaTabella)

            colonnaTabella = New DataColumn()
            colonnaTabella.ColumnName = "obj_label"
            colonnaTabella.DataType = Type.GetType("System.String")
            TabellaHistory.Columns.Add(colonnaTabella)

            colonnaTabella = New DataColumn()
            colonnaTabella.ColumnName = "displayable"
            colonnaTabella.DataType = Type.GetType("System.String")
            TabellaHistory.Columns.Add(colonnaTabella)

            colonnaTabella = New DataColumn()
            colonnaTabella.ColumnName = "editable"
            colonnaTabella.DataType = Type.GetType("System.String")
            TabellaHistory.Columns.Add(colonnaTabella)

            colonnaTabella = New DataColumn()
            colonnaTabella.ColumnName = "eliminable"
            colonnaTabella.DataType = Type.GetType("System.String")
            TabellaHistory.Columns.Add(colonnaTabella)

            colonnaTabella = New DataColumn()
            colonnaTabella.ColumnName = "syncyes"
            colonnaTabella.DataType = Type.GetType("System.String")
            TabellaHistory.Columns.Add(colonnaTabella)

            colonnaTabella = New DataColumn()
            colonnaTabella.ColumnName = "syncsel"
            colonnaTabella.DataType = Type.GetType("System.String")
            TabellaHistory.Columns.Add(colonnaTabella)

            colonnaTabella = New DataColumn()
            colonnaTabella.ColumnName = "scriptenable"
            colonnaTabella.DataType = Type.GetType("System.String")
            TabellaHistory.Columns.Add(colonnaTabella)

            ' Keys of the permission sets already shown. An entry whose key is already here is
            ' skipped as a whole.
            Dim chiavipresenti As New List(Of String)


            For Each History As JObject In risp("history")

                Dim chiave As String
                chiave = creachiavepermessi(History)
                If Not chiavipresenti.Contains(chiave) Then

                    chiavipresenti.Add(chiave)

                    Dim rigaTabella As DataRow
                    rigaTabella = TabellaHistory.NewRow


                    ' Both numeric timestamps are converted with NumToTid and shown in local time.
                    rigaTabella("tid_server") = NT.NumToTid(History("tid_server"), False).ToLocalTime
                    rigaTabella("tid") = NT.NumToTid(History("tid"), False).ToLocalTime
                    rigaTabella("user_email") = History("user_email").ToString
                    rigaTabella("user_id") = History("user_id").ToString
                    rigaTabella("ip") = History("ip").ToString
                    rigaTabella("dos") = History("dos").ToString
                    rigaTabella("dmodel") = History("dmodel").ToString
                    rigaTabella("tablename") = History("tablename").ToString
                    rigaTabella("obj_tablename") = History("obj_tablename").ToString
                    ' obj_name is stored under obj_label, the field that the LABEL column binds
                    ' to.
                    rigaTabella("obj_label") = History("obj_name").ToString

                    ' Six system subject tables are shown under translated names. Any other
                    ' tablename keeps the raw value set just above.
                    Select Case History("tablename").ToString

                        Case "so_schemesmo"
                            rigaTabella("tablename") = NT.TR("SCHEMES")
                        Case "so_forms"
                            rigaTabella("tablename") = NT.TR("FORMS")
                        Case "so_prints"
                            rigaTabella("tablename") = NT.TR("PRINTS")
                        Case "so_scriptslua"
                            rigaTabella("tablename") = NT.TR("SCRIPTS")
                        Case "so_tables"
                            rigaTabella("tablename") = NT.TR("TABLES")
                        Case "so_fields"
                            rigaTabella("tablename") = NT.TR("FIELDS")
                    End Select

                    rigaTabella("CC") = 0

                    ' Each permission value must convert to Double for converticategoria. -1 shows
                    ' as an empty cell, and other values show the category text.
                    rigaTabella("displayable") = converticategoria(History("displayable"), categorie)
                    rigaTabella("editable") = converticategoria(History("editable"), categorie)
                    rigaTabella("eliminable") = converticategoria(History("eliminable"), categorie)
                    rigaTabella("syncyes") = converticategoria(History("syncyes"), categorie)
                    rigaTabella("syncsel") = converticategoria(History("syncsel"), categorie)
                    rigaTabella("scriptenable") = converticategoria(History("scriptenable"), categorie)

                    TabellaHistory.Rows.Add(rigaTabella)
                End If
            Next

            ' Drops the previous search's dynamic columns before the permission columns are added.
            For Each c In Colonne
                CTabella1.VistaGriglia.Columns.Remove(c)
            Next

            Dim colonna As GridColumn

            ' Dates are 120 wide, user and device columns 100, and object and permission columns
            ' 150. The date and tid columns have editing off, and the permission captions are
            ' translated.
            colonna = SettaColonnaSync(DB.AggiungiColonnaGriglia(NT.Sistema, CTabella1.VistaGriglia, CTabella1, New CDati.CCampo(CDati.TipoCampo.Data, "tid_server", NT.TR("DATE"), 120, NT.ColoreTestoColonna, NT.ColoreSfondoColonna), False, Errore, True))
            colonna.OptionsColumn.AllowEdit = False
            Colonne.Add(colonna)

            colonna = SettaColonnaSync(DB.AggiungiColonnaGriglia(NT.Sistema, CTabella1.VistaGriglia, CTabella1, New CDati.CCampo(CDati.TipoCampo.Data, "tid", "TID", 120, NT.ColoreTestoColonna, NT.ColoreSfondoColonna), False, Errore, True))
            colonna.OptionsColumn.AllowEdit = False
            Colonne.Add(colonna)

            colonna = SettaColonnaSync(DB.AggiungiColonnaGriglia(NT.Sistema, CTabella1.VistaGriglia, CTabella1, New CDati.CCampo(CDati.TipoCampo.Testo, "user_email", NT.TR("USER"), 100, NT.ColoreTestoColonna, NT.ColoreSfondoColonna), False, Errore, True))
            Colonne.Add(colonna)

            colonna = SettaColonnaSync(DB.AggiungiColonnaGriglia(NT.Sistema, CTabella1.VistaGriglia, CTabella1, New CDati.CCampo(CDati.TipoCampo.Testo, "ip", "ip", 100, NT.ColoreTestoColonna, NT.ColoreSfondoColonna), False, Errore, True))
            Colonne.Add(colonna)

            colonna = SettaColonnaSync(DB.AggiungiColonnaGriglia(NT.Sistema, CTabella1.VistaGriglia, CTabella1, New CDati.CCampo(CDati.TipoCampo.Testo, "dos", "dos", 100, NT.ColoreTestoColonna, NT.ColoreSfondoColonna), False, Errore, True))
            Colonne.Add(colonna)

            colonna = SettaColonnaSync(DB.AggiungiColonnaGriglia(NT.Sistema, CTabella1.VistaGriglia, CTabella1, New CDati.CCampo(CDati.TipoCampo.Testo, "dmodel", "dmodel", 100, NT.ColoreTestoColonna, NT.ColoreSfondoColonna), False, Errore, True))
            Colonne.Add(colonna)

            colonna = SettaColonnaSync(DB.AggiungiColonnaGriglia(NT.Sistema, CTabella1.VistaGriglia, CTabella1, New CDati.CCampo(CDati.TipoCampo.Testo, "tablename", NT.TR("SUBJECT"), 100, NT.ColoreTestoColonna, NT.ColoreSfondoColonna), False, Errore, True))
            Colonne.Add(colonna)

            colonna = SettaColonnaSync(DB.AggiungiColonnaGriglia(NT.Sistema, CTabella1.VistaGriglia, CTabella1, New CDati.CCampo(CDati.TipoCampo.Testo, "obj_tablename", NT.TR("TABLE"), 150, NT.ColoreTestoColonna, NT.ColoreSfondoColonna), False, Errore, True))
            Colonne.Add(colonna)

            colonna = SettaColonnaSync(DB.AggiungiColonnaGriglia(NT.Sistema, CTabella1.VistaGriglia, CTabella1, New CDati.CCampo(CDati.TipoCampo.Testo, "obj_label", NT.TR("LABEL"), 150, NT.ColoreTestoColonna, NT.ColoreSfondoColonna), False, Errore, True))
            Colonne.Add(colonna)

            colonna = SettaColonnaSync(DB.AggiungiColonnaGriglia(NT.Sistema, CTabella1.VistaGriglia, CTabella1, New CDati.CCampo(CDati.TipoCampo.Testo, "displayable", NT.TR("DISPLAYABLE"), 150, NT.ColoreTestoColonna, NT.ColoreSfondoColonna), False, Errore, True))
            Colonne.Add(colonna)

            colonna = SettaColonnaSync(DB.AggiungiColonnaGriglia(NT.Sistema, CTabella1.VistaGriglia, CTabella1, New CDati.CCampo(CDati.TipoCampo.Testo, "editable", NT.TR("EDITABLE"), 150, NT.ColoreTestoColonna, NT.ColoreSfondoColonna), False, Errore, True))
            Colonne.Add(colonna)

            colonna = SettaColonnaSync(DB.AggiungiColonnaGriglia(NT.Sistema, CTabella1.VistaGriglia, CTabella1, New CDati.CCampo(CDati.TipoCampo.Testo, "eliminable", NT.TR("ELIMINATED"), 150, NT.ColoreTestoColonna, NT.ColoreSfondoColonna), False, Errore, True))
            Colonne.Add(colonna)

            colonna = SettaColonnaSync(DB.AggiungiColonnaGriglia(NT.Sistema, CTabella1.VistaGriglia, CTabella1, New CDati.CCampo(CDati.TipoCampo.Testo, "syncyes", NT.TR("SYNCFORALL"), 150, NT.ColoreTestoColonna, NT.ColoreSfondoColonna), False, Errore, True))
            Colonne.Add(colonna)

            colonna = SettaColonnaSync(DB.AggiungiColonnaGriglia(NT.Sistema, CTabella1.VistaGriglia, CTabella1, New CDati.CCampo(CDati.TipoCampo.Testo, "syncsel", NT.TR("TABLESYNCSEL"), 150, NT.ColoreTestoColonna, NT.ColoreSfondoColonna), False, Errore, True))
            Colonne.Add(colonna)

            colonna = SettaColonnaSync(DB.AggiungiColonnaGriglia(NT.Sistema, CTabella1.VistaGriglia, CTabella1, New CDati.CCampo(CDati.TipoCampo.Testo, "scriptenable", NT.TR("SCRIPTS"), 150, NT.ColoreTestoColonna, NT.ColoreSfondoColonna), False, Errore, True))
            Colonne.Add(colonna)

            ' After binding, the base history columns are hidden because this table has none of
            ' their fields.
            CTabella1.TabellaDati = TabellaHistory


            CTabella1.VistaGriglia.Columns("xdatax").Visible = False
            CTabella1.VistaGriglia.Columns("xuserx").Visible = False
            CTabella1.VistaGriglia.Columns("xipx").Visible = False
            CTabella1.VistaGriglia.Columns("xdosx").Visible = False
            CTabella1.VistaGriglia.Columns("xmodelx").Visible = False

            Me.Cursor = Cursors.Default

        Catch ex As Exception
            Me.Cursor = Cursors.Default
            FM.VisualizzaErrore(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Loads up to 2000 entries of the sync request log. Each request shows three timestamps, the
    ''' user and device, partial_from, the in and out box counts, the timings and the error text,
    ''' all read-only.
    ''' </summary>
    Public Sub cercasync()

        Try

            Me.Cursor = Cursors.WaitCursor

            Dim strurl As String = "https://app.synccloud.example/_sync/?action=sync_request_log" + _
                                                           "&token=" + NT.AccountMCP(NT.AccountAttuale).TokenAccount + _
                                                           "&db=" + NT.Sistema.NomeSistema + _
                                                           "&limit=2000"

            Dim wrGETURL As WebRequest = NT.CreaConnessioneHTTP(strurl)
            Dim resp As HttpWebResponse = wrGETURL.GetResponse()

            Dim stream = New StreamReader(resp.GetResponseStream)

            Dim risp As Dictionary(Of String, Object) = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(stream.ReadToEnd)
            stream.Close()
            resp.Close()

            If risp("error") Then
                FM.VisualizzaErrore(risp("message"))
                Me.Cursor = Cursors.Default
                Exit Sub
            End If


            Dim TabellaHistory As New DataTable
            Dim colonnaTabella As DataColumn

            ' The three timestamps are DateTime columns. Counts, timings and error are kept as
            ' strings exactly as the JSON values render, so the grid sorts and filters them as
            ' text.
            colonnaTabella = New DataColumn()
            colonnaTabella.ColumnName = "tid_server"
            colonnaTabella.DataType = Type.GetType("System.DateTime")
            TabellaHistory.Columns.Add(colonnaTabella)

            colonnaTabella = New DataColumn()
            colonnaTabella.ColumnName = "tid_sync_received"
            colonnaTabella.DataType = Type.GetType("System.DateTime")
            TabellaHistory.Columns.Add(colonnaTabella)

            colonnaTabella = New DataColumn()
            colonnaTabella.ColumnName = "tid_sync_sent"
            colonnaTabella.DataType = Type.GetType("System.DateTime")
            TabellaHistory.Columns.Add(colonnaTabella)

            colonnaTabella = New DataColumn()
            colonnaTabella.ColumnName = "user_email"
            colonnaTabella.DataType = Type.GetType("System.String")
            TabellaHistory.Columns.Add(colonnaTabella)

            colonnaTabella = New DataColumn()
            colonnaTabella.ColumnName = "user_id"
            colonnaTabella.DataType = Type.GetType("System.String")
            TabellaHistory.Columns.Add(colonnaTabella)

            colonnaTabella = New DataColumn()
            colonnaTabella.ColumnName = "ip"
            colonnaTabella.DataType = Type.GetType("System.String")
            TabellaHistory.Columns.Add(colonnaTabella)

            colonnaTabella = New DataColumn()
            colonnaTabella.ColumnName = "dos"
            colonnaTabella.DataType = Type.GetType("System.String")
            TabellaHistory.Columns.Add(colonnaTabella)

            colonnaTabella = New DataColumn()
            colonnaTabella.ColumnName = "dmodel"
            colonnaTabella.DataType = Type.GetType("System.String")
            TabellaHistory.Columns.Add(colonnaTabella)

            colonnaTabella = New DataColumn()
            colonnaTabella.ColumnName = "partial_from"
            colonnaTabella.DataType = Type.GetType("System.String")
            TabellaHistory.Columns.Add(colonnaTabella)

            colonnaTabella = New DataColumn()
            colonnaTabella.ColumnName = "sync_box_in_count"
            colonnaTabella.DataType = Type.GetType("System.String")
            TabellaHistory.Columns.Add(colonnaTabella)

            colonnaTabella = New DataColumn()
            colonnaTabella.ColumnName = "sync_box_out_count"
            colonnaTabella.DataType = Type.GetType("System.String")
            TabellaHistory.Columns.Add(colonnaTabella)

            colonnaTabella = New DataColumn()
            colonnaTabella.ColumnName = "time_in"
            colonnaTabella.DataType = Type.GetType("System.String")
            TabellaHistory.Columns.Add(colonnaTabella)

            colonnaTabella = New DataColumn()
            colonnaTabella.ColumnName = "time_out"
            colonnaTabella.DataType = Type.GetType("System.String")
            TabellaHistory.Columns.Add(colonnaTabella)

            colonnaTabella = New DataColumn()
            colonnaTabella.ColumnName = "time_total"
            colonnaTabella.DataType = Type.GetType("System.String")
            TabellaHistory.Columns.Add(colonnaTabella)

            colonnaTabella = New DataColumn()
            colonnaTabella.ColumnName = "error"
            colonnaTabella.DataType = Type.GetType("System.String")
            TabellaHistory.Columns.Add(colonnaTabella)


            ' The entries arrive under "log". Each one fills one row, and its three numeric
            ' timestamps are converted to local time.
            For Each History As JObject In risp("log")

                Dim rigaTabella As DataRow
                rigaTabella = TabellaHistory.NewRow


                rigaTabella("tid_server") = NT.NumToTid(History("tid_server"), False).ToLocalTime
                rigaTabella("tid_sync_received") = NT.NumToTid(History("tid_sync_received"), False).ToLocalTime
                rigaTabella("tid_sync_sent") = NT.NumToTid(History("tid_sync_sent"), False).ToLocalTime
                rigaTabella("user_email") = History("user_email").ToString
                rigaTabella("user_id") = History("user_id").ToString
                rigaTabella("ip") = History("ip").ToString
                rigaTabella("dos") = History("dos").ToString
                rigaTabella("dmodel") = History("dmodel").ToString
                rigaTabella("partial_from") = History("partial_from").ToString
                rigaTabella("sync_box_in_count") = History("sync_box_in_count").ToString
                rigaTabella("sync_box_out_count") = History("sync_box_out_count").ToString
                rigaTabella("time_in") = History("time_in").ToString
                rigaTabella("time_out") = History("time_out").ToString
                rigaTabella("time_total") = History("time_total").ToString
                rigaTabella("error") = History("error").ToString

                TabellaHistory.Rows.Add(rigaTabella)

            Next

            ' Drops the previous search's dynamic columns before the sync log columns are added.
            For Each c In Colonne
                CTabella1.VistaGriglia.Columns.Remove(c)
            Next

            Dim colonna As GridColumn

            ' The date columns (tid_server and the two sync timestamps) have editing switched off.
            ' The other columns use SettaColonnaSync's read-only editor, and all captions except
            ' the first are the raw field names.
            colonna = SettaColonnaSync(DB.AggiungiColonnaGriglia(NT.Sistema, CTabella1.VistaGriglia, CTabella1, New CDati.CCampo(CDati.TipoCampo.Data, "tid_server", NT.TR("DATE"), 150, NT.ColoreTestoColonna, NT.ColoreSfondoColonna), False, Errore, True))
            colonna.OptionsColumn.AllowEdit = False
            Colonne.Add(colonna)

            colonna = SettaColonnaSync(DB.AggiungiColonnaGriglia(NT.Sistema, CTabella1.VistaGriglia, CTabella1, New CDati.CCampo(CDati.TipoCampo.Testo, "user_email", "user_email", 150, NT.ColoreTestoColonna, NT.ColoreSfondoColonna), False, Errore, True))
            Colonne.Add(colonna)

            colonna = SettaColonnaSync(DB.AggiungiColonnaGriglia(NT.Sistema, CTabella1.VistaGriglia, CTabella1, New CDati.CCampo(CDati.TipoCampo.Testo, "user_id", "user_id", 150, NT.ColoreTestoColonna, NT.ColoreSfondoColonna), False, Errore, True))
            Colonne.Add(colonna)

            colonna = SettaColonnaSync(DB.AggiungiColonnaGriglia(NT.Sistema, CTabella1.VistaGriglia, CTabella1, New CDati.CCampo(CDati.TipoCampo.Testo, "ip", "ip", 150, NT.ColoreTestoColonna, NT.ColoreSfondoColonna), False, Errore, True))
            Colonne.Add(colonna)

            colonna = SettaColonnaSync(DB.AggiungiColonnaGriglia(NT.Sistema, CTabella1.VistaGriglia, CTabella1, New CDati.CCampo(CDati.TipoCampo.Testo, "dos", "dos", 150, NT.ColoreTestoColonna, NT.ColoreSfondoColonna), False, Errore, True))
            Colonne.Add(colonna)

            colonna = SettaColonnaSync(DB.AggiungiColonnaGriglia(NT.Sistema, CTabella1.VistaGriglia, CTabella1, New CDati.CCampo(CDati.TipoCampo.Testo, "dmodel", "dmodel", 150, NT.ColoreTestoColonna, NT.ColoreSfondoColonna), False, Errore, True))
            Colonne.Add(colonna)

            colonna = SettaColonnaSync(DB.AggiungiColonnaGriglia(NT.Sistema, CTabella1.VistaGriglia, CTabella1, New CDati.CCampo(CDati.TipoCampo.Data, "tid_sync_received", "tid_sync_received", 150, NT.ColoreTestoColonna, NT.ColoreSfondoColonna), False, Errore, True))
            colonna.OptionsColumn.AllowEdit = False
            Colonne.Add(colonna)

            colonna = SettaColonnaSync(DB.AggiungiColonnaGriglia(NT.Sistema, CTabella1.VistaGriglia, CTabella1, New CDati.CCampo(CDati.TipoCampo.Data, "tid_sync_sent", "tid_sync_sent", 150, NT.ColoreTestoColonna, NT.ColoreSfondoColonna), False, Errore, True))
            colonna.OptionsColumn.AllowEdit = False
            Colonne.Add(colonna)

            colonna = SettaColonnaSync(DB.AggiungiColonnaGriglia(NT.Sistema, CTabella1.VistaGriglia, CTabella1, New CDati.CCampo(CDati.TipoCampo.Testo, "partial_from", "partial_from", 150, NT.ColoreTestoColonna, NT.ColoreSfondoColonna), False, Errore, True))
            Colonne.Add(colonna)

            colonna = SettaColonnaSync(DB.AggiungiColonnaGriglia(NT.Sistema, CTabella1.VistaGriglia, CTabella1, New CDati.CCampo(CDati.TipoCampo.Testo, "sync_box_in_count", "sync_box_in_count", 150, NT.ColoreTestoColonna, NT.ColoreSfondoColonna), False, Errore, True))
            Colonne.Add(colonna)

            colonna = SettaColonnaSync(DB.AggiungiColonnaGriglia(NT.Sistema, CTabella1.VistaGriglia, CTabella1, New CDati.CCampo(CDati.TipoCampo.Testo, "sync_box_out_count", "sync_box_out_count", 150, NT.ColoreTestoColonna, NT.ColoreSfondoColonna), False, Errore, True))
            Colonne.Add(colonna)

            colonna = SettaColonnaSync(DB.AggiungiColonnaGriglia(NT.Sistema, CTabella1.VistaGriglia, CTabella1, New CDati.CCampo(CDati.TipoCampo.Testo, "time_in", "time_in", 150, NT.ColoreTestoColonna, NT.ColoreSfondoColonna), False, Errore, True))
            Colonne.Add(colonna)

            colonna = SettaColonnaSync(DB.AggiungiColonnaGriglia(NT.Sistema, CTabella1.VistaGriglia, CTabella1, New CDati.CCampo(CDati.TipoCampo.Testo, "time_out", "time_out", 150, NT.ColoreTestoColonna, NT.ColoreSfondoColonna), False, Errore, True))
            Colonne.Add(colonna)

            colonna = SettaColonnaSync(DB.AggiungiColonnaGriglia(NT.Sistema, CTabella1.VistaGriglia, CTabella1, New CDati.CCampo(CDati.TipoCampo.Testo, "time_total", "time_total", 150, NT.ColoreTestoColonna, NT.ColoreSfondoColonna), False, Errore, True))
            Colonne.Add(colonna)

            colonna = SettaColonnaSync(DB.AggiungiColonnaGriglia(NT.Sistema, CTabella1.VistaGriglia, CTabella1, New CDati.CCampo(CDati.TipoCampo.Testo, "error", "error", 150, NT.ColoreTestoColonna, NT.ColoreSfondoColonna), False, Errore, True))
            Colonne.Add(colonna)

            CTabella1.TabellaDati = TabellaHistory


            CTabella1.VistaGriglia.Columns("xdatax").Visible = False
            CTabella1.VistaGriglia.Columns("xuserx").Visible = False
            CTabella1.VistaGriglia.Columns("xipx").Visible = False
            CTabella1.VistaGriglia.Columns("xdosx").Visible = False
            CTabella1.VistaGriglia.Columns("xmodelx").Visible = False

            Me.Cursor = Cursors.Default

        Catch ex As Exception
            Me.Cursor = Cursors.Default
            FM.VisualizzaErrore(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Applies the options shared by the log view columns (free width, editor allowed, value
    ''' read-only) and returns the same column so the call can wrap AggiungiColonnaGriglia. A
    ''' Nothing column throws NullReferenceException, which the caller's Catch reports.
    ''' </summary>
    Private Function SettaColonnaSync(ByVal colonna As GridColumn) As GridColumn
        colonna.OptionsColumn.FixedWidth = False
        colonna.OptionsColumn.AllowEdit = True
        colonna.OptionsColumn.ReadOnly = True
        Return colonna
    End Function

    ''' <summary>
    ''' Loads the history of every record in one table, with no GGUID filter, for general mode. It
    ''' doesn't compare entries with current data: every key of every entry's cvalues becomes a
    ''' column with the raw key as caption, and each row shows all the values its entry carried. The
    ''' rows keep xvalorix, which the Tag 2 restore reads.
    ''' </summary>
    Public Sub cercatutto(ByVal nometabella As String)

        Try

            Me.Cursor = Cursors.WaitCursor

            ' Same query as cerca's, without the gguid parameter, so the reply covers the whole
            ' table.
            Dim strurl As String = "https://app.synccloud.example/_sync/?action=sync_box_history" + _
                                                           "&token=" + NT.AccountMCP(NT.AccountAttuale).TokenAccount + _
                                                           "&db=" + NT.Sistema.NomeSistema + _
                                                           "&tablename=" + nometabella + _
                                                           "&system=" + LCase(SiglaProgramma) + _
                                                           "&struct=1"

            Dim wrGETURL As WebRequest = NT.CreaConnessioneHTTP(strurl)
            Dim resp As HttpWebResponse = wrGETURL.GetResponse()

            Dim stream = New StreamReader(resp.GetResponseStream)

            Dim risp As Dictionary(Of String, Object) = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(stream.ReadToEnd)
            stream.Close()
            resp.Close()
            stream.Dispose()
            resp.Dispose()
            resp = Nothing

            If risp("error") Then
                FM.VisualizzaErrore(risp("message"))
                Me.Cursor = Cursors.Default
                Exit Sub
            End If


            ' Besides the five base fields, the table has xnuovax, xvalorix, xdifferenzax, xrigax
            ' (typed Object), xtotalex with the whole entry as JSON text, and CC.
            Dim TabellaHistory As New DataTable
            Dim colonnaTabella As DataColumn

            colonnaTabella = New DataColumn()
            colonnaTabella.ColumnName = "xdatax"
            colonnaTabella.DataType = Type.GetType("System.DateTime")
            TabellaHistory.Columns.Add(colonnaTabella)

            colonnaTabella = New DataColumn()
            colonnaTabella.ColumnName = "xuserx"
            colonnaTabella.DataType = Type.GetType("System.String")
            TabellaHistory.Columns.Add(colonnaTabella)

            colonnaTabella = New DataColumn()
            colonnaTabella.ColumnName = "xipx"
            colonnaTabella.DataType = Type.GetType("System.String")
            TabellaHistory.Columns.Add(colonnaTabella)

            colonnaTabella = New DataColumn()
            colonnaTabella.ColumnName = "xdosx"
            colonnaTabella.DataType = Type.GetType("System.String")
            TabellaHistory.Columns.Add(colonnaTabella)

            colonnaTabella = New DataColumn()
            colonnaTabella.ColumnName = "xmodelx"
            colonnaTabella.DataType = Type.GetType("System.String")
            TabellaHistory.Columns.Add(colonnaTabella)

            colonnaTabella = New DataColumn()
            colonnaTabella.ColumnName = "xnuovax"
            colonnaTabella.DataType = Type.GetType("System.Int32")
            TabellaHistory.Columns.Add(colonnaTabella)

            colonnaTabella = New DataColumn()
            colonnaTabella.ColumnName = "xvalorix"
            colonnaTabella.DataType = Type.GetType("System.String")
            TabellaHistory.Columns.Add(colonnaTabella)

            colonnaTabella = New DataColumn()
            colonnaTabella.ColumnName = "xdifferenzax"
            colonnaTabella.DataType = Type.GetType("System.String")
            TabellaHistory.Columns.Add(colonnaTabella)

            colonnaTabella = New DataColumn()
            colonnaTabella.ColumnName = "xrigax"
            colonnaTabella.DataType = Type.GetType("System.Object")
            TabellaHistory.Columns.Add(colonnaTabella)

            colonnaTabella = New DataColumn()
            colonnaTabella.ColumnName = "xtotalex"
            colonnaTabella.DataType = Type.GetType("System.String")
            TabellaHistory.Columns.Add(colonnaTabella)

            colonnaTabella = New DataColumn()
            colonnaTabella.ColumnName = "CC"
            colonnaTabella.DataType = Type.GetType("System.Int32")
            TabellaHistory.Columns.Add(colonnaTabella)


            ' Removes the previous search's dynamic columns and clears both lists, so column
            ' creation starts with no known keys.
            For Each c In Colonne
                CTabella1.VistaGriglia.Columns.Remove(c)
            Next
            Colonne.Clear()
            listacolonne.Clear()

            For Each History As JObject In risp("history")
                ' Each entry has its own Try with an empty Catch. An entry whose cvalues doesn't
                ' parse as an object, or that lacks a field read below, is skipped silently and
                ' the remaining entries still load.
                Try
                    ' An entry without cvalues, or whose cvalues parses to null, adds no row.
                    If Not IsNothing(History("cvalues")) Then

                        Dim rv As Dictionary(Of String, Object) = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(History("cvalues").ToString)

                        If Not IsNothing(rv) Then
                            Dim rigaTabella As DataRow
                            rigaTabella = TabellaHistory.NewRow
                            If History("command") = "insert" Then
                                rigaTabella("CC") = 0
                            Else
                                rigaTabella("CC") = 1
                            End If
                            rigaTabella("xdatax") = NT.NumToTid(History("tid_server"), False).ToLocalTime
                            rigaTabella("xuserx") = History("user_email").ToString
                            rigaTabella("xipx") = History("ip").ToString
                            rigaTabella("xdosx") = History("dos").ToString
                            rigaTabella("xmodelx") = History("dmodel").ToString
                            rigaTabella("xvalorix") = History("cvalues").ToString
                            ' xtotalex keeps the full history entry, not just its values, as JSON
                            ' text.
                            rigaTabella("xtotalex") = History.ToString


                            ' Keys become columns in first-seen order across entries, and a key
                            ' seen again reuses its column.
                            Dim k As New List(Of String)(rv.Keys)

                            For Each c In k
                                If Not listacolonne.Contains(c) Then
                                    listacolonne.Add(c)
                                    Dim colonna As GridColumn = DB.AggiungiColonnaGriglia(NT.Sistema, CTabella1.VistaGriglia, CTabella1, New CDati.CCampo(CDati.TipoCampo.Testo, c, c, 150, NT.ColoreTestoColonna, NT.ColoreSfondoColonna), False, Errore, True)

                                    ' AggiungiColonnaGriglia can return Nothing. In that case the
                                    ' key stays in listacolonne but gets no DataTable column, and
                                    ' the fill pass skips it through Columns.Contains.
                                    If Not IsNothing(colonna) Then
                                        colonna.OptionsColumn.FixedWidth = False
                                        colonna.OptionsColumn.AllowEdit = True
                                        colonna.OptionsColumn.ReadOnly = True
                                        Colonne.Add(colonna)

                                        colonnaTabella = New DataColumn()
                                        colonnaTabella.ColumnName = c
                                        colonnaTabella.DataType = Type.GetType("System.String")
                                        TabellaHistory.Columns.Add(colonnaTabella)
                                    End If

                                End If
                            Next

                            ' The row is added once its keys have columns, but its field cells
                            ' stay empty until the pass below, which runs after every column
                            ' exists.
                            TabellaHistory.Rows.Add(rigaTabella)
                        End If

                    End If
                Catch ex As Exception

                End Try

            Next

            ' Fill pass. Every key that has a column gets the entry's value as text, and a JSON
            ' null becomes an empty string. Keys that other entries have and this entry lacks stay
            ' DBNull.
            For Each rigaTabella As DataRow In TabellaHistory.Rows
                Dim rv As Dictionary(Of String, Object) = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(rigaTabella("xvalorix"))
                Dim k As New List(Of String)(rv.Keys)

                For Each c In k
                    If TabellaHistory.Columns.Contains(c) Then
                        If Not IsNothing(rv(c)) Then
                            rigaTabella(c) = rv(c).ToString
                        Else
                            rigaTabella(c) = ""
                        End If

                    End If
                Next


            Next
            ' After binding, the base history columns are shown again in case a log view hid them.
            CTabella1.TabellaDati = TabellaHistory


            CTabella1.VistaGriglia.Columns("xdatax").Visible = True
            CTabella1.VistaGriglia.Columns("xuserx").Visible = True
            CTabella1.VistaGriglia.Columns("xipx").Visible = True
            CTabella1.VistaGriglia.Columns("xdosx").Visible = True
            CTabella1.VistaGriglia.Columns("xmodelx").Visible = True

            ' Only the empty case is reported. A load that finds rows shows no message.
            If TabellaHistory.Rows.Count = 0 Then
                FM.VisualizzaWarning(NT.TR("NOFINDCARD"))
            End If


            Me.Cursor = Cursors.Default

        Catch ex As Exception
            Me.Cursor = Cursors.Default
            FM.VisualizzaErrore(ex.Message)
        End Try

    End Sub


    ''' <summary>
    ''' Loads the history of the current record's child records in one additional table (gguidp
    ''' equal to Dettaglio.GGUID) and compares each entry with the child row currently held in the
    ''' detail's data for that table. xnuovax marks whether that child row was found (0) or not (1).
    ''' Rows with a match show only the fields that differ from it.
    ''' </summary>
    Private Sub cercatabella(ByVal nometabella As String)

        Try

            Me.Cursor = Cursors.WaitCursor

            ' TAB is the additional table's current data. If it is Nothing, no request is sent and
            ' only the not-found warning appears. A name that isn't a key of TabelleAggiuntive
            ' throws here, inside the Try.
            Dim TAB As DataTable = _Dettaglio.TabelleAggiuntive(nometabella).TabellaDati
            If Not IsNothing(TAB) Then

                ' The query filters on gguidp, the parent's GGUID, instead of gguid, and sends no
                ' struct parameter.
                Dim strurl As String = "https://app.synccloud.example/_sync/?action=sync_box_history" + _
                                                           "&token=" + NT.AccountMCP(NT.AccountAttuale).TokenAccount + _
                                                           "&db=" + NT.Sistema.NomeSistema + _
                                                           "&tablename=" + nometabella + _
                                                           "&gguidp=" + Dettaglio.GGUID + _
                                                           "&system=" + LCase(SiglaProgramma)

                Dim wrGETURL As WebRequest = NT.CreaConnessioneHTTP(strurl)
                Dim resp As HttpWebResponse = wrGETURL.GetResponse()
                Dim stream = New StreamReader(resp.GetResponseStream)

                Dim risp As Dictionary(Of String, Object) = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(stream.ReadToEnd)
                stream.Close()
                resp.Close()
                stream.Dispose()
                resp.Dispose()
                resp = Nothing

                If risp("error") Then
                    Dettaglio.VisualizzaErrore(risp("message"))
                    Me.Cursor = Cursors.Default
                    Exit Sub
                End If

                Dim TabellaHistory As New DataTable
                Dim colonnaTabella As DataColumn

                colonnaTabella = New DataColumn()
                colonnaTabella.ColumnName = "xdatax"
                colonnaTabella.DataType = Type.GetType("System.DateTime")
                TabellaHistory.Columns.Add(colonnaTabella)

                colonnaTabella = New DataColumn()
                colonnaTabella.ColumnName = "xuserx"
                colonnaTabella.DataType = Type.GetType("System.String")
                TabellaHistory.Columns.Add(colonnaTabella)

                colonnaTabella = New DataColumn()
                colonnaTabella.ColumnName = "xipx"
                colonnaTabella.DataType = Type.GetType("System.String")
                TabellaHistory.Columns.Add(colonnaTabella)

                colonnaTabella = New DataColumn()
                colonnaTabella.ColumnName = "xdosx"
                colonnaTabella.DataType = Type.GetType("System.String")
                TabellaHistory.Columns.Add(colonnaTabella)

                colonnaTabella = New DataColumn()
                colonnaTabella.ColumnName = "xmodelx"
                colonnaTabella.DataType = Type.GetType("System.String")
                TabellaHistory.Columns.Add(colonnaTabella)

                colonnaTabella = New DataColumn()
                colonnaTabella.ColumnName = "xnuovax"
                colonnaTabella.DataType = Type.GetType("System.Int32")
                TabellaHistory.Columns.Add(colonnaTabella)

                colonnaTabella = New DataColumn()
                colonnaTabella.ColumnName = "xvalorix"
                colonnaTabella.DataType = Type.GetType("System.String")
                TabellaHistory.Columns.Add(colonnaTabella)

                colonnaTabella = New DataColumn()
                colonnaTabella.ColumnName = "xdifferenzax"
                colonnaTabella.DataType = Type.GetType("System.String")
                TabellaHistory.Columns.Add(colonnaTabella)

                colonnaTabella = New DataColumn()
                colonnaTabella.ColumnName = "xrigax"
                colonnaTabella.DataType = Type.GetType("System.Object")
                TabellaHistory.Columns.Add(colonnaTabella)

                colonnaTabella = New DataColumn()
                colonnaTabella.ColumnName = "CC"
                colonnaTabella.DataType = Type.GetType("System.Int32")
                TabellaHistory.Columns.Add(colonnaTabella)

                For Each c In Colonne
                    CTabella1.VistaGriglia.Columns.Remove(c)
                Next

                Colonne.Clear()
                listacolonne.Clear()

                ' Each history entry becomes one row, whether or not a current child row matches
                ' it.
                For Each History As JObject In risp("history")

                    Dim rigaTabella As DataRow
                    rigaTabella = TabellaHistory.NewRow

                    If History("command") = "insert" Then
                        rigaTabella("CC") = 0
                    Else
                        rigaTabella("CC") = 1
                    End If

                    rigaTabella("xdatax") = NT.NumToTid(History("tid_server"), False).ToLocalTime
                    rigaTabella("xuserx") = History("user_email").ToString
                    rigaTabella("xipx") = History("ip").ToString
                    rigaTabella("xdosx") = History("dos").ToString
                    rigaTabella("xmodelx") = History("dmodel").ToString
                    rigaTabella("xvalorix") = History("cvalues").ToString

                    Dim dif As String = ""
                    Dim rowv As Dictionary(Of String, Object) = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(History("cvalues").ToString)
                    Dim chiavi As New List(Of String)(rowv.Keys)

                    ' Looks up the current child row by gguid in TAB. Single quotes are doubled
                    ' because a DataTable.Select filter quotes string literals with ', so O'Brien
                    ' becomes 'O''Brien'. Only the first match is used.
                    Dim rowsel() As DataRow = TAB.Select("gguid='" & rowv("gguid").ToString.Replace("'", "''") & "'")
                    Dim rowa As DataRow = Nothing
                    If rowsel.Count > 0 Then
                        rowa = rowsel(0)
                    End If
                    ' The matched row itself goes into the Object column xrigax, so the fill pass
                    ' can compare against it without searching TAB again.
                    rigaTabella("xrigax") = rowa
                    If Not IsNothing(rowa) Then
                        rigaTabella("xnuovax") = 0

                        For Each chiave In chiavi

                            Dim inserisci = True
                            Dim nuovo As Boolean = False
                            Dim c As String = ""
                            If chiave = "tid" Then
                                inserisci = False
                            End If
                            If inserisci Then

                                ' Known fields count as changed when the trimmed current value
                                ' differs from the trimmed history value, with both sides trimmed.
                                ' Keys the sub-table has no field for are always listed.
                                If _Dettaglio.TabelleAggiuntive(nometabella).ElencoCampi.ContainsKey(chiave) Then
                                    If Trim(rowa(chiave)) <> Trim(Convert.ToString(rowv(chiave))) Then
                                        c = NT.TRD(_Dettaglio.TabelleAggiuntive(nometabella).ElencoCampi(chiave).EtichettaCampo)
                                        dif &= "," & chiave
                                        nuovo = True
                                    End If
                                Else
                                    c = chiave
                                    dif &= "," & chiave
                                    nuovo = True
                                End If

                                If nuovo And Not listacolonne.Contains(chiave) Then
                                    listacolonne.Add(chiave)
                                    Dim colonna As GridColumn = DB.AggiungiColonnaGriglia(NT.Sistema, CTabella1.VistaGriglia, CTabella1, New CDati.CCampo(CDati.TipoCampo.Testo, chiave, c, 150, NT.ColoreTestoColonna, NT.ColoreSfondoColonna), False, Errore, True)

                                    ' These columns have editing switched off, not the editable
                                    ' read-only setup used by cerca and cercatutto.
                                    colonna.OptionsColumn.FixedWidth = False
                                    colonna.OptionsColumn.AllowEdit = False
                                    Colonne.Add(colonna)

                                    colonnaTabella = New DataColumn()
                                    colonnaTabella.ColumnName = chiave
                                    colonnaTabella.DataType = Type.GetType("System.String")
                                    TabellaHistory.Columns.Add(colonnaTabella)

                                    ' Grey italics mark cells equal to Value1, which is the
                                    ' trimmed value of the current row matched by the entry that
                                    ' first created the column.
                                    If _Dettaglio.TabelleAggiuntive(nometabella).ElencoCampi.ContainsKey(chiave) And Not IsNothing(rowa) Then
                                        Dim FormatRule As New GridFormatRule()
                                        Dim Condition As New FormatConditionRuleValue()

                                        FormatRule.Column = colonna
                                        FormatRule.ColumnApplyTo = colonna
                                        Condition.Appearance.Options.UseBackColor = True
                                        Condition.Appearance.Options.UseForeColor = True
                                        Condition.Appearance.Options.UseFont = True

                                        Condition.Appearance.ForeColor = Color.Gray
                                        Condition.Appearance.Font = New Font(Condition.Appearance.Font.Name, Condition.Appearance.Font.Size, FontStyle.Italic)

                                        Condition.Condition = FormatCondition.Equal
                                        Condition.Value1 = Trim(rowa(chiave))
                                        FormatRule.Rule = Condition
                                        CTabella1.VistaGriglia.FormatRules.Add(FormatRule)

                                    End If
                                End If

                            End If
                        Next

                        rigaTabella("xdifferenzax") = dif

                    Else
                        ' With no current child row, the entry is marked new, lists no differences
                        ' and creates no columns. Its values are filled into the existing columns
                        ' by the next pass.
                        rigaTabella("xnuovax") = 1
                        dif = ""

                        rigaTabella("xdifferenzax") = dif
                    End If

                    TabellaHistory.Rows.Add(rigaTabella)
                Next

                ' Fill pass. System fields such as gguid, eli, ut and arc are copied whenever a
                ' column with that name exists. Such a column exists only if some entry created
                ' it, and from then on every entry must carry that key, or rowv throws and the
                ' outer Catch ends the load.
                For Each rigaTabella As DataRow In TabellaHistory.Rows
                    If rigaTabella.RowState <> DataRowState.Deleted Then
                        Dim rowv As Dictionary(Of String, Object) = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(rigaTabella("xvalorix"))
                        Dim chiavi As New List(Of String)(rowv.Keys)
                        If TabellaHistory.Columns.Contains("gguid") Then rigaTabella("gguid") = rowv("gguid").ToString
                        If TabellaHistory.Columns.Contains("eli") Then rigaTabella("eli") = rowv("eli").ToString
                        If TabellaHistory.Columns.Contains("ut") Then rigaTabella("ut") = rowv("ut").ToString
                        If TabellaHistory.Columns.Contains("arc") Then rigaTabella("arc") = rowv("arc").ToString
                        If TabellaHistory.Columns.Contains("uta") Then rigaTabella("uta") = rowv("uta").ToString
                        If TabellaHistory.Columns.Contains("exp") Then rigaTabella("exp") = rowv("exp").ToString
                        If TabellaHistory.Columns.Contains("gguidp") Then rigaTabella("gguidp") = rowv("gguidp").ToString
                        If TabellaHistory.Columns.Contains("ind") Then rigaTabella("ind") = rowv("ind").ToString
                        If TabellaHistory.Columns.Contains("tap") Then rigaTabella("tap") = rowv("tap").ToString
                        If TabellaHistory.Columns.Contains("dsc") Then rigaTabella("dsc") = rowv("dsc").ToString
                        If TabellaHistory.Columns.Contains("dsq1") Then rigaTabella("dsq1") = rowv("dsq1").ToString
                        If TabellaHistory.Columns.Contains("dsq2") Then rigaTabella("dsq2") = rowv("dsq2").ToString
                        If TabellaHistory.Columns.Contains("utc") Then rigaTabella("utc") = rowv("utc").ToString
                        If TabellaHistory.Columns.Contains("tidc") Then rigaTabella("tidc") = rowv("tidc").ToString
                        ' New entries (xnuovax 1) show every value they carry in the existing
                        ' columns. Entries with a matched row show only the values whose text
                        ' differs from the trimmed current value, so unchanged cells stay empty.
                        If rigaTabella("xnuovax") = 1 Then
                            For Each c In chiavi
                                If TabellaHistory.Columns.Contains(c) Then
                                    rigaTabella(c) = Convert.ToString(rowv(c))
                                End If
                            Next
                        Else
                            If Not IsNothing(rigaTabella("xrigax")) Then
                                Dim rowa As DataRow = rigaTabella("xrigax")
                                For Each c In chiavi
                                    If TabellaHistory.Columns.Contains(c) Then
                                        If Trim(rowa(c)) <> Convert.ToString(rowv(c)) Then
                                            rigaTabella(c) = Convert.ToString(rowv(c))
                                        End If
                                    End If
                                Next
                            Else
                                For Each c In chiavi
                                    If TabellaHistory.Columns.Contains(c) Then
                                        rigaTabella(c) = Convert.ToString(rowv(c))
                                    End If
                                Next
                            End If
                        End If

                    End If
                Next

                ' After binding, the base history columns are shown again in case a log view hid
                ' them.
                CTabella1.TabellaDati = TabellaHistory

                CTabella1.VistaGriglia.Columns("xdatax").Visible = True
                CTabella1.VistaGriglia.Columns("xuserx").Visible = True
                CTabella1.VistaGriglia.Columns("xipx").Visible = True
                CTabella1.VistaGriglia.Columns("xdosx").Visible = True
                CTabella1.VistaGriglia.Columns("xmodelx").Visible = True
            Else
                ' Without data, the warning goes to FM for a CDettaglio and to the detail itself
                ' for a CDettaglioMobile. Any other detail type fails the CType and ends in the
                ' Catch.
                If TypeOf (Dettaglio) Is CDettaglio Then
                    FM.VisualizzaWarning(NT.TR("NOFINDCARD"))
                Else
                    CType(Dettaglio, CDettaglioMobile).VisualizzaWarning(NT.TR("NOFINDCARD"))
                End If
            End If

            Me.Cursor = Cursors.Default
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            ' Errors are reported through Dettaglio, matching the other record-mode search.
            Dettaglio.VisualizzaErrore(ex.Message)
        End Try


    End Sub


End Class
