' Lets the user check several users in a drop-down of display names while exposing the selection
' to callers as a pipe-separated string of user codes. _ListaUtenti holds the pairs, display name
' at index 0 and code at index 1, that the ListaUtenti setter turns into items and that
' ValoreCampo searches in both directions. ListaUtenti should be assigned before ValoreCampo or
' ImpostaValoreIniziale, since both read those items. MODATT is set by any text change and cleared
' when a list is loaded.
Partial Class CUTAMultiplo
    Implements IUTA

    Public Property Visibile As Boolean Implements IUTA.Visibile
        Get
            Return Visible
        End Get
        Set(value As Boolean)
            Visible = value
        End Set
    End Property

    ''' <summary>
    ''' Checks every item by writing all distinct item values into EditValue, so items A, B, A give
    ''' "A,B".
    ''' </summary>
    Public Sub ImpostaValoreIniziale() Implements IUTA.ImpostaValoreIniziale
        Dim ValoreCampo As String = ""
        Dim lst As New List(Of String)
        For Each ute As DevExpress.XtraEditors.Controls.CheckedListBoxItem In Me.CheckedComboBoxEdit1.Properties.Items
            If Not lst.Contains(ute.Value) Then
                ValoreCampo = ValoreCampo & ute.Value & ","
                lst.Add(ute.Value)
            End If
        Next
        ' Strips the trailing comma; the length check keeps Mid$ from getting a negative length on
        ' an empty result.
        If ValoreCampo.Length > 0 Then
            ValoreCampo = Mid$(ValoreCampo, 1, Len(ValoreCampo) - 1)
        End If
        Me.CheckedComboBoxEdit1.EditValue = ValoreCampo
    End Sub

    Public Property Editabile As Boolean Implements IUTA.Editabile
        Get
            Return CheckedComboBoxEdit1.Enabled
        End Get
        Set(value As Boolean)
            CheckedComboBoxEdit1.Enabled = value
        End Set
    End Property

    Public Property ValoreCampo As String Implements IUTA.ValoreCampo
        Get
            ' EditValue holds comma-separated checked names. Each name is trimmed and mapped to
            ' the code of the first entry with that name, unmatched names are skipped, and each
            ' code appears once. So "Rossi, Bianchi, Rossi" with entries {Rossi, 7} and {Bianchi,
            ' 9} yields "7|9".
            Dim lstCodiciBase() As String = Split(CheckedComboBoxEdit1.EditValue, ",")
            Dim stringa As String = ""
            Dim LstStringa As New List(Of String)
            For Each cod As String In lstCodiciBase
                For Each arr In _ListaUtenti
                    If Trim(cod) = arr(0) Then
                        If LstStringa.Contains(arr(1)) Then
                            Exit For
                        End If
                        stringa = stringa & arr(1) & "|"
                        LstStringa.Add(arr(1))
                        Exit For
                    End If
                Next
            Next
            If stringa.Length > 0 Then
                stringa = Mid$(stringa, 1, Len(stringa) - 1)
            End If
            Return stringa
        End Get
        Set(value As String)
            ' Replaces the whole checked set: each code is mapped to its entry's name, which is
            ' checked once and only if an item with that name exists.
            Dim lstCodiciBase() As String = Split(value, "|")
            Dim stringa As String = ""
            Dim LstStringa As New List(Of String)
            For Each cod As String In lstCodiciBase
                Dim trovato As Boolean = False
                For Each arr In _ListaUtenti
                    If arr(1) = cod Then
                        For Each ute As DevExpress.XtraEditors.Controls.CheckedListBoxItem In Me.CheckedComboBoxEdit1.Properties.Items
                            If ute.Value = arr(0) Then
                                If Not LstStringa.Contains(arr(0)) Then
                                    stringa = stringa & ute.Value & ","
                                    LstStringa.Add(arr(0))
                                End If
                                trovato = True
                            End If
                        Next
                    End If
                Next
                ' A code with no matching item falls back to the system user dictionary. If the
                ' code is found there, the pair and a new item are added and the name is checked,
                ' while codes unknown to both are dropped.
                If (Not trovato) Then
                    If MMain.NT.Sistema.ListaUtenti.ContainsKey(cod) Then
                        _ListaUtenti.Add({MMain.NT.Sistema.ListaUtenti(cod), cod})
                        CheckedComboBoxEdit1.Properties.Items.Add(MMain.NT.Sistema.ListaUtenti(cod))
                        stringa = stringa & MMain.NT.Sistema.ListaUtenti(cod) & ","
                    End If

                End If
            Next
            If stringa.Length > 0 Then
                stringa = Mid$(stringa, 1, Len(stringa) - 1)
            End If
            CheckedComboBoxEdit1.EditValue = stringa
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
        Me.CheckedComboBoxEdit1.ForeColor = MMain.NT.ColoreEtichettaCampo
    End Sub

    Public Property MODATT As Boolean Implements IUTA.MODATT

    Private Sub CheckedComboBoxEdit1_TextChanged(sender As Object, e As EventArgs) Handles CheckedComboBoxEdit1.TextChanged
        _MODATT = True
    End Sub

    ''' <summary>
    ''' The getter returns this same instance, so changes made through it do not rebuild the
    ''' drop-down items.
    ''' </summary>
    Private _ListaUtenti As New List(Of Object())
    Public Property ListaUtenti As List(Of Object()) Implements IUTA.ListaUtenti
        Get
            Return _ListaUtenti
        End Get
        Set(value As List(Of Object()))
            _ListaUtenti = value
            ' Items of an earlier list are dropped first, and display names are not deduplicated
            ' here.
            CheckedComboBoxEdit1.Properties.Items.Clear()
            For Each uteCod In _ListaUtenti
                CheckedComboBoxEdit1.Properties.Items.Add(uteCod(0))
            Next
            _MODATT = False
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
