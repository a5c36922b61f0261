' Manages the accounts and databases the program knows about through two grids: CTabella4 lists
' the accounts held in NT.AccountMCP, and CTabella5 lists the databases (CSistema objects) of the
' account focused in the first grid. CaricaDataBase builds the tables behind both grids, and
' SelezionaAccount refills the database rows whenever focus moves to another account;
' NomeAccountAttuale records which account that is. Toolbar buttons either act directly or open a
' popup menu whose items carry a verb in Tag(0), and PremoBottonePOP carries out the chosen verb.
' Most verbs change the in-memory settings, persist them with NT.SalvaSettaggiMCP and then call
' CaricaDataBase again so the grids match what was saved. PreparaModello builds an export package
' from tables the user picks.
Imports System.Data.OleDb
Imports System.Drawing
Imports DevExpress.XtraTab
Imports System.ComponentModel
Imports DevExpress.XtraBars.Localization
Imports DevExpress.XtraBars.Docking2010
Imports System.IO
Imports System.Windows.Forms
Imports System.IO.Ports
Imports System.Text
Imports System.Drawing.Drawing2D
Imports System.Security.Cryptography
Imports DevExpress.XtraCharts
Imports DevExpress.XtraGrid
Imports System.Data.SqlClient
Imports FastColoredTextBoxNS
Imports Zenrerex.CPocketSell
Imports DevExpress.XtraBars
Imports Ionic.Zip
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports System.Net

