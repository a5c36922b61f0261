''' <summary>
''' A message dialog that shows text, an optional icon and up to three buttons, then reports which
''' button closed it. Imposta sets the title, message and icon, and sets up the buttons. Each
''' visible button gets a caption, translated through MMain.NT.TR, and a TipoMessaggio value stored
''' in its Tag. Each click handler copies its button's Tag into Valore and closes the form. Callers
''' should call Imposta before showing the form and read Valore after it closes.
''' </summary>
Friend Class FMessaggio
    Public Enum TipoIcona
        Nessuna
        Info
        Domanda
        Critico
        Errore
    End Enum
    Public Enum TipoPulsanti
        Nessuno
        OK
        OKAnnulla
        SINO
        SINOAnnulla
        PulsanteAnnulla
    End Enum
    Public Enum TipoMessaggio
        Nessuno
        Si
        No
        Ok
        Annulla
    End Enum
    ''' <summary>
    ''' Stays Nessuno if the form is closed without a button, for example from the title bar.
    ''' </summary>
    Public Valore As TipoMessaggio = TipoMessaggio.Nessuno

    ''' <summary>
    ''' TestoPulsante is used only by the PulsanteAnnulla layout; the other layouts use translated
    ''' captions.
    ''' </summary>
    Public Sub Imposta(Messaggio As String, Pulsanti As TipoPulsanti, Icona As TipoIcona, Optional TestoPulsante As String = "OK")
        Me.Text = MMain.NomeProgramma
        Me.Label1.Text = Messaggio
        Select Case Icona
            Case TipoIcona.Nessuna
                Me.PictureBox1.Image = Nothing
            Case TipoIcona.Info
                Me.PictureBox1.Image = My.Resources.Resources.info_128
            Case TipoIcona.Critico
                Me.PictureBox1.Image = My.Resources.Resources.risk_128
            Case TipoIcona.Domanda
                Me.PictureBox1.Image = My.Resources.Resources.help_128
            Case TipoIcona.Errore
                Me.PictureBox1.Image = My.Resources.Resources.close_128
        End Select
        ' Branches only hide the buttons they don't use and never set Visible back to True.
        ' Nessuno matches no Case, so the buttons keep their current captions, visibility and
        ' Tags.
        Select Case Pulsanti
            Case TipoPulsanti.OK
                Me.NavAnnulla.Visible = False
                Me.NavNO.Visible = False
                Me.NavSI.Caption = MMain.NT.TR("OK")
                Me.NavSI.Tag = TipoMessaggio.Ok
            Case TipoPulsanti.OKAnnulla
                Me.NavNO.Visible = False
                Me.NavSI.Caption = MMain.NT.TR("OK")
                Me.NavAnnulla.Caption = MMain.NT.TR("CANCEL")
                Me.NavSI.Tag = TipoMessaggio.Ok
                Me.NavAnnulla.Tag = TipoMessaggio.Annulla
            Case TipoPulsanti.SINO
                Me.NavAnnulla.Visible = False
                Me.NavSI.Caption = MMain.NT.TR("YES")
                Me.NavNO.Caption = MMain.NT.TR("NO")
                Me.NavSI.Tag = TipoMessaggio.Si
                Me.NavNO.Tag = TipoMessaggio.No
            Case TipoPulsanti.SINOAnnulla
                Me.NavSI.Caption = MMain.NT.TR("YES")
                Me.NavNO.Caption = MMain.NT.TR("NO")
                Me.NavAnnulla.Caption = MMain.NT.TR("CANCEL")
                Me.NavSI.Tag = TipoMessaggio.Si
                Me.NavNO.Tag = TipoMessaggio.No
                Me.NavAnnulla.Tag = TipoMessaggio.Annulla
            Case TipoPulsanti.PulsanteAnnulla
                Me.NavNO.Visible = False
                ' The custom caption is not translated, but clicking this button still reports Ok.
                Me.NavSI.Caption = TestoPulsante
                Me.NavAnnulla.Caption = MMain.NT.TR("CANCEL")
                Me.NavSI.Tag = TipoMessaggio.Ok
                Me.NavAnnulla.Tag = TipoMessaggio.Annulla
        End Select
    End Sub

    Private Sub NavSI_ElementClick(sender As Object, e As DevExpress.XtraBars.Navigation.NavElementEventArgs) Handles NavSI.ElementClick
        ' If the Tag was never set, converting Nothing gives the enum's default value, Nessuno.
        Valore = CType(Me.NavSI.Tag, TipoMessaggio)
        Me.Close()
    End Sub

    Private Sub NavNO_ElementClick(sender As Object, e As DevExpress.XtraBars.Navigation.NavElementEventArgs) Handles NavNO.ElementClick
        Valore = CType(Me.NavNO.Tag, TipoMessaggio)
        Me.Close()
    End Sub

    Private Sub NavAnnulla_ElementClick(sender As Object, e As DevExpress.XtraBars.Navigation.NavElementEventArgs) Handles NavAnnulla.ElementClick
        Valore = CType(Me.NavAnnulla.Tag, TipoMessaggio)
        Me.Close()
    End Sub

End Class
