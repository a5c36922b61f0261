' Sets up the wizard form when it opens, choosing the starting tab page, title and navigation
' buttons from the flow stored in Storia. For flows that add a database or template, it records
' the current system's name and credentials so that FStart_Closing can reopen that system later.
' For a new cloud database it looks for a default template package. If one is found, it unzips it
' into the temp folder, reads the seed from the extracted estrazione.txt JSON and jumps to the
' naming page; otherwise it loads the online templates. CreaAccountLocale builds an unregistered
' local account from the name typed in CTestone1.
Imports System.IO

Partial Friend Class FStart
    Inherits DevExpress.XtraEditors.XtraForm

    ''' <summary>
    ''' Stores the template path in CTestone9 and selects option 3 of RadioGroup3, which
    ''' RadioGroup3_SelectedIndexChanged treats as the one that enables CTestone9.
    ''' </summary>
    Public WriteOnly Property FileTemplate As String
        Set(value As String)
            CTestone9.TestoInserito = value
            RadioGroup3.SelectedIndex = 3
        End Set
    End Property


    Private Sub FStart_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' Stays True while the form is open; FStart_Closing sets it back to False.
        MMain.SaltaControlloGratis = True

        ' With the headers hidden, pages change only when code assigns SelectedTabPage.
        XtraTabControl1.ShowTabHeader = DevExpress.Utils.DefaultBoolean.False

        RadioGroup1.SelectedIndex = 1
        ' Storia is rewritten to NuovaInstallazione and AggiuntaAccount is set here, but Exit Sub
        ' skips the NuovaInstallazione block below, so the welcome screen setup does not run on
        ' this path.
        If Storia = TipoStoria.AggiuntaNuovoAccount Then
            XtraTabControl1.SelectedTabPage = XtraTabPage5
            Titolo = NT.TR("SELECTTYPEACCOUNT")
            RadioGroup1.Properties.Items(0).Enabled = False
            RadioGroup1.SelectedIndex = 1
            RadioGroup1.Properties.Items(1).Description = NT.TR("ACCOUNTEXIST")
            NavIndietro.Visible = False
            Storia = TipoStoria.NuovaInstallazione
            AggiuntaAccount = True
            Exit Sub
        ElseIf Storia = TipoStoria.AggiungiDataBase Then

            ' These saved values let FStart_Closing reopen the previous system if a different one
            ' is active when the form closes.
            If Not IsNothing(NT.Sistema) Then
                VecchioSistema = NT.Sistema.NomeSistema
                UserVecchioSistema = NT.Sistema.NomeUtente
                PasswordVecchioSistema = NT.Sistema.PassWordUtente
            End If


            ' The download runs only when the current account has a mail address; a Nothing result
            ' leaves CModelliOnLine1 unchanged.
            If NT.AccountMCP(NT.AccountAttuale).MailAccount <> "" Then
                FM(NT.TR("MYSECTION"), NT.TR("DOWNLOADMYNIOS")) = True
                Dim MyNios = New CSincro().RecuperMyNios(NT.AccountMCP(NT.AccountAttuale), Errore)
                FM("", "") = False

                If Not IsNothing(MyNios) Then
                    CModelliOnLine1.DatiMyIxrirex = MyNios
                End If


            End If


                Titolo = NT.TR("SELECTTYPEDB")
            NavIndietro.Visible = False
            XtraTabControl1.SelectedTabPage = XtraTabPage8
        ElseIf Storia = TipoStoria.AggiungiTemplate Or Storia = TipoStoria.AggiungiTemplateDAFile Then

            If Not IsNothing(NT.Sistema) Then
                VecchioSistema = NT.Sistema.NomeSistema
                UserVecchioSistema = NT.Sistema.NomeUtente
                PasswordVecchioSistema = NT.Sistema.PassWordUtente
            End If

            Titolo = NT.TR("")
            RadioGroup2.SelectedIndex = 0
            NavIndietro.Visible = False
            CTestone8.Visible = False

            XtraTabControl1.SelectedTabPage = XtraTabPage10

            LabelControl14.Text = NT.TR("")
        End If
        ' This is a separate If from the chain above, so it runs after any Storia-specific branch
        ' that did not exit early.
        If Storia = TipoStoria.NuovaInstallazione Then
            NUOVO = True

            If SchermateIniziali Then
                XtraTabControl1.SelectedTabPage = XtraTabPage1
            Else
                XtraTabControl1.SelectedTabPage = XtraTabPage5
            End If

            NavIndietro.Visible = False
            Titolo = NT.TR("PRESSFORWTOGO")
            Label1.Text = NT.TRI("WELCOME1")
            Label2.Text = NT.TRI("WELCOMEDESC1")
            ' The translated description uses "*A*" as its line-break marker.
            Label2.Text = Replace(Label2.Text, "*A*", vbNewLine)

            Label1.ForeColor = SchermataInizialefc1
            Label1.BackColor = SchermataInizialebk1

            TableLayoutPanel3.BackColor = Label1.BackColor
            Panel11.BackColor = Label1.BackColor
            Label2.BackColor = Label1.BackColor

            Label2.ForeColor = Label1.ForeColor

        ElseIf Storia = TipoStoria.NuovoDataBaseCloud Then

            If Not IsNothing(NT.Sistema) Then
                VecchioSistema = NT.Sistema.NomeSistema
                UserVecchioSistema = NT.Sistema.NomeUtente
                PasswordVecchioSistema = NT.Sistema.PassWordUtente
            End If

            NavIndietro.Visible = False

            VisualizzaAttesa(NT.TR("LOADTEMPLATEONLINE"), NT.TR("UPLOADTEMPONLINE")) = True
            Dim TemplatePredefinito As String = NT.CercaTemplateDefault()
            VisualizzaAttesa("", "") = False

            ' An empty path from CercaTemplateDefault sends the user to the online template list;
            ' if that list fails to load, the error is shown and the form closes.
            If TemplatePredefinito = "" Then

                Titolo = NT.TR("SELECTMODELDB")
                If Not CaricaTemplateOnLine() Then
                    FM.VisualizzaErrore(Errore.MessaggioErrore)
                    Me.Close()
                End If
            Else

                ' carica il template predefinito

                NT.SvuotaTEMP()
                ' The temp folder is emptied just before this, so the extracted files are the only
                ' ones there; estrazione.txt must sit at the archive root.
                Using Zip As Ionic.Zip.ZipFile = Ionic.Zip.ZipFile.Read(TemplatePredefinito)
                    Zip.ExtractAll(NT.PercorsoTemp)
                End Using

                Dim RecuperoDati As Dictionary(Of String, Object) = Newtonsoft.Json.JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(File.ReadAllText(NT.PercorsoTemp & "estrazione.txt"))

                ' The seed starts as the current system's seed, or empty when there is no system.
                ' A "SEED" entry under "data" in the package JSON overrides it.
                Dim SemeAttuale As String = If(IsNothing(NT.Sistema), "", NT.Sistema.Seme)

                If RecuperoDati.ContainsKey("data") Then
                    Dim obj = CType(RecuperoDati("data"), Newtonsoft.Json.Linq.JObject)
                    If obj.TryGetValue("SEED", Nothing) Then
                        SemeAttuale = obj("SEED")
                    End If
                End If

                CModelliOnLine1.SemeTemplate = SemeAttuale

                Titolo = NT.TR("INSERTNAMEDBTOCREATE")
                LabelControl14.Text = NT.TR("")
                PictureBox17.Image = My.Resources.Resources.database256

                CTestone7.TestoInserito = ""
                CTestone10.TestoInserito = ""
                CTestone8.Visible = False

                XtraTabControl1.SelectedTabPage = XtraTabPage10

            End If

        End If

        ' This check is independent of the chain above: it prefills the label from SSistema, locks
        ' the field and shows page 4.
        If Storia = TipoStoria.TrasformaInSQLServer Then
            CTestone10.TestoInserito = SSistema.Etichetta
            CTestone10.Enabled = False
            XtraTabControl1.SelectedTabPage = XtraTabPage4
        End If


    End Sub

    ''' <summary>
    ''' Resets the error first. On success it returns settings with no token, id 0, no mail, the
    ''' translated default password, an empty system list and UtenteRegistrato False. On an
    ''' exception it sets code E109 and returns Nothing.
    ''' </summary>
    Public Function CreaAccountLocale(ByRef errore As CPocketSell.CErrore) As CPocketSell.CSettaggi
        errore.Reset()

        Try
            CreaAccountLocale = New CPocketSell.CSettaggi With {.TokenAccount = "", .NomeAccount = CTestone1.TestoInserito, .IdAccount = 0, .MailAccount = "",
                .PasswordAccount = NT.TR("ADMINB"), .Sistemi = New List(Of CSistema), .UtenteRegistrato = False}
        Catch ex As Exception
            With errore
                .CodiceErrore = "E109"
                .MessaggioErrore = ex.Message
            End With
            CreaAccountLocale = Nothing
        End Try

    End Function


End Class
