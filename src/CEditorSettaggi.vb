' A settings page for the options screen, built on a property grid with categories and rows. The
' constructor translates every caption through MMain.NT.TR, fills the combo repositories and
' enables or hides action rows from the cloud and administrator flags of MMain.NT.Sistema. MODATT
' reports a pending change by comparing one grid row with the stored system value. The hyperlink
' click handler either opens a web dialog or runs a currency change. The currency change rewrites
' every currency field in so_fields, queues each row for sync, then reloads the base tables, the
' menu and the field editor, all through the shared MMain objects.
Imports DevExpress.XtraBars
Imports DevExpress.XtraReports.UI
Imports Ionic.Zip
Imports System.IO
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports System.ComponentModel
Partial Friend Class CEditorSettaggi
    Inherits System.Windows.Forms.UserControl
    Implements IOpzioni

    Public ReadOnly Property MODATT As Boolean Implements IOpzioni.MODATT
        Get
            ' True only when the value in the cloud-recalculation row differs from
            ' MMain.NT.Sistema.RielaboraDatiCloud2; any other grid row is not checked here.
            If MMain.NT.Sistema.RielaboraDatiCloud2 <> row.Properties.Value Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property

    Public Sub New()
        ' Chiamata richiesta dalla finestra di progettazione.
        InitializeComponent()

        ' Aggiungere le eventuali istruzioni di inizializzazione dopo la chiamata InitializeComponent()
        If Not IsNothing(MMain.NT) Then
            TableLayoutPanel1.BackColor = MMain.NT.ColoreSfondo

            category.Properties.Caption = MMain.NT.TR("CLOUD")
            category6.Properties.Caption = MMain.NT.TR("PROXY")
            category8.Properties.Caption = MMain.NT.TR("PROCESSINGAI")

            row.Properties.Caption = MMain.NT.TR("RECALCDATASYNC")
            row1.Properties.Caption = MMain.NT.TR("COLORBACKGROUND")
            row2.Properties.Caption = MMain.NT.TR("COLORBACKGROUNDW")
            row3.Properties.Caption = MMain.NT.TR("COLORTEXT")
            row4.Properties.Caption = MMain.NT.TR("COLORBACKGROUND")
            row5.Properties.Caption = MMain.NT.TR("COLORTEXTONFOCUS")
            row6.Properties.Caption = MMain.NT.TR("COLORBACKONFOCUS")
            row7.Properties.Caption = MMain.NT.TR("COLORLABEL")
            row8.Properties.Caption = MMain.NT.TR("COLOREDGE")
            row9.Properties.Caption = MMain.NT.TR("COLORDISABLE")
            row10.Properties.Caption = MMain.NT.TR("COLORTEXT")
            row11.Properties.Caption = MMain.NT.TR("COLORBACKGROUND")
            row12.Properties.Caption = MMain.NT.TR("COLORTEXTONFOCUS")
            row13.Properties.Caption = MMain.NT.TR("COLORBACKONFOCUS")
            row14.Properties.Caption = MMain.NT.TR("COLORTEXTONSELECTION")
            row15.Properties.Caption = MMain.NT.TR("COLORBACKONSELECTION")
            row16.Properties.Caption = MMain.NT.TR("COLORTEXTINDEX")
            row17.Properties.Caption = MMain.NT.TR("COLORBACKINDEX")
            row18.Properties.Caption = MMain.NT.TR("COLORFILTER")
            row19.Properties.Caption = MMain.NT.TR("COLORBACKGROUND")
            row20.Properties.Caption = MMain.NT.TR("COLORGROUP")
            row21.Properties.Caption = MMain.NT.TR("COLORONHOVER")
            row22.Properties.Caption = MMain.NT.TR("COLORONSELECTION")
            row23.Properties.Caption = MMain.NT.TR("FOLDERBACKUP")
            row24.Properties.Caption = MMain.NT.TR("TYPEBACKUP")
            row25.Properties.Caption = MMain.NT.TR("WELCOME")
            row26.Properties.Caption = MMain.NT.TR("PROXY")
            row27.Properties.Caption = MMain.NT.TR("PPROXY")
            row28.Properties.Caption = MMain.NT.TR("SYNCONSAVE")
            row37.Properties.Caption = MMain.NT.TR("SYNCOPENCLOSE")
            row39.Properties.Caption = MMain.NT.TR("SYNCMINUTES")
            row40.Properties.Caption = MMain.NT.TR("SYNCCOMP")
            row41.Properties.Caption = MMain.NT.TR("DOWNAGG")
            row42.Properties.Caption = MMain.NT.TR("DOWNUP")
            ' The DOWNUP row shows the fixed text "Download" as its value rather than a translated
            ' string.
            row42.Properties.Value = "Download"
            row43.Properties.Caption = MMain.NT.TR("KEYAI")
            row45.Properties.Caption = MMain.NT.TR("MODELAI")
            row44.Properties.Caption = MMain.NT.TR("USERS")
            row29.Properties.Caption = MMain.NT.TR("SAVEFILEINDB")
            row30.Properties.Caption = MMain.NT.TR("PATHSAVEFILE")
            row33.Properties.Caption = MMain.NT.TR("DOWNLOADFILEN")
            row34.Properties.Caption = MMain.NT.TR("DOWNLOADALLFILE")
            row34.Properties.Value = MMain.NT.TR("EXECUTE")
            ' The download-all and upload-all actions can only be used when the system runs in
            ' cloud mode.
            row34.Enabled = MMain.NT.Sistema.Cloud

            row54.Properties.Caption = MMain.NT.TR("UPLOADALLFILE")
            row54.Properties.Value = MMain.NT.TR("EXECUTE")
            row54.Enabled = MMain.NT.Sistema.Cloud

            row35.Properties.Caption = MMain.NT.TR("EXPORTALLFILE")
            row35.Properties.Value = MMain.NT.TR("EXECUTE")
            row38.Properties.Caption = MMain.NT.TR("RECREATETHUMB")
            row38.Properties.Value = MMain.NT.TR("EXECUTE")
            row31.Properties.Caption = MMain.NT.TR("CURRENCY")
            row31.Properties.Value = MMain.NT.TR("IMPOST")
            row32.Properties.Caption = MMain.NT.TR("LANGUAGEPROGRAM")
            row47.Properties.Caption = MMain.NT.TR("CREATETHUMB")
            row48.Properties.Caption = MMain.NT.TR("DIMTHUMB")
            row49.Properties.Caption = MMain.NT.TR("TABLETRADFIELD")
            row50.Properties.Caption = MMain.NT.TR("LANGUAGEFIELD")
            row51.Properties.Caption = MMain.NT.TR("KEYFIELDTRAD")
            category1.Properties.Caption = MMain.NT.TR("COLORS")
            category2.Properties.Caption = MMain.NT.TR("COLORSFIELD")
            category3.Properties.Caption = MMain.NT.TR("COLORSGRID")
            category4.Properties.Caption = MMain.NT.TR("COLORNAVBAR")
            category5.Properties.Caption = MMain.NT.TR("BACKUP")
            category7.Properties.Caption = MMain.NT.TR("FILE")
            category10.Properties.Caption = MMain.NT.TR("LANGUAGE")
            SimpleButton4.Text = MMain.NT.TR("RECCOLORDEFAULT")
            SimpleButton3.Text = MMain.NT.TR("HELP")

            ' The order gives the backup types their positions: index 0 is no backup and index 1
            ' is backup on program close.
            RepositoryItemComboBox1.Items.Add(MMain.NT.TR("NOTHINGBACKUP"))
            RepositoryItemComboBox1.Items.Add(MMain.NT.TR("CLOSEPRBACKUP"))

            ' "en" is the fallback; it is replaced only if the current language appears in
            ' MMain.NT.Lingue.
            row32.Properties.Value = "en"
            For Each ll As String In MMain.NT.Lingue
                RepositoryItemComboBox3.Items.Add(ll)
                If ll = MMain.NT.Lingua Then row32.Properties.Value = ll
            Next

            ' The empty first entry lets the user select no AI model.
            RepositoryItemComboBox4.Items.Add("")
            RepositoryItemComboBox4.Items.Add(MMain.ModelloAI_LANVEBEX)

            ' Only the user names (the dictionary values) are offered, not their keys.
            For Each s As String In MMain.NT.Sistema.ListaUtenti.Values
                RepositoryItemCheckedComboBoxEdit1.Items.Add(s)
            Next

            If Not IsNothing(MMain.NT.Sistema) Then

                ' Non-administrators cannot see the export-all-files row.
                If Not MMain.NT.Sistema.Amministratore Then
                    row35.Visible = False
                End If

            End If

            row53.Properties.Value = MMain.NT.TR("EXECUTE")
        End If
    End Sub

    Private Sub RepositoryItemHyperLinkEdit1_Click(sender As Object, e As EventArgs) Handles RepositoryItemHyperLinkEdit1.Click
        Try

            ' The same hyperlink editor serves several rows. The focused row picks the action:
            ' row53 opens the web dialog, and any other row is handled as the currency change.
            If VGridControl3.FocusedRow Is row53 Then
                Using f As New FWeb
                f.ShowDialog()
                f.Focus()
                End Using
            Else

                ' cambio di valuta

                Using f As New FSceltaSuVGriglia
                f.Text = MMain.NT.TR("CURRENCY")
                ' Each entry maps a currency key to an array whose first two items build the
                ' label. For example, key "USD" with {"$", "1.08"} is listed as "$ - 1.08".
                Dim ts As Dictionary(Of String, Object()) = MMain.DB.ElencoTipoValute()
                Dim keys As New List(Of String)(ts.Keys)
                Dim keyf As New List(Of String)

                For Each k As String In keys
                    keyf.Add(ts(k)(0) & " - " & ts(k)(1))
                Next

                f.AggiungiRigaElenco(MMain.NT.TR("CURRENCY"), "VALUTA", keyf)

                ' The height is sized for the dialog's single list row.
                f.Height = 140

                f.ShowDialog()

                ' Closing the dialog with X cancels without touching any field.
                If f.ChiusoConX Then Exit Sub

                Dim SimboloVal As String = f.Valore("VALUTA")


                If SimboloVal = "" Then Exit Sub

                Dim codVal As String = ""
                Dim cambio As String = ""

                ' The key is found by rebuilding each label and comparing it to the selection.
                ' Choosing "$ - 1.08" gives codVal "USD" and cambio "1.08". If two entries build
                ' the same label, the first key in dictionary order wins.
                For Each k As String In keys
                    If ts(k)(0) & " - " & ts(k)(1) = SimboloVal Then
                        codVal = k
                        cambio = ts(k)(1)
                        Exit For
                    End If
                Next

                If codVal = "" Or cambio = "" Then Exit Sub

                ' Fields with fieldtype 5 are the currency fields, and every one of them gets the
                ' same chosen currency.
                Dim dt As DataTable = MMain.NT.Sistema.Tabella("SELECT * FROM so_fields WHERE fieldtype=5")

                For Each r As DataRow In dt.Rows
                    Dim p As Dictionary(Of String, Object) = MMain.NT.ConvertiInDizionario(r("param"))
                    ' Whether or not the keys already existed, after the next two lines CU1 holds
                    ' the currency key and CU2 the second array item.
                    If Not p.ContainsKey("CU1") Then
                        p.Add("CU1", codVal)
                        p.Add("CU2", cambio)
                    End If
                    p("CU1") = codVal
                    p("CU2") = cambio

                    ' Text values pass through CONVAP before being concatenated into the SQL. If
                    ' one update fails, the loop stops: rows already updated stay changed, and the
                    ' reloads below are skipped.
                    If Not MMain.NT.Sistema.EseguiSQL("UPDATE so_fields SET tid=" & MMain.NT.NTID & ",  [param]='" & MMain.NT.CONVAP(Newtonsoft.Json.JsonConvert.SerializeObject(p)) & "' WHERE gguid='" & MMain.NT.CONVAP(r("gguid").ToString()) & "'", MMain.Errore, "304", False) Then
                        MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                        Exit Sub
                    End If
                    ' Each updated field is recorded for synchronization right after its own
                    ' update, so only successful rows are queued.
                    MMain.DB.SalvainSyncBOX(MMain.NT.Sistema, "so_fields", r("gguid"), 0)
                Next

                ' ricarico le tabelle base
                MMain.DB.CaricaTabelleBase(MMain.NT.Sistema, MMain.Errore)

                ' The menu is rebuilt only after the base tables are reloaded, so it reflects the
                ' new field parameters. If it fails, the field editor is not reloaded and no
                ' confirmation appears.
                If Not MMain.FM.GeneraMenu(False, MMain.Errore) Then
                    MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                    Exit Sub
                End If

                ' A failure here only shows an error; the save confirmation below is still
                ' displayed.
                If Not MMain.FM.PaginaOpzioni.CEditorCampi1.CaricaCampi(MMain.Errore) Then MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)

                MMain.FM.VisualizzaConferma(MMain.NT.TR("SAVECOMPLETE"))
                End Using

            End If

        Catch ex As Exception
            ' Any exception in either branch is reported under code E329A with its message, and
            ' the Using blocks still dispose the open dialog.
            MMain.Errore.CodiceErrore = "E329A"
            MMain.Errore.MessaggioErrore = ex.Message
            MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
        End Try


    End Sub

End Class
