' Lets the user pick one user from a drop-down of display names while exposing the choice to
' callers as that user's code, using the name-and-code pairs in _ListaUtenti for lookups in both
' directions. The ListaUtenti setter builds the items, so it should be assigned before ValoreCampo
' or ImpostaValoreIniziale, and any change of selected index sets MODATT.
Partial Class CUTASingolo

    Implements IUTA

    Public Property Visibile As Boolean Implements IUTA.Visibile
        Get
            Return Visible
        End Get
        Set(value As Boolean)
            Visible = value
        End Set
    End Property

    Private _MODATT As Boolean = False
    Public Property MODATT As Boolean Implements IUTA.MODATT
        Get
            Return _MODATT
        End Get
        Set(value As Boolean)
            _MODATT = value
        End Set
    End Property

    ''' <summary>
    ''' Preselects the entry whose code equals the current system user ID. The loop does not stop,
    ''' so with several matches the last one wins, and no match leaves the selection unchanged.
    ''' </summary>
    Public Sub ImpostaValoreIniziale() Implements IUTA.ImpostaValoreIniziale
        For Each arr In _ListaUtenti
            If arr(1) = MMain.NT.Sistema.IDUtente Then
                Me.ComboBoxEdit1.SelectedItem = arr(0)
            End If
        Next
    End Sub

    Public Property Editabile As Boolean Implements IUTA.Editabile
        Get
            Return ComboBoxEdit1.Enabled
        End Get
        Set(value As Boolean)
            ComboBoxEdit1.Enabled = value
        End Set
    End Property

    Public Property ValoreCampo As String Implements IUTA.ValoreCampo
        Get
            ' Returns the code of the first entry whose name equals the selected item, or an empty
            ' string when none matches.
            For Each arr In _ListaUtenti
                If ComboBoxEdit1.SelectedItem = arr(0) Then
                    Return arr(1)
                End If
            Next
            Return ""
        End Get
        Set(value As String)
            ' Selects the name of the last entry with this code; an unknown code leaves the
            ' current selection as it was.
            For Each arr In _ListaUtenti
                If arr(1) = value Then
                    Me.ComboBoxEdit1.SelectedItem = arr(0)
                End If
            Next
        End Set
    End Property

    Public Property DockC As DockStyle Implements IUTA.DockC
        Get
            Return Dock
        End Get
        Set(value As DockStyle)
            Dock = value
        End Set
    End Property

    Public Property Margini As Padding Implements IUTA.Margini
        Get
            Return Margin
        End Get
        Set(value As Padding)
            Margin = value
        End Set
    End Property

    Public Sub New()
        InitializeComponent()
        Me.ComboBoxEdit1.ForeColor = MMain.NT.ColoreEtichettaCampo
    End Sub

    Private Sub ComboBoxEdit1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBoxEdit1.SelectedIndexChanged

        _MODATT = True

    End Sub
    Private _ListaUtenti As New List(Of Object())
    Public Property ListaUtenti As List(Of Object()) Implements IUTA.ListaUtenti
        Get
            Return _ListaUtenti
        End Get
        Set(value As List(Of Object()))
            _ListaUtenti = value
            Me.ComboBoxEdit1.Properties.Items.Clear()
            ' Names are deduplicated, so two codes sharing a display name produce a single item,
            ' which the getter then maps to the first of those codes. MODATT is left unchanged
            ' here.
            Dim lst As New List(Of String)
            For Each uteCod In _ListaUtenti
                If Not lst.Contains(uteCod(0)) Then
                    Me.ComboBoxEdit1.Properties.Items.Add(uteCod(0))
                    lst.Add(uteCod(0))
                End If
            Next
        End Set
    End Property

    Public Property ColoreSfondo As Color Implements IUTA.ColoreSfondo
        Get
            Return BackColor
        End Get
        Set(value As Color)
            BackColor = value
        End Set
    End Property
End Class
