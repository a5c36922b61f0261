' Shows a warning dialog when a free, cloud or user limit is reached, lets the user start the
' matching upgrade or renewal, and in the cloud case lets an administrator convert the database to
' local. Callers should set CodiceErrore before Tipo, because the Tipo setter picks the cloud
' message from the stored error code. The click handlers read both stored values again when a
' button is pressed.
Imports DevExpress.XtraBars.Navigation

Friend Class FSpaziofinito
    Public Enum TipoFinito
        Nessuno
        Gratis
        Cloud
        QuasiGratis
        Utenti
    End Enum
    ''' <summary>
    ''' Public as a field, so it can be changed without the Tipo property's visual updates; the
    ''' NavIndietro click handler reads this field.
    ''' </summary>
    Public _tipo As TipoFinito = TipoFinito.Nessuno
    ''' <summary>
    ''' Compared as text against "413", "414" and "420"; any other code leaves the cloud message
    ''' unchanged.
    ''' </summary>
    Private _CodiceErrore As String = ""

    Sub New()
        ' Chiamata richiesta da Progettazione Windows Form.
        InitializeComponent()
        ' Aggiungere le eventuali istruzioni di inizializzazione dopo la chiamata a InitializeComponent().
        NavChiudi.Caption = NT.TR("CLOSE")
        NavIndietro.Caption = NT.TR("VISITSITE")
        NavButton2.Caption = NT.TR("CLOUDTOLOCAL")
        Text = NomeProgramma
        ' This visibility holds only until Tipo is assigned, which makes the button visible in
        ' every branch.
        NavIndietro.Visible = Not BloccaPagamenti
    End Sub

    Public WriteOnly Property CodiceErrore As String
        Set(ByVal value As String)
            _CodiceErrore = value
        End Set
    End Property


    Private Sub NavChiudi_ElementClick(ByVal sender As Object, ByVal e As NavElementEventArgs) Handles NavChiudi.ElementClick
        Close()
    End Sub

    ''' <summary>
    ''' Maps the current type to a purchase action and then closes; with Nessuno it only closes.
    ''' Example: Cloud with code "420" renews the subscription, while Cloud with "413" opens the
    ''' cloud upgrade.
    ''' </summary>
    Private Sub NavIndietro_ElementClick(ByVal sender As Object, ByVal e As NavElementEventArgs) Handles NavIndietro.ElementClick
        If _tipo = TipoFinito.Gratis Or _tipo = TipoFinito.QuasiGratis Then FM.UpgradeVersione()
        If _tipo = TipoFinito.Utenti Then FM.UpgradeCloud()
        If _tipo = TipoFinito.Cloud Then
            If _CodiceErrore = "420" Then
                FM.RinnovaAbbonamentoCloud()
            Else
                FM.UpgradeCloud()
            End If
        End If
        Close()
    End Sub

    Private Sub NavButton2_ElementClick(ByVal sender As Object, ByVal e As NavElementEventArgs) Handles NavButton2.ElementClick
        ' Any answer other than No starts the conversion; if it fails, the dialog stays open while
        ' the error is shown.
        If NT.CBOX(NT.TR("CLOUDTOLOCALQUEST"), FMessaggio.TipoPulsanti.SINO, FMessaggio.TipoIcona.Critico, "OK") <> FMessaggio.TipoMessaggio.No Then
            If FM.TrasformaInLocale(Errore) = False Then
                FM.VisualizzaErrore(Errore.MessaggioErrore)
            Else
                FM.VisualizzaConferma(NT.TR("DBCONVLOCAL"))
                Close()
            End If
        End If
    End Sub

    Public WriteOnly Property Tipo As TipoFinito
        Set(ByVal value As TipoFinito)
            ' Stored first, so the click handlers act on the same type that is displayed.
            _tipo = value
            If value = TipoFinito.Gratis Then
                PictureBox1.Image = My.Resources.Resources.diskette_warning128
                Label1.Text = NT.TR("ENDDATAFREE")
                TileNavPane1.Appearance.BackColor = Color.IndianRed
            End If
            If value = TipoFinito.QuasiGratis Then
                PictureBox1.Image = My.Resources.Resources.diskette_warning128
                Label1.Text = NT.TR("WARNINGFREEVERSION")
                TileNavPane1.Appearance.BackColor = Color.DarkOrange
            End If
            If value = TipoFinito.Utenti Then
                PictureBox1.Image = My.Resources.Resources.cloud_warning128
                Label1.Text = NT.TR("ENDUSERCLOUD")
                TileNavPane1.Appearance.BackColor = Color.IndianRed
                NavIndietro.Caption = NT.TR("BUTTONADDUSERCLOUD")
            End If
            ' The conversion button is only revealed here, and only for an administrator.
            If value = TipoFinito.Cloud Then
                PictureBox1.Image = My.Resources.Resources.cloud_warning128
                If NT.Sistema.Amministratore Then NavButton2.Visible = True
                If _CodiceErrore = "413" Then
                    Label1.Text = NT.TR("ENDDATACLOUD")
                    TileNavPane1.Appearance.BackColor = Color.IndianRed
                End If
                If _CodiceErrore = "420" Then
                    Label1.Text = NT.TR("ENDTIMECLOUD")
                    TileNavPane1.Appearance.BackColor = Color.IndianRed
                End If
                If _CodiceErrore = "414" Then
                    Label1.Text = NT.TR("")
                    TileNavPane1.Appearance.BackColor = Color.IndianRed
                End If

            End If
            ' Appends to the label rather than replacing it, so each further assignment of Tipo
            ' adds another line.
            If BloccaPagamenti = False Then
                Label1.Text = Label1.Text & vbCrLf & NT.TR("VISITSITE")
                NavIndietro.Visible = True
            Else
                Label1.Text = Label1.Text & vbCrLf & NT.TR("CONTACTDEALER")
                If NT.SuperU Then
                    NavIndietro.Visible = True
                Else
                    NavIndietro.Visible = True
                End If
            End If
        End Set
    End Property
End Class
