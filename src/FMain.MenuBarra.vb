' Builds the popup menus behind two navigation buttons, starts new records from bar buttons, runs
' the shutdown sequence when the main form closes, opens store and upgrade pages, and applies the
' account reply to the title bar. Each menu handler clears FM's popup, adds entries through
' AggiungiVocePopMenu with a tag array whose first element names the entry kind, and attaches
' every entry to the shared PremoBottonePOP handler. It then adds the contents of
' FM.BottoniMenuPop to FM.PM and shows it under the clicked button. Closing saves pages and
' dashboards, settles unsaved details, stops the clock timer, saves settings, may zip an Access
' database, and finally closes the shared connection.
Imports NOTExtension
Imports System.ComponentModel
Imports NCalc
Imports System.Threading
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Drawing.Printing
Imports System.IO
Imports MoonSharp.Interpreter
Imports Zenrerex.CDati
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports System.Runtime.CompilerServices
Imports Zenrerex.DashBoard
Imports Zenrerex.CLUA
Imports DevExpress.XtraBars.Navigation
Imports DevExpress.XtraWaitForm
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.Utils
Imports DevExpress.XtraRichEdit.API.Native
Imports FastColoredTextBoxNS
Imports System.Net
Imports DevExpress.Utils.Menu
Imports System.Security.Cryptography
Imports System.Text
Imports DevExpress.Utils.Animation
Imports DevExpress.XtraBars.ToolbarForm


Partial Class FMain
    Inherits DevExpress.XtraEditors.XtraForm

