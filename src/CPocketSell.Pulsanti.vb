' Builds the pop-up menus and runs the actions behind a detail form's buttons, including close,
' tools, scripts, comments, value modifiers, guides and JSON-defined button actions. Most menu
' methods follow the same order: FM.ResettaPopMenu is called first, entries are added with
' PremoBottonePOPDettaglio attached to their ItemClick, and only if FM.BottoniMenuPop is non-empty
' are its items added to FM.PM and shown. Each entry carries an object array whose first element
' is the detail (or the table's detail) and whose second is an action key string.
' PremoBottonePOPDettaglio receives that array and acts on it later. PulsanteAzioniPulsante runs a
' JSON array of actions in order, and any action that exits early also ends the rest of the list.
Imports DevExpress.XtraCharts
Imports Newtonsoft.Json.Linq
Imports System.Data.SqlClient
Imports System.Net.Mail
Imports NCalc
Imports Zenrerex.My.Resources
Imports DevExpress.XtraSplashScreen
Imports DevExpress.XtraBars.Docking
Imports DevExpress.Office.Utils
Imports DevExpress.XtraMap.Native
Imports DevExpress.XtraBars

Partial Friend Class CPocketSell


    ''' <summary>
    ''' The save prompt appears only when MODATTUTA, Editabile and AbilitaSalva are all True and
    ''' either MODATT or MODATTTabelleAggiuntive is True; in every other case the detail is closed
    ''' straight away. VB's And/Or evaluate all operands here, so every property is read.
    ''' </summary>
    Public Sub PulsanteChiudiDettaglio(Dettaglio As IDettaglio, Bottone As Control)

        If Dettaglio.MODATTUTA = True And Dettaglio.Editabile = True And Dettaglio.AbilitaSalva = True Then
            If Dettaglio.MODATT = True Or Dettaglio.MODATTTabelleAggiuntive = True Then
                FM.ResettaPopMenu()

                FM.AggiungiTestoPopMenu(TR("SAVE?"), Resources.diskette32, True)
                ' YES tags the entry "SALVAECHIUDI" and NO tags it "CHIUDI"; the title line added
                ' just above gets no click handler.
                AddHandler FM.AggiungiVocePopMenu(TR("YES"), New Object() {Dettaglio, "SALVAECHIUDI"}, Resources.checkmark32, True).ItemClick, AddressOf PremoBottonePOPDettaglio
                AddHandler FM.AggiungiVocePopMenu(TR("NO"), New Object() {Dettaglio, "CHIUDI"}, Resources.close32, True).ItemClick, AddressOf PremoBottonePOPDettaglio
                FM.PM.AddItems(FM.BottoniMenuPop.ToArray)

                ' The menu is anchored 5 pixels below the button's bottom-left corner, converted
                ' to screen coordinates.
                Dim p = Bottone.PointToScreen(New Point(0, Bottone.Height + 5))

                FM.PM.ShowPopup(p)
            Else
                ' On failure, Errore is read for the message, so ChiudiDettaglio must fill it
                ' before returning False.
                If Dettaglio.ChiudiDettaglio(Errore) = False Then
                    FM.VisualizzaErrore(Errore.MessaggioErrore)
                End If
            End If
        Else
            If Dettaglio.ChiudiDettaglio(Errore) = False Then
                FM.VisualizzaErrore(Errore.MessaggioErrore)
            End If
        End If


    End Sub
    ''' <summary>
    ''' Lists external tools of type TableRow whose TableName equals this table's name. They go into
    ''' a TOOLS submenu, and the menu opens at the mouse position; with no matching tool, nothing is
    ''' shown.
    ''' </summary>
    Public Sub PulsanteToolsTabella(Tabella As CTabella)
        FM.ResettaPopMenu()

        Dim TL = New List(Of Object())
        ' The keys are copied into a new list before the loop.
        For Each K In New List(Of String)(NT.Sistema.ListaToolEsterni.Keys)
            If NT.Sistema.ListaToolEsterni(K).Type = IToolE.ToolType.TableRow And NT.Sistema.ListaToolEsterni(K).TableName = Tabella.NomeTabella Then
                ' Each match is stored as {ToolName, tool}, and that pair later becomes the third
                ' element of the entry's tag.
                TL.Add(New Object() {NT.Sistema.ListaToolEsterni(K).ToolName, NT.Sistema.ListaToolEsterni(K)})
            End If
        Next

        If TL.Count > 0 Then
            Dim V As BarItem
            Dim TRR = New List(Of BarItem)
            For Each SV In TL
                ' Entries created with False are collected in TRR and passed to
                ' AggiungiMenuPopMenu, which adds them under the TOOLS heading.
                V = FM.AggiungiVocePopMenu(SV(0), New Object() {Tabella.Dettaglio, "TOOLTABELLA", SV, Tabella}, Resources.technical_wrench24, False)
                AddHandler V.ItemClick, AddressOf PremoBottonePOPDettaglio
                TRR.Add(V)
            Next
            FM.AggiungiMenuPopMenu(TR("TOOLS"), Resources.technical_wrench24, TRR, True)
        End If

        If FM.BottoniMenuPop.Count > 0 Then
            FM.PM.AddItems(FM.BottoniMenuPop.ToArray)
            FM.PM.ShowPopup(Control.MousePosition)
        End If

    End Sub
    ''' <summary>
    ''' Gathers row-action scripts for this table from two sources: rows of ElencoScript, where
    ''' index 0 is the table name, index 1 the script type and index 2 the caption, and CLUA script
    ''' objects. The entries are tagged "SCRIPTTABELLA" and "SCRIPTTABELLALUA" so the handler can
    ''' tell the two kinds apart.
    ''' </summary>
    Public Sub PulsanteScriptTabella(Tabella As CTabella)
        FM.ResettaPopMenu()
        Dim So = New List(Of Object())

        For Each rS In NT.Sistema.ElencoScript
            If rS(0) = Tabella.NomeTabella And rS(1) = TipoScript.AzioneRigaTabella Then
                So.Add(rS)
            End If
        Next


        Dim S = New List(Of CLUA.CScriptLUA)

        For Each RS In NT.Sistema.ElencoScriptLUA
            If RS.NomeTabella = Tabella.NomeTabella And RS.TipoScript = TipoScript.AzioneRigaTabella Then
                S.Add(RS)
            End If
        Next


        ' If both lists are empty, no FUNCTIONS submenu is added, so the count check below leaves
        ' the menu unshown.
        If So.Count > 0 Or S.Count > 0 Then
            Dim V As BarItem
            Dim TRR = New List(Of BarItem)

            For Each SV In So
                V = FM.AggiungiVocePopMenu(SV(2), New Object() {Tabella.Dettaglio, "SCRIPTTABELLA", SV, Tabella}, Resources.script32, False)
                AddHandler V.ItemClick, AddressOf PremoBottonePOPDettaglio
                TRR.Add(V)
            Next

            For Each sl In S
                V = FM.AggiungiVocePopMenu(sl.NomeScript, New Object() {Tabella.Dettaglio, "SCRIPTTABELLALUA", sl, Tabella}, Resources.script32, False)
                AddHandler V.ItemClick, AddressOf PremoBottonePOPDettaglio
                TRR.Add(V)
            Next


            FM.AggiungiMenuPopMenu(TR("FUNCTIONS"), Resources.wizard32, TRR, True)
        End If

        If FM.BottoniMenuPop.Count > 0 Then
            FM.PM.AddItems(FM.BottoniMenuPop.ToArray)
            FM.PM.ShowPopup(Control.MousePosition)
        End If
    End Sub
    ''' <summary>
    ''' Zero comments shows an error, and exactly one opens FSceltaCommenti directly. Only two or
    ''' more build a menu, with one entry per comment labelled by its "DESC" field.
    ''' </summary>
    Public Sub PulsanteCommentiTabella(Tabella As CTabella)
        If Tabella.Commenti.Count = 0 Then
            FM.VisualizzaErrore(TR("NOCOMMENTAVAIBLE"))
            Exit Sub
        End If

        If Tabella.Commenti.Count = 1 Then
            With New FSceltaCommenti
                .Tabella = Tabella
                .Commento = Tabella.Commenti(0)
                .ShowDialog()
                ' The dialog is modal, so Dispose runs only after the user closes it.
                .Dispose()
            End With
            Exit Sub
        End If

        FM.ResettaPopMenu()
        For Each cc As JObject In Tabella.Commenti
            With FM.AggiungiVocePopMenu(cc("DESC").ToString, New Object() {Tabella.Dettaglio, "COMMENTI", cc, Tabella}, Resources.chat32, True)
                AddHandler .ItemClick, AddressOf PremoBottonePOPDettaglio
            End With
        Next

        If FM.BottoniMenuPop.Count > 0 Then
            FM.PM.AddItems(FM.BottoniMenuPop.ToArray)
            FM.PM.ShowPopup(Control.MousePosition)
        End If
    End Sub
    ''' <summary>
    ''' Each modifier JObject in ModificatoriValori gets its own submenu, titled by its "DESC", with
    ''' four entries tagged MOD_AUMENTAPER, MOD_DIMINUISCIPER, MOD_AZZERA and MOD_RESET. All four
    ''' carry that same modifier object.
    ''' </summary>
    Public Sub PulsanteModificatoriTabella(Tabella As CTabella)
        FM.ResettaPopMenu()

        Dim V As BarItem
        For Each cMOD As JObject In Tabella.ModificatoriValori
            ' TRR is recreated on each pass so that each submenu holds only its own four entries.
            Dim TRR = New List(Of BarItem)

            V = FM.AggiungiVocePopMenu(TR("INCREASESPERCENTAGE"), New Object() {Tabella.Dettaglio, "MOD_AUMENTAPER", cMOD, Tabella}, Resources.discount32b, False)
            AddHandler V.ItemClick, AddressOf PremoBottonePOPDettaglio
            TRR.Add(V)

            V = FM.AggiungiVocePopMenu(TR("DECREASESPERCENTAGE"), New Object() {Tabella.Dettaglio, "MOD_DIMINUISCIPER", cMOD, Tabella}, Resources.discount32, False)
            AddHandler V.ItemClick, AddressOf PremoBottonePOPDettaglio
            TRR.Add(V)

            V = FM.AggiungiVocePopMenu(TR("RESETVALUE"), New Object() {Tabella.Dettaglio, "MOD_AZZERA", cMOD, Tabella}, Resources.zero32, False)
            AddHandler V.ItemClick, AddressOf PremoBottonePOPDettaglio
            TRR.Add(V)

            V = FM.AggiungiVocePopMenu(TR("RESETMODIFIERS"), New Object() {Tabella.Dettaglio, "MOD_RESET", cMOD, Tabella}, Resources.power_button32, False)
            AddHandler V.ItemClick, AddressOf PremoBottonePOPDettaglio
            TRR.Add(V)

            FM.AggiungiMenuPopMenu(cMOD("DESC").ToString, Resources.the_sum_of32, TRR, True)
        Next

        If FM.BottoniMenuPop.Count > 0 Then
            FM.PM.AddItems(FM.BottoniMenuPop.ToArray)
            FM.PM.ShowPopup(Control.MousePosition)
        End If
    End Sub
    ''' <summary>
    ''' Runs each action object in order, choosing the case by its integer "type" and reading its
    ''' argument from "param". A non-numeric type, a missing key or any other exception stops the
    ''' loop and is shown by the outer Catch. An Exit Sub inside a case also skips every action
    ''' after it.
    ''' </summary>
    Public Sub PulsanteAzioniPulsante(Dettaglio As IDettaglio, Azioni As JArray)
        Try
            For Each Azione As JObject In Azioni

                Select Case CType(CInt(Azione("type")), CAzioneCampo.TipoAzione)

                    Case CAzioneCampo.TipoAzione.IdModulo
                        '= 8

                        Dim etichettaModulo = Azione("param").ToString
                        ' An empty module label ends the whole method. Otherwise the first menu
                        ' entry whose module has that EtichettaModulo is selected.
                        If etichettaModulo = "" Then Exit Sub
                        For Each v In FM.VociMenu
                            If v.Modulo.EtichettaModulo = etichettaModulo Then
                                FM.SelezioneVoceMenu(v)
                                Exit For
                            End If
                        Next

                    Case CAzioneCampo.TipoAzione.OpenLink
                        ' = 1
                        Dim link = Azione("param").ToString
                        If IsNothing(Dettaglio) = False Then
                            ' With a detail present, InserisciValoriCampi is given the link text
                            ' before it is started; without a detail, the link is started without
                            ' that step.
                            CE.InserisciValoriCampi(Dettaglio, Nothing, Nothing, link, CEspressioni.TipoFunzione.Nessuna, Errore, False, False)
                        End If
                        ' The link is handed to Process.Start as it is.
                        Process.Start(link)


                    Case CAzioneCampo.TipoAzione.ScriptLua
                        '2

                        Dim IdScript = Azione("param").ToString
                        ' Every script whose GGUID matches is run, not just the first. Before each
                        ' run the script's "dataview" global is given the detail; the CType throws
                        ' if that global is not a CLUA.DataView.
                        For Each S In NT.Sistema.ElencoScriptLUA
                            If S.GGUID = IdScript Then

                                If IsNothing(Dettaglio) = False Then
                                    CType(S.Script.Globals("dataview"), CLUA.DataView).Dettaglio = Dettaglio
                                    If LUA.Esegui(S, Errore, False) = False Then
                                        Dettaglio.VisualizzaErrore(Errore.MessaggioErrore)
                                        Exit Sub
                                    End If
                                Else
                                    If LUA.Esegui(S, Errore, False) = False Then
                                        FM.VisualizzaErrore(Errore.MessaggioErrore)
                                        Exit Sub
                                    End If
                                End If

                            End If
                        Next

                    Case CAzioneCampo.TipoAzione.InserisciValori
                        ' 3 = inserisci valori

                        Try
                            Dim Formula = Azione("param").ToString
                            ' A param without "=" ends the whole method, skipping the remaining
                            ' actions.
                            If InStr(Formula, "=") = 0 Then Exit Sub

                            ' Split has no limit here, so only the text between the first and
                            ' second "=" is used. For example, "A=B=C" assigns "B".
                            Dim Formule = Split(Formula, "=")
                            Dim NomeCampo As String = Trim(NT.NPAR(Formule(0)))

                            If Dettaglio.ElencoCampi.ContainsKey(NomeCampo) Then
                                CE.InserisciValoriCampi(Dettaglio, Nothing, Nothing, Formule(1), CEspressioni.TipoFunzione.Nessuna, Errore, False, False)
                                ' The raw right-hand text is stored and confirmed first. It is
                                ' then pushed to the control if one exists; otherwise
                                ' CambioValoreCampo is called instead.
                                Dettaglio.ElencoCampi(NomeCampo)(False) = Formule(1)
                                NT.CampoConfermato(Dettaglio, Dettaglio.ElencoCampi(NomeCampo), False)
                                If IsNothing(Dettaglio.ElencoCampi(NomeCampo).Controllo) = False Then
                                    Dettaglio.ElencoCampi(NomeCampo).Controllo(False) = Formule(1)
                                Else
                                    Dettaglio.CambioValoreCampo(Dettaglio.ElencoCampi(NomeCampo))
                                End If
                            End If
                        Catch ex As Exception
                            Dettaglio.VisualizzaErrore(ex.Message)
                        End Try


                    ' The field name sits left of the first "=", and everything to its right is
                    ' the expression. RisolviEspressione and InserisciValoriCampi rewrite that
                    ' expression in place, and a failure in either is shown without stopping the
                    ' calculation.
                    Case CAzioneCampo.TipoAzione.Formula
                        ' 4 = formula

                        Dim Formula = Azione("param").ToString
                        If InStr(Formula, "=") = 0 Then Exit Sub

                        ' The limit of 2 keeps any further "=" in the expression. For example,
                        ' "Tot=A=B" gives the field "Tot" and the expression "A=B".
                        Dim Formule = Split(Formula, "=", 2)
                        Dim NomeCampo As String = Trim(NT.NPAR(Formule(0)))
                        Dim FinalExpression As String = Formule(1)

                        If Dettaglio.ElencoCampi.ContainsKey(NomeCampo) Then

                            ' Elabora le espressioni
                            If Not CE.RisolviEspressione(Dettaglio, Nothing, Nothing, FinalExpression, Errore) Then Dettaglio.VisualizzaErrore(Errore.MessaggioErrore)

                            ' Inserisce i valori dei campi dichiarati come si deve
                            If Not CE.InserisciValoriCampi(Dettaglio, Nothing, Nothing, FinalExpression, CEspressioni.TipoFunzione.Nessuna, Errore, False, True) Then Dettaglio.VisualizzaErrore(Errore.MessaggioErrore)

                            Dim Risultato = Nothing
                            ' NCalc is used only when an operator character is present. "2*3"
                            ' evaluates to 6, while "abc" is stored as text. A leading minus, as
                            ' in "-5", also goes through NCalc.
                            If FinalExpression.Contains("+") Or FinalExpression.Contains("-") Or FinalExpression.Contains("*") Or FinalExpression.Contains("/") Or FinalExpression.Contains("^") Then
                                Dim Calcolo = New Expression(FinalExpression)
                                ' NoCache makes every run parse the expression again instead of
                                ' reusing a cached parse.
                                Calcolo.Options = EvaluateOptions.NoCache
                                Risultato = Calcolo.Evaluate
                            Else
                                Risultato = FinalExpression
                            End If


                            If Dettaglio.ElencoCampi.ContainsKey(NomeCampo) Then

                                Dettaglio.ElencoCampi(NomeCampo)(False) = Risultato

                                If IsNothing(Dettaglio.ElencoCampi(NomeCampo).Controllo) = False Then
                                    If IsNumeric(Risultato) Then
                                        ' Numeric results have commas turned into dots before Val.
                                        ' For example, "3,5" becomes "3.5" and then 3.5, because
                                        ' Val reads only dots as decimal separators.
                                        Risultato = Val(Replace(Risultato, ",", "."))
                                    End If

                                    Dettaglio.ElencoCampi(NomeCampo)(False) = Risultato
                                    Dettaglio.ElencoCampi(NomeCampo).Controllo(True) = Risultato
                                End If

                                ' CambioValoreCampo is called whether or not the field has a
                                ' control.
                                Dettaglio.CambioValoreCampo(Dettaglio.ElencoCampi(NomeCampo))
                            End If

                        End If

                    Case CAzioneCampo.TipoAzione.FinestraFunzionale
                        ' 5 = apri finestra funzionale

                        If IsNothing(Dettaglio) Then
                            Dim DM = FM.AggiungiDettaglioMobile(Azione("param").ToString, "", Errore)
                            If IsNothing(DM) Then Exit Sub

                            ' The object returned by the first call is passed back to a second
                            ' overload of the same method.
                            FM.AggiungiDettaglioMobile(DM, Errore, False)
                        Else
                            Dim TabellaDB = DB.CreaCTabellaDB(NT.Sistema, Azione("param").ToString)

                            Dim CD As New CDettaglioMobile

                            Dim FD As FDettaglioA
                            FD = New FDettaglioA(TabellaDB.NomeTabella)
                            FD.Controls.Add(CD)
                            CD.Aggancio = DockStyle.Fill ' Metto il Dock a Fill per utilizzare tutta la form
                            CD.FORMD = FD
                            CD.TabellaDB = TabellaDB    ' Associo la tabella al bottone
                            CD.Etichetta = TabellaDB.EtichettaNuovo
                            ' ShowDialog blocks until the window closes, so the next actions in
                            ' the array run only afterwards.
                            FD.ShowDialog()
                            FD.Dispose()

                        End If

                End Select
            Next
        Catch ex As Exception
            FM.VisualizzaErrore(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Runs the "actions" entry of the field's parameters through the JArray overload. A field
    ''' without that key does nothing, and a value that cannot be converted to JArray is caught and
    ''' shown.
    ''' </summary>
    Public Sub PulsanteAzioniPulsante(Dettaglio As IDettaglio, Campo As CDati.CCampoControllo)
        Try
            If Campo.Parametri.ContainsKey("actions") Then
                PulsanteAzioniPulsante(Dettaglio, Campo.Parametri("actions"))
            End If
        Catch ex As Exception : FM.VisualizzaErrore(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Adds one entry per guide item, with a book icon for type 1 and a video icon for type 2;
    ''' other types are skipped. Each entry is tagged "GUIDA" with the item's "key". When at least
    ''' one entry exists, the menu opens 5 pixels below the button, as in PulsanteChiudiDettaglio.
    ''' </summary>
    Public Sub PulsanteGuidaDettaglio(Dettaglio As IDettaglio, Bottone As Control, ListaGuida As List(Of JObject))

        FM.ResettaPopMenu()

        For Each g In ListaGuida
            Select Case CInt(g("type"))
                Case 1
                    AddHandler FM.AggiungiVocePopMenu(CStr(g("description")), New Object() {Dettaglio, "GUIDA", CStr(g("key"))}, Resources.book32, True).ItemClick, AddressOf PremoBottonePOPDettaglio
                Case 2
                    AddHandler FM.AggiungiVocePopMenu(CStr(g("description")), New Object() {Dettaglio, "GUIDA", CStr(g("key"))}, Resources.videot32, True).ItemClick, AddressOf PremoBottonePOPDettaglio
            End Select
        Next

        If FM.BottoniMenuPop.Count > 0 Then
            FM.PM.AddItems(FM.BottoniMenuPop.ToArray)

            Dim p = Bottone.PointToScreen(New Point(0, Bottone.Height + 5))

            FM.PM.ShowPopup(p)
        End If
    End Sub


End Class
