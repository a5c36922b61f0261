' Edits the print settings of a document field whose settings are stored as a JSON object in the
' Name of a TX Text Control TextField or of an Image. Assigning Campo or CampoImmagine parses that
' JSON into Dizionario, fills the vertical grid rows from it and records the field type. The OK
' button reads the rows back into Dizionario, rebuilds the type-dependent "MS" entry and writes
' the JSON back into the same Name before closing. Currency and date choices are shown as labels
' and mapped back to keys through two lookup tables loaded in the constructor. Changes reach a
' field only if one of the two properties was set first.
Imports System.ComponentModel
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraVerticalGrid.Rows
Imports Newtonsoft.Json
Imports TXTextControl

Friend Class FCampoStampa

    Dim _Campo As TextField = Nothing
    Dim _CampoImmagine As Image = Nothing

    ''' <summary>
    ''' Keeps the type read by the last loaded field; the OK handler uses it to decide how "MS" is
    ''' rebuilt.
    ''' </summary>
    Dim TipoCampo As CDati.TipoCampo = CDati.TipoCampo.Nessuno
    ''' <summary>
    ''' Parsed settings of the field being edited. The property setters fill it and the OK handler
    ''' writes it back, so both must see the same instance.
    ''' </summary>
    Dim Dizionario As New Dictionary(Of String, Object)
    Public Scp As IEditorStampa = Nothing

    ''' <summary>
    ''' Each value is an array whose element 0 is the label shown in the combo box; for currencies,
    ''' element 1 is saved as "CU2".
    ''' </summary>
    Dim ElencoTipoValute As New Dictionary(Of String, Object())
    Dim ElencoFormatiData As New Dictionary(Of String, Object())

    Public Sub New()

        ' La chiamata è richiesta dalla finestra di progettazione.
        InitializeComponent()

        ' Aggiungere le eventuali istruzioni di inizializzazione dopo la chiamata a InitializeComponent().
        ElencoTipoValute = DB.ElencoTipoValute
        ElencoFormatiData = DB.ElencoFormatiData

        ' The date combo lists only labels. The key is found again by label when saving, so labels
        ' must be unique for the round trip to hold.
        For Each Formato In New List(Of String)(ElencoFormatiData.Keys)
            RepositoryItemComboBox2.Items.Add(ElencoFormatiData(Formato)(0))
        Next

        ' The blank first entry lets the user pick no currency; on save it matches no label, so
        ' "CU1" and "CU2" stay empty.
        RepositoryItemComboBox1.Items.Add("")
        For Each Valuta In New List(Of String)(ElencoTipoValute.Keys)

            RepositoryItemComboBox1.Items.Add(ElencoTipoValute(Valuta)(0))

        Next

        SimpleButton4.Text = NT.TR("OK")
        category3.Properties.Caption = NT.TR("DATAS")

        row12.Properties.Caption = NT.TR("TABLENAME")
        row13.Properties.Caption = NT.TR("FIELDNAME")

        category.Properties.Caption = NT.TR("PARAMETER")
        row1.Properties.Caption = NT.TR("SBFIELDEMPTY")
        row2.Properties.Caption = NT.TR("ROWINDEX")
        row.Properties.Caption = NT.TR("MASK")
        row3.Properties.Caption = NT.TR("CURRENCY")
        row4.Properties.Caption = NT.TR("MASK")

        MyBase.Text = NT.TR("FIELDPRINT")

    End Sub

    Public Property CampoImmagine As Image
        Set(ByVal value As Image)
            Me._CampoImmagine = value

            ' The field's Name carries its settings, so it must hold JSON. When it parses to
            ' Nothing, the grid is left as it was.
            Me.Dizionario = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(Me._CampoImmagine.Name)
            If Not IsNothing(Me.Dizionario) Then

                ' Mid(...,1,1) takes the first character of "NC"; names starting with "$" or "<"
                ' are not loaded into the grid.
                If Mid(Me.Dizionario("NC").ToString, 1, 1) <> "$" And
                 Mid(Me.Dizionario("NC").ToString, 1, 1) <> "<" Then


                    VGridControl2.BeginDataUpdate()

                    Me.row11.Properties.Value = Me.Dizionario("ID").ToString
                    Me.row12.Properties.Value = Me.Dizionario("NT").ToString
                    Me.row13.Properties.Value = Me.Dizionario("NC").ToString

                    Me.row2.Properties.Value = Me.Dizionario("IR")
                    Me.row1.Properties.Value = Me.Dizionario("QV")

                    Me.TipoCampo = CType(Me.Dizionario("TC"), CDati.TipoCampo)


                    Me.row3.Visible = False
                    Me.row4.Visible = False
                    Me.row.Visible = False

                    VGridControl2.EndDataUpdate()


                End If
            End If
        End Set
        Get
            Return Me._CampoImmagine
        End Get
    End Property
    Public Property Campo As TextField
        Set(ByVal value As TextField)
            Me._Campo = value
            ' Clears the mask row first, so a field whose type shows no mask does not keep a value
            ' from an earlier field.
            Me.row.Properties.Value = ""
            Me.Dizionario = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(Me._Campo.Name)
            If Not IsNothing(Me.Dizionario) Then

                If Mid(Me.Dizionario("NC").ToString, 1, 1) <> "$" And
                 Mid(Me.Dizionario("NC").ToString, 1, 1) <> "<" Then


                    VGridControl2.BeginDataUpdate()

                    Me.row11.Properties.Value = Me.Dizionario("ID").ToString
                    Me.row12.Properties.Value = Me.Dizionario("NT").ToString
                    Me.row13.Properties.Value = Me.Dizionario("NC").ToString

                    Me.row2.Properties.Value = Me.Dizionario("IR")
                    Me.row1.Properties.Value = Me.Dizionario("QV")

                    Me.TipoCampo = CType(Me.Dizionario("TC"), CDati.TipoCampo)


                    Me.row3.Visible = False
                    Me.row4.Visible = False
                    Me.row.Visible = False

                    Select Case Me.TipoCampo


                        Case CDati.TipoCampo.Valuta

                            Me.row.Visible = True
                            Me.row3.Visible = True

                            ' For currency fields "MS" is itself a JSON string holding "ND" and
                            ' "CU1"; an unknown "CU1" key shows as a blank currency.
                            Dim DizParam = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(Me.Dizionario("MS").ToString)
                            Me.row.Properties.Value = DizParam("ND").ToString


                            If Me.ElencoTipoValute.ContainsKey(DizParam("CU1").ToString) Then

                                Me.row3.Properties.Value = Me.ElencoTipoValute(DizParam("CU1").ToString)(0)

                            Else

                                Me.row3.Properties.Value = ""

                            End If


                        ' Number fields keep their mask as plain text in "MS" and show it
                        ' unchanged.
                        Case CDati.TipoCampo.NumeroIntero, CDati.TipoCampo.NumeroVirgola

                            Me.row.Visible = True
                            Me.row.Properties.Value = Me.Dizionario("MS").ToString


                        Case CDati.TipoCampo.Data

                            Me.row.Visible = True
                            Me.row4.Visible = True
                            Me.row.Visible = False
                            ' "MS" holds a date-format key. An unknown key leaves row4 unchanged.
                            If Me.ElencoFormatiData.ContainsKey(Me.Dizionario("MS").ToString) Then

                                Me.row4.Properties.Value = Me.ElencoFormatiData(Me.Dizionario("MS").ToString)(0)


                            End If


                    End Select


                    VGridControl2.EndDataUpdate()

                End If
            End If
        End Set
        Get
            Return Me._Campo
        End Get
    End Property
    Private Sub SimpleButton4_Click(sender As Object, e As EventArgs) Handles SimpleButton4.Click


        ' Commits a cell still being edited, so the row values read below include what the user
        ' just typed.
        VGridControl2.CloseEditor()
        VGridControl2.PostEditor()


        Me.Dizionario("IR") = Me.row2.Properties.Value
        Me.Dizionario("QV") = Me.row1.Properties.Value


        If Not IsNothing(Me._Campo) Then

            Select Case Me.TipoCampo

                Case CDati.TipoCampo.Valuta

                    Dim DizParam = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(Me.Dizionario("MS").ToString)


                    DizParam("ND") = Me.row.Properties.Value


                    ' Reset before the search, so an unmatched label (such as the blank entry)
                    ' saves empty codes. With no Exit For, the last matching currency wins.
                    DizParam("CU1") = ""
                    DizParam("CU2") = ""

                    For Each Valuta In New List(Of String)(Me.ElencoTipoValute.Keys)

                        If Me.row3.Properties.Value = Me.ElencoTipoValute(Valuta)(0) Then

                            DizParam("CU1") = Valuta
                            DizParam("CU2") = Me.ElencoTipoValute(Valuta)(1)

                        End If

                    Next

                    ' Re-serialised to a string, keeping the nested layout that the Campo setter
                    ' parses.
                    Me.Dizionario("MS") = JsonConvert.SerializeObject(DizParam)


                Case CDati.TipoCampo.Data

                    ' Maps the chosen label back to its key. For example, if key K has label L and
                    ' row4 shows L, "MS" becomes K. The first match wins.
                    For Each Formato In New List(Of String)(Me.ElencoFormatiData.Keys)

                        If Me.row4.Properties.Value = Me.ElencoFormatiData(Formato)(0) Then

                            Me.Dizionario("MS") = Formato
                            Exit For

                        End If


                    Next


                Case Else

                    ' Other types save the mask row's value as is.
                    Me.Dizionario("MS") = Me.row.Properties.Value

            End Select

            ' Writing the JSON back into Name is what keeps the edit, because the field has no
            ' other place for these settings.
            Me._Campo.Name = JsonConvert.SerializeObject(Me.Dizionario)
        End If


        If Not IsNothing(Me._CampoImmagine) Then

            ' Image fields take "MS" straight from the mask row and ignore the type-specific
            ' handling above.
            Me.Dizionario("MS") = Me.row.Properties.Value

            Me._CampoImmagine.Name = JsonConvert.SerializeObject(Me.Dizionario)

        End If

        Me.Close()

    End Sub


End Class
