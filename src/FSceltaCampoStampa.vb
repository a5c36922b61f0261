''' <summary>
''' Lists the non-deleted fields of each table named by the Scp sources, and closes on a row click,
''' leaving the chosen field object in Campo and its source id in IDSQL.
''' </summary>
Friend Class FSceltaCampoStampa

    Private _Scp As IEditorStampa = Nothing
    ''' <summary>
    ''' Stays -1, with Campo Nothing, when the form closes without a row click.
    ''' </summary>
    Public IDSQL As Integer = -1
    Public Campo As CDati.CCampo = Nothing

    Public Sub New()

        ' Chiamata richiesta da Progettazione Windows Form.
        InitializeComponent()
        Me.Text = MMain.NT.TR("FIELDCHOISE")
        ' Aggiungere il codice di inizializzazione dopo la chiamata a InitializeComponent()
    End Sub

    Public Property Scp As IEditorStampa
        Get
            Return _Scp
        End Get
        Set(value As IEditorStampa)
            _Scp = value
            With CSelettoreCampo1
                CSelettoreCampo1.ResettaTabella()
                For Each RigMask As Dictionary(Of String, Object) In _Scp.StringheSQL
                    ' Doubling single quotes keeps a table name containing an apostrophe from
                    ' breaking the query.
                    Dim DaTabella As DataTable = MMain.NT.Sistema.Tabella("SELECT * FROM so_fields WHERE tablename='" & Replace(Convert.ToString(RigMask("tablename")), "'", "''") & "' AND eli=0")
                    For Each RigCampo As DataRow In DaTabella.Rows
                        .AggiungiRiga(
                            RigMask("tablename"),
                            RigCampo("fieldname"),
                            New Object() {"[" & RigCampo("fieldname") & "]",
                            0,
                            MMain.DB.CreaCCampo(RigCampo),
                            RigMask("id")})
                    Next
                Next
                CSelettoreCampo1.ApplicaTabella()
            End With
        End Set
    End Property

    Private Sub CSelettoreCampo1_ClickRiga(Selettore As CSelettoreCampo, Riga As DataRow, Oggetto() As Object) Handles CSelettoreCampo1.ClickRiga
        Campo = Oggetto(2)
        IDSQL = Oggetto(3)
        Me.Close()
    End Sub
End Class
