' Builds and shows the action popup for a detail record, opened under the button that was pressed.
' Menu content depends on three things: whether the record is saved (non-empty gguid), what the
' user may do (NT.NPER on the table's Editabile and Eliminabile values, and schema rights), and
' the edition flags VersionePRO, VersioneStandard, Cloud and SuperU. Items are collected in FM's
' pending popup list through AggiungiVocePopMenu, and AggiungiMenuPopMenu groups them into
' submenus. Every item's click goes to PremoBottonePOPDettaglio, and its tag array carries the
' record, an action code and the action's arguments. FM.ResettaPopMenu must run before any item is
' added, because the final step shows whatever FM.BottoniMenuPop holds.
Imports System.Math
Imports System.Data.SQLite
Imports Ionic.Zip
Imports NCalc
Imports TXTextControl
Imports TXTextControl.DocumentServer
Imports DevExpress.XtraRichEdit
Imports FastColoredTextBoxNS
Imports DevExpress.XtraEditors.Repository

Partial Class CPocketSell

#Region "AZIONI"
    ''' <summary>
    ''' Dettaglio supplies the record's fields, table metadata and mail lists. Bottone is used only
    ''' to place the popup just below its bottom-left corner.
    ''' </summary>
    Public Sub PulsanteAzioniDettaglio(Dettaglio As iDettaglio, Bottone As Control)

        ' The final step shows FM.BottoniMenuPop as it stands, so pending items are reset before
        ' this call adds its own.
        FM.ResettaPopMenu()
        Dim PBB As DevExpress.XtraBars.BarItem

        'registro per salvare i traal dei tempi
        Dim Registro As New List(Of String)

        'CTRL
        Registro.Add(Now.ToString & " - Inizio Azioni")

        ' Offered only when the record's stored expressions differ from the current ones. It
        ' applies to both saved and unsaved records, so it is added before the saved/unsaved
        ' split.
        If Dettaglio.EspressioniDiverse Then
            'AGGIORNA ESPRESSIONI
            PBB = FM.AggiungiVocePopMenu(TR("UPDATEEXPRESSION"), {Dettaglio, "AGGIORNAESPRESSIONI"}, My.Resources.Resources.abacus32, True)
            AddHandler PBB.ItemClick, AddressOf PremoBottonePOPDettaglio
        End If

        'STAMPE
        If Dettaglio.ElencoCampi("gguid")(False) = "" Then ' turbo

            'REGISTRO
            Registro.Add(Now.ToString & " - stampe su nuovo")

            'turbo
            Dim Stampe As Dictionary(Of String, Object()) = DB.ElencoStampe(NT.Sistema, Dettaglio.NomeTabella)

            'se non ci sono stampe allora il pulsante Stampa non mi serve
            If Stampe.Count > 0 Then

                ' An unsaved record (empty gguid) gets only print entries here. Basket, archive,
                ' mail, duplication and reminder actions all need a stored record.
                Dim Lista As New List(Of DevExpress.XtraBars.BarItem)
                Dim ElencoStampe As New List(Of String)(Stampe.Keys)
                'scorro tutto l'elenco delle stampe e li vado ad inserire
                For Each k As String In ElencoStampe
                    ' The second element of each print entry picks the icon: 0 gives the document
                    ' icon and any other value the label icon. The first element is the caption,
                    ' and the key k is passed to the click handler.
                    If Stampe(k)(1) = 0 Then
                        PBB = FM.AggiungiVocePopMenu(Stampe(k)(0), {Dettaglio, "STAMPA", k}, My.Resources.Resources.word_wrap232)
                    Else
                        PBB = FM.AggiungiVocePopMenu(Stampe(k)(0), {Dettaglio, "STAMPA", k}, My.Resources.Resources.labels32)
                    End If
                    AddHandler PBB.ItemClick, AddressOf PremoBottonePOPDettaglio
                    Lista.Add(PBB)
                Next
                FM.AggiungiMenuPopMenu(TR("PRINTER"), My.Resources.Resources.printer32, Lista)

            End If

        Else ' turbo

            'elimina/ripristina
            If NT.NPER(Dettaglio.TabellaDB.Editabile) Then

                'REGISTRO
                Registro.Add(Now.ToString & " - eliminazione ripristino")

                ' When the eli field is 0, the record can be moved to the basket or deleted
                ' permanently. For any other value, the Else branch offers permanent deletion and
                ' restore instead.
                If Dettaglio.ElencoCampi("eli")(False) = 0 Then

                    'stavoli voci CST
                    Dim Menu As New List(Of DevExpress.XtraBars.BarItem)

                    'voci intermedie CST
                    Dim SubSub1 As New List(Of DevExpress.XtraBars.BarItem)
                    Dim SubSub2 As New List(Of DevExpress.XtraBars.BarItem)

                    If NT.NPER(Dettaglio.TabellaDB.Editabile) Then
                        ' The move-to-basket option exists only in the PRO, Cloud or super-user
                        ' setups. With Eliminabile rights alone, the DELETE menu holds only the
                        ' permanent-delete entry.
                        If NT.Sistema.VersionePRO Or NT.SuperU Or NT.Sistema.Cloud Then

                            PBB = FM.AggiungiVocePopMenu(TR("ICONFIRM"), {Dettaglio, "METTIINCESTINO"}, My.Resources.Resources.checkmark32)
                            AddHandler PBB.ItemClick, AddressOf PremoBottonePOPDettaglio
                            SubSub2.Add(PBB)

                            'v.2.0.3 - 77 - menu a cascata
                            Dim SubM As DevExpress.XtraBars.BarItem
                            ' The action sits one level down behind a single ICONFIRM item, so
                            ' moving to the basket takes two clicks. With the False argument, the
                            ' returned submenu is nested in Menu instead of being placed directly
                            ' in the popup.
                            SubM = FM.AggiungiMenuPopMenu(TR("PUTINBASKET"), My.Resources.Resources.trash_can32, SubSub2, False)
                            Menu.Add(SubM)

                        End If
                    End If

                    'devo controllare se l'utente ha il diritto di eliminazione
                    If NT.NPER(Dettaglio.TabellaDB.Eliminabile) Then

                        'v.2.1.9 - 20
                        PBB = FM.AggiungiVocePopMenu(TR("ICONFIRM"), {Dettaglio, "ELIMINADEFINITIVAMENTE"}, My.Resources.Resources.checkmark32)
                        AddHandler PBB.ItemClick, AddressOf PremoBottonePOPDettaglio
                        SubSub1.Add(PBB)

                        'v.2.0.3 - 77 - menu a cascata
                        Dim SubM As DevExpress.XtraBars.BarItem
                        'v.2.1.9 - 23
                        SubM = FM.AggiungiMenuPopMenu(TR("DELETEDEF"), My.Resources.Resources.cancel32, SubSub1, False)
                        ' The DELETE group is added only if at least one of the two submenus was
                        ' built. A user with neither right gets no delete entry at all.
                        Menu.Add(SubM)
                    End If

                    'se il metodo ha qualcosa lo inserisco
                    If Menu.Count > 0 Then
                        'v.2.1.9 - 20
                        FM.AggiungiMenuPopMenu(TR("DELETE"), My.Resources.Resources.trash_can32, Menu)
                    End If

                Else

                    'v.2.1.6 - 05
                    'v.2.1.5 - 35 - aggiungo eliminazione definitiva da tabella archivio
                    If NT.NPER(Dettaglio.TabellaDB.Eliminabile) Then
                        'stavoli voci CST
                        'v.2.1.9 - 20
                        Dim SubSub1 As New List(Of DevExpress.XtraBars.BarItem)

                        'v.2.1.9 - 20
                        PBB = FM.AggiungiVocePopMenu(TR("ICONFIRM"), {Dettaglio, "ELIMINADEFINITIVAMENTE"}, My.Resources.Resources.checkmark32)
                        ' On a record whose eli is nonzero, permanent deletion is offered at top
                        ' level, still behind an ICONFIRM confirmation item.
                        AddHandler PBB.ItemClick, AddressOf PremoBottonePOPDettaglio
                        SubSub1.Add(PBB)

                        'v.2.1.9 - 23
                        FM.AggiungiMenuPopMenu(TR("DELETEDEF"), My.Resources.Resources.cancel32, SubSub1)
                    End If


                    'v.2.1.9 - 21
                    If NT.NPER(Dettaglio.TabellaDB.Editabile) Then
                        'stavoli voci CST
                        Dim SubSub1 As New List(Of DevExpress.XtraBars.BarItem)
                        'v.2.1.9 - 20
                        PBB = FM.AggiungiVocePopMenu(TR("ICONFIRM"), {Dettaglio, "RIPRISTINA"}, My.Resources.Resources.checkmark32)
                        AddHandler PBB.ItemClick, AddressOf PremoBottonePOPDettaglio
                        SubSub1.Add(PBB)

                        ' Restore is also wrapped in a confirmation submenu, and only users with
                        ' edit rights see it.
                        FM.AggiungiMenuPopMenu(TR("RESET"), My.Resources.Resources.reply32, SubSub1)
                    End If

                End If

                ' Archive handling is available in the Standard, Cloud or super-user setups. Other
                ' setups get an ARCHIVE menu whose only entry is the upgrade item PASSSAABASIC.
                If NT.Sistema.VersioneStandard Or NT.SuperU Or NT.Sistema.Cloud Then

                    'REGISTRO
                    Registro.Add(Now.ToString & " - archivi")

                    'ARCHIVIO
                    If (Dettaglio.ElencoCampi("eli")(False) = 0 AndAlso NT.NPER(Dettaglio.TabellaDB.Editabile)) Then
                        ' Each key holds a label and an archive number separated by "|", and each
                        ' value is the id passed to the click handler.
                        Dim Archivi As Dictionary(Of String, Integer) = DB.ElencoArchivi(NT.Sistema, Dettaglio.NomeTabella)

                        'stavoli voci CST
                        Dim Menu As New List(Of DevExpress.XtraBars.BarItem)

                        'nuovo
                        PBB = FM.AggiungiVocePopMenu(TR("NEWARC"), {Dettaglio, "NUOVOARCHIVIO"}, My.Resources.Resources.add32)
                        AddHandler PBB.ItemClick, AddressOf PremoBottonePOPDettaglio
                        Menu.Add(PBB)

                        ' The arc field holds the record's current archive, and 0 means none.
                        ' Removal is offered only when the record is already archived, and it
                        ' sends archive id "0".
                        If Dettaglio.ElencoCampi("arc")(False) <> 0 Then
                            PBB = FM.AggiungiVocePopMenu(TR("REMOVETOARC"), {Dettaglio, "ARCHIVIO", "0"}, My.Resources.Resources.outbox32)
                            AddHandler PBB.ItemClick, AddressOf PremoBottonePOPDettaglio
                            Menu.Add(PBB)
                        End If

                        Dim ELA As New List(Of String)(Archivi.Keys)
                        'scorro tutto l'elenco degli archivi e li vado ad inserire
                        For Each k As String In ELA
                            ' For example, key "Old|7" shows the caption "Old". If the record's
                            ' arc field is 7, that entry is drawn in bold to mark the current
                            ' archive.
                            Dim Apt() As String = Split(k, "|")
                            '1.2.1 - stampe
                            PBB = FM.AggiungiVocePopMenu(Apt(0), {Dettaglio, "ARCHIVIO", Archivi(k).ToString}, My.Resources.Resources.folder232)
                            AddHandler PBB.ItemClick, AddressOf PremoBottonePOPDettaglio
                            Menu.Add(PBB)
                            If CInt(Apt(1)) = Dettaglio.ElencoCampi("arc")(False) Then
                                PBB.ItemAppearance.SetFont(New Font(PBB.ItemAppearance.Normal.Font.Name, PBB.ItemAppearance.Normal.Font.Size, FontStyle.Bold))
                            End If
                        Next

                        FM.AggiungiMenuPopMenu(TR("ARCHIVE1"), My.Resources.Resources.folder24, Menu)
                    End If


                Else
                    Dim Menu As New List(Of DevExpress.XtraBars.BarItem)
                    ' Upsell entry shown in place of the archive functions. Its bold Calibri font
                    ' makes it stand out from the regular items.
                    PBB = FM.AggiungiVocePopMenu(TR("UPGRADETOSTANDARD"), {Dettaglio, "PASSSAABASIC"}, My.Resources.Resources.populate_database32, False)
                    PBB.ItemAppearance.Normal.Font = New System.Drawing.Font("Calibri", 10, FontStyle.Bold)
                    AddHandler PBB.ItemClick, AddressOf PremoBottonePOPDettaglio
                    Menu.Add(PBB)
                    FM.AggiungiMenuPopMenu(TR("ARCHIVE"), My.Resources.Resources.folder24, Menu)
                End If

            End If

            'REGISTRO
            Registro.Add(Now.ToString & " - stampe")

            'sempre in stampe la tabella sistema_stampe non serve!!
            Dim Stampe As Dictionary(Of String, Object()) = DB.ElencoStampe(NT.Sistema, Dettaglio.NomeTabella)

            ' Lista collects both the table's print layouts and the Lua print scripts, so a single
            ' PRINTER menu covers both sources.
            Dim Lista As New List(Of DevExpress.XtraBars.BarItem)
            ' The cla flag records whether either source added something. This keeps an empty
            ' PRINTER submenu out of the popup.
            Dim cla As Boolean = False

            If Stampe.Count > 0 Then
                cla = True
                Dim ElencoStampe As New List(Of String)(Stampe.Keys)
                'scorro tutto l'elenco delle stampe e li vado ad inserire
                For Each k As String In ElencoStampe
                    If Stampe(k)(1) = 0 Then
                        PBB = FM.AggiungiVocePopMenu(Stampe(k)(0), {Dettaglio, "STAMPA", k}, My.Resources.Resources.word_wrap232)
                    Else
                        PBB = FM.AggiungiVocePopMenu(Stampe(k)(0), {Dettaglio, "STAMPA", k}, My.Resources.Resources.labels32)
                    End If
                    AddHandler PBB.ItemClick, AddressOf PremoBottonePOPDettaglio
                    Lista.Add(PBB)
                Next
            End If


            ' Only Lua scripts bound to this table with type AzioneStampaScheda appear under
            ' PRINTER. Generic action scripts are handled in the FUNCTIONS section further down.
            For Each sl As CLUA.CScriptLUA In NT.Sistema.ElencoScriptLUA
                If sl.NomeTabella = Dettaglio.NomeTabella And sl.TipoScript = TipoScript.AzioneStampaScheda Then

                    ' The script's dataview global is pointed at this record while the menu is
                    ' built. That way, whenever the entry is clicked, the script reads the record
                    ' whose popup was opened.
                    DirectCast((sl.Script.Globals("dataview")), CLUA.DataView).Dettaglio = Dettaglio
                    cla = True
                    PBB = FM.AggiungiVocePopMenu(sl.NomeScript, {Dettaglio, "SCRIPTLUA", sl}, My.Resources.Resources.script32)
                    AddHandler PBB.ItemClick, AddressOf PremoBottonePOPDettaglio
                    Lista.Add(PBB)

                End If
            Next

            If cla Then
                FM.AggiungiMenuPopMenu(TR("PRINTER"), My.Resources.Resources.printer32, Lista)
            End If

            'REGISTRO
            Registro.Add(Now.ToString & " - email")

            'MAIL

            If Dettaglio.ElencoTemplateMail.Count = 0 Then
                ' With no mail templates defined, each non-empty mail field becomes one flat "send
                ' to" entry carrying the address.
                If Dettaglio.ElencoMail.Count > 0 Then

                    Dim ListaMail As New List(Of DevExpress.XtraBars.BarItem)
                    For Each em As String In Dettaglio.ElencoMail

                        ' Mail fields with an empty value are skipped. If every one is empty,
                        ' ListaMail stays empty and no SENDMAIL menu is added.
                        If Dettaglio.ElencoCampi(em)(False) <> "" Then 'turbo

                            PBB = FM.AggiungiVocePopMenu(NT.TR("SENDTO") & " " & Dettaglio.ElencoCampi(em)(False), {Dettaglio, "INVIAMAIL", Dettaglio.ElencoCampi(em)(False)}, My.Resources.Resources.address32)
                            AddHandler PBB.ItemClick, AddressOf PremoBottonePOPDettaglio
                            ListaMail.Add(PBB)
                        End If
                    Next

                    'se il metodo ha qualcosa lo inserisco SOLO SE ci sono mail!!!
                    If ListaMail.Count > 0 Then
                        FM.AggiungiMenuPopMenu(NT.TR("SENDMAIL"), My.Resources.Resources.address_book32, ListaMail)
                    End If

                End If
            Else
                If Dettaglio.ElencoMail.Count > 0 Then

                    ' With templates, each address gets its own submenu. The first entry sends
                    ' without a template (template argument Nothing), followed by one entry per
                    ' template.
                    Dim ListaM As New List(Of DevExpress.XtraBars.BarItem)

                    For Each em As String In Dettaglio.ElencoMail


                        If Dettaglio.ElencoCampi(em)(False) <> "" Then
                            Dim ListaTemplate As New List(Of DevExpress.XtraBars.BarItem)
                            PBB = FM.AggiungiVocePopMenu(NT.TR("EMPTY2"), {Dettaglio, "INVIAMAILTEMPLATE", Dettaglio.ElencoCampi(em)(False), Nothing}, My.Resources.Resources.inbox32b)
                            AddHandler PBB.ItemClick, AddressOf PremoBottonePOPDettaglio
                            ListaTemplate.Add(PBB)

                            'v.2.2.2
                            For Each ListaT In Dettaglio.ElencoTemplateMail
                                ' ListaT(0) is the template caption, and the whole ListaT array is
                                ' passed so the handler can use the template itself.
                                PBB = FM.AggiungiVocePopMenu(ListaT(0), {Dettaglio, "INVIAMAILTEMPLATE", Dettaglio.ElencoCampi(em)(False), ListaT}, My.Resources.Resources.inbox32b)
                                AddHandler PBB.ItemClick, AddressOf PremoBottonePOPDettaglio
                                ListaTemplate.Add(PBB)
                            Next

                            Dim PD As DevExpress.XtraBars.BarItem = FM.AggiungiMenuPopMenu(NT.TR("SENDTO") & " " & Dettaglio.ElencoCampi(em)(False), My.Resources.Resources.address32, ListaTemplate, False)
                            ListaM.Add(PD)
                        End If
                    Next
                    If ListaM.Count > 0 Then
                        FM.AggiungiMenuPopMenu(NT.TR("SENDMAIL"), My.Resources.Resources.address_book32, ListaM)
                    End If


                End If

            End If


            'DUPLICA
            If NT.NPER(Dettaglio.TabellaDB.Editabile) Then

                'REGISTRO
                Registro.Add(Now.ToString & " - duplicazione")

                'no duplica in cst!!!
                Dim ListaDup As New List(Of DevExpress.XtraBars.BarItem)

                'v.2.2.0
                Dim ListaTabelle As New List(Of String)

                ' The local ListaTabelle records every duplicate target label already offered. It
                ' is shared between the record's own table and the linked tables, so a target
                ' reachable both ways is listed once.
                If NT.Sistema.ListaTabelle.Contains(Dettaglio.NomeTabella) Then
                    ' Each schema row is read as (0) schema id, (1) caption, (2) permission value.
                    ' Only rows the user may use, with a caption not yet listed, are kept.
                    Dim Schemi As List(Of Object()) = NT.Sistema.ElencoSchemi(Dettaglio.NomeTabella)
                    Dim ElencoSchemi As New List(Of Object())
                    For Each s() As Object In Schemi
                        'v.2.3.1 - 804
                        If NT.NPER(s(2)) And Not ListaTabelle.Contains(s(1)) Then
                            ElencoSchemi.Add(s)
                            'v.2.2.0
                            ListaTabelle.Add(s(1))
                        End If
                    Next
                    ' With no usable schema, a single flat entry uses the table's EtichettaNuovo
                    ' label and an empty schema id. With schemas, they are grouped in a submenu
                    ' under that label.
                    If ElencoSchemi.Count = 0 Then
                        If NT.NPER(Dettaglio.TabellaDB.Editabile) Then
                            PBB = FM.AggiungiVocePopMenu(Dettaglio.TabellaDB.EtichettaNuovo, {Dettaglio, "DUPLICA", New Object() {Dettaglio.TabellaDB.EtichettaNuovo, Dettaglio.NomeTabella}, ""}, My.Resources.Resources.cms32)
                            AddHandler PBB.ItemClick, AddressOf PremoBottonePOPDettaglio
                            ListaDup.Add(PBB)
                            ListaTabelle.Add(Dettaglio.TabellaDB.EtichettaNuovo)
                        End If
                    Else
                        Dim Lista2 As New List(Of DevExpress.XtraBars.BarItem)
                        For Each Sch() As Object In ElencoSchemi
                            ' The tag holds the target as {label, table name} plus the chosen
                            ' schema id. This mirrors the Ele array passed for linked tables.
                            PBB = FM.AggiungiVocePopMenu(Sch(1), {Dettaglio, "DUPLICA", New Object() {Dettaglio.TabellaDB.EtichettaNuovo, Dettaglio.NomeTabella}, Sch(0)}, My.Resources.Resources.cms32)
                            AddHandler PBB.ItemClick, AddressOf PremoBottonePOPDettaglio
                            Lista2.Add(PBB)
                        Next
                        Dim LMB As DevExpress.XtraBars.BarItem = FM.AggiungiMenuPopMenu(Dettaglio.TabellaDB.EtichettaNuovo, My.Resources.Resources.table32, Lista2, False)
                        ListaDup.Add(LMB)
                    End If
                End If


                'Se le tabelle collegate
                If NT.Sistema.VersionePRO Or NT.SuperU Or NT.Sistema.Cloud Then
                    ' Each Ele entry is read as (0) caption and (1) table name. Only tables
                    ' present in the system list are considered.
                    If Dettaglio.TabelleDuplicazioni.Count > 0 Then
                        For Each Ele() As Object In Dettaglio.TabelleDuplicazioni
                            If NT.Sistema.ListaTabelle.Contains(Ele(1)) Then
                                Dim Schemi As List(Of Object()) = NT.Sistema.ElencoSchemi(Ele(1))
                                Dim ElencoSchemi As New List(Of Object())
                                For Each s() As Object In Schemi
                                    If NT.NPER(s(2)) And Not ListaTabelle.Contains(s(1)) Then
                                        ElencoSchemi.Add(s)
                                    End If
                                Next
                                ' When every schema is already listed or forbidden, the table
                                ' appears as one flat entry. It is skipped if its caption was
                                ' already offered, for example when it equals the main table's
                                ' EtichettaNuovo.
                                If ElencoSchemi.Count = 0 Then

                                    'v.2.2.0
                                    If Not ListaTabelle.Contains(Ele(0)) Then
                                        PBB = FM.AggiungiVocePopMenu(Ele(0), {Dettaglio, "DUPLICA", Ele, ""}, My.Resources.Resources.cms32)
                                        AddHandler PBB.ItemClick, AddressOf PremoBottonePOPDettaglio
                                        ListaDup.Add(PBB)
                                        ListaTabelle.Add(Ele(0))
                                    End If
                                Else
                                    Dim Lista2 As New List(Of DevExpress.XtraBars.BarItem)
                                    For Each Sch() As Object In ElencoSchemi
                                        'v.2.2.0
                                        If Not ListaTabelle.Contains(Sch(1)) Then
                                            PBB = FM.AggiungiVocePopMenu(Sch(1), {Dettaglio, "DUPLICA", Ele, Sch(0)}, My.Resources.Resources.cms32)
                                            AddHandler PBB.ItemClick, AddressOf PremoBottonePOPDettaglio
                                            Lista2.Add(PBB)
                                            ListaTabelle.Add(Sch(1))
                                        End If
                                    Next
                                    ' A linked table with usable schemas becomes a submenu named
                                    ' after Ele(0), holding one entry per schema not yet offered.
                                    Dim LMB As DevExpress.XtraBars.BarItem = FM.AggiungiMenuPopMenu(Ele(0), My.Resources.Resources.table32, Lista2, False)
                                    ListaDup.Add(LMB)
                                End If
                            End If
                        Next
                    End If
                End If
                ' DUPLICATEIN appears only if at least one target survived the permission and
                ' dedupe filters.
                If ListaDup.Count > 0 Then
                    FM.AggiungiMenuPopMenu(TR("DUPLICATEIN"), My.Resources.Resources.pathfinder_substract32, ListaDup)
                End If


                If NT.Sistema.VersionePRO Or NT.SuperU Or NT.Sistema.Cloud Then

                    'REGISTRO
                    Registro.Add(Now.ToString & " - promemoria")

                    'reminder!!
                    If (Dettaglio.ElencoCampi("gguid")(False) <> "" And Not Dettaglio.BloccaPromemoria) AndAlso Dettaglio.TabellaDB.Parametri.ContainsKey("reminder") AndAlso Dettaglio.TabellaDB.Parametri("reminder")("A") = 1 Then
                        ' A reminder is offered only for a stored record whose reminder is not
                        ' blocked and whose table parameter "reminder" has "A" set to 1.
                        PBB = FM.AggiungiVocePopMenu(TR("REMINDER"), {Dettaglio, "PROMEMORIA"}, My.Resources.Resources.bell32, True)
                        AddHandler PBB.ItemClick, AddressOf PremoBottonePOPDettaglio
                    End If

                Else
                    Dim ListaProm As New List(Of DevExpress.XtraBars.BarItem)
                    ' Outside PRO, Cloud or super-user setups, the REMINDER menu holds only an
                    ' upgrade entry with the same PASSSAABASIC action as the archive upsell.
                    PBB = FM.AggiungiVocePopMenu(TR("UPGRADETOPRO"), {Dettaglio, "PASSSAABASIC"}, My.Resources.Resources.populate_database32, False)
                    PBB.ItemAppearance.Normal.Font = New System.Drawing.Font("Calibri", 10, FontStyle.Bold)
                    AddHandler PBB.ItemClick, AddressOf PremoBottonePOPDettaglio
                    ListaProm.Add(PBB)
                    FM.AggiungiMenuPopMenu(TR("REMINDER"), My.Resources.Resources.bell32, ListaProm)   'discovery
                End If

            End If

        End If

        'REGISTRO
        Registro.Add(Now.ToString & " - script azioni")

        'SSCRIPT
        Dim lsc As New List(Of Object())


        ' Entries in ElencoScript are object arrays read as (0) table name, (1) script type and
        ' (2) caption. Only AzioneScheda scripts for this table are kept.
        For Each sistemascript As Object() In NT.Sistema.ElencoScript
            If sistemascript(0) = Dettaglio.NomeTabella And sistemascript(1) = TipoScript.AzioneScheda Then
                lsc.Add(sistemascript)
            End If
        Next

        'v.2.3.0
        Dim ListalSC As New List(Of CLUA.CScriptLUA)

        For Each sistemascript As CLUA.CScriptLUA In NT.Sistema.ElencoScriptLUA
            If sistemascript.NomeTabella = Dettaglio.NomeTabella And sistemascript.TipoScript = TipoScript.AzioneScheda Then

                ' As with print scripts, the Lua script's dataview is bound to this record before
                ' its menu entry is created.
                DirectCast((sistemascript.Script.Globals("dataview")), CLUA.DataView).Dettaglio = Dettaglio

                ListalSC.Add(sistemascript)
            End If
        Next

        ' Classic and Lua action scripts share one FUNCTIONS menu. Classic entries come first,
        ' then Lua ones, each in list order.
        If (lsc.Count > 0) Or (ListalSC.Count > 0) Then

            Dim Lista As New List(Of DevExpress.XtraBars.BarItem)
            'scorro tutto l'elenco degli script e li vado ad inserire
            For Each k() As Object In lsc
                PBB = FM.AggiungiVocePopMenu(k(2), {Dettaglio, "SCRIPT", k}, My.Resources.Resources.script32)
                AddHandler PBB.ItemClick, AddressOf PremoBottonePOPDettaglio
                Lista.Add(PBB)
            Next
            'v.2.3.0
            For Each k As CLUA.CScriptLUA In ListalSC
                PBB = FM.AggiungiVocePopMenu(k.NomeScript, {Dettaglio, "SCRIPTLUA", k}, My.Resources.Resources.script32)
                AddHandler PBB.ItemClick, AddressOf PremoBottonePOPDettaglio
                Lista.Add(PBB)
            Next

            FM.AggiungiMenuPopMenu(TR("FUNCTIONS"), My.Resources.Resources.wizard32, Lista)
        End If

        'REGISTRO
        Registro.Add(Now.ToString & " - tool dll esterne")


        '903 - tooldlIDE
        lsc = New List(Of Object())
        ' The keys are copied into a list, so lookups by key in the loop run over a fixed snapshot
        ' of the tool dictionary.
        Dim TOE As New List(Of String)(NT.Sistema.ListaToolEsterni.Keys)
        For Each TnT As String In TOE
            ' Only external tools of type FormDetail registered for this table are listed. Each is
            ' stored as {ToolName, tool} for the handler.
            If NT.Sistema.ListaToolEsterni(TnT).Type = IToolE.ToolType.FormDetail And NT.Sistema.ListaToolEsterni(TnT).TableName = Dettaglio.NomeTabella Then
                lsc.Add({NT.Sistema.ListaToolEsterni(TnT).ToolName, NT.Sistema.ListaToolEsterni(TnT)})
            End If
        Next

        If (lsc.Count > 0) Then
            Dim Lista As New List(Of DevExpress.XtraBars.BarItem)
            'scorro tutto l'elenco dei tool e li vado ad inserire
            For Each k() As Object In lsc
                ' k(0) is the tool name used as caption. The whole pair is passed so the handler
                ' can reach the tool object.
                PBB = FM.AggiungiVocePopMenu(k(0), {Dettaglio, "TOOL", k}, My.Resources.Resources.technical_wrench24)
                AddHandler PBB.ItemClick, AddressOf PremoBottonePOPDettaglio
                Lista.Add(PBB)
            Next
            FM.AggiungiMenuPopMenu(TR("TOOLS"), My.Resources.Resources.technical_wrench24, Lista)
        End If

        'REGISTRO
        Registro.Add(Now.ToString & " - finito")

        'devo controllare che ci sia almeno una voce altrimento output exceptio
        If FM.BottoniMenuPop.Count > 0 Then
            ' All collected entries are handed to the popup in one call, in the order the sections
            ' above added them.
            FM.PM.AddItems(FM.BottoniMenuPop.ToArray)
            ' Example: for a button 30 pixels high, the point (0, 35) in button coordinates is
            ' converted to screen coordinates, so the popup opens 5 pixels below the button's
            ' bottom-left corner.
            Dim Pnt As New Point(0, Bottone.Height + 5)
            Dim Pnt2 As Point = Bottone.PointToScreen(Pnt)
            FM.PM.ShowPopup(Pnt2)
        Else
            'v.2.1.7 - 02
            FM.ResettaPopMenu()
            ' When nothing was added, the popup shows a single SAVEFIRSTCARD message instead of
            ' being shown empty. The pending list is reset first so only that message is shown.
            FM.AggiungiTestoPopMenu(TR("SAVEFIRSTCARD"), My.Resources.Resources.chat_exclamation32, True)
            FM.PM.AddItems(FM.BottoniMenuPop.ToArray)
            Dim Pnt As New Point(0, Bottone.Height + 5)
            Dim Pnt2 As Point = Bottone.PointToScreen(Pnt)
            FM.PM.ShowPopup(Pnt2)
        End If


    End Sub
#End Region

End Class