Partial Friend Class CEditorDataBase
    ''' <summary>
    ''' Name of the account whose databases CTabella5 currently shows; SelezionaAccount is the only
    ''' place that sets it. The add, edit and double-click handlers use it as the key into
    ''' NT.AccountMCP. It stays empty until SelezionaAccount first runs, and CaricaDataBase only
    ''' calls SelezionaAccount when at least one account exists.
    ''' </summary>
    Private NomeAccountAttuale As String = ""

    ''' <summary>
    ''' Builds the control: after the designer setup it adds the extra command button to both grids
    ''' for one combination of user flags, then applies the shared background colour to the control,
    ''' its layout panel and both grids.
    ''' </summary>
    Sub New()
        ' Chiamata richiesta da Progettazione Windows Form.
        InitializeComponent()
        ' The added button sends the verb "D-ONE", which each grid's button handler turns into its
        ' own popup menu.
        If NT.SuperU And Not NT.SuperW Then
            CTabella4.AggiungiBottone(NT.TR("D-ONECOMMAND"), "D-ONE", My.Resources.Resources.done24)
            CTabella5.AggiungiBottone(NT.TR("D-ONECOMMAND"), "D-ONE", My.Resources.Resources.done24)
        End If
        Me.BackColor = NT.ColoreSfondo
        TableLayoutPanel2.BackColor = NT.ColoreSfondo
        CTabella4.Sfondo = NT.ColoreSfondo
        CTabella5.Sfondo = NT.ColoreSfondo
        ' With the tab headers hidden, the user cannot switch pages of XtraTabControl1 by
        ' clicking; only code can change the page.
        XtraTabControl1.ShowTabHeader = DevExpress.Utils.DefaultBoolean.False
    End Sub

    ''' <summary>
    ''' Rebuilds the data behind both grids from NT.AccountMCP and returns True on success. Grid
    ''' columns and extra buttons are created only while a grid has no columns, so the many handlers
    ''' that call this again after each change do not stack duplicate columns or buttons. Each call
    ''' replaces the table objects with new ones and then focuses on the first account in key order,
    ''' not the one focused before. On any exception it returns False with code "E197" and the
    ''' exception text in errore.
    ''' </summary>
    Public Function CaricaDataBase(ByRef errore As CErrore) As Boolean
        ' The caller passes a shared error object, so it is cleared first; otherwise a code left
        ' by an earlier call would look like a failure of this one.
        errore.Reset()
        Try
            Dim PrimoAccount As String = ""
            ' Filtering, sorting and column moves are turned off on both grids, so row order
            ' follows the order in which rows are added to the tables.
            CTabella4.VistaGriglia.OptionsCustomization.AllowFilter = False
            CTabella4.VistaGriglia.OptionsCustomization.AllowSort = False
            CTabella4.VistaGriglia.OptionsCustomization.AllowColumnMoving = False
            CTabella5.VistaGriglia.OptionsCustomization.AllowFilter = False
            CTabella5.VistaGriglia.OptionsCustomization.AllowSort = False
            CTabella5.VistaGriglia.OptionsCustomization.AllowColumnMoving = False
            CTabella5.VistaGriglia.OptionsView.ColumnAutoWidth = False
            CTabella4(CTabella.TipoBottone.Aggiungi) = True
            CTabella4(CTabella.TipoBottone.Elimina) = True
            CTabella4.VisualizzaBottone(CTabella.TipoBottone.Su) = False
            CTabella4.VisualizzaBottone(CTabella.TipoBottone.Giu) = False
            ' Only users with the admin option on the current system see the add and delete
            ' buttons for accounts; the others can only browse.
            If Not NT.Sistema.OpzioniAdmin Then
                CTabella4.VisualizzaBottone(CTabella.TipoBottone.Aggiungi) = False
                CTabella4.VisualizzaBottone(CTabella.TipoBottone.Elimina) = False
            End If

            ' Table behind the account grid: the account name, a per-row GUID and CC, which is 5
            ' for the account that is currently in use and 0 for every other account.
            Dim DATAACCOUNT As New DataTable
            Dim COLONNA As New DataColumn
            COLONNA.ColumnName = "nomeaccount"
            COLONNA.DataType = System.Type.GetType("System.String")
            DATAACCOUNT.Columns.Add(COLONNA)
            COLONNA = New DataColumn
            COLONNA.ColumnName = "gguid"
            COLONNA.DataType = System.Type.GetType("System.String")
            DATAACCOUNT.Columns.Add(COLONNA)
            COLONNA = New DataColumn
            COLONNA.ColumnName = "CC"
            COLONNA.DataType = System.Type.GetType("System.Int32")
            DATAACCOUNT.Columns.Add(COLONNA)

            ' The column count tells whether this is the first load. The single account column is
            ' created once, and the settings buttons are hidden at that time.
            If CTabella4.VistaGriglia.Columns.Count = 0 Then
                CTabella4.VisualizzaBottoniSettaggi = False
                ' AggiungiColonnaGriglia returns the new column or Nothing; a Nothing result stops
                ' the load and returns False with whatever the call wrote into errore.
                If IsNothing(DB.AggiungiColonnaGriglia(NT.Sistema, CTabella4.VistaGriglia, CTabella4, New CDati.CCampo(CDati.TipoCampo.Testo, "nomeaccount", NT.TR("ACCOUNT"), 150, NT.ColoreTestoColonna, NT.ColoreSfondoColonna), False, errore, False)) Then Return False
            End If

            ' The keys are copied into a list first, so the loop enumerates a fixed snapshot
            ' rather than the live key collection.
            Dim ELENCOACCOUNT As New List(Of String)(NT.AccountMCP.Keys)
            For Each Chiave As String In ELENCOACCOUNT
                Dim RIGA As DataRow = DATAACCOUNT.NewRow
                ' A new GUID is made for every row on every load, so this value cannot identify an
                ' account from one call to the next; the handlers use nomeaccount instead.
                RIGA("gguid") = Guid.NewGuid.ToString
                RIGA("nomeaccount") = NT.AccountMCP(Chiave).NomeAccount
                If NT.AccountAttuale = RIGA("nomeaccount") Then
                    RIGA("CC") = 5
                Else
                    RIGA("CC") = 0
                End If
                DATAACCOUNT.Rows.Add(RIGA)
                ' Keeps the first name in enumeration order. It is used at the end to focus that
                ' account and fill the database grid.
                If PrimoAccount = "" Then PrimoAccount = RIGA("nomeaccount")
            Next
            ' Assigning a new DataTable replaces the grid's previous rows instead of appending to
            ' them.
            CTabella4.TabellaDati = DATAACCOUNT

            ' The database grid's buttons are added only while the grid has no columns. Import is
            ' offered only to SuperU users. The update button starts hidden, and SelezionaAccount
            ' shows it for registered accounts.
            If CTabella5.VistaGriglia.Columns.Count = 0 Then
                CTabella5.AggiungiBottone(NT.TR("EDIT1"), "EDITADB", My.Resources.Resources.edita16nero)
                CTabella5.AggiungiBottone(NT.TR("EXPORTDB"), "ESPORTASTRUTTURA", My.Resources.Resources.esporta16)
                If NT.SuperU Then
                    CTabella5.AggiungiBottone(NT.TR("IMPORTDB"), "IMPORTASTRUTTURA", My.Resources.Resources.importa16)
                End If
                CTabella5.AggiungiBottone(NT.TR("UPDATE"), "AGGIORNA", My.Resources.Resources.refresh16)
                CTabella5.VisualizzaBottone("AGGIORNA") = False
                CTabella5.VisualizzaBottoneTabella = False
                CTabella5.VisualizzaBottoneGuida = True
                CTabella5.VisualizzaBottone(CTabella.TipoBottone.Su) = False
                CTabella5.VisualizzaBottone(CTabella.TipoBottone.Giu) = False
                CTabella5.VistaGriglia.OptionsSelection.MultiSelect = False
                CTabella5(CTabella.TipoBottone.Aggiungi) = True
                CTabella5(CTabella.TipoBottone.Elimina) = True
            End If

            ' Table behind the database grid. matricola holds CSistema.NomeSistema, which every
            ' handler uses to find the CSistema behind a row, and nomeaccount tells which account
            ' list to search. stringadatabase is kept in the table but is not given a visible
            ' column below.
            Dim DATAELENCO As New DataTable
            COLONNA = New DataColumn
            COLONNA.ColumnName = "database"
            COLONNA.DataType = System.Type.GetType("System.String")
            DATAELENCO.Columns.Add(COLONNA)
            COLONNA = New DataColumn
            COLONNA.ColumnName = "gguid"
            COLONNA.DataType = System.Type.GetType("System.String")
            DATAELENCO.Columns.Add(COLONNA)
            COLONNA = New DataColumn
            COLONNA.ColumnName = "matricola"
            COLONNA.DataType = System.Type.GetType("System.String")
            DATAELENCO.Columns.Add(COLONNA)
            COLONNA = New DataColumn
            COLONNA.ColumnName = "seme"
            COLONNA.DataType = System.Type.GetType("System.String")
            DATAELENCO.Columns.Add(COLONNA)
            COLONNA = New DataColumn
            COLONNA.ColumnName = "percorso"
            COLONNA.DataType = System.Type.GetType("System.String")
            DATAELENCO.Columns.Add(COLONNA)
            COLONNA = New DataColumn
            COLONNA.ColumnName = "tipo"
            COLONNA.DataType = System.Type.GetType("System.String")
            DATAELENCO.Columns.Add(COLONNA)
            COLONNA = New DataColumn
            COLONNA.ColumnName = "stringadatabase"
            COLONNA.DataType = System.Type.GetType("System.String")
            DATAELENCO.Columns.Add(COLONNA)
            COLONNA = New DataColumn
            COLONNA.ColumnName = "nomeaccount"
            COLONNA.DataType = System.Type.GetType("System.String")
            DATAELENCO.Columns.Add(COLONNA)
            COLONNA = New DataColumn
            COLONNA.ColumnName = "taglia"
            COLONNA.DataType = System.Type.GetType("System.String")
            DATAELENCO.Columns.Add(COLONNA)
            COLONNA = New DataColumn
            COLONNA.ColumnName = "scadenza"
            COLONNA.DataType = System.Type.GetType("System.String")
            DATAELENCO.Columns.Add(COLONNA)

            ' First load only: adds the visible columns, each with a fixed width, a white cell
            ' background and an empty tooltip. The path column is left free-width at 450 pixels
            ' because auto column width was turned off above.
            If CTabella5.VistaGriglia.Columns.Count = 0 Then
                Dim ColDatabase As DevExpress.XtraGrid.Columns.GridColumn = DB.AggiungiColonnaGriglia(NT.Sistema, CTabella5.VistaGriglia, CTabella5, New CDati.CCampo(CDati.TipoCampo.Testo, "database", NT.TR("DATABASE"), 150, NT.ColoreTestoColonna, NT.ColoreSfondoColonna), False, errore, False)
                ColDatabase.ToolTip = ""
                ColDatabase.OptionsColumn.FixedWidth = True
                ColDatabase.AppearanceCell.BackColor = Color.White
                Dim ColSeme As DevExpress.XtraGrid.Columns.GridColumn = DB.AggiungiColonnaGriglia(NT.Sistema, CTabella5.VistaGriglia, CTabella5, New CDati.CCampo(CDati.TipoCampo.Testo, "seme", NT.TR("SEED"), 150, NT.ColoreTestoColonna, NT.ColoreSfondoColonna), False, errore, False)
                ColSeme.ToolTip = ""
                ColSeme.OptionsColumn.FixedWidth = True
                ColSeme.AppearanceCell.BackColor = Color.White
                Dim ColMatricola As DevExpress.XtraGrid.Columns.GridColumn = DB.AggiungiColonnaGriglia(NT.Sistema, CTabella5.VistaGriglia, CTabella5, New CDati.CCampo(CDati.TipoCampo.Testo, "matricola", NT.TR("MREGISTER"), 150, NT.ColoreTestoColonna, NT.ColoreSfondoColonna), False, errore, False)
                ColMatricola.OptionsColumn.FixedWidth = True
                ColMatricola.AppearanceCell.BackColor = Color.White
                ColMatricola.ToolTip = ""
                Dim ColTipo As DevExpress.XtraGrid.Columns.GridColumn = DB.AggiungiColonnaGriglia(NT.Sistema, CTabella5.VistaGriglia, CTabella5, New CDati.CCampo(CDati.TipoCampo.Testo, "tipo", NT.TR("TYPE"), 80, NT.ColoreTestoColonna, NT.ColoreSfondoColonna), False, errore, False)
                ColTipo.OptionsColumn.FixedWidth = True
                ColTipo.AppearanceCell.BackColor = Color.White
                ColTipo.ToolTip = ""
                Dim ColTaglia As DevExpress.XtraGrid.Columns.GridColumn = DB.AggiungiColonnaGriglia(NT.Sistema, CTabella5.VistaGriglia, CTabella5, New CDati.CCampo(CDati.TipoCampo.Testo, "taglia", NT.TR("SIZECLOUD"), 40, NT.ColoreTestoColonna, NT.ColoreSfondoColonna), False, errore, False)
                ColTaglia.OptionsColumn.FixedWidth = True
                ColTaglia.AppearanceCell.BackColor = Color.White
                ColTaglia.ToolTip = ""
                Dim ColScadenza As DevExpress.XtraGrid.Columns.GridColumn = DB.AggiungiColonnaGriglia(NT.Sistema, CTabella5.VistaGriglia, CTabella5, New CDati.CCampo(CDati.TipoCampo.Testo, "scadenza", NT.TR("SCADCLOUD"), 120, NT.ColoreTestoColonna, NT.ColoreSfondoColonna), False, errore, False)
                ColScadenza.OptionsColumn.FixedWidth = True
                ColScadenza.AppearanceCell.BackColor = Color.White
                ColScadenza.ToolTip = ""
                Dim ColPercorso As DevExpress.XtraGrid.Columns.GridColumn = DB.AggiungiColonnaGriglia(NT.Sistema, CTabella5.VistaGriglia, CTabella5, New CDati.CCampo(CDati.TipoCampo.Testo, "percorso", NT.TR("DBPATH"), 450, NT.ColoreTestoColonna, NT.ColoreSfondoColonna), False, errore, False)
                ColPercorso.AppearanceCell.BackColor = Color.White
                ColPercorso.ToolTip = ""
            End If
            ' Only the empty schema is attached here. The rows come from SelezionaAccount, which
            ' clears and refills this same table.
            CTabella5.TabellaDati = DATAELENCO
            CTabella5.VistaGriglia.OptionsView.ShowAutoFilterRow = True

            ' With no accounts, the database grid keeps an empty table and NomeAccountAttuale
            ' stays as it was.
            If PrimoAccount <> "" Then SelezionaAccount(PrimoAccount)
        Catch ex As Exception
            errore.CodiceErrore = "E197"
            errore.MessaggioErrore = ex.Message
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Handles the account grid's buttons. "D-ONE" opens a menu with the delete-all and
    ''' disconnect-all verbs. "AGGIUNGI" runs the add-account dialog and then reloads. "ELIMINA"
    ''' removes the focused account after confirmation, saves, and ends the program when the removed
    ''' account was the one in use or no account is left.
    ''' </summary>
    Private Sub CTabella4_EventoBottonePremuto(sender As Object, e As DevExpress.XtraBars.Docking2010.ButtonEventArgs, Verbo As String) Handles CTabella4.EventoBottonePremuto
        Try
            Select Case Verbo
                Case "D-ONE"
                    ' The popup menu is shared, so it is reset before new items are added. Each
                    ' item's Tag array starts with the verb that PremoBottonePOP reads from
                    ' Tag(0). The items gathered in FM.BottoniMenuPop are then loaded into FM.PM
                    ' and shown at the mouse position.
                    FM.ResettaPopMenu()
                    AddHandler FM.AggiungiVocePopMenu(NT.TR("DELETEALL"), New Object() {"ELIMINATUTTO"}, My.Resources.Resources.bomb32, True).ItemClick, AddressOf PremoBottonePOP
                    AddHandler FM.AggiungiVocePopMenu(NT.TR("DISCONNECTALL"), New Object() {"SCOLLEGATUTTO"}, My.Resources.Resources.disconnect32, True).ItemClick, AddressOf PremoBottonePOP
                    FM.PM.AddItems(FM.BottoniMenuPop.ToArray)
                    FM.PM.ShowPopup(Control.MousePosition)
                Case "AGGIUNGI"
                    ' The dialog adds the account by itself. This handler only reloads afterwards,
                    ' so a cancelled dialog just causes an unneeded reload.
                    Dim FF As New FStart With {.Text = "Add new Account", .Storia = FStart.TipoStoria.AggiuntaNuovoAccount}
                    FF.ShowDialog()
                    If Not CaricaDataBase(Errore) Then FM.VisualizzaErrore(Errore.MessaggioErrore)
                Case "ELIMINA"
                    ' FocusedRowHandle yields no DataRow when nothing is focused, and that case is
                    ' reported to the user instead of being handled.
                    Dim RIGA As DataRow = CTabella4.VistaGriglia.GetDataRow(CTabella4.VistaGriglia.FocusedRowHandle)
                    If IsNothing(RIGA) Then
                        FM.VisualizzaErrore(NT.TR("SELACTOSCOL"))
                        Return
                    End If
                    Dim Attuale As Boolean = False
                    ' Whether the account is the one in use is worked out before it is removed,
                    ' because afterwards its name can no longer be compared with a live entry.
                    If NT.AccountAttuale = RIGA("nomeaccount") Then Attuale = True
                    ' The "*A*" marker in the translated prompt is replaced with the account name
                    ' before the yes/no box is shown.
                    If NT.CBOX(Replace(NT.TR("SCOLACC"), "*A*", RIGA("nomeaccount")), FMessaggio.TipoPulsanti.SINO, FMessaggio.TipoIcona.Domanda, "OK") = FMessaggio.TipoMessaggio.No Then Return
                    ' CStr is needed because the DataRow returns an Object and the dictionary key
                    ' is a String.
                    NT.AccountMCP.Remove(CStr(RIGA("nomeaccount")))
                    If Not NT.SalvaSettaggiMCP(NT.AccountMCP, NT.CNMCP, Errore) Then
                        FM.VisualizzaErrore(Errore.MessaggioErrore)
                        Return
                    End If
                    ' End stops the whole process at once. Nothing after this line runs, and the
                    ' current database cannot stay open once its account is gone.
                    If Attuale Or NT.AccountMCP.Count = 0 Then End
                    If Not CaricaDataBase(Errore) Then FM.VisualizzaErrore(Errore.MessaggioErrore)
            End Select
        Catch ex As Exception
            FM.VisualizzaErrore(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Handles the database grid's buttons. Several verbs open popup menus that PremoBottonePOP
    ''' finishes. "AGGIORNA" syncs the current account, "AGGIUNGI" adds a database to the displayed
    ''' account, and "ELIMINA" disconnects the focused database from that account. The CSistema for
    ''' a row is found by matching its matricola against NomeSistema in the account's Sistemi.
    ''' </summary>
    Private Sub CTabella5_EventoBottonePremuto(sender As Object, e As DevExpress.XtraBars.Docking2010.ButtonEventArgs, Verbo As String) Handles CTabella5.EventoBottonePremuto
        Try
            Select Case Verbo
                Case "EDITADB"
                    ' The edit menu always starts with the rename item. The extra items depend on
                    ' the focused database, and when no database matches, the handler returns
                    ' before the menu is shown.
                    FM.ResettaPopMenu()
                    AddHandler FM.AggiungiVocePopMenu(NT.TR("RENAME"), New Object() {"CAMBIANOME"}, My.Resources.Resources.edit32, True).ItemClick, AddressOf PremoBottonePOP
                    Dim RIGA As DataRow = CTabella5.VistaGriglia.GetDataRow(CTabella5.VistaGriglia.FocusedRowHandle)
                    If Not IsNothing(RIGA) Then
                        Dim SS As CSistema = Nothing
                        For Each cc As CSistema In NT.AccountMCP(NomeAccountAttuale).Sistemi
                            If cc.NomeSistema = RIGA("matricola") Then
                                SS = cc
                                Exit For
                            End If
                        Next
                        If IsNothing(SS) Then Return
                        ' Connecting an existing file is offered only for Access databases on
                        ' which the user is administrator. The row is passed in Tag(1) so the verb
                        ' knows which entry to change.
                        If SS.TipoDB = CDati.TipoDataBase.Access And SS.Amministratore Then
                            AddHandler FM.AggiungiVocePopMenu(NT.TR("CONNECTDBEXIST"), New Object() {"COLLEGADATABASE", RIGA}, My.Resources.Resources.database_add32, True).ItemClick, AddressOf PremoBottonePOP
                        End If
                        ' SQL conversion and the key items act on NT.Sistema, so they are offered
                        ' only when the focused row is the database currently open.
                        If SS.NomeSistema = NT.Sistema.NomeSistema Then
                            AddHandler FM.AggiungiVocePopMenu(NT.TR("CONVERTINSQL"), New Object() {"TRASFORMAINSQL", RIGA}, My.Resources.Resources.sqlserver32, True).ItemClick, AddressOf PremoBottonePOP
                            ' Key items appear only when encrypted fields exist: a copy item when
                            ' a key is already set, otherwise an insert item that then decrypts
                            ' the stored values.
                            If DB.RecuperaCampiCriptati(NT.Sistema).Count > 0 Then
                                If NT.Sistema.ChiaveCifratura <> "" Then
                                    AddHandler FM.AggiungiVocePopMenu(NT.TR("COPYKEY"), New Object() {"CHIAVECIFRATURA", RIGA}, My.Resources.Resources.keyhand32, True).ItemClick, AddressOf PremoBottonePOP
                                Else
                                    AddHandler FM.AggiungiVocePopMenu(NT.TR("INSERTKEY2"), New Object() {"INSERISCICHIAVECIFRATURA", RIGA}, My.Resources.Resources.key32, True).ItemClick, AddressOf PremoBottonePOP
                                End If
                            End If
                        End If
                    End If
                    FM.PM.AddItems(FM.BottoniMenuPop.ToArray)
                    FM.PM.ShowPopup(Control.MousePosition)
                ' Syncs the current account with the server. Only after a successful sync does it
                ' reload the grids, rebuild the main menu and confirm. The "not_logged" check runs
                ' whatever the earlier outcome, so it reacts to the code left by the last call
                ' that set one and then tries to refresh the account password.
                Case "AGGIORNA"
                    Dim SINCRO As New CSincro
                    If Not SINCRO.AggiornaAccount(NT.AccountMCP(NT.AccountAttuale), NT.Sistema, Errore) Then
                        FM.VisualizzaErrore(Errore.MessaggioErrore)
                    ElseIf Not CaricaDataBase(Errore) Then
                        FM.VisualizzaErrore(Errore.MessaggioErrore)
                    Else
                        FM.GeneraMenu(False, Errore)
                        FM.VisualizzaConferma(NT.TR("UPDATINGACCOUNTCORRECT"))
                    End If
                    If Errore.CodiceErrore = "not_logged" Then
                        If Not SINCRO.AggiornaPasswordAccount(NT.AccountMCP(NT.AccountAttuale), NT.Sistema, Errore) Then FM.VisualizzaErrore(Errore.MessaggioErrore)
                    End If
                Case "AGGIUNGI"
                    ' Opens the start dialog in add-database mode for the account shown in the
                    ' grid, then reloads so a database added there appears.
                    Dim FF As New FStart With {.SAccount = NT.AccountMCP(NomeAccountAttuale), .Storia = FStart.TipoStoria.AggiungiDataBase}
                    FF.ShowDialog()
                    If Not CaricaDataBase(Errore) Then FM.VisualizzaErrore(Errore.MessaggioErrore)
                Case "ELIMINA"
                    ' Counts every row of the underlying table, not just the rows left by the
                    ' auto-filter. With one database or none, the disconnect is refused, so an
                    ' account never loses its last database this way.
                    Dim Conta As Integer = 0
                    For Each RR As DataRow In CTabella5.TabellaDati.Rows
                        Conta += 1
                    Next
                    If Conta <= 1 Then
                        FM.VisualizzaErrore(NT.TR("IMPDISCONNECTDB"))
                        Return
                    End If
                    Dim RIGA As DataRow = CTabella5.VistaGriglia.GetDataRow(CTabella5.VistaGriglia.FocusedRowHandle)
                    If IsNothing(RIGA) Then
                        FM.VisualizzaErrore(NT.TR("SELDISCONNECTDB"))
                        Return
                    End If
                    ' The database currently open cannot be disconnected from here.
                    If NT.Sistema.NomeSistema = RIGA("matricola") Then
                        FM.VisualizzaErrore(NT.TR(""))
                        Return
                    End If
                    If NT.CBOX(NT.TR("DISCONNECTDB") & " """ & RIGA("database") & """?", FMessaggio.TipoPulsanti.SINO, FMessaggio.TipoIcona.Domanda, "OK") = FMessaggio.TipoMessaggio.No Then Return
                    ' Exit For follows Remove immediately, because going on with the For Each
                    ' after changing Sistemi would break the enumeration; only the first matching
                    ' entry is removed.
                    For Each cc As CSistema In NT.AccountMCP(NomeAccountAttuale).Sistemi
                        If cc.NomeSistema = RIGA("matricola") Then
                            NT.AccountMCP(NomeAccountAttuale).Sistemi.Remove(cc)
                            Exit For
                        End If
                    Next
                    If Not NT.SalvaSettaggiMCP(NT.AccountMCP, NT.CNMCP, Errore) Then
                        FM.VisualizzaErrore(Errore.MessaggioErrore)
                        Return
                    End If
                    If Not CaricaDataBase(Errore) Then
                        FM.VisualizzaErrore(Errore.MessaggioErrore)
                        Return
                    End If
                ' This menu offers seed change, opening the database file (Access only, with the
                ' CSistema itself in Tag(1)) and detaching from the cloud. The account is taken
                ' from the row's nomeaccount, which SelezionaAccount fills with the displayed
                ' account.
                Case "D-ONE"
                    FM.ResettaPopMenu()
                    AddHandler FM.AggiungiVocePopMenu(NT.TR("MODIFYSEED"), New Object() {"CAMBIASEME"}, My.Resources.Resources.ecology24, True).ItemClick, AddressOf PremoBottonePOP
                    Dim RIGA As DataRow = CTabella5.VistaGriglia.GetDataRow(CTabella5.VistaGriglia.FocusedRowHandle)
                    If Not IsNothing(RIGA) Then
                        Dim SS As CSistema = Nothing
                        For Each cc As CSistema In NT.AccountMCP(CStr(RIGA("nomeaccount"))).Sistemi
                            If cc.NomeSistema = RIGA("matricola") Then
                                SS = cc
                                Exit For
                            End If
                        Next
                        If Not IsNothing(SS) AndAlso SS.TipoDB = CDati.TipoDataBase.Access Then
                            AddHandler FM.AggiungiVocePopMenu(NT.TR("OPENDB"), New Object() {"APRIFILEDB", SS}, My.Resources.Resources.access232, True).ItemClick, AddressOf PremoBottonePOP
                        End If
                    End If
                    AddHandler FM.AggiungiVocePopMenu("Disconnect Cloud", New Object() {"STACCACLOUD"}, My.Resources.Resources.done32, True).ItemClick, AddressOf PremoBottonePOP
                    FM.PM.AddItems(FM.BottoniMenuPop.ToArray)
                    FM.PM.ShowPopup(Control.MousePosition)
                ' Export menu: the structure-only item comes first, structure plus data is added
                ' when the database's admin option is on, and the site-model item when the user is
                ' administrator of that database or SuperU. The items are gathered and passed
                ' together to AggiungiMenuPopMenu under the export heading. Without a focused row
                ' or a matching database, the handler returns and no menu is shown.
                Case "ESPORTASTRUTTURA"
                    FM.ResettaPopMenu()
                    Dim ELENCOVOCI As New List(Of BarItem)
                    Dim VOCE As BarItem = FM.AggiungiVocePopMenu(NT.TR(""), New Object() {"ESPORTASTRUTTURA"}, My.Resources.Resources.flow32, False)
                    AddHandler VOCE.ItemClick, AddressOf PremoBottonePOP
                    ELENCOVOCI.Add(VOCE)
                    Dim Admin As Boolean = False
                    Dim RIGA As DataRow = CTabella5.VistaGriglia.GetDataRow(CTabella5.VistaGriglia.FocusedRowHandle)
                    If IsNothing(RIGA) Then Return
                    Dim SS As CSistema = Nothing
                    For Each cc As CSistema In NT.AccountMCP(CStr(RIGA("nomeaccount"))).Sistemi
                        If cc.NomeSistema = RIGA("matricola") Then
                            SS = cc
                            Exit For
                        End If
                    Next
                    If IsNothing(SS) Then Return
                    If SS.OpzioniAdmin Then Admin = True
                    If Admin Then
                        VOCE = FM.AggiungiVocePopMenu(NT.TR(""), New Object() {"ESPORTASTRUTTURAEDATI"}, My.Resources.Resources.storage_432, False)
                        AddHandler VOCE.ItemClick, AddressOf PremoBottonePOP
                        ELENCOVOCI.Add(VOCE)
                    End If
                    If SS.Amministratore Or NT.SuperU Then
                        VOCE = FM.AggiungiVocePopMenu(NT.TR("BUILDMODELSITE"), New Object() {"MODELLOSITO"}, My.Resources.Resources.box32, False)
                        AddHandler VOCE.ItemClick, AddressOf PremoBottonePOP
                        ELENCOVOCI.Add(VOCE)
                    End If
                    If ELENCOVOCI.Count > 0 Then
                        FM.AggiungiMenuPopMenu(NT.TR("EXPORTDB"), My.Resources.Resources.export_database32, ELENCOVOCI, True)
                        FM.PM.AddItems(FM.BottoniMenuPop.ToArray)
                        FM.PM.ShowPopup(Control.MousePosition)
                    End If
                ' The import menu needs no row here, because PremoBottonePOP checks the focused
                ' row when an import verb is chosen.
                Case "IMPORTASTRUTTURA"
                    FM.ResettaPopMenu()
                    Dim ELENCOVOCI As New List(Of BarItem)
                    Dim VOCE As BarItem = FM.AggiungiVocePopMenu(NT.TR(""), New Object() {"IMPORTASTRUTTURA"}, Nothing, False)
                    AddHandler VOCE.ItemClick, AddressOf PremoBottonePOP
                    ELENCOVOCI.Add(VOCE)
                    VOCE = FM.AggiungiVocePopMenu(NT.TR(""), New Object() {"IMPORTASTRUTTURAEDATI"}, Nothing, False)
                    AddHandler VOCE.ItemClick, AddressOf PremoBottonePOP
                    ELENCOVOCI.Add(VOCE)
                    FM.AggiungiMenuPopMenu(NT.TR("IMPORTDB"), My.Resources.Resources.import_database32, ELENCOVOCI, True)
                    FM.PM.AddItems(FM.BottoniMenuPop.ToArray)
                    FM.PM.ShowPopup(Control.MousePosition)
            End Select
        Catch ex As Exception
            FM.VisualizzaErrore(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Exports the focused database as a package the user can trim table by table. It extracts
    ''' structure and records, drops the tables that are never exported, lets the user tick tables
    ''' in FSceltaSuTabella, removes the records of unticked tables, cleans the result, gathers the
    ''' file fields to bundle and writes the package with NT.SalvaPacchetto. It returns False with
    ''' codes E385/E386 for no row or no database, OPCN1 when the connection fails and E387 on any
    ''' other exception. Closing the table dialog with its X returns False without setting a
    ''' message.
    ''' </summary>
    Public Function PreparaModello(ByRef errore As CErrore) As Boolean
        ' Only the message is cleared here; the code is set on each failure path below.
        errore.MessaggioErrore = ""
        Try
            Dim RIGA As DataRow = CTabella5.VistaGriglia.GetDataRow(CTabella5.VistaGriglia.FocusedRowHandle)
            If IsNothing(RIGA) Then
                errore.CodiceErrore = "E385"
                errore.MessaggioErrore = NT.TR("")
                Return False
            End If
            Dim SS As CSistema = Nothing
            For Each cc As CSistema In NT.AccountMCP(CStr(RIGA("nomeaccount"))).Sistemi
                If cc.NomeSistema = RIGA("matricola") Then
                    SS = cc
                    Exit For
                End If
            Next
            If IsNothing(SS) Then
                errore.CodiceErrore = "E386"
                errore.MessaggioErrore = NT.TR("NOFINDDB")
                Return False
            End If
            ' The database currently open already has a live connection. Any other database gets a
            ' new OleDbConnection whose "**VOLUME**" token is replaced with NT.VolumeProgramma,
            ' and it is closed again at the end of a successful run.
            If SS.NomeSistema <> NT.Sistema.NomeSistema Then
                Try
                    SS.CN = New OleDbConnection
                    SS.CN.ConnectionString = Replace(SS.StringaDataBase, "**VOLUME**", NT.VolumeProgramma)
                    SS.CN.Open()
                Catch ex As Exception
                    errore.CodiceErrore = "OPCN1"
                    errore.MessaggioErrore = ex.Message
                    Return False
                End Try
            End If

            Dim SINCRO As New CSincro
            ' True is the same flag the structure-and-data export passes, so the extraction
            ' includes records under "sync_box" as well as the table list under "tables".
            Dim ESTRAZIONE As Dictionary(Of String, Object) = SINCRO.EstraiDataBase(SS, True, errore)
            If IsNothing(ESTRAZIONE) Then Return False
            ' Serialising and deserialising again turns the nested values into Json.NET types, so
            ' "sync_box" and "tables" can be enumerated as JObject items and cast to JArray for
            ' removal.
            ESTRAZIONE = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(JsonConvert.SerializeObject(ESTRAZIONE))

            ' Table for the selection dialog: table name, record count (Single), tick state as 0/1
            ' and CC, which is 5 when the table has records in the extraction and 0 otherwise.
            Dim DATATABELLE As New DataTable
            Dim COLONNA As New DataColumn
            COLONNA.ColumnName = "tabella"
            COLONNA.DataType = System.Type.GetType("System.String")
            DATATABELLE.Columns.Add(COLONNA)
            COLONNA = New DataColumn
            COLONNA.ColumnName = "numeror"
            COLONNA.DataType = System.Type.GetType("System.Single")
            DATATABELLE.Columns.Add(COLONNA)
            COLONNA = New DataColumn
            COLONNA.ColumnName = "seleziona"
            COLONNA.DataType = System.Type.GetType("System.Int32")
            DATATABELLE.Columns.Add(COLONNA)
            COLONNA = New DataColumn
            COLONNA.ColumnName = "CC"
            COLONNA.DataType = System.Type.GetType("System.Int32")
            DATATABELLE.Columns.Add(COLONNA)

            Dim FSCELTA As New FSceltaSuTabella
            FSCELTA.Text = NT.TR("EXPORTDB")
            ' Only the tick column is created with True in the fifth argument; the count and name
            ' columns are created with False.
            DB.AggiungiColonnaGriglia(SS, FSCELTA.CTabella1.VistaGriglia, FSCELTA.CTabella1, New CDati.CCampo(CDati.TipoCampo.Check, "seleziona", NT.TR("SEL."), 60), True, errore, False).OptionsColumn.FixedWidth = True
            DB.AggiungiColonnaGriglia(SS, FSCELTA.CTabella1.VistaGriglia, FSCELTA.CTabella1, New CDati.CCampo(CDati.TipoCampo.Testo, "numeror", NT.TR("NUMBERREC"), 80), False, errore, False).OptionsColumn.FixedWidth = True
            DB.AggiungiColonnaGriglia(SS, FSCELTA.CTabella1.VistaGriglia, FSCELTA.CTabella1, New CDati.CCampo(CDati.TipoCampo.Testo, "tabella", NT.TR("TABLE"), 80), False, errore, False)

            ' Tables that never go into a model. The loop below removes their records from
            ' "sync_box". Removing from a JArray during For Each breaks the enumerator, so each
            ' pass removes one match and restarts until a full pass removes nothing; for example,
            ' three excluded records take four passes.
            Dim Ripeti As Boolean = True
            Dim Escluse As New List(Of String)
            Escluse.Add("so_notifications")
            Escluse.Add("so_gridusers")
            Escluse.Add("so_localusers")
            Escluse.Add("so_my")
            Escluse.Add("so_dbversion")
            Escluse.Add("so_gridusers")
            Escluse.Add("so_tempimport")
            Escluse.Add("so_dashboard")
            Escluse.Add("so_settings")
            While Ripeti
                Ripeti = False
                For Each JO As JObject In ESTRAZIONE("sync_box")
                    If Escluse.Contains(JO("tablename").ToString) Then
                        CType(ESTRAZIONE("sync_box"), JArray).Remove(JO)
                        Ripeti = True
                        Exit For
                    End If
                Next
            End While

            Dim TabelleSistema As New List(Of String)
            Dim Aggiungi As Boolean = True
            Dim ElencoTabelle As New List(Of String)
            ' Every table from "tables" that is not excluded is sorted here: names starting with
            ' "so_" or "lo_" in any case go to TabelleSistema and are kept off the grid, and every
            ' other name becomes an unticked row.
            For Each JO As JObject In ESTRAZIONE("tables")
                If Not Escluse.Contains(JO("tablename").ToString) AndAlso JO("tablename").ToString <> "so_settings" Then
                    Aggiungi = True
                    ' Mid(name, 1, 3) gives the first three characters, or the whole name when it
                    ' is shorter, so a name like "so" does not match.
                    If LCase(Mid(JO("tablename").ToString, 1, 3)) = "so_" Or LCase(Mid(JO("tablename").ToString, 1, 3)) = "lo_" Then
                        Aggiungi = False
                        TabelleSistema.Add(JO("tablename").ToString)
                    End If
                    If Aggiungi Then
                        Dim NR As DataRow = DATATABELLE.NewRow
                        NR("tabella") = JO("tablename").ToString
                        NR("seleziona") = 0
                        ElencoTabelle.Add(CStr(NR("tabella")))
                        DATATABELLE.Rows.Add(NR)
                    End If
                End If
            Next
            ' Tables that appear only in "sync_box" records and not in "tables" still get a row,
            ' unless they are already listed, excluded or system tables.
            For Each JO As JObject In ESTRAZIONE("sync_box")
                If Not ElencoTabelle.Contains(JO("tablename").ToString) And Not Escluse.Contains(JO("tablename").ToString) And Not TabelleSistema.Contains(JO("tablename").ToString) AndAlso JO("tablename").ToString <> "so_settings" Then
                    Dim NR As DataRow = DATATABELLE.NewRow
                    NR("tabella") = JO("tablename").ToString
                    NR("seleziona") = 0
                    ElencoTabelle.Add(CStr(NR("tabella")))
                    DATATABELLE.Rows.Add(NR)
                End If
            Next
            ' Counts the "sync_box" records for each row's table. For example, a table with 12
            ' records shows 12 and gets CC 5; a table with none shows 0 and gets CC 0.
            For Each NR As DataRow In DATATABELLE.Rows
                Dim Conta As Integer = 0
                For Each JO As JObject In ESTRAZIONE("sync_box")
                    If NR("tabella") = JO("tablename").ToString Then Conta += 1
                Next
                NR("numeror") = Conta
                If Conta > 0 Then
                    NR("CC") = 5
                Else
                    NR("CC") = 0
                End If
            Next
            ' Rows whose name begins with lowercase "so_" start ticked. This test is
            ' case-sensitive, unlike the prefix test above.
            For Each NR As DataRow In DATATABELLE.Rows
                If Mid(CStr(NR("tabella")), 1, 3) = "so_" Then NR("seleziona") = 1
            Next
            ' Sorting the default view orders only what the dialog displays; the rows stay in
            ' insertion order inside the table.
            DATATABELLE.DefaultView.Sort = "tabella ASC"
            FSCELTA.CTabella1.VisualizzaBottoni = False
            FSCELTA.CTabella1.VisualizzaBottoniSettaggi = False
            FSCELTA.CTabella1.TabellaDati = DATATABELLE
            FSCELTA.ShowDialog()
            ' Closing the dialog with its X abandons the export.
            If FSCELTA.ChiusoConX Then Return False

            ' The wait cursor stays on during the save dialog and the packaging; the failure paths
            ' below set it back to Default before returning.
            FM.Cursor = Cursors.WaitCursor
            Dim SFD As New SaveFileDialog
            SFD.Filter = Replace(NT.TR("FILETYPE2"), "*n*", EstensionePacchetto)
            SFD.Title = NT.TR("NAMEMODELSITE")
            SFD.CheckPathExists = True
            SFD.FileName = SS.NomeSistema
            Dim RIS As DialogResult = SFD.ShowDialog
            If SFD.FileName = "" Or Not RIS = DialogResult.OK Then Return False
            ' An "estrazione.txt" left in the temp folder by an earlier run is deleted before the
            ' new package is built; the import path reads a file of that name from an extracted
            ' package.
            If File.Exists(NT.PercorsoTemp & "estrazione.txt") Then File.Delete(NT.PercorsoTemp & "estrazione.txt")

            ' The table is read back from the grid so that the user's ticks are taken into
            ' account.
            DATATABELLE = FSCELTA.CTabella1.TabellaDati
            For Each NomeTabella As String In TabelleSistema
                If Not Escluse.Contains(NomeTabella) Then
                    Dim NR As DataRow = DATATABELLE.NewRow
                    NR("tabella") = NomeTabella
                    NR("seleziona") = 1
                    ElencoTabelle.Add(CStr(NR("tabella")))
                End If
            Next

            ' For each unticked table, all of its "sync_box" records are removed with the same
            ' restart-on-removal loop used above. A ticked "info" table sets Info, which later
            ' adds its extra file tables.
            Dim Info As Boolean = False
            Ripeti = False
            For Each NR As DataRow In DATATABELLE.Rows
                If NR("seleziona") = 0 Then
                    Ripeti = True
                    While Ripeti
                        Ripeti = False
                        For Each JO As JObject In ESTRAZIONE("sync_box")
                            If NR("tabella") = JO("tablename").ToString Then
                                CType(ESTRAZIONE("sync_box"), JArray).Remove(JO)
                                Ripeti = True
                                Exit For
                            End If
                        Next
                    End While
                ElseIf NR("tabella") = "info" Then
                    Info = True
                End If
            Next

            ' PulisciEstrazioneDatabase gets the trimmed extraction and fills errore itself; this
            ' path only restores the cursor.
            If Not SINCRO.PulisciEstrazioneDatabase(ESTRAZIONE, SS, errore) Then
                FM.Cursor = Cursors.Default
                Return False
            End If

            ' TabelleFile lists the tables whose file fields are bundled: the "*welcome*" and
            ' "*logo*" entries first, then "info" and every name in its "additionals_tables"
            ' parameter when info was ticked, then each ticked table not already listed.
            Dim ElencoFile As New Dictionary(Of String, List(Of Object()))
            Dim TabelleFile As New List(Of String)
            TabelleFile.Add("*welcome*")
            TabelleFile.Add("*logo*")
            If Info Then
                TabelleFile.Add("info")
                Dim TB As CDati.CTabellaDB = DB.CreaCTabellaDB(SS, "info")
                If TB.Parametri.ContainsKey("additionals_tables") Then
                    For Each JV As JValue In TB.Parametri("additionals_tables")
                        TabelleFile.Add(JV.ToString)
                    Next
                End If
            End If
            Dim ConFile As Boolean = False
            For Each NR As DataRow In DATATABELLE.Rows
                ' ConFile becomes True only when a ticked table is added in this loop; "info" and
                ' its extra tables are already in the list, so they do not set it.
                If NR("seleziona") = 1 AndAlso Not TabelleFile.Contains(CStr(NR("tabella"))) Then
                    TabelleFile.Add(CStr(NR("tabella")))
                    ConFile = True
                End If
            Next
            ElencoFile = DB.ElencoCampiFileXEsportazione(SS, TabelleFile)
            ' For a cloud database with ticked file tables, the image files are downloaded before
            ' packaging. The field list comes from NT.Sistema.ElencoCampiFileImmagini.
            If ConFile And SS.Cloud Then
                Dim CampiImmagini As Dictionary(Of String, CDati.TipoCampo) = NT.Sistema.ElencoCampiFileImmagini(TabelleFile)
                If Not FM.ScaricaTuttiIFile(CampiImmagini, errore) Then Return False
            End If
            ' SalvaPacchetto writes the extraction together with the listed file fields to the
            ' chosen file name.
            If Not NT.SalvaPacchetto(SFD.FileName, ESTRAZIONE, errore, ElencoFile, SS) Then
                FM.Cursor = Cursors.Default
                Return False
            End If
            ' Closes only a connection that this method opened for a database other than the
            ' current one.
            If SS.NomeSistema <> NT.Sistema.NomeSistema AndAlso SS.CN.State = ConnectionState.Open Then
                SS.CN.Close()
                SS.CN = Nothing
            End If
        Catch ex As Exception
            errore.CodiceErrore = "E387"
            errore.MessaggioErrore = ex.Message
            FM.Cursor = Cursors.Default
            Return False
        End Try
        FM.Cursor = Cursors.Default
        Return True
    End Function

    ''' <summary>
    ''' Carries out the verb stored in Tag(0) of the clicked popup item; some verbs also read a
    ''' DataRow or a CSistema from Tag(1). The row-based verbs find their CSistema by matching the
    ''' focused row's matricola in the Sistemi of the row's account and report "NOFINDDB" when none
    ''' matches. Every exception raised here ends in a single error message.
    ''' </summary>
    Public Sub PremoBottonePOP(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs)
        Try
            Select Case e.Item.Tag(0)
                Case "CHIAVECIFRATURA"
                    ' Puts the current system's cipher key on the clipboard as plain text.
                    My.Computer.Clipboard.SetText(NT.Sistema.ChiaveCifratura)
                    FM.VisualizzaConferma("Chiave di cifratura copiata negli appunti")
                ' Asks for the cipher key and then decrypts every encrypted field in the current
                ' database in place. Each value is read as Base64, decrypted with TripleDES in ECB
                ' mode using the key's UTF-8 bytes and written back as text by gguid. Values that
                ' fail to decode or decrypt are skipped by the inner Catch and left unchanged; a
                ' failed UPDATE stops the run, leaving the rows already written decrypted.
                Case "INSERISCICHIAVECIFRATURA"
                    Dim FC As New FChiaveCifratura
                    FC.TipoInserimento = FChiaveCifratura.Tipo.InserimentoChiave
                    FC.TopMost = True
                    FC.Sistema = NT.Sistema
                    FC.ShowDialog()
                    ' Nothing is decrypted unless the dialog was confirmed and a key was actually
                    ' set.
                    If NT.Sistema.ChiaveCifratura = "" Or Not FC.Confermato Then Return
                    Dim TDES As New TripleDESCryptoServiceProvider
                    ' TripleDES accepts only 16- or 24-byte keys, so a key whose UTF-8 form has
                    ' another length makes this assignment throw, and the outer Catch reports it
                    ' before any row is touched.
                    TDES.Key = Encoding.UTF8.GetBytes(NT.Sistema.ChiaveCifratura)
                    TDES.Mode = CipherMode.ECB
                    Dim DECIFRA As ICryptoTransform = TDES.CreateDecryptor
                    Dim CAMPI As List(Of String) = DB.RecuperaCampiCriptati(NT.Sistema)
                    For Each CAMPO As String In CAMPI
                        ' Each entry returned by RecuperaCampiCriptati has the form
                        ' "table|column"; PARTI(0) is the table and PARTI(1) the column.
                        Dim PARTI() As String = Split(CAMPO, "|")
                        Dim DT As DataTable = NT.Sistema.Tabella("SELECT [" & PARTI(1) & "],gguid FROM " & PARTI(0))
                        For Each RR As DataRow In DT.Rows
                            Dim VALORE As String = Trim(RR(PARTI(1)))
                            Try
                                Dim BUFFER() As Byte = Convert.FromBase64String(VALORE)
                                ' The same decryptor is reused for every value. In ECB mode there
                                ' is no chaining, so each value decrypts on its own.
                                VALORE = Encoding.UTF8.GetString(DECIFRA.TransformFinalBlock(BUFFER, 0, BUFFER.Length))
                                ' Single quotes in the decrypted text are doubled so that they
                                ' stay inside the SQL string literal.
                                If Not NT.Sistema.EseguiSQL("UPDATE " & PARTI(0) & " SET " & PARTI(1) & " ='" & Replace(VALORE, "'", "''") & "' WHERE gguid='" & RR("gguid") & "'", Errore, "K2", True) Then
                                    FM.VisualizzaErrore(Errore.MessaggioErrore)
                                    Return
                                End If
                            Catch ex As Exception
                            End Try
                        Next
                    Next
                    ' The cached table list is cleared before the main menu is rebuilt, so the
                    ' rebuild does not start from the list held before the update.
                    DB.ElencoTabelleDB.Clear()
                    FM.GeneraMenu(True, Errore)
                Case "TRASFORMAINSQL"
                    ' The start dialog performs the conversion. A message and a reload follow only
                    ' when the dialog reports Conferma.
                    Dim FF As New FStart With {.SAccount = NT.AccountMCP(NT.AccountAttuale), .SSistema = NT.Sistema, .Storia = FStart.TipoStoria.TrasformaInSQLServer}
                    FF.ShowDialog()
                    If FF.Conferma Then
                        NT.CBOX(NT.TR(""), FMessaggio.TipoPulsanti.OK, FMessaggio.TipoIcona.Info, "OK")
                        If Not CaricaDataBase(Errore) Then FM.VisualizzaErrore(Errore.MessaggioErrore)
                    End If
                ' Points an Access database entry at another .mdb file chosen by the user. The
                ' permission test is repeated even though the menu item is offered only to
                ' administrators. The CSistema gets the new path, a Jet 4.0 connection string and
                ' the Access type, the settings are saved, and only the grid row's path cell is
                ' updated.
                Case "COLLEGADATABASE"
                    Dim RIGA As DataRow = e.Item.Tag(1)
                    For Each cc As CSistema In NT.AccountMCP(CStr(RIGA("nomeaccount"))).Sistemi
                        If cc.NomeSistema = RIGA("matricola") AndAlso Not NT.SuperU AndAlso Not cc.Amministratore Then
                            FM.VisualizzaErrore("! You do not have the permits !")
                            Return
                        End If
                    Next
                    Dim OFD As New OpenFileDialog
                    OFD.Filter = NT.TR("FILEMDB")
                    OFD.Title = NT.TR("DATABASE")
                    OFD.CheckPathExists = True
                    Dim RIS As DialogResult = OFD.ShowDialog
                    ' A cancelled dialog or an empty file name leaves the settings unchanged.
                    If OFD.FileName = "" Or Not RIS = DialogResult.OK Then Return
                    Dim Percorso As String = OFD.FileName
                    For Each cc As CSistema In NT.AccountMCP(CStr(RIGA("nomeaccount"))).Sistemi
                        If cc.NomeSistema = RIGA("matricola") Then
                            cc.PercorsoDataBase = OFD.FileName
                            cc.StringaDataBase = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Percorso & ";Persist Security Info=False;Jet OLEDB:Database Password=DB_PASSWORD"
                            cc.TipoDB = CDati.TipoDataBase.Access
                            Exit For
                        End If
                    Next
                    If Not NT.SalvaSettaggiMCP(NT.AccountMCP, NT.CNMCP, Errore) Then
                        FM.VisualizzaErrore(Errore.MessaggioErrore)
                        Return
                    End If
                    RIGA("percorso") = OFD.FileName
                    CTabella5.VistaGriglia.RefreshRow(CTabella5.VistaGriglia.FocusedRowHandle)
                ' Uploads the focused database file. Unregistered accounts must log in first. The
                ' file is zipped as "N4_<IDAnonimo>_<matricola>.zip" (for example, "N4_7_shop.zip"
                ' for IDAnonimo 7 and matricola "shop"), the server's file list is fetched and
                ' compared without regard to case, and the upload is refused when that name
                ' already exists. Every exit after the wait indicator is switched on switches it
                ' off again.
                Case "INVIADONE"
                    If Not NT.AccountMCP(NT.AccountAttuale).UtenteRegistrato Then
                        Dim FL As New FLoginServer
                        FL.ShowDialog()
                        If Not FL.UtenteConfermato Then Return
                    End If
                    Dim RIGA As DataRow = CTabella5.VistaGriglia.GetDataRow(CTabella5.VistaGriglia.FocusedRowHandle)
                    If IsNothing(RIGA) Then
                        FM.VisualizzaErrore(NT.TR(""))
                        Return
                    End If
                    If RIGA("percorso") = "" Then
                        FM.VisualizzaErrore(NT.TR("NODBSEND"))
                        Return
                    End If
                    If NT.CBOX(NT.TR("SENDDATABASE"), FMessaggio.TipoPulsanti.SINO, FMessaggio.TipoIcona.Domanda, "OK") = FMessaggio.TipoMessaggio.No Then Return
                    Try
                        Dim NomeFile As String = "N4_" & NT.IDAnonimo & "_" & RIGA("matricola") & ".zip"
                        ' Setting FM's two-string indexer to True shows the wait indicator with a
                        ' title and text; the assignments of ("", "") = False on each exit path
                        ' turn it off.
                        FM(NT.TR("SEND"), NT.TR("DBSENDWAIT")) = True
                        NT.SvuotaTEMP()
                        If File.Exists(NT.PercorsoTemp & NomeFile) Then File.Delete(NT.PercorsoTemp & NomeFile)
                        Using ZIP As New ZipFile
                            ' An empty directory argument stores the database file at the root of
                            ' the archive.
                            ZIP.AddFile(RIGA("percorso"), "")
                            ZIP.Password = "ZIP_PASSWORD"
                            ZIP.Save(NT.PercorsoTemp & NomeFile)
                        End Using
                        Dim RISPOSTA As HttpWebResponse = CType(CType(WebRequest.Create("https://app.example/_databases/?ext=zip&system=" & LCase(SiglaProgramma)), HttpWebRequest).GetResponse, HttpWebResponse)
                        Dim SR As New StreamReader(RISPOSTA.GetResponseStream)
                        ' The response must be a JSON array of objects that each have a "name"
                        ' field; anything else makes the For Each cast fail into the Catch below.
                        Dim ELENCO As List(Of Object) = JsonConvert.DeserializeObject(Of List(Of Object))(SR.ReadToEnd)
                        SR.Close()
                        RISPOSTA.Close()
                        SR.Dispose()
                        RISPOSTA.Dispose()
                        RISPOSTA = Nothing
                        For Each JO As JObject In ELENCO
                            If LCase(NomeFile) = LCase(JO("name").ToString) Then
                                FM("", "") = False
                                FM.VisualizzaErrore(NT.TR("DBSENDALEXIST"))
                                Return
                            End If
                        Next
                        ' The upload runs with no progress UI and a 50000 ms connection timeout,
                        ' and a user cancel does nothing.
                        My.Computer.Network.UploadFile(NT.PercorsoTemp & NomeFile, "ftp://app.example/" & NomeFile, "ftpuser", "FTP_PASSWORD", False, 50000, Microsoft.VisualBasic.FileIO.UICancelOption.DoNothing)
                        FM.VisualizzaConferma(NT.TR("DBSENDSUCCESFULL"))
                        FM("", "") = False
                    Catch ex As Exception
                        FM("", "") = False
                        Errore.CodiceErrore = "E392"
                        Errore.MessaggioErrore = ex.Message
                        FM.VisualizzaErrore(Errore.MessaggioErrore)
                    End Try
                ' Renames the label of the focused database. It needs SuperU or administrator
                ' rights on it. An input that is empty, or equal to the old label apart from case,
                ' does nothing, and a label already used by another database of the same account
                ' is refused. Cloud databases are renamed on the server too, then the settings are
                ' saved and the grid and, for the current database, the header label are updated.
                Case "CAMBIANOME"
                    Dim RIGA As DataRow = CTabella5.VistaGriglia.GetDataRow(CTabella5.VistaGriglia.FocusedRowHandle)
                    If IsNothing(RIGA) Then
                        FM.VisualizzaErrore(NT.TR(""))
                        Return
                    End If
                    Dim SS As CSistema = Nothing
                    Dim NuovoNome As String
                    For Each cc As CSistema In NT.AccountMCP(CStr(RIGA("nomeaccount"))).Sistemi
                        If cc.NomeSistema = RIGA("matricola") Then
                            If Not NT.SuperU AndAlso Not cc.Amministratore Then
                                FM.VisualizzaErrore(NT.TR("IMPRENDB"))
                                Return
                            End If
                            SS = cc
                            Exit For
                        End If
                    Next
                    If IsNothing(SS) Then
                        FM.VisualizzaErrore(NT.TR("NOFINDDB"))
                        Return
                    End If
                    NuovoNome = NT.CINPUT(NT.TR("DBNAME"), SS.Etichetta, False)
                    If UCase(NuovoNome) = UCase(SS.Etichetta) Or NuovoNome = "" Then Return
                    For Each cc As CSistema In NT.AccountMCP(CStr(RIGA("nomeaccount"))).Sistemi
                        If UCase(cc.Etichetta) = UCase(NuovoNome) And cc.NomeSistema <> SS.NomeSistema Then
                            FM.VisualizzaErrore(NT.TR("NAMEDBALREADYEX"))
                            Return
                        End If
                    Next
                    ' Etichetta changes in memory first. RinominaSistema and SalvaSettaggiMCP run
                    ' afterwards, and a failure in either returns before the grid row is updated.
                    SS.Etichetta = NuovoNome
                    If SS.Cloud AndAlso Not (New CSincro).RinominaSistema(NT.AccountMCP(CStr(RIGA("nomeaccount"))), SS, NuovoNome, Errore) Then
                        FM.VisualizzaErrore(Errore.MessaggioErrore)
                        Return
                    End If
                    If Not NT.SalvaSettaggiMCP(NT.AccountMCP, NT.CNMCP, Errore) Then
                        FM.VisualizzaErrore(Errore.MessaggioErrore)
                        Return
                    End If
                    RIGA("database") = NuovoNome
                    CTabella5.VistaGriglia.RefreshRow(CTabella5.VistaGriglia.FocusedRowHandle)
                    If SS.NomeSistema = NT.Sistema.NomeSistema Then FM.EtichettaDB.Text = NT.Sistema.Etichetta
                ' Turns a cloud database into a local one. It needs the cloud flag and a non-empty
                ' database path. It clears the cloud, PRO and standard flags and appends "_loc" to
                ' NomeSistema (for example, "shop" becomes "shop_loc"), then saves and reloads.
                ' The menu is rebuilt only when the current system's name equals the renamed
                ' value.
                Case "STACCACLOUD"
                    Dim RIGA As DataRow = CTabella5.VistaGriglia.GetDataRow(CTabella5.VistaGriglia.FocusedRowHandle)
                    If IsNothing(RIGA) Then
                        FM.VisualizzaErrore(NT.TR(""))
                        Return
                    End If
                    Dim SS As CSistema = Nothing
                    For Each cc As CSistema In NT.AccountMCP(CStr(RIGA("nomeaccount"))).Sistemi
                        If cc.NomeSistema = RIGA("matricola") Then
                            SS = cc
                            Exit For
                        End If
                    Next
                    If IsNothing(SS) Then
                        FM.VisualizzaErrore(NT.TR("NOFINDDB"))
                        Return
                    End If
                    If Not SS.Cloud Or SS.PercorsoDataBase = "" Then
                        FM.VisualizzaErrore("The selected database is not a cloud.")
                        Return
                    End If
                    If NT.CBOX("Disconnect from the cloud? The database on the server will not be deleted.", FMessaggio.TipoPulsanti.SINO, FMessaggio.TipoIcona.Domanda, "OK") = FMessaggio.TipoMessaggio.No Then Return
                    SS.Cloud = False
                    SS.VersionePRO = False
                    SS.VersioneStandard = False
                    SS.NomeSistema = SS.NomeSistema & "_loc"
                    If Not NT.SalvaSettaggiMCP(NT.AccountMCP, NT.CNMCP, Errore) Then
                        FM.VisualizzaErrore(Errore.MessaggioErrore)
                        Return
                    End If
                    If Not CaricaDataBase(Errore) Then
                        FM.VisualizzaErrore(Errore.MessaggioErrore)
                        Return
                    End If
                    If SS.NomeSistema = NT.Sistema.NomeSistema AndAlso Not FM.GeneraMenu(True, Errore) Then
                        FM.VisualizzaErrore(Errore.MessaggioErrore)
                    End If
                Case "APRIFILEDB"
                    ' Process.Start on a file path opens the file with the application Windows
                    ' associates with its extension.
                    Process.Start(CType(e.Item.Tag(1), CSistema).PercorsoDataBase)
                ' Deletes every row of the MCP table through NT.CNMCP, closes the current
                ' database's connection and ends the program. An exception is swallowed, and the
                ' program keeps running with whatever the settings table holds.
                Case "SCOLLEGATUTTO"
                    If NT.CBOX(NT.TR("CONFIRMDISCONNECTALL"), FMessaggio.TipoPulsanti.SINO, FMessaggio.TipoIcona.Critico, "OK") = FMessaggio.TipoMessaggio.No Then Return
                    Try
                        Dim CMD As OleDbCommand = NT.CNMCP.CreateCommand
                        CMD.CommandText = "DELETE FROM MCP"
                        CMD.ExecuteReader()
                        NT.Sistema.CN.Close()
                        NT.CBOX(NT.TR("OPERATIONCOMPLETE"), FMessaggio.TipoPulsanti.OK, FMessaggio.TipoIcona.Info, "OK")
                        End
                    Catch ex As Exception
                    End Try
                ' After two confirmations it clears the MCP table, closes the current connection
                ' and deletes the file of every Access database that is not marked Eliminato,
                ' across all accounts. It ends the program on success and also after showing an
                ' error.
                Case "ELIMINATUTTO"
                    If NT.CBOX(NT.TR("CONFIRMDELETEALL1"), FMessaggio.TipoPulsanti.SINO, FMessaggio.TipoIcona.Critico, "OK") = FMessaggio.TipoMessaggio.No Then Return
                    If NT.CBOX(NT.TR("CONFIRMDELETEALL2"), FMessaggio.TipoPulsanti.SINO, FMessaggio.TipoIcona.Critico, "OK") = FMessaggio.TipoMessaggio.No Then Return
                    Try
                        Dim CMD As OleDbCommand = NT.CNMCP.CreateCommand
                        CMD.CommandText = "DELETE FROM MCP"
                        CMD.ExecuteReader()
                        NT.Sistema.CN.Close()
                        Dim ELENCOACCOUNT As New List(Of String)(NT.AccountMCP.Keys)
                        For Each Chiave As String In ELENCOACCOUNT
                            For Each cc As CSistema In NT.AccountMCP(Chiave).Sistemi
                                If Not cc.Eliminato And cc.TipoDB = CDati.TipoDataBase.Access Then
                                    File.Delete(cc.PercorsoDataBase)
                                End If
                            Next
                        Next
                        NT.CBOX(NT.TR("DELETEALLCOMPLETE"), FMessaggio.TipoPulsanti.OK, FMessaggio.TipoIcona.Info, "OK")
                        End
                    Catch ex As Exception
                        FM.VisualizzaErrore(ex.Message)
                        End
                    End Try
                ' Creates a new empty Access database for the current account. A label already
                ' used in the account, apart from case, is refused. A folder is chosen, a template
                ' file is copied in as "<matricola>.mdb", the base structure is created, and the
                ' new CSistema is added, saved and shown.
                Case "CREADATABASELOCALE"
                    Dim NomeDB As String = NT.CINPUT(NT.TR("INSERTNAMEDBTOCREATE"), "", False)
                    If NomeDB = "" Then Return
                    For Each cc As CSistema In NT.AccountMCP(NT.AccountAttuale).Sistemi
                        If LCase(cc.Etichetta) = LCase(NomeDB) Then
                            FM.VisualizzaErrore(NT.TR("NAMEDBALREADYEX"))
                            Return
                        End If
                    Next
                    ' The matricola comes from the name with forbidden characters replaced; while
                    ' it clashes with an existing NomeSistema (apart from case), a "1" is appended
                    ' and the scan starts over, so "shop" becomes "shop1" and then "shop11" if
                    ' both are taken.
                    Dim Matricola As String = NT.RimpiazzaCaratteriVietati(NomeDB)
                    Dim Ripeti As Boolean = True
                    While Ripeti
                        Ripeti = False
                        For Each cc As CSistema In NT.AccountMCP(NT.AccountAttuale).Sistemi
                            If LCase(cc.NomeSistema) = LCase(Matricola) Then
                                Matricola &= "1"
                                Ripeti = True
                                Exit For
                            End If
                        Next
                    End While
                    Dim FBD As New FolderBrowserDialog
                    FBD.Description = NT.TR("SELECTDIRFORNEWDB")
                    If FBD.ShowDialog = DialogResult.OK And FBD.SelectedPath <> "" Then
                        Dim NS As New CSistema
                        NS.TipoDB = CDati.TipoDataBase.Access
                        NS.Etichetta = NomeDB
                        NS.NomeSistema = Matricola
                        NS.Settaggi = NT.AccountMCP(NT.AccountAttuale)
                        NS.Cloud = False
                        NS.Amministratore = True
                        NS.IDUtente = 0
                        NS.TID = 0
                        NS.TIDServer = 0
                        ' The new database is reported to the server before the target file is
                        ' checked; an existing file with the same name in the folder then stops
                        ' the creation.
                        Call (New CSincro).InformaCreazionedbCloud(NT.AccountMCP(NT.AccountAttuale), NS)
                        If File.Exists(FBD.SelectedPath & "\" & NS.NomeSistema & ".mdb") Then
                            FM.VisualizzaErrore(NT.TR("DBALREADYEXINDIR"))
                            Return
                        End If
                        NS.StringaDataBase = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & FBD.SelectedPath & "\" & NS.NomeSistema & ".mdb;Persist Security Info=False;Jet OLEDB:Database Password=DB_PASSWORD"
                        If Not File.Exists(FBD.SelectedPath & "\" & NS.NomeSistema & ".mdb") Then
                            File.Copy(NT.PercorsoProgramma & "Data\DUMMY.mdb", FBD.SelectedPath & "\" & NS.NomeSistema & ".mdb")
                        End If
                        ' CreaDataBaseBase fills the copied template; on failure the copied file
                        ' stays in the folder and the account list is left unchanged.
                        If Not DB.CreaDataBaseBase(NS, NS.NomeUtente, NS.PassWordUtente, False, Errore, False) Then
                            FM.VisualizzaErrore(Errore.MessaggioErrore)
                            Return
                        End If
                        NT.AccountMCP(NT.AccountAttuale).Sistemi.Add(NS)
                        If Not NT.SalvaSettaggiMCP(NT.AccountMCP, NT.CNMCP, Errore) Then
                            FM.VisualizzaErrore(Errore.MessaggioErrore)
                            Return
                        End If
                        If Not CaricaDataBase(Errore) Then
                            FM.VisualizzaErrore(Errore.MessaggioErrore)
                            Return
                        End If
                    End If
                ' Imports a package into the focused database. "IMPORTASTRUTTURA" keeps only the
                ' records of "so_" tables; "IMPORTASTRUTTURAEDATI" keeps them all. The package is
                ' checked by ControllaSuperSeme, installed with InstallaPacchetto, and the
                ' database's settings are then saved again. A connection opened here is closed
                ' again on every path that reaches the save steps.
                Case "IMPORTASTRUTTURA", "IMPORTASTRUTTURAEDATI"
                    Dim RIGA As DataRow = CTabella5.VistaGriglia.GetDataRow(CTabella5.VistaGriglia.FocusedRowHandle)
                    If IsNothing(RIGA) Then
                        FM.VisualizzaErrore(NT.TR(""))
                        Return
                    End If
                    Dim SS As CSistema = Nothing
                    For Each cc As CSistema In NT.AccountMCP(CStr(RIGA("nomeaccount"))).Sistemi
                        If cc.NomeSistema = RIGA("matricola") Then
                            SS = cc
                            Exit For
                        End If
                    Next
                    If IsNothing(SS) Then
                        FM.VisualizzaErrore(NT.TR("NOFINDDB"))
                        Return
                    End If
                    Dim OFD As New OpenFileDialog
                    OFD.Filter = Replace(NT.TR("FILETYPE2"), "*n*", EstensionePacchetto)
                    OFD.Title = NT.TR("NAMEFILEIMPORT")
                    OFD.CheckPathExists = True
                    Dim RIS As DialogResult = OFD.ShowDialog
                    If OFD.FileName = "" Or Not RIS = DialogResult.OK Then Return
                    Dim Percorso As String = OFD.FileName
                    Dim DPF As DatPercorsoFile = NT.SmontaPercorso(Percorso)
                    Dim PACCHETTO As New Dictionary(Of String, Object)
                    ' How the package is read depends on the extension: ".txt" and "ec" plus the
                    ' program name are parsed directly as JSON, and the program-name extension is
                    ' a zip that is extracted to the temp folder, from which "estrazione.txt" is
                    ' read. Any other extension leaves PACCHETTO empty for ControllaSuperSeme to
                    ' judge.
                    If LCase(DPF.EstensioneFile) = "txt" Then
                        PACCHETTO = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(File.ReadAllText(Percorso))
                    ElseIf LCase(DPF.EstensioneFile) = LCase(NomeProgramma) Then
                        NT.SvuotaTEMP()
                        Using ZIP As ZipFile = ZipFile.Read(Percorso)
                            ' The base folder is made absolute and given a trailing separator, so
                            ' the prefix test below cannot match a sibling folder such as "temp2"
                            ' when the base is "temp". Any entry whose resolved path falls outside
                            ' it throws before anything is extracted.
                            Dim CartellaBase As String = Path.GetFullPath(If(NT.PercorsoTemp = "", ".", NT.PercorsoTemp))
                            If Not CartellaBase.EndsWith(Path.DirectorySeparatorChar.ToString) Then CartellaBase &= Path.DirectorySeparatorChar
                            For Each VOCEZIP As ZipEntry In ZIP
                                Dim Destinazione As String = Path.GetFullPath(Path.Combine(CartellaBase, VOCEZIP.FileName))
                                If Not Destinazione.StartsWith(CartellaBase, StringComparison.OrdinalIgnoreCase) Then
                                    Throw New IOException("Invalid entry in package: " & VOCEZIP.FileName)
                                End If
                            Next
                            ZIP.ExtractAll(NT.PercorsoTemp)
                        End Using
                        PACCHETTO = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(File.ReadAllText(NT.PercorsoTemp & "estrazione.txt"))
                    ElseIf LCase(DPF.EstensioneFile) = "ec" & LCase(NomeProgramma) Then
                        PACCHETTO = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(File.ReadAllText(Percorso))
                    End If
                    If Not NT.ControllaSuperSeme(PACCHETTO, Errore) Then
                        FM.VisualizzaErrore(Errore.MessaggioErrore)
                        Return
                    End If
                    Dim CONTATORI As New List(Of JObject)
                    ' For a structure-only import, "sync_box" is replaced with a new array holding
                    ' only the "so_" records. The "so_counters" records are also kept aside so
                    ' their values can be sent to the server for cloud databases.
                    If e.Item.Tag(0) = "IMPORTASTRUTTURA" And PACCHETTO.ContainsKey("sync_box") Then
                        Dim SB As New JArray
                        For Each JO As JObject In PACCHETTO("sync_box")
                            If Mid(LCase(JO("tablename").ToString), 1, 3) = "so_" Then SB.Add(JO)
                            If LCase(JO("tablename").ToString) = "so_counters" Then CONTATORI.Add(JO)
                        Next
                        PACCHETTO.Remove("sync_box")
                        PACCHETTO.Add("sync_box", SB)
                    End If
                    ' When the database has no connection object yet, one is created from
                    ' StringaDataBase as it is stored, without the "**VOLUME**" replacement used
                    ' elsewhere. Aperta records whether this code opened it, so that only such a
                    ' connection is closed.
                    If IsNothing(SS.CN) Then
                        SS.CN = New OleDbConnection
                        SS.CN.ConnectionString = SS.StringaDataBase
                    End If
                    Dim Aperta As Boolean = False
                    If SS.CN.State = ConnectionState.Closed Then
                        SS.CN.Open()
                        Aperta = True
                    End If
                    Dim SINCRO As New CSincro
                    ' For cloud databases the "users" section is dropped from the package, and
                    ' each kept counter is sent as gguid, tid (taken from tidserver), value, mask
                    ' and label. The call uses the current account and system, not SS.
                    If SS.Cloud Then
                        If PACCHETTO.ContainsKey("users") Then PACCHETTO.Remove("users")
                        Dim ELENCOCONTATORI As New List(Of Object)
                        For Each JO As JObject In CONTATORI
                            Dim VALORI As Dictionary(Of String, Object) = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(JO("cvalues").ToString)
                            Dim CONTATORE As New Dictionary(Of String, Object)
                            CONTATORE.Add("gguid", VALORI("gguid"))
                            CONTATORE.Add("tid", VALORI("tidserver"))
                            CONTATORE.Add("countervalue", VALORI("countervalue"))
                            CONTATORE.Add("countermask", VALORI("countermask"))
                            CONTATORE.Add("counterlabel", VALORI("counterlabel"))
                            ELENCOCONTATORI.Add(CONTATORE)
                        Next
                        If ELENCOCONTATORI.Count > 0 AndAlso Not SINCRO.InviaContatori(NT.AccountMCP(NT.AccountAttuale), NT.Sistema, ELENCOCONTATORI, Errore) Then
                            FM.VisualizzaErrore(Errore.MessaggioErrore)
                            Return
                        End If
                    End If
                    FM.TileNavPane1.Appearance.BackColor = Color.DarkOrange
                    ' A failed install only shows the error; the settings saves below still run.
                    If Not SINCRO.InstallaPacchetto(NT.AccountMCP(NomeAccountAttuale), SS, True, PACCHETTO, False, True, False, False, Errore, FM.NavButton2, FM.TileNavPane1, False) Then
                        FM.VisualizzaErrore(Errore.MessaggioErrore)
                    End If
                    If Not SS.SalvaSettaggi(Errore) Then
                        FM.VisualizzaErrore(Errore.MessaggioErrore)
                        If Aperta Then SS.CN.Close()
                        Return
                    End If
                    If Not SS.SalvaSettaggiSO(Errore) Then
                        FM.VisualizzaErrore(Errore.MessaggioErrore)
                        If Aperta Then SS.CN.Close()
                        Return
                    End If
                    ' The row's seed cell is refreshed from SS.Seme after the install and the
                    ' saves.
                    RIGA("seme") = SS.Seme
                    CTabella5.VistaGriglia.RefreshRow(CTabella5.VistaGriglia.FocusedRowHandle)
                    If Aperta Then SS.CN.Close()
                    If SS.NomeSistema = NT.Sistema.NomeSistema Then FM.GeneraMenu(True, Errore)
                    FM.VisualizzaConferma(NT.TR("IMPORTENDED"))
                ' Changes the seed of the focused database. A database without a connection string
                ' is refused. The input is upper-cased, and an empty or unchanged seed does
                ' nothing; for example, "abc" against a stored "ABC" is no change. The account
                ' settings are saved, the database's own settings are written through its
                ' connection, and that connection is closed unless it belongs to the current
                ' database.
                Case "CAMBIASEME"
                    Dim RIGA As DataRow = CTabella5.VistaGriglia.GetDataRow(CTabella5.VistaGriglia.FocusedRowHandle)
                    If IsNothing(RIGA) Then
                        FM.VisualizzaErrore(NT.TR(""))
                        Return
                    End If
                    Dim SS As CSistema = Nothing
                    Dim NuovoSeme As String
                    For Each cc As CSistema In NT.AccountMCP(CStr(RIGA("nomeaccount"))).Sistemi
                        If cc.NomeSistema = RIGA("matricola") Then
                            SS = cc
                            Exit For
                        End If
                    Next
                    If IsNothing(SS) Then
                        FM.VisualizzaErrore(NT.TR("NOFINDDB"))
                        Return
                    End If
                    If SS.StringaDataBase = "" Then
                        FM.VisualizzaErrore(NT.TR("ALLERTMODSEED1"))
                        Return
                    End If
                    NuovoSeme = UCase(NT.CINPUT(NT.TR("INSERTSEEDDB"), SS.Seme, False))
                    If NuovoSeme = UCase(SS.Seme) Or NuovoSeme = "" Then Return
                    SS.Seme = NuovoSeme
                    If Not NT.SalvaSettaggiMCP(NT.AccountMCP, NT.CNMCP, Errore) Then
                        FM.VisualizzaErrore(Errore.MessaggioErrore)
                        Return
                    End If
                    ' When a connection object has to be created, it is opened straight away with
                    ' the "**VOLUME**" token replaced; an existing but closed connection is opened
                    ' by the next line instead.
                    If IsNothing(SS.CN) Then
                        SS.CN = New OleDbConnection
                        SS.CN.ConnectionString = Replace(SS.StringaDataBase, "**VOLUME**", NT.VolumeProgramma)
                        SS.CN.Open()
                    End If
                    If SS.CN.State = ConnectionState.Closed Then SS.CN.Open()
                    SS.Seme = NuovoSeme
                    If Not SS.SalvaSettaggiSO(Errore) Then
                        FM.VisualizzaErrore(Errore.MessaggioErrore)
                        Return
                    End If
                    If Not IsNothing(SS.CN) And SS.NomeSistema <> NT.Sistema.NomeSistema AndAlso SS.CN.State <> ConnectionState.Closed Then
                        SS.CN.Close()
                    End If
                    If Not CaricaDataBase(Errore) Then
                        FM.VisualizzaErrore(Errore.MessaggioErrore)
                        Return
                    End If
                ' Sends the structure of the focused database to the server, which needs an
                ' account with a non-zero IdAccount. If the extraction returns Nothing, the error
                ' is shown but the send is still attempted.
                Case "MYNIOS"
                    Dim RIGA As DataRow = CTabella5.VistaGriglia.GetDataRow(CTabella5.VistaGriglia.FocusedRowHandle)
                    If IsNothing(RIGA) Then
                        FM.VisualizzaErrore(NT.TR(""))
                        Return
                    End If
                    If NT.AccountMCP(CStr(RIGA("nomeaccount"))).IdAccount = 0 Then
                        FM.VisualizzaErrore(NT.TR("FORSAVEDBNECESACN4"))
                        Return
                    End If
                    Dim SS As CSistema = Nothing
                    Dim PACCHETTO As Dictionary(Of String, Object)
                    For Each cc As CSistema In NT.AccountMCP(CStr(RIGA("nomeaccount"))).Sistemi
                        If cc.NomeSistema = RIGA("matricola") Then
                            SS = cc
                            Exit For
                        End If
                    Next
                    If IsNothing(SS) Then
                        FM.VisualizzaErrore(NT.TR("NOFINDDB"))
                        Return
                    End If
                    Dim SINCRO As New CSincro
                    PACCHETTO = SINCRO.EstraiDataBase(SS, False, Errore)
                    If IsNothing(PACCHETTO) Then FM.VisualizzaErrore(Errore.MessaggioErrore)
                    If Not SINCRO.InviaPacchettoMyIxrirex(NT.AccountMCP(CStr(RIGA("nomeaccount"))), SS, SS.Etichetta, PACCHETTO, 0, Errore) Then
                        FM.VisualizzaErrore(Errore.MessaggioErrore)
                    Else
                        FM.VisualizzaConferma(Replace(NT.TR("PAKMYNIOSUPCORRECT"), "*s*", SiglaProgramma))
                    End If
                    ' Refreshes the first tab page whose first control is a CMyNios and then
                    ' returns, so at most one page reloads.
                    For Each TP As XtraTabPage In FM.ContenitoreTAB.TabPages
                        If TP.Controls.Count > 0 AndAlso TypeOf TP.Controls(0) Is CMyNios Then
                            CType(TP.Controls(0), CMyNios).CaricaDati()
                            Return
                        End If
                    Next
                Case "MODELLOSITO"
                    ' PreparaModello returns False both on errors and when the user closes its
                    ' dialogs, and either case shows whatever message errore holds.
                    If Not PreparaModello(Errore) Then
                        FM.VisualizzaErrore(Errore.MessaggioErrore)
                    Else
                        FM.VisualizzaConferma(NT.TR("MODELSAVED"))
                    End If
                ' Exports the focused database to a package file. With data, EstraiDataBase gets
                ' True and every table's file fields ("*") are bundled along with the welcome and
                ' logo entries; structure-only bundles just those two. An existing file at the
                ' chosen path is deleted only after the extraction succeeds.
                Case "ESPORTASTRUTTURA", "ESPORTASTRUTTURAEDATI"
                    Dim RIGA As DataRow = CTabella5.VistaGriglia.GetDataRow(CTabella5.VistaGriglia.FocusedRowHandle)
                    If IsNothing(RIGA) Then
                        FM.VisualizzaErrore(NT.TR(""))
                        Return
                    End If
                    Dim SS As CSistema = Nothing
                    For Each cc As CSistema In NT.AccountMCP(CStr(RIGA("nomeaccount"))).Sistemi
                        If cc.NomeSistema = RIGA("matricola") Then
                            SS = cc
                            Exit For
                        End If
                    Next
                    If IsNothing(SS) Then
                        FM.VisualizzaErrore(NT.TR("NOFINDDB"))
                        Return
                    End If
                    Dim SFD As New SaveFileDialog
                    SFD.Filter = Replace(NT.TR("FILETYPE2"), "*n*", EstensionePacchetto)
                    SFD.Title = NT.TR("NAMEFILEEXPORT")
                    SFD.CheckPathExists = True
                    SFD.FileName = SS.NomeSistema
                    Dim RIS As DialogResult = SFD.ShowDialog
                    If SFD.FileName = "" Or Not RIS = DialogResult.OK Then Return
                    Dim Percorso As String = SFD.FileName
                    NT.SmontaPercorso(Percorso)
                    Dim SINCRO As New CSincro
                    Dim PACCHETTO As Dictionary(Of String, Object)
                    If e.Item.Tag(0) = "ESPORTASTRUTTURAEDATI" Then
                        PACCHETTO = SINCRO.EstraiDataBase(SS, True, Errore)
                    Else
                        PACCHETTO = SINCRO.EstraiDataBase(SS, False, Errore)
                    End If
                    If IsNothing(PACCHETTO) Then
                        FM.VisualizzaErrore(Errore.MessaggioErrore)
                        Return
                    End If
                    If File.Exists(Percorso) Then File.Delete(Percorso)
                    Dim ElencoFile As Dictionary(Of String, List(Of Object())) = Nothing
                    Dim TabelleFile As New List(Of String)
                    If e.Item.Tag(0) = "ESPORTASTRUTTURA" Then
                        TabelleFile.Add("*welcome*")
                        TabelleFile.Add("*logo*")
                    Else
                        TabelleFile.Add("*welcome*")
                        TabelleFile.Add("*logo*")
                        TabelleFile.Add("*")
                    End If
                    ElencoFile = DB.ElencoCampiFileXEsportazione(SS, TabelleFile)
                    If Not NT.SalvaPacchetto(Percorso, PACCHETTO, Errore, ElencoFile, SS) Then
                        FM.VisualizzaErrore(Errore.MessaggioErrore)
                        Return
                    End If
                    FM.VisualizzaConferma(NT.TR("EXPORTSUCCESS"))
            End Select
        Catch ex As Exception
            FM.VisualizzaErrore(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Moving focus in the account grid refills the database grid for that account; a focus change
    ''' with no row is ignored.
    ''' </summary>
    Private Sub CTabella4_CambioFocusRiga(Tabella As CTabella, Riga As DataRow) Handles CTabella4.CambioFocusRiga
        If Not IsNothing(Riga) Then SelezionaAccount(Riga("nomeaccount"))
    End Sub

    ''' <summary>
    ''' Refills the database grid with the databases of one account, skipping those marked
    ''' Eliminato, and records that account in NomeAccountAttuale. It clears and reuses the existing
    ''' table inside BeginDataUpdate/EndDataUpdate so the grid redraws once. It returns without
    ''' action when CaricaDataBase has not yet attached a table, and any exception is shown as a
    ''' message.
    ''' </summary>
    Private Sub SelezionaAccount(ByVal NomeAccount As String)
        Try
            If IsNothing(CTabella5.TabellaDati) Then Return
            CTabella5.VistaGriglia.BeginDataUpdate()
            Dim DATAELENCO As DataTable = CTabella5.TabellaDati
            NomeAccountAttuale = NomeAccount
            DATAELENCO.Rows.Clear()
            ' The update button appears only for accounts with a registered user.
            CTabella5.VisualizzaBottone("AGGIORNA") = NT.AccountMCP(NomeAccount).UtenteRegistrato
            For Each cc As CSistema In NT.AccountMCP(NomeAccount).Sistemi
                If cc.Eliminato = True Then Continue For
                Dim DC As DataRow
                DC = DATAELENCO.NewRow
                DC("nomeaccount") = NomeAccount
                DC("gguid") = Guid.NewGuid.ToString
                DC("database") = cc.Etichetta
                DC("matricola") = cc.NomeSistema
                DC("seme") = cc.Seme
                If cc.Cloud Then
                    ' Cloud size: for "PER_USER" plans it shows "U" and the user quota, so a quota
                    ' of 10 shows "U10"; other cloud plans show the plan text, and local databases
                    ' show "-".
                    If cc.TaglioCloud = "PER_USER" Then
                        DC("taglia") = "U" & cc.Quota_Utenti.ToString
                    Else
                        DC("taglia") = cc.TaglioCloud
                    End If
                Else
                    DC("taglia") = "-"
                End If

                ' A ScadenzaTid of 0 means no expiry date is shown ("-"); otherwise NT.NumToTid
                ' converts it to a date shown in the short date format.
                If cc.ScadenzaTid <> 0 Then DC("scadenza") = NT.NumToTid(cc.ScadenzaTid, False).ToShortDateString Else DC("scadenza") = "-"
                DC("stringadatabase") = cc.StringaDataBase
                If cc.Cloud = True Then
                    DC("tipo") = "CLOUD"
                Else
                    ' Type priority for local databases: PRO first, then STD, then FREE; cloud
                    ' databases are always CLOUD.
                    If cc.VersionePRO = True Then DC("tipo") = "PRO" Else If cc.VersioneStandard = True Then DC("tipo") = "STD" Else DC("tipo") = "FREE"
                End If
                If NT.Sistema.StringaDataBase = DC("stringadatabase") Then
                    DC("CC") = 5
                Else
                    DC("CC") = 0
                End If
                ' Access rows show the file path, or "-" when it is empty. Other types show the
                ' "server=" and "database=" parts of the connection string joined by three spaces;
                ' for example, "Server=srv;Database=shop" shows "Server=srv   Database=shop".
                If cc.TipoDB = CDati.TipoDataBase.Access Then
                    DC("percorso") = cc.PercorsoDataBase
                    If DC("percorso") = "" Then DC("percorso") = "-"
                Else
                    Dim st() As String = Split(cc.StringaDataBase, ";")
                    For Each a As String In st
                        If InStr(LCase(a), "server=") > 0 Then
                            DC("percorso") = a
                            Exit For
                        End If
                    Next
                    For Each a As String In st
                        If InStr(LCase(a), "database=") > 0 Then
                            DC("percorso") = DC("percorso") & "   " & a
                            Exit For
                        End If
                    Next
                End If
                DATAELENCO.Rows.Add(DC)
            Next

            CTabella5.VistaGriglia.EndDataUpdate()


        Catch ex As Exception
            FM.VisualizzaErrore(ex.Message)
            Return
        End Try
        Return
    End Sub

    Private Sub CTabella5_StileRiga(Tabella As CTabella, e As DevExpress.XtraGrid.Views.Grid.RowCellStyleEventArgs) Handles CTabella5.StileRiga

    End Sub

    ''' <summary>
    ''' A double-click opens the clicked database by its matricola under the account shown in the
    ''' grid.
    ''' </summary>
    Private Sub CTabella5_DoppioClickRiga(Sender As CTabella, Riga As DataRow) Handles CTabella5.DoppioClickRiga
        FM.ApriDatabase(Riga("matricola"), NomeAccountAttuale, False)
    End Sub

    ''' <summary>
    ''' The help button opens the help link registered under the key "database".
    ''' </summary>
    Private Sub CTabella5_PremutoGuida(sender As Object) Handles CTabella5.PremutoGuida
        If Not NT.LinkRedirect("database", MMain.Errore) Then FM.VisualizzaErrore(Errore.MessaggioErrore)
    End Sub
End Class
