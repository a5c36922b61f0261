' Part of the main form: it builds and opens shop links for ordering or upgrading a system,
' downloads the file and image attachments that are missing locally, and handles several
' navigation buttons. All of it reads the global MMain.NT state: the current account (AccountMCP
' indexed by AccountAttuale), whose token goes into the links and the downloads, and the open
' system (NT.Sistema), which supplies the connection, the paths and the edition flags.
' GeneraOrdine picks exactly one query string from the order type and the system's edition and
' cloud size, then opens it through the shell. ScaricaTuttiIFile works in two passes: first it
' collects every missing file from the given table/field pairs, then it downloads each one,
' showing progress in TileNavPane1 and writing thumbnails and file records back to the database.
Imports System.IO
Imports System.Diagnostics
Imports DevExpress.XtraBars
Imports DevExpress.XtraEditors
Imports System.Drawing.Drawing2D
Imports DevExpress.Utils
Imports DevExpress.Utils.Drawing
Imports DevExpress.Utils.Paint
Imports System.Runtime.InteropServices
Imports DevExpress.XtraGrid.Views.Grid
Imports System.Data.SqlTypes
Imports DevExpress.XtraGrid.Views.Grid.ViewInfo
Imports DevExpress.XtraGrid.Menu
Imports Newtonsoft.Json
Imports DevExpress.XtraEditors.ViewInfo
Imports DevExpress.XtraPrinting.Native
Imports DevExpress.XtraCharts
Imports DevExpress.XtraBars.Localization
Imports DevExpress.XtraBars.Navigation
Imports System.IO.Compression

