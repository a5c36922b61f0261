' Lets the user pick a row from a read-only grid and copy its values into the rows selected in
' another table. Setting Commento reads a JSON object whose "TAB" names the source table and whose
' "ABBI" array holds FROM/TO field pairs. It builds one grid column per FROM field and loads the
' source rows. Clicking a row writes each FROM value into the TO field of every selected target
' row, then closes the form. Both Tabella and Commento must be set before the user clicks.
Imports Newtonsoft.Json.Linq

Friend Class FSceltaCommenti

    Private _Tabella As CTabella = Nothing
    Private _Commento As JObject = Nothing

    Public Sub New()
        Me.InitializeComponent()
        Me.LookAndFeel.SkinName = SkinFinestra
        Me.BackColor = NT.ColoreSfondo
        CTabella1.Sfondo = NT.ColoreSfondo
        Me.Text = NT.TR("SELECTCOMMENT")
    End Sub

    ''' <summary>
    ''' Every selected row in the target grid gets NN set to True plus all the mapped values, so
    ''' several destinations can be filled in one click.
    ''' </summary>
    Private Sub CTabella1_ClickRiga(t As CTabella, Riga As DataRow, e As MouseEventArgs) Handles CTabella1.ClickRiga
        ' Wrapping the loop in BeginDataUpdate and EndDataUpdate lets the target view refresh
        ' once, after all rows are changed.
        Tabella.VistaGriglia.BeginDataUpdate()
        For Each i As Integer In _Tabella.VistaGriglia.GetSelectedRows()
            Dim RigaDestinazione = _Tabella.VistaGriglia.GetDataRow(i)
            If Not IsNothing(RigaDestinazione) Then
                RigaDestinazione("NN") = True
                For Each Obj As JObject In _Commento("ABBI")
                    Dim FromCampo As String = NT.NPAR(Obj("FROM").ToString)
                    ' A mapping is skipped when the clicked row's table has no column with the
                    ' FROM name.
                    If Not Riga.Table.Columns.Contains(FromCampo) Then Continue For
                    Dim ToCampo As String = NT.NPAR(Obj("TO").ToString)
                    RigaDestinazione(ToCampo) = Riga(FromCampo)
                    ' Reports each written value to the target table, passing the target column's
                    ' Tag and the changed row.
                    _Tabella.CambioValoriRiga(_Tabella.VistaGriglia.Columns(ToCampo).Tag, RigaDestinazione, True)
                Next
            End If
        Next
        _Tabella.VistaGriglia.EndDataUpdate()
        Me.Close()
    End Sub

    Public Property Tabella As CTabella
        Get
            Return _Tabella
        End Get
        Set(value As CTabella)
            _Tabella = value
        End Set
    End Property

    ''' <summary>
    ''' Turns off editing, filtering, sorting and column moving or resizing, then adds columns and
    ''' loads data.
    ''' </summary>
    Public WriteOnly Property Commento As JObject
        Set(value As JObject)
            Me._Commento = value
            CTabella1.VisualizzaBottoni = False
            CTabella1.EvidenziaSelezione = True
            CTabella1.VistaGriglia.OptionsSelection.EnableAppearanceFocusedCell = False
            CTabella1.VistaGriglia.OptionsSelection.EnableAppearanceFocusedRow = False
            CTabella1.VistaGriglia.OptionsCustomization.AllowFilter = False
            CTabella1.VistaGriglia.OptionsCustomization.AllowSort = False
            CTabella1.VistaGriglia.OptionsCustomization.AllowColumnMoving = False
            CTabella1.VistaGriglia.OptionsCustomization.AllowColumnResizing = False
            CTabella1.Editabile = False
            Dim INFO = DB.CreaCTabellaDB(NT.Sistema, value("TAB").ToString)
            ' Without display permission the grid is replaced by a label filling the form.
            If Not NT.NPER(INFO.Visualizzabile) Then
                Me.Controls.Remove(CTabella1)
                Dim Etichetta As New Label
                Etichetta.Font = New Font("Calibri", 11)
                Etichetta.Text = NT.TR("NOPERMITSDISPLAYABLE")
                Etichetta.ForeColor = Color.White
                Etichetta.BackColor = Color.IndianRed
                Etichetta.TextAlign = ContentAlignment.MiddleCenter
                Me.Controls.Add(Etichetta)
                Etichetta.Dock = DockStyle.Fill
            End If
            For Each Obj As JObject In _Commento("ABBI")
                Dim FromCampo As String = NT.NPAR(Obj("FROM").ToString)
                If INFO.ListaCampi.Contains(FromCampo) Then
                    ' If a column cannot be added, the error is shown and the setter stops before
                    ' any data is loaded.
                    If IsNothing(DB.AggiungiColonnaGriglia(NT.Sistema, CTabella1.VistaGriglia, CTabella1, INFO.Campi(FromCampo), True, Errore, False)) Then
                        FM.VisualizzaErrore(Errore.MessaggioErrore)
                        Exit Property
                    End If
                End If
            Next
            ' Only rows whose eli column is 0 are loaded.
            Dim tb = NT.Sistema.Tabella("SELECT * FROM " & _Commento("TAB").ToString & " WHERE eli=0")
            CTabella1.Editabile = False
            CTabella1.TabellaDati = tb
        End Set
    End Property
End Class