#Region "Men"

    Private Sub NavButton6_ElementClick(sender As Object, e As NavElementEventArgs) Handles NavButton6.ElementClick
        ' The cursor position is turned into pane coordinates and hit-tested, so a click on the
        ' pane but off any button builds no menu.
        Dim puntoclick As Point = TileNavPane2.PointToClient(Cursor.Position)
        Dim infoclick As TileNavPaneHitInfo = TileNavPane2.ViewInfo.CalcHitInfo(puntoclick)
        If infoclick.InButton Then
            Dim areabottone As Rectangle = infoclick.ButtonInfo.Bounds()
            ' Starts from an empty popup; the entries shown at the end are read back from
            ' FM.BottoniMenuPop.
            MMain.FM.ResettaPopMenu()

            Dim Az As New List(Of Object())
            For Each Scri In MMain.NT.Sistema.ElencoScript
                ' The first Len+2 characters of the script name must equal "**" plus the program
                ' name, so for program "ABC" a name "**ABC_Export" matches and "**ABX_Export" does
                ' not. The type in element 1 must also be a program action, and element 2 becomes
                ' the caption.
                If Mid(Scri(0), 1, Len(MMain.NomeProgramma) + 2) = "**" & MMain.NomeProgramma And Scri(1) = CPocketSell.TipoScript.AzioneProgramma Then
                    Az.Add(Scri)
                End If
            Next
            Dim AzLUA As New List(Of CScriptLUA)
            For Each Scri In MMain.NT.Sistema.ElencoScriptLUA
                ' LUA scripts need only the "**" prefix on NomeTabella, with no program-name
                ' check.
                If Mid(Scri.NomeTabella, 1, 2) = "**" And Scri.TipoScript = CPocketSell.TipoScript.AzioneProgramma Then
                    AzLUA.Add(Scri)
                End If
            Next
            Dim ToolE As New List(Of IToolE)
            Dim ToolEList = New List(Of String)(MMain.NT.Sistema.ListaToolEsterni.Keys)
            For Each TEL In ToolEList
                ' Only external tools of type Program go into this menu, and each is looked up by
                ' its key.
                If MMain.NT.Sistema.ListaToolEsterni(TEL).Type = IToolE.ToolType.Program Then
                    ToolE.Add(MMain.NT.Sistema.ListaToolEsterni(TEL))
                End If
            Next
            If Az.Count > 0 Or AzLUA.Count > 0 Or ToolE.Count > 0 Then
                Dim nuovibottoni As New List(Of DevExpress.XtraBars.BarItem)
                For Each A In Az
                    ' The tag pairs a kind string with the source script or tool, which is what
                    ' lets the single PremoBottonePOP handler tell the three kinds apart.
                    Dim B = MMain.FM.AggiungiVocePopMenu(A(2), {"SCRIPTAZIONEPROGRAMMA", A}, My.Resources.script32, True)
                    AddHandler B.ItemClick, AddressOf PremoBottonePOP
                    nuovibottoni.Add(B)
                Next
                For Each A In AzLUA
                    Dim B = MMain.FM.AggiungiVocePopMenu(A.NomeScript, {"SCRIPTAZIONEPROGRAMMALUA", A}, My.Resources.wizard32, True)
                    AddHandler B.ItemClick, AddressOf PremoBottonePOP
                    nuovibottoni.Add(B)
                Next
                For Each A In ToolE
                    Dim B = MMain.FM.AggiungiVocePopMenu(A.ToolName, {"TOOLPROGRAMMA", A}, My.Resources.technical_wrench32, True)
                    AddHandler B.ItemClick, AddressOf PremoBottonePOP
                    nuovibottoni.Add(B)
                Next
            End If
            ' When no script or tool qualifies, the collection is empty and no popup appears.
            If MMain.FM.BottoniMenuPop.Count > 0 Then
                MMain.FM.PM.AddItems(MMain.FM.BottoniMenuPop.ToArray())
                ' Y is the button height in pane coordinates, so the popup opens just below a
                ' button that starts at the pane's top edge.
                Dim puntoshow As Point = TileNavPane2.PointToScreen(New Point(areabottone.X, areabottone.Height))
                MMain.FM.PM.ShowPopup(puntoshow)
            End If
        End If
    End Sub


    ''' <summary>
    ''' Shared handler for bar buttons whose Tag is an array: element 0 is the kind and element 1
    ''' the key. Any kind other than the two below does nothing.
    ''' </summary>
    Private Sub BottoneBarra(sender As Object, e As NavElementEventArgs)
        Dim SendB = DirectCast(sender, NavButton)
        Dim Tag() As Object = SendB.Tag
        Select Case Tag(0)
            Case "NUOVODLL"
                Dim errore As New CZenrerex.CError
                ' Tag(1) must be a key of ListaSezioniEsterne. Add reports failure by returning
                ' False with the message in errore.
                If MMain.NT.Sistema.ListaSezioniEsterne(Tag(1)).Add(errore) = False Then
                    MMain.FM.VisualizzaErrore(errore.Message)
                End If
            Case "NUOVO"
                For Each M In Moduli
                    ' Only the first live module with a table and a matching GUID opens a new
                    ' detail. If none matches, the click does nothing.
                    If Not IsNothing(M.TabellaDB) And M.Eliminato = False And M.GGUIDModulo = Tag(1) Then
                        AggiungiDettaglio(sender, "", M, Nothing, Nothing, MMain.Errore)
                        Exit Sub
                    End If
                Next
        End Select
    End Sub

    Private Sub NavButton10_ElementClick(sender As Object, e As NavElementEventArgs) Handles NavButton10.ElementClick

        Dim puntoclick As Point = TileNavPane2.PointToClient(Cursor.Position)
        Dim infoclick As TileNavPaneHitInfo = TileNavPane2.ViewInfo.CalcHitInfo(puntoclick)
        If infoclick.InButton Then
            Dim areabottone As Rectangle = infoclick.ButtonInfo.Bounds()
            MMain.FM.ResettaPopMenu()
            Dim BottonePoP As DevExpress.XtraBars.BarItem

            ' The payment block applies only to users who are not superusers.
            Dim bloccapagamenti As Boolean = False
            If MMain.BloccaPagamenti = True And MMain.NT.SuperU = False Then
                bloccapagamenti = True
            End If
            ' The Or is False only when both edition flags are set. A local system with Standard
            ' but not PRO therefore still gets the upgrade entry.
            If MMain.NT.Sistema.Cloud = False And (MMain.NT.Sistema.VersioneStandard = False Or MMain.NT.Sistema.VersionePRO = False) And bloccapagamenti = False Then
                BottonePoP = MMain.FM.AggiungiVocePopMenu(MMain.NT.TR("EXECUTEUPGRADEVERS"), {"PASSSAABASIC"}, My.Resources.database_up32, True)
                BottonePoP.ItemAppearance.Normal.Font = New Font("Calibri", 10, FontStyle.Bold)
                AddHandler BottonePoP.ItemClick, AddressOf PremoBottonePOP
            End If
            ' The cloud upgrade entry is for administrators of cloud systems, and BloccaNuoviDB
            ' hides it.
            If MMain.NT.Sistema.Amministratore And MMain.NT.Sistema.Cloud = True And MMain.BloccaNuoviDB = False Then
                BottonePoP = MMain.FM.AggiungiVocePopMenu(MMain.NT.TR("UPGRADETOCLOUD"), {"PASSAALCLOUD"}, My.Resources.cloud_up32, True)
                BottonePoP.ItemAppearance.Normal.Font = New Font("Calibri", 10, FontStyle.Bold)
                AddHandler BottonePoP.ItemClick, AddressOf PremoBottonePOP
            End If
            ' Each guide and support entry appears only when its link is non-empty.
            If LinkManuale <> "" Then
                Dim BottonePoP1 = MMain.FM.AggiungiVocePopMenu(MMain.NT.TRI("HELP"), {"GUIDAPRINCIPALE"}, My.Resources.faq32, True)
                AddHandler BottonePoP1.ItemClick, AddressOf PremoBottonePOP
            End If

            If MMain.NT.Sistema.LinkGuida <> "" Then
                Dim BottonePoP1 = MMain.FM.AggiungiVocePopMenu(MMain.NT.TR("HELPDB"), {"GUIDADB"}, My.Resources.faq32, True)
                AddHandler BottonePoP1.ItemClick, AddressOf PremoBottonePOP
            End If
            ' Package install and database export are offered to users with admin options,
            ' superusers or administrators.
            If MMain.NT.Sistema.OpzioniAdmin Or MMain.NT.SuperU Or MMain.NT.Sistema.Amministratore Then
                BottonePoP = MMain.FM.AggiungiVocePopMenu(MMain.NT.TR("INSTALLPACK"), {"INSTALLAPACCHETTO"}, My.Resources.cube_add32, True)
                AddHandler BottonePoP.ItemClick, AddressOf PremoBottonePOP
                BottonePoP = MMain.FM.AggiungiVocePopMenu(MMain.NT.TR("EXPORTDB"), {"ESPORTASTRUTTURAEDATI"}, My.Resources.storage_432, True)
                AddHandler BottonePoP.ItemClick, AddressOf PremoBottonePOP
            End If
            Dim listagbb As New List(Of Object())
            If MMain.DistributoreLanveBex = True Then
                BottonePoP = MMain.FM.AggiungiVocePopMenu(MMain.NT.TR("GUIDEAI"), {"GUIDAAI"}, My.Resources.chatbot32, True)
                AddHandler BottonePoP.ItemClick, AddressOf PremoBottonePOP
            End If

            If LinkSupporto <> "" Then
                BottonePoP = MMain.FM.AggiungiVocePopMenu(MMain.NT.TR("ASKFORASSISTANCE"), {"RICHIEDIASSISTENZA"}, My.Resources.help32b, True)
                AddHandler BottonePoP.ItemClick, AddressOf PremoBottonePOP
                BottonePoP = MMain.FM.AggiungiVocePopMenu(MMain.NT.TR("BUYASSISTANCE"), {"ACQUISTAASSISTENZA"}, My.Resources.call_center_agent32, True)
                AddHandler BottonePoP.ItemClick, AddressOf PremoBottonePOP
            End If
            If MMain.LinkSupportoOnLine <> "" Then
                BottonePoP = MMain.FM.AggiungiVocePopMenu(MMain.NT.TR("REMOTEASSISTANCE"), {"ASSISTENZAREMOTA"}, My.Resources.stick_man32, True)
                AddHandler BottonePoP.ItemClick, AddressOf PremoBottonePOP
            End If
            BottonePoP = MMain.FM.AggiungiVocePopMenu(MMain.NT.TR("CHANGEUSER"), {"CAMBIOUTENTE"}, My.Resources.anonymous_1_32, True)
            AddHandler BottonePoP.ItemClick, AddressOf PremoBottonePOP

            If LinkCanaleYOUTUBE <> "" Then
                BottonePoP = MMain.FM.AggiungiVocePopMenu(MMain.NT.TR("VIDEOTUTORIALN4"), {"YOUTUBE"}, My.Resources.youtube32, True)
                AddHandler BottonePoP.ItemClick, AddressOf PremoBottonePOP
            End If

            'Visualizzazione dei video online
            Dim liquery As New List(Of JObject)
            ' Video is optional; when it is Nothing, no video submenu is built.
            If IsNothing(MMain.NT.Sistema.Video) = False Then
                For Each lQ As JObject In MMain.NT.Sistema.Video
                    Dim system As Long = (lQ("system"))
                    Dim device As Long = (lQ("device"))
                    ' Both values must have bit 0 set: system 3 and device 5 give 3 And 5 And 1 =
                    ' 1, so the video is kept, while system 2 gives 0 and it is dropped.
                    If (system And device And 1) = 1 Then
                        liquery.Add(lQ)
                    End If
                Next
            End If
            If liquery.Count > 0 Then
                Dim ElencoV As New List(Of DevExpress.XtraBars.BarItem)

                For Each Q As JObject In liquery
                    ' Unlike the top-level entries, these items pass False and are gathered in
                    ' ElencoV. Each tag carries the player URL built from the video key and the
                    ' lower-cased program code.
                    BottonePoP = MMain.FM.AggiungiVocePopMenu(Q("description"), {"GUIDA", "https://video.example/video-player/?code=" & Q("key").ToString & "&system=" & LCase(SiglaProgramma)}, My.Resources.videot32, False)
                    AddHandler BottonePoP.ItemClick, AddressOf PremoBottonePOP
                    ElencoV.Add(BottonePoP)
                Next
                ' The gathered video items become one submenu instead of separate top-level
                ' entries.
                MMain.FM.AggiungiMenuPopMenu(MMain.NT.TR("VIDEOONLINE"), My.Resources.videot32, ElencoV, True)
            End If
            ' Only local free systems, with neither edition flag set, show this entry, and only to
            ' administrators.
            If MMain.NT.Sistema.Cloud = False And MMain.NT.Sistema.Amministratore And MMain.NT.Sistema.VersionePRO = False And MMain.NT.Sistema.VersioneStandard = False Then
                BottonePoP = MMain.FM.AggiungiVocePopMenu(MMain.NT.TR("SPACEUTILES"), {"SPAZIOGRATIS"}, My.Resources.database_zoom32, True)
                BottonePoP.ItemAppearance.Normal.Font = New Font("Calibri", 10, FontStyle.Bold)
                AddHandler BottonePoP.ItemClick, AddressOf PremoBottonePOP
            End If

            BottonePoP = MMain.FM.AggiungiVocePopMenu(MMain.NT.TR("INFOPROG"), {"INFOPROGRAMMA"}, My.Resources.razzo32, True)
            AddHandler BottonePoP.ItemClick, AddressOf PremoBottonePOP

            MMain.FM.PM.AddItems(MMain.FM.BottoniMenuPop.ToArray())
            Dim puntoshow As Point = TileNavPane2.PointToScreen(New Point(areabottone.X, areabottone.Height))
            MMain.FM.PM.ShowPopup(puntoshow)
        End If

    End Sub

