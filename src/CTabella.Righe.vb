' Adds rows to and removes rows from the DataTable behind this control's grid, and builds the
' popup menu of its secondary buttons. AggiungiRiga asks MMain.DB for an empty row, numbers it,
' fills state, archive and default values, then runs expressions and the table's "-16" scripts
' before raising RigaAggiunta. EliminaRighe runs the "-22" script on each selected row, which can
' veto its removal, removes the row, runs the "-23" script on a copy, then renumbers "ind" and
' recalculates the detail. Both methods wrap their changes in BeginDataUpdate/EndDataUpdate,
' tracked by a flag so the Catch block can close an open update. Both set _MODATT and, when a
' detail exists, its MODATT.
Imports System.Windows.Forms
Imports Newtonsoft.Json.Linq
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraEditors.ButtonPanel
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraBars
Imports DevExpress.XtraGrid.Views.BandedGrid
Imports DevExpress.XtraEditors
Imports DevExpress.XtraGrid.Views.Grid
Imports BCrypt.Net
Imports DevExpress.XtraEditors.Repository 'Per velocizzare il tutto
Imports DevExpress.Utils.Menu
Imports DevExpress.XtraSpreadsheet.Menu
Imports FastColoredTextBoxNS
Imports Ionic.Zip

Partial Friend Class CTabella
    Inherits UserControl
    Implements Zenrerex.IControlloCampo

    ''' <summary>
    ''' Returns the new row, or Nothing when there is no table, when MMain.DB cannot create the row,
    ''' or when an exception occurs. CalcolaEspressioni set to False skips the expression step only;
    ''' the scripts still run.
    ''' </summary>
    Public Function AggiungiRiga(Optional ByVal CalcolaEspressioni As Boolean = True) As DataRow
        Dim AggiornamentoAperto As Boolean = False
        Try
            If IsNothing(TabellaDati) Then Return Nothing

            ' Closing and posting the editor commits a pending cell edit before the table is
            ' changed.
            VistaGriglia.CloseEditor()
            VistaGriglia.PostEditor()
            VistaGriglia.BeginDataUpdate()
            ' The flag tells the Catch block whether EndDataUpdate still has to be called.
            AggiornamentoAperto = True
            Dim Riga As DataRow
            Dim IndV As Integer

            Riga = MMain.DB.AggiungiRigaVuota(MMain.NT.Sistema, TabellaDati, MMain.Errore)
            If IsNothing(Riga) Then
                MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                VistaGriglia.EndDataUpdate()
                Return Nothing
            End If

            ' Rows in the Deleted state are not counted, which matches the renumbering in
            ' EliminaRighe, where Deleted rows are also skipped.
            IndV = 0
            For Each r As DataRow In TabellaDati.Rows
                If r.RowState <> DataRowState.Deleted Then
                    IndV += 1
                End If
            Next

            Riga("ind") = IndV

            Dim ListaCampiStati As New List(Of String)(CampiStati.Keys)
            For Each k As String In ListaCampiStati
                Dim StatoCC As CDati.CCampoControllo
                StatoCC = CampiStati(k)
                ' For each state field, the first entry of its "state" JSON array whose "def"
                ' equals 1 supplies the statename written into the row. If no entry has def = 1,
                ' the field is left as it is.
                If StatoCC.Parametri.Count > 0 Then
                    Dim StatoAllargato As JArray
                    StatoAllargato = StatoCC.Parametri("state")
                    If Not IsNothing(StatoAllargato) Then
                        For Each s As JObject In StatoAllargato
                            If s("def").ToObject(Of Integer) = 1 Then
                                Riga(StatoCC.NomeCampo) = s("statename").ToString
                                Exit For
                            End If
                        Next
                    End If
                End If
            Next

            Riga("arc") = Me.ValoreARC
            Riga("eli") = Me.ValoreELI

            ' Table defaults are applied after the state, arc and eli values, so a default on one
            ' of those fields overrides them. On a date field only the "**NOW**" default is used,
            ' and it becomes the current date and time. Any other default on a date field is
            ' ignored, while non-date fields receive the default value as stored.
            If Not IsNothing(_TabellaDB) Then
                Dim ListaCampiDefault As New List(Of String)(_TabellaDB.ValoriDefault.Keys)
                For Each nf As String In ListaCampiDefault
                    Dim TipoCampo As CDati.CCampo
                    TipoCampo = _TabellaDB.Campi(nf)
                    If TipoCampo.TipoCampo = CDati.TipoCampo.Data Then
                        If _TabellaDB.ValoriDefault(nf) = "**NOW**" Then
                            Riga(nf) = Now
                        End If
                    Else
                        Riga(nf) = _TabellaDB.ValoriDefault(nf)
                    End If
                Next
            End If

            ' Expressions run only when the table has expression keys. A failure is shown to the
            ' user but does not stop the row from being added.
            If _ChiaviEspressioni.Count > 0 And CalcolaEspressioni Then
                If Not MMain.CE.CalcolaEspressioniTabella(Me, Riga, MMain.Errore) Then
                    MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                End If
            End If

            VistaGriglia.EndDataUpdate()
            AggiornamentoAperto = False


            ' The auto-filter row is shown only while the grid has at least one row.
            If VistaGriglia.RowCount > 0 Then
                VistaGriglia.OptionsView.ShowAutoFilterRow = True
            Else
                VistaGriglia.OptionsView.ShowAutoFilterRow = False
            End If

            'Verifica Proprieta
            If Not IsNothing(MMain.NT.Sistema) Then
                ' Scripts are indexed by table name plus "-16". The test is Not (Execute = False),
                ' so the error is shown only when Execute returns False, and the row is kept in
                ' either case.
                If MMain.NT.Sistema.IndiceScript.ContainsKey(_NomeTabella + "-" + CStr(16)) Then
                    If Not MMain.NT.Sistema.IndiceScript(_NomeTabella + "-" + CStr(16)).Execute(MMain.FM, MMain.NT, MMain.DB, Me, Riga, MMain.Errore) = False Then
                    Else
                        MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                    End If
                End If
                If MMain.NT.Sistema.IndiceScriptLUA.ContainsKey(_NomeTabella + "-" + CStr(16)) Then
                    For Each s As CLUA.CScriptLUA In MMain.NT.Sistema.IndiceScriptLUA(_NomeTabella + "-" + CStr(16))

                        ' Each Lua script shares the "tableview" and "datarow" globals, so both
                        ' are pointed at this control and the new row before every run.
                        CType(s.Script.Globals("tableview"), CLUA.TableView).Tabella = Me

                        CType(s.Script.Globals("datarow"), CLUA.DataRow).Riga = Riga
                        If MMain.LUA.Esegui(s, MMain.Errore, True) = False Then
                            MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                        End If
                    Next
                End If
            End If

            _MODATT = True

            RaiseEvent RigaAggiunta(Me, Riga)

            If Not IsNothing(Dettaglio) Then
                Dettaglio.MODATT = True
            End If

            Return Riga
        Catch ex As Exception
            ' Unlike EliminaRighe, no message is shown here. The error code and message are left
            ' in MMain.Errore for the caller.
            If AggiornamentoAperto Then VistaGriglia.EndDataUpdate()
            MMain.Errore.CodiceErrore = "E172X"
            MMain.Errore.MessaggioErrore = ex.Message
            Return Nothing
        End Try

    End Function
    ''' <summary>
    ''' Removes the selected rows from the table. Each row first passes through the
    ''' ControlloRigaEliminata event and the table's "-22" script.
    ''' </summary>
    Public Sub EliminaRighe()
        Dim AggiornamentoAperto As Boolean = False
        Try

            VistaGriglia.CloseEditor()
            VistaGriglia.PostEditor()
            VistaGriglia.BeginDataUpdate()
            AggiornamentoAperto = True

            Dim VetSel() As Integer
            Dim SelRow As Integer
            ' The selection and the focused handle are captured before any row is removed. The
            ' handle is restored at the end, so after removal it may point to a different row.
            VetSel = VistaGriglia.GetSelectedRows()
            SelRow = VistaGriglia.FocusedRowHandle

            Dim TB As DataTable
            TB = TabellaDati
            If IsNothing(TB) Then
                VistaGriglia.EndDataUpdate()
                Exit Sub
            End If

            Dim RigheEliminareDefinitivamente As New List(Of DataRow)
            Dim RigheEliminare As New List(Of DataRow)
            Dim RigaCancellata As DataRow
            Dim i As Integer
            Dim ControlloRiga As DataRow
            i = 0
            ' GetSelectedRows returns an empty array when nothing is selected. UBound is then -1
            ' and the loop does not run.
            For i = 0 To UBound(VetSel)
                RigaCancellata = VistaGriglia.GetDataRow(VetSel(i))
                If Not IsNothing(RigaCancellata) Then
                    If Not RigaCancellata.RowState = DataRowState.Deleted Then
                        '** aggiungo la riga alla lista delle righe eliminate
                        '** questa operazione serve per accumulare le righe eliminate 
                        '** nel caso ci fosse un salvataggio parziale (quello che elimina le righe via sql) 
                        'desterebbe proprio le chiavi esterne meglio far apparire un messaggio di 
                        '** conferma dell'elimazione
                        RigheEliminareDefinitivamente.Add(RigaCancellata)
                        '** prima di eliminare la riga lancio l'evento che serve
                        '** a far controllare se è possiblie eliminare la riga
                        ControlloRiga = TB.NewRow
                        ' The handler receives a detached copy made with the table's schema, not
                        ' the grid's live row.
                        ControlloRiga.ItemArray = RigaCancellata.ItemArray
                        RaiseEvent ControlloRigaEliminata(Me, ControlloRiga)
                    End If
                End If

            Next

            Dim SiElimina As Boolean
            Dim ControlloEliminazione As DataRow
            For Each RigaCancellata In RigheEliminareDefinitivamente
                ' A "-22" script returning False vetoes the removal of that row only. The other
                ' selected rows are still processed.
                SiElimina = True
                'Verifica Proprietà
                If MMain.NT.Sistema.IndiceScript.ContainsKey(_NomeTabella + "-" + CStr(22)) Then
                    If Not MMain.NT.Sistema.IndiceScript(_NomeTabella + "-" + CStr(22)).Execute(MMain.FM, MMain.NT, MMain.DB, Me, RigaCancellata, MMain.Errore) = False Then
                    Else
                        MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                        SiElimina = False
                    End If
                End If
                ControlloEliminazione = Nothing
                If SiElimina Then
                    ' Only rows whose gguid has more than six characters raise RigaEliminata and
                    ' are recorded in RigheEliminate. Other rows are simply removed.
                    If RigaCancellata("gguid") <> "" And Len(RigaCancellata("gguid")) > 6 Then
                        RaiseEvent RigaEliminata(Me, RigaCancellata)
                        Dim RigaE As DataRow
                        RigaE = TB.NewRow
                        RigaE.ItemArray = RigaCancellata.ItemArray
                        RigheEliminate.Add(RigaE)
                    End If
                    '**
                    '** passo alle proprietà la riga eliminata
                    'Verifica Proprietà
                    If MMain.NT.Sistema.IndiceScript.ContainsKey(_NomeTabella + "-" + CStr(23)) Then
                        ' The copy has to be made before Rows.Remove, because ADO.NET throws
                        ' RowNotInTableException when a removed, detached row's values are read.
                        ControlloEliminazione = TB.NewRow
                        ControlloEliminazione.ItemArray = RigaCancellata.ItemArray
                    End If
                    '** elimino la riga dalla tabella
                    TB.Rows.Remove(RigaCancellata)
                End If
                '**
                '** qui devo passare l'effettiva riga eliminata poichè nelle proprietà
                '** essa viene riversata sul server per allineare il campo GMODATT
                '** alle modifiche
                If Not IsNothing(ControlloEliminazione) Then
                    'Verifica Proprietà
                    If Not MMain.NT.Sistema.IndiceScript(_NomeTabella + "-" + CStr(23)).Execute(MMain.FM, MMain.NT, MMain.DB, Me, ControlloEliminazione, MMain.Errore) = False Then
                    Else
                        ' A "-23" failure is only reported. The row has already been removed at
                        ' this point.
                        MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                    End If
                End If
            Next

            'Rinumera gli indici della tabella
            i = 1
            ' Numbers the remaining rows consecutively, skipping Deleted rows and rows whose ind
            ' is DBNull, and marks each changed row with NN = True. For example, surviving ind
            ' values 1, 3, 4 become 1, 2, 3, and NN is set on the last two rows.
            For Each Riga As DataRow In TabellaDati.Rows
                If Riga.RowState <> DataRowState.Deleted Then
                    If IsDBNull(Riga("ind")) Then Continue For
                    If Not Riga("ind") = i Then
                        Riga("ind") = i
                        Riga("NN") = True
                    End If
                    i = i + 1
                End If
            Next

            VistaGriglia.EndDataUpdate()
            AggiornamentoAperto = False

            If VistaGriglia.RowCount > 0 Then
                VistaGriglia.OptionsView.ShowAutoFilterRow = True
            Else
                VistaGriglia.OptionsView.ShowAutoFilterRow = False
            End If
            ' RigheEliminate is a field, so the event receives every row accumulated there,
            ' including rows recorded by earlier calls.
            RaiseEvent PreEliminazioneRigheDefinitivamente(Me, RigheEliminate)

            VistaGriglia.FocusedRowHandle = SelRow
            VistaGriglia.SelectRow(SelRow)

            _MODATT = True

            If Not IsNothing(Dettaglio) Then
                ' BLOCCAMODATT stays True while detail expressions and splitters are
                ' recalculated; MODATT is set afterwards, also when a splitter fails.
                Dettaglio.BLOCCAMODATT = True
                If Not MMain.CE.CalcolaEspressioniDettaglio(Dettaglio, MMain.Errore) Then
                    MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                End If
                ' Each splitter is recalculated from the current value of its CampoData field. The
                ' first failure exits the method, so the splitters after it are not recalculated.
                For Each RP As CLRipartitore In Dettaglio.Ripartitori
                    If Not RP.ValoreCambiato(Dettaglio.ElencoCampi(RP.CampoData), MMain.Errore) Then
                        MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                        Dettaglio.BLOCCAMODATT = False
                        Dettaglio.MODATT = True
                        Exit Sub
                    End If
                Next
                Dettaglio.BLOCCAMODATT = False
                Dettaglio.MODATT = True
            End If

        Catch ex As Exception
            ' Besides storing the code and message, the error is shown to the user whenever
            ' MMain.FM exists.
            If AggiornamentoAperto Then VistaGriglia.EndDataUpdate()
            MMain.Errore.CodiceErrore = "E123X"
            MMain.Errore.MessaggioErrore = ex.Message
            If Not IsNothing(MMain.FM) Then
                MMain.FM.VisualizzaErrore(ex.Message)
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Buttons are told apart by Tag: 1 raises the help event, 2 raises the video event, and 0
    ''' builds and shows the popup menu. Each menu item carries a string tag that PremoBottonePOP
    ''' handles.
    ''' </summary>
    Private Sub PannelloBottoni2_ButtonClick(sender As Object, e As DevExpress.XtraBars.Docking2010.ButtonEventArgs) Handles BottoniSecondari.ButtonClick
        If TypeOf (e.Button) Is DevExpress.XtraBars.Docking2010.WindowsUIButton Then
            'Verifica il tasto cliccato
            Dim WinB As DevExpress.XtraBars.Docking2010.WindowsUIButton
            WinB = CType(e.Button, DevExpress.XtraBars.Docking2010.WindowsUIButton)

            Select Case WinB.Tag
                Case 1
                    RaiseEvent PremutoGuida(Me)
                Case 2
                    RaiseEvent PremutoVideo(Me)
                Case 0 'bottone principale
                    ' The popup is reset first, so items from a previous opening are not shown
                    ' again.
                    MMain.FM.ResettaPopMenu()
                    Dim BaseMnuItem As BarItem
                    ' The Table submenu is offered only when a table definition exists. Its width
                    ' entry always proposes the other mode: "fixed" when the grid uses automatic
                    ' column width, "automatic" otherwise.
                    If Not IsNothing(_TabellaDB) Then
                        Dim s As New List(Of BarItem)
                        BaseMnuItem = MMain.FM.AggiungiVocePopMenu(MMain.NT.TR("SELECTCOLUMNS"), {"SCELTACOLONNE"}, My.Resources.Resources.table_header32, False)
                        AddHandler BaseMnuItem.ItemClick, AddressOf PremoBottonePOP
                        s.Add(BaseMnuItem)

                        If VistaGriglia.OptionsView.ColumnAutoWidth Then
                            BaseMnuItem = MMain.FM.AggiungiVocePopMenu(MMain.NT.TR("WIDTHCOLUMNFIX"), {"FISSA"}, My.Resources.Resources.split_cells32, False)
                            AddHandler BaseMnuItem.ItemClick, AddressOf PremoBottonePOP
                            s.Add(BaseMnuItem)
                        Else
                            BaseMnuItem = MMain.FM.AggiungiVocePopMenu(MMain.NT.TR("WIDTHCOLUMNAUTO"), {"AUTOMATICA"}, My.Resources.Resources.row32, False)
                            AddHandler BaseMnuItem.ItemClick, AddressOf PremoBottonePOP
                            s.Add(BaseMnuItem)
                        End If
                        MMain.FM.AggiungiMenuPopMenu(MMain.NT.TR("TABLE"), My.Resources.Resources.table32, s, True)
                    End If

                    ' Export is always offered for a grid without a table definition. With a
                    ' definition, it is offered only when NT.NPER grants the table's Editabile
                    ' value.
                    If Not IsNothing(_TabellaDB) Then
                        If MMain.NT.NPER(_TabellaDB.Editabile) Then
                            BaseMnuItem = MMain.FM.AggiungiVocePopMenu(MMain.NT.TR("EXPORT"), {"ESPORTA"}, My.Resources.Resources.export32, True)
                            AddHandler BaseMnuItem.ItemClick, AddressOf PremoBottonePOP
                        End If
                    Else
                        BaseMnuItem = MMain.FM.AggiungiVocePopMenu(MMain.NT.TR("EXPORT"), {"ESPORTA"}, My.Resources.Resources.export32, True)
                        AddHandler BaseMnuItem.ItemClick, AddressOf PremoBottonePOP
                    End If
                    BaseMnuItem = MMain.FM.AggiungiVocePopMenu(MMain.NT.TR("PRINTER"), {"STAMPAGRIGLIA"}, My.Resources.Resources.printer32, True)
                    AddHandler BaseMnuItem.ItemClick, AddressOf PremoBottonePOP
                    ' Copy and cut appear only for an editable detail. Paste also requires rows
                    ' already held in MMain.NT.RigheTabelleCopiate.
                    If Not IsNothing(Dettaglio) Then
                        If Dettaglio.Editabile = True Then
                            BaseMnuItem = MMain.FM.AggiungiVocePopMenu(MMain.NT.TR("COPY"), {"COPIARIGHETABELLA"}, My.Resources.Resources.copy2, True)
                            AddHandler BaseMnuItem.ItemClick, AddressOf PremoBottonePOP
                            BaseMnuItem = MMain.FM.AggiungiVocePopMenu(MMain.NT.TR("CUT"), {"TAGLIARIGHETABELLA"}, My.Resources.Resources.scissors32, True)
                            AddHandler BaseMnuItem.ItemClick, AddressOf PremoBottonePOP
                            If MMain.NT.RigheTabelleCopiate.Count > 0 Then
                                BaseMnuItem = MMain.FM.AggiungiVocePopMenu(MMain.NT.TR("PASTE"), {"INCOLLARIGHETABELLA"}, My.Resources.Resources.paste32, True)
                                AddHandler BaseMnuItem.ItemClick, AddressOf PremoBottonePOP
                            End If
                        End If
                    End If
                    ' The collected items are added to the popup, which then opens at the current
                    ' mouse position.
                    MMain.FM.PM.AddItems(MMain.FM.BottoniMenuPop.ToArray)
                    MMain.FM.PM.ShowPopup(MousePosition)
            End Select
        End If
    End Sub
End Class
