' Runs an add-on store page with two halves: browsing and installing from the store, and managing
' the account's purchased packages. The accordion and the shortcut buttons load store category or
' search pages into an embedded browser. Links that use the custom schemes open, buy or install
' are caught in Navigating and either handed to the system browser or downloaded, unpacked and
' installed. The second half lists purchased packages from the local so_my table in a grid:
' Aggiorna rebuilds that table from the server, CaricaDati reloads the grid from it, and the
' install commands send rows through ScaricaEInstallaPacchetto, which acts differently for each
' package type. After any install, the shared main form MMain.FM is refreshed, either by
' rebuilding its menu or by reloading the lists, options and reports that the package touched.
Imports System.IO
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

Partial Class CPaginaStore

    ''' <summary>
    ''' Backing field for PaginaTAB. It holds the tab page that hosts this control; the caller sets
    ''' it, and this class only stores and returns it.
    ''' </summary>
    Private _PaginaTab As DevExpress.XtraTab.XtraTabPage = Nothing

    ''' <summary>
    ''' Builds the grid columns in a fixed order before loading the data. If any column fails, the
    ''' error is shown and the constructor stops, so the later columns, the CaricaDati load, the
    ''' colours and the button captions are all skipped.
    ''' </summary>
    Public Sub New()
        InitializeComponent()

        ' With the tab headers hidden, the pages can only be changed from code: DocumentCompleted
        ' selects XtraTabPage2, and a menu entry with action code 1 selects XtraTabPage3.
        XtraTabControl1.ShowTabHeader = DevExpress.Utils.DefaultBoolean.False

        Label1.Text = MMain.NT.TR("ADDCOMPONENTS")
        Label3.Text = MMain.NT.TRI("COSTUMIZEDESC")
        Label2.Text = MMain.NT.TRI("CUSTOMIZE")

        ' The grid is a read-only list. Single selection matters because InstallaPacchetto acts on
        ' the one row that FocusedRowHandle points to. Filtering, sorting and column moving are
        ' turned off so the rows stay in the TID order that CaricaDati loads them in.
        CTabella1.VisualizzaBottoni = False
        CTabella1.SelezioneMultipla = False
        CTabella1.VistaGriglia.OptionsCustomization.AllowFilter = False
        CTabella1.VistaGriglia.OptionsCustomization.AllowSort = False
        CTabella1.VistaGriglia.OptionsCustomization.AllowColumnMoving = False

        ' Columns are bound by field name to the so_my columns that CaricaDati selects with SELECT
        ' *. Only "ttype" does not come from the table; CaricaDati adds it afterwards.
        Dim Colonna As DevExpress.XtraGrid.Columns.GridColumn = MMain.DB.AggiungiColonnaGriglia(MMain.NT.Sistema, CTabella1.VistaGriglia, CTabella1, New CDati.CCampo(CDati.TipoCampo.Testo, "product_code", MMain.NT.TR("CODE"), 100, MMain.NT.ColoreTestoColonna, MMain.NT.ColoreSfondoColonna), False, MMain.Errore, False)
        If IsNothing(Colonna) Then
            MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
            Exit Sub
        End If
        Colonna.OptionsColumn.FixedWidth = True

        Colonna = MMain.DB.AggiungiColonnaGriglia(MMain.NT.Sistema, CTabella1.VistaGriglia, CTabella1, New CDati.CCampo(CDati.TipoCampo.Testo, "seed", MMain.NT.TR("SEED"), 100, MMain.NT.ColoreTestoColonna, MMain.NT.ColoreSfondoColonna), False, MMain.Errore, False)
        If IsNothing(Colonna) Then
            MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
            Exit Sub
        End If
        Colonna.OptionsColumn.FixedWidth = True

        Colonna = MMain.DB.AggiungiColonnaGriglia(MMain.NT.Sistema, CTabella1.VistaGriglia, CTabella1, New CDati.CCampo(CDati.TipoCampo.Testo, "name", MMain.NT.TR("DESCRIPTION"), 100, MMain.NT.ColoreTestoColonna, MMain.NT.ColoreSfondoColonna), False, MMain.Errore, False)
        If IsNothing(Colonna) Then
            MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
            Exit Sub
        End If

        ' The "used" column is created but hidden. Its value still stays in each bound row, where
        ' Aggiorna and the install code read it through Riga("used").
        Colonna = MMain.DB.AggiungiColonnaGriglia(MMain.NT.Sistema, CTabella1.VistaGriglia, CTabella1, New CDati.CCampo(CDati.TipoCampo.Check, "used", MMain.NT.TR("USED"), 150, MMain.NT.ColoreTestoColonna, MMain.NT.ColoreSfondoColonna), False, MMain.Errore, False)
        If IsNothing(Colonna) Then
            MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
            Exit Sub
        End If
        Colonna.OptionsColumn.FixedWidth = True
        Colonna.Visible = False

        ' This column shows the readable type name that CaricaDati writes into "ttype" from the
        ' numeric "type" field.
        Colonna = MMain.DB.AggiungiColonnaGriglia(MMain.NT.Sistema, CTabella1.VistaGriglia, CTabella1, New CDati.CCampo(CDati.TipoCampo.Testo, "ttype", MMain.NT.TR("MYNIOSTYPE"), 200, MMain.NT.ColoreTestoColonna, MMain.NT.ColoreSfondoColonna), False, MMain.Errore, False)
        If IsNothing(Colonna) Then
            MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
            Exit Sub
        End If
        Colonna.OptionsColumn.FixedWidth = True

        ' The grid is first filled from the local table only, with no server call. Server data
        ' arrives only when Aggiorna runs, from the Update button or from a menu entry with action
        ' code 1.
        CaricaDati()

        TableLayoutPanel1.BackColor = MMain.NT.ColoreSfondo
        Panel1.BackColor = MMain.NT.ColoreSfondo
        CTabella1.BackColor = MMain.NT.ColoreSfondo
        TableLayoutPanel1.BackColor = MMain.NT.ColoreSfondo

        ' The five shortcut captions below use the same translation keys as five of the accordion
        ' entries in CaricaStore. SimpleButton4_Click finds its target by comparing texts, so the
        ' keys must stay the same in both places.
        SimpleButton2.Text = MMain.NT.TR("UPDATE")
        SimpleButton1.Text = MMain.NT.TR("ACTIONS")

        SimpleButton4.Text = MMain.NT.TR("PRINTS")
        SimpleButton5.Text = MMain.NT.TR("REPORTS")
        SimpleButton6.Text = MMain.NT.TR("DASHBOARD")
        SimpleButton7.Text = MMain.NT.TR("EXTENSIONS")
        SimpleButton8.Text = MMain.NT.TR("FORMS")
    End Sub

    ''' <summary>
    ''' Exposes _PaginaTab unchanged; nothing else in this class reads it.
    ''' </summary>
    Public Property PaginaTAB As DevExpress.XtraTab.XtraTabPage
        Get
            Return _PaginaTab
        End Get
        Set(value As DevExpress.XtraTab.XtraTabPage)
            _PaginaTab = value
        End Set
    End Property

    ''' <summary>
    ''' Clears the accordion and refills it with six category entries. Each entry's Tag is {0,
    ''' address}, and action code 0 tells PremoVoceMenu to navigate the browser. BeginUpdate and
    ''' EndUpdate make the control redraw once for the whole batch. Any exception is reported as
    ''' E400 through the ByRef error object, and the function returns False.
    ''' </summary>
    Public Function CaricaStore(ByRef errore As CPocketSell.CErrore) As Boolean
        errore.Reset()
        Try
            AccordionControl2.BeginUpdate()
            AccordionControl2.Elements.Clear()

            ' Each category address differs only in its category value. All of them carry the
            ' current system seed, the interface language and the program abbreviation in lower
            ' case as query values.
            AggiungiNodo(MMain.NT.TR("PRINTS"), New Object() {0, "https://store.example/_master/embed/?page=addons&category=print&dos=Windows&seed=" & MMain.NT.Sistema.Seme & "&p=1&lang=" & MMain.NT.Lingua & "&system=" & LCase(MMain.SiglaProgramma)})
            AggiungiNodo(MMain.NT.TR("REPORTS"), New Object() {0, "https://store.example/_master/embed/?page=addons&category=report&dos=Windows&seed=" & MMain.NT.Sistema.Seme & "&p=1&lang=" & MMain.NT.Lingua & "&system=" & LCase(MMain.SiglaProgramma)})
            AggiungiNodo(MMain.NT.TR("DASHBOARD"), New Object() {0, "https://store.example/_master/embed/?page=addons&category=dashboard&dos=Windows&seed=" & MMain.NT.Sistema.Seme & "&p=1&lang=" & MMain.NT.Lingua & "&system=" & LCase(MMain.SiglaProgramma)})
            AggiungiNodo(MMain.NT.TR("EXTENSIONS"), New Object() {0, "https://store.example/_master/embed/?page=addons&category=extension&dos=Windows&seed=" & MMain.NT.Sistema.Seme & "&p=1&lang=" & MMain.NT.Lingua & "&system=" & LCase(MMain.SiglaProgramma)})
            AggiungiNodo(MMain.NT.TR("FORMS"), New Object() {0, "https://store.example/_master/embed/?page=addons&category=section&dos=Windows&seed=" & MMain.NT.Sistema.Seme & "&p=1&lang=" & MMain.NT.Lingua & "&system=" & LCase(MMain.SiglaProgramma)})
            ' No shortcut button has the SERVICES caption; SimpleButton4 to SimpleButton8 cover
            ' the other five categories. This entry can therefore only be reached through the
            ' accordion.
            AggiungiNodo(MMain.NT.TR("SERVICES"), New Object() {0, "https://store.example/_master/embed/?page=addons&category=service&dos=Windows&seed=" & MMain.NT.Sistema.Seme & "&p=1&lang=" & MMain.NT.Lingua & "&system=" & LCase(MMain.SiglaProgramma)})

            AccordionControl2.EndUpdate()
        Catch ex As Exception
            errore.CodiceErrore = "E400"
            errore.MessaggioErrore = ex.Message
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Adds one item-style accordion element with a fixed look in its normal, hovered and pressed
    ''' states, and wires its Click event to PremoVoceMenu. Any exception is caught and discarded
    ''' here, so the caller cannot tell whether the element was added.
    ''' </summary>
    Private Sub AggiungiNodo(Nome As String, Tag As Object())
        Try
            Dim Elemento As DevExpress.XtraBars.Navigation.AccordionControlElement = AccordionControl2.Elements.Add()
            Elemento.Style = DevExpress.XtraBars.Navigation.ElementStyle.Item
            Elemento.Expanded = True
            Elemento.Appearance.Normal.ForeColor = Color.Black
            Elemento.Appearance.Normal.BackColor = Color.FromArgb(255, 229, 230, 236)
            Elemento.Appearance.Hovered.BackColor = MMain.NT.ColoreVoceHover
            Elemento.Appearance.Hovered.ForeColor = Color.White
            Elemento.Appearance.Pressed.ForeColor = Color.White
            Elemento.Appearance.Pressed.BackColor = Color.Gray
            Elemento.Appearance.Normal.Font = New Font("Calibri", 11, FontStyle.Bold)
            Elemento.Appearance.Hovered.Font = New Font("Calibri", 11, FontStyle.Bold)
            Elemento.Appearance.Pressed.Font = New Font("Calibri", 11, FontStyle.Bold)
            ' The Tag array is read by both PremoVoceMenu and SimpleButton4_Click. Index 0 is the
            ' action code and index 1 is the address to open.
            Elemento.Tag = Tag
            Elemento.Text = Nome
            AddHandler Elemento.Click, AddressOf PremoVoceMenu
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Acts on the clicked element's Tag. Code 0 opens the address with a wait cursor, which
    ''' DocumentCompleted clears later. Code 1 first requires a registered account, showing the
    ''' server login dialog if needed and stopping if the user is not confirmed. It then shows the
    ''' account name, refreshes the purchased list from the server and switches to the
    ''' purchased-packages page.
    ''' </summary>
    Private Sub PremoVoceMenu(sender As Object, e As EventArgs)
        Dim Dati As Object() = CType(sender, DevExpress.XtraBars.Navigation.AccordionControlElement).Tag
        ' Dati(0) is an Object, so this comparison with the number 0 is late-bound at run time.
        If Dati(0) = 0 Then
            Me.Cursor = Cursors.WaitCursor
            WebBrowser2.Navigate(Dati(1))
        End If
        If Dati(0) = 1 Then
            If Not MMain.NT.AccountMCP(MMain.NT.AccountAttuale).UtenteRegistrato Then
                Dim FL As New FLoginServer
                FL.ShowDialog()
                If Not FL.UtenteConfermato Then
                    Exit Sub
                End If
            End If
            Label4.Text = MMain.NT.AccountMCP(MMain.NT.AccountAttuale).NomeAccount
            ' CaricaDati runs again after Aggiorna because Aggiorna leaves without reloading the
            ' grid when the server returns nothing, when the reply has no "packages" key, or when
            ' the delete fails. This way the grid always matches the table.
            Aggiorna()
            CaricaDati()
            XtraTabControl1.SelectedTabPage = XtraTabPage3
        End If
    End Sub

    ''' <summary>
    ''' Each finished page load brings the browser page to the front and restores the cursors. The
    ''' browser tab therefore appears only after a page has actually loaded.
    ''' </summary>
    Private Sub WebBrowser2_DocumentCompleted(sender As Object, e As WebBrowserDocumentCompletedEventArgs) Handles WebBrowser2.DocumentCompleted
        XtraTabControl1.SelectedTabPage = XtraTabPage2
        AccordionControl2.Cursor = Cursors.Default
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Treats the text before the first colon as a scheme. For open, buy and install links, the
    ''' text after that colon (expected to begin with two slashes) is put back under "https:" to get
    ''' the real address. Any other link, such as a normal https page, matches no case and the
    ''' browser loads it as usual.
    ''' </summary>
    Private Sub WebBrowser2_Navigating(sender As Object, e As WebBrowserNavigatingEventArgs) Handles WebBrowser2.Navigating
        Try
            Dim Parti() As String = Split(e.Url.ToString, ":")
            Select Case Parti(0)
                Case "open", "buy"
                    Try
                        ' The browser navigation is cancelled only after the system browser has
                        ' started. If Process.Start throws, the exception is discarded and the
                        ' browser goes on with the original link.
                        Process.Start("https:" & Parti(1))
                        e.Cancel = True
                    Catch exApri As Exception
                    End Try
                ' Install runs these steps in order: confirm, download, check archive entries,
                ' extract, read the manifest, check the seed, install, save an undo package,
                ' convert currency fields, save settings, reload base tables, then refresh the
                ' parts of the main form that changed. Any failed step shows its error and leaves,
                ' with the steps already done left in place.
                Case "install"
                    e.Cancel = True
                    If MMain.NT.CBOX(MMain.NT.TR("INSTALLADDON"), FMessaggio.TipoPulsanti.SINO, FMessaggio.TipoIcona.Domanda, "OK") = FMessaggio.TipoMessaggio.No Then
                        Exit Sub
                    End If

                    ' Any package file left from an earlier install is removed first, so the
                    ' download always writes a fresh file.
                    If File.Exists(MMain.NT.PercorsoTempUpdate & "pack.zenrerex") Then
                        File.Delete(MMain.NT.PercorsoTempUpdate & "pack.zenrerex")
                    End If

                    ' From here on, the indexed FM(...) = True call is paired with an FM("", "") =
                    ' False call on every exit from this branch, including the outer catch.
                    MMain.FM(MMain.NT.TR("ADDCOMPONENTS"), MMain.NT.TR("DOWNLOADADDONS")) = True
                    Try
                        Dim Client As New System.Net.WebClient
                        Client.DownloadFile("https:" & Parti(1), MMain.NT.PercorsoTempUpdate & "pack.zenrerex")
                    Catch exScarica As Exception
                        MMain.FM("", "") = False
                        MMain.FM.VisualizzaErrore(exScarica.Message)
                        Exit Sub
                    End Try

                    Dim Pacchetto As New Dictionary(Of String, Object)
                    ' The temporary folder is emptied before extraction so leftover files from an
                    ' earlier package do not end up next to this one.
                    MMain.NT.SvuotaTEMP()
                    Using Archivio As Ionic.Zip.ZipFile = Ionic.Zip.ZipFile.Read(MMain.NT.PercorsoTempUpdate & "pack.zenrerex")
                        ' The archive entries are checked before ExtractAll. If any entry resolves
                        ' outside the temporary folder, the exception reaches the outer catch and
                        ' nothing is extracted.
                        ControllaVociArchivio(Archivio, MMain.NT.PercorsoTemp)
                        Archivio.ExtractAll(MMain.NT.PercorsoTemp)
                    End Using
                    ' The package contents are expected as a JSON object in estrazione.txt at the
                    ' root of the extracted folder. If the file is missing or not valid JSON, the
                    ' exception ends the install through the outer catch.
                    Pacchetto = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(File.ReadAllText(MMain.NT.PercorsoTemp & "estrazione.txt"))

                    ' The package dictionary is checked by ControllaSuperSeme before anything is
                    ' written. A rejection stops the install with the message it sets in
                    ' MMain.Errore.
                    If Not MMain.NT.ControllaSuperSeme(Pacchetto, MMain.Errore) Then
                        MMain.FM("", "") = False
                        MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                        Exit Sub
                    End If

                    Dim Sincro As New CSincro
                    ' The main form's NavButton2 and TileNavPane1 are passed in, so
                    ' InstallaPacchetto works with those main-form controls during the install.
                    If Not Sincro.InstallaPacchetto(MMain.NT.AccountMCP(MMain.NT.AccountAttuale), MMain.NT.Sistema, True, Pacchetto, False, True, False, False, MMain.Errore, MMain.FM.NavButton2, MMain.FM.TileNavPane1, True) Then
                        MMain.FM("", "") = False
                        MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                        Exit Sub
                    End If

                    ' When the install produced an undo package, it is saved with a label made
                    ' from the last "/" segment of the link. For example, a remainder ending in
                    ' "/tools/pack1.zip" gives the label suffix "(pack1.zip)".
                    If Sincro.AntiPacchettoCreato Then
                        Dim Indirizzo() As String = Split(Parti(1), "/")
                        MMain.NT.SalvaPacchettoRewind(MMain.NT.Sistema, Sincro.AntiPacchetto, MMain.NT.TR("PACKAGE") & " (" & Indirizzo(UBound(Indirizzo)) & ")", MMain.Errore)
                    End If

                    ' Currency fields are converted first, then the settings and the SO settings
                    ' are saved, in that order. Each step stops the install if it fails.
                    If Not Sincro.CambiaCampiValuta(MMain.NT.Sistema, MMain.Errore) Then
                        MMain.FM("", "") = False
                        MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                        Exit Sub
                    End If

                    If Not MMain.NT.Sistema.SalvaSettaggi(MMain.Errore) Then
                        MMain.FM("", "") = False
                        MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                        Exit Sub
                    End If

                    If Not MMain.NT.Sistema.SalvaSettaggiSO(MMain.Errore) Then
                        MMain.FM("", "") = False
                        MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                        Exit Sub
                    End If

                    ' The cached table list is cleared and the base tables are reloaded, so the
                    ' refreshes below can see tables that the package added.
                    MMain.DB.ElencoTabelleDB.Clear()
                    MMain.DB.CaricaTabelleBase(MMain.NT.Sistema, MMain.Errore)

                    ' The three change lists are scanned in the same way; Dato(0) is the name of
                    ' the affected table. A change to so_forms asks for a full menu rebuild, any
                    ' "so_" table asks for an options reload, and each distinct table name is
                    ' collected once. For example, changes in so_forms and in a customers table
                    ' set both flags, but only the menu rebuild runs.
                    Dim AggiornaMenu As Boolean = False
                    Dim AggiornaOpzioni As Boolean = False
                    Dim ListaTabelle As New List(Of String)

                    For Each Dato As List(Of String) In Sincro.ListaAggiornamentiDati
                        If Dato(0) = "so_forms" Then
                            AggiornaMenu = True
                        End If
                        If Mid(Dato(0), 1, 3) = "so_" Then
                            AggiornaOpzioni = True
                        End If
                        If Not ListaTabelle.Contains(Dato(0)) Then
                            ListaTabelle.Add(Dato(0))
                        End If
                    Next
                    For Each Dato As List(Of String) In Sincro.ListaNuoviDati
                        If Dato(0) = "so_forms" Then
                            AggiornaMenu = True
                        End If
                        If Mid(Dato(0), 1, 3) = "so_" Then
                            AggiornaOpzioni = True
                        End If
                        If Not ListaTabelle.Contains(Dato(0)) Then
                            ListaTabelle.Add(Dato(0))
                        End If
                    Next
                    For Each Dato As List(Of String) In Sincro.ListaEliminatiDati
                        If Dato(0) = "so_forms" Then
                            AggiornaMenu = True
                        End If
                        If Mid(Dato(0), 1, 3) = "so_" Then
                            AggiornaOpzioni = True
                        End If
                        If Not ListaTabelle.Contains(Dato(0)) Then
                            ListaTabelle.Add(Dato(0))
                        End If
                    Next

                    ' Rebuilding the menu replaces the per-table refresh, so the options and
                    ' reports reloads in the else branch happen only when so_forms did not change.
                    ' A failed rebuild is reported, but the success message is still shown.
                    If AggiornaMenu Then
                        If Not MMain.FM.GeneraMenu(True, MMain.Errore) Then
                            MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                        End If
                    Else
                        For Each NomeTabella As String In ListaTabelle
                            MMain.FM.ForzaAggiornaAnagrafica(NomeTabella, MMain.Errore)
                        Next
                        If AggiornaOpzioni AndAlso Not IsNothing(MMain.FM.PaginaOpzioni) Then
                            MMain.FM.PaginaOpzioni.CaricaOpzioni(MMain.Errore)
                        End If
                        If Not IsNothing(MMain.FM.PaginaReport) Then
                            MMain.FM.PaginaReport.CaricaReport(MMain.Errore)
                        End If
                    End If

                    MMain.FM.VisualizzaConferma(MMain.NT.TR("ADDONSUCCESFULINSTALL"))
                    MMain.FM("", "") = False
            End Select
        Catch ex As Exception
            ' Any exception not caught above, including a failed entry check or extraction, ends
            ' the progress display and shows the exception message.
            MMain.FM("", "") = False
            MMain.FM.VisualizzaErrore(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Throws InvalidDataException, with the entry name as its message, for the first archive entry
    ''' whose full resolved path does not start with the target folder. A null or empty folder means
    ''' the current directory. The method only checks entries and does not extract anything.
    ''' </summary>
    Private Sub ControllaVociArchivio(Archivio As Ionic.Zip.ZipFile, Cartella As String)
        Dim Base As String = Path.GetFullPath(If(String.IsNullOrEmpty(Cartella), ".", Cartella))
        ' A trailing separator is added so the prefix test cannot match a sibling folder. Without
        ' it, a base of "C:\Temp" would accept an entry that resolves into "C:\Temp2".
        If Not Base.EndsWith(Path.DirectorySeparatorChar.ToString) Then
            Base &= Path.DirectorySeparatorChar
        End If
        For Each Voce As Ionic.Zip.ZipEntry In Archivio
            Dim Destinazione As String = Path.GetFullPath(Path.Combine(Base, Voce.FileName))
            ' The comparison ignores case to match Windows paths, where "C:\TEMP\x" and
            ' "c:\temp\x" name the same file.
            If Not Destinazione.StartsWith(Base, StringComparison.OrdinalIgnoreCase) Then
                Throw New InvalidDataException(Voce.FileName)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Loads the released so_my rows for this program with types 9, 6, 8, 4 or 5, ordered by TID.
    ''' It then drops rows of types 6 and 5 whose seed differs from the current system seed; rows of
    ''' types 9, 8 and 4 are kept whatever their seed. Finally it adds the readable type column and
    ''' binds the table to the grid.
    ''' </summary>
    Public Sub CaricaDati()
        Dim Tabella As DataTable = MMain.NT.Sistema.Tabella("SELECT * FROM so_my WHERE system='" & LCase(MMain.NomeProgramma) & "' AND released<>0 AND (type=9 OR type=6 OR type=8 OR type=4 OR type=5) ORDER BY TID")
        Dim Ripeti As Boolean = True
        Dim Colonna As DataColumn

        ' Removing a row while a For Each loops over Rows would break the enumeration, so the loop
        ' stops after each removal and starts again. With three rows to drop, the While loop makes
        ' four passes.
        While Ripeti
            Ripeti = False
            For Each Riga As DataRow In Tabella.Rows
                If Riga.RowState <> DataRowState.Deleted AndAlso (Riga("type") <> 9 And Riga("type") <> 8 And Riga("type") <> 4) AndAlso Riga("seed") <> MMain.NT.Sistema.Seme Then
                    Tabella.Rows.Remove(Riga)
                    Ripeti = True
                    Exit For
                End If
            Next
        End While

        ' The column is added after filtering, so type names are looked up only for the rows that
        ' remain.
        Colonna = New DataColumn
        Colonna.ColumnName = "ttype"
        Colonna.DataType = System.Type.GetType("System.String")
        Tabella.Columns.Add(Colonna)

        For Each Riga As DataRow In Tabella.Rows
            If Riga.RowState <> DataRowState.Deleted Then
                ' TipiMyNios is indexed by the integer type code to get the text shown in the
                ' "ttype" column.
                Riga("ttype") = MMain.DB.TipiMyNios(CInt(Riga("type")))
            End If
        Next

        ' Aggiorna and both install paths read this same DataTable back through
        ' CTabella1.TabellaDati.
        CTabella1.TabellaDati = Tabella
    End Sub

    ''' <summary>
    ''' Downloads the account's package list from the server and saves the local installed and
    ''' updated flags by gguid. It then deletes every so_my row and inserts each server package
    ''' again, with flags worked out from that saved state. Only rows currently in the grid give
    ''' earlier state, so any package not in the grid is inserted as not installed. The grid is
    ''' reloaded at the end.
    ''' </summary>
    Public Sub Aggiorna()
        Dim Risultato As Dictionary(Of String, Object)
        Dim Esistenti As Dictionary(Of String, Dictionary(Of String, Object))
        Dim Tabella As DataTable
        Dim Pacchetti As JArray
        Dim Indice As Integer
        Dim Inserisci As Boolean
        Try
            ' The progress display is closed right after the server call, before the result is
            ' checked.
            MMain.FM(MMain.NT.TR("MYORDERS"), MMain.NT.TR("DOWNLOADMYORDERS")) = True
            Risultato = (New CSincro()).RecuperMyNios(MMain.NT.AccountMCP(MMain.NT.AccountAttuale), MMain.Errore)
            MMain.FM("", "") = False
            If IsNothing(Risultato) Then
                MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                Exit Sub
            End If

            ' If the reply has no "packages" key, the method leaves with the table untouched and
            ' shows no confirmation.
            If Not Risultato.ContainsKey("packages") Then
                Exit Sub
            End If

            Esistenti = New Dictionary(Of String, Dictionary(Of String, Object))
            Tabella = CTabella1.TabellaDati
            For Each Riga As DataRow In Tabella.Rows
                Dim Valori As New Dictionary(Of String, Object)
                Valori.Add("gguid", Riga("gguid"))
                Valori.Add("tid", Riga("tid"))
                Valori.Add("installed", Riga("installed"))
                Valori.Add("updated", Riga("updated"))
                ' A gguid that appears twice in the grid makes Add throw. The exception is caught
                ' before the DELETE runs, so the table is left as it was.
                Esistenti.Add(CStr(Riga("gguid")), Valori)
            Next

            ' Every row is deleted before any insert. If an insert fails later, the error is shown
            ' and the loop goes on, so that package is missing until the next refresh.
            If Not MMain.NT.Sistema.EseguiSQL("DELETE FROM so_my", MMain.Errore, "228", False) Then
                MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                Exit Sub
            End If

            Pacchetti = CType(Risultato("packages"), JArray)
            Indice = 0
            Inserisci = False
            For Each Pacchetto As JObject In Pacchetti
                Inserisci = True
                ' Type 8 and type 9 packages that the server reports as used are not inserted
                ' again. Other packages are inserted whether or not they are used.
                If (CInt(Pacchetto("type")) = 8 Or CInt(Pacchetto("type")) = 9) AndAlso CBool(Pacchetto("used")) Then
                    Inserisci = False
                End If

                If Inserisci Then
                    If Esistenti.ContainsKey(Pacchetto("gguid").ToString) Then
                        ' A server tid that differs from the stored one means the package changed,
                        ' so it is marked not installed and updated. For example, a stored tid of
                        ' 100 and a server tid of 105 give installed 0 and updated 1. An equal tid
                        ' keeps the stored flags, and a gguid not seen before gets both flags
                        ' false.
                        If Pacchetto("tid").ToObject(Of Double)() <> Esistenti(Pacchetto("gguid").ToString)("tid") Then
                            Pacchetto.Add("installed", False)
                            Pacchetto.Add("updated", True)
                        Else
                            Pacchetto.Add("installed", CBool(Esistenti(Pacchetto("gguid").ToString)("installed")))
                            Pacchetto.Add("updated", CBool(Esistenti(Pacchetto("gguid").ToString)("updated")))
                        End If
                    Else
                        Pacchetto.Add("installed", False)
                        Pacchetto.Add("updated", False)
                    End If

                    ' The column list has 26 names, and the VALUES list below must keep exactly
                    ' the same order. Both lists are built with a trailing comma that Mid then
                    ' cuts off before the closing parenthesis.
                    Dim SQL As String = "INSERT INTO so_my ("
                    SQL &= "gguid,"
                    SQL &= "tid,"
                    SQL &= "eli,"
                    SQL &= "arc,"
                    SQL &= "ut,"
                    SQL &= "uta,"
                    SQL &= "exp,"
                    SQL &= "gguidp,"
                    SQL &= "ind,"
                    SQL &= "[url],"
                    SQL &= "[name],"
                    SQL &= "[seed],"
                    SQL &= "[released],"
                    SQL &= "[system],"
                    SQL &= "[product_code],"
                    SQL &= "[installed],"
                    SQL &= "[updated],"
                    SQL &= "[type],"
                    SQL &= "[used],"
                    SQL &= "tap,"
                    SQL &= "dsp,"
                    SQL &= "dsc,"
                    SQL &= "dsq1,"
                    SQL &= "dsq2,"
                    SQL &= "utc,"
                    SQL &= "tidc,"
                    SQL = Mid(SQL, 1, Len(SQL) - 1) & ")"
                    ' Text values are passed through CONVAP before being wrapped in single quotes.
                    ' The numeric tid and type values are written as they are.
                    SQL = SQL & " VALUES('" & MMain.NT.CONVAP(Pacchetto("gguid").ToString) & "',"
                    SQL = SQL & Pacchetto("tid").ToString & ","
                    SQL &= "0,"
                    SQL &= "0,"
                    SQL = SQL & "'" & MMain.NT.CONVAP(MMain.NT.Sistema.NomeUtente) & "',"
                    SQL = SQL & "'" & CStr(MMain.NT.Sistema.IDUtente) & "',"
                    SQL &= "'',"
                    SQL &= "'',"
                    ' ind counts only the packages actually inserted, starting at 0. If the server
                    ' returns A (type 8, used), B and C, then B gets 0 and C gets 1.
                    SQL = SQL & Indice.ToString & ","
                    Indice += 1
                    SQL = SQL & "'" & MMain.NT.CONVAP(Pacchetto("url").ToString) & "',"
                    SQL = SQL & "'" & MMain.NT.CONVAP(Pacchetto("name").ToString) & "',"
                    SQL = SQL & "'" & MMain.NT.CONVAP(Pacchetto("seed").ToString) & "',"
                    ' Boolean values from the reply are passed through CONVBO to get the form the
                    ' database stores.
                    SQL = SQL & CStr(MMain.NT.CONVBO(CBool(Pacchetto("released")))) & ","
                    SQL = SQL & "'" & MMain.NT.CONVAP(Pacchetto("system").ToString) & "',"
                    SQL = SQL & "'" & MMain.NT.CONVAP(Pacchetto("product_code").ToString) & "',"
                    SQL = SQL & CStr(MMain.NT.CONVBO(CBool(Pacchetto("installed")))) & ","
                    SQL = SQL & CStr(MMain.NT.CONVBO(CBool(Pacchetto("updated")))) & ","
                    SQL = SQL & CStr(CInt(Pacchetto("type"))) & ","
                    SQL = SQL & CStr(MMain.NT.CONVBO(CBool(Pacchetto("used")))) & ","
                    SQL &= "'',"
                    SQL &= "'',"
                    SQL &= "'',"
                    SQL &= "0,"
                    SQL &= "0,"
                    SQL = SQL & "'" & MMain.NT.CONVAP(MMain.NT.Sistema.NomeUtente) & "',"
                    ' tidc receives a new value from NTID for each inserted row.
                    SQL = SQL & CStr(MMain.NT.NTID()) & ","
                    SQL = Mid(SQL, 1, Len(SQL) - 1) & ")"

                    If Not MMain.NT.Sistema.EseguiSQL(SQL, MMain.Errore, "229", False) Then
                        MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                    End If
                End If
            Next

            ' The grid is reloaded from the rebuilt table, so CaricaDati's type and seed filtering
            ' applies to the new rows.
            CaricaDati()
        Catch ex As Exception
            MMain.FM.VisualizzaErrore(ex.Message)
        End Try

        ' The confirmation is outside the Try block, so it is also shown after an exception has
        ' been reported.
        MMain.FM.VisualizzaConferma(MMain.NT.TR("LISTMYNIOSUPDATED"))
    End Sub

    ''' <summary>
    ''' The Update button refreshes the purchased list straight from the server.
    ''' </summary>
    Private Sub SimpleButton2_Click(sender As Object, e As EventArgs) Handles SimpleButton2.Click
        Aggiorna()
    End Sub

    ''' <summary>
    ''' Rebuilds the shared popup menu with two entries whose Tag(0) holds a command that
    ''' PremoBottonePOP acts on. The popup opens just below the button, 5 pixels under its bottom
    ''' edge.
    ''' </summary>
    Private Sub SimpleButton1_Click(sender As Object, e As EventArgs) Handles SimpleButton1.Click
        MMain.FM.ResettaPopMenu()
        AddHandler MMain.FM.AggiungiVocePopMenu(MMain.NT.TR("INSTALLUPDATEMYNIOS"), New Object() {"INSTALLASEL"}, My.Resources.Resources.inbox32, True).ItemClick, AddressOf PremoBottonePOP
        AddHandler MMain.FM.AggiungiVocePopMenu(MMain.NT.TR("INSTALLALLMYNIOS"), New Object() {"INSTALLATUT"}, My.Resources.Resources.inbox32, True).ItemClick, AddressOf PremoBottonePOP

        If MMain.FM.BottoniMenuPop.Count > 0 Then
            MMain.FM.PM.AddItems(MMain.FM.BottoniMenuPop.ToArray)
            Dim Punto As Point = SimpleButton1.PointToScreen(New Point(0, SimpleButton1.Height + 5))
            MMain.FM.PM.ShowPopup(Punto)
        End If
    End Sub

    ''' <summary>
    ''' Opens the row's url and reads the reply as JSON, then acts by package type: 9 converts the
    ''' database to cloud, 1 and 7 install a data package, 2, 3 and 10 only parse the reply, and 6,
    ''' 8, 4 and 5 add a license key. It returns False with an empty CodiceErrore when the user
    ''' declined or the row was already used; callers treat that case as a silent skip. Any
    ''' exception is reported as E337.
    ''' </summary>
    Public Function ScaricaEInstallaPacchetto(Sincro As CSincro, Riga As DataRow, ByRef errore As CPocketSell.CErrore) As Boolean
        errore.Reset()
        Try
            If IsNothing(Sincro) Then
                Sincro = New CSincro
            End If

            Dim Client As New System.Net.WebClient
            ' The reply is opened before the type switch, so the url is requested even for rows
            ' that then return at once.
            Dim Lettore As New StreamReader(Client.OpenRead(CStr(Riga("url"))))

            Select Case Riga("type")
                Case 9
                    ' The cloud conversion is skipped with success if the row is already
                    ' installed, and refused if the system is already in the cloud.
                    If Riga("installed") = 1 Then
                        Return True
                    End If
                    If MMain.NT.Sistema.Cloud Then
                        errore.CodiceErrore = "E000"
                        errore.MessaggioErrore = MMain.NT.TR("DBALREADYCLOUD")
                        Return False
                    End If

                    Dim DatiCloud As Dictionary(Of String, Object) = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(Lettore.ReadToEnd)

                    If MMain.NT.CBOX(MMain.NT.TR("CONVERTCLOUDQUEST"), FMessaggio.TipoPulsanti.SINO, FMessaggio.TipoIcona.Domanda, "OK") = FMessaggio.TipoMessaggio.No Then
                        errore.CodiceErrore = ""
                        Return False
                    End If

                    ' A non-empty "matricola" must equal the current system name. If it does not,
                    ' the error is shown to the user here and also returned to the caller.
                    If DatiCloud("matricola").ToString <> "" AndAlso MMain.NT.Sistema.NomeSistema <> DatiCloud("matricola").ToString Then
                        errore.CodiceErrore = "E335"
                        errore.MessaggioErrore = MMain.NT.TR("INCOMPATIBILELIC") & "(" & DatiCloud("label").ToString & ")"
                        MMain.NT.CBOX(errore.MessaggioErrore, FMessaggio.TipoPulsanti.OK, FMessaggio.TipoIcona.Errore, "OK")
                        Return False
                    End If

                    MMain.FM(MMain.NT.TR("SYNC"), MMain.NT.TR("SYNCPROGRESS")) = True

                    ' The package is marked used on the server before any local setting changes,
                    ' so a failure here leaves the local system as it was.
                    If Not Sincro.MarcaPacchettoMyNiosUsato(MMain.NT.AccountMCP(MMain.NT.AccountAttuale), CStr(Riga("gguid")), errore) Then
                        Return False
                    End If

                    ' The system takes on the current account's identity and the cloud database
                    ' details from the reply. TID is reset to 0 so the sync that follows starts
                    ' from the beginning.
                    MMain.NT.Sistema.Cloud = True
                    MMain.NT.Sistema.NomeUtente = MMain.NT.AccountMCP(MMain.NT.AccountAttuale).NomeAccount
                    MMain.NT.Sistema.PassWordUtente = MMain.NT.ConvertiPassWordPHP(MMain.NT.AccountMCP(MMain.NT.AccountAttuale).PasswordAccount)
                    MMain.NT.Sistema.UtenteDefault = MMain.NT.Sistema.NomeUtente
                    MMain.NT.Sistema.IDUtente = MMain.NT.AccountMCP(MMain.NT.AccountAttuale).IdAccount
                    MMain.NT.Sistema.NomeSistema = DatiCloud("cloud_db_name").ToString
                    MMain.NT.Sistema.Etichetta = DatiCloud("cloud_db_label").ToString
                    MMain.NT.Sistema.TaglioCloud = LCase(DatiCloud("cloud_db_size").ToString)
                    MMain.NT.Sistema.TID = 0
                    MMain.NT.Sistema.ScadenzaTid = CDbl(DatiCloud("scadenza_tid"))
                    MMain.NT.ControllaChiavi(MMain.NT.Sistema)

                    Dim ElencoTabelle As Dictionary(Of String, Double) = MMain.NT.Sistema.ElencoTabelle()
                    Dim NomiTabelle As New List(Of String)(ElencoTabelle.Keys)
                    Dim Utenti As String = ""
                    Dim Modificato As Boolean = False

                    ' Every table's "uta" field holds a list separated by "|". Each entry "0" is
                    ' replaced by the new IDUtente, and the row is given a new tid. With IDUtente
                    ' 57, "0|12" becomes "57|12". A row is updated only when at least one "0" was
                    ' found, and the trailing "|" is removed before the UPDATE.
                    For Each NomeTabella As String In NomiTabelle
                        Dim TabellaDati As DataTable = MMain.NT.Sistema.Tabella("SELECT gguid,uta FROM " & NomeTabella)
                        For Each RigaTabella As DataRow In TabellaDati.Rows
                            If RigaTabella.RowState <> DataRowState.Deleted Then
                                Modificato = False
                                Utenti = CStr(MMain.NT.CheckStringDBNull(RigaTabella("uta")))
                                Dim ElencoUtenti() As String = Split(Utenti, "|")
                                Utenti = ""
                                For Each Utente As String In ElencoUtenti
                                    If Utente = "0" Then
                                        Modificato = True
                                        Utente = MMain.NT.Sistema.IDUtente.ToString
                                    End If
                                    Utenti = Utenti & Utente & "|"
                                Next
                                If Modificato Then
                                    Utenti = Mid(Utenti, 1, Len(Utenti) - 1)
                                    If Not MMain.NT.Sistema.EseguiSQL("UPDATE " & NomeTabella & " SET uta='" & Utenti & "',tid=" & MMain.NT.NTID() & " WHERE gguid='" & RigaTabella("gguid") & "'", errore, "231", False) Then
                                        MMain.FM("", "") = False
                                        Return False
                                    End If
                                End If
                            End If
                        Next
                    Next

                    ' The settings are saved once before the sync so the cloud identity is stored,
                    ' and again after it to keep whatever the sync changed.
                    If Not MMain.NT.Sistema.SalvaSettaggiSO(errore) Then
                        MMain.FM("", "") = False
                        Return False
                    End If
                    If Not MMain.NT.SalvaSettaggiMCP(MMain.NT.AccountMCP, MMain.NT.CNMCP, errore) Then
                        MMain.FM("", "") = False
                        Return False
                    End If

                    ' Counters that are not deleted are sent to the server, with their tidserver
                    ' value as the tid, before the sync. This step is skipped when there are none.
                    Dim Contatori As DataTable = MMain.NT.Sistema.Tabella("SELECT * FROM so_counters WHERE eli=0")
                    Dim ListaContatori As New List(Of Object)
                    For Each RigaContatore As DataRow In Contatori.Rows
                        Dim Contatore As New Dictionary(Of String, Object)
                        Contatore.Add("gguid", RigaContatore("gguid").ToString)
                        Contatore.Add("tid", RigaContatore("tidserver"))
                        Contatore.Add("countervalue", RigaContatore("countervalue"))
                        Contatore.Add("countermask", RigaContatore("countermask"))
                        Contatore.Add("counterlabel", RigaContatore("counterlabel"))
                        ListaContatori.Add(Contatore)
                    Next

                    If ListaContatori.Count > 0 Then
                        If Not Sincro.InviaContatori(MMain.NT.AccountMCP(MMain.NT.AccountAttuale), MMain.NT.Sistema, ListaContatori, errore) Then
                            MMain.FM("", "") = False
                            Return False
                        End If
                    End If

                    If Not Sincro.Sincronizza(MMain.NT.AccountMCP(MMain.NT.AccountAttuale), MMain.NT.Sistema, errore, 0, MMain.FM.NavButton2, MMain.FM.TileNavPane1, False) Then
                        MMain.FM("", "") = False
                        Return False
                    End If
                    MMain.FM("", "") = False

                    If Not MMain.NT.Sistema.SalvaSettaggiSO(errore) Then
                        MMain.FM("", "") = False
                        Return False
                    End If
                    If Not MMain.NT.SalvaSettaggiMCP(MMain.NT.AccountMCP, MMain.NT.CNMCP, errore) Then
                        MMain.FM("", "") = False
                        Return False
                    End If

                    ' The main form's title is refreshed to show the new system identity.
                    MMain.FM.AggiornaTitoloForm()

                    ' Uses the same change scan and refresh choice as the install-link path:
                    ' so_forms rebuilds the menu, otherwise the touched tables and, when needed,
                    ' the options and reports are reloaded.
                    Dim AggiornaMenu As Boolean = False
                    Dim AggiornaOpzioni As Boolean = False
                    Dim ListaTabelle As New List(Of String)

                    For Each Dato As List(Of String) In Sincro.ListaAggiornamentiDati
                        If Dato(0) = "so_forms" Then
                            AggiornaMenu = True
                        End If
                        If Mid(Dato(0), 1, 3) = "so_" Then
                            AggiornaOpzioni = True
                        End If
                        If Not ListaTabelle.Contains(Dato(0)) Then
                            ListaTabelle.Add(Dato(0))
                        End If
                    Next
                    For Each Dato As List(Of String) In Sincro.ListaNuoviDati
                        If Dato(0) = "so_forms" Then
                            AggiornaMenu = True
                        End If
                        If Mid(Dato(0), 1, 3) = "so_" Then
                            AggiornaOpzioni = True
                        End If
                        If Not ListaTabelle.Contains(Dato(0)) Then
                            ListaTabelle.Add(Dato(0))
                        End If
                    Next
                    For Each Dato As List(Of String) In Sincro.ListaEliminatiDati
                        If Dato(0) = "so_forms" Then
                            AggiornaMenu = True
                        End If
                        If Mid(Dato(0), 1, 3) = "so_" Then
                            AggiornaOpzioni = True
                        End If
                        If Not ListaTabelle.Contains(Dato(0)) Then
                            ListaTabelle.Add(Dato(0))
                        End If
                    Next

                    If AggiornaMenu Then
                        If Not MMain.FM.GeneraMenu(True, errore) Then
                            Return False
                        End If
                    Else
                        For Each TabellaAggiornata As String In ListaTabelle
                            MMain.FM.ForzaAggiornaAnagrafica(TabellaAggiornata, errore)
                        Next
                        If AggiornaOpzioni AndAlso Not IsNothing(MMain.FM.PaginaOpzioni) Then
                            MMain.FM.PaginaOpzioni.CaricaOpzioni(errore)
                        End If
                        If Not IsNothing(MMain.FM.PaginaReport) Then
                            MMain.FM.PaginaReport.CaricaReport(errore)
                        End If
                    End If

                    ' Refreshes the purchased list. If the server now reports this type 9 package
                    ' as used, Aggiorna will not insert it again.
                    Aggiorna()
                    MMain.NT.CBOX(Replace(MMain.NT.TR("CONFIRMCONVERTCLOUD"), "*U*", MMain.NT.AccountMCP(MMain.NT.AccountAttuale).NomeAccount), FMessaggio.TipoPulsanti.OK, FMessaggio.TipoIcona.Info, "OK")

                ' For a data package: check the seed, install it without progress controls, save
                ' any undo package labelled with the row's name, convert currency fields, then
                ' mark the so_my row installed and not updated.
                Case 1, 7
                    Dim DatiPacchetto As Dictionary(Of String, Object) = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(Lettore.ReadToEnd)

                    If Not MMain.NT.ControllaSuperSeme(DatiPacchetto, errore) Then
                        Return False
                    End If

                    If Not Sincro.InstallaPacchetto(MMain.NT.AccountMCP(MMain.NT.AccountAttuale), MMain.NT.Sistema, True, DatiPacchetto, False, True, False, False, errore, Nothing, Nothing, False) Then
                        Return False
                    End If

                    If Sincro.AntiPacchettoCreato Then
                        MMain.NT.SalvaPacchettoRewind(MMain.NT.Sistema, Sincro.AntiPacchetto, MMain.NT.TR("PACKAGE") & " (" & Riga("name") & ")", errore)
                    End If

                    If Not Sincro.CambiaCampiValuta(MMain.NT.Sistema, errore) Then
                        Return False
                    End If

                    Dim SQL As String = "UPDATE so_my SET installed=1,updated=0 WHERE gguid='" & Riga("gguid") & "'"
                    If Not MMain.NT.Sistema.EseguiSQL(SQL, errore, "233", False) Then
                        Return False
                    End If

                ' These types only parse the reply. Malformed JSON fails as E337, and valid JSON
                ' returns True.
                Case 2, 3, 10
                    JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(Lettore.ReadToEnd)

                ' License-key types. A used row returns as a silent skip. A key counts as present
                ' only when both its CH and its PC (this machine's serial) match. Type 8 fails if
                ' the key is already present, and otherwise asks for confirmation. For the other
                ' types, a key that is already present changes nothing and the function returns
                ' True.
                Case 6, 8, 4, 5
                    If Riga("used") = 1 Then
                        errore.CodiceErrore = ""
                        Return False
                    End If

                    Dim DatiChiave As Dictionary(Of String, Object) = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(Lettore.ReadToEnd)

                    Dim Trovata As Boolean = False
                    For Each Chiave As JObject In MMain.NT.Sistema.PortaChiavi
                        ' Both comparisons use And, so both are always evaluated, even when the
                        ' first one is already false.
                        If Chiave("CH").ToString = DatiChiave("KEY").ToString And Chiave("PC").ToString = MMain.NT.SerialePC Then
                            Trovata = True
                            Exit For
                        End If
                    Next

                    If Trovata And Riga("type") = 8 Then
                        errore.CodiceErrore = "E000"
                        errore.MessaggioErrore = MMain.NT.TR("LICENSEALREADYINSTALL")
                        Return False
                    End If

                    If Riga("type") = 8 Then
                        If MMain.NT.CBOX(MMain.NT.TR("QUESTINSTALLLICENSE"), FMessaggio.TipoPulsanti.SINO, FMessaggio.TipoIcona.Domanda, "OK") = FMessaggio.TipoMessaggio.No Then
                            errore.CodiceErrore = ""
                            Return False
                        End If
                    End If

                    ' Types 8 and 4 are marked used on the server before the key is stored
                    ' locally. The keychain is saved and checked again before the MCP settings are
                    ' saved.
                    If Not Trovata Then
                        If Riga("type") = 8 Or Riga("type") = 4 Then
                            If Not Sincro.MarcaPacchettoMyNiosUsato(MMain.NT.AccountMCP(MMain.NT.AccountAttuale), CStr(Riga("gguid")), errore) Then
                                Return False
                            End If
                        End If

                        Dim NuovaChiave As New JObject
                        NuovaChiave.Add("PC", MMain.NT.SerialePC)
                        NuovaChiave.Add("CH", DatiChiave("KEY").ToString)
                        MMain.NT.Sistema.PortaChiavi.Add(NuovaChiave)

                        If Not MMain.NT.Sistema.SalvaSettaggiSO(errore) Then
                            Return False
                        End If

                        MMain.NT.ControllaChiavi(MMain.NT.Sistema)

                        If Not MMain.NT.SalvaSettaggiMCP(MMain.NT.AccountMCP, MMain.NT.CNMCP, errore) Then
                            Return False
                        End If

                        If Riga("type") = 8 Or Riga("type") = 4 Then
                            Dim SQLUsato As String = "UPDATE so_my SET installed=1,updated=0,[used]=1 WHERE gguid='" & Riga("gguid") & "'"
                            If Not MMain.NT.Sistema.EseguiSQL(SQLUsato, errore, "235", False) Then
                                Return False
                            End If
                            ' The in-memory row is changed between BeginDataUpdate and
                            ' EndDataUpdate, so the grid redraws once and shows the new state
                            ' without a reload.
                            CTabella1.VistaGriglia.BeginDataUpdate()
                            Riga("used") = 1
                            Riga("installed") = 1
                            CTabella1.VistaGriglia.EndDataUpdate()
                        End If

                        MMain.NT.ControllaChiavi(MMain.NT.Sistema)
                    End If
            End Select

            Return True
        Catch ex As Exception
            errore.CodiceErrore = "E337"
            errore.MessaggioErrore = ex.Message
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Installs the focused row only. It needs all open menus to be closed first, and it rejects
    ''' any row whose seed differs from the current one, whatever its type. On success it refreshes
    ''' the main form's title and rebuilds its menu.
    ''' </summary>
    Public Sub InstallaPacchetto()
        Try
            If Not IsNothing(MMain.FM.MenuAperti) Then
                MMain.FM.VisualizzaErrore(MMain.NT.TR("CLOSEALLCARDFORINSMYNIOS"))
                Exit Sub
            End If

            Dim Sincro As New CSincro
            Dim Installato As Boolean = False
            Dim ErroreSeme As Boolean = False
            Dim Tabella As DataTable = CTabella1.TabellaDati
            Dim Riga As DataRow = CTabella1.VistaGriglia.GetDataRow(CTabella1.VistaGriglia.FocusedRowHandle)
            If IsNothing(Riga) Then
                Exit Sub
            End If

            If Riga("installed") = 1 Then
                MMain.FM.VisualizzaWarning(MMain.NT.TR("PACKALREADYINSTAL"))
                Exit Sub
            End If

            If Riga("seed") = MMain.NT.Sistema.Seme Then
                If Not ScaricaEInstallaPacchetto(Sincro, Riga, MMain.Errore) Then
                    ' An empty CodiceErrore means the user declined or the row was skipped, so no
                    ' error is shown.
                    If MMain.Errore.CodiceErrore <> "" Then
                        MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                    End If
                    Exit Sub
                End If
                Installato = True
            Else
                MMain.FM.VisualizzaErrore(MMain.NT.TR("INCOMPATIBLESEED"))
                Exit Sub
            End If

            If Installato Then
                MMain.FM.AggiornaTitoloForm()
                If Not MMain.FM.GeneraMenu(True, MMain.Errore) Then
                    MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                    Exit Sub
                End If
            End If

            If Not ErroreSeme Then
                MMain.FM.VisualizzaConferma(MMain.NT.TR("PACKMYNIOSINSTALLCOR"))
            Else
                MMain.FM.VisualizzaWarning(MMain.NT.TR("ERRORINSTALSEED"))
            End If
        Catch ex As Exception
            MMain.FM.VisualizzaErrore(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Runs the popup menu command. INSTALLATUT goes through every grid row whose seed matches or
    ''' whose type is 9, 8 or 4. A silent skip moves on to the next row. The first real error stops
    ''' the loop, leaving earlier installs in place and skipping the menu rebuild. INSTALLASEL hands
    ''' over to InstallaPacchetto.
    ''' </summary>
    Public Sub PremoBottonePOP(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs)
        ' Tag(0) holds the command string that SimpleButton1_Click set, and it is compared
        ' late-bound.
        Dim Comando As Object = e.Item.Tag(0)
        If Comando = "INSTALLATUT" Then
            If Not IsNothing(MMain.FM.MenuAperti) Then
                MMain.FM.VisualizzaErrore(MMain.NT.TR("CLOSEALLCARDFORINSMYNIOS"))
                Exit Sub
            End If

            Dim Sincro As New CSincro
            Dim Installato As Boolean = False
            Dim Saltato As Boolean = False
            Dim Tabella As DataTable = CTabella1.TabellaDati

            For Each Riga As DataRow In Tabella.Rows
                Saltato = True
                If Riga("seed") = MMain.NT.Sistema.Seme Then
                    Saltato = False
                End If
                If Riga("type") = 9 Or Riga("type") = 8 Or Riga("type") = 4 Then
                    Saltato = False
                End If

                If Not Saltato Then
                    If Not ScaricaEInstallaPacchetto(Sincro, Riga, MMain.Errore) Then
                        If MMain.Errore.CodiceErrore = "" Then Continue For
                        MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                        Exit Sub
                    End If
                    Installato = True
                Else
                    Saltato = True
                End If
            Next

            If Installato Then
                MMain.FM.AggiornaTitoloForm()
                If Not MMain.FM.GeneraMenu(True, MMain.Errore) Then
                    MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                    Exit Sub
                End If
            End If

            If Not Saltato Then
                MMain.FM.VisualizzaConferma(MMain.NT.TR("PACKMYNIOSINSTALLCOR"))
            Else
                MMain.FM.VisualizzaWarning(MMain.NT.TR("ERRORINSTALSEED"))
            End If
        ElseIf Comando = "INSTALLASEL" Then
            InstallaPacchetto()
        End If
    End Sub

    ''' <summary>
    ''' Double-clicking a row installs the focused row, exactly as the INSTALLASEL command does.
    ''' </summary>
    Private Sub CTabella1_DoppioClickRiga(Sender As CTabella, Riga As DataRow) Handles CTabella1.DoppioClickRiga
        InstallaPacchetto()
    End Sub

    ''' <summary>
    ''' A shared handler for the five shortcut buttons. It finds the accordion element whose text
    ''' equals the button caption, opens its address and selects that element. If CaricaStore has
    ''' not filled the accordion, nothing matches and nothing happens.
    ''' </summary>
    Private Sub SimpleButton4_Click(sender As Object, e As EventArgs) Handles SimpleButton4.Click, SimpleButton5.Click, SimpleButton6.Click, SimpleButton7.Click, SimpleButton8.Click
        Dim Bottone As DevExpress.XtraEditors.SimpleButton = CType(sender, DevExpress.XtraEditors.SimpleButton)
        For Each Elemento As DevExpress.XtraBars.Navigation.AccordionControlElement In AccordionControl2.Elements
            If Bottone.Text = Elemento.Text Then
                Dim Dati As Object() = Elemento.Tag
                Me.Cursor = Cursors.WaitCursor
                WebBrowser2.Navigate(Dati(1))
                AccordionControl2.SelectedElement = Elemento
                Exit Sub
            End If
        Next
    End Sub

    Private Sub TextEdit1_EditValueChanged(sender As Object, e As EventArgs) Handles TextEdit1.EditValueChanged

    End Sub

    ''' <summary>
    ''' Pressing Enter in the search box runs the same search as the editor's button.
    ''' </summary>
    Private Sub TextEdit1_KeyDown(sender As Object, e As KeyEventArgs) Handles TextEdit1.KeyDown
        If e.KeyCode = Keys.Return Then
            cerca()
        End If
    End Sub

    ''' <summary>
    ''' Builds a store search address from the typed text and the same seed, language and program
    ''' values as the category links. EscapeUriString escapes characters such as spaces across the
    ''' whole address. Empty text does nothing, and this path does not set the wait cursor.
    ''' </summary>
    Private Sub cerca()
        If TextEdit1.Text <> "" Then
            Dim Indirizzo As String = Uri.EscapeUriString("https://store.example/_master/embed/?page=addons&search=" & TextEdit1.Text & "&dos=Windows&seed=" & MMain.NT.Sistema.Seme & "&p=1&lang=" & MMain.NT.Lingua & "&system=" & LCase(MMain.SiglaProgramma))
            WebBrowser2.Navigate(Indirizzo)
        End If
    End Sub

    ''' <summary>
    ''' Any button inside the search editor starts the search.
    ''' </summary>
    Private Sub TextEdit1_ButtonPressed(sender As Object, e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) Handles TextEdit1.ButtonPressed
        cerca()
    End Sub

End Class
