Imports System.ComponentModel
Imports System.IO
Imports Newtonsoft.Json
Imports TXTextControl
Imports System.Net
Imports Zenrerex.CDati
Imports Zenrerex.CPocketSell

Partial Friend Class FStart
    Inherits DevExpress.XtraEditors.XtraForm

    ''' <summary>
    ''' Names the wizard flow; FStart_Load branches on this value to choose the first page.
    ''' </summary>
    Enum TipoStoria
        Nessuna
        AggiungiDataBase
        AggiuntaNuovoAccount
        NuovaInstallazione
        AggiungiTemplate
        AggiungiTemplateDAFile
        NuovoDataBaseCloud
        TrasformaInSQLServer
    End Enum

    Private Sub ConfiguraDataBase()

        Try

            ' Rows in so_fields for tablename 'info' mean the database defines an info table, so a
            ' CDettaglioMobile editor is built for it on SSistema.
            Dim DSInfo As DataTable = SSistema.Tabella("SELECT * FROM so_fields WHERE tablename='info'")
            If DSInfo.Rows.Count > 0 Then
                EsisteInfo = True
                SSistema.CategoriaUtente = CDati.CUtente.Categoria.CategoriaAdmin
                Info = New CDettaglioMobile
                ' Both the load and save targets of Info, and the global NT.Sistema, now point to
                ' the new system; FStart_Closing compares NT.Sistema with VecchioSistema.
                NT.Sistema = SSistema
                Info.SistemaSalva = SSistema
                Info.SistemaCarica = SSistema
                ' Collapses the first layout row of the detail control to zero height.
                Info.LA.RowStyles(0).Height = 0

                Me.PanelControl2.Controls.Clear()
                Me.PanelControl2.Controls.Add(Info)
                Info.NomeTabella = "info"
                Info.LA.RowStyles.Item(3).Height = 0 ' annullo cliente fornitore
                Dim ListaCampi As List(Of String) = New List(Of String)(Info.ElencoCampi.Keys)
                For Each NomeCampo In ListaCampi
                    ' Every field of the info editor is set to full width.
                    Info.ElencoCampi(NomeCampo).Larghezza = CCampo.TipLarghezza.Totale
                Next
                Info.Dock = DockStyle.Fill
                ' attenzione, la tabella info non può avere record creati all'avvio, perchè il record viene creato in modo automatico
                ' e si usa il GUID del record. Quindi legge l'info della record esistente, quando inizializza il db
                ' quindi dentro la tabella info che viene creata, non deve essere inserito alcun record alla partenza
                ' occhio! non mettere nel db di defalut la pressenza di record info!
                Dim DTinfo As DataTable = SSistema.Tabella("SELECT * FROM info ORDER by TID desc")
                ' The newest record, the one with the highest TID, supplies the GGUID. With no
                ' rows, Info keeps whatever GGUID it already has.
                If DTinfo.Rows.Count > 0 Then
                    Info.GGUID = DTinfo.Rows(0)("gguid")
                End If
                Info.RiallineaCampi()
            End If

            ' vado a vedere se ci sono dei contatori da inserire.
            Dim DSContatori As DataTable = SSistema.Tabella("SELECT * FROM so_counters")
            ' Counters are copied into a four-column table for GridControl1, mapping counterlabel
            ' to contatore, countervalue to numero and countermask to maschera, and keeping gguid
            ' for writing back.
            If DSContatori.Rows.Count > 0 Then
                EsisteContatori = True
                Dim Dt As DataTable = New DataTable()
                Dim Col As DataColumn
                Col = New DataColumn()
                Col.ColumnName = "contatore"
                Col.DataType = System.Type.GetType("System.String")
                Dt.Columns.Add(Col)

                Col = New DataColumn()
                Col.ColumnName = "gguid"
                Col.DataType = System.Type.GetType("System.String")
                Dt.Columns.Add(Col)

                Col = New DataColumn()
                Col.ColumnName = "numero"
                Col.DataType = System.Type.GetType("System.Int32")
                Dt.Columns.Add(Col)

                Col = New DataColumn()
                Col.ColumnName = "maschera"
                Col.DataType = System.Type.GetType("System.String")
                Dt.Columns.Add(Col)

                For Each row As DataRow In DSContatori.Rows
                    ' Rows in the Deleted state are skipped, because reading their fields throws.
                    If Not row.RowState = DataRowState.Deleted Then
                        Dim NuovaRiga As DataRow = Dt.NewRow
                        NuovaRiga("gguid") = row("gguid")
                        NuovaRiga("contatore") = row("counterlabel")
                        NuovaRiga("numero") = row("countervalue")
                        NuovaRiga("maschera") = row("countermask")
                        Dt.Rows.Add(NuovaRiga)
                    End If
                Next
                Me.GridControl1.DataSource = Dt
            End If

            Dim DSCostanti As DataTable = SSistema.Tabella("SELECT * FROM so_constant")
            If DSCostanti.Rows.Count > 0 Then
                EsisteCostanti = True
                Dim Dt As DataTable = New DataTable()
                Dim Col As DataColumn
                Col = New DataColumn()
                Col.ColumnName = "descrizione"
                Col.DataType = System.Type.GetType("System.String")
                Dt.Columns.Add(Col)

                Col = New DataColumn()
                Col.ColumnName = "gguid"
                Col.DataType = System.Type.GetType("System.String")
                Dt.Columns.Add(Col)

                Col = New DataColumn()
                Col.ColumnName = "valore"
                Col.DataType = System.Type.GetType("System.String")
                Dt.Columns.Add(Col)

                For Each row As DataRow In DSCostanti.Rows
                    If Not row.RowState = DataRowState.Deleted Then
                        Dim NuovaRiga As DataRow = Dt.NewRow
                        NuovaRiga("gguid") = row("gguid")
                        ' The grid shows the description followed by the key in brackets; for
                        ' example, description Currency with key CUR is shown as "Currency (CUR)".
                        NuovaRiga("descrizione") = row("constantdescription") & " (" & row("constantkey") & ")"
                        NuovaRiga("valore") = row("constantvalue")
                        Dt.Rows.Add(NuovaRiga)
                    End If
                Next
                Me.GridControl2.DataSource = Dt
            End If
            ' If any of the info, counter or constant data exists, the wizard moves to summary
            ' page 17 with Forward relabelled.
            If EsisteInfo Or EsisteContatori Or EsisteCostanti Then
                Titolo = NT.TR("PRESSFORWTOGOCONF")
                Me.NavIndietro.Visible = False
                Me.XtraTabControl1.SelectedTabPage = XtraTabPage17
                VisualizzaAttesa = False
                Me.NavAvanti.Caption = NT.TR("FORWARD")
            ElseIf EsisteInfo Then
                Titolo = NT.TR("INSERTYOURDATA")
                Me.NavIndietro.Visible = False
                Me.XtraTabControl1.SelectedTabPage = XtraTabPage11
                VisualizzaAttesa = False
                Me.NavAvanti.Caption = NT.TR("FORWARD")
            ElseIf EsisteContatori Then
                Titolo = NT.TR("INSERTVALUECOUNTER")
                Me.NavIndietro.Visible = False
                Me.XtraTabControl1.SelectedTabPage = XtraTabPage12
                VisualizzaAttesa = False
                Me.NavAvanti.Caption = NT.TR("FORWARD")
            ElseIf EsisteCostanti Then
                Titolo = NT.TR("CHECKVALUECOUNTER")
                Me.NavIndietro.Visible = False
                Me.XtraTabControl1.SelectedTabPage = XtraTabPage13
                VisualizzaAttesa = False
                Me.NavAvanti.Caption = NT.TR("FORWARD")
            Else
                ' With no info, counters or constants there is nothing to configure, so the wizard
                ' closes.
                Me.Close()
            End If

        Catch ex As Exception
            ' On an exception the error is shown and the wait form hidden, and the current page
            ' stays as it is.
            VisualizzaErrore(ex.Message)
            VisualizzaAttesa = False
        End Try

    End Sub

    Private Sub WebBrowser1_Navigating(sender As Object, e As WebBrowserNavigatingEventArgs)

        ' do stuff if our link needs action
        Dim link = e.Url.ToString
        If InStr(link, "install://") > 0 Then
            e.Cancel = True
            link = Replace(link, "install://", "https://")
            Try
                Dim client = New WebClient()
                ' The response stream is opened before any database work; its text is deserialized
                ' only after a system has been created.
                Dim stream = New StreamReader(client.OpenRead(link))
                VisualizzaAttesa(NT.TR("CREATEDB"), NT.TR("PROGRAMCREATEDB")) = True

                ' When DbLocale is False, a cloud database is created through CSincro.
                If Not DbLocale Then


                    ' Nuovo sistema pacchetto uno contiene sia lo schema sia le quantita della licenza, non posso usare la tabella so_license

                    Dim sincro As New CSincro

                    Dim NomeAccount As String = ""
                    Dim AccountPassword As String = ""

                    ' An existing account takes its credentials from CTestone2/CTestone3, while a
                    ' new account uses CTestone5/CTestone4.
                    If Not NuovoAccount Then
                        NomeAccount = CTestone2.TestoInserito
                        AccountPassword = CTestone3.TestoInserito
                    Else
                        NomeAccount = CTestone5.TestoInserito
                        AccountPassword = CTestone4.TestoInserito
                    End If

                    ' A stored account token takes precedence over name and password when creating
                    ' the cloud database.
                    If SAccount.TokenAccount <> "" Then
                        SSistema = sincro.CreaDataBasePocketSell(SAccount.TokenAccount, CTestone7.TestoInserito, Errore)
                    Else
                        SSistema = sincro.CreaDataBasePocketSell(NomeAccount, AccountPassword, CTestone7.TestoInserito, Errore)
                    End If
                    If IsNothing(SSistema) Then
                        VisualizzaErrore(Errore.MessaggioErrore)
                        VisualizzaAttesa = False
                        Exit Sub
                    End If

                    ' When DB exists, the new system is tied to the account id and appended to
                    ' SAccount.Sistemi before the base schema is built.
                    If Not IsNothing(DB) Then
                        SSistema.IDUtente = SAccount.IdAccount
                        SAccount.Sistemi.Add(SSistema)
                    End If
                    SSistema.Settaggi = SAccount
                    ' The base database is built with the chosen credentials. Only on success is
                    ' the cloud told that the database was created.
                    If Not DB.CreaDataBaseBase(SSistema, NomeAccount, AccountPassword, True, Errore, False) Then
                        VisualizzaErrore(Errore.MessaggioErrore)
                        VisualizzaAttesa = False
                        Exit Sub
                    Else
                        Dim SINCROG As New CSincro
                        SINCROG.InformaCreazionedbCloud(SAccount, SSistema)
                    End If
                Else
                    ' DBTYPE is added empty if missing, so CreaSistemaLocale finds the key; the
                    ' local system is created with "accessi" and TipoDataBase.Access.
                    If Not ParametriDataBase.ContainsKey("DBTYPE") Then
                        ParametriDataBase.Add("DBTYPE", "")
                    End If

                    SSistema = CreaSistemaLocale(SAccount, ParametriDataBase, Not DbLocale, Errore, "accessi", TipoDataBase.Access)
                End If
                ' This check covers both paths; a Nothing system stops here with the error in
                ' Errore.
                If IsNothing(SSistema) Then
                    VisualizzaErrore(Errore.MessaggioErrore)
                    VisualizzaAttesa = False
                    Exit Sub
                End If

                Dim obj As Dictionary(Of String, Object) = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(stream.ReadToEnd())

                ' The seed comes from data.SEED of the downloaded JSON. A missing key throws and
                ' is reported by the Catch below.
                SSistema.Seme = obj("data")("SEED").ToString
                ' so_settings is emptied before the package is installed.
                SSistema.EseguiSQL("DELETE FROM so_settings", Errore, "XXX", False)

                Dim sincr As New CSincro
                ' The package is installed, then the currency fields are changed, then the SO
                ' settings are saved. Each failure shows an error, hides the wait form and stops,
                ' but the last two show Errore.CodiceErrore rather than the message.
                If Not sincr.InstallaPacchetto(SAccount, SSistema, True, obj, False, False, False, False, Errore, Nothing, Nothing, False) Then
                    VisualizzaErrore(Errore.MessaggioErrore)
                    VisualizzaAttesa = False
                    Exit Sub
                End If

                If Not sincr.CambiaCampiValuta(SSistema, Errore) Then
                    VisualizzaAttesa = False
                    VisualizzaErrore(Errore.MessaggioErrore)
                    Return
                End If

                If Not SSistema.SalvaSettaggiSO(Errore) Then
                    VisualizzaErrore(Errore.CodiceErrore)
                    VisualizzaAttesa = False
                    Exit Sub
                End If


                ' Removing first makes Add replace an existing entry of the same name instead of
                ' throwing on a duplicate key.
                If NT.AccountMCP.ContainsKey(SAccount.NomeAccount) Then
                    NT.AccountMCP.Remove(SAccount.NomeAccount)
                End If

                NT.AccountMCP.Add(SAccount.NomeAccount, SAccount)

                ' Writes the whole account dictionary to storage, so the new system is listed next
                ' time.
                If Not NT.SalvaSettaggiMCP(NT.AccountMCP, NT.CNMCP, Errore) Then
                    VisualizzaErrore(Errore.CodiceErrore)
                    VisualizzaAttesa = False
                    Exit Sub
                End If

                VisualizzaAttesa = False
                ' Moves on to the configuration pages for the freshly installed database.
                ConfiguraDataBase()

            Catch ex As Exception
                VisualizzaErrore(ex.Message)
                VisualizzaAttesa = False
            End Try
        End If
    End Sub

    Private Sub RadioGroup1_EditValueChanged(sender As Object, e As EventArgs) Handles RadioGroup1.EditValueChanged
        ' Each option shows its own description and picture; indexes 1 and 2 share the network
        ' picture.
        If RadioGroup1.SelectedIndex = 0 Then
            LabelControl8.Text = NT.TR("DESCLOCALDB")
            PictureBox2.Image = My.Resources.personal_card256
        End If
        If RadioGroup1.SelectedIndex = 1 Then
            LabelControl8.Text = NT.TR("INSERTACCOUNT")
            PictureBox2.Image = My.Resources.network256
        End If

        If RadioGroup1.SelectedIndex = 2 Then
            LabelControl8.Text = NT.TR("CREATENEWACCOUNTD")
            PictureBox2.Image = My.Resources.network256
        End If
    End Sub

    Private Sub RadioGroup2_EditValueChanged(sender As Object, e As EventArgs) Handles RadioGroup2.EditValueChanged
        ' Options 0 and 2 share the same picture but have different descriptions.
        If RadioGroup2.SelectedIndex = 0 Then
            LabelControl12.Text = NT.TR("DESCLOCALDB")
            PictureBox15.Image = My.Resources.database256
        End If
        If RadioGroup2.SelectedIndex = 1 Then
            LabelControl12.Text = NT.TR("DBCONNECTEXIST")
            PictureBox15.Image = My.Resources.connect_to_database256
        End If
        If RadioGroup2.SelectedIndex = 2 Then
            LabelControl12.Text = NT.TR("DESCADVCONNECTION")
            PictureBox15.Image = My.Resources.database256
        End If
    End Sub

    Private Sub NavChiudi_ElementClick(sender As Object, e As DevExpress.XtraBars.Navigation.NavElementEventArgs) Handles NavChiudi.ElementClick
        Me.Close()
    End Sub

    ''' <summary>
    ''' Clears the flag set in FStart_Load. If a previous system was recorded and a different one is
    ''' now active, it finds that system by name in the current account. It reopens it with the
    ''' saved credentials, makes it NT.Sistema again and resets SuperU and SuperW.
    ''' </summary>
    Private Sub FStart_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing

        SaltaControlloGratis = False
        Dim SistemaVecchio As CSistema = Nothing

        If Not VecchioSistema = "" Then
            If Not NT.Sistema.NomeSistema = VecchioSistema Then
                For Each sw As CSistema In NT.AccountMCP(NT.AccountAttuale).Sistemi
                    If sw.NomeSistema = VecchioSistema Then
                        SistemaVecchio = sw
                        Exit For
                    End If
                Next

                SistemaVecchio.ApriSistema(UserVecchioSistema, PasswordVecchioSistema, Errore, False)
                NT.Sistema = SistemaVecchio
                NT.SuperU = False
                NT.SuperW = False
            End If
        End If

        ' NT.InformaNuovaInstallazione is called only when the form closes on page 14 or 15 and
        ' FStart_Load marked the run as a new installation.
        If (XtraTabControl1.SelectedTabPage.Equals(XtraTabPage14) Or XtraTabControl1.SelectedTabPage.Equals(XtraTabPage15)) AndAlso NUOVO Then
            NT.InformaNuovaInstallazione()
        End If

    End Sub

    Private Sub CTestone9_PremutoBottone() Handles CTestone9.PremutoBottone
        Dim ofd As New OpenFileDialog
        ' The translated filter uses "*n*" as the marker for the package extension.
        ofd.Filter = Replace(NT.TR("FILETYPE2"), "*n*", EstensionePacchetto)
        ofd.Title = NT.TR("SELECTPATHTEMPLATEDB")
        ofd.FileName = ""
        ofd.InitialDirectory = NT.PercorsoProgramma & "template\database"
        If ofd.ShowDialog = DialogResult.OK And ofd.FileName <> "" Then
            CTestone9.TestoInserito = ofd.FileName
        End If
    End Sub
    Private Sub CTestone8_PremutoBottone() Handles CTestone8.PremutoBottone
        Dim ofd As New OpenFileDialog
        ofd.Filter = NT.TR("FILEMDB")
        ofd.Title = NT.TR("")
        ofd.FileName = ""
        ' The starting folder is set only in DebugMode; otherwise the dialog picks its own.
        If DebugMode Then ofd.InitialDirectory = NT.PercorsoProgramma & "data"
        If ofd.ShowDialog = DialogResult.OK And ofd.FileName <> "" Then
            CTestone8.TestoInserito = ofd.FileName
        End If
    End Sub

    Private Sub XtraTabControl1_SelectedPageChanged(sender As Object, e As DevExpress.XtraTab.TabPageChangedEventArgs) Handles XtraTabControl1.SelectedPageChanged
        If Me.XtraTabControl1.SelectedTabPage.Equals(Me.XtraTabPage11) Then

            ' Widening and then narrowing the panel raises resize events on the hosted Info
            ' control before its fields are realigned.
            Me.PanelControl2.Width += 10
            Me.PanelControl2.Width -= 10
            Info.RiallineaCampi()
        End If
    End Sub

    ''' <summary>
    ''' A True value closes any visible wait form and opens a new one with the given title and
    ''' description; any other value just closes it. Callers that only hide it can omit both
    ''' arguments.
    ''' </summary>
    Private WriteOnly Property VisualizzaAttesa(Optional Titolo As String = "", Optional Descrizione As String = "") As Object
        Set(value As Object)
            If value = True Then
                If SplashScreenManager1.IsSplashFormVisible Then
                    SplashScreenManager1.CloseWaitForm()
                End If
                SplashScreenManager1.ShowWaitForm()
                SplashScreenManager1.SetWaitFormCaption(Titolo)
                SplashScreenManager1.SetWaitFormDescription(Descrizione)
            Else
                If SplashScreenManager1.IsSplashFormVisible Then
                    SplashScreenManager1.CloseWaitForm()
                End If
            End If
        End Set
    End Property

    Private Sub HyperlinkLabelControl1_Click(sender As Object, e As EventArgs) Handles HyperlinkLabelControl1.Click
        Dim SI As New CSincro
        SI.RecuperaPassword()
    End Sub

    ''' <summary>
    ''' Enter in any of these text boxes acts like pressing Forward.
    ''' </summary>
    Private Sub CTestone1_PremutoInvio() Handles CTestone1.PremutoInvio, CTestone2.PremutoInvio, CTestone3.PremutoInvio, CTestone4.PremutoInvio, CTestone5.PremutoInvio, CTestone6.PremutoInvio, CTestone8.PremutoInvio, CTestone7.PremutoInvio, CTestone9.PremutoInvio
        Avanti()
    End Sub

    Private Sub RadioGroup3_SelectedIndexChanged(sender As Object, e As EventArgs) Handles RadioGroup3.SelectedIndexChanged
        ' Only option 3 enables the template file box, which matches the FileTemplate setter.
        If RadioGroup3.SelectedIndex = 3 Then
            CTestone9.Enabled = True
        Else
            CTestone9.Enabled = False
        End If
    End Sub

    Private Sub WebBrowser1_DocumentCompleted(sender As Object, e As WebBrowserDocumentCompletedEventArgs) Handles WebBrowser1.DocumentCompleted
        ' Timer2 keeps polling the scroll position after the page has loaded.
        Timer2.Enabled = True

    End Sub

    Private Sub Timer2_Tick(sender As Object, e As EventArgs) Handles Timer2.Tick

        ' Forward unlocks once the page is scrolled to within 70 pixels of the bottom. For
        ' example, with a 2000-pixel document and a 500-pixel browser, ScrollTop must reach 1430.
        If WebBrowser1.Document.GetElementsByTagName("body").Item(0).ScrollTop >= WebBrowser1.Document.Body.ScrollRectangle.Height - WebBrowser1.Height - 70 Then

            NavAvanti.Enabled = True
            NavAvanti.Appearance.BackColor = Nothing
        End If

    End Sub

    Private Sub HyperlinkLabelControl2_Click_1(sender As Object, e As EventArgs) Handles HyperlinkLabelControl2.Click
        ' Skips straight to the constants page, or closes the form when there are no constants.
        If Not EsisteCostanti Then
            Me.Close()
            Return
        End If

        Titolo = NT.TR("CHECKVALUECOUNTER")
        Me.NavIndietro.Visible = False
        Me.XtraTabControl1.SelectedTabPage = XtraTabPage13
        VisualizzaAttesa = False
        Me.NavAvanti.Caption = NT.TR("FORWARD")
    End Sub

    Private Sub Panel15_MouseEnter(sender As Object, e As EventArgs) Handles Panel15.MouseEnter, Label16.MouseEnter, PictureBox9.MouseEnter, Label13.MouseEnter, Label8.MouseEnter, Label7.MouseEnter
        Panel14.BackColor = Color.White
        ' With PerUtente set, the paid plan panels 15 to 17 are never highlighted, and their Click
        ' handlers do nothing.
        If Not PerUtente Then
            Panel15.BackColor = NT.ColoreSelezioneSfondoRiga
            Panel16.BackColor = Color.White
            Panel17.BackColor = Color.White
        End If
    End Sub


    Private Sub Panel16_MouseEnter(sender As Object, e As EventArgs) Handles Panel16.MouseEnter, Label23.MouseEnter, PictureBox10.MouseEnter, Label14.MouseEnter, Label9.MouseEnter, Label10.MouseEnter
        Panel14.BackColor = Color.White
        If Not PerUtente Then
            Panel16.BackColor = NT.ColoreSelezioneSfondoRiga
            Panel15.BackColor = Color.White
            Panel17.BackColor = Color.White
        End If
    End Sub
    Private Sub Panel14_MouseEnter(sender As Object, e As EventArgs) Handles Panel14.MouseEnter, Label4.MouseEnter, PictureBox8.MouseEnter
        ' Panel14 highlights even when PerUtente is set, because its click path does not order a
        ' plan.
        Panel14.BackColor = NT.ColoreSelezioneSfondoRiga
        Panel16.BackColor = Color.White
        Panel15.BackColor = Color.White
        Panel17.BackColor = Color.White
    End Sub

    Private Sub Panel17_MouseEnter(sender As Object, e As EventArgs) Handles Panel17.MouseEnter, Label27.MouseEnter, PictureBox11.MouseEnter, Label15.MouseEnter, Label11.MouseEnter, Label12.MouseEnter
        Panel14.BackColor = Color.White
        If Not PerUtente Then
            Panel17.BackColor = NT.ColoreSelezioneSfondoRiga
            Panel16.BackColor = Color.White
            Panel15.BackColor = Color.White
        End If
    End Sub

    Private Sub Panel14_MouseLeave(sender As Object, e As EventArgs) Handles Panel14.MouseLeave
        Panel14.BackColor = Color.White
    End Sub

    Private Sub Panel15_MouseLeave(sender As Object, e As EventArgs) Handles Panel15.MouseLeave
        Panel15.BackColor = Color.White
    End Sub

    Private Sub Panel16_MouseLeave(sender As Object, e As EventArgs) Handles Panel16.MouseLeave
        Panel16.BackColor = Color.White
    End Sub

    Private Sub Panel17_MouseLeave(sender As Object, e As EventArgs) Handles Panel17.MouseLeave
        Panel17.BackColor = Color.White
    End Sub

    Private Sub TableLayoutPanel2_MouseHover(sender As Object, e As EventArgs) Handles XtraTabPage18.MouseHover, TableLayoutPanel2.MouseHover
        ' Hovering over the page background clears every panel highlight.
        Panel14.BackColor = Color.White
        Panel15.BackColor = Color.White
        Panel16.BackColor = Color.White
        Panel17.BackColor = Color.White
    End Sub


    Private Sub Panel15_Click(sender As Object, e As EventArgs) Handles Panel15.Click, Label16.Click, PictureBox9.Click, Label13.Click, Label8.Click, Label7.Click
        If Not PerUtente Then
            ' Orders the plan for this panel using the current system, the template seed and the
            ' database name in CTestone7, then closes the wizard.
            FM.GeneraOrdine(NT.Sistema, FMain.TipoOrdine.NuovoCloudS, CModelliOnLine1.SemeTemplate, CTestone7.TestoInserito)
            Me.Close()
        End If
    End Sub

    Private Sub Panel16_Click(sender As Object, e As EventArgs) Handles Panel16.Click, Label23.Click, PictureBox10.Click, Label14.Click, Label9.Click, Label10.Click
        If Not PerUtente Then
            FM.GeneraOrdine(NT.Sistema, FMain.TipoOrdine.NuovoCloudM, CModelliOnLine1.SemeTemplate, CTestone7.TestoInserito)
            Me.Close()
        End If
    End Sub

    Private Sub Panel17_Click(sender As Object, e As EventArgs) Handles Panel17.Click, Label27.Click, PictureBox11.Click, Label15.Click, Label11.Click, Label12.Click
        If Not PerUtente Then
            FM.GeneraOrdine(NT.Sistema, FMain.TipoOrdine.NuovoCloudL, CModelliOnLine1.SemeTemplate, CTestone7.TestoInserito)
            Me.Close()
        End If
    End Sub

    Private Sub Panel14_Click(sender As Object, e As EventArgs) Handles Panel14.Click, Label4.Click, PictureBox8.Click

        Try
            ' A failure to delete the old page is ignored; WriteAllText below overwrites the file
            ' anyway.
            If File.Exists(NT.PercorsoTemp & "cloud.html") Then
                File.Delete(NT.PercorsoTemp & "cloud.html")
            End If
        Catch ex As Exception

        End Try

        ' Italian text is used only when NT.Lingua is "it"; every other language gets the English
        ' page.
        If NT.Lingua = "it" Then
            File.WriteAllText(NT.PercorsoTemp & "cloud.html", My.Resources.cloud_done_it)
        Else
            File.WriteAllText(NT.PercorsoTemp & "cloud.html", My.Resources.cloud_done_en)
        End If
        With WebBrowser2

            .ScriptErrorsSuppressed = True
            .Url = New Uri(String.Format(NT.PercorsoTemp & "cloud.html"))
        End With
        ' Forward stays disabled and greyed until Timer3 sees the page scrolled to the end.
        XtraTabControl1.SelectedTabPage = XtraTabPage19
        NavAvanti.Visible = True
        NavAvanti.Enabled = False
        NavAvanti.Appearance.BackColor = Color.DarkGray
        Titolo = NT.TR("READPRIVACY")
    End Sub


    Private Sub WebBrowser2_DocumentCompleted(sender As Object, e As WebBrowserDocumentCompletedEventArgs) Handles WebBrowser2.DocumentCompleted
        Timer3.Enabled = True
    End Sub

    Private Sub Timer3_Tick(sender As Object, e As EventArgs) Handles Timer3.Tick
        ' Uses the same rule as Timer2: within 70 pixels of the bottom. The button colour is reset
        ' to match NavIndietro.
        If WebBrowser2.Document.GetElementsByTagName("body").Item(0).ScrollTop >= WebBrowser2.Document.Body.ScrollRectangle.Height - WebBrowser2.Height - 70 Then
            NavAvanti.Appearance.BackColor = NavIndietro.Appearance.BackColor
            NavAvanti.Enabled = True
        End If
    End Sub

    Private Sub LinkLabel1_Click(sender As Object, e As EventArgs) Handles LinkLabel1.Click

        Dim licwin As String

        licwin = NT.TRI("LICWINDOWS")

        ' When the translated text differs from its key name, it is opened with Process.Start and
        ' failures are ignored; otherwise NT.LinkRedirect handles "licwindows".
        If licwin <> "LICWINDOWS" Then
            Try
                Process.Start(licwin)
            Catch ex As Exception

            End Try
        Else
            If Not NT.LinkRedirect("licwindows", Errore) Then
                VisualizzaErrore(Errore.MessaggioErrore)
                Return
            End If
        End If
    End Sub

    Private Sub HyperlinkLabelControl3_Click(sender As Object, e As EventArgs) Handles HyperlinkLabelControl3.Click
        Dim sincro As New CSincro
        If sincro.RinviaCodiceMail(CTestone5.TestoInserito, Errore) Then
            VisualizzaConferma(NT.TR("RESENDCODEMAIL"))
        Else
            VisualizzaErrore(Errore.MessaggioErrore)
        End If
        ' The resend link is locked for 120 seconds whether or not sending succeeded, and Timer4
        ' counts down.
        HyperlinkLabelControl3.Enabled = False
        contasecondimail = 120
        LabelControl21.Text = "-02:00"
        Timer4.Enabled = True

    End Sub

    Private Sub Timer4_Tick(sender As Object, e As EventArgs) Handles Timer4.Tick
        contasecondimail -= 1
        Dim secondi As Single
        Dim minuto As Integer
        ' Multiplying by 0.0166667, about 1/60, turns seconds into minutes. For example, 119
        ' becomes 1.98, giving minute 1, and 0.98 times 60 gives 59, shown as "-01:59".
        secondi = CSng(contasecondimail * 0.0166667)
        minuto = CInt(Fix(secondi))
        secondi = (secondi - minuto) * 60
        LabelControl21.Text = "-" & Format(minuto, "00") & ":" & Format(secondi, "00")
        ' At zero the link is enabled again and the countdown stops.
        If contasecondimail <= 0 Then
            HyperlinkLabelControl3.Enabled = True
            LabelControl21.Text = "00:00"
            Timer4.Enabled = False
        End If
    End Sub

    Private Sub CTestone11_PremutoInvio() Handles CTestone11.PremutoInvio

        ' Pressing Enter in the code box checks the mail code right away.
        ControlloCodiceMail()
    End Sub

End Class