#End Region


    Private Sub FMain_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Try
            ' If the special pages cannot be saved, closing is cancelled. Error code "E000"
            ' cancels without showing a message.
            If Me.SalvaPagineSpeciali(MMain.Errore) = False Then
                If MMain.Errore.CodiceErrore <> "E000" Then
                    MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                End If
                e.Cancel = True
                Exit Sub
            End If

            ' The first control of each tab decides its kind: dashboards are saved for the current
            ' user and web views are disposed.
            For Each Pag As DevExpress.XtraTab.XtraTabPage In MMain.FM.ContenitoreTAB.TabPages
                If TypeOf (Pag.Controls(0)) Is CDashBoard Then
                    DirectCast(Pag.Controls(0), CDashBoard).SalvaDashBoard(MMain.NT.Sistema.NomeUtente, True)

                End If
                If TypeOf (Pag.Controls(0)) Is CWebView Then
                    DirectCast(Pag.Controls(0), CWebView).CBoxWebView1.Dispose()
                End If
            Next

            Dim DatiApertiLostFocus As Boolean = False
            'Controllo che nessun dato sia aperto senza salvataggio
            If IsNothing(MenuAperti) = False Then
                ' This first pass only finds whether any open detail has unsaved changes.
                For Each e1 In MenuAperti.Elements
                    Dim D As IDettaglio = e1.Tag
                    If D.MODATT = True Then
                        DatiApertiLostFocus = True
                        Exit For
                    End If
                Next

            End If
            If DatiApertiLostFocus = True Then
                ' Cancel keeps the form open, Yes saves and closes every modified detail, and No
                ' goes on closing without saving.
                Dim ReturnOK1 As FMessaggio.TipoMessaggio = MMain.NT.CBOX(MMain.NT.TR(""), FMessaggio.TipoPulsanti.SINOAnnulla, FMessaggio.TipoIcona.Domanda, "OK")
                If ReturnOK1 = FMessaggio.TipoMessaggio.Annulla Then
                    e.Cancel = True
                    Exit Sub
                Else
                    If ReturnOK1 = FMessaggio.TipoMessaggio.Si Then


                        ' The scan restarts after each closed detail, so the Elements enumeration
                        ' never continues past a close. It ends after a full pass finds no
                        ' modified detail.
                        Dim chiudi As Boolean = True
                        While chiudi = True
                            chiudi = False
                            If IsNothing(MenuAperti) = False Then
                                For Each e1 In MenuAperti.Elements
                                    Dim D As IDettaglio = e1.Tag
                                    If D.MODATT = True Then
                                        ' A failed save or close cancels the shutdown at once and
                                        ' leaves the remaining details open.
                                        If D.Salva(MMain.Errore) = False Then
                                            MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                                            e.Cancel = True
                                            Exit Sub
                                        End If
                                        If D.ChiudiDettaglio(MMain.Errore) = True Then
                                            chiudi = True
                                            Exit For
                                        Else
                                            MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                                            e.Cancel = True
                                            Exit Sub
                                        End If

                                    End If
                                Next

                            End If
                        End While

                    End If

                End If

            End If
            'Continuo con la procedura base 

            If IsNothing(Orologio) = False Then
                ' Orologio is a threading timer; Infinite for both due time and period stops
                ' further ticks during shutdown.
                Orologio.Change(Timeout.Infinite, Timeout.Infinite)
            End If

            ' A failure here is shown, but closing continues.
            If MMain.NT.Sistema.SalvaSettaggiSO(MMain.Errore) = False Then
                MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
            End If
            If IsNothing(PaginaOpzioni) = False Then
                If PaginaOpzioni.CElencoStampe1.ContenitoreTAB.TabPages.Count > 0 Then
                    PaginaOpzioni.CElencoStampe1.ContenitoreTAB.TabPages.Clear()
                End If
            End If

            ' The backup runs only when a folder is set, TipoBackup is 1 and the database is
            ' Access. Folder "D:\Bk" with system "Shop" yields "D:\Bk\bk_Shop.zip", and the old
            ' file is deleted first, so only one backup is kept.
            If MMain.NT.Sistema.CartellaBackup <> "" And MMain.NT.Sistema.TipoBackup = 1 And MMain.NT.Sistema.TipoDB = TipoDataBase.Access Then
                Try
                    MMain.FM.VisualizzaWarning(MMain.NT.TR("EXECUTEBACKUP"))

                    System.Threading.Thread.Sleep(500)
                    Timer1.Stop()
                    If System.IO.File.Exists(MMain.NT.Sistema.CartellaBackup & "\bk_" & MMain.NT.Sistema.NomeSistema & ".zip") Then
                        System.IO.File.Delete(MMain.NT.Sistema.CartellaBackup & "\bk_" & MMain.NT.Sistema.NomeSistema & ".zip")
                    End If
                    Using zip1 As Ionic.Zip.ZipFile = New Ionic.Zip.ZipFile()
                        ' The empty directory argument places the database file at the root of the
                        ' archive.
                        zip1.AddFile(MMain.NT.Sistema.PercorsoDataBase, "")
                        zip1.Save(MMain.NT.Sistema.CartellaBackup & "\bk_" & MMain.NT.Sistema.NomeSistema & ".zip")
                    End Using
                    MMain.FM.VisualizzaConferma(MMain.NT.TR("CONFIRMBACKUP"))
                    Timer1.Stop()
                    System.Threading.Thread.Sleep(1000)
                Catch ex As Exception
                    ' A backup failure is only shown, and the rest of the shutdown still runs.
                    MMain.FM.VisualizzaErrore(ex.Message)

                End Try

            End If

            ' Collected error messages are sent only when there are any.
            If MMain.NT.ElencoMessaggiErrori.Count > 0 Then

                InviaErrori()

            End If
            ' The result is not checked, so a failure here is not reported.
            MMain.NT.Sistema.SalvaSettaggi(MMain.Errore)

            ' The shared connection is closed, disposed and set to Nothing only when it is open.
            If MMain.NT.Sistema.CN.State = ConnectionState.Open Then
                MMain.NT.Sistema.CN.Close()
                MMain.NT.Sistema.CN.Dispose()
                MMain.NT.Sistema.CN = Nothing
            End If
        Catch ex As Exception

        End Try


    End Sub

    Sub RinnovaAbbonamentoCloud()
        Try
            ' The whole URL, including the account token, seed and database name, goes through
            ' EscapeUriString before the default browser opens it. Any failure is shown as an
            ' error.
            System.Diagnostics.Process.Start(Uri.EscapeUriString(MMain.LinkEcommerce & "&token=" & MMain.NT.AccountMCP(MMain.NT.AccountAttuale).TokenAccount & "&seed=" & MMain.NT.Sistema.Seme & "&renew=1&db=" & MMain.NT.Sistema.NomeSistema & "&months=12"))
        Catch ex As Exception
            VisualizzaErrore(ex.Message)
        End Try
    End Sub
    Sub UpgradeCloud2()
        ' The edition flags pick the upgrade level: none gives gratis, Standard only gives
        ' standard, and both give pro. PRO without Standard matches no branch, so nothing opens.
        If MMain.NT.Sistema.VersioneStandard = False And MMain.NT.Sistema.VersionePRO = False Then
            System.Diagnostics.Process.Start(Uri.EscapeUriString(MMain.LinkEcommerce & "&seed=" & MMain.NT.Sistema.Seme & "&upgrade=gratis&db=" & MMain.NT.Sistema.NomeSistema & "&dblabel=" & MMain.NT.Sistema.Etichetta & "&cloud=1"))
        ElseIf MMain.NT.Sistema.VersioneStandard = True And MMain.NT.Sistema.VersionePRO = False Then
            System.Diagnostics.Process.Start(Uri.EscapeUriString(MMain.LinkEcommerce & "&seed=" & MMain.NT.Sistema.Seme & "&upgrade=standard&db=" & MMain.NT.Sistema.NomeSistema & "&dblabel=" & MMain.NT.Sistema.Etichetta & "&cloud=1"))
        ElseIf MMain.NT.Sistema.VersioneStandard = True And MMain.NT.Sistema.VersionePRO = True Then
            System.Diagnostics.Process.Start(Uri.EscapeUriString(MMain.LinkEcommerce & "&seed=" & MMain.NT.Sistema.Seme & "&upgrade=pro&db=" & MMain.NT.Sistema.NomeSistema & "&dblabel=" & MMain.NT.Sistema.Etichetta & "&cloud=1"))
        End If
    End Sub
    Sub UpgradeCloud()

        Dim BloccaPagamenti As Boolean = False
        If MMain.BloccaNuoviDB = True And MMain.NT.SuperU = False Then
            BloccaPagamenti = True
        End If
        ' Unlike the help menu, this check uses BloccaNuoviDB; blocked users are told to contact
        ' their dealer.
        If BloccaPagamenti = False Then
            Dim FScelta As New FVendita
            FScelta.SoloCloud = True
            FScelta.Sistema = MMain.NT.Sistema
            ' If the sales form reports an error while it is being set up, it is disposed without
            ' being shown.
            If FScelta.ErroreFinestra = False Then
                FScelta.ShowDialog()
            Else
                FScelta.Dispose()
                FScelta = Nothing
            End If
        Else
            MMain.NT.CBOX(MMain.NT.TR("CONTACTDEALER"), FMessaggio.TipoPulsanti.OK, FMessaggio.TipoIcona.Info, "OK")
        End If
    End Sub
    Sub VaiAECommerce()
        System.Diagnostics.Process.Start(Uri.EscapeUriString("https://store.example"))
    End Sub

    Sub UpgradeVersione()
        ' Same sales dialog as UpgradeCloud, but without the cloud-only flag or the block check.
        Dim FScelta As New FVendita
        FScelta.Sistema = MMain.NT.Sistema
        If FScelta.ErroreFinestra = False Then
            FScelta.ShowDialog()
        Else
            FScelta.Dispose()
            FScelta = Nothing
        End If


    End Sub

    Private Sub w_DownloadDataCompleted(sender As Object, e As DownloadDataCompletedEventArgs) Handles w.DownloadDataCompleted
        Try
            ' This completes the login request sent through w. e.Result throws if the download
            ' failed, and that failure is caught and ignored.
            Dim jsonReply As Dictionary(Of [String], Object) = JsonConvert.DeserializeObject(Of Dictionary(Of [String], Object))(System.Text.Encoding.UTF8.GetString(e.Result))
            ' Reading the nested field relies on late binding, so a missing "user" or
            ' "assistenza_minuti" key ends in the empty Catch.
            MMain.NT.AccountMCP(MMain.NT.AccountAttuale).MinutiAssistenza = CDbl(jsonReply("user")("assistenza_minuti"))
            If MMain.NT.SalvaSettaggiMCP(MMain.NT.AccountMCP, MMain.NT.CNMCP, MMain.Errore) = False Then
                MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
            End If
            ' The title is rebuilt so the refreshed assistance minutes appear in it.
            MMain.FM.AggiornaTitoloForm()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub AL_BeforeFormShow(sender As Object, e As DevExpress.XtraBars.Alerter.AlertFormEventArgs) Handles AL.BeforeFormShow
        ' Both branches give 100, so every alert is 300 by 100 whatever AutoHeight is.
        e.AlertForm.Size = New Size(300, If(AL.AutoHeight, 100, 100))

        ' An opacity of 1 shows the alert fully opaque.
        e.AlertForm.OpacityLevel = 1
    End Sub

End Class
