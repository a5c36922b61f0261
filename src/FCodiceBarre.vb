' Edits the barcode settings that are stored as JSON in the Name of a TX Text Control image.
' Setting Immagine loads that JSON into the grid rows: symbology position, field ID, column name,
' table name and row index. OK reads the rows back, writes new JSON into the same image's Name and
' closes the form. The button editor fills the field rows from FSceltaCampoStampa. Immagine must
' be set before OK is clicked, because the click writes to it.
Imports DevExpress.Utils
Imports DevExpress.XtraReports.UI
Imports DevExpress.XtraEditors
Imports TXTextControl
Imports Newtonsoft.Json
Imports System.Math
Imports DevExpress.XtraPrinting.BarCode.Native
Imports DevExpress.XtraEditors.Controls

Friend Class FCodiceBarre

    Private _Immagine As TXTextControl.Image = Nothing
    Private _Testo As TXTextControl.TextControl
    Public Scp As IEditorStampa = Nothing

    Public Sub New()

        ' Chiamata richiesta dalla finestra di progettazione.
        InitializeComponent()
        Me.Text = MMain.NT.TR("BARCODE")
        SimpleButton4.Text = MMain.NT.TR("OK")
        category3.Properties.Caption = MMain.NT.TR("DATAS")
        row.Properties.Caption = MMain.NT.TR("FORMAT")
        row12.Properties.Caption = MMain.NT.TR("TABLENAME")
        row13.Properties.Caption = MMain.NT.TR("FIELDNAME")
        category.Properties.Caption = MMain.NT.TR("PARAMETER")
        row2.Properties.Caption = MMain.NT.TR("ROWINDEX")

        Try
            [Enum].GetValues(GetType(BarCodeSymbology))
            ' Values are added in the order GetValues returns them, so a combo position matches
            ' the index stored under "BARCODE".
            For Each dd In [Enum].GetValues(GetType(BarCodeSymbology))
                RepositoryItemComboBox3.Items.Add(dd)
            Next
        Catch ex As Exception

        End Try


    End Sub

    Public Property Immagine As TXTextControl.Image
        Get
            Return _Immagine
        End Get
        Set(ByVal value As TXTextControl.Image)
            _Immagine = value
            Dim d = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(_Immagine.Name)
            Dim ddd = [Enum].GetValues(GetType(BarCodeSymbology))
            VGridControl2.BeginDataUpdate()
            ' "BARCODE" holds a position in the enum array, not the enum value itself. For
            ' example, 2 selects the third symbology. If any of the five keys is missing, the
            ' setter throws.
            row.Properties.Value = ddd(d("BARCODE"))
            row11.Properties.Value = d("ID")
            row13.Properties.Value = d("NC")
            row12.Properties.Value = d("NT")
            row2.Properties.Value = d("IR")
            VGridControl2.EndDataUpdate()

        End Set
    End Property

    Public Property Testo As TXTextControl.TextControl
        Get
            Return _Testo
        End Get
        Set(ByVal value As TXTextControl.TextControl)
            _Testo = value
        End Set
    End Property

    Private Sub SimpleButton4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SimpleButton4.Click

        ' Closing and posting the active editor commits a value still being edited, so the rows
        ' read below are current.
        VGridControl2.CloseEditor()
        VGridControl2.PostEditor()

        Dim H As New Dictionary(Of String, Object)
        Dim b As Integer = 0
        Dim ddd = [Enum].GetValues(GetType(BarCodeSymbology))
        ' This linear search maps the chosen symbology back to its position. If nothing matches, b
        ' stays 0, so the first symbology is saved.
        For i As Integer = 0 To UBound(ddd, 1)
            If row.Properties.Value = ddd(i) Then
                b = i
                Exit For
            End If
        Next

        H.Add("BARCODE", b)
        H.Add("ID", row11.Properties.Value)
        H.Add("NC", row13.Properties.Value)
        H.Add("NT", row12.Properties.Value)
        H.Add("IR", row2.Properties.Value)
        ' The whole Name is replaced. The keys must match the ones the Immagine setter reads.
        _Immagine.Name = JsonConvert.SerializeObject(H)
        Me.Close()
    End Sub

    Private Sub RepositoryItemButtonEdit1_ButtonPressed(ByVal sender As System.Object, ByVal e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) Handles RepositoryItemButtonEdit1.ButtonPressed
        Using FTestoStampa As New FSceltaCampoStampa
        FTestoStampa.Scp = Scp
        FTestoStampa.ShowDialog()

        ' An IDSQL of -1 means no field was chosen, so the rows are left unchanged. The row index
        ' row2 is never set by the picker.
        If FTestoStampa.IDSQL <> -1 Then
            VGridControl2.BeginDataUpdate()
            row11.Properties.Value = FTestoStampa.IDSQL
            row13.Properties.Value = FTestoStampa.Campo.NomeCampo
            row12.Properties.Value = FTestoStampa.Campo.NomeTabella
            VGridControl2.EndDataUpdate()
        End If
        End Using
    End Sub

End Class
