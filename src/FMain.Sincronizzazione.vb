' Runs a cloud synchronization from the main form and then pushes changed rows into the tabs that
' are open. SincronizzaMAIN stops early when the system is not cloud-based or a sync is already
' running. Otherwise it freezes the visible panel behind a bitmap snapshot, runs the scripts keyed
' with 36, and calls CSincro.Sincronizza. It then reloads the user and base tables, gathers the
' changed table names, rebuilds the menu if needed, refreshes each table, reopens the page that
' was active and runs the scripts keyed with 37. AggiornaAnagrafiche and EliminaDaAnagrafiche
' apply one changed or removed row to the open tabs, matching rows by the gguid column.
' PostAggiornamentoAnagrafica realigns a CAnagrafica tab after its rows change.
Imports System.Drawing.Printing
Imports System.Security.Cryptography
Imports DevExpress.Data
Imports DevExpress.Mvvm.Native
Imports DevExpress.Utils.Menu
Imports DevExpress.XtraBars
Imports DevExpress.XtraBars.Navigation
Imports DevExpress.XtraCharts.Native
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraEditors.ViewInfo
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraTab
Imports DevExpress.CodeParser
Imports DevExpress.Pdf.Native
Imports DevExpress.Spreadsheet
Imports Newtonsoft.Json
Imports Zenrerex.CLUA

