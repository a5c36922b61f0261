' Lets the user maintain the list of Lua scripts stored in the so_scriptslua table, shown in a
' DevExpress grid hosted by CTabella1, and keeps the program's compiled script lists in step with
' it. CaricaScript loads the rows once and adds display-only text columns derived from the numeric
' fields; the grid buttons add, duplicate, search, export and delete rows; and Salva writes every
' row flagged NN through SalvaRiga before purging the gguids collected in RigheEliminate. Every
' save of a row also drops that script from mmain.nt.sistema.ElencoScriptLUA and IndiceScriptLUA
' and, when the current user and client may run it, recompiles it and adds it back. The text
' columns (tabilitato, tscripttype, ttipo_client) are what the user edits, and SalvaRiga converts
' them back into the numeric columns before writing, so those conversions must stay in both
' directions.
Imports Newtonsoft.Json
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraGrid.Views.Base

Partial Friend Class CEditorScriptLUA
    Implements IOpzioni

    ''' <summary>
    ''' Gguids of rows removed with the ELIMINA button. They are deleted from the database and from
    ''' memory only when Salva succeeds, and the list is cleared after that.
    ''' </summary>
    Private RigheEliminate As New List(Of String)
    ''' <summary>
    ''' Guards CaricaScript so the grid is built and filled only once. After the first successful
    ''' load, later calls return True without reloading.
    ''' </summary>
    Public PrimoCaricamento As Boolean = True

    ''' <summary>
    ''' Rebuilds the user-category text of every row and the items of the category checked-combo
    ''' editor, so the grid shows the current CategorieUtenti. Any row whose regenerated text
    ''' differs from what it showed is flagged NN, so MODATT reports a change and Salva writes it.
    ''' On an exception it fills errore with E204 and returns False.
    ''' </summary>
    Public Function AggiornaCategorieUtenti(ByRef errore As CPocketSell.CErrore) As Boolean
        errore.Reset()
        ' Closing and posting the active editor pushes a value still being typed into its DataRow
        ' before the rows are read.
        Me.CTabella1.vistagriglia.CloseEditor()
        Me.CTabella1.vistagriglia.PostEditor()
        Try
            ' Suspends grid repaint while every row is rewritten. The Catch branch ends the update
            ' too, so the grid is not left frozen after an error.
            Me.CTabella1.vistagriglia.BeginDataUpdate()
            For Each R As DataRow In Me.CTabella1.tabelladati.Rows
                ' First pass: turns each row's category text into the scriptenable bitmask, so the
                ' mask holds the selection before the combo items and texts are regenerated.
                R.Item("scriptenable") = mmain.db.GeneraBitWiseCategorieUtenti(mmain.nt.sistema, R.Item("tabilitato"))
            Next
            ' Only the checked-combo repository item whose Tag is "##categorieutenti##" gets its
            ' items replaced with the category names, in the order of CategorieUtenti.
            For Each C As DevExpress.XtraEditors.Repository.RepositoryItem In Me.CTabella1.vistagriglia.GridControl.RepositoryItems
                If TypeOf (C) Is DevExpress.XtraEditors.Repository.RepositoryItemCheckedComboBoxEdit Then
                    Dim CI As DevExpress.XtraEditors.Repository.RepositoryItemCheckedComboBoxEdit = C
                    If CI.Tag = "##categorieutenti##" Then
                        CI.Items.Clear()
                        For Each R As CDati.DatCategoriaBitWise In mmain.nt.sistema.CategorieUtenti
                            CI.Items.Add(R.NomeCategoria)
                        Next
                    End If
                End If
            Next
            ' Second pass: turns each mask back into text. A row changes only when the categories
            ' behind its mask now produce a different string.
            For Each R As DataRow In Me.CTabella1.tabelladati.Rows
                Dim TAB As String = mmain.db.GeneraStringaCategorieUtenti(mmain.nt.sistema, R.Item("scriptenable"))
                If TAB <> R.Item("tabilitato") Then
                    R.Item("tabilitato") = TAB
                    R.Item("NN") = True
                End If
            Next
            Me.CTabella1.vistagriglia.EndDataUpdate()
        Catch ex As Exception
            ' EndDataUpdate must balance the BeginDataUpdate above even when the loop throws.
            Me.CTabella1.vistagriglia.EndDataUpdate()
            errore.CodiceErrore = "E204"
            errore.MessaggioErrore = ex.Message
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Column moving, resizing, filtering and sorting are turned off, so the grid keeps the order
    ''' given by ind, which the Su/Giu buttons and AggiungiNuovaRigaTabella rely on.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        Me.CTabella1.VisualizzaBottoniSettaggi = False
        Me.CTabella1.VistaGriglia.OptionsCustomization.AllowColumnMoving = False
        Me.CTabella1.VistaGriglia.OptionsCustomization.AllowColumnResizing = False
        Me.CTabella1.VistaGriglia.OptionsCustomization.AllowFilter = False
        Me.CTabella1.VistaGriglia.OptionsCustomization.AllowSort = False
        Me.BackColor = mmain.nt.ColoreSfondo
        Me.CTabella1.Sfondo = mmain.nt.ColoreSfondo
    End Sub

    ''' <summary>
    ''' Reports unsaved changes: True if any row still carries the NN dirty flag, or if CTabella1
    ''' itself reports a modification. Otherwise False.
    ''' </summary>
    Public ReadOnly Property MODATT As Boolean Implements IOpzioni.MODATT
        Get
            ' Each SalvaRiga sets NN back to False after a successful write, so after a full Salva
            ' this loop finds nothing.
            For Each R As DataRow In Me.CTabella1.tabelladati.Rows
                If R.Item("NN") = True Then Return True
            Next
            ' CTabella1.MODATT covers changes the NN flags do not show, such as rows removed with
            ' ELIMINA. Salva resets it at the end.
            If Me.CTabella1.MODATT = True Then Return True
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Saves the whole editor in two phases. Each row goes through SalvaRiga, which only writes
    ''' rows flagged NN or not yet stored. Then each gguid in RigheEliminate is deleted from
    ''' so_scriptslua and from the in-memory lists. The first failing row returns False at once,
    ''' leaving later rows, the delete list and MODATT untouched. Exceptions map to E401.
    ''' </summary>
    Public Function Salva(ByRef errore As CPocketSell.CErrore) As Boolean Implements IOpzioni.Salva
        errore.Reset()
        Try
            ' Commits any open cell edit so SalvaRiga sees the final value.
            Me.CTabella1.vistagriglia.CloseEditor()
            Me.CTabella1.vistagriglia.PostEditor()
            Dim Dati As DataTable = Me.CTabella1.tabelladati
            ' Rows are saved in table order, which is the ind order they were loaded in.
            For Each R As DataRow In Dati.Rows
                If SalvaRiga(R, errore) = False Then Return False
            Next
            ' Rows removed from the grid are no longer in Dati, so their deletion is driven only
            ' by this list.
            For Each Gguid As String In Me.RigheEliminate
                ' An empty or six-character gguid marks a row that SalvaRiga never inserted, so
                ' there is nothing to delete in the database. Such a gguid still goes through the
                ' in-memory removal below.
                If Gguid <> "" And Len(Gguid) <> 6 Then
                    If mmain.db.EliminaDefinitivamenteLight(mmain.nt.sistema, "so_scriptslua", Gguid, errore) = False Then Return False
                End If
                ' Exit For right after Remove keeps the For Each from advancing over a collection
                ' it has just changed. Only the first script with this gguid is removed.
                For Each Script As CLUA.CScriptLUA In mmain.nt.sistema.ElencoScriptLUA
                    If Script.GGUID = Gguid Then
                        mmain.nt.sistema.ElencoScriptLUA.Remove(Script)
                        Exit For
                    End If
                Next
                ' The keys are copied first and each per-key list is searched in turn. At most one
                ' matching script is removed from each list, again leaving its loop right after
                ' the removal.
                Dim ks As List(Of String) = New List(Of String)(mmain.nt.sistema.IndiceScriptLUA.Keys)
                For Each k As String In ks
                    For Each Script As CLUA.CScriptLUA In mmain.nt.sistema.IndiceScriptLUA.Item(k)
                        If Script.GGUID = Gguid Then
                            mmain.nt.sistema.IndiceScriptLUA.Item(k).Remove(Script)
                            Exit For
                        End If
                    Next
                Next
            Next
            ' Cleared only after every deletion succeeded. A failure above keeps the remaining
            ' gguids for the next Salva.
            Me.RigheEliminate.Clear()
            Me.CTabella1.MODATT = False
        Catch ex As Exception
            errore.CodiceErrore = "E401"
            errore.MessaggioErrore = ex.Message
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Writes one grid row to so_scriptslua and refreshes its compiled copy in memory. A row with
    ''' no stored gguid is inserted first with a fresh GUID and then fully updated, and a clean
    ''' stored row is left alone. It returns False when EseguiSQL fails (codes 307/308, errore
    ''' filled by that call) or, via the Catch, with code E404. Salva and the DUPLICA button both
    ''' depend on it.
    ''' </summary>
    Public Function SalvaRiga(ByVal Riga As DataRow, errore As CPocketSell.CErrore) As Boolean
        errore.Reset()
        Try
            ' Empty or six-character gguids identify rows created in the grid but not yet in the
            ' database, such as rows made by DUPLICA. Setting NN forces the full UPDATE below to
            ' fill in every field after the skeleton INSERT.
            If Riga.Item("gguid") = "" Or Len(Riga.Item("gguid")) = 6 Then
                Riga.Item("NN") = True
                ' The new full GUID replaces the row's gguid only after the INSERT succeeds, so a
                ' failed insert leaves the row still recognised as unsaved.
                Dim GGUID As String = Guid.NewGuid.ToString
                ' The INSERT stores only gguid, ind, creating user and creation tid. Every other
                ' column comes from the UPDATE that follows, keyed on the same gguid.
                If mmain.nt.sistema.EseguiSQL("INSERT INTO so_scriptslua(gguid,ind,utc,tidc) VALUES ('" & GGUID & "'," & Riga.Item("ind") & ",'" & mmain.nt.CONVAP(mmain.nt.sistema.NomeUtente) & "'," & mmain.nt.ntid & ")", errore, "307", False) = False Then Return False
                Riga.Item("gguid") = GGUID
            End If
            ' Only dirty rows are rewritten and recompiled. A clean stored row returns True
            ' without touching the database or memory.
            If Riga.Item("NN") = True Then
                ' The numeric columns are rebuilt from the text the user edited. Categories become
                ' a bitmask, the type caption becomes its number through ListaTipiScriptTONumero,
                ' and the client text becomes the client bitmask.
                Riga.Item("scriptenable") = mmain.db.GeneraBitWiseCategorieUtenti(mmain.nt.sistema, Riga.Item("tabilitato"))
                Riga.Item("scripttype") = ListaTipiScriptTONumero(Riga.Item("tscripttype"))
                Riga.Item("scriptclient") = mmain.db.GeneraBitWiseCategorieClientSO(Riga.Item("ttipo_client"))
                ' Text values go through CONVAP before being placed between quotes. Numeric fields
                ' such as eli, arc, ind, dsq1 and dsq2 are written unquoted with their ToString
                ' form, so they must hold numbers.
                Dim SQL As String = "UPDATE so_scriptslua SET tid=" & mmain.nt.Ntid & ","
                SQL &= "eli=" & Riga.Item("eli").ToString & ","
                SQL &= "arc=" & Riga.Item("arc").ToString & ","
                SQL &= "ind=" & Riga.Item("ind").ToString & ","
                SQL &= "ut='" & mmain.nt.CONVAP(mmain.nt.sistema.NomeUtente) & "',"
                SQL &= "uta='" & mmain.nt.CONVAP(Riga.Item("uta").ToString) & "',"
                SQL &= "gguidp='" & mmain.nt.CONVAP(Riga.Item("gguidp").ToString) & "',"
                SQL &= "tap='" & mmain.nt.convap(Riga.Item("tap").ToString) & "',"
                SQL &= "dsp='" & mmain.nt.convap(Riga.Item("dsp").ToString) & "',"
                SQL &= "dsc='" & mmain.nt.convap(Riga.Item("dsc").ToString) & "',"
                SQL &= "dsq1=" & Riga.Item("dsq1").ToString & ","
                SQL &= "dsq2=" & Riga.Item("dsq2").ToString & ","
                SQL &= "exp='" & mmain.nt.convap(Riga.Item("exp").ToString) & "',"
                SQL &= "tablename='" & mmain.nt.convap(Riga.Item("tablename")) & "',"
                SQL &= "scriptname='" & mmain.nt.convap(Riga.Item("scriptname")) & "',"
                SQL &= "scripttype=" & Riga.Item("scripttype") & ","
                SQL &= "scriptclient=" & Riga.Item("scriptclient") & ","
                SQL &= "scriptenable=" & Riga.Item("scriptenable") & ","
                SQL &= "scriptbody='" & mmain.nt.CONVAP(Riga.Item("scriptbody")) & "'"
                ' The WHERE clause uses the row's gguid, which after an insert is the GUID
                ' assigned above.
                SQL &= " WHERE gguid='" & mmain.nt.CONVAP(Riga.Item("gguid").ToString) & "'"
                If mmain.nt.sistema.EseguiSQL(SQL, errore, "308", False) = False Then Return False
                ' Cleared as soon as the database holds the row, before recompiling, so a compile
                ' problem does not leave the row dirty.
                Riga.Item("NN") = False

                ' Any stale compiled copy of this script is removed from both the flat list and
                ' the table index before it is possibly re-added. This keeps one copy per gguid
                ' even when type or table changed.
                For Each Script As CLUA.CScriptLUA In mmain.nt.sistema.ElencoScriptLUA
                    If Script.GGUID = Riga.Item("gguid") Then
                        mmain.nt.sistema.ElencoScriptLUA.Remove(Script)
                        Exit For
                    End If
                Next
                ' Same gguid purge as in Salva, across every index key, because the script's
                ' previous table-type key is not known here.
                Dim ks As List(Of String) = New List(Of String)(mmain.nt.sistema.IndiceScriptLUA.Keys)
                For Each k As String In ks
                    For Each Script As CLUA.CScriptLUA In mmain.nt.sistema.IndiceScriptLUA.Item(k)
                        If Script.GGUID = Riga.Item("gguid") Then
                            mmain.nt.sistema.IndiceScriptLUA.Item(k).Remove(Script)
                            Exit For
                        End If
                    Next
                Next

                ' The script is loaded only if its scriptenable mask shares a bit with the current
                ' user's category and bit 1 of scriptclient is set. For example, mask 5 (bits 1
                ' and 4) and CategoriaUtente 4 gives 4, which is nonzero, so it passes. New rows
                ' get scriptclient 15, which has bit 1 set.
                If (Riga.Item("scriptenable") And mmain.nt.Sistema.CategoriaUtente) AndAlso (Riga.Item("scriptclient") And 1) Then
                    ' When GeneraScript returns Nothing the row stays saved and NN cleared, but no
                    ' in-memory script is added for it.
                    Dim SCRIPTLUA As CLUA.CScriptLUA = mmain.LUA.GeneraScript(Riga.Item("gguid"), Riga.Item("scriptbody"), Riga.Item("scripttype"), errore)
                    If IsNothing(SCRIPTLUA) = False Then
                        SCRIPTLUA.GGUID = Riga.Item("gguid")
                        SCRIPTLUA.Abilitati = Riga.Item("scriptenable")
                        SCRIPTLUA.NomeTabella = Riga.Item("tablename")
                        SCRIPTLUA.NomeScript = Riga.Item("scriptname")
                        SCRIPTLUA.TipoScript = CType(Riga.Item("scripttype"), CPocketSell.TipoScript)
                        mmain.nt.sistema.ElencoScriptLUA.Add(SCRIPTLUA)

                        ' Action, row action, program action, function, card print action, program
                        ' button and card button scripts go into ElencoScriptLUA only. Every other
                        ' type is also filed in IndiceScriptLUA.
                        Dim Tabella As Boolean = True
                        If Riga.Item("scripttype") = CPocketSell.TipoScript.AzioneScheda Then Tabella = False
                        If Riga.Item("scripttype") = CPocketSell.TipoScript.AzioneRigaTabella Then Tabella = False
                        If Riga.Item("scripttype") = CPocketSell.TipoScript.AzioneProgramma Then Tabella = False
                        If Riga.Item("scripttype") = CPocketSell.TipoScript.Funzione Then Tabella = False
                        If Riga.Item("scripttype") = CPocketSell.TipoScript.AzioneStampaScheda Then Tabella = False
                        If Riga.Item("scripttype") = CPocketSell.TipoScript.PulsanteProgramma Then Tabella = False
                        If Riga.Item("scripttype") = CPocketSell.TipoScript.PulsanteScheda Then Tabella = False
                        ' The index key joins the table name and the numeric type with a dash. A
                        ' script of type 12 on table ordini is filed under "ordini-12", and
                        ' several scripts may share one key's list.
                        If Tabella = True Then
                            If mmain.nt.sistema.IndiceScriptLUA.ContainsKey(Riga.Item("tablename") & "-" & Riga.Item("scripttype")) = True Then
                                mmain.nt.sistema.IndiceScriptLUA.Item(Riga.Item("tablename") & "-" & Riga.Item("scripttype")).Add(SCRIPTLUA)
                            Else
                                Dim LISTA As New List(Of CLUA.CScriptLUA)
                                LISTA.Add(SCRIPTLUA)
                                mmain.nt.sistema.IndiceScriptLUA.Add(Riga.Item("tablename") & "-" & Riga.Item("scripttype"), LISTA)
                            End If
                        End If

                    End If
                End If

                ' Lets the main form refresh its script buttons after any saved change, when the
                ' main form exists.
                If IsNothing(mmain.FM) = False Then
                    mmain.FM.VisualizzaPulsanteScript()
                End If

            End If
        Catch ex As Exception
            errore.CodiceErrore = "E404"
            errore.MessaggioErrore = ex.Message
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Maps a script-type caption back to its number by scanning ListaTipiScript, where each
    ''' entry's element 1 is the caption and element 0 the number. An entry {7, "X"} turns "X" into
    ''' 7. An unknown or empty caption returns 0.
    ''' </summary>
    Public Function ListaTipiScriptTONumero(ByVal Valore As String) As Integer
        For Each D As Object() In mmain.nt.listatipiscript.Values
            If D(1) = Valore Then Return D(0)
        Next
        Return 0
    End Function

    ''' <summary>
    ''' Loads the editor once. On the first call it sets up the grid columns, buttons and link
    ''' editor if they do not exist yet. It then reads every non-deleted script ordered by ind, adds
    ''' the derived display columns and binds the table to CTabella1. A failing column creation
    ''' returns False with the errore it filled, and other exceptions map to E402. Later calls
    ''' return True and keep the current, possibly edited, rows.
    ''' </summary>
    Public Function CaricaScript(ByRef errore As CPocketSell.CErrore) As Boolean
        errore.Reset()
        ' Because of this early return, a second call does not reload from the database.
        If PrimoCaricamento = False Then
            Return True
        End If
        Try
            ' Columns are built only when the grid has none or no table is bound, so a retried
            ' load does not add them twice.
            If Me.CTabella1.vistagriglia.Columns.Count = 0 Or IsNothing(Me.CTabella1.tabelladati) Then
                Me.CTabella1.vistagriglia.Columns.Clear()
                Me.CTabella1.SelezioneMultipla = True
                Me.CTabella1.AbilitaBottone(CTabella.TipoBottone.Aggiungi) = True
                Me.CTabella1.AbilitaBottone(CTabella.TipoBottone.Elimina) = True
                Me.CTabella1(CTabella.TipoBottone.Aggiungi) = True
                Me.CTabella1(CTabella.TipoBottone.Elimina) = True
                Me.CTabella1.VisualizzaBottone(CTabella.TipoBottone.Giu) = True
                Me.CTabella1.VisualizzaBottone(CTabella.TipoBottone.Su) = True
                Me.CTabella1.VisualizzaBottoniSettaggi = True
                Me.CTabella1.VisualizzaBottoneTabella = False
                Me.CTabella1.VisualizzaBottoneGuida = True
                Me.CTabella1.AggiungiBottone(mmain.nt.TR("DUPLICATE"), "DUPLICA", My.Resources.Resources.duplicate16)
                Me.CTabella1.AggiungiBottone(mmain.nt.TR("SEARCH"), "CERCA", My.Resources.Resources.search16)
                Me.CTabella1.AggiungiBottone(mmain.nt.TR(""), "ESPORTASCRIPT", My.Resources.Resources.esporta16)
                ' gguid is editable but read-only, so the cell can be selected and copied but not
                ' changed.
                Dim Colonna As DevExpress.XtraGrid.Columns.GridColumn = mmain.DB.AggiungiColonnaGriglia(mmain.nt.sistema, Me.CTabella1.VistaGriglia, Me.CTabella1, New CDati.CCampo(CDati.TipoCampo.Testo, "gguid", "GGUID", 50, mmain.nt.ColoreTestoColonna, mmain.nt.ColoreSfondoColonna), False, errore, False)
                If IsNothing(Colonna) = True Then Return False
                Colonna.OptionsColumn.FixedWidth = False
                Colonna.OptionsColumn.AllowEdit = True
                Colonna.OptionsColumn.ReadOnly = True
                Colonna.Width = 50
                Colonna.ToolTip = ""
                Colonna = mmain.DB.AggiungiColonnaGriglia(mmain.nt.sistema, Me.CTabella1.VistaGriglia, Me.CTabella1, New CDati.CCampo(CDati.TipoCampo.Testo, "tablename", mmain.nt.TR("TABLENAME"), 50, mmain.nt.ColoreTestoColonna, mmain.nt.ColoreSfondoColonna), False, errore, False)
                If IsNothing(Colonna) = True Then Return False
                Colonna.ToolTip = ""
                Colonna = mmain.DB.AggiungiColonnaGriglia(mmain.nt.sistema, Me.CTabella1.VistaGriglia, Me.CTabella1, New CDati.CCampo(CDati.TipoCampo.Testo, "scriptname", mmain.nt.TR("SCRIPTNAME"), 100, mmain.nt.ColoreTestoColonna, mmain.nt.ColoreSfondoColonna), False, errore, False)
                If IsNothing(Colonna) = True Then Return False
                Colonna.ToolTip = ""
                Colonna = mmain.DB.AggiungiColonnaGriglia(mmain.nt.sistema, Me.CTabella1.VistaGriglia, Me.CTabella1, New CDati.CCampo(CDati.TipoCampo.Testo, "tscripttype", mmain.nt.TR("SCRIPTTYPE"), 100, mmain.nt.ColoreTestoColonna, mmain.nt.ColoreSfondoColonna), False, errore, False)
                If IsNothing(Colonna) = True Then Return False
                Colonna.ToolTip = ""
                ' The True argument here and for the next two columns differs from the plain text
                ' columns above. These three columns hold the text the user edits, and SalvaRiga
                ' turns that text back into numbers.
                Colonna = mmain.DB.AggiungiColonnaGriglia(mmain.nt.sistema, Me.CTabella1.VistaGriglia, Me.CTabella1, New CDati.CCampo(CDati.TipoCampo.CategorieUtenti, "tabilitato", mmain.nt.TR("ENABLE"), 100, mmain.nt.ColoreTestoColonna, mmain.nt.ColoreSfondoColonna), True, errore, False)
                If IsNothing(Colonna) = True Then Return False
                Colonna.OptionsColumn.FixedWidth = True
                Colonna.ToolTip = ""
                Colonna = mmain.DB.AggiungiColonnaGriglia(mmain.nt.sistema, Me.CTabella1.VistaGriglia, Me.CTabella1, New CDati.CCampo(CDati.TipoCampo.CategorieClientOS, "ttipo_client", mmain.nt.TR("CLIENTTYPE"), 150, mmain.nt.ColoreTestoColonna, mmain.nt.ColoreSfondoColonna), True, errore, False)
                If IsNothing(Colonna) = True Then Return False
                Colonna.OptionsColumn.FixedWidth = True
                Colonna.ToolTip = ""
                ' tedita holds only a caption and is shown as a hyperlink. Clicking it opens the
                ' focused row through PremutoEditazione.
                Colonna = mmain.DB.AggiungiColonnaGriglia(mmain.nt.sistema, Me.CTabella1.VistaGriglia, Me.CTabella1, New CDati.CCampo(CDati.TipoCampo.Testo, "tedita", mmain.nt.TR("SCRIPTBODY"), 100, mmain.nt.ColoreTestoColonna, mmain.nt.ColoreSfondoColonna), True, errore, False)
                If IsNothing(Colonna) = True Then Return False
                Colonna.OptionsColumn.FixedWidth = True
                Colonna.ToolTip = ""
                ' The link editor is registered in the grid's RepositoryItems before being
                ' assigned, as DevExpress expects for in-place editors.
                Dim repElinkEdit As New RepositoryItemHyperLinkEdit()
                AddHandler repElinkEdit.Click, AddressOf Me.PremutoEditazione
                Me.CTabella1.vistagriglia.GridControl.RepositoryItems.Add(repElinkEdit)
                Colonna.ColumnEdit = repElinkEdit
            End If

            ' Only rows with eli=0 are loaded, and ORDER BY ind gives the display order that
            ' AggiungiNuovaRigaTabella extends with MAX+1.
            Dim D As DataTable = mmain.nt.Sistema.Tabella("SELECT * FROM so_scriptslua WHERE eli=0 ORDER BY ind")
            Dim C As DataColumn
            ' The following string columns and the integer CC column do not exist in
            ' so_scriptslua. They are derived for display or search marking.
            C = New DataColumn
            C.ColumnName = "trepotscript"
            C.DataType = Type.GetType("System.String")
            D.Columns.Add(C)
            C = New DataColumn
            C.ColumnName = "tscripttype"
            C.DataType = Type.GetType("System.String")
            D.Columns.Add(C)
            C = New DataColumn
            C.ColumnName = "tedita"
            C.DataType = Type.GetType("System.String")
            D.Columns.Add(C)
            C = New DataColumn
            C.ColumnName = "ttipo_client"
            C.DataType = Type.GetType("System.String")
            D.Columns.Add(C)
            C = New DataColumn
            C.ColumnName = "tabilitato"
            C.DataType = Type.GetType("System.String")
            D.Columns.Add(C)
            ' CC marks search hits, and the CERCA button sets it to 5 for matching rows and 0
            ' otherwise.
            C = New DataColumn
            C.ColumnName = "CC"
            C.DataType = Type.GetType("System.Int32")
            D.Columns.Add(C)
            ' Each loaded row gets its derived texts from the stored numbers: type caption from
            ' ListaTipiScript keyed by the type number, category and client texts from the
            ' bitmasks, and CC cleared.
            For Each R As DataRow In D.Rows
                If R.RowState <> DataRowState.Deleted Then
                    ' Element 1 of the ListaTipiScript entry is the caption that
                    ' ListaTipiScriptTONumero later maps back to the number.
                    R.Item("tscripttype") = mmain.nt.ListaTipiScript(R.Item("scripttype"))(1)
                    R.Item("tedita") = mmain.nt.tr("EDIT1")
                    R.Item("tabilitato") = mmain.db.GeneraStringaCategorieUtenti(mmain.nt.sistema, R.Item("scriptenable"))
                    R.Item("ttipo_client") = mmain.db.GeneraStringaCategorieClientSO(R.Item("scriptclient"))
                    R.Item("CC") = 0
                End If
            Next
            ' Set only after the table is fully prepared, and PrimoCaricamento flips only on
            ' success, so a failed load can be retried.
            Me.CTabella1.TabellaDati = D
            PrimoCaricamento = False
        Catch ex As Exception
            errore.CodiceErrore = "E402"
            errore.MessaggioErrore = ex.Message
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Opens the script editor form for one row. scriptbody holds the encrypted JSON dictionary
    ''' with the D-ONE and BODY keys. When D-ONE is 1 a user who is not superu gets an error and no
    ''' editor. The form is non-modal and keeps references to this editor and to the row.
    ''' </summary>
    Private Sub ApriScript(ByVal Riga As DataRow)
        Dim PROPS As Dictionary(Of String, String) = JsonConvert.DeserializeObject(Of Dictionary(Of String, String))(mmain.nt.DECRIPTA(Riga.Item("scriptbody"), ""))
        ' D-ONE is written as "0" for new rows by AggiungiNuovaRigaTabella. It is compared with 1
        ' using VB's string-to-number conversion.
        If mmain.nt.superu = False Then
            If PROPS("D-ONE") = 1 Then
                mmain.FM.VisualizzaErrore(mmain.nt.TR("NOPERVIS"))
                Exit Sub
            End If
        End If
        ' Commits the grid edit so the form starts from the row's current values.
        Me.CTabella1.VistaGriglia.PostEditor()
        Me.CTabella1.VistaGriglia.CloseEditor()
        ' CEditor gives the form a way back to this editor, and Riga is the live DataRow it works
        ' on.
        Dim F As New FEditorScriptLUA
        F.CEditor = Me
        F.SimpleButton3.Enabled = False
        F.SimpleButton3.Appearance.BackColor = Color.Gray
        F.SimpleButton3.Visible = False
        ' Riga is set before Show and aggiorna, so the form has its row when it first refreshes.
        F.Riga = Riga
        F.Show()
        F.aggiorna()
    End Sub

    ''' <summary>
    ''' Click handler of the tedita hyperlink. It opens the focused row, and does nothing when no
    ''' row is focused. Errors are shown to the user and not rethrown.
    ''' </summary>
    Private Sub PremutoEditazione(sender As Object, e As EventArgs)
        Try
            Dim Riga As DataRow = Me.CTabella1.VistaGriglia.GetDataRow(Me.CTabella1.VistaGriglia.FocusedRowHandle)
            If IsNothing(Riga) = False Then
                ApriScript(Riga)
            End If
        Catch ex As Exception
            mmain.FM.VisualizzaErrore(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Dispatches the CTabella1 toolbar buttons by verb: CERCA marks rows whose script text
    ''' contains a string, DUPLICA copies the selected rows onto another table and saves them,
    ''' ESPORTASCRIPT writes the selected rows to a package file, AGGIUNGI shows the popup of
    ''' new-script kinds, and ELIMINA removes the focused row until the next Salva. Any exception is
    ''' shown through mmain.FM.VisualizzaErrore.
    ''' </summary>
    Private Sub CTabella1_EventoBottonePremuto(sender As Object, e As DevExpress.XtraBars.Docking2010.ButtonEventArgs, ByVal Verbo As String) Handles CTabella1.EventoBottonePremuto
        Try
            Select Case Verbo
                ' The search text is asked for before any marks are cleared. Every existing row is
                ' then reset to CC 0, so an empty answer just removes the previous marks.
                Case "CERCA"
                    Dim TESTO As String = mmain.nt.CINPUT(mmain.nt.TR("SEARCH"), "", False)
                    Me.CTabella1.vistagriglia.CloseEditForm()
                    Me.CTabella1.vistagriglia.PostEditor()
                    Dim T As DataTable = Me.CTabella1.tabelladati
                    Dim R As DataRow
                    ' Rows that are Deleted or Detached are skipped, because reading their items
                    ' would throw.
                    Me.CTabella1.vistagriglia.BeginDataUpdate()
                    For Each R In T.Rows
                        If R.RowState <> DataRowState.Deleted And R.RowState <> DataRowState.Detached Then
                            R.Item("CC") = 0
                        End If
                    Next
                    Me.CTabella1.vistagriglia.EndDataUpdate()
                    ' Reaching this point with an empty string leaves all marks cleared.
                    If TESTO = "" Then Exit Sub
                    Try
                        Me.CTabella1.vistagriglia.BeginDataUpdate()
                        ' Each row's body is decrypted and parsed to read BODY, and a row gets CC
                        ' 5 when the search text appears anywhere inside it.
                        For Each R In T.Rows
                            If R.RowState <> DataRowState.Deleted And R.RowState <> DataRowState.Detached Then
                                ' The inner Try swallows a failure to decrypt or parse a body, so
                                ' the search ends quietly instead of showing an error.
                                If InStr(JsonConvert.DeserializeObject(Of Dictionary(Of String, String))(mmain.nt.DECRIPTA(R.Item("scriptbody"), ""))("BODY"), TESTO) > 0 Then
                                    R.Item("CC") = 5
                                End If
                            End If
                        Next
                        Me.CTabella1.vistagriglia.EndDataUpdate()
                    Catch ex As Exception
                    End Try
                ' Copies every selected row, not just the focused one, onto a table chosen by the
                ' user, and saves each copy at once. A focused row is still required before the
                ' dialog opens.
                Case "DUPLICA"
                    Me.CTabella1.vistagriglia.CloseEditForm()
                    Me.CTabella1.vistagriglia.PostEditor()
                    Dim R As DataRow = Me.CTabella1.vistagriglia.GetDataRow(Me.CTabella1.vistagriglia.FocusedRowHandle)
                    If IsNothing(R) Then
                        mmain.FM.VisualizzaErrore(mmain.nt.TR(""))
                        Exit Sub
                    End If
                    ' The table picker lists so_tables entries that are not deleted, ordered by
                    ' ind, in single-selection mode.
                    Dim F As New FSceltaSuTabella
                    F.Text = mmain.nt.TR("SELECTTABLE")
                    F.CTabella1.VisualizzaBottoni = False
                    F.CTabella1.VisualizzaBottoniSettaggi = False
                    F.SelezioneSingola = True
                    mmain.db.AggiungiColonnaGriglia(mmain.nt.sistema, F.CTabella1.VistaGriglia, F.CTabella1, New CDati.CCampo(CDati.TipoCampo.Testo, "tablename", mmain.nt.TR("TABLE"), 60, mmain.nt.ColoreTestoColonna, mmain.nt.ColoreSfondoColonna), False, mmain.errore, False).OptionsColumn.FixedWidth = True
                    ' In LIKE, '[_]' matches a literal underscore, so only tables whose names
                    ' start with "so_" are excluded.
                    F.CTabella1.TabellaDati = mmain.nt.Sistema.Tabella("SELECT * FROM so_tables WHERE tablename NOT LIKE 'so[_]%' AND eli=0  ORDER BY ind")
                    F.ShowDialog()
                    ' Closing the picker with the X cancels the duplication before any row is
                    ' created.
                    If F.ChiusoConX = True Then Exit Sub
                    Dim NOME As String = F.RigaSelezionata.Item("tablename")
                    ' The source rows stay as they are. Each copy is a new row added to the same
                    ' DataTable.
                    For Each Riga As DataRow In Me.CTabella1.RigheSelezionate
                        Dim N As DataRow = Me.CTabella1.tabelladati.NewRow
                        ' Cloning the ItemArray copies every column, including the derived texts
                        ' and the encrypted body, into the new row.
                        N.ItemArray = Riga.ItemArray.Clone
                        ' The short gguid makes SalvaRiga treat the copy as unsaved and insert it
                        ' with a full GUID.
                        N.Item("gguid") = mmain.db.GGUIDCORTO
                        N.Item("tid") = mmain.nt.NTID
                        ' The listed types (database and program open/close, program action,
                        ' function, program button, and sync events) keep their original
                        ' tablename. Every other type is moved to the chosen table.
                        Dim Valido As Boolean = True
                        If Riga.Item("scripttype") = CPocketSell.TipoScript.AperturaDataBase Then Valido = False
                        If Riga.Item("scripttype") = CPocketSell.TipoScript.AperturaProgramma Then Valido = False
                        If Riga.Item("scripttype") = CPocketSell.TipoScript.ChiusuraProgramma Then Valido = False
                        If Riga.Item("scripttype") = CPocketSell.TipoScript.AzioneProgramma Then Valido = False
                        If Riga.Item("scripttype") = CPocketSell.TipoScript.Funzione Then Valido = False
                        If Riga.Item("scripttype") = CPocketSell.TipoScript.PulsanteProgramma Then Valido = False
                        If Riga.Item("scripttype") = CPocketSell.TipoScript.RicezioneNuoviDatiSync Then Valido = False
                        If Riga.Item("scripttype") = CPocketSell.TipoScript.RicezioneAggiornamentiDatiSync Then Valido = False
                        If Riga.Item("scripttype") = CPocketSell.TipoScript.RicezioneEliminazioneDatiSync Then Valido = False
                        If Riga.Item("scripttype") = CPocketSell.TipoScript.InizioSincronizzazione Then Valido = False
                        If Riga.Item("scripttype") = CPocketSell.TipoScript.FineSincronizzazione Then Valido = False
                        If Valido Then
                            N.Item("tablename") = NOME
                        End If
                        ' NN makes SalvaRiga write the copy right away instead of waiting for
                        ' Salva.
                        N.Item("NN") = True
                        Me.CTabella1.tabelladati.Rows.Add(N)
                        ' The first copy that fails to save stops the loop. Copies already saved
                        ' stay in the grid and the database.
                        If SalvaRiga(N, mmain.errore) = False Then
                            mmain.FM.VisualizzaErrore(mmain.errore.MessaggioErrore)
                            Exit Sub
                        End If
                    Next
                    ' CaricaScript is called after all copies are saved, and the silent sync
                    ' follows before the confirmation message.
                    CaricaScript(mmain.errore)
                    mmain.fm.SincronizzaSilenzioso()
                    mmain.FM.VisualizzaConferma(mmain.nt.TR("DUPLICATEOK"))
                ' Exports the selected rows as a package file in sync_box form. Each record
                ' carries the row's metadata, the target table so_scriptslua, the insert command,
                ' and its column values as JSON in cvalues. A focused row must exist, but the
                ' selection decides what is written.
                Case "ESPORTASCRIPT"
                    Me.CTabella1.vistagriglia.CloseEditForm()
                    Me.CTabella1.vistagriglia.PostEditor()
                    Dim R As DataRow = Me.CTabella1.vistagriglia.GetDataRow(Me.CTabella1.vistagriglia.FocusedRowHandle)
                    If IsNothing(R) Then
                        mmain.FM.VisualizzaErrore(mmain.nt.TR(""))
                        Exit Sub
                    End If
                    ' The dialog's filter comes from the FILETYPE2 text with its *n* placeholder
                    ' replaced by the program's package extension.
                    Dim DiaSave As New SaveFileDialog
                    DiaSave.Filter = Replace(mmain.nt.tr("FILETYPE2"), "*n*", mmain.estensionepacchetto)
                    DiaSave.Title = mmain.nt.TR("NAMEFILEEXPORT")
                    DiaSave.CheckPathExists = True
                    ' One selected row suggests that script's name as the file name, and several
                    ' rows suggest scriptlua_ followed by the system name. Forbidden file-name
                    ' characters are replaced in both cases.
                    If Me.CTabella1.RigheSelezionate.Count = 1 Then
                        DiaSave.FileName = mmain.nt.RimpiazzaCaratteriVietati(R.Item("scriptname"))
                    Else
                        DiaSave.FileName = mmain.nt.RimpiazzaCaratteriVietati("scriptlua_" & mmain.nt.sistema.NomeSistema)
                    End If
                    Dim Risultato As DialogResult = DiaSave.ShowDialog()
                    If DiaSave.FileName = "" Or Risultato <> DialogResult.OK Then Exit Sub
                    Dim PercorsoFile As String = DiaSave.FileName
                    ' sync_box holds one record per exported row, and the data entry added after
                    ' the loop carries the seeds with TEMPLATE set to 0.
                    Dim Struttura As New Dictionary(Of String, Object)
                    Struttura.Add("sync_box", New List(Of Object))
                    ' The field types of so_scriptslua decide how each value is converted. Columns
                    ' that are not among them, such as the derived display columns, are copied as
                    ' they are.
                    Dim Tipi As Dictionary(Of String, CDati.TipoCampo) = mmain.nt.sistema.ElencoTipoCampi("so_scriptslua")

                    ' Rows in Deleted state are skipped, because their values can no longer be
                    ' read.
                    For Each Riga1 As DataRow In Me.CTabella1.RigheSelezionate
                        If Riga1.RowState <> DataRowState.Deleted Then
                            Dim Record As New Dictionary(Of String, Object)
                            ' The metadata fields repeat values from the row itself. client is
                            ' always 0 and command is always insert.
                            Record.Add("gguid", Riga1.Item("gguid"))
                            Record.Add("tid", Riga1.Item("tid"))
                            Record.Add("arc", Riga1.Item("arc"))
                            Record.Add("ut", Riga1.Item("ut"))
                            Record.Add("uta", Riga1.Item("uta"))
                            Record.Add("client", 0)
                            Record.Add("tablename", "so_scriptslua")
                            Record.Add("command", "insert")
                            Dim Valori As New Dictionary(Of String, Object)
                            ' Every column of the bound table is exported, in table column order.
                            For Each C As DataColumn In Me.CTabella1.TabellaDati.Columns
                                If Tipi.ContainsKey(C.ColumnName) Then
                                    Select Case Tipi.Item(C.ColumnName)
                                        ' Global counters go through ControllaNull, while the
                                        ' remaining typed fields use ControllaNullSYNC.
                                        Case CDati.TipoCampo.ContatoreGlobale
                                            Valori.Add(C.ColumnName, mmain.db.ControllaNull(C, Riga1.Item(C.ColumnName)))
                                        ' Dates are converted with TidToNum, and a null date is
                                        ' written as 0.
                                        Case CDati.TipoCampo.Data
                                            If IsDBNull(Riga1.Item(C.ColumnName)) = False Then
                                                Valori.Add(C.ColumnName, mmain.nt.TidToNum(Riga1.Item(C.ColumnName)))
                                            Else
                                                Valori.Add(C.ColumnName, 0)
                                            End If
                                        Case Else
                                            Valori.Add(C.ColumnName, mmain.db.ControllaNullSYNC(C, Riga1.Item(C.ColumnName)))
                                    End Select
                                Else
                                    ' Byte-array columns without a declared field type are left
                                    ' out of cvalues.
                                    If C.DataType.ToString <> "System.Byte[]" Then
                                        Valori.Add(C.ColumnName, Riga1.Item(C.ColumnName))
                                    End If
                                End If
                            Next
                            ' cvalues is stored as a JSON string nested inside the record, not as
                            ' a nested object.
                            Record.Add("cvalues", JsonConvert.SerializeObject(Valori))
                            Struttura.Item("sync_box").Add(Record)
                        End If
                    Next
                    ' SSEED and SEED put the program-wide and system seeds into the package's data
                    ' section.
                    Dim RisultatoGlobale As New Dictionary(Of String, Object)
                    RisultatoGlobale.Add("SSEED", mmain.SuperSEME)
                    RisultatoGlobale.Add("TEMPLATE", 0)
                    RisultatoGlobale.Add("SEED", mmain.nt.sistema.Seme)
                    Struttura.Add("data", RisultatoGlobale)
                    ' SalvaPacchetto writes the whole structure to the chosen path. On failure its
                    ' message goes to the user and nothing else is done.
                    If mmain.nt.SalvaPacchetto(PercorsoFile, Struttura, mmain.errore, Nothing) = False Then
                        mmain.FM.VisualizzaErrore(mmain.errore.MessaggioErrore)
                        Exit Sub
                    Else
                        mmain.FM.VisualizzaConferma(mmain.nt.TR("EXPORTSUCCESS"))
                    End If
                ' Builds a three-part popup menu: card, table and program script kinds. Each
                ' item's Tag is a two-element array, a verb and a TipoScript value, and all items
                ' share the PremoBottonePOP handler, which switches on the verb. The menu opens at
                ' the current mouse position.
                Case "AGGIUNGI"
                    mmain.FM.ResettaPopMenu()
                    Dim LB As New List(Of DevExpress.XtraBars.BarItem)
                    Dim BI As DevExpress.XtraBars.BarItem
                    ' Card events that exist once per card use the SCRIPTSCHEDA verb. Actions,
                    ' card buttons and print actions have their own verbs because they also ask
                    ' for a name.
                    BI = mmain.FM.AggiungiVocePopMenu(mmain.nt.TR("ONNEW"), {"SCRIPTSCHEDA", CPocketSell.TipoScript.NuovaScheda}, My.Resources.Resources.script32, False) : AddHandler BI.ItemClick, AddressOf Me.PremoBottonePOP : LB.Add(BI)
                    BI = mmain.FM.AggiungiVocePopMenu(mmain.nt.TR("ONOPENING"), {"SCRIPTSCHEDA", CPocketSell.TipoScript.ApriScheda}, My.Resources.Resources.script32, False) : AddHandler BI.ItemClick, AddressOf Me.PremoBottonePOP : LB.Add(BI)
                    BI = mmain.FM.AggiungiVocePopMenu(mmain.nt.TR("ONCLOSING"), {"SCRIPTSCHEDA", CPocketSell.TipoScript.ChiudiScheda}, My.Resources.Resources.script32, False) : AddHandler BI.ItemClick, AddressOf Me.PremoBottonePOP : LB.Add(BI)
                    BI = mmain.FM.AggiungiVocePopMenu(mmain.nt.TR("ONPRESAVE"), {"SCRIPTSCHEDA", CPocketSell.TipoScript.PreSalvataggioScheda}, My.Resources.Resources.script32, False) : AddHandler BI.ItemClick, AddressOf Me.PremoBottonePOP : LB.Add(BI)
                    BI = mmain.FM.AggiungiVocePopMenu(mmain.nt.TR("ONRECEIVCOUNTERCARD"), {"SCRIPTSCHEDA", CPocketSell.TipoScript.AcquisizioneContatoreScheda}, My.Resources.Resources.script32, False) : AddHandler BI.ItemClick, AddressOf Me.PremoBottonePOP : LB.Add(BI)
                    BI = mmain.FM.AggiungiVocePopMenu(mmain.nt.TR("ONPOSTSAVE"), {"SCRIPTSCHEDA", CPocketSell.TipoScript.PostSalvataggioScheda}, My.Resources.Resources.script32, False) : AddHandler BI.ItemClick, AddressOf Me.PremoBottonePOP : LB.Add(BI)
                    BI = mmain.FM.AggiungiVocePopMenu(mmain.nt.TR("ONPREGARB"), {"SCRIPTSCHEDA", CPocketSell.TipoScript.PreCestinoScheda}, My.Resources.Resources.script32, False) : AddHandler BI.ItemClick, AddressOf Me.PremoBottonePOP : LB.Add(BI)
                    BI = mmain.FM.AggiungiVocePopMenu(mmain.nt.TR("ONPOSTGARB"), {"SCRIPTSCHEDA", CPocketSell.TipoScript.PostCestinoScheda}, My.Resources.Resources.script32, False) : AddHandler BI.ItemClick, AddressOf Me.PremoBottonePOP : LB.Add(BI)
                    BI = mmain.FM.AggiungiVocePopMenu(mmain.nt.TR("ONRESTOREGARB"), {"SCRIPTSCHEDA", CPocketSell.TipoScript.RipristinoScheda}, My.Resources.Resources.script32, False) : AddHandler BI.ItemClick, AddressOf Me.PremoBottonePOP : LB.Add(BI)
                    BI = mmain.FM.AggiungiVocePopMenu(mmain.nt.TR("ONPREDEL"), {"SCRIPTSCHEDA", CPocketSell.TipoScript.PreEliminazioneScheda}, My.Resources.Resources.script32, False) : AddHandler BI.ItemClick, AddressOf Me.PremoBottonePOP : LB.Add(BI)
                    BI = mmain.FM.AggiungiVocePopMenu(mmain.nt.TR("ONPOSTDEL"), {"SCRIPTSCHEDA", CPocketSell.TipoScript.PostEliminazioneScheda}, My.Resources.Resources.script32, False) : AddHandler BI.ItemClick, AddressOf Me.PremoBottonePOP : LB.Add(BI)
                    BI = mmain.FM.AggiungiVocePopMenu(mmain.nt.TR("ONPREARCCARD"), {"SCRIPTSCHEDA", CPocketSell.TipoScript.PreArchiviazioneScheda}, My.Resources.Resources.script32, False) : AddHandler BI.ItemClick, AddressOf Me.PremoBottonePOP : LB.Add(BI)
                    BI = mmain.FM.AggiungiVocePopMenu(mmain.nt.TR("ONPOSTARCCARD"), {"SCRIPTSCHEDA", CPocketSell.TipoScript.PostArchiviazioneScheda}, My.Resources.Resources.script32, False) : AddHandler BI.ItemClick, AddressOf Me.PremoBottonePOP : LB.Add(BI)
                    BI = mmain.FM.AggiungiVocePopMenu(mmain.nt.TR("ONPREPRINT"), {"SCRIPTSCHEDA", CPocketSell.TipoScript.PreStampaScheda}, My.Resources.Resources.script32, False) : AddHandler BI.ItemClick, AddressOf Me.PremoBottonePOP : LB.Add(BI)
                    BI = mmain.FM.AggiungiVocePopMenu(mmain.nt.TR("ONPOSTPRINT"), {"SCRIPTSCHEDA", CPocketSell.TipoScript.PostStampaScheda}, My.Resources.Resources.script32, False) : AddHandler BI.ItemClick, AddressOf Me.PremoBottonePOP : LB.Add(BI)
                    BI = mmain.FM.AggiungiVocePopMenu(mmain.nt.TR("ACTION"), {"SCRIPTSCHEDA2", CPocketSell.TipoScript.AzioneScheda}, My.Resources.Resources.script32, False) : AddHandler BI.ItemClick, AddressOf Me.PremoBottonePOP : LB.Add(BI)
                    BI = mmain.FM.AggiungiVocePopMenu(mmain.nt.TR("BUTTONFORM"), {"SCRIPTSCHEDA3", CPocketSell.TipoScript.PulsanteScheda}, My.Resources.Resources.script32, False) : AddHandler BI.ItemClick, AddressOf Me.PremoBottonePOP : LB.Add(BI)
                    BI = mmain.FM.AggiungiVocePopMenu(mmain.nt.TR("PRINTER"), {"AZIONESTAMPASCHEDA", CPocketSell.TipoScript.AzioneStampaScheda}, My.Resources.Resources.script32, False) : AddHandler BI.ItemClick, AddressOf Me.PremoBottonePOP : LB.Add(BI)
                    BI = mmain.FM.AggiungiVocePopMenu(mmain.nt.TR("ONVALUETOMOD"), {"SCRIPTSCHEDA", CPocketSell.TipoScript.ValoreInModificaScheda}, My.Resources.Resources.script32, False) : AddHandler BI.ItemClick, AddressOf Me.PremoBottonePOP : LB.Add(BI)
                    BI = mmain.FM.AggiungiVocePopMenu(mmain.nt.TR("ONVALUECHANGE"), {"SCRIPTSCHEDA", CPocketSell.TipoScript.ValoreCambiatoScheda}, My.Resources.Resources.script32, False) : AddHandler BI.ItemClick, AddressOf Me.PremoBottonePOP : LB.Add(BI)
                    ' The card items are grouped under the CARD submenu before the table list is
                    ' started.
                    mmain.FM.AggiungiMenuPopMenu(mmain.nt.TR("CARD"), My.Resources.Resources.cms32, LB, True)
                    Dim LB1 As New List(Of DevExpress.XtraBars.BarItem)
                    ' Row-level events use the SCRIPTTABELLA verb, and row actions use
                    ' SCRIPTTABELLA2, which also asks for a name.
                    BI = mmain.FM.AggiungiVocePopMenu(mmain.nt.TR("ONNEWROW"), {"SCRIPTTABELLA", CPocketSell.TipoScript.AggiuntaRigaTabella}, My.Resources.Resources.script32, False) : AddHandler BI.ItemClick, AddressOf Me.PremoBottonePOP : LB1.Add(BI)
                    BI = mmain.FM.AggiungiVocePopMenu(mmain.nt.TR("ONPRESAVEROW"), {"SCRIPTTABELLA", CPocketSell.TipoScript.PreSalvataggioRigaTabella}, My.Resources.Resources.script32, False) : AddHandler BI.ItemClick, AddressOf Me.PremoBottonePOP : LB1.Add(BI)
                    BI = mmain.FM.AggiungiVocePopMenu(mmain.nt.TR("ONRECEIVCOUNTERTROW"), {"SCRIPTTABELLA", CPocketSell.TipoScript.AcquisizioneContatoreRiga}, My.Resources.Resources.script32, False) : AddHandler BI.ItemClick, AddressOf Me.PremoBottonePOP : LB1.Add(BI)
                    BI = mmain.FM.AggiungiVocePopMenu(mmain.nt.TR("ONPOSTSAVEROW"), {"SCRIPTTABELLA", CPocketSell.TipoScript.PostSalvataggioRigaTabella}, My.Resources.Resources.script32, False) : AddHandler BI.ItemClick, AddressOf Me.PremoBottonePOP : LB1.Add(BI)
                    BI = mmain.FM.AggiungiVocePopMenu(mmain.nt.TR("ONPREGARBROW"), {"SCRIPTTABELLA", CPocketSell.TipoScript.PreCestinoRitaTabella}, My.Resources.Resources.script32, False) : AddHandler BI.ItemClick, AddressOf Me.PremoBottonePOP : LB1.Add(BI)
                    BI = mmain.FM.AggiungiVocePopMenu(mmain.nt.TR("ONPOSTGARBROW"), {"SCRIPTTABELLA", CPocketSell.TipoScript.PostCestinoRigaTabella}, My.Resources.Resources.script32, False) : AddHandler BI.ItemClick, AddressOf Me.PremoBottonePOP : LB1.Add(BI)
                    BI = mmain.FM.AggiungiVocePopMenu(mmain.nt.TR("ONRESTOREROW"), {"SCRIPTTABELLA", CPocketSell.TipoScript.RipristinoRigaTabella}, My.Resources.Resources.script32, False) : AddHandler BI.ItemClick, AddressOf Me.PremoBottonePOP : LB1.Add(BI)
                    BI = mmain.FM.AggiungiVocePopMenu(mmain.nt.TR("ONPREDELROW"), {"SCRIPTTABELLA", CPocketSell.TipoScript.PreEliminazioneRigaTabella}, My.Resources.Resources.script32, False) : AddHandler BI.ItemClick, AddressOf Me.PremoBottonePOP : LB1.Add(BI)
                    BI = mmain.FM.AggiungiVocePopMenu(mmain.nt.TR("ONPOSTDELROW"), {"SCRIPTTABELLA", CPocketSell.TipoScript.PostEliminazioneRigaTabella}, My.Resources.Resources.script32, False) : AddHandler BI.ItemClick, AddressOf Me.PremoBottonePOP : LB1.Add(BI)
                    BI = mmain.FM.AggiungiVocePopMenu(mmain.nt.TR("ONPREARCROW"), {"SCRIPTTABELLA", CPocketSell.TipoScript.PreArchiviazioneRiga}, My.Resources.Resources.script32, False) : AddHandler BI.ItemClick, AddressOf Me.PremoBottonePOP : LB1.Add(BI)
                    BI = mmain.FM.AggiungiVocePopMenu(mmain.nt.TR("ONPOSTARCROW"), {"SCRIPTTABELLA", CPocketSell.TipoScript.PostArchiviazioneRiga}, My.Resources.Resources.script32, False) : AddHandler BI.ItemClick, AddressOf Me.PremoBottonePOP : LB1.Add(BI)
                    BI = mmain.FM.AggiungiVocePopMenu(mmain.nt.TR("PREPRINTROW"), {"SCRIPTTABELLA", CPocketSell.TipoScript.PreStampaRiga}, My.Resources.Resources.script32, False) : AddHandler BI.ItemClick, AddressOf Me.PremoBottonePOP : LB1.Add(BI)
                    BI = mmain.FM.AggiungiVocePopMenu(mmain.nt.TR("POSTPRINTROW"), {"SCRIPTTABELLA", CPocketSell.TipoScript.PostStampaRiga}, My.Resources.Resources.script32, False) : AddHandler BI.ItemClick, AddressOf Me.PremoBottonePOP : LB1.Add(BI)
                    BI = mmain.FM.AggiungiVocePopMenu(mmain.nt.TR("ACTION"), {"SCRIPTTABELLA2", CPocketSell.TipoScript.AzioneRigaTabella}, My.Resources.Resources.script32, False) : AddHandler BI.ItemClick, AddressOf Me.PremoBottonePOP : LB1.Add(BI)
                    BI = mmain.FM.AggiungiVocePopMenu(mmain.nt.TR("ONVALUECHANGEROW"), {"SCRIPTTABELLA", CPocketSell.TipoScript.ValoreCambiatoRigaTabella}, My.Resources.Resources.script32, False) : AddHandler BI.ItemClick, AddressOf Me.PremoBottonePOP : LB1.Add(BI)
                    mmain.FM.AggiungiMenuPopMenu(mmain.nt.TR("TABLE"), My.Resources.Resources.table32, LB1, True)
                    Dim LB3 As New List(Of DevExpress.XtraBars.BarItem)
                    ' Program-level verbs differ by suffix: plain for events, 2 for named actions
                    ' and functions, 3 for buttons, 4 for data import and 5 for the section
                    ' script.
                    BI = mmain.FM.AggiungiVocePopMenu(mmain.nt.TR("ONOPENDB"), {"SCRIPTPROGRAMMA", CPocketSell.TipoScript.AperturaDataBase}, My.Resources.Resources.script32, False) : AddHandler BI.ItemClick, AddressOf Me.PremoBottonePOP : LB3.Add(BI)
                    BI = mmain.FM.AggiungiVocePopMenu(mmain.nt.TR("ONOPENPROG"), {"SCRIPTPROGRAMMA", CPocketSell.TipoScript.AperturaProgramma}, My.Resources.Resources.script32, False) : AddHandler BI.ItemClick, AddressOf Me.PremoBottonePOP : LB3.Add(BI)
                    BI = mmain.FM.AggiungiVocePopMenu(mmain.nt.TR("ONCLOSEPROG"), {"SCRIPTPROGRAMMA", CPocketSell.TipoScript.ChiusuraProgramma}, My.Resources.Resources.script32, False) : AddHandler BI.ItemClick, AddressOf Me.PremoBottonePOP : LB3.Add(BI)
                    BI = mmain.FM.AggiungiVocePopMenu(mmain.nt.TR("ONACTIONPROF"), {"SCRIPTPROGRAMMA2", CPocketSell.TipoScript.AzioneProgramma}, My.Resources.Resources.script32, False) : AddHandler BI.ItemClick, AddressOf Me.PremoBottonePOP : LB3.Add(BI)
                    BI = mmain.FM.AggiungiVocePopMenu(mmain.nt.TR("BUTTONPROGRAM"), {"SCRIPTPROGRAMMA3", CPocketSell.TipoScript.PulsanteProgramma}, My.Resources.Resources.script32, False) : AddHandler BI.ItemClick, AddressOf Me.PremoBottonePOP : LB3.Add(BI)
                    BI = mmain.FM.AggiungiVocePopMenu(mmain.nt.TR("ONRECEIVNEWDATASYNC"), {"SCRIPTPROGRAMMA", CPocketSell.TipoScript.RicezioneNuoviDatiSync}, My.Resources.Resources.script32, False) : AddHandler BI.ItemClick, AddressOf Me.PremoBottonePOP : LB3.Add(BI)
                    BI = mmain.FM.AggiungiVocePopMenu(mmain.nt.TR("ONRECEIVUPDATASYNC"), {"SCRIPTPROGRAMMA", CPocketSell.TipoScript.RicezioneAggiornamentiDatiSync}, My.Resources.Resources.script32, False) : AddHandler BI.ItemClick, AddressOf Me.PremoBottonePOP : LB3.Add(BI)
                    BI = mmain.FM.AggiungiVocePopMenu(mmain.nt.TR("ONDELETEDATASYNC"), {"SCRIPTPROGRAMMA", CPocketSell.TipoScript.RicezioneEliminazioneDatiSync}, My.Resources.Resources.script32, False) : AddHandler BI.ItemClick, AddressOf Me.PremoBottonePOP : LB3.Add(BI)
                    BI = mmain.FM.AggiungiVocePopMenu(mmain.nt.TR(""), {"SCRIPTPROGRAMMA", CPocketSell.TipoScript.InizioSincronizzazione}, My.Resources.Resources.script32, False) : AddHandler BI.ItemClick, AddressOf Me.PremoBottonePOP : LB3.Add(BI)
                    BI = mmain.FM.AggiungiVocePopMenu(mmain.nt.TR("ONSCENDSYNC"), {"SCRIPTPROGRAMMA", CPocketSell.TipoScript.FineSincronizzazione}, My.Resources.Resources.script32, False) : AddHandler BI.ItemClick, AddressOf Me.PremoBottonePOP : LB3.Add(BI)
                    BI = mmain.FM.AggiungiVocePopMenu(mmain.nt.TR("MODIFIEDUSER"), {"SCRIPTPROGRAMMA", CPocketSell.TipoScript.ModificaUtenti}, My.Resources.Resources.script32, False) : AddHandler BI.ItemClick, AddressOf Me.PremoBottonePOP : LB3.Add(BI)
                    BI = mmain.FM.AggiungiVocePopMenu(mmain.nt.TR("SCRIPTIMPORTDATA"), {"SCRIPTPROGRAMMA4", CPocketSell.TipoScript.ImportazioneDati}, My.Resources.Resources.script32, False) : AddHandler BI.ItemClick, AddressOf Me.PremoBottonePOP : LB3.Add(BI)
                    BI = mmain.FM.AggiungiVocePopMenu(mmain.nt.TR("ONSECTION"), {"SCRIPTPROGRAMMA5", CPocketSell.TipoScript.SuSezione}, My.Resources.Resources.script32, False) : AddHandler BI.ItemClick, AddressOf Me.PremoBottonePOP : LB3.Add(BI)
                    BI = mmain.FM.AggiungiVocePopMenu(mmain.nt.TR("FUNCTION"), {"SCRIPTPROGRAMMA2", CPocketSell.TipoScript.Funzione}, My.Resources.Resources.script32, False) : AddHandler BI.ItemClick, AddressOf Me.PremoBottonePOP : LB3.Add(BI)
                    mmain.FM.AggiungiMenuPopMenu(mmain.nt.TR("PROGRAM"), My.Resources.razzo32, LB3, True)
                    ' The items collected in BottoniMenuPop by the calls above are added to the
                    ' popup in one step before it is shown.
                    mmain.FM.PM.AddItems(mmain.FM.BottoniMenuPop.ToArray())
                    Dim CursoreXY As Point = Control.MousePosition
                    mmain.FM.PM.ShowPopup(CursoreXY)
                ' Removes only the focused row, even when several are selected, and records its
                ' gguid so Salva can delete it. Rows.Remove detaches the row rather than marking
                ' it Deleted.
                Case "ELIMINA"
                    Dim DT As DataTable = Me.CTabella1.TabellaDati
                    Dim R As DataRow = Me.CTabella1.VistaGriglia.GetDataRow(Me.CTabella1.VistaGriglia.FocusedRowHandle)
                    If IsNothing(R) = False Then
                        Me.CTabella1.vistagriglia.BeginDataUpdate()
                        ' The gguid is recorded before the row is removed, because a removed row's
                        ' values can no longer be read.
                        RigheEliminate.Add(R.Item("gguid"))
                        DT.Rows.Remove(R)
                        Me.CTabella1.vistagriglia.EndDataUpdate()
                    End If
            End Select
        Catch ex As Exception
            mmain.FM.VisualizzaErrore(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Creates a new script row for the popup item that was clicked. e.Item.Tag(0) is the verb and
    ''' Tag(1) the script type. Depending on the verb, it uses a program-wide table name, asks for a
    ''' card or table, and asks for an action, function or button name. An empty answer to any
    ''' prompt cancels the new row.
    ''' </summary>
    Sub PremoBottonePOP(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs)
        Try
            Select Case e.Item.Tag(0)
                ' Program-level scripts are stored with "**" followed by the program name as their
                ' tablename.
                Case "SCRIPTPROGRAMMA"
                    If IsEsisteScriptTabella("**" & mmain.nomeprogramma, e.Item.Tag(1)) = True Then
                        mmain.FM.VisualizzaErrore(mmain.nt.TR("SCRIPTALREADYEXISTPROG"))
                        Exit Sub
                    End If
                    AggiungiNuovaRigaTabella("**" & mmain.nomeprogramma, e.Item.Tag(1))
                ' The caption becomes the scriptname, and it must be unique among rows with the
                ' same tablename.
                Case "SCRIPTPROGRAMMA2"
                    Dim CAPTION As String = ""
                    If e.Item.Tag(1) = CPocketSell.TipoScript.Funzione Then
                        CAPTION = mmain.nt.CINPUT(mmain.nt.TR("NAMEFUNCTION"), mmain.nt.TR("FUNCTION"), False)
                    Else
                        CAPTION = mmain.nt.CINPUT(mmain.nt.TR("NAMEACTION"), mmain.nt.TR("ACTION"), False)
                    End If
                    If CAPTION = "" Then Exit Sub
                    If IsEsisteScriptTabellaAzione("**" & mmain.nomeprogramma, CAPTION) = True Then
                        mmain.FM.VisualizzaErrore(mmain.nt.TR("SCRIPTACTALREADYEXISTPROG"))
                        Exit Sub
                    End If
                    AggiungiNuovaRigaTabella("**" & mmain.nomeprogramma, e.Item.Tag(1), CAPTION)
                ' Program buttons use "&&" followed by the program name as tablename, and their
                ' captions are not checked for duplicates.
                Case "SCRIPTPROGRAMMA3"
                    Dim CAPTION As String = mmain.nt.CINPUT(mmain.nt.TR("BUTTONPROGRAM"), mmain.nt.TR("BUTTON"), False)
                    If CAPTION = "" Then Exit Sub
                    AggiungiNuovaRigaTabella("&&" & mmain.nomeprogramma, e.Item.Tag(1), CAPTION)
                Case "SCRIPTPROGRAMMA4"
                    AggiungiNuovaRigaTabella("**" & mmain.nomeprogramma, e.Item.Tag(1))
                ' The section script asks for a card and adds the row without any existence check.
                Case "SCRIPTPROGRAMMA5"
                    Dim T As String = mmain.nt.SceltaTabella(mmain.nt.TR("SELECTCARD"))
                    If T = "" Then Exit Sub
                    AggiungiNuovaRigaTabella(T, e.Item.Tag(1))
                ' Single-event card scripts go through IsEsisteScriptTabella before the row is
                ' added.
                Case "SCRIPTSCHEDA"
                    Dim TA As String = mmain.nt.SceltaTabella(mmain.nt.TR("SELECTCARD"))
                    If TA = "" Then Exit Sub
                    If IsEsisteScriptTabella(TA, e.Item.Tag(1)) = True Then
                        mmain.FM.VisualizzaErrore(mmain.nt.TR("SCRIPTALREADYEXISTCARD"))
                        Exit Sub
                    End If
                    AggiungiNuovaRigaTabella(TA, e.Item.Tag(1))
                Case "SCRIPTSCHEDA2"
                    Dim TA As String = mmain.nt.SceltaTabella(mmain.nt.TR("SELECTCARD"))
                    If TA = "" Then Exit Sub
                    Dim CAPTION As String = mmain.nt.CINPUT(mmain.nt.TR("NAMEACTION"), mmain.nt.TR("ACTION"), False)
                    If CAPTION = "" Then Exit Sub
                    If IsEsisteScriptTabellaAzione(TA, CAPTION) = True Then
                        mmain.FM.VisualizzaErrore(mmain.nt.TR("SCRIPTACTALREADYEXISTCARD"))
                        Exit Sub
                    End If
                    AggiungiNuovaRigaTabella(TA, e.Item.Tag(1), CAPTION)
                ' Card buttons are stored under "&&B-" followed by the program name, not under a
                ' chosen card.
                Case "SCRIPTSCHEDA3"
                    Dim CAPTION As String = mmain.nt.CINPUT(mmain.nt.TR("BUTTONFORM"), mmain.nt.TR("BUTTON"), False)
                    If CAPTION = "" Then Exit Sub
                    AggiungiNuovaRigaTabella("&&B-" & mmain.nomeprogramma, e.Item.Tag(1), CAPTION)
                ' Print actions ask for a card and a name, and share the card duplicate-name
                ' message with card actions.
                Case "AZIONESTAMPASCHEDA"
                    Dim TA As String = mmain.nt.SceltaTabella(mmain.nt.TR("SELECTCARD"))
                    If TA = "" Then Exit Sub
                    Dim CAPTION As String = mmain.nt.CINPUT(mmain.nt.TR("NAMEACTION"), mmain.nt.TR("PRINTER"), False)
                    If CAPTION = "" Then Exit Sub
                    If IsEsisteScriptTabellaAzione(TA, CAPTION) = True Then
                        mmain.FM.VisualizzaErrore(mmain.nt.TR("SCRIPTACTALREADYEXISTCARD"))
                        Exit Sub
                    End If
                    AggiungiNuovaRigaTabella(TA, e.Item.Tag(1), CAPTION)
                ' Table event scripts mirror the card flow but ask with the SELECTTABLE prompt and
                ' use the table-specific messages.
                Case "SCRIPTTABELLA"
                    Dim TA As String = mmain.nt.SceltaTabella(mmain.nt.TR("SELECTTABLE"))
                    If TA = "" Then Exit Sub
                    If IsEsisteScriptTabella(TA, e.Item.Tag(1)) = True Then
                        mmain.FM.VisualizzaErrore(mmain.nt.TR("SCRIPTALREADYEXISTTAB"))
                        Exit Sub
                    End If
                    AggiungiNuovaRigaTabella(TA, e.Item.Tag(1))
                Case "SCRIPTTABELLA2"
                    Dim TA As String = mmain.nt.SceltaTabella(mmain.nt.TR("SELECTTABLE"))
                    If TA = "" Then Exit Sub
                    Dim CAPTION As String = mmain.nt.CINPUT(mmain.nt.TR("NAMEACTION"), mmain.nt.TR("ACTION"), False)
                    If CAPTION = "" Then Exit Sub
                    If IsEsisteScriptTabellaAzione(TA, CAPTION) = True Then
                        mmain.FM.VisualizzaErrore(mmain.nt.TR("SCRIPTACTALREADYEXISTTAB"))
                        Exit Sub
                    End If
                    AggiungiNuovaRigaTabella(TA, e.Item.Tag(1), CAPTION)
            End Select
        Catch ex As Exception
            mmain.FM.VisualizzaErrore(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True as soon as any row in the grid table has both this tablename and this
    ''' scriptname. Rows removed with ELIMINA are no longer in the table, so their names can be
    ''' reused before saving.
    ''' </summary>
    Public Function IsEsisteScriptTabellaAzione(ByVal NomeTabella As String, ByVal NomeAzione As String) As Boolean
        Dim T As DataTable = Me.CTabella1.TabellaDati
        For Each R As DataRow In T.Rows
            ' Both comparisons are evaluated for every row, because And does not short-circuit.
            If R.Item("tablename") = NomeTabella And R.Item("scriptname") = NomeAzione Then
                Return True
            End If
        Next
        Return False
    End Function

    Public Function IsEsisteScriptTabella(ByVal NomeTabella As String, ByVal TipoScript As CPocketSell.TipoScript) As Boolean
        Return False
    End Function

    ''' <summary>
    ''' Appends a blank row from AggiungiRigaVuota and fills it with defaults: the given table, the
    ''' type caption as scriptname when no name is given, and an encrypted body of
    ''' {"D-ONE":"0","BODY":""}. It also sets category mask 1, client mask 15 and an ind one above
    ''' the current maximum. The row is flagged NN, so the next Salva inserts it.
    ''' </summary>
    Public Sub AggiungiNuovaRigaTabella(ByVal NomeTabella As String, ByVal Tipo As CPocketSell.TipoScript, Optional ByVal NomeScript As String = "")
        Dim T As DataTable = Me.CTabella1.TabellaDati
        ' On failure the message comes from mmain.errore as filled by AggiungiRigaVuota, and no
        ' row is changed.
        Dim RIGA As DataRow = mmain.DB.AggiungiRigaVuota(mmain.nt.sistema, T, mmain.errore)
        If IsNothing(RIGA) = True Then
            mmain.FM.VisualizzaErrore(mmain.errore.MessaggioErrore)
            Exit Sub
        End If
        Me.CTabella1.vistagriglia.BeginDataUpdate()
        RIGA.Item("tablename") = NomeTabella
        ' An empty NomeScript falls back to the type's caption.
        If NomeScript = "" Then
            RIGA.Item("scriptname") = mmain.nt.ListaTipiScript.Item(Tipo)(1)
        Else
            RIGA.Item("scriptname") = NomeScript
        End If
        RIGA.Item("scripttype") = Tipo
        RIGA.Item("tscripttype") = mmain.nt.ListaTipiScript.Item(Tipo)(1)
        RIGA.Item("NN") = True
        RIGA.Item("tedita") = mmain.nt.tr("EDIT1")
        ' The D-ONE value "0" lets users who are not superu open the script in ApriScript.
        Dim PROPS As New Dictionary(Of String, String)
        PROPS.Add("D-ONE", CStr(0))
        PROPS.Add("BODY", "")
        RIGA.Item("scriptbody") = mmain.nt.CRIPTA(Newtonsoft.Json.JsonConvert.SerializeObject(PROPS), "")
        ' Both masks are stored together with their display texts, because SalvaRiga rebuilds the
        ' masks from those texts.
        RIGA.Item("scriptenable") = 1
        RIGA.Item("tabilitato") = mmain.db.GeneraStringaCategorieUtenti(mmain.nt.sistema, RIGA.Item("scriptenable"))
        ' 15 sets the four low client bits, which include bit 1 that SalvaRiga requires before
        ' loading the script in memory.
        RIGA.Item("scriptclient") = 15
        RIGA.Item("ttipo_client") = mmain.db.GeneraStringaCategorieClientSO(RIGA.Item("scriptclient"))
        ' The new row is already in T but its ind is not set yet, so the maximum comes from the
        ' other non-deleted rows. With existing ind values 1, 3 and 7 the new row gets 8.
        Dim MAX As Integer = 0
        For Each R As DataRow In T.Rows
            If R.RowState <> DataRowState.Deleted Then
                If R.Item("ind") > MAX Then MAX = R.Item("ind")
            End If
        Next
        RIGA.Item("ind") = MAX + 1
        Me.CTabella1.vistagriglia.EndDataUpdate()
    End Sub

    ''' <summary>
    ''' Opens the help link registered under "script", and shows the error if it cannot be opened.
    ''' </summary>
    Private Sub CTabella1_PremutoGuida(sender As Object) Handles CTabella1.PremutoGuida
        If mmain.nt.LinkRedirect("script", mmain.errore) = False Then mmain.FM.VisualizzaErrore(mmain.errore.MessaggioErrore)
    End Sub

    ''' <summary>
    ''' Double-clicking a row opens it in the script editor, just like the tedita hyperlink.
    ''' </summary>
    Private Sub CTabella1_DoppioClickRiga(Sender As CTabella, Riga As DataRow) Handles CTabella1.DoppioClickRiga
        ApriScript(Riga)
    End Sub

End Class
