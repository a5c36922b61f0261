''' <summary>
''' Popup editor that shows a field's label settings in a vertical property grid and writes the
''' edits back to the same object. The caller sets Contenitore to the hosting dropdown, then assigns
''' Campo; the setter fills and hides grid rows according to the object's concrete type. The OK
''' button commits any pending grid edit, copies the row values into that object and closes
''' Contenitore. Label position travels as translated text, converted to and from the
''' EtichettaCentrata boolean by comparing with the "INTHECENTER" translation.
''' </summary>
Friend Class CBoxEditaCampo
    Public Contenitore As ToolStripDropDown

    Dim _Campo As IECampo = Nothing
    Public Sub New()

        ' Chiamata richiesta da Progettazione Windows Form.
        InitializeComponent()


        ' Aggiungere le eventuali istruzioni di inizializzazione dopo la chiamata a InitializeComponent().

        TableLayoutPanel1.Top = 0
        TableLayoutPanel1.Left = 0

        ' The panel sits at the origin, so matching its size makes the popup fit its content
        ' exactly.
        Width = TableLayoutPanel1.Width
        Height = TableLayoutPanel1.Height

        ' These two translated strings are the only position choices, and the OK handler maps them
        ' back by text comparison.
        RepositoryItemComboBox1.Items.Add(MMain.NT.TR("INTHECENTER"))
        RepositoryItemComboBox1.Items.Add(MMain.NT.TR("INTHEUP"))

        row2.Properties.Value = MMain.NT.TR("INTHECENTER")
        SimpleButton4.Text = MMain.NT.TR("OK")

        category.Properties.Caption = MMain.NT.TR("LABEL") 'Etichetta
        row.Properties.Caption = MMain.NT.TR("TEXT") 'Testo
        row1.Properties.Caption = MMain.NT.TR("LABELSPACE") 'Spazio Etichetta
        row2.Properties.Caption = MMain.NT.TR("LABELPOSITION") 'Posizione etichetta

    End Sub


    Public WriteOnly Property Campo As IECampo
        Set(value As IECampo)
            _Campo = value
            ' Bracketing the row changes lets the grid refresh once, at EndDataUpdate.
            VGridControl2.BeginDataUpdate()
            If TypeOf (_Campo) Is CECampo Then
                With CType(_Campo, CECampo)
                    row.Properties.Value = .Etichetta
                    row1.Properties.Value = .LEtichetta
                    If .EtichettaCentrata = True Then
                        row2.Properties.Value = MMain.NT.TR("INTHECENTER")
                    Else
                        row2.Properties.Value = MMain.NT.TR("INTHEUP")
                    End If
                End With
            ElseIf TypeOf (_Campo) Is CEEtichetta Then
                ' Plain labels only carry text, so the spacing and position rows are hidden.
                row1.Visible = False
                row.Properties.Value = _Campo.Etichetta
                row2.Visible = False
            ElseIf TypeOf (_Campo) Is CETabella Then
                With CType(_Campo, CETabella)
                    ' Tables expose no label settings, so the whole category and its rows are
                    ' hidden.
                    category.Visible = False
                    row.Visible = False
                    row1.Visible = False
                    row2.Visible = False
                End With
            End If
            VGridControl2.EndDataUpdate()
        End Set
    End Property

    Private Sub SimpleButton4_Click(sender As Object, e As EventArgs) Handles SimpleButton4.Click
        ' Ends any in-cell edit first, so the row values read below include text still being
        ' typed.
        VGridControl2.CloseEditor()
        VGridControl2.PostEditor()

        If TypeOf (_Campo) Is CECampo Then
            With CType(_Campo, CECampo)
                .Etichetta = row.Properties.Value
                .LEtichetta = row1.Properties.Value
                ' Any value other than the centered text, including the "up" choice, sets False.
                If row2.Properties.Value = MMain.NT.TR("INTHECENTER") Then
                    .EtichettaCentrata = True
                Else
                    .EtichettaCentrata = False
                End If
            End With
        ElseIf TypeOf (_Campo) Is CEEtichetta Then
            _Campo.Etichetta = row.Properties.Value
        ElseIf TypeOf (_Campo) Is CETabella Then
            With CType(_Campo, CETabella)

            End With
        End If
        ' Contenitore must have been assigned by the caller, since closing it dismisses this
        ' popup.
        Contenitore.Close()
    End Sub

End Class
