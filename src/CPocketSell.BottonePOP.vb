' Runs the actions of the popup menu items shown on a detail form or on one of its grids. The
' handler picks the action from a command string in the clicked item's Tag array and reads that
' action's arguments from the other Tag slots. The actions are: appending modifier tokens to grid
' rows, the row clipboard, reminders, mail, compiled and Lua scripts, tools, duplication,
' printing, archiving, the recycle bin, permanent deletion, and save or close. Helpers report
' failure by returning False or Nothing and leave the message in the shared Errore object. Before
' doing any work, each branch records a step number so that the single Catch can report the
' exception under an "E137-<step>" code.
Imports DevExpress.XtraBars.Ribbon
Imports DevExpress.XtraEditors
Imports System.IO.Compression
Imports DevExpress.XtraBars
Imports System.Threading.Thread
Imports System.ComponentModel.Design
Imports DevExpress.XtraReports.UI
Imports DevExpress.XtraPrinting
Imports Newtonsoft.Json.Linq

Partial Friend Class CPocketSell

#Region "Eventi Menu Principale"
    ''' <summary>
    ''' Tag(0) holds the IDettaglio the menu belongs to and Tag(1) holds the command name. The
    ''' meaning of Tag(2), Tag(3) and Tag(4) depends on the command, so any new menu item must fill
    ''' those slots the way its branch below reads them.
    ''' </summary>
    Public Sub PremoBottonePOPDettaglio(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs)
        ' Each branch overwrites this before it starts work. An exception raised while Tag(0) or
        ' Tag(1) is still being read is therefore reported as "E137-0".
        Dim step_e As String = "0"

        Try
            Dim d_obj As IDettaglio, cm As Object
            ' CType of Nothing yields Nothing, so table-level menus can leave Tag(0) empty.
            ' Several branches below test d_obj for Nothing before using it.
            d_obj = CType(e.Item.Tag(0), IDettaglio)
            ' cm is an Object, so the comparisons that follow are late-bound string comparisons.
            ' The ElseIf chain stops at the first matching command name.
            cm = e.Item.Tag(1)

            ' Tag(2) is a path or address. It is escaped with Uri.EscapeUriString and passed to
            ' Process.Start, which opens it with the shell's associated handler.
            If cm = "GUIDA" Then
                Dim prgName As String = e.Item.Tag(2)
                Process.Start(Uri.EscapeUriString(prgName))
            ElseIf cm = "MOD_AUMENTAPER" Then
                step_e = "1"

                ' In the four MOD_ commands, Tag(3) is the grid's table and Tag(2) is a JObject.
                ' The "CPMOD" entry of that JObject, passed through NPAR, names the column that
                ' receives the token.
                Dim Dettaglio As CTabella = CType(e.Item.Tag(3), CTabella)
                Dim ris As String
                Dim Prog As JObject = e.Item.Tag(2)
                ' An empty answer cancels the command before any row is touched.
                ris = CINPUT(NT.TR("MODPPER"), "", False)
                If ris = "" Then Exit Sub
                ' A comma becomes a dot before the numeric check, and the normalised text is what
                ' gets appended. For example, "12,5" is stored as part of the token "PP12.5".
                ' Input that is not numeric exits without changes.
                ris = Replace(ris, ",", ".")

                If Not IsNumeric(ris) Then Exit Sub

                Dim muldb As String = NPAR(Prog("CPMOD").ToString)

                ' GetSelectedRows returns grid row handles. When nothing is selected, UBound of
                ' the empty array is -1 and the loop body never runs.
                Dim righe As Integer() = Dettaglio.VistaGriglia.GetSelectedRows
                For r As Integer = 0 To UBound(righe)
                    Dim rowsel As DataRow = Dettaglio.VistaGriglia.GetDataRow(righe(r))
                    ' GetDataRow returns Nothing for handles that have no data row behind them,
                    ' such as group rows, so those handles are skipped. Rows that are already
                    ' deleted are skipped as well.
                    If Not IsNothing(rowsel) Then
                        If rowsel.RowState <> DataRowState.Deleted Then
                            ' Each token is appended to the existing text, and Trim drops the
                            ' leading space when the column was empty. For example, an empty cell
                            ' plus " PP10" becomes "PP10", and a later " PP5" gives "PP10 PP5".
                            ' The column therefore accumulates tokens.
                            rowsel(muldb) = Trim(rowsel(muldb) & " PP" & ris)
                            ' Every row that receives a token also gets its NN column set to True.
                            rowsel("NN") = True
                        End If
                    End If
                Next

                ' Expressions are recalculated once, after the whole loop, rather than once per
                ' row. If the recalculation fails, its message is shown but the row edits already
                ' made stay in place.
                If Not Dettaglio.ForzaRicalcoloEspressioni(Errore) Then
                    FM.VisualizzaErrore(Errore.MessaggioErrore)
                End If

            ElseIf cm = "MOD_DIMINUISCIPER" Then
                step_e = "2"

                Dim Dettaglio As CTabella = CType(e.Item.Tag(3), CTabella)
                Dim ris As String
                Dim Prog As JObject = e.Item.Tag(2)
                ' This branch matches the increase branch except that the prompt is different and
                ' the appended token starts with PM.
                ris = CINPUT(NT.TR("MODMPER"), "", False)
                If ris = "" Then Exit Sub
                ris = Replace(ris, ",", ".")
                If Not IsNumeric(ris) Then Exit Sub

                Dim muldb As String = NPAR(Prog("CPMOD").ToString)

                Dim righe As Integer() = Dettaglio.VistaGriglia.GetSelectedRows
                For r As Integer = 0 To UBound(righe)
                    Dim rowsel As DataRow = Dettaglio.VistaGriglia.GetDataRow(righe(r))
                    If Not IsNothing(rowsel) Then
                        If rowsel.RowState <> DataRowState.Deleted Then
                            rowsel(muldb) = Trim(rowsel(muldb) & " PM" & ris)
                            rowsel("NN") = True
                        End If
                    End If
                Next

                If Not Dettaglio.ForzaRicalcoloEspressioni(Errore) Then
                    FM.VisualizzaErrore(Errore.MessaggioErrore)
                End If

            ElseIf cm = "MOD_AZZERA" Then
                step_e = "3"

                ' Answering No to the confirmation exits before any selected row is modified.
                If CBOX(NT.TR("MODZERO"), FMessaggio.TipoPulsanti.SINO, FMessaggio.TipoIcona.Domanda, "OK") = Zenrerex.FMessaggio.TipoMessaggio.No Then Exit Sub
                Dim Dettaglio As CTabella = CType(e.Item.Tag(3), CTabella)
                Dim Prog As JObject = e.Item.Tag(2)

                Dim muldb As String = NPAR(Prog("CPMOD").ToString)
                Dim righe As Integer() = Dettaglio.VistaGriglia.GetSelectedRows
                For r As Integer = 0 To UBound(righe)
                    Dim rowsel As DataRow = Dettaglio.VistaGriglia.GetDataRow(righe(r))
                    If Not IsNothing(rowsel) Then
                        If rowsel.RowState <> DataRowState.Deleted Then
                            ' VV0 is appended after the existing tokens, so earlier tokens are
                            ' kept.
                            rowsel(muldb) = Trim(rowsel(muldb) & " VV0")
                            rowsel("NN") = True
                        End If
                    End If
                Next

                If Not Dettaglio.ForzaRicalcoloEspressioni(Errore) Then
                    FM.VisualizzaErrore(Errore.MessaggioErrore)
                End If

            ElseIf cm = "MOD_RESET" Then
                step_e = "4"

                If CBOX(NT.TR("MODRESET"), FMessaggio.TipoPulsanti.SINO, FMessaggio.TipoIcona.Domanda, "OK") = Zenrerex.FMessaggio.TipoMessaggio.No Then Exit Sub

                Dim Dettaglio As CTabella = CType(e.Item.Tag(3), CTabella)
                Dim Prog As JObject = e.Item.Tag(2)

                Dim muldb As String = NPAR(Prog("CPMOD").ToString)
                Dim righe As Integer() = Dettaglio.VistaGriglia.GetSelectedRows
                For r As Integer = 0 To UBound(righe)
                    Dim rowsel As DataRow = Dettaglio.VistaGriglia.GetDataRow(righe(r))
                    If Not IsNothing(rowsel) Then
                        If rowsel.RowState <> DataRowState.Deleted Then
                            ' Unlike MOD_AZZERA, this clears the column completely and removes
                            ' every token accumulated so far.
                            rowsel(muldb) = ""
                            rowsel("NN") = True
                        End If
                    End If
                Next

                If Not Dettaglio.ForzaRicalcoloEspressioni(Errore) Then
                    FM.VisualizzaErrore(Errore.MessaggioErrore)
                End If
            ElseIf cm = "PASSSAABASIC" Then
                step_e = "5"

                FM.UpgradeVersione()
            ElseIf cm = "INSERISCIRIGA" Then
                step_e = "6"

                ' The row clipboard commands and INSERISCIRIGA take the table from Tag(2), not
                ' from Tag(3).
                Dim Dettaglio As CTabella = CType(e.Item.Tag(2), CTabella)
                If Not InserisciRiga(Dettaglio, Errore) Then
                    FM.VisualizzaErrore(Errore.MessaggioErrore)
                End If
            ElseIf cm = "COPIARIGHETABELLA2" Then
                step_e = "7"

                Dim Dettaglio As CTabella = CType(e.Item.Tag(2), CTabella)
                ' The same helper serves both copy and cut: the Boolean is False for copy and True
                ' for cut. The "2" commands use the generic helpers, while the plain ones below
                ' use CopiaRigheTabella and IncollaRigheTabella.
                If Not CopiaRigheTabellaGenerica(Dettaglio, False, Errore) Then
                    FM.VisualizzaErrore(Errore.MessaggioErrore)
                End If
            ElseIf cm = "TAGLIARIGHETABELLA2" Then
                step_e = "8"

                Dim Dettaglio As CTabella = CType(e.Item.Tag(2), CTabella)
                If Not CopiaRigheTabellaGenerica(Dettaglio, True, Errore) Then
                    FM.VisualizzaErrore(Errore.MessaggioErrore)
                End If
            ElseIf cm = "INCOLLARIGHETABELLA2" Then
                step_e = "9"

                Dim Dettaglio As CTabella = CType(e.Item.Tag(2), CTabella)
                If Not IncollaRigheTabellaGenerica(Dettaglio, Errore) Then
                    FM.VisualizzaErrore(Errore.MessaggioErrore)
                End If
            ElseIf cm = "COPIARIGHETABELLA" Then
                step_e = "10"

                Dim Dettaglio As CTabella = CType(e.Item.Tag(2), CTabella)
                If Not CopiaRigheTabella(Dettaglio, False, Errore) Then
                    FM.VisualizzaErrore(Errore.MessaggioErrore)
                End If
            ElseIf cm = "TAGLIARIGHETABELLA" Then
                step_e = "11"

                Dim Dettaglio As CTabella = CType(e.Item.Tag(2), CTabella)
                If Not CopiaRigheTabella(Dettaglio, True, Errore) Then
                    FM.VisualizzaErrore(Errore.MessaggioErrore)
                End If
            ElseIf cm = "INCOLLARIGHETABELLA" Then
                step_e = "12"

                Dim Dettaglio As CTabella = CType(e.Item.Tag(2), CTabella)
                If Not IncollaRigheTabella(Dettaglio, Errore) Then
                    FM.VisualizzaErrore(Errore.MessaggioErrore)
                End If
            ElseIf cm = "PROMEMORIATABELLA" Then
                step_e = "13"

                Dim Dettaglio As CTabella = CType(e.Item.Tag(2), CTabella)
                ' Tag(3) is the grid row used to fill the templates, and Tag(4) is the row from
                ' which the notification object is created.
                Dim rowdett As DataRow = e.Item.Tag(3)
                Dim rowd As DataRow = e.Item.Tag(4)

                Dim dialog As New FPromemoria
                dialog.Tabella = Dettaglio
                ' CreaCNotifica returns Nothing on failure, and in that case the dialog is never
                ' shown.
                Dim risCrea As CDati.CNotifica = DB.CreaCNotifica(rowd, Errore)
                If IsNothing(risCrea) Then
                    FM.VisualizzaErrore(Errore.MessaggioErrore)
                    Exit Sub
                Else
                    dialog.Notifica = risCrea
                End If
                dialog.ShowDialog()

                ' If PromemoriaCorretto is False, nothing is saved and the notification list is
                ' left untouched.
                If Not dialog.PromemoriaCorretto Then
                    Exit Sub
                Else
                    ' When a detail object is present, the title and description are rebuilt from
                    ' the notification's templates through CreaAbbinamenti using rowdett. This
                    ' replaces whatever the dialog left in those two properties.
                    If Not IsNothing(d_obj) Then
                        dialog.Notifica.Titolo = DB.CreaAbbinamenti(NT.Sistema, Dettaglio, rowdett, dialog.Notifica.TemplateTitolo)
                        dialog.Notifica.Descrizione = DB.CreaAbbinamenti(NT.Sistema, Dettaglio, rowdett, dialog.Notifica.TemplateDescrizione)
                    End If
                    If Not DB.SalvaNotifica(NT.Sistema, dialog.Notifica, Errore) Then
                        FM.VisualizzaErrore(Errore.MessaggioErrore)
                        Exit Sub
                    Else
                        ' A refresh failure is reported only; the notification has already been
                        ' saved at this point.
                        If Not IsNothing(FM) Then
                            If Not FM.CNotifiche1.Aggiorna(Errore) Then
                                FM.VisualizzaErrore(Errore.MessaggioErrore)
                            End If
                        End If
                    End If
                End If
            ElseIf cm = "NUOVOPTABELLA" Then
                step_e = "14"

                Dim Dettaglio As CTabella = CType(e.Item.Tag(2), CTabella)
                Dim rowdett As DataRow = e.Item.Tag(3)
                Dim dialog As New FPromemoria
                ' The dialog starts with no existing notification, only the parent table's name
                ' and the table itself.
                dialog.TabellaPadre = Dettaglio.NomeTabella
                dialog.Dettaglio = Nothing
                dialog.Tabella = Dettaglio

                ' Tag(4) can hold a JObject that pre-fills date, title and description. If it
                ' lacks any of the CDATA, CTITLE or CDESC keys, ToString runs on Nothing and the
                ' Catch reports "E137-14".
                If Not IsNothing(e.Item.Tag(4)) Then
                    Dim p As JObject = CType(e.Item.Tag(4), JObject)
                    dialog.CapoData = p("CDATA").ToString
                    dialog.Titolo = p("CTITLE").ToString
                    dialog.Descrizione = p("CDESC").ToString
                End If

                dialog.ShowDialog()

                If Not dialog.PromemoriaCorretto Then
                    Exit Sub
                Else
                    ' The save and refresh sequence from here on mirrors PROMEMORIATABELLA.
                    If Not IsNothing(d_obj) Then
                        dialog.Notifica.Titolo = DB.CreaAbbinamenti(NT.Sistema, Dettaglio, rowdett, dialog.Notifica.TemplateTitolo)
                        dialog.Notifica.Descrizione = DB.CreaAbbinamenti(NT.Sistema, Dettaglio, rowdett, dialog.Notifica.TemplateDescrizione)
                    End If
                    If Not DB.SalvaNotifica(Sistema, dialog.Notifica, Errore) Then
                        FM.VisualizzaErrore(Errore.MessaggioErrore)
                        Exit Sub
                    Else
                        If Not IsNothing(FM) Then
                            If Not FM.CNotifiche1.Aggiorna(Errore) Then
                                FM.VisualizzaErrore(Errore.MessaggioErrore)
                            End If
                        End If
                    End If
                End If
            ElseIf cm = "ELIMINARIGHEDETTAGLIO" Then
                step_e = "15"

                Dim Dettaglio As CTabella = CType(e.Item.Tag(2), CTabella)
                Dim dr As DataRow = CType(e.Item.Tag(3), DataRow)
                ' Row deletion is delegated entirely to the table's EliminaRighe.
                Dettaglio.EliminaRighe()
            ElseIf cm = "TOOLTABELLA" Then
                step_e = "16"

                ' Tag(2) is itself indexable, and its element 1 is the tool. Table tools receive a
                ' CTableView that wraps the grid.
                Dim Tool As IToolE = CType(e.Item.Tag(2)(1), IToolE)
                Dim ext As New CZenrerex.CError
                Dim t As New CZenrerex.CTableView

                t.Tabella = CType(e.Item.Tag(3), CTabella)

                If Not Tool.ExecuteTableRow(t, Nothing, ext) Then
                    ' Tools report errors through their own CError, so the message comes from
                    ' ext.Message instead of Errore.
                    FM.VisualizzaErrore(ext.Message)
                End If
            ElseIf cm = "TOOL" Then
                step_e = "17"

                ' Detail tools receive a CDetail that wraps d_obj instead of a table view.
                Dim Tool As IToolE = CType(e.Item.Tag(2)(1), IToolE)
                Dim ext As New CZenrerex.CError
                Dim d As New CZenrerex.CDetail()

                d.Dettaglio = d_obj

                If Not Tool.ExecuteDetail(d, ext) Then
                    FM.VisualizzaErrore(ext.Message)
                End If


            ElseIf cm = "INVIAMAILTEMPLATERIGA" Then
                step_e = "18"

                ' In both mail template commands, args(2) is the recipient and args(3) the
                ' template. When args(3) is Nothing, an empty mail popup opens that is only
                ' addressed to the recipient.
                Dim args() As Object = e.Item.Tag
                If IsNothing(args(3)) Then
                    '----------- INVIO MAIL SEMPLICE --------------
                    Dim inviamail As New CInviaMail

                    inviamail.AddRecipientTo(CStr(args(2)))
                    inviamail.SendMailPopup("", "")
                Else
                    '---------- GENERAZIONE E INVIO " -----------
                    Dim inviamail As New CInviaMail
                    inviamail.AddRecipientTo(CStr(args(2)))
                    ' The generated result is read positionally: element 0 and element 1 fill the
                    ' same two SendMailPopup arguments that are empty strings in the plain case.
                    ' The row variant passes args(4) as the source.
                    Dim mailgenerata() As Object = NT.GeneraTemplateMail(args(4), args(3), Errore)
                    inviamail.SendMailPopup(mailgenerata(0), mailgenerata(1))
                End If

            ElseIf cm = "INVIAMAILTEMPLATE" Then
                step_e = "19"

                Dim args() As Object = e.Item.Tag
                If IsNothing(args(3)) Then
                    '----------- INVIO MAIL SEMPLICE --------------
                    Dim inviamail As New CInviaMail

                    inviamail.AddRecipientTo(CStr(args(2)))
                    inviamail.SendMailPopup("", "")
                Else
                    '---------- GENERAZIONE E INVIO " -----------

                    Dim inviamail As New CInviaMail
                    inviamail.AddRecipientTo(CStr(args(2)))
                    ' The detail variant builds the mail from d_obj through this class's own
                    ' GeneraTemplateMail instead of from args(4).
                    Dim mailgenerata() As Object = GeneraTemplateMail(d_obj, args(3), Errore)

                    inviamail.SendMailPopup(mailgenerata(0), mailgenerata(1))
                End If
            ElseIf cm = "INVIAMAIL" Then
                step_e = "20"

                Dim inviamail As New CInviaMail
                inviamail.AddRecipientTo(CStr(e.Item.Tag(2)))
                inviamail.SendMailPopup("", "")

            ElseIf cm = "SCRIPTTABELLALUA" Then
                step_e = "21"

                Dim Script As CLUA.CScriptLUA = e.Item.Tag(2)
                Dim Dettaglio As CTabella = e.Item.Tag(3)

                ' FocusedRowHandle goes through GetDataRow, so row is Nothing when no data row has
                ' focus. The script must be able to cope with that.
                Dim row As DataRow = Dettaglio.VistaGriglia.GetDataRow(Dettaglio.VistaGriglia.FocusedRowHandle)
                ' The Lua globals "datarow" and "tableview" are shared by every run of this script
                ' object. They are reassigned before each run so the script sees the current row
                ' and table.
                CType(Script.Script.Globals("datarow"), CLUA.DataRow).Riga = row
                CType(Script.Script.Globals("tableview"), CLUA.TableView).Tabella = Dettaglio

                If Not LUA.Esegui(Script, Errore, False) Then
                    ' The error is shown on the detail that owns the table when there is one;
                    ' otherwise it goes to FM.VisualizzaErrore.
                    If Not IsNothing(Dettaglio.Dettaglio) Then
                        Dettaglio.Dettaglio.VisualizzaErrore(Errore.MessaggioErrore)
                    Else
                        FM.VisualizzaErrore(Errore.MessaggioErrore)
                    End If
                End If

            ElseIf cm = "SCRIPTTABELLA" Then
                step_e = "22"
                ' Tag(2) is an array whose element 3 is the compiled script. That script is called
                ' late-bound with the table and its focused row.
                Dim args() As Object = CType(e.Item.Tag(2), Object())
                Dim Dettaglio As CTabella = CType(e.Item.Tag(3), CTabella)
                Dim row As DataRow = Dettaglio.VistaGriglia.GetDataRow(Dettaglio.VistaGriglia.FocusedRowHandle)
                If args(3).Execute(FM, NT, DB, Dettaglio, row, Errore) = False Then
                    FM.VisualizzaErrore(Errore.MessaggioErrore) : Exit Sub
                End If
            ElseIf cm = "SCRIPTLUA" Then
                step_e = "23"

                Dim script As CLUA.CScriptLUA = CType(e.Item.Tag(2), CLUA.CScriptLUA)
                ' The "dataview" global is bound to d_obj before the run. The wait cursor is put
                ' back on both the failure path and the success path.
                CType(script.Script.Globals("dataview"), CLUA.DataView).Dettaglio = d_obj
                FM.Cursor = Cursors.WaitCursor
                If Not LUA.Esegui(script, Errore, False) Then
                    d_obj.VisualizzaErrore(Errore.MessaggioErrore)
                    FM.Cursor = Cursors.Default
                    Exit Sub
                End If
                FM.Cursor = Cursors.Default

            ElseIf cm = "SCRIPT" Then
                step_e = "24"
                Dim args() As Object = e.Item.Tag(2)
                ' Unlike SCRIPTTABELLA, this call passes the detail object instead of a table and
                ' row.
                If args(3).Execute(FM, NT, DB, d_obj, Errore) = False Then
                    FM.VisualizzaErrore(Errore.MessaggioErrore) : Exit Sub
                End If
            ElseIf cm = "COMMENTI" Then
                step_e = "25"

                Dim f As New FSceltaCommenti
                f.Tabella = CType(e.Item.Tag(3), CTabella)
                f.Commento = CType(e.Item.Tag(2), JObject)
                f.ShowDialog()

            ElseIf cm = "AGGIORNAESPRESSIONI" Then
                MsgBox("Da Fare")
                step_e = "26"

            ElseIf cm = "DUPLICA" Then
                step_e = "27"
                ' Element 1 of the Tag(2) array is passed to DuplicaDettaglio together with
                ' Tag(3). The helper returns Nothing on failure.
                Dim st As String = CType(e.Item.Tag(2), Object())(1)

                Dim Det As IDettaglio = DuplicaDettaglio(d_obj, st, e.Item.Tag(3), Errore)
                If IsNothing(Det) Then
                    FM.VisualizzaErrore(Errore.MessaggioErrore) : Exit Sub
                End If
                ' The copy's expressions are recalculated before it is attached to a form, and a
                ' failure here aborts the attachment.
                If Not NT.ForzaRicalcoloEspressioni(Det, Errore, True) Then
                    FM.VisualizzaErrore(Errore.MessaggioErrore) : Exit Sub
                End If
                ' The copy is attached according to its concrete type: a mobile detail through
                ' AggiungiDettaglioMobile, or a schema detail in the currently selected tab page.
                ' In both cases the label is set to the table's EtichettaNuovo after the copy is
                ' attached.
                If TypeOf Det Is CDettaglioMobile Then
                    Dim ddd As CDettaglioMobile = CType(Det, CDettaglioMobile)
                    FM.AggiungiDettaglioMobile(ddd, Errore, False)
                    ddd.Etichetta = ddd.TabellaDB.EtichettaNuovo
                End If

                If TypeOf Det Is CDettaglio Then
                    Dim ddd As CDettaglio = CType(Det, CDettaglio)
                    FM.AggiungiDettaglioSchema(ddd, FM.ContenitoreTAB.SelectedTabPage, Errore)
                    ddd.Etichetta = ddd.TabellaDB.EtichettaNuovo
                    ' TABPrecedente is copied from the source only when the source is also a
                    ' CDettaglio.
                    If TypeOf d_obj Is CDettaglio Then
                        ddd.TABPrecedente = d_obj.TABPrecedente
                    End If
                End If

            ElseIf cm = "PROMEMORIA" Then
                step_e = "28"

                d_obj.VisualizzaPromemoria()

            ElseIf cm = "STAMPA" Then
                step_e = "29"

                ' Hooks are found by the key "<table>-10"; for a table named ORDINI that is
                ' "ORDINI-10". They run before the print is built. The compiled script receives
                ' Me, while the Lua scripts receive d_obj through "dataview". The first failure
                ' cancels the print.
                If NT.Sistema.IndiceScript.ContainsKey(d_obj.NomeTabella & "-" & 10) Then
                    Dim Sc As IScript = NT.Sistema.IndiceScript(d_obj.NomeTabella & "-" & 10)
                    If Sc.Execute(FM, NT, DB, Me, Errore) = False Then
                        FM.VisualizzaErrore(Errore.MessaggioErrore) : Exit Sub
                    End If
                End If
                If NT.Sistema.IndiceScriptLUA.ContainsKey(d_obj.NomeTabella & "-" & 10) Then
                    For Each Sc As CLUA.CScriptLUA In NT.Sistema.IndiceScriptLUA(d_obj.NomeTabella & "-" & 10)
                        CType(Sc.Script.Globals("dataview"), CLUA.DataView).Dettaglio = d_obj
                        If Not LUA.Esegui(Sc, Errore, True) Then
                            FM.VisualizzaErrore(Errore.MessaggioErrore) : Exit Sub
                        End If
                    Next
                End If

                Dim sbs As New Dictionary(Of String, Object)
                ' Stampa builds the document from the template named in Tag(2) and returns Nothing
                ' on failure, in which case no preview opens.
                Dim an As TXTextControl.TextControl = (New CStampa).Stampa(NT.Sistema, CType(e.Item.Tag(2), String), d_obj, sbs, False, Errore, True)
                If IsNothing(an) Then
                    FM.VisualizzaErrore(Errore.MessaggioErrore)
                    Exit Sub
                End If

                ' The preview's address list is built by taking every field typed as Email and
                ' keeping only the non-empty values, in the order of the field dictionary.
                Dim ElMailDisponibili As New List(Of String)
                Dim Ks As New List(Of String)(d_obj.ElencoCampi.Keys)
                For Each k As String In Ks
                    If d_obj.ElencoCampi(k).TipoCampo = CDati.TipoCampo.Email Then
                        ElMailDisponibili.Add(k)
                    End If
                Next
                Dim ElMail As New List(Of String)
                For Each k As String In ElMailDisponibili
                    If Not d_obj.ElencoCampi(k)(False) = "" Then
                        ElMail.Add(d_obj.ElencoCampi(k)(False))
                    End If
                Next

                ' The "-11" hooks run after the document is generated and before the preview. A
                ' failure here means the preview is never shown.
                If NT.Sistema.IndiceScript.ContainsKey(d_obj.NomeTabella & "-" & 11) Then
                    Dim Sc As IScript = NT.Sistema.IndiceScript(d_obj.NomeTabella & "-" & 11)
                    If Sc.Execute(FM, NT, DB, Me, Errore) = False Then FM.VisualizzaErrore(Errore.MessaggioErrore) : Exit Sub
                End If
                If NT.Sistema.IndiceScriptLUA.ContainsKey(d_obj.NomeTabella & "-" & 11) Then
                    For Each Sc As CLUA.CScriptLUA In NT.Sistema.IndiceScriptLUA(d_obj.NomeTabella & "-" & 11)

                        CType(Sc.Script.Globals("dataview"), CLUA.DataView).Dettaglio = d_obj

                        If Not LUA.Esegui(Sc, Errore, True) Then FM.VisualizzaErrore(Errore.MessaggioErrore) : Exit Sub
                    Next
                End If

                ' The preview is non-modal and read-only because Edita is False. The document is
                ' assigned to Testo only after Show.
                Dim f As New FAnteprimaStampa With {.ElencoMail = ElMail, .Dettaglio = d_obj, .NomeTabella = d_obj.NomeTabella}
                f.LabelControl1.Text = d_obj.Etichetta
                f.Edita = False
                f.Show()

                f.Testo = an


            ElseIf cm = "ARCHIVIO" Then
                step_e = "30"

                ' Val turns Tag(2) into the archive number, so text that is not numeric becomes 0.
                ' MODATT is set only after a successful insert.
                If Not DB.InserisciInArchivio(NT.Sistema, d_obj, Val(e.Item.Tag(2)), Errore) Then
                    FM.VisualizzaErrore(Errore.MessaggioErrore)
                    Exit Sub
                End If
                d_obj.MODATT = True
                FM.VisualizzaWarning(TR("CARDARCHIVED"))
            ElseIf cm = "NUOVOARCHIVIO" Then
                step_e = "31"


                Dim password As String = ""
                ' Failure is detected through an error code other than "E000". A return value of
                ' -1 exits silently. Any other value is the new archive's number, which is stored
                ' in the "arc" field before the menu is regenerated.
                Dim ris As Integer = DB.CreaArchivio(NT.Sistema, d_obj.NomeTabella, password, Errore)
                If Errore.CodiceErrore <> "E000" Then FM.VisualizzaErrore(Errore.MessaggioErrore) : Exit Sub
                If ris = -1 Then Exit Sub

                d_obj.ElencoCampi("arc")(False) = ris

                d_obj.MODATT = True
                '2020-07-15 AGGIORNO IL MENU DATI
                FM.GeneraMenu(False, Errore)
                If Not IsNothing(d_obj.FORMD) Then
                    d_obj.FORMD.Focus()
                End If
            ElseIf cm = "RIPRISTINA" Then 'dalla cestino
                step_e = "32"

                If Not DB.RipristinaDaCestino(d_obj, Errore) Then
                    FM.VisualizzaErrore(Errore.MessaggioErrore)
                    Exit Sub
                End If
                FM.VisualizzaWarning(TR("RESTOREDCARD"))
            ElseIf cm = "METTIINCESTINO" Then ' inserisce il documento nel cestino
                step_e = "33"

                ' The steps run in order: move to the recycle bin, update the lists, then close. A
                ' failure in either of the first two stops the later steps, while a close failure
                ' is only reported.
                If Not DB.EliminaPerCestino(NT.Sistema, d_obj, Errore) Then FM.VisualizzaErrore(Errore.MessaggioErrore) : Exit Sub
                If Not FM.AggiornaAnagrafiche(d_obj, Errore) Then FM.VisualizzaErrore(Errore.MessaggioErrore) : Exit Sub
                If Not d_obj.ChiudiDettaglio(Errore) Then FM.VisualizzaErrore(Errore.MessaggioErrore)

            ElseIf cm = "ELIMINADEFINITIVAMENTE" Then
                step_e = "34"

                ' Permanent deletion starts with the "-8" hooks. If any of them fails, nothing has
                ' been removed yet.
                If NT.Sistema.IndiceScript.ContainsKey(d_obj.NomeTabella & "-" & 8) Then
                    Dim Sc As IScript = NT.Sistema.IndiceScript(d_obj.NomeTabella & "-" & 8)
                    If Sc.Execute(FM, NT, DB, d_obj, Errore) = False Then
                        FM.VisualizzaErrore(Errore.MessaggioErrore) : Exit Sub
                    End If
                End If
                If NT.Sistema.IndiceScriptLUA.ContainsKey(d_obj.NomeTabella & "-" & 8) Then
                    For Each Sc As CLUA.CScriptLUA In NT.Sistema.IndiceScriptLUA(d_obj.NomeTabella & "-" & 8)
                        CType(Sc.Script.Globals("dataview"), CLUA.DataView).Dettaglio = d_obj
                        If Not LUA.Esegui(Sc, Errore, False) Then FM.VisualizzaErrore(Errore.MessaggioErrore) : Exit Sub
                    Next
                End If

                ' The pending-document list is emptied before the panels and the record are
                ' deleted, and it is checked afterwards through ControllaDocumentiInSospeso.
                DB.DocumentiInSospesoDaControllare.Clear()

                ' Panels are deleted one at a time. If one fails, the panels before it are already
                ' gone and the record itself is not deleted.
                For Each P In d_obj.ListaPannelli
                    Dim ext As New CZenrerex.CError

                    If Not P.Delete(ext) Then
                        FM.VisualizzaErrore(ext.Message)
                        Exit Sub
                    End If
                Next

                ' The record is identified by the value of its "gguid" field.
                If Not DB.EliminaDefinitivamente(NT.Sistema, d_obj.NomeTabella, CType(d_obj.ElencoCampi("gguid")(False), String), Errore) Then
                    FM.VisualizzaErrore(Errore.MessaggioErrore)
                    Exit Sub
                End If
                ' From here on, failures in the pending check and in the removal from the lists
                ' are shown but do not stop the remaining steps.
                If Not DB.ControllaDocumentiInSospeso(Sistema, Errore) Then
                    FM.VisualizzaErrore(Errore.MessaggioErrore)
                End If
                If Not FM.EliminaDaAnagrafiche(d_obj, Errore) Then
                    FM.VisualizzaErrore(Errore.MessaggioErrore)
                End If
                ' The "-9" hooks run after the record is removed and before the detail is closed.
                If NT.Sistema.IndiceScript.ContainsKey(d_obj.NomeTabella & "-" & 9) Then
                    Dim Sc As IScript = NT.Sistema.IndiceScript(d_obj.NomeTabella & "-" & 9)
                    If Sc.Execute(FM, NT, DB, d_obj, Errore) = False Then FM.VisualizzaErrore(Errore.MessaggioErrore) : Exit Sub
                End If
                If NT.Sistema.IndiceScriptLUA.ContainsKey(d_obj.NomeTabella & "-" & 9) Then
                    For Each Sc As CLUA.CScriptLUA In NT.Sistema.IndiceScriptLUA(d_obj.NomeTabella & "-" & 9)
                        CType(Sc.Script.Globals("dataview"), CLUA.DataView).Dettaglio = d_obj
                        If Not LUA.Esegui(Sc, Errore, True) Then FM.VisualizzaErrore(Errore.MessaggioErrore) : Exit Sub
                    Next
                End If
                If Not d_obj.ChiudiDettaglio(Errore) Then FM.VisualizzaErrore(Errore.MessaggioErrore)

                If NT.Sistema IsNot Nothing Then
                    If Sistema.Cloud Then
                        ' Any exception from the silent sync is discarded, so it never reaches the
                        ' outer Catch or produces an "E137-34" code.
                        Try
                            DB.DASINCRONIZZARE = True
                            FM.SincronizzaSilenzioso()
                        Catch ex As Exception

                        End Try
                    End If
                End If

            ElseIf cm = "SALVAECHIUDI" Then
                step_e = "35"

                If Not IsNothing(FM) Then
                    FM.Cursor = Cursors.WaitCursor
                End If

                ' The wait cursor is set before saving. If the save fails, the cursor is restored
                ' and the detail stays open, because closing happens only after a successful save.
                If Not DB.SalvaDettaglio(NT.Sistema, d_obj, Errore, True) Then
                    FM.VisualizzaErrore(Errore.MessaggioErrore)
                    If Not IsNothing(FM) Then
                        FM.Cursor = Cursors.Default
                    End If
                    Exit Sub
                End If
                If Not d_obj.ChiudiDettaglio(Errore) Then
                    FM.VisualizzaErrore(Errore.MessaggioErrore)
                End If
                If Not IsNothing(FM) Then
                    FM.Cursor = Cursors.Default
                End If

            ElseIf cm = "CHIUDI" Then
                step_e = "36"

                ' CHIUDI closes the detail without saving it first.
                If Not d_obj.ChiudiDettaglio(Errore) Then
                    FM.VisualizzaErrore(Errore.MessaggioErrore)
                End If
            End If
        Catch ex As Exception
            ' The code combines the prefix with the current step number, so an exception during
            ' STAMPA is reported as "E137-29". The message comes from the exception itself.
            Errore.CodiceErrore = "E137-" & step_e
            Errore.MessaggioErrore = ex.Message
            FM.VisualizzaErrore(Errore.MessaggioErrore)
        End Try
    End Sub

#End Region

End Class
