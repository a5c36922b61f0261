' Handles the actions of the table control's button panel and its popup menus: editing the focused
' record, reminders, copy, cut and paste, export, printing, column layout and moving rows. Popup
' items carry a Tag array that PremoBottonePOP reads: element 0 is the action key, element 1 is a
' payload and element 2 is the grid row the menu was built for. For several panel buttons, an
' entry in EventiEsterni replaces the built-in behaviour with an EventoBottonePremuto event.
' Moving rows rebuilds the DataTable rows and renumbers the "ind" column, flagging changed rows
' through "NN".
Imports System.ComponentModel
Imports DevExpress.Utils
Imports DevExpress.XtraEditors
Imports DevExpress.XtraBars
Imports DevExpress.XtraBars.Docking2010
Imports System.Windows.Forms
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.Utils.Menu
Imports DevExpress.XtraGrid.Views.Grid
Imports Newtonsoft.Json.Linq
Imports Newtonsoft.Json
Imports DevExpress.Utils.Serializing

Partial Class CTabella
    Inherits UserControl
    Implements IControlloCampo
    ''' <summary>
    ''' Shared click handler for popup items built by MenuPromemoria and by others. Each branch
    ''' shows Errore through FM and stops at the first failing step, so nothing after a failed save
    ''' or copy runs.
    ''' </summary>
    Public Sub PremoBottonePOP(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs)
        Dim TipoBottone = e.Item.Tag(0)
        If TipoBottone = "COPIARIGHETABELLA" Then
            ' The copy and cut branches differ only in the Boolean passed to CopiaRigheTabella,
            ' which is True for the cut action.
            If Not NT.CopiaRigheTabella(Me, False, Errore) Then
                FM.VisualizzaErrore(Errore.MessaggioErrore)
                Exit Sub
            End If
        ElseIf TipoBottone = "TAGLIARIGHETABELLA" Then
            If Not NT.CopiaRigheTabella(Me, True, Errore) Then
                FM.VisualizzaErrore(Errore.MessaggioErrore)
                Exit Sub
            End If
        ElseIf TipoBottone = "INCOLLARIGHETABELLA" Then
            If Not NT.IncollaRigheTabella(Me, Errore) Then
                FM.VisualizzaErrore(Errore.MessaggioErrore)
                Exit Sub
            End If
        ElseIf TipoBottone = "PROMEMORIA" Then
            ' For this action, Tag(1) is a row from so_notifications, added by MenuPromemoria, and
            ' it is turned into a CNotifica for the dialog to edit.
            Dim Riga As DataRow = e.Item.Tag(1)
            Dim F As New FPromemoria
            F.Tabella = Me
            Dim Notifica As CDati.CNotifica = DB.CreaCNotifica(Riga, Errore)
            If IsNothing(Notifica) = True Then
                FM.VisualizzaErrore(Errore.MessaggioErrore)
                Exit Sub
            End If
            F.Notifica = Notifica
            F.ShowDialog()
            ' Nothing is saved unless the dialog reports a correct reminder, so cancelling the
            ' dialog leaves the database untouched.
            If F.PromemoriaCorretto Then
                Dim RigaPadre As DataRow = e.Item.Tag(2)
                ' Title and description are rebuilt from the notification's templates against the
                ' parent row only when the control has a Dettaglio; otherwise the dialog's text is
                ' saved unchanged.
                If IsNothing(Dettaglio) = False Then
                    F.Notifica.Titolo = DB.CreaAbbinamenti(NT.Sistema, Me, RigaPadre, F.Notifica.TemplateTitolo)
                    F.Notifica.Descrizione = DB.CreaAbbinamenti(NT.Sistema, Me, RigaPadre, F.Notifica.TemplateDescrizione)
                End If
                If DB.SalvaNotifica(NT.Sistema, F.Notifica, Errore) = False Then
                    FM.VisualizzaErrore(Errore.MessaggioErrore)
                    Exit Sub
                End If
                ' After a successful save the notifications panel is reloaded so the new or edited
                ' reminder appears there.
                If IsNothing(FM) = False Then
                    If FM.CNotifiche1.Aggiorna(Errore) = False Then
                        FM.VisualizzaErrore(Errore.MessaggioErrore)
                        Exit Sub
                    End If
                End If

            End If
        ElseIf TipoBottone = "NUOVOP" Then
            Dim F As New FPromemoria
            F.TabellaPadre = _NomeTabella
            F.Dettaglio = Nothing
            F.Tabella = Me
            ' Tag(1) is Nothing for the plain "new reminder" item; for a template item it is a
            ' JObject whose CDATA, CTITLE and CDESC values prefill the dialog.
            If IsNothing(e.Item.Tag(1)) = False Then
                Dim T As JObject = e.Item.Tag(1)
                F.CapoData = T("CDATA").ToString
                F.Titolo = T("CTITLE").ToString
                F.Descrizione = T("CDESC").ToString
            End If
            F.ShowDialog()
            If F.PromemoriaCorretto Then
                Dim RigaPadre As DataRow = e.Item.Tag(2)
                If IsNothing(Dettaglio) = False Then
                    F.Notifica.Titolo = DB.CreaAbbinamenti(NT.Sistema, Me, RigaPadre, F.Notifica.TemplateTitolo)
                    F.Notifica.Descrizione = DB.CreaAbbinamenti(NT.Sistema, Me, RigaPadre, F.Notifica.TemplateDescrizione)
                End If
                If DB.SalvaNotifica(NT.Sistema, F.Notifica, Errore) = False Then
                    FM.VisualizzaErrore(Errore.MessaggioErrore)
                    Exit Sub
                End If
                If IsNothing(FM) = False Then
                    If FM.CNotifiche1.Aggiorna(Errore) = False Then
                        FM.VisualizzaErrore(Errore.MessaggioErrore)
                        Exit Sub
                    End If
                End If
            End If
        ElseIf TipoBottone = "ESPORTA" Then
            ' The export name comes from the detail's label first and falls back to the table
            ' label; if both are missing it stays empty.
            Dim Nome As String = ""
            If IsNothing(Dettaglio) = False Then
                Nome = Dettaglio.Etichetta
            End If
            If Nome = "" And IsNothing(_TabellaDB) = False Then
                Nome = _TabellaDB.EtichettaTabella
            End If
            If NT.EsportaGriglia(Griglia, Errore, Nome) = False Then
                FM.VisualizzaErrore(Errore.MessaggioErrore)
                Exit Sub
            Else
                FM.VisualizzaConferma(NT.TR("EXPORTDATACOMPLETE"))
            End If
        ElseIf TipoBottone = "STAMPAGRIGLIA" Then
            VistaGriglia.OptionsPrint.UsePrintStyles = True
            ' Prints the grid in landscape with equal 38-unit margins on all sides;
            ' System.Drawing.Printing margins are in hundredths of an inch.
            Dim Link As New DevExpress.XtraPrinting.PrintableComponentLink(New DevExpress.XtraPrinting.PrintingSystem())
            Link.Margins = New Printing.Margins(38, 38, 38, 38)
            Link.Landscape = True
            Link.Component = Griglia
            Link.Margins.Right = 38
            Link.Margins.Left = 38
            Link.Margins.Top = 38
            Link.Margins.Bottom = 38
            Link.CreateDocument(True)
            Link.ShowPreview(Griglia.LookAndFeel)
        ElseIf TipoBottone = "SCELTACOLONNE" Then
            VistaGriglia.ColumnsCustomization()
        ElseIf TipoBottone = "FISSA" Then
            ' Fixed column widths are persisted as AW = 0 and automatic widths as AW = 1 in the
            ' table parameters, so the choice is stored through SalvaParametriTabella.
            VistaGriglia.OptionsView.ColumnAutoWidth = False
            ' Creates the parameter dictionary on first use and adds the key, so the indexer
            ' assignment below only ever overwrites an existing entry.
            If IsNothing(_TabellaDB.Parametri) Then _TabellaDB.Parametri = New Dictionary(Of String, Object)
            If _TabellaDB.Parametri.ContainsKey("AW") = False Then
                _TabellaDB.Parametri.Add("AW", 0)
            End If
            _TabellaDB.Parametri("AW") = 0
            If DB.SalvaParametriTabella(_NomeTabella, _TabellaDB.Parametri, NT.Sistema, Errore) = False Then
                FM.VisualizzaErrore(Errore.MessaggioErrore)
                Exit Sub
            End If
        ElseIf TipoBottone = "AUTOMATICA" Then
            VistaGriglia.OptionsView.ColumnAutoWidth = True
            If IsNothing(_TabellaDB.Parametri) Then _TabellaDB.Parametri = New Dictionary(Of String, Object)
            If _TabellaDB.Parametri.ContainsKey("AW") = False Then
                _TabellaDB.Parametri.Add("AW", 0)
            End If
            _TabellaDB.Parametri("AW") = 1
            If DB.SalvaParametriTabella(_NomeTabella, _TabellaDB.Parametri, NT.Sistema, Errore) = False Then
                FM.VisualizzaErrore(Errore.MessaggioErrore)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Builds the reminder popup for the focused row. If there are no templates it shows a single
    ''' "new reminder" item; otherwise it shows a submenu holding the plain item followed by one
    ''' item per template, labelled by its DES value. Existing reminders for the row are appended
    ''' after that.
    ''' </summary>
    Public Sub MenuPromemoria()
        Dim Riga As DataRow = VistaGriglia.GetDataRow(VistaGriglia.FocusedRowHandle)
        If IsNothing(Riga) Then
            FM.VisualizzaErrore(NT.TR("POSROWVALID"))
            Exit Sub
        End If
        ' Rows whose gguid is empty or exactly 6 characters long are rejected with the
        ' SAVEROWREMINDER message before any menu is built.
        If (Riga("gguid") = "") Or (Len(Riga("gguid")) = 6) Then
            FM.VisualizzaErrore(NT.TR("SAVEROWREMINDER"))
            Exit Sub
        End If
        FM.ResettaPopMenu()
        Dim VoceMenu As BarItem
        If TemplatePromemoria.Count = 0 Then
            VoceMenu = FM.AggiungiVocePopMenu(NT.TR("NEWREMINDER"), {"NUOVOP", Nothing, Riga}, My.Resources.Resources.push_pin, True)
            AddHandler VoceMenu.ItemClick, AddressOf PremoBottonePOP
        Else
            Dim VoceMenuSublist = New List(Of DevExpress.XtraBars.BarItem)
            VoceMenu = FM.AggiungiVocePopMenu(NT.TR("NEWREMINDER"), {"NUOVOP", Nothing, Riga}, My.Resources.Resources.push_pin, False)
            AddHandler VoceMenu.ItemClick, AddressOf PremoBottonePOP
            VoceMenuSublist.Add(VoceMenu)
            For Each J As JObject In TemplatePromemoria
                VoceMenu = FM.AggiungiVocePopMenu(J("DES").ToString, {"NUOVOP", J, Riga}, My.Resources.Resources.push_pin, False)
                AddHandler VoceMenu.ItemClick, AddressOf PremoBottonePOP
                VoceMenuSublist.Add(VoceMenu)
            Next
            FM.AggiungiMenuPopMenu(NT.TR("REMINDER"), My.Resources.Resources.push_pin2, VoceMenuSublist, True)
        End If
        ' Lists this table's non-deleted notifications (eli = 0) linked to the row's gguid, newest
        ' noticedate first; single quotes are doubled so both values stay inside their SQL string
        ' literals.
        Dim TabNotifiche As DataTable = NT.Sistema.Tabella("SELECT * FROM so_notifications WHERE tap='" & Replace(_NomeTabella, "'", "''") & "' AND gguidp='" & Replace(Convert.ToString(Riga("gguid")), "'", "''") & "' AND eli = 0 ORDER by noticedate DESC")
        For Each RigaTabella As DataRow In TabNotifiche.Rows
            VoceMenu = FM.AggiungiVocePopMenu(RigaTabella("notificationtitle"), {"PROMEMORIA", RigaTabella, Riga}, My.Resources.Resources.bell32, True)
            AddHandler VoceMenu.ItemClick, AddressOf PremoBottonePOP
        Next
        ' The items collected by FM for this menu are added to FM's popup, which then opens at the
        ' mouse position.
        FM.PM.AddItems(FM.BottoniMenuPop.ToArray)
        FM.PM.ShowPopup(MousePosition)
    End Sub
    ''' <summary>
    ''' Opens the focused row in a modal FDettaglioA that hosts a CDettaglioMobile filling the form.
    ''' Rows with an empty or 6-character gguid open with an empty _GGUID. When the detail was saved
    ''' with a non-empty GGUID, the record is read back and copied into the grid row. Any exception
    ''' is shown as a message instead of propagating.
    ''' </summary>
    Private Sub EditaRecord()
        Try
            Dim RigaDaEditare As DataRow = VistaGriglia.GetDataRow(VistaGriglia.FocusedRowHandle)
            If IsNothing(TabellaDB) Then Exit Sub
            If IsNothing(RigaDaEditare) Then
                FM.VisualizzaErrore(NT.TR("POSROWVALID"))
                Exit Sub
            End If
            Dim D As New CDettaglioMobile
            Dim F As New FDettaglioA(TabellaDB.NomeTabella)
            F.Controls.Add(D)
            D.Aggancio = DockStyle.Fill
            D.FORMD = F
            D.TabellaDB = TabellaDB
            D.AggiornaAnagrafiche = False
            If (RigaDaEditare("gguid") = "") Or (Len(RigaDaEditare("gguid")) = 6) Then
                D._GGUID = ""
            Else
                D._GGUID = RigaDaEditare("gguid")
            End If
            ' The detail is loaded from the grid row before the dialog opens, so the editor starts
            ' from the row's current values.
            DB.CaricaDettaglio(NT.Sistema, D, RigaDaEditare, Errore)
            F.ShowDialog()
            If (D.GGUID <> "") And (D.Salvato = True) Then
                VistaGriglia.BeginDataUpdate()
                Try
                ' Copies every column returned by SELECT * into the grid row by name, so each
                ' returned column must also exist in the grid's table; a missing one throws and
                ' reaches the outer Catch. The Finally block always resumes grid updates.
                Dim TabD As DataTable = NT.Sistema.Tabella("SELECT * FROM " & TabellaDB.NomeTabella & " WHERE gguid='" & Replace(D.GGUID, "'", "''") & "'")
                If TabD.Rows.Count > 0 Then
                    For Each C As DataColumn In TabD.Columns
                        RigaDaEditare(C.ColumnName) = TabD.Rows(0)(C.ColumnName)
                    Next
                    ' "NN" is set only when the grid's table has that column; it marks the row as
                    ' changed, just as RiallineaIndiciTabella does.
                    If RigaDaEditare.Table.Columns.Contains("NN") Then
                        RigaDaEditare("NN") = True
                    End If
                End If
                Finally
                    VistaGriglia.EndDataUpdate()
                End Try
                ' Expressions are recalculated only after the copied values are in the grid, so
                ' they see the saved record.
                ForzaRicalcoloEspressioni(Errore)
            End If
            F.Dispose()
        Catch ex As Exception
            FM.VisualizzaErrore(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The button's Tag is parsed with Val into a TipoBottone value. An unknown value falls to Case
    ''' Else, which finds the button in BottoniSpeciali by equality and raises the event with its
    ''' key.
    ''' </summary>
    Private Sub PannelloBottoni_ButtonClick(sender As Object, e As ButtonEventArgs) Handles PannelloBottoni.ButtonClick
        If TypeOf (e.Button) Is WindowsUIButton Then
            Dim BM As WindowsUIButton = e.Button
            Dim IndiceBottone As Integer = Val(BM.Tag)
            Select Case IndiceBottone
                Case TipoBottone.DettaglioRecord
                    EditaRecord()
                Case TipoBottone.Promemoria
                    MenuPromemoria()
                Case TipoBottone.Tools
                    NT.PulsanteToolsTabella(Me)
                Case TipoBottone.Script
                    ' For Script, SelezionaTutto, Aggiungi, Elimina, Giu and Su, listing the
                    ' button in EventiEsterni lets the host handle it through EventoBottonePremuto
                    ' with a fixed key string instead of the built-in action.
                    If EventiEsterni.Contains(TipoBottone.Script) Then
                        RaiseEvent EventoBottonePremuto(sender, e, "SCRIPT")
                    Else
                        NT.PulsanteScriptTabella(Me)
                    End If
                Case TipoBottone.Commenti
                    NT.PulsanteCommentiTabella(Me)
                Case TipoBottone.Modificatori
                    NT.PulsanteModificatoriTabella(Me)
                Case TipoBottone.SelezionaTutto
                    If EventiEsterni.Contains(TipoBottone.SelezionaTutto) Then
                        RaiseEvent EventoBottonePremuto(sender, e, "SELEZIONATUTTO")
                    Else
                        VistaGriglia.SelectAll()
                    End If
                Case TipoBottone.Aggiungi
                    If EventiEsterni.Contains(TipoBottone.Aggiungi) Then
                        RaiseEvent EventoBottonePremuto(sender, e, "AGGIUNGI")
                    Else
                        ' After the new row is added, focus moves to the grid's last row.
                        AggiungiRiga(True)
                        VistaGriglia.MoveLast()
                    End If
                Case TipoBottone.Elimina
                    If EventiEsterni.Contains(TipoBottone.Elimina) Then
                        RaiseEvent EventoBottonePremuto(sender, e, "ELIMINA")
                    Else
                        EliminaRighe()
                    End If
                Case TipoBottone.Giu
                    If EventiEsterni.Contains(TipoBottone.Giu) Then
                        RaiseEvent EventoBottonePremuto(sender, e, "GIU")
                    Else
                        SpostaRigheSelezionate(1)
                    End If
                Case TipoBottone.Su
                    If EventiEsterni.Contains(TipoBottone.Su) Then
                        RaiseEvent EventoBottonePremuto(sender, e, "SU")
                    Else
                        SpostaRigheSelezionate(-1)
                    End If
                Case Else
                    ' The keys are copied into a list first, so a handler that changes
                    ' BottoniSpeciali during the event cannot break the enumeration.
                    Dim Lista = New List(Of String)(BottoniSpeciali.Keys)
                    For Each Chiave As String In Lista
                        If BottoniSpeciali(Chiave).Equals(BM) Then
                            RaiseEvent EventoBottonePremuto(sender, e, Chiave)
                        End If
                    Next
            End Select
        End If
    End Sub
    ''' <summary>
    ''' Moves every selected row by Passo positions (+1 down, -1 up). Closing and posting the editor
    ''' first commits any pending cell edit, so the values copied from each row are current.
    ''' </summary>
    Public Sub SpostaRigheSelezionate(Passo As Integer)
        VistaGriglia.CloseEditor()
        VistaGriglia.PostEditor()
        Dim SR() As Integer = VistaGriglia.GetSelectedRows
        If SR.Count = 0 Then Exit Sub
        Array.Sort(SR)
        ' Moving down processes the lowest row first. With rows 2 and 3 selected it moves 3→4 and
        ' then 2→3; in ascending order, the row moved to 3 would then be moved again.
        If Passo > 0 Then Array.Reverse(SR)
        Dim MaxInd As Integer = VistaGriglia.RowCount - 1
        Dim IndiceVettore As Integer = 0
        ' Slot 0 of this array is never filled; real moves start at index 1, which is why the
        ' loops below begin at 1.
        Dim ListaSpostamenti(0) As SpostaRighe
        Dim Ok As Boolean
        For N = 0 To UBound(SR)
            Ok = True
            ' A move that would leave the range 0..RowCount-1 is skipped. With rows 0 and 1
            ' selected and Passo -1, only row 1 moves, to index 0.
            If SR(N) + Passo < 0 Then Ok = False
            If SR(N) + Passo > MaxInd Then Ok = False
            If Ok Then
                IndiceVettore = UBound(ListaSpostamenti) + 1
                ReDim Preserve ListaSpostamenti(IndiceVettore)
                ListaSpostamenti(IndiceVettore).IndiceRigaPartenza = SR(N)
                ListaSpostamenti(IndiceVettore).IndiceRigaArrivo = SR(N) + Passo
            End If
        Next N
        ' 100000 acts as a "no move recorded" marker while the smallest destination index is
        ' tracked for refocusing.
        Dim IndInizio As Integer = 100000
        VistaGriglia.BeginDataUpdate()
        Dim TabellaDest As DataTable = Griglia.DataSource
        For N = 1 To UBound(ListaSpostamenti)
            If ListaSpostamenti(N).IndiceRigaArrivo < IndInizio Then IndInizio = ListaSpostamenti(N).IndiceRigaArrivo
            ' Each move copies the row's values into a new row, removes the original and inserts
            ' the copy at the destination index. View row indices are used directly as positions
            ' in the DataTable's Rows.
            Dim RigaOriginePrimaria As DataRow = VistaGriglia.GetDataRow(ListaSpostamenti(N).IndiceRigaPartenza)
            Dim NRPrimaria As DataRow = TabellaDest.NewRow
            NRPrimaria.ItemArray = RigaOriginePrimaria.ItemArray
            'Cerchi righe infante
            Dim ListaRigheInfanteOrigine() As DataRow = RigaOriginePrimaria.GetChildRows("Servizi Associati")
            Dim ListaRigheInfanteDestinazione(0) As DataRow
            For Y = 0 To UBound(ListaRigheInfanteOrigine)
                IndiceVettore = UBound(ListaRigheInfanteDestinazione) + 1
                ReDim Preserve ListaRigheInfanteDestinazione(IndiceVettore)
                ListaRigheInfanteDestinazione(IndiceVettore) = ListaRigheInfanteOrigine(Y).Table.NewRow
                ListaRigheInfanteDestinazione(IndiceVettore).ItemArray = ListaRigheInfanteOrigine(Y).ItemArray
            Next
            TabellaDest.Rows.Remove(RigaOriginePrimaria)
            TabellaDest.Rows.InsertAt(NRPrimaria, ListaSpostamenti(N).IndiceRigaArrivo)
            For Y = 1 To UBound(ListaRigheInfanteDestinazione)
                ListaRigheInfanteDestinazione(Y).Table.Rows.Add(ListaRigheInfanteDestinazione(Y))
            Next
        Next N
        ' Renumbering must follow the moves so that "ind" matches the new physical order before
        ' the grid refreshes.
        RiallineaIndiciTabella(TabellaDest)
        VistaGriglia.EndDataUpdate()
        ' Selection is rebuilt only if at least one row moved: focus goes to the topmost
        ' destination, and every destination row is selected.
        If IndInizio <> 100000 Then
            VistaGriglia.ClearSelection()
            VistaGriglia.FocusedRowHandle = IndInizio
            VistaGriglia.SelectRow(IndInizio)
            For N = 1 To UBound(ListaSpostamenti)
                VistaGriglia.SelectRow(ListaSpostamenti(N).IndiceRigaArrivo)
            Next
        End If
        ' The event is raised even if every move was skipped as out of range; only an empty
        ' selection returns earlier.
        RaiseEvent RiordinoRighe(Me)
    End Sub
    ''' <summary>
    ''' Numbers the non-deleted rows 1..n in "ind" following table order. Any row whose value
    ''' changes gets "NN" = True, and MODATT on the detail is set if anything changed. For example,
    ''' ind values 1,3,2 become 1,2,3, and only the last two rows are flagged.
    ''' </summary>
    Private Sub RiallineaIndiciTabella(ByRef Tabella As DataTable)
        Dim ind As Integer = 0
        Dim Modificato As Boolean = False
        For Each r As DataRow In Tabella.Rows
            If r.RowState <> DataRowState.Deleted Then
                ind += 1
                If r("ind") <> ind Then
                    r("NN") = True
                    Modificato = True
                End If
                r("ind") = ind
            End If
        Next
        If Modificato And IsNothing(Dettaglio) = False Then
            Dettaglio.MODATT = True
        End If
    End Sub

    ''' <summary>
    ''' True turns off the highlighting of the focused row and focused cell in the grid, and False
    ''' turns it back on.
    ''' </summary>
    Public Property DisattivaSelezione As Boolean
        Get
            Return _DisattivaSelezione
        End Get
        Set(value As Boolean)
            _DisattivaSelezione = value
            VistaGriglia.OptionsSelection.EnableAppearanceFocusedRow = Not value
            VistaGriglia.OptionsSelection.EnableAppearanceFocusedCell = Not value
        End Set
    End Property
End Class