Partial Friend Class FMain
    Inherits DevExpress.XtraEditors.XtraForm

    ''' <summary>
    ''' Builds a shop link for the chosen order type and opens it. Each branch only assigns Link, so
    ''' the last matching assignment wins. A combination that matches no branch leaves Link empty,
    ''' and then nothing is opened. The token parameter is added only when the current account has a
    ''' non-empty token. The tokenless variants take the seed from Sistema.Seme and ignore the Seme
    ''' argument.
    ''' </summary>
    Public Sub GeneraOrdine(ByVal Sistema As CSistema, ByVal Ordine As TipoOrdine, Optional ByVal Seme As String = "", Optional ByVal Etichetta As String = "")
        Dim Link As String = ""
        ' An empty optional argument and an omitted one behave the same way: both fall back to the
        ' system's own seed or label.
        If Seme = "" Then Seme = Sistema.Seme
        If Etichetta = "" Then Etichetta = Sistema.Etichetta
        ' The three new-cloud orders always carry the token, even an empty one, and carry no db
        ' parameter, because no existing database is being upgraded.
        If Ordine = TipoOrdine.NuovoCloudS Then Link = MMain.LinkEcommerce & "&token=" & MMain.NT.AccountMCP(MMain.NT.AccountAttuale).TokenAccount & "&seed=" & Seme & "&new_cloud=cloud_s&dblabel=" & Etichetta
        If Ordine = TipoOrdine.NuovoCloudM Then Link = MMain.LinkEcommerce & "&token=" & MMain.NT.AccountMCP(MMain.NT.AccountAttuale).TokenAccount & "&seed=" & Seme & "&new_cloud=cloud_m&dblabel=" & Etichetta
        If Ordine = TipoOrdine.NuovoCloudL Then Link = MMain.LinkEcommerce & "&token=" & MMain.NT.AccountMCP(MMain.NT.AccountAttuale).TokenAccount & "&seed=" & Seme & "&new_cloud=cloud_l&dblabel=" & Etichetta

        ' Standard is always an upgrade from the free tier; the edition flags are not checked.
        If Ordine = TipoOrdine.Standard Then
            If MMain.NT.AccountMCP(MMain.NT.AccountAttuale).TokenAccount <> "" Then
                Link = MMain.LinkEcommerce & "&token=" & MMain.NT.AccountMCP(MMain.NT.AccountAttuale).TokenAccount & "&seed=" & Seme & "&upgrade_from=gratis&upgrade_to=standard&db=" & Sistema.NomeSistema & "&dblabel=" & Etichetta
            Else
                Link = MMain.LinkEcommerce & "&seed=" & Sistema.Seme & "&upgrade_from=gratis&upgrade_to=standard&db=" & Sistema.NomeSistema & "&dblabel=" & Etichetta
            End If
        End If


        If Ordine = TipoOrdine.Professional Then
            ' The upgrade_from value comes from the edition of MMain.NT.Sistema, the open system,
            ' not from the Sistema argument. Example: VersioneStandard True with a token gives
            ' upgrade_from=standard&upgrade_to=pro.
            If MMain.NT.Sistema.VersioneStandard Then
                If MMain.NT.AccountMCP(MMain.NT.AccountAttuale).TokenAccount <> "" Then
                    Link = MMain.LinkEcommerce & "&token=" & MMain.NT.AccountMCP(MMain.NT.AccountAttuale).TokenAccount & "&seed=" & Seme & "&upgrade_from=standard&upgrade_to=pro&db=" & Sistema.NomeSistema & "&dblabel=" & Etichetta
                Else
                    Link = MMain.LinkEcommerce & "&seed=" & Sistema.Seme & "&upgrade_from=standard&upgrade_to=pro&db=" & Sistema.NomeSistema & "&dblabel=" & Etichetta
                End If
            Else
                If MMain.NT.AccountMCP(MMain.NT.AccountAttuale).TokenAccount <> "" Then
                    Link = MMain.LinkEcommerce & "&token=" & MMain.NT.AccountMCP(MMain.NT.AccountAttuale).TokenAccount & "&seed=" & Seme & "&upgrade_from=gratis&upgrade_to=pro&db=" & Sistema.NomeSistema & "&dblabel=" & Etichetta
                Else
                    Link = MMain.LinkEcommerce & "&seed=" & Sistema.Seme & "&upgrade_from=gratis&upgrade_to=pro&db=" & Sistema.NomeSistema & "&dblabel=" & Etichetta
                End If
            End If
        End If


        ' Like the Professional branch, this one tests the flags of MMain.NT.Sistema, whereas
        ' CloudM and CloudL test the Sistema argument.
        If Ordine = TipoOrdine.CloudS Then
            If MMain.NT.Sistema.Cloud = False Then
                ' These three checks are mutually exclusive. Standard False with PRO True matches
                ' none of them, so Link stays empty and no page opens.
                If MMain.NT.Sistema.VersioneStandard = False And MMain.NT.Sistema.VersionePRO = False Then
                    If MMain.NT.AccountMCP(MMain.NT.AccountAttuale).TokenAccount <> "" Then
                        Link = MMain.LinkEcommerce & "&token=" & MMain.NT.AccountMCP(MMain.NT.AccountAttuale).TokenAccount & "&seed=" & Seme & "&upgrade_from=gratis&upgrade_to=cloud_s&db=" & Sistema.NomeSistema & "&dblabel=" & Etichetta
                    Else
                        Link = MMain.LinkEcommerce & "&seed=" & Sistema.Seme & "&upgrade_from=gratis&upgrade_to=cloud_s&db=" & Sistema.NomeSistema & "&dblabel=" & Etichetta
                    End If
                End If
                ' Example: Cloud False, VersioneStandard True, VersionePRO False and a non-empty
                ' token give &token=…&seed=…&upgrade_from=standard&upgrade_to=cloud_s&db=….
                If MMain.NT.Sistema.VersioneStandard = True And MMain.NT.Sistema.VersionePRO = False Then
                    If MMain.NT.AccountMCP(MMain.NT.AccountAttuale).TokenAccount <> "" Then
                        Link = MMain.LinkEcommerce & "&token=" & MMain.NT.AccountMCP(MMain.NT.AccountAttuale).TokenAccount & "&seed=" & Seme & "&upgrade_from=standard&upgrade_to=cloud_s&db=" & Sistema.NomeSistema & "&dblabel=" & Etichetta
                    Else
                        Link = MMain.LinkEcommerce & "&seed=" & Sistema.Seme & "&upgrade_from=standard&upgrade_to=cloud_s&db=" & Sistema.NomeSistema & "&dblabel=" & Etichetta
                    End If
                End If
                If MMain.NT.Sistema.VersioneStandard = True And MMain.NT.Sistema.VersionePRO = True Then
                    If MMain.NT.AccountMCP(MMain.NT.AccountAttuale).TokenAccount <> "" Then
                        Link = MMain.LinkEcommerce & "&token=" & MMain.NT.AccountMCP(MMain.NT.AccountAttuale).TokenAccount & "&seed=" & Seme & "&upgrade_from=pro&upgrade_to=cloud_s&db=" & Sistema.NomeSistema & "&dblabel=" & Etichetta
                    Else
                        Link = MMain.LinkEcommerce & "&seed=" & Sistema.Seme & "&upgrade_from=pro&upgrade_to=cloud_s&db=" & Sistema.NomeSistema & "&dblabel=" & Etichetta
                    End If
                End If
            Else
                ' cloud_0 > cloud_s
                If MMain.NT.AccountMCP(MMain.NT.AccountAttuale).TokenAccount <> "" Then
                    Link = MMain.LinkEcommerce & "&token=" & MMain.NT.AccountMCP(MMain.NT.AccountAttuale).TokenAccount & "&seed=" & Seme & "&upgrade_from=cloud_0&upgrade_to=cloud_s&db=" & Sistema.NomeSistema & "&dblabel=" & Etichetta
                Else
                    Link = MMain.LinkEcommerce & "&seed=" & Sistema.Seme & "&upgrade_from=cloud_0&upgrade_to=cloud_s&db=" & Sistema.NomeSistema & "&dblabel=" & Etichetta
                End If
            End If
        End If


        ' For a system that is not yet cloud, the edition flags choose between gratis, standard
        ' and pro as upgrade_from, exactly as in the CloudS branch.
        If Ordine = TipoOrdine.CloudM Then
            If Sistema.Cloud = False Then
                If Sistema.VersioneStandard = False And Sistema.VersionePRO = False Then
                    If MMain.NT.AccountMCP(MMain.NT.AccountAttuale).TokenAccount <> "" Then
                        Link = MMain.LinkEcommerce & "&token=" & MMain.NT.AccountMCP(MMain.NT.AccountAttuale).TokenAccount & "&seed=" & Seme & "&upgrade_from=gratis&upgrade_to=cloud_m&db=" & Sistema.NomeSistema & "&dblabel=" & Etichetta
                    Else
                        Link = MMain.LinkEcommerce & "&seed=" & Sistema.Seme & "&upgrade_from=gratis&upgrade_to=cloud_m&db=" & Sistema.NomeSistema & "&dblabel=" & Etichetta
                    End If
                End If
                If Sistema.VersioneStandard = True And Sistema.VersionePRO = False Then
                    If MMain.NT.AccountMCP(MMain.NT.AccountAttuale).TokenAccount <> "" Then
                        Link = MMain.LinkEcommerce & "&token=" & MMain.NT.AccountMCP(MMain.NT.AccountAttuale).TokenAccount & "&seed=" & Seme & "&upgrade_from=standard&upgrade_to=cloud_m&db=" & Sistema.NomeSistema & "&dblabel=" & Etichetta
                    Else
                        Link = MMain.LinkEcommerce & "&seed=" & Sistema.Seme & "&upgrade_from=standard&upgrade_to=cloud_m&db=" & Sistema.NomeSistema & "&dblabel=" & Etichetta
                    End If
                End If
                If Sistema.VersioneStandard = True And Sistema.VersionePRO = True Then
                    If MMain.NT.AccountMCP(MMain.NT.AccountAttuale).TokenAccount <> "" Then
                        Link = MMain.LinkEcommerce & "&token=" & MMain.NT.AccountMCP(MMain.NT.AccountAttuale).TokenAccount & "&seed=" & Seme & "&upgrade_from=pro&upgrade_to=cloud_m&db=" & Sistema.NomeSistema & "&dblabel=" & Etichetta
                    Else
                        Link = MMain.LinkEcommerce & "&seed=" & Sistema.Seme & "&upgrade_from=pro&upgrade_to=cloud_m&db=" & Sistema.NomeSistema & "&dblabel=" & Etichetta
                    End If
                End If
            Else ' è già cloud, quindi sto facendo l'upgrade della taglia
                ' A system that is already cloud gets a link only when both VersioneStandard and
                ' VersionePRO are True. The current size is read from TaglioCloud.
                If Sistema.TaglioCloud = "0" Then
                    If Sistema.VersioneStandard = True And Sistema.VersionePRO = True Then
                        If MMain.NT.AccountMCP(MMain.NT.AccountAttuale).TokenAccount <> "" Then
                            Link = MMain.LinkEcommerce & "&token=" & MMain.NT.AccountMCP(MMain.NT.AccountAttuale).TokenAccount & "&seed=" & Seme & "&upgrade_from=cloud_0&upgrade_to=cloud_m&db=" & Sistema.NomeSistema & "&dblabel=" & Etichetta
                        Else
                            Link = MMain.LinkEcommerce & "&seed=" & Sistema.Seme & "&upgrade_from=cloud_0&upgrade_to=cloud_m&db=" & Sistema.NomeSistema & "&dblabel=" & Etichetta
                        End If
                    End If
                End If
                ' An empty TaglioCloud counts as size s here, and the LCase call accepts "S" as
                ' well. Any other value, such as "m", leaves Link empty.
                If LCase(Sistema.TaglioCloud) = "s" Or Sistema.TaglioCloud = "" Then
                    If Sistema.VersioneStandard = True And Sistema.VersionePRO = True Then
                        If MMain.NT.AccountMCP(MMain.NT.AccountAttuale).TokenAccount <> "" Then
                            Link = MMain.LinkEcommerce & "&token=" & MMain.NT.AccountMCP(MMain.NT.AccountAttuale).TokenAccount & "&seed=" & Seme & "&upgrade_from=cloud_s&upgrade_to=cloud_m&db=" & Sistema.NomeSistema & "&dblabel=" & Etichetta
                        Else
                            Link = MMain.LinkEcommerce & "&seed=" & Sistema.Seme & "&upgrade_from=cloud_s&upgrade_to=cloud_m&db=" & Sistema.NomeSistema & "&dblabel=" & Etichetta
                        End If
                    End If
                End If
            End If
        End If


        ' Unlike the other branches, every CloudL link takes its seed and label straight from
        ' Sistema, so the Seme and Etichetta arguments have no effect on it.
        If Ordine = TipoOrdine.CloudL Then
            If Sistema.Cloud = False Then
                If Sistema.VersioneStandard = False And Sistema.VersionePRO = False Then
                    If MMain.NT.AccountMCP(MMain.NT.AccountAttuale).TokenAccount <> "" Then
                        Link = MMain.LinkEcommerce & "&token=" & MMain.NT.AccountMCP(MMain.NT.AccountAttuale).TokenAccount & "&seed=" & Sistema.Seme & "&upgrade_from=gratis&upgrade_to=cloud_l&db=" & Sistema.NomeSistema & "&dblabel=" & Sistema.Etichetta
                    Else
                        Link = MMain.LinkEcommerce & "&seed=" & Sistema.Seme & "&upgrade_from=gratis&upgrade_to=cloud_l&db=" & Sistema.NomeSistema & "&dblabel=" & Sistema.Etichetta
                    End If
                End If
                If Sistema.VersioneStandard = True And Sistema.VersionePRO = False Then
                    If MMain.NT.AccountMCP(MMain.NT.AccountAttuale).TokenAccount <> "" Then
                        Link = MMain.LinkEcommerce & "&token=" & MMain.NT.AccountMCP(MMain.NT.AccountAttuale).TokenAccount & "&seed=" & Sistema.Seme & "&upgrade_from=standard&upgrade_to=cloud_l&db=" & Sistema.NomeSistema & "&dblabel=" & Sistema.Etichetta
                    Else
                        Link = MMain.LinkEcommerce & "&seed=" & Sistema.Seme & "&upgrade_from=standard&upgrade_to=cloud_l&db=" & Sistema.NomeSistema & "&dblabel=" & Sistema.Etichetta
                    End If
                End If
                If Sistema.VersioneStandard = True And Sistema.VersionePRO = True Then
                    If MMain.NT.AccountMCP(MMain.NT.AccountAttuale).TokenAccount <> "" Then
                        Link = MMain.LinkEcommerce & "&token=" & MMain.NT.AccountMCP(MMain.NT.AccountAttuale).TokenAccount & "&seed=" & Sistema.Seme & "&upgrade_from=pro&upgrade_to=cloud_l&db=" & Sistema.NomeSistema & "&dblabel=" & Sistema.Etichetta
                    Else
                        Link = MMain.LinkEcommerce & "&seed=" & Sistema.Seme & "&upgrade_from=pro&upgrade_to=cloud_l&db=" & Sistema.NomeSistema & "&dblabel=" & Sistema.Etichetta
                    End If
                End If
            Else
                ' già cloud
                If Sistema.TaglioCloud = "0" Then
                    If Sistema.VersioneStandard = True And Sistema.VersionePRO = True Then
                        If MMain.NT.AccountMCP(MMain.NT.AccountAttuale).TokenAccount <> "" Then
                            Link = MMain.LinkEcommerce & "&token=" & MMain.NT.AccountMCP(MMain.NT.AccountAttuale).TokenAccount & "&seed=" & Sistema.Seme & "&upgrade_from=cloud_0&upgrade_to=cloud_l&db=" & Sistema.NomeSistema & "&dblabel=" & Sistema.Etichetta
                        Else
                            Link = MMain.LinkEcommerce & "&seed=" & Sistema.Seme & "&upgrade_from=cloud_0&upgrade_to=cloud_l&db=" & Sistema.NomeSistema & "&dblabel=" & Sistema.Etichetta
                        End If
                    End If
                End If
                ' In this branch an empty TaglioCloud matches none of the "0", "s" or "m" checks,
                ' so no link is produced. CloudM treats the same case as s.
                If LCase(Sistema.TaglioCloud) = "s" Then
                    If Sistema.VersioneStandard = True And Sistema.VersionePRO = True Then
                        If MMain.NT.AccountMCP(MMain.NT.AccountAttuale).TokenAccount <> "" Then
                            Link = MMain.LinkEcommerce & "&token=" & MMain.NT.AccountMCP(MMain.NT.AccountAttuale).TokenAccount & "&seed=" & Sistema.Seme & "&upgrade_from=cloud_s&upgrade_to=cloud_l&db=" & Sistema.NomeSistema & "&dblabel=" & Sistema.Etichetta
                        Else
                            Link = MMain.LinkEcommerce & "&seed=" & Sistema.Seme & "&upgrade_from=cloud_s&upgrade_to=cloud_l&db=" & Sistema.NomeSistema & "&dblabel=" & Sistema.Etichetta
                        End If
                    End If
                End If
                If LCase(Sistema.TaglioCloud) = "m" Then
                    If Sistema.VersioneStandard = True And Sistema.VersionePRO = True Then
                        If MMain.NT.AccountMCP(MMain.NT.AccountAttuale).TokenAccount <> "" Then
                            Link = MMain.LinkEcommerce & "&token=" & MMain.NT.AccountMCP(MMain.NT.AccountAttuale).TokenAccount & "&seed=" & Sistema.Seme & "&upgrade_from=cloud_m&upgrade_to=cloud_l&db=" & Sistema.NomeSistema & "&dblabel=" & Sistema.Etichetta
                        Else
                            Link = MMain.LinkEcommerce & "&seed=" & Sistema.Seme & "&upgrade_from=cloud_m&upgrade_to=cloud_l&db=" & Sistema.NomeSistema & "&dblabel=" & Sistema.Etichetta
                        End If
                    End If
                End If
            End If

        End If

        ' AbsoluteUri returns the escaped form of the built string, so a label that contains
        ' spaces is percent-encoded before launch. Process.Start with a URL hands it to the
        ' default browser through the shell.
        If Link <> "" Then
            Dim uriex As Uri = New Uri(Link)
            ' A failure to launch is shown to the user rather than thrown.
            Try
                Process.Start(uriex.AbsoluteUri)
            Catch ex As Exception
                MMain.FM.VisualizzaErrore(ex.Message)
            End Try
        End If

    End Sub


    ''' <summary>
    ''' Opens the LUA script editor with no row attached (Riga = Nothing), a disabled and greyed
    ''' SimpleButton2, and NavButton3 hidden. The settings are applied before Show so the form
    ''' appears already configured. aggiorna runs on the form once it is visible.
    ''' </summary>
    Private Sub NavButton16_ElementClick(sender As Object, e As NavElementEventArgs) Handles NavButton16.ElementClick

        Dim F As New FEditorScriptLUA
        F.Label1.Text = "Script LUA"
        F.SimpleButton2.Enabled = False
        F.SimpleButton2.Appearance.BackColor = Color.Gray
        F.NavButton3.Visible = False

        F.Riga = Nothing
        F.Show()
        F.aggiorna()


    End Sub

    ''' <summary>
    ''' Runs VisualizzaNormale, then stops the timer, so each Start produces a single tick.
    ''' </summary>
    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick


        VisualizzaNormale()
        Timer1.Stop()

    End Sub

    ''' <summary>
    ''' Opens the system's logo link only when one is set. A launch failure is reported through
    ''' VisualizzaErrore instead of propagating.
    ''' </summary>
    Private Sub NavButton8_ElementClick(sender As Object, e As NavElementEventArgs) Handles NavButton8.ElementClick
        If MMain.NT.Sistema.LinkLogo <> "" Then
            Try
                Process.Start(MMain.NT.Sistema.LinkLogo)
            Catch ex As Exception
                MMain.FM.VisualizzaErrore(ex.Message)
            End Try
        End If
    End Sub

    Private Sub NavButton11_ElementClick(sender As Object, e As NavElementEventArgs) Handles NavButton11.ElementClick

    End Sub

    ''' <summary>
    ''' Downloads every attachment that is referenced by the given fields but has no stored bytes
    ''' and no cached copy. Keys have the form "table|field"; values give the field type. Returns
    ''' False and fills Errore (code DFILE on an exception) at the first failed insert or exception,
    ''' and True otherwise. The wait cursor is reset to Default on every return path.
    ''' </summary>
    Public Function ScaricaTuttiIFile(
                                    ByVal ElencoCampiFileImmagini As Dictionary(Of String, CDati.TipoCampo),
                                    ByRef Errore As CPocketSell.CErrore
                                     ) As Boolean

        Try
            ' Errore is ByRef and is cleared first, so a True result never carries an earlier
            ' error.
            Errore.Reset()
            Me.Cursor = Cursors.WaitCursor
            Dim Sincro As New CSincro

            'Faccio una query che mi torna tutti i file da scaricare tra tabelle e campi file e immagini
            Dim ListaFile As New List(Of Object())
            'ElencoCampiFileImmagini va da "nometabella|nomecampofiles/foto" come chiave
            Dim ListaChiavi As List(Of String) = New List(Of String)(ElencoCampiFileImmagini.Keys)
            ' First pass: this only collects work into ListaFile and downloads nothing. That way
            ' the total is known before the progress caption is shown.
            For Each Chiave As String In ListaChiavi
                Dim Stringhe() As String = Split(Chiave, "|")
                ' Skips rows with eli=0 false. The IND ordering fixes the order in which files are
                ' downloaded.
                Dim TAB As DataTable = MMain.NT.Sistema.Tabella("SELECT gguid,tid,[" & Stringhe(1) & "] FROM " & Stringhe(0) & " WHERE eli=0 ORDER BY IND")
                For Each DR As DataRow In TAB.Rows
                    ' Null or empty fields are skipped. Otherwise the field holds JSON that must
                    ' contain gguidfile, and may contain nomefile.
                    If Not IsDBNull(DR.Item(Stringhe(1))) AndAlso DR.Item(Stringhe(1)) <> "" Then
                        ' If the JSON does not parse or gguidfile is missing, the exception is
                        ' swallowed by the inner Catch, so only that row is skipped and the scan
                        ' continues.
                        Try
                            Dim CampoFile As Dictionary(Of String, Object) = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(DR.Item(Stringhe(1)))
                            Dim GGUIDFile As String = Trim(CampoFile.Item("gguidfile"))
                            Dim TFILE As DataTable = MMain.NT.Sistema.Tabella("select [file],[filename] FROM lo_file WHERE gguidrif='" & Replace(GGUIDFile, "'", "''") & "'")
                            ' With a lo_file row present, the file is queued only if its file
                            ' column is NULL and no cached copy exists. A row with stored bytes is
                            ' skipped.
                            If TFILE.Rows.Count > 0 Then
                                Dim Memorizza As Boolean = False
                                If IsDBNull(TFILE.Rows(0).Item("file")) Then
                                    Memorizza = True
                                End If
                                If Memorizza = True Then
                                    ' If no save path is configured, or its folder is missing, the
                                    ' cache check is skipped and the file is queued anyway.
                                    If MMain.NT.Sistema.PercorsoSalvataggioFile <> "" Then
                                        If Directory.Exists(MMain.NT.Sistema.PercorsoSalvataggioFile) = True Then
                                            ' A cached copy is named after the file GUID with the
                                            ' .filenios4 extension and sits directly in the save
                                            ' folder.
                                            Dim Percorso As String = MMain.NT.Sistema.PercorsoSalvataggioFile & "\" & GGUIDFile & ".filenios4"
                                            If File.Exists(Percorso) = True Then Memorizza = False
                                        End If
                                    End If
                                End If
                                If Memorizza = True Then
                                    ' Each queued entry is an array laid out as: 0 table, 1 file
                                    ' GUID, 2 file name, 3 field type, 4 field name, 5 row gguid,
                                    ' 6 row tid. The second pass reads the entries by these
                                    ' positions.
                                    ListaFile.Add({Stringhe(0), GGUIDFile, TFILE.Rows(0).Item("filename"), ElencoCampiFileImmagini(Chiave), Stringhe(1), DR.Item("gguid"), DR.Item("tid")})
                                End If
                            Else
                                ' Without a lo_file row, the file name comes from the JSON
                                ' nomefile entry instead of lo_file.filename.
                                ListaFile.Add({
                                              Stringhe(0),
                                              GGUIDFile,
                                              CampoFile.Item("nomefile"),
                                              ElencoCampiFileImmagini(Chiave),
                                              Stringhe(1),
                                              DR.Item("gguid"),
                                              DR.Item("tid")
                                              })

                            End If


                        Catch ex As Exception
                        End Try
                    End If
                Next
            Next

            ' Conteggio starts at 1 and goes up once per entry, even when a download returns
            ' nothing. For 3 queued files the caption reads (1/3), (2/3), (3/3).
            Dim Conteggio As Integer = 1
            For Each RigaFile() As Object In ListaFile
                ' The pane colour and caption are changed inside BeginUpdate/EndUpdate. The
                ' explicit Refresh calls repaint now, because this loop runs without returning
                ' control to the message loop.
                TileNavPane1.BeginUpdate()
                TileNavPane1.Appearance.BackColor = Color.DarkOrange
                NavButton2.Caption = MMain.NT.TR("DOWNLOADFILE") & " (" & Conteggio.ToString & "/" & ListaFile.Count.ToString & ")"
                TileNavPane1.EndUpdate()
                TileNavPane1.Refresh()
                MMain.FM.Refresh()
                Me.Cursor = Cursors.WaitCursor
                ' The wait cursor is applied around each download. The last argument is always
                ' False.
                Dim B() As Byte = Sincro.ScaricaFile(MMain.NT.AccountMCP(MMain.NT.AccountAttuale), MMain.NT.Sistema, RigaFile(0), RigaFile(1), False, Errore)
                Me.Cursor = Cursors.Default

                ' When the download returns Nothing, that file is skipped and the loop moves on,
                ' so the function can still end with True.
                If IsNothing(B) = False Then
                    Try

                        ' Creo il thumb 
                        If (RigaFile(3) = 2 Or RigaFile(3) = 30) AndAlso MMain.NT.Sistema.CreaThumb Then
                            ' The MemoryStream encloses the Bitmap because a Bitmap made from a
                            ' stream needs that stream to stay open for the Bitmap's whole
                            ' lifetime.
                            Using Memoria As New MemoryStream(B)
                            ' The result is discarded, but bytes that are not an image throw here.
                            ' That jumps to the Catch below, which skips InserisciFile and ends the
                            ' whole download with DFILE.
                            Image.FromStream(Memoria).Dispose()
                            Using Immagine1 As Image = New Bitmap(Memoria)

                            ' The image is scaled to a DimensioneThumb by DimensioneThumb box with
                            ' the False option, then written to the thumb_<field> column of the
                            ' same table, in the row matched by its gguid.
                            Using Immagine2 As Image = MMain.NT.ScalaImmagine(Immagine1, MMain.NT.Sistema.DimensioneThumb, MMain.NT.Sistema.DimensioneThumb, False)
                            Dim SQLThumb As String = "UPDATE " & RigaFile(0) & " SET thumb_" & RigaFile(4) & "=@immagine WHERE gguid='" & Replace(RigaFile(5).ToString, "'", "''") & "'"
                            ' OleDb binds parameters by position. For SQL Server the named marker
                            ' is replaced with "?" so that the single added parameter fills it.
                            If MMain.NT.Sistema.TipoDB = CDati.TipoDataBase.SQLServer Then
                                SQLThumb = Replace(SQLThumb, "@immagine", "?")
                            End If
                            Dim CMD As New OleDb.OleDbCommand(SQLThumb, MMain.NT.Sistema.CN)
                            Dim BufImage As Byte() = MMain.NT.BufferImmagine(Immagine2)
                            Dim PB As New OleDb.OleDbParameter("@immagine", SqlDbType.Image)
                            PB.Value = BufImage
                            CMD.Parameters.Add(PB)
                            CMD.ExecuteNonQuery()
                            End Using
                            End Using
                            End Using
                        End If

                        ' The file record is stored only after any thumbnail has been written.
                        ' When InserisciFile reports failure, the function returns False at once
                        ' with whatever Errore it filled in, and the remaining files are left for
                        ' a later call.
                        If MMain.DB.InserisciFile(MMain.NT.Sistema, RigaFile(0), RigaFile(1), RigaFile(2), B, CDati.CTEMPFile.TipoFile.File, RigaFile(6), Errore) = False Then
                            Me.Cursor = Cursors.Default
                            Return False
                        End If
                    Catch ex As Exception
                        ' Any exception while building the thumbnail or inserting the file ends
                        ' the whole run with code DFILE and the exception message.
                        Errore.CodiceErrore = "DFILE"
                        Errore.MessaggioErrore = ex.Message
                        Me.Cursor = Cursors.Default
                        Return False
                    End Try
                End If

                Conteggio += 1
            Next
        Catch ex As Exception
            ' An exception during the first pass or the progress updates also ends the run with
            ' DFILE.
            Errore.CodiceErrore = "DFILE"
            Errore.MessaggioErrore = ex.Message
            Me.Cursor = Cursors.Default
            Return False
        End Try
        Me.Cursor = Cursors.Default
        Return True

    End Function

    ''' <summary>
    ''' Opens the MMain.LinkChiamami link with no error handling around the launch.
    ''' </summary>
    Private Sub Label2_Click(sender As Object, e As EventArgs) Handles Label2.Click

        Process.Start(MMain.LinkChiamami)

    End Sub

    Private Sub NavButton17_ElementClick(sender As Object, e As NavElementEventArgs) Handles NavButton17.ElementClick
        ' Opens the support page in the current UI language, scrolled to the #cta anchor. A
        ' failure to launch is shown to the user rather than thrown.
        Try
            Process.Start("https://vendor.example/s/support?lang=" & MMain.NT.Lingua & "#cta")
        Catch ex As Exception
            MMain.FM.VisualizzaErrore(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the AI chat form modelessly, so the main form stays usable while it is open.
    ''' </summary>
    Private Sub NavButton19_ElementClick(sender As Object, e As NavElementEventArgs) Handles NavButton19.ElementClick
        Dim F As New FChatAI
        F.Show()
    End Sub

End Class
