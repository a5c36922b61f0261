' Edits named value lists: the first grid holds the so_lists rows, and the second grid shows the
' values and colours of whichever list is focused. Each list keeps its entries as a JSON array in
' the listvalue column. RigaElencoAttuale remembers which list row the second grid belongs to.
' Before focus moves, before saving and before exporting, the second grid is serialised back into
' that row. CaricaElenchi must fill the grids first. Salva then validates names and writes
' so_lists. The export button wraps the focused list into a package file.
Imports DevExpress.XtraBars.Docking2010
Imports DevExpress.XtraEditors
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraTab
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

Friend Class CEditorElenchi
    Implements IOpzioni
    ''' <summary>
    ''' Reports pending changes when either grid is flagged as modified.
    ''' </summary>
    Public ReadOnly Property MODATT As Boolean Implements IOpzioni.MODATT
        Get
            If CTabella5.MODATT Or CTabella4.MODATT Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property
    ''' <summary>
    ''' Cleared only once CaricaElenchi reaches its end, so a failed load is retried on the next
    ''' call.
    ''' </summary>
    Public PrimoCaricamento As Boolean = True
    ''' <summary>
    ''' The so_lists row whose values the second grid is showing; Nothing when no list is focused or
    ''' after its row was removed.
    ''' </summary>
    Private RigaElencoAttuale As System.Data.DataRow = Nothing

    ''' <summary>
    ''' Column moving, resizing, filtering and sorting are turned off, so row order changes only
    ''' through the two sort buttons. That row order is the order written into the JSON.
    ''' </summary>
    Public Sub New()
        ' Chiamata richiesta dalla finestra di progettazione.
        InitializeComponent()
        ' Aggiungere le eventuali istruzioni di inizializzazione dopo la chiamata InitializeComponent().
        CTabella4.VisualizzaBottoniSettaggi = False
        CTabella5.VisualizzaBottoniSettaggi = False
        CTabella4.VistaGriglia.OptionsCustomization.AllowColumnMoving = False
        CTabella4.VistaGriglia.OptionsCustomization.AllowColumnResizing = False
        CTabella4.VistaGriglia.OptionsCustomization.AllowFilter = False
        CTabella4.VistaGriglia.OptionsCustomization.AllowSort = False
        CTabella4(CTabella.TipoBottone.Elimina) = True
        CTabella5.VistaGriglia.OptionsCustomization.AllowColumnMoving = False
        CTabella5.VistaGriglia.OptionsCustomization.AllowColumnResizing = False
        CTabella5.VistaGriglia.OptionsCustomization.AllowFilter = False
        CTabella5.VistaGriglia.OptionsCustomization.AllowSort = False
        ' These add the verbs ORDASC and ORDDES handled in CTabella5_EventoBottonePremuto.
        CTabella5.AggiungiBottone(MMain.NT.TR("ORDERASC"), "ORDASC", My.Resources.Resources.sort_az16)
        CTabella5.AggiungiBottone(MMain.NT.TR("ORDERDESC"), "ORDDES", My.Resources.Resources.sort_za16)

        Me.BackColor = MMain.NT.ColoreSfondo
        Me.TableLayoutPanel2.BackColor = MMain.NT.ColoreSfondo

        CTabella4.Sfondo = MMain.NT.ColoreSfondo
        CTabella5.Sfondo = MMain.NT.ColoreSfondo

    End Sub

    ''' <summary>
    ''' Rejects the save if any non-deleted list has an empty name or shares its name with another
    ''' non-deleted list. It then flushes the focused list's values into its row and saves the
    ''' table. Finally it refreshes any open CAnagrafica page whose colour list is one of the saved
    ''' rows.
    ''' </summary>
    Public Function Salva(ByRef errore As CPocketSell.CErrore) As Boolean Implements IOpzioni.Salva
        CTabella4.VistaGriglia.CloseEditor()
        CTabella4.VistaGriglia.PostEditor()
        Dim Tabella As DataTable = CTabella4.Griglia.DataSource

        'Cerco se ci sono 2 liste con gli stessi nomi
        For Each Riga1 As DataRow In Tabella.Rows
            If Riga1.RowState <> DataRowState.Deleted Then
                If Riga1("listname") = "" Then
                    errore.MessaggioErrore = MMain.NT.TR("NOLISTMUSTNAME")
                    Return False
                Else
                    For Each Riga2 As DataRow In Tabella.Rows
                        ' Equals is reference equality on DataRow, so the row is skipped only when
                        ' compared with itself.
                        If Riga2.RowState <> DataRowState.Deleted AndAlso Not Riga1.Equals(Riga2) Then
                            If Riga1("listname") = Riga2("listname") Then
                                errore.MessaggioErrore = MMain.NT.TR("NO2LISTSAMENAME")
                                Return False
                            End If
                        End If
                    Next
                End If
            End If
        Next

        errore.Reset()

        Try

            ' Without this, edits in the second grid that were made since the last focus change
            ' would not reach listvalue and would be lost on save.
            RecuperaValoriElencoAttuale()

            CTabella4.VistaGriglia.CloseEditor()
            CTabella4.VistaGriglia.PostEditor()

            ' SalvaTabella receives the grid object, and the table name is set on it just before
            ' the call.
            CTabella4._NomeTabella = "so_lists"

            If Not MMain.DB.SalvaTabella(MMain.NT.Sistema, CTabella4, "", "", "", 0, True, errore) Then
                Return False
            Else

                ' Only tabs whose first control implements IPagina and is a CAnagrafica are
                ' considered.
                For Each pagT As XtraTabPage In MMain.FM.ContenitoreTAB.TabPages
                    If pagT.Controls.Count > 0 AndAlso TypeOf pagT.Controls.Item(0) Is IPagina Then
                        ' ci sono pagine. controllo ogni tabella
                        Dim pagina As IPagina = pagT.Controls.Item(0)
                        If TypeOf pagina Is CAnagrafica Then
                            ' se ho un elenco di tabelle, le refresho tutte
                            For Each RigaTab As DataRow In CTabella4.TabellaDati.Rows
                                If CType(pagina, CAnagrafica).CTabella1.GGUIDListaColori = RigaTab("gguid") Then
                                    ' Assigning TabellaDB its own value makes its setter run again
                                    ' before the view is refreshed.
                                    DirectCast(pagina, CAnagrafica).CTabella1.TabellaDB = DirectCast(pagina, CAnagrafica).CTabella1.TabellaDB
                                    DirectCast(pagina, CAnagrafica).CTabella1.VistaGriglia.RefreshData()
                                End If
                            Next

                        End If
                    End If
                Next

            End If

            CTabella5.MODATT = False

        Catch ex As Exception
            errore.CodiceErrore = "E199"
            errore.MessaggioErrore = ex.Message
            Return False
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Serialises the second grid's non-deleted rows, in table order, into the current list row. A
    ''' current row that is deleted or detached is only forgotten.
    ''' </summary>
    Private Sub RecuperaValoriElencoAttuale()
        If Not IsNothing(RigaElencoAttuale) Then

            If RigaElencoAttuale.RowState = DataRowState.Deleted Or RigaElencoAttuale.RowState = DataRowState.Detached Then
                RigaElencoAttuale = Nothing
            Else

                Dim ElencoValori = New Generic.List(Of Object)()
                CTabella5.VistaGriglia.CloseEditor()
                CTabella5.VistaGriglia.PostEditor()

                Dim Tabella As DataTable = CTabella5.Griglia.DataSource
                For Each Riga1 As DataRow In Tabella.Rows
                    If Riga1.RowState <> DataRowState.Deleted Then

                        Dim d As New Generic.Dictionary(Of String, Object)
                        d.Add("v", Riga1("valore"))
                        d.Add("c", Riga1("colore"))
                        ElencoValori.Add(d)
                    End If
                Next


                ' For example, rows ("Red", 255) and ("Blue", 16711680) give
                ' [{"v":"Red","c":255},{"v":"Blue","c":16711680}].
                Dim ls As String = JsonConvert.SerializeObject(ElencoValori)

                ' The NN column is set only when the JSON text actually changed, so refocusing an
                ' untouched list leaves that column as it was.
                If RigaElencoAttuale("listvalue") <> ls Then
                    RigaElencoAttuale("listvalue") = ls
                    RigaElencoAttuale("NN") = True
                End If

            End If

        End If
    End Sub

    ''' <summary>
    ''' Loads a list row into the second grid. A null row is ignored. The outgoing list's values are
    ''' saved into their own row before RigaElencoAttuale is switched.
    ''' </summary>
    Private Sub FocusRiga(ByVal Riga As DataRow)
        If Not IsNothing(Riga) Then

            RecuperaValoriElencoAttuale()
            Dim TabellaCarrello As New DataTable
            Dim Colonna As DataColumn = New DataColumn

            Colonna.ColumnName = "valore"
            Colonna.DataType = Type.GetType("System.String")
            TabellaCarrello.Columns.Add(Colonna)

            Colonna = New DataColumn
            Colonna.ColumnName = "colore"
            Colonna.DataType = Type.GetType("System.Int32")
            TabellaCarrello.Columns.Add(Colonna)

            ' CreaColonneBase supplies the other columns written below (gguid, ind, NN, CC); only
            ' valore and colore are defined here.
            MMain.DB.CreaColonneBase(TabellaCarrello)

            ' A JSON null gives Nothing, and then the grid gets an empty table. Each entry is read
            ' as an object with v and c keys.
            Dim ElencoValori As Generic.List(Of Object) = JsonConvert.DeserializeObject(Of Generic.List(Of Object))(Riga("listvalue"))
            If Not IsNothing(ElencoValori) Then
                Dim ind As Integer = 1
                For Each Valore As JObject In ElencoValori
                    Dim RigaCarrello As DataRow = TabellaCarrello.NewRow

                    RigaCarrello("gguid") = MMain.DB.GGUIDCORTO
                    RigaCarrello("valore") = Valore("v").ToString
                    RigaCarrello("colore") = Valore("c").ToObject(Of Integer)
                    ' ind numbers entries from 1 in stored order, so three values get 1, 2 and 3.
                    RigaCarrello("ind") = ind
                    RigaCarrello("NN") = False
                    RigaCarrello("CC") = 0
                    ind = ind + 1

                    TabellaCarrello.Rows.Add(RigaCarrello)
                Next
            End If
            CTabella5.TabellaDati = TabellaCarrello
            ' The value column's caption shows the list name, and CTabella4_ValoriCambiati keeps
            ' it in step when the name is edited.
            CTabella5.VistaGriglia.Columns(0).Caption = Riga("listname")
            RigaElencoAttuale = Riga
        End If
    End Sub

    Private Sub CTabella4_CambioFocusRiga(ByVal Sender As CTabella, ByVal Riga As DataRow) Handles CTabella4.CambioFocusRiga
        FocusRiga(Riga)
    End Sub

    ''' <summary>
    ''' Adds the single list-name column to the first grid and the value and colour columns to the
    ''' second. If a column cannot be created, it returns False with errore filled by
    ''' AggiungiColonnaGriglia, and PrimoCaricamento stays True.
    ''' </summary>
    Public Function CaricaElenchi(ByRef errore As CPocketSell.CErrore) As Boolean
        ' Only the first successful call loads the lists; later calls return True at once.
        If Not PrimoCaricamento Then
            Return True
        End If
        Try
            CTabella4.VistaGriglia.Columns.Clear()
            CTabella5.VistaGriglia.Columns.Clear()

            If CTabella4.VistaGriglia.Columns.Count = 0 Then
                CTabella4.VisualizzaBottone(CTabella.TipoBottone.Giu) = False
                CTabella4.VisualizzaBottone(CTabella.TipoBottone.Su) = False
                CTabella4.SelezioneMultipla = False
                Dim C As GridColumn = MMain.DB.AggiungiColonnaGriglia(MMain.NT.Sistema, CTabella4.VistaGriglia, CTabella4, New CDati.CCampo(CDati.TipoCampo.Testo, "listname", MMain.NT.TR("LIST"), 50, MMain.NT.ColoreTestoColonna, MMain.NT.ColoreSfondoColonna), True, errore, False)
                If IsNothing(C) Then Return False
                C.OptionsColumn.FixedWidth = True
            End If
            If CTabella5.VistaGriglia.Columns.Count = 0 Then
                CTabella5.SelezioneMultipla = False
                CTabella5.VisualizzaBottoniSettaggi = True
                CTabella5.VisualizzaBottoneTabella = True
                CTabella5.VisualizzaBottoneGuida = True
                CTabella5.AggiungiBottone(MMain.NT.TR("EXPORT"), "ESPORTA", My.Resources.Resources.esporta16)
                Dim C As GridColumn = MMain.DB.AggiungiColonnaGriglia(MMain.NT.Sistema, CTabella5.VistaGriglia, CTabella5, New CDati.CCampo(CDati.TipoCampo.Testo, "valore", MMain.NT.TR("VALUE"), 50, MMain.NT.ColoreTestoColonna, MMain.NT.ColoreSfondoColonna), True, errore, False)
                If IsNothing(C) Then Return False
                C.ToolTip = ""
                C = MMain.DB.AggiungiColonnaGriglia(MMain.NT.Sistema, CTabella5.VistaGriglia, CTabella5, New CDati.CCampo(CDati.TipoCampo.Colore, "colore", MMain.NT.TR("COLOR"), 150, MMain.NT.ColoreTestoColonna, MMain.NT.ColoreSfondoColonna), True, errore, False)
                If IsNothing(C) Then Return False
                C.OptionsColumn.FixedWidth = True
                C.ToolTip = ""
            End If

            ' Lists are shown sorted by name.
            Dim TabellaCarrello As DataTable = MMain.NT.Sistema.Tabella("SELECT * FROM so_lists ORDER BY listname")

            CTabella4.TabellaDati = TabellaCarrello
            PrimoCaricamento = False
        Catch ex As Exception
            errore.CodiceErrore = "E200"
            errore.MessaggioErrore = ex.Message
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Runs on any edit in the first grid and copies that row's name into the caption of the second
    ''' grid's first column.
    ''' </summary>
    Private Sub CTabella4_ValoriCambiati(Tabella As CTabella, Campo As CDati.CCampoControllo, Riga As DataRow, CalcolaEspressioni As Boolean) Handles CTabella4.CambioValoriTabella
        CTabella5.VistaGriglia.Columns(0).Caption = Riga("listname")

    End Sub

    ''' <summary>
    ''' The values grid is emptied so it shows nothing once its list row is gone.
    ''' </summary>
    Private Sub CTabella4_RigaEliminata(Tabella As CTabella, Riga As DataRow) Handles CTabella4.RigaEliminata
        RigaElencoAttuale = Nothing
        CTabella5.TabellaDati.Clear()
    End Sub

    ''' <summary>
    ''' The ELIMINA verb refuses to delete a list while any so_fields row with fieldtype 12 names it
    ''' in the glist entry of its param.
    ''' </summary>
    Private Sub CTabella4_EventoBottonePremuto(sender As Object, e As ButtonEventArgs, Verbo As String) Handles CTabella4.EventoBottonePremuto
        Select Case Verbo
            Case "ELIMINA"
                CTabella4.VistaGriglia.CloseEditor()
                CTabella4.VistaGriglia.PostEditor()
                Dim RigaElenco As DataRow = CTabella4.VistaGriglia.GetDataRow(CTabella4.VistaGriglia.FocusedRowHandle)
                If IsNothing(RigaElenco) Then
                    MMain.FM.VisualizzaErrore(MMain.NT.TR("SELECTLISTTODELETE"))
                    Exit Sub
                End If


                ' Each param is turned into a dictionary; rows whose param gives Nothing or has no
                ' glist key are ignored.
                Dim tab1 As DataTable = MMain.NT.Sistema.Tabella("SELECT param FROM so_fields WHERE fieldtype=12")

                For Each Riga As DataRow In tab1.Rows
                    Dim Parametri As Generic.Dictionary(Of String, Object) = MMain.NT.ConvertiInDizionario(Riga("param"))
                    If Not IsNothing(Parametri) AndAlso Parametri.ContainsKey("glist") AndAlso Parametri("glist") = RigaElenco("gguid") Then
                        MMain.FM.VisualizzaErrore(MMain.NT.TR("IMPODELETELISTINSFIELD"))
                        Exit Sub
                    End If
                Next


                CTabella4.VistaGriglia.BeginDataUpdate()

                Dim Tabella As DataTable = CTabella4.Griglia.DataSource
                Dim RigaNew As DataRow = Tabella.NewRow
                ' Rows.Remove detaches the original row. A copy of its values is therefore queued
                ' in RigheEliminate for the later save to act on.
                RigaNew.ItemArray = RigaElenco.ItemArray
                CTabella4.RigheEliminate.Add(RigaNew)
                Tabella.Rows.Remove(RigaElenco)
                CTabella4.VistaGriglia.EndDataUpdate()
                RigaElencoAttuale = Nothing

                ' After removal the grid's focus moves to another row, if there is one. That row
                ' is then loaded, or the values grid is cleared when none is left.
                Dim r As DataRow = CTabella4.VistaGriglia.GetDataRow(CTabella4.VistaGriglia.FocusedRowHandle)
                If Not IsNothing(r) Then
                    FocusRiga(r)
                Else
                    CTabella5.VistaGriglia.BeginDataUpdate()
                    CTabella5.TabellaDati = Nothing
                    CTabella5.VistaGriglia.EndDataUpdate()
                End If
                CTabella4.MODATT = True
        End Select
    End Sub

    Private Sub CTabella5_PremutoGuida(sender As Object) Handles CTabella5.PremutoGuida
        ' sostituita vecchia guida html
        If Not MMain.NT.LinkRedirect("list", MMain.Errore) Then
            MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
        End If
    End Sub

    ''' <summary>
    ''' Handles the sort and export buttons of the values grid. Any exception is shown to the user
    ''' with code E900A.
    ''' </summary>
    Private Sub CTabella5_EventoBottonePremuto(sender As Object, e As ButtonEventArgs, Verbo As String) Handles CTabella5.EventoBottonePremuto
        MMain.Errore.Reset()
        Try
            Select Case Verbo

                Case "ORDASC"
                    ' ToTable copies the rows in sorted order into a new table. The stored order,
                    ' and so the JSON written later, follows the sort.
                    Dim dv = CTabella5.TabellaDati.DefaultView
                    dv.Sort = "valore"
                    CTabella5.TabellaDati = dv.ToTable

                Case "ORDDES"
                    Dim dv = CTabella5.TabellaDati.DefaultView
                    dv.Sort = "valore DESC"
                    CTabella5.TabellaDati = dv.ToTable

                Case "ESPORTA"

                    ' Export first applies the same write-back as RecuperaValoriElencoAttuale, so
                    ' the package carries the values currently on screen.
                    If Not IsNothing(RigaElencoAttuale) Then
                        If RigaElencoAttuale.RowState = DataRowState.Deleted Or RigaElencoAttuale.RowState = DataRowState.Detached Then
                            RigaElencoAttuale = Nothing
                        Else
                            Dim ElencoValori = New Generic.List(Of Object)()
                            CTabella5.VistaGriglia.CloseEditor()
                            CTabella5.VistaGriglia.PostEditor()

                            Dim Tabella As DataTable = CTabella5.Griglia.DataSource
                            For Each Riga1 As DataRow In Tabella.Rows
                                If Riga1.RowState <> DataRowState.Deleted Then
                                    Dim d As New Generic.Dictionary(Of String, Object)
                                    d.Add("v", Riga1("valore"))
                                    d.Add("c", Riga1("colore"))
                                    ElencoValori.Add(d)
                                End If
                            Next

                            Dim ls As String = JsonConvert.SerializeObject(ElencoValori)
                            If RigaElencoAttuale("listvalue") <> ls Then
                                RigaElencoAttuale("listvalue") = ls
                                RigaElencoAttuale("NN") = True
                            End If

                            Dim sgguid As String = RigaElencoAttuale("gguid")
                            ' An empty gguid, or one exactly six characters long, is replaced by a
                            ' new Guid only for the extraction. The Finally block puts the old
                            ' value back even if the extraction throws.
                            If RigaElencoAttuale("gguid") = "" Or Len(RigaElencoAttuale("gguid")) = 6 Then
                                RigaElencoAttuale("gguid") = Guid.NewGuid().ToString
                            End If

                            Dim p As New CSincro
                            Dim r As Generic.Dictionary(Of String, Object) = Nothing
                            Try
                                r = p.Estrai_RigaXSynBOX(MMain.NT.Sistema, RigaElencoAttuale, "so_lists", CTabella4.TabellaDati, MMain.NT.Sistema.ElencoTipoCampi("so_lists"), 0, MMain.Errore)
                            Finally
                                RigaElencoAttuale("gguid") = sgguid
                            End Try

                            ' The package holds empty tables and fields lists and a sync_box list
                            ' with the one extracted row.
                            Dim p2 As New Generic.Dictionary(Of String, Object)
                            p2.Add("tables", New Generic.List(Of Object))
                            p2.Add("fields", New Generic.List(Of Object))
                            p2.Add("sync_box", New Generic.List(Of Object))
                            p2("sync_box").add(r)

                            Using SfiledaSalvare As New Windows.Forms.SaveFileDialog
                            ' The translated filter text has its *n* marker replaced with the
                            ' package extension.
                            SfiledaSalvare.Filter = Replace(MMain.NT.TR("FILETYPE2"), "*n*", MMain.EstensionePacchetto)
                            SfiledaSalvare.Title = MMain.NT.TR("NAMEFILEEXPORT")
                            SfiledaSalvare.CheckPathExists = True
                            SfiledaSalvare.FileName = MMain.NT.RimpiazzaCaratteriVietati("list_" & RigaElencoAttuale("listname"))

                            Dim Risp As DialogResult = SfiledaSalvare.ShowDialog

                            ' A cancelled dialog or an empty file name ends the export before
                            ' anything is written; leaving the Using block disposes the dialog.
                            If SfiledaSalvare.FileName = "" Or Not Risp = Windows.Forms.DialogResult.OK Then Exit Sub
                            Dim filedestinazione As String = SfiledaSalvare.FileName
                            Dim DatiCommuni As New Generic.Dictionary(Of String, Object)
                            ' The data section carries both seed values and TEMPLATE set to 0.
                            DatiCommuni.Add("SSEED", MMain.SuperSEME)
                            DatiCommuni.Add("TEMPLATE", 0)

                            DatiCommuni.Add("SEED", MMain.NT.Sistema.Seme)
                            p2.Add("data", DatiCommuni)

                            If Not MMain.NT.SalvaPacchetto(filedestinazione, p2, MMain.Errore, Nothing) Then
                                MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                                Exit Sub
                            Else
                                MMain.FM.VisualizzaConferma(MMain.NT.TR("EXPORTSUCCESS"))
                            End If
                            End Using

                        End If
                    End If

            End Select
        Catch ex As Exception
            MMain.Errore.CodiceErrore = "E900A"
            MMain.Errore.MessaggioErrore = ex.Message
            MMain.FM.VisualizzaErrore(ex.Message)
        End Try
    End Sub
End Class
