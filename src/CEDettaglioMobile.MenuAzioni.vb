' Builds and shows the actions popup for the mobile detail designer, and creates new fields
' through a dialog. The click handler assembles "insert field" and "create field" submenus plus
' tab and schema commands, each item tagged with an object array whose first element is a command
' string such as INSCAMPO_PALTRO or RINOMINATAB, and wires every item to PremoBottonePOP.
' CreaCampo opens FCampo, records a rewind package, saves the field, queues a sync entry and
' registers a styled CCampoMobileDummy in _ElencoCampi under the field name.
Imports System.ComponentModel
Imports DevExpress.Utils.Svg
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraTab
Imports FastColoredTextBoxNS
Imports Newtonsoft.Json

Partial Friend Class CEDettaglioMobile
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' The popup is rebuilt from scratch on every click, so items always reflect the current table
    ''' type, tab pages and selected tab.
    ''' </summary>
    Private Sub SimpleButton1_Click(sender As Object, e As EventArgs) Handles SimpleButton1.Click

        ' Called before any item is added, so this click's items are the only ones built for the
        ' popup.
        FM.ResettaPopMenu()
        'ELEMENTI TOP
        Dim Bottone As DevExpress.XtraBars.BarItem

        ' The insert and create lists are built the same way and differ only in the command
        ' prefix, INSCAMPO_ versus CREACAMPO_.
        Dim BottoniInserisci As New List(Of DevExpress.XtraBars.BarItem)
        ' Document tables get four detail-area entries before MAIN; other tables get only MAIN.
        If (_TabellaDB.TipoTabella = CDati.TipoModulo.Documento) Then
            Bottone = FM.AggiungiVocePopMenu(NT.TR("TOPDETAIL"), New Object() {"INSCAMPO_PDETTAGLIOSUP", Nothing}, My.Resources.Resources.s1, False)
            AddHandler Bottone.ItemClick, AddressOf PremoBottonePOP
            BottoniInserisci.Add(Bottone)
            Bottone = FM.AggiungiVocePopMenu(NT.TR("LOWERLEFTDETAIL"), New Object() {"INSCAMPO_PDETTAGLIOINFSX", Nothing}, My.Resources.Resources.s2, False)
            AddHandler Bottone.ItemClick, AddressOf PremoBottonePOP
            BottoniInserisci.Add(Bottone)
            Bottone = FM.AggiungiVocePopMenu(NT.TR("LOWERCENTRALDETAIL"), New Object() {"INSCAMPO_PDETTAGLIOINFCEN", Nothing}, My.Resources.Resources.s3, False)
            AddHandler Bottone.ItemClick, AddressOf PremoBottonePOP
            BottoniInserisci.Add(Bottone)
            Bottone = FM.AggiungiVocePopMenu(NT.TR("LOWERRIGHTDETAIL"), New Object() {"INSCAMPO_PDETTAGLIOINFDX", Nothing}, My.Resources.Resources.s4, False)
            AddHandler Bottone.ItemClick, AddressOf PremoBottonePOP
            BottoniInserisci.Add(Bottone)
            Bottone = FM.AggiungiVocePopMenu(NT.TR("MAIN"), New Object() {"INSCAMPO_PPRINCIPALE", Nothing}, My.Resources.Resources.s8, False)
            AddHandler Bottone.ItemClick, AddressOf PremoBottonePOP
        Else
            Bottone = FM.AggiungiVocePopMenu(NT.TR("MAIN"), New Object() {"INSCAMPO_PPRINCIPALE", Nothing}, My.Resources.Resources.s8, False)
            AddHandler Bottone.ItemClick, AddressOf PremoBottonePOP
        End If
        ' Adds the MAIN item from whichever branch ran, which is why it sits after End If rather
        ' than inside each branch.
        BottoniInserisci.Add(Bottone)
        Bottone = FM.AggiungiVocePopMenu(NT.TR("OTHER"), New Object() {"INSCAMPO_PALTRO", Nothing}, My.Resources.Resources.s6, False)
        AddHandler Bottone.ItemClick, AddressOf PremoBottonePOP
        BottoniInserisci.Add(Bottone)

        ' Tab texts already seen; a second tab page with the same caption gets no extra item.
        Dim ElencoPanelli As New List(Of String)
        For Each Tab As XtraTabPage In ContenitoreTAB.TabPages
            If Not (ElencoPanelli.Contains(Tab.Text)) Then
                ElencoPanelli.Add(Tab.Text)
                ' Tabs hosting a CESezioneTabella as their first control, and the MAIN tab, get no
                ' panel item; each tab page is read through Controls(0), so it must hold at least
                ' one control.
                If TypeOf Tab.Controls(0) Is CESezioneTabella OrElse Tab.Text = NT.TR("MAIN") Then
                Else
                    ' Panel items carry the tab page itself as the third tag element, so the
                    ' handler knows which tab to target.
                    Bottone = FM.AggiungiVocePopMenu(Tab.Text, New Object() {"INSCAMPO_PANNELLO", Nothing, Tab}, My.Resources.Resources.s12, False)
                    BottoniInserisci.Add(Bottone)

                    AddHandler Bottone.ItemClick, AddressOf PremoBottonePOP
                End If
            End If
        Next


        ' The collected items become one submenu under the INSERTFIELD caption.
        FM.AggiungiMenuPopMenu(NT.TR("INSERTFIELD"), My.Resources.Resources.insert_field32, BottoniInserisci, True)

        Dim BottoniCrea As New List(Of DevExpress.XtraBars.BarItem)
        If (_TabellaDB.TipoTabella = CDati.TipoModulo.Documento) Then
            Bottone = FM.AggiungiVocePopMenu(NT.TR("TOPDETAIL"), New Object() {"CREACAMPO_PDETTAGLIOSUP", Nothing}, My.Resources.Resources.s1, False)
            AddHandler Bottone.ItemClick, AddressOf PremoBottonePOP
            BottoniCrea.Add(Bottone)
            Bottone = FM.AggiungiVocePopMenu(NT.TR("LOWERLEFTDETAIL"), New Object() {"CREACAMPO_PDETTAGLIOINFSX", Nothing}, My.Resources.Resources.s2, False)
            AddHandler Bottone.ItemClick, AddressOf PremoBottonePOP
            BottoniCrea.Add(Bottone)
            Bottone = FM.AggiungiVocePopMenu(NT.TR("LOWERCENTRALDETAIL"), New Object() {"CREACAMPO_PDETTAGLIOINFCEN", Nothing}, My.Resources.Resources.s3, False)
            AddHandler Bottone.ItemClick, AddressOf PremoBottonePOP
            BottoniCrea.Add(Bottone)
            Bottone = FM.AggiungiVocePopMenu(NT.TR("LOWERRIGHTDETAIL"), New Object() {"CREACAMPO_PDETTAGLIOINFDX", Nothing}, My.Resources.Resources.s4, False)
            AddHandler Bottone.ItemClick, AddressOf PremoBottonePOP
            BottoniCrea.Add(Bottone)
            Bottone = FM.AggiungiVocePopMenu(NT.TR("MAIN"), New Object() {"CREACAMPO_PPRINCIPALE", Nothing}, My.Resources.Resources.s8, False)
            AddHandler Bottone.ItemClick, AddressOf PremoBottonePOP
        Else
            Bottone = FM.AggiungiVocePopMenu(NT.TR("MAIN"), New Object() {"CREACAMPO_PPRINCIPALE", Nothing}, My.Resources.Resources.s8, False)
            AddHandler Bottone.ItemClick, AddressOf PremoBottonePOP
        End If
        BottoniCrea.Add(Bottone)
        Bottone = FM.AggiungiVocePopMenu(NT.TR("OTHER"), New Object() {"CREACAMPO_PALTRO", Nothing}, My.Resources.Resources.s6, False)
        AddHandler Bottone.ItemClick, AddressOf PremoBottonePOP
        BottoniCrea.Add(Bottone)

        ' Reuses the dedupe list for the create submenu's own pass over the tabs.
        ElencoPanelli.Clear()
        For Each Tab As XtraTabPage In ContenitoreTAB.TabPages
            If Not (ElencoPanelli.Contains(Tab.Text)) Then
                ElencoPanelli.Add(Tab.Text)
                If TypeOf Tab.Controls(0) Is CESezioneTabella OrElse Tab.Text = NT.TR("MAIN") Then
                Else
                    Bottone = FM.AggiungiVocePopMenu(Tab.Text, New Object() {"CREACAMPO_PANNELLO", Nothing, Tab}, My.Resources.Resources.s12, False)
                    BottoniCrea.Add(Bottone)

                    AddHandler Bottone.ItemClick, AddressOf PremoBottonePOP
                End If
            End If
        Next


        FM.AggiungiMenuPopMenu(NT.TR("CREATEFIELD"), My.Resources.Resources.add32, BottoniCrea, True)

        ' PrimaScheda is True only when the selected tab belongs to one of the SezioniOrdinabili
        ' entries.
        Dim PrimaScheda As Boolean = False
        For Each Ordinamento In SezioniOrdinabili
            If Ordinamento.PaginaTAB.Equals(ContenitoreTAB.SelectedTabPage) Then
                PrimaScheda = True
                Exit For
            End If
        Next

        ' Rename appears only for a sortable tab that is not MAIN; both conditions are evaluated
        ' because And, not AndAlso, is used.
        If ContenitoreTAB.SelectedTabPage.Text <> NT.TR("MAIN") And PrimaScheda = True Then 'Principale non si può rinominare
            Bottone = FM.AggiungiVocePopMenu(NT.TR("RENAMETAB"), New Object() {"RINOMINATAB", Nothing}, My.Resources.Resources.edit32, True)
            AddHandler Bottone.ItemClick, AddressOf PremoBottonePOP
        End If

        ' Reordering is offered only when there are at least two sortable sections to swap.
        If (SezioniOrdinabili.Count > 1) Then
            Bottone = FM.AggiungiVocePopMenu(NT.TR("REORDERTAB"), New Object() {"RIORDINATAB", Nothing}, My.Resources.Resources.windows32, True)
            AddHandler Bottone.ItemClick, AddressOf PremoBottonePOP
        End If

        ' Schema name, permissions, export and delete are offered only outside the MultipleDetails
        ' layout; in that layout only the sync entry can appear.
        If Me.Visualizzazione <> TipoVisualizzazione.MultipleDetails Then
            'Se layout singolo
            'Visualizzazione tasti per Salva schema

            Bottone = FM.AggiungiVocePopMenu(NT.TR("SCHEMANAME"), New Object() {"NOMESCHEMA"}, My.Resources.Resources.comment32, True)
            AddHandler Bottone.ItemClick, AddressOf PremoBottonePOP
            Bottone = FM.AggiungiVocePopMenu(NT.TR("PERMITS"), New Object() {"PERMESSI"}, My.Resources.Resources.security_levels32, True)
            AddHandler Bottone.ItemClick, AddressOf PremoBottonePOP

            Bottone = FM.AggiungiVocePopMenu(NT.TR("EXPORT"), New Object() {"ESPORTA"}, My.Resources.Resources.export32, True)
            AddHandler Bottone.ItemClick, AddressOf PremoBottonePOP

            ' Delete is offered only when GGUIDSchemaMobile is non-empty, and as a submenu whose
            ' single confirm item carries ELIMINASCHEMA, so deleting takes two clicks.
            If Me.GGUIDSchemaMobile <> "" Then
                Dim BottoniSottoMessaggio As New List(Of DevExpress.XtraBars.BarItem)
                Bottone = FM.AggiungiVocePopMenu(NT.TR("ICONFIRM"), New Object() {"ELIMINASCHEMA"}, My.Resources.Resources.checkmark32, False)
                AddHandler Bottone.ItemClick, AddressOf PremoBottonePOP
                BottoniSottoMessaggio.Add(Bottone)
                FM.AggiungiMenuPopMenu(NT.TR("DELETESCHEMA"), My.Resources.Resources.trash_can32, BottoniSottoMessaggio, True)
            End If

        Else


            ' This sync item is added only when NT.SuperU is True.
            If (NT.SuperU = True) Then
                Bottone = FM.AggiungiVocePopMenu("!! Sync all field", New Object() {"SYNCTUTTIIFILE"}, My.Resources.Resources.export32, True)
                AddHandler Bottone.ItemClick, AddressOf PremoBottonePOP
            End If

        End If

        ' The popup opens only if at least one item was collected, placed at the button's left
        ' edge, 5 pixels below its bottom in screen coordinates.
        If FM.BottoniMenuPop.Count > 0 Then
            FM.PM.AddItems(FM.BottoniMenuPop.ToArray)
            Dim posizione As Point = SimpleButton1.PointToScreen(New Point(0, SimpleButton1.Height + 5))
            FM.PM.ShowPopup(posizione)
        End If
    End Sub

    ''' <summary>
    ''' Builds the candidate list in _TabellaDB.ListaCampi order, looking up each name in Campi, and
    ''' returns whatever NT.SceltaCampo returns for this table.
    ''' </summary>
    Private Function ScegliCampo() As String
        Dim Lista As New List(Of CDati.CCampo)

        For Each NomeCampo As String In _TabellaDB.ListaCampi
            Lista.Add(_TabellaDB.Campi(NomeCampo))
        Next
        Return NT.SceltaCampo(_TabellaDB.NomeTabella, Lista)
    End Function

    ''' <summary>
    ''' Restituisce il nome del campo se creato, altrimenti ""
    ''' </summary>
    ''' <returns></returns>
    Function CreaCampo(ByRef errore As CPocketSell.CErrore) As String
        ' Any exception shows its message and returns Nothing instead of a field name.
        Try
            Using fc As New FCampo
            ' The dialog is tied to this control's table and shown modally, so everything below
            ' runs only after it closes.
            fc.NomeTabella = _NomeTabella
            fc.row.Properties.ReadOnly = True
            fc.Text = NT.TR("NEWFIELD")
            fc.ShowDialog()

            ' CampoCorretto False means the dialog produced no valid field, so nothing is saved.
            If fc.CampoCorretto = False Then
                Return ""
            Else
                ' Builds {"clean_fields": {table: [field]}}; for table ORDINI and field NOTE this
                ' is {"clean_fields": {"ORDINI": ["NOTE"]}}.
                Dim PacchettoRewind As New Dictionary(Of String, Object)
                PacchettoRewind.Add("clean_fields", New Dictionary(Of String, List(Of String)))
                PacchettoRewind("clean_fields").add(fc.Campo.NomeTabella, New List(Of String)) 'azzero la lista di campi liberi in quella tabella


                PacchettoRewind("clean_fields")(fc.Campo.NomeTabella).add(fc.Campo.NomeCampo)
                ' The rewind package is saved before the field itself, so it is already recorded
                ' even when SalvaCampo then returns False.
                NT.SalvaPacchettoRewind(NT.Sistema, PacchettoRewind, NT.TR("CREATEFIELD2") & " (" & fc.Campo.NomeTabella & "-" & fc.Campo.NomeCampo & ")", errore)

                ' A False result ends with "", the same value as a cancelled dialog.
                If DB.SalvaCampo(fc.Campo, NT.Sistema, errore, False, False, False) = False Then
                    Return ""
                Else
                    ' The sync key is "*" + table + "|" + field, e.g. "*ORDINI|NOTE".
                    DB.SalvainSyncBOX(NT.Sistema, "so_fields", "*" & fc.Campo.NomeTabella & "|" & fc.Campo.NomeCampo, 0)

                    Dim Dummy As New CCampoMobileDummy
                    Dummy.Campo = fc.Campo
                    ' The CDS, CDT and CTE style values are converted to integers and turned into
                    ' colours for the background and the two labels.
                    Dummy.BackColor = NT.COLORE(CInt(Dummy.Campo.Stile("CDS")))
                    Dummy.LabelControl2.ForeColor = NT.COLORE(CInt(Dummy.Campo.Stile("CDT")))
                    Dummy.LabelControl1.ForeColor = NT.COLORE(CInt(Dummy.Campo.Stile("CTE")))
                    ' TF 0, 1 and 2 give regular, bold and italic in FontCampoMobile's name and
                    ' size; any other TF value leaves LabelControl2's font unchanged.
                    If CInt(Dummy.Campo.Stile("TF")) = 0 Then
                        Dummy.LabelControl2.Font = New Font(FontCampoMobile.Name, FontCampoMobile.Size)
                    End If
                    If CInt(Dummy.Campo.Stile("TF")) = 1 Then
                        Dummy.LabelControl2.Font = New Font(FontCampoMobile.Name, FontCampoMobile.Size, FontStyle.Bold)
                    End If
                    If CInt(Dummy.Campo.Stile("TF")) = 2 Then
                        Dummy.LabelControl2.Font = New Font(FontCampoMobile.Name, FontCampoMobile.Size, FontStyle.Italic)
                    End If

                    ' An existing entry with the same field name is kept, not replaced, but the
                    ' name is still returned as a success.
                    If _ElencoCampi.ContainsKey(Dummy.Campo.NomeCampo) = False Then
                        _ElencoCampi.Add(Dummy.Campo.NomeCampo, Dummy)
                    End If
                    Return Dummy.Campo.NomeCampo
                End If

            End If
            End Using
        Catch ex As Exception
            FM.VisualizzaErrore(ex.Message)
            Return Nothing
        End Try
    End Function
End Class