Partial Friend Class FMain
    Inherits DevExpress.XtraEditors.XtraForm



    Public Function SincronizzaMAIN(ByRef errore As CPocketSell.CErrore, Optional ByVal NavEtichetta As DevExpress.XtraBars.Navigation.NavButton = Nothing, Optional ByVal BarraEtichetta As TileNavPane = Nothing, Optional ByVal Invisibile As Boolean = False, Optional ChiusuraProgramma As Boolean = False) As Boolean

        If NT.Sistema.Cloud = False Then
            Return True
        End If

        If NT.SINCRONIZZO = True Then
            Return True
        End If


        errore.Reset()

        ' This flag is set before the Try, so it stays True even when the sync is refused below
        ' because cards are open.
        DB.DASINCRONIZZARE = True

        Try

            TileNavPane1.Appearance.BackColor = Color.DarkOrange

            ' The refusal happens before the snapshot is taken, so the live panel is still showing
            ' and nothing needs restoring.
            If IsNothing(Me.MenuAperti) = False Then
                errore.MessaggioErrore = NT.TR("CLOSECARDFORSYNC")

                Return False
            End If


            ' Catturo la form e la trasformo in Bitmap
            Dim myBitmap As New Bitmap(TableLayoutPanel2.Width, TableLayoutPanel2.Height)
            ' The panel is drawn into a bitmap and shown in PictureBox1 while the real panel is
            ' hidden, so the user sees a frozen image during the sync. The previous image is
            ' disposed because every sync creates a new bitmap.
            TableLayoutPanel2.DrawToBitmap(myBitmap, New Rectangle(0, 0, TableLayoutPanel2.Width, TableLayoutPanel2.Height))
            Dim VecchiaImmagine As Image = PictureBox1.Image
            PictureBox1.Image = myBitmap
            If VecchiaImmagine IsNot Nothing Then VecchiaImmagine.Dispose()
            PictureBox1.Visible = True
            TableLayoutPanel2.Visible = False

            If Invisibile = False Then
                ' The form's two-string indexed property is set True with the sync title and
                ' progress text. It is set back to False on the exit paths below. In invisible
                ' mode it is never set True.
                Me(NT.TR("SYNC"), NT.TR("SYNCPROGRESS")) = True
            End If

            ' The script key joins the program name and 36. For a program named "X" the key is
            ' "**X-36". If the script fails, the error is shown and the live panel comes back, but
            ' the sync still goes ahead.
            If NT.Sistema.IndiceScript.ContainsKey("**" & MMain.NomeProgramma & "-" & 36) Then
                Dim SUSC As IScript
                SUSC = NT.Sistema.IndiceScript("**" & MMain.NomeProgramma & "-" & 36)
                If SUSC.Execute(FM, NT, DB, errore) = False Then
                    FM.VisualizzaErrore(errore.MessaggioErrore)

                    TableLayoutPanel2.Visible = True
                    PictureBox1.Visible = False

                End If

            End If

            If NT.Sistema.IndiceScriptLUA.ContainsKey("**" & MMain.NomeProgramma & "-" & 36) Then
                ' Every Lua script registered under the key is run, even after an earlier one
                ' fails.
                For Each SUSC As CScriptLUA In NT.Sistema.IndiceScriptLUA("**" & MMain.NomeProgramma & "-" & 36)
                    If LUA.Esegui(SUSC, errore, True) = False Then
                        FM.VisualizzaErrore(errore.MessaggioErrore)

                        TableLayoutPanel2.Visible = True
                        PictureBox1.Visible = False

                    End If

                Next
            End If


            ' The admin and base option flags are taken before the sync so the code below can tell
            ' whether the sync changed them.
            Dim Amministratore As Boolean = NT.Sistema.OpzioniAdmin
            Dim Base As Boolean = NT.Sistema.OpzioniBase

            Dim S As New CSincro
            ' On failure the progress display is cleared. The live panel is restored and False is
            ' returned without reloading anything.
            If S.Sincronizza(NT.AccountMCP(NT.AccountAttuale), NT.Sistema, errore, -1, NavEtichetta, BarraEtichetta, Invisibile) = False Then
                Me("", "") = False

                ' For codes 414, 413 or 420, the FSpaziofinito dialog of the Cloud type is shown.
                ' This happens only in visible mode and only for an administrator.
                If (errore.CodiceErrore = "414" Or errore.CodiceErrore = "413" Or errore.CodiceErrore = "420") And Invisibile = False Then
                    If NT.Sistema.Amministratore Then

                        Dim f As New FSpaziofinito
                        f.CodiceErrore = errore.CodiceErrore
                        f.Tipo = FSpaziofinito.TipoFinito.Cloud
                        f.ShowDialog()
                    End If
                End If

                TableLayoutPanel2.Visible = True
                PictureBox1.Visible = False

                Return False
            End If

            ' A rewind package is saved only when CSincro reports that it built one.
            If S.AntiPacchettoCreato = True Then
                NT.SalvaPacchettoRewind(NT.Sistema, S.AntiPacchetto, NT.TR("SYNC"), errore)
            End If

            ' The user, the start procedures and the base table list are reloaded in this order.
            ' Errors from these calls land in errore but are not checked here.
            NT.Sistema.RicaricaUtenteCorrente(errore)

            NT.Sistema.ProcedureInizio(NT.SuperU, errore)
            DB.ElencoTabelleDB.Clear()
            DB.CaricaTabelleBase(NT.Sistema, errore)

            ' When the program is closing, the page reopening and the post-sync scripts are
            ' skipped. Only the final cleanup after this block runs.
            If ChiusuraProgramma = False Then


                Dim MenuAperto As String = ""


                Dim RiapriUltimaPaginaOpzioni As Boolean = False
                Dim RiapriUltimoReport As Boolean = False
                Dim RiapriUltimaICS As Boolean = False


                If TableLayoutPanel1.Visible Then

                    Dim r As XtraTabPage = ContenitoreTAB.SelectedTabPage
                    ' Select Case True takes the first type that matches. So options, report and
                    ' ICS pages are caught before the general IPagina case, even if they also
                    ' implement IPagina.
                    Select Case True
                        Case TypeOf r.Controls(0) Is COpzioni
                            If NT.Sistema.OpzioniAdmin Or NT.Sistema.OpzioniBase Then
                                RiapriUltimaPaginaOpzioni = True
                            End If

                            ' If either option flag changed during the sync, the options tab is
                            ' removed and disposed so that ApriOpzioni builds it again. For
                            ' example, Amministratore True before and OpzioniAdmin False after
                            ' removes the tab. It is reopened only if at least one flag is still
                            ' True.
                            If NT.Sistema.OpzioniAdmin <> Amministratore Or NT.Sistema.OpzioniBase <> Base Then
                                ContenitoreTAB.TabPages.Remove(r)
                                PaginaOpzioni.Dispose()
                                PaginaOpzioni = Nothing
                            End If

                        Case TypeOf r.Controls(0) Is CElencoReport


                            RiapriUltimoReport = True


                        Case TypeOf r.Controls(0) Is CMyNios


                            RiapriUltimaICS = True


                        Case TypeOf r.Controls(0) Is IPagina


                            MenuAperto = (CType(r.Controls(0), IPagina).VoceMenu.Modulo.GGUIDModulo)

                    End Select

                End If


                Dim AggiornaMenu As Boolean = False
                Dim AggiornaOpzioni As Boolean = False
                Dim AggiornaImpostazioni As Boolean = False


                Dim ListaTabelleAggiornate As New List(Of String)

                ' The first item of each change entry is the table name. An updated "info" entry
                ' regenerates the info on the options page and marks the options as changed. Any
                ' name starting with "so_" marks the settings as changed.
                For Each aggiornamento As List(Of String) In S.ListaAggiornamentiDati
                    If aggiornamento(0) = "info" Then

                        If IsNothing(PaginaOpzioni) = False Then
                            Me.PaginaOpzioni.GeneraInfo()
                        End If

                        AggiornaOpzioni = True
                    End If
                    If aggiornamento(0) = "so_forms" Or aggiornamento(0) = "so_dashboard" Or aggiornamento(0) = "so_trees" Or aggiornamento(0) = "so_tables" Or aggiornamento(0) = "so_archives" Then

                        AggiornaMenu = True

                    End If
                    If Mid(aggiornamento(0), 1, 3) = "so_" Then

                        AggiornaImpostazioni = True

                    End If

                    ' Names are collected only once, in the order first seen: updates, then new
                    ' rows, then deletions.
                    If ListaTabelleAggiornate.Contains(aggiornamento(0)) = False Then
                        ListaTabelleAggiornate.Add(aggiornamento(0))
                    End If
                Next

                For Each aggiornamento As List(Of String) In S.ListaNuoviDati

                    ' For new rows, only so_forms and so_dashboard rebuild the menu. This is a
                    ' narrower set than in the updates loop. A new "info" entry marks the settings
                    ' as changed but not the options.
                    If aggiornamento(0) = "so_forms" Or aggiornamento(0) = "so_dashboard" Then
                        AggiornaMenu = True
                    End If

                    If Mid(aggiornamento(0), 1, 3) = "so_" Or aggiornamento(0) = "info" Then
                        AggiornaImpostazioni = True
                    End If

                    If ListaTabelleAggiornate.Contains(aggiornamento(0)) = False Then
                        ListaTabelleAggiornate.Add(aggiornamento(0))
                    End If
                Next

                For Each aggiornamento As List(Of String) In S.ListaEliminatiDati
                    ' Deletions follow the same rules as new rows, except that "info" has no
                    ' special effect here.
                    If aggiornamento(0) = "so_forms" Or aggiornamento(0) = "so_dashboard" Then
                        AggiornaMenu = True
                    End If
                    If Mid(aggiornamento(0), 1, 3) = "so_" Then
                        AggiornaImpostazioni = True
                    End If

                    If ListaTabelleAggiornate.Contains(aggiornamento(0)) = False Then
                        ListaTabelleAggiornate.Add(aggiornamento(0))
                    End If
                Next

                ' The program logo is refreshed only when "info" changed and the menu is not being
                ' rebuilt.
                If AggiornaMenu = False And AggiornaOpzioni Then
                    FM.SistemaLogoProgramma()
                End If

                If AggiornaMenu Then

                    ' If the menu rebuild fails, the method returns False before any table refresh
                    ' or page reopening.
                    If GeneraMenu(True, errore) = False Then
                        Me("", "") = False

                        TableLayoutPanel2.Visible = True
                        PictureBox1.Visible = False


                        Return False
                    End If

                End If


                ' The progress display is cleared before the per-table refresh, so that refresh
                ' runs without it.
                Me("", "") = False


                ' ForzaAggiornaAnagrafica is called once per distinct table name. Its errors are
                ' not checked.
                For Each NomeTabella As String In ListaTabelleAggiornate

                    ForzaAggiornaAnagrafica(NomeTabella, errore)

                Next


                ' Only one page is reopened, in this priority: options, report, ICS, then the menu
                ' entry. The options are reloaded only when a settings table changed. The report
                ' is always reloaded.
                If RiapriUltimaPaginaOpzioni Then

                    ApriOpzioni()
                    If AggiornaImpostazioni Then
                        If PaginaOpzioni.CaricaOpzioni(errore) = False Then

                            FM.VisualizzaErrore(errore.MessaggioErrore)

                        End If
                    End If


                ElseIf RiapriUltimoReport Then
                    ApriReport()
                    If PaginaReport.CaricaReport(errore) = False Then
                        FM.VisualizzaErrore(errore.MessaggioErrore)
                    End If

                ElseIf RiapriUltimaICS Then

                    ApriMyNios()

                Else

                    ' Only the first menu entry whose module GGUID matches is selected and
                    ' pressed. MenuAperto stays empty when the main layout was hidden or the
                    ' active tab was not a plain IPagina.
                    For Each VoceMenu As CVoceMenu In VociMenu
                        If VoceMenu.Modulo.GGUIDModulo = MenuAperto Then

                            Me.AccordionControl1.SelectedElement = VoceMenu.Voce

                            PremoVoceMenu(VoceMenu.Voce, Nothing)
                            Exit For
                        End If

                    Next

                End If

                ' The post-sync scripts use key 37 and follow the same pattern as the pre-sync
                ' ones. A failure is shown but does not change the result.
                If NT.Sistema.IndiceScript.ContainsKey("**" & MMain.NomeProgramma & "-" & 37) Then
                    Dim SUSC As IScript
                    SUSC = NT.Sistema.IndiceScript("**" & MMain.NomeProgramma & "-" & 37)
                    If SUSC.Execute(FM, NT, DB, errore) = False Then
                        FM.VisualizzaErrore(errore.MessaggioErrore)

                        TableLayoutPanel2.Visible = True
                        PictureBox1.Visible = False

                    End If

                End If

                If NT.Sistema.IndiceScriptLUA.ContainsKey("**" & MMain.NomeProgramma & "-" & 37) Then
                    For Each SUSC As CScriptLUA In NT.Sistema.IndiceScriptLUA("**" & MMain.NomeProgramma & "-" & 37)
                        If LUA.Esegui(SUSC, errore, True) = False Then
                            FM.VisualizzaErrore(errore.MessaggioErrore)

                            TableLayoutPanel2.Visible = True
                            PictureBox1.Visible = False

                        End If

                    Next
                End If


            End If


            ' This final cleanup also runs when ChiusuraProgramma is True.
            Me("", "") = False


            TableLayoutPanel2.Visible = True

            PictureBox1.Visible = False

        Catch ex As Exception

            ' Any exception is recorded as E102. The progress display and live panel are restored.
            errore.CodiceErrore = "E102"
            errore.MessaggioErrore = ex.Message

            Me("", "") = False
            TableLayoutPanel2.Visible = True
            PictureBox1.Visible = False
        End Try


        ' The method reaches this line after a caught exception too. In that case the failure
        ' shows only through errore.CodiceErrore.
        Return True
    End Function



    Public Function AggiornaAnagrafiche(ByVal NomeTabella As String, ByVal Riga As System.Data.DataRow, ByRef errore As CPocketSell.CErrore) As Boolean

        ' When called from another thread, the method calls itself again on the UI thread through
        ' the delegate. That inner Boolean result is discarded and this call returns True.
        If FM.InvokeRequired Then
            Dim Aggiornamento As New CallBackAggiornaAnagrafiche(AddressOf AggiornaAnagrafiche)
            FM.Invoke(Aggiornamento, NomeTabella, Riga, errore)
        Else


            ' The last CAnagrafica grid view is kept so the Catch block can call EndDataUpdate on
            ' it after an exception.
            Dim VistaSelezionata As DevExpress.XtraGrid.Views.Grid.GridView = Nothing

            errore.Reset()
            Try


                For Each p As DevExpress.XtraTab.XtraTabPage In ContenitoreTAB.TabPages

                    If p.Controls.Count > 0 AndAlso TypeOf p.Controls(0) Is IPagina Then
                        Dim I As IPagina = p.Controls(0)


                        ' Dashboards are refreshed for any table name. Other pages, except the
                        ' welcome page, react only when their module's table equals NomeTabella.
                        If TypeOf I Is CDashBoard Then

                            CType(I, CDashBoard).AggiornaDati(NomeTabella)

                        Else


                            If TypeOf I Is CBenvenuto Then
                                Continue For
                            End If

                            If I.VoceMenu.Modulo.NomeTabella = NomeTabella Then

                                If TypeOf I Is CVista Then

                                    Dim V As CVista = I

                                    ' A CVista refreshes only when its table list contains the
                                    ' name. A CWebView in the same case refreshes without that
                                    ' check.
                                    If V.ElencoTabelle.Contains(NomeTabella) Then

                                        V.Aggiorna(NomeTabella)

                                    End If

                                End If


                                If TypeOf I Is CWebView Then

                                    Dim W As CWebView = I

                                    W.Aggiorna(NomeTabella)


                                End If

                                If TypeOf I Is CAnagrafica Then

                                    Dim Anagrafica As CAnagrafica = I
                                    Dim Tabella As System.Data.DataTable = Anagrafica.Tabella.Griglia.DataSource
                                    VistaSelezionata = Anagrafica.Tabella.VistaGriglia

                                    ' Existing grid rows are found by matching the gguid of the
                                    ' incoming row.
                                    Dim Righe() As System.Data.DataRow = Tabella.Select("gguid='" + Riga("gguid").ToString + "'")
                                    If Righe.Count > 0 Then

                                        ' When the incoming row's eli value equals this tab's
                                        ' Cestino value, the row still belongs in the view. Each
                                        ' copy of it, other than the incoming instance itself,
                                        ' takes its values, with NN reset to False and CC to 0.
                                        ' Otherwise the row has left this view and is removed. For
                                        ' example, a tab with Cestino 0 receiving eli 1 drops the
                                        ' row.
                                        If Riga("eli") = Anagrafica.Cestino Then

                                            For Each R_ As System.Data.DataRow In Righe
                                                If R_.Equals(Riga) = False Then
                                                    R_.ItemArray = Riga.ItemArray
                                                    R_("NN") = False
                                                    R_("CC") = 0
                                                End If

                                            Next
                                        Else


                                            Anagrafica.Tabella.VistaGriglia.BeginDataUpdate()

                                            For Each R_ As System.Data.DataRow In Righe

                                                Anagrafica.Tabella.TabellaDati.Rows.Remove(R_)
                                            Next

                                            Anagrafica.Tabella.VistaGriglia.EndDataUpdate()

                                        End If

                                    End If

                                    ' Righe still has its original length after removal, so this
                                    ' branch runs only when there was no match to begin with. A
                                    ' new row is added only if both arc and eli match this tab.
                                    ' For example, with NumeroArchivio 0 and Cestino 0, a row with
                                    ' arc 2 is ignored.
                                    If Righe.Count = 0 Then
                                        If Riga("arc") = Anagrafica.NumeroArchivio And Riga("eli") = Anagrafica.Cestino Then


                                            Anagrafica.Tabella.VistaGriglia.BeginDataUpdate()


                                            Dim NuovoRecord As System.Data.DataRow = Tabella.NewRow
                                            NuovoRecord.ItemArray = Riga.ItemArray
                                            NuovoRecord("NN") = False
                                            NuovoRecord("CC") = 0


                                            Tabella.Rows.Add(NuovoRecord)

                                            Anagrafica.Tabella.VistaGriglia.EndDataUpdate()
                                        End If
                                    End If


                                    ' This realignment runs for each matching CAnagrafica tab,
                                    ' even when no row changed.
                                    PostAggiornamentoAnagrafica(Anagrafica)

                                End If
                            End If
                        End If

                    End If


                Next


                ' This hook runs once per call, after all tabs are handled.
                MVersione.AggiornaSezioniSpecifiche(NomeTabella, Riga, errore)


            Catch ex As Exception
                errore.CodiceErrore = "E103"
                errore.MessaggioErrore = ex.Message

                ' EndDataUpdate is called so that a BeginDataUpdate interrupted by the exception
                ' does not leave the grid locked. Only the last view kept is closed.
                If Not IsNothing(VistaSelezionata) Then
                    VistaSelezionata.EndDataUpdate()
                End If
                Return False
            End Try

        End If
        Return True
    End Function

    Public Sub PostAggiornamentoAnagrafica(ByVal Anagrafica As CAnagrafica)


        If Anagrafica.VoceMenu.Modulo.TipoModulo = CDati.TipoModulo.Mappa Then
            Anagrafica.AggiornaMappa()
        End If

        If Anagrafica.VoceMenu.Modulo.TipoModulo = CDati.TipoModulo.Galleria Then
            Anagrafica.ImpostaGalleria()
        End If

        If Anagrafica.VoceMenu.Modulo.TipoModulo = CDati.TipoModulo.Agenda Then

            Anagrafica.AggiornaAgenda()

        End If

        ' The loop only checks whether TabellaDati has at least one row.
        Dim MostraDettaglio As Boolean = False

        For Each riga As System.Data.DataRow In Anagrafica.Tabella.TabellaDati.Rows
            MostraDettaglio = True
            Exit For
        Next


        If MostraDettaglio = False Then

            ' With no rows, Anagrafica and Documento modules lose their buttons. If the tab also
            ' shows the main archive (0) outside the bin (0), it switches to XtraTabPage5.
            If Anagrafica.VoceMenu.Modulo.TipoModulo = CDati.TipoModulo.Anagrafica Or Anagrafica.VoceMenu.Modulo.TipoModulo = CDati.TipoModulo.Documento Then

                If Anagrafica.Cestino = 0 And Anagrafica.NumeroArchivio = 0 Then
                    Anagrafica.XtraTabControl1.SelectedTabPage = Anagrafica.XtraTabPage5
                End If

                Anagrafica.AbilitaPulsanti = False
            End If

        Else

            ' With rows, a tab left on XtraTabPage5 moves to its module's default page. Anagrafica
            ' and Documento go to page 1, Agenda to page 2 and Mappa to page 3. Other module types
            ' stay where they are.
            If Anagrafica.XtraTabControl1.SelectedTabPage.Equals(Anagrafica.XtraTabPage5) Then

                Select Case Anagrafica.VoceMenu.Modulo.TipoModulo
                    Case CDati.TipoModulo.Anagrafica, CDati.TipoModulo.Documento

                        Anagrafica.XtraTabControl1.SelectedTabPage = Anagrafica.XtraTabPage1

                    Case CDati.TipoModulo.Agenda

                        Anagrafica.XtraTabControl1.SelectedTabPage = Anagrafica.XtraTabPage2

                    Case CDati.TipoModulo.Mappa

                        Anagrafica.XtraTabControl1.SelectedTabPage = Anagrafica.XtraTabPage3

                End Select

            End If


            Anagrafica.AbilitaPulsanti = True

        End If

        ' The auto-filter row is shown only when the grid's data source has rows. This checks the
        ' grid DataSource, not TabellaDati.
        If CType(Anagrafica.Tabella.Griglia.DataSource, System.Data.DataTable).Rows.Count > 0 Then

            Anagrafica.Tabella.VistaGriglia.OptionsView.ShowAutoFilterRow = True

        Else

            Anagrafica.Tabella.VistaGriglia.OptionsView.ShowAutoFilterRow = False

        End If

        ' Totals are recomputed last so they reflect the final row set.
        Anagrafica.CalcolaTotali()

    End Sub

    ''' <summary>
    ''' Unlike AggiornaAnagrafiche, this method does not move itself onto the UI thread.
    ''' </summary>
    Public Function EliminaDaAnagrafiche(ByVal NomeTabella As String, ByVal Riga As System.Data.DataRow, ByRef errore As CPocketSell.CErrore) As Boolean


        errore.Reset()
        Try

            ' A row that is Deleted or Detached cannot have its values read, so there is nothing
            ' to look up. The method returns True.
            If Riga.RowState = DataRowState.Deleted Or Riga.RowState = DataRowState.Detached Then
                Return True
            End If


            ' The gguid is read once, before the loop, and used for every tab.
            Dim gguid As String = Riga("gguid")


            ' Views and web views refresh as in AggiornaAnagrafiche, but without checking the
            ' module table. A CAnagrafica tab removes rows matching the gguid whatever NomeTabella
            ' is.
            For Each p As DevExpress.XtraTab.XtraTabPage In ContenitoreTAB.TabPages


                If p.Controls.Count > 0 Then

                    If TypeOf p.Controls(0) Is IPagina Then
                        Dim I As IPagina = p.Controls(0)
                        If TypeOf I Is CVista Then

                            Dim V As CVista = I

                            If V.ElencoTabelle.Contains(NomeTabella) Then

                                V.Aggiorna(NomeTabella)

                            End If

                        End If


                        If TypeOf I Is CWebView Then

                            Dim W As CWebView = I

                            W.Aggiorna(NomeTabella)


                        End If

                        If TypeOf I Is CAnagrafica Then

                            Dim Anagrafica As CAnagrafica = I

                            Dim Tabella As System.Data.DataTable = Anagrafica.Tabella.Griglia.DataSource

                            Dim Righe() As System.Data.DataRow = Tabella.Select("gguid='" + gguid + "'")
                            If Righe.Count > 0 Then


                                Anagrafica.Tabella.VistaGriglia.BeginDataUpdate()

                                For Each R_ As System.Data.DataRow In Righe
                                    ' Each removal is guarded on its own, so one failure does not
                                    ' stop the other removals or skip EndDataUpdate.
                                    Try

                                        Anagrafica.Tabella.TabellaDati.Rows.Remove(R_)
                                    Catch ex As Exception

                                    End Try

                                Next

                                Anagrafica.Tabella.VistaGriglia.EndDataUpdate()

                            End If

                            ' Only map modules are refreshed here. PostAggiornamentoAnagrafica is
                            ' not called after a deletion.
                            If Anagrafica.VoceMenu.Modulo.TipoModulo = CDati.TipoModulo.Mappa Then

                                Anagrafica.AggiornaMappa()

                            End If

                        End If
                    End If

                End If

            Next


        Catch ex As Exception
            ' Unlike the sync method, an exception here is recorded as E104 and False is returned.
            errore.CodiceErrore = "E104"
            errore.MessaggioErrore = ex.Message
            Return False
        End Try

        Return True
    End Function

End Class
