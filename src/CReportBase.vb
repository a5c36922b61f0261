' Builds a vertical grid of report filter rows and lets callers read and write each row's value by
' a string key. Rows are added with AggiungiRiga (titles, check boxes, dates, text, user choice)
' or with AggiungiSottoTabella (a button row whose ellipsis opens a CBoxSTReport popup). Every row
' keeps its key array in Tag, and element 0 is the lookup key. Value rows are stored in
' ElencoFiltri and popup boxes in ListaBOXReport, and the indexers read from these two
' dictionaries. The constructor loads the user list, which Utenti rows need.
Imports System.ComponentModel
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraVerticalGrid.Rows
Imports DevExpress.XtraVerticalGrid.ViewInfo
Imports System.Windows.Forms

Friend Class CReportBase

    Public Sub New()

        ' Chiamata richiesta dalla finestra di progettazione.
        InitializeComponent()

        ' Hides CTabella1's buttons and gives every panel the shared background color so the
        ' control blends with its host.
        CTabella1.VisualizzaBottoni = False
        Me.BackColor = NT.ColoreSfondo
        CTabella1.Sfondo = NT.ColoreSfondo
        TableLayoutPanel1.BackColor = NT.ColoreSfondo
        TableLayoutPanel3.BackColor = NT.ColoreSfondo
        TableLayoutPanel4.BackColor = NT.ColoreSfondo

        ' Utenti rows are filled from NT.Sistema.ListaUtenti, so the list is loaded once here and
        ' any failure goes into Errore.
        NT.Sistema.CaricaListaUtenti(Errore)

    End Sub

    ''' <summary>
    ''' Nessuna has no Case branch in AggiungiRiga, so asking for it creates no row.
    ''' </summary>
    Public Enum TipoRiga
        Nessuna = 0
        Titolo = 1
        Check = 2
        Data = 3
        Testo = 4
        Utenti = 5
    End Enum

    ''' <summary>
    ''' Value rows keyed by Verbo(0). Titles and sub-table rows are not stored here.
    ''' </summary>
    Private ElencoFiltri As New Dictionary(Of String, EditorRow)
    ''' <summary>
    ''' Popup boxes of sub-table rows keyed by Verbo(0), used by ValoreSottoTabella and by the
    ''' button handler.
    ''' </summary>
    Private ListaBOXReport As New Dictionary(Of String, CBoxSTReport)


    ''' <summary>
    ''' Default indexer. It returns Nothing for an unknown key, so callers can test the result
    ''' before reading Properties.
    ''' </summary>
    Default Public ReadOnly Property RigaValore(Verbo As String) As EditorRow
        Get
            If ElencoFiltri.ContainsKey(Verbo) Then
                Return ElencoFiltri.Item(Verbo)
            Else
                Return Nothing
            End If
        End Get
    End Property

    ''' <summary>
    ''' Reads the box's own Valore rather than the grid cell. An unknown key gives "".
    ''' </summary>
    Public ReadOnly Property ValoreSottoTabella(Verbo As String) As String
        Get
            If ListaBOXReport.ContainsKey(Verbo) Then
                Return ListaBOXReport.Item(Verbo).Valore
            Else
                Return ""
            End If
        End Get
    End Property

    ''' <summary>
    ''' Get returns the raw editor value, such as 0 or 1 for a check row or the chosen user text. An
    ''' unknown key returns "", and a Set with an unknown key does nothing.
    ''' </summary>
    Public Property Valore(Verbo As String) As Object
        Get
            If ElencoFiltri.ContainsKey(Verbo) Then
                Return ElencoFiltri.Item(Verbo).Properties.Value
            Else
                Return ""
            End If
        End Get
        Set(value As Object)
            If ElencoFiltri.ContainsKey(Verbo) Then
                ElencoFiltri.Item(Verbo).Properties.Value = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Serves both buttons of every sub-table row. The box is found through the focused row's
    ''' Tag(0) key.
    ''' </summary>
    Public Sub BottoneRigaSottoTabella(sender As Object, e As ButtonPressedEventArgs)
        Dim bottone As ButtonEdit = sender
        Dim box As CBoxSTReport
        ' Tag "0" is the ellipsis button. It looks for the focused row among the visible row infos
        ' to place the popup.
        If e.Button.Tag = "0" Then
            box = ListaBOXReport(CStr(VGridControl2.FocusedRow.Tag(0)))
            Dim rr As RowViewInfoReadOnlyCollection = VGridControl2.ViewInfo.RowsViewInfo
            ' Starts from the first visible row's rectangle, which is used if no visible row
            ' matches the focused row.
            Dim rect As Rectangle = rr(0).RowRect
            For Each r As Object In rr
                If r.Row.Equals(VGridControl2.FocusedRow) Then
                    rect = r.RowRect
                    Exit For
                End If
            Next
            ' ToolStripDropDown.Show expects screen coordinates, so the row's bottom-left corner
            ' is converted from grid coordinates and the popup opens just under the row.
            box.Contenitore.Show(VGridControl2.PointToScreen(New Point(rect.Left, rect.Bottom)))
        End If
        ' Tag "1" is the delete button. It clears both the stored value and the text shown in the
        ' cell.
        If e.Button.Tag = "1" Then
            box = ListaBOXReport(CStr(VGridControl2.FocusedRow.Tag(0)))
            box.Valore = ""
            box.Riga.Properties.Value = ""
        End If
    End Sub

    ''' <summary>
    ''' Adds a read-only button row captioned from the metadata of NomeTabella.NomeCampo. On failure
    ''' it returns Nothing with errore set: E344 for a key already in ElencoFiltri, "-" when no
    ''' field is created, E345 for an exception.
    ''' </summary>
    Public Function AggiungiSottoTabella(Verbo() As Object, NomeTabella As String, NomeCampo As String, ByRef errore As CPocketSell.CErrore, Optional RigaPadre As BaseRow = Nothing) As EditorRow
        errore.Reset()

        Try
            ' Only ElencoFiltri is checked, and an empty key skips the check.
            If Verbo(0) <> "" AndAlso ElencoFiltri.ContainsKey(CStr(Verbo(0))) Then
                errore.CodiceErrore = "E344"
                errore.MessaggioErrore = NT.TR("FILTERREPORTALEX")
                Return Nothing
            End If

            Dim campo As CDati.CCampo = DB.CreaCCampo(NT.Sistema, NomeTabella, NomeCampo)
            If Not IsNothing(campo) Then
                Dim riga As New EditorRow
                riga.Properties.Caption = campo.EtichettaCampo
                riga.Height = 25
                riga.Tag = Verbo
                Dim itemBox As New RepositoryItemButtonEdit
                ' Typing is disabled, so the value changes only through the popup or the delete
                ' button.
                itemBox.TextEditStyle = TextEditStyles.DisableTextEditor
                itemBox.Buttons.Clear()
                Dim Dots As New EditorButton
                Dots.Kind = DevExpress.XtraEditors.Controls.ButtonPredefines.Ellipsis
                Dots.Tag = "0"
                itemBox.Buttons.Add(Dots)
                Dim Clean As New EditorButton
                Clean.Kind = DevExpress.XtraEditors.Controls.ButtonPredefines.Delete
                Clean.Tag = "1"
                itemBox.Buttons.Add(Clean)
                ' One handler serves both buttons, and their Tag values tell them apart.
                AddHandler itemBox.ButtonClick, AddressOf BottoneRigaSottoTabella
                riga.Properties.RowEdit = itemBox

                Dim Oggetto As New CBoxSTReport
                Oggetto.Riga = riga
                Oggetto.Campo = campo
                ' Each row gets its own drop-down hosting its box, and the same drop-down is
                ' reused on every ellipsis click.
                Dim ContenitorePopup As New ToolStripDropDown
                Oggetto.Contenitore = ContenitorePopup
                Dim host As New ToolStripControlHost(Oggetto)
                Oggetto.Contenitore.Items.Add(host)

                ' A key already present in ListaBOXReport makes Add throw, which ends in the Catch
                ' as E345.
                Me.ListaBOXReport.Add(CStr(Verbo(0)), Oggetto)

                ' With a parent, for example a Titolo category, the row is nested under it.
                ' Without one it goes to the top level.
                If Not IsNothing(RigaPadre) Then
                    RigaPadre.ChildRows.Add(riga)
                Else
                    Me.VGridControl2.Rows.Add(riga)
                End If


                Return riga
            Else
                errore.CodiceErrore = "-"
                errore.MessaggioErrore = NT.TR("PARAMNOTVALID")
                Return Nothing

            End If
        Catch ex As Exception
            errore.CodiceErrore = "E345"
            errore.MessaggioErrore = ex.Message
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Builds one row of the requested type and adds it to the grid. On failure it returns Nothing
    ''' with E346 for a known key or E347 for an exception.
    ''' </summary>
    Public Function AggiungiRiga(Tipo As TipoRiga, Etichetta As String, Verbo() As Object, ByRef errore As CPocketSell.CErrore, Optional RigaPadre As BaseRow = Nothing) As BaseRow
        errore.Reset()

        Try
            If Verbo(0) <> "" AndAlso ElencoFiltri.ContainsKey(CStr(Verbo(0))) Then
                errore.CodiceErrore = "E346"
                errore.MessaggioErrore = NT.TR("FILTERREPORTALEX")
                Return Nothing
            End If

            Dim Riga As BaseRow = Nothing
            Select Case Tipo
                Case TipoRiga.Utenti
                    Riga = New EditorRow
                    Riga.Properties.Caption = Etichetta
                    Riga.Height = 25
                    Riga.Tag = Verbo
                    ' The first entry is the "all" label, followed by each user's value in key
                    ' order. The row starts on "all", so an untouched filter means every user.
                    Dim itemCheck As New RepositoryItemComboBox
                    itemCheck.TextEditStyle = TextEditStyles.DisableTextEditor
                    itemCheck.Items.Add(NT.TR("ALLS"))
                    Dim Utenti As New List(Of String)(NT.Sistema.ListaUtenti.Keys)
                    For Each Chiave As String In Utenti
                        itemCheck.Items.Add(NT.Sistema.ListaUtenti.Item(Chiave))
                    Next
                    Riga.Properties.RowEdit = itemCheck
                    Riga.Properties.Value = NT.TR("ALLS")
                    ElencoFiltri.Add(CStr(Verbo(0)), Riga)


                Case TipoRiga.Testo
                    Riga = New EditorRow
                    Riga.Properties.Caption = Etichetta
                    Riga.Height = 25
                    Riga.Tag = Verbo
                    Riga.Properties.Value = ""
                    ElencoFiltri.Add(CStr(Verbo(0)), Riga)

                ' A title is only a category header. It is not stored, so the indexers cannot read
                ' it.
                Case TipoRiga.Titolo
                    Riga = New CategoryRow
                    Riga.Height = 25
                    Riga.Tag = Verbo
                    Riga.Properties.Caption = Etichetta

                Case TipoRiga.Check
                    Riga = New EditorRow
                    Riga.Properties.Caption = Etichetta
                    Riga.Height = 25
                    Riga.Tag = Verbo
                    Dim itemCheck As New RepositoryItemCheckEdit
                    Riga.Properties.RowEdit = itemCheck
                    ' The check stores the integers 1 and 0, and Valore returns 0 until the box is
                    ' ticked.
                    itemCheck.ValueChecked = 1
                    itemCheck.ValueUnchecked = 0
                    Riga.Properties.Value = 0
                    ElencoFiltri.Add(CStr(Verbo(0)), Riga)

                Case TipoRiga.Data
                    Riga = New EditorRow
                    Riga.Properties.Caption = Etichetta
                    Riga.Height = 25
                    Riga.Tag = Verbo
                    ' No starting value is set for date rows, unlike the text, check and user
                    ' rows.
                    Dim itemData As New RepositoryItemDateEdit
                    Riga.Properties.RowEdit = itemData
                    ElencoFiltri.Add(CStr(Verbo(0)), Riga)
            End Select

            If Not IsNothing(RigaPadre) Then
                RigaPadre.ChildRows.Add(Riga)
            Else
                Me.VGridControl2.Rows.Add(Riga)
            End If


            Return Riga
        Catch ex As Exception
            errore.CodiceErrore = "E347"
            errore.MessaggioErrore = ex.Message
            Return Nothing
        End Try

    End Function

End Class
