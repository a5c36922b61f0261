' Handles the clicks of the list page's pop-up menu items. Each item's Tag is an Object array
' whose first element is the verb, and the later elements are the verb's arguments. The handler
' first collects the grid's selected data rows. It then dispatches the verb to agenda view
' changes, grid actions, printing, copy and paste, mail, bin and archive operations, or a Lua
' script. Every branch reports failures through the shared Errore object, which is checked once
' after the Try block.
Imports DevExpress.XtraBars

Partial Class CAnagrafica

    ''' <summary>
    ''' Popup verbs of a list page (CAnagrafica.Albero, .Calendario, .MenuDestro and .UtentiAgenda). Tag(0) is the verb; the list verbs work
    ''' on the selected rows of CTabella1 through the same CDati, CPocketSell and FMain calls the
    ''' card uses (CPocketSell.PremoBottonePOPDettaglio).
    ''' </summary>
    Public Sub PremoBottonePOP(sender As Object, e As ItemClickEventArgs) Implements IPagina.PremoBottonePOP
        ' Argument positions differ by verb. For example, SCRIPTAZIONEPROGRAMMA expects the
        ' CScriptLUA in Tag(1), and INVIAMAILTEMPLATE expects a DataRow in Tag(3).
        Dim Tag() As Object = e.Item.Tag
        ' Errore is reset here so that the message check at the end reports only what this click
        ' produced.
        Errore.Reset()
        Try
            Dim Righe As New List(Of DataRow)
            ' Handles whose GetDataRow is Nothing are skipped, so Righe holds only real rows. With
            ' no selection it stays empty, and the per-row verbs then do nothing.
            For Each H As Integer In CTabella1.VistaGriglia.GetSelectedRows
                If Not IsNothing(CTabella1.VistaGriglia.GetDataRow(H)) Then Righe.Add(CTabella1.VistaGriglia.GetDataRow(H))
            Next
            Select Case CStr(Tag(0))
                ' Both verbs open the same single-day view.
                Case "GIORNO", "5GIORNI"
                    VisualizzaTipoAgenda(TipoAgenda.Giorno)
                Case "7GIORNI"
                    VisualizzaTipoAgenda(TipoAgenda.Giorni7)
                Case "30GIORNI"
                    VisualizzaTipoAgenda(TipoAgenda.Giorni30)
                Case "TIMELINE"
                    VisualizzaTipoAgenda(TipoAgenda.TimeLine)
                Case "AGGIORNAGRIGLIA"
                    FM.ForzaAggiornaAnagrafica(CTabella1.NomeTabella, Errore)
                Case "AUTOMATICA", "FISSA"
                    ' As the grid's own menu: the width mode is saved in the table's parameters (CTabella.Azioni.vb:128).
                    CTabella1.PremoBottonePOP(sender, e)
                Case "SCELTACOLONNE"
                    CTabella1.VistaGriglia.ColumnsCustomization()
                Case "ESPORTA"
                    If NT.EsportaGriglia(CTabella1.Griglia, Errore, Label1.Text) Then FM.VisualizzaConferma(NT.TR("EXPORTDATACOMPLETE"))
                Case "STAMPAGRIGLIA"
                    Dim pcl As New DevExpress.XtraPrinting.PrintableComponentLink(New DevExpress.XtraPrinting.PrintingSystem()) With {.Component = CTabella1.Griglia, .Landscape = True} : pcl.CreateDocument(True) : pcl.ShowPreview(CTabella1.Griglia.LookAndFeel)
                Case "STAMPA"
                    ' As the card's "STAMPA": the layout Tag(1) for the focused row, in the preview.
                    For Each R In Righe
                        Dim D As IDettaglio = FM.AggiungiDettaglio(sender, R("gguid"), _VoceMenu.Modulo, _PaginaTAB, Nothing, Errore)
                        ' Exit Try skips the rest of the Select and goes straight to the error
                        ' display, so no preview window is opened.
                        If IsNothing(D) Then Exit Try
                        Dim T As TXTextControl.TextControl = (New CStampa).Stampa(NT.Sistema, CStr(Tag(1)), D, New Dictionary(Of String, Object), False, Errore, True)
                        If IsNothing(T) Then Exit Try
                        Dim F As New FAnteprimaStampa With {.Dettaglio = D, .NomeTabella = D.NomeTabella}
                        F.Show()
                        F.Testo = T
                        ' Only the first selected row is printed, even when several rows are
                        ' selected.
                        Exit For
                    Next
                Case "COPIARIGHETABELLA", "TAGLIARIGHETABELLA"
                    ' The Boolean is True only for the cut verb.
                    NT.CopiaRigheTabella(CTabella1, Tag(0) = "TAGLIARIGHETABELLA", Errore)
                Case "INCOLLARIGHETABELLA"
                    NT.IncollaRigheTabella(CTabella1, Errore)
                Case "ELIMINARIGHEDETTAGLIO"
                    CTabella1.EliminaRighe()
                Case "DUPLICARIGA"
                    ' Tag: verb, schema GGUID, schema or {label, table}, row.
                    Dim D As IDettaglio = FM.AggiungiDettaglio(sender, Tag(3)("gguid"), _VoceMenu.Modulo, _PaginaTAB, Nothing, Errore)
                    ' The copy is made and shown by the card's own DUPLICA verb.
                    If Not IsNothing(D) Then NT.PremoBottonePOPDettaglio(sender, New ItemClickEventArgs(FM.AggiungiVocePopMenu("", {D, "DUPLICA", New Object() {"", If(Tag(1) = "", CStr(Tag(2)(1)), D.NomeTabella)}, CStr(Tag(1))}, Nothing, False)))
                Case "INVIAMAIL", "INVIAMAILTEMPLATE"
                    Dim Mail As New CInviaMail
                    Mail.AddRecipientTo(CStr(Tag(1)))
                    ' The template is used only when Tag(2) is set. The first two elements of its
                    ' result go to the mail popup; otherwise the popup opens empty.
                    If Tag(0) = "INVIAMAILTEMPLATE" AndAlso Not IsNothing(Tag(2)) Then
                        Dim Testi() As Object = NT.GeneraTemplateMail(CType(Tag(3), DataRow), Tag(2), Errore)
                        Mail.SendMailPopup(Testi(0), Testi(1))
                    Else
                        Mail.SendMailPopup("", "")
                    End If
                Case "METTIINCESTINO", "RIPRISTINA", "ELIMINADEFINITIVAMENTE", "ARCHIVIO"
                    ' Rows are processed in selection order. The first failure ends the Try, so
                    ' rows already changed stay changed, and the refresh and sync below are
                    ' skipped.
                    For Each R In Righe
                        Dim Fatto As Boolean
                        Select Case CStr(Tag(0))
                            Case "METTIINCESTINO" : Fatto = DB.EliminaPerCestino(NT.Sistema, CTabella1.NomeTabella, R("gguid"), Errore)
                            Case "RIPRISTINA" : Fatto = DB.RipristinaDaCestino(NT.Sistema, CTabella1.NomeTabella, R("gguid"), Errore)
                            Case "ELIMINADEFINITIVAMENTE" : Fatto = DB.EliminaDefinitivamente(NT.Sistema, CTabella1.NomeTabella, R("gguid"), Errore)
                            ' The archive number comes from Val on Tag(1). For example, "3" gives
                            ' 3, and non-numeric text gives 0.
                            Case Else : Fatto = DB.InserisciInArchivio(NT.Sistema, CTabella1.NomeTabella, R("gguid"), Val(Tag(1)), Errore)
                        End Select
                        If Not Fatto Then Exit Try
                    Next
                    FM.ForzaAggiornaAnagrafica(CTabella1.NomeTabella, Errore)
                    FM.SincronizzaSilenzioso()
                Case "SVUOTACESTINO"
                    ' Select() with no filter returns every row loaded in TabellaDati, not only
                    ' the selected ones.
                    For Each R As DataRow In CTabella1.TabellaDati.Select()
                        If Not DB.EliminaDefinitivamente(NT.Sistema, CTabella1.NomeTabella, R("gguid"), Errore) Then Exit Try
                    Next
                    FM.ForzaAggiornaAnagrafica(CTabella1.NomeTabella, Errore)
                    FM.SincronizzaSilenzioso()
                Case "NUOVOARCHIVIO", "NUOVOARCHIVIOV"
                    Dim Nome As String = ""
                    Dim Numero As Integer = DB.CreaArchivio(NT.Sistema, _VoceMenu.Modulo.NomeTabella, Nome, Errore)
                    ' The code treats -1 or any code other than E000 as a failed creation.
                    ' NUOVOARCHIVIOV creates the archive without moving rows into it, but both
                    ' verbs rebuild the menu.
                    If Numero = -1 OrElse Errore.CodiceErrore <> "E000" Then Exit Try
                    If Tag(0) = "NUOVOARCHIVIO" Then
                        For Each R In Righe
                            If Not DB.InserisciInArchivio(NT.Sistema, CTabella1.NomeTabella, R("gguid"), Numero, Errore) Then Exit Try
                        Next
                    End If
                    FM.GeneraMenu(False, Errore)
                Case "ELENCOCOMPLETO"
                    FM.SelezioneVoceMenu(Tag(1))
                Case "PASSSAABASIC"
                    FM.UpgradeVersione()
                Case "SCRIPTAZIONEPROGRAMMA"
                    ' Tag(1) holds the CScriptLUA that the menu builder stored next to this verb.
                    LUA.Esegui(Tag(1), Errore)
            End Select
        Catch ex As Exception
            Errore.CodiceErrore = "E966"
            Errore.MessaggioErrore = ex.Message
        End Try
        ' The message is shown whether it was set by a called method or by the exception handler
        ' above.
        If Errore.MessaggioErrore <> "" Then FM.VisualizzaErrore(Errore.MessaggioErrore)
    End Sub

End Class
