' Handles clicks on the main window's popup menu items. Each item's Tag is an Object array whose
' first element is a verb string, and a Select Case sends the remaining elements to an existing
' dialog, form or helper. Branches that take Errore report through that shared error object, which
' is reset when the handler starts. Any exception is also stored in Errore, and one check after
' the Try shows whatever message ended up there.
Imports DevExpress.XtraBars

Partial Friend Class FMain

    ''' <summary>
    ''' Popup verbs of the main window. Tag(0) is the verb; the other items are what the menu
    ''' builder put there (FMain.AggiungiDettaglio, .SincroSilenzioso, .PagineSpeciali, .MenuBarra, .LinkNios). Each verb runs the code that already does it.
    ''' </summary>
    Public Sub PremoBottonePOP(sender As Object, e As ItemClickEventArgs)
        ' Index 0 holds the verb; what the later indexes mean depends on the verb, as set by the
        ' menu builder.
        Dim Tag() As Object = e.Item.Tag
        ' The reset comes first, so the check at the end shows only what this click produced and
        ' not a message left over from an earlier action.
        Errore.Reset()
        Try
            Select Case CStr(Tag(0))
                Case "AGGIUNGID"
                    For Each M In Moduli
                        ' Only the first module whose GGUID matches Tag(1) gets a detail; when
                        ' none matches, nothing happens and no message is shown.
                        If M.GGUIDModulo = Tag(1) Then AggiungiDettaglio(sender, "", M, Nothing, Nothing, Errore) : Exit For
                    Next
                Case "AGGIUNGIDLL"
                    Dim ER As New CZenrerex.CError
                    ' This verb uses its own local error object and shows its message at once, so
                    ' the shared Errore stays empty for the final check.
                    If Not NT.Sistema.ListaSezioniEsterne(Tag(1)).Add(ER) Then VisualizzaErrore(ER.Message)
                Case "APRIDATABASE"
                    ApriDatabase(Tag(1), NT.AccountAttuale)
                Case "APRISCHEMA"
                    ' Tag: verb, schema row, module, starting tab, GGUID, object (FMain.AggiungiDettaglio.vb).
                    Dim Schema As CDettaglio = AggiungiDettaglioSchema(CType(Tag(2), CDati.CModulo).NomeTabella, Tag(4), Tag(1)(0), Errore)
                    ' The second step runs only when the first call returned a detail; on Nothing,
                    ' any message that call put in Errore is shown at the end.
                    If Not IsNothing(Schema) Then AggiungiDettaglioSchema(Schema, Tag(3), Errore)
                Case "AZIONEWEB"
                    GestisciLinkNios(Tag(1), Tag(2), True)
                Case "NUOVODATABASE", "NUOVODATABASECLOUD"
                    ' Both verbs open the same start dialog for the current account; only Storia
                    ' differs, chosen by comparing the verb string.
                    Dim FS As New FStart With {.SAccount = NT.AccountMCP(NT.AccountAttuale), .Storia = If(Tag(0) = "NUOVODATABASE", FStart.TipoStoria.AggiungiDataBase, FStart.TipoStoria.NuovoDataBaseCloud)}
                    FS.ShowDialog()
                Case "CAMBIOUTENTE"
                    ' The login dialog sets NT.Sistema again; cancelling it keeps the current user.
                    Dim Prima As CSistema = NT.Sistema
                    Dim Accesso As New FSplash
                    Accesso.ShowDialog()
                    ' Exit Sub skips both the menu rebuild and the final error display, so
                    ' cancelling changes nothing on screen.
                    If NT.Sistema Is Nothing Then NT.Sistema = Prima : Exit Sub
                    ' Passing True closes every open tab page before the menu is rebuilt for the
                    ' new user.
                    GeneraMenu(True, Errore)
                    AggiornaTitoloForm()
                Case "INSTALLAPACCHETTO"
                    ' The filter comes from a translated text whose *n* placeholder is replaced
                    ' with the package extension.
                    Dim OFD As New OpenFileDialog With {.Filter = Replace(NT.TR("FILETYPE2"), "*n*", EstensionePacchetto), .CheckFileExists = True}
                    If OFD.ShowDialog() <> DialogResult.OK Then Exit Sub
                    If NT.InstallaFilePacchetto(NT.AccountMCP(NT.AccountAttuale), NT.Sistema, OFD.FileName, Errore) Then VisualizzaConferma(NT.TR("PACKSUCCESFULINSTALL"))
                Case "ESPORTASTRUTTURAEDATI"
                    ' As the database editor does for its "ESPORTASTRUTTURAEDATI" (CEditorDataBase.vb).
                    Dim SFD As New SaveFileDialog With {.Filter = Replace(NT.TR("FILETYPE2"), "*n*", EstensionePacchetto), .Title = NT.TR("NAMEFILEEXPORT"), .FileName = NT.Sistema.NomeSistema}
                    ' An empty file name is rejected even when the dialog returned OK.
                    If SFD.ShowDialog() <> DialogResult.OK OrElse SFD.FileName = "" Then Exit Sub
                    Dim Pacchetto As Dictionary(Of String, Object) = New CSincro().EstraiDataBase(NT.Sistema, True, Errore)
                    ' Exit Try skips the save but still reaches the final check, which shows the
                    ' extraction error left in Errore.
                    If IsNothing(Pacchetto) Then Exit Try
                    ' Any file already at the chosen path is deleted before the package is saved
                    ' there.
                    If IO.File.Exists(SFD.FileName) Then IO.File.Delete(SFD.FileName)
                    If NT.SalvaPacchetto(SFD.FileName, Pacchetto, Errore, DB.ElencoCampiFileXEsportazione(NT.Sistema, New List(Of String) From {"*welcome*", "*logo*", "*"})) Then VisualizzaConferma(NT.TR("EXPORTSUCCESS"))
                Case "SINCRONIZZA", "FORZASINC3G", "FORZASINC7G"
                    ' A forced sync asks the cloud for everything changed in the last 3 or 7 days.
                    If Tag(0) <> "SINCRONIZZA" Then NT.Sistema.TID = NT.TidToNum(Now.AddDays(If(Tag(0) = "FORZASINC3G", -3, -7)))
                    If SincronizzaMAIN(Errore, NavButton2, TileNavPane1, False, False) = False Then
                        VisualizzaErrore(Errore.MessaggioErrore)
                    Else
                        VisualizzaConferma(NT.TR("SYNCCOMPLETE"))
                        AggiornaTitoloForm()
                    End If
                Case "GUIDA"
                    ' Addresses are escaped before being passed to the shell, so a space in Tag(1)
                    ' becomes %20.
                    Process.Start(Uri.EscapeUriString(Tag(1)))
                Case "GUIDAPRINCIPALE"
                    Process.Start(Uri.EscapeUriString(LinkManuale))
                Case "GUIDADB"
                    Process.Start(Uri.EscapeUriString(NT.Sistema.LinkGuida))
                Case "RICHIEDIASSISTENZA"
                    InviaRichiesta()
                Case "ASSISTENZAREMOTA"
                    Process.Start(Uri.EscapeUriString(LinkSupportoOnLine))
                Case "YOUTUBE"
                    Process.Start(Uri.EscapeUriString(LinkCanaleYOUTUBE))
                Case "ACQUISTAASSISTENZA"
                    VaiAECommerce()
                Case "GUIDAAI"
                    Dim F As New FGuidaAI With {.TopMost = True}
                    F.Show()
                Case "INFOPROGRAMMA"
                    Dim F As New Finfo
                    F.ShowDialog()
                Case "PASSSAABASIC"
                    UpgradeVersione()
                Case "PASSAALCLOUD"
                    UpgradeCloud()
                Case "AUMENTACLOUD"
                    UpgradeCloud2()
                Case "RINNOVACLOUD"
                    RinnovaAbbonamentoCloud()
                Case "TRASFORMALOCALE"
                    TrasformaInLocale(Errore)
                Case "SPAZIOCLOUD", "SPAZIOGRATIS"
                    Dim F As New FSpazio
                    ' One dialog serves both verbs; Tipo selects cloud or free reading according
                    ' to the verb.
                    F.Tipo = If(Tag(0) = "SPAZIOCLOUD", FSpazio.TipoLettura.Cloud, FSpazio.TipoLettura.Gratis)
                    F.ShowDialog()
                Case "SCRIPTAZIONEPROGRAMMA"
                    ' Tag(1) is the ElencoScript entry: table, type, name, compiled IScript, ...
                    CType(Tag(1)(3), IScript).Execute(Me, NT, DB, Errore)
                Case "SCRIPTAZIONEPROGRAMMALUA"
                    LUA.Esegui(Tag(1), Errore)
                Case "TOOLPROGRAMMA"
                    Dim ER As New CZenrerex.CError
                    ' Like the section add above, the tool reports through a local error object
                    ' and shows its message immediately.
                    If Not CType(Tag(1), IToolE).ExecuteProgram(ER) Then VisualizzaErrore(ER.Message)
            End Select
        Catch ex As Exception
            ' Every exception becomes code E965 with its message, so it is shown by the check
            ' below instead of leaving the handler.
            Errore.CodiceErrore = "E965"
            Errore.MessaggioErrore = ex.Message
        End Try
        ' This is the single display point for errors that any branch left in Errore.
        If Errore.MessaggioErrore <> "" Then VisualizzaErrore(Errore.MessaggioErrore)
    End Sub

End Class
