Friend Class FSceltaSuTabella
    'Questo form serve ad effettuare una scelta su una CTabella che viene riempita dal chiamante
    'ci sono due proprietà indispensabili per selezionare il risultato
    'di questo form, bisogna guardare ChiusoConX se vale false vuol dire che e' stato premuto OK (o è stata fatta una selezione singola)
    'La variabile Validato serve per capire se all'interno dell'evento ValidazionePreChiusura è stato validato o invalidato, normalmente
    'si deve mettere questa variabile a False se non si vuole che chiuda la maschera.
    Public ChiusoConX As Boolean = True
    Public Validato As Boolean = True

    Public RigaSelezionata As DataRow = Nothing

    Public Sub New()

        ' Chiamata richiesta da Progettazione Windows Form.
        InitializeComponent()

        ' Aggiungere le eventuali istruzioni di inizializzazione dopo la chiamata a InitializeComponent().
        CTabella1.VisualizzaBottoniSettaggi = False

        CTabella1.VistaGriglia.OptionsCustomization.AllowColumnMoving = False
        CTabella1.VistaGriglia.OptionsCustomization.AllowColumnResizing = False
        CTabella1.VistaGriglia.OptionsCustomization.AllowFilter = False
        CTabella1.VistaGriglia.OptionsCustomization.AllowSort = False

        Me.LookAndFeel.SkinName = SkinFinestra

        Me.BackColor = NT.ColoreSfondo
        Me.TableLayoutPanel1.BackColor = NT.ColoreSfondo
        CTabella1.Sfondo = NT.ColoreSfondo


        Me.SimpleButton4.Text = NT.TR("OK")
    End Sub

    Public Event ValidazionePreChiusura(Finestra As FSceltaSuTabella)

    Private Sub SimpleButton4_Click(sender As Object, e As EventArgs) Handles SimpleButton4.Click

        ' Commit any cell still being edited, so the ValidazionePreChiusura handler reads the
        ' typed value and not the old one.
        CTabella1.VistaGriglia.CloseEditor()
        CTabella1.VistaGriglia.PostEditor()
        ' Reset before raising, so a False left by an earlier rejected attempt cannot block this
        ' one. The handler sets it to False to keep the form open.
        Validato = True
        RaiseEvent ValidazionePreChiusura(Me)
        If Validato Then
            ' ChiusoConX stays True for Annulla or the window X. It becomes False only on a
            ' validated close.
            ChiusoConX = False
            Me.Close()
        End If
    End Sub

    Private Sub CTabella1_ClickRiga(Tabella As CTabella, Riga As DataRow, e As MouseEventArgs) Handles CTabella1.ClickRiga
        If _SelezioneSingola Then
            ' Assigned before the event, so the handler can inspect the clicked row. It stays
            ' assigned even if the handler rejects it.
            RigaSelezionata = Riga
            Validato = True
            RaiseEvent ValidazionePreChiusura(Me)
            If Validato Then
                ChiusoConX = False
                Me.Close()
            End If
        End If
    End Sub

    Private _SelezioneSingola As Boolean = False
    ''' <summary>
    ''' Set this before showing the form. Setting True never turns SelezioneMultipla back off.
    ''' </summary>
    Public WriteOnly Property SelezioneSingola As Boolean
        Set(value As Boolean)

            _SelezioneSingola = value
            If value Then
                ' Height 0 hides the button row, so a single click is the only way to confirm.
                Me.TableLayoutPanel1.RowStyles(1).Height = 0
                CTabella1.VisualizzaBottoni = False
                CTabella1.EvidenziaSelezione = True
                CTabella1.VistaGriglia.OptionsSelection.EnableAppearanceFocusedCell = False
                CTabella1.VistaGriglia.OptionsSelection.EnableAppearanceFocusedRow = False
                CTabella1.VistaGriglia.OptionsCustomization.AllowFilter = False
                CTabella1.VistaGriglia.OptionsCustomization.AllowSort = False
                CTabella1.VistaGriglia.OptionsCustomization.AllowColumnMoving = False
                CTabella1.VistaGriglia.OptionsCustomization.AllowColumnResizing = False
            Else
                CTabella1.SelezioneMultipla = True
                Me.TableLayoutPanel1.RowStyles(1).Height = 52
            End If
        End Set
    End Property

    Public LinkGuida As String = ""
    Private Sub SimpleButton1_Click(sender As Object, e As EventArgs) Handles SimpleButton1.Click
        ' An empty LinkGuida does nothing and shows no error.
        If LinkGuida <> "" Then
            If Not NT.LinkRedirect(LinkGuida, Errore) Then
                FM.VisualizzaErrore(Errore.MessaggioErrore)
            End If
        End If
    End Sub

    Private Sub CTabella1_PremutoGuida(sender As Object) Handles CTabella1.PremutoGuida
        If LinkGuida <> "" Then
            If Not NT.LinkRedirect(LinkGuida, Errore) Then
                FM.VisualizzaErrore(Errore.MessaggioErrore)
            End If
        End If
    End Sub

    Private Sub SimpleButton2_Click(sender As Object, e As EventArgs) Handles SimpleButton2.Click
        Me.Close()
    End Sub

    Private Sub CTabella1_DoppioClickRiga(Sender As CTabella, Riga As DataRow) Handles CTabella1.DoppioClickRiga
        ' This only acts in single-pick mode, and does the same as the OK button.
        If _SelezioneSingola Then

            'Intercetto doppio click stesso comportamento del pulsante OK
            CTabella1.VistaGriglia.CloseEditor()
            CTabella1.VistaGriglia.PostEditor()
            Validato = True
            RaiseEvent ValidazionePreChiusura(Me)
            If Validato Then
                ChiusoConX = False
                Me.Close()
            End If
        End If
    End Sub
End Class
