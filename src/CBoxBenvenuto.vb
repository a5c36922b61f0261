''' <summary>
''' A clickable welcome-page tile whose picture and two labels run an action on the owning
''' CBenvenuto page. Azione and Parametro describe that action. Setting either one calls
''' SistemaClick, so the cursors match the current pair whichever is set first. A click on
''' PictureBox1, Label1 or Label2 sends the same pair to PaginaBenvenuto.EseguiAzione, so
''' PaginaBenvenuto must be assigned before the tile can be clicked.
''' </summary>
Friend Class CBoxBenvenuto
    Public Enum TipoAzione
        Nessuna
        ApriOpzioni
        NuovaScheda
        ApriLink
        Nonusato
        NuovoDatabase
        ApriInfo
        UpgradeCloud
        ApriSezione
        ApriTabInfo
    End Enum

    ''' <summary>
    ''' The page that carries out the tile's action. It is read only when one of the three click
    ''' handlers runs.
    ''' </summary>
    Public PaginaBenvenuto As CBenvenuto = Nothing
    Private _Azione As TipoAzione = TipoAzione.Nessuna
    Public Property Azione As TipoAzione
        Get
            Return _Azione
        End Get
        Set(value As TipoAzione)
            _Azione = value
            SistemaClick()
        End Set
    End Property
    Private _Parametro As String = ""
    Public Property Parametro As String
        Get
            Return _Parametro
        End Get
        Set(value As String)
            _Parametro = value
            SistemaClick()
        End Set
    End Property

    Private _LinkGuida As String = ""
    Public Property LinkGuida As String
        Get
            Return _LinkGuida
        End Get
        Set(value As String)
            _LinkGuida = value
        End Set
    End Property

    Private _LinkVideo As String = ""
    Public Property LinkVideo As String
        Get
            Return _LinkVideo
        End Get
        Set(value As String)
            _LinkVideo = value
        End Set
    End Property
    Public Sub New()
        InitializeComponent()
    End Sub
    ''' <summary>
    ''' All three cursors are reset to Default first. The hand is then shown for every action except
    ''' Nessuna, and NuovaScheda gets it only with a non-empty Parametro. For example, NuovaScheda
    ''' with "" keeps Default, while NuovaScheda with a value switches all three to Hand.
    ''' </summary>
    Public Sub SistemaClick()
        PictureBox1.Cursor = Cursors.Default
        Label1.Cursor = Cursors.Default
        Label2.Cursor = Cursors.Default
        Select Case _Azione
            Case TipoAzione.Nessuna
                PictureBox1.Cursor = Cursors.Default
                Label1.Cursor = Cursors.Default
                Label2.Cursor = Cursors.Default
            Case TipoAzione.NuovaScheda
                If _Parametro <> "" Then
                    PictureBox1.Cursor = Cursors.Hand
                    Label1.Cursor = Cursors.Hand
                    Label2.Cursor = Cursors.Hand
                End If
            Case Else
                PictureBox1.Cursor = Cursors.Hand
                Label1.Cursor = Cursors.Hand
                Label2.Cursor = Cursors.Hand
        End Select
    End Sub
    Public Sub SistemaBottoni()

    End Sub

    ''' <summary>
    ''' Opens LinkVideo after replacing each *LANG* marker with NT.Lingua. If Process.Start fails,
    ''' the message is shown through FM.VisualizzaErrore instead of being raised.
    ''' </summary>
    Private Sub Label4_Click(sender As Object, e As EventArgs)
        Try
            Process.Start(Replace(_LinkVideo, "*LANG*", NT.Lingua))
        Catch ex As Exception
            FM.VisualizzaErrore(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Works the same way as the video link, but uses LinkGuida.
    ''' </summary>
    Private Sub Label3_Click(sender As Object, e As EventArgs)
        Try
            Process.Start(Replace(_LinkGuida, "*LANG*", NT.Lingua))
        Catch ex As Exception
            FM.VisualizzaErrore(ex.Message)
        End Try
    End Sub

    Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click
        PaginaBenvenuto.EseguiAzione(_Azione, _Parametro)
    End Sub

    Private Sub Label1_Click(sender As Object, e As EventArgs) Handles Label1.Click
        PaginaBenvenuto.EseguiAzione(_Azione, _Parametro)
    End Sub

    Private Sub Label2_Click(sender As Object, e As EventArgs) Handles Label2.Click
        PaginaBenvenuto.EseguiAzione(_Azione, _Parametro)
    End Sub

End Class
